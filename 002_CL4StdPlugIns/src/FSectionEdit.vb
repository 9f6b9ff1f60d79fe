' Opens the F-section editor for the active document: the new form always receives the main form,
' but is given the document, titled "F:" plus its short file name and shown only for track
' documents.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms

Public Class FSectionEdit
    Inherits CL4Lib.CL4LibFSectionPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim fSectionForm As New frmFSectionEdit
        Dim clDoc As CL4Lib.ClDocument
        Dim trackDoc As CL4Lib.ClTrkDocument

        fSectionForm.SetProp(f)

        clDoc = f.GetCurrentDoc
        If clDoc.DocName = "CLTrackDocument" Then
            trackDoc = f.GetCurrentDoc
            fSectionForm.SetDocument(clDoc)
            f.AddForm(fSectionForm, "F:" & trackDoc.shortFileName)
            fSectionForm.Show()
        End If
    End Sub

End Class
