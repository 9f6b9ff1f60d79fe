' Converts an XML description of a descriptor tree into a binary .3do file. Command1_Click loads
' the chosen XML, starts the output file empty, and passes the first child of the tdo element to
' grabDescriptor. grabDescriptor writes an object id and a class-table reference, then picks a
' do…Descriptor method by element name. Each of those methods writes its own fields in a fixed
' order, usually after headName, and calls grabDescriptor again for nested descriptors, so the
' file is a depth-first walk of the XML. The counter cID and the table classID are shared by the
' whole recursion and reset only when a conversion starts, and every write goes to file number 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2
Imports modUtils = XMLTo3do.utils
Friend Class frmTalrerix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the source XML; it is reloaded on every conversion, so content from an earlier run is
    ''' replaced rather than merged.
    ''' </summary>
    Public oTDO As New MSXML2.DOMDocument
    Public currNode As MSXML2.IXMLDOMNode
    ''' <summary>
    ''' Running id counter shared by objects and class-table entries: each grabDescriptor call
    ''' advances it once for the object and once more when it adds a new class name.
    ''' </summary>
    Public cID As Integer
    ''' <summary>
    ''' Class-name table indexed by the id under which each name was first written; a repeated name
    ''' is found here so that only its index is written again.
    ''' </summary>
    Private classID() As String
    ''' <summary>
    ''' Written as the terminating zero byte after every length-prefixed string; nothing in this
    ''' class assigns it, so it keeps the Byte default of 0.
    ''' </summary>
    Public nByte As Byte
    Public one As Integer

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmTalrerix
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Returns one shared form instance, creating it on first use or again after the previous
    ''' instance was disposed; the setter swaps in the given form as is.
    ''' </summary>
    Public Shared Property DefInstance() As frmTalrerix
        Get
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

#Region "Menus"
    Private Sub cmd3doBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3doBrowse.Click
        Dim file3doBrowse As New SaveFileDialog
        file3doBrowse.InitialDirectory = modUtils.GetFilePath()
        file3doBrowse.Filter = "3do files (*.3do|*.3do|All files (*.*)|*.*"
        file3doBrowse.FilterIndex = 1
        file3doBrowse.RestoreDirectory = True

        ' Only a confirmed dialog updates txtSaveFile; cancelling leaves the previous path in
        ' place.
        If file3doBrowse.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtSaveFile.Text = file3doBrowse.FileName
        End If
    End Sub

    Private Sub cmdXmlBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXmlBrowse.Click
    End Sub
#End Region

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Set up variables and etc.
        Dim objFile As Object

        ' Resetting the counter and reallocating the table means ids restart at 1 and no class
        ' names carry over from an earlier conversion in the same session.
        cID = 1
        ReDim classID(100000)
        ' A synchronous load ensures the document is complete before selectSingleNode runs;
        ' external references in the XML are not fetched.
        oTDO.async = False
        oTDO.resolveExternals = False
        oTDO.load(Me.txtXmlFile.Text)
        ' The document root must be named tdo; only its first child is converted, as the top of
        ' the descriptor tree.
        currNode = oTDO.selectSingleNode("tdo")
        currNode = currNode.firstChild

        With Me
            ' delete file if it already exists.
            Dim three2 As Short
            Dim path As String
            path = .txtSaveFile.Text
            ' Opening in Binary mode creates the file if it is missing, so the Exists check that
            ' follows finds a file to delete; the reopen then starts from zero bytes, because a
            ' Binary open by itself keeps the old contents and a shorter new output would leave
            ' old bytes at the end.
            objFile = FreeFile()
            FileOpen(objFile, path, OpenMode.Binary)
            Dim yy As Object
            FileClose(CInt(objFile))
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
            three2 = FreeFile()
            ' The conversion methods write to file number 1 rather than to three2, so this open is
            ' expected to be the one holding that number.
            FileOpen(three2, path, OpenMode.Binary)

            'make supposed to be top node???
            ' PRAY THAT GROUP IS THE TOP NODE!!!!!!!!!!!!!!!!!!! please!!!!!
            Try
                ' grabDescriptor recurses through the whole tree from here. Any missing element or
                ' unparsable number throws out of the recursion, leaving a partially written file.
                grabDescriptor(currNode)
            Finally
                ' The output file is closed on both success and failure, so a failed run does not
                ' keep it locked.
                FileClose(three2)
            End Try

            yy = Nothing
            currNode = Nothing
            MsgBox("done")
        End With
    End Sub

    ''' <summary>
    ''' Because this also writes the name to file 1, calling it during a conversion would insert
    ''' extra bytes into the output stream.
    ''' </summary>
    Public Sub pushDesc()
        'This is a debugging tool that prints out the current nodes node name and it's class name
        Dim tmp As MSXML2.IXMLDOMNode

        tmp = currNode
        MsgBox(tmp.firstChild.nodeName)

        FilePut(1, tmp.firstChild.nodeName)
    End Sub

