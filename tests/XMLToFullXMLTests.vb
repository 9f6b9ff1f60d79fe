Imports System.IO
Imports Xunit

Public Class XMLToFullXMLTests

    <Fact>
    Public Sub RunDoesNothingWithoutOriginal()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Using f As New XMLToFullXML.Form1
            f.tbXMLOrg.Text = Path.Combine(dir, "missing.xml")
            f.tbXMLNew.Text = Path.Combine(dir, "new.xml")
            f.Button3.PerformClick()
            Assert.False(File.Exists(f.tbXMLNew.Text))
        End Using
    End Sub

End Class
