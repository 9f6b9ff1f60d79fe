' Wraps one LodSwitchDescriptor element of an XML model document as an editable object. Init reads
' its scalar fields by position, builds a LodElem for each switch entry under lodArray and a
' descriptor object for each element under children. Save writes the fields back in the same
' order. LoadTreeView must run before newChild, newSwitch or Paste, because it creates the tree
' nodes those methods attach to. Edits from UpdateProp stay in the fields until Save copies them
' into the XML, and geometry, rendering and radius all go through the first child only.
Imports System.Windows.Forms
Imports Microsoft.DirectX.Direct3D

Public Class LodSwitchDesc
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
	Dim unk_9 As Double
	Dim unk_10 As Double
	Dim unk_11 As Double
	Dim unk_12 As Byte

	''' <summary>
	''' switcharr and children grow one slot at a time with ReDim Preserve. switchcnt and childcnt
	''' give how many slots are in use, and every loop runs only to count - 1.
	''' </summary>
	Dim switcharr() As Object
	Dim childcnt As Integer
	Dim children() As Object
	Dim xmlNode As Xml.XmlNode
	''' <summary>
	''' curNode and SwitchNode stay Nothing until LoadTreeView runs. newChild, newSwitch and Paste
	''' add tree nodes under them.
	''' </summary>
	Dim curNode As TreeNode
	Dim ref As String
	Dim xmlRef As Xml.XmlAttribute
	Dim switchcnt As Integer
	Dim SwitchNode As TreeNode

	''' <summary>
	''' Builds a new descriptor from the LodSwitchDescriptor template file in the startup folder,
	''' imported into _parentDoc but not inserted anywhere in it. If the file is missing or its root
	''' has another name, only a message is shown and Init never runs, so the object holds no XML
	''' node.
	''' </summary>
	Public Sub New(ByVal _parentDoc As Xml.XmlDocument)
		If IO.File.Exists(Application.StartupPath + "\LodSwitchDescriptor.dtf") Then
			Dim doc As New Xml.XmlDocument
			doc.Load(Application.StartupPath + "\LodSwitchDescriptor.dtf")
			Dim node As Xml.XmlNode = doc.DocumentElement
			If node.LocalName = "LodSwitchDescriptor" Then
				' ImportNode with deep set to True copies the whole subtree under _parentDoc's
				' ownership, so the caller can append it to that document later.
				Dim localNode As Xml.XmlNode = node.Clone()
				xmlNode = _parentDoc.ImportNode(localNode, True)
				Init(xmlNode)
			Else
				MsgBox("LodSwitchDescriptor tag not found.", MsgBoxStyle.Critical)
			End If
		Else
			MsgBox("Error can't find template file.", MsgBoxStyle.Critical)
		End If
	End Sub

	Public Sub New(ByVal _xmlNode As Xml.XmlNode)
		Init(_xmlNode)
	End Sub

	Sub Init(ByVal _xmlNode As Xml.XmlNode)
		xmlNode = _xmlNode
		' A missing ref attribute is created with value "0", so Save and SetRefToZero always have
		' an attribute to reach through xmlRef.
		xmlRef = xmlNode.Attributes("ref")
		If xmlRef Is Nothing Then
			xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
			xmlRef.Value = "0"
			xmlNode.Attributes.Append(xmlRef)
			ref = "0"
		Else
			ref = xmlRef.Value
		End If

		' Fields are read by position among the element's children, not by name. The order must be
		' headname, version, unk_1 to unk_8, one skipped node, then unk_9 to unk_12.
		Dim tmp As Xml.XmlNode = xmlNode.FirstChild()
		headname = CStr(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		version = CInt(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_1 = CLng(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_2 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_3 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_4 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_5 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_6 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_7 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_8 = CLng(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		' The skipped node is the one Save overwrites with childcnt, so its value comes from the
		' children list rather than from a field.
		tmp = tmp.NextSibling
		unk_9 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_10 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_11 = CDbl(utils.GetValue(tmp))
		tmp = tmp.NextSibling
		unk_12 = CByte(utils.GetValue(tmp))
		Dim temp As Xml.XmlNode = xmlNode.SelectSingleNode("lodArray")
		If Not temp Is Nothing Then
			tmp = temp.FirstChild
			Do Until tmp Is Nothing
				' Each child of lodArray whose name starts with "switch" becomes a LodElem; other
				' names are passed over and not counted.
				If tmp.LocalName.StartsWith("switch") Then
					switchcnt += 1
					ReDim Preserve switcharr(switchcnt - 1)
					switcharr(switchcnt - 1) = New LodElem(tmp)
				End If
				tmp = tmp.NextSibling
			Loop
		Else
			'fixing file with missing lodArray temporary
			Dim lodArrayDoc As New Xml.XmlDocument
			' When lodArray is absent, an empty one is built in a scratch document, imported and
			' placed before the children element. If there is no children element, InsertBefore
			' with a null reference appends it at the end.
			lodArrayDoc.LoadXml("<root><lodArray></lodArray></root>")
			Dim lodArrayNode As Xml.XmlNode = lodArrayDoc.DocumentElement.FirstChild
			Dim switches() As Xml.XmlNode
			Dim arrayNode As Xml.XmlNode
			Dim envNode As Xml.XmlNode
			arrayNode = xmlNode.OwnerDocument.ImportNode(lodArrayNode, True)
			envNode = xmlNode.SelectSingleNode("children")
			xmlNode.InsertBefore(arrayNode, envNode)
			' Collects every following sibling of unk_12 whose name starts with "switch", up to
			' the end of the element. The new lodArray is passed over because its name does not
			' match.
			tmp = xmlNode.SelectSingleNode("unk_12")
			Do
				tmp = tmp.NextSibling
				If tmp Is Nothing Then
					Exit Do
				End If
				If tmp.LocalName.StartsWith("switch") Then
					switchcnt += 1
					ReDim Preserve switches(switchcnt - 1)
					switches(switchcnt - 1) = tmp
				End If
			Loop
			' With no switch found, switchcnt is 0, so this gives an empty array and the loop
			' below runs no times.
			ReDim Preserve switcharr(switchcnt - 1)
			Dim x As Integer
			For x = 0 To switchcnt - 1
				' AppendChild on a node already in the tree moves it, so each switch leaves its
				' old place and becomes a child of the new lodArray.
				arrayNode.AppendChild(switches(x))
				switcharr(x) = New LodElem(switches(x))
			Next

			' Each pass looks after the last node kept, because a removed node no longer has a
			' usable NextSibling.
			Dim kept As Xml.XmlNode = xmlNode.SelectSingleNode("unk_12")
			' Walks the siblings between unk_12 and the first children or lodArray element,
			' removing any that still carry a switch name.
			Do
				tmp = kept.NextSibling
				If tmp Is Nothing OrElse (tmp.LocalName = "children" Or tmp.LocalName = "lodArray") Then
					Exit Do
				End If

				If tmp.LocalName.StartsWith("switch") Then
					xmlNode.RemoveChild(tmp)
				Else
					kept = tmp
				End If
			Loop
		End If
		childcnt = 0
		tmp = xmlNode.SelectSingleNode("children")
		If Not tmp Is Nothing Then
			temp = tmp.FirstChild
			Do Until temp Is Nothing
				childcnt += 1
				ReDim Preserve children(childcnt - 1)
				' The match is exact on the local name. An unmatched name leaves its slot
				' Nothing and is not counted in childcnt.
				Select Case temp.LocalName
					Case "ShapeDescriptor"
						children(childcnt - 1) = New ShapeDesc(temp)
					Case "StateSwitchDescriptor"
						children(childcnt - 1) = New StateSwitchDesc(temp)
					Case "LodSwitchDescriptor"
						children(childcnt - 1) = New LodSwitchDesc(temp)
					Case "GroupDescriptor"
						children(childcnt - 1) = New GroupDesc(temp)
					Case "EmptyDescriptor"
						children(childcnt - 1) = New EmptyDesc(temp)
					Case "AnimatedTransformDescriptor"
						children(childcnt - 1) = New AnimatedTransformDesc(temp)
					Case "TransformDescriptor"
						children(childcnt - 1) = New TransformDesc(temp)
					Case "SelfLightingDescriptor"
						children(childcnt - 1) = New SelfLightingDesc(temp)
					Case "PointLightingDescriptor"
						children(childcnt - 1) = New PointLightDesc(temp)
					Case "PortalDescriptor"
						children(childcnt - 1) = New PortalDesc(temp)
					Case "BillboardDescriptor"
						children(childcnt - 1) = New BillBoardDesc(temp)
					Case "LinkDescriptor"
						children(childcnt - 1) = New LinkDesc(temp)
				End Select
				If children(childcnt - 1) Is Nothing Then
					MsgBox("Error child not processed")
					childcnt -= 1
				End If
				temp = temp.NextSibling
			Loop
		End If
	End Sub
	''' <summary>
	''' Adds an already-built child object. Its XML goes at the end of the children element and its
	''' tree node goes under curNode, so LoadTreeView must have run and the children element must
	''' exist. The count node in the XML changes only on the next Save.
	''' </summary>
	Public Sub newChild(ByVal _child As Object)
		childcnt += 1
		ReDim Preserve children(childcnt - 1)
		children(childcnt - 1) = _child
		Dim envNode As Xml.XmlNode
		envNode = xmlNode.SelectSingleNode("children")
		envNode.AppendChild(_child.GetXmlNode)
		children(childcnt - 1).LoadTreeView(curNode)
	End Sub
	''' <summary>
	''' Works like newChild for a switch entry: the XML goes under lodArray and the tree node under
	''' the Switches node.
	''' </summary>
	Public Sub newSwitch(ByVal _switch As Object)
		switchcnt += 1
		ReDim Preserve switcharr(switchcnt - 1)
		switcharr(switchcnt - 1) = _switch
		Dim arrayNode As Xml.XmlNode
		arrayNode = xmlNode.SelectSingleNode("lodArray")
		arrayNode.AppendChild(_switch.getXMLNode)
		switcharr(switchcnt - 1).LoadTreeView(SwitchNode)
	End Sub

	''' <summary>
	''' Adds a "Lod" node tagged with this object, then one subtree per child, then a "Switches"
	''' node holding the switch entries. Both new nodes are kept in fields for later additions.
	''' </summary>
	Public Sub LoadTreeView(ByVal _parent As TreeNode)
		curNode = New TreeNode("Lod")
		_parent.Nodes.Add(curNode)
		curNode.Tag = Me
		Dim x As Integer

		For x = 0 To childcnt - 1
			children(x).LoadTreeView(curNode)
		Next
		SwitchNode = New TreeNode("Switches")
		curNode.Nodes.Add(SwitchNode)
		For x = 0 To switchcnt - 1
			switcharr(x).LoadTreeView(SwitchNode)
		Next

	End Sub
	''' <summary>
	''' Rows are addressed by fixed index 0 to 14, so _lv must start with no items for each value to
	''' land beside its own label.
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
		_lv.Items.Add("unk_9")
		_lv.Items(10).SubItems.Add(CStr(unk_9))
		_lv.Items.Add("unk_10")
		_lv.Items(11).SubItems.Add(CStr(unk_10))
		_lv.Items.Add("unk_11")
		_lv.Items(12).SubItems.Add(CStr(unk_11))
		_lv.Items.Add("unk_12")
		_lv.Items(13).SubItems.Add(CStr(unk_12))
		_lv.Items.Add("ref")
		_lv.Items(14).SubItems.Add(ref)
	End Sub
	''' <summary>
	''' Changes only the in-memory field; the XML changes on Save. A value that fails conversion,
	''' such as "abc" for version or "300" for unk_12, is caught and shown in a message, and the
	''' field keeps its old value. An unknown property name does nothing.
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
					unk_8 = CLng(_editValue)
				Case "unk_9"
					unk_9 = CDbl(_editValue)
				Case "unk_10"
					unk_10 = CDbl(_editValue)
				Case "unk_11"
					unk_11 = CDbl(_editValue)
				Case "unk_12"
					unk_12 = CByte(_editValue)
			End Select
		Catch ex As Exception
			MsgBox("Error Occured, check your values. :" + ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Returns only the prefix for every property; for example, "unk_3" gives "Hint unk_3: ".
	''' </summary>
	Public Function SetHint(ByVal _prop As String) As String
		Dim hint As String = "Hint " + _prop + ": "
		Select Case _prop
			Case Else
		End Select
		Return hint
	End Function
	''' <summary>
	''' Writes the fields back in the same positional order Init reads them. It then saves every
	''' child and switch and copies ref into the attribute.
	''' </summary>
	Public Sub Save()
		Dim tmp As Xml.XmlNode = xmlNode.FirstChild()
		utils.SetValue(tmp, headname)
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(version))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_1))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_2))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_3))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_4))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_5))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_6))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_7))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_8))
		tmp = tmp.NextSibling
		' The eleventh node receives the live child count; with two children it becomes "2".
		utils.SetValue(tmp, CStr(childcnt))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_9))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_10))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_11))
		tmp = tmp.NextSibling
		utils.SetValue(tmp, CStr(unk_12))
		Dim x As Integer
		For x = 0 To childcnt - 1
			children(x).save()
		Next
		For x = 0 To switchcnt - 1
			switcharr(x).Save()
		Next
		xmlRef.Value = ref
	End Sub
	Public Function GetXmlNode() As Object
		Return xmlNode
	End Function
	''' <summary>
	''' Detaches only the XML element from its parent. The parent's object arrays and the tree view
	''' are not changed here.
	''' </summary>
	Public Sub Del()
		xmlNode.ParentNode.RemoveChild(xmlNode)
	End Sub
	''' <summary>
	''' Only the first child takes part in geometry, rendering and radius. With no children these do
	''' nothing, and GetRadius then returns Nothing.
	''' </summary>
	Public Sub CreateGeometry(ByVal device As Device)
		If childcnt > 0 Then
			children(0).CreateGeometry(device)
		End If
	End Sub
	Public Sub Render(ByVal device As Device)
		If childcnt > 0 Then
			children(0).render(device)
		End If
	End Sub
	Public Function GetRadius()
		If childcnt > 0 Then
			Return children(0).GetRadius()
		End If
	End Function
	''' <summary>
	''' Accepts state switch, LOD switch, group, shape, empty and link descriptors plus LodElem
	''' switch entries. Any other tag, including transform and lighting descriptors, gives False.
	''' </summary>
	Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
		If TypeOf (_pasteNode.tag) Is StateSwitchDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is LodSwitchDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is GroupDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is ShapeDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is EmptyDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is LinkDesc Then
			Return True
		End If
		If TypeOf (_pasteNode.tag) Is LodElem Then
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' LodElem entries go under lodArray as switches, and anything else goes under children as a
	''' child. The XML is cloned so the source stays in place. Save then runs so the count node
	''' holds the new childcnt before the tree node is added under curNode or SwitchNode.
	''' </summary>
	Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
		Dim tmp As Object = _paste.Tag
		Dim tmpnode As Xml.XmlNode = tmp.GetxmlNode
		If Not TypeOf (tmp) Is LodElem Then
			If Not tmpnode Is Nothing Then
				Dim localNode As Xml.XmlNode = tmpnode.Clone()
				Dim envNode As Xml.XmlNode = xmlNode.SelectSingleNode("children")
				envNode.AppendChild(localNode)
				childcnt += 1
				ReDim Preserve children(childcnt - 1)
				' Covers the descriptor types CanPaste accepts, plus AnimatedTransformDescriptor.
				Select Case localNode.LocalName
					Case "ShapeDescriptor"
						children(childcnt - 1) = New ShapeDesc(localNode)
					Case "StateSwitchDescriptor"
						children(childcnt - 1) = New StateSwitchDesc(localNode)
					Case "LodSwitchDescriptor"
						children(childcnt - 1) = New LodSwitchDesc(localNode)
					Case "GroupDescriptor"
						children(childcnt - 1) = New GroupDesc(localNode)
					Case "EmptyDescriptor"
						children(childcnt - 1) = New EmptyDesc(localNode)
					Case "AnimatedTransformDescriptor"
						children(childcnt - 1) = New AnimatedTransformDesc(localNode)
					Case "LinkDescriptor"
						children(childcnt - 1) = New LinkDesc(localNode)
				End Select
				Save()
				children(childcnt - 1).LoadTreeView(curNode)
			End If
		Else
			Dim localNode As Xml.XmlNode = tmpnode.Clone()
			Dim envNode As Xml.XmlNode = xmlNode.SelectSingleNode("lodArray")
			envNode.AppendChild(localNode)
			switchcnt += 1
			ReDim Preserve switcharr(switchcnt - 1)
			switcharr(switchcnt - 1) = New LodElem(localNode)
			Save()
			switcharr(switchcnt - 1).LoadTreeView(SwitchNode)
		End If
	End Sub
	''' <summary>
	''' Swaps the element with its previous sibling in the XML only; at the first position nothing
	''' happens. The tree view and the parent's arrays keep their order.
	''' </summary>
	Public Sub MoveUp()
		Dim sibling As Xml.XmlNode
		sibling = xmlNode.PreviousSibling
		If Not sibling Is Nothing Then
			xmlNode.ParentNode.InsertAfter(sibling, xmlNode)
		End If
	End Sub
	''' <summary>
	''' Swaps the element with its next sibling in the XML only; at the last position nothing
	''' happens.
	''' </summary>
	Public Sub MoveDn()
		Dim sibling As Xml.XmlNode
		sibling = xmlNode.NextSibling
		If Not sibling Is Nothing Then
			xmlNode.ParentNode.InsertBefore(sibling, xmlNode)
		End If
	End Sub
	''' <summary>
	''' Passes the call to each child; switch entries are not visited.
	''' </summary>
	Public Sub LinkRefresh(ByVal _load As Boolean)
		Dim x As Integer
		For x = 0 To childcnt - 1
			children(x).LinkRefresh(_load)
		Next
	End Sub
	''' <summary>
	''' A new attribute is written as "0" at once, but an existing one keeps its old value until
	''' Save copies ref into it. Children are reset recursively; switch entries are not.
	''' </summary>
	Public Sub SetRefToZero()
		xmlRef = xmlNode.Attributes("ref")
		If xmlRef Is Nothing Then
			xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
			xmlRef.Value = "0"
			xmlNode.Attributes.Append(xmlRef)
			ref = "0"
		Else
			ref = "0"
		End If
		Dim x As Integer
		For x = 0 To childcnt - 1
			children(x).SetRefToZero()
		Next
	End Sub


End Class
