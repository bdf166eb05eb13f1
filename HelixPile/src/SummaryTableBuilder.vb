Imports System.Math
Imports DefaultEnvironment.modGlobals
Imports CBIOS4NET.BaseStructures

Partial Module SummaryTableBuilder

    ' SupportElement.Type of the elements whose pile results (Results.STRmax) are checked: the
    ' pile element, as SupportGroup.GetMaxPileSTR reads them.
    Private Enum enuFineElement2DsupportConditionType
        ''' <summary>
        ''' The Select in Examine_CalculationStateDesignSection compares SupportElement.Type against
        ''' this member, so only elements of the pile type take their value from Results.STRmax;
        ''' every other type falls to MySupport.StressCheckMax.
        ''' </summary>
        Spring = SupportElements.SupportElement.TypePile
    End Enum

    Public PrimaryLabel As String
    Public PrimaryFlag As Boolean

    ''' <summary>
    ''' Builds the group of sections that share a parent with iDS. iDS comes first. Then, in
    ''' ascending index order, come the parent returned by GetMyDSparent and every other section
    ''' flagged LinkToDesignSection whose LinkIndex equals that parent. The loop skips i = iDS, so
    ''' iDS appears once. Example: with parent 0, section 3 linked to 0 and section 1 unlinked, iDS
    ''' = 2 gives {2, 0, 3}.
    ''' </summary>
    Public Function GetLinkedDesignSections(ByRef DS() As DesignSection, ByRef iDS As Integer) As List(Of Integer)
        Dim lst As New List(Of Integer)
        lst.Add(iDS)
        Dim iParent As Integer = GetMyDSparent(DS, iDS)
        Dim isLinked As Boolean
        For i As Integer = 0 To DS.GetUpperBound(0)
            If i <> iDS Then
                isLinked = False
                ' A leftover LinkIndex on an unlinked section does not count, because
                ' LinkToDesignSection must also be set.
                If DS(i).LinkToDesignSection And DS(i).LinkIndex = iParent Then
                    isLinked = True
                End If
                ' The parent is admitted by its index alone, whatever its own link flags are.
                If i = iParent Then
                    isLinked = True
                End If
                If isLinked Then
                    lst.Add(i)
                End If
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Condenses a design section into one state code written to StageCount. The code starts at 1
    ''' and drops to 0 when the section IsCalculated. It becomes 2 when any stage of an enabled
    ''' analysis is uncalculated, 3 on the first failed check or on an escaping exception, and 15
    ''' when only the RES.p or RES.r tests trip. Checks run in a fixed order, and the first 2 or 3
    ''' jumps straight to smrfin, so later checks are skipped. Example: a calculated section whose
    ''' only finding is RES.p above Epsilon ends with 15.
    ''' </summary>
    Public Sub Examine_CalculationStateDesignSection(ByRef _SD As DesignSection)
        Dim counter As Integer = 1
        Dim k As Integer, j As Integer, y As Integer, idues As Integer, min_check As Double
        Try
            ' Stage loops run from 1 to this count, so stage 0 is never examined here.
            Dim x As Integer = _SD.GetNumberOfStages()
            If _SD.IsCalculated Then
                counter = 0
            End If

            ' The spring flag is read from wall 1's stages only; other walls are not consulted.
            If _SD.UseSprings Then
                For k = 1 To x
                    If _SD.Walls(1).Stages(k).SpringIsCalculated = False Then
                        counter = 2
                        GoTo smrfin
                    End If
                Next
            End If

            ' Conventional analysis must be complete for every wall in every stage; one
            ' uncalculated wall and stage pair gives state 2.
            If _SD.UseConventional Then
                For k = 1 To x
                    For j = 1 To _SD.GetNumberOfWalls()
                        If _SD.Walls(j).Stages(k).IsCalculated = False Then
                            counter = 2
                            GoTo smrfin
                        End If
                    Next
                Next
            End If


            ' Finite element completion is read from the e flag of wall 1's stages; a False there
            ' gives state 2.
            If _SD.UseFE Then
                For k = 1 To x
                    If _SD.Walls(1).Stages(k).e = False Then
                        counter = 2
                        GoTo smrfin
                    End If
                Next
            End If


            ' Wall result, anchor, support and footing pile checks only run when structural design
            ' is performed; any tested value reaching Epsilon marks the section as failing with 3.
            If _SD.DoNotPerformStructuralDesign = False Then
                For y = 1 To _SD.GetNumberOfWalls()

                    If _SD.Walls(y).Settings.RES.bv >= Epsilon Then
                        counter = 3
                        GoTo smrfin
                    End If
                    If _SD.Walls(y).Settings.RES.bx >= Epsilon Then
                        counter = 3
                        GoTo smrfin
                    End If
                    If _SD.Walls(y).Settings.RES.bw >= Epsilon Then
                        counter = 3
                        GoTo smrfin
                    End If

                    ' RES.p and RES.r under RES.l give the milder code 15 instead of 3 and do not
                    ' stop the examination. Min keeps an existing lower code: a counter of 1 stays
                    ' 1, 0 becomes 15, and 15 stays 15.
                    If _SD.Walls(y).Settings.RES.l Then
                        If _SD.Walls(y).Settings.RES.p > Epsilon Then
                            If counter = 0 Then counter = 15
                            counter = Min(counter, 15)
                        End If
                        If _SD.Walls(y).Settings.RES.r > Epsilon Then
                            If counter = 0 Then counter = 15
                            counter = Min(counter, 15)
                        End If
                    End If

                    ' Under RES.bi, the wall fails when bq is set while bp is below Epsilon, or
                    ' when bo or bj is set and its paired value bm or bk exceeds Epsilon.
                    If _SD.Walls(y).Settings.RES.bi Then
                        If _SD.Walls(y).Settings.RES.bq = True And _SD.Walls(y).Settings.RES.bp < Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If
                        If _SD.Walls(y).Settings.RES.bo = True Then
                            If _SD.Walls(y).Settings.RES.bm > Epsilon Then
                                counter = 3
                                GoTo smrfin
                            End If
                        End If
                        If _SD.Walls(y).Settings.RES.bj = True Then
                            If _SD.Walls(y).Settings.RES.bk > Epsilon Then
                                counter = 3
                                GoTo smrfin
                            End If
                        End If

                    End If

                Next

                ' The anchor, support and footing pile checks each sit in their own Try with an
                ' empty Catch. An exception in one block is swallowed, and examination moves on to
                ' the next label rather than setting 3.
                Try
                    ' An empty anchor list skips straight to the support checks.
                    If _SD.Anchors.Count = 0 Then GoTo smr0
                    For idues = 0 To _SD.Anchors.Count - 1

                        If _SD.Anchors(idues).[as] >= Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If
                        If _SD.Anchors(idues).au >= Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If
                        If _SD.Anchors(idues).at >= Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If

                        ' Per-stage anchor flags are read from index 1 up to the upper bound of
                        ' IsActive, so entry 0 is not read, and stages not flagged active are
                        ' skipped entirely.
                        Dim nr As Integer = _SD.Anchors(idues).IsActive.GetUpperBound(0)
                        For k = 1 To nr
                            If _SD.Anchors(idues).IsActive(k) Then
                                If _SD.Anchors(idues).bg(k) Then
                                    If _SD.Anchors(idues).bk > Epsilon Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                    If _SD.Anchors(idues).bm > Epsilon Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                                ' For an active stage with bu set, the stage fails when by is set
                                ' with bz below Epsilon, or when bx is set with bv above Epsilon.
                                If _SD.Anchors(idues).bu(k) Then
                                    If _SD.Anchors(idues).by(k) = True And _SD.Anchors(idues).bz(k) < Epsilon Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                    If _SD.Anchors(idues).bx(k) = True Then
                                        If _SD.Anchors(idues).bv(k) > Epsilon Then
                                            counter = 3
                                            GoTo smrfin
                                        End If
                                    End If
                                    If _SD.Anchors(idues).cc(k) = Epsilon Then
                                        If _SD.Anchors(idues).ca(k) > Epsilon Then
                                            counter = 3
                                            GoTo smrfin
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
smr0:
                Try
                    ' With no supports the loop is bypassed; otherwise the first support whose
                    ' StressCheckMax reaches Epsilon gives 3.
                    If _SD.Supports2.Count = 0 Then GoTo smr1
                    For idues = 0 To _SD.Supports2.Count - 1
                        If _SD.Supports2(idues).StressCheckMax >= Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If
                    Next
                Catch ex As Exception

                End Try
