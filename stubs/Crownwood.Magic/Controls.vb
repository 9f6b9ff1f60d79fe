' Stand-in for Crownwood.Magic.Controls (tab control of the Crownwood.Magic library),
' on plain WinForms controls: only the members that the project calls.
Namespace Crownwood.Magic.Controls

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        Public Sub New(ByVal title As String)
            MyBase.New(title)
        End Sub
    End Class

    Public Class TabControl
        Inherits System.Windows.Forms.TabControl
    End Class

End Namespace
