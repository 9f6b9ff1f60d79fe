' Displays a loaded track document and lets the user switch its drawing layers from a right-click
' menu. Each menu command toggles one inherited draw flag and repaints. The menu is rebuilt on
' every right-click, with check marks copied from those flags. Load fills the status bar from the
' document, and the save overrides report to the main form, which must be assigned before any
' save.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.ComponentModel
Imports CL4Lib

Public Class TrackForm
    Inherits CLTrkDocForm

    Public clDoc As ClTrkDocument

#Region "MenuCommands"
    Private mnuFSection As New Crownwood.Magic.Menus.MenuCommand("F-Section")
    Private mnuXSection As New Crownwood.Magic.Menus.MenuCommand("X-Sections")
    Private mnuWSection As New Crownwood.Magic.Menus.MenuCommand("W-Sections")
    Private mnuSF As New Crownwood.Magic.Menus.MenuCommand("S/F Segments")
    Private mnuTSO As New Crownwood.Magic.Menus.MenuCommand("TSO")
    Private mnuOrigin As New Crownwood.Magic.Menus.MenuCommand("Origin")
    Public mainform As CL4Mainform
#End Region

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '==========================================================================================================================

    Private Sub mnuFSection_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each toggle flips its flag and invalidates the form so the next paint reflects the
        ' change.
        bDrawF = Not bDrawF
        Me.Invalidate()
    End Sub

    Private Sub mnuWSection_Click(ByVal sender As Object, ByVal e As EventArgs)
        bDrawW = Not bDrawW
        Me.Invalidate()
    End Sub

    Private Sub mnuXSection_Click(ByVal sender As Object, ByVal e As EventArgs)
        bDrawX = Not bDrawX
        Me.Invalidate()
    End Sub

    Private Sub mnuSF_Click(ByVal sender As Object, ByVal e As EventArgs)
        bDrawSF = Not bDrawSF
        Me.Invalidate()
    End Sub

    Private Sub mnuTSO_Click(ByVal sender As Object, ByVal e As EventArgs)
        bDrawTSO = Not bDrawTSO
        Me.Invalidate()
    End Sub

    Private Sub mnuOrigin_Click(ByVal sender As Object, ByVal e As EventArgs)
        bDrawOrigin = Not bDrawOrigin
        Me.Invalidate()
    End Sub

    Private Sub TrackForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clDoc = GetDocument()

        Me.Text = clDoc.FileName

        ' Zoom is reset to 4 every time the form loads.
        clDoc.zoom = 4
        SBSegments.Text = "Segments: " & clDoc.segCount
        ' trkLen is shown divided by 1000 as kilometres and scaled by 0.6214 for miles; e.g. 4321
        ' gives 4.32km and 2.69 miles.
        sbTrackLen.Text = "Track Len: " & System.Math.Round(clDoc.trkLen / 1000, 2) & "km"
        SBMiles.Text = "Miles: " & System.Math.Round(clDoc.trkLen / 1000 * 0.6214, 2)
        SBTSOs.Text = "TSOs: " & clDoc.tsoCount
        SBTSDs.Text = "TSDs: " & clDoc.tsdcount
        Me.Dock = DockStyle.Fill
    End Sub

    Private Sub TrackForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim mnuPopup As Crownwood.Magic.Menus.PopupMenu

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            'Need to launch the popup menu
            mnuPopup = New Crownwood.Magic.Menus.PopupMenu
            mnuPopup.MenuCommands.AddRange(New Crownwood.Magic.Menus.MenuCommand() {mnuXSection, mnuWSection, mnuFSection, mnuSF, mnuTSO, mnuOrigin})
            mnuPopup.Style = Crownwood.Magic.Common.VisualStyle.IDE

            ' Check marks are copied from the flags on every open, so they match toggles made
            ' since the last popup.
            mnuFSection.Checked = bDrawF
            mnuWSection.Checked = bDrawW
            mnuXSection.Checked = bDrawX
            mnuSF.Checked = bDrawSF
            mnuTSO.Checked = bDrawTSO
            mnuOrigin.Checked = bDrawOrigin
            ' The commands are fields reused by every popup; removing before adding keeps exactly
            ' one handler each, since two would toggle the flag twice and cancel out.
            RemoveHandler mnuFSection.Click, AddressOf mnuFSection_Click
            RemoveHandler mnuXSection.Click, AddressOf mnuXSection_Click
            RemoveHandler mnuWSection.Click, AddressOf mnuWSection_Click
            RemoveHandler mnuSF.Click, AddressOf mnuSF_Click
            RemoveHandler mnuTSO.Click, AddressOf mnuTSO_Click
            RemoveHandler mnuOrigin.Click, AddressOf mnuOrigin_Click
            AddHandler mnuFSection.Click, AddressOf mnuFSection_Click
            AddHandler mnuXSection.Click, AddressOf mnuXSection_Click
            AddHandler mnuWSection.Click, AddressOf mnuWSection_Click
            AddHandler mnuSF.Click, AddressOf mnuSF_Click
            AddHandler mnuTSO.Click, AddressOf mnuTSO_Click
            AddHandler mnuOrigin.Click, AddressOf mnuOrigin_Click


            ' The click position is relative to the sender, so it is converted to screen
            ' coordinates for the popup.
            mnuPopup.TrackPopup(sender.PointToScreen(New Point(e.X, e.Y)))
        End If

    End Sub

    Public Overrides Sub OnSave()
        MyBase.OnSave()
        ' Runs the base save first, then reports; mainform must already be set.
        mainform.OutputLine(clDoc.FileName & " saved.")
    End Sub

    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        ' Logs whatever FileName the base save-as left on the document.
        mainform.OutputLine(clDoc.FileName & " saved.")

    End Sub

    Private Sub TrackForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated

    End Sub
End Class
