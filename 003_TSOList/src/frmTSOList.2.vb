' Window that lists the file name of each TSO in a track document and echoes each name to the main
' form's output. SetProp must be called before the window loads, because Load writes through
' mainform.
Imports CL4Lib

Public Class frmTSOList
    Dim mainform As CL4Mainform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmTSOList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim doc As ClTrkDocument
        doc = Me.GetDocument
        Me.Text = doc.FileName
        Dim us As Integer
        ' tsos is read from index 1 up to tsoCount, so a count of zero leaves the list empty.
        For us = 1 To doc.tsoCount
            lbTSOs.Items.Add(doc.tsos(us).getFileName(""))
            mainform.OutputLine(doc.tsos(us).getFileName(""))
        Next
        Me.bPaint = False
    End Sub

    Public Sub SetProp(ByVal f As CL4Mainform)

        Me.mainform = f

    End Sub

    Private Sub btnOkay_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Me.Close()
    End Sub
End Class
