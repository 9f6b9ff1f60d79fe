Imports System.Windows.Forms
Imports CL4Lib

Partial Class TextEditForm
    Inherits CLDocForm

    'Required by the Windows Form Designer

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
    'Do not modify the following code using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rtb = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtb
        '
        Me.rtb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtb.Name = "rtb"
        Me.rtb.Size = New System.Drawing.Size(648, 462)
        Me.rtb.TabIndex = 0
        Me.rtb.Text = ""
        '
        'TextEditForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(648, 462)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtb})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TextEditForm"
        Me.Text = "Text Edit"
        Me.ResumeLayout(False)

    End Sub

End Class
