Partial Module SummaryTableBuilder
    Partial Public Class DesignSection
        Public UpdateSuAtEveryStage As Boolean

#Region "Analysis results functions"
        ''' <summary>
        ''' Draws the enabled result plots for stage index i side by side, each plot starting at a
        ''' running horizontal offset. Each block finds the min and max of its quantity and turns
        ''' DrawR into a scale factor. It calls the pile's drawing routine and then moves the offset
        ''' by the plotted width. The TLayerToBeDrawn flags choose which blocks run, and their order
        ''' fixes the left-to-right order of the plots. Some blocks reuse the scale factor Fp0 set
        ''' by an earlier block.
        ''' </summary>
        Public Sub DrawLateralAnalysisResults(ByRef G As Graphics, ByRef i As Integer, ByRef o As MOD_PileClass.Pile, ByRef TLayerToBeDrawn() As Boolean,
                                              ByRef pr2 As GraphDrawing2.GraphSettings, ByRef ix As Integer, ByRef iy As Integer, ByRef DrawR As Double,
                                              ByRef DrawT0 As Double, ByRef Sw2 As MOD_HelicalPileResults.HelicalPileResults, ByRef DirInd As Integer)
            ' Fp0 carries a scale factor from one block to the next. DrawT is the running offset;
            ' as a Double it starts at 0, so the first plot drawn sits at the start of the strip.
            Dim Fp0 As Double, DrawT As Double
            ' pp0 is a fixed gap converted to drawing units by dividing by XScale. Most blocks add
            ' it so that neighbouring plots do not overlap.
            Dim pp0 As Double = BinaryResources.GetDouble(97) / pr2.XScale
            Dim i0 As Double, i1 As Double
            If TLayerToBeDrawn(0) Then
                'draw pile p(z) based on max reaction
                o.ReturnMaxMinHreact(i, i0, i1, Sw2.StressPoints(i))

                ' The scale maps the reaction range onto DrawR. For example, DrawR = 100 with a
                ' range of -20 to 30 gives Fp0 = -100 / 50 = -2. When the range equals the stored
                ' comparison value, a fixed factor is used instead of dividing by it.
                If i1 - i0 <> BinaryResources.GetDouble(8) Then
                    Fp0 = -DrawR / (i1 - i0)
                Else
                    Fp0 = BinaryResources.GetDouble(3)
                End If

                o.Draw_Pile_LateralSoilReactions(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, UnitConversions.GroundLayers(0).FillBrush, DrawT, DirInd)
                ' The shared plot state is filled with the same scale and offset used for the
                ' drawing, so later use of those plots lines up with the image.
                PileResultDrawing.SharedPlots.SetFromHreaction(i, o, pr2, Fp0, ix, iy, DrawT)
                ' With a negative Fp0, -|i0| * Fp0 is positive. With i0 = -20 and Fp0 = -2 the
                ' offset grows by 40 / XScale plus the gap.
                DrawT += -Math.Abs(i0) * Fp0 / pr2.XScale + pp0
            End If

            Dim Fwave As Double, maxPwave As Double, minPwave As Double 'wave loads
            ' Wave loads reuse the soil reaction scale when that plot is drawn, so both share one
            ' scale. Otherwise the scale is computed from the combined wave and flow pressure
            ' range.
            If TLayerToBeDrawn(BinaryResources.GetInt(263)) Then
                If TLayerToBeDrawn(0) Then
                    Fp0 *= BinaryResources.GetDouble(3)
                Else
                    ' The range covers both wave and flow pressures, depending on which of the two
                    ' flags are set. Unlike the other blocks, the scale here is positive.
                    LateralPileDrawing.DrawingSettings.SetMaxMinWaveAndFlowPressures(TLayerToBeDrawn(BinaryResources.GetInt(263)), TLayerToBeDrawn(BinaryResources.GetInt(306)), i, minPwave, maxPwave, Sw2, DirInd)
                    If maxPwave - minPwave <> BinaryResources.GetDouble(8) Then
                        Fp0 = DrawR / (maxPwave - minPwave)
                    Else
                        Fp0 = BinaryResources.GetDouble(9)
                    End If
                    ' When the soil reaction plot is drawn, i0 keeps the minimum reaction, and the
                    ' offset advance below is based on it rather than on the wave minimum.
                    i0 = minPwave
                End If

                o.Draw_Pile_LateralWaveLoads(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(263)).FillBrush, DrawT, DirInd)

                PileResultDrawing.SharedPlots.SetFromUwave(i, o, pr2, Fp0, ix, iy, DrawT)
                DrawT += -Math.Abs(i0) * Fp0 / pr2.XScale + pp0
            End If

            Dim maxPFl As Double, minPFl As Double 'flow loads
            ' Flow loads follow the same scale rules as wave loads. If both reaction and wave are
            ' drawn, Fp0 was already adjusted in the wave block and is used unchanged, so the
            ' adjustment is not applied twice.
            If TLayerToBeDrawn(BinaryResources.GetInt(306)) Then
                If TLayerToBeDrawn(0) Then
                    If Not TLayerToBeDrawn(BinaryResources.GetInt(263)) Then Fp0 *= BinaryResources.GetDouble(3)
                Else
                    ' The same combined wave and flow range is recomputed here, so the flow plot
                    ' gets the same scale as the wave plot when reactions are not drawn.
                    LateralPileDrawing.DrawingSettings.SetMaxMinWaveAndFlowPressures(TLayerToBeDrawn(BinaryResources.GetInt(263)), TLayerToBeDrawn(BinaryResources.GetInt(306)), i, minPFl, maxPFl, Sw2, DirInd)
                    If maxPFl - minPFl <> BinaryResources.GetDouble(8) Then
                        Fp0 = DrawR / (maxPFl - minPFl)
                    Else
                        Fp0 = BinaryResources.GetDouble(9)
                    End If
                    i0 = minPFl
                End If

                o.Draw_Pile_LateralFlowLoads(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(306)).FillBrush, DrawT, DirInd)
                PileResultDrawing.SharedPlots.SetFromUFlow(i, o, pr2, Fp0, ix, iy, DrawT)
                DrawT += -Math.Abs(i0) * Fp0 / pr2.XScale + pp0
            End If

            'Variable Water Level p(z) Check if water exists, if so draw it
            If TLayerToBeDrawn(BinaryResources.GetInt(17)) Then
                ' Pore pressures are drawn only when their maximum is above the stored threshold.
                ' This also avoids dividing by a zero or negative maximum. The direction argument
                ' is always 0 here.
                Dim maxU As Double = Array_FindMax(Sw2.StressPoints(i).U)
                If maxU > BinaryResources.GetDouble(8) Then
                    Fwave = DrawR / maxU
                    o.Draw_Pile_WatePressures(G, i, Sw2.StressPoints(i), pr2, Fwave, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(17)).FillBrush, DrawT, 0)
                    DrawT += -Math.Abs(maxU) * Fwave / pr2.XScale + pp0
                End If
            End If
            'bending moment p(z)
            Dim mMax As Double, mMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(19)) Then
                ' The X-X moment range is read first. For direction 1 it is overwritten by the Y-Y
                ' range. ForceRecalc is passed both here and to the pile cap drawing, so the cap
                ' moment appears only when that flag is set.
                o.ReturnMaxMinMomentXXbase(i, mMin, mMax, Sw2.StressPoints(i), UnitConversions.ForceRecalc)
                If DirInd = 1 Then o.ReturnMaxMinMomentYY(i, mMin, mMax, Sw2.StressPoints(i), UnitConversions.ForceRecalc)

                If mMax - mMin <> BinaryResources.GetDouble(8) Then
                    Fp0 = -DrawR / (mMax - mMin)
                Else
                    Fp0 = BinaryResources.GetDouble(3)
                End If

                ' When soil reactions are drawn, the moment plot is shifted right by the scaled
                ' width of mMax before drawing. No gap pp0 is added in this block.
                If TLayerToBeDrawn(0) Then DrawT += Math.Abs(mMax * Fp0 / pr2.XScale)

                o.Draw_Pile_Moments(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(19)).FillBrush, DrawT, DirInd)
                If UnitConversions.ForceRecalc Then o.Draw_PileCap_Moment(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, Brushes.Red, DrawT, DirInd)
                PileResultDrawing.SharedPlots.SetFromMoment(i, o, pr2, Fp0, ix, iy, DrawT)
                ' After drawing, the offset moves by the scaled minimum. With a negative Fp0, a
                ' negative mMin moves it further right.
                DrawT += mMin * Fp0 / pr2.XScale
            End If

            'shear force p(z)
            Dim vMax As Double, vMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(20)) Then
                ' Shear uses UseLiveUpdate both for reading the range and for deciding whether the
                ' cap shear is drawn in brown.
                o.ReturnMaxMinShear(i, vMin, vMax, Sw2.StressPoints(i), UnitConversions.UseLiveUpdate)

                If vMax - vMin <> BinaryResources.GetDouble(8) Then
                    Fp0 = -DrawR / (vMax - vMin)
                Else
                    Fp0 = BinaryResources.GetDouble(3)
                End If

                ' The shift is applied before drawing, so the plot's zero line sits |vMax| * |Fp0|
                ' / XScale past the previous plot plus the gap.
                DrawT += -Math.Abs(vMax) * Fp0 / pr2.XScale + pp0
                o.Draw_Pile_Shears(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(20)).FillBrush, DrawT, DirInd)
                If UnitConversions.UseLiveUpdate Then o.Draw_PileCap_Shear(G, i, Sw2.StressPoints(i), pr2, Fp0, ix, iy, Brushes.Brown, DrawT, DirInd)
                PileResultDrawing.SharedPlots.SetFromShear(i, o, pr2, Fp0, ix, iy, DrawT)
                DrawT += vMin * Fp0 / pr2.XScale
            End If

            'lateral displacement p(z)
            Dim dMax As Double, dMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(21)) Then

                ' Direction 2 reads only a maximum. dMin then keeps its default of 0, so the range
                ' runs from 0 to dMax. Any other direction value leaves both limits at 0, and the
                ' fixed factor is used.
                Select Case DirInd
                    Case 0
                        o.ReturnMaxMinDX(i, dMin, dMax, Sw2.StressPoints(i))
                    Case 1
                        o.ReturnMaxMinDy(i, dMin, dMax, Sw2.StressPoints(i))
                    Case 2
                        o.ReturnMaxDxMax(i, dMax, Sw2.StressPoints(i))
                End Select

                If dMax - dMin <> BinaryResources.GetDouble(8) Then
                    ' From here on the scale goes into Fwave, so Fp0 keeps the last force-type
                    ' scale.
                    Fwave = -DrawR / (dMax - dMin)
                Else
                    Fwave = BinaryResources.GetDouble(9)
                End If

                DrawT += -Math.Abs(dMax) * Fwave / pr2.XScale + pp0
                o.Draw_Pile_LateralDisplacements(G, i, Sw2.StressPoints(i), pr2, Fwave, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(21)).FillBrush, DrawT, DirInd)
                DrawT += dMin * Fwave / pr2.XScale
            End If

            'vertical displacement p(z)
            Dim zMax As Double, zMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(262)) Then
                ' Vertical displacement ignores the direction index when reading its range. DirInd
                ' is still passed to the drawing call.
                o.ReturnMaxMinDZ(i, zMin, zMax, Sw2.StressPoints(i))

                If zMax - zMin <> BinaryResources.GetDouble(8) Then
                    Fwave = -DrawR / (zMax - zMin)
                Else
                    Fwave = BinaryResources.GetDouble(9)
                End If

                DrawT += -Math.Abs(zMax) * Fwave / pr2.XScale + pp0
                o.Draw_Pile_VerticalDisplacement(G, i, Sw2.StressPoints(i), pr2, Fwave, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(262)).FillBrush, DrawT, DirInd)
                DrawT += zMin * Fwave / pr2.XScale
            End If

            'lateral rotation p(z)
            Dim rMax As Double, rMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(54)) Then

                ' As for displacements, direction 2 supplies only a maximum and leaves rMin at 0.
                Select Case DirInd
                    Case 0
                        o.ReturnMaxMinRX(i, rMin, rMax, Sw2.StressPoints(i))
                    Case 1
                        o.ReturnMaxMinRY(i, rMin, rMax, Sw2.StressPoints(i))
                    Case 2
                        o.ReturnMaxRotMax(i, rMax, Sw2.StressPoints(i))
                End Select

                ' Both limits are converted with DEG before the scale is computed. The scale and
                ' the offset advance therefore use the converted values.
                rMax = DEG(rMax)
                rMin = DEG(rMin)

                If rMax - rMin <> BinaryResources.GetDouble(8) Then
                    Fwave = -DrawR / (rMax - rMin)
                Else
                    Fwave = BinaryResources.GetDouble(9)
                End If

                DrawT += -Math.Abs(rMax) * Fwave / pr2.XScale + pp0
                o.Draw_Pile_LateralRotations(G, i, Sw2.StressPoints(i), pr2, Fwave, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(54)).FillBrush, DrawT, DirInd)
                DrawT += rMin * Fwave / pr2.XScale
            End If

            'axial load captcity p(z)
            Dim pMax As Double, pMin As Double
            If TLayerToBeDrawn(BinaryResources.GetInt(172)) Then
                ' The flag at resource index 82 is passed to both the range lookup and the drawing
                ' call, so the two agree on which axial distribution is used.
                o.ReturnMaxMinP(i, pMin, pMax, Sw2.StressPoints(i), TLayerToBeDrawn(BinaryResources.GetInt(82)))

                If pMax - pMin <> BinaryResources.GetDouble(8) Then
                    Fwave = -DrawR / (pMax - pMin)
                Else
                    Fwave = BinaryResources.GetDouble(9)
                End If

                ' This block does not advance the offset after drawing. Only the pre-shift and the
                ' gap are added.
                DrawT += -Math.Abs(pMax) * Fwave / pr2.XScale + pp0
                o.Draw_Pile_AxialLoadDistribution(G, i, Sw2.StressPoints(i), pr2, Fwave, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(172)).FillBrush, DrawT, TLayerToBeDrawn(BinaryResources.GetInt(82)))
            End If

            'side shear p(z) vs su/c
            Dim qxs0 As Double, qxs1 As Double
            ' Side shear and su/c share one scale and one offset, so the two curves overlay on a
            ' single plot.
            If TLayerToBeDrawn(BinaryResources.GetInt(259)) Or TLayerToBeDrawn(BinaryResources.GetInt(174)) Then

                'find minimum and maximum side shear and su/c
                If TLayerToBeDrawn(BinaryResources.GetInt(259)) Then
                    o.ReturnMaxMinSideShear(i, qxs0, qxs1, Sw2.StressPoints(i))
                End If

                Dim qsf As Double
                If TLayerToBeDrawn(BinaryResources.GetInt(174)) Then
                    ' q1 and q2 hold the side shear limits, or the default zeros when side shear
                    ' is off. The merged range therefore always includes zero when only su/c is
                    ' drawn.
                    Dim q1 As Double = qxs0, q2 As Double = qxs1
                    o.ReturnMaxMinSuOrC(i, qxs0, qxs1, Sw2.StressPoints(i))
                    qxs0 = Math.Min(qxs0, q1)
                    qxs1 = Math.Max(qxs1, q2)
                End If

                ' Only the upper limit is multiplied by the stored factor before the scale is
                ' taken.
                qxs1 *= BinaryResources.GetDouble(50)

                'calculate scale
                If qxs1 - qxs0 <> BinaryResources.GetDouble(8) Then
                    ' The scale is positive here. For example, qxs0 = 0, qxs1 = 50 and DrawR = 100
                    ' give qsf = 2.
                    qsf = DrawR / (qxs1 - qxs0)
                Else
                    qsf = BinaryResources.GetDouble(9)
                End If

                DrawT += pp0

                'draw side shear vs su/c graph
                If TLayerToBeDrawn(BinaryResources.GetInt(174)) Then
                    o.Draw_Pile_SuOrC(G, i, Sw2.StressPoints(i), pr2, qsf, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(174)).FillBrush, DrawT)
                End If
                If TLayerToBeDrawn(BinaryResources.GetInt(259)) Then
                    o.Draw_Pile_SideShear(G, i, Sw2.StressPoints(i), pr2, qsf, ix, iy, UnitConversions.GroundLayers(BinaryResources.GetInt(259)).FillBrush, DrawT)
                    PileResultDrawing.SharedPlots.SetFromSideShear(i, o, pr2, qsf, ix, iy, DrawT)
                End If
                ' The advance uses the full merged range, so the next plot starts past both
                ' curves.
                DrawT += Math.Abs(qxs1 - qxs0) * qsf / pr2.XScale
            End If
        End Sub
        ''' <summary>
        ''' Builds a boring for position x and stage TipNo. Outside custom line mode it copies the
        ''' reference boring at BoringIndex, and with rotateOut it shifts that copy to the ground
        ''' surface at x. In custom line mode the first surface line generates an equivalent boring
        ''' instead. Soil zones are applied last, when any exist, so they override layers from
        ''' either source.
        ''' </summary>
        Public Function BoringAtX(ByRef x As Double, ByRef TipNo As Integer, ByRef Lines As List(Of EarthPressure.SoilLayer2), ByRef RefBorings As List(Of BoringHelpers.Boring), ByRef withinUserZone As CountryLookup.ProjectModel, Optional rotateOut As Boolean = False) As BoringHelpers.Boring
            ' A new boring is created first, so the reference boring is copied into it and never
            ' changed itself.
            BoringAtX = New BoringHelpers.Boring(False, False)
            If UseCustomLineMode = False Then
                If rotateOut = False Then
                    'get boring
                    RefBorings(BoringIndex).CopyTo(BoringAtX, False, False)
                Else
                    'rotate out
                    RefBorings(BoringIndex).CopyTo(BoringAtX, False, False)
                    'adjust elevations
                    BoringAtX.AdjustBoringForSurfaceElevation(SurfaceCalculations.Y_SurfaceGeneral(TipNo, x, Me, withinUserZone))
                End If
            Else
                ' Lines are passed through so that the extra stratigraphy lines shape the
                ' generated boring.
                SurfaceLines(0).GenerateEquivalentBoringAtX(TipNo, x, Me, BoringAtX, Lines, withinUserZone)
            End If

            'adjust for zones
            If SoilZones.Count > 0 Then SoilModel.SoilZone.AdjustBoringForZones(BoringAtX, TipNo, x, Lines, SoilZones)
        End Function

        ''' <summary>
        ''' Copies the project boring at BoringIndex and cuts it at the surface Y0 for stage TipNo,
        ''' ignoring walls. Custom line mode generates a boring from the first surface line instead.
        ''' </summary>
        Public Function BoringAtX(ByRef x As Double, ByRef TipNo As Integer, ByRef Lines As List(Of EarthPressure.SoilLayer2)) As BoringHelpers.Boring
            BoringAtX = New BoringHelpers.Boring(False, False)
            If UseCustomLineMode = False Then
                CountryLookup.Project3D.Borings(BoringIndex).CopyTo(BoringAtX, False, False)
                Dim Y0 As Double = Y_SurfaceNoWalls(TipNo, x, Stages(TipNo))
                ' With one layer, or when Y0 lies above the top of layer 2, only the entries at
                ' indices 0 and 1 move to Y0. All layers are kept, so the first layer gains or
                ' loses thickness.
                If BoringAtX.Nlayers = 1 Then
                    BoringAtX.Layers(1).EL = Y0
                    BoringAtX.Layers(0).EL = Y0
                    Return BoringAtX
                ElseIf Y0 > BoringAtX.Layers(2).EL Then
                    BoringAtX.Layers(1).EL = Y0
                    BoringAtX.Layers(0).EL = Y0
                    Return BoringAtX
                End If
                ' The walk goes from the last layer upward and stops at the first layer whose EL
                ' is at or above Y0. That layer's EL becomes Y0, and every layer between it and
                ' index 0 is removed. If no layer matches, the copy is returned unchanged.
                For i As Integer = BoringAtX.Nlayers To 2 Step -1
                    If Y0 <= BoringAtX.EL(i) Then
                        BoringAtX.Layers(i).EL = Y0
                        BoringAtX.Layers(0).EL = Y0
                        ' Removing from the highest index down keeps the lower indices valid while
                        ' the list shrinks.
                        For ii As Integer = i - 1 To 1 Step -1
                            BoringAtX.Layers.RemoveAt(ii)
                        Next
                        Return BoringAtX
                    End If
                Next
            Else
                SurfaceLines(0).GenerateEquivalentBoringAtX(TipNo, x, Me, BoringAtX, Lines, CountryLookup.Project3D)
            End If

            Return BoringAtX
        End Function

        ''' <summary>
        ''' True as soon as any pile carries a horizontal X or Y load at any stage, or any stage asks for
        ''' lateral analysis type 1. A run-time error returns what was found so far.
        ''' </summary>
        Public Function LateralAnalysisToBePerformed() As Boolean
            On Error GoTo L1
            For Each MyP As MOD_PileClass.Pile In Anchors3
                For i As Integer = 0 To MyP.MyLoads.HorizontalXPrimary.GetUpperBound(0)
                    ' The secondary X array is read using the primary array's bounds. If it is
                    ' shorter, the error jumps to L1 and the stage check below is skipped.
                    If MyP.MyLoads.HorizontalXSecondary(i) <> 0 Or MyP.MyLoads.HorizontalXPrimary(i) <> 0 Then Return True
                Next
                For i As Integer = 0 To MyP.MyLoads.HorizontalYPrimary.GetUpperBound(0)
                    If MyP.MyLoads.HorizontalYSecondary(i) <> 0 Or MyP.MyLoads.HorizontalYPrimary(i) <> 0 Then Return True
                Next
            Next
            ' This is reached only when no pile has a nonzero horizontal load.
            For Each MyST As StageListHelpers.StageSettings In Stages()
                If MyST.GeneralInfo.LateralAssume.AnalysisType = 1 Then Return True
            Next
L1:
            Return False
        End Function

        ''' <summary>
        ''' Checks only the X-direction loads at stage MyN (the last load entry past the end). Any error
        ''' returns False.
        ''' </summary>
        Public Function LateralAnalysisToBePerformed(ByRef MyN As Integer) As Boolean
            On Error GoTo L1
            For Each MyP As MOD_PileClass.Pile In Anchors3
                ' Clamping to the last load entry means a stage past the end reuses it. For
                ' example, an upper bound of 3 with MyN = 5 checks entry 3.
                Dim N As Integer = Math.Min(MyP.MyLoads.HorizontalXPrimary.GetUpperBound(0), MyN)
                If MyP.MyLoads.HorizontalXSecondary(N) <> 0 Or MyP.MyLoads.HorizontalXPrimary(N) <> 0 Then Return True
            Next
L1:
            Return False
        End Function

        ''' <summary>
        ''' Returns True as soon as any section needs lateral analysis. An empty array gives False.
        ''' </summary>
        Public Function LateralAnalysisToBePerformed(ByRef Classes() As DesignSection) As Boolean
            For i As Integer = 0 To Classes.GetUpperBound(0)
                If Classes(i).LateralAnalysisToBePerformed Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Overwrites both helical safety factors on every stage of this section, whatever value
        ''' each stage had before.
        ''' </summary>
        Public Sub ApplySameFShelicalToAllStages(ByRef FS1 As Double, ByRef FS2 As Double)
            For s As Integer = 0 To Stages.Count - 1
                Stages(s).GeneralInfo.FS_HelicalShaft = FS1
                Stages(s).GeneralInfo.FS_HelicalBearing = FS2
            Next
        End Sub

        Public Sub ApplySameFShelicalToAllStages(ByRef FS1 As Double, ByRef FS2 As Double, ByRef Classes() As DesignSection)
            For i As Integer = 0 To Classes.GetUpperBound(0)
                Classes(i).ApplySameFShelicalToAllStages(FS1, FS2)
            Next
        End Sub

        ''' <summary>
        ''' The same section index is written to every pile. A section with no pile list is skipped
        ''' rather than raising an error.
        ''' </summary>
        Public Sub ApplySamePileSectionToAll(ByRef GtypeIndex As Integer)
            If Anchors3 IsNot Nothing Then
                For i As Integer = 0 To Anchors3.Count - 1
                    Anchors3(i).MyPile.Index = GtypeIndex
                Next
            End If
        End Sub

        Public Sub ApplySamePileSectionToAll(ByRef GtypeIndex As Integer, ByRef Classes() As DesignSection)
            For i As Integer = 0 To Classes.GetUpperBound(0)
                Classes(i).ApplySamePileSectionToAll(GtypeIndex)
            Next
        End Sub

        ''' <summary>
        ''' Sets the depth-analysis switch on every stage of every given section.
        ''' </summary>
        Public Sub ApplyOptimizeDepthToAll(ByRef optimizeZ As Boolean, ByRef Classes() As DesignSection)
            For i As Integer = 0 To Classes.GetUpperBound(0)
                For s As Integer = 0 To Classes(i).Stages.Count - 1
                    Classes(i).Stages(s).GeneralInfo.PerformDepthAnalysis = optimizeZ
                Next
            Next
        End Sub

        ''' <summary>
        ''' The result starts as True and becomes False at the first stage whose settings differ
        ''' from the first pile's recommended methods. A section with no stages gives True. Anchors3
        ''' must hold at least one pile.
        ''' </summary>
        Public Function NHsettingsAreSuggested() As Boolean
            NHsettingsAreSuggested = True
            For s As Integer = 0 To Stages.Count - 1
                If Not Anchors3(0).MyPile.RecommendedNHmethodsAreSame(Stages(s).GeneralInfo) Then Return False
            Next
        End Function

        ''' <summary>
        ''' Only the first pile's recommendations are written into each stage's general settings.
        ''' </summary>
        Public Sub ApplyAxialGeoSuggestedSettings()
            For s As Integer = 0 To Stages.Count - 1
                Anchors3(0).MyPile.ApplyRecommendedNHmethods(Stages(s).GeneralInfo)
            Next
        End Sub

        ''' <summary>
        ''' True when any stage uses the bearing formulation equal to the stored code. With no match
        ''' the function ends without assignment and returns False.
        ''' </summary>
        Public Function UsesUserDefinedBearing() As Boolean
            For s As Integer = 0 To Stages.Count - 1
                If Stages(s).GeneralInfo.BearingCapacityFormulation = BinaryResources.GetInt(17) Then Return True
            Next
        End Function

        ''' <summary>
        ''' True when any section uses that formulation. Otherwise it falls through to the default
        ''' False.
        ''' </summary>
        Public Function UsesUserDefinedBearing(ByRef Classes() As DesignSection) As Boolean
            For i As Integer = 0 To Classes.GetUpperBound(0)
                If Classes(i).UsesUserDefinedBearing Then Return True
            Next
        End Function

        ''' <summary>
        ''' Returns the cohesion or undrained strength at depth Y for stage i, divided by a code
        ''' factor on some paths. When the analysis is drained, the layer's cohesion is returned
        ''' unchanged.
        ''' </summary>
        Public Function SoilSuAt_XYZ(ByVal i As Integer, ByVal x As Double, ByVal Y As Double, ByRef Sm As StageListHelpers.StageSettings, ByRef R1 As BoringHelpers.Boring,
                                     ByRef StratExtraLines As List(Of EarthPressure.SoilLayer2), ByRef mSS As SoilCodeDefaults.SoilCodeSet, ByRef ATLITER As Boolean, ByRef ATPITER As Boolean,
                                     ByRef Lc As EarthPressure.SoilLayer2, ByRef c As DesignSection) As Double
            Dim IpressureIndex As Integer
            Dim wl As Double, u As Double
            Dim surf As Double
            Dim pMsu As Double, suf As Double, svef As Double
            Dim f As Double
            Dim cL As Double = Lc.Cohesion

            If Sm.UndrainedAnalysis Then
                Dim sveInd As Integer = 0
                ' Vertical effective stress is taken from stage 0 unless UpdateSuAtEveryStage is
                ' set, in which case the current stage is used.
                If c.UpdateSuAtEveryStage Then sveInd = i
                surf = SurfaceCalculations.Y_SurfaceGeneral(i, x, c)
                ' Above the surface no stress is computed. cL then stays at the layer cohesion
                ' before any factor is applied.
                If Y <= surf Then
                    'calculate the water level
                    wl = FlowBoundaryHelpers.Water_EL(i, x, c, IpressureIndex)
                    'calculate pore pressure
                    If Y < wl Then
                        ' Pore pressure is computed only below the water level. Otherwise u keeps
                        ' its default of 0.
                        u = FlowBoundaryHelpers.Water_UatXYZ(i, c, x, Y, Y, c.ProjectInfo)
                    End If
                    pMsu = SurfaceCalculations.SVE(sveInd, x, Y, wl, u, R1, True, c.ProjectInfo.UnitSystem, StratExtraLines, c, False, c.UseCustomLineMode, mSS, False, CountryLookup.Project3D)

                    If Lc.SoilType = 1 Then
                        Select Case Sm.UndrainedAnalysis
                            Case 0
                                cL = Lc.Cohesion
                            Case 1
                                ' Strength grows linearly with effective stress and is held
                                ' between the stored floor and UndrainedShearStrength. For
                                ' example, SuStart 20, slope 0.25, pMsu 100 and Offset 1 give 45,
                                ' which a cap of 40 cuts to 40.
                                cL = Lc.SuStart + Lc.fClaySVEslope * pMsu / c.ProjectInfo.Offset
                                cL = Math.Min(cL, Lc.UndrainedShearStrength)
                                cL = Math.Max(cL, BinaryResources.GetDouble(8))
                            Case 2
                                If Lc.IsUndrained Then
                                    cL = Lc.SuStart + Lc.fClaySVEslope * pMsu / c.ProjectInfo.Offset
                                    cL = Math.Min(cL, Lc.UndrainedShearStrength)
                                    cL = Math.Max(cL, BinaryResources.GetDouble(8))
                                End If
                        End Select
                    End If
                End If

                'apply FS
                If Sm.UseMultipleCodes OrElse ATPITER = False Then
                    ' A single code factor from the soil code table is applied only when the layer
                    ' takes part in variation, a code is in use, and multiple codes are off. Other
                    ' cases under this test jump to the multiple-code path.
                    If Lc.UseInVariation And Sm.SoilCode_Use And Sm.UseMultipleCodes = False Then
                        suf = SoilCodeDefaults.Columns(Sm.SoilCode_Index).Cases(Sm.SoilCode_Case).F_Su
                    Else
                        GoTo SVEnoLT
                    End If
                End If

                ' The factor starts at the stored default. It changes only for soil type 1 under
                ' the chosen undrained mode.
                f = BinaryResources.GetDouble(9)
                If Lc.SoilType = 1 Then
                    Select Case Sm.UndrainedAnalysis
                        Case 0
                            f = svef
                        Case 1
                            f = suf
                        Case 2
                            If Lc.IsUndrained Then f = suf
                    End Select
                End If
                cL /= f
                Return cL
