''' <summary>
''' Two classes turn an XML element's children into parallel per-vertex arrays, read strictly by
''' sibling position after a leading run of x nodes has been counted. PlainVertexListDesc holds a
''' base vertex list with positions, normals and twelve texture coordinate sets, and GetVerts copies
''' one vertex into a ten-slot Single array. MorphedVar holds per-vertex offsets keyed by vertex
''' index, and UpdateVert adds them into the first six slots of such an array when the form's damage
''' flags match its name and value. Both classes add themselves to a tree view with Tag set to the
''' object and fill a list view with fixed row positions.
''' </summary>
Public Class MorphedVar
    Public varname As String
    Private unk_1 As Integer
    Public varValue As Integer
    Private xmlNode As Xml.XmlNode

    Private vertcnt As Integer
    Public vertx() As Double
    Public verty() As Double
    Public vertz() As Double
    Public normx() As Double
    Public normy() As Double
    Public normz() As Double
    Public vertIndex() As Integer

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        Dim count As Integer
        xmlNode = _xmlNode
        Dim curNode As Xml.XmlNode
        ' Child order is fixed: name, unk_1, value, one skipped node, then the morphedvert_x run,
        ' so a missing or reordered leading node shifts every later read.
        curNode = xmlNode.FirstChild
        varname = GetValue(curNode)
        curNode = curNode.NextSibling
        unk_1 = GetValue(curNode)
        curNode = curNode.NextSibling
        varValue = GetValue(curNode)
        curNode = curNode.NextSibling '' get rid of vert_offset_count
        curNode = curNode.NextSibling 'move to first morphedvert_x
        While Not curNode Is Nothing
            ' The first non-x sibling ends the run; stepping back one node leaves curNode on the
            ' last x, so each loop below can begin with NextSibling.
            If curNode.LocalName <> "morphedvert_x" Then
                curNode = curNode.PreviousSibling
                Exit While
            End If
            vertcnt = vertcnt + 1
            ' The array grows by one per x node, which gives vertcnt, the length every other array
            ' and loop uses.
            ReDim Preserve vertx(vertcnt - 1)
            vertx(vertcnt - 1) = GetValue(curNode)
            curNode = curNode.NextSibling
        End While
        ReDim verty(vertcnt - 1) 'O(2n)  ... lets see ... if we A=1 and C=1 .. then  3n ~ O(2n) .. no my bad, their equal
        ReDim vertz(vertcnt - 1)
        ReDim normx(vertcnt - 1)
        ReDim normy(vertcnt - 1)
        ReDim normz(vertcnt - 1)
        ReDim vertIndex(vertcnt - 1)
        ' The remaining blocks are read by position only, with no name check, vertcnt nodes each.
        ' For example, with 3 verts the y values are the 3 siblings after the last x, then z,
        ' normals and indices follow in blocks of 3.
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            verty(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            vertz(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normx(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normy(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normz(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            vertIndex(count) = GetValue(curNode)
        Next

    End Sub

    Private curNode As TreeNode
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curNode = New TreeNode("Morphed Var")
        _parent.Nodes.Add(curNode)
        ' Tag holds this object so that whatever handles a selected tree node can reach the
        ' MorphedVar it stands for.
        curNode.Tag = Me
    End Sub

    ''' <summary>
    ''' Rows are addressed by absolute index, so the list view must be empty on entry. After four
    ''' header rows each vertex takes three rows, e.g. count 1 writes rows 7, 8 and 9.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        Dim count As Integer
        _lv.Items.Add("varname")
        _lv.Items(0).SubItems.Add(varname)
        _lv.Items.Add("unk_1")
        _lv.Items(1).SubItems.Add(unk_1)
        _lv.Items.Add("value")
        _lv.Items(2).SubItems.Add(varValue)

        _lv.Items.Add("Vert Count")
        _lv.Items(3).SubItems.Add(vertcnt)
        For count = 0 To vertcnt - 1
            _lv.Items.Add("Vertex " & count + 1)
            _lv.Items(4 + (count * 3)).SubItems.Add("(" & vertx(count) & ", " & verty(count) & ", " & vertz(count) & ")")
            _lv.Items.Add("Normal " & count + 1)
            _lv.Items(5 + (count * 3)).SubItems.Add("(" & normx(count) & ", " & normy(count) & ", " & normz(count) & ")")
            _lv.Items.Add("Vert Index " & count + 1)
            _lv.Items(6 + (count * 3)).SubItems.Add("(" & vertIndex(count) & ")")
        Next
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
    End Sub

    Public Sub Save()
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)

    End Sub

    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        CanPaste = False
    End Function

    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub

    Public Sub Del()
    End Sub
    Public Sub LinkRefresh(ByVal _load As Boolean)

    End Sub
    Public Sub SetRefToZero()
    End Sub
    Public Sub CreateGeometry(ByVal _device As Microsoft.DirectX.Direct3D.Device)
    End Sub
    Public Function GetRadius() As Double
    End Function
    ''' <summary>
    ''' Returns an empty string for any property.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        Dim sTemp As String = ""
        Dim sProp As String = _prop
        Return sTemp
    End Function

    Public Sub UpdateVert(ByVal _vert() As Single, ByVal _vertNum As Integer)
        Dim bUpdate As Boolean = False
        Dim bDam As Boolean = False
        '' We are going to check the damage level, to make sure we show the vert update 
        '' for the correct dam level.
        If frmXMLToThreedo.DamageLevel24 And varValue = 24 Then bDam = True
        If frmXMLToThreedo.DamageLevel16 And varValue = 16 Then bDam = True
        If frmXMLToThreedo.DamageLevel8 And varValue = 8 Then bDam = True
        If frmXMLToThreedo.DamageLevel0 And varValue = 0 Then bDam = True
        '' End Of Damage Chcek for now
        '' Now have to check which vertex moprh is selected.
        If frmXMLToThreedo.bDamageRearend And varname = "rend_damage" And bDam Then bUpdate = True
        If frmXMLToThreedo.bDamageGrill And varname = "grill_damage" And bDam Then bUpdate = True
        If frmXMLToThreedo.bDamageHood And varname = "hood_damage" And bDam Then bUpdate = True
        If frmXMLToThreedo.bDamageCorners And varname = "corners_damage" And bDam Then bUpdate = True
        If frmXMLToThreedo.bDamageChassis And varname = "chassis_damage" And bDam Then bUpdate = True

        If bUpdate Then
            Dim count As Integer = 0
            If vertcnt = 0 Then
                Exit Sub
            End If
            ' Linear search for the first entry whose vertIndex equals _vertNum. For example,
            ' vertIndex {4, 9} with _vertNum 9 stops at count 1, while _vertNum 5 exits with _vert
            ' untouched.
            While vertIndex(count) <> _vertNum
                count = count + 1
                If count >= vertcnt Then
                    Exit Sub
                End If
            End While
            ' The offsets are added to what is already in the caller's array, not assigned. Slots
            ' 0 to 2 are position and 3 to 5 are normal, the same layout GetVerts fills.
            _vert(0) = _vert(0) + vertx(count)
            _vert(1) = _vert(1) + verty(count)
            _vert(2) = _vert(2) + vertz(count)
            _vert(3) = _vert(3) + normx(count)
            _vert(4) = _vert(4) + normy(count)
            _vert(5) = _vert(5) + normz(count)
        End If


    End Sub
