Partial Class frmTrackGenEdit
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tbNightGreen As System.Windows.Forms.TextBox
    Friend WithEvents tbNightRed As System.Windows.Forms.TextBox
    Friend WithEvents tbNightBlue As System.Windows.Forms.TextBox
    Friend WithEvents tbNorthAngle As System.Windows.Forms.TextBox
    Friend WithEvents btnDefaultDay As System.Windows.Forms.Button
    Friend WithEvents cbNight As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefaultNight As System.Windows.Forms.Button
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrackGenEdit))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bnOK = New System.Windows.Forms.Button()
        Me.bnCancel = New System.Windows.Forms.Button()
        Me.cbNight = New System.Windows.Forms.CheckBox()
        Me.tbNightRed = New System.Windows.Forms.TextBox()
        Me.tbNightGreen = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbNightBlue = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbNorthAngle = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnDefaultDay = New System.Windows.Forms.Button()
        Me.btnDefaultNight = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(64, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Night Ambient Red"
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(108, 232)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(64, 24)
        Me.bnOK.TabIndex = 9
        Me.bnOK.Text = "&OK"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(180, 232)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(64, 24)
        Me.bnCancel.TabIndex = 10
        Me.bnCancel.Text = "&Cancel"
        '
        'cbNight
        '
        Me.cbNight.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbNight.Location = New System.Drawing.Point(64, 40)
        Me.cbNight.Name = "cbNight"
        Me.cbNight.Size = New System.Drawing.Size(136, 24)
        Me.cbNight.TabIndex = 12
        Me.cbNight.Text = "Night?"
        Me.cbNight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbNightRed
        '
        Me.tbNightRed.Location = New System.Drawing.Point(184, 72)
        Me.tbNightRed.Name = "tbNightRed"
        Me.tbNightRed.Size = New System.Drawing.Size(104, 20)
        Me.tbNightRed.TabIndex = 13
        Me.tbNightRed.Text = "TextBox1"
        '
        'tbNightGreen
        '
        Me.tbNightGreen.Location = New System.Drawing.Point(184, 104)
        Me.tbNightGreen.Name = "tbNightGreen"
        Me.tbNightGreen.Size = New System.Drawing.Size(104, 20)
        Me.tbNightGreen.TabIndex = 15
        Me.tbNightGreen.Text = "TextBox2"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(64, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Night Ambient Green"
        '
        'tbNightBlue
        '
        Me.tbNightBlue.Location = New System.Drawing.Point(184, 136)
        Me.tbNightBlue.Name = "tbNightBlue"
        Me.tbNightBlue.Size = New System.Drawing.Size(104, 20)
        Me.tbNightBlue.TabIndex = 17
        Me.tbNightBlue.Text = "TextBox3"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(64, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Night Ambient Blue"
        '
        'tbNorthAngle
        '
        Me.tbNorthAngle.Location = New System.Drawing.Point(184, 176)
        Me.tbNorthAngle.Name = "tbNorthAngle"
        Me.tbNorthAngle.Size = New System.Drawing.Size(104, 20)
        Me.tbNorthAngle.TabIndex = 19
        Me.tbNorthAngle.Text = "TextBox4"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(64, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "North Angle"
        '
        'btnDefaultDay
        '
        Me.btnDefaultDay.Location = New System.Drawing.Point(312, 88)
        Me.btnDefaultDay.Name = "btnDefaultDay"
        Me.btnDefaultDay.Size = New System.Drawing.Size(104, 24)
        Me.btnDefaultDay.TabIndex = 20
        Me.btnDefaultDay.Text = "Set Default Day"
        '
        'btnDefaultNight
        '
        Me.btnDefaultNight.Location = New System.Drawing.Point(312, 120)
        Me.btnDefaultNight.Name = "btnDefaultNight"
        Me.btnDefaultNight.Size = New System.Drawing.Size(104, 24)
        Me.btnDefaultNight.TabIndex = 21
        Me.btnDefaultNight.Text = "Set Default Night"
        '
        'frmTrackGenEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 286)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnDefaultNight, Me.btnDefaultDay, Me.tbNorthAngle, Me.Label4, Me.tbNightBlue, Me.Label3, Me.tbNightGreen, Me.Label1, Me.tbNightRed, Me.cbNight, Me.bnCancel, Me.bnOK, Me.Label2})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrackGenEdit"
        Me.Text = "Track General"
        Me.ResumeLayout(False)

    End Sub

End Class
