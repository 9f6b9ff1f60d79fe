Partial Class frmXMLToThreedo
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents FileNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents FileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents rend_damage As System.Windows.Forms.MenuItem
    Friend WithEvents damage_0 As System.Windows.Forms.MenuItem
    Friend WithEvents Damage_8 As System.Windows.Forms.MenuItem
    Friend WithEvents damage_16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents damage_24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents chassis_damage As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents FileSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Corners_damage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents hood_damage As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents grill_damage As System.Windows.Forms.MenuItem
    Friend WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileExit As System.Windows.Forms.MenuItem
    Friend WithEvents SbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents ViewRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents tbbNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolsOptions As System.Windows.Forms.MenuItem
    Friend WithEvents tv1 As System.Windows.Forms.TreeView
    Friend WithEvents lv1 As System.Windows.Forms.ListView
    Friend WithEvents pb3d As System.Windows.Forms.PictureBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tbbCompile As System.Windows.Forms.ToolBarButton
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HelpAbout As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmXMLToThreedo))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbbNew = New System.Windows.Forms.ToolBarButton
        Me.tbbOpen = New System.Windows.Forms.ToolBarButton
        Me.tbbSave = New System.Windows.Forms.ToolBarButton
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbbCompile = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.SbHint = New System.Windows.Forms.StatusBarPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lv1 = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tv1 = New System.Windows.Forms.TreeView
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.pb3d = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.FileNew = New System.Windows.Forms.MenuItem
        Me.FileOpen = New System.Windows.Forms.MenuItem
        Me.FileSave = New System.Windows.Forms.MenuItem
        Me.FileSaveAs = New System.Windows.Forms.MenuItem
        Me.FileExit = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.ViewRefresh = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.ToolsOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.rend_damage = New System.Windows.Forms.MenuItem
        Me.hood_damage = New System.Windows.Forms.MenuItem
        Me.grill_damage = New System.Windows.Forms.MenuItem
        Me.Corners_damage = New System.Windows.Forms.MenuItem
        Me.chassis_damage = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.damage_24 = New System.Windows.Forms.MenuItem
        Me.damage_16 = New System.Windows.Forms.MenuItem
        Me.Damage_8 = New System.Windows.Forms.MenuItem
        Me.damage_0 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.HelpAbout = New System.Windows.Forms.MenuItem
        CType(Me.SbHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbNew, Me.tbbOpen, Me.tbbSave, Me.tbbRefresh, Me.tbbCompile})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(800, 34)
        Me.ToolBar1.TabIndex = 3
        '
        'tbbNew
        '
        Me.tbbNew.ImageIndex = 0
        Me.tbbNew.ToolTipText = "New"
        '
        'tbbOpen
        '
        Me.tbbOpen.ImageIndex = 1
        Me.tbbOpen.ToolTipText = "Open"
        '
        'tbbSave
        '
        Me.tbbSave.ImageIndex = 3
        Me.tbbSave.ToolTipText = "Save"
        '
        'tbbRefresh
        '
        Me.tbbRefresh.ImageIndex = 5
        Me.tbbRefresh.ToolTipText = "Refresh"
        '
        'tbbCompile
        '
        Me.tbbCompile.ImageIndex = 2
        Me.tbbCompile.ToolTipText = "Compile"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(24, 24)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 568)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SbHint})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(800, 32)
        Me.StatusBar1.TabIndex = 4
        '
        'SbHint
        '
        Me.SbHint.Text = "test"
        Me.SbHint.Width = 800
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lv1, Me.Splitter1, Me.tv1})
        Me.Panel1.Location = New System.Drawing.Point(0, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(312, 528)
        Me.Panel1.TabIndex = 5
        '
        'lv1
        '
        Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue})
        Me.lv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv1.FullRowSelect = True
        Me.lv1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lv1.Location = New System.Drawing.Point(0, 203)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(312, 325)
        Me.lv1.TabIndex = 3
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'chProp
        '
        Me.chProp.Text = "Property"
        Me.chProp.Width = 150
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 150
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 200)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(312, 3)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'tv1
        '
        Me.tv1.ContextMenu = Me.ContextMenu1
        Me.tv1.Dock = System.Windows.Forms.DockStyle.Top
        Me.tv1.ImageIndex = -1
        Me.tv1.Name = "tv1"
        Me.tv1.SelectedImageIndex = -1
        Me.tv1.Size = New System.Drawing.Size(312, 200)
        Me.tv1.TabIndex = 0
        '
        'pb3d
        '
        Me.pb3d.Location = New System.Drawing.Point(320, 48)
        Me.pb3d.Name = "pb3d"
        Me.pb3d.Size = New System.Drawing.Size(496, 520)
        Me.pb3d.TabIndex = 6
        Me.pb3d.TabStop = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem6, Me.MenuItem8, Me.MenuItem2, Me.MenuItem10})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileNew, Me.FileOpen, Me.FileSave, Me.FileSaveAs, Me.FileExit})
        Me.MenuItem1.Text = "&File "
        '
        'FileNew
        '
        Me.FileNew.Index = 0
        Me.FileNew.Text = "&New"
        '
        'FileOpen
        '
        Me.FileOpen.Index = 1
        Me.FileOpen.Text = "&Open"
        '
        'FileSave
        '
        Me.FileSave.Index = 2
        Me.FileSave.Text = "&Save"
        '
        'FileSaveAs
        '
        Me.FileSaveAs.Index = 3
        Me.FileSaveAs.Text = "Save &As"
        '
        'FileExit
        '
        Me.FileExit.Index = 4
        Me.FileExit.Text = "&Exit"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ViewRefresh})
        Me.MenuItem6.Text = "&View"
        '
        'ViewRefresh
        '
        Me.ViewRefresh.Index = 0
        Me.ViewRefresh.Text = "&Refresh"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ToolsOptions})
        Me.MenuItem8.Text = "&Tools"
        '
        'ToolsOptions
        '
        Me.ToolsOptions.Index = 0
        Me.ToolsOptions.Text = "&Options"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 3
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.rend_damage, Me.hood_damage, Me.grill_damage, Me.Corners_damage, Me.chassis_damage, Me.MenuItem3, Me.damage_24, Me.damage_16, Me.Damage_8, Me.damage_0})
        Me.MenuItem2.Text = "&Damage"
        '
        'rend_damage
        '
        Me.rend_damage.Index = 0
        Me.rend_damage.Text = "Rear End"
        '
        'hood_damage
        '
        Me.hood_damage.Index = 1
        Me.hood_damage.Text = "Hood"
        '
        'grill_damage
        '
        Me.grill_damage.Index = 2
        Me.grill_damage.Text = "Grill"
        '
        'Corners_damage
        '
        Me.Corners_damage.Index = 3
        Me.Corners_damage.Text = "Corners"
        '
        'chassis_damage
        '
        Me.chassis_damage.Index = 4
        Me.chassis_damage.Text = "Chassis"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Text = "-"
        '
        'damage_24
        '
        Me.damage_24.Index = 6
        Me.damage_24.Text = "24"
        '
        'damage_16
        '
        Me.damage_16.Index = 7
        Me.damage_16.Text = "16"
        '
        'Damage_8
        '
        Me.Damage_8.Index = 8
        Me.Damage_8.Text = "8"
        '
        'damage_0
        '
        Me.damage_0.Index = 9
        Me.damage_0.Text = "0"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 4
        Me.MenuItem10.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpAbout})
        Me.MenuItem10.Text = "&Help"
        '
        'HelpAbout
        '
        Me.HelpAbout.Index = 0
        Me.HelpAbout.Text = "&About"
        '
        'frmXMLToThreedo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pb3d, Me.Panel1, Me.StatusBar1, Me.ToolBar1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.On
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmXMLToThreedo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MX"
        CType(Me.SbHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
