Partial Class frmTalrerix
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
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents txtShapePath As System.Windows.Forms.TextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents chxRefMarkers As System.Windows.Forms.CheckBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents List2 As System.Windows.Forms.ListBox
	Public WithEvents txtXmlFile As System.Windows.Forms.TextBox
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents cmd3doBrowse As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents cmdXmlBrowse As System.Windows.Forms.Button
	Public WithEvents txtSaveFile As System.Windows.Forms.TextBox
	Public WithEvents List3 As System.Windows.Forms.ListBox
	Public WithEvents btn_Clear As System.Windows.Forms.Button
	Public WithEvents chkUnk15 As System.Windows.Forms.CheckBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTalrerix))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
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
		Me.chkUnk15 = New System.Windows.Forms.CheckBox
		Me.btn_Clear = New System.Windows.Forms.Button
		Me.List3 = New System.Windows.Forms.ListBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtShapePath = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.chk2002.BackColor = System.Drawing.SystemColors.Control
		Me.chk2002.Cursor = System.Windows.Forms.Cursors.Default
		Me.chk2002.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chk2002.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chk2002.Location = New System.Drawing.Point(328, 208)
		Me.chk2002.Name = "chk2002"
		Me.chk2002.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chk2002.Size = New System.Drawing.Size(137, 17)
		Me.chk2002.TabIndex = 9
		Me.chk2002.Text = "nr2002 (no Shared bit)"
		Me.chxRefMarkers.BackColor = System.Drawing.SystemColors.Control
		Me.chxRefMarkers.Checked = True
		Me.chxRefMarkers.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chxRefMarkers.Cursor = System.Windows.Forms.Cursors.Default
		Me.chxRefMarkers.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chxRefMarkers.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chxRefMarkers.Location = New System.Drawing.Point(328, 168)
		Me.chxRefMarkers.Name = "chxRefMarkers"
		Me.chxRefMarkers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chxRefMarkers.Size = New System.Drawing.Size(137, 25)
		Me.chxRefMarkers.TabIndex = 8
		Me.chxRefMarkers.Text = "Use Ref Markers"
		Me.List2.BackColor = System.Drawing.SystemColors.Window
		Me.List2.Cursor = System.Windows.Forms.Cursors.Default
		Me.List2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List2.ItemHeight = 14
		Me.List2.Location = New System.Drawing.Point(16, 328)
		Me.List2.Name = "List2"
		Me.List2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List2.Size = New System.Drawing.Size(289, 130)
		Me.List2.TabIndex = 6
		Me.List1.BackColor = System.Drawing.SystemColors.Window
		Me.List1.Cursor = System.Windows.Forms.Cursors.Default
		Me.List1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List1.ItemHeight = 14
		Me.List1.Location = New System.Drawing.Point(16, 176)
		Me.List1.Name = "List1"
		Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List1.Size = New System.Drawing.Size(289, 144)
		Me.List1.TabIndex = 5
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Location = New System.Drawing.Point(320, 72)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(89, 41)
		Me.Command1.TabIndex = 4
		Me.Command1.Text = "XML >> 3do"
		Me.cmd3doBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmd3doBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmd3doBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmd3doBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmd3doBrowse.Location = New System.Drawing.Point(320, 136)
		Me.cmd3doBrowse.Name = "cmd3doBrowse"
		Me.cmd3doBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmd3doBrowse.Size = New System.Drawing.Size(65, 17)
		Me.cmd3doBrowse.TabIndex = 3
		Me.cmd3doBrowse.Text = "Browse"
		Me.cmdXmlBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdXmlBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdXmlBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdXmlBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdXmlBrowse.Location = New System.Drawing.Point(320, 32)
		Me.cmdXmlBrowse.Name = "cmdXmlBrowse"
		Me.cmdXmlBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdXmlBrowse.Size = New System.Drawing.Size(65, 17)
		Me.cmdXmlBrowse.TabIndex = 2
		Me.cmdXmlBrowse.Text = "Browse"
		Me.txtSaveFile.AcceptsReturn = True
		Me.txtSaveFile.AutoSize = False
		Me.txtSaveFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtSaveFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSaveFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSaveFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSaveFile.Location = New System.Drawing.Point(16, 136)
		Me.txtSaveFile.MaxLength = 0
		Me.txtSaveFile.Name = "txtSaveFile"
		Me.txtSaveFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSaveFile.Size = New System.Drawing.Size(289, 19)
		Me.txtSaveFile.TabIndex = 1
		Me.txtSaveFile.Text = ""
		Me.txtXmlFile.AcceptsReturn = True
		Me.txtXmlFile.AutoSize = False
		Me.txtXmlFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtXmlFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtXmlFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXmlFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtXmlFile.Location = New System.Drawing.Point(16, 32)
		Me.txtXmlFile.MaxLength = 0
		Me.txtXmlFile.Name = "txtXmlFile"
		Me.txtXmlFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXmlFile.Size = New System.Drawing.Size(289, 19)
		Me.txtXmlFile.TabIndex = 0
		Me.txtXmlFile.Text = ""
		Me.Label1.Location = New System.Drawing.Point(16, 120)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(72, 16)
		Me.Label1.TabIndex = 10
		Me.Label1.Text = "3do Filename"
		Me.chkUnk15.BackColor = System.Drawing.SystemColors.Control
		Me.chkUnk15.Checked = True
		Me.chkUnk15.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUnk15.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUnk15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUnk15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUnk15.Location = New System.Drawing.Point(328, 248)
		Me.chkUnk15.Name = "chkUnk15"
		Me.chkUnk15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUnk15.Size = New System.Drawing.Size(137, 17)
		Me.chkUnk15.TabIndex = 11
		Me.chkUnk15.Text = "Force Unk_15=1"
		Me.btn_Clear.BackColor = System.Drawing.SystemColors.Control
		Me.btn_Clear.Cursor = System.Windows.Forms.Cursors.Default
		Me.btn_Clear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btn_Clear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btn_Clear.Location = New System.Drawing.Point(328, 288)
		Me.btn_Clear.Name = "btn_Clear"
		Me.btn_Clear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btn_Clear.Size = New System.Drawing.Size(89, 32)
		Me.btn_Clear.TabIndex = 12
		Me.btn_Clear.Text = "Clear Boxes"
		Me.List3.BackColor = System.Drawing.SystemColors.Window
		Me.List3.Cursor = System.Windows.Forms.Cursors.Default
		Me.List3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List3.ItemHeight = 14
		Me.List3.Location = New System.Drawing.Point(16, 488)
		Me.List3.Name = "List3"
		Me.List3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List3.Size = New System.Drawing.Size(289, 130)
		Me.List3.TabIndex = 13
		Me.Label2.Location = New System.Drawing.Point(16, 472)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(104, 16)
		Me.Label2.TabIndex = 14
		Me.Label2.Text = "Link Descriptor"
		Me.Label3.Location = New System.Drawing.Point(16, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(72, 16)
		Me.Label3.TabIndex = 15
		Me.Label3.Text = "XML File"
		Me.txtShapePath.AcceptsReturn = True
		Me.txtShapePath.AutoSize = False
		Me.txtShapePath.BackColor = System.Drawing.SystemColors.Window
		Me.txtShapePath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtShapePath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtShapePath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtShapePath.Location = New System.Drawing.Point(16, 80)
		Me.txtShapePath.MaxLength = 0
		Me.txtShapePath.Name = "txtShapePath"
		Me.txtShapePath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtShapePath.Size = New System.Drawing.Size(289, 19)
		Me.txtShapePath.TabIndex = 16
		Me.txtShapePath.Text = ""
		Me.Label4.Location = New System.Drawing.Point(16, 64)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(72, 16)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "Shape Path"
		Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(328, 552)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(104, 16)
		Me.Label5.TabIndex = 18
		Me.Label5.Text = "By Sam Carter"
		Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(328, 584)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(104, 16)
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Version 0.2003"
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(458, 640)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.txtShapePath)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.List3)
		Me.Controls.Add(Me.btn_Clear)
		Me.Controls.Add(Me.chkUnk15)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.chk2002)
		Me.Controls.Add(Me.chxRefMarkers)
		Me.Controls.Add(Me.List2)
		Me.Controls.Add(Me.List1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.cmd3doBrowse)
		Me.Controls.Add(Me.cmdXmlBrowse)
		Me.Controls.Add(Me.txtSaveFile)
		Me.Controls.Add(Me.txtXmlFile)
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTalrerix"
		Me.Text = "Talrerix"
		Me.ResumeLayout(False)
		
	End Sub
End Class
