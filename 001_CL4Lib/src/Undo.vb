''' <summary>
''' TSO reads one transform entry from an XML node: six numeric children give translation and
''' rotation, and the seventh child holds the model filename one level deeper. Save writes the
''' fields back in the same order. The entry also fills a TreeView and a ListView, takes edits keyed
''' by the ListView row labels, and draws itself either as a bounds box read from the model's binary
''' file or through a TDObject. Undo keeps a ring of numbered temporary XML files. Push rebuilds the
''' document's detail, TSO and segment sections from the in-memory objects and saves them; Pop
''' reloads the newest file, rebuilds those arrays for the Get methods, and steps back one slot.
''' </summary>
Public Class TSO
#Region " TS0 "

    ''' <summary>
    ''' The node both read by the constructor and written by Save; both walk its children in the
    ''' same fixed order.
    ''' </summary>
    Private xmlNode As Xml.XmlNode
    ''' <summary>
    ''' GetValue returns the node text as an Object, so assigning it to these Doubles converts it
    ''' implicitly, and non-numeric text raises a cast exception in the constructor.
    ''' </summary>
    Private xtrans, ytrans, ztrans, xrot, yrot, zrot As Double
    Private filename, shared1, unk_1 As String

    ''' <summary>
    ''' Model-space extents filled by GetBoundsBox; boundsKnown only becomes True when at least one
    ''' vertex was read.
    ''' </summary>
    Private xmin, xmax, ymin, ymax As Double
    Private boundsKnown As Boolean = False

    ''' <summary>
    ''' Created lazily by DrawTS0 the first time the model is drawn without a bounds box, then
    ''' reused.
    ''' </summary>
    Public TDObject As TDObject = Nothing

    ''' <summary>
    ''' Child order is xtrans, ytrans, ztrans, zrot, yrot, xrot, then the filename holder; each
    ''' value is the text of that child's first child, so a missing child raises a
    ''' NullReferenceException here.
    ''' </summary>
    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim ttNode As Xml.XmlNode = xmlNode.FirstChild

        xtrans = GetValue(ttNode) : ttNode = ttNode.NextSibling
        ytrans = GetValue(ttNode) : ttNode = ttNode.NextSibling
        ztrans = GetValue(ttNode) : ttNode = ttNode.NextSibling
        zrot = GetValue(ttNode) : ttNode = ttNode.NextSibling
        yrot = GetValue(ttNode) : ttNode = ttNode.NextSibling
        xrot = GetValue(ttNode) : ttNode = ttNode.NextSibling

        ' The seventh child does not hold the filename text directly; its first child does, so the
        ' walk goes one level down.
        ttNode = ttNode.FirstChild
        filename = GetValue(ttNode)

    End Sub

    ''' <summary>
    ''' SetValue takes a String, so each Double is converted to text with the current culture's
    ''' formatting before being written.
    ''' </summary>
    Public Sub Save()
        Dim ttNode As Xml.XmlNode = xmlNode.FirstChild

        SetValue(ttNode, xtrans) : ttNode = ttNode.NextSibling
        SetValue(ttNode, ytrans) : ttNode = ttNode.NextSibling
        SetValue(ttNode, ztrans) : ttNode = ttNode.NextSibling
        SetValue(ttNode, zrot) : ttNode = ttNode.NextSibling
        SetValue(ttNode, yrot) : ttNode = ttNode.NextSibling
        SetValue(ttNode, xrot) : ttNode = ttNode.NextSibling

        ttNode = ttNode.FirstChild
        SetValue(ttNode, filename)
    End Sub

    Private Function GetValue(ByVal node As Xml.XmlNode)
        Dim firstNode As Xml.XmlNode = node.FirstChild
        Return firstNode.Value
    End Function

    Private Sub SetValue(ByVal node As Xml.XmlNode, ByVal _val As String)
        Dim firstNode As Xml.XmlNode = node.FirstChild
        firstNode.Value = _val
    End Sub
    ''' <summary>
    ''' 999999.99 marks "no argument": getTransX() only reads, while getTransX(5) stores 5 and
    ''' returns it; the other getters below follow the same rule.
    ''' </summary>
    Public Function getTransX(Optional ByVal _xtrans As Double = 999999.99)
        If _xtrans <> 999999.99 Then xtrans = _xtrans
        Return xtrans
    End Function
    Public Function getTransY(Optional ByVal _ytrans As Double = 999999.99)
        If _ytrans <> 999999.99 Then ytrans = _ytrans
        Return ytrans
    End Function
    Public Function getTransZ(Optional ByVal _ztrans As Double = 999999.99)
        If _ztrans <> 999999.99 Then ztrans = _ztrans
        Return ztrans
    End Function
    Public Function getRotX(Optional ByVal _xrot As Double = 999999.99)
        If _xrot <> 999999.99 Then xrot = _xrot
        Return xrot
    End Function
    Public Function getRotY(Optional ByVal _yrot As Double = 999999.99)
        If _yrot <> 999999.99 Then yrot = _yrot
        Return yrot
    End Function
    Public Function getRotZ(Optional ByVal _zrot As Double = 999999.99)
        If _zrot <> 999999.99 Then zrot = _zrot
        Return zrot
    End Function
    ''' <summary>
    ''' An empty string means read only, so getFileName("") returns the stored name unchanged.
    ''' </summary>
    Public Function getFileName(Optional ByVal _filename As String = "")
        If _filename <> "" Then filename = _filename
        Return filename
    End Function

#Region " LV & TV Interface "

    Public Function GetXMLNode() As Xml.XmlNode
        Return xmlNode
    End Function

    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _tsoCount As Integer)
        ' Load The TSO Treeview
        Dim newNode As New TreeNode("TS0 " & _tsoCount)
        _parent.Nodes.Add(newNode)
        newNode.Tag = Me                'Must keep a reference to our source object
    End Sub

    ''' <summary>
    ''' Rows are addressed by fixed indices 0 to 6, so the ListView must be empty on entry; the row
    ''' labels are the keys UpdateProp and SetHint switch on.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView, Optional ByVal _Degrees As Boolean = False)
        _lv.Items.Add("X")
        _lv.Items.Item(0).SubItems.Add(xtrans)

        _lv.Items.Add("Y")
        _lv.Items.Item(1).SubItems.Add(ytrans)

        _lv.Items.Add("Z")
        _lv.Items.Item(2).SubItems.Add(ztrans)

        _lv.Items.Add("X Rotation")
        _lv.Items.Item(3).SubItems.Add(local_degrees(xrot, _Degrees))

        _lv.Items.Add("Y Rotation")
        _lv.Items.Item(4).SubItems.Add(local_degrees(yrot, _Degrees))

        _lv.Items.Add("Z Rotation")
        _lv.Items.Item(5).SubItems.Add(local_degrees(zrot, _Degrees))

        _lv.Items.Add("Filename")
        _lv.Items.Item(6).SubItems.Add(filename)

    End Sub

    ''' <summary>
    ''' Display path: with _degrees set the stored rotation goes through CenteLine.Degrees;
    ''' convert_degrees is the matching edit path through CenteLine.Radians, so a value shown and
    ''' edited in the same mode returns to the stored unit.
    ''' </summary>
    Private Function local_degrees(ByVal _value As Double, ByVal _degrees As Boolean)
        If _degrees = True Then Return CenteLine.Degrees(_value)
        Return _value

    End Function
    Private Function convert_degrees(ByVal _value As Double, ByVal _degrees As Boolean)
        If _degrees = True Then Return CenteLine.Radians(_value)
        Return _value

    End Function
    ''' <summary>
    ''' _editValue is converted implicitly; non-numeric text for a number field raises a cast
    ''' exception, which is reported by the message box and leaves that field unchanged. An unknown
    ''' label changes nothing.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String, Optional ByVal _degrees As Boolean = False)
        Try
            Select Case _prop
                Case "X"
                    xtrans = _editValue
                Case "Y"
                    ytrans = _editValue
                Case "Z"
                    ztrans = _editValue
                Case "X Rotation"
                    xrot = convert_degrees(_editValue, _degrees)
                Case "Y Rotation"
                    yrot = convert_degrees(_editValue, _degrees)
                Case "Z Rotation"
                    zrot = convert_degrees(_editValue, _degrees)
                Case "Filename"
                    filename = _editValue
            End Select
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Unknown labels return an empty string.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        Dim phint As String
        phint = ""
        Select Case _prop
            Case "X", "Y", "Z"
                phint = "Distance from Origin; in 3D terms know as translation."
            Case "X Rotation", "Y Rotation", "Z Rotation"
                phint = "Rotation around the specified axis."
            Case "Filename"
                phint = "Filename of the 3do object."
        End Select
        Return phint
    End Function

    ''' <summary>
    ''' Every pen, brush, font and matrix is created per call and disposed in the Finally block,
    ''' even when drawing throws.
    ''' </summary>
    Public Sub DrawTS0(ByVal _myGraphics As Graphics, ByVal _tsonum As Integer, Optional ByVal _curTSO As Boolean = False, Optional ByVal _boundsbox As Boolean = True)

        Dim myPen As New Pen(Color.Red)
        Dim currentpen As Pen : Dim boxPen As New Pen(Color.SteelBlue)

        Dim boxFont As New Font("Times New Roman", 8) : Dim currentfont As Font
        Dim boxFontRect As New Rectangle(0, 0, 50, 25), boxFontBrush As New System.Drawing.Drawing2D.LinearGradientBrush(boxFontRect, Color.SteelBlue, Color.SteelBlue, Drawing2D.LinearGradientMode.Horizontal) : Dim currentfontbrush As Brush
        Dim highlightfontbrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(boxFontRect, Color.Red, Color.Red, Drawing2D.LinearGradientMode.Horizontal)

        ' In a single-line If, both statements after Then belong to the Then branch and both after
        ' Else belong to the Else branch.
        If _curTSO = True Then currentpen = myPen : currentfontbrush = highlightfontbrush Else currentpen = boxPen : currentfontbrush = boxFontBrush

        ' The container saves the graphics state, so the transform set below is undone at
        ' EndContainer and does not carry into the next TSO drawn.
        Dim mycontainer As System.Drawing.Drawing2D.GraphicsContainer = _myGraphics.BeginContainer
        Dim rotTransMatrix As New System.Drawing.Drawing2D.Matrix
        ' Rotation is appended before translation, so the shape turns about its own origin and is
        ' then moved; y is negated because screen y grows downward, so xtrans 10 and ytrans 5 put
        ' the origin at (10, -5). Only zrot is used here.
        rotTransMatrix.Rotate(CenteLine.Degrees(-zrot), Drawing2D.MatrixOrder.Append)
        rotTransMatrix.Translate(xtrans, -ytrans, Drawing2D.MatrixOrder.Append)
        _myGraphics.Transform = rotTransMatrix

        Try
        If _boundsbox = True Then

            GetBoundsBox()
            ' The box is drawn once the model's bounds have been read; until then the small
            ' cross is drawn instead.
            If boundsKnown Then
                _myGraphics.DrawLine(currentpen, CSng(xmin), CSng(ymin), CSng(xmax), CSng(ymin))
                _myGraphics.DrawLine(currentpen, CSng(xmax), CSng(ymin), CSng(xmax), CSng(ymax))
                _myGraphics.DrawLine(currentpen, CSng(xmax), CSng(ymax), CSng(xmin), CSng(ymax))
                _myGraphics.DrawLine(currentpen, CSng(xmin), CSng(ymax), CSng(xmin), CSng(ymin))
            Else
                _myGraphics.DrawLine(currentpen, -2, 0, 2, 0)
                _myGraphics.DrawLine(currentpen, 0, -2, 0, 2)
            End If
        Else
            ' The TDObject is built from filename only once; its scale is reset to 1 on every
            ' draw.
            If TDObject Is Nothing Then
                TDObject = New TDObject
                TDObject.Initialize(filename)
            End If
            TDObject.scale = 1
            TDObject.drawOH(_myGraphics, currentpen)
        End If

        ' The "(n)" label is drawn in the transformed space, so it rotates and moves with the
        ' object.
        _myGraphics.DrawString("(" & _tsonum & ")", boxFont, currentfontbrush, -10, 5)
        Finally
            _myGraphics.EndContainer(mycontainer)
            myPen.Dispose() : boxPen.Dispose() : boxFont.Dispose()
            boxFontBrush.Dispose() : highlightfontbrush.Dispose() : rotTransMatrix.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the model file named by filename inside CenteLine.getTrackDir() and takes x and y
    ''' extents from its vertex lists.
    ''' </summary>
    Public Sub GetBoundsBox()

        ' While the bounds are not yet known, the file is read again on every call.
        If boundsKnown Then Exit Sub

        Dim trackDir As String = CenteLine.getTrackDir()

        If IO.File.Exists(trackDir & "\" & filename) Then

            Dim fs As IO.FileStream = IO.File.OpenRead(trackDir & "\" & filename)
            Dim br As New IO.BinaryReader(fs)
            Try

            Dim headernums() As Byte

            ' Scans one byte at a time for the marker pair; if it never appears, ReadByte reaches
            ' the end of the stream and throws EndOfStreamException out of this method.
            Do
                Dim nextByte As Byte = br.ReadByte
                If nextByte = 80 And br.PeekChar() = 108 Then
                    'If this is the header, save it
                    headernums = br.ReadBytes(41)
                    Exit Do
                End If
            Loop
            ' Layout after the header: vertex count, an Int32, all x doubles, an Int32, all y
            ' doubles, an Int32, all z doubles, an Int32. The z values are read only to move past
            ' them.
            Dim numvertices As Integer = br.ReadInt32()
            Dim datafilefooter As Integer = br.ReadInt32()
            Dim curvertex As Double
            ' Starting each extreme at the opposite limit lets the first vertex set both; x values
            ' 3, -1, 4 give xmin -1 and xmax 4.
            xmin = Double.MaxValue : xmax = Double.MinValue : ymin = Double.MaxValue : ymax = Double.MinValue

            For rloop = 1 To numvertices
                curvertex = br.ReadDouble() ' x axis
                If curvertex < xmin Then xmin = curvertex
                If curvertex > xmax Then xmax = curvertex
            Next rloop
            datafilefooter = br.ReadInt32()
            For rloop = 1 To numvertices
                curvertex = br.ReadDouble() ' y axis
                If curvertex < ymin Then ymin = curvertex
                If curvertex > ymax Then ymax = curvertex
            Next rloop
            datafilefooter = br.ReadInt32()
            For rloop = 1 To numvertices
                curvertex = br.ReadDouble() ' z axis
            Next rloop
            datafilefooter = br.ReadInt32()
            ' With zero vertices the extremes stay at their starting limits and boundsKnown stays
            ' False, so DrawTS0 draws the cross.
            boundsKnown = numvertices > 0
            Finally
                ' Closing the BinaryReader also closes the FileStream beneath it.
                br.Close()
            End Try
        End If

    End Sub

#End Region

End Class

''' <summary>
''' Ring buffer of undo snapshots with slots 1 to maxStack; slot 0 is never used.
''' </summary>
Public Class Undo

    ''' <summary>
    ''' Slot of the newest snapshot; 0 before the first Push.
    ''' </summary>
    Private StackCount As Integer = 0
    Private maxStack As Integer

    ''' <summary>
    ''' Temp file path per slot; cursegArr and curTsoArr keep the selection saved with the same
    ''' slot.
    ''' </summary>
    Private files() As String

    Private cursegArr() As Integer
    Private curTsoArr() As Integer

    ' Temp file vars
    Private tmpFile As IO.File
    Private tmpStream As IO.FileStream
    Private tmpFileName As String

    ' Data from the xml document
    Private segments() As Segment
    Private segcount, curseg, tsoCount As Integer
    Private tsos() As TSO, curTSO As Integer

    Private tsds() As TSD
    Private tsdcount As Integer

    'XML Document loading stuff
    Private xmldocument As Xml.XmlDocument
    Private bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter

    ' Constants
    Private Const tmpFilePrefix As String = "Elmeviktmp"
    Private filepath As String

    ''' <summary>
    ''' ReDim bounds are inclusive, so each array gets maxStack + 1 entries and slots 1 to maxStack
    ''' are valid.
    ''' </summary>
    Public Sub New(ByVal _maxStack As Integer, ByVal _filepath As String)
        maxStack = _maxStack
        filepath = _filepath

        ReDim files(maxStack)
        ReDim cursegArr(maxStack)
        ReDim curTsoArr(maxStack)

    End Sub

    ' Could use some optimization, but seaches can handle it for arrays under 101

    Public Sub Push(ByVal _xmlDocument As Xml.XmlDocument, ByVal _segments() As Segment, ByVal _segcount As Integer, ByVal _curSeg As Integer, ByVal _tsoCount As Integer, ByVal _tsos() As TSO, ByVal _curTSO As Integer, ByVal _tsds() As TSD, ByVal _tsdCount As Integer)
        Try
            ' With maxStack 3, pushes land in slots 1, 2, 3, 1, so the fourth overwrites the
            ' oldest file.
            StackCount += 1
            If StackCount > maxStack Then
                StackCount = 1
            End If

            ' Saving the xml document here
            tmpFileName = filepath & "\" & tmpFilePrefix & StackCount.ToString & ".tmp"
            files(StackCount) = tmpFileName

            cursegArr(StackCount) = _curSeg
            curTsoArr(StackCount) = _curTSO

            ' Kill previous versions (or uh... any tmp file)
            If IO.File.Exists(tmpFileName) Then
                IO.File.Delete(tmpFileName)
            End If

            Dim trackDetails As Xml.XmlNode : Dim trackDetailsChild As Xml.XmlNode
            Dim tsoRef As Xml.XmlNode : Dim tsoRefChild As Xml.XmlNode
            Dim segsRef As Xml.XmlNode
            Dim loop1Ref As Xml.XmlNode : Dim loop1RefChild As Xml.XmlNode

            ' Expects the root's first child to hold sections named TrackDetails and
            ' TSOReferences, with the segment list as its last child. The caller's document is
            ' changed in place before saving.
            Dim root As Xml.XmlNode = _xmlDocument.DocumentElement
            Dim tsrd As Xml.XmlNode = root.FirstChild
            loop1Ref = tsrd.FirstChild

            While Not loop1Ref Is Nothing
                If loop1Ref.Name = "TrackDetails" Then
                    trackDetails = loop1Ref.FirstChild
                    While Not trackDetails Is Nothing
                        loop1Ref.RemoveChild(trackDetails)
                        trackDetails = loop1Ref.FirstChild
                    End While

                    ' Save the Tdetail list
                    For x As Integer = 1 To _tsdCount
                        ' TSDs are read from index 0, while TSOs and segments below start at index
                        ' 1, matching how Pop fills them.
                        trackDetailsChild = CType(_tsds(x - 1).GetXmlNode, Xml.XmlNode)
                        loop1Ref.AppendChild(trackDetailsChild)
                    Next
                End If

                loop1Ref = loop1Ref.NextSibling
            End While

            loop1Ref = tsrd.FirstChild

            While Not loop1Ref Is Nothing
                If loop1Ref.Name = "TSOReferences" Then
                    tsoRef = loop1Ref.FirstChild
                    While Not tsoRef Is Nothing
                        loop1Ref.RemoveChild(tsoRef)
                        tsoRef = loop1Ref.FirstChild
                    End While

                    ' Save the TSORef list
                    For x As Integer = 1 To _tsoCount
                        tsoRefChild = _tsos(x).GetXMLNode
                        loop1Ref.AppendChild(tsoRefChild)
                    Next
                End If

                loop1Ref = loop1Ref.NextSibling
            End While

            ' The segment section is found by position, not name, and every child is removed; Pop
            ' later reads back only children named SegmentDescriptor.
            segsRef = tsrd.LastChild
            loop1RefChild = segsRef.FirstChild

            While Not loop1RefChild Is Nothing
                segsRef.RemoveChild(loop1RefChild)
                loop1RefChild = segsRef.FirstChild
            End While

            ' Save the segment list
            For x As Integer = 1 To _segcount
                loop1RefChild = _segments(x).GetXMLNode
                segsRef.AppendChild(loop1RefChild)
            Next

            _xmlDocument.Save(tmpFileName)
        Catch
            MsgBox("Error saving undo buffer")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the newest snapshot into the passed document and rebuilds every array; any failure
    ''' shows a message and returns False.
    ''' </summary>
    Public Function Pop(ByVal _xmlDocument As Xml.XmlDocument) As Boolean
        Try
            ' Loading the xml document here
            tmpFileName = files(StackCount)

            segcount = 0 : curseg = 0 : tsoCount = 0 : tsdcount = 0
            ' Capacities match the document's: TSOs fill tsos(1..2500) and segments fill
            ' segments(1..1501). One more raises an index error, which is caught as an undo
            ' failure. TSDs grow one at a time from index 0.
            ReDim tsds(0) : ReDim tsos(2500) : ReDim segments(1501)

            Dim trackDetails As Xml.XmlNode
            Dim tsoRef As Xml.XmlNode
            Dim segsRef As Xml.XmlNode
            Dim loop1Ref As Xml.XmlNode : Dim loop1RefChild As Xml.XmlNode

            xmldocument = _xmlDocument
            ' External references in the file are not resolved during Load.
            xmldocument.XmlResolver = Nothing
            xmldocument.Load(tmpFileName)
            Dim root As Xml.XmlNode = xmldocument.DocumentElement()
            Dim tsrd As Xml.XmlNode = root.FirstChild

            loop1Ref = tsrd.FirstChild
            While Not loop1Ref Is Nothing
                If loop1Ref.Name = "TrackDetails" Then
                    trackDetails = loop1Ref.FirstChild
                    While Not trackDetails Is Nothing
                        ' Growing by one per node keeps tsds exactly tsdcount long, at indices 0
                        ' to tsdcount - 1.
                        tsdcount += 1 : ReDim Preserve tsds(tsdcount - 1)
                        tsds(tsdcount - 1) = New TSD(trackDetails)
                        trackDetails = trackDetails.NextSibling
                    End While
                End If
                loop1Ref = loop1Ref.NextSibling
            End While

            loop1Ref = tsrd.FirstChild
            While Not loop1Ref Is Nothing
                If loop1Ref.Name = "TSOReferences" Then
                    tsoRef = loop1Ref.FirstChild
                    While Not tsoRef Is Nothing
                        ' Every child of TSOReferences becomes a TSO, whatever its name.
                        AddTSOs(tsoRef)
                        tsoRef = tsoRef.NextSibling
                    End While
                End If
                loop1Ref = loop1Ref.NextSibling
            End While

            segsRef = tsrd.LastChild
            loop1RefChild = segsRef.FirstChild

            While Not loop1RefChild Is Nothing
                If loop1RefChild.Name = "SegmentDescriptor" Then
                    AddSegments(loop1RefChild)
                End If
                loop1RefChild = loop1RefChild.NextSibling
            End While

            ' Restores the selection saved with this slot, clears the slot and steps back; with
            ' maxStack 3 and StackCount 1, the next Pop reads slot 3.
            curseg = cursegArr(StackCount)
            curTSO = curTsoArr(StackCount)
            files(StackCount) = Nothing
            StackCount -= 1
            If StackCount < 1 Then StackCount = maxStack
        Catch
            MsgBox("Error on Undo")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' tsos(0) stays empty; the first TSO goes to index 1.
    ''' </summary>
    Private Sub AddTSOs(ByVal xmlNode As Xml.XmlNode)
        tsoCount += 1
        tsos(tsoCount) = New TSO(xmlNode)
    End Sub

    Private Sub AddSegments(ByVal xmlNode As Xml.XmlNode)
        segcount += 1
        segments(segcount) = New Segment(xmlNode)
    End Sub

    ''' <summary>
    ''' The returned arrays are larger than their contents, so callers should bound loops with the
    ''' matching Get count values.
    ''' </summary>
    Public Function GetSegments() As Segment()
        Return segments
    End Function

    Public Function GetTSOs() As TSO()
        Return tsos
    End Function

    Public Function GetTSDs() As TSD()
        Return tsds
    End Function

    Public Function GetSegCount() As Integer
        Return segcount
    End Function

    Public Function GetTSOCount() As Integer
        Return tsoCount
    End Function

    Public Function GetTSDCount() As Integer
        Return tsdcount
    End Function

    Public Function GetCurSeg() As Integer
        Return curseg
    End Function

    Public Function GetCurTSo() As Integer
        Return curTSO
    End Function

    Public Function GetXMLDoc() As Xml.XmlDocument
        Return xmldocument
    End Function
End Class
