Imports System.Math

Partial Module Calculations
    Partial Public Class Tieback
        ''' <summary>
        ''' This overload follows the same three paths as the Tieback_CAPG that takes ana_note, but
        ''' it also stores each point's X, Z, stresses, tf_shaft and D_Shaft in res. isTension
        ''' selects the bond-only path, and UseEX_Boringcoll controls boring generation. Notes are
        ''' appended to owner. It reads the same class members: IsPressured, Pressure, Dfix,
        ''' UseDFR_mult, DFRmult, Cmult and TB_Adhesion.
        ''' </summary>
        Public Function Tieback_CAPG(ByVal i_sch As Integer, ByRef DR_int As SoilReinforcement.Support, ByRef SL As StageListHelpers.StageSettings, ByRef mywater As FlowBoundaryHelpers.AnalysisOptions, ByVal Options As BoringHelpers.Boring, ByVal NumSegments As Integer, ByRef SDCT As Integer, ByRef HU_L As List(Of EarthPressure.SoilLayer2), ByRef DR_mult As SoilCodeDefaults.SoilCodeSet, ByRef Proj As SummaryTableBuilder.DesignSection, ByRef UseEX_Boringcoll As Boolean, ByRef use_user_c As Boolean, ByRef isTension As Boolean, ByRef owner As String, ByRef res As MOD_HelicalPileResults.StressPoint, ByRef Boringcoll As CountryLookup.ProjectModel) As Double
            ' ReDim without Preserve gives each res array a fresh default-filled allocation, so
            ' nothing from an earlier call survives. All arrays share one upper bound, which the
            ' loops index up to NumSegments.
            ReDim res.c(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.X(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.Y(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.Z(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.z(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.Omega(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.NHsectionID(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.HasExternalCasing(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.percentageL(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.Lid(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.PER(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.SHeff(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.SVeff(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.SVtot(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.KhLat(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.KaLat(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.KpLat(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.SVtot(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.fr(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.tf_shaft(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.tf_down(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.dyGlobal(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.tf_shaftForTorque(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.tf_cylinder(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.N60(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.N60_NotDepthCorrected(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.Nspt(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.N10(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.q(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.D_Cylinder(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.D_Shaft(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.D_FINS(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.xWidth(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.yWidth(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.dz_soil(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.uWaveX(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.uWaveY(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.uFlowX(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.uFlowY(NumSegments + BinaryResources.GetInt(0) - 1)
            ReDim res.FRADIAL(NumSegments + BinaryResources.GetInt(0) - 1)
            Dim j As Integer
            ' Pelm holds the per-point weight, which is also copied to res.D_Shaft. FT_iv holds
            ' the per-point cohesion term. Both are local to the call.
            Dim Pelm() As Double = New Double(NumSegments + BinaryResources.GetInt(0) - 1) {}
            Dim FT_iv() As Double = New Double(NumSegments + BinaryResources.GetInt(0) - 1) {}
            Dim Pelm_1 As Double
            Dim soilattip As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim soilatbuall As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim fs_lk As Double = BinaryResources.GetDouble(86)
            Dim fs_c As Double


            ' Both branches give fs_lk the same ratio, resource 9 over ProjectInfo.w. SDCT only
            ' sets fs_c, which scales the pressured result and the tension sum. For example, w = 2
            ' with SDCT other than the two tested codes gives fs_c = 2.
            If SDCT = BinaryResources.GetInt(0) Then
                fs_lk = BinaryResources.GetDouble(9) / Proj.ProjectInfo.w
                fs_c = BinaryResources.GetDouble(235)
            Else
                fs_lk = BinaryResources.GetDouble(9) / Proj.ProjectInfo.w
                fs_c = Proj.ProjectInfo.w
                If SDCT = BinaryResources.GetInt(16) Then
                    fs_c = fs_c * BinaryResources.GetDouble(236)
                End If
            End If

            Dim uzd As Integer
            ' M is the anchor angle scaled by resources Code10 over 90. It is fed to Cos and Sin
            ' from System.Math, which read radians.
            Dim M As Double = DR_int.Angle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
            Dim infl_Force As Double

            ' When isTension is false, Type selects the pressured value or the
            ' friction-and-cohesion sum. Any other Type returns zero and leaves res as allocated.
            If Not isTension Then
                If DR_int.Type = BinaryResources.GetInt(1) And IsPressured = True Then
                    ' No sampling is done here: the result is Pressure times Lfix times Dfix /
                    ' ProjectInfo.z times fs_c, scaled by resource Code10. owner gains a decoded
                    ' note followed by Pressure.
                    infl_Force = BinaryResources.GetDouble(Code10) * (Dfix / Proj.ProjectInfo.z) * Pressure * DR_int.Lfix * fs_c
                    owner = owner & TextDecoder.Decode("", 59244) & Pressure
                ElseIf DR_int.Type = 0 Then

                    ' The starting point is the end of the free length, found by stepping Lfree
                    ' back from (BaseOffset, Elevation) along angle M.
                    res.X(BinaryResources.GetInt(1)) = DR_int.BaseOffset - DR_int.Lfree * Cos(M)
                    res.Z(BinaryResources.GetInt(1)) = DR_int.Elevation - DR_int.Lfree * Sin(M)

                    ' Water values are recomputed at each point and passed to SVE. watu_v is also
                    ' added to the effective value to give res.SVtot.
                    Dim watz_v As Double = FlowBoundaryHelpers.Water_EL(i_sch, mywater, res.X(BinaryResources.GetInt(1)))
                    Dim watu_v As Double = FlowBoundaryHelpers.Water_UatXYZ(i_sch, mywater, SL, SL, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), BinaryResources.GetDouble(8), SDCT, Proj.ProjectInfo, Proj)

                    ' When UseEX_Boringcoll is set, the boring at this X is generated before SVE,
                    ' SoilAt_XYZ and LayerAt_XYZ, which receive the same Options and HU_L.
                    If UseEX_Boringcoll Then
                        Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(BinaryResources.GetInt(1)), Proj, Options, HU_L, Boringcoll)
                    End If

                    res.SVeff(BinaryResources.GetInt(1)) = SurfaceCalculations.SVE(i_sch, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), watz_v, watu_v, SL, Options, BinaryResources.GetInt(0) <> 0, SDCT, HU_L, Proj, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0)
                    res.SVtot(j) = res.SVeff(j) + watu_v
                    ' Every later point copies this weight. Pelm_1 is the segment length: Lfix = 9
                    ' and NumSegments = 3 give 3. NumSegments of zero gives an infinite or NaN
                    ' step rather than an exception.
                    Pelm(BinaryResources.GetInt(1)) = Dfix / Proj.ProjectInfo.z
                    Pelm_1 = DR_int.Lfix / NumSegments

                    soilattip = UnitConversions.SoilAt_XYZ(i_sch, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)
                    uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                    ' Options.Ko is read only when the layer index reaches resource GetInt(1). A
                    ' lower index sets SHeff to a fixed resource value.
                    If uzd >= BinaryResources.GetInt(1) Then
                        res.SHeff(BinaryResources.GetInt(1)) = res.SVeff(BinaryResources.GetInt(1)) * Options.Ko(uzd)
                    Else
                        res.SHeff(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If

                    ' alneg adds |SVeff·cos M| and twice |SHeff·sin M|. For example, SVeff = 100,
                    ' SHeff = 50, cos M = 0.8 and sin M = 0.6 give 80 + 30 + 30 = 140 before
                    ' dividing by resource Code11.
                    Dim alneg As Double = (Abs((res.SVeff(BinaryResources.GetInt(1)) * Cos(M))) + (Abs(res.SHeff(BinaryResources.GetInt(1)) * Sin(M))) + (Abs(res.SHeff(BinaryResources.GetInt(1)) * Sin(M)))) / BinaryResources.GetDouble(Code11)
                    ' This first estimate folds cohesion over fs_lk into tf_shaft with no DFR
                    ' factor. The block after j is set overwrites it.
                    res.tf_shaft(BinaryResources.GetInt(1)) = alneg * Tan(soilattip.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)) + soilattip.Cohesion / fs_lk
                    owner = owner & TextDecoder.Decode("", 61127) & Pressure

                    Dim mult_dfr As Double
                    ' mult_dfr scales only the friction part. owner records it only when it
                    ' differs from resource 9, the value used with UseDFR_mult off.
                    If UseDFR_mult Then
                        mult_dfr = DFRmult
                    Else
                        mult_dfr = BinaryResources.GetDouble(9)
                    End If

                    If mult_dfr <> BinaryResources.GetDouble(9) Then
                        owner = owner & TextDecoder.Decode("", 60152) & Math.Round(mult_dfr, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63075)
                    End If

                    ' j is the starting index, so this block refills that point in the form the
                    ' loop uses: friction times mult_dfr in tf_shaft, and cohesion in FT_iv.
                    j = BinaryResources.GetInt(1)

                    watz_v = FlowBoundaryHelpers.Water_EL(i_sch, mywater, res.X(j))
                    watu_v = FlowBoundaryHelpers.Water_UatXYZ(i_sch, mywater, SL, SL, res.X(j), res.Z(j), BinaryResources.GetDouble(8), SDCT, Proj.ProjectInfo, Proj)

                    If UseEX_Boringcoll Then
                        Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(j), Proj, Options, HU_L, Boringcoll)
                    End If

                    res.SVeff(j) = SurfaceCalculations.SVE(i_sch, res.X(j), res.Z(j), watz_v, watu_v, SL, Options, BinaryResources.GetInt(0) <> 0, SDCT, HU_L, Proj, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, DR_mult, BinaryResources.GetInt(0) <> 0)
                    res.SVtot(j) = res.SVeff(j) + watu_v
                    Pelm(j) = Pelm(BinaryResources.GetInt(1))
                    soilatbuall = UnitConversions.SoilAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)

                    uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                    If uzd >= BinaryResources.GetInt(1) Then
                        res.SHeff(BinaryResources.GetInt(1)) = res.SVeff(BinaryResources.GetInt(1)) * Options.Ko(uzd)
                    Else
                        res.SHeff(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End If

                    ' psai_v starts at resource 9 and becomes TB_Adhesion of the reduced cohesion
                    ' only when Cohesion exceeds resource 8. It then multiplies Cmult and that
                    ' reduced cohesion in FT_iv.
                    Dim psai_v As Double = BinaryResources.GetDouble(9)

                    If soilatbuall.Cohesion > BinaryResources.GetDouble(8) Then
                        psai_v = TB_Adhesion(Me, soilatbuall.Cohesion / fs_lk)
                    End If

                    alneg = (Abs((res.SVeff(j) * Cos(M))) + (Abs(res.SHeff(j) * Sin(M))) + (Abs(res.SHeff(j) * Sin(M)))) / BinaryResources.GetDouble(Code11)
                    res.tf_shaft(j) = mult_dfr * alneg * Tan(soilatbuall.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90))
                    FT_iv(j) = psai_v * Cmult * soilatbuall.Cohesion / fs_lk

                    ' Every point's D_Shaft receives the starting point's Pelm, so the stored
                    ' value is constant along the fixed length.
                    res.D_Shaft(BinaryResources.GetInt(1)) = Pelm(BinaryResources.GetInt(1))

                    ' Each pass moves Pelm_1·j down the anchor from the starting point. For
                    ' example, Pelm_1 = 3 and j = 2 shift X by −6·cos M and Z by −6·sin M. The
                    ' pass then stores the sampled values in res at index j.
                    For j = BinaryResources.GetInt(0) To NumSegments Step BinaryResources.GetInt(0)
                        res.X(j) = res.X(BinaryResources.GetInt(1)) - (Pelm_1) * Cos(M) * j
                        res.Z(j) = res.Z(BinaryResources.GetInt(1)) - (Pelm_1) * Sin(M) * j
                        res.D_Shaft(j) = Pelm(BinaryResources.GetInt(1))

                        watz_v = FlowBoundaryHelpers.Water_EL(i_sch, mywater, res.X(j))
                        watu_v = FlowBoundaryHelpers.Water_UatXYZ(i_sch, mywater, SL, SL, res.X(j), res.Z(j), BinaryResources.GetDouble(8), SDCT, Proj.ProjectInfo, Proj)

                        If UseEX_Boringcoll Then
                            Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(j), Proj, Options, HU_L, Boringcoll)
                        End If

                        res.SVeff(j) = SurfaceCalculations.SVE(i_sch, res.X(j), res.Z(j), watz_v, watu_v, SL, Options, BinaryResources.GetInt(0) <> 0, SDCT, HU_L, Proj, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0)
                        res.SVtot(j) = res.SVeff(j) + watu_v
                        Pelm(j) = Pelm(BinaryResources.GetInt(1))

                        soilattip = UnitConversions.SoilAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)

                        uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                        If uzd >= BinaryResources.GetInt(1) Then
                            res.SHeff(j) = res.SVeff(j) * Options.Ko(uzd)
                        Else
                            res.SHeff(j) = BinaryResources.GetDouble(8)
                        End If

                        psai_v = BinaryResources.GetDouble(9)

                        If soilattip.Cohesion > BinaryResources.GetDouble(8) Then
                            psai_v = TB_Adhesion(Me, soilattip.Cohesion / fs_lk)
                        End If

                        alneg = (Abs((res.SVeff(j) * Cos(M))) + (Abs(res.SHeff(j) * Sin(M))) + (Abs(res.SHeff(j) * Sin(M)))) / BinaryResources.GetDouble(Code11)
                        res.tf_shaft(j) = mult_dfr * alneg * Tan(soilattip.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90))
                        FT_iv(j) = psai_v * Cmult * soilattip.Cohesion / fs_lk
                        ' Each segment adds Pelm_1 times the two end values, each being tf_shaft
                        ' plus FT_iv weighted by Pelm, scaled by Code10 over Code11. The previous
                        ' point must already be filled. No fs_c factor is applied on this path.
                        infl_Force = infl_Force + BinaryResources.GetDouble(Code10) * (Pelm_1) * (((res.tf_shaft(j - BinaryResources.GetInt(0)) + FT_iv(j - BinaryResources.GetInt(0))) * Pelm(j - BinaryResources.GetInt(0))) + ((res.tf_shaft(j) + FT_iv(j)) * Pelm(j))) / BinaryResources.GetDouble(Code11)
                    Next
                End If
            ElseIf isTension Then
                ' In the tension path, water and stresses are not sampled. tf_shaft is the soil
                ' Bond wherever the layer index is valid, and owner gains a decoded note.
                owner = owner & TextDecoder.Decode("", 57746)
                res.X(BinaryResources.GetInt(1)) = DR_int.BaseOffset - DR_int.Lfree * Cos(M)
                res.Z(BinaryResources.GetInt(1)) = DR_int.Elevation - DR_int.Lfree * Sin(M)

                Pelm(BinaryResources.GetInt(1)) = Dfix / Proj.ProjectInfo.z
                Pelm_1 = DR_int.Lfix / NumSegments

                If UseEX_Boringcoll Then
                    Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(BinaryResources.GetInt(1)), Proj, Options, HU_L, Boringcoll)
                End If

                soilattip = UnitConversions.SoilAt_XYZ(i_sch, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)
                uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(BinaryResources.GetInt(1)), res.Z(BinaryResources.GetInt(1)), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                If uzd >= BinaryResources.GetInt(1) Then
                    res.tf_shaft(BinaryResources.GetInt(1)) = soilattip.Bond
                Else
                    res.tf_shaft(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End If

                ' The starting point is evaluated again under j with unchanged X and Z, so it
                ' reads the same soil as the block above.
                j = BinaryResources.GetInt(1)
                Pelm(j) = Pelm(BinaryResources.GetInt(1))
                res.D_Shaft(j) = Pelm(BinaryResources.GetInt(1))

                If UseEX_Boringcoll Then
                    Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(j), Proj, Options, HU_L, Boringcoll)
                End If

                soilatbuall = UnitConversions.SoilAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)
                uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                If uzd >= BinaryResources.GetInt(1) Then
                    res.tf_shaft(j) = soilatbuall.Bond
                Else
                    res.tf_shaft(j) = BinaryResources.GetDouble(8)
                End If


                ' Point placement matches the friction loop. Only X, Z, Pelm, D_Shaft and tf_shaft
                ' are filled, so the stress arrays in res keep their allocated defaults.
                For j = BinaryResources.GetInt(0) To NumSegments Step BinaryResources.GetInt(0)
                    res.X(j) = res.X(BinaryResources.GetInt(1)) - (Pelm_1) * Cos(M) * j
                    res.Z(j) = res.Z(BinaryResources.GetInt(1)) - (Pelm_1) * Sin(M) * j
                    Pelm(j) = Pelm(BinaryResources.GetInt(1))
                    res.D_Shaft(j) = Pelm(BinaryResources.GetInt(1))

                    If UseEX_Boringcoll Then
                        Proj.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(i_sch, res.X(j), Proj, Options, HU_L, Boringcoll)
                    End If

                    soilattip = UnitConversions.SoilAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, HU_L, DR_mult, BinaryResources.GetInt(1) <> 0, Proj, BinaryResources.GetInt(1) <> 0, use_user_c, BinaryResources.GetInt(1) <> 0)
                    uzd = UnitConversions.LayerAt_XYZ(i_sch, res.X(j), res.Z(j), SL, Options, Proj, BinaryResources.GetInt(1) <> 0)
                    If uzd >= BinaryResources.GetInt(1) Then
                        res.tf_shaft(j) = soilattip.Bond
                    Else
                        res.tf_shaft(j) = BinaryResources.GetDouble(8)
                    End If

                    ' This term uses Bond alone, weighted by Pelm. fs_c scales the total once,
                    ' after the loop.
                    infl_Force = infl_Force + BinaryResources.GetDouble(Code10) * (Pelm_1) * ((res.tf_shaft(j - BinaryResources.GetInt(0)) * Pelm(j - BinaryResources.GetInt(0))) + (res.tf_shaft(j) * Pelm(j))) / BinaryResources.GetDouble(Code11)
                Next
                infl_Force = infl_Force * fs_c
            End If

            ' infl_Force starts at zero, so a non-tension Type that matches neither test returns
            ' zero.
            Return infl_Force


        End Function


    End Class

End Module
