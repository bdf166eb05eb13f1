' Computes the structural capacity and utilisation of a non-helical pile segment at one stress
' point for one load stage. It uses a steel, timber or concrete check, chosen by the segment's
' section type. The segment is located from the stress point's distance along the pile. The
' stage's axial load and the p-y moments and shears at that point are packed into a beam load, and
' the chosen design routine turns that load into capacities. Capacities and ratios are written
' into the stress point's p-y result entry, and RES.StressCheckSTR for the stage is only ever
' raised, so repeated calls over a stage's stress points leave the governing ratio there.
Partial Module MOD_PileSettlementAnalysis
    Partial Class PileAnalysisCalculator

        ''' <summary>
        ''' MyN selects the load stage and iSTRP the stress point within STRP. Results go into
        ''' STRP.PYpileRES(iSTRP) and RES.StressCheckSTR(MyN). MPLwithConc and MPLwithoutConcrete
        ''' are only read in the concrete branch, indexed by the segment's NonHelicalIndex.
        ''' </summary>
        Sub CalculateStructuralCapacityWithCodesStressPointNH(ByRef MyN As Integer _
                                           , ByRef SP As Helical_Pile _
                                           , ByRef DS As SummaryTableBuilder.DesignSection _
                                           , ByRef H() As Helical_Anchor _
                                           , ByRef MyXL As FormulaFormatting.FractionBuilder _
                                           , ByRef STRP As MOD_HelicalPileResults.StressPoint _
                                           , ByRef iSTRP As Integer _
                                           , ByVal UseMobilizedAxialB As Boolean _
                                           , ByRef RES As HelicalPileResults _
                                           , ByRef MyAxLoads As LoadGroup _
                                           , ByRef OptRecalcMPLS As Boolean _
                                           , ByRef MPLwithConc() As Double _
                                         , ByRef MPLwithoutConcrete() As Double)
            ' calculate the structural capacity at all the stress point. the structural loads are interpolated in the function 
            Dim BeamLoad As BeamLoad = Nothing
            Dim BeamCheck As SteelBeamXml.BeamCheckData = Nothing
            ' The distance along the pile is what picks the segment below, and for tapered
            ' segments it also sets the position inside the segment.
            Dim DistanceFromPileStart = StressPointDistanceFromStart(iSTRP, RES.StressPoints(MyN))
            Dim iLi As Integer
            ' Assigning Nothing to an Integer gives 0, so if no segment contains the distance,
            ' segment 0 and linear index 0 are used.
            Dim iNH As Integer = Nothing
            Dim iLinear = 0
            ' Segments are scanned in order and the first one whose range contains the distance
            ' wins, so on a shared boundary the earlier segment is chosen.
            For iLi = 1 To SP.Li.Count
                If SP.Li(iLi - 1).isWithIn(DistanceFromPileStart) Then
                    iNH = iLi - 1
                    iLinear = SP.Li(iNH).NonHelicalIndex

                    Exit For
                End If
            Next
            If STRP.Z(iSTRP) < -25 Then iSTRP = iSTRP


            Dim AxialLoad = MyAxLoads.AxialPrimary(MyN)

            ' A zero axial load is treated as compression. The sign only changes the report text
            ' and the tension flag passed to PassLoadToBeamLoad.
            If MyAxLoads.AxialPrimary(MyN) >= 0 Then
                MyXL.Add_SimpleText("Pile is in compression for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "comp", Math.Round(AxialLoad, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                ' BeamLoad starts as Nothing and is dereferenced on the next line, so
                ' PassLoadToBeamLoad must leave it set.
                PassLoadToBeamLoad(MyAxLoads, BeamLoad, MyN, False)
                BeamLoad.MomentX = STRP.PYpileRES(iSTRP).MBOT_XX
            Else
                MyXL.Add_SimpleText("Pile is in tension for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "tension", Math.Round(-AxialLoad, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                PassLoadToBeamLoad(MyAxLoads, BeamLoad, MyN, True)
                BeamLoad.MomentX = STRP.PYpileRES(iSTRP).MBOT_XX
            End If
            ' Moments and shears are taken at the bottom end of the p-y element for this stress
            ' point.
            BeamLoad.MomentY = STRP.PYpileRES(iSTRP).MBOT_YY
            BeamLoad.ShearX = STRP.PYpileRES(iSTRP).VBOT_XX
            BeamLoad.ShearY = STRP.PYpileRES(iSTRP).VBOT_YY
            ' With the mobilized option, the axial force from the p-y solution replaces the
            ' stage's primary load. The report lines above still show the primary value.
            If UseMobilizedAxialB Then
                AxialLoad = STRP.PYpileRES(iSTRP).Paxial
                BeamLoad.AxialForce = AxialLoad
            End If

            Dim BeamSteel As SteelBeamXml.SteelBeamSection
            Dim CommentR As String
            ' Section type 3 is checked with the steel beam checker, type 4 with the timber pile
            ' design, and every other type with the concrete section checks.
            If ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).SectionType = 3 Then
                Dim Dbase As Double
                If SP.Li(iNH).IsTampered Then
                    ' For a tapered segment, Dbase is the relative position inside it. For
                    ' example, distance 5 with segment start 3 and length 4 gives 0.5, which
                    ' getSteelSection uses to size the section between the previous section and
                    ' this one.
                    Dbase = (DistanceFromPileStart - SP.Li(iNH).Li) / (SP.Li(iNH).dL)

                    BeamSteel = DirectCast(ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getSteelSection(Dbase, SP.Li(iNH).PreviousSection, True), SteelBeamXml.SteelBeamSection)
                Else
                    BeamSteel = DirectCast(ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getSteelSection(), SteelBeamXml.SteelBeamSection)
                End If
                Dim FS As Double = 1
                ' Loads are factored only when the steel code record is enabled and the stage asks
                ' for the wall factor. Otherwise FS stays 1 and the division of capacities further
                ' down is skipped.
                If SteelCodes.CodeRecords(DS.SteelCodeIndex).IsEnabled And DS.Stages(MyN).UseWallFS Then
                    FS = DS.Stages(MyN).FS_STR_Wall
                    MultiplyBeamLoadsByFactor(BeamLoad, FS)
                    MyXL.Add_SimpleEqual("Multiply loads by load factor LF", "user", Math.Round(FS, 3), " since design code is LRFD")

                End If
                ' BeamCheck is still Nothing here and the steel routines below read from it, so
                ' this call must come first.
                PassBeamCheckOptions(BeamCheck, MyN, DS, RES)

                Dim MyRes As New FormulaFormatting.FractionBuilder
                ' For a rotated section, the global MomentX is projected onto the local axes and
                ' MomentY is overwritten with its sine component. At 90 degrees, MomentX becomes
                ' about 0 and MomentY takes the whole original MomentX.
                If BeamSteel.Rotation <> 0 Then
                    Dim tempmx As Double = BeamLoad.MomentX
                    BeamLoad.MomentX = tempmx * Math.Cos(BeamSteel.Rotation * Math.PI / 180)
                    BeamLoad.MomentY = tempmx * Math.Sin(BeamSteel.Rotation * Math.PI / 180)
                End If
                Dim SteelBeamCalculator As SteelDesignChecks.BeamChecker = New SteelDesignChecks.BeamChecker
                ' Analyze_SteelBeamComb fills BeamCheck, which the capacity fields below read. It
                ' must run before Mall_SteelBeam and before those reads.
                SteelBeamCalculator.Analyze_SteelBeamComb(BeamSteel, BeamLoad, BeamCheck, CommentR, SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo.UnitSystem, 0, False, MyXL, DS.ProjectInfo)
                STRP.PYpileRES(iSTRP).McapXX = SteelBeamCalculator.Mall_SteelBeam(BeamSteel, SteelCodes.CodeRecords(DS.SteelCodeIndex), BeamCheck, BeamLoad.AxialForce, DS.ProjectInfo.UnitSystem, BeamLoad.MomentX, BeamLoad.MomentY, False, 0, MyXL, BeamLoad.ShearX, DS.ProjectInfo, BeamLoad.ShearY)
                STRP.PYpileRES(iSTRP).McapYY = BeamCheck.MaY
                STRP.PYpileRES(iSTRP).VcapXX = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapYY = BeamCheck.VcapYY
                STRP.PYpileRES(iSTRP).VcapTOP = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapBOT = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapTOPYY = BeamCheck.VcapYY
                STRP.PYpileRES(iSTRP).VcapBOTYY = BeamCheck.VcapYY

                ' Local capacities are projected back to the pile axes as the sum of absolute
                ' components. For example, at 30 degrees with MaX 100 and MaY 50, McapXX =
                ' 100·0.866 + 50·0.5 = 111.6 and McapYY = 100·0.5 + 50·0.866 = 93.3. Shear
                ' capacities are combined the same way.
                If BeamSteel.Rotation <> 0 Then
                    STRP.PYpileRES(iSTRP).McapXX = Math.Abs(Math.Abs(BeamCheck.MaX * Math.Cos(BeamSteel.Rotation * Math.PI / 180)) + Math.Abs(BeamCheck.MaY * Math.Sin(BeamSteel.Rotation * Math.PI / 180)))
                    STRP.PYpileRES(iSTRP).VcapBOT = Math.Abs(Math.Abs(BeamCheck.VcapXX * Math.Cos(BeamSteel.Rotation * Math.PI / 180)) + Math.Abs(BeamCheck.VcapYY * Math.Sin(BeamSteel.Rotation * Math.PI / 180)))
                    STRP.PYpileRES(iSTRP).VcapTOP = STRP.PYpileRES(iSTRP).VcapBOT
                    STRP.PYpileRES(iSTRP).McapYY = Math.Abs(Math.Abs(BeamCheck.MaX * Math.Sin(BeamSteel.Rotation * Math.PI / 180)) + Math.Abs(BeamCheck.MaY * Math.Cos(BeamSteel.Rotation * Math.PI / 180)))
                    STRP.PYpileRES(iSTRP).VcapBOTYY = Math.Abs(Math.Abs(BeamCheck.VcapXX * Math.Sin(BeamSteel.Rotation * Math.PI / 180)) + Math.Abs(BeamCheck.VcapYY * Math.Cos(BeamSteel.Rotation * Math.PI / 180)))
                    STRP.PYpileRES(iSTRP).VcapTOPYY = STRP.PYpileRES(iSTRP).VcapBOTYY

                End If

                STRP.PYpileRES(iSTRP).Pcap = BeamCheck.Pa
                ' Capacities are divided by the load factor so the stored values sit on the same
                ' basis as the unfactored p-y forces. For example, FS 1.5 turns a moment capacity
                ' of 300 into 200.
                If FS <> 1 Then
                    STRP.PYpileRES(iSTRP).McapXX *= 1 / FS
                    STRP.PYpileRES(iSTRP).McapYY *= 1 / FS
                    STRP.PYpileRES(iSTRP).Pcap *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapXX *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapYY *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapBOT *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapTOP *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapBOTYY *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapTOPYY *= 1 / FS
                End If

                ' The shear ratio is the larger of the two directional ratios. For example, ShearX
                ' 10 over VcapXX 40 gives 0.25, and ShearY 6 over VcapYY 20 gives 0.3, so 0.3 is
                ' kept. A zero capacity forces the ratio to 100, and a zero VcapYY overwrites the
                ' X ratio as well.
                If STRP.PYpileRES(iSTRP).VcapXX <> 0 Then
                    STRP.PYpileRES(iSTRP).StressCheckV = Math.Abs(BeamLoad.ShearX) / STRP.PYpileRES(iSTRP).VcapXX
                Else
                    STRP.PYpileRES(iSTRP).StressCheckV = 100
                End If
                If STRP.PYpileRES(iSTRP).VcapYY <> 0 Then
                    STRP.PYpileRES(iSTRP).StressCheckV = Math.Max(STRP.PYpileRES(iSTRP).StressCheckV, Math.Abs(BeamLoad.ShearY) / STRP.PYpileRES(iSTRP).VcapYY)
                Else
                    STRP.PYpileRES(iSTRP).StressCheckV = 100
                End If
                ' The combined ratio comes straight from the steel checker. BeamCheck.StressCheckV
                ' and the local shear ratio then also compete for the stage maximum.
                STRP.PYpileRES(iSTRP).StressCheck = BeamCheck.StressCheck
                If BeamCheck.StressCheck > 1 Then BeamCheck.StressCheck = BeamCheck.StressCheck
                ' Only Math.Max is applied, so a lower ratio at this stress point never lowers the
                ' value left by other stress points of the same stage.
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), BeamCheck.StressCheck)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), BeamCheck.StressCheckV)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), STRP.PYpileRES(iSTRP).StressCheckV)




            ElseIf ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).SectionType = 4 Then
                Dim FS As Double = 1
                ' The timber code is selected through DS.ConcCodeUlt. Loads are factored only for
                ' a non-service code with the stage's wall factor enabled.
                If TimberCodes(DS.ConcCodeUlt).IsService = False And DS.Stages(MyN).UseWallFS Then
                    'it is used the WallFactor as a LF
                    FS = DS.Stages(MyN).FS_STR_Wall
                    MultiplyBeamLoadsByFactor(BeamLoad, FS)
                    MyXL.Add_SimpleEqual("Multiply loads by load factor LF", "user", Math.Round(FS, 3), " since design code is LRFD")

                End If
                ' D and the bearing area come from the section, or from the interpolated tapered
                ' section at Dbase, as in the steel branch. Plugging of the tip affects the
                ' bearing area.
                Dim D, Abearing As Single
                If SP.Li(iNH).IsTampered Then
                    Dim Dbase As Double

                    Dbase = (DistanceFromPileStart - SP.Li(iNH).Li) / (SP.Li(iNH).dL)
                    D = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getD(Dbase, SP.Li(iNH).PreviousSection, True)
                    Abearing = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged, Dbase, SP.Li(iNH).PreviousSection, True)
                Else
                    D = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getD()
                    Abearing = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged)
                End If

                PassBeamCheckOptions(BeamCheck, MyN, DS, RES)
                Dim TimberId As Integer = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).TimberId()
                Dim Lunbraced As Single = RES.Lunbraced(MyN)
                Dim TimberDesign As New TimberPileSTRdesign
                ' D is passed twice and Lunbraced twice, the unbraced length being the stage value
                ' from RES.
                TimberDesign.Analyze(D, Abearing, Lunbraced, BeamLoad, BeamCheck, DS.ProjectInfo, ModMain.Timber(TimberId), TimberCodes(DS.ConcCodeUlt), D, 0, Lunbraced, True, False, False, 0, 0)
                ' Moment capacities are stored as magnitudes. A single shear capacity, VcapXX, is
                ' used for both directions and for both ends.
                STRP.PYpileRES(iSTRP).McapXX = Math.Abs(BeamCheck.MaX)
                STRP.PYpileRES(iSTRP).McapYY = Math.Abs(BeamCheck.MaY)
                STRP.PYpileRES(iSTRP).Pcap = BeamCheck.Pa
                STRP.PYpileRES(iSTRP).VcapXX = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapYY = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapTOP = BeamCheck.VcapXX
                STRP.PYpileRES(iSTRP).VcapBOT = BeamCheck.VcapXX
                ' Same rescaling to the unfactored basis as in the steel branch. The YY end-shear
                ' fields are not set in this branch.
                If FS <> 1 Then
                    STRP.PYpileRES(iSTRP).McapXX *= 1 / FS
                    STRP.PYpileRES(iSTRP).McapYY *= 1 / FS
                    STRP.PYpileRES(iSTRP).Pcap *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapXX *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapYY *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapBOT *= 1 / FS
                    STRP.PYpileRES(iSTRP).VcapTOP *= 1 / FS

                End If

                ' For timber, no separate shear ratio is computed; only the checker's combined
                ' ratio feeds the stage maximum.
                STRP.PYpileRES(iSTRP).StressCheck = BeamCheck.StressCheck
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), BeamCheck.StressCheck)

            Else
                Dim FS2 As Double = 1
                ' Here the loads are not multiplied. FS2 is handed to GetChecks and later divides
                ' the shear capacity, so with the option off both use 1.
                If DS.Stages(MyN).UseWallFS Then
                    'it is used the WallFactor as a LF
                    FS2 = DS.Stages(MyN).FS_STR_Wall
                    MyXL.Add_SimpleEqual("Safety factor LF", "user", Math.Round(FS2, 3), " since using concrete design code)")
                End If
                Dim CO() As ConcreteCheckResults = {New ConcreteCheckResults}
                Dim CO_YY() As ConcreteCheckResults = {New ConcreteCheckResults}
                Dim BeamLoadX() As BeamLoad = {New BeamLoad}
                Dim BeamLoadYY() As BeamLoad = {New BeamLoad}
                BeamLoadX(0) = BeamLoad
                ' Unlike the other branches, the shear is the larger magnitude of the element's
                ' top and bottom values, so the result is always non-negative.
                BeamLoadX(0).ShearX = Math.Max(Math.Abs(STRP.PYpileRES(iSTRP).VTOP_XX), Math.Abs(STRP.PYpileRES(iSTRP).VBOT_XX))
                BeamLoadX(0).ShearY = Math.Max(Math.Abs(STRP.PYpileRES(iSTRP).VTOP_YY), Math.Abs(STRP.PYpileRES(iSTRP).VBOT_YY))
                BeamLoadX(0).MomentX = Math.Round(BeamLoadX(0).MomentX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)

                ' CO holds the check about the XX axis. The YY check below reuses the same load
                ' with moments and shears swapped, so the section routine always sees the moment
                ' of interest in MomentX.
                CO = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).GetChecks(BeamLoadX, FS2)
                BeamLoadYY(0) = BeamLoadX(0)
                SwapValues(BeamLoadYY(0).MomentX, BeamLoadYY(0).MomentY)
                SwapValues(BeamLoadYY(0).ShearX, BeamLoadYY(0).ShearY)
                BeamLoadYY(0).MomentX = Math.Round(BeamLoadYY(0).MomentX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                BeamLoadYY(0).MomentY = Math.Round(BeamLoadYY(0).MomentY, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                ' For a Double, comparing to Nothing means comparing to 0, so a zero swapped shear
                ' is replaced by 0.001 before the YY check.
                If BeamLoadYY(0).ShearX = Nothing Then BeamLoadYY(0).ShearX = 0.001
                Dim rebarIsSymmetric As Boolean = False
                Dim DetailedRebar As SectionAnalysis.SectionState
                ' Only detailed sections can be marked symmetric. A detailed section counts as
                ' symmetric when it has no slices and either no rebar list or at most one rebar
                ' entry. Every other section is checked with GetChecksYY.
                If CBool(DirectCast(ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getConcreteSection, ConcreteSection).Type = ConcreteSectionType.DetailedSection) Then
                    DetailedRebar = CType(ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).getDetailedSection, SectionAnalysis.SectionState)
                    If DetailedRebar.Slices.Count = Nothing And DetailedRebar.Rebars Is Nothing Then 'default value are created properties are not symmetric
                        rebarIsSymmetric = True
                    Else
                        If DetailedRebar.Slices.Count = Nothing Then
                            If DetailedRebar.Rebars Is Nothing Then
                                rebarIsSymmetric = True
                            ElseIf DetailedRebar.Rebars.Count <= 1 Then
                                rebarIsSymmetric = True
                            End If
                        End If
                    End If
                End If
                If rebarIsSymmetric Then  'If you use the symmetric option the pile tend to rotate
                    CO_YY = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).GetChecks(BeamLoadYY, FS2)
                Else
                    CO_YY = ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex).GetChecksYY(BeamLoadYY, FS2)
                End If

                ' Each moment capacity is the smaller magnitude of the two values the check
                ' reports as SlendernessRatio and Eccentricity. The axial capacity comes from the
                ' XX check only.
                STRP.PYpileRES(iSTRP).McapXX = Math.Abs(Math.Min(CO(0).SlendernessRatio, CO(0).Eccentricity))
                STRP.PYpileRES(iSTRP).McapYY = Math.Abs(Math.Min(CO_YY(0).SlendernessRatio, CO_YY(0).Eccentricity))
                STRP.PYpileRES(iSTRP).Pcap = Math.Abs(CO(0).Pcap)
                Dim pileMy As New FormulaFormatting.FractionBuilder
                Dim ShearFlag As Boolean

                ' The shear capacity uses the XX load and the MPL entries of this segment's linear
                ' index. OptRecalcMPLS is passed by reference, so the routine may change it for
                ' later calls.
                STRP.PYpileRES(iSTRP).VcapXX = CalcShearCap( _
                                                            ModMain.NonHelicalSections(SP.Li(iNH).NonHelicalIndex), _
                                                            ConcreteCodes(DS.ConcCodeIndex), _
                                                            BeamLoadX(0), _
                                                            pileMy, _
                                                            True, _
                                                            DS.ProjectInfo, _
                                                            OptRecalcMPLS, _
                                                            MPLwithoutConcrete(iLinear), _
                                                            MPLwithConc(iLinear), _
                                                            False, _
                                                        ShearFlag)

                ' One shear capacity, divided by FS2, is copied to both directions and to both the
                ' top and bottom fields.
                STRP.PYpileRES(iSTRP).VcapXX *= 1 / FS2
                STRP.PYpileRES(iSTRP).VcapBOT = STRP.PYpileRES(iSTRP).VcapXX
                STRP.PYpileRES(iSTRP).VcapYY = STRP.PYpileRES(iSTRP).VcapXX
                STRP.PYpileRES(iSTRP).VcapBOTYY = STRP.PYpileRES(iSTRP).VcapYY
                STRP.PYpileRES(iSTRP).VcapTOP = STRP.PYpileRES(iSTRP).VcapBOT
                STRP.PYpileRES(iSTRP).VcapTOPYY = STRP.PYpileRES(iSTRP).VcapBOTYY
                ' Same directional shear ratio as in the steel branch, using the top/bottom
                ' maximum shears. A zero capacity yields 100.
                If STRP.PYpileRES(iSTRP).VcapXX <> 0 Then
                    STRP.PYpileRES(iSTRP).StressCheckV = Math.Abs(BeamLoadX(0).ShearX) / STRP.PYpileRES(iSTRP).VcapXX
                Else
                    STRP.PYpileRES(iSTRP).StressCheckV = 100
                End If
                If STRP.PYpileRES(iSTRP).VcapYY <> 0 Then
                    STRP.PYpileRES(iSTRP).StressCheckV = Math.Max(STRP.PYpileRES(iSTRP).StressCheckV, Math.Abs(BeamLoadX(0).ShearY) / STRP.PYpileRES(iSTRP).VcapYY)
                Else
                    STRP.PYpileRES(iSTRP).StressCheckV = 100
                End If
                ' If both moments round to zero, the axial-dominated ratio is the larger of the
                ' two checks. If only the swapped moment is zero, the XX check alone governs.
                If Math.Round(BeamLoadX(0).MomentX, 1) = 0 And Math.Round(BeamLoadYY(0).MomentX, 0) = 0 Then
                    STRP.PYpileRES(iSTRP).StressCheck = Math.Max(CO(0).StressCheck, CO_YY(0).StressCheck)

                ElseIf Math.Round(BeamLoadYY(0).MomentX, 1) = 0 Then 'M is 0 in the YY direction

                    STRP.PYpileRES(iSTRP).StressCheck = CO(0).StressCheck 'only axial and Mxx

                Else
                    ' With moments in both directions, the two ratios are combined by square root
                    ' of the sum of squares and then kept at least as large as the YY ratio. For
                    ' example, 0.6 and 0.8 give 1.0. When MomentY is zero in this case, whatever
                    ' StressCheck already held is compared with the YY ratio.
                    If BeamLoadX(0).MomentY <> 0 Then
                        STRP.PYpileRES(iSTRP).StressCheck = Math.Sqrt(Math.Pow(CO(0).StressCheck, 2) + Math.Pow(CO_YY(0).StressCheck, 2))
                    End If
                    STRP.PYpileRES(iSTRP).StressCheck = Math.Max(STRP.PYpileRES(iSTRP).StressCheck, CO_YY(0).StressCheck)

                End If
                If CO(0).StressCheck > 1 Then iSTRP = iSTRP
                If Double.IsNaN(CO(0).StressCheck) Then iSTRP = iSTRP

                ' Every ratio the concrete checks report, including their own shear ratios and the
                ' combined values just stored, can raise the stage's governing ratio.
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CO(0).StressCheck)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CO(0).StressCheckV)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CO_YY(0).StressCheck)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CO_YY(0).StressCheckV)



                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), STRP.PYpileRES(iSTRP).StressCheck)
                RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), STRP.PYpileRES(iSTRP).StressCheckV)


                If Double.IsNaN(RES.StressCheckSTR(MyN)) Then iSTRP = iSTRP
                If RES.StressCheckSTR(MyN) > 1 Then iSTRP = iSTRP

            End If

        End Sub


    End Class


End Module