End Class
Public Class PlainVertexListDesc
    Private headname As String
    Private version As Integer
    Private xmlNode As Xml.XmlNode
    Private unk_1 As Long
    Private vertcnt As Integer
    Public vertx() As Double
    Public verty() As Double
    Public vertz() As Double
    Public normx() As Double
    Public normy() As Double
    Public normz() As Double
    ''' <summary>
    ''' The upper bound 12 gives 13 slots. The constructor fills 0 to 11, and only sets 0 and 10 are
    ''' read by GetVerts and LoadListView.
    ''' </summary>
    Public TextureCoords(12) As TextureCoords
    Public minz As Double

    Public Sub New(ByVal _xmlNode As Xml.XmlNode)
        Dim count As Integer
        xmlNode = _xmlNode
        Dim curNode As Xml.XmlNode
        curNode = xmlNode.FirstChild
        headname = GetValue(curNode)
        curNode = curNode.NextSibling
        version = GetValue(curNode)
        curNode = curNode.NextSibling
        unk_1 = GetValue(curNode)
        ' Same layout as MorphedVar: headname, version, unk_1, one skipped node, then the vert_x
        ' run.
        curNode = curNode.NextSibling '' get rid of vert_offset_count
        curNode = curNode.NextSibling 'move to first vert_x
        While Not curNode Is Nothing
            If curNode.LocalName <> "vert_x" Then
                curNode = curNode.PreviousSibling
                Exit While
            End If
            vertcnt = vertcnt + 1
            ReDim Preserve vertx(vertcnt - 1)
            vertx(vertcnt - 1) = GetValue(curNode)
            curNode = curNode.NextSibling
        End While
        ReDim verty(vertcnt - 1) 'O(2n)  ... lets see ... if we A=1 and C=1 .. then  3n ~ O(2n) .. no my bad, their equal
        ReDim vertz(vertcnt - 1)
        ReDim normx(vertcnt - 1)
        ReDim normy(vertcnt - 1)
        ReDim normz(vertcnt - 1)
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            verty(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            vertz(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normx(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normy(count) = GetValue(curNode)
        Next
        For count = 0 To vertcnt - 1
            curNode = curNode.NextSibling
            normz(count) = GetValue(curNode)
        Next
        ' Each of the twelve texture sets is built from one further sibling node plus vertcnt, so
        ' these must come right after the last normz node.
        For count = 0 To 11
            curNode = curNode.NextSibling
            TextureCoords(count) = New TextureCoords(curNode, vertcnt)
        Next

    End Sub

    ''' <summary>
    ''' _vert needs at least ten elements and _vertNum must be in 0 to vertcnt - 1. Slots 6 and 7
    ''' come from texture set 0 and slots 8 and 9 from set 10.
    ''' </summary>
    Public Sub GetVerts(ByVal _vert() As Single, ByVal _vertNum As Integer)

        _vert(0) = vertx(_vertNum)
        _vert(1) = verty(_vertNum)
        _vert(2) = vertz(_vertNum)
        _vert(3) = normx(_vertNum)
        _vert(4) = normy(_vertNum)
        _vert(5) = normz(_vertNum)
        _vert(6) = TextureCoords(0).GetTu(_vertNum)
        _vert(7) = TextureCoords(0).GetTv(_vertNum)
        _vert(8) = TextureCoords(10).GetTu(_vertNum)
        _vert(9) = TextureCoords(10).GetTv(_vertNum)
    End Sub

    ''' <summary>
    ''' With no As clause the count comes back as Object.
    ''' </summary>
    Public Function GetVertCount()
        Return vertcnt
    End Function
    ''' <summary>
    ''' Returns the largest extent along any single axis rather than a true radius. Bounds start at
    ''' 0, so the origin is always inside them: x values from 2 to 5 give an x extent of 5, not 3.
    ''' The z minimum is kept in the minz field, so its value persists after the call.
    ''' </summary>
    Public Function GetRadius()
        Dim count As Integer
        Dim maxx, maxy, maxz, minx, miny As Double
        maxx = 0.0
        minx = 0.0
        maxy = 0.0
        miny = 0.0
        For count = 0 To vertcnt - 1
            If vertx(count) < minx Then minx = vertx(count)
            If vertx(count) > maxx Then maxx = vertx(count)
            If verty(count) < miny Then miny = verty(count)
            If verty(count) > maxy Then maxy = verty(count)
            If vertz(count) < minz Then minz = vertz(count)
            If vertz(count) > maxz Then maxz = vertz(count)
        Next
        Dim maxdiff As Double
        maxdiff = maxx - minx
        If maxy - miny > maxdiff Then maxdiff = maxy - miny
        If maxz - minz > maxdiff Then maxdiff = maxz - minz
        Return maxdiff
    End Function

    Public curNode As TreeNode
    Public Sub LoadTreeView(ByVal _parent As TreeNode)
        curNode = New TreeNode("PlainVertexListDesc")
        _parent.Nodes.Add(curNode)
        ' Tag links the tree node back to this object so that selection code can call its methods.
        curNode.Tag = Me
    End Sub

    ''' <summary>
    ''' Absolute row indices assume an empty list view. Each vertex takes four rows after the four
    ''' header rows: count 1 fills rows 8 to 11, with texture set 0 shown as texture and set 10 as
    ''' specular.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As ListView)
        Dim count As Integer
        _lv.Items.Add("headname")
        _lv.Items(0).SubItems.Add(headname)
        _lv.Items.Add("version")
        _lv.Items(1).SubItems.Add(version)
        _lv.Items.Add("Unk_1")
        _lv.Items(2).SubItems.Add(unk_1)
        _lv.Items.Add("Vert Count")
        _lv.Items(3).SubItems.Add(vertcnt)
        For count = 0 To vertcnt - 1
            _lv.Items.Add("Vertex " & count + 1)
            _lv.Items(4 + (count * 4)).SubItems.Add("(" & vertx(count) & ", " & verty(count) & ", " & vertz(count) & ")")
            _lv.Items.Add("Normal " & count + 1)
            _lv.Items(5 + (count * 4)).SubItems.Add("(" & normx(count) & ", " & normy(count) & ", " & normz(count) & ")")
            _lv.Items.Add("Texture Vert " & count + 1)
            _lv.Items(6 + (count * 4)).SubItems.Add("(" & TextureCoords(0).GetTu(count) & ", " & TextureCoords(0).GetTv(count) & ")")
            _lv.Items.Add("Specular Vert " & count + 1)
            _lv.Items(7 + (count * 4)).SubItems.Add("(" & TextureCoords(10).GetTu(count) & ", " & TextureCoords(10).GetTv(count) & ")")
        Next
    End Sub

    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)
    End Sub

    Public Function SetHint(ByVal _prop As String) As String
        Return ""
    End Function

    Public Sub Save()
        ''not needed
    End Sub

    Public Sub Render(ByVal device As Microsoft.DirectX.Direct3D.Device)
        ''Not needed
    End Sub
    Public Function CanPaste(ByVal _pasteNode As TreeNode) As Boolean
        CanPaste = False
    End Function
    Public Sub Paste(ByVal _paste As TreeNode, ByVal _parent As TreeNode)
    End Sub
    Public Sub Del()
    End Sub
    Public Sub LinkRefresh(ByVal _load As Boolean)

    End Sub
    Public Sub SetRefToZero()
    End Sub
    Public Sub CreateGeometry(ByVal _device As Microsoft.DirectX.Direct3D.Device)
    End Sub
End Class
