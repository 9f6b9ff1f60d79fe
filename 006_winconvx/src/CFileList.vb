' Keeps the names of the files in one folder that match one or more semicolon-separated wildcard
' patterns. Setting Filter splits the pattern string into m_Filters. Setting Path or Filter
' re-runs Refresh once the other has a value, and Refresh rebuilds the list with one Dir scan per
' pattern. Callers read the names by 1-based index or by enumeration.
Option Strict On

Public Class CFileList
    Implements IEnumerable

    ''' <summary>
    ''' A keyless, 1-based Collection, so a file that matches two patterns is stored twice.
    ''' </summary>
    Private m_oFiles As New Collection

    Private m_sPath As String
    Private m_sFilter As String
    ''' <summary>
    ''' Has spare slots; only the first m_NumFilters entries are valid.
    ''' </summary>
    Private m_Filters() As String
    Private m_NumFilters As Integer


    Public Sub New(Optional ByVal sPath As String = "", Optional ByVal sFilter As String = "")
        ' Path's setter skips Refresh here because the filter is still unset; Filter's setter
        ' refreshes, and Refresh then runs once more.
        Path = sPath
        Filter = sFilter
        Refresh()
    End Sub

    Public Function Refresh() As Integer
        Dim bFinished As Boolean = False
        Dim f As Integer
        Dim fn As String

        ' Guarantees the separator so patterns can be appended directly.
        If Not m_sPath.EndsWith("\") Then m_sPath += "\"

        Try
            ' Returns before Clear, so a missing folder leaves the previous list in place.
            If Dir(m_sPath, FileAttribute.Directory) = "" Then Return 0
        Catch ex As Exception
            Return 0
        End Try

        Clear()

        For f = 0 To m_NumFilters - 1

            ' Dir with a pattern starts a new search, and each Dir() without arguments returns
            ' that search's next match until it returns "".
            fn = Dir(m_sPath & m_Filters(f))
            If fn <> "" Then
                m_oFiles.Add(fn)

                bFinished = False
                Do While Not bFinished
                    fn = Dir()
                    If fn <> "" Then
                        m_oFiles.Add(fn)
                    Else
                        bFinished = True
                    End If
                Loop
            End If

        Next

        Return Count
    End Function

    Public Function GetFilename(ByVal iFile As Integer) As String
        If m_oFiles.Count = 0 Then Return ""
        Try
            ' The index is 1-based; an out-of-range index throws, which is caught and turned into
            ' "".
            Return CType(m_oFiles(iFile), String)
        Catch
            Return ""
        End Try
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Dim iCount As Integer
            iCount = m_oFiles.Count
            Return iCount
        End Get
    End Property

    Public Property Path() As String
        Get
            Return m_sPath
        End Get
        Set(ByVal Value As String)
            m_sPath = Value
            If m_sPath = "" Then
                ' An empty path falls back to the application's startup folder.
                m_sPath = Application.StartupPath
            End If
            If m_sFilter <> "" Then Refresh()
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return m_sFilter
        End Get
        Set(ByVal Value As String)
            Dim iPos As Integer
            Dim sTmp As String

            m_sFilter = Value
            ' An empty filter means all files.
            If m_sFilter = "" Then m_sFilter = "*.*"

            m_NumFilters = 0
            ' The array is kept two slots larger than the count so the final pattern after the
            ' last ";" always fits.
            ReDim m_Filters(1)

            sTmp = m_sFilter
            iPos = InStr(sTmp, ";", CompareMethod.Text)
            If iPos = 0 Then
                m_Filters(0) = sTmp
                m_NumFilters = 1
            Else
                ' For "*.txt;*.log", the first pass stores "*.txt" and leaves "*.log" in sTmp with
                ' no ";", so the loop ends and the code below stores it, giving 2 filters.
                Do While iPos > 0
                    m_Filters(m_NumFilters) = Left(sTmp, iPos - 1)
                    m_NumFilters += 1
                    ReDim Preserve m_Filters(m_NumFilters + 1)
                    sTmp = Mid(sTmp, iPos + 1)
                    iPos = InStr(sTmp, ";", CompareMethod.Text)
                Loop

                ' A trailing ";" leaves an empty remainder, which is not stored.
                If sTmp <> "" Then
                    m_Filters(m_NumFilters) = sTmp
                    m_NumFilters += 1
                End If
            End If

            If m_sPath <> "" Then Refresh()
        End Set
    End Property

    Public ReadOnly Property FilterCount() As Integer
        Get
            Return m_NumFilters
        End Get
    End Property

#Region "Private Implementation"
    Private Sub Clear()
        Do While m_oFiles.Count > 0
            ' Always removes the first item, since indexes shift down after each removal.
            m_oFiles.Remove(1)
        Loop
    End Sub

#End Region

#Region "IEnumerable Implementation"
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Yields the names as Objects in the order Refresh added them.
        Return m_oFiles.GetEnumerator()
    End Function
#End Region

End Class
