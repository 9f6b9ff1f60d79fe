' Models one road segment, either straight or a circular arc, both as numbers (start and end
' point, headings, sweep, radius, arc centre) and as the XML node it was read from. The XML
' constructor reads the children that follow segment_type into the fields, then derives the sweep,
' radius and centre. GetXMLNode writes the fields back into the same node in the same order. The
' Get... members take an optional sentinel argument: any other value is stored first, and some of
' them then rebuild the end pose through CalcEnd, which recomputes eo, ex, ey and the centre from
' the start pose, Angle and Radius. The section members read and edit the X_, W_ and
' F_SectionDescriptor children of the node by child position. The Draw members turn those lat
' offsets into screen points beside the centreline, sampling curves at six equal steps of the
' sweep.
Imports System.Drawing
Imports System.Windows.Forms

Public Class Segment


    ''' <summary>
    ''' One record of the seg_end_myst_1 element as getE1 fills it: xx1 and xx2 come from element
    ''' text converted to Single, and xx3 from text converted to Integer.
    ''' </summary>
    Public Structure endMyst1
        Public xx1 As Single
        Public xx2 As Single
        Public xx3 As Integer
    End Structure

    Public Structure endMyst2
        Public xx1 As Single
        Public xx2 As Single
        Public xx3 As Single
        Public xx4 As Single
    End Structure


    Private sx As Double 'start x
    Private sy As Double 'start y
    Private ex As Double 'end x
    Private ey As Double 'end y
    Private so As Double 'start orientation
    Private eo As Double 'end orientation
    ''' <summary>
    ''' Arc centre x, written only by CalcOrigin. It is kept current only for curves, and the Draw
    ''' members read it together with cy.
    ''' </summary>
    Private cx As Double
    Private cy As Double
    Private b1 As Byte 'bella
    Private b2 As Byte 'bella
    ''' <summary>
    ''' The XML holds a single code for any curve: the constructor splits it into 1 or 2 by sweep,
    ''' and GetXMLNode writes 2 back as 1.
    ''' </summary>
    Private type As Integer 'road type 0-non curved 1-left curve 2-right curve
    ''' <summary>
    ''' Holds the arc radius for curves. For straights CalcLength stores the straight length here,
    ''' which is why the list row is labelled Radius/Length.
    ''' </summary>
    Private Radius As Double
    ''' <summary>
    ''' Counterclockwise sweep from so to eo, in the range from zero up to a full turn. Below half a
    ''' turn the segment is a left curve. Otherwise it is a right curve whose real clockwise turn is
    ''' a full turn minus Angle, so a stored 270 degrees means a right 90.
    ''' </summary>
    Public Angle As Double 'angle of the curve
    ''' <summary>
    ''' Cached by GetXInnerLat and GetXOutterLat. DrawFSection and DrawSF refresh them before use,
    ''' while other readers see whatever the last refresh left behind.
    ''' </summary>
    Private instartLat, inendlat, outstartLat, outendlat As Double 'inner and outter lat
    ''' <summary>
    ''' The section members read and write through this reference, and GetXMLNode returns it. Edits
    ''' therefore land in the caller's XML document.
    ''' </summary>
    Private xmlNode As Xml.XmlNode 'node to reflect back to xml

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim node As Xml.XmlNode
        Dim curNode As Xml.XmlNode
        ' Skips leading children until segment_type. If there is none, curNode ends as Nothing and
        ' the FirstChild access below throws.
        curNode = xmlNode.FirstChild

        While Not curNode Is Nothing
            If curNode.Name = "segment_type" Then
                Exit While
            Else
                curNode = curNode.NextSibling
            End If
        End While
        node = curNode.FirstChild

        ' From here the values are read by position: segment_type, then start x, y and heading,
        ' then end x, y and heading, then b1 and b2, as consecutive siblings. Inserting or
        ' reordering a sibling in the XML shifts every later value. GetValue returns text, and
        ' non-numeric text fails at these assignments.
        type = GetValue(curNode)
        curNode = curNode.NextSibling 'begin

        sx = GetValue(curNode)
        curNode = curNode.NextSibling
        sy = GetValue(curNode)
        curNode = curNode.NextSibling
        so = GetValue(curNode)


        curNode = curNode.NextSibling
        ex = GetValue(curNode)
        curNode = curNode.NextSibling
        ey = GetValue(curNode)
        curNode = curNode.NextSibling
        eo = GetValue(curNode)
        curNode = curNode.NextSibling

        b1 = GetValue(curNode)
        curNode = curNode.NextSibling

        b2 = GetValue(curNode)
        ' Sweep is eo minus so, lifting eo by a full turn when it wraps past so. For example, so
        ' 350 and eo 10 degrees give eo 370 and Angle 20, and eo is then put back to 10.
        If eo < so Then
            eo = eo + CenteLine.Radians(360.0)
            Angle = eo - so
            eo = eo - CenteLine.Radians(360.0)
        Else
            Angle = eo - so
        End If
        ' Only a stored 1 counts as curved. CalcRadius uses just the end points and Angle, and it
        ' must run before CalcOrigin, which needs Radius. The sweep then decides left (1) or right
        ' (2).
        If type = 1 Then 'curved
            CalcRadius()
            CalcOrigin()
            If Angle < CenteLine.Radians(180.0) Then
                type = 1 'left hand curve
            Else
                type = 2
            End If
        Else
            ' Any other stored type is kept as it is, and Radius becomes the straight-line
            ' distance between the two ends.
            CalcLength()
        End If

    End Sub

    ''' <summary>
    ''' Places the segment from a start pose, sweep and radius, then derives the end. For curves the
    ''' sweep is flipped to match the requested hand: type 1 with Angle 270 degrees becomes 90, and
    ''' type 2 with 90 becomes 270. Any other type is stored as 0. CalcEnd is then called without
    ''' _calcStraight, so for a straight ex, ey and eo keep their previous values.
    ''' </summary>
    Public Sub SetAll(ByVal _sx As Double, ByVal _sy As Double, ByVal _so As Double, ByVal _angle As Double, ByVal _radius As Double, ByVal _type As Integer)
        sx = _sx
        sy = _sy
        so = _so
        Angle = _angle
        Radius = _radius
        If _type = 1 Or _type = 2 Then
            type = _type
            If _type = 1 And Angle >= CenteLine.Radians(180.0) Then
                Angle = CenteLine.Radians(360.0) - Angle
                type = 1
            End If
            If _type = 2 And Angle < CenteLine.Radians(180.0) Then
                Angle = CenteLine.Radians(360.0) - Angle
                type = 2
            End If
        Else
            type = 0
        End If
        CalcEnd()
    End Sub

    ''' <summary>
    ''' Writes the fields back into the stored node in the sibling order the constructor reads, so
    ''' the two methods must change together. It returns the node object itself, not a copy.
    ''' </summary>
    Public Function GetXMLNode() As Xml.XmlNode
        Dim node As Xml.XmlNode
        Dim curNode As Xml.XmlNode
        curNode = xmlNode.FirstChild

        While Not curNode Is Nothing
            If curNode.Name = "segment_type" Then
                Exit While
            Else
                curNode = curNode.NextSibling
            End If
        End While
        node = curNode.FirstChild

        ' Right curves are saved as 1 because the XML only marks a segment as curved. The hand is
        ' recovered from the sweep when the node is read again.
        If type = 2 Then
            SetValue(curNode, 1)
        Else
            SetValue(curNode, type)
        End If
        curNode = curNode.NextSibling 'begin
        ' Fixed-width text: coordinates get at least four integer digits and headings three,
        ' followed by a long run of padded decimals. For example, sx 12.5 starts with 0012.5.
        SetValue(curNode, Format(sx, "0000.000000000000000000000000000"))
        curNode = curNode.NextSibling
        SetValue(curNode, Format(sy, "0000.000000000000000000000000000"))
        curNode = curNode.NextSibling
        SetValue(curNode, Format(so, "000.000000000000000000000000000"))

        curNode = curNode.NextSibling 'end
        SetValue(curNode, Format(ex, "0000.000000000000000000000000000"))
        curNode = curNode.NextSibling
        SetValue(curNode, Format(ey, "0000.000000000000000000000000000"))
        curNode = curNode.NextSibling
        SetValue(curNode, Format(eo, "000.000000000000000000000000000"))

        curNode = curNode.NextSibling
        ' Bytes are padded to three digits, so 7 is written as 007.
        SetValue(curNode, Format(b1, "000"))
        curNode = curNode.NextSibling
        SetValue(curNode, Format(b2, "000"))
        Return xmlNode
    End Function

    ''' <summary>
    ''' Returns the text of the node's first child as an untyped Object, and callers rely on
    ''' implicit conversion. A node without a child throws here.
    ''' </summary>
    Private Function GetValue(ByVal node As Xml.XmlNode)
        Dim child As Xml.XmlNode
        child = node.FirstChild
        Return child.Value
    End Function

    ''' <summary>
    ''' Overwrites the first child's text. Numeric arguments are converted to String on the way in.
    ''' The node must already have a text child, because none is created here.
    ''' </summary>
    Private Sub SetValue(ByVal node As Xml.XmlNode, ByVal _val As String)
        Dim child As Xml.XmlNode
        child = node.FirstChild
        child.Value = _val
    End Sub

    ''' <summary>
    ''' Radius from chord and sweep: half the chord divided by sin(Angle/2). From (0,0) to (10,10)
    ''' the chord is 14.142, and with Angle 90 degrees, 7.071 / sin 45 gives 10. A right 90 stored
    ''' as 270 uses sin 135 and also gives 10. A zero sweep divides by zero and yields a non-finite
    ''' radius.
    ''' </summary>
    Public Sub CalcRadius()
        Dim length As Double = (ey - sy) * (ey - sy) + (ex - sx) * _
           (ex - sx)
        length = Math.Sqrt(length)
        Dim half As Double = length / 2.0
        Dim sinValue As Double = Math.Sin(Angle / 2.0)
        Dim curRadius As Double = half / sinValue
        Radius = curRadius
    End Sub

    ''' <summary>
    ''' Finds the arc centre by stepping Radius from the end point at right angles to the end
    ''' heading. Left example: end (10,10), eo 90 degrees, R 10; eo minus 270 is minus 180, so cos
    ''' is -1 and sin is 0, and the centre is (0,10). Right example: end (10,-10), eo 270 degrees;
    ''' cos is 1 and sin is 0, so the centre is (0,-10).
    ''' </summary>
    Public Sub CalcOrigin()
        Dim add270degrees As Double = CenteLine.Radians(270.0)
        If Angle < CenteLine.Radians(180.0) Then
            ' Despite their names, yDiff holds the x offset and xDiff the y offset, which is why
            ' they are added to ex and ey in this order.
            Dim yDiff As Double = Math.Cos(eo - CenteLine.Radians(270.0)) * Radius
            Dim xDiff As Double = Math.Sin(eo - CenteLine.Radians(270.0)) * Radius
            cx = ex + yDiff
            cy = ey + xDiff
        Else
            cx = ex - (Radius * Math.Cos(eo - add270degrees))
            cy = ey - (Radius * Math.Sin(eo - add270degrees))
        End If
    End Sub

    ''' <summary>
    ''' Stores the end-to-end distance in Radius. For example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Public Sub CalcLength()
        Dim length As Double = (ey - sy) * (ey - sy) + (ex - sx) * _
           (ex - sx)
        length = Math.Sqrt(length)
        Radius = length
    End Sub

    ''' <summary>
    ''' Untyped access to the cached centre, which is valid only after CalcOrigin has run for a
    ''' curve.
    ''' </summary>
    Public Function GetCX()
        Return cx
    End Function
    Public Function GetCY()
        Return cy
    End Function

    ''' <summary>
    ''' Also acts as a setter: any argument other than the 999999.99 default replaces Radius, and
    ''' CalcEnd without _calcStraight then rebuilds the end for curves only. The result is the
    ''' absolute value of Radius, unlike GetLength.
    ''' </summary>
    Public Function GetRadius(Optional ByVal _radius As Double = 999999.99)
        If _radius <> 999999.99 Then
            Radius = _radius
            CalcEnd()
        End If
        Return Math.Abs(Radius)
    End Function

    ''' <summary>
    ''' Same sentinel pattern as GetRadius, but CalcEnd(True) also re-lays a straight along so with
    ''' the new length. The return keeps Radius's sign.
    ''' </summary>
    Public Function GetLength(Optional ByVal _radius As Double = 999999.99)
        If _radius <> 999999.99 Then
            Radius = _radius
            CalcEnd(True)
        End If
        Return Radius
    End Function

    ''' <summary>
    ''' Setting so here changes nothing else. The end, sweep and centre keep their old values until
    ''' something calls CalcEnd.
    ''' </summary>
    Public Function GetSORadians(Optional ByVal _so As Double = 999999.99)
        If _so <> 999999.99 Then
            so = _so
        End If
        Return so
    End Function

    ''' <summary>
    ''' Degree form of GetSORadians. The sentinel is compared against the degree argument before
    ''' conversion.
    ''' </summary>
    Public Function GetSODegrees(Optional ByVal _so As Double = 999999.99)
        If _so <> 999999.99 Then
            so = CenteLine.Radians(_so)
        End If
        Return CenteLine.Degrees(so)
    End Function

    ''' <summary>
    ''' The sweep is recomputed against so with the same full-turn wrap as the constructor, then the
    ''' end is rebuilt. A straight stays a straight.
    ''' </summary>
    Public Function GetEORadians(Optional ByVal _eoRadians As Double = 999999.99)
        ' Example: with so at 30 degrees, a new eo of 10 wraps the sweep to Angle 340, which makes
        ' a curve right-handed.
        If _eoRadians <> 999999.99 Then
            eo = _eoRadians
            If eo < so Then
                eo = eo + CenteLine.Radians(360.0)
                Angle = eo - so
                eo = eo - CenteLine.Radians(360.0)
            Else
                Angle = eo - so
            End If
            ' Half a turn or more is right-handed. Type 0 stays a straight, and for a straight
            ' CalcEnd only wraps eo.
            If type <> 0 And Angle >= CenteLine.Radians(180.0) Then
                type = 2 'right
            ElseIf type <> 0 Then
                type = 1 'left
            End If
            CalcEnd()
        End If
        Return eo
    End Function

    ''' <summary>
    ''' Same sweep and hand update as GetEORadians but without CalcEnd, so ex, ey and the centre
    ''' stay as they were. The return is eo converted to degrees, whether or not it was set.
    ''' </summary>
    Public Function GetEODegrees(Optional ByVal _eoDegrees As Double = 999999.99)
        If _eoDegrees <> 999999.99 Then
            eo = CenteLine.Radians(_eoDegrees)
            If eo < so Then
                eo = eo + CenteLine.Radians(360.0)
                Angle = eo - so
                eo = eo - CenteLine.Radians(360.0)
            Else
                Angle = eo - so
            End If
            If type <> 0 And Angle >= CenteLine.Radians(180.0) Then
                type = 2 'right
            ElseIf type <> 0 Then
                type = 1 'left
            End If
        End If
        Return CenteLine.Degrees(eo)
    End Function

    ''' <summary>
    ''' Takes a signed turn in degrees, positive for left and negative for right. The default 999
    ''' lies outside -180 to 180, so a call without an argument only reads. Minus 90 is stored as
    ''' Angle 270 and marks the segment right-handed, and the read side turns it back into minus 90.
    ''' An exact half turn counts as left here (&lt;=), whereas GetAngleRadians counts it as right.
    ''' </summary>
    Public Function GetAngleDegrees(Optional ByVal _angle As Double = 999)
        If _angle >= -180.0 And _angle <= 180.0 Then
            If _angle < 0 Then
                Angle = CenteLine.Radians(360.0) - CenteLine.Radians(Math.Abs(_angle))
            Else
                Angle = CenteLine.Radians(_angle)
            End If
            ' CalcEnd acts only when type is already 1 or 2 on entry, so it works from the type
            ' held before this call.
            CalcEnd()
            If Angle <= CenteLine.Radians(180.0) Then
                type = 1
            Else
                type = 2
            End If
        End If

        If type = 2 Then
            Return -CenteLine.Degrees(CenteLine.Radians(360.0) - (Angle))
        Else
            Return CenteLine.Degrees(Angle)
        End If
    End Function

    ''' <summary>
    ''' Radian version of GetAngleDegrees. Right curves normally come back as a negative turn: a
    ''' stored 3π/2 returns -π/2. With _bActAng True, the stored counterclockwise sweep itself is
    ''' returned. The default 999 lies far outside ±π, so a call without an argument only reads.
    ''' </summary>
    Public Function GetAngleRadians(Optional ByVal _angle As Double = 999, Optional ByVal _bActAng As Boolean = False)
        If _angle >= CenteLine.Radians(-180.0) And _angle <= CenteLine.Radians(180.0) Then
            If _angle < 0 Then
                Angle = CenteLine.Radians(360.0) - Math.Abs(_angle)
            Else
                Angle = _angle
            End If
            CalcEnd()
            If Angle < CenteLine.Radians(180.0) Then
                type = 1
            Else
                type = 2
            End If
        End If
        If type = 2 Then
            If Not _bActAng Then
                Return -(CenteLine.Radians(360.0) - Angle)
            Else
                Return Angle
            End If

        Else
            Return Angle
        End If
    End Function


    ''' <summary>
    ''' Returns the hand-aware type, which can be 2, unlike the value GetXMLNode writes.
    ''' </summary>
    Public Function GetSegType()
        Return type
    End Function

    ''' <summary>
    ''' Converts the segment between straight and curved in place. Any value other than 0, 1 or 2
    ''' changes nothing.
    ''' </summary>
    Public Sub SetSegType(ByVal _type As Integer)
        If _type = 0 Then
            type = 0
            ' A straight needs a positive length, so 10 is used when there is none. The end is
            ' then laid out along so.
            If Radius <= 0 Then
                Radius = 10.0
            End If
            eo = so
            CalcEnd(True)
        End If

        Dim add270degrees As Double

        If _type = 1 Or _type = 2 Then
            ' Flips the sweep to the requested hand as SetAll does. Further down the radius is
            ' kept at 1 or more.
            If _type = 1 And Angle >= CenteLine.Radians(180.0) Then
                Angle = CenteLine.Radians(360.0) - Angle
                type = 1
            End If
            If _type = 2 And Angle < CenteLine.Radians(180.0) Then
                Angle = CenteLine.Radians(360.0) - Angle
            End If
            ' eo is wrapped once: so 300 with Angle 90 degrees gives 390, stored as 30.
            eo = so + Angle
            If eo >= CenteLine.Radians(360.0) Then
                eo = eo - CenteLine.Radians(360.0)
            End If
            type = _type
            If Radius <= 1 Then
                Radius = 1
            End If

            ' These end values do not last. CalcOrigin and then CalcEnd recompute eo, ex, ey and
            ' the centre from so, Angle and Radius, and CalcEnd's results are what remain.
            If Angle < CenteLine.Radians(180.0) Then
                ex = sx + (Radius * Math.Cos(so - add270degrees)) - _
                  (Radius * Math.Cos(so + Angle - add270degrees))
                ey = sy + (Radius * Math.Sin(so - add270degrees)) - _
                   (Radius * Math.Sin(so + Angle - add270degrees))

            Else
                ex = sx - (Radius * Math.Cos(so - add270degrees)) + _
                   (Radius * Math.Cos(so + Angle - add270degrees))
                ey = sy - (Radius * Math.Sin(so - add270degrees)) + _
                   (Radius * Math.Sin(so + Angle - add270degrees))
            End If
            CalcOrigin()
            CalcEnd()
        End If
    End Sub

    ''' <summary>
    ''' Coordinate accessors set only their own field when given a value. No end point, sweep or
    ''' centre is recomputed.
    ''' </summary>
    Public Function GetSX(Optional ByVal _sx As Double = 999999.99)
        If _sx <> 999999.99 Then
            sx = _sx
        End If
        Return sx
    End Function

    Public Function GetEX(Optional ByVal _ex As Double = 999999.99)
        If _ex <> 999999.99 Then
            ex = _ex
        End If
        Return ex
    End Function

    Public Function GetSY(Optional ByVal _sy As Double = 999999.99)
        If _sy <> 999999.99 Then
            sy = _sy
        End If
        Return sy
    End Function

    Public Function GetEY(Optional ByVal _ey As Double = 999999.99)
        If _ey <> 999999.99 Then
            ey = _ey
        End If
        Return ey
    End Function

    ''' <summary>
    ''' 255 is the no-value default, so the value 255 cannot be stored through this call. The same
    ''' holds for GetB2.
    ''' </summary>
    Public Function GetB1(Optional ByVal _b1 As Byte = 255)
        If _b1 <> 255 Then
            b1 = _b1
        End If
        Return b1
    End Function

    Public Function GetB2(Optional ByVal _b2 As Byte = 255)
        If _b2 <> 255 Then
            b2 = _b2
        End If
        Return b2
    End Function

    ''' <summary>
    ''' Rebuilds the end pose from the start, sweep and Radius. Left example: start (0,0), so 0,
    ''' Angle 90 degrees, R 10. Here cos(so - 270) is 0 and sin is 1, while cos(so + Angle - 270) is
    ''' -1 and sin is 0, so the end is (10,10) with eo 90, and CalcOrigin places the centre at
    ''' (0,10). With Angle 270 the signs flip, giving end (10,-10), eo 270 and centre (0,-10).
    ''' </summary>
    Public Sub CalcEnd(Optional ByVal _calcStraight As Boolean = False)
        'called to calc the end point of the segment
        If type = 1 Or type = 2 Then
            Dim add270degrees As Double = CenteLine.Radians(270.0)
            ' Each value passes through CStr and is converted straight back to Double on
            ' assignment.
            eo = CStr(so + Angle)
            ' A heading of a full turn or more is wrapped once; with so below a full turn, one
            ' subtraction is enough.
            If CenteLine.Degrees(eo) >= 360.0 Then
                eo = CStr(eo - CenteLine.Radians(360.0))
            End If
            ' An exact half turn is built with the left-arc formula here.
            If Angle <= CenteLine.Radians(180.0) Then
                ex = CStr(sx + (Radius * Math.Cos(so - add270degrees)) - _
                  (Radius * Math.Cos(so + Angle - add270degrees)))
                ey = CStr(sy + (Radius * Math.Sin(so - add270degrees)) - _
                   (Radius * Math.Sin(so + Angle - add270degrees)))

            Else
                ex = CStr(sx - (Radius * Math.Cos(so - add270degrees)) + _
                   (Radius * Math.Cos(so + Angle - add270degrees)))
                ey = CStr(sy - (Radius * Math.Sin(so - add270degrees)) + _
                   (Radius * Math.Sin(so + Angle - add270degrees)))
            End If
            CalcOrigin()
        ElseIf _calcStraight Then
            eo = so
            ex = CStr(sx + (Radius * Math.Cos(so - CenteLine.Radians(360.0))))
            ey = CStr(sy + (Radius * Math.Sin(so - CenteLine.Radians(360.0))))
            CalcLength()
        End If
        ' Final wrap of eo. It also catches headings that were set directly rather than computed
        ' above.
        If eo > CenteLine.Radians(360.0) Then
            eo = CStr(eo - CenteLine.Radians(360.0))
        End If

    End Sub

    ''' <summary>
    ''' For every X_SectionDescriptor, copies one altitude onto the other by child position. With
    ''' _endalt False, the second child (the begin alt in GetAlt's layout) is copied to the fifth
    ''' (the end alt); with True, the fifth is copied to the second. The value passes through a
    ''' Double, so it is written back in default number format.
    ''' </summary>
    Public Function MakeXLatsSameAlt(ByVal _endalt As Boolean)
        'make the inner and outer lats the same
        Dim tempLat As Double
        Dim retVal
        Dim node As Xml.XmlNode
        Dim node2 As Xml.XmlNode
        Dim alt1, alt2, lat1, lat2 As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                ' These variable names do not match the data: alt1 is reused, lat1 ends up on the
                ' second child and alt2 on the fifth.
                alt1 = node.FirstChild
                lat1 = alt1.NextSibling
                node2 = lat1.NextSibling
                alt1 = node2.NextSibling
                alt2 = alt1.NextSibling
                lat2 = alt2.NextSibling
                If Not _endalt Then
                    tempLat = GetValue(lat1)
                    SetValue(alt2, tempLat)
                Else
                    tempLat = GetValue(alt2)
                    SetValue(lat1, tempLat)
                End If

            End If
            node = node.NextSibling
        End While
        Return retVal
    End Function

    ''' <summary>
    ''' Writes 0 into the third and sixth children of every X_SectionDescriptor, which are the begin
    ''' and end slopes as GetSlope reads them.
    ''' </summary>
    Public Function SetSlopeToZero()
        Dim retVal
        Dim alt1, lat1, lat2 As Xml.XmlNode
        Dim slope1, slope2 As Xml.XmlNode
        'set slope in both x-sections to 0
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                lat2 = node.FirstChild
                lat1 = lat2.NextSibling
                slope1 = lat1.NextSibling
                lat2 = slope1.NextSibling
                alt1 = lat2.NextSibling
                slope2 = alt1.NextSibling
                SetValue(slope2, 0)
                SetValue(slope1, 0)
            End If
            node = node.NextSibling
        End While
        Return retVal
    End Function

    ''' <summary>
    ''' Draws one line or curve per X_SectionDescriptor, from its start lat to its end lat beside
    ''' the centreline. Sections are numbered from 1 in document order. The one whose number equals
    ''' curLat is drawn in red; the rest are black, or blue with _drawblue. Positive lats lie to the
    ''' left of travel in both straight and curved segments.
    ''' </summary>
    Public Function DrawXSection(ByVal myGraphics As Graphics, Optional ByVal curLat As Integer = 999, Optional ByVal _drawblue As Boolean = False)
        'Draws an xsection of a Segment from the given lat across the Xsection
        '999 = no current lat
        Dim m As Double
        Dim Points(6) As PointF
        Dim segPen As New Pen(System.Drawing.Color.Red)
        Dim Diff As Double
        Dim retVal
        Dim EndDiff As Double
        Dim latNum As Integer = 0
        Dim drawPen As Pen
        If _drawblue Then
            drawPen = New Pen(System.Drawing.Color.Blue)
        Else
            drawPen = New Pen(System.Drawing.Color.Black)
        End If
        Dim s, c1, t1, u1, c2, t2, u2 As PointF
        Dim rc, DiffFromSegStart As Double
        Dim x0, y0, x1, y1, x2, y2, x3, y3, x4, y4, x5, y5, x6, y6 As Double
        Dim gotaPoint1 As Xml.XmlNode
        Dim endLatNode As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                ' Children are taken by position: the first is the start lat and the fourth is the
                ' end lat.
                gotaX1 = node.FirstChild
                gotaPoint1 = gotaX1.NextSibling
                gotaPoint1 = gotaPoint1.NextSibling
                endLatNode = gotaPoint1.NextSibling
                DiffFromSegStart = GetValue(gotaX1)
                EndDiff = GetValue(endLatNode) 'ending diff
                latNum = latNum + 1
                If type = 1 Or type = 2 Then 'curved
                    rc = CenteLine.Radians(270.0)
                    'get degree for first x-section
                    Diff = Math.Abs(EndDiff - DiffFromSegStart)
                    Diff = Diff / 2.0

                    If DiffFromSegStart < EndDiff Then
                        Diff = DiffFromSegStart + Diff
                    Else
                        Diff = DiffFromSegStart - Diff
                    End If
                    ' Left arc: seven points at sixths of the sweep, each at Radius minus a lat
                    ' interpolated by calcDiff, so a section running from lat 0 to 6 moves 1 unit
                    ' per step. The rc quarter-turn offset turns a heading into the direction from
                    ' the centre out to the arc.
                    If Angle <= CenteLine.Radians(180.0) Then
                        x0 = cx + ((Radius - DiffFromSegStart) * Math.Cos(so + rc))
                        y0 = cy + ((Radius - DiffFromSegStart) * Math.Sin(so + rc))

                        x1 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Cos(so + (Angle / 6.0) + rc))
                        y1 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Sin(so + (Angle / 6.0) + rc))

                        x2 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc))
                        y2 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc))

                        x3 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc))
                        y3 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc))

                        x4 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc))
                        y4 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc))

                        x5 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc))
                        y5 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc))

                        x6 = cx + ((Radius - EndDiff) * Math.Cos(eo + rc))
                        y6 = cy + ((Radius - EndDiff) * Math.Sin(eo + rc))


                        ' y is negated because screen y grows downward.
                        s = New PointF(x0, -y0)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x6, -y6)


                    Else
                        ' Right arc: the real turn runs clockwise over a full turn minus Angle, so
                        ' the point angles step from Angle toward a full turn in sixths of that
                        ' remainder. calcRDiff is called with parts counting down so the lat still
                        ' moves from start to end. Radius plus lat puts positive lats away from
                        ' the centre, which is still left of travel.
                        y0 = cy - ((Radius + EndDiff) * Math.Sin(so + Angle + rc))
                        x0 = cx - ((Radius + EndDiff) * Math.Cos(so + Angle + rc))
                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 5, 6)

                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)
                        y1 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x1 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 4, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)
                        y2 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x2 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 3, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)
                        y3 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x3 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 2, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)
                        y4 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x4 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 1, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)
                        y5 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x5 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        y6 = cy - ((Radius + DiffFromSegStart) * Math.Sin(so + rc))
                        x6 = cx - ((Radius + DiffFromSegStart) * Math.Cos(so + rc))


                        ' Reordered so the point list runs from the start point to the end point,
                        ' matching the left case.
                        s = New PointF(x6, -y6)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x0, -y0)

                    End If

                    Points(0) = s
                    Points(1) = c1
                    Points(2) = t1
                    Points(3) = u1
                    Points(4) = c2
                    Points(5) = t2
                    Points(6) = u2
                    ' DrawCurve passes a cardinal spline through the seven points, so the arc is
                    ' approximated by a smooth curve rather than drawn exactly.
                    If curLat = latNum Then
                        myGraphics.DrawCurve(segPen, Points)
                    Else
                        myGraphics.DrawCurve(drawPen, Points)
                    End If

                Else
                    'calculate first point
                    x0 = sx + (DiffFromSegStart * Math.Cos(so - CenteLine.Radians(270.0)))
                    ' Straights join the two offset points. cos(so - 270) and sin(so - 270) point
                    ' a quarter turn left of the heading; for example, so 0 gives the direction
                    ' (0,1).
                    y0 = sy + (DiffFromSegStart * Math.Sin(so - CenteLine.Radians(270.0)))
                    'calculate second point
                    x6 = ex + (EndDiff * Math.Cos(eo - CenteLine.Radians(270.0)))
                    y6 = ey + (EndDiff * Math.Sin(eo - CenteLine.Radians(270.0)))

                    If curLat = latNum Then
                        ' Coordinates are converted to integers for DrawLine, unlike the curve
                        ' path, which keeps single-precision points.
                        myGraphics.DrawLine(segPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))
                    Else
                        myGraphics.DrawLine(drawPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))
                    End If

                End If

            End If
            node = node.NextSibling
        End While
        ' Both pens are created on each call and disposed here.
        segPen.Dispose() : drawPen.Dispose()
        Return retVal

    End Function

    ''' <summary>
    ''' Draws the centreline arc with the caller's pen, using the same seven-point scheme as the
    ''' section drawers with zero lat. With _bPie it also draws the two radii from the centre to the
    ''' start and end points. It reads cx, cy and Angle, which CalcOrigin and CalcEnd keep current
    ''' only for curves.
    ''' </summary>
    Public Sub DrawCurve(ByVal _myGraphics As Graphics, ByVal _pen As Pen, ByVal _bPie As Boolean)
        Dim m As Double
        Dim Points(6) As PointF
        Dim rDiff As Double
        Dim s, c1, t1, u1, c2, t2, u2 As PointF

        Dim rc As Double = CenteLine.Radians(270.0)
        Dim x0, y0, x1, y1, x2, y2, x3, y3, x4, y4, x5, y5, x6, y6 As Double

        If Angle < CenteLine.Radians(180.0) Then
            x0 = cx + (Radius * Math.Cos(so + rc))
            y0 = cy + (Radius * Math.Sin(so + rc))
            x1 = cx + (Radius * Math.Cos(so + (Angle / 6.0) + rc))
            y1 = cy + (Radius * Math.Sin(so + (Angle / 6.0) + rc))
            x2 = cx + (Radius * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc))
            y2 = cy + (Radius * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc))
            x3 = cx + (Radius * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc))
            y3 = cy + (Radius * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc))
            x4 = cx + (Radius * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc))
            y4 = cy + (Radius * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc))
            x5 = cx + (Radius * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc))
            y5 = cy + (Radius * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc))
            x6 = cx + (Radius * Math.Cos(eo + rc))
            y6 = cy + (Radius * Math.Sin(eo + rc))

            s = New PointF(x0, -y0)
            c1 = New PointF(x1, -y1)
            t1 = New PointF(x2, -y2)
            u1 = New PointF(x3, -y3)
            c2 = New PointF(x4, -y4)
            t2 = New PointF(x5, -y5)
            u2 = New PointF(x6, -y6)
        Else

            y0 = cy - (Radius * Math.Sin(so + Angle + rc))
            x0 = cx - (Radius * Math.Cos(so + Angle + rc))
            ' rDiff is fixed at 0, so the right-arc points lie exactly at Radius from the centre.
            rDiff = 0
            m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)

            y1 = cy - ((Radius + rDiff) * Math.Sin(so + m + rc))
            x1 = cx - ((Radius + rDiff) * Math.Cos(so + m + rc))

            m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)

            y2 = cy - ((Radius + rDiff) * Math.Sin(so + m + rc))
            x2 = cx - ((Radius + rDiff) * Math.Cos(so + m + rc))

            m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)

            y3 = cy - ((Radius + rDiff) * Math.Sin(so + m + rc))
            x3 = cx - ((Radius + rDiff) * Math.Cos(so + m + rc))

            m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)

            y4 = cy - ((Radius + rDiff) * Math.Sin(so + m + rc))
            x4 = cx - ((Radius + rDiff) * Math.Cos(so + m + rc))

            m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)

            y5 = cy - ((Radius + rDiff) * Math.Sin(so + m + rc))
            x5 = cx - ((Radius + rDiff) * Math.Cos(so + m + rc))

            y6 = cy - (Radius * Math.Sin(so + rc))
            x6 = cx - (Radius * Math.Cos(so + rc))
            s = New PointF(x6, -y6)
            c1 = New PointF(x1, -y1)
            t1 = New PointF(x2, -y2)
            u1 = New PointF(x3, -y3)
            c2 = New PointF(x4, -y4)
            t2 = New PointF(x5, -y5)
            u2 = New PointF(x0, -y0)
        End If

        If _bPie Then
            _myGraphics.DrawLine(_pen, CInt(cx), -CInt(cy), CInt(sx), -CInt(sy))
            _myGraphics.DrawLine(_pen, CInt(cx), -CInt(cy), CInt(ex), -CInt(ey))

        End If

        Points(0) = s
        Points(1) = c1
        Points(2) = t1
        Points(3) = u1
        Points(4) = c2
        Points(5) = t2
        Points(6) = u2
        _myGraphics.DrawCurve(_pen, Points)

    End Sub

    ''' <summary>
    ''' Draws the W_SectionDescriptor lines in two passes so that the selected one is drawn last, on
    ''' top. The first pass draws every section except number _curWall in the colour chosen by
    ''' _color (0 white, 1 blue, 2 black). The second pass draws only _curWall, in red. Any other
    ''' _color leaves drawPen as Nothing, so drawing or disposing it fails.
    ''' </summary>
    Public Function DrawWSection(ByVal myGraphics As Graphics, Optional ByVal _curWall As Integer = 999, Optional ByVal _color As Integer = 0)
        'Draws the W-section of the equiv Segment
        'called from DrawW
        Dim m As Double
        Dim Points(6) As PointF
        Dim segPen As New Pen(System.Drawing.Color.Red)
        Dim Diff As Double
        Dim retVal
        Dim EndDiff, val8 As Double
        Dim drawPen As Pen
        Dim s, c1, t1, u1, c2, t2, u2 As PointF
        Dim rc, DiffFromSegStart, val7 As Double
        Dim myst1 As Integer
        Dim latNum As Integer = 0

        'What color is the drawPen going to be?
        If _color = 0 Then
            drawPen = New Pen(System.Drawing.Color.White)
        ElseIf _color = 1 Then
            drawPen = New Pen(System.Drawing.Color.Blue)
        ElseIf _color = 2 Then
            drawPen = New Pen(System.Drawing.Color.Black)
        End If
        Dim innerEndX, innerEndY As Double
        Dim gotaPoint1, gotaPoint3, gotaPoint5 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        Dim gotaX1, gotaPoint4, gotaPoint2 As Xml.XmlNode
        Dim x0, y0, x1, y1, x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, _
        innerStartX, innerStartY As Double
        While Not node Is Nothing
            If node.Name = "W_SectionDescriptor" Then
                ' Children by position: the first is the start lat, the second the end lat (in X
                ' sections the end lat is fourth), and the third is the myst1 flag tested in the
                ' second pass.
                gotaX1 = node.FirstChild
                gotaPoint1 = gotaX1.NextSibling
                gotaPoint2 = gotaPoint1.NextSibling
                gotaPoint3 = gotaPoint2.NextSibling
                gotaPoint3 = gotaPoint3.NextSibling
                gotaPoint3 = gotaPoint3.NextSibling
                gotaPoint4 = gotaPoint3.NextSibling
                gotaPoint5 = gotaPoint4.NextSibling
                DiffFromSegStart = GetValue(gotaX1)
                EndDiff = GetValue(gotaPoint1) 'ending diff
                myst1 = GetValue(gotaPoint2)
                val7 = GetValue(gotaPoint4)
                val8 = GetValue(gotaPoint5)
                latNum = latNum + 1
                If type = 1 Or type = 2 Then 'curved
                    rc = CenteLine.Radians(270.0)
                    If Angle < CenteLine.Radians(180.0) Then
                        x0 = cx + ((Radius - DiffFromSegStart) * Math.Cos(so + rc))
                        y0 = cy + ((Radius - DiffFromSegStart) * Math.Sin(so + rc))

                        x1 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Cos(so + (Angle / 6.0) + rc))
                        y1 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Sin(so + (Angle / 6.0) + rc))

                        x2 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc))
                        y2 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc))

                        x3 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc))
                        y3 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc))

                        x4 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc))
                        y4 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc))

                        x5 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc))
                        y5 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc))

                        x6 = cx + ((Radius - EndDiff) * Math.Cos(eo + rc))
                        y6 = cy + ((Radius - EndDiff) * Math.Sin(eo + rc))


                        s = New PointF(x0, -y0)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x6, -y6)


                    Else
                        y0 = cy - ((Radius + EndDiff) * Math.Sin(so + Angle + rc))
                        x0 = cx - ((Radius + EndDiff) * Math.Cos(so + Angle + rc))
                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 5, 6)

                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)
                        y1 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x1 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 4, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)
                        y2 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x2 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 3, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)
                        y3 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x3 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 2, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)
                        y4 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x4 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 1, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)
                        y5 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x5 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        y6 = cy - ((Radius + DiffFromSegStart) * Math.Sin(so + rc))
                        x6 = cx - ((Radius + DiffFromSegStart) * Math.Cos(so + rc))


                        s = New PointF(x6, -y6)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x0, -y0)

                    End If

                    Points(0) = s
                    Points(1) = c1
                    Points(2) = t1
                    Points(3) = u1
                    Points(4) = c2
                    Points(5) = t2
                    Points(6) = u2
                    ' latNum is the 1-based position among W sections. With the default 999, no
                    ' section is excluded unless there are that many.
                    If latNum <> _curWall Then
                        myGraphics.DrawCurve(drawPen, Points)
                    End If

                Else
                    'calculate first point
                    x0 = sx + (DiffFromSegStart * Math.Cos(so - CenteLine.Radians(270.0)))
                    y0 = sy + (DiffFromSegStart * Math.Sin(so - CenteLine.Radians(270.0)))
                    'calculate second point
                    x6 = ex + (EndDiff * Math.Cos(eo - CenteLine.Radians(270.0)))
                    y6 = ey + (EndDiff * Math.Sin(eo - CenteLine.Radians(270.0)))

                    If latNum <> _curWall Then
                        myGraphics.DrawLine(drawPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))
                    End If

                End If

            End If
            node = node.NextSibling
        End While
        ' The second pass restarts the count so its numbering matches the first pass.
        node = xmlNode.FirstChild
        latNum = 0
        While Not node Is Nothing
            If node.Name = "W_SectionDescriptor" Then
                gotaX1 = node.FirstChild
                gotaPoint1 = gotaX1.NextSibling
                gotaPoint2 = gotaPoint1.NextSibling
                gotaPoint3 = gotaPoint2.NextSibling
                gotaPoint3 = gotaPoint3.NextSibling
                gotaPoint3 = gotaPoint3.NextSibling
                gotaPoint4 = gotaPoint3.NextSibling
                gotaPoint5 = gotaPoint4.NextSibling
                DiffFromSegStart = GetValue(gotaX1)
                EndDiff = GetValue(gotaPoint1) 'ending diff
                myst1 = GetValue(gotaPoint2)
                val7 = GetValue(gotaPoint4)
                val8 = GetValue(gotaPoint5)
                latNum = latNum + 1
                ' On a curve, a W section is drawn as an arc only when its third child is 0.
                ' Otherwise it falls to the straight branch and is drawn as a line between its two
                ' offset end points.
                If myst1 = 0 And (type = 1 Or type = 2) Then 'curved
                    rc = CenteLine.Radians(270.0)
                    'get degree for first x-section
                    Diff = Math.Abs(EndDiff - DiffFromSegStart)
                    Diff = Diff / 2.0

                    If DiffFromSegStart < EndDiff Then
                        Diff = DiffFromSegStart + Diff
                    Else
                        Diff = DiffFromSegStart - Diff
                    End If
                    If Angle < CenteLine.Radians(180.0) Then 'if left hand curve 
                        x0 = cx + ((Radius - DiffFromSegStart) * Math.Cos(so + rc))
                        y0 = cy + ((Radius - DiffFromSegStart) * Math.Sin(so + rc))

                        x1 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Cos(so + (Angle / 6.0) + rc))
                        y1 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 1, 6)) * Math.Sin(so + (Angle / 6.0) + rc))

                        x2 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc))
                        y2 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 2, 6)) * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc))

                        x3 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc))
                        y3 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 3, 6)) * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc))

                        x4 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc))
                        y4 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 4, 6)) * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc))

                        x5 = cx + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc))
                        y5 = cy + ((Radius - calcDiff(EndDiff, DiffFromSegStart, 5, 6)) * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc))

                        x6 = cx + ((Radius - EndDiff) * Math.Cos(eo + rc))
                        y6 = cy + ((Radius - EndDiff) * Math.Sin(eo + rc))

                        innerStartX = cx + ((Radius - instartLat) * Math.Cos(so + rc))
                        innerStartY = cy + ((Radius - instartLat) * Math.Sin(so + rc))
                        innerEndX = cx + ((Radius - inendlat) * Math.Cos(eo + rc))
                        innerEndY = cy + ((Radius - inendlat) * Math.Sin(eo + rc))


                        s = New PointF(x0, -y0)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x6, -y6)


                    Else
                        y0 = cy - ((Radius + EndDiff) * Math.Sin(so + Angle + rc))
                        x0 = cx - ((Radius + EndDiff) * Math.Cos(so + Angle + rc))
                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 5, 6)

                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)
                        y1 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x1 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 4, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)
                        y2 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x2 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 3, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)
                        y3 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x3 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 2, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)
                        y4 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x4 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        Diff = calcRDiff(EndDiff, DiffFromSegStart, 1, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)
                        y5 = cy - ((Radius + Diff) * Math.Sin(so + m + rc))
                        x5 = cx - ((Radius + Diff) * Math.Cos(so + m + rc))

                        y6 = cy - ((Radius + DiffFromSegStart) * Math.Sin(so + rc))
                        x6 = cx - ((Radius + DiffFromSegStart) * Math.Cos(so + rc))

                        s = New PointF(x6, -y6)
                        c1 = New PointF(x1, -y1)
                        t1 = New PointF(x2, -y2)
                        u1 = New PointF(x3, -y3)
                        c2 = New PointF(x4, -y4)
                        t2 = New PointF(x5, -y5)
                        u2 = New PointF(x0, -y0)

                    End If

                    Points(0) = s
                    Points(1) = c1
                    Points(2) = t1
                    Points(3) = u1
                    Points(4) = c2
                    Points(5) = t2
                    Points(6) = u2
                    If latNum = _curWall Then
                        myGraphics.DrawCurve(segPen, Points)

                    End If

                Else
                    'calculate first point
                    x0 = sx + (DiffFromSegStart * Math.Cos(so - CenteLine.Radians(270.0)))
                    y0 = sy + (DiffFromSegStart * Math.Sin(so - CenteLine.Radians(270.0)))
                    'calculate second point
                    x6 = ex + (EndDiff * Math.Cos(eo - CenteLine.Radians(270.0)))
                    y6 = ey + (EndDiff * Math.Sin(eo - CenteLine.Radians(270.0)))

                    If latNum = _curWall Then
                        myGraphics.DrawLine(segPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))

                    End If

                End If

            End If
            node = node.NextSibling
        End While
        ' Pens made in this call are disposed after both passes.
        segPen.Dispose() : drawPen.Dispose()

        Return retVal

    End Function

    ''' <summary>
    ''' Fills one polygon per F_SectionDescriptor, up to _level of them in document order, coloured
    ''' by the material code in the fifth child. On a straight segment each polygon is filled as its
    ''' section is read. On a curve the polygons are collected into rotate and pd and filled after
    ''' the loop in the same order. Every polygon closes against the innermost X-section lat found
    ''' by GetXInnerLat.
    ''' </summary>
    Public Function DrawFSection(ByVal myGraphics As Graphics, ByVal _level As Integer)
        'Draws the wall polygons
        'called from Draw
        Dim brBlack, brDarkGray, brBrown, brGreen, brTeal, brOrange, brYellow, brSandyBrown, brRed As Brush
        Dim pd() As Brush
        Dim brAqua As Brush
        Dim m As Double
        Dim myBrush As Brush
        Dim latNum As Integer
        Dim rotate(,) As PointF
        Dim dr As Double
        Dim retVal
        Dim rEndLat As Double
        Dim st2, st3 As Integer
        Dim drawGrid As Boolean
        ' rotate holds nine points per section (first index) for each collected section (second
        ' index). ReDim Preserve can only grow the last dimension, so the section count has to be
        ' the second index.
        ReDim rotate(8, 0)
        Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9 As PointF
        Dim polyPoints(8) As PointF
        Dim rc, rStartLat As Double
        Dim anArray(3) As PointF
        ReDim pd(0)
        drawGrid = False
        brBlack = System.Drawing.Brushes.Black
        brDarkGray = System.Drawing.Brushes.DarkGray
        brYellow = System.Drawing.Brushes.Yellow
        brGreen = System.Drawing.Brushes.Green
        brBrown = System.Drawing.Brushes.Brown
        brSandyBrown = System.Drawing.Brushes.SandyBrown
        brTeal = System.Drawing.Brushes.Teal
        brAqua = System.Drawing.Brushes.Aqua
        brRed = System.Drawing.Brushes.Red
        brOrange = System.Drawing.Brushes.Orange
        Dim myMaterial, secKind As Integer
        Dim x6, innerEndX, y6, innerEndY As Double
        Dim endLatNode, node4 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        latNum = 1
        Dim gotaX1, materialNode, kindNode As Xml.XmlNode
        Dim x1, x2, x3, x4, x5, y1, y2, y3, y4, y5, x0, innerStartX, y0, innerStartY As Double

        ' latNum starts at 1 and counts only F sections, so _level 2 processes the first two.
        ' Other children are passed over without counting.
        While Not node Is Nothing AndAlso latNum <= _level
            If node.Name = "F_SectionDescriptor" Then
                gotaX1 = node.FirstChild
                endLatNode = gotaX1.NextSibling
                kindNode = endLatNode.NextSibling
                node4 = kindNode.NextSibling
                materialNode = node4.NextSibling
                rStartLat = GetValue(gotaX1)
                rEndLat = GetValue(endLatNode)
                secKind = GetValue(kindNode)
                myMaterial = GetValue(materialNode)
                ' Red is the fallback for codes outside 1 to 10, and code 9 maps to red as well.
                myBrush = brRed
                Select Case myMaterial
                    Case 1
                        myBrush = brBlack
                    Case 2
                        myBrush = brDarkGray
                    Case 3
                        myBrush = brYellow
                    Case 4
                        myBrush = brGreen
                    Case 5
                        myBrush = brBrown
                    Case 6
                        myBrush = brSandyBrown
                    Case 7
                        myBrush = brTeal
                    Case 8
                        myBrush = brAqua
                    Case 9
                        myBrush = brRed
                    Case 10
                        myBrush = brOrange
                End Select
                ' Refreshes instartLat and inendlat, and the outer pair, from the X sections
                ' before the inner points below use them.
                GetXInnerLat()
                GetXOutterLat()

                If type = 1 Or type = 2 Then 'curved
                    rc = CenteLine.Radians(270.0)
                    ' Left arc: seven points along this section's lat, interpolated as in
                    ' DrawXSection, then the inner X lat at the end and at the start. The closing
                    ' side is therefore a straight chord between those two inner points.
                    If Angle < CenteLine.Radians(180.0) Then 'round
                        drawGrid = True
                        x0 = cx + ((Radius - rStartLat) * Math.Cos(so + rc))
                        y0 = cy + ((Radius - rStartLat) * Math.Sin(so + rc))

                        x1 = cx + ((Radius - calcDiff(rEndLat, rStartLat, 1, 6)) * Math.Cos(so + (Angle / 6.0) + rc))
                        y1 = cy + ((Radius - calcDiff(rEndLat, rStartLat, 1, 6)) * Math.Sin(so + (Angle / 6.0) + rc))

                        x2 = cx + ((Radius - calcDiff(rEndLat, rStartLat, 2, 6)) * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc))
                        y2 = cy + ((Radius - calcDiff(rEndLat, rStartLat, 2, 6)) * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc))

                        x3 = cx + ((Radius - calcDiff(rEndLat, rStartLat, 3, 6)) * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc))
                        y3 = cy + ((Radius - calcDiff(rEndLat, rStartLat, 3, 6)) * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc))

                        x4 = cx + ((Radius - calcDiff(rEndLat, rStartLat, 4, 6)) * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc))
                        y4 = cy + ((Radius - calcDiff(rEndLat, rStartLat, 4, 6)) * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc))

                        x5 = cx + ((Radius - calcDiff(rEndLat, rStartLat, 5, 6)) * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc))
                        y5 = cy + ((Radius - calcDiff(rEndLat, rStartLat, 5, 6)) * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc))

                        x6 = cx + ((Radius - rEndLat) * Math.Cos(eo + rc))
                        y6 = cy + ((Radius - rEndLat) * Math.Sin(eo + rc))
                        ' The inner points reuse instartLat and inendlat, so every F polygon of
                        ' this segment shares the same closing edge.
                        innerStartX = cx + ((Radius - instartLat) * Math.Cos(so + rc))
                        innerStartY = cy + ((Radius - instartLat) * Math.Sin(so + rc))

                        innerEndX = cx + ((Radius - inendlat) * Math.Cos(eo + rc))
                        innerEndY = cy + ((Radius - inendlat) * Math.Sin(eo + rc))


                        pt1 = New PointF(x0, -y0)
                        pt2 = New PointF(x1, -y1)
                        pt3 = New PointF(x2, -y2)
                        pt4 = New PointF(x3, -y3)
                        pt5 = New PointF(x4, -y4)
                        pt6 = New PointF(x5, -y5)
                        pt7 = New PointF(x6, -y6)
                        pt8 = New PointF(innerEndX, -innerEndY)
                        pt9 = New PointF(innerStartX, -innerStartY)

                    Else
                        ' Right arc: same scheme with Radius plus lat and the clockwise angle
                        ' steps, starting from the segment start so the point order matches the
                        ' left case.
                        drawGrid = True
                        y0 = cy - ((Radius + rEndLat) * Math.Sin(so + Angle + rc))
                        x0 = cx - ((Radius + rEndLat) * Math.Cos(so + Angle + rc))
                        dr = calcRDiff(rEndLat, rStartLat, 5, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)
                        y1 = cy - ((Radius + dr) * Math.Sin(so + m + rc))
                        x1 = cx - ((Radius + dr) * Math.Cos(so + m + rc))
                        dr = calcRDiff(rEndLat, rStartLat, 4, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)
                        y2 = cy - ((Radius + dr) * Math.Sin(so + m + rc))
                        x2 = cx - ((Radius + dr) * Math.Cos(so + m + rc))
                        dr = calcRDiff(rEndLat, rStartLat, 3, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)
                        y3 = cy - ((Radius + dr) * Math.Sin(so + m + rc))
                        x3 = cx - ((Radius + dr) * Math.Cos(so + m + rc))
                        dr = calcRDiff(rEndLat, rStartLat, 2, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)
                        y4 = cy - ((Radius + dr) * Math.Sin(so + m + rc))
                        x4 = cx - ((Radius + dr) * Math.Cos(so + m + rc))

                        dr = calcRDiff(rEndLat, rStartLat, 1, 6)
                        m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)
                        y5 = cy - ((Radius + dr) * Math.Sin(so + m + rc))
                        x5 = cx - ((Radius + dr) * Math.Cos(so + m + rc))
                        y6 = cy - ((Radius + rStartLat) * Math.Sin(so + rc))
                        x6 = cx - ((Radius + rStartLat) * Math.Cos(so + rc))

                        innerStartY = cy - ((Radius + instartLat) * Math.Sin(so + rc))
                        innerStartX = cx - ((Radius + instartLat) * Math.Cos(so + rc))
                        innerEndY = cy - ((Radius + inendlat) * Math.Sin(eo + rc))
                        innerEndX = cx - ((Radius + inendlat) * Math.Cos(eo + rc))

                        pt1 = New PointF(x6, -y6)
                        pt2 = New PointF(x1, -y1)
                        pt3 = New PointF(x2, -y2)
                        pt4 = New PointF(x3, -y3)
                        pt5 = New PointF(x4, -y4)
                        pt6 = New PointF(x5, -y5)
                        pt7 = New PointF(x0, -y0)
                        pt8 = New PointF(innerEndX, -innerEndY)
                        pt9 = New PointF(innerStartX, -innerStartY)

                    End If
                    ' latNum - 1 is this section's 0-based slot in rotate and in the parallel
                    ' brush array pd.
                    ReDim Preserve rotate(8, latNum - 1)
                    rotate(0, latNum - 1) = pt1
                    rotate(1, latNum - 1) = pt2
                    rotate(2, latNum - 1) = pt3
                    rotate(3, latNum - 1) = pt4
                    rotate(4, latNum - 1) = pt5
                    rotate(5, latNum - 1) = pt6
                    rotate(6, latNum - 1) = pt7
                    rotate(7, latNum - 1) = pt8
                    rotate(8, latNum - 1) = pt9

                    ReDim Preserve pd(latNum - 1)
                    pd(latNum - 1) = myBrush
                Else
                    'calculate first point
                    x0 = sx + (rStartLat * Math.Cos(so - CenteLine.Radians(270.0)))
                    ' Straight: a quadrilateral from this section's start and end lat points to
                    ' the inner X lat at the end and at the start, filled at once.
                    y0 = sy + (rStartLat * Math.Sin(so - CenteLine.Radians(270.0)))
                    'calculate second point
                    x6 = ex + (rEndLat * Math.Cos(eo - CenteLine.Radians(270.0)))
                    y6 = ey + (rEndLat * Math.Sin(eo - CenteLine.Radians(270.0)))

                    innerStartX = sx + (instartLat * Math.Cos(so - CenteLine.Radians(270.0)))
                    innerStartY = sy + (instartLat * Math.Sin(so - CenteLine.Radians(270.0)))
                    'calculate second point
                    innerEndX = ex + (inendlat * Math.Cos(eo - CenteLine.Radians(270.0)))
                    innerEndY = ey + (inendlat * Math.Sin(eo - CenteLine.Radians(270.0)))

                    pt1 = New PointF(x0, -y0)
                    pt2 = New PointF(x6, -y6)
                    pt3 = New PointF(innerEndX, -innerEndY)
                    pt4 = New PointF(innerStartX, -innerStartY)

                    anArray(0) = pt1
                    anArray(1) = pt2
                    anArray(2) = pt3
                    anArray(3) = pt4
                    myGraphics.FillPolygon(myBrush, anArray)

                End If
                latNum = latNum + 1

            End If
            node = node.NextSibling
        End While
        ' After the loop latNum is one more than the number of sections processed, so 0 to latNum
        ' - 2 covers each collected slot. For example, three curved sections leave latNum at 4 and
        ' fill slots 0 to 2.
        If drawGrid Then
            For st2 = 0 To latNum - 2
                For st3 = 0 To 8
                    polyPoints(st3) = rotate(st3, st2)
                Next
                myGraphics.FillPolygon(pd(st2), polyPoints)
            Next
        End If
        Return retVal
    End Function


    ''' <summary>
    ''' Outlines the shoulder area defined by the X sections. On a left arc the outline runs along
    ''' the outer X lat (the most negative start lat) and closes through the inner lat's end and
    ''' start points. On a right arc it runs along the inner lat and closes through the outer lat's
    ''' end and start points. The outline is red with _curSeg and slate gray otherwise.
    ''' </summary>
    Public Function DrawSF(ByVal myGraphics As Graphics, Optional ByVal _curSeg As Boolean = False)
        'Called from Draw
        'Draws the shoulder polygons
        'if _curSeg then the outline will be red
        Dim m As Double
        Dim Points(8) As PointF
        Dim diff As Double
        Dim retVal
        Dim endLat As Double
        Dim normalPen, curPen As Pen
        Dim p1, p2, p3, p4, p5, p6, p7, p8, p9 As PointF
        Dim rc, rc1 As Double
        Dim drawPen As Pen
        Dim startLat As Double
        Dim pd(8) As PointF
        normalPen = New Drawing.Pen(System.Drawing.Color.SlateGray)
        curPen = New Drawing.Pen(System.Drawing.Color.Red)
        If (_curSeg) Then
            drawPen = curPen
        Else
            drawPen = normalPen
        End If

        ' Both caches are refreshed first, because every branch below reads the inner and outer
        ' lats.
        GetXInnerLat()
        GetXOutterLat()
        Dim x6, x7, y6, y7, x1, x2, x3, x4, x5, y1, y2, y3, y4, y5, x0, x8, y0, y8 As Double
        If type = 1 Or type = 2 Then
            rc1 = CenteLine.Radians(270.0)
            rc = CenteLine.Radians(180.0)
            ' On a left curve the outer lat lies away from the centre (Radius minus a negative
            ' lat), so it is the one traced as the arc.
            If Angle < CenteLine.Radians(180.0) Then
                endLat = outendlat
                startLat = outstartLat
                x0 = cx + ((Radius - startLat) * Math.Cos(so + rc1))
                y0 = cy + ((Radius - startLat) * Math.Sin(so + rc1))

                x1 = cx + ((Radius - calcDiff(endLat, startLat, 1, 6)) * Math.Cos(so + (Angle / 6.0) + rc1))
                y1 = cy + ((Radius - calcDiff(endLat, startLat, 1, 6)) * Math.Sin(so + (Angle / 6.0) + rc1))

                x2 = cx + ((Radius - calcDiff(endLat, startLat, 2, 6)) * Math.Cos(so + ((Angle / 6.0) * 2.0) + rc1))
                y2 = cy + ((Radius - calcDiff(endLat, startLat, 2, 6)) * Math.Sin(so + ((Angle / 6.0) * 2.0) + rc1))

                x3 = cx + ((Radius - calcDiff(endLat, startLat, 3, 6)) * Math.Cos(so + ((Angle / 6.0) * 3.0) + rc1))
                y3 = cy + ((Radius - calcDiff(endLat, startLat, 3, 6)) * Math.Sin(so + ((Angle / 6.0) * 3.0) + rc1))

                x4 = cx + ((Radius - calcDiff(endLat, startLat, 4, 6)) * Math.Cos(so + ((Angle / 6.0) * 4.0) + rc1))
                y4 = cy + ((Radius - calcDiff(endLat, startLat, 4, 6)) * Math.Sin(so + ((Angle / 6.0) * 4.0) + rc1))

                x5 = cx + ((Radius - calcDiff(endLat, startLat, 5, 6)) * Math.Cos(so + ((Angle / 6.0) * 5.0) + rc1))
                y5 = cy + ((Radius - calcDiff(endLat, startLat, 5, 6)) * Math.Sin(so + ((Angle / 6.0) * 5.0) + rc1))

                x6 = cx + ((Radius - endLat) * Math.Cos(eo + rc1))
                y6 = cy + ((Radius - endLat) * Math.Sin(eo + rc1))

                x8 = cx + ((Radius - instartLat) * Math.Cos(so + rc1))
                y8 = cy + ((Radius - instartLat) * Math.Sin(so + rc1))

                x7 = cx + ((Radius - inendlat) * Math.Cos(eo + rc1))
                y7 = cy + ((Radius - inendlat) * Math.Sin(eo + rc1))

                p1 = New PointF(x0, -y0)
                p2 = New PointF(x1, -y1)
                p3 = New PointF(x2, -y2)
                p4 = New PointF(x3, -y3)
                p5 = New PointF(x4, -y4)
                p6 = New PointF(x5, -y5)
                p7 = New PointF(x6, -y6)
                p8 = New PointF(x7, -y7)
                p9 = New PointF(x8, -y8)

            Else
                endLat = inendlat
                startLat = instartLat
                y0 = cy - ((Radius + endLat) * Math.Sin(so + Angle + rc1))
                x0 = cx - ((Radius + endLat) * Math.Cos(so + Angle + rc1))
                diff = calcRDiff(endLat, startLat, 5, 6)

                m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 5.0)
                y1 = cy - ((Radius + diff) * Math.Sin(so + m + rc1))
                x1 = cx - ((Radius + diff) * Math.Cos(so + m + rc1))

                diff = calcRDiff(endLat, startLat, 4, 6)
                m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 4.0)
                y2 = cy - ((Radius + diff) * Math.Sin(so + m + rc1))
                x2 = cx - ((Radius + diff) * Math.Cos(so + m + rc1))

                diff = calcRDiff(endLat, startLat, 3, 6)
                m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 3.0)
                y3 = cy - ((Radius + diff) * Math.Sin(so + m + rc1))
                x3 = cx - ((Radius + diff) * Math.Cos(so + m + rc1))

                diff = calcRDiff(endLat, startLat, 2, 6)
                m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 2.0)
                y4 = cy - ((Radius + diff) * Math.Sin(so + m + rc1))
                x4 = cx - ((Radius + diff) * Math.Cos(so + m + rc1))

                diff = calcRDiff(endLat, startLat, 1, 6)
                m = Angle + (((CenteLine.Radians(360.0) - Angle) / 6.0) * 1.0)
                y5 = cy - ((Radius + diff) * Math.Sin(so + m + rc1))
                x5 = cx - ((Radius + diff) * Math.Cos(so + m + rc1))

                y6 = cy - ((Radius + startLat) * Math.Sin(so + rc1))
                x6 = cx - ((Radius + startLat) * Math.Cos(so + rc1))

                y8 = cy - ((Radius + outstartLat) * Math.Sin(so + rc1))
                x8 = cx - ((Radius + outstartLat) * Math.Cos(so + rc1))

                y7 = cy - ((Radius + outendlat) * Math.Sin(eo + rc1))
                x7 = cx - ((Radius + outendlat) * Math.Cos(eo + rc1))

                p1 = New PointF(x6, -y6)
                p2 = New PointF(x1, -y1)
                p3 = New PointF(x2, -y2)
                p4 = New PointF(x3, -y3)
                p5 = New PointF(x4, -y4)
                p6 = New PointF(x5, -y5)
                p7 = New PointF(x0, -y0)
                p8 = New PointF(x7, -y7)
                p9 = New PointF(x8, -y8)

            End If

            Points(0) = p1
            Points(1) = p2
            Points(2) = p3
            Points(3) = p4
            Points(4) = p5
            Points(5) = p6
            Points(6) = p7
            Points(7) = p8
            Points(8) = p9

            ' DrawPolygon closes the shape from the last point back to the first, so nine points
            ' give nine edges.
            myGraphics.DrawPolygon(drawPen, Points)

        Else
            'not curved
            x0 = sx + (startLat * Math.Cos(so - CenteLine.Radians(270.0)))
            ' In this branch startLat and endLat still hold their initial 0, so these points lie
            ' on the centreline. The quadrilaterals below run from the centreline out to the inner
            ' lat and then out to the outer lat.
            y0 = sy + (startLat * Math.Sin(so - CenteLine.Radians(270.0)))
            x6 = ex + (endLat * Math.Cos(eo - CenteLine.Radians(270.0)))
            y6 = ey + (endLat * Math.Sin(eo - CenteLine.Radians(270.0)))

            'calculate inner
            x8 = sx + (instartLat * Math.Cos(so - CenteLine.Radians(270.0)))
            y8 = sy + (instartLat * Math.Sin(so - CenteLine.Radians(270.0)))
            'calculate inner
            x7 = ex + (inendlat * Math.Cos(eo - CenteLine.Radians(270.0)))
            y7 = ey + (inendlat * Math.Sin(eo - CenteLine.Radians(270.0)))

            myGraphics.DrawLine(drawPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))
            myGraphics.DrawLine(drawPen, CInt(x8), -CInt(y8), CInt(x7), -CInt(y7))
            myGraphics.DrawLine(drawPen, CInt(x0), CInt(-y0), CInt(x8), CInt(-y8))
            myGraphics.DrawLine(drawPen, CInt(x6), CInt(-y6), CInt(x7), CInt(-y7))

            'calculate outer
            x8 = sx + (outstartLat * Math.Cos(so - CenteLine.Radians(270.0)))
            y8 = sy + (outstartLat * Math.Sin(so - CenteLine.Radians(270.0)))
            'calculate outer
            x7 = ex + (outendlat * Math.Cos(eo - CenteLine.Radians(270.0)))
            y7 = ey + (outendlat * Math.Sin(eo - CenteLine.Radians(270.0)))

            myGraphics.DrawLine(drawPen, CInt(x0), -CInt(y0), CInt(x6), -CInt(y6))
            myGraphics.DrawLine(drawPen, CInt(x8), -CInt(y8), CInt(x7), -CInt(y7))
            myGraphics.DrawLine(drawPen, CInt(x0), CInt(-y0), CInt(x8), CInt(-y8))
            myGraphics.DrawLine(drawPen, CInt(x6), CInt(-y6), CInt(x7), CInt(-y7))

        End If
        Return retVal

    End Function

    ''' <summary>
    ''' Counts F_SectionDescriptor children starting from 1, so the result is one more than their
    ''' number: three sections give 4, and none gives 1.
    ''' </summary>
    Public Function FCount()
        Dim rv As Integer = 0
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        rv = 1
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                rv = rv + 1
            End If
            node = node.NextSibling
        End While
        Return rv
    End Function

    ''' <summary>
    ''' Counts the myst elements under the seg_end_myst_1 child. If that child is missing,
    ''' SelectSingleNode returns Nothing and the count throws.
    ''' </summary>
    Public Function E1Count()
        Dim rv As Integer = 0
        Dim node As Xml.XmlNode
        node = xmlNode.SelectSingleNode("seg_end_myst_1")
        rv = node.SelectNodes("myst").Count
        Return rv
    End Function

    ''' <summary>
    ''' Builds one endMyst1 per myst element from its xx1, xx2 and xx3 texts. Items are taken by
    ''' position among all children of seg_end_myst_1, so this relies on that element holding only
    ''' myst children. With no myst children the result is an empty array.
    ''' </summary>
    Public Function getE1() As endMyst1()
        ' endMyst1 is a Structure, so each store into retArray is a copy, and reusing e1Record
        ' across iterations does not alter earlier entries.
        Dim e1Record As endMyst1
        Dim num As Integer
        Dim x As Integer
        Dim retArray() As endMyst1
        Dim node, itemNode As Xml.XmlNode
        node = xmlNode.SelectSingleNode("seg_end_myst_1")
        num = node.SelectNodes("myst").Count
        ReDim retArray(num - 1)
        For x = 1 To num
            itemNode = node.ChildNodes().Item(x - 1)
            e1Record.xx1 = itemNode.SelectSingleNode("xx1").InnerText
            e1Record.xx2 = itemNode.SelectSingleNode("xx2").InnerText
            e1Record.xx3 = itemNode.SelectSingleNode("xx3").InnerText
            retArray(x - 1) = e1Record
        Next x
        Return retArray
    End Function

    ''' <summary>
    ''' Finds the X section with the largest positive start lat (first child) and stores it, with
    ''' that section's end lat (fourth child), in instartLat and inendlat. Ties keep the first
    ''' match, and with no positive start lat both stay 0. For example, start lats -4, 3 and 5 give
    ''' instartLat 5.
    ''' </summary>
    Public Sub GetXInnerLat()

        instartLat = 0.0
        inendlat = 0.0
        Dim latDiff, altDiff As Double
        Dim lat1, lat2 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                gotaX1 = node.FirstChild
                lat2 = gotaX1.NextSibling
                lat2 = lat2.NextSibling
                lat1 = lat2.NextSibling
                latDiff = GetValue(gotaX1)
                altDiff = GetValue(lat1)

                If latDiff > instartLat Then  'inner begin lat
                    instartLat = latDiff
                    inendlat = altDiff
                End If
            End If
            node = node.NextSibling
        End While

    End Sub

    ''' <summary>
    ''' Returns the largest magnitude among the start and end lats (first and second children) of
    ''' all F sections, keeping its sign. For example, lats 3 and -5 give -5, and no F sections give
    ''' 0.
    ''' </summary>
    Public Function GetFInLat() As Double
        Dim theLat, rv As Double
        rv = 0
        Dim lat2 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                gotaX1 = node.FirstChild
                lat2 = gotaX1.NextSibling
                theLat = GetValue(gotaX1)
                If Math.Abs(theLat) > Math.Abs(rv) Then
                    rv = theLat
                End If
                theLat = GetValue(lat2)
                If Math.Abs(theLat) > Math.Abs(rv) Then
                    rv = theLat
                End If

            End If
            node = node.NextSibling
        End While
        Return rv

    End Function

    ''' <summary>
    ''' Same search over the W sections, whose first two children are also the start and end lat.
    ''' </summary>
    Public Function GetWInLat() As Double
        Dim theLat, rv As Double
        rv = 0
        Dim lat2 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "W_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                gotaX1 = node.FirstChild
                lat2 = gotaX1.NextSibling
                theLat = GetValue(gotaX1)
                If Math.Abs(theLat) > Math.Abs(rv) Then
                    rv = theLat
                End If
                theLat = GetValue(lat2)
                If Math.Abs(theLat) > Math.Abs(rv) Then
                    rv = theLat
                End If

            End If
            node = node.NextSibling
        End While
        Return rv

    End Function

    ''' <summary>
    ''' Returns the largest positive value among the X-section start and end lats (first and fourth
    ''' children). Negatives never win because the search starts at 0.
    ''' </summary>
    Public Function GetXInLat() As Double
        Dim theLat, rv As Double
        rv = 0
        Dim lat1, lat2 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                gotaX1 = node.FirstChild
                lat2 = gotaX1.NextSibling
                lat2 = lat2.NextSibling
                lat1 = lat2.NextSibling
                theLat = GetValue(gotaX1)
                If theLat > rv Then
                    rv = theLat
                End If
                theLat = GetValue(lat1)
                If theLat > rv Then
                    rv = theLat
                End If

            End If
            node = node.NextSibling
        End While
        Return rv

    End Function

    ''' <summary>
    ''' Mirror of GetXInnerLat: the most negative start lat wins, together with its end lat. With no
    ''' negative start lat both stay 0.
    ''' </summary>
    Public Sub GetXOutterLat()

        Dim latDiff, altDiff As Double
        Dim lat1, lat2 As Xml.XmlNode
        Dim node As Xml.XmlNode

        node = xmlNode.FirstChild
        outstartLat = 0.0
        outendlat = 0.0
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                Dim gotaX1 As Xml.XmlNode
                gotaX1 = node.FirstChild
                lat2 = gotaX1.NextSibling
                lat2 = lat2.NextSibling
                lat1 = lat2.NextSibling
                latDiff = GetValue(gotaX1)
                altDiff = GetValue(lat1)
                If latDiff < outstartLat Then  'outer begin lat
                    outstartLat = latDiff
                    outendlat = altDiff
                End If
            End If
            node = node.NextSibling
        End While

    End Sub

    ''' <summary>
    ''' Arc length = |degrees| x 2 x pi x R / 360. Example: a right 90 (GetAngleDegrees returns
    ''' -90) with R = 10 gives 15.70796. Straights return Radius.
    ''' </summary>
    Public Function GetSegLength()
        'returns the length of the Segment
        Dim rv As Double
        If type = 1 Or type = 2 Then
            ' GetAngleDegrees without an argument only reads, so this call leaves the segment
            ' unchanged.
            Dim ang As Double = GetAngleDegrees()
            rv = (Math.Sqrt(ang ^ 2) * 2 * CenteLine.pi * Math.Sqrt(Radius ^ 2)) / 360
        Else
            rv = Radius
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Arc length along one X section, numbered from 1. Left curves measure at Radius minus the
    ''' start lat, right curves at Radius plus the end lat. For example, a left 90 with R 10 and
    ''' start lat 2 gives 90 x 2 x pi x 8 / 360 = 12.566. If the section number is not found, both
    ''' lats stay 0 and the centreline length is returned. Straights return Radius.
    ''' </summary>
    Public Function GetSegLengthX(ByVal _section As Integer) As Double
        'returns the length of the Segment at the given x-section
        Dim keepEndLat, rv, keepLat, ang As Double
        Dim latNum As Integer = 0

        If type = 1 Or type = 2 Then
            Dim slope, keepItem As Xml.XmlNode
            Dim node As Xml.XmlNode
            node = xmlNode.FirstChild
            While Not node Is Nothing
                If node.Name = "X_SectionDescriptor" Then
                    If latNum + 1 = _section Then
                        Dim gotaX1 As Xml.XmlNode
                        gotaX1 = node.FirstChild
                        slope = gotaX1.NextSibling
                        slope = slope.NextSibling
                        keepItem = slope.NextSibling

                        keepLat = GetValue(gotaX1)
                        keepEndLat = GetValue(keepItem)
                        Exit While
                    Else
                        latNum = latNum + 1
                    End If
                End If
                node = node.NextSibling
            End While

            ang = GetAngleDegrees()

            If Angle < CenteLine.Radians(180.0) Then 'left
                rv = (Math.Sqrt(ang ^ 2) * 2 * CenteLine.pi * Math.Sqrt((Radius - keepLat) ^ 2)) / 360
            Else 'right
                rv = (Math.Sqrt(ang ^ 2) * 2 * CenteLine.pi * Math.Sqrt((Radius + keepEndLat) ^ 2)) / 360
            End If
        Else
            rv = Radius
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Sets the begin and end altitudes of section _section (counted from 1) so it banks at _bank
    ''' degrees relative to section _section + 1. Each altitude becomes the next section's altitude
    ''' plus tan(bank) times the gap between the matching lats. The gap is unsigned, so the
    ''' direction of the bank comes only from the sign of _bank.
    ''' </summary>
    Public Sub SetBank(ByVal _section As Integer, ByVal _bank As Integer)
        'changes the bank in a curve
        Dim curAlt2, curAlt1, nextAlt2, nextAlt1, rv, curLat2, curLat1, nextLat2, nextLat1, keepDiff As Double
        Dim latNum As Integer = 0
        Dim alt2, lat2, slope2 As Xml.XmlNode
        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        Dim alt1, lat1, slope1 As Xml.XmlNode

        'get the values of the next x-section
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                ' The first pass finds the following section and reads its lats (first and fourth
                ' children) and alts (second and fifth). If there is no following section, those
                ' values stay 0.
                If latNum + 1 = _section + 1 Then
                    lat1 = node.FirstChild
                    alt1 = lat1.NextSibling
                    slope1 = alt1.NextSibling
                    lat2 = slope1.NextSibling
                    alt2 = lat2.NextSibling
                    slope2 = alt2.NextSibling

                    nextLat1 = GetValue(lat1)
                    nextAlt1 = GetValue(alt1)
                    nextLat2 = GetValue(lat2)
                    nextAlt2 = GetValue(alt2)
                    Exit While
                Else
                    latNum = latNum + 1
                End If
            End If
            node = node.NextSibling
        End While

        latNum = 0
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                ' The second pass finds section _section itself and writes its new altitudes.
                If latNum + 1 = _section Then
                    lat1 = node.FirstChild
                    alt1 = lat1.NextSibling
                    slope1 = alt1.NextSibling
                    lat2 = slope1.NextSibling
                    alt2 = lat2.NextSibling
                    slope2 = alt2.NextSibling

                    curLat1 = GetValue(lat1)
                    curAlt1 = GetValue(alt1)
                    curLat2 = GetValue(lat2)
                    curAlt2 = GetValue(alt2)

                    ' Worked example: bank 45 gives tan 1; lats 5 and 2 give a gap of 3; the next
                    ' alt of 1 then gives a new alt of 4. With no next section the result is
                    ' tan(bank) times the section's own lat magnitude.
                    keepDiff = Math.Abs(curLat1 - nextLat1)
                    rv = Math.Tan(CenteLine.Radians(_bank)) * keepDiff
                    curAlt1 = rv + nextAlt1
                    SetValue(alt1, curAlt1)

                    keepDiff = Math.Abs(curLat2 - nextLat2)
                    rv = Math.Tan(CenteLine.Radians(_bank)) * keepDiff
                    curAlt2 = rv + nextAlt2
                    SetValue(alt2, curAlt2)

                    Exit While
                Else
                    latNum = latNum + 1
                End If
            End If
            node = node.NextSibling
        End While

    End Sub

    ''' <summary>
    ''' Reads the begin alt (second child) or end alt (fifth child) of section _section, counted
    ''' from 1. A non-default _alt is written first. When the section does not exist, the function
    ''' ends without a Return and yields Nothing.
    ''' </summary>
    Public Function GetAlt(ByVal _section As Integer, ByVal _begin As Boolean, Optional ByVal _alt As Double = 999999.99)
        'get begin/end alt
        Dim rv, endAlt As Double
        Dim latNum As Integer = 0
        Dim slope2, alt2, lat2 As Xml.XmlNode

        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                If latNum + 1 = _section Then
                    Dim alt1 As Xml.XmlNode
                    Dim gotaX1 As Xml.XmlNode
                    gotaX1 = node.FirstChild
                    alt1 = gotaX1.NextSibling
                    Dim slope1 As Xml.XmlNode
                    slope1 = alt1.NextSibling
                    lat2 = slope1.NextSibling
                    alt2 = lat2.NextSibling
                    slope2 = alt2.NextSibling
                    If _begin Then
                        If _alt <> 999999.99 Then
                            SetValue(alt1, _alt)
                        End If
                        rv = GetValue(alt1)
                        Return rv
                    Else
                        If _alt <> 999999.99 Then
                            SetValue(alt2, _alt)
                        End If
                        endAlt = GetValue(alt2)
                        Return endAlt
                    End If
                Else
                    latNum = latNum + 1
                End If
            End If
            node = node.NextSibling
        End While

    End Function

    ''' <summary>
    ''' Same pattern for the begin lat (first child) and end lat (fourth child). A missing section
    ''' returns 1 rather than Nothing.
    ''' </summary>
    Public Function GetLat(ByVal _section As Integer, ByVal _begin As Boolean, Optional ByVal _lat As Double = 999999.99)
        'get begin/end lat
        Dim rv, endLat As Double
        Dim latNum As Integer = 0
        Dim alt2, lat2, slope2 As Xml.XmlNode

        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                If latNum + 1 = _section Then
                    Dim alt1 As Xml.XmlNode
                    Dim gotaX1 As Xml.XmlNode
                    gotaX1 = node.FirstChild
                    alt1 = gotaX1.NextSibling
                    Dim slope1 As Xml.XmlNode
                    slope1 = alt1.NextSibling
                    lat2 = slope1.NextSibling
                    alt2 = lat2.NextSibling
                    slope2 = alt2.NextSibling
                    If _begin Then
                        If _lat <> 999999.99 Then
                            SetValue(gotaX1, _lat)
                        End If
                        rv = GetValue(gotaX1)
                        Return rv
                    Else
                        If _lat <> 999999.99 Then
                            SetValue(lat2, _lat)
                        End If
                        endLat = GetValue(lat2)
                        Return endLat
                    End If
                Else
                    latNum = latNum + 1
                End If
            End If
            node = node.NextSibling
        End While
        Return 1
    End Function

    ''' <summary>
    ''' Same pattern for the begin slope (third child) and end slope (sixth child). A missing
    ''' section yields Nothing.
    ''' </summary>
    Public Function GetSlope(ByVal _section As Integer, ByVal _begin As Boolean, Optional ByVal _slope As Double = 999999.99)
        'get begin/end slope
        Dim rv, keepSlope As Double
        Dim latNum As Integer = 0
        Dim alt2, lat2, slope2 As Xml.XmlNode

        Dim node As Xml.XmlNode
        node = xmlNode.FirstChild
        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                If latNum + 1 = _section Then
                    Dim alt1 As Xml.XmlNode
                    Dim gotaX1 As Xml.XmlNode
                    gotaX1 = node.FirstChild
                    alt1 = gotaX1.NextSibling
                    Dim slope1 As Xml.XmlNode
                    slope1 = alt1.NextSibling
                    lat2 = slope1.NextSibling
                    alt2 = lat2.NextSibling
                    slope2 = alt2.NextSibling
                    If _begin Then 'beginning x-section
                        If _slope <> 999999.99 Then
                            SetValue(slope1, _slope)
                        End If
                        keepSlope = GetValue(slope1)
                        Return keepSlope
                    Else
                        If _slope <> 999999.99 Then
                            SetValue(slope2, _slope)
                        End If
                        rv = GetValue(slope2)
                        Return rv
                    End If
                Else
                    latNum = latNum + 1
                End If
            End If
            node = node.NextSibling
        End While
    End Function

    ''' <summary>
    ''' Linear step from _startlat toward _endlat by _partnum out of _totparts. For example, end 10,
    ''' start 4, part 2 of 6 gives 4 + 6 / 6 x 2 = 6. The gap is taken as an absolute value and its
    ''' direction comes from the comparison, so either order works.
    ''' </summary>
    Public Function calcDiff(ByVal _endlat As Double, ByVal _startlat As Double, ByVal _partnum As Integer, _
    ByVal _totparts As Integer) As Double
        Dim rv As Double
        rv = Math.Abs(_endlat - _startlat)
        rv = rv / _totparts
        rv = rv * _partnum
        If _startlat < _endlat Then
            rv = _startlat + rv
        Else
            rv = _startlat - rv
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Same step, measured from _endlat back toward _startlat. For example, end 10, start 4, part 5
    ''' of 6 gives 10 - 5 = 5, the same as calcDiff at part 1. The right-arc drawers pass parts 5
    ''' down to 1, so the lat still runs from start to end.
    ''' </summary>
    Public Function calcRDiff(ByVal _endlat As Double, ByVal _startlat As Double, ByVal _partnum As Integer, _
     ByVal _totparts As Integer) As Double
        Dim rv As Double
        rv = Math.Abs(_endlat - _startlat)
        rv = rv / _totparts
        rv = rv * _partnum
        If _startlat > _endlat Then
            rv = _endlat + rv
        Else
            rv = _endlat - rv
        End If
        Return rv

    End Function

    ''' <summary>
    ''' Angle split into _totParts and scaled by _partnum. For example, Angle 270 degrees, part 1 of
    ''' 6 gives 45 degrees in radians.
    ''' </summary>
    Public Function rightcurveangle(ByVal _partnum As Integer, ByVal _totParts As Integer) As Double
        Dim rv As Double
        rv = Angle / _totParts
        rv = rv * _partnum
        Return rv
    End Function

    ''' <summary>
    ''' Adds a child node labelled with the caller's counter and puts this Segment in its Tag, so
    ''' code handling a selected tree node can get the object back.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _segCount As Integer)
        'load the Segment into the treeview
        Dim TN1 As New TreeNode("Segment " & _segCount)
        _parent.Nodes.Add(TN1)
        TN1.Tag = Me
    End Sub

    ''' <summary>
    ''' Appends one more value column to a list already filled by LoadListView, using rows 0 to 10
    ''' in the same order. The list needs at least 11 rows, or the indexing throws. The degree
    ''' getters are called without arguments, so they only read.
    ''' </summary>
    Public Sub SetPrevAft_ListView(ByVal _lv As ListView, ByVal _bDegrees As Boolean)
        'load the Segment into the listview
        _lv.Items(0).SubItems.Add(CStr(sx))
        _lv.Items(1).SubItems.Add(CStr(sy))
        If _bDegrees Then
            _lv.Items(2).SubItems.Add(CStr(GetSODegrees()))
        Else
            _lv.Items(2).SubItems.Add(CStr(so))
        End If
        _lv.Items(3).SubItems.Add(CStr(ex))
        _lv.Items(4).SubItems.Add(CStr(ey))
        If (_bDegrees) Then
            _lv.Items(5).SubItems.Add(CStr(GetEODegrees()))
        Else
            _lv.Items(5).SubItems.Add(CStr(eo))
        End If
        _lv.Items(6).SubItems.Add(CStr(b1))
        _lv.Items(7).SubItems.Add(CStr(b2))
        If _bDegrees Then
            _lv.Items(8).SubItems.Add(CStr(GetAngleDegrees()))
        Else
            _lv.Items(8).SubItems.Add(CStr(Angle))
        End If
        _lv.Items(9).SubItems.Add(CStr(Radius))
        _lv.Items(10).SubItems.Add(CStr(type))


    End Sub

    ''' <summary>
    ''' Adds the 11 property rows. Their labels are the keys that UpdateProp and SetHint match on.
    ''' Subitems are placed by index, so the list must start empty or the values land on earlier
    ''' rows.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView, ByVal _bDegrees As Boolean)
        'load the Segment into the listview
        _lv.Items.Add("SX")
        _lv.Items(0).SubItems.Add(CStr(sx))
        _lv.Items.Add("SY")
        _lv.Items(1).SubItems.Add(CStr(sy))
        _lv.Items.Add("SO")
        If _bDegrees Then
            _lv.Items(2).SubItems.Add(CStr(GetSODegrees()))
        Else
            _lv.Items(2).SubItems.Add(CStr(so))
        End If

        _lv.Items.Add("EX")
        _lv.Items(3).SubItems.Add(CStr(ex))
        _lv.Items.Add("EY")
        _lv.Items(4).SubItems.Add(CStr(ey))
        _lv.Items.Add("EO")
        If _bDegrees Then
            _lv.Items(5).SubItems.Add(CStr(GetEODegrees()))
        Else
            _lv.Items(5).SubItems.Add(CStr(eo))
        End If

        _lv.Items.Add("Bella 1")
        _lv.Items(6).SubItems.Add(CStr(b1))
        _lv.Items.Add("Bella 2")
        _lv.Items(7).SubItems.Add(CStr(b2))
        _lv.Items.Add("Angle")
        If _bDegrees Then
            _lv.Items(8).SubItems.Add(CStr(GetAngleDegrees()))
        Else
            _lv.Items(8).SubItems.Add(CStr(Angle))
        End If
        _lv.Items.Add("Radius/Length")
        _lv.Items(9).SubItems.Add(CStr(Radius))
        _lv.Items.Add("Type")
        _lv.Items(10).SubItems.Add(CStr(type))

    End Sub


    ''' <summary>
    ''' Applies one edited value by row label, relying on implicit conversion of the text. Any
    ''' failure, such as non-numeric text or a Bella value above 255, is caught, shown as a generic
    ''' message and skips CalcEnd. After a successful edit CalcEnd(True) rebuilds the end from the
    ''' start pose, so a raw EX, EY or EO edit is replaced by the computed end. A Type value other
    ''' than 1 or 2 is then treated as a straight.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String, ByVal _bDegrees As Boolean)

        Try

            Select Case _prop
                Case "SX"
                    sx = _editValue
                Case "SY"
                    sy = _editValue
                Case "SO"
                    If _bDegrees Then
                        GetSODegrees(_editValue)
                    Else
                        so = _editValue
                    End If
                Case "EX"
                    ex = _editValue
                Case "EY"
                    ey = _editValue
                Case "EO"
                    ' The degree form goes through GetEODegrees, which also updates Angle and the
                    ' hand, so the end that CalcEnd computes afterwards follows the new heading on
                    ' a curve.
                    If _bDegrees Then
                        GetEODegrees(_editValue)
                    Else
                        eo = _editValue
                    End If
                Case "Bella 1"
                    b1 = _editValue
                Case "Bella 2"
                    b2 = _editValue
                Case "Angle"
                    If _bDegrees Then
                        GetAngleDegrees(_editValue)
                    Else
                        Angle = _editValue
                    End If
                Case "Radius/Length"
                    Radius = _editValue
                Case "Type"
                    type = _editValue
            End Select
            ' Runs for every label, including Bella edits that do not affect geometry.
            CalcEnd(True)

        Catch exc As Exception
            MsgBox("Error Occured")
        End Try

    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        'show the hint when editing a listview
        Dim retVal As String = ""

        ' Labels without a case, such as the Bella rows, get an empty hint.
        Select Case _prop
            Case "SX", "SY", "SO"
                retVal = "Start X,Y and Orientation"
            Case "EX", "EY", "EO"
                retVal = "End X,Y and Orientation"
            Case "Angle"
                retVal = "The angle of the segment"
            Case "Radius/Length"
                retVal = "The radius or length of the segment"
            Case "Type"
                retVal = "0=Straight, 1=Left-hander, 2=Right-hander"
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Leaves every field at its default and xmlNode unset. Members that walk the XML throw on an
    ''' instance built this way, and only the geometry members that use the numeric fields can work.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
