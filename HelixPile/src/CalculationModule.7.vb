Partial Module CalculationModule

    Partial Public Class CommandHandler
        ''' <summary>
        ''' Resolves the owning design section of item i_no through GetMyDSparent and works on that
        ''' section's stone columns. If it has none, nothing is asked. Otherwise the user must
        ''' confirm in a message box. Only an answer equal to the stored confirmation result clears
        ''' the list.
        ''' </summary>
        Public Sub AskDeleteAllStoneColumns(ByRef i_no As Integer, ByRef pd As CountryLookup.ProjectModel)
            Dim ds As Integer = MOD_DesignSection.GetMyDSparent(pd.DesignSections, i_no)
            With pd.DesignSections(ds)
                If .StoneColumns.Count = 0 Then Exit Sub
                Dim FICH As MsgBoxResult
                FICH = MsgBox(TextDecoder.Decode("", 60819), CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle + TextDecoder.Decode("", 59930))
                ' After the clear, ExamineAllLinks runs on the same section index. Sections linked
                ' to this one then see the removal. Any other answer leaves the columns and links
                ' untouched.
                If FICH = BinaryResources.GetInt(17) Then .StoneColumns.Clear() : SummaryTableBuilder.ExamineAllLinks(ds, pd.DesignSections)
            End With
        End Sub
        ''' <summary>
        ''' Routes a spoken "create" command by its support codes. The soil-layer code is checked
        ''' first and wins over the linked-section code when both are present. A soil command
        ''' without a recognised soil type does nothing, and it does not fall through to the
        ''' linked-section branch.
        ''' </summary>
        Public Sub HandleCreateCommand(ByRef r As VoiceCommands.ReasonData, ByRef ds As SummaryTableBuilder.DesignSection(), ByRef i_no As Integer, ByRef k As Integer, ByRef pd As CountryLookup.ProjectModel)
            If r.SupportCodes.Contains(BinaryResources.GetInt(3149)) Then
                If r.HasSoilTypeItem Then
                    ' The boring passed in is the one selected by this section's BoringIndex. The
                    ' project's Sleeves list is passed as the soil list, so the new soil is
                    ' appended to Sleeves.
                    HandleCreateSoilLayer(r, ds(i_no), pd.Borings(ds(i_no).BoringIndex), pd.Sleeves, pd.Slabs, pd)
                    ' Runs after the append, on that same list, so the soil that was just added is
                    ' included.
                    EarthPressure.SoilLayer2.SetEmptyTags(pd.Sleeves)
                End If
            ElseIf r.SupportCodes.Contains(BinaryResources.GetInt(3330)) Then
                HandleAddLinkedDesignSection(r, ds, i_no, k, pd)
            End If
        End Sub
        ''' <summary>
        ''' Voice command "create a layer of (soil type)": a soil of the spoken general type is added
        ''' to the project's soils, and the boring takes a layer of it at the spoken elevation (the
        ''' first number), else below its last layer.
        ''' </summary>
        Public Sub HandleCreateSoilLayer(ByRef r As VoiceCommands.ReasonData, ByRef ds As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef slabs() As SectionModule.ConcreteSection, ByRef pd As CountryLookup.ProjectModel)
            ' The name is built from the count before the add. With two soils already present the
            ' new one is named "Soil 3".
            Dim soil As New EarthPressure.SoilLayer2
            soil.SoilType = r.ReturnGeneralSoilType()
            soil.Name = "Soil " & (soils.Count + 1)
            soils.Add(soil)
            ' The new soil is last in the list, so Count - 1 is its zero-based position. The
            ' boring layer stores this index to refer to the soil.
            Dim soilIndex As Integer = soils.Count - 1
            ' Boring layers are used 1-based here: Layers(1) is the top layer and Layers(n) the
            ' last one.
            Dim n As Integer = boring.Nlayers()
            Dim elevation As Double
            ' A spoken number is taken as the layer elevation. With no number, the new layer is
            ' placed one average layer height below the last layer. Example: tops at 10, 7 and 4
            ' with n = 3 give 4 - (10 - 4) / 3 = 2. With no number and no layers, elevation keeps
            ' its default of 0.
            If r.HasValidNumber() Then
                elevation = r.ReturnFirstValidNumber()
            ElseIf n >= 1 Then
                elevation = boring.Layers(n).EL - (boring.Layers(1).EL - boring.Layers(n).EL) / n
            End If
            ' The default n + 1 appends the layer below all the others.
            Dim layerIndex As Integer = n + 1
            ' Expects layer tops in falling order. The first layer whose top is at or below the
            ' new elevation marks the insertion point. Example: tops 10, 7, 4 and elevation 5 stop
            ' at i = 3, so the new layer goes in before the layer at 4.
            For i As Integer = 1 To n
                If elevation >= boring.Layers(i).EL Then layerIndex = i : Exit For
            Next
            boring.BoringInsertLayer(layerIndex, elevation, soilIndex)
            ' Clears the section's calculated state so that results from before the new layer are
            ' not reused.
            SummaryTableBuilder.ResetCalculatedDesignSection(ds, False)
        End Sub
        ''' <summary>
        ''' Finds or creates a section linked to i_no that uses another general analysis type. The
        ''' requested type defaults to the first stored value. Each of two support codes can
        ''' override it; when both are present the later check wins.
        ''' </summary>
        Public Sub HandleAddLinkedDesignSection(ByRef r As VoiceCommands.ReasonData, ByRef ds As SummaryTableBuilder.DesignSection(), ByRef i_no As Integer, ByRef k As Integer, ByRef pd As CountryLookup.ProjectModel)
            Dim current_analysis_type As Integer = BinaryResources.GetInt(1)
            current_analysis_type = ds(i_no).GeneneralAnalysisTypeIndex
            Dim new_analysis_type As Integer = BinaryResources.GetInt(1)
            If r.SupportCodes.Contains(BinaryResources.GetInt(3293)) Then new_analysis_type = BinaryResources.GetInt(0)
            If r.SupportCodes.Contains(BinaryResources.GetInt(3331)) Then new_analysis_type = BinaryResources.GetInt(3)
            Dim new_Ds As Integer = -1
            Dim Title1 As String = ""
            ' The title suffix is chosen by the literal values 1 and 2. For 0, or any other value,
            ' Title1 stays empty, and the new section then gets a name equal to its parent's.
            Select Case new_analysis_type
                Case 1
                    Title1 = TextDecoder.Decode("", 61264)
                Case 2
                    Title1 = TextDecoder.Decode("", 62643)
                Case 0
            End Select
            ' Nothing is done when the section already uses the requested type.
            If current_analysis_type <> new_analysis_type Then
                ' Looks for an existing section that points back to i_no through LinkIndex, has
                ' its link flag set and uses the requested type. The first such match is reused
                ' instead of adding a duplicate.
                For i = BinaryResources.GetInt(1) To ds.GetUpperBound(BinaryResources.GetInt(1))
                    If i <> i_no Then
                        If ds(i).LinkToDesignSection AndAlso ds(i).LinkIndex = i_no AndAlso ds(i).GeneneralAnalysisTypeIndex = new_analysis_type Then
                            new_Ds = i : Exit For
                        End If
                    End If
                Next i
                ' new_Ds still holding its -1 start value means no section matched.
                If new_Ds < BinaryResources.GetInt(1) Then
                    SummaryTableBuilder.ADD_DesignSection(ds, i_no, BinaryResources.GetInt(0), BinaryResources.GetInt(0), pd)
                    ' ADD_DesignSection is expected to grow the array, so the new section is taken
                    ' as the last element.
                    new_Ds = ds.GetUpperBound(BinaryResources.GetInt(1))
                    ' Marks the new section as linked to i_no and resets its results and FEM-model
                    ' flags. Nothing computed is carried over from its source.
                    ds(new_Ds).LinkIndex = i_no : ds(new_Ds).LinkToDesignSection = BinaryResources.GetInt(0) : ds(new_Ds).HasResults = BinaryResources.GetInt(0) : ds(new_Ds).HasFemModel = BinaryResources.GetInt(0)
                    ds(new_Ds).ApplyGeneralHigherOrderAnalysis(new_analysis_type)
                    ' Wall friction and the suffixed name are applied only to analysis types above
                    ' the stored threshold. Sections of lower types keep the name set by
                    ' ADD_DesignSection.
                    If new_analysis_type > BinaryResources.GetInt(1) Then
                        ds(new_Ds).ApplyWallFrictionBasedOnAnalysisAndWAll(new_analysis_type, pd)
                        ds(new_Ds).Name = ds(i_no).Name & Title1
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Gives soil si to the boring between EL1 (top) and EL2 (bottom), with layer boundaries
        ''' made at both elevations where needed. si_bot keeps the soil of the layer at EL2 as it
        ''' was on entry. When the lower boundary is created, the ground below it keeps that
        ''' original soil.
        ''' </summary>
        Public Sub InsertLayerWithTwoElevations(ByRef EL1 As Double, ByRef EL2 As Double, ByRef b As BoringHelpers.Boring, ByRef p_from As EarthPressure.SoilLayer2, ByRef si As Integer, ByRef pt As SummaryTableBuilder.DesignSection)
            Dim index As Integer = SurfaceLineModule.LayerIndexAtEL(b, EL2)
            Dim si_bot As Integer = b.Layers(index).SoilTypeIndex
