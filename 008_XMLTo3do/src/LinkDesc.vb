' Represents a link element that names a separate model file through its ref attribute: ref "12"
' maps to 12.xml in the directory from utils.GetLinkDir. The file is read only when LinkRefresh
' gets True, which builds a tdo from it. Geometry creation, rendering and radius are forwarded to
' that tdo and do nothing while it is absent. The class exposes the same methods as the other
' descriptors so a parent group can drive it late-bound, but it holds no children and refuses
' pastes.
Option Explicit On

Imports System.Xml
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.IO


Public Class LinkDesc
    Private xmlnode As XmlNode
    Private ref As String
    Private xmlRef As XmlAttribute
    Private filename As String
    Private linkFile As File
    Private tdo As tdo
    Private curnode As TreeNode

    ''' <summary>
    ''' Builds a new link element from an inline template with ref "0", imported into _parentDoc so
    ''' it can be inserted there. It is not attached to any parent here.
    ''' </summary>
    Public Sub New(ByVal _parentDoc As XmlDocument)
        Dim newXmlDoc As New XmlDocument
        Dim childnode As XmlNode
        Dim xmlstr As String = "<root><LinkDescriptor loc=""0"" ref=""0""/></root>"
        newXmlDoc.LoadXml(xmlstr)
        childnode = newXmlDoc.DocumentElement.FirstChild
        xmlnode = _parentDoc.ImportNode(childnode, True)
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        ref = xmlRef.Value
        filename = utils.GetLinkDir() & "\" & ref & ".xml"
    End Sub

    'constructor from xml node
    Public Sub New(ByVal _xmlNode As XmlNode)
        init(_xmlNode)
    End Sub

    ''' <summary>
    ''' Requires an existing ref attribute. The file path is fixed here and recomputed only by
    ''' UpdateProp.
    ''' </summary>
    Public Sub init(ByVal _xmlnode As XmlNode)
        xmlnode = _xmlnode
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        ref = xmlRef.Value
        filename = utils.GetLinkDir & "\" & ref & ".xml"
    End Sub

    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curnode = New TreeNode("Link")
        _parent.Nodes.Add(curnode)
        curnode.Tag = Me
    End Sub

    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("ref")
        _lv.Items(0).SubItems.Add(ref)
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "ref"
                    ' The attribute is written at once, so the empty Save has nothing left to
                    ' store.
                    xmlRef.Value = _editValue
                    ref = xmlRef.Value
                    filename = utils.GetLinkDir() & "\" & ref & ".xml"
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Dim prop As String
        prop = "Hint " & _prop & ": "
        Select Case _prop
        End Select
        Return prop
    End Function

    Public Sub Save()
    End Sub

    Public Function GetXmlNode() As Object
        Return xmlnode
    End Function

    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        If Not (Me.tdo Is Nothing) Then
            Me.tdo.CreateGeometry(Device)
        End If
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        If Not (Me.tdo Is Nothing) Then
            Me.tdo.Render(device)
        End If
    End Sub

    ''' <summary>
    ''' With no loaded tdo, the function returns Nothing.
    ''' </summary>
    Public Function GetRadius() As Object
        If Not (tdo Is Nothing) Then
            Return tdo.GetRadius()
        End If
    End Function

    'Attach or dettach link
    Public Sub LinkRefresh(ByVal _load As Boolean)
        ' Calling with True when the file exists replaces any earlier tdo with a fresh load. When
        ' the file is missing, the current tdo is kept.
        If _load Then
            If File.Exists(filename) Then
                Me.tdo = Nothing
                Me.tdo = New tdo
                Me.tdo.open3doXmlFile(filename)
            End If
        Else
            Me.tdo = Nothing
        End If
    End Sub

    Public Sub MoveUp()
        Dim n As XmlNode
        n = xmlnode.PreviousSibling
        If n Is Nothing Then Exit Sub
        xmlnode.ParentNode.InsertAfter(n, xmlnode)
    End Sub

    Public Sub MoveDn()
        Dim n As XmlNode
        n = xmlnode.NextSibling
        If n Is Nothing Then Exit Sub
        xmlnode.ParentNode.InsertBefore(n, xmlnode)
    End Sub

    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        Return False
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub

    Public Sub Del()
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub

    ''' <summary>
    ''' ref becomes "0", but filename keeps its earlier path until UpdateProp recomputes it.
    ''' </summary>
    Public Sub SetRefToZero()
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
    End Sub

End Class
