Partial Module CalculationModule

    Partial Public Class CommandHandler

#Region "Foundation Design"

        ''' <summary>
        ''' Works on the parent of DS, not on DS itself. After a Yes on the prompt it runs the full
        ''' redesign on that parent. It then writes msg2 to a report file named from the project
        ''' file name and the parent index, and opens that file in an external program. Answering No
        ''' changes nothing.
        ''' </summary>
        Public Sub OptimizeDesignSections(ByRef FDS() As SummaryTableBuilder.DesignSection, ByRef DS As Integer, ByRef BoreLogs As CountryLookup.ProjectModel)

            ' Every later index depends on this resolved parent index: the redesign target, the
            ' text in msg2 and the report file name. A call made from a child section therefore
            ' acts on its parent.
            Dim DS_Parent As Integer = MOD_DesignSection.GetMyDSparent(FDS, DS)
            Dim msg0 As String, msg1 As String, msg2 As String
            msg1 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3366))
            msg0 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2258))

            ' msg2 holds the parent index and the parent's name from BoreLogs.DesignSections. It
            ' is handed to the redesign call and is later the exact text written to the report.
            msg2 = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3367)) & CStr(DS_Parent) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(3368)) & BoreLogs.DesignSections(DS_Parent).Name & TextDecoder.Decode("", 59526)

            ' msg1 is the question and msg0 the box title; only MsgBoxResult.Yes goes on.
            If MsgBox(msg1, MsgBoxStyle.YesNo, msg0) = MsgBoxResult.Yes Then
                Call RedesignHelpers.Redesign_DesignSection_All(FDS(DS_Parent), FDS(DS_Parent).AnalysisSettings, DS_Parent, msg2, BoreLogs, False)

                ' Closing the file number first frees it, because VB's FileOpen raises an error
                ' when the number is still open.
                FileClose(BinaryResources.GetInt(382))
                Dim ReportPath As String = FileUtilities.GetDeepEXDocumentsFolder()
                ' The path is the documents folder, the decoded fragments,
                ' UnitConversions.FileNameZ and the parent index. The index in the name keeps the
                ' reports of different parent sections apart.
                ReportPath = ReportPath & TextDecoder.Decode("", 57754) & UnitConversions.FileNameZ & TextDecoder.Decode("", 60651) & CStr(DS_Parent) & TextDecoder.Decode("", 63696)
                ' OpenMode.Output creates the file or truncates an existing one, so a new run for
                ' the same parent replaces the earlier report.
                FileOpen(BinaryResources.GetInt(382), ReportPath, OpenMode.Output)
                PrintLine(BinaryResources.GetInt(382), msg2)
                FileClose(BinaryResources.GetInt(382))

                ' Quoting the path keeps it as a single argument when the folder or file name
                ' contains spaces. Start returns at once and does not wait for the viewer to
                ' close.
                Dim ReportViewer As New Process() With {.StartInfo = New ProcessStartInfo(TextDecoder.Decode("", 57573), ControlChars.Quote & ReportPath & ControlChars.Quote)}
                ReportViewer.Start()
            End If

        End Sub

        Public Sub HandleOptimizeWallEmbedment(ByRef msg As VoiceCommands.ReasonData, ByRef WDS() As SummaryTableBuilder.DesignSection, ByRef DS As Integer, ByRef BoreLogs As CountryLookup.ProjectModel)

            Dim ToeIndex As Integer = -1

            ' When both support codes are present, the second test runs last and ToeIndex ends as
            ' 1.
            If msg.SupportCodes.Contains(BinaryResources.GetInt(377)) Then ToeIndex = 0
            If msg.SupportCodes.Contains(BinaryResources.GetInt(829)) Then ToeIndex = 1

            ' With neither code present ToeIndex is still -1, and Math.Max lifts it to 0. The
            ' optimizer therefore always receives 0 or 1.
            ToeIndex = Math.Max(ToeIndex, 0)

            ' The optimizer writes through this LogFile, so StartFile must run before the call and
            ' CloseFile after it. An exception inside the optimizer skips CloseFile.
            Dim WriteToReportFile As New FileUtilities.LogFile
            Call WriteToReportFile.StartFile(DS)
            Call OptimizeWallEmbedment(WDS(DS), ToeIndex, DS, WriteToReportFile, BoreLogs)
            Call WriteToReportFile.CloseFile()

        End Sub

        ''' <summary>
        ''' Does nothing unless FDS.UseConventional is True. Otherwise it builds fresh working state
        ''' and hands it to ToeEmbedmentOptimizer.Optimize_ToeEmbedment, together with the section's
        ''' boring, its analysis settings and the open log file.
        ''' </summary>
        Public Sub OptimizeWallEmbedment(ByRef FDS As SummaryTableBuilder.DesignSection, ByRef ToeIndex As Integer, ByRef DS As Integer, ByRef WriteToReportFile As FileUtilities.LogFile, ByRef BoreLogs As CountryLookup.ProjectModel)

            If FDS.UseConventional Then
                Dim OptimizeEmbedment As New SoilSpringSetup.ToeEmbedmentOptimizer

                Dim MaxCalcLevel As Integer = 0, L As Integer, MyS As Integer = -1

                L = FDS.GetNumberOfWalls
                ' In a VB Dim the bound is the upper index, so GetNumberOfStages = 3 gives four
                ' slots, 0 to 3. Each slot is preset to -1 before the optimizer sees the array.
                Dim CALNEEDED(FDS.GetNumberOfStages) As Integer
                For i = 0 To CALNEEDED.GetUpperBound(0)
                    CALNEEDED(i) = -1
                Next

                Dim X As Integer
                Dim AllWalls_Old_List As List(Of EarthPressure.SoilLayer2)
                AllWalls_Old_List = New List(Of EarthPressure.SoilLayer2)
                ' Each sleeve is copied into a new SoilLayer2 with both CopyTo flags False, so the
                ' optimizer works on this list of copies. The same list is passed in two argument
                ' positions below.
                For X = 0 To BoreLogs.Sleeves.Count - 1
                    AllWalls_Old_List.Add(New EarthPressure.SoilLayer2(False))
                    Call BoreLogs.Sleeves(X).CopyTo(AllWalls_Old_List(X), False, False)
                Next

                Dim CS_defl_DatumNew As New SoilCodeDefaults.SoilCodeSet
                ' The optimizer receives a code set freshly reset by Reset_SoilCode rather than
                ' one carried over from earlier work.
                Call SoilCodeDefaults.Reset_SoilCode(CS_defl_DatumNew)

                ' These controls are created unattached and never shown. They only fill the
                ' optimizer's control parameters, and nothing here reads them afterwards.
                Dim Default_CS_Defl As New System.Windows.Forms.TextBox
                Dim Front_CS_Defl As New System.Windows.Forms.TextBox
                Dim BC_CS_Defl As New System.Windows.Forms.ProgressBar

                ' MyS starts at -1 and MaxCalcLevel at 0. Both are passed ByRef, so after the call
                ' they hold whatever the optimizer leaves in them.
                Call OptimizeEmbedment.Optimize_ToeEmbedment(BoreLogs.Borings(FDS.BoringIndex), FDS.AnalysisSettings, ToeIndex, AllWalls_Old_List, CS_defl_DatumNew, FDS, Default_CS_Defl, MyS, DS, Front_CS_Defl, BC_CS_Defl, MaxCalcLevel, FDS.UseCustomLineMode, Nothing, CALNEEDED, AllWalls_Old_List, WriteToReportFile, BoreLogs)

            End If

        End Sub

        ''' <summary>
        ''' Builds one soil for a single SPT reading at SoilDepth, starting from a copy of
        ''' Soil_Default. It then refines friction, undrained strength, OCR and stiffness or unit
        ''' weight. Each step runs only when the matching SoilSample flag allows it, and the Su and
        ''' OCR steps also require certain soil types. The result is a new object; Soil_Default is
        ''' only read.
        ''' </summary>
        Public Function EstimateSoilFromSPT(ByRef FDS As SummaryTableBuilder.DesignSection, ByRef BL As BoringHelpers.Boring, ByRef SoilType As Integer, ByRef SSPT As SoilModule.SoilSample, ByRef SPTvalue As Double, ByRef SoilDepth As Double, ByRef Soil_Default As EarthPressure.SoilLayer2, ByRef AllWalls As List(Of EarthPressure.SoilLayer2), ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogs As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2
            '
            Dim TempSoil As New EarthPressure.SoilLayer2(False)
            TempSoil.SoilType = SoilType

            ' Layers is indexed from 1 here, so Layers(1).EL is the boring's top elevation. For
            ' example, a top of 100 and a depth of 4 give SoilEL = 96.
            Dim SoilEL As Double = BL.Layers(1).EL - SoilDepth

            Soil_Default.CopyTo(TempSoil, False, False)
            ' Model is set after CopyTo so that the copy cannot overwrite it.
            TempSoil.Model = 1

            Dim CS_defl_Datum As New SoilCodeDefaults.SoilCodeSet
            Call SoilCodeDefaults.Reset_SoilCode(CS_defl_Datum)

            Dim SS As New SptAnalysis.BoringRecord()
            ' The record gets three points: one at SoilEL and one at the constant at index 17
            ' above and below it, all carrying the same SPT value. The elevation-based estimates
            ' below therefore see only this one reading.
            ReDim SS.Points(2)
            SS.Points(0).Z = SoilEL - BinaryResources.GetDouble(17)
            SS.Points(1).Z = SoilEL
            SS.Points(2).Z = SoilEL + BinaryResources.GetDouble(17)
            SS.Points(0).SPT = SPTvalue
            SS.Points(1).SPT = SPTvalue
            SS.Points(2).SPT = SPTvalue
            Dim WtrEl As Double = FlowBoundaryHelpers.Water_EL(0, BL.X, FDS, 0, Nothing)

            ' The depth term is floored by Math.Max at the constant at index 8. It is then scaled
            ' by the first wall's groundwater height and by ProjectInfo.Gap, and the product goes
            ' to SVE.
            Dim TempUnitSoilWeight As Double = Math.Max(WtrEl - SoilDepth, BinaryResources.GetDouble(8)) * FDS.Walls(0).GroundWater.Height * FDS.ProjectInfo.Gap
            ' v_m, from SVE for this depth and water elevation, is an input to every estimate
            ' below.
            Dim v_m As Double = SurfaceCalculations.SVE(NewSoilProFile, 0, BL.X, SoilDepth, WtrEl, TempUnitSoilWeight, BL, True, FDS.ProjectInfo.UnitSystem, AllWalls, FDS, False, FDS.UseCustomLineMode, CS_defl_Datum, False, BoreLogs)

            'Estimate Soil Friction
            Dim dl As Double, dr As Double, meanD As Double
            ' With an SptCount of zero, the friction angle keeps the value copied from
            ' Soil_Default.
            If SSPT.SptCount > 0 Then
                Dim CS_frict_Datum_Opt As New FormulaFormatting.FractionBuilder()
                TempSoil.FrictionAngle = SS.SetFrictionAtElevation(SoilEL, TempSoil, v_m, CS_defl_Datum, SSPT.SptCount, False, FDS.ProjectInfo, CS_frict_Datum_Opt, dl, meanD, dr, 0)
            End If

            'Estimate Soil Su
            If SSPT.IsSaturated AndAlso SoilType = 1 Then
                ' Runs only for saturated samples with SoilType 1. The type is forced to 1 before
                ' the strength call, and the resulting Su is divided by ProjectInfo.Offset.
                Dim CS_Su_Datum_Opt As New FormulaFormatting.FractionBuilder
                TempSoil.SoilType = 1
                TempSoil.UndrainedShearStrength = SS.SetUndrainedStrengthAtElevation(SoilEL, TempSoil, v_m, CS_defl_Datum, CS_Su_Datum_Opt, FDS.ProjectInfo) / FDS.ProjectInfo.Offset
                ' The plasticity index comes from the SPT value alone. It drives the
                ' constant-volume friction angle, which is rounded to one decimal.
                Dim PI_Z As Double = SS.PlasticityIndexClaySPT(SPTvalue)
                TempSoil.ConstantVolumeFrictionAngle = Math.Round(EarthPressure.Soil_EST_FRcvClays(PI_Z, True), 1)
                ' FRpeak is derived from the constant-volume angle in four steps. The angle is
                ' scaled by the constants at indices 10 and 90, its tangent is divided by the
                ' constant at index 83, the arctangent is taken, and the result is scaled back and
                ' rounded to one decimal.
                TempSoil.FRpeak = Math.Round(Math.Atan(Math.Tan(TempSoil.ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(83)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 1)
            End If

            'Estimate OCR
            If SSPT.IsCohesive AndAlso (SoilType = 0 Or SoilType = 3 Or SoilType = 2) Then
                ' Runs only for cohesive samples of types 0, 3 or 2. ZC receives an output of
                ' SetOCRatElevation, and v_m is passed in two argument positions.
                Dim CS_OCR_Datum_Opt As New FormulaFormatting.FractionBuilder
                Dim ZC As Double
                TempSoil.OCR = SS.SetOCRatElevation(SoilEL, TempSoil, v_m, ZC, v_m, BoreLogs.GeneralInfo)
                EarthPressure.Ko_MayneKullhawy_1982_Sands(TempSoil.OCR, TempSoil.FrictionAngle, False)
            End If

            'Estimate E
            If SSPT.IsActive Then
                ' This block must stay last: EstimateSoilE_GTfromSPT sets OCR to the constant at
                ' index 9, which replaces any OCR estimated above.
                EstimateSoilE_GTfromSPT(TempSoil, SPTvalue, FDS.ProjectInfo.UnitSystem)
                ' This tests TempSoil.SoilType, which the saturated block may already have set to
                ' 1. ToLower makes the "lime" match case-insensitive.
                If (TempSoil.SoilType = 2) AndAlso TempSoil.Description.ToLower.Contains("lime") Then
                    TempSoil.UnitWeightDry *= BinaryResources.GetDouble(247)
                    TempSoil.UnitWeightTotal *= BinaryResources.GetDouble(247)
                    ' Math.Round uses ProjectInfo.Style as the number of decimal places for both
                    ' unit weights.
                    TempSoil.UnitWeightDry = Math.Round(TempSoil.UnitWeightDry, FDS.ProjectInfo.Style)
                    TempSoil.UnitWeightTotal = Math.Round(TempSoil.UnitWeightTotal, FDS.ProjectInfo.Style)
                End If
            End If

            Return TempSoil

        End Function

        ''' <summary>
        ''' A friction-only form of EstimateSoilFromSPT. The surface and water levels are taken at
        ''' the position BoreLogsSowatGwt instead of the boring's X, and Sowat_GeoTecAmbifguity is
        ''' forwarded to the friction routine.
        ''' </summary>
        Public Function EstimateSoilFrictionFromSPT(ByRef FDS As SummaryTableBuilder.DesignSection, ByRef BL As BoringHelpers.Boring, ByRef SoilType As Integer, ByRef SSPT As SoilModule.SoilSample, ByRef SPTvalue As Double, ByRef SoilDepth As Double, ByRef Soil_Default As EarthPressure.SoilLayer2, ByRef AllWalls As List(Of EarthPressure.SoilLayer2), ByRef BoreLogsSowatGwt As Double, ByRef Sowat_GeoTecAmbifguity As Boolean, ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogs As CountryLookup.ProjectModel) As Double
            '
            Dim TempSoil As New EarthPressure.SoilLayer2(False)
            TempSoil.SoilType = SoilType

            ' SoilEL is the surface at BoreLogsSowatGwt minus the depth; for example, a surface of
            ' 50 and a depth of 8 give 42.
            Dim SoilEL As Double = SurfaceCalculations.Y_SurfaceGeneral(0, BoreLogsSowatGwt, FDS, BoreLogs) - SoilDepth

            Soil_Default.CopyTo(TempSoil, False, False)

            'Estimate Soil Friction
            If SoilEL <= BinaryResources.GetDouble(8) Then
                ' When SoilEL is at or below the constant at index 8, no estimate is made and the
                ' default's friction angle is returned.
                Return TempSoil.FrictionAngle
            Else
                TempSoil.Model = 1
                Dim CS_defl_Datum As New SoilCodeDefaults.SoilCodeSet
                Call SoilCodeDefaults.Reset_SoilCode(CS_defl_Datum)
                Dim SS As New SptAnalysis.BoringRecord()
                ReDim SS.Points(2)
                SS.Points(0).Z = SoilEL - BinaryResources.GetDouble(17)
                SS.Points(1).Z = SoilEL
                SS.Points(2).Z = SoilEL + BinaryResources.GetDouble(17)

                SS.Points(0).SPT = SPTvalue
                SS.Points(1).SPT = SPTvalue
                SS.Points(2).SPT = SPTvalue

                ' The water elevation is taken at the same position as the surface above, so depth
                ' and water agree.
                Dim SoilElTop As Double = FlowBoundaryHelpers.Water_EL(0, BoreLogsSowatGwt, FDS, 0, Nothing)

                Dim TempUnitSoilWeight As Double = Math.Max(SoilElTop - SoilDepth, BinaryResources.GetDouble(8)) * FDS.Walls(0).GroundWater.Height * FDS.ProjectInfo.Gap
                Dim v_m As Double
                v_m = SurfaceCalculations.SVE(NewSoilProFile, 0, BoreLogsSowatGwt, SoilDepth, SoilElTop, TempUnitSoilWeight, BL, True, FDS.ProjectInfo.UnitSystem, AllWalls, FDS, False, FDS.UseCustomLineMode, CS_defl_Datum, False, BoreLogs)

                ' With an SptCount of zero the block is skipped, and the friction angle copied
                ' from Soil_Default is returned.
                If SSPT.SptCount > 0 Then
                    Dim dl As Double, dr As Double, meanD As Double
                    Dim CS_frict_Datum_Opt As New FormulaFormatting.FractionBuilder()
                    TempSoil.FrictionAngle = SS.SetFrictionAtElevation(SoilEL, TempSoil, v_m, CS_defl_Datum, SSPT.SptCount, Sowat_GeoTecAmbifguity, FDS.ProjectInfo, CS_frict_Datum_Opt, dl, meanD, dr, 0)
                End If

                Return TempSoil.FrictionAngle

            End If

        End Function

        ''' <summary>
        ''' Sets stiffness and unit weight from the SPT value, by soil type. Types 0, 3, 2 and 1 use
        ''' different constants in the Randolph modulus estimate and categories 0, 0, 1 and 2 in the
        ''' unit-weight estimate. Type 2 also gets a cohesion equal to the estimated Su times the
        ''' constant at index 16. Dry weight is set equal to total weight. Other types leave these
        ''' fields alone, but every call overwrites EurRatio and OCR with the constants at indices
        ''' 43 and 9.
        ''' </summary>
        Public Sub EstimateSoilE_GTfromSPT(ByRef Soil As EarthPressure.SoilLayer2, ByRef SPTvalue As Double, UnitSystem As Integer)

            Dim LocalSystem As Integer = UnitSystem
            Select Case Soil.SoilType
                Case 0 : Soil.ElasticModulus = EarthPressure.Soil_EST_E_RandolphNSPT(SPTvalue, BinaryResources.GetDouble(22), LocalSystem) : Soil.UnitWeightTotal = EarthPressure.Soil_EST_GT_Nspt(SPTvalue, 0, LocalSystem) : Soil.UnitWeightDry = Soil.UnitWeightTotal
                Case 3 : Soil.ElasticModulus = EarthPressure.Soil_EST_E_RandolphNSPT(SPTvalue, BinaryResources.GetDouble(103), LocalSystem) : Soil.UnitWeightTotal = EarthPressure.Soil_EST_GT_Nspt(SPTvalue, 0, LocalSystem) : Soil.UnitWeightDry = Soil.UnitWeightTotal
                Case 2 : Soil.Cohesion = EarthPressure.Soil_EST_Su_Nspt(SPTvalue, LocalSystem) * BinaryResources.GetDouble(16) : Soil.ElasticModulus = EarthPressure.Soil_EST_E_RandolphNSPT(SPTvalue, BinaryResources.GetDouble(23), LocalSystem) : Soil.UnitWeightTotal = EarthPressure.Soil_EST_GT_Nspt(SPTvalue, 1, LocalSystem) : Soil.UnitWeightDry = Soil.UnitWeightTotal
                Case 1 : Soil.ElasticModulus = EarthPressure.Soil_EST_E_RandolphNSPT(SPTvalue, BinaryResources.GetDouble(17), LocalSystem) : Soil.UnitWeightTotal = EarthPressure.Soil_EST_GT_Nspt(SPTvalue, 2, LocalSystem) : Soil.UnitWeightDry = Soil.UnitWeightTotal
            End Select

            Soil.EurRatio = BinaryResources.GetDouble(43)
            Soil.OCR = BinaryResources.GetDouble(9)

        End Sub

        ''' <summary>
        ''' Estimates one soil for the band between ELtop and ELbottom. It runs EstimateSoilFromSPT
        ''' for each SPT point inside the band and merges the results with SetAverageSoilFromList.
        ''' With no point in the band, the result is a plain copy of Soil_Default that keeps its
        ''' tag; otherwise the result gets a new tag.
        ''' </summary>
        Public Function EstimateSoilLayerFromSPT(ByRef Soil_Default As EarthPressure.SoilLayer2, ByRef ELtop As Double, ByRef ELbottom As Double, ByRef SSPT As SptAnalysis.BoringRecord, ByRef FDS As SummaryTableBuilder.DesignSection, ByRef BL As BoringHelpers.Boring, ByRef MySoilType As Integer, ByRef SptData As SoilModule.SoilSample, ByRef AllWalls As List(Of EarthPressure.SoilLayer2), ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogsClass As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

            Dim Soil_Final As New EarthPressure.SoilLayer2(False)
            Call Soil_Default.CopyTo(Soil_Final, False, False)

            Dim Find_AverageList_SptValue_CheckingList As New List(Of EarthPressure.SoilLayer2)
            ' Sowat_Gwt is the surface at the boring's X. The band test and the depths below are
            ' both measured from it.
            Dim Sowat_Gwt As Double = SurfaceCalculations.Y_SurfaceGeneral(0, BL.X, FDS, BoreLogsClass)

            ' Z is compared against Sowat_Gwt minus each elevation. With a surface of 100, an
            ' ELtop of 95 and an ELbottom of 90, the band is 5 <= Z < 10. A point at exactly 10
            ' belongs to the next layer down, not to this one.
            For X = 0 To SSPT.Points.GetUpperBound(0)

                ' Only grab the soils in the area of interest
                If SSPT.Points(X).Z >= (Sowat_Gwt - ELtop) And SSPT.Points(X).Z < (Sowat_Gwt - ELbottom) Then
                    Dim TempSoil As New EarthPressure.SoilLayer2(False)
                    ' Sowat_Gwt minus the point's Z is passed as the SoilDepth argument.
                    TempSoil = EstimateSoilFromSPT(FDS, BL, MySoilType, SptData, SSPT.Points(X).SPT, Sowat_Gwt - SSPT.Points(X).Z, Soil_Default, AllWalls, NewSoilProFile, BoreLogsClass)
                    Find_AverageList_SptValue_CheckingList.Add(TempSoil)
                End If

            Next

            ' The average replaces the copy only when at least one point fell inside the band.
            If Find_AverageList_SptValue_CheckingList.Count > 0 Then
                Soil_Final = SetAverageSoilFromList(Find_AverageList_SptValue_CheckingList, SptData, MySoilType, Soil_Default)
                Soil_Final.TAG = EarthPressure.SoilLayer2.GetNextTag()
            End If

            Return Soil_Final

        End Function

        ''' <summary>
        ''' Merges the estimated soils into one. Fields that are not averaged keep the values of the
        ''' Soil_Default copy. Friction, cohesion, Su, modulus and both unit weights are first
        ''' averaged. Friction, cohesion, modulus and, for type 1, Su are then moved from the mean
        ''' to the value at a cumulative probability, while the unit weights keep their means. An
        ''' empty list returns the default copy.
        ''' </summary>
        Public Function SetAverageSoilFromList(ByRef SoilList As List(Of EarthPressure.SoilLayer2), ByRef SptData As SoilModule.SoilSample, ByRef SoilType As Integer, ByRef Soil_Default As EarthPressure.SoilLayer2) As EarthPressure.SoilLayer2

            Dim FinalSoil As New EarthPressure.SoilLayer2(False)
            Call Soil_Default.CopyTo(FinalSoil, False, False)
            If SoilList.Count > 0 Then

                Dim n As Integer = SoilList.Count - 1
                Dim E(n) As Double, FR(n) As Double, Su(n) As Double, c(n) As Double, gd(n) As Double, gt(n) As Double
                Dim sE, sFR, sSu, sc, sgd, sgt As Double

                For K As Integer = 0 To SoilList.Count - 1
                    E(K) = SoilList(K).ElasticModulus
                    FR(K) = SoilList(K).FrictionAngle
                    c(K) = SoilList(K).Cohesion
                    Su(K) = SoilList(K).UndrainedShearStrength
                    gd(K) = SoilList(K).UnitWeightDry
                    gt(K) = SoilList(K).UnitWeightTotal
                Next


                FinalSoil.FrictionAngle = StatisticsHelper.GetAverage(FR)
                FinalSoil.Cohesion = StatisticsHelper.GetAverage(c)
                FinalSoil.UndrainedShearStrength = StatisticsHelper.GetAverage(Su)

                FinalSoil.ElasticModulus = StatisticsHelper.GetAverage(E)
                FinalSoil.UnitWeightDry = StatisticsHelper.GetAverage(gd)
                FinalSoil.UnitWeightTotal = StatisticsHelper.GetAverage(gt)

                sE = StatisticsHelper.GetStandardDeviation(E)
                sFR = StatisticsHelper.GetStandardDeviation(FR)
                sc = StatisticsHelper.GetStandardDeviation(c)
                sSu = StatisticsHelper.GetStandardDeviation(Su)
                sgd = StatisticsHelper.GetStandardDeviation(gd)
                sgt = StatisticsHelper.GetStandardDeviation(gt)

                ' One probability, SptData.Density divided by the constant at index 88, is applied
                ' to every property below.
                Dim Outof98percent As Double = SptData.Density / BinaryResources.GetDouble(88)

                FinalSoil.FrictionAngle = StatisticsHelper.xAtCumulativeDensityFunction(FinalSoil.FrictionAngle, sFR, Outof98percent)
                ' Friction, cohesion and modulus are each floored with Math.Max at the constant at
                ' index 8 after the shift.
                FinalSoil.FrictionAngle = Math.Max(FinalSoil.FrictionAngle, BinaryResources.GetDouble(8))
                FinalSoil.Cohesion = StatisticsHelper.xAtCumulativeDensityFunction(FinalSoil.Cohesion, sc, Outof98percent)
                FinalSoil.Cohesion = Math.Max(FinalSoil.Cohesion, BinaryResources.GetDouble(8))
                If SoilType = 1 Then
                    FinalSoil.UndrainedShearStrength = StatisticsHelper.xAtCumulativeDensityFunction(FinalSoil.UndrainedShearStrength, sSu, Outof98percent)
                    ' Runs for SoilType 1 only; for other types Su stays at its plain mean.
                    FinalSoil.UndrainedShearStrength = Math.Max(FinalSoil.UndrainedShearStrength, FinalSoil.UndrainedShearStrength / BinaryResources.GetDouble(43))
                End If

                FinalSoil.ElasticModulus = StatisticsHelper.xAtCumulativeDensityFunction(FinalSoil.ElasticModulus, sE, Outof98percent)
                FinalSoil.ElasticModulus = Math.Max(FinalSoil.ElasticModulus, BinaryResources.GetDouble(8))
            End If

            Return FinalSoil

        End Function

        Public Sub SetBoringAndAverageSoilsSPT(ByRef DS As SummaryTableBuilder.DesignSection, ByRef BL As BoringHelpers.Boring, ByRef BL_new As BoringHelpers.Boring, ByRef SSPT As SptAnalysis.BoringRecord, ByRef NEW_SoilProFile As List(Of EarthPressure.SoilLayer2), ByRef BoreLogs_Original_OldProFile As List(Of EarthPressure.SoilLayer2), ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogs_Original As CountryLookup.ProjectModel)

            Dim Botom As Double = DS.ProjectInfo.Bottom

            BL_new = BL.SetBoringWithIndependentLayers(NEW_SoilProFile, BoreLogs_Original_OldProFile)
            ' EstimateSoilLayerFromSPT is an instance method, so it is called here on a new
            ' CommandHandler instead of on Me.
            Dim Z As New CommandHandler
            Dim NL As Integer = BL_new.Nlayers
            For i = 1 To NL
                Dim EltopLayer As Double = BL_new.Layers(i).EL
                Dim EltopBelow As Double
                If i < NL Then : EltopBelow = BL_new.Layers(i + 1).EL : Else : EltopBelow = Botom : End If

                ' Each layer spans from its own top down to the next layer's top, or to
                ' ProjectInfo.Bottom for the last layer. The result goes back into the same list
                ' slot. A later layer with the same SoilTypeIndex therefore starts from the
                ' earlier layer's estimate and replaces it. BL, not BL_new, and DS.Options are
                ' passed through.
                BoreLogs_Original_OldProFile(BL_new.Layers(i).SoilTypeIndex) = Z.EstimateSoilLayerFromSPT(BoreLogs_Original_OldProFile(BL_new.Layers(i).SoilTypeIndex), EltopLayer, EltopBelow, SSPT, DS, BL, BoreLogs_Original_OldProFile(BL_new.Layers(i).SoilTypeIndex).SoilType, DS.Options, NEW_SoilProFile, NewSoilProFile, BoreLogs_Original)
            Next

        End Sub

        ''' <summary>
        ''' Makes one soil per soil type for a single boring. Every SPT point lying in any layer of
        ''' that type is estimated, and all of them are pooled and averaged into NEW_SoilProFile at
        ''' that type's index. Types with no SPT point inside their layers keep their existing
        ''' profile entry.
        ''' </summary>
        Public Sub EstimateSoilsForLayersFromSPT(ByRef BoreLogs As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef NEW_SoilProFile As List(Of EarthPressure.SoilLayer2), ByRef SSPT As SptAnalysis.BoringRecord, ByRef Excel_Data_Variabless As SoilModule.SoilSample, ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogs_Original As CountryLookup.ProjectModel)

            Dim List_of_Soil_Type_in_each_layer As New List(Of Integer)
            Dim Botom As Double = DS.ProjectInfo.Bottom

            ' Fills the list with the boring's soil-type indices; each one is later used as an
            ' index into NEW_SoilProFile.
            Call BoreLogs.AddSoilTypesToSoilList(List_of_Soil_Type_in_each_layer)

            Dim Sowat_Gwt As Double = SurfaceCalculations.Y_SurfaceGeneral(0, BoreLogs.X, DS, BoreLogs_Original)

            For K = 0 To List_of_Soil_Type_in_each_layer.Count - 1 ' each soil type in layer -> create a single soil
                Dim SoilList_ofType As New List(Of EarthPressure.SoilLayer2)
                For i = 1 To BoreLogs.Nlayers ' go over each bore log layer
                    If BoreLogs.Layers(i).SoilTypeIndex = List_of_Soil_Type_in_each_layer(K) Then ' if found soil type of interest
                        Call AddSPTsoilsToList(SoilList_ofType, BoreLogs, DS, Sowat_Gwt, i, NEW_SoilProFile, List_of_Soil_Type_in_each_layer(K), Excel_Data_Variabless, Botom, SSPT, NewSoilProFile, BoreLogs_Original)
                    End If
                Next i
                ' The current profile entry supplies both the SoilType and the default for the
                ' fields that are not averaged, before the entry is replaced.
                If SoilList_ofType.Count > 0 Then : NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K)) = SetAverageSoilFromList(SoilList_ofType, Excel_Data_Variabless, NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K)).SoilType, NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K))) : End If
            Next K

        End Sub

        ''' <summary>
        ''' Appends one estimated soil for each SPT point inside layer IncrementLayer. The profile
        ''' entry at List_of_Soil_Type serves as the default soil and as the source of the soil
        ''' type.
        ''' </summary>
        Public Sub AddSPTsoilsToList(ByRef SoilList_ofType As List(Of EarthPressure.SoilLayer2), ByRef BoreLogs As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Sowat_Gwt As Double, ByRef IncrementLayer As Integer, ByRef NEW_SoilProFile As List(Of EarthPressure.SoilLayer2), ByRef List_of_Soil_Type As Integer, ByRef Excel_Data_Variabless As SoilModule.SoilSample, ByRef Botom As Double, ByRef SSPT As SptAnalysis.BoringRecord, ByRef NewSoilProFile() As SectionModule.ConcreteSection, ByRef BoreLogs_Original As CountryLookup.ProjectModel)

            Dim ELx As Double, ELx_below As Double

            ELx = BoreLogs.Layers(IncrementLayer).EL
            ' The last layer has no layer below it, so Botom closes its band.
            If IncrementLayer < BoreLogs.Nlayers Then : ELx_below = BoreLogs.Layers(IncrementLayer + 1).EL : Else : ELx_below = Botom : End If

            For i = 0 To SSPT.Points.GetUpperBound(0)

                ' Only grab the soils in the area of interest
                If SSPT.Points(i).Z >= (Sowat_Gwt - ELx) And SSPT.Points(i).Z < (Sowat_Gwt - ELx_below) Then

                    Dim Z As New EarthPressure.SoilLayer2(False)
                    Dim TempLayer As EarthPressure.SoilLayer2 = EstimateSoilFromSPT(DS, BoreLogs, NEW_SoilProFile(List_of_Soil_Type).SoilType, Excel_Data_Variabless, SSPT.Points(i).SPT, Sowat_Gwt - SSPT.Points(i).Z, NEW_SoilProFile(List_of_Soil_Type), NEW_SoilProFile, NewSoilProFile, BoreLogs_Original)
                    ' Each pooled soil gets its own new tag.
                    Z = TempLayer : Z.TAG = EarthPressure.SoilLayer2.GetNextTag : SoilList_ofType.Add(Z)

                End If

            Next

        End Sub

        ''' <summary>
        ''' A version that works across design sections. For each soil type, it pools the SPT points
        ''' of every unlinked section that has an SPT record and averages them into NEW_SoilProFile.
        ''' It exits with nothing changed when there are no SPT records or no soil types are
        ''' collected.
        ''' </summary>
        Public Sub EstimateSoilLayersFromSPT_AllDS(ByRef FDS() As SummaryTableBuilder.DesignSection, ByRef BoreLogs As List(Of BoringHelpers.Boring), ByRef SSPT As List(Of SptAnalysis.BoringRecord), ByRef Excel_Data_Variabless As SoilModule.SoilSample, ByRef NEW_SoilProFile As List(Of EarthPressure.SoilLayer2), ByRef BoreLogs_Original As CountryLookup.ProjectModel)

            If SSPT Is Nothing OrElse SSPT.Count = 0 Then Exit Sub
            Dim List_of_Soil_Type_in_each_layer As New List(Of Integer)

            Dim DS As Integer
            For DS = 0 To FDS.GetUpperBound(0)
                ' Soil types are gathered only from unlinked sections with SPTindex >= 0, read
                ' from BoreLogs_Original.Borings.
                If FDS(DS).LinkToDesignSection = False AndAlso FDS(DS).SPTindex >= 0 Then
                    Call BoreLogs_Original.Borings(FDS(DS).BoringIndex).AddSoilTypesToSoilList(List_of_Soil_Type_in_each_layer)
                End If
            Next

            If List_of_Soil_Type_in_each_layer.Count = 0 Then Exit Sub

            Dim K As Integer, DSF As Integer
            Dim Sowat_Gwt As Double

            For K = 0 To List_of_Soil_Type_in_each_layer.Count - 1 ' each soil type in layer -> create a single soil
                Dim SoilList_ofType As New List(Of EarthPressure.SoilLayer2)
                For SPTc_i = 0 To SSPT.Count - 1
                    DSF = -1
                    ' For each SPT record, the first unlinked section that points to it supplies
                    ' the boring, the surface and the bottom. A record with no such section adds
                    ' nothing, and later sections sharing the same index are not visited.
                    For DS = 0 To FDS.GetUpperBound(0)
                        If FDS(DS).SPTindex = SPTc_i And FDS(DS).LinkToDesignSection = False Then
                            DSF = DS
                            Exit For
                        End If
                    Next
                    If DSF >= 0 Then
                        Dim BL_num As Integer = FDS(DSF).BoringIndex
                        Sowat_Gwt = SurfaceCalculations.Y_SurfaceGeneral(0, BoreLogs(BL_num).X, FDS(DSF), BoreLogs_Original)
                        Dim Botom As Double = FDS(DSF).ProjectInfo.Bottom

                        For L_index = 1 To BoreLogs(BL_num).Nlayers ' go over each bore log layer
                            If BoreLogs(BL_num).Layers(L_index).SoilTypeIndex = List_of_Soil_Type_in_each_layer(K) Then ' if found soil type of interest
                                ' BoreLogs_Original.Slabs is passed as the profile-section array.
                                Call AddSPTsoilsToList(SoilList_ofType, BoreLogs(BL_num), FDS(DSF), Sowat_Gwt, L_index, NEW_SoilProFile, List_of_Soil_Type_in_each_layer(K), Excel_Data_Variabless, Botom, SSPT(SPTc_i), BoreLogs_Original.Slabs, BoreLogs_Original)
                            End If
                        Next L_index

                    End If
                Next SPTc_i
                ' As in EstimateSoilsForLayersFromSPT, a type with no pooled soil keeps its
                ' existing profile entry.
                If SoilList_ofType.Count > 0 Then : NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K)) = SetAverageSoilFromList(SoilList_ofType, Excel_Data_Variabless, NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K)).SoilType, NEW_SoilProFile(List_of_Soil_Type_in_each_layer(K))) : End If
            Next K


        End Sub


        Public Shared Function ListOfCheckedItemsFromCheckListBox(ByRef ListSelection As System.Windows.Forms.CheckedListBox) As List(Of Integer)
            ' On Function Returns List of Selected items
            Dim ListOfItems As New List(Of Integer)
            For X = 0 To ListSelection.Items.Count - 1
                ' Any state other than Unchecked counts, including Indeterminate. The result holds
                ' zero-based indices in list order and is empty when nothing is checked.
                If ListSelection.GetItemCheckState(X) <> CheckState.Unchecked Then
                    ListOfItems.Add(X)
                End If
            Next

            Return ListOfItems

        End Function

#End Region

    End Class

End Module
