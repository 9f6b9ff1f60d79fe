' Opens frmBankEdit modally over the main form, but only when the active document reports the name
' CLTrackDocument; otherwise no form is shown.
Imports CL4Lib

Public Class BankEdit : Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim SomeForm As New frmBankEdit
        SomeForm.SetProp(f)
        Dim CLDoc As ClDocument
        CLDoc = f.GetCurrentDoc
        If CLDoc.DocName = "CLTrackDocument" Then
            Dim CLTrkDoc As ClTrkDocument
            CLTrkDoc = f.GetCurrentDoc

            SomeForm.SetDocument(CLDoc)
            SomeForm.ShowDialog(f)
        End If
    End Sub

End Class
