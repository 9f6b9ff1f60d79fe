' Opens the segment editor for the active document; the form always gets the main form, but is
' given the document, titled "S:" plus the short name and shown only for track documents.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms

Public Class SegmentEdit
    Inherits CL4Lib.CL4LibSegmentPlugIn


    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim fSegForm As New frmSegmentEdit
        Dim clDoc As CL4Lib.ClDocument
        Dim trackDoc As CL4Lib.ClTrkDocument
        fSegForm.SetProp(f)
        clDoc = f.GetCurrentDoc
        If clDoc.DocName = "CLTrackDocument" Then
            trackDoc = f.GetCurrentDoc
            fSegForm.SetDocument(clDoc)
            f.AddForm(fSegForm, "S:" & trackDoc.shortFileName)
            fSegForm.Show()
        End If
    End Sub
End Class
