Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives the winconvx main form through its own controls and checks the files it writes; xUnit
''' builds a new instance for each test, so each test gets its own temporary folder.
''' </summary>
Public Class WinconvxTests
    Implements IDisposable

    ''' <summary>
    ''' A random name under the temp path, created only when a test calls NewFolder, so tests that
    ''' write no files leave nothing behind.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ' A 3D Studio file holding one triangle: main, editor, named object, mesh, vertices, faces.
    Private Shared Sub WriteTriangle3ds(ByVal sFile As String)
        ' A vertex count of 3 as a 16-bit value, then nine 4-byte floats for (0,0,0), (1,0,0) and
        ' (0,1,0): a body of 2 + 36 = 38 bytes, so the chunk is 44 bytes long.
        Dim verts As Byte() = Chunk(&H4110, BitConverter.GetBytes(3S), _
            Floats(0, 0, 0, 1, 0, 0, 0, 1, 0))
        ' One face: a count of 1, the vertex indices 0, 1 and 2, and a fourth 16-bit word of 0,
        ' each two bytes, so the body is 10 bytes and the chunk is 16.
        Dim faces As Byte() = Chunk(&H4120, BitConverter.GetBytes(1S), BitConverter.GetBytes(0S), _
            BitConverter.GetBytes(1S), BitConverter.GetBytes(2S), BitConverter.GetBytes(0S))
        ' The object name is written with a terminating zero byte, and the mesh chunk nests the
        ' vertex chunk before the face chunk.
        Dim obj As Byte() = Chunk(&H4000, Text.Encoding.ASCII.GetBytes("tri" & Chr(0)), Chunk(&H4100, verts, faces))
        File.WriteAllBytes(sFile, Chunk(&H4D4D, Chunk(&H3D3D, obj)))
    End Sub

    ''' <summary>
    ''' Builds a chunk as a 2-byte id, then a 4-byte length that counts the 6 header bytes too, then
    ''' the parts in order; chunks nest by passing one chunk's bytes as a part of another.
    ''' </summary>
    Private Shared Function Chunk(ByVal id As Integer, ByVal ParamArray parts As Byte()()) As Byte()
        Dim body As New List(Of Byte)
        For Each part As Byte() In parts
            body.AddRange(part)
        Next
        ' The length is taken before anything is inserted, so it is body + 6; for the faces chunk
        ' that is 10 + 6 = 16. It is inserted first so that the id, inserted next at position 0,
        ' ends up in front of it.
        body.InsertRange(0, BitConverter.GetBytes(body.Count + 6))
        body.InsertRange(0, BitConverter.GetBytes(CShort(id)))
        Return body.ToArray()
    End Function

    ''' <summary>
    ''' Packs the floats back to back, 4 bytes each, in the machine's byte order.
    ''' </summary>
    Private Shared Function Floats(ByVal ParamArray values As Single()) As Byte()
        Dim bytes As New List(Of Byte)
        For Each v As Single In values
            bytes.AddRange(BitConverter.GetBytes(v))
        Next
        Return bytes.ToArray()
    End Function

    Private Function NewFolder(ByVal sName As String) As String
        Return Directory.CreateDirectory(Path.Combine(dir, sName)).FullName
    End Function

    ''' <summary>
    ''' Deletes the folder and everything the test wrote into it, and only if some test created it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
    End Sub

    ' Clicks Convert (button or menu item) and returns the texts of the message boxes it showed.
    Private Shared Function ClickConvert(ByVal item As Object) As List(Of String)
        ' The driver is live while the click runs, so any modal box the click opens is handled and
        ' its text recorded instead of blocking the test.
        Using closer As New ModalDriver
            ' Called late-bound, so the same helper serves both the Button and the MenuItem, each
            ' of which has its own PerformClick.
            CallByName(item, "PerformClick", CallType.Method)
            Return closer.Texts
        End Using
    End Function

    <Fact>
    Public Sub ConvertsOne3dsFile()
        Dim sSrc As String = NewFolder("in"), sDest As String = NewFolder("out")
        WriteTriangle3ds(Path.Combine(sSrc, "ship.3ds"))
        Using f As New winconvx.frmMain
            f.Show()
            f.chkSingleMesh.Checked = True
            f.chkSaveText.Checked = True
            f.txtSrc.Text = Path.Combine(sSrc, "ship.3ds")
            f.txtDest.Text = sDest
            ' An empty list means the conversion ran without showing any message box.
            Assert.Empty(ClickConvert(f.CmdConvert))
        End Using
        Assert.Contains("Mesh", File.ReadAllText(Path.Combine(sDest, "ship.x")))
    End Sub

    <Fact>
    Public Sub ConvertsFolderIntoEmptyPickedDestination()
        Dim sSrc As String = NewFolder("in"), sDest As String = NewFolder("out")
        WriteTriangle3ds(Path.Combine(sSrc, "ship.3ds"))
        WriteTriangle3ds(Path.Combine(sSrc, "boat.3ds"))
        Using f As New winconvx.frmMain
            f.Show()
            f.chkConvertFolder.Checked = True
            f.txtSrc.Text = sSrc
            ' As the folder dialog leaves it: with a trailing separator.
            f.txtDest.Text = sDest & "\"
            ' The count in the message shows that both source files were converted, even though
            ' the destination was given with a trailing separator.
            Assert.Equal({"Finished converting 2 file(s)..."}, ClickConvert(f.mnuConvert))
        End Using
        Assert.True(File.Exists(Path.Combine(sDest, "ship.x")))
        Assert.True(File.Exists(Path.Combine(sDest, "boat.x")))
    End Sub

    <Fact>
    Public Sub RefusesMissingDestination()
        Dim sSrc As String = NewFolder("in")
        WriteTriangle3ds(Path.Combine(sSrc, "ship.3ds"))
        Using f As New winconvx.frmMain
            f.Show()
            f.txtSrc.Text = Path.Combine(sSrc, "ship.3ds")
            f.txtDest.Text = Path.Combine(sSrc, "missing")
            Assert.Equal({"The specified destination path could not be found."}, ClickConvert(f.CmdConvert))
        End Using
        ' The source folder still holds only ship.3ds, so the refused conversion wrote no output
        ' file next to it.
        Assert.Equal(1, Directory.GetFiles(sSrc).Length)
    End Sub

    <Fact>
    Public Sub ResetEverythingRestoresSingleFileMode()
        Using f As New winconvx.frmMain
            f.Show()
            ' Sets folder mode through CheckState rather than Checked, and changes the menu, tab
            ' and text, so the reset has something to undo in each area.
            f.chkConvertFolder.CheckState = CheckState.Checked
            f.chkSingleMesh.Checked = True
            f.mnuHideDOS.PerformClick()
            f.TabControl1.SelectedTab = f.TabConvxof
            f.txtSrc.Text = "in"
            f.mnuResetAll.PerformClick()
            Assert.Equal("Source File:", f.GroupSrc.Text)
            Assert.Equal("&Convert File", f.CmdConvert.Text)
            Assert.False(f.chkSingleMesh.Checked Or f.mnuHideDOS.Checked)
            Assert.Same(f.TabConv3ds, f.TabControl1.SelectedTab)
            Assert.Equal("", f.txtSrc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TabOptionsBuildSwitchesAndDefaultClearsThem()
        ' The switch builder is private, so it is called through reflection; it reads the options
        ' of whichever tab is selected.
        Dim switches As MethodInfo = GetType(winconvx.frmMain).GetMethod("GetCommandLineSwitches", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using f As New winconvx.frmMain
            f.Show()
            f.chkSingleMesh.Checked = True
            f.chkChangeMapExtension.Checked = True
            f.cboMapExtension.SelectedIndex = 2
            f.chkFaceColorAlpha.Checked = True
            ' The value contains a quote, but the expected switch is -z"0.5", so the builder drops
            ' it from the value.
            f.txtFaceColorAlpha.Text = "0.""5"
            f.chkVerbose.Checked = True
            f.cboVerboseLevel.SelectedIndex = 3
            ' With the first tab selected, the options become -m, -e with the third extension
            ' entry, -z, and -v3 for verbose level index 3, in that order.
            Assert.Equal("-m -e""tga"" -z""0.5"" -v3", switches.Invoke(f, Nothing))
            f.cmdConv3dsDefault.PerformClick()
            Assert.Equal("", switches.Invoke(f, Nothing))

            ' Switching to this tab makes the builder read the x options instead, which the 3ds
            ' defaults left empty.
            f.TabControl1.SelectedTab = f.TabConvx
            f.chkXText.Checked = True
            f.chkXTemplate.Checked = True
            Assert.Equal("-t -s", switches.Invoke(f, Nothing))
            f.cmdConvxDefault.PerformClick()
            Assert.Equal("", switches.Invoke(f, Nothing))
        End Using
    End Sub

End Class
