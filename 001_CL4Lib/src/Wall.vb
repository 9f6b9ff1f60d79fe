' Holds one wall record read from an XML element. The element's first sixteen children are
' fixed-position values, converted with CenteLine.GetValue into typed fields, and after them come
' any number of "subsection" elements, each wrapped as a SubSection. The constructor reads
' everything once. The getters and UpdateProp change only the fields, so nothing reaches the XML
' until Save writes the fields back in the same child order. LoadListView, UpdateProp and SetHint
' all use the same row labels as keys, and LoadTreeView adds a tree node tagged with this object
' so tree handlers can reach it.
Imports System.Windows.Forms

Public Class Wall

    Private Node As TreeNode
    ''' <summary>
    ''' Element this wall was built from; Save, Paste and Del work on it in place, and GetXmlNode
    ''' hands it out.
    ''' </summary>
    Private xmlNode As Xml.XmlNode
    Private startlat As Double
    Private endlat As Double
    Private unk_1 As Integer
    Private unk_2 As Integer
    Private start_height As Double
    Private end_height As Double
    Private start_width As Double
    Private end_width As Double
    Private unk_3 As Double
    Private unk_4 As Double
    Private unk_5 As Double
    Private wall_type As Integer
    ''' <summary>
    ''' Number of filled entries in subsections. After the constructor or Paste, the array has
    ''' exactly one more slot than this, and that last slot stays Nothing.
    ''' </summary>
    Private subsectioncount As Integer
    Private unk_6 As Integer
    Private unk_7 As Integer
    Private subsections() As SubSection

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        ' Children are read purely by position, so an element with fewer than sixteen leading
        ' children makes the walk reach Nothing and fail with an exception.
        Dim xmlWalker As Xml.XmlNode = xmlNode.FirstChild
        startlat = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        endlat = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_1 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_2 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        start_height = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        end_height = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        start_width = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        end_width = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_3 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_4 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_5 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        ' The twelfth child is skipped here, and Save also leaves it untouched.
        xmlWalker = xmlWalker.NextSibling
        wall_type = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        ' The fourteenth child is skipped on read because Save writes the subsection count there.
        ' The count is rebuilt below from the actual subsection elements instead of being taken
        ' from the file.
        xmlWalker = xmlWalker.NextSibling
        unk_6 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        unk_7 = CenteLine.GetValue(xmlWalker)
        xmlWalker = xmlWalker.NextSibling
        ' Starts with a one-slot array, and each subsection found grows it by one. With three
        ' subsections the array has slots 0 to 3, and slot 3 stays Nothing.
        subsectioncount = 0
        ReDim subsections(subsectioncount)
        ' Only elements named "subsection" are counted; any other sibling after the sixteenth
        ' child is passed over.
        Do While xmlWalker IsNot Nothing
            If xmlWalker.Name = "subsection" Then
                subsectioncount += 1
                ReDim Preserve subsections(subsectioncount)
                If xmlWalker IsNot Nothing Then
                    subsections(subsectioncount - 1) = New SubSection(xmlWalker, Me)
                End If
            End If
            xmlWalker = xmlWalker.NextSibling
        Loop
    End Sub

    ''' <summary>
    ''' Acts as both getter and setter: any argument other than the 9999999 sentinel overwrites the
    ''' count without resizing subsections, so the count and the array can then disagree.
    ''' </summary>
    Public Function getSubSectionCount(Optional ByVal _count As Double = 9999999) As Object
        If _count <> 9999999 Then
            subsectioncount = _count
        End If
        Return subsectioncount
    End Function

    ''' <summary>
    ''' Valid indexes run from 0 to count minus 1; index count returns the empty spare slot,
    ''' Nothing.
    ''' </summary>
    Public Function getsubsection(ByVal _subsection As Integer) As Object
        Return subsections(_subsection)
    End Function

    ''' <summary>
    ''' Getter and setter with the sentinel 999999.99: omit the argument to read, or pass a value to
    ''' set it and read it back. The sentinel value itself can never be stored this way, and results
    ''' come back boxed as Object.
    ''' </summary>
    Public Function getStartLat(Optional ByVal _startLat As Double = 999999.99) As Object
        If _startLat <> 999999.99 Then
            startlat = _startLat
        End If
        Return startlat
    End Function

    Public Function getEndLat(Optional ByVal _endLat As Double = 999999.99) As Object
        If _endLat <> 999999.99 Then
            endlat = _endLat
        End If
        Return endlat
    End Function

    ''' <summary>
    ''' Read-only getters for the fields whose meaning is not named. unk_1 is the field labelled
    ''' "Straight or Curved" in the list view and UpdateProp.
    ''' </summary>
    Public Function getUnk1() As Object
        Return unk_1
    End Function

    Public Function getUnk2() As Object
        Return unk_2
    End Function

    Public Function getUnk3() As Object
        Return unk_3
    End Function

    Public Function getUnk4() As Object
        Return unk_4
    End Function

    Public Function getUnk5() As Object
        Return unk_5
    End Function

    Public Function getUnk6() As Object
        Return unk_6
    End Function

    Public Function getUnk7() As Object
        Return unk_7
    End Function

    Public Function getStartWidth(Optional ByVal _width As Double = 999999.99) As Object
        If _width <> 999999.99 Then
            start_width = _width
        End If
        Return start_width
    End Function

    Public Function getEndWidth(Optional ByVal _width As Double = 999999.99) As Object
        If _width <> 999999.99 Then
            end_width = _width
        End If
        Return end_width
    End Function

    Public Function getStartHeight(Optional ByVal _height As Double = 999999.99) As Object
        If _height <> 999999.99 Then
            start_height = _height
        End If
        Return start_height
    End Function

    Public Function getEndHeight(Optional ByVal _height As Double = 999999.99) As Object
        If _height <> 999999.99 Then
            end_height = _height
        End If
        Return end_height
    End Function

    Public Function getWallType() As Object
        Return wall_type
    End Function

    ''' <summary>
    ''' Adds fourteen rows labelled with the keys that UpdateProp and SetHint expect, then fills
    ''' each row by fixed index. The list view must therefore be empty on entry, or the values land
    ''' on earlier rows.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        _lv.Items.Add("Start Lat")
        _lv.Items.Item(0).SubItems.Add(startlat)
        _lv.Items.Add("End Lat")
        _lv.Items.Item(1).SubItems.Add(endlat)
        _lv.Items.Add("Straight or Curved")
        _lv.Items.Item(2).SubItems.Add(unk_1)
        _lv.Items.Add("Unk 2")
        _lv.Items.Item(3).SubItems.Add(unk_2)
        _lv.Items.Add("Start Height")
        _lv.Items.Item(4).SubItems.Add(start_height)
        _lv.Items.Add("End Height")
        _lv.Items.Item(5).SubItems.Add(end_height)
        _lv.Items.Add("Start Width")
        _lv.Items.Item(6).SubItems.Add(start_width)
        _lv.Items.Add("End Width")
        _lv.Items.Item(7).SubItems.Add(end_width)
        _lv.Items.Add("Unk 3")
        _lv.Items.Item(8).SubItems.Add(unk_3)
        _lv.Items.Add("Unk 4")
        _lv.Items.Item(9).SubItems.Add(unk_4)
        _lv.Items.Add("Unk 5")
        _lv.Items.Item(10).SubItems.Add(unk_5)
        _lv.Items.Add("Wall Type")
        _lv.Items.Item(11).SubItems.Add(wall_type)
        _lv.Items.Add("Unk 6")
        _lv.Items.Item(12).SubItems.Add(unk_6)
        _lv.Items.Add("Unk 7")
        _lv.Items.Item(13).SubItems.Add(unk_7)
    End Sub

    ''' <summary>
    ''' Assigns the edited text to the field named by the row label, relying on implicit conversion
    ''' from String to number. For example, ("End Width", "3.5") sets end_width to 3.5. Text that
    ''' does not convert raises an exception, which is caught and shown as a message box, and the
    ''' field is left unchanged. An unknown label changes nothing, and the change stays in memory
    ''' until Save runs.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "Start Lat"
                    startlat = _editValue
                Case "End Lat"
                    endlat = _editValue
                Case "Straight or Curved"
                    unk_1 = _editValue
                Case "Unk 2"
                    unk_2 = _editValue
                Case "Start Height"
                    start_height = _editValue
                Case "End Height"
                    end_height = _editValue
                Case "Start Width"
                    start_width = _editValue
                Case "End Width"
                    end_width = _editValue
                Case "Unk 3"
                    unk_3 = _editValue
                Case "Unk 4"
                    unk_4 = _editValue
                Case "Unk 5"
                    unk_5 = _editValue
                Case "Unk 6"
                    unk_6 = _editValue
                Case "Unk 7"
                    unk_7 = _editValue
                Case "Wall Type"
                    wall_type = _editValue
            End Select
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Returns an explanatory line for the label, or an empty string for labels without one, such
    ''' as "Unk 2" through "Unk 7".
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        '2058 Boundary 2049 Concrete Unk_6 is also still unknown
        Dim _msg As String = ""
        Select Case _prop
            Case "Start Lat", "End Lat"
                _msg = "Where the wall starts and Ends in relation to the centerline; Right=Neg. Left=Pos."
            Case "Start Height", "End Height"
                _msg = "How high is the wall at the start and end"
            Case "Start Width", "End Width"
                _msg = "How wide the wall is at the start and end"
            Case "Wall Type"
                _msg = "Variety of values, 2058 is boundary, the farthest left or right a car can go, and 2049 is concrete"
            Case "Straight or Curved"
                _msg = "0=Curved, 1=Straight"
        End Select
        Return _msg
    End Function

    ''' <summary>
    ''' Writes the fields back in the constructor's child order with the same two exceptions: the
    ''' twelfth child is left alone, and the fourteenth receives the current subsection count, so a
    ''' count raised by Paste is stored. The sixteen leading child elements must still be in place.
    ''' </summary>
    Public Sub Save()
        Dim xmlWalker As Xml.XmlNode = xmlNode.FirstChild
        CenteLine.SetValue(xmlWalker, startlat, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, endlat, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_1, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_2, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, start_height, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, end_height, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, start_width, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, end_width, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_3, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_4, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_5, False)
        xmlWalker = xmlWalker.NextSibling
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, wall_type, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, subsectioncount, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_6, False)
        xmlWalker = xmlWalker.NextSibling
        CenteLine.SetValue(xmlWalker, unk_7, False)
    End Sub

    ''' <summary>
    ''' Adds one more value column to rows 0 to 13 without creating any rows. The list view must
    ''' already hold the fourteen rows that LoadListView creates; with fewer rows, Items.Item throws
    ''' an out-of-range error.
    ''' </summary>
    Public Sub SetPrevAft_ListView(ByVal _lv As ListView)
        _lv.Items.Item(0).SubItems.Add(startlat)
        _lv.Items.Item(1).SubItems.Add(endlat)
        _lv.Items.Item(2).SubItems.Add(unk_1)
        _lv.Items.Item(3).SubItems.Add(unk_2)
        _lv.Items.Item(4).SubItems.Add(start_height)
        _lv.Items.Item(5).SubItems.Add(end_height)
        _lv.Items.Item(6).SubItems.Add(start_width)
        _lv.Items.Item(7).SubItems.Add(end_width)
        _lv.Items.Item(8).SubItems.Add(unk_3)
        _lv.Items.Item(9).SubItems.Add(unk_4)
        _lv.Items.Item(10).SubItems.Add(unk_5)
        _lv.Items.Item(11).SubItems.Add(wall_type)
        _lv.Items.Item(12).SubItems.Add(unk_6)
        _lv.Items.Item(13).SubItems.Add(unk_7)
    End Sub

    Public Function GetXmlNode() As Object
        Return xmlNode
    End Function

    ''' <summary>
    ''' Acts only on a tree node tagged with a SubSection; other tags are ignored. The subsection's
    ''' XML is cloned and appended to the parent of this wall's last subsection element, so at least
    ''' one subsection must exist, because with none subsections(-1) throws. The clone is then
    ''' wrapped in a new SubSection, Save stores the new count, and the new subsection's tree node
    ''' is added under _parent.
    ''' </summary>
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
        Dim _clnode As Object = _paste.Tag
        If TypeOf (_clnode) Is SubSection Then
            ' _clnode is typed Object, so GetXMLNode is resolved by late binding at run time.
            Dim xmlNode2 As Xml.XmlNode = _clnode.GetXMLNode()
            If xmlNode2 IsNot Nothing Then
                Dim xmlClone As Xml.XmlNode = xmlNode2.Clone()
                Dim _last As SubSection = subsections(subsectioncount - 1)
                Dim lastNode As Xml.XmlNode = _last.GetXmlNode
                lastNode.ParentNode.AppendChild(xmlClone)
                subsectioncount += 1
                ReDim Preserve subsections(subsectioncount)
                subsections(subsectioncount - 1) = New SubSection(xmlClone, Me)
                Save()
                subsections(subsectioncount - 1).LoadTreeView(_parent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaches this wall's element from its XML parent; the Wall object and its tree node are left
    ''' as they are.
    ''' </summary>
    Public Sub Del()
        xmlNode.ParentNode.RemoveChild(xmlNode)
    End Sub

    ''' <summary>
    ''' Builds a node labelled with the caller's number, so 2 gives "W-Section 2". It tags the node
    ''' with this wall so handlers such as Paste can reach it, then adds one child per filled
    ''' subsection slot, skipping the empty spare slot.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _wallCount As Integer)
        Dim wallNode As New TreeNode("W-Section " & _wallCount)
        _parent.Nodes.Add(wallNode)
        wallNode.Tag = Me
        For i As Integer = 0 To subsectioncount - 1
            subsections(i).LoadTreeView(wallNode)
        Next
    End Sub

End Class
