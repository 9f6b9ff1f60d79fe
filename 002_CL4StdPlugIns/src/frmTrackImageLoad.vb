''' <summary>
''' Background image of the track view: the image file, its place, size and rotation. Only OK
''' fills the document; Esc and Cancel leave it as it was.
''' </summary>
Public Class frmTrackImageLoad

    Private mainform As CL4Lib.CL4Mainform
    Private clDoc As CL4Lib.ClTrkDocument

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        Me.mainform = f
    End Sub

    Public Sub SetDocument(ByVal doc As CL4Lib.ClTrkDocument)
        Me.clDoc = doc
        Me.tbImageFile.Text = doc.ImageFile
        Me.tbLocX.Text = doc.trkLocX
        Me.tbLocY.Text = doc.trklocY
        Me.tbSizX.Text = doc.trkSizX
        Me.tbSizY.Text = doc.trkSizY
        Me.tbRot.Text = doc.trkrot
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim openDoc As New OpenFileDialog

        openDoc.Filter = "Image files (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png|All files (*.*)|*.*"
        openDoc.FilterIndex = 1
        openDoc.RestoreDirectory = True

        If openDoc.ShowDialog() = DialogResult.OK Then
            Me.tbImageFile.Text = openDoc.FileName()
            ' The size starts as the image's own, one pixel per track unit.
            Dim bmp As New Bitmap(openDoc.FileName())
            Me.tbSizX.Text = bmp.Width
            Me.tbSizY.Text = bmp.Height
            bmp.Dispose()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The numbers are read before anything is set, so text that isn't a number throws (the
        ' editor reports it) with nothing changed and the dialog open.
        Dim locX As Integer = CInt(Me.tbLocX.Text)
        Dim locY As Integer = CInt(Me.tbLocY.Text)
        Dim sizX As Integer = CInt(Me.tbSizX.Text)
        Dim sizY As Integer = CInt(Me.tbSizY.Text)
        Dim rot As Integer = CInt(Me.tbRot.Text)
        clDoc.ImageFile = Me.tbImageFile.Text
        clDoc.trkBMP = New Bitmap(clDoc.ImageFile)
        clDoc.trkLocX = locX
        clDoc.trklocY = locY
        clDoc.trkSizX = sizX
        clDoc.trkSizY = sizY
        clDoc.trkrot = rot
        ' The track views draw the image under the track on their next paint.
        mainform.Invalidate(True)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
