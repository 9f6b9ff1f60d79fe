' Reads a text stream line by line and, when parsing is switched on with setParse(True), copies
' telemetry values from each comma-separated line into fields that the getters return. Parsing is
' off after construction, so until setParse is called the class acts as a plain StreamReader.
Option Compare Text
Option Strict Off
Option Explicit On 

Imports System.IO
Imports System
Public Class LPTel
	Inherits StreamReader

	Private speed As Single
	Private latoffset As Single
	Private latspeed As Single
	Private yaw As Single
	Private longi As Single
	Private parse As Boolean

	''' <summary>
	''' Returns the raw line whether or not parsing succeeds. If the read itself throws, it shows a
	''' message and returns Nothing.
	''' </summary>
	Public Overrides Function ReadLine() As String
		Dim buf As String
		Try
			buf = MyBase.ReadLine
			If Not buf Is Nothing Then
				If parse Then
					ParseStr(buf)
				End If
			End If
			ReadLine = buf
		Catch
			MsgBox("Error reading line")
		End Try
	End Function
	''' <summary>
	''' Field 1 goes to longi, field 2 to latoffset, field 7 to yaw and field 8 to speed, and
	''' everything after the ninth comma goes to latspeed. For example, "1.5,0.2,a,b,c,d,3,40,e,0.1"
	''' gives longi 1.5, yaw 3 and latspeed 0.1. If a comma is missing, Substring throws, and the
	''' fields set before that point keep their new values.
	''' </summary>
	Private Sub ParseStr(ByVal _buf As String)
		Dim buf As String
		buf = _buf
		Dim index As Integer
		Dim elem1 As String
		Try
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			longi = CSng(elem1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			latoffset = CSng(elem1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			yaw = CSng(elem1)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			speed = CSng(elem1)
			index = InStr(buf, ",")
			elem1 = buf.Substring(0, index - 1)
			buf = buf.Remove(0, index)
			latspeed = CSng(buf)

		Catch
			MsgBox("Error Parsing Line")
		End Try
	End Sub
	Public Sub setParse(ByVal _parse As Boolean)
		parse = _parse

	End Sub

	Sub New(ByVal _stream As Stream)
		MyBase.New(_stream)
		Me.parse = False
	End Sub

	Public Function getSpeed()
		getSpeed = speed
	End Function
	Public Function getLatSpeed()
		getLatSpeed = latspeed
	End Function
	Public Function getLatOffset()
		getLatOffset = latoffset
	End Function
	Public Function getYaw()
		getYaw = yaw
	End Function
	Public Function getLongi()
		getLongi = longi
	End Function
End Class
