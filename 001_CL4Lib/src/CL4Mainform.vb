Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Crownwood.Magic.Controls
Imports Crownwood.Magic.Docking

Public Class CL4Mainform

    ''' <summary>
    ''' OutputLine appends to this list. It must be set through SetOutputWindow before any output is
    ''' written.
    ''' </summary>
    Public lbOutput As ListBox
    Private ftab As Crownwood.Magic.Controls.TabControl
    Private _manager As Crownwood.Magic.Docking.DockingManager
    Private _wc As Crownwood.Magic.Docking.WindowContent
    Private _ImageList As ImageList
    Private zoneIndex As Integer
    Public propGrid As PropertyGrid

    ''' <summary>
    ''' Refreshes right after adding the item, so the line is painted even when a long operation is
    ''' holding the UI thread.
    ''' </summary>
    Public Sub OutputLine(ByVal _text As String)
        lbOutput.Items.Add(_text)
        lbOutput.Refresh()
    End Sub

    Public Sub SetOutputWindow(ByVal _lb As ListBox)
        lbOutput = _lb
    End Sub

    Public Sub SetFileTab(ByVal _ftab As Crownwood.Magic.Controls.TabControl)
        ftab = _ftab
    End Sub

    ''' <summary>
    ''' Places the form in a new tab of the control given to SetFileTab. TopLevel must be cleared
    ''' first, because a top-level form cannot be added as a child control.
    ''' </summary>
    Public Sub AddForm(ByVal _form As Form, ByVal _tabName As String)
        _form.TopLevel = False

        Dim fTabPage As New Crownwood.Magic.Controls.TabPage(_tabName)
        fTabPage.Controls.Add(_form)
        fTabPage.Dock = DockStyle.Fill
        ftab.TabPages.Add(fTabPage)
    End Sub

    ''' <summary>
    ''' Gets the document of the selected tab by making a late-bound call to getDocument on that
    ''' tab's first control. Every form passed to AddForm therefore needs such a method. The call
    ''' fails if no tab is selected or the tab has no controls.
    ''' </summary>
    Public Function GetCurrentDoc() As ClDocument
        Dim fTabPage As Crownwood.Magic.Controls.TabPage = ftab.SelectedTab
        Dim form As Object = fTabPage.Controls(0)
        Return form.getDocument()
    End Function

    ''' <summary>
    ''' Docks the form next to the window content passed to setManagerAndWindowContentAndImages,
    ''' which must be called first. Each call takes the next zone slot: the first docked form goes
    ''' to index 2, the next to 3, and so on.
    ''' </summary>
    Public Sub AddDockedForm(ByVal _form As Form, ByVal title As String, ByVal imageIndex As Integer)
        _form.TopLevel = False
        Dim addedContent As Crownwood.Magic.Docking.Content
        addedContent = _manager.Contents.Add(_form, title, _ImageList, imageIndex)
        _manager.AddContentToZone(addedContent, _wc.ParentZone, zoneIndex)
        zoneIndex += 1
    End Sub

    ''' <summary>
    ''' Stores the docking manager, the anchor window content and the icon list that AddDockedForm
    ''' uses. It also resets the zone slot counter to 2.
    ''' </summary>
    Public Sub setManagerAndWindowContentAndImages(ByVal manager As Crownwood.Magic.Docking.DockingManager, _
                    ByVal wc As Crownwood.Magic.Docking.WindowContent, ByVal imageList As ImageList)
        _ImageList = imageList
        _manager = manager
        _wc = wc
        zoneIndex = 2
    End Sub

    Public Sub SetPropGrid(ByVal _pg As PropertyGrid)
        propGrid = _pg
    End Sub

    Public Function GetPropGrid() As PropertyGrid
        Return propGrid
    End Function
End Class

''' <summary>
''' PerformAction only shows a message box naming the action, and GetDocument returns Nothing. A
''' subclass overrides both to actually open something.
''' </summary>
Public Class CL4LibFileOpenPlugIn
    Implements ICL4LibFileOpenPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibFileOpenPlugIn.PerformAction
        MessageBox.Show("ICL4LibFileOpenPlugIn.PerformAction", "Executing...")
    End Sub

    Public Overridable Function GetDocument() As ClDocument Implements ICL4LibFileOpenPlugIn.GetDocument

    End Function

