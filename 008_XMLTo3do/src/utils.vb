''' <summary>
''' All settings are string values under one subkey of HKEY_LOCAL_MACHINE. Each getter opens it
''' read-only and gives its default when the key is missing; each setter creates it with
''' CreateSubKey. Each closes the key.
''' </summary>
Module utils


    ''' <summary>
    ''' Gives the first child's Value, which for an element holding text is that text; a first child
    ''' that is itself an element gives Nothing, and a missing or childless node gives "". Callers
    ''' that CType the result to a number need the element to hold digits.
    ''' </summary>
    Public Function GetValue(ByVal node As Xml.XmlNode)
        If Not (node Is Nothing) Then
            If Not (node.FirstChild Is Nothing) Then
                Return node.FirstChild.Value
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the first child's text, or adds a text node to an element with no child. node must
    ''' not be Nothing.
    ''' </summary>
    Public Sub SetValue(ByVal node As Xml.XmlNode, ByVal _val As String)
        If Not (node.FirstChild Is Nothing) Then
            node.FirstChild.Value = _val
        Else
            ' The text node is made by node's own OwnerDocument, since AppendChild rejects a node
            ' created by another document.
            node.AppendChild(node.OwnerDocument.CreateTextNode(_val))
        End If
    End Sub

    Public Function GetImageDir() As String
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' The default also applies when the key exists but has no ImageDir value.
            Dim res As String = CType(p_key.GetValue("ImageDir", "c:\"), String)
            p_key.Close()
            Return res
        End If

        Return "c:\"

    End Function

    Public Function setImageDir(ByVal _dir As String)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        ' CreateSubKey opens the key if present or creates it; writing under HKEY_LOCAL_MACHINE
        ' without write rights throws.
        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            p_key.SetValue("ImageDir", _dir)
            p_key.Close()
        End If

    End Function

    Public Function GetFilePath()
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Returned as stored, uncast, so a non-string FilePath value reaches the caller with
            ' its own type.
            Dim res As Object = p_key.GetValue("FilePath", "C:\")
            p_key.Close()
            Return res
        End If

        Return "C:\"

    End Function

    Public Sub SaveFilePath(ByVal _filePath As String)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            p_key.SetValue("FilePath", _filePath)
            p_key.Close()
        End If

    End Sub

    Public Function GetColor() As Color
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey
        Dim val As String
        Dim retColor As Color

        retColor = Color.Blue

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' The colour is kept as its decimal ARGB integer: blue, FF0000FF, is stored as
            ' "-16776961" and rebuilt by Color.FromArgb; text CInt cannot parse throws.
            val = CType(p_key.GetValue("BGColor", CStr(Color.Blue.ToArgb)), String)
            p_key.Close()
            retColor = Color.FromArgb(CInt(val))
        End If

        Return retColor

    End Function

    Public Function SetColor(ByVal _color As Color)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Writes the same decimal ARGB text that GetColor parses.
            p_key.SetValue("BGColor", CStr(_color.ToArgb))
            p_key.Close()
        End If

    End Function

    Public Function GetPreview() As Integer
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey
        Dim val As String
        Dim res As Integer

        res = 1

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Stored as text and parsed with CInt, default 1; a non-numeric value throws.
            val = CType(p_key.GetValue("Preview", CStr(1)), String)
            p_key.Close()
            res = CInt(val)
        End If

        Return res

    End Function

    Public Function SetPreview(ByVal _preview As Integer)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Stored as its decimal text, the form GetPreview reads.
            p_key.SetValue("Preview", CStr(_preview))
            p_key.Close()
        End If

    End Function

    Public Function GetLinkDir() As String
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Same pattern as GetImageDir, under the LinkDir value.
            Dim res As String = CType(p_key.GetValue("LinkDir", "c:\"), String)
            p_key.Close()
            Return res
        End If

        Return "c:\"

    End Function

    Public Function setLinkDir(ByVal _dir As String)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            p_key.SetValue("LinkDir", _dir)
            p_key.Close()
        End If

    End Function

    Public Function GetGroundPlane() As Integer
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey
        Dim val As String
        Dim res As Integer

        res = 1

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Default 1, stored as text like Preview.
            val = CType(p_key.GetValue("GroundPlane", CStr(1)), String)
            p_key.Close()
            res = CInt(val)
        End If

        Return res

    End Function

    Public Function SetGroundPlane(ByVal _plane As Integer)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            p_key.SetValue("GroundPlane", CStr(_plane))
            p_key.Close()
        End If

    End Function

    Public Function GetPlaneZ() As Double
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey
        Dim val As String
        Dim res As Double

        res = -0.5

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.OpenSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Read from the Zmin value with default -0.5; CStr and CDbl both follow the current
            ' culture, so text written under one decimal separator may not parse the same under
            ' another.
            val = CType(p_key.GetValue("Zmin", CStr(-0.5)), String)
            p_key.Close()
            res = CDbl(val)
        End If

        Return res

    End Function

    Public Function SetPlaneZ(ByVal _zmin As Double)
        Dim localMachine As Microsoft.Win32.RegistryKey
        Dim p_key As Microsoft.Win32.RegistryKey

        localMachine = Microsoft.Win32.Registry.LocalMachine

        p_key = localMachine.CreateSubKey("Software\LanveNor\MX")

        If Not (p_key Is Nothing) Then
            ' Stored under Zmin, the name GetPlaneZ reads.
            p_key.SetValue("Zmin", CStr(_zmin))
            p_key.Close()
        End If

    End Function

    ''' <summary>
    ''' Moves node one place up or down among its siblings by putting that sibling itself on its
    ''' other side, as the descriptors' MoveUp and MoveDn do. At either end nothing changes.
    ''' </summary>
    Public Sub MoveNode(ByVal node As Xml.XmlNode, ByVal up As Boolean)
        ' IIf evaluates both sibling properties and hands back the one chosen by up.
        Dim sibling As Xml.XmlNode = IIf(up, node.PreviousSibling, node.NextSibling)
        If sibling Is Nothing Then Exit Sub
        If up Then
            ' Putting the previous sibling after node swaps the two: children A, B, C with C moved
            ' up become A, C, B, since InsertAfter first takes B from its old place.
            node.ParentNode.InsertAfter(sibling, node)
        Else
            ' Moving down puts the next sibling before node: A moved down in A, B, C gives B, A,
            ' C.
            node.ParentNode.InsertBefore(sibling, node)
        End If
    End Sub

    ''' <summary>
    ''' Adds a new child descriptor as the descriptors' newChild do: its XML goes into node's
    ''' children element (or child, where init found that), the child into the array, and its tree
    ''' node under treeNode.
    ''' </summary>
    Public Sub AddChild(ByVal node As Xml.XmlNode, ByRef children() As Object, ByRef childcnt As Integer, ByVal child As Object, ByVal treeNode As TreeNode)
        ' node must have a children or child element, or kids is Nothing and the append cannot
        ' happen.
        Dim kids As Xml.XmlNode = node.SelectSingleNode("children")
        If kids Is Nothing Then kids = node.SelectSingleNode("child")
        ' child is late bound and must offer GetXmlNode and LoadTreeView; its XML node must belong
        ' to node's document for AppendChild to accept it.
        kids.AppendChild(child.GetXmlNode)
        ' children and childcnt are ByRef and grow together, so childcnt must equal the array's
        ' length on entry: a count of 2 becomes 3 and the child lands at index 2.
        childcnt = childcnt + 1
        ReDim Preserve children(childcnt - 1)
        children(childcnt - 1) = child
        ' The tree view is built last, once the XML and the array already hold the child.
        child.LoadTreeView(treeNode)
    End Sub

End Module
