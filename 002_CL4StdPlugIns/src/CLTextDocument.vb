' Document type named TextEdit, holding its file name and path in public fields.
Imports CL4Lib
Imports tsLib

Public Class CLTextDocument : Inherits CL4Lib.ClDocument


    Public Filename As String
    Public FilePath As String

    Public Overrides Function DocName() As String
        Return "TextEdit"
    End Function


End Class