smr1:
                Try
                    For y = 1 To _SD.GetNumberOfWalls()
                        If _SD.UseRT_Wall(y) Then
                            If _SD.Walls(y).TieRods.GeneralType = enmWallTypeNVL.Pile Then
                                ' ReturnMaxPileCheck is compared only for walls using tie rods of
                                ' the pile type with more than one footing pile; a wall with a
                                ' single pile is not checked here.
                                If _SD.Walls(y).TieRods.FootingPiles.Count > 1 Then
                                    If _SD.Walls(y).TieRods.ReturnMaxPileCheck() >= Epsilon Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If


            ' Each enabled factor-of-safety check (embedment bt, rotation bn, the ay-gated bx,
            ' passive bq) fails when its value is at or below Epsilon. It also fails when the
            ' matching CodeSettings limit is enabled and the value is below that limit. Example:
            ' bt = 1.3 with FS_toe_Length enabled at 1.5 gives 3; with that limit disabled the
            ' stage passes.
            If _SD.UseConventional Then
                For k = 1 To x
                    For j = 1 To _SD.GetNumberOfWalls()
                        Dim ntest As Boolean = False
                        ' Walls using tie rods of the pile type set ntest and skip every toe check
                        ' below.
                        If _SD.UseRT_Wall(j) And _SD.Walls(j).TieRods.GeneralType = enmWallTypeNVL.Pile Then
                            ntest = True
                        End If
                        If ntest = False Then

                            If _SD.Walls(j).Stages(k).Use_FS_Embed Then
                                If _SD.Walls(j).Stages(k).bt <= Epsilon Then
                                    counter = 3
                                    GoTo smrfin
                                End If
                                If _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Length.Enabled Then
                                    If _SD.Walls(j).Stages(k).bt < _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Length.Value Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                            End If
                            If _SD.Walls(j).Stages(k).Use_FS_ROT Then
                                If _SD.Walls(j).Stages(k).bn <= Epsilon Then
                                    counter = 3
                                    GoTo smrfin
                                End If
                                If _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Rotation.Enabled Then
                                    If _SD.Walls(j).Stages(k).bn < _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Rotation.Value Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                            End If


                            If _SD.Walls(j).Stages(k).ay Then
                                If _SD.Walls(j).Stages(k).bx <= Epsilon Then
                                    counter = 3
                                    GoTo smrfin
                                End If
                                If _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Circular.Enabled Then
                                    If _SD.Walls(j).Stages(k).bx < _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Circular.Value Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                            End If

                            If _SD.Walls(j).Stages(k).Use_FS_PAS Then
                                If _SD.Walls(j).Stages(k).bq <= Epsilon Then
                                    counter = 3
                                    GoTo smrfin
                                End If
                                If _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Passive.Enabled Then
                                    If _SD.Walls(j).Stages(k).bq < _SD.Walls(j).Stages(k).CodeSettings.FS_toe_Passive.Value Then
                                        counter = 3
                                        GoTo smrfin
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            If _SD.UseSprings Then
                For k = 1 To x
                    ' Each stage's bu value on wall 1 must exceed Epsilon; a zero or negative
                    ' value gives 3.
                    If _SD.Walls(1).Stages(k).bu <= Epsilon Then
                        counter = 3
                        GoTo smrfin
                    End If

                Next
            End If


            ' Basal stability is checked only for wall and stage pairs where both cx and
            ' Calculate_BasalFS are set.
            For k = 1 To x
                For j = 1 To _SD.GetNumberOfWalls()
                    If _SD.Walls(j).Stages(k).cx = True And _SD.Walls(j).Stages(k).Calculate_BasalFS Then

                        ' A stored factor of 0.00001 or less is passed over. Only a factor above
                        ' 0.00001 that is not above Epsilon fails here, and the enabled FS_Basal
                        ' limit then applies to those same positive factors.
                        If _SD.Walls(j).Stages(k).FS_BasalStability <= Epsilon = True And _SD.Walls(j).Stages(k).FS_BasalStability > 0.00001 Then
                            counter = 3
                            GoTo smrfin
                        End If

                        If _SD.Walls(j).Stages(k).CodeSettings.FS_Basal.Enabled = True Then
                            If _SD.Walls(j).Stages(k).FS_BasalStability > 0.00001 Then
                                If _SD.Walls(j).Stages(k).FS_BasalStability < _SD.Walls(j).Stages(k).CodeSettings.FS_Basal.Value Then
                                    counter = 3
                                    GoTo smrfin
                                End If
                            End If
                        End If
                        ' The per-method results in cy are examined only when there are at least
                        ' two. For each entry with b above Epsilon, the limit is chosen from its
                        ' nvh method. With no enabled limit, min_check stays at Epsilon, which b
                        ' already exceeds, so the entry passes. Example: a Prandtl entry with b =
                        ' 1.2 and FS_Basal_Prandtl enabled at 1.5 gives 3.
                        If _SD.Walls(j).Stages(k).cy.Count > 1 Then
                            For y = 0 To _SD.Walls(j).Stages(k).cy.Count - 1
                                ' Resetting per entry keeps one method's limit from carrying over
                                ' to the next entry.
                                min_check = Epsilon
                                Dim testval As Double = _SD.Walls(j).Stages(k).cy(y).b
                                If testval > Epsilon Then
                                    Select Case _SD.Walls(j).Stages(k).cy(y).nvh
                                        Case enu_BasalFSMethod.Bishop
                                            If _SD.Walls(j).Stages(k).CodeSettings.FS_Basal.Enabled Then
                                                min_check = _SD.Walls(j).Stages(k).CodeSettings.FS_Basal.Value
                                            End If
                                        Case enu_BasalFSMethod.Circular
                                            If _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_Circular.Enabled Then
                                                min_check = _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_Circular.Value
                                            End If
                                        Case enu_BasalFSMethod.Prandtl
                                            If _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_Prandtl.Enabled Then
                                                min_check = _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_Prandtl.Value
                                            End If
                                        Case enu_BasalFSMethod.PrandtlCN
                                            If _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_PrandtlCN.Enabled Then
                                                min_check = _SD.Walls(j).Stages(k).CodeSettings.FS_Basal_PrandtlCN.Value
                                            End If
                                    End Select
                                    If min_check > Epsilon Then
                                        If testval < min_check Then
                                            counter = 3
                                            GoTo smrfin
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Next


            ' Where wall 1's stage has co and g set, WallSpacing.Offset must reach
            ' FSslopeMinSuggested when that value exceeds Epsilon, and otherwise just Epsilon.
            ' Example: a suggested value of 1.3 with an Offset of 1.2 gives 3.
            For k = 1 To x
                If _SD.Walls(1).Stages(k).co And _SD.Walls(1).Stages(k).g = True Then
                    min_check = Epsilon
                    If _SD.Walls(1).Stages(k).FSslopeMinSuggested > Epsilon Then min_check = _SD.Walls(1).Stages(k).FSslopeMinSuggested

                    If _SD.Walls(1).Stages(k).WallSpacing.Offset < min_check Then
                        counter = 3
                        GoTo smrfin
                    End If
                End If
            Next


            ' A nonzero Count converts to True, so an empty beam list skips the loop; any beam
            ' with y above Epsilon fails.
            If _SD.Beams.Count Then
                For y = 0 To _SD.Beams.Count - 1
                    If _SD.Beams(y).y > Epsilon Then
                        counter = 3
                        GoTo smrfin
                    End If
                Next
            End If

            ' Surcharge elements are checked only on an unmodified section with more than one
            ' element. A pile-type element without Results keeps cVal at Epsilon, which does not
            ' exceed Epsilon, so it passes.
            If _SD.IsModified = False Then
                If _SD.Surcharges2.Count > 1 Then
                    For Each t As SupportElements.SupportElement In _SD.Surcharges2
                        Dim cVal As Double = Epsilon
                        Select Case t.Type
                            Case enuFineElement2DsupportConditionType.Spring
                                If Not t.Results Is Nothing Then
                                    cVal = t.Results.STRmax
                                End If
                            Case Else
                                cVal = t.MySupport.StressCheckMax
                        End Select

                        If cVal > Epsilon Then
                            counter = 3
                            GoTo smrfin
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
            ' Any error raised outside the inner Try blocks marks the section as failing.
            counter = 3
        End Try
