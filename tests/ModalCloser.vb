Imports System.Reflection

' Closes each modal window (message boxes) that a handler under test opens, answering it with
' the given result, and keeps the text each message box showed.
Public Class ModalCloser
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly answer As DialogResult
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(Optional ByVal answer As DialogResult = DialogResult.OK)
        Me.answer = answer
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal Then
                Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texts.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                f.DialogResult = answer
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