' Each insertion changes the layer indexes, so both indexes are looked up again from here. The
' loop ends only when both elevations sit on existing layer tops, within the rounding used below.
again:
            Dim layer_top_index As Integer = SurfaceLineModule.LayerIndexAtEL(b, EL1)
            Dim layer_bot_index As Integer = SurfaceLineModule.LayerIndexAtEL(b, EL2)
            Dim si_bot1 As Integer = b.Layers(layer_bot_index).SoilTypeIndex
            ' Compares at a fixed number of decimals, so a top that differs from EL1 only by
            ' floating-point noise counts as the same boundary.
            If Math.Round(EL1, BinaryResources.GetInt(2)) = Math.Round(b.Layers(layer_top_index).EL, BinaryResources.GetInt(2)) Then
                b.Layers(layer_top_index).SoilTypeIndex = si
                ' OCR is kept at or above a stored floor. Ko is derived from the source soil's OCR
                ' and friction angle with the Mayne-Kulhawy sand relation.
                b.Layers(layer_top_index).OCR = Math.Max(BinaryResources.GetDouble(9), p_from.OCR)
                b.Layers(layer_top_index).Ko = EarthPressure.Ko_MayneKullhawy_1982_Sands(p_from.OCR, p_from.FrictionAngle, BinaryResources.GetInt(1))
            Else
                ' Adds a boundary at EL1 with the new soil, then starts over so that indexes are
                ' refreshed.
                Call b.BoringInsertLayer(layer_top_index, EL1, si)
                GoTo again
            End If
            ' Once EL2 is also a layer top, every layer from the top boundary down to just above
            ' the bottom boundary takes the new soil, OCR and Ko. The layer that starts at EL2
            ' keeps its soil.
            If Math.Round(EL2, BinaryResources.GetInt(2)) = Math.Round(b.Layers(layer_bot_index).EL, BinaryResources.GetInt(2)) Then
                For i = layer_top_index To layer_bot_index - BinaryResources.GetInt(0)
                    b.Layers(i).SoilTypeIndex = si : b.Layers(i).OCR = Math.Max(BinaryResources.GetDouble(9), p_from.OCR) : b.Layers(i).Ko = EarthPressure.Ko_MayneKullhawy_1982_Sands(p_from.OCR, p_from.FrictionAngle, BinaryResources.GetInt(1))
                Next i
                Exit Sub
            Else
                ' Adds the lower boundary with the original bottom soil and starts over. The
                ' restart expects that the inserted layer is found at EL2 on the next pass.
                Dim dummy = b.Layers(layer_bot_index).SoilTypeIndex : Call b.BoringInsertLayer(layer_bot_index, EL2, si_bot)
                GoTo again
            End If
        End Sub
        ''' <summary>
        ''' Gives soil si to every layer from EL1 down to the end of the boring, creating a boundary
        ''' at EL1 if none exists.
        ''' </summary>
        Public Sub InsertLayerFromElevation(ByRef EL1 As Double, ByRef b As BoringHelpers.Boring,
             ByRef p_from As EarthPressure.SoilLayer2, ByRef si As Integer, ByRef pt As SummaryTableBuilder.DesignSection)
            Dim index As Integer = SurfaceLineModule.LayerIndexAtEL(b, EL1)
            ' A new layer is inserted only when EL1 lies below the top of the layer that contains
            ' it. If EL1 equals that top, the existing layer is reused.
            If EL1 < b.Layers(index).EL Then b.BoringInsertLayer(index, EL1, si)
            ' Looked up again because the insertion shifted the indexes.
            index = SurfaceLineModule.LayerIndexAtEL(b, EL1)
            ' Runs to the end of the Layers collection, so all lower layers are overwritten with
            ' the same soil, OCR floor and Ko.
            For i = index To b.Layers.Count - BinaryResources.GetInt(0)
                b.Layers(i).SoilTypeIndex = si : b.Layers(i).OCR = Math.Max(BinaryResources.GetDouble(9), p_from.OCR) : b.Layers(i).Ko = EarthPressure.Ko_MayneKullhawy_1982_Sands(p_from.OCR, p_from.FrictionAngle, BinaryResources.GetInt(1))
            Next i
        End Sub
        ''' <summary>
        ''' Maps a sand characterization to an estimated SPT value. The categories are consecutive
        ''' codes starting at a stored base, with five entries. Any other code returns the stored
        ''' default.
        ''' </summary>
        Public Function EstimateSPTfromSandCharacterization(ByRef SoilCharacterization As Integer) As Double
            Dim res As Double = BinaryResources.GetDouble(8)
            Select Case SoilCharacterization
                Case BinaryResources.GetInt(3339)
                    res = BinaryResources.GetDouble(9)
                Case BinaryResources.GetInt(3339) + 1
                    res = BinaryResources.GetDouble(92)
                Case BinaryResources.GetInt(3339) + 2
                    res = BinaryResources.GetDouble(318)
                Case BinaryResources.GetInt(3339) + 3
                    res = BinaryResources.GetDouble(359)
                Case BinaryResources.GetInt(3339) + 4
                    res = BinaryResources.GetDouble(98)
            End Select
            Return res
        End Function
        ''' <summary>
        ''' Same lookup as the sand version but for clay, with six consecutive characterization
        ''' codes from their own stored base and the same default.
        ''' </summary>
        Public Function EstimateSPTfromClayCharacterization(ByRef SoilCharacterization As Integer) As Double
            Dim res As Double = BinaryResources.GetDouble(8)
            Select Case SoilCharacterization
                Case BinaryResources.GetInt(3340)
                    res = BinaryResources.GetDouble(17)
                Case BinaryResources.GetInt(3340) + 1
                    res = BinaryResources.GetDouble(11)
                Case BinaryResources.GetInt(3340) + 2
                    res = BinaryResources.GetDouble(93)
                Case BinaryResources.GetInt(3340) + 3
                    res = BinaryResources.GetDouble(97)
                Case BinaryResources.GetInt(3340) + 4
                    res = BinaryResources.GetDouble(195)
                Case BinaryResources.GetInt(3340) + 5
                    res = BinaryResources.GetDouble(87)
            End Select
            Return res
        End Function
        ''' <summary>
        ''' Picks a base permeability from the support codes, scales it, converts it to the
        ''' project's units and rounds it. The checks run in sequence without Else, so when several
        ''' codes are present the last matching line sets the value.
        ''' </summary>
        Public Function EstimatePermeability(ByRef reason As VoiceCommands.ReasonData, ByRef n As ProjectInfoHelper.ProjectInfo2) As Double
            Dim res As Double = BinaryResources.GetDouble(241)
            Dim value As Double = BinaryResources.GetDouble(16)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3341)) Then value = BinaryResources.GetDouble(455)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(2255)) Then value = BinaryResources.GetDouble(241)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3342)) Then value = BinaryResources.GetDouble(480)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3335)) Then value = BinaryResources.GetDouble(426)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3343)) Then value = BinaryResources.GetDouble(16)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3332)) Then value = BinaryResources.GetDouble(241)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3344)) Then value = BinaryResources.GetDouble(480)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3345)) Then value = BinaryResources.GetDouble(480)
            If reason.SupportCodes.Contains(BinaryResources.GetInt(3336)) Then value = BinaryResources.GetDouble(241)
            ' res is a fixed stored multiplier applied to whichever base value was chosen.
            value = value * res
            ' Units other than the stored reference system are converted by the ratio of the
            ' reference system's length factor to the project system's factor in MaterialTable.
            ' Project systems are offset by a stored amount to index that table.
            If n.UnitSystem <> BinaryResources.GetInt(3) Then value = value * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(n.UnitSystem - BinaryResources.GetInt(0)).L)
            ' Rounded to a stored number of decimals after conversion, so the precision applies in
            ' the project's units.
            value = Math.Round(value, BinaryResources.GetInt(23))
            Return value
        End Function
        ''' <summary>
        ''' Returns support indexes ordered from highest to lowest elevation. When the right wall is
        ''' off, all supports are candidates. When it is on, only supports whose start or end wall
        ''' equals wall_No are kept. A WhichSupport below the stored lower bound means any type;
        ''' otherwise only supports of that Type are kept.
        ''' </summary>
        Public Function GenerateOrderedSupportList(ByRef FND As SummaryTableBuilder.DesignSection, ByRef wall_No As Integer, Optional ByVal WhichSupport As Integer = -1) As List(Of Integer)
            Dim res As New List(Of Integer)
            Dim lst_Upper As Integer = FND.Supports2.Count - BinaryResources.GetInt(0)
            ' Each entry pairs a support's elevation with its original index, so the sort can move
            ' elevations while the result still refers to Supports2 positions.
            Dim d As New List(Of ElevationIndexPair)
            If Not FND.UseRightWall Then
                'Left wall only
                If WhichSupport < BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To lst_Upper
                        Dim mi As New ElevationIndexPair() : mi.Elevation = FND.Supports2(i).Elevation : mi.Index = i : d.Add(mi)
                    Next i
                Else
                    'A specific support type
                    For i = BinaryResources.GetInt(1) To lst_Upper
                        If WhichSupport = FND.Supports2(i).Type Then
                            Dim mi As New ElevationIndexPair() : mi.Elevation = FND.Supports2(i).Elevation : mi.Index = i : d.Add(mi)
                        End If
                    Next i
                End If
            Else
                'With left and right wall
                If WhichSupport < BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To lst_Upper
                        ' Or rather than OrElse: both wall fields are always read. A support that
                        ' starts or ends on the wall counts for it.
                        If FND.Supports2(i).WallIndex = wall_No Or FND.Supports2(i).WallIndexEnd = wall_No Then
                            Dim mi As New ElevationIndexPair() : mi.Elevation = FND.Supports2(i).Elevation : mi.Index = i : d.Add(mi)
                        End If
                    Next i
                Else
                    'A specific support type
                    For i = BinaryResources.GetInt(1) To lst_Upper
                        If WhichSupport = FND.Supports2(i).Type AndAlso _
                          (FND.Supports2(i).WallIndex = wall_No Or FND.Supports2(i).WallIndexEnd = wall_No) Then
                            Dim mi As New ElevationIndexPair() : mi.Elevation = FND.Supports2(i).Elevation : mi.Index = i : d.Add(mi)
                        End If
                    Next i
                End If
            End If
            'Order the List of supports from top to bottom
            If d.Count > BinaryResources.GetInt(0) Then
                ' An exchange sort. Each outer position swaps with any later entry that is higher,
                ' so it ends up holding the highest remaining elevation. Example: elevations 2, 5,
                ' 3 become 5, 2, 3 and then 5, 3, 2. Entries with equal elevations are not
                ' swapped.
                For i = BinaryResources.GetInt(1) To d.Count - BinaryResources.GetInt(3)
                    For j = i + BinaryResources.GetInt(0) To d.Count - BinaryResources.GetInt(0)
                        If d(j).Elevation > d(i).Elevation Then
                            Dim dum = d(j) : d(j) = d(i) : d(i) = dum
                        End If
                    Next j
                Next i
            End If
            'Prepare a list of indexes 1 to number of supports
            lst_Upper = d.Count - BinaryResources.GetInt(0)
            ' Copies only the original Supports2 indexes out of the sorted pairs. With no matching
            ' supports the list comes back empty.
            If lst_Upper >= BinaryResources.GetInt(1) Then For i = BinaryResources.GetInt(1) To lst_Upper : res.Add(d(i).Index) : Next i
            Return res
        End Function
        ''' <summary>
        ''' Applies every support code of a spoken command to section i_no. Commands without codes
        ''' change nothing.
        ''' </summary>
        Public Sub HandleCalculationMethods(ByRef r As VoiceCommands.ReasonData, ByRef ds As SummaryTableBuilder.DesignSection(), ByRef i_no As Integer, ByRef k As Integer)
            If r.SupportCodes.Count = 0 Then Exit Sub
            Dim pt As Integer = BinaryResources.GetInt(1)
            ' pt selects the wall. By default it is the first stored wall index. With a right wall
            ' it is -1, which the Apply_ routines take as all walls where they handle that value.
            If ds(i_no).UseRightWall Then pt = -1
            ' By default only stage k is changed. A specific code widens the range to every stage
            ' of the section.
            Dim pu As Integer = k, pv As Integer = k
            If r.SupportCodes.Contains(BinaryResources.GetInt(707)) Then pu = BinaryResources.GetInt(1) : pv = ds(i_no).GetNumberOfStages()
            ' Codes are applied in list order, so a later code can overwrite settings that an
            ' earlier code made on the same stages.
            For i = BinaryResources.GetInt(1) To r.SupportCodes.Count - BinaryResources.GetInt(0)
                Apply_CalculationMethod(r.SupportCodes(i), ds(i_no), pt, pu, pv)
            Next i
        End Sub
        ''' <summary>
        ''' Dispatches one method code by the range it falls into. Each label ends in Exit Sub, so
        ''' only one target runs for a code. Codes outside every range change nothing. pk is the
        ''' wall selector and pz to pp the stage range.
        ''' </summary>
        Public Sub Apply_CalculationMethod(ByRef ic_type As Integer, ByRef fn As SummaryTableBuilder.DesignSection, ByRef pk As Integer, ByRef pz As Integer, ByRef pp As Integer)
            Select Case ic_type
                Case BinaryResources.GetInt(22) To BinaryResources.GetInt(22) + BinaryResources.GetInt(3)
                    GoTo apply_water_unW
                Case BinaryResources.GetInt(1932) To BinaryResources.GetInt(1932) + BinaryResources.GetInt(3)
                    ' Analysis mode acts on the whole section and ignores the wall and stage
                    ' arguments.
                    Apply_AnalysisMode(fn, ic_type) 'Analysis mode
                Case BinaryResources.GetInt(1381) To BinaryResources.GetInt(1381) + 6, BinaryResources.GetInt(1381) + 12, BinaryResources.GetInt(1381) + 13, BinaryResources.GetInt(3348), BinaryResources.GetInt(3351), BinaryResources.GetInt(3352) To BinaryResources.GetInt(3352) + BinaryResources.GetInt(16)
                    GoTo calc_method_for_pressures
                Case BinaryResources.GetInt(1381) + 8 To BinaryResources.GetInt(1381) + 11, BinaryResources.GetInt(3349) To BinaryResources.GetInt(3349) + BinaryResources.GetInt(0)
                    GoTo calc_method_for_resisting_pressures
                Case BinaryResources.GetInt(3353) To BinaryResources.GetInt(3353) + BinaryResources.GetInt(2)
                    GoTo calc_method_for_pressures_lateral_earth_pressures_LEM
                ' A preset that sets driving, resisting and LEM methods together for the selected
                ' walls and stages, then sets wall friction to zero.
                Case BinaryResources.GetInt(3354)
                    Apply_DrivingPressureMethods(fn, BinaryResources.GetInt(3356), pz, pp, pk)
                    Apply_ResistingPressureMethods(fn, BinaryResources.GetInt(3357), pz, pp, pk)
                    Apply_WallAnalysisLEMmethod(fn, BinaryResources.GetInt(3358), pz, pp, pk)
                    Apply_WallFrictionToZero(fn)
                ' A preset that sets driving and LEM methods for the selected walls. It then uses
                ' -1 to apply the minimum driving pressure, negative moment and passive delta cap
                ' to every wall regardless of pk. It also sets the footing count and applies
                ' mElastic to all walls and all stages regardless of the stage range.
                Case BinaryResources.GetInt(3355)
                    Apply_DrivingPressureMethods(fn, BinaryResources.GetInt(3359), pz, pp, pk)
                    Apply_WallAnalysisLEMmethod(fn, BinaryResources.GetInt(3360), pz, pp, pk)
                    Apply_MinDrivingPressureMethod(fn, BinaryResources.GetInt(18), pz, pp, -1)
                    Apply_NegativeMomentPercent(fn, BinaryResources.GetDouble(97), pz, pp, -1)
                    Apply_MaxPassiveDeltaPercent(fn, BinaryResources.GetDouble(288), pz, pp, -1)
                    fn.FootingCount = BinaryResources.GetInt(1)
                    Apply_mElastic(fn, BinaryResources.GetDouble(11))
            End Select
            Exit Sub
calc_method_for_pressures:
            Apply_DrivingPressureMethods(fn, ic_type, pz, pp, pk)
            Exit Sub
calc_method_for_resisting_pressures:
            Apply_ResistingPressureMethods(fn, ic_type, pz, pp, pk)
            Exit Sub
calc_method_for_pressures_lateral_earth_pressures_LEM:
            Apply_WallAnalysisLEMmethod(fn, ic_type, pz, pp, pk)
            Exit Sub
apply_water_unW:
            ApplyWaterAnalysisMethod(fn, ic_type, pz, pp)
        End Sub
        ''' <summary>
        ''' Applies a code to the first wall, then, when the section has a right wall, to the wall
        ''' under the second stored index. The two passes use the same stage range.
        ''' </summary>
        Public Sub Apply_CalculationMethod(ByRef ic_type As Integer, ByRef fn As SummaryTableBuilder.DesignSection, ByRef pz As Integer, ByRef pp As Integer)
            Apply_CalculationMethod(ic_type, fn, BinaryResources.GetInt(1), pz, pp)
            If fn.UseRightWall Then Apply_CalculationMethod(ic_type, fn, BinaryResources.GetInt(0), pz, pp)
        End Sub
        ''' <summary>
        ''' Applies the same analysis mode to every section from the stored lower bound to the
        ''' array's upper bound.
        ''' </summary>
        Public Sub Apply_AnalysisMode(ByRef f As SummaryTableBuilder.DesignSection(), ByRef method_id As Integer)
            For i = BinaryResources.GetInt(1) To f.GetUpperBound(BinaryResources.GetInt(1))
                Apply_AnalysisMode(f(i), method_id)
            Next i
        End Sub
        ''' <summary>
        ''' Switches between conventional and spring-based analysis, and every matched mode also
        ''' locks the section. The first and third codes set identical flags. The fourth code of the
        ''' dispatch range matches no case here and leaves the section unchanged.
        ''' </summary>
        Public Sub Apply_AnalysisMode(ByRef fn As SummaryTableBuilder.DesignSection, ByRef method_id As Integer)
            Select Case method_id
                Case BinaryResources.GetInt(1932)
                    fn.UseConventional = BinaryResources.GetInt(0) : fn.UseSprings = BinaryResources.GetInt(1) : fn.IsLocked = BinaryResources.GetInt(1)
                Case BinaryResources.GetInt(1932) + 1
                    fn.UseConventional = BinaryResources.GetInt(1) : fn.UseSprings = BinaryResources.GetInt(0) : fn.IsLocked = BinaryResources.GetInt(1)
                Case BinaryResources.GetInt(1932) + 2
                    fn.UseConventional = BinaryResources.GetInt(0) : fn.UseSprings = BinaryResources.GetInt(1) : fn.IsLocked = BinaryResources.GetInt(1)
            End Select
        End Sub
        ''' <summary>
        ''' Sets the driving-pressure method on the chosen walls for stages stage_min to stage_max.
        ''' The left wall is covered by its own index or -1. The right-wall branches run only when
        ''' UseRightWall is set. An id above the second stored index addresses that wall directly.
        ''' </summary>
        Public Sub Apply_DrivingPressureMethods(ByRef fn As SummaryTableBuilder.DesignSection, ByRef method_id As Integer, ByRef stage_min As Integer, ByRef stage_max As Integer, ByRef id_wall As Integer)
            If id_wall = BinaryResources.GetInt(1) Or id_wall = -1 Then
                For j = stage_min To stage_max
                    Apply_DrivingPressureMethods(fn.Walls(BinaryResources.GetInt(1)).Stages(j), method_id)
                Next j
            End If
            If fn.UseRightWall Then
                If id_wall = BinaryResources.GetInt(0) Or id_wall = -1 Then
                    For j = stage_min To stage_max
                        Apply_DrivingPressureMethods(fn.Walls(BinaryResources.GetInt(0)).Stages(j), method_id)
                    Next j
                End If
                If id_wall > BinaryResources.GetInt(0) Then
                    For j = stage_min To stage_max
                        Apply_DrivingPressureMethods(fn.Walls(id_wall).Stages(j), method_id)
                    Next j
                End If
            End If
            ' For these four methods, a stage where ListOfSupportsAtWall returns nothing is reset
            ' to the base driving method. The methods therefore remain only on stages that have
            ' supports.
            If method_id = BinaryResources.GetInt(3361) Or method_id = BinaryResources.GetInt(3362) Or method_id = BinaryResources.GetInt(3363) Or method_id = BinaryResources.GetInt(3348) Then
                ' An id below the first stored index, such as -1, resets all walls. The support
                ' check uses the same fixed arguments for every wall, so one result decides all
                ' walls of a stage.
                If id_wall < BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To fn.GetNumberOfWalls()
                        For j = stage_min To stage_max
                            If fn.ListOfSupportsAtWall(BinaryResources.GetInt(1), j, BinaryResources.GetInt(1), BinaryResources.GetInt(1)).Count = 0 Then Apply_DrivingPressureMethods(fn.Walls(i).Stages(j), BinaryResources.GetInt(1381))
                        Next j
                    Next i
                Else
                    For j = stage_min To stage_max
                        If fn.ListOfSupportsAtWall(BinaryResources.GetInt(1), j, BinaryResources.GetInt(1), BinaryResources.GetInt(1)).Count = 0 Then Apply_DrivingPressureMethods(fn.Walls(id_wall).Stages(j), BinaryResources.GetInt(1381))
                    Next j
                End If
            End If
        End Sub
        ''' <summary>
        ''' Translates a method code into a stored DriveMethod value. Codes not listed leave the
        ''' stage's current method in place.
        ''' </summary>
        Public Sub Apply_DrivingPressureMethods(ByRef p_spa As StageListHelpers.StageSettings, ByRef method_id As Integer)
            Select Case method_id
                Case BinaryResources.GetInt(1381)
                    p_spa.DriveMethod = BinaryResources.GetInt(1)
                Case BinaryResources.GetInt(1381) + 1
                    p_spa.DriveMethod = BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(1381) + 2
                    p_spa.DriveMethod = BinaryResources.GetInt(3)
                Case BinaryResources.GetInt(1381) + 3
                    p_spa.DriveMethod = BinaryResources.GetInt(2)
                Case BinaryResources.GetInt(1381) + 4
                    p_spa.DriveMethod = BinaryResources.GetInt(16)
                Case BinaryResources.GetInt(1381) + 5
                    p_spa.DriveMethod = BinaryResources.GetInt(15)
                Case BinaryResources.GetInt(1381) + 6
                    p_spa.DriveMethod = BinaryResources.GetInt(17)
                Case BinaryResources.GetInt(1381) + 12
                    p_spa.DriveMethod = BinaryResources.GetInt(25)
                Case BinaryResources.GetInt(1381) + 13
                    p_spa.DriveMethod = BinaryResources.GetInt(14)
                Case BinaryResources.GetInt(3348)
                    p_spa.DriveMethod = BinaryResources.GetInt(18)
                Case BinaryResources.GetInt(3364)
                    p_spa.DriveMethod = BinaryResources.GetInt(19)
                Case BinaryResources.GetInt(3364) + 5
                    p_spa.DriveMethod = BinaryResources.GetInt(20)
                Case BinaryResources.GetInt(3364) + 8
                    p_spa.DriveMethod = BinaryResources.GetInt(21)
                Case BinaryResources.GetInt(3364) + 9
                    p_spa.DriveMethod = BinaryResources.GetInt(22)
                Case BinaryResources.GetInt(3364) + 10
                    p_spa.DriveMethod = BinaryResources.GetInt(24)
                Case BinaryResources.GetInt(3364) + 11
                    p_spa.DriveMethod = BinaryResources.GetInt(26)
                Case BinaryResources.GetInt(3364) + 12
                    p_spa.DriveMethod = BinaryResources.GetInt(27)
                Case BinaryResources.GetInt(3364) + 13
                    p_spa.DriveMethod = BinaryResources.GetInt(28)
            End Select
        End Sub
        ''' <summary>
        ''' -1 writes the equation type to every wall and stage in the range and returns early. The
        ''' -1 tests in the later branches are therefore never reached through that path.
        ''' </summary>
        Public Sub Apply_MinDrivingPressureMethod(ByRef fn As SummaryTableBuilder.DesignSection, ByRef method_id As Integer, ByRef stage_min As Integer, ByRef stage_max As Integer, ByRef id_wall As Integer)
            If id_wall = -1 Then
                For i = BinaryResources.GetInt(1) To fn.GetNumberOfWalls()
                    For j = stage_min To stage_max
                        Apply_MinDrivingPressureMethod(fn.Walls(i).Stages(j), method_id)
                    Next j
                Next i
                Exit Sub
            End If
            If id_wall = BinaryResources.GetInt(1) Or id_wall = -1 Then
                For j = stage_min To stage_max
                    Apply_MinDrivingPressureMethod(fn.Walls(BinaryResources.GetInt(1)).Stages(j), method_id)
                Next j
            End If
            If fn.UseRightWall Then
                ' Any id at or above the second stored index writes to Walls(id_wall). With a
                ' right wall, an id equal to the first stored index therefore sets the left wall
                ' twice with the same value.
                If Not id_wall < BinaryResources.GetInt(0) Or id_wall = -1 Then
                    For j = stage_min To stage_max
                        Apply_MinDrivingPressureMethod(fn.Walls(id_wall).Stages(j), method_id)
                    Next j
                End If
            End If
        End Sub
        ''' <summary>
        ''' The method code itself is stored as the equation type, with no translation.
        ''' </summary>
        Public Sub Apply_MinDrivingPressureMethod(ByRef p_spa As StageListHelpers.StageSettings, ByRef method_id As Integer)
            p_spa.EquationSettings.Type = method_id
        End Sub
        ''' <summary>
        ''' Follows the same wall-selection rules as Apply_MinDrivingPressureMethod, writing the
        ''' percentage into each selected stage.
        ''' </summary>
        Public Sub Apply_NegativeMomentPercent(ByRef fn As SummaryTableBuilder.DesignSection, ByVal PercentNegativeMoment As Double, ByRef stage_min As Integer, ByRef stage_max As Integer, ByRef id_wall As Integer)
            If id_wall = -1 Then
                For i = BinaryResources.GetInt(1) To fn.GetNumberOfWalls()
                    For j = stage_min To stage_max
                        fn.Walls(i).Stages(j).NegativeMomentPercent = PercentNegativeMoment
                    Next j
                Next i
                Exit Sub
            End If
            If id_wall = BinaryResources.GetInt(1) Or id_wall = -1 Then
                For j = stage_min To stage_max
                    fn.Walls(BinaryResources.GetInt(1)).Stages(j).NegativeMomentPercent = PercentNegativeMoment
                Next j
            End If
            If fn.UseRightWall Then
                If Not id_wall < BinaryResources.GetInt(0) Or id_wall = -1 Then
                    For j = stage_min To stage_max
                        fn.Walls(id_wall).Stages(j).NegativeMomentPercent = PercentNegativeMoment
                    Next j
                End If
            End If
        End Sub
        ''' <summary>
        ''' The percentage only lowers DFRP, never raises it. DFRP belongs to the wall rather than
        ''' the stage, so the stage loop just repeats an idempotent Min. The stage range matters
        ''' only in that an empty range skips the update.
        ''' </summary>
        Public Sub Apply_MaxPassiveDeltaPercent(ByRef fn As SummaryTableBuilder.DesignSection, ByVal PercentPassiveDelta As Double, ByRef stage_min As Integer, ByRef stage_max As Integer, ByRef id_wall As Integer)
            If id_wall = -1 Then
                For i = BinaryResources.GetInt(1) To fn.GetNumberOfWalls()
                    For j = stage_min To stage_max
                        fn.Walls(i).MyWall.DFRP = Math.Min(fn.Walls(i).MyWall.DFRP, PercentPassiveDelta)
                    Next j
                Next i
                Exit Sub
            End If
            If id_wall = BinaryResources.GetInt(1) Or id_wall = -1 Then
                For j = stage_min To stage_max
                    fn.Walls(BinaryResources.GetInt(1)).MyWall.DFRP = Math.Min(fn.Walls(BinaryResources.GetInt(1)).MyWall.DFRP, PercentPassiveDelta)
                Next j
            End If
            If fn.UseRightWall Then
                If Not id_wall < BinaryResources.GetInt(0) Or id_wall = -1 Then
                    For j = stage_min To stage_max
                        fn.Walls(id_wall).MyWall.DFRP = Math.Min(fn.Walls(id_wall).MyWall.DFRP, PercentPassiveDelta)
                    Next j
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets mElasticLoads on every stage of every wall, with no wall or stage filter.
        ''' </summary>
        Public Sub Apply_mElastic(ByRef fn As SummaryTableBuilder.DesignSection, ByRef mElastic As Double)
            For i = BinaryResources.GetInt(1) To fn.GetNumberOfWalls()
                For j = BinaryResources.GetInt(1) To fn.GetNumberOfStages()
                    fn.Walls(i).Stages(j).mElasticLoads = mElastic
                Next j
            Next i
        End Sub
        ''' <summary>
        ''' Sets the resisting-pressure method on the left wall for its id or -1. When a right wall
        ''' exists, it also sets it on the wall under the second stored index for that id or -1.
        ''' Other ids change nothing here.
        ''' </summary>
        Public Sub Apply_ResistingPressureMethods(ByRef fn As SummaryTableBuilder.DesignSection, ByRef method_id As Integer, ByRef stage_min As Integer, ByRef stage_max As Integer, ByRef id_wall As Integer)
            If id_wall = BinaryResources.GetInt(1) Or id_wall = -1 Then
                For j = stage_min To stage_max
                    Apply_ResistingPressureMethods(fn.Walls(BinaryResources.GetInt(1)).Stages(j), method_id)
                Next j
            End If
            If fn.UseRightWall Then
                If id_wall = BinaryResources.GetInt(0) Or id_wall = -1 Then
                    For j = stage_min To stage_max
                        Apply_ResistingPressureMethods(fn.Walls(BinaryResources.GetInt(0)).Stages(j), method_id)
                    Next j
                End If
            End If
        End Sub
        ''' <summary>
        ''' Translates a code into a PassiveMethod value. Two different codes lead to the same
        ''' method value, but only the last one also sets the Kp divisor. Codes not listed leave the
        ''' stage unchanged.
        ''' </summary>
        Public Sub Apply_ResistingPressureMethods(ByRef p_spa As StageListHelpers.StageSettings, ByRef method_id As Integer)
            Select Case method_id
                Case BinaryResources.GetInt(3286) + 1
                    p_spa.PassiveMethod = BinaryResources.GetInt(1)
                Case BinaryResources.GetInt(3286) + 2
                    p_spa.PassiveMethod = BinaryResources.GetInt(3)
                Case BinaryResources.GetInt(3286)
                    p_spa.PassiveMethod = BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(3286) + 3
                    p_spa.PassiveMethod = BinaryResources.GetInt(2)
                Case BinaryResources.GetInt(3349) + 1
                    p_spa.PassiveMethod = BinaryResources.GetInt(16)
                Case BinaryResources.GetInt(3349)
                    p_spa.PassiveMethod = BinaryResources.GetInt(15)
                Case BinaryResources.GetInt(3349) + 2
                    p_spa.PassiveMethod = BinaryResources.GetInt(2)
                    p_spa.Resist_KpDIV = BinaryResources.GetDouble(83)
            End Select
        End Sub
        ''' <summary>
        ''' Applies the water analysis mode to every wall of the section over the given stage range.
        ''' </summary>
        Public Sub ApplyWaterAnalysisMethod(ByRef section As SummaryTableBuilder.DesignSection, ByRef method_id As Integer, ByRef stage_min As Integer, ByRef stage_max As Integer)
            For i = BinaryResources.GetInt(1) To section.GetNumberOfWalls()
                ApplyWaterAnalysisMethod(section.Walls(i).Stages, method_id, stage_min, stage_max)
            Next i
        End Sub
        ''' <summary>
        ''' Assumes the list covers stage_min to stage_max. An empty range changes nothing.
        ''' </summary>
        Public Sub ApplyWaterAnalysisMethod(ByRef str As List(Of StageListHelpers.StageSettings), ByRef method_id As Integer, ByRef stage_min As Integer, ByRef stage_max As Integer)
            For j = stage_min To stage_max
                ApplyWaterAnalysisMethod(str(j).WaterData, method_id)
            Next j
        End Sub
        ''' <summary>
        ''' Translates three consecutive codes into a water-flow Mode. The fourth code of the
        ''' dispatch range matches no case and leaves Mode unchanged.
        ''' </summary>
        Public Sub ApplyWaterAnalysisMethod(ByRef p_spa As FlowBoundaryHelpers.AnalysisOptions, ByRef method_id As Integer)
            Select Case method_id
                Case BinaryResources.GetInt(22)
                    p_spa.Mode = BinaryResources.GetInt(0)
                Case BinaryResources.GetInt(22) + 1
                    p_spa.Mode = BinaryResources.GetInt(3)
                Case BinaryResources.GetInt(22) + 2
                    p_spa.Mode = BinaryResources.GetInt(2)
            End Select
        End Sub
    End Class

End Module
