' Stands in for the DirectX SDK command-line converters conv3ds.exe, convx.exe and convxof.exe.
' Takes the command line winconvx builds, [switches] -o "OUT" "IN", and hands the conversion to
' assimp (Debian package assimp-utils) as: assimp export IN OUT. Switches assimp can't honour are
' ignored. Returns assimp's exit code.
Module Converter

    Function Main(ByVal args() As String) As Integer
        Dim sOut As String = args(Array.IndexOf(args, "-o") + 1)
        Dim sIn As String = args(args.Length - 1)
        Using p As Process = Process.Start("assimp", "export " & Quoted(sIn) & " " & Quoted(sOut))
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' assimp takes the host's own separators.
    Private Function Quoted(ByVal sPath As String) As String
        Return """" & sPath.Replace("\"c, IO.Path.DirectorySeparatorChar) & """"
    End Function

End Module
