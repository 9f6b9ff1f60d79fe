' Loads track images through a modal dialog owned by the main form, only when the current document
' reports the track-document name. The dialog is disposed afterwards in either case.
Imports CL4Lib
Imports System.Windows.Forms

Public Class TrackImageLoad
    Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim TILDlg As New frmTrackImageLoad
        Dim inDoc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument

        TILDlg.SetProp(f)
        inDoc = f.GetCurrentDoc()
        If inDoc.DocName() = "CLTrackDocument" Then
            trkDoc = f.GetCurrentDoc
            TILDlg.SetDocument(inDoc)
            TILDlg.ShowDialog(f)
        End If
        TILDlg.Dispose()
    End Sub

End Class
