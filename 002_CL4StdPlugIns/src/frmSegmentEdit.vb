' Edits the closed chain of track segments held by clDoc. A tree lists each segment and its parts,
' a list view shows the properties of the selected object, and a picture box draws the whole
' layout. Segments sit in a 1-based array with segcount entries in use. The current index curseg
' picks curSegment and its wrap-around neighbours prevSeg and aftSeg, which fill two extra list
' columns. Context-menu commands lock, copy, split, delete or reorder segments, and lock, copy,
' split and delete push an undo snapshot first. The form's array and count are written back to
' clDoc on tab deactivation, closing and saving, and read again on activation and undo.
Imports CL4Lib
Imports Crownwood.Magic.Menus
Imports Crownwood.Magic.Collections
Imports Crownwood.Magic.Common
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Public Class frmSegmentEdit

    ' For screen tracks - variables for scrolling and zooming

    Dim curSegment As Segment
    ''' <summary>
    ''' Array shared with clDoc. Segments are read only from indices 1 to segcount, so every loop
    ''' here runs 1 To segcount and index 0 is never treated as a segment.
    ''' </summary>
    Dim segments() As Segment
    Dim segXmlNode As XmlNode
    ''' <summary>
    ''' zoom stays in 1..15 and is applied as zoom/4, so the drawing scale runs from 0.25 to 3.75.
    ''' horz and vert are pan offsets clamped to ±2000 in steps of 100, and rotate is a view angle
    ''' in degrees stepped by 15.
    ''' </summary>
    Dim zoom As Integer, horz As Integer, vert As Integer, rotate As Integer
    ''' <summary>
    ''' Neighbours of curSegment with wrap-around: the segment before 1 is segcount, and the one
    ''' after segcount is 1. Seg_MoveUp and Seg_MoveDn swap through these cached references, so they
    ''' must match curseg when those routines run.
    ''' </summary>
    Dim prevSeg As Segment
    Dim aftSeg As Segment
    ''' <summary>
    ''' 1-based index of the selected segment. It is set from the tree label in tvX_AfterSelect and
    ''' also moved by delete, copy, activation and undo.
    ''' </summary>
    Dim curseg As Integer
    Dim segcount As Integer
    ''' <summary>
    ''' Node last selected or right-clicked in the tree. The move routines swap this node with its
    ''' sibling, and the double-click editor writes to its Tag.
    ''' </summary>
    Dim curNode As TreeNode
    Dim mainform As CL4Lib.CL4Mainform
    ''' <summary>
    ''' Plain menu items for ContextMenu1, offered only when a segment node is selected. Their Click
    ''' handlers are attached in the Load handler.
    ''' </summary>
    Dim mnuCut As New MenuItem("Cut")
    Dim mnuCopy As New MenuItem("Copy")
    Dim mnuDel As New MenuItem("Delete")
    Dim mnuLock1st As New MenuItem("Lock to 1st")
    Dim mnuLockPrev As New MenuItem("Lock to Previous")
    Dim mnuLockAft As New MenuItem("Lock to After")
    Dim mnuSplit As New MenuItem("Split")
    Dim mnuMoveUp As New MenuItem("Move Up")
    Dim mnuMoveDn As New MenuItem("Move Dn")

    ''' <summary>
    ''' Commands for the right-click popup over the drawing. Each one flips one drawing-layer flag
    ''' and repaints.
    ''' </summary>
    Dim mnuFSection As New MenuCommand("F-Section")
    Dim mnuXSection As New MenuCommand("X-Sections")
    Dim mnuWSection As New MenuCommand("W-Sections")
    Dim mnuSF As New MenuCommand("S/F Segments")
    Dim mnuTSO As New MenuCommand("TSO")
    Dim mnuOrigin As New MenuCommand("Origin")
    ''' <summary>
    ''' When True, angles are shown and entered in degrees. The flag is passed to every list load,
    ''' neighbour fill and property update, so the segments convert the values themselves.
    ''' </summary>
    Dim bDegrees As Boolean
    Dim bPie As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Takes the segment array, the count and the selection from clDoc, and falls back to segment 1
    ''' when the document's index is below 1. With segcount 5 and curseg 1, prevSeg is segment 5 and
    ''' aftSeg is segment 2. With curseg 5, they are segments 4 and 1.
    ''' </summary>
    Private Sub frmSegmentEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        segments = clDoc.segments
        curseg = clDoc.curSeg
        If clDoc.curSeg < 1 Then
            curseg = 1
        End If
        segcount = clDoc.segCount
        curSegment = segments(curseg)
        If curseg > 1 Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        bPie = False
        bDegrees = False
        segXmlNode = curSegment.GetXMLNode()
        ' Resets the view: scale 0.25, no pan, no rotation.
        zoom = 1
        horz = 0
        vert = 0
        rotate = 0
        LoadTreeView()
        ' The handlers are attached here once, so each tree menu item calls exactly one routine.
        AddHandler mnuLock1st.Click, AddressOf segLock1st
        AddHandler mnuLockPrev.Click, AddressOf SegLockPrev
        AddHandler mnuLockAft.Click, AddressOf SegLockAft
        AddHandler mnuDel.Click, AddressOf segDelete
        AddHandler mnuCopy.Click, AddressOf segCopy
        AddHandler mnuMoveUp.Click, AddressOf MoveUp
        AddHandler mnuMoveDn.Click, AddressOf MoveDn
        AddHandler mnuSplit.Click, AddressOf segSplit
        Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch under a single "Segments" root, and each segment adds its own
    ''' nodes with its 1-based index. The list view is cleared as well, because the old selection no
    ''' longer exists.
    ''' </summary>
    Sub LoadTreeView()
        tvS.Nodes.Clear()
        LVS.Items.Clear()
        Dim node As New TreeNode("Segments")
        tvS.Nodes.Add(node)
        For i As Integer = 1 To segcount
            segments(i).LoadTreeView(tvS.Nodes(0), i)
        Next


    End Sub

    ''' <summary>
    ''' Refreshes the property list for whatever object the selected node's Tag holds. For a Segment
    ''' node, it also sets curseg and both neighbours and shows the two neighbour columns.
    ''' </summary>
    Private Sub tvX_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvS.AfterSelect
        Dim tvn As TreeNode = e.Node
        Dim node_text As String = tvn.Text
        Dim oobj As Object
        curNode = e.Node
        oobj = tvn.Tag

        LVS.Items.Clear()
        LVS.BeginUpdate()
        ' The neighbour columns are hidden by a width of 0 and widened to 125 again only when a
        ' Segment node is selected.
        chPrev.Width = 0
        chAft.Width = 0
        If TypeOf oobj Is Segment Then
            ' The segment index is read from the label: the first 8 characters are dropped and Val
            ' reads the number that follows, stopping at the first non-numeric character. This
            ' lets the move routines change the selection just by swapping label text.
            node_text = node_text.Substring(8, node_text.Length - 8)
            Dim index As Integer = CInt(Val(node_text))
            curseg = index
            curSegment = segments(curseg)
            If curseg > 1 Then
                prevSeg = segments(curseg - 1)
            Else
                prevSeg = segments(segcount)
            End If
            If curseg = segcount Then
                aftSeg = segments(1)
            Else
                aftSeg = segments(curseg + 1)
            End If
            chPrev.Width = 125
            chAft.Width = 125

        End If
        ' Late-bound call: any object placed in a Tag must expose LoadListView(ListView, Boolean).
        If Not oobj Is Nothing Then
            oobj.LoadListView(LVS, bDegrees)
        End If
        If TypeOf oobj Is Segment Then

            setPrevValue()
            setAftValue()
        End If
        pbSegs.Invalidate()
        LVS.EndUpdate()
    End Sub

    ''' <summary>
    ''' Edits the first selected property through a dialog. An empty result leaves everything
    ''' unchanged. Otherwise the value is shown in the list, passed to the tagged object's
    ''' UpdateProp together with the unit flag, and the drawing is repainted.
    ''' </summary>
    Private Sub LVS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVS.DoubleClick
        Dim LVS_Items As New ListView.SelectedListViewItemCollection(LVS)
        Dim f As New frmEditValue
        ' The undo snapshot is taken before the dialog opens, so it holds the state before this
        ' edit.
        clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
        f.setProperties(LVS_Items(0).Text, LVS_Items(0).SubItems(1).Text)
        f.ShowDialog()
        Dim result As String = f.getProperites()
        f.Dispose()
        If Not result = "" Then
            Dim test As Double
            ' Angle-type properties are range-checked in radians on their absolute value.
            If LVS_Items(0).Text = "SO" Or LVS_Items(0).Text = "EO" Or LVS_Items(0).Text = "Angle" Then
                If bDegrees = True Then
                    test = Math.Abs(CDbl(result))
                    test = CenteLine.Radians(test)
                Else
                    test = Math.Abs(CDbl(result))
                End If
                ' The limit is 2π in radians. In degree mode, 400 becomes about 6.98 and is
                ' rejected, while -90 becomes 1.5708 and is accepted. A rejected value leaves the
                ' list and the object untouched.
                If test > 6.28318 Then
                    MsgBox("Your value is too high, the max value is 2*pi(3.14159). You number will not be saved.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            LVS_Items(0).SubItems(1).Text = result
            Dim oobj As Object = curNode.Tag
            oobj.UpdateProp(LVS_Items(0).Text, result, bDegrees)
            ' GetXMLNode is called only for its effect on the object; the returned node is not
            ' kept.
            Call oobj.GetXMLNode()
            pbSegs.Invalidate()
        End If
    End Sub
    Function setPrevValue()
        prevSeg.SetPrevAft_ListView(LVS, bDegrees)
    End Function
    Function setAftValue()
        aftSeg.SetPrevAft_ListView(LVS, bDegrees)
    End Function

    ''' <summary>
    ''' Draws the background image, then the segments, then the optional layers (X, F and W
    ''' sections, TSO markers, S/F marks), all under one pan, zoom and rotate transform. Nothing is
    ''' drawn while bPaint is False.
    ''' </summary>
    Private Sub pbSegs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbSegs.Paint
        Dim gx As Drawing.Drawing2D.GraphicsContainer
        Dim Pen1 As New Pen(Color.Blue, 1)
        Dim Pen2 As New Pen(Color.Black, 1)
        Dim Pen3 As New Pen(Color.DarkSlateGray, 1)
        Dim BrushW As LinearGradientBrush
        Dim BrushR As LinearGradientBrush
        Dim g As Graphics = e.Graphics
        Dim mx As Matrix
        BrushW = New LinearGradientBrush(Me.ClientRectangle, Color.SteelBlue, Color.SteelBlue, LinearGradientMode.Horizontal)
        BrushR = New LinearGradientBrush(Me.ClientRectangle, Color.Red, Color.Red, LinearGradientMode.Horizontal)
        Dim smallerfont As New Font("Times New Roman", 8)
        If bPaint Then
            If Not (clDoc.trkBMP Is Nothing) Then
                ' The track bitmap gets the same pan and zoom but its own rotation clDoc.trkrot.
                ' The transform is then reset, so that rotation does not carry over to the
                ' segments.
                g.TranslateTransform(400 + horz, 400 + vert)
                g.ScaleTransform(zoom / 4, zoom / 4)
                g.RotateTransform(clDoc.trkrot)
                g.DrawImage(clDoc.trkBMP, clDoc.trkLocX, clDoc.trklocY, clDoc.trkSizX, clDoc.trkSizY)
                g.ResetTransform()
            End If
            ' Moves the origin to (400,400) plus the pan offsets, scales by zoom/4 and rotates by
            ' the view angle. At zoom 4, one unit is one pixel.
            g.TranslateTransform(400 + horz, 400 + vert)
            g.ScaleTransform(zoom / 4, zoom / 4)
            g.RotateTransform(rotate)
            If bDrawOrigin = True Then
                g.DrawLine(Pen1, 0, -10, 0, 10)
                g.DrawLine(Pen1, -10, 0, 10, 0)
            End If

            Dim segPen As Drawing.Pen
            For i As Integer = 1 To segcount
                segPen = Pen1
                ' Types 1 and 2 are drawn by the segment as curves, and every other type as a
                ' straight line from start to end.
                If segments(i).GetSegType = 1 Or segments(i).GetSegType = 2 Then
                    segments(i).DrawCurve(g, Pen1, False)
                Else
                    ' Y is negated because screen Y grows downward, so positive track Y is drawn
                    ' upward. Coordinates are rounded to whole units by CInt.
                    g.DrawLine(segPen, _
                        CInt(segments(i).GetSX(999999.99)), CInt(-segments(i).GetSY(999999.99)), _
                        CInt(segments(i).GetEX(999999.99)), CInt(-segments(i).GetEY(999999.99)))
                End If

            Next


            If bDrawX = True Then
                For i As Integer = 1 To segcount
                    segments(i).DrawXSection(g, 999, False)
                Next
            End If
            If bDrawF = True Then
                For i As Integer = 1 To segcount
                    segments(i).DrawFSection(g, clDoc.flevel)
                Next
            End If
            If bDrawW = True Then
                For i As Integer = 1 To segcount
                    segments(i).DrawWSection(g, 999, 0)
                Next
            End If
            If bDrawTSO = True Then
                For i As Integer = 1 To clDoc.tsoCount
                    ' Each TSO marker is drawn inside a graphics container, so its own rotation
                    ' and translation sit on top of the view transform and are dropped again at
                    ' EndContainer. The rotation is appended before the translation, which turns
                    ' the cross and label about the marker's own point before moving it to its
                    ' position, with Y negated.
                    gx = g.BeginContainer
                    mx = New Matrix
                    mx.Rotate(CenteLine.Degrees(clDoc.tsos(i).getRotZ(999999.99)), MatrixOrder.Append)
                    mx.Translate(clDoc.tsos(i).getTransX(999999.99), -clDoc.tsos(i).getTransY(999999.99), MatrixOrder.Append)
                    g.Transform = mx
                    g.DrawLine(Pen2, -2, 0, 2, 0)
                    g.DrawLine(Pen2, 0, -2, 0, 2)
                    g.DrawString(clDoc.tsos(i).getFileName("") & "(" & CStr(i) & ")", smallerfont, BrushW, -10, 5)
                    g.EndContainer((gx))
                Next
            End If

            If bDrawSF = True Then
                For i As Integer = 1 To segcount
                    segments(i).DrawSF(g, False)
                Next
            End If
            ' The selected segment's S/F marks are drawn last with True, even when the S/F layer
            ' is off, so they are always on top.
            segments(curseg).DrawSF(g, True)


        End If
        ' Pens, brushes and the font are created on every paint and disposed here even when
        ' nothing was drawn.
        Pen1.Dispose()
        Pen2.Dispose()
        Pen3.Dispose()
        BrushW.Dispose()
        BrushR.Dispose()
        smallerfont.Dispose()


    End Sub

    ''' <summary>
    ''' The view commands from the host only change the view fields and repaint; the segments are
    ''' never modified.
    ''' </summary>
    Public Overrides Sub OnLeft()
        PanLeft()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnRight()
        PanRight()
        pbSegs.Invalidate()
    End Sub
    Public Overrides Sub OnDown()
        PanDown()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnUp()
        PanUp()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnRotateLeft()
        RotateLeft()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnRotateRight()
        RotateRight()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnZoomIn()
        ZoomUp()
        pbSegs.Invalidate()
    End Sub

    Public Overrides Sub OnZoomOut()
        ZoomDown()
        pbSegs.Invalidate()
    End Sub

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f
    End Sub

    ''' <summary>
    ''' The local array and count are copied into clDoc before the base save, so the file includes
    ''' edits made here.
    ''' </summary>
    Public Overrides Sub OnSave()
        clDoc.segments = segments
        clDoc.segCount = segcount

        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName & " saved.")

    End Sub

    Public Overrides Sub OnSaveAs()
        clDoc.segments = segments
        clDoc.segCount = segcount

        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    ''' <summary>
    ''' The zoom step is clamped so the scale stays between 0.25 and 3.75.
    ''' </summary>
    Private Sub ZoomUp()
        zoom = zoom + 1
        If zoom > 15 Then zoom = 15
    End Sub

    Private Sub ZoomDown()
        zoom = zoom - 1
        If zoom < 1 Then zoom = 1
    End Sub

    ''' <summary>
    ''' Panning right shifts the drawing left by 100, and PanLeft does the opposite. Both clamp at
    ''' ±2000, which is at most 20 steps from centre.
    ''' </summary>
    Private Sub PanRight()
        horz = horz - 100
        If horz < -2000 Then horz = -2000
    End Sub

    Private Sub PanLeft()
        horz = horz + 100
        If horz > 2000 Then horz = 2000
    End Sub

    Private Sub PanUp()
        vert = vert + 100
        If vert > 2000 Then vert = 2000
    End Sub

    Private Sub PanDown()
        vert = vert - 100
        If vert < -2000 Then vert = -2000
    End Sub

    ''' <summary>
    ''' Rotation steps by 15 degrees. 345 goes to 360, which is kept, and the next step goes to 375,
    ''' which resets to 0. RotateLeft wraps from 0 through -15 to 345.
    ''' </summary>
    Private Sub RotateRight()
        rotate = rotate + 15
        If rotate > 360 Then rotate = 0
    End Sub

    Private Sub RotateLeft()
        rotate = rotate - 15
        If rotate < 0 Then rotate = 345
    End Sub

    ''' <summary>
    ''' One wheel notch is a Delta of 120, or one zoom step. Fractional deltas are rounded by CInt
    ''' to even: from zoom 1, a Delta of 60 gives 1.5 and rounds to 2. The result is clamped to
    ''' 1..15.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        zoom = CInt(zoom + e.Delta / 120)
        If zoom > 15 Then zoom = 15
        If zoom < 1 Then zoom = 1
        pbSegs.Invalidate()
    End Sub

    Private Sub pbWalls_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbSegs.MouseEnter
        pbSegs.Focus()
    End Sub

    ''' <summary>
    ''' Only the first toolbar button is handled, and it toggles the angle units.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim ix As Integer = ToolBar1.Buttons.IndexOf(e.Button)
        Select Case ix
            Case 0
                TogDegrees()
        End Select
    End Sub

    Private Sub TogPie()
        bPie = Not bPie
    End Sub

    ''' <summary>
    ''' Flips the units, swaps the button image between 11 and 12, and reloads the current list so
    ''' the shown angles are converted. Nothing is reloaded when no node, or a node without a Tag,
    ''' is selected.
    ''' </summary>
    Private Sub TogDegrees()
        bDegrees = Not bDegrees
        If bDegrees = True Then
            ToolBar1.Buttons(0).ImageIndex = 12
        Else
            ToolBar1.Buttons(0).ImageIndex = 11
        End If
        Dim tvn As TreeNode = tvS.SelectedNode()
        Dim oobj As Object
        If Not tvn Is Nothing AndAlso Not tvn.Tag Is Nothing Then
            oobj = tvn.Tag
            LVS.Items.Clear()
            LVS.BeginUpdate()
            If Not oobj Is Nothing Then
                oobj.LoadListView(LVS, bDegrees)
            End If
            If TypeOf oobj Is Segment Then
                setPrevValue()
                setAftValue()
            End If
            LVS.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' On a right-button release over the drawing, shows a popup whose check marks mirror the
    ''' current layer flags.
    ''' </summary>
    Private Sub TrackForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSegs.MouseUp
        If e.Button = MouseButtons.Right Then

            Dim popup As New PopupMenu
            popup.MenuCommands.AddRange(New MenuCommand() {mnuXSection, mnuWSection, mnuFSection, mnuSF, mnuTSO, mnuOrigin})
            popup.Style = VisualStyle.IDE
            mnuFSection.Checked = bDrawF
            mnuWSection.Checked = bDrawW
            mnuXSection.Checked = bDrawX
            mnuSF.Checked = bDrawSF
            mnuTSO.Checked = bDrawTSO
            mnuOrigin.Checked = bDrawOrigin
            ' Each handler is removed and then added again. Since the popup is built on every
            ' right-click, this keeps one handler per command; stacked handlers would flip a flag
            ' several times per click, and an even number of flips would cancel out.
            RemoveHandler mnuFSection.Click, AddressOf mnuFSection_Click
            RemoveHandler mnuXSection.Click, AddressOf mnuXSection_Click
            RemoveHandler mnuWSection.Click, AddressOf mnuWSection_Click
            RemoveHandler mnuSF.Click, AddressOf mnuSF_Click
            RemoveHandler mnuTSO.Click, AddressOf mnuTSO_Click
            RemoveHandler mnuOrigin.Click, AddressOf mnuOrigin_Click
            AddHandler mnuFSection.Click, AddressOf mnuFSection_Click
            AddHandler mnuXSection.Click, AddressOf mnuXSection_Click
            AddHandler mnuWSection.Click, AddressOf mnuWSection_Click
            AddHandler mnuSF.Click, AddressOf mnuSF_Click
            AddHandler mnuTSO.Click, AddressOf mnuTSO_Click
            AddHandler mnuOrigin.Click, AddressOf mnuOrigin_Click
            popup.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub mnuFSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawF = Not bDrawF
        pbSegs.Invalidate()
    End Sub


    Private Sub mnuWSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawW = Not bDrawW
        pbSegs.Invalidate()
    End Sub


    Private Sub mnuXSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawX = Not bDrawX
        pbSegs.Invalidate()
    End Sub

    Private Sub mnuSF_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawSF = Not bDrawSF
        pbSegs.Invalidate()
    End Sub

    Private Sub mnuTSO_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawTSO = Not bDrawTSO
        pbSegs.Invalidate()
    End Sub

    Private Sub mnuOrigin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawOrigin = Not bDrawOrigin
        pbSegs.Invalidate()
    End Sub


    ''' <summary>
    ''' Makes the current segment start where the previous one ends, using the same accessor pattern
    ''' as SegLockAft in the other direction. Segment 1 wraps to segment segcount. CalcEnd(True)
    ''' then recomputes the end from the new start.
    ''' </summary>
    Private Sub SegLockPrev(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 0 Then
            clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
            Dim c As Integer = curseg - 1
            If c < 1 Then c = segcount
            segments(curseg).GetSX(segments(c).GetEX(999999.99))
            segments(curseg).GetSY(segments(c).GetEY(999999.99))
            segments(curseg).GetSORadians(segments(c).GetEORadians(999999.99))
            Call segments(curseg).CalcEnd(True)
            curSegment = segments(curseg)
            UpdateListView()
            pbSegs.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The next segment wraps to the first when curseg is the last. The current segment's end is
    ''' taken from that segment's start; a straight keeps that end and takes its length from it.
    ''' </summary>
    Private Sub SegLockAft(ByVal sender As Object, ByVal e As System.EventArgs)

        If curseg > 0 Then
            clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
            Dim c As Integer
            c = curseg + 1
            If c > segcount Then c = 1
            segments(curseg).GetEX(segments(c).GetSX(999999.99))
            segments(curseg).GetEY(segments(c).GetSY(999999.99))
            segments(curseg).GetEORadians(segments(c).GetSORadians(999999.99))
            If segments(curseg).GetSegType = 0 Then segments(curseg).CalcLength() Else segments(curseg).CalcEnd(True)
            curSegment = segments(curseg)
            UpdateListView()
            pbSegs.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Makes the current segment end at segment 1's start, which closes the loop when applied to
    ''' the last segment. Unlike SegLockAft, the orientation is passed through the degree accessors,
    ''' and curSegment is not reassigned.
    ''' </summary>
    Private Sub segLock1st(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 0 Then
            clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
            Dim c As Integer = 1
            segments(curseg).GetEX(segments(c).GetSX(999999.99))
            segments(curseg).GetEY(segments(c).GetSY(999999.99))
            segments(curseg).GetEODegrees(segments(c).GetSODegrees(999999.99))
            ' A straight segment (type 0) keeps the new end and recomputes its length, while other
            ' types recompute their end.
            If segments(curseg).GetSegType = 0 Then segments(curseg).CalcLength() Else segments(curseg).CalcEnd(True)
            UpdateListView()
            pbSegs.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' After a Yes answer, removes the current segment and closes the gap. Deletion needs curseg
    ''' between 1 and 100 and more than one segment.
    ''' </summary>
    Private Sub segDelete(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SegArray(segments.GetUpperBound(0)) As Segment
        Dim answer As Boolean
        Dim count As Integer
        If curseg > 0 And curseg <= 100 And segcount > 1 Then
            answer = False
            answer = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Delete segement") = MsgBoxResult.Yes
            If answer = True Then
                clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
                ' The slot is set to Nothing. Indices 0..segcount are copied aside, the live slots
                ' are cleared, and the non-Nothing entries are packed back from index 1. Deleting
                ' segment 2 of 4 leaves the old segments 1, 3 and 4 at indices 1, 2 and 3, with
                ' segcount 3.
                segments.SetValue((Nothing), curseg)
                'copy segment array to second Array to remove possible gap'
                System.Array.Copy(segments, SegArray, segcount + 1)
                'Clear existingSegment Array
                System.Array.Clear(segments, 1, segcount + 1)
                count = 0
                For i As Integer = 1 To segcount
                    If Not SegArray(i) Is Nothing Then
                        count = count + 1
                        segments(count) = SegArray(i)
                    End If
                Next
                segcount = count
                clDoc.segments = segments
                clDoc.segCount = segcount
                ' The selection moves to the segment before the deleted one, and deleting segment
                ' 1 selects the new segment 1.
                curseg = curseg - 1
                If segcount < 1 Then
                    curseg = 0
                End If
                If curseg < 1 And segcount > 0 Then
                    curseg = 1
                End If
                
            End If
        End If
        ' The tree is rebuilt and the drawing repainted even when the deletion is declined or not
        ' allowed.
        LoadTreeView()
        pbSegs.Invalidate()
    End Sub

    ''' <summary>
    ''' Moving does not wrap: the first segment cannot move up, and the last cannot move down.
    ''' Neither move pushes an undo snapshot.
    ''' </summary>
    Private Sub MoveUp(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 1 Then
            Seg_MoveUp()
        End If
    End Sub
    Private Sub MoveDn(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg < segcount Then
            Seg_MoveDn()
        End If
    End Sub
    ''' <summary>
    ''' Appends a copy of the current segment at the end of the chain and selects it. The XML node
    ''' is cloned so the copy does not share it. Copying needs curseg between 1 and 99.
    ''' </summary>
    Private Sub segCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 0 And curseg < 100 Then
            clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
            Dim c As Segment = segments(curseg)
            segcount = segcount + 1
            curseg = segcount
            Dim d As XmlNode = c.GetXMLNode
            Dim skin As XmlNode = d.Clone
            segments(curseg) = New Segment(skin)
            segments(curseg).SetAll(c.GetEX(999999.99), c.GetEY(999999.99), c.GetEORadians(999999.99), c.GetAngleRadians(999, True), c.GetRadius(999999.99), c.GetSegType)
            ' The copy starts at the end of the old last segment, not at the source's position.
            ' Only the angle, radius and type from SetAll stay in effect. Copying segment 2 when
            ' segcount is 6 gives segment 7, which continues from segment 6.
            segments(curseg).GetSX(segments(curseg - 1).GetEX(999999.99))
            segments(curseg).GetSY(segments(curseg - 1).GetEY(999999.99))
            segments(curseg).GetSODegrees(segments(curseg - 1).GetEODegrees(999999.99))
            segments(curseg).CalcEnd(True)
            clDoc.segments = segments
            clDoc.segCount = segcount
        End If
        LoadTreeView()
        pbSegs.Invalidate()
    End Sub
    ''' <summary>
    ''' Swaps the current segment with the one above it, first in the array and then in the tree.
    ''' </summary>
    Private Sub Seg_MoveUp()
        If curseg > 1 Then
            segments(curseg) = prevSeg
            segments(curseg - 1) = curSegment
            prevSeg = segments(curseg - 1)
            curSegment = segments(curseg)
            segXmlNode = curSegment.GetXMLNode
            Dim index As Integer
            ' The labels stay with their positions while the nodes trade places. The clone of
            ' curNode carries the current segment's Tag with the upper label, and the upper node
            ' carries the previous segment's Tag with the lower label.
            Dim tn As TreeNode = curNode.PrevNode
            Dim tn_clone As TreeNode = curNode.Clone
            tn_clone.Text = tn.Text
            tn.Text = curNode.Text
            tvS.BeginUpdate()
            index = tvS.Nodes(0).Nodes.IndexOf(tn)
            tvS.Nodes(0).Nodes.Remove(tn)
            tvS.Nodes(0).Nodes.Remove(curNode)
            tvS.Nodes(0).Nodes.Insert(index, tn)
            tvS.Nodes(0).Nodes.Insert(index, tn_clone)
            ' Selecting the clone raises AfterSelect, which reads the upper label and moves curseg
            ' down by one, with new neighbours. curseg is never changed directly here.
            tvS.SelectedNode = tn_clone
            tvS.EndUpdate()
            UpdateListView()
            pbSegs.Invalidate()
            tvS.Focus()
        End If
    End Sub
    Private Sub Seg_MoveDn()
        If curseg < segcount Then
            segments(curseg) = aftSeg
            segments(curseg + 1) = curSegment
            aftSeg = segments(curseg + 1)
            curSegment = segments(curseg)
            segXmlNode = curSegment.GetXMLNode
            Dim index As Integer

            ' Same label swap as Seg_MoveUp, but the clone is inserted after the next node, so
            ' selecting it moves curseg up by one.
            Dim tn As TreeNode = curNode.NextNode
            Dim tn_clone As TreeNode = curNode.Clone
            tn_clone.Text = tn.Text
            tn.Text = curNode.Text
            tvS.BeginUpdate()
            index = tvS.Nodes(0).Nodes.IndexOf(curNode)
            tvS.Nodes(0).Nodes.Remove(tn)
            tvS.Nodes(0).Nodes.Remove(curNode)
            tvS.Nodes(0).Nodes.Insert(index, tn_clone)
            tvS.Nodes(0).Nodes.Insert(index, tn)
            tvS.SelectedNode = tn_clone
            tvS.EndUpdate()
            UpdateListView()
            pbSegs.Invalidate()
            tvS.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the list for the selected node, including the neighbour columns for a segment. It
    ''' expects a node to be selected, because the Tag is read without a check.
    ''' </summary>
    Sub UpdateListView()
        Dim tvn As TreeNode
        Dim oobj As Object
        tvn = tvS.SelectedNode()
        oobj = tvn.Tag
        LVS.Items.Clear()
        LVS.BeginUpdate()
        If Not oobj Is Nothing Then
            oobj.LoadListView(LVS, bDegrees)
        End If
        If TypeOf oobj Is Segment Then
            setPrevValue()
            setAftValue()
        End If
        LVS.EndUpdate()
    End Sub
    ''' <summary>
    ''' Rebuilds the context menu on each opening. Items are added only when it opens over the tree
    ''' on a Segment node. curNode is also set here, so the commands act on that node.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ContextMenu1.MenuItems.Clear()
        If ContextMenu1.SourceControl Is tvS Then
            Dim tvn As TreeNode = tvS.SelectedNode()
            curNode = tvn
            Dim oobj As Object = Nothing
            If Not tvn Is Nothing Then oobj = tvn.Tag
            If Not oobj Is Nothing Then
                If TypeOf oobj Is Segment Then
                    ContextMenu1.MenuItems.Add(mnuCopy)
                    ContextMenu1.MenuItems.Add(mnuDel)
                    ContextMenu1.MenuItems.Add(mnuLockPrev)
                    ContextMenu1.MenuItems.Add(mnuLockAft)
                    ContextMenu1.MenuItems.Add(mnuLock1st)
                    ContextMenu1.MenuItems.Add(mnuMoveUp)
                    ContextMenu1.MenuItems.Add(mnuMoveDn)
                    ContextMenu1.MenuItems.Add(mnuSplit)

                End If
            End If
        End If
        
    End Sub

    ''' <summary>
    ''' Writes the local array and count back so other tabs see the edits; closing does the same.
    ''' </summary>
    Public Overrides Sub OnDeactivateTab()
        clDoc.segments = segments
        clDoc.segCount = segcount
    End Sub
    Private Sub frmSegmentEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        clDoc.segments = segments
        clDoc.segCount = segcount
    End Sub
    ''' <summary>
    ''' Re-reads the array, which another tab may have changed. curseg is clamped to the new count
    ''' before the neighbours and the tree are rebuilt.
    ''' </summary>
    Public Overrides Sub OnActivateTab()
        segments = clDoc.segments
        If curseg > clDoc.segCount Then
            curseg = clDoc.segCount

        End If
        segcount = clDoc.segCount
        curSegment = segments(curseg)
        If curseg > 1 Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        segXmlNode = curSegment.GetXMLNode
        LoadTreeView()
    End Sub

    ''' <summary>
    ''' The base undo restores clDoc, and this form then re-reads it the same way as on activation.
    ''' The zoom is also reset to 1, and the whole form is invalidated.
    ''' </summary>
    Public Overrides Sub OnUndo()
        MyBase.OnUndo()
        segments = clDoc.segments
        If curseg > clDoc.segCount Then
            curseg = clDoc.segCount
        End If
        segcount = clDoc.segCount
        curSegment = segments(curseg)
        If curseg > 1 Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        segXmlNode = curSegment.GetXMLNode
        zoom = 1
        LoadTreeView()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Splits the current segment into two halves and inserts the second half, segB, right after
    ''' it. segB starts from a clone of the segment's XML and its values.
    ''' </summary>
    Private Sub segSplit(ByVal sender As Object, ByVal e As EventArgs)
        Dim count As Integer
        Dim SegA As Segment
        Dim SegArrayPre(segments.GetUpperBound(0)) As Segment
        Dim SegArrayAft(segments.GetUpperBound(0)) As Segment
        If curseg > 0 Then
            clDoc.CL_Undo.Push(clDoc.XmlDocument, segments, segcount, curseg, clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
            SegA = segments(curseg)
            Dim t As XmlNode
            t = SegA.GetXMLNode
            Dim clone As XmlNode = t.Clone
            Dim segB As New Segment(clone)
            segB.SetAll(SegA.GetEX(999999.99), SegA.GetEY(999999.99), SegA.GetEORadians(999999.99), SegA.GetAngleRadians(999, True), SegA.GetRadius(999999.99), SegA.GetSegType)
            If segB.GetSegType = 1 _
            Or segB.GetSegType = 2 Then
                ' For an arc of up to π radians, the first part's end orientation becomes its
                ' start plus half the angle. For example, a start of 0.5 with an angle of 1.2
                ' gives 1.1. segB starts at that end with the first part's recomputed angle.
                If segB.Angle <= CenteLine.Radians(180#) Then
                    SegA.GetEORadians(SegA.Angle / 2 + SegA.GetSORadians(999999.99))
                    SegA.CalcEnd(True)
                    segB.GetSORadians(SegA.GetEORadians(999999.99))
                    segB.GetSX(SegA.GetEX(999999.99))
                    segB.GetSY(SegA.GetEY(999999.99))
                    segB.GetAngleRadians(SegA.GetAngleRadians(999, False), False)
                    segB.CalcEnd(True)
                Else
                    ' For arcs over π, π is also subtracted: a start of 0 with an angle of 4.0
                    ' gives an end orientation of about -1.14159. segB takes the first part's
                    ' Angle.
                    SegA.GetEORadians(SegA.Angle / 2 + SegA.GetSORadians(999999.99) - CenteLine.Radians(180#))
                    SegA.CalcEnd(True)
                    segB.GetSORadians(SegA.GetEORadians(999999.99))
                    segB.GetSX(SegA.GetEX(999999.99))
                    segB.GetSY(SegA.GetEY(999999.99))
                    segB.Angle = SegA.Angle
                    segB.CalcEnd(True)

                End If

            Else
                ' A straight is halved: a length of 100 gives 50, and segB starts at the new end
                ' with the same 50.
                SegA.GetLength(SegA.GetLength(999999.99) / 2)
                segB.GetSX(SegA.GetEX(999999.99))
                segB.GetSY(SegA.GetEY(999999.99))
                segB.GetLength(SegA.GetLength(999999.99))

            End If
            ' Indices 0..curseg go to one array, and curseg+1..segcount go to another from index
            ' 1. The segments are packed back with segB between them. Splitting segment 2 of 4
            ' gives 1, 2, segB, 3, 4 and segcount 5.
            System.Array.Copy(segments, SegArrayPre, curseg + 1)
            System.Array.Copy(segments, curseg + 1, SegArrayAft, 1, segcount - curseg)
            System.Array.Clear(segments, 0, segcount + 1)
            segcount = segcount + 1
            count = 0
            For i As Integer = 1 To curseg
                If Not SegArrayPre(i) Is Nothing Then
                    count = count + 1
                    segments(count) = SegArrayPre(i)
                End If
            Next
            segments(curseg + 1) = segB
            count = count + 1
            ' segcount has already been raised, so this loop reads one entry past the copied ones.
            ' That slot is Nothing and is skipped.
            For i As Integer = 1 To segcount - curseg
                If Not SegArrayAft(i) Is Nothing Then
                    count = count + 1
                    segments(count) = SegArrayAft(i)
                End If

            Next
            clDoc.segments = segments
            clDoc.segCount = segcount
        End If
        LoadTreeView()
        pbSegs.Invalidate()
    End Sub

End Class
