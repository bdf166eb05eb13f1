' Stores a polar coordinate as a distance and an angle held only in radians. The degree and grad
' getters and setters convert on each call using 180/π and 200/π. For example, setAngleDeg(90)
' stores π/2, and getAngleGrad then returns 100. The parameterless constructor leaves both values
' at 0.
Namespace ObbeNia
Public Class sPolar
	Private m_distance As Double
	Private m_angleInRad As Double
	Public Sub New()
	End Sub
	Public Sub New(dist As Double, angleInRad As Double)
		Me.distance = dist
		Me.m_angleInRad = angleInRad
	End Sub
	Public Property distance As Double
		Get
			Return m_distance
		End Get
		Set(value As Double)
			m_distance = value
		End Set
	End Property
	Friend Function getAngleRad() As Double
		Return m_angleInRad
	End Function
	Friend Function getAngleDeg() As Double
		Return m_angleInRad * 180 / Math.PI
	End Function
    Friend Function getAngleGrad() As Double
        Return m_angleInRad * 200 / Math.PI
    End Function
    Friend Sub setAngleRad(ByVal angleInRad As Double)
		Me.m_angleInRad = angleInRad
	End Sub
	Friend Sub setAngleDeg(ByVal angleInDeg As Double)
		Me.m_angleInRad = angleInDeg * Math.PI / 180.0R
	End Sub
    Friend Sub setAngleGrad(angleInGrad As Double)
        Me.m_angleInRad = angleInGrad * Math.PI / 200.0R
    End Sub
End Class
End Namespace
