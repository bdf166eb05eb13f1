Partial Module PileAnalysisModule3


    Partial Public Class PileAnalysisSettings

        'Assumptions Data Table
        Public Sub Generate_AssumptionsQuickTable(ByRef Table_AsData(,) As String, ByRef Stage As Integer, ByRef Sect As SummaryTableBuilder.DesignSection, ByRef DrawingFont As Font, ByRef ShaftDraw As CylinderDrawings.PileRenderer)
            ' Table_Strix is a scratch string shared by the undrained, P-Y, rotation, cyclic,
            ' stiffness and lateral-load rows, and each of those blocks assigns it before writing.
            ' The exception is the undrained block. It is the first user, so an UndrainedAnalysis
            ' value outside 0 to 2 leaves the initial Nothing in that cell.
            Dim Table_Strix As String = Nothing
            ' Holds the lateral decision made while counting. The fill pass near the end tests
            ' this flag and does not repeat the stage and load checks, so the lateral rows are
            ' written exactly when they were counted.
            Dim IncludeLateralRows As Boolean = False
            Dim TextBrush As New SolidBrush(Color.Black)

            ' Row is the index of the last row written so far. It starts at -1, and each block in
            ' the fill pass advances it before writing its cells. The helper routines called near
            ' the end receive it so they continue below the rows already filled.
            Dim Row As Integer = -1 'Counter Index
            Dim Rows As Integer = -1
            ' The method works in two passes over the same conditions. This first half only totals
            ' the rows: it starts from a base count for the rows written on every path, then adds
            ' an amount for each optional block. The second half fills those rows. Any row written
            ' below must be counted here under an identical condition, or the write indexes past
            ' the array bound and raises an IndexOutOfRangeException.
            Rows = BinaryResources.GetInt(19) 'Enter total number for each parameter listed below
            If Sect.Stages(Stage).EQ_Use Then ' EQ_Info Text
                ' Reserves room for the horizontal, vertical and lateral acceleration rows, which
                ' the fill pass writes under the same EQ_Use test.
                Rows = Rows + BinaryResources.GetInt(2)
            End If
            ' The shaft friction detail rows depend on the bond mode. The fill pass writes one
            ' bond-stress row when UseSoilBonds is set and two reduction-factor rows otherwise,
            ' which is why the two branches add different resource amounts.
            If Me.IncludeShaftFriction Then
                If Not UseSoilBonds Then ' DFRP, DFRC, ShaftDisturbance
                    Rows = Rows + BinaryResources.GetInt(3)
                Else
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
            End If
            ' Each of the following single checks (limiting stress, SPT corrections, Su and E from
            ' SPT, pile testing, CPT data) mirrors a test in the fill pass further down. A
            ' condition changed in only one of the two places breaks the row total.
            If UseLimitingEffectiveStress Then 'LimitSVE
                Rows = Rows + BinaryResources.GetInt(0)
            End If
            If Me.SoilFrictionFromSPT > BinaryResources.GetInt(1) Then 'SPT Corrections
                Rows = Rows + BinaryResources.GetInt(0)
            End If
            If Me.Soil_EstimateSu_FromSPT Then ' Estimated Su from SPT
                Rows = Rows + BinaryResources.GetInt(0)
            End If
            ' The E-from-SPT row needs both the estimate flag and this settings object's own
            ' PerformSettlementAnalysis, not the stage's flag used by the settlement block below.
            If Me.Soil_EstimateE_FromSPT And Me.PerformSettlementAnalysis Then ' Estimated Es from SPT
                Rows = Rows + BinaryResources.GetInt(0)
            End If
            If Me.PileTestingMethod > BinaryResources.GetInt(0) Then
                Rows = Rows + BinaryResources.GetInt(0)
            End If
            ' The CPT row is reserved only when an index at or above the lower bound is set and
            ' the CPT record list exists. The fill pass repeats both tests before it reads the
            ' record name.
            If Sect.CPTindex >= BinaryResources.GetInt(1) Then
                If Not CountryLookup.Project3D.CPTRecords Is Nothing Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
            End If

            ' The service and strength flags decide which factor-of-safety rows appear.
            ' IncludeIndServiceRows starts from one resource Boolean and is overwritten with
            ' another when the stage does not use a soil code and its risk method is above the
            ' resource threshold. The EC7 result below can overwrite it again.
            Dim IncludeIndServiceRows As Boolean = CBool(BinaryResources.GetInt(1))
            If Not Sect.Stages(Stage).SoilCode_Use AndAlso Sect.Stages(Stage).GeneralInfo.PileRiskRating.RiskMethod > BinaryResources.GetInt(1) Then
                IncludeIndServiceRows = CBool(BinaryResources.GetInt(0))
            End If

            ' Either of two sources sets the strength flag, and one is enough: a stage risk method
            ' above the threshold, or the stage reporting that its soil codes use risk.
            Dim IncludeIndStrengthRows As Boolean = False
            If Sect.Stages(Stage).GeneralInfo.PileRiskRating.RiskMethod > BinaryResources.GetInt(1) Then
                IncludeIndStrengthRows = CBool(BinaryResources.GetInt(0))
            End If
            If Sect.Stages(Stage).SoilCodesUseRisk(Sect) Then
                IncludeIndStrengthRows = CBool(BinaryResources.GetInt(0))
            End If

            ' UseEC7Factors starts from UsesEC7pileRfactors for this stage, section and install
            ' method. It is replaced by a resource Boolean whenever the strength rows are
            ' included, so the risk-based rows take precedence over the EC7 factor rows.
            Dim UseEC7Factors As Boolean = UsesEC7pileRfactors(Stage, Sect, ShaftDraw.Pile.PileInstallMethod, Me)
            If IncludeIndStrengthRows Then
                UseEC7Factors = CBool(BinaryResources.GetInt(1))
            End If
            ' When EC7 factors apply, their rows are counted here and Set_FS_Shaft writes them
            ' later, starting from the current Row. The service flag is also overwritten here, so
            ' the EC7 outcome governs whether the separate tip and shaft FS rows are written.
            If UseEC7Factors Then
                IncludeIndServiceRows = CBool(BinaryResources.GetInt(0))
                Rows = Rows + BinaryResources.GetInt(15)
            End If

            ' Reserves the two FS rows, tip and shaft, that the fill pass writes when
            ' IncludeIndServiceRows is False.
            If IncludeIndServiceRows = False Then
                Rows = Rows + BinaryResources.GetInt(3)
            End If

            ' The strength block is counted with two separate additions. The fill pass writes
            ' three rows directly and then passes the table to PileRiskRating.EmbedTable at the
            ' very end, so the two additions together must cover everything those two steps write.
            If IncludeIndStrengthRows Then Rows += BinaryResources.GetInt(2)
            If IncludeIndStrengthRows Then Rows += BinaryResources.GetInt(21)

            ' Mirrors the "Failure Criteria" row, which is written when the stage's water mode
            ' equals the same resource value.
            If Sect.Stages(Stage).WaterData.Mode = BinaryResources.GetInt(15) Then
                Rows = Rows + BinaryResources.GetInt(0)
            End If


            ' The pile code row appears when PileSTRcode is at or above the lower bound. The fill
            ' pass uses that value as the index into BuildingCodeTables.Standards to fetch the
            ' code name.
            If Sect.Stages(Stage).GeneralInfo.PileSTRcode >= BinaryResources.GetInt(1) Then
                Rows = Rows + BinaryResources.GetInt(0)
            End If

            ' Helical piles reserve a fixed block plus one row for each optional feature. Those
            ' features are design life, the extra corrosion row, grouting, protection, external
            ' pipe, external RC, mechanical connection and the torque factor. The anchor feature
            ' flags are read from the CountryLookup.HelicalAnchors entry at the pile's Index.
            If ShaftDraw.Pile.IsHelical() Then
                Rows = Rows + BinaryResources.GetInt(15)
                If ExamineDesignLife Then
                    Rows = Rows + BinaryResources.GetInt(0)
                    ' The extra row under design life corresponds to the exposure-classification
                    ' row that the fill pass adds for one particular corrosion approach.
                    If CorrosionApproach = BinaryResources.GetInt(3) Then
                        Rows = Rows + BinaryResources.GetInt(0)
                    End If
                End If
                If ShaftDraw.Pile.ShaftIsGrouted Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
                If ShaftDraw.Pile.UseProtection Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
                If CountryLookup.HelicalAnchors(ShaftDraw.Pile.Index).HasExternalPipe Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
                If CountryLookup.HelicalAnchors(ShaftDraw.Pile.Index).HasExternalRC Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If

                If CountryLookup.HelicalAnchors(ShaftDraw.Pile.Index).HasMechanicalConnection Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
                Rows = Rows + BinaryResources.GetInt(0)
                ' Which torque setting is tested depends on whether the section uses CPT data:
                ' TorqueMethod with CPT, the Kt capacity mode without.
                If Sect.UseCpt Then
                    If TorqueMethod > BinaryResources.GetInt(1) Then
                        Rows = Rows + BinaryResources.GetInt(0)
                    End If
                Else
                    If TorqueMethodKt_CapacityMode = BinaryResources.GetInt(0) Then
                        Rows = Rows + BinaryResources.GetInt(0)
                    End If
                End If
            Else
                ' For non-helical piles, one row is taken off the running total and a per-section
                ' amount is added for every entry in ShaftDraw.Pile.Sections, so the reserved
                ' space grows with the section count. For example, a pile with four sections
                ' reserves four times the per-section amount. UpateSectionInfoNonHelical fills
                ' these rows at the end.
                Rows = Rows - 1
                Rows = Rows + BinaryResources.GetInt(3) * ShaftDraw.Pile.Sections.Count
            End If

            If UseMaximumUpliftQultAsPercentageOfSVE Then Rows = Rows + BinaryResources.GetInt(0)

            Rows = Rows + BinaryResources.GetInt(0)
            Rows = Rows + BinaryResources.GetInt(0)
            ' The depth-analysis row is tested against the stage at a fixed resource index rather
            ' than Stage, both here and in the fill pass. It therefore follows that stage's
            ' setting whichever stage is being tabulated.
            If Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformDepthAnalysis Then
                Rows = Rows + BinaryResources.GetInt(0)
            End If

            ' Settlement adds its base row. Two more rows are added: one for grouted helical piles
            ' whose anchor SectionType differs from the resource value, and one when the curve
            ' setting is above the threshold.
            If Sect.Stages(Stage).GeneralInfo.PerformSettlementAnalysis Then
                Rows = Rows + BinaryResources.GetInt(0) 'exponent
                If ShaftDraw.Pile.IsHelical() Then
                    If ShaftDraw.Pile.ShaftIsGrouted Then
                        If CountryLookup.HelicalAnchors(ShaftDraw.Pile.Index).SectionType <> BinaryResources.GetInt(0) Then
                            Rows = Rows + BinaryResources.GetInt(0) 'R values for grout
                        End If
                    End If
                End If
                If Sect.Stages(Stage).GeneralInfo.SettlementAnalysisCurves > BinaryResources.GetInt(1) Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If

            End If
            ' Reserves the torsional schedule row, which the fill pass writes under the same
            ' ANALYSIS_TYPE threshold.
            If Sect.Stages(Stage).GeneralInfo.DownDragSettings.ANALYSIS_TYPE > BinaryResources.GetInt(1) Then
                Rows = Rows + BinaryResources.GetInt(0)
            End If

            ' The disturbance rows are counted only when CodeTables.PileHandler exists, because
            ' the fill pass calls its string methods to produce the text. The second row also
            ' needs the stage's settlement analysis, matching the elastic response row written
            ' inside the settlement block.
            If Sect.Stages(Stage).GeneralInfo.ConsiderDisturbanceEffects Then
                If CodeTables.PileHandler IsNot Nothing Then
                    Rows = Rows + BinaryResources.GetInt(0) 'heading
                    If Sect.Stages(Stage).GeneralInfo.PerformSettlementAnalysis Then
                        Rows = Rows + BinaryResources.GetInt(0) 'Elastic Assigned Value
                    End If
                End If
            End If

            ' Mirrors the tip response row and, when settlement analysis is on, the elastic tip
            ' row that follows it.
            If Sect.Stages(Stage).GeneralInfo.ConsiderCustomTipResponse Then
                Rows = Rows + BinaryResources.GetInt(0) 'heading
                If Sect.Stages(Stage).GeneralInfo.PerformSettlementAnalysis Then
                    Rows = Rows + BinaryResources.GetInt(0) 'Elastic Assigned Value
                End If
            End If

            ' The plug condition row requires this exact combination of general type, install
            ' method and plug condition. The fill pass repeats all three tests before writing
            ' "Pile Plug Boundary Condition".
            If ShaftDraw.Pile.GeneralType = BinaryResources.GetInt(1) And ShaftDraw.Pile.PileInstallMethod = BinaryResources.GetInt(3) Then
                If ShaftDraw.Pile.PileTipPlugCondition = BinaryResources.GetInt(3) Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
            End If

            Rows = Rows + BinaryResources.GetInt(0) 'pile length
            If UseShaftDisturbanceFactor Then
                Rows = Rows + BinaryResources.GetInt(0) ' shaft disturbance factor

            End If

            ' Each side converts a comparison of BearingCapEquation into 1 or 0 and compares that
            ' indicator with a resource integer. The same expression is copied at the fill pass,
            ' so the load-variation row is counted and written together.
            If If(BearingCapEquation = BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) And If(BearingCapEquation = BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then
                Rows = Rows + BinaryResources.GetInt(0) 'load variation state
            End If


            ' Mirrors the pile weight row, written when IncludePileWeight is above the same
            ' threshold.
            If Me.IncludePileWeight > BinaryResources.GetInt(1) Then
                Rows = Rows + BinaryResources.GetInt(0) 'Capacity Curve Pile Weight Row if not APPLIED
            End If

            ' The multiplier rows are counted only when both flags are set, which matches the fill
            ' pass, where the multiplier test sits inside the IncludeShaftFriction test.
            If Use_AdditionalMultipliersOnShaft And Me.IncludeShaftFriction Then
                Rows = Rows + BinaryResources.GetInt(3) 'Phi Class, Multipliers on Shaft Friction and Shaft Adhesion
            End If

            If LimitShaftResistanceMode > BinaryResources.GetInt(1) Then
                Rows = Rows + BinaryResources.GetInt(0) 'Maximum Shaft Resistance Header
            End If

            ' Mirrors the clay adhesion row, written under the same SelectedSoilLayer test.
            If Me.SelectedSoilLayer >= BinaryResources.GetInt(1) Then 'Adhesion row
                Rows = Rows + BinaryResources.GetInt(0)
            End If

            ' The Texas cone row depends on a lookup in the SPT records. Any exception from that
            ' lookup is caught and leaves the total unchanged. The fill pass wraps the same lookup
            ' in the same way, so both passes skip the row together.
            If UseTexasDOTcone Then
                If Not Sect.SPTindex < BinaryResources.GetInt(1) Then
                    Try
                        If CountryLookup.Project3D.SPTRecords(Sect.SPTindex).IsTexasCone = True Then
                            Rows = Rows + BinaryResources.GetInt(0)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The Dutch cone row needs three things: a method above the threshold, an index at or
            ' above the lower bound, and a record Count not below that index. The fill pass
            ' repeats these checks inside an identical Try with an empty Catch.
            If Not Me.DCP_Method <= BinaryResources.GetInt(1) Then 'Dutch Cone data 1
                If Not Sect.DCP_Index < BinaryResources.GetInt(1) Then
                    Try
                        If Not CountryLookup.Project3D.DCP_Records.Count < Sect.DCP_Index Then
                            Rows = Rows + BinaryResources.GetInt(0) 'data method
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If


            ' Lateral rows are included when the section performs lateral analysis at all, and
            ' either this stage does or its multiplier analysis type equals the resource value.
            ' The result is stored in IncludeLateralRows for the fill pass.
            If Sect.LateralAnalysisToBePerformed() AndAlso (Sect.LateralAnalysisToBePerformed(Stage) Or Sect.Stages(Stage).GeneralInfo.Multipliers.AnalysisType = BinaryResources.GetInt(0)) Then
                IncludeLateralRows = CBool(BinaryResources.GetInt(0))
                Rows = Rows + BinaryResources.GetInt(15) 'Load Induced Lateral
                If Sect.Stages(Stage).GeneralInfo.Multipliers.UsePYmultipliers Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
                ' Each horizontal load is turned into a 1 or 0 by comparing it with a resource
                ' double, and that indicator is compared with a resource integer. The fill pass
                ' uses the same expression before writing the maximum lateral load row.
                If If(ShaftDraw.MyLoads.HorizontalXPrimary(Stage) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(ShaftDraw.MyLoads.HorizontalXSecondary(Stage) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    Rows = Rows + BinaryResources.GetInt(0)
                End If
            End If

            ' ReDim upper bounds are inclusive, so the array gets GetInt(3) columns and Rows +
            ' GetInt(0) rows. ReDim without Preserve discards any earlier contents, and because
            ' the parameter is ByRef the caller receives the new array.
            ReDim Table_AsData(BinaryResources.GetInt(3) - 1, Rows + BinaryResources.GetInt(0) - 1)

            ' Only non-helical piles get an end-bearing row, and its value text describes the pile
            ' material derived from the install method.
            If Not ShaftDraw.Pile.IsHelical() Then
                Row = Row + BinaryResources.GetInt(0)
                ' Throughout the fill pass, the column at GetInt(1) holds the row label and the
                ' column at GetInt(0) holds the value text.
                Table_AsData(BinaryResources.GetInt(1), Row) = "End Bearing"
                Dim EndBearingDescription As String = "Concrete"
                ' The case numbers are matched after the resource offset is subtracted from
                ' PileInstallMethod. An install method that matches no case keeps the "Concrete"
                ' default. Case 5 is refined further through CodeTables.PileModel when PileTypeDD
                ' is above the threshold.
                Select Case ShaftDraw.Pile.PileInstallMethod - BinaryResources.GetInt(0)
                    Case 2
                        EndBearingDescription = "Timber (Poplar)"
                    Case 4
                        EndBearingDescription = "Steel Pipe, Closed End"
                    Case 0
                        EndBearingDescription = "Steel Pipe, Open End"
                    Case 1
                        EndBearingDescription = "Steel HP, Open End"
                    Case 3
                        EndBearingDescription = "H-Pile, Closed End"
                    Case 5
                        EndBearingDescription = "CIDH or Precast/Prestressed Concrete"
                        If ShaftDraw.Pile.PileTypeDD > BinaryResources.GetInt(1) Then
                            EndBearingDescription = CodeTables.PileModel.GetDrilledInDescription(ShaftDraw.Pile.PileTypeDD)
                        End If
                End Select
                Table_AsData(BinaryResources.GetInt(0), Row) = EndBearingDescription
            End If

            If Sect.Stages(Stage).WaterData.Mode = BinaryResources.GetInt(15) Then

                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Failure Criteria"
                Table_AsData(BinaryResources.GetInt(0), Row) = "cEq.15 Pile Friction"
            End If

            If Sect.Stages(Stage).GeneralInfo.PileSTRcode >= BinaryResources.GetInt(1) Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Pile Code Equation"
                ' The code name comes from BuildingCodeTables.Standards at the stage's
                ' PileSTRcode, the value the sizing pass tested against the lower bound.
                Table_AsData(BinaryResources.GetInt(0), Row) = BuildingCodeTables.Standards(Sect.Stages(Stage).GeneralInfo.PileSTRcode).CodeName
            End If

            If Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformDepthAnalysis Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Analysis Schedule"
                ' Both the maximum depth and the interval are rounded to GetInt(2) digits and
                ' followed by the length unit text pan from CountryLookup.GeneralInfo. Both are
                ' read from the fixed-index stage, as in the count.
                Table_AsData(BinaryResources.GetInt(0), Row) = "Max Analysis Depth = " & CStr(Math.Round(Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.MaxDepth, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().pan & ", Analysis Interval = " & CStr(Math.Round(Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.DeltaDepth, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().pan
            End If


            ' The settlement block writes one row that starts with R-Shaft and gains optional
            ' parts. The exponent and Aeff parts are appended only when this stage's values differ
            ' from the resource double, so a value equal to it is left out entirely.
            If Sect.Stages(Stage).GeneralInfo.PerformSettlementAnalysis Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Passive Deflection Analysis"

                Table_AsData(BinaryResources.GetInt(0), Row) = "R-Shaft = " & CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.Settlement_Shaft_RM, BinaryResources.GetInt(2)))


                If Not Sect.Stages(Stage).GeneralInfo.Settlement_Shaft_EXP = BinaryResources.GetDouble(9) Then ' SHAFT EXP
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", Exp-Shaft = " & CStr(Math.Round(Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.Settlement_Shaft_EXP, BinaryResources.GetInt(2)))
                End If
                If Not Sect.Stages(Stage).GeneralInfo.Settlement_Aeffect = BinaryResources.GetDouble(9) Then ' a- effect
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", Aeff = " & CStr(Math.Round(Sect.Stages(BinaryResources.GetInt(1)).GeneralInfo.Settlement_Aeffect, BinaryResources.GetInt(0))) & " *D"
                End If

                ' The elastic response row sits inside the settlement block. It was counted by the
                ' nested settlement test within the disturbance check of the sizing pass.
                If Sect.Stages(Stage).GeneralInfo.ConsiderDisturbanceEffects Then

                    If Not CodeTables.PileHandler Is Nothing Then
                        Row = Row + BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(1), Row) = "Elastic Response"
                        Table_AsData(BinaryResources.GetInt(0), Row) = CodeTables.PileHandler.Return_String_Elastic()
                    End If

                End If

                ' A capacity curve row is written whenever the curve setting exceeds the
                ' threshold. Only the setting equal to GetInt(0) supplies value text, so other
                ' settings leave the value cell as Nothing.
                If Not Sect.Stages(Stage).GeneralInfo.SettlementAnalysisCurves <= BinaryResources.GetInt(1) Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Capacity Curve"
                    Select Case Sect.Stages(Stage).GeneralInfo.SettlementAnalysisCurves
                        Case Is = BinaryResources.GetInt(0) 'Chen and Kulhawy
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Chen and Kulhawy Proposed Power Law Method"
                    End Select
                End If

            End If

            ' The custom tip value, and under settlement analysis the elastic tip value, are
            ' rounded to GetInt(2) digits. They take two rows in all, matching the count.
            If Sect.Stages(Stage).GeneralInfo.ConsiderCustomTipResponse Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Tip Response"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.mTipBaseResistance, BinaryResources.GetInt(2)))
                If Sect.Stages(Stage).GeneralInfo.PerformSettlementAnalysis Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Elastic Tip Response"
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.mTipElasticResponse, BinaryResources.GetInt(2)))
                End If
            End If
            ' For the analysis type equal to GetInt(0), NeutralZoneDefinition 1 gives a fixed
            ' depth, 0 a fixed elevation and 2 the tip elevation. These values use
            ' Sect.ProjectInfo.pan for units. Definitions outside 0 to 2, and analysis types
            ' matching no case, leave the value cell empty.
            If Sect.Stages(Stage).GeneralInfo.DownDragSettings.ANALYSIS_TYPE > BinaryResources.GetInt(1) Then 'TORSION
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Torsional Schedule"
                Select Case Sect.Stages(Stage).GeneralInfo.DownDragSettings.ANALYSIS_TYPE
                    Case Is = BinaryResources.GetInt(0)
                        Select Case Sect.Stages(Stage).GeneralInfo.DownDragSettings.NeutralZoneDefinition
                            Case Is = 1
                                Table_AsData(BinaryResources.GetInt(0), Row) = "Fixed Depth = " & CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.DownDragSettings.Depth, BinaryResources.GetInt(2))) & Sect.ProjectInfo.pan
                            Case Is = 0
                                Table_AsData(BinaryResources.GetInt(0), Row) = "Fixed Elevation = " & CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.DownDragSettings.NeutralZoneElevation, BinaryResources.GetInt(2))) & Sect.ProjectInfo.pan
                            Case Is = 2
                                Table_AsData(BinaryResources.GetInt(0), Row) = "Pile Tip Elevation"
                        End Select
                    Case Is = BinaryResources.GetInt(3)
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Entire Shaft"
                End Select
            End If

            ' The ultimate limit state row is written on every path. Its label carries
            ' FS_TiebackSTR when Use_UserTiebackSTRFS is set and Adhesion.AllSTR otherwise,
            ' rounded to GetInt(2) digits. When UnitConversions.StageCount equals the resource
            ' value, the label is replaced with a guidance note. The same StageCount test replaces
            ' several labels below.
            Row = Row + BinaryResources.GetInt(0) 'ULTIMATE
            Table_AsData(BinaryResources.GetInt(1), Row) = "Ultimate Limit State"
            If Sect.Stages(Stage).Use_UserTiebackSTRFS Then
                Table_AsData(BinaryResources.GetInt(1), Row) = Table_AsData(BinaryResources.GetInt(1), Row) & " (User Tieback STR FS = " & CStr(Math.Round(Sect.Stages(Stage).FS_TiebackSTR, BinaryResources.GetInt(2)))
            Else
                Table_AsData(BinaryResources.GetInt(1), Row) = Table_AsData(BinaryResources.GetInt(1), Row) & " (User Tieback STR FS = " & CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.Adhesion.AllSTR, BinaryResources.GetInt(2)))
            End If

            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> Only Apply Structural Factor if Limit State Controls"

            ' The steel code name is read inside a Try. If the lookup or the structural-design
            ' check throws, the Catch writes the "No Code Selected" text instead and the method
            ' continues. Under the StageCount test, that catch text is replaced once more.
            Try
                Table_AsData(BinaryResources.GetInt(0), Row) = SteelCodes.CodeRecords(Sect.MySteelCode).Name
                If Sect.DoNotPerformStructuralDesign Then
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", Pile Not Designed for Structural Strength"
                End If

            Catch ex As Exception
                Table_AsData(BinaryResources.GetInt(0), Row) = "No Code Selected for Structural Analysis"
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(0), Row) = "Established based on"
            End Try


            ' The wall FS is appended when the code record at SteelCodeIndex is a service or
            ' enabled code, the stage's wall FS exceeds the resource double, and UseWallFS is set.
            ' This record is read from SteelCodeIndex, whereas the name above came from
            ' MySteelCode.
            If (SteelCodes.CodeRecords(Sect.SteelCodeIndex).IsService Or SteelCodes.CodeRecords(Sect.SteelCodeIndex).IsEnabled) AndAlso (Sect.Stages(Stage).FS_STR_Wall > BinaryResources.GetDouble(9) And Sect.Stages(Stage).UseWallFS) Then
                Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", FS = " & CStr(Math.Round(Sect.Stages(Stage).FS_STR_Wall, BinaryResources.GetInt(2)))
            End If


            ' The concrete code row is written on every path and gets the same StageCount label
            ' replacement as the steel row.
            Row = Row + BinaryResources.GetInt(0)
            Table_AsData(BinaryResources.GetInt(1), Row) = "Concrete Code"
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> Code is Not Used for Final Structural Design"

            Try
                Table_AsData(BinaryResources.GetInt(0), Row) = SlabDesign.MaterialCodes(Sect.ConcCodeIndex).Name

                Dim WallFS As Double = BinaryResources.GetDouble(9)
                Dim IsWallEquation As Boolean = CBool(BinaryResources.GetInt(1))
                ' WallFS starts at the resource double and is then taken from
                ' Sect.WallSafetyFactorUsed for this stage. It is appended only when it exceeds
                ' that double and IsWallEquation is True after the call.
                WallFS = Sect.WallSafetyFactorUsed(Stage, IsWallEquation)

                If WallFS > BinaryResources.GetDouble(9) And IsWallEquation Then

                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", Analysis Interval = " & CStr(Math.Round(WallFS, BinaryResources.GetInt(2)))

                End If

                If Sect.DoNotPerformStructuralDesign Then
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", Reinforcement Not Designed"
                End If

            Catch ex As Exception
                Table_AsData(BinaryResources.GetInt(0), Row) = "No Code Selected for Structural Analysis"
            End Try



            ' Non-helical piles get a tieback anchor row. Its value text comes from
            ' TimberDesignModule.TimberDesignCodes at Sect.ConcCodeUlt. The wall FS is appended
            ' only for records that are not service codes, and only when the stage's wall FS
            ' exceeds the threshold and UseWallFS is set.
            If Not ShaftDraw.Pile.IsHelical() Then
                Row = Row + BinaryResources.GetInt(0) 'TIEBACK 
                Table_AsData(BinaryResources.GetInt(1), Row) = "Tieback Anchor Strength"
                If Sect.Stages(Stage).Use_UserTiebackSTRFS Then
                    Table_AsData(BinaryResources.GetInt(1), Row) = Table_AsData(BinaryResources.GetInt(1), Row) & " (User Tieback STR FS = " & CStr(Math.Round(Sect.Stages(Stage).FS_TiebackSTR, BinaryResources.GetInt(2)))
                Else
                    Table_AsData(BinaryResources.GetInt(1), Row) = Table_AsData(BinaryResources.GetInt(1), Row) & " (User Tieback STR FS = " & CStr(Math.Round(Sect.Stages(Stage).GeneralInfo.Adhesion.AllSTR, BinaryResources.GetInt(2)))
                End If
                Table_AsData(BinaryResources.GetInt(0), Row) = TimberDesignModule.TimberDesignCodes(Sect.ConcCodeUlt).Name
                If Not TimberDesignModule.TimberDesignCodes(Sect.ConcCodeUlt).IsService Then
                    If (Sect.Stages(Stage).FS_STR_Wall > BinaryResources.GetDouble(9)) And Sect.Stages(Stage).UseWallFS Then
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", FS = " & CStr(Math.Round(Sect.Stages(Stage).FS_STR_Wall, BinaryResources.GetInt(2)))
                    End If
                End If
            End If

            ' The testing row combines the two description methods of these settings with ": ". It
            ' is counted by the PileTestingMethod check in the sizing pass.
            If Not Me.PileTestingMethod <= BinaryResources.GetInt(0) Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Pile Testing Method"
                Table_AsData(BinaryResources.GetInt(0), Row) = Me.ReturnTestingDescribe() & ": " & Me.ReturnTestingPercentDescribe()
            End If


            ' The length row is written on every path. With UseCustomUnbraced, the value is the
            ' pile's UltimateVerticalLoad, rounded, with the unit text and "(User Specified)";
            ' otherwise it is a fixed phrase. K-Embedded is appended in both cases.
            Row = Row + BinaryResources.GetInt(0) 'LU
            Table_AsData(BinaryResources.GetInt(1), Row) = "Embedded Length + Unbraced Length"
            If ShaftDraw.Pile.UseCustomUnbraced Then
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(ShaftDraw.Pile.UltimateVerticalLoad, BinaryResources.GetInt(2))) & ": " & Sect.ProjectInfo.pan & " (User Specified)"
            Else
                Table_AsData(BinaryResources.GetInt(0), Row) = "Computed with Structural Analysis"
            End If
            Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", K-Embedded = " & CStr(Math.Round(ShaftDraw.Pile.kUnbraced, BinaryResources.GetInt(2)))

            Row = Row + BinaryResources.GetInt(0)
            ' UndrainedAnalysis 0 and 1 each have an alternate wording under the StageCount test.
            ' Value 2 has a single text, and any other value leaves Table_Strix at Nothing.
            Select Case Sect.Stages(Stage).UndrainedAnalysis
                Case 0
                    Table_Strix = "Undrained"
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_Strix = "Undrained/Drained"
                Case 1
                    Table_Strix = "Drained"
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_Strix = "Undrained/Drained (not recommended)"
                Case 2
                    Table_Strix = "Not Usedpile"
            End Select
            Table_AsData(BinaryResources.GetInt(1), Row) = "Undrained vs Drained Analysis"
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> Select One Only"
            Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix

            ' Writes three acceleration rows, for ax, ay and az, each rounded to GetInt(2) digits.
            ' Under the StageCount test, each label is swapped for a pointer to the EQ panel.
            If Sect.Stages(Stage).EQ_Use Then 'EARTHQ_AX
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Horizontal Acceleration Coefficient"
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> See EQ Info Panel"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Sect.Stages(Stage).EQ_ax, BinaryResources.GetInt(2)))

                Row = Row + BinaryResources.GetInt(0) 'EARTHQ_AY
                Table_AsData(BinaryResources.GetInt(1), Row) = "Vertical Acceleration Coefficient (Up Positive)"
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> See EQ Info Panel"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Sect.Stages(Stage).EQ_ay, BinaryResources.GetInt(2)))

                Row = Row + BinaryResources.GetInt(0) 'EARTHQ_AZ
                Table_AsData(BinaryResources.GetInt(1), Row) = "Lateral Acceleration Coefficient"
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then Table_AsData(BinaryResources.GetInt(1), Row) = " --> See EQ Info Panel"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Sect.Stages(Stage).EQ_az, BinaryResources.GetInt(2)))
            End If

            ' The tip row is written on every path. When tip resistance is included, the H-pile
            ' annular text is chosen by PileTipPlugCondition 0, 1 or 2, but only for GeneralType 0
            ' with the install method at GetInt(3). Other plug values leave just "Included", and
            ' every other pile gets the "NO H-PILE ANNULAR" suffix.
            Row = Row + BinaryResources.GetInt(0) 'TIP 
            Table_AsData(BinaryResources.GetInt(1), Row) = "Pile Tip Boundary Condition"
            If IncludeTipResistance Then
                Table_AsData(BinaryResources.GetInt(0), Row) = "Included"
                If ShaftDraw.Pile.GeneralType = 0 Then
                    If ShaftDraw.Pile.PileInstallMethod = BinaryResources.GetInt(3) Then 'H pile annular ring effects 
                        Select Case ShaftDraw.Pile.PileTipPlugCondition
                            Case 0
                                Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", H-Pile Annular Analysis is Used"
                            Case 1
                                Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", NO H-PILE ANNULAR SOIL Effects"
                            Case 2
                                Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", TIP and H-PILE Annular Ring is PLUGGED"
                        End Select
                    Else
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", NO H-PILE ANNULAR SOIL Effects"
                    End If
                Else
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ", NO H-PILE ANNULAR SOIL Effects"
                End If

            Else
                Table_AsData(BinaryResources.GetInt(0), Row) = "Not Included"
            End If

            If ShaftDraw.Pile.GeneralType = BinaryResources.GetInt(1) And ShaftDraw.Pile.PileInstallMethod = BinaryResources.GetInt(3) Then
                If ShaftDraw.Pile.PileTipPlugCondition = BinaryResources.GetInt(3) Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Pile Plug Boundary Condition"
                    ' PlugAnalysisMethod 0 to 2 select the text. Any other value leaves the value
                    ' cell empty, although the row was still counted.
                    Select Case PlugAnalysisMethod
                        Case 0
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Elastic Solution with Increased Kf"
                        Case 1
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Combined Stress Solution"
                        Case 2
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Unknown (Based on Elastic Solution w/ Increased Kf)"
                    End Select
                End If
            End If

            Row = Row + BinaryResources.GetInt(0)
            Table_AsData(BinaryResources.GetInt(1), Row) = "Pile Capacity Methodology"
            ' The methodology row is written on every path. Case 4 concatenates onto a cell that
            ' has not been written yet; the & operator treats Nothing as an empty string, so the
            ' cell becomes just the appended text. Cases 2 and 3 append a record name from a
            ' guarded lookup, and a failed lookup appends " (Not Specified)". Unlisted values
            ' leave the cell empty.
            Select Case Me.BearingCapEquation
                Case 0 'CP
                    Table_AsData(BinaryResources.GetInt(0), Row) = "O'Neill and Reese (based on CPT)"
                Case 1
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Meyerhof Method"
                Case 2
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Nordlund based on SPT"
                    Try
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & CountryLookup.Project3D.SPTRecords(Sect.SPTindex).Name
                    Catch ex As Exception
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Not Specified)"
                    End Try
                Case 4
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & "Chen and Kulhawy"
                Case 7
                    Table_AsData(BinaryResources.GetInt(0), Row) = "TxDOT Cone"
                    ' The record name and the TXdotMethod wording are appended only when the SPT
                    ' record is flagged IsTexasCone. An unflagged record, or an exception from the
                    ' lookup, appends " (Not Specified)" instead.
                    Try
                        If CountryLookup.Project3D.SPTRecords(Sect.SPTindex).IsTexasCone = True Then
                            Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & CountryLookup.Project3D.SPTRecords(Sect.SPTindex).Name
                            Select Case Me.TXdotMethod
                                Case 0
                                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (TXDOT Classic Equations)"
                                Case 1
                                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " Equations"
                                Case 2
                                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (TXDOT 2026 Equations)"
                            End Select
                        Else
                            Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Not Specified)"
                        End If

                    Catch ex As Exception
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Not Specified)"
                    End Try
                Case 9 'dCP
                    ' The Dutch cone name is appended from the DCP record at Sect.DCP_Index.
                    ' DCP_Method 0 adds nothing further, and the method equal to GetInt(0) adds
                    ' the Bustamante suffix.
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Dutch Cone based on"
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & CountryLookup.Project3D.DCP_Records(Sect.DCP_Index).Name
                    Select Case Me.DCP_Method
                        Case 0
                        Case BinaryResources.GetInt(0)
                            Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Bustamante Equations)"
                    End Select

                Case 3
                    Table_AsData(BinaryResources.GetInt(1), Row) = Table_AsData(BinaryResources.GetInt(1), Row) & "TxDOT Data Method"
                    Try
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & CountryLookup.Project3D.CPTRecords(Sect.CPTindex).Name
                    Catch ex As Exception
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Not Specified)"
                    End Try
                    Dim TextTip As String = ": "

                    ' CPT_TipMethod picks the tip method text appended after ":  ". Values outside
                    ' 0 to 7 keep the ": " default.
                    Select Case CPT_TipMethod
                        Case 0
                            TextTip = ": No Tip Method Assigned"
                        Case 1
                            TextTip = ": Robertson, Reyes"
                        Case 2
                            TextTip = ": Meyerhof 1983"
                        Case 3
                            TextTip = ": O'Neill Reese"
                        Case 4
                            TextTip = ": Eslami Fellenius (based on Hansen-Meyerhof)"
                        Case 5
                            TextTip = ": Eslami Fellenius (Ottawa)"
                        Case 6
                            TextTip = "ConeProject"
                        Case 7
                            TextTip = "dCP Equation"
                    End Select
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & ":  " & TextTip
                Case 6
                    Table_AsData(BinaryResources.GetInt(0), Row) = "None Specified"
                Case 8
                    Table_AsData(BinaryResources.GetInt(0), Row) = "User Method"
                Case 10
                    Table_AsData(BinaryResources.GetInt(0), Row) = "none (tip only)"
                Case 11
                    Table_AsData(BinaryResources.GetInt(0), Row) = "User Specified"
            End Select

            ' This test is identical to the one in the sizing pass, so the load-variation row
            ' stays in step with the count. BearingCapacityFormulation 2, 3, 4 and 10 share one
            ' text built with GeometryHelpers.ConfigTextTwo. Case 12 writes an empty string, and
            ' unlisted values leave Nothing.
            If If(BearingCapEquation = BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) And If(BearingCapEquation = BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then
                Row = Row + BinaryResources.GetInt(0) 'load variation state
                Table_AsData(BinaryResources.GetInt(1), Row) = "Load Variation Formulation Method"
                Select Case BearingCapacityFormulation
                    Case 0
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Original Chen and Kulhawy Equations"
                    Case 1
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Lord et al (1990)"
                    Case 2
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Modified " & GeometryHelpers.ConfigTextTwo & " Equations"
                    Case 3
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Modified " & GeometryHelpers.ConfigTextTwo & " Equations"
                    Case 4
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Modified " & GeometryHelpers.ConfigTextTwo & " Equations"
                    Case 5
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Drag Pile Equations"
                    Case 6
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Set to 1.0 all locations"
                    Case 7
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Manual Assignment of " & GeometryHelpers.ConfigTextFour & " alpha-parameters for Shaft Friction and Unit End Bearing" & GeometryHelpers.ConfigTextTwo & " Equations"
                    Case 8
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Cornell (1996) Fit Curves"
                    Case 10
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Modified " & GeometryHelpers.ConfigTextTwo & " Equations"
                    Case 11
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Cornell (1980)"
                    Case 12
                        Table_AsData(BinaryResources.GetInt(0), Row) = ""
                End Select


            End If

            ' The clay adhesion value starts as a placeholder phrase that each listed
            ' Adhesion_Mode overwrites, so unlisted modes keep the placeholder. In mode 0, the two
            ' adhesion values are rounded to GetInt(2) digits and the two strength limits to the
            ' project's RoundingDigits, each limit followed by the unit text c.
            If Me.SelectedSoilLayer >= BinaryResources.GetInt(1) Then 'Adhesion row
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Adhesion of Clay Soils" & GeometryHelpers.ConfigTextSeven
                Table_AsData(BinaryResources.GetInt(0), Row) = "Adhesion Factor Calculation Method"

                Select Case Adhesion.Adhesion_Mode
                    Case 0
                        Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Adhesion.AdhesionAtLimit1, BinaryResources.GetInt(2))) & ": Based on " & CStr(Math.Round(Adhesion.Clim1, CountryLookup.Project3D.GeneralInfo.RoundingDigits)) & CountryLookup.GeneralInfo().c & " <= Su(Cu) < " & CStr(Math.Round(Adhesion.AdhesionAtLimit2, BinaryResources.GetInt(2))) & ": " & CStr(Math.Round(Adhesion.Clim2, CountryLookup.Project3D.GeneralInfo.RoundingDigits)) & CountryLookup.GeneralInfo().c
                    Case 1
                        Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Adhesion.AdhesionAtLimit1, BinaryResources.GetInt(2))) & ": Based on " & CStr(Math.Round(Adhesion.Cmult, BinaryResources.GetInt(2)))
                    Case 2
                        ' Mode 2 shows a constant. It starts from one resource value and is
                        ' replaced by another when the unit system equals the resource index. For
                        ' higher unit systems, that second value is scaled by the ratio of
                        ' SectionModulus in MaterialTable entry GetInt(0) to the entry at
                        ' UnitSystem minus GetInt(0), then rounded. A ratio of 0.5, for example,
                        ' halves the value before rounding to RoundingDigits plus GetInt(0)
                        ' digits.
                        Dim Adhere As Double = BinaryResources.GetDouble(974)
                        If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(3) Then
                            Adhere = BinaryResources.GetDouble(2733)
                        End If
                        If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(3) Then
                            Adhere = Math.Round(BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).SectionModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0))
                        End If

                        Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Adhere) & CountryLookup.GeneralInfo().c & ": Constant Value for All Cases"
                    Case 3
                        Table_AsData(BinaryResources.GetInt(0), Row) = "AASHTO Method for Clay Shales" 'CLAYSHALES
                    Case 4
                        Table_AsData(BinaryResources.GetInt(0), Row) = "FHWA Published Method (Tomlinson)"
                    Case 12
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Orr et al (2018)"
                    Case 5
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Wright and Reese (1979)"
                    Case 8
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Husain et al (2010) for API RP2A"
                    Case 10
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Chow 1997 Equations"
                    Case 6
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Kulhawy & Jao (1991)"
                    Case 7
                        Table_AsData(BinaryResources.GetInt(0), Row) = "USACE Method"
                    Case 9
                        Table_AsData(BinaryResources.GetInt(0), Row) = "FHWA Semi-Static for Clay Shales (Reese and O'Neill)"
                    Case 11
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Davisson (1987) Soil to Soil Skin Friction"
                    Case 13
                        Table_AsData(BinaryResources.GetInt(0), Row) = "none (tip only)"
                End Select
            End If


            ' The uplift percentage is rounded to GetInt(3) digits and followed by Chr(176), the
            ' degree sign, then the descriptive text.
            If UseMaximumUpliftQultAsPercentageOfSVE Then
                Row = Row + BinaryResources.GetInt(0) 'MAX Uplift = Percent Sigma VE 
                Table_AsData(BinaryResources.GetInt(1), Row) = "Maximum Uplift Triggered by Ultimate Limit State"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(PercentMaxUpliftSVE, BinaryResources.GetInt(3))) & Chr(176) & GeometryHelpers.ConfigTextFour & " (from plane normal to sloped ground surface) with effective weight of soil"
            End If

            If Me.IncludePileWeight > BinaryResources.GetInt(1) Then
                Row = Row + BinaryResources.GetInt(0) 'Capacity Curve Pile Weight Row if not APPLIED
                Table_AsData(BinaryResources.GetInt(1), Row) = "Consideration of Pile Weight"
                ' Only the two resource-valued weight modes have value text. Any other value above
                ' the threshold writes the label with an empty value.
                Select Case Me.IncludePileWeight
                    Case BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Apply Buoyant Weight" 'BUOYANT
                    Case BinaryResources.GetInt(3)
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Weight Separately Assigned as a Load"
                End Select

            End If

            ' The soil disturbance text comes from PileHandler.Return_String_Bearing. This row
            ' matches the heading counted under the disturbance check in the sizing pass.
            If Sect.Stages(Stage).GeneralInfo.ConsiderDisturbanceEffects Then
                If CodeTables.PileHandler IsNot Nothing Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Soil Disturbance Effects"    'heading
                    Table_AsData(BinaryResources.GetInt(0), Row) = CodeTables.PileHandler.Return_String_Bearing()
                End If

            End If

            ' The shaft friction scheme row is written on every path. Its default label is
            ' replaced for every non-helical pile, but for helical piles only when
            ' IncludeSidewallFriction is set. The value comes from Shaft_Friction_Method, and case
            ' 4 is refined further by NorlandAdjustmentMethod.
            Row = Row + BinaryResources.GetInt(0)
            Table_AsData(BinaryResources.GetInt(1), Row) = "Shaft Friction Calculation Scheme"

            If Not ShaftDraw.Pile.IsHelical() Then
                Table_AsData(BinaryResources.GetInt(1), Row) = "Nominal Shaft Friction" 'NORMAL NOT HELICAL
            Else
                If Me.IncludeSidewallFriction Then
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Torque Capacity Based Helical Calculation"
                End If
            End If

            Select Case Shaft_Friction_Method
                Case 0
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Local Due to Average Soil Properties"
                Case 1
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Shaft Diameter - depth Effect for Cohesion"
                Case 2
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Shaft Diameter - depth Effect for Cohesion and Friction Angle"
                Case 3
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Tomlinson Method for Bearing Capacity of Cohesive Soils"
                Case 4
                    Select Case NorlandAdjustmentMethod
                        Case 0
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Norlund Method without Shaft Depth Correction"
                        Case 1
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Norlund Method with" & GeometryHelpers.ConfigTextTen
                        Case 2
                            Table_AsData(BinaryResources.GetInt(0), Row) = "Norlund Method with Shaft Depth Correction"

                    End Select

                Case 5
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Implied Friction Angle Method"

                Case 6
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Zientek and Hanbury (1985)"

                Case 7
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Tomlinson (1994)"

                Case 8
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Meyerhof (1976)"
                Case 9
                    Table_AsData(BinaryResources.GetInt(0), Row) = "User Specified"
            End Select


            ' The same guarded SPT lookup as in the count decides this row, so a record that
            ' throws or is not flagged as a Texas cone adds no row in either pass. TXdotMethod
            ' values outside 0 to 2 leave the value empty.
            If UseTexasDOTcone Then
                If Not Sect.SPTindex < BinaryResources.GetInt(1) Then
                    Try
                        If CountryLookup.Project3D.SPTRecords(Sect.SPTindex).IsTexasCone = True Then
                            Row = Row + BinaryResources.GetInt(0)
                            Table_AsData(BinaryResources.GetInt(1), Row) = "Texas Cone Method"
                            Select Case Me.TXdotMethod
                                Case 0
                                    Table_AsData(BinaryResources.GetInt(0), Row) = "Classic Equations"
                                Case 1
                                    Table_AsData(BinaryResources.GetInt(0), Row) = "TEXAS DATA METHOD 2024"
                                Case 2
                                    Table_AsData(BinaryResources.GetInt(0), Row) = "TEXAS DATA METHOD 2026"
                            End Select
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

            ' The Dutch cone method row repeats the three sizing checks. The value text is picked
            ' from method 0 or the resource-valued method, and other methods leave it empty.
            If Not Me.DCP_Method <= BinaryResources.GetInt(1) Then 'Dutch Cone data 2
                If Not Sect.DCP_Index < BinaryResources.GetInt(1) Then
                    Try
                        If Not CountryLookup.Project3D.DCP_Records.Count < Sect.DCP_Index Then
                            Row = Row + BinaryResources.GetInt(0)
                            Table_AsData(BinaryResources.GetInt(1), Row) = "Dutch Cone Method"
                            Select Case Me.DCP_Method
                                Case 0
                                    Table_AsData(BinaryResources.GetInt(0), Row) = "modified Bustamante and Gianeselli (1982)"
                                Case BinaryResources.GetInt(0)
                                    Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Linear Fit to fce versus Pocket Penetrometer"
                            End Select

                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If


            ' The shaft friction inclusion row is written on every path. The detail rows below it
            ' appear only when friction is included.
            Row = Row + BinaryResources.GetInt(0)
            Table_AsData(BinaryResources.GetInt(1), Row) = "Include Shaft Friction"
            If Me.IncludeShaftFriction Then ' SHAFTFRICT  
                Table_AsData(BinaryResources.GetInt(0), Row) = "Included"
            Else
                Table_AsData(BinaryResources.GetInt(0), Row) = "Not Included"
            End If


            ' Bond mode writes one fixed row. Otherwise the primary and current reduction factors
            ' are rounded to GetInt(3) digits and suffixed with " *D".
            If Me.IncludeShaftFriction Then
                If Me.UseSoilBonds Then  'SOILSHAFTBOND
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Ultimate Shaft Bond Stress Used"
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Specified in Layers"
                Else
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Final Reduction Factor FRP"
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(DfrPrimary, BinaryResources.GetInt(3))) & " *D"

                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Final Reduction Factor FRC"
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(DfrCurrent, BinaryResources.GetInt(3))) & " *D"
                End If

                ' The multiplier rows sit inside the friction test, matching the sizing pass,
                ' which requires both flags.
                If Me.Use_AdditionalMultipliersOnShaft Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Shaft Friction Factor" & GeometryHelpers.ConfigTextTwo
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Me.MULT_Shaft_Friction, BinaryResources.GetInt(2)))
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Adhesion Factor" 'SHAFTCLASSADHESION
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Me.MULT_Shaft_Cohesion, BinaryResources.GetInt(2)))  ' SHAFTADHESION
                End If
            End If


            ' This adhesion scheme row is written on every path. Its label prefix depends on
            ' whether the pile is helical. The Adhesion_Mode cases repeat the value texts of the
            ' clay adhesion row, and mode 0 also adds "(Average)" to the label. A text change in
            ' one list has to be made in the other.
            Row = Row + BinaryResources.GetInt(0)
            Dim StringSCHEME As String = "Soil Cohesion c: Based on"
            If Not ShaftDraw.Pile.IsHelical() Then
                StringSCHEME = "Shaft Adhesion, CFS: Based on "
            End If
            Table_AsData(BinaryResources.GetInt(1), Row) = StringSCHEME & " Input and DEFAULT" & GeometryHelpers.ConfigTextSeven
            Table_AsData(BinaryResources.GetInt(0), Row) = "Adhesion Factor Calculation Method"
            Select Case Adhesion.Adhesion_Mode
                Case 0
                    Table_AsData(BinaryResources.GetInt(1), Row) = StringSCHEME & " Input and DEFAULT" & GeometryHelpers.ConfigTextSeven & " (Average)"
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Adhesion.AdhesionAtLimit1, BinaryResources.GetInt(2))) & ": Based on " & CStr(Math.Round(Adhesion.Clim1, CountryLookup.Project3D.GeneralInfo.RoundingDigits)) & CountryLookup.GeneralInfo().c & " <= Su(Cu) < " & CStr(Math.Round(Adhesion.AdhesionAtLimit2, BinaryResources.GetInt(2))) & ": " & CStr(Math.Round(Adhesion.Clim2, CountryLookup.Project3D.GeneralInfo.RoundingDigits)) & CountryLookup.GeneralInfo().c
                Case 1
                    Table_AsData(BinaryResources.GetInt(1), Row) = StringSCHEME & " Input and DEFAULT" & GeometryHelpers.ConfigTextSeven
                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Adhesion.AdhesionAtLimit1, BinaryResources.GetInt(2))) & ": Based on " & CStr(Math.Round(Adhesion.Cmult, BinaryResources.GetInt(2)))
                Case 2
                    Table_AsData(BinaryResources.GetInt(1), Row) = StringSCHEME & " Input and DEFAULT" & GeometryHelpers.ConfigTextSeven
                    ' The constant is computed exactly as in the clay adhesion row: a base value,
                    ' a replacement for the matching unit system, and the SectionModulus ratio
                    ' scaling for higher systems.
                    Dim Adhere As Double = BinaryResources.GetDouble(974)
                    If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(3) Then
                        Adhere = BinaryResources.GetDouble(2733)
                    End If
                    If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(3) Then
                        Adhere = Math.Round(BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).SectionModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(0))
                    End If

                    Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Adhere) & CountryLookup.GeneralInfo().c & ": Constant Value for All Cases"
                Case 3
                    Table_AsData(BinaryResources.GetInt(0), Row) = "AASHTO Method for Clay Shales" 'CLAYSHALES
                Case 4
                    Table_AsData(BinaryResources.GetInt(0), Row) = "FHWA Published Method (Tomlinson)"
                Case 12
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Based on Orr et al (2018)"
                Case 5
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Wright and Reese (1979)"
                Case 8
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Husain et al (2010) for API RP2A"
                Case 10
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Chow 1997 Equations"
                Case 6
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Kulhawy & Jao (1991)"
                Case 7
                    Table_AsData(BinaryResources.GetInt(0), Row) = "USACE Method"
                Case 9
                    Table_AsData(BinaryResources.GetInt(0), Row) = "FHWA Semi-Static for Clay Shales (Reese and O'Neill)"
                Case 11
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Davisson (1987) Soil to Soil Skin Friction"
                Case 13
                    Table_AsData(BinaryResources.GetInt(0), Row) = "none (tip only)"
            End Select

            If Me.UseShaftDisturbanceFactor Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Disturbance Factor"  ' SHAFTDISTURBANCEFACTOR
                ' The disturbance factor row shows ReferenceLoad rounded to GetInt(2) digits.
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(Me.ReferenceLoad, BinaryResources.GetInt(2)))
            End If

            If Me.UseLimitingEffectiveStress Then 'LIMITSVE
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Limiting Effective Stress in Soils (tons/sf)" ' LimitSVE
                ' LimitSVE is rounded to the project's RoundingDigits and followed by the unit
                ' text c.
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(LimitSVE, CountryLookup.Project3D.GeneralInfo.RoundingDigits)) & CountryLookup.GeneralInfo().c
            End If

            If LimitShaftResistanceMode > BinaryResources.GetInt(1) Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Limiting Shaft Resistance"    'Maximum Shaft Resistance Value
                ' The value starts as "Established based on" and is replaced only when the mode
                ' equals the resource value.
                Table_AsData(BinaryResources.GetInt(0), Row) = "Established based on"
                Select Case LimitShaftResistanceMode
                    Case BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(0), Row) = " (most critical parameter)"
                End Select
            End If


            If Me.SoilFrictionFromSPT > BinaryResources.GetInt(1) Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "N-SPT Corrections to Nc" & GeometryHelpers.ConfigTextTwo & ""
                Table_AsData(BinaryResources.GetInt(0), Row) = "Established based on"
                ' The case numbers are matched after the resource offset is subtracted from
                ' SoilFrictionFromSPT. Cases 0 to 4 overwrite the placeholder; others keep it.
                Select Case Me.SoilFrictionFromSPT - BinaryResources.GetInt(0)
                    Case Is = 0 'Peck, Hanson, Thornburn
                        Table_AsData(BinaryResources.GetInt(0), Row) = " Peck, Hanson, Thornburn [Clays, Cu < 2000 psf]"
                    Case Is = 1 'Terzaghi and Peck
                        Table_AsData(BinaryResources.GetInt(0), Row) = ": Terzaghi and Peck [Clays, Cu < 2000 psf]"
                    Case Is = 2 'Teng
                        Table_AsData(BinaryResources.GetInt(0), Row) = ": Teng [Clays, Su > 3000 psf]"
                    Case Is = 3 'Sokolovski
                        Table_AsData(BinaryResources.GetInt(0), Row) = ": Sokolovski [Clays Su > 8000 psf]"
                    Case Is = 4
                        Table_AsData(BinaryResources.GetInt(0), Row) = ": Nc equation"
                End Select
            End If
            If Me.Soil_EstimateSu_FromSPT Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Su in Clays Estimated from N-SPT" 'UCSPT
                Table_AsData(BinaryResources.GetInt(0), Row) = "Definition Based on Dr. Terry McGlothlin SPT Correlation" 'UCSPT
            End If
            ' The E row needs both flags, matching the combined test in the sizing pass.
            If Me.Soil_EstimateE_FromSPT And Me.PerformSettlementAnalysis Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "E in Cohesionless Soils Estimated from N-SPT" 'UCSPT
                Table_AsData(BinaryResources.GetInt(0), Row) = "Definition Based on Dr. Terry McGlothlin SPT Correlation" 'UCSPT
            End If

            ' The CPT label includes the record name at Sect.CPTindex. The value is chosen by
            ' CPT_fsSideMethod 0 to 7 and keeps the ": " default otherwise.
            If Sect.CPTindex >= BinaryResources.GetInt(1) Then
                If Not CountryLookup.Project3D.CPTRecords Is Nothing Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Cone Penetrometer Data: " & CountryLookup.Project3D.CPTRecords(Sect.CPTindex).Name 'CPT
                    Dim Text4 As String = ": "
                    Select Case CPT_fsSideMethod
                        Case Is = 0
                            Text4 = "Schmertman 1970 (Method 1)"
                        Case Is = 1
                            Text4 = "Price and Wardle (1985)"
                        Case Is = 2
                            Text4 = "Schmertman 1970 (Method 2)"
                        Case Is = 3
                            Text4 = "LCPC 1982/ Bustamente -Gianeselli 1982"
                        Case Is = 4
                            Text4 = "Tumary et al 1995"
                        Case Is = 5
                            Text4 = "Ismael and Klym 1979"
                        Case Is = 6
                            Text4 = "ConeProject"
                        Case Is = 7
                            Text4 = "dCP Equation"
                    End Select

                    Table_AsData(BinaryResources.GetInt(0), Row) = Text4
                End If
            End If

            ' The design life row shows TimeDesign in years with a suffix chosen by the corrosion
            ' approach. Approach 2 also adds an exposure-classification row built by
            ' ReturnExposureClassDescribe, which is the extra row counted under design life.
            If ExamineDesignLife AndAlso ShaftDraw.Pile.IsHelical() Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Structural Service Life for Corrosion Assessment and Design"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(TimeDesign) & " yrs"
                Select Case Me.CorrosionApproach
                    Case 0
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Considered Concrete)"
                    Case 1
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & "User Method"
                    Case 2
                        Table_AsData(BinaryResources.GetInt(0), Row) = Table_AsData(BinaryResources.GetInt(0), Row) & " (Considered Combin Effect)"

                        Row = Row + BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(1), Row) = "Exposure Classification for Zinc, Bitumen, paint, etc"
                        Table_AsData(BinaryResources.GetInt(0), Row) = Me.ReturnExposureClassDescribe(ExposureClassification)
                End Select

            End If

            ' When the separate service rows are excluded, the tip and shaft FS values are written
            ' through CStr without rounding.
            If Not IncludeIndServiceRows Then

                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Ultimate Limit State FS_Tip"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(FS_HelicalBearing)
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = " Estimated Shaft Capacity FS"
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(FS_HelicalShaft)
            End If

            If UseEC7Factors Then
                ' Set_FS_Shaft receives the table and the current Row, and writes the EC7 rows
                ' that were counted together with the EC7 flag.
                Set_FS_Shaft(Stage, Sect, ShaftDraw.Pile.PileInstallMethod, Me, Table_AsData, Row)
            End If

            If IncludeIndStrengthRows Then
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Geotechnical Analysis Method"
                ' A risk method of 0 is mapped to -1 before it is passed to ReturnDescription,
                ' Return_AverageRiskRating and Return_PHI_g_ULT. The average rating is rounded to
                ' GetInt(2) digits for display, while the unrounded value chooses the risk
                ' description.
                Dim locedit As Integer = Sect.Stages(Stage).SoilCodesReturnRiskMethod(Sect)
                If locedit = 0 Then locedit = -1
                Table_AsData(BinaryResources.GetInt(0), Row) = Me.PileRiskRating.ReturnDescription(locedit)

                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Geotechnical Pile Risk Rating"
                Dim IxR As Double = Me.PileRiskRating.Return_AverageRiskRating(locedit)
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Math.Round(IxR, BinaryResources.GetInt(2))) & ":  " & PileRiskModule.PileRiskRating.Return_RiskDescription(IxR)

                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "Ultimate Limit State FS_Shaft" & GeometryHelpers.ConfigTextTwo & ""
                Table_AsData(BinaryResources.GetInt(0), Row) = CStr(Return_PHI_g_ULT(Me.PileRiskRating, locedit)) ' FS for Shaft

            End If

            ' With CPT data, the torque factor row reads "Custom" when TorqueMethod is above the
            ' threshold. It reads "Zero" when TorqueMethod equals the threshold and the Kt
            ' capacity mode equals the resource value. Afterwards, the section rows are handed to
            ' the helical or non-helical routine with the current Row.
            If ShaftDraw.Pile.IsHelical() Then
                If Sect.UseCpt Then
                    If TorqueMethod > BinaryResources.GetInt(1) Then
                        Row = Row + BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(1), Row) = "Torque Resistance Factor"
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Custom"
                    ElseIf TorqueMethod = BinaryResources.GetInt(1) And TorqueMethodKt_CapacityMode = BinaryResources.GetInt(0) Then
                        Row = Row + BinaryResources.GetInt(0)
                        Table_AsData(BinaryResources.GetInt(1), Row) = "Torque Resistance Factor"
                        Table_AsData(BinaryResources.GetInt(0), Row) = "Zero"
                    End If
                End If
                UpdateSectionInfoHelical(Stage, Table_AsData, Row, ShaftDraw.Pile)
            Else
                UpateSectionInfoNonHelical(Stage, Table_AsData, Row, ShaftDraw.Pile)
            End If
            'CYCLE PY AND NONLINEAR

            If IncludeLateralRows Then
                ' The lateral block writes P-Y, rotation, cyclic and stiffness rows in turn, plus
                ' optional multiplier and maximum-load rows. Each starts Table_Strix at a default
                ' and replaces it when the corresponding Multipliers flag is set.
                Row = Row + BinaryResources.GetInt(0)
                Table_AsData(BinaryResources.GetInt(1), Row) = "P-Y Curves"
                Table_Strix = "No-Based on P-Y Curves"
                If Sect.Stages(Stage).GeneralInfo.Multipliers.AnalysisType = BinaryResources.GetInt(0) Then Table_Strix = "No-Based on User Defined P-Y Curves"
                Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix

                Row = Row + BinaryResources.GetInt(0)
                Table_Strix = "Not Modeled as Fixed for Rotation"
                Table_AsData(BinaryResources.GetInt(1), Row) = "Rotation at Pile Head"
                If Sect.Stages(Stage).GeneralInfo.Multipliers.HeadIsFixedForRotation Then Table_Strix = "Modeled as Fixed for Rotation"
                Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix

                Row = Row + BinaryResources.GetInt(0)
                Table_Strix = "Not Included"
                Table_AsData(BinaryResources.GetInt(1), Row) = "Cyclic Loading"
                ' With cyclic loading, the cell shows NoCycles followed by " cycles".
                If Sect.Stages(Stage).GeneralInfo.Multipliers.IsCyclicLoading Then Table_Strix = CStr(Sect.Stages(Stage).GeneralInfo.Multipliers.NoCycles) & " cycles"
                Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix

                If Sect.Stages(Stage).GeneralInfo.Multipliers.UsePYmultipliers Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Multipliers to PY Curves"
                    Table_AsData(BinaryResources.GetInt(0), Row) = "Ability to impose multipliers on existing PY parameters. "
                End If

                Row = Row + BinaryResources.GetInt(0)
                Table_Strix = "No"
                Table_AsData(BinaryResources.GetInt(1), Row) = "Nonlinear Stiffness"
                If Sect.Stages(Stage).GeneralInfo.Multipliers.NonLinearPile Then Table_Strix = "Yes, Considers Variation in EI bending stiffness"
                Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix

                ' The primary horizontal load is shown unless it is smaller than the magnitude of
                ' the secondary load, in which case the secondary value is shown with its sign
                ' kept. For example, primary 5 and secondary -8 give 5 < 8, so the cell reads -8
                ' followed by the force unit text b.
                If If(ShaftDraw.MyLoads.HorizontalXPrimary(Stage) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(ShaftDraw.MyLoads.HorizontalXSecondary(Stage) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                    Row = Row + BinaryResources.GetInt(0)
                    Table_Strix = CStr(Math.Round(ShaftDraw.MyLoads.HorizontalXPrimary(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    If ShaftDraw.MyLoads.HorizontalXPrimary(Stage) < Math.Abs(ShaftDraw.MyLoads.HorizontalXSecondary(Stage)) Then
                        Table_Strix = CStr(Math.Round(ShaftDraw.MyLoads.HorizontalXSecondary(Stage), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    End If
                    Table_AsData(BinaryResources.GetInt(1), Row) = "Maximum Lateral Load on Single Pile"
                    Table_AsData(BinaryResources.GetInt(0), Row) = Table_Strix & ": " & CountryLookup.GeneralInfo().b
                End If
            End If


            If IncludeIndStrengthRows Then
                ' The risk rating details are appended last, starting from the final Row. The
                ' strength additions in the sizing pass must leave room for what EmbedTable
                ' writes.
                Me.PileRiskRating.EmbedTable(Table_AsData, Row)
            End If


        End Sub


    End Class


End Module
