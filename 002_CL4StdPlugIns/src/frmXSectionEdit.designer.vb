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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.SbStartBank = New System.Windows.Forms.StatusBarPanel
        Me.sbEndBank = New System.Windows.Forms.StatusBarPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LVX = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.tvX = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bnSegUp = New System.Windows.Forms.Button
        Me.bnSegDn = New System.Windows.Forms.Button
        Me.bnAdd = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.bnLnkPrev = New System.Windows.Forms.Button
        Me.bnLinkAft = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.SbStartBank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbEndBank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 724)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SbStartBank, Me.sbEndBank})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(952, 22)
        Me.StatusBar1.TabIndex = 11
        '
        'SbStartBank
        '
        Me.SbStartBank.Text = "Start Bank "
        Me.SbStartBank.ToolTipText = "Starting Banking Angle"
        Me.SbStartBank.Width = 200
        '
        'sbEndBank
        '
        Me.sbEndBank.Text = "End Bank"
        Me.sbEndBank.ToolTipText = "Ending Banking Angle"
        Me.sbEndBank.Width = 200
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.LVX, Me.tvX})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(904, 208)
        Me.Panel1.TabIndex = 36
        '
        'LVX
        '
        Me.LVX.CausesValidation = False
        Me.LVX.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue, Me.chPrev, Me.chAft})
        Me.LVX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVX.FullRowSelect = True
        Me.LVX.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVX.Location = New System.Drawing.Point(200, 0)
        Me.LVX.Name = "LVX"
        Me.LVX.Size = New System.Drawing.Size(704, 208)
        Me.LVX.TabIndex = 37
        Me.LVX.View = System.Windows.Forms.View.Details
        '
        'chProp
        '
        Me.chProp.Text = "Property"
        Me.chProp.Width = 125
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 200
        '
        'chPrev
        '
        Me.chPrev.Text = "Prev Seg"
        Me.chPrev.Width = 125
        '
        'chAft
        '
        Me.chAft.Text = "Aft Seg"
        Me.chAft.Width = 125
        '
        'tvX
        '
        Me.tvX.CausesValidation = False
        Me.tvX.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvX.HideSelection = False
        Me.tvX.Name = "tvX"
        Me.tvX.Size = New System.Drawing.Size(200, 208)
        Me.tvX.TabIndex = 36
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.bnLinkAft, Me.bnLnkPrev, Me.btnDel, Me.bnAdd, Me.bnSegDn, Me.bnSegUp})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(904, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(48, 724)
        Me.Panel2.TabIndex = 37
        '
        'bnSegUp
        '
        Me.bnSegUp.Location = New System.Drawing.Point(4, 8)
        Me.bnSegUp.Name = "bnSegUp"
        Me.bnSegUp.Size = New System.Drawing.Size(40, 32)
        Me.bnSegUp.TabIndex = 0
        Me.bnSegUp.Text = "Nxt"
        Me.ToolTip1.SetToolTip(Me.bnSegUp, "Next Segment")
        '
        'bnSegDn
        '
        Me.bnSegDn.Location = New System.Drawing.Point(4, 48)
        Me.bnSegDn.Name = "bnSegDn"
        Me.bnSegDn.Size = New System.Drawing.Size(40, 32)
        Me.bnSegDn.TabIndex = 1
        Me.bnSegDn.Text = "Prv"
        Me.ToolTip1.SetToolTip(Me.bnSegDn, "Previous Segment")
        '
        'bnAdd
        '
        Me.bnAdd.Location = New System.Drawing.Point(4, 104)
        Me.bnAdd.Name = "bnAdd"
        Me.bnAdd.Size = New System.Drawing.Size(40, 32)
        Me.bnAdd.TabIndex = 2
        Me.bnAdd.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.bnAdd, "Copy")
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(4, 144)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(40, 32)
        Me.btnDel.TabIndex = 3
        Me.btnDel.Text = "Del"
        Me.ToolTip1.SetToolTip(Me.btnDel, "Delete")
        '
        'bnLnkPrev
        '
        Me.bnLnkPrev.Location = New System.Drawing.Point(4, 184)
        Me.bnLnkPrev.Name = "bnLnkPrev"
        Me.bnLnkPrev.Size = New System.Drawing.Size(40, 32)
        Me.bnLnkPrev.TabIndex = 4
        Me.bnLnkPrev.Text = "<Lnk"
        Me.ToolTip1.SetToolTip(Me.bnLnkPrev, "Link Prev")
        '
        'bnLinkAft
        '
        Me.bnLinkAft.Location = New System.Drawing.Point(4, 224)
        Me.bnLinkAft.Name = "bnLinkAft"
        Me.bnLinkAft.Size = New System.Drawing.Size(40, 32)
        Me.bnLinkAft.TabIndex = 5
        Me.bnLinkAft.Text = "Lnk>"
        Me.ToolTip1.SetToolTip(Me.bnLinkAft, "Link After")
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(0, 208)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(904, 516)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'frmXSectionEdit
        '
        Me.ClientSize = New System.Drawing.Size(952, 746)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox1, Me.Panel1, Me.Panel2, Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmXSectionEdit"
        Me.Text = "XSection Edit"
        CType(Me.SbStartBank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbEndBank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