#Region "3do Conversion"
    ''' <summary>
    ''' Writes every descriptor's prefix: a new object id, then a class reference. The first time a
    ''' name appears, that reference is followed by the name itself. Trace from a fresh run: the top
    ''' GroupDescriptor writes id 1 (cID becomes 2), stores the name at classID(2), writes 2, then
    ''' 16, the name and a zero byte, leaving cID at 3. A later GroupDescriptor writes its own id
    ''' and then just 2.
    ''' </summary>
    Public Sub grabDescriptor(ByVal loopNode As MSXML2.IXMLDOMNode)
        'this looks at the node name and using a select case
        'statement deduces the class of node and calls the
        'proper class grabber
        Dim exists As Boolean
        Dim iName As String
        Dim i As Integer

        exists = False
        iName = loopNode.nodeName

        FilePut(1, cID)
        cID = cID + 1

        ' Scans the whole table on every call; unfilled slots hold Nothing and do not match a real
        ' node name.
        For i = 1 To UBound(classID)
            If classID(i) = iName Then
                ' This point it saving the location of the descriptor in the class list (I'm sure there 
                ' is a deeper explanation in the file format but haven't gotten my hands on it)
                FilePut(1, i)

                exists = True
                Exit For
            End If
        Next

        If Not exists Then
            ' cID has already been advanced past the object id, so the name is stored under the
            ' next number, and that same number is written as its class reference.
            classID(cID) = iName
            'This point it saving the location of the descriptor in the class list (I'm sure there 
            ' is a deeper explanation in the file format but haven't gotten my hands on it)
            FilePut(1, cID)

            ' The length counts the trailing zero byte, for example 15 characters of
            ' GroupDescriptor give 16.
            FilePut(1, Len(iName) + 1) ' length of string + null byte!

            FilePut(1, iName, -1L, False)
            FilePut(1, nByte) 'null terminator!
            cID = cID + 1
        End If

        ' A name not listed here still gets its id and class entry, but no body is written after
        ' them.
        Select Case iName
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
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Layout: header from headName, Integer unk_1, six Doubles unk_2..unk_7, Integer unk_8, child
    ''' count, byte size of the child array, then each child descriptor in full.
    ''' </summary>
    Sub doGroupDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i As Integer
        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))

        Dim chList As MSXML2.IXMLDOMNode
        chList = xNode.selectSingleNode("children")

        Dim childCount As Integer
        childCount = chList.childNodes.length

        FilePut(1, childCount)

        ' Byte size of an array of 4-byte entries, so three children give 12.
        FilePut(1, childCount * 4)

        Dim index As Integer
        ' Children are written in document order, and each subtree is finished before the next
        ' begins.
        For index = 0 To childCount - 1
            grabDescriptor(chList.childNodes.item(index))
        Next
    End Sub

    ''' <summary>
    ''' Same opening as a group, but the child count is followed by Doubles unk_9..unk_11, a single
    ''' byte unk_12 and one Double switch value per child, before the child array itself.
    ''' </summary>
    Sub doLodSwitchDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim i As Integer
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))

        Dim chList As MSXML2.IXMLDOMNode
        chList = xNode.selectSingleNode("children")

        Dim childCount As Integer
        childCount = chList.childNodes.length

        FilePut(1, childCount)

        For i = 9 To 11
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CByte(xNode.selectSingleNode("unk_12").text))
        ' Eight bytes per switch value; the switch_1 to switch_N elements must exist for every
        ' child, numbered from 1.
        FilePut(1, childCount * 8)

        For i = 1 To childCount
            FilePut(1, CDbl(xNode.selectSingleNode("switch_" & CStr(i)).text))
        Next

        FilePut(1, childCount * 4)

        Dim index As Integer
        For index = 0 To childCount - 1
            grabDescriptor(chList.childNodes.item(index))
        Next
    End Sub

    ''' <summary>
    ''' Layout: header, fourteen Integers unk_1..unk_14, translation x, y, z and rotation x, y, z as
    ''' Doubles, then exactly one nested descriptor.
    ''' </summary>
    Sub doTransformDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        ' These middle values are all read and written as 4-byte Integers, unlike the Doubles used
        ' at the same positions in other descriptors.
        For i As Integer = 2 To 13
            FilePut(1, CInt(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_14").text))

        FilePut(1, CDbl(xNode.selectSingleNode("trans_x").text))
        FilePut(1, CDbl(xNode.selectSingleNode("trans_y").text))
        FilePut(1, CDbl(xNode.selectSingleNode("trans_z").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_x").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_y").text))
        FilePut(1, CDbl(xNode.selectSingleNode("rot_z").text))

        Dim transChild As MSXML2.IXMLDOMNode
        ' The nested descriptor is the first node inside the child element; any further nodes
        ' there are ignored.
        transChild = xNode.selectSingleNode("child")
        grabDescriptor(transChild.childNodes.item(0))
    End Sub

    ''' <summary>
    ''' Layout: header, Integer unk_1, Doubles unk_2..unk_7, Integer unk_8, state name, an optional
    ''' shared byte, child count, Integers unk_9 and unk_10, the state array, then the children.
    ''' </summary>
    Sub doStateSwitchDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text)) 'unk1

        Dim i As Integer
        For i = 2 To 7 ' unks double
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text)) ' unk int

        Dim stateNameString As String, [shared] As Byte
        stateNameString = xNode.selectSingleNode("statename").text 'state name
        ' An empty state name is written as a single 0 length with no zero byte; otherwise the
        ' length includes the terminator.
        If Len(stateNameString) > 0 Then
            FilePut(1, Len(stateNameString) + 1)
            FilePut(1, stateNameString, -1L, False)
            FilePut(1, nByte)
        Else
            FilePut(1, Len(stateNameString))
        End If

        ' CheckState 0 means unchecked, so the shared byte is written only when chk2002 is
        ' unchecked and the record is otherwise one byte shorter.
        If chk2002.CheckState = 0 Then
            [shared] = CByte(xNode.selectSingleNode("shared").text)
            FilePut(1, [shared])
        End If

        Dim chList As MSXML2.IXMLDOMNode
        chList = xNode.selectSingleNode("children")

        Dim childCount As Integer
        childCount = chList.childNodes.length

        ' The count is written here, but the children themselves come only after the state array
        ' below.
        FilePut(1, childCount)

        FilePut(1, CInt(xNode.selectSingleNode("unk_9").text))
        FilePut(1, CInt(xNode.selectSingleNode("unk_10").text))

        ' Get State Array
        Dim statenode As MSXML2.IXMLDOMNode, stateCount As Integer
        statenode = xNode.selectSingleNode("stateArray")
        stateCount = statenode.childNodes.length

        ' Every child of stateArray counts, and its values are read from elements numbered unk_1
        ' to unk_N, each written as an 8-byte Double.
        FilePut(1, stateCount * 8)
        For i = 1 To stateCount
            FilePut(1, CDbl(statenode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, childCount * 4)
        For i = 0 To childCount - 1
            grabDescriptor(chList.childNodes.item(i))
        Next
    End Sub

    ''' <summary>
    ''' Layout: header, Integer unk_1, then the appearance and the geometry as nested descriptors;
    ''' the reader sees them in this order regardless of their order in the XML.
    ''' </summary>
    Public Sub doShapeDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text)) ' write unk

        grabDescriptor(xNode.selectSingleNode("AppearanceDescriptor")) 'calls grabDescriptor on the appearance
        grabDescriptor(xNode.selectSingleNode("GeometryDescriptor")) ' this calls the grabber on the geom

    End Sub

    ''' <summary>
    ''' Layout: header, seven texture slots, then red, green, blue and nine more Doubles, ending
    ''' with Integer unk_10.
    ''' </summary>
    Public Sub doAppearanceDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        Dim textureList As MSXML2.IXMLDOMNodeList
        Dim i As Integer
        textureList = xNode.selectNodes("TextureDescriptor")

        ' Exactly seven TextureDescriptor elements are expected; fewer make item return Nothing
        ' and the text access fail.
        For i = 0 To 6
            ' A slot whose whole text equals this placeholder is written as a single Integer 0
            ' instead of a full descriptor with id and class entry.
            If textureList.item(i).text = "[Empty texture]" Then
                FilePut(1, 0)
            Else
                grabDescriptor(textureList.item(i))
            End If
        Next

        'unks
        FilePut(1, CDbl(xNode.selectSingleNode("red").text))
        FilePut(1, CDbl(xNode.selectSingleNode("green").text))
        FilePut(1, CDbl(xNode.selectSingleNode("blue").text))
        For i = 1 To 9
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_10").text))
    End Sub

    ''' <summary>
    ''' Layout: header, the filename as a length-prefixed string (a single 0 when empty), then the
    ''' shared byte unless chk2002 is checked.
    ''' </summary>
    Public Sub doTextureDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim textProp As String, [shared] As Byte
        ' textureproperty made null terminated string
        textProp = xNode.selectSingleNode("filename").text
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        If Len(textProp) > 0 Then
            FilePut(1, Len(textProp) + 1)
            FilePut(1, textProp, -1L, False)
            FilePut(1, nByte)
        Else
            FilePut(1, Len(textProp))
        End If

        If chk2002.CheckState = 0 Then
            [shared] = CByte(xNode.selectSingleNode("shared").text)
            FilePut(1, [shared])
        End If
    End Sub

    ''' <summary>
    ''' Children are taken by position, not by name: the third child node is written first and the
    ''' fourth second, so element order in the XML decides what is written.
    ''' </summary>
    Public Sub doGeometryDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)
        headName(xNode)

        grabDescriptor(xNode.childNodes.item(2))

        ' verts!!!!!!!!!
        grabDescriptor(xNode.childNodes.item(3))

    End Sub

    ''' <summary>
    ''' Layout: header, Integer unk_1, a nested vertex list, then the vert count, its byte size and
    ''' each vert as an Integer.
    ''' </summary>
    Sub doPortalDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)
        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        grabDescriptor(xNode.selectSingleNode("PlainVertexListDescriptor"))

        Dim nu As Integer, list As MSXML2.IXMLDOMNodeList
        ' Five vert elements give a count of 5 followed by a size of 20.
        nu = xNode.selectNodes("vert").length
        FilePut(1, nu)
        FilePut(1, nu * 4)

        list = xNode.selectNodes("vert")

        For i As Integer = 0 To nu - 1
            FilePut(1, CInt(list.item(i).text))
        Next

    End Sub

    ''' <summary>
    ''' Layout: header, Integer unk_1, Doubles unk_2..unk_7, Integer unk_8, Doubles unk_9..unk_14,
    ''' then one nested descriptor taken from the child element.
    ''' </summary>
    Sub doBillboardDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i As Integer
        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))

        For i = 9 To 14
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        Dim bbchild As MSXML2.IXMLDOMNode
        bbchild = xNode.selectSingleNode("child")

        grabDescriptor(bbchild.childNodes.item(0))
    End Sub

    ''' <summary>
    ''' Same opening as a billboard up to unk_8, followed by three single bytes, Doubles
    ''' unk_12..unk_20 and one nested descriptor.
    ''' </summary>
    Sub doSelfLightingDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i As Integer
        For i = 2 To 7
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        FilePut(1, CInt(xNode.selectSingleNode("unk_8").text))
        ' CByte accepts only 0 to 255, so larger values in these elements throw.
        FilePut(1, CByte(xNode.selectSingleNode("unk_9").text))
        FilePut(1, CByte(xNode.selectSingleNode("unk_10").text))
        FilePut(1, CByte(xNode.selectSingleNode("unk_11").text))

        For i = 12 To 20
            FilePut(1, CDbl(xNode.selectSingleNode("unk_" & CStr(i)).text))
        Next

        Dim bbchild As MSXML2.IXMLDOMNode
        bbchild = xNode.selectSingleNode("child")

        grabDescriptor(bbchild.childNodes.item(0))
    End Sub

    ''' <summary>
    ''' Layout: header, Integer unk_1, vertex count, size-prefixed x, y and z arrays, a 0, normal
    ''' arrays, another 0, the constant 3, twelve texture-coordinate slots, then the morph
    ''' variables.
    ''' </summary>
    Sub doRegionMorphVertexListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i, nu As Integer, list, scolist As MSXML2.IXMLDOMNodeList
        nu = xNode.selectNodes("vert_x").length
        ' The vertex count is taken from vert_x only; each axis array still writes its own size
        ' from its own element count.
        FilePut(1, nu)

        'vert x
        nu = xNode.selectNodes("vert_x").length
        ' Each array is prefixed with its size in bytes, so four vertices give 32 before four
        ' Doubles.
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_x")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'vert y
        nu = xNode.selectNodes("vert_y").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_y")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'vert z
        nu = xNode.selectNodes("vert_z").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_z")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next


        FilePut(1, 0)


        'normal x
        nu = xNode.selectNodes("norm_x").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_x")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'normal y
        nu = xNode.selectNodes("norm_y").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_y")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'normal z
        nu = xNode.selectNodes("norm_z").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_z")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        FilePut(1, 0)

        ' num texture coord sets
        FilePut(1, 3)

        'texture coords

        scolist = xNode.selectNodes("texturecoords")
        ' Twelve texturecoords elements are read regardless of the constant written just before; a
        ' missing one makes item return Nothing and the text access fail.
        For i = 0 To 11

            'If texture coords empty write two zeros
            If scolist.item(i).text = "" Then
                ' An empty slot is written as two zero array sizes, one for x and one for y.
                FilePut(1, 0)
                FilePut(1, 0)
            Else

                'texture coords x
                nu = scolist.item(i).selectNodes("text_x").length
                FilePut(1, nu * 8)
                list = scolist.item(i).selectNodes("text_x")
                For k As Integer = 0 To nu - 1
                    FilePut(1, CDbl(list.item(k).text))
                Next

                'texture coords y
                nu = scolist.item(i).selectNodes("text_y").length
                FilePut(1, nu * 8)
                list = scolist.item(i).selectNodes("text_y")
                For k As Integer = 0 To nu - 1
                    FilePut(1, CDbl(list.item(k).text))
                Next
            End If
        Next


        Dim varstring As String
        Dim scpnodes As MSXML2.IXMLDOMNodeList
        Dim varCount As Integer
        ' Each variable element becomes one record: name, two Integers, morphed vertex count, x,
        ' y, z arrays, a 0, normal arrays, another 0, then an Integer array.
        varCount = xNode.selectNodes("variable").length
        FilePut(1, varCount)

        scpnodes = xNode.selectNodes("variable")

        Dim currvarnode As MSXML2.IXMLDOMNode

        For i = 0 To varCount - 1
            currvarnode = scpnodes.item(i)

            'morph variable string
            varstring = currvarnode.selectSingleNode("varname").text
            ' An empty variable name is written as a single 0 length with no zero byte.
            If Len(varstring) > 0 Then
                FilePut(1, Len(varstring) + 1)
                FilePut(1, varstring, -1L, False)
                FilePut(1, nByte)
            Else
                FilePut(1, Len(varstring))
            End If


            'int 
            FilePut(1, CInt(currvarnode.selectSingleNode("unk_1").text))

            FilePut(1, CInt(currvarnode.selectSingleNode("var_value").text))

            'vert x
            nu = currvarnode.selectNodes("morphedvert_x").length
            ' As at the top level, the count comes from the x elements alone.
            FilePut(1, nu)
            'vert x
            nu = currvarnode.selectNodes("morphedvert_x").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphedvert_x")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            'vert y
            nu = currvarnode.selectNodes("morphedvert_y").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphedvert_y")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            'vert z
            nu = currvarnode.selectNodes("morphedvert_z").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphedvert_z")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            FilePut(1, 0)
            'normal x
            nu = currvarnode.selectNodes("morphednorm_x").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphednorm_x")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            'normal y
            nu = currvarnode.selectNodes("morphednorm_y").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphednorm_y")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            'normal z
            nu = currvarnode.selectNodes("morphednorm_z").length
            FilePut(1, nu * 8)
            list = currvarnode.selectNodes("morphednorm_z")
            For k As Integer = 0 To nu - 1
                FilePut(1, CDbl(list.item(k).text))
            Next

            FilePut(1, 0)
            'vert v
            nu = currvarnode.selectNodes("morphedvert_v").length
            ' These values are Integers, so the size is four bytes per entry rather than eight.
            FilePut(1, nu * 4)
            list = currvarnode.selectNodes("morphedvert_v")
            For k As Integer = 0 To nu - 1
                FilePut(1, CInt(list.item(k).text))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same layout as the region-morph list up to the texture slots, except that no 0 is written
    ''' between the normals and the constant 3, and no variable records follow.
    ''' </summary>
    Public Sub doPlainVertexListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i, nu As Integer, list, scolist As MSXML2.IXMLDOMNodeList
        nu = xNode.selectNodes("vert_x").length
        FilePut(1, nu)

        'vert x
        nu = xNode.selectNodes("vert_x").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_x")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'vert y
        nu = xNode.selectNodes("vert_y").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_y")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'vert z
        nu = xNode.selectNodes("vert_z").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("vert_z")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next


        FilePut(1, 0)


        'normal x
        nu = xNode.selectNodes("norm_x").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_x")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'normal y
        nu = xNode.selectNodes("norm_y").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_y")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        'normal z
        nu = xNode.selectNodes("norm_z").length
        FilePut(1, nu * 8)
        list = xNode.selectNodes("norm_z")
        For i = 0 To nu - 1
            FilePut(1, CDbl(list.item(i).text))
        Next

        ' num texture coord sets
        FilePut(1, 3)

        'texture coords

        scolist = xNode.selectNodes("texturecoords")

        ' Twelve slots are read here too; empty ones become two zero sizes.
        For i = 0 To 11

            'If texture coords empty write two zeros
            If scolist.item(i).text = "" Then
                FilePut(1, 0)
                FilePut(1, 0)
            Else

                'texture coords x
                nu = scolist.item(i).selectNodes("text_x").length
                FilePut(1, nu * 8)
                list = scolist.item(i).selectNodes("text_x")
                For k As Integer = 0 To nu - 1
                    FilePut(1, CDbl(list.item(k).text))
                Next

                'texture coords y
                nu = scolist.item(i).selectNodes("text_y").length
                FilePut(1, nu * 8)
                list = scolist.item(i).selectNodes("text_y")
                For k As Integer = 0 To nu - 1
                    FilePut(1, CDbl(list.item(k).text))
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Layout: header, an optional nested triangle descriptor, Integer unk_1, vert count, its byte
    ''' size, then each vert as an Integer.
    ''' </summary>
    Sub doTriFanDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        'Check to see if there's a child.  A tri fan always has a child!
        If xNode.childNodes.item(2).nodeName = "TriFanDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriFanDescriptor"))
        ElseIf xNode.childNodes.item(2).nodeName = "TriListDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriListDescriptor"))
        ElseIf xNode.childNodes.item(2).nodeName = "TriStripDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriStripDescriptor"))
            Debug.Print("Potential error GO NOW!")
        Else
            FilePut(1, 0)
        End If

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim i, nu As Integer, list As MSXML2.IXMLDOMNodeList

        nu = xNode.selectNodes("vert").length
        list = xNode.selectNodes("vert")

        FilePut(1, nu)
        ' Indices are 4-byte Integers, so six verts give a size of 24.
        FilePut(1, nu * 4)

        For i = 0 To nu - 1
            FilePut(1, CInt(list.item(i).text))
        Next
    End Sub

    ''' <summary>
    ''' Same layout and nesting rule as a triangle fan.
    ''' </summary>
    Sub doTriStripDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        If xNode.childNodes.item(2).nodeName = "TriFanDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriFanDescriptor"))
        ElseIf xNode.childNodes.item(2).nodeName = "TriListDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriListDescriptor"))
        ElseIf xNode.childNodes.item(2).nodeName = "TriStripDescriptor" Then
            grabDescriptor(xNode.selectSingleNode("TriStripDescriptor"))
            Debug.Print("Potential error GO NOW!")
        Else
            FilePut(1, 0)
        End If

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))

        Dim t, p As Integer, list As MSXML2.IXMLDOMNodeList
        list = xNode.selectNodes("vert")
        t = list.length
        FilePut(1, t)
        FilePut(1, t * 4)

        For p = 0 To t - 1
            FilePut(1, CInt(list.item(p).text))
        Next
    End Sub

    ''' <summary>
    ''' Layout: header, Integers unk_1 and unk_2, vert count, its byte size, then each vert; no
    ''' nested descriptor is checked for.
    ''' </summary>
    Sub doTriListDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        headName(xNode)

        FilePut(1, CInt(xNode.selectSingleNode("unk_1").text))
        FilePut(1, CInt(xNode.selectSingleNode("unk_2").text))

        Dim t, p As Integer, list As MSXML2.IXMLDOMNodeList
        list = xNode.selectNodes("vert")
        t = list.length
        FilePut(1, t)
        FilePut(1, t * 4)

        For p = 0 To t - 1
            FilePut(1, CInt(list.item(p).text))
        Next
    End Sub

    ''' <summary>
    ''' Unlike the other descriptors, this one writes no header; grabDescriptor has already written
    ''' its id and class entry.
    ''' </summary>
    Public Sub doEmptyDescriptor(ByVal xNode As MSXML2.IXMLDOMNode)
        List1.Items.Add(xNode.nodeName)

        ' Both literals are Integers, so this writes 4 bytes for 1 and 4 bytes for 0.
        FilePut(1, 1)
        ' 0 the null byte
        FilePut(1, 0)
    End Sub

    ''' <summary>
    ''' Writes the common header: Integer 1, the headname element as a length-prefixed string, then
    ''' the version element as an Integer. For example, "abc" gives 4, abc and a zero byte.
    ''' </summary>
    Sub headName(ByVal xNode As MSXML2.IXMLDOMNode)
        Dim Hname As String, length As Integer
        Hname = xNode.selectSingleNode("headname").text 'header name
        length = Len(Hname)
        ' The same value 1 is written for every descriptor, whatever the XML contains.
        FilePut(1, 1) 'change to reflect version num
        If length > 0 Then
            FilePut(1, length + 1)
            FilePut(1, Hname, -1L, False)
            FilePut(1, nByte)
        Else
            ' An empty name is written as a single 0 length with no zero byte after it.
            FilePut(1, length)
        End If

        FilePut(1, CInt(xNode.selectSingleNode("version").text)) 'vn
    End Sub
#End Region

    ''' <summary>
    ''' Shows chk2002's numeric state, where 0 is unchecked and 1 is checked, which is the value the
    ''' texture and state-switch writers test.
    ''' </summary>
    Private Sub Command2_Click()
        MsgBox(chk2002.CheckState)
    End Sub

End Class
