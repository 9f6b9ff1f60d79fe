' Opens the W-section editor for the active document: the new form always receives the main form,
' but is given the document, titled "W:" plus its short file name and shown only for track
' documents.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms

Public Class WSectionEdit
    Inherits CL4Lib.CL4LibWSectionPlugIn


    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim wSectionForm As New frmWSectionEdit
        Dim clDoc As CL4Lib.ClDocument
        Dim trackDoc As CL4Lib.ClTrkDocument

        wSectionForm.SetProp(f)

        clDoc = f.GetCurrentDoc
        If clDoc.DocName = "CLTrackDocument" Then
            trackDoc = f.GetCurrentDoc
            wSectionForm.SetDocument(clDoc)
            f.AddForm(wSectionForm, "W:" & trackDoc.shortFileName)
            wSectionForm.Show()

        End If
    End Sub

End Class
