Partial Class CL4Mainform
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        '
        'CL4Mainform
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(872, 198)
        Me.Name = "CL4Mainform"

    End Sub

End Class
