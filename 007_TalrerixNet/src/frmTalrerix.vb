''' <summary>
''' A Windows form that converts an XML model description, whose root is a tdo element with an
''' xmlver attribute of at least 2, into a binary .3do file. Command1_Click opens the output as file
''' number 1 and hands the first child of tdo to grabDescriptor. grabDescriptor writes an object ID
''' and a class reference for each node, then dispatches on the element name to a do*Descriptor
''' writer. Those writers put headName's header and the node's fields, and call grabDescriptor again
''' for nested descriptors, so the file is written depth first in document order. The run shares
''' cID, classID, oRefID and nByte across every writer, and it logs visited nodes, reused refs and
''' linked shapes to List1, List2 and List3. The paths in the three text boxes are restored on Load
''' and saved on Closing.
''' </summary>
Friend Class frmTalrerix
	Inherits System.Windows.Forms.Form
#Region "Upgrade Support "
	''' <summary>
	''' Lazily created shared instance returned by DefInstance; replaced whenever the previous form
	''' has been disposed.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmTalrerix
	''' <summary>
	''' True only while DefInstance is constructing a form, so the constructor knows to register
	''' itself as the shared instance.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' The form uses COM (MSXML) and common dialogs, so the UI thread must be single-threaded
	''' apartment.
	''' </summary>
	<System.STAThread()> _
	Public Shared Sub Main()
		System.Windows.Forms.Application.Run(New frmTalrerix)
	End Sub
	Public Shared Property DefInstance() As frmTalrerix
		Get
			' A disposed form cannot be shown again, so a closed instance is treated the same as
			' none and a fresh one is built.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmTalrerix()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmTalrerix)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

    ''' <summary>
    ''' The main XML document being converted; released after each run and recreated at the start of
    ''' the next.
    ''' </summary>
    Public oTDO As New MSXML2.DOMDocument
    ''' <summary>
    ''' Reused for every linked shape file; each LinkDescriptor reloads it, replacing the previous
    ''' shape's contents.
    ''' </summary>
    Public oShape As New MSXML2.DOMDocument
	Public currNode As MSXML2.IXMLDOMNode
	Public cShapeNode As MSXML2.IXMLDOMNode
    ''' <summary>
    ''' One counter hands out both object IDs and new class IDs, starting at 1 for each run, so the
    ''' two kinds of ID never repeat within a file.
    ''' </summary>
    Public cID As Integer

    ''' <summary>
    ''' Maps a class ID to the element name it was first written for. Index 0 is never used, and an
    ''' ID above 100000 would fall outside the array.
    ''' </summary>
    Dim classID(100000) As String
    ''' <summary>
    ''' Maps an XML ref value to the object ID first written for it, so that when ref markers are on
    ''' a repeated ref is emitted as a back-reference instead of a second copy.
    ''' </summary>
    Dim oRefID(100000) As Integer
    Dim nRefID(100000) As Integer

    ''' <summary>
    ''' Never assigned, so it holds the Byte default of zero; every writer puts it after a name's
    ''' characters as a one-byte terminator, which the preceding length (Len + 1) counts.
    ''' </summary>
    Public nByte As Byte
    Public one As Integer

	Public Sub New()
		MyBase.New()
		' The instance registers itself only when no shared instance exists yet. Registration
		' happens either because DefInstance is building it or because this form is the program's
		' entry point.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'For the start-up form, the InitializeDefInstance() call will
					'never get called because this code doesn't execute. Therefore, 
					'the next line sets the DefInstance property. 
					'For all other forms, this code executes, but DefInstance is already 
					'set, so the call is ignored.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then m_vb6FormDefInstance = Me
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	Private Sub cmd3doBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3doBrowse.Click
		Dim MySaveDialog As System.Windows.Forms.SaveFileDialog
		MySaveDialog = New System.Windows.Forms.SaveFileDialog
		
		' Only the starting folder; RestoreDirectory puts the process's current directory back
		' after the dialog closes.
		MySaveDialog.InitialDirectory = "c:\modelx"
		MySaveDialog.Filter = "3do files (*.3do)|*.3do|All files (*.*)|*.*"
		MySaveDialog.FilterIndex = 1
		MySaveDialog.RestoreDirectory = True
		
		' Cancelling leaves txtSaveFile unchanged.
		If MySaveDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			txtSaveFile.Text = MySaveDialog.FileName
		End If
	End Sub
	Private Sub cmdXmlBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXmlBrowse.Click
		Dim MyOpenDialog As System.Windows.Forms.OpenFileDialog
		MyOpenDialog = New System.Windows.Forms.OpenFileDialog
		
		MyOpenDialog.InitialDirectory = "c:\modelx\xml"
		MyOpenDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
		MyOpenDialog.FilterIndex = 1
		MyOpenDialog.RestoreDirectory = True
		
		' Cancelling leaves txtXmlFile unchanged.
		If MyOpenDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			txtXmlFile.Text = MyOpenDialog.FileName
		End If
	End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim fn As String
        Dim dfn As Short
        Dim xmlVer As Integer
        xmlVer = 0

        ' Resetting the counter and the two tables makes each run's IDs start at 1, with no
        ' classes or refs carried over from an earlier conversion.
        cID = 1
        If oTDO Is Nothing Then oTDO = New MSXML2.DOMDocument
        ReDim classID(100000)
        ReDim oRefID(100000)

        ' Loading must be synchronous, because the tree is queried immediately afterwards.
        oTDO.async = False
        oTDO.resolveExternals = False
        oTDO.load(txtXmlFile.Text)

        currNode = oTDO.selectSingleNode("tdo")

        Dim attr As Integer
        ' An absent xmlver attribute leaves xmlVer at 0, so the file is rejected by the version
        ' check below.
        For attr = 0 To currNode.attributes.length - 1
            If currNode.attributes.item(attr).baseName = "xmlver" Then
                xmlVer = CInt(currNode.attributes.item(attr).text)
            End If
        Next attr

        If xmlVer < 2 Then
            MsgBox("It would appear that The version of your XML file is too old " _
                & "please open your file in the latest verion of MX and 'save as...' " _
                & "This should update your file to the current version")
            Exit Sub
        End If

        Try
            ' Only the first child of tdo is passed on; everything else written to the file is
            ' reached recursively from it.
            currNode = currNode.firstChild
            fn = txtSaveFile.Text
            ' Binary mode overwrites bytes in place without truncating, so an older, longer file
            ' would keep its trailing bytes unless it is removed first.
            If System.IO.File.Exists(fn) = True Then
                System.IO.File.Delete(fn)
            End If
            dfn = 1
            FileOpen(dfn, fn, OpenMode.Binary)
            ' Every writer puts to file number 1, so the output is opened on 1 and closed again
            ' when a run fails.
            grabDescriptor(currNode)
            FileClose(dfn)
        Catch ex As Exception
            ' Whatever was written before the failure stays in the output file, and the run still
            ' ends with the "done" message below.
            FileClose(1)
            MsgBox("Error:" & ex.Source)
        End Try

        oTDO = Nothing
        currNode = Nothing

        MsgBox("done")
    End Sub
    ''' <summary>
    ''' Has no Handles clause, so it runs only if called. It skips the version check and the delete
    ''' step, and every writer still puts to file number 1 whatever number FreeFile returns.
    ''' </summary>
    Private Sub old_Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim xFileName As String
        Dim fNums As Object
        Dim dFileNum As Short

        cID = 1
        ReDim classID(100000)

        oTDO.async = False


        oTDO.load(txtXmlFile.Text)
        currNode = oTDO.selectSingleNode("tdo")
        currNode = currNode.firstChild
        xFileName = txtSaveFile.Text
        fNums = FreeFile()
        FileOpen(CInt(fNums), xFileName, OpenMode.Binary)
        FileClose(CInt(fNums))
        dFileNum = FreeFile()
        FileOpen(dFileNum, xFileName, OpenMode.Binary)

        grabDescriptor(currNode)


        FileClose(dFileNum)
        fNums = Nothing
        currNode = Nothing
        MsgBox("done")
    End Sub
	''' <summary>
	''' Shows and writes the name of currNode's first child to file number 1, so the output file
	''' must already be open.
	''' </summary>
	Public Sub pushDesc()
		Dim tempNode As MSXML2.IXMLDOMNode
		tempNode = currNode
		MsgBox(tempNode.firstChild.nodeName)
		FilePut(1, tempNode.firstChild.nodeName)
	End Sub
	''' <summary>
	''' Writes one node and, through the writer it dispatches to, its whole subtree. For every
	''' element except LinkDescriptor it puts the object ID (cID), then a class reference: either
	''' the ID of an earlier class entry with the same element name, or a new class entry (ID, name
	''' length + 1, name, zero byte). Example: a GroupDescriptor holding one GroupDescriptor child
	''' writes object 1, new class 2 "GroupDescriptor" with length 16, then object 3 with class
	''' reference 2.
	''' </summary>
	Public Sub grabDescriptor(ByVal loopNode As MSXML2.IXMLDOMNode)
        Dim nodeType As String
        Dim currClass As String
        Dim nFsel As Integer
        Dim tNum As Integer
        Dim foundRec As Boolean

        nodeType = loopNode.nodeName

        Select Case nodeType
            ' A link writes no ID or class itself; the linked shape's ShapeDescriptor gets them
            ' when it is passed back through here.
            Case "LinkDescriptor"
                doLinkDescriptor(loopNode)
            Case Else
                ' Every non-link element needs a numeric ref attribute, even when ref markers are
                ' off, because it is read before the checkbox is tested.
                nFsel = CInt(loopNode.attributes.getNamedItem("ref").text)
                ' With ref markers on, a ref already seen is written as the earlier object's ID
                ' alone. No new ID, class or fields follow, and the ref is logged to List2.
                If chxRefMarkers.Checked = True And oRefID(nFsel) <> 0 Then
                    List2.Items.Add(nFsel)
                    FilePut(1, oRefID(nFsel))
                    Exit Sub
                ElseIf chxRefMarkers.Checked = True And nFsel <> 0 Then
                    ' Records the ID about to be written on the next line, so later occurrences of
                    ' this ref point back to this object.
                    oRefID(nFsel) = cID
                End If

                FilePut(1, cID)
                cID = cID + 1


                foundRec = False
                ' Linear scan over every slot up to 100000 on each node. Empty slots never match a
                ' real element name, so the first match is the class entry created earlier.
                For tNum = 1 To UBound(classID)
                    currClass = classID(tNum)
                    If currClass = nodeType Then
                        FilePut(1, tNum)
                        foundRec = True
                        Exit For
                    End If
                Next tNum

                If foundRec = False Then
                    classID(cID) = nodeType

                    FilePut(1, cID)
                    FilePut(1, Len(nodeType) + 1)
                    FilePut(1, nodeType, , False)
                    FilePut(1, nByte)
                    cID = cID + 1
                End If
                ' Element names not listed here get an ID and class entry but no body.
                Select Case nodeType
                    Case "GroupDescriptor"
                        doGroupDescriptor(loopNode)
                    Case "LodSwitchDescriptor"
                        doLodSwitchDescriptor(loopNode)
                    Case "TransformDescriptor"
                        doTransformDescriptor(loopNode)
                    Case "StateSwitchDescriptor"
                        doStateSwitchDescriptor(loopNode)
                    Case "ShapeDescriptor"
                        doShapeDescriptor(loopNode)
                    Case "AppearanceDescriptor"
                        doAppearanceDescriptor(loopNode)
                    Case "TextureDescriptor"
                        doTextureDescriptor(loopNode)
                    Case "GeometryDescriptor"
                        doGeometryDescriptor(loopNode)
                    Case "PlainVertexListDescriptor"
                        doPlainVertexListDescriptor(loopNode)
                    Case "TriFanDescriptor"
                        doTriFanDescriptor(loopNode)
                    Case "TriListDescriptor"
                        doTriListDescriptor(loopNode)
                    Case "TriStripDescriptor"
                        doTriStripDescriptor(loopNode)
                    Case "EmptyDescriptor"
                        doEmptyDescriptor(loopNode)
                    Case "RegionMorphVertexListDescriptor"
                        doRegionMorphVertexListDescriptor(loopNode)
                    Case "SelfLightingDescriptor"
                        doSelfLightingDescriptor(loopNode)
                    Case "BillboardDescriptor"
                        doBillboardDescriptor(loopNode)
                    Case "PortalDescriptor"
                        doPortalDescriptor(loopNode)
                    Case "AnimatedTransformDescriptor"
                        doAnimatedTransformDescriptor(loopNode)
                    Case "RefDescriptor"
                        doRefDescriptor(loopNode)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Writes the ref attribute's value as a plain integer after the ID and class, pointing at an
    ''' object by its XML ref number.
    ''' </summary>
    Public Sub doRefDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        FilePut(1, CInt(xNode.attributes.getNamedItem("ref").text))
    End Sub
	Public Sub doLinkDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        oShape.async = False
        oShape.resolveExternals = False
        ' The shape path is joined directly to the ref, so txtShapePath must end with a separator;
        ' ref 12 with the default path loads c:\modelx\shape\12.xml.
        oShape.load(txtShapePath.Text & xNode.attributes.getNamedItem("ref").text & ".xml")
        cShapeNode = oShape.selectSingleNode("tdo")
        cShapeNode = cShapeNode.selectSingleNode("ShapeDescriptor")
        ' Logs "ref:headname" of the linked shape in List3.
        List3.Items.Add(xNode.attributes.getNamedItem("ref").text & ":" & cShapeNode.selectSingleNode("headname").text)
        grabDescriptor(cShapeNode)
	End Sub
	''' <summary>
	''' After the common header it puts unk_1 (Integer), unk_2..unk_7 (Double) and unk_8 (Integer).
	''' Then come the child count, the children's byte size at 4 per child (3 children give 3 then
	''' 12), and each child through grabDescriptor in document order.
	''' </summary>
	Public Sub doGroupDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i As Integer
		Dim cNode As MSXML2.IXMLDOMNode
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		For i = 2 To 7
			FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
		cNode = xNode.selectSingleNode("children")
		cnt = cNode.childNodes.length
		FilePut(1, cnt)
		FilePut(1, (cnt * 4))
		For i = 0 To cnt - 1
			grabDescriptor(cNode.childNodes.item(i))
		Next i
	End Sub
	''' <summary>
	''' Uses the same header fields as a group, but the child count comes before the LOD data and
	''' the child byte size after it. The LOD values are unk_9..unk_11 as Double, unk_12 as Byte,
	''' then lodArray as a byte size (8 per Double) followed by the values.
	''' </summary>
	Public Sub doLodSwitchDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i, lCnt, z As Integer
		Dim cNode As MSXML2.IXMLDOMNode
		Dim lodNode As MSXML2.IXMLDOMNode
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		For i = 2 To 7
			FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
		cNode = xNode.selectSingleNode("children")
		cnt = cNode.childNodes.length
		FilePut(1, cnt)
		For i = 9 To 11
			FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CByte(xNode.selectSingleNode("unk_12").text))
		lodNode = xNode.selectSingleNode("lodArray")
		lCnt = lodNode.childNodes.length
		FilePut(1, (lCnt * 8))
		For z = 0 To lCnt - 1
			FilePut(1, CDbl(lodNode.childNodes.item(z).text))
		Next z
		FilePut(1, (cnt * 4))
		For i = 0 To cnt - 1
			grabDescriptor(cNode.childNodes.item(i))
		Next i
	End Sub
    'Transform
	Public Sub doTransformDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cNode As MSXML2.IXMLDOMNode
		Dim i As Integer
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		For i = 2 To 13
			FilePut(1, CInt(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CInt(xNode.selectSingleNode("unk_14").text))
		FilePut(1, CDbl(xNode.selectSingleNode("trans_x").text))
		FilePut(1, CDbl(xNode.selectSingleNode("trans_y").text))
		FilePut(1, CDbl(xNode.selectSingleNode("trans_z").text))
		FilePut(1, CDbl(xNode.selectSingleNode("rot_x").text))
		FilePut(1, CDbl(xNode.selectSingleNode("rot_y").text))
		FilePut(1, CDbl(xNode.selectSingleNode("rot_z").text))
		cNode = xNode.selectSingleNode("child")
		grabDescriptor(cNode.childNodes.item(0))
	End Sub
    ''' <summary>
    ''' Writes the same layout as a plain transform, including its one nested child. After that come
    ''' unk_15, the animation variable name, and the state table.
    ''' </summary>
    Public Sub doAnimatedTransformDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim sLen As Integer
        Dim strName As String
        Dim i As Integer
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        For i = 2 To 13
            FilePut(1, CInt(xNode.selectSingleNode("unk_" & i).text))
        Next
        FilePut(1, CInt(xNode.selectSingleNode("unk_14").text))
        FilePut(1, CDbl(xNode.selectSingleNode("trans_x").text))
        FilePut(1, CDbl(xNode.selectSingleNode("trans_y").text))
        FilePut(1, CDbl(xNode.selectSingleNode("trans_z").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_x").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_y").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_z").text))
        Dim cNode As MSXML2.IXMLDOMNode
        cNode = xNode.selectSingleNode("child")
        grabDescriptor(cNode.childNodes.item(0))
        ' When chkUnk15 is ticked the value 1 is written instead of the XML's unk_15.
        If chkUnk15.Checked = True Then
            FilePut(1, 1)
        Else
            FilePut(1, CInt(xNode.selectSingleNode("unk_15").text))
        End If
        strName = xNode.selectSingleNode("animationvariable").text
        sLen = Len(strName)
        ' An empty name is written as a bare length of 0 with no characters or terminator.
        If sLen > 0 Then
            FilePut(1, sLen + 1)
            FilePut(1, strName, , False)
            FilePut(1, nByte)
        Else
            FilePut(1, sLen)
        End If
        Dim nodes As MSXML2.IXMLDOMNodeList
        Dim node As MSXML2.IXMLDOMNode
        Dim n As Integer
        Dim tNumber As Integer
        tNumber = xNode.selectNodes("state").length
        FilePut(1, tNumber)
        ' Each state is one Integer plus seven Singles, 4 bytes apiece, so the byte size is 32 per
        ' state; 5 states give 5 then 160.
        FilePut(1, tNumber * 32)
        nodes = xNode.selectNodes("state")
        For n = 0 To tNumber - 1
            node = nodes.item(n)
            FilePut(1, CInt(node.selectSingleNode("var_val").text))
            FilePut(1, CSng(node.selectSingleNode("trans_x").text))
            FilePut(1, CSng(node.selectSingleNode("trans_y").text))
            FilePut(1, CSng(node.selectSingleNode("trans_z").text))
            FilePut(1, CSng(node.selectSingleNode("rot_x").text))
            FilePut(1, CSng(node.selectSingleNode("rot_y").text))
            FilePut(1, CSng(node.selectSingleNode("rot_z").text))
            FilePut(1, CSng(node.selectSingleNode("unk_end").text))
        Next
    End Sub
	''' <summary>
	''' Writes the group-style header fields, then the state name, an optional shared byte and the
	''' child count. Next come unk_9 and unk_10 as Integers, stateArray as a byte size (8 per
	''' Double) with its values, and last the child byte size and the children themselves.
	''' </summary>
	Public Sub doStateSwitchDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i, lCnt, z As Integer
		Dim strName As String
		Dim cNode As MSXML2.IXMLDOMNode
		Dim lodNode As MSXML2.IXMLDOMNode
		Dim [shared] As Byte
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		For i = 2 To 7
			FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
		strName = xNode.selectSingleNode("statename").text
		If Len(strName) > 0 Then
			FilePut(1, Len(strName) + 1)
			FilePut(1, strName, , False)
			FilePut(1, nByte)
		Else
			FilePut(1, Len(strName))
		End If
        ' Ticking chk2002 drops the one-byte shared field, so the shared element is only read and
        ' written when the box is clear.
        If chk2002.Checked = False Then
            [shared] = CByte(xNode.selectSingleNode("shared").text)
            FilePut(1, [shared])
        End If
        cNode = xNode.selectSingleNode("children")
        cnt = cNode.childNodes.length
        FilePut(1, cnt)
		FilePut(1, CInt(xNode.selectSingleNode("unk_9").text))
		FilePut(1, CInt(xNode.selectSingleNode("unk_10").text))
		lodNode = xNode.selectSingleNode("stateArray")
		lCnt = lodNode.childNodes.length
		FilePut(1, (lCnt * 8))
		For z = 0 To lCnt - 1
			FilePut(1, CDbl(lodNode.childNodes.item(z).text))
		Next z
		FilePut(1, CInt(cnt * 4))
		For i = 0 To cnt - 1
			grabDescriptor(cNode.childNodes.item(i))
		Next i
	End Sub
	''' <summary>
	''' Nested descriptors are chosen by position: the fourth and fifth child elements are written,
	''' so the element order in the XML matters.
	''' </summary>
	Public Sub doShapeDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		grabDescriptor(xNode.childNodes.item(3))
		grabDescriptor(xNode.childNodes.item(4))
	End Sub
	Public Sub doAppearanceDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cNodes As MSXML2.IXMLDOMNodeList
		Dim i As Integer
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		cNodes = xNode.selectNodes("TextureDescriptor")
		' Exactly seven TextureDescriptor slots are written. A slot whose whole text is "[Empty
		' texture]" becomes a single Integer 0 instead of an ID, a class and a body.
		For i = 0 To 6
			If cNodes.item(i).text = "[Empty texture]" Then
				FilePut(1, 0)
			Else
				grabDescriptor(cNodes.item(i))
			End If
		Next 
		' The colour and unk_1..unk_9 are written as Doubles, then unk_10 as an Integer.
		FilePut(1, CDbl(xNode.selectSingleNode("red").text))
		FilePut(1, CDbl(xNode.selectSingleNode("green").text))
		FilePut(1, CDbl(xNode.selectSingleNode("blue").text))
		For i = 1 To 9
			FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
		Next 
		FilePut(1, CInt(xNode.selectSingleNode("unk_10").text))
	End Sub
    ''' <summary>
    ''' Writes the header, the filename with the same Len + 1 and terminator rule as other names (0
    ''' alone when empty), and the shared byte unless chk2002 is ticked.
    ''' </summary>
    Public Sub doTextureDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim fName As String
        Dim [shared] As Byte
        fName = xNode.selectSingleNode("filename").text
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        If Len(fName) > 0 Then
            FilePut(1, Len(fName) + 1)
            FilePut(1, fName, , False)
            FilePut(1, nByte)
        Else
            FilePut(1, Len(fName))
        End If
        If chk2002.Checked = False Then
            [shared] = CByte(xNode.selectSingleNode("shared").text)
            FilePut(1, [shared])
        End If
	End Sub
    ''' <summary>
    ''' Like ShapeDescriptor, picks its two nested descriptors by position: the third and fourth
    ''' child elements.
    ''' </summary>
    Public Sub doGeometryDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        grabDescriptor(xNode.childNodes.item(2))
        grabDescriptor(xNode.childNodes.item(3))
	End Sub
	''' <summary>
	''' The vertex list is written through grabDescriptor, so it gets its own object ID and class
	''' reference. After it come the vert indices as a count, a byte size at 4 per Integer, and the
	''' values.
	''' </summary>
	Public Sub doPortalDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i As Integer
		Dim cNode As MSXML2.IXMLDOMNodeList
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		grabDescriptor(xNode.selectSingleNode("PlainVertexListDescriptor"))
		cnt = xNode.selectNodes("vert").length
		FilePut(1, cnt)
		FilePut(1, (cnt * 4))
		cNode = xNode.selectNodes("vert")
		For i = 0 To cnt - 1
			FilePut(1, CInt(cNode.item(i).text))
		Next i
	End Sub
    ''' <summary>
    ''' Integers and Doubles alternate as unk_1 / unk_2..7 / unk_8 / unk_9..14, followed by a single
    ''' nested child.
    ''' </summary>
    Public Sub doBillboardDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim cNode As MSXML2.IXMLDOMNode
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        Dim i As Integer
        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
        Next
        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
        For i = 9 To 14
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
        Next
        cNode = xNode.selectSingleNode("child")
        grabDescriptor(cNode.childNodes.item(0))
    End Sub
    ''' <summary>
    ''' Three byte-sized fields unk_9..unk_11 sit between unk_8 and the Double run unk_12..unk_20.
    ''' </summary>
    Public Sub doSelfLightingDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim cNode As MSXML2.IXMLDOMNode
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        Dim i As Integer
        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
        Next
        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
        FilePut(1, CByte(xNode.selectSingleNode("unk_9").text))
        FilePut(1, CByte(xNode.selectSingleNode("unk_10").text))
        FilePut(1, CByte(xNode.selectSingleNode("unk_11").text))
        For i = 12 To 20
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & i).text))
        Next
        cNode = xNode.selectSingleNode("child")
        grabDescriptor(cNode.childNodes.item(0))
    End Sub
    ''' <summary>
    ''' Writes the same vertex, normal and texture-coordinate block as PlainVertexListDescriptor,
    ''' with an extra Integer 0 before the 3. A list of morph variables follows, each with its own
    ''' full set of morphed arrays.
    ''' </summary>
    Public Sub doRegionMorphVertexListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim strName As String
        Dim i, cnt, t As Integer
        Dim nodes As MSXML2.IXMLDOMNodeList
        Dim cNode As MSXML2.IXMLDOMNodeList
        Dim cvar As MSXML2.IXMLDOMNode
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        'Write vert_x
        cnt = xNode.selectNodes("vert_x").length
        ' The vertex count is written once, taken from vert_x. Every array after it, including y
        ' and z, writes only its own byte size at 8 per Double; 4 vertices give 4, then 32 before
        ' each array.
        FilePut(1, cnt)
        cnt = xNode.selectNodes("vert_x").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_x")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write vert_y
        cnt = xNode.selectNodes("vert_y").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_y")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write vert_z
        cnt = xNode.selectNodes("vert_z").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_z")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write unknown int
        FilePut(1, 0)
        'Write norm_x
        cnt = xNode.selectNodes("norm_x").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_x")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write norm_y
        cnt = xNode.selectNodes("norm_y").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_y")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write norm_z
        cnt = xNode.selectNodes("norm_z").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_z")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write unknown int
        FilePut(1, 0)
        'Write unknown int
        FilePut(1, 3)
        nodes = xNode.selectNodes("texturecoords")
        ' Exactly twelve texturecoords slots are written. An empty slot becomes two zero byte
        ' sizes, one for text_x and one for text_y.
        For t = 0 To 11
            If nodes.item(t).text = "" Then
                FilePut(1, 0)
                FilePut(1, 0)
            Else
                cnt = nodes.item(t).selectNodes("text_x").length
                FilePut(1, cnt * 8)
                cNode = nodes.item(t).selectNodes("text_x")
                For i = 0 To cnt - 1
                    FilePut(1, CDbl(cNode.item(i).text))
                Next i
                'Write text_y
                cnt = nodes.item(t).selectNodes("text_y").length
                FilePut(1, cnt * 8)
                cNode = nodes.item(t).selectNodes("text_y")
                For i = 0 To cnt - 1
                    FilePut(1, CDbl(cNode.item(i).text))
                Next i
            End If
        Next t
        'Write variables
        cnt = xNode.selectNodes("variable").length
        FilePut(1, cnt)
        cNode = xNode.selectNodes("variable")
        ' VB evaluates the For limit once, so reassigning cnt inside the loop for the morphed
        ' arrays does not change how many variables are written.
        For i = 0 To cnt - 1
            cvar = cNode.item(i)
            strName = cvar.selectSingleNode("varname").text
            If Len(strName) > 0 Then
                FilePut(1, Len(strName) + 1)
                FilePut(1, strName, , False)
                FilePut(1, nByte)
            Else
                FilePut(1, Len(strName))
            End If
            FilePut(1, CInt(cvar.selectSingleNode("unk_1").text))
            FilePut(1, CInt(cvar.selectSingleNode("var_value").text))
            cnt = cvar.selectNodes("morphedvert_x").length
            FilePut(1, cnt)
            cnt = cvar.selectNodes("morphedvert_x").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphedvert_x")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write morphedvert_y
            cnt = cvar.selectNodes("morphedvert_y").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphedvert_y")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write morphedvert_z
            cnt = cvar.selectNodes("morphedvert_z").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphedvert_z")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write Unknown int
            FilePut(1, 0)
            'Write morphednorm_x
            cnt = cvar.selectNodes("morphednorm_x").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphednorm_x")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write morphednorm_y
            cnt = cvar.selectNodes("morphednorm_y").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphednorm_y")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write morphednorm_z
            cnt = cvar.selectNodes("morphednorm_z").length
            FilePut(1, cnt * 8)
            nodes = cvar.selectNodes("morphednorm_z")
            For t = 0 To cnt - 1
                FilePut(1, CDbl(nodes.item(t).text))
            Next
            'Write Unknown int
            FilePut(1, 0)
            'Write morphedvert colors
            cnt = cvar.selectNodes("morphedvert_v").length
            ' Vertex colours are Integers, so their byte size is 4 per entry rather than 8.
            FilePut(1, cnt * 4)
            nodes = cvar.selectNodes("morphedvert_v")
            For t = 0 To cnt - 1
                FilePut(1, CInt(nodes.item(t).text))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Writes the header and unk_1, then the vertex count once (from vert_x) and each coordinate
    ''' and normal array as a byte size plus Doubles. A 0 is written between positions and normals
    ''' and a 3 before the twelve texture-coordinate slots.
    ''' </summary>
    Public Sub doPlainVertexListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim cnt, i, t As Integer
        Dim texNodes As MSXML2.IXMLDOMNodeList
        Dim cNode As MSXML2.IXMLDOMNodeList
        Dim nodes As MSXML2.IXMLDOMNodeList
        List1.Items.Add(xNode.nodeName)
        headName(xNode)
        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        'Write vert_x
        cnt = xNode.selectNodes("vert_x").length
        FilePut(1, cnt)
        cnt = xNode.selectNodes("vert_x").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_x")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write vert_y
        cnt = xNode.selectNodes("vert_y").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_y")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write vert_z
        cnt = xNode.selectNodes("vert_z").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("vert_z")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write unknown int
        FilePut(1, 0)
        'Write norm_x
        cnt = xNode.selectNodes("norm_x").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_x")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write norm_y
        cnt = xNode.selectNodes("norm_y").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_y")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write norm_z
        cnt = xNode.selectNodes("norm_z").length
        FilePut(1, cnt * 8)
        cNode = xNode.selectNodes("norm_z")
        For i = 0 To cnt - 1
            FilePut(1, CDbl(cNode.item(i).text))
        Next i
        'Write unknown int
        FilePut(1, 3)
        texNodes = xNode.selectNodes("texturecoords")
        For t = 0 To 11
            ' An empty slot writes two zero byte sizes so the reader still sees a text_x and a
            ' text_y array.
            If texNodes.item(t).text = "" Then
                FilePut(1, 0)
                FilePut(1, 0)
            Else
                cnt = texNodes.item(t).selectNodes("text_x").length
                FilePut(1, cnt * 8)
                cNode = texNodes.item(t).selectNodes("text_x")
                For i = 0 To cnt - 1
                    FilePut(1, CDbl(cNode.item(i).text))
                Next i
                'Write text_y
                cnt = texNodes.item(t).selectNodes("text_y").length
                FilePut(1, cnt * 8)
                cNode = texNodes.item(t).selectNodes("text_y")
                For i = 0 To cnt - 1
                    FilePut(1, CDbl(cNode.item(i).text))
                Next i
            End If
        Next t
    End Sub
	''' <summary>
	''' Only the third child element is checked for a nested strip, fan or list. If that element is
	''' none of them an Integer 0 is written in its place, so the XML's element order matters.
	''' </summary>
	Public Sub doTriFanDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i As Integer
		Dim cNode As MSXML2.IXMLDOMNodeList
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		If xNode.childNodes.item(2).nodeName = "TriFanDescriptor" Then
			grabDescriptor(xNode.selectSingleNode("TriFanDescriptor"))
		ElseIf xNode.childNodes.item(2).nodeName = "TriListDescriptor" Then 
			grabDescriptor(xNode.selectSingleNode("TriListDescriptor"))
		ElseIf xNode.childNodes.item(2).nodeName = "TriStripDescriptor" Then 
			grabDescriptor(xNode.selectSingleNode("TriStripDescriptor"))
		Else
			FilePut(1, 0)
		End If
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		cNode = xNode.selectNodes("vert")
		cnt = cNode.length
		FilePut(1, cnt)
		FilePut(1, (cnt * 4))
		For i = 0 To cnt - 1
			FilePut(1, CInt(cNode.item(i).text))
		Next i
	End Sub
	''' <summary>
	''' Uses the same layout as TriFanDescriptor: an optional nested primitive chosen by the third
	''' child, then unk_1 and the vert indices as a count, a byte size and Integers.
	''' </summary>
	Public Sub doTriStripDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i As Integer
		Dim cNode As MSXML2.IXMLDOMNodeList
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		If xNode.childNodes.item(2).nodeName = "TriFanDescriptor" Then
			grabDescriptor(xNode.selectSingleNode("TriFanDescriptor"))
		ElseIf xNode.childNodes.item(2).nodeName = "TriListDescriptor" Then 
			grabDescriptor(xNode.selectSingleNode("TriListDescriptor"))
		ElseIf xNode.childNodes.item(2).nodeName = "TriStripDescriptor" Then 
			grabDescriptor(xNode.selectSingleNode("TriStripDescriptor"))
		Else
			FilePut(1, 0)
		End If
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		cNode = xNode.selectNodes("vert")
		cnt = cNode.length
		FilePut(1, cnt)
		FilePut(1, (cnt * 4))
		For i = 0 To cnt - 1
			FilePut(1, CInt(cNode.item(i).text))
		Next 
	End Sub
	''' <summary>
	''' Has no nested primitive slot: two Integers precede the index count, the byte size and the
	''' values.
	''' </summary>
	Public Sub doTriListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim cnt, i As Integer
		Dim cNode As MSXML2.IXMLDOMNodeList
		List1.Items.Add(xNode.nodeName)
		headName(xNode)
		FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
		FilePut(1, CInt(xNode.selectSingleNode("unk_2").text))
		cNode = xNode.selectNodes("vert")
		cnt = cNode.length
		FilePut(1, cnt)
		FilePut(1, (cnt * 4))
		For i = 0 To cnt - 1
			FilePut(1, CInt(cNode.item(i).text))
		Next i
	End Sub
	''' <summary>
	''' Writes no headName block; only the Integers 1 and 0 follow the ID and class.
	''' </summary>
	Public Sub doEmptyDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
		List1.Items.Add(xNode.nodeName)
		FilePut(1, 1)
		FilePut(1, 0)
	End Sub
	''' <summary>
	''' Common header used by every writer except link, ref and empty. It puts an Integer 1, the
	''' headname as Len + 1, characters and terminator (or a bare 0 when empty), then version. For
	''' example "box" is written as 1, 4, the three characters, a zero byte, then the version.
	''' </summary>
	Public Sub headName(ByVal xNode As MSXML2.IXMLDOMNode)
		Dim hName As String
		Dim hLen As Integer
		hName = xNode.selectSingleNode("headname").text
		hLen = Len(hName)
		FilePut(1, 1)
		If hLen > 0 Then
			FilePut(1, hLen + 1)
			FilePut(1, hName, , False)
			FilePut(1, nByte)
		Else
			FilePut(1, hLen)
		End If
		FilePut(1, CInt(xNode.selectSingleNode("version").text))
	End Sub
	Private Sub Command2_Click()
		MsgBox(chk2002.CheckState)
	End Sub
	''' <summary>
	''' Clears the three logs: visited node names, reused refs and linked shapes.
	''' </summary>
	Private Sub btn_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Clear.Click
		List1.Items.Clear()
		List2.Items.Clear()
		List3.Items.Clear()
	End Sub
	Private Sub frmTalrerix_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read from the stored "Talrerix" settings; the defaults apply only while a key has never
        ' been saved.
        Dim xmlPath As String = GetSetting("Talrerix", "settings", "xmlFilePath", "c:\modelx\xml")
        Dim shapePath As String = GetSetting("Talrerix", "settings", "shapePath", "c:\modelx\shape\")
        Dim tdoPath As String = GetSetting("Talrerix", "settings", "tdoFilePath", "c:\modelx\")

        txtXmlFile.Text = xmlPath
        txtShapePath.Text = shapePath
        txtSaveFile.Text = tdoPath
	End Sub
	''' <summary>
	''' Stores the current text boxes so the next Load restores them; tdoFilePath keeps the full
	''' output file name chosen, not only a folder.
	''' </summary>
	Private Sub frmTalrerix_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call SaveSetting("Talrerix", "settings", "xmlFilePath", txtXmlFile.Text)
        Call SaveSetting("Talrerix", "settings", "shapePath", txtShapePath.Text)
        Call SaveSetting("Talrerix", "settings", "tdoFilePath", txtSaveFile.Text)
	End Sub
End Class
