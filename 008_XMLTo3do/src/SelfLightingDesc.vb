' Mirrors one SelfLightingDescriptor XML element as an editable object. init reads the ref
' attribute, creating it as "0" when it is absent, then reads the scalar child elements and builds
' one descriptor object for each element found under "children" or "child", so the whole subtree
' is built during construction. LoadTreeView adds a tagged "SelfLighting" tree node and recurses
' into the children. LoadListView and UpdateProp show and change the in-memory fields, and Save
' writes them back into the same XML element and then saves every child. Geometry, rendering and
' radius calls go only to the first child, and Paste needs LoadTreeView to have run first so that
' curNode is set.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System

Public Class SelfLightingDesc
    ''' <summary>
    ''' The element this object mirrors: init reads from it, Save writes into it, and MoveUp, MoveDn
    ''' and Del move or remove it directly inside its document.
    ''' </summary>
    Dim xmlnode As Xml.XmlNode
    'SelfLightingDescriptor
    Dim headname As String
    ''' <summary>
    ''' Values reach these typed fields through VB implicit conversion, both from utils.GetValue in
    ''' init and from the String passed to UpdateProp.
    ''' </summary>
    Dim version, unk_1 As Integer
    Dim unk_2 As Double
    Dim unk_3 As Double
    Dim unk_4 As Double
    Dim unk_5 As Double
    Dim unk_6 As Double
    Dim unk_7 As Double
    Dim unk_8 As Integer
    ''' <summary>
    ''' The three Byte fields only hold 0 to 255. For example, UpdateProp("unk_9", "300") overflows,
    ''' so the message box appears and unk_9 keeps its old value.
    ''' </summary>
    Dim unk_9 As Byte
    Dim unk_10 As Byte
    Dim unk_11 As Byte
    Dim unk_12 As Double
    Dim unk_13 As Double
    Dim unk_14 As Double
    Dim unk_15 As Double
    Dim unk_16 As Double
    Dim unk_17 As Double
    Dim unk_18 As Double
    Dim unk_19 As Double
    Dim unk_20 As Double


    ''' <summary>
    ''' Number of filled slots in children. Every loop over the children uses childcnt as its bound,
    ''' not the array length.
    ''' </summary>
    Dim childcnt As Integer
    ''' <summary>
    ''' Children are typed Object, so calls such as LoadTreeView, Save, Render and SetRefToZero on
    ''' them are late-bound and resolved at run time on each descriptor class.
    ''' </summary>
    Dim children() As Object

    ''' <summary>
    ''' Stays Nothing until LoadTreeView runs. Paste adds the new child's tree entry under it, and
    ''' newChild passes it on.
    ''' </summary>
    Dim curNode As Windows.Forms.TreeNode

    ''' <summary>
    ''' Holds the ref text edited by the user. It reaches the XML only when Save copies it into
    ''' xmlRef.
    ''' </summary>
    Dim ref As String
    Dim xmlRef As Xml.XmlAttribute

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        MyBase.New()
        Me.init(_xmlNode)
    End Sub

    Public Sub init(ByVal _xmlnode As Xml.XmlNode)
        Dim curNodeItem As Xml.XmlNode
        xmlnode = _xmlnode

        ' When the ref attribute is absent, it is created with "0" and appended. After this block
        ' xmlRef is never Nothing, so Save can assign to it.
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")

            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        ' SelectSingleNode with a bare name returns the first child element with that name, or
        ' Nothing when the element is missing.
        curNodeItem = xmlnode.SelectSingleNode("headname")
        headname = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("version")
        version = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("unk_1")
        unk_1 = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("unk_2")
        unk_2 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_3")
        unk_3 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_4")
        unk_4 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_5")
        unk_5 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_6")
        unk_6 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_7")
        unk_7 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_8")
        unk_8 = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("unk_9")
        unk_9 = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("unk_10")
        unk_10 = utils.GetValue(curNodeItem)

        curNodeItem = xmlnode.SelectSingleNode("unk_11")
        unk_11 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_12")
        unk_12 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_13")
        unk_13 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_14")
        unk_14 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_15")
        unk_15 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_16")
        unk_16 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_17")
        unk_17 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_18")
        unk_18 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_19")
        unk_19 = utils.GetValue(curNodeItem)
        curNodeItem = xmlnode.SelectSingleNode("unk_20")
        unk_20 = utils.GetValue(curNodeItem)


        ' Only one container is read: "children" wins when it exists, and "child" is used only
        ' when "children" is absent.
        curNodeItem = xmlnode.SelectSingleNode("children")
        If curNodeItem Is Nothing Then curNodeItem = xmlnode.SelectSingleNode("child")

        If Not curNodeItem Is Nothing Then
            Dim curchild As Xml.XmlNode

            ' FirstChild and NextSibling also visit non-element nodes such as comments, whose
            ' LocalName (for example "#comment") matches no case below.
            curchild = curNodeItem.FirstChild
            Do While Not curchild Is Nothing
                ' Example with three children where the second is unknown: the first makes
                ' childcnt 1. The second raises childcnt to 2, its slot stays Nothing, and
                ' childcnt drops back to 1. The third raises childcnt to 2 again and fills slot 1.
                childcnt = childcnt + 1
                ReDim Preserve children(childcnt - 1)
                ' A node whose LocalName matches no case leaves its slot Nothing. That slot is
                ' not counted in childcnt and is reused.
                Select Case curchild.LocalName
                    Case "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(curchild)
                    Case "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(curchild)
                    Case "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(curchild)
                    Case "GroupDescriptor"
                        children(childcnt - 1) = New GroupDesc(curchild)
                    Case "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(curchild)
                    Case "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(curchild)
                    Case "TransformDescriptor"
                        children(childcnt - 1) = New TransformDesc(curchild)
                    Case "SelfLightingDescriptor"
                        ' A SelfLightingDescriptor may contain another one, and the nested
                        ' constructor builds its own subtree first.
                        children(childcnt - 1) = New SelfLightingDesc(curchild)
                    Case "PointLightingDescriptor"
                        children(childcnt - 1) = New PointLightDesc(curchild)
                    Case "PortalDescriptor"
                        children(childcnt - 1) = New PortalDesc(curchild)
                    Case "BillboardDescriptor"
                        children(childcnt - 1) = New BillBoardDesc(curchild)
                    Case "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(curchild)
                End Select

                ' Any unmatched node raises a message box, once per node.
                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    childcnt = childcnt - 1
                End If
                curchild = curchild.NextSibling
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Tag = Me lets code that works from the tree get back to this object, as CanPaste does with
    ''' the pasted node's Tag. Children are added in array order.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)
        curNode = New Windows.Forms.TreeNode("SelfLighting")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me

        Dim cnt As Integer
        For cnt = 0 To childcnt - 1
            children(cnt).LoadTreeView(curNode)
        Next
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object. Paste reaches it late-bound as
    ''' GetxmlNode, which works because VB names are case-insensitive.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlnode
    End Function

    ''' <summary>
    ''' Expects an empty list. Rows are added in a fixed order and their values are then set by
    ''' fixed indices 0 to 22 (headname, version, unk_1 to unk_20, ref), so any row already present
    ''' would shift the values onto the wrong rows.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)

        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(version)
        _lv.Items.Add("unk_1")
        _lv.Items(2).SubItems.Add(unk_1)

        _lv.Items.Add("unk_2")
        _lv.Items(3).SubItems.Add(unk_2)
        _lv.Items.Add("unk_3")
        _lv.Items(4).SubItems.Add(unk_3)
        _lv.Items.Add("unk_4")
        _lv.Items(5).SubItems.Add(unk_4)
        _lv.Items.Add("unk_5")
        _lv.Items(6).SubItems.Add(unk_5)
        _lv.Items.Add("unk_6")
        _lv.Items(7).SubItems.Add(unk_6)
        _lv.Items.Add("unk_7")
        _lv.Items(8).SubItems.Add(unk_7)

        _lv.Items.Add("unk_8")
        _lv.Items(9).SubItems.Add(unk_8)

        _lv.Items.Add("unk_9")
        _lv.Items(10).SubItems.Add(unk_9)

        _lv.Items.Add("unk_10")
        _lv.Items(11).SubItems.Add(unk_10)

        _lv.Items.Add("unk_11")
        _lv.Items(12).SubItems.Add(unk_11)

        _lv.Items.Add("unk_12")
        _lv.Items(13).SubItems.Add(unk_12)
        _lv.Items.Add("unk_13")
        _lv.Items(14).SubItems.Add(unk_13)
        _lv.Items.Add("unk_14")
        _lv.Items(15).SubItems.Add(unk_14)
        _lv.Items.Add("unk_15")
        _lv.Items(16).SubItems.Add(unk_15)
        _lv.Items.Add("unk_16")
        _lv.Items(17).SubItems.Add(unk_16)
        _lv.Items.Add("unk_17")
        _lv.Items(18).SubItems.Add(unk_17)
        _lv.Items.Add("unk_18")
        _lv.Items(19).SubItems.Add(unk_18)
        _lv.Items.Add("unk_19")
        _lv.Items(20).SubItems.Add(unk_19)
        _lv.Items.Add("unk_20")
        _lv.Items(21).SubItems.Add(unk_20)

        _lv.Items.Add("ref")
        _lv.Items(22).SubItems.Add(ref)

    End Sub

    ''' <summary>
    ''' Changes only the in-memory field; the XML stays the same until Save runs. An unknown
    ''' property name matches no case and is ignored. A failed conversion, such as "abc" for
    ''' version, is caught and reported in a message box.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop

                Case "headname"
                    headname = _editValue
                Case "version"
                    version = _editValue
                Case "unk_1"
                    unk_1 = _editValue
                Case "unk_2"
                    unk_2 = _editValue
                Case "unk_3"
                    unk_3 = _editValue
                Case "unk_4"
                    unk_4 = _editValue
                Case "unk_4"
                    unk_4 = _editValue
                Case "unk_5"
                    unk_5 = _editValue
                Case "unk_6"
                    unk_6 = _editValue
                Case "unk_7"
                    unk_7 = _editValue

                Case "unk_8"
                    unk_8 = _editValue

                Case "unk_9"
                    unk_9 = _editValue

                Case "unk_10"
                    unk_10 = _editValue

                Case "unk_11"
                    unk_11 = _editValue

                Case "unk_12"
                    unk_12 = _editValue
                Case "unk_13"
                    unk_13 = _editValue
                Case "unk_14"
                    unk_14 = _editValue
                Case "unk_15"
                    unk_15 = _editValue
                Case "unk_16"
                    unk_16 = _editValue
                Case "unk_17"
                    unk_17 = _editValue
                Case "unk_18"
                    unk_18 = _editValue
                Case "unk_19"
                    unk_19 = _editValue
                Case "unk_20"
                    unk_20 = _editValue

                Case "ref"
                    ref = _editValue

            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String

    End Function

    ''' <summary>
    ''' Writes every field back into its existing element and ref into the attribute set up by init.
    ''' Each child is saved too.
    ''' </summary>
    Public Sub Save()
        Dim curNodeItem As Xml.XmlNode
        curNodeItem = xmlnode.SelectSingleNode("headname")
        utils.SetValue(curNodeItem, headname)

        curNodeItem = xmlnode.SelectSingleNode("version")
        utils.SetValue(curNodeItem, version)

        curNodeItem = xmlnode.SelectSingleNode("unk_1")
        utils.SetValue(curNodeItem, unk_1)

        curNodeItem = xmlnode.SelectSingleNode("unk_2")
        utils.SetValue(curNodeItem, unk_2)
        curNodeItem = xmlnode.SelectSingleNode("unk_3")
        utils.SetValue(curNodeItem, unk_3)
        curNodeItem = xmlnode.SelectSingleNode("unk_4")
        utils.SetValue(curNodeItem, unk_4)
        curNodeItem = xmlnode.SelectSingleNode("unk_5")
        utils.SetValue(curNodeItem, unk_5)
        curNodeItem = xmlnode.SelectSingleNode("unk_6")
        utils.SetValue(curNodeItem, unk_6)
        curNodeItem = xmlnode.SelectSingleNode("unk_7")
        utils.SetValue(curNodeItem, unk_7)

        curNodeItem = xmlnode.SelectSingleNode("unk_8")
        utils.SetValue(curNodeItem, unk_8)

        curNodeItem = xmlnode.SelectSingleNode("unk_9")
        utils.SetValue(curNodeItem, unk_9)

        curNodeItem = xmlnode.SelectSingleNode("unk_10")
        utils.SetValue(curNodeItem, unk_10)

        curNodeItem = xmlnode.SelectSingleNode("unk_11")
        utils.SetValue(curNodeItem, unk_11)

        curNodeItem = xmlnode.SelectSingleNode("unk_12")
        utils.SetValue(curNodeItem, unk_12)
        curNodeItem = xmlnode.SelectSingleNode("unk_13")
        utils.SetValue(curNodeItem, unk_13)
        curNodeItem = xmlnode.SelectSingleNode("unk_14")
        utils.SetValue(curNodeItem, unk_14)
        curNodeItem = xmlnode.SelectSingleNode("unk_15")
        utils.SetValue(curNodeItem, unk_15)
        curNodeItem = xmlnode.SelectSingleNode("unk_16")
        utils.SetValue(curNodeItem, unk_16)
        curNodeItem = xmlnode.SelectSingleNode("unk_17")
        utils.SetValue(curNodeItem, unk_17)
        curNodeItem = xmlnode.SelectSingleNode("unk_18")
        utils.SetValue(curNodeItem, unk_18)
        curNodeItem = xmlnode.SelectSingleNode("unk_19")
        utils.SetValue(curNodeItem, unk_19)
        curNodeItem = xmlnode.SelectSingleNode("unk_20")
        utils.SetValue(curNodeItem, unk_20)

        ' Children are saved before ref is written. Each child writes into its own element, so the
        ' order does not change what this element gets.
        For i As Integer = 0 To childcnt - 1
            children(i).Save()
        Next
        ' xmlRef was set by init or SetRefToZero, so this updates the attribute in place.
        xmlRef.Value = ref
    End Sub

    ''' <summary>
    ''' Only the first child gets geometry; the other children are not used here.
    ''' </summary>
    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If
    End Sub

    ''' <summary>
    ''' Renders only the first child, the same one CreateGeometry prepared.
    ''' </summary>
    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        If childcnt > 0 Then
            children(0).Render(device)
        End If
    End Sub
    ''' <summary>
    ''' The radius comes from the first child alone.
    ''' </summary>
    Public Function GetRadius()
        If childcnt > 0 Then
            Return children(0).GetRadius()
        End If
    End Function

    ''' <summary>
    ''' This node swaps places with its previous sibling, which is moved after this node.
    ''' </summary>
    Public Sub MoveUp()
        Dim prevNode As Xml.XmlNode

        ' Only the XML order changes. The parent object's children array and the tree view keep
        ' their old order.
        prevNode = xmlnode.PreviousSibling
        If Not prevNode Is Nothing Then
            ' Inserting a node that is already in the document moves it. With siblings A, B, C and
            ' this node B, A moves after B, giving B, A, C.
            xmlnode.ParentNode.InsertAfter(prevNode, xmlnode)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of MoveUp. The next sibling is moved before this node.
    ''' </summary>
    Public Sub MoveDn()
        Dim nextNode As Xml.XmlNode

        ' With siblings A, B, C and this node B, C is moved before B, giving A, C, B.
        nextNode = xmlnode.NextSibling
        If Not nextNode Is Nothing Then
            xmlnode.ParentNode.InsertBefore(nextNode, xmlnode)
        End If
    End Sub

    ''' <summary>
    ''' Only tree nodes whose Tag is a LinkDesc can be pasted here, which matches the single case
    ''' Paste handles.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As Windows.Forms.TreeNode) As Boolean
        If TypeOf _pasteNode.Tag Is LinkDesc Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Appends a deep copy of the pasted object's XML to this node's "children" or "child" element
    ''' (a "child" element, which the compiler reads, is created if neither exists) and wraps
    ''' it in a new LinkDesc. LoadTreeView must have run first, because the new entry is added under
    ''' curNode.
    ''' </summary>
    Public Sub Paste(ByVal _paste As Windows.Forms.TreeNode, ByVal _parent As Windows.Forms.TreeNode)
        Dim obj As Object

        obj = _paste.Tag

        Dim pastexmlnode As Xml.XmlNode
        Dim thisNode As Xml.XmlNode

        pastexmlnode = obj.GetxmlNode
        If Not pastexmlnode Is Nothing Then
            ' The pasted object's own element stays where it is; only the copy is appended here.
            thisNode = pastexmlnode.Clone
            Dim childxmlnode As Xml.XmlNode
            childxmlnode = xmlnode.SelectSingleNode("children")
            If childxmlnode Is Nothing Then childxmlnode = xmlnode.SelectSingleNode("child")
            If childxmlnode Is Nothing Then childxmlnode = xmlnode.AppendChild(xmlnode.OwnerDocument.CreateElement("child"))
            childxmlnode.AppendChild(thisNode)

            ' Grows the child array the same way init does, one slot per new child.
            childcnt = childcnt + 1
            ReDim Preserve children(childcnt - 1)
            ' Only LinkDescriptor is wrapped, in line with what CanPaste accepts.
            Select Case thisNode.LocalName
                Case "LinkDescriptor"
                    children(childcnt - 1) = New LinkDesc(thisNode)

            End Select
            ' Save writes every field and ref of this node and saves every child, including the
            ' newly appended one.
            Save()
            children(childcnt - 1).LoadTreeView(curNode)
        End If
    End Sub

    ''' <summary>
    ''' Passes this element, the child array, the count and the tree node to utils.AddChild. How
    ''' they change depends on that helper.
    ''' </summary>
    Public Sub newChild(ByVal _child As Object)
        utils.AddChild(xmlnode, children, childcnt, _child, curNode)
    End Sub

    Public Sub Del()
        ' Removes only the XML element. This object and its tree node are left as they are.
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub

    ''' <summary>
    ''' Forwards the flag to every child in array order.
    ''' </summary>
    Public Sub LinkRefresh(ByVal _load As Boolean)

        Dim cnt As Integer
        For cnt = 0 To childcnt - 1
            children(cnt).LinkRefresh(_load)
        Next
    End Sub


    Public Sub SetRefToZero()
        ' Looks up the attribute again, in the same way init does. In the Else branch only the ref
        ' field is cleared, and the attribute keeps its old text until Save copies ref into it.
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")

            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
        Dim cnt As Integer
        ' Clears ref across the whole subtree, one child at a time.
        For cnt = 0 To childcnt - 1
            children(cnt).SetRefToZero()
        Next
    End Sub

End Class
