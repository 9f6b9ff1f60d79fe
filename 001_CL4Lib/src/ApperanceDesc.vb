''' <summary>
''' Loads one XML element into editable fields and writes them back to it. The fields are seven
''' groups of a texture file name plus an optional Shared value, then red, green and blue integers
''' and ten doubles. The constructor walks the element's children in a fixed order, reading each
''' value through CenteLine.GetValue, and keeps the element so Save can walk the same order and
''' write the fields back through CenteLine.SetValue. LoadListView shows the fields as 27 labelled
''' rows, and those labels are the keys that UpdateProp and SetHint match. An editor can therefore
''' show a hint, take new text and store it in the right field before calling Save. The child layout
''' read by the constructor and written by Save must stay identical.
''' </summary>
Public Class ApperanceDesc
    ''' <summary>
    ''' Each group's file name and its Shared value come from the same child element: the name from
    ''' its first child, Shared from the second. A Shared field stays Nothing when that second child
    ''' is missing.
    ''' </summary>
    Private TextFileName1 As String, Shared1 As String
    Private textFileName2 As String, Shared2 As String
    Private textFileName3 As String, Shared3 As String
    Private textFileName4 As String, Shared4 As String
    Private textFileName5 As String, Shared5 As String
    Private textFileName6 As String, Shared6 As String
    Private textFileName7 As String, Shared7 As String
    ''' <summary>
    ''' Filled from the three sibling nodes after the seventh group. GetValue's result is converted
    ''' implicitly on assignment, so a value that cannot become an Integer throws inside the
    ''' constructor.
    ''' </summary>
    Private red As Integer
    Private green As Integer
    Private blue As Integer

    ''' <summary>
    ''' Filled from the ten siblings that follow blue, in order, each converted to Double on
    ''' assignment.
    ''' </summary>
    Private unk_1 As Double
    Private unk_2 As Double
    Private unk_3 As Double
    Private unk_4 As Double
    Private unk_5 As Double
    Private unk_6 As Double
    Private unk_7 As Double
    Private unk_8 As Double
    Private unk_9 As Double
    Private unk_10 As Double

    ''' <summary>
    ''' The element passed to the constructor. Save writes back into this same node and GetXmlNode
    ''' hands it out, so edits reach the owning document only after Save has run.
    ''' </summary>
    Private xmlNode As Xml.XmlNode
    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        xmlNode = _xmlNode
        Dim xmlTemp As Xml.XmlNode, xmlNext As Xml.XmlNode
        ' Expects the first child to be the first of seven group elements, each with at least one
        ' child. Nothing is checked before .FirstChild or .NextSibling, so a missing node at any
        ' step throws NullReferenceException.
        xmlNext = xmlNode.FirstChild

        xmlTemp = xmlNext.FirstChild
        TextFileName1 = CenteLine.GetValue(xmlTemp)
        ' The Shared entry is optional and is read only when the group has a second child.
        If Not xmlTemp.NextSibling Is Nothing Then Shared1 = CenteLine.GetValue(xmlTemp.NextSibling)

        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName2 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared2 = CenteLine.GetValue(xmlTemp.NextSibling)

        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName3 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared3 = CenteLine.GetValue(xmlTemp.NextSibling)

        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName4 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared4 = CenteLine.GetValue(xmlTemp.NextSibling)


        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName5 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared5 = CenteLine.GetValue(xmlTemp.NextSibling)


        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName6 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared6 = CenteLine.GetValue(xmlTemp.NextSibling)

        xmlNext = xmlNext.NextSibling
        xmlTemp = xmlNext.FirstChild
        textFileName7 = CenteLine.GetValue(xmlTemp)
        If Not xmlTemp.NextSibling Is Nothing Then Shared7 = CenteLine.GetValue(xmlTemp.NextSibling)

        ' After the seven groups come thirteen single-value siblings: red, green, blue, then the
        ' ten doubles. The element therefore needs at least twenty children in total.
        xmlNext = xmlNext.NextSibling
        red = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        green = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        blue = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_1 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_2 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_3 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_4 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_5 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_6 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_7 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_8 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_9 = CenteLine.GetValue(xmlNext)

        xmlNext = xmlNext.NextSibling
        unk_10 = CenteLine.GetValue(xmlNext)

    End Sub

