Imports System.IO
Imports Xunit

' A hand-made track: the root's first child is the track description, whose last child holds
' the SegmentDescriptor elements; two straights of 100 and 250 and two TSO models.
Friend Module TestTrack

    ''' <summary>
    ''' Builds a straight segment along x from sx to ex, with y and orientation zero. Its length is
    ''' ex − sx, so Straight(100, 350) is 250 long. The walls text is placed just before the closing
    ''' tag, so a caller can add child elements to the descriptor.
    ''' </summary>
    Public Function Straight(ByVal sx As Integer, ByVal ex As Integer, Optional ByVal walls As String = "") As String
        Return "<SegmentDescriptor><segment_type>0</segment_type><sx>" & sx & "</sx><sy>0</sy><so>0</so>" &
            "<ex>" & ex & "</ex><ey>0</ey><eo>0</eo><b1>0</b1><b2>0</b2>" & walls & "</SegmentDescriptor>"
    End Function

    ''' <summary>
    ''' Every TSO sits at x 1, y 2 with no rotation, so the two references in the track differ only
    ''' in their model file name.
    ''' </summary>
    Private Function Tso(ByVal model As String) As String
        Return "<TSO><x>1</x><y>2</y><z>0</z><zr>0</zr><yr>0</yr><xr>0</xr><File><Name>" & model & "</Name></File></TSO>"
    End Function

    ''' <summary>
    ''' Writes the fixed track to test.xtf in the given folder, replacing any earlier copy, and
    ''' returns the full path. The straights chain from 0 to 100 and from 100 to 350, which is where
    ''' the tests' expected track length of 350 comes from.
    ''' </summary>
    Public Function Write(ByVal dir As String) As String
        Dim file As String = Path.Combine(dir, "test.xtf")
        IO.File.WriteAllText(file, "<Track><TrackDescription><gps>0</gps><night>0</night><red>1</red><green>2</green>" &
            "<blue>3</blue><north>0</north><TSOReferences>" & Tso("tree.3do") & Tso("house.3do") & "</TSOReferences>" &
            "<Segments>" & Straight(0, 100) & Straight(100, 350) & "</Segments></TrackDescription></Track>")
        Return file
    End Function

    Public Function NewDir() As String
        ' A random file name under the temp path gives each caller a folder of its own. It is
        ' created before returning so files can be written into it at once.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' The editor's main window as its start sets it up: an output list and a file tab control.
    Public Function NewMainform() As CL4Lib.CL4Mainform
        ' The tab control is added to the form's own controls as well as handed to SetFileTab.
        ' That is how the tests find it, by type among f.Controls.
        Dim f As New CL4Lib.CL4Mainform
        f.SetOutputWindow(New ListBox)
        Dim tabs As New Crownwood.Magic.Controls.TabControl
        f.Controls.Add(tabs)
        f.SetFileTab(tabs)
        Return f
    End Function

    ''' <summary>
    ''' Each call rewrites test.xtf in dir, opens it through the XTF plug-in against the given
    ''' window, and returns the document the plug-in holds afterwards.
    ''' </summary>
    Public Function Open(ByVal f As CL4Lib.CL4Mainform, ByVal dir As String) As CL4Lib.ClTrkDocument
        Dim plugIn As New CL4StdPlugIns.OpenTrackXTF
        plugIn.OpenFile(Write(dir), f)
        Return plugIn.GetDocument()
    End Function
End Module

Public Class CL4StdPlugInsTests
    Inherits InTempFolder

    ''' <summary>
    ''' Expects two segments, two TSOs and a length of 350 to six decimal places. It also expects
    ''' exactly one tab, titled with the bare file name and holding a TrackForm bound to the very
    ''' same document object, and "Track Loaded." as the newest output line.
    ''' </summary>
    <Fact>
    Public Sub OpenFileReadsTrackAndAddsTab()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = Open(f, dir)
            Assert.Equal(2, doc.segCount)
            Assert.Equal(2, doc.tsoCount)
            Assert.Equal(350.0, doc.trkLen, 6)
            ' Single fails the test on a second tab control or tab page as well as on none, so
            ' opening must add exactly one.
            Dim tabs As TabControl = f.Controls.OfType(Of TabControl).Single()
            Assert.Equal("test.xtf", tabs.TabPages.Cast(Of TabPage).Single().Text)
            Dim view As CL4StdPlugIns.TrackForm = tabs.TabPages(0).Controls.OfType(Of CL4StdPlugIns.TrackForm).Single()
            Assert.Same(doc, view.GetDocument())
            Assert.Equal("Track Loaded.", f.lbOutput.Items(f.lbOutput.Items.Count - 1))
        End Using
    End Sub

    ''' <summary>
    ''' Each form type is built through its parameterless constructor. The case passes when
    ''' construction throws nothing, and Using disposes the form so no window outlives the case.
    ''' </summary>
    <Theory>
    <InlineData(GetType(CL4StdPlugIns.frmBankEdit))>
    <InlineData(GetType(CL4StdPlugIns.frmBankTransEdit))>
    <InlineData(GetType(CL4StdPlugIns.frmEditValue))>
    <InlineData(GetType(CL4StdPlugIns.frmMipFactor))>
    <InlineData(GetType(CL4StdPlugIns.frmTrackGenEdit))>
    <InlineData(GetType(CL4StdPlugIns.frmTrackImageDir))>
    <InlineData(GetType(CL4StdPlugIns.frmTrackWiz3))>
    <InlineData(GetType(CL4StdPlugIns.frmSegmentEdit))>
    <InlineData(GetType(CL4StdPlugIns.frmLPEdit))>
    <InlineData(GetType(CL4StdPlugIns.frmXSectionAltEdit))>
    Public Sub FormResourcesLoad(ByVal formType As Type)
        Using f As Form = CType(Activator.CreateInstance(formType), Form)
            Assert.NotNull(f)
        End Using
    End Sub

End Class

Public Class TrackFormMenuTests
    Inherits InTempFolder

    ' The context menus open at this moment (Mono keeps every tool strip in ToolStripManager).
    Private Shared Function OpenMenus() As IEnumerable(Of ContextMenuStrip)
        ' Reads the private static toolstrips list of ToolStripManager by reflection. If no field
        ' of that name exists, field is Nothing and the next line throws.
        Dim field = GetType(ToolStripManager).GetField("toolstrips", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' Entries whose target has been collected yield Nothing, which OfType drops. Only visible
        ' context menus are kept, and ToList fixes the set at the moment of the call.
        Return CType(field.GetValue(Nothing), List(Of WeakReference)).Select(Function(w) w.Target).OfType(Of ContextMenuStrip)().Where(Function(m) m.Visible).ToList()
    End Function

    <Fact>
    Public Sub RightClickMenuTogglesXSections()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Open(f, dir)
            f.Show()
            Dim view As CL4StdPlugIns.TrackForm = f.Controls.OfType(Of TabControl).Single().TabPages(0).Controls.OfType(Of CL4StdPlugIns.TrackForm).Single()
            ' X-sections are expected to be drawn by default, so the menu item should start
            ' checked and a click should turn drawing off.
            Assert.True(view.bDrawX)
            Raise(view, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
            ' Single requires exactly one visible context menu after the right mouse-up, and First
            ' fails if it has no X-Sections item.
            Dim item As ToolStripMenuItem = OpenMenus().Single().Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "X-Sections")
            Assert.True(item.Checked)
            item.PerformClick()
            Assert.False(view.bDrawX)
        End Using
    End Sub

End Class
