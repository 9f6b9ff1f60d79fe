' Edits the cross-section descriptors of one track segment at a time, working directly on that
' segment's XML node. The form loads the document's segment array, which is used from index 1 to
' segcount and wraps at both ends. It lists the current segment's X_SectionDescriptor children in
' a tree. Selecting one shows its eight values in a list view, next to the same-numbered section
' of the previous and following segments. Edits, copies from neighbours, inserts and deletes are
' written straight into the XML, and the picture box is then repainted from all segments with the
' selected section highlighted.
Imports CL4Lib
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class frmXSectionEdit : Inherits CLTrkDocForm

    ''' <summary>
    ''' The segment being edited and its neighbours. prevSeg and aftSeg wrap, so the previous of
    ''' segment 1 is segment segcount and the next of segment segcount is segment 1.
    ''' </summary>
    Dim segment, prevSeg, aftSeg As Segment
    ''' <summary>
    ''' Only indices 1 through segcount are read by this form.
    ''' </summary>
    Dim segments() As Segment
    ''' <summary>
    ''' XML node of the current segment. Its X_SectionDescriptor children are the sections that are
    ''' counted, edited, inserted and removed.
    ''' </summary>
    Dim xmlNode As XmlNode
    ''' <summary>
    ''' View state read by the paint handler. Zoom is divided by 4 for the scale, so 1 to 15 gives
    ''' 0.25x to 3.75x. horz and vert offset the origin in pixels within ±2000, and rotate is in
    ''' degrees.
    ''' </summary>
    Dim zoom, horz, vert, rotate As Integer
    ''' <summary>
    ''' One-based number of the selected section among the X_SectionDescriptor children. 0 means no
    ''' section is selected, which setPrevAft and the link buttons check.
    ''' </summary>
    Dim curLat As Integer
    Dim curseg As Integer
    Dim segcount As Integer
    ''' <summary>
    ''' Set only through SetProp. OnSave and OnSaveAs write to it, so it must be assigned before
    ''' either is used.
    ''' </summary>
    Dim mainform As CL4Mainform
    ''' <summary>
    ''' Set on load from GetDocument and supplies the file name for the title bar and the save
    ''' messages.
    ''' </summary>
    Public clDoc As ClTrkDocument

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Points the editor at a given segment without going through the document. It resets the view
    ''' to zoom 1 (quarter scale) and clears the selected section, but it does not rebuild the tree
    ''' or repaint.
    ''' </summary>
    Public Sub SetProperties(ByVal _segments() As Segment, ByVal _curSeg As Integer, ByVal _segCount As Integer)

        segments = _segments
        curseg = _curSeg
        segcount = _segCount
        segment = segments(curseg)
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
        xmlNode = segment.GetXMLNode()
        zoom = 1
        horz = 0
        vert = 0
        rotate = 0

        curLat = 0
    End Sub

    ''' <summary>
    ''' Takes the segments and the current segment from the attached document. A current segment
    ''' below 1 is clamped to 1 so the array lookups stay in range. It then sets zoom 4, which is a
    ''' 1:1 scale, and fills the tree.
    ''' </summary>
    Private Sub frmXSectionEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clDoc = GetDocument()
        Me.Text = clDoc.FileName
        segments = clDoc.segments
        segcount = clDoc.segCount

        curseg = clDoc.curSeg
        If curseg < 1 Then
            curseg = 1
        End If

        segment = segments(curseg)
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
        xmlNode = segment.GetXMLNode()
        zoom = 4
        horz = 0
        vert = 0
        rotate = 0

        curLat = 0
        Me.Dock = DockStyle.Fill
        LoadTreeView()

    End Sub
    Public Sub LoadTreeView()
        'Load the tree view with the proper segment nodes
        tvX.Nodes.Clear()
        ' Clearing the list here means no section's values are shown until a tree node is selected
        ' again.
        LVX.Items.Clear()
        ' Sections are numbered by order among X_SectionDescriptor siblings only, so other child
        ' elements do not shift the numbers. Every lookup in this form counts the same way.
        Dim XNum As Integer = 0
        tvX.Nodes.Add(New TreeNode("X-Sections"))
        Dim tmpNode As XmlNode = xmlNode.FirstChild
        Do Until tmpNode Is Nothing
            If tmpNode.Name = "X_SectionDescriptor" Then
                ' The label format matters: tvX_AfterSelect recovers the number by skipping the
                ' first 10 characters, which is the length of "X-Section ".
                tvX.Nodes(0).Nodes.Add(New TreeNode("X-Section " & XNum + 1))
                XNum = XNum + 1
            End If
            tmpNode = tmpNode.NextSibling
        Loop

        tvX.ExpandAll()

    End Sub
    Private Sub tvX_AfterSelect(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvX.AfterSelect

        Dim tmpNode As TreeNode = e.Node
        Dim sLatNum As String = tmpNode.Text
        ' For "X-Section 3" this leaves "3". The root node "X-Sections" is exactly 10 characters
        ' long, so it yields an empty string, Val gives 0, no section matches and the list view is
        ' left as it was.
        sLatNum = sLatNum.Substring(10, sLatNum.Length - 10)
        Dim latNum As Integer = Val(sLatNum)
        Dim i As Integer = 0
        curLat = latNum

        Dim sLat, eLat, sAlt, eAlt As Double
        Dim sSlope, eSlope As Double
        Dim FB2, FB3 As String

        Dim tmpxNode As XmlNode
        tmpxNode = xmlNode.FirstChild

        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = curLat Then
                    Dim startAltNode, endLatNode, startSlopeNode, _
                    endAltNode, endSlopeNode, midNode2 As XmlNode
                    Dim freakBit2Node, freakBit3Node, midNode As XmlNode
                    Dim startLatNode As XmlNode

                    ' Children are read by position, not by name: start lat, start alt, start
                    ' slope, end lat, end alt, end slope, freak bit 2, a middle node, then freak
                    ' bit 3. A descriptor with fewer children fails here on a null reference.
                    startLatNode = tmpxNode.FirstChild
                    startAltNode = startLatNode.NextSibling
                    startSlopeNode = startAltNode.NextSibling
                    endLatNode = startSlopeNode.NextSibling
                    endAltNode = endLatNode.NextSibling
                    endSlopeNode = endAltNode.NextSibling
                    freakBit2Node = endSlopeNode.NextSibling
                    midNode = freakBit2Node.NextSibling
                    freakBit3Node = midNode.NextSibling
                    midNode2 = freakBit2Node.NextSibling

                    sLat = CenteLine.GetValue(startLatNode)
                    eLat = CenteLine.GetValue(endLatNode)
                    sAlt = CenteLine.GetValue(startAltNode)
                    eAlt = CenteLine.GetValue(endAltNode)
                    sSlope = CenteLine.GetValue(startSlopeNode)
                    eSlope = CenteLine.GetValue(endSlopeNode)
                    FB2 = CenteLine.GetValue(freakBit2Node)
                    FB3 = CenteLine.GetValue(freakBit3Node)
                    LVX.Items.Clear()
                    LVX.BeginUpdate()
                    ' Rows are added in a fixed order, 0 to 7, and their label texts double as
                    ' keys. UpdateNode matches on the label, while the link buttons and setPrevAft
                    ' address rows by index.
                    LVX.Items.Add("Start Lat:")
                    LVX.Items(0).SubItems.Add(CStr(sLat))
                    LVX.Items.Add("End Lat:")
                    LVX.Items(1).SubItems.Add(CStr(eLat))
                    LVX.Items.Add("Start Alt:")
                    LVX.Items(2).SubItems.Add(CStr(sAlt))
                    LVX.Items.Add("End Alt:")
                    LVX.Items(3).SubItems.Add(CStr(eAlt))
                    LVX.Items.Add("Start Slope:")
                    LVX.Items(4).SubItems.Add(CStr(sSlope))
                    LVX.Items.Add("End Slope:")
                    LVX.Items(5).SubItems.Add(CStr(eSlope))
                    LVX.Items.Add("Freak Bit 2:")
                    LVX.Items(6).SubItems.Add(FB2)
                    LVX.Items.Add("Freak Bit 3:")
                    LVX.Items(7).SubItems.Add(FB3)
                    LVX.EndUpdate()
                    PictureBox1.Invalidate()
                    SetBankPanels()

                    Exit Do

                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
        ' Runs after the loop so the neighbour columns are appended to the rows this handler just
        ' filled. When curLat is 0 nothing is appended.
        setPrevAft()
    End Sub
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim myPen As New Pen(Color.Blue, 1)
        Dim i As Integer
        Dim g As Graphics = e.Graphics

        ' The origin sits at (400, 200) shifted by the pan offsets, and scaling and rotation then
        ' apply about that point. Zoom 4 gives scale 1 and zoom 8 gives scale 2.
        g.TranslateTransform(400 + horz, 200 + vert)
        g.ScaleTransform(zoom / 4, zoom / 4)
        g.RotateTransform(rotate)

        ' A 20-unit cross marks the origin.
        g.DrawLine(myPen, 0, -10, 0, 10)
        g.DrawLine(myPen, -10, 0, 10, 0)

        ' All segments are drawn first with section 999 and False. The current segment is then
        ' drawn again with the selected section and True, so it appears on top.
        For i = 1 To segcount
            segments(i).DrawXSection(g, 999, False)
            segments(i).DrawSF(g, False)
        Next i

        segment.DrawXSection(g, curLat, True)
        myPen.Dispose()

    End Sub

    ''' <summary>
    ''' Zoom steps by one and stays within 1 to 15.
    ''' </summary>
    Private Sub ZoomUp()
        zoom = zoom + 1
        If zoom > 15 Then
            zoom = 15
        End If
    End Sub

    Private Sub ZoomDown()
        zoom = zoom - 1
        If zoom < 1 Then
            zoom = 1
        End If
    End Sub
    ''' <summary>
    ''' PanRight lowers horz, which shifts the drawing left on screen. Offsets step by 100 pixels
    ''' and are clamped to ±2000.
    ''' </summary>
    Private Sub PanRight()
        horz = horz - 100
        If horz < -2000 Then
            horz = -2000
        End If
    End Sub
    Private Sub PanLeft()
        horz = horz + 100
        If horz > 2000 Then
            horz = 2000
        End If
    End Sub
    ''' <summary>
    ''' PanUp raises vert, which moves the drawing down on screen.
    ''' </summary>
    Private Sub PanUp()
        vert = vert + 100
        If vert > 2000 Then
            vert = 2000
        End If
    End Sub
    Private Sub PanDown()
        vert = vert - 100
        If vert < -2000 Then
            vert = -2000
        End If
    End Sub

    ''' <summary>
    ''' Steps by 15 degrees. Going right, 345 becomes 360, and only the next step (375) wraps to 0,
    ''' so 360 is a reachable value. Going left, 0 wraps to 345.
    ''' </summary>
    Private Sub RotateRight()
        rotate = rotate + 15
        If rotate > 360 Then
            rotate = 0
        End If
    End Sub
    Private Sub RotateLeft()
        rotate = rotate - 15
        If rotate < 0 Then
            rotate = 345
        End If
    End Sub

    Private Sub LVX_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVX.DoubleClick
        Dim z As ListView.SelectedListViewItemCollection
        Dim editform As frmEditValue
        Dim propName As String
        ' Wraps the list view's current selection; z(0) is the first selected row.
        z = New System.Windows.Forms.ListView.SelectedListViewItemCollection(LVX)
        editform = New frmEditValue()
        editform.setProperties(z(0).Text, z(0).SubItems(1).Text)
        editform.ShowDialog()
        ' An empty result is taken as no change, so a value cannot be set to an empty string
        ' through this dialog.
        propName = editform.getProperites()
        editform.Dispose()
        If Not propName = "" Then
            z(0).SubItems(1).Text = propName
            ' The row label is passed as the property key, matching the Select Case labels in
            ' UpdateNode.
            UpdateNode(z(0).Text, propName)
            PictureBox1.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Writes one value of the selected section (curLat) into its XML child, found with the same
    ''' positional layout as tvX_AfterSelect. An unknown label or no selected section writes
    ''' nothing.
    ''' </summary>
    Public Sub UpdateNode(ByVal _prop As String, ByVal _editValue As String)
        Dim i As Integer = 0
        Dim startAltNode, endLatNode, startSlopeNode, _
        endAltNode, endSlopeNode, midNode2 As XmlNode

        Dim freakBit2Node, freakBit3Node, midNode As XmlNode
        Dim startLatNode As XmlNode
        Dim tmpxNode As XmlNode
        tmpxNode = xmlNode.FirstChild

        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = curLat Then
                    startLatNode = tmpxNode.FirstChild
                    startAltNode = startLatNode.NextSibling
                    startSlopeNode = startAltNode.NextSibling
                    endLatNode = startSlopeNode.NextSibling
                    endAltNode = endLatNode.NextSibling
                    endSlopeNode = endAltNode.NextSibling
                    freakBit2Node = endSlopeNode.NextSibling
                    midNode = freakBit2Node.NextSibling
                    freakBit3Node = midNode.NextSibling
                    midNode2 = freakBit2Node.NextSibling
                    Select Case _prop
                        Case "Start Lat:"
                            CenteLine.SetValue(startLatNode, _editValue)
                        Case "End Lat:"
                            CenteLine.SetValue(endLatNode, _editValue)
                        Case "Start Alt:"
                            CenteLine.SetValue(startAltNode, _editValue)
                        Case "End Alt:"
                            CenteLine.SetValue(endAltNode, _editValue)
                        Case "Start Slope:"
                            CenteLine.SetValue(startSlopeNode, _editValue)
                        Case "End Slope:"
                            CenteLine.SetValue(endSlopeNode, _editValue)
                        Case "Freak Bit 2:"
                            CenteLine.SetValue(freakBit2Node, _editValue)
                        Case "Freak Bit 3:"
                            CenteLine.SetValue(freakBit3Node, _editValue)
                    End Select
                    Exit Do
                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop

    End Sub
    ''' <summary>
    ''' Shows bank angles from the lateral and height differences between the selected section and
    ''' the next one. For example, start lats 0 and 10 with start alts 0 and 10 give Atan(10/10),
    ''' which is 45 degrees. Both differences are absolute, so the angle is always between 0 and 90
    ''' whatever the direction.
    ''' </summary>
    Public Sub SetBankPanels()

        Dim angle As Double
        Dim xe, xs, ys, ye As Double

        xs = getXValue(curLat, "Start Lat:")
        ' For the last section there is no next one, so getXValue returns Nothing, which converts
        ' to 0. The difference is then taken against zero.
        xe = getXValue(curLat + 1, "Start Lat:")
        ys = getXValue(curLat, "Start Alt:")
        ye = getXValue(curLat + 1, "Start Alt:")
        xs = Math.Abs(xs - xe)
        ys = Math.Abs(ys - ye)
        If Not xs = 0 Then
            angle = CenteLine.Degrees(Math.Atan(ys / xs))
        Else
            ' Equal lateral positions would divide by zero. The string is converted to the Double
            ' 0.
            angle = "0"
        End If
        SbStartBank.Text = "Start Bank: " & angle

        xs = getXValue(curLat, "End Lat:")
        xe = getXValue(curLat + 1, "End Lat:")
        ys = getXValue(curLat, "End Alt:")
        ye = getXValue(curLat + 1, "End Alt:")
        xs = Math.Abs(xs - xe)
        ys = Math.Abs(ys - ye)
        If Not xs = 0 Then
            angle = CenteLine.Degrees(Math.Atan(ys / xs))
        Else
            angle = "0"
        End If
        sbEndBank.Text = "End Bank: " & angle

    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object. The result is the matching value, or
    ''' Nothing when the section number is not found or the label is not one of the six lat, alt or
    ''' slope labels.
    ''' </summary>
    Public Function getXValue(ByVal _section As Integer, ByVal _prop As String)
        Dim i As Integer = 0
        Dim startLatNode As XmlNode
        Dim startAltNode, endLatNode, startSlopeNode As XmlNode
        Dim endAltNode, endSlopeNode As XmlNode
        Dim tmpxNode As XmlNode
        tmpxNode = xmlNode.FirstChild

        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = _section Then
                    startLatNode = tmpxNode.FirstChild
                    startAltNode = startLatNode.NextSibling
                    startSlopeNode = startAltNode.NextSibling
                    endLatNode = startSlopeNode.NextSibling
                    endAltNode = endLatNode.NextSibling
                    endSlopeNode = endAltNode.NextSibling
                    Select Case _prop
                        Case "Start Lat:"
                            Return CenteLine.GetValue(startLatNode)
                        Case "End Lat:"
                            Return CenteLine.GetValue(endLatNode)
                        Case "Start Alt:"
                            Return CenteLine.GetValue(startAltNode)
                        Case "End Alt:"
                            Return CenteLine.GetValue(endAltNode)
                        Case "Start Slope:"
                            Return CenteLine.GetValue(startSlopeNode)
                        Case "End Slope:"
                            Return CenteLine.GetValue(endSlopeNode)
                    End Select

                    Exit Do

                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
    End Function

    ''' <summary>
    ''' Same lookup as getXValue but in the previous segment's XML, by section number. Values pair
    ''' up only when both segments list their sections in corresponding order.
    ''' </summary>
    Public Function getPrevXValue(ByVal _section As Integer, ByVal _prop As String)
        Dim i As Integer = 0
        Dim startLatNode As XmlNode
        Dim startAltNode, endLatNode, startSlopeNode As XmlNode
        Dim endAltNode, endSlopeNode As XmlNode
        Dim tmpxNode As XmlNode
        tmpxNode = prevSeg.GetXMLNode().FirstChild

        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = _section Then
                    startLatNode = tmpxNode.FirstChild
                    startAltNode = startLatNode.NextSibling
                    startSlopeNode = startAltNode.NextSibling
                    endLatNode = startSlopeNode.NextSibling
                    endAltNode = endLatNode.NextSibling
                    endSlopeNode = endAltNode.NextSibling
                    Select Case _prop
                        Case "Start Lat:"
                            Return CenteLine.GetValue(startLatNode)
                        Case "End Lat:"
                            Return CenteLine.GetValue(endLatNode)
                        Case "Start Alt:"
                            Return CenteLine.GetValue(startAltNode)
                        Case "End Alt:"
                            Return CenteLine.GetValue(endAltNode)
                        Case "Start Slope:"
                            Return CenteLine.GetValue(startSlopeNode)
                        Case "End Slope:"
                            Return CenteLine.GetValue(endSlopeNode)
                    End Select

                    Exit Do

                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
    End Function

    ''' <summary>
    ''' Same lookup in the following segment's XML, used by the link-after button.
    ''' </summary>
    Public Function getAftXValue(ByVal _section As Integer, ByVal _prop As String)
        Dim i As Integer = 0
        Dim startLatNode As XmlNode
        Dim startAltNode, endLatNode, startSlopeNode As XmlNode
        Dim endAltNode, endSlopeNode As XmlNode
        Dim tmpxNode As XmlNode
        tmpxNode = aftSeg.GetXMLNode().FirstChild

        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = _section Then
                    startLatNode = tmpxNode.FirstChild
                    startAltNode = startLatNode.NextSibling
                    startSlopeNode = startAltNode.NextSibling
                    endLatNode = startSlopeNode.NextSibling
                    endAltNode = endLatNode.NextSibling
                    endSlopeNode = endAltNode.NextSibling
                    Select Case _prop
                        Case "Start Lat:"
                            Return CenteLine.GetValue(startLatNode)
                        Case "End Lat:"
                            Return CenteLine.GetValue(endLatNode)
                        Case "Start Alt:"
                            Return CenteLine.GetValue(startAltNode)
                        Case "End Alt:"
                            Return CenteLine.GetValue(endAltNode)
                        Case "Start Slope:"
                            Return CenteLine.GetValue(startSlopeNode)
                        Case "End Slope:"
                            Return CenteLine.GetValue(endSlopeNode)
                    End Select

                    Exit Do

                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
    End Function

    ''' <summary>
    ''' Duplicates the selected section and inserts the copy right after it. The copy becomes
    ''' section curLat + 1 and later sections move up by one. With nothing selected, no node is
    ''' found and nothing changes.
    ''' </summary>
    Private Sub bnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAdd.Click

        ' A local counter that hides the segcount field within this handler.
        Dim segcount As Integer
        Dim tmpxNode As XmlNode
        Dim newNode As XmlNode

        tmpxNode = xmlNode.FirstChild
        segcount = 0
        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (segcount + 1) = curLat Then
                    ' Clone copies the descriptor together with its children, so the new section
                    ' starts with identical values.
                    newNode = tmpxNode.Clone
                    Exit Do
                End If
                segcount = segcount + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop

        If Not (IsNothing(newNode)) And Not (IsNothing(tmpxNode)) Then
            tmpxNode.ParentNode.InsertAfter(newNode, tmpxNode)
            ' Rebuilding the tree also clears the list view. curLat still holds the original
            ' section number.
            LoadTreeView()
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected section. The sections after it move down one number, so curLat now
    ''' names the following section until another is chosen.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click

        Dim segcount As Integer
        Dim tmpxNode As XmlNode

        tmpxNode = xmlNode.FirstChild
        segcount = 0
        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (segcount + 1) = curLat Then
                    Exit Do
                End If
                segcount = segcount + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
        If Not (IsNothing(tmpxNode)) Then
            tmpxNode.ParentNode.RemoveChild(tmpxNode)
            LoadTreeView()
        End If
    End Sub

    ''' <summary>
    ''' Joins the selected section to the previous segment. The previous segment's end lat, alt and
    ''' slope for the same section number become this section's start values, updated in the XML and
    ''' in list rows 0, 2 and 4 together. The guard requires a selection, a filled list and a
    ''' matching section in the previous segment.
    ''' </summary>
    Private Sub bnLnkPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLnkPrev.Click
        Dim s As String
        If curLat > 0 AndAlso LVX.Items.Count > 0 AndAlso getPrevXValue(curLat, "End Lat:") IsNot Nothing Then
            s = getPrevXValue(curLat, "End Lat:")
            UpdateNode("Start Lat:", s)
            LVX.Items(0).SubItems(1).Text = s
            s = getPrevXValue(curLat, "End Alt:")
            UpdateNode("Start Alt:", s)
            LVX.Items(2).SubItems(1).Text = s
            s = getPrevXValue(curLat, "End Slope:")
            UpdateNode("Start Slope:", s)
            LVX.Items(4).SubItems(1).Text = s
            PictureBox1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the link-previous button: the following segment's start values become this
    ''' section's end values, shown in rows 1, 3 and 5.
    ''' </summary>
    Private Sub bnLinkAft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLinkAft.Click
        Dim s As String
        If curLat > 0 AndAlso LVX.Items.Count > 0 AndAlso getAftXValue(curLat, "Start Lat:") IsNot Nothing Then
            s = getAftXValue(curLat, "Start Lat:")
            UpdateNode("End Lat:", s)
            LVX.Items(1).SubItems(1).Text = s
            s = getAftXValue(curLat, "Start Alt:")
            UpdateNode("End Alt:", s)
            LVX.Items(3).SubItems(1).Text = s
            s = getAftXValue(curLat, "Start Slope:")
            UpdateNode("End Slope:", s)
            LVX.Items(5).SubItems(1).Text = s
            PictureBox1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Appends the previous segment's and then the following segment's same-numbered section as
    ''' extra columns on the eight list rows. It adds subitems rather than replacing them, so it
    ''' relies on the list having just been rebuilt with one value column.
    ''' </summary>
    Public Sub setPrevAft()
        Dim sa, ea, es As Double
        Dim fb2, fb3 As String
        Dim prevNode As XmlNode
        prevNode = prevSeg.GetXMLNode()
        Dim s, e, sl As Double
        Dim i As Integer
        Dim sAltNode, eLatNode, sSlopeNode As XmlNode
        Dim eAltNode, sLatNode, eSlopeNode As XmlNode
        Dim fbt2Node, fbt3Node, midNode, nextNode As XmlNode

        Dim tmpxNode As XmlNode
        tmpxNode = prevNode.FirstChild
        i = 0
        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = curLat Then
                    sLatNode = tmpxNode.FirstChild
                    sAltNode = sLatNode.NextSibling
                    sSlopeNode = sAltNode.NextSibling
                    eLatNode = sSlopeNode.NextSibling
                    eAltNode = eLatNode.NextSibling
                    eSlopeNode = eAltNode.NextSibling
                    fbt2Node = eSlopeNode.NextSibling
                    midNode = fbt2Node.NextSibling
                    fbt3Node = midNode.NextSibling
                    nextNode = fbt2Node.NextSibling
                    s = CenteLine.GetValue(sLatNode)
                    ' Whatever the variable names suggest, each value lands in the row whose label
                    ' matches it: start lat, end lat, start alt, end alt, start slope, end slope.
                    sa = CenteLine.GetValue(eLatNode)
                    e = CenteLine.GetValue(sAltNode)
                    ea = CenteLine.GetValue(eAltNode)
                    sl = CenteLine.GetValue(sSlopeNode)
                    es = CenteLine.GetValue(eSlopeNode)
                    fb2 = CenteLine.GetValue(fbt2Node)
                    fb3 = CenteLine.GetValue(fbt3Node)
                    LVX.BeginUpdate()
                    LVX.Items(0).SubItems.Add(CStr(s))
                    LVX.Items(1).SubItems.Add(CStr(sa))
                    LVX.Items(2).SubItems.Add(CStr(e))
                    LVX.Items(3).SubItems.Add(CStr(ea))
                    LVX.Items(4).SubItems.Add(CStr(sl))
                    LVX.Items(5).SubItems.Add(CStr(es))
                    LVX.Items(6).SubItems.Add(fb2)
                    LVX.Items(7).SubItems.Add(fb3)
                    LVX.EndUpdate()
                    Exit Do
                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop

        ' The curLat check avoids indexing rows when no section was selected, since the list may
        ' then be empty.
        If tmpxNode Is Nothing AndAlso curLat > 0 Then
            ' The previous segment lacks this section, so its column is left blank.
            For i = 0 To 7
                LVX.Items(i).SubItems.Add("")
            Next i
        End If
        i = 0
        ' prevNode is reused here for the following segment. If that segment lacks the section, no
        ' column is added, unlike the blank column added for the previous segment.
        prevNode = aftSeg.GetXMLNode()
        tmpxNode = prevNode.FirstChild
        Do Until tmpxNode Is Nothing
            If tmpxNode.Name = "X_SectionDescriptor" Then
                If (i + 1) = curLat Then
                    sLatNode = tmpxNode.FirstChild
                    sAltNode = sLatNode.NextSibling
                    sSlopeNode = sAltNode.NextSibling
                    eLatNode = sSlopeNode.NextSibling
                    eAltNode = eLatNode.NextSibling
                    eSlopeNode = eAltNode.NextSibling
                    fbt2Node = eSlopeNode.NextSibling
                    midNode = fbt2Node.NextSibling
                    fbt3Node = midNode.NextSibling
                    nextNode = fbt2Node.NextSibling
                    s = CenteLine.GetValue(sLatNode)
                    sa = CenteLine.GetValue(eLatNode)
                    e = CenteLine.GetValue(sAltNode)
                    ea = CenteLine.GetValue(eAltNode)
                    sl = CenteLine.GetValue(sSlopeNode)
                    es = CenteLine.GetValue(eSlopeNode)
                    fb2 = CenteLine.GetValue(fbt2Node)
                    fb3 = CenteLine.GetValue(fbt3Node)
                    LVX.BeginUpdate()
                    LVX.Items(0).SubItems.Add(CStr(s))
                    LVX.Items(1).SubItems.Add(CStr(sa))
                    LVX.Items(2).SubItems.Add(CStr(e))
                    LVX.Items(3).SubItems.Add(CStr(ea))
                    LVX.Items(4).SubItems.Add(CStr(sl))
                    LVX.Items(5).SubItems.Add(CStr(es))
                    LVX.Items(6).SubItems.Add(fb2)
                    LVX.Items(7).SubItems.Add(fb3)
                    LVX.EndUpdate()
                    Exit Do
                End If
                i = i + 1
            End If
            tmpxNode = tmpxNode.NextSibling
        Loop
    End Sub

    ''' <summary>
    ''' Stretches the picture box to the form width minus 48 and down to the top of the status bar.
    ''' At width 952 both branches give 904.
    ''' </summary>
    Private Sub frmXSectionEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Width = 952 Then
            PictureBox1.Width = 904
            PictureBox1.Height = StatusBar1.Top - PictureBox1.Top
        Else
            PictureBox1.Width = Me.Width - 48
            PictureBox1.Height = StatusBar1.Top - PictureBox1.Top
        End If
    End Sub

    Private Sub bnSegUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegUp.Click
        'Select the next segment
        curseg = curseg + 1
        ' Wraps past the last segment back to 1, then recomputes both neighbours the same way as
        ' on load.
        If curseg > segcount Then
            curseg = 1
        End If
        segment = segments(curseg)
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
        xmlNode = segment.GetXMLNode()
        ' curLat is kept, so the same section number stays current in the new segment. The list
        ' stays empty until a tree node is picked.
        LoadTreeView()
        PictureBox1.Invalidate()
    End Sub

    Private Sub bnSegDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegDn.Click
        'Select the previous segment
        curseg = curseg - 1
        ' Wraps below 1 to the last segment.
        If curseg < 1 Then
            curseg = segcount
        End If
        segment = segments(curseg)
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
        xmlNode = segment.GetXMLNode()
        LoadTreeView()
        PictureBox1.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' One wheel notch is a Delta of 120, so each notch changes zoom by 1. The Double result is
        ' rounded when stored in the Integer field, then clamped to 1 to 15 as in ZoomUp and
        ' ZoomDown.
        zoom = zoom + (e.Delta / 120)
        If zoom > 15 Then
            zoom = 15
        End If
        If zoom < 1 Then
            zoom = 1
        End If
        PictureBox1.Invalidate()
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Focus()
    End Sub

    Public Sub SetProp(ByVal f As CL4Mainform)
        mainform = f
    End Sub

    ''' <summary>
    ''' Each navigation override from the base form changes one view field through its clamped
    ''' helper and then repaints.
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
    ''' Saves through the base form, then reports through the main form, which must have been passed
    ''' in by SetProp first.
    ''' </summary>
    Public Overrides Sub OnSave()
        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName & " saved.")

    End Sub
End Class
