''' <summary>
''' Base of the editor windows opened by the WSectionEdit, TSOEdit and TSDEdit plug-ins. It keeps
''' the main form given by SetProp and works the editor's controls given by SetControls: selecting
''' a tree node lists its object's values, a double-click on a value edits it in frmEditValue after
''' an undo snapshot, a selected value shows its hint, and the CLDocForm commands pan, turn and zoom
''' the drawing.
''' </summary>
Public Class TrackViewForm
    Inherits CL4Lib.CLTrkDocForm

    Protected mainform As CL4Lib.CL4Mainform
    ''' <summary>
    ''' zoom runs 1 to 15 and is drawn at zoom / 4. horz and vert are pixel offsets within plus or
    ''' minus 2000, in steps of 100. rotate is in degrees, in steps of 15.
    ''' </summary>
    Protected zoom As Integer = 4
    Protected horz, vert, rotate As Integer
    ''' <summary>
    ''' The tree of the document's items, the list of the selected item's values, the status-bar
    ''' panel for the selected value's hint, and the drawing, repainted after each command and edit.
    ''' </summary>
    Private WithEvents tree As TreeView
    Private WithEvents list As ListView
    Private hintPanel As StatusBarPanel
    Private WithEvents drawing As PictureBox
    ''' <summary>The selected tree node; its Tag is the object whose values the list shows.</summary>
    Protected curNode As TreeNode

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        Me.mainform = f
    End Sub

    ''' <summary>
    ''' Lays the editor out as the F- and X-section editors are: the tree and the property list in a
    ''' panel across the top, the buttons down a panel on the right, the drawing below and the status
    ''' bar at the bottom, in a borderless window that fills its tab.
    ''' </summary>
    Protected Sub Arrange(ByVal top As Panel, ByVal tv As TreeView, ByVal lv As ListView, ByVal columns() As ColumnHeader, _
            ByVal side As Panel, ByVal buttons() As Button, ByVal pb As PictureBox, ByVal sb As StatusBar, ByVal panels() As StatusBarPanel)
        Dim titles() As String = {"Property", "Value", "Prev Seg", "Aft Seg"}
        Dim widths() As Integer = {125, 200, 125, 125}
        For i As Integer = 0 To columns.Length - 1
            columns(i).Text = titles(i)
            columns(i).Width = widths(i)
        Next
        lv.Columns.AddRange(columns)
        lv.Dock = DockStyle.Fill
        lv.FullRowSelect = True
        lv.View = View.Details
        tv.Dock = DockStyle.Left
        tv.Width = 200
        tv.HideSelection = False
        top.Controls.AddRange(New Control() {lv, tv})
        top.Dock = DockStyle.Top
        top.Height = 208
        For i As Integer = 0 To buttons.Length - 1
            buttons(i).SetBounds(4, 8 + 40 * i, 40, 32)
        Next
        side.Controls.AddRange(buttons)
        side.Dock = DockStyle.Right
        side.Width = 48
        pb.BorderStyle = BorderStyle.FixedSingle
        pb.SetBounds(0, 208, 904, 516)
        pb.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        sb.Panels.AddRange(panels)
        sb.ShowPanels = True
        Me.ClientSize = New Size(952, 746)
        Me.Controls.AddRange(New Control() {pb, top, side, sb})
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ControlBox = False
        Me.Dock = DockStyle.Fill
    End Sub

    Protected Sub SetControls(ByVal tv As TreeView, ByVal lv As ListView, ByVal hint As StatusBarPanel, ByVal pb As PictureBox)
        tree = tv
        list = lv
        hintPanel = hint
        drawing = pb
    End Sub

    Private Sub TrackViewForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = clDoc.FileName
        ReadDocument()
    End Sub

    ''' <summary>The segment the editor stands on, kept with each undo snapshot.</summary>
    Protected Overridable Function CurrentSegment() As Integer
        Return clDoc.curSeg
    End Function

    ''' <summary>
    ''' Saves the document as it stands into the undo store, so Edit > Undo brings it back.
    ''' </summary>
    Protected Sub PushUndo()
        clDoc.CL_Undo.Push(clDoc.XmlDocument, clDoc.segments, clDoc.segCount, CurrentSegment(), clDoc.tsoCount, clDoc.tsos, clDoc.tsoCount, clDoc.tsds, clDoc.tsdcount)
    End Sub

    ''' <summary>
    ''' Lists the selected node's values. ItemSelected is then told the position under the root of
    ''' the item the node belongs to (the node itself or its ancestor just below the root), or -1
    ''' for the root.
    ''' </summary>
    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tree.AfterSelect
        curNode = e.Node
        Dim item As TreeNode = e.Node
        While item.Parent IsNot Nothing AndAlso item.Parent.Parent IsNot Nothing
            item = item.Parent
        End While
        list.BeginUpdate()
        list.Items.Clear()
        ' Late-bound: every object used as a node Tag has LoadListView.
        If e.Node.Tag IsNot Nothing Then e.Node.Tag.LoadListView(list)
        ItemSelected(If(item.Parent Is Nothing, -1, item.Index))
        list.EndUpdate()
        hintPanel.Text = ""
        drawing.Invalidate()
    End Sub

    Protected Overridable Sub ItemSelected(ByVal index As Integer)
    End Sub

    ''' <summary>
    ''' The selected row of the property list is edited in frmEditValue. The undo snapshot is
    ''' pushed before the dialog opens. A value is handed to the selected node's object
    ''' (UpdateProp), which writes it into its XML (Save); an empty result changes nothing.
    ''' </summary>
    Private Sub list_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles list.DoubleClick
        Dim obj As Object = curNode?.Tag
        If obj Is Nothing OrElse list.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = list.SelectedItems(0)
        Dim f As New frmEditValue
        PushUndo()
        f.setProperties(item.Text, item.SubItems(1).Text)
        f.ShowDialog()
        Dim newValue As String = f.getProperites()
        f.Dispose()
        If newValue <> "" Then
            item.SubItems(1).Text = newValue
            obj.UpdateProp(item.Text, newValue)
            obj.Save()
            drawing.Invalidate()
        End If
    End Sub

    Private Sub list_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles list.SelectedIndexChanged
        Dim obj As Object = curNode?.Tag
        If obj Is Nothing OrElse list.SelectedItems.Count = 0 Then
            hintPanel.Text = ""
        Else
            hintPanel.Text = obj.SetHint(list.SelectedItems(0).Text)
        End If
    End Sub

    Private Sub drawing_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles drawing.MouseEnter
        ' Focus goes to the drawing when the pointer enters, so it takes the mouse wheel.
        drawing.Focus()
    End Sub

    ''' <summary>
    ''' Puts the origin at (400, 200) plus the pan, scales by zoom / 4, rotates, marks the origin
    ''' and outlines every segment of the track.
    ''' </summary>
    Protected Sub DrawTrack(ByVal g As Graphics)
        Dim pen As New Pen(Color.Blue, 1)
        g.TranslateTransform(400 + horz, 200 + vert)
        g.ScaleTransform(zoom / 4, zoom / 4)
        g.RotateTransform(rotate)
        g.DrawLine(pen, 0, -10, 0, 10)
        g.DrawLine(pen, -10, 0, 10, 0)
        For i As Integer = 1 To clDoc.segCount
            clDoc.segments(i).DrawSF(g, False)
        Next
        pen.Dispose()
    End Sub

    Protected Sub Redraw()
        drawing.Invalidate()
    End Sub

    Public Overrides Sub OnLeft()
        horz = Math.Min(horz + 100, 2000)
        Redraw()
    End Sub
    Public Overrides Sub OnRight()
        horz = Math.Max(horz - 100, -2000)
        Redraw()
    End Sub
    Public Overrides Sub OnUp()
        vert = Math.Min(vert + 100, 2000)
        Redraw()
    End Sub
    Public Overrides Sub OnDown()
        vert = Math.Max(vert - 100, -2000)
        Redraw()
    End Sub
    Public Overrides Sub OnRotateLeft()
        rotate -= 15
        If rotate < 0 Then rotate = 345
        Redraw()
    End Sub
    Public Overrides Sub OnRotateRight()
        rotate += 15
        If rotate >= 360 Then rotate = 0
        Redraw()
    End Sub
    Public Overrides Sub OnZoomIn()
        zoom = Math.Min(zoom + 1, 15)
        Redraw()
    End Sub
    Public Overrides Sub OnZoomOut()
        zoom = Math.Max(zoom - 1, 1)
        Redraw()
    End Sub
    Public Overrides Sub DoMouseWheel(ByVal e As MouseEventArgs)
        ' One wheel notch is a Delta of 120 and changes zoom by one.
        zoom = Math.Max(1, Math.Min(15, zoom + e.Delta \ 120))
        Redraw()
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
    ''' The base brings the document back from the undo store with new objects; the editor then
    ''' reads them again.
    ''' </summary>
    Public Overrides Sub OnUndo()
        MyBase.OnUndo()
        ReadDocument()
        Redraw()
    End Sub

    ''' <summary>Fills the editor's tree from the document.</summary>
    Protected Overridable Sub ReadDocument()
    End Sub
End Class
