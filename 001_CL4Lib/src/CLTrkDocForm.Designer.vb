Partial Class CLTrkDocForm
    Inherits CLDocForm

    Public WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        '
        'CLDocForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Name = "CLDocForm"

    End Sub

End Class
