' Edits the cross-section descriptors of one segment at a time, walking a ring of segments taken
' from the document, and previews the track in 2D and optionally in 3D. Load and OnActivateTab
' pull the segment array from the document, pick the current, previous and next segment with
' wrap-around, and cache the current segment's XML node. LoadTreeView numbers that node's
' descriptors, a tree selection fills the list view with the chosen descriptor's values beside the
' matching ones from the neighbouring segments, and edits or links write straight back into the
' XML through UpdateNode. PictureBox1 draws every segment under the zoom, pan and rotate state,
' while the Direct3D part draws a textured ground grid into pb3d with a keyboard-driven camera.
' Save, SaveAs, tab deactivation and closing copy the array back to the document.
Option Strict Off
Option Explicit On
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports CL4Lib

Public Class frmXSectionAltEdit

    ''' <summary>
    ''' Shared, so one wireframe setting applies to every open instance of this form. F1 and F2 set
    ''' it, and SetupMatrices reads it on each Render.
    ''' </summary>
    Public Shared isWireFrame As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Declare document objects here

    Dim segment As Segment
    ''' <summary>
    ''' Indexed from 1 to segcount by every loop and lookup here; no code here reads slot 0.
    ''' </summary>
    Dim segments() As Segment
    ''' <summary>
    ''' XML node of the current segment. Every lookup, edit, add and delete walks its
    ''' X_SectionDescriptor children, so it must be refreshed whenever curseg changes.
    ''' </summary>
    Dim xmlNode As Xml.XmlNode
    ''' <summary>
    ''' Zoom step from 1 to 15, drawn as a scale of zoom / 4. The starting value of 4 draws at 1:1,
    ''' 1 draws at 0.25 and 15 at 3.75.
    ''' </summary>
    Dim zoom As Integer
    ''' <summary>
    ''' Horizontal and vertical pan offsets added to the 400,400 drawing origin. They move in steps
    ''' of 100 and are clamped to ±2000.
    ''' </summary>
    Dim horz As Integer
    Dim vert As Integer
    ''' <summary>
    ''' Rotation of the 2D view in degrees, changed in steps of 15.
    ''' </summary>
    Dim rotate As Integer
    ''' <summary>
    ''' 1-based position of the selected descriptor among the X_SectionDescriptor children, counting
    ''' only those elements. It is 0 when the tree root is selected or nothing has been picked, and
    ''' no lookup matches 0.
    ''' </summary>
    Dim curLat As Integer
    ''' <summary>
    ''' Neighbours of the current segment in a closed ring: the previous segment of segment 1 is the
    ''' last segment, and the next segment of the last is segment 1. With a single segment both are
    ''' the current segment itself.
    ''' </summary>
    Dim prevSeg As Segment
    Dim aftSeg As Segment
    ''' <summary>
    ''' 1-based index of the current segment within segments.
    ''' </summary>
    Dim curseg As Integer
    Dim segcount As Integer
    ''' <summary>
    ''' Host window set through SetProp. Save messages and the minimize checks in Render and
    ''' EnvironmentResized go through it, so those paths need SetProp to have been called first.
    ''' </summary>
    Dim mainform As CL4Lib.CL4Mainform



#Region " Form Load / Unload Events "

    ''' <summary>
    ''' Takes the segment array and current index from the document, picks the neighbours, fills the
    ''' tree, and resets the view and camera state. Any Direct3D device left from an earlier load is
    ''' disposed, so the 3D view stays empty until the toolbar asks for it.
    ''' </summary>
    Private Sub frmXSectionEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        clDoc = GetDocument()
        Me.Text = clDoc.FileName

        segments = clDoc.segments
        segcount = clDoc.segCount
        curseg = clDoc.curSeg
        ' A stored index below 1 would address the unused slot 0, so the form falls back to the
        ' first segment.
        If curseg < 1 Then curseg = 1
        segment = segments(curseg)

        '--- Store aft segment and forward segment ---

        If curseg > 1 Then
            ' Example with five segments: curseg 1 gives prevSeg 5 and aftSeg 2, and curseg 5
            ' gives prevSeg 4 and aftSeg 1.
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        '--- Store XML Node in Variable ---
        xmlNode = segment.GetXMLNode


        zoom = 4
        horz = 0
        vert = 0
        rotate = 0
        curLat = 0

        Me.Dock = DockStyle.Fill

        ' Building the tree clears the list view, so no values show until a descriptor is
        ' selected.
        LoadTreeView()
        sbCurSeg.Text = "Cur. Seg.: " & CStr(curseg) & "/" & CStr(segcount)

        ' Disposing here and clearing the ground buffers makes Render rebuild them against
        ' whatever device InitializeGraphics makes later.
        If Not device Is Nothing Then
            device.Dispose()
            device = Nothing
        End If
        groundVertexBuffer = Nothing
        groundIndexBuffer = Nothing

        '----- This is for the 3D -------

        position = New Vector3(0, 3, -4)
        ' Starting camera state. UpdateCamera overwrites viewMatrix and orientationMatrix from
        ' yaw, pitch and position on the first Render.
        velocity = New Vector3(0, 0, 0)
        yaw = 0.03F
        yawVelocity = 0.0F
        pitch = 0.01F
        pitchVelocity = 0.0F
        ' The view starts pushed 10 units along Z until UpdateCamera replaces it.
        viewMatrix = Matrix.Translation(0, 0, 10)
        orientationMatrix = Matrix.Translation(0, 0, 0)

    End Sub



#End Region

#Region " Load Tree View "


    ''' <summary>
    ''' Rebuilds the tree as one root named X-Sections with a child per X_SectionDescriptor element,
    ''' in document order. Other child elements are skipped and do not use up a number, so the
    ''' labels line up with the curindx counting used by every lookup.
    ''' </summary>
    Public Sub LoadTreeView()


        ' Clearing the list view here keeps it from showing values of a descriptor whose number
        ' may now point at a different element after Add or Del.
        tvX.Nodes.Clear()
        LVX.Items.Clear()

        '---------------------------------------------------------------------
        ' Adds the top level node, then walks through the X-Section
        ' descriptors and adds them as subnodes of the top level node
        '---------------------------------------------------------------------

        Dim xmlindx As Integer
        Dim node As Xml.XmlNode

        xmlindx = 0

        ' The root label is exactly ten characters long. tvX_AfterSelect relies on that to parse
        ' it as section 0.
        tvX.Nodes.Add(New TreeNode("X-Sections"))

        node = xmlNode.FirstChild

        While Not node Is Nothing
            If node.Name = "X_SectionDescriptor" Then
                ' Labels are "X-Section " plus the 1-based count. The ten-character prefix is what
                ' tvX_AfterSelect strips off, so changing this text breaks selection.
                tvX.Nodes(0).Nodes.Add(New TreeNode("X-Section " & xmlindx + 1))
                xmlindx = xmlindx + 1
            End If

            node = node.NextSibling
        End While

        tvX.ExpandAll()

    End Sub

#End Region

#Region " Tree View after select "

    ''' <summary>
    ''' Turns the selected tree label into curLat, then lists the eight values of that descriptor in
    ''' rows 0 to 7 and redraws. setPrevAft then appends the matching values of the neighbouring
    ''' segments as further columns.
    ''' </summary>
    Private Sub tvX_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvX.AfterSelect

        Dim tnode, tstr As String

        tnode = e.Node.Text
        ' Drops the ten-character prefix. "X-Section 3" leaves "3", and the root "X-Sections"
        ' leaves an empty string, which Val turns into 0.
        tstr = tnode.Substring(10, tnode.Length - 10)

        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bitnode, bit3node As Xml.XmlNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim bit2, bit3 As String

        Dim curindx As Integer
        curindx = 0
        ' With curLat 0 nothing matches below, the list view is not cleared here, and setPrevAft
        ' adds nothing.
        curLat = CInt(Val(tstr))


        selnode = xmlNode.FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    ' Fields are read by position, not by element name: start lat, start alt,
                    ' start slope, end lat, end alt, end slope, bit 2, one element that is
                    ' skipped, then bit 3. Each descriptor needs at least nine child nodes in that
                    ' order.
                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    ' bitnode is read only to step past the element between bit 2 and bit 3.
                    bit2node = endslopenode.NextSibling
                    bitnode = bit2node.NextSibling
                    bit3node = bitnode.NextSibling

                    startlat = CenteLine.GetValue(startlatnode)
                    endlat = CenteLine.GetValue(endlatnode)
                    startalt = CenteLine.GetValue(startaltnode)
                    endalt = CenteLine.GetValue(endaltnode)
                    startslope = CenteLine.GetValue(startslopenode)
                    endslope = CenteLine.GetValue(endslopenode)

                    bit2 = CenteLine.GetValue(bit2node)
                    bit3 = CenteLine.GetValue(bit3node)

                    ' Row order is fixed: 0 Start Lat, 1 End Lat, 2 Start Alt, 3 End Alt, 4 Start
                    ' Slope, 5 End Slope, 6 Freak Bit 2, 7 Freak Bit 3. LinkPrev, LinkAft and
                    ' setPrevAft index rows by these numbers, and UpdateNode matches the label
                    ' text.
                    LVX.Items.Clear()
                    LVX.BeginUpdate()

                    LVX.Items.Add("Start Lat:")
                    LVX.Items.Item(0).SubItems.Add(CStr(startlat))
                    LVX.Items.Add("End Lat:")
                    LVX.Items.Item(1).SubItems.Add(CStr(endlat))
                    LVX.Items.Add("Start Alt:")
                    LVX.Items.Item(2).SubItems.Add(CStr(startalt))
                    LVX.Items.Add("End Alt:")
                    LVX.Items.Item(3).SubItems.Add(CStr(endalt))
                    LVX.Items.Add("Start Slope:")
                    LVX.Items.Item(4).SubItems.Add(CStr(startslope))
                    LVX.Items.Add("End Slope:")
                    LVX.Items.Item(5).SubItems.Add(CStr(endslope))
                    LVX.Items.Add("Freak Bit 2:")
                    LVX.Items.Item(6).SubItems.Add(CStr(bit2))
                    LVX.Items.Add("Freak Bit 3:")
                    LVX.Items.Item(7).SubItems.Add(CStr(bit3))


                    LVX.EndUpdate()

                    ' Repaints so the newly selected cross-section is drawn highlighted with
                    ' curLat.
                    PictureBox1.Invalidate()

                    ' The bank readouts compare this section with the next one, so they are
                    ' recomputed on each selection.
                    SetBankPanels()

                    ' Stops at the first descriptor whose 1-based count equals curLat.
                    Exit While

                End If

                curindx = curindx + 1
            End If
            selnode = selnode.NextSibling

        End While

        ' Runs after the list is filled, so the neighbour values land in the columns after the
        ' current value.
        setPrevAft()

    End Sub

