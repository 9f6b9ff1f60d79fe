' Holds a track document in memory and writes it back into the XmlDocument it came from. It also
' wraps the face, texture-coordinate and Evil elements of that XML so they can be shown in tree
' and list views. ClTrkDocument.Save and SaveAs rewrite the root's first child in a fixed order:
' five scalar values chosen by sibling position, then the TrackDetails and TSOReferences lists,
' then the segment list in the last child, and finally they write the file and clear bDirty. Face
' and Evil each keep the XmlNode they were built from and read its children by position, so their
' reading and writing must keep the same child order.
Imports MagicLibrary
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
''' <summary>
''' Document state for one track; the arrays and counts below are what Save and SaveAs serialise
''' back into XmlDocument.
''' </summary>
Public Class ClTrkDocument
    Inherits ClDocument
    Public document As String
    Public XmlDocument As XmlDocument
    Public FileName As String
    Public filePath As String
    ''' <summary>
    ''' Save reads segments(1) through segments(segCount), so slot 0 is never written out and
    ''' segCount can be at most 1501.
    ''' </summary>
    Public segments(1501) As Segment
    Public segCount As Integer
    Public zoom As Integer
    Public horz As Integer
    Public vert As Integer
    Public lastX As Single
    Public curSeg As Integer
    Public bPie As Boolean
    Public rotate As Integer
    Public bDegrees As Boolean
    Public bCoords As Boolean
    Public bShowTSO As Boolean
    Public tsoCount As Integer
    ''' <summary>
    ''' Used one-based like segments: Save writes tsos(1) through tsos(tsoCount), which allows up to
    ''' 2500 entries.
    ''' </summary>
    Public tsos(2500) As TSO
    Public bShowXSec As Boolean
    Public bShowWSec As Boolean
    Public bShowFSec As Boolean
    Public bGrid As Boolean
    Public fileMRUs(5) As String
    Public confirmDel As Boolean
    Public flevel As Integer
    Public maxflevel As Integer
    Public bDirty As Boolean
    Public ptfFileName As String
    Public trkLocX As Integer
    Public trklocY As Integer
    Public trkSizX As Integer
    Public trkSizY As Integer
    Public trkBMP As Bitmap
    Public trkrot As Integer
    ''' <summary>
    ''' Unlike segments and tsos, this array is read zero-based: Save writes tsds(0) through
    ''' tsds(tsdcount - 1).
    ''' </summary>
    Public tsds() As TSD
    Public tsdcount As Integer
    Public imageDir As String
    Public CL_Undo As Undo
    Public undobuffer As Integer
    Public trackDir As String
    Public trkLen As Double
    Public shortFileName As String
    Public ImageFile As String
    ''' <summary>
    ''' These five values are written into the five siblings that follow the first child of the
    ''' track node, in the order night, red, green, blue, north angle.
    ''' </summary>
    Public night As Integer
    Public nightred As Double
    Public nightblue As Double
    Public nightgreen As Double
    Public northAngle As Single
    Public Overrides Function DocName() As String
        Return "CLTrackDocument"
    End Function
    ''' <summary>
    ''' Writes only when at least one segment exists; with segCount = 0 the XML and file stay
    ''' untouched and bDirty keeps its value.
    ''' </summary>
    Public Sub Save()
        If Me.segCount > 0 Then

            Cursor.Current = Cursors.WaitCursor

            Dim i As Integer
            Dim xmlNode As XmlNode
            Dim segmentNode As XmlNode
            Dim newSegNode As XmlNode
            Dim trackNode As XmlNode
            Dim tText As XmlNode
            Dim tsoNode As XmlNode
            Dim newtsoNode As XmlNode

            trackNode = XmlDocument.DocumentElement
            xmlNode = trackNode.FirstChild
            ' The first child is skipped. The values are matched to nodes by position alone, so
            ' inserting or reordering children in the file shifts every value written here.
            tText = xmlNode.FirstChild
            tText = tText.NextSibling
            CenteLine.SetValue(tText, night, False)
            tText = tText.NextSibling
            CenteLine.SetValue(tText, nightred, False)
            tText = tText.NextSibling
            CenteLine.SetValue(tText, nightgreen, False)
            tText = tText.NextSibling
            CenteLine.SetValue(tText, nightblue, False)
            tText = tText.NextSibling
            CenteLine.SetValue(tText, northAngle, False)
            Dim newNode As XmlNode
            ' The scan starts at the north-angle node, so a TrackDetails element placed before it
            ' is never rewritten.
            While Not tText Is Nothing
                If tText.Name = "TrackDetails" Then
                    newSegNode = tText.FirstChild
                    While Not newSegNode Is Nothing
                        ' Children are removed by re-reading FirstChild each time. Walking forward
                        ' with NextSibling after RemoveChild would lose the current position in
                        ' the list.
                        tText.RemoveChild(newSegNode)
                        newSegNode = tText.FirstChild
                    End While
                    For i = 1 To tsdcount
                        ' Each TSD produces a fresh node and these are appended in array order, so
                        ' the saved order matches tsds.
                        newNode = tsds(i - 1).GetXmlNode
                        tText.AppendChild(newNode)
                    Next i
                End If
                tText = tText.NextSibling
            End While

            tText = xmlNode.FirstChild
            While Not tText Is Nothing
                ' The search for TSOReferences restarts from the first child, so it is found
                ' wherever it sits among the siblings.
                If tText.Name = "TSOReferences" Then
                    newSegNode = tText.FirstChild
                    While Not newSegNode Is Nothing
                        tText.RemoveChild(newSegNode)
                        newSegNode = tText.FirstChild
                    End While
                    For i = 1 To Me.tsoCount
                        newtsoNode = Me.tsos(i).GetXMLNode
                        tText.AppendChild(newtsoNode)
                    Next i
                End If
                tText = tText.NextSibling
            End While
            ' The segment list is taken as the last child of the track node, whatever that element
            ' is named.
            segmentNode = xmlNode.LastChild
            newSegNode = segmentNode.FirstChild
            While Not newSegNode Is Nothing
                segmentNode.RemoveChild(newSegNode)
                newSegNode = segmentNode.FirstChild
            End While
            For i = 1 To segCount
                newSegNode = segments(i).GetXMLNode
                segmentNode.AppendChild(newSegNode)
            Next i

            ' Writes the whole XmlDocument to the current FileName and then marks the document
            ' clean.
            XmlDocument.Save(FileName)
            bDirty = False
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Works like Save but first asks for a target file. If segCount is 0 the dialog never appears,
    ''' and on Cancel neither FileName nor the XML is changed.
    ''' </summary>
    Public Sub SaveAs()
        Dim i As Integer
        Dim xmlNode As XmlNode
        Dim segmentNode As XmlNode
        Dim newSegNode As XmlNode
        Dim trackNode As XmlNode
        Dim tText As XmlNode
        Dim tsoNode As XmlNode
        Dim newtsoNode As XmlNode

        Dim dlog1 As New SaveFileDialog
        If Me.segCount > 0 Then
            dlog1.InitialDirectory = Me.filePath
            dlog1.Filter = "xtf files (*.xtf)|*.xtf|All files (*.*)|*.*"
            dlog1.FilterIndex = 1
            dlog1.RestoreDirectory = True
            If dlog1.ShowDialog() = DialogResult.OK Then
                Me.FileName = dlog1.FileName
                ' For example, choosing C:\tracks\a.xtf sets filePath to C:\tracks, which is then
                ' passed to CenteLine.SaveFilePath.
                Me.filePath = System.IO.Path.GetDirectoryName(Me.FileName)
                CenteLine.SaveFilePath(Me.filePath)


                Cursor.Current = Cursors.WaitCursor

                trackNode = XmlDocument.DocumentElement
                xmlNode = trackNode.FirstChild
                tText = xmlNode.FirstChild
                ' From here on the steps repeat Save, writing to the newly chosen file.
                tText = tText.NextSibling
                CenteLine.SetValue(tText, Me.night, False)
                tText = tText.NextSibling
                CenteLine.SetValue(tText, Me.nightred, False)
                tText = tText.NextSibling
                CenteLine.SetValue(tText, Me.nightgreen, False)
                tText = tText.NextSibling
                CenteLine.SetValue(tText, Me.nightblue, False)
                tText = tText.NextSibling
                CenteLine.SetValue(tText, Me.northAngle, False)
                Dim newNode As XmlNode
                While Not tText Is Nothing
                    If tText.Name = "TrackDetails" Then
                        newSegNode = tText.FirstChild
                        While Not newSegNode Is Nothing
                            tText.RemoveChild(newSegNode)
                            newSegNode = tText.FirstChild
                        End While
                        For i = 1 To tsdcount
                            newNode = tsds(i - 1).GetXmlNode
                            tText.AppendChild(newNode)
                        Next i
                    End If
                    tText = tText.NextSibling
                End While

                tText = xmlNode.FirstChild
                While Not tText Is Nothing
                    If tText.Name = "TSOReferences" Then
                        newSegNode = tText.FirstChild
                        While Not newSegNode Is Nothing
                            tText.RemoveChild(newSegNode)
                            newSegNode = tText.FirstChild
                        End While
                        For i = 1 To Me.tsoCount
                            newtsoNode = Me.tsos(i).GetXMLNode
                            tText.AppendChild(newtsoNode)
                        Next i
                    End If
                    tText = tText.NextSibling
                End While
                segmentNode = xmlNode.LastChild
                newSegNode = segmentNode.FirstChild
                While Not newSegNode Is Nothing
                    segmentNode.RemoveChild(newSegNode)
                    newSegNode = segmentNode.FirstChild
                End While
                For i = 1 To Me.segCount
                    newSegNode = Me.segments(i).GetXMLNode
                    segmentNode.AppendChild(newSegNode)
                Next i


                XmlDocument.Save(Me.FileName)
                Me.bDirty = False
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub
End Class

