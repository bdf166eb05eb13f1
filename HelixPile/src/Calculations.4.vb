#Region "Steel Design | Type declarations"

Partial Module Calculations

    Partial Public Class Tieback

        ''' <summary>
        ''' Redesigns the strand count and area of one tieback catalog entry within a single design
        ''' section. It first gathers every tieback support (Type 0) that shares the catalog index
        ''' of the support at ImVar. It then takes the stage with the highest structural utilization
        ''' as governing and sizes a copy of the catalog entry with Tieback_Amin. The result is
        ''' stored back in the catalog, or the group is repointed to an existing identical entry.
        ''' Finally it recomputes PallSTR, UtilizationStr and StressCheck for the group. Name
        ''' returns a readable report of the old and new sizes.
        ''' </summary>
        Public Sub Redesign_TiebackSupportSingleDS(ByRef ImVar As Integer,
                                                   ByRef SelectedTieback As Integer,
                                                   ByRef SteelTiebackList() As Tieback,
                                                   ByRef MyWall As WallAnalysis.RetainingWall,
                                                   ByRef FlowInfo As FlowBoundaryHelpers.FlowSettings,
                                                   ByRef MyCodeCalculator As BoringHelpers.Boring,
                                                   ByRef ProjectEnvironmentInfo As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef DoubleRowTieback() As Integer,
                                                   ByRef SoilLayerList As List(Of EarthPressure.SoilLayer2),
                                                   ByRef xCodesData As SoilCodeDefaults.SoilCodeSet,
                                                   ByRef DS As SummaryTableBuilder.DesignSection,
                                                   ByRef Name As String,
                                                   ByRef UNITSBook As CountryLookup.ProjectModel)

            Dim SelectedSupportCollector As Integer
            Dim TiebackSelected As Integer
            Dim TiebackCheck As Integer
            Dim RowCount As Integer
            Dim ActivationStage As Integer
            Dim CheckStage As Integer
            Dim RedesignedStrands As Integer
            Dim Redesign As Boolean
            Dim AverageAngle As Double
            Dim AverageDistance As Double
            ' pw is the factor applied to axial forces in the search below; Pallw and Pallp hold
            ' the temporary and permanent candidates that pw is chosen from.
            Dim pw As Double = BinaryResources.GetDouble(9)
            Dim Pallp As Double = BinaryResources.GetDouble(9)
            Dim Pallw As Double = BinaryResources.GetDouble(9)
            Dim Permanent As Boolean = False
            ' The catalog index of the selected support defines the group: every Type 0 support
            ' pointing at the same SteelTiebackList entry is redesigned together.
            TiebackSelected = DS.Supports2(ImVar).Index
            ' Starting at -1 lets the first match land in slot 0; after the loop this counter
            ' holds the upper bound of DoubleRowTieback.
            SelectedSupportCollector = -1

            ' Each match grows DoubleRowTieback by one, so the array ends up exactly as long as
            ' the group. For example, Type 0 supports at positions 1 and 4 that share the index
            ' give {1, 4}. If an exception is thrown, collection stops with the entries already
            ' added.
            Try
                For ActivationStage = 0 To DS.Supports2.Count - 1 Step 1
                    If TiebackSelected = DS.Supports2(ActivationStage).Index And DS.Supports2(ActivationStage).Type = 0 Then
                        SelectedSupportCollector = SelectedSupportCollector + 1
                        ReDim Preserve DoubleRowTieback(SelectedSupportCollector)
                        DoubleRowTieback(SelectedSupportCollector) = ActivationStage
                    End If
                Next
            Catch
            End Try

            ' MaxFi and the selection variables below start from defaults. MaxPair starts at 0, so
            ' only a utilization above 0 selects a governing support; otherwise FindCollectorIndex
            ' and FindCollectorStage stay 0.
            Dim MaxFi As Double = BinaryResources.GetDouble(8)
            Dim MaxPair As Double, FindCollectorIndex As Integer, FindCollectorStage As Integer
            For RowCount = 0 To DoubleRowTieback.GetUpperBound(0)
                ' The stage loop runs from 0 through GetNumberOfStages inclusive, and only stages
                ' in which the support is active are considered.
                For CheckStage = 0 To DS.GetNumberOfStages
                    If DS.Supports2(DoubleRowTieback(RowCount)).IsActive(CheckStage) Then

                        ' Code-specific anchor factors from the first code case apply when the
                        ' stage uses multiple codes or a soil code; otherwise both factors fall
                        ' back to the resource default.
                        If DS.Walls(0).Stages(CheckStage).UseMultipleCodes Or DS.Walls(0).Stages(CheckStage).SoilCode_Use Then
                            Pallw = xCodesData.Cases(0).F_ANCH_T
                            Pallp = xCodesData.Cases(0).F_ANCH_P
                        Else
                            Pallw = BinaryResources.GetDouble(9)
                            Pallp = BinaryResources.GetDouble(9)
                        End If
                        pw = BinaryResources.GetDouble(9)
                        ' Temporary supports take the F_ANCH_T factor and permanent ones take
                        ' F_ANCH_P.
                        If Not DS.Supports2(DoubleRowTieback(RowCount)).IsPermanent Then
                            pw = Pallw
                        Else
                            pw = Pallp
                        End If

                        MaxFi = Math.Max(MaxFi, DS.Supports2(DoubleRowTieback(RowCount)).AxialForces(CheckStage) * pw)
                        ' The governing support and stage are the ones with the largest
                        ' UtilizationStr. Because the comparison is strict, ties keep the first
                        ' one found, which is the earlier row and then the earlier stage.
                        If DS.Supports2(DoubleRowTieback(RowCount)).UtilizationStr(CheckStage) > MaxPair Then
                            MaxPair = DS.Supports2(DoubleRowTieback(RowCount)).UtilizationStr(CheckStage)
                            FindCollectorIndex = DoubleRowTieback(RowCount)
                            FindCollectorStage = CheckStage
                        End If
                    End If
                Next
            Next
            ' The force passed to the sizing step is the unfactored axial force at the governing
            ' support and stage. It replaces the factored maximum gathered in the loop.
            MaxFi = DS.Supports2(FindCollectorIndex).AxialForces(FindCollectorStage)
            ' Redesign only runs when the governing force magnitude exceeds the threshold from
            ' GetDouble(8); below it, the catalog is left alone and only the capacity refresh at
            ' the end runs.
            If Math.Abs(MaxFi) > BinaryResources.GetDouble(8) Then
                If Permanent Then
                    Redesign = True
                    AverageDistance = BinaryResources.GetDouble(3391)
                End If
                TiebackSelected = DS.Supports2(FindCollectorIndex).Index
                ' SelectedSupportCollector is reused here to hold the current strand count. CInt
                ' rounds to the nearest integer, with halves going to the even number.
                SelectedSupportCollector = CInt(SteelTiebackList(TiebackSelected).Nstrands)
                AverageAngle = SteelTiebackList(TiebackSelected).AllSTR
                ' The stage's ey value picks the allowable stress ratio. Cases 1 and 2 use the
                ' stage's FS_TiebackSTR and set Redesign. Case 2 also lets a flagged steel code
                ' profile supply the ratio instead. Case 0 keeps the catalog AllSTR and leaves
                ' Redesign False.
                Select Case DS.Walls(0).Stages(FindCollectorStage).ey
                    Case 1
                        AverageAngle = DS.Walls(0).Stages(FindCollectorStage).FS_TiebackSTR
                        Redesign = True
                    Case 2
                        AverageAngle = DS.Walls(0).Stages(FindCollectorStage).FS_TiebackSTR
                        If CodeRecords(DS.SteelCodeIndex).IsFlagged AndAlso CodeRecords(DS.SteelCodeIndex).Profile IsNot Nothing Then
                            AverageAngle = CodeRecords(DS.SteelCodeIndex).Profile.ReturnAlphaTieback(UNITSBook.Slots(TiebackSelected), DS.ProjectInfo)
                        End If
                        Redesign = True
                    Case 0
                        'Do Nothing
                End Select

                ' AverageDistance ends up as the resource value divided by the chosen ratio. If it
                ' was already positive, it is scaled by that quotient instead of replaced.
                If AverageDistance > BinaryResources.GetDouble(8) Then
                    AverageDistance = AverageDistance * (BinaryResources.GetDouble(9) / AverageAngle)
                Else
                    AverageDistance = BinaryResources.GetDouble(9) / AverageAngle
                End If
                Name = "Selected Code: " & SteelTiebackList(TiebackSelected).Name & vbNewLine
                Name = Name & "Area: " & Math.Round(SteelTiebackList(TiebackSelected).Afree, 3) & UNITSBook.GeneralInfo.h & vbNewLine
                Name = Name & "No. of strands: " & SelectedSupportCollector & vbNewLine
                ' MemberwiseClone gives a shallow copy, so Tieback_Amin resizes the copy while the
                ' catalog entry keeps its current values for the comparisons below.
                Dim myTieback As Tieback = CType(SteelTiebackList(DS.Supports2(FindCollectorIndex).Index).MemberwiseClone(), Tieback)
                ' Tieback_Amin works on the governing force magnitude together with the Redesign
                ' flag and the AverageDistance factor. Its outcome is read back only through
                ' myTieback's Afree and Nstrands.
                Tieback_Amin(myTieback, Math.Abs(MaxFi), True, ProjectEnvironmentInfo, True, True, Redesign, AverageDistance, DS.SizeStandard, DS.MySupportSteelCodeULT)
                Name = Name & "-->Redesigned Area: " & Math.Round(myTieback.Afree, 3) & UNITSBook.GeneralInfo.h & vbNewLine
                RedesignedStrands = CInt(myTieback.Nstrands)
                Name = Name & "-->Redesigned No. of strands: " & RedesignedStrands & vbNewLine
                ' A change in strand count renames the copy. For example, going from 4 to 5
                ' strands gives "5 Strand Tieback", and the report records the initial code.
                If SelectedSupportCollector <> RedesignedStrands Then
                    myTieback.Name = RedesignedStrands & " Strand Tieback"
                    Name = Name & "Initial Code: " & SteelTiebackList(TiebackSelected).Name & vbNewLine
                End If
                ' Nothing changes in the catalog unless the area changed. If an identical entry
                ' already exists, every grouped support is repointed to it. Otherwise the catalog
                ' slot is overwritten in place, which affects every support that refers to that
                ' index.
                If myTieback.Afree <> SteelTiebackList(DS.Supports2(FindCollectorIndex).Index).Afree Then
                    TiebackCheck = ReturnTiebackMatchingIndex(myTieback, SteelTiebackList)
                    If TiebackCheck < 0 Then
                        SteelTiebackList(DS.Supports2(FindCollectorIndex).Index) = myTieback
                    Else
                        For RowCount = 0 To DoubleRowTieback.GetUpperBound(0)
                            DS.Supports2(DoubleRowTieback(RowCount)).Index = TiebackCheck
                        Next
                    End If
                End If
            End If
            ' Capacities are refreshed for the whole group from whichever catalog entry each
            ' support now points at. The refresh runs whether or not a redesign happened above.
            For RowCount = 0 To DoubleRowTieback.GetUpperBound(0)
                For CheckStage = 0 To DS.GetNumberOfStages
                    If DS.Supports2(DoubleRowTieback(RowCount)).IsActive(CheckStage) Then
                        Try
                            DS.Supports2(DoubleRowTieback(RowCount)).PallSTR(CheckStage) = Math.Abs(SteelTiebackList(DS.Supports2(DoubleRowTieback(RowCount)).Index).Fall)
                            ' Utilization is the axial force divided by the structural capacity,
                            ' rounded to 3 places. For example, 120 / 150 gives 0.8. An exception
                            ' in one stage is ignored and the loop moves on to the next stage.
                            DS.Supports2(DoubleRowTieback(RowCount)).UtilizationStr(CheckStage) = Math.Round(DS.Supports2(DoubleRowTieback(RowCount)).AxialForces(CheckStage) / DS.Supports2(DoubleRowTieback(RowCount)).PallSTR(CheckStage), 3)
                            ' A support that spans to the right wall is checked against the
                            ' smaller of its geotechnical and structural capacities. For example,
                            ' PallGEO 100, PallSTR 150 and axial 120 give a StressCheck of 1.2.
                            If DS.Supports2(DoubleRowTieback(RowCount)).WallIndexEnd >= 0 And DS.UseRightWall Then
                                Dim MinForceCapacity = Math.Min(DS.Supports2(DoubleRowTieback(RowCount)).PallGEO(CheckStage), DS.Supports2(DoubleRowTieback(RowCount)).PallSTR(CheckStage))
                                DS.Supports2(DoubleRowTieback(RowCount)).StressCheck(CheckStage) = Math.Round(DS.Supports2(DoubleRowTieback(RowCount)).AxialForces(CheckStage) / MinForceCapacity, 3)
                            Else
                                DS.Supports2(DoubleRowTieback(RowCount)).StressCheck(CheckStage) = DS.Supports2(DoubleRowTieback(RowCount)).UtilizationStr(CheckStage)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        End Sub


        ''' <summary>
        ''' Redesigns the fixed (bonded) length of a tieback across all design sections. It collects
        ''' (support row, section) pairs into two parallel arrays and picks the pair and stage with
        ''' the largest subgrade reaction as governing. It runs Tieback_GEO_Redesign on that pair
        ''' and copies its rounded Lfix to every collected pair. It then reruns Update_SupportDesign
        ''' for each active stage. The function returns True once at least one active stage has been
        ''' processed.
        ''' </summary>
        Public Shared Function Redesign_TiebackSupportGEO(ByRef ImVar As Integer,
                             ByRef DsIndex As Integer,
                             ByRef SteelTiebackList As Tieback(),
                             ByRef MyWall As BoringHelpers.Boring,
                             ByRef xCodesData As ProjectInfoHelper.ProjectInfo2,
                             ByRef MySupportDesignForCollector() As Integer,
                             ByRef CollectorStageIndex() As Integer,
                             ByRef SharedDS_List As List(Of EarthPressure.SoilLayer2),
                             ByRef ALLDS As SummaryTableBuilder.DesignSection(),
                             ByRef inp_Secondary_Wall_UseKaFromSoil As Boolean,
                             ByRef inp_UseKaFromSoil As Boolean,
                             ByRef ProjectEnvironmentInfo As CountryLookup.ProjectModel) As Boolean

            Dim SelectedSupportCollector As Integer
            Dim TiebackSelected As Integer
            Dim CheckDsIndex As Integer
            Dim CheckStage As Integer
            Dim RowCount As Integer
            Dim MaxDsIndex As Integer
            Dim MaxFi As Double
            Dim ALLfix As Double
            Dim TUCindex As Integer
            Dim TUC As Integer
            Dim TempUserCode As Integer
            ' MyEnvironmentInfo is refilled by Return_TempUserCode for each stage before it is
            ' handed to the redesign and update calls.
            Dim MyEnvironmentInfo As New SoilCodeDefaults.SoilCodeSet(0)

            Dim SupportMessage As String = Nothing
            Dim UsefulMessage As String
            Redesign_TiebackSupportGEO = False
            UsefulMessage = ""
            TiebackSelected = ALLDS(DsIndex).Supports2(ImVar).Index
            SelectedSupportCollector = -1
            'Stage Selection
            Dim FindCollectorIndex As Integer, FindCollectorStage As Integer

            ' The whole redesign is skipped when the section uses the right wall and the selected
            ' support is attached to both walls.
            If Not (ALLDS(DsIndex).UseRightWall) OrElse Not ((ALLDS(DsIndex).Supports2(ImVar).WallIndex >= 0) And (ALLDS(DsIndex).Supports2(ImVar).WallIndexEnd >= 0)) Then
                ' There are three collection modes. With inp_UseKaFromSoil, the pairs are this row
                ' in this section plus the same row in every calculated section linked to the same
                ' parent. Without it, and without inp_Secondary_Wall_UseKaFromSoil, the pairs are
                ' every Type 0 support with a matching catalog index in every calculated section.
                ' Otherwise the pairs are row ImVar in every calculated section.
                If inp_UseKaFromSoil Then
                    Dim MySupportDSparent As Integer = GetMyDSparent(ALLDS, DsIndex)
                    MaxDsIndex = DsIndex
                    ' These seeds are reset or replaced by the reaction search below.
                    ' FindCollectorStage keeps StageCountC only if no reaction exceeds the
                    ' threshold.
                    MaxFi = ALLDS(MaxDsIndex).Supports2(ImVar).StressLimitB
                    FindCollectorStage = ALLDS(MaxDsIndex).Supports2(ImVar).StageCountC
                    SelectedSupportCollector = SelectedSupportCollector + 1
                    ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                    ' MySupportDesignForCollector holds the support row of each pair, and
                    ' CollectorStageIndex holds the design section index at the same position.
                    MySupportDesignForCollector(SelectedSupportCollector) = ImVar
                    ReDim Preserve CollectorStageIndex(SelectedSupportCollector)
                    CollectorStageIndex(SelectedSupportCollector) = DsIndex
                    For CheckDsIndex = 0 To ALLDS.GetUpperBound(0)
                        ' A linked section is one that is calculated, has LinkToDesignSection set
                        ' and has LinkIndex equal to this section's parent. The same row ImVar is
                        ' used in each such section.
                        If CheckDsIndex <> DsIndex AndAlso
                     (ALLDS(CheckDsIndex).LinkToDesignSection And ALLDS(CheckDsIndex).LinkIndex = MySupportDSparent) AndAlso
                     ALLDS(CheckDsIndex).IsCalculated Then
                            SelectedSupportCollector = SelectedSupportCollector + 1
                            ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                            MySupportDesignForCollector(SelectedSupportCollector) = ImVar
                            ReDim Preserve CollectorStageIndex(SelectedSupportCollector)
                            CollectorStageIndex(SelectedSupportCollector) = CheckDsIndex
                        End If
                    Next
                ElseIf Not inp_Secondary_Wall_UseKaFromSoil Then
                    For CheckDsIndex = 0 To ALLDS.GetUpperBound(0)
                        If ALLDS(CheckDsIndex).IsCalculated Then
                            ' An exception stops the scan of that one section's supports, while
                            ' the other sections are still scanned.
                            Try
                                For RowCount = 0 To ALLDS(CheckDsIndex).Supports2.Count - 1
                                    If ALLDS(CheckDsIndex).Supports2(RowCount).Type = 0 Then
                                        ' Supports attached to both walls in a right-wall section
                                        ' are excluded from the group in every mode.
                                        If ALLDS(CheckDsIndex).UseRightWall AndAlso ((ALLDS(CheckDsIndex).Supports2(RowCount).WallIndex >= 0) And (ALLDS(CheckDsIndex).Supports2(RowCount).WallIndexEnd >= 0)) Then
                                            'Do Nothing
                                        Else
                                            If TiebackSelected = ALLDS(CheckDsIndex).Supports2(RowCount).Index Then
                                                SelectedSupportCollector = SelectedSupportCollector + 1
                                                ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                                                MySupportDesignForCollector(SelectedSupportCollector) = RowCount
                                                ReDim Preserve CollectorStageIndex(SelectedSupportCollector)
                                                CollectorStageIndex(SelectedSupportCollector) = CheckDsIndex
                                            End If
                                        End If
                                    End If
                                Next
                            Catch
                            End Try
                        End If
                    Next
                Else
                    For CheckDsIndex = 0 To ALLDS.GetUpperBound(0)
                        If ALLDS(CheckDsIndex).IsCalculated Then
                            Try
                                For RowCount = 0 To ALLDS(CheckDsIndex).Supports2.Count - 1
                                    If ALLDS(CheckDsIndex).Supports2(RowCount).Type = 0 And RowCount = ImVar Then
                                        If ALLDS(CheckDsIndex).UseRightWall AndAlso ((ALLDS(CheckDsIndex).Supports2(RowCount).WallIndex >= 0) And (ALLDS(CheckDsIndex).Supports2(RowCount).WallIndexEnd >= 0)) Then
                                            'Do Nothing
                                        Else
                                            SelectedSupportCollector = SelectedSupportCollector + 1
                                            ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                                            MySupportDesignForCollector(SelectedSupportCollector) = RowCount
                                            ReDim Preserve CollectorStageIndex(SelectedSupportCollector)
                                            CollectorStageIndex(SelectedSupportCollector) = CheckDsIndex
                                        End If
                                    End If
                                Next
                            Catch
                            End Try
                        End If
                    Next
                End If

                ' The governing pair and stage are the ones with the largest subgrade reaction
                ' above the GetDouble(8) threshold; ties keep the first found. For example,
                ' reactions of 40 in section 0, stage 2 and 55 in section 3, stage 1 select
                ' section 3, stage 1.
                MaxFi = BinaryResources.GetDouble(8)
                For RowCount = 0 To MySupportDesignForCollector.GetUpperBound(0)
                    CheckDsIndex = CollectorStageIndex(RowCount)
                    For CheckStage = 0 To ALLDS(CheckDsIndex).GetNumberOfStages
                        If ALLDS(CheckDsIndex).Supports2(MySupportDesignForCollector(RowCount)).SubgradeReactions(CheckStage) > MaxFi Then
                            MaxFi = ALLDS(CheckDsIndex).Supports2(MySupportDesignForCollector(RowCount)).SubgradeReactions(CheckStage)
                            FindCollectorIndex = MySupportDesignForCollector(RowCount)
                            MaxDsIndex = CheckDsIndex
                            FindCollectorStage = CheckStage
                        End If
                    Next
                Next
                Dim fix_fxSup = ALLDS(MaxDsIndex).Supports2(FindCollectorIndex).AxialForces(FindCollectorStage)

                ' When no reaction exceeds the threshold, no geotechnical redesign runs. ALLfix
                ' then keeps its default of 0, and the loop below still writes that value to each
                ' collected support.
                If Math.Abs(MaxFi) > BinaryResources.GetDouble(8) Then
                    ' The governing support's WallIndex selects which wall's MyWall and Settings
                    ' are passed to the redesign.
                    TUCindex = ALLDS(MaxDsIndex).Supports2(FindCollectorIndex).WallIndex
                    ' With multiple codes, the first checked entry in MultCode supplies the code
                    ' index. Otherwise TempUserCode keeps its earlier value.
                    If ALLDS(MaxDsIndex).Walls(0).Stages(0).UseMultipleCodes Then
                        For TUC = 0 To ALLDS(MaxDsIndex).Walls(0).Stages(0).MultCode.Count - 1
                            If ALLDS(MaxDsIndex).Walls(0).Stages(0).Mult_Codes(TUC) Then
                                TempUserCode = ALLDS(MaxDsIndex).Walls(0).Stages(0).MultCode.Item(TUC).CodeIndex
                                Exit For
                            End If
                        Next
                    End If
                    ' The stage's code data must be loaded into MyEnvironmentInfo before
                    ' Tieback_GEO_Redesign, which receives it as an argument.
                    ALLDS(MaxDsIndex).Return_TempUserCode(FindCollectorStage, TempUserCode, MyEnvironmentInfo)
                    Tieback_GEO_Redesign(ALLDS(MaxDsIndex).Supports2(FindCollectorIndex), FindCollectorStage, SteelTiebackList(ALLDS(MaxDsIndex).Supports2(FindCollectorIndex).Index), ALLDS(MaxDsIndex).Walls(ALLDS(MaxDsIndex).Supports2(FindCollectorIndex).WallIndex).Stages, MyWall, ALLDS(MaxDsIndex).Walls(TUCindex).MyWall, xCodesData, True, SharedDS_List, MyEnvironmentInfo, ALLDS(MaxDsIndex), ALLDS(MaxDsIndex).UseCustomLineMode, ALLDS(MaxDsIndex).Walls(TUCindex).Settings, ProjectEnvironmentInfo)
                    ' The redesigned fixed length is rounded to 3 places so that every collected
                    ' support receives the identical value.
                    ALLfix = Math.Round(ALLDS(MaxDsIndex).Supports2(FindCollectorIndex).Lfix, 3)
                End If
                For RowCount = 0 To MySupportDesignForCollector.GetUpperBound(0)
                    CheckDsIndex = CollectorStageIndex(RowCount)
                    ' The code index is looked up again for each section because sections can
                    ' differ. When a section does not use multiple codes, the value carried over
                    ' from the previous entry is used.
                    If ALLDS(CheckDsIndex).Walls(0).Stages(0).UseMultipleCodes Then
                        For TUC = 0 To ALLDS(CheckDsIndex).Walls(0).Stages(0).MultCode.Count - 1
                            If ALLDS(CheckDsIndex).Walls(0).Stages(0).Mult_Codes(TUC) Then
                                TempUserCode = ALLDS(CheckDsIndex).Walls(0).Stages(0).MultCode.Item(TUC).CodeIndex
                                Exit For
                            End If
                        Next
                    End If
                    ' All pairs share the governing Lfix, so supports using the same catalog entry
                    ' end up with the same fixed length in every section.
                    ALLDS(CheckDsIndex).Supports2(MySupportDesignForCollector(RowCount)).Lfix = ALLfix
                    Dim Rsupport = MySupportDesignForCollector(RowCount)
                    For CheckStage = 0 To ALLDS(CheckDsIndex).GetNumberOfStages
                        If ALLDS(CheckDsIndex).Supports2(Rsupport).IsActive(CheckStage) Then
                            ALLDS(CheckDsIndex).Return_TempUserCode(CheckStage, TempUserCode, MyEnvironmentInfo)
                            TUCindex = ALLDS(CheckDsIndex).Supports2(Rsupport).WallIndex
                            Try
                                ' Each active stage is re-evaluated with that stage's code data
                                ' and the support's own wall. Exceptions are ignored, and the
                                ' stage still counts toward a True result.
                                Call Update_SupportDesign(CheckStage,
                                                          ALLDS(CheckDsIndex).Supports2,
                                                          ALLDS(CheckDsIndex).Walls(TUCindex).MyWall,
                                                          MyWall,
                                                          xCodesData.UnitSystem,
                                                          SharedDS_List,
                                                          MyEnvironmentInfo, ALLDS(CheckDsIndex), CheckDsIndex,
                                                          ALLDS(CheckDsIndex).UseCustomLineMode,
                                                          Rsupport,
                                                          SupportMessage,
                                                          UsefulMessage,
                                                          ProjectEnvironmentInfo)
                            Catch ex As Exception
                            End Try
                            ' Rsupport is restored to the collected row so that the next stage
                            ' works on the same support.
                            Rsupport = MySupportDesignForCollector(RowCount)
                            Redesign_TiebackSupportGEO = True
                        End If
                    Next
                Next
            End If
            Return Redesign_TiebackSupportGEO
        End Function


        ''' <summary>
        ''' Single-section form of the geotechnical redesign. It works only on DS, collects support
        ''' rows without a parallel section array, and applies the governing Lfix to every collected
        ''' row.
        ''' </summary>
        Public Shared Function Redesign_TiebackSupportGEOSingleDS(ByRef ImVar As Integer,
                             ByRef DsIndex As Integer,
                             ByRef SteelTiebackList As Tieback(),
                             ByRef MyWall As BoringHelpers.Boring,
                             ByRef xCodesData As ProjectInfoHelper.ProjectInfo2,
                             ByRef MySupportDesignForCollector() As Integer,
                             ByRef SharedDS_List As List(Of EarthPressure.SoilLayer2),
                             ByRef DS As SummaryTableBuilder.DesignSection,
                             ByRef inp_Secondary_Wall_UseKaFromSoil As Boolean,
                             ByRef inp_UseKaFromSoil As Boolean,
                             ByRef ProjectEnvironmentInfo As CountryLookup.ProjectModel) As Boolean


            Dim SelectedSupportCollector As Integer
            Dim TiebackSelected As Integer
            Dim CheckDsIndex As Integer
            Dim CheckStage As Integer
            Dim RowCount As Integer
            Dim MaxFi As Double
            Dim ALLfix As Double
            Dim TUCindex As Integer
            Dim TUC As Integer
            Dim TempUserCode As Integer
            Dim MyEnvironmentInfo As New SoilCodeDefaults.SoilCodeSet(0)

            Dim SupportMessage As String = Nothing
            Dim UsefulMessage As String
            Redesign_TiebackSupportGEOSingleDS = False
            UsefulMessage = ""
            TiebackSelected = DS.Supports2(ImVar).Index
            SelectedSupportCollector = -1
            'Stage Selection
            Dim FindCollectorIndex As Integer, FindCollectorStage As Integer

            If Not (DS.UseRightWall) OrElse Not ((DS.Supports2(ImVar).WallIndex >= 0) And (DS.Supports2(ImVar).WallIndexEnd >= 0)) Then
                ' Unlike the all-sections form, this branch is not exclusive. After ImVar is added
                ' here, one of the two scans below still runs and can add further rows, including
                ' ImVar again.
                If inp_UseKaFromSoil Then
                    ' These seeds are reset or replaced by the reaction search below.
                    ' FindCollectorStage keeps StageCountC only if no reaction exceeds the
                    ' threshold.
                    MaxFi = DS.Supports2(ImVar).StressLimitB
                    FindCollectorStage = DS.Supports2(ImVar).StageCountC
                    SelectedSupportCollector = SelectedSupportCollector + 1
                    ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                    MySupportDesignForCollector(SelectedSupportCollector) = ImVar
                End If

                ' Without inp_Secondary_Wall_UseKaFromSoil, every Type 0 row with the same catalog
                ' index is collected. Otherwise only row ImVar is collected. Rows attached to both
                ' walls in a right-wall section are always skipped.
                If Not inp_Secondary_Wall_UseKaFromSoil Then

                    ' An exception ends the scan, keeping the rows already collected.
                    Try
                        For RowCount = 0 To DS.Supports2.Count - 1
                            If DS.Supports2(RowCount).Type = 0 Then
                                If DS.UseRightWall AndAlso ((DS.Supports2(RowCount).WallIndex >= 0) And (DS.Supports2(RowCount).WallIndexEnd >= 0)) Then
                                    'Do Nothing
                                Else
                                    If TiebackSelected = DS.Supports2(RowCount).Index Then
                                        SelectedSupportCollector = SelectedSupportCollector + 1
                                        ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                                        MySupportDesignForCollector(SelectedSupportCollector) = RowCount
                                    End If
                                End If
                            End If
                        Next
                    Catch
                    End Try
                Else
                    Try
                        For RowCount = 0 To DS.Supports2.Count - 1
                            If DS.Supports2(RowCount).Type = 0 And RowCount = ImVar Then
                                If DS.UseRightWall AndAlso ((DS.Supports2(RowCount).WallIndex >= 0) And (DS.Supports2(RowCount).WallIndexEnd >= 0)) Then
                                    'Do Nothing
                                Else
                                    SelectedSupportCollector = SelectedSupportCollector + 1
                                    ReDim Preserve MySupportDesignForCollector(SelectedSupportCollector)
                                    MySupportDesignForCollector(SelectedSupportCollector) = RowCount
                                End If
                            End If
                        Next
                    Catch
                    End Try
                End If

                ' The governing row and stage are the ones with the largest subgrade reaction
                ' above the GetDouble(8) threshold. Because the comparison is strict, the first of
                ' equal values wins.
                MaxFi = BinaryResources.GetDouble(8)
                For RowCount = 0 To MySupportDesignForCollector.GetUpperBound(0)
                    For CheckStage = 0 To DS.GetNumberOfStages
                        If DS.Supports2(MySupportDesignForCollector(RowCount)).SubgradeReactions(CheckStage) > MaxFi Then
                            MaxFi = DS.Supports2(MySupportDesignForCollector(RowCount)).SubgradeReactions(CheckStage)
                            FindCollectorIndex = MySupportDesignForCollector(RowCount)
                            FindCollectorStage = CheckStage
                        End If
                    Next
                Next
                Dim fix_fxSup = DS.Supports2(FindCollectorIndex).AxialForces(FindCollectorStage)

                ' When no reaction exceeds the threshold, ALLfix keeps its default of 0, and that
                ' value is written to each collected row below.
                If Math.Abs(MaxFi) > BinaryResources.GetDouble(8) Then
                    TUCindex = DS.Supports2(FindCollectorIndex).WallIndex
                    ' The first checked entry in MultCode supplies the code index used to load
                    ' this stage's code data.
                    If DS.Walls(0).Stages(0).UseMultipleCodes Then
                        For TUC = 0 To DS.Walls(0).Stages(0).MultCode.Count - 1
                            If DS.Walls(0).Stages(0).Mult_Codes(TUC) Then
                                TempUserCode = DS.Walls(0).Stages(0).MultCode.Item(TUC).CodeIndex
                                Exit For
                            End If
                        Next
                    End If
                    DS.Return_TempUserCode(FindCollectorStage, TempUserCode, MyEnvironmentInfo)
                    ' The redesign uses the governing row's own wall stages together with the
                    ' MyWall and Settings of the wall at TUCindex.
                    Tieback_GEO_Redesign(DS.Supports2(FindCollectorIndex), FindCollectorStage, SteelTiebackList(DS.Supports2(FindCollectorIndex).Index), DS.Walls(DS.Supports2(FindCollectorIndex).WallIndex).Stages, MyWall, DS.Walls(TUCindex).MyWall, xCodesData, True, SharedDS_List, MyEnvironmentInfo, DS, DS.UseCustomLineMode, DS.Walls(TUCindex).Settings, ProjectEnvironmentInfo)
                    ' The result is rounded to 3 places before being shared across the group.
                    ALLfix = Math.Round(DS.Supports2(FindCollectorIndex).Lfix, 3)

                End If
                For RowCount = 0 To MySupportDesignForCollector.GetUpperBound(0)
                    If DS.Walls(0).Stages(0).UseMultipleCodes Then
                        For TUC = 0 To DS.Walls(0).Stages(0).MultCode.Count - 1
                            If DS.Walls(0).Stages(0).Mult_Codes(TUC) Then
                                TempUserCode = DS.Walls(0).Stages(0).MultCode.Item(TUC).CodeIndex
                                Exit For
                            End If
                        Next
                    End If
                    ' Every collected row receives the same fixed length before its active stages
                    ' are re-evaluated.
                    DS.Supports2(MySupportDesignForCollector(RowCount)).Lfix = ALLfix
                    Dim Rsupport = MySupportDesignForCollector(RowCount)
                    For CheckStage = 0 To DS.GetNumberOfStages
                        If DS.Supports2(Rsupport).IsActive(CheckStage) Then
                            DS.Return_TempUserCode(CheckStage, TempUserCode, MyEnvironmentInfo)
                            TUCindex = DS.Supports2(Rsupport).WallIndex
                            Try
                                ' Each active stage is recomputed with its own code data.
                                ' Exceptions are ignored, and the function still returns True for
                                ' that stage.
                                Call Update_SupportDesign(CheckStage,
                                                          DS.Supports2,
                                                          DS.Walls(TUCindex).MyWall,
                                                          MyWall,
                                                          xCodesData.UnitSystem,
                                                          SharedDS_List,
                                                          MyEnvironmentInfo, DS, CheckDsIndex,
                                                          DS.UseCustomLineMode, Rsupport,
                                                          SupportMessage,
                                                          UsefulMessage,
                                                          ProjectEnvironmentInfo)
                            Catch ex As Exception
                            End Try
                            Rsupport = MySupportDesignForCollector(RowCount)
                            Redesign_TiebackSupportGEOSingleDS = True
                        End If
                    Next
                Next
            End If
            Return Redesign_TiebackSupportGEOSingleDS
        End Function

        ''' <summary>
        ''' Finds the first catalog entry whose Type, RebarMatIndex, Dfix and Afree all exactly
        ''' equal those of TiebackMat. It returns that entry's position, or -1 when nothing matches
        ''' or the array is Nothing. The comparisons use exact Double equality, so areas that differ
        ''' only by rounding do not match.
        ''' </summary>
        Public Function ReturnTiebackMatchingIndex(ByRef TiebackMat As Tieback, ByRef SteelMaterial1() As Tieback) As Integer
            Dim SteelCodeSearch As Integer
            If SteelMaterial1 Is Nothing Then
                Return -1
            Else
                For SteelCodeSearch = 0 To SteelMaterial1.GetUpperBound(0)
                    If TiebackMat.Type = SteelMaterial1(SteelCodeSearch).Type Then
                        If TiebackMat.RebarMatIndex = SteelMaterial1(SteelCodeSearch).RebarMatIndex Then
                            If TiebackMat.Dfix = SteelMaterial1(SteelCodeSearch).Dfix Then
                                If TiebackMat.Afree = SteelMaterial1(SteelCodeSearch).Afree Then
                                    Return SteelCodeSearch
                                End If
                            End If
                        End If
                    End If
                Next
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Resets capacities in the project's tieback slots. Each slot whose AllSTR exceeds the
        ''' GetDouble(9) resource value gets the ALL steel code yield of the first design section.
        ''' Its Fmax is then recomputed from the ULT code yield and its Fall from the new AllSTR,
        ''' both rounded to 2 places.
        ''' </summary>
        Public Sub RecheckTiebackCapacity(ByRef TheDS() As SummaryTableBuilder.DesignSection, ByRef MyConcreteTiebackList As CountryLookup.ProjectModel)

            ' Any exception, for example an empty TheDS or a missing Slots array, ends the pass.
            ' Slots processed before the failure keep their new values.
            Try
                For TiebackMatIndex = 0 To MyConcreteTiebackList.Slots.GetUpperBound(0)
                    If MyConcreteTiebackList.Slots(TiebackMatIndex).AllSTR > BinaryResources.GetDouble(9) Then
                        MyConcreteTiebackList.Slots(TiebackMatIndex).AllSTR = CodeRecords(TheDS(0).MySupportSteelCodeALL).Yield
                        ' Fmax must use the ULT yield, while Fall below uses the AllSTR value just
                        ' assigned. Because of this, AllSTR has to be set before Fall is computed.
                        MyConcreteTiebackList.Slots(TiebackMatIndex).Fmax = Math.Round(MyConcreteTiebackList.Slots(TiebackMatIndex).TiebackFmax(TheDS(0).ProjectInfo, CodeRecords(TheDS(0).MySupportSteelCodeULT).Yield), 2)
                        MyConcreteTiebackList.Slots(TiebackMatIndex).Fall = Math.Round(MyConcreteTiebackList.Slots(TiebackMatIndex).TiebackFmax(TheDS(0).ProjectInfo, MyConcreteTiebackList.Slots(TiebackMatIndex).AllSTR), 2)
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Module

#End Region
