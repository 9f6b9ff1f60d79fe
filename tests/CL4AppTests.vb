Imports System.Reflection
Imports Xunit

' The editor's main window (005_part), set up by its Load as Sub Main starts it.
Public Class CL4AppTests
    Inherits InTempFolder

    ' The menu each plug-in contract belongs under.
    Private Shared ReadOnly menuOf As New Dictionary(Of Type, String) From {
        {GetType(CL4Lib.ICL4LibFileOpenPlugIn), "&Open"}, {GetType(CL4Lib.ICL4LibSegmentPlugIn), "&Segment"},
        {GetType(CL4Lib.ICL4LibXSectionPlugIn), "&X-Section"}, {GetType(CL4Lib.ICL4LibWSectionPlugIn), "&W-Section"},
        {GetType(CL4Lib.ICL4LibFSectionPlugIn), "F-Se&ction"}, {GetType(CL4Lib.ICL4LibTSOPlugIn), "TS&O"},
        {GetType(CL4Lib.ICL4LibTSDPlugIn), "TS&D"}, {GetType(CL4Lib.ICL4LibTrkSettingsPlugIn), "Se&ttings"},
        {GetType(CL4Lib.ICL4LibTrkAIPlugIn), "&AI"}, {GetType(CL4Lib.ICL4LibToolsPlugIn), "T&ools"},
        {GetType(CL4Lib.ICL4LibGraphicsPlugIn), "&Graphics"}, {GetType(CL4Lib.ICL4LibFileExportPlugIn), "&Export"}}

    ''' <summary>
    ''' Shows a main window outside Sub Main; the caller owns it and disposes it through its Using
    ''' block.
    ''' </summary>
    Friend Shared Function Started() As Mainform
        Dim f As New Mainform
        f.Show()
        Return f
    End Function

    ' The plug-in items of the main menu's menus and of their submenus.
    Private Shared Function PlugInItems(ByVal f As Mainform) As IEnumerable(Of PluggableMenuItem)
        Dim menus As IEnumerable(Of MenuItem) = f.MainMenu1.MenuItems.Cast(Of MenuItem)
        ' The search reaches two levels below the main menu: the Concat adds the submenus of each
        ' top-level menu, and the last SelectMany takes the items under both the top-level menus
        ' and those submenus, so a plug-in item is found directly under a menu or one submenu
        ' down, while OfType drops the ordinary items.
        Return menus.Concat(menus.SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem))) _
            .SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)).OfType(Of PluggableMenuItem)()
    End Function

    Private Shared Function PlugInItem(ByVal f As Mainform, ByVal className As String) As PluggableMenuItem
        ' Single throws when no item or more than one item carries the class name, so a missing or
        ' duplicated plug-in fails the test here.
        Return PlugInItems(f).Single(Function(i) i.ClassName = className)
    End Function

    Private Shared Function LastOutput(ByVal f As Mainform) As String
        ' Reads the newest line of the output list; on an empty list the index is -1 and the read
        ' throws.
        Return CStr(f.lbOutput.Items(f.lbOutput.Items.Count - 1))
    End Function

    ' Starts the editor by Sub Main; the step is done in its message loop, then the window closes.
    Private Shared Sub InMain(ByVal [step] As Action(Of Mainform))
        ' A Windows Forms timer ticks only while a message loop runs, so its tick comes from
        ' inside the loop that Main starts.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   ' Stopped first so the step runs once, even if it is slower
                                   ' than the 50 ms interval.
                                   t.Stop()
                                   ' Exactly one main window must be open, the one Main created.
                                   Dim f As Mainform = Application.OpenForms.OfType(Of Mainform).Single()
                                   Try
                                       [step](f)
                                   Finally
                                       ' Closing in Finally lets Main return whether the step
                                       ' passes or throws.
                                       f.Close()
                                   End Try
                               End Sub
            t.Start()
            Mainform.Main()
        End Using
    End Sub

    <Fact>
    Public Sub SubMainOffersEveryPlugInUnderItsMenu()
        Dim menus As New List(Of String), plugs As New List(Of String)
        InMain(Sub(f)
                   For Each item As PluggableMenuItem In PlugInItems(f)
                       ' Each entry has the form "menu:full class name:item text", the same shape
                       ' as the expected strings built below.
                       menus.Add(CType(item.Parent, MenuItem).Text & ":" & item.ClassName & ":" & item.Text)
                   Next
                   plugs.AddRange(f.splash.lbPlugs.Items.Cast(Of String))
               End Sub)
        Dim expected As New List(Of String)
        ' One expected entry per exported type per contract it implements, so a class with two
        ' contracts is expected under two menus; OpenTrackXTF with the file-open contract gives
        ' "&Open:CL4StdPlugIns.OpenTrackXTF:OpenTrackXTF".
        For Each plugInAssembly As Assembly In {GetType(CL4StdPlugIns.OpenTrackXTF).Assembly, GetType(TSOList.TSOList).Assembly}
            For Each c As Type In plugInAssembly.GetExportedTypes()
                For Each contract As Type In c.GetInterfaces().Where(Function(i) menuOf.ContainsKey(i))
                    expected.Add(menuOf(contract) & ":" & c.FullName & ":" & c.Name)
                Next
            Next
        Next
        ' These two checks keep the comparisons below from passing when both lists are empty.
        Assert.Contains("&Open:CL4StdPlugIns.OpenTrackXTF:OpenTrackXTF", expected)
        Assert.Contains("TS&O:TSOList.TSOList:TSOList", expected)
        ' Sorting both sides ignores menu order but still counts duplicates.
        Assert.Equal(expected.OrderBy(Function(s) s), menus.OrderBy(Function(s) s))
        ' Field 2 is the short class name, so "&Open:CL4StdPlugIns.OpenTrackXTF:OpenTrackXTF"
        ' gives "OpenTrackXTF", matched against the names on the splash screen.
        Assert.Equal(expected.Select(Function(s) s.Split(":"c)(2)).OrderBy(Function(s) s), plugs.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub OpenerItemOpensTrackTabAndZoomInZooms()
        Using f As Mainform = Started()
            Dim file As String = TestTrack.Write(dir)
            Using New ModalDriver(Sub(m) ModalDriver.ChooseFile(m, file))
                PlugInItem(f, "CL4StdPlugIns.OpenTrackXTF").PerformClick()
            End Using
            Dim view As CL4StdPlugIns.TrackForm = f.ftab.SelectedTab.Controls.OfType(Of CL4StdPlugIns.TrackForm).Single()
            Assert.Equal("test.xtf", f.ftab.SelectedTab.Text)
            Assert.Equal(2, view.GetDocument().segCount)
            Dim zoom As Integer = view.GetDocument().zoom
            f.mnuZoomIn.PerformClick()
            ' Zoom In raises the zoom of the selected tab's document by exactly one.
            Assert.Equal(zoom + 1, view.GetDocument().zoom)
        End Using
    End Sub

    <Fact>
    Public Sub SaveGoesToTheSelectedTrack()
        Using f As Mainform = Started()
            Dim doc As CL4Lib.ClTrkDocument = TestTrack.Open(f, dir)
            f.mnuSave.PerformClick()
            ' The output names the document that TestTrack.Open returned, showing the save reached
            ' the selected tab.
            Assert.Equal(doc.FileName & " saved.", LastOutput(f))
        End Using
    End Sub

    ' A document form that notes the tab changes it hears of.
    Private Class TabRecorder
        Inherits CL4Lib.CLDocForm
        Private ReadOnly log As List(Of String)
        Public Sub New(ByVal name As String, ByVal log As List(Of String))
            Me.Name = name
            Me.log = log
        End Sub
        Public Overrides Sub OnDeactivateTab()
            log.Add(Name & " off")
        End Sub
        Public Overrides Sub OnActivateTab()
            log.Add(Name & " on")
        End Sub
    End Class

    <Fact>
    Public Sub SwitchingTabsDeactivatesOldFormThenActivatesNew()
        Dim log As New List(Of String)
        Using f As Mainform = Started()
            f.AddForm(New TabRecorder("A", log), "A")
            ' A plain form has no tab hooks, so selecting or leaving its tab adds nothing to the
            ' log.
            f.AddForm(New Form, "plain")
            f.AddForm(New TabRecorder("B", log), "B")
            f.ftab.SelectedIndex = 0
            ' Clearing after tab 0 is selected drops whatever adding the tabs logged, so only the
            ' three switches below are checked.
            log.Clear()
            f.ftab.SelectedIndex = 1
            f.ftab.SelectedIndex = 2
            f.ftab.SelectedIndex = 0
        End Using
        ' Trace: 0 to 1 logs only "A off", 1 to 2 only "B on", and 2 to 0 logs "B off" before "A
        ' on", so the old form always hears first.
        Assert.Equal({"A off", "B on", "B off", "A on"}, log)
    End Sub

    <Fact>
    Public Sub DocumentPlugInWithNoTabWritesItsErrorToOutput()
        Using f As Mainform = Started()
            ' No track tab is open, so the document plug-in fails; its message must begin with its
            ' class name and the window must stay visible.
            PlugInItem(f, "CL4StdPlugIns.SegmentEdit").PerformClick()
            Assert.StartsWith("CL4StdPlugIns.SegmentEdit: ", LastOutput(f))
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorInADialogGoesToOutputAndEditorStaysOpen()
        Dim said As String = Nothing
        InMain(Sub(f)
                   ' The dialog of Tools > TrackImageDir, OK clicked with the Undo box empty.
                   Dim dlg As New CL4StdPlugIns.frmTrackImageDir
                   dlg.Show(f)
                   dlg.tbImageDir.Text = dir
                   ' An empty Undo box makes the dialog's Integer conversion fail, which gives the
                   ' message expected below.
                   dlg.tbUndoBuffer.Text = ""
                   PostClick(dlg.Button1)
                   said = LastOutput(f)
               End Sub)
        Assert.Equal("Conversion from string """" to type 'Integer' is not valid.", said)
        ' Nothing of the dialog is saved.
        Assert.NotEqual(dir, CL4Lib.CenteLine.GetImageDir())
    End Sub

    <Fact>
    Public Sub AboutShowsAndExitCloses()
        Using f As Mainform = Started()
            Using closer As New ModalDriver
                f.mnuAbout.PerformClick()
                ' The About window is the only one the driver saw open during the click.
                Assert.Equal({"About"}, closer.Texts)
            End Using
            f.mnuExit.PerformClick()
            ' Exit disposes the window; the Using block's later Dispose on the disposed form is
            ' allowed.
            Assert.True(f.IsDisposed)
        End Using
    End Sub

End Class