SVEnoLT:
                ' With multiple codes the first case of the supplied code set gives the factor.
                ' Layers not in variation return cL without any division.
                If Lc.UseInVariation And Sm.UseMultipleCodes Then
                    f = BinaryResources.GetDouble(9)
                    suf = mSS.Cases(0).F_Su
                    If Lc.SoilType = 1 Then
                        Select Case Sm.UndrainedAnalysis
                            Case 0
                                f = svef
                            Case 1
                                f = suf
                            Case 2
                                If Lc.IsUndrained Then f = suf
                        End Select
                    Else
                        f = svef
                    End If
                    cL /= f
                End If
            End If
            Return cL
        End Function

        Function PileCapWizard(ByRef gshape As Integer, ByRef gr As Double, ByRef Bg As Double, ByRef Tg As Double, ByRef zpc As Double, ByRef nx As Integer, ByRef ny As Integer,
                                        ByRef g1 As Double, ByRef g2 As Double, ByRef g3 As Double, ByRef g4 As Double,
                                        ByRef runp As Boolean, ByRef frp As Double,
                                        ByRef initsection As Integer, ByRef initSecIndex As Integer, ByRef GType As Integer, ByVal hp As Boolean) As FootingModule.Footing
            ' The section factor depends on the unit system and is passed only to the circular cap
            ' generator.
            Dim section As Double = BinaryResources.GetDouble(83)
            If ProjectInfo.UnitSystem > 0 Then section = BinaryResources.GetDouble(17)
            Dim CapPile As New MOD_PileClass.Pile 'create a pile
            ' The cap uses a copy of the first pile, so changing its section does not change
            ' Anchors3.
            Anchors3(0).Copy(CapPile, True, True)
            ' When runp is False, initsection picks the pile type. Type 1 only takes the section
            ' index. Types 0 and 2 are cut to a single segment of length frp with section GType,
            ' and the fixed and free lengths are reset.
            If runp = False Then
                Select Case initsection
                    Case 1
                        CapPile.MyPile.Index = initSecIndex
                        CapPile.MyPile.GeneralType = 1
                    Case 0
                        CapPile.MyPile.GeneralType = 0
                        CapPile.MyPile.Index = GType
                        If CapPile.MyPile.Li.Count > 0 Then
                            ' Segments are removed from the end down to index 1, so exactly the
                            ' first segment remains.
                            For s As Integer = CapPile.MyPile.Li.Count - 1 To 1 Step -1
                                CapPile.MyPile.Li.RemoveAt(s)
                            Next
                        End If
                        CapPile.MyPile.Li(0).UpperBound = frp
                        CapPile.MyPile.Li(0).NonHelicalIndex = GType
                        CapPile.MyPile.Lfix = frp - BinaryResources.GetDouble(9)
                        CapPile.MyPile.Lfree = BinaryResources.GetDouble(9)
                    Case 2
                        CapPile.MyPile.GeneralType = 2
                        CapPile.MyPile.Index = GType
                        If CapPile.MyPile.Li.Count > 0 Then
                            For s As Integer = CapPile.MyPile.Li.Count - 1 To 1 Step -1
                                CapPile.MyPile.Li.RemoveAt(s)
                            Next
                        End If
                        CapPile.MyPile.Li(0).UpperBound = frp
                        CapPile.MyPile.Li(0).NonHelicalIndex = GType
                        CapPile.MyPile.Lfix = frp - BinaryResources.GetDouble(9)
                        CapPile.MyPile.Lfree = BinaryResources.GetDouble(9)

                End Select
            End If

            Dim oPileCap As FootingModule.Footing = Nothing
            ' gshape must be 0, 1 or 2 so that a cap is created. The cap's Shape code differs from
            ' gshape: rectangular is stored as 1 and circular as 0.
            Select Case gshape
                Case 0 'rectangular pile cap
                    ' Without hp, the rectangle uses the given width and thickness. With hp, it is
                    ' sized from pile diameters using g2 as a spacing multiple.
                    If Not hp Then
                        oPileCap = GenRectPileCapFixedDimensions(nx, ny, Bg, Tg, CapPile.MyPile)
                    Else
                        oPileCap = GenRectPileCapIfNotExists(nx, ny, g2, CapPile.MyPile)
                    End If
                    oPileCap.Shape = 1
                Case 1
                    'circular pile cap
                    Dim xdim As Double = BinaryResources.GetDouble(Code11) * gr
                    oPileCap = GenPileCapCircular(xdim, g2, section, CapPile.MyPile, g3, g4)
                    oPileCap.Shape = 0
                Case 2
                    'Triangular pile cap
                    oPileCap = GenPileCapTriangular(Bg, Tg, g1, CapPile.MyPile, g3, g4)
                    oPileCap.Shape = 2

            End Select
            ' Plate positions are generated for helical piles in the cap before the cap is placed.
            For Each p As FootingModule.FootingPile In oPileCap.Piles
                If p.Element.IsHelical Then
                    p.Element.MyPile.GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)
                End If
            Next
            ' The base elevation must be set before ResetPileXYZ so that pile coordinates follow
            ' the new elevation.
            oPileCap.BaseElevation = zpc
            oPileCap.ResetPileXYZ(CountryLookup.Project3D)

            Return oPileCap
        End Function

        Public Sub AddPileCapIfNotExists(ByRef ix As Integer, ByRef iy As Integer)
            ' A default 3 by 3 cap is added only when the section has no footings, so existing
            ' caps are never replaced.
            If Footings.Count <= 0 Then
                Dim pc = GenRectPileCapIfNotExists(3, 3, BinaryResources.GetDouble(43), Anchors3(0).MyPile)
                Footings.Add(pc)
            End If
        End Sub
        ''' <summary>
        ''' Sizes a RowNo by ColNo pile cap from the pile geometry. Spacing is a multiple of the
        ''' largest of shaft and plate diameters. Plan size, edge allowance and thickness are
        ''' rounded from those values. Every stage, including index GetNumberOfStages, is marked
        ''' active.
        ''' </summary>
        Public Function GenRectPileCapIfNotExists(ByRef RowNo As Integer, ByRef ColNo As Integer, ByVal spacing As Double, ByRef oPile As MOD_Helical.Helical_Pile) As FootingModule.Footing
            Dim p1 = New FootingModule.Footing(False)
            Dim Db As Double
            Dim hst As Double, hs As Double, Bg As Double, h1 As Double
            p1.RedimStages(GetNumberOfStages, False)
            p1.Shape = 0
            If oPile.IsHelical Then
                ' Db is the shaft diameter scaled by Span, taken from the helical table or from
                ' the first segment's non-helical section.
                Db = ModMain.HelicalAnchors(oPile.Index).Dp * ProjectInfo.Span
            Else
                Dim tmp = CountryLookup.NonHelicalSections(oPile.Li(0).NonHelicalIndex).Dp(0, oPile.Li(0).PreviousSection, False)
                Db = tmp * ProjectInfo.Span
            End If
            hst = Db
            If oPile.IsHelical Then
                ' hst becomes the largest of Db and every plate diameter. For example, Db 0.3 with
                ' plates of 0.4 and 0.6 gives 0.6.
                For i As Integer = 0 To CountryLookup.HelicalAnchors(oPile.Index).MyPlates.GetUpperBound(0)
                    hst = Math.Max(hst, CountryLookup.HelicalAnchors(oPile.Index).MyPlates(i).Dh * ProjectInfo.Span)
                Next
            End If
            ' Spacing is a multiple of that diameter rounded to three decimals. With spacing 3 and
            ' hst 0.6, hs is 1.8 in both directions.
            hs = Math.Round(spacing * hst, 3)
            Bg = hs
            Dim pileCapHeight = Anchors3(0).MyPile.GetLength
            p1.GenerateRectPileCap(RowNo, ColNo, hs, Bg, pileCapHeight, oPile)
            h1 = BinaryResources.GetDouble(43)
            If ProjectInfo.UnitSystem > 0 Then h1 = BinaryResources.GetDouble(9)
            ' The edge allowance is the smaller of a unit-dependent value and a rounded multiple
            ' of Db, plus one diameter.
            h1 = Math.Min(h1, Math.Round(BinaryResources.GetDouble(Code11) * Db, 1))
            h1 = h1 + Db
            p1.Shape = 1
            ' Width is the spacing rounded to one decimal times the gaps between rows, plus the
            ' allowance. For example, 3 rows at 1.8 give 3.6 + h1.
            p1.BaseWidthX = Math.Round((RowNo - 1) * Math.Round(hs, 1) + h1, 2)
            p1.BaseWidthY = Math.Round((ColNo - 1) * Math.Round(Bg, 1) + h1, 2)
            p1.Thickness = BinaryResources.GetDouble(9)
            Dim min_T = BinaryResources.GetDouble(43)
            If ProjectInfo.UnitSystem > 0 Then min_T = BinaryResources.GetDouble(247)
            ' Thickness is a rounded multiple of Db, but never below the unit-dependent minimum.
            p1.Thickness = Math.Max(Math.Round(Db * BinaryResources.GetDouble(83), 0), min_T)
            ' The loop runs to GetNumberOfStages inclusive, so IsActive must hold one more entry
            ' than the stage count.
            For i As Integer = 0 To GetNumberOfStages()
                p1.IsActive(i) = True
            Next
            Return p1

        End Function
#End Region

    End Class
End Module
