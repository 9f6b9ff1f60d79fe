Imports System.IO
Imports System.Xml
Imports Xunit

' The W-section, TSO and TSD editors, each opened through its plug-in as the editor's main window
' does, on a hand-made track: two straights (0 to 100 and 100 to 350), the first with two walls
' and the second with one, one TSO and one TSD.
Public Class CL4SectionEditorsTests
    Implements IDisposable

    Private ReadOnly file As String = Path.Combine(NewDir(), "walls.xtf")

    ' The track's folder also holds the undo store's files.
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Path.GetDirectoryName(file), True)
    End Sub

    Private Shared Function Wall(ByVal lat As Integer) As String
        Dim s As String = "<W_SectionDescriptor>"
        For Each v As Integer In {lat, lat, 1, 0, 2, 2, 1, 1, 0, 0, 0, 0, 2049, 1, 0, 0}
            s &= "<v>" & v & "</v>"
        Next
        Return s & "<subsection><splitpoint></splitpoint><f/><f/><f/><f/><f/></subsection></W_SectionDescriptor>"
    End Function

    ''' <summary>Opens the track in a new main window; the returned window shows it.</summary>
    Private Function OpenTrack() As CL4Lib.CL4Mainform
        IO.File.WriteAllText(file, "<Track><TrackDescription><gps>0</gps><night>0</night><red>1</red><green>2</green>" &
            "<blue>3</blue><north>0</north><TrackDetails>" & CL4LibModelTests.TsdXml(50, 5) & "</TrackDetails><TSOReferences><TSO><x>1</x>" &
            "<y>2</y><z>0</z><zr>0</zr><yr>0</yr><xr>0</xr><File><Name>tree.3do</Name></File></TSO></TSOReferences>" &
            "<Segments>" & Straight(0, 100, Wall(5) & Wall(-5)) & Straight(100, 350, Wall(6)) & "</Segments>" &
            "</TrackDescription></Track>")
        ' The TSO's model is looked for in the track folder (there is none, so a cross stands for it).
        CL4Lib.CenteLine.setTrackDir(Path.GetDirectoryName(file))
        Dim f As CL4Lib.CL4Mainform = NewMainform()
        f.SetPropGrid(New PropertyGrid)
        Call New CL4StdPlugIns.OpenTrackXTF().OpenFile(file, f)
        f.Show()
        Return f
    End Function

    ''' <summary>The editor the plug-in put in the main window's last tab, that tab selected.</summary>
    Private Shared Function Editor(ByVal f As CL4Lib.CL4Mainform) As CL4StdPlugIns.TrackViewForm
        Dim tabs As TabControl = f.Controls.OfType(Of TabControl).Single()
        tabs.SelectedIndex = tabs.TabPages.Count - 1
        Return tabs.SelectedTab.Controls.OfType(Of CL4StdPlugIns.TrackViewForm).Single()
    End Function

    ''' <summary>The editor's tree or property list, which stand in its top panel.</summary>
    Private Shared Function Part(Of T As Control)(ByVal ed As Form) As T
        Return ed.Controls.OfType(Of Panel).SelectMany(Function(p) p.Controls.OfType(Of T)).Single()
    End Function

    ' Edits the property list's row of that name in frmEditValue.
    Private Shared Sub EditRow(ByVal lv As ListView, ByVal row As String, ByVal value As String)
        UiEvents.EditRow(lv, lv.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = row), value)
    End Sub

    Private Function Saved(ByVal xpath As String) As String
        Dim doc As New XmlDocument
        doc.Load(file)
        Return doc.SelectSingleNode(xpath).InnerText
    End Function

    <Theory>
    <InlineData(GetType(CL4StdPlugIns.WSectionEdit), "Start Height", "7", "//SegmentDescriptor[1]/W_SectionDescriptor[1]/v[5]")>
    <InlineData(GetType(CL4StdPlugIns.TSOEdit), "X", "42", "//TSO[1]/x")>
    <InlineData(GetType(CL4StdPlugIns.TSDEdit), "CL Offset", "-3", "//TSD[1]/V[2]")>
    Public Sub ValueEditReachesSavedTrack(ByVal plugIn As Type, ByVal row As String, ByVal value As String, ByVal xpath As String)
        Using f As CL4Lib.CL4Mainform = OpenTrack()
            CallByName(Activator.CreateInstance(plugIn), "PerformAction", CallType.Method, f)
            Dim ed As CL4StdPlugIns.TrackViewForm = Editor(f)
            Dim tree As TreeView = Part(Of TreeView)(ed)
            tree.SelectedNode = tree.Nodes(0).Nodes(0)
            EditRow(Part(Of ListView)(ed), row, value)
            ed.OnSave()
            Assert.Equal(value, Saved(xpath))
        End Using
    End Sub

    <Fact>
    Public Sub WallListsNeighboursUndoesEditAndGoesToNextSegment()
        Using f As CL4Lib.CL4Mainform = OpenTrack()
            Call New CL4StdPlugIns.WSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmWSectionEdit = Editor(f)
            Assert.Equal({"W-Section 1", "W-Section 2"}, ed.tvW.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ed.tvW.SelectedNode = ed.tvW.Nodes(0).Nodes(0)
            ' This wall beside the first wall of the previous segment (the track wraps round) and
            ' of the next one.
            Assert.Equal({"Start Lat", "5", "6", "6"}, ed.LVW.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            EditRow(ed.LVW, "Start Lat", "9")
            Assert.StartsWith("Where the wall starts", ed.sbHint.Text)
            Using New ModalDriver
                ed.OnUndo()
            End Using
            ed.tvW.SelectedNode = ed.tvW.Nodes(0).Nodes(0)
            Assert.Equal("5", ed.LVW.Items(0).SubItems(1).Text)
            ed.bnSegUp.PerformClick()
            Assert.Equal(1, ed.tvW.Nodes(0).Nodes.Count)
        End Using
    End Sub

End Class
