Partial Public Class frmLPEdit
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

    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents sbHint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cbLimp As System.Windows.Forms.CheckBox
    Friend WithEvents cbPit As System.Windows.Forms.CheckBox
    Friend WithEvents cbMinPit As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cbMaxPit As System.Windows.Forms.CheckBox
    Friend WithEvents tvLP As System.Windows.Forms.TreeView
    Friend WithEvents cbMinPanic As System.Windows.Forms.CheckBox
    Friend WithEvents pbLP As System.Windows.Forms.PictureBox
    Friend WithEvents cbMinRace As System.Windows.Forms.CheckBox
    Friend WithEvents LVLP As System.Windows.Forms.ListView
    Friend WithEvents bnLPSave As System.Windows.Forms.Button
    Friend WithEvents cbMaxRace As System.Windows.Forms.CheckBox
    Friend WithEvents cbRace As System.Windows.Forms.CheckBox
    Friend WithEvents cbMaxPanic As System.Windows.Forms.CheckBox
    Friend WithEvents cbRaceLine As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLPEdit))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))}, -1)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.sbHint = New System.Windows.Forms.StatusBarPanel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bnLPSave = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cbRace = New System.Windows.Forms.CheckBox
        Me.cbRaceLine = New System.Windows.Forms.CheckBox
        Me.cbMaxPanic = New System.Windows.Forms.CheckBox
        Me.cbMaxRace = New System.Windows.Forms.CheckBox
        Me.cbMinRace = New System.Windows.Forms.CheckBox
        Me.cbMinPanic = New System.Windows.Forms.CheckBox
        Me.cbMaxPit = New System.Windows.Forms.CheckBox
        Me.cbMinPit = New System.Windows.Forms.CheckBox
        Me.cbPit = New System.Windows.Forms.CheckBox
        Me.LVLP = New System.Windows.Forms.ListView
        Me.chProp = New System.Windows.Forms.ColumnHeader
        Me.chValue = New System.Windows.Forms.ColumnHeader
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvLP = New System.Windows.Forms.TreeView
        Me.pbLP = New System.Windows.Forms.PictureBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.cbLimp = New System.Windows.Forms.CheckBox
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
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
        Me.StatusBar1.Location = New System.Drawing.Point(0, 746)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbHint})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(994, 22)
        Me.StatusBar1.TabIndex = 11
        '
        'sbHint
        '
        Me.sbHint.Width = 1500
        '
        'bnLPSave
        '
        Me.bnLPSave.Image = CType(resources.GetObject("bnLPSave.Image"), System.Drawing.Bitmap)
        Me.bnLPSave.ImageIndex = 11
        Me.bnLPSave.ImageList = Me.ImageList1
        Me.bnLPSave.Location = New System.Drawing.Point(640, 32)
        Me.bnLPSave.Name = "bnLPSave"
        Me.bnLPSave.Size = New System.Drawing.Size(39, 38)
        Me.bnLPSave.TabIndex = 80
        Me.ToolTip1.SetToolTip(Me.bnLPSave, "Save")
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2, Me.Splitter1, Me.tvLP})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(994, 200)
        Me.Panel1.TabIndex = 47
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbLimp, Me.bnLPSave, Me.cbRace, Me.cbRaceLine, Me.cbMaxPanic, Me.cbMaxRace, Me.cbMinRace, Me.cbMinPanic, Me.cbMaxPit, Me.cbMinPit, Me.cbPit, Me.LVLP})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(203, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(791, 200)
        Me.Panel2.TabIndex = 71
        '
        'cbRace
        '
        Me.cbRace.Location = New System.Drawing.Point(416, 32)
        Me.cbRace.Name = "cbRace"
        Me.cbRace.Size = New System.Drawing.Size(64, 16)
        Me.cbRace.TabIndex = 78
        Me.cbRace.Text = "Race"
        '
        'cbRaceLine
        '
        Me.cbRaceLine.Location = New System.Drawing.Point(416, 64)
        Me.cbRaceLine.Name = "cbRaceLine"
        Me.cbRaceLine.Size = New System.Drawing.Size(72, 16)
        Me.cbRaceLine.TabIndex = 79
        Me.cbRaceLine.Text = "RaceLine"
        '
        'cbMaxPanic
        '
        Me.cbMaxPanic.Location = New System.Drawing.Point(504, 32)
        Me.cbMaxPanic.Name = "cbMaxPanic"
        Me.cbMaxPanic.Size = New System.Drawing.Size(80, 16)
        Me.cbMaxPanic.TabIndex = 77
        Me.cbMaxPanic.Text = "Max Panic"
        '
        'cbMaxRace
        '
        Me.cbMaxRace.Location = New System.Drawing.Point(416, 128)
        Me.cbMaxRace.Name = "cbMaxRace"
        Me.cbMaxRace.Size = New System.Drawing.Size(72, 16)
        Me.cbMaxRace.TabIndex = 76
        Me.cbMaxRace.Text = "MaxRace"
        '
        'cbMinRace
        '
        Me.cbMinRace.Location = New System.Drawing.Point(416, 96)
        Me.cbMinRace.Name = "cbMinRace"
        Me.cbMinRace.Size = New System.Drawing.Size(72, 16)
        Me.cbMinRace.TabIndex = 75
        Me.cbMinRace.Text = "Min Race"
        '
        'cbMinPanic
        '
        Me.cbMinPanic.Location = New System.Drawing.Point(416, 160)
        Me.cbMinPanic.Name = "cbMinPanic"
        Me.cbMinPanic.Size = New System.Drawing.Size(80, 16)
        Me.cbMinPanic.TabIndex = 74
        Me.cbMinPanic.Text = "Min Panic"
        '
        'cbMaxPit
        '
        Me.cbMaxPit.Location = New System.Drawing.Point(504, 128)
        Me.cbMaxPit.Name = "cbMaxPit"
        Me.cbMaxPit.Size = New System.Drawing.Size(64, 16)
        Me.cbMaxPit.TabIndex = 73
        Me.cbMaxPit.Text = "Max Pit"
        '
        'cbMinPit
        '
        Me.cbMinPit.Location = New System.Drawing.Point(504, 96)
        Me.cbMinPit.Name = "cbMinPit"
        Me.cbMinPit.Size = New System.Drawing.Size(64, 16)
        Me.cbMinPit.TabIndex = 72
        Me.cbMinPit.Text = "Min Pit"
        '
        'cbPit
        '
        Me.cbPit.Location = New System.Drawing.Point(504, 64)
        Me.cbPit.Name = "cbPit"
        Me.cbPit.Size = New System.Drawing.Size(64, 16)
        Me.cbPit.TabIndex = 71
        Me.cbPit.Text = "Pit"
        '
        'LVLP
        '
        Me.LVLP.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chProp, Me.chValue})
        Me.LVLP.FullRowSelect = True
        Me.LVLP.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVLP.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.LVLP.Location = New System.Drawing.Point(8, 8)
        Me.LVLP.Name = "LVLP"
        Me.LVLP.Size = New System.Drawing.Size(352, 208)
        Me.LVLP.TabIndex = 15
        Me.LVLP.View = System.Windows.Forms.View.Details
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
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 200)
        Me.Splitter1.TabIndex = 59
        Me.Splitter1.TabStop = False
        '
        'tvLP
        '
        Me.tvLP.ContextMenu = Me.ContextMenu1
        Me.tvLP.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvLP.HideSelection = False
        Me.tvLP.ImageIndex = -1
        Me.tvLP.Name = "tvLP"
        Me.tvLP.SelectedImageIndex = -1
        Me.tvLP.Size = New System.Drawing.Size(200, 200)
        Me.tvLP.TabIndex = 13
        '
        'pbLP
        '
        Me.pbLP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbLP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbLP.Location = New System.Drawing.Point(0, 200)
        Me.pbLP.Name = "pbLP"
        Me.pbLP.Size = New System.Drawing.Size(994, 546)
        Me.pbLP.TabIndex = 48
        Me.pbLP.TabStop = False
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 200)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(994, 8)
        Me.Splitter2.TabIndex = 49
        Me.Splitter2.TabStop = False
        '
        'cbLimp
        '
        Me.cbLimp.Location = New System.Drawing.Point(504, 160)
        Me.cbLimp.Name = "cbLimp"
        Me.cbLimp.Size = New System.Drawing.Size(64, 16)
        Me.cbLimp.TabIndex = 81
        Me.cbLimp.Text = "Limp"
        '
        'frmLPEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(994, 768)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Splitter2, Me.pbLP, Me.Panel1, Me.StatusBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmLPEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LP Edit"
        CType(Me.sbHint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
