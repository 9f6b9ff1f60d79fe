' Loads a billboard node from an XML scene description and keeps it in step with a tree view, a
' property list and Direct3D rendering; the rest of the file is a set of sample exceptions whose
' messages are fixed text. BillBoardDesc.init reads the "ref" attribute and turns each XML child
' into a descriptor object; later calls go through those objects late-bound, which Option Strict
' Off allows. LoadTreeView must run before Paste, because Paste adds the new tree node under the
' node it stores. Save writes the children first and then the edited ref back into the XML.
' Geometry creation, rendering and radius all use only the first child.
Option Strict Off
Option Explicit On 
Imports System.Diagnostics
Imports System.IO
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Public Class BillBoardDesc
    ' member variables
    Dim xmlnode As Xml.XmlNode

    Private headname As String
    Private version As Integer
    Private childcnt As Integer
    ''' <summary>
    ''' Late-bound child descriptors; only the first childcnt slots are used, and a trailing slot
    ''' can be Nothing after a rejected child.
    ''' </summary>
    Dim children() As Object
    Dim curNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' Working copy of the ref attribute; edits stay here until Save copies it into xmlRef.
    ''' </summary>
    Dim ref As String
    Dim xmlRef As Xml.XmlAttribute
    Public Sub New(ByVal _xmlNode As Xml.XmlNode)

        Call init(_xmlNode)

    End Sub
    Public Sub init(ByVal _xmlnode As Xml.XmlNode)

        Dim childnode As Xml.XmlNode
        xmlnode = _xmlnode
        ' A missing ref attribute is created as "0" and appended, so loading changes the XML and
        ' Save always has an attribute to write to.
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ref = xmlRef.Value
        End If

        ' When both containers exist, only "children" is read, never "child".
        childnode = xmlnode.SelectSingleNode("children")
        If childnode Is Nothing Then
            childnode = xmlnode.SelectSingleNode("child")
        End If
        If Not childnode Is Nothing Then
            Dim chld As Xml.XmlNode = childnode.FirstChild
            ' Every sibling after FirstChild gets a slot, so nodes such as comments, whose
            ' LocalName matches no case, reach the error below.
            Do While Not chld Is Nothing
                childcnt = childcnt + 1
                ' The array grows by one slot per XML child. Element names not listed below are
                ' reported and that slot is not counted.
                ReDim Preserve children(childcnt - 1)
                Dim chldname As String = chld.LocalName
                Select Case chldname
                    Case "ShapeDescriptor"
                        children(childcnt - 1) = New ShapeDesc(chld)
                    Case "StateSwitchDescriptor"
                        children(childcnt - 1) = New StateSwitchDesc(chld)
                    Case "LodSwitchDescriptor"
                        children(childcnt - 1) = New LodSwitchDesc(chld)
                    Case "GroupDescriptor"
                        children(childcnt - 1) = New GroupDesc(chld)
                    Case "EmptyDescriptor"
                        children(childcnt - 1) = New EmptyDesc(chld)
                    Case "AnimatedTransformDescriptor"
                        children(childcnt - 1) = New AnimatedTransformDesc(chld)
                    Case "TransformDescriptor"
                        children(childcnt - 1) = New TransformDesc(chld)
                    Case "SelfLightingDescriptor"
                        children(childcnt - 1) = New SelfLightingDesc(chld)
                    Case "PointLightingDescriptor"
                        children(childcnt - 1) = New PointLightDesc(chld)
                    Case "PortalDescriptor"
                        children(childcnt - 1) = New PortalDesc(chld)
                    Case "BillboardDescriptor"
                        children(childcnt - 1) = New BillBoardDesc(chld)
                    Case "LinkDescriptor"
                        children(childcnt - 1) = New LinkDesc(chld)
                End Select
                ' Example: with children Shape, unknown, Group, childcnt goes 1, then 2 back to 1,
                ' then 2 again; the third ReDim reuses slot 1, so the array ends as Shape, Group.
                If children(childcnt - 1) Is Nothing Then
                    MsgBox("Error child not processed")
                    childcnt = childcnt - 1
                End If

                chld = chld.NextSibling
            Loop
        End If
    End Sub
    Public Sub LoadTreeView(ByVal _parent As System.Windows.Forms.TreeNode)
        'heres where a node is added
        'The _parent node from parent contains the node that represents this class
        'add ourselves to the treeview this is how all classes add themselves
        curNode = New System.Windows.Forms.TreeNode("BillBoard")
        _parent.Nodes.Add(curNode)
        curNode.Tag = Me
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).LoadTreeView(curNode)
        Next
    End Sub
    ''' <summary>
    ''' With no As clause this returns Object; Paste calls it late-bound as GetxmlNode, which works
    ''' because VB names are case-insensitive.
    ''' </summary>
    Public Function GetXmlNode()
        Return xmlnode
    End Function

    ''' <summary>
    ''' The value is written into Items(0), so the list is expected to be empty when this is called.
    ''' </summary>
    Public Sub LoadListView(ByVal _lv As System.Windows.Forms.ListView)
        _lv.Items.Add("ref")
        _lv.Items(0).SubItems.Add(ref)
    End Sub
    Public Sub UpdateProp(ByVal _prop As String, ByVal _editValue As String)

        Try
            ' Only "ref" is handled; other names are ignored, and the new value reaches the XML
            ' only on Save.
            Select Case _prop
                Case "ref"
                    ref = _editValue
            End Select
        Catch exp As Exception
            MsgBox("Error Occured, check your values. :" & exp.Message)
        End Try
    End Sub
    ''' <summary>
    ''' No cases are listed, so every call returns Nothing.
    ''' </summary>
    Public Function SetHint(ByVal _prop As String) As String
        Select Case _prop
        End Select
    End Function

    Public Sub Save()
        ' Children are saved before this node's own attribute, so a full save runs depth-first
        ' from any node.
        For i As Integer = 0 To childcnt - 1
            children(i).Save()
        Next
        xmlRef.Value = ref

    End Sub

    Public Sub CreateGeometry(ByVal Device As Device)
        ' Only children(0) is drawn or measured; any further children are loaded and saved but not
        ' rendered here.
        If childcnt > 0 Then
            children(0).CreateGeometry(Device)
        End If

    End Sub
    Public Sub Render(ByVal device As Device)
        If childcnt > 0 Then
            children(0).Render(device)
        End If
    End Sub
    Public Function GetRadius()
        ' With no children the function ends without Return and yields Nothing.
        If childcnt > 0 Then
            Return children(0).GetRadius()
        End If
    End Function
    ''' <summary>
    ''' Moves this node up one place by moving the previous sibling after this node.
    ''' </summary>
    Public Sub MoveUp()

        'select the parent
        Dim xsibup As Xml.XmlNode = xmlnode.PreviousSibling()

        ' At the first position PreviousSibling is Nothing and nothing moves; only the XML order
        ' changes, not the children array or the tree.
        If Not xsibup Is Nothing Then
            xmlnode.ParentNode.InsertAfter(xsibup, xmlnode)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of MoveUp: the next sibling is put before this node, moving this node down one place.
    ''' </summary>
    Public Sub MoveDn()

        'select the parent
        Dim xsibdn As Xml.XmlNode = xmlnode.NextSibling()

        If Not xsibdn Is Nothing Then
            xmlnode.ParentNode.InsertBefore(xsibdn, xmlnode)
        End If

    End Sub
    Public Function CanPaste(ByVal _pasteNode As System.Windows.Forms.TreeNode) As Boolean
        'can only paste child types in the child section
        If TypeOf (_pasteNode.Tag) Is LinkDesc Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub Paste(ByVal _paste As System.Windows.Forms.TreeNode, ByVal _parent As System.Windows.Forms.TreeNode)
        Dim xmnode As Xml.XmlNode
        ' make a copy of the node in our own xml
        Dim localname As String
        Dim childxml As Xml.XmlNode = _paste.Tag.GetxmlNode()
        If Not childxml Is Nothing Then
            ' Clone copies the node with its subtree, so the pasted source stays in place.
            xmnode = childxml.Clone()
            'append to children of us
            Dim xmlchld As Xml.XmlNode = xmlnode.SelectSingleNode("children")
            If xmlchld Is Nothing Then
                xmlchld = xmlnode.SelectSingleNode("child")
            End If
            ' With neither container present, a "child" element is created, which init's fallback
            ' also reads.
            If xmlchld Is Nothing Then
                xmlchld = xmlnode.OwnerDocument.CreateElement("child")
                xmlnode.AppendChild(xmlchld)
            End If
            xmlchld.AppendChild(xmnode)
            'add a new child to our childern
            childcnt = childcnt + 1
            ReDim Preserve children(childcnt - 1)

            localname = xmnode.LocalName
            Select Case localname
                Case "LinkDescriptor"
                    children(childcnt - 1) = New LinkDesc(xmnode)
            End Select
            'call to refresh the the treeview node
            Save()
            children(childcnt - 1).LoadTreeView(curNode)
        End If
    End Sub
    Public Sub newChild(ByVal _child As Object)
        utils.AddChild(xmlnode, children, childcnt, _child, curNode)
    End Sub
    Public Sub Del()
        ' Only the XML is changed here; the tree node and any parent's children array are left as
        ' they are.
        xmlnode.ParentNode.RemoveChild(xmlnode)
    End Sub
    Public Sub LinkRefresh(ByVal _load As Boolean)
        Dim i As Integer
        For i = 0 To childcnt - 1
            children(i).LinkRefresh(_load)
        Next
    End Sub
    Public Sub SetRefToZero()
        ' this makes a copy so that no duplicate refs are there
        ' do if the attribute is there
        xmlRef = xmlnode.Attributes("ref")
        If xmlRef Is Nothing Then
            xmlRef = xmlnode.OwnerDocument.CreateAttribute("ref")
            xmlRef.Value = "0"
            xmlnode.Attributes.Append(xmlRef)
            ref = "0"
        Else
            ' Only the working copy becomes "0"; an existing attribute such as "5" stays "5" in
            ' the XML until Save writes ref.
            ref = "0"
        End If
        Dim i As Integer
        ' call recursively
        For i = 0 To childcnt - 1
            ' The reset is repeated through every descendant, so the whole copied subtree ends
            ' with ref "0".
            children(i).SetRefToZero()
        Next

    End Sub
End Class

' Holds errors that can be the result of a mediocre dev system.
Public Class SampleException
    Inherits ApplicationException
    ''' <summary>
    ''' The message ignores any constructor argument and is the same for every instance.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim textReturn As String = String.Empty

            textReturn = "Generic application error. Enable" + ControlChars.Lf
            textReturn += "debug output for detailed information."

            Return textReturn
        End Get

    End Property
    Public Sub New()
    End Sub
End Class
Public Class NoCompatibleDevicesException
    Inherits SampleException
    ''' <summary>
    ''' Each line of the message is separated by a line feed for display in a message box.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim textReturn As String = String.Empty

            textReturn = "This sample cannot run in a desktop" + ControlChars.Lf
            textReturn += "window with the current display settings." + ControlChars.Lf
            textReturn += "Please change your desktop settings to a" + ControlChars.Lf
            textReturn += "16- or 32-bit display mode and re-run this" + ControlChars.Lf
            textReturn += "sample."

            Return textReturn
        End Get
    End Property
    Public Sub New()
    End Sub
End Class
Public Class NullReferenceDeviceException
    Inherits SampleException
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim textReturn As String = String.Empty
            ' The text ends with a line feed, unlike the other messages in this file.
            textReturn = "Warning: Nothing will be rendered." + ControlChars.Lf
            textReturn += "The reference rendering device was selected, but your" + ControlChars.Lf
            textReturn += "computer only has a reduced-functionality reference device" + ControlChars.Lf
            textReturn += "installed.  Install the DirectX SDK to get the full" + ControlChars.Lf
            textReturn += "reference device." + ControlChars.Lf
            Return textReturn
        End Get
    End Property
    Public Sub New()
    End Sub
End Class
Public Class ResetFailedException
    Inherits SampleException
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim textReturn As String = String.Empty

            ' A single fixed line with no device details.
            textReturn = "Could not reset the Direct3D device."

            Return textReturn
        End Get
    End Property

    Public Sub New()
    End Sub
End Class


' Thrown when required media can't be found.
Public Class MediaNotFoundException
    Inherits SampleException
    ''' <summary>
    ''' Name of the missing file, shown in Message only when it is not empty.
    ''' </summary>
    Private mediaFile As String

    Public Sub New(ByVal filename As String)
        mediaFile = filename
    End Sub
    Public Sub New()

        ' An empty name makes Message leave out the file line.
        mediaFile = String.Empty

    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Dim textReturn As String = String.Empty

            textReturn = "Could not load required media."
            ' Example: New("tex.bmp") gives "Could not load required media." followed by a CR LF
            ' and "File: tex.bmp".
            If mediaFile.Length > 0 Then
                textReturn += String.Format(ControlChars.CrLf + "File: {0}", mediaFile)
            End If

            Return textReturn
        End Get
    End Property
End Class
