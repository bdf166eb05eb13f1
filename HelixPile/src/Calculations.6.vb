Partial Module Calculations

    Partial Public Class Tieback

        Public Const Code13 As Integer = 13

        ''' <summary>
        ''' Returns a total anchorage resistance for Anc over its fixed length Anc.Lfix, built from
        ''' values sampled at points spaced Anc.Lfix / L_num apart. FullLength selects a bond-only
        ''' sum. Otherwise Anc.Type selects either a closed-form pressured value or a
        ''' friction-plus-cohesion sum, and any other Type returns zero. IsPressured, Pressure,
        ''' Dfix, UseDFR_mult, DFRmult, Cmult and TB_Adhesion come from the enclosing class, not
        ''' from parameters. Notes are appended to ana_note, which is ByRef, so they build up across
        ''' calls.
        ''' </summary>
        Public Function Tieback_CAPG(PrjC As Integer, ByRef Anc As SoilReinforcement.Support, ByRef DefaultCase As StageListHelpers.StageSettings, ByRef Soils As FlowBoundaryHelpers.AnalysisOptions, Layering As BoringHelpers.Boring, L_num As Integer, ByRef Cal_method As Integer, ByRef TielayersID As List(Of EarthPressure.SoilLayer2), ByRef BoringSoilP As SoilCodeDefaults.SoilCodeSet, ByRef Section As SummaryTableBuilder.DesignSection, ByRef FullLength As Boolean, ByRef gendb As Boolean, ByRef smp As Boolean, ByRef ana_note As String, ByRef calmethodCNS As CountryLookup.ProjectModel) As Double
            Dim cj As Integer
            ' Every per-point array shares this upper bound. The loops index them up to L_num and
            ' read index cj - GetInt(0) as the previous point, so L_num and this bound must stay
            ' consistent.
            Dim X(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim Z(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim VerticalPressureSpan(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim FR_Anchor(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim SigmaV_Prime(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim SigmaV_Horizontal(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim TotalLength(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim FH_Anchor(L_num + BinaryResources.GetInt(0) - 1) As Double
            Dim Wn_top As Double
            Dim Wn_bottom As Double
            Dim Final_Adhesion As Double
            Dim Latom As Double
            Dim SoilPrime As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim SoilLP As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            ' Both branches below give FS_Default the same ratio, resource 9 over ProjectInfo.w,
            ' so Cal_method only changes LF. For example, w = 1.5 with a method other than the two
            ' tested codes gives LF = 1.5. Cohesion is divided by FS_Default wherever it enters
            ' the resistance.
            Dim FS_Default As Double = BinaryResources.GetDouble(86)
            Dim LF As Double
            If Cal_method = BinaryResources.GetInt(0) Then
                FS_Default = BinaryResources.GetDouble(9) / Section.ProjectInfo.w
                LF = BinaryResources.GetDouble(235)
            Else
                FS_Default = BinaryResources.GetDouble(9) / Section.ProjectInfo.w
                LF = Section.ProjectInfo.w
                If Cal_method = BinaryResources.GetInt(16) Then
                    LF = LF * BinaryResources.GetDouble(236)
                End If
            End If
            Dim LayerID As Integer
            Dim LayerLP As Integer
            ' The angle is scaled by resources 10 over 90 and then fed straight into Math.Cos and
            ' Math.Sin, which read radians. The same ratio converts each FrictionAngle before
            ' Math.Tan.
            Dim Theta_Local As Double = Anc.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim DFR_Local As Double
            Dim bond_hw As Double
            If Not FullLength Then
                ' VB's And evaluates both operands. This path samples no soil: the result is
                ' Pressure times Lfix times Dfix / ProjectInfo.z times LF, scaled by resource 10.
                If Anc.Type = BinaryResources.GetInt(1) And IsPressured Then
                    Final_Adhesion = BinaryResources.GetDouble(10) * (Dfix / Section.ProjectInfo.z) * Pressure * Anc.Lfix * LF
                    ana_note = ana_note & vbNewLine & "Design Load (FD) =" & Pressure
                ElseIf Anc.Type = 0 Then
                    ' The starting point is where the free length ends: Lfree is stepped back from
                    ' (BaseOffset, Elevation) along the anchor angle.
                    X(BinaryResources.GetInt(1)) = Anc.BaseOffset - Anc.Lfree * Math.Cos(Theta_Local)
                    Z(BinaryResources.GetInt(1)) = Anc.Elevation - Anc.Lfree * Math.Sin(Theta_Local)
                    Wn_top = FlowBoundaryHelpers.Water_EL(PrjC, Soils, X(BinaryResources.GetInt(1)))
                    Wn_bottom = FlowBoundaryHelpers.Water_UatXYZ(PrjC, Soils, DefaultCase, DefaultCase, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), Cal_method, Section.ProjectInfo, Section)
                    ' With gendb set, the equivalent boring at this X is generated before SVE,
                    ' SoilAt_XYZ and LayerAt_XYZ, which receive the same Layering and TielayersID.
                    ' Keep this order.
                    If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(BinaryResources.GetInt(1)), Section, Layering, TielayersID, calmethodCNS)
                    SigmaV_Prime(BinaryResources.GetInt(1)) = SurfaceCalculations.SVE(PrjC, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), Wn_top, Wn_bottom, DefaultCase, Layering, BinaryResources.GetInt(0) <> 0, Cal_method, TielayersID, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0)
                    ' This weight is copied unchanged to every later point, so it acts as a
                    ' constant factor on each point's resistance in the sum.
                    VerticalPressureSpan(BinaryResources.GetInt(1)) = Dfix / Section.ProjectInfo.z
                    ' Segment length: Lfix = 6 and L_num = 3 give 2. An L_num of zero yields an
                    ' infinite or NaN step rather than an exception, because / produces a Double.
                    Latom = Anc.Lfix / L_num
                    SoilLP = UnitConversions.SoilAt_XYZ(PrjC, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                    LayerLP = UnitConversions.LayerAt_XYZ(PrjC, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                    ' Layering.Ko is read only when the layer index is at least resource
                    ' GetInt(1). A lower index skips that lookup and uses a fixed resource value.
                    If LayerLP >= BinaryResources.GetInt(1) Then
                        SigmaV_Horizontal(BinaryResources.GetInt(1)) = SigmaV_Prime(BinaryResources.GetInt(1)) * Layering.Ko(LayerLP)
                    Else
                        SigmaV_Horizontal(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If
                    ' This adds |σv'·cos θ| and twice |σh·sin θ|. For example, σv' = 100, σh = 50,
                    ' cos θ = 0.8 and sin θ = 0.6 give 80 + 30 + 30 = 140, which is then divided
                    ' by resource 11.
                    TotalLength(BinaryResources.GetInt(1)) = (Math.Abs(SigmaV_Prime(BinaryResources.GetInt(1)) * Math.Cos(Theta_Local)) + Math.Abs(SigmaV_Horizontal(BinaryResources.GetInt(1)) * Math.Sin(Theta_Local)) + Math.Abs(SigmaV_Horizontal(BinaryResources.GetInt(1)) * Math.Sin(Theta_Local))) / BinaryResources.GetDouble(11)
                    ' This first estimate folds cohesion over FS_Default into the friction value,
                    ' with no DFR or adhesion factor. The block below recomputes the same point.
                    FR_Anchor(BinaryResources.GetInt(1)) = TotalLength(BinaryResources.GetInt(1)) * Math.Tan(SoilLP.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) + SoilLP.Cohesion / FS_Default
                    ana_note = ana_note & vbNewLine & "@ Position (Xa0, Ya0) =" & Pressure
                    ' DFR_Local scales only the friction part of each point's resistance. It is
                    ' noted only when it differs from resource 9, the value used with UseDFR_mult
                    ' off.
                    If UseDFR_mult Then
                        DFR_Local = DFRmult
                    Else
                        DFR_Local = BinaryResources.GetDouble(9)
                    End If
                    If DFR_Local <> BinaryResources.GetDouble(9) Then
                        ana_note = ana_note & ", Tributary Length Factor (DFR) = " & Math.Round(DFR_Local, BinaryResources.GetInt(2)) & "; adjust soil overburden in tributary calculation "
                    End If
                    ' cj is set to the starting index, so this block overwrites the starting
                    ' point's values in the form the loop uses: friction scaled by DFR_Local in
                    ' FR_Anchor, and cohesion in FH_Anchor.
                    cj = BinaryResources.GetInt(1)
                    Wn_top = FlowBoundaryHelpers.Water_EL(PrjC, Soils, X(cj))
                    Wn_bottom = FlowBoundaryHelpers.Water_UatXYZ(PrjC, Soils, DefaultCase, DefaultCase, X(cj), Z(cj), BinaryResources.GetDouble(8), Cal_method, Section.ProjectInfo, Section)
                    If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(cj), Section, Layering, TielayersID, calmethodCNS)
                    SigmaV_Prime(cj) = SurfaceCalculations.SVE(PrjC, X(cj), Z(cj), Wn_top, Wn_bottom, DefaultCase, Layering, BinaryResources.GetInt(0) <> 0, Cal_method, TielayersID, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BoringSoilP, BinaryResources.GetInt(0) <> 0)
                    VerticalPressureSpan(cj) = VerticalPressureSpan(BinaryResources.GetInt(1))
                    SoilPrime = UnitConversions.SoilAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                    LayerID = UnitConversions.LayerAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                    If LayerID >= BinaryResources.GetInt(1) Then
                        SigmaV_Horizontal(BinaryResources.GetInt(1)) = SigmaV_Prime(BinaryResources.GetInt(1)) * Layering.Ko(LayerID)
                    Else
                        SigmaV_Horizontal(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If
                    ' bond_hw starts at resource 9. It is replaced by TB_Adhesion of the reduced
                    ' cohesion only when Cohesion exceeds resource 8, then it multiplies Cmult and
                    ' that reduced cohesion.
                    bond_hw = BinaryResources.GetDouble(9)
                    If SoilPrime.Cohesion > BinaryResources.GetDouble(8) Then
                        bond_hw = TB_Adhesion(Me, SoilPrime.Cohesion / FS_Default)
                    End If
                    TotalLength(cj) = (Math.Abs(SigmaV_Prime(cj) * Math.Cos(Theta_Local)) + Math.Abs(SigmaV_Horizontal(cj) * Math.Sin(Theta_Local)) + Math.Abs(SigmaV_Horizontal(cj) * Math.Sin(Theta_Local))) / BinaryResources.GetDouble(11)
                    FR_Anchor(cj) = DFR_Local * TotalLength(cj) * Math.Tan(SoilPrime.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    FH_Anchor(cj) = bond_hw * Cmult * SoilPrime.Cohesion / FS_Default

                    ' Each pass places point cj at Latom·cj down the anchor from the starting
                    ' point. For example, Latom = 2 and cj = 3 shift X by −6·cos θ and Z by −6·sin
                    ' θ. The pass then samples water, stress and soil there.
                    For cj = BinaryResources.GetInt(0) To L_num Step BinaryResources.GetInt(0)
                        X(cj) = X(BinaryResources.GetInt(1)) - Latom * Math.Cos(Theta_Local) * cj
                        Z(cj) = Z(BinaryResources.GetInt(1)) - Latom * Math.Sin(Theta_Local) * cj
                        Wn_top = FlowBoundaryHelpers.Water_EL(PrjC, Soils, X(cj))
                        Wn_bottom = FlowBoundaryHelpers.Water_UatXYZ(PrjC, Soils, DefaultCase, DefaultCase, X(cj), Z(cj), BinaryResources.GetDouble(8), Cal_method, Section.ProjectInfo, Section)
                        If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(cj), Section, Layering, TielayersID, calmethodCNS)
                        SigmaV_Prime(cj) = SurfaceCalculations.SVE(PrjC, X(cj), Z(cj), Wn_top, Wn_bottom, DefaultCase, Layering, BinaryResources.GetInt(0) <> 0, Cal_method, TielayersID, Section, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0)
                        VerticalPressureSpan(cj) = VerticalPressureSpan(BinaryResources.GetInt(1))
                        SoilPrime = UnitConversions.SoilAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                        LayerID = UnitConversions.LayerAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                        If LayerID >= BinaryResources.GetInt(1) Then
                            SigmaV_Horizontal(cj) = SigmaV_Prime(cj) * Layering.Ko(LayerID)
                        Else
                            SigmaV_Horizontal(cj) = BinaryResources.GetDouble(8)
                        End If
                        bond_hw = BinaryResources.GetDouble(9)
                        If SoilPrime.Cohesion > BinaryResources.GetDouble(8) Then
                            bond_hw = TB_Adhesion(Me, SoilPrime.Cohesion / FS_Default)
                        End If
                        TotalLength(cj) = (Math.Abs(SigmaV_Prime(cj) * Math.Cos(Theta_Local)) + Math.Abs(SigmaV_Horizontal(cj) * Math.Sin(Theta_Local)) + Math.Abs(SigmaV_Horizontal(cj) * Math.Sin(Theta_Local))) / BinaryResources.GetDouble(11)
                        FR_Anchor(cj) = DFR_Local * TotalLength(cj) * Math.Tan(SoilPrime.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        FH_Anchor(cj) = bond_hw * Cmult * SoilPrime.Cohesion / FS_Default
                        ' Each segment adds Latom times the two end resistances, each being
                        ' friction plus cohesion weighted by VerticalPressureSpan, scaled by
                        ' resources 10 over 11. The previous point must already be filled in. This
                        ' sum is returned without an LF factor.
                        Final_Adhesion = Final_Adhesion + BinaryResources.GetDouble(10) * Latom * ((FR_Anchor(cj - BinaryResources.GetInt(0)) + FH_Anchor(cj - BinaryResources.GetInt(0))) * VerticalPressureSpan(cj - BinaryResources.GetInt(0)) + (FR_Anchor(cj) + FH_Anchor(cj)) * VerticalPressureSpan(cj)) / BinaryResources.GetDouble(11)
                    Next cj
                End If
            ElseIf FullLength Then
                ' Water and stresses are not sampled here: each point's resistance is the soil's
                ' Bond. The message starts with a comma, so it continues the current ana_note
                ' line.
                ana_note = ana_note & ", Display newly calculated full length anchorage as below."
                X(BinaryResources.GetInt(1)) = Anc.BaseOffset - Anc.Lfree * Math.Cos(Theta_Local)
                Z(BinaryResources.GetInt(1)) = Anc.Elevation - Anc.Lfree * Math.Sin(Theta_Local)
                VerticalPressureSpan(BinaryResources.GetInt(1)) = Dfix / Section.ProjectInfo.z
                Latom = Anc.Lfix / L_num
                If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(BinaryResources.GetInt(1)), Section, Layering, TielayersID, calmethodCNS)
                SoilLP = UnitConversions.SoilAt_XYZ(PrjC, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                LayerLP = UnitConversions.LayerAt_XYZ(PrjC, X(BinaryResources.GetInt(1)), Z(BinaryResources.GetInt(1)), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                ' Bond is used only where the layer index reaches resource GetInt(1). Otherwise a
                ' fixed resource value is used.
                If LayerLP >= BinaryResources.GetInt(1) Then
                    FR_Anchor(BinaryResources.GetInt(1)) = SoilLP.Bond
                Else
                    FR_Anchor(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End If
                ' The starting point is evaluated again under cj with unchanged X and Z, so it
                ' reads the same soil as the block above.
                cj = BinaryResources.GetInt(1)
                VerticalPressureSpan(cj) = VerticalPressureSpan(BinaryResources.GetInt(1))
                If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(cj), Section, Layering, TielayersID, calmethodCNS)
                SoilPrime = UnitConversions.SoilAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                LayerID = UnitConversions.LayerAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                If LayerID >= BinaryResources.GetInt(1) Then
                    FR_Anchor(cj) = SoilPrime.Bond
                Else
                    FR_Anchor(cj) = BinaryResources.GetDouble(8)
                End If
                ' Point placement is the same as in the friction loop. The segment term uses Bond
                ' alone, weighted by VerticalPressureSpan.
                For cj = BinaryResources.GetInt(0) To L_num Step BinaryResources.GetInt(0)
                    X(cj) = X(BinaryResources.GetInt(1)) - Latom * Math.Cos(Theta_Local) * cj
                    Z(cj) = Z(BinaryResources.GetInt(1)) - Latom * Math.Sin(Theta_Local) * cj
                    VerticalPressureSpan(cj) = VerticalPressureSpan(BinaryResources.GetInt(1))
                    If gendb Then Section.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(PrjC, X(cj), Section, Layering, TielayersID, calmethodCNS)
                    SoilPrime = UnitConversions.SoilAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, TielayersID, BoringSoilP, BinaryResources.GetInt(1) <> 0, Section, BinaryResources.GetInt(1) <> 0, smp, BinaryResources.GetInt(1) <> 0)
                    LayerID = UnitConversions.LayerAt_XYZ(PrjC, X(cj), Z(cj), DefaultCase, Layering, Section, BinaryResources.GetInt(1) <> 0)
                    If LayerID >= BinaryResources.GetInt(1) Then
                        FR_Anchor(cj) = SoilPrime.Bond
                    Else
                        FR_Anchor(cj) = BinaryResources.GetDouble(8)
                    End If
                    Final_Adhesion = Final_Adhesion + BinaryResources.GetDouble(10) * Latom * (FR_Anchor(cj - BinaryResources.GetInt(0)) * VerticalPressureSpan(cj - BinaryResources.GetInt(0)) + FR_Anchor(cj) * VerticalPressureSpan(cj)) / BinaryResources.GetDouble(11)
                Next cj

                ' LF scales the whole bond sum once, after all segments are added.
                Final_Adhesion = Final_Adhesion * LF

            End If
            Return Final_Adhesion
        End Function

    End Class

End Module
