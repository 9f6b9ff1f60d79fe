''' <summary>
''' Holds one point's x, y and z coordinates as public fields.
''' </summary>
Public Class Tdpoint
    Public x As Double
    Public y As Double
    Public z As Double
End Class
