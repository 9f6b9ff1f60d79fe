' Builds one piece of renderable geometry from an XML element whose children are read in a fixed
' order: a head name, a version, a vertex list (plain or region-morph) and a triangle descriptor
' (list, strip or fan). CreateGeometry must run with a device before Render, because it sizes and
' fills the vertex buffer from the vertex list and has the triangle object build its own data. The
' tree view, list view, UpdateProp and Save let the head name and version be shown, edited and
' written back into the same XML nodes.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D


Public Class GeometeryDesc
    'XML section
    Dim headname As String
    Dim version As Integer
    ''' <summary>
    ''' Untyped so it can hold either a PlainVertexListDesc or a RegionMorphDesc; every call on it
    ''' is late-bound.
    ''' </summary>
    Dim plainVertexListDesc
    Dim Tris
    Dim xmlNode As System.Xml.XmlNode


    'Game stuff
    Dim vertexBuffer As VertexBuffer = Nothing

    'Layout tree handle
    Dim curnode As System.Windows.Forms.TreeNode

    Public Sub New(ByVal _xmlNode As System.Xml.XmlNode)
        xmlNode = _xmlNode

        Dim child As System.Xml.XmlNode = xmlNode.FirstChild

        headname = utils.GetValue(child)
        child = child.NextSibling

        version = utils.GetValue(child)
        child = child.NextSibling

        ' Any third child not named PlainVertexListDescriptor is treated as a region-morph vertex
        ' list.
        If child.LocalName = "PlainVertexListDescriptor" Then
            plainVertexListDesc = New PlainVertexListDesc(child)
        Else
            plainVertexListDesc = New RegionMorphDesc(child)
        End If

        child = child.NextSibling

        ' A fourth child with any other name leaves Tris unset.
        Select Case child.LocalName
            Case "TriListDescriptor"
                Tris = New TriListDesc(child)
            Case "TriStripDescriptor"
                Tris = New TriStripDesc(child)
            Case "TriFanDescriptor"
                Tris = New TriFanDesc(child)
        End Select

    End Sub

    Public Structure PapyVert
        Public x, y, z As Single
        Public nx, ny, nz As Single
        Public tu, tv As Single
        Public tu2, tv2 As Single
        Public tu3, tv3 As Single
        Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture3
    End Structure

    Public Sub CreateGeometry(ByVal device As Device)
        ' The buffer holds exactly as many vertices as the vertex list reports, so
        ' CreateVertexBuffer can fill every slot without resizing.
        vertexBuffer = New VertexBuffer(GetType(PapyVert), plainVertexListDesc.GetVertCount(), device, Usage.WriteOnly, PapyVert.Format, Pool.Default)
        CreateVertexBuffer()
        Tris.CreateGeometry(device)
    End Sub

    Private Shared verts() As PapyVert = Nothing

    Private Sub CreateVertexBuffer()
        ' Eleven slots, indices 0 to 10, are enough for the ten values read per vertex.
        Dim v() As Single = New Single(10) {}

        ' Locks from offset 0 and returns the buffer as a PapyVert array; it must be unlocked
        ' before the buffer is drawn.
        verts = vertexBuffer.Lock(0, 0)
        Dim vi As Integer
        For vi = 0 To plainVertexListDesc.GetVertCount() - 1
            plainVertexListDesc.GetVerts(v, vi)

            verts(vi).x = v(0)
            verts(vi).y = v(1)
            verts(vi).z = v(2)

            verts(vi).nx = v(3)
            verts(vi).ny = v(4)
            verts(vi).nz = v(5)

            verts(vi).tu = v(6)
            verts(vi).tv = v(7)

            verts(vi).tu2 = v(8)
            verts(vi).tv2 = v(9)

            ' The third texture set takes the same values as the first pair.
            verts(vi).tu3 = v(6)
            verts(vi).tv3 = v(7)

        Next

        vertexBuffer.Unlock()

    End Sub

    Public Function GetRadius() As Double
        Return plainVertexListDesc.GetRadius()
    End Function


    Public Sub Render(ByVal Device As Device)
        Device.VertexFormat = PapyVert.Format
        ' The stride comes from the format: 3 position, 3 normal and 6 texture floats give 12
        ' Singles, or 48 bytes per vertex.
        Device.SetStreamSource(0, vertexBuffer, 0, VertexInformation.GetFormatSize(PapyVert.Format))
        Tris.Render(Device, plainVertexListDesc.GetVertCount())
    End Sub

    Function GetPlainVertexList()
        Return plainVertexListDesc
    End Function

    Function GetTris()
        Return Tris
    End Function

    Public Function TotalFaceCount() As Integer
        Return Tris.GetFaceCount()
    End Function
    Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)

        curnode = New System.Windows.Forms.TreeNode("Geometery")
        _parent.Nodes.Add(curnode)
        ' Tag lets a selected tree node lead back to this object.
        curnode.Tag = Me
        plainVertexListDesc.LoadTreeView(curnode)
    End Sub

    Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        ' Rows are addressed by fixed indexes 0 to 3, so the list view must be empty when this is
        ' called.
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)

        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(version)

        _lv.Items.Add("Verticies")
        _lv.Items(2).SubItems.Add(plainVertexListDesc.GetVertCount())

        _lv.Items.Add("PolyGons")
        _lv.Items(3).SubItems.Add(Tris.GetFaceCount())


    End Sub

    ''' <summary>
    ''' Takes an edit of headname or version; the other rows are counts read from the vertex list
    ''' and the triangles.
    ''' </summary>
    Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "headname"
                    headname = _editValue
                Case "version"
                    ' A non-numeric value makes CInt throw, which shows the message and leaves
                    ' version unchanged.
                    version = CInt(_editValue)
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Sub Save()
        Dim node As System.Xml.XmlNode = xmlNode.FirstChild
        ' Writes back only into the first two child nodes, in the same order the constructor read
        ' them.
        utils.SetValue(node, headname)
        utils.SetValue(node.NextSibling, CStr(version))
    End Sub

    Function SetHint(ByVal _prop As String) As String
        Return ""
    End Function

End Class