End Class
''' <summary>
''' Each plug-in class from here on only shows a message box naming its interface until a subclass
''' overrides PerformAction. That method receives the main form, which gives access to the output
''' list, the tabs and the docking area.
''' </summary>
Public Class CL4LibFileExportPlugIn
    Implements ICL4LibFileExportPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibFileExportPlugIn.PerformAction
        MessageBox.Show("ICL4LibFileExportPlugIn.PerformAction", "Executing...")
    End Sub
End Class


Public Class CL4LibSegmentPlugIn
    Implements ICL4LibSegmentPlugIn
    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibSegmentPlugIn.PerformAction
        MessageBox.Show("ICL4LibSegmentPlugIn.PerformAction", "Executing...")
    End Sub
End Class

Public Class CL4LibXSectionPlugIn
    Implements ICL4LibXSectionPlugIn


    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibXSectionPlugIn.PerformAction
        MessageBox.Show("ICL4LibXSectionPlugIn.PerformAction", "Executing...")
    End Sub
End Class
Public Class CL4LibWSectionPlugIn
    Implements ICL4LibWSectionPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibWSectionPlugIn.PerformAction
        MessageBox.Show("ICL4LibWSectionPlugIn.PerformAction", "Executing...")
    End Sub
End Class
Public Class CL4LibFSectionPlugIn
    Implements ICL4LibFSectionPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibFSectionPlugIn.PerformAction
        MessageBox.Show("ICL4LibFSectionPlugIn.PerformAction", "Executing...")
    End Sub
End Class

Public Class CL4LibTSOPlugIn
    Implements ICL4LibTSOPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibTSOPlugIn.PerformAction
        MessageBox.Show("ICL4LibTSOPlugIn.PerformAction", "Executing...")
    End Sub
End Class

Public Class CL4LibToolsPlugIn
    Implements ICL4LibToolsPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibToolsPlugIn.PerformAction
        MessageBox.Show("ICL4LibToolsPlugin.PerformAction", "Executing...")
    End Sub
End Class


Public Class CL4LibTrackAIPlugIn
    Implements ICL4LibTrkAIPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibTrkAIPlugIn.PerformAction
        MessageBox.Show("ICL4LibTrkPlugin.PerformAction", "Executing...")
    End Sub
End Class

Public Class CL4LibTSDPlugIn
    Implements ICL4LibTSDPlugIn

    Public Overridable Sub PerformAction(ByVal f As CL4Mainform) Implements ICL4LibTSDPlugIn.PerformAction
        MessageBox.Show("ICL4LibTSDPlugIn.PerformAction", "Executing...")
    End Sub
End Class

''' <summary>
''' Base form for document tabs. Every hook does nothing by default except OnSave and OnSaveAs,
''' which report that nothing was saved. A derived form overrides only the commands it supports.
''' </summary>
Public Class CLDocForm
    Inherits System.Windows.Forms.Form

    Public Overridable Sub OnLeft()

    End Sub

    Public Overridable Sub OnRight()

    End Sub

    Public Overridable Sub OnUp()

    End Sub

    Public Overridable Sub OnDown()

    End Sub
    Public Overridable Sub OnRotateLeft()

    End Sub
    Public Overridable Sub OnRotateRight()

    End Sub
    Public Overridable Sub OnZoomIn()

    End Sub
    Public Overridable Sub OnZoomOut()

    End Sub
    Public Overridable Sub OnSave()
        MsgBox("Nothing Saved")
    End Sub

    Public Overridable Sub OnSaveAs()
        MsgBox("Nothing Saved")
    End Sub
    Public Overridable Sub DoMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Public Overridable Sub OnDeactivateTab()

    End Sub
    Public Overridable Sub OnActivateTab()

    End Sub

    Public Overridable Sub OnUndo()

    End Sub
End Class

''' <summary>
''' Abstract base for documents; each derived document must supply its name through DocName.
''' </summary>
Public MustInherit Class ClDocument
Public MustOverride Function DocName() As String
End Class
