' Stand-in for Crownwood.Magic.Collections (collections of the Crownwood.Magic library): only the members that the project calls.
Namespace Crownwood.Magic.Collections

    Public Class MenuCommands
        Inherits System.Collections.Generic.List(Of Crownwood.Magic.Menus.MenuCommand)
    End Class

End Namespace
