' Wraps one appearance element of an XML document. The constructor reads its child elements in a
' fixed order into fields and seven texture descriptors. LoadListView and UpdateProp show and edit
' those fields by label, and Save writes them back into the same children in the same order.
' LoadTreeView attaches the object to a tree node, and for preview CreateGeometry loads the first
' descriptor's image into a Direct3D texture and builds a screen-sized quad that Render draws.
' Render draws nothing until CreateGeometry has produced a texture.
Imports System
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class ApperanceDesc
	Private headname As String
	Private version As Integer
	''' <summary>
	''' Declared with eight slots, but the constructor, LoadTreeView and Save only touch indexes 0
	''' to 6, so index 7 stays Nothing.
	''' </summary>
	Private TextureDesc(7) As TextureDesc
	Private red As Integer
	Private green As Integer
	Private blue As Integer
	Private unk_1 As Double
	Private unk_2 As Double
	Private unk_3 As Double
	Private unk_4 As Double
	Private unk_5 As Double
	Private unk_6 As Double
	Private unk_7 As Double
	Private unk_8 As Double
	Private unk_9 As Double
	Private unk_10 As Double

	''' <summary>
	''' The appearance element itself; Save rewrites its children in place rather than creating new
	''' ones.
	''' </summary>
	Private xmlNode As XmlNode
	Private curNode As TreeNode

	Private ref As String
	Private xmlRef As XmlAttribute

	''' <summary>
	''' Native routine called by ReadMip with the output path, the extracted data bytes, their
	''' length and header values read from the MIP file.
	''' </summary>
	Public Declare Function fnDecompress2File Lib "dll.dll" (ByRef filename As String, ByVal o As Object, ByVal inLen As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Compressed As Integer, ByVal SubType As Integer) As Integer

	''' <summary>
	''' Children are read purely by position, so the XML must hold headname, version, seven texture
	''' elements, red, green, blue and then ten numeric values, in that order.
	''' </summary>
	Public Sub New(ByVal _xmlNode As XmlNode)
		xmlNode = _xmlNode
		xmlRef = xmlNode.Attributes("ref")
		' SetRefToZero creates the attribute with value "0" when it is absent, so xmlRef is never
		' Nothing when its Value is read on the next line.
		If xmlRef Is Nothing Then SetRefToZero()
		ref = xmlRef.Value

		Dim curNode As XmlNode = xmlNode.FirstChild

		headname = CStr(GetValue(curNode))
		curNode = curNode.NextSibling
		version = CInt(GetValue(curNode))
		Dim i As Integer
		' Each TextureDesc takes its own child element; the cursor advances seven times, leaving
		' it on the last texture element before red is read.
		For i = 0 To 6
			curNode = curNode.NextSibling
			TextureDesc(i) = New TextureDesc(curNode)
		Next
		curNode = curNode.NextSibling
		red = CInt(GetValue(curNode))
		curNode = curNode.NextSibling
		green = CInt(GetValue(curNode))
		curNode = curNode.NextSibling
		blue = CInt(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_1 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_2 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_3 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_4 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_5 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_6 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_7 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_8 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_9 = CDbl(GetValue(curNode))
		curNode = curNode.NextSibling
		unk_10 = CDbl(GetValue(curNode))
	End Sub

	Public Function GetRed()
		Return red
	End Function

	Public Function GetGreen()
		Return green
	End Function

	Public Function GetBlue()
		Return blue
	End Function

	Public Function GetUnk1()
		Return unk_1
	End Function

	Public Function GetUnk2()
		Return unk_2
	End Function

	Public Function GetUnk3()
		Return unk_3
	End Function

	Public Function GetUnk4()
		Return unk_4
	End Function

	Public Function GetUnk5()
		Return unk_5
	End Function

	Public Function GetUnk6()
		Return unk_6
	End Function

	Public Function GetUnk7()
		Return unk_7
	End Function

	Public Function GetUnk8()
		Return unk_8
	End Function

	Public Function GetUnk9()
		Return unk_9
	End Function

	Public Function GetUnk10()
		Return unk_10
	End Function

	''' <summary>
	''' Row indexes 0 to 15 are hard-coded, so the list view is expected to be empty on entry; the
	''' labels added here are the keys UpdateProp matches.
	''' </summary>
	Public Sub LoadListView(ByVal _lv As ListView)
		_lv.Items.Add("headname")
		_lv.Items(0).SubItems.Add(headname)
		_lv.Items.Add("version")
		_lv.Items(1).SubItems.Add(CStr(version))
		_lv.Items.Add("Red")
		_lv.Items(2).SubItems.Add(CStr(red))
		_lv.Items.Add("Green")
		_lv.Items(3).SubItems.Add(CStr(green))
		_lv.Items.Add("Blue")
		_lv.Items(4).SubItems.Add(CStr(blue))
		_lv.Items.Add("Unk 1")
		_lv.Items(5).SubItems.Add(CStr(unk_1))
		_lv.Items.Add("Unk 2")
		_lv.Items(6).SubItems.Add(CStr(unk_2))
		_lv.Items.Add("Unk 3")
		_lv.Items(7).SubItems.Add(CStr(unk_3))
		_lv.Items.Add("Unk 4")
		_lv.Items(8).SubItems.Add(CStr(unk_4))
		_lv.Items.Add("Unk 5")
		_lv.Items(9).SubItems.Add(CStr(unk_5))
		_lv.Items.Add("Unk 6")
		_lv.Items(10).SubItems.Add(CStr(unk_6))
		_lv.Items.Add("Unk 7")
		_lv.Items(11).SubItems.Add(CStr(unk_7))
		_lv.Items.Add("Unk 8")
		_lv.Items(12).SubItems.Add(CStr(unk_8))
		_lv.Items.Add("Unk 9")
		_lv.Items(13).SubItems.Add(CStr(unk_9))
		_lv.Items.Add("Unk 10")
		_lv.Items(14).SubItems.Add(CStr(unk_10))
		_lv.Items.Add("ref")
		_lv.Items(15).SubItems.Add(ref)
	End Sub

	''' <summary>
	''' An unknown label matches no case and changes nothing. A value that CInt or CDbl cannot
	''' convert raises an exception that is caught here, so the field keeps its old value and only a
	''' message box appears.
	''' </summary>
	Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
		Try
			Select Case _prop
				Case "headname"
					headname = _editValue
				Case "version"
					version = CInt(_editValue)
				Case "Red"
					red = CInt(_editValue)
				Case "Green"
					green = CInt(_editValue)
				Case "Blue"
					blue = CInt(_editValue)
				Case "Unk 1"
					unk_1 = CDbl(_editValue)
				Case "Unk 2"
					unk_2 = CDbl(_editValue)
				Case "Unk 3"
					unk_3 = CDbl(_editValue)
				Case "Unk 4"
					unk_4 = CDbl(_editValue)
				Case "Unk 5"
					unk_5 = CDbl(_editValue)
				Case "Unk 6"
					unk_6 = CDbl(_editValue)
				Case "Unk 7"
					unk_7 = CDbl(_editValue)
				Case "Unk 8"
					unk_8 = CDbl(_editValue)
				Case "Unk 9"
					unk_9 = CDbl(_editValue)
				Case "Unk 10"
					unk_10 = CDbl(_editValue)
				Case "ref"
					ref = _editValue
			End Select
		Catch ex As Exception
			MsgBox("Error Occured")
		End Try
	End Sub

	''' <summary>
	''' Returns an empty string for every label except the three colour rows.
	''' </summary>
	Public Function SetHint(ByVal _prop As String) As String
		Dim retString As String = ""
		Select Case _prop
			Case "Red", "Green", "Blue"
				retString = "Always seen them at 1, not sure what happens if set to 0"
		End Select
		Return retString
	End Function

	Public Function GetTextureDescBMP(ByVal index As Integer)
		Return TextureDesc(index).GetBmpFilename
	End Function

	Public Function GetTextureDescMIP(ByVal index As Integer)
		Return TextureDesc(index).GetMipFilename()
	End Function
	Public Function GetTextureDescDDS(ByVal index As Integer)
		Return TextureDesc(index).GetDDSFilename
	End Function

	Public Sub LoadTreeView(ByVal _parent As TreeNode)
		curNode = New TreeNode("Appearance")
		_parent.Nodes.Add(curNode)
		' Storing the instance in Tag lets code holding the tree node reach this object.
		curNode.Tag = Me

		Dim i As Integer
		For i = 0 To 6
			TextureDesc(i).LoadTreeView(curNode)
		Next
	End Sub

	''' <summary>
	''' Must walk the children in the same order as the constructor. The loop still advances the
	''' cursor once per texture element even though each TextureDesc saves through its own node, so
	''' red lands on the right child.
	''' </summary>
	Public Sub Save()
		Dim curNode As XmlNode = xmlNode.FirstChild

		SetValue(curNode, headname)
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(version))

		Dim i As Integer
		For i = 0 To 6
			curNode = curNode.NextSibling
			TextureDesc(i).Save()
		Next
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(red))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(green))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(blue))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_1))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_2))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_3))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_4))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_5))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_6))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_7))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_8))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_9))
		curNode = curNode.NextSibling
		SetValue(curNode, CStr(unk_10))
		' Writes the possibly edited ref back to the attribute that the constructor or
		' SetRefToZero guaranteed exists.
		xmlRef.Value = ref
	End Sub

	Public Function GetXmlNode()
		Return xmlNode
	End Function

	Public Function GetRadius() As Double
	End Function

	''' <summary>
	''' Filled by CreateGeometry; while it is Nothing, Render skips all drawing.
	''' </summary>
	Private texture As Texture = Nothing
	Private background As VertexBuffer = Nothing
	''' <summary>
	''' Back buffer size captured in CreateGeometry; it sets both the quad's extent and the camera
	''' distance.
	''' </summary>
	Private width As Single
	Private height As Single

	Public Sub Render(ByVal device As Device)
		If (texture Is Nothing) = False Then
			' The quad sits at z = 1 and the field of view is 45 degrees. For a height of 600 the
			' camera is at z = -780, so the quad is 781 units away. The visible half-height there
			' is about 781 × 0.414 ≈ 323, against the quad's 300, so the image fills roughly 93%
			' of the view vertically.
			Dim camera As New Vector3(0, 0, -height * 1.3)
			Dim lookAt As New Vector3(0, 0, 0)
			Dim upDir As New Vector3(0, 1, 0)
			Dim ratio As Single

			Dim viewMatrix As Matrix
			Dim projMatrix As Matrix
			Dim worldMatrix As Matrix

			worldMatrix = Matrix.Identity

			viewMatrix = Matrix.LookAtLH(camera, lookAt, upDir)
			ratio = width / height

			projMatrix = Matrix.PerspectiveFovLH(Math.PI / 4, ratio, 1.0F, 3000.0F)
			device.Transform.World = worldMatrix
			device.Transform.View = viewMatrix
			device.Transform.Projection = projMatrix

			device.SetTexture(0, texture)
			' SelectArg1 with TextureColor shows the texture's colour unlit, ignoring vertex
			' colour.
			device.TextureState(0).ColorOperation = TextureOperation.SelectArg1
			device.TextureState(0).ColorArgument1 = TextureArgument.TextureColor

			device.VertexFormat = CustomVertex.PositionTextured.Format
			device.SetStreamSource(0, background, 0)
			' Two triangles from the four-vertex strip built in BackGroundCreated: vertices 0,1,2
			' and 1,2,3.
			device.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 2)
		End If
	End Sub

	Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
		Return False
	End Function

	Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
	End Sub

	Public Sub Del()
	End Sub

	Public Sub LinkRefresh(ByVal _load As Boolean)
	End Sub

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
	End Sub

	Public Sub CreateGeometry(ByVal device As Device)
		Dim imgdir As String = GetImageDir()
		' Prefers the MIP file of texture slot 0, loading the .dds path that ReadMip returns. If
		' it is missing, the BMP of the same slot is used; if neither exists, texture stays
		' Nothing.
		Dim filename As String = imgdir + "\" + GetTextureDescMIP(0)

		If System.IO.File.Exists(filename) Then
			filename = ReadMip(filename)
			texture = TextureLoader.FromFile(device, filename)
		Else
			filename = imgdir + "\" + GetTextureDescBMP(0)
			If System.IO.File.Exists(filename) Then
				texture = TextureLoader.FromFile(device, filename)
			End If
		End If
		width = device.PresentationParameters.BackBufferWidth
		height = device.PresentationParameters.BackBufferHeight
		' A Pool.Default buffer has to be refilled whenever Direct3D recreates it, so the Created
		' handler is attached. It is also called once directly, because the buffer already exists
		' before the handler is added.
		background = New VertexBuffer(GetType(CustomVertex.PositionTextured), 4, device, Usage.WriteOnly, CustomVertex.PositionTextured.Format, Pool.Default)
		AddHandler background.Created, AddressOf BackGroundCreated
		BackGroundCreated(background, Nothing)
	End Sub

	''' <summary>
	''' Scans the whole file for the four-byte marker, reads a header at fixed offsets around it,
	''' copies the data that follows and hands it to fnDecompress2File. Returns the input path with
	''' its last four characters replaced by ".dds", so "tex.mip" becomes "tex.dds".
	''' </summary>
	Private Function ReadMip(ByVal _textfile As String) As String
		Dim file As System.IO.FileStream
		file = System.IO.File.OpenRead(_textfile)
		Try
		Dim filelen As Integer = CInt(file.Length)

		Dim br As New System.IO.BinaryReader(file)

		Dim flags, mipMapCount, height, ddsDataSize As Integer
		Dim ignore2 As Byte()
		Dim compressed As Byte

		Dim c As Integer = 0
		Dim c2 As Byte
		Dim window As Integer
		Dim start As Integer
		' ReadByte runs before the length check, so a zero-length file throws; if the marker
		' occurs more than once, the last occurrence sets start.
		Do
			c2 = br.ReadByte()
			c = c + 1
			' rolling window of the last four bytes read, compared to "ATAD"
			window = (window << 8) Or c2
			If window = &H41544144 Then
				start = c - 4
			End If
			If c >= filelen Then
				Exit Do
			End If
		Loop
		' Header offsets from start - 28: 12 skipped bytes, flags at 12, mipMapCount at 13, height
		' at 17, 4 skipped, compressed at 25, then 2 skipped. The next two 4-byte skips cover the
		' marker itself at start and the four bytes after it, so ddsDataSize is read from start +
		' 8.
		file.Seek(start - 28, System.IO.SeekOrigin.Begin)
		ignore2 = br.ReadBytes(12)
		flags = br.ReadByte()
		mipMapCount = br.ReadInt32()
		height = br.ReadInt32()
		ignore2 = br.ReadBytes(4)
		compressed = br.ReadByte()
		ignore2 = br.ReadBytes(2)
		ignore2 = br.ReadBytes(4)
		ignore2 = br.ReadBytes(4)
		ddsDataSize = br.ReadInt32()
		' When compressed is 1, one extra byte before the data is skipped.
		If compressed = 1 Then
			ignore2 = br.ReadBytes(1)
		End If
		' Caps the copy at what the file still holds, for example a declared 100 bytes with 50
		' left copies 50.
		If (filelen - file.Position < ddsDataSize) Then
			ddsDataSize = CInt(filelen - file.Position)
		End If
		Dim ddsDataStream(ddsDataSize - 1) As Byte
		For c = 0 To ddsDataSize - 1
			ddsDataStream(c) = br.ReadByte()
		Next
		Dim outfilename As String
		outfilename = _textfile.Substring(0, _textfile.Length - 4)
		outfilename = outfilename & ".dds"

		' mipMapCount is passed in the Width slot and flags in the SubType slot of the native
		' call.
		fnDecompress2File(outfilename, ddsDataStream, ddsDataSize, mipMapCount, height, compressed, flags)
		br.Close()
		Return outfilename
		Finally
			' Closes the stream even when a read throws; on success the reader's Close has already
			' done this.
			file.Close()
		End Try
	End Function

	''' <summary>
	''' Builds the quad centred on the origin at z = 1: vertex 0 top-left (0,0), 1 bottom-left
	''' (0,1), 2 top-right (1,0), 3 bottom-right (1,1), in the order the triangle strip needs.
	''' </summary>
	Private Sub BackGroundCreated(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim vb As VertexBuffer = CType(sender, VertexBuffer)
		Dim mtfVertices(3) As CustomVertex.PositionTextured
		Dim c As Integer
		For c = 0 To 3
			mtfVertices(c).SetPosition(New Vector3(-width / 2, -height / 2, 1))
		Next
		mtfVertices(0).Y = height / 2
		mtfVertices(2).Y = height / 2
		mtfVertices(2).X = width / 2
		mtfVertices(3).X = width / 2

		mtfVertices(0).Tu = 0.0F
		mtfVertices(0).Tv = 0.0F

		mtfVertices(1).Tu = 0.0F
		mtfVertices(1).Tv = 1.0F

		mtfVertices(2).Tu = 1.0F
		mtfVertices(2).Tv = 0.0F

		mtfVertices(3).Tu = 1.0F
		mtfVertices(3).Tv = 1.0F

		vb.SetData(mtfVertices, 0, LockFlags.None)
	End Sub
End Class
