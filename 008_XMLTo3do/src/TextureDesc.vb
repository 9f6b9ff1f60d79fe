Imports System.IO
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class TextureDesc

    Dim headname As String
    Dim version As String
    Dim filename As String
    Dim shareflag As String
    Dim xmlnode As Xml.XmlNode
    ''' <summary>
    ''' True when the node has no child after the first; the other three fields then stay Nothing
    ''' and Save leaves the node untouched.
    ''' </summary>
    Dim empty As Boolean
    Dim curNode As TreeNode
    Dim ref As String
    Dim xmlRef As Xml.XmlAttribute
    ''' <summary>
    ''' Native routine that ReadMip calls with the extracted payload, its byte count, width, height,
    ''' texture type and subtype, and an output path; its integer result is not checked.
    ''' </summary>
    Public Declare Function fnDecompress2File Lib "dll.dll" (ByVal filename As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.AsAny)> ByVal o As Object, ByVal inLen As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Compressed As Integer, ByVal SubType As Integer) As Integer
    ''' <summary>
    ''' Stays Nothing until CreateGeometry finds an image file, and Render draws nothing while it is
    ''' Nothing.
    ''' </summary>
    Dim texture As Microsoft.DirectX.Direct3D.Texture = Nothing
    Dim background As VertexBuffer = Nothing
    ''' <summary>
    ''' Back-buffer size captured in CreateGeometry; it sets the quad's extent in BackGroundCreated
    ''' and the camera distance and aspect ratio in Render.
    ''' </summary>
    Dim width As Single
    Dim height As Single


    ''' <summary>
    ''' Children are read in a fixed order: head name, then version, filename and share flag, and
    ''' Save writes them back in that same order.
    ''' </summary>
    Public Sub New(ByVal _xmlNode As Xml.XmlNode)

        xmlnode = _xmlNode

        empty = False

        Dim n As Xml.XmlNode

        n = xmlnode.FirstChild
        headname = utils.GetValue(n)

        n = n.NextSibling

        If Not n Is Nothing Then
            version = utils.GetValue(n)
            n = n.NextSibling
            filename = utils.GetValue(n)
            n = n.NextSibling
            shareflag = utils.GetValue(n)
        Else
            empty = True
        End If

    End Sub

    ''' <summary>
    ''' Returns the stored name unchanged, or an empty string when none was read, in which case
    ''' CreateGeometry tests just the image directory plus a backslash.
    ''' </summary>
    Public Function GetMipFilename()

        If filename Is Nothing Then
            Return ("")
        Else
            Return (filename)
        End If

    End Function

    ''' <summary>
    ''' Replaces the last four characters with .bmp, so 'rock.tex' becomes 'rock.bmp'; a name
    ''' shorter than four characters gives an empty string.
    ''' </summary>
    Public Function GetBmpFilename()

        If filename Is Nothing Then
            Return ("")
        End If

        If filename.Length < 4 Then
            Return ("")
        End If

        Dim f As String

        f = filename.Substring(0, filename.Length - 4)
        f = f + ".bmp"

        Return (f)

    End Function

    ''' <summary>
    ''' Same suffix swap to .dds, which gives the same name that ReadMip writes beside the source
    ''' file.
    ''' </summary>
    Public Function GetDDSFilename()

        If filename Is Nothing Then
            Return ("")
        End If

        If filename.Length < 4 Then
            Return ("")
        End If

        Dim f As String

        f = filename.Substring(0, filename.Length - 4)
        f = f + ".dds"

        Return (f)

    End Function

    ''' <summary>
    ''' Adds one leaf labelled Texture and stores this object in its Tag, so tree handlers can reach
    ''' the descriptor from the node.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)

        curNode = New System.Windows.Forms.TreeNode("Texture")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me

    End Sub

    ''' <summary>
    ''' Assumes an empty list view: the rows are addressed by fixed indexes 0 to 3 when each value
    ''' subitem is added, and the labels are the keys UpdateProp matches on.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)

        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)

        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(version)

        _lv.Items.Add("Filename")
        _lv.Items(2).SubItems.Add(filename)

        _lv.Items.Add("Share Flag")
        _lv.Items(3).SubItems.Add(shareflag)


    End Sub

    ''' <summary>
    ''' Matching is case-sensitive against the list labels, and an unknown property name changes
    ''' nothing.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)

        Try
            Select Case _prop

                Case "headname"
                    headname = _editValue
                Case "version"
                    version = _editValue
                Case "Filename"
                    filename = _editValue
                Case "Share Flag"
                    shareflag = _editValue

            End Select
        Catch m As Exception
            MsgBox("Error Occured")
        End Try

    End Sub

    ''' <summary>
    ''' Only Filename and Share Flag have hints; any other property gets an empty string.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String

        Dim hint As String

        hint = ""

        Select Case _prop
            Case "Filename"
                hint = "Filename of texture."
            Case "Share Flag"
                hint = "Is texture in the shared directory?"
        End Select

        Return (hint)

    End Function

    Public Sub Save()

        Dim n As Xml.XmlNode

        ' An empty slot holds only its text, so it is left as it was.
        If empty Then Exit Sub
        n = xmlnode.FirstChild
        utils.SetValue(n, headname)

        n = n.NextSibling
        utils.SetValue(n, version)

        n = n.NextSibling
        utils.SetValue(n, filename)

        n = n.NextSibling
        utils.SetValue(n, shareflag)

    End Sub

    Public Function GetXmlNode()
        Return xmlnode
    End Function

    ''' <summary>
    ''' The named file in the image directory is preferred: ReadMip unpacks it to a .dds beside it
    ''' and that .dds is loaded. Otherwise the .bmp with the same base name is tried. If neither
    ''' exists, texture stays Nothing, but the quad is still built.
    ''' </summary>
    Public Sub CreateGeometry(ByVal device As Device)

        Dim dir, name As String

        dir = utils.GetImageDir

        name = dir + "\" + GetMipFilename()

        If File.Exists(name) Then
            name = ReadMip(name)
            texture = TextureLoader.FromFile(device, name)

        Else
            name = dir + "\" + GetBmpFilename()
            If File.Exists(name) Then
                texture = TextureLoader.FromFile(device, name)
            End If
        End If

        width = device.PresentationParameters.BackBufferWidth
        height = device.PresentationParameters.BackBufferHeight


        ' The buffer lives in the default pool; the Created handler refills the four vertices
        ' whenever the buffer is recreated, and the direct call fills them the first time.
        background = New VertexBuffer(GetType(CustomVertex.PositionTextured), 4, device, Usage.WriteOnly, CustomVertex.PositionTextured.Format, Pool.Default)

        AddHandler background.Created, AddressOf BackGroundCreated

        BackGroundCreated(background, Nothing)

    End Sub

    ''' <summary>
    ''' Returns 0 whatever the texture holds.
    ''' </summary>
    Public Function GetRadius() As Double

        Return (0)

    End Function

    Public Sub Render(ByVal device As Device)

        If Not texture Is Nothing Then

            Dim view, Proj, world As Matrix
            Dim aspect As Single
            ' The quad sits at z = 1, so it is 1.3h + 1 from the camera. With a 0.7854 rad (45
            ' degree) field of view, for h = 600 the visible half-height is about 0.4142 * 781 ≈
            ' 323, against the quad's 300, so the image nearly fills the view height.
            Dim camerapos As New Vector3(0, 0, -height * 1.3)
            Dim lookat As New Vector3(0, 0, 0)
            Dim headcam As New Vector3(0, 1, 0)

            world = Matrix.Identity
            view = Matrix.LookAtLH(camerapos, lookat, headcam)

            aspect = width / height

            Proj = Matrix.PerspectiveFovLH(0.7854, aspect, 1, 3000)

            device.Transform.World = world
            device.Transform.View = view
            device.Transform.Projection = Proj

            device.SetTexture(0, texture)
            ' SelectArg1 with TextureColor outputs only the texel colour, ignoring vertex colour
            ' and lighting.
            device.TextureState(0).ColorOperation = TextureOperation.SelectArg1
            device.TextureState(0).ColorArgument1 = TextureArgument.TextureColor
            device.VertexFormat = CustomVertex.PositionTextured.Format
            device.SetStreamSource(0, background, 0)
            ' Four strip vertices give two triangles, (0,1,2) and (1,2,3).
            device.DrawPrimitives(PrimitiveType.TriangleStrip, 0, 2)
        End If

    End Sub

    ''' <summary>
    ''' A texture accepts no pasted nodes; Paste, Del, LinkRefresh and SetRefToZero do nothing here.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean

        Return (False)

    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)

    End Sub

    Public Sub Del()

    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)


    End Sub

    Public Sub SetRefToZero()

    End Sub

    ''' <summary>
    ''' Returns the path of the .dds file written beside _textfile; CreateGeometry loads that path
    ''' next.
    ''' </summary>
    Private Function ReadMip(ByVal _textfile As String) As String

        Dim fs As FileStream
        Dim i As Integer
        Dim dds() As Byte
        Dim filelen As Integer
        Dim ddssize As Integer
        Dim width, height As Integer
        Dim br As BinaryReader
        Dim junk() As Byte
        Dim temp As Byte
        Dim window As Integer
        Dim pos As Integer
        Dim subType As Integer
        Dim texturetype As Byte
        Dim outFilename As String

        fs = File.OpenRead(_textfile)
        Try

        filelen = fs.Length
        br = New BinaryReader(fs)

        i = 0
        Do

            ' Reads the whole file one byte at a time; i counts the bytes read so far.
            temp = br.ReadByte
            i = i + 1

            ' rolling window of the last four bytes read, compared to "ATAD"
            window = (window << 8) Or temp
            ' Shifting an Integer left drops its oldest byte, so only the last four bytes are
            ' compared.
            If window = &H41544144 Then

                ' i - 4 is the offset of the marker's first byte; a later match overwrites an
                ' earlier one, and with no match pos stays 0.
                pos = i - 4

            End If

            If i >= filelen Then Exit Do

        Loop

        ' The header starts 28 bytes before the marker and spans 12 + 1 + 4 + 4 + 4 + 1 + 2 + 4 +
        ' 4 + 4 = 40 bytes, so the payload begins 12 bytes after the marker's first byte.
        fs.Seek(pos - 28, SeekOrigin.Begin)

        junk = br.ReadBytes(12)

        subType = br.ReadByte
        width = br.ReadInt32
        height = br.ReadInt32
        junk = br.ReadBytes(4)
        texturetype = br.ReadByte
        junk = br.ReadBytes(2)
        junk = br.ReadBytes(4)
        junk = br.ReadBytes(4)
        ddssize = br.ReadInt32

        ' Type 1 has one extra byte before the payload.
        If texturetype = 1 Then junk = br.ReadBytes(1)

        ' Clamps the declared size to the bytes left, so a declared 5000 with 4000 remaining reads
        ' 4000.
        If (filelen - fs.Position) < ddssize Then ddssize = filelen - fs.Position

        ReDim dds(ddssize - 1)

        For i = 0 To ddssize - 1

            dds(i) = br.ReadByte

        Next

        ' Drops the four-character extension and appends .dds, so the output lands in the same
        ' directory as the source.
        outFilename = _textfile.Substring(0, _textfile.Length - 4)
        outFilename = outFilename + ".dds"

        fnDecompress2File(outFilename, dds, ddssize, width, height, texturetype, subType)

        br.Close()
        Finally
            ' Runs on every path, including when a read runs past the end of the file.
            fs.Close()
        End Try

        Return (outFilename)


    End Function

    ''' <summary>
    ''' All four corners start at the bottom-left (-w/2, -h/2, 1), and the next lines move them to
    ''' give the order top-left, bottom-left, top-right, bottom-right. For an 800x600 buffer the
    ''' corners are at x = ±400 and y = ±300. Because v = 0 is at the top, the image is upright.
    ''' </summary>
    Private Sub BackGroundCreated(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim buffer As VertexBuffer
        Dim Verts() As CustomVertex.PositionTextured
        Dim i As Integer

        buffer = CType(sender, VertexBuffer)
        ReDim Verts(3)

        For i = 0 To 3

            Verts(i).SetPosition(New Vector3(-width / 2, -height / 2, 1))

        Next

        Verts(0).Y = height / 2
        Verts(2).Y = height / 2

        Verts(2).X = width / 2
        Verts(3).X = width / 2

        Verts(0).Tu = 0
        Verts(0).Tv = 0

        Verts(1).Tu = 0
        Verts(1).Tv = 1

        Verts(2).Tu = 1
        Verts(2).Tv = 0

        Verts(3).Tu = 1
        Verts(3).Tv = 1

        buffer.SetData(Verts, 0, Nothing)

    End Sub

End Class
