' Wraps one GroupDescriptor XML element as an editable, renderable scene-graph node. Its children
' are descriptor objects built from the element's children container. init reads ten fixed fields
' by sibling position and then builds one descriptor per recognised child element. Save writes the
' fields back to the same positions and cascades to each child. Tree view, geometry, rendering,
' radius, link refresh and ref reset all fan out over the children array through late-bound calls,
' so each child type must expose those method names. LoadTreeView must run before Paste or
' newChild, since both attach new tree nodes to curNode.
Option Explicit On

Imports System.Xml
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class GroupDesc
    Dim headname As String
    Dim version As Integer
    Dim unk_1 As Long
    Dim unk_2 As Double
    Dim unk_3 As Double
    Dim unk_4 As Double
    Dim unk_5 As Double
    Dim unk_6 As Double
    Dim unk_7 As Double
    Dim unk_8 As Long

    ''' <summary>
    ''' childcnt is the only bound any loop uses on children. After an unrecognised last element,
    ''' the array can keep one trailing Nothing slot beyond childcnt, which no loop reaches.
    ''' </summary>
    Dim childcnt As Integer
    Dim children() As Object

    ''' <summary>
    ''' Set by LoadTreeView. Paste and newChild hang the tree nodes of added children under it.
    ''' </summary>
    Dim curNode As TreeNode
    Dim xmlNode As XmlNode
    ''' <summary>
    ''' ref holds edits in memory. xmlRef is the live attribute that Save copies ref into.
    ''' </summary>
    Dim ref As String
    Dim xmlRef As XmlAttribute

    ''' <summary>
    ''' Builds a fresh group from the GroupDescriptor.dtf template next to the executable. If the
    ''' file or its root tag is missing, only a message is shown and no field or XML node is set.
    ''' </summary>
    Public Sub New(ByVal _parentDoc As XmlDocument)
        Dim templateNode As XmlNode

        If System.IO.File.Exists(Application.StartupPath & "\GroupDescriptor.dtf") Then
            Dim xmldoc As New XmlDocument
            xmldoc.Load(Application.StartupPath & "\GroupDescriptor.dtf")
            Dim xmlRoot As XmlNode
            xmlRoot = xmldoc.DocumentElement
            If xmlRoot.LocalName = "GroupDescriptor" Then
                templateNode = xmlRoot.Clone
                ' ImportNode with deep set to True copies the whole subtree into _parentDoc's
                ' ownership. A node owned by xmldoc could not be inserted into _parentDoc.
                xmlNode = _parentDoc.ImportNode(templateNode, True)
                init(xmlNode)
            Else
                MsgBox("GroupDescriptor tag not found.", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Error can't find template file.", MsgBoxStyle.Critical)
        End If
    End Sub

    Public Sub New(ByVal _xmlNode As XmlNode)
        init(_xmlNode)
    End Sub


    ''' <summary>
    ''' Reads purely by position. The element must start with headname, version and unk_1 to unk_8
    ''' as its first ten children, then one sibling that is skipped, then the children container. A
    ''' missing sibling before the container stops init with a null reference.
    ''' </summary>
    Public Sub init(ByVal _xmlNode As XmlNode)
        Dim node As XmlNode
        xmlNode = _xmlNode
        ' A missing ref attribute is created with the value "0", so Save and SetRefToZero always
        ' have an attribute to work with.
        xmlRef = xmlNode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlNode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        node = xmlNode.FirstChild
        headname = CStr(utils.GetValue(node))
        node = node.NextSibling
        version = CInt(utils.GetValue(node))
        node = node.NextSibling
        ' Passing through Double first accepts a decimal form. CLng then rounds half to even, so
        ' 2.5 becomes 2 and 3.5 becomes 4.
        unk_1 = CLng(CDbl(utils.GetValue(node)))
        node = node.NextSibling
        unk_2 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_3 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_4 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_5 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_6 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_7 = CDbl(utils.GetValue(node))
        node = node.NextSibling
        unk_8 = CLng(CDbl(utils.GetValue(node)))
        ' Two steps move past the eleventh sibling without reading it. If the twelfth exists, it
        ' is taken as the children container; without it the group has no children.
        node = node.NextSibling
        node = node.NextSibling
        Dim childNode As XmlNode
        If Not node Is Nothing Then
            childNode = node.FirstChild
            Do Until childNode Is Nothing
                childcnt += 1
                ' ReDim Preserve grows the array one slot per element and copies the existing
                ' entries each time.
                ReDim Preserve children(childcnt - 1)
                ' An element name not listed here leaves its slot Nothing. The message is shown,
                ' and the slot is not counted in childcnt.
                Select Case childNode.LocalName
                    Case "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(childNode)
                    Case "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(childNode)
                    Case "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(childNode)
                    Case "GroupDescriptor"
                        ' A nested group runs this same init, so the whole subtree is built
                        ' recursively.
                        children(childcnt - 1) = New GroupDesc(childNode)
                    Case "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(childNode)
                    Case "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(childNode)
                    Case "TransformDescriptor"
                        children(childcnt - 1) = New TransformDesc(childNode)
                    Case "SelfLightingDescriptor"
                        children(childcnt - 1) = New SelfLightingDesc(childNode)
                    Case "PointLightingDescriptor"
                        children(childcnt - 1) = New PointLightDesc(childNode)
                    Case "PortalDescriptor"
                        children(childcnt - 1) = New PortalDesc(childNode)
                    Case "BillboardDescriptor"
                        children(childcnt - 1) = New BillBoardDesc(childNode)
                    Case "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(childNode)
                End Select

                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    childcnt -= 1
                End If
                childNode = childNode.NextSibling
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Adds a "Group" node under _parent and tags it with this object, so a selected tree node can
    ''' be mapped back to its descriptor. Each child then adds its own node beneath it.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        Dim i As Integer
        curNode = New TreeNode("Group")
        _parent.Nodes.Add(curNode) ' Add cur node treeview
        curNode.Tag = Me 'Set tag to Descriptor
        'Get all of this nodes children
        For i = 0 To childcnt - 1
            children(i).LoadTreeView(curNode)
        Next i
    End Sub

    ''' <summary>
    ''' Rows are addressed by fixed indexes 0 to 10, so the list view must arrive empty. The row
    ''' names are the same keys UpdateProp accepts.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)
        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(CStr(version))
        _lv.Items.Add("unk_1")
        _lv.Items(2).SubItems.Add(CStr(unk_1))
        _lv.Items.Add("unk_2")
        _lv.Items(3).SubItems.Add(CStr(unk_2))
        _lv.Items.Add("unk_3")
        _lv.Items(4).SubItems.Add(CStr(unk_3))
        _lv.Items.Add("unk_4")
        _lv.Items(5).SubItems.Add(CStr(unk_4))
        _lv.Items.Add("unk_5")
        _lv.Items(6).SubItems.Add(CStr(unk_5))
        _lv.Items.Add("unk_6")
        _lv.Items(7).SubItems.Add(CStr(unk_6))
        _lv.Items.Add("unk_7")
        _lv.Items(8).SubItems.Add(CStr(unk_7))
        _lv.Items.Add("unk_8")
        _lv.Items(9).SubItems.Add(CStr(unk_8))
        _lv.Items.Add("ref")
        _lv.Items(10).SubItems.Add(ref)
    End Sub

    ''' <summary>
    ''' Changes only in-memory fields; the XML follows when Save runs. A conversion failure, such as
    ''' CInt("abc"), is caught and reported and leaves the field unchanged. An unknown key is
    ''' ignored.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "ref"
                    ref = _editValue
                Case "headname"
                    headname = _editValue
                Case "version"
                    version = CInt(_editValue)
                Case "unk_1"
                    unk_1 = CLng(_editValue)
                Case "unk_2"
                    unk_2 = CDbl(_editValue)
                Case "unk_3"
                    unk_3 = CDbl(_editValue)
                Case "unk_4"
                    unk_4 = CDbl(_editValue)
                Case "unk_4"
                    unk_4 = CDbl(_editValue)
                Case "unk_5"
                    unk_5 = CDbl(_editValue)
                Case "unk_6"
                    unk_6 = CDbl(_editValue)
                Case "unk_7"
                    unk_7 = CDbl(_editValue)
                Case "unk_7"
                    unk_7 = CDbl(_editValue)
                Case "unk_8"
                    unk_8 = CLng(CDbl(_editValue))
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' No property has a case, so the result is only the prefix, for example "Hint version: ".
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        Dim prop As String
        prop = "Hint " & _prop & ": "
        Select Case _prop
        End Select
        Return prop
    End Function

    ''' <summary>
    ''' Writes the fields into the same sibling positions init read them from. Each child then saves
    ''' into its own element, and ref is copied into the attribute last.
    ''' </summary>
    Public Sub Save()
        Dim node As XmlNode
        Dim i As Integer
        node = xmlNode.FirstChild
        utils.SetValue(node, headname)
        node = node.NextSibling
        utils.SetValue(node, CStr(version))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_1))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_2))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_3))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_4))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_5))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_6))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_7))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_8))
        node = node.NextSibling
        For i = 0 To childcnt - 1
            children(i).save()
        Next i
        xmlRef.Value = ref
    End Sub

    ''' <summary>
    ''' Returned as Object to match the other descriptors' late-bound use. Paste and newChild cast
    ''' it back to XmlNode.
    ''' </summary>
    Public Function GetXmlNode() As Object
        Return xmlNode
    End Function

    Public Sub CreateGeometry(ByVal device As Microsoft.DirectX.Direct3D.Device)
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).CreateGeometry(device)
        Next i
    End Sub

    ''' <summary>
    ''' Keeps the largest child radius, starting from 0. Children of 1.5 and 4 give 4, and an empty
    ''' group gives 0. A link with no loaded file returns Nothing, which CDbl turns into 0.
    ''' </summary>
    Public Function GetRadius() As Double
        Dim tmpRad As Double
        Dim rad As Double
        Dim i As Integer
        For i = 0 To childcnt - 1
            tmpRad = CDbl(children(i).GetRadius())
            If tmpRad > rad Then rad = tmpRad
        Next i
        Return rad
    End Function

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).Render(device)
        Next i
    End Sub

    ''' <summary>
    ''' Decides by the Tag that LoadTreeView stored. Six descriptor kinds are accepted; any other
    ''' tag, including Nothing, is refused.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        If TypeOf _pasteNode.Tag Is StateSwitchDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is LodSwitchDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is GroupDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is ShapeDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is EmptyDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is LinkDesc Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the source descriptor's XML under this group's children element, builds a new
    ''' descriptor from the copy and shows it in the tree. The source object is left untouched.
    ''' </summary>
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
        'Import node into document
        Dim newXmlNode As XmlNode
        Dim pastexmlnode As XmlNode
        Dim desc As System.Object
        desc = _paste.Tag
        ' desc is late-bound, so any tagged descriptor exposing GetXmlNode works; VB matches
        ' member names without regard to case.
        pastexmlnode = CType(desc.GetxmlNode(), XmlNode)
        If pastexmlnode Is Nothing Then Exit Sub 'nothing to paste
        newXmlNode = pastexmlnode.Clone
        'Append node to the children node of this group
        Dim cNode As XmlNode
        ' Takes the first child element named children. The group must already have one, or the
        ' append fails.
        cNode = xmlNode.SelectSingleNode("children")
        cNode.AppendChild(newXmlNode)
        ' childcnt rises before the Select, so the new slot stays Nothing if the element name has
        ' no case below.
        childcnt = childcnt + 1
        ReDim Preserve children(childcnt - 1)
        Select Case newXmlNode.LocalName
            Case "ShapeDescriptor"
                children(childcnt - 1) = New ShapeDesc(newXmlNode)
            Case "StateSwitchDescriptor"
                children(childcnt - 1) = New StateSwitchDesc(newXmlNode)
            Case "LodSwitchDescriptor"
                children(childcnt - 1) = New LodSwitchDesc(newXmlNode)
            Case "GroupDescriptor"
                children(childcnt - 1) = New GroupDesc(newXmlNode)
            Case "EmptyDescriptor"
                children(childcnt - 1) = New EmptyDesc(newXmlNode)
            Case "AnimatedTransformDescriptor"
                children(childcnt - 1) = New AnimatedTransformDesc(newXmlNode)
            Case "LinkDescriptor"
                children(childcnt - 1) = New LinkDesc(newXmlNode)
        End Select
        'Refresh node
        Save()
        'Add node
        children(childcnt - 1).LoadTreeView(curNode)
    End Sub

    ''' <summary>
    ''' Removes only this element from its parent XML node. No descriptor array or tree node is
    ''' changed here.
    ''' </summary>
    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub
    'newChild - Called when object is copied and new child node is created.
    Public Sub newChild(ByVal _child As Object)
        'Increase child count and child array
        childcnt = childcnt + 1
        ' Unlike Paste, the given object and its own XML node are used directly. AppendChild first
        ' detaches that node from any earlier parent, so the node moves rather than being copied.
        ReDim Preserve children(childcnt - 1)
        children(childcnt - 1) = _child
        'Add xml of copied child node to corrent xmlnode
        Dim cNode As XmlNode
        cNode = xmlNode.SelectSingleNode("children")
        cNode.AppendChild(CType(_child.GetXmlNode, XmlNode))
        children(childcnt - 1).LoadTreeView(curNode)
    End Sub

    ''' <summary>
    ''' Swaps with the previous sibling by moving it after this node. The children array order is
    ''' not changed.
    ''' </summary>
    Public Sub MoveUp()
        Dim n As XmlNode
        n = xmlNode.PreviousSibling
        ' A first child has nothing above it to swap with.
        If n Is Nothing Then Exit Sub
        xmlNode.ParentNode.InsertAfter(n, xmlNode)
    End Sub

    ''' <summary>
    ''' Mirror of MoveUp: the next sibling goes before this node.
    ''' </summary>
    Public Sub MoveDn()
        Dim n As XmlNode
        n = xmlNode.NextSibling
        ' A last child has nothing below it to swap with.
        If n Is Nothing Then Exit Sub
        xmlNode.ParentNode.InsertBefore(n, xmlNode)
    End Sub

    ''' <summary>
    ''' Passes the flag to each child. LinkDesc uses it to load or drop its linked file, so every
    ''' link in the subtree is reached.
    ''' </summary>
    Public Sub LinkRefresh(ByVal _load As Boolean)
        'Loop through children
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next
    End Sub

    ''' <summary>
    ''' Sets ref to "0" in memory here and recursively in every child. An existing attribute keeps
    ''' its text until Save copies ref into it.
    ''' </summary>
    Public Sub SetRefToZero()
        xmlRef = xmlNode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlNode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).SetRefToZero()
        Next
    End Sub

End Class
