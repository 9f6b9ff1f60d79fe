' An about dialog whose Ok button closes the form. Each of its three link labels marks its link
' visited and hands the label's own displayed text to Process.Start, so whatever text the label
' shows is what gets opened.
Imports System
Imports System.CodeDom.Compiler
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Diagnostics

Public Class About

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        Me.Close()
    End Sub

    Private Sub MagicLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles MagicLink.LinkClicked
        Dim url As String
        e.Link.Visited = True
        ' The label text is the only source of the target. Editing the shown text in the designer
        ' therefore changes what opens, and the same holds for the two handlers below.
        url = MagicLink.Text
        Process.Start(url)
    End Sub

    Private Sub linkPits_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkPits.LinkClicked
        Dim url As String
        e.Link.Visited = True
        url = linkPits.Text
        Process.Start(url)
    End Sub

    Private Sub SourceForge_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SourceForge.LinkClicked
        Dim url As String
        e.Link.Visited = True
        url = SourceForge.Text
        Process.Start(url)
    End Sub
End Class
