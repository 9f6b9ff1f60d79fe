''' <summary>
''' Loads a portal element from the XML scene. Its vertex data comes from a nested
''' PlainVertexListDescriptor, and its triangle indices are the elements that follow "vertcount".
''' CreateGeometry must run before Render: it fills a Direct3D vertex buffer from the vertex list
''' and an Int16 index buffer from the stored indices, which Render draws as a triangle list. Apart
''' from the ref attribute the portal cannot be edited, pasted into or given children, and MoveUp
''' and MoveDn swap its XML element with a neighbour.
''' </summary>
Public Class PortalDesc

    Private xmlnode As Xml.XmlNode
    Private headname As String
    Private version As Integer
    Private unk_1 As Integer
    Private plainVertList As PlainVertexListDesc
    Private vertcnt As Integer
    ''' <summary>
    ''' Triangle indices in document order; vertcnt is their count, and every three entries form one
    ''' triangle.
    ''' </summary>
    Private verts() As Integer
    Private indexBuffer As Microsoft.DirectX.Direct3D.IndexBuffer = Nothing
    Private indices() As Short
    Private vertexBuffer As Microsoft.DirectX.Direct3D.VertexBuffer = Nothing
    Private curnode As System.Windows.Forms.TreeNode
    Private ref As String
    Private xmlRef As System.Xml.XmlAttribute
    ''' <summary>
    ''' Shared by every PortalDesc; it refers to whichever vertex buffer was locked last and is
    ''' written only between Lock and Unlock.
    ''' </summary>
    Private Shared cvverts As GeometeryDesc.PapyVert() = Nothing

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        init(_xmlNode)
    End Sub

    Public Sub init(ByVal _xmlnode As System.Xml.XmlNode)
        xmlnode = _xmlnode

        'handle ref
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        ' Creating the missing attribute leaves xmlRef set, so Save always has an attribute to
        ' write into.
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        ' This local hides the curnode tree-node field for the rest of init.
        Dim curnode As Xml.XmlNode
        'Get Unk_1
        curnode = xmlnode.SelectSingleNode("unk_1")
        unk_1 = utils.GetValue(curnode)

        'Get plainvertlist
        curnode = xmlnode.SelectSingleNode("PlainVertexListDescriptor")
        plainVertList = New PlainVertexListDesc(curnode)
        ' Every sibling after "vertcount" is taken as an index, whatever its tag. Example: six
        ' such elements give vertcnt 6 and two triangles.
        curnode = xmlnode.SelectSingleNode("vertcount")
        curnode = curnode.NextSibling
        While Not curnode Is Nothing
            vertcnt = vertcnt + 1
            ReDim Preserve verts(vertcnt - 1)
            verts(vertcnt - 1) = utils.GetValue(curnode)
            curnode = curnode.NextSibling
        End While

    End Sub

    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)
        curnode = New System.Windows.Forms.TreeNode("Portal")
        _parent.Nodes.Add(curnode)
        curnode.Tag = Me
    End Sub

    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        _lv.Items.Add("ref")
        _lv.Items(0).SubItems.Add(ref)

    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        'Catch any value errors
        Try
            Select Case _prop
                Case "ref"
                    ref = _editValue
            End Select
        Catch ex As System.Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try

    End Sub

    Public Function SetHint(ByVal _prop As String) As String

    End Function

    Public Sub Save()
        'Update the ref value
        xmlRef.Value = ref

    End Sub

    '#####################################################################
    Public Sub CreateGeometry(ByVal device As Microsoft.DirectX.Direct3D.Device)

        ' Sized by the plain vertex list's count, not by vertcnt. The buffer must exist before
        ' CreateVertexBuffer locks it.
        vertexBuffer = New Microsoft.DirectX.Direct3D.VertexBuffer(GetType(GeometeryDesc.PapyVert), plainVertList.GetVertCount(), device, _
                                    Microsoft.DirectX.Direct3D.Usage.WriteOnly, _
                                    Microsoft.DirectX.Direct3D.VertexFormats.Position Or Microsoft.DirectX.Direct3D.VertexFormats.Normal Or Microsoft.DirectX.Direct3D.VertexFormats.Texture3, _
                                    Microsoft.DirectX.Direct3D.Pool.Default)
        CreateVertexBuffer()
        ' One Int16 slot per stored index; indices is sized to match before CreateIndexBuffer
        ' fills it.
        indexBuffer = New Microsoft.DirectX.Direct3D.IndexBuffer(GetType(Int16), GetVertCount, device, Microsoft.DirectX.Direct3D.Usage.WriteOnly, Microsoft.DirectX.Direct3D.Pool.Default)
        ReDim indices(GetVertCount() - 1)
        CreateIndexBuffer()

    End Sub

    Private Sub CreateVertexBuffer()
        ' A local scratch array of 11 Singles that hides the verts index field inside this method;
        ' GetVerts fills slots 0 to 9.
        Dim verts(10) As Single
        ' Get our vb data
        With vertexBuffer
            ' Locking from offset 0 with size 0 maps the whole buffer as a PapyVert array, so the
            ' writes below land in the buffer until Unlock.
            cvverts = CType(.Lock(0, 0), GeometeryDesc.PapyVert())

            For i As Integer = 0 To plainVertList.GetVertCount() - 1
                plainVertList.GetVerts(verts, i)
                cvverts(i).x = verts(0)
                cvverts(i).y = verts(1)
                cvverts(i).z = verts(2)

                cvverts(i).nx = verts(3)
                cvverts(i).ny = verts(4)
                cvverts(i).nz = verts(5)

                cvverts(i).tu = verts(6)
                cvverts(i).tv = verts(7)

                ' The second texture set comes from slots 8 and 9, and the third set reuses the
                ' same two slots.
                cvverts(i).tu2 = verts(8)
                cvverts(i).tv2 = verts(9)

                cvverts(i).tu3 = verts(8)
                cvverts(i).tv3 = verts(9)
            Next
            .Unlock()
        End With

    End Sub

    Private Sub CreateIndexBuffer()
        Dim curbuf As Microsoft.DirectX.Direct3D.IndexBuffer
        curbuf = indexBuffer
        ' SetIndices fills the array from the stored indices, and SetData uploads it from offset
        ' 0.
        SetIndices(indices)
        curbuf.SetData(indices, 0, Microsoft.DirectX.Direct3D.LockFlags.None)
    End Sub

    Public Sub Render(ByVal Device As Microsoft.DirectX.Direct3D.Device)

        Device.VertexFormat = Microsoft.DirectX.Direct3D.VertexFormats.Position Or Microsoft.DirectX.Direct3D.VertexFormats.Normal Or Microsoft.DirectX.Direct3D.VertexFormats.Texture3
        ' The stride is the byte size of the same format set on the line above, so vertices are
        ' read with the layout CreateVertexBuffer wrote.
        Device.SetStreamSource(0, vertexBuffer, 0, Microsoft.DirectX.Direct3D.VertexInformation.GetFormatSize(Microsoft.DirectX.Direct3D.VertexFormats.Position Or Microsoft.DirectX.Direct3D.VertexFormats.Normal Or Microsoft.DirectX.Direct3D.VertexFormats.Texture3))
        Device.Indices = indexBuffer
        ' The vertex range is the whole plain vertex list. The triangle count is vertcnt / 3
        ' rounded by CInt: 6 indices draw 2 triangles, and 7 give 2.33 and also draw 2.
        Device.DrawIndexedPrimitives(Microsoft.DirectX.Direct3D.PrimitiveType.TriangleList, _
                                   0, _
                                   0, _
                                   plainVertList.GetVertCount(), _
                                   0, _
                                   CInt(vertcnt / 3))
    End Sub

    Public Function GetVertCount()
        Return vertcnt
    End Function

    Public Sub SetIndices(ByVal _indices() As Short)
        For i As Integer = 0 To vertcnt - 1
            ' Each Integer narrows to Short, and a value outside the Short range throws an
            ' overflow exception. _indices needs at least vertcnt slots.
            _indices(i) = verts(i)
        Next
    End Sub
    '############################

    Public Function GetRadius() As Double
        ' The radius is taken entirely from the vertex list, not from the indices.
        Return plainVertList.GetRadius()
    End Function

    ''' <summary>
    ''' The neighbour is moved, not this node, so xmlnode stays attached.
    ''' </summary>
    Public Sub MoveUp()
        Dim prevNode As System.Xml.XmlNode = xmlnode.PreviousSibling
        If Not prevNode Is Nothing Then
            xmlnode.ParentNode.InsertAfter(prevNode, xmlnode)
        End If
    End Sub

    Public Sub MoveDn()
        ' Mirror of MoveUp: the next sibling is moved in front of this element, and at the end of
        ' the list nothing happens.
        Dim followNode As System.Xml.XmlNode = xmlnode.NextSibling
        If Not followNode Is Nothing Then
            xmlnode.ParentNode.InsertBefore(followNode, xmlnode)
        End If
    End Sub

    Public Function CanPaste(ByVal _pasteNode As System.Windows.Forms.TreeNode) As Boolean
        ' Nothing can be pasted under a portal.
        Return False
    End Function

    Public Sub Paste(ByVal _paste As System.Windows.Forms.TreeNode, ByVal _parent As System.Windows.Forms.TreeNode)
    End Sub

    Public Sub Del()
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)
        ' Not Possible
    End Sub

    ''' <summary>
    ''' A portal has no children, so only its own ref is reset; an existing attribute keeps its
    ''' value until Save.
    ''' </summary>
    Public Sub SetRefToZero()
        'handle ref
        xmlRef = xmlnode.Attributes.ItemOf("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = "0"
        End If
    End Sub
End Class
