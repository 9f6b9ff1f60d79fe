' Reads a triangle-fan record from an XML element, copies its vertex numbers into a 16-bit
' Direct3D index buffer, draws it and writes its faces as text. A fan may hold one nested fan,
' strip or list descriptor, read before its own vertices. CreateGeometry, Render, GetFaceCount and
' WriteFaceIndex each cover this fan and then that child, so the descriptors form a chain.
' CreateGeometry must run before Render, which binds the buffer CreateGeometry fills.
Imports Microsoft.DirectX.Direct3D

Public Class TriFanDesc

    Private headname As String
    Private version As Integer
    Private xmlNode As Xml.XmlNode
    Private unk_1 As Long
    Private vertcnt As Integer
    Private verts() As Integer
    ''' <summary>
    ''' Untyped, so it holds whichever descriptor the constructor built and calls on it are resolved
    ''' at run time; it stays Nothing when no nested descriptor was read.
    ''' </summary>
    Private childTri
    Private indexBuffer As IndexBuffer = Nothing
    Private indices() As Short


    Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim i As Integer
        Dim _node As Xml.XmlNode

        _node = xmlNode.FirstChild
        headname = CType(GetValue(_node), String)

        _node = _node.NextSibling
        version = CType(GetValue(_node), Integer)

        _node = _node.NextSibling

        ' The third child is either unk_1 or a nested descriptor; an element with any other name
        ' is skipped without building a child, and unk_1 comes from the next sibling.
        If _node.LocalName <> "unk_1" Then
            Select Case _node.LocalName
                Case "TriListDescriptor"
                    childTri = New TriListDesc(_node)
                Case "TriStripDescriptor"
                    childTri = New TriStripDesc(_node)
                Case "TriFanDescriptor"
                    childTri = New TriFanDesc(_node)
            End Select
            _node = _node.NextSibling
        End If

        unk_1 = CType(GetValue(_node), Long)

        _node = _node.NextSibling
        vertcnt = CType(GetValue(_node), Integer)

        ' Exactly vertcnt further siblings are read as vertex numbers; a count of 0 gives an empty
        ' array.
        ReDim verts(vertcnt - 1)
        For i = 0 To vertcnt - 1
            _node = _node.NextSibling
            verts(i) = CType(GetValue(_node), Integer)
        Next

    End Sub


    ''' <summary>
    ''' _indices must hold at least vertcnt entries, and a vertex number above 32767 fails the
    ''' conversion to Short.
    ''' </summary>
    Public Sub SetIndices(ByVal _indices() As Short)
        Dim i As Integer

        For i = 0 To vertcnt - 1
            _indices(i) = verts(i)
        Next

    End Sub

    Public Function GetVertCount()
        Return vertcnt
    End Function

    Public Sub CreateGeometry(ByVal device As Device)

        ' One Short per vertex; the buffer must exist before CreateIndexBuffer writes into it.
        indexBuffer = New IndexBuffer(GetType(Short), GetVertCount, device, Usage.WriteOnly, Pool.Default)

        ReDim indices(GetVertCount - 1)

        CreateIndexBuffer()
        If Not childTri Is Nothing Then childTri.CreateGeometry(device)

    End Sub


    Private Sub CreateIndexBuffer()

        With indexBuffer
            SetIndices(indices)
            .SetData(indices, 0, LockFlags.None)
        End With

    End Sub

    Public Sub Render(ByVal Device As Device, ByVal _vertcount As Integer)

        Device.Indices = indexBuffer
        ' A fan of n vertices draws n - 2 triangles, so 5 vertices give 3; _vertcount bounds the
        ' shared vertex range the indices may point into.
        Device.DrawIndexedPrimitives(PrimitiveType.TriangleFan, 0, 0, _vertcount, 0, GetVertCount - 2)

        If Not childTri Is Nothing Then childTri.Render(Device, _vertcount)

    End Sub


    Public Function GetVerts() As Integer()
        Return verts
    End Function

    Public Function GetChildTri()
        Return childTri
    End Function

    ''' <summary>
    ''' Adds this fan's n - 2 triangles to the chain's total: a 5-vertex fan over a 6-vertex list
    ''' gives 3 + 2 = 5.
    ''' </summary>
    Public Function GetFaceCount() As Integer

        If Not childTri Is Nothing Then
            GetFaceCount = childTri.GetFaceCount()
        End If
        GetFaceCount = GetFaceCount + (GetVertCount() - 2)
    End Function

    ''' <summary>
    ''' Writes the fan's n - 2 triangles "3;v0,vi,vi+1;" joined by "," and a line break, then ","
    ''' and a line break before the nested descriptor, or a closing ";". Vertices 1,2,3,4 with no
    ''' child write "3;1,2,3;," and "3;1,3,4;;".
    ''' </summary>
    Public Sub WriteFaceIndex(ByVal bw As System.IO.StreamWriter)
        Dim i As Integer

        ' With fewer than three vertices no triangle is written, leaving only the separator or the
        ' closing ";".
        For i = 2 To GetVertCount() - 1
            bw.Write("3;" & verts(0) & "," & verts(i - 1) & "," & verts(i) & ";")
            If i < GetVertCount() - 1 Then
                bw.Write(",")
                bw.WriteLine()
            End If
        Next

        If Not childTri Is Nothing Then
            bw.Write(",")
            bw.WriteLine()
            childTri.WriteFaceIndex(bw)
        Else
            bw.Write(";")
        End If
    End Sub
End Class
