Imports System.IO
Imports System.Xml
Imports Xunit

' The X-, F-section, AI-line, wizard, background-image and Draw CL plug-ins, called as the editor's menus call them.
Public Class CL4StdPlugInsEditorsTests
    Inherits InTempFolder

    ' Two straights of 100, each with one X-section (start lat, start alt, start slope, end lat,
    ' end alt, end slope, freak bit 2, mid, freak bit 3) and one F-section (start lat, end lat,
    ' unk 1, unk 2, surface type).
    Private Shared Function Segment(ByVal sx As Integer, ByVal lat As Integer) As String
        ' The nine X-section values: start and end lat both equal lat, altitudes and slopes 0,
        ' then 1, 0, 2; lat -10 gives -10,0,0,-10,0,0,1,0,2, the values later asserted as
        ' unchanged.
        Dim x As String = String.Concat({lat, 0, 0, lat, 0, 0, 1, 0, 2}.Select(Function(v) "<v>" & v & "</v>"))
        ' The five F-section values: end lat is lat + 5, then 0, 3 and surface type 1; lat -20
        ' gives -20,-15,0,3,1.
        Dim fs As String = String.Concat({lat, lat + 5, 0, 3, 1}.Select(Function(v) "<v>" & v & "</v>"))
        ' A straight (type 0) along y = 0 from sx to sx + 100.
        Return "<SegmentDescriptor><segment_type>0</segment_type><sx>" & sx & "</sx><sy>0</sy><so>0</so><ex>" & sx + 100 &
            "</ex><ey>0</ey><eo>0</eo><b1>0</b1><b2>0</b2><X_SectionDescriptor>" & x & "</X_SectionDescriptor>" &
            "<F_SectionDescriptor>" & fs & "</F_SectionDescriptor></SegmentDescriptor>"
    End Function

    Private Shared Function OpenSections(ByVal f As CL4Lib.CL4Mainform, ByVal dir As String) As CL4Lib.ClTrkDocument
        Dim file As String = Path.Combine(dir, "sections.xtf")
        ' Segment 1 runs from 0 to 100 with lat -10 and segment 2 from 100 to 200 with lat -20.
        IO.File.WriteAllText(file, "<Track><TrackDescription><gps>0</gps><night>0</night><red>0</red><green>0</green>" &
            "<blue>0</blue><north>0</north><Segments>" & Segment(0, -10) & Segment(100, -20) & "</Segments></TrackDescription></Track>")
        Dim plugIn As New CL4StdPlugIns.OpenTrackXTF
        ' Opened through the plug-in as the File menu does; the returned document is the one the
        ' editors change, so tests read edits from its XML without saving.
        plugIn.OpenFile(file, f)
        Show(f)
        Return plugIn.GetDocument()
    End Function

    ' The same track with a copy of the first section of that kind added to one segment's XML.
    Private Shared Function OpenWithSecond(ByVal f As CL4Lib.CL4Mainform, ByVal dir As String, ByVal seg As Integer, ByVal kind As String) As XmlNode
        ' Segments are counted from 1.
        Dim node As XmlNode = OpenSections(f, dir).segments(seg).GetXMLNode()
        ' The clone is appended after the existing children, so it becomes the second section of
        ' that kind, with the same values as the first.
        node.AppendChild(node.SelectSingleNode(kind).Clone())
        Return node
    End Function

    ' The main window shown with its file tabs filling it, as the editor lays it out.
    Private Shared Sub Show(ByVal f As CL4Lib.CL4Mainform)
        ' Fill docking plus the fixed client size give the drawn views a known layout; the pixel
        ' checks below depend on it.
        f.Controls.OfType(Of TabControl).Single().Dock = DockStyle.Fill
        f.ClientSize = New Size(960, 800)
        f.Show()
    End Sub

    ' The tab holding a T, brought to the front as the user clicks it.
    Private Shared Function Editor(Of T As Form)(ByVal f As CL4Lib.CL4Mainform) As T
        Dim tabs As TabControl = f.Controls.OfType(Of TabControl).Single()
        ' Single fails if no tab holds a T or if more than one does.
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) p.Controls.OfType(Of T).Any())
        Return tabs.SelectedTab.Controls.OfType(Of T).Single()
    End Function

    Private Shared Sub RightClick(ByVal menu As ContextMenu, ByVal c As Control, ByVal item As String)
        ' PopUp runs the menu's popup first, because the items are built from the current
        ' selection; the F-section test shows the menu empty before anything is chosen.
        PopUp(menu, c)
        menu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = item).PerformClick()
    End Sub

    Private Shared Function Values(ByVal node As XmlNode, ByVal name As String) As String()
        ' Returns the inner text of each child of the first matching node, for example the nine
        ' X-section values.
        Return node.SelectSingleNode(name).ChildNodes.Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    <Fact>
    Public Sub XSectionValueEditReachesTrackXml()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = OpenSections(f, dir)
            Call New CL4StdPlugIns.XSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmXSectionEdit = Editor(Of CL4StdPlugIns.frmXSectionEdit)(f)
            ed.tvX.SelectedNode = ed.tvX.Nodes(0).Nodes(0)
            ' Segment 1's section beside the previous (2, wrapping round) and the next segment's.
            Assert.Equal({"End Lat:", "-10", "-20", "-20"}, ed.LVX.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            ' Row 1 is End Lat; its new value must show in the list and reach index 3 of the
            ' segment's X-section XML.
            EditRow(ed.LVX, ed.LVX.Items(1), "-12")
            Assert.Equal("-12", ed.LVX.Items(1).SubItems(1).Text)
            Assert.Equal("-12", Values(doc.segments(1).GetXMLNode(), "X_SectionDescriptor")(3))
        End Using
    End Sub

    <Fact>
    Public Sub FSectionLinkPrevTakesPreviousEnd()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = OpenSections(f, dir)
            Call New CL4StdPlugIns.FSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmFSectionEdit = Editor(Of CL4StdPlugIns.frmFSectionEdit)(f)
            ' bnSegUp moves the editor to segment 2, whose first surface is then selected.
            ed.bnSegUp.PerformClick()
            ed.tvF.SelectedNode = ed.tvF.Nodes(0).Nodes(0)
            RightClick(ed.ContextMenu1, ed.tvF, "Link Prev")
            ' Segment 2's surface now starts where segment 1's ends (-10 + 5); the list shows it,
            ' and a later edit of the surface keeps it.
            Assert.Equal("-5", Values(doc.segments(2).GetXMLNode(), "F_SectionDescriptor")(0))
            ed.tvF.SelectedNode = ed.tvF.Nodes(0).Nodes(0)
            Assert.Equal("-5", ed.LVF.Items(0).SubItems(1).Text)
            ed.LVF.Items(4).Focused = True ' as the click on the row does; the list shows its hint
            EditRow(ed.LVF, ed.LVF.Items(4), "2")
            ' Start -5 and end -15 (-20 + 5) are kept, and only the surface type changes from 1 to
            ' 2.
            Assert.Equal({"-5", "-15", "0", "3", "2"}, Values(doc.segments(2).GetXMLNode(), "F_SectionDescriptor"))
        End Using
    End Sub

    ' Section 2 of segment 1, which its neighbour (segment 2, both ways round) lacks: both neighbour
    ' columns are blank, and neither link writes anything into it.
    <Fact>
    Public Sub XSectionLinksSkipANeighbourLackingTheSection()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim seg As XmlNode = OpenWithSecond(f, dir, 1, "X_SectionDescriptor")
            Call New CL4StdPlugIns.XSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmXSectionEdit = Editor(Of CL4StdPlugIns.frmXSectionEdit)(f)
            ' Node 1 is segment 1's second section, the one that segment 2 lacks.
            ed.tvX.SelectedNode = ed.tvX.Nodes(0).Nodes(1)
            ' The row has three subitems: the previous column is blank and there is no next
            ' column.
            Assert.Equal({"End Lat:", "-10", ""}, ed.LVX.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            ed.bnLnkPrev.PerformClick()
            ed.bnLinkAft.PerformClick()
            ' The second section still holds the cloned values, so neither link wrote anything.
            Assert.Equal({"-10", "0", "0", "-10", "0", "0", "1", "0", "2"}, seg.SelectNodes("X_SectionDescriptor")(1).ChildNodes.Cast(Of XmlNode).Select(Function(n) n.InnerText))
        End Using
    End Sub

    ' In the other X-section editor: Copy empties the list, then the links; then section 2, which
    ' the neighbour lacks. Neither section changes.
    <Fact>
    Public Sub XSectionAltLinksAfterCopyOrToAMissingSectionChangeNothing()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = OpenSections(f, dir)
            Call New CL4StdPlugIns.XSectionAltEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmXSectionAltEdit = Editor(Of CL4StdPlugIns.frmXSectionAltEdit)(f)
            ' ToolBarButton has no PerformClick, so the toolbar's OnButtonClick is raised with the
            ' button, as a click would.
            Dim press As Action(Of ToolBarButton) = Sub(b) Raise(ed.ToolBar2, "OnButtonClick", New ToolBarButtonClickEventArgs(b))
            ed.tvX.SelectedNode = ed.tvX.Nodes(0).Nodes(0)
            press(ed.tbCopy)
            press(ed.tbLnkPrv)
            press(ed.tbLnkAft)
            ' Node 1 is the cloned second section, which segment 2 lacks.
            ed.tvX.SelectedNode = ed.tvX.Nodes(0).Nodes(1)
            press(ed.tbLnkPrv)
            press(ed.tbLnkAft)
            ' Both sections of segment 1 must keep the values that Segment(0, -10) wrote.
            For Each section As XmlNode In doc.segments(1).GetXMLNode().SelectNodes("X_SectionDescriptor")
                Assert.Equal({"-10", "0", "0", "-10", "0", "0", "1", "0", "2"}, section.ChildNodes.Cast(Of XmlNode).Select(Function(n) n.InnerText))
            Next
        End Using
    End Sub

    ' Segment 1's surface gets an appearance and texture coordinates without the two optional
    ' nodes: the editor lists them.
    <Fact>
    Public Sub FSectionWithTextureCoordsLackingOptionalNodesOpens()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim surface As XmlNode = OpenSections(f, dir).segments(1).GetXMLNode().SelectSingleNode("F_SectionDescriptor")
            Dim parts As New XmlDocument
            ' The TSD XML supplies the Apperance element (spelt as the XML spells it); the
            ' TexCoords node carries 4 and 3 followed by 24 c nodes.
            parts.LoadXml("<p>" & CL4LibModelTests.TsdXml(0, 0) & "<TexCoords><v>4</v><v>3</v>" & String.Concat(Enumerable.Repeat("<c><n>0</n></c>", 24)) & "</TexCoords></p>")
            ' Nodes from another XmlDocument must be imported, deep, before they can be appended.
            surface.AppendChild(surface.OwnerDocument.ImportNode(parts.SelectSingleNode("p/TSD/Apperance"), True))
            surface.AppendChild(surface.OwnerDocument.ImportNode(parts.SelectSingleNode("p/TexCoords"), True))
            Call New CL4StdPlugIns.FSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmFSectionEdit = Editor(Of CL4StdPlugIns.frmFSectionEdit)(f)
            ' The surface's second child node in the tree is the texture coordinates.
            Dim coords As TreeNode = ed.tvF.Nodes(0).Nodes(0).Nodes(1)
            Assert.Equal("Texture Coords", coords.Text)
            Assert.Equal(22, coords.Nodes.Count)
        End Using
    End Sub

    ' A right click before any surface is chosen offers nothing. Segment 2 gets a second surface,
    ' which both neighbours lack: linking it changes nothing.
    <Fact>
    Public Sub FSectionLinkToNeighbourLackingSurfaceChangesNothing()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim seg As XmlNode = OpenWithSecond(f, dir, 2, "F_SectionDescriptor")
            Call New CL4StdPlugIns.FSectionEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmFSectionEdit = Editor(Of CL4StdPlugIns.frmFSectionEdit)(f)
            ' With no surface selected, the popup leaves the menu without items.
            PopUp(ed.ContextMenu1, ed.tvF)
            Assert.Empty(ed.ContextMenu1.MenuItems)
            ed.bnSegUp.PerformClick()
            ed.tvF.SelectedNode = ed.tvF.Nodes(0).Nodes(1)
            ' Node 1 of segment 2 is the cloned second surface; neither neighbour has one, so both
            ' links must leave its values as cloned.
            RightClick(ed.ContextMenu1, ed.tvF, "Link Prev")
            RightClick(ed.ContextMenu1, ed.tvF, "Link Aft")
            Assert.Equal({"-20", "-15", "0", "3", "1"}, seg.SelectNodes("F_SectionDescriptor")(1).ChildNodes.Cast(Of XmlNode).Select(Function(n) n.InnerText))
        End Using
    End Sub

    ' A value of race.lp is edited, then raceline.lp is chosen and the save declined; choosing
    ' race.lp again asks no more.
    <Fact>
    Public Sub LpSwitchAsksToSaveOnlyOnce()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            OpenSections(f, dir)
            CL4Lib.CenteLine.setTrackDir(dir)
            ' The same bytes go to race.lp and raceline.lp, so either file loads.
            Dim lp As Byte() = New Byte() {1, 2, 3, 4}.Concat(BitConverter.GetBytes(2)).Concat(New Byte(47) {}).ToArray()
            File.WriteAllBytes(Path.Combine(dir, "race.lp"), lp)
            File.WriteAllBytes(Path.Combine(dir, "raceline.lp"), lp)
            Call New CL4StdPlugIns.LPEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmLPEdit = Editor(Of CL4StdPlugIns.frmLPEdit)(f)
            ' Checking cbRace loads race.lp into the tree.
            ed.cbRace.Checked = True
            ed.tvLP.SelectedNode = ed.tvLP.Nodes(0).Nodes(0).Nodes(0)
            Dim row As ListViewItem = ed.LVLP.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Speed")
            row.Focused = True ' as the click on the row does
            EditRow(ed.LVLP, row, "7")
            ' No declines the save when switching to raceline.lp; switching back must raise no
            ' further dialog, so Texts holds exactly one message.
            Using closer As New ModalDriver(DialogResult.No)
                ed.cbRaceLine.Checked = True
                ed.cbRace.Checked = True
                Assert.Equal({"Do you want to save changes first?"}, closer.Texts)
            End Using
        End Using
    End Sub

    ' A record of race.lp (two records) is selected, then maxrace.lp, of too many records, is
    ' refused; the view draws on, and again once race.lp is back.
    <Fact>
    Public Sub LpFileOfTooManyRecordsLeavesEditorWorking()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            OpenSections(f, dir)
            CL4Lib.CenteLine.setTrackDir(dir)
            File.WriteAllBytes(Path.Combine(dir, "race.lp"), New Byte() {1, 2, 3, 4}.Concat(BitConverter.GetBytes(2)).Concat(New Byte(47) {}).ToArray())
            ' maxrace.lp declares 6000 records and carries no record data; loading it must fail
            ' with "Error in file".
            File.WriteAllBytes(Path.Combine(dir, "maxrace.lp"), New Byte() {1, 2, 3, 4}.Concat(BitConverter.GetBytes(6000)).ToArray())
            Call New CL4StdPlugIns.LPEdit().PerformAction(f)
            Dim ed As CL4StdPlugIns.frmLPEdit = Editor(Of CL4StdPlugIns.frmLPEdit)(f)
            ed.cbRace.Checked = True
            ed.tvLP.SelectedNode = ed.tvLP.Nodes(0).Nodes(0).Nodes(1)
            Using closer As New ModalDriver
                ed.cbMaxRace.Checked = True
                Assert.Equal({"Error in file"}, closer.Texts)
            End Using
            ' DrawToBitmap forces pbLP to paint; the test only needs painting to finish without an
            ' exception.
            ed.pbLP.DrawToBitmap(New Bitmap(10, 10), New Rectangle(0, 0, 10, 10))
            ' After the refusal, the file node lists no records.
            Assert.Empty(ed.tvLP.Nodes(0).Nodes.Cast(Of TreeNode).Single().Nodes)
            ed.cbRace.Checked = True
            ed.pbLP.DrawToBitmap(New Bitmap(10, 10), New Rectangle(0, 0, 10, 10))
            ' With race.lp back, its two records are listed again.
            Assert.Equal(2, ed.tvLP.Nodes(0).Nodes(0).Nodes.Count)
        End Using
    End Sub

    ' Runs File > ImportTrackWiz in the folder of the shipped template list (as beside the editor),
    ' with trackwiz.xtf going to the folder given; each wizard step is answered by the handler.
    Private Shared Function RunWizard(ByVal dir As String, ByVal answer As Action(Of Form)) As CL4Lib.CL4Mainform
        ' This path is where trackwiz.xtf is written.
        CL4Lib.CenteLine.SaveFilePath(dir)
        Dim cwd As String = Environment.CurrentDirectory
        ' The wizard reads its template list from the current directory; that setting is
        ' process-wide, so it is restored in Finally even if the wizard throws.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim f As CL4Lib.CL4Mainform = NewMainform()
        Try
            ' Every wizard step is a modal dialog, so showing the window and running the plug-in
            ' both happen inside the driver's scope.
            Using New ModalDriver(answer)
                Show(f)
                Call New CL4StdPlugIns.ImportTrackWiz().PerformAction(f)
            End Using
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        Return f
    End Function

    <Fact>
    Public Sub TrackWizardBuildsTrackFromCentreLine()
        Dim centreLine As String = Path.Combine(dir, "centre.xml")
        File.WriteAllText(centreLine, "<CenterLine>" &
            "<Segment><t>0</t><sx>0</sx><sy>0</sy><so>0</so><ex>100</ex><ey>0</ey><eo>0</eo></Segment>" &
            "<Segment><t>0</t><sx>100</sx><sy>0</sy><so>0</so><ex>250</ex><ey>0</ey><eo>0</eo></Segment></CenterLine>")
        Dim template As String = Nothing
        Using f As CL4Lib.CL4Mainform = RunWizard(dir,
                Sub(m)
                    If TypeOf m Is CL4StdPlugIns.frmTrackWiz1 Then CType(m, CL4StdPlugIns.frmTrackWiz1).btnNext.PerformClick()
                    If TypeOf m Is CL4StdPlugIns.frmTrackWiz2 Then
                        Dim wiz2 As CL4StdPlugIns.frmTrackWiz2 = m
                        template = wiz2.cbTemplates.Text
                        wiz2.tbCenterLineFile.Text = centreLine
                        wiz2.btnNext.PerformClick()
                    End If
                    If TypeOf m Is CL4StdPlugIns.frmTrackWiz3 Then CType(m, CL4StdPlugIns.frmTrackWiz3).btnFinish.PerformClick()
                End Sub)
            Assert.Equal("Plain track", template)
            Dim view As CL4StdPlugIns.TrackForm = Editor(Of CL4StdPlugIns.TrackForm)(f)
            Assert.Equal(Path.Combine(dir, "trackwiz.xtf"), view.GetDocument().FileName.Replace("\", "/"))
            Assert.Equal(2, view.GetDocument().segCount)
            ' The track length is 100 + 150 from the two centre-line segments, 0 to 100 and 100 to
            ' 250.
            Assert.Equal(250.0, view.GetDocument().trkLen, 6)
        End Using
    End Sub

    <Fact>
    Public Sub TrackWizardPreviousThenCancelBuildsNothing()
        Dim steps As New List(Of String)
        Using f As CL4Lib.CL4Mainform = RunWizard(dir,
                Sub(m)
                    ' Records each step's title in order.
                    steps.Add(m.Text)
                    If TypeOf m Is CL4StdPlugIns.frmTrackWiz1 Then
                        Dim wiz1 As CL4StdPlugIns.frmTrackWiz1 = m
                        ' The first time step 1 appears it goes on with Next; the second time,
                        ' after going back from step 2, it cancels.
                        If steps.Count = 1 Then wiz1.btnNext.PerformClick() Else wiz1.btnCancel.PerformClick()
                    End If
                    ' On step 2, Button1 returns to step 1, as the recorded titles show.
                    If TypeOf m Is CL4StdPlugIns.frmTrackWiz2 Then CType(m, CL4StdPlugIns.frmTrackWiz2).Button1.PerformClick()
                End Sub)
            Assert.Equal({"Track Wizard 1/3", "Track Wizard 2/3", "Track Wizard 1/3"}, steps)
            ' Cancelling opens no tab and writes no track file.
            Assert.Empty(f.Controls.OfType(Of TabControl).Single().TabPages)
            Assert.False(File.Exists(Path.Combine(dir, "trackwiz.xtf")))
        End Using
    End Sub

    Private Shared Function ImageDialog(ByVal f As CL4Lib.CL4Mainform, ByVal dir As String, ByVal ok As Boolean) As String
        Dim image As String = Path.Combine(dir, "ground.png")
        Using bmp As New Bitmap(4, 4)
            ' A 4 by 4 lime image, so any pixel it covers reads exactly lime.
            Graphics.FromImage(bmp).Clear(Color.Lime)
            bmp.Save(image, Imaging.ImageFormat.Png)
        End Using
        Using New ModalDriver(Sub(m)
                                  Dim dlg As CL4StdPlugIns.frmTrackImageLoad = m
                                  dlg.tbImageFile.Text = image
                                  dlg.tbLocX.Text = "-300"
                                  dlg.tbLocY.Text = "-300"
                                  dlg.tbSizX.Text = "600"
                                  dlg.tbSizY.Text = "600"
                                  dlg.tbRot.Text = "15"
                                  ' The same field values are typed in either case; only the
                                  ' closing button differs.
                                  If ok Then dlg.btnOK.PerformClick() Else dlg.btnCancel.PerformClick()
                              End Sub)
            Call New CL4StdPlugIns.TrackImageLoad().PerformAction(f)
        End Using
        Return image
    End Function

    <Fact>
    Public Sub TrackImageShowsUnderTrack()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = Open(f, dir)
            Show(f)
            Dim image As String = ImageDialog(f, dir, True)
            ' OK must store the image path and the typed location, size and rotation in the
            ' document.
            Assert.Equal(image, doc.ImageFile)
            Assert.Equal({-300, -300, 600, 600, 15}, {doc.trkLocX, doc.trklocY, doc.trkSizX, doc.trkSizY, doc.trkrot})
            Dim view As CL4StdPlugIns.TrackForm = Editor(Of CL4StdPlugIns.TrackForm)(f)
            Using shot As New Bitmap(view.Width, view.Height)
                view.DrawToBitmap(shot, New Rectangle(0, 0, view.Width, view.Height))
                ' This point falls inside the area the image covers at the window size that Show
                ' sets, so it must read lime.
                Assert.Equal(Color.Lime.ToArgb(), shot.GetPixel(380, 380).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TrackImageCancelLeavesDocument()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = Open(f, dir)
            Show(f)
            ImageDialog(f, dir, False)
            ' Cancel must leave the document without a bitmap or a path, and with a size of 0.
            Assert.Null(doc.trkBMP)
            Assert.Null(doc.ImageFile)
            Assert.Equal(0, doc.trkSizX)
        End Using
    End Sub

    <Fact>
    Public Sub GeneralSettingsWithANorthAngleThatIsNoNumberChangeNothing()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Dim doc As CL4Lib.ClTrkDocument = Open(f, dir)
            Show(f)
            Using New ModalDriver(Sub(m)
                                      Dim dlg As CL4StdPlugIns.frmTrackGenEdit = m
                                      dlg.tbNightRed.Text = "5"
                                      ' A north angle that is not a number.
                                      dlg.tbNorthAngle.Text = "north"
                                      dlg.bnOK.PerformClick()
                                  End Sub)
                Call New CL4StdPlugIns.TrackGenEdit().PerformAction(f)
            End Using
            ' nightred stays 1.0 rather than becoming 5: the bad north angle keeps OK from
            ' applying the other fields too.
            Assert.Equal(1.0, doc.nightred)
        End Using
    End Sub

    <Fact>
    Public Sub TrackWizardLeavesOutATemplateWithNoText()
        ' The first template has no Text element; the second has one.
        File.WriteAllText(Path.Combine(dir, "CLTrackTemplates.xml"), "<CLTrackTemplates><TrackTemplate><TrackTTF>a.xtf</TrackTTF></TrackTemplate>" &
            "<TrackTemplate><Text>Plain track</Text><TrackTTF>PlainTrack.xtf</TrackTTF></TrackTemplate></CLTrackTemplates>")
        Dim offered As Object() = Nothing
        Dim cwd As String = Environment.CurrentDirectory
        ' The wizard reads CLTrackTemplates.xml from the current directory, so it is pointed at
        ' this folder and restored in Finally.
        Environment.CurrentDirectory = dir
        Try
            Using f As CL4Lib.CL4Mainform = NewMainform(), driver As New ModalDriver(
                    Sub(m)
                        If TypeOf m Is CL4StdPlugIns.frmTrackWiz1 Then CType(m, CL4StdPlugIns.frmTrackWiz1).btnNext.PerformClick()
                        ' Step 2 is only inspected; its offered items are captured.
                        If TypeOf m Is CL4StdPlugIns.frmTrackWiz2 Then offered = CType(m, CL4StdPlugIns.frmTrackWiz2).cbTemplates.Items.Cast(Of Object).ToArray()
                    End Sub)
                Show(f)
                Call New CL4StdPlugIns.ImportTrackWiz().PerformAction(f)
            End Using
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        ' Only the template with text must be offered.
        Assert.Equal({"Plain track"}, offered)
    End Sub

    ' Picks a Draw CL tool and drags with the left button held; returns what the form then draws.
    Private Shared Function Drawn(ByVal tool As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Bitmap
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Show(f)
            Call New CL4StdPlugIns.DrawCL().PerformAction(f)
            Dim draw As CL4StdPlugIns.frmDrawCL = Editor(Of CL4StdPlugIns.frmDrawCL)(f)
            ' Tool numbers count from 1, and the toolbar buttons from 0.
            Raise(draw.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(draw.ToolBar1.Buttons(tool - 1)))
            Raise(draw, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0))
            Raise(draw, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x2, y2, 0))
            Raise(draw, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0))
            ' The shot is taken inside the Using, before the window is disposed; the caller owns
            ' the returned bitmap and disposes it.
            Dim shot As New Bitmap(draw.Width, draw.Height)
            draw.DrawToBitmap(shot, New Rectangle(0, 0, draw.Width, draw.Height))
            Return shot
        End Using
    End Function

    <Fact>
    Public Sub DrawCLLineFollowsDrag()
        ' A line, tool 2, dragged from (50, 100) to (250, 100): its midpoint (150, 100) must be
        ' blue, and 20 pixels below it must not be.
        Using shot As Bitmap = Drawn(2, 50, 100, 250, 100)
            Assert.Equal(Color.Blue.ToArgb(), shot.GetPixel(150, 100).ToArgb())
            Assert.NotEqual(Color.Blue.ToArgb(), shot.GetPixel(150, 120).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub DrawCLArcBendsFromPressPointToPointer()
        ' A quarter ellipse about (100, 200): through (171, 129), clear of the straight chord at (150, 150).
        Using shot As Bitmap = Drawn(1, 100, 100, 200, 200)
            ' At 45 degrees the quarter ellipse with radius 100 passes through 100 + 70.7 and 200
            ' - 70.7, about (171, 129); rows 127 to 131 leave room for rounding.
            Assert.True(Enumerable.Range(127, 5).Any(Function(y) shot.GetPixel(171, y).ToArgb() = Color.Blue.ToArgb()))
            ' The midpoint of the straight chord from (100, 100) to (200, 200) must stay clear.
            Assert.NotEqual(Color.Blue.ToArgb(), shot.GetPixel(150, 150).ToArgb())
        End Using
    End Sub

End Class
