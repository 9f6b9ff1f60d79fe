''' <summary>
''' Loads a triangle mesh from a binary 3do file and draws it as a wireframe. Initialize sets the
''' file name and calls Open3do, which looks in the track directory and then the shared directory,
''' reads vertex positions into tdshape and hands the face data to ReadTriList or ReadTriStrip,
''' which store index triples in triList and triStrip. No count or array is reset between loads, so
''' a second Initialize appends another mesh, with vertoff shifting its file-local indices. SpinX
''' and SpinY turn the stored vertices, Rotate moves the object position, and drawOH and Draw render
''' the triangles orthographically and in perspective.
''' </summary>
Public Class TDObject
    Dim ObjectType As Integer = 0
    Public HALFWIDTH As Integer = 400
    Public HALFHEIGHT As Integer = 400

    ''' <summary>
    ''' Offset added to every vertex in Draw before projection; with the default z of 15, a vertex
    ''' at z = 0 is divided by 15, not by zero.
    ''' </summary>
    Dim position_x As Double = 1
    Dim position_y As Double = 1
    Dim position_z As Double = 15

    ''' <summary>
    ''' Grows with each load through ReDim Preserve; entries vertoff to vertcount - 1 belong to the
    ''' most recent file.
    ''' </summary>
    Dim tdshape() As Tdpoint
    Dim filename As String

    Dim mStream As System.IO.FileStream ' declare filestream object
    Dim mFile As System.IO.File ' file object
    Dim trackDir As String
    Dim curbyte As Byte


    Dim bytes() As Byte
    Dim br As System.IO.BinaryReader
    Dim vertcount As Integer
    Dim vertx As Double
    Dim verty As Double
    Dim vertz As Double
    Dim norm As Double
    Dim text As Double
    Dim nsize As Integer

    ''' <summary>
    ''' Both arrays are shaped (2, n): the first index picks one of the three corners, the second
    ''' picks the triangle.
    ''' </summary>
    Dim triStrip(,) As Integer
    Dim triList(,) As Integer
    Dim triFan(,) As Integer

    ''' <summary>
    ''' Counts how deep ReadTriStrip has recursed; raised on entry and lowered after a nested strip
    ''' is read.
    ''' </summary>
    Dim stripcount As Integer
    ''' <summary>
    ''' Both hold the number of triangles stored, not vertices; they give the upper bound for the
    ''' drawing loops.
    ''' </summary>
    Dim triStripVerts As Integer
    Dim TriListVerts As Integer

    ''' <summary>
    ''' Used only by drawOH to map model units to pixels.
    ''' </summary>
    Public scale As Double = 1
    Public offset As Integer = 0

    ''' <summary>
    ''' Index of the first vertex added by the current file; ReadVertexIndex adds it to every index
    ''' read from that file.
    ''' </summary>
    Dim vertoff As Integer

    ''' <summary>
    ''' The file is read at once; any failure is reported in a message box rather than thrown to the
    ''' caller.
    ''' </summary>
    Public Sub Initialize(ByVal _filename As String)
        filename = _filename
        Open3do()
    End Sub

    ''' <summary>
    ''' Rotates every stored vertex about the Y axis by the angle in degrees, mixing x and z; tempy
    ''' is the new z. Rotations accumulate. Example at 90 degrees: (x, z) = (1, 0) gives tempx = 0
    ''' and tempy = 1, so the vertex becomes (0, 1).
    ''' </summary>
    Public Sub SpinY(ByVal angle As Double)
        Dim j As Integer

        Dim sin_t As Double = Math.Sin(angle * Math.PI / 180)
        Dim cos_t As Double = Math.Cos(angle * Math.PI / 180)

        j = 0
        For j = 0 To vertcount - 1
            Dim tempx As Double = (tdshape(j).x * cos_t) - (tdshape(j).z * sin_t)
            Dim tempy As Double = (tdshape(j).x * sin_t) + (tdshape(j).z * cos_t)
            tdshape(j).z = tempy
            tdshape(j).x = tempx

        Next
    End Sub
    ''' <summary>
    ''' Same rotation about the X axis, mixing y and z; tempx is the new y and tempy the new z.
    ''' </summary>
    Public Sub SpinX(ByVal angle As Double)
        Dim j As Integer

        Dim sin_t As Double = Math.Sin(angle * Math.PI / 180)
        Dim cos_t As Double = Math.Cos(angle * Math.PI / 180)

        j = 0
        For j = 0 To vertcount - 1
            Dim tempx As Double = (tdshape(j).y * cos_t) - (tdshape(j).z * sin_t)
            Dim tempy As Double = (tdshape(j).y * sin_t) + (tdshape(j).z * cos_t)
            tdshape(j).z = tempy
            tdshape(j).y = tempx

        Next
    End Sub
    ''' <summary>
    ''' Turns the object's position, not its vertices, about the Y axis through the origin, so the
    ''' whole mesh orbits the viewpoint used by Draw.
    ''' </summary>
    Public Sub Rotate(ByVal angle As Double)
        Dim sin_t As Double = Math.Sin(angle * CenteLine.pi / 180)
        Dim cos_t As Double = Math.Cos(angle * CenteLine.pi / 180)
        Dim tempx As Double = (position_x * cos_t) - (position_z * sin_t)
        Dim tempy As Double = (position_x * sin_t) + (position_z * cos_t)
        position_z = tempy
        position_x = tempx
    End Sub
    'Draw Meshes 
    Public Sub drawOH(ByVal _graphics As Graphics, ByVal _paintpen As Pen)

        Dim datapoint As PointF
        Dim pnts(2) As PointF
        Dim i As Integer
        For i = 0 To TriListVerts - 1
            ' Orthographic front view: z is dropped and y is negated because screen y grows
            ' downward. Example: vertex (2, 3) with scale 10 and offset 100 maps to (120, 70).
            datapoint = New PointF(tdshape(triList(0, i)).x * scale + offset, -tdshape(triList(0, i)).y * scale + offset)
            pnts(0) = datapoint
            datapoint = New PointF(tdshape(triList(1, i)).x * scale + offset, -tdshape(triList(1, i)).y * scale + offset)
            pnts(1) = datapoint
            datapoint = New PointF(tdshape(triList(2, i)).x * scale + offset, -tdshape(triList(2, i)).y * scale + offset)
            pnts(2) = datapoint

            _graphics.DrawPolygon(_paintpen, pnts)
        Next
        For i = 0 To triStripVerts - 1
            datapoint = New PointF(tdshape(triStrip(0, i)).x * scale + offset, -tdshape(triStrip(0, i)).y * scale + offset)
            pnts(0) = datapoint
            datapoint = New PointF(tdshape(triStrip(1, i)).x * scale + offset, -tdshape(triStrip(1, i)).y * scale + offset)
            pnts(1) = datapoint
            datapoint = New PointF(tdshape(triStrip(2, i)).x * scale + offset, -tdshape(triStrip(2, i)).y * scale + offset)
            pnts(2) = datapoint

            _graphics.DrawPolygon(_paintpen, pnts)
        Next

    End Sub
    Public Sub Draw(ByVal _graphics As Graphics)

        Dim drawpen As New Pen(Color.Black)
        Try

        Dim i As Integer
        Dim j As Integer

        Dim finalmodelpoint As Double
        Dim finalmodelpoint_old As Double
        Dim px2 As Double
        Dim py2 As Double
        Dim pointa As Double
        Dim pointc As Double
        Dim pointb As Double
        Dim pointd As Double
        Dim modelpoint_x As Double
        Dim modelpoint_z As Double

        ' Each triangle is drawn as three edges: corners 0-1, 1-2, and 2 back to 0 (the Else
        ' branch).
        For i = 0 To TriListVerts - 1
            For j = 0 To 2
                If j < 2 Then


                    pointa = tdshape(triList(j, i)).x + position_x
                    pointb = tdshape(triList(j + 1, i)).x + position_x

                    pointc = tdshape(triList(j, i)).y + position_y
                    pointd = tdshape(triList(j + 1, i)).y + position_y

                    ' Despite the names, modelpoint_z is the depth of the edge's start corner and
                    ' modelpoint_x the depth of its end corner.
                    modelpoint_z = tdshape(triList(j, i)).z + position_z
                    modelpoint_x = tdshape(triList(j + 1, i)).z + position_z
                Else

                    pointa = tdshape(triList(j, i)).x + position_x
                    pointb = tdshape(triList(0, i)).x + position_x

                    pointc = tdshape(triList(j, i)).y + position_y
                    pointd = tdshape(triList(0, i)).y + position_y

                    modelpoint_z = tdshape(triList(j, i)).z + position_z
                    modelpoint_x = tdshape(triList(0, i)).z + position_z
                End If

                ' Perspective divide: screen = 200 + 400 * coordinate / depth. Example: vertex x =
                ' 1 with position_x = 1 and depth 15 gives 400 * 2 / 15 ≈ 53.3, drawn at about
                ' 253. Y is not negated here. A depth of exactly zero yields Infinity, CInt then
                ' throws, and the Finally still disposes the pen.
                finalmodelpoint_old = 400 * (pointa / modelpoint_z)
                finalmodelpoint = 400 * (pointc / modelpoint_z)

                px2 = 400 * (pointb / modelpoint_x)
                py2 = 400 * (pointd / modelpoint_x)

                _graphics.DrawLine(drawpen, CInt(200 + finalmodelpoint_old), CInt(200 + finalmodelpoint), CInt(200 + px2), CInt(200 + py2))
            Next
        Next
        For i = 0 To triStripVerts - 1
            For j = 0 To 2
                If j < 2 Then


                    pointa = tdshape(triStrip(j, i)).x + position_x
                    pointb = tdshape(triStrip(j + 1, i)).x + position_x

                    pointc = tdshape(triStrip(j, i)).y + position_y
                    pointd = tdshape(triStrip(j + 1, i)).y + position_y

                    modelpoint_z = tdshape(triStrip(j, i)).z + position_z
                    modelpoint_x = tdshape(triStrip(j + 1, i)).z + position_z
                Else

                    pointa = tdshape(triStrip(j, i)).x + position_x
                    pointb = tdshape(triStrip(0, i)).x + position_x

                    pointc = tdshape(triStrip(j, i)).y + position_y
                    pointd = tdshape(triStrip(0, i)).y + position_y

                    modelpoint_z = tdshape(triStrip(j, i)).z + position_z
                    modelpoint_x = tdshape(triStrip(0, i)).z + position_z
                End If

                finalmodelpoint_old = 400 * (pointa / modelpoint_z)
                finalmodelpoint = 400 * (pointc / modelpoint_z)

                px2 = 400 * (pointb / modelpoint_x)
                py2 = 400 * (pointd / modelpoint_x)

                _graphics.DrawLine(drawpen, CInt(200 + finalmodelpoint_old), CInt(200 + finalmodelpoint), CInt(200 + px2), CInt(200 + py2))
            Next
        Next
        Finally
            drawpen.Dispose()
        End Try

    End Sub