''' <summary>
''' Wraps one XML element made of seven children read in a fixed order: an Integer, an Integer, two
''' Doubles, an Integer and two Doubles.
''' </summary>
Public Class Evil
    Private evilbit As Integer
    Private unk_q1 As Integer
    Private unk_q4 As Integer
    Private unk_q2, unk_q3, unk_q5, unk_q6 As Double
    Private xmlNode As System.Xml.XmlNode

    Sub New(ByVal _xmlNode As System.Xml.XmlNode)
        xmlNode = _xmlNode

        Dim tmpNode As System.Xml.XmlNode
        tmpNode = xmlNode.FirstChild
        If Not tmpNode Is Nothing Then
            ' GetValue's result is converted implicitly to the field's type, Integer or Double.
            evilbit = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
        End If

        ' The other six values are read only if a second child exists; an element with a single
        ' child fills only evilbit.
        If Not tmpNode Is Nothing Then
            unk_q1 = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
            unk_q2 = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
            unk_q3 = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
            unk_q4 = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
            unk_q5 = CenteLine.GetValue(tmpNode)
            tmpNode = tmpNode.NextSibling
            unk_q6 = CenteLine.GetValue(tmpNode)
        End If
    End Sub

    ''' <summary>
    ''' Rows are addressed as Items(0) to Items(6), so the list view must be empty beforehand, or
    ''' the values attach to rows that were already there.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        _lv.Items.Add("Evil bit")
        _lv.Items(0).SubItems.Add(evilbit)
        _lv.Items.Add("Unk q1")
        _lv.Items(1).SubItems.Add(unk_q1)
        _lv.Items.Add("Unk q2")
        _lv.Items(2).SubItems.Add(unk_q2)
        _lv.Items.Add("Unk q3")
        _lv.Items(3).SubItems.Add(unk_q3)
        _lv.Items.Add("Unk q4")
        _lv.Items(4).SubItems.Add(unk_q4)
        _lv.Items.Add("Unk q5")
        _lv.Items(5).SubItems.Add(unk_q5)
        _lv.Items.Add("Unk q6")
        _lv.Items(6).SubItems.Add(unk_q6)
    End Sub

    ''' <summary>
    ''' _prop must match a row label from LoadListView exactly; any other label changes nothing.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case (_prop)
                Case "Evil bit"
                    ' CInt rounds rather than truncates: "3.7" gives 4 and "2.5" gives 2. Text
                    ' that cannot be converted goes to the Catch block and leaves the field
                    ' unchanged.
                    evilbit = CInt(_editValue)
                Case "Unk q1"
                    unk_q1 = CInt(_editValue)
                Case "Unk q2"
                    unk_q2 = CDbl(_editValue)
                Case "Unk q3"
                    unk_q3 = CDbl(_editValue)
                Case "Unk q4"
                    unk_q4 = CInt(_editValue)
                Case "Unk q5"
                    unk_q5 = CDbl(_editValue)
                Case "Unk q6"
                    unk_q6 = CDbl(_editValue)
            End Select
        Catch ex As System.Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    Function SetHint(ByVal _prop As String) As String
        ' Returns an empty string for every property.
        SetHint = ""

        Select Case (_prop)

        End Select
    End Function

    ''' <summary>
    ''' Writes the fields back to the same child positions the constructor read from, using the same
    ''' first-child check. This changes only the in-memory node; the file changes only when the
    ''' owning XmlDocument is saved.
    ''' </summary>
    Sub Save()
        Dim tmpNode As System.Xml.XmlNode
        tmpNode = xmlNode.FirstChild
        If Not tmpNode Is Nothing Then
            CenteLine.SetValue(tmpNode, evilbit, False)
            tmpNode = tmpNode.NextSibling
        End If

        If Not tmpNode Is Nothing Then
            CenteLine.SetValue(tmpNode, unk_q1, False)
            tmpNode = tmpNode.NextSibling
            CenteLine.SetValue(tmpNode, unk_q2, False)
            tmpNode = tmpNode.NextSibling
            CenteLine.SetValue(tmpNode, unk_q3, False)
            tmpNode = tmpNode.NextSibling
            CenteLine.SetValue(tmpNode, unk_q4, False)
            tmpNode = tmpNode.NextSibling
            CenteLine.SetValue(tmpNode, unk_q5, False)
            tmpNode = tmpNode.NextSibling
            CenteLine.SetValue(tmpNode, unk_q6, False)
        End If
    End Sub

    Sub Paste(ByVal _paste As TreeNode)

    End Sub

    ''' <summary>
    ''' Returns the wrapped element itself, typed as Object because the function has no As clause.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlNode
    End Function
