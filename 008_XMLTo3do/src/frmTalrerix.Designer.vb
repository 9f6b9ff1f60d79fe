Option Strict Off
Option Explicit On

Partial Class frmTalrerix
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chk2002 As System.Windows.Forms.CheckBox
	Public WithEvents txtXmlFile As System.Windows.Forms.TextBox
    Public WithEvents txtSaveFile As System.Windows.Forms.TextBox
    Public WithEvents cmdXmlBrowse As System.Windows.Forms.Button
    Public WithEvents cmd3doBrowse As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents List1 As System.Windows.Forms.ListBox
    Public WithEvents List2 As System.Windows.Forms.ListBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents chxRefMarkers As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTalrerix))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chk2002 = New System.Windows.Forms.CheckBox
        Me.chxRefMarkers = New System.Windows.Forms.CheckBox
        Me.List2 = New System.Windows.Forms.ListBox
        Me.List1 = New System.Windows.Forms.ListBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.cmd3doBrowse = New System.Windows.Forms.Button
        Me.cmdXmlBrowse = New System.Windows.Forms.Button
        Me.txtSaveFile = New System.Windows.Forms.TextBox
        Me.txtXmlFile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chk2002
        '
        Me.chk2002.BackColor = System.Drawing.SystemColors.Control
        Me.chk2002.Cursor = System.Windows.Forms.Cursors.Default
        Me.chk2002.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk2002.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chk2002.Location = New System.Drawing.Point(328, 312)
        Me.chk2002.Name = "chk2002"
        Me.chk2002.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chk2002.Size = New System.Drawing.Size(137, 17)
        Me.chk2002.TabIndex = 9
        Me.chk2002.Text = "nr2002 (no Shared bit)"
        Me.chk2002.Visible = False
        '
        'chxRefMarkers
        '
        Me.chxRefMarkers.BackColor = System.Drawing.SystemColors.Control
        Me.chxRefMarkers.Cursor = System.Windows.Forms.Cursors.Default
        Me.chxRefMarkers.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chxRefMarkers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chxRefMarkers.Location = New System.Drawing.Point(328, 272)
        Me.chxRefMarkers.Name = "chxRefMarkers"
        Me.chxRefMarkers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chxRefMarkers.Size = New System.Drawing.Size(137, 25)
        Me.chxRefMarkers.TabIndex = 8
        Me.chxRefMarkers.Text = "Use Ref Markers"
        Me.chxRefMarkers.Visible = False
        '
        'List2
        '
        Me.List2.BackColor = System.Drawing.SystemColors.Window
        Me.List2.Cursor = System.Windows.Forms.Cursors.Default
        Me.List2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List2.ItemHeight = 14
        Me.List2.Location = New System.Drawing.Point(16, 264)
        Me.List2.Name = "List2"
        Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List2.Size = New System.Drawing.Size(289, 130)
        Me.List2.TabIndex = 6
        Me.List2.Visible = False
        '
        'List1
        '
        Me.List1.BackColor = System.Drawing.SystemColors.Window
        Me.List1.Cursor = System.Windows.Forms.Cursors.Default
        Me.List1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.List1.ItemHeight = 14
        Me.List1.Location = New System.Drawing.Point(16, 72)
        Me.List1.Name = "List1"
        Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.List1.Size = New System.Drawing.Size(289, 144)
        Me.List1.TabIndex = 5
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(320, 80)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 41)
        Me.Command1.TabIndex = 4
        Me.Command1.Text = "XML >> 3do"
        '
        'cmd3doBrowse
        '
        Me.cmd3doBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmd3doBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd3doBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd3doBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd3doBrowse.Location = New System.Drawing.Point(320, 32)
        Me.cmd3doBrowse.Name = "cmd3doBrowse"
        Me.cmd3doBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd3doBrowse.Size = New System.Drawing.Size(65, 17)
        Me.cmd3doBrowse.TabIndex = 3
        Me.cmd3doBrowse.Text = "Browse"
        '
        'cmdXmlBrowse
        '
        Me.cmdXmlBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdXmlBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdXmlBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdXmlBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdXmlBrowse.Location = New System.Drawing.Point(344, 360)
        Me.cmdXmlBrowse.Name = "cmdXmlBrowse"
        Me.cmdXmlBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdXmlBrowse.Size = New System.Drawing.Size(65, 17)
        Me.cmdXmlBrowse.TabIndex = 2
        Me.cmdXmlBrowse.Text = "Browse"
        Me.cmdXmlBrowse.Visible = False
        '
        'txtSaveFile
        '
        Me.txtSaveFile.AcceptsReturn = True
        Me.txtSaveFile.AutoSize = False
        Me.txtSaveFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtSaveFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSaveFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaveFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSaveFile.Location = New System.Drawing.Point(16, 32)
        Me.txtSaveFile.MaxLength = 0
        Me.txtSaveFile.Name = "txtSaveFile"
        Me.txtSaveFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSaveFile.Size = New System.Drawing.Size(289, 19)
        Me.txtSaveFile.TabIndex = 1
        Me.txtSaveFile.Text = ""
        '
        'txtXmlFile
        '
        Me.txtXmlFile.AcceptsReturn = True
        Me.txtXmlFile.AutoSize = False
        Me.txtXmlFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtXmlFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtXmlFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXmlFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtXmlFile.Location = New System.Drawing.Point(192, 344)
        Me.txtXmlFile.MaxLength = 0
        Me.txtXmlFile.Name = "txtXmlFile"
        Me.txtXmlFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtXmlFile.Size = New System.Drawing.Size(289, 19)
        Me.txtXmlFile.TabIndex = 0
        Me.txtXmlFile.Text = ""
        Me.txtXmlFile.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "3do Filename"
        '
        'frmTalrerix
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(500, 264)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.chk2002, Me.chxRefMarkers, Me.List2, Me.List1, Me.Command1, Me.cmd3doBrowse, Me.cmdXmlBrowse, Me.txtSaveFile, Me.txtXmlFile})
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTalrerix"
        Me.Text = "Talrerix"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
