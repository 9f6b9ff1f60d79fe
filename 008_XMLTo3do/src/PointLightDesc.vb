''' <summary>
''' Wraps one point-light element of an XML scene description. It builds descriptor objects from the
''' element's child elements and keeps them in step with the XML. init reads or creates the ref
''' attribute and turns each recognised child element into the matching descriptor object.
''' LoadTreeView must run before Paste or newChild, because it sets the tree node they attach to.
''' Save pushes edited ref values back into the XML depth first, and ref reset and link refresh also
''' walk every child, while geometry, rendering and radius come from the first child only.
''' </summary>
Public Class PointLightDesc

    Private xmlnode As Xml.XmlNode
    Private headname As String
    Private version As Integer
    ''' <summary>
    ''' Number of filled slots in children; every loop runs 0 to childcnt - 1, so it must match the
    ''' array's length.
    ''' </summary>
    Private childcnt As Integer
    ''' <summary>
    ''' Descriptor objects built from child elements. Calls on them are late-bound, so each entry
    ''' must expose every method called on it here.
    ''' </summary>
    Private children As Object()
    ''' <summary>
    ''' Tree node created by LoadTreeView; Paste and newChild attach new children under it, so it is
    ''' Nothing until LoadTreeView has run.
    ''' </summary>
    Private curNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Working copy of the ref attribute; edits land here and reach the XML only when Save copies
    ''' it into xmlRef.
    ''' </summary>
    Private ref As String
    Private xmlRef As System.Xml.XmlAttribute

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        init(_xmlNode)
    End Sub

    Public Sub init(ByVal _xmlnode As System.Xml.XmlNode)
        xmlnode = _xmlnode

        'handle ref
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        ' Creating the missing attribute leaves xmlRef set after init, which Save and SetRefToZero
        ' rely on.
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        ' Ok, should be the "children" tag, but we cant be certain
        Dim kids As Xml.XmlNode
        ' "children" is tried first and "child" only as a fallback; with neither present the node
        ' gets no children and childcnt stays 0.
        kids = xmlnode.SelectSingleNode("children")
        If kids Is Nothing Then
            kids = xmlnode.SelectSingleNode("child")
        End If
        If Not kids Is Nothing Then
            ' Ok, process the children
            Dim childNode As Xml.XmlNode
            childNode = kids.FirstChild
            Dim tagname As String
            While Not childNode Is Nothing
                ' Every sibling gets a slot first, text and comment nodes included. The array grows
                ' by one slot per sibling.
                childcnt = childcnt + 1
                ReDim Preserve children(childcnt - 1)
                tagname = childNode.LocalName
                ' Each tag maps to one descriptor class; a nested "PointLightingDescriptor" builds
                ' another PointLightDesc, so init recurses through the whole subtree.
                If tagname = "ShapeDescriptor" Then
                    children(childcnt - 1) = New ShapeDesc(childNode)
                ElseIf tagname = "StateSwitchDescriptor" Then
                    children(childcnt - 1) = New StateSwitchDesc(childNode)
                ElseIf tagname = "LodSwitchDescriptor" Then
                    children(childcnt - 1) = New LodSwitchDesc(childNode)
                ElseIf tagname = "GroupDescriptor" Then
                    children(childcnt - 1) = New GroupDesc(childNode)
                ElseIf tagname = "EmptyDescriptor" Then
                    children(childcnt - 1) = New EmptyDesc(childNode)
                ElseIf tagname = "AnimatedTransformDescriptor" Then
                    children(childcnt - 1) = New AnimatedTransformDesc(childNode)
                ElseIf tagname = "TransformDescriptor" Then
                    children(childcnt - 1) = New TransformDesc(childNode)
                ElseIf tagname = "SelfLightingDescriptor" Then
                    children(childcnt - 1) = New SelfLightingDesc(childNode)
                ElseIf tagname = "PointLightingDescriptor" Then
                    children(childcnt - 1) = New PointLightDesc(childNode)
                ElseIf tagname = "PortalDescriptor" Then
                    children(childcnt - 1) = New PortalDesc(childNode)
                ElseIf tagname = "BillboardDescriptor" Then
                    children(childcnt - 1) = New BillBoardDesc(childNode)
                ElseIf tagname = "LinkDescriptor" Then
                    children(childcnt - 1) = New LinkDesc(childNode)
                End If
                ' A tag not listed above leaves this slot Nothing. The slot is then removed
                ' and does not count in childcnt.
                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    childcnt = childcnt - 1
                    ReDim Preserve children(childcnt - 1)
                End If
                childNode = childNode.NextSibling
            End While
        End If
    End Sub

    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)
        curNode = New System.Windows.Forms.TreeNode("PointLight")
        _parent.Nodes.Add(curNode)
        ' Tagging the tree node with this object lets tree handlers reach it again; CanPaste reads
        ' a pasted node's Tag the same way.
        curNode.Tag = Me
        'Children
        For i As Integer = 0 To childcnt - 1
            ' Each child adds its own subtree beneath the "PointLight" node, in array order.
            children(i).LoadTreeView(curNode)
        Next
    End Sub

    Public Function GetXmlNode()
        Return xmlnode
    End Function

    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        ' Writes to item 0, so the list view must be empty when this is called.
        _lv.Items.Add("ref")
        _lv.Items(0).SubItems.Add(ref)
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        'Catch any value errors
        Try
            Select Case _prop
                ' Only "ref" is handled; any other property name is ignored, and the text is
                ' stored as given.
                Case "ref"
                    ref = _editValue
            End Select
        Catch ex As System.Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try

    End Sub

    Public Function SetHint(ByVal _prop As String) As String

    End Function

    ''' <summary>
    ''' Writes this node's ref and saves each child.
    ''' </summary>
    Public Sub Save()
        ' Children are saved before this node's own attribute is written.
        For i As Integer = 0 To childcnt - 1
            children(i).Save()
        Next
        'Update the ref value
        xmlRef.Value = ref

    End Sub

    Public Sub CreateGeometry(ByVal Device As Microsoft.DirectX.Direct3D.Device)
        ' Only the first child gets geometry; with three children, children(1) and children(2) get
        ' none from here, and Render draws only children(0) as well.
        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        If childcnt > 0 Then
            children(0).Render(device)
        End If
    End Sub

    Public Function GetRadius()
        ' With no children no Return runs, so the function yields Nothing.
        If childcnt > 0 Then
            Return children(0).GetRadius()
        End If
    End Function

    Public Function CanPaste(ByVal _pasteNode As System.Windows.Forms.TreeNode) As Boolean
        ' We can only paste links here
        If TypeOf (_pasteNode.Tag) Is LinkDesc Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Paste(ByVal _paste As System.Windows.Forms.TreeNode, ByVal _parent As System.Windows.Forms.TreeNode)
        Dim xmln As System.Xml.XmlNode
        Dim newxmln As System.Xml.XmlNode
        ' Late-bound call on the pasted node's descriptor. Clone makes a deep copy, so the source
        ' element stays where it is.
        xmln = _paste.Tag.GetxmlNode()
        If Not xmln Is Nothing Then
            newxmln = xmln.Clone()
            Dim childxmln As System.Xml.XmlNode = xmlnode.SelectSingleNode("children")
            If childxmln Is Nothing Then
                childxmln = xmlnode.SelectSingleNode("child")
            End If
            ' The copy goes under the same "children" or "child" element that init reads, so a
            ' reload finds it at the end of the list.
            childxmln.AppendChild(newxmln)
            childcnt = childcnt + 1
            ReDim Preserve children(childcnt - 1)
            'Append to children
            Select Case newxmln.LocalName
                Case "LinkDescriptor"
                    children(childcnt - 1) = New LinkDesc(newxmln)
            End Select
            ' Save runs before the tree node is added, writing every ref in this subtree back to
            ' the XML.
            Save()
            children(childcnt - 1).LoadTreeView(curNode)
        End If
    End Sub

    Public Sub newChild(ByVal _child As Object)
        ' Hands the XML node, child array, count and tree node to the shared helper that adds the
        ' new child.
        utils.AddChild(xmlnode, children, childcnt, _child, curNode)
    End Sub

    Public Sub Del()
        ' Only the XML element is detached; this method does not touch the tree node or any child
        ' array.
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub

    Public Sub MoveUp()
        ' The Boolean flag is the only difference between MoveUp and MoveDn.
        utils.MoveNode(xmlnode, True)
    End Sub

    Public Sub MoveDn()
        utils.MoveNode(xmlnode, False)
    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)
        For i As Integer = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next
    End Sub

    Public Sub SetRefToZero()
        'handle ref
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ' The existing attribute is not changed here; it becomes "0" only when Save copies ref
            ' into it.
            ref = "0"
        End If
        ' The reset cascades through the whole subtree.
        For i As Integer = 0 To childcnt - 1
            children(i).SetRefToZero()
        Next
    End Sub
End Class
