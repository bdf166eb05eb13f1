Imports System.Math

Partial Module StrutHelpers
    Partial Public Class Strut


        ''' <summary>
        ''' Runs a steel resize for the section at SP_Index. It fills a check record from the
        ''' support's lengths and the section rotation, then converts the strut section to a beam
        ''' section and builds a title. It then calls the beam or pipe optimizer, picked by
        ''' beam.Type, and copies the winner back into sections. If neither optimizer branch runs,
        ''' the result stays at the Boolean default of False.
        ''' </summary>
        Public Function OptimizeStrut3D(ByRef stage As Integer, ByRef sections As StrutFunctions.StrutSection(), ByRef message As String, ByRef code As SteelCodes.SteelCode, optionA As Boolean, optionB As Boolean, ByRef limitA As Double, ByRef limitB As Double, ByRef limitC As Double, ByRef limitD As Double, ByRef limitE As Double, ByRef limitF As Double, ByRef limitG As Double, ByRef limitH As Double, ByRef resultIndex As Integer, ByRef loadFactor As Double, ByRef project As CountryLookup.ProjectModel) As Boolean
            Dim check As New SteelBeamXml.BeamCheckData
            ' Every read and write of sections below goes through this slot, so the array must
            ' contain SP_Index; later changes to SP_Index inside this call would not move the
            ' target.
            Dim index As Integer = SP_Index
            check.AppliedLoad = BinaryResources.GetDouble(8)
            check.PhiFactor = BinaryResources.GetDouble(8)
            check.Eccentricity = BinaryResources.GetDouble(9)
            check.FlexuralCapacity = BinaryResources.GetDouble(9)
            check.ShearCapacity = BinaryResources.GetDouble(9)
            check.Kx = BinaryResources.GetDouble(9)
            check.Ky = BinaryResources.GetDouble(9)
            ' All four lengths start at the support's free length and are only replaced when
            ' custom unbraced lengths are switched on.
            check.Lb = MySupport.Lfree
            check.Lx = MySupport.Lfree
            check.Ly = MySupport.Lfree
            check.Ltotal = MySupport.Lfree
            check.IsBraced = BinaryResources.GetInt(0) <> 0
            check.PhiFactor = sections(index).BeamData.Rotation
            check.IsSwayFrame = BinaryResources.GetInt(0) <> 0
            ' With custom unbraced lengths, the vertical and horizontal lengths go to Lx and Ly by
            ' section rotation: one specific rotation value swaps them, and any other keeps the
            ' default pairing. Lb is always the smaller of the two, e.g. LuV 4.0 and LuH 2.5 give
            ' Lb 2.5.
            If MySupport.UseCustomUnbraced Then
                If sections(index).BeamData.Rotation = BinaryResources.GetDouble(8) Then
                    check.Lx = MySupport.LuV
                    check.Ly = MySupport.LuH
                    check.Lb = Math.Min(MySupport.LuV, MySupport.LuH)
                ElseIf sections(index).BeamData.Rotation = BinaryResources.GetDouble(198) Then
                    check.Lx = MySupport.LuH
                    check.Ly = MySupport.LuV
                    check.Lb = Math.Min(MySupport.LuV, MySupport.LuH)
                Else
                    check.Lx = MySupport.LuV
                    check.Ly = MySupport.LuH
                    check.Lb = Math.Min(MySupport.LuV, MySupport.LuH)
                End If
            End If
            Dim success As Boolean
            Dim beam As SteelBeamXml.SteelBeamSection
            ' The beam structure is filled from the current strut section here; its Type then
            ' decides which optimizer branch below can run.
            StrutFunctions.Pass_Strut_To_Beam(sections(index), beam)
            ' PhiFactor is set again from the rotation for two section types, so the value
            ' assigned just before the rotation override is not what reaches the optimizers.
            If sections(index).BeamData.Type = BinaryResources.GetInt(1) Or sections(index).BeamData.Type = BinaryResources.GetInt(2) Then
                check.PhiFactor = BinaryResources.GetDouble(198) - sections(index).BeamData.Rotation
            Else
                check.PhiFactor = BinaryResources.GetDouble(8)
            End If
            ' The axial force is taken for the requested stage, so stage must lie within the
            ' support's AxialForces array.
            Dim axial As Double = MySupport.AxialForces(stage)
            Dim load As BeamLoadFunctions.BeamLoad
            load.MomentX = BinaryResources.GetDouble(8)
            load.AxialForce = axial
            Dim materialIndex As Integer = sections(SP_Index).SteelMatIndex
            ' The report title is put together from slots at resource positions: two decoded text
            ' pieces, the strut Name, the total length rounded, and the project panel.
            ' String.Concat joins them in array order and treats any unfilled slot as empty.
            Dim titleParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            titleParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59350)
            titleParts(BinaryResources.GetInt(0)) = Name
            titleParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62750)
            titleParts(BinaryResources.GetInt(2)) = CStr(Math.Round(check.Ltotal, BinaryResources.GetInt(2)))
            titleParts(BinaryResources.GetInt(15)) = project.GeneralInfo.Panel
            Dim title As String = String.Concat(titleParts)
            ' The load factor scales only the axial force; the moment assigned above is left as it
            ' is.
            If loadFactor <> BinaryResources.GetDouble(9) Then
                load.AxialForce *= loadFactor
            End If
            Dim tolerance As Double
            Dim mode As Integer
            ' The beam optimizer runs only for the matching beam type and only when the absolute
            ' axial force exceeds the resource threshold. It receives limitA and limitB, the unit
            ' system, the steel list and the project's slenderness cap.
            If beam.Type = BinaryResources.GetInt(1) And Math.Abs(axial) > BinaryResources.GetDouble(8) Then
                tolerance = BinaryResources.GetDouble(9)
                mode = BinaryResources.GetInt(1)
                success = SteelBeamXml.Optimize_Steel_Beam(beam, load, check, message, code, optionA, optionB, limitA, limitB, project.GeneralInfo.UnitSystem, project.GeneralInfo, resultIndex, materialIndex, tolerance, mode, title, project.Steel, Nothing, project.DesignSections(BinaryResources.GetInt(1)).AnalysisSettings.STR_KLR_MAX, BinaryResources.GetInt(1) <> 0)
                If success Then
                    ' On success, the optimized beam is copied back into the strut section, and
                    ' its designation becomes both the section name and BeamData.Section, so later
                    ' lookups by name see the new size.
                    StrutFunctions.Pass_Beam_To_Strut(beam, sections(index))
                    sections(index).name = beam.DES
                    sections(index).BeamData.Section = beam.DES
                End If
            End If
            ' This test runs separately from the beam branch and uses the second beam type. It
            ' passes limitD before limitC, followed by limitE to limitH, to the pipe optimizer.
            If beam.Type = BinaryResources.GetInt(0) And Math.Abs(axial) > BinaryResources.GetDouble(8) Then
                tolerance = BinaryResources.GetDouble(9)
                mode = BinaryResources.GetInt(1)
                success = SteelBeamXml.Optimize_Steel_Pipe(beam, load, check, message, code, optionA, optionB, limitD, limitC, limitE, limitF, limitG, limitH, project.GeneralInfo.UnitSystem, project.GeneralInfo, materialIndex, tolerance, mode, title, project.Steel, project.DesignSections(BinaryResources.GetInt(1)).AnalysisSettings.STR_KLR_MAX, BinaryResources.GetInt(1) <> 0)
                If success Then
                    StrutFunctions.Pass_Beam_To_Strut(beam, sections(index))
                    sections(index).name = beam.DES
                    sections(index).BeamData.Section = beam.DES
                End If
            End If
            Return success
        End Function

        ''' <summary>
        ''' Timber counterpart of the steel resize. It builds the same check record, with custom
        ''' unbraced lengths applied regardless of rotation, and adds dead-load moments from the
        ''' section's own weight. It then lets the timber DesignCalculator pick a section and points
        ''' SP_Index at it.
        ''' </summary>
        Public Function OptimizeStrut3DTimber(ByRef stage As Integer, ByRef section As TimberSectionLibrary.TimberSection, ByRef message As String, ByRef designCode As TimberDesignModule.TimberDesignCode, ByRef limit As Double, ByRef project As CountryLookup.ProjectModel) As Boolean
            Dim check As New SteelBeamXml.BeamCheckData
            Dim newIndex As Integer = -1
            check.AppliedLoad = BinaryResources.GetDouble(8)
            check.PhiFactor = BinaryResources.GetDouble(8)
            check.Eccentricity = BinaryResources.GetDouble(9)
            check.FlexuralCapacity = BinaryResources.GetDouble(9)
            check.ShearCapacity = BinaryResources.GetDouble(9)
            check.Kx = BinaryResources.GetDouble(9)
            check.Ky = BinaryResources.GetDouble(9)
            check.Lb = MySupport.Lfree
            check.Lx = MySupport.Lfree
            check.Ly = MySupport.Lfree
            check.Ltotal = MySupport.Lfree
            check.IsBraced = BinaryResources.GetInt(0) <> 0
            check.IsSwayFrame = BinaryResources.GetInt(0) <> 0
            ' Unlike the steel version, there is no rotation test here: LuV always feeds Lx and
            ' LuH feeds Ly.
            If MySupport.UseCustomUnbraced Then
                check.Lx = MySupport.LuV
                check.Ly = MySupport.LuH
                check.Lb = Math.Min(MySupport.LuV, MySupport.LuH)
            End If
            Dim axial As Double = MySupport.AxialForces(stage)
            Dim load As BeamLoadFunctions.BeamLoad
            load.MomentX = BinaryResources.GetDouble(8)
            load.AxialForce = axial
            ' The timber section's weight, computed from the project's materials and general info,
            ' is passed with the load's Offset and Spacing into DL_Moments before optimization, so
            ' self-weight is part of the check.
            SteelBeamXml.DL_Moments(check, section.GetWeight(project.StructuralMaterials, project.GeneralInfo), load.Offset, load.Spacing)
            Dim titleParts As String() = New String(BinaryResources.GetInt(16) - 1) {}
            titleParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61105)
            titleParts(BinaryResources.GetInt(0)) = Name
            titleParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58308)
            ' The timber title shows this strut's elevation from the node, waler and strut lists,
            ' where the steel title shows its length.
            titleParts(BinaryResources.GetInt(2)) = CStr(Math.Round(ReturnMyElevation(project.Nodes, project.Walers, project.Struts), BinaryResources.GetInt(2)))
            titleParts(BinaryResources.GetInt(15)) = project.GeneralInfo.Panel
            Dim title As String = String.Concat(titleParts)
            Dim calculator As New TimberDesignModule.DesignCalculator()
            Dim sectionName As String = TextDecoder.Decode("", 59107)
            newIndex = calculator.Optimize(project.Bearings, section, load, check, project.GeneralInfo, designCode, limit, sectionName, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, project.StructuralMaterials)
            ' SP_Index moves to the optimizer's choice only when the returned index exceeds the
            ' resource value. The Boolean result is true whenever the index differs from that
            ' value.
            If newIndex > BinaryResources.GetInt(1) Then
                SP_Index = newIndex
            End If
            Return newIndex <> BinaryResources.GetInt(1)
        End Function

        ''' <summary>
        ''' Returns the stage whose StressCheck is strictly the largest, scanning the range bounded
        ''' by IsActive. Ties keep the earlier stage. If no stage beats the starting zero, the
        ''' initial resource value is returned. StressCheck must be at least as long as IsActive.
        ''' </summary>
        Public Function ReturnCriticalStage() As Integer
            Dim critical As Integer = BinaryResources.GetInt(1)
            Dim maxCheck As Double
            For stage As Integer = BinaryResources.GetInt(1) To IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If MySupport.StressCheck(stage) > maxCheck Then
                    maxCheck = MySupport.StressCheck(stage)
                    critical = stage
                End If
            Next
            Return critical
        End Function

        ''' <summary>
        ''' Returns the list index of the strut with the highest StressCheckMax. It returns -1 when
        ''' the list is Nothing or no strut's value rises above zero.
        ''' </summary>
        Public Function ReturnCriticalStrut3D(ByRef struts As List(Of Strut)) As Integer
            Dim critical As Integer = -1
            Dim maxCheck As Double
            If struts IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To struts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If struts(i).MySupport.StressCheckMax > maxCheck Then
                        critical = i
                        maxCheck = struts(i).MySupport.StressCheckMax
                    End If
                Next
            End If
            Return critical
        End Function

        ''' <summary>
        ''' Same search limited to the struts named in indices. The result starts as the entry at a
        ''' resource position of indices rather than -1, so a member of indices is always returned.
        ''' indices must be non-empty and every entry must be valid in struts.
        ''' </summary>
        Public Function ReturnCriticalStrut3D(ByRef struts As List(Of Strut), ByRef indices As Integer()) As Integer
            Dim critical As Integer = indices(BinaryResources.GetInt(1))
            Dim maxCheck As Double
            For i As Integer = BinaryResources.GetInt(1) To indices.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If struts(indices(i)).MySupport.StressCheckMax > maxCheck Then
                    maxCheck = struts(indices(i)).MySupport.StressCheckMax
                    critical = indices(i)
                End If
            Next
            Return critical
        End Function

        ''' <summary>
        ''' Tries every listed section on a copy of this strut and scores each by the larger of its
        ''' load factor and peak stress check. The lightest section scoring within maxRatio is kept.
        ''' In manual mode, a dialog lets the user choose from the filtered list instead. The chosen
        ''' index becomes SP_Index, checks are rerun on the real strut and, on request, attached
        ''' connections are rebuilt. The return is that index, or -1 if nothing was chosen.
        ''' </summary>
        Public Function OptimizeFromAvailableSectionList(ByRef sections As List(Of StrutFunctions.StrutSection), ByRef designOption As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef automatic As Boolean, ByRef updateConnections As Boolean, ByRef project As CountryLookup.ProjectModel, Optional maxRatio As Double = 1.0) As Integer
            ReturnCriticalStage()
            Dim trial As New Strut()
            ' Working on a copy keeps the sweep's many trial checks from overwriting this strut's
            ' own results until a section is actually chosen.
            CopyTo(trial, BinaryResources.GetInt(0) <> 0)
            Dim lastIndex As Integer = sections.Count - BinaryResources.GetInt(0)
            Dim ratios(lastIndex + BinaryResources.GetInt(0) - 1) As Double
            Dim weights(lastIndex + BinaryResources.GetInt(0) - 1) As Double
            ' Only a section lighter than this starting value can become best. The strict
            ' comparison keeps the earliest of equally light sections.
            Dim minWeight As Double = BinaryResources.GetDouble(406)
            Dim passes(lastIndex + BinaryResources.GetInt(0) - 1) As Boolean
            Dim best As Integer = -1
            ' The section type is captured before SP_Index can change, so a switch between section
            ' families can be detected when connections are updated.
            Dim originalType As Integer = sections(SP_Index).BeamData.Type
            For i As Integer = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                weights(i) = sections(i).BeamData.W
                ' A double member counts with its weight scaled by a resource factor, so it
                ' competes fairly against single members.
                If sections(i).IsDoubleMember Then
                    weights(i) *= BinaryResources.GetDouble(11)
                End If
                ' Results are reset for every trial, and this strut's support data and axial and
                ' end force arrays are copied in again, so each section is checked against the
                ' same loads with nothing left over from the previous trial.
                trial.Reset_Support_Results(IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                SoilReinforcement.CopySupport(MySupport, trial.MySupport, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
                GeometryHelpers.Array_Copy(MySupport.AxialForces, trial.MySupport.AxialForces, BinaryResources.GetDouble(3))
                GeometryHelpers.Array_Copy(MySupport.FxEND, trial.MySupport.FxEND, BinaryResources.GetDouble(3))
                GeometryHelpers.Array_Copy(MySupport.FxBasic, trial.MySupport.FxBasic, BinaryResources.GetDouble(3))
                trial.SP_Index = i
                ' Both result values are cleared before the check so that the ratio below reflects
                ' this section alone.
                trial.MySupport.StressCheckMax = BinaryResources.GetDouble(8)
                trial.MySupport.LoadFactor = BinaryResources.GetDouble(8)
                trial.PerformStructuralChecks(designSection, designOption, project, Nothing)
                ' Example: LoadFactor 0.82 and StressCheckMax 0.91 give a ratio of 0.91. That
                ' passes the default maxRatio of 1.0, and with weight 30 against a current minimum
                ' of 35 it becomes best.
                ratios(i) = Math.Max(trial.MySupport.LoadFactor, trial.MySupport.StressCheckMax)
                If ratios(i) <= maxRatio Then
                    passes(i) = BinaryResources.GetInt(0) <> 0
                    If weights(i) < minWeight Then
                        best = i
                        minWeight = weights(i)
                    End If
                End If
            Next

            Dim count As Integer
            Dim candidateIndices As Integer() = Nothing
            Dim candidateWeights As Double() = Nothing
            Dim candidateLabels As String() = Nothing
            Dim sortedLabels As String() = Nothing
            Dim caption As String
            Dim selectForm As HelixPile.FRM_OptimizeSlabsSelect
            Dim sortMode As Integer
            ' In manual mode, candidate arrays grow by one with ReDim Preserve for each qualifying
            ' section. count starts at -1 so that it always holds the last filled position.
            If Not automatic Then
                count = -1
                For j As Integer = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    ' The candidate filter compares the ratio against two resource thresholds and
                    ' does not look at the passes array.
                    If If(ratios(j) <= BinaryResources.GetDouble(9), 0, 1) = BinaryResources.GetInt(1) And ratios(j) > BinaryResources.GetDouble(8) Then
                        count += BinaryResources.GetInt(0)
                        ReDim Preserve candidateIndices(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve candidateWeights(count + BinaryResources.GetInt(0) - 1)
                        ReDim Preserve candidateLabels(count + BinaryResources.GetInt(0) - 1)
                        candidateIndices(count) = j
                        candidateWeights(count) = weights(j)
                        ' Each label is the section name, a decoded separator and the ratio
                        ' rounded to a resource number of decimals.
                        candidateLabels(count) = sections(j).name & TextDecoder.Decode("", 63388) & CStr(Math.Round(ratios(j), BinaryResources.GetInt(2)))
                    End If
                Next
                If count >= BinaryResources.GetInt(1) Then
                    sortMode = BinaryResources.GetInt(21)
                    ' The candidates are sorted by weight under the given sort mode and project
                    ' info, and sortedLabels receives the display order.
                    SteelBeamXml.SortListRedesignList(candidateWeights, candidateIndices, candidateLabels, sortMode, designSection.ProjectInfo, sortedLabels, BinaryResources.GetInt(0) <> 0)
                    caption = TextDecoder.Decode("", 60997) & Name
                    ' The dialog's MyVAL is used as a position in candidateIndices, so the user's
                    ' choice replaces the automatic lightest passing pick.
                    selectForm = New HelixPile.FRM_OptimizeSlabsSelect(candidateIndices, candidateWeights, sortedLabels, designOption, caption)
                    best = candidateIndices(selectForm.MyVAL)
                End If
            End If

            Dim typeChanged As Boolean
            Dim connections As List(Of ConnectionLayout.SteelConnection)
            ' The chosen section is applied to the real strut and its checks are rerun, so stored
            ' results match the new size before connections read them.
            If best >= BinaryResources.GetInt(1) Then
                SP_Index = best
                PerformStructuralChecks(designSection, designOption, project, Nothing)
                If updateConnections Then
                    Dim newType As Integer = sections(SP_Index).BeamData.Type
                    ' typeChanged records whether the section family differs from the one held
                    ' before the sweep, so connection regeneration can react to the change.
                    typeChanged = BinaryResources.GetInt(1) <> 0
                    If newType <> originalType Then
                        typeChanged = BinaryResources.GetInt(0) <> 0
                    End If
                    ' Connections are found in project.Ledgers by this strut's Tag. Each one is
                    ' first regenerated from the waler and strut geometry and only then optimized,
                    ' because optimizing relies on the regenerated layout.
                    connections = ConnectionLayout.SteelConnection.ReturnListForStrutTag(project.Ledgers, Tag)
                    For Each connection As ConnectionLayout.SteelConnection In connections
                        ConnectionLayout.ConnectionRegenerator.SetFromWalerAndStrut(connection, Me, typeChanged, project)
                        SteelConnectionModule.ConnectionOptimizer.OptimizeConnection(connection, project)
                    Next
                End If
            End If
            Return best
        End Function

        ''' <summary>
        ''' Keeps StartNodeIndex and EndNodeIndex pointing at the same nodes after a node is removed
        ''' from the list. A free end shifts down when its index is above the deleted one, e.g. 7
        ''' becomes 6 after deleting node 4, while deleting node 9 leaves 7. A wale-attached end is
        ''' adjusted only when the waler's IsVar1 matches flag, and also shifts when the waler's own
        ''' node id lies above the deleted one.
        ''' </summary>
        Public Sub ReadjustForDeletedNode(ByRef deletedNode As Integer, ByRef flag As Boolean, ByRef walers As List(Of WalerAnalysis.Waler))
            If UseWaleN1 Then
                If walers(WL1_Index).IsVar1() = flag Then
                    If walers(WL1_Index).StartNodeId() > deletedNode Then
                        StartNodeIndex -= 1
                    ElseIf StartNodeIndex > deletedNode Then
                        StartNodeIndex -= 1
                    End If
                End If
            ElseIf StartNodeIndex > deletedNode Then
                StartNodeIndex -= 1
            End If
            If UseWaleN2 Then
                If walers(WL2_Index).IsVar1() = flag Then
                    If walers(WL2_Index).EndNodeId() > deletedNode Then
                        EndNodeIndex -= 1
                    ElseIf EndNodeIndex > deletedNode Then
                        EndNodeIndex -= 1
                    End If
                End If
            ElseIf EndNodeIndex > deletedNode Then
                EndNodeIndex -= 1
            End If
        End Sub

        ''' <summary>
        ''' Applies the per-strut adjustment to every strut in the list; a Nothing list is ignored.
        ''' </summary>
        Public Shared Sub ReadjustForDeletedNode(ByRef deletedNode As Integer, ByRef flag As Boolean, ByRef walers As List(Of WalerAnalysis.Waler), ByRef struts As List(Of Strut))
            If struts IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To struts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    struts(i).ReadjustForDeletedNode(deletedNode, flag, walers)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Copies the waler's stage activation flags into this strut's IsActive, so the strut
        ''' follows the waler's staging.
        ''' </summary>
        Public Sub ResetActivationsFromWaler(ByRef waler As WalerAnalysis.Waler)
            GeometryHelpers.Array_Copy(waler.IsActive, IsActive, BinaryResources.GetDouble(3))
        End Sub

        ''' <summary>
        ''' Reports whether any strut's StrutSectionType differs from the resource value, stopping
        ''' at the first match. A Nothing list or no match returns the initial flag unchanged.
        ''' </summary>
        Public Shared Function HYDstrutExist(ByRef struts As List(Of Strut)) As Boolean
            Dim exists As Boolean = BinaryResources.GetInt(1) <> 0
            If struts IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To struts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If struts(i).StrutSectionType <> BinaryResources.GetInt(1) Then
                        exists = BinaryResources.GetInt(0) <> 0
                        Exit For
                    End If
                Next
            End If
            Return exists
        End Function

        ''' <summary>
        ''' For each strut of a different section type, the connector length is the hanger's
        ''' Lconnect scaled by a resource factor. The net length between walers and connectors is
        ''' then worked out, and HYDcomponents is replaced with a fresh greedy layout. SP_Index must
        ''' be valid in project.Hangers.
        ''' </summary>
        Public Shared Sub AutocompleteHydStruts(ByRef struts As List(Of Strut), ByRef project As CountryLookup.ProjectModel)
            If struts IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To struts.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If struts(i).StrutSectionType <> BinaryResources.GetInt(1) Then
                        Dim connectorLength As Double = project.Hangers(struts(i).SP_Index).Lconnect * BinaryResources.GetDouble(17)
                        Dim netLength As Double = struts(i).Return_NetLengthMinusWalersAndConnectors(project.Nodes, project.GeneralInfo, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, project.Walers, connectorLength, project)
                        struts(i).HYDcomponents = struts(i).autoCompleteHydWale(netLength, project.Hangers(struts(i).SP_Index))
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills the net length greedily with the model's standard pieces, longest first, and
        ''' closes the gap with one hydraulic cylinder. Before filling, both sides' transition
        ''' lengths are subtracted. The standard length list must be non-empty. If the remaining
        ''' length is already at or below HYD_Lmin, an empty list is returned.
        ''' </summary>
        Public Function autoCompleteHydWale(netLength As Double, ByRef model As StrutModel.Strut) As List(Of HydraulicComponent)
            Dim components As New List(Of HydraulicComponent)()
            Dim minLength As Double = model.HYD_Lmin
            Dim maxLength As Double = model.HYD_Lmax
            Dim allowExact As Boolean = BinaryResources.GetInt(1) <> 0
            Dim lengths As New List(Of Double)()
            lengths.AddRange(model.StandardLengths)
            lengths.Sort()
            lengths.Reverse()
            Dim transitionLength As Double = getTransitionLength(model, BinaryResources.GetInt(3))
            Dim remaining As Double = netLength - transitionLength
            Dim lengthIndex As Integer = BinaryResources.GetInt(1)
            Dim currentLength As Double = lengths(lengthIndex)
            Dim forceHydraulic As Boolean = BinaryResources.GetInt(1) <> 0
            components.Clear()
            ' Each pass either uses up a standard piece, steps to a shorter length or sets the
            ' force flag. With positive standard lengths the loop therefore always ends, at the
            ' latest through the cylinder branch.
            Do Until remaining <= minLength
                ' An exact fit, allowed only when allowExact is set, ends the layout with one last
                ' standard piece and no cylinder.
                If remaining = currentLength And allowExact Then
                    Dim piece As New HydraulicComponent() With {.Type = BinaryResources.GetInt(1), .Length = currentLength}
                    components.Add(piece)
                    remaining -= currentLength
                    Exit Do
                End If
                ' Once the remainder lies strictly between HYD_Lmin and HYD_Lmax, or filling is
                ' forced, one cylinder capped at HYD_Lmax is inserted at a resource position and
                ' the loop ends. Example with the force flag clear and lengths 6 and 3, min 0.5,
                ' max 1.2: 9.6 takes 6, leaving 3.6, then takes 3, leaving 0.6, which becomes the
                ' cylinder.
                If remaining > minLength And remaining < maxLength Or forceHydraulic Then
                    Dim cylinder As New HydraulicComponent() With {.Type = BinaryResources.GetInt(0), .Length = Math.Min(remaining, maxLength), .LengthOut = model.HYD_Lout}
                    components.Insert(BinaryResources.GetInt(1), cylinder)
                    remaining = BinaryResources.GetDouble(8)
                    Exit Do
                End If
                ' A standard piece is used only if what it leaves still exceeds HYD_Lmin;
                ' otherwise the next shorter length is tried. When none are left, the cylinder is
                ' forced.
                If remaining - currentLength > minLength Then
                    Dim piece As New HydraulicComponent() With {.Type = BinaryResources.GetInt(1), .Length = currentLength}
                    components.Add(piece)
                    remaining -= currentLength
                ElseIf lengthIndex < lengths.Count - BinaryResources.GetInt(0) Then
                    lengthIndex += BinaryResources.GetInt(0)
                    currentLength = lengths(lengthIndex)
                Else
                    forceHydraulic = BinaryResources.GetInt(0) <> 0
                End If
            Loop
            Return components
        End Function

        ''' <summary>
        ''' Adds a resource increment in a Double for each component of the hydraulic type, then
        ''' rounds the total with CInt.
        ''' </summary>
        Public Function getHydraulicsCount(ByRef components As List(Of HydraulicComponent)) As Integer
            Dim count As Double
            For Each component As HydraulicComponent In components
                If component.Type = BinaryResources.GetInt(0) Then
                    count += BinaryResources.GetDouble(9)
                End If
            Next
            Return CInt(count)
        End Function

        ''' <summary>
        ''' side selects the left transitions, the right ones or both; autoCompleteHydWale uses the
        ''' value for both. Any other side returns zero.
        ''' </summary>
        Public Function getTransitionLength(ByRef model As StrutModel.Strut, side As Integer) As Double
            Dim total As Double
            If side = BinaryResources.GetInt(1) Or side = BinaryResources.GetInt(3) Then
                For Each transition As StrutModel.StrutTransition In model.LeftTransitions
                    total += transition.Length
                Next
            End If
            If side = BinaryResources.GetInt(0) Or side = BinaryResources.GetInt(3) Then
                For Each transition As StrutModel.StrutTransition In model.RightTransitions
                    total += transition.Length
                Next
            End If
            Return total
        End Function

        ''' <summary>
        ''' Rebuilds the transition pieces around the current layout. Existing transition-type
        ''' components are removed by walking backwards, so RemoveAt does not shift unvisited items.
        ''' Left transitions are then inserted in order at a start position that depends on whether
        ''' components remain, and right transitions are appended at the end.
        ''' </summary>
        Public Function fixTransitions(ByRef components As List(Of HydraulicComponent), ByRef model As StrutModel.Strut) As Boolean
            Dim insertAt As Integer
            For i As Integer = components.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If components(i).Type = BinaryResources.GetInt(2) Then
                    components.RemoveAt(i)
                End If
            Next
            If components.Count > BinaryResources.GetInt(1) Then
                insertAt = BinaryResources.GetInt(0)
            Else
                insertAt = BinaryResources.GetInt(1)
            End If
            For Each transition As StrutModel.StrutTransition In model.LeftTransitions
                Dim piece As New HydraulicComponent() With {.Type = BinaryResources.GetInt(2), .Length = transition.Length}
                components.Insert(insertAt, piece)
                insertAt += BinaryResources.GetInt(0)
            Next
            For Each transition As StrutModel.StrutTransition In model.RightTransitions
                Dim piece As New HydraulicComponent() With {.Type = BinaryResources.GetInt(2), .Length = transition.Length}
                components.Add(piece)
            Next
            Return BinaryResources.GetInt(0) <> 0
        End Function

        ''' <summary>
        ''' Returns the total minus the length used by the components; with useMinimum, cylinders
        ''' count at rangeMin instead of Length. Example: total 10 with pieces 6 and 3 and a
        ''' cylinder of Length 0.9 and rangeMin 0.5 gives 0.5 with the flag and 0.1 without.
        ''' </summary>
        Public Function getRemainingLength(totalLength As Double, ByRef components As List(Of HydraulicComponent), useMinimum As Boolean) As Double
            Dim used As Double
            For Each component As HydraulicComponent In components
                If component.Type = BinaryResources.GetInt(0) And useMinimum Then
                    used += component.rangeMin
                Else
                    used += component.Length
                End If
            Next
            Return totalLength - used
        End Function

        ''' <summary>
        ''' Spreads the remaining length equally over all cylinders and clamps each to
        ''' HYD_Lmin..HYD_Lmax. Example: 2.0 over two cylinders with min 0.5 and max 1.2 sets each
        ''' to 1.0. 3.0 would give 1.5, so each is capped at 1.2 and fits takes the out-of-range
        ''' value. Without cylinders, a fixed resource value is returned.
        ''' </summary>
        Public Function adjustHydraulics(totalLength As Double, ByRef components As List(Of HydraulicComponent), ByRef model As StrutModel.Strut) As Boolean
            Dim result As Boolean
            Dim hydraulicCount As Integer = getHydraulicsCount(components)
            Dim fits As Boolean
            Dim minLength, maxLength, share As Double
            If hydraulicCount = 0 Then
                result = BinaryResources.GetInt(1) <> 0
            Else
                fits = BinaryResources.GetInt(0) <> 0
                minLength = model.HYD_Lmin
                maxLength = model.HYD_Lmax
                ' The share is computed once, before any cylinder length changes, so each cylinder
                ' receives the same value.
                share = getRemainingLength(totalLength, components, BinaryResources.GetInt(0) <> 0) / hydraulicCount
                For Each component As HydraulicComponent In components
                    If component.Type = BinaryResources.GetInt(0) Then
                        Dim available As Double = share
                        If available >= minLength Then
                            component.Length = Math.Min(available, maxLength)
                            If available > maxLength Then
                                component.Length = maxLength
                                fits = BinaryResources.GetInt(1) <> 0
                            End If
                        Else
                            fits = BinaryResources.GetInt(1) <> 0
                            component.Length = minLength
                        End If
                    End If
                Next
                result = fits
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the Type of the first segment whose LeftLength and RightLength comparisons with
        ''' position both give the resource value. It returns -1 when the list is empty or no
        ''' segment qualifies.
        ''' </summary>
        Public Function getSegmentTypeAt(position As Double, ByRef segments As List(Of WalerAnalysis.HydSegment)) As Integer
            Dim segmentType As Integer = -1
            For Each segment As WalerAnalysis.HydSegment In segments
                If If(position >= segment.LeftLength, 0, 1) = BinaryResources.GetInt(1) And If(position <= segment.RightLength, 0, 1) = BinaryResources.GetInt(1) Then
                    segmentType = segment.Type
                    Return segmentType
                End If
            Next
            Return segmentType
        End Function

        ''' <summary>
        ''' Fills two fresh nodes through SetStartAndEndNodes and returns them as a two-item list,
        ''' start first and end second. The offsets it computes are dropped, while flagA and flagB
        ''' travel through by reference.
        ''' </summary>
        Public Function GetStartEndNodes(ByRef stage As Integer, ByRef nodes As List(Of NodeTools.Node), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef walers As List(Of WalerAnalysis.Waler), flag As Boolean, ByRef project As CountryLookup.ProjectModel, Optional ByRef flagA As Boolean = False, Optional ByRef flagB As Boolean = False) As List(Of NodeTools.Node)
            Dim result As New List(Of NodeTools.Node)()
            Dim startNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim endNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim startOffset, endOffset As Double
            SetStartAndEndNodes(startNode, endNode, nodes, startOffset, endOffset, project.WallPerimeters, walers, flag, project, flagA, flagB)
            result.Add(startNode)
            result.Add(endNode)
            Return result
        End Function

        ''' <summary>
        ''' Lists the stages flagged in IsActive. With extendToLast, if the last flag is set and
        ''' lastStage lies beyond the array, every later stage up to lastStage is added. Example:
        ''' upper bound 5, IsActive(5) True and lastStage 8 add 6, 7 and 8.
        ''' </summary>
        Public Function ReturnListOfActiveStages(Optional extendToLast As Boolean = False, Optional lastStage As Integer = 0) As List(Of Integer)
            Dim stages As New List(Of Integer)()
            For i As Integer = BinaryResources.GetInt(1) To IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If IsActive(i) Then
                    stages.Add(i)
                End If
            Next
            If extendToLast Then
                Dim upper As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
                If IsActive(upper) And lastStage > upper Then
                    Dim firstExtra As Integer = upper + BinaryResources.GetInt(0)
                    For stage As Integer = firstExtra To lastStage Step BinaryResources.GetInt(0)
                        stages.Add(stage)
                    Next
                End If
            End If
            Return stages
        End Function

        Public Function ReturnIsActive(ByRef stage As Integer) As Boolean
            Dim active As Boolean
            If IsActive Is Nothing Then
                active = BinaryResources.GetInt(1) <> 0
            Else
                ' Stages past the array are clamped to its last entry, so a strut keeps its final
                ' state, e.g. stage 9 with upper bound 5 reads IsActive(5). A Nothing array gives
                ' a resource default instead.
                Dim index As Integer = Math.Min(IsActive.GetUpperBound(BinaryResources.GetInt(1)), stage)
                active = IsActive(index)
            End If
            Return active
        End Function

        ''' <summary>
        ''' Moves every length point along the strut's current axis. This needs the end-node list to
        ''' hold the expected number of nodes; otherwise the points are left in place.
        ''' </summary>
        Public Sub RepositiionLengthPoints(ByRef stage As Integer, ByRef nodes As List(Of NodeTools.Node), ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef walers As List(Of WalerAnalysis.Waler), ByRef project As CountryLookup.ProjectModel)
            If LengthPTS.Count <> 0 Then
                Dim ends As List(Of NodeTools.Node)
                Dim flagA As Boolean = BinaryResources.GetInt(1) <> 0
                Dim flagB As Boolean = BinaryResources.GetInt(1) <> 0
                ends = GetStartEndNodes(stage, nodes, info, walers, BinaryResources.GetInt(1) <> 0, project, flagA, flagB)
                If ends.Count = BinaryResources.GetInt(3) Then
                    ' The axis angle runs between the two end nodes, and each point is measured
                    ' along it from the same end node that serves as the origin.
                    Dim angle As Double = GeometryHelpers.FindAnglefromX(ends(BinaryResources.GetInt(1)), ends(BinaryResources.GetInt(0)))
                    For i As Integer = BinaryResources.GetInt(1) To LengthPTS.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        SetRepositionLengthPoint(LengthPTS(i), ends(BinaryResources.GetInt(1)), angle)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Places the point at its Length from the node along angle, in radians, in plan, at the
        ''' node's elevation. Example: node (10, 5, -2), Length 4 and angle 0 give (14, 5, -2).
        ''' </summary>
        Public Sub SetRepositionLengthPoint(ByRef point As NodeSupport.Node, node As NodeTools.Node, ByRef angle As Double)
            point.POS.X = node.X + point.Length * Math.Cos(angle)
            point.POS.Y = node.Y + point.Length * Math.Sin(angle)
            point.POS.Z = node.Z
        End Sub
    End Class
End Module
