Partial Module SurfaceCalculations
    '
    ' ── SurfaceAngle between two points ──────────────────────
    '
    Public Function SurfaceAngle_X1X2_NoWalls(ByRef it As Integer, ByRef x1 As Double, ByRef x2 As Double, ByRef MyWall As StageListHelpers.StageSettings) As Double


        Try
            ' Returns atan of rise over run in radians, between -pi/2 and pi/2; for a rise of 1
            ' over a run of 1 that is about 0.785, and swapping x1 and x2 gives the same value.
            Dim YCEN = Y_SurfaceNoWalls(it, x1, MyWall)
            ' x1 = x2 gives 0/0, which is NaN rather than an exception, so the Catch is not
            ' reached.
            Return Math.Atan((Y_SurfaceNoWalls(it, x2, MyWall) - YCEN) / (x2 - x1))

        Catch
        End Try
        ' Any exception from Y_SurfaceNoWalls gives an angle of 0.
        Return 0
    End Function

    Public Function SurfaceAngle_X1X2(ByRef it As Integer, ByRef x1 As Double, ByRef x2 As Double, ByRef MyWall As StageListHelpers.StageSettings, ByRef MywAL As WallAnalysis.RetainingWall, ByRef ielements As CountryLookup.ProjectModel) As Double
        ' With no RightSurface, MywAL and ielements are not used.
        If MyWall.RightSurface Is Nothing Then Return SurfaceAngle_X1X2_NoWalls(it, x1, x2, MyWall)

        ' Alpha stays 0 if Y_Surface throws, which matches the no-walls fallback.
        Dim Alpha As Double

        Try
            Dim YCEN = Y_Surface(it, x1, MyWall, MywAL, ielements)
            Alpha = Math.Atan((Y_Surface(it, x2, MyWall, MywAL, ielements) - YCEN) / (x2 - x1))
        Catch
        End Try

        Return Alpha
    End Function

End Module
