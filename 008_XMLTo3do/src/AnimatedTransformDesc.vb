' Wraps one XML element as an editable scene node with translation, rotation and other scalar
' fields, plus a list of typed child wrappers. init reads the fields and a ref attribute from the
' element's child elements, then builds a wrapper object for each element under "children" (or
' "child") by recursion. LoadTreeView and LoadListView show the node in the UI, UpdateProp edits
' the cached values, and Save writes them back into the same elements before saving the children.
' Render and CreateGeometry use only the first child, which Render draws under this node's
' translation and rotation. All methods share xmlnode, children and childcnt, so init (run by the
' constructor) must come before any other call.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class AnimatedTransformDesc

    ''' <summary>
    ''' The element this object mirrors: init reads from it, Save writes into it, and Del detaches
    ''' it from its parent.
    ''' </summary>
    Dim xmlnode As Xml.XmlNode
    Dim headname As String
    Dim version, unk_1, unk_2 As Integer
    Dim unk_3, unk_4, unk_5, unk_6 As Integer
    Dim unk_7, unk_8, unk_9, unk_10 As Integer
    Dim unk_11, unk_12, unk_13, unk_14, unk_15 As Integer
    ''' <summary>
    ''' Render uses these as the translation offsets.
    ''' </summary>
    Dim trans_x, trans_y, trans_z As Double
    ''' <summary>
    ''' Render passes these to Matrix.RotationYawPitchRoll, which takes radians.
    ''' </summary>
    Dim rot_x, rot_y, rot_z As Double
    ''' <summary>
    ''' Number of filled slots in children. The array can be one slot longer than this after init
    ''' skips an unrecognised node.
    ''' </summary>
    Dim childcnt As Integer
    ''' <summary>
    ''' Holds Object so that calls such as LoadTreeView, Render and save are late-bound against each
    ''' wrapper class.
    ''' </summary>
    Dim children() As Object
    ''' <summary>
    ''' Tree node made by LoadTreeView. It stays Nothing until that method runs, and newChild hands
    ''' it to utils.AddChild.
    ''' </summary>
    Dim curnode As TreeNode

    Dim ref As String
    ''' <summary>
    ''' Keeps the attribute object itself so Save can write ref back without looking it up again.
    ''' </summary>
    Dim xmlRef As Xml.XmlAttribute

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)

        init(_xmlNode)

    End Sub

    Public Sub init(ByVal _xmlnode As Xml.XmlNode)
        Dim curnode As Xml.XmlNode

        xmlnode = _xmlnode
        ' Makes sure a ref attribute exists. A missing one is created with "0", so Save always has
        ' an attribute to assign.
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If
        curnode = xmlnode.SelectSingleNode("headname")
        ' Without a headname element, init stops here: every field keeps its default and no
        ' children are loaded.
        If curnode Is Nothing Then
            Exit Sub
        End If
        headname = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("version")
        ' Each value from getvalue is converted to the field's declared type (Integer, Double or
        ' String) on assignment.
        version = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_1")
        unk_1 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_2")
        unk_2 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_3")
        unk_3 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_4")
        unk_4 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_5")
        unk_5 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_6")
        unk_6 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_7")
        unk_7 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_8")
        unk_8 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_9")
        unk_9 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_10")
        unk_10 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_11")
        unk_11 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_12")
        unk_12 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_13")
        unk_13 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_14")
        unk_14 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("unk_15")
        unk_15 = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("trans_x")
        trans_x = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("trans_y")
        trans_y = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("trans_z")
        trans_z = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("rot_x")
        rot_x = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("rot_y")
        rot_y = getvalue(curnode)
        curnode = xmlnode.SelectSingleNode("rot_z")
        rot_z = getvalue(curnode)

        ' A "children" container takes priority. "child" is read only when "children" is absent,
        ' and never both.
        curnode = xmlnode.SelectSingleNode("children")
        If curnode Is Nothing Then
            curnode = xmlnode.SelectSingleNode("child")
        End If

        If curnode Is Nothing Then
            Exit Sub
        End If

        Dim curchildnode As Xml.XmlNode
        curchildnode = curnode.FirstChild
        ' Walks the direct child nodes in document order, so children() keeps the XML order that
        ' MoveUp and MoveDn change.
        While Not curchildnode Is Nothing
            childcnt = childcnt + 1
            ' Grows the array by one slot for each sibling before its type is known.
            ReDim Preserve children(childcnt - 1)
            Select Case curchildnode.LocalName
                Case "ShapeDescriptor"
                    children(childcnt - 1) = New ShapeDesc(curchildnode)
                Case "StateSwitchDescriptor"
                    children(childcnt - 1) = New StateSwitchDesc(curchildnode)
                Case "LodSwitchDescriptor"
                    children(childcnt - 1) = New LodSwitchDesc(curchildnode)
                Case "GroupDescriptor"
                    children(childcnt - 1) = New GroupDesc(curchildnode)
                Case "EmptyDescriptor"
                    children(childcnt - 1) = New EmptyDesc(curchildnode)
                Case "AnimatedTransformDescriptor"
                    children(childcnt - 1) = New AnimatedTransformDesc(curchildnode)
                Case "TransformDescriptor"
                    children(childcnt - 1) = New TransformDesc(curchildnode)
                Case "SelfLightingDescriptor"
                    children(childcnt - 1) = New SelfLightingDesc(curchildnode)
                Case "PointLightingDescriptor"
                    children(childcnt - 1) = New PointLightDesc(curchildnode)
                Case "PortalDescriptor"
                    children(childcnt - 1) = New PortalDesc(curchildnode)
                Case "BillboardDescriptor"
                    children(childcnt - 1) = New BillBoardDesc(curchildnode)
                Case "RegionMorphVertexListDescriptor"
                    children(childcnt - 1) = New RegionMorphDesc(curchildnode)
                Case "LinkDescriptor"
                    children(childcnt - 1) = New LinkDesc(curchildnode)

            End Select
            ' An unrecognised LocalName leaves the slot Nothing. Decrementing childcnt lets the
            ' next sibling reuse that slot. Example: element A, a comment node, then element B.
            ' After A, childcnt is 1. The comment raises it to 2, gets no wrapper and drops it
            ' back to 1. B then raises it to 2 again and fills index 1.
            If children(childcnt - 1) Is Nothing Then
                MsgBox("Error child not processed")
                childcnt = childcnt - 1
            End If

            curchildnode = curchildnode.NextSibling
        End While


    End Sub

    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        Dim i As Integer

        ' Tag points back to this object so UI handlers can reach it from the selected tree node.
        ' Children then attach beneath it recursively.
        curnode = New TreeNode("AnimatedTransform")
        _parent.Nodes.Add(curnode)
        curnode.Tag = Me
        For i = 0 To childcnt - 1
            children(i).LoadTreeView(curnode)
        Next

    End Sub

    ''' <summary>
    ''' Returns the wrapped element as Object, since the function declares no type.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlnode
    End Function

    ''' <summary>
    ''' Rows are added in a fixed order and their SubItems are reached by absolute index 0 to 23.
    ''' The list view must therefore be empty on entry, or the indices would hit earlier rows.
    ''' Numeric fields are turned into text implicitly.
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
        _lv.Items.Add("trans_x")
        _lv.Items(17).SubItems.Add(trans_x)
        _lv.Items.Add("trans_y")
        _lv.Items(18).SubItems.Add(trans_y)
        _lv.Items.Add("trans_z")
        _lv.Items(19).SubItems.Add(trans_z)
        _lv.Items.Add("rot_x")
        _lv.Items(20).SubItems.Add(rot_x)
        _lv.Items.Add("rot_y")
        _lv.Items(21).SubItems.Add(rot_y)
        _lv.Items.Add("rot_z")
        _lv.Items(22).SubItems.Add(rot_z)
        _lv.Items.Add("ref")
        _lv.Items(23).SubItems.Add(ref)

    End Sub

    ''' <summary>
    ''' Converts the edited text to the field's type. Text that can't be converted (for example
    ''' "abc" for version) throws, and the handler below reports it while the field keeps its old
    ''' value. Changes stay in memory until Save. Property names that match no case are ignored.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "ref"
                    ref = _editValue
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
                Case "trans_x"
                    trans_x = _editValue
                Case "trans_y"
                    trans_y = _editValue
                Case "trans_y"
                    trans_y = _editValue
                Case "trans_z"
                    trans_z = _editValue
                Case "rot_x"
                    rot_x = _editValue
                Case "rot_y"
                    rot_y = _editValue
                Case "rot_z"
                    rot_z = _editValue
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String

    End Function

    ''' <summary>
    ''' Writes each cached field into the same child element init read it from, then saves every
    ''' child, then updates the ref attribute.
    ''' </summary>
    Public Sub Save()
        Dim curnode As Xml.XmlNode
        Dim i As Integer


        curnode = xmlnode.SelectSingleNode("headname")
        setvalue(curnode, headname)
        curnode = xmlnode.SelectSingleNode("version")
        setvalue(curnode, version)
        curnode = xmlnode.SelectSingleNode("unk_1")
        setvalue(curnode, unk_1)
        curnode = xmlnode.SelectSingleNode("unk_2")
        setvalue(curnode, unk_2)
        curnode = xmlnode.SelectSingleNode("unk_3")
        setvalue(curnode, unk_3)
        curnode = xmlnode.SelectSingleNode("unk_4")
        setvalue(curnode, unk_4)
        curnode = xmlnode.SelectSingleNode("unk_5")
        setvalue(curnode, unk_5)
        curnode = xmlnode.SelectSingleNode("unk_6")
        setvalue(curnode, unk_6)
        curnode = xmlnode.SelectSingleNode("unk_7")
        setvalue(curnode, unk_7)
        curnode = xmlnode.SelectSingleNode("unk_8")
        setvalue(curnode, unk_8)
        curnode = xmlnode.SelectSingleNode("unk_9")
        setvalue(curnode, unk_9)
        curnode = xmlnode.SelectSingleNode("unk_10")
        setvalue(curnode, unk_10)
        curnode = xmlnode.SelectSingleNode("unk_11")
        setvalue(curnode, unk_11)
        curnode = xmlnode.SelectSingleNode("unk_12")
        setvalue(curnode, unk_12)
        curnode = xmlnode.SelectSingleNode("unk_13")
        setvalue(curnode, unk_13)
        curnode = xmlnode.SelectSingleNode("unk_14")
        setvalue(curnode, unk_14)
        curnode = xmlnode.SelectSingleNode("unk_15")
        setvalue(curnode, unk_15)
        curnode = xmlnode.SelectSingleNode("trans_x")
        setvalue(curnode, trans_x)
        curnode = xmlnode.SelectSingleNode("trans_y")
        setvalue(curnode, trans_y)
        curnode = xmlnode.SelectSingleNode("trans_z")
        setvalue(curnode, trans_z)
        curnode = xmlnode.SelectSingleNode("rot_x")
        setvalue(curnode, rot_x)
        curnode = xmlnode.SelectSingleNode("rot_y")
        setvalue(curnode, rot_y)
        curnode = xmlnode.SelectSingleNode("rot_z")
        setvalue(curnode, rot_z)

        ' Each child writes into its own element, so the order relative to this node's fields
        ' doesn't matter.
        For i = 0 To childcnt - 1
            children(i).save()
        Next

        xmlRef.Value = ref

    End Sub

    ''' <summary>
    ''' Only the first child gets geometry. Render also draws only that child.
    ''' </summary>
    Public Sub CreateGeometry(ByVal Device As Device)

        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If

    End Sub

    Public Sub Render(ByVal device As Device)
        Dim curworld As Matrix
        Dim tmworld As Matrix
        Dim matworld As Object

        ' The current world matrix is kept so it can be restored after the child is drawn. Without
        ' that, nodes drawn later would inherit this node's offset and rotation.
        curworld = device.Transform.World
        tmworld = Matrix.Translation(trans_x, trans_y, trans_z)
        ' Yaw comes from rot_y, pitch from rot_x and roll from rot_z, i.e. rotations about the Y,
        ' X and Z axes.
        matworld = Matrix.RotationYawPitchRoll(rot_y, rot_x, rot_z)


        If childcnt > 0 Then
            ' Both matrices are folded into the existing world transform, so the child's offset
            ' and rotation are relative to whatever its ancestors already applied.
            device.MultiplyTransform(TransformType.World, tmworld)
            device.MultiplyTransform(TransformType.World, matworld)


            children(0).Render(device)
            ' Restored only inside this branch. When there are no children, the world transform
            ' was never changed.
            device.Transform.World = curworld
        End If

    End Sub

    ''' <summary>
    ''' Takes the radius of the first child. With no children the function returns Nothing, the
    ''' default for an untyped Function.
    ''' </summary>
    Public Function GetRadius()

        If childcnt > 0 Then
            Return children(0).GetRadius
        End If
    End Function

    ''' <summary>
    ''' This swaps places with the previous sibling by moving it after this element. Only the XML
    ''' order changes; the tree and the parent's children array are not touched. On the first
    ''' sibling nothing happens.
    ''' </summary>
    Public Sub MoveUp()
        Dim prevxmlnode As Xml.XmlNode = xmlnode.PreviousSibling
        If prevxmlnode Is Nothing Then Exit Sub
        xmlnode.ParentNode.InsertAfter(prevxmlnode, xmlnode)

    End Sub

    ''' <summary>
    ''' This mirrors MoveUp: the next sibling is moved before this element.
    ''' </summary>
    Public Sub MoveDn()
        Dim nextxmlnode As Xml.XmlNode = xmlnode.NextSibling

        If nextxmlnode Is Nothing Then Exit Sub
        xmlnode.ParentNode.InsertBefore(nextxmlnode, xmlnode)

    End Sub

    ''' <summary>
    ''' Reports that nothing can be pasted onto this node.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean

        CanPaste = False

    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)


    End Sub

    ''' <summary>
    ''' The shared helper receives this node's element, child array, count and tree node, so all
    ''' four stay in step.
    ''' </summary>
    Public Sub newChild(ByVal _child As Object)
        utils.AddChild(xmlnode, children, childcnt, _child, curnode)
    End Sub

    ''' <summary>
    ''' Only the XML element is removed. This object, its tree node and the parent's children array
    ''' are left as they are.
    ''' </summary>
    Public Sub Del()

        xmlnode.ParentNode.RemoveChild(xmlnode)

    End Sub

    ''' <summary>
    ''' Passes the flag down to every child. This node holds no link state of its own.
    ''' </summary>
    Public Sub LinkRefresh(ByVal _load As Boolean)
        Dim i As Integer

        For i = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next

    End Sub


    ''' <summary>
    ''' Resets ref to "0" here and in every descendant. A missing attribute is created with "0" at
    ''' once. An existing attribute keeps its old XML value until the next Save writes ref into it.
    ''' </summary>
    Public Sub SetRefToZero()
        Dim i As Integer

        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
        For i = 0 To childcnt - 1
            children(i).SetRefToZero()
        Next
    End Sub
End Class
