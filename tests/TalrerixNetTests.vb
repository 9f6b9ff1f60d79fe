Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' The constructor makes a random temp folder and Dispose deletes it with all its contents. xUnit
''' builds a fresh instance for each test, so no test sees another's files.
''' </summary>
Public Class TalrerixNetTests
    Implements IDisposable

    ' The bytes a conversion should write, put down value by value as FilePut writes them.
    Private Class Expect
        Public ReadOnly Stream As New MemoryStream
        ''' <summary>
        ''' BinaryWriter writes little-endian: four bytes per Integer or Single and eight per
        ''' Double. The writer is never closed, so Stream stays readable for ToArray.
        ''' </summary>
        Private ReadOnly w As New BinaryWriter(Stream)

        ''' <summary>
        ''' Each writer method returns Me, so expected records are built as one chain of calls.
        ''' </summary>
        Public Function I(ByVal ParamArray v() As Integer) As Expect
            For Each x As Integer In v : w.Write(x) : Next
            Return Me
        End Function

        Public Function D(ByVal ParamArray v() As Double) As Expect
            For Each x As Double In v : w.Write(x) : Next
            Return Me
        End Function

        Public Function S(ByVal ParamArray v() As Single) As Expect
            For Each x As Single In v : w.Write(x) : Next
            Return Me
        End Function

        Public Function B(ByVal v As Byte) As Expect
            w.Write(v)
            Return Me
        End Function

        ' A name: its length with the terminator, its characters, then the 0 terminator.
        Public Function Name(ByVal s As String) As Expect
            ' Name("grp") writes the Integer 4, then the bytes g, r, p, then a zero byte: eight
            ' bytes in all.
            w.Write(s.Length + 1) : w.Write(Encoding.ASCII.GetBytes(s)) : w.Write(CByte(0))
            Return Me
        End Function

        ' The header at the start of a descriptor body.
        Public Function Head(ByVal s As String, ByVal version As Integer) As Expect
            ' Head("grp", 1) writes 1, then the name record of "grp", then the version 1.
            Return I(1).Name(s).I(version)
        End Function
    End Class

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ' Elements tag_first, tag_first+1, ... holding the values.
    Private Shared Function Numbered(ByVal tag As String, ByVal first As Integer, ByVal ParamArray v() As String) As String
        Dim s As String = ""
        For k As Integer = 0 To v.Length - 1
            s &= "<" & tag & (first + k) & ">" & v(k) & "</" & tag & (first + k) & ">" & vbLf
        Next
        Return s
    End Function

    ' One element per value, all with the same tag.
    Private Shared Function Each_(ByVal tag As String, ByVal ParamArray v() As String) As String
        Dim s As String = ""
        For Each x As String In v
            s &= "<" & tag & ">" & x & "</" & tag & ">" & vbLf
        Next
        Return s
    End Function

    ''' <summary>
    ''' Passing False for unk8 leaves out the unk_8 element.
    ''' ConversionAfterAFailedOneWritesItsOwnFile uses this to make a conversion fail.
    ''' </summary>
    Private Shared Function Group(ByVal children As String, Optional ByVal unk8 As Boolean = True) As String
        Return "<GroupDescriptor ref=""1""><headname>grp</headname><version>1</version>" & vbLf _
            & Numbered("unk_", 1, "7", "1.5", "2", "3", "4", "5", "6") & If(unk8, Numbered("unk_", 8, "9"), "") _
            & "<children>" & vbLf & children & "</children></GroupDescriptor>"
    End Function

    ''' <summary>
    ''' The filename is padded with spaces, yet the expected bytes hold "wall.mip", so the
    ''' conversion must trim it. Group(Texture &amp; Texture) repeats ref 5 on purpose.
    ''' </summary>
    Private Const Texture As String = "<TextureDescriptor ref=""5"">" & vbLf & "<headname>tex</headname>" & vbLf _
        & "<version>4</version><filename> wall.mip </filename><shared>1</shared></TextureDescriptor>" & vbLf

    Private Shared Function Shape() As String
        Dim empty As String = ""
        ' Eleven empty texturecoords follow the filled one. ModelBytes expects a pair of zero
        ' Integers for each of them.
        For k As Integer = 1 To 11
            empty &= "<texturecoords/>" & vbLf
        Next
        Return "<ShapeDescriptor ref=""3"">" & vbLf & "<headname>shp</headname>" & vbLf & "<version>2</version><unk_1>5</unk_1>" & vbLf _
            & "<AppearanceDescriptor ref=""4""><headname>app</headname><version>3</version>" & vbLf & Texture _
            & Each_("TextureDescriptor", "[Empty texture]", "[Empty texture]", "[Empty texture]", "[Empty texture]", "[Empty texture]", " [Empty texture] ") _
            & "<red>0.25</red><green>0.5</green><blue>0.75</blue>" & vbLf _
            & Numbered("unk_", 1, "1", "2", "3", "4", "5", "6", "7", "8", "9", "10") & "</AppearanceDescriptor>" & vbLf _
            & "<GeometryDescriptor ref=""6"">" & vbLf & "<headname>geo</headname>" & vbLf & "<version>5</version>" & vbLf _
            & "<PlainVertexListDescriptor ref=""7""><headname>vl</headname><version>6</version><unk_1>7</unk_1>" & vbLf _
            & Each_("vert_x", "0", "1", "0") & Each_("vert_y", "0", "0", "1") & Each_("vert_z", "2", "2", "2") _
            & Each_("norm_x", "0", "0", "0") & Each_("norm_y", "0", "0", "0") & Each_("norm_z", "-1", "-1", "-1") _
            & "<texturecoords>" & Each_("text_x", "0", "1", "0") & Each_("text_y", "0", "0", "1") & "</texturecoords>" & vbLf _
            & empty & "</PlainVertexListDescriptor>" & vbLf _
            & "<TriListDescriptor ref=""8""><headname>tl</headname><version>7</version><unk_1>8</unk_1><unk_2>9</unk_2>" & vbLf _
            & Each_("vert", "0", "1", "2") & "</TriListDescriptor></GeometryDescriptor></ShapeDescriptor>" & vbLf
    End Function

    ''' <summary>
    ''' Wraps the body in a tdo root carrying xmlver, which defaults to "2";
    ''' OldXmlVersionIsRefusedAndNothingWritten passes "1". The file is written to dir and its full
    ''' path is returned.
    ''' </summary>
    Private Function Model(ByVal file As String, ByVal body As String, Optional ByVal xmlver As String = "2") As String
        Dim p As String = Path.Combine(dir, file)
        System.IO.File.WriteAllText(p, "<?xml version=""1.0""?>" & vbLf & "<tdo xmlver=""" & xmlver & """>" & vbLf & body & vbLf & "</tdo>")
        Return p
    End Function

    ' Fills the file boxes of the shown form and clicks "XML >> 3do"; returns the messages shown.
    Private Function Convert(ByVal f As TalrerixNet.frmTalrerix, ByVal xml As String, ByVal tdo As String) As List(Of String)
        f.txtXmlFile.Text = xml
        f.txtSaveFile.Text = Path.Combine(dir, tdo)
        ' The driver closes every message box with OK and keeps its text. The list is returned
        ' after Using disposes the driver, which only stops the timer and disposes the answered
        ' windows.
        Using closer As New ModalDriver
            f.Command1.PerformClick()
            Return closer.Texts
        End Using
    End Function

    Private Shared Function NewForm() As TalrerixNet.frmTalrerix
        Dim f As New TalrerixNet.frmTalrerix
        f.Show()
        Return f
    End Function

    Private Shared Function GroupStart(ByVal children As Integer) As Expect
        ' GroupStart(2) writes record numbers 1 and 2, the type name and head, unk_1 7 as an
        ' Integer, and unk_2 to unk_7 as Doubles 1.5 to 6. Then come unk_8 9, the child count 2
        ' and 2 × 4 = 8.
        Return New Expect().I(1, 2).Name("GroupDescriptor").Head("grp", 1).I(7).D(1.5, 2, 3, 4, 5, 6).I(9).I(children, children * 4)
    End Function

    Private Shared Function ModelBytes() As Byte()
        Dim e As Expect = GroupStart(2)
        ' Each record opens with two Integers that rise by two per record: 3,4 here, then 5,6 and
        ' 7,8. An EmptyDescriptor then carries just 1 and 0.
        e.I(3, 4).Name("EmptyDescriptor").I(1, 0)
        e.I(5, 6).Name("ShapeDescriptor").Head("shp", 2).I(5)
        e.I(7, 8).Name("AppearanceDescriptor").Head("app", 3)
        e.I(9, 10).Name("TextureDescriptor").Head("tex", 4).Name("wall.mip").B(1)
        ' The six empty textures become six zeros, including the space-padded one. Then red,
        ' green, blue and unk_1 to unk_9 follow as Doubles, and unk_10 as the Integer 10.
        e.I(0, 0, 0, 0, 0, 0).D(0.25, 0.5, 0.75, 1, 2, 3, 4, 5, 6, 7, 8, 9).I(10)
        e.I(11, 12).Name("GeometryDescriptor").Head("geo", 5)
        e.I(13, 14).Name("PlainVertexListDescriptor").Head("vl", 6).I(7)
        ' Three vertices, each axis list preceded by its byte length, 24 = 3 × 8. The norm and
        ' text_x/text_y lists follow in the same form.
        e.I(3, 24).D(0, 1, 0).I(24).D(0, 0, 1).I(24).D(2, 2, 2).I(0)
        e.I(24).D(0, 0, 0).I(24).D(0, 0, 0).I(24).D(-1, -1, -1).I(3)
        e.I(24).D(0, 1, 0).I(24).D(0, 0, 1)
        For k As Integer = 1 To 11
            e.I(0, 0)
        Next
        ' The triangle list carries unk_1 8, unk_2 9, the count 3 and its byte length 12 = 3 × 4,
        ' then the indices 0, 1, 2.
        e.I(15, 16).Name("TriListDescriptor").Head("tl", 7).I(8, 9, 3, 12, 0, 1, 2)
        Return e.Stream.ToArray()
    End Function

    ' Converts the small model (a group holding an empty descriptor and a shape) and checks the
    ' bytes written; returns the messages shown.
    Private Function ConvertModel(ByVal f As TalrerixNet.frmTalrerix) As List(Of String)
        Dim shown As List(Of String) = Convert(f, Model("m.xml", Group("<EmptyDescriptor ref=""2""/>" & vbLf & Shape())), "m.3do")
        Assert.Equal(ModelBytes(), System.IO.File.ReadAllBytes(Path.Combine(dir, "m.3do")))
        Return shown
    End Function

    <Fact>
    Public Sub ConvertWritesTheModelRecordByRecord()
        Using f As TalrerixNet.frmTalrerix = NewForm()
            Assert.Equal(New String() {"done"}, ConvertModel(f).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RefMarkersWriteARepeatedRefAsItsObjectAndNr2002DropsTheSharedByte()
        Using f As TalrerixNet.frmTalrerix = NewForm()
            f.chk2002.Checked = True
            Convert(f, Model("r.xml", Group(Texture & Texture)), "r.3do")
            Dim e As Expect = GroupStart(2).I(3, 4).Name("TextureDescriptor").Head("tex", 4).Name("wall.mip").I(3)
            Assert.Equal(e.Stream.ToArray(), System.IO.File.ReadAllBytes(Path.Combine(dir, "r.3do")))
            Assert.Equal(New Object() {5}, f.List2.Items.Cast(Of Object).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ForceUnk15WritesOneAfterTheAnimatedTransformsChild()
        ' unk_15 is 7 in the XML, but the expected bytes write 1 after the child. The state then
        ' writes count 1 and byte length 32 = 4 + 7 × 4: var_val as an Integer, the other seven
        ' values as Singles.
        Dim xml As String = "<AnimatedTransformDescriptor ref=""1""><headname>at</headname><version>1</version>" & vbLf _
            & Numbered("unk_", 1, "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14") _
            & "<trans_x>0.5</trans_x><trans_y>1</trans_y><trans_z>2</trans_z><rot_x>3</rot_x><rot_y>4</rot_y><rot_z>5</rot_z>" & vbLf _
            & "<child><EmptyDescriptor ref=""2""/></child><unk_15>7</unk_15><animationvariable>spin</animationvariable>" & vbLf _
            & "<state><var_val>3</var_val><trans_x>0.5</trans_x><trans_y>1</trans_y><trans_z>2</trans_z>" _
            & "<rot_x>3</rot_x><rot_y>4</rot_y><rot_z>5</rot_z><unk_end>6</unk_end></state></AnimatedTransformDescriptor>"
        Using f As TalrerixNet.frmTalrerix = NewForm()
            Convert(f, Model("a.xml", xml), "a.3do")
            Dim e As New Expect
            e.I(1, 2).Name("AnimatedTransformDescriptor").Head("at", 1).I(1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14).D(0.5, 1, 2, 3, 4, 5)
            e.I(3, 4).Name("EmptyDescriptor").I(1, 0)
            e.I(1).Name("spin").I(1, 32).I(3).S(0.5, 1, 2, 3, 4, 5, 6)
            Assert.Equal(e.Stream.ToArray(), System.IO.File.ReadAllBytes(Path.Combine(dir, "a.3do")))
        End Using
    End Sub

    <Fact>
    Public Sub LinkCompilesTheShapeFileInItsPlace()
        ' 42.xml holds the shape alone. The link with ref 42 must compile it from txtShapePath,
        ' which is given with a trailing separator. List3 should record ref and headname as
        ' "42:shp", and the output must match the inline copy byte for byte.
        Model("42.xml", Shape())
        Using f As TalrerixNet.frmTalrerix = NewForm()
            f.txtShapePath.Text = dir & Path.DirectorySeparatorChar
            Convert(f, Model("inline.xml", Group(Shape())), "inline.3do")
            Convert(f, Model("link.xml", Group("<LinkDescriptor ref=""42""/>")), "link.3do")
            Assert.Equal(New Object() {"42:shp"}, f.List3.Items.Cast(Of Object).ToArray())
            Assert.Equal(System.IO.File.ReadAllBytes(Path.Combine(dir, "inline.3do")), System.IO.File.ReadAllBytes(Path.Combine(dir, "link.3do")))
        End Using
    End Sub

    <Fact>
    Public Sub OldXmlVersionIsRefusedAndNothingWritten()
        Using f As TalrerixNet.frmTalrerix = NewForm()
            ' A file whose xmlver is "1" must give exactly one message and leave no output file
            ' behind.
            Dim shown As List(Of String) = Convert(f, Model("old.xml", Group(""), "1"), "old.3do")
            Assert.StartsWith("It would appear that The version of your XML file is too old", Assert.Single(shown))
            Assert.False(System.IO.File.Exists(Path.Combine(dir, "old.3do")))
        End Using
    End Sub

    <Fact>
    Public Sub ConversionAfterAFailedOneWritesItsOwnFile()
        Using f As TalrerixNet.frmTalrerix = NewForm()
            ' Leaving out unk_8 makes the first conversion report an "Error:" message. The same
            ' form must then still write exactly ModelBytes to a new file.
            Dim shown As List(Of String) = Convert(f, Model("bad.xml", Group("", False)), "bad.3do")
            Assert.StartsWith("Error:", shown(0))
            ConvertModel(f)
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheThreeLists()
        Using f As TalrerixNet.frmTalrerix = NewForm()
            f.List1.Items.Add("a") : f.List2.Items.Add("b") : f.List3.Items.Add("c")
            f.btn_Clear.PerformClick()
            Assert.Equal(0, f.List1.Items.Count + f.List2.Items.Count + f.List3.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PathsAreRememberedBetweenRuns()
        ' The first form is closed rather than disposed through Using. The three paths typed into
        ' it must reappear in a form created afterwards.
        Dim f As TalrerixNet.frmTalrerix = NewForm()
        f.txtXmlFile.Text = "in.xml" : f.txtShapePath.Text = "shapes/" : f.txtSaveFile.Text = "out.3do"
        f.Close()
        Using g As TalrerixNet.frmTalrerix = NewForm()
            Assert.Equal(New String() {"in.xml", "shapes/", "out.3do"}, New String() {g.txtXmlFile.Text, g.txtShapePath.Text, g.txtSaveFile.Text})
        End Using
    End Sub

End Class
