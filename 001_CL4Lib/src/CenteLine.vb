Imports Microsoft.Win32
Imports System.Xml

''' <summary>
''' Shared helpers for angle conversion, reading and writing XML text nodes, and settings kept as
''' named values under one local-machine registry key.
''' </summary>
Public Module CenteLine

    Public Const pi As Double = Math.PI
	Public Const AngImgIdx As Int32 = 0
	Public Const CoordImgIdx As Int32 = 1
	Public Const DegImgIdx As Int32 = 2
	Public Const RadImgIdx As Int32 = 7

    ''' <summary>
    ''' Round-trips pi through its string form, so the result keeps only the digits CStr writes out.
    ''' </summary>
    Public Function funcPi() As Double
        Return CDbl(CStr(pi))
    End Function

    Public Function Degrees(ByVal Radians As Double) As Double
        Return Radians * 180 / pi
    End Function

    Public Function Radians(ByVal Degrees As Double) As Double
        Return Degrees * pi / 180
    End Function

    ''' <summary>
    ''' Returns the text of the node's first child. A missing node or child gives an empty string,
    ''' and the text "-1.#QNA" gives 0. Any other text is returned as a string for the caller to
    ''' convert.
    ''' </summary>
    Public Function GetValue(ByVal node As XmlNode) As Object
        If Not node Is Nothing Then
            Dim child As XmlNode = node.FirstChild
            If Not child Is Nothing Then
                If child.Value = "-1.#QNA" Then
                    Return 0
                End If
                Return child.Value
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' If the node already has a first child, its value is overwritten; otherwise a new text node
    ''' is appended. The node itself must not be Nothing.
    ''' </summary>
    Public Sub SetValue(ByVal node As XmlNode, ByVal _val As String, Optional ByVal _append As Boolean = False)
        Dim child As XmlNode = node.FirstChild
        If Not child Is Nothing Then
            child.Value = _val
        Else
            node.AppendChild(node.OwnerDocument.CreateTextNode(_val))
        End If
    End Sub

    ''' <summary>
    ''' Each getter from here on reads one named value. Its fallback is used both when the key is
    ''' missing and when the value is absent. Each setter creates the key if it does not exist.
    ''' </summary>
    Public Function GetImageDir() As String
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        Dim imageDir As String = "c:\"
        If Not key Is Nothing Then
            imageDir = key.GetValue("ImageDir", "c:\")
            key.Close()
        End If
        Return imageDir
    End Function

    Public Function setImageDir(ByVal _dir As String) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("ImageDir", _dir)
            key.Close()
        End If
    End Function

    Public Function setUndoBuffer(ByVal _undoBuffers As Integer) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("Undo", _undoBuffers)
            key.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns 15 when nothing is stored. The stored value is read into a string and then converted
    ''' to Integer.
    ''' </summary>
    Public Function GetUndoBuffer() As Integer
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        Dim undoBuffers As String = "15"
        If Not key Is Nothing Then
            undoBuffers = key.GetValue("Undo", 15)
            key.Close()
        End If
        Return CInt(undoBuffers)
    End Function

    Public Function getTrackDir() As String
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        Dim trackDir As String = "c:\"
        If Not key Is Nothing Then
            trackDir = key.GetValue("TrackDir", "c:\")
            key.Close()
        End If
        Return trackDir
    End Function

    Public Function setTrackDir(ByVal _dir As String) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("TrackDir", _dir)
            key.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns the stored value as read, typed as Object, or "C:\" when the key or value is
    ''' missing.
    ''' </summary>
    Public Function GetFilePath() As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            Dim filePath As Object = key.GetValue("FilePath", "C:\")
            key.Close()
            Return filePath
        End If
        Return "C:\"
    End Function

    Public Sub SaveFilePath(ByVal _filePath As String)
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("FilePath", _filePath)
            key.Close()
        End If
    End Sub

    Public Function getSharedDir() As String
        Dim key As RegistryKey
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        Dim sharedDir As String = "c:\"
        If Not key Is Nothing Then
            sharedDir = key.GetValue("SharedDir", "c:\")
            key.Close()
        End If
        Return sharedDir
    End Function

    Public Function setSharedDir(ByVal _dir As String) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("SharedDir", _dir)
            key.Close()
        End If
    End Function

    ''' <summary>
    ''' The colour is stored as the decimal string of its ARGB integer and read back with FromArgb.
    ''' For example, opaque blue is saved as "-16776961".
    ''' </summary>
    Public Function GetColor() As Color
        Dim key As RegistryKey
        Dim bgColor As Color = Color.Blue
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            Dim argb As String = key.GetValue("BGColor", CStr(Color.Blue.ToArgb()))
            key.Close()
            bgColor = Color.FromArgb(CInt(argb))
        End If
        Return bgColor
    End Function

    Public Function SetColor(ByVal _color As Color) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("BGColor", CStr(_color.ToArgb()))
            key.Close()
        End If
    End Function

    ''' <summary>
    ''' The value is stored as a string and defaults to -0.5. Both CStr when writing and CDbl when
    ''' reading use the current culture's number format.
    ''' </summary>
    Public Function GetPlaneZ() As Double
        Dim key As RegistryKey
        Dim planeZ As Double = -0.5
        key = Registry.LocalMachine.OpenSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            Dim zmin As String = key.GetValue("Zmin", CStr(-0.5))
            key.Close()
            planeZ = CDbl(zmin)
        End If
        Return planeZ
    End Function

    Public Function SetPlaneZ(ByVal _zmin As Double) As Object
        Dim key As RegistryKey
        key = Registry.LocalMachine.CreateSubKey("Software\LanveNor\CenterLine")
        If Not key Is Nothing Then
            key.SetValue("Zmin", CStr(_zmin))
            key.Close()
        End If
    End Function
End Module
