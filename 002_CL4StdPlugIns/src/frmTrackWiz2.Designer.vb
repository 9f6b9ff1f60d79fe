Option Strict Off
Option Explicit On

Partial Class frmTrackWiz2
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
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
	'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnBrowse As System.Windows.Forms.Button
	Public WithEvents tbCenterLineFile As System.Windows.Forms.TextBox
	Public WithEvents cbTemplates As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbCenterLineFile = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbTemplates = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(584, 40)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Centre Line and Template"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Centre line file"
        '
        'tbCenterLineFile
        '
        Me.tbCenterLineFile.Location = New System.Drawing.Point(40, 96)
        Me.tbCenterLineFile.Name = "tbCenterLineFile"
        Me.tbCenterLineFile.Size = New System.Drawing.Size(600, 20)
        Me.tbCenterLineFile.TabIndex = 3
        Me.tbCenterLineFile.Text = ""
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(648, 94)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(56, 24)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "&Browse"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Track template"
        '
        'cbTemplates
        '
        Me.cbTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTemplates.Location = New System.Drawing.Point(40, 152)
        Me.cbTemplates.Name = "cbTemplates"
        Me.cbTemplates.Size = New System.Drawing.Size(600, 21)
        Me.cbTemplates.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(520, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Cancel"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(656, 200)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(56, 24)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "&Next"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(592, 200)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "&Previous"
        '
        'frmTrackWiz2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 238)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.btnNext, Me.btnCancel, Me.cbTemplates, Me.Label3, Me.btnBrowse, Me.tbCenterLineFile, Me.Label2, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrackWiz2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Track Wizard 2/3"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
