''' <summary>
''' Shows a track document in a double-buffered form and lets the user pan, rotate and zoom it with
''' command hooks, mouse drags and the wheel. Every view setting (horz, vert, zoom, rotate) is
''' stored on the document object, not the form, so SetDocument must be called before any handler
''' runs or any paint happens. OnPaint reads those settings to build the view transform, then draws
''' the optional background bitmap, the segments and, depending on the flags, their sections and
''' other overlays. OnUndo replaces the document's data with the most recent state taken from its
''' undo store.
''' </summary>
Public Class CLTrkDocForm

    Public Sub New()
        MyBase.New()

        'Now enable the control styles.
        Me.SetStyle(ControlStyles.DoubleBuffer, True) 'BuffredPaint in VB6
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    ''' <summary>
    ''' These flags choose which overlays OnPaint draws. When bPaint is False, nothing is drawn at
    ''' all.
    ''' </summary>
    Public bDrawOrigin As Boolean = True
    Public bDrawX As Boolean = True
    Public bDrawW As Boolean = True
    Public bDrawF As Boolean = True
    Public bDrawTSO As Boolean = False
    Public bDrawSF As Boolean = True
    Public bPaint As Boolean = True

    Protected prevMouseX As Int32 = 0
    Protected prevMouseY As Int32 = 0

    Public clDoc As ClTrkDocument
    Public Sub SetZoom(ByVal _zoom As Integer)
        clDoc.zoom = _zoom
    End Sub
    Public Sub SetHorz(ByVal _horz As Integer)
        clDoc.horz = _horz
    End Sub
    Public Sub SetVert(ByVal _vert As Integer)
        clDoc.vert = _vert
    End Sub

    Public Sub SetRotate(ByVal _rot As Integer)
        clDoc.rotate = _rot
    End Sub

    Public Sub SetDocument(ByVal _clDoc As ClTrkDocument)
        clDoc = _clDoc
    End Sub

    Public Function GetDocument() As ClTrkDocument
        Return clDoc
    End Function

    ''' <summary>
    ''' Each arrow step moves the view by 100 units. Because horz is added to the paint translation,
    ''' OnLeft moves the drawing right on screen.
    ''' </summary>
    Public Overrides Sub OnLeft()
        clDoc.horz += 100
    End Sub

    Public Overrides Sub OnRight()
        clDoc.horz -= 100
    End Sub

    Public Overrides Sub OnUp()
        clDoc.vert += 100
    End Sub

    Public Overrides Sub OnDown()
        clDoc.vert -= 100
    End Sub

    ''' <summary>
    ''' Turns in 15-degree steps and wraps around. From 0, a left turn gives -15, which is reset to
    ''' 345. From 345, a right turn gives 360, which is reset to 0.
    ''' </summary>
    Public Overrides Sub OnRotateLeft()
        clDoc.rotate -= 15
        If clDoc.rotate < 0 Then clDoc.rotate = 345
    End Sub

    Public Overrides Sub OnRotateRight()
        clDoc.rotate += 15
        If clDoc.rotate >= 360 Then clDoc.rotate = 0
    End Sub

    ''' <summary>
    ''' Zoom stays between 1 and 15. OnPaint scales by zoom / 4, so 4 is actual size, 1 is a quarter
    ''' and 15 is 3.75 times.
    ''' </summary>
    Public Overrides Sub OnZoomIn()
        clDoc.zoom += 1
        If clDoc.zoom > 15 Then clDoc.zoom = 15
    End Sub

    Public Overrides Sub OnZoomOut()
        clDoc.zoom -= 1
        If clDoc.zoom <= 1 Then clDoc.zoom = 1
    End Sub

    ''' <summary>
    ''' The pens, brushes and font are created on every paint and disposed at the end.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myPen As New Pen(Color.Blue, 1)
        Dim borderPen As New Pen(Color.Black, 1)
        Dim i_n As Integer
        Dim r As Pen = New Pen(Color.DarkSlateGray, 1)
        Dim g As Graphics = e.Graphics
        Dim trkPen As Pen
        Dim gb As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.SteelBlue, Color.SteelBlue, Drawing2D.LinearGradientMode.Horizontal)
        Dim rb As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.Red, Color.Red, Drawing2D.LinearGradientMode.Horizontal)
        Dim branding_font As New Font("Times New Roman", 8)
        If bPaint Then
            If Not clDoc Is Nothing Then
                If clDoc.trkBMP IsNot Nothing Then
                    ' The background bitmap gets its own transform using its own rotation. The
                    ' transform is then reset so the segments use the document's rotate value
                    ' instead.
                    g.TranslateTransform(400 + clDoc.horz, 400 + clDoc.vert)
                    g.ScaleTransform(clDoc.zoom / 4, clDoc.zoom / 4)
                    g.RotateTransform(clDoc.trkrot)
                    g.DrawImage(clDoc.trkBMP, clDoc.trkLocX, clDoc.trklocY, clDoc.trkSizX, clDoc.trkSizY)
                    g.ResetTransform()
                End If
                ' The origin is at 400,400 plus the pan offset.
                g.TranslateTransform(400 + clDoc.horz, 400 + clDoc.vert)
                g.ScaleTransform(clDoc.zoom / 4, clDoc.zoom / 4)
                g.RotateTransform(clDoc.rotate)
                If bDrawOrigin Then
                    g.DrawLine(myPen, 0, -10, 0, 10)
                    g.DrawLine(myPen, -10, 0, 10, 0)
                End If
                For i_n = 1 To clDoc.segCount
                    trkPen = myPen
                    ' Segment types 1 and 2 draw themselves as curves. All other types are drawn
                    ' as straight lines with Y negated, so larger Y values appear higher on
                    ' screen.
                    If (clDoc.segments(i_n).GetSegType = 1) Or _
                        (clDoc.segments(i_n).GetSegType = 2) Then
                        clDoc.segments(i_n).DrawCurve(g, myPen, False)
                    Else
                        g.DrawLine(trkPen, CInt(clDoc.segments(i_n).GetSX(999999.99)), CInt(-clDoc.segments(i_n).GetSY(999999.99)), _
                                    CInt(clDoc.segments(i_n).GetEX(999999.99)), CInt(-clDoc.segments(i_n).GetEY(999999.99)))

                    End If
                Next i_n
                If bDrawX = True Then
                    For i_n = 1 To clDoc.segCount
                        clDoc.segments(i_n).DrawXSection(g, 999, False)
                    Next i_n

                End If

                If bDrawF = True Then
                    For i_n = 1 To clDoc.segCount
                        clDoc.segments(i_n).DrawFSection(g, clDoc.flevel)
                    Next i_n
                End If
                If bDrawW = True Then
                    For i_n = 1 To clDoc.segCount
                        clDoc.segments(i_n).DrawWSection(g, 999, 0)
                    Next i_n
                End If
                If bDrawTSO = True Then
                    For i_n = 1 To clDoc.tsoCount
                        ' Each marker is drawn inside a graphics container. EndContainer discards
                        ' that marker's transform, so the next marker starts from the state saved
                        ' before it.
                        Dim state As Drawing2D.GraphicsContainer = g.BeginContainer()
                        Dim mtx As New Drawing2D.Matrix()

                        ' The marker's rotation is given in radians and converted to degrees. It
                        ' is appended before the translation, so the marker turns about its own
                        ' centre and is then moved into place.
                        mtx.Rotate(CenteLine.Degrees(clDoc.tsos(i_n).getRotZ(999999.99)), Drawing2D.MatrixOrder.Append)
                        mtx.Translate(clDoc.tsos(i_n).getTransX(999999.99), -clDoc.tsos(i_n).getTransY(999999.99), Drawing2D.MatrixOrder.Append)

                        g.Transform = mtx
                        mtx.Dispose()
                        g.DrawLine(borderPen, -2, 0, 2, 0)
                        g.DrawLine(borderPen, 0, -2, 0, 2)
                        g.DrawString(clDoc.tsos(i_n).getFileName("") + "(" + CStr(i_n) + ")", branding_font, gb, -10, 5)
                        g.EndContainer(state)
                    Next i_n
                End If
                If bDrawSF Then
                    For i_n = 1 To clDoc.segCount
                        clDoc.segments(i_n).DrawSF(g, False)
                    Next i_n
                End If
            End If
        End If
        myPen.Dispose()
        borderPen.Dispose()
        r.Dispose()
        gb.Dispose()
        rb.Dispose()
        branding_font.Dispose()
    End Sub

    ''' <summary>
    ''' Dragging with the left button pans by a fixed 10 units per move event in each direction
    ''' moved, whatever the distance. For example, going from X 50 to 53 adds 10 to horz. The
    ''' previous position is updated only while the button is held down.
    ''' </summary>
    Private Sub CLDocForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If e.X > prevMouseX Then
                clDoc.horz += 10
            ElseIf e.X < prevMouseX Then
                clDoc.horz -= 10
            End If
            If e.Y > prevMouseY Then
                clDoc.vert += 10
            ElseIf e.Y < prevMouseY Then
                clDoc.vert -= 10
            End If
            Me.Invalidate()
            prevMouseX = e.X
            prevMouseY = e.Y
        End If
    End Sub
    ''' <summary>
    ''' One wheel notch (Delta 120) changes zoom by one step; the result is then clamped to 1 to 15,
    ''' the same as the zoom commands.
    ''' </summary>
    Public Overrides Sub DoMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        clDoc.zoom += e.Delta / 120
        If clDoc.zoom > 15 Then clDoc.zoom = 15
        If clDoc.zoom < 1 Then clDoc.zoom = 1
        Me.Invalidate()
    End Sub

    Public Overrides Sub OnSave()
        clDoc.Save()
    End Sub

    Public Overrides Sub OnSaveAs()
        clDoc.SaveAs()
    End Sub

    ''' <summary>
    ''' If the undo store has nothing to pop, the document is left unchanged. Otherwise every count
    ''' and array is replaced together, so each count still matches its array.
    ''' </summary>
    Public Overrides Sub OnUndo()
        If Not clDoc.CL_Undo.Pop(clDoc.XmlDocument) Then Exit Sub
        clDoc.tsoCount = clDoc.CL_Undo.GetTSOCount
        clDoc.tsos = clDoc.CL_Undo.GetTSOs
        clDoc.tsdcount = clDoc.CL_Undo.GetTSDCount
        clDoc.tsds = clDoc.CL_Undo.GetTSDs
        clDoc.segCount = clDoc.CL_Undo.GetSegCount
        clDoc.segments = clDoc.CL_Undo.GetSegments
        clDoc.curSeg = clDoc.CL_Undo.GetCurSeg
        clDoc.XmlDocument = clDoc.CL_Undo.GetXMLDoc
    End Sub
End Class