#End Region

#Region " Picture Box 1 Repaint "

    ''' <summary>
    ''' Draws the optional background bitmap under its own transform, then every segment under the
    ''' shared zoom, pan and rotate transform, and finally the current segment again with the
    ''' selected cross-section.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint


        Dim loc As Graphics
        Dim pen As System.Drawing.Pen
        Dim scan As Integer
        loc = e.Graphics

        pen = New System.Drawing.Pen(System.Drawing.Color.Blue, 1)

        If Not clDoc Is Nothing Then
            If Not clDoc.trkBMP Is Nothing Then
                ' The bitmap uses the same origin, pan and zoom as the track but its own rotation,
                ' trkrot, and the transform is reset before the track is drawn.
                loc.TranslateTransform(400 + horz, 400 + vert)
                loc.ScaleTransform(zoom / 4, zoom / 4)
                loc.RotateTransform(clDoc.trkrot)
                loc.DrawImage(clDoc.trkBMP, clDoc.trkLocX, clDoc.trklocY, clDoc.trkSizX, clDoc.trkSizY)
                loc.ResetTransform()
            End If
        End If

        ' The origin sits at 400,400 plus the pan offsets. With zoom 8 the scale is 2, so one
        ' drawing unit covers two pixels.
        loc.TranslateTransform(400 + horz, 400 + vert)
        loc.ScaleTransform(zoom / 4, zoom / 4)
        loc.RotateTransform(rotate)

        ' Small cross at the transformed origin, 20 units across.
        loc.DrawLine(pen, 0, -10, 0, 10)
        loc.DrawLine(pen, -10, 0, 10, 0)

        ' Every segment is drawn with the same 999 and False arguments. The current segment is
        ' drawn again afterwards with curLat and True, so it lands on top.
        For scan = 1 To segcount
            segments(scan).DrawXSection(loc, 999, False)
            segments(scan).DrawSF(loc, False)
        Next

        segment.DrawXSection(loc, curLat, True)
        pen.Dispose()


    End Sub

#End Region

#Region " Zoom Up "

    ''' <summary>
    ''' Raises the zoom step by one, up to 15.
    ''' </summary>
    Private Sub ZoomUp()

        zoom = zoom + 1
        If zoom > 15 Then
            zoom = 15
        End If

    End Sub

#End Region

#Region " Zoom Down "

    ''' <summary>
    ''' Lowers the zoom step by one, down to 1, which keeps the scale zoom / 4 above zero.
    ''' </summary>
    Private Sub ZoomDown()

        zoom = zoom - 1
        If zoom < 1 Then
            zoom = 1
        End If

    End Sub

#End Region

#Region " Pan Right "

    ''' <summary>
    ''' Moves the origin 100 pixels left, so the drawing shifts left. The offset stops at -2000.
    ''' </summary>
    Private Sub PanRight()

        horz = horz - 100
        If horz < -2000 Then
            horz = -2000
        End If
    End Sub

#End Region

#Region " Pan Left "

    Private Sub PanLeft()


        horz = horz + 100
        If horz > 2000 Then
            horz = 2000
        End If

    End Sub

#End Region

#Region " Pan Up "

    ''' <summary>
    ''' Raising vert moves the origin down, since screen Y grows downward.
    ''' </summary>
    Private Sub PanUp()

        vert = vert + 100
        If vert > 2000 Then
            vert = 2000
        End If

    End Sub

#End Region

#Region " Pan Down "

    Private Sub PanDown()

        vert = vert - 100
        If vert < -2000 Then
            vert = -2000
        End If

    End Sub

#End Region

#Region " Rotate Right "

    ''' <summary>
    ''' Steps of 15 from 345 reach 360, which is kept; the next step gives 375, which wraps to 0.
    ''' </summary>
    Private Sub RotateRight()

        rotate = rotate + 15
        If rotate > 360 Then
            rotate = 0
        End If

    End Sub

#End Region

#Region " Rotate Left "

    ''' <summary>
    ''' From 0 a step gives -15, which wraps to 345.
    ''' </summary>
    Private Sub RotateLeft()


        rotate = rotate - 15
        If rotate < 0 Then
            rotate = 345
        End If

    End Sub

#End Region

#Region " LVX_DoubleClick "

    ''' <summary>
    ''' Opens the value editor for the selected row and, unless the editor returns an empty string,
    ''' writes the new text into the current-value cell, the XML descriptor and the drawing.
    ''' </summary>
    Private Sub LVX_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVX.DoubleClick


        Dim group As ListView.SelectedListViewItemCollection
        ' Built from the list view's current selection; group(0) needs at least one selected row.
        group = New ListView.SelectedListViewItemCollection(LVX)

        Dim form As frmEditValue
        form = New frmEditValue
        form.setProperties(group(0).Text, group(0).SubItems(1).Text)
        form.ShowDialog()
        Dim tstr As String

        tstr = form.getProperites()
        form.Dispose()
        ' An empty result is taken as no change, so a value cannot be set to an empty string from
        ' here.
        If Not tstr = "" Then

            group(0).SubItems(1).Text = tstr

            ' The row label, such as "Start Alt:", picks the XML field, so labels and UpdateNode's
            ' cases must match exactly.
            UpdateNode(group(0).Text, tstr)
            PictureBox1.Invalidate()

        End If


    End Sub

#End Region

