Imports CL4Lib

Partial Class frmSegmentEdit
    Inherits CLTrkDocForm

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSegmentEdit))
        Me.sbHint = New System.Windows.Forms.StatusBarPanel
        Me.chPrev = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pbSegs = New System.Windows.Forms.PictureBox
        Me.chAft = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbDegrees = New System.Windows.Forms.ToolBarButton
        Me.LVS = New System.Windows.Forms.ListView
        Me.tvS = New System.Windows.Forms.TreeView
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'sbHint
        '
        Me.sbHint.Width = 994
        '
        'chPrev
        '
        Me.chPrev.Text = "Prev Seg"
        Me.chPrev.Width = 125
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'chValue
        '
        Me.chValue.Text = "Value"
        Me.chValue.Width = 200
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
        'chProp
        '
        Me.chProp.Text = "Property"
        Me.chProp.Width = 125
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.pbSegs})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 184)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1016, 456)
        Me.Panel2.TabIndex = 15
        '
        'pbSegs
        '
        Me.pbSegs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbSegs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbSegs.Name = "pbSegs"
        Me.pbSegs.Size = New System.Drawing.Size(1016, 456)
        Me.pbSegs.TabIndex = 10
        Me.pbSegs.TabStop = False
        '
        'chAft
        '
        Me.chAft.Text = "Aft Seg"
        Me.chAft.Width = 125
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolBar1, Me.LVS, Me.tvS})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1016, 184)
        Me.Panel1.TabIndex = 13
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
        Me.ToolBar1.Size = New System.Drawing.Size(40, 184)
        Me.ToolBar1.TabIndex = 9
        '
        'tbDegrees
        '
        Me.tbDegrees.ImageIndex = 11
        '
        'LVS
        '
        Me.LVS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue, Me.chPrev, Me.chAft})
        Me.LVS.FullRowSelect = True
        Me.LVS.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVS.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.LVS.Location = New System.Drawing.Point(304, 8)
        Me.LVS.Name = "LVS"
        Me.LVS.Size = New System.Drawing.Size(584, 168)
        Me.LVS.TabIndex = 8
        Me.LVS.View = System.Windows.Forms.View.Details
        '
        'tvS
        '
        Me.tvS.ContextMenu = Me.ContextMenu1
        Me.tvS.ImageIndex = -1
        Me.tvS.Location = New System.Drawing.Point(8, 8)
        Me.tvS.Name = "tvS"
        Me.tvS.SelectedImageIndex = -1
        Me.tvS.Size = New System.Drawing.Size(288, 168)
        Me.tvS.TabIndex = 6
        '
        'frmSegmentEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1016, 640)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.StatusBar1, Me.Panel2, Me.Panel1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSegmentEdit"
        Me.Text = "frmSegmentEdit"
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
