Imports CL4Lib
Public Class frmTrackGenEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mainform As CL4Mainform

    Public Sub SetProp(ByVal f As CL4Mainform)
        Me.mainform = f
        Me.bPaint = False
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click
        'set data to doc
        clDoc.night = cbNight.Checked

        ' Text that isn't a number throws here, which leaves the fields already set above changed
        ' and the dialog still open.
        clDoc.nightred = CDbl(tbNightRed.Text)
        clDoc.nightgreen = CDbl(tbNightGreen.Text)
        clDoc.nightblue = CDbl(tbNightBlue.Text)
        clDoc.northAngle = CSng(tbNorthAngle.Text)
        mainform.OutputLine("General Setting updated.")
        Me.Close()
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.Close()
    End Sub


    Private Sub frmTrackGenEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get data from doc here
        cbNight.Checked = Me.clDoc.night
        ' Numbers become text in the current culture, and CDbl reads them back the same way on OK.
        tbNightRed.Text = Me.clDoc.nightred
        tbNightGreen.Text = Me.clDoc.nightgreen
        tbNightBlue.Text = Me.clDoc.nightblue
        tbNorthAngle.Text = Me.clDoc.northAngle
    End Sub

    Private Sub btnDefaultDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultDay.Click
        ' CDbl of the Single 0.2F widens its binary value, so the box shows about 0.200000003
        ' rather than 0.2.
        tbNightRed.Text = CDbl(0.2F)
        tbNightGreen.Text = CDbl(0.2F)
        tbNightBlue.Text = CDbl(0.2F)
        cbNight.Checked = False
    End Sub

    Private Sub btnDefaultNight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultNight.Click
        tbNightRed.Text = CDbl(0.5)
        tbNightGreen.Text = CDbl(0.5)
        tbNightBlue.Text = CDbl(0.5)
        cbNight.Checked = True
    End Sub
End Class
