''' <summary>
''' Wraps one XML node of texture coordinate data. The constructor reads its children by position
''' into two integers, 24 MysteryCoord objects and up to two Evil objects, and keeps the node for
''' Save. LoadListView, SetHint and UpdateProp share the labels "Vertex Count" and "Unk x", so an
''' edited row reaches its field. Save writes only those two integers back to the first two
''' children.
''' </summary>
Public Class TexCoordDesc
    Dim vertexcount As Integer 'should be 4
    Dim unk_x As Integer ' 3 ?
    ''' <summary>
    ''' Declared with upper bound 24, so there are 25 slots; the constructor fills indices 0 to 23
    ''' and index 24 stays Nothing.
    ''' </summary>
    Dim mystreyCoords(24) As MysteryCoord
    Dim evilSlots(2) As Evil
    Private xmlNode As System.Xml.XmlNode

    Public Sub New(ByVal _xmlNode As System.Xml.XmlNode)
        Dim childnode As Xml.XmlNode
        xmlNode = _xmlNode
        childnode = xmlNode.FirstChild
        Dim i As Integer

        vertexcount = CenteLine.GetValue(childnode)
        childnode = childnode.NextSibling
        unk_x = CenteLine.GetValue(childnode)

        ' Children are consumed strictly in order: two scalars, then 24 coordinate nodes, then the
        ' optional Evil nodes.
        For i = 0 To 23
            childnode = childnode.NextSibling
            mystreyCoords(i) = New MysteryCoord(childnode)
        Next

        For i = 0 To 1
            childnode = childnode.NextSibling
            ' A missing optional node leaves its slot, and any after it, as Nothing.
            If childnode Is Nothing Then Exit For
            evilSlots(i) = New Evil(childnode)
        Next
    End Sub


    Public Function GetMysteryCoords(ByVal _coord As Integer)
        Return mystreyCoords(_coord)
    End Function
    Public Function GetEvil(ByVal _evil As Integer)
        Return evilSlots(_evil)
    End Function


    ''' <summary>
    ''' Rows are addressed as Items(0) and Items(1), so the list view must be empty on entry for
    ''' each value to sit beside its label.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        With _lv
            .Items.Add("Vertex Count")
            .Items(0).SubItems.Add(vertexcount)
            .Items.Add("Unk x")
            .Items(1).SubItems.Add(unk_x)
        End With

    End Sub
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "Vertex Count"
                    ' Assigning the string converts it to Integer; non-numeric text throws, the
                    ' message box is shown and the field keeps its old value.
                    vertexcount = _editValue

                Case "Unk x"
                    unk_x = _editValue

            End Select
        Catch ex As Exception
            MsgBox("Error Occured")

        End Try

    End Sub
    Public Function SetHint(ByVal _prop As String) As String
        Dim ReturnStr As String = ""
        Select Case _prop
            Case "Vertex Count"
                ReturnStr = "Normally should always be 4, 4 corners to a mip"
            Case "Unk x"
                ReturnStr = "3 (It says so)"

        End Select
        Return ReturnStr
    End Function

    Public Sub Save()
        Dim childnode As System.Xml.XmlNode
        childnode = xmlNode.FirstChild
        CenteLine.SetValue(childnode, vertexcount, False)
        childnode = childnode.NextSibling
        CenteLine.SetValue(childnode, unk_x, False)

    End Sub

    Public Sub Paste(ByVal _paste As TreeNode)
    End Sub
    Public Function GetXmlNode()
        Return xmlNode
    End Function
End Class
