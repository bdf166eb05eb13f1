Partial Module SoilReinforcement

    Partial Public Class StrutChecker

        ''' <summary>
        ''' Resolves the structural and geotechnical capacities of one tieback-type support at stage
        ''' k and appends a readable calculation trace to Combo_TAG_INFO_Main. Structural capacity
        ''' comes from the slot data in iTbk. Geotechnical capacity comes from CapGeo with a PultGEO
        ''' already stored on the support, or from user slot values. The governing Pall and Pult are
        ''' the smaller of the two before Perform_SupportStressChecks runs. Q_SkinSoil, IS1 and
        ''' PsoilSTR are ByRef and can be overwritten for the caller.
        ''' </summary>
        Public Sub PerformTiebackChecks(ByRef SliceI As Support,
                                         ByRef i1 As Integer,
                                         ByRef k As Integer,
                                         ByRef DeepExcavation As SummaryTableBuilder.DesignSection,
                                         ByRef Q_SkinSoil As Double,
                                         ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
                                         ByRef UseUserCode As Boolean,
                                         ByRef CapGeo As Double,
                                         ByRef IS1 As Double,
                                         ByRef PsoilSTR As Double,
                                         ByRef RetWall As WallAnalysis.RetainingWall,
                                         ByRef SS As List(Of EarthPressure.SoilLayer2),
                                         ByRef BoringI As BoringHelpers.Boring,
                                         ByRef EnergyStorageFactorLimitCheck As Boolean,
                                         ByRef Combo_TAG_INFO_Main As String,
                                         ByRef Combo_TAG_Main As String,
                                         ByRef ResultSubTAG As String,
                                         ByRef iTbk As CountryLookup.ProjectModel)

            Dim pro = DeepExcavation.ProjectInfo

            ' The header line is added before the Try, so the trace names the support and stage
            ' even if a later step throws.
            Combo_TAG_INFO_Main &= Combo_TAG_Main & " Tieback Compression / Tension Checks for Strut no." & i1 & ",  at Depth (m): " & Math.Round(SliceI.Elevation, 3) & DeepExcavation.ProjectInfo.Panel & " and Stage no.: " & k & vbCrLf

            Try

                ' Helical anchors read slot 0 of iTbk.Slots, while every other support uses its
                ' own Index.
                Dim uBND As Integer = SliceI.Index
                If SliceI.IsHelicalAnchor = True Then uBND = 0

                SliceI.ResultsExist(k) = True

                Dim Afree As Double = iTbk.Slots(uBND).Afree
                Dim Pultstr As Double = iTbk.Slots(uBND).YieldStrength
                Dim proInfo = DeepExcavation.ProjectInfo
                ' The geotechnical factor is resolved in order: the slot default, then the stage
                ' user value when Use_UserTiebackGEOFS is set, then a fixed 1.65 when a single
                ' soil code or multiple codes disallow user factors. FSG_STR always describes the
                ' last factor chosen.
                Dim FS_GEO_0 As Double = iTbk.Slots(uBND).GeoSafetyFactor
                Dim FSG_STR As String = " x FSgeo: " & Math.Round(FS_GEO_0, 3)
                If DeepExcavation.Walls(0).Stages(k).Use_UserTiebackGEOFS = True Then
                    FS_GEO_0 = DeepExcavation.Walls(0).Stages(k).FS_TiebackGEO
                    FSG_STR = " x FSgeoUser: " & Math.Round(FS_GEO_0, 3)
                End If

                If DeepExcavation.Walls(0).Stages(k).SoilCode_Use = True Then

                    ' With a soil code, the skin friction factor is taken from the selected code
                    ' case and replaces the incoming Q_SkinSoil, which the caller then sees.
                    Q_SkinSoil = SoilCodeDefaults.Columns(DeepExcavation.Walls(0).Stages(k).SoilCode_Index).Cases(DeepExcavation.Walls(0).Stages(k).SoilCode_Case).F_Qskin
                    FSG_STR = " x Fqskin: " & Math.Round(Q_SkinSoil, 3)

                    If SoilCodeDefaults.Columns(DeepExcavation.Walls(0).Stages(k).SoilCode_Index).Cases(DeepExcavation.Walls(0).Stages(k).SoilCode_Case).AllowFSgeoUSER = False Then
                        FS_GEO_0 = 1.65
                        FSG_STR = " x FSgeo: " & Math.Round(FS_GEO_0, 3) & " x Fqskin: " & Math.Round(Q_SkinSoil, 3)
                    End If
                End If

                If DeepExcavation.Walls(0).Stages(k).UseMultipleCodes = True Then
                    ' Multiple codes test only the first case of CodeSet, and Q_SkinSoil is not
                    ' changed on this path.
                    If CodeSet.Cases(0).AllowFSgeoUSER = False Then
                        FS_GEO_0 = 1.65
                    End If
                    FSG_STR = " x FSgeo: " & Math.Round(FS_GEO_0, 3)
                End If

                ' The ultimate structural load is always the slot's Fmax; only the allowable value
                ' depends on TiebackStrMode.
                SliceI.PultSTR(k) = iTbk.Slots(uBND).Fmax

                Dim MGEM_CASE_1 As String

                ' Mode 0 uses the slot's Fall directly, and mode 1 gets it from TiebackFmax with
                ' the stage's FS_TiebackSTR. Mode 2 does the same as mode 1 but lets a flagged
                ' steel code profile supply the factor. Any other mode leaves PallSTR as it was.
                Select Case DeepExcavation.Walls(0).Stages(k).TiebackStrMode

                    Case 0

                        SliceI.PallSTR(k) = iTbk.Slots(uBND).Fall


                        ' The label divides by TiebackFmax, so it sits in its own Try, and a
                        ' failure there loses only the label, not PallSTR.
                        Try
                            SliceI.StageLabel2(k) = "P_all_STR: Fall x FyFactor / FSstr = " & Math.Round(iTbk.Slots(uBND).Fall /
                                                                                                   iTbk.Slots(uBND).TiebackFmax(DeepExcavation.ProjectInfo, 1.65), 3) & " x FYk = " & Math.Round(SliceI.PallSTR(k), 3) & " (" & DeepExcavation.ProjectInfo.Material
                        Catch exi As Exception

                        End Try

                    Case 1

                        SliceI.PallSTR(k) = iTbk.Slots(uBND).TiebackFmax(DeepExcavation.ProjectInfo, DeepExcavation.Walls(0).Stages(k).FS_TiebackSTR)

                        SliceI.StageLabel2(k) = "P_all_STR: FSstr x As x FyFactor = " &
                                           " " & Math.Round(DeepExcavation.Walls(0).Stages(k).FS_TiebackSTR, 3) &
                                           " x " & Math.Round(iTbk.Slots(uBND).Afree, DeepExcavation.ProjectInfo.Precision + 2) & " x " & Math.Round(iTbk.Slots(uBND).YieldStrength, 3) &
                                            " = " & Math.Round(SliceI.PallSTR(k), 3) & " (" & DeepExcavation.ProjectInfo.Material

                    Case 2


                        Dim FS_TiebackSTR As Double = DeepExcavation.Walls(0).Stages(k).FS_TiebackSTR
                        If SteelCodes.CodeRecords(DeepExcavation.SteelCodeIndex).IsFlagged = True AndAlso SteelCodes.CodeRecords(DeepExcavation.SteelCodeIndex).Profile IsNot Nothing Then
                            ' When the active steel code is flagged and has a profile, the
                            ' profile's alpha replaces the stage factor for this slot.
                            FS_TiebackSTR = SteelCodes.CodeRecords(DeepExcavation.SteelCodeIndex).Profile.ReturnAlphaTieback(iTbk.Slots(uBND), DeepExcavation.ProjectInfo)
                        End If

                        SliceI.PallSTR(k) = iTbk.Slots(uBND).TiebackFmax(DeepExcavation.ProjectInfo, FS_TiebackSTR)

                        SliceI.StageLabel2(k) = "P_all_STR: FSstr x As x FyFactor = " &
                                              " " & Math.Round(FS_TiebackSTR, 3) &
                                              " x " & Math.Round(iTbk.Slots(uBND).Afree, DeepExcavation.ProjectInfo.Precision + 2) & " x " & Math.Round(iTbk.Slots(uBND).YieldStrength, 3) &
                                              " = " & Math.Round(SliceI.PallSTR(k), 3) & " (" & DeepExcavation.ProjectInfo.Material & ",  Alpha = 1.97"

                End Select


                ' Supports in one wall only (no end wall) get the geotechnical check. Supports
                ' running between two different walls go to the fully grouted treatment at jfree.
                ' Any other combination sets neither Pall nor Pult here.
                If SliceI.WallIndex >= 0 And SliceI.WallIndexEnd = -1 Then

                    Combo_TAG_INFO_Main &= Combo_TAG_Main & ResultSubTAG & vbCrLf

                    ' A support tied to a heel block, when footings exist, jumps into the fully
                    ' grouted branch, so its geotechnical capacity equals its structural one.
                    If Not DeepExcavation.FootingList Is Nothing AndAlso (SliceI.IsConnectedToHeelBlock = True And SliceI.HeelBlockConnectionIndex >= 0) Then
                        GoTo jfree
                    End If

                    If Not SliceI.IsHelicalAnchor Then

                        ' Without a user capacity, the stored PultGEO is divided by both factors.
                        ' For example, PultGEO 500, FS_GEO_0 2 and Q_SkinSoil 1.25 give 500 / 2.5
                        ' = 200.
                        If iTbk.Slots(uBND).UserGeoCap = False Then

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & FSG_STR & vbCrLf

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "P_ultGEO: CapGeo x As = " &
                                    Math.Round(CapGeo, 3) & " = " & Math.Round(SliceI.PultGEO(k), 3) & DeepExcavation.ProjectInfo.Material & vbCrLf

                            ' Only a CapGeo different from 1.65 adds the extra P_ult_Check line to
                            ' StageLabel1.
                            If CapGeo <> 1.65 Then
                                MGEM_CASE_1 = "P_ult_Check = " & Math.Round(CapGeo, 3) & " = " & Math.Round(SliceI.PultGEO(k), 3)
                                SliceI.StageLabel1(k) &= vbCrLf & " " & MGEM_CASE_1
                            End If

                            SliceI.PallGEO(k) = SliceI.PultGEO(k) / (FS_GEO_0 * Q_SkinSoil)

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "P_allGEO: P_ultGEO / (FSstr x Fqskin) = " &
                                          Math.Round(SliceI.PultGEO(k), 3) & " / (" & Math.Round(FS_GEO_0, 3) & " x " & Math.Round(Q_SkinSoil, 3) & ") = " & Math.Round(SliceI.PallGEO(k)) &
                                           DeepExcavation.ProjectInfo.Material & vbCrLf

                            ' The reported geotechnical factor is the product of all three
                            ' factors; for example, 2 x 1.1 x 1.25 = 2.75.
                            SliceI.FS_GEO(k) = FS_GEO_0 * CapGeo * Q_SkinSoil

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "FSgeo: FSstr x FSgeoCheck x Fqskin = " &
                                         Math.Round(CapGeo, 3) & " x " & Math.Round(FS_GEO_0, 3) & " x " & Math.Round(Q_SkinSoil, 3) & ") = " & Math.Round(SliceI.FS_GEO(k), 3) & vbCrLf

                            MGEM_CASE_1 = "P_ult = " & Math.Round(SliceI.PultGEO(k), 2) & " (GeoCriteria) / " & Math.Round(FS_GEO_0, 3) & " x " & Math.Round(Q_SkinSoil, 3) & ") = " & Math.Round(SliceI.PallGEO(k), 3) & " (" & DeepExcavation.ProjectInfo.Material

                            SliceI.StageLabel1(k) &= vbCrLf & " " & MGEM_CASE_1

                        Else

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "P_all_GEO: P_all_GEO_Grout_to_Soil from UserGEOCAP..."

                            ' With a user capacity, both the ultimate and allowable slot forces
                            ' are divided by CapGeo, and CapGeo itself becomes FS_GEO. StageLabel1
                            ' is replaced here rather than appended to.
                            SliceI.PultGEO(k) = iTbk.Slots(uBND).FmaxGEO / CapGeo
                            SliceI.PallGEO(k) = iTbk.Slots(uBND).FallGEO / CapGeo

                            SliceI.StageLabel1(k) = "PGEO_ALL = F_ALL_GEO / CapGeo = " & Math.Round(iTbk.Slots(uBND).FallGEO, 3) & " / " & Math.Round(CapGeo, 3) & " = " & Math.Round(SliceI.PallGEO(k), 3) & " (" & DeepExcavation.ProjectInfo.Material

                            SliceI.FS_GEO(k) = CapGeo

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "PGEO_ULT = PGEO_STR / CapGeo = " &
                                      Math.Round(iTbk.Slots(uBND).FmaxGEO, 3) & " / " & Math.Round(CapGeo, 3) & " = " & Math.Round(SliceI.PultGEO(k)) & DeepExcavation.ProjectInfo.Material & vbCrLf

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "PGEO_ALL = PGEO_STR / CapGeo = " &
                                                                       Math.Round(iTbk.Slots(uBND).FallGEO, 3) & " / " & Math.Round(CapGeo, 3) & " = " & Math.Round(SliceI.PallGEO(k)) & DeepExcavation.ProjectInfo.Material & vbCrLf

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "FSgeo: = " & Math.Round(CapGeo, 3) & vbCrLf

                        End If

                    Else
                        ' Helical anchors index ExtraSettings instead, clamped to its last entry
                        ' so that a high Index reads the final record.
                        uBND = Math.Min(SliceI.Index, iTbk.ExtraSettings.GetUpperBound(0))

                        Combo_TAG_INFO_Main &= Combo_TAG_Main & "Assuming helical anchor...See tieback design..."

                        ' Without any soil code, the helical shaft and bearing factors come from
                        ' the stage's general info and overwrite IS1 and PsoilSTR for the caller;
                        ' with a code, the incoming values are only printed.
                        If DeepExcavation.Walls(0).Stages(k).SoilCode_Use = False And DeepExcavation.Walls(0).Stages(k).UseMultipleCodes = False Then

                            IS1 = DeepExcavation.Walls(0).Stages(k).GeneralInfo.FS_HelicalShaft
                            PsoilSTR = DeepExcavation.Walls(0).Stages(k).GeneralInfo.FS_HelicalBearing

                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "Sliding FS = " & Math.Round(IS1, 3) & "  |  Bearing FS = " & Math.Round(PsoilSTR, 3) & vbCrLf

                            If DeepExcavation.Walls(0).Stages(k).Use_UserTiebackGEOFS Then
                                FS_GEO_0 = DeepExcavation.Walls(0).Stages(k).FS_TiebackGEO
                            End If
                        Else
                            Combo_TAG_INFO_Main &= Combo_TAG_Main & "Sliding FS = " & Math.Round(IS1, 3) & "  |  Bearing FS = " & Math.Round(PsoilSTR, 3) & vbCrLf
                        End If

                        ' The helical structural ultimate capacity is the shaft capacity Qshaft,
                        ' replacing the Fmax set earlier.
                        SliceI.PultSTR(k) = iTbk.ExtraSettings(uBND).Qshaft

                        ' A PallGEO above the -999999999 marker forms FS_GEO as PultGEO / PallGEO;
                        ' otherwise FS_GEO takes the bearing factor.
                        If SliceI.PallGEO(k) > -999999999 Then
                            SliceI.FS_GEO(k) = SliceI.PultGEO(k) / SliceI.PallGEO(k)
                        Else
                            SliceI.FS_GEO(k) = PsoilSTR
                        End If

                    End If
                    ' The governing capacities are the lower of structural and geotechnical; for
                    ' example, PallSTR 300 and PallGEO 200 give Pall 200.
                    SliceI.Pall(k) = Math.Min(SliceI.PallSTR(k), SliceI.PallGEO(k))
                    SliceI.Pult(k) = Math.Min(SliceI.PultSTR(k), SliceI.PultGEO(k))

                    Perform_SupportStressChecks(SliceI, k, True, True)

                ElseIf SliceI.WallIndex >= 0 And SliceI.WallIndexEnd >= 0 And SliceI.WallIndexEnd <> SliceI.WallIndex Then

' Both heel-block supports and two-wall supports land here, and both geotechnical capacities are
' set equal to the structural ones, so the structural values govern.
jfree:              ''CONSIDER A FULLY GROUTED SOIL/CASING FOR THIS TYPE OF ANCHOR...

                    SliceI.PallGEO(k) = SliceI.PallSTR(k)
                    SliceI.PultGEO(k) = SliceI.PultSTR(k)

                    SliceI.Pall(k) = Math.Min(SliceI.PallSTR(k), SliceI.PallGEO(k))
                    SliceI.Pult(k) = Math.Min(SliceI.PultSTR(k), SliceI.PultGEO(k))

                    ' The ratio is the absolute axial force over Pall, rounded to three places;
                    ' for example, axial -120 over Pall 300 gives 0.4.
                    SliceI.StressCheck(k) = Math.Abs(Math.Round(SliceI.AxialForces(k) / SliceI.Pall(k), 3))

                    Perform_SupportStressChecks(SliceI, k, True, True)

                End If

                ' MomentsPrimary is set to the same -999999999 marker tested above, for every
                ' support that reaches this point without an exception.
                SliceI.MomentsPrimary(k) = -999999999

            Catch exX As Exception


            End Try

        End Sub


    End Class

End Module
