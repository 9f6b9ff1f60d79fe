''' <summary>
''' Reads one region-morph element of the XML into parallel arrays of positions and normals, twelve
''' texture-coordinate sets and a list of morphed variables. The constructor walks the child
''' elements strictly by position and reads them only once, and Save writes nothing back. GetVerts
''' hands out one vertex at a time, filling in base values and then letting each morphed variable
''' act on it. GetRadius, LoadListView and LoadTreeView expose the loaded data to the tree view and
''' list view.
''' </summary>
Public Class RegionMorphDesc
    Private headname As String
    Private version As Integer
    Private xmlNode As Xml.XmlNode
    Private unk_1 As Long
    Private vertcnt As Integer ' 1 based count of verts
    ''' <summary>
    ''' Parallel arrays, all sized to vertcnt, so index i in each describes the same vertex.
    ''' </summary>
    Public vertx(), verty(), vertz(), normx(), normy(), normz() As Double
    Public TextureCoords(12) As TextureCoords
    ''' <summary>
    ''' Written by GetRadius and kept between calls, unlike the other extents, which are locals
    ''' there.
    ''' </summary>
    Public minz As Double
    Private curnode As System.Windows.Forms.TreeNode
    Private morphCount As Integer
    Public MorphedVars() As MorphedVar

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim curnode As Xml.XmlNode
        ' Fields are read by position, not by name: the first child is headname, the second
        ' version, the third unk_1.
        curnode = xmlNode.FirstChild
        headname = utils.GetValue(curnode)
        curnode = curnode.NextSibling
        version = utils.GetValue(curnode)

        'Morph data for region
        'This is always a single region morph, not children
        'NOTE: multiple files in same morph xml
        'So the texture coords are not absolute 0-1 but across the whole
        ' morph map.

        'unk_1
        curnode = curnode.NextSibling
        unk_1 = utils.GetValue(curnode)

        'vertex morph data
        'NOTE: This should really be handled within the region object, but i still am not
        'sure what all these tags mean, and this is a x->z, y, nx->nz, ny, tu->v, tv, tu,tv arrangement

        curnode = curnode.NextSibling
        ' Together with the step above, this skips the element after unk_1 and lands on the first
        ' vert_x.
        curnode = curnode.NextSibling
        While Not curnode Is Nothing
            If curnode.LocalName <> "vert_x" Then
                ' Stepping back leaves curnode on the last vert_x, so each loop below begins with
                ' NextSibling. Example: with 4 vertices, the next 20 siblings are 4 y, 4 z, 4 nx,
                ' 4 ny and 4 nz values, in that order.
                curnode = curnode.PreviousSibling
                Exit While
            End If
            vertcnt = vertcnt + 1
            ReDim Preserve vertx(vertcnt - 1)
            vertx(vertcnt - 1) = utils.GetValue(curnode)
            curnode = curnode.NextSibling
        End While
        ' The y, z and normal arrays are sized from the x count, so the XML must hold exactly
        ' vertcnt of each, in sequence.
        ReDim verty(vertcnt - 1)
        ReDim vertz(vertcnt - 1)
        ReDim normx(vertcnt - 1)
        ReDim normy(vertcnt - 1)
        ReDim normz(vertcnt - 1)
        For i As Integer = 0 To vertcnt - 1
            curnode = curnode.NextSibling
            verty(i) = utils.GetValue(curnode)
        Next
        For i As Integer = 0 To vertcnt - 1
            curnode = curnode.NextSibling
            vertz(i) = utils.GetValue(curnode)
        Next
        For i As Integer = 0 To vertcnt - 1
            curnode = curnode.NextSibling
            normx(i) = utils.GetValue(curnode)
        Next
        For i As Integer = 0 To vertcnt - 1
            curnode = curnode.NextSibling
            normy(i) = utils.GetValue(curnode)
        Next
        For i As Integer = 0 To vertcnt - 1
            curnode = curnode.NextSibling
            normz(i) = utils.GetValue(curnode)
        Next

        'Texture coords - consistend with TextureDescriptor code so...
        Dim i2 As Integer
        For i2 = 0 To 11
            curnode = curnode.NextSibling
            ' Each set reads vertcnt entries from its node; set 0 serves as the texture set and
            ' set 10 as the specular set in GetVerts and LoadListView.
            TextureCoords(i2) = New TextureCoords(curnode, vertcnt)

        Next i2
        '############################################################################
        '############################################################################
        'Get the morphed variables, this is just a repeating pattern, quite extensible
        curnode = curnode.NextSibling
        ' As in the vertex loop, two steps skip one element after the texture coordinates before
        ' the run of "variable" elements.
        curnode = curnode.NextSibling
        While Not curnode Is Nothing
            If curnode.LocalName <> "variable" Then
                ' Stepping back leaves curnode on the last variable; it is not read again after
                ' the loop.
                curnode = curnode.PreviousSibling
                Exit While
            End If
            morphCount = morphCount + 1
            ReDim Preserve MorphedVars(morphCount - 1)
            MorphedVars(morphCount - 1) = New MorphedVar(curnode)

            curnode = curnode.NextSibling
        End While

    End Sub

    ''' <summary>
    ''' Fills slots 0 to 9 of the caller's array, so the array needs at least ten elements.
    ''' </summary>
    Public Sub GetVerts(ByVal _vert() As Single, ByVal _vertNum As Integer)
        _vert(0) = vertx(_vertNum)
        _vert(1) = verty(_vertNum)
        _vert(2) = vertz(_vertNum)
        _vert(3) = normx(_vertNum)
        _vert(4) = normy(_vertNum)
        _vert(5) = normz(_vertNum)
        _vert(6) = TextureCoords(0).GetTu(_vertNum)
        _vert(7) = TextureCoords(0).GetTv(_vertNum)
        _vert(8) = TextureCoords(10).GetTu(_vertNum)
        _vert(9) = TextureCoords(10).GetTv(_vertNum)

        ' Update all of our sliders
        For i As Integer = 0 To morphCount - 1
            MorphedVars(i).UpdateVert(_vert, _vertNum)
        Next
    End Sub

    Public Function GetVertCount()
        Return vertcnt
    End Function

    Public Function GetRadius()
        ' The extents start at 0, so the box always contains the origin. Example: x values from 2
        ' to 5 give minx 0 and maxx 5, an x extent of 5.
        Dim maxx, maxy, maxz, minx, miny, radius As Double
        For i As Integer = 0 To vertcnt - 1
            If vertx(i) < minx Then
                minx = vertx(i)
            End If
            If vertx(i) > maxx Then
                maxx = vertx(i)
            End If
            If verty(i) < miny Then
                miny = verty(i)
            End If
            If verty(i) > maxy Then
                maxy = verty(i)
            End If
            ' minz is the field, so a lower value from an earlier call survives into later ones.
            If vertz(i) < minz Then
                minz = vertz(i)
            End If
            If vertz(i) > maxz Then
                maxz = vertz(i)
            End If
        Next
        ' The result is the largest single-axis extent, the full width rather than half of it.
        radius = maxx - minx
        If maxy - miny > radius Then
            radius = maxy - miny
        End If
        If maxz - minz > radius Then
            radius = maxz - minz
        End If
        Return radius
    End Function

    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)
        curnode = New System.Windows.Forms.TreeNode("RegionMorphVertexListDesc")
        _parent.Nodes.Add(curnode)
        curnode.Tag = Me

        ' Each morphed variable adds its own node below this one.
        For i As Integer = 0 To morphCount - 1
            MorphedVars(i).LoadTreeView(curnode)
        Next
    End Sub

    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)

        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(version)

        _lv.Items.Add("Unk_1")
        _lv.Items(2).SubItems.Add(unk_1)

        _lv.Items.Add("Vert Count")
        _lv.Items(3).SubItems.Add(vertcnt)

        For i As Integer = 0 To vertcnt - 1
            ' Four rows per vertex follow the four header rows: vertex i fills rows 4+4i to 7+4i,
            ' so the second vertex uses rows 8 to 11. The list view must start empty for these
            ' indices to line up.
            _lv.Items.Add("Vertex " & i + 1)
            _lv.Items(4 + (i * 4)).SubItems.Add("(" & vertx(i) & ", " & verty(i) & ", " & vertz(i) & ")")
            _lv.Items.Add("Normal " & i + 1)
            _lv.Items(5 + (i * 4)).SubItems.Add("(" & normx(i) & ", " & normy(i) & ", " & normz(i) & ")")
            _lv.Items.Add("Texture Vert " & i + 1)
            _lv.Items(6 + (i * 4)).SubItems.Add("(" & TextureCoords(0).GetTu(i) & ", " & TextureCoords(0).GetTv(i) & ")")
            _lv.Items.Add("Specular Vert " & i + 1)
            _lv.Items(7 + (i * 4)).SubItems.Add("(" & TextureCoords(10).GetTu(i) & ", " & TextureCoords(10).GetTv(i) & ")")
        Next
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)

    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Return ""
    End Function

    Public Sub Save()

    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)

    End Sub

    Public Function CanPaste(ByVal _pasteNode As System.Windows.Forms.TreeNode) As Boolean

    End Function

    Public Sub Paste(ByVal _paste As System.Windows.Forms.TreeNode, ByVal _parent As System.Windows.Forms.TreeNode)

    End Sub

    Public Sub Del()

    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)

    End Sub

    Public Sub SetRefToZero()

    End Sub

    Public Sub CreateGeometry(ByVal _device As Microsoft.DirectX.Direct3D.Device)

    End Sub
End Class
