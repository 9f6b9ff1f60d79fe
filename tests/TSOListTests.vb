Imports System.IO
Imports System.Text
Imports Xunit

Public Class TSOListTests
    Inherits InTempFolder

    ''' <summary>
    ''' Runs the plug-in's action against the window and takes the newest open frmTSOList. An older
    ''' list still open from an earlier call is therefore not the one returned.
    ''' </summary>
    Private Shared Function OpenList(ByVal f As CL4Lib.CL4Mainform) As TSOList.frmTSOList
        Dim plugIn As New TSOList.TSOList
        plugIn.PerformAction(f)
        Return Application.OpenForms.OfType(Of TSOList.frmTSOList).Last()
    End Function

    <Fact>
    Public Sub ListsModelsAndEchoesThem()
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Open(f, dir)
            Using list As TSOList.frmTSOList = OpenList(f)
                ' The models must appear in the order of the track's TSOReferences, and each name
                ' must also be echoed to the editor's output list.
                Assert.Equal({"tree.3do", "house.3do"}, list.lbTSOs.Items.Cast(Of String)())
                Assert.Contains("house.3do", f.lbOutput.Items.Cast(Of String)())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShowListsMipNamesOrMissingModel()
        ' A model file whose texture names each end in "mip" and stand after a zero byte.
        File.WriteAllBytes(Path.Combine(dir, "tree.3do"),
            Encoding.ASCII.GetBytes("3DO" & Chr(0) & "bark.mip" & Chr(0) & "xx" & Chr(0) & "leaf.mip" & Chr(0) & "bark.mip" & Chr(0) & "end"))
        ' Points the track folder at dir so the model file written above is found there. house.3do
        ' is never written, so it is the one reported missing.
        CL4Lib.CenteLine.setTrackDir(dir)
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Open(f, dir)
            Using list As TSOList.frmTSOList = OpenList(f)
                list.lbTSOs.SetSelected(0, True)
                list.lbTSOs.SetSelected(1, True)
                list.btnShow.PerformClick()
                ' The expected list shows that bark.mip is listed once although it occurs twice,
                ' and that xx is skipped since it does not end in mip. The missing second model
                ' becomes a line of its own after the first model's names.
                Assert.Equal({"bark.mip", "leaf.mip", "Couldn't find house.3do. Maybe it's shared?"},
                             list.lbMIPs.Items.Cast(Of String)())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShowListsMipNameAtStartOfFile()
        ' The first texture name stands at the very start, with no zero byte before it.
        File.WriteAllBytes(Path.Combine(dir, "tree.3do"), Encoding.ASCII.GetBytes("leaf.mip" & Chr(0) & "end"))
        CL4Lib.CenteLine.setTrackDir(dir)
        Using f As CL4Lib.CL4Mainform = NewMainform()
            Open(f, dir)
            Using list As TSOList.frmTSOList = OpenList(f)
                list.lbTSOs.SetSelected(0, True)
                ' Only the first model is selected, so no line about the unwritten house.3do is
                ' expected.
                list.btnShow.PerformClick()
                Assert.Equal({"leaf.mip"}, list.lbMIPs.Items.Cast(Of String)())
            End Using
        End Using
    End Sub

End Class
