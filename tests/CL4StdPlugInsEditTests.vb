Imports System.Reflection
Imports CL4Lib
Imports Xunit

''' <summary>
''' Tests of the segment editor's tree commands and of the validation plug-in, each on a track built
''' by CL4LibModelTests.NewTrack in the temp folder.
''' </summary>
Public Class CL4StdPlugInsEditTests
    Inherits InTempFolder

    ''' <summary>Clicks one of the segment editor's tree menu items, as its context menu does.</summary>
    Private Shared Sub ClickMenu(ByVal f As CL4StdPlugIns.frmSegmentEdit, ByVal item As String)
        ' The menu items are private fields, read by reflection; PerformClick runs the same
        ' handler that the context menu would.
        CType(GetType(CL4StdPlugIns.frmSegmentEdit).GetField(item, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MenuItem).PerformClick()
    End Sub

    <Fact>
    Public Sub LockToAfterKeepsAStraightEndingWhereTheNextStarts()
        Dim doc As ClTrkDocument = CL4LibModelTests.NewTrack(dir, 3)
        ' Segment 3 is given a start x of 12; locking segment 2 to what follows must carry it to
        ' that point.
        doc.segments(3).GetSX(12)
        Using f As New CL4StdPlugIns.frmSegmentEdit
            f.SetDocument(doc)
            f.Show()
            ' Tree node 1 is segment 2 (the segments list counts from 1).
            f.tvS.SelectedNode = f.tvS.Nodes(0).Nodes(1)
            ClickMenu(f, "mnuLockAft")
        End Using
        Dim seg As Segment = doc.segments(2)
        ' Segment 2 must now be a straight (type 0) that ends at (12, 0), and its length must be
        ' 12.
        Assert.Equal(0, CInt(seg.GetSegType))
        Assert.Equal(12.0, CDbl(seg.GetEX), 6)
        Assert.Equal(0.0, CDbl(seg.GetEY), 6)
        Assert.Equal(12.0, CDbl(seg.GetLength), 6)
    End Sub

    <Fact>
    Public Sub DeletedSegmentIsLeftOutOfTheSavedTrack()
        Dim doc As ClTrkDocument = CL4LibModelTests.NewTrack(dir, 3)
        Using f As New CL4StdPlugIns.frmSegmentEdit
            f.SetDocument(doc)
            f.Show()
            f.tvS.SelectedNode = f.tvS.Nodes(0).Nodes(1)
            ' Yes answers the delete confirmation.
            Using New ModalDriver(DialogResult.Yes)
                ClickMenu(f, "mnuDel")
            End Using
            ' File > Save while the segment editor's tab is shown.
            doc.Save()
        End Using
        Dim saved As New Xml.XmlDocument
        saved.Load(doc.FileName)
        ' Three segments less the deleted one leaves two in the saved file.
        Assert.Equal(2, saved.SelectNodes("//SegmentDescriptor").Count)
    End Sub

    <Fact>
    Public Sub ValidateChecksARightCurveAgainstItsCentreSide()
        Dim doc As ClTrkDocument = CL4LibModelTests.NewTrack(dir, 1)
        ' Radius 40, centre on the right (negative) side: lat 50 is the outside, lat -45 beyond the centre.
        doc.segments(1).GetXMLNode.InnerXml &= "<X_SectionDescriptor><a>50</a><b>0</b><c>0</c><d>50</d><e>0</e><f>0</f></X_SectionDescriptor>" &
            "<X_SectionDescriptor><a>-45</a><b>0</b><c>0</c><d>-45</d><e>0</e><f>0</f></X_SectionDescriptor>"
        Using f As CL4Mainform = NewMainform(), view As New CLTrkDocForm
            view.SetDocument(doc)
            f.AddForm(view, "track")
            ' The plug-in writes its findings to lbOutput; only the -45 lat section must be
            ' reported as beyond the centre, not the outside one at 50.
            Call New CL4StdPlugIns.CLValidate().PerformAction(f)
            Dim said As List(Of String) = f.lbOutput.Items.Cast(Of String).Where(Function(l) l.Contains("beyond the center")).ToList()
            Assert.Equal("Track Seg #1  X-Section: -45 lat is beyond the center point of curve. Radius = 40.", said.Single())
        End Using
    End Sub

End Class
