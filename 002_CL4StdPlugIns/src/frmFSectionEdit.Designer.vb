Partial Class frmFSectionEdit
    Inherits CL4Lib.CLTrkDocForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pbSurfaces As System.Windows.Forms.PictureBox
    Friend WithEvents LVF As System.Windows.Forms.ListView
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents tvF As System.Windows.Forms.TreeView
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents bnSegDn As System.Windows.Forms.Button
    Friend WithEvents bnSegUp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvF = New System.Windows.Forms.TreeView With {.ContextMenu = Me.ContextMenu1}
        Me.LVF = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bnSegUp = New System.Windows.Forms.Button With {.Text = "^"}
        Me.bnSegDn = New System.Windows.Forms.Button With {.Text = "v"}
        Me.pbSurfaces = New System.Windows.Forms.PictureBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel With {.Width = 900}
        SectionEditLayout.Arrange(Me, Panel1, tvF, LVF, New ColumnHeader() {chProp, chValue, chPrev, chAft}, Panel2, _
            New Button() {bnSegUp, bnSegDn}, pbSurfaces, StatusBar1, New StatusBarPanel() {sbHint})
        Me.Name = "frmFSectionEdit"
        Me.Text = "frmFSectionEdit"
    End Sub
End Class
