' Stand-in for Crownwood.Magic.Common (shared types of the Crownwood.Magic library): only the members that the project calls.
Namespace Crownwood.Magic.Common

    Public Enum VisualStyle
        IDE
    End Enum

End Namespace
