''' <summary>
''' Computes base and shaft resistance factors for a soil layer from integer sub-layer and
''' soil-group codes. Return_qUlt multiplies a depth reduction factor, a coefficient m and the
''' alphaP factor from Return_factor_alphaP_Sands_GravellySands_Clays, then caps the product.
''' Return_Sidefs picks the clay/silt or the sand/gravel alphaS routine by sub-layer code and scales
''' the chosen factor by the value passed in. The cap in Return_qUlt and the threshold in
''' return_factor_alphaS_ClaySilt are both rescaled by a ratio of UnitConversions.MaterialTable
''' section moduli whenever the project unit system is not 2.
''' </summary>
Module PileCapacityCalculations
    Partial Public Class PileCapacity
        Sub New()

        End Sub
        Public Function Return_qUlt(ByRef Id_subSubLayer As Integer, ByRef Id_SandGroup As Integer, ByRef AverageEffectiveCone_Resistance As Double, ByRef LocalIterationPenetrationDepth As Double, ByRef qbk As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef phiK As Double, ByRef HkMiddleOfSubLayer As Double, ByRef stage_iPfAv As Double, ByRef allpointsPfa As Double, ByRef allpointsPfb As Double) As Double
            Dim hbMin As Double = Math.Max(4, HkMiddleOfSubLayer)
            ' hbMin is at least 4, and the factor stays below 1 for positive Sin(phiK); phiK goes
            ' to Math.Sin as radians. For example, Sin(phiK) = 0.5 and a mid-layer depth of 2 give
            ' (0.4352 + 0.125) / 0.9352, which is about 0.599.
            Dim AbminderungsFaktorSandMeyerhof As Double = (0.4352 + Math.Sin(phiK) / hbMin)
            AbminderungsFaktorSandMeyerhof /= (0.4352 + Math.Sin(phiK))

            Dim NFactorClayCreep As Double = 80
            If info.UnitSystem <> 2 Then NFactorClayCreep *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(info.UnitSystem - 1).SectionModulus
            Dim m As Double = 0.4352
            ' m keeps 0.4352 unless stage_iPfAv exceeds 20; only then is it replaced by the
            ' coefficient computed from the Pfb/Pfa ratio.
            If stage_iPfAv > 20 Then m = New MOD_CPT_EC7_Methods.CPT_EC7_Method().BcoeffCalculation((allpointsPfb / allpointsPfa) ^ 10, HkMiddleOfSubLayer * allpointsPfa / allpointsPfb)
            Dim NQFactorNormal As Double = Return_factor_alphaP_Sands_GravellySands_Clays(Id_SandGroup, Id_subSubLayer)
            Return Math.Min(4 * NQFactorNormal * m * AbminderungsFaktorSandMeyerhof * ((AverageEffectiveCone_Resistance + LocalIterationPenetrationDepth) / 10 + qbk), NFactorClayCreep)

        End Function


        'German NORMAL
        Public Function Return_factor_alphaP_Sands_GravellySands_Clays(ByRef Id_subSubLayer As Integer, ByRef Id_SandGroup As Integer) As Double

            ' Group codes other than 5, 6 and 2 keep 27. The chosen value is always multiplied by
            ' 4 before return, so code 5 gives 203.2.
            Dim AlphaP As Double = 27 'SAND, Clay
            Select Case Id_SandGroup
                Case 5 'SAND
                    AlphaP = 50.8
                Case 6 'GRAVEL
                    AlphaP = 134.4
                Case 2 'Clay
                    AlphaP = 0.4352
            End Select
            AlphaP *= 4
            Return AlphaP
        End Function

        Public Function Return_Sidefs(ByRef Id_subSubLayer As Integer, ByRef Id_SandGroup As Integer, ByRef PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double

            Dim AlphaS As Double
            ' Sub-layer codes outside 0 to 3 leave AlphaS at 0, so the returned product is 0.
            Select Case Id_subSubLayer
                Case 1, 2 'SAND, Clay
                    AlphaS = return_factor_alphaS_ClaySilt(Id_subSubLayer, PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle, info)
                Case 0, 3 'SAND, Clay
                    AlphaS = Return_factor_alphaS_Sands_GravellySands(Id_subSubLayer, PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle)
            End Select
            Return AlphaS * PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle
        End Function


        Public Function Return_factor_alphaS_Sands_GravellySands(ByRef Id_subSubLayer As Integer, ByRef Id_SandGroup As Integer) As Double
            Dim AlphaP As Double = 4.56 'Sand
            Select Case Id_SandGroup
                Case 5 'SAND
                    AlphaP = 15.1
                Case 6 'GRAVEL
                    AlphaP = 51.5
                Case 2 'Clay
                    AlphaP = 4.59
            End Select
            ' Only sub-layer code 3 quadruples the factor; for example, group 5 then gives 60.4
            ' instead of 15.1.
            If Id_subSubLayer = 3 Then AlphaP *= 4
            Return AlphaP
        End Function

        Public Function return_factor_alphaS_ClaySilt(ByVal Id_subSubLayer As Integer, ByVal PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim AlphaS As Double = 4.52 'JONG & De GRANT
            Dim DecisivDepth As Double = 117.5 'MPa
            ' The threshold is moved into the project unit system so the comparison below is made
            ' in like units. Sub-layer codes other than 1 skip the comparison and keep 4.52.
            If info.UnitSystem <> 2 Then DecisivDepth *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(info.UnitSystem - 1).SectionModulus
            If Id_subSubLayer = 1 Then
                If PointerToPastNeighbourOfAverage_NeighbourEffFrictionAngle > DecisivDepth Then
                    AlphaS = 2.56 'Ticino Clay
                Else
                    AlphaS = 8.67 'San Francisco Bay mud | Caub
                End If 'Silt = Caub
            End If
            Return AlphaS
        End Function

    End Class
End Module
