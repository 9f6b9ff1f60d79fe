' Shows a plain-text file in a docked editor window. The CLTextDocument given to SetDocument
' supplies the file name. The Load handler reads that file into rtb, and OnSave and OnSaveAs write
' rtb back and report to the main form. SetDocument and SetProp must both be called before the
' form is shown, because loading needs the document and saving needs the main form.
Imports CL4Lib

Public Class TextEditForm
    Inherits CL4Lib.CLDocForm

    Dim mainform As CL4Mainform

    Dim clDoc As CLTextDocument

    '=============================================================
    'Area For Adding Functions and Subroutines
    '=============================================================
    Public Sub SetDocument(ByVal _clDoc As CLTextDocument)
        clDoc = _clDoc
    End Sub

    Public Function GetDocument() As CLTextDocument
        Return clDoc
    End Function

    '=============================================================
    'Subroutine that handles the load event
    '=============================================================
    Private Sub TextEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Dock = DockStyle.Fill
        ' PlainText mode reads and writes raw text only, so no rich formatting is kept between
        ' load and save.
        rtb.LoadFile(clDoc.Filename, RichTextBoxStreamType.PlainText)
    End Sub

    Public Sub SetProp(ByVal f As CL4Mainform)
        mainform = f
    End Sub

    Public Overrides Sub OnSave()
        rtb.SaveFile(clDoc.Filename, RichTextBoxStreamType.PlainText)
        mainform.OutputLine("Saved " & clDoc.Filename & ".")
    End Sub

    Public Overrides Sub OnSaveAs()
        ' A cancelled dialog leaves the document's file name and path unchanged. On OK, the new
        ' name and folder are stored and OnSave writes to that new file.
        Dim saveDoc As New SaveFileDialog
        saveDoc.InitialDirectory = clDoc.FilePath
        saveDoc.Filter = "Txt files (*.txt|*.txt|All files (*.*)|*.*"
        saveDoc.FilterIndex = 1
        saveDoc.RestoreDirectory = True

        If saveDoc.ShowDialog() = DialogResult.OK Then
            clDoc.Filename = saveDoc.FileName()
            clDoc.FilePath = System.IO.Path.GetDirectoryName(clDoc.Filename)
            CenteLine.SaveFilePath(clDoc.FilePath)
            OnSave()
        End If
    End Sub

End Class
