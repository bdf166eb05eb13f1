' Builds a two-column table of the analysis assumptions for one design stage and one pile: labels
' in the first column, values in the second. The method runs in two passes. First it counts an
' upper bound of rows from the same class settings, stage data and pile flags that later gate each
' row. Then it sizes the array and fills rows in a fixed order, advancing a shared row index. It
' hands the array and index to helper routines for the pile-section, EC7 and risk parts. The
' counting and writing conditions must stay in step, or writes can run past the array's upper
' bound.
Imports HelixPile.MOD_PileClass

Partial Module MOD_HelicalPileAnalysisSettings

    Partial Public Class Helical_Analysis_Settings

        ''' <summary>
        ''' S is passed ByRef and re-dimensioned below, so the caller gets a new array rather than
        ''' its old one. In S, index 0 of the first dimension holds the label and index 1 holds the
        ''' value. MyN selects the stage in DS.Stages and the entry in the pile's load arrays; MyPil
        ''' supplies the pile record and its loads.
        ''' </summary>
        Public Sub Generate_AssumptionsQuickTable(ByRef S As String(,), ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As System.Drawing.Font, ByRef MyPil As MOD_PileClass.Pile)


            Dim MyBrush As Drawing.SolidBrush = New Drawing.SolidBrush(Drawing.Color.Black)
            Dim MyS As String
            Dim MyPT As String
            Dim Ksport, KUP As Integer
            Dim L As Integer
            Dim drainstate As String
            Dim Risk_method As Boolean
            Dim ConsUplToRisk As Boolean
            Dim UseEC7code As Boolean
            Dim UseLateral As Boolean

            ' L starts at -1 so that the first "L += 1" writes row 0. After each block, L is the
            ' index of the last filled row, and that is the value the helper routines receive.
            L = -1
            Ksport = -1
            UseLateral = False

            ' KUP becomes the highest row index the array will allow. The increments below follow
            ' the conditions that gate the rows written later, so a new conditional row needs a
            ' matching increment here.
            KUP = 8


            ' Covers the three earthquake acceleration rows (Ax, Ay, Az) written when EQ_Use is
            ' on.
            If DS.Stages(MyN).EQ_Use = True Then KUP += 3
            ' Without soil bonds, two rows are written later ("delta on steel" and "delta on
            ' grout"). With soil bonds, a single "Shaft method" row is written, hence 2 versus 1.
            If IncludeShaftFriction = True Then
                If UseSoilBonds = False Then
                    KUP += 2
                Else
                    KUP += 1
                End If
            End If
            If UseLimitingEffectiveStress = True Then KUP += 1
            If SoilFrictionFromSPT > 0 Then KUP += 1
            If Soil_EstimateSu_FromSPT = True Then KUP += 1
            ' Tests the class-level PerformSettlementAnalysis, not the stage's GeneralInfo flag;
            ' the "Soil elasticity" row further down uses the same test, so the two agree.
            If Soil_EstimateE_FromSPT = True And PerformSettlementAnalysis = True Then KUP += 1
            If PileTestingMethod > 1 Then KUP += 1
            ' Counts the "CPT side" row only when a CPT index is set and the CPT record list
            ' exists, the same pair of tests used where that row is written.
            If DS.CPTindex >= 0 Then
                If MOD_3D_Project.Project3D.CptRecords Is Nothing = False Then KUP += 1

            End If

            ' Risk_method becomes True here only when the stage does not use soil codes and its
            ' RiskMethod is positive. EC7 factors can also set it below. While it stays False, the
            ' plain "FS bearing" and "FS shaft" rows are written.
            Risk_method = False
            If DS.Stages(MyN).SoilCode_Use = False Then
                If DS.Stages(MyN).GeneralInfo.RiskSettings.RiskMethod > 0 Then Risk_method = True
            End If
            ' ConsUplToRisk ignores SoilCode_Use: any positive stage RiskMethod, or soil codes
            ' that report risk use, turns it on. It gates the three risk rows and the final
            ' EmbedTable call.
            ConsUplToRisk = False
            If DS.Stages(MyN).GeneralInfo.RiskSettings.RiskMethod > 0 Then ConsUplToRisk = True

            If DS.Stages(MyN).SoilCodesUseRisk(DS) = True Then ConsUplToRisk = True

            UseEC7code = UsesEC7pileRfactors(MyN, DS, MyPil.MyPile.PileInstallMethod, Me)

            ' Risk takes precedence over EC7: when ConsUplToRisk is on, EC7 is switched off even
            ' if UsesEC7pileRfactors returned True, so Set_FS_Shaft is never called for a risk
            ' stage.
            If ConsUplToRisk = True Then UseEC7code = False
            ' With EC7 factors, Risk_method is forced True so the plain FS rows are skipped. The
            ' four rows counted here have no direct write in this method, which leaves them for
            ' Set_FS_Shaft; that routine receives S and L.
            If UseEC7code = True Then
                Risk_method = True
                KUP += 4
            End If
            If Risk_method = False Then KUP += 2
            ' Of the 3 + 10 rows counted for risk, three are written directly below (risk method,
            ' ARR, geotechnical phi). The rest are counted ahead of RiskSettings.EmbedTable, which
            ' receives S and L last.
            If ConsUplToRisk = True Then KUP += 3
            If ConsUplToRisk = True Then KUP += 10
            If DS.Stages(MyN).WaterData.Mode = 4 Then KUP += 1
            If DS.Stages(MyN).GeneralInfo.PileSTRcode >= 0 Then KUP += 1

            ' Several helical increments here (grouted shaft, protection, external pipe or RC,
            ' mechanical connection) have no matching row written directly in this method. They
            ' are counted ahead of UpdateSectionInfoHelical, which receives S and L.
            If MyPil.MyPile.IsHelical = True Then
                KUP += 4
                If ExamineDesignLife = True Then
                    KUP += 1
                    If CorrosionApproach = 2 Then KUP += 1
                End If
                If MyPil.MyPile.ShaftIsGrouted = True Then KUP += 1
                If MyPil.MyPile.UseProtection = True Then KUP += 1
                If ModMain.HelicalAnchors(MyPil.MyPile.Index).HasExternalPipe = True Then KUP += 1
                If ModMain.HelicalAnchors(MyPil.MyPile.Index).HasExternalRC = True Then KUP += 1
                If ModMain.HelicalAnchors(MyPil.MyPile.Index).HasMechanicalConnection = True Then KUP += 1
                KUP += 1
                If DS.UseCpt = True Then
                    If TorqueMethod > 0 Then KUP += 1
                Else
                    If TorqueMethodKt_CapacityMode = 1 Then KUP += 1
                End If
            Else
                ' For a non-helical pile, the two rows per Li entry have no direct write here and
                ' are counted ahead of UpateSectionInfoNonHelical. For example, two Li entries
                ' give a net change of -1 + 4 = +3.
                KUP -= 1
                KUP += 2 * MyPil.MyPile.Li.Count

            End If


            If UseMaximumUpliftQultAsPercentageOfSVE = True Then KUP += 1
            KUP += 1
            KUP += 1
            ' Stage 0's depth flag is used regardless of MyN. The "Depth investigation" row below
            ' reads stage 0 in the same way.
            If DS.Stages(0).GeneralInfo.PerformDepthAnalysis = True Then KUP += 1

            ' Mirrors the settlement block further down: one "Pile settlements P-y" row, plus one
            ' for FHWA-99 curves when SettlementAnalysisCurves is positive.
            If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = True Then
                KUP += 1
                If MyPil.MyPile.IsHelical = True Then
                    If MyPil.MyPile.ShaftIsGrouted = True Then
                        If ModMain.HelicalAnchors(MyPil.MyPile.Index).SectionType <> 1 Then KUP += 1
                    End If
                End If
                If DS.Stages(MyN).GeneralInfo.SettlementAnalysisCurves > 0 Then KUP += 1
            End If

            If DS.Stages(MyN).GeneralInfo.DownDragSettings.ANALYSIS_TYPE > 0 Then KUP += 1
            ' A disturbance row is counted only when PileHandler exists as well. This adds one
            ' bearing-reduction row, plus the "PL install E factors" row inside the settlement
            ' block when settlements are on.
            If DS.Stages(MyN).GeneralInfo.ConsiderDisturbanceEffects = True AndAlso Not CodeTables.PileHandler Is Nothing Then
                KUP += 1
                If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = True Then KUP += 1
            End If
            ' Covers the "Base resist x" row and, with settlements on, the "Base stiffness x" row.
            If DS.Stages(MyN).GeneralInfo.ConsiderCustomTipResponse = True Then
                KUP += 1
                If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = True Then KUP += 1
            End If

            ' The "Plug analysis" row exists only for GeneralType 0 piles with install method 2
            ' whose plug condition is 2 (the calculated plug).
            If MyPil.MyPile.GeneralType = 0 And MyPil.MyPile.PileInstallMethod = 2 Then
                If MyPil.MyPile.PileTipPlugCondition = 2 Then KUP += 1
            End If
            KUP += 1


            If UseShaftDisturbanceFactor = True Then KUP += 1
            ' Counts the "Bearing equation" row, which is skipped for BearingCapEquation 2 (SPT)
            ' and 7 (Texas cone).
            If BearingCapEquation <> 2 And BearingCapEquation <> 7 Then KUP += 1

            If IncludePileWeight > 0 Then KUP += 1

            ' Both flags are needed: the two multiplier rows are written only inside the
            ' IncludeShaftFriction block.
            If Use_AdditionalMultipliersOnShaft = True And IncludeShaftFriction = True Then KUP += 2
            If LimitShaftResistanceMode > 0 Then KUP += 1
            If DistrubanceMethodHelical_Clays >= 0 Then KUP += 1

            ' Uses the same guarded lookup as the "Texas Cone skin friction" row. An exception
            ' from a bad index is swallowed, so neither the count nor the row happens, and the two
            ' stay in step.
            If UseTexasDOTcone = True Then
                If DS.SPTindex >= 0 Then
                    Try
                        If MOD_3D_Project.Project3D.SptRecords(DS.SPTindex).IsTexasCone = True Then KUP += 1
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' Mirrors the guarded test for the "DCP (DHP) Method" row: a failing lookup adds
            ' neither a count nor a row.
            If DCP_Method > 0 Then
                If DS.DCP_Index >= 0 Then
                    Try
                        If MOD_3D_Project.Project3D.DCP_Records.Count >= DS.DCP_Index Then KUP += 1
                    Catch ex As Exception

                    End Try

                End If
            End If

            ' UseLateral is decided once here and reused at the end. It covers four fixed lateral
            ' rows (analysis type, head rotation, cyclic loading, section), plus optional p-y
            ' multiplier and lateral load rows.
            If DS.LateralAnalysisToBePerformed = True AndAlso (DS.LateralAnalysisToBePerformed(MyN) = True Or DS.Stages(MyN).GeneralInfo.LateralAssume.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_PushOver) Then
                UseLateral = True
                KUP += 4
                If DS.Stages(MyN).GeneralInfo.LateralAssume.UsePYmultipliers = True Then KUP += 1
                If MyPil.MyLoads.HorizontalXPrimary(MyN) <> 0 Or MyPil.MyLoads.HorizontalXSecondary(MyN) <> 0 Then KUP += 1

            End If

            ' ReDim without Preserve discards any earlier contents, and the bounds give 2 columns
            ' and KUP + 1 rows. Take a non-helical pile with two Li entries, no optional flags, no
            ' risk or EC7, BearingCapEquation 0 and no disturbance method. The count runs 8 + 2
            ' (FS rows) - 1 + 4 + 1 + 1 + 1 + 1 = 17, so rows 0 to 17 exist. Rows left unfilled
            ' stay Nothing.
            ReDim S(1, KUP)

            ' Only non-helical piles get a type row. Install-method codes without a Case keep the
            ' default "General pile".
            If MyPil.MyPile.IsHelical = False Then
                L += 1
                S(0, L) = "Pile type"


                MyS = "General pile"

                Select Case MyPil.MyPile.PileInstallMethod

                    Case = 3
                        MyS = "Caisson"
                    Case = 5
                        MyS = "CFA"
                    Case = 1
                        MyS = "Drilled"
                    Case = 2
                        MyS = "Driven"
                    Case = 4
                        MyS = "Micropile"
                    Case = 6
                        MyS = "Drill-In-Disp."


                End Select

                S(1, L) = MyS

            End If

            If DS.Stages(MyN).WaterData.Mode = 4 Then
                L += 1
                S(0, L) = "Water pressures"
                S(1, L) = "User defined"

            End If

            ' PileSTRcode is used directly as an index into BuildingCodeTables.Standards, so the
            ' row only appears for non-negative codes.
            If DS.Stages(MyN).GeneralInfo.PileSTRcode >= 0 Then
                L += 1
                S(0, L) = "Pile STR code"
                S(1, L) = BuildingCodeTables.Standards(DS.Stages(MyN).GeneralInfo.PileSTRcode).CodeName

            End If

            If DS.Stages(0).GeneralInfo.PerformDepthAnalysis = True Then
                L += 1
                S(0, L) = "Depth investigation"
                ' Shows the maximum depth and the depth step, each rounded to three decimals and
                ' followed by the length unit, separated by "/".
                S(1, L) = "Max " & Math.Round(DS.Stages(0).GeneralInfo.MaxDepth, 3) & MOD_3D_Project.GeneralInfo.UnitL & "/" & Math.Round(DS.Stages(0).GeneralInfo.DeltaDepth, 3) & MOD_3D_Project.GeneralInfo.UnitL

            End If


            ' rM is always shown. The mS exponent and the Aeff percentage are appended only when
            ' the stage value differs from 1, so default settings give a shorter text.
            If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = True Then
                L += 1
                S(0, L) = "Pile settlements P-y"
                S(1, L) = "Soil E, rM= " & Math.Round(DS.Stages(MyN).GeneralInfo.Settlement_Shaft_RM, 3)
                If DS.Stages(MyN).GeneralInfo.Settlement_Shaft_EXP <> 1.0# Then S(1, L) = S(1, L) & ", mS= " & Math.Round(DS.Stages(0).GeneralInfo.Settlement_Shaft_EXP, 3)
                If DS.Stages(MyN).GeneralInfo.Settlement_Aeffect <> 1.0# Then S(1, L) = S(1, L) & ", Aeff= " & Math.Round(DS.Stages(0).GeneralInfo.Settlement_Aeffect, 1) & "%"
                If DS.Stages(MyN).GeneralInfo.ConsiderDisturbanceEffects = True AndAlso Not CodeTables.PileHandler Is Nothing Then
                    L += 1
                    S(0, L) = "PL install E factors"
                    S(1, L) = CodeTables.PileHandler.Return_String_Elastic
                End If

                ' Only SettlementAnalysisCurves = 1 has a description. Other positive values still
                ' produce the labelled row, but with an empty value.
                If DS.Stages(MyN).GeneralInfo.SettlementAnalysisCurves > 0 Then
                    L += 1
                    S(0, L) = "Pile settlements FHWA-99"
                    Select Case DS.Stages(MyN).GeneralInfo.SettlementAnalysisCurves
                        Case = 1
                            S(1, L) = "O'Neil-Reese, Rollins, ADOT"
                    End Select
                End If

            End If


            If DS.Stages(MyN).GeneralInfo.ConsiderCustomTipResponse = True Then
                L += 1
                S(0, L) = "Base resist x"
                ' The rounded Double is stored into the string array through implicit conversion,
                ' so the text follows the current culture's number format.
                S(1, L) = Math.Round(DS.Stages(MyN).GeneralInfo.mTipBaseResistance, 3)

                If DS.Stages(MyN).GeneralInfo.PerformSettlementAnalysis = True Then
                    L += 1
                    S(0, L) = "Base stiffness x"
                    S(1, L) = Math.Round(DS.Stages(MyN).GeneralInfo.mTipElasticResponse, 3)

                End If
            End If

            If DS.Stages(MyN).GeneralInfo.DownDragSettings.ANALYSIS_TYPE > 0 Then
                L += 1
                S(0, L) = "Downdrag Neutral Zone"
                ' ANALYSIS_TYPE 1 describes the neutral zone by its definition: 1 gives a depth, 0
                ' an elevation, and 2 the unified method. ANALYSIS_TYPE 2 is shown directly as the
                ' Fellenius unified method.
                Select Case DS.Stages(MyN).GeneralInfo.DownDragSettings.ANALYSIS_TYPE
                    Case = 1
                        Select Case DS.Stages(MyN).GeneralInfo.DownDragSettings.NeutralZoneDefinition
                            Case = 1
                                S(1, L) = "@Depth= " & Math.Round(DS.Stages(MyN).GeneralInfo.DownDragSettings.Depth, 3) & DS.ProjectInfo.UnitL
                            Case = 0
                                S(1, L) = "@EL= " & Math.Round(DS.Stages(MyN).GeneralInfo.DownDragSettings.NeutralZoneElevation, 3) & DS.ProjectInfo.UnitL
                            Case = 2
                                S(1, L) = "Unified method"

                        End Select
                    Case = 2
                        S(1, L) = "Unified (Fellenius)"

                End Select

            End If

            ' The steel label carries the structural factor "a": the user's FS_TiebackSTR when
            ' Use_UserTiebackSTRFS is on, otherwise MyTB.AllSTR. With LangNumber 1 the whole label
            ' is replaced, so the factor does not appear in that language.
            L += 1
            S(0, L) = "Steel Code:"
            If DS.Stages(MyN).Use_UserTiebackSTRFS = True Then
                S(0, L) = S(0, L) & " a= " & Math.Round(DS.Stages(MyN).FS_TiebackSTR, 3)
            Else
                S(0, L) = S(0, L) & " a= " & Math.Round(DS.Stages(MyN).GeneralInfo.MyTB.AllSTR, 3)
            End If

            If LangNumber = 1 Then S(0, L) = "Codice Acciaio:"
            ' Any exception while reading the steel code record turns the value into "Not found",
            ' or "N/A" for LangNumber 1. This replaces any partial text already written.
            Try
                S(1, L) = SteelCodes.CodeRecords(DS.MySteelCode).Name
                If DS.DoNotPerformStructuralDesign = True Then S(1, L) = S(1, L) & " (NO structural Design)"

            Catch ex As Exception
                S(1, L) = "Not found"
                If LangNumber = 1 Then S(1, L) = "N/A"
            End Try

            ' The wall FS suffix is added only when the code record is enabled or a service code,
            ' and the stage both uses the wall FS and has a value above 1; for example 1.5 gives
            ' "/ FS= 1.5".
            If SteelCodes.CodeRecords(DS.SteelCodeIndex).IsEnabled = True Or SteelCodes.CodeRecords(DS.SteelCodeIndex).IsService = True Then
                If DS.Stages(MyN).FS_STR_Wall > 1 And DS.Stages(MyN).UseWallFS = True Then
                    S(1, L) = S(1, L) & "/ FS= " & Math.Round(DS.Stages(MyN).FS_STR_Wall, 3)
                End If

            End If


            L += 1
            S(0, L) = "Concrete Code:"
            If LangNumber = 1 Then S(0, L) = "Codice CA:"
            ' WallSafetyFactorUsed supplies the factor, and doFS is tested afterwards. The
            ' "/factor" suffix appears only for factors above 1 with doFS True. An exception
            ' anywhere in the block replaces the whole value with "Not found".
            Try
                S(1, L) = ConcreteCodes(DS.ConcCodeIndex).Name
                Dim myFS As Double = 1.0#
                Dim doFS As Boolean = False
                myFS = DS.WallSafetyFactorUsed(MyN, doFS)

                If myFS > 1 And doFS = True Then S(1, L) = S(1, L) & "/" & Math.Round(myFS, 3)
                If DS.DoNotPerformStructuralDesign = True Then S(1, L) = S(1, L) & " (NO Wall Design)"
            Catch ex As Exception
                S(1, L) = "Not found"
            End Try

            ' The timber row is written only for non-helical piles, with the same "a" factor logic
            ' as the steel row. Its FS suffix is skipped when the timber code is a service code.
            If MyPil.MyPile.IsHelical = False Then
                L += 1
                S(0, L) = "Timber Code:"
                If DS.Stages(MyN).Use_UserTiebackSTRFS = True Then
                    S(0, L) = S(0, L) & " a= " & Math.Round(DS.Stages(MyN).FS_TiebackSTR, 3)
                Else
                    S(0, L) = S(0, L) & " a= " & Math.Round(DS.Stages(MyN).GeneralInfo.MyTB.AllSTR, 3)
                End If
                S(1, L) = TimberCodes(DS.ConcCodeUlt).Name
                If TimberCodes(DS.ConcCodeUlt).IsService = False Then
                    If DS.Stages(MyN).FS_STR_Wall > 1 And DS.Stages(MyN).UseWallFS = True Then
                        S(1, L) = S(1, L) & "/ FS= " & Math.Round(DS.Stages(MyN).FS_STR_Wall, 3)
                    End If
                End If
            End If

            If PileTestingMethod > 1 Then
                L += 1
                S(0, L) = "Pile testing"
                ' The testing description and the percentage description are joined with a single
                ' space.
                S(1, L) = ReturnTestingDescribe()
                S(1, L) = S(1, L) & " " & ReturnTestingPercentDescribe()

            End If

            ' Shows the custom unbraced length LuV only when UseCustomUnbraced is on, otherwise
            ' "N/A"; the k factor is always appended. LuV 2.5 with kUnbraced 0.8 gives "2.5
            ' <unit>+, k= 0.8".
            L += 1
            S(0, L) = "Ubraced length"


            If MyPil.MyPile.UseCustomUnbraced = True Then
                S(1, L) = Math.Round(MyPil.MyPile.LuV, 3) & " " & DS.ProjectInfo.UnitL & "+"
            Else
                S(1, L) = "N/A" & " +"
            End If
            S(1, L) = S(1, L) & ", k= " & Math.Round(MyPil.MyPile.kUnbraced, 3)


            L += 1

            ' An UndrainedAnalysis value outside 0 to 2 leaves drainstate unassigned, so the row's
            ' value is Nothing. The code 2 ("Default") has no alternate-language text.
            Select Case DS.Stages(MyN).UndrainedAnalysis

                Case = 0
                    drainstate = "Drained"
                    If LangNumber = 1 Then drainstate = "Drenato"
                Case = 1
                    drainstate = "Undrained"
                    If LangNumber = 1 Then drainstate = "Non drenato"

                Case = 2
                    drainstate = "Default"

            End Select

            S(0, L) = "Drain State Clays"
            If LangNumber = 1 Then S(0, L) = "Cond. Argille"

            S(1, L) = drainstate

            ' Writes the three acceleration rows counted at the start. Each is rounded to three
            ' decimals, and the LangNumber 1 labels replace the default ones.
            If DS.Stages(MyN).EQ_Use = True Then
                L += 1
                S(0, L) = "EQ. Ax (g)="
                If LangNumber = 1 Then S(0, L) = "Sisma Ax(g)="
                S(1, L) = Math.Round(DS.Stages(MyN).EQ_ax, 3)
                L += 1
                S(0, L) = "EQ. Ay (g)="
                If LangNumber = 1 Then S(0, L) = "Sisma Ax(y)="
                S(1, L) = Math.Round(DS.Stages(MyN).EQ_ay, 3)
                L += 1
                S(0, L) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then S(0, L) = "Sisma Az(g) +Su="
                S(1, L) = Math.Round(DS.Stages(MyN).EQ_az, 3)
            End If


            ' With tip resistance included, only GeneralType 0 piles with install method 2 read
            ' the plug condition (0 plugged, 1 unplugged, 2 calculated). All other piles are
            ' labelled "(plugged)". Without tip resistance the value is just "Ignored".
            L += 1
            S(0, L) = "Pile tip resistance"
            If IncludeTipResistance = True Then
                S(1, L) = "Included"

                Select Case MyPil.MyPile.GeneralType
                    Case = 0  'pile type
                        If MyPil.MyPile.PileInstallMethod = 2 Then
                            Select Case MyPil.MyPile.PileTipPlugCondition

                                Case = 0
                                    S(1, L) = S(1, L) & " (plugged)"
                                Case = 1
                                    S(1, L) = S(1, L) & " (unplugged)"
                                Case = 2
                                    S(1, L) = S(1, L) & " (plug calc)"

                            End Select


                        Else
                            S(1, L) = S(1, L) & " (plugged)"
                        End If

                    Case Else
                        S(1, L) = S(1, L) & " (plugged)"
                End Select
            Else
                S(1, L) = "Ignored"
            End If

            If MyPil.MyPile.GeneralType = 0 And MyPil.MyPile.PileInstallMethod = 2 Then
                If MyPil.MyPile.PileTipPlugCondition = 2 Then
                    L += 1
                    S(0, L) = "Plug analysis"
                    ' PlugAnalysisMethod values other than 0 and 1 leave the plug row's value
                    ' empty.
                    Select Case PlugAnalysisMethod
                        Case = 0
                            S(1, L) = "German code 2012"
                        Case = 1
                            S(1, L) = "min(plug,qU.plug)"
                    End Select

                End If


            End If
            L += 1


            S(0, L) = "Bearing factors"
            ' The row index was just advanced and S was freshly re-dimensioned, so S(1, L) is
            ' still empty here. Cases that append to it start from empty text.
            Select Case BearingCapEquation
                Case = 0
                    S(1, L) = "Vesic-1974"
                Case = 1
                    S(1, L) = "Meyerhof/Hansen"
                Case = 2
                    S(1, L) = "SPT: "
                    Try
                        S(1, L) = S(1, L) & MOD_3D_Project.Project3D.SptRecords(DS.SPTindex).Name
                    Catch ex As Exception
                        S(1, L) = S(1, L) & " NO RECORD"

                    End Try
                ' Appends to the empty cell, so the value is just "EC7".
                Case Is = 4
                    S(1, L) = S(1, L) & "EC7"
                ' Texas cone data is used only if the SPT record is flagged IsTexasCone.
                ' Otherwise, or when the lookup throws, " NO RECORD" follows "Texas Cone ".
                ' TXdotMethod picks the method suffix.
                Case Is = 7
                    S(1, L) = "Texas Cone "
                    Try
                        If MOD_3D_Project.Project3D.SptRecords(DS.SPTindex).IsTexasCone = True Then
                            S(1, L) = S(1, L) & MOD_3D_Project.Project3D.SptRecords(DS.SPTindex).Name
                            Select Case TXdotMethod
                                Case = 0
                                    S(1, L) = S(1, L) & " (TXDOT)"
                                Case = 1
                                    S(1, L) = S(1, L) & " (Salman 21)"
                                Case = 2
                                    S(1, L) = S(1, L) & " (Salman 24)"
                            End Select
                        Else
                            S(1, L) = S(1, L) & " NO RECORD"


                        End If
                    Catch ex As Exception
                        S(1, L) = S(1, L) & " NO RECORD"
                    End Try

                ' The DCP record name is read by DS.DCP_Index. Only DCP_Method 1 adds a suffix.
                Case = 9

                    S(1, L) = "DCP "
                    S(1, L) = S(1, L) & MOD_3D_Project.Project3D.DCP_Records(DS.DCP_Index).Name

                    Select Case DCP_Method
                        Case = 1
                            S(1, L) = S(1, L) & " (TRM)"
                    End Select


                ' For CPT, the label itself becomes "Bearing factors CPT". The value is the record
                ' name, or " NO RECORD", then ": " and the tip method chosen by CPT_TipMethod.
                Case = 3
                    S(0, L) = S(0, L) & " CPT"
                    Try
                        S(1, L) = S(1, L) & MOD_3D_Project.Project3D.CptRecords(DS.CPTindex).Name
                    Catch ex As Exception
                        S(1, L) = S(1, L) & " NO RECORD"
                    End Try

                    MyPT = " "

                    Select Case CPT_TipMethod
                        Case = 0
                            MyPT = "Est. soil"
                        Case = 1
                            MyPT = "LPC (driven)" 'app.code 170
                        Case = 2
                            MyPT = "FHWA GEC8"
                        Case = 3
                            MyPT = "EC7-2, App. D"  ' sand
                        Case = 4
                            MyPT = "LCPC 1982"
                        Case = 5
                            MyPT = "Elsami-Felenius"
                        Case = 6
                            MyPT = "TRM Ductile piles"
                        Case = 7
                            MyPT = "GER Phale 2012"


                    End Select
                    S(1, L) = S(1, L) & ": " & MyPT

                Case = 6
                    S(1, L) = "Brinch-Hansen"
                Case = 8
                    S(1, L) = "Salman 24 (Qu, RQD, REC, MC)"

                Case 10

                    S(1, L) = "IS 2911 (2010)"

            End Select

            ' Same exclusion as the count at the start: SPT (2) and Texas cone (7) bearing options
            ' get no "Bearing equation" row. BearingCapacityFormulation then selects the formula
            ' text.
            If BearingCapEquation <> 2 And BearingCapEquation <> 7 Then
                L += 1
                S(0, L) = "Bearing equation"
                Select Case BearingCapacityFormulation
                    Case = 0
                        S(1, L) = "General: Nc c' + (Nq-1) s'v + Ng g D"
                    Case = 1
                        S(1, L) = "Helicap: Nc c' + Nq s'v"
                    Case = 2
                        S(1, L) = "Helicap: Nc c' + Nq s'v (when " & GREEK_PHI & ">0)"
                    Case = 3
                        S(1, L) = "FHWA-GEC8, CFA: Nc c' + Nq s'v (for " & GREEK_PHI & ">0)"
                    Case = 4
                        S(1, L) = "FHWA-GEC10, Drilled: Nc c' + Nq s'v (for " & GREEK_PHI & ">0)"
                    Case = 5
                        S(1, L) = "AASHTO Driven: Norlund Method Sands"
                    Case = 6
                        S(1, L) = "User defined from soil types (adv. tab)"
                    Case = 7
                        S(1, L) = "FHWA-99, Drilled: Nc c'+ Nq " & GREEK_Sigma & "'v (" & GREEK_PHI & ">0)"
                    Case = 8
                        S(1, L) = "zCD zCS Nc c' + zQD zQS(Nq-1) s'v + 0.5 Ng g D"

                    Case 10
                        S(1, L) = "IS 2911: Nc c' (or Su) + Nq s'v (when " & GREEK_PHI & ">0)"

                End Select
            End If


            ' The row is gated by DistrubanceMethodHelical_Clays, but its content comes from
            ' MyTB.Adhesion_Mode. It starts as "1", so an adhesion mode without a Case keeps "1".
            If DistrubanceMethodHelical_Clays >= 0 Then
                L += 1
                S(0, L) = "Plate disturbance Su, " & GREEK_ALPHA
                S(1, L) = "1"

                Select Case MyTB.Adhesion_Mode
                    Case = 0
                        ' Mode 0 lists two adhesion factors, each with its cohesion limit rounded
                        ' to the project RoundF and followed by the stress unit.
                        S(1, L) = Math.Round(MyTB.AdhesionAtLimit1, 3) & ", c1<= " & Math.Round(MyTB.Clim1, MOD_3D_Project.Project3D.GeneralInfo.RoundF) &
                        MOD_3D_Project.GeneralInfo.UnitS & ", " & Math.Round(MyTB.AdhesionAtLimit2, 3) & ", c2<= " & Math.Round(MyTB.Clim2, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitS

                    Case = 1
                        S(1, L) = Math.Round(MyTB.AdhesionAtLimit1, 3) & ", c1<= " & Math.Round(MyTB.Cmult, 3)
                    Case = 2
                        ' UnitConvert is indexed by UnitSystem - 1, so UnitConvert(1) is the entry
                        ' for unit system 2. The scaled formula therefore reduces to 56.2 for
                        ' system 2, and systems above 2 convert from that base using the
                        ' SectionModulus ratio. Systems below 2 keep 1.12.
                        Dim muls As Double = 1.12
                        If MOD_3D_Project.GeneralInfo.UnitSystem = 2 Then muls = 56.2
                        If MOD_3D_Project.GeneralInfo.UnitSystem > 2 Then muls = Math.Round(56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).SectionModulus, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                        S(1, L) = muls & MOD_3D_Project.GeneralInfo.UnitS & "/(Su or c')"

                    Case = 3
                        S(1, L) = "FHWA GEC8-CFA Piles"
                    Case = 4
                        S(1, L) = "FHWA GEC10-Drilled Piles"
                    Case = 12
                        S(1, L) = "FHWA 99-O'Neil-Reese Drilled piles"

                    Case = 5
                        S(1, L) = "AASHTO 2012: Driven piles"
                    Case = 8
                        S(1, L) = "Bowles 1997"
                    Case = 10
                        S(1, L) = "Oneil-Reise 1987: Drilled piles"
                    Case = 6
                        S(1, L) = "Randolph-Murphy 1985: Driven piles"
                    Case = 7
                        S(1, L) = "Semple 1984: Driven offshore"
                    Case = 9
                        S(1, L) = "Sladen 1992"
                    Case = 11
                        S(1, L) = "USACE 1991"

                    Case 13

                        S(1, L) = "IS 2911 (2010)"


                End Select


            End If

            If UseMaximumUpliftQultAsPercentageOfSVE = True Then
                L += 1
                S(0, L) = "Max uplift pressure lim"
                ' PercentMaxUpliftSVE is rounded to two decimals and followed by "% " and the
                ' effective vertical stress symbol.
                S(1, L) = Math.Round(PercentMaxUpliftSVE, 2) & "% " & GREEK_Sigma & ".veff"

            End If

            If IncludePileWeight > 0 Then
                L += 1
                S(0, L) = "Pile weight"
                ' IncludePileWeight 1 applies the weight in compression and tension, 2 only in
                ' tension; other positive values leave the value empty.
                Select Case IncludePileWeight
                    Case = 1
                        S(1, L) = "Comp. & Tension"
                    Case = 2
                        S(1, L) = "Tension only"


                End Select
            End If

            ' Uses the same disturbance test as the count at the start (flag on and PileHandler
            ' present). The text comes from PileHandler.Return_String_Bearing.
            If DS.Stages(MyN).GeneralInfo.ConsiderDisturbanceEffects = True AndAlso Not CodeTables.PileHandler Is Nothing Then
                L += 1
                S(0, L) = "Bearing disturb reduce"
                S(1, L) = CodeTables.PileHandler.Return_String_Bearing
            End If

            ' The label depends on the pile type: non-helical piles get "Shaft resistance",
            ' helical piles "Cylinder method", or "Cylinder ignored" when IgnoreCylinderFailure is
            ' set. A Shaft_Friction_Method value without a Case leaves the value empty.
            L += 1
            MyS = "Shaft/Cyl. "
            S(0, L) = "Cylinder method"

            If MyPil.MyPile.IsHelical = False Then
                MyS = "Shaft "
                S(0, L) = "Shaft resistance"
            Else
                If IgnoreCylinderFailure = True Then S(0, L) = "Cylinder ignored"
            End If


            Select Case Shaft_Friction_Method
                Case = 0
                    S(1, L) = "Ko"
                Case = 1
                    S(1, L) = "Mitsch-Clemence"
                Case = 2
                    S(1, L) = "FHWA GEC8-CFA pile (N60)"
                Case = 3
                    S(1, L) = "FHWA GEC10-Drilled pile"
                Case = 4
                    S(1, L) = "AASHTO-Norlund Driven"
                Case = 5  ' 0.55
                    S(1, L) = "FHWA GEC8-CFA Alternate"
                Case = 6
                    S(1, L) = "GEC8- DD piles (sands)"
                Case = 7
                    S(1, L) = "FHWA 99-O'Neil-Reese Drilled"

                Case = 8
                    S(1, L) = "CALTRANS 8th drilled piles"

            End Select

            ' Guarded exactly like the Texas cone count at the start. A missing or non-Texas
            ' record adds no row, and any lookup exception is swallowed.
            If UseTexasDOTcone = True Then
                If DS.SPTindex >= 0 Then
                    Try
                        If MOD_3D_Project.Project3D.SptRecords(DS.SPTindex).IsTexasCone = True Then
                            L += 1
                            S(0, L) = "Texas Cone skin friction"
                            Select Case TXdotMethod
                                Case = 0
                                    S(1, L) = "TXDOT Manual"
                                Case = 1
                                    S(1, L) = "Salman 2021 (Mod. TXDOT)"
                                Case = 2
                                    S(1, L) = "Salman 2024 TCP"
                            End Select
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The gate already requires DCP_Method above 0, so only method 1 yields text; higher
            ' values give a labelled row with an empty value.
            If DCP_Method > 0 Then
                If DS.DCP_Index >= 0 Then
                    Try
                        If MOD_3D_Project.Project3D.DCP_Records.Count >= DS.DCP_Index Then
                            L += 1
                            S(0, L) = "DCP (DHP) Method"
                            Select Case DCP_Method
                                Case = 0
                                    S(1, L) = "Ignore"
                                Case = 1
                                    S(1, L) = "TRM Ductile driven 22"
                            End Select
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

            L += 1
            S(0, L) = "Shaft friction"
            If IncludeShaftFriction = True Then
                S(1, L) = "Included"
            Else
                S(1, L) = "Ignored"
            End If

            ' These rows mirror the shaft friction count at the start: one soil-bond row, or two
            ' delta percentages rounded to two decimals, plus two multiplier rows when additional
            ' multipliers are on.
            If IncludeShaftFriction = True Then
                If UseSoilBonds = True Then
                    L += 1
                    S(0, L) = "Shaft method"
                    S(1, L) = "From soil bonds"
                End If

                If UseSoilBonds = False Then
                    L += 1
                    S(0, L) = "delta on steel"
                    S(1, L) = Math.Round(DFRP, 2) & "%"
                    L += 1
                    S(0, L) = "delta on grout"
                    S(1, L) = Math.Round(DFRC, 2) & "%"
                End If

                If Use_AdditionalMultipliersOnShaft = True Then
                    L += 1
                    S(0, L) = "Mult. on K" & GREEK_PHI
                    S(1, L) = Math.Round(MULT_Shaft_Friction, 3)
                    L += 1
                    S(0, L) = "Mult. on c' or Su"
                    S(1, L) = Math.Round(MULT_Shaft_Cohesion, 3)
                End If

            End If

            ' This reduction row is always written. Mode 0 adds a "c" suffix to the label; modes 1
            ' and 2 reset the label to the same text built at the start of the row; the remaining
            ' modes change only the value. The value starts as "1" for unlisted modes.
            L += 1
            MyPT = "Shaft/Cyl. "
            If MyPil.MyPile.IsHelical = False Then MyPT = "Shaft "

            S(0, L) = MyPT & "Reduce c, " & GREEK_ALPHA
            S(1, L) = "1"
            Select Case MyTB.Adhesion_Mode
                Case = 0
                    S(0, L) = MyPT & "Reduce c, " & GREEK_ALPHA & "c"
                    S(1, L) = Math.Round(MyTB.AdhesionAtLimit1, 3) & ", c1<= " & Math.Round(MyTB.Clim1, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitS & ", " & Math.Round(MyTB.AdhesionAtLimit2, 3) & ", c2<= " & Math.Round(MyTB.Clim2, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitS
                Case = 1
                    S(0, L) = MyPT & "Reduce c, " & GREEK_ALPHA
                    S(1, L) = Math.Round(MyTB.AdhesionAtLimit1, 3) & ", c1<= " & Math.Round(MyTB.Cmult, 3)
                Case = 2
                    S(0, L) = MyPT & "Reduce c, " & GREEK_ALPHA
                    Dim muls As Double = 1.12
                    If MOD_3D_Project.GeneralInfo.UnitSystem = 2 Then muls = 56.2
                    ' Same unit scaling as the plate disturbance row: 56.2 for unit system 2,
                    ' converted by the SectionModulus ratio above it, and 1.12 otherwise.
                    If MOD_3D_Project.GeneralInfo.UnitSystem > 2 Then muls = Math.Round(56.2 * UnitConvert(1).SectionModulus / UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).SectionModulus, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    S(1, L) = muls & MOD_3D_Project.GeneralInfo.UnitS & "/(Su or c')"

                Case = 3
                    S(1, L) = "FHWA GEC8-CFA Piles"
                Case = 4
                    S(1, L) = "FHWA GEC10-Drilled Piles"
                Case = 12
                    S(1, L) = "FHWA 99-O'Neil-Reese Drilled piles"

                Case = 5
                    S(1, L) = "AASHTO 2012: Driven piles"
                Case = 8
                    S(1, L) = "Bowles 1997"
                Case = 10
                    S(1, L) = "Oneil-Reise 1987: Drilled piles"
                Case = 6
                    S(1, L) = "Randolph-Murphy 1985: Driven piles"
                Case = 7
                    S(1, L) = "Semple 1984: Driven offshore"
                Case = 9
                    S(1, L) = "Sladen 1992"
                Case = 11
                    S(1, L) = "USACE 1991"
                Case 13
                    S(1, L) = "IS 2911 (2010)"

            End Select


            If UseShaftDisturbanceFactor = True Then
                L += 1
                S(0, L) = "Add. shaft disturb on c"
                S(1, L) = Math.Round(ShaftDistrurbanceFactor, 3)
            End If

            If UseLimitingEffectiveStress = True Then
                L += 1
                S(0, L) = "Limit vert. stress"
                ' The limit is rounded to the project's RoundF decimals and followed by the stress
                ' unit.
                S(1, L) = Math.Round(LimitSVE, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitS
            End If

            If LimitShaftResistanceMode > 0 Then
                L += 1
                S(0, L) = "Limit shaft res."
                S(1, L) = "N/A"

                ' Only mode 1 has a description; other positive modes keep "N/A".
                Select Case LimitShaftResistanceMode
                    Case = 1
                        S(1, L) = "FHWA 1999 (4 ksf soils)"

                End Select
            End If

            If SoilFrictionFromSPT > 0 Then
                L += 1
                S(0, L) = "Soil friction " & GREEK_PHI & "SPT"
                S(1, L) = "N/A"

                ' SoilFrictionFromSPT values 1 to 5 select the correlation name; others keep
                ' "N/A".
                Select Case SoilFrictionFromSPT
                    Case = 1
                        S(1, L) = "Perko"
                    Case = 2
                        S(1, L) = "triaxial compr. Eq."

                    Case = 3
                        S(1, L) = "Kullhawy 07 (GEC10)"
                    Case = 4
                        S(1, L) = "Peck rec."
                    Case = 5
                        S(1, L) = "PILOT database benchmark"

                End Select

            End If

            If Soil_EstimateSu_FromSPT = True Then
                L += 1
                S(0, L) = "Clays Su"
                S(1, L) = "Estimated from SPT"

            End If

            If Soil_EstimateE_FromSPT = True And PerformSettlementAnalysis = True Then
                L += 1
                S(0, L) = "Soil elasticity"
                S(1, L) = "Estimated from SPT"

            End If
            ' The CPT record name goes into the label. The value holds the side-friction method,
            ' or a single space for a CPT_fsSideMethod without a Case.
            If DS.CPTindex >= 0 Then
                If MOD_3D_Project.Project3D.CptRecords Is Nothing = False Then
                    L += 1
                    S(0, L) = "CPT side: " & MOD_3D_Project.Project3D.CptRecords(DS.CPTindex).Name

                    MyPT = " "

                    Select Case CPT_fsSideMethod
                        Case = 0
                            MyPT = "Est. soil properties"
                        Case = 1
                            MyPT = "fs: LPC (driven)" 'app.code 170
                        Case = 2
                            MyPT = "fs: FHWA GEC8"
                        Case = 3
                            MyPT = "fs: EC7-2, App. D"  ' sand
                        Case = 4
                            MyPT = "fs: LCPC 1982"
                        Case = 5
                            MyPT = "fs: Elsami-Felenius"
                        Case = 6
                            MyPT = "TRM Ductile piles"
                        Case = 7
                            MyPT = "GER Phale 2012"


                    End Select
                    S(1, L) = MyPT

                End If

            End If

            ' The design life row is written only for helical piles, so ExamineDesignLife has no
            ' effect on other piles. Corrosion approach 2 adds an exposure class row, matching its
            ' count at the start.
            If ExamineDesignLife = True And MyPil.MyPile.IsHelical = True Then
                L += 1
                S(0, L) = "Design life"
                S(1, L) = TimeDesign & " years"
                Select Case CorrosionApproach
                    Case = 0
                        S(1, L) = S(1, L) & ", ICC A358"
                    Case = 1
                        S(1, L) = S(1, L) & ", AASHTO-04"
                    Case = 2
                        S(1, L) = S(1, L) & ", AS 2159-09"
                        L += 1
                        S(0, L) = "Exposure class"
                        S(1, L) = ReturnExposureClassDescribe(ExposureClassification)

                End Select
            End If


            ' The two factors are stored as raw values through implicit conversion, with no
            ' rounding.
            If Risk_method = False Then
                L += 1
                S(0, L) = "FS bearing"
                S(1, L) = FS_HelicalBearing


                L += 1
                S(0, L) = "FS shaft"
                S(1, L) = FS_HelicalShaft


            End If

            ' Set_FS_Shaft receives the table and the current row index. The four rows counted for
            ' EC7 at the start are not written in this method.
            If UseEC7code = True Then
                Set_FS_Shaft(MyN, DS, MyPil.MyPile.PileInstallMethod, Me, S, L)
            End If

            ' A risk method code of 0 is changed to -1 before it is passed to ReturnDescription,
            ' Return_AverageRiskRating and Return_PHI_g_ULT, so the three lookups use the same
            ' code.
            If ConsUplToRisk = True Then
                L += 1
                Dim myWM As Integer
                S(0, L) = "Risk method "
                myWM = DS.Stages(MyN).SoilCodesReturnRiskMethod(DS)
                If myWM = 0 Then myWM = -1
                S(1, L) = RiskSettings.ReturnDescription(myWM)

                L += 1
                S(0, L) = "Ave. Risk Rating ARR"
                ' The average risk rating is shown rounded to three decimals, followed by the
                ' description that PileRiskRating gives for the unrounded value.
                Dim myarr As Double = RiskSettings.Return_AverageRiskRating(myWM)
                S(1, L) = Math.Round(myarr, 3) & ": " & MOD_RiskRatingClass.PileRiskRating.Return_RiskDescription(myarr)

                L += 1
                S(0, L) = "Geotech " & GREEK_PHI & ".g"
                S(1, L) = Return_PHI_g_ULT(RiskSettings, myWM)

            End If

            If MyPil.MyPile.IsHelical = True Then


                ' The torque row is written only when the section uses CPT. A positive
                ' TorqueMethod shows "Advanced"; TorqueMethod 0 with capacity mode 1 shows "Max.
                ' Plate-Cylinder"; any other combination writes no row.
                If DS.UseCpt = True Then
                    If TorqueMethod > 0 Then
                        L += 1
                        S(0, L) = "Torque method"
                        S(1, L) = "Advanced"
                    Else
                        If TorqueMethod = 0 And TorqueMethodKt_CapacityMode = 1 Then
                            L += 1
                            S(0, L) = "Torque method"
                            S(1, L) = "Max. Plate-Cylinder"
                        End If
                    End If
                End If

                ' The helical or non-helical section helper receives the table and the current row
                ' index, after all the shared rows above.
                UpdateSectionInfoHelical(MyN, S, L, MyPil.MyPile)
            Else
                UpateSectionInfoNonHelical(MyN, S, L, MyPil.MyPile)
            End If


            If UseLateral = True Then
                L += 1
                S(0, L) = "Lateral analysis"
                MyS = "Single load"
                ' Pushover replaces "Single load" only when the stage's lateral analysis type
                ' equals AnalysisType_PushOver. Head rotation, cyclic loading and the section
                ' model follow as fixed rows.
                If DS.Stages(MyN).GeneralInfo.LateralAssume.AnalysisType = LateralPileAnalysisAssumptions.AnalysisType_PushOver Then MyS = "Pushover"
                S(1, L) = MyS

                L += 1
                MyS = "Free head"
                S(0, L) = "Pile head (rotation)"

                If DS.Stages(MyN).GeneralInfo.LateralAssume.HeadIsFixedForRotation = True Then MyS = "Fixed head"
                S(1, L) = MyS

                L += 1
                MyS = "No"
                S(0, L) = "Cyclic loading"
                If DS.Stages(MyN).GeneralInfo.LateralAssume.IsCyclicLoading = True Then MyS = DS.Stages(MyN).GeneralInfo.LateralAssume.NoCycles & " cycles"

                S(1, L) = MyS
                If DS.Stages(MyN).GeneralInfo.LateralAssume.UsePYmultipliers = True Then
                    L += 1
                    S(0, L) = "Lateral PY"
                    S(1, L) = "Multipliers assumed"
                End If
                L += 1
                MyS = "Elastic"
                S(0, L) = "Pile section"
                If DS.Stages(MyN).GeneralInfo.LateralAssume.NonLinearPile = True Then MyS = "Nonlinear"
                S(1, L) = MyS

                ' The primary load is shown unless its value is less than the magnitude of the
                ' secondary one. For example, primary 5 and secondary -8 give 5 < 8, so -8 is
                ' shown, rounded to RoundF and followed by the force unit.
                If MyPil.MyLoads.HorizontalXPrimary(MyN) <> 0.0# Or MyPil.MyLoads.HorizontalXSecondary(MyN) <> 0.0# Then
                    L += 1
                    MyS = Math.Round(MyPil.MyLoads.HorizontalXPrimary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    If MyPil.MyLoads.HorizontalXPrimary(MyN) < Math.Abs(MyPil.MyLoads.HorizontalXSecondary(MyN)) Then
                        MyS = Math.Round(MyPil.MyLoads.HorizontalXSecondary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    End If
                    S(0, L) = "Lateral load"
                    S(1, L) = MyS & " " & MOD_3D_Project.GeneralInfo.UnitF
                End If
            End If

            ' The risk table is embedded last, after the section helpers and lateral rows, so its
            ' rows follow everything else in the table.
            If ConsUplToRisk = True Then
                RiskSettings.EmbedTable(S, L)
            End If


        End Sub

    End Class

End Module
