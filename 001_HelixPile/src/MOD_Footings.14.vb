Option Strict Off
Option Explicit On
Partial Module MOD_Footings


    Public Class PerimeterWall
        Public N1 As New NodeTools.NODE
        Public N2 As New NodeTools.NODE
        Public RES As New List(Of WallResults)
        Public Function GetAngle() As Double
            Return FindAnglefromX(N1, N2)
        End Function
        Public Function GetNormalAngle() As Double
            ' The normal is the wall direction less a quarter turn, in radians.
            Return FindAnglefromX(N1, N2) - Math.PI / 2
        End Function
        Public Function GetNormalAngleDEG() As Double
            Return DEG(FindAnglefromX(N1, N2) - Math.PI / 2)
        End Function
    End Class


End Module
