Imports System.IO
Imports System.Xml
Imports Xunit

Public Class XMLToFullXMLTests
    Implements IDisposable

    ''' <summary>
    ''' Each xUnit test runs on a new instance of this class, so every test gets its own randomly
    ''' named temporary folder.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every test creates this folder before it ends, so the recursive delete has something to
        ' remove and clears all files a test wrote.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Fills both path boxes of a shown form, clicks Button3, and hands back the texts collected by
    ''' the ModalDriver through said. When writeOriginal is False, no org.xml is written.
    ''' </summary>
    Private Function RunOn(ByVal xml As String, ByVal writeOriginal As Boolean, ByRef said As List(Of String)) As String
        Directory.CreateDirectory(dir)
        Dim org As String = Path.Combine(dir, "org.xml")
        If writeOriginal Then File.WriteAllText(org, xml)
        Using f As New XMLToFullXML.Form1, closer As New ModalDriver
            f.Show()
            f.tbXMLOrg.Text = org
            f.tbXMLNew.Text = Path.Combine(dir, "new.xml")
            f.Button3.PerformClick()
            said = closer.Texts
            ' Returns the output box's text as it stands after the click, so callers check
            ' whatever path the form left there.
            Return f.tbXMLNew.Text
        End Using
    End Function

    <Fact>
    Public Sub RunExpandsSharedDescriptorsAndLeavesRefZeroAlone()
        Dim said As List(Of String) = Nothing
        Dim result As String = RunOn( _
            "<tdo xmlver=""2""><GroupDescriptor ref=""1"">" & _
            "<ShapeDescriptor ref=""5""><name>a</name></ShapeDescriptor>" & _
            "<EmptyDescriptor ref=""0""><x/></EmptyDescriptor>" & _
            "<ShapeDescriptor ref=""5""/>" & _
            "<TextureDescriptor ref=""0""><file>t</file></TextureDescriptor>" & _
            "<BillboardDescriptor ref=""7""><y>1</y></BillboardDescriptor><BillboardDescriptor ref=""7""/>" & _
            "<PointLightingDescriptor ref=""8""><z/></PointLightingDescriptor><PointLightingDescriptor ref=""8""/>" & _
            "</GroupDescriptor></tdo>", True, said)

        Dim doc As New XmlDocument
        doc.Load(result)
        ' The group's children are indexed in source order: 0 is the full ref 5 shape, 2 the empty
        ' ref 5 shape, 3 the ref 0 texture, 5 and 7 the empty billboard and light.
        Dim group As XmlNode = doc.DocumentElement.FirstChild
        ' The empty second ref 5 shape must now carry the content of the first ref 5 shape.
        Assert.Equal("<ShapeDescriptor ref=""5""><name>a</name></ShapeDescriptor>", group.ChildNodes(2).OuterXml)
        ' A ref 0 element is expected to keep its own content unchanged.
        Assert.Equal("<TextureDescriptor ref=""0""><file>t</file></TextureDescriptor>", group.ChildNodes(3).OuterXml)
        Assert.Equal("<BillboardDescriptor ref=""7""><y>1</y></BillboardDescriptor>", group.ChildNodes(5).OuterXml)
        ' XmlDocument writes an empty element as "<z />", with a space, so the expected text
        ' differs from the input.
        Assert.Equal("<PointLightingDescriptor ref=""8""><z /></PointLightingDescriptor>", group.ChildNodes(7).OuterXml)
        Assert.Equal(New String() {"Done"}, said.ToArray())
    End Sub

    <Fact>
    Public Sub RunDoesNothingWithoutOriginal()
        Dim said As List(Of String) = Nothing
        ' With no original file, no output file should appear and no text should be collected.
        Assert.False(File.Exists(RunOn("", False, said)))
        Assert.Empty(said)
    End Sub

    <Fact>
    Public Sub RunKeepsOriginalChosenAsOutputToo()
        Directory.CreateDirectory(dir)
        Dim org As String = Path.Combine(dir, "org.xml")
        File.WriteAllText(org, "<tdo><ShapeDescriptor ref=""5""/></tdo>")
        Using f As New XMLToFullXML.Form1, closer As New ModalDriver
            f.Show()
            f.tbXMLOrg.Text = org
            f.tbXMLNew.Text = org
            f.Button3.PerformClick()
            Assert.Equal({"The output file must differ from the original file."}, closer.Texts)
        End Using
        ' The original file must still hold exactly what was written before the click.
        Assert.Equal("<tdo><ShapeDescriptor ref=""5""/></tdo>", File.ReadAllText(org))
    End Sub

End Class
