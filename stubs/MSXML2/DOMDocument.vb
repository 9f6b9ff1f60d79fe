' Stand-in for MSXML2 (the COM XML DOM): the document, node, node list and attribute map members
' that the project calls, over System.Xml. As a document loaded without preserveWhiteSpace,
' whitespace-only text is dropped, so children are counted and taken by position without it;
' text is the trimmed text of a node; item(i) past the end gives Nothing.
Namespace MSXML2

    Public Class IXMLDOMNode
        Friend Node As System.Xml.XmlNode

        Friend Sub New(ByVal node As System.Xml.XmlNode)
            Me.Node = node
        End Sub

        Friend Shared Function Wrap(ByVal node As System.Xml.XmlNode) As IXMLDOMNode
            If node Is Nothing Then Return Nothing
            Return New IXMLDOMNode(node)
        End Function

        Public ReadOnly Property nodeName() As String
            Get
                Return Node.Name
            End Get
        End Property

        Public ReadOnly Property baseName() As String
            Get
                Return Node.LocalName
            End Get
        End Property

        Public ReadOnly Property text() As String
            Get
                Return Node.InnerText.Trim()
            End Get
        End Property

        Public ReadOnly Property firstChild() As IXMLDOMNode
            Get
                Return Wrap(Node.FirstChild)
            End Get
        End Property

        Public ReadOnly Property childNodes() As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(Node.ChildNodes)
            End Get
        End Property

        Public ReadOnly Property attributes() As IXMLDOMNamedNodeMap
            Get
                If Node.Attributes Is Nothing Then Return Nothing
                Return New IXMLDOMNamedNodeMap(Node.Attributes)
            End Get
        End Property

        Public Function selectSingleNode(ByVal queryString As String) As IXMLDOMNode
            Return Wrap(Node.SelectSingleNode(queryString))
        End Function

        Public Function selectNodes(ByVal queryString As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList(Node.SelectNodes(queryString))
        End Function
    End Class

    Public Class IXMLDOMNodeList
        Private ReadOnly list As New List(Of System.Xml.XmlNode)

        Friend Sub New(ByVal nodes As IEnumerable)
            For Each n As System.Xml.XmlNode In nodes
                list.Add(n)
            Next
        End Sub

        Public ReadOnly Property length() As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function item(ByVal index As Integer) As IXMLDOMNode
            If index < 0 Or index >= list.Count Then Return Nothing
            Return IXMLDOMNode.Wrap(list(index))
        End Function
    End Class

    Public Class IXMLDOMNamedNodeMap
        Inherits IXMLDOMNodeList
        Private ReadOnly map As System.Xml.XmlAttributeCollection

        Friend Sub New(ByVal map As System.Xml.XmlAttributeCollection)
            MyBase.New(map)
            Me.map = map
        End Sub

        Public Function getNamedItem(ByVal name As String) As IXMLDOMNode
            Return IXMLDOMNode.Wrap(map.GetNamedItem(name))
        End Function
    End Class

    Public Class DOMDocument
        Inherits IXMLDOMNode

        ' load always reads the whole file before it returns, as with async off.
        Public async As Boolean = True
        Public resolveExternals As Boolean = True

        Public Sub New()
            MyBase.New(New System.Xml.XmlDocument)
        End Sub

        ' Returns False and leaves the document empty when the file can't be read or parsed.
        Public Function load(ByVal xmlSource As String) As Boolean
            Dim doc As New System.Xml.XmlDocument
            Dim settings As New System.Xml.XmlReaderSettings
            settings.DtdProcessing = System.Xml.DtdProcessing.Parse
            If Not resolveExternals Then settings.XmlResolver = Nothing
            Node = doc
            Try
                Using stream As New System.IO.FileStream(xmlSource, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(stream, settings)
                        doc.Load(reader)
                    End Using
                End Using
            Catch ex As Exception
                Node = New System.Xml.XmlDocument
                Return False
            End Try
            Return True
        End Function
    End Class

End Namespace
