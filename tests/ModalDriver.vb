Imports System.Reflection

' Answers each modal window that the window under test opens (file dialogs, the property editor,
' the compile dialog, message boxes) with the handler the test gives, once per window, after the
' handler that opened it has settled; keeps the title or text of each.
Public Class ModalDriver
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly answer As Action(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(ByVal answer As Action(Of Form))
        Me.answer = answer
        timer.Start()
    End Sub

    ''' <summary>Closes each modal window (message boxes) with the result given.</summary>
    Public Sub New(Optional ByVal result As DialogResult = DialogResult.OK)
        Me.New(Sub(f) Close(f, result))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso handled.Add(f) Then
                Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texts.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                Dim modal As Form = f
                f.BeginInvoke(New MethodInvoker(Sub() Respond(modal)))
            End If
        Next
    End Sub

    ''' <summary>Runs the test's answer; a window it leaves open (as when it fails) is closed.</summary>
    Private Sub Respond(ByVal modal As Form)
        Try
            answer(modal)
        Catch ex As Exception
            Texts.Add(ex.Message)
        Finally
            If Not modal.IsDisposed AndAlso modal.Visible AndAlso modal.DialogResult = DialogResult.None Then Close(modal, DialogResult.Cancel)
        End Try
    End Sub

    ''' <summary>Types the path into a file dialog and presses its Open or Save button.</summary>
    Public Shared Sub ChooseFile(ByVal dialog As Form, ByVal path As String)
        Dim owner As Object = dialog.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
        Dim field As Func(Of String, Object) = Function(name) GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
        CType(field("fileNameComboBox"), ComboBox).Text = path
        CType(field("openSaveButton"), Button).PerformClick()
    End Sub

    Public Shared Sub Close(ByVal f As Form, Optional ByVal result As DialogResult = DialogResult.OK)
        f.DialogResult = result
        f.Close()
    End Sub

    ''' <summary>
    ''' The windows answered are disposed here, while their owner still stands; left to the finalizer,
    ''' an owned form's Dispose reaches its disposed owner.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        For Each f As Form In handled
            f.Dispose()
        Next
    End Sub
End Class
