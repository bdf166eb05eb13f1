' Converts a vertical stress in a soil layer into the horizontal pressure a surcharge puts on a
' spring, by multiplying the stress by a lateral earth pressure coefficient of that layer. The
' active case uses Coulomb's coefficient when the wall friction angle is nonzero and Rankine's
' otherwise. The at-rest case uses the layer's Ko. The combined functions compute both results and
' blend them by the stage's KaKoRatio, so a layer that is inactive or has zero stress gives 0
' everywhere.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        Public Shared Function SurchargeOnSpringFromKaSV(ByRef soil As SoilMath.SoilData2, ByRef layerIndex As Integer, ByRef verticalStress As Double, ByRef wall As WallAnalysis.RetainingWall) As Double
            SurchargeOnSpringFromKaSV = 0
            ' Inactive layers and zero stress leave the result at 0 without consulting the wall.
            If soil.IsActive(layerIndex) And verticalStress <> 0 Then
                Dim dblDelta = Return_ActiveWallFrictionDeltaRAD(wall, soil.VoidRatio(layerIndex))
                ' A nonzero wall friction angle selects Coulomb's Ka, which takes wall friction
                ' into account; with zero friction, Rankine's Ka is used instead.
                If dblDelta <> 0 Then
                    SurchargeOnSpringFromKaSV = EarthPressure.Coulomb_Ka(soil.VoidRatio(layerIndex), BinaryResources.GetDouble(12), 0, dblDelta, True, True) * verticalStress
                Else
                    SurchargeOnSpringFromKaSV = EarthPressure.Rankine_Ka(soil.VoidRatio(layerIndex), True) * verticalStress
                End If
            End If
        End Function
        ''' <summary>
        ''' At-rest pressure is the layer's Ko times the vertical stress, and no wall friction
        ''' enters it.
        ''' </summary>
        Public Shared Function SurchargeOnSpringFromKoSV(ByRef soil As SoilMath.SoilData2, ByRef layerIndex As Integer, ByRef verticalStress As Double, ByRef solver As WallAnalysis.WallSolver) As Double
            SurchargeOnSpringFromKoSV = 0
            If soil.IsActive(layerIndex) And verticalStress <> 0 Then
                SurchargeOnSpringFromKoSV = soil.Ko(layerIndex) * verticalStress
            End If
        End Function
        Public Shared Function SurchargeOnSpringFromKoSV(ByRef soil As SoilMath.SoilData2, ByRef layerIndex As Integer, ByRef verticalStress As Double, ByRef wall As WallAnalysis.RetainingWall) As Double
            SurchargeOnSpringFromKoSV = 0
            If soil.IsActive(layerIndex) And verticalStress <> 0 Then
                SurchargeOnSpringFromKoSV = soil.Ko(layerIndex) * verticalStress
            End If
        End Function
        Public Shared Function SurchargeOnSpringFromKaKoSV(ByRef soil As SoilMath.SoilData2, ByRef layerIndex As Integer, ByRef verticalStress As Double, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings) As Double
            Dim ka As Double = SurchargeOnSpringFromKaSV(soil, layerIndex, verticalStress, stage)
            Dim ko As Double = SurchargeOnSpringFromKoSV(soil, layerIndex, verticalStress, solver)
            ' This is a linear blend: a ratio of 0 gives the active value and 1 the at-rest value.
            ' For example, ka 10, ko 20 and ratio 0.25 give 10 + 10 × 0.25 = 12.5.
            SurchargeOnSpringFromKaKoSV = ka + (ko - ka) * stage.KaKoRatio
        End Function
        Public Shared Function SurchargeOnSpringFromKaKoSV(ByRef soil As SoilMath.SoilData2, ByRef layerIndex As Integer, ByRef verticalStress As Double, ByRef wall As WallAnalysis.RetainingWall, ByRef stage As StageListHelpers.StageSettings) As Double
            Dim ka As Double = SurchargeOnSpringFromKaSV(soil, layerIndex, verticalStress, wall)
            Dim ko As Double = SurchargeOnSpringFromKoSV(soil, layerIndex, verticalStress, wall)
            SurchargeOnSpringFromKaKoSV = ka + (ko - ka) * stage.KaKoRatio
        End Function
    End Class
End Module
