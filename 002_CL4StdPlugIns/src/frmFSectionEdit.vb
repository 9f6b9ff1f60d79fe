' A form for editing the F-section surfaces of one track segment at a time, and for drawing every
' segment's surfaces in a picture box that can be panned, zoomed and rotated. Each
' F_SectionDescriptor child of the current segment's XML node becomes a numbered Surface in a
' tree. Selecting a tree node fills the list view and sets curSurface, which the context-menu
' actions and the painter then use. Link, move, paste and mip actions change the segment XML
' directly and then rebuild the tree. Neighbouring segments are found by wrapping round the
' 1-based segment array, so the first segment's previous is the last and the last segment's next
' is the first.
Imports System.Drawing
Imports MagicLibrary
Imports System.Math
Imports CL4Lib

Partial Public Class frmFSectionEdit
    Inherits CLTrkDocForm

    ''' <summary>
    ''' Segment being edited; always segments(curseg), and segNode is its XML node.
    ''' </summary>
    Private curSegment As Segment
    ''' <summary>
    ''' Array indexed from 1 to segcount, as every use here shows.
    ''' </summary>
    Private segments() As Segment
    Private segNode As Xml.XmlNode

    ''' <summary>
    ''' View state for pbSurfaces_Paint: zoom is kept between 1 and 15, horz and vert between -2000
    ''' and 2000, and rotate is in degrees.
    ''' </summary>
    Private zoom As Integer
    Private horz As Integer
    Private vert As Integer
    Private rotate As Integer
    Private pie As Boolean
    ''' <summary>
    ''' 1-based number of the selected surface within the segment; 0 means no surface is selected.
    ''' </summary>
    Private curSurface As Integer

    ''' <summary>
    ''' Neighbours of the current segment, worked out with wrap-around each time curseg changes.
    ''' </summary>
    Private prevSeg, aftSeg As Segment

    Private curseg, segcount As Integer

    ''' <summary>
    ''' Filled from index 1 by LoadTreeView, so element 0 is never set.
    ''' </summary>
    Private surfaces() As Surface
    Private surfaceCount As Integer
    Private curNode As TreeNode

    'The Menus
    '
    Private mnuSurfaceLinkPrev As New MenuItem("Link Prev")
    Private mnuSurfaceLinkAft As New MenuItem("Link Aft")
    Private mnuCopy As New MenuItem("Copy")
    Private mnuDel As New MenuItem("Delete")
    Private mnuPaste As New MenuItem("Paste")
    Private mnuMoveUp As New MenuItem("Move Up")
    Private mnuMoveDn As New MenuItem("Move Dn")
    Private mnuMipStart As New MenuItem("Mip Start")
    Private mnuMipApply As New MenuItem("Mip Apply")

    ''' <summary>
    ''' Tree node kept by Copy for a later Paste; it stays set across segment changes, so a surface
    ''' can be pasted into another segment.
    ''' </summary>
    Private copyNode As TreeNode

    ''' <summary>
    ''' State shared by Mip Start and Mip Apply: the first surface's descriptors, the factor and
    ''' offset from the dialog, the running texture V total and the V value where the next apply
    ''' starts.
    ''' </summary>
    Private mipApperance As ApperanceDesc
    Private miptextCoord As TexCoordDesc
    Private mipFactor As Double
    Private mipOffset As Double
    Private mipTotal As Double
    Private mipPrevY As Double

    Private mainform As CL4Mainform
    Private clDoc As ClTrkDocument

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Sets the segment fields from the given array; for segcount 5, curseg 1 gives prevSeg 5 and
    ''' aftSeg 2, and curseg 5 gives prevSeg 4 and aftSeg 1. The Load handler later sets the segment
    ''' fields again from the document.
    ''' </summary>
    Public Sub SetProperties(ByVal _segments() As CL4Lib.Segment, ByVal _curSeg As Integer, ByVal _segCount As Integer)
        segments = _segments
        curseg = _curSeg
        segcount = _segCount
        curSegment = segments(curseg)
        If (curseg > 1) Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If (curseg = segcount) Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If

        segNode = curSegment.GetXMLNode()
        zoom = 1
        horz = 0
        vert = 0
        rotate = 0
        pie = False
        curSurface = 0
        mipTotal = 0.0
    End Sub

    ''' <summary>
    ''' Takes the segments from the document, raises the current segment to at least 1, works out
    ''' the wrapped neighbours and builds the tree. The shared menu items are wired here because
    ''' they are created in code, not by the designer.
    ''' </summary>
    Private Sub frmWSectionEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clDoc = Me.GetDocument
        Me.Text = clDoc.FileName
        segments = clDoc.segments
        curseg = clDoc.curSeg
        If (curseg < 1) Then curseg = 1
        segcount = clDoc.segCount
        curSegment = segments(curseg)
        If (curseg > 1) Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If (curseg = segcount) Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        segNode = curSegment.GetXMLNode()

        zoom = 1
        horz = 0
        vert = 0
        rotate = 0
        curSurface = 0
        LoadTreeView()


        AddHandler mnuSurfaceLinkPrev.Click, AddressOf Me.mnuSurfaceLinkPrev_Click
        AddHandler mnuSurfaceLinkAft.Click, AddressOf Me.mnuSurfaceLinkAft_Click
        AddHandler mnuCopy.Click, AddressOf Me.mnuCopy_Click

        AddHandler mnuDel.Click, AddressOf Me.mnuDel_Click
        AddHandler mnuPaste.Click, AddressOf Me.mnuPaste_Click
        AddHandler mnuMoveUp.Click, AddressOf Me.mnuMoveUp_Click
        AddHandler mnuMoveDn.Click, AddressOf Me.mnuMoveDn_Click
        AddHandler mnuMipStart.Click, AddressOf Me.mnuMipStart_Click
        AddHandler mnuMipApply.Click, AddressOf Me.mnuMipApply_Click

    End Sub

    ''' <summary>
    ''' Rebuilds the tree and the surfaces array from segNode. Only F_SectionDescriptor children are
    ''' counted, so a surface's number is its position among those children, not among all children.
    ''' Every action that moves, links or deletes surfaces calls this to renumber.
    ''' </summary>
    Public Sub LoadTreeView()

        tvF.Nodes.Clear()
        LVF.Items.Clear()
        surfaceCount = 0

        tvF.Nodes.Add(New TreeNode("F-Sections"))

        Dim node As Xml.XmlNode = segNode.FirstChild
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                surfaceCount += 1
                ' Grows the array by one each time, keeping earlier surfaces, so after n surfaces
                ' it runs from 0 to n.
                ReDim Preserve surfaces(surfaceCount)
                surfaces(surfaceCount) = New Surface(node)
                surfaces(surfaceCount).LoadTreeView(tvF.Nodes(0), surfaceCount)
            End If
            node = node.NextSibling
        End While

        tvF.Nodes(0).Expand()

    End Sub
    ''' <summary>
    ''' Works out which surface the selected node belongs to and shows that node's properties. A
    ''' surface node's own text holds its number from character 10 on, and Val reads the leading
    ''' digits. For appearance and texture nodes the surface is the parent; for MysteryCoord and
    ''' Evil nodes it is the grandparent. For any other node curSurface is left as it was.
    ''' </summary>
    Private Sub tvF_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvF.AfterSelect
        Dim selNode As TreeNode = e.Node
        Dim str As String = selNode.Text
        Dim index As Integer
        Dim obj As Object
        Dim parentNode As TreeNode
        curNode = e.Node
        obj = selNode.Tag
        LVF.Items.Clear()
        LVF.BeginUpdate()
        ' The Prev and Aft columns are hidden unless a surface itself is selected.
        chPrev.Width = 0
        chAft.Width = 0
        If TypeOf obj Is Surface Then
            str = str.Substring(10, str.Length - 10)
            index = Val(str)
            curSurface = index
            chPrev.Width = 125
            chAft.Width = 125
        Else
            If TypeOf obj Is ApperanceDesc Or TypeOf obj Is TexCoordDesc Then
                parentNode = selNode.Parent
            End If
            If TypeOf obj Is MysteryCoord Or TypeOf obj Is Evil Then
                parentNode = selNode.Parent.Parent
            End If

            If Not parentNode Is Nothing Then
                str = parentNode.Text
                str = str.Substring(10, str.Length - 10)
                index = Val(str)
                curSurface = index
            End If
        End If

        ' Late-bound call, so any tag object only needs a LoadListView method.
        If Not obj Is Nothing Then obj.LoadListView(LVF)
        If TypeOf obj Is Surface Then
            setPrevValue()
            setAftValue()
        End If

        pbSurfaces.Invalidate()
        LVF.EndUpdate()
    End Sub

    Private Sub TogglePie()
        pie = Not pie
    End Sub

    ''' <summary>
    ''' The zoom and pan helpers clamp instead of failing; pans move in steps of 100.
    ''' </summary>
    Private Sub ZoomUp()
        zoom += 1
        If zoom > 15 Then zoom = 15
    End Sub
    Private Sub ZoomDown()
        zoom -= 1
        If zoom < 1 Then zoom = 1
    End Sub
    Private Sub PanRight()
        horz -= 100
        If horz < -2000 Then horz = -2000
    End Sub
    Private Sub PanLeft()
        horz += 100
        If horz > 2000 Then horz = 2000
    End Sub
    Private Sub PanUp()
        vert += 100
        If vert > 2000 Then vert = 2000
    End Sub
    Private Sub PanDown()
        vert -= 100
        If vert < -2000 Then vert = -2000
    End Sub
    ''' <summary>
    ''' Steps of 15 degrees; 345 goes to 360, which is kept, and the next step gives 375, which
    ''' resets to 0.
    ''' </summary>
    Private Sub RotateRight()
        rotate += 15
        If rotate > 360 Then rotate = 0
    End Sub
    ''' <summary>
    ''' 0 minus 15 gives -15, which wraps to 345.
    ''' </summary>
    Private Sub RotateLeft()
        rotate -= 15
        If rotate < 0 Then rotate = 345
    End Sub

    ''' <summary>
    ''' Edits the first selected row through frmEditValue. An empty result leaves everything as it
    ''' was; otherwise the row, the tagged object and its XML are updated and the drawing is
    ''' redrawn.
    ''' </summary>
    Private Sub LVF_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVF.DoubleClick
        Dim objListItem As ListView.SelectedListViewItemCollection = New ListView.SelectedListViewItemCollection(LVF)
        Dim f As frmEditValue = New frmEditValue()
        f.setProperties(objListItem.Item(0).Text, objListItem.Item(0).SubItems(1).Text)
        f.ShowDialog()
        Dim newValue As String = f.getProperites()
        f.Dispose()
        If (newValue <> "") Then
            objListItem.Item(0).SubItems(1).Text = newValue
            Dim obj As Object = curNode.Tag
            obj.UpdateProp(objListItem.Item(0).Text, newValue)
            obj.Save()
            pbSurfaces.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Finds the surface with the same number in the previous segment and lets it fill the Prev
    ''' column. If that segment has fewer surfaces, blank sub-items are added to the first five
    ''' rows, so the list must then hold at least five rows.
    ''' </summary>
    Public Function setPrevValue()
        Dim PrevSurfaceCount As Integer
        Dim node As Xml.XmlNode = prevSeg.GetXMLNode.FirstChild
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                If PrevSurfaceCount + 1 = curSurface Then
                    Dim prevSurface As New Surface(node)
                    prevSurface.SetPrevAft_ListView(LVF)
                    Exit Function
                Else
                    PrevSurfaceCount += 1
                End If
            End If
            node = node.NextSibling
        End While

        Me.LVF.Items(0).SubItems.Add("")
        Me.LVF.Items(1).SubItems.Add("")
        Me.LVF.Items(2).SubItems.Add("")
        Me.LVF.Items(3).SubItems.Add("")
        Me.LVF.Items(4).SubItems.Add("")
    End Function

    ''' <summary>
    ''' Same search in the following segment, filling the Aft column; when no surface matches, no
    ''' blank sub-items are added.
    ''' </summary>
    Public Function setAftValue()

        Dim AftSurfaceCount As Integer
        Dim xmlnode2 As Xml.XmlNode = aftSeg.GetXMLNode.FirstChild
        While Not xmlnode2 Is Nothing
            If xmlnode2.Name = "F_SectionDescriptor" Then
                If AftSurfaceCount + 1 = curSurface Then
                    Dim surface2 As New Surface(xmlnode2)
                    surface2.SetPrevAft_ListView(LVF)
                    Exit While
                Else
                    AftSurfaceCount += 1
                End If
            End If
            xmlnode2 = xmlnode2.NextSibling
        End While
    End Function

    '********************************
    '* Context Functions            */
    '********************************
    Private Sub Surface_Paste()

        ' The copied node's tag is cast to Surface; mnuPaste_Click only calls this after checking
        ' that type.
        Dim newSurface As Surface = CType(copyNode.Tag, Surface)
        If Not newSurface Is Nothing Then
            Dim nd As Xml.XmlNode = newSurface.GetXmlNode
            ' The copied XML is cloned, so the source surface is left unchanged and the new node
            ' belongs to this segment.
            Dim newnode As Xml.XmlNode = nd.Clone()
            If Not IsNothing(newnode) Then
                segNode.AppendChild(newnode)
                surfaceCount += 1
                ReDim Preserve surfaces(surfaceCount)
                surfaces(surfaceCount) = New Surface(newnode)
                ' Only the new surface is added to the tree, with the next number, so the tree is
                ' not rebuilt.
                surfaces(surfaceCount).LoadTreeView(tvF.Nodes(0), surfaceCount)
            End If
        Else
            MsgBox("Error")
        End If
    End Sub
    ''' <summary>
    ''' Swaps the selected surface with the one before it. Both nodes are cloned before either
    ''' replacement, because ReplaceChild removes the replaced node and the second swap still needs
    ''' the first node's content. Any other child elements between the two stay where they were.
    ''' Surface 1 is left alone.
    ''' </summary>
    Private Sub Surface_MoveUp()
        Dim node As Xml.XmlNode = segNode.FirstChild
        Dim index As Integer = 0
        Dim curNode As Xml.XmlNode
        Dim prevNode As Xml.XmlNode
        If curSurface > 1 Then
            While Not node Is Nothing
                If node.Name = "F_SectionDescriptor" Then
                    If index + 1 = curSurface - 1 Then
                        prevNode = node
                    End If
                    If index + 1 = curSurface Then
                        curNode = node
                        Exit While
                    End If
                    index += 1
                End If
                node = node.NextSibling
            End While
            Dim clnNode As Xml.XmlNode = prevNode.Clone()
            Dim clnNodeC As Xml.XmlNode = curNode.Clone()
            segNode.ReplaceChild(clnNodeC, prevNode)
            segNode.ReplaceChild(clnNode, curNode)
            LoadTreeView()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of Surface_MoveUp: swaps the selected surface with the next one and does nothing for
    ''' the last surface.
    ''' </summary>
    Private Sub Surface_MoveDn()
        Dim node As Xml.XmlNode = segNode.FirstChild
        Dim index As Integer = 0
        Dim prevNode As Xml.XmlNode
        Dim curNode As Xml.XmlNode
        If curSurface < surfaceCount Then
            While Not node Is Nothing
                If node.Name = "F_SectionDescriptor" Then
                    If index + 1 = curSurface Then
                        prevNode = node
                    End If
                    If index + 1 = curSurface + 1 Then
                        curNode = node
                        Exit While
                    End If
                    index += 1
                End If
                node = node.NextSibling
            End While
            Dim clnNode As Xml.XmlNode = curNode.Clone()
            Dim clnNodeP As Xml.XmlNode = prevNode.Clone()
            segNode.ReplaceChild(clnNodeP, curNode)
            segNode.ReplaceChild(clnNode, prevNode)
            LoadTreeView()
        End If
    End Sub
    ''' <summary>
    ''' Two passes count only descriptor children, one in the previous segment and one in this
    ''' segment, to find the surfaces with the number curSurface.
    ''' </summary>
    Private Sub Surface_LnkPrev()
        Dim node As Xml.XmlNode = prevSeg.GetXMLNode().FirstChild
        Dim index As Integer
        Dim lnSurface As Surface
        Dim srfSurface As Surface
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                If index + 1 = curSurface Then
                    lnSurface = New Surface(node)
                    Exit While
                Else
                    index += 1
                End If
            End If
            node = node.NextSibling
        End While

        node = segNode.FirstChild
        index = 0
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                If index + 1 = curSurface Then
                    srfSurface = New Surface(node)
                    Exit While
                Else
                    index += 1
                End If
            End If
            node = node.NextSibling
        End While

        ' The matching surface in the previous segment gives its end value, which is passed into
        ' this surface's start and saved; the tree is reloaded so that its surfaces hold the value.
        If lnSurface Is Nothing Then Exit Sub
        srfSurface.getStartLat(lnSurface.getEndLat(999999.99))
        srfSurface.Save()
        LoadTreeView()
    End Sub
    ''' <summary>
    ''' Same as Surface_LnkPrev but in the other direction: the start value of the following
    ''' segment's matching surface becomes this surface's end value.
    ''' </summary>
    Private Sub Surface_LnkAft()
        Dim node As Xml.XmlNode = aftSeg.GetXMLNode().FirstChild
        Dim index As Integer
        Dim lnSurface As Surface
        Dim srfSurface As Surface
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                If index + 1 = curSurface Then
                    lnSurface = New Surface(node)
                    Exit While
                Else
                    index += 1
                End If
            End If
            node = node.NextSibling
        End While

        node = segNode.FirstChild
        index = 0
        While Not node Is Nothing
            If node.Name = "F_SectionDescriptor" Then
                If index + 1 = curSurface Then
                    srfSurface = New Surface(node)
                    Exit While
                Else
                    index += 1
                End If
            End If
            node = node.NextSibling
        End While

        If lnSurface Is Nothing Then Exit Sub
        srfSurface.getEndLat(lnSurface.getStartLat(999999.99))
        srfSurface.Save()
        LoadTreeView()
    End Sub

    ''' <summary>
    ''' Sets the selected surface's texture coordinates for the first mip step. The descriptors are
    ''' fetched by passing Nothing, and they are kept for Surface_Mipapply.
    ''' </summary>
    Private Sub Surface_MipStart()
        'MipMap Inital Values
        Dim obj As Surface = curNode.Tag
        If Not obj Is Nothing Then

            mipApperance = obj.getApperanceDesc(Nothing)
            miptextCoord = obj.getTextCoordDesc(Nothing)

            Dim mipFact As frmMipFactor = New frmMipFactor
            mipFact.ShowDialog(Me)
            mipFactor = mipFact.GetMipFactor()
            ' A zero or negative factor from the dialog means it was cancelled (Cancel gives 0);
            ' nothing is changed in that case.
            If mipFactor <= 0 Then
                MsgBox("Canceled")
                Exit Sub
            End If

            mipOffset = mipFact.GetMipOffset()

            ' V span is segment length over factor, plus the offset; for example, length 200,
            ' factor 50 and offset 0.5 give 4.5.
            mipTotal = (segments(curseg).GetSegLength() / mipFactor) + mipOffset

            ' U runs from 0 to 1 across the surface and V from 0 to mipTotal along it.
            miptextCoord.UpdateProp("x1", 0)
            miptextCoord.UpdateProp("x2", 0)
            miptextCoord.UpdateProp("x3", 1)
            miptextCoord.UpdateProp("x4", 1)

            miptextCoord.UpdateProp("y1", "0")
            miptextCoord.UpdateProp("y2", mipTotal)
            miptextCoord.UpdateProp("y3", mipTotal)
            miptextCoord.UpdateProp("y4", "0")

            miptextCoord.Save()
            ' The next apply starts its V range where this one ended.
            mipPrevY = mipTotal

        End If

    End Sub

    ''' <summary>
    ''' Adds one more appearance and texture pair to the selected surface, continuing V from where
    ''' the last step ended. It needs Mip Start first, because it relies on mipTotal being positive
    ''' and on the stored descriptors. Following the earlier example, the next step goes from V 4.5
    ''' to 8.5, since the offset is only added at the start.
    ''' </summary>
    Private Sub Surface_Mipapply()
        Dim obj As Surface = curNode.Tag
        If (obj Is Nothing = False And mipTotal > 0) Then
            Dim node As Xml.XmlNode = mipApperance.GetXmlNode()
            ' Clones are used so that each applied pair is a separate XML node and the stored
            ' start descriptors are not changed.
            Dim clone As Xml.XmlNode = node.Clone()
            Dim AD2 As ApperanceDesc = New ApperanceDesc(clone)

            node = miptextCoord.GetXmlNode()
            clone = node.Clone()
            Dim TC2 As TexCoordDesc = New TexCoordDesc(clone)

            mipTotal += segments(curseg).GetSegLength() / mipFactor
            TC2.UpdateProp("x1", 0)
            TC2.UpdateProp("x2", 0)
            TC2.UpdateProp("x3", 1)
            TC2.UpdateProp("x4", 1)

            TC2.UpdateProp("y1", mipPrevY)
            TC2.UpdateProp("y2", mipTotal)
            TC2.UpdateProp("y3", mipTotal)
            TC2.UpdateProp("y4", mipPrevY)

            TC2.Save()

            ' Passing non-Nothing objects hands the new descriptors to the surface, and
            ' AppendChildren adds them to its XML.
            obj.getApperanceDesc(AD2)
            obj.getTextCoordDesc(TC2)
            obj.AppendChildren()

            mipPrevY = mipTotal
        Else
            MsgBox("Nothing to Apply")
        End If
    End Sub

    ''' <summary>
    ''' A width of exactly 952 is treated as the normal size and gets a fixed picture width; any
    ''' other width leaves a 48-pixel margin. The height always reaches down to the status bar.
    ''' </summary>
    Private Sub frmXSectionEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width = 952 Then     'not maximized
            pbSurfaces.Width = 904
            pbSurfaces.Height = StatusBar1.Top - pbSurfaces.Top
        Else
            pbSurfaces.Width = Me.Width - 48
            pbSurfaces.Height = StatusBar1.Top - pbSurfaces.Top
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next segment, wrapping from segcount back to 1. curSurface is not reset, so the
    ''' same surface number stays selected in the new segment.
    ''' </summary>
    Private Sub bnSegUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegUp.Click
        curseg += 1
        If curseg > segcount Then
            curseg = 1
        End If
        curSegment = segments(curseg)
        If (curseg > 1) Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If

        If (curseg = segcount) Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If
        segNode = curSegment.GetXMLNode()
        LoadTreeView()
        pbSurfaces.Invalidate()
    End Sub

    ''' <summary>
    ''' Moves to the previous segment, wrapping from 1 to segcount.
    ''' </summary>
    Private Sub bnSegDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSegDn.Click
        curseg -= 1
        If curseg < 1 Then
            curseg = segcount
        End If
        curSegment = segments(curseg)

        If (curseg > 1) Then
            prevSeg = segments(curseg - 1)
        Else
            prevSeg = segments(segcount)
        End If
        If (curseg = segcount) Then
            aftSeg = segments(1)
        Else
            aftSeg = segments(curseg + 1)
        End If

        segNode = curSegment.GetXMLNode()
        LoadTreeView()
        pbSurfaces.Invalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds the menu each time it opens. Surface nodes get all eight surface actions, a node
    ''' with no tag (the root) gets only Paste, and other tagged nodes get no items.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ContextMenu1.MenuItems.Clear()
        If ContextMenu1.SourceControl Is tvF Then

            Dim selNode As TreeNode = tvF.SelectedNode()
            If selNode Is Nothing Then Exit Sub
            curNode = selNode
            Dim obj As Object = selNode.Tag
            If obj Is Nothing = False Then
                If TypeOf obj Is Surface Then
                    ContextMenu1.MenuItems.Add(Me.mnuCopy)
                    ContextMenu1.MenuItems.Add(Me.mnuSurfaceLinkPrev)
                    ContextMenu1.MenuItems.Add(Me.mnuSurfaceLinkAft)
                    ContextMenu1.MenuItems.Add(Me.mnuDel)
                    ContextMenu1.MenuItems.Add(Me.mnuMoveUp)
                    ContextMenu1.MenuItems.Add(Me.mnuMoveDn)

                    ContextMenu1.MenuItems.Add(Me.mnuMipStart)
                    ContextMenu1.MenuItems.Add(Me.mnuMipApply)
                End If
            Else
                ContextMenu1.MenuItems.Add(Me.mnuPaste)
            End If
        End If
    End Sub
    Private Sub mnuSurfaceLinkPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_LnkPrev()
        pbSurfaces.Invalidate()
    End Sub

    Private Sub mnuSurfaceLinkAft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_LnkAft()
        pbSurfaces.Invalidate()
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        copyNode = curNode
    End Sub

    ''' <summary>
    ''' Pastes only onto an untagged node, which is the root. If nothing has been copied, reading
    ''' copyNode.Tag throws, and the catch shows the message.
    ''' </summary>
    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If (curNode.Tag Is Nothing = True AndAlso TypeOf copyNode.Tag Is Surface) Then
                Surface_Paste()
            End If
            pbSurfaces.Invalidate()
        Catch ex As Exception
            MsgBox("Error Occured")
        End Try
    End Sub

    ''' <summary>
    ''' Calls del late-bound on whatever object is tagged on the node.
    ''' </summary>
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim obj As Object = curNode.Tag
        obj.del()
        If TypeOf curNode.Tag Is Surface Then
            ' The deleted surface's number no longer applies, so no surface stays selected.
            curSurface = 0
        End If
        ' Later surfaces move down one place, so the tree is rebuilt to match their numbers.
        LoadTreeView()
        pbSurfaces.Invalidate()
    End Sub

    Private Sub mnuMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_MoveUp()
    End Sub

    Private Sub mnuMoveDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_MoveDn()
    End Sub

    Private Sub mnuMipStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_MipStart()
    End Sub

    Private Sub mnuMipApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Surface_Mipapply()
    End Sub

    ''' <summary>
    ''' The origin is moved to (400 + horz, 200 + vert) and scaled by zoom/4, so zoom 4 is 1:1 and
    ''' zoom 1 is one quarter. Rotation is applied after the move, so the drawing turns about the
    ''' shifted origin. A small blue cross marks that origin.
    ''' </summary>
    Private Sub pbSurfaces_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbSurfaces.Paint
        Dim i As Integer
        Dim g As Graphics = e.Graphics
        Dim thinblue As Pen = New Pen(Color.Blue, 1)
        Dim thinred As Pen = New Pen(Color.Red, 1)
        g.TranslateTransform(100 * 4 + horz, 50 * 4 + vert)
        g.ScaleTransform(zoom / 4, zoom / 4)
        g.RotateTransform(rotate)

        g.DrawLine(thinblue, 0, -10, 0, 10)
        g.DrawLine(thinblue, -10, 0, 10, 0)

        Dim drawPen As Pen = thinblue
        For i = 1 To segcount
            ' Every segment gets curSurface, so the same surface number is passed to each segment.
            segments(i).DrawFSection(g, curSurface)
            segments(i).DrawSF(g, False)
            If pie Then
                ' Segment types 1 and 2 are drawn as curves and others as straight lines; the Y
                ' values are negated so that positive Y points up on screen.
                If segments(i).GetSegType() = 1 Or segments(i).GetSegType() = 2 Then
                    segments(i).DrawCurve(g, drawPen, True)
                Else
                    g.DrawLine(drawPen, CInt(segments(i).GetSX(999999.99)), CInt(-segments(i).GetSY(999999.99)), CInt(segments(i).GetEX(999999.99)), CInt(-segments(i).GetEY(999999.99)))
                End If
            End If
        Next

        ' The current segment is drawn after the loop so that it lies on top: as a highlighted
        ' cross-section, or in pie mode as a red outline.
        If Not pie Then
            segments(curseg).DrawSF(g, True)
        Else
            drawPen = thinred
            If segments(curseg).GetSegType() = 1 Or segments(curseg).GetSegType() = 2 Then
                segments(curseg).DrawCurve(g, drawPen, True)
            Else
                g.DrawLine(drawPen, CInt(segments(curseg).GetSX(999999.99)), CInt(-segments(curseg).GetSY(999999.99)), CInt(segments(curseg).GetEX(999999.99)), CInt(-segments(curseg).GetEY(999999.99)))
            End If
        End If
        thinblue.Dispose()
        thinred.Dispose()
    End Sub

    Private Sub LVF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVF.SelectedIndexChanged
        Dim obj As Object = curNode.Tag
        Dim info As ListViewItem = LVF.FocusedItem
        If Not obj Is Nothing AndAlso Not info Is Nothing Then
            sbHint.Text = obj.SetHint(info.Text)
        Else
            sbHint.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' One wheel notch has a delta of 120 and changes the zoom by 1, within the same 1 to 15 range
    ''' as ZoomUp and ZoomDown.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        zoom += e.Delta / 120
        If zoom > 15 Then zoom = 15
        If zoom < 1 Then zoom = 1
        pbSurfaces.Invalidate()
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbSurfaces.MouseEnter
        pbSurfaces.Focus()
    End Sub

    ''' <summary>
    ''' Gives the form the main window, which OnSave and OnSaveAs use to write their message; it
    ''' must be called before saving.
    ''' </summary>
    Public Sub SetProp(ByVal f As CL4Mainform)
        Me.mainform = f
    End Sub

    ''' <summary>
    ''' Each view override changes the view state and then redraws. PanLeft increases horz, which
    ''' moves the drawing to the right.
    ''' </summary>
    Public Overrides Sub OnLeft()
        PanLeft()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnRight()
        PanRight()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnDown()
        PanDown()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnUp()
        PanUp()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnRotateLeft()
        RotateLeft()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnRotateRight()
        RotateRight()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnZoomIn()
        ZoomUp()
        pbSurfaces.Invalidate()
    End Sub
    Public Overrides Sub OnZoomOut()
        ZoomDown()
        pbSurfaces.Invalidate()
    End Sub
    ''' <summary>
    ''' The base class does the saving, and then the file name is reported on the main form.
    ''' </summary>
    Public Overrides Sub OnSave()
        MyBase.OnSave()
        mainform.OutputLine(clDoc.FileName + " saved.")
    End Sub
    Public Overrides Sub OnSaveAs()
        MyBase.OnSaveAs()
        mainform.OutputLine(clDoc.FileName + " saved.")
    End Sub
End Class
