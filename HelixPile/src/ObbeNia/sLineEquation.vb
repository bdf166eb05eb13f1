' Represents a 2D line through two vertices as y = k·x + a, with V marking a vertical line whose a
' holds its x value instead. intersectXY combines getX and getY to find where two such lines
' cross, and returns Nothing for parallel lines.
Namespace ObbeNia
Friend Class sLineEquation
    Const EPSILON As Double = 0.0000001
    Private _k As Double
    Property k() As Double
        Get
            Return _k
        End Get

        Set(ByVal Value As Double)
            _k = Value
        End Set
    End Property
    Private _a As Double
    Property a() As Double
        Get
            Return _a
        End Get

        Set(ByVal Value As Double)
            _a = Value
        End Set
    End Property
    Private _V As Boolean
    Property V() As Boolean
        Get
            Return _V
        End Get

        Set(ByVal Value As Boolean)
            _V = Value
        End Set
    End Property
    Public Sub New(ByRef p1 As sVertexType, ByRef p2 As sVertexType)
        Dim deltaY As Double
        Dim deltaX As Double
        deltaY = p2.y - p1.y
        deltaX = p2.x - p1.x
        ' Points whose x values differ by less than EPSILON give a vertical line; k is then 0, so
        ' getY just returns that x and has no meaning for such a line.
        If Math.Abs(deltaX) < EPSILON Then
            V = True
            k = 0.0
            a = p1.x
        Else
            V = False
            k = deltaY / deltaX
            a = p1.y - k * p1.x
        End If
    End Sub
    Friend Function getY(ByVal x As Double) As Double
        Return k * x + a
    End Function

    Friend Function getX(ByVal y As Double) As Double
        If V Then
            getX = a
        Else
            getX = (y - a) / k
        End If
    End Function

    Friend Function intersectXY(ByRef line2 As sLineEquation) As sVertexType

        Dim line1 As sLineEquation = Me

        Dim retX, retY As Double
        If line2.V Then
            If line1.V Then
                Return Nothing
            Else
                ' For a vertical line getX ignores its argument, so 1.0 only fills the parameter.
                retX = line2.getX(1.0)
                retY = line1.getY(retX)
                Return New sVertexType(retX, retY, 0)
            End If
        Else
            If line1.V Then
                retX = line1.getX(1.0)
                retY = line2.getY(retX)
                Return New sVertexType(retX, retY, 0)
            Else
                ' Slopes equal within EPSILON mean parallel or identical lines, and both cases
                ' give Nothing.
                If Math.Abs(line1.k - line2.k) < EPSILON Then
                    Return Nothing
                Else
                    ' For y = x (k 1, a 0) and y = -x + 2 (k -1, a 2), x = (2 - 0) / (1 + 1) = 1
                    ' and y = 1.
                    retX = (line2.a - line1.a) / (line1.k - line2.k)
                    retY = line1.getY(retX)
                    Return New sVertexType(retX, retY, 0)
                End If
            End If
        End If


    End Function

End Class
End Namespace
