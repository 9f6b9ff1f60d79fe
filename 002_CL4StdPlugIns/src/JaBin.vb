' Plug-in holding four public Double values, with no behaviour of its own.
Option Strict On
Imports System.Math
Public Class JaBin
    Inherits CL4Lib.ClPlugIn

    Public jasetPointX As Double
    Public djasetPointX As Double
    Public FinalDegree As Double
    Public jaScale As Double

    Public Sub New()
    End Sub
End Class
