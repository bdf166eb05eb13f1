Imports DeepEx

Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Gets the Perimeter and the Actual Perimeter 
        ''' accross the fin configuration that applies to a series of points series points were created to measure net fin perimeter
        ''' </summary>
        ''' <param name="PileDiameter"></param>
        ''' <param name="Lseries"></param>
        ''' <param name="FinConfigs"></param>
        ''' <param name="projectInfo"></param>
        ''' <param name="stressPoint"></param>
        ''' <param name="stressIndex"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPerimeterForDfinsNH(ByRef PileDiameter As Double, ByRef Lseries As List(Of Double), ByRef FinConfigs As List(Of PileFinModule.PileFinConfiguration), ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByRef stressIndex As Integer)
            Dim i As Integer
            ' The fin configuration is chosen by the stress point's distance from the pile start,
            ' using the parallel start and configuration lists built by the caller.
            Dim select_L As Double = PileAnalysisModule4.StressPointDistanceFromStart(stressIndex, stressPoint)
            ' The returned index is used in both lists, so they must stay the same length and
            ' order.
            i = PileFinModule.PileFinConfiguration.ReturnFinConfigIndexAtLength(Lseries, FinConfigs, select_L, projectInfo)

            ' The fin value at the point is evaluated with that configuration's own start,
            ' Lseries(i), and the project Scale.
            Dim pwe As Double = FinConfigs(i).ReturnFinAtDepth(select_L, projectInfo.Scale, Lseries(i), True)
            ' Two outlines are measured at the same point, one around the full extent and one
            ' following the fins, both from the PileDiameter value passed in.
            Dim PEXT As Double = FinConfigs(i).ReturnPerimeterFullNH(PileDiameter, pwe, projectInfo)
            Dim Pfins As Double = FinConfigs(i).ReturnPerimeterArroundFinsNH(PileDiameter, pwe, projectInfo)

            ' The smaller perimeter is returned; for example, 1.2 and 0.9 give 0.9. With no
            ' declared return type, the result is an Object, which the callers convert with CDbl.
            Return Math.Min(PEXT, Pfins)

        End Function

        ''' <summary>
        ''' Integrates shaft shear over the shaft surface below the free length and returns the
        ''' total. While nothing changes the outline along the shaft (IGNORE_LENGTH stays True), it
        ''' adds the tf_shaft segment sums first and multiplies them once by a single perimeter,
        ''' Af_bot. Limited grouting, an external pipe or RC, or a fin tag that resolves to a
        ''' configuration switch to a per-point path. On that path each segment uses the perimeters
        ''' from Return_ShaftGroutPerimeterAtPoint at its two ends.
        ''' </summary>
        Public Function Return_ShaftGEO(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile) As Double


            '-----------------------------------------------------------
            'INICIALITSE
            Dim dps As Double = anchor.Dp * designSection.ProjectInfo.Span 'Dp scaled  
            Dim Af_top As Double = dps * BinaryResources.GetDouble(10) * designSection.ProjectInfo.Span 'Af at point
            Dim Af_bot As Double = dps * BinaryResources.GetDouble(10) 'Af at point
            ' A SectionType other than 0 takes the user perimeter instead of the round-shaft
            ' value.
            If anchor.SectionType <> 0 Then
                Af_top = anchor.PerimeterUser * designSection.ProjectInfo.Span
            End If
            ' IGNORE_LENGTH starts True, and each check that follows can only clear it.
            Dim IGNORE_LENGTH As Boolean = True
            If uSHAFT.ShaftIsGrouted Then
                If uSHAFT.ShaftGroutLimitLength = True Then
                    IGNORE_LENGTH = False
                End If
            End If
            If anchor.HasExternalPipe = True Then IGNORE_LENGTH = False
            If anchor.HasExternalRC = True Then IGNORE_LENGTH = False

            'CHECK FOR FINS AT TOP OF PILE
            Dim CheckPfin As Integer = -1
            ' A fin tag that resolves to an index at or above GetInt(1) forces the per-point path.
            ' CheckPfin stays -1 when the anchor has no fins.
            If anchor.HasFins Then
                CheckPfin = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                If CheckPfin >= BinaryResources.GetInt(1) Then
                    IGNORE_LENGTH = False
                End If
            End If


            Dim i As Integer, surfAreaPerLength As Double, Stotal As Double, Ai As Double


            'Prepare pile perimeter levels
            Dim i0 As Integer = Return_iLfix(Pz, uSHAFT)
            If IGNORE_LENGTH Then
                'CALCULATE SURFACE AREAS 
                If uSHAFT.ShaftIsGrouted Then
                    ' On this path the grout runs the full length, so the larger of the scaled
                    ' shaft and grout diameters sets one perimeter for the whole shaft. A user
                    ' section keeps its user perimeter only when the shaft is not grouted.
                    dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)
                    Af_bot = dps * BinaryResources.GetDouble(10) 'Af at point
                ElseIf anchor.SectionType <> 0 Then
                    Af_bot = Af_top
                End If

                'do for stress points after fix length
                For i = i0 + BinaryResources.GetInt(0) To Pz.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Each segment adds its length times the GetDouble(17)-scaled sum of tf_shaft
                    ' at its two ends. The perimeter is applied once, after the loop.
                    surfAreaPerLength = StressPointDistanceFromNodes(i - BinaryResources.GetInt(0), i, Pz) * (Pz.tf_shaft(i) + Pz.tf_shaft(i - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17)
                    Stotal += surfAreaPerLength
                Next
                ' Example: an Stotal of 12 and an Af_bot of 0.5 give Ai = 6.
                Ai = Stotal * Af_bot

            Else
                'CALCULATE SURFACE AREAS 
                Dim PtopCurrent As Double = 0.0, finconfig As PileFinModule.PileFinConfiguration = Nothing
                ' finconfig stays Nothing unless the anchor's fin tag resolved. When it resolved,
                ' the perimeter function can apply the fin outline.
                If CheckPfin >= BinaryResources.GetInt(1) Then finconfig = CountryLookup.Project3D.PileFinConfigs(CheckPfin)
                ' The first earlier-end perimeter is read at index GetInt(1), not at i0. After
                ' that, each segment reuses the previous point's perimeter.
                Dim Qbot As Double = Return_ShaftGroutPerimeterAtPoint(Pz, BinaryResources.GetInt(1), anchor, designSection, uSHAFT, finconfig)
                'do for stress points after fix length
                For i = i0 + BinaryResources.GetInt(0) To Pz.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    PtopCurrent = Return_ShaftGroutPerimeterAtPoint(Pz, i, anchor, designSection, uSHAFT, finconfig)
                    ' The perimeter term is the sum of the two end perimeters divided by
                    ' GetDouble(11). It multiplies the same length and tf_shaft term as on the
                    ' uniform path.
                    surfAreaPerLength = StressPointDistanceFromNodes(i - BinaryResources.GetInt(0), i, Pz) * (Pz.tf_shaft(i) + Pz.tf_shaft(i - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (PtopCurrent + Qbot) / BinaryResources.GetDouble(11)
                    Qbot = PtopCurrent
                    Stotal += surfAreaPerLength
                Next
                ' The perimeter is already inside each term, so the total is returned without a
                ' further factor.
                Ai = Stotal
            End If


            '----------------------------------------
            Return Ai

        End Function

        ''' <summary>
        ''' Shaft surface area up to a given distance from the start of the pile
        ''' </summary>
        ''' <param name="anchor"></param>
        ''' <param name="designSection"></param>
        ''' <param name="Pz"></param>
        ''' <param name="uSHAFT"></param>
        ''' <param name="MaxLength"></param>
        ''' <param name="FinningCalculationsOn"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Return_ShaftGEO(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile, ByRef MaxLength As Double, FinningCalculationsOn As Boolean) As Double
            ' Performs the same integration as the overload above, with two differences. It counts
            ' only stress points no farther than MaxLength from the pile start. Fins count only
            ' when FinningCalculationsOn is True, so with fin calculations off a fin tag does not
            ' switch to the per-point path.
            Dim Stotal As Double = 0

            '-----------------------------------------------------------
            'INICIALITSE
            Dim dps As Double = anchor.Dp * designSection.ProjectInfo.Span 'Dp scaled  
            Dim Af_top As Double = dps * BinaryResources.GetDouble(10) * designSection.ProjectInfo.Span 'Af at point
            Dim Af_bot As Double = dps * BinaryResources.GetDouble(10) 'Af at point
            If anchor.SectionType <> 0 Then
                Af_top = anchor.PerimeterUser * designSection.ProjectInfo.Span
            End If
            Dim IGNORE_LENGTH As Boolean = True
            ' Limited grouting, an external pipe or external RC select the per-point path, as in
            ' the overload above.
            If uSHAFT.ShaftIsGrouted AndAlso uSHAFT.ShaftGroutLimitLength Then IGNORE_LENGTH = False
            If anchor.HasExternalPipe = True Then IGNORE_LENGTH = False
            If anchor.HasExternalRC = True Then IGNORE_LENGTH = False

            Dim surfAreaPerLength As Double, i As Integer, Ai As Double

            'Prepare pile perimeter levels
            Dim i0 As Integer = Return_iLfix(Pz, uSHAFT)

            'CHECK FOR FINS AT TOP OF PILE
            Dim finconfig As PileFinModule.PileFinConfiguration = Nothing
            ' Fins take part only when the caller enables fin calculations. A tag that resolves
            ' both forces the per-point path and supplies the configuration passed to the
            ' perimeter function.
            If FinningCalculationsOn AndAlso anchor.HasFins Then
                Dim CheckPfin As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                If CheckPfin >= BinaryResources.GetInt(1) Then
                    IGNORE_LENGTH = False
                    finconfig = CountryLookup.Project3D.PileFinConfigs(CheckPfin)
                End If
            End If

            If IGNORE_LENGTH Then
                'CALCULATE SURFACE AREAS 
                If uSHAFT.ShaftIsGrouted Then
                    dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)
                    Af_bot = dps * BinaryResources.GetDouble(10) 'Af at point
                ElseIf anchor.SectionType <> 0 Then
                    Af_bot = Af_top
                End If

                'do for stress points after fix length
                For i = i0 + BinaryResources.GetInt(0) To Pz.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' The loop stops at the first point beyond MaxLength, so the segment that
                    ' crosses MaxLength is left out entirely. For points at 0, 1, 2 and 3 with
                    ' MaxLength 2.5, the segments up to 2 are counted and nothing between 2 and
                    ' 2.5 is added.
                    If PileAnalysisModule4.StressPointDistanceFromStart(i, Pz) > MaxLength Then Exit For
                    surfAreaPerLength = StressPointDistanceFromNodes(i - BinaryResources.GetInt(0), i, Pz) * (Pz.tf_shaft(i) + Pz.tf_shaft(i - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17)
                    Stotal += surfAreaPerLength
                Next
                Ai = Stotal * Af_bot

            Else
                'CALCULATE SURFACE AREAS 
                Dim PtopCurrent As Double, Qbot As Double
                ' The two branches differ only in whether the fin configuration is passed to
                ' Return_ShaftGroutPerimeterAtPoint; both start the earlier-end perimeter at index
                ' GetInt(1).
                If finconfig Is Nothing Then
                    Qbot = Return_ShaftGroutPerimeterAtPoint(Pz, BinaryResources.GetInt(1), anchor, designSection, uSHAFT, Nothing)
                    'do for stress points after fix length
                    For i = i0 + BinaryResources.GetInt(0) To Pz.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If PileAnalysisModule4.StressPointDistanceFromStart(i, Pz) > MaxLength Then Exit For
                        PtopCurrent = Return_ShaftGroutPerimeterAtPoint(Pz, i, anchor, designSection, uSHAFT, Nothing)
                        surfAreaPerLength = StressPointDistanceFromNodes(i - BinaryResources.GetInt(0), i, Pz) * (Pz.tf_shaft(i) + Pz.tf_shaft(i - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (PtopCurrent + Qbot) / BinaryResources.GetDouble(11)
                        Qbot = PtopCurrent
                        Stotal += surfAreaPerLength
                    Next
                Else
                    Qbot = Return_ShaftGroutPerimeterAtPoint(Pz, BinaryResources.GetInt(1), anchor, designSection, uSHAFT, finconfig)
                    'do for stress points after fix length
                    For i = i0 + BinaryResources.GetInt(0) To Pz.X.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        If PileAnalysisModule4.StressPointDistanceFromStart(i, Pz) > MaxLength Then Exit For
                        PtopCurrent = Return_ShaftGroutPerimeterAtPoint(Pz, i, anchor, designSection, uSHAFT, finconfig)
                        surfAreaPerLength = StressPointDistanceFromNodes(i - BinaryResources.GetInt(0), i, Pz) * (Pz.tf_shaft(i) + Pz.tf_shaft(i - BinaryResources.GetInt(0))) * BinaryResources.GetDouble(17) * (PtopCurrent + Qbot) / BinaryResources.GetDouble(11)
                        Qbot = PtopCurrent
                        Stotal += surfAreaPerLength
                    Next
                End If
                Ai = Stotal
            End If


            '----------------------------------------
            Return Ai

        End Function


        ''' <summary>
        ''' Finds shaft diameter or shaft grout diameter at any given stress point
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="i"></param>
        ''' <param name="anchor"></param>
        ''' <param name="uSHAFT"></param>
        ''' <param name="designSection"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        Public Function Return_ShaftGroutDiameterAtPoint(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef uSHAFT As MOD_Helical.Helical_Pile, ExtRC As Boolean, Optional ByVal FinConfig As PileFinModule.PileFinConfiguration = Nothing) As Double


            '-----------------------------------------------------------
            'INICIALITSE
            Dim dps As Double = anchor.Dp * designSection.ProjectInfo.Span 'Dp scaled
            ' The point's position along the pile is compared against Lexternal, the grout limit
            ' and the fin span below.
            Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)

            ' External RC counts only when the caller passes ExtRC True, the anchor has RC, and
            ' the point lies within Lexternal of the start. Each enlargement goes through
            ' Math.Max, so the largest width met so far is kept. Example: shaft 0.10, pipe 0.15
            ' and grout 0.20 give 0.20.
            If ExtRC = True Then
                If anchor.HasExternalRC = True Then
                    If soz <= uSHAFT.Lexternal Then
                        dps = Math.Max(dps, anchor.RC.Height * designSection.ProjectInfo.Span)
                    End If
                End If
            End If

            ' The external pipe applies within Lexternal whether or not ExtRC is set.
            If anchor.HasExternalPipe = True Then
                If soz <= uSHAFT.Lexternal Then
                    dps = Math.Max(dps, anchor.ExternalPipe.Dp * designSection.ProjectInfo.Span)
                End If
            End If

            If uSHAFT.ShaftIsGrouted Then
                If uSHAFT.ShaftGroutLimitLength = True Then
                    ' With a limited grout length, the grout reaches Lfix + Lfree -
                    ' ShaftGrout_Offset from the start. For Lfix 4, Lfree 1 and an offset of 0.5,
                    ' it covers points up to 4.5, inclusive.
                    Dim LimitL As Double = uSHAFT.Lfix + uSHAFT.Lfree - uSHAFT.ShaftGrout_Offset
                    If soz <= LimitL Then
                        dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)
                    End If
                Else
                    ' Unlimited grout widens the shaft at every point.
                    dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)

                End If
            End If


            ' The fin outline applies only when a configuration is passed in and the point lies
            ' inside the fin span, inclusive at both ends. The span runs from the fin start for
            ' the configuration's length at Span.
            If anchor.HasFins Then
                If FinConfig IsNot Nothing Then
                    Dim L = uSHAFT.GetLength
                    Dim pinStart As Double = anchor.MyFin.GetLstart(L, BinaryResources.GetInt(8))
                    If pinStart >= BinaryResources.GetInt(8) Then
                        If soz >= pinStart And soz <= pinStart + FinConfig.GetLength(designSection.ProjectInfo.Span) Then
                            ' Unlike the perimeter routine, this routine takes the fin value with
                            ' the fin's Offset as the start argument.
                            Dim pwe As Double = FinConfig.ReturnFinAtDepth(soz, designSection.ProjectInfo.Scale, anchor.MyFin.Offset, False)
                            Dim PEXT As Double = FinConfig.ReturnPerimeterFull(dps, pwe)
                            Dim Pfins As Double = FinConfig.ReturnPerimeterArroundFins(dps, pwe)

                            ' The smaller perimeter is turned back into an equivalent width by
                            ' dividing by GetDouble(10). This replaces the widths found above at
                            ' this point.
                            dps = Math.Min(PEXT, Pfins) / BinaryResources.GetDouble(10)
                        End If
                    End If
                End If
            End If

            Return dps

        End Function


        ''' <summary>
        ''' Returns DeffinitnerEnd plus the fin value at soz when soz lies within the anchor fin's
        ''' span, inclusive at both ends. Otherwise it returns DeffinitnerEnd unchanged, as it also
        ''' does when the fin start computed from GeoLenths is below GetInt(8). Example:
        ''' DeffinitnerEnd 0.30 inside the span with a fin value of 0.05 returns 0.35.
        ''' </summary>
        Public Function GetFinEffectiveDepthAtPosition(ByRef pFin As PileFinModule.PileFinConfiguration, ByRef soz As Double, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef uPROJECT As ProjectInfoHelper.ProjectInfo2, ByRef DeffinitnerEnd As Double, ByRef GeoLenths As Double) As Double
            Dim dif As Double = 0
            Dim L = GeoLenths
            Dim pinStart As Double = anchor.MyFin.GetLstart(L, BinaryResources.GetInt(8))
            If pinStart >= BinaryResources.GetInt(8) Then
                If soz >= pinStart And soz <= pinStart + pFin.GetLength(uPROJECT.Span) Then
                    Dim pwe As Double = pFin.ReturnFinAtDepth(soz, uPROJECT.Scale, pinStart, True)
                    dif = DeffinitnerEnd + pwe

                Else
                    Return DeffinitnerEnd
                End If
            Else
                Return DeffinitnerEnd
            End If

            Return dif

        End Function
        ''' <summary>
        ''' Works like the overload above, but the fin start comes from the PileFinArrangement
        ''' passed in rather than the anchor's single fin. This lets a pile with several fins query
        ''' each one in turn.
        ''' </summary>
        Public Function GetFinEffectiveDepthAtPosition(ByRef pFin As PileFinModule.PileFinConfiguration, ByRef soz As Double, ByRef fininfo As PileFinModule.PileFinArrangement, ByRef uPROJECT As ProjectInfoHelper.ProjectInfo2, ByRef DeffinitnerEnd As Double, ByRef GeoLenths As Double) As Double
            Dim dif As Double = 0
            Dim L = GeoLenths
            Dim pinStart As Double = fininfo.GetLstart(L, BinaryResources.GetInt(8))
            If pinStart >= BinaryResources.GetInt(8) Then
                If soz >= pinStart And soz <= pinStart + pFin.GetLength(uPROJECT.Span) Then
                    Dim pwe As Double = pFin.ReturnFinAtDepth(soz, uPROJECT.Scale, pinStart, True)
                    dif = DeffinitnerEnd + pwe

                Else
                    Return DeffinitnerEnd
                End If
            Else
                Return DeffinitnerEnd
            End If

            Return dif

        End Function
        ''' <summary>
        ''' Returns the shaft perimeter at stress point i. It starts from the round or user
        ''' perimeter, then applies grout, external pipe, external RC and fins in that order. Later
        ''' steps can replace earlier results, so this order decides which one applies where they
        ''' overlap.
        ''' </summary>
        Public Function Return_ShaftGroutPerimeterAtPoint(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef uSHAFT As MOD_Helical.Helical_Pile, Optional ByVal finConfig As PileFinModule.PileFinConfiguration = Nothing) As Double


            '-----------------------------------------------------------
            'INICIALITSE
            Dim dps As Double = anchor.Dp * designSection.ProjectInfo.Span 'Dp scaled  
            Dim Af_top As Double = anchor.Dp * BinaryResources.GetDouble(10) * designSection.ProjectInfo.Span 'Af at point
            If anchor.SectionType <> 0 Then
                Af_top = anchor.PerimeterUser * designSection.ProjectInfo.Span
            End If
            Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
            If uSHAFT.ShaftIsGrouted = True Then
                ' Full-length grout makes the width the larger of shaft and grout.
                If uSHAFT.ShaftGroutLimitLength = False Then
                    dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)
                    ' A user section keeps its user perimeter whether or not Dp reaches the grout
                    ' diameter, because Af_top already holds that value. The limited-length branch
                    ' below switches to the grout perimeter when Dp is smaller.
                    If anchor.SectionType <> 0 Then
                        If anchor.Dp >= uSHAFT.ShaftGroutDiameter Then
                            Af_top = anchor.PerimeterUser * designSection.ProjectInfo.Span
                        End If
                    Else
                        ' Round sections take the perimeter of the widened diameter.
                        Af_top = dps * BinaryResources.GetDouble(10)
                    End If
                Else


                    Dim LimitL As Double = uSHAFT.Lfix + uSHAFT.Lfree - uSHAFT.ShaftGrout_Offset
                    ' Limited grout applies down to Lfix + Lfree - ShaftGrout_Offset, inclusive;
                    ' points below keep the bare-shaft perimeter.
                    If soz <= LimitL Then
                        dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)
                        If anchor.SectionType <> 0 Then
                            If anchor.Dp >= uSHAFT.ShaftGroutDiameter Then
                                Af_top = anchor.PerimeterUser * designSection.ProjectInfo.Span
                            Else
                                Af_top = dps * BinaryResources.GetDouble(10)
                            End If
                        Else
                            Af_top = dps * BinaryResources.GetDouble(10)
                        End If
                    End If
                End If
            End If

            If anchor.HasExternalPipe = True Then
                If soz <= uSHAFT.Lexternal Then
                    dps = anchor.ExternalPipe.Dp
                    ' Within Lexternal, the external pipe perimeter is used when it is larger than
                    ' the current one.
                    Af_top = Math.Max(Af_top, BinaryResources.GetDouble(10) * anchor.ExternalPipe.Dp * designSection.ProjectInfo.Span)
                End If
            End If

            If anchor.HasExternalRC = True Then
                If soz <= uSHAFT.Lexternal Then
                    dps = anchor.RC.Height
                    ' External RC replaces the perimeter outright within Lexternal. Because it
                    ' comes after the pipe, it prevails when both are present.
                    Af_top = anchor.RC.Height * BinaryResources.GetDouble(10) * designSection.ProjectInfo.Span
                End If
            End If

            If anchor.HasFins Then
                If finConfig IsNot Nothing Then


                    ' Before the fin outline is built, the width is raised to at least the scaled
                    ' grout diameter. This Math.Max does not test ShaftIsGrouted.
                    dps = Math.Max(dps, uSHAFT.ShaftGroutDiameter * designSection.ProjectInfo.Span)


                    Dim LshaftGeo = uSHAFT.GetLength
                    Dim pinStart As Double = anchor.MyFin.GetLstart(LshaftGeo, BinaryResources.GetInt(8))
                    If pinStart >= BinaryResources.GetInt(8) Then
                        If soz >= pinStart And soz <= pinStart + finConfig.GetLength(designSection.ProjectInfo.Span) Then
                            Dim pwe As Double = finConfig.ReturnFinAtDepth(soz, designSection.ProjectInfo.Scale, pinStart, False)
                            ' Only a fin value above the GetDouble(8) threshold changes the
                            ' result. The smaller of the full and around-fin perimeters then
                            ' replaces every earlier value at this point, including pipe and RC.
                            If pwe > BinaryResources.GetDouble(8) Then

                                Dim PEXT As Double = finConfig.ReturnPerimeterFull(dps, pwe)
                                Dim Pfins As Double = finConfig.ReturnPerimeterArroundFins(dps, pwe)

                                Af_top = Math.Min(PEXT, Pfins)
                            End If
                        End If
                    End If
                End If
            End If

            Return Af_top


        End Function


        ''' <summary>
        ''' Sets shaft diameter or shaft grout diameter at any given stress point NON HELICAL
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="uSHAFT"></param>
        ''' <remarks></remarks>
        Public Sub Set_Dshaft_AtStressPointsNH(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile)
            ' For each stress point, finds the Li entry containing its distance from the start and
            ' stores that non-helical section's Dp in D_Shaft. When the entry IsTampered, it
            ' stores the getDside value interpolated from PreviousSection instead.
            Dim i0 As Integer = Pz.X.GetUpperBound(BinaryResources.GetInt(1)), i As Integer

            For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                Dim sozi As Single
                Dim j As Integer, k As Integer
                ' The first matching entry wins. k is declared inside the loop body without an
                ' initializer, so in VB it keeps its value from the previous pass, and a point
                ' that no entry accepts reuses the previous point's entry.
                For j = BinaryResources.GetInt(0) To uSHAFT.Li.Count
                    If uSHAFT.Li(j - BinaryResources.GetInt(0)).isWithIn(soz) Then
                        k = j - BinaryResources.GetInt(0)
                        Exit For
                    End If
                Next
                Pz.D_Shaft(i) = CountryLookup.NonHelicalSections(uSHAFT.Li(k).NonHelicalIndex).Dp
                ' sozi is the fraction of the entry already covered. For example, distance 5.0,
                ' LowerBound 4.0 and Increment 2.0 give 0.5.
                sozi = CType((soz - uSHAFT.Li(k).LowerBound) / uSHAFT.Li(k).Increment, Single)

                If uSHAFT.Li(k).IsTampered Then
                    Pz.D_Shaft(i) = CountryLookup.NonHelicalSections(uSHAFT.Li(k).NonHelicalIndex).getDside(sozi, uSHAFT.Li(k).PreviousSection, True)
                End If


            Next
        End Sub
        ''' <summary>
        ''' Sets shaft diameter or shaft grout diameter at any given stress point
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="uSHAFT"></param>
        ''' <remarks></remarks>
        Public Sub Set_XYwidthsStressPointsNH(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Sets xWidth and yWidth at each stress point from the non-helical section outlines,
            ' interpolating along tampered Li entries, then widens them where fins sit. A width
            ' and height table is built once per section, so the point loop only indexes it.
            Dim i0 As Integer = Pz.X.GetUpperBound(BinaryResources.GetInt(1)), i As Integer

            Dim DopennCalc As New List(Of Double)
            Dim HopenCalc As New List(Of Double)
            For s = 0 To CountryLookup.NonHelicalSections.Count - 1
                Dim sread As SectionModule.ConcreteSection = CountryLookup.NonHelicalSections(s)
                ' Entries are appended only for sections that are not Nothing. The table positions
                ' therefore match NonHelicalSections indexes only while no earlier section is
                ' Nothing.
                If sread IsNot Nothing Then


                    Select Case sread.Type
                        ' From-file and hollow rectangle shapes use the flange width on one axis
                        ' and the height on the other, both scaled by Span.
                        Case geo_LibCPP.shapeTypes.ArbitraryFromFile
                            Dim BFw = sread.FlangeWidth * projectInfo.Span
                            Dim H = sread.Height * projectInfo.Span
                            DopennCalc.Add(BFw)
                            HopenCalc.Add(H)

                        Case geo_LibCPP.shapeTypes.RectangleHollow
                            Dim BFw = sread.FlangeWidth * projectInfo.Span
                            Dim H = sread.Height * projectInfo.Span
                            DopennCalc.Add(BFw)
                            HopenCalc.Add(H)
                        Case geo_LibCPP.shapeTypes.HSectionExtruded
                            ' Steel member sections are sized from their steel beam at index
                            ' GetInt(1). Circular and circular hollow types use D in both
                            ' directions; other steel types use bf by D.
                            If sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = DeepEx.BiMaterialSectionType.Circular Or sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.Type = DeepEx.BiMaterialSectionType.CircularHollow Then
                                Dim BFw = sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D * projectInfo.Span
                                Dim H = sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D * projectInfo.Span
                                DopennCalc.Add(BFw)
                                HopenCalc.Add(H)
                            Else
                                Dim BFw = sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.bf * projectInfo.Span
                                Dim H = sread.SteelBeams(BinaryResources.GetInt(1)).SteelSection.D * projectInfo.Span
                                DopennCalc.Add(BFw)
                                HopenCalc.Add(H)
                            End If
                        Case Else
                            ' All other shapes are treated as square, with side Height.
                            Dim BFw = sread.Height * projectInfo.Span
                            Dim H = sread.Height * projectInfo.Span
                            DopennCalc.Add(BFw)
                            HopenCalc.Add(H)
                    End Select

                End If
            Next



            For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                Dim sozi As Single
                Dim j As Integer, k As Integer
                For j = BinaryResources.GetInt(0) To uSHAFT.Li.Count
                    If uSHAFT.Li(j - BinaryResources.GetInt(0)).isWithIn(soz) Then
                        k = j - BinaryResources.GetInt(0)
                        Exit For
                    End If
                Next

                sozi = CType((soz - uSHAFT.Li(k).LowerBound) / uSHAFT.Li(k).Increment, Single)

                If uSHAFT.Li(k).IsTampered Then
                    Dim DW2 As Double = DopennCalc(uSHAFT.Li(k).NonHelicalIndex)
                    Dim H2 As Double = HopenCalc(uSHAFT.Li(k).NonHelicalIndex)

                    Dim DW1 As Double = DopennCalc(uSHAFT.Li(k).PreviousSection)
                    Dim H1 As Double = HopenCalc(uSHAFT.Li(k).PreviousSection)

                    ' This interpolates linearly between the previous and current section. For
                    ' example, DW1 0.3, DW2 0.5 and sozi 0.25 give an xWidth of 0.35.
                    Pz.xWidth(i) = DW1 + (DW2 - DW1) * sozi
                    Pz.yWidth(i) = H1 + (H2 - H1) * sozi

                Else
                    Pz.xWidth(i) = DopennCalc(uSHAFT.Li(k).NonHelicalIndex)
                    Pz.yWidth(i) = HopenCalc(uSHAFT.Li(k).NonHelicalIndex)

                End If


            Next

            ' Fin widening runs only when MyFins.Count exceeds GetInt(1). Each fin whose tag
            ' resolves is applied over its span from start up to, but not including, start plus
            ' length.
            If uSHAFT.MyFins.Count > BinaryResources.GetInt(1) Then
                Dim ShaftLength = uSHAFT.GetLength

                For Each fin In uSHAFT.MyFins
                    Dim iFinConfig = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, fin.ConfigTag)
                    If iFinConfig >= BinaryResources.GetInt(1) Then
                        Dim FinConfig As PileFinModule.PileFinConfiguration = CountryLookup.Project3D.PileFinConfigs(iFinConfig).Clone(True)
                        Dim pinStart As Double = fin.GetLstart(ShaftLength, BinaryResources.GetInt(8))
                        ' The fin span here is measured with the general project Span, not a
                        ' design section's.
                        Dim pinEN As Double = pinStart + FinConfig.GetLength(CountryLookup.Project3D.GeneralInfo.Span)
                        If pinStart >= BinaryResources.GetInt(8) Then


                            For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                                Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                                ' D_FINS is reset at every point on each fin pass, so with several
                                ' fins only the last resolved fin's span keeps fin values in
                                ' D_FINS. xWidth and yWidth only grow, so they keep the widening
                                ' from every fin.
                                Pz.D_FINS(i) = BinaryResources.GetInt(8)
                                If soz >= pinStart And Not soz >= pinEN Then
                                    ' The fin depth is taken with a base of GetInt(8) and then
                                    ' scaled by Span, so it holds the fin value alone.
                                    Dim Deffinitner As Double = GetFinEffectiveDepthAtPosition(FinConfig, soz, fin, CountryLookup.Project3D.GeneralInfo, BinaryResources.GetInt(8), ShaftLength)
                                    Deffinitner *= CountryLookup.Project3D.GeneralInfo.Span
                                    Dim MX_y = Pz.yWidth(i)
                                    Dim MY_W = Pz.xWidth(i)
                                    ' The effective widths add the fin depth, scaled by
                                    ' GetDouble(11), to the section height and to the section
                                    ' width respectively.
                                    Dim Feffective As Double = (BinaryResources.GetDouble(11)) * Deffinitner + MX_y
                                    Dim FeffectiveY As Double = (BinaryResources.GetDouble(11)) * Deffinitner + MY_W

                                    Pz.D_FINS(i) = Feffective

                                    ' With GetInt(3) plates, the effective widths are projected
                                    ' using the absolute cosine and sine of the fin angle
                                    ' THETA_DEG.
                                    If FinConfig.NPLATES = BinaryResources.GetInt(3) Then
                                        Dim fy_x As Double = Math.Abs(Feffective * Math.Cos(ToRadians(fin.THETA_DEG)))
                                        Dim fx_y As Double = Math.Abs(FeffectiveY * Math.Sin(ToRadians(fin.THETA_DEG)))
                                        Pz.xWidth(i) = Math.Max(Pz.xWidth(i), fy_x)
                                        Pz.yWidth(i) = Math.Max(Pz.yWidth(i), fx_y)
                                    Else
                                        Dim Ostart As Double = ToRadians(fin.THETA_DEG)
                                        ' For other plate counts, the plate directions start at
                                        ' THETA_DEG and advance by GetDouble(397) divided by
                                        ' NPLATES per plate.
                                        Dim angleStep As Double = BinaryResources.GetDouble(397) / FinConfig.NPLATES
                                        Dim Fy_x As Double = BinaryResources.GetDouble(8)
                                        Dim Fx_y As Double = BinaryResources.GetDouble(8)
                                        ' The min and max trackers start at Double's default of 0,
                                        ' so the measured extents always include the centre.
                                        Dim Fy_xMin As Double
                                        Dim Fy_xMax As Double
                                        Dim Fx_yMin As Double
                                        Dim Fx_yMax As Double

                                        Dim usedfeff As Double = Deffinitner
                                        For ip = BinaryResources.GetInt(0) To FinConfig.NPLATES

                                            ' Plates whose direction passes the GetDouble(743)
                                            ' cosine test use the height-based width; the others
                                            ' use the width-based one.
                                            If Math.Abs(Math.Cos(Ostart)) >= BinaryResources.GetDouble(743) Then
                                                usedfeff = Feffective
                                            Else
                                                usedfeff = FeffectiveY
                                            End If
                                            Fy_x = (BinaryResources.GetDouble(17)) * usedfeff * Math.Cos(Ostart)
                                            Fx_y = (BinaryResources.GetDouble(17)) * usedfeff * Math.Sin(Ostart)
                                            Fy_xMin = Math.Min(Fy_x, Fy_xMin)
                                            Fy_xMax = Math.Max(Fy_x, Fy_xMax)
                                            Fx_yMin = Math.Min(Fx_y, Fx_yMin)
                                            Fx_yMax = Math.Max(Fx_y, Fx_yMax)
                                            Ostart += angleStep
                                        Next
                                        ' The spread between the extreme projections is used only
                                        ' if it exceeds the width already stored.
                                        Pz.xWidth(i) = Math.Max(Pz.xWidth(i), Math.Abs(Fy_xMax - Fy_xMin))
                                        Pz.yWidth(i) = Math.Max(Pz.yWidth(i), Math.Abs(Fx_yMax - Fx_yMin))

                                    End If

                                End If


                            Next

                        End If
                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' Sets shaft diameter or shaft grout diameter at any given stress point for stone columns 
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="uSHAFT"></param>
        ''' <remarks></remarks>
        Public Sub Set_Dshaft_AtStressPointsStoneColumns(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile)
            ' Stone column counterpart of the non-helical routine. D_Shaft is the
            ' StoneColumnSections Diameter for the Li entry containing the point, or the getDside
            ' value interpolated from PreviousSection when the entry IsTampered. The entry search
            ' and reuse of k work as in Set_Dshaft_AtStressPointsNH.
            Dim i0 As Integer = Pz.X.GetUpperBound(BinaryResources.GetInt(1)), i As Integer

            For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                Dim sozi As Single
                Dim j As Integer, k As Integer
                For j = BinaryResources.GetInt(0) To uSHAFT.Li.Count
                    If uSHAFT.Li(j - BinaryResources.GetInt(0)).isWithIn(soz) Then
                        k = j - BinaryResources.GetInt(0)
                        Exit For
                    End If
                Next
                Pz.D_Shaft(i) = CountryLookup.Project3D.StoneColumnSections(uSHAFT.Li(k).NonHelicalIndex).Diameter
                sozi = CType((soz - uSHAFT.Li(k).LowerBound) / uSHAFT.Li(k).Increment, Single)

                If uSHAFT.Li(k).IsTampered Then
                    Pz.D_Shaft(i) = CountryLookup.Project3D.StoneColumnSections(uSHAFT.Li(k).NonHelicalIndex).getDside(sozi, uSHAFT.Li(k).PreviousSection, True)
                End If


            Next
        End Sub

        ''' <summary>
        ''' Sets shaft diameter or shaft grout diameter at any given stress point for stone columns 
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="uSHAFT"></param>
        ''' <remarks></remarks>
        Public Sub Set_XYwidthsStressPointsStoneColumns(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef uSHAFT As MOD_Helical.Helical_Pile, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            ' Both tables hold each column's Diameter, stored without Span scaling, and no fin
            ' widening follows. Table positions follow the StoneColumnSections order, which
            ' NonHelicalIndex and PreviousSection index into.
            Dim i0 As Integer = Pz.X.GetUpperBound(BinaryResources.GetInt(1)), i As Integer

            Dim DopennCalc As New List(Of Double)
            Dim HopenCalc As New List(Of Double)

            For Each sColumn In CountryLookup.Project3D.StoneColumnSections

                DopennCalc.Add(sColumn.Diameter)
                HopenCalc.Add(sColumn.Diameter)

            Next



            For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                Dim sozi As Single
                Dim j As Integer, k As Integer
                For j = BinaryResources.GetInt(0) To uSHAFT.Li.Count
                    If uSHAFT.Li(j - BinaryResources.GetInt(0)).isWithIn(soz) Then
                        k = j - BinaryResources.GetInt(0)
                        Exit For
                    End If
                Next

                ' sozi drives the same linear interpolation as the non-helical routine, here
                ' between two column diameters.
                sozi = CType((soz - uSHAFT.Li(k).LowerBound) / uSHAFT.Li(k).Increment, Single)

                If uSHAFT.Li(k).IsTampered Then
                    Dim DW2 As Double = DopennCalc(uSHAFT.Li(k).NonHelicalIndex)
                    Dim H2 As Double = HopenCalc(uSHAFT.Li(k).NonHelicalIndex)

                    Dim DW1 As Double = DopennCalc(uSHAFT.Li(k).PreviousSection)
                    Dim H1 As Double = HopenCalc(uSHAFT.Li(k).PreviousSection)

                    Pz.xWidth(i) = DW1 + (DW2 - DW1) * sozi
                    Pz.yWidth(i) = H1 + (H2 - H1) * sozi

                Else
                    Pz.xWidth(i) = DopennCalc(uSHAFT.Li(k).NonHelicalIndex)
                    Pz.yWidth(i) = HopenCalc(uSHAFT.Li(k).NonHelicalIndex)

                End If


            Next

        End Sub

        ''' <summary>
        ''' Sets shaft diameter or shaft grout diameter at any given stress point
        ''' </summary>
        ''' <param name="Pz"></param>
        ''' <param name="anchor"></param>
        ''' <param name="uSHAFT"></param>
        ''' <param name="designSection"></param>
        ''' <remarks></remarks>
        Public Sub Set_Dshaft_AtStressPoints(ByRef Pz As MOD_HelicalPileResults.StressPoint, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef uSHAFT As MOD_Helical.Helical_Pile, ExtRC As Boolean, FinningCalculationsOn As Boolean)
            ' Fills D_Shaft, D_FINS, xWidth and yWidth for a helical anchor shaft, with D_Shaft
            ' equal to Return_ShaftGroutDiameterAtPoint times Scale. Without an active fin
            ' configuration, each point is round, with both widths equal to D_Shaft. With fins,
            ' points inside the fin span also get D_FINS from the fin-aware width, and their
            ' widths grow to the fin extents.
            Dim i0 As Integer = Pz.X.GetUpperBound(BinaryResources.GetInt(1)), i As Integer

            Dim Finconfig As PileFinModule.PileFinConfiguration = Nothing
            ' Fins count only when the anchor has fins and fin calculations are on. The tag lookup
            ' is used as an index directly, so the tag must resolve.
            If anchor.HasFins And FinningCalculationsOn Then
                Dim iFinConfig = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                Finconfig = CountryLookup.Project3D.PileFinConfigs(iFinConfig)
            End If

            If Finconfig Is Nothing Then
                For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                    Pz.D_Shaft(i) = Return_ShaftGroutDiameterAtPoint(Pz, i, anchor, designSection, uSHAFT, ExtRC, Nothing) * designSection.ProjectInfo.Scale
                    Pz.D_FINS(i) = BinaryResources.GetDouble(8)
                    Pz.xWidth(i) = Pz.D_Shaft(i)
                    Pz.yWidth(i) = Pz.D_Shaft(i)
                Next
            Else
                Dim ShaftLength = uSHAFT.GetLength
                Dim pinStart As Double = anchor.MyFin.GetLstart(ShaftLength, BinaryResources.GetDouble(8))
                Dim pinEN As Double = pinStart + Finconfig.GetLength(designSection.ProjectInfo.Span)
                ' When the fin start is below GetDouble(8), nothing in this branch runs, so
                ' D_Shaft, D_FINS and the widths keep the values they held before the call.
                If pinStart >= BinaryResources.GetDouble(8) Then


                    For i = BinaryResources.GetInt(1) To i0 Step BinaryResources.GetInt(0)
                        Dim soz As Double = PileAnalysisModule4.StressPointDistanceFromStart(i, Pz)
                        Pz.D_Shaft(i) = Return_ShaftGroutDiameterAtPoint(Pz, i, anchor, designSection, uSHAFT, ExtRC, Nothing) * designSection.ProjectInfo.Scale
                        Pz.D_FINS(i) = BinaryResources.GetDouble(8)
                        ' The span excludes its end. With a start of 2 and a fin length of 1.5,
                        ' pinEN is 3.5, and a point at exactly 3.5 takes the round-shaft widths.
                        If soz < pinStart Or Not soz < pinEN Then
                            Pz.xWidth(i) = Pz.D_Shaft(i)
                            Pz.yWidth(i) = Pz.D_Shaft(i)
                        Else
                            'Do into the parts

                            Pz.xWidth(i) = Pz.D_Shaft(i)
                            Pz.yWidth(i) = Pz.D_Shaft(i)
                            ' Passing D_Shaft as the base makes Deffinitner the shaft width plus
                            ' the fin value. Set_XYwidthsStressPointsNH differs here: it uses the
                            ' fin value alone.
                            Dim Deffinitner As Double = GetFinEffectiveDepthAtPosition(Finconfig, soz, anchor, designSection.ProjectInfo, Pz.D_Shaft(i), ShaftLength)
                            ' D_FINS is the fin-aware width from the same diameter routine, scaled
                            ' by Scale like D_Shaft.
                            Dim I_V As Double = Return_ShaftGroutDiameterAtPoint(Pz, i, anchor, designSection, uSHAFT, ExtRC, Finconfig)
                            Pz.D_FINS(i) = I_V * designSection.ProjectInfo.Scale
                            If Finconfig.NPLATES = BinaryResources.GetInt(3) Then
                                ' With GetInt(3) plates, Deffinitner scaled by GetDouble(11) is
                                ' added to D_Shaft and projected on the two axes with the fin
                                ' angle.
                                Dim MX_y = BinaryResources.GetDouble(11) * Deffinitner + Pz.D_Shaft(i)
                                Dim fy_x As Double = Math.Abs(MX_y * Math.Cos(ToRadians(anchor.MyFin.THETA_DEG)))
                                Dim fx_y As Double = Math.Abs(MX_y * Math.Sin(ToRadians(anchor.MyFin.THETA_DEG)))
                                Pz.xWidth(i) = Math.Max(Pz.xWidth(i), fy_x)
                                Pz.yWidth(i) = Math.Max(Pz.yWidth(i), fx_y)
                            Else
                                Dim Ostart As Double = ToRadians(anchor.MyFin.THETA_DEG)
                                Dim angleStep As Double = BinaryResources.GetDouble(397) / Finconfig.NPLATES
                                ' Other plate counts step from THETA_DEG by
                                ' GetDouble(397)/NPLATES. The min and max trackers start at 0, so
                                ' the extents include the centre.
                                Dim M_X As Double = 0.0
                                Dim M_Y As Double = 0.0
                                Dim M_XMin As Double
                                Dim M_XMax As Double
                                Dim M_YMin As Double
                                Dim M_YMax As Double
                                For ip = BinaryResources.GetInt(0) To Finconfig.NPLATES
                                    M_X = (BinaryResources.GetDouble(17)) * Deffinitner * Math.Cos(Ostart)
                                    M_Y = (BinaryResources.GetDouble(17)) * Deffinitner * Math.Sin(Ostart)
                                    M_XMin = Math.Min(M_X, M_XMin)
                                    M_XMax = Math.Max(M_X, M_XMax)
                                    M_YMin = Math.Min(M_Y, M_YMin)
                                    M_YMax = Math.Max(M_Y, M_YMax)
                                    Ostart += angleStep
                                Next
                                ' The widths only grow: a fin extent smaller than D_Shaft leaves
                                ' the round width in place.
                                Pz.xWidth(i) = Math.Max(Pz.xWidth(i), Math.Abs(M_XMax - M_XMin))
                                Pz.yWidth(i) = Math.Max(Pz.yWidth(i), Math.Abs(M_YMax - M_YMin))

                            End If
                        End If


                    Next

                End If


            End If

        End Sub

    End Class

    ' Concrete section types (SectionModule.ConcreteSection.Type) that Set_XYwidthsStressPointsNH
    ' sizes apart, as the calculator twin sizes them: 8 the octagon (its SQUARE), 4 the circle
    ' (its CIRCULAR) and 9 the steel member section (its BMS).
    Friend Class geo_LibCPP
        Friend Enum shapeTypes
            ArbitraryFromFile = 8
            RectangleHollow = 4
            HSectionExtruded = 9
        End Enum
    End Class

End Module
