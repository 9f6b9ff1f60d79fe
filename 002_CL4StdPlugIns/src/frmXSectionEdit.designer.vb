Partial Class frmXSectionEdit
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

    Friend WithEvents tvX As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents bnLinkAft As System.Windows.Forms.Button
    Friend WithEvents bnLnkPrev As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents sbEndBank As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents SbStartBank As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bnSegUp As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bnSegDn As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LVX As System.Windows.Forms.ListView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvX = New System.Windows.Forms.TreeView
        Me.LVX = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bnSegUp = New System.Windows.Forms.Button With {.Text = "^"}
        Me.bnSegDn = New System.Windows.Forms.Button With {.Text = "v"}
        Me.bnAdd = New System.Windows.Forms.Button With {.Text = "+"}
        Me.btnDel = New System.Windows.Forms.Button With {.Text = "-"}
        Me.bnLnkPrev = New System.Windows.Forms.Button With {.Text = "<"}
        Me.bnLinkAft = New System.Windows.Forms.Button With {.Text = ">"}
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.SbStartBank = New System.Windows.Forms.StatusBarPanel With {.Width = 200}
        Me.sbEndBank = New System.Windows.Forms.StatusBarPanel With {.Width = 200}
        SectionEditLayout.Arrange(Me, Panel1, tvX, LVX, New ColumnHeader() {chProp, chValue, chPrev, chAft}, Panel2, _
            New Button() {bnSegUp, bnSegDn, bnAdd, btnDel, bnLnkPrev, bnLinkAft}, PictureBox1, StatusBar1, _
            New StatusBarPanel() {SbStartBank, sbEndBank})
        Me.Name = "frmXSectionEdit"
        Me.Text = "frmXSectionEdit"
    End Sub
End Class
