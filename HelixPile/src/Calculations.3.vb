Imports System.Math

Partial Module Calculations
    Partial Public Class Tieback

        ''' <summary>
        ''' Adjusts a tieback's bonded length Lfix until its geotechnical capacity matches the
        ''' factored axial load, then refreshes PultGEO and PallGEO on every active stage. It first
        ''' finds the critical stage with the highest force-to-PallGEO ratio and builds load, skin
        ''' and geotechnical factors from that stage's code settings. It then lengthens Lfix in
        ''' steps up to lMax or shortens it down to lMin, calling Tieback_CAPG for each trial
        ''' length. Redesign_TiebackSupportBase collects all supports across calculated sections
        ''' that share a tieback Index and finds the most utilized stage. It resizes the shared
        ''' Tieback through Tieback_Amin while writing a before-and-after report, then updates
        ''' allowable loads, utilizations and stress checks. Messages are built from TextDecoder
        ''' pieces, and thresholds and loop bounds come from BinaryResources.
        ''' </summary>
        Public Shared Sub Tieback_GEO_Redesign(ByRef tiebackSupport As SoilReinforcement.Support, stageIndex As Integer, ByRef anchor As Tieback, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, showMessage As Boolean, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef isError As Boolean, ByRef solver As WallAnalysis.WallSolver, ByRef model As CountryLookup.ProjectModel)
            Dim critical As Integer
            Dim segmentLength As Double
            Dim i, lastIndex, segments As Integer
            Dim lMax, lMin As Double
            Dim maxRatio As Double = BinaryResources.GetDouble(8)
            Dim ratio, capacity As Double
            Dim message As String = ""
            Dim stepLength, length, currentLength As Double
            Dim hasWarning As Boolean = BinaryResources.GetInt(1) <> 0
            lastIndex = stages.Count - BinaryResources.GetInt(0)
            ' With UserGeoCap set, no length search runs. Only a warning that names stageIndex is
            ' prepared, and it is shown at Finish when showMessage is True.
            If anchor.UserGeoCap Then
                message = TextDecoder.Decode("", 58837) & CStr(stageIndex) & TextDecoder.Decode("", 58830)
                message &= TextDecoder.Decode("", 57536)
                hasWarning = BinaryResources.GetInt(0) <> 0
            Else
                Dim note As String
                Dim loadFactor, geoFactor, skinFactor As Double
                ' Active stages are scanned here. A PallGEO equal to the resource threshold aborts
                ' with a warning before anything is divided by it. Otherwise critical becomes the
                ' stage with the highest AxialForces / PallGEO above the starting maxRatio; if no
                ' stage exceeds it, critical keeps the Integer default 0.
                For i = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    If tiebackSupport.IsActive(i) Then
                        If tiebackSupport.PallGEO(i) = BinaryResources.GetDouble(8) Then
                            message = TextDecoder.Decode("", 58837) & CStr(stageIndex) & TextDecoder.Decode("", 62926)
                            message &= TextDecoder.Decode("", 60511)
                            hasWarning = BinaryResources.GetInt(0) <> 0
                            GoTo Finish
                        End If
                        ratio = tiebackSupport.AxialForces(i) / tiebackSupport.PallGEO(i)
                        If ratio > maxRatio Then
                            maxRatio = ratio
                            critical = i
                        End If
                    End If
                Next
                ' The search bounds come from the section settings. For each of the two handled
                ' unit systems, lMin is replaced by a fixed value, and lMax is widened when the
                ' range spans no more than one step. A default step replaces the resource value,
                ' and segmentLength is set. Any other unit system keeps the settings unchanged and
                ' leaves segmentLength at 0.
                stepLength = section.AnalysisSettings.TB_DL
                lMax = section.AnalysisSettings.TB_Lmax
                lMin = section.AnalysisSettings.TB_Lmin
                Select Case projectInfo.UnitSystem
                    Case BinaryResources.GetInt(0)
                        If lMax <= lMin + stepLength Then
                            lMax = lMin + BinaryResources.GetDouble(85)
                        End If
                        lMin = BinaryResources.GetDouble(95)
                        If stepLength = BinaryResources.GetDouble(8) Then
                            stepLength = BinaryResources.GetDouble(60)
                        End If
                        segmentLength = BinaryResources.GetDouble(9)
                    Case Is >= BinaryResources.GetInt(3)
                        If lMax <= lMin + stepLength Then
                            lMax = lMin + BinaryResources.GetDouble(15)
                        End If
                        If stepLength = BinaryResources.GetDouble(8) Then
                            stepLength = BinaryResources.GetDouble(17)
                        End If
                        segmentLength = BinaryResources.GetDouble(1)
                        lMin = BinaryResources.GetDouble(15)
                End Select
                loadFactor = anchor.GeoSafetyFactor
                skinFactor = BinaryResources.GetDouble(9)
                geoFactor = BinaryResources.GetDouble(9)
                loadFactor = BinaryResources.GetDouble(9)
                If stages(critical).Use_UserTiebackGEOFS Then
                    geoFactor = stages(critical).FS_TiebackGEO
                Else
                    geoFactor = anchor.GeoSafetyFactor
                End If
                ' When a stage uses both multiple codes and a soil code, both anchor factors
                ' multiply into loadFactor, each chosen by whether the tie is temporary or
                ' permanent.
                If stages(critical).UseMultipleCodes Then
                    If Not tiebackSupport.IsPermanent Then
                        loadFactor *= soilCode.Cases(BinaryResources.GetInt(1)).F_ANCH_T
                    Else
                        loadFactor *= soilCode.Cases(BinaryResources.GetInt(1)).F_ANCH_P
                    End If
                End If
                If stages(critical).SoilCode_Use Then
                    If Not tiebackSupport.IsPermanent Then
                        loadFactor *= SoilCodeDefaults.Columns(stages(critical).SoilCode_Index).Cases(stages(critical).SoilCode_Case).F_ANCH_T
                    Else
                        loadFactor *= SoilCodeDefaults.Columns(stages(critical).SoilCode_Index).Cases(stages(critical).SoilCode_Case).F_ANCH_P
                    End If
                End If
                If stages(critical).UseMultipleCodes Or stages(critical).SoilCode_Use Then
                    skinFactor = soilCode.Cases(BinaryResources.GetInt(1)).F_Qskin
                End If
                If stages(critical).Use_UserTiebackGEOFS Then
                    geoFactor = stages(critical).FS_TiebackGEO
                End If
                ' With a soil code, the F_Su value of its case replaces the skin factor. A code
                ' that disallows user geotechnical factors resets geoFactor to the resource
                ' constant, overriding the user FS chosen above.
                If stages(critical).SoilCode_Use Then
                    skinFactor = SoilCodeDefaults.Columns(stages(critical).SoilCode_Index).Cases(stages(critical).SoilCode_Case).F_Su
                    If Not SoilCodeDefaults.Columns(stages(critical).SoilCode_Index).Cases(stages(critical).SoilCode_Case).AllowFSgeoUSER Then
                        geoFactor = BinaryResources.GetDouble(9)
                    End If
                End If
                If stages(critical).UseMultipleCodes AndAlso Not soilCode.Cases(BinaryResources.GetInt(1)).AllowFSgeoUSER Then
                    geoFactor = BinaryResources.GetDouble(9)
                End If
                ' The existing PultGEO, reduced by geoFactor * skinFactor, is compared with the
                ' factored absolute force to choose a direction. If it is too weak, Lfix is
                ' lengthened; if it is sufficient, shorter lengths are tried.
                If tiebackSupport.PultGEO(critical) / (geoFactor * skinFactor) < Abs(tiebackSupport.AxialForces(critical)) * loadFactor Then
                    length = tiebackSupport.Lfix
                    currentLength = length
                    Do While length <= lMax
                        ' The segment count passed to Tieback_CAPG is length / segmentLength,
                        ' raised to a resource minimum.
                        segments = CInt(length / segmentLength)
                        segments = Max(segments, BinaryResources.GetInt(21))
                        tiebackSupport.Lfix = currentLength
                        note = TextDecoder.Decode("", 63205)
                        capacity = Tieback_CAPG(critical, tiebackSupport, stages(critical), stages(critical).WaterData, wall, boring, segments, section.ProjectInfo.UnitSystem, soilLayers, soilCode, section, section.UseSoilBonds, anchor, isError, BinaryResources.GetInt(1) <> 0, note, solver, model)
                        capacity /= geoFactor * skinFactor
                        ' The first trial length whose reduced capacity covers the factored load
                        ' is kept, its capacity is stored, and all stages are then refreshed.
                        If capacity >= tiebackSupport.AxialForces(critical) * loadFactor Then
                            note = TextDecoder.Decode("", 63205)
                            tiebackSupport.PultGEO(critical) = capacity
                            GoTo UpdateCapacities
                        End If
                        ' The length snaps up to the next multiple of stepLength. For example, 17
                        ' with a step of 5 gives Int(22 / 5) * 5 = 20, and the next trial is 25.
                        length = Int((currentLength + stepLength) / stepLength) * stepLength
                        currentLength = length
                    Loop
                    ' Once the search passes lMax, a warning naming lMax is added. Control then
                    ' falls into UpdateCapacities with Lfix at the last trial length.
                    message &= TextDecoder.Decode("", 61258) & CStr(lMax) & TextDecoder.Decode("", 62639)
                    message &= TextDecoder.Decode("", 60018)
                    hasWarning = BinaryResources.GetInt(0) <> 0
                Else
                    length = tiebackSupport.Lfix
                    currentLength = length
                    ' The shortening search tries lengths below the current one. The first trial
                    ' that falls short is undone by stepping back up one step and recomputing the
                    ' capacity there, using the trial's segment count.
                    Do While length >= lMin
                        segments = CInt(length / segmentLength)
                        segments = Max(segments, BinaryResources.GetInt(21))
                        tiebackSupport.Lfix = currentLength
                        note = TextDecoder.Decode("", 63205)
                        capacity = Tieback_CAPG(critical, tiebackSupport, stages(critical), stages(critical).WaterData, wall, boring, segments, projectInfo.UnitSystem, soilLayers, soilCode, section, section.UseSoilBonds, anchor, isError, BinaryResources.GetInt(1) <> 0, note, solver, model)
                        capacity /= geoFactor * skinFactor
                        If capacity < tiebackSupport.AxialForces(critical) * loadFactor Then
                            tiebackSupport.Lfix = currentLength + stepLength
                            length = currentLength + stepLength
                            note = TextDecoder.Decode("", 63205)
                            capacity = Tieback_CAPG(critical, tiebackSupport, stages(critical), stages(critical).WaterData, wall, boring, segments, projectInfo.UnitSystem, soilLayers, soilCode, section, section.UseSoilBonds, anchor, isError, BinaryResources.GetInt(1) <> 0, note, solver, model)
                            tiebackSupport.PultGEO(critical) = capacity
                            GoTo UpdateCapacities
                        End If
                        ' The length snaps down by one step. For example, 17 with a step of 5
                        ' gives Int(12 / 5) * 5 = 10, and the next trial is 5.
                        length = Int((currentLength - stepLength) / stepLength) * stepLength
                        currentLength = length
                    Loop
                    ' Only when the search stopped above lMin is the larger length kept and the
                    ' per-stage refresh skipped.
                    If Not (length <= lMin) Then
                        tiebackSupport.Lfix = Max(length, tiebackSupport.Lfix)
                        GoTo Finish
                    End If
                End If