#Region "Open 3do"

    Sub Open3do()
        Dim p3doDir As String
        Dim p3doDirFound As Boolean
        trackDir = CenteLine.getTrackDir()

        Dim error_Renamed As Boolean
        Dim i As Integer
        Dim sharedDir As String
        sharedDir = CenteLine.getSharedDir()

        Try
            ' The track directory wins when both directories hold the file; if neither does,
            ' nothing is loaded and no message is shown.
            If System.IO.File.Exists(trackDir & "\" & filename) Then
                p3doDirFound = True
                p3doDir = trackDir & "\" & filename
            ElseIf System.IO.File.Exists(sharedDir & "\" & filename) Then
                p3doDirFound = True
                p3doDir = sharedDir & "\" & filename
            End If

            If p3doDirFound Then
                mStream = System.IO.File.OpenRead(p3doDir)
                br = New System.IO.BinaryReader(mStream)
                vertoff = 0



                ' Scans byte by byte for 80 followed by 108, then skips the 41 bytes after it to
                ' reach the vertex count. Reaching the end of the stream sets the flag and leaves
                ' without loading anything.
                Do
                    error_Renamed = False

                    Try
                        curbyte = br.ReadByte()
                    Catch ex As Exception
                        error_Renamed = True
                    End Try

                    If error_Renamed Then
                        close3do()
                        Exit Sub
                    End If

                    Try
                        If (curbyte = 80 And br.PeekChar = 108) Then
                            bytes = br.ReadBytes(41)
                            Exit Do
                        End If

                    Catch ex As Exception
                        error_Renamed = True
                    End Try

                    If error_Renamed Then
                        close3do()
                        Exit Sub
                    End If

                Loop
                ' New vertices are appended after any loaded earlier, so indices from this file
                ' are offset by the old count.
                vertoff = vertcount
                Dim newVerts As Integer = br.ReadInt32
                ' Each position is an 8-byte Double, so the count is checked against the bytes
                ' remaining before the array is sized.
                CheckCount(newVerts, 8)
                vertcount = vertcount + newVerts
                ReDim Preserve tdshape(vertcount)
                For i = vertoff To vertcount - 1
                    tdshape(i) = New Tdpoint
                Next

                ' Every per-vertex block is preceded by an Int32 that is read but not used. The
                ' loop length comes from this file's vertex count.
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    tdshape(i).x = br.ReadDouble
                Next
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    tdshape(i).y = br.ReadDouble
                Next
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    tdshape(i).z = br.ReadDouble
                Next
                ' An extra Int32 sits between the z block and the next data block.
                br.ReadInt32()
                nsize = br.ReadInt32
                ' These three blocks, and the two that follow, are read only to advance the
                ' stream; each value overwrites the previous one and is discarded.
                For i = vertoff To vertcount - 1
                    norm = br.ReadDouble
                Next
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    norm = br.ReadDouble
                Next
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    norm = br.ReadDouble
                Next
                ' Two Int32 values precede this block instead of one.
                nsize = br.ReadInt32
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    text = br.ReadDouble
                Next
                nsize = br.ReadInt32
                For i = vertoff To vertcount - 1
                    norm = br.ReadDouble
                Next
                nsize = br.ReadInt32


                ' Looks for 84 followed by 114. If the next byte is not 114, scanning resumes from
                ' that byte, so a run like 84, 84, 114 is still found. Running off the end throws
                ' and lands in the Catch below.
                curbyte = br.ReadByte
                'find trailer of polyData
                Do
                    Do Until curbyte = 84
                        curbyte = br.ReadByte
                    Loop
                    curbyte = br.ReadByte
                    If curbyte = 114 Then
                        Exit Do
                    End If
                Loop
                'if it is a trailer, get the type of trailer it is
                bytes = br.ReadBytes(5)
                If bytes(1) = 83 Then
                    bytes = br.ReadBytes(16)
                    ReadTriStrip()

                ElseIf bytes(1) = 76 Then
                    ReadTriList()

                End If
            End If
        Catch ex As Exception
            MsgBox("Error loading file: " & filename & vbCr & vbLf & ex.ToString, MsgBoxStyle.Information)
        Finally
            ' Runs on every exit path, including the early Exit Sub after close3do.
            If br IsNot Nothing Then br.Close()
        End Try
    End Sub

    Sub close3do()
        br.Close()
    End Sub

    Private Sub CheckCount(ByVal count As Integer, ByVal itemSize As Integer)
        ' Multiplying as Long keeps large counts from overflowing Int32. Example: count 100 with
        ' itemSize 8 needs 800 bytes; with only 500 left, IOException is thrown and reported by
        ' Open3do.
        If count < 0 OrElse CLng(count) * itemSize > mStream.Length - mStream.Position Then
            Throw New System.IO.IOException("Invalid element count in " & filename)
        End If
    End Sub

    ''' <summary>
    ''' File indices are local to this file, running from 0 to its own vertex count minus one.
    ''' Example: vertoff 10 and vertcount 16 turn index 5 into 15, while index 6 throws.
    ''' </summary>
    Private Function ReadVertexIndex() As Integer
        Dim index As Integer = br.ReadInt32
        If index < 0 OrElse index >= vertcount - vertoff Then
            Throw New System.IO.IOException("Invalid vertex index in " & filename)
        End If
        Return index + vertoff
    End Function

    Sub ReadTriList()

        bytes = br.ReadBytes(11)
        bytes = br.ReadBytes(20)
        Dim tempverts As Integer = TriListVerts
        ' The stored count is of indices; dividing by 3 gives triangles, e.g. 9 indices add 3
        ' triangles read as consecutive triples.
        Dim triCount As Integer = br.ReadInt32
        CheckCount(triCount, 4)
        TriListVerts = TriListVerts + triCount / 3
        br.ReadInt32()
        ' ReDim Preserve keeps triangles from earlier calls; only the last dimension may change,
        ' which is why triangles are the second index.
        ReDim Preserve triList(2, TriListVerts - 1)
        Dim l As Integer
        For l = tempverts To TriListVerts - 1
            triList(0, l) = ReadVertexIndex()
            triList(1, l) = ReadVertexIndex()
            triList(2, l) = ReadVertexIndex()
        Next
    End Sub

    Sub ReadTriStrip()
        Dim o As Integer
        Dim i As Integer

        ' Raised before a possible nested call, so the check below sees at least this call's own
        ' increment.
        stripcount += 1


        bytes = br.ReadBytes(8)
        Dim temp As Integer = br.ReadInt32
        Dim verts As Integer
        Dim stripverttemp As Integer
        ' A nonzero Int32 means another face block comes first: 18 followed by 0 leads to a
        ' triangle list, 1 followed by 0 to a nested strip, and this call's own strip is read
        ' afterwards.
        If temp <> 0 Then
            temp = br.ReadInt32()
            curbyte = br.ReadByte
            If (curbyte = 18 And br.PeekChar = 0) Then
                bytes = br.ReadBytes(10)
                ReadTriList()
            ElseIf curbyte = 1 And br.PeekChar = 0 Then
                bytes = br.ReadBytes(3)
                ReadTriStrip()
            End If
            If stripcount >= 1 Then
                bytes = br.ReadBytes(4)
                stripverttemp = triStripVerts
                verts = br.ReadInt32()
                CheckCount(verts, 4)
                ' A strip of n indices yields n - 2 triangles, so those slots are reserved before
                ' the indices are read.
                triStripVerts = triStripVerts + (verts - 2)


                br.ReadInt32()
                ReDim Preserve triStrip(2, triStripVerts - 1)
                o = 0
                ' The first three indices fill one triangle; each later index forms a new triangle
                ' from the previous triangle's last two corners plus itself. Example: indices 0,
                ' 1, 2, 3, 4 give (0,1,2), (1,2,3), (2,3,4).
                For i = 0 To verts - 1
                    If i <= 2 Then
                        triStrip(i, stripverttemp + o) = ReadVertexIndex()

                    Else
                        o += 1
                        triStrip(0, stripverttemp + o) = triStrip(1, stripverttemp + o - 1)

                        triStrip(1, stripverttemp + o) = triStrip(2, stripverttemp + o - 1)

                        triStrip(2, stripverttemp + o) = ReadVertexIndex()


                    End If
                Next

                stripcount -= 1

            End If
        Else
            ' Plain strip with no nested block: the same expansion as above, without touching
            ' stripcount.
            bytes = br.ReadBytes(4)
            stripverttemp = triStripVerts
            verts = br.ReadInt32()
            CheckCount(verts, 4)


            triStripVerts = triStripVerts + (verts - 2)
            br.ReadInt32()
            ReDim Preserve triStrip(2, triStripVerts - 1)
            o = 0
            For i = 0 To verts - 1
                If i <= 2 Then
                    triStrip(i, stripverttemp + o) = ReadVertexIndex()
                Else

                    o += 1
                    triStrip(0, stripverttemp + o) = triStrip(1, stripverttemp + o - 1)

                    triStrip(1, stripverttemp + o) = triStrip(2, stripverttemp + o - 1)
                    triStrip(2, stripverttemp + o) = ReadVertexIndex()

                End If

            Next


        End If

    End Sub


#End Region


End Class
