' Opens the track-generation editor as a modal dialog owned by the main form, only for a document
' that reports the track-document name. The dialog is disposed whether it was shown or not.
Imports CL4Lib
Imports System.Windows.Forms

Public Class TrackGenEdit
    Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim TDEdit As New frmTrackGenEdit
        Dim inDoc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument

        TDEdit.SetProp(f)
        inDoc = f.GetCurrentDoc()
        If inDoc.DocName() = "CLTrackDocument" Then
            trkDoc = f.GetCurrentDoc
            TDEdit.SetDocument(inDoc)
            TDEdit.ShowDialog(f)
        End If
        TDEdit.Dispose()
    End Sub
End Class
