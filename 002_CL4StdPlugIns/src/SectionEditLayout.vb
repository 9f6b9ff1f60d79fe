''' <summary>
''' Lays out the F- and X-section editors: the tree and the property list on top, the segment
''' buttons down the right, the drawing below them and the status bar at the bottom.
''' </summary>
Friend Module SectionEditLayout

    Public Sub Arrange(ByVal form As Form, ByVal top As Panel, ByVal tv As TreeView, ByVal lv As ListView, _
            ByVal columns() As ColumnHeader, ByVal side As Panel, ByVal buttons() As Button, _
            ByVal pic As PictureBox, ByVal sb As StatusBar, ByVal panels() As StatusBarPanel)
        Dim titles() As String = {"Property", "Value", "Prev Seg", "Aft Seg"}
        For i As Integer = 0 To columns.Length - 1
            columns(i).Text = titles(i)
            columns(i).Width = 125
        Next
        lv.Columns.AddRange(columns)
        lv.Dock = DockStyle.Fill
        lv.FullRowSelect = True
        lv.View = View.Details
        tv.Dock = DockStyle.Left
        tv.Width = 200
        top.Controls.AddRange(New Control() {lv, tv})
        top.Dock = DockStyle.Top
        top.Height = 200
        For i As Integer = 0 To buttons.Length - 1
            buttons(i).SetBounds(4, 4 + 28 * i, 32, 24)
        Next
        side.Controls.AddRange(buttons)
        side.Dock = DockStyle.Right
        side.Width = 40
        pic.BorderStyle = BorderStyle.Fixed3D
        pic.SetBounds(0, 200, 904, 400)
        sb.Panels.AddRange(panels)
        sb.ShowPanels = True
        sb.Dock = DockStyle.Bottom
        form.ClientSize = New Size(944, 640)
        form.Controls.AddRange(New Control() {pic, side, top, sb})
        form.FormBorderStyle = FormBorderStyle.None
    End Sub

End Module
