''' <summary>
''' Holds a serializable project name and a list of file names in an array that grows with ReDim
''' Preserve. AddFile appends a name only when it is not already present. It returns -1 for a
''' duplicate and otherwise leaves the result at 0. RemoveFile blanks the first matching entry and
''' rebuilds the array from the entries that are not Nothing, which keeps their order. Removing the
''' only name leaves the list as Nothing.
''' </summary>
<Serializable()> _
Public Class ProjFile

	Private projName As String
	Private FileNames() As String
	Sub New()

	End Sub
	Public Sub SetProjName(ByVal _projName As String)
		projName = _projName
	End Sub
	Public Function GettProjName()
		GettProjName = projName
	End Function
	Public Function GetFileNames()
		GetFileNames = FileNames
	End Function
	Public Function AddFile(ByVal _filename As String) As Integer
		Dim i As Integer

		If Not FileNames Is Nothing Then
			For i = 0 To FileNames.GetUpperBound(0)
				If FileNames(i) = _filename Then
					AddFile = -1
					Exit Function
				End If
			Next
		End If
		If FileNames Is Nothing Then
			ReDim FileNames(0)
			FileNames(0) = _filename
		Else
			ReDim Preserve FileNames(FileNames.GetUpperBound(0) + 1)
			FileNames(FileNames.GetUpperBound(0)) = _filename
		End If
	End Function
	Public Function RemoveFile(ByVal _filename As String) As Integer
		Dim index As Integer = Array.IndexOf(FileNames, _filename)
		If (index >= 0) Then Array.Clear(FileNames, index, 1)
		Dim tempfilenames(FileNames.GetUpperBound(0)) As String, i As Integer
		Array.Copy(FileNames, tempfilenames, FileNames.Length)
		FileNames = Nothing
		For i = 0 To tempfilenames.GetUpperBound(0)
			If Not tempfilenames(i) Is Nothing Then
				If FileNames Is Nothing Then
					ReDim FileNames(0)
				Else
					ReDim Preserve FileNames(FileNames.GetUpperBound(0) + 1)
				End If
				FileNames(FileNames.GetUpperBound(0)) = tempfilenames(i)
			End If
		Next

	End Function


End Class
