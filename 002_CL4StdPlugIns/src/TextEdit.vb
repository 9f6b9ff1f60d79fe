' Lets the user pick a text file and opens it in a TextEditForm. Only the file name and folder are
' set on the new document here, while the text itself is read when the form loads.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports CL4Lib

Public Class TextEdit
    Inherits CL4LibFileOpenPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim TextForm As TextEditForm
        Dim dlgOpen As New System.Windows.Forms.OpenFileDialog()
        Dim _doc As CLTextDocument

        _doc = New CLTextDocument()

        _doc.FilePath = CenteLine.GetFilePath()

        dlgOpen.InitialDirectory = _doc.FilePath

        dlgOpen.Filter = "Txt files (*.txt|*.txt|All files (*.*)|*.*"
        dlgOpen.FilterIndex = 1
        dlgOpen.RestoreDirectory = True

        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            _doc.Filename = dlgOpen.FileName
            _doc.FilePath = System.IO.Path.GetDirectoryName(_doc.Filename)
            ' Remembers the chosen folder so the next open dialog starts there.
            CenteLine.SaveFilePath(_doc.FilePath)

            Cursor.Current = Cursors.WaitCursor
            TextForm = New TextEditForm
            TextForm.SetProp(f)
            TextForm.SetDocument(_doc)
            f.AddForm(TextForm, _doc.Filename)
            TextForm.Show()
        End If

    End Sub

End Class
