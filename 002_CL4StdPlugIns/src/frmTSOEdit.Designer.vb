Partial Class frmTSOEdit
    Inherits TrackViewForm

    Friend WithEvents pbTSO As System.Windows.Forms.PictureBox
    Friend WithEvents LVTSO As System.Windows.Forms.ListView
    Friend WithEvents tvTSO As System.Windows.Forms.TreeView
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvTSO = New System.Windows.Forms.TreeView
        Me.LVTSO = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pbTSO = New System.Windows.Forms.PictureBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}
        Arrange(Panel1, tvTSO, LVTSO, New ColumnHeader() {chProp, chValue}, Panel2, _
            New Button() {}, pbTSO, StatusBar1, New StatusBarPanel() {sbHint})
        Me.Name = "frmTSOEdit"
        Me.Text = "frmTSOEdit"
    End Sub
End Class
