' Loads, edits, draws and saves a binary file of track records kept in the track folder, and can
' rebuild those records from a telemetry text file. LPFile reads a header of two 2-byte version
' fields and an Int32 count, then six Singles per record, and builds one LPRec for each with its
' running distance from the start. Each LPRec works out from that distance which of the 1-based
' segments it lies on and how far into it, and Draw turns that into a point beside the segment
' using the lateral offset. The get* functions act as both getters and setters, and setProp,
' ImportTel and saveFile all go through them.
Imports System
Imports System.IO
Imports CL4Lib.CenteLine
Imports System.Drawing
Imports System.Drawing.Drawing2D



Public Class LPFile


    Private filename As String
    ''' <summary>
    ''' Read from the header and written back unchanged by saveFile.
    ''' </summary>
    Dim ver1(2), ver2(2) As Byte
    Private lpRecs() As LPRec
    ''' <summary>
    ''' Number of live records; lpRecs can hold one more slot than this after Delete_LastRec or
    ''' ImportTel.
    ''' </summary>
    Private lpRecCount As Int32
    Private mStream As System.IO.FileStream
    Private mFile As System.IO.File
    Private trackDir As String

    Private br As System.IO.BinaryReader
    Private bw As System.IO.BinaryWriter
    ''' <summary>
    ''' Used from index 1 upward: index 0 is never read here.
    ''' </summary>
    Private segments() As Segment
    Private segcount As Int32


    Public Sub New(ByVal _filename As String, ByVal _segments() As Segment, ByVal _segcount As Int32)
        Dim lCounter As Int32
        Dim p As Single = 0
        Dim rec As Single
        Dim tSeg As Segment
        Dim cnt1 As Integer
        segments = _segments
        segcount = _segcount
        trackDir = getTrackDir()
        filename = _filename
        mStream = System.IO.File.OpenRead(trackDir & "\" & filename)
        br = New System.IO.BinaryReader(mStream)
        ver1 = br.ReadBytes(2)
        ver2 = br.ReadBytes(2)
        lpRecCount = br.ReadInt32
        ' Counts above 5000 are rejected with a message, and the constructor returns with no
        ' records before any record array is sized or read.
        If lpRecCount > 5000 Then MsgBox("Error in file") : lpRecCount = 0 : Exit Sub
        ReDim lpRecs(lpRecCount - 1)

        For lCounter = 1 To lpRecCount
            Dim speed As Single = br.ReadSingle
            Dim latoffset As Single = br.ReadSingle
            Dim latspeed As Single = br.ReadSingle
            Dim yaw As Single = br.ReadSingle
            Dim length As Single = br.ReadSingle
            Dim flag As Single = br.ReadSingle
            ' p is the running distance, and a record with no positive length still advances 3, so
            ' lengths 2.5, 0, 4 give distances 2.5, 5.5, 9.5.
            If length > 0 Then
                p += length
            Else
                p += 3
            End If
            Dim segptr As Single = 0

            For cnt1 = 1 To _segcount
                segptr += _segments(cnt1).GetLength
                If segptr > p Then
                    tSeg = _segments(cnt1)
                    Exit For
                End If
            Next
            lpRecs(lCounter - 1) = New LPRec(speed, latoffset, latspeed, yaw, length, flag, p, _segments, _segcount)
        Next

        br.Close()

    End Sub

    ''' <summary>
    ''' Adds one node for the file, tagged with this LPFile, and under it one node per record
    ''' numbered from 1.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        Dim reccount As Int32
        Dim lpTN As New TreeNode(filename)
        _parent.Nodes.Add(lpTN)
        lpTN.Tag = Me

        For reccount = 1 To lpRecCount

            lpRecs(reccount - 1).LoadTreeView(lpTN, reccount)
        Next
    End Sub

    Public Sub LoadListView(ByVal _lv As ListView)

    End Sub

    ''' <summary>
    ''' With no index every record is drawn in red; otherwise only lpRecs(_recnum), taken as a
    ''' zero-based index, is drawn with the white highlight pen.
    ''' </summary>
    Public Sub Draw(ByVal _myGraphics As System.Drawing.Graphics, Optional ByVal _recnum As Int32 = -1)
        Dim recnum As Int32
        If _recnum = -1 Then
            For recnum = 1 To lpRecCount
                lpRecs(recnum - 1).Draw(_myGraphics)
            Next
        Else
            lpRecs(_recnum).Draw(_myGraphics, False, True)
        End If
    End Sub
    Public Sub saveFile()
        Dim cntr As Int32
        ' OpenWrite opens an existing file without truncating it, so the old file is deleted first
        ' to leave no stale bytes past the new end.
        If System.IO.File.Exists(trackDir & "\" & filename) Then
            System.IO.File.Delete(trackDir & "\" & filename)
        End If

        mStream = System.IO.File.OpenWrite(trackDir & "\" & filename)
        bw = New System.IO.BinaryWriter(mStream)

        ' The header is the two stored version fields and the current count, followed by six
        ' Singles per record in the order below.
        bw.Write(ver1)
        bw.Write(ver2)
        bw.Write(lpRecCount)
        Dim speed, latspeed, latOffset, yawrate, flag, len As Single
        For cntr = 0 To lpRecCount - 1

            speed = lpRecs(cntr).getSpeed
            latspeed = lpRecs(cntr).getLatSpeed
            latOffset = lpRecs(cntr).getLatoffset
            yawrate = lpRecs(cntr).getYawRate
            len = lpRecs(cntr).getLength
            flag = lpRecs(cntr).getFlag

            bw.Write(speed)
            bw.Write(latspeed)
            bw.Write(latOffset)

            bw.Write(yawrate)
            bw.Write(len)
            bw.Write(flag)
        Next
        bw.Close()
    End Sub

    ''' <summary>
    ''' Needs at least one record. The last slot is cleared and the count drops, but ReDim to the
    ''' new count keeps a spare slot: 10 records become a count of 9 in a 10-slot array whose last
    ''' element is Nothing.
    ''' </summary>
    Public Sub Delete_LastRec()
        lpRecs(lpRecCount - 1) = Nothing

        lpRecCount -= 1
        ReDim Preserve lpRecs(lpRecCount)

    End Sub


    Public Function RecCount()
        Return lpRecCount
    End Function

    ''' <summary>
    ''' Changes one field on records _startRec through _endRec, both 1-based and inclusive. _prop
    ''' picks the field (1 speed, 2 lateral speed, 3 lateral offset, 4 yaw rate, 5 length, 6 flag;
    ''' any other value changes nothing), and _valoffset adds _value instead of replacing: records 3
    ''' to 5 with _prop 1, _value 2 and _valoffset True each get 2 more speed.
    ''' </summary>
    Public Sub setProp(ByVal _startRec As Integer, ByVal _endRec As Integer, ByVal _value As Single, ByVal _prop As Integer, ByVal _valoffset As Boolean)
        Dim cntr As Integer

        For cntr = _startRec - 1 To _endRec - 1
            Select Case _prop
                Case 1
                    If _valoffset Then
                        lpRecs(cntr).getSpeed(lpRecs(cntr).getSpeed + _value)
                    Else
                        lpRecs(cntr).getSpeed(_value)
                    End If
                Case 2
                    If _valoffset Then
                        lpRecs(cntr).getLatSpeed(lpRecs(cntr).getLatSpeed + _value)
                    Else
                        lpRecs(cntr).getLatSpeed(_value)
                    End If
                Case 3
                    If _valoffset Then
                        lpRecs(cntr).getLatoffset(lpRecs(cntr).getLatoffset + _value)
                    Else
                        lpRecs(cntr).getLatoffset(_value)
                    End If
                Case 4
                    If _valoffset Then
                        lpRecs(cntr).getYawRate(lpRecs(cntr).getYawRate + _value)
                    Else
                        lpRecs(cntr).getYawRate(_value)
                    End If
                Case 5
                    If _valoffset Then
                        lpRecs(cntr).getLength(lpRecs(cntr).getLength + _value)
                    Else
                        lpRecs(cntr).getLength(_value)
                    End If
                Case 6
                    If _valoffset Then
                        lpRecs(cntr).getFlag(lpRecs(cntr).getFlag + _value)
                    Else
                        lpRecs(cntr).getFlag(_value)
                    End If
                Case Else
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Replaces all records with ones built from a telemetry text file; the flags choose which
    ''' fields are filled, and _interpol chooses between evenly spaced records and one record per
    ''' kept line.
    ''' </summary>
    Public Sub ImportTel(ByVal _telFile As String, ByVal _speed As Boolean, ByVal _latoffset As Boolean, ByVal _yaw As Boolean, ByVal _LatSpeed As Boolean, ByVal _trkLen As Double, ByVal _interpol As Boolean)


        Dim recnum As Int32
        Dim midata() As LPTelInterPolRec

        Dim mifilename As String
        Dim mirecnum As Int32
        Dim nRecLen As Int32
        Dim myPrevLat As Single
        Dim milp As LPTelInterPol
        Dim milptel As LPTel
        Dim loopcount As Int32
        Dim reclen, singlenum As Single
        Dim fs As System.IO.FileStream
        Dim milplen As Double
        Dim inSeg As Boolean
        Dim MyPrevSpeed As Single

        ' milplen is _trkLen rounded up to a whole number: 1000.4 rounds to 1000, which is below
        ' it, so it becomes 1001.
        milplen = System.Math.Round(_trkLen, 0)
        If milplen < _trkLen Then
            milplen += 1
        End If


        ' Aims for one record per 3 units, the same step the constructor uses for records with no
        ' length; 1001 / 3 rounds to 334.
        nRecLen = milplen / 3
        inSeg = False
        myPrevLat = 0
        mirecnum = 0
        singlenum = 0
        ReDim lpRecs(0)


        fs = System.IO.File.OpenRead(_telFile)
        milptel = New LPTel(fs)
        ' The first two lines are skipped before parsing is turned on.
        milptel.ReadLine()
        milptel.ReadLine()
        milptel.setParse(True)
        mifilename = milptel.ReadLine
        While mifilename IsNot Nothing



            ' Lines are dropped until one has a longitudinal position from 0 up to 4; from then on
            ' inSeg stays True and every line is kept.
            If (milptel.getLongi >= 0) And (milptel.getLongi < 4) Then
                inSeg = True
            End If

            If inSeg = True Then
                ReDim Preserve midata(mirecnum)
                ' The last argument is the distance since the previous kept line, and the first
                ' kept line measures it from 0.
                midata(mirecnum) = New LPTelInterPolRec(milptel.getLongi(), milptel.getSpeed, milptel.getLatSpeed, milptel.getLatOffset, milptel.getYaw, milptel.getLongi - myPrevLat)
                myPrevLat = milptel.getLongi
                mirecnum += 1
            End If

            mifilename = milptel.ReadLine

        End While


        milptel.Close()

        milp = New LPTelInterPol(midata, mirecnum, milplen)
        ' Without interpolation, or with no line kept to interpolate from, there is one record for
        ' each kept line.
        If _interpol = False Or mirecnum = 0 Then nRecLen = mirecnum
        ' An upper bound of nRecLen leaves one spare slot past the last record.
        ReDim Preserve lpRecs(nRecLen)
        If _interpol = True Then
            ' Spreads the rounded length evenly: 1001 / 334 gives records about 2.997 long.
            reclen = milplen / nRecLen
            milp.SetLen(reclen)
            For loopcount = 1 To nRecLen

                ' Each record is placed on the track at the distance it ends at.
                lpRecs(loopcount - 1) = New LPRec(0, 0, 0, 0, 0, 0, singlenum + reclen, segments, segcount)
                milp.GetNextInterPol()

                ' Speed is multiplied by 3.1 × 5 / 100, so 200 becomes 31; lateral speed below
                ' uses / 1000 instead, so 200 becomes 3.1.
                If _speed = True Then
                    lpRecs(loopcount - 1).getSpeed((milp.getSpeed / 100) * 3.1 * 5) 'this isn't quite working correcty.
                End If
                If _LatSpeed = True Then
                    lpRecs(loopcount - 1).getLatSpeed((milp.getLatSpeed / 1000) * 3.1 * 5)
                End If

                ' Fields whose flag is False keep the 0 given to the constructor.
                If _latoffset = True Then lpRecs(loopcount - 1).getLatoffset(milp.getLatOffset)
                If _yaw = True Then lpRecs(loopcount - 1).getYawRate(milp.getYaw)

                singlenum += reclen
                lpRecs(loopcount - 1).getLength(reclen)
                ' After the add, singlenum equals the distance passed to the constructor, so dlong
                ' keeps the same value here.
                lpRecs(loopcount - 1).setDlong(singlenum)

            Next
        Else


            reclen = milplen / nRecLen

            ' One record per kept line. The stored distances are differences between successive
            ' lines, so their running sum gives each record its line's own position: lines at 1.5,
            ' 4.0 and 6.2 give lengths 1.5, 2.5, 2.2 and distances 1.5, 4.0, 6.2.
            For loopcount = 1 To nRecLen
                lpRecs(loopcount - 1) = New LPRec(0, 0, 0, 0, 0, 0, singlenum + midata(loopcount - 1).getLen, segments, segcount)
                If _speed = True Then
                    lpRecs(loopcount - 1).getSpeed((midata(loopcount - 1).getSpeed / 100) * 3.1 * 5) 'this isn't quite working correcty.
                End If
                If _LatSpeed = True Then
                    lpRecs(loopcount - 1).getLatSpeed((midata(loopcount - 1).getLatSpeed / 1000) * 3.1 * 5)
                End If

                If _latoffset = True Then lpRecs(loopcount - 1).getLatoffset(midata(loopcount - 1).getLatOffset)
                If _yaw = True Then lpRecs(loopcount - 1).getYawRate(midata(loopcount - 1).getYaw)

                singlenum += midata(loopcount - 1).getLen
                lpRecs(loopcount - 1).getLength(midata(loopcount - 1).getLen)
                lpRecs(loopcount - 1).setDlong(singlenum)
            Next
        End If
        ' The count is set last so it matches the records filled, not the spare slot.
        lpRecCount = nRecLen

    End Sub

End Class

''' <summary>
''' One record holding its field values, its distance from the start, and the segment and in-segment
''' position fixed when it is built.
''' </summary>
Public Class LPRec
    Private speed As Single
    Private latspeed As Single
    Private latoffset As Single
    Private yawrate As Single
    Private flag As Single
    Private len As Single
    Private dlong As Single
    ''' <summary>
    ''' Zero-based count of segments passed; the segment used is _segments(segq + 1).
    ''' </summary>
    Private segq As Int32
    ''' <summary>
    ''' Distance into the segment, or on curves the turn converted from that distance.
    ''' </summary>
    Private seqr As Double
    Private segment As Segment

    Public Sub New(ByVal _speed As Single, ByVal _latspeed As Single, ByVal _latoffset As Single, ByVal _yawrate As Single, ByVal _len As Single, ByVal _flag As Single, ByVal _dlong As Double, ByVal _segments() As Segment, ByVal _segcount As Int32)
        Dim dd As Double = CenteLine.Radians(270)
        Dim segcounter As Double
        speed = _speed
        latspeed = _latspeed
        latoffset = _latoffset
        yawrate = _yawrate
        flag = _flag
        len = _len
        dlong = _dlong
        Dim tseg() As Segment = _segments
        Dim c As Int32
        c = _segcount
        segcounter = 0
        segq = 0
        ' Adds segment lengths from index 1 until the sum passes dlong. With lengths 10, 20, 15, a
        ' dlong of 25 stops on the second segment with the sum at 30 and segq 1.
        Do
            segcounter += tseg(segq + 1).GetSegLength()
            If segcounter > dlong Then
                Exit Do
            End If
            segq += 1
            If segq > c - 1 Then
                Exit Do
            End If
        Loop
        ' A dlong at or beyond the total runs segq up to the count, so it is pulled back to the
        ' last segment; with the lengths above, dlong 50 lands on the third segment with seqr 20,
        ' past its end.
        If segq + 1 > c Then
            segq = c - 1
        End If

        ' Taking back the chosen segment's length leaves its start distance, so seqr is how far
        ' dlong lies into it: 25 - 10 = 15.
        segcounter -= tseg(segq + 1).GetSegLength()
        seqr = dlong - segcounter

        ' On curve types 1 and 2 seqr becomes seqr × 360 / (2π × radius), the turn in degrees for
        ' that arc, before it goes through CenteLine.Radians; 15 along a radius of 30 gives about
        ' 28.65.
        If tseg(segq + 1).GetSegType = 1 Or tseg(segq + 1).GetSegType = 2 Then
            If tseg(segq + 1).GetAngleRadians < CenteLine.Radians(180) Then

                seqr *= 360 : seqr /= 2 : seqr /= CenteLine.pi : seqr /= tseg(segq + 1).GetRadius : seqr = CenteLine.Radians(seqr)
            Else
                seqr *= 360 : seqr /= 2 : seqr /= CenteLine.pi : seqr /= tseg(segq + 1).GetRadius : seqr = CenteLine.Radians(seqr)
            End If

        End If

        segment = tseg(segq + 1)

    End Sub

    ''' <summary>
    ''' The Tag lets a selected tree node lead back to this record.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal reccount As Int32)

        Dim recsTN As New TreeNode("Record " & reccount)
        _parent.Nodes.Add(recsTN)
        recsTN.Tag = Me

    End Sub

    ''' <summary>
    ''' Subitems are attached by position 0 to 6, so the list must be empty before the call or the
    ''' values land on older rows.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("DLong") : _lv.Items.Item(0).SubItems.Add(dlong)
        _lv.Items.Add("Speed") : _lv.Items.Item(1).SubItems.Add(speed)
        _lv.Items.Add("Lat Speed") : _lv.Items.Item(2).SubItems.Add(latspeed)
        _lv.Items.Add("Lat Offset") : _lv.Items.Item(3).SubItems.Add(latoffset)
        _lv.Items.Add("Yaw Rate") : _lv.Items.Item(4).SubItems.Add(yawrate)
        _lv.Items.Add("Length") : _lv.Items.Item(5).SubItems.Add(len)
        _lv.Items.Add("Flag") : _lv.Items.Item(6).SubItems.Add(flag)

    End Sub
    '8/8/2011 : new draw routine
    Public Sub Draw(ByVal _myGraphics As System.Drawing.Graphics, Optional ByVal _curLPFile As Boolean = False, Optional ByVal _curLPRec As Boolean = False)
        Dim dd As Double = CenteLine.Radians(270)
        Dim mypen, redpen As Pen


        Dim x, y As Double
        Dim g As Graphics
        Dim v As Drawing.Drawing2D.GraphicsContainer
        Dim mymx As Drawing2D.Matrix
        Dim lppen As Pen

        mypen = New Pen(System.Drawing.Color.White)
        redpen = New Pen(System.Drawing.Color.Red)
        lppen = redpen
        ' The current record is drawn white, all others red.
        If _curLPRec = True Then lppen = mypen

        ' On a curve, the point lies on a circle of radius (radius - latoffset) around the centre,
        ' at the start angle + seqr + 270°. Angles of 180° or more (right-hand curves, centre on
        ' the right) mirror the point through the centre, turn seqr the other way and use radius +
        ' latoffset.
        If segment.GetSegType = 1 Or segment.GetSegType = 2 Then
            If segment.GetAngleRadians >= 0 And segment.GetAngleRadians < CenteLine.Radians(180) Then
                x = segment.GetCX + ((segment.GetRadius - Me.latoffset) * System.Math.Cos(((segment.GetSORadians + seqr) + dd)))
                y = segment.GetCY + ((segment.GetRadius - Me.latoffset) * System.Math.Sin(((segment.GetSORadians + seqr) + dd)))
            Else
                x = segment.GetCX - ((segment.GetRadius + Me.latoffset) * System.Math.Cos(((segment.GetSORadians - seqr) + dd)))
                y = segment.GetCY - ((segment.GetRadius + Me.latoffset) * System.Math.Sin(((segment.GetSORadians - seqr) + dd)))

            End If
            ' The container keeps the caller's transform outside it, so replacing Transform only
            ' moves this one mark, and EndContainer restores the caller's state; y is negated
            ' because screen y grows downward.
            v = _myGraphics.BeginContainer()

            mymx = New Drawing2D.Matrix()
            mymx.Translate(x, -y, System.Drawing.Drawing2D.MatrixOrder.Append)

            _myGraphics.Transform = mymx
            ' Each record is drawn as a one-unit line from its point along the x axis.
            _myGraphics.DrawLine(lppen, 0, 0, 1, 0)
            _myGraphics.EndContainer(v)

        Else
            ' Straight segment: move seqr along the start direction, then latoffset at 90° to it;
            ' start (0, 0), angle 0, seqr 5 and latoffset 2 give (5, 2).
            x = segment.GetSX + (seqr * System.Math.Cos(segment.GetSORadians))
            y = segment.GetSY + (seqr * System.Math.Sin(segment.GetSORadians))

            x += (Me.latoffset * System.Math.Cos(((segment.GetSORadians + CenteLine.Radians(90)))))
            y += (Me.latoffset * System.Math.Sin(((segment.GetSORadians + CenteLine.Radians(90)))))

            v = _myGraphics.BeginContainer()

            mymx = New Drawing2D.Matrix()
            mymx.Translate(x, -y, System.Drawing.Drawing2D.MatrixOrder.Append)

            _myGraphics.Transform = mymx
            _myGraphics.DrawLine(lppen, 0, 0, 1, 0)
            _myGraphics.EndContainer(v)

        End If
        mypen.Dispose() : redpen.Dispose() : mymx.Dispose()

    End Sub

    ''' <summary>
    ''' Only DLong has a hint; every other property gives an empty string.
    ''' </summary>
    Public Function SetHint(_prop As String) As String
        SetHint = ""

        Select Case _prop
            Case "DLong"
                SetHint = "Distance from start, this is not editable."
        End Select

    End Function

    ''' <summary>
    ''' Each get* function also sets its field when given a value; -999 means no value, so a field
    ''' can never be set to exactly -999 this way.
    ''' </summary>
    Public Function getSpeed(Optional ByVal _speed As Single = -999) As Object
        If _speed <> "-999" Then speed = _speed
        getSpeed = speed
    End Function
    Public Function getLatSpeed(Optional ByVal _latspeed As Single = -999) As Object
        If _latspeed <> "-999" Then latspeed = _latspeed
        getLatSpeed = latspeed
    End Function
    Public Function getLatoffset(Optional ByVal _latoffset As Single = -999) As Object
        If _latoffset <> "-999" Then latoffset = _latoffset
        getLatoffset = latoffset
    End Function
    Public Function getYawRate(Optional ByVal _yaw As Single = -999) As Object
        If _yaw <> "-999" Then yawrate = _yaw
        getYawRate = yawrate
    End Function
    Public Function getFlag(Optional ByVal _flag As Single = -999) As Object
        If _flag <> "-999" Then flag = _flag
        getFlag = flag
    End Function
    Public Function getLength(Optional ByVal _len As Single = -999) As Object
        If _len <> "-999" Then len = _len
        getLength = len
    End Function
    ''' <summary>
    ''' _prop takes the row labels from LoadListView. The text is converted to the field's type, and
    ''' text that cannot be converted is caught, shows a message and leaves the field as it was;
    ''' DLong is refused.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String, Optional ByVal _degrees As Boolean = False)
        Try
            Select Case _prop
                Case "DLong"
                    MsgBox("Sorry you can't edit this" & vbNewLine & "More for informational purposes.")
                Case "Speed"
                    speed = _editValue
                Case "Lat Speed"
                    latspeed = _editValue
                Case "Lat Offset"
                    latoffset = _editValue
                Case "Yaw Rate"
                    yawrate = _editValue
                Case "Length"
                    len = _editValue
                Case "Flag"
                    flag = _editValue

                Case Else
            End Select
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try

    End Sub

    ''' <summary>
    ''' Only dlong changes; the segment and seqr chosen in the constructor stay, so Draw still uses
    ''' the position found there.
    ''' </summary>
    Public Sub setDlong(ByVal _dlong As Single)
        dlong = _dlong
    End Sub

End Class
