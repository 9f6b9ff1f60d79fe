<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBankEdit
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBankEdit))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.pbAngle = New System.Windows.Forms.PictureBox
        Me.NumSegStart = New System.Windows.Forms.NumericUpDown
        Me.NumSegEnd = New System.Windows.Forms.NumericUpDown
        Me.tbSection = New System.Windows.Forms.TextBox
        Me.tbAngle = New System.Windows.Forms.TrackBar
        Me.bnOK = New System.Windows.Forms.Button
        Me.bnCancel = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.NumSegStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumSegEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(64, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Start Segment"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(64, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "End Segment"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(64, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Section #"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(64, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Bank Angle"
        '
        'pbAngle
        '
        Me.pbAngle.Location = New System.Drawing.Point(272, 48)
        Me.pbAngle.Name = "pbAngle"
        Me.pbAngle.Size = New System.Drawing.Size(105, 105)
        Me.pbAngle.TabIndex = 4
        Me.pbAngle.TabStop = False
        '
        'NumSegStart
        '
        Me.NumSegStart.Location = New System.Drawing.Point(152, 48)
        Me.NumSegStart.Name = "NumSegStart"
        Me.NumSegStart.Size = New System.Drawing.Size(80, 20)
        Me.NumSegStart.TabIndex = 5
        '
        'NumSegEnd
        '
        Me.NumSegEnd.Location = New System.Drawing.Point(152, 72)
        Me.NumSegEnd.Name = "NumSegEnd"
        Me.NumSegEnd.Size = New System.Drawing.Size(80, 20)
        Me.NumSegEnd.TabIndex = 6
        '
        'tbSection
        '
        Me.tbSection.Location = New System.Drawing.Point(152, 104)
        Me.tbSection.Name = "tbSection"
        Me.tbSection.Size = New System.Drawing.Size(72, 20)
        Me.tbSection.TabIndex = 7
        Me.tbSection.Text = "0"
        '
        'tbAngle
        '
        Me.tbAngle.Location = New System.Drawing.Point(64, 160)
        Me.tbAngle.Maximum = 45
        Me.tbAngle.Name = "tbAngle"
        Me.tbAngle.Size = New System.Drawing.Size(416, 45)
        Me.tbAngle.TabIndex = 8
        '
        'bnOK
        '
        Me.bnOK.Location = New System.Drawing.Point(188, 272)
        Me.bnOK.Name = "bnOK"
        Me.bnOK.Size = New System.Drawing.Size(64, 24)
        Me.bnOK.TabIndex = 9
        Me.bnOK.Text = "&OK"
        '
        'bnCancel
        '
        Me.bnCancel.Location = New System.Drawing.Point(260, 272)
        Me.bnCancel.Name = "bnCancel"
        Me.bnCancel.Size = New System.Drawing.Size(64, 24)
        Me.bnCancel.TabIndex = 10
        Me.bnCancel.Text = "&Cancel"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(440, 40)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Note: This process modifies the altitude of the section # you pick to change the " & _
            "banking."
        '
        'frmBankEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(512, 310)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.bnCancel, Me.bnOK, Me.tbAngle, Me.tbSection, Me.NumSegEnd, Me.NumSegStart, Me.pbAngle, Me.Label4, Me.Label3, Me.Label2, Me.Label1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBankEdit"
        Me.Text = "Banking Editor"
        CType(Me.NumSegStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumSegEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbAngle As System.Windows.Forms.PictureBox
    Friend WithEvents tbAngle As System.Windows.Forms.TrackBar
    Friend WithEvents NumSegStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumSegEnd As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbSection As System.Windows.Forms.TextBox
    Friend WithEvents bnOK As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents bnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
