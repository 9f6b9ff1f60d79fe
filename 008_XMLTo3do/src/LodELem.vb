' Wraps one switch element of the XML document so that a tree view and a property list can show
' and edit its single numeric value. The value is read from the node in init, edited in memory
' through UpdateProp, and written back to the XML only when Save is called. Delete and move act on
' the XML node directly, while paste, geometry, rendering and radius do nothing here.
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Xml
Imports System.Data

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class LodElem
    Dim xmlNode As XmlNode
    Dim curNode As TreeNode

    Dim value As Double
    Dim ref As String


    ''' <summary>
    ''' Builds a switch element holding 0 in a scratch document, then imports it, since a node from
    ''' another document cannot be inserted into _parentDoc. This path skips init, so value keeps
    ''' its default of 0.
    ''' </summary>
    Public Sub New(ByVal _parentDoc As XmlDocument)
        Dim doc As XmlDocument = New XmlDocument()
        doc.LoadXml("<root><switch>0</switch></root>")

        Dim newNode As XmlNode = doc.DocumentElement.FirstChild

        xmlNode = _parentDoc.ImportNode(newNode, True)
    End Sub
    Public Sub New(ByVal _xmlNode As XmlNode)

        init(_xmlNode)
    End Sub
    Public Sub init(ByVal _xmlnode As XmlNode)
        xmlNode = _xmlnode

        value = utils.GetValue(xmlNode)
    End Sub

    Public Sub LoadTreeView(ByVal _parent As TreeNode)

        curNode = New TreeNode("Switch")
        _parent.Nodes.Add(curNode)

        ' Storing Me in Tag lets a selected tree node lead back to this element.
        curNode.Tag = Me
    End Sub
    Public Sub LoadListView(ByVal _lv As ListView)

        ' Writes to item 0, so the list is expected to be empty beforehand.
        _lv.Items.Add("value")
        _lv.Items(0).SubItems.Add(value)
    End Sub
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "value"
                    ' The text converts implicitly to Double; input such as "abc" throws, is
                    ' caught below, and leaves value unchanged.
                    value = _editValue

            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try

    End Sub
    Public Function SetHint(ByVal _prop As String) As String
        Dim ret As String
        ret = "Hint " & _prop & ": "
        Select Case _prop
            Case Else

        End Select


        Return ret
    End Function
    Public Sub Save()
        ' Edits reach the XML node only here.
        utils.SetValue(xmlNode, value)
    End Sub
    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub

    Public Sub MoveUp()
        Dim preNode As XmlNode

        preNode = xmlNode.PreviousSibling
        If Not preNode Is Nothing Then

            ' The sibling is moved after this node, so this node moves up one place.
            xmlNode.ParentNode.InsertAfter(preNode, xmlNode)

        End If
    End Sub
    Public Sub MoveDn()
        Dim nxtNode As XmlNode

        nxtNode = xmlNode.NextSibling

        If Not nxtNode Is Nothing Then
            ' Same swap mirrored: the next sibling goes before this node.
            xmlNode.ParentNode.InsertBefore(nxtNode, xmlNode)

        End If
    End Sub

    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean

        ' Always False, so nothing can be pasted onto a switch.
        Return False
    End Function
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)

    End Sub

    Public Function GetXmlNode()
        Return xmlNode
    End Function

    Public Sub CreateGeometry(ByVal Device As Device)

    End Sub
    Public Sub Render(ByVal device As Device)

    End Sub


    Public Function GetRadius()

    End Function
End Class
