''' <summary>
''' Opens a TSD editor for the current document as a tab titled "TSD:" plus its short file name, but
''' only when the document reports the track-document name.
''' </summary>
Public Class TSDEdit
    Inherits CL4Lib.CL4LibTSDPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim TSDEdit As New frmTSDEdit
        Dim inDoc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument

        TSDEdit.SetProp(f)
        inDoc = f.GetCurrentDoc()
        If inDoc.DocName() = "CLTrackDocument" Then
            trkDoc = f.GetCurrentDoc
            TSDEdit.SetDocument(inDoc)
            f.AddForm(TSDEdit, "TSD:" & trkDoc.shortFileName)
            TSDEdit.Show()
        End If
    End Sub
End Class
