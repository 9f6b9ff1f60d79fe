' Reads a triangle-strip record from XML, copies its vertex numbers into a 16-bit Direct3D index
' buffer, draws it and writes its faces as text. Like the fan it may hold one nested fan, strip or
' list descriptor, read before its own vertices, and CreateGeometry, Render, GetFaceCount and
' WriteFaceIndex each cover this strip and then that child. CreateGeometry must run before Render,
' which binds the buffer it fills.
Imports Microsoft.DirectX.Direct3D

Public Class TriStripDesc

    Private headname As String
    Private version As Integer
    Private xmlNode As Xml.XmlNode
    Private unk_1 As Long
    Private vertcnt As Integer
    Private verts() As Integer
    ''' <summary>
    ''' Untyped, holding whichever descriptor the constructor built, with calls on it resolved at
    ''' run time; Nothing when none was read.
    ''' </summary>
    Private childTri
    Private indexBuffer As IndexBuffer = Nothing
    Private indices() As Short

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim i As Integer
        Dim _node As Xml.XmlNode

        _node = xmlNode.FirstChild
        headname = CType(GetValue(_node), String)

        _node = _node.NextSibling
        version = CType(GetValue(_node), Integer)

        _node = _node.NextSibling

        ' A third child not named unk_1 is taken as a nested descriptor and skipped over, even
        ' when its name matches none of the three.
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

        ' Exactly vertcnt further siblings are read; with a count of 0 the array is empty.
        ReDim verts(vertcnt - 1)
        For i = 0 To vertcnt - 1
            _node = _node.NextSibling
            verts(i) = CType(GetValue(_node), Integer)
        Next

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
        ' A strip of n vertices draws n - 2 triangles, each sharing two vertices with the one
        ' before, so 6 vertices give 4.
        Device.DrawIndexedPrimitives(PrimitiveType.TriangleStrip, 0, 0, _vertcount, 0, GetVertCount - 2)

        If Not childTri Is Nothing Then childTri.Render(Device, _vertcount)
    End Sub

    Public Function GetVerts() As Integer()
        Return verts
    End Function

    Public Function GetChildTri()
        Return childTri
    End Function

    Public Function GetFaceCount() As Integer
        If Not childTri Is Nothing Then
            GetFaceCount = childTri.GetFaceCount()
        End If
        GetFaceCount = GetFaceCount + (GetVertCount() - 2)
    End Function

    Public Sub WriteFaceIndex(ByVal bw As System.IO.StreamWriter)
        Dim i As Integer
        For i = 2 To GetVertCount() - 1
            bw.Write(3)
            bw.Write(";")
            ' Odd triangles are written in reverse so every face keeps one winding: vertices 10,
            ' 11, 12, 13 write "3;10,11,12;" then "3;13,12,11;", a rotation of 12, 11, 13.
            If i Mod 2 = 1 Then
                bw.Write(verts(i))
                bw.Write(",")
                bw.Write(verts(i - 1))
                bw.Write(",")
                bw.Write(verts(i - 2))
                bw.Write(";")
            Else
                bw.Write(verts(i - 2))
                bw.Write(",")
                bw.Write(verts(i - 1))
                bw.Write(",")
                bw.Write(verts(i))
                bw.Write(";")
            End If

            ' Triangles are separated by "," and a line break; after the last, "," and a line
            ' break lead into the child's faces, or ";" closes the record.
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
