' Stand-in for Crownwood.Magic.Menus (popup menus of the Crownwood.Magic library),
' on plain WinForms controls: a popup is shown as a ContextMenuStrip; only the members that the project calls.
Namespace Crownwood.Magic.Menus

    Public Class MenuCommand
        Public Text As String
        Public Checked As Boolean
        Public Event Click As EventHandler

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PopupMenu
        Public ReadOnly MenuCommands As New Crownwood.Magic.Collections.MenuCommands
        Public Style As Crownwood.Magic.Common.VisualStyle

        ' Shows the commands at a screen position; clicking an item raises its command's Click.
        Public Sub TrackPopup(ByVal screenPos As System.Drawing.Point)
            Dim strip As New System.Windows.Forms.ContextMenuStrip
            For Each cmd As MenuCommand In MenuCommands
                Dim item As New System.Windows.Forms.ToolStripMenuItem(cmd.Text)
                item.Checked = cmd.Checked
                Dim c As MenuCommand = cmd
                AddHandler item.Click, Sub(s As Object, e As EventArgs) c.RaiseClick()
                strip.Items.Add(item)
            Next
            strip.Show(screenPos)
        End Sub
    End Class

End Namespace
