' Reads a triangle-list record from XML, copies its vertex numbers into a 16-bit Direct3D index
' buffer, draws it and writes each group of three vertices as one face. Unlike the fan and strip
' descriptors it never reads or holds a nested descriptor, so it always ends the chain they form.
Imports Microsoft.DirectX.Direct3D

Public Class TriListDesc

    Private headname As String
    Private version As Integer
    Private xmlNode As Xml.XmlNode
    Private unk_1 As Long
    Private unk_2 As Long
    Private vertcnt As Integer
    Private verts() As Integer
    Private indexBuffer As IndexBuffer = Nothing
    Private indices() As Short

    Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim _node As Xml.XmlNode

        _node = xmlNode.FirstChild
        headname = CType(GetValue(_node), String)

        _node = _node.NextSibling
        version = CType(GetValue(_node), Integer)

        _node = _node.NextSibling
        unk_1 = CType(GetValue(_node), Long)

        _node = _node.NextSibling
        unk_2 = CType(GetValue(_node), Long)

        ' The sibling after unk_2 is skipped unread; every sibling after that, to the last, is one
        ' vertex number, so vertcnt is counted here rather than read.
        _node = _node.NextSibling
        _node = _node.NextSibling
        Do
            If _node Is Nothing Then Exit Do

            ' vertices
            vertcnt = vertcnt + 1
            ReDim Preserve verts(vertcnt - 1)
            verts(vertcnt - 1) = CType(GetValue(_node), Integer)
            _node = _node.NextSibling
        Loop
    End Sub

    Public Sub SetIndices(ByVal _indices() As Short)
        Dim i As Integer

        For i = vertcnt - 1 To 0 Step -1
            _indices(i) = verts(i)
        Next

    End Sub

    Public Function GetVertCount()
        Return vertcnt
    End Function

    Public Sub CreateGeometry(ByVal device As Device)

        indexBuffer = New IndexBuffer(GetType(Short), GetVertCount, device, Usage.WriteOnly, Pool.Default)

        ReDim indices(GetVertCount - 1)

        CreateIndexBuffer()

    End Sub


    Private Sub CreateIndexBuffer()

        With indexBuffer
            SetIndices(indices)
            .SetData(indices, 0, LockFlags.None)
        End With

    End Sub

    Public Sub Render(ByVal Device As Device, ByVal _vertcount As Integer)

        Device.Indices = indexBuffer
        ' Draws vertcnt / 3 triangles; WriteFaceIndex reads verts(i + 1) and verts(i + 2), so the
        ' vertex count must be a multiple of three, such as 9 for 3 faces.
        Device.DrawIndexedPrimitives(PrimitiveType.TriangleList, 0, 0, _vertcount, 0, GetVertCount / 3)

    End Sub

    Public Function GetVerts() As Integer()
        Return verts
    End Function

    Public Function GetChildTri()
        Return Nothing
    End Function

    Public Function GetFaceCount() As Integer
        Return GetVertCount() / 3
    End Function

    Public Sub WriteFaceIndex(ByVal bw As System.IO.StreamWriter)
        Dim i As Integer
        ' Each triangle is "3;a,b,c;" followed by "," or, after the last, ";", with no line
        ' breaks: vertices 0 to 5 write "3;0,1,2;,3;3,4,5;;".
        For i = 0 To GetVertCount() - 1 Step 3
            bw.Write(3)
            bw.Write(";")
            bw.Write(verts(i))
            bw.Write(",")
            bw.Write(verts(i + 1))
            bw.Write(",")
            bw.Write(verts(i + 2))
            bw.Write(";")
            If i < GetVertCount() - 3 Then
                bw.Write(",")
            Else
                bw.Write(";")
            End If
        Next
    End Sub

End Class
