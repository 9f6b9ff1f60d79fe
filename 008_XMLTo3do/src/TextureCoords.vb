''' <summary>
''' Loads per-vertex texture coordinates from the child nodes of one XML element: the first vertcnt
''' siblings hold the u values and the next vertcnt hold the v values. Both arrays are sized vertcnt
''' + 1. If the element has no children, vertcnt becomes 0 and the arrays stay zero-filled. GetTu
''' and GetTv index the arrays directly.
''' </summary>
Public Class TextureCoords

    Dim xmlNode As Xml.XmlNode
    Public vertcnt As Integer
    Dim tu(), tv() As Double

    Public Sub New(ByVal _xmlNode As Xml.XmlNode, ByVal _vertcnt As Integer)

        Dim n As Xml.XmlNode
        Dim i As Integer

        xmlNode = _xmlNode
        vertcnt = _vertcnt

        n = xmlNode.FirstChild

        ReDim tu(vertcnt)
        ReDim tv(vertcnt)

        If Not n Is Nothing Then
            For i = 0 To vertcnt - 1
                tu(i) = utils.GetValue(n)
                n = n.NextSibling
            Next

            For i = 0 To vertcnt - 1
                tv(i) = utils.GetValue(n)
                n = n.NextSibling
            Next
        Else
            vertcnt = 0
        End If

    End Sub

    Public Function GetTu(ByVal index As Integer) As Double

        Return tu(index)

    End Function

    Public Function GetTv(ByVal index As Integer) As Double

        Return tv(index)

    End Function

End Class