' This point is reached by the jumps above and by falling out of either search loop. Every active
' stage is recomputed at the final length. For example, capacity 300 with loadFactor 1.5,
' geoFactor 2 and skinFactor 1 gives PultGEO 200 and PallGEO 100 before rounding.
UpdateCapacities:
                segments = CInt(length / segmentLength)
                segments = Max(segments, BinaryResources.GetInt(21))
                For i = BinaryResources.GetInt(1) To stages.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If tiebackSupport.IsActive(i) Then
                        note = TextDecoder.Decode("", 63205)
                        capacity = Tieback_CAPG(i, tiebackSupport, stages(i), stages(i).WaterData, wall, boring, segments, projectInfo.UnitSystem, soilLayers, soilCode, section, section.UseSoilBonds, anchor, isError, BinaryResources.GetInt(1) <> 0, note, solver, model)
                        tiebackSupport.PultGEO(i) = Round(capacity / loadFactor, BinaryResources.GetInt(3))
                        tiebackSupport.PallGEO(i) = Round(tiebackSupport.PultGEO(i) / (geoFactor * skinFactor), BinaryResources.GetInt(3))
                    End If
                Next
            End If
Finish:
            ' The message box appears only when the caller asks for messages and a warning was
            ' set.
            If showMessage And hasWarning Then
                MsgBox(message, CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 63702))
            End If
        End Sub

        ''' <summary>
        ''' supportIndices and sectionIndices are rebuilt as parallel arrays that list every
        ''' matching support position and its section. tiebacks(Index) is the shared record that
        ''' gets resized, and report receives the before-and-after summary.
        ''' </summary>
        Public Shared Sub Redesign_TiebackSupportBase(ByRef supportIndex As Integer, ByRef sectionIndex As Integer, ByRef tiebacks As Tieback(), ByRef wall As WallAnalysis.RetainingWall, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef boring As BoringHelpers.Boring, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef supportIndices As Integer(), ByRef sectionIndices As Integer(), ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCode As SoilCodeDefaults.SoilCodeSet, ByRef sections As SummaryTableBuilder.DesignSection(), ByRef report As String, ByRef model As CountryLookup.ProjectModel)
            Dim i, stage, primaryIndex, count, newStrands, s As Integer
            Dim minAllowable As Double
            Dim useAlpha As Boolean
            Dim alpha As Double
            Dim factor As Double = BinaryResources.GetDouble(9)
            Dim tempFactor As Double = BinaryResources.GetDouble(9)
            Dim permFactor As Double = BinaryResources.GetDouble(9)
            Dim useCodeFactor As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
            primaryIndex = sections(sectionIndex).Supports2(supportIndex).Index
            count = -1
            Dim maxForce, maxUtilization As Double
            Dim critSupport, critSection, critStage As Integer
            ' Only calculated sections are searched. A support matches when it shares the chosen
            ' support's Index and its Type equals a resource value. An exception inside one
            ' section stops only that section's search, and matches already found are kept.
            For s = BinaryResources.GetInt(1) To sections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If sections(s).IsCalculated Then
                    Try
                        For i = BinaryResources.GetInt(1) To sections(s).Supports2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If primaryIndex = sections(s).Supports2(i).Index And sections(s).Supports2(i).Type = BinaryResources.GetInt(1) Then
                                count += BinaryResources.GetInt(0)
                                ' Both arrays grow together, so position i always pairs
                                ' supportIndices(i) with sectionIndices(i).
                                ReDim Preserve supportIndices(count + BinaryResources.GetInt(0) - 1)
                                supportIndices(count) = i
                                ReDim Preserve sectionIndices(count + BinaryResources.GetInt(0) - 1)
                                sectionIndices(count) = s
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Next
            maxForce = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(1) To supportIndices.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                s = sectionIndices(i)
                For stage = BinaryResources.GetInt(1) To sections(s).GetNumberOfStages() Step BinaryResources.GetInt(0)
                    If sections(s).Supports2(supportIndices(i)).IsActive(stage) Then
                        ' A stage designed by code takes F_ANCH_T or F_ANCH_P from the first code
                        ' case, depending on whether the support is temporary or permanent. Other
                        ' stages use the resource constant for both.
                        If sections(s).Walls(BinaryResources.GetInt(1)).Stages(stage).UseMultipleCodes Or sections(s).Walls(BinaryResources.GetInt(1)).Stages(stage).SoilCode_Use Then
                            tempFactor = soilCode.Cases(BinaryResources.GetInt(1)).F_ANCH_T
                            permFactor = soilCode.Cases(BinaryResources.GetInt(1)).F_ANCH_P
                        Else
                            tempFactor = BinaryResources.GetDouble(9)
                            permFactor = BinaryResources.GetDouble(9)
                        End If
                        factor = BinaryResources.GetDouble(9)
                        If Not sections(s).Supports2(supportIndices(i)).IsPermanent Then
                            factor = tempFactor
                        Else
                            factor = permFactor
                        End If
                        maxForce = Max(maxForce, sections(s).Supports2(supportIndices(i)).AxialForces(stage) * factor)
                        ' The critical section, support and stage are those with the highest
                        ' UtilizationStr. maxUtilization and the crit indices start at 0, so if no
                        ' stage has positive utilization, index 0 is used for all three.
                        If sections(s).Supports2(supportIndices(i)).UtilizationStr(stage) > maxUtilization Then
                            maxUtilization = sections(s).Supports2(supportIndices(i)).UtilizationStr(stage)
                            critSupport = supportIndices(i)
                            critSection = s
                            critStage = stage
                        End If
                    End If
                Next
            Next
            ' The factored maximum is replaced by the unfactored force of the critical stage, and
            ' that force drives the resize below.
            maxForce = sections(critSection).Supports2(critSupport).AxialForces(critStage)
            Dim strFactor As Double
            If Abs(maxForce) > BinaryResources.GetDouble(8) Then
                If useCodeFactor Then
                    useAlpha = BinaryResources.GetInt(0) <> 0
                    alpha = BinaryResources.GetDouble(3391)
                End If
                primaryIndex = sections(critSection).Supports2(critSupport).Index
                ' count is reused here to hold the strand count before redesign, so it can be
                ' compared afterwards.
                count = CInt(tiebacks(primaryIndex).Nstrands)
                strFactor = tiebacks(primaryIndex).AllSTR
                ' StrFactorMode chooses the strength factor. Mode 0 keeps AllSTR, and mode 1 uses
                ' the stage's FS_TiebackSTR. Mode 2 uses FS_TiebackSTR unless a flagged steel code
                ' profile supplies an alpha value. Modes 1 and 2 also set useAlpha.
                Select Case sections(critSection).Walls(BinaryResources.GetInt(1)).Stages(critStage).StrFactorMode
                    Case 1
                        strFactor = sections(critSection).Walls(BinaryResources.GetInt(1)).Stages(critStage).FS_TiebackSTR
                        useAlpha = BinaryResources.GetInt(0) <> 0
                    Case 2
                        strFactor = sections(critSection).Walls(BinaryResources.GetInt(1)).Stages(critStage).FS_TiebackSTR
                        If SteelCodes.CodeRecords(sections(critSection).SteelCodeIndex).IsFlagged AndAlso SteelCodes.CodeRecords(sections(critSection).SteelCodeIndex).Profile IsNot Nothing Then
                            strFactor = SteelCodes.CodeRecords(sections(critSection).SteelCodeIndex).Profile.ReturnAlphaTieback(tiebacks(primaryIndex), sections(critSection).ProjectInfo)
                        End If
                        useAlpha = BinaryResources.GetInt(0) <> 0
                    Case 0
                End Select
                ' alpha is either scaled by the resource constant divided by strFactor or set to
                ' that ratio. It is passed to Tieback_Amin as Fs, where it is turned back into an
                ' area factor.
                If alpha > BinaryResources.GetDouble(8) Then
                    alpha *= BinaryResources.GetDouble(9) / strFactor
                Else
                    alpha = BinaryResources.GetDouble(9) / strFactor
                End If
                ' The report records the name, the free area with its length unit and the strand
                ' count, both before and after the redesign.
                report = TextDecoder.Decode("", 63679) & tiebacks(primaryIndex).Name & TextDecoder.Decode("", 63515)
                report &= TextDecoder.Decode("", 60214) & CStr(Round(tiebacks(primaryIndex).Afree, BinaryResources.GetInt(2))) & model.GeneralInfo.LengthUnit & TextDecoder.Decode("", 63515)
                report &= TextDecoder.Decode("", 61687) & CStr(count) & TextDecoder.Decode("", 63515)
                Tieback_Amin(tiebacks(sections(critSection).Supports2(critSupport).Index), Abs(maxForce), BinaryResources.GetInt(0) <> 0, projectInfo, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, useAlpha, alpha, sections(critSection).SizeStandard, sections(critSection).MySupportSteelCodeULT)
                report &= TextDecoder.Decode("", 62361) & CStr(Round(tiebacks(primaryIndex).Afree, BinaryResources.GetInt(2))) & model.GeneralInfo.LengthUnit & TextDecoder.Decode("", 63515)
                newStrands = CInt(tiebacks(primaryIndex).Nstrands)
                report &= TextDecoder.Decode("", 59713) & CStr(newStrands) & TextDecoder.Decode("", 63515)
                ' When the strand count changes, the tieback is renamed with the new count and the
                ' rename is added to the report.
                If count <> newStrands Then
                    tiebacks(primaryIndex).Name = TextDecoder.Decode("", 57786) & CStr(newStrands) & TextDecoder.Decode("", 60667)
                    report &= TextDecoder.Decode("", 59741) & tiebacks(primaryIndex).Name & TextDecoder.Decode("", 63515)
                End If
            End If
            ' Each collected support refreshes its active stages: PallSTR becomes its tieback's
            ' absolute Fall, and UtilizationStr becomes force / PallSTR. StressCheck uses the
            ' smaller of the GEO and STR allowable loads only when the end wall index is not below
            ' the threshold and the section uses the right wall; otherwise it copies
            ' UtilizationStr. A failure on one stage is ignored.
            For i = BinaryResources.GetInt(1) To supportIndices.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                s = sectionIndices(i)
                For stage = BinaryResources.GetInt(1) To sections(s).GetNumberOfStages() Step BinaryResources.GetInt(0)
                    If sections(s).Supports2(supportIndices(i)).IsActive(stage) Then
                        Try
                            sections(s).Supports2(supportIndices(i)).PallSTR(stage) = Abs(tiebacks(sections(s).Supports2(supportIndices(i)).Index).Fall)
                            sections(s).Supports2(supportIndices(i)).UtilizationStr(stage) = Round(sections(s).Supports2(supportIndices(i)).AxialForces(stage) / sections(s).Supports2(supportIndices(i)).PallSTR(stage), BinaryResources.GetInt(2))
                            If (sections(s).Supports2(supportIndices(i)).WallIndexEnd < BinaryResources.GetInt(1)) = False And sections(s).UseRightWall Then
                                minAllowable = Min(sections(s).Supports2(supportIndices(i)).PallGEO(stage), sections(s).Supports2(supportIndices(i)).PallSTR(stage))
                                sections(s).Supports2(supportIndices(i)).StressCheck(stage) = Round(sections(s).Supports2(supportIndices(i)).AxialForces(stage) / minAllowable, BinaryResources.GetInt(2))
                            Else
                                sections(s).Supports2(supportIndices(i)).StressCheck(stage) = sections(s).Supports2(supportIndices(i)).UtilizationStr(stage)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        End Sub
    End Class
End Module
