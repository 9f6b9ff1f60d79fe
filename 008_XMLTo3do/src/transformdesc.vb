''' <summary>
''' TransformDesc wraps one transform element of an XML model tree and mirrors its fields in memory.
''' The constructor runs init, which reads the fields and builds a late-bound descriptor object for
''' each known child element, recursing through the whole subtree. The UI then calls LoadTreeView
''' and LoadListView to show the node, and UpdateProp to change a field in memory; Save writes the
''' fields back into the XML. CreateGeometry, Render and GetRadius pass DirectX work on to the first
''' child only, and Render applies this node's translation and rotation first. LoadTreeView must run
''' before Paste or newChild, because both attach new tree nodes under curNode, which LoadTreeView
''' sets.
''' </summary>
Public Class TransformDesc
    Dim xmlnode As Xml.XmlNode
    Dim headname As String
    Dim version As Integer
    Dim unk_1 As Integer
    Dim unk_2 As Integer
    Dim unk_3 As Integer
    Dim unk_4 As Integer
    Dim unk_5 As Integer
    Dim unk_6 As Integer
    Dim unk_7 As Integer
    Dim unk_8 As Integer
    Dim unk_9 As Integer
    Dim unk_10 As Integer
    Dim unk_11 As Integer
    Dim unk_12 As Integer
    Dim unk_13 As Integer
    Dim unk_14 As Integer
    Dim trans_x As Double
    Dim trans_y As Double
    Dim trans_z As Double
    Dim rot_x As Double
    Dim rot_y As Double
    Dim rot_z As Double
    ''' <summary>
    ''' Set to True only at the end of init, so a node without a headname element stays invalid, and
    ''' most public methods then return at once.
    ''' </summary>
    Dim valid As Boolean = False
    ''' <summary>
    ''' Number of filled slots in children. Every loop over the children stops at childcnt - 1, not
    ''' at the array bound.
    ''' </summary>
    Dim childcnt As Integer
    ''' <summary>
    ''' Elements are typed Object, so calls such as LoadTreeView, Save and Render on them are
    ''' resolved late, at run time.
    ''' </summary>
    Dim children() As Object
    ''' <summary>
    ''' Set by LoadTreeView. Paste and newChild hang new tree nodes under it, so it is Nothing until
    ''' the tree has been loaded.
    ''' </summary>
    Dim curNode As TreeNode
   
    Dim ref As String

    ''' <summary>
    ''' Kept so that Save can write ref back into the same attribute without looking it up again.
    ''' </summary>
    Dim xmlRef As Xml.XmlAttribute

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        init(_xmlNode)
    End Sub

    Public Sub init(ByVal _xmlnode As Xml.XmlNode)
        Dim valueNode As Xml.XmlNode
        Dim attrnode As Xml.XmlAttribute
        Dim childnode As Xml.XmlNode
        xmlnode = _xmlnode

        ' Makes sure the element has a ref attribute, creating one with the value "0" if needed.
        ' This changes the XML document even when the node later turns out invalid, and it leaves
        ' xmlRef set for Save.
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        valueNode = xmlnode.SelectSingleNode("headname")
        ' Returning here leaves valid False and childcnt 0, so child elements are never parsed for
        ' such a node.
        If valueNode Is Nothing Then Return
        headname = GetValue(valueNode)

        valueNode = xmlnode.SelectSingleNode("version")
        version = GetValue(valueNode)

        valueNode = xmlnode.SelectSingleNode("unk_1")
        unk_1 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_2")
        unk_2 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_3")
        unk_3 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_4")
        unk_4 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_5")
        unk_5 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_6")
        unk_6 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_7")
        unk_7 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_8")
        unk_8 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_9")
        unk_9 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_10")
        unk_10 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_11")
        unk_11 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_12")
        unk_12 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_13")
        unk_13 = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("unk_14")
        unk_14 = GetValue(valueNode)

        valueNode = xmlnode.SelectSingleNode("trans_x")
        trans_x = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("trans_y")
        trans_y = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("trans_z")
        trans_z = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("rot_x")
        rot_x = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("rot_y")
        rot_y = GetValue(valueNode)
        valueNode = xmlnode.SelectSingleNode("rot_z")
        rot_z = GetValue(valueNode)

        valueNode = xmlnode.SelectSingleNode("children")
        ' The container may be named children or child. Paste looks for both.
        If valueNode Is Nothing Then valueNode = xmlnode.SelectSingleNode("child")
        If Not (valueNode Is Nothing) Then
            childnode = valueNode.FirstChild
            ' Walks the container's direct children in document order, growing the array one slot
            ' at a time.
            While Not (childnode Is Nothing)
                childcnt = childcnt + 1
                ReDim Preserve children(childcnt - 1)
                Select Case childnode.LocalName
                    Case "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(childnode)
                    Case "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(childnode)
                    Case "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(childnode)
                    Case "GroupDescriptor"
                        children(childcnt - 1) = New GroupDesc(childnode)
                    Case "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(childnode)
                    Case "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(childnode)
                    Case "TransformDescriptor"
                        ' A nested transform runs its own init here, so building the root builds
                        ' the whole subtree.
                        children(childcnt - 1) = New TransformDesc(childnode)
                    Case "SelfLightingDescriptor"
                        children(childcnt - 1) = New SelfLightingDesc(childnode)
                    Case "PointLightingDescriptor"
                        children(childcnt - 1) = New PointLightDesc(childnode)
                    Case "PortalDescriptor"
                        children(childcnt - 1) = New PortalDesc(childnode)
                    Case "BillboardDescriptor"
                        children(childcnt - 1) = New BillBoardDesc(childnode)
                    Case "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(childnode)
                End Select
                ' A node whose name is not listed above is not counted, so its slot is reused.
                ' The loop still goes on to the next sibling.
                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    childcnt = childcnt - 1
                End If

                childnode = childnode.NextSibling
            End While
        End If
        valid = True
    End Sub

    ''' <summary>
    ''' The Tag points back to this object, so a selected tree node can be mapped to its descriptor,
    ''' as CanPaste does with a tag.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        If Not (valid) Then Return
        Dim i As Integer
        curNode = New TreeNode("Transform")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me
        For i = 0 To childcnt - 1
            children(i).LoadTreeView(curNode)
        Next
    End Sub
    ''' <summary>
    ''' Rows are addressed by fixed indices 0 to 22, so the list view must be empty on entry. The
    ''' first-column texts are the same names that UpdateProp matches on.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        If Not (valid) Then Return
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)
        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(CStr(version))
        _lv.Items.Add("unk_1")
        _lv.Items(2).SubItems.Add(CStr(unk_1))
        _lv.Items.Add("unk_2")
        _lv.Items(3).SubItems.Add(CStr(unk_2))
        _lv.Items.Add("unk_3")
        _lv.Items(4).SubItems.Add(CStr((unk_3)))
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
        _lv.Items.Add("unk_9")
        _lv.Items(10).SubItems.Add(CStr(unk_9))
        _lv.Items.Add("unk_10")
        _lv.Items(11).SubItems.Add(CStr(unk_10))
        _lv.Items.Add("unk_11")
        _lv.Items(12).SubItems.Add(CStr(unk_11))
        _lv.Items.Add("unk_12")
        _lv.Items(13).SubItems.Add(CStr(unk_12))
        _lv.Items.Add("unk_13")
        _lv.Items(14).SubItems.Add(CStr(unk_13))
        _lv.Items.Add("unk_14")
        _lv.Items(15).SubItems.Add(CStr(unk_14))
        _lv.Items.Add("trans_x")
        _lv.Items(16).SubItems.Add(CStr(trans_x))
        _lv.Items.Add("trans_y")
        _lv.Items(17).SubItems.Add(CStr(trans_y))
        _lv.Items.Add("trans_z")
        _lv.Items(18).SubItems.Add(CStr(trans_z))
        _lv.Items.Add("rot_x")
        _lv.Items(19).SubItems.Add(CStr(rot_x))
        _lv.Items.Add("rot_y")
        _lv.Items(20).SubItems.Add(CStr(rot_y))
        _lv.Items.Add("rot_z")
        _lv.Items(21).SubItems.Add(CStr(rot_z))
        _lv.Items.Add("ref")
        _lv.Items(22).SubItems.Add(ref)

    End Sub
    ''' <summary>
    ''' Changes only the in-memory field; the XML changes when Save runs. A name that matches no
    ''' case is ignored.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        If Not (valid) Then Return
        ' CInt or CDbl throws on text that is not numeric or is out of range; the catch shows a
        ' message and the field keeps its old value. CInt rounds to even, so "12.5" gives 12 and
        ' "13.5" gives 14.
        Try

            Select Case _prop
                Case "ref"
                    ref = _editValue
                Case "headname"
                    headname = _editValue

                Case "version"
                    version = CInt(_editValue)
                Case "unk_1"
                    unk_1 = CInt(_editValue)
                Case "unk_2"
                    unk_2 = CInt(_editValue)
                Case "unk_3"
                    unk_3 = CInt(_editValue)
                Case "unk_4"
                    unk_4 = CInt(_editValue)
                Case "unk_4"
                    unk_4 = CInt(_editValue)
                Case "unk_5"
                    unk_5 = CInt(_editValue)
                Case "unk_6"
                    unk_6 = CInt(_editValue)
                Case "unk_7"
                    unk_7 = CInt(_editValue)
                Case "unk_8"
                    unk_8 = CInt(_editValue)
                Case "unk_9"
                    unk_9 = CInt(_editValue)
                Case "unk_10"
                    unk_10 = CInt(_editValue)
                Case "unk_11"
                    unk_11 = CInt(_editValue)
                Case "unk_12"
                    unk_12 = CInt(_editValue)
                Case "unk_13"
                    unk_13 = CInt(_editValue)
                Case "unk_14"
                    unk_14 = CInt(_editValue)
                Case "trans_x"
                    trans_x = CDbl(_editValue)
                Case "trans_y"
                    trans_y = CDbl(_editValue)
                Case "trans_y"
                    trans_y = CDbl(_editValue)
                Case "trans_z"
                    trans_z = CDbl(_editValue)
                Case "rot_x"
                    rot_x = CDbl(_editValue)
                Case "rot_y"
                    rot_y = CDbl(_editValue)
                Case "rot_z"
                    rot_z = CDbl(_editValue)
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The result is always the prefix alone, for example "rot_x" gives "Hint rot_x: ".
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        SetHint = "Hint " & _prop & ": "
        Select Case _prop
            
        End Select
    End Function

    ''' <summary>
    ''' Pushes every field into the element of the same name through SetValue, then writes ref, then
    ''' saves every child in turn.
    ''' </summary>
    Public Sub Save()
        If Not (valid) Then Return
        Dim valueNode As Xml.XmlNode
        Dim i As Integer
        valueNode = xmlnode.SelectSingleNode("headname")
        SetValue(valueNode, headname)
        valueNode = xmlnode.SelectSingleNode("version")
        SetValue(valueNode, CStr(version))
        valueNode = xmlnode.SelectSingleNode("unk_1")
        SetValue(valueNode, CStr(unk_1))
        valueNode = xmlnode.SelectSingleNode("unk_2")
        SetValue(valueNode, CStr(unk_2))
        valueNode = xmlnode.SelectSingleNode("unk_3")
        SetValue(valueNode, CStr((unk_3)))
        valueNode = xmlnode.SelectSingleNode("unk_4")
        SetValue(valueNode, CStr(unk_4))
        valueNode = xmlnode.SelectSingleNode("unk_5")
        SetValue(valueNode, CStr(unk_5))
        valueNode = xmlnode.SelectSingleNode("unk_6")
        SetValue(valueNode, CStr(unk_6))
        valueNode = xmlnode.SelectSingleNode("unk_7")
        SetValue(valueNode, CStr(unk_7))
        valueNode = xmlnode.SelectSingleNode("unk_8")
        SetValue(valueNode, CStr(unk_8))
        valueNode = xmlnode.SelectSingleNode("unk_9")
        SetValue(valueNode, CStr(unk_9))
        valueNode = xmlnode.SelectSingleNode("unk_10")
        SetValue(valueNode, CStr(unk_10))
        valueNode = xmlnode.SelectSingleNode("unk_11")
        SetValue(valueNode, CStr(unk_11))
        valueNode = xmlnode.SelectSingleNode("unk_12")
        SetValue(valueNode, CStr(unk_12))
        valueNode = xmlnode.SelectSingleNode("unk_13")
        SetValue(valueNode, CStr(unk_13))
        valueNode = xmlnode.SelectSingleNode("unk_14")
        SetValue(valueNode, CStr(unk_14))
        valueNode = xmlnode.SelectSingleNode("trans_x")
        SetValue(valueNode, CStr(trans_x))
        valueNode = xmlnode.SelectSingleNode("trans_y")
        SetValue(valueNode, CStr(trans_y))
        valueNode = xmlnode.SelectSingleNode("trans_z")
        SetValue(valueNode, CStr(trans_z))
        valueNode = xmlnode.SelectSingleNode("rot_x")
        SetValue(valueNode, CStr(rot_x))
        valueNode = xmlnode.SelectSingleNode("rot_y")
        SetValue(valueNode, CStr(rot_y))
        valueNode = xmlnode.SelectSingleNode("rot_z")
        SetValue(valueNode, CStr(rot_z))

        ' xmlRef is set by init or SetRefToZero, so by this point it refers to an attribute on
        ' this element.
        xmlRef.Value = ref

        For i = 0 To childcnt - 1
            children(i).save()
        Next

    End Sub
    ''' <summary>
    ''' Returns the wrapped element itself. Paste calls this method on another descriptor to get a
    ''' template to clone.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlnode
    End Function

    ''' <summary>
    ''' Only the first child is used, in the same way as Render and GetRadius; any further children
    ''' get no geometry here.
    ''' </summary>
    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        If Not (valid) Then Return
        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other methods this does not check valid, but an invalid node has childcnt 0 and
    ''' so draws nothing.
    ''' </summary>
    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        Dim World As Microsoft.DirectX.Matrix
        Dim TRANSMAT As Microsoft.DirectX.Matrix
        Dim ROTMAT
        World = device.Transform.World
        TRANSMAT = Microsoft.DirectX.Matrix.Translation(trans_x, trans_y, trans_z)
        ' Yaw is rot_y (about Y), pitch is rot_x (about X) and roll is rot_z (about Z), in
        ' radians.
        ROTMAT = Microsoft.DirectX.Matrix.RotationYawPitchRoll(rot_y, rot_x, rot_z)
        If childcnt > 0 Then
            ' MultiplyTransform multiplies the given matrix in front of the current world matrix,
            ' so after both calls World becomes ROT * TRANS * old. A vertex is therefore rotated
            ' about the child's own origin, then moved by trans_x, trans_y, trans_z, then placed
            ' by the parent transforms.
            device.MultiplyTransform(Microsoft.DirectX.Direct3D.TransformType.World, TRANSMAT)
            device.MultiplyTransform(Microsoft.DirectX.Direct3D.TransformType.World, ROTMAT)
            children(0).Render(device)
            ' Restores the saved matrix so that siblings rendered later are not shifted by this
            ' node.
            device.Transform.World = World
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when the node is invalid or has no children.
    ''' </summary>
    Public Function GetRadius()
        If valid Then
            If childcnt > 0 Then
                Return children(0).GetRadius()
            End If
        End If
    End Function
    ''' <summary>
    ''' Only a tree node whose Tag is a LinkDesc can be pasted under a transform.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        If TypeOf _pasteNode.Tag Is LinkDesc Then
            Return True
        Else

            Return False
        End If
    End Function
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
        Dim obj As Object = _paste.Tag
        ' obj is late-bound; any tag object that has a GetXmlNode method works here.
        Dim xmlnode_template As Xml.XmlNode = obj.GetxmlNode()
        If Not (xmlnode_template Is Nothing) Then
            ' Clone copies the element together with its subtree. AppendChild below requires the
            ' copy to belong to the same XmlDocument as this element.
            Dim newNode As Xml.XmlNode = xmlnode_template.Clone()
            Dim tmpNode As Xml.XmlNode = xmlnode.SelectSingleNode("children")
            ' Uses the same container names as init, so the container element must already exist.
            If tmpNode Is Nothing Then tmpNode = xmlnode.SelectSingleNode("child")
            tmpNode.AppendChild(newNode)
            childcnt = childcnt + 1
            ReDim Preserve children(childcnt - 1)
            Select Case newNode.LocalName
                Case "LinkDescriptor"
                    children(childcnt - 1) = New LinkDesc(newNode)
            End Select
            ' Saves this node and every child, the new one included, before the new child is added
            ' to the tree under curNode.
            Save()
            children(childcnt - 1).LoadTreeView(curNode)

        End If
    End Sub

    ''' <summary>
    ''' Only the XML element is removed; the parent's children array and the tree view are not
    ''' touched here.
    ''' </summary>
    Public Sub Del()
        xmlnode.ParentNode.RemoveChild(xmlnode)

    End Sub

    Public Sub MoveUp()
        ' True is passed for a move up and False for a move down.
        utils.MoveNode(xmlnode, True)
    End Sub

    Public Sub MoveDn()
        utils.MoveNode(xmlnode, False)
    End Sub

    Public Sub newChild(ByVal _child As Object)
        ' Hands over the element, the child array, its count and the tree node, so that the new
        ' child can be attached in the XML, in memory and in the tree.
        utils.AddChild(xmlnode, children, childcnt, _child, curNode)
    End Sub
    ''' <summary>
    ''' Passes the flag down to every child.
    ''' </summary>
    Public Sub LinkRefresh(ByVal _load As Boolean)
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next
    End Sub

    ''' <summary>
    ''' Resets ref to "0" for this node and each descendant. An existing attribute is changed in
    ''' memory only and takes the new value when Save writes xmlRef.
    ''' </summary>
    Public Sub SetRefToZero()
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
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
