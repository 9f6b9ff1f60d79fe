Option Explicit On

Imports System.Xml

''' <summary>
''' One state value of a state switch: a state element under its stateArray, whose text the
''' compiler writes as a Double, taking the elements by position.
''' </summary>
Public Class StateElem
    Dim xmlNode As XmlNode
    Dim curNode As TreeNode

    Dim value As Double

    ''' <summary>
    ''' The new state node belongs to the parent document but is not attached; newState appends it.
    ''' </summary>
    Public Sub New(ByVal _parentDoc As XmlDocument)
        xmlNode = _parentDoc.CreateElement("state")
        xmlNode.AppendChild(_parentDoc.CreateTextNode("0"))
    End Sub

    Public Sub New(ByVal _xmlNode As XmlNode)
        xmlNode = _xmlNode
        value = utils.GetValue(xmlNode)
    End Sub

    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curNode = New TreeNode("State")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me
    End Sub

    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("value")
        _lv.Items(0).SubItems.Add(value)
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            If _prop = "value" Then value = _editValue
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Return "Hint " & _prop & ": the switch value of this state."
    End Function

    Public Sub Save()
        utils.SetValue(xmlNode, value)
    End Sub

    Public Function GetXmlNode()
        Return xmlNode
    End Function

    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub

    ''' <summary>
    ''' Swaps with the previous state by moving it after this one.
    ''' </summary>
    Public Sub MoveUp()
        utils.MoveNode(xmlNode, True)
    End Sub

    Public Sub MoveDn()
        utils.MoveNode(xmlNode, False)
    End Sub

    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        Return False
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub

    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
    End Sub

    Public Function GetRadius()
        Return 0
    End Function

    Public Sub LinkRefresh(ByVal _load As Boolean)
    End Sub

    Public Sub SetRefToZero()
    End Sub
End Class
