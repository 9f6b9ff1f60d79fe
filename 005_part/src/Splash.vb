''' <summary>
''' Construction does nothing but call InitializeComponent, so all setup comes from that call.
''' </summary>
Public Class Splash

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
