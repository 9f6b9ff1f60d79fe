Imports System.IO
Imports System.Xml
Imports CL4Lib
Imports Xunit

''' <summary>
''' Gives each test a folder of its own, removed afterwards.
''' </summary>
Public MustInherit Class InTempFolder
    Implements IDisposable

    Protected ReadOnly dir As String = NewDir()

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub
End Class

Public Class CL4LibModelTests
    Inherits InTempFolder

    ' A right-hand 90 degree curve of radius 40 from (10,-10) heading along +x: its centre is
    ' (10,-50), and the point 45 degrees into it at lateral offset 5 (left) is 45 from the centre.
    Private Shared ReadOnly LeftOfRightCurve As New PointF(10 + 45 * Math.Sin(Math.PI / 4), 50 - 45 * Math.Cos(Math.PI / 4))
    Private Shared ReadOnly HalfRightCurve As Double = 40 * 2 * CenteLine.pi / 8

    Friend Shared Function TsdXml(ByVal dlong As Double, ByVal offset As Double) As String
        Dim s As String = "<TSD><Apperance>"
        For i As Integer = 1 To 7
            s &= "<Tex><File>road.tga</File></Tex>"
        Next
        s &= "<Red>1</Red><Green>1</Green><Blue>1</Blue>"
        For i As Integer = 1 To 10
            s &= "<U>0</U>"
        Next
        s &= "</Apperance><V>" & dlong & "</V><V>" & offset & "</V><V>2</V><V>2</V><V>0</V>"
        For i As Integer = 1 To 8
            s &= "<V>0</V>"
        Next
        Return s & "</TSD>"
    End Function

    ''' <summary>
    ''' Writes a track file holding the given TSDs and segcount segments (the first a right 90 of
    ''' radius 40, the others straights) and loads it into a document as the track opener and view do.
    ''' </summary>
    Friend Shared Function NewTrack(ByVal dir As String, ByVal segcount As Integer, ByVal ParamArray tsds() As String) As ClTrkDocument
        Dim s As String = "<Track><TrackDescriptor><GPS>0</GPS><Night>0</Night><Red>1</Red><Green>1</Green><Blue>1</Blue><North>0</North><TrackDetails>"
        s &= String.Join("", tsds) & "</TrackDetails><TSOReferences/><Segments>"
        s &= "<SegmentDescriptor><segment_type>1</segment_type><SX>10</SX><SY>-10</SY><SO>0</SO><EX>50</EX><EY>-50</EY><EO>" & CenteLine.Radians(270) & "</EO><B1>0</B1><B2>0</B2></SegmentDescriptor>"
        For i As Integer = 2 To segcount
            s &= "<SegmentDescriptor><segment_type>0</segment_type><SX>0</SX><SY>0</SY><SO>0</SO><EX>10</EX><EY>0</EY><EO>0</EO><B1>0</B1><B2>0</B2></SegmentDescriptor>"
        Next
        s &= "</Segments></TrackDescriptor></Track>"
        Dim doc As New ClTrkDocument
        doc.FileName = Path.Combine(dir, "track.xtf")
        doc.filePath = dir
        File.WriteAllText(doc.FileName, s)
        doc.XmlDocument = New XmlDocument
        doc.XmlDocument.Load(doc.FileName)
        Dim desc As XmlNode = doc.XmlDocument.DocumentElement.FirstChild
        ReDim doc.tsds(0)
        For Each n As XmlNode In desc.SelectSingleNode("TrackDetails").ChildNodes
            doc.tsdcount += 1
            ReDim Preserve doc.tsds(doc.tsdcount - 1)
            doc.tsds(doc.tsdcount - 1) = New TSD(n)
        Next
        For Each n As XmlNode In desc.LastChild.ChildNodes
            doc.segCount += 1
            doc.segments(doc.segCount) = New Segment(n)
        Next
        doc.segments(1).SetAll(10, -10, 0, CenteLine.Radians(270), 40, 2)
        doc.CL_Undo = New Undo(5, dir)
        doc.zoom = 4 ' as the track view sets it
        Return doc
    End Function

    ''' <summary>The centre of everything drawn on a white 100 x 100 canvas.</summary>
    Private Shared Function MarkCentre(ByVal draw As Action(Of Graphics)) As PointF
        Using bmp As New Bitmap(100, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                draw(g)
            End Using
            Dim sx, sy As Double, n As Integer
            For x As Integer = 0 To 99
                For y As Integer = 0 To 99
                    If bmp.GetPixel(x, y).ToArgb <> Color.White.ToArgb Then sx += x + 0.5 : sy += y + 0.5 : n += 1
                Next
            Next
            Assert.True(n > 0, "nothing drawn on the canvas")
            Return New PointF(sx / n, sy / n)
        End Using
    End Function

    Private Shared Sub AssertNear(ByVal expected As PointF, ByVal actual As PointF)
        Assert.InRange(actual.X, expected.X - 1.5, expected.X + 1.5)
        Assert.InRange(actual.Y, expected.Y - 1.5, expected.Y + 1.5)
    End Sub

    <Fact>
    Public Sub RightCurveAngleIsNegativeTurn()
        Dim doc As ClTrkDocument = NewTrack(dir, 1)
        Assert.Equal(-CenteLine.Radians(90), CDbl(doc.segments(1).GetAngleRadians()), 6)
        Assert.Equal(-90.0, CDbl(doc.segments(1).GetAngleDegrees()), 6)
    End Sub

    ' A straight made a left 90 of radius 10 from (0,0) ends at (10,10).
    <Fact>
    Public Sub AStraightSetToACurveEndsOnTheCurve()
        Dim doc As ClTrkDocument = NewTrack(dir, 2)
        doc.segments(2).SetAll(0, 0, 0, CenteLine.Radians(90), 10, 1)
        Assert.Equal(1, CInt(doc.segments(2).GetSegType))
        Assert.Equal(10.0, CDbl(doc.segments(2).GetEY()), 6)
    End Sub

    <Fact>
    Public Sub RightCurvePlacesTsdAndLpRecordOnTheCurve()
        ' The TSD's texture road.bmp, black, is in the image folder; the placeholder given is clear,
        ' so only the texture shows.
        CenteLine.setImageDir(dir)
        Using img As New Bitmap(2, 2)
            Using g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.Black)
            End Using
            img.Save(Path.Combine(dir, "road.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        Dim doc As ClTrkDocument = NewTrack(dir, 1, TsdXml(HalfRightCurve, 5))
        Using img As New Bitmap(2, 2)
            AssertNear(LeftOfRightCurve, MarkCentre(Sub(g) doc.tsds(0).DrawTSD(g, doc.segments, doc.segCount, img)))
        End Using
        Dim rec As New LPRec(0, 0, 5, 0, 0, 0, HalfRightCurve, doc.segments, doc.segCount)
        Dim lineCentre As New PointF(LeftOfRightCurve.X + 0.5F, LeftOfRightCurve.Y)
        AssertNear(lineCentre, MarkCentre(Sub(g) rec.Draw(g)))
    End Sub

    ' A TSD half a metre past the track's end is drawn there, on the last segment; one whose
    ' texture has no file name loads and is drawn with the placeholder.
    <Fact>
    Public Sub TsdPastTheTrackEndOrWithoutTextureNameIsDrawn()
        Dim doc As ClTrkDocument = NewTrack(dir, 1, TsdXml(2 * HalfRightCurve + 0.5, 0), TsdXml(HalfRightCurve, 5).Replace("road.tga", ""))
        Using img As New Bitmap(2, 2)
            Using g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.Black)
            End Using
            AssertNear(New PointF(50, 50.5F), MarkCentre(Sub(g) doc.tsds(0).DrawTSD(g, doc.segments, doc.segCount, img)))
            AssertNear(LeftOfRightCurve, MarkCentre(Sub(g) doc.tsds(1).DrawTSD(g, doc.segments, doc.segCount, img)))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesAddedTrackDetails()
        Dim doc As ClTrkDocument = NewTrack(dir, 2, TsdXml(5, 0))
        Dim added As XmlNode = doc.XmlDocument.ImportNode(LoadXml(TsdXml(7, 0)), True)
        doc.tsdcount = 2
        ReDim Preserve doc.tsds(1)
        doc.tsds(1) = New TSD(added)
        Using f As New CLTrkDocForm
            f.SetDocument(doc)
            f.OnSave()
        End Using
        Dim saved As New XmlDocument
        saved.Load(doc.FileName)
        Assert.Equal(2, saved.SelectNodes("/Track/TrackDescriptor/TrackDetails/TSD").Count)
    End Sub

    Private Shared Function LoadXml(ByVal s As String) As XmlNode
        Dim d As New XmlDocument
        d.LoadXml(s)
        Return d.DocumentElement
    End Function

    Private Shared Sub PushUndo(ByVal doc As ClTrkDocument)
        doc.CL_Undo.Push(doc.XmlDocument, doc.segments, doc.segCount, 1, doc.tsoCount, doc.tsos, 0, doc.tsds, doc.tsdcount)
    End Sub

    ''' <summary>Undo in the track view; returns how many message boxes it opened.</summary>
    Private Shared Function UndoInView(ByVal doc As ClTrkDocument) As Integer
        Using f As New CLTrkDocForm, closer As New ModalDriver
            f.SetDocument(doc)
            f.OnUndo()
            Return closer.Texts.Count
        End Using
    End Function

    <Fact>
    Public Sub UndoBringsBackTrackDetails()
        Dim doc As ClTrkDocument = NewTrack(dir, 2, TsdXml(5, 0), TsdXml(7, 0))
        PushUndo(doc)
        doc.tsdcount = 1
        Assert.Equal(0, UndoInView(doc))
        Assert.Equal(2, doc.tsdcount)
        Assert.Equal(7.0, CDbl(CenteLine.GetValue(doc.tsds(1).GetXmlNode.ChildNodes(1))))
    End Sub

    <Fact>
    Public Sub UndoOnEmptyStackKeepsTheTrack()
        Dim doc As ClTrkDocument = NewTrack(dir, 3, TsdXml(5, 0))
        Dim segs() As Segment = doc.segments
        UndoInView(doc)
        Assert.Equal(3, doc.segCount)
        Assert.Same(segs, doc.segments)
        Assert.Equal(1, doc.tsdcount)
        Assert.Equal(3, doc.XmlDocument.SelectNodes("//SegmentDescriptor").Count)
    End Sub

    <Fact>
    Public Sub UndoHoldsAsManySegmentsAsTheDocument()
        Dim doc As ClTrkDocument = NewTrack(dir, 150)
        Dim capacity As Integer = doc.segments.Length
        PushUndo(doc)
        doc.segCount = 149
        Assert.Equal(0, UndoInView(doc))
        Assert.Equal(150, doc.segCount)
        Assert.Equal(capacity, doc.segments.Length)
    End Sub

    <Fact>
    Public Sub UndoGoesOnPastTheFirstSlotOnceTheStackHasWrapped()
        ' The undo store holds 5; the 6th push takes slot 1, so two undos give the 6th and 5th.
        Dim doc As ClTrkDocument = NewTrack(dir, 2, TsdXml(5, 0), TsdXml(7, 0))
        For i As Integer = 1 To 6
            PushUndo(doc)
        Next
        doc.tsdcount = 1
        Assert.Equal(0, UndoInView(doc))
        doc.tsdcount = 1
        Assert.Equal(0, UndoInView(doc))
        Assert.Equal(2, doc.tsdcount)
    End Sub

    <Fact>
    Public Sub BoundsBoxOfAModelBesideItsOriginLeavesTheOriginOut()
        ' A model whose x and y run from 20 to 30, placed at (50, -50): its box spans 70 to 80 on the canvas.
        CenteLine.setTrackDir(dir)
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "box.3do")))
            w.Write(New Byte() {80, 108}) : w.Write(New Byte(39) {}) : w.Write(2) : w.Write(0)
            For Each v As Double In {20, 30}
                w.Write(v)
            Next
            w.Write(0)
            For Each v As Double In {20, 30}
                w.Write(v)
            Next
            w.Write(0) : w.Write(0.0) : w.Write(0.0) : w.Write(0)
        End Using
        Dim tso As New TSO(LoadXml("<TSO><x>50</x><y>-50</y><z>0</z><zr>0</zr><yr>0</yr><xr>0</xr><File><Name>box.3do</Name></File></TSO>"))
        Using bmp As New Bitmap(100, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                tso.DrawTS0(g, 1)
            End Using
            Assert.NotEqual(Color.White.ToArgb, bmp.GetPixel(75, 70).ToArgb)
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(60, 50).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub LpFileOpensAndSavesUnchanged()
        CenteLine.setTrackDir(dir)
        Dim doc As ClTrkDocument = NewTrack(dir, 2)
        Dim ms As New MemoryStream
        Using w As New BinaryWriter(ms)
            w.Write(New Byte() {1, 2, 3, 4})
            w.Write(2)
            For Each v As Single In New Single() {10, 1, 2, 3, 4, 0, 20, 5, 6, 7, 8, 1}
                w.Write(v)
            Next
        End Using
        Dim original() As Byte = ms.ToArray()
        File.WriteAllBytes(Path.Combine(dir, "race.lp"), original)

        Dim lp As New LPFile("race.lp", doc.segments, doc.segCount)
        Assert.Equal(2, CInt(lp.RecCount))
        lp.setProp(2, 2, 99, 1, False)
        lp.saveFile()

        Dim expected() As Byte = CType(original.Clone(), Byte())
        BitConverter.GetBytes(99.0F).CopyTo(expected, 8 + 24)
        Assert.Equal(expected, File.ReadAllBytes(Path.Combine(dir, "race.lp")))
    End Sub

    ''' <summary>
    ''' Imports a telemetry file of the given samples (distance, lat offset) into an empty AI line and
    ''' returns its records as the AI-line tree lists them.
    ''' </summary>
    Private Function ImportTel(ByVal lapLength As Double, ByVal interpol As Boolean, ByVal ParamArray samples() As Integer) As LPRec()
        CenteLine.setTrackDir(dir)
        Dim doc As ClTrkDocument = NewTrack(dir, 2)
        File.WriteAllBytes(Path.Combine(dir, "race.lp"), New Byte(7) {})
        Dim tel As New List(Of String) From {"telemetry", "dlong,latoffset,,,,,yaw,speed,,latspeed"}
        For i As Integer = 0 To samples.Length - 1 Step 2
            tel.Add(samples(i) & "," & samples(i + 1) & ",0,0,0,0,0,0,0,0")
        Next
        File.WriteAllLines(Path.Combine(dir, "lap.txt"), tel)
        Dim lp As New LPFile("race.lp", doc.segments, doc.segCount)
        lp.ImportTel(Path.Combine(dir, "lap.txt"), True, True, True, True, lapLength, interpol)
        Dim root As New TreeNode
        lp.LoadTreeView(root)
        Return root.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) CType(n.Tag, LPRec)).ToArray()
    End Function

    <Fact>
    Public Sub TelemetryWithoutInterpolationGivesOneRecordEachSample()
        ' a 12 m lap gives 4 records of 3 m when interpolated; here 6 samples 2 m apart
        Dim recs() As LPRec = ImportTel(12, False, 0, 1, 2, 2, 4, 3, 6, 4, 8, 5, 10, 6)
        Assert.Equal(6, recs.Length)
        Assert.Equal(6.0, CDbl(recs(5).getLatoffset))
        Assert.Equal(2.0, CDbl(recs(5).getLength))
        ' it is drawn 10 m along the track, where a record loaded at that distance is drawn
        Dim doc As ClTrkDocument = NewTrack(dir, 2)
        Dim loaded As New LPRec(0, 0, 6, 0, 0, 0, 10, doc.segments, doc.segCount)
        AssertNear(MarkCentre(Sub(g) loaded.Draw(g)), MarkCentre(Sub(g) recs(5).Draw(g)))
    End Sub

    <Fact>
    Public Sub TelemetryInterpolatesEveryRecordBetweenItsSamples()
        ' records every 3 m of a 30 m lap: the first at the first sample, the 8th between the last two
        Using closer As New ModalDriver
            Dim recs() As LPRec = ImportTel(30, True, 3, 1, 9, 2, 15, 3, 21, 4, 27, 5)
            Assert.Empty(closer.Texts)
            Assert.Equal(10, recs.Length)
            Assert.Equal(1.0, CDbl(recs(0).getLatoffset))
            Assert.Equal(4.5, CDbl(recs(7).getLatoffset), 4)
            ' the last, past every sample, between the last sample and the first one lap on
            Assert.Equal(3.0, CDbl(recs(9).getLatoffset), 4)
            ' no sample near the start line: no record
            Assert.Empty(ImportTel(12, True, 5, 1, 7, 2))
        End Using
    End Sub

End Class