#Region "Get Property Values"

#Region "Getters Tex. File"
    ''' <summary>
    ''' These functions declare no return type, so each returns Object, and callers receive the
    ''' field's String, Integer or Double value boxed.
    ''' </summary>
    Public Function GetTexFileName1()
        Return TextFileName1
    End Function
    Public Function GetShared1()
        Return Shared1
    End Function
    Public Function GetTexFileName2()
        Return textFileName2
    End Function
    Public Function GetTexFileName3()
        Return textFileName3
    End Function
    Public Function GetTexFileName4()
        Return textFileName4
    End Function
    Public Function GetTexFileName5()
        Return textFileName5
    End Function
    Public Function GetTexFileName6()
        Return textFileName6
    End Function
    Public Function GetTexFileName7()
        Return textFileName7
    End Function
    Public Function GetRed()
        Return red
    End Function
    Public Function GetGreen()
        Return green
    End Function
    Public Function GetBlue()
        Return blue
    End Function
#End Region

    ''' <summary>
    ''' The double getters follow the read order, so GetUnk1 returns the first node after blue and
    ''' GetUnk10 the last.
    ''' </summary>
    Public Function GetUnk1()
        Return unk_1
    End Function
    Public Function GetUnk2()
        Return unk_2
    End Function
    Public Function GetUnk3()
        Return unk_3
    End Function
    Public Function GetUnk4()
        Return unk_4
    End Function
    Public Function GetUnk5()
        Return unk_5
    End Function
    Public Function GetUnk6()
        Return unk_6
    End Function
    Public Function GetUnk7()
        Return unk_7
    End Function
    Public Function GetUnk8()
        Return unk_8
    End Function
    Public Function GetUnk9()
        Return unk_9
    End Function
    Public Function GetUnk10()
        Return unk_10
    End Function
