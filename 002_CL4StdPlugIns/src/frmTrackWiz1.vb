Option Strict Off
Option Explicit On
Partial Public Class frmTrackWiz1
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' 0 is Cancel, 1 is Next; closing from the title bar leaves it unchanged, 0 on a new form.
	''' </summary>
	Public btnPressed As Integer
	
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		btnPressed = 0
		Me.Close()
    End Sub
    Private Sub btnNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnNext.Click
        btnPressed = 1
        Me.Close()
    End Sub
End Class
