Imports System.Math

''' <summary>
''' Groups one excavation sizing helper with the WalerAnalyzer class. WalerAnalyzer drives the
''' staged analysis of walers, struts and anchors on the project model, persists two shared analysis
''' flags, and holds helpers for optimisation, load redistribution and unbraced strut lengths.
''' </summary>
Module ExcavationHelpers
    '----------------------------Function Returns True if Smart diff rect Exc With New Size was applied
    Public Function DifferentRectExcSizeProposed(ByRef a1 As Double, ByRef b1 As Double, ByRef DSdata As SummaryTableBuilder.DesignSection, ByRef index As Integer,
                                            ByRef newA1 As Double, ByRef newB1 As Double, ByRef FT As CountryLookup.ProjectModel) As Boolean

        ' Maps the design-section slot to the wall whose type decides the grid spacing.
        Dim WallIndex As Integer = DSdata.MyWallIndex(index)

        Dim s As Double
        Dim ExcOnGrid As Boolean

        ' Other wall types leave ExcOnGrid False and s at 0, so no division happens and the sizes
        ' are returned unchanged.
        Select Case FT.Walls(WallIndex).WallType
            Case 0
                ' For type 0 the spacing is the product of the sheet flange width, 11 and the
                ' project span setting.
                s = FT.Walls(WallIndex).Sheet.FlangeWidth * 11 * FT.GeneralInfo.Span
                ExcOnGrid = True
            Case 19
                s = FT.Walls(WallIndex).S
                ExcOnGrid = True
        End Select


        ' The outputs start as copies of the inputs, so a side that needs no rounding keeps its
        ' original value.
        newA1 = a1 : newB1 = b1

        If ExcOnGrid = True Then
            ' Int truncates toward negative infinity, so n1 is the count of whole spacings that
            ' fit within a1.
            Dim n1 As Integer = CInt(Int(a1 / s))
            Dim n2 As Integer = CInt(Int(b1 / s))

            ' Both sides are rounded to 3 decimals first, so a value that sits on the grid but
            ' carries a tiny floating error is not pushed up one full spacing.
            If Math.Round(n1 * s, 3) < Math.Round(a1, 3) Then
                newA1 = n1 * s + s
                ' The proposed size is rounded to 2 decimals before it is returned.
                newA1 = Math.Round(newA1, 2)
                DifferentRectExcSizeProposed = True
            End If

            If Math.Round(n2 * s, 3) < Math.Round(b1, 3) Then
                newB1 = n2 * s + s
                newB1 = Math.Round(newB1, 2)
                DifferentRectExcSizeProposed = True
            End If

        End If


    End Function
    ''' <summary>
    ''' Runs the full staged analysis of walers, struts and anchors on a project model. Its two
    ''' shared flags apply to every instance and are saved with the project.
    ''' </summary>
    Public Class WalerAnalyzer
        ''' <summary>
        ''' Passed as the SDS_OneSupport_Only argument of PassStrutAnchorLoads and persisted under
        ''' the XML element seismic_EurocodeMultiPointAnalysis.
        ''' </summary>
        Public Shared IsCorrectionEnabled As Boolean = False
        ''' <summary>
        ''' When False, the redistribution of unbalanced axial waler loads is skipped entirely.
        ''' Persisted under the XML element SDS_OneSupport_Only.
        ''' </summary>
        Public Shared IsRedistributionEnabled As Boolean = True

        ''' <summary>
        ''' Writes both flags as "True"/"False" text, each followed by vbDel, for file versions 23
        ''' and later. Older versions get Nothing, so the caller writes no flag data.
        ''' </summary>
        Public Shared Function SaveToString(ByRef Ver As Double, ByRef vbDel As String) As String
            If Ver >= 23 Then
                Return CStr(IsCorrectionEnabled) + vbDel + CStr(IsRedistributionEnabled) + vbDel + ""
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Reads the flags in the order SaveToString writes them. The first value ends at vbDel and
        ''' the second at vbCrLf, and text is passed ByRef as the read position inside LinIn.
        ''' </summary>
        Public Shared Sub FromString(ByRef LinIn As String, ByRef Ver As Double, ByRef vbDel As String, ByRef text As Integer)

            If Ver >= 23 Then
                IsCorrectionEnabled = CBool(UnitConversions.GetTextToCharNew(LinIn, text, vbDel))
                IsRedistributionEnabled = CBool(UnitConversions.GetTextToCharNew(LinIn, text, vbCrLf))
            Else
                ' Files older than version 23 hold no flags, so fixed values are set. These are
                ' the reverse of the field initialisers (correction on, redistribution off).
                IsCorrectionEnabled = True
                IsRedistributionEnabled = False
            End If

        End Sub
        ''' <summary>
        ''' Wraps both flags in one GENNAME element with an ID attribute. The child element names
        ''' must stay in step with the names matched in ReadXML.
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef xmlWriter As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            xmlWriter.WriteStartElement(GENNAME)
            xmlWriter.WriteAttributeString("ID", ID)
            xmlWriter.WriteElementString("seismic_EurocodeMultiPointAnalysis", CStr(IsCorrectionEnabled))
            xmlWriter.WriteElementString("SDS_OneSupport_Only", CStr(IsRedistributionEnabled))
            xmlWriter.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Any node whose name is not one of the two flag elements is ignored. A flag with no
        ''' matching node keeps its current value.
        ''' </summary>
        Public Shared Sub ReadXML(ByRef xmlnodes As System.Xml.XmlNodeList)

            For Each node As System.Xml.XmlNode In xmlnodes
                Select Case node.LocalName
                    Case "seismic_EurocodeMultiPointAnalysis"
                        ' InnerText is converted implicitly to Boolean, so the text must be a
                        ' value VB can convert, such as "True" or "False".
                        IsCorrectionEnabled = node.InnerText
                    Case "SDS_OneSupport_Only"
                        IsRedistributionEnabled = node.InnerText
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Runs the full analysis pipeline: it validates inputs, resets supports, analyzes walers
        ''' and anchors, builds and redistributes axial waler loads, handles re-entrant corners,
        ''' runs the stress checks, and stores the maximum support reaction. The order matters,
        ''' because each step reads results the previous step wrote into FT.
        ''' </summary>
        Public Sub Analyze(ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)

            ' Marks that the design sections are being recomputed. AnalyzeWales clears this flag
            ' again at its end, and OptimizeFrame reads it.
            FT.AllSectionsReset = True
            FT.ExtraValue = 0
            Dim Faster As Boolean = False

            ' Must run before the ShowMargins test below, which reads state that this check
            ' refreshes.
            UnitConversions.ExamineDXchecks()

            ' Exit Sub belongs to the inner single-line If. When messages are suppressed, no box
            ' is shown and the analysis continues.
            If UnitConversions.ShowMargins = False Then If WallDesign.SuppressMessages = False Then MsgBox("Model was not transferred correctly." & vbCrLf & "Please repeat the transfer...", MsgBoxStyle.Exclamation, UnitConversions.AppTitle & ErrorMsg) : Exit Sub
            ' Every design section used by a perimeter, or by a segment with a custom design
            ' section, must already be calculated. Otherwise the analysis stops.
            If RequiredDScalculated(F_OF, FT.WallPerimeters) = False Then MsgBox("Required DS are not calculated yet..." & vbCrLf & "Calculate Required DS first...", MsgBoxStyle.Exclamation, UnitConversions.AppTitle & RecallN) : Exit Sub

            ' Connections that no longer match the ledgers, walers and struts are removed first,
            ' so the later load passes see only valid links.
            ConnectionLayout.ConnectionRegenerator.RemoveNonMatchingConnections(FT.Ledgers, FT.Walers, FT.Struts)

            ' Clears the previous per-stage results and resizes them to the current stage count
            ' before new loads are written.
            ResetStruts(FT.Struts, FT) : ResetAnchors(FT.Anchors, FT)

            Dim ExtensionLogic = False

            ' Chooses between the ordered analysis, which places walers with extensions last, and
            ' the plain per-waler analysis. ExtensionLogic reports whether ordered extension
            ' walers were found.
            If Faster = True Then AnalyzeWalesWithExtensionLogic(FT.DesignSections, FT, ExtensionLogic) Else AnalyzeWales(F_OF, FT)

            ' Runs after the waler analysis, because anchor loads on bracing lines are computed
            ' from the waler, strut and node state.
            AnalyzeAnchorsOnBracingLines(FT.Anchors, FT.WallPerimeters, FT.Walers, FT.Struts, FT.Nodes, F_OF, FT)

            ' Moves the strut and anchor support reactions into their own result fields, which the
            ' axial waler pass on the next line reads.
            PassStrutAnchorLoads(FT.Struts, FT.Anchors, IsCorrectionEnabled)
            CalculateWalerAxialLoads(FT.Walers, FT.Struts, FT.Anchors, FT, Faster)
            ' Runs only when IsRedistributionEnabled is set. Faster is passed as
            ' UsePresetWaleConnectionsOnly.
            RedistributeAxialUnbalancedLoadAllStagesSetMax(FT.Walers, FT.Nodes, FT.Connectors, FT.WallPerimeters, Faster)
            AnalyzeReEntrantCornersAllStages(FT.Walers, FT.Nodes, FT.Connectors, FT.WallPerimeters, FT, Faster)

            ' The extension walers are re-analyzed once the axial loads exist. Their axial results
            ' are then cleared and rebuilt with the same three passes.
            If Faster And ExtensionLogic = True Then
                AnalyzeWalersWithOnlyExtension(F_OF, FT)
                ResetAxialWalerLoadsAllStages(FT.Walers)
                CalculateWalerAxialLoads(FT.Walers, FT.Struts, FT.Anchors, FT, Faster)
                RedistributeAxialUnbalancedLoadAllStagesSetMax(FT.Walers, FT.Nodes, FT.Connectors, FT.WallPerimeters, Faster)
                AnalyzeReEntrantCornersAllStages(FT.Walers, FT.Nodes, FT.Connectors, FT.WallPerimeters, FT, Faster)
            End If

            Dim i1 As Integer = 1
            ' The design section of perimeter 1 is used only when more than one perimeter exists.
            ' Otherwise index 1 is kept.
            If FT.WallPerimeters.Count > 1 Then i1 = FT.WallPerimeters(1).DS_Index

            ' Clamps the index into the array bounds. For example, DS_Index 7 with an upper bound
            ' of 5 gives 5, and a negative index gives 0.
            i1 = Math.Max(Math.Min(i1, F_OF.GetUpperBound(0)), 0)

            CalculateStressChecksOnStruts(FT.Struts, FT.Walers, F_OF, FT.WallPerimeters, FT)
            ' Every waler is checked against this single design section. Struts instead use the
            ' section of the perimeter that owns their first waler.
            CalculateStressChecksOnWalers(FT.Walers, F_OF(i1), FT, Faster)
            CalculateStressChecksOnAnchors(FT.Anchors, FT)

            SteelConnectionModule.ConnectionOptimizer.PerformCalculationsForAllStages(FT)

            ' Stores the largest support reaction over struts and anchors, as computed by the plan
            ' renderer.
            FT.ExtraValue = PlanDrawing.PlanRenderer.DrawPlan_MaxSupportReaction(FT.Struts, FT.Anchors)

            WarningChecks.CheckZalreRelStabilityChecks502(FT)

        End Sub
        ''' <summary>
        ''' Analyzes each waler from index 1 up over all its stages. Index 0 is not visited.
        ''' </summary>
        Private Sub AnalyzeWales(ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)

            If FT.Walers IsNot Nothing Then
                For i = 1 To FT.Walers.Count - 1
                    FT.Walers(i).AnalyzeWalerAllStages(F_OF, i, FT)
                Next
            End If

            ' Clears the flag that Analyze set, which shows the design sections were analyzed in
            ' this run.
            FT.AllSectionsReset = False
        End Sub
        ''' <summary>
        ''' Builds the analysis order with walers that have no extensions first, followed by the
        ''' ordered list of walers with extensions. WalesWithExtension is set True only when that
        ''' second list has more than one entry.
        ''' </summary>
        Private Sub AnalyzeWalesWithExtensionLogic(ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel, ByRef WalesWithExtension As Boolean)

            If FT.Walers IsNot Nothing Then

                Dim List1 As List(Of Integer) = New List(Of Integer)
                Dim List2 As List(Of Integer)

                For i = 1 To FT.Walers.Count - 1
                    ' HasExtensions receives the full waler list because extensions are resolved
                    ' against other walers.
                    If FT.Walers(i).HasExtensions(FT.Walers) = False Then List1.Add(i)
                Next

                List2 = New List(Of Integer)
                List2 = ReturnOrderedListOfWaleSegsWithExtension(FT)

                'determine order: (only those with extension, if any)
                If List2 IsNot Nothing Then
                    If List2.Count > 1 Then
                        WalesWithExtension = True
                        List1.AddRange(List2)

                    End If
                End If

                For i = 1 To List1.Count - 1

                    FT.Walers(List1(i)).AnalyzeWalerAllStages(F_OF, List1(i), FT)

                Next

            End If

            FT.AllSectionsReset = False

        End Sub
        ''' <summary>
        ''' Re-analyzes only the walers returned by ReturnOrderedListOfWaleSegsWithExtension, in
        ''' that order, starting at list position 0.
        ''' </summary>
        Public Sub AnalyzeWalersWithOnlyExtension(ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)
            If FT.Walers IsNot Nothing Then
                Dim List2 As List(Of Integer) = New List(Of Integer)
                List2 = ReturnOrderedListOfWaleSegsWithExtension(FT)
                For i = 0 To List2.Count - 1
                    FT.Walers(List2(i)).AnalyzeWalerAllStages(F_OF, List2(i), FT)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Collects the indexes, from 1 up, of walers that report both a start extension and an end
        ''' extension. The list is built by three scans in sequence, and each scan appends its
        ''' matches in index order.
        ''' </summary>
        Public Function ReturnOrderedListOfWaleSegsWithExtension(ByRef FT As CountryLookup.ProjectModel) As List(Of Integer)
            Dim List2 As List(Of Integer) = New List(Of Integer)

            'determine order: (only those with extension, if any)
            '1.Matching loads first
            For i = 1 To FT.Walers.Count - 1
                If FT.Walers(i).HasExtensionStart(FT.Walers) And FT.Walers(i).HasExtensionEnd(FT.Walers) = True Then
                    List2.Add(i)
                End If
            Next
            '2.Non-Matching loads next
            For i = 1 To FT.Walers.Count - 1
                If FT.Walers(i).HasExtensionStart(FT.Walers) = True And FT.Walers(i).HasExtensionEnd(FT.Walers) Then
                    List2.Add(i)
                End If
            Next
            '3.the rest
            For i = 1 To FT.Walers.Count - 1
                If FT.Walers(i).HasExtensionStart(FT.Walers) And FT.Walers(i).HasExtensionEnd(FT.Walers) Then
                    List2.Add(i)
                End If
            Next

            ReturnOrderedListOfWaleSegsWithExtension = List2
        End Function
        ''' <summary>
        ''' Returns False on the first listed design section whose IsCalculated flag is False. If no
        ''' design sections are listed, it returns True.
        ''' </summary>
        Public Function RequiredDScalculated(ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef WP As List(Of WallModel.WallPerimeter)) As Boolean

            Dim List1 As List(Of Integer) = New List(Of Integer)
            List1 = ListDS(WP) 'List of all DS

            For Each i In List1
                If F_OF(i).IsCalculated = False Then Return False
            Next


            Return True

        End Function
        ''' <summary>
        ''' Lists every design-section index in use: each perimeter's own index, plus the index of
        ''' any segment with UseCustomDS set. Duplicates are then removed, so a section shared by
        ''' several perimeters appears once.
        ''' </summary>
        Public Function ListDS(ByRef WP As List(Of WallModel.WallPerimeter)) As List(Of Integer)

            Dim List1 As List(Of Integer) = New List(Of Integer)

            For Each perim In WP
                List1.Add(perim.DS_Index)
                For Each SEG In perim.SEGS
                    If SEG.UseCustomDS = True Then List1.Add(SEG.DSindex)
                Next
            Next

            GeometryHelpers.ListRemoveDuplicates(List1)
            Return List1

        End Function
        ''' <summary>
        ''' Resets each strut from index 1 up and recomputes its free length. The result arrays are
        ''' sized to the largest stage bound among the strut and its attached walers.
        ''' </summary>
        Public Sub ResetStruts(ByRef ST1 As List(Of StrutHelpers.Strut), ByRef FT As CountryLookup.ProjectModel)
            If ST1 IsNot Nothing Then
                For i = 1 To ST1.Count - 1
                    ' The strut's own stage upper bound is the starting value. It is raised when
                    ' an attached waler has more stages.
                    Dim MaxIntervals As Integer = ST1(i).IsActive.GetUpperBound(0)
                    ' A failed waler lookup, for example an index outside FT.Walers, is swallowed,
                    ' so the strut's own bound or the other waler's bound is used instead.
                    Try
                        If ST1(i).UseWaleN1 Then MaxIntervals = Math.Max(MaxIntervals, FT.Walers(ST1(i).WL1_Index).IsActive.GetUpperBound(0))
                    Catch ex As Exception
                    End Try
                    Try
                        If ST1(i).UseWaleN2 Then MaxIntervals = Math.Max(MaxIntervals, FT.Walers(ST1(i).WL2_Index).IsActive.GetUpperBound(0))
                    Catch ex As Exception
                    End Try

                    ST1(i).Reset_Support_Results(MaxIntervals)
                    ' Lfree is refreshed from the current node and waler geometry, because earlier
                    ' edits may have moved the strut ends.
                    ST1(i).MySupport.Lfree = ST1(i).Return_NetLength(FT.Nodes, FT.GeneralInfo, 0, 0, False, FT.Walers, FT)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Unlike the struts, anchors are reset from index 0, and only their own stage count sizes
        ''' the results.
        ''' </summary>
        Public Sub ResetAnchors(ByRef AN1 As List(Of AnchorModule2.Anchor), ByRef FT As CountryLookup.ProjectModel)
            If AN1 IsNot Nothing Then
                For i = 0 To AN1.Count - 1
                    Dim MaxIntervals As Integer = AN1(i).IsActive.GetUpperBound(0)
                    AN1(i).ResetResults(MaxIntervals, FT)
                Next
            End If
        End Sub
        ''' <summary>
        ''' The flag reaches each strut's Pass_Fx_AndMaxMinVals only. Anchors take no flag.
        ''' </summary>
        Public Sub PassStrutAnchorLoads(ByRef ST1 As List(Of StrutHelpers.Strut), ByRef AN1 As List(Of AnchorModule2.Anchor), Optional ByVal SDS_OneSupport_Only As Boolean = False)
            If ST1 IsNot Nothing Then
                For i = 0 To ST1.Count - 1
                    ST1(i).Pass_Fx_AndMaxMinVals(SDS_OneSupport_Only)
                Next
            End If
            If AN1 IsNot Nothing Then
                For i = 0 To AN1.Count - 1
                    AN1(i).Pass_Fx_AndMaxMinVals()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Clears the stage axial results on every waler, index 0 included, before the axial loads
        ''' are rebuilt.
        ''' </summary>
        Private Sub ResetAxialWalerLoadsAllStages(ByRef WA1 As List(Of WalerAnalysis.Waler))

            For Each w In WA1
                w.ResetWalerBeamAxialStageResults()
            Next

        End Sub
        ''' <summary>
        ''' Builds the axial loads of each waler from index 1 up. SetMaxAxialStage runs in a second
        ''' loop, after every waler has its stage loads.
        ''' </summary>
        Private Sub CalculateWalerAxialLoads(ByRef WA1 As List(Of WalerAnalysis.Waler),
                                              ByRef st As List(Of StrutHelpers.Strut),
                                                ByRef AN As List(Of AnchorModule2.Anchor),
                                                ByRef FT As CountryLookup.ProjectModel,
                                                ByVal FasterMode As Boolean)


            If WA1 IsNot Nothing Then
                For i = 1 To WA1.Count - 1
                    CalculateWalerAxialLoads(WA1(i), st, i, WA1, AN, FT, FasterMode)
                Next
                For i = 1 To WA1.Count - 1
                    WA1(i).SetMaxAxialStage()
                Next
            End If

        End Sub
        ''' <summary>
        ''' Redistributes unbalanced axial loads for all stages, then refreshes each waler's
        ''' governing axial stage. Nothing happens when redistribution is disabled.
        ''' </summary>
        Private Sub RedistributeAxialUnbalancedLoadAllStagesSetMax(ByRef WA1 As List(Of WalerAnalysis.Waler),
                                                                     ByRef HP As List(Of NodeTools.Node),
                                                                     ByRef UP As List(Of GeometryHelpers.NodeWithLayers),
                                                                     ByRef WP As List(Of WallModel.WallPerimeter),
                                                                     ByVal FasterMode As Boolean)

            If IsRedistributionEnabled Then
                RedistributeAxialUnbalancedLoadAllStages(WA1, HP, UP, WP, FasterMode)
                ' Starts at index 0, unlike the first SetMaxAxialStage pass in
                ' CalculateWalerAxialLoads.
                For i = 0 To WA1.Count - 1
                    WA1(i).SetMaxAxialStage()
                Next
            End If

        End Sub

        ''' <summary>
        ''' For each active stage from 1 up, loads from struts, then anchors, then connected walers
        ''' are added before BalanceOutAxial runs. In FasterMode the connected-waler step uses the
        ''' extension-aware passes instead.
        ''' </summary>
        Private Sub CalculateWalerAxialLoads(ByRef WA1 As WalerAnalysis.Waler,
                                         ByRef st As List(Of StrutHelpers.Strut),
                                         ByRef index As Integer,
                                         ByRef WA As List(Of WalerAnalysis.Waler),
                                         ByRef _AN As List(Of AnchorModule2.Anchor),
                                         ByRef FT As CountryLookup.ProjectModel, ByVal FasterMode As Boolean)

            If WA1 IsNot Nothing Then

                If FasterMode = False Then

                    For j = 1 To WA1.IsActive.GetUpperBound(0)

                        If WA1.IsActive(j) = True Then

                            WA1.PassAxialLoadFromStruts(j, st, index, FT, FasterMode)
                            WA1.PassAxialLoadFromAnchors(j, _AN, index, FT, FasterMode)
                            WA1.PassAxialLoadFromConnectedWalers(j, WA, index, FT)
                            WA1.BalanceOutAxial(j)

                        End If

                    Next

                Else

                    For j = 1 To WA1.IsActive.GetUpperBound(0)

                        If WA1.IsActive(j) = True Then

                            WA1.PassAxialLoadFromStruts(j, st, index, FT, FasterMode)
                            WA1.PassAxialLoadFromAnchors(j, _AN, index, FT, FasterMode)

                            ' The extension-aware pass is followed by a pass for intermediate
                            ' walers that are linked to neither the real nor the extended ends.
                            WA1.PassAxialLoadFromConnectedWalersWithExtension(j, WA, index, FT)
                            WA1.PassAxialLoadFromIntermediateWalersNotAssociatedWithRealAndExtendedEnds(j, WA, index, FT)

                            WA1.BalanceOutAxial(j)

                        End If

                    Next


                End If


                ' Friction reduction mode 3 adds a shear-based axial reduction per active stage.
                ' It is applied only after all stages are balanced.
                If WA1.FrictionReductionMode = 3 Then

                    For j = 1 To WA1.IsActive.GetUpperBound(0)
                        If WA1.IsActive(j) = True Then WA1.ReduceAxialForShearAlongWaler(j)
                    Next

                End If
            End If

        End Sub

        ''' <summary>
        ''' Runs the structural checks only for struts that use their first waler. The design
        ''' section comes from the perimeter that owns that waler, so struts without a first waler
        ''' are not checked here.
        ''' </summary>
        Public Shared Sub CalculateStressChecksOnStruts(ByRef ST1 As List(Of StrutHelpers.Strut), ByRef WA1 As List(Of WalerAnalysis.Waler), ByVal F_OF() As SummaryTableBuilder.DesignSection, ByRef WP As List(Of WallModel.WallPerimeter), ByRef FT As CountryLookup.ProjectModel, Optional ByVal ResPerSegInd As List(Of Boolean) = Nothing)
            If ST1 IsNot Nothing Then
                Dim i1 As Integer
                i1 = 0
                For i = 0 To ST1.Count - 1
                    i1 = 0
                    If ST1(i).UseWaleN1 Then
                        ' Follows strut to waler to perimeter to design-section index.
                        i1 = WP(WA1(ST1(i).WL1_Index).WP_Index).DS_Index
                        ST1(i).PerformStructuralChecks(F_OF(i1), i, FT, Nothing)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Checks every waler from index 0 up against the one design section passed in.
        ''' ResPerSegInd is forwarded unchanged.
        ''' </summary>
        Public Shared Sub CalculateStressChecksOnWalers(ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef F_OF As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel, ByVal FasterMode As Boolean, Optional ByVal ResPerSegInd As List(Of Boolean) = Nothing)
            If WA1 IsNot Nothing Then
                For i = 0 To WA1.Count - 1
                    WA1(i).PerformCapacityChecks(i, F_OF, FT, FasterMode, ResPerSegInd)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Checks every anchor from index 0 up, passing its index so that results can be stored
        ''' against it.
        ''' </summary>
        Public Shared Sub CalculateStressChecksOnAnchors(ByRef AN As List(Of AnchorModule2.Anchor), ByRef FT As CountryLookup.ProjectModel)
            If AN IsNot Nothing Then
                For i = 0 To AN.Count - 1
                    AN(i).PerformStructuralChecks(i, FT)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Replaces each stage's axial force and its start and end Fx with their absolute values.
        ''' The stage range comes from AxialForces, so FxST and FxEND must have at least as many
        ''' entries.
        ''' </summary>
        Public Shared Sub SetAnchorReactionsToPositive(ByRef AN As List(Of AnchorModule2.Anchor))
            If AN IsNot Nothing Then
                For Each anc In AN
                    If anc.MySupport IsNot Nothing Then
                        If anc.MySupport.AxialForces IsNot Nothing Then
                            For ist = 0 To anc.MySupport.AxialForces.GetUpperBound(0)
                                anc.MySupport.AxialForces(ist) = Math.Abs(anc.MySupport.AxialForces(ist))
                                anc.MySupport.FxST(ist) = Math.Abs(anc.MySupport.FxST(ist))
                                anc.MySupport.FxEND(ist) = Math.Abs(anc.MySupport.FxEND(ist))
                            Next
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the highest IsActive upper bound over walers, anchors, struts and perimeters,
        ''' which is the last stage index. It returns 0 when every list is Nothing or empty.
        ''' </summary>
        Public Function NumberOfStages(ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef AN As List(Of AnchorModule2.Anchor), ByRef ST1 As List(Of StrutHelpers.Strut), ByRef WP As List(Of WallModel.WallPerimeter)) As Integer
            Dim nsta As Integer
            Dim i As Integer
            'returns total number of stages

            If WA1 IsNot Nothing Then
                For i = 0 To WA1.Count - 1
                    nsta = Max(nsta, WA1(i).IsActive.GetUpperBound(0))
                Next
            End If
            If AN IsNot Nothing Then
                For i = 0 To AN.Count - 1
                    nsta = Max(nsta, AN(i).IsActive.GetUpperBound(0))
                Next
            End If
            If ST1 IsNot Nothing Then
                For i = 0 To ST1.Count - 1
                    nsta = Max(nsta, ST1(i).IsActive.GetUpperBound(0))
                Next
            End If

            If WP IsNot Nothing Then
                For i = 0 To WP.Count - 1
                    nsta = Max(nsta, WP(i).IsActive.GetUpperBound(0))
                Next
            End If

            Return nsta
        End Function
        ''' <summary>
        ''' Reports whether any waler, anchor or strut from index 1 up is active at stage j. When
        ''' UseZs is False, an item counts only if it sits at elevation Z, and for anchors and
        ''' struts that elevation is their waler's.
        ''' </summary>
        Public Function ItemIsActive(ByRef j As Integer,
                                     ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef AN As List(Of AnchorModule2.Anchor), ByRef ST1 As List(Of StrutHelpers.Strut),
                                     ByRef UseZs As Boolean,
                                     ByRef Z As Double) As Boolean
            '----Retunrs if there is an active item at this stage
            'AT STAGE J
            Dim P As Integer, i As Integer

            ItemIsActive = False
            If UseZs = True Then
                If WA1 IsNot Nothing Then
                    For i = 1 To WA1.Count - 1
                        ' Clamps j to the item's own stage range, so an item with fewer stages
                        ' uses its last stage. For example, j = 5 with an upper bound of 3 reads
                        ' stage 3.
                        P = j : P = Min(P, WA1(i).IsActive.GetUpperBound(0))
                        If WA1(i).IsActive(P) = True Then Return True
                    Next
                End If
                If AN IsNot Nothing Then
                    For i = 1 To AN.Count - 1
                        P = j : P = Min(P, AN(i).IsActive.GetUpperBound(0))
                        If AN(i).IsActive(P) = True Then Return True
                    Next
                End If
                If ST1 IsNot Nothing Then
                    For i = 1 To ST1.Count - 1
                        P = j : P = Min(P, ST1(i).IsActive.GetUpperBound(0))
                        If ST1(i).IsActive(P) = True Then Return True
                    Next
                End If
            Else
                If WA1 IsNot Nothing Then
                    For i = 1 To WA1.Count - 1

                        P = j : P = Min(P, WA1(i).IsActive.GetUpperBound(0))
                        If WA1(i).IsActive(P) = True Then
                            ' Elevation is compared to Z by exact equality, so Z must equal a
                            ' stored waler elevation exactly.
                            If WA1(i).Elevation = Z Then Return True
                        End If

                    Next
                End If
                If AN IsNot Nothing Then
                    For i = 1 To AN.Count - 1

                        P = j : P = Min(P, AN(i).IsActive.GetUpperBound(0))
                        If AN(i).IsActive(P) = True Then
                            ' An anchor qualifies only through its first waler, and that waler
                            ' must also be active at the clamped stage P.
                            If AN(i).UseWale1 = True Then
                                If WA1(AN(i).WS_Index1).IsActive(P) = True Then
                                    If WA1(AN(i).WS_Index1).Elevation = Z Then Return True

                                End If
                            End If
                        End If
                    Next
                End If
                If ST1 IsNot Nothing Then
                    For i = 1 To ST1.Count - 1
                        P = j : P = Min(P, ST1(i).IsActive.GetUpperBound(0))
                        If ST1(i).IsActive(P) = True Then
                            ' A strut qualifies when either of its walers is active at P and lies
                            ' at Z.
                            If ST1(i).UseWaleN1 = True Then
                                If WA1(ST1(i).WL1_Index).IsActive(P) = True Then
                                    If WA1(ST1(i).WL1_Index).Elevation = Z Then Return True
                                End If
                            End If
                            If ST1(i).UseWaleN2 = True Then
                                If WA1(ST1(i).WL2_Index).IsActive(P) = True Then
                                    If WA1(ST1(i).WL2_Index).Elevation = Z Then Return True
                                End If
                            End If

                        End If
                    Next
                End If

            End If

            Return False

        End Function
        ''' <summary>
        ''' Walers are exploded through a temporary Waler instance built with a Nothing project.
        ''' Struts are exploded through the shared Strut method using the corner data.
        ''' </summary>
        Public Sub ExplodeItems(ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef FT As CountryLookup.ProjectModel)

            If WA IsNot Nothing Then
                Dim i As Integer = 1
                Dim wont As CountryLookup.ProjectModel = Nothing : Dim WalersOverRide As New WalerAnalysis.Waler(i, wont)
                WalersOverRide.Explode_All(WA, FT.DesignLoads)
            End If
            If st IsNot Nothing Then
                StrutHelpers.Strut.Explode_All(st, FT.Corners, FT)
            End If
        End Sub
        ''' <summary>
        ''' Splits walers at the given elevations through a temporary Waler. Struts are passed in
        ''' but not processed.
        ''' </summary>
        Public Sub ExplodeItemsByLevel(ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef Levels() As Double, ByRef rl As List(Of WaleSectionModule.WaleSection))
            If WA IsNot Nothing Then
                Dim i As Integer = 1
                Dim wont As CountryLookup.ProjectModel = Nothing : Dim WalersOverRide As New WalerAnalysis.Waler(i, wont)
                WalersOverRide.Exlode_ByElevations(WA, Levels, rl)
            End If
            'THIS IS NOT IMPLEMENTED FOR STRUTS
        End Sub

        ''' <summary>
        ''' Optimizes against the design section of perimeter 1 when perimeters exist, and index 1
        ''' otherwise. Afterwards it regenerates all connections, because the section changes can
        ''' alter them.
        ''' </summary>
        Public Sub OptimizeFrame(ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef rl As List(Of WaleSectionModule.WaleSection), ByRef F_SP() As StrutFunctions.StrutSection, ByRef FT As CountryLookup.ProjectModel)
            Dim i1 As Integer = 1 : If FT.WallPerimeters IsNot Nothing Then i1 = FT.WallPerimeters(1).DS_Index
            OptimizeFrame(WA, st, rl, F_SP, FT.DesignSections(i1), FT)
            ConnectionLayout.ConnectionRegenerator.RegenAll(True, FT)
        End Sub
        ''' <summary>
        ''' Records the waler and strut section names before and after optimisation and shows one
        ''' report per member group. The warning at the start does not stop the optimisation.
        ''' </summary>
        Public Sub OptimizeFrame(ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef rl As List(Of WaleSectionModule.WaleSection), ByRef F_SP() As StrutFunctions.StrutSection,
                                 ByRef Excav_F_Data As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)

            If FT.AllSectionsReset = False Then MsgBox("Required DS were calculated in previous calculation" & vbCrLf &
                                         "Reanalyze and Recalculate this model first...", MsgBoxStyle.Exclamation, UnitConversions.AppTitle & ErrorAnalysis)

            If WA IsNot Nothing Then
                If WA.Count > 1 Then
                    Dim WalersOverRide As New WalerAnalysis.Waler(True, 1, FT)


                    Dim Num As Integer
                    ' These arrays are sized to WA.Count, so position i matches waler i. Position
                    ' 0 stays unused.
                    Dim nam1(WA.Count - 1) As String, Av(WA.Count - 1) As Boolean, nam2(WA.Count - 1) As String
                    For i = 1 To WA.Count - 1
                        ' Only walers with section type 0 record a section name. For multiple
                        ' beams the count is prefixed, so 2 beams of section S read "2-S".
                        If WA(i).WalerSectionType = 0 Then
                            nam1(i) = rl(WA(i).WL_Index).BM.Section
                            If rl(WA(i).WL_Index).UseMultipleBeams = True Then nam1(i) = rl(WA(i).WL_Index).nBeams & "-" & rl(WA(i).WL_Index).BM.Section
                        End If
                    Next

                    ' Changes the entries of rl in place, so reading rl again below gives the new
                    ' section names.
                    WalersOverRide.OptimizeWalers(WA, rl, FT.DesignSections(1).AnalysisSettings, Excav_F_Data, FT)

                    For i = 1 To WA.Count - 1
                        If WA(i).WalerSectionType = 0 Then
                            nam2(i) = rl(WA(i).WL_Index).BM.Section
                            If rl(WA(i).WL_Index).UseMultipleBeams = True Then nam2(i) = rl(WA(i).WL_Index).nBeams & "-" & rl(WA(i).WL_Index).BM.Section
                        End If
                    Next

                    Num = WA.Count - 1
                    Dim str(Num) As String
                    Dim strr As String = ""

                    ' Only type-0 walers are added to the reported text.
                    For i = 1 To Num
                        If WA(i).WalerSectionType = 0 Then
                            str(i) = "Waler: " & WA(i).Name & ", from " & nam1(i) & " to " & nam2(i)
                            strr = strr & str(i) & vbCrLf
                        Else
                            str(i) = "Waler: " & WA(i).Name & ", is design type section" & vbCrLf
                        End If
                    Next

                    MsgBox(strr, MsgBoxStyle.Information, UnitConversions.AppTitle & MsgWindowTitleWalersOptimization)

                End If
            End If
            If st IsNot Nothing Then
                If st.Count > 1 Then
                    Dim Num As Integer, nam1(st.Count - 1) As String, nam2(st.Count - 1) As String
                    For i = 1 To st.Count - 1
                        ' Captures each strut's section before OptimizeAllStruts replaces it in
                        ' F_SP.
                        nam1(i) = F_SP(st(i).SP_Index).BeamData.Section
                    Next

                    StrutHelpers.Strut.OptimizeAllStruts(st, F_SP, FT.DesignSections(1).AnalysisSettings, Excav_F_Data, FT)

                    For i = 1 To st.Count - 1
                        nam2(i) = F_SP(st(i).SP_Index).BeamData.Section
                    Next

                    Num = st.Count - 1
                    Dim str(Num) As String
                    Dim strr As String = ""

                    For i = 1 To Num
                        str(i) = "Internal Support between Ter.Rail and Ter.Rail: " & st(i).Name & ", from " & nam1(i) & " to " & nam2(i)
                        strr = strr & str(i) & vbCrLf
                    Next

                    MsgBox(strr, MsgBoxStyle.Information, UnitConversions.AppTitle & MsgWindowTitleStrutsOptimization)

                End If
            End If
        End Sub
        ''' <summary>
        ''' Computes the start load of each anchor from index 1 up that is tied to a bracing line,
        ''' for each of its stages from 1 up. An empty list exits at once.
        ''' </summary>
        Public Sub AnalyzeAnchorsOnBracingLines(ByRef AN As List(Of AnchorModule2.Anchor), ByRef WP As List(Of WallModel.WallPerimeter), ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef HP As List(Of NodeTools.Node), ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)
            If AN.Count = 0 Then Exit Sub
            For i = 1 To AN.Count - 1
                If AN(i).ConnectToBracingLineStart = True Then
                    For j = 1 To AN(i).IsActive.GetUpperBound(0)
                        AnalyzeAnch3DOnBracingLine(j, AN(i), AN, WP, WA, st, HP, F_OF, FT)
                    Next
                End If
            Next
        End Sub
        ''' <summary>
        ''' Clamps the stage to the anchor's range. If that stage is active and the tagged bracing
        ''' line is found in the perimeters, the anchor's FxST for the stage is overwritten with the
        ''' load on that bracing line.
        ''' </summary>
        Public Sub AnalyzeAnch3DOnBracingLine(ByRef Stage As Integer, ByRef An1 As AnchorModule2.Anchor, ByRef AN As List(Of AnchorModule2.Anchor), ByRef WP As List(Of WallModel.WallPerimeter), ByRef WA As List(Of WalerAnalysis.Waler), ByRef st As List(Of StrutHelpers.Strut), ByRef HP As List(Of NodeTools.Node), ByRef F_OF() As SummaryTableBuilder.DesignSection, ByRef FT As CountryLookup.ProjectModel)

            Dim Stage2 As Integer
            Stage2 = Min(Stage, An1.IsActive.GetUpperBound(0))
            If An1.IsActive(Stage2) = True Then

                Dim aSupp As BracingModel.BracingLine
                aSupp = An1.GetBracingLineByTag(An1.ConnectBracingLineTagStart, WP)

                If aSupp IsNot Nothing Then

                    An1.MySupport.FxST(Stage2) = An1.AnchorsLoadOnBracingLine(Stage2, AN, aSupp, HP, WP, WA, st, F_OF, FT)

                End If
            End If

        End Sub
        ''' <summary>
        ''' Runs the re-entrant corner analysis for every active waler stage. When any call returns
        ''' True, strut and anchor loads are passed again and the axial loads are passed back to the
        ''' walers. Models with two walers or fewer are skipped.
        ''' </summary>
        Public Sub AnalyzeReEntrantCornersAllStages(ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByRef FT As CountryLookup.ProjectModel, ByRef SDS_OneSupport_Only As Boolean)
            Dim At_Least_One_Reentrant_Waler As Boolean
            If WA1.Count <= 2 Then Exit Sub
            For i = 0 To WA1.Count - 1
                For ist = 0 To WA1(i).IsActive.GetUpperBound(0)
                    If WA1(i).IsActive(ist) = True Then
                        ' The flag is set whenever a call returns True, that is, whenever
                        ' AnalyzeReEntrantCorners did not re-analyze the waler at that stage.
                        If AnalyzeReEntrantCorners(WA1(i), i, WA1, ist, HP, UP, WP, FT, SDS_OneSupport_Only) = True Then At_Least_One_Reentrant_Waler = True
                    End If

                Next
            Next

            If At_Least_One_Reentrant_Waler = True Then
                'update axial loads from reentrant corners
                PassStrutAnchorLoads(FT.Struts, FT.Anchors, IsCorrectionEnabled)
                For i = 0 To WA1.Count - 1
                    For ist = 0 To WA1(i).IsActive.GetUpperBound(0)
                        If WA1(i).IsActive(ist) = True Then
                            AnalyzeReEntrantCornersPassbackAxialLoadsToWalers(WA1(i), i, WA1, ist, HP, UP, WP, FT)
                        End If
                    Next
                Next
            End If

        End Sub
        ''' <summary>
        ''' Finds matching walers at the end and start of BA_SEG that form a re-entrant corner, or
        ''' that are loaded from the previous waler. The waler is re-analyzed only when both ends
        ''' yield a candidate, and then False is returned. Otherwise True is returned with nothing
        ''' changed.
        ''' </summary>
        Public Function AnalyzeReEntrantCorners(ByRef BA_SEG As WalerAnalysis.Waler, ByRef BA_SEG_index As Integer, ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef j As Integer, ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByRef FT As CountryLookup.ProjectModel, ByRef SDS_OneSupport_Only As Boolean) As Boolean
            If BA_SEG.EndConnectionIsLoadedFromPreviousWaler = True And BA_SEG.StartConnectionIsLoadedFromPreviousWaler = True Then
                ' When both ends are loaded from the previous waler but neither links to a real
                ' waler index, there is nothing to pair, so True is returned at once.
                If BA_SEG.EndWalerIndex < 1 And BA_SEG.StartWalerIndex < 1 Then Return True
            End If
            'return true, if no reentrant corners, finished
            Dim W1list As List(Of Integer) = New List(Of Integer)
            Dim W2list As List(Of Boolean) = New List(Of Boolean)
            Dim W3list As List(Of Boolean) = New List(Of Boolean)
            ' The four lists run in parallel: matching waler index, the flag returned by the match
            ' search, True for the end edge or False for the start edge, and the corner index from
            ' WallSegmentFormsReentrantCorner.
            Dim i4list As List(Of Integer) = New List(Of Integer)
            Dim im As Integer, i4 As Integer

            If BA_SEG.EndWalerIndex = 175 Or BA_SEG.EndConnectionIsLoadedFromPreviousWaler = True Then
                Dim X As Boolean, nEnd As Boolean
                im = BA_SEG.FindMatchingWaleIndex(True, WA1, True, HP, UP, WP, nEnd, j)
                If BA_SEG.ExtendWalerEndType > 1 Then
                    ' With an extension end type above 1, the match is discarded when the
                    ' extension target tag no longer resolves to a waler.
                    If WalerAnalysis.Waler.ReturnFromTag(WA1, BA_SEG.ExtendEndToWalerTag) Is Nothing Then im = -1
                End If

                If im >= 1 Then
                    X = BA_SEG.WallSegmentFormsReentrantCorner(WA1, True, WA1(im), HP, UP, WP, FT, i4)
                    ' Being loaded from the previous waler is enough to record the end, even when
                    ' no geometric re-entrant corner is found.
                    If X = True Or BA_SEG.EndConnectionIsLoadedFromPreviousWaler = True Then
                        W1list.Add(im) : W2list.Add(nEnd) : W3list.Add(True) : i4list.Add(i4)
                    End If
                End If
            End If

            If BA_SEG.StartWalerIndex = 175 Or BA_SEG.StartConnectionIsLoadedFromPreviousWaler = True Then
                Dim X As Boolean, nStart As Boolean
                Dim i2 As Integer = BA_SEG.FindMatchingWaleIndex(True, WA1, False, HP, UP, WP, nStart, j)
                If BA_SEG.ExtendWalerStartType > 1 Then
                    If WalerAnalysis.Waler.ReturnFromTag(WA1, BA_SEG.ExtendStartToWalerTag) Is Nothing Then i2 = -1
                End If

                If i2 >= 1 Then
                    X = BA_SEG.WallSegmentFormsReentrantCorner(WA1, True, WA1(i2), HP, UP, WP, FT, i4)
                    If X = True Or BA_SEG.StartConnectionIsLoadedFromPreviousWaler = True Then
                        W1list.Add(i2) : W2list.Add(nStart) : W3list.Add(False) : i4list.Add(i4)
                    End If
                End If

            End If


            ' More than one entry means both the end and the start produced a candidate.
            If i4list.Count > 1 Then
                BA_SEG.ReAnalyzeEntrantWale(j, BA_SEG_index, WA1, W1list, i4list, W3list, FT, SDS_OneSupport_Only)
                Return False
            Else
                Return True
            End If

        End Function
        ''' <summary>
        ''' Same end and start search as AnalyzeReEntrantCorners, but only for the 175 index value
        ''' and only for geometric re-entrant corners. When both ends match, axial load from the
        ''' matching edge strut is redistributed back to the walers.
        ''' </summary>
        Public Function AnalyzeReEntrantCornersPassbackAxialLoadsToWalers(ByRef BA_SEG As WalerAnalysis.Waler, ByRef BA_SEG_index As Integer, ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef j As Integer, ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByRef FT As CountryLookup.ProjectModel) As Boolean
            If BA_SEG.EndWalerIndex < 1 And BA_SEG.StartWalerIndex < 1 Then Return True
            'return true, if no reentrant corners, finished
            Dim W1list As List(Of Integer) = New List(Of Integer)
            Dim W2list As List(Of Boolean) = New List(Of Boolean)
            Dim W3list As List(Of Boolean) = New List(Of Boolean)
            Dim i4list As List(Of Integer) = New List(Of Integer)
            Dim im As Integer, i4 As Integer
            If BA_SEG.EndWalerIndex = 175 Then
                Dim X As Boolean, nEnd As Boolean
                im = BA_SEG.FindMatchingWaleIndex(True, WA1, True, HP, UP, WP, nEnd, j)

                If im >= 1 Then
                    X = BA_SEG.WallSegmentFormsReentrantCorner(WA1, True, WA1(im), HP, UP, WP, FT, i4)
                    If X = True Then
                        W1list.Add(im) : W2list.Add(nEnd) : W3list.Add(True) : i4list.Add(i4)
                    End If
                End If
            End If
            If BA_SEG.StartWalerIndex = 175 Then
                Dim X As Boolean, nStart As Boolean
                Dim i2 As Integer = BA_SEG.FindMatchingWaleIndex(True, WA1, False, HP, UP, WP, nStart, j)

                If i2 >= 1 Then
                    X = BA_SEG.WallSegmentFormsReentrantCorner(WA1, True, WA1(i2), HP, UP, WP, FT, i4)
                    If X = True Then
                        W1list.Add(i2) : W2list.Add(nStart) : W3list.Add(False) : i4list.Add(i4)
                    End If
                End If

            End If
            If i4list.Count > 1 Then
                ' The final True is passed to RedistributeAxialLoadFromMatchingStrutAtEdge, which
                ' receives the same parallel lists built above.
                BA_SEG.RedistributeAxialLoadFromMatchingStrutAtEdge(j, BA_SEG_index, WA1, W1list, i4list, W3list, FT, True)
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Finds the highest stage index over all walers and redistributes each stage from 0 to
        ''' that index. Fewer than two walers means there is nothing to balance.
        ''' </summary>
        Public Sub RedistributeAxialUnbalancedLoadAllStages(ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByVal UsePresetWaleConnectionsOnly As Boolean)

            Dim j As Integer
            If WA1 Is Nothing Then Exit Sub
            If WA1.Count <= 1 Then Exit Sub


            For i = 0 To WA1.Count - 1

                j = Max(j, WA1(i).IsActive.GetUpperBound(0))

            Next

            For ist = 0 To j
                RedistributeAxialUnbalancedLoad(ist, WA1, HP, UP, WP, UsePresetWaleConnectionsOnly)
            Next

        End Sub

        ''' <summary>
        ''' Handles one stage: each active waler is taken with its group of connected walers, the
        ''' group is balanced, and its members leave the pending list. This repeats until at most
        ''' one waler remains.
        ''' </summary>
        Public Sub RedistributeAxialUnbalancedLoad(ByRef ist As Integer, ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByVal UsePresetWaleConnectionsOnly As Boolean)

            Dim LIST_Of_All_Active_Nodes_ith_Stage As List(Of Integer) = New List(Of Integer)
            LIST_Of_All_Active_Nodes_ith_Stage = WalerAnalysis.Waler.ListOfActiveWales(WA1, ist)


            If LIST_Of_All_Active_Nodes_ith_Stage IsNot Nothing Then
                If LIST_Of_All_Active_Nodes_ith_Stage.Count > 0 Then
                    Dim i1 As Integer = 1
                    ' Every pass removes at least the current waler, so the loop always ends. The
                    ' entry at position 0 is never taken as the current waler.
                    While LIST_Of_All_Active_Nodes_ith_Stage.Count > 1


                        Dim ConnList As List(Of Integer) = New List(Of Integer)
                        Dim AliasN_Actv As Integer = LIST_Of_All_Active_Nodes_ith_Stage(i1)
                        Dim WBry As WalerAnalysis.Waler = WA1(LIST_Of_All_Active_Nodes_ith_Stage(i1))

                        ConnList = WBry.ListOfConnectedWales(LIST_Of_All_Active_Nodes_ith_Stage(i1), WA1, ist, False)

                        If ConnList IsNot Nothing Then
                            If ConnList.Count > 0 Then

                                ' The connected list, not just the current waler, is balanced
                                ' together. UsePresetWaleConnectionsOnly is forwarded as the
                                ' one-support flag.
                                RedistributeUnbalancedAxialLoadsOnConnectedWalers(ConnList, ist, WA1, HP, UP, WP, UsePresetWaleConnectionsOnly)

                                ' Connected walers from list position 1 up are removed so they are
                                ' not processed again as the start of another group.
                                For j1 = 1 To ConnList.Count - 1
                                    LIST_Of_All_Active_Nodes_ith_Stage.Remove(ConnList(j1))
                                Next

                            End If
                        End If

                        LIST_Of_All_Active_Nodes_ith_Stage.Remove(AliasN_Actv)

                    End While

                End If
            End If

        End Sub
        '--------------------------------------------------------------Balance unbalanced axial live -------
        Public Sub RedistributeUnbalancedAxialLoadsOnConnectedWalers(ByRef li As List(Of Integer), ByRef ist As Integer, ByRef WA1 As List(Of WalerAnalysis.Waler), ByRef HP As List(Of NodeTools.Node), ByRef UP As List(Of GeometryHelpers.NodeWithLayers), ByRef WP As List(Of WallModel.WallPerimeter), ByVal SDS_OneSupport_Only As Boolean)


            Dim new1 As List(Of Integer) = New List(Of Integer)
            new1.AddRange(li)
            Dim c3 As Integer = li.Count - 1
            Dim listOfAxialsOnWals As List(Of WaleLoadEntry) = New List(Of WaleLoadEntry)



            ' Entries are built from li positions 1 to c3, so the waler at position 0 of li is not
            ' ranked.
            For j = 1 To c3
                Dim q As WaleLoadEntry = New WaleLoadEntry
                q.WaleIndex = li(j)
                q.Pmax = WA1(li(j)).ReturnMaxAxialEdgeForce(ist)
                ' Records which edge carries the maximum force, so that the connection search
                ' starts from that edge.
                q.IsStartEdge = WA1(li(j)).MaxAxialEdgeForceIsOnStart(ist)
                listOfAxialsOnWals.Add(q)
            Next

            ' Swaps entries so that larger Pmax values move toward the front of the list.
            For j = 1 To c3 - 1
                For i = j + 1 To c3
                    If listOfAxialsOnWals(j).Pmax < listOfAxialsOnWals(i).Pmax Then
                        listOfAxialsOnWals(j).SwitchValuesWith(listOfAxialsOnWals(i))
                    End If
                Next
            Next

            ' A temporary Waler with no project is used only to call ListOfConnectedWalesFrom.
            Dim wont As CountryLookup.ProjectModel = Nothing : Dim WLO As New WalerAnalysis.Waler(True, wont)

            Dim j1 As Integer
            ' j1 starts at 0, so the first chain begins at the top-ranked entry. Later chains
            ' begin at position 1.
            While listOfAxialsOnWals.Count > 1
                '--create a list of connections
                Dim ConnList As List(Of Integer) = New List(Of Integer)
                ConnList = WLO.ListOfConnectedWalesFrom(listOfAxialsOnWals(j1).WaleIndex,
                                                        listOfAxialsOnWals(j1).IsStartEdge, WA1, ist, WalerAnalysis.avc, HP, UP, WP, SDS_OneSupport_Only)

                If ConnList.Count >= 0 Then
                    Dim p As Integer = listOfAxialsOnWals(j1).WaleIndex
                    For i = 1 To ConnList.Count - 1

                        ' Load moves step by step down the chain: p starts at the source waler and
                        ' then becomes each waler it passed load to.
                        WA1(p).PassWalerAxialLoadToAdjacentWaler(WA1, WA1(ConnList(i)), ist, HP, UP, WP,
                                                                 SDS_OneSupport_Only, True)
                        p = ConnList(i)
                    Next

                    ' Removes the source waler and every waler on its chain, so no waler passes
                    ' load twice at this stage.
                    RemoveWaleLoadAxialPathPTfromList(listOfAxialsOnWals(j1).WaleIndex, listOfAxialsOnWals)
                    For i = 1 To ConnList.Count - 1
                        RemoveWaleLoadAxialPathPTfromList(ConnList(i), listOfAxialsOnWals)
                    Next
                    If listOfAxialsOnWals.Count = 0 Then Exit While
                    j1 = 1
                Else
                    RemoveWaleLoadAxialPathPTfromList(listOfAxialsOnWals(j1).WaleIndex, listOfAxialsOnWals)
                End If

            End While

        End Sub
        ''' <summary>
        ''' Removes every entry with the given waler index. The loop runs backwards so that RemoveAt
        ''' does not shift entries that are still to be checked.
        ''' </summary>
        Private Sub RemoveWaleLoadAxialPathPTfromList(ByRef index As Integer, ByRef entries As List(Of WaleLoadEntry))
            If entries.Count = 0 Then Exit Sub
            For j4 = entries.Count - 1 To 0 Step -1
                If entries(j4).WaleIndex = index Then
                    entries.RemoveAt(j4)
                    If entries.Count = 0 Then Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Picks a section for each strut from index 1 up that uses its first waler, with the
        ''' design section of that waler's perimeter. Any exception from one strut is swallowed, so
        ''' the rest are still processed.
        ''' </summary>
        Public Sub OptimizeStrutsFromExistingSections(ByRef ST1 As List(Of StrutHelpers.Strut), ByRef WA1 As List(Of WalerAnalysis.Waler), ByVal F_OF() As SummaryTableBuilder.DesignSection, ByRef WP As List(Of WallModel.WallPerimeter), ByRef FT As CountryLookup.ProjectModel)
            If ST1 IsNot Nothing Then
                Dim i1 As Integer
                i1 = 1
                For i = 1 To ST1.Count - 1

                    i1 = 1
                    If ST1(i).UseWaleN1 Then
                        i1 = WP(WA1(ST1(i).WL1_Index).WP_Index).DS_Index
                        Try
                            ST1(i).OptimizeFromAvailableSectionList(FT.Corners, i, F_OF(i1), False, ConnectionLayout.IsPrecheckPassed, FT)
                        Catch ex As Exception
                        End Try

                    End If

                Next
            End If
        End Sub
        ''' <summary>
        ''' Optimizes a single strut in the same way, but without catching errors. Struts without a
        ''' first waler are left unchanged.
        ''' </summary>
        Public Sub OptimizeStrutFromExistingSections(ByRef ST1 As StrutHelpers.Strut, ByRef WA1 As List(Of WalerAnalysis.Waler), ByVal F_OF() As SummaryTableBuilder.DesignSection, ByRef WP As List(Of WallModel.WallPerimeter), ByRef j As Integer, ByRef FT As CountryLookup.ProjectModel, Optional ByVal IsOptimize As Boolean = True)
            Dim i1 As Integer
            i1 = 0
            If ST1.UseWaleN1 Then
                i1 = WP(WA1(ST1.WL1_Index).WP_Index).DS_Index
                ST1.OptimizeFromAvailableSectionList(FT.Corners, j, F_OF(i1), IsOptimize, ConnectionLayout.IsPrecheckPassed, FT)
            End If
        End Sub
        ''' <summary>
        ''' Delegates to the waler's own section search, passing all design sections and the design
        ''' loads.
        ''' </summary>
        Public Sub OptimizeWalerFromExistingSections(ByRef WA1 As WalerAnalysis.Waler, ByRef j As Integer, ByVal IsOptimize As Boolean, ByRef FT As CountryLookup.ProjectModel)
            WA1.OptimizeFromAvailableSectionList(FT.DesignLoads, j, FT.DesignSections, IsOptimize, FT)
        End Sub

        ''' <summary>
        ''' Builds two sorted lists of brace positions along the strut, measured as length from its
        ''' start, for one stage. The lists come from other active struts and from type-15 support
        ''' elements tied to this strut, and both are bounded by 0 and StrutLength.
        ''' </summary>
        Public Shared Sub SetUnbracedLengthsForStrut3D(ByRef ST1 As StrutHelpers.Strut, ByRef FT As CountryLookup.ProjectModel, ByRef i As Integer, ByRef istage As Integer, ByRef LeftSide As List(Of Double), ByRef RightSide As List(Of Double))

            ' Replaces the caller's lists, so any earlier contents are discarded.
            LeftSide = New List(Of Double) : RightSide = New List(Of Double)

            Dim StrutLength As Double = ST1.Return_Length(FT)

            Dim sNodeA As NodeTools.Node = ST1.getStartNodeFEM(FT)
            Dim eNodeA As NodeTools.Node = ST1.getEndNodeFEM(FT)

            For ist = 1 To FT.Struts.Count - 1
                If ist = i Then Continue For
                If FT.Struts(ist).ReturnIsActive(istage) = False Then Continue For
                Dim other As StrutHelpers.Strut = FT.Struts(ist)
                ' General type 1 adds its start and end connections, and type 0 adds its end
                ' connection, to LeftSide. Type 2 falls through to the start check below and adds
                ' to RightSide. Every other type is skipped.
                Select Case other.GENERALTYPE
                    Case 1
                        If other.StartConnectionItemTag = ST1.Tag Then
                            Dim DisplacKS As Double
                            DisplacKS = ST1.ReturnDistanceFromStartLength(other.OFFset1, other.OffsetStartFromEnd, FT)
                            LeftSide.Add(DisplacKS)
                        End If
                        If other.EndConnectionItemTag = ST1.Tag Then
                            Dim DisplacKE As Double
                            DisplacKE = ST1.ReturnDistanceFromStartLength(other.OFFset2, other.OffsetFromEnd, FT)
                            LeftSide.Add(DisplacKE)
                        End If
                        Continue For
                    Case 0
                        If other.EndConnectionItemTag = ST1.Tag Then
                            Dim DisplacKE As Double
                            DisplacKE = ST1.ReturnDistanceFromStartLength(other.OFFset2, other.OffsetFromEnd, FT)
                            LeftSide.Add(DisplacKE)
                        End If
                        Continue For
                    Case 2
                    Case Else
                        Continue For
                End Select
                If other.StartConnectionItemTag = ST1.Tag Then
                    Dim DisplacKs As Double
                    DisplacKs = ST1.ReturnDistanceFromStartLength(other.OFFset1, other.OffsetFromEnd, FT)
                    RightSide.Add(DisplacKs)
                End If

            Next

            For Each conn In ST1.MyConnect
                ' Target type 34 links the strut to a support element. Only active elements of
                ' type 15 are used.
                If conn.TargetType = 34 Then
                    Dim targetElement As SupportElements.SupportElement = SupportGroupUtils.SupportGroup.ReturnSupportElementFromTag(FT.Excavations, conn.TargetTag)
                    If targetElement IsNot Nothing Then
                        If targetElement.Type = 15 Then
                            If targetElement.IsActive(istage) = True Then
                                Dim Node1d As NodeTools.Node = New NodeTools.Node(True)
                                If GeometryHelpers.FindProjectionPointToLine(sNodeA, eNodeA, targetElement.StartNode, Node1d) = True Then
                                    Dim ln1 As Double = GeometryHelpers.Node_DistancePlan(sNodeA, eNodeA)
                                    ' Scales the plan distance to the strut's own length. For
                                    ' example, plan length 8, strut length 10 and a projection 4
                                    ' along in plan give 5.
                                    Dim DisplacKs As Double = GeometryHelpers.Node_DistancePlan(sNodeA, Node1d) * StrutLength / ln1
                                    RightSide.Add(DisplacKs)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            For Each grp In FT.Excavations
                For Each item In grp.Items
                    If item.IsActive(istage) = True Then
                        If item.Type = 15 Then
                            ' Also picks up type-15 excavation items whose own connections point
                            ' to this strut's tag with code 468, which is the reverse of the link
                            ' checked above.
                            If SupportElements.ElementConnector.IsConnectedToIndex(item.MyConnections, ST1.Tag, 468) >= 1 Then
                                Dim Node1d As NodeTools.Node = New NodeTools.Node(True)
                                If GeometryHelpers.FindProjectionPointToLine(sNodeA, eNodeA, item.StartNode, Node1d) = True Then
                                    Dim ln1 As Double = GeometryHelpers.Node_DistancePlan(sNodeA, eNodeA)
                                    Dim DisplacKs As Double = GeometryHelpers.Node_DistancePlan(sNodeA, Node1d) * StrutLength / ln1
                                    RightSide.Add(DisplacKs)
                                End If
                            End If
                        End If
                    End If
                Next
            Next


            'sort
            LeftSide.Sort() : RightSide.Sort()

            ' Contains uses exact equality, so a measured value very close to 0 or to StrutLength
            ' still causes the end value to be added.
            If LeftSide.Contains(0) = False Then
                ' The lists are sorted before this, so inserting 0 at the front and appending
                ' StrutLength keeps them ordered whenever all measured values lie between those
                ' two ends.
                LeftSide.Insert(0, 0)
            End If
            If RightSide.Contains(0) = False Then
                RightSide.Insert(0, 0)
            End If
            If LeftSide.Contains(StrutLength) = False Then
                LeftSide.Add(StrutLength)
            End If
            If RightSide.Contains(StrutLength) = False Then
                RightSide.Add(StrutLength)
            End If

        End Sub

        ''' <summary>
        ''' One ranking entry for unbalanced load: the waler index, its largest axial edge force,
        ''' and whether that force is on the start edge.
        ''' </summary>
        Public Class WaleLoadEntry
            Public Pmax As Double
            Public IsStartEdge As Boolean
            Public WaleIndex As Integer
            Public Sub CopyTo(ByRef W2 As WaleLoadEntry)
                W2.Pmax = Pmax
                W2.IsStartEdge = IsStartEdge
                W2.WaleIndex = WaleIndex
            End Sub
            ''' <summary>
            ''' Swaps all three fields with other through a temporary copy, so both objects keep
            ''' their identity and only their values change.
            ''' </summary>
            Public Sub SwitchValuesWith(ByRef other As WaleLoadEntry)
                Dim savedEntry As New WaleLoadEntry
                Me.CopyTo(savedEntry)
                other.CopyTo(Me)
                savedEntry.CopyTo(other)
            End Sub
        End Class

    End Class
End Module
