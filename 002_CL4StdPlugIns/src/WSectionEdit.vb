''' <summary>
''' Opens a W-section editor for the current document as a tab titled "W:" plus its short file name,
''' but only when the document reports the track-document name.
''' </summary>
Public Class WSectionEdit
    Inherits CL4Lib.CL4LibWSectionPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim secEditor As New frmWSectionEdit
        Dim inDoc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument

        secEditor.SetProp(f)
        inDoc = f.GetCurrentDoc()
        If inDoc.DocName() = "CLTrackDocument" Then
            trkDoc = f.GetCurrentDoc
            secEditor.SetDocument(inDoc)
            f.AddForm(secEditor, "W:" & trkDoc.shortFileName)
            secEditor.Show()
        End If
    End Sub
End Class