smrfin:
        ' Every path, including each GoTo smrfin, ends here, so StageCount holds the state code
        ' rather than a number of stages.
        _SD.StageCount = counter
        Exit Sub
    End Sub
    Public ShowLabels As Boolean
    Public ProjectFilePath As String
    Public AutoLinkEnabled As Boolean = True
    Public ActiveLabelText As String = TextDecoder.Decode("", 62451)
    Public SectionTitle As String = TextDecoder.Decode("", 63427)
    Public UnitLabel As String = TextDecoder.Decode("", 59497)
    Public ProjectTitle As String = TextDecoder.Decode("", 62070)
    Public Const IndexFirst As Integer = 0
    Public Const IndexSecond As Integer = 1
    Public Const IndexThird As Integer = 2

    ''' <summary>
    ''' Returns the lowest-indexed section that links to iDS and carries the same soil code on every
    ''' stage. Stage 0 of that section must not use multiple codes. Each of its stages, from 0 up,
    ''' must have SoilCode_Use set, with SoilCode_Index equal to iCode and SoilCode_Case equal to
    ''' iCase. Returns -1 when none matches or when iDS is itself linked. Example: sections 1 and 3
    ''' link to 0; section 1 has a stage with case 2 against iCase 1, so it is skipped and 3 is
    ''' returned.
    ''' </summary>
    Public Function ReturnLinkedDSindexWithSameSoilCode(ByRef DS() As DesignSection, ByRef iDS As Integer, ByRef iCode As Integer, ByRef iCase As Integer) As Integer
        Dim i As Integer, j As Integer
        Dim result As Integer = -1
        If Not DS(iDS).LinkToDesignSection Then
            For i = 0 To DS.GetUpperBound(0)
                If i <> iDS Then
                    If DS(i).LinkToDesignSection And DS(i).LinkIndex = iDS Then
                        If Not DS(i).Stages(0).UseMultipleCodes Then
                            For j = 0 To DS(i).Stages.Count - 1
                                ' Any mismatch abandons this candidate by jumping to NextSection,
                                ' which skips the result assignment.
                                If Not DS(i).Stages(j).SoilCode_Use Then GoTo NextSection
                                If DS(i).Stages(j).SoilCode_Index <> iCode Then GoTo NextSection
                                If DS(i).Stages(j).SoilCode_Case <> iCase Then GoTo NextSection
                            Next
                            result = i
                            Exit For
                        End If
                    End If
                End If
