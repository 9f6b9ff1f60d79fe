Imports CL4Lib
Imports System
Imports System.CodeDom.Compiler
Imports System.CodeDom
Imports System.IO
Imports System.ComponentModel

Public Class CL4Proj

    ''' <summary>
    ''' mainform must be set before the form loads, because OnLoad takes the property grid from it.
    ''' </summary>
    Public Sub New(ByVal _mainform As CL4Lib.CL4Mainform)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mainform = _mainform
    End Sub

    Dim mainform As CL4Lib.CL4Mainform
    Private WithEvents propGrid As System.Windows.Forms.PropertyGrid
    Private CLProj As CLProjDocument
    Private projfiles() As String
    Private mnuAdd As New MenuItem("Add File")
    Private mnuProjOpen As New MenuItem("Open Project")
    Private mnuProjNew As New MenuItem("New Project")
    Private mnuDel As New MenuItem("Delete")
    Private mnuRemove As New MenuItem("Remove")
    Private projSettings As ProjSettings


    ''' <summary>
    ''' Rebuilds the whole tree with the project as root at index 0 and files as its children. Other
    ''' handlers find the root by Nodes(0), so it must stay first. With no file list, only the root
    ''' is shown.
    ''' </summary>
    Public Sub LoadTreeView()
        Dim strFile As String
        tvProject.Nodes.Clear()
        tvProject.Nodes.Add(New TreeNode("CL Project:" + CLProj.GetProjName))

        If projfiles IsNot Nothing Then
            For Each strFile In projfiles
                tvProject.Nodes(0).Nodes.Add(New TreeNode(strFile))
            Next
        End If
        tvProject.Nodes(0).Expand()
    End Sub

    ''' <summary>
    ''' The project must be opened before its file names and name are read.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        CLProj = New CLProjDocument
        CLProj.GetLastProject()
        CLProj.OpenProject()
        projfiles = CLProj.FileNames()
        ' The grid belongs to the main form and is shared, so its sort setting applies there too.
        propGrid = mainform.GetPropGrid
        propGrid.PropertySort = PropertySort.NoSort

        projSettings = New ProjSettings()
        projSettings.ProjName = CLProj.GetProjName
        projSettings.ProjFileName = CLProj.GetProjFileName

        AddHandler mnuAdd.Click, AddressOf FileAdd
        AddHandler mnuProjOpen.Click, AddressOf ProjOpen
        AddHandler mnuProjNew.Click, AddressOf ProjNew
        AddHandler mnuDel.Click, AddressOf FileDel
        AddHandler mnuRemove.Click, AddressOf FileRemove

        LoadTreeView()
        tvProject.Invalidate()
    End Sub

    ''' <summary>
    ''' Items are cleared and re-added on each popup. The same MenuItem objects are reused, so their
    ''' click handlers stay attached.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ContextMenu1.MenuItems.Clear()

        If ContextMenu1.SourceControl Is tvProject Then
            Dim node As TreeNode
            node = tvProject.SelectedNode
            If node Is tvProject.Nodes(0) Then  'Root node
                ContextMenu1.MenuItems.Add(mnuProjOpen)
                ContextMenu1.MenuItems.Add(mnuProjNew)
                ContextMenu1.MenuItems.Add(mnuAdd)
            Else     'Project Singlefile node
                ContextMenu1.MenuItems.Add(mnuDel)
                ContextMenu1.MenuItems.Add(mnuRemove)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a chosen project file the way OnLoad opens the last one.
    ''' </summary>
    Private Sub ProjOpen(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fileName As String = AskProjFile(New OpenFileDialog, "Open Project")
        If fileName <> "" Then
            CLProj.SetProjFileName(fileName)
            CLProj.OpenProject()
            ShowProject()
        End If
    End Sub

    ''' <summary>
    ''' Starts an empty project under a chosen new file name; cancelling keeps the current one.
    ''' </summary>
    Private Sub ProjNew(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fileName As String = AskProjFile(New SaveFileDialog, "Save Project")
        If fileName <> "" Then
            CLProj = New CLProjDocument
            CLProj.SetProjFileName(fileName)
            CLProj.SaveProject()
            ShowProject()
        End If
    End Sub

    ''' <summary>
    ''' Shows the project's files in the tree and its name and file name in the settings.
    ''' </summary>
    Private Sub ShowProject()
        projfiles = CLProj.FileNames()
        projSettings.ProjName = CLProj.GetProjName
        projSettings.ProjFileName = CLProj.GetProjFileName
        LoadTreeView()
    End Sub

    ''' <summary>
    ''' Shows the dialog for a project file; returns the chosen file name, or "" when cancelled.
    ''' </summary>
    Private Function AskProjFile(ByVal fileDlg As FileDialog, ByVal title As String) As String
        fileDlg.Title = title
        fileDlg.InitialDirectory = CenteLine.GetFilePath
        fileDlg.Filter = "CL Project files (*.clp|*.clp|All files (*.*)|*.*"
        fileDlg.FilterIndex = 1
        If fileDlg.ShowDialog() = DialogResult.OK Then Return fileDlg.FileName
        Return ""
    End Function

    ''' <summary>
    ''' A project without a file name gets one first, since changes are saved at once; False when
    ''' that dialog is cancelled.
    ''' </summary>
    Private Function HasProjFileName() As Boolean
        If CLProj.GetProjFileName = "" Then CLProj.SetProjFileName(AskProjFile(New SaveFileDialog, "Save Project"))
        Return CLProj.GetProjFileName <> ""
    End Function

    Private Sub FileAdd(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fileDlgOpen As New OpenFileDialog
        ' A project without a file name gets one first, since the added file is saved at once.
        ' Cancelling that dialog drops the add.
        If Not HasProjFileName() Then Exit Sub

        fileDlgOpen.Title = "Add File"
        fileDlgOpen.Filter = "All files (*.*)|*.*"
        fileDlgOpen.FilterIndex = 1
        fileDlgOpen.InitialDirectory = CenteLine.GetFilePath

        If fileDlgOpen.ShowDialog() = DialogResult.OK Then
            CLProj.AddFile(fileDlgOpen.FileName)
            ' Reload the list after saving so the tree matches the stored project.
            CLProj.SaveProject()
            projfiles = CLProj.FileNames
            LoadTreeView()
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected file from the project as Remove does, then deletes it from the disk.
    ''' </summary>
    Private Sub FileDel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim fileName As String = tvProject.SelectedNode.Text
        FileRemove(sender, e)
        File.Delete(fileName)
    End Sub

    ''' <summary>
    ''' Takes the selected file out of the project, saves it and reloads the tree.
    ''' </summary>
    Private Sub FileRemove(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CLProj.RemoveFile(tvProject.SelectedNode.Text)
        CLProj.SaveProject()
        ShowProject()
    End Sub

    Private Sub tvProject_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvProject.AfterSelect
        If e.Node Is tvProject.Nodes(0) Then
            propGrid.SelectedObject = projSettings
        Else
            propGrid.SelectedObject = Nothing
        End If
    End Sub

    Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        ' Only project settings edits are applied, as the grid may show other objects.
        ' ProjFileName is read-only, so the changed value is the name. Setting the name saves the
        ' project, so a project without a file name gets one first, as FileAdd does.
        If TypeOf propGrid.SelectedObject Is ProjSettings Then
            If Not HasProjFileName() Then Exit Sub
            projSettings.ProjFileName = CLProj.GetProjFileName
            CLProj.SetProjName(e.ChangedItem.Value)
            LoadTreeView()
        End If
    End Sub
End Class

''' <summary>
''' Project values shown in the property grid.
''' </summary>
Public Class ProjSettings
    <Category("Project Settings"), DefaultValue(True)> _
    Public Property ProjName() As String
        Get
            Return _ProjName
        End Get
        Set(ByVal Value As String)
            _ProjName = Value
        End Set
    End Property
    Private _ProjName As String

    <Category("Project Settings"), DefaultValue(True), [ReadOnly](True)> _
    Public Property ProjFileName() As String
        Get
            Return _ProjFileName
        End Get
        Set(ByVal Value As String)
            _ProjFileName = Value
        End Set
    End Property
    Private _ProjFileName As String
End Class
