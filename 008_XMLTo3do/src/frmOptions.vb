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
        utils.setImageDir(tbImageDir.Text)
        utils.setLinkDir(tbLinkDir.Text)
        utils.SetColor(pnlColor.BackColor)
        ' CInt(True) is -1 in VB, not 1; the load path turns any nonzero value back into True.
        utils.SetPreview(CInt(cbPreview.Checked))
        utils.SetGroundPlane(CInt(cbGroundPlane.Checked))
        ' Empty or non-numeric text throws here, after the earlier settings are already saved and
        ' before the form closes.
        utils.SetPlaneZ(CType(tbZPlane.Text, Double))
        Me.Close()
    End Sub

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbImageDir.Text = utils.GetImageDir()
        tbLinkDir.Text = utils.GetLinkDir()
        pnlColor.BackColor = utils.GetColor()
        cbPreview.Checked = CType(utils.GetPreview(), Boolean)
        cbGroundPlane.Checked = CType(utils.GetGroundPlane(), Boolean)
        tbZPlane.Text = CStr(utils.GetPlaneZ())
        pnlColor.Invalidate()
    End Sub


    Private Sub BtnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        Dim d As New ColorDialog()

        d.AllowFullOpen = True
        d.ShowHelp = True

        ' Preset so the dialog opens on the current colour.
        d.Color = pnlColor.BackColor

        d.ShowDialog()
        pnlColor.BackColor = d.Color
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without saving anything.
        Me.Close()
    End Sub

End Class
