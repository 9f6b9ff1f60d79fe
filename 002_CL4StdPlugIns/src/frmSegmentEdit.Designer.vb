Option Strict Off
Option Explicit On
Partial Class frmSegmentEdit
    Inherits CL4Lib.CLTrkDocForm
#Region "Windows Form Designer generated code "

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbDegrees As System.Windows.Forms.ToolBarButton
    Friend WithEvents tvS As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents LVS As System.Windows.Forms.ListView
    Friend WithEvents pbSegs As System.Windows.Forms.PictureBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSegmentEdit))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Me.sbHint = New System.Windows.Forms.StatusBarPanel
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbDegrees = New System.Windows.Forms.ToolBarButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.LVS = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.tvS = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pbSegs = New System.Windows.Forms.PictureBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbHint
        '
        Me.sbHint.Width = 994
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
        Me.StatusBar1.Location = New System.Drawing.Point(0, 618)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbHint})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1016, 22)
        Me.StatusBar1.TabIndex = 14
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbDegrees})
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(976, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(40, 618)
        Me.ToolBar1.TabIndex = 19
        '
        'tbDegrees
        '
        Me.tbDegrees.ImageIndex = 11
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter2, Me.LVS, Me.tvS})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(976, 200)
        Me.Panel1.TabIndex = 20
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(200, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 200)
        Me.Splitter2.TabIndex = 23
        Me.Splitter2.TabStop = False
        '
        'LVS
        '
        Me.LVS.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.LVS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue, Me.chPrev, Me.chAft})
        Me.LVS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LVS.FullRowSelect = True
        Me.LVS.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVS.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.LVS.Location = New System.Drawing.Point(200, 0)
        Me.LVS.Name = "LVS"
        Me.LVS.Size = New System.Drawing.Size(776, 200)
        Me.LVS.TabIndex = 21
        Me.LVS.View = System.Windows.Forms.View.Details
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
        'tvS
        '
        Me.tvS.ContextMenu = Me.ContextMenu1
        Me.tvS.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvS.ImageIndex = -1
        Me.tvS.Name = "tvS"
        Me.tvS.SelectedImageIndex = -1
        Me.tvS.Size = New System.Drawing.Size(200, 200)
        Me.tvS.TabIndex = 19
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.pbSegs})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 200)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(976, 418)
        Me.Panel2.TabIndex = 21
        '
        'pbSegs
        '
        Me.pbSegs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbSegs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbSegs.Name = "pbSegs"
        Me.pbSegs.Size = New System.Drawing.Size(976, 418)
        Me.pbSegs.TabIndex = 18
        Me.pbSegs.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 200)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(976, 3)
        Me.Splitter1.TabIndex = 22
        Me.Splitter1.TabStop = False
        '
        'frmSegmentEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1016, 640)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter1, Me.Panel2, Me.Panel1, Me.ToolBar1, Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSegmentEdit"
        Me.Text = "frmSegmentEdit"
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
