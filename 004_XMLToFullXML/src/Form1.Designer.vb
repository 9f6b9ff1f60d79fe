Partial Class Form1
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbXMLOrg As System.Windows.Forms.TextBox
    Friend WithEvents tbXMLNew As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tbXMLOrg = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbXMLNew = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(200, 40)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(56, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Brow"
        '
        'tbXMLOrg
        '
        Me.tbXMLOrg.Location = New System.Drawing.Point(16, 40)
        Me.tbXMLOrg.Name = "tbXMLOrg"
        Me.tbXMLOrg.Size = New System.Drawing.Size(160, 20)
        Me.tbXMLOrg.TabIndex = 1
        Me.tbXMLOrg.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Orginal"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "New"
        '
        'tbXMLNew
        '
        Me.tbXMLNew.Location = New System.Drawing.Point(16, 128)
        Me.tbXMLNew.Name = "tbXMLNew"
        Me.tbXMLNew.Size = New System.Drawing.Size(160, 20)
        Me.tbXMLNew.TabIndex = 4
        Me.tbXMLNew.Text = ""
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(200, 128)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(56, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Brow"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(192, 224)
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "Run"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button3, Me.Label2, Me.tbXMLNew, Me.Button2, Me.Label1, Me.tbXMLOrg, Me.Button1})
        Me.Name = "Form1"
        Me.Text = "Make Full XML"
        Me.ResumeLayout(False)

    End Sub

End Class
