''' <summary>
''' Opens a TSO editor for the current document as a tab titled "TSO:" plus its short file name, but
''' only when the document reports the track-document name.
''' </summary>
Public Class TSOEdit
    Inherits CL4Lib.CL4LibTSOPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim TSOEdit As New frmTSOEdit
        Dim inDoc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument

        TSOEdit.SetProp(f)
        inDoc = f.GetCurrentDoc()
        If inDoc.DocName() = "CLTrackDocument" Then
            trkDoc = f.GetCurrentDoc
            TSOEdit.SetDocument(inDoc)
            f.AddForm(TSOEdit, "TSO:" & trkDoc.shortFileName)
            TSOEdit.Show()
        End If
    End Sub
End Class
