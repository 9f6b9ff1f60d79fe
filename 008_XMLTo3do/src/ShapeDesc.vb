Option Explicit On

Imports System.Xml
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

''' <summary>
''' Wraps one ShapeDescriptor element: headname, version, unk_1, then its AppearanceDescriptor and
''' its GeometryDescriptor, read by position in that order, as the compiler reads them.
''' </summary>
Public Class ShapeDesc
    Dim headname As String
    Dim version As Integer
    Dim unk_1 As Long
    Dim appearance As ApperanceDesc
    Dim geometry As GeometeryDesc

    Dim curNode As TreeNode
    Dim xmlNode As XmlNode
    Dim ref As String
    Dim xmlRef As XmlAttribute

    Public Sub New(ByVal _xmlNode As XmlNode)
        Dim node As XmlNode
        xmlNode = _xmlNode
        xmlRef = xmlNode.Attributes.ItemOf("ref")
        ' A missing ref attribute is added as "0", so Save can always write xmlRef.
        If xmlRef Is Nothing Then
            xmlRef = xmlNode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlNode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        node = xmlNode.FirstChild
        headname = CStr(utils.GetValue(node))
        node = node.NextSibling
        version = CInt(utils.GetValue(node))
        node = node.NextSibling
        unk_1 = CLng(CDbl(utils.GetValue(node)))
        node = node.NextSibling
        appearance = New ApperanceDesc(node)
        node = node.NextSibling
        geometry = New GeometeryDesc(node)
    End Sub

    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curNode = New TreeNode("Shape")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me
        appearance.LoadTreeView(curNode)
        geometry.LoadTreeView(curNode)
    End Sub

    ''' <summary>
    ''' Rows are addressed as items 0 to 3, so the list is expected to be empty on entry.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)
        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(CStr(version))
        _lv.Items.Add("unk_1")
        _lv.Items(2).SubItems.Add(CStr(unk_1))
        _lv.Items.Add("ref")
        _lv.Items(3).SubItems.Add(ref)
    End Sub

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
            End Select
        Catch ex As Exception
            MsgBox("Error Occured, check your values. :" & ex.Message)
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Dim prop As String
        prop = "Hint " & _prop & ": "
        Select Case _prop
            Case "headname"
                prop = prop & "name of the shape."
            Case "ref"
                prop = prop & "shapes with the same ref are written once; 0 is never shared."
        End Select
        Return prop
    End Function

    ''' <summary>
    ''' Writes the fields back in the order they were read, then the appearance, then the ref
    ''' attribute. The geometry has no editable values.
    ''' </summary>
    Public Sub Save()
        Dim node As XmlNode
        node = xmlNode.FirstChild
        utils.SetValue(node, headname)
        node = node.NextSibling
        utils.SetValue(node, CStr(version))
        node = node.NextSibling
        utils.SetValue(node, CStr(unk_1))
        appearance.Save()
        xmlRef.Value = ref
    End Sub

    Public Function GetXmlNode() As Object
        Return xmlNode
    End Function

    Public Sub CreateGeometry(ByVal device As Microsoft.DirectX.Direct3D.Device)
        geometry.CreateGeometry(device)
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        geometry.Render(device)
    End Sub

    Public Function GetRadius() As Double
        Return geometry.GetRadius()
    End Function

    ''' <summary>
    ''' A shape holds no other descriptors.
    ''' </summary>
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        Return False
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub

    ''' <summary>
    ''' Only the XML is detached. The parent's children array and tree node are not touched here.
    ''' </summary>
    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub

    ''' <summary>
    ''' Swaps with the previous sibling by moving it after this node.
    ''' </summary>
    Public Sub MoveUp()
        utils.MoveNode(xmlNode, True)
    End Sub

    Public Sub MoveDn()
        utils.MoveNode(xmlNode, False)
    End Sub

    Public Sub LinkRefresh(ByVal _load As Boolean)
    End Sub

    ''' <summary>
    ''' Sets the field only, and the appearance's; Save writes them.
    ''' </summary>
    Public Sub SetRefToZero()
        ref = "0"
        appearance.SetRefToZero()
    End Sub

    ''' <summary>
    ''' Writes the shape as a DirectX text .x mesh: the vertices, the faces, the normals, the first
    ''' texture coordinates and one material with the first texture's bitmap.
    ''' </summary>
    Public Sub ExportX(ByVal _filename As String)
        Dim bw As New System.IO.StreamWriter(_filename)
        Dim vertList As Object = geometry.GetPlainVertexList()
        Dim tris As Object = geometry.GetTris()
        Dim vertcnt As Integer = vertList.GetVertCount()
        Dim facecnt As Integer = geometry.TotalFaceCount()
        Dim v() As Single = New Single(10) {}
        Dim i As Integer

        bw.WriteLine("xof 0302txt 0032")
        bw.WriteLine()
        bw.WriteLine("Mesh {")
        bw.WriteLine(vertcnt & ";")
        For i = 0 To vertcnt - 1
            vertList.GetVerts(v, i)
            bw.WriteLine(XNum(v(0)) & ";" & XNum(v(1)) & ";" & XNum(v(2)) & ";" & IIf(i < vertcnt - 1, ",", ";"))
        Next
        bw.WriteLine(facecnt & ";")
        tris.WriteFaceIndex(bw)
        bw.WriteLine()
        bw.WriteLine("MeshNormals {")
        bw.WriteLine(vertcnt & ";")
        For i = 0 To vertcnt - 1
            vertList.GetVerts(v, i)
            bw.WriteLine(XNum(v(3)) & ";" & XNum(v(4)) & ";" & XNum(v(5)) & ";" & IIf(i < vertcnt - 1, ",", ";"))
        Next
        bw.WriteLine(facecnt & ";")
        tris.WriteFaceIndex(bw)
        bw.WriteLine()
        bw.WriteLine("}")
        bw.WriteLine("MeshTextureCoords {")
        bw.WriteLine(vertcnt & ";")
        For i = 0 To vertcnt - 1
            vertList.GetVerts(v, i)
            bw.WriteLine(XNum(v(6)) & ";" & XNum(v(7)) & ";" & IIf(i < vertcnt - 1, ",", ";"))
        Next
        bw.WriteLine("}")
        ' Every face uses the one material.
        bw.WriteLine("MeshMaterialList {")
        bw.WriteLine("1;")
        bw.WriteLine(facecnt & ";")
        For i = 0 To facecnt - 1
            bw.WriteLine("0" & IIf(i < facecnt - 1, ",", ";"))
        Next
        bw.WriteLine("Material {")
        bw.WriteLine("1.0;1.0;1.0;1.0;;")
        bw.WriteLine("0.0;")
        bw.WriteLine("0.0;0.0;0.0;;")
        bw.WriteLine("0.0;0.0;0.0;;")
        bw.WriteLine("TextureFilename {")
        bw.WriteLine("""" & appearance.GetTextureDescBMP(0) & """;")
        bw.WriteLine("}")
        bw.WriteLine("}")
        bw.WriteLine("}")
        bw.WriteLine("}")
        bw.Close()
    End Sub

    ''' <summary>
    ''' A number as the .x format writes it, with a point for the decimals.
    ''' </summary>
    Private Function XNum(ByVal value As Single) As String
        Return value.ToString("0.000000", System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
