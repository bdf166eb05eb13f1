Partial Friend Module WallStressCalculator
    ' WallData.Type of the segmental block wall (25, as Calc_RT_Wall_SelfW and the heel/toe check read it).
    Private Const vbTopBlockWall As Integer = 25
    Private Const d0 As Double = 0.0 ' zero (the double-precision 0.0d0 the wedge routines compare and clamp with)

    ''' <summary>
    ''' Builds per-band pressure values for one slice. The boring layer tops, plus the water level
    ''' and Ydatum when they fall inside the profile, split the slice into bands. Each band gets a
    ''' wedge-search result (Ka), a non-negative increment (wedgeArea), a coefficient nv and a
    ''' resultant elevation (ypos). Ka, wedgeArea and ypos are ByRef outputs that are re-dimensioned
    ''' here, and the return value is the sum of the increments.
    ''' </summary>
    Public Function GenerateEquivalentKa_wedge(ByRef islice As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef XYC As Double, ByRef Ka() As Double, ByRef wedgeArea() As Double, ByRef ypos() As Double, ByRef YYC As Double, ByRef Ydatum As Double, ByRef selectedslice As Integer, ByVal LEM As BoringHelpers.Boring, ByRef allnv As List(Of EarthPressure.SoilLayer2), ByRef allXYC As SoilCodeDefaults.SoilCodeSet, ByVal NoOfVertLines As Integer, ByRef dxok As Double, ByRef NoOfSearches As Integer, ByRef showsearchcircles As Boolean, ByRef areaCriteria As Double, ByRef Hsl As Boolean, ByRef Xleftlim As Double, ByRef Xrightlim As Double, ByRef showFailSurfacesOnBase As Boolean, ByRef searchmsg As String, ByRef toptext As String, ByRef Fcr As CountryLookup.ProjectModel) As Double
        Dim activeLayer As Double
        Dim n As Integer
        Dim nlayers As Integer = LEM.Nlayers()
        Dim EL_junction() As Double
        Dim dummy_value As Double
        Dim iwater As Integer
        Dim islayer As Integer
        ' Index 0 stays unused and zero; junctions 1..nlayers hold the layer-top elevations, and
        ' the insertion tests below expect them to fall as the index rises.
        ReDim EL_junction(0 To nlayers)
        For islayer = 1 To nlayers
            EL_junction(islayer) = LEM.Layers(islayer).EL
        Next
        Dim backFillHeight As Double = SurfaceCalculations.Y_SurfaceGeneral(islice, YYC, section, Fcr)
        ' iwater is passed ByRef and never set here, so it enters Water_EL as 0.
        Dim PHEL_water As Double = FlowBoundaryHelpers.Water_EL(islice, YYC, section, iwater, section.Walls(0).Stages(islice))

        ' With one layer the water level is appended as a new lowest junction if it lies below the
        ' top. With several layers it is inserted only strictly between two existing junctions, so
        ' a level below the last layer top adds no junction.
        If nlayers = 1 Then
            If PHEL_water < EL_junction(1) Then
                nlayers = nlayers + 1
                ReDim Preserve EL_junction(0 To nlayers)
                EL_junction(nlayers) = PHEL_water
            End If
        Else
            If PHEL_water < EL_junction(1) Then
                For n = 1 To nlayers - 1
                    If PHEL_water < EL_junction(n) And PHEL_water > EL_junction(n + 1) Then
                        GeometryHelpers.Array_InsertPoint(EL_junction, PHEL_water, n + 1)
                        nlayers = nlayers + 1
                        Exit For
                    End If
                Next
            End If
        End If
        ' Ydatum is handled like the water level, except that a datum below the last junction is
        ' appended at the end, so the deepest band always reaches down to Ydatum when Ydatum is
        ' below the top.
        If nlayers = 1 Then
            If Ydatum < EL_junction(1) Then
                nlayers = nlayers + 1
                ReDim Preserve EL_junction(0 To nlayers)
                EL_junction(nlayers) = Ydatum
            End If
        Else
            If Ydatum < EL_junction(1) Then
                If EL_junction(nlayers) < Ydatum Then
                    For n = 1 To nlayers - 1
                        If Ydatum < EL_junction(n) And Ydatum > EL_junction(n + 1) Then
                            GeometryHelpers.Array_InsertPoint(EL_junction, Ydatum, n + 1)
                            nlayers = nlayers + 1
                            Exit For
                        End If
                    Next
                Else
                    nlayers = nlayers + 1
                    ReDim Preserve EL_junction(0 To nlayers)
                    EL_junction(nlayers) = Ydatum
                End If
            End If
        End If
        ' Ka(0) stays zero, so the first increment below equals Ka(1), and bands that fail the
        ' tests keep Ka = 0.
        ReDim Ka(0 To nlayers)
        Dim Ytoplimit As Double = backFillHeight
        Dim Ybottomlimit As Double = Ydatum
        section.GetNumberOfStages()
        ' Raises the first junction to the backfill surface, so the top band starts no lower than
        ' the ground line at this slice.
        EL_junction(1) = Math.Max(EL_junction(1), backFillHeight)
        If nlayers > 1 Then
            For n = 1 To nlayers - 1
                Dim Ybottom As Double = Math.Max(Ybottomlimit, EL_junction(n + 1))
                ' A band gets a search only if its top is above the datum and its clipped bottom
                ' is below the backfill surface; the bottom is clipped to Ydatum, so a band lying
                ' wholly below the datum is skipped.
                If EL_junction(n) > Ybottomlimit And Ybottom < Ytoplimit Then
                    searchmsg = searchmsg & toptext & toptext & "-----" & strSoilLayer & n & ": " & strTopLevel & EL_junction(n) & strDmblTab & strDmblTab & strBottomLevel & Ybottom & vbCrLf
                    ' The search always starts at the top and ends at Ybottom, so Ka(n) is the
                    ' cumulative result down to that band's base, not the band on its own.
                    activeLayer = Fhorizontal_VsliceSoilWedgeAnalysis(0, XYC, islice, YYC, Ybottom, 42, LEM, allnv, allXYC, section, NoOfVertLines, dxok, NoOfSearches, showsearchcircles, areaCriteria, Hsl, Xleftlim, Xrightlim, showFailSurfacesOnBase, Fcr)
                    Ka(n) = activeLayer
                    searchmsg = searchmsg & toptext & toptext & "-----" & strSoilLayer & n & ": " & strTopLevel & " = " & Math.Round(Ka(n), 2) & vbCrLf
                End If
            Next
        End If
        n = nlayers
        Dim Ybottom1 As Double = Ybottomlimit
        ' The deepest band is searched down to Ydatum itself, whatever the junction below it would
        ' be.
        If EL_junction(n) > Ybottomlimit And Ybottom1 < Ytoplimit Then
            searchmsg = searchmsg & toptext & toptext & "-----" & strSoilLayer & n & ": " & strMXbbmblParen & Ytoplimit & ": " & strTopLevel & EL_junction(n) & strDmblTab & strDmblTab & strBottomLevel & Ybottomlimit & vbCrLf
            activeLayer = Fhorizontal_VsliceSoilWedgeAnalysis(0, XYC, islice, YYC, Ydatum, 42, LEM, allnv, allXYC, section, NoOfVertLines, dxok, NoOfSearches, showsearchcircles, areaCriteria, Hsl, Xleftlim, Xrightlim, showFailSurfacesOnBase, Fcr)
            Ka(n) = activeLayer
            searchmsg = searchmsg & toptext & toptext & "-----" & strSoilLayer & n & ": " & strTopLevel & " = " & Math.Round(Ka(n), 2) & vbCrLf
        End If

        'find area of individual wedge
        ReDim wedgeArea(0 To nlayers)
        ' Turns the cumulative values into per-band increments, and a decrease is clamped to zero.
        ' Example: Ka = {0, 12, 30, 28} gives wedgeArea = {0, 12, 18, 0}.
        For n = 1 To nlayers
            wedgeArea(n) = Ka(n) - Ka(n - 1)
            wedgeArea(n) = Math.Max(wedgeArea(n), d0)
        Next

        Dim nv() As Double
        ReDim nv(0 To nlayers)
        ReDim ypos(0 To n)

        Dim ulc As EarthPressure.SoilLayer2
        Dim midY As Double
        Dim Ytop As Double, Ybot As Double
        Dim uls As Double, uls1 As Double
        Dim FSm1 As Double
        Dim PDf1 As Double, PDf2 As Double, pdf_total As Double
        Dim quadB As Double, denom As Double
        Dim C1 As Double, C2 As Double
        Dim Pd_Effective_Tension_Direction As Double, PD_effective_compression_direction As Double
        Dim Yo As Double, c_d As Double
        Dim SumOfMoments As Double
        ' The layer's force balance in r = Sqr(nv): the mean of the two face pressures
        ' (nv*PDf - 2*c*r on each face) over the layer height equals the wedge's force, so
        ' pdf_total*r^2 - 4*c*r - 2*wedgeArea/H = 0; a triangle's centroid is a third of its height up.
        Const u1 As Double = -4, u2 As Double = -2, u3 As Double = 3

        Dim j As Integer = 0
        ' Only bands 1 to nlayers-1 get nv and ypos here; the deepest band keeps the zeros from
        ' ReDim.
        For n = 1 To nlayers - 1
            j += 1

            If wedgeArea(n) > d0 AndAlso EL_junction(n) > Ybottomlimit And EL_junction(n + 1) <= Ytoplimit Then
                midY = 0.5 * (EL_junction(n) + EL_junction(n + 1))
                ' Soil properties are read at the band's mid-elevation, so a band inside one layer
                ' uses that layer's cohesion.
                ulc = UnitConversions.SoilAt_XYZ_BASE(islice, YYC, midY, section, LEM, allnv, allXYC, True, False, False, Fcr, d0)
                ' The band is clipped to the backfill surface and the datum before pore pressure
                ' and vertical stress are read at its two faces.
                Ytop = Math.Min(EL_junction(n), Ytoplimit)
                Ybot = Math.Max(EL_junction(n + 1), Ybottomlimit)
                uls = FlowBoundaryHelpers.Water_UatXYZ(islice, section, YYC, Ytop, d0, section.ProjectInfo)
                uls1 = FlowBoundaryHelpers.Water_UatXYZ(islice, section, YYC, Ybot, d0, section.ProjectInfo)
                PDf1 = SurfaceCalculations.SVE(Fcr.Slabs, islice, YYC, Ytop, FSm1, uls, LEM, False, section.ProjectInfo.UnitSystem, allnv, section, False, Hsl, allXYC, False, Fcr)
                PDf2 = SurfaceCalculations.SVE(Fcr.Slabs, islice, YYC, Ybot, FSm1, uls1, LEM, False, section.ProjectInfo.UnitSystem, allnv, section, False, Hsl, allXYC, False, Fcr)
                pdf_total = PDf1 + PDf2
                ' The coefficients are a = PDf1+PDf2, b = -4c and c' = -2*wedgeArea/H. Example
                ' with zero cohesion: PDf1 = 20, PDf2 = 80, wedgeArea = 50, H = 2 gives 100r^2 -
                ' 50 = 0, so r = 0.707 and nv = 0.5, and the face pressures 10 and 40 average 25
                ' over 2 units, giving 50.
                quadB = u1 * ulc.Cohesion
                denom = u2 * wedgeArea(n) / Math.Abs(Ytop - Ybot)
                Call Solve_Quadratic(C1, C2, pdf_total, quadB, denom)
                ' The larger root is taken before squaring, so nv corresponds to the positive r
                ' when the roots differ in sign.
                nv(n) = Math.Max(C1, C2)
                nv(n) = nv(n) ^ 2
                nv(n) = Math.Max(nv(n), d0)
                ' Face pressures below zero from cohesion are clamped to zero, so tension never
                ' enters the centroid.
                Pd_Effective_Tension_Direction = Math.Max(nv(n) * PDf1 - 2 * ulc.Cohesion * Math.Sqrt(nv(n)), d0)
                PD_effective_compression_direction = Math.Max(nv(n) * PDf2 - 2 * ulc.Cohesion * Math.Sqrt(nv(n)), d0)

                If Pd_Effective_Tension_Direction >= d0 And PD_effective_compression_direction >= d0 Then
                    ' The clamped pressures at Ytop and Ybot are passed to
                    ' Find_Centroid_TrapezoidVals, with ypos(n) as the slot for its output.
                    Call Find_Centroid_TrapezoidVals(YYC, Ytop, YYC, Pd_Effective_Tension_Direction, Ybot, PD_effective_compression_direction, SumOfMoments, ypos(n))
                Else
                    ' In this branch the resultant sits a third of the way from Ybot toward Yo,
                    ' the elevation found from the cohesion term, nv and PDf1.
                    Yo = 2 * ulc.Cohesion * Math.Sqrt(nv(n)) / nv(n) * Ytop / PDf1
                    c_d = (Ybot - Yo) / u3 'full triangle height above base
                    ypos(n) = Ybot + c_d
                End If
            End If
        Next
        searchmsg = searchmsg & vbCrLf

        ' The return value adds the clamped increments; when Ka never decreases this equals the
        ' deepest computed Ka.
        For n = 1 To nlayers
            dummy_value += wedgeArea(n)
        Next
        Return dummy_value
    End Function

    ''' <summary>
    ''' Moment sum about XYC: each force fx(n) times its lever arm Xn(n) - XYC. Example: fx = {2,
    ''' 3}, Xn = {1, 4}, XYC = 2 gives -2 + 6 = 4.
    ''' </summary>
    Public Function RT_FxCalculateMoments(ByRef XYC As Double, ByRef fx() As Double, ByRef Xn() As Double) As Double
        Dim n As Integer
        Dim SumOfMoments As Double, dummy As Double
        ' Any exception, such as Xn being shorter than fx, ends the loop silently and returns the
        ' partial sum reached so far.
        Try
            For n = 0 To fx.GetUpperBound(0)
                dummy = fx(n) * (Xn(n) - XYC)
                SumOfMoments = SumOfMoments + dummy
            Next

        Catch ex As Exception

        End Try
        Return SumOfMoments
    End Function

    ''' <summary>
    ''' Runs the single-line overload for each line segment of PLD, in order, with that segment as
    ''' SUC.
    ''' </summary>
    Public Sub RT_Fhorizontal_SurchargesRTline(ByRef aST As StageListHelpers.StageSettings, ByVal istage As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef PLD As WallData, ByVal islice As Integer, ByRef YYC As Double, ByRef ixTrue As Integer, ByRef ExcludeSeepageSurfaceLoad As Boolean, ByRef qversurcharge As Double, ByRef top1 As Boolean, ByRef allRTLines As CountryLookup.ProjectModel)
        Dim j As Integer
        For j = 0 To PLD.LineSegments.GetUpperBound(0) 'each nv line
            Call RT_Fhorizontal_SurchargesRTline(aST, istage, wall, codes, section, PLD, islice, YYC, ixTrue, ExcludeSeepageSurfaceLoad, qversurcharge, top1, PLD.LineSegments(j), allRTLines)
        Next
    End Sub

    ''' <summary>
    ''' Fills SUC.qx(n, istage) for points of one line that carry a positive sve for the stage and
    ''' lie wholly outside the PLD polygon on the side given by islice. Other points keep whatever
    ''' qx they had.
    ''' </summary>
    Public Sub RT_Fhorizontal_SurchargesRTline(ByRef aST As StageListHelpers.StageSettings, ByVal istage As Integer, ByRef wall As WallAnalysis.RetainingWall, ByRef codes As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef PLD As WallData, ByVal islice As Integer, ByRef YYC As Double, ByRef ixTrue As Integer, ByRef ExcludeSeepageSurfaceLoad As Boolean, ByRef qversurcharge As Double, ByRef top1 As Boolean, ByRef SUC As SectionGeometry.RtLine, ByRef allRTLines As CountryLookup.ProjectModel)
        Dim n As Integer
        Dim na As Integer
        Dim Nint As Integer
        Dim Yint_Arr() As Double
        Dim completenv As Boolean
        Dim Takemoments As Boolean
        Dim E0 As Integer

        If SUC.yp Is Nothing = False Then
            na = SUC.yp.GetUpperBound(0)
            ' Lines whose first and last y agree to four decimals are skipped entirely.
            If Math.Round(SUC.yp(0), 4) <> Math.Round(SUC.yp(na), 4) Then
                If SUC.IsKey Is Nothing = False Then
                    ' Only lines whose first IsKey flag is False are processed, and a line with no
                    ' IsKey array is skipped.
                    If SUC.IsKey(0) = False Then
                        For n = 0 To SUC.xp.GetUpperBound(0)
                            If SUC.sve(n, istage) > d0 Then
                                ' The coordinate arrays go in the opposite order to
                                ' RT_Wall_SectionVertical, and the crossings are asked for at
                                ' height SUC.yp(n).
                                Call Inter_ClosedPath_MultiYatX(PLD.NodeY, PLD.NodeX, Yint_Arr, SUC.yp(n), True)
                                completenv = False
                                If Yint_Arr Is Nothing Then
                                    completenv = False
                                Else
                                    Nint = Yint_Arr.GetUpperBound(0)
                                    ' For islice <= 0 the line's xp at index Nint must lie left of
                                    ' the first crossing; otherwise xp(n) must lie right of the
                                    ' last crossing. No crossings means the point is not treated
                                    ' as clear.
                                    If islice <= 0 Then
                                        If SUC.xp(Nint) < Yint_Arr(0) Then completenv = True
                                    Else
                                        If SUC.xp(n) > Yint_Arr(Nint) Then completenv = True
                                    End If
                                End If

                                If completenv Then
                                    ' The horizontal stress is evaluated at the point's own xp and
                                    ' yp for this stage and stored back into the line.
                                    SUC.qx(n, istage) = Calculate_SX3D_AtPoint(istage, allRTLines.FoundationElements, allRTLines.Footings, section.LineLoads, section.Surcharges, SUC.xp(n), wall.Y, SUC.yp(n), SurfaceCalculations.gamma_w, aST, wall, section, E0, YYC, codes, islice, ixTrue, ExcludeSeepageSurfaceLoad, qversurcharge, False, Takemoments, allRTLines, 0)
                                End If
                            End If
                        Next n
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Total height of the wall polygon's cross-section along the vertical line x = XYBottom, times
    ''' Wall_Width. The result is boxed as Object.
    ''' </summary>
    Public Function RT_Wall_SectionVertical(ByRef aSP As WallData, ByRef Wall_Width As Double, ByRef XYBottom As Double, ByVal PH As Double, ByVal TopAboveWater As Boolean) As Object
        Dim Yint_arr() As Double
        Dim InterFound As Boolean
        Dim dummy_value As Double = d0
        ' If no crossing is found the result is 0.
        InterFound = Inter_ClosedPath_MultiYatX(aSP.NodeX, aSP.NodeY, Yint_arr, XYBottom, False)
        Dim n As Integer
        If InterFound Then
            ' Crossings below PH are lifted to PH, so only the part above PH counts. Example:
            ' crossings {2, 5}, PH = 3 gives {3, 5}, height 2, and with width 1.5 the result is 3.
            If TopAboveWater Then
                For n = 0 To Yint_arr.GetUpperBound(0)
                    Yint_arr(n) = Math.Max(Yint_arr(n), PH)
                Next
            End If
            ' Crossings are taken in consecutive pairs as entry and exit, which needs an even
            ' number of them.
            For n = 0 To Yint_arr.GetUpperBound(0) Step 2
                dummy_value += Math.Abs(Yint_arr(n + 1) - Yint_arr(n))
            Next
        End If
        Return dummy_value * Wall_Width
    End Function

    ''' <summary>
    ''' Net value along the vertical line x = XYBottom: each inside span's height times Wall_Width,
    ''' minus the change in SVE_RTneutral across that span. Type-25 block walls take their value
    ''' straight from WnetAtXBlockWall.
    ''' </summary>
    Public Function RT_Wall_SectionW_NET(ByRef aSP As WallData, ByRef Wall_Width As Double, ByRef XYBottom As Double, ByVal TopAboveWater As Boolean, ByVal usegd As Integer, ByVal xs_gwlevel As Double, ByVal gsat As Double, ByVal gd As Double, ByRef stage As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByVal uselocalK As Boolean, ByVal Kiuse As Integer, ByRef allnv As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef allRTLines As CountryLookup.ProjectModel) As Double
        Dim Yint_arr() As Double
        Dim dummy_value As Double
        Dim InterFound As Boolean
        Dim dummy_value_N As Double = d0
        Dim RT_yN As Double, RT_yNp1 As Double
        Dim Nint1 As Integer
        Dim n As Integer
        Dim Yint As Double
        Yint = xs_gwlevel

        InterFound = Inter_ClosedPath_MultiYatX(aSP.NodeX, aSP.NodeY, Yint_arr, XYBottom, False) 'check if intersections exist between wall traffic section and soil-water polygon
        If InterFound Then
            ' The block-wall return skips the pairing, clamping and neutral-pressure steps below.
            If aSP.Type = vbTopBlockWall Then
                dummy_value_N = aSP.WnetAtXBlockWall(XYBottom, xs_gwlevel)
                dummy_value = dummy_value_N
                Return dummy_value
            Else
                Nint1 = Yint_arr.GetUpperBound(0)
                ' An upper bound of 2, 4, 6, 8 or 10 means an odd count of 3 to 11 crossings. The
                ' first is dropped by shifting the rest down, e.g. {9, 6, 4} becomes {6, 4}, so
                ' the crossings pair up.
                If (Nint1 = 2 Or Nint1 = 4 Or Nint1 = 6 Or Nint1 = 8 Or Nint1 = 10) Then
                    For n = 0 To Nint1 - 1
                        Yint_arr(n) = Yint_arr(n + 1)
                    Next n
                    ReDim Preserve Yint_arr(0 To Nint1 - 1)
                    Nint1 -= 1
                End If
            End If
            ' Crossings below the groundwater level xs_gwlevel are lifted to it, so a span lying
            ' wholly below it adds nothing.
            If TopAboveWater Then
                For n = 0 To Yint_arr.GetUpperBound(0)
                    Yint_arr(n) = Math.Max(Yint_arr(n), Yint)
                Next n
            End If

            ' A single crossing (upper bound 0) contributes nothing and the result stays 0.
            If Yint_arr.GetUpperBound(0) > 0 Then
                For n = 0 To Yint_arr.GetUpperBound(0) Step 2
                    dummy_value_N += Math.Abs(Yint_arr(n + 1) - Yint_arr(n)) * Wall_Width
                    RT_yN = SVE_RTneutral(usegd, XYBottom, Yint_arr(n), gsat, d0, stage, boring, wall, True, Kiuse, allnv, section, aSP, allRTLines)
                    RT_yNp1 = SVE_RTneutral(usegd, XYBottom, Yint_arr(n + 1), gsat, d0, stage, boring, wall, True, Kiuse, allnv, section, aSP, allRTLines)
                    ' The neutral values at the span's two ends are evaluated with XYBottom as the
                    ' x position and the crossing as the elevation.
                    dummy_value_N -= (Math.Abs(RT_yNp1 - RT_yN)) 'uplift water pressure along rt line is not positive into the soil mass
                Next
            End If
        End If
        dummy_value = dummy_value_N
        Return dummy_value
    End Function

    ''' <summary>
    ''' Returns a weight-based value at elevation XYBottom below the surface from Y_Surface. It sums
    ''' unit weight times thickness from that surface down to XYBottom, subtracts the (total - dry)
    ''' difference over parts between DENSITYTOP and the surface, divides by denom and subtracts
    ''' pore_water_force.
    ''' </summary>
    Public Function SVE_RTneutral(ByVal usegd As Integer, ByVal XYC As Double, ByVal XYBottom As Double, ByVal DENSITYTOP As Double, ByVal pore_water_force As Double, ByRef stage As StageListHelpers.StageSettings, ByRef boring As BoringHelpers.Boring, ByRef wall As WallAnalysis.RetainingWall, ByVal iswaterdefined As Boolean, ByVal Kiuse As Integer, ByRef allnv As List(Of EarthPressure.SoilLayer2), ByRef section As SummaryTableBuilder.DesignSection, ByRef slice As WallData, ByRef allRTLines As CountryLookup.ProjectModel) As Double
        Dim N_w As Integer
        Dim denom As Double, nPorewater_EL As Double
        Dim dummy_value As Double
        Dim nLayer0pw As Integer, nw As Integer, N0pw As Integer, Yc0 As Double, nlayers0Pw As Integer
        Dim nlayers0Y0 As Integer
        Dim n As Integer, Yn_top As Double, Yn_bot As Double, soil_buoy_wt As Double
        ' Kiuse = 1 and any Kiuse below 1 keep 86, while Kiuse of 2 or more uses WorkHandler.g /
        ' ProjectInfo.v.
        denom = 86
        Select Case Kiuse
            Case 1 : denom = 86
            Case Is >= 2 : denom = WorkHandler.g / section.ProjectInfo.v
        End Select

        nlayers0Pw = boring.Nlayers()
        nPorewater_EL = SurfaceCalculations.Y_Surface(usegd, XYC, stage, wall, slice, allRTLines)

        ' At or above the surface the value before the final water term is zero.
        If XYBottom >= nPorewater_EL Then
            dummy_value = d0
        Else
            If nlayers0Pw = 1 Then
                dummy_value = (nPorewater_EL - XYBottom) * allnv(boring.Layers(1).SoilTypeIndex).UnitWeightTotal / denom
                ' With one layer, the (total - dry) correction runs from the surface to DENSITYTOP
                ' when DENSITYTOP lies between XYBottom and the surface. It runs from XYBottom to
                ' DENSITYTOP when DENSITYTOP is below XYBottom.
                If DENSITYTOP < nPorewater_EL And XYBottom < DENSITYTOP Then dummy_value = dummy_value - (nPorewater_EL - DENSITYTOP) * (allnv(boring.Layers(1).SoilTypeIndex).UnitWeightTotal - allnv(boring.Layers(1).SoilTypeIndex).UnitWeightDry) / denom
                If DENSITYTOP < XYBottom Then
                    dummy_value = dummy_value - (XYBottom - DENSITYTOP) * (allnv(boring.Layers(1).SoilTypeIndex).UnitWeightTotal - allnv(boring.Layers(1).SoilTypeIndex).UnitWeightDry) / denom
                End If
                ' pore_water_force is subtracted after the division by denom, so it is not scaled.
                dummy_value = dummy_value - pore_water_force
            Else
                N0pw = 1
                nLayer0pw = 1
                nw = 1
                ' Each index ends as the last layer whose top is at or above its elevation: the
                ' surface for N0pw, XYBottom for nw and DENSITYTOP for nLayer0pw. Each defaults to
                ' 1.
                For N_w = 1 To nlayers0Pw
                    Yn_top = boring.Layers(N_w).EL
                    If nPorewater_EL <= Yn_top Then N0pw = N_w
                    If XYBottom < Yn_top Then nw = N_w
                    If DENSITYTOP < Yn_top Then nLayer0pw = N_w
                Next N_w
                dummy_value = d0
                ' Builds the total-weight column from layer 1's top down to XYBottom. Example:
                ' tops 10 and 6 with unit weights 20 and 18, and XYBottom = 4, give 4*20 + 2*18 =
                ' 116.
                If nw > 1 Then
                    For N_w = 1 To nw - 1
                        dummy_value = dummy_value + (boring.Layers(N_w).EL - boring.Layers(N_w + 1).EL) * allnv(boring.Layers(N_w).SoilTypeIndex).UnitWeightTotal
                    Next N_w
                    dummy_value = dummy_value + (boring.Layers(nw).EL - XYBottom) * allnv(boring.Layers(nw).SoilTypeIndex).UnitWeightTotal
                Else
                    dummy_value = dummy_value + (boring.Layers(nw).EL - XYBottom) * allnv(boring.Layers(nw).SoilTypeIndex).UnitWeightTotal
                End If
                ' The two adjustments move the column's start from layer 1's top to the surface: a
                ' surface above that top adds layer-1 weight, and one below it subtracts the
                ' column down to the surface.
                If nPorewater_EL > boring.Layers(1).EL Then dummy_value = dummy_value + (nPorewater_EL - boring.Layers(1).EL) * allnv(boring.Layers(1).SoilTypeIndex).UnitWeightTotal
                Yc0 = d0
                If nPorewater_EL < boring.Layers(1).EL Then
                    If N0pw > 1 Then
                        For N_w = 1 To N0pw - 1
                            Yc0 = Yc0 + (boring.Layers(N_w).EL - boring.Layers(N_w + 1).EL) * allnv(boring.Layers(N_w).SoilTypeIndex).UnitWeightTotal
                        Next N_w
                        Yc0 = Yc0 + (boring.Layers(N0pw).EL - nPorewater_EL) * allnv(boring.Layers(N0pw).SoilTypeIndex).UnitWeightTotal
                    Else
                        Yc0 = Yc0 + (boring.Layers(N0pw).EL - nPorewater_EL) * allnv(boring.Layers(N0pw).SoilTypeIndex).UnitWeightTotal
                    End If
                    dummy_value -= Yc0
                End If
                soil_buoy_wt = d0
                ' The (total - dry) difference is summed per layer over the part lying below the
                ' surface, above XYBottom and above DENSITYTOP. Each thickness is clamped at zero
                ' so layers outside that range add nothing.
                If DENSITYTOP < nPorewater_EL And XYBottom < nPorewater_EL Then ' there is submerged soil below water table
                    nlayers0Y0 = boring.Nlayers()
                    For n = 1 To nLayer0pw
                        If n < nlayers0Y0 Then
                            ' The last layer has no layer below it, so its band is bounded only by
                            ' DENSITYTOP and XYBottom.
                            Yn_bot = Math.Min(boring.Layers(n).EL, nPorewater_EL) - Math.Max(Math.Max(DENSITYTOP, boring.Layers(n + 1).EL), XYBottom)
                        Else
                            Yn_bot = Math.Min(boring.Layers(n).EL, nPorewater_EL) - Math.Max(DENSITYTOP, XYBottom)
                        End If
                        Yn_bot = Math.Max(Yn_bot, d0)
                        soil_buoy_wt = soil_buoy_wt + Yn_bot * (allnv(boring.Layers(n).SoilTypeIndex).UnitWeightTotal - allnv(boring.Layers(n).SoilTypeIndex).UnitWeightDry)
                    Next n
                    If nPorewater_EL > boring.Layers(1).EL Then
                        soil_buoy_wt = soil_buoy_wt + (nPorewater_EL - boring.Layers(1).EL) * (allnv(boring.Layers(1).SoilTypeIndex).UnitWeightTotal - allnv(boring.Layers(1).SoilTypeIndex).UnitWeightDry)
                    End If
                End If
                dummy_value = dummy_value - soil_buoy_wt
                ' The division comes after both the column and the difference are summed, so both
                ' are scaled by the same denom.
                dummy_value /= denom
                dummy_value -= pore_water_force
            End If
        End If
        ' A DENSITYTOP above the surface adds (DENSITYTOP - surface) times the first wall's
        ' Anchorage.g over denom. This applies even when the value was zero because XYBottom is
        ' above the surface.
        If iswaterdefined Then
            If DENSITYTOP > nPorewater_EL Then dummy_value = dummy_value + (DENSITYTOP - nPorewater_EL) * section.Walls(0).Anchorage.g / denom
        End If
        Return dummy_value
    End Function

End Module
