' Recomputes the active-side (Porosity) and passive-side (Flow) pressure values held on a previous
' soil point from a current point, and checks whether the left or right ground surface stays level
' against a boundary elevation. Both adjust routines copy the value at slot i when the two points
' share a soil index. Otherwise they rescale it by effective stress and bound it below with a
' stored constant. CheckFlat compares surface vertices on one side of a chainage with the surface
' elevation there.
Partial Module SoilSpringSetup

    Public Sub AdjustJsoilSpringActivePressureFromI(ByRef CurrentPoint As SoilData2, ByRef i As Integer, ByRef PreviousPoint As SoilData2, ByRef effective_stress As Double, ByRef PreviousEffectiveStress As Double)
        ' ADJUST LEFT/ACTIVE PWP DEPENDING ON WHETHERE IT'S ATTACHED TO THE SOIL STRUCTURE TO THE LEFT/ACTIVE SIDE. THIS ENSURES THAT SOIL SPRINGS PICK UP PWP ON THE SOIL STRUCTURE.
        If (CurrentPoint.SoilIndex(i) = PreviousPoint.SoilIndex(i)) Then
            PreviousPoint.Porosity(i) = CurrentPoint.Porosity(i)
        Else
            ' Takes the cohesion term off the current value and divides by effective stress, which
            ' gives a per-unit-stress coefficient; an effective_stress of zero makes this division
            ' fail.
            Dim static_term As Double = (CurrentPoint.Porosity(i) + BinaryResources.GetDouble(11) * CurrentPoint.Cohesion(i) * Math.Sqrt(effective_stress)) / effective_stress
            ' Applies the coefficient at the previous point's stress and takes off that point's
            ' cohesion term; Math.Max keeps the result at or above the stored floor.
            PreviousPoint.Porosity(i) = Math.Max(PreviousEffectiveStress * static_term - BinaryResources.GetDouble(11) * PreviousPoint.Cohesion(i) * Math.Sqrt(PreviousEffectiveStress), BinaryResources.GetDouble(8))
        End If
    End Sub

    Public Sub AdjustJsoilSpringPassivePressureFromI(ByRef CurrentPoint As SoilData2, ByRef i As Integer, ByRef PreviousPoint As SoilData2, ByRef effective_stress As Double, ByRef PreviousEffectiveStress As Double)
        ' ADJUST RIGHT/PASSIVE PWP DEPENDING ON WHETHERE IT'S ATTACHED TO THE SOIL STRUCTURE TO THE RIGHT/PASSIVE SIDE. THIS ENSURES THAT SOIL SPRINGS PICK UP PWP ON THE SOIL STRUCTURE.
        If (CurrentPoint.SoilIndex(i) = PreviousPoint.SoilIndex(i)) Then
            PreviousPoint.Flow(i) = CurrentPoint.Flow(i)
        Else
            Dim static_term As Double = (CurrentPoint.Flow(i) - BinaryResources.GetDouble(11) * CurrentPoint.Cohesion(i) * Math.Sqrt(effective_stress)) / effective_stress
            PreviousPoint.Flow(i) = Math.Max(PreviousEffectiveStress * static_term + BinaryResources.GetDouble(11) * PreviousPoint.Cohesion(i) * Math.Sqrt(PreviousEffectiveStress), BinaryResources.GetDouble(8))
        End If
    End Sub

    Public Function CheckFlat(number As Integer, ByRef Bound As StageSettings, n As Integer, Chainage As Double, ByRef Alignment As RetainingWall, ByRef ModelDocument As ProjectModel) As Boolean
        Dim s As Integer
        ' boundary_y is the reference elevation that each surface vertex is compared with.
        Dim boundary_y As Double = SurfaceCalculations.Y_Surface(number, Chainage, Bound, Alignment, ModelDocument, BinaryResources.GetInt(1) <> 0)
        Dim flat As Boolean = BinaryResources.GetInt(0) <> 0
        Select Case n
            Case -1
                ' Walks left-surface vertices downward, checking only those at or beyond the
                ' chainage; the first vertex whose Y differs changes the flag and ends the loop.
                For s = Bound.LeftSurface.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1
                    If (Bound.LeftSurface(s).X >= Chainage) Then
                        If (Bound.LeftSurface(s).Y <> boundary_y) Then
                            flat = BinaryResources.GetInt(1) <> 0
                            Exit For
                        End If
                    End If
                Next s
            Case BinaryResources.GetInt(0)
                ' Right-side counterpart, checking only vertices at or before the chainage.
                For s = BinaryResources.GetInt(1) To Bound.RightSurface.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If (Bound.RightSurface(s).X <= Chainage) Then
                        If (Bound.RightSurface(s).Y <> boundary_y) Then
                            flat = BinaryResources.GetInt(1) <> 0
                            Exit For
                        End If
                    End If
                Next s
        End Select
        ' If n matches neither case, flat keeps its initial value.
        Return flat
    End Function

End Module
