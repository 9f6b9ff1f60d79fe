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
        ' The numbers are read before anything is set, so text that isn't a number throws (the
        ' editor reports it) with nothing changed and the dialog open.
        Dim red As Double = CDbl(tbNightRed.Text)
        Dim green As Double = CDbl(tbNightGreen.Text)
        Dim blue As Double = CDbl(tbNightBlue.Text)
        Dim north As Single = CSng(tbNorthAngle.Text)

        'set data to doc
        clDoc.night = cbNight.Checked
        clDoc.nightred = red
        clDoc.nightgreen = green
        clDoc.nightblue = blue
        clDoc.northAngle = north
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
