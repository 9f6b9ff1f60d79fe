' Stand-in for the DirectX SDK sample-framework classes GraphicsFont, GraphicsArcBall and
' DXUtil, which the project uses without defining them: only the members that it calls.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

''' <summary>Draws text on a device; this one draws nothing.</summary>
Public Class GraphicsFont
    Public Sub New(ByVal fontName As String, ByVal style As FontStyle)
    End Sub

    Public Sub InitializeDeviceObjects(ByVal device As Device)
    End Sub

    Public Sub DrawText(ByVal x As Single, ByVal y As Single, ByVal color As Color, ByVal text As String)
    End Sub

    Public Sub Dispose(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class

''' <summary>Turns and moves the model with the mouse over a control; this one keeps it still.</summary>
Public Class GraphicsArcBall
    Public Radius As Single
    Public ReadOnly RotationMatrix As Matrix = Matrix.Identity
    Public ReadOnly TranslationMatrix As Matrix = Matrix.Identity

    Public Sub New(ByVal parent As Control)
    End Sub

    Public Sub SetWindow(ByVal width As Integer, ByVal height As Integer, ByVal arcballRadius As Single)
    End Sub
End Class

Public Class DXUtil
    Private Shared ReadOnly clock As Stopwatch = Stopwatch.StartNew()

    ''' <summary>Seconds since the program first asked (the absolute time that the callers read).</summary>
    Public Shared Function Timer(ByVal command As Integer) As Single
        Return CSng(clock.Elapsed.TotalSeconds)
    End Function
End Class
