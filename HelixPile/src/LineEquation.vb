''' <summary>
''' Turns the line through two vertices into a slope and intercept. For v1=(0,1) and v2=(2,5), the
''' slope is 4/2=2 and the intercept is 1-2*0=1. When |dx| is below 1e-7 the line is marked
''' vertical, the slope is 0 and Intercept holds the X coordinate instead, so getX returns that X
''' for any y. intersectXY takes x from whichever line is vertical and y from the other. It returns
''' Nothing for two verticals or for slopes within 1e-7 of each other. Otherwise x=(b2-b1)/(m1-m2),
''' so y=2x+1 and y=-x+4 meet at (1,3) with Z 0.
''' </summary>
Friend Class LineEquation
	Private Const epsArea As Double = 0.0000001

	Public Property Slope As Double
	Public Property Intercept As Double
	Public Property IsVertical As Boolean
	Public Sub New(ByRef v1 As HelixPile.ObbeNia.sVertexType, ByRef v2 As HelixPile.ObbeNia.sVertexType)
		Dim dy As Double = v2.Y - v1.Y, dx As Double = v2.X - v1.X
		If System.Math.Abs(dx) < epsArea Then
			Me.IsVertical = True : Me.Slope = 0 : Me.Intercept = v1.X
		Else
			Me.IsVertical = False : Me.Slope = dy / dx : Me.Intercept = v1.Y - Me.Slope * v1.X
		End If
	End Sub
	Friend Function getY(x As Double) As Double
		Return Me.Slope * x + Me.Intercept
	End Function
	Friend Function getX(y As Double) As Double
		If Me.IsVertical Then
			Return Me.Intercept
		Else
			Return (y - Me.Intercept) / Me.Slope
		End If
	End Function
    Friend Function intersectXY(ByRef other As LineEquation) As HelixPile.ObbeNia.sVertexType
        Dim s As LineEquation = Me
        If other.IsVertical Then
            If s.IsVertical Then
                Return Nothing
            Else
                Dim xx As Double = other.getX(1), yy As Double = s.getY(xx)
                Return New HelixPile.ObbeNia.sVertexType(xx, yy, 0)
            End If
        Else
            If s.IsVertical Then
                Dim xx As Double = s.getX(1), yy As Double = other.getY(xx)
                Return New HelixPile.ObbeNia.sVertexType(xx, yy, 0)
            Else
                If Math.Abs(s.Slope - other.Slope) < epsArea Then
                    Return Nothing
                Else
                    Dim xx As Double = (other.Intercept - s.Intercept) / (s.Slope - other.Slope), yy As Double = s.getY(xx)
                    Return New HelixPile.ObbeNia.sVertexType(xx, yy, 0)
                End If
            End If
        End If
    End Function
End Class
