' Stand-in for Crownwood.Magic.Docking (docking windows of the Crownwood.Magic library),
' on plain WinForms controls: a zone is a tab control, each content one of its pages.
Namespace Crownwood.Magic.Docking

    Public Class Content
        Public Control As System.Windows.Forms.Control
        Public Title As String
        Public ImageList As System.Windows.Forms.ImageList
        Public ImageIndex As Integer
    End Class

    Public Class ContentCollection
        Inherits System.Collections.ObjectModel.Collection(Of Content)

        Public Overloads Function Add(ByVal control As System.Windows.Forms.Control, ByVal title As String, _
                ByVal imageList As System.Windows.Forms.ImageList, ByVal imageIndex As Integer) As Content
            Dim c As New Content
            c.Control = control
            c.Title = title
            c.ImageList = imageList
            c.ImageIndex = imageIndex
            Add(c)
            Return c
        End Function
    End Class

    Public Class Zone
        Inherits System.Windows.Forms.TabControl
    End Class

    Public Class WindowContent
        Public ParentZone As Zone
    End Class

    Public Enum State
        DockRight
        DockBottom
    End Enum

    Public Class DockingManager
        Public ReadOnly Contents As New ContentCollection
        ' The control that fills the room the zones leave.
        Public InnerControl As System.Windows.Forms.Control
        Private ReadOnly container As System.Windows.Forms.ContainerControl

        ''' <summary>
        ''' The style argument is ignored here; the library draws its windows in the given visual
        ''' style.
        ''' </summary>
        Public Sub New(ByVal container As System.Windows.Forms.ContainerControl, ByVal style As Crownwood.Magic.Common.VisualStyle)
            Me.container = container
        End Sub

        ' Docks a new zone at the given side of the container, holding the content.
        Public Function AddContentWithState(ByVal c As Content, ByVal newState As State) As WindowContent
            Dim wc As New WindowContent
            wc.ParentZone = New Zone
            If newState = State.DockRight Then
                wc.ParentZone.Dock = System.Windows.Forms.DockStyle.Right
                wc.ParentZone.Width = 250
            Else
                wc.ParentZone.Dock = System.Windows.Forms.DockStyle.Bottom
                wc.ParentZone.Height = 150
            End If
            container.Controls.Add(wc.ParentZone)
            If InnerControl IsNot Nothing Then InnerControl.BringToFront()
            AddContentToZone(c, wc.ParentZone, 0)
            Return wc
        End Function

        Public Sub AddContentToZone(ByVal c As Content, ByVal z As Zone, ByVal index As Integer)
            Dim page As New System.Windows.Forms.TabPage(c.Title)
            ' The content's ImageList never reaches the zone, so no tab icon shows here, unlike
            ' the library, which draws the content's image on its tab.
            page.ImageIndex = c.ImageIndex
            c.Control.Dock = System.Windows.Forms.DockStyle.Fill
            page.Controls.Add(c.Control)
            c.Control.Visible = True
            z.TabPages.Insert(Math.Min(index, z.TabPages.Count), page)
        End Sub
    End Class

End Namespace
