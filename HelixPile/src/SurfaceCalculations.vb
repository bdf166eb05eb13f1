' Computes vertical soil stress at a point below the ground surface from a layered boring. Unit
' weights are summed from the surface down to the point, with dry weights above the water
' elevation. A subtracted term (the Water_UatXYZ value in SVE_QUICK) is taken off, and the result
' is scaled by the project's Gap. The SVE overloads only choose the boring (given, regenerated at
' x1, or copied and zone-adjusted) and the stage and wall. They then call an SVE_BASE core, which
' differs in how the surface is found and whether RT_Wall section weight is added. Arguments pass
' by position, so SVE's x2 becomes SVE_BASE's point elevation y and SVE's x (or x0) its water
' elevation x2.
Partial Module SurfaceCalculations
    ' Unit weight of water handed to the 3D surcharge stress at a point (WallStressCalculator.19);
    ' no file sets it: stays 0.
    Public gamma_w As Double
    '
    ' ── Vertical stress (SVE) ─────────────────────────────────────────────
    '

    ' Difference of vertical stress due to a stone column
    '--------------------------------------------------------------------------------------------
    Public Function SVE_DifferenceDueToStoneColumn(ByRef it As Integer, ByRef MyBoring As BoringHelpers.Boring,
                                         ByRef x As Double, ByRef Yact As Double,
                                         ByRef MyStoneColumn As StoneColumnCalculator.StoneColumn, ByRef Y As Double,
                                         ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef theProject As ProjectInfoHelper.ProjectInfo2) As Double


        ' Extra vertical stress from a stone column above point Y. The column span, from CenterY
        ' down to CenterY−Length, is cut into slices at layer tops and at Yact. Each slice adds
        ' thickness × (AdjustProperty(layer weight, column weight, effect ratio) − layer weight).
        ' The sum is scaled by theProject.Gap.
        Dim Y1 As Double, lstY As New List(Of Double), lst_PId As New List(Of Integer)
        Dim it2 As Integer, N1 As Integer, i As Integer, ip As Integer
        Dim Yi1 As Double, L1 As Double, SVE1 As Double
        Dim PR1 As EarthPressure.SoilLayer2, Li As Double

        ' Zero when the point is at or above x, at or above the column top, or when the column
        ' bottom is at or above x, so no column length lies above the point.
        If Y >= x Then Return 0
        If Y >= MyStoneColumn.CenterY Then Return 0 'no difference
        If MyStoneColumn.CenterY - MyStoneColumn.Length >= x Then Return 0


        ' Layer indices of the span's top (column top capped at x) and bottom (column bottom
        ' capped at x); every layer between them is visited.
        Y1 = Math.Min(MyStoneColumn.CenterY, x)
        it2 = SurfaceLineModule.LayerIndexAtEL(MyBoring, Y1)
        Y1 = Math.Min(MyStoneColumn.CenterY - MyStoneColumn.Length, x)
        N1 = SurfaceLineModule.LayerIndexAtEL(MyBoring, Y1)
        Yi1 = MyStoneColumn.CenterY - MyStoneColumn.Length

        For i = it2 To N1
            ' Each layer top is capped at the column top, so layers starting higher all yield
            ' CenterY, and Contains keeps it once. Levels below the point Y or at or below the
            ' column bottom are dropped, and each kept level stores its layer's soil index.
            Dim iy = Math.Min(MyBoring.Layers(i).EL, MyStoneColumn.CenterY)

            If iy >= Y And iy > Yi1 AndAlso Not lstY.Contains(iy) Then
                lstY.Add(iy)
                lst_PId.Add(MyBoring.Layers(i).SoilTypeIndex)
            End If

        Next
        ' The lowest level is the column bottom or the point, whichever is higher, with the soil
        ' of layer N1. Example: column top 10, length 6, Y=5, span covering layers with tops 12
        ' and 7: levels 10, 7, 5.
        If Not lstY.Contains(Math.Max(Yi1, Y)) Then
            lstY.Add(Math.Max(Yi1, Y))
            lst_PId.Add(MyBoring.Layers(N1).SoilTypeIndex)
        End If

        ' Fewer than two levels leaves no slice to integrate.
        If lstY.Count <= 1 Then Return 0

        ' Yact strictly inside the span and not already a level is inserted as an extra boundary
        ' with the soil of the slice above, so no slice straddles it. The list is descending, and
        ' the search walks pairs from the bottom up.
        If Yact < lstY(0) AndAlso Yact > lstY(lstY.Count - 1) And Yact < lstY(0) AndAlso Not lstY.Contains(Yact) Then
            For i = lstY.Count - 2 To 0 Step -1
                If Yact < lstY(i) And Yact > lstY(i + 1) Then
                    lstY.Insert(i + 1, Yact)
                    lst_PId.Insert(i + 1, lst_PId(i))
                    Exit For
                End If
            Next
        End If

        SVE1 = 0.0#

        'Calculate WaterDifference
        ip = MyStoneColumn.Zone.GetSoilIndexAtStage(it, BinaryResources.GetDouble(9))
        ' A negative soil index from the column zone means no column material at this stage, so
        ' the difference is 0.
        If ip < 0 Then Return 0
        PR1 = MyProfiles(ip)
        Dim StoneColumnEffect = MyStoneColumn.ReturnEffectRatio
        L1 = 0.0#
        For i = 0 To lstY.Count - 2
            L1 = lstY(i) - lstY(i + 1)

            Dim gt1 As Double
            Dim gd1 As Double

            ' Slices whose top is above Yact use dry weights, the others total weights, for both
            ' layer and column soil. Example: with Yact 8, slice 10→7 was split earlier, so 10→8
            ' is dry and 8→7 total.
            If lstY(i) > Yact Then
                gt1 = MyProfiles(lst_PId(i)).UnitWeightDry
                gd1 = PR1.UnitWeightDry
            Else
                gt1 = MyProfiles(lst_PId(i)).UnitWeightTotal
                gd1 = PR1.UnitWeightTotal
            End If

            Li = EarthPressure.SoilLayer2.AdjustProperty(gt1, gd1, StoneColumnEffect)
            SVE1 += L1 * (Li - gt1)
        Next

        ' Example: a 3 m slice with Li−gt1 = 2 and a 2 m slice with 1 give SVE1 = 8, then
        ' multiplied by Gap.
        Return SVE1 * theProject.Gap

    End Function
    '----------------------------------------------------------------------------------------------------  
    ' Profile-only
    Public Function SVE(it As Integer, x1 As Double, x2 As Double, x As Double, y As Double,
                        ByRef MyWall As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef bReturnHydrostatic As Boolean, ByRef bDoNotUseLastAvailableSoil As Boolean,
                        ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef bReturnSurcharge As Boolean) As Double
        ' Profile-only entry: SVE_BASE reads the surface from the stage polyline through
        ' Y_SurfaceNoWalls. With bDoNotUseLastAvailableSoil, a boring is generated at x1 from the
        ' first surface line using CountryLookup.Project3D. By position, bIsFreeOfWalls fills
        ' SVE_BASE's bReturnHydrostatic slot and bReturnHydrostatic fills its bReturnSurcharge
        ' slot.
        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, CountryLookup.Project3D)
            Return SVE_BASE(it, x1, x2, x, y, MyWall, Temp, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic)
        Else
            Return SVE_BASE(it, x1, x2, x, y, MyWall, MyBoring, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic)
        End If


    End Function

    Public Function SVE(it As Integer, x1 As Double, x2 As Double, x As Double, y As Double,
                        ByRef MyWall As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef bDoNotUseLastAvailableSoil As Boolean, ByRef elx As SoilCodeDefaults.SoilCodeSet,
                        ByRef bReturnHydrostatic As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double

        ' Same as above, but the boring is generated with the supplied ElementsX model and the
        ' surcharge slot always gets False.
        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, ElementsX)
            Return SVE_BASE(it, x1, x2, x, y, MyWall, Temp, bIsFreeOfWalls, bCase1, MyProfiles, designSection, False)
        Else
            Return SVE_BASE(it, x1, x2, x, y, MyWall, MyBoring, bIsFreeOfWalls, bCase1, MyProfiles, designSection, False)
        End If


    End Function

    'PROFILE ONLY
    Public Function SVE(it As Integer, x1 As Double, x2 As Double, x As Double, y As Double,
                        ByRef MyBoring As BoringHelpers.Boring, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef bReturnHydrostatic As Boolean, ByRef bDoNotUseLastAvailableSoil As Boolean, ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef bReturnSurcharge As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double


        ' Uses the section's own designSection.Stages(it) as the stage, and any exception from
        ' SVE_BASE yields 0.
        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, ElementsX)
            Try
                Return SVE_BASE(it, x1, x2, x, y, designSection.Stages(it), Temp, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic)
            Catch ex As Exception
                Return 0
            End Try
        Else
            Try
                Return SVE_BASE(it, x1, x2, x, y, designSection.Stages(it), MyBoring, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic)
            Catch ex As Exception
                Return 0
            End Try
        End If

    End Function

    '
    ' ── Core SVE algorithm ──────────────────────────
    '

    Public Function SVE_BASE(ByVal it As Integer, ByVal x As Double, ByVal y As Double, ByVal x2 As Double, ByVal du As Double,
                              ByRef MyWall As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, bReturnHydrostatic As Boolean, bCase1 As Integer,
                              ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                              ByRef bReturnSurcharge As Boolean) As Double


        ' Core: x is the horizontal position for the surface, y the point elevation, x2 the water
        ' elevation, du a value subtracted after scaling. Result = (total-weight overburden from
        ' surface to y, minus (total − dry) for the part above x2) × Gap − du, plus optional
        ' hydrostatic and surcharge terms. Layers are 1-based, and EL(i) − EL(i+1) is treated as
        ' layer i's thickness, so tops descend with i.
        Dim i As Integer, l As Double
        Dim Nlayers As Integer, it2 As Integer, itx As Integer
        Dim it1a As Integer, DL As Double, Yp As Double
        Dim itD As Integer
        Dim Gamav_Ds As Double, UR As Double
        Dim Yp1 As Double
        Dim mD0z As Double

        Gamav_Ds = 10.0#
        Gamav_Ds = designSection.ProjectInfo.Gap

        Nlayers = MyBoring.Nlayers 'ablayers

        ' The surface here is the stage's LeftSurface polyline only, so walls do not affect this
        ' core.
        mD0z = Y_SurfaceNoWalls(it, x, MyWall)
        Dim IQ1 As Double
        ' At or above the surface there is no overburden.
        If y >= mD0z Then

            l = 0

        ElseIf Nlayers = 1 Then
            ' Single layer: weight of the full column, less (total − dry) over the part above
            ' water. Example: surface 10, y 4, water 7, total 20, dry 16, Gap 1, du 0: 6×20 − 3×4
            ' = 108. Water below y makes the whole column dry.
            l = (mD0z - y) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal * Gamav_Ds
            If x2 < mD0z And y < x2 Then l -= (mD0z - x2) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            If x2 < y Then l -= (mD0z - y) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            l -= du
        Else
            it1a = 1
            it2 = 1
            itx = 1
            ' itx becomes the last layer whose top is above y (the layer holding y), it1a the last
            ' whose top is at or above the surface, and it2 the last whose top is above the water.
            For i = 1 To Nlayers
                Yp = MyBoring.EL(i)
                If mD0z <= Yp Then it1a = i
                If y < Yp Then
                    itx = i
                End If

                If x2 < Yp Then
                    it2 = i
                End If
            Next

            l = 0.0#
            ' Overburden from the boring top EL(1) down to y with total unit weights: full layers
            ' above itx, then the part of layer itx above y.
            If itx > 1 Then
                For i = 1 To itx - 1
                    l = l + (MyBoring.EL(i) - MyBoring.EL(i + 1)) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                Next
                l = l + (MyBoring.EL(itx) - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            Else
                l = l + (MyBoring.EL(itx) - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            End If

            ' The overburden is corrected to the actual surface. Ground above EL(1) adds layer-1
            ' weight for the extra height, and ground below EL(1) removes the soil between EL(1)
            ' and the surface (Yp1).
            If mD0z > MyBoring.EL(1) Then
                l = l + (mD0z - MyBoring.EL(1)) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal
            End If


            Yp1 = 0.0#
            If mD0z < MyBoring.EL(1) Then
                If it1a > 1 Then
                    For i = 1 To it1a - 1
                        Yp1 = Yp1 + (MyBoring.EL(i) - MyBoring.EL(i + 1)) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                    Next
                    Yp1 = Yp1 + (MyBoring.EL(it1a) - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                Else
                    Yp1 = Yp1 + (MyBoring.EL(it1a) - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                End If
                l = l - Yp1
            End If

            UR = 0.0#

            ' Dry correction for layers 1 to it2: the part below both the surface and the layer
            ' top, and above the highest of water, next layer top and y, counts (total − dry).
            ' Example: tops 10 (total 20, dry 16) and 5 (total 18), surface 10, y 2, water 7, Gap
            ' 1, du 0: 5×20 + 3×18 = 154, UR = 3×4 = 12, result 142.
            If x2 < mD0z And y < mD0z Then
                itD = MyBoring.Nlayers 'ablayers
                For i = 1 To it2
                    'the lower part, which arises from the bedrock at mD0z, always counts
                    If i < itD Then
                        DL = Math.Min(MyBoring.EL(i), mD0z) - Math.Max(Math.Max(x2, MyBoring.EL(i + 1)), y)
                    Else
                        ' The last layer has no layer below it, so only the water level and y
                        ' bound its dry part.
                        DL = Math.Min(MyBoring.EL(i), mD0z) - Math.Max(x2, y)
                    End If

                    DL = Math.Max(DL, 0.0#)
                    UR += DL * (MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightDry)
                Next
                If mD0z > MyBoring.EL(1) Then
                    UR += (mD0z - MyBoring.EL(1)) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry)
                End If

            End If

            l -= UR


            l = l * Gamav_Ds - du
        End If

        ' Water standing above the surface adds (x2 − mD0z) × Water().Height × Gap for points at
        ' or below the surface.
        If bReturnHydrostatic AndAlso x2 > mD0z And y <= mD0z Then
            l += (x2 - mD0z) * designSection.Water().Height * Gamav_Ds
        End If


        ' The surcharge from QfieldSuchargesAtX at x is added without the Gap factor.
        If bReturnSurcharge AndAlso designSection.Surcharges IsNot Nothing Then
            IQ1 = SoilSpringSetup.QfieldSuchargesAtX(it, x, designSection.Surcharges)
            l += IQ1
        End If

        Return l

    End Function

    Public Function SVE_BASE_BORING(ByVal x1 As Double, ByVal x2 As Double, ByVal x As Double,
                             ByRef MyBoring As BoringHelpers.Boring, ByVal bReturnHydrostatic As Boolean,
                             ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef DamRenewal As ProjectInfoHelper.ProjectInfo2, ByRef UpstreamWL As Double) As Double


        ' Boring-only variant: the surface is the top of layer 1. Here x1 is the point elevation,
        ' x2 the water elevation and x is subtracted after scaling. Water above the boring top
        ' uses UpstreamWL, and scaling uses DamRenewal.Gap.
        Dim i As Integer, l As Double
        Dim Nlayers As Integer, it1 As Integer, it2 As Integer, itx As Integer
        Dim DL As Double, Yp As Double
        Dim itD As Integer
        Dim Gamav_Ds As Double, UR As Double
        Dim Yp1 As Double
        Dim mD0z As Double

        Gamav_Ds = 10.0#
        Gamav_Ds = DamRenewal.Gap

        Nlayers = MyBoring.Nlayers 'ablayers

        mD0z = MyBoring.Layers(1).EL
        If x1 >= mD0z Then
            l = 0
            If bReturnHydrostatic AndAlso x2 > mD0z Then
                l = -(x2 - mD0z) * UpstreamWL * Gamav_Ds
            End If
        ElseIf Nlayers = 1 Then
            ' Single layer, as in SVE_BASE: full column at total weight, less (total − dry) above
            ' water, then x subtracted.
            l = (mD0z - x1) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal * Gamav_Ds
            If x2 < mD0z And x1 < x2 Then l -= (mD0z - x2) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            If x2 < x1 Then l -= (mD0z - x1) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            l -= x
        Else
            it1 = 1
            it2 = 1
            itx = 1
            ' Same index search as SVE_BASE, bounded by x1: itx holds x1, it1 the surface layer,
            ' it2 the water layer.
            For i = 1 To Nlayers
                Yp = MyBoring.Layers(i).EL
                If mD0z <= Yp Then it1 = i
                If x1 < Yp Then
                    itx = i
                End If

                If x2 < Yp Then
                    it2 = i
                End If
            Next

            l = 0.0#
            If itx > 1 Then
                For i = 1 To itx - 1
                    l = l + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                Next
                l = l + (MyBoring.Layers(itx).EL - x1) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            Else
                l = l + (MyBoring.Layers(itx).EL - x1) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            End If

            If mD0z > MyBoring.Layers(1).EL Then
                l = l + (mD0z - MyBoring.Layers(1).EL) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal
            End If


            Yp1 = 0.0#
            If mD0z < MyBoring.Layers(1).EL Then
                If it1 > 1 Then
                    For i = 1 To it1 - 1
                        Yp1 = Yp1 + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                    Next
                    Yp1 = Yp1 + (MyBoring.Layers(it1).EL - mD0z) * MyProfiles(MyBoring.Layers(it1).SoilTypeIndex).UnitWeightTotal
                Else
                    Yp1 = Yp1 + (MyBoring.Layers(it1).EL - mD0z) * MyProfiles(MyBoring.Layers(it1).SoilTypeIndex).UnitWeightTotal
                End If
                l = l - Yp1
            End If

            UR = 0.0#

            ' Dry correction as in SVE_BASE, with x1 in place of y as the lower bound of each
            ' layer's dry part.
            If x2 < mD0z And x1 < mD0z Then
                itD = MyBoring.Nlayers 'ablayers

                For i = 1 To it2
                    'the lower part, which arises from the bedrock at mD0z, always counts
                    If i < itD Then
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(Math.Max(x2, MyBoring.Layers(i + 1).EL), x1)
                    Else
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(x2, x1)
                    End If
                    DL = Math.Max(DL, 0.0#)
                    UR += DL * (MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightDry)
                Next
                If mD0z > MyBoring.Layers(1).EL Then
                    UR += (mD0z - MyBoring.Layers(1).EL) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry)
                End If

            End If

            l -= UR
            l = l * Gamav_Ds - x
        End If

        ' With bReturnHydrostatic, water above the boring top adds (x2 − top) × UpstreamWL × Gap.
        If bReturnHydrostatic AndAlso x2 > mD0z Then
            l += (x2 - mD0z) * UpstreamWL * Gamav_Ds
        End If

        Return l

    End Function

    ' Variant that looks up the wall at x1 (SVEWithRTWalls)
    '----------------------------------------------------------------------
    Public Function SVE(ByRef Nd As SectionModule.ConcreteSection(), it As Integer, ByVal x1 As Double, x2 As Double, ByVal x0 As Double, y As Double,
                        ByRef MyBoring As BoringHelpers.Boring, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef bReturnHydrostatic As Boolean, ByRef bDoNotUseLastAvailableSoil As Boolean,
                        ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef bReturnSurcharge As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double

        ' Wall-aware entry: the first wall listed at x1 for stage it is used, or wall 0 if none.
        ' The boring is regenerated at x1 when bDoNotUseLastAvailableSoil is set, used as given
        ' when there are no soil zones, and otherwise copied into Temp. AdjustBoringForZones
        ' always works on a Temp boring.
        Dim SVE1 As Double, yWD As Double
        Dim ist As Integer

        'Find if there is a wall at x1
        Dim iw As New List(Of Integer)

        iw = designSection.ListOfWallsAtX(x1, it)
        If iw.Count > 0 Then ist = iw(0)

        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, ElementsX)
            SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)

            Try
                ' Non-RT walls, and RT walls whose stage has fa False, use the SVE_BASE that finds
                ' the surface with Y_SurfaceGeneral. RT walls with fa True use the SVE_BASE that
                ' also adds the RT_Wall section weight, passing TieRods as the section. By
                ' position, bIsFreeOfWalls fills the hydrostatic slot and bReturnHydrostatic the
                ' surcharge slot.
                If designSection.Walls(ist).MyWall.UseRT_Wall = False Then
                    SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
                Else
                    If designSection.Walls(ist).Stages(it).fa Then
                        SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, designSection.Walls(ist).TieRods, ElementsX)
                    Else 'must go to the end to find out where S(it).fa becomes false
                        SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
                    End If
                End If
            Catch ex As Exception
                ' Any exception while computing makes this entry return 0.
                SVE1 = 0
            End Try
        Else

            If designSection.SoilZones.Count = 0 Then
                Try
                    If designSection.Walls(ist).MyWall.UseRT_Wall = False Then
                        SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), MyBoring, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
                    Else
                        If designSection.Walls(ist).Stages(it).fa Then
                            SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), MyBoring, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, designSection.Walls(ist).TieRods, ElementsX)
                        Else 'must go to the end to find out where S(it).fa becomes false
                            SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), MyBoring, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
                        End If


                    End If

                Catch ex As Exception
                    SVE1 = 0
                End Try
            Else
                Dim Temp As New BoringHelpers.Boring(False, False)
                ' The zone adjustment below is applied to the copy Temp, which is what SVE_BASE
                ' then reads.
                MyBoring.CopyTo(Temp, False, False)
                SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)

                Try
                    If designSection.Walls(ist).MyWall.UseRT_Wall = False Then
                        SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)

                    Else
                        If designSection.Walls(ist).Stages(it).fa Then
                            SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, designSection.Walls(ist).TieRods, ElementsX)
                        Else 'must go to the end to find out where S(it).fa becomes false
                            SVE1 = SVE_BASE(it, x1, x2, x0, y, designSection.Walls(ist).Stages(it), Temp, designSection.Walls(ist).MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
                        End If

                    End If
                Catch ex As Exception
                    SVE1 = 0
                End Try

            End If
        End If

        If bReturnSurcharge Then SVE1 += yWD
        Return SVE1
    End Function
    Public Function SVE_BASE(ByVal it As Integer, ByVal x As Double, ByVal y As Double, ByVal x2 As Double, ByVal du As Double,
                             ByRef MyWall As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, ByRef MywAL As WallAnalysis.RetainingWall, bReturnHydrostatic As Boolean, bCase1 As Integer,
                             ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef bReturnSurcharge As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double


        ' Same layered algorithm as the profile-only SVE_BASE, except in three places. The surface
        ' comes from Y_SurfaceGeneral, so walls and their footprints count. Water above ground
        ' uses Walls(0).GroundWater.Height. Surcharge is added when the Surcharges list has
        ' entries.
        Dim i As Integer, l As Double
        Dim Nlayers As Integer, it2 As Integer, itx As Integer
        Dim it1a As Integer, DL As Double, Yp As Double
        Dim itD As Integer
        Dim Gamav_Ds As Double, UR As Double
        Dim Yp1 As Double
        Dim mD0z As Double

        Gamav_Ds = 10.0#
        Gamav_Ds = designSection.ProjectInfo.Gap

        Nlayers = MyBoring.Nlayers 'ablayers

        ' Y_SurfaceGeneral picks the wall covering x for stage it and reads that wall's surface
        ' geometry.
        mD0z = Y_SurfaceGeneral(it, x, designSection, ElementsX)
        Dim IQ1 As Double
        If y >= mD0z Then

            l = 0

            If bReturnHydrostatic AndAlso x2 > mD0z Then
                l = -(x2 - mD0z) * designSection.Walls(0).GroundWater.Height * Gamav_Ds
            End If

        ElseIf Nlayers = 1 Then
            l = (mD0z - y) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal * Gamav_Ds
            ' Example, single layer: surface 10, y 4, water 7, total 20, dry 16, Gap 1, du 0: 6×20
            ' − 3×4 = 108.
            If x2 < mD0z And y < x2 Then l -= (mD0z - x2) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            If x2 < y Then l -= (mD0z - y) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            l -= du
        Else
            it1a = 1
            it2 = 1
            itx = 1
            For i = 1 To Nlayers
                Yp = MyBoring.Layers(i).EL
                If mD0z <= Yp Then it1a = i
                If y < Yp Then
                    itx = i
                End If

                If x2 < Yp Then
                    it2 = i
                End If
            Next

            l = 0.0#
            If itx > 1 Then
                For i = 1 To itx - 1
                    l = l + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                Next
                l = l + (MyBoring.Layers(itx).EL - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            Else
                l = l + (MyBoring.Layers(itx).EL - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            End If

            If mD0z > MyBoring.Layers(1).EL Then
                l = l + (mD0z - MyBoring.Layers(1).EL) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal
            End If


            Yp1 = 0.0#
            If mD0z < MyBoring.Layers(1).EL Then
                If it1a > 1 Then
                    For i = 1 To it1a - 1
                        Yp1 = Yp1 + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                    Next
                    Yp1 = Yp1 + (MyBoring.Layers(it1a).EL - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                Else
                    Yp1 = Yp1 + (MyBoring.Layers(it1a).EL - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                End If
                l = l - Yp1
            End If

            UR = 0.0#

            ' Dry correction per layer: the part below the surface and the layer top, and above
            ' the highest of water, next top and y, counts (total − dry).
            If x2 < mD0z And y < mD0z Then
                itD = MyBoring.Nlayers 'ablayers

                For i = 1 To it2
                    'the lower part, which arises from the bedrock at mD0z, always counts
                    If i < itD Then
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(Math.Max(x2, MyBoring.Layers(i + 1).EL), y)
                    Else
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(x2, y)
                    End If
                    DL = Math.Max(DL, 0.0#)
                    UR += DL * (MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightDry)
                Next
                If mD0z > MyBoring.Layers(1).EL Then
                    UR += (mD0z - MyBoring.Layers(1).EL) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry)
                End If

            End If

            l -= UR
            l = l * Gamav_Ds - du
        End If

        ' Water above the surface adds (x2 − mD0z) × GroundWater.Height of wall 0 × Gap.
        If bReturnHydrostatic AndAlso x2 > mD0z Then
            l += (x2 - mD0z) * designSection.Walls(0).GroundWater.Height * Gamav_Ds
        End If

        If bReturnSurcharge AndAlso designSection.Surcharges.Count <> 0 Then
            ' The surcharge at x is added unscaled, as in the profile-only core.
            IQ1 = SoilSpringSetup.QfieldSuchargesAtX(it, x, designSection.Surcharges)
            l += IQ1
        End If

        Return l

    End Function
    ' Variant with the section data of the wall
    '--------------------------------------------------------------------------------------------
    Public Function SVE(ByRef Nd As SectionModule.ConcreteSection(), it As Integer, ByVal x1 As Double, x2 As Double, ByVal x0 As Double, y As Double,
                        ByRef MywAL As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, ByRef MyWall As WallAnalysis.RetainingWall, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef ds As WallStressCalculator.WallData, ByRef bDoNotUseLastAvailableSoil As Boolean,
                        ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef bReturnSurcharge As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double

        Dim SVE1 As Double
        ' Wall-section entry: the boring is selected as in the wall-lookup variant and is always
        ' passed to the SVE_BASE that adds the RT_Wall section weight. By position, bIsFreeOfWalls
        ' fills that core's bReturnHydrostatic slot, and exceptions are not caught here.
        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, ElementsX)
            SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)
            SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, Temp, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, ds, ElementsX)
        Else
            If designSection.SoilZones.Count = 0 Then
                SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, MyBoring, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, ds, ElementsX)
            Else
                Dim Temp As New BoringHelpers.Boring(False, False)
                MyBoring.CopyTo(Temp, False, False)
                SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)
                SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, Temp, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, ds, ElementsX)
            End If
        End If
        Return SVE1
    End Function
    Public Function SVE_BASE(ByVal it As Integer, ByVal x As Double, ByVal y As Double, ByVal x2 As Double, ByVal du As Double,
                             ByRef MyWall As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, ByRef MywAL As WallAnalysis.RetainingWall, bReturnHydrostatic As Boolean, bCase1 As Integer,
                             ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ds As WallStressCalculator.WallData, ByRef ElementsX As CountryLookup.ProjectModel) As Double
        ' Same layered sum, but the surface comes from the wall-section Y_Surface that merges ds
        ' nodes into the ground line. There is no surcharge term, and the RT_Wall section
        ' contribution is added at the end.
        Dim i As Integer, l As Double
        Dim Nlayers As Integer, it2 As Integer, itx As Integer
        Dim it1a As Integer, DL As Double, Yp As Double
        Dim itD As Integer
        Dim Gamav_Ds As Double, UR As Double
        Dim Yp1 As Double
        Dim mD0z As Double

        Gamav_Ds = 10.0#
        Gamav_Ds = designSection.ProjectInfo.Gap

        Nlayers = MyBoring.Nlayers 'ablayers

        ' The surface includes the section nodes of ds, each lowered by 0.01, between the left and
        ' right ground.
        mD0z = Y_Surface(it, x, MyWall, MywAL, ds, ElementsX)
        If y >= mD0z Then

            l = 0

        ElseIf Nlayers = 1 Then
            l = (mD0z - y) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal * Gamav_Ds
            If x2 < mD0z And y < x2 Then l -= (mD0z - x2) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            If x2 < y Then l -= (mD0z - y) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry) * Gamav_Ds
            l -= du
        Else
            it1a = 1
            it2 = 1
            itx = 1
            For i = 1 To Nlayers
                Yp = MyBoring.Layers(i).EL
                If mD0z <= Yp Then it1a = i
                If y < Yp Then
                    itx = i
                End If

                If x2 < Yp Then
                    it2 = i
                End If
            Next

            l = 0.0#
            If itx > 1 Then
                For i = 1 To itx - 1
                    l = l + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                Next
                l = l + (MyBoring.Layers(itx).EL - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            Else
                l = l + (MyBoring.Layers(itx).EL - y) * MyProfiles(MyBoring.Layers(itx).SoilTypeIndex).UnitWeightTotal
            End If

            If mD0z > MyBoring.Layers(1).EL Then
                l = l + (mD0z - MyBoring.Layers(1).EL) * MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal
            End If


            Yp1 = 0.0#
            If mD0z < MyBoring.Layers(1).EL Then
                If it1a > 1 Then
                    For i = 1 To it1a - 1
                        Yp1 = Yp1 + (MyBoring.Layers(i).EL - MyBoring.Layers(i + 1).EL) * MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal
                    Next
                    Yp1 = Yp1 + (MyBoring.Layers(it1a).EL - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                Else
                    Yp1 = Yp1 + (MyBoring.Layers(it1a).EL - mD0z) * MyProfiles(MyBoring.Layers(it1a).SoilTypeIndex).UnitWeightTotal
                End If
                l = l - Yp1
            End If

            UR = 0.0#

            ' Dry correction as in the other cores, bounded by water, the next layer top and y.
            If x2 < mD0z And y < mD0z Then
                itD = MyBoring.Nlayers 'ablayers

                For i = 1 To it2
                    'the lower part, which arises from the bedrock at mD0z, always counts
                    If i < itD Then
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(Math.Max(x2, MyBoring.Layers(i + 1).EL), y)
                    Else
                        DL = Math.Min(MyBoring.Layers(i).EL, mD0z) - Math.Max(x2, y)
                    End If
                    DL = Math.Max(DL, 0.0#)
                    UR += DL * (MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(i).SoilTypeIndex).UnitWeightDry)
                Next
                If mD0z > MyBoring.Layers(1).EL Then
                    UR += (mD0z - MyBoring.Layers(1).EL) * (MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightTotal - MyProfiles(MyBoring.Layers(1).SoilTypeIndex).UnitWeightDry)
                End If

            End If

            l -= UR
            l = l * Gamav_Ds - du
        End If

        ' Water above the surface adds (x2 − mD0z) × GroundWater.Height of wall 0 × Gap.
        If bReturnHydrostatic AndAlso x2 > mD0z Then
            l += (x2 - mD0z) * designSection.Walls(0).GroundWater.Height * Gamav_Ds
        End If

        'Add the RT_Wall Effect
        Dim old_SVE As Double = 0.0#
        ' When x lies inside the section's horizontal extent (min to max NodeX, inclusive),
        ' RT_Wall_SectionW_NET is added. It uses the unit weight g of the section's concrete
        ' material from Project3D. Example: nodes at X 2, 2.6 and 3: x=2.8 adds it, x=3.1 does
        ' not.
        Dim max_x_all1 As Double = ds.NodeX(0)
        Dim min_x_all1 As Double = ds.NodeX(0)
        For i = 0 To ds.NodeX.GetUpperBound(0)
            max_x_all1 = Math.Max(max_x_all1, ds.NodeX(i))
            min_x_all1 = Math.Min(min_x_all1, ds.NodeX(i))
        Next
        If x >= min_x_all1 And x <= max_x_all1 Then
            old_SVE = WallStressCalculator.RT_Wall_SectionW_NET(ds, CountryLookup.Project3D.Concrete(ds.ConcMatIndex).g, x, True,
                                        it, y, x2, 0.0#, MyWall, MyBoring, MywAL,
                                        True, bCase1, MyProfiles, designSection, ElementsX)
            l += old_SVE
        End If

        Return l

    End Function

    ' Variant with the wall of the stage
    '--------------------------------------------------------------------------------------------
    Public Function SVE(ByRef Nd As SectionModule.ConcreteSection(), it As Integer, ByVal x1 As Double, x2 As Double, ByVal x0 As Double, y As Double,
                        ByRef MywAL As StageListHelpers.StageSettings, ByRef MyBoring As BoringHelpers.Boring, ByRef MyWall As WallAnalysis.RetainingWall, bIsFreeOfWalls As Boolean, bCase1 As Integer,
                        ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection,
                        ByRef bReturnHydrostatic As Boolean, ByRef bDoNotUseLastAvailableSoil As Boolean,
                        ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef bReturnSurcharge As Boolean, ByRef ElementsX As CountryLookup.ProjectModel) As Double

        ' Same boring selection as the other wall entries, always passed to the SVE_BASE that
        ' finds the surface with Y_SurfaceGeneral. By position, bReturnHydrostatic lands in its
        ' bReturnSurcharge slot.
        Dim SVE1 As Double, yWD As Double
        If bDoNotUseLastAvailableSoil Then
            Dim Temp As New BoringHelpers.Boring(False, False)
            designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(it, x1, designSection, Temp, MyProfiles, ElementsX)
            SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)
            SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, Temp, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
        Else
            If designSection.SoilZones.Count = 0 Then
                SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, MyBoring, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
            Else
                Dim Temp As New BoringHelpers.Boring(False, False)
                MyBoring.CopyTo(Temp, False, False)
                SoilModel.SoilZone.AdjustBoringForZones(Temp, it, x1, MyProfiles, designSection.SoilZones)
                SVE1 = SVE_BASE(it, x1, x2, x0, y, MywAL, Temp, MyWall, bIsFreeOfWalls, bCase1, MyProfiles, designSection, bReturnHydrostatic, ElementsX)
            End If
        End If

        If bReturnSurcharge Then SVE1 += yWD

        Return SVE1

    End Function
    ' Vertical stress from the pore pressure at the point
    '------------------------------------------------------------------------------------------------------------
    Public Function SVE_QUICK(ByVal it As Integer, ByVal x1 As Double, ByVal x2 As Double, ByRef MyBoring As BoringHelpers.Boring, ByRef MyProfiles As List(Of EarthPressure.SoilLayer2), ByRef designSection As SummaryTableBuilder.DesignSection, ByRef bReturnHydrostatic As Boolean, ByRef elx As SoilCodeDefaults.SoilCodeSet, ByRef ElementsX As CountryLookup.ProjectModel) As Double
        Dim Interpoldist As Double
        Dim iStage As Integer = -1
        'Calculates SVE having as input the pore pressure, rather than the soil properties on the boring

        Dim uk As Double


        ' The Water_UatXYZ value becomes SVE_BASE's subtracted du, and the Water_EL value becomes
        ' its water elevation, through the wall-lookup SVE. True fills bIsFreeOfWalls, UnitSystem
        ' fills bCase1, UseCustomLineMode fills bDoNotUseLastAvailableSoil, and surcharges are
        ' requested.
        Interpoldist = FlowBoundaryHelpers.Water_UatXYZ(it, designSection, x1, x2, designSection.MyWall(0).Y, designSection.ProjectInfo)
        uk = FlowBoundaryHelpers.Water_EL(it, x1, designSection, iStage, designSection.Walls(0).Stages(it))
        Return SVE(ElementsX.Slabs, it, x1, x2, uk, Interpoldist, MyBoring, True, designSection.ProjectInfo.UnitSystem, MyProfiles, designSection, bReturnHydrostatic, designSection.UseCustomLineMode, elx, True, ElementsX)

    End Function
    Public Function AverageSurfaceAngle_X1X2(ByRef it As Integer, ByRef x1 As Double, ByRef x2 As Double, ByRef MyWall As StageListHelpers.StageSettings, ByRef MywAL As WallAnalysis.RetainingWall, ByRef ielements As CountryLookup.ProjectModel, ByVal DD As Double) As Object
        ' Mean chord angle in radians from the surface point at x1 to NN2 evenly spaced points
        ' ending at x2. NN2 = CInt(|x2−x1|/|DD|), at least 1, and DD = 0 gives one chord. Example:
        ' x1 0, x2 3, DD 1: chords to 1, 2, 3. CInt rounds halves to even, so a ratio of 2.5 gives
        ' 2.
        Dim Y31 As Double, Y32 As Double, NN2 As Integer, itn As Integer
        Dim z1 As Double

        Dim Alist As List(Of Double)

        ' Equal ends fall back to the point angle with ClearOutWalls True, whose reference is the
        ' left vertex of the segment rather than a chord from x1.
        If x1 = x2 Then Return SurfaceAngle_AtX(it, MywAL, MyWall, True, x1, ielements)

        Y31 = Y_Surface(it, x1, MyWall, MywAL, ielements)

        If DD <> 0.0# Then NN2 = CInt(Math.Abs(x2 - x1) / Math.Abs(DD))
        NN2 = Math.Max(NN2, 1)
        Alist = New List(Of Double)
        For itn = 1 To NN2
            z1 = x1 + (x2 - x1) * itn / NN2
            Y32 = Y_Surface(it, z1, MyWall, MywAL, ielements)
            ' Dividing by the signed z1 − x1 gives the same sign convention whichever side x2 lies
            ' on: positive where ground rises with increasing x.
            Alist.Add(Math.Atan((Y32 - Y31) / (z1 - x1)))
        Next
        ' The average is returned as Object, so callers convert it themselves.
        Return GeometryHelpers.List_FindAverage(Alist)
    End Function

End Module
