Partial Class About
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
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
	Friend WithEvents Version As System.Windows.Forms.Label
	Friend WithEvents SourceForge As System.Windows.Forms.LinkLabel
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Ok As System.Windows.Forms.Button
	Friend WithEvents ProgName As System.Windows.Forms.Label
	Friend WithEvents linkPits As System.Windows.Forms.LinkLabel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents lbMagic As System.Windows.Forms.Label
	Friend WithEvents MagicLink As System.Windows.Forms.LinkLabel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(About))
		Me.ProgName = New System.Windows.Forms.Label
		Me.Version = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Ok = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.lbMagic = New System.Windows.Forms.Label
		Me.MagicLink = New System.Windows.Forms.LinkLabel
		Me.linkPits = New System.Windows.Forms.LinkLabel
		Me.Label3 = New System.Windows.Forms.Label
		Me.SourceForge = New System.Windows.Forms.LinkLabel
		Me.SuspendLayout()
		'
		'ProgName
		'
		Me.ProgName.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ProgName.Location = New System.Drawing.Point(53, 16)
		Me.ProgName.Name = "ProgName"
		Me.ProgName.Size = New System.Drawing.Size(144, 32)
		Me.ProgName.TabIndex = 0
		Me.ProgName.Text = "CenterLine"
		'
		'Version
		'
		Me.Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Version.Location = New System.Drawing.Point(49, 64)
		Me.Version.Name = "Version"
		Me.Version.Size = New System.Drawing.Size(152, 16)
		Me.Version.TabIndex = 1
		Me.Version.Text = "Version 4.0 Alpha 1.3"
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(33, 96)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(184, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "by SilverHeron and NightBuilder"
		'
		'Ok
		'
		Me.Ok.Location = New System.Drawing.Point(89, 272)
		Me.Ok.Name = "Ok"
		Me.Ok.Size = New System.Drawing.Size(72, 24)
		Me.Ok.TabIndex = 5
		Me.Ok.TabStop = False
		Me.Ok.Text = "O&k"
		'
		'Label2
		'
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(34, 120)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(67, 16)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "and the Crew"
		'
		'lbMagic
		'
		Me.lbMagic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbMagic.Location = New System.Drawing.Point(44, 208)
		Me.lbMagic.Name = "lbMagic"
		Me.lbMagic.Size = New System.Drawing.Size(163, 16)
		Me.lbMagic.TabIndex = 8
		Me.lbMagic.Text = "We use the Magic Library at:"
		'
		'MagicLink
		'
		Me.MagicLink.Location = New System.Drawing.Point(66, 232)
		Me.MagicLink.Name = "MagicLink"
		Me.MagicLink.Size = New System.Drawing.Size(119, 16)
		Me.MagicLink.TabIndex = 9
		Me.MagicLink.TabStop = True
		Me.MagicLink.Text = "www.dotnetmagic.com"
		'
		'linkPits
		'
		Me.linkPits.Location = New System.Drawing.Point(114, 120)
		Me.linkPits.Name = "linkPits"
		Me.linkPits.Size = New System.Drawing.Size(103, 16)
		Me.linkPits.TabIndex = 10
		Me.linkPits.TabStop = True
		Me.linkPits.Text = "www.crew.example"
		'
		'Label3
		'
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(17, 152)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(216, 16)
		Me.Label3.TabIndex = 11
		Me.Label3.Text = "Now as GNU General Public License at:"
		'
		'SourceForge
		'
		Me.SourceForge.Location = New System.Drawing.Point(41, 176)
		Me.SourceForge.Name = "SourceForge"
		Me.SourceForge.Size = New System.Drawing.Size(168, 16)
		Me.SourceForge.TabIndex = 12
		Me.SourceForge.TabStop = True
		Me.SourceForge.Text = "www.sourceforge.net/centerline"
		'
		'About
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(250, 304)
		Me.ControlBox = False
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.SourceForge, Me.Label3, Me.linkPits, Me.MagicLink, Me.lbMagic, Me.Label2, Me.Ok, Me.Label1, Me.Version, Me.ProgName})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "About"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "About"
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