#Region " Update Node "

    ''' <summary>
    ''' Finds descriptor curLat by the same positional walk as tvX_AfterSelect and writes _editValue
    ''' into the field named by the row label. Unknown labels change nothing. Only the XML changes;
    ''' callers update the list cell and repaint themselves.
    ''' </summary>
    Public Sub UpdateNode(ByVal _prop As String, ByVal _editValue As String)

        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bitnode, bit3node As Xml.XmlNode
        Dim treenode As TreeNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim FrkBit2, FrkBit3 As String

        Dim curindx As Integer

        selnode = xmlNode.FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    bit2node = endslopenode.NextSibling
                    bitnode = bit2node.NextSibling
                    bit3node = bitnode.NextSibling

                    ' Bit 2 and bit 3 can be written here although getXValue cannot read them.
                    Select Case _prop
                        Case "Start Lat:"
                            CenteLine.SetValue(startlatnode, _editValue, False)
                        Case "End Lat:"
                            CenteLine.SetValue(endlatnode, _editValue, False)
                        Case "Start Alt:"
                            CenteLine.SetValue(startaltnode, _editValue, False)
                        Case "End Alt:"
                            CenteLine.SetValue(endaltnode, _editValue, False)
                        Case "Start Slope:"
                            CenteLine.SetValue(startslopenode, _editValue, False)
                        Case "End Slope:"
                            CenteLine.SetValue(endslopenode, _editValue, False)
                        Case "Freak Bit 2:"
                            CenteLine.SetValue(bit2node, _editValue, False)
                        Case "Freak Bit 3:"
                            CenteLine.SetValue(bit3node, _editValue, False)
                    End Select

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling
        End While

    End Sub

#End Region

#Region " Set bank panels "

    ''' <summary>
    ''' Works out a start bank and an end bank angle from the selected section and the next section
    ''' in the same segment. Each angle is the arctangent of the altitude difference over the
    ''' latitude difference.
    ''' </summary>
    Public Sub SetBankPanels()

        Dim startlat, endlat, startalt, endalt As Double
        Dim banka, horizup, vertup As Double

        startlat = CDbl(getXValue(curLat, "Start Lat:"))
        ' For the last section, curLat + 1 matches no descriptor, getXValue returns Nothing, and
        ' CDbl turns that into 0, so the angle is measured against zero values.
        endlat = CDbl(getXValue(curLat + 1, "Start Lat:"))
        startalt = CDbl(getXValue(curLat, "Start Alt:"))
        endalt = CDbl(getXValue(curLat + 1, "Start Alt:"))

        ' Both differences are absolute, so the arctangent falls between 0 and π/2 radians.
        ' Example: lats 10 and 14 with alts 2 and 6 give 4 over 4, and atan(1) = π/4 goes to
        ' CenteLine.Degrees.
        horizup = Math.Abs(startlat - endlat)
        vertup = Math.Abs(startalt - endalt)

        ' With no latitude difference the division is skipped and the bank is shown as 0.
        If Not horizup = 0 Then
            banka = CenteLine.Degrees(Math.Atan(vertup / horizup))
        Else
            banka = CDbl("0")
        End If

        SbStartBank.Text = "Start Bank: " & CStr(banka)

        ' Same calculation using the end fields of both sections.
        startlat = CDbl(getXValue(curLat, "End Lat:"))
        endlat = CDbl(getXValue(curLat + 1, "End Lat:"))
        startalt = CDbl(getXValue(curLat, "End Alt:"))
        endalt = CDbl(getXValue(curLat + 1, "End Alt:"))

        horizup = Math.Abs(startlat - endlat)
        vertup = Math.Abs(startalt - endalt)

        If Not horizup = 0 Then
            banka = CenteLine.Degrees(Math.Atan(vertup / horizup))
        Else
            banka = CDbl("0")
        End If
        sbEndBank.Text = "End Bank: " & CStr(banka)

    End Sub

#End Region

#Region " Get Value "

    ''' <summary>
    ''' Returns one field of descriptor _section in the current segment, found by counting only
    ''' X_SectionDescriptor elements from 1. It returns Nothing when the section does not exist or
    ''' _prop names a field outside the six slope, lat and alt labels.
    ''' </summary>
    Public Function getXValue(ByVal _section As Integer, ByVal _prop As String) As Object

        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bit3node As Xml.XmlNode
        Dim treenode As TreeNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim FrkBit2, FrkBit3 As String

        Dim curindx As Integer
        curindx = 0

        selnode = xmlNode.FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = _section Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    ' Bit fields are not handled, so "Freak Bit 2:" and "Freak Bit 3:" give
                    ' Nothing.
                    Select Case _prop
                        Case "Start Lat:"
                            getXValue = CenteLine.GetValue(startlatnode)
                        Case "End Lat:"
                            getXValue = CenteLine.GetValue(endlatnode)
                        Case "Start Alt:"
                            getXValue = CenteLine.GetValue(startaltnode)
                        Case "End Alt:"
                            getXValue = CenteLine.GetValue(endaltnode)
                        Case "Start Slope:"
                            getXValue = CenteLine.GetValue(startslopenode)
                        Case "End Slope:"
                            getXValue = CenteLine.GetValue(endslopenode)
                    End Select

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling

        End While

    End Function

#End Region

#Region " Get Previous X Value "

    ''' <summary>
    ''' Same lookup as getXValue, run against the previous segment's XML. The section number is
    ''' matched by position, so section 3 here is the third descriptor of prevSeg.
    ''' </summary>
    Public Function getPrevXValue(ByVal _section As Integer, ByVal _prop As String) As Object

        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bit3node As Xml.XmlNode
        Dim treenode As TreeNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim FrkBit2, FrkBit3 As String

        Dim curindx As Integer
        curindx = 0

        ' prevSeg is refreshed by Load, SegUp, SegDn and OnActivateTab, so this always reads the
        ' segment before the current one in the ring.
        selnode = prevSeg.GetXMLNode.FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = _section Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    Select Case _prop
                        Case "Start Lat:"
                            getPrevXValue = CenteLine.GetValue(startlatnode)
                        Case "End Lat:"
                            getPrevXValue = CenteLine.GetValue(endlatnode)
                        Case "Start Alt:"
                            getPrevXValue = CenteLine.GetValue(startaltnode)
                        Case "End Alt:"
                            getPrevXValue = CenteLine.GetValue(endaltnode)
                        Case "Start Slope:"
                            getPrevXValue = CenteLine.GetValue(startslopenode)
                        Case "End Slope:"
                            getPrevXValue = CenteLine.GetValue(endslopenode)
                    End Select

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling

        End While
    End Function

#End Region

#Region " Get Aft X value "

    ''' <summary>
    ''' Same lookup as getXValue, run against the next segment's XML.
    ''' </summary>
    Public Function getAftXValue(ByVal _section As Integer, ByVal _prop As String) As Object

        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bit3node As Xml.XmlNode
        Dim treenode As TreeNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim FrkBit2, FrkBit3 As String

        Dim curindx As Integer
        curindx = 0

        selnode = aftSeg.GetXMLNode.FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = _section Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    Select Case _prop
                        Case "Start Lat:"
                            getAftXValue = CenteLine.GetValue(startlatnode)
                        Case "End Lat:"
                            getAftXValue = CenteLine.GetValue(endlatnode)
                        Case "Start Alt:"
                            getAftXValue = CenteLine.GetValue(startaltnode)
                        Case "End Alt:"
                            getAftXValue = CenteLine.GetValue(endaltnode)
                        Case "Start Slope:"
                            getAftXValue = CenteLine.GetValue(startslopenode)
                        Case "End Slope:"
                            getAftXValue = CenteLine.GetValue(endslopenode)
                    End Select

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling
        End While
    End Function

#End Region

#Region " Add Function "

    ''' <summary>
    ''' Duplicates the selected descriptor and inserts the copy right after it, so later sections
    ''' move up by one number. Nothing happens when no section is selected.
    ''' </summary>
    Private Sub Add()

        'This will add a XSection to the XML file


        Dim adder As Xml.XmlNode
        Dim selnode As Xml.XmlNode
        selnode = xmlNode.FirstChild

        Dim curindx As Integer
        curindx = 0

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    ' XmlNode.Clone copies the node with all its children, so the new section
                    ' starts with the same eight values.
                    adder = selnode.Clone()

                    Exit While

                End If

                curindx = curindx + 1
            End If

            selnode = selnode.NextSibling
        End While

        ' Both are Nothing when curLat matched nothing. And evaluates both tests, and either one
        ' failing skips the insert.
        If Not IsNothing(adder) And Not IsNothing(selnode) Then

            ' The tree reload that follows renumbers the sections and clears the list view. curLat
            ' keeps its number, which still points at the original, since the copy sits after it.
            selnode.ParentNode.InsertAfter(adder, selnode)
            LoadTreeView()

        End If

    End Sub

