' Edits the settings that utils holds: Load copies each stored value into a control, OK parses the
' plane Z text first and then writes every value back before closing, and Cancel closes without
' writing. A chosen color lives only in the panel's BackColor until OK saves it.
Option Strict On
Option Explicit On 

Public Class frmOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Empty or non-numeric text leaves the form open with nothing saved.
        Dim planeZ As Double
        If Not Double.TryParse(tbZPlane.Text, planeZ) Then
            tbZPlane.Focus()
            Return
        End If
        utils.setImageDir(tbImageDir.Text)
        utils.setLinkDir(tbLinkDir.Text)
        utils.SetColor(pnlColor.BackColor)
        ' CInt(True) is -1 in VB, so a checked box stores -1 and an unchecked one stores 0.
        utils.SetPreview(CInt(cbPreview.Checked))
        utils.SetGroundPlane(CInt(cbGroundPlane.Checked))
        utils.SetPlaneZ(planeZ)
        Me.Close()
    End Sub

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbImageDir.Text = utils.GetImageDir()
        tbLinkDir.Text = utils.GetLinkDir()
        pnlColor.BackColor = utils.GetColor()
        ' Any nonzero stored value, such as -1, converts back to a checked box.
        cbPreview.Checked = CType(utils.GetPreview(), Boolean)
        cbGroundPlane.Checked = CType(utils.GetGroundPlane(), Boolean)
        tbZPlane.Text = CStr(utils.GetPlaneZ())
        pnlColor.Invalidate()
    End Sub


    Private Sub BtnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        Dim d As New ColorDialog()

        d.AllowFullOpen = True
        d.ShowHelp = True

        ' Seeding the dialog matters because ShowDialog's result is ignored: after Cancel, d.Color
        ' still holds this value and the panel keeps its color.
        d.Color = pnlColor.BackColor

        d.ShowDialog()
        pnlColor.BackColor = d.Color
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
