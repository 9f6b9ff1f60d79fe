Imports CL4Lib

''' <summary>
''' TSD editor: the track's trackside details (clDoc.tsds, 0 to tsdcount - 1) with their appearance
''' in the tree, the selected item's values in the property list, and every detail drawn over the
''' track with the selected one outlined in red.
''' </summary>
Partial Public Class frmTSDEdit

    ''' <summary>Index in clDoc.tsds of the selected detail; -1 when none.</summary>
    Private curTSD As Integer = -1
    ''' <summary>Drawn for a detail whose texture bitmap is not in the image folder.</summary>
    Private noTexture As New Bitmap(8, 8)

    Private WithEvents mnuDel As New MenuItem("Delete")

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetControls(tvTSD, LVTSD, sbHint, pbTSD)
        Using g As Graphics = Graphics.FromImage(noTexture)
            g.Clear(Color.Gray)
        End Using
    End Sub

    Protected Overrides Sub ReadDocument()
        tvTSD.Nodes.Clear()
        LVTSD.Items.Clear()
        curTSD = -1
        curNode = Nothing
        sbHint.Text = ""
        tvTSD.Nodes.Add(New TreeNode("TSDs"))
        For i As Integer = 1 To clDoc.tsdcount
            clDoc.tsds(i - 1).LoadTreeView(tvTSD.Nodes(0), i)
        Next
        tvTSD.Nodes(0).Expand()
    End Sub

    Protected Overrides Sub ItemSelected(ByVal index As Integer)
        curTSD = index
    End Sub

    Private Sub pbTSD_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbTSD.Paint
        DrawTrack(e.Graphics)
        For i As Integer = 0 To clDoc.tsdcount - 1
            clDoc.tsds(i).DrawTSD(e.Graphics, clDoc.segments, clDoc.segCount, noTexture, i = curTSD)
        Next
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Rebuilt on every popup: only a detail can be deleted.
        ContextMenu1.MenuItems.Clear()
        curNode = tvTSD.SelectedNode
        If curNode IsNot Nothing AndAlso TypeOf curNode.Tag Is TSD Then ContextMenu1.MenuItems.Add(mnuDel)
    End Sub

    ''' <summary>
    ''' The document writes its TrackDetails from clDoc.tsds, so the detail leaves that list; the
    ''' later ones move down one place.
    ''' </summary>
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        PushUndo()
        Dim index As Integer = curNode.Index
        clDoc.tsds(index).Del()
        For i As Integer = index To clDoc.tsdcount - 2
            clDoc.tsds(i) = clDoc.tsds(i + 1)
        Next
        clDoc.tsdcount -= 1
        ReDim Preserve clDoc.tsds(Math.Max(clDoc.tsdcount - 1, 0))
        ReadDocument()
        Redraw()
    End Sub
End Class
