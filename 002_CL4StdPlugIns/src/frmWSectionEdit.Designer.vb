Partial Class frmWSectionEdit
    Inherits TrackViewForm

    Friend WithEvents pbWalls As System.Windows.Forms.PictureBox
    Friend WithEvents LVW As System.Windows.Forms.ListView
    Friend WithEvents tvW As System.Windows.Forms.TreeView
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents bnSegDn As System.Windows.Forms.Button
    Friend WithEvents bnSegUp As System.Windows.Forms.Button
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvW = New System.Windows.Forms.TreeView With {.ContextMenu = Me.ContextMenu1}
        Me.LVW = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bnSegUp = New System.Windows.Forms.Button With {.Text = "Nxt"}
        Me.bnSegDn = New System.Windows.Forms.Button With {.Text = "Prv"}
        Me.pbWalls = New System.Windows.Forms.PictureBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel With {.AutoSize = StatusBarPanelAutoSize.Spring}
        Arrange(Panel1, tvW, LVW, New ColumnHeader() {chProp, chValue, chPrev, chAft}, Panel2, _
            New Button() {bnSegUp, bnSegDn}, pbWalls, StatusBar1, New StatusBarPanel() {sbHint})
        Me.Name = "frmWSectionEdit"
        Me.Text = "frmWSectionEdit"
    End Sub
End Class