#End Region

#Region " DelFunction "

    ''' <summary>
    ''' Removes the selected descriptor. Afterwards curLat still holds the same number, which now
    ''' addresses the section that followed the removed one.
    ''' </summary>
    Private Sub Del()

        'This will remove an XSection from the file

        Dim removeitem As Xml.XmlNode


        removeitem = xmlNode.FirstChild


        Dim curindx As Integer
        curindx = 0

        While Not removeitem Is Nothing

            If removeitem.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    Exit While

                End If

                curindx = curindx + 1

            End If
            removeitem = removeitem.NextSibling

        End While

        If Not IsNothing(removeitem) Then

            ' When curLat matched nothing, removeitem has run past the last sibling and is
            ' Nothing, so nothing is removed.
            removeitem.ParentNode.RemoveChild(removeitem)
            LoadTreeView()

        End If

    End Sub

#End Region

#Region " Link Prev "

    ''' <summary>
    ''' Copies the previous segment's end lat, alt and slope of the same section number into this
    ''' section's start fields and list rows 0, 2 and 4, so the two segments meet at the same
    ''' values.
    ''' </summary>
    Private Sub LinkPrev()

        If curLat > 0 And LVX.Items.Count > 0 Then
            Dim Value As String
            Value = getPrevXValue(curLat, "End Lat:")
            ' Only the first lookup is checked. If the previous segment has this section, the
            ' other two fields come from the same descriptor.
            If Value Is Nothing Then Exit Sub
            ' Each value goes through UpdateNode into the XML and is then shown in the
            ' current-value column.
            UpdateNode("Start Lat:", Value)
            LVX.Items(0).SubItems(1).Text = Value

            Value = getPrevXValue(curLat, "End Alt:")
            UpdateNode("Start Alt:", Value)
            LVX.Items(2).SubItems(1).Text = Value

            Value = getPrevXValue(curLat, "End Slope:")
            UpdateNode("Start Slope:", Value)
            LVX.Items(4).SubItems(1).Text = Value

            PictureBox1.Invalidate()

        End If
    End Sub

#End Region

#Region " Link Aft "

    ''' <summary>
    ''' Mirror of LinkPrev: copies the next segment's start lat, alt and slope of the same section
    ''' number into this section's end fields and list rows 1, 3 and 5.
    ''' </summary>
    Private Sub LinkAft()

        If curLat > 0 And LVX.Items.Count > 0 Then

            Dim Value As String
            Value = getAftXValue(curLat, "Start Lat:")
            If Value Is Nothing Then Exit Sub
            UpdateNode("End Lat:", Value)
            LVX.Items(1).SubItems(1).Text = Value

            Value = getAftXValue(curLat, "Start Alt:")
            UpdateNode("End Alt:", Value)
            LVX.Items(3).SubItems(1).Text = Value

            Value = getAftXValue(curLat, "Start Slope:")
            UpdateNode("End Slope:", Value)
            LVX.Items(5).SubItems(1).Text = Value

            PictureBox1.Invalidate()

        End If

    End Sub

#End Region

#Region " Set Prev / Aft PCB "

    ''' <summary>
    ''' Appends two extra columns to the eight rows already filled by tvX_AfterSelect: first the
    ''' previous segment's values for section curLat, then the next segment's. It adds subitems
    ''' without clearing, so it expects rows that hold exactly the label and the current value.
    ''' </summary>
    Public Sub setPrevAft()

        'Get Prev Segment PCB First


        Dim selnode, startlatnode, endlatnode, startaltnode, endaltnode, startslopenode, endslopenode, bit2node, bitnode, bit3node As Xml.XmlNode
        Dim treenode As TreeNode
        Dim startlat, endlat, startalt, endalt, startslope, endslope As Double
        Dim FrkBit2, FrkBit3 As String

        ' Same positional field walk as tvX_AfterSelect, here over the previous segment's
        ' descriptors.
        selnode = prevSeg.GetXMLNode().FirstChild

        Dim curindx As Integer
        curindx = 0

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    bit2node = endslopenode.NextSibling
                    bitnode = bit2node.NextSibling
                    bit3node = bitnode.NextSibling

                    startlat = CenteLine.GetValue(startlatnode)
                    endlat = CenteLine.GetValue(endlatnode)
                    startalt = CenteLine.GetValue(startaltnode)
                    endalt = CenteLine.GetValue(endaltnode)
                    startslope = CenteLine.GetValue(startslopenode)
                    endslope = CenteLine.GetValue(endslopenode)

                    FrkBit2 = CenteLine.GetValue(bit2node)
                    FrkBit3 = CenteLine.GetValue(bit3node)

                    LVX.BeginUpdate()

                    ' Each row gets the matching field, in the same row order as tvX_AfterSelect
                    ' uses.
                    LVX.Items(0).SubItems.Add(CStr(startlat))
                    LVX.Items(1).SubItems.Add(CStr(endlat))
                    LVX.Items(2).SubItems.Add(CStr(startalt))
                    LVX.Items(3).SubItems.Add(CStr(endalt))
                    LVX.Items(4).SubItems.Add(CStr(startslope))
                    LVX.Items(5).SubItems.Add(CStr(endslope))
                    LVX.Items(6).SubItems.Add(CStr(FrkBit2))
                    LVX.Items(7).SubItems.Add(CStr(FrkBit3))

                    LVX.EndUpdate()

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling
        End While

        ' With no matching section in the previous segment, blank cells keep the aft values in
        ' their own column.
        If selnode Is Nothing And curLat > 0 Then
            For Each item As ListViewItem In LVX.Items
                item.SubItems.Add("")
            Next
        End If

        'Now get AFT!

        curindx = 0

        ' curindx was reset, and the next segment is walked the same way. When no match is found
        ' here, no cells are added.
        selnode = aftSeg.GetXMLNode().FirstChild

        While Not selnode Is Nothing

            If selnode.Name = "X_SectionDescriptor" Then
                If (curindx + 1) = curLat Then

                    startlatnode = selnode.FirstChild
                    startaltnode = startlatnode.NextSibling
                    startslopenode = startaltnode.NextSibling
                    endlatnode = startslopenode.NextSibling

                    endaltnode = endlatnode.NextSibling
                    endslopenode = endaltnode.NextSibling

                    bit2node = endslopenode.NextSibling
                    bitnode = bit2node.NextSibling
                    bit3node = bitnode.NextSibling

                    startlat = CenteLine.GetValue(startlatnode)
                    endlat = CenteLine.GetValue(endlatnode)
                    startalt = CenteLine.GetValue(startaltnode)
                    endalt = CenteLine.GetValue(endaltnode)
                    startslope = CenteLine.GetValue(startslopenode)
                    endslope = CenteLine.GetValue(endslopenode)

                    FrkBit2 = CenteLine.GetValue(bit2node)
                    FrkBit3 = CenteLine.GetValue(bit3node)

                    LVX.BeginUpdate()

                    ' These land in the column after the previous-segment values, or after the
                    ' blank cells added above.
                    LVX.Items(0).SubItems.Add(CStr(startlat))
                    LVX.Items(1).SubItems.Add(CStr(endlat))
                    LVX.Items(2).SubItems.Add(CStr(startalt))
                    LVX.Items(3).SubItems.Add(CStr(endalt))
                    LVX.Items(4).SubItems.Add(CStr(startslope))
                    LVX.Items(5).SubItems.Add(CStr(endslope))
                    LVX.Items(6).SubItems.Add(CStr(FrkBit2))
                    LVX.Items(7).SubItems.Add(CStr(FrkBit3))

                    LVX.EndUpdate()

                    Exit While

                End If

                curindx = curindx + 1

            End If
            selnode = selnode.NextSibling
        End While

    End Sub

#End Region

