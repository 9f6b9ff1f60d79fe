Partial Class frmTSDEdit
    Inherits TrackViewForm

    Friend WithEvents pbTSD As System.Windows.Forms.PictureBox
    Friend WithEvents LVTSD As System.Windows.Forms.ListView
    Friend WithEvents tvTSD As System.Windows.Forms.TreeView
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvTSD = New System.Windows.Forms.TreeView With {.ContextMenu = Me.ContextMenu1}
        Me.LVTSD = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pbTSD = New System.Windows.Forms.PictureBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}
        Arrange(Panel1, tvTSD, LVTSD, New ColumnHeader() {chProp, chValue}, Panel2, _
            New Button() {}, pbTSD, StatusBar1, New StatusBarPanel() {sbHint})
        Me.Name = "frmTSDEdit"
        Me.Text = "frmTSDEdit"
    End Sub
End Class
