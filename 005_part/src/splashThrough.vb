''' <summary>
''' Construction calls InitializeComponent, and the base class's Load event is routed to this
''' class's own handler.
''' </summary>
Public Class splashThrough

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub splashThrough_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
