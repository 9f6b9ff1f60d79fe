''' <summary>
''' Lists the file names from a track document's tsos collection, and on request scans the selected
''' files for byte runs ending in "mip", adding each distinct one to a second list. SetProp and
''' SetDocument must run before Show, because the Load handler reads both.
''' </summary>
Public Class frmTSOList
    Dim mainform As CL4Lib.CL4Mainform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmTSOList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim trk As CL4Lib.ClTrkDocument
        Dim counter As Integer

        trk = (GetDocument())
        Me.Text = trk.FileName
        ' tsos runs from 1 to tsoCount, so a zero count adds nothing. Each name also goes to the
        ' main form's output.
        For counter = 1 To trk.tsoCount
            lbTSOs.Items.Add(trk.tsos(counter).getFileName(""))
            mainform.OutputLine(trk.tsos(counter).getFileName(""))
        Next
        Me.bPaint = False
    End Sub

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f
    End Sub

    Private Sub btnOkay_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Me.Close()
    End Sub

    Private Sub BtnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Dim byt As Byte
        Dim indices As ListBox.SelectedIndexCollection
        Dim trk As CL4Lib.ClTrkDocument
        Dim tsoDir As String = CL4Lib.CenteLine.getTrackDir()
        Dim ms As IO.FileStream
        Dim reader As IO.BinaryReader
        Dim index, it As Integer
        Dim bytesArray() As Byte

        Dim mipName As String
        Dim startpos, endpos As Integer

        trk = Me.GetDocument()
        indices = lbTSOs.SelectedIndices
        lbMIPs.Items.Clear()
        For index = 0 To indices.Count - 1
            Dim tsoHandle As String
            ' Selected indices start at 0 while tsos starts at 1, hence the +1.
            tsoHandle = trk.tsos(indices.Item(index) + 1).getFileName("")
            If IO.File.Exists(tsoDir & "\" & tsoHandle) Then
                ms = IO.File.OpenRead(tsoDir & "\" & tsoHandle)
                reader = New IO.BinaryReader(ms)
                Try
                Do

                    'find mips name
                    If ms.Position < ms.Length - 3 Then
                        ' The guard leaves at least four unread bytes, so the reads for "i" and
                        ' "p" can't pass the end.
                        byt = reader.ReadByte()
                        'first find "mip"
                        If byt = 109 Then
                            byt = reader.ReadByte()
                            If byt = 105 Then
                                byt = reader.ReadByte()
                                If byt = 112 Then
                                    'then find char(0) and read back until another char(0) (read ones for 3dos file)
                                    startpos = ms.Position
                                    ' startpos is just past "p"; stepping back one makes the
                                    ' backward scan start on "p".
                                    ms.Seek(-1, IO.SeekOrigin.Current)
                                    Do
                                        byt = reader.ReadByte()
                                        If byt = 0 Then
                                            Exit Do
                                        End If
                                        ' A nonzero byte at offset 0 means no zero was found, so
                                        ' the name starts at the file's beginning.
                                        If ms.Position = 1 Then
                                            ms.Seek(0, IO.SeekOrigin.Begin)
                                            Exit Do
                                        End If
                                        ' Backs over the byte just read and one more, moving one
                                        ' byte toward the start per pass.
                                        ms.Seek(-2, IO.SeekOrigin.Current)
                                    Loop
                                    endpos = ms.Position
                                    ' Example: bytes 0,"a","b","c","m","i","p" at offsets 0–6 give
                                    ' startpos 7 and endpos 1, so "abcmip" is read and scanning
                                    ' resumes after the match.
                                    bytesArray = reader.ReadBytes(startpos - endpos)

                                    For it = 0 To startpos - endpos - 1
                                        mipName = mipName & Chr(CStr(bytesArray(it)))
                                    Next

                                    ' IndexOf gives -1 when absent, so each name is listed once
                                    ' across all selected files.
                                    it = lbMIPs.Items.IndexOf(mipName)
                                    If it = -1 Then
                                        lbMIPs.Items.Add(mipName)
                                    End If
                                    mipName = Nothing

                                End If
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                Finally
                    ' Closes the reader even when a read throws.
                    reader.Close()
                End Try
            Else
                lbMIPs.Items.Add("Couldn't find " & tsoHandle & ". Maybe it's shared?")
            End If
        Next
    End Sub
End Class
