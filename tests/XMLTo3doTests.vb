Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit
Imports XMLTo3do

' Answers each modal window that the window under test opens (file dialogs, the property editor,
' the compile dialog, message boxes) with the handler the test gives, once per window, after the
' handler that opened it has settled; keeps the title or text of each.
Public Class ModalDriver
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly answer As Action(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(ByVal answer As Action(Of Form))
        Me.answer = answer
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso handled.Add(f) Then
                Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Texts.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                Dim modal As Form = f
                f.BeginInvoke(New MethodInvoker(Sub() answer(modal)))
            End If
        Next
    End Sub

    ''' <summary>Types the path into a file dialog and presses its Open or Save button.</summary>
    Public Shared Sub ChooseFile(ByVal dialog As Form, ByVal path As String)
        Dim name As ComboBox = dialog.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First()
        name.Text = path
        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
    End Sub

    Public Shared Sub Close(ByVal f As Form, Optional ByVal result As DialogResult = DialogResult.OK)
        f.DialogResult = result
        f.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

' The program reads its templates and Ground.bmp from its start-up folder, which under the test
' runner is the runner's folder: the files that ship beside the program are put there for the
' tests (those that were missing) and taken away after them.
Public Class StartupFiles
    Implements IDisposable

    Private ReadOnly copied As New List(Of String)

    Public Sub New()
        For Each name As String In New String() {"tdo.dtf", "GroupDescriptor.dtf", "LodSwitchDescriptor.dtf", "StateSwitchDescriptor.dtf", "Ground.bmp"}
            Dim target As String = Path.Combine(Application.StartupPath, name)
            If Not File.Exists(target) Then
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), target)
                copied.Add(target)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        copied.ForEach(AddressOf File.Delete)
    End Sub
End Class

Public Class XMLTo3doTests
    Implements IDisposable, IClassFixture(Of StartupFiles)

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly window As frmXMLToThreedo

    Public Sub New()
        Directory.CreateDirectory(dir)
        window = New frmXMLToThreedo()
        window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.bMin = True
        window.Dispose()
    End Sub

    ''' <summary>A group holding two shapes, each with an appearance (seven textures) and a triangle.</summary>
    Private Function MakeModel(ByVal name As String) As String
        Dim texture As String = "<TextureDescriptor ref=""0""><headname>tex</headname><version>1</version><filename>a.mip</filename><shared>0</shared></TextureDescriptor>"
        Dim unks As String = String.Concat(Enumerable.Range(1, 10).Select(Function(i) "<unk_" & i & ">0</unk_" & i & ">"))
        Dim appearance As String = "<AppearanceDescriptor ref=""0""><headname>app</headname><version>1</version>" & String.Concat(Enumerable.Repeat(texture, 7)) & _
            "<red>1</red><green>1</green><blue>1</blue>" & unks & "</AppearanceDescriptor>"
        Dim verts As String = "<PlainVertexListDescriptor ref=""0""><headname>verts</headname><version>1</version><unk_1>0</unk_1><vert_offset_count>3</vert_offset_count>" & _
            "<vert_x>0</vert_x><vert_x>1</vert_x><vert_x>0</vert_x><vert_y>0</vert_y><vert_y>0</vert_y><vert_y>1</vert_y><vert_z>0</vert_z><vert_z>0</vert_z><vert_z>0</vert_z>" & _
            "<norm_x>0</norm_x><norm_x>0</norm_x><norm_x>0</norm_x><norm_y>0</norm_y><norm_y>0</norm_y><norm_y>0</norm_y><norm_z>1</norm_z><norm_z>1</norm_z><norm_z>1</norm_z>" & _
            "<texturecoords><text_x>0</text_x><text_x>1</text_x><text_x>0</text_x><text_y>0</text_y><text_y>0</text_y><text_y>1</text_y></texturecoords>" & _
            String.Concat(Enumerable.Repeat("<texturecoords></texturecoords>", 11)) & "</PlainVertexListDescriptor>"
        Dim tris As String = "<TriListDescriptor ref=""0""><headname>tris</headname><version>1</version><unk_1>0</unk_1><unk_2>0</unk_2><vert_count>3</vert_count><vert>0</vert><vert>1</vert><vert>2</vert></TriListDescriptor>"
        Dim shape As String = "<ShapeDescriptor ref=""0""><headname>{0}</headname><version>1</version><unk_1>0</unk_1>" & appearance & _
            "<GeometryDescriptor ref=""0""><headname>geo</headname><version>1</version>" & verts & tris & "</GeometryDescriptor></ShapeDescriptor>"
        Dim file As String = Path.Combine(dir, name)
        System.IO.File.WriteAllText(file, "<tdo xmlver=""2""><GroupDescriptor ref=""0""><headname>grp</headname><version>1</version>" & _
            String.Concat(Enumerable.Range(1, 8).Select(Function(i) "<unk_" & i & ">0</unk_" & i & ">")) & "<childcount>2</childcount><children>" & _
            String.Format(shape, "left") & String.Format(shape, "right") & "</children></GroupDescriptor></tdo>")
        Return file
    End Function

    ''' <summary>Opens the file through File > Open and its file dialog.</summary>
    Private Sub OpenModel(ByVal file As String)
        Using New ModalDriver(Sub(f) ModalDriver.ChooseFile(f, file))
            window.FileOpen.PerformClick()
        End Using
    End Sub

    Private Shared Sub DoubleClick(ByVal control As Control)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OpenEditAndSaveWritesTheEditToTheFile()
        Dim file As String = MakeModel("model.xml")
        OpenModel(file)
        Dim group As TreeNode = window.tv1.Nodes(0).Nodes(0)
        Assert.Equal(New String() {"Shape", "Shape"}, group.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        window.tv1.SelectedNode = group.Nodes(1)
        Assert.Equal("right", window.lv1.Items(0).SubItems(1).Text)

        window.lv1.Items(0).Selected = True
        Using New ModalDriver(Sub(f)
                                  CType(f, frmEditValue).tbValue.Text = "rear"
                                  CType(f, frmEditValue).btnOK.PerformClick()
                              End Sub)
            DoubleClick(window.lv1)
        End Using
        window.FileSave.PerformClick()

        Assert.Equal("rear", window.lv1.Items(0).SubItems(1).Text)
        Dim doc As New XmlDocument
        doc.Load(file)
        Assert.Equal(New String() {"left", "rear"}, doc.SelectNodes("/tdo/GroupDescriptor/children/ShapeDescriptor/headname").Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray())
    End Sub

End Class
