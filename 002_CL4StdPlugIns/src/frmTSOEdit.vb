Imports CL4Lib

''' <summary>
''' TSO editor: the track's trackside objects (clDoc.tsos, 1 to tsoCount) in the tree, the selected
''' object's position, rotation and model file in the property list, and every object drawn over
''' the track with the selected one in red.
''' </summary>
Partial Public Class frmTSOEdit

    ''' <summary>1-based number of the selected object in clDoc.tsos; 0 when none.</summary>
    Private curTSO As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetControls(tvTSO, LVTSO, sbHint, pbTSO)
    End Sub

    Protected Overrides Sub ReadDocument()
        tvTSO.Nodes.Clear()
        LVTSO.Items.Clear()
        curTSO = 0
        curNode = Nothing
        sbHint.Text = ""
        tvTSO.Nodes.Add(New TreeNode("TSOs"))
        For i As Integer = 1 To clDoc.tsoCount
            clDoc.tsos(i).LoadTreeView(tvTSO.Nodes(0), i)
        Next
        tvTSO.Nodes(0).Expand()
    End Sub

    Protected Overrides Sub ItemSelected(ByVal index As Integer)
        curTSO = index + 1
    End Sub

    Private Sub pbTSO_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbTSO.Paint
        DrawTrack(e.Graphics)
        For i As Integer = 1 To clDoc.tsoCount
            clDoc.tsos(i).DrawTS0(e.Graphics, i, i = curTSO)
        Next
    End Sub
End Class
