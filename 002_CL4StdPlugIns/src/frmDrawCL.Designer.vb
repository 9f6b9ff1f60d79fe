Partial Public Class frmDrawCL
    Inherits System.Windows.Forms.Form
    Friend WithEvents tbArc As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbLine As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbSelect As System.Windows.Forms.ToolBarButton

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
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbArc = New System.Windows.Forms.ToolBarButton
        Me.tbLine = New System.Windows.Forms.ToolBarButton
        Me.tbSelect = New System.Windows.Forms.ToolBarButton
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbArc, Me.tbLine, Me.tbSelect})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(632, 39)
        Me.ToolBar1.TabIndex = 0
        '
        'tbArc
        '
        Me.tbArc.Text = "Arc"
        '
        'tbLine
        '
        Me.tbLine.Text = "Line"
        '
        'tbSelect
        '
        Me.tbSelect.Text = "Select"
        '
        'frmDrawCL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 358)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDrawCL"
        Me.ResumeLayout(False)

    End Sub
End Class
