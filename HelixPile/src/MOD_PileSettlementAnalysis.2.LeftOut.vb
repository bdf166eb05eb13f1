' Computes stage-by-stage axial capacities for piles and routes each pile family to its own
' capacity routine. The shared PileAnalysisCalculator state flows through the HelicalPileResults
' object RES. The stage driver sizes the RES arrays and one formula log per stage, works out
' unbraced lengths, and then calls the capacity routine for every stage. The torque entry point
' repeats the helical path for stage 0 only. CalculateCapacities_Helical picks the factors of
' safety, fills the geotechnical values through the plate and stress-point routines, works out the
' structural allowable, and stores the lower of the structural and geotechnical values for
' compression and tension.
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_Pier
Imports HelixPile.MOD_Tiebacks
Imports HelixPile.MOD_XmlResults
Imports HelixPile.MODsoils
Imports Microsoft.Office.Interop.Word

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator


#Region "BEARING CAPACITY HELICAL PILES"


        Public Sub CalculateSupportCapacitiesDepthAnalysis(ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As Helical_Pile,
                                                   ByRef tempSoils As List(Of EarthPressure.SoilLayer2),
                                                   ByRef MyXL() As FormulaFormatting.FractionBuilder,
                                                   ByRef RES As HelicalPileResults, ByRef MyB As BoringHelpers.Boring, ByRef nStages As Integer,
                                                   ByRef HA As List(Of Helical_Analysis_Settings),
                                                   ByRef MyAxLoads As LoadGroup,
                                                   ByRef OptionLimitSVEtopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator, OptIncludeExternalRC As Boolean)

            ' The depth-profile results are cleared first, so a GeneralType outside 0 to 2 leaves
            ' them as Nothing rather than keeping values from an earlier run.
            RES.FdepthCOMP = Nothing
            RES.FdepthCOMP_ULT = Nothing
            RES.FdepthTEN = Nothing
            RES.FdepthTEN_ULT = Nothing
            RES.Zdepth = Nothing


            ' Types 0 and 2 share the non-helical depth routine, and only type 1 takes
            ' OptIncludeExternalRC. Every branch takes its depth range and step from the first
            ' settings entry, HA(0), whatever the stage count.
            Select Case SP.GeneralType
                Case 0
                    CalculateSupportCapacityDepthAnalysisNH(tempSoils, SP, HA(0).MaxDepth, HA(0).DeltaDepth, RES, HA, DS, MyAxLoads, OptionLimitSVEtopOfPile, P3, MyTrapLoads)
                Case 1
                    CalculateSupportCapacityDepthAnalysis(tempSoils, SP, HA(0).MaxDepth, HA(0).DeltaDepth, RES, HA, DS, MyAxLoads, OptionLimitSVEtopOfPile, P3, MyTrapLoads, OptIncludeExternalRC)
                Case 2
                    CalculateSupportCapacityDepthAnalysisNH(tempSoils, SP, HA(0).MaxDepth, HA(0).DeltaDepth, RES, HA, DS, MyAxLoads, OptionLimitSVEtopOfPile, P3, MyTrapLoads)
            End Select

        End Sub

        Public Sub CalculateCapacitiesBase(ByRef P3 As CountryLookup.ProjectModel, ByRef DS As SummaryTableBuilder.DesignSection,
                                       ByRef HP() As Helical_Anchor, ByRef MyB As BoringHelpers.Boring,
                                       ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                       ByRef MyXL() As FormulaFormatting.FractionBuilder,
                                       ByRef SP As Helical_Pile,
                                       ByRef RES As HelicalPileResults, ByRef nST As Integer,
                                       ByRef HA As List(Of Helical_Analysis_Settings), ByVal OptionLimitSVEtoTopOfPile As Boolean, ByVal OptIncludeExternalRC As Boolean,
                                   Optional ByRef PRED_Axial1 As List(Of Double) = Nothing, Optional ByRef PRED_SIDE1 As List(Of Double) = Nothing)

            ' N is the last stage index, so every loop below runs N + 1 times, and PRED_Axial1 and
            ' PRED_SIDE1, when given, need at least N + 1 entries.
            Dim N As Integer = nST
            Dim NTrapped As Integer
            ' NTrapped is the highest HA index any stage may use. Example: HA has 3 entries and
            ' the section has 5 stages, so NTrapped = 2 and stages 2 to 4 all read HA(2).
            If HA.Count - 1 <= DS.GetNumberOfStages() Then
                NTrapped = HA.Count - 1
            Else
                NTrapped = DS.GetNumberOfStages() ' Last entry repeats in case of trapping filled data in HA list.
            End If
            ' One formula log per stage (indices 0 to N), each started empty, so every stage's
            ' calculation text is kept apart.
            ReDim MyXL(N)
            For I = 0 To N
                MyXL(I) = New FormulaFormatting.FractionBuilder
            Next
            ' IPLATES stays -1 for non-helical piles. For helical piles it is the upper bound of
            ' MyPlates after the plates are repositioned, and it sizes the per-plate result
            ' arrays.
            Dim IPLATES As Integer = -1
            If SP.IsHelical Then
                SP.GeneratePlatePositions(OptIncludeExternalRC)
                IPLATES = SP.MyPlates.GetUpperBound(0)
            End If
            RES.Redim_ResultsNstages(nST, True, IPLATES)


            ' Unbraced lengths are computed after the result arrays are sized and before any
            ' capacity call, so each stage routine can use them.
            CalculateUnbracedLengths(DS, nST, SP, RES)

            ' Pile weight is reset before the per-stage loops; the shown code does not add to it
            ' afterwards.
            SP.PileWeight = 0
            Select Case SP.GeneralType
                Case 0
                    For I = 0 To N

                        ' Without prediction lists the axial and side factors default to 1.
                        Dim RT As Double = 1, RTgeotech As Double = 1
                        If PRED_Axial1 IsNot Nothing Then RT = PRED_Axial1(I)
                        If PRED_SIDE1 IsNot Nothing Then RTgeotech = PRED_SIDE1(I)

                        CalculateCapacities_NH(P3, DS, I, HP, MyB, MySoils, MyXL(I), HA(Math.Min(I, NTrapped)), SP, RES, OptionLimitSVEtoTopOfPile, RT, RTgeotech)
                    Next
                Case 1 'Helical Pile
                    Dim RT, RTSide As Double
                    For I = 0 To N
                        RT = 1 : RTSide = 1
                        If PRED_Axial1 IsNot Nothing Then RT = PRED_Axial1(I)
                        If PRED_SIDE1 IsNot Nothing Then RTSide = PRED_SIDE1(I)
                        ' Corrosion thickness for the stage is set before the helical capacity
                        ' call, which reads the same anchor HP(SP.Index) and RES.
                        CalculateCorrosionThickness(I, HP(SP.Index), HA(Math.Min(I, NTrapped)), SP, RES)
                        CalculateCapacities_Helical(P3, DS, SP, HA(Math.Min(I, NTrapped)), I, HP, MyB, MySoils, MyXL(I), RES, OptionLimitSVEtoTopOfPile, False, RT, RTSide)
                    Next

                Case 2 'Stone Column
                    Dim RT, RTSide As Double
                    For I = 0 To N
                        ' Stone columns default the side factor to 0.02 rather than 1 when
                        ' PRED_SIDE1 is not supplied.
                        RT = 1 : RTSide = 0.02
                        If PRED_Axial1 IsNot Nothing Then RT = PRED_Axial1(I)
                        If PRED_SIDE1 IsNot Nothing Then RTSide = PRED_SIDE1(I)
                        CalculateCapacities_StoneColumn(P3, DS, I, HP, MyB, MySoils, MyXL(I), HA(Math.Min(I, NTrapped)), SP, RES, OptionLimitSVEtoTopOfPile, RT, RTSide)
                    Next

            End Select

        End Sub

        Public Sub CalculateCapacitiesForTorque(ByRef P3 As CountryLookup.ProjectModel, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                                            ByRef HP() As Helical_Anchor,
                                            ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                            ByRef SP As Helical_Pile,
                                            ByRef HA As Helical_Analysis_Settings, ByRef RES As HelicalPileResults, ByVal OptionLimitSVEtoTopOfPile As Boolean)


            ' The torque check always places plates without external RC. Its plate upper bound
            ' comes from the global HelicalAnchors list, not from MyPlates.
            Dim IPLATES As Integer = -1
            If SP.IsHelical Then
                SP.GeneratePlatePositions(False)
                IPLATES = ModMain.HelicalAnchors(SP.Index).GetNumberOfPlates - 1

            End If
            ' The stage count is read from RES.IsActive before Redim_ResultsNstages is called with
            ' zero stages. Unbraced lengths are then computed over that full count, while
            ' capacities are computed for stage 0 only.
            Dim nStages As Integer = RES.IsActive.GetUpperBound(0)
            RES.Redim_ResultsNstages(0, True, IPLATES)


            CalculateUnbracedLengths(DS, nStages, SP, RES)


            CalculateCorrosionThickness(0, HP(SP.Index), HA, SP, RES)
            ' A throwaway formula log is used, so the torque check's calculation text is not kept.
            Dim MyXL As New FormulaFormatting.FractionBuilder
            ' IsExaminingTorque = True turns off ISETUP in the helical routine. The prediction
            ' factors keep their default of 1.
            CalculateCapacities_Helical(P3, DS, SP, HA, 0, HP, MyB, MySoils, MyXL, RES, OptionLimitSVEtoTopOfPile, True)

        End Sub


        Public Sub CalculateCapacities_Helical(ByRef P3 As CountryLookup.ProjectModel, ByRef DS As SummaryTableBuilder.DesignSection,
                                               ByRef SP As Helical_Pile, ByRef HA As Helical_Analysis_Settings,
                                               ByRef MyN As Integer, ByRef HP() As Helical_Anchor,
                                               ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef MyXL As FormulaFormatting.FractionBuilder,
                                               ByRef RES As HelicalPileResults, ByVal OptionLimitSVEtoTopOfPile As Boolean,
                                              Optional ByVal IsExaminingTorque As Boolean = False,
                                              Optional ByRef PRED_Axial As Double = 1, Optional ByRef PRED_SIDE As Double = 1)


            ' TB is passed uninitialised to the plate-strength routines.
            Dim TB As Calculations.Tieback
            Dim JN As Integer = DS.Return_UserCodeIndex
            Dim tSoilCase As New SoilCodeDefaults.SoilCodeSet
            tSoilCase.ResetCases(0)
            ' BFS and SFS start at 1 but are always replaced just below by the section's shaft and
            ' bearing factors for this stage.
            Dim BFS As Double = 1.0, SFS As Double = 1.0, PHI_NON_REDUNANT As Double = 1.0
            If DS.Stages(MyN).UseMultipleCodes Then
                PHI_NON_REDUNANT = 1
            ElseIf DS.Stages(MyN).SoilCode_Use Then
                If PHI_NON_REDUNANT <= 0 Then PHI_NON_REDUNANT = 1
            End If
            SFS = DS.Return_FS_ShaftHelical(MyN, DS, SP.ShaftIsGrouted, HA)
            BFS = DS.Return_FS_BearingHelical(MyN, DS, HA)

            MyXL.Add_SimpleText("Calculate pile capacities for stage : " & DS.Stages(MyN).Name)
            MyXL.Add_SimpleEqual("FS", "SHAFT.RESISTANCE", Math.Round(SFS, 3), " (geotechnical)")
            MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(BFS, 3), " (geotechnical)")
            Dim ISETUP As Boolean = True
            ' ISETUP is passed to SetPlate_Strengths and is False only during a torque check.
            If IsExaminingTorque Then ISETUP = False

            Dim IsStiffness As String

            ' MZ is the number of pile mesh segments: one per 0.25 length units of Lfix + Lfree.
            ' Example: Lfix + Lfree = 10.1 gives 40.4, stored as 40 in the Integer.
            Dim MZ As Integer = 10
            MZ = (SP.Lfix + SP.Lfree) / 0.25
            ' For other unit systems, the 0.25 step is scaled by the ratio of length conversion
            ' factors so the segment size stays physically the same.
            If DS.ProjectInfo.UnitSystem > 1 Then
                MZ = (SP.Lfix + SP.Lfree) / (0.25 * UnitConvert(0).L / UnitConvert(DS.ProjectInfo.UnitSystem - 1).L)
            End If
            ' Clamped to the range minmeshPile to MaxMeshPile. A user-defined mesh, and then
            ' ModelType 1 (using SP.nfFEM), override the clamped value in that order.
            MZ = Math.Min(MaxMeshPile, Math.Max(MZ, minmeshPile))
            If DS.userMesh Then MZ = DS.MeshNpilepy
            If DS.ModelType = 1 Then MZ = SP.nfFEM

            ' Inactive stages only get ResultsExist = False, and all their capacity entries are
            ' left as they were.
            If RES.IsActive(MyN) Then
                ' Equations 2 and 7 need an SPT record. Without one, BearingCapEquation on HA is
                ' set to 1 before the strength routines run, and the user is warned by a message
                ' box and in the log.
                If HA.BearingCapEquation = 2 Or HA.BearingCapEquation = 7 Then
                    If DS.SPTindex < 0 Then
                        MsgBox("SPT Record not defined for design section: " & DS.Name &
                        ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("SPT Record not defined for design section: " & DS.Name &
                        ", analysis method switched to Meyerhoff/Hansen")
                        HA.BearingCapEquation = 1
                    End If
                End If
                ' Equation 3 needs a valid CPT index within the project's CPT record list, or
                ' falls back to equation 1 in the same way.
                If HA.BearingCapEquation = 3 Then
                    If DS.CPTindex < 0 Or DS.CPTindex > MOD_3D_Project.Project3D.CptRecords.Count - 1 Or MOD_3D_Project.Project3D.CptRecords.Count = 0 Then
                        MsgBox("CPT Record not defined for design section: " & DS.Name &
                        ", analysis method switched to Meyerhoff/Hansen", vbOKOnly, "DeepEX: Warning")
                        MyXL.Add_SimpleText("CPT Record not defined for design section: " & DS.Name &
                        ", analysis method switched to Meyerhoff/Hansen")
                        HA.BearingCapEquation = 1
                    End If
                End If
                'Below updates tsoilcase based on MyN soil information.
                DS.Return_TempUserCode(MyN, JN, tSoilCase)


                ' For non-redundant piles, the bearing FS is divided by the code's PHI before the
                ' strength routines use it. Example: BFS 2.0 with PHI 0.8 becomes 2.5.
                If SP.IsNotRedundant Then
                    If tSoilCase.Cases(0).HasAdditionalPHIforNonRedundantPiles Then
                        MyXL.Add_SimpleText("Pile is nonredundant")
                        MyXL.Add_SimpleEqual(GREEK_PHI, "non-redundant", Math.Round(tSoilCase.Cases(0).PHI_NON_REDUNDANT_PILES, 3), " applied on bearing FS")
                        BFS = BFS * (1 / tSoilCase.Cases(0).PHI_NON_REDUNDANT_PILES)
                        MyXL.Add_SimpleEqual("FS", "BEARING.RESISTANCE", Math.Round(BFS, 3), " (geotechnical)")
                    End If

                End If
                ' Helical piles get per-plate strengths and stress points. Other piles get a
                ' single tip plate and the non-helical stress points, which take PRED_SIDE.
                If SP.IsHelical Then
                    SetPlate_Strengths(MyN, DS.Stages(MyN), HP(SP.Index), TB, SP, MyB, DS.Stages(MyN).WaterData, DS.ProjectInfo.UnitSystem, MySoils, tSoilCase, DS, BFS, SFS, RES.PallGEO(MyN), DS.UseCustomLineMode, False, SP, HA, RES, P3, ISETUP)
                    SetAllStressPoints(P3, MyN, MyB, MZ, MySoils, tSoilCase, DS, HA.UseSoilBonds, DS.UseCustomLineMode, False, IsStiffness, RES.StressPoints(MyN), SFS, BFS, MyXL, SP, HA, RES, OptionLimitSVEtoTopOfPile, IsExaminingTorque)
                Else
                    'For Non helical
                    SetTipPlate_StrengthsNH(P3, MyN, DS.Stages(MyN), TB, SP, MyB, DS.Stages(MyN).WaterData, DS.ProjectInfo.UnitSystem, MySoils, tSoilCase, DS, BFS, SFS, RES.PallGEO(MyN), DS.UseCustomLineMode, False, HA, RES, 1)
                    SetAllStressPointsNH(P3, MyN, MyB, MZ, MySoils, tSoilCase, DS, HA.UseSoilBonds, DS.UseCustomLineMode, False, IsStiffness, RES.StressPoints(MyN), SFS, BFS, MyXL, SP, HA, RES, OptionLimitSVEtoTopOfPile, PRED_SIDE, False)
                End If


                ' ZW is the structural design stress factor. It comes from the selected building
                ' code when PileSTRcode is 0 or higher. Otherwise it uses the tieback allowable,
                ' which the stage's user FS replaces when set.
                Dim ZW As Double
                If HA.PileSTRcode >= 0 Then
                    MyXL.Add_SimpleText("Allowable stress factor selected according to building code: " & BuildingCodeTables.Standards(HA.PileSTRcode).CodeName)
                    ZW = BuildingCodeTables.Standards(HA.PileSTRcode).ReturnDesignAlpha(1, DS.ProjectInfo,
                                                                                HP(SP.Index).Fy, SP, HP(SP.Index).Dp, 2, False, "f", "y", MyXL)
                Else
                    ZW = HA.MyTB.AllSTR
                    If DS.Stages(MyN).Use_UserTiebackSTRFS Then ZW = DS.Stages(MyN).FS_TiebackSTR
                End If
                MyXL.Add_SimpleEqual(GREEK_ALPHA, "DES.STR", Math.Round(ZW, 3), " design stress factor for structural section.")
                MyXL.Add_SimpleEqual("Q", "y.Shaft", Math.Round(HP(SP.Index).Qshaft, MOD_3D_Project.Project3D.GeneralInfo.RoundF),
                                     MOD_3D_Project.Project3D.GeneralInfo.UnitF & ", shaft yield strength (without buckling)")
                MyXL.Add_SimpleEqual("Q", "ULT.Shaft", Math.Round(HP(SP.Index).QuT, MOD_3D_Project.Project3D.GeneralInfo.RoundF),
                                     MOD_3D_Project.Project3D.GeneralInfo.UnitF & ", shaft ultimate strength (without buckling)")
                ' The ultimate structural capacity is the shaft yield strength Qshaft, not QuT.
                RES.PultSTR(MyN) = HP(SP.Index).Qshaft
                ' The allowable is the lower of yield times ZW and ultimate times ZW times 5/6.
                ' Example: Qshaft 100, QuT 150, ZW 0.6 gives min(60, 75) = 60.
                RES.PallSTR(MyN) = Math.Min(HP(SP.Index).Qshaft * ZW,
                                                HP(SP.Index).QuT * ZW * 0.5 / 0.6)
                MyXL.Add_TwoParameterMultiply("P", "DES.CAP.STR.1", "Q", "y.Shaft", GREEK_ALPHA, "DES.STR", Math.Round(HP(SP.Index).Qshaft * ZW, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                MyXL.Add_TwoParameterMultiply("P", "DES.CAP.STR.2", "Q", "ULT.Shaft", "0.833 " & GREEK_ALPHA, "DES.STR", Math.Round(HP(SP.Index).QuT * ZW * 0.5 / 0.6, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF & " (0.833 =5/6 approximate adjustment)")
                MyXL.Add_TwoParameterMinComma("P", "DES.CAP.STR", "P", "DES.CAP.STR.1", "P", "DES.CAP.STR.2", Math.Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)

                ' The corrosion check runs after the structural capacities are set and before the
                ' overall minimums below are taken.
                If HA.ExamineDesignLife Then
                    CalculateCapacityDueToCorrosion(MyN, HP(SP.Index), MyXL, RES)
                End If

                ' Overall capacities are the lower of structural and geotechnical. PallGEO,
                ' PultGEO and their tension counterparts are not set in this method, so they must
                ' already be filled, for example by the strength routines above.
                RES.Pall(MyN) = Math.Min(RES.PallSTR(MyN), RES.PallGEO(MyN))
                RES.Pult(MyN) = Math.Min(RES.PultSTR(MyN), RES.PultGEO(MyN))

                ' Structural tension capacity is taken equal to compression capacity, so only the
                ' geotechnical side can make tension differ.
                RES.PultSTRtension(MyN) = RES.PultSTR(MyN)
                RES.PallSTRtension(MyN) = RES.PallSTR(MyN)
                RES.PallTension(MyN) = Math.Min(RES.PallSTRtension(MyN), RES.PallGEOtension(MyN))
                RES.PultTension(MyN) = Math.Min(RES.PultSTRtension(MyN), RES.PultGEOtension(MyN))

                ' The flag is set only after every stage capacity above has been stored.
                RES.ResultsExist(MyN) = True
            Else
                RES.ResultsExist(MyN) = False
            End If


        End Sub


#End Region


    End Class
End Module
