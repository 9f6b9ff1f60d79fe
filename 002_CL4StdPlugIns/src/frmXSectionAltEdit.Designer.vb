Partial Class frmXSectionAltEdit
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

    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents pb3d As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents sbCurSeg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tb3D As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents tbLnkAft As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbLnkPrv As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDel As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents tbSegDn As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSegUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents LVX As System.Windows.Forms.ListView
    Friend WithEvents tvX As System.Windows.Forms.TreeView
    Friend WithEvents SbStartBank As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbEndBank As System.Windows.Forms.StatusBarPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmXSectionAltEdit))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.SbStartBank = New System.Windows.Forms.StatusBarPanel
        Me.sbEndBank = New System.Windows.Forms.StatusBarPanel
        Me.sbCurSeg = New System.Windows.Forms.StatusBarPanel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolBar2 = New System.Windows.Forms.ToolBar
        Me.tbCopy = New System.Windows.Forms.ToolBarButton
        Me.tbDel = New System.Windows.Forms.ToolBarButton
        Me.tbLnkPrv = New System.Windows.Forms.ToolBarButton
        Me.tbLnkAft = New System.Windows.Forms.ToolBarButton
        Me.tb3D = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbSegUp = New System.Windows.Forms.ToolBarButton
        Me.tbSegDn = New System.Windows.Forms.ToolBarButton
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.LVX = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.tvX = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pb3d = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.SbStartBank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbEndBank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbCurSeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 724)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SbStartBank, Me.sbEndBank, Me.sbCurSeg})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(946, 22)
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
        'sbCurSeg
        '
        Me.sbCurSeg.Width = 150
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolBar2, Me.ToolBar1, Me.Splitter2, Me.LVX, Me.tvX})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(946, 208)
        Me.Panel1.TabIndex = 36
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.AutoSize = False
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbCopy, Me.tbDel, Me.tbLnkPrv, Me.tbLnkAft, Me.tb3D})
        Me.ToolBar2.ButtonSize = New System.Drawing.Size(50, 36)
        Me.ToolBar2.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.Location = New System.Drawing.Point(856, 0)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(50, 208)
        Me.ToolBar2.TabIndex = 40
        '
        'tbCopy
        '
        Me.tbCopy.Text = "Copy"
        Me.tbCopy.ToolTipText = "Copy"
        '
        'tbDel
        '
        Me.tbDel.Text = "Del"
        Me.tbDel.ToolTipText = "Delete"
        '
        'tbLnkPrv
        '
        Me.tbLnkPrv.Text = "Lnk Prv"
        Me.tbLnkPrv.ToolTipText = "Link Prev"
        '
        'tbLnkAft
        '
        Me.tbLnkAft.Text = "Lnk Aft"
        Me.tbLnkAft.ToolTipText = "Link After"
        '
        'tb3D
        '
        Me.tb3D.Text = "3D"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbSegUp, Me.tbSegDn})
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(906, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(40, 208)
        Me.ToolBar1.TabIndex = 39
        '
        'tbSegUp
        '
        Me.tbSegUp.ImageIndex = 9
        '
        'tbSegDn
        '
        Me.tbSegDn.ImageIndex = 10
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(200, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 208)
        Me.Splitter2.TabIndex = 38
        Me.Splitter2.TabStop = False
        '
        'LVX
        '
        Me.LVX.CausesValidation = False
        Me.LVX.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue, Me.chPrev, Me.chAft})
        Me.LVX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVX.FullRowSelect = True
        Me.LVX.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVX.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.LVX.Location = New System.Drawing.Point(200, 0)
        Me.LVX.Name = "LVX"
        Me.LVX.Size = New System.Drawing.Size(746, 208)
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
        Me.tvX.ImageIndex = -1
        Me.tvX.Name = "tvX"
        Me.tvX.SelectedImageIndex = -1
        Me.tvX.Size = New System.Drawing.Size(200, 208)
        Me.tvX.TabIndex = 36
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter3, Me.Panel3, Me.PictureBox1})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 208)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(946, 516)
        Me.Panel2.TabIndex = 37
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(246, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(3, 516)
        Me.Splitter3.TabIndex = 16
        Me.Splitter3.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.pb3d})
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(246, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(700, 516)
        Me.Panel3.TabIndex = 15
        '
        'pb3d
        '
        Me.pb3d.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pb3d.Name = "pb3d"
        Me.pb3d.Size = New System.Drawing.Size(700, 516)
        Me.pb3d.TabIndex = 14
        Me.pb3d.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(246, 516)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 208)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(946, 3)
        Me.Splitter1.TabIndex = 38
        Me.Splitter1.TabStop = False
        '
        'frmXSectionAltEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(946, 746)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter1, Me.Panel2, Me.Panel1, Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmXSectionAltEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XSection Edit"
        CType(Me.SbStartBank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbEndBank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbCurSeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
