' Shows frmBankTransEdit modally over the main form, only when the active document names itself
' CLTrackDocument; the form receives the document first, then the main form.
Imports CL4Lib

Public Class BankTransEdit : Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim SomeForm As New frmBankTransEdit
        Dim CLDoc As ClDocument
        CLDoc = f.GetCurrentDoc
        If CLDoc.DocName = "CLTrackDocument" Then
            Dim CLTrkDoc As ClTrkDocument
            CLTrkDoc = f.GetCurrentDoc

            SomeForm.SetDocument(CLDoc)
            SomeForm.SetProp(f)
            SomeForm.ShowDialog(f)
        End If

    End Sub

End Class
