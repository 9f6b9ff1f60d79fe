' Wraps an XML node whose first child holds a count and whose next four siblings hold coordinates.
' The constructor copies these into an array, and Save writes them back in the same order.
' LoadListView shows the values, and UpdateProp edits one of them by its label, so an edit reaches
' the XML only after Save is called.
Imports CL4Lib.CenteLine
Imports System.Xml
Imports System.Windows.Forms
Public Class MysteryCoord
	Private arraysize As Integer
	Private coords(4) As Double

	Private xmlNode As XmlNode
	Private bSet As Boolean
	Public Sub New(ByVal _xmlNode As XmlNode)
		xmlNode = _xmlNode
		Dim subnode As XmlNode
		subnode = xmlNode.FirstChild
		arraysize = CInt(GetValue(subnode))
		subnode = subnode.NextSibling

		' bSet is True only when coordinate nodes follow the count. When it is False, LoadListView
		' adds nothing and Save rewrites only the count.
		bSet = False
		If Not subnode Is Nothing Then
			coords(0) = CDbl(GetValue(subnode))
			subnode = subnode.NextSibling
			coords(1) = CDbl(GetValue(subnode))
			subnode = subnode.NextSibling
			coords(2) = CDbl(GetValue(subnode))
			subnode = subnode.NextSibling
			coords(3) = CDbl(GetValue(subnode))
			bSet = True
		End If
	End Sub
	'Returns coordinates, basically getting an array index
	Public Function getCoord(ByVal _coord As Double)
		' CInt rounds halves to the even integer, so both 1.5 and 2.5 read coords(2).
		getCoord = coords(CInt(_coord))
	End Function
	Public Sub LoadListView(ByVal _lv As ListView)

		If bSet Then

			' Subitems are attached by positions 0 to 3, which line up with these new rows only
			' when the list view starts empty.
			_lv.Items.Add("Coord 1")
			_lv.Items(0).SubItems.Add(CStr(coords(0)))
			_lv.Items.Add("Coord 2")
			_lv.Items(1).SubItems.Add(CStr(coords(1)))
			_lv.Items.Add("Coord 3")
			_lv.Items(2).SubItems.Add(CStr(coords(2)))
			_lv.Items.Add("Coord 4")
			_lv.Items(3).SubItems.Add(CStr(coords(3)))
		End If


	End Sub

	Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
		Dim something
		Try
			' Only the labels that LoadListView adds are matched, and any other label changes
			' nothing. A value that CDbl cannot convert leaves the coordinate unchanged and shows
			' a message.
			Select Case _prop
				Case "Coord 1"
					coords(0) = CDbl(_editValue)
				Case "Coord 2"
					coords(1) = CDbl(_editValue)
				Case "Coord 3"
					coords(2) = CDbl(_editValue)
				Case "Coord 4"
					coords(3) = CDbl(_editValue)
			End Select

		Catch ex As Exception
			something = ex
			MsgBox("Error Occured")

		End Try

	End Sub

	Public Function SetHint(ByVal _prop As String) As String
		Dim ret As String
		ret = ""
		SetHint = ret
	End Function
	Public Sub Save()
		Dim subnode As XmlNode
		subnode = xmlNode.FirstChild
		SetValue(subnode, CStr(arraysize), False)
		subnode = subnode.NextSibling
		If Not subnode Is Nothing AndAlso bSet Then
			SetValue(subnode, CStr(coords(0)), False)
			subnode = subnode.NextSibling
			SetValue(subnode, CStr(coords(1)), False)
			subnode = subnode.NextSibling
			SetValue(subnode, CStr(coords(2)), False)
			subnode = subnode.NextSibling
			SetValue(subnode, CStr(coords(3)), False)
		End If
	End Sub
	Public Sub Paste(ByVal _paste As TreeNode)
	End Sub
	Public Function GetXmlNode()
		GetXmlNode = xmlNode
	End Function

End Class
