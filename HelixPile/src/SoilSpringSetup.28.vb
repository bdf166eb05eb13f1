' Computes two lateral-load inputs for a soil-spring wall model. WaterThrustToExcavationSubgrade
' maps the active wall top, and the higher of the excavation level and the wall bottom, to indices
' in the solver's elevation array, then passes that index range to
' SlopeStability.WaterForceOnWallSide. FHWA_TotalMaxPressure returns a coefficient computed from
' one of two formulas, chosen by IsSaturated. It also writes a formatted explanation into the
' ByRef Sol and appends the matching fraction to RFHWA.
Partial Module SoilSpringSetup
    Function WaterThrustToExcavationSubgrade(ByRef Step1 As Integer, ByRef Step2 As Integer, ByRef SoilColumn As StageListHelpers.StageSettings, ByRef Solver As WallAnalysis.WallSolver) As Object
        Dim iTop As Integer = WallDesign.Find_iAtEL(Solver.RES.EL, SoilColumn.WallTopActive)
        iTop = Math.Max(iTop, BinaryResources.GetInt(1))
        ' Math.Max keeps the higher elevation, so the range stops at whichever of the excavation
        ' level or the wall bottom is reached first.
        Dim iBottom As Integer = WallDesign.Find_iAtEL(Solver.RES.EL, Math.Max(SoilColumn.GetExcavationLevel(), SoilColumn.WallBottomActive))
        ' Clamping to iTop keeps the range from being reversed, even when the bottom elevation
        ' lies above the wall top.
        iBottom = Math.Max(iBottom, iTop)
        Return SlopeStability.WaterForceOnWallSide(Solver, Step1, iTop, iBottom, BinaryResources.GetInt(1), Step2, BinaryResources.GetInt(1), BinaryResources.GetDouble(8))
    End Function
    Function FHWA_TotalMaxPressure(ByRef p1 As Double, ByRef IsSaturated As Boolean, ByRef D As Double, ByRef gmmax As Double, ByRef gwms As Double, ByRef Sol As String, ByRef RFHWA As FormulaFormatting.FractionBuilder, ByRef L As ProjectInfoHelper.ProjectInfo2) As Double
        Dim emax As Double = BinaryResources.GetDouble(8)
        Try
            If IsSaturated Then
                ' Double division by zero in VB gives Infinity or NaN rather than throwing, so a
                ' zero denominator is not caught below.
                emax = BinaryResources.GetDouble(11) * p1 / (D + D / BinaryResources.GetDouble(43))
                Sol = "<br/> $p_c'$=" & Math.Round(p1, BinaryResources.GetInt(2)) & " $kN/m^2$<br/> $\gamma'_{max}=$" & Math.Round(D, BinaryResources.GetInt(2)) & " $kN/m^3$<br/>$\gamma_w=$" & Math.Round(D, BinaryResources.GetInt(2)) & " $kN/m^3$<br/>$K_{hc}=$" & Math.Round(emax, BinaryResources.GetInt(2)) & L.Grade
                RFHWA.Add_TwoParameterFractionExtended(" $K_{hc}=$", "=", "+", "$\gamma_w$ ", "", "(", "", "", Math.Round(emax, BinaryResources.GetInt(2)), L.Material & "", Math.Round(BinaryResources.GetDouble(11) * p1, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(D + D / BinaryResources.GetDouble(43), BinaryResources.GetInt(2)))
            Else
                emax = BinaryResources.GetDouble(11) * p1 / (BinaryResources.GetDouble(11) * D - BinaryResources.GetDouble(11) * (gmmax + gwms) / BinaryResources.GetDouble(43))
                Sol = "<br/> p_c'=" & Math.Round(p1, BinaryResources.GetInt(2)) & " kN/m^2,<br/> $\gamma'_{max}=$" & Math.Round(D, BinaryResources.GetInt(2)) & " kN/m^3,$\gamma_w=$" & Math.Round(gmmax, BinaryResources.GetInt(2)) & " $kN/m^3$<br/>$\gamma_w=$" & Math.Round(gwms, BinaryResources.GetInt(2)) & " kN/m^3,$\gamma_{sat}=$" & Math.Round(emax, BinaryResources.GetInt(2)) & L.Grade
                RFHWA.Add_TwoParameterFractionExtended(" $K_{hc}=$", "=", "+", "$\gamma_w$ ", "", "(", "", "", Math.Round(emax, BinaryResources.GetInt(2)), L.Material & "", Math.Round(BinaryResources.GetDouble(11) * p1, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(BinaryResources.GetDouble(11) * D - BinaryResources.GetDouble(11) * (gmmax + gwms) / BinaryResources.GetDouble(43), BinaryResources.GetInt(2)))
            End If
        Catch ex As Exception
            ' Any failure, including one inside RFHWA, resets the result to its starting value.
            ' Sol may already have been overwritten by then.
            emax = BinaryResources.GetDouble(8)
        End Try
        Return emax
    End Function
End Module
