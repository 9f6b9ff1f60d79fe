' Opens the X-section editor for the active document: the new form always receives the main form,
' but is given the document, titled "X:" plus its short file name and shown only for track
' documents.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms

Public Class XSectionEdit
    Inherits CL4Lib.CL4LibXSectionPlugIn


    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim xSectionForm As New frmXSectionEdit
        Dim clDoc As CL4Lib.ClDocument
        Dim trackDoc As CL4Lib.ClTrkDocument

        xSectionForm.SetProp(f)

        clDoc = f.GetCurrentDoc
        If clDoc.DocName = "CLTrackDocument" Then
            trackDoc = f.GetCurrentDoc
            xSectionForm.SetDocument(clDoc)
            f.AddForm(xSectionForm, "X:" & trackDoc.shortFileName)
            xSectionForm.Show()
        End If
    End Sub

End Class
