Imports System.IO
Imports System.Reflection
Imports CL4Lib
Imports Xunit

' The project window (CL4Proj) as the editor's main window docks it.
Public Class CL4ProjTests
    Inherits InTempFolder

    ''' <summary>The last project, in the removed folder, is forgotten too.</summary>
    Public Overrides Sub Dispose()
        ' An empty CLProjDocument overwrites the remembered last project before the base Dispose
        ' runs, so a later test's started editor does not reopen a project whose folder is gone.
        Call New CLProjDocument().SaveLastProject()
        ' The base class is disposed last because the last-project reset above must happen while
        ' the test still runs.
        MyBase.Dispose()
    End Sub

    ''' <summary>Saves a project holding the given new files; it becomes the last project.</summary>
    Private Shared Function NewProject(ByVal clp As String, ByVal ParamArray files() As String) As String
        Dim proj As New CLProjDocument
        proj.SetProjFileName(clp)
        For Each f As String In files
            ' Each file is created empty on disk before it is added, so the project names real
            ' files; the remove and delete theory later checks whether they still exist.
            File.WriteAllText(f, "")
            proj.AddFile(f)
        Next
        ' The name is the file name without its extension, so oval.clp gives oval, which the tree
        ' then shows as "CL Project:oval".
        proj.SetProjName(Path.GetFileNameWithoutExtension(clp))
        Return clp
    End Function

    ''' <summary>
    ''' Searches the control tree depth first and returns the first CL4Proj it meets, or Nothing if
    ''' there is none; the implicit narrowing in the first Return relies on Option Strict being off.
    ''' </summary>
    Private Shared Function FindProjWindow(ByVal c As Control) As CL4Proj
        If TypeOf c Is CL4Proj Then Return c
        For Each child As Control In c.Controls
            Dim found As CL4Proj = FindProjWindow(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The started editor's project window, brought up by its tab, with the given tree node selected.</summary>
    Private Shared Function ProjWindow(ByVal f As Mainform, Optional ByVal file As Integer = -1) As CL4Proj
        Dim w As CL4Proj = FindProjWindow(f)
        ' The window sits on a TabPage inside a TabControl, and selecting that page brings it to
        ' the front as a click on its tab would.
        CType(w.Parent.Parent, TabControl).SelectedTab = CType(w.Parent, TabPage)
        ' A file of -1 selects the root (project) node; any other value selects that file's node
        ' under the root, counted from 0.
        w.tvProject.SelectedNode = If(file < 0, w.tvProject.Nodes(0), w.tvProject.Nodes(0).Nodes(file))
        Return w
    End Function

    ''' <summary>One of the tree's context-menu items (the menu offers them by the selected node).</summary>
    Private Shared Function MenuItemOf(ByVal w As CL4Proj, ByVal name As String) As MenuItem
        ' The menu items are private instance fields, so they are read by reflection; a misspelt
        ' name makes GetField return Nothing and the call fail.
        Return CType(GetType(CL4Proj).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w), MenuItem)
    End Function

    Private Shared Function Tree(ByVal w As CL4Proj) As String
        ' Flattens the tree to the root text followed by each file's bare name, joined by "|", for
        ' example "CL Project:oval|oval.xtf"; full paths are dropped so the temp folder does not
        ' matter.
        Return String.Join("|", {w.tvProject.Nodes(0).Text}.Concat(w.tvProject.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) Path.GetFileName(n.Text))))
    End Function

    Private Shared Function Saved(ByVal clp As String) As String
        ' A fresh document reopens the .clp from disk, so the result shows what was written, not
        ' the window's state in memory.
        Dim proj As New CLProjDocument
        proj.SetProjFileName(clp)
        proj.OpenProject()
        Dim files() As String = proj.FileNames()
        ' If(files, {}) guards against FileNames giving Nothing; a project with an empty name and
        ' no files gives "", the value the new-project test expects.
        Return String.Join("|", {proj.GetProjName()}.Concat(If(files, {}).Select(Function(n) Path.GetFileName(n))))
    End Function

    <Fact>
    Public Sub OpenProjectShowsTheChosenProject()
        Dim clp As String = NewProject(Path.Combine(dir, "oval.clp"), Path.Combine(dir, "oval.xtf"))
        ' Saved second, this project becomes the last one, so the started editor shows "last"
        ' until the open command swaps it for oval.
        NewProject(Path.Combine(dir, "last.clp"))
        Using f As Mainform = CL4AppTests.Started()
            Dim w As CL4Proj = ProjWindow(f)
            Assert.Equal("CL Project:last", Tree(w))
            ' The driver answers the file dialog that the menu command opens; the click has to run
            ' inside the Using so that the dialog is answered.
            Using New ModalDriver(Sub(m) ModalDriver.ChooseFile(m, clp))
                MenuItemOf(w, "mnuProjOpen").PerformClick()
            End Using
            Assert.Equal("CL Project:oval|oval.xtf", Tree(w))
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectStartsAnEmptyOne()
        NewProject(Path.Combine(dir, "oval.clp"), Path.Combine(dir, "oval.xtf"))
        Using f As Mainform = CL4AppTests.Started()
            Dim w As CL4Proj = ProjWindow(f)
            Using New ModalDriver(Sub(m) ModalDriver.ChooseFile(m, Path.Combine(dir, "new.clp")))
                MenuItemOf(w, "mnuProjNew").PerformClick()
            End Using
            Assert.Equal("CL Project:", Tree(w))
        End Using
        ' After the editor closes, new.clp must hold an empty name and no files.
        Assert.Equal("", Saved(Path.Combine(dir, "new.clp")))
    End Sub

    ''' <summary>
    ''' Remove on file 0 keeps b.xtf in the project and leaves a.xtf on disk; Delete on file 1 keeps
    ''' a.xtf and also removes b.xtf from disk.
    ''' </summary>
    <Theory>
    <InlineData("mnuRemove", 0, "b.xtf", True)>
    <InlineData("mnuDel", 1, "a.xtf", False)>
    Public Sub RemoveAndDeleteTakeTheFileOutOfTheProject(ByVal item As String, ByVal file As Integer, ByVal kept As String, ByVal staysOnDisk As Boolean)
        Dim files() As String = {Path.Combine(dir, "a.xtf"), Path.Combine(dir, "b.xtf")}
        Dim clp As String = NewProject(Path.Combine(dir, "oval.clp"), files)
        Using f As Mainform = CL4AppTests.Started()
            Dim w As CL4Proj = ProjWindow(f, file)
            MenuItemOf(w, item).PerformClick()
            Assert.Equal("CL Project:oval|" & kept, Tree(w))
        End Using
        ' Both commands must also change the saved .clp, checked once the editor has closed.
        Assert.Equal("oval|" & kept, Saved(clp))
        Assert.Equal(staysOnDisk, IO.File.Exists(files(file)))
    End Sub

    <Fact>
    Public Sub RenamingAProjectWithoutFileAsksForItsFile()
        ' Clearing the last project makes the editor start with a project that has no file name.
        Call New CLProjDocument().SaveLastProject()
        Using f As Mainform = CL4AppTests.Started()
            Dim w As CL4Proj = ProjWindow(f)
            Dim grid As PropertyGrid = f.GetPropGrid()
            Assert.IsType(Of ProjSettings)(grid.SelectedObject)
            ' The grid's own edit of the name row, run from a menu item so that the dialog it opens is answered.
            Dim rename As New MenuItem
            AddHandler rename.Click, Sub()
                                         Dim row As GridItem = grid.SelectedGridItem
                                         ' Climbs to the grid's root item so that the search below
                                         ' covers every row.
                                         While row.Parent IsNot Nothing : row = row.Parent : End While
                                         Dim rows As IEnumerable(Of GridItem) = row.GridItems.Cast(Of GridItem)
                                         ' Property rows sit either at the top level or one level
                                         ' down under a category, so both levels are searched;
                                         ' Single fails unless exactly one row is labelled
                                         ' ProjName.
                                         row = rows.Concat(rows.SelectMany(Function(c) c.GridItems.Cast(Of GridItem))).Single(Function(i) i.Label = "ProjName")
                                         ' SetValue is looked up on the row's runtime type rather
                                         ' than on GridItem and is invoked with the new name; the
                                         ' second argument is passed as Nothing.
                                         row.GetType().GetMethod("SetValue").Invoke(row, {"Oval", Nothing})
                                     End Sub
            ' The rename asks for a file to save the nameless project to; answering oval.clp makes
            ' the new name appear in the tree and in that file.
            Using New ModalDriver(Sub(m) ModalDriver.ChooseFile(m, Path.Combine(dir, "oval.clp")))
                rename.PerformClick()
            End Using
            Assert.Equal("CL Project:Oval", Tree(w))
        End Using
        Assert.Equal("Oval", Saved(Path.Combine(dir, "oval.clp")))
    End Sub

End Class
