' Wraps one subsection element of a wall's XML. The constructor reads a split-point value and five
' face elements in a fixed sibling order, and keeps the XML node so that edits can be written
' back. A split point of -1 means there is none, and the list view, Save and CreateSplitPoint
' check for it. PasteFace replaces one face's XML with a clone of another face and rebuilds that
' face. Del removes the subsection from the XML and has the parent wall save.
Imports System.Xml
Public Class SubSection
    Dim splitpoint As Double
    Dim leftface, topface, rightface, nearface, farface As Face

    Private dataNode As XmlNode
    Private parentwall As Wall

    Public Sub New(ByVal _xmlNode As XmlNode, ByVal _parent As Wall)
        dataNode = _xmlNode
        parentwall = _parent

        Dim tempxmlNode As Xml.XmlNode

        ' Children are read only by position: the split point comes first, then the right, top,
        ' left, near and far faces.
        tempxmlNode = dataNode.FirstChild
        Dim tmp As String = CenteLine.GetValue(tempxmlNode)
        ' An empty value becomes -1. The split-point row is then hidden and Save leaves the XML
        ' unchanged.
        If tmp = "" Then
            splitpoint = -1
        Else
            splitpoint = CDbl(tmp)
        End If

        'Face Right
        tempxmlNode = tempxmlNode.NextSibling
        rightface = New Face(tempxmlNode)

        'Face Top
        tempxmlNode = tempxmlNode.NextSibling
        topface = New Face(tempxmlNode)

        'Face Left
        tempxmlNode = tempxmlNode.NextSibling
        leftface = New Face(tempxmlNode)

        'Face Near
        tempxmlNode = tempxmlNode.NextSibling
        nearface = New Face(tempxmlNode)

        'Face Far
        tempxmlNode = tempxmlNode.NextSibling
        farface = New Face(tempxmlNode)
    End Sub

    Public Function getLeftFace() As Face
        Return Me.leftface
    End Function
    Public Function getTopFace() As Face
        Return topface
    End Function
    Public Function getrightFace() As Face
        Return rightface
    End Function
    Public Function getnearFace() As Face
        Return nearface
    End Function
    Public Function getfarFace() As Face
        Return farface
    End Function
    ''' <summary>
    ''' Works as both getter and setter. With no argument, the default 99999.99 leaves the field
    ''' unchanged; any other value, even -1, is stored before it is returned.
    ''' </summary>
    Public Function getSplitPoint(Optional ByVal _splitpoint As Double = 99999.99) As Double
        If _splitpoint <> 99999.99 Then
            splitpoint = _splitpoint
        End If
        Return splitpoint
    End Function


    Public Sub LoadListView(ByVal _lv As ListView)
        If splitpoint <> -1 Then
            ' Writes into row 0, so the list view is expected to be empty.
            _lv.Items.Add("Split Point:")
            _lv.Items(0).SubItems.Add(splitpoint)
        End If
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "Split Point:"
                    ' A non-numeric edit makes CDbl throw, and the catch shows a message while the
                    ' old value stays. Unknown property names are ignored.
                    splitpoint = CDbl(_editValue)
            End Select

        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Dim hint As String = ""
        Select Case _prop
            Case "Split Point:"
                hint = "Percentage of wall where it starts. i.e. 0 or blank is from the begining, 0.5 is start at halfway"
        End Select
        Return hint
    End Function

    Public Sub Save()
        Try
            If splitpoint <> -1 Then
                ' The old first child is removed only after the new "splitpoint" element is
                ' prepended, so the new element takes the first position the constructor reads.
                Dim tempxmlNode As XmlNode = dataNode.FirstChild
                SetValue(tempxmlNode, splitpoint, False)

                Dim center As XmlElement
                center = dataNode.OwnerDocument.CreateElement("splitpoint")
                center.InnerText = splitpoint
                dataNode.PrependChild(center)
                dataNode.RemoveChild(tempxmlNode)

            End If
        Catch ex As Exception
            MsgBox("Error Occured:" & ex.ToString, , "Error")
        End Try

    End Sub
    Public Sub PasteFace(ByVal _paste As TreeNode, ByVal _faceNum As Integer, ByVal _parent As TreeNode)
        'Paste where
        Dim oldface As Face
        ' Face numbers 1 to 5 map to right, top, left, near and far, which is the order
        ' LoadTreeView adds their tree nodes.
        Select Case _faceNum
            Case 1
                oldface = rightface
            Case 2
                oldface = topface
            Case 3
                oldface = leftface
            Case 4
                oldface = nearface
            Case 5
                oldface = farface
        End Select

        Dim pasteNode As Xml.XmlNode
        Dim cloneNode As Xml.XmlNode
        Dim oldNode As Xml.XmlNode

        Dim pasteface = _paste.Tag
        ' Only a tree node tagged with a Face can be pasted; any other tag leaves the subsection
        ' unchanged.
        If (TypeOf pasteface Is Face) Then
            pasteNode = pasteface.GetXMLNode()
            If (pasteNode IsNot Nothing) Then
                ' A clone is inserted so that the source face keeps its own XML and the two faces
                ' share no node.
                cloneNode = pasteNode.Clone() 'Clone
                oldNode = oldface.GetXmlNode()
                If (oldNode IsNot Nothing) Then
                    oldNode.ParentNode.ReplaceChild(cloneNode, oldNode) 'Replace
                End If

            End If

            'Redo object and refresh node.
            ' LoadTreeView reuses the face's node in its slot and adds the new face's children to
            ' it, so the old children go first.
            _parent.Nodes(_faceNum - 1).Nodes.Clear()
            ' The face is rebuilt from the clone and retagged on its existing tree node, so later
            ' edits go to the new XML.
            Select Case _faceNum
                Case 1
                    rightface = New Face(cloneNode)
                    _parent.Nodes(_faceNum - 1).Tag = rightface
                    rightface.LoadTreeView(_parent, "Right Face")
                Case 2
                    topface = New Face(cloneNode)
                    _parent.Nodes(_faceNum - 1).Tag = topface
                    topface.LoadTreeView(_parent, "Top Face")
                Case 3
                    leftface = New Face(cloneNode)
                    _parent.Nodes(_faceNum - 1).Tag = leftface
                    leftface.LoadTreeView(_parent, "Left Face")
                Case 4
                    nearface = New Face(cloneNode)
                    _parent.Nodes(_faceNum - 1).Tag = nearface
                    nearface.LoadTreeView(_parent, "Near Face")
                Case 5
                    farface = New Face(cloneNode)
                    _parent.Nodes(_faceNum - 1).Tag = farface
                    farface.LoadTreeView(_parent, "Far Face")
            End Select

        End If


    End Sub

    Public Function GetXmlNode()
        Return dataNode
    End Function

    Public Sub Del()
        ' The inner call passes 9999999, and the outer call receives that result minus one. After
        ' that, the element is detached and the wall saves.
        parentwall.getSubSectionCount(parentwall.getSubSectionCount(9999999) - 1)

        dataNode.ParentNode.RemoveChild(dataNode)
        parentwall.Save()
    End Sub


    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        Dim parentnode As TreeNode = New TreeNode("SubSection")
        _parent.Nodes.Add(parentnode)
        parentnode.Tag = Me

        rightface.LoadTreeView(parentnode, "Right Face")
        topface.LoadTreeView(parentnode, "Top Face")
        leftface.LoadTreeView(parentnode, "Left Face")
        nearface.LoadTreeView(parentnode, "Near Face")
        farface.LoadTreeView(parentnode, "Far Face")
    End Sub

    Public Sub CreateSplitPoint()
        Dim cline As Xml.XmlElement
        cline = dataNode.FirstChild
        ' A new split point starts at 0, the start of the wall, and is saved at once.
        If splitpoint = -1 Then
            splitpoint = 0
            Save()
        Else
            MsgBox("Split point exists already")
        End If

    End Sub
End Class
