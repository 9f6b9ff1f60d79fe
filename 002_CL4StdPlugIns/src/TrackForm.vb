' Track document view that draws the inherited document and lets the user choose which layers
' appear. A right-click builds a popup from six reusable check commands. Each command flips one
' inherited draw flag and repaints the form. Load and tab activation fill the status bar with the
' document's segment count, length, TSO count and TSD count. Saves are reported through mainform,
' so that field must be assigned before OnSave or OnSaveAs runs.
Imports Crownwood.Magic.Common
Imports Crownwood.Magic

Public Class TrackForm
    Inherits CL4Lib.CLTrkDocForm
    ''' <summary>
    ''' Not assigned in this class; OnSave and OnSaveAs dereference it, so the code that creates the
    ''' form must set it.
    ''' </summary>
    Public mainform As CL4Lib.CL4Mainform
    ''' <summary>
    ''' The commands are created once per form and reused by every popup, so their Checked state and
    ''' click handlers outlive each popup.
    ''' </summary>
    Dim mnuFSection As New Crownwood.Magic.Menus.MenuCommand("F-Section")
    Dim mnuXSection As New Crownwood.Magic.Menus.MenuCommand("X-Sections")
    Dim mnuWSection As New Crownwood.Magic.Menus.MenuCommand("W-Sections")
    Dim mnuSF As New Crownwood.Magic.Menus.MenuCommand("S/F Segments")
    Dim mnuTSO As New Crownwood.Magic.Menus.MenuCommand("TSO")
    Dim mnuOrigin As New Crownwood.Magic.Menus.MenuCommand("Origin")

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each click handler inverts one inherited draw flag, and Invalidate makes the next paint use
    ''' the new value.
    ''' </summary>
    Private Sub mnuFSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawF = Not bDrawF
        Me.Invalidate()
    End Sub
    Private Sub mnuWSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawW = Not bDrawW
        Me.Invalidate()
    End Sub
    Private Sub mnuXSection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawX = Not bDrawX
        Me.Invalidate()
    End Sub
    Private Sub mnuSF_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawSF = Not bDrawSF
        Me.Invalidate()
    End Sub
    Private Sub mnuTSO_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawTSO = Not bDrawTSO
        Me.Invalidate()
    End Sub
    Private Sub mnuOrigin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bDrawOrigin = Not bDrawOrigin
        Me.Invalidate()
    End Sub


    Private Sub TrackForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = clDoc.FileName
        ' The zoom is reset to 4 every time the form loads, whatever value the document held
        ' before.
        clDoc.zoom = 4
        SBSegments.Text = "Segments: " & clDoc.segCount
        ' trkLen is divided by 1000 to give kilometres, so 5000 gives 5 km; the next line scales
        ' that by 0.6214, so 5 km becomes 3.107, shown as 3.11 miles.
        sbTrackLen.Text = "Track Len: " & Math.Round(clDoc.trkLen / 1000, 2) & "km"
        SBMiles.Text = "Miles: " & Math.Round(clDoc.trkLen / 1000 * 0.6214, 2)
        SBTSOs.Text = "TSOs: " & clDoc.tsoCount
        SBTSDs.Text = "TSDs: " & clDoc.tsdcount
        Me.Dock = DockStyle.Fill
    End Sub

    Private Sub TrackForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim popup As New Menus.PopupMenu
            ' A new popup is built on each right-click, but the same command objects are added to
            ' it.
            popup.MenuCommands.AddRange(New Menus.MenuCommand() {mnuXSection, mnuWSection, mnuFSection, mnuSF, mnuTSO, mnuOrigin})
            popup.Style = VisualStyle.IDE
            ' The check marks are copied from the current flags so the menu matches what is drawn.
            mnuFSection.Checked = bDrawF
            mnuWSection.Checked = bDrawW
            mnuXSection.Checked = bDrawX
            mnuSF.Checked = bDrawSF
            mnuTSO.Checked = bDrawTSO
            mnuOrigin.Checked = bDrawOrigin
            ' The handlers are removed first so each command keeps exactly one handler however
            ' often the menu opens; removing one that was never attached has no effect. Without
            ' this step, a second click handler would flip a flag twice per click and undo the
            ' change.
            RemoveHandler mnuFSection.Click, AddressOf Me.mnuFSection_Click
            RemoveHandler mnuXSection.Click, AddressOf Me.mnuXSection_Click
            RemoveHandler mnuWSection.Click, AddressOf Me.mnuWSection_Click
            RemoveHandler mnuSF.Click, AddressOf Me.mnuSF_Click
            RemoveHandler mnuTSO.Click, AddressOf Me.mnuTSO_Click
            RemoveHandler mnuOrigin.Click, AddressOf Me.mnuOrigin_Click
            AddHandler mnuFSection.Click, AddressOf Me.mnuFSection_Click
            AddHandler mnuXSection.Click, AddressOf Me.mnuXSection_Click
            AddHandler mnuWSection.Click, AddressOf Me.mnuWSection_Click
            AddHandler mnuSF.Click, AddressOf Me.mnuSF_Click
            AddHandler mnuTSO.Click, AddressOf Me.mnuTSO_Click
            AddHandler mnuOrigin.Click, AddressOf Me.mnuOrigin_Click
            ' The mouse position is relative to the form, so it is converted to screen coordinates
            ' before the popup is placed.
            popup.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Public Overrides Sub OnSave()
        MyBase.OnSave()
        ' The message uses the file name after the base save, so after a Save As it shows the new
        ' name.
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    Public Overrides Sub OnActivateTab()
        ' Repeats the status text from Load, so the counts reflect the document as it is each time
        ' its tab becomes active.
        SBSegments.Text = "Segments: " & clDoc.segCount
        sbTrackLen.Text = "Track Len: " & Math.Round(clDoc.trkLen / 1000, 2) & "km"
        SBMiles.Text = "Miles: " & Math.Round(clDoc.trkLen / 1000 * 0.6214, 2)
        SBTSOs.Text = "TSOs: " & clDoc.tsoCount
        SBTSDs.Text = "TSDs: " & clDoc.tsdcount
    End Sub

End Class
