Partial Class splashThrough
    Inherits System.Windows.Forms.Form

    Public WithEvents lbPlugs As System.Windows.Forms.ListBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.lbPlugs = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lbPlugs
        '
        Me.lbPlugs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPlugs.Name = "lbPlugs"
        Me.lbPlugs.TabIndex = 0
        '
        'splashThrough
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(300, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbPlugs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "splashThrough"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Loading plug-ins"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
