' Wraps an EmptyDescriptor XML element so it can be shown in a tree view and a property list, and
' edited there. Its one editable value is the "ref" attribute. That value is cached as a string
' and written back to the element only when Save runs. Both constructors leave the element with a
' ref attribute, adding "0" if none exists. The geometry, render and paste hooks do nothing here.
Imports System.Windows.Forms
Imports System.Xml


Public Class EmptyDesc

    Private unk_1 As Long
    Private xmlnode As XmlNode
    Private curNode As TreeNode
    Private ref As String
    Private xmlRef As XmlAttribute

    Public Sub New(ByVal _parentDoc As Xml.XmlDocument)
        Dim tempDoc As New Xml.XmlDocument
        ' The default element is built in a scratch document and then deep-imported into the
        ' parent document. ImportNode leaves the copy unattached, so the caller must insert it.
        tempDoc.LoadXml("<root><EmptyDescriptor><unk_1>1</unk_1></EmptyDescriptor></root>")
        Dim tempNode As XmlNode = tempDoc.DocumentElement.FirstChild
        xmlnode = _parentDoc.ImportNode(tempNode, True)
        xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
        xmlRef.Value = "0"
        xmlnode.Attributes.Append(xmlRef)
        ref = "0"
    End Sub


    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlnode = _xmlNode
        ' An existing ref attribute is reused so that Save writes back into it.
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

    End Sub
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curNode = New TreeNode("Empty")
        _parent.Nodes.Add(curNode)
        ' The tag lets tree handlers reach this object from the selected node.
        curNode.Tag = Me
    End Sub
    Public Function GetXmlNode() As Object
        Return xmlnode
    End Function
    Public Sub LoadListView(ByVal _lv As ListView)

        _lv.Items.Add("ref")
        ' The value goes on item 0, which assumes the list view was empty before the call.
        _lv.Items.Item(0).SubItems.Add(ref)
    End Sub
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "ref"
                    ' Only the cached string changes; the document keeps the old value until Save.
                    ref = _editValue
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub
    Public Function SetHint(ByVal _prop As String) As String
    End Function
    Public Sub Save()
        xmlRef.Value = ref
    End Sub
    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)

    End Sub
    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)

    End Sub
    Public Function GetRadius()
    End Function
    ''' <summary>
    ''' Returning False means nothing can be pasted under this node.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        Return False
    End Function
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)

    End Sub
    Public Sub Del()
        ' This removes the element from its parent, while the tree node stays until the caller
        ' removes it.
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub
    Public Sub newChild(ByVal _child As Object)

    End Sub

    Public Sub MoveUp()
        Dim tempNode As XmlNode = xmlnode.PreviousSibling
        If Not tempNode Is Nothing Then
            ' The neighbour itself moves, so both entries keep the nodes that are in the document.
            xmlnode.ParentNode.InsertAfter(tempNode, xmlnode)
        End If
    End Sub
    Public Sub MoveDn()
        Dim tempNode As XmlNode = xmlnode.NextSibling
        If Not tempNode Is Nothing Then
            ' Moving the next sibling in front of this element shifts it down by one. At the last
            ' position nothing happens.
            xmlnode.ParentNode.InsertBefore(tempNode, xmlnode)
        End If
    End Sub
    Public Sub LinkRefresh(ByVal _load As Boolean)

    End Sub
    Public Sub SetRefToZero()
        ' A missing attribute is created as "0". Otherwise only the cached value resets, so Save
        ' is needed to change the document.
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
