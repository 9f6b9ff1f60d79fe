''' <summary>
''' Dialog opened by the TrackImageLoad plug-in for the current track document.
''' </summary>
Public Class frmTrackImageLoad
    Inherits System.Windows.Forms.Form

    Private mainform As CL4Lib.CL4Mainform
    Private clDoc As CL4Lib.ClTrkDocument

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        Me.mainform = f
    End Sub

    Public Sub SetDocument(ByVal doc As CL4Lib.ClTrkDocument)
        Me.clDoc = doc
    End Sub
End Class