' The label sits at the end of the loop body, so each jump resumes with the next i.
NextSection:
            Next
        End If
        Return result
    End Function

    ' The retaining wall type (WallData.GeneralType) that stands on footing piles, the 3 that
    ' SummaryTableBuilder.14 tests with the footing piles.
    Private Enum enmWallTypeNVL
        Pile = 3
    End Enum

    ' The basal stability method of a stage result (nvh), as Calculate_BasalFSIndex (BasalFootingCalculator)
    ' branches on it: 0 the basic check (the plain FS_Basal), 1 the Chinese code Prandtl, 2 circular, 3 Prandtl.
    Private Enum enu_BasalFSMethod
        Bishop = 0
        PrandtlCN = 1
        Circular = 2
        Prandtl = 3
    End Enum

    ' The code selection that applies to all stages, as the twin AnalisysCodeSelection (MOD_DesignSection) tests it.
    Private Enum enuAnalysisCode
        All = 6
    End Enum

    ''' <summary>
    ''' Applies a soil code choice to the section at iDS in CountryLookup.DesignSections. First,
    ''' every stage from 1 on gets UseMultipleCodes = dEntireSection, and with dEntireSection True
    ''' the matching stages of wall 1 get SoilCode_Use. Then the targeted stages of wall 1 get
    ''' SoilCode_Use = doEntireIndex. Index and iCase are written only when it is True, so clearing
    ''' the flag keeps the old index and case.
    ''' </summary>
    Public Sub AnalisysCodeSelection(ByVal Index As Integer, ByVal iCase As Integer, ByVal iSelectCode As Integer, ByVal doEntireIndex As Boolean, ByVal dEntireSection As Boolean, ByRef iDS As Integer)
        Dim i As Integer
        Dim iStart As Integer = CountryLookup.DesignSections(iDS).CurrentStage
        Dim iEnd As Integer = iStart
        ' enuAnalysisCode.All targets stages 1 through the last; any other value targets only
        ' CurrentStage, which may be stage 0.
        If iSelectCode = enuAnalysisCode.All Then
            iStart = 1
            iEnd = CountryLookup.DesignSections(iDS).Stages.Count - 1
        End If

        ' Errors are swallowed, so a failure partway leaves the stages handled before it already
        ' changed.
        Try
            For i = 1 To CountryLookup.DesignSections(iDS).Stages.Count - 1
                CountryLookup.DesignSections(iDS).Stages(i).UseMultipleCodes = dEntireSection
                If dEntireSection = True Then
                    CountryLookup.DesignSections(iDS).Walls(1).Stages(i).SoilCode_Use = True
                End If
            Next
            For i = iStart To iEnd
                CountryLookup.DesignSections(iDS).Walls(1).Stages(i).SoilCode_Use = doEntireIndex
                If doEntireIndex = True Then
                    CountryLookup.DesignSections(iDS).Walls(1).Stages(i).SoilCode_Index = Index
                    CountryLookup.DesignSections(iDS).Walls(1).Stages(i).SoilCode_Case = iCase
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same steps as the index overload, applied to the passed DS. This overload writes
    ''' SoilCode_Use, SoilCode_Index and SoilCode_Case on DS.Stages rather than on wall 1's stages.
    ''' </summary>
    Public Sub AnalisysCodeSelection(ByVal Index As Integer, ByVal iCase As Integer, ByVal iSelectCode As Integer, ByVal doEntireIndex As Boolean, ByVal dEntireSection As Boolean, ByRef DS As DesignSection)
        Dim i As Integer
        Dim iStart As Integer = DS.CurrentStage
        Dim iEnd As Integer = iStart
        If iSelectCode = enuAnalysisCode.All Then
            iStart = 1
            iEnd = DS.Stages.Count - 1
        End If

        Try
            For i = 1 To DS.Stages.Count - 1
                DS.Stages(i).UseMultipleCodes = dEntireSection
                If dEntireSection = True Then
                    DS.Stages(i).SoilCode_Use = True
                End If
            Next
            For i = iStart To iEnd
                DS.Stages(i).SoilCode_Use = doEntireIndex
                If doEntireIndex = True Then
                    DS.Stages(i).SoilCode_Index = Index
                    DS.Stages(i).SoilCode_Case = iCase
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With ResetAll True every stage is cleared and MyN is ignored, otherwise only stage MyN.
    ''' </summary>
    Sub ResetCalculated(ByRef MyST As List(Of StageListHelpers.StageSettings), MyN As Integer, ResetAll As Boolean)
        If ResetAll Then
            For Each st As StageListHelpers.StageSettings In MyST
                st.IsCalculated = False
                st.SpringIsCalculated = False
            Next
        Else
            ' MyN indexes the list directly, so it must lie within 0 to Count - 1 or the List
            ' throws.
            MyST(MyN).IsCalculated = False
            MyST(MyN).SpringIsCalculated = False
        End If
    End Sub

    ''' <summary>
    ''' Brings Nstages in line with GetNumberOfStages. It then marks the section and all its stages
    ''' uncalculated through ResetCalculated and gives each support a fresh ResultsExist array. The
    ''' two Try blocks are separate, so a failure while clearing stages does not prevent the support
    ''' arrays from being reset.
    ''' </summary>
    Sub ResetCalculatedDesignSection(ByRef DS As DesignSection, ByRef ResetOnlySlopeB As Boolean)
        Dim nst As Integer = DS.GetNumberOfStages()
        DS.Nstages = nst
        Try
            DS.IsCalculated = False
            ResetCalculated(DS.Stages(), 0, True)
        Catch ex As Exception
        End Try
        Try
            For Each sup As SoilReinforcement.Support In DS.Supports2
                ' ReDim without Preserve discards the old entries and allocates default values
                ' with upper bound nst, one for each stage index 0 to nst.
                ReDim sup.ResultsExist(nst)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets every section of the array in index order through the single-section overload.
    ''' </summary>
    Sub ResetCalculatedDesignSection(ByVal DS As DesignSection())
        Try
            For ii As Integer = 0 To DS.GetUpperBound(0)
                ResetCalculatedDesignSection(DS(ii), False)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when DSindex links to another section that is not itself linked, that is,
    ''' when it is a child. Otherwise it returns True, dropping a link that points to itself or to a
    ''' linked section. Example: section 2 linking to unlinked section 0 gives False, while section
    ''' 2 linking to 2 is unlinked and gives True.
    ''' </summary>
    Function CheckDSisParent(
                             ByRef DS As DesignSection(),
                             ByRef DSindex As Integer) As Boolean

        ' The default True covers an unlinked section and every branch that exits early.
        CheckDSisParent = True
        Try
            If DS(DSindex).LinkToDesignSection = True Then
                Dim ChildIndex As Integer = DS(DSindex).LinkIndex
                ' A self-link sets LinkIndex to 0, while a link to a linked section sets it to -1.
                If ChildIndex = DSindex Then
                    DS(DSindex).LinkToDesignSection = False
                    DS(DSindex).LinkIndex = 0
                    Exit Function
                Else
                    ' Chained links are not kept: if the target is itself linked, this section's
                    ' link is dropped and LinkIndex is set to -1.
                    If DS(ChildIndex).LinkToDesignSection = True Then
                        DS(DSindex).LinkToDesignSection = False
                        DS(DSindex).LinkIndex = -1
                        Exit Function
                    Else
                        If ChildIndex > DS.GetUpperBound(0) Or ChildIndex < 0 Then
                            DS(DSindex).LinkToDesignSection = False
                            DS(DSindex).LinkIndex = 0
                            Exit Function
                        End If
                    End If
                End If
                CheckDSisParent = False

            End If
        Catch ex As Exception
        End Try

    End Function

End Module
