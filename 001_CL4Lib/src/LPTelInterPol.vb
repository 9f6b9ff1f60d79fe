''' <summary>
''' Interpolates record values at fixed steps along the track; records must be sorted by ascending
''' dlong.
''' </summary>
Public Class LPTelInterPol

	Private recs() As LPTelInterPolRec
	Private len As Single
	Private dlong As Single
	Private speed As Single
	Private latoffset As Single
	Private latspeed As Single
	Private yaw As Single
	Private curdlong As Single
	Private reccount As Integer
	Private trkLen As Double

	Public Sub New(ByVal _recs() As LPTelInterPolRec, ByVal _reccount As Integer, ByVal _trklen As Double)
		recs = _recs
		curdlong = 0.0
		len = 0.0
		reccount = _reccount
		trkLen = _trklen
	End Sub

	Public Sub SetLen(ByVal _len As Single)
		len = _len
		curdlong = len
	End Sub
	Public Sub GetNextInterPol()
		'Need to find the current dlong near here
		'  then we need to back up to the previous and next sections
		'  then perform interpolation between the stops userdlong

		Dim nexti As Integer
		Dim prevrec As LPTelInterPolRec
		Dim nextrec As LPTelInterPolRec
		Dim prevdlong As Single
		Dim nextdlong As Single
		Dim i As Integer
		Dim diff As Single
		Dim dif As Single
		Dim perdif As Single

		For i = 0 To reccount - 1
			prevdlong = CSng(recs(i).getDlong())
			If prevdlong >= curdlong Then
				' At or before the first record, the span wraps back from the last record, moved back
				' by trkLen.
				prevrec = recs((i + reccount - 1) Mod reccount)
				prevdlong = CSng(prevrec.getDlong() - IIf(i = 0, trkLen, 0))
				Exit For
			End If
		Next
		For nexti = i To reccount - 1
			nextdlong = CSng(recs(nexti).getDlong())
			If nextdlong >= curdlong Then
				nextrec = recs(nexti)
				Exit For
			End If
		Next
		' Past every record, the span wraps from the last record to the first, moved on by trkLen.
		If nexti = reccount Then
			prevrec = recs(reccount - 1)
			prevdlong = CSng(prevrec.getDlong())
			nextrec = recs(0)
			nextdlong = CSng(nextrec.getDlong() + trkLen)

		End If
		If prevrec Is Nothing Or nextrec Is Nothing Then
			MsgBox("Error Interpolating")
			Exit Sub
		End If

		'we have previous and next records
		' first get differnence distance
		dif = nextdlong - prevdlong
		'  next figure out the percentage of this distance
		perdif = curdlong - prevdlong
		' E.g. prev 100, next 200, position 150 gives 0.5.
		perdif /= dif

		'  then interpolate the values speed, yaw, offset

		diff = Math.Abs(nextrec.getSpeed() - prevrec.getSpeed())

		' Same as prev + (next - prev) * perdif: 40 to 30 at 0.25 gives 37.5.
		If nextrec.getSpeed() > prevrec.getSpeed() Then
			speed = prevrec.getSpeed() + diff * perdif
		Else
			speed = prevrec.getSpeed() - diff * perdif
		End If

		diff = Math.Abs(nextrec.getLatOffset() - prevrec.getLatOffset())

		If nextrec.getLatOffset() > prevrec.getLatOffset() Then
			latoffset = prevrec.getLatOffset() + diff * perdif
		Else
			latoffset = prevrec.getLatOffset() - diff * perdif
		End If

		diff = Math.Abs(nextrec.getLatSpeed() - prevrec.getLatSpeed())
		If nextrec.getLatSpeed() > prevrec.getLatSpeed() Then
			latspeed = prevrec.getLatSpeed() + diff * perdif
		Else
			latspeed = prevrec.getLatSpeed() - diff * perdif
		End If

		diff = Math.Abs(nextrec.getYaw() - prevrec.getYaw())
		If nextrec.getYaw() > prevrec.getYaw() Then
			yaw = prevrec.getYaw() + diff * perdif
		Else
			yaw = prevrec.getYaw() - diff * perdif
		End If

		curdlong += len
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
	Public Function getDlong()
		getDlong = dlong
	End Function
End Class
