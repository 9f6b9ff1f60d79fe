<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents chkSingleMesh As System.Windows.Forms.CheckBox
    Friend WithEvents cboVerboseLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cboMapExtension As System.Windows.Forms.ComboBox
    Friend WithEvents txtFaceColorAlpha As System.Windows.Forms.TextBox
    Friend WithEvents txtFaceColorAlphaMax As System.Windows.Forms.TextBox
    Friend WithEvents txtScaleFactor As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabConv3ds As System.Windows.Forms.TabPage
    Friend WithEvents TabConvx As System.Windows.Forms.TabPage
    Friend WithEvents TabConvxof As System.Windows.Forms.TabPage
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents CmdConvert As System.Windows.Forms.Button
    Friend WithEvents GroupSrc As System.Windows.Forms.GroupBox
    Public WithEvents CmdBrowseSource As System.Windows.Forms.Button
    Friend WithEvents txtSrc As System.Windows.Forms.TextBox
    Friend WithEvents GroupDest As System.Windows.Forms.GroupBox
    Friend WithEvents txtDest As System.Windows.Forms.TextBox
    Public WithEvents CmdBrowseDestination As System.Windows.Forms.Button
    Friend WithEvents mnuOptionsLine1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Public WithEvents chkConvertFolder As System.Windows.Forms.CheckBox
    Friend WithEvents mnuResetAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileLine1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConvert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsPath As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectSource As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectDestination As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideDOS As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileLine2 As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkKeyframeData As System.Windows.Forms.CheckBox
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents chkFrameTransforms As System.Windows.Forms.CheckBox
    Friend WithEvents chkNormalData As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaterialData As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkChangeMapExtension As System.Windows.Forms.CheckBox
    Friend WithEvents chkSingleFrame As System.Windows.Forms.CheckBox
    Friend WithEvents chkAnimationData As System.Windows.Forms.CheckBox
    Friend WithEvents chkXOFTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents chkTextureCoords As System.Windows.Forms.CheckBox
    Friend WithEvents chkReverseWinding As System.Windows.Forms.CheckBox
    Friend WithEvents chkTextureMapping As System.Windows.Forms.CheckBox
    Friend WithEvents chkXOFText As System.Windows.Forms.CheckBox
    Friend WithEvents chkFaceColorAlpha As System.Windows.Forms.CheckBox
    Friend WithEvents chkFaceColorAlphaMax As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlackFaces As System.Windows.Forms.CheckBox
    Friend WithEvents chkXTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpecular As System.Windows.Forms.CheckBox
    Friend WithEvents chkScaleMeshes As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveText As System.Windows.Forms.CheckBox
    Friend WithEvents chkXText As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveTemplates As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerbose As System.Windows.Forms.CheckBox
    Friend WithEvents lblConv3ds As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdConvxofDefault As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdConvxDefault As System.Windows.Forms.Button
    Friend WithEvents cmdConv3dsDefault As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabConv3ds = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdConv3dsDefault = New System.Windows.Forms.Button
        Me.lblConv3ds = New System.Windows.Forms.Label
        Me.cboMapExtension = New System.Windows.Forms.ComboBox
        Me.cboVerboseLevel = New System.Windows.Forms.ComboBox
        Me.chkVerbose = New System.Windows.Forms.CheckBox
        Me.chkSaveTemplates = New System.Windows.Forms.CheckBox
        Me.chkSaveText = New System.Windows.Forms.CheckBox
        Me.txtScaleFactor = New System.Windows.Forms.TextBox
        Me.chkScaleMeshes = New System.Windows.Forms.CheckBox
        Me.chkSpecular = New System.Windows.Forms.CheckBox
        Me.chkBlackFaces = New System.Windows.Forms.CheckBox
        Me.txtFaceColorAlphaMax = New System.Windows.Forms.TextBox
        Me.chkFaceColorAlphaMax = New System.Windows.Forms.CheckBox
        Me.txtFaceColorAlpha = New System.Windows.Forms.TextBox
        Me.chkFaceColorAlpha = New System.Windows.Forms.CheckBox
        Me.chkTextureMapping = New System.Windows.Forms.CheckBox
        Me.chkReverseWinding = New System.Windows.Forms.CheckBox
        Me.chkTextureCoords = New System.Windows.Forms.CheckBox
        Me.chkKeyframeData = New System.Windows.Forms.CheckBox
        Me.chkFrameTransforms = New System.Windows.Forms.CheckBox
        Me.chkNormalData = New System.Windows.Forms.CheckBox
        Me.chkMaterialData = New System.Windows.Forms.CheckBox
        Me.chkChangeMapExtension = New System.Windows.Forms.CheckBox
        Me.chkSingleFrame = New System.Windows.Forms.CheckBox
        Me.chkAnimationData = New System.Windows.Forms.CheckBox
        Me.chkSingleMesh = New System.Windows.Forms.CheckBox
        Me.TabConvx = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdConvxDefault = New System.Windows.Forms.Button
        Me.chkXTemplate = New System.Windows.Forms.CheckBox
        Me.chkXText = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabConvxof = New System.Windows.Forms.TabPage
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdConvxofDefault = New System.Windows.Forms.Button
        Me.chkXOFTemplate = New System.Windows.Forms.CheckBox
        Me.chkXOFText = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CmdExit = New System.Windows.Forms.Button
        Me.CmdConvert = New System.Windows.Forms.Button
        Me.GroupSrc = New System.Windows.Forms.GroupBox
        Me.chkConvertFolder = New System.Windows.Forms.CheckBox
        Me.CmdBrowseSource = New System.Windows.Forms.Button
        Me.txtSrc = New System.Windows.Forms.TextBox
        Me.GroupDest = New System.Windows.Forms.GroupBox
        Me.CmdBrowseDestination = New System.Windows.Forms.Button
        Me.txtDest = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuSelectSource = New System.Windows.Forms.MenuItem
        Me.mnuSelectDestination = New System.Windows.Forms.MenuItem
        Me.mnuFileLine1 = New System.Windows.Forms.MenuItem
        Me.mnuConvert = New System.Windows.Forms.MenuItem
        Me.mnuFileLine2 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuToolsPath = New System.Windows.Forms.MenuItem
        Me.mnuHideDOS = New System.Windows.Forms.MenuItem
        Me.mnuOptionsLine1 = New System.Windows.Forms.MenuItem
        Me.mnuResetAll = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lblStatus = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabConv3ds.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabConvx.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabConvxof.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupSrc.SuspendLayout()
        Me.GroupDest.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabConv3ds, Me.TabConvx, Me.TabConvxof})
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(456, 224)
        Me.TabControl1.TabIndex = 0
        '
        'TabConv3ds
        '
        Me.TabConv3ds.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1})
        Me.TabConv3ds.Location = New System.Drawing.Point(4, 22)
        Me.TabConv3ds.Name = "TabConv3ds"
        Me.TabConv3ds.Size = New System.Drawing.Size(448, 198)
        Me.TabConv3ds.TabIndex = 0
        Me.TabConv3ds.Text = "Conv3ds.exe"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdConv3dsDefault, Me.lblConv3ds, Me.cboMapExtension, Me.cboVerboseLevel, Me.chkVerbose, Me.chkSaveTemplates, Me.chkSaveText, Me.txtScaleFactor, Me.chkScaleMeshes, Me.chkSpecular, Me.chkBlackFaces, Me.txtFaceColorAlphaMax, Me.chkFaceColorAlphaMax, Me.txtFaceColorAlpha, Me.chkFaceColorAlpha, Me.chkTextureMapping, Me.chkReverseWinding, Me.chkTextureCoords, Me.chkKeyframeData, Me.chkFrameTransforms, Me.chkNormalData, Me.chkMaterialData, Me.chkChangeMapExtension, Me.chkSingleFrame, Me.chkAnimationData, Me.chkSingleMesh})
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(432, 176)
        Me.Panel1.TabIndex = 9
        '
        'cmdConv3dsDefault
        '
        Me.cmdConv3dsDefault.Location = New System.Drawing.Point(336, 8)
        Me.cmdConv3dsDefault.Name = "cmdConv3dsDefault"
        Me.cmdConv3dsDefault.Size = New System.Drawing.Size(72, 24)
        Me.cmdConv3dsDefault.TabIndex = 36
        Me.cmdConv3dsDefault.Text = "Default"
        '
        'lblConv3ds
        '
        Me.lblConv3ds.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConv3ds.Location = New System.Drawing.Point(0, 8)
        Me.lblConv3ds.Name = "lblConv3ds"
        Me.lblConv3ds.Size = New System.Drawing.Size(312, 16)
        Me.lblConv3ds.TabIndex = 35
        Me.lblConv3ds.Text = "Convert 3D Studio File (.3ds) to a X-File (.x)"
        '
        'cboMapExtension
        '
        Me.cboMapExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMapExtension.Enabled = False
        Me.cboMapExtension.Location = New System.Drawing.Point(336, 109)
        Me.cboMapExtension.Name = "cboMapExtension"
        Me.cboMapExtension.Size = New System.Drawing.Size(64, 21)
        Me.cboMapExtension.TabIndex = 34
        '
        'cboVerboseLevel
        '
        Me.cboVerboseLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVerboseLevel.Enabled = False
        Me.cboVerboseLevel.Location = New System.Drawing.Point(264, 469)
        Me.cboVerboseLevel.Name = "cboVerboseLevel"
        Me.cboVerboseLevel.Size = New System.Drawing.Size(136, 21)
        Me.cboVerboseLevel.TabIndex = 33
        '
        'chkVerbose
        '
        Me.chkVerbose.Location = New System.Drawing.Point(16, 472)
        Me.chkVerbose.Name = "chkVerbose"
        Me.chkVerbose.Size = New System.Drawing.Size(208, 16)
        Me.chkVerbose.TabIndex = 32
        Me.chkVerbose.Text = "Verbose mode using this level:"
        '
        'chkSaveTemplates
        '
        Me.chkSaveTemplates.Location = New System.Drawing.Point(16, 448)
        Me.chkSaveTemplates.Name = "chkSaveTemplates"
        Me.chkSaveTemplates.Size = New System.Drawing.Size(208, 16)
        Me.chkSaveTemplates.TabIndex = 31
        Me.chkSaveTemplates.Text = "Save x-file templates."
        '
        'chkSaveText
        '
        Me.chkSaveText.Location = New System.Drawing.Point(16, 424)
        Me.chkSaveText.Name = "chkSaveText"
        Me.chkSaveText.Size = New System.Drawing.Size(240, 16)
        Me.chkSaveText.TabIndex = 30
        Me.chkSaveText.Text = "Save x-file as text."
        '
        'txtScaleFactor
        '
        Me.txtScaleFactor.Enabled = False
        Me.txtScaleFactor.Location = New System.Drawing.Point(344, 397)
        Me.txtScaleFactor.MaxLength = 10
        Me.txtScaleFactor.Name = "txtScaleFactor"
        Me.txtScaleFactor.Size = New System.Drawing.Size(56, 21)
        Me.txtScaleFactor.TabIndex = 29
        Me.txtScaleFactor.Text = ""
        '
        'chkScaleMeshes
        '
        Me.chkScaleMeshes.Location = New System.Drawing.Point(16, 400)
        Me.chkScaleMeshes.Name = "chkScaleMeshes"
        Me.chkScaleMeshes.Size = New System.Drawing.Size(256, 16)
        Me.chkScaleMeshes.TabIndex = 28
        Me.chkScaleMeshes.Text = "Scale the meshes by this factor:"
        '
        'chkSpecular
        '
        Me.chkSpecular.Location = New System.Drawing.Point(16, 376)
        Me.chkSpecular.Name = "chkSpecular"
        Me.chkSpecular.Size = New System.Drawing.Size(280, 16)
        Me.chkSpecular.TabIndex = 27
        Me.chkSpecular.Text = "Don't use 3ds specular color for materials."
        '
        'chkBlackFaces
        '
        Me.chkBlackFaces.Location = New System.Drawing.Point(16, 352)
        Me.chkBlackFaces.Name = "chkBlackFaces"
        Me.chkBlackFaces.Size = New System.Drawing.Size(336, 16)
        Me.chkBlackFaces.TabIndex = 26
        Me.chkBlackFaces.Text = "Don't change black textured faces to white textured faces."
        '
        'txtFaceColorAlphaMax
        '
        Me.txtFaceColorAlphaMax.Enabled = False
        Me.txtFaceColorAlphaMax.Location = New System.Drawing.Point(344, 325)
        Me.txtFaceColorAlphaMax.MaxLength = 10
        Me.txtFaceColorAlphaMax.Name = "txtFaceColorAlphaMax"
        Me.txtFaceColorAlphaMax.Size = New System.Drawing.Size(56, 21)
        Me.txtFaceColorAlphaMax.TabIndex = 25
        Me.txtFaceColorAlphaMax.Text = ""
        '
        'chkFaceColorAlphaMax
        '
        Me.chkFaceColorAlphaMax.Location = New System.Drawing.Point(16, 328)
        Me.chkFaceColorAlphaMax.Name = "chkFaceColorAlphaMax"
        Me.chkFaceColorAlphaMax.Size = New System.Drawing.Size(311, 16)
        Me.chkFaceColorAlphaMax.TabIndex = 24
        Me.chkFaceColorAlphaMax.Text = "Specify maximum alpha value to be affected by delta:"
        '
        'txtFaceColorAlpha
        '
        Me.txtFaceColorAlpha.Enabled = False
        Me.txtFaceColorAlpha.Location = New System.Drawing.Point(344, 301)
        Me.txtFaceColorAlpha.MaxLength = 10
        Me.txtFaceColorAlpha.Name = "txtFaceColorAlpha"
        Me.txtFaceColorAlpha.Size = New System.Drawing.Size(56, 21)
        Me.txtFaceColorAlpha.TabIndex = 23
        Me.txtFaceColorAlpha.Text = ""
        '
        'chkFaceColorAlpha
        '
        Me.chkFaceColorAlpha.Location = New System.Drawing.Point(16, 304)
        Me.chkFaceColorAlpha.Name = "chkFaceColorAlpha"
        Me.chkFaceColorAlpha.Size = New System.Drawing.Size(310, 16)
        Me.chkFaceColorAlpha.TabIndex = 22
        Me.chkFaceColorAlpha.Text = "Specify face color alpha delta between 0 and 1:"
        '
        'chkTextureMapping
        '
        Me.chkTextureMapping.Location = New System.Drawing.Point(16, 280)
        Me.chkTextureMapping.Name = "chkTextureMapping"
        Me.chkTextureMapping.Size = New System.Drawing.Size(352, 16)
        Me.chkTextureMapping.TabIndex = 21
        Me.chkTextureMapping.Text = "Don't include texture mapping information."
        '
        'chkReverseWinding
        '
        Me.chkReverseWinding.Location = New System.Drawing.Point(16, 256)
        Me.chkReverseWinding.Name = "chkReverseWinding"
        Me.chkReverseWinding.Size = New System.Drawing.Size(368, 16)
        Me.chkReverseWinding.TabIndex = 20
        Me.chkReverseWinding.Text = "Reverse winding order for face and normal information."
        '
        'chkTextureCoords
        '
        Me.chkTextureCoords.Location = New System.Drawing.Point(16, 232)
        Me.chkTextureCoords.Name = "chkTextureCoords"
        Me.chkTextureCoords.Size = New System.Drawing.Size(232, 16)
        Me.chkTextureCoords.TabIndex = 19
        Me.chkTextureCoords.Text = "Don't include texture coordinates."
        '
        'chkKeyframeData
        '
        Me.chkKeyframeData.Location = New System.Drawing.Point(16, 208)
        Me.chkKeyframeData.Name = "chkKeyframeData"
        Me.chkKeyframeData.Size = New System.Drawing.Size(248, 16)
        Me.chkKeyframeData.TabIndex = 17
        Me.chkKeyframeData.Text = "Don't try to resolve keyframe hierarchy."
        '
        'chkFrameTransforms
        '
        Me.chkFrameTransforms.Location = New System.Drawing.Point(16, 184)
        Me.chkFrameTransforms.Name = "chkFrameTransforms"
        Me.chkFrameTransforms.Size = New System.Drawing.Size(216, 16)
        Me.chkFrameTransforms.TabIndex = 16
        Me.chkFrameTransforms.Text = "Don't include frame transforms."
        '
        'chkNormalData
        '
        Me.chkNormalData.Location = New System.Drawing.Point(16, 160)
        Me.chkNormalData.Name = "chkNormalData"
        Me.chkNormalData.Size = New System.Drawing.Size(216, 16)
        Me.chkNormalData.TabIndex = 15
        Me.chkNormalData.Text = "Don't include normal data."
        '
        'chkMaterialData
        '
        Me.chkMaterialData.Location = New System.Drawing.Point(16, 136)
        Me.chkMaterialData.Name = "chkMaterialData"
        Me.chkMaterialData.Size = New System.Drawing.Size(192, 16)
        Me.chkMaterialData.TabIndex = 14
        Me.chkMaterialData.Text = "Don't include material data."
        '
        'chkChangeMapExtension
        '
        Me.chkChangeMapExtension.Location = New System.Drawing.Point(16, 112)
        Me.chkChangeMapExtension.Name = "chkChangeMapExtension"
        Me.chkChangeMapExtension.Size = New System.Drawing.Size(256, 16)
        Me.chkChangeMapExtension.TabIndex = 12
        Me.chkChangeMapExtension.Text = "Change extension of texture map files to:"
        '
        'chkSingleFrame
        '
        Me.chkSingleFrame.Location = New System.Drawing.Point(16, 88)
        Me.chkSingleFrame.Name = "chkSingleFrame"
        Me.chkSingleFrame.Size = New System.Drawing.Size(296, 16)
        Me.chkSingleFrame.TabIndex = 11
        Me.chkSingleFrame.Text = "Wrap all hierarchies in a top level frame."
        '
        'chkAnimationData
        '
        Me.chkAnimationData.Location = New System.Drawing.Point(16, 64)
        Me.chkAnimationData.Name = "chkAnimationData"
        Me.chkAnimationData.Size = New System.Drawing.Size(272, 16)
        Me.chkAnimationData.TabIndex = 10
        Me.chkAnimationData.Text = "Include animation data."
        '
        'chkSingleMesh
        '
        Me.chkSingleMesh.Location = New System.Drawing.Point(16, 40)
        Me.chkSingleMesh.Name = "chkSingleMesh"
        Me.chkSingleMesh.Size = New System.Drawing.Size(352, 16)
        Me.chkSingleMesh.TabIndex = 9
        Me.chkSingleMesh.Text = "Output model as single mesh without frame hierarchy."
        '
        'TabConvx
        '
        Me.TabConvx.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2})
        Me.TabConvx.Location = New System.Drawing.Point(4, 22)
        Me.TabConvx.Name = "TabConvx"
        Me.TabConvx.Size = New System.Drawing.Size(448, 198)
        Me.TabConvx.TabIndex = 1
        Me.TabConvx.Text = "Convx.exe"
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdConvxDefault, Me.chkXTemplate, Me.chkXText, Me.Label1})
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(432, 184)
        Me.Panel2.TabIndex = 0
        '
        'cmdConvxDefault
        '
        Me.cmdConvxDefault.Location = New System.Drawing.Point(336, 8)
        Me.cmdConvxDefault.Name = "cmdConvxDefault"
        Me.cmdConvxDefault.Size = New System.Drawing.Size(72, 24)
        Me.cmdConvxDefault.TabIndex = 39
        Me.cmdConvxDefault.Text = "Default"
        '
        'chkXTemplate
        '
        Me.chkXTemplate.Location = New System.Drawing.Point(16, 64)
        Me.chkXTemplate.Name = "chkXTemplate"
        Me.chkXTemplate.Size = New System.Drawing.Size(216, 16)
        Me.chkXTemplate.TabIndex = 38
        Me.chkXTemplate.Text = "Include template definitions."
        '
        'chkXText
        '
        Me.chkXText.Location = New System.Drawing.Point(16, 40)
        Me.chkXText.Name = "chkXText"
        Me.chkXText.Size = New System.Drawing.Size(192, 16)
        Me.chkXText.TabIndex = 37
        Me.chkXText.Text = "Generate text format x-file."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 16)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Change X-File (.x) Data Format"
        '
        'TabConvxof
        '
        Me.TabConvxof.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel3})
        Me.TabConvxof.Location = New System.Drawing.Point(4, 22)
        Me.TabConvxof.Name = "TabConvxof"
        Me.TabConvxof.Size = New System.Drawing.Size(448, 198)
        Me.TabConvxof.TabIndex = 2
        Me.TabConvxof.Text = "Convxof.exe"
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdConvxofDefault, Me.chkXOFTemplate, Me.chkXOFText, Me.Label2})
        Me.Panel3.Location = New System.Drawing.Point(8, 8)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(432, 184)
        Me.Panel3.TabIndex = 1
        '
        'cmdConvxofDefault
        '
        Me.cmdConvxofDefault.Location = New System.Drawing.Point(336, 8)
        Me.cmdConvxofDefault.Name = "cmdConvxofDefault"
        Me.cmdConvxofDefault.Size = New System.Drawing.Size(72, 24)
        Me.cmdConvxofDefault.TabIndex = 40
        Me.cmdConvxofDefault.Text = "Default"
        '
        'chkXOFTemplate
        '
        Me.chkXOFTemplate.Location = New System.Drawing.Point(16, 64)
        Me.chkXOFTemplate.Name = "chkXOFTemplate"
        Me.chkXOFTemplate.Size = New System.Drawing.Size(216, 16)
        Me.chkXOFTemplate.TabIndex = 39
        Me.chkXOFTemplate.Text = "Include template definitions."
        '
        'chkXOFText
        '
        Me.chkXOFText.Location = New System.Drawing.Point(16, 40)
        Me.chkXOFText.Name = "chkXOFText"
        Me.chkXOFText.Size = New System.Drawing.Size(192, 16)
        Me.chkXOFText.TabIndex = 38
        Me.chkXOFText.Text = "Generate text format x-file."
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(280, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Convert XOF File (.xof) to X-File (.x)"
        '
        'CmdExit
        '
        Me.CmdExit.Location = New System.Drawing.Point(344, 408)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(120, 24)
        Me.CmdExit.TabIndex = 1
        Me.CmdExit.Text = "Exit"
        '
        'CmdConvert
        '
        Me.CmdConvert.Location = New System.Drawing.Point(216, 408)
        Me.CmdConvert.Name = "CmdConvert"
        Me.CmdConvert.Size = New System.Drawing.Size(120, 24)
        Me.CmdConvert.TabIndex = 2
        Me.CmdConvert.Text = "&Convert File"
        '
        'GroupSrc
        '
        Me.GroupSrc.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkConvertFolder, Me.CmdBrowseSource, Me.txtSrc})
        Me.GroupSrc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupSrc.Location = New System.Drawing.Point(8, 240)
        Me.GroupSrc.Name = "GroupSrc"
        Me.GroupSrc.Size = New System.Drawing.Size(456, 80)
        Me.GroupSrc.TabIndex = 9
        Me.GroupSrc.TabStop = False
        Me.GroupSrc.Text = "Source File:"
        '
        'chkConvertFolder
        '
        Me.chkConvertFolder.BackColor = System.Drawing.SystemColors.Control
        Me.chkConvertFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkConvertFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConvertFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkConvertFolder.Location = New System.Drawing.Point(16, 48)
        Me.chkConvertFolder.Name = "chkConvertFolder"
        Me.chkConvertFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkConvertFolder.Size = New System.Drawing.Size(241, 17)
        Me.chkConvertFolder.TabIndex = 10
        Me.chkConvertFolder.Text = "Convert all files in specified folder."
        '
        'CmdBrowseSource
        '
        Me.CmdBrowseSource.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBrowseSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBrowseSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBrowseSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBrowseSource.Location = New System.Drawing.Point(424, 24)
        Me.CmdBrowseSource.Name = "CmdBrowseSource"
        Me.CmdBrowseSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBrowseSource.Size = New System.Drawing.Size(21, 21)
        Me.CmdBrowseSource.TabIndex = 9
        Me.CmdBrowseSource.Text = "..."
        '
        'txtSrc
        '
        Me.txtSrc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSrc.Location = New System.Drawing.Point(16, 24)
        Me.txtSrc.Name = "txtSrc"
        Me.txtSrc.Size = New System.Drawing.Size(400, 21)
        Me.txtSrc.TabIndex = 8
        Me.txtSrc.Text = ""
        '
        'GroupDest
        '
        Me.GroupDest.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdBrowseDestination, Me.txtDest})
        Me.GroupDest.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupDest.Location = New System.Drawing.Point(8, 328)
        Me.GroupDest.Name = "GroupDest"
        Me.GroupDest.Size = New System.Drawing.Size(456, 64)
        Me.GroupDest.TabIndex = 10
        Me.GroupDest.TabStop = False
        Me.GroupDest.Text = "Destination Folder:"
        '
        'CmdBrowseDestination
        '
        Me.CmdBrowseDestination.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBrowseDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBrowseDestination.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBrowseDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBrowseDestination.Location = New System.Drawing.Point(424, 24)
        Me.CmdBrowseDestination.Name = "CmdBrowseDestination"
        Me.CmdBrowseDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBrowseDestination.Size = New System.Drawing.Size(21, 21)
        Me.CmdBrowseDestination.TabIndex = 10
        Me.CmdBrowseDestination.Text = "..."
        '
        'txtDest
        '
        Me.txtDest.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDest.Location = New System.Drawing.Point(16, 24)
        Me.txtDest.Name = "txtDest"
        Me.txtDest.Size = New System.Drawing.Size(400, 21)
        Me.txtDest.TabIndex = 9
        Me.txtDest.Text = ""
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuOptions, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSelectSource, Me.mnuSelectDestination, Me.mnuFileLine1, Me.mnuConvert, Me.mnuFileLine2, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuSelectSource
        '
        Me.mnuSelectSource.Index = 0
        Me.mnuSelectSource.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuSelectSource.Text = "&Select Source File..."
        '
        'mnuSelectDestination
        '
        Me.mnuSelectDestination.Index = 1
        Me.mnuSelectDestination.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.mnuSelectDestination.Text = "Select &Destination Folder..."
        '
        'mnuFileLine1
        '
        Me.mnuFileLine1.Index = 2
        Me.mnuFileLine1.Text = "-"
        '
        'mnuConvert
        '
        Me.mnuConvert.Index = 3
        Me.mnuConvert.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuConvert.Text = "&Convert File"
        '
        'mnuFileLine2
        '
        Me.mnuFileLine2.Index = 4
        Me.mnuFileLine2.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 5
        Me.mnuExit.Text = "E&xit"
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 1
        Me.mnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsPath, Me.mnuHideDOS, Me.mnuOptionsLine1, Me.mnuResetAll})
        Me.mnuOptions.Text = "&Options"
        '
        'mnuToolsPath
        '
        Me.mnuToolsPath.Index = 0
        Me.mnuToolsPath.Text = "Select External &Programs Path..."
        '
        'mnuHideDOS
        '
        Me.mnuHideDOS.Index = 1
        Me.mnuHideDOS.Text = "&Hide DOS Window"
        '
        'mnuOptionsLine1
        '
        Me.mnuOptionsLine1.Index = 2
        Me.mnuOptionsLine1.Text = "-"
        '
        'mnuResetAll
        '
        Me.mnuResetAll.Index = 3
        Me.mnuResetAll.Text = "&Reset Everything"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuAbout.Text = "&About..."
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(16, 412)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(192, 16)
        Me.lblStatus.TabIndex = 11
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(472, 443)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblStatus, Me.GroupDest, Me.GroupSrc, Me.CmdConvert, Me.CmdExit, Me.TabControl1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.Text = "winconvx"
        Me.TabControl1.ResumeLayout(False)
        Me.TabConv3ds.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabConvx.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TabConvxof.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupSrc.ResumeLayout(False)
        Me.GroupDest.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
