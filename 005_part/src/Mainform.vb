Imports System.IO
Imports System.Reflection
Imports CL4Lib
Imports Crownwood.Magic.Docking

''' <summary>
''' The editor's main window: hands its output list, document tabs, property grid and docking
''' zones to CL4Mainform, docks the project window, and offers every plug-in class of the plug-in
''' assemblies beside the program under the menu of its PlugInType.
''' </summary>
Public Class Mainform

    Private ReadOnly plugInFiles() As String = {"CL4StdPlugIns.dll", "TSOList.dll"}
    Private _manager As DockingManager
    ''' <summary>
    ''' The tab that was selected last, so that its form hears of the change before the new one.
    ''' </summary>
    Private lastTab As TabPage
    Friend splash As splashThrough

    ''' <summary>
    ''' An exception that no handler catches in a window's event goes to the output pane, as a
    ''' plug-in's own errors do, so that the editor stays open.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Dim f As New Mainform
        AddHandler Application.ThreadException, Sub(sender, e) f.OutputLine(e.Exception.Message)
        Application.Run(f)
    End Sub

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub Mainform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetOutputWindow(lbOutputList)
        SetFileTab(ftab)
        SetPropGrid(pgProperties)

        _manager = New DockingManager(Me, Crownwood.Magic.Common.VisualStyle.IDE)
        _manager.InnerControl = ftab
        Dim wc As WindowContent = _manager.AddContentWithState(_manager.Contents.Add(pgProperties, "Properties", ImageList1, 0), State.DockRight)
        _manager.AddContentWithState(_manager.Contents.Add(lbOutputList, "Output", ImageList1, 1), State.DockBottom)
        setManagerAndWindowContentAndImages(_manager, wc, ImageList1)
        AddDockedForm(New CL4Proj(Me), "CL4 Project", 2)

        LoadPlugIns()
    End Sub

    ''' <summary>
    ''' Lists each plug-in class in the splash window while its menu item is added.
    ''' </summary>
    Private Sub LoadPlugIns()
        splash = New splashThrough
        splash.Show()
        For Each fileName As String In plugInFiles
            Dim assemblyPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
            For Each plugInClass As Type In [Assembly].LoadFrom(assemblyPath).GetExportedTypes()
                Dim menuType As PlugInType = GetPlugInType(plugInClass)
                If menuType <> 0 Then
                    splash.lbPlugs.Items.Add(plugInClass.Name)
                    splash.lbPlugs.Refresh()
                    Dim item As New PluggableMenuItem(plugInClass.Name, AddressOf PlugIn_Click)
                    item.AssemblyName = assemblyPath
                    item.ClassName = plugInClass.FullName
                    item.PlugInType = menuType
                    GetPlugInMenu(menuType).MenuItems.Add(item)
                End If
            Next
        Next
        splash.Close()
    End Sub

    ''' <summary>
    ''' The menu type of the first ICL4Lib interface that the class implements; 0 for none.
    ''' </summary>
    Private Function GetPlugInType(ByVal plugInClass As Type) As PlugInType
        For Each contract As Type In plugInClass.GetInterfaces()
            Select Case contract.Name
                Case "ICL4LibFileOpenPlugIn" : Return PlugInType.FileOpenMenu
                Case "ICL4LibSegmentPlugIn" : Return PlugInType.SegmentMenu
                Case "ICL4LibXSectionPlugIn" : Return PlugInType.XSectionMenu
                Case "ICL4LibWSectionPlugIn" : Return PlugInType.WSectionMenu
                Case "ICL4LibFSectionPlugIn" : Return PlugInType.FSectionMenu
                Case "ICL4LibTSOPlugIn" : Return PlugInType.TSOMenu
                Case "ICL4LibTSDPlugIn" : Return PlugInType.TSDMenu
                Case "ICL4LibTrkSettingsPlugIn" : Return PlugInType.SettingMenu
                Case "ICL4LibTrkAIPlugIn" : Return PlugInType.AIMenu
                Case "ICL4LibToolsPlugIn" : Return PlugInType.ToolsMenu
                Case "ICL4LibGraphicsPlugIn" : Return PlugInType.GraphicsMenu
                Case "ICL4LibFileExportPlugIn" : Return PlugInType.FileExportMenu
            End Select
        Next
        Return 0
    End Function

    Private Function GetPlugInMenu(ByVal type As PlugInType) As MenuItem
        Select Case type
            Case PlugInType.FileOpenMenu : Return mnuOpen
            Case PlugInType.SegmentMenu : Return mnuSegment
            Case PlugInType.XSectionMenu : Return mnuXSection
            Case PlugInType.WSectionMenu : Return mnuWSection
            Case PlugInType.FSectionMenu : Return mnuFSection
            Case PlugInType.TSOMenu : Return mnuTSO
            Case PlugInType.TSDMenu : Return mnuTSD
            Case PlugInType.SettingMenu : Return mnuSettings
            Case PlugInType.AIMenu : Return mnuAI
            Case PlugInType.ToolsMenu : Return mnuTools
            Case PlugInType.GraphicsMenu : Return mnuGraphics
            Case Else : Return mnuExport
        End Select
    End Function

    ''' <summary>
    ''' Creates the plug-in class by its names and runs it; what it throws goes to the output pane.
    ''' </summary>
    Private Sub PlugIn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As PluggableMenuItem = sender
        Try
            Dim plugIn As Object = [Assembly].LoadFrom(item.AssemblyName).CreateInstance(item.ClassName)
            plugIn.PerformAction(Me)
        Catch ex As Exception
            OutputLine(item.ClassName & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The form in the tab, if it is a document form; Nothing otherwise.
    ''' </summary>
    Private Function GetDocForm(ByVal page As TabPage) As CLDocForm
        If page Is Nothing OrElse page.Controls.Count = 0 Then Return Nothing
        Return TryCast(page.Controls(0), CLDocForm)
    End Function

    Private Function CurrentDocForm() As CLDocForm
        Return GetDocForm(ftab.SelectedTab)
    End Function

    Private Sub ftab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ftab.SelectedIndexChanged
        Dim docForm As CLDocForm = GetDocForm(lastTab)
        If docForm IsNot Nothing Then docForm.OnDeactivateTab()
        lastTab = ftab.SelectedTab
        docForm = GetDocForm(lastTab)
        If docForm IsNot Nothing Then docForm.OnActivateTab()
    End Sub

    ''' <summary>
    ''' The document commands go to the form in the selected tab, which is then repainted, as the
    ''' track view's own view commands don't.
    ''' </summary>
    Private Sub DocCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click, mnuSaveAs.Click, _
            mnuUndo.Click, mnuLeft.Click, mnuRight.Click, mnuUp.Click, mnuDown.Click, mnuRotateLeft.Click, mnuRotateRight.Click, mnuZoomIn.Click, mnuZoomOut.Click
        Dim docForm As CLDocForm = CurrentDocForm()
        If docForm Is Nothing Then Exit Sub
        If sender Is mnuSave Then
            docForm.OnSave()
        ElseIf sender Is mnuSaveAs Then
            docForm.OnSaveAs()
        ElseIf sender Is mnuUndo Then
            docForm.OnUndo()
        ElseIf sender Is mnuLeft Then
            docForm.OnLeft()
        ElseIf sender Is mnuRight Then
            docForm.OnRight()
        ElseIf sender Is mnuUp Then
            docForm.OnUp()
        ElseIf sender Is mnuDown Then
            docForm.OnDown()
        ElseIf sender Is mnuRotateLeft Then
            docForm.OnRotateLeft()
        ElseIf sender Is mnuRotateRight Then
            docForm.OnRotateRight()
        ElseIf sender Is mnuZoomIn Then
            docForm.OnZoomIn()
        Else
            docForm.OnZoomOut()
        End If
        docForm.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Dim docForm As CLDocForm = CurrentDocForm()
        If docForm IsNot Nothing Then docForm.DoMouseWheel(e)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim aboutForm As New About
        aboutForm.ShowDialog(Me)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

End Class
