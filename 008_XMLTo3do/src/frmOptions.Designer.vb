Partial Class frmOptions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbImageDir As System.Windows.Forms.TextBox
    Friend WithEvents pnlColor As System.Windows.Forms.Panel
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbPreview As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbLinkDir As System.Windows.Forms.TextBox
    Friend WithEvents cbGroundPlane As System.Windows.Forms.CheckBox
    Friend WithEvents tbZPlane As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOptions))
        Me.tbImageDir = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnColor = New System.Windows.Forms.Button
        Me.pnlColor = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbPreview = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbLinkDir = New System.Windows.Forms.TextBox
        Me.cbGroundPlane = New System.Windows.Forms.CheckBox
        Me.tbZPlane = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tbImageDir
        '
        Me.tbImageDir.Location = New System.Drawing.Point(104, 16)
        Me.tbImageDir.Name = "tbImageDir"
        Me.tbImageDir.Size = New System.Drawing.Size(336, 20)
        Me.tbImageDir.TabIndex = 0
        Me.tbImageDir.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Image Dir"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(155, 200)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "Ok"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(235, 200)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnColor
        '
        Me.btnColor.Location = New System.Drawing.Point(184, 96)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.TabIndex = 4
        Me.btnColor.Text = "Set Color..."
        '
        'pnlColor
        '
        Me.pnlColor.BackColor = System.Drawing.Color.White
        Me.pnlColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlColor.Location = New System.Drawing.Point(104, 88)
        Me.pnlColor.Name = "pnlColor"
        Me.pnlColor.Size = New System.Drawing.Size(64, 32)
        Me.pnlColor.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Background Color"
        '
        'cbPreview
        '
        Me.cbPreview.Location = New System.Drawing.Point(24, 136)
        Me.cbPreview.Name = "cbPreview"
        Me.cbPreview.Size = New System.Drawing.Size(128, 24)
        Me.cbPreview.TabIndex = 7
        Me.cbPreview.Text = "Show 3d Preview"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 23)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Link Dir"
        '
        'tbLinkDir
        '
        Me.tbLinkDir.Location = New System.Drawing.Point(104, 48)
        Me.tbLinkDir.Name = "tbLinkDir"
        Me.tbLinkDir.Size = New System.Drawing.Size(336, 20)
        Me.tbLinkDir.TabIndex = 8
        Me.tbLinkDir.Text = ""
        '
        'cbGroundPlane
        '
        Me.cbGroundPlane.Location = New System.Drawing.Point(168, 136)
        Me.cbGroundPlane.Name = "cbGroundPlane"
        Me.cbGroundPlane.Size = New System.Drawing.Size(128, 24)
        Me.cbGroundPlane.TabIndex = 10
        Me.cbGroundPlane.Text = "Show Ground Plane"
        '
        'tbZPlane
        '
        Me.tbZPlane.Location = New System.Drawing.Point(384, 136)
        Me.tbZPlane.Name = "tbZPlane"
        Me.tbZPlane.Size = New System.Drawing.Size(56, 20)
        Me.tbZPlane.TabIndex = 11
        Me.tbZPlane.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(304, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Ground Plane Z"
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 246)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.tbZPlane, Me.cbGroundPlane, Me.Label3, Me.tbLinkDir, Me.cbPreview, Me.Label2, Me.pnlColor, Me.btnColor, Me.btnCancel, Me.btnOk, Me.Label1, Me.tbImageDir})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub

End Class
