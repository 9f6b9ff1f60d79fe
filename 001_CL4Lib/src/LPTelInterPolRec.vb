''' <summary>
''' Holds one telemetry sample at a distance along the track: speed, lateral speed, lateral offset,
''' yaw and a length. The constructor sets these values once, and getters return them as Object. The
''' distance is narrowed from Double to Single.
''' </summary>
Public Class LPTelInterPolRec
	Private speed As Single
	Private latoffset As Single
	Private latspeed As Single
	Private yaw As Single
	Private dlong As Single
	Private len As Single
	Public Sub New(ByVal _dlong As Double, ByVal _speed As Single, ByVal _latspeed As Single, ByVal _latoffset As Single, ByVal _yawrate As Single, ByVal _len As Single)
		dlong = CSng(_dlong)
		speed = _speed
		latspeed = _latspeed
		yaw = _yawrate
		latoffset = _latoffset
		len = _len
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
	Public Function getLen()
		getLen = len
	End Function
End Class
