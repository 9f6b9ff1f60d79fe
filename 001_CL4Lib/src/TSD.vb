' Reads one track-side item from an XML node, lets the user view and edit its placement, writes it
' back, and draws it along the track. The constructor takes the first child as the appearance and
' the next thirteen siblings by position into unk_1..unk_5, x_1..x_4 and y_1..y_4. Save writes the
' values back to those same sibling positions, so the order in New and Save must match.
' LoadListView, UpdateProp and SetHint share the row labels "DLong", "CL Offset", "Length",
' "Width" and "Rotation", and only those five values can be edited. DrawTSD turns DLong and CL
' Offset into a point on the given segments and draws the texture rotated by unk_5.
Imports System.Drawing

Public Class TSD
    Dim Node As TreeNode
    Dim tsdXmlNode As Xml.XmlNode


    Dim unk_1 As Double
    Dim unk_2 As Double
    Dim unk_3 As Double
    Dim unk_4 As Double
    Dim unk_5 As Double
    Dim tsdApperance As ApperanceDesc

    Dim x_1 As Double
    Dim x_2 As Double
    Dim x_3 As Double
    Dim x_4 As Double

    Dim y_1 As Double
    Dim y_2 As Double
    Dim y_3 As Double
    Dim y_4 As Double

    Dim tsdBMP As Bitmap
    Dim trkDir As String

    ''' <summary>
    ''' Children are read only by position, not by name, so the node needs an appearance child
    ''' followed by at least thirteen value siblings in this order.
    ''' </summary>
    Sub New(ByVal _xmlNode As Xml.XmlNode)
        tsdXmlNode = _xmlNode
        Dim tmp As Xml.XmlNode
        Dim tmpString As String
        tmp = tsdXmlNode.FirstChild
        tsdApperance = New ApperanceDesc(tmp)
        tmp = tmp.NextSibling
        unk_1 = GetValue(tmp)
        tmp = tmp.NextSibling
        unk_2 = GetValue(tmp)
        tmp = tmp.NextSibling
        unk_3 = GetValue(tmp)
        tmp = tmp.NextSibling
        unk_4 = GetValue(tmp)
        tmp = tmp.NextSibling
        unk_5 = GetValue(tmp)
        tmp = tmp.NextSibling
        x_1 = GetValue(tmp)
        tmp = tmp.NextSibling
        x_2 = GetValue(tmp)
        tmp = tmp.NextSibling
        x_3 = GetValue(tmp)
        tmp = tmp.NextSibling
        x_4 = GetValue(tmp)
        tmp = tmp.NextSibling
        y_1 = GetValue(tmp)
        tmp = tmp.NextSibling
        y_2 = GetValue(tmp)
        tmp = tmp.NextSibling
        y_3 = GetValue(tmp)
        tmp = tmp.NextSibling
        y_4 = GetValue(tmp)
        trkDir = GetImageDir()

        If Not IsNothing(tsdBMP) Then
            tsdBMP.Dispose()
        End If

        tmpString = Trim(tsdApperance.GetTexFileName1)
        ' Swaps the last four characters for ".bmp", so "road.tga" becomes "road.bmp". A name
        ' shorter than four characters, or a missing or unreadable file, is ignored and tsdBMP
        ' stays Nothing.
        Try
            tmpString = tmpString.Substring(0, tmpString.Length - 4)
            tmpString = tmpString + ".bmp"
            tsdBMP = New System.Drawing.Bitmap(system.Drawing.Image.FromFile(IO.Path.Combine(trkDir, tmpString)))
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Rows are added and then read back by the fixed indices 0 to 4, so the list view must be
    ''' empty before the call. Rotation is kept in radians and only goes through Degrees for display
    ''' when _Degrees is set.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView, Optional ByVal _Degrees As Boolean = False)

        _lv.Items.Add("DLong")
        _lv.Items(0).SubItems.Add(unk_1)

        _lv.Items.Add("CL Offset")
        _lv.Items(1).SubItems.Add(unk_2)

        _lv.Items.Add("Length")
        _lv.Items(2).SubItems.Add(unk_3)

        _lv.Items.Add("Width")
        _lv.Items(3).SubItems.Add(unk_4)


        _lv.Items.Add("Rotation")
        Dim rot As Double
        If _Degrees Then
            rot = Degrees(unk_5)
        Else
            rot = unk_5
        End If
        _lv.Items(4).SubItems.Add(rot)


    End Sub


    ''' <summary>
    ''' _prop must be one of the row labels from LoadListView, and any other label changes nothing.
    ''' If CDbl cannot parse the text, the exception is caught, a message box is shown and the field
    ''' keeps its old value. With _degrees set, the rotation goes through Radians, the reverse of
    ''' the Degrees call used for display.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String, Optional ByVal _degrees As Boolean = False)
        Try
            Select Case _prop
                Case ("DLong")
                    unk_1 = CDbl(_editValue)
                Case ("CL Offset")
                    unk_2 = CDbl(_editValue)
                Case ("Length")
                    unk_3 = CDbl(_editValue)
                Case ("Width")
                    unk_4 = CDbl(_editValue)
                Case ("Rotation")
                    If _degrees Then
                        unk_5 = Radians(CDbl(_editValue))
                    Else
                        unk_5 = CDbl(_editValue)
                    End If
            End Select
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Only DLong and CL Offset have hints, so any other label, including Length, Width and
    ''' Rotation, gets an empty string.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        SetHint = ""
        Select Case _prop
            Case ("DLong")
                SetHint = "Distance from start"
            Case ("CL Offset")
                SetHint = "How far to the right (-) or left (+) the center of the item is in relation to the centerline"
        End Select
    End Function


    ''' <summary>
    ''' The first child is not written here, because tsdApperance saves itself. The values are
    ''' written with CStr, so the text follows the current culture's number format.
    ''' </summary>
    Public Sub Save()
        Dim tmp As Xml.XmlNode
        tmp = tsdXmlNode.FirstChild
        tsdApperance.Save()
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(unk_1), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(unk_2), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(unk_3), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(unk_4), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(unk_5), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(x_1), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(x_2), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(x_3), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(x_4), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(y_1), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(y_2), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(y_3), False)
        tmp = tmp.NextSibling
        SetValue(tmp, CStr(y_4), False)

    End Sub

    ''' <summary>
    ''' Returns the node passed to the constructor, which holds the edited values only after Save
    ''' has run.
    ''' </summary>
    Public Function GetXmlNode()
        Return tsdXmlNode
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)

    End Sub

    Public Sub Del()

    End Sub

    ''' <summary>
    ''' The Tag of each new tree node holds the object it shows, so a handler can get this instance
    ''' or its appearance back from the selected node.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _tsdCount As Integer)
        Dim myapperance As TreeNode

        Dim mytsd As TreeNode
        mytsd = New TreeNode("TSD " + CStr(_tsdCount))
        _parent.Nodes.Add(mytsd)
        mytsd.Tag = Me

        If Not IsNothing(tsdApperance) Then
            myapperance = New TreeNode("Apperance")
            mytsd.Nodes.Add(myapperance)
            myapperance.Tag = tsdApperance
        End If

    End Sub

    ''' <summary>
    ''' _segments is read from index 1 up to _segcount, so the array needs entries at 1.._segcount.
    ''' If no texture was loaded, _image is copied into tsdBMP and kept for later calls.
    ''' </summary>
    Public Sub DrawTSD(ByVal _myGraphics As System.Drawing.Graphics, ByVal _segments() As Segment, ByVal _segcount As Integer, ByVal _image As Image, Optional ByVal _curTSD As Boolean = False)
        Dim showRec As Boolean = True
        Dim newGC As System.Drawing.Drawing2D.GraphicsContainer
        Dim tsdMatrix As System.Drawing.Drawing2D.Matrix
        Dim rot90 As Double = Radians(270)
        Dim redPen As Pen = New Pen(Color.Red)

        If IsNothing(tsdBMP) Then
            tsdBMP = New Bitmap(_image)
        End If


        Dim tmpCent As Double
        tmpCent = 0
        Dim q As Integer

        'Find seg unk_1 is in
        Dim tmpX, tmpY As Double
        With _segments
            For q = 0 To _segcount - 1 Step +1
                tmpCent += _segments(q + 1).GetSegLength
                If tmpCent > unk_1 Then
                    Exit For
                End If
            Next
            ' A DLong at or past the track's end falls on the last segment.
            If q = _segcount Then q -= 1
            tmpCent -= _segments(q + 1).GetSegLength

            Dim tmpD As Double
            tmpD = unk_1 - tmpCent

            ''''''''''''''''''''''''''''
            ' First Check if TSD falls on a curved section
            ''''''''''''''''''''''''''''
            If _segments(q + 1).GetSegType = 1 Or _segments(q + 1).GetSegType = 2 Then
                ' Segment types 1 and 2 are handled as arcs, and an arc angle under 180 degrees
                ' takes this branch.
                If _segments(q + 1).GetAngleRadians(999, True) < Radians(180) Then
                    ' Turns the distance along the arc into an angle. tmpD*360/(2*pi*r) gives
                    ' degrees, for example 10*360/(2*pi*20) ≈ 28.65, and Radians then gives about
                    ' 0.5, which is the same as distance/radius.
                    tmpD *= 360
                    tmpD /= 2
                    tmpD /= pi
                    tmpD /= _segments(q + 1).GetRadius(999999.99)
                    tmpD = Radians(tmpD)

                    ' The point lies at the radius minus CL Offset from the arc centre, so a
                    ' positive offset moves toward the centre. Its angle is the start angle plus
                    ' the arc angle plus rot90 (270 degrees).
                    tmpX = _segments(q + 1).GetCX + _
                        ((_segments(q + 1).GetRadius(999999.99) - unk_2) * System.Math.Cos(_segments(q + 1).GetSORadians(999999.99) + tmpD + rot90))
                    tmpY = _segments(q + 1).GetCY + _
                         ((_segments(q + 1).GetRadius(999999.99) - unk_2) * System.Math.Sin((_segments(q + 1).GetSORadians(999999.99) + tmpD + rot90)))
                Else

                    ' Same arc angle as above, but a right-hand curve (angle of 180 degrees or more)
                    ' has its centre on the right, so the point is mirrored through it, the arc
                    ' angle runs the other way and a left (+) CL Offset moves away from the centre.
                    tmpD *= 360
                    tmpD /= 2
                    tmpD /= pi
                    tmpD /= _segments(q + 1).GetRadius(999999.99)
                    tmpD = Radians(tmpD)

                    tmpX = _segments(q + 1).GetCX - (((_segments(q + 1).GetRadius(999999.99) + unk_2) * (System.Math.Cos(_segments(q + 1).GetSORadians(999999.99) - tmpD + rot90))))
                    tmpY = _segments(q + 1).GetCY - (((_segments(q + 1).GetRadius(999999.99) + unk_2) * (System.Math.Sin(_segments(q + 1).GetSORadians(999999.99) - tmpD + rot90))))

                End If
            Else

                ' On a straight, the point moves tmpD from the segment start along the start
                ' heading.
                tmpX = _segments(q + 1).GetSX(999999.99) + (tmpD * (System.Math.Cos(_segments(q + 1).GetSORadians(999999.99))))
                tmpY = _segments(q + 1).GetSY(999999.99) + (tmpD * (System.Math.Sin(_segments(q + 1).GetSORadians(999999.99))))

                ''''''''''''''''''''''''''''''''''''''''''
                'TSD does not fall on a curve
                ''''''''''''''''''''''''''''''''''''''''

                tmpX += ((unk_2) * (System.Math.Cos(_segments(q + 1).GetSORadians(999999.99) + Radians(90))))
                tmpY += ((unk_2) * (System.Math.Sin(_segments(q + 1).GetSORadians(999999.99) + Radians(90))))


            End If

            ' Moves the computed point by half the width and half the length, along directions
            ' turned by unk_5, because the image below is drawn from its corner at the transformed
            ' origin.
            tmpX += ((unk_4 / 2) * System.Math.Sin(Radians(360) - unk_5))
            tmpY += ((unk_4 / 2) * System.Math.Cos(Radians(360) - unk_5))

            tmpX -= ((unk_3 / 2) * System.Math.Sin(Radians(90) - unk_5))
            tmpY -= ((unk_3 / 2) * System.Math.Cos(Radians(90) - unk_5))

        End With
        ' The container keeps this transform inside the call. Setting Transform replaces the
        ' current one, and EndContainer restores the caller's transform.
        newGC = _myGraphics.BeginContainer
        tsdMatrix = New System.Drawing.Drawing2D.Matrix
        tsdMatrix.Rotate(Degrees(-unk_5), Drawing.Drawing2D.MatrixOrder.Append)
        ' Y is negated because GDI+ y grows downward after the transform is replaced. The rotation
        ' uses Degrees(-unk_5) to match that flipped axis.
        tsdMatrix.Translate(tmpX, -tmpY, system.Drawing.Drawing2D.MatrixOrder.Append)
        _myGraphics.Transform = tsdMatrix

        _myGraphics.DrawImage(tsdBMP, 0, 0, CSng(unk_3), CSng(unk_4))
        ' showRec is always True, so the red outline is drawn only when _curTSD marks this as the
        ' current item.
        If _curTSD = showRec Then
            _myGraphics.DrawRectangle(redPen, 0, 0, CSng(unk_3), CSng(unk_4))
        End If
        _myGraphics.EndContainer(newGC)
        ' A new pen and matrix are made on each call, so both are disposed here.
        redPen.Dispose() : tsdMatrix.Dispose()


    End Sub


End Class
