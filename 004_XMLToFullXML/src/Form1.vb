' Expands shared descriptors in an XML file. It copies the chosen original to the chosen output
' path, loads the copy, and walks every node below the root element depth-first in document order.
' Each descriptor element with a nonzero ref attribute is recorded the first time its id appears,
' and every later element with that id is queued. After the walk, each queued element is swapped
' for a deep copy of the first element with its id, and the result is saved over the output file.
' The form fields carry the lists and counts between these steps.
Option Strict Off
Option Explicit On 
Imports System.IO

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Main "
    ''' <summary>
    ''' STAThread is needed because Windows Forms and its file dialogs require a single-threaded
    ''' apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub
#End Region

    Dim ioFile As File
    Dim xmlnode As Xml.XmlNode
    Dim xmltemp As Xml.XmlNode
    Dim xmlchild As Xml.XmlNode
    Dim xmldocument As Xml.XmlDocument
    Dim xmlRef As Xml.XmlAttribute
    ''' <summary>
    ''' Holds the first element seen for each ref id, in document order; only the first refCount
    ''' slots are valid, and the ids in them are unique.
    ''' </summary>
    Dim refs() As Reference
    Dim refCount As Integer
    Dim xmlclone As Xml.XmlNode
    ''' <summary>
    ''' Holds later elements whose ref id was already in refs; only the first replNodesCnt slots are
    ''' valid.
    ''' </summary>
    Dim replNodes() As Reference
    Dim replNodesCnt As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.InitialDirectory = "c:\"
        OpenFileDialog1.Filter = "Xml files (*.xml)|*.xml|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tbXMLOrg.Text = OpenFileDialog1.FileName
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.InitialDirectory = "c:\"
        OpenFileDialog1.Filter = "Xml files (*.xml)|*.xml|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tbXMLNew.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub tbXMLOrg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbXMLOrg.TextChanged

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RunXML()
    End Sub

    Public Sub RunXML()

        ' Only the counts are reset, not the arrays, so entries from an earlier run are ignored
        ' and then overwritten.
        refCount = 0
        replNodesCnt = 0

        'Make a copy to alter
        If File.Exists(tbXMLOrg.Text) Then
            ' Full paths are compared case-insensitively, so a relative path or a different letter
            ' case that names the same file is still caught; otherwise the delete below would
            ' remove the original.
            If String.Compare(Path.GetFullPath(tbXMLOrg.Text), Path.GetFullPath(tbXMLNew.Text), True) = 0 Then
                MsgBox("The output file must differ from the original file.")
                Exit Sub
            End If
            ' File.Copy without overwrite fails when the target exists, so any old output is
            ' removed first.
            If File.Exists(tbXMLNew.Text) Then
                File.Delete(tbXMLNew.Text)
            End If
            File.Copy(tbXMLOrg.Text, tbXMLNew.Text)

            xmldocument = New Xml.XmlDocument
            ' Open and read the document.
            xmldocument.Load(tbXMLNew.Text)

            ' Get the root node. 
            xmlnode = xmldocument.DocumentElement

            ' Only descendants of the root are visited; the root element itself never goes through
            ' CheckNode.
            GetChild(xmlnode)
            ' Replace nodes
            ReplaceNodes()

            ' Only the copy is written; the original file is left as it was.
            xmldocument.Save(tbXMLNew.Text)
            MsgBox("Done")
        End If

    End Sub

    ' Look for the next child to process.
    Public Sub GetChild(ByVal _xmlNode As Xml.XmlNode)
        If _xmlNode Is Nothing Then Exit Sub
        ' Get the child node 
        Dim xmlChildNode As Xml.XmlNode
        ' Each child is checked, then its whole subtree, then the next sibling. This pre-order
        ' walk fixes which occurrence of an id counts as the first.
        xmlChildNode = _xmlNode.FirstChild

        If Not xmlChildNode Is Nothing Then

            'Add refernce to list
            CheckNode(xmlChildNode)
            'Serch for any child
            GetChild(xmlChildNode)
            ' Get the next node. 
            xmlChildNode = xmlChildNode.NextSibling
            ' Loop through the child nodes. (like childnode 2)
            Do While Not xmlChildNode Is Nothing
                'Add refernce to list
                CheckNode(xmlChildNode)
                'Serch for any child of childnode 2
                GetChild(xmlChildNode)
                ' Get the next node after childnode 2. 
                xmlChildNode = xmlChildNode.NextSibling
            Loop
        End If

    End Sub

    ' Search for reference
    Public Sub CheckNode(ByVal _node As Xml.XmlNode)
        ' Only these element names take part; other elements are passed over, though GetChild
        ' still descends into them.
        If _node.LocalName = "StateSwitchDescriptor" Or _
    _node.LocalName = "LodSwitchDescriptor" Or _
    _node.LocalName = "GroupDescriptor" Or _
    _node.LocalName = "ShapeDescriptor" Or _
    _node.LocalName = "AppearanceDescriptor" Or _
    _node.LocalName = "GeometryDescriptor" Or _
    _node.LocalName = "TransformDescriptor" Or _
    _node.LocalName = "AnimatedTransformDescriptor" Or _
    _node.LocalName = "TextureDescriptor" Or _
    _node.LocalName = "RegionMorphVertexListDescriptor" Or _
    _node.LocalName = "TriListDescriptor" Or _
    _node.LocalName = "PlainVertexListDescriptor" Or _
    _node.LocalName = "TriFanDescriptor" Or _
    _node.LocalName = "TriStripDescriptor" Or _
    _node.LocalName = "SelfLightingDescriptor" Or _
    _node.LocalName = "BillboardDescriptor" Or _
    _node.LocalName = "EmptyDescriptor" Or _
    _node.LocalName = "PortalDescriptor" Or _
    _node.LocalName = "PointLightingDescriptor" Then
            'Get Ref 
            xmlRef = _node.Attributes("ref")

            'Test for ref; a ref of 0 means the descriptor is not shared
            If xmlRef Is Nothing OrElse xmlRef.Value = "0" Then Exit Sub

            ' A non-numeric ref makes CInt throw, which ends the run before anything is saved.
            Dim RefId As Integer = CInt(xmlRef.Value)
            Dim i As Integer
            'Check if any ref before 
            For i = 0 To refCount - 1
                'if samme Id replace node
                If refs(i).GetRefId = RefId Then
                    ' Example: with three GroupDescriptor elements whose refs are 3, 3 and 0, the
                    ' first goes into refs, the second is queued here, and the third is skipped by
                    ' the zero test.
                    replNodesCnt += 1
                    ReDim Preserve replNodes(replNodesCnt - 1)
                    replNodes(replNodesCnt - 1) = New Reference(_node, RefId)
                    Exit Sub
                End If
            Next
            ' For a new id, the array grows by one slot at a time through ReDim Preserve.
            refCount += 1
            ReDim Preserve refs(refCount - 1)
            refs(refCount - 1) = New Reference(_node, RefId)
        End If

    End Sub

    Public Sub ReplaceNodes()
        Dim i As Integer
        Dim x As Integer
        Dim xmlRefNode As Xml.XmlNode
        Dim xmlparent As Xml.XmlNode
        Dim refid As Integer
        For i = 0 To replNodesCnt - 1
            refid = replNodes(i).GetRefId
            xmlRefNode = replNodes(i).GetNode
            ' Ids in refs are unique, so at most one entry matches, and each queued element is
            ' replaced once.
            For x = 0 To refCount - 1
                If refid = refs(x).GetRefId Then
                    ' The clone is taken at replacement time, so it includes any replacements
                    ' already made inside that first element earlier in this loop.
                    xmlclone = refs(x).GetClone
                    xmlparent = xmlRefNode.ParentNode
                    ' A queued element always has a parent, because the root is never checked.
                    xmlparent.ReplaceChild(xmlclone, xmlRefNode)
                End If
            Next
        Next

    End Sub
End Class

''' <summary>
''' Pairs a descriptor element with its numeric ref id for the lookups in Form1.
''' </summary>
Public Class Reference
    Dim xmlNode As System.Xml.XmlNode
    Dim refId As Integer

    Public Sub New(ByVal _xmlNode As Xml.XmlNode, ByVal _refId As Integer)
        xmlNode = _xmlNode
        refId = _refId
    End Sub

    ''' <summary>
    ''' These getters have no As clause, so they return Object; Form1 relies on Option Strict Off to
    ''' compare and assign the results.
    ''' </summary>
    Public Function GetRefId()
        Return refId
    End Function

    ''' <summary>
    ''' Clone on an XmlNode is a deep copy in the same owner document, so ReplaceChild can insert it
    ''' along with its whole subtree.
    ''' </summary>
    Public Function GetClone()
        Dim cloneNode As Xml.XmlNode
        cloneNode = xmlNode.Clone
        Return cloneNode
    End Function

    Public Function GetNode()
        Return xmlNode
    End Function
End Class
