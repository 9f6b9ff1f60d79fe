Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Keeps an in-memory project object and the path it is saved to. The path is also mirrored in the
''' registry so the same project can be found again on the next run.
''' </summary>
Public Class CLProjDocument
    Private ProjFile As New ProjFile
    Private ProjFileName As String = ""
    Private stream As System.IO.Stream

    Public Function FileNames() As String()
        Return ProjFile.GetFileNames()
    End Function

    Public Function GetProjName() As String
        Return ProjFile.GettProjName()
    End Function

    Public Function AddFile(ByVal _fileName As String) As Int32
        Return ProjFile.AddFile(_fileName)
    End Function

    Public Function RemoveFile(ByVal _fileName As String) As Int32
        Return ProjFile.RemoveFile(_fileName)
    End Function

    ''' <summary>
    ''' Renaming saves immediately, so the file path must already be set by SetProjFileName or
    ''' GetLastProject.
    ''' </summary>
    Public Sub SetProjName(ByVal _projName As String)
        ProjFile.SetProjName(_projName)
        SaveProject()
    End Sub

    Public Sub SetProjFileName(ByVal _fileName As String)
        ProjFileName = _fileName
    End Sub

    Public Function GetProjFileName() As String
        Return ProjFileName
    End Function

    ''' <summary>
    ''' Any existing file is deleted first, because CreateNew fails when the file exists. After the
    ''' write succeeds, the path is recorded as the last project. An empty path makes File.Open
    ''' throw.
    ''' </summary>
    Public Sub SaveProject()


        If System.IO.File.Exists(ProjFileName) = True Then
            System.IO.File.Delete(ProjFileName)
        End If
        Dim saveStream As System.IO.Stream = System.IO.File.Open(ProjFileName, System.IO.FileMode.CreateNew)

        Dim bformatter As New BinaryFormatter

        bformatter.Serialize(saveStream, ProjFile)
        saveStream.Close()
        SaveLastProject()
    End Sub

    ''' <summary>
    ''' With an empty path this does nothing and keeps the current project. The Finally block closes
    ''' the stream even when deserialising throws.
    ''' </summary>
    Public Sub OpenProject()

        If Not ProjFileName = "" Then
            stream = System.IO.File.Open(ProjFileName, System.IO.FileMode.Open)

            Dim bformatter As New BinaryFormatter
            ' The binder limits what the file can create to the project type and string arrays.
            bformatter.Binder = New ProjFileBinder

            Try
                ProjFile = bformatter.Deserialize(stream)
            Finally
                stream.Close()
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Loads the last saved project path from the local-machine key. If the key is missing, the
    ''' current path is left unchanged.
    ''' </summary>
    Public Sub GetLastProject()
        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            ProjFileName = key.GetValue("ProjFile", "")
            key.Close()
        End If
    End Sub

    Public Sub SaveLastProject()
        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("ProjFile", ProjFileName)
            key.Close()
        End If
    End Sub

    ''' <summary>
    ''' A project file holds one ProjFile and its strings; any other type named in the file is
    ''' refused before it is made.
    ''' </summary>
    Private Class ProjFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Matches on the full type name only; the assembly name is ignored.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Select Case typeName
                Case GetType(ProjFile).FullName
                    Return GetType(ProjFile)
                Case GetType(String()).FullName
                    Return GetType(String())
            End Select
            Throw New System.Runtime.Serialization.SerializationException("Not a project file: " & typeName)
        End Function
    End Class

End Class
