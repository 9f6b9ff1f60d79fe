Partial Class frmTrackImageLoad
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbImageFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbLocX As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbLocY As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbSizX As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbSizY As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbRot As System.Windows.Forms.TextBox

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbImageFile = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbLocX = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbLocY = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbSizX = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbSizY = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbRot = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Image File"
        '
        'tbImageFile
        '
        Me.tbImageFile.Location = New System.Drawing.Point(16, 32)
        Me.tbImageFile.Name = "tbImageFile"
        Me.tbImageFile.Size = New System.Drawing.Size(288, 20)
        Me.tbImageFile.TabIndex = 2
        Me.tbImageFile.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "X"
        '
        'tbLocX
        '
        Me.tbLocX.Location = New System.Drawing.Point(16, 88)
        Me.tbLocX.Name = "tbLocX"
        Me.tbLocX.Size = New System.Drawing.Size(80, 20)
        Me.tbLocX.TabIndex = 4
        Me.tbLocX.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(112, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Y"
        '
        'tbLocY
        '
        Me.tbLocY.Location = New System.Drawing.Point(112, 88)
        Me.tbLocY.Name = "tbLocY"
        Me.tbLocY.Size = New System.Drawing.Size(80, 20)
        Me.tbLocY.TabIndex = 6
        Me.tbLocY.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Width"
        '
        'tbSizX
        '
        Me.tbSizX.Location = New System.Drawing.Point(16, 144)
        Me.tbSizX.Name = "tbSizX"
        Me.tbSizX.Size = New System.Drawing.Size(80, 20)
        Me.tbSizX.TabIndex = 8
        Me.tbSizX.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(112, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Height"
        '
        'tbSizY
        '
        Me.tbSizY.Location = New System.Drawing.Point(112, 144)
        Me.tbSizY.Name = "tbSizY"
        Me.tbSizY.Size = New System.Drawing.Size(80, 20)
        Me.tbSizY.TabIndex = 10
        Me.tbSizY.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Rotation"
        '
        'tbRot
        '
        Me.tbRot.Location = New System.Drawing.Point(16, 200)
        Me.tbRot.Name = "tbRot"
        Me.tbRot.Size = New System.Drawing.Size(80, 20)
        Me.tbRot.TabIndex = 12
        Me.tbRot.Text = ""
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(312, 30)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(56, 24)
        Me.btnBrowse.TabIndex = 13
        Me.btnBrowse.Text = "&Browse"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(128, 240)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(48, 24)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "O&K"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(184, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(48, 24)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "&Cancel"
        '
        'frmTrackImageLoad
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 280)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.btnOK, Me.btnBrowse, Me.tbRot, Me.Label6, Me.tbSizY, Me.Label5, Me.tbSizX, Me.Label4, Me.tbLocY, Me.Label3, Me.tbLocX, Me.Label2, Me.tbImageFile, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTrackImageLoad"
        Me.Text = "Track Image"
        Me.ResumeLayout(False)

    End Sub

End Class
