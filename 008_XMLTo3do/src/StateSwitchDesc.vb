' Wraps one StateSwitchDescriptor XML element as an editable object. init reads its named child
' elements into fields, turns each stateArray entry into a StateElem and each children entry into
' a descriptor object, and the tree and list view methods show these in the UI. Edits from
' UpdateProp change only the fields. Save later writes them back by walking the element's child
' elements in a fixed order, then saves each child and state. newChild, newState and Paste attach
' new tree nodes to curNode and StateNode, so LoadTreeView must have run before them. Geometry,
' rendering and radius come from the first child only.
Imports Microsoft.DirectX.Direct3D
Public Class StateSwitchDesc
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
    Dim unk_9 As Long
    Dim unk_10 As Long
    Dim statename As String
    Dim shared1 As String
    ''' <summary>
    ''' Grown by one slot per state with ReDim Preserve; statecnt is the number of valid entries.
    ''' </summary>
    Dim statearr() As Object
    Dim statecnt As Integer
    ''' <summary>
    ''' Number of used slots in children. After init skips an unrecognised last element, the array
    ''' can hold one trailing empty slot beyond this count.
    ''' </summary>
    Dim childcnt As Integer
    Dim children() As Object

    ''' <summary>
    ''' The element this object reads from and writes back to; Save, newChild, newState, Paste, Del
    ''' and the Move methods all act on it.
    ''' </summary>
    Dim xmlNode As Xml.XmlNode
    Dim curNode As TreeNode         ' referance to Node that is loaded in treeview
    Dim StateNode As TreeNode      ' referance state node
    ''' <summary>
    ''' ref holds the editable text, and xmlRef is the attribute on xmlNode that Save copies it
    ''' into.
    ''' </summary>
    Dim ref As String
    Dim xmlRef As Xml.XmlAttribute

    ''' <summary>
    ''' Builds a fresh descriptor from the template file beside the executable. If the file or its
    ''' root tag is missing, a message is shown and xmlNode stays Nothing.
    ''' </summary>
    Public Sub New(ByVal _parentDoc As Xml.XmlDocument)
        'Creates a new instance and thus loads from descriptor file.
        'Descriptor File should be under the name of StateSwitchDescriptor.dtf
        If IO.File.Exists(Application.StartupPath & "\StateSwitchDescriptor.dtf") Then
            Dim doc As New Xml.XmlDocument
            Dim node As Xml.XmlNode
            doc.Load(Application.StartupPath & "\StateSwitchDescriptor.dtf")
            node = doc.DocumentElement
            If node.LocalName = "StateSwitchDescriptor" Then
                Dim xmlnode2 As Xml.XmlNode
                xmlnode2 = node.Clone
                ' The cloned template root is imported deeply so it belongs to _parentDoc and can
                ' be inserted there; it is not attached to any parent here.
                xmlNode = _parentDoc.ImportNode(xmlnode2, True)
                init(xmlNode)
            Else
                MsgBox("StateSwitchDescriptor tag not found.", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Error can't find template file.", MsgBoxStyle.Critical)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Wraps an element that already sits in a document, such as a child found while a parent loads
    ''' or a copy made by Paste.
    ''' </summary>
    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        init(_xmlNode)
    End Sub
    Public Sub init(ByVal _xmlnode As Xml.XmlNode)
        Dim xmlNode1 As Xml.XmlNode
        xmlNode = _xmlnode
        ' A missing ref attribute is added with value 0, so Save always has an attribute to write
        ' ref into.
        xmlRef = xmlNode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlNode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If


        ' Fields are found here by element name, but Save writes them back by position, so the two
        ' orders must agree. Each GetValue result is assigned to the field's own declared type.
        xmlNode1 = xmlNode.SelectSingleNode("headname")
        headname = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("version")
        version = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_1")
        unk_1 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_2")
        unk_2 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_3")
        unk_3 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_4")
        unk_4 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_5")
        unk_5 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_6")
        unk_6 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_7")
        unk_7 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_8")
        unk_8 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("statename")
        statename = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("shared")
        shared1 = utils.GetValue(xmlNode1)

        xmlNode1 = xmlNode.SelectSingleNode("unk_9")
        unk_9 = utils.GetValue(xmlNode1)
        xmlNode1 = xmlNode.SelectSingleNode("unk_10")
        unk_10 = utils.GetValue(xmlNode1)
        ' Loading State Array
        xmlNode1 = xmlNode.SelectSingleNode("stateArray")
        ' Each child element of stateArray becomes one StateElem, in document order. An empty
        ' stateArray leaves statecnt at 0 and statearr unallocated.
        xmlNode1 = xmlNode1.FirstChild
        Do Until xmlNode1 Is Nothing
            statecnt += 1
            ' Growing by one keeps the array length equal to statecnt, so index statecnt - 1 is
            ' always the newly added slot.
            ReDim Preserve statearr(0 To statecnt - 1)
            statearr(statecnt - 1) = New StateElem(xmlNode1)
            xmlNode1 = xmlNode1.NextSibling
        Loop
        ' Loading children
        xmlNode1 = xmlNode.SelectSingleNode("children")
        ' The children element is optional here; without it childcnt stays 0 and children stays
        ' unallocated.
        If Not xmlNode1 Is Nothing Then
            xmlNode1 = xmlNode1.FirstChild
            Do Until xmlNode1 Is Nothing
                childcnt += 1
                ReDim Preserve children(0 To childcnt - 1)
                ' The element's local name picks the wrapper class, and twelve names are
                ' recognised.
                Select Case xmlNode1.LocalName                          'select case to swift through nodes
                    Case Is = "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(xmlNode1)
                    Case Is = "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(xmlNode1)
                    Case Is = "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(xmlNode1)
                    Case Is = "GroupDescriptor"
                        children(childcnt - 1) = New GroupDesc(xmlNode1)
                    Case Is = "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(xmlNode1)
                    Case Is = "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(xmlNode1)
                    Case Is = "TransformDescriptor"
                        children(childcnt - 1) = New TransformDesc(xmlNode1)
                    Case Is = "SelfLightingDescriptor"
                        children(childcnt - 1) = New SelfLightingDesc(xmlNode1)
                    Case Is = "PointLightingDescriptor"
                        children(childcnt - 1) = New PointLightDesc(xmlNode1)
                    Case Is = "PortalDescriptor"
                        children(childcnt - 1) = New PortalDesc(xmlNode1)
                    Case Is = "BillboardDescriptor"
                        children(childcnt - 1) = New BillBoardDesc(xmlNode1)
                    Case Is = "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(xmlNode1)
                End Select 'Select case
                ' An element name not listed above leaves this slot empty and not counted in
                ' childcnt.
                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    ' Rolling the count back means the next recognised child overwrites this empty
                    ' slot.
                    childcnt -= 1
                End If
                xmlNode1 = xmlNode1.NextSibling                         'move to next xmlnode
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Adds an already built descriptor to children, appends its element under this node's children
    ''' element, and shows it under curNode. _child must expose GetXmlNode and LoadTreeView, and a
    ''' children element must already exist.
    ''' </summary>
    Public Sub newChild(ByVal _child)
        ' This function is for adding new children broadcasted from the inteface.
        childcnt += 1
        ReDim Preserve children(0 To childcnt - 1)
        children(childcnt - 1) = _child
        Dim n As Xml.XmlNode
        n = xmlNode.SelectSingleNode("children")
        n.AppendChild(_child.GetXmlNode)
        children(childcnt - 1).LoadTreeView(curNode)
    End Sub

    ''' <summary>
    ''' Same steps as newChild but for a state: the element goes under stateArray and the tree node
    ''' goes under StateNode.
    ''' </summary>
    Public Sub newState(ByVal _state)                       'New State that requires insertion.
        statecnt += 1
        ReDim Preserve statearr(0 To statecnt - 1)
        statearr(statecnt - 1) = _state
        Dim n As Xml.XmlNode
        n = xmlNode.SelectSingleNode("stateArray")
        n.AppendChild(_state.GetXmlNode)
        statearr(statecnt - 1).LoadTreeView(StateNode)
    End Sub

    ''' <summary>
    ''' Adds a "State Switch" node under _parent, then the child descriptors, then a "States" node
    ''' holding each state. Calling it again creates new tree nodes and repoints curNode and
    ''' StateNode to them.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        Dim i As Integer
        curNode = New TreeNode("State Switch")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me                                ' set nodes tag to this class

        For i = 0 To childcnt - 1
            children(i).LoadTreeView(curNode)
        Next i
        StateNode = New TreeNode("States")        'Create States node
        curNode.Nodes.Add(StateNode)
        For i = 0 To statecnt - 1
            statearr(i).LoadTreeView(StateNode)
        Next
    End Sub

    ''' <summary>
    ''' Appends fifteen name/value rows and then reads them back by fixed index 0 to 14, so _lv must
    ''' start empty. The row names match the keys UpdateProp accepts, including the capitalised
    ''' "Shared".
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
        _lv.Items.Add("statename")
        _lv.Items(12).SubItems.Add(statename)
        _lv.Items.Add("Shared")
        _lv.Items(13).SubItems.Add(shared1)
        _lv.Items.Add("ref")
        _lv.Items(14).SubItems.Add(ref)

    End Sub
    ''' <summary>
    ''' Stores an edited string in the matching field, and unknown names are ignored. Numeric fields
    ''' are converted from the text; for example "abc" for version throws, the message is shown and
    ''' the old value stays. Changes reach the XML only when Save runs.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case Is = "ref"
                    ref = _editValue
                Case Is = "headname"
                    headname = _editValue
                Case Is = "version"
                    version = _editValue
                Case Is = "unk_1"
                    unk_1 = _editValue
                Case Is = "unk_2"
                    unk_2 = _editValue
                Case Is = "unk_3"
                    unk_3 = _editValue
                Case Is = "unk_4"
                    unk_4 = _editValue
                Case Is = "unk_4"
                    unk_4 = _editValue
                Case Is = "unk_5"
                    unk_5 = _editValue
                Case Is = "unk_6"
                    unk_6 = _editValue
                Case Is = "unk_7"
                    unk_7 = _editValue
                Case Is = "unk_7"
                    unk_7 = _editValue
                Case Is = "unk_8"
                    unk_8 = _editValue
                Case Is = "unk_9"
                    unk_9 = _editValue
                Case Is = "unk_10"
                    unk_10 = _editValue
                Case "Shared"
                    shared1 = _editValue
                Case "statename"
                    statename = _editValue
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns "Hint &lt;prop&gt;: " for every property because the listed cases add nothing; for
    ''' example "version" gives "Hint version: ".
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        SetHint = "Hint " & _prop & ": "
        Select Case _prop
            Case Is = "headname"

            Case Is = "version"

            Case Is = "unk_1"

        End Select
    End Function
    ''' <summary>
    ''' Writes fields into the element's first fifteen child elements by position, not by name. The
    ''' element must therefore start with headname, version, unk_1 to unk_8, statename, shared, a
    ''' count slot, unk_9 and unk_10 in that order. After that, every child and state saves itself
    ''' and ref goes into the ref attribute.
    ''' </summary>
    Public Sub Save()
        Dim i As Integer
        Dim xmlnode1 As Xml.XmlNode

        xmlNode1 = xmlNode.FirstChild
        utils.SetValue(xmlNode1, headname) '0
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, version) '1
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_1) '2
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_2) '3
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_3) '4
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_4) '5
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_5) '6
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_6) '7
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_7) '8
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_8) '9
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, statename) '10
        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, shared1) '11
        xmlNode1 = xmlNode1.NextSibling
        ' This position is filled from childcnt, the number of children actually held; init reads
        ' nothing from it.
        utils.SetValue(xmlNode1, childcnt)        '12

        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_9)

        xmlNode1 = xmlNode1.NextSibling
        utils.SetValue(xmlNode1, unk_10)

        For i = 0 To childcnt - 1
            children(i).save
        Next i
        For i = 0 To statecnt - 1
            statearr(i).Save
        Next i
        xmlRef.Value = ref
    End Sub
    ''' <summary>
    ''' Returns the live element itself. Parents append it to their own XML through this call, and
    ''' Paste clones it.
    ''' </summary>
    Public Function GetXmlNode()
        GetXmlNode = xmlNode
    End Function
    ''' <summary>
    ''' Accepts tree nodes whose Tag is one of six descriptor types or a StateElem. Other kinds that
    ''' init can load, such as TransformDesc, are refused.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        If TypeOf _pasteNode.Tag Is StateSwitchDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is LodSwitchDesc Then
            Return True
        ElseIf TypeOf _pasteNode.Tag Is GroupDesc Then
            Return (True)
        ElseIf TypeOf _pasteNode.Tag Is ShapeDesc Then
            Return (True)
        ElseIf TypeOf _pasteNode.Tag Is EmptyDesc Then
            Return (True)
        ElseIf TypeOf _pasteNode.Tag Is LinkDesc Then
            Return (True)
        ElseIf TypeOf _pasteNode.Tag Is StateElem Then
            Return (True)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deep-clones the source object's element and wraps the copy, so the source stays in place. A
    ''' StateElem copy goes into stateArray, and anything else goes into children and is wrapped by
    ''' element name.
    ''' </summary>
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
        Dim node As Xml.XmlNode
        Dim newnode As Xml.XmlNode
        Dim pNode As Xml.XmlNode
        Dim paste As Object

        paste = _paste.Tag
        pNode = paste.GetxmlNode
        If TypeOf paste Is StateElem Then
            newnode = pNode.Clone
            node = xmlNode.SelectSingleNode("stateArray")
            node.AppendChild(newnode)
            statecnt += 1
            ReDim Preserve statearr(0 To statecnt - 1)
            statearr(statecnt - 1) = New StateElem(newnode)
            ' Saving before the tree update pushes pending field edits and the new count into the
            ' XML; save and Save are the same method because VB names ignore case.
            save()
            statearr(statecnt - 1).LoadTreeView(StateNode)
        Else
            ' create a new node by cloning the old one
            If Not pNode Is Nothing Then
                newnode = pNode.Clone
                node = xmlNode.SelectSingleNode("children")
                ' append it
                node.AppendChild(newnode)
                ' create a new shape
                childcnt += 1
                ReDim Preserve children(0 To childcnt - 1)
                ' Seven element names are matched here, and CanPaste limits which objects reach
                ' this point.
                Select Case newnode.LocalName                          'select case to swift through nodes
                    Case Is = "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(newnode)
                    Case Is = "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(newnode)
                    Case Is = "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(newnode)
                    Case Is = "GroupDescriptor"
                        children(childcnt - 1) = New GroupDesc(newnode)
                    Case Is = "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(newnode)
                    Case Is = "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(newnode)
                    Case Is = "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(newnode)
                End Select
                save()
                ' create a new tree node
                ' add it to the tree
                ' set the nodes tag to the new mesh being loaded
                ' call the load tree for the new mesh and makesure you pass the meshes parent
                children(childcnt - 1).LoadTreeView(curNode)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Detaches only the XML element from its parent. This object, its tree node and any parent's
    ''' children array keep their references.
    ''' </summary>
    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub
    ''' <summary>
    ''' Only children(0) builds geometry, and Render and GetRadius below likewise use only the first
    ''' child. The other children are still loaded, saved and shown in the tree.
    ''' </summary>
    Public Sub CreateGeometry(ByVal Device As Device)
        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If
    End Sub
    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        If childcnt > 0 Then
            children(0).Render(device)
        End If
    End Sub
    ''' <summary>
    ''' With no children nothing is assigned, so the function returns Nothing, which a numeric
    ''' caller reads as 0.
    ''' </summary>
    Public Function GetRadius()
        If childcnt > 0 Then
            GetRadius = children(0).GetRadius
        End If
    End Function
    ''' <summary>
    ''' Swaps this node with its previous sibling by moving that sibling after it.
    ''' Only the XML order changes; arrays and tree nodes are untouched.
    ''' </summary>
    Public Sub MoveUp()
        Dim prevxmlNode As Xml.XmlNode

        prevxmlNode = xmlNode.PreviousSibling
        If Not prevxmlNode Is Nothing Then
            ' InsertAfter removes a node that is already in the document before placing it, so the
            ' previous sibling ends up directly after this element.
            xmlNode.ParentNode.InsertAfter(prevxmlNode, xmlNode)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of MoveUp: the next sibling is moved before this node.
    ''' </summary>
    Public Sub MoveDn()
        Dim nextxmlnode As Xml.XmlNode

        nextxmlnode = xmlNode.NextSibling
        If Not nextxmlnode Is Nothing Then
            xmlNode.ParentNode.InsertBefore(nextxmlnode, xmlNode)
        End If
    End Sub

    ''' <summary>
    ''' Passes _load down to every child descriptor; states are not visited.
    ''' </summary>
    Public Sub LinkRefresh(ByVal _load As Boolean)
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next i
    End Sub

    ''' <summary>
    ''' Sets ref to "0" here and in every child descriptor recursively; states are not touched. A
    ''' missing attribute is created with "0", but an existing one keeps its text until Save copies
    ''' ref into it.
    ''' </summary>
    Public Sub SetRefToZero()
        Dim i As Integer


        xmlRef = xmlNode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlNode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
        For i = 0 To childcnt - 1
            children(i).SetRefToZero()
        Next
    End Sub
End Class