#Region " SegUp "

    ''' <summary>
    ''' Moves to the next segment in the ring, wrapping from the last to 1, and refreshes the
    ''' neighbours, the cached XML node, the tree, the drawing and the status text.
    ''' </summary>
    Private Sub SegUp()
        curseg = curseg + 1

        If curseg > segcount Then
            curseg = 1
        End If

        ' The section selection is dropped by the tree reload, but curLat keeps its number until
        ' another tree node is picked.
        segment = segments(curseg)
        '--- Store aft segment and forward segment ---

        If curseg > 1 Then
            ' Same neighbour rule as Load, so prevSeg and aftSeg always sit either side of curseg.
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        '--- Store XML Node in Variable ---
        xmlNode = segment.GetXMLNode

        LoadTreeView()
        PictureBox1.Invalidate()
        sbCurSeg.Text = "Cur. Seg.: " & CStr(curseg) & "/" & CStr(segcount)

    End Sub

#End Region

#Region " SegDn "

    ''' <summary>
    ''' Moves to the previous segment, wrapping from 1 to segcount, then refreshes the same state as
    ''' SegUp.
    ''' </summary>
    Private Sub SegDn()
        curseg = curseg - 1

        If curseg < 1 Then
            curseg = segcount
        End If

        segment = segments(curseg)
        '--- Store aft segment and forward segment ---

        If curseg > 1 Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        '--- Store XML Node in Variable ---
        xmlNode = segment.GetXMLNode

        LoadTreeView()
        PictureBox1.Invalidate()
        sbCurSeg.Text = "Cur. Seg.: " & CStr(curseg) & "/" & CStr(segcount)

    End Sub

#End Region

#Region " OnMouseWheel "

    ''' <summary>
    ''' Changes zoom by whole wheel notches and clamps it to the range 1 to 15 that ZoomUp and
    ''' ZoomDown keep.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' One standard notch has a Delta of 120, so each notch moves zoom by one step, up or down
        ' by the sign of Delta.
        zoom = zoom + (e.Delta / 120)
        If zoom > 15 Then
            zoom = 15
        End If
        If zoom < 1 Then
            zoom = 1
        End If
        PictureBox1.Invalidate()
    End Sub

#End Region

#Region " Initialize Properties "

    ''' <summary>
    ''' Stores the host window. It must be called before saving or using the 3D view, since those
    ''' paths dereference mainform.
    ''' </summary>
    Public Sub SetProp(ByVal f As CL4Mainform)

        mainform = f

    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Each host command changes the 2D view state and invalidates PictureBox1, so the next Paint
    ''' uses the new values.
    ''' </summary>
    Public Overrides Sub OnLeft()

        PanLeft()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnRight()

        PanRight()
        PictureBox1.Invalidate()

    End Sub
    Public Overrides Sub OnDown()

        PanDown()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnUp()

        PanUp()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnRotateLeft()

        RotateLeft()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnRotateRight()

        RotateRight()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnZoomIn()

        ZoomUp()
        PictureBox1.Invalidate()
    End Sub
    Public Overrides Sub OnZoomOut()

        ZoomDown()
        PictureBox1.Invalidate()
    End Sub
    ''' <summary>
    ''' The form's own array and count are pushed into the document before the base save writes it.
    ''' </summary>
    Public Overrides Sub OnSave()

        clDoc.segments = segments
        clDoc.segCount = segcount
        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub
    Public Overrides Sub OnSaveAs()

        clDoc.segments = segments
        clDoc.segCount = segcount
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub
    ''' <summary>
    ''' Leaving the tab hands the array back to the document, so other tabs see the current
    ''' segments.
    ''' </summary>
    Public Overrides Sub OnDeactivateTab()

        clDoc.segments = segments
        clDoc.segCount = segcount
    End Sub
    ''' <summary>
    ''' Pushes the segments back, then releases the Direct3D device and ground buffers. The index
    ''' buffer is disposed only inside the vertex-buffer check, since Render creates the two
    ''' together.
    ''' </summary>
    Private Sub frmSegmentEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        clDoc.segments = segments
        clDoc.segCount = segcount


        ' device is cleared even when already Nothing.
        If Not device Is Nothing Then device.Dispose()
        device = Nothing

        If Not groundVertexBuffer Is Nothing Then

            groundVertexBuffer.Dispose()
            groundVertexBuffer = Nothing

            groundIndexBuffer.Dispose()
            groundIndexBuffer = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Re-reads the segment array from the document, which may have changed while another tab was
    ''' active. A curseg past the new count is pulled down to the last segment.
    ''' </summary>
    Public Overrides Sub OnActivateTab()

        segments = clDoc.segments
        ' Only the upper bound is checked. If the count had dropped to zero, curseg would become
        ' 0.
        If curseg > clDoc.segCount Then
            curseg = clDoc.segCount
        End If
        segcount = clDoc.segCount

        segment = segments(curseg)
        '--- Store aft segment and forward segment ---

        If curseg > 1 Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If curseg = segcount Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        '--- Store XML Node in Variable ---
        xmlNode = segment.GetXMLNode

        LoadTreeView()

    End Sub
    ''' <summary>
    ''' Taking focus on mouse entry lets the wheel and key handlers act without a click first.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Focus()

    End Sub
    ''' <summary>
    ''' Button 0 goes to the next segment and button 1 to the previous one, matched by button
    ''' position.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                SegUp()
            Case 1
                SegDn()
        End Select

    End Sub
    ''' <summary>
    ''' Buttons are matched by position: add, delete, link to previous, link to next, and show 3D.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick

        Select Case ToolBar2.Buttons.IndexOf(e.Button)
            Case 0
                Add()
            Case 1
                Del()
            Case 2
                LinkPrev()
            Case 3
                LinkAft()
            ' Builds a fresh device each time and draws one frame. Later frames are drawn only by
            ' key, F1, F2 and resize events.
            Case 4
                InitializeGraphics()
                Render()
        End Select

    End Sub
#End Region

#Region " Member Variables "

    ' Window and device state
    Private device As Microsoft.DirectX.Direct3D.Device = Nothing

    ' Settable options
    Private presentParams As New Microsoft.DirectX.Direct3D.PresentParameters
    ''' <summary>
    ''' Created lazily by Render and filled through their Created handlers. Both are set back to
    ''' Nothing whenever the device goes away.
    ''' </summary>
    Private groundVertexBuffer As Microsoft.DirectX.Direct3D.VertexBuffer = Nothing
    Private groundIndexBuffer As Microsoft.DirectX.Direct3D.IndexBuffer = Nothing
    ''' <summary>
    ''' Derived from GroundGridSize in InitializeGraphics, so a changed grid size takes effect at
    ''' the next initialization.
    ''' </summary>
    Private numGroundIndices As Int32 = 0
    Private numGroundVertices As Int32 = 0
    Private canDrawReflection As Boolean = False
    Private canDoALphaBlend As Boolean = False
    Public GroundWidth As Single = 64.0F
    Public GroundHeight As Single = 64.0F
    Public GroundGridSize As Int32 = 8
    Public GroundTile As Int32 = 32
    Public GroundColor As Int32 = &HCCCCCCCC
    ''' <summary>
    ''' Typed Object but used as a Boolean in Render, which Option Strict Off allows.
    ''' </summary>
    Public bGroundPlane As Object = True

    ' Variables for timing
    Private drawingFont As GraphicsFont = Nothing
    Private lastTime As Single


    Private frameStats As String
    ''' <summary>
    ''' oldwidth and oldheight hold the back-buffer size at the last initialization, and Render
    ''' compares them with pb3d's size.
    ''' </summary>
    Private frames, oldwidth, oldheight As Integer
    Public bMin As Boolean = False
    Public groundTexture As Microsoft.DirectX.Direct3D.Texture = Nothing

#End Region
    ''' <summary>
    ''' Vertex layout for the ground: position, one diffuse colour and one texture coordinate pair.
    ''' The field order must match Format for the device to read the buffer correctly.
    ''' </summary>
    Structure ColorVertex
        Public v As Vector3
        Public color As Int32
        Public tu, tv As Single
        ''' <summary>
        ''' Position, Diffuse and Texture1 describe exactly the fields above, in that order.
        ''' </summary>
        Public Const Format As VertexFormats = VertexFormats.Position Or VertexFormats.Diffuse Or VertexFormats.Texture1
    End Structure


