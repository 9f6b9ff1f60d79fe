Imports CL4Lib

''' <summary>
''' W-section editor: the walls of the current segment (its W_SectionDescriptor children) with
''' their subsections and faces in the tree, the selected item's values in the property list (for
''' a wall beside the same-numbered wall of the previous and next segment), and every wall drawn
''' over the track, those of the current segment in blue and the selected one in red.
''' </summary>
Partial Public Class frmWSectionEdit

    ''' <summary>
    ''' Segments run 1 to segcount and wrap round: the previous of 1 is segcount, the next of
    ''' segcount is 1.
    ''' </summary>
    Private curseg, segcount As Integer
    Private prevSeg, aftSeg As Segment
    Private segNode As Xml.XmlNode
    ''' <summary>
    ''' 1-based number of the selected wall among the segment's W_SectionDescriptor children; 0
    ''' when none is selected.
    ''' </summary>
    Private curWall As Integer
    Private copyNode As TreeNode

    Private WithEvents mnuCopy As New MenuItem("Copy")
    Private WithEvents mnuPaste As New MenuItem("Paste")
    Private WithEvents mnuDel As New MenuItem("Delete")

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetControls(tvW, LVW, sbHint, pbWalls)
    End Sub

    Protected Overrides Function CurrentSegment() As Integer
        Return curseg
    End Function

    Protected Overrides Sub ReadDocument()
        ' On opening, the document's current segment, or the first when it has none.
        If curseg = 0 Then curseg = Math.Max(clDoc.curSeg, 1)
        ShowSegment(curseg)
    End Sub

    Private Sub ShowSegment(ByVal n As Integer)
        segcount = clDoc.segCount
        curseg = n
        If curseg > segcount Then curseg = 1
        If curseg < 1 Then curseg = segcount
        prevSeg = clDoc.segments(If(curseg > 1, curseg - 1, segcount))
        aftSeg = clDoc.segments(If(curseg = segcount, 1, curseg + 1))
        segNode = clDoc.segments(curseg).GetXMLNode()
        LoadTreeView()
        Redraw()
    End Sub

    Public Sub LoadTreeView()
        tvW.Nodes.Clear()
        LVW.Items.Clear()
        curWall = 0
        curNode = Nothing
        sbHint.Text = ""
        tvW.Nodes.Add(New TreeNode("W-Sections"))
        Dim walls As List(Of Xml.XmlNode) = WallNodes(segNode)
        For i As Integer = 0 To walls.Count - 1
            Dim w As New Wall(walls(i))
            w.LoadTreeView(tvW.Nodes(0), i + 1)
        Next
        tvW.Nodes(0).Expand()
    End Sub

    ''' <summary>A segment's W_SectionDescriptor children, in document order.</summary>
    Private Shared Function WallNodes(ByVal seg As Xml.XmlNode) As List(Of Xml.XmlNode)
        Dim walls As New List(Of Xml.XmlNode)
        For Each node As Xml.XmlNode In seg.ChildNodes
            If node.Name = "W_SectionDescriptor" Then walls.Add(node)
        Next
        Return walls
    End Function

    Protected Overrides Sub ItemSelected(ByVal index As Integer)
        ' The walls are numbered from 1 in tree order.
        curWall = index + 1
        ' The Prev and Aft columns are shown only for a wall.
        Dim isWall As Boolean = TypeOf curNode.Tag Is Wall
        chPrev.Width = If(isWall, 125, 0)
        chAft.Width = chPrev.Width
        If isWall Then
            SetPrevAft(prevSeg)
            SetPrevAft(aftSeg)
        End If
    End Sub

    ''' <summary>
    ''' Adds the values of the same-numbered wall of seg as one more column, or empty cells where
    ''' seg has fewer walls.
    ''' </summary>
    Private Sub SetPrevAft(ByVal seg As Segment)
        Dim walls As List(Of Xml.XmlNode) = WallNodes(seg.GetXMLNode())
        If curWall <= walls.Count Then
            Dim w As New Wall(walls(curWall - 1))
            w.SetPrevAft_ListView(LVW)
        Else
            For Each item As ListViewItem In LVW.Items
                item.SubItems.Add("")
            Next
        End If
    End Sub

    Private Sub pbWalls_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbWalls.Paint
        DrawTrack(e.Graphics)
        For i As Integer = 1 To segcount
            If i <> curseg Then clDoc.segments(i).DrawWSection(e.Graphics, 999, 2)
        Next
        ' The current segment comes last so that it stays on top.
        clDoc.segments(curseg).DrawWSection(e.Graphics, curWall, 1)
        clDoc.segments(curseg).DrawSF(e.Graphics, True)
    End Sub

    Private Sub bnSegUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegUp.Click
        ShowSegment(curseg + 1)
    End Sub

    Private Sub bnSegDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegDn.Click
        ShowSegment(curseg - 1)
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Rebuilt on every popup: a wall or a subsection can be deleted, a subsection copied, and a
        ' copied subsection pasted into a wall.
        ContextMenu1.MenuItems.Clear()
        curNode = tvW.SelectedNode
        If curNode Is Nothing Then Exit Sub
        If TypeOf curNode.Tag Is SubSection Then ContextMenu1.MenuItems.Add(mnuCopy)
        If TypeOf curNode.Tag Is Wall AndAlso copyNode IsNot Nothing Then ContextMenu1.MenuItems.Add(mnuPaste)
        If TypeOf curNode.Tag Is Wall Or TypeOf curNode.Tag Is SubSection Then ContextMenu1.MenuItems.Add(mnuDel)
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        ' Only the tree node is kept; its XML is cloned when pasted.
        copyNode = curNode
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        PushUndo()
        curNode.Tag.Paste(copyNode, curNode)
        Redraw()
    End Sub

    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        PushUndo()
        curNode.Tag.Del()
        ' Rebuilt because the wall numbers come from the document order.
        LoadTreeView()
        Redraw()
    End Sub
End Class
