Partial Module SlabDesign
    ''' <summary>
    ''' Searches bar size and spacing for the least bottom steel that passes an axial-moment
    ''' interaction check at the governing support, and optionally raises the height until a
    ''' candidate passes. On success, bm and the results on SUP(diam) are overwritten and DESIGN_OK
    ''' is returned True. When UnitSystem is 1, the search runs in the project's units. The
    ''' GetInt(3) branch runs the same search on converted copies of the section and all supports.
    ''' </summary>
    Public Function Redesign_Slab(ByRef bm As SectionModule.ConcreteSection, diam As Integer, ByRef SUP As List(Of SoilReinforcement.Support), hmin As Double, hmax As Double, ByRef diams() As SlabDesign.Rebar,
                              low As Double, up As Double, stp As Double, multiH As Boolean, MaxH As Double, Hstp As Double,
                                  un As ProjectInfoHelper.ProjectInfo2, ByRef st As SummaryTableBuilder.DesignSection, ByRef MatMulti() As MaterialRoutines.Material, ByRef Sdesign As CountryLookup.ProjectModel)
        'This is THE FUNCTION TO DESIGN CONCRETE RECTANGULAR SECTIONS 
        Dim Passed_temp_GEO() As Boolean
        Dim Pall(), Astr_Asc, Mu_temp, Mu_res, Pu_temp As Double
        Dim DESIGN_OK As Boolean = False
        ' L0 starts as the free length and is replaced by LuV when a custom unbraced length is
        ' set.
        Dim L0 As Double = SUP(diam).Lfree
        ' This factor scales the axial force, the live load and both interaction terms. It also
        ' divides Pu_temp when results are stored.
        Dim plaxis_eqv_thck As Double = BinaryResources.GetDouble(475)
        Dim numsup As Integer = SUP(diam).IsActive.GetUpperBound(0)
        Dim P_EQU, Pcr(), Vol(), Stress_Min, As_Min As Double
        Dim Temp_Stress_Check_ratio As Double = 0
        Dim temp_bm As New SectionModule.ConcreteSection(0)
        Dim mat_index As Integer
        Dim Rdiams() As SlabDesign.Rebar
        Dim k1 As Integer
        Dim Temp_Stress_Check_ratio1, Dbf As Double
        Dim fctk As Double
        ' The code index of the first design section selects the MaterialCodes entry whose
        ' AllowBending is passed to Mu_RectConc for every candidate.
        mat_index = Sdesign.DesignSections(0).ConcCodeIndex
        Try
            fctk = MatMulti(bm.ConcMatIndex).UnitWeight
            ' Finds the active support with the largest StressCheck; its axial force P_EQU and
            ' index k1 define the governing case. Because the test is strictly greater, ties keep
            ' the earlier support.
            For i1 = 0 To numsup
                If SUP(diam).IsActive(i1) Then
                    If SUP(diam).StressCheck(i1) > Temp_Stress_Check_ratio Then
                        Temp_Stress_Check_ratio = System.Math.Max(Temp_Stress_Check_ratio, SUP(diam).StressCheck(i1))
                        P_EQU = SUP(diam).AxialForces(i1)
                        k1 = i1
                    End If
                End If
            Next
            ' With no active support above 0, the function returns False without touching bm or
            ' SUP.
            If Temp_Stress_Check_ratio <= 0 Then
                Return DESIGN_OK
            End If
            If un.UnitSystem = 1 Then
                If SUP(diam).UseCustomUnbraced Then
                    L0 = SUP(diam).LuV
                End If
                ' The search works on temp_bm, and bm is overwritten only after a passing design
                ' is found.
                bm.Copy(temp_bm)

' The GoTo re-enters here after each height step, so the W_Slab self weight and the design moment
' are recomputed for the new height.
START_DESIGN:
                Astr_Asc = SUP(diam).LiveLoads(k1)

                Temp_Stress_Check_ratio1 = W_Slab(temp_bm, 0, un, fctk)
                Dbf = temp_bm.FlangeWidth / BinaryResources.GetDouble(95)
                ' The design moment is Spacing times (a factored self weight plus the scaled live
                ' load at k1) times L0 squared, over GetDouble(93).
                Mu_temp = SUP(diam).Spacing * (BinaryResources.GetDouble(52) * Temp_Stress_Check_ratio1 + plaxis_eqv_thck * Astr_Asc) * L0 ^ 2 / BinaryResources.GetDouble(93)
                ' proba is declared inside the labelled block, so each restart resets it to -1.
                ' The candidate arrays are then refilled from index 0, and ReDim Preserve trims
                ' them to the new count.
                Dim proba As Integer = -1
                ' Every spacing Hdiam from low to up in steps of stp is paired with every bar in
                ' diams. Each pair becomes one candidate, and its steel area, FlangeWidth/Hdiam
                ' and bar are kept at index proba in the parallel arrays.
                For Hdiam = low To up Step stp
                    For i = 0 To diams.GetUpperBound(0)
                        temp_bm.RSbot(0).Bar = diams(i)
                        temp_bm.RSbot(0).SteelArea = temp_bm.RSbot(0).SteelArea * temp_bm.FlangeWidth / Hdiam
                        temp_bm.RSbot(0).Position2 = temp_bm.FlangeWidth / Hdiam
                        proba = proba + 1
                        ReDim Preserve Pall(proba)
                        ReDim Preserve Passed_temp_GEO(proba)
                        ReDim Preserve Pcr(proba)
                        ReDim Preserve Vol(proba)
                        ReDim Preserve Rdiams(proba)
                        Vol(proba) = temp_bm.RSbot(0).Position2
                        Rdiams(proba) = temp_bm.RSbot(0).Bar

                        ' Candidates outside the minimum or maximum steel are marked failed
                        ' without computing capacity. Newly grown Boolean elements default to
                        ' False.
                        As_Min = Concrete_Amin(0, temp_bm)
                        If temp_bm.RSbot(0).SteelArea < As_Min Then
                            Passed_temp_GEO(proba) = False
                        Else
                            Dim M_EQU_max As Double = Concrete_Asmax_Comp(0, temp_bm)
                            If temp_bm.RSbot(0).SteelArea + temp_bm.RStop(0).SteelArea > M_EQU_max Then
                                Passed_temp_GEO(proba) = False
                            Else
                                Try
                                    ' Only rectangular sections are evaluated; for any other type,
                                    ' Passed_temp_GEO stays False.
                                    If temp_bm.Type = SectionModule.ConcreteSection.TypeRectangular Then
                                        Mu_res = Mu_RectConc(temp_bm, P_EQU * plaxis_eqv_thck, 1, 1, MaterialCodes(mat_index).AllowBending)
                                        Pu_temp = Pu_RectSlab(temp_bm, Mu_temp, P_EQU * plaxis_eqv_thck, Mu_res, 1) / Dbf


                                        ' A candidate passes only when Pu_temp matches the sign
                                        ' sense of P_EQU: non-negative with non-negative, or
                                        ' negative with negative.
                                        If P_EQU >= 0 Then
                                            If Pu_temp >= 0 Then
                                                Passed_temp_GEO(proba) = True
                                            Else
                                                Passed_temp_GEO(proba) = False
                                            End If
                                        Else
                                            If Pu_temp < 0 Then
                                                Passed_temp_GEO(proba) = True
                                            Else
                                                Passed_temp_GEO(proba) = False
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Pu_temp = 0
                                    Passed_temp_GEO(proba) = False
                                End Try
                                Try
                                    ' The interaction ratio is sqrt((P/Pu)² + (M/Mr)²). For
                                    ' example, terms of 0.6 and 0.8 give sqrt(0.36 + 0.64) = 1.0,
                                    ' which passes the selection tolerance. If the calculation
                                    ' throws, the candidate fails with a ratio of 10000.
                                    Temp_Stress_Check_ratio1 = System.Math.Sqrt((P_EQU * plaxis_eqv_thck / Pu_temp) ^ 2 + (plaxis_eqv_thck * Mu_temp / Mu_res) ^ 2)
                                Catch ex As Exception
                                    Passed_temp_GEO(proba) = False
                                    Temp_Stress_Check_ratio1 = 10000
                                End Try
                                Pall(proba) = temp_bm.RSbot(0).SteelArea
                                Pcr(proba) = Temp_Stress_Check_ratio1
                            End If
                        End If
                    Next
                Next
                ' Picks the passing candidate with ratio at most 1.00000001 and the smallest
                ' bottom steel. Stress_Min starts at 5000000, so any smaller area qualifies, and
                ' equal areas keep the first candidate found.
                Stress_Min = 5000000
                For t = 0 To proba
                    If Passed_temp_GEO(t) = True And Pcr(t) <= 1.00000001 Then

                        If Pall(t) < Stress_Min Then
                            temp_bm.RSbot(0).Bar = Rdiams(t)
                            temp_bm.RSbot(0).SteelArea = Pall(t)

                            temp_bm.RSbot(0).Position2 = Vol(t)
                            DESIGN_OK = True
                            Stress_Min = Pall(t)

                        End If
                    End If
                Next

                ' With no passing candidate and multiH set, Height grows by Hstp and the search
                ' restarts until Height reaches MaxH. DESIGN_OK is never reset, so it stays False
                ' until a candidate passes.
                If DESIGN_OK = False And multiH And temp_bm.Height < MaxH Then
                    temp_bm.Height = temp_bm.Height + Hstp
                    GoTo START_DESIGN
                Else
                    If DESIGN_OK Then
                        ' After the design is copied into bm, each active support is rechecked
                        ' with its own live load and axial force. Pall and Pult both take PallSTR
                        ' (Pu_temp over plaxis_eqv_thck), the GEO results are set to 0, and
                        ' StressCheck gets the new ratio.
                        temp_bm.Copy(bm)
                        For i = 0 To numsup
                            If SUP(diam).IsActive(i) Then
                                Temp_Stress_Check_ratio1 = W_Slab(temp_bm, 0, un, fctk)
                                Astr_Asc = SUP(diam).LiveLoads(i)
                                Mu_temp = SUP(diam).Spacing * (BinaryResources.GetDouble(52) * Temp_Stress_Check_ratio1 + plaxis_eqv_thck * Astr_Asc) * L0 ^ 2 / BinaryResources.GetDouble(93)
                                Mu_res = Mu_RectConc(temp_bm, plaxis_eqv_thck * SUP(diam).AxialForces(i), 1, 1, MaterialCodes(mat_index).AllowBending)
                                Pu_temp = Pu_RectSlab(temp_bm, Mu_temp, SUP(diam).AxialForces(i) * plaxis_eqv_thck, Mu_res, 1) / Dbf
                                Temp_Stress_Check_ratio1 = System.Math.Sqrt((SUP(diam).AxialForces(i) * plaxis_eqv_thck / (Pu_temp)) ^ 2 + (plaxis_eqv_thck * Mu_temp / (Mu_res)) ^ 2)
                                SUP(diam).PallSTR(i) = System.Math.Round(Pu_temp / plaxis_eqv_thck, BinaryResources.GetInt(3)) : SUP(diam).PultSTR(i) = System.Math.Round(Pu_temp, BinaryResources.GetInt(3)) : SUP(diam).Pall(i) = SUP(diam).PallSTR(i) : SUP(diam).Pult(i) = SUP(diam).PallSTR(i) : SUP(diam).PallGEO(i) = 0 : SUP(diam).PultGEO(i) = 0 : SUP(diam).StressCheck(i) = Temp_Stress_Check_ratio1
                            End If
                        Next i
                    End If
                End If
            End If
            ' SUP_imp holds a new Support for each entry of SUP, sized with SUP(0)'s support
            ' count. Hstp and MaxH are divided by GetDouble(627) to match the converted heights.
            If un.UnitSystem = BinaryResources.GetInt(3) Then
                Dim Hstp_imp, MaxH_imp As Double
                Hstp_imp = Hstp / BinaryResources.GetDouble(627)
                MaxH_imp = MaxH / BinaryResources.GetDouble(627)
                Dim REDIM_SIZE As Integer = SUP.Count - 1
                Dim SUP_imp(REDIM_SIZE) As SoilReinforcement.Support
                numsup = SUP(0).IsActive.GetUpperBound(0)
                For i1 = 0 To REDIM_SIZE
                    SUP_imp(i1) = New SoilReinforcement.Support
                    SoilReinforcement.REDIM_Support_Parameters(numsup, SUP_imp(i1))
                Next

                For i1 = 0 To REDIM_SIZE
                    SoilReinforcement.CopySupport(SUP(i1), SUP_imp(i1), 0, 1, 1)
                Next

                ' temp_bm is refilled from bm. It and every SUP_imp entry are then converted with
                ' MaterialTable(0) before the search.
                bm.Copy(temp_bm)
                For i1 = 0 To REDIM_SIZE
                    SummaryTableBuilder.ModifyUnits_Supports(SUP_imp(i1), UnitConversions.MaterialTable(0), 0, st.GetNumberOfStages, 0, 0)
                Next
                temp_bm.ModifyUnits(UnitConversions.MaterialTable(0), 0)


                If SUP_imp(diam).UseCustomUnbraced Then
                    L0 = SUP_imp(diam).LuV
                End If
START_DESIGN_IMP:
                Temp_Stress_Check_ratio1 = W_Slab(temp_bm, 0, un, fctk)
                Dbf = temp_bm.FlangeWidth / BinaryResources.GetDouble(95)
                ' The live load comes from SUP_imp at k1, while P_EQU still holds the axial force
                ' read from SUP in the first scan.
                Astr_Asc = SUP_imp(diam).LiveLoads(k1)
                Mu_temp = SUP_imp(diam).Spacing * (BinaryResources.GetDouble(52) * Temp_Stress_Check_ratio1 + plaxis_eqv_thck * Astr_Asc) * L0 ^ 2 / BinaryResources.GetDouble(93)
                Dim proba As Integer = -1
                For Hdiam = low To up Step stp
                    For i = 0 To diams.GetUpperBound(0)
                        temp_bm.RSbot(0).Bar = diams(i)
                        temp_bm.RSbot(0).SteelArea = temp_bm.RSbot(0).SteelArea * temp_bm.FlangeWidth / Hdiam
                        temp_bm.RSbot(0).Position2 = temp_bm.FlangeWidth / Hdiam
                        proba = proba + 1
                        ReDim Preserve Pall(proba)
                        ReDim Preserve Passed_temp_GEO(proba)
                        ReDim Preserve Pcr(proba)
                        ReDim Preserve Vol(proba)
                        ReDim Preserve Rdiams(proba)
                        Vol(proba) = temp_bm.RSbot(0).Position2
                        Rdiams(proba) = temp_bm.RSbot(0).Bar

                        As_Min = Concrete_Amin(0, temp_bm)
                        If temp_bm.RSbot(0).SteelArea < As_Min Then
                            Passed_temp_GEO(proba) = False
                        Else
                            Dim M_EQU_max As Double = Concrete_Asmax_Comp(0, temp_bm)
                            If temp_bm.RSbot(0).SteelArea + temp_bm.RStop(0).SteelArea > M_EQU_max Then
                                Passed_temp_GEO(proba) = False
                            Else

                                Try
                                    If temp_bm.Type = SectionModule.ConcreteSection.TypeRectangular Then
                                        Mu_res = Mu_RectConc(temp_bm, P_EQU * plaxis_eqv_thck, 1, 1, MaterialCodes(mat_index).AllowBending)
                                        Pu_temp = Pu_RectSlab(temp_bm, Mu_temp, P_EQU * plaxis_eqv_thck, Mu_res, 1) / Dbf
                                        If P_EQU >= 0 Then
                                            ' In this pass a Pu_temp of exactly 0 fails when P_EQU
                                            ' is non-negative, whereas the first pass accepts it.
                                            If Pu_temp > 0 Then
                                                Passed_temp_GEO(proba) = True
                                            Else
                                                Passed_temp_GEO(proba) = False
                                            End If
                                        Else
                                            If Pu_temp < 0 Then
                                                Passed_temp_GEO(proba) = True
                                            Else
                                                Passed_temp_GEO(proba) = False
                                            End If
                                        End If

                                    End If
                                Catch ex As Exception
                                    Pu_temp = 0
                                    Passed_temp_GEO(proba) = False
                                End Try
                                Try
                                    Temp_Stress_Check_ratio1 = System.Math.Sqrt((P_EQU * plaxis_eqv_thck / Pu_temp) ^ 2 + (plaxis_eqv_thck * Mu_temp / Mu_res) ^ 2)
                                Catch ex As Exception
                                    Passed_temp_GEO(proba) = False
                                    Temp_Stress_Check_ratio1 = 10000
                                End Try
                                Pall(proba) = temp_bm.RSbot(0).SteelArea
                                Pcr(proba) = Temp_Stress_Check_ratio1

                            End If
                        End If
                    Next
                Next
                Stress_Min = 5000000
                For t = 0 To proba
                    If Passed_temp_GEO(t) = True And Pcr(t) <= 1.00000001 Then

                        If Pall(t) < Stress_Min Then
                            temp_bm.RSbot(0).Bar = Rdiams(t)
                            temp_bm.RSbot(0).SteelArea = Pall(t)

                            temp_bm.RSbot(0).Position2 = Vol(t)
                            DESIGN_OK = True
                            Stress_Min = Pall(t)

                        End If
                    End If
                Next

                ' This applies the same height restart rule as the first pass, compared against
                ' the converted limit MaxH_imp.
                If DESIGN_OK = False And multiH And temp_bm.Height < MaxH_imp Then
                    temp_bm.Height = temp_bm.Height + Hstp_imp
                    GoTo START_DESIGN_IMP
                Else
                    ' The recheck writes its results on SUP_imp(diam), which replaces SUP(diam)
                    ' below.
                    If DESIGN_OK Then
                        For i = 0 To numsup
                            If SUP_imp(diam).IsActive(i) Then
                                Temp_Stress_Check_ratio1 = W_Slab(temp_bm, 0, un, fctk)
                                Astr_Asc = SUP_imp(diam).LiveLoads(i)
                                Mu_temp = SUP_imp(diam).Spacing * (BinaryResources.GetDouble(52) * Temp_Stress_Check_ratio1 + plaxis_eqv_thck * Astr_Asc) * L0 ^ 2 / BinaryResources.GetDouble(93)
                                Mu_res = Mu_RectConc(temp_bm, plaxis_eqv_thck * SUP_imp(diam).AxialForces(i), 1, 1, MaterialCodes(mat_index).AllowBending)
                                Pu_temp = Pu_RectSlab(temp_bm, Mu_temp, SUP_imp(diam).AxialForces(i) * plaxis_eqv_thck, Mu_res, 1) / Dbf
                                Temp_Stress_Check_ratio1 = System.Math.Sqrt((SUP_imp(diam).AxialForces(i) * plaxis_eqv_thck / (Pu_temp)) ^ 2 + (plaxis_eqv_thck * Mu_temp / (Mu_res)) ^ 2)
                                SUP_imp(diam).PallSTR(i) = System.Math.Round(Pu_temp / plaxis_eqv_thck, BinaryResources.GetInt(3)) : SUP_imp(diam).PultSTR(i) = System.Math.Round(Pu_temp, BinaryResources.GetInt(3)) : SUP_imp(diam).Pall(i) = SUP_imp(diam).PallSTR(i) : SUP_imp(diam).Pult(i) = SUP_imp(diam).PallSTR(i) : SUP_imp(diam).PallGEO(i) = 0 : SUP_imp(diam).PultGEO(i) = 0 : SUP_imp(diam).StressCheck(i) = Temp_Stress_Check_ratio1
                            End If
                        Next i
                    End If
                End If

                Try
                    ' The section and supports are converted back with MaterialTable(1). A failure
                    ' here shows a message box tagged 62167, and the copy-back still runs.
                    temp_bm.ModifyUnits(UnitConversions.MaterialTable(1), 0)
                    REDIM_SIZE = SUP_imp.GetUpperBound(0)
                    For i1 = 0 To REDIM_SIZE
                        SummaryTableBuilder.ModifyUnits_Supports(SUP_imp(i1), UnitConversions.MaterialTable(1), 1, st.GetNumberOfStages, 0, 0)

                    Next

                Catch ex As Exception
                    MsgBox(ex.ToString, , UnitConversions.AppTitle & " 62167")
                End Try
                ' temp_bm and every SUP_imp entry replace bm and SUP whether or not DESIGN_OK is
                ' True. A failed search therefore still leaves bm holding the state of the last
                ' search step.
                Try
                    'copy modified sections to bm
                    temp_bm.Copy(bm)
                    'copy modified supports to SUP
                    For i = 0 To REDIM_SIZE
                        ' Each SUP entry becomes the SUP_imp object itself.
                        SUP(i) = SUP_imp(i)
                    Next i
                Catch ex1 As Exception
                    MsgBox(ex1.ToString, , UnitConversions.AppTitle & " 58340")
                End Try

            End If
        Catch ex As Exception
            ' Any other exception shows a message box, and the function returns DESIGN_OK as it
            ' stood at that point.
            MsgBox(ex.ToString, , UnitConversions.AppTitle)
        End Try
        Return DESIGN_OK
    End Function

End Module
