' Edits one LP file of a track in a tab that draws the track segments together with the file's
' contents. The segment array and count are read from the shared clDoc on load and on tab
' activation, and handed back on deactivation and closing. Ten check boxes act as one choice of
' which .lp file SwitchLPFiles loads into LP, and LP fills the tree. Selecting a tree node lists
' its tag's properties; double-clicking a property edits it and marks the form dirty. Pan, zoom
' and rotate fields are changed by the base-class commands and the mouse wheel, and every change
' invalidates pbLP so pbLP_Paint redraws with them.
Imports CL4Lib
Imports CL4Plugins
Imports System.ComponentModel

Partial Public Class frmLPEdit
    Inherits CL4Lib.CLTrkDocForm

    Dim segment As Segment
    ''' <summary>
    ''' Segment array taken from clDoc and used from index 1; the paint loop runs 1 to segcount.
    ''' </summary>
    Dim segments() As Segment
    Dim xmlNode As Xml.XmlNode
    ''' <summary>
    ''' Zoom step, kept in 1..25; the drawing scale is zoom / 4.
    ''' </summary>
    Private zoom As Integer
    ''' <summary>
    ''' Horizontal pan offset in pixels, added to the drawing origin and kept in -5000..5000 in
    ''' steps of 100.
    ''' </summary>
    Private horz As Integer
    Private vert As Integer
    ''' <summary>
    ''' Rotation in degrees, changed in steps of 15.
    ''' </summary>
    Private rotate As Integer
    ''' <summary>
    ''' Number of the selected LP record as read from its tree node text, counting from 1; 0 means
    ''' no record is selected.
    ''' </summary>
    Private curLPRec As Integer
    Private curseg As Integer
    Private segcount As Integer
    ''' <summary>
    ''' Tree node last selected; its Tag supplies the list view contents, property updates and
    ''' hints.
    ''' </summary>
    Private curNode As TreeNode
    Private fcount As Integer
    Private LP As LPFile
    ''' <summary>
    ''' Set by a property edit, and cleared by a save or by loading another file; while set,
    ''' switching files or closing asks whether to save.
    ''' </summary>
    Private dirty As Boolean
    ''' <summary>
    ''' When set, the paint handler also draws each segment's outline.
    ''' </summary>
    Private pie As Boolean
    Private trkLen As Double
    Private mainform As CL4Lib.CL4Mainform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Starts at segment 1 when the document's current segment is below 1, because the segment
    ''' array is used from index 1.
    ''' </summary>
    Private Sub frmLPEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = clDoc.FileName
        segments = clDoc.segments
        curseg = clDoc.curSeg
        If (curseg < 1) Then curseg = 1
        segcount = clDoc.segCount
        segment = segments(curseg)
        xmlNode = segment.GetXMLNode()
        zoom = 1
        horz = 0
        vert = 0
        rotate = 0
        ' LP is still Nothing at this point, so the tree gets only its root node until a file box
        ' is checked.
        LoadTreeView()
        bPaint = False
        Me.Dock = DockStyle.Fill
    End Sub

    Sub LoadTreeView()
        Dim curSegNode As Xml.XmlNode
        tvLP.Nodes.Clear()
        LVLP.Items.Clear()
        ' The rebuilt tree has no record selected, and the old number may lie past the new file.
        curLPRec = 0
        ' Root node under which LP adds its own nodes.
        tvLP.Nodes.Add(New TreeNode("LP File"))
        If Not (LP Is Nothing) Then
            LP.LoadTreeView(tvLP.Nodes.Item(0))
            tvLP.Nodes(0).Expand()
        End If
    End Sub

    ''' <summary>
    ''' Tags are used through late binding, so any tag object with LoadListView can fill the list.
    ''' </summary>
    Private Sub tvLP_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvLP.AfterSelect
        Dim RecInx As Integer
        Dim node As TreeNode = e.Node
        Dim key As String = node.Text
        Dim tag As Object
        curNode = e.Node
        tag = node.Tag
        LVLP.Items.Clear()
        LVLP.BeginUpdate()
        If Not (tag Is Nothing) Then
            tag.LoadListView(LVLP)
            ' For a record node, the first seven characters of the node text are dropped and Val
            ' reads the number that follows, so the text from the eighth character on must begin
            ' with the record number.
            If TypeOf tag Is LPRec Then
                key = key.Substring(7, key.Length - 7)
                ' Val gives a Double that is then stored in an Integer. For example, "12" gives
                ' record 12, which the paint handler draws as index 11.
                RecInx = CType(Val(key), Double)
                curLPRec = RecInx
            End If
        End If
        ' Repaints so the newly selected record is highlighted.
        pbLP.Invalidate()
        LVLP.EndUpdate()
    End Sub

    Private Sub ZoomUp()
        zoom = zoom + 1
        If (zoom > 25) Then zoom = 25
    End Sub

    Private Sub ZoomDown()
        zoom = zoom - 1
        If (zoom < 1) Then zoom = 1
    End Sub
    ''' <summary>
    ''' Lowering horz shifts the drawing left, which pans the view to the right.
    ''' </summary>
    Private Sub PanRight()
        horz = horz - 100
        If (horz < -5000) Then horz = -5000
    End Sub

    Private Sub PanLeft()
        horz = horz + 100
        If (horz > 5000) Then horz = 5000
    End Sub
    Private Sub PanUp()
        vert = vert + 100
        If (vert > 5000) Then vert = 5000
    End Sub
    Private Sub PanDown()
        vert = vert - 100
        If (vert < -5000) Then vert = -5000
    End Sub
    ''' <summary>
    ''' Starting from 345, one step reaches 360, which draws the same as 0. The following step
    ''' passes 360 and resets the angle to 0.
    ''' </summary>
    Private Sub RotateRight()
        rotate = rotate + 15
        If (rotate > 360) Then rotate = 0
    End Sub
    Private Sub RotateLeft()
        rotate = rotate - 15
        ' Stepping left from 0 gives -15, which wraps to 345.
        If (rotate < 0) Then rotate = 360 - 15
    End Sub
    Private Sub TogglePie()
        pie = Not (pie)
    End Sub

    ''' <summary>
    ''' The first selected item's name and value prefill the edit dialog. An empty string back from
    ''' the dialog is taken as cancel, and nothing changes.
    ''' </summary>
    Private Sub lvLP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVLP.DoubleClick
        Dim s As String
        Dim d As New frmEditValue
        Dim t As Object
        Dim sel As New ListView.SelectedListViewItemCollection(LVLP)
        d.setProperties(sel(0).Text, sel(0).SubItems(1).Text)
        d.ShowDialog()
        s = CType(d.getProperites(), String)
        d.Dispose()
        If (s <> "") Then
            sel(0).SubItems(1).Text = s
            t = curNode.Tag
            ' Writes the new value to the tag object behind the selected tree node as well as to
            ' the list view, so the LP data changes and not just the display.
            t.UpdateProp(sel(0).Text, s)
            dirty = True
            pbLP.Invalidate()
        End If
    End Sub

    Private Sub frmXSectionEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If (Me.Width = 952) Then
            pbLP.Width = 904
            pbLP.Height = StatusBar1.Top - pbLP.Top
        Else
            ' The picture box is kept 48 pixels narrower than the form. For example, a 1000-wide
            ' form gives a 952-wide box, and the height reaches down to the top of the status bar.
            pbLP.Width = Me.Width - 48
            pbLP.Height = StatusBar1.Top - pbLP.Top
        End If
    End Sub

    Private Sub pbLP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbLP.Paint
        Dim i As Integer
        Dim g As Graphics = e.Graphics()
        Dim penblue As New Pen(Color.Blue, 1)
        Dim penred As New Pen(Color.Red, 1)
        ' With the default prepend order, points are rotated first, then scaled, then moved. The
        ' rotation therefore turns about the drawing origin, which sits at (400 + horz, 200 +
        ' vert) in the box.
        g.TranslateTransform(400 + horz, 200 + vert)
        ' zoom 1 draws at a quarter size, zoom 4 at 1:1, and zoom 25 at 6.25 times.
        g.ScaleTransform((zoom / 4), (zoom / 4))
        g.RotateTransform(rotate)

        ' A 20-unit cross marks the drawing origin.
        g.DrawLine(penblue, 0, -10, 0, 10)
        g.DrawLine(penblue, -10, 0, 10, 0)
        With penblue
            For i = 1 To segcount
                segments(i).DrawFSection(g, clDoc.flevel)
                segments(i).DrawWSection(g, 999, 0)
                segments(i).DrawSF(g, False)
                If (pie) Then
                    ' Segment types 1 and 2 are drawn as curves. Any other type is drawn as a
                    ' straight line from start to end, with Y negated because screen Y grows
                    ' downward.
                    If (segments(i).GetSegType() = 1 Or segments(i).GetSegType() = 2) Then
                        segments(i).DrawCurve(g, penblue, True)
                    Else
                        g.DrawLine(penblue, CInt(segments(i).GetSX(999999.99)), CInt(-segments(i).GetSY(999999.99)), CInt(segments(i).GetEX(999999.99)), CInt(-segments(i).GetEY(999999.99)))
                    End If
                End If
            Next
        End With
        If Not (LP Is Nothing) Then
            ' Draws the whole LP first. The selected record is then drawn again by its index from
            ' 0, after the rest.
            LP.Draw(g, -1)
            If (curLPRec > 0) Then LP.Draw(g, curLPRec - 1)
        End If
        penblue.Dispose()
        penred.Dispose()
    End Sub

    Private Sub lvLP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVLP.SelectedIndexChanged
        Dim tag As Object = curNode.Tag
        Dim item As ListViewItem = LVLP.FocusedItem
        If Not (tag Is Nothing) AndAlso Not (item Is Nothing) Then
            ' The status bar hint comes from the tag object for the focused property name. It is
            ' cleared when there is no tag or no focused item.
            sbHint.Text = tag.SetHint(item.Text)
        Else
            sbHint.Text = ""
        End If
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        ' One wheel notch gives a Delta of 120, which is one zoom step. The Double sum is rounded
        ' into the Integer field before the 1..25 clamp.
        zoom = zoom + (e.Delta / 120)
        If (zoom > 25) Then zoom = 25
        If (zoom < 1) Then zoom = 1
        pbLP.Invalidate()
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbLP.MouseEnter
        ' Gives the picture box focus as soon as the pointer enters it.
        pbLP.Focus()
    End Sub

    Sub SwitchLPFiles()
        If (dirty) Then
            ' Style 4 shows Yes/No buttons and 6 is Yes. Answering No leaves the edits unsaved,
            ' and the flag is still cleared below.
            If (MsgBox("Do you want to save changes first?", 4) = 6) Then
                LP.saveFile()
            End If
        End If
        dirty = False
        Try
            ' The boxes are tested in a fixed order, so if several were checked, the last one in
            ' this list would win. If a constructor throws, LP keeps the file it held before.
            If (cbRace.Checked = True) Then LP = New CL4Lib.LPFile("race.lp", segments, segcount)
            If (cbRaceLine.Checked = True) Then
                LP = New CL4Lib.LPFile("raceline.lp", segments, segcount)
            End If
            If (cbMaxRace.Checked = True) Then LP = New CL4Lib.LPFile("maxrace.lp", segments, segcount)
            If (cbMinRace.Checked = True) Then LP = New CL4Lib.LPFile("minrace.lp", segments, segcount)
            If (cbMaxPanic.Checked = True) Then LP = New CL4Lib.LPFile("maxpanic.lp", segments, segcount)
            If (cbMinPanic.Checked = True) Then LP = New CL4Lib.LPFile("minpanic.lp", segments, segcount)
            If (cbPit.Checked = True) Then LP = New CL4Lib.LPFile("pit0.lp", segments, segcount)
            If (cbMaxPit.Checked = True) Then LP = New CL4Lib.LPFile("maxpit0.lp", segments, segcount)
            If (cbMinPit.Checked = True) Then LP = New CL4Lib.LPFile("minpit0.lp", segments, segcount)
            If (cbLimp.Checked = True) Then LP = New CL4Lib.LPFile("limp.lp", segments, segcount)
        Catch e As Exception
            ' Style 16 shows the message with the critical-stop icon.
            MsgBox("Error loading LP file." + vbCr + "Make sure you have the track directory set under the Tools menu", 16)
        Finally
        End Try
        ' The tree is rebuilt even after a failed load, which also resets the selected record.
        LoadTreeView()
        pbLP.Invalidate()
    End Sub

    Private Sub frmLPEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If (dirty) Then
            If (MsgBox("Do you want to save changes?", 4) = 6) Then
                LP.saveFile()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the other file boxes so they act as one choice, then loads the file for the box that
    ''' stays checked. A box being unchecked does nothing, so clearing the others leaves it checked.
    ''' </summary>
    Private Sub cbRace_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRace.CheckedChanged
        ' Unchecking the other boxes below raises their handlers, which exit here at once, so only
        ' the box the user checked loads a file.
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRaceLine.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbRaceLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRaceLine.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMinRace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMinRace.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbRaceLine.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMaxRace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMaxRace.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbRaceLine.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMinPanic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMinPanic.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbRaceLine.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMaxPanic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMaxPanic.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbRaceLine.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbPit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPit.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbRaceLine.Checked = False
        cbMinPit.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMinPit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMinPit.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbRaceLine.Checked = False
        cbMaxPit.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbMaxPit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMaxPit.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbRaceLine.Checked = False
        cbLimp.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub cbLimp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLimp.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        cbRace.Checked = False
        cbMinRace.Checked = False
        cbMaxRace.Checked = False
        cbMinPanic.Checked = False
        cbMaxPanic.Checked = False
        cbPit.Checked = False
        cbMinPit.Checked = False
        cbRaceLine.Checked = False
        cbMaxPit.Checked = False
        SwitchLPFiles()
    End Sub

    Private Sub bnLPSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnLPSave.Click
        If Not (LP Is Nothing) Then LP.saveFile()
        ' Cleared after an explicit save (and when another file is loaded), so later switches and
        ' closes stop prompting.
        dirty = False
    End Sub

    Function isLPChecked() As Boolean
        ' True when any of the ten file boxes is checked.
        If (cbRace.Checked Or cbMinRace.Checked Or cbMaxRace.Checked Or cbMinPanic.Checked Or cbMaxPanic.Checked Or cbPit.Checked Or cbRaceLine.Checked Or cbMaxPit.Checked Or cbMinPit.Checked Or cbLimp.Checked) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each view command from the base form changes one view field and then invalidates pbLP so the
    ''' change is drawn.
    ''' </summary>
    Public Overrides Sub OnLeft()
        PanLeft()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnRight()
        PanRight()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnDown()
        PanDown()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnUp()
        PanUp()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnRotateLeft()
        RotateLeft()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnRotateRight()
        RotateRight()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnZoomIn()
        ZoomUp()
        pbLP.Invalidate()
    End Sub

    Public Overrides Sub OnZoomOut()
        ZoomDown()
        pbLP.Invalidate()
    End Sub

    ''' <summary>
    ''' Stores the main form that the save commands write their status lines to; it must be set
    ''' before OnSave or OnSaveAs runs.
    ''' </summary>
    Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f
    End Sub

    Public Overrides Sub OnSave()
        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName + " saved.")

    End Sub
    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName + " saved.")

    End Sub
    Public Overrides Sub OnDeactivateTab()
        ' Hands the segment array and count back to the shared document so that other tabs see
        ' them.
        clDoc.segments = segments
        clDoc.segCount = segcount
    End Sub
    Private Sub frmSegmentEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        clDoc.segments = segments
        clDoc.segCount = segcount
    End Sub

    Public Overrides Sub OnActivateTab()
        segments = clDoc.segments
        ' The document may now have fewer segments, so the current segment is pulled back to the
        ' new count.
        If (curseg > clDoc.segCount) Then curseg = clDoc.segCount
        segcount = clDoc.segCount
        segment = segments(curseg)
        xmlNode = segment.GetXMLNode()
        ' Only zoom is reset here; pan and rotation keep their values, and the rebuilt tree drops
        ' the record selection.
        zoom = 1
        LoadTreeView()
    End Sub

End Class