End Class

''' <summary>
''' Wraps a face element whose first child is its appearance description and whose second child is
''' its texture-coordinate description.
''' </summary>
Public Class Face

    Private apperanceDesc As ApperanceDesc
    Private textCoordDesc As TexCoordDesc

    Private xmlNode As System.Xml.XmlNode

    Sub New(ByVal _xmlNode As System.Xml.XmlNode)
        xmlNode = _xmlNode

        Dim tmpNode As System.Xml.XmlNode
        tmpNode = xmlNode.FirstChild
        If Not tmpNode Is Nothing Then
            ' Both children are read only when a first child exists; otherwise both fields stay
            ' Nothing.
            apperanceDesc = New ApperanceDesc(tmpNode)
            tmpNode = tmpNode.NextSibling
            textCoordDesc = New TexCoordDesc(tmpNode)
        End If
    End Sub

    ''' <summary>
    ''' When given a replacement, it detaches the old appearance node from the face element but does
    ''' not attach the new one; AppendChildren has to follow for the new node to appear in the XML.
    ''' </summary>
    Public Function getApperanceDesc(Optional ByVal _appear As ApperanceDesc = Nothing)
        If Not _appear Is Nothing Then
            xmlNode.RemoveChild(apperanceDesc.GetXmlNode)
            apperanceDesc = Nothing
            apperanceDesc = _appear
        End If
        Return apperanceDesc
    End Function

    ''' <summary>
    ''' Works like getApperanceDesc for the texture-coordinate child: the old node is removed and
    ''' the new one is left unattached.
    ''' </summary>
    Public Function getTextCoordDesc(Optional ByVal _textcoord As TexCoordDesc = Nothing)
        If Not _textcoord Is Nothing Then
            xmlNode.RemoveChild(textCoordDesc.GetXmlNode)
            textCoordDesc = Nothing
            textCoordDesc = _textcoord
        End If
        Return textCoordDesc
    End Function

    ''' <summary>
    ''' AppendChild moves a node that is already in the tree, so this also works after only one
    ''' child was replaced, and the result is always appearance followed by texture coordinates.
    ''' </summary>
    Public Sub AppendChildren()
        xmlNode.AppendChild(apperanceDesc.GetXmlNode)
        xmlNode.AppendChild(textCoordDesc.GetXmlNode)
    End Sub


    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)

    End Sub

    Function SetHint(ByVal _prop As String) As String
        Return ""
    End Function

    Sub Save()

    End Sub

    Sub Paste(ByVal _paste As TreeNode)

    End Sub

    Public Function GetXmlNode()
        Return xmlNode
    End Function

    ''' <summary>
    ''' Reuses the tree node at this face's fixed position under _parent if it exists, and otherwise
    ''' adds a new node named _faceName. Each call appends child nodes to it.
    ''' </summary>
    Public Sub LoadTreeView(ByVal _parent As TreeNode, ByVal _faceName As String)
        Dim mainTreeNode As TreeNode
        Dim treeNode As TreeNode

        mainTreeNode = getTreeNode(_parent, _faceName)
        If mainTreeNode Is Nothing Then
            mainTreeNode = New TreeNode(_faceName)
            _parent.Nodes.Add(mainTreeNode)
        End If
        ' Each tree node's Tag holds the object it shows, starting with the face itself.
        mainTreeNode.Tag = Me

        If Not apperanceDesc Is Nothing Then
            treeNode = New TreeNode("Apperance")
            mainTreeNode.Nodes.Add(treeNode)
            treeNode.Tag = apperanceDesc
        End If

        If Not textCoordDesc Is Nothing Then
            Dim tmptCoord As TreeNode
            Dim i As Integer
            Dim mysteryCoord As MysteryCoord
            Dim nodeCoord As TreeNode
            Dim evil As Evil
            Dim texCoordNode As TreeNode

            texCoordNode = New TreeNode("Texture Coords")
            mainTreeNode.Nodes.Add(texCoordNode)
            texCoordNode.Tag = textCoordDesc

            ' Always adds 24 coordinate nodes, numbered 1 to 24 in the labels and 0 to 23 in
            ' GetMysteryCoords.
            For i = 1 To 24
                nodeCoord = New TreeNode("Mystery Coord " & i)
                texCoordNode.Nodes.Add(nodeCoord)
                mysteryCoord = textCoordDesc.GetMysteryCoords(i - 1)
                nodeCoord.Tag = mysteryCoord
            Next

            ' Up to two Evil entries; an index for which GetEvil returns Nothing adds no node.
            For i = 1 To 2
                evil = textCoordDesc.GetEvil(i - 1)

                If Not evil Is Nothing Then
                    tmptCoord = New TreeNode("Evil " & i)
                    texCoordNode.Nodes.Add(tmptCoord)
                    tmptCoord.Tag = evil
                End If
            Next i

        End If
    End Sub

    ''' <summary>
    ''' Maps a face name to a child position, for example "Left Face" to 2: the loop starts at
    ''' FirstNode and steps NextNode twice to reach the third child. An unknown name leaves num at 0
    ''' and returns the first child.
    ''' </summary>
    Private Function getTreeNode(ByVal _parent As TreeNode, ByVal _facename As String)
        Dim num As Integer
        Dim treenode As TreeNode

        Select Case (_facename)
            Case "Right Face"
                num = 0
            Case "Top Face"
                num = 1
            Case "Left Face"
                num = 2
            Case "Near Face"
                num = 3
            Case "Far Face"
                num = 4
        End Select
        treenode = _parent.FirstNode
        For i As Integer = 1 To num
            ' If _parent has too few children the walk stops on Nothing instead of calling
            ' NextNode on it, and Nothing is returned so LoadTreeView creates the node.
            If treenode Is Nothing Then Exit For
            treenode = treenode.NextNode
        Next i
        Return treenode
    End Function

    ''' <summary>
    ''' Removes the first two children of the face element, which are the appearance and
    ''' texture-coordinate nodes when they are in constructor order. The fields keep their
    ''' references afterwards.
    ''' </summary>
    Public Sub Del()
        xmlNode.RemoveChild(xmlNode.FirstChild)
        xmlNode.RemoveChild(xmlNode.FirstChild)
    End Sub
End Class
