Partial Class Mainform
    Inherits CL4Lib.CL4Mainform

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRight As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDown As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRotateLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRotateRight As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomIn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomOut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSegment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuXSection As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWSection As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFSection As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTSO As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTSD As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAI As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGraphics As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ftab As Crownwood.Magic.Controls.TabControl
    Friend WithEvents lbOutputList As System.Windows.Forms.ListBox
    Friend WithEvents pgProperties As System.Windows.Forms.PropertyGrid
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem("&File")
        Me.mnuOpen = New System.Windows.Forms.MenuItem("&Open")
        Me.mnuSave = New System.Windows.Forms.MenuItem("&Save")
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem("Save &As...")
        Me.mnuExport = New System.Windows.Forms.MenuItem("&Export")
        Me.mnuExit = New System.Windows.Forms.MenuItem("E&xit")
        Me.mnuEdit = New System.Windows.Forms.MenuItem("&Edit")
        Me.mnuUndo = New System.Windows.Forms.MenuItem("&Undo")
        Me.mnuView = New System.Windows.Forms.MenuItem("&View")
        Me.mnuLeft = New System.Windows.Forms.MenuItem("&Left")
        Me.mnuRight = New System.Windows.Forms.MenuItem("&Right")
        Me.mnuUp = New System.Windows.Forms.MenuItem("&Up")
        Me.mnuDown = New System.Windows.Forms.MenuItem("&Down")
        Me.mnuRotateLeft = New System.Windows.Forms.MenuItem("Rotate L&eft")
        Me.mnuRotateRight = New System.Windows.Forms.MenuItem("Rotate Ri&ght")
        Me.mnuZoomIn = New System.Windows.Forms.MenuItem("Zoom &In")
        Me.mnuZoomOut = New System.Windows.Forms.MenuItem("Zoom &Out")
        Me.mnuSegment = New System.Windows.Forms.MenuItem("&Segment")
        Me.mnuXSection = New System.Windows.Forms.MenuItem("&X-Section")
        Me.mnuWSection = New System.Windows.Forms.MenuItem("&W-Section")
        Me.mnuFSection = New System.Windows.Forms.MenuItem("F-Se&ction")
        Me.mnuTSO = New System.Windows.Forms.MenuItem("TS&O")
        Me.mnuTSD = New System.Windows.Forms.MenuItem("TS&D")
        Me.mnuSettings = New System.Windows.Forms.MenuItem("Se&ttings")
        Me.mnuAI = New System.Windows.Forms.MenuItem("&AI")
        Me.mnuTools = New System.Windows.Forms.MenuItem("T&ools")
        Me.mnuGraphics = New System.Windows.Forms.MenuItem("&Graphics")
        Me.mnuHelp = New System.Windows.Forms.MenuItem("&Help")
        Me.mnuAbout = New System.Windows.Forms.MenuItem("&About")
        Me.ftab = New Crownwood.Magic.Controls.TabControl
        Me.lbOutputList = New System.Windows.Forms.ListBox
        Me.pgProperties = New System.Windows.Forms.PropertyGrid
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuSegment, Me.mnuXSection, Me.mnuWSection, Me.mnuFSection, Me.mnuTSO, Me.mnuTSD, Me.mnuSettings, Me.mnuAI, Me.mnuTools, Me.mnuGraphics, Me.mnuHelp})
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuExport, Me.mnuExit})
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUndo})
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLeft, Me.mnuRight, Me.mnuUp, Me.mnuDown, Me.mnuRotateLeft, Me.mnuRotateRight, Me.mnuZoomIn, Me.mnuZoomOut})
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        '
        'ftab
        '
        Me.ftab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ftab.Name = "ftab"
        '
        'lbOutputList
        '
        Me.lbOutputList.Name = "lbOutputList"
        Me.lbOutputList.HorizontalScrollbar = True
        '
        'pgProperties
        '
        Me.pgProperties.Name = "pgProperties"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        '
        'Mainform
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(960, 680)
        Me.Controls.Add(Me.ftab)
        Me.Menu = Me.MainMenu1
        Me.Name = "Mainform"
        Me.Text = "CenterLine 4"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
