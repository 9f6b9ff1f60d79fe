' Opens a modeless frmTSOList window, owned by the main form, for the current document, but only
' when that document is a "CLTrackDocument".
Imports CL4Lib

Public Class TSOList
    Inherits CL4LibTSOPlugIn
    Public Sub New()

    End Sub
    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)

        Dim doc As ClDocument
        Dim form As New frmTSOList
        form.SetProp(f)
        doc = f.GetCurrentDoc
        If doc.DocName = "CLTrackDocument" Then
            form.SetDocument(doc)
            form.Owner = f
            form.Show()
        End If
    End Sub
End Class
