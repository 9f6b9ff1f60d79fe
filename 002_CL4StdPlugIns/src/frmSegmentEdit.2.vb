' Provides a docked document form for editing a closed chain of track segments, which are held in
' a 1-based array shared with the document. A tree view lists the segments, a list view shows the
' selected item's properties with the previous and next segments alongside, and a picture box
' draws the whole chain under adjustable pan, zoom and rotation. Selecting a tree node sets the
' current index and its wrap-around neighbours. The list-view edits, lock commands, copy and
' delete write back into those segments and then repaint. Right-click menus on the drawing and the
' tree toggle the drawing layers or offer the segment commands.
Imports System.Xml
Imports CL4Lib
Imports System.Drawing.Drawing2D


Public Class frmSegmentEdit
    Inherits CLTrkDocForm

    ''' <summary>
    ''' Segment that was current when the form loaded; its XML node is read once into segXmlNode.
    ''' </summary>
    Dim curSegment As Segment
    ''' <summary>
    ''' Same array as clDoc.segments, indexed 1 to segcount; slot 0 is not used as a segment.
    ''' </summary>
    Dim segments() As Segment
    Dim segXmlNode As XmlNode
    Dim zoom As Integer
    Dim horz As Integer
    Dim vert As Integer
    Dim rotate As Integer
    ''' <summary>
    ''' prevSeg and aftSeg are the neighbours of curseg, wrapping from 1 to segcount and back, and
    ''' fill the extra list-view columns.
    ''' </summary>
    Dim prevSeg As Segment
    Dim aftSeg As Segment
    ''' <summary>
    ''' Index of the current segment; 0 only after a delete that leaves no segments.
    ''' </summary>
    Dim curseg As Integer
    Dim segcount As Integer
    Dim curNode As TreeNode
    Dim clDoc As ClTrkDocument
    Dim mainform As CL4Mainform
    Dim mnuCut As New MenuItem("Cut")
    Dim mnuCopy As New MenuItem("Copy")
    Dim mnuDel As New MenuItem("Delete")
    Dim mnuPaste As New MenuItem("Paste")
    Dim mnuLock1st As New MenuItem("Lock to 1st")
    Dim mnuLockPrev As New MenuItem("Lock to Previous")
    Dim mnuLockAft As New MenuItem("Lock to After")
    Dim mnuFSection As New Crownwood.Magic.Menus.MenuCommand("F-Section")
    Dim mnuXSection As New Crownwood.Magic.Menus.MenuCommand("X-Sections")
    Dim mnuWSection As New Crownwood.Magic.Menus.MenuCommand("W-Sections")
    Dim mnuSF As New Crownwood.Magic.Menus.MenuCommand("S/F Segments")
    Dim mnuTSO As New Crownwood.Magic.Menus.MenuCommand("TSO")
    Dim mnuOrigin As New Crownwood.Magic.Menus.MenuCommand("Origin")
    Dim bDegrees As Boolean
    Dim bPie As Boolean
    ''' <summary>
    ''' Node stored by Cut; the Paste menu item is offered only while its tag is a Segment.
    ''' </summary>
    Dim cutNode As TreeNode
    ''' <summary>
    ''' Reads the segments from the document before anything else, because LoadTreeView and every
    ''' later handler index into this array.
    ''' </summary>
    Private Sub frmSegmentEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clDoc = GetDocument()
        segments = clDoc.segments
        curseg = clDoc.curSeg

        ' Raises a document index below 1 to 1, so the first segment is current when the document
        ' has none set.
        If curseg < 1 Then curseg = 1
        segcount = clDoc.segCount
        curSegment = segments(curseg)
        ' Neighbours wrap around: with 5 segments and curseg 1, prevSeg is segment 5 and aftSeg is
        ' segment 2.
        If (curseg > 1) Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If (curseg = segcount) Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        bPie = False
        bDegrees = False
        segXmlNode = curSegment.GetXMLNode
        zoom = 1
        horz = 0
        vert = 0
        rotate = 0

        LoadTreeView()

        ' These items are attached to the tree's context menu by ContextMenu1_Popup; each handler
        ' is added once here.
        AddHandler mnuLock1st.Click, AddressOf segLock1st
        AddHandler mnuLockPrev.Click, AddressOf SegLockPrev
        AddHandler mnuLockAft.Click, AddressOf SegLockAft
        AddHandler mnuDel.Click, AddressOf segDelete
        AddHandler mnuCopy.Click, AddressOf segCopy
        AddHandler mnuCut.Click, AddressOf segCut
        AddHandler mnuPaste.Click, AddressOf segPaste
        Me.Dock = System.Windows.Forms.DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch under one "Segments" root; each segment adds its own nodes,
    ''' given its 1-based index. The property list is cleared as well, since its node may no longer
    ''' exist.
    ''' </summary>
    Public Sub LoadTreeView()

        Dim i As Integer

        tvS.Nodes.Clear()
        LVS.Items.Clear()

        tvS.Nodes.Add(New TreeNode("Segments"))

        For i = 1 To segcount
            segments(i).LoadTreeView(tvS.Nodes(0), i)
        Next

    End Sub

    ''' <summary>
    ''' Fills the property list for whatever object the node's Tag holds, calling LoadListView on it
    ''' late-bound. For a Segment it also sets the current index and neighbours and shows the two
    ''' neighbour columns.
    ''' </summary>
    Private Sub tvX_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvS.AfterSelect
        Dim tn As TreeNode
        tn = e.Node
        Dim nodeText As String = tn.Text
        curNode = e.Node
        Dim any As Object = tn.Tag
        Dim iSegNum As Integer
        LVS.Items.Clear()
        LVS.BeginUpdate()
        ' The neighbour columns are hidden for every node, then widened again only for segments.
        chPrev.Width = 0
        chAft.Width = 0
        If TypeOf any Is Segment Then
            ' Segment node text is expected to hold its number after the first eight characters;
            ' Val reads the leading digits of the rest.
            nodeText = nodeText.Substring(8, nodeText.Length - 8)
            iSegNum = Val(nodeText)
            curseg = iSegNum
            If (curseg > 1) Then
                prevSeg = segments(curseg - 1)
            Else
                prevSeg = segments(segcount)
            End If
            If (curseg = segcount) Then
                aftSeg = segments(1)
            Else
                aftSeg = segments(curseg + 1)
            End If
            chPrev.Width = 125
            chAft.Width = 125
        End If
        If (Not (any Is Nothing)) Then
            any.LoadListView(LVS, bDegrees)
        End If


        If TypeOf any Is Segment Then
            setPrevValue()
            setAftValue()
        End If

        pbSegs.Invalidate()
        LVS.EndUpdate()
    End Sub

    ''' <summary>
    ''' Opens a dialog on the double-clicked property and passes the new text back to the selected
    ''' node's object through UpdateProp. An empty result means the edit was cancelled and nothing
    ''' changes.
    ''' </summary>
    Private Sub LVS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVS.DoubleClick
        Dim fev As New frmEditValue
        Dim newValue As String
        Dim lvis As New ListView.SelectedListViewItemCollection(LVS)
        Dim any As Object

        fev.setProperties(lvis(0).Text(), lvis(0).SubItems(1).Text())
        fev.ShowDialog()
        newValue = fev.getProperites()
        If newValue = "" Then
            Exit Sub
        End If
        lvis(0).SubItems(1).Text = newValue
        any = curNode.Tag
        any.UpdateProp(lvis(0).Text, newValue, bDegrees)
        ' Rebuilds the object's XML after the property change; the returned node is not kept.
        any.GetXMLNode()
        pbSegs.Invalidate()
    End Sub

    ''' <summary>
    ''' Writes the previous segment's values into the list's neighbour column; the function returns
    ''' no value.
    ''' </summary>
    Public Function setPrevValue()
        prevSeg.SetPrevAft_ListView(LVS, bDegrees)
    End Function

    Public Function setAftValue()
        aftSeg.SetPrevAft_ListView(LVS, bDegrees)
    End Function

    ''' <summary>
    ''' Draws every layer in drawing units. The origin sits at 400 pixels plus the pan offset, the
    ''' scale is zoom/4 and rotation is applied in degrees. Y values are negated so positive Y
    ''' points up on screen.
    ''' </summary>
    Private Sub pbSegs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbSegs.Paint
        'Set up pens
        Dim penBlue As Pen = New Pen(Color.Blue, 1)
        Dim penBlack As Pen = New Pen(Color.Black, 1)
        Dim penOutline As Pen = New Pen(Color.DarkSlateGray, 1)
        Dim i As Integer
        Dim g As Graphics = e.Graphics
        Dim lgb As LinearGradientBrush = New LinearGradientBrush(Me.ClientRectangle, Color.SteelBlue, Color.SteelBlue, LinearGradientMode.Horizontal)
        Dim lgbO As LinearGradientBrush = New LinearGradientBrush(Me.ClientRectangle, Color.Red, Color.Red, LinearGradientMode.Horizontal)
        Dim lblFont As Font = New Font("Times New Roman", 8)
        Dim sc As System.Drawing.Drawing2D.GraphicsContainer

        If bPaint Then
            g.TranslateTransform(400 + horz, 400 + vert)
            ' Zoom runs 1 to 15, so the scale runs from 0.25 to 3.75; zoom 4 draws at 1:1.
            g.ScaleTransform(CSng(zoom / 4), zoom / 4)
            g.RotateTransform(rotate)
            If bDrawOrigin Then
                g.DrawLine(penBlue, 0, -10, 0, 10)
                g.DrawLine(penBlue, -10, 0, 10, 0)
            End If

            For i = 1 To segcount
                Dim penSeg As Pen = penBlue
                ' Segment types 1 and 2 draw themselves as curves; every other type is drawn here
                ' as a straight line from start to end.
                If (segments(i).GetSegType = 1 Or segments(i).GetSegType = 2) Then
                    segments(i).DrawCurve(g, penBlue, False)
                Else
                    g.DrawLine(penSeg, segments(i).GetSX(999999.99), -segments(i).GetSY(999999.99), segments(i).GetEX(999999.99), -segments(i).GetEY(999999.99))
                End If
            Next
            If (bDrawX = True) Then
                For i = 1 To segcount
                    segments(i).DrawXSection(g, 999, False)
                Next
            End If
            If bDrawF = True Then
                For i = 1 To segcount
                    segments(i).DrawFSection(g, clDoc.flevel)
                Next
            End If
            If bDrawW = True Then
                For i = 1 To segcount
                    segments(i).DrawWSection(g, 999, 0)
                Next
            End If
            ' Each TSO marker is placed by its own rotate-then-translate matrix. Assigning
            ' g.Transform replaces the view transform inside the container, and EndContainer
            ' restores it for the layers drawn after.
            If bDrawTSO = True Then
                For i = 1 To clDoc.tsoCount
                    sc = g.BeginContainer
                    Dim rotPointMatrix As New Matrix
                    rotPointMatrix.Rotate(CenteLine.Degrees(clDoc.tsos(i).getRotZ(999999.99)), System.Drawing.Drawing2D.MatrixOrder.Append)
                    rotPointMatrix.Translate(clDoc.tsos(i).getTransX(999999.99), -clDoc.tsos(i).getTransY(999999.99), System.Drawing.Drawing2D.MatrixOrder.Append)
                    g.Transform = rotPointMatrix
                    g.DrawLine(penBlack, -2, 0, 2, 0)
                    g.DrawLine(penBlack, 0, -2, 0, 2)
                    g.DrawString(clDoc.tsos(i).getFileName("") + "(" + CStr(i) + ")", lblFont, lgb, -10, 5)
                    g.EndContainer(sc)
                Next
            End If
            If bDrawSF = True Then
                For i = 1 To segcount
                    segments(i).DrawSF(g, False)
                Next
            End If
        End If
        ' Pens, brushes and the font are created on every paint, so they are disposed here to
        ' release their GDI handles.
        penBlue.Dispose()
        penBlack.Dispose()
        penOutline.Dispose()
        lgb.Dispose()
        lgbO.Dispose()
        lblFont.Dispose()
    End Sub

    ''' <summary>
    ''' Each navigation override only changes the view state and repaints; the segment data is
    ''' untouched.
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
    ''' <summary>
    ''' Must be called before OnSave or OnSaveAs, because both write to the main form's output.
    ''' </summary>
    Public Sub SetProp(ByVal f As CL4Mainform)
        mainform = f
    End Sub

    Public Overrides Sub OnSave()
        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    ''' <summary>
    ''' Zoom changes by one step and is clamped to 1 through 15.
    ''' </summary>
    Private Sub ZoomUp()
        zoom = zoom + 1
        If (zoom > 15) Then zoom = 15
    End Sub

    Private Sub ZoomDown()
        zoom = zoom - 1
        If (zoom < 1) Then zoom = 1
    End Sub

    ''' <summary>
    ''' Panning moves 100 units per step and is clamped to plus or minus 2000. Panning right lowers
    ''' horz, which shifts the drawing toward the left.
    ''' </summary>
    Private Sub PanRight()
        horz = horz - 100
        If (horz < -2000) Then horz = -2000
    End Sub

    Private Sub PanLeft()
        horz = horz + 100
        If (horz > 2000) Then horz = 2000
    End Sub

    Private Sub PanUp()
        vert = vert + 100
        If (vert > 2000) Then vert = 2000
    End Sub

    Private Sub PanDown()
        vert = vert - 100
        If (vert < -2000) Then vert = -2000
    End Sub

    ''' <summary>
    ''' Rotation moves in 15-degree steps. Going right from 345 gives 360, and the next step wraps
    ''' to 0. Going left from 0 wraps to 345.
    ''' </summary>
    Private Sub RotateRight()
        rotate = rotate + 15
        If (rotate > 360) Then rotate = 0
    End Sub

    Private Sub RotateLeft()
        rotate = rotate - 15
        If (rotate < 0) Then rotate = 345
    End Sub

    ''' <summary>
    ''' One wheel notch reports a Delta of 120, so each notch changes zoom by 1 within the same 1 to
    ''' 15 limits.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        zoom = CInt(zoom + e.Delta / 120)
        If zoom > 15 Then zoom = 15
        If zoom < 1 Then zoom = 1
        pbSegs.Invalidate()
    End Sub

    ''' <summary>
    ''' Gives the drawing focus whenever the pointer enters it.
    ''' </summary>
    Private Sub pbWalls_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbSegs.MouseEnter
        pbSegs.Focus()
    End Sub

    ''' <summary>
    ''' Only the first toolbar button is handled; it switches the list between degrees and radians.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim ibutton As Integer

        ibutton = ToolBar1.Buttons.IndexOf(e.Button)
        Select Case ibutton
            Case 0
                TogDegrees()
        End Select
    End Sub

    Private Sub TogPie()
        bPie = Not bPie
    End Sub

    ''' <summary>
    ''' Swaps the button image between indexes 12 and 11 to show the unit. It then reloads the
    ''' property list so every angle is shown in the new unit.
    ''' </summary>
    Private Sub TogDegrees()
        bDegrees = Not bDegrees
        If bDegrees Then
            ToolBar1.Buttons(0).ImageIndex = 12
        Else
            ToolBar1.Buttons(0).ImageIndex = 11
        End If
        Dim tn As TreeNode
        ' With no selected tree node the list is left empty.
        tn = tvS.SelectedNode
        Dim any As Object = Nothing
        If Not (tn Is Nothing) Then any = tn.Tag
        LVS.Items.Clear()

        LVS.BeginUpdate()

        If (Not (any Is Nothing)) Then
            any.LoadListView(LVS, bDegrees)
        End If
        If TypeOf any Is Segment Then
            setPrevValue()
            setAftValue()
        End If

        LVS.EndUpdate()

    End Sub

    ''' <summary>
    ''' Shows the layer menu on right-click, with each item checked to match its current draw flag.
    ''' </summary>
    Private Sub TrackForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbSegs.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim TestPopup As New Crownwood.Magic.Menus.PopupMenu
            TestPopup.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {mnuXSection, mnuWSection, mnuFSection, mnuSF, mnuTSO, mnuOrigin})
            TestPopup.Style = Crownwood.Magic.Common.VisualStyle.IDE
            mnuFSection.Checked = bDrawF
            mnuWSection.Checked = bDrawW
            mnuXSection.Checked = bDrawX
            mnuSF.Checked = bDrawSF
            mnuTSO.Checked = bDrawTSO
            mnuOrigin.Checked = bDrawOrigin
            ' Removing each handler before adding it keeps exactly one handler per item, however
            ' many times the menu is shown. Without this, a single click would toggle its flag
            ' several times.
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
            TestPopup.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub
    ''' <summary>
    ''' Each layer item flips its flag and repaints; the flag is read by pbSegs_Paint.
    ''' </summary>
    Private Sub mnuFSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawF = Not bDrawF
        pbSegs.Invalidate()
    End Sub
    Private Sub mnuWSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawW = Not bDrawW
        pbSegs.Invalidate()
    End Sub
    Private Sub mnuXSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawX = Not bDrawX
        pbSegs.Invalidate()
    End Sub
    Private Sub mnuSF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawSF = Not bDrawSF
        pbSegs.Invalidate()
    End Sub
    Private Sub mnuTSO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawTSO = Not bDrawTSO
        pbSegs.Invalidate()
    End Sub
    Private Sub mnuOrigin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        bDrawOrigin = Not bDrawOrigin
        pbSegs.Invalidate()
    End Sub
    ''' <summary>
    ''' Joins the current segment to the previous one, wrapping to the last segment for segment 1.
    ''' The previous segment's end X, end Y and exit angle are passed into the current segment's
    ''' start accessors.
    ''' </summary>
    Private Sub SegLockPrev(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 0 Then

            Dim preseg As Integer
            preseg = curseg - 1
            If preseg < 1 Then preseg = segcount
            segments(curseg).GetSX(segments(preseg).GetEX(999999.99))
            segments(curseg).GetSY(segments(preseg).GetEY(999999.99))
            segments(curseg).GetSORadians(segments(preseg).GetEORadians(999999.99))
            UpdateListView()
            pbSegs.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Joins the next segment, wrapping to segment 1 after the last, to the current segment's end
    ''' position and exit angle. The next segment's start values change and the current segment's do
    ''' not.
    ''' </summary>
    Private Sub SegLockAft(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aftIndex As Integer
        If curseg > 0 Then


            aftIndex = curseg + 1
            If aftIndex > segcount Then aftIndex = 1
            segments(aftIndex).GetSX(segments(curseg).GetEX(999999.99))
            segments(aftIndex).GetSY(segments(curseg).GetEY(999999.99))
            segments(aftIndex).GetSORadians(segments(curseg).GetEORadians(999999.99))
            UpdateListView()
            pbSegs.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Closes the chain onto segment 1. The current segment's end X, end Y and exit angle are set
    ''' from the first segment's start values, and its length is recalculated.
    ''' </summary>
    Private Sub segLock1st(ByVal sender As Object, ByVal e As System.EventArgs)
        If curseg > 0 Then
            Dim first As Integer = 1
            segments(curseg).GetEX(segments(first).GetSX(999999.99))
            segments(curseg).GetEY(segments(first).GetSY(999999.99))
            segments(curseg).GetEODegrees(segments(first).GetSODegrees(999999.99))
            segments(curseg).CalcLength()
            UpdateListView()
            pbSegs.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, removes the current segment and packs the rest down to keep indexes
    ''' contiguous. Nothing happens unless the index is between 1 and 100 and more than one segment
    ''' exists. The tree is rebuilt even when the user answers No.
    ''' </summary>
    Private Sub segDelete(ByVal sender As Object, ByVal e As System.EventArgs)
        If (curseg > 0) And (curseg <= 100) And (segcount > 1) Then
            Dim bDelete As Boolean
            Dim i As Integer
            Dim iSegCount As Integer
            Dim tempseg(101) As Segment
            bDelete = False
            bDelete = (MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Delete segement") = MsgBoxResult.Yes)
            If (bDelete = True) Then
                ' Marks the deleted slot as Nothing, copies the array to a temporary one, clears
                ' it, and copies back only the filled slots. Example: with 4 segments and curseg
                ' 2, old slots 1, 3 and 4 become 1, 2 and 3.
                segments.SetValue(Nothing, curseg)
                System.Array.Copy(segments, tempseg, segcount + 1)
                System.Array.Clear(segments, 1, segcount + 1)
                iSegCount = 0
                For i = 1 To segcount
                    If (Not (tempseg(i) Is Nothing)) Then
                        iSegCount = iSegCount + 1
                        segments(iSegCount) = tempseg(i)
                    End If
                Next
                segcount = iSegCount
                clDoc.segments = segments
                clDoc.segCount = segcount
                ' The current index moves back one and is held at 1 or above while segments
                ' remain. In the example above, curseg becomes 1.
                curseg = curseg - 1
                If (segcount < 1) Then curseg = 0
                If (curseg < 1 And segcount > 0) Then
                    curseg = 1
                End If
            End If
        End If

        LoadTreeView()
        pbSegs.Invalidate()

    End Sub
    ''' <summary>
    ''' Appends a copy of the current segment after the last one and makes the copy current.
    ''' Example: with 5 segments, copying segment 2 creates segment 6, which starts where segment 5
    ''' ends.
    ''' </summary>
    Private Sub segCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        If (curseg > 0) And (curseg < 100) Then

            Dim tSeg As Segment
            tSeg = segments(curseg)
            segcount = segcount + 1
            curseg = segcount
            Dim oldnode As XmlNode = tSeg.GetXMLNode
            Dim nnode As XmlNode = oldnode.Clone
            segments(curseg) = New Segment(nnode)
            ' Takes its shape values (position, angle, radius, type) from the source segment. Its
            ' start is then moved to the old last segment's end, and CalcEnd recomputes its end
            ' from that start.
            segments(curseg).SetAll(tSeg.GetEX(999999.99), tSeg.GetEY(999999.99), tSeg.GetEORadians(999999.99), tSeg.GetAngleRadians(999, True), tSeg.GetRadius(999999.99), tSeg.GetSegType)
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
    ''' Records the node for a later paste; the segment array is not changed.
    ''' </summary>
    Private Sub segCut(ByVal sender As Object, ByVal e As System.EventArgs)
        cutNode = curNode
    End Sub
    Private Sub segPaste(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tSeg(101) As Segment
    End Sub

    ''' <summary>
    ''' Reloads the property list for the selected tree node, with neighbour columns for segments.
    ''' It expects a node to be selected.
    ''' </summary>
    Public Sub UpdateListView()
        Dim tn As TreeNode = tvS.SelectedNode
        Dim any As Object = tn.Tag
        LVS.Items.Clear()
        LVS.BeginUpdate()

        If (Not (any Is Nothing)) Then 'The info table
            any.LoadListView(LVS, bDegrees)
        End If
        If TypeOf any Is Segment Then
            setPrevValue()
            setAftValue()
        End If

        LVS.EndUpdate()

    End Sub

    ''' <summary>
    ''' Rebuilds the tree's context menu on each opening, and only for nodes whose tag is a Segment.
    ''' The right-clicked selection becomes curNode so that Cut applies to it.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim nd As TreeNode
        Dim any As Object
        ContextMenu1.MenuItems.Clear()
        If ContextMenu1.SourceControl Is tvS Then
            nd = tvS.SelectedNode
            If nd Is Nothing Then Exit Sub
            curNode = nd
            any = nd.Tag
            If Not any Is Nothing Then
                If TypeOf any Is Segment Then
                    ContextMenu1.MenuItems.Add(mnuCopy)
                    ContextMenu1.MenuItems.Add(mnuDel)
                    ContextMenu1.MenuItems.Add(mnuLockPrev)
                    ContextMenu1.MenuItems.Add(mnuLockAft)
                    ContextMenu1.MenuItems.Add(mnuLock1st)

                    If (Not (cutNode Is Nothing)) Then
                        If TypeOf cutNode.Tag Is Segment Then
                            ContextMenu1.MenuItems.Add(mnuPaste)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class