#End Region

    ''' <summary>
    ''' Adds 27 rows, label in the first column and value as a subitem, in the same order the
    ''' constructor reads them. Subitems are attached by absolute index 0 to 26, so the ListView
    ''' must be empty on entry. If it already has rows, the values land on the old rows instead of
    ''' the new labels.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As Windows.Forms.ListView)
        _lv.Items.Add("Tex. File 1")
        _lv.Items(0).SubItems.Add(TextFileName1)
        _lv.Items.Add("Shared 1")
        _lv.Items(1).SubItems.Add(Shared1)

        _lv.Items.Add("Tex. File 2")
        _lv.Items(2).SubItems.Add(textFileName2)
        _lv.Items.Add("Shared 2")
        _lv.Items(3).SubItems.Add(Shared2)

        _lv.Items.Add("Tex. File 3")
        _lv.Items(4).SubItems.Add(textFileName3)
        _lv.Items.Add("Shared 3")
        _lv.Items(5).SubItems.Add(Shared3)

        _lv.Items.Add("Tex. File 4")
        _lv.Items(6).SubItems.Add(textFileName4)
        _lv.Items.Add("Shared 4")
        _lv.Items(7).SubItems.Add(Shared4)

        _lv.Items.Add("Tex. File 5")
        _lv.Items(8).SubItems.Add(textFileName5)
        _lv.Items.Add("Shared 5")
        _lv.Items(9).SubItems.Add(Shared5)

        _lv.Items.Add("Tex. File 6")
        _lv.Items(10).SubItems.Add(textFileName6)
        _lv.Items.Add("Shared 6")
        _lv.Items(11).SubItems.Add(Shared6)

        _lv.Items.Add("Tex. File 7")
        _lv.Items(12).SubItems.Add(textFileName7)
        _lv.Items.Add("Shared 7")
        _lv.Items(13).SubItems.Add(Shared7)


        _lv.Items.Add("Red")
        ' Integer and Double values are passed where SubItems.Add takes a String and are converted
        ' to text implicitly, so a blue of 1 shows as "1".
        _lv.Items(14).SubItems.Add(red)
        _lv.Items.Add("Green")
        _lv.Items(15).SubItems.Add(green)
        _lv.Items.Add("Blue")
        _lv.Items(16).SubItems.Add(blue)

        _lv.Items.Add("Unk 1")
        _lv.Items(17).SubItems.Add(unk_1)
        _lv.Items.Add("Unk 2")
        _lv.Items(18).SubItems.Add(unk_2)
        _lv.Items.Add("Unk 3")
        _lv.Items(19).SubItems.Add(unk_3)
        _lv.Items.Add("Unk 4")
        _lv.Items(20).SubItems.Add(unk_4)
        _lv.Items.Add("Unk 5")
        _lv.Items(21).SubItems.Add(unk_5)
        _lv.Items.Add("Unk 6")
        _lv.Items(22).SubItems.Add(unk_6)
        _lv.Items.Add("Unk 7")
        _lv.Items(23).SubItems.Add(unk_7)
        _lv.Items.Add("Unk 8")
        _lv.Items(24).SubItems.Add(unk_8)
        _lv.Items.Add("Unk 9")
        _lv.Items(25).SubItems.Add(unk_9)
        _lv.Items.Add("Unk 10")
        _lv.Items(26).SubItems.Add(unk_10)
    End Sub
    ''' <summary>
    ''' Matches a row label from LoadListView and stores the edited text in the matching field. A
    ''' label not listed, such as "Shared" alone, changes nothing, and the ListView row is not
    ''' refreshed here. String fields take the text as given, while numeric fields go through CInt
    ''' or CDbl. For example, CInt("2.5") rounds to 2 under banker's rounding. Text like "abc"
    ''' throws, and the Catch turns that into a message box, leaving the field at its previous
    ''' value.
    ''' </summary>
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
        Try
            Select Case _prop
                Case "Tex. File 1"
                    TextFileName1 = _editValue
                Case "Shared 1"
                    Shared1 = _editValue
                Case "Tex. File 2"
                    textFileName2 = _editValue
                Case "Tex. File 3"
                    textFileName3 = _editValue
                Case "Tex. File 4"
                    textFileName4 = _editValue
                Case "Tex. File 5"
                    textFileName5 = _editValue
                Case "Tex. File 6"
                    textFileName6 = _editValue
                Case "Tex. File 7"
                    textFileName7 = _editValue
                Case "Shared 2"
                    Shared2 = _editValue
                Case "Shared 3"
                    Shared3 = _editValue
                Case "Shared 4"
                    Shared4 = _editValue
                Case "Shared 5"
                    Shared5 = _editValue
                Case "Shared 6"
                    Shared6 = _editValue
                Case "Shared 7"
                    Shared7 = _editValue
                Case "Red"
                    red = CInt(_editValue)
                Case "Green"
                    green = CInt(_editValue)
                Case "Blue"
                    blue = CInt(_editValue)
                Case "Unk 1"
                    unk_1 = CDbl(_editValue)
                Case "Unk 2"
                    unk_2 = CDbl(_editValue)
                Case "Unk 3"
                    unk_3 = CDbl(_editValue)
                Case "Unk 4"
                    unk_4 = CDbl(_editValue)
                Case "Unk 5"
                    unk_5 = CDbl(_editValue)
                Case "Unk 6"
                    unk_6 = CDbl(_editValue)
                Case "Unk 7"
                    unk_7 = CDbl(_editValue)
                Case "Unk 8"
                    unk_8 = CDbl(_editValue)
                Case "Unk 9"
                    unk_9 = CDbl(_editValue)
                Case "Unk 10"
                    unk_10 = CDbl(_editValue)
            End Select
        Catch ex As Exception
            ' The exception itself is discarded, so the message does not say which field failed or
            ' why.
            MsgBox("Error Occured")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the hint text for a row label. Any label not listed, including "Unk 1" to "Unk 10",
    ''' gets an empty string.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        Dim _string As String = ""
        Select Case _prop
            Case "Tex. File 1", "Tex. File 2", "Tex. File 3", "Tex. File 4", "Tex. File 5", "Tex. File 6", "Tex. File 7"
                _string = "Name of Mips"
            Case "Red", "Green", "Blue"
                _string = "Always seen them at 1, not sure what happens if set to 0"
            ' "Shared" without a number also matches here, although LoadListView never creates a
            ' row with that label.
            Case "Shared", "Shared 1", "Shared 2", "Shared 3", "Shared 4", "Shared 5", "Shared 6", "Shared 7"
                _string = "From Shared Directory"
        End Select
        Return _string
    End Function

    ''' <summary>
    ''' Writes every field back in the order the constructor read them, so the element must still
    ''' have the same child layout. The file name always goes into the group's first child. The
    ''' Shared value is written in place only when a second child exists and has a child node of its
    ''' own. Otherwise a new Shared element is built and either replaces the childless second child
    ''' or is appended when there is none.
    ''' </summary>
    Public Sub Save()
        Dim xmlCur As Xml.XmlNode, xmlTemp As Xml.XmlNode, xmlNext As Xml.XmlNode, hasValue As Boolean
        xmlNext = xmlNode.FirstChild

        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, TextFileName1, False)
        xmlCur = xmlTemp.NextSibling
        ' hasValue is set to true here to mean "a new Shared element is still needed". It is
        ' cleared once the value has been written in place.
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared1, False)
            hasValue = False
        End If
        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            ' Example: with Shared1 = "abc" the string is "<root><Shared>abc</Shared></root>", and
            ' the root's first child is the new Shared element. A Nothing value concatenates as
            ' empty text, giving an empty Shared element. A value containing "<" or "&" makes
            ' LoadXml throw, because the text is not escaped.
            xmlStr = "<root>" & _
            "<Shared>" & Shared1 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            ' The parsed node belongs to the temporary document, so ImportNode makes a deep copy
            ' owned by the target document. ReplaceChild and AppendChild reject nodes that belong
            ' to another document.
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            ' Both branches touch only children of this group element, so the sibling walk across
            ' the groups and value nodes keeps the positions the constructor expects.
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If
        ' Groups two to seven repeat the same steps against their own file name and Shared fields.
        xmlNext = xmlNext.NextSibling


        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName2, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared2, False)
            hasValue = False
        End If

        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared2 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        xmlNext = xmlNext.NextSibling


        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName3, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared3, False)
            hasValue = False
        End If

        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared3 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        xmlNext = xmlNext.NextSibling


        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName4, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared4, False)
            hasValue = False
        End If

        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared4 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        xmlNext = xmlNext.NextSibling


        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName5, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared5, False)
            hasValue = False
        End If

        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared5 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        xmlNext = xmlNext.NextSibling


        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName6, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared6, False)
            hasValue = False
        End If

        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared6 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        xmlNext = xmlNext.NextSibling

        xmlTemp = xmlNext.FirstChild
        CenteLine.SetValue(xmlTemp, textFileName7, False)
        xmlCur = xmlTemp.NextSibling
        hasValue = True

        If Not xmlCur Is Nothing AndAlso Not xmlCur.FirstChild Is Nothing Then
            CenteLine.SetValue(xmlCur, Shared7, False)
            hasValue = False
        End If


        If hasValue = True Then
            Dim xmlD As New Xml.XmlDocument, xmlStr As String
            xmlStr = "<root>" & _
            "<Shared>" & Shared7 & "</Shared>" & _
            "</root>"
            xmlD.LoadXml(xmlStr)
            Dim xmlTempImp As Xml.XmlNode = xmlD.DocumentElement.FirstChild
            xmlTempImp = xmlNode.OwnerDocument.ImportNode(xmlTempImp, True)
            If Not xmlCur Is Nothing Then
                xmlNext.ReplaceChild(xmlTempImp, xmlCur)
            Else
                xmlNext.AppendChild(xmlTempImp)
            End If
        End If


        ' After the seventh group, xmlNext moves straight onto the red node. The value nodes are
        ' written directly rather than through a child, matching how the constructor read them.
        xmlNext = xmlNext.NextSibling

        ' CStr formats with the current culture, so a double such as 0.5 becomes "0,5" where the
        ' comma is the decimal separator.
        CenteLine.SetValue(xmlNext, CStr(red), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(green), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(blue), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_1), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_2), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_3), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_4), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_5), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_6), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_7), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_8), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_9), False)

        xmlNext = xmlNext.NextSibling
        CenteLine.SetValue(xmlNext, CStr(unk_10), False)
    End Sub

    Public Sub Paste(ByVal _paste As Windows.Forms.TreeNode)

    End Sub

    ''' <summary>
    ''' Returns the same element this object edits, typed as Object. Its content reflects field
    ''' edits only after Save.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlNode
    End Function
End Class
