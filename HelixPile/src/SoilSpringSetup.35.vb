' Computes the lateral earth pressure values for one soil node and writes them into that node's
' entries in Soils.Porosity, Soils.Flow, Soils.Pressure and Soils.Sv. Optionally it also adds the
' working equations to the FractionBuilder report. Two coefficients come from Math.Sin of
' Soils.VoidRatio, and the passive one may be replaced by EarthPressure.Kp_CaquotKerisel. Each
' value uses HorStress, which is VerticalStress unless the undrained option substitutes Sup. The
' report lines go into Ebr in a fixed order: the inputs first, then the coefficients, then the
' Porosity, Flow and Pressure results.
Imports DeepEx
Imports DeepEx2.UtilityFunctions
Imports DeepEx2.PhraseHelper
Imports DeepEx2.SectionDesigner

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Only the Node entries of Soils are changed. The report lines are added only when
    ''' NewTonMomenet is set and HorStress equals BinaryResources.GetDouble(8).
    ''' </summary>
    Sub SoilSpringPressures(ByVal Node As Integer, ByVal VerticalStress As Double, ByRef Soils As SoilMath.SoilData2, ByRef WallProperty As StageListHelpers.StageSettings, ByRef WallKa As Double, ByRef NewTonMomenet As Boolean, ByRef Ebr As FormulaFormatting.FractionBuilder, ByVal Sup As Double, ByRef UserCoefficients As ProjectInfoHelper.ProjectInfo2)
        Dim ACoeff As Double = 0 'For stage and time dependant wall improvement behind the wall
        Dim PCoeff As Double = 0
        Dim KaKm, KpKm As Double
        Dim HorStress As Double = VerticalStress
        ' For an inactive node, the three result arrays are set to BinaryResources.GetDouble(8)
        ' and only Sv keeps the real stress. The routine then exits before any coefficient or
        ' report work.
        If Soils.IsActive(Node) = False Then
            Soils.Flow(Node) = BinaryResources.GetDouble(8) : Soils.Porosity(Node) = BinaryResources.GetDouble(8) : Soils.Pressure(Node) = BinaryResources.GetDouble(8)
            Soils.Sv(Node) = VerticalStress
            Exit Sub
        End If
        ' ACoeff and PCoeff start at 0, so the (GetDouble(9) + coefficient) factors below reduce
        ' to GetDouble(9) unless a wall flag supplies WallKa.
        If WallProperty.UseWallKaC = True Then ACoeff = WallKa
        If WallProperty.UseWallKpC = True Then PCoeff = WallKa
        ' Only case GetInt(2) changes anything here: it replaces HorStress with Sup for soil type
        ' GetInt(0). Every later pressure and the report test on HorStress use that substituted
        ' value.
        If Soils.SoilType(Node) = BinaryResources.GetInt(0) Then
            Select Case WallProperty.UndrainedAnalysis
                Case BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(1) : If Soils.IsDrained(Node) = False Then
                    Else
                    End If
                Case BinaryResources.GetInt(2) : HorStress = Sup
            End Select
        End If
        ' KaKm takes the form (a − sin x)/(a + sin x), with a = GetDouble(9) and x =
        ' Soils.VoidRatio(Node).
        KaKm = (BinaryResources.GetDouble(9) - Math.Sin(Soils.VoidRatio(Node))) / (BinaryResources.GetDouble(9) + Math.Sin(Soils.VoidRatio(Node)))
        ' KpKm is GetDouble(9) divided by KaKm, so the two move inversely: doubling KaKm halves
        ' KpKm. KaKm must not be zero here.
        KpKm = BinaryResources.GetDouble(9) / KaKm
        If NewTonMomenet And HorStress = BinaryResources.GetDouble(8) Then
            ' Both branches write the same five report lines. They differ only in the first
            ' argument of the cohesion line (piphiE versus PrefixText). The first branch is taken
            ' for soil type GetInt(0) under undrained option GetInt(2).
            If Soils.SoilType(Node) = BinaryResources.GetInt(0) And WallProperty.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, swSymbol(piphi) & Node, Math.Round(Soils.VoidRatio(Node) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)), swSymbol(piphiE))
                Ebr.Add_SimpleEqual(swSymbol(piphiE), swSymbol(c) & Node, Math.Round(Soils.Cohesion(Node), BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kp))
                Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, swSymbol(q), Math.Round(HorStress, BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kp))
                Ebr.Add_TwoParameterFraction(swSymbol(KaS), swSymbol(Km), GeometryHelpers.PrefixText & GeometryHelpers.ConfigTextTwo & GeometryHelpers.SuffixText, "", swSymbol(gamma) & GeometryHelpers.ConfigTextTwo & GeometryHelpers.SuffixText, "", Math.Round(KaKm, BinaryResources.GetInt(2)), swSymbol(KpS))
                Ebr.Add_TwoParameterFraction(swSymbol(KpS), swSymbol(Km), swSymbol(DoubleCurvy) & swSymbol(phi), "", swSymbol(KpS), swSymbol(Km), Math.Round(KpKm, BinaryResources.GetInt(2)), swSymbol(KpS))
            Else
                Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, swSymbol(piphi) & Node, Math.Round(Soils.VoidRatio(Node) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)), swSymbol(piphiE))
                Ebr.Add_SimpleEqual(GeometryHelpers.PrefixText, swSymbol(c) & Node, Math.Round(Soils.Cohesion(Node), BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kp))
                Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, swSymbol(q), Math.Round(HorStress, BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kp))
                Ebr.Add_TwoParameterFraction(swSymbol(KaS), swSymbol(Km), GeometryHelpers.PrefixText & GeometryHelpers.ConfigTextTwo & GeometryHelpers.SuffixText, "", swSymbol(gamma) & GeometryHelpers.ConfigTextTwo & GeometryHelpers.SuffixText, "", Math.Round(KaKm, BinaryResources.GetInt(2)), swSymbol(KpS))
                Ebr.Add_TwoParameterFraction(swSymbol(KpS), swSymbol(Km), swSymbol(DoubleCurvy) & swSymbol(phi), "", swSymbol(KpS), swSymbol(Km), Math.Round(KpKm, BinaryResources.GetInt(2)), swSymbol(KpS))
            End If
        End If

        ' Kp_CaquotKerisel replaces KpKm only after the report lines above were written. The
        ' report therefore shows the sine-based KpKm, while Flow below uses the replacement.
        If WallProperty.PassiveCoefficientMethod = BinaryResources.GetInt(0) Then
            KpKm = EarthPressure.Kp_CaquotKerisel(Soils.VoidRatio(Node), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, False)
        End If
        ' Porosity is KaKm·HorStress minus a cohesion term. That term is
        ' GetDouble(11)·c·(KaKm·(GetDouble(9)+ACoeff)) raised to GetDouble(17).
        Soils.Porosity(Node) = KaKm * HorStress - BinaryResources.GetDouble(11) * Soils.Cohesion(Node) * (KaKm * (BinaryResources.GetDouble(9) + ACoeff)) ^ BinaryResources.GetDouble(17)
        ' These four caption, value, unit and label arrays of GetInt(16) entries are shared by the
        ' active and passive report blocks. TempLabel is passed without ever being filled.
        Dim TempCaption(BinaryResources.GetInt(16) - 1) As String : Dim TempValue(BinaryResources.GetInt(16) - 1) As String : Dim TempUnit(BinaryResources.GetInt(16) - 1) As String : Dim TempLabel(BinaryResources.GetInt(16) - 1) As String
        ' The floor is applied after the subtraction, so a large cohesion term cannot leave
        ' Porosity below GetDouble(8).
        Soils.Porosity(Node) = Math.Max(BinaryResources.GetDouble(8), Soils.Porosity(Node))
        If NewTonMomenet And HorStress = BinaryResources.GetDouble(8) Then
            TempCaption(BinaryResources.GetInt(1)) = swSymbol(KaS) : TempUnit(BinaryResources.GetInt(1)) = swSymbol(Km)
            TempCaption(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour : TempUnit(BinaryResources.GetInt(0)) = swSymbol(kN) & swSymbol(m2)
            TempCaption(BinaryResources.GetInt(3)) = swSymbol(KaS) : TempUnit(BinaryResources.GetInt(3)) = swSymbol(Km)
            TempCaption(BinaryResources.GetInt(2)) = swSymbol(delta) & GeometryHelpers.ConfigTextSeven : TempUnit(BinaryResources.GetInt(2)) = swSymbol(delta) & swSymbol(phi)
            TempCaption(BinaryResources.GetInt(15)) = swSymbol(Coefficient_AKa) : TempValue(BinaryResources.GetInt(15)) = swSymbol(Coefficient_AKa)
            ' In the undrained case, slots GetInt(0) and GetInt(3) are relabelled. The passive
            ' block resets these same slots before its own undrained test, so those labels do not
            ' carry over.
            If Soils.SoilType(Node) = BinaryResources.GetInt(0) And WallProperty.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                TempUnit(BinaryResources.GetInt(0)) = swSymbol(sig) : TempCaption(BinaryResources.GetInt(3)) = swSymbol(s)
            End If
            Ebr.Add_MergeGeneric(GeometryHelpers.ConfigTextFour, swSymbol(PassiveF), TempLabel, TempCaption, TempUnit, TempValue, Math.Round(Soils.Porosity(Node), BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kNm))
            Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, swSymbol(delta), Math.Round(ACoeff, BinaryResources.GetInt(2)), swSymbol(w))
        End If
        ' Sv is stored before Pressure because Pressure is computed from the stored Sv times
        ' Soils.Ko, with the same floor.
        Soils.Sv(Node) = VerticalStress
        Soils.Pressure(Node) = Math.Max(BinaryResources.GetDouble(8), Soils.Sv(Node) * Soils.Ko(Node))

        ' Flow mirrors Porosity with the sign reversed: KpKm·HorStress plus the cohesion term,
        ' using PCoeff in place of ACoeff.
        Soils.Flow(Node) = KpKm * HorStress + BinaryResources.GetDouble(11) * Soils.Cohesion(Node) * (KpKm * (BinaryResources.GetDouble(9) + PCoeff)) ^ BinaryResources.GetDouble(17)
        Soils.Flow(Node) = Math.Max(BinaryResources.GetDouble(8), Soils.Flow(Node))
        ' The passive report reuses the arrays from the active block. It overwrites slots
        ' GetInt(0) to GetInt(3) and GetInt(15), so no active caption survives in those slots.
        If NewTonMomenet And HorStress = BinaryResources.GetDouble(8) Then
            TempCaption(BinaryResources.GetInt(1)) = swSymbol(KpS) : TempUnit(BinaryResources.GetInt(1)) = swSymbol(Km)
            TempCaption(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour : TempUnit(BinaryResources.GetInt(0)) = swSymbol(kN) & swSymbol(m2)
            TempCaption(BinaryResources.GetInt(3)) = swSymbol(PassiveF) : TempUnit(BinaryResources.GetInt(3)) = swSymbol(Km)
            TempCaption(BinaryResources.GetInt(2)) = swSymbol(delta) & GeometryHelpers.ConfigTextSeven : TempUnit(BinaryResources.GetInt(2)) = swSymbol(delta) & swSymbol(phi)
            TempCaption(BinaryResources.GetInt(15)) = swSymbol(Coefficient_AKp) : TempValue(BinaryResources.GetInt(15)) = swSymbol(Coefficient_AKp)
            If Soils.SoilType(Node) = BinaryResources.GetInt(0) And WallProperty.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                TempUnit(BinaryResources.GetInt(0)) = swSymbol(sig) : TempCaption(BinaryResources.GetInt(3)) = swSymbol(s) & "." & phrase(Word_Initial) & "F"
            End If
            Ebr.Add_MergeGeneric(GeometryHelpers.ConfigTextFour, swSymbol(PassiveF), TempLabel, TempCaption, TempUnit, TempValue, Math.Round(Soils.Flow(Node), BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kNm))
            Ebr.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, swSymbol(PassivefDelta), Math.Round(PCoeff, BinaryResources.GetInt(2)), swSymbol(w))
            ' The Ko and Pressure lines are written only inside this passive block. Pressure
            ' therefore appears in the report only when the same NewTonMomenet and HorStress
            ' condition holds.
            Ebr.Add_SimpleEqual(swSymbol(Ko), swSymbol(s), Math.Round(Soils.Ko(Node), BinaryResources.GetInt(2)), "")
            Ebr.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, swSymbol(s), swSymbol(Ko), swSymbol(s), GeometryHelpers.ConfigTextFour, swSymbol(h), Math.Round(Soils.Pressure(Node), BinaryResources.GetInt(2)), UserCoefficients.Grade & swSymbol(kN) & swSymbol(m2))
        End If

    End Sub

End Module
