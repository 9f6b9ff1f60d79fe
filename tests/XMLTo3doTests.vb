Imports System.IO
Imports System.Xml
Imports Xunit
Imports XMLTo3do

Public Class XMLTo3doTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' A window shown for each test; every helper below drives this one instance.
    ''' </summary>
    Private ReadOnly window As frmXMLToThreedo

    ''' <summary>
    ''' Runs before each test because xUnit makes a new instance per test, so each test gets its own
    ''' folder and its own freshly shown window.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dir)
        window = New frmXMLToThreedo()
        window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.bMin = True
        window.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one element per value, for example Elements("vert_x", {0, 1, 0}) gives three vert_x
    ''' elements holding 0, 1 and 0.
    ''' </summary>
    Private Shared Function Elements(ByVal name As String, ByVal values As IEnumerable(Of Integer)) As String
        Return String.Concat(values.Select(Function(v) "<" & name & ">" & v & "</" & name & ">"))
    End Function

    ''' <summary>
    ''' Builds unk_1 through unk_count, each holding 0; for example, Unks(2) gives unk_1 and unk_2.
    ''' </summary>
    Private Shared Function Unks(ByVal count As Integer) As String
        Return String.Concat(Enumerable.Range(1, count).Select(Function(i) "<unk_" & i & ">0</unk_" & i & ">"))
    End Function

    ''' <summary>The positions, normals and texture sets of a vertex list: a triangle (0,0), (1,0), (0,1).</summary>
    Private Shared Function TriangleVerts() As String
        ' All three normals point along +z. Only the first of the twelve texture coordinate sets
        ' is filled; the other eleven are present but empty.
        Return "<vert_offset_count>3</vert_offset_count>" & Elements("vert_x", {0, 1, 0}) & Elements("vert_y", {0, 0, 1}) & Elements("vert_z", {0, 0, 0}) & _
            Elements("norm_x", {0, 0, 0}) & Elements("norm_y", {0, 0, 0}) & Elements("norm_z", {1, 1, 1}) & _
            "<texturecoords>" & Elements("text_x", {0, 1, 0}) & Elements("text_y", {0, 0, 1}) & "</texturecoords>" & _
            String.Concat(Enumerable.Repeat("<texturecoords></texturecoords>", 11))
    End Function

    ''' <summary>
    ''' A triangle list naming vertices 0, 1 and 2 once each, so it makes exactly one triangle.
    ''' </summary>
    Private Const TriList As String = "<TriListDescriptor ref=""0""><headname>tris</headname><version>1</version><unk_1>0</unk_1><unk_2>0</unk_2><vert_count>3</vert_count><vert>0</vert><vert>1</vert><vert>2</vert></TriListDescriptor>"

    ''' <summary>A shape with an appearance (seven textures) and the given vertex list and triangles.</summary>
    Private Shared Function Shape(ByVal name As String, Optional ByVal ref As Integer = 0, Optional ByVal verts As String = Nothing, Optional ByVal tris As String = TriList) As String
        ' Uses a plain vertex list unless a caller passes another one, such as MorphVerts.
        If verts Is Nothing Then verts = "<PlainVertexListDescriptor ref=""0""><headname>verts</headname><version>1</version><unk_1>0</unk_1>" & TriangleVerts() & "</PlainVertexListDescriptor>"
        Dim texture As String = "<TextureDescriptor ref=""0""><headname>tex</headname><version>1</version><filename>a.mip</filename><shared>0</shared></TextureDescriptor>"
        ' The ref attribute can be set per shape so that tests can check that refs are rewritten;
        ' the seven texture descriptors are all the same a.mip texture.
        Return "<ShapeDescriptor ref=""" & ref & """><headname>" & name & "</headname><version>1</version><unk_1>0</unk_1>" & _
            "<AppearanceDescriptor ref=""0""><headname>app</headname><version>1</version>" & String.Concat(Enumerable.Repeat(texture, 7)) & _
            "<red>1</red><green>1</green><blue>1</blue>" & Unks(10) & "</AppearanceDescriptor>" & _
            "<GeometryDescriptor ref=""0""><headname>geo</headname><version>1</version>" & verts & tris & "</GeometryDescriptor></ShapeDescriptor>"
    End Function

    ''' <summary>A model whose root is a group holding the given descriptors, by default two shapes.</summary>
    Private Function MakeModel(ByVal name As String, Optional ByVal children As String = Nothing) As String
        ' By default the group holds two shapes, left and right, in that order, so
        ' Group().Nodes(1) is right.
        If children Is Nothing Then children = Shape("left") & Shape("right")
        Dim file As String = Path.Combine(dir, name)
        ' The childcount is always written as 0, whatever children are passed.
        System.IO.File.WriteAllText(file, "<tdo xmlver=""2""><GroupDescriptor ref=""0""><headname>grp</headname><version>1</version>" & _
            Unks(8) & "<childcount>0</childcount><children>" & children & "</children></GroupDescriptor></tdo>")
        Return file
    End Function

    ''' <summary>Opens the file through File > Open and its file dialog.</summary>
    Private Sub OpenModel(ByVal file As String)
        ' The file dialog is modal, so the driver picks the file from inside it while the menu
        ' click is still running.
        Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, file))
            window.FileOpen.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub OpenEditAndSaveWritesTheEditToTheFile()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        ' The tree root is the 3do node, and its first child is the model's root group.
        Dim group As TreeNode = window.tv1.Nodes(0).Nodes(0)
        Assert.Equal(New String() {"Shape", "Shape"}, group.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        window.tv1.SelectedNode = group.Nodes(1)
        ' Selecting a tree node fills the list view, and column 1 of row 0 holds the shape's
        ' headname.
        Assert.Equal("right", window.lv1.Items(0).SubItems(1).Text)

        EditProperty(0, "rear")
        window.FileSave.PerformClick()

        ' The list view shows the edited value even after saving, and the file on disk is checked
        ' separately below.
        Assert.Equal("rear", window.lv1.Items(0).SubItems(1).Text)
        Dim doc As New XmlDocument
        doc.Load(file)
        Assert.Equal(New String() {"left", "rear"}, doc.SelectNodes("/tdo/GroupDescriptor/children/ShapeDescriptor/headname").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
    End Sub

    <Fact>
    Public Sub AnEditOfAnEmptyValueIsSaved()
        ' A shape whose headname is empty, so the edit replaces an empty value.
        Dim file As String = MakeModel("model.xml", Shape(""))
        OpenModel(file)
        window.tv1.SelectedNode = Group().Nodes(0)
        EditProperty(0, "rear")

        Assert.Equal(New String() {"rear"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub AModelWithEmptyTextureSlotsIsSavedWithThem()
        ' The non-greedy pattern replaces each of the seven texture descriptors on its own with
        ' the placeholder text, instead of one match running from the first to the last.
        Dim file As String = MakeModel("model.xml", System.Text.RegularExpressions.Regex.Replace(Shape("left"), "<TextureDescriptor.*?</TextureDescriptor>", "<TextureDescriptor>[Empty texture]</TextureDescriptor>"))
        OpenModel(file)
        window.tv1.SelectedNode = Group().Nodes(0)
        EditProperty(0, "rear")

        Dim doc As XmlDocument = Saved(file)
        Assert.Equal(New String() {"rear"}, Texts(doc, "//ShapeDescriptor/headname"))
        ' All seven placeholder slots come back unchanged, next to the edited headname.
        Assert.Equal(Enumerable.Repeat("[Empty texture]", 7).ToArray(), Texts(doc, "//TextureDescriptor"))
    End Sub

    <Fact>
    Public Sub TheStatusBarShowsTheHintOfTheSelectedProperty()
        OpenModel(MakeModel("model.xml"))
        window.tv1.SelectedNode = Group().Nodes(0)
        ' The row is both focused and selected, as a click would leave it, before the status bar
        ' is read.
        window.lv1.Items(0).Focused = True
        window.lv1.Items(0).Selected = True
        Assert.Equal("Hint headname: name of the shape.", window.SbHint.Text)
    End Sub

    <Fact>
    Public Sub AVertexListRowShowsAnEmptyHint()
        OpenModel(MakeModel("model.xml", Shape("plain") & Shape("car", verts:=MorphVerts())))
        For Each shape As TreeNode In Group().Nodes
            ' Node 1 of a shape is its geometry, and that node's first child is its vertex list;
            ' both the plain list and the morph list are checked.
            window.tv1.SelectedNode = shape.Nodes(1).Nodes(0)
            window.lv1.Items(0).Focused = True
            window.lv1.Items(0).Selected = True
            Assert.Equal("", window.SbHint.Text)
        Next
    End Sub

    <Fact>
    Public Sub NewStartsAFileFromTheTemplate()
        Dim file As String = Path.Combine(dir, "new.xml")
        ' The dialog picks a path that does not exist yet, and the new file is written there.
        Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, file))
            window.FileNew.PerformClick()
        End Using

        ' The window title shows the new file's full path after "MX: ".
        Assert.Equal("MX: " & file, window.Text)
        Assert.Equal("3do", window.tv1.Nodes(0).Text)
        Dim doc As New XmlDocument
        doc.Load(file)
        Assert.Equal("2", doc.DocumentElement.GetAttribute("xmlver"))
        Assert.Equal("tdo", doc.DocumentElement.LocalName)
    End Sub

    <Fact>
    Public Sub AFileWithoutAnyObjectOpens()
        Dim file As String = Path.Combine(dir, "new.xml")
        ' A root element with no child at all.
        System.IO.File.WriteAllText(file, "<tdo xmlver=""2"" />")
        OpenModel(file)

        Assert.Equal("3do", window.tv1.Nodes(0).Text)
        Assert.Empty(window.tv1.Nodes(0).Nodes)
    End Sub

    <Fact>
    Public Sub CompileWritesTheOpenFilesTdoUnderTheNamesHandedIn()
        Dim file As String = MakeModel("model.xml")
        Dim tdoFile As String = Path.Combine(dir, "model.3do")
        ' Stores a different xml path in the compile dialog's saved settings. The asserts below
        ' show that the dialog fills in the open file's path instead.
        SaveSetting("Talrerix", "settings", "xmlFilePath", Path.Combine(dir, "other.xml"))
        OpenModel(file)
        Dim shown As New List(Of String)
        ' The first pass enters a save name and compiles; the second pass only records what the
        ' dialog shows and closes it.
        For Each save As String In New String() {tdoFile, Nothing}
            Using New ModalDriver(Sub(f)
                                      If TypeOf f Is frmTalrerix Then
                                          Dim dialog As frmTalrerix = CType(f, frmTalrerix)
                                          shown.Add(dialog.txtXmlFile.Text & "|" & dialog.txtSaveFile.Text)
                                          If save IsNot Nothing Then
                                              dialog.txtSaveFile.Text = save
                                              dialog.Command1.PerformClick()
                                          End If
                                      End If
                                      ' Every modal form is closed, the compile dialog after its
                                      ' Command1 click as well, so the toolbar click can return.
                                      ModalDriver.Close(f)
                                  End Sub)
                ' The toolbar raises button clicks only from input, so the event is raised
                ' directly, carrying the Compile button.
                Raise(window.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(window.tbbCompile))
            End Using
        Next

        ' The save box was empty on the first opening and held the .3do name on the second, so the
        ' dialog remembers that name between openings.
        Assert.Equal(New String() {file & "|", file & "|" & tdoFile}, shown.ToArray())
        Dim bytes As Byte() = System.IO.File.ReadAllBytes(tdoFile)
        ' Object 1, class 2, then the class name "GroupDescriptor" with its length and terminator.
        Assert.Equal(New Integer() {1, 2, 16}, Enumerable.Range(0, 3).Select(Function(i) BitConverter.ToInt32(bytes, i * 4)).ToArray())
        ' The 15 name characters start at byte 12, right after the three 4-byte integers read
        ' above.
        Assert.Equal("GroupDescriptor", System.Text.Encoding.ASCII.GetString(bytes, 12, 15))
    End Sub

    <Fact>
    Public Sub CompileDisposesItsDialogWhenClosed()
        Dim dialog As Form = Nothing
        Using New ModalDriver(Sub(f)
                                  dialog = f
                                  ModalDriver.Close(f)
                              End Sub)
            Raise(window.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(window.tbbCompile))
            ' Checked inside the Using, right after the toolbar click has returned.
            Assert.True(dialog.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsAreKeptInTheRegistry()
        ' The first opening sets four options and confirms with OK; the second opening below only
        ' reads them and cancels.
        Using New ModalDriver(Sub(f)
                                  Dim options As frmOptions = CType(f, frmOptions)
                                  options.tbImageDir.Text = Path.Combine(dir, "images")
                                  options.tbLinkDir.Text = Path.Combine(dir, "links")
                                  options.cbGroundPlane.Checked = False
                                  options.tbZPlane.Text = "-1.5"
                                  options.btnOk.PerformClick()
                              End Sub)
            window.ToolsOptions.PerformClick()
        End Using
        Dim shown As String = Nothing
        Using New ModalDriver(Sub(f)
                                  Dim options As frmOptions = CType(f, frmOptions)
                                  ' cbPreview was never touched, so it shows the value it had
                                  ' before the test.
                                  shown = String.Join("|", options.tbImageDir.Text, options.tbLinkDir.Text, options.cbPreview.Checked, options.cbGroundPlane.Checked, options.tbZPlane.Text)
                                  options.btnCancel.PerformClick()
                              End Sub)
            window.ToolsOptions.PerformClick()
        End Using

        Assert.Equal(String.Join("|", Path.Combine(dir, "images"), Path.Combine(dir, "links"), True, False, "-1.5"), shown)
        ' The link folder is also readable through utils, outside the dialog.
        Assert.Equal(Path.Combine(dir, "links"), utils.GetLinkDir())
    End Sub

    ' With the preview off from the start, a file is opened and the window resized: the preview
    ' box follows the window.
    <Fact>
    Public Sub WithThePreviewOffFromTheStartTheWindowResizes()
        ' Turns the preview off before the window is built; the Finally turns it back on even if
        ' an assertion fails.
        utils.SetPreview(0)
        Try
            Using w As New frmXMLToThreedo()
                w.Show()
                Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, MakeModel("model.xml")))
                    w.FileOpen.PerformClick()
                End Using
                w.Width += 50
                ' The picture box's right edge stays on the window's width after the resize.
                Assert.Equal(w.Width - w.pb3d.Left, w.pb3d.Width)
            End Using
        Finally
            utils.SetPreview(1)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsWithANonNumericPlaneZStayOpenAndSaveNothing()
        Dim imageDir As String = utils.GetImageDir()
        Dim stayedOpen As Boolean = False
        Using New ModalDriver(Sub(f)
                                  Dim options As frmOptions = CType(f, frmOptions)
                                  options.tbImageDir.Text = Path.Combine(dir, "images")
                                  options.tbZPlane.Text = "abc"
                                  options.btnOk.PerformClick()
                                  ' Read right after OK, while still inside the dialog: the dialog
                                  ' is still visible because the Z value is not a number.
                                  stayedOpen = options.Visible
                              End Sub)
            window.ToolsOptions.PerformClick()
        End Using

        Assert.True(stayedOpen)
        ' The image folder typed in the same dialog was not stored either, so a bad Z value blocks
        ' saving every option.
        Assert.Equal(imageDir, utils.GetImageDir())
    End Sub

    ''' <summary>Opens the tree's context menu on the node, as a right-click does, and returns the item named, or Nothing where it isn't offered.</summary>
    Private Function MenuItem(ByVal node As TreeNode, ByVal text As String) As MenuItem
        window.tv1.SelectedNode = node
        ' Raising Popup builds the menu items for the node selected just before, so the offered
        ' items depend on that node.
        PopUp(window.ContextMenu1, window.tv1)
        ' SingleOrDefault returns Nothing when the item is absent, which the Paste checks rely on.
        Return window.ContextMenu1.MenuItems.Cast(Of MenuItem).SingleOrDefault(Function(m) m.Text = text)
    End Function

    Private Function Group() As TreeNode
        Return window.tv1.Nodes(0).Nodes(0)
    End Function

    Private Shared Function Labels(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>File > Save, then the saved file.</summary>
    Private Function Saved(ByVal file As String) As XmlDocument
        ' The file is saved through the menu and read back from disk, so asserts see what was
        ' written, not what the window holds.
        window.FileSave.PerformClick()
        Dim doc As New XmlDocument
        doc.Load(file)
        Return doc
    End Function

    Private Shared Function Texts(ByVal doc As XmlDocument, ByVal path As String) As String()
        Return doc.SelectNodes(path).Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    ''' <summary>Compiles the open file from the toolbar into the .3do beside it and returns what the compiler said.</summary>
    Private Function CompileSaved(ByVal file As String) As String()
        ' Sets the shape path to the test folder and the output to the .3do beside the file, then
        ' compiles; every form, the compile dialog included, is closed afterwards.
        Using driver As New ModalDriver(Sub(f)
                                            If TypeOf f Is frmTalrerix Then
                                                CType(f, frmTalrerix).txtShapePath.Text = dir & "/"
                                                CType(f, frmTalrerix).txtSaveFile.Text = Path.ChangeExtension(file, ".3do")
                                                CType(f, frmTalrerix).Command1.PerformClick()
                                            End If
                                            ModalDriver.Close(f)
                                        End Sub)
            Raise(window.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(window.tbbCompile))
            ' The first recorded text is dropped; the remaining ones are what the compile
            ' reported, which is "done" on success.
            Return driver.Texts.Skip(1).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The row is the list view row of the property; for example, row 0 is headname and, for a
    ''' state switch, row 12 is statename.
    ''' </summary>
    Private Sub EditProperty(ByVal row As Integer, ByVal value As String)
        EditRow(window.lv1, window.lv1.Items(row), value)
    End Sub

    <Fact>
    Public Sub CopyAndPasteAddsTheShapeToTheGroup()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        MenuItem(Group().Nodes(0), "Copy").PerformClick()
        ' Paste is run on the group, which appends the copy after the existing children.
        MenuItem(Group(), "Paste").PerformClick()

        Assert.Equal(New String() {"Shape", "Shape", "Shape"}, Labels(Group()))
        Assert.Equal(New String() {"left", "right", "left"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
        ' The pasted copy must also compile without any message other than "done".
        Assert.Equal(New String() {"done"}, CompileSaved(file))
    End Sub

    <Fact>
    Public Sub PasteIsOfferedOnlyWhereTheParentTakesTheCopy()
        OpenModel(MakeModel("model.xml"))
        MenuItem(Group().Nodes(0), "Copy").PerformClick()

        Assert.NotNull(MenuItem(Group(), "Paste"))
        ' Neither a shape nor the root node offers Paste for a copied shape.
        Assert.Null(MenuItem(Group().Nodes(1), "Paste"))
        Assert.Null(MenuItem(window.tv1.Nodes(0), "Paste"))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheShape()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        MenuItem(Group().Nodes(0), "Delete").PerformClick()

        Assert.Equal(New String() {"Shape"}, Labels(Group()))
        Assert.Equal(New String() {"right"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub DeleteOnTheRootLeavesTheTree()
        OpenModel(MakeModel("model.xml"))
        Using driver As New ModalDriver()
            MenuItem(window.tv1.Nodes(0), "Delete").PerformClick()
            ' Deleting the root is refused with this message box.
            Assert.Equal(New String() {"Can't delete tdo."}, driver.Texts.ToArray())
        End Using
        Assert.Equal(New String() {"Group"}, Labels(window.tv1.Nodes(0)))
    End Sub

    <Fact>
    Public Sub MoveUpAndDownReorderTheShapes()
        Dim file As String = MakeModel("model.xml", Shape("a") & Shape("b") & Shape("c"))
        OpenModel(file)
        ' Moving c up from index 2 gives a, c, b; moving a down from index 0 then gives c, a, b.
        MenuItem(Group().Nodes(2), "Move Up").PerformClick()
        Assert.Equal(New String() {"a", "c", "b"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
        MenuItem(Group().Nodes(0), "Move Down").PerformClick()
        Assert.Equal(New String() {"c", "a", "b"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
        Assert.Equal(New String() {"done"}, CompileSaved(file))
    End Sub

    <Fact>
    Public Sub MoveUpMovesAPointLight()
        Dim file As String = MakeModel("model.xml", Shape("plain") & "<PointLightingDescriptor ref=""6""><child>" & Shape("lamp") & "</child></PointLightingDescriptor>")
        OpenModel(file)
        ' The point light at index 1 moves above the plain shape, and the shape it wraps moves
        ' with it in the saved order.
        MenuItem(Group().Nodes(1), "Move Up").PerformClick()

        Assert.Equal(New String() {"PointLight", "Shape"}, Labels(Group()))
        Assert.Equal(New String() {"lamp", "plain"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    ''' <summary>A transform at the origin (or, by name, another kind with count unk fields) holding the given children element.</summary>
    Private Shared Function Transform(ByVal children As String, Optional ByVal name As String = "Transform", Optional ByVal count As Integer = 14) As String
        ' Unks uses 14 fields by default; the animated transform below passes 15. Translation and
        ' rotation are all 0, and the children element is passed in whole, so tests can use either
        ' child or children.
        Return "<" & name & "Descriptor ref=""0""><headname>move</headname><version>1</version>" & Unks(count) & _
            String.Concat({"trans_x", "trans_y", "trans_z", "rot_x", "rot_y", "rot_z"}.Select(Function(n) Elements(n, {0}))) & children & "</" & name & "Descriptor>"
    End Function

    <Fact>
    Public Sub MoveUpMovesATransform()
        Dim file As String = MakeModel("model.xml", Shape("plain") & Transform("<children>" & Shape("moved") & "</children>"))
        OpenModel(file)
        MenuItem(Group().Nodes(1), "Move Up").PerformClick()

        Assert.Equal(New String() {"Transform", "Shape"}, Labels(Group()))
        Assert.Equal(New String() {"moved", "plain"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub ANewDescriptorOnAMovedGroupShowsUnderIt()
        Dim file As String = MakeModel("model.xml", "<GroupDescriptor ref=""0""><headname>gE</headname><version>1</version>" & Unks(8) & _
            "<childcount>0</childcount><children>" & Shape("inner") & "</children></GroupDescriptor>" & Shape("right"))
        OpenModel(file)
        ' The inner group gE moves from index 0 to index 1, so index 1 is now that group.
        MenuItem(Group().Nodes(0), "Move Down").PerformClick()
        MenuItem(Group().Nodes(1), "New Group Descriptor").PerformClick()

        ' The new group is added under the moved group, after its inner shape, which shows that
        ' the tree node still refers to the moved descriptor.
        Assert.Equal(New String() {"Shape", "Group"}, Labels(Group().Nodes(1)))
        Assert.Equal(New String() {"ShapeDescriptor", "GroupDescriptor"}, _
                     Saved(file).SelectNodes("/tdo/GroupDescriptor/children/GroupDescriptor/children/*").Cast(Of XmlNode).Select(Function(n) n.LocalName).ToArray())
    End Sub

    <Fact>
    Public Sub AnEditOfTheNeighbourAfterAMoveIsSaved()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        ' After the move, index 0 is right, so the edit below renames right to rear and the file
        ' then reads rear, left.
        MenuItem(Group().Nodes(0), "Move Down").PerformClick()
        window.tv1.SelectedNode = Group().Nodes(0)
        EditProperty(0, "rear")

        Assert.Equal(New String() {"rear", "left"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub NewDescriptorsAreAddedToTheGroup()
        Dim file As String = MakeModel("model.xml")
        ' Writes 0.xml holding one shape into the test folder before the Link descriptor is added.
        System.IO.File.WriteAllText(Path.Combine(dir, "0.xml"), "<tdo xmlver=""2"">" & Shape("linked") & "</tdo>")
        OpenModel(file)
        For Each item As String In New String() {"New StateSwitch Descriptor", "New Lod Descriptor", "New Group Descriptor", "New Empty Descriptor", "New Link Descriptor"}
            MenuItem(Group(), item).PerformClick()
        Next

        ' Each new descriptor is appended in the order the items were clicked; the Lod and
        ' StateSwitch items show the labels Lod and State Switch.
        Assert.Equal(New String() {"Shape", "Shape", "State Switch", "Lod", "Group", "Empty", "Link"}, Labels(Group()))
        Dim doc As XmlDocument = Saved(file)
        Assert.Equal(New String() {"ShapeDescriptor", "ShapeDescriptor", "StateSwitchDescriptor", "LodSwitchDescriptor", "GroupDescriptor", "EmptyDescriptor", "LinkDescriptor"}, _
                     doc.SelectSingleNode("/tdo/GroupDescriptor/children").ChildNodes.Cast(Of XmlNode).Select(Function(n) n.LocalName).ToArray())
        Assert.Equal(New String() {"done"}, CompileSaved(file))
    End Sub

    <Fact>
    Public Sub NewDescriptorsAreAddedUnderTransformsAndLights()
        ' Five containers: two transforms, a billboard and two lights. Each has an empty child or
        ' children element.
        Dim file As String = MakeModel("model.xml", Transform("<children />") & Transform("<children />", "AnimatedTransform", 15) & _
            "<BillboardDescriptor ref=""0""><child /></BillboardDescriptor><PointLightingDescriptor ref=""0""><child /></PointLightingDescriptor>" & _
            "<SelfLightingDescriptor ref=""0""><headname>glow</headname><version>1</version>" & Unks(20) & "<child /></SelfLightingDescriptor>")
        OpenModel(file)
        Using driver As New ModalDriver()
            For Each node As TreeNode In Group().Nodes
                MenuItem(node, "New Empty Descriptor").PerformClick()
            Next
            ' No message box appeared for any of the five containers.
            Assert.Empty(driver.Texts)
        End Using

        Assert.Equal(Enumerable.Repeat("Empty", 5).ToArray(), Group().Nodes.Cast(Of TreeNode).Select(Function(n) String.Join("|", Labels(n))).ToArray())
        ' Each Empty descriptor sits inside its container's child or children element, two levels
        ' below the group's children.
        Assert.Equal(5, Saved(file).SelectNodes("/tdo/GroupDescriptor/children/*/*/EmptyDescriptor").Count)
    End Sub

    <Fact>
    Public Sub ImportShapeDescriptorCopiesTheShapeOfAnotherModel()
        Dim file As String = MakeModel("model.xml")
        Dim other As String = Path.Combine(dir, "other.xml")
        System.IO.File.WriteAllText(other, "<tdo xmlver=""2"">" & Shape("imported") & "</tdo>")
        OpenModel(file)
        Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, other))
            ' The file dialog chooses the other model, and its shape is appended after left and
            ' right.
            MenuItem(Group(), "Import ShapeDescriptor").PerformClick()
        End Using

        Assert.Equal(New String() {"Shape", "Shape", "Shape"}, Labels(Group()))
        Assert.Equal(New String() {"left", "right", "imported"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
        Assert.Equal(New String() {"done"}, CompileSaved(file))
    End Sub

    Private Function ExportX(ByVal shape As TreeNode, Optional ByVal name As String = "shape.x") As String
        Dim xFile As String = Path.Combine(dir, name)
        ' The save dialog chooses the path, and the exported text is read back once the menu click
        ' returns.
        Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, xFile))
            MenuItem(shape, "Export to .x").PerformClick()
        End Using
        Return System.IO.File.ReadAllText(xFile)
    End Function

    <Fact>
    Public Sub ExportXWritesTheShapesMesh()
        OpenModel(MakeModel("model.xml"))
        Dim x As String = ExportX(Group().Nodes(0))

        Assert.StartsWith("xof 0302txt 0032", x)
        ' Carriage returns are removed so that the match holds with either line ending: three
        ' vertices, then one face with indices 0, 1, 2.
        Assert.Contains("Mesh {" & vbLf & "3;" & vbLf & "0.000000;0.000000;0.000000;," & vbLf & "1.000000;0.000000;0.000000;," & vbLf & "0.000000;1.000000;0.000000;;" & vbLf & "1;" & vbLf & "3;0,1,2;;", x.Replace(vbCr, ""))
        ' The texture file a.mip is written as a.bmp in the export.
        Assert.Contains("TextureFilename {" & vbLf & """a.bmp"";", x.Replace(vbCr, ""))
    End Sub

    ''' <summary>A region-morph vertex list: the triangle, with rend_damage at 24 moving vertex 1 by 5 along x.</summary>
    Private Shared Function MorphVerts() As String
        ' Vertex 1 at (1,0,0) moves by 5 along x to (6,0,0) while rend_damage is applied with
        ' value 24.
        Return "<RegionMorphVertexListDescriptor ref=""0""><headname>morph</headname><version>1</version><unk_1>0</unk_1>" & TriangleVerts() & _
            "<variable_count>1</variable_count><variable><name>rend_damage</name><unk_1>0</unk_1><value>24</value><vert_offset_count>1</vert_offset_count>" & _
            "<morphedvert_x>5</morphedvert_x><morphedvert_y>0</morphedvert_y><morphedvert_z>0</morphedvert_z><morphednorm_x>0</morphednorm_x>" & _
            "<morphednorm_y>0</morphednorm_y><morphednorm_z>0</morphednorm_z><morphedvert_index>1</morphedvert_index></variable></RegionMorphVertexListDescriptor>"
    End Function

    <Fact>
    Public Sub DamageTogglesMoveTheMorphedVertices()
        OpenModel(MakeModel("model.xml", Shape("car", verts:=MorphVerts())))
        window.tv1.SelectedNode = Group().Nodes(0)
        ' Clicking the two items turns the damage display on; clicking them again below turns it
        ' off.
        window.rend_damage.PerformClick()
        window.damage_24.PerformClick()
        Dim damaged As String = ExportX(Group().Nodes(0), "damaged.x")
        window.rend_damage.PerformClick()
        window.damage_24.PerformClick()

        ' Vertex 1 was exported at x = 1 + 5 = 6 while damage was on.
        Assert.Contains("6.000000;0.000000;0.000000;,", damaged)
        Assert.False(window.rend_damage.Checked)
        ' With damage off, vertex 1 is back at x = 1.
        Assert.Contains("1.000000;0.000000;0.000000;,", ExportX(Group().Nodes(0)))
    End Sub

    <Fact>
    Public Sub AMorphedVariableWithoutVerticesLeavesTheOthersApplied()
        Dim empty As String = "<variable><name>rend_damage</name><unk_1>0</unk_1><value>24</value><vert_offset_count>0</vert_offset_count></variable>"
        ' The empty variable is inserted right after variable_count, so it comes before the one
        ' that moves vertex 1.
        OpenModel(MakeModel("model.xml", Shape("car", verts:=MorphVerts().Replace("<variable_count>1</variable_count>", "<variable_count>2</variable_count>" & empty))))
        window.tv1.SelectedNode = Group().Nodes(0)
        Try
            window.rend_damage.PerformClick()
            window.damage_24.PerformClick()
            ' The empty variable does not stop the other variable's offset: vertex 1 is still
            ' exported at x = 6.
            Assert.Contains("6.000000;0.000000;0.000000;,", ExportX(Group().Nodes(0)))
        Finally
            ' Clicks the same two items again whether or not the assert held; in the test above,
            ' this second pair of clicks turns the damage off.
            window.rend_damage.PerformClick()
            window.damage_24.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub StateAndSwitchValuesAreAdded()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        MenuItem(Group(), "New StateSwitch Descriptor").PerformClick()
        MenuItem(Group(), "New Lod Descriptor").PerformClick()
        ' The new State Switch is at index 2 and the new Lod at index 3, after the two shapes.
        MenuItem(Group().Nodes(2), "Add State Value").PerformClick()
        MenuItem(Group().Nodes(3), "Add Switch Value").PerformClick()
        window.tv1.SelectedNode = Group().Nodes(2).Nodes(0).Nodes(0)
        ' Edits the first state value under the state switch's first child node to 2; the switch
        ' value keeps its 0.
        EditProperty(0, "2")

        Assert.Equal(New String() {"State"}, Labels(Group().Nodes(2).Nodes(0)))
        Assert.Equal(New String() {"Switch"}, Labels(Group().Nodes(3).Nodes(0)))
        Dim doc As XmlDocument = Saved(file)
        Assert.Equal(New String() {"2"}, Texts(doc, "//StateSwitchDescriptor/stateArray/*"))
        Assert.Equal(New String() {"0"}, Texts(doc, "//LodSwitchDescriptor/lodArray/*"))
        Assert.Equal(New String() {"done"}, CompileSaved(file))
    End Sub

    <Fact>
    Public Sub LinksLoadAndUnloadTheLinkedModel()
        Dim linkDir As String = Path.Combine(dir, "links")
        Directory.CreateDirectory(linkDir)
        ' The link below has ref 7, and its model is put in the link folder as 7.xml.
        System.IO.File.WriteAllText(Path.Combine(linkDir, "7.xml"), "<tdo xmlver=""2"">" & Shape("linked") & "</tdo>")
        utils.setLinkDir(linkDir)
        OpenModel(MakeModel("model.xml", "<LinkDescriptor ref=""7"" />"))
        Dim link As LinkDesc = CType(Group().Nodes(0).Tag, LinkDesc)

        ' No radius before the link is loaded; it becomes 1.0 once the linked triangle is loaded.
        Assert.Null(link.GetRadius())
        MenuItem(Group().Nodes(0), "Refresh Link").PerformClick()
        Assert.Equal(1.0, CDbl(link.GetRadius()))
        MenuItem(Group(), "UnLoad All Child Links").PerformClick()
        Assert.Null(link.GetRadius())
        ' Loading all links first asks for confirmation, which the driver answers with Yes.
        Using driver As New ModalDriver(Sub(f) ModalDriver.Close(f, DialogResult.Yes))
            MenuItem(Group(), "Load All Child Links").PerformClick()
            Assert.Equal(New String() {"This process may take quite a bit of memory. Are you sure?"}, driver.Texts.ToArray())
        End Using
        Assert.Equal(1.0, CDbl(link.GetRadius()))
    End Sub

    <Fact>
    Public Sub SetAllSubnodeRefToZeroReachesBillboardAndLightChildren()
        ' The seven descriptors start with refs 3 to 9: the plain shape, then each wrapper and the
        ' shape it holds.
        Dim file As String = MakeModel("model.xml", Shape("plain", 3) & _
            "<BillboardDescriptor ref=""4""><child>" & Shape("board", 5) & "</child></BillboardDescriptor>" & _
            "<PointLightingDescriptor ref=""6""><child>" & Shape("lamp", 7) & "</child></PointLightingDescriptor>" & _
            "<SelfLightingDescriptor ref=""8""><headname>glow</headname><version>1</version>" & Unks(20) & "<child>" & Shape("glow", 9) & "</child></SelfLightingDescriptor>")
        OpenModel(file)
        MenuItem(Group(), "Set All Subnode To Ref=0").PerformClick()

        Dim doc As XmlDocument = Saved(file)
        ' The path starts at //children//, so the top group's own ref is not counted; all seven
        ' nested refs must read 0.
        Assert.Equal(Enumerable.Repeat("0", 7).ToArray(), Texts(doc, "//children//*[self::ShapeDescriptor or self::BillboardDescriptor or self::PointLightingDescriptor or self::SelfLightingDescriptor]/@ref"))
    End Sub

    <Fact>
    Public Sub ACommentBeforeAChildIsPassedOver()
        Dim note As String = "<!-- note -->"
        ' Each container has a comment before its shape; the tree must still show the shape under
        ' each one, and saving must keep all four.
        Dim file As String = MakeModel("model.xml", Transform("<child>" & note & Shape("moved") & "</child>") & _
            "<BillboardDescriptor ref=""0""><child>" & note & Shape("board") & "</child></BillboardDescriptor>" & _
            "<PointLightingDescriptor ref=""0""><child>" & note & Shape("lamp") & "</child></PointLightingDescriptor>" & _
            "<SelfLightingDescriptor ref=""0""><headname>glow</headname><version>1</version>" & Unks(20) & "<child>" & note & Shape("glow") & "</child></SelfLightingDescriptor>")
        OpenModel(file)

        Assert.Equal(Enumerable.Repeat("Shape", 4).ToArray(), Group().Nodes.Cast(Of TreeNode).Select(Function(n) String.Join("|", Labels(n))).ToArray())
        Assert.Equal(New String() {"moved", "board", "lamp", "glow"}, Texts(Saved(file), "//ShapeDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub ALinkIsPastedIntoAChildElement()
        ' The link is at index 0, and the transform, billboard and self light follow at indices 1
        ' to 3, each with an empty child element.
        Dim file As String = MakeModel("model.xml", "<LinkDescriptor ref=""7"" />" & Transform("<child />") & "<BillboardDescriptor ref=""0""><child /></BillboardDescriptor>" & _
            "<SelfLightingDescriptor ref=""0""><headname>glow</headname><version>1</version>" & Unks(20) & "<child /></SelfLightingDescriptor>")
        OpenModel(file)
        MenuItem(Group().Nodes(0), "Copy").PerformClick()
        Using driver As New ModalDriver()
            For i As Integer = 1 To 3
                MenuItem(Group().Nodes(i), "Paste").PerformClick()
            Next
            Assert.Empty(driver.Texts)
        End Using

        Assert.Equal(Enumerable.Repeat("Link", 3).ToArray(), Group().Nodes.Cast(Of TreeNode).Skip(1).Select(Function(n) String.Join("|", Labels(n))).ToArray())
        Assert.Equal(3, Saved(file).SelectNodes("/tdo/GroupDescriptor/children/*/child/LinkDescriptor").Count)
    End Sub

    <Fact>
    Public Sub AnAnimatedTransformUnderALodSwitchIsLoaded()
        ' The Lod switch lists an animated transform as its child, shown before its Switches node.
        OpenModel(MakeModel("model.xml", "<LodSwitchDescriptor ref=""0""><headname>lod</headname><version>1</version>" & Unks(8) & "<childcount>1</childcount>" & _
            "<unk_9>0</unk_9><unk_10>0</unk_10><unk_11>0</unk_11><unk_12>0</unk_12><lodArray /><children><AnimatedTransformDescriptor ref=""0"" /></children></LodSwitchDescriptor>"))

        Assert.Equal(New String() {"AnimatedTransform", "Switches"}, Labels(Group().Nodes(0)))
    End Sub

    ' An older file without lodArray, where a comment follows unk_12: its switch moves into a new lodArray.
    <Fact>
    Public Sub ALodSwitchWithoutLodArrayBehindACommentIsLoaded()
        Dim file As String = MakeModel("model.xml", "<LodSwitchDescriptor ref=""0""><headname>lod</headname><version>1</version>" & Unks(8) & "<childcount>0</childcount>" & _
            "<unk_9>0</unk_9><unk_10>0</unk_10><unk_11>0</unk_11><unk_12>0</unk_12><!-- near --><switch>5</switch><children /></LodSwitchDescriptor>")
        ' Loads the file directly on another thread and waits at most 10 seconds, so a load that
        ' never ends fails the test instead of hanging it.
        Assert.True(Threading.Tasks.Task.Run(Sub() Call New tdo().open3doXmlFile(file)).Wait(10000), "the file was still loading after 10 s")
        OpenModel(file)

        Assert.Equal(New String() {"Switch"}, Labels(Group().Nodes(0).Nodes(0)))
        ' The saved file now holds the switch value 5 inside a lodArray.
        Assert.Equal(New String() {"5"}, Texts(Saved(file), "//LodSwitchDescriptor/lodArray/switch"))
    End Sub

    <Fact>
    Public Sub AFanCountsAndExportsItsOwnTriangles()
        ' A fan of four vertices 0, 1, 2, 1 gives two triangles: (0,1,2) and (0,2,1), each sharing
        ' the first vertex.
        Dim fan As String = "<TriFanDescriptor ref=""0""><headname>fan</headname><version>1</version><unk_1>0</unk_1><vert_count>4</vert_count><vert>0</vert><vert>1</vert><vert>2</vert><vert>1</vert></TriFanDescriptor>"
        OpenModel(MakeModel("model.xml", Shape("fan", tris:=fan)))
        window.tv1.SelectedNode = Group().Nodes(0).Nodes(1)

        ' The PolyGons row counts the fan's two triangles, not its four vertex entries.
        Assert.Equal("2", window.lv1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "PolyGons").SubItems(1).Text)
        Assert.Contains("0.000000;1.000000;0.000000;;" & vbLf & "2;" & vbLf & "3;0,1,2;," & vbLf & "3;0,2,1;;", ExportX(Group().Nodes(0)).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub AnEditedStateNameIsSaved()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        MenuItem(Group(), "New StateSwitch Descriptor").PerformClick()
        window.tv1.SelectedNode = Group().Nodes(2)
        EditProperty(12, "doors")

        Assert.Equal(New String() {"doors"}, Texts(Saved(file), "//StateSwitchDescriptor/statename"))
    End Sub

    <Fact>
    Public Sub AnEditedAppearanceOrGeometryIsSaved()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        window.tv1.SelectedNode = Group().Nodes(0).Nodes(0)
        ' Row 2 of the first shape's appearance is red; only that shape changes, so the file reads
        ' 0 then 1.
        EditProperty(2, "0")
        window.tv1.SelectedNode = Group().Nodes(0).Nodes(1)
        EditProperty(0, "body")

        Dim doc As XmlDocument = Saved(file)
        Assert.Equal(New String() {"0", "1"}, Texts(doc, "//AppearanceDescriptor/red"))
        Assert.Equal(New String() {"body", "geo"}, Texts(doc, "//GeometryDescriptor/headname"))
    End Sub

    <Fact>
    Public Sub ClosingAfterFileSaveAsksNothing()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        window.tv1.SelectedNode = Group()
        EditProperty(0, "body")
        window.FileSave.PerformClick()
        ' Any question box would be answered with Cancel and its text recorded, so an empty list
        ' means closing asked nothing.
        Using driver As New ModalDriver(Sub(f) ModalDriver.Close(f, DialogResult.Cancel))
            window.Close()
            Assert.Empty(driver.Texts)
        End Using
        ' The window actually closed, and was disposed, after the save.
        Assert.True(window.IsDisposed)
    End Sub

End Class
