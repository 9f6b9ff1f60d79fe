''' <summary>
''' Opens the list form for the current document only when its DocName is "CLTrackDocument", passing
''' in the main form and then the document before showing it as an owned window.
''' </summary>
Public Class TSOList
    Inherits CL4Lib.CL4LibTSOPlugIn

#Region "Methods"
    Public Overloads Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim doc As CL4Lib.ClDocument
        Dim tsoform As New frmTSOList

        tsoform.SetProp(f)
        doc = f.GetCurrentDoc()
        If doc.DocName = "CLTrackDocument" Then
            tsoform.SetDocument(doc)
            tsoform.Owner = f
            tsoform.Show()
        End If
    End Sub
#End Region

End Class
