' Edits a plain-text document in a rich text box. SetDocument and SetProp must both be called
' before the form is shown, because loading reads the document's file name and saving writes to
' the main form's output.
Imports System.Windows.Forms
Imports System.IO
Imports CL4Lib

Public Class TextEditForm
    Inherits CLDocForm
    Private mainform As CL4Mainform
    Private clDoc As CLTextDocument

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub SetDocument(ByVal _clDoc As CLTextDocument)
        clDoc = _clDoc
    End Sub

    Public Function GetDocument() As CLTextDocument
        GetDocument = clDoc
    End Function

    Private Sub TextEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Dock = DockStyle.Fill
        ' Reads the whole file as plain text, replacing whatever the box held.
        rtb.LoadFile(clDoc.Filename, RichTextBoxStreamType.PlainText)
    End Sub

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f
    End Sub

    Public Overrides Sub OnSave()
        rtb.SaveFile(clDoc.Filename, RichTextBoxStreamType.PlainText)
        mainform.OutputLine("Saved " & clDoc.Filename & ".")
    End Sub

    Public Overrides Sub OnSaveAs()
        Dim dlgSave As New System.Windows.Forms.SaveFileDialog()

        dlgSave.InitialDirectory = clDoc.FilePath

        dlgSave.Filter = "Txt files (*.txt|*.txt|All files (*.*)|*.*"
        dlgSave.FilterIndex = 1
        dlgSave.RestoreDirectory = True

        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            clDoc.Filename = dlgSave.FileName
            clDoc.FilePath = System.IO.Path.GetDirectoryName(clDoc.Filename)
            CenteLine.SaveFilePath(clDoc.FilePath)
            ' The document now points at the new file, so this save and every later Save write
            ' there; a cancelled dialog changes nothing.
            Me.OnSave()
        End If

    End Sub


End Class
