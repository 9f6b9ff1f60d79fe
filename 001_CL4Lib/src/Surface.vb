' Wraps one surface section of the XML. The constructor reads five scalar values by position:
' start and end lateral offsets, two integer codes and a surface type. It then reads optional
' appearance and texture-coordinate descriptors. LoadListView shows the five values in rows 0 to
' 4, UpdateProp edits them by row label, and Save writes them back to the same five children.
' LoadTreeView builds the section's subtree. Replacing a descriptor through its getter-setter
' detaches the old XML, and AppendChildren then attaches the current descriptors.
Imports System.Xml


Public Class Surface

    ''Declares
    Private Node As TreeNode
    Private dataNode As XmlNode

    Dim startlat As Double
    Dim endlat As Double
    Dim unk_1 As Integer
    Dim unk_2 As Integer
    Dim surface_type As Integer
    Dim apperanceData As ApperanceDesc
    Dim textCoordDesc As TexCoordDesc

    ''Sub New
    Public Sub New(ByVal _xmlNode As XmlNode)
        dataNode = _xmlNode

        Dim tempxmlNode As Xml.XmlNode

        tempxmlNode = dataNode.FirstChild
        ' The first five children are read in the same order that Save writes them, and the values
        ' are converted implicitly to Double or Integer.
        startlat = GetValue(tempxmlNode)

        tempxmlNode = tempxmlNode.NextSibling
        endlat = GetValue(tempxmlNode)

        tempxmlNode = tempxmlNode.NextSibling
        unk_1 = GetValue(tempxmlNode)

        tempxmlNode = tempxmlNode.NextSibling
        unk_2 = GetValue(tempxmlNode)

        tempxmlNode = tempxmlNode.NextSibling
        surface_type = GetValue(tempxmlNode)

        tempxmlNode = tempxmlNode.NextSibling
        ' A texture-coordinate descriptor is read only when an appearance element comes before it.
        If tempxmlNode IsNot Nothing Then
            apperanceData = New ApperanceDesc(tempxmlNode)
            tempxmlNode = tempxmlNode.NextSibling
            If tempxmlNode IsNot Nothing Then
                textCoordDesc = New TexCoordDesc(tempxmlNode)
            End If
        End If

    End Sub

    Public Sub LoadListView(ByVal _lv As ListView)
        ' Row indices follow the order of these adds, and SetPrevAft_ListView relies on the same
        ' five rows.
        _lv.Items.Add("Start Lat")
        _lv.Items(0).SubItems.Add(startlat)

        _lv.Items.Add("End Lat")
        _lv.Items(1).SubItems.Add(endlat)

        _lv.Items.Add("Unk 1")
        _lv.Items(2).SubItems.Add(unk_1)

        _lv.Items.Add("Unk 2")
        _lv.Items(3).SubItems.Add(unk_2)

        _lv.Items.Add("Surface Type")
        _lv.Items(4).SubItems.Add(surface_type)
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            ' Case labels must match the LoadListView row labels. If CDbl or CInt throws, the
            ' catch shows a message and the field keeps its old value.
            Select Case _prop
                Case "Start Lat"
                    startlat = CDbl(_editValue)
                Case "End Lat"
                    endlat = CDbl(_editValue)
                Case "Unk 1"
                    unk_1 = CInt(_editValue)
                Case "Unk 2"
                    unk_2 = CInt(_editValue)
                Case "Surface Type"
                    surface_type = CInt(_editValue)
            End Select

        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Dim hint As String = ""
        Select Case _prop
            Case "Start Lat", "End Lat"
                hint = "Where the surface starts and Ends in relation to the centerline; Right=Neg. Left=Pos."
            Case "Surface Type"
                hint = "1=Asphalt,2=Concrete,3=Paint,4=Grass,5=Dirt,6=Sand,7=Gravel,8=Water,9=Unknown,10=Left(Bounds)"
            Case "Unk 2"
                hint = "Racing Surface (3 is for sure, 1 is possible), 2=Pit Road not incl. stalls, either right/left. 4=Pit Stalls, 5=Pit Road Entrance/Exit (i.e, the apron before merging onto the track)"
        End Select
        Return hint
    End Function

    ''' <summary>
    ''' Only the five scalar children are written here; the appearance and texture descriptors are
    ''' not touched.
    ''' </summary>
    Public Sub Save()
        Dim tempxmlNode As Xml.XmlNode
        tempxmlNode = dataNode.FirstChild
        SetValue(tempxmlNode, startlat, False)
        tempxmlNode = tempxmlNode.NextSibling
        SetValue(tempxmlNode, endlat, False)
        tempxmlNode = tempxmlNode.NextSibling
        SetValue(tempxmlNode, unk_1, False)
        tempxmlNode = tempxmlNode.NextSibling
        SetValue(tempxmlNode, unk_2, False)
        tempxmlNode = tempxmlNode.NextSibling
        SetValue(tempxmlNode, surface_type, False)

        tempxmlNode = tempxmlNode.NextSibling
    End Sub

    Public Sub SetPrevAft_ListView(ByVal _lv As ListView)
        ' Adds another column to five rows that must already exist, such as the rows from
        ' LoadListView.
        _lv.Items(0).SubItems.Add(startlat)
        _lv.Items(1).SubItems.Add(endlat)
        _lv.Items(2).SubItems.Add(unk_1)
        _lv.Items(3).SubItems.Add(unk_2)
        _lv.Items(4).SubItems.Add(surface_type)
    End Sub

    Public Function GetXmlNode()
        Return dataNode
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub


    Public Sub Del()
        ' Only the XML element is detached; tree nodes and the objects holding this surface are
        ' left as they are.
        dataNode.ParentNode.RemoveChild(dataNode)
    End Sub
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _surfaceCount As Integer)
        ' _surfaceCount only numbers the label; for example, 3 gives "F-Section 3".
        Dim parentnode As TreeNode = New TreeNode("F-Section " & _surfaceCount)
        _parent.Nodes.Add(parentnode)
        parentnode.Tag = Me


        If apperanceData IsNot Nothing Then
            Dim subnode As TreeNode = New TreeNode("Apperance")
            parentnode.Nodes.Add(subnode)
            subnode.Tag = apperanceData
        End If

        If textCoordDesc IsNot Nothing Then
            Dim subnode As TreeNode = New TreeNode("Texture Coords")
            parentnode.Nodes.Add(subnode)
            subnode.Tag = textCoordDesc

            ' The tree labels run from 1 to 22, while GetMysteryCoords takes indices 0 to 21.
            For x As Integer = 1 To 22 'Mystery Coord
                Dim subsubnode As TreeNode = New TreeNode("Mystery Coord " & x)
                subnode.Nodes.Add(subsubnode)

                Dim coord As MysteryCoord = textCoordDesc.GetMysteryCoords(x - 1)
                subsubnode.Tag = coord
            Next

            For x As Integer = 1 To 2 'Evil Coord
                Dim evilItem As Evil = textCoordDesc.GetEvil(x - 1)
                ' An Evil entry that is Nothing gets no tree node, so zero, one or two entries may
                ' appear.
                If evilItem IsNot Nothing Then
                    Dim subsubnode As TreeNode = New TreeNode("Evil " & x)
                    subnode.Nodes.Add(subsubnode)
                    subsubnode.Tag = evilItem
                End If


            Next

        End If
    End Sub

    ''' <summary>
    ''' With no argument, the default 999999.99 leaves startlat unchanged; any other value replaces
    ''' it. The current value is returned either way.
    ''' </summary>
    Public Function getStartLat(Optional ByVal _startLat As Double = 999999.99)
        If _startLat <> 999999.99 Then
            startlat = _startLat
        End If
        Return startlat
    End Function
    ''' <summary>
    ''' Uses the same sentinel rule as getStartLat, applied to endlat.
    ''' </summary>
    Public Function getEndLat(Optional ByVal _endLat As Double = 999999.99)
        If _endLat <> 999999.99 Then
            endlat = _endLat
        End If
        Return endlat
    End Function
    Public Function getApperanceDesc(Optional ByVal _appear As ApperanceDesc = Nothing)
        ' The old descriptor's node is removed from this element, but the new one's node is not
        ' inserted here; AppendChildren does that.
        If _appear IsNot Nothing Then
            'Delete the old one
            dataNode.RemoveChild(apperanceData.GetXmlNode)
            apperanceData = Nothing

            'Add this one
            apperanceData = _appear
        End If
        Return apperanceData
    End Function
    Public Function getTextCoordDesc(Optional ByVal _textcoord As TexCoordDesc = Nothing)
        ' Uses the same replacement rule as getApperanceDesc, applied to the texture-coordinate
        ' descriptor.
        If _textcoord IsNot Nothing Then
            'Delete the old one
            dataNode.RemoveChild(textCoordDesc.GetXmlNode)
            textCoordDesc = Nothing

            'Add this one
            textCoordDesc = _textcoord
        End If
        Return textCoordDesc
    End Function

    Public Sub AppendChildren()
        ' Appearance goes first and texture coordinates second, which is the order the constructor
        ' reads them after the five values.
        dataNode.AppendChild(apperanceData.GetXmlNode)
        dataNode.AppendChild(textCoordDesc.GetXmlNode)
    End Sub

End Class
