''' <summary>
''' Help > About: the program's name, what it does and its version.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAbout As New System.Windows.Forms.Label
    Friend WithEvents btnOk As New System.Windows.Forms.Button

    ''' <summary>
    ''' The controls are placed by hand: the OK button at x 233, 75 wide, ends at 308, the label's
    ''' right edge (12 + 296), leaving a 12-pixel margin in the 320-wide client area.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "About MX"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(320, 112)
        Me.lblAbout.SetBounds(12, 12, 296, 60)
        Me.lblAbout.Text = "MX" & vbCrLf & "Tree editor and compiler for 3D-model XML (.3do)" & vbCrLf & "Version " & Application.ProductVersion
        Me.btnOk.SetBounds(233, 80, 75, 23)
        Me.btnOk.Text = "OK"
        ' With DialogResult set, a click closes a form opened by ShowDialog and returns OK, so no
        ' click handler is needed.
        Me.btnOk.DialogResult = DialogResult.OK
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.btnOk)
        Me.AcceptButton = Me.btnOk
    End Sub
End Class
