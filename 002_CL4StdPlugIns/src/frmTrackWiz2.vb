Option Strict Off
Option Explicit On
Partial Public Class frmTrackWiz2
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' 0 is Cancel, 1 is Previous, 2 is Next; closing from the title bar leaves it unchanged, 0
	''' on a new form.
	''' </summary>
	Public btnPressed As Integer
	
	''' <summary>
	''' Each button sets btnPressed before closing, so the caller can read it after the form closes
	''' to learn which button ended the step.
	''' </summary>
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		btnPressed = 0
		Me.Close()
    End Sub
    Private Sub btnNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnNext.Click
        btnPressed = 2
        Me.Close()
    End Sub
    ''' <summary>
    ''' Button1 is the Previous button, since it stores 1.
    ''' </summary>
    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
        btnPressed = 1
        Me.Close()
    End Sub
    Private Sub btnBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBrowse.Click
        Dim openDoc As New OpenFileDialog

        openDoc.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        ' FilterIndex counts from 1, so the dialog opens showing only .xml files.
        openDoc.FilterIndex = 1
        openDoc.RestoreDirectory = True

        ' A cancelled browse leaves the path already in the box unchanged.
        If openDoc.ShowDialog() = DialogResult.OK Then
            tbCenterLineFile.Text = openDoc.FileName()
        End If
    End Sub
End Class
