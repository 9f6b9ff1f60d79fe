Imports System.Math
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class tdo

    ''' <summary>
    ''' Holds the single root descriptor; it is typed Object, so every call on it is late-bound and
    ''' any descriptor class can be stored.
    ''' </summary>
    Dim child As Object 'dimension the dtf object
    Dim filename As String
    Dim xmlnode As Xml.XmlNode
    Dim xmldocument As Xml.XmlDocument
    ''' <summary>
    ''' Set by LoadTreeView; newChild hangs the new child's tree items under it.
    ''' </summary>
    Dim curNode As TreeNode
    Dim ver As String
    ''' <summary>
    ''' Version attribute on the root element; both loading paths add it with value 2 when it is
    ''' absent.
    ''' </summary>
    Dim xmlVer As Xml.XmlAttribute

    'constructors
    Public Sub new3do(ByVal _filename As String)

        ' Starting a new file drops any existing child, then replaces _filename with a copy of the
        ' tdo.dtf template from the application folder.
        If Not child Is Nothing Then
            child = Nothing
        End If

        filename = _filename
        xmlnode = Nothing
        xmldocument = Nothing

        If System.IO.File.Exists(Application.StartupPath + "\tdo.dtf") Then
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
            ' File.Copy without the overwrite flag throws if the target exists, which is why the
            ' file is deleted first.
            System.IO.File.Copy(Application.StartupPath + "\tdo.dtf", filename)

            xmldocument = New Xml.XmlDocument

            xmldocument.Load(filename)

            xmlnode = xmldocument.DocumentElement

            xmlVer = xmlnode.Attributes("xmlver")
            If xmlVer Is Nothing Then
                xmlVer = xmlnode.OwnerDocument.CreateAttribute("xmlver")
                xmlVer.Value = "2"
                xmlnode.Attributes.Append(xmlVer)
                ver = "2"
            Else
                ver = xmlVer.Value
            End If

            ' Saves at once so the file on disk already carries the version attribute.
            xmldocument.Save(filename)
        Else
            MsgBox("Error can't find template file.", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' Leaves everything unset; new3do or open3doXmlFile must run before Save, SaveAs or newChild
    ''' touch the document.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only the root's first child is inspected, and its element name picks the descriptor class. A
    ''' load failure returns before xmlnode is set, and a root with no children returns silently.
    ''' </summary>
    Public Sub open3doXmlFile(ByVal _filename As String)

        Dim tempnode As Xml.XmlNode

        filename = _filename

        'Create an instance of the XmlDocument object.
        xmldocument = New Xml.XmlDocument()

        ' load the 3do xml file into the xmlDocument object.
        Try
            xmldocument.Load(_filename)

        Catch excpt As Exception
            MsgBox("Error loading file.", MsgBoxStyle.Critical, "MX")
            Exit Sub
        End Try

        '  get the root node.
        xmlnode = xmldocument.DocumentElement

        xmlVer = xmlnode.Attributes("xmlver")
        If xmlVer Is Nothing Then
            xmlVer = xmlnode.OwnerDocument.CreateAttribute("xmlver")
            xmlVer.Value = "2"
            xmlnode.Attributes.Append(xmlVer)
            ver = "2"
        Else
            ver = xmlVer.Value
        End If

        tempnode = xmlnode.FirstChild
        If tempnode Is Nothing Then Exit Sub

        Select Case tempnode.LocalName
            Case "ShapeDescriptor"
                child = New XMLTo3do.ShapeDesc(tempnode)
            Case "StateSwitchDescriptor"
                child = New XMLTo3do.StateSwitchDesc(tempnode)
            Case "LodSwitchDescriptor"
                child = New XMLTo3do.LodSwitchDesc(tempnode)
            Case "GroupDescriptor"
                child = New XMLTo3do.GroupDesc(tempnode)
        End Select

        If child Is Nothing Then MsgBox("Error child not handled")

    End Sub

    ''' <summary>
    ''' Adds a top-level 3do node tagged with this object and lets the child build its own subtree
    ''' beneath it.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _tv As System.Windows.Forms.TreeView)

        curNode = New System.Windows.Forms.TreeNode("3do")
        _tv.Nodes.Add(curNode)
        curNode.Tag = Me

        If Not child Is Nothing Then
            child.LoadTreeView(curNode)
        End If

    End Sub

    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)

     End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)

    End Sub

    Public Function SetHint(ByVal _prop As String) As String

    End Function

    ''' <summary>
    ''' The child first writes its edited fields back into its XML nodes, so the document saved next
    ''' includes those edits.
    ''' </summary>
    Public Sub Save()

        If Not child Is Nothing Then child.save()
        xmldocument.Save(filename)

    End Sub

    Public Sub SaveAs(ByVal _filename As String)

        If Not child Is Nothing Then child.save()
        ' Later Save calls write to the new name.
        filename = _filename
        xmldocument.Save(filename)

    End Sub

    Public Sub CreateGeometry(ByVal device As Device)

        If Not child Is Nothing Then child.CreateGeometry(device)

    End Sub

    Public Sub Render(ByVal device As Device)

        If Not child Is Nothing Then child.Render(device)

    End Sub

    ''' <summary>
    ''' Returns the child's radius, or Nothing when there is no child.
    ''' </summary>
    Public Function GetRadius()

        If Not child Is Nothing Then
            Return child.GetRadius
        End If

    End Function

    Public Sub Del()

        MsgBox("Can't delete tdo.")

    End Sub

    ''' <summary>
    ''' The child's XML node is appended under the root and its tree items under curNode, so
    ''' LoadTreeView must have run first. A second root child is refused with a message.
    ''' </summary>
    Public Sub newChild(ByVal _child)

        If child Is Nothing Then
            child = _child
            xmlnode.AppendChild(_child.GetXmlNode)
            child.LoadTreeView(curNode)
        Else
            MsgBox("Only one object at root allowed.")
        End If

    End Sub

    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean

        Return (False)

    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)


    End Sub

    Public Function GetXmlNode()
        Return xmlnode
    End Function

    Public Sub MoveUp()

    End Sub

    Public Sub MoveDn()

    End Sub

    Public Sub ChildDel(ByVal _child)

    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)

        child.LinkRefresh(_load)

    End Sub

    Public Sub SetRefToZero()

        child.SetRefToZero()

    End Sub

End Class