#Region " Calls for graphics "

    Private caps As Caps
    Private mattrans, matrot, matscale As Matrix
    ''' <summary>
    ''' viewFrom, viewAt and viewUp are not read by any code here; the view comes from viewMatrix.
    ''' </summary>
    Private viewFrom As Vector3 = New Vector3(0, 5, 0)
    Private viewAt As Vector3 = New Vector3(0, 0, 0)
    Private viewUp As Vector3 = New Vector3(0, -1, 0)
    Private framePerSecond As Single
    Private bStats As Boolean = False
    Private objectRadius As Single = 50.0F
    Private a, b, c, d As Vector3

    ''' <summary>
    ''' Camera state advanced by UpdateCamera. velocity, yawVelocity and pitchVelocity decay each
    ''' call and grow while keys are held.
    ''' </summary>
    Private position As Vector3
    Private velocity As Vector3
    Private yaw As Single = 0.0F
    Private yawVelocity As Single = 0.0F
    Private pitch As Single = 0.0F
    Private pitchVelocity As Single = 0.0F
    Private viewMatrix, orientationMatrix As Matrix
    ''' <summary>
    ''' Held-key table indexed by key code, 257 entries, enough for any KeyCode from 0 to 255.
    ''' KeyDown sets an entry to 1 and KeyUp sets it back to 0.
    ''' </summary>
    Private keyValues() As Byte = New Byte(256) {}
    Private elapsedTime As Single

#End Region

#Region " Initialize And Render "


    ''' <summary>Releases the font, the ground buffers and the device, where they exist.</summary>
    Private Sub ReleaseGraphics()
        If Not drawingFont Is Nothing Then
            drawingFont.Dispose(Me, Nothing)
            drawingFont = Nothing
        End If
        If Not groundVertexBuffer Is Nothing Then
            groundVertexBuffer.Dispose()
            groundVertexBuffer = Nothing
        End If
        If Not groundIndexBuffer Is Nothing Then
            groundIndexBuffer.Dispose()
            groundIndexBuffer = Nothing
        End If
        If Not device Is Nothing Then
            device.Dispose()
            device = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a new windowed device for pb3d, sized to its client area, and its font, state and
    ''' lights. It then tries to load the ground texture. It returns False when device creation
    ''' raises a DirectXException; a texture load failure only shows a message and still returns
    ''' True.
    ''' </summary>
    Public Function InitializeGraphics() As Boolean


        ' Resources of any earlier device are released before a new one is made.
        ReleaseGraphics()

        ' Initialize the font's internal textures
        drawingFont = New GraphicsFont("Arial", System.Drawing.FontStyle.Bold)

        Me.lastTime = 0
        Me.frames = 0
        ' With the default grid size of 8 the grid has 9 × 9 = 81 vertices and 8 × 8 × 6 = 384
        ' indices, six per cell for two triangles.
        Me.numGroundVertices = (GroundGridSize + 1) * (GroundGridSize + 1)
        Me.numGroundIndices = GroundGridSize * GroundGridSize * 6


        Try

            ' Set the default window size
            presentParams.Windowed = True
            presentParams.SwapEffect = Microsoft.DirectX.Direct3D.SwapEffect.Discard
            presentParams.EnableAutoDepthStencil = True
            presentParams.AutoDepthStencilFormat = DepthFormat.D16
            ' The back buffer matches pb3d's client area. The sizes are kept so Render can spot a
            ' resize later.
            presentParams.BackBufferWidth = pb3d.ClientRectangle.Right - pb3d.ClientRectangle.Left
            presentParams.BackBufferHeight = (pb3d.ClientRectangle.Bottom - pb3d.ClientRectangle.Top)
            oldwidth = presentParams.BackBufferWidth
            oldheight = presentParams.BackBufferHeight
            presentParams.BackBufferFormat = Format.Unknown
            presentParams.FullScreenRefreshRateInHz = 0
            presentParams.PresentationInterval = PresentInterval.Immediate
            presentParams.DeviceWindow = pb3d
            ' Create the device

            device = New Device(0, DeviceType.Hardware, pb3d, CreateFlags.SoftwareVertexProcessing, presentParams)

            ' The reset handler is also called once by hand, because a new device applies no
            ' render states or lights on its own. device is assigned first, since SetupLights uses
            ' the field.
            AddHandler device.DeviceReset, AddressOf OnResetDevice
            OnResetDevice(device, Nothing)

            AddHandler device.DeviceResizing, AddressOf EnvironmentResized

            ' Initialize resources
            drawingFont.InitializeDeviceObjects(device)

            ' Create any addition resources (such as a large texture) that will
            ' be used to draw the scene



            Try

                ' The texture is read from Ground.bmp next to the executable. On failure
                ' groundTexture is left as it was.
                Dim filePath As String = System.Windows.Forms.Application.StartupPath & "\Ground.bmp"
                Me.groundTexture = TextureLoader.FromFile(device, filePath, -1, -1, -1, Usage.None, Format.Unknown, Pool.Managed, Filter.Triangle Or Filter.Mirror, Filter.Triangle Or Filter.Mirror, 0)

            Catch uhoh As System.Exception

                Dim notFoundException As New MediaNotFoundException()
                MsgBox("Error loading file")

            End Try


        Catch e As Microsoft.DirectX.DirectXException

            ' On a DirectX failure the font object made above is kept but has no device objects.
            Return False

        End Try


        Return True

    End Function

    ''' <summary>
    ''' Applies the render states the scene needs (depth test, clockwise culling, lighting) and the
    ''' lights. It runs after creation and on every device reset.
    ''' </summary>
    Public Sub OnResetDevice(ByVal sender As Object, ByVal e As EventArgs)

        Dim deviceParams As Microsoft.DirectX.Direct3D.ExtendedMaterial() = Nothing

        ' This changes the process-wide current directory to the parent of the startup folder,
        ' which affects any relative path used anywhere afterwards.
        System.IO.Directory.SetCurrentDirectory(System.Windows.Forms.Application.StartupPath & "\..\")

        ' Retrieve the device from the sender and store it
        ' locally for convenience (so that the casting is only done once)
        Dim dev As Microsoft.DirectX.Direct3D.Device = CType(sender, Microsoft.DirectX.Direct3D.Device)

        ' Turn on the Z buffer
        dev.RenderState.ZBufferEnable = True

        ' Turn on backculling
        dev.RenderState.CullMode = Cull.Clockwise


        ' Turn lighting on
        dev.RenderState.Lighting = True

        ' SetupLights writes to the device field, not dev. In the paths shown the two refer to the
        ' same device.
        SetupLights()

    End Sub

    ''' <summary>
    ''' Sets identity world, the camera view, and a 45° perspective with near plane 1 and far plane
    ''' 400. Example: an 800 × 600 back buffer gives an aspect of 1.333.
    ''' </summary>
    Public Sub SetupMatrices()

        Dim matWorld As Matrix = Microsoft.DirectX.Matrix.Identity
        device.Transform.World = matWorld
        device.Transform.View = viewMatrix


        ' Set the projection matrix to use a FOV of 45 degrees
        Dim aspectRatio As Single = CType(device.PresentationParameters.BackBufferWidth, Single) / CType(device.PresentationParameters.BackBufferHeight, Single)
        device.Transform.Projection = Matrix.PerspectiveFovLH(CType(Math.PI / 4.0, Single), aspectRatio, 1.0F, 400.0F)

        ' Turn off specular highlights
        device.RenderState.SpecularEnable = False
        device.RenderState.DitherEnable = False
        ' Reads the shared flag, so F1 and F2 take effect on the next Render.
        If isWireFrame Then
            device.RenderState.FillMode = Microsoft.DirectX.Direct3D.FillMode.WireFrame
        Else
            device.RenderState.FillMode = Microsoft.DirectX.Direct3D.FillMode.Solid

        End If

    End Sub


    ''' <summary>
    ''' A white material under dim ambient light, one directional light along +Z, and a point light
    ''' above and behind the origin.
    ''' </summary>
    Private Sub SetupLights()
        ' Set up a material
        Dim mtrl As Microsoft.DirectX.Direct3D.Material
        Dim diffuse As System.Drawing.Color = System.Drawing.Color.White
        Dim ambient As System.Drawing.Color = System.Drawing.Color.White

        mtrl.Diffuse = diffuse

        mtrl.Ambient = ambient
        device.Material = mtrl

        ' Set the ambient light
        device.RenderState.Ambient = System.Drawing.Color.FromArgb(80, 80, 64)
        ' Set up a white, directional light.
        ' Note that many lights may be active at a time (but each one slows down
        ' the rendering of our scene).
        device.Lights(0).Type = Microsoft.DirectX.Direct3D.LightType.Directional
        device.Lights(0).Diffuse = System.Drawing.Color.FromArgb(200, 200, 200)
        device.Lights(0).Position = New Vector3(0, 0, objectRadius)
        ' Normalizing (0, 0, 50) gives (0, 0, 1), so light 0 shines along +Z. Position and Range
        ' do not affect a directional light.
        device.Lights(0).Direction = Vector3.Normalize(New Vector3(0, 0, objectRadius))
        device.Lights(0).Range = 100
        device.Lights(0).Commit()
        device.Lights(0).Enabled = True

        ' Light 1 is configured and committed, but this method sets Enabled only on light 0.
        device.Lights(1).Type = Microsoft.DirectX.Direct3D.LightType.Point
        device.Lights(1).Diffuse = System.Drawing.Color.FromArgb(200, 200, 200)
        device.Lights(1).Position = New Vector3(0.3F, 4.5F, -5.0F)
        device.Lights(1).Attenuation1 = 0.4F
        device.Lights(1).Range = 100
        device.Lights(1).Commit()


    End Sub

    ''' <summary>
    ''' Draws one frame: moves the camera, rebuilds the device after a minimize or a size change,
    ''' lazily creates the ground buffers, draws the textured grid and optionally the frame stats,
    ''' then presents.
    ''' </summary>
    Private Sub Render()


        Dim matWorld As Matrix = New Matrix()

        ' Update camera
        UpdateCamera()

        ' After the main window is restored from a minimize, the device released then is rebuilt.
        If Me.bMin AndAlso Me.mainform.WindowState <> FormWindowState.Minimized Then
            Me.bMin = False
            InitializeGraphics()
        End If

        If Me.bMin Then

        Else
            If device Is Nothing Then Exit Sub

            ' Absolute time in seconds. Size checks and frame statistics run only once more than a
            ' second has passed since lastTime.
            Dim fTime As Single = DXUtil.Timer(DirectXTimer.GetAbsoluteTime)

            ' A size change is only picked up on this once-per-second check, and it rebuilds the
            ' whole device instead of resetting it.
            If fTime - lastTime > 1.0F Then
                If oldwidth <> pb3d.Width Or oldheight <> pb3d.Height Then
                    device.Dispose()
                    device = Nothing
                    InitializeGraphics()

                End If
            End If

            If device Is Nothing Then Exit Sub

            ' Begin the scene
            device.BeginScene()

            device.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, System.Drawing.Color.Blue, 1, 0)


            ' Setup our custom matrices
            SetupMatrices()

            ' Buffers live in the default pool, so they are dropped with the device. The Created
            ' handlers refill them whenever DirectX recreates them.
            If (Me.groundVertexBuffer Is Nothing) And Me.bGroundPlane Then

                Me.groundVertexBuffer = New VertexBuffer(GetType(ColorVertex), numGroundVertices, device, Usage.WriteOnly, ColorVertex.Format, Pool.Default)
                AddHandler Me.groundVertexBuffer.Created, AddressOf Me.CreateGround
                CreateGround(Me.groundVertexBuffer, Nothing)

                ' Create an index buffer to use with the ground
                Me.groundIndexBuffer = New IndexBuffer(GetType(Int16), numGroundIndices, device, Usage.WriteOnly, Pool.Default)
                AddHandler Me.groundIndexBuffer.Created, AddressOf Me.CreateGroundIndex
                CreateGroundIndex(Me.groundIndexBuffer, Nothing)

            End If


            device.TextureState(0).AlphaOperation = Microsoft.DirectX.Direct3D.TextureOperation.Disable
            device.TextureState(0).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.Modulate
            device.TextureState(0).ColorArgument1 = Microsoft.DirectX.Direct3D.TextureArgument.Diffuse
            device.TextureState(0).ColorArgument2 = Microsoft.DirectX.Direct3D.TextureArgument.TextureColor

            If Me.bGroundPlane Then

                device.SetTexture(0, Me.groundTexture)
                device.VertexFormat = ColorVertex.Format
                device.SetStreamSource(0, Me.groundVertexBuffer, 0)
                device.Indices = Me.groundIndexBuffer
                ' Triangle count is indices over three: 384 / 3 = 128 triangles for the default 8
                ' × 8 grid.
                device.DrawIndexedPrimitives(Microsoft.DirectX.Direct3D.PrimitiveType.TriangleList, 0, 0, numGroundVertices, 0, numGroundIndices / 3)

            End If


            device.RenderState.ZBufferEnable = True
            device.RenderState.ZBufferWriteEnable = True

            device.RenderState.AlphaBlendEnable = True

            device.TextureState(0).ColorOperation = Microsoft.DirectX.Direct3D.TextureOperation.Disable


            ' Update the scene stats once per second
            Me.frames = Me.frames + 1
            ' Example: 12 frames counted over 1.2 seconds gives 10 fps. The count then restarts
            ' from the current time.
            If fTime - Me.lastTime > 1.0F Then
                Me.framePerSecond = Me.frames / (fTime - Me.lastTime)
                Me.lastTime = fTime
                Me.frames = 0

            End If

            If bStats Then
                ' Draw the scene stats
                Me.frameStats = String.Format("{0} fps ({1}x{2})", Me.framePerSecond.ToString, device.PresentationParameters.BackBufferWidth, device.PresentationParameters.BackBufferHeight)
                drawingFont.DrawText(2, 1, System.Drawing.Color.Yellow, Me.frameStats)
            End If

            ' End the scene

            device.EndScene()
            device.Present()

        End If ' end of if bMin

    End Sub

#End Region

#Region " Create Ground "

    ''' <summary>
    ''' Fills the vertex buffer with a flat grid on Y = 0, row by row along Z, centred on the
    ''' origin. It then records the four corner positions in a, b, c and d.
    ''' </summary>
    Private Sub CreateGround(ByVal sender As Object, ByVal e As EventArgs)

        Dim groundVB As Microsoft.DirectX.Direct3D.VertexBuffer = CType(sender, VertexBuffer)

        Dim groundVertices() As ColorVertex = CType(groundVB.Lock(0, Microsoft.DirectX.Direct3D.LockFlags.None), ColorVertex())

        Dim iVertex As Int32 = 0
        Dim x, z As Int32
        ' Vertex index is z * (GroundGridSize + 1) + x, the layout CreateGroundIndex assumes.
        For z = 0 To GroundGridSize

            For x = 0 To GroundGridSize

                ' With width 64 and grid 8, x = 0 gives -32 and x = 8 gives +32, a spacing of 8
                ' units.
                groundVertices(iVertex).v.X = GroundWidth * (CSng(x) / CSng(GroundGridSize) - 0.5F)
                groundVertices(iVertex).v.Y = 0.0F
                groundVertices(iVertex).v.Z = GroundHeight * (CSng(z) / CSng(GroundGridSize) - 0.5F)
                groundVertices(iVertex).color = GroundColor

                ' Texture coordinates run from 0 to GroundTile, so with the defaults the texture
                ' repeats 32 times across the grid.
                groundVertices(iVertex).tu = CSng(x * GroundTile) / CSng(GroundGridSize)
                groundVertices(iVertex).tv = CSng(z * GroundTile) / CSng(GroundGridSize)
                iVertex = iVertex + 1

            Next

        Next

        groundVB.Unlock()


        ' After the loops both counters are one past the end, 9 with the defaults, so z * x -
        ' GroundGridSize - 1 = 72 is the first vertex of the last row and z * x - 1 = 80 is the
        ' last vertex.
        a = groundVertices(0).v
        b = groundVertices(GroundGridSize).v
        c = groundVertices(z * x - GroundGridSize - 1).v
        d = groundVertices(z * x - 1).v

    End Sub


#End Region

    ''' <summary>
    ''' Writes two triangles per grid cell into the 16-bit index buffer, using the row-major vertex
    ''' layout of CreateGround.
    ''' </summary>
    Private Sub CreateGroundIndex(ByVal sender As Object, ByVal e As EventArgs)

        Dim gib As Microsoft.DirectX.Direct3D.IndexBuffer = CType(sender, IndexBuffer)
        Dim indices() As Int16 = CType(gib.Lock(0, Microsoft.DirectX.Direct3D.LockFlags.None), Int16())

        Dim iIndex As Int32 = 0
        For z As Int32 = 0 To GroundGridSize - 1

            For x As Int32 = 0 To GroundGridSize - 1

                ' i is the cell's lower-left vertex, and a row holds GroundGridSize + 1 vertices.
                Dim i As Int32 = x + z * (GroundGridSize + 1)
                ' For the first cell with grid 8 the triangles are (9, 0, 1) and (10, 9, 1).
                ' Indices must fit in Int16, which limits the grid to 180 cells a side.
                indices(iIndex) = CType((i + 0 + (GroundGridSize + 1)), Int16)
                iIndex = iIndex + 1
                indices(iIndex) = CType((i + 0), Int16)
                iIndex = iIndex + 1
                indices(iIndex) = CType((i + 1), Int16)
                iIndex = iIndex + 1
                indices(iIndex) = CType((i + 1 + (GroundGridSize + 1)), Int16)
                iIndex = iIndex + 1
                indices(iIndex) = CType((i + 0 + (GroundGridSize + 1)), Int16)
                iIndex = iIndex + 1
                indices(iIndex) = CType((i + 1), Int16)
                iIndex = iIndex + 1

            Next

        Next

        gib.Unlock()

    End Sub

    ''' <summary>
    ''' Advances the keyboard camera one step. It damps the velocities, adds key-driven
    ''' acceleration, moves the position in camera space, clamps height and pitch, and rebuilds the
    ''' orientation and view matrices.
    ''' </summary>
    Public Sub UpdateCamera()

        Dim up, pan, elapsed As Single
        ' The step falls back to 0.05 when elapsedTime is not positive, which makes up 0.15 and
        ' pan 0.05.
        If elapsedTime > 0 Then
            elapsed = elapsedTime
        Else
            elapsed = 0.05
        End If

        up = (3.0F * elapsed)
        pan = (1.0F * elapsed)
        ' Velocity and angular velocities are scaled by 0.9 on each call, so movement dies away
        ' over a few frames once keys are released.
        velocity.Multiply(0.9F)
        yawVelocity *= 0.9F
        pitchVelocity *= 0.9F


        ' Move left/right
        If keyValues(CType(System.Windows.Forms.Keys.Left, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad1, Integer)) <> 0 Then
            velocity.X -= up
        End If
        If keyValues(CType(System.Windows.Forms.Keys.Right, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad3, Integer)) <> 0 Then
            velocity.X += up
        End If
        ' Move up/down
        If keyValues(CType(System.Windows.Forms.Keys.Down, Integer)) <> 0 Then
            velocity.Y -= up
        End If
        If keyValues(CType(System.Windows.Forms.Keys.Up, Integer)) <> 0 Then
            velocity.Y += up
        End If
        ' Move forward/backwards
        If keyValues(CType(System.Windows.Forms.Keys.W, Integer)) <> 0 Then
            velocity.Z += up
        End If
        If keyValues(CType(System.Windows.Forms.Keys.S, Integer)) <> 0 Then
            velocity.Z -= up
        End If

        ' Rotate up/down
        If keyValues(CType(System.Windows.Forms.Keys.A, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad8, Integer)) <> 0 Then
            pitchVelocity -= up
        End If
        If keyValues(CType(System.Windows.Forms.Keys.Z, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad2, Integer)) <> 0 Then
            pitchVelocity += up
        End If

        ' Rotate left/right
        If keyValues(CType(System.Windows.Forms.Keys.E, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad6, Integer)) <> 0 Then
            yawVelocity += up
        End If
        If keyValues(CType(System.Windows.Forms.Keys.Q, Integer)) <> 0 Or keyValues(CType(System.Windows.Forms.Keys.NumPad4, Integer)) <> 0 Then
            yawVelocity -= up
        End If


        ' Update the position vector
        Dim vel As Vector3 = Vector3.Multiply(velocity, up)

        ' This is a hack to be able to transform the normals using an
        ' inverted affineTransformation.
        vel = Vector3.TransformNormal(vel, orientationMatrix)
        ' The velocity is scaled again by up and turned into world space by the orientation before
        ' it is added, so W always moves along the camera's facing.
        position.Add(vel)

        ' Keep the camera above the ground
        If position.Y < -15.0F Then
            ' The camera cannot go below Y = -15.
            position.Y = -15.0F
        End If

        ' Update the yaw and pitch
        Me.yaw += pan * Me.yawVelocity
        Me.pitch += pan * Me.pitchVelocity

        ' Pitch stays between 0 and π/2, from level to straight down.
        If Me.pitch < 0.0F Then
            Me.pitch = 0.0F
        End If
        If Me.pitch > Math.PI * 0.5F Then
            Me.pitch = CType(Math.PI * 0.5, Single)
        End If

        ' Update the orientation matrix based on the new yaw and pitch
        Dim quatyaw As Quaternion = Quaternion.RotationYawPitchRoll(Me.yaw, Me.pitch, 0.0F)

        ' Builds the camera's world transform with a uniform scale of 1.25, the yaw and pitch
        ' rotation, and the position. Inverting it gives the view matrix.
        orientationMatrix.AffineTransformation(1.25F, New Vector3(0.0F, 0.0F, 0.0F), quatyaw, position)


        ' Update the view matrix based on the new orientation and position
        viewMatrix = Matrix.Invert(Me.orientationMatrix)

    End Sub

    ''' <summary>
    ''' Clears the held-key entry first, then handles the function keys: F4 next segment, F3
    ''' previous segment, F1 solid and F2 wireframe drawing.
    ''' </summary>
    Private Sub OnPrivateKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        keyValues(CType(e.KeyCode, Integer)) = 0
        ' The same segment moves as toolbar buttons 0 and 1, triggered on key release.
        If e.KeyCode = Keys.F4 Then
            SegUp()
        End If
        If e.KeyCode = Keys.F3 Then
            SegDn()
        End If
        If e.KeyCode = Keys.F1 Then
            isWireFrame = False
            Render()
        End If
        If e.KeyCode = Keys.F2 Then
            isWireFrame = True
            Render()
        End If
    End Sub

    ''' <summary>
    ''' Marks the key as held and draws one frame, so the 3D camera only moves while keys are
    ''' pressed or auto-repeat.
    ''' </summary>
    Private Sub OnPrivateKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        keyValues(CType(e.KeyCode, Integer)) = 1



        ' Render exits early while no device exists, so keys pressed before the 3D view is shown
        ' only update keyValues.
        Render()

    End Sub

    ''' <summary>
    ''' Runs when the device's window is resized. A minimized host releases all graphics and sets
    ''' bMin, so Render rebuilds them on restore. Otherwise only every second event rebuilds the
    ''' device and draws a frame.
    ''' </summary>
    Public Sub EnvironmentResized(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Try

            ' The check uses the host's window state, not pb3d's, so it needs mainform to be set.
            If Me.mainform.WindowState = FormWindowState.Minimized Then
                bMin = True


                ReleaseGraphics()

            Else

                bMin = False

                ' The first event of each pair only sets the flag and returns, and the second
                ' clears it and carries on.
                If Not resizepass1 Then
                    resizepass1 = True
                    Exit Sub
                Else
                    resizepass1 = False
                End If

                ' InitializeGraphics releases everything tied to the old device before it makes a
                ' new one. Render then recreates the ground buffers because they are left as
                ' Nothing.
                If Not device Is Nothing Then

                    InitializeGraphics()

                    ' Initialize resources
                    drawingFont.InitializeDeviceObjects(device)

                    Render()
                End If
            End If

        Catch uhoh As System.Exception
            MsgBox(uhoh.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Toggled by EnvironmentResized to skip every other resize event.
    ''' </summary>
    Private resizepass1 As Boolean = False


End Class
