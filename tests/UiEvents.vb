Imports System.Reflection

' What a user's click or key does to a control, for events that WinForms only raises from input.
Public Module UiEvents

    ' Calls the control's protected On<Event> method with the event's arguments, as the input would.
    Public Sub Raise(ByVal c As Object, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ' What a right click on a control with a context menu does before the menu shows: the menu
    ' learns its source control and raises Popup. Mono then keeps the open menu in a message loop
    ' of its own that a test can't reach, so the test clicks the item itself.
    Public Sub PopUp(ByVal menu As ContextMenu, ByVal c As Control)
        GetType(ContextMenu).GetField("src_control", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(menu, c)
        Raise(menu, "OnPopup", EventArgs.Empty)
    End Sub

    ' A left click on the control as the X server's input brings it: posted to the message loop, which
    ' runs the control's handler and gives what that throws to Application.ThreadException.
    Public Sub PostClick(ByVal c As Control)
        Dim forms As Assembly = GetType(Control).Assembly, msg As Type = forms.GetType("System.Windows.Forms.Msg")
        Dim post As MethodInfo = forms.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Static,
            Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        post.Invoke(Nothing, {c.Handle, [Enum].ToObject(msg, &H201), New IntPtr(1), IntPtr.Zero}) ' WM_LBUTTONDOWN
        post.Invoke(Nothing, {c.Handle, [Enum].ToObject(msg, &H202), IntPtr.Zero, IntPtr.Zero}) ' WM_LBUTTONUP
        Application.DoEvents()
    End Sub

    ' Double-clicks a row of a property list; the frmEditValue dialog that opens (002's, or the
    ' copy built into XMLTo3do) gets the value and OK. Any other modal window is closed.
    Public Sub EditRow(ByVal lv As ListView, ByVal row As ListViewItem, ByVal value As String)
        row.Selected = True
        Using New ModalDriver(Sub(edit)
                                  edit.Controls("tbValue").Text = value
                                  CType(edit.Controls("btnOK"), Button).PerformClick()
                              End Sub)
            Raise(lv, "OnDoubleClick", EventArgs.Empty)
        End Using
    End Sub

End Module
