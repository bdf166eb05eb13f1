''' <summary>
''' Builds reinforcement strips across a footing or pile cap, integrates slab analysis results over
''' them, designs and places their bars, and checks punching shear around each pile. Strips are laid
''' in X and in Y: one is centred on each distinct pile column or row, gaps and edges are then
''' filled at a width taken from the cap thickness, and on non-rectangular outlines every strip is
''' cut to the footing path. CalculateStripsForFooting integrates moments and shears per segment and
''' load case, either from rigid-cap plots or from the FE pile group. It then sets capacities and
''' factored envelopes and writes the largest utilisation ratios back onto the footing.
''' Redesign_FootingReinforcement designs bars from the critical strips and rebuilds placed bars
''' through GenerateFootingCapBars. CalculatePunchingZones fills the perimeters that
''' CalculatePunchingCapacitiesAndChecks later reads, so it must run first.
''' </summary>
Module MOD_SlabStripGenerator
    ' PreferredReinforcements.Category: how the strip width over a pile is taken, in the order
    ' GetPileStripWidth lists the modes.
    Private Enum ePileCapStripMode
        ''' <summary>
        ''' The integer values are the ones compared against SlabDesignData.Category in
        ''' GetPileStripWidth; any category outside 0 to 3 keeps the base width passed in.
        ''' </summary>
        AutoPileDiameterPlus = 0
        AutoPileDiameter = 1
        UseBaseWidth = 2
        UseUserSelected = 3
    End Enum
    ' Footing.MaterialType: 0 concrete and 1 steel as the footing routines read them; rock next.
    Private Enum eMaterialType
        ''' <summary>
        ''' Only Rock is tested in this class: a rock footing loses its strips and skips punching
        ''' zones and checks.
        ''' </summary>
        Concrete = 0
        Steel = 1
        Rock = 2
    End Enum
    ' DesignSection.DeepFNDanalysisMode as the 3D view reads it: 0 single pile, 1 pile cap,
    ' 2 the FE (bridge) model.
    Private Enum eDeepFNDanalysisMode
        SinglePile = 0
        CAP_RIGID = 1
        CAP_FE_MESH = 2
    End Enum
    ' ConcreteSection.Type: 0 rectangle; 7 the circular section with a core (ReturnDescribeShape).
    Private Enum eConcreteSectionType
        Rectangular = 0
        ''' <summary>
        ''' Rectangular is the type given to every section built from a strip segment;
        ''' Circular_Composite_RC makes the punching outline come from the steel core of the pile
        ''' section.
        ''' </summary>
        Circular_Composite_RC = 7
    End Enum
    ' Placement of a bar: a leader starts at the offsets Length1/Length2, as the strip segments'
    ' offset placement.
    Private Enum ePlacemenType
        None = StripModel.StripSegment.PlacementNone
        ''' <summary>
        ''' GenerateBarsSlabStrip compares a pile strip segment's PlacementType with Leader; any
        ''' other value gets a full-length bar trimmed by its cover at both ends.
        ''' </summary>
        Leader = StripModel.StripSegment.PlacementOffset
    End Enum
    ' Footing.Shape: the rectangle (one plain polygon, Shape_Rect) first; the outlines after it
    ' (circle, triangle, hexagon, octagon, user) are not their bounding box.
    Private Enum eShape
        ''' <summary>
        ''' Only the rectangle code is named; GenerateFootingCapBars clips placed bars to the
        ''' outline for every Shape value greater than this one.
        ''' </summary>
        MonoPolygon = FootingModule.Footing.Shape_Rect
    End Enum
    ' Helical_Anchor.SectionType codes.
    Private Enum eHel_Pile_Section_type
        ''' <summary>
        ''' Compared with a helical anchor's SectionType when GenerateInitialPunchingZone chooses
        ''' the anchor outline.
        ''' </summary>
        Pipe = MOD_Helical.Helical_Anchor.SectionType_PIPE
    End Enum
    ' SteelBeamSection.Type: 1 the pipe (RescaleSteelPipe), 3 the round bar (ROUND/CIRCLE on load).
    Private Enum eSteelShape
        ''' <summary>
        ''' Both round steel types, the pipe and the solid bar, give a circular punching outline in
        ''' GenerateInitialPunchingZone; any other steel type gives a rectangle.
        ''' </summary>
        Pipe = 1
        CircularBar = 3
    End Enum
    ''' <summary>
    ''' Every member is Shared and the class keeps no state of its own, so each call works only on
    ''' the footing, design section and lists handed to it.
    ''' </summary>
    Public Class SlabStripGenerator

        ''' <summary>
        ''' Covers a rectangular footing centred on the origin with strips spanning the whole base.
        ''' With no piles, X-band strips and Y-band strips are laid across the full base at width W.
        ''' With piles, one strip is centred on each distinct pile X and each distinct pile Y and
        ''' tagged with its reference pile; gap strips and edge strips are then added around them.
        ''' The returned list holds the X-band strips first and the Y-band pile and edge strips
        ''' last.
        ''' </summary>
        Public Shared Function GenerateSlabStripsRect(ByRef f As FootingModule.Footing, Optional PrefWidth As Double = -1) As List(Of SlabStrip)
            Dim FT As FootingModule.Footing
            FT = f
            Dim myStrips As New List(Of SlabStrip)
            Dim W As Double

            ' W starts at the cap thickness and is raised to PrefWidth only when that is larger,
            ' so the default of -1 leaves the thickness in place. Example: thickness 0.6 and
            ' PrefWidth 1.0 give W = 1.0.
            W = FT.Thickness
            If PrefWidth > W Then W = PrefWidth
            If FT.Piles.Count = 0 Then
                ' The base spans half its width either side of the origin, so BaseWidthX 4 gives
                ' strips from -2 to 2; the top Y is passed before the bottom, so each X-band strip
                ' runs from +BaseWidthY/2 down to -BaseWidthY/2.
                myStrips.AddRange(GenerateStripsAtXintervals(-FT.BaseWidthX / 2, FT.BaseWidthX / 2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2, W))
                myStrips.AddRange(GenerateStripsAtYintervals(-FT.BaseWidthY / 2, FT.BaseWidthY / 2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2, W))

            Else
                Dim Xr As New List(Of Double)
                ' Sorted list of distinct pile X positions; each entry stands for one column of
                ' piles, and the loops below rely on the ascending order.
                Xr = GeneratePileXposList(FT)
                Dim columnIndices As New List(Of Integer)
                Dim rowIndices As New List(Of Integer)
                If Xr.Count > 0 Then

                    ' For each distinct X the first pile in Piles order that sits exactly on it is
                    ' recorded, so columnIndices(i) is the reference pile for Xr(i).
                    For i = 0 To Xr.Count - 1
                        For j = 0 To f.Piles.Count - 1
                            If f.Piles(j).localX = Xr(i) Then
                                columnIndices.Add(j)
                                Exit For

                            End If

                        Next

                    Next
                End If

                Dim Yr As New List(Of Double)
                Yr = GeneratePileYposList(FT)
                If Yr.Count > 0 Then

                    ' Same pairing for rows: rowIndices(i) is the first pile, in Piles order,
                    ' whose localY equals Yr(i).
                    For i = 0 To Yr.Count - 1
                        For j = 0 To f.Piles.Count - 1
                            If f.Piles(j).localY = Yr(i) Then
                                rowIndices.Add(j)
                                Exit For

                            End If

                        Next

                    Next
                End If


                ' Index of the strip just added, used to tag that strip with its reference pile.
                Dim iLastCenter As Integer = -1

                Dim x1 As Double
                Dim x2 As Double
                If Xr.Count > 0 Then
                    Dim pW As Double
                    ' The first column strip takes its width from GetPileStripWidth and is clipped
                    ' to the base edges. Example: a pile at X = -1.6 on a base 4 wide with pW 1.0
                    ' gives x1 = max(-2.1, -2) = -2 and x2 = -1.1, a strip 0.9 wide centred at
                    ' -1.55.
                    pW = GetPileStripWidth(f, columnIndices(0), W)
                    x1 = Xr(0) - 0.5 * pW
                    x1 = Math.Max(x1, -FT.BaseWidthX / 2)
                    x2 = Xr(0) + 0.5 * pW
                    x2 = Math.Min(x2, FT.BaseWidthX / 2)
                    myStrips.Add(GenerateStripAtX(x1, x2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2))
                    iLastCenter = myStrips.Count - 1
                    ' Pile-centred strips record the pile they serve (its plan point as RefPT, its
                    ' index in Piles and its name), so each strip can be traced back to that pile.
                    myStrips(iLastCenter).UsePileRef = True
                    myStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = f.Piles(columnIndices(0)).localX, .Y = f.Piles(columnIndices(0)).localY}
                    myStrips(iLastCenter).PileRefIndex = columnIndices(0)
                    myStrips(iLastCenter).PileRefTag = f.Piles(columnIndices(0)).GetPileName
                    ' A column whose X still lies inside the previous strip (Xr(i) <= x2) is
                    ' skipped, so close columns share one strip. Otherwise the new strip starts no
                    ' lower than the previous right edge, so strips never overlap. Example: with
                    ' x2 = -1.1, a pile at -0.8 is skipped; a pile at 0.0 with pW 1.0 gives x1 =
                    ' max(-1.1, -0.5) = -0.5 and x2 = 0.5.
                    For i = 1 To Xr.Count - 1
                        If Xr(i) > x2 Then
                            W = GetPileStripWidth(f, columnIndices(i), W)
                            x1 = Math.Max(x2, Xr(i) - 0.5 * pW)
                            x2 = Xr(i) + 0.5 * pW
                            x2 = Math.Min(x2, FT.BaseWidthX / 2)
                            ' Clipping at the right base edge can leave no width at all; such a
                            ' strip is not created.
                            If x2 > x1 Then
                                myStrips.Add(GenerateStripAtX(x1, x2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2))
                                iLastCenter = myStrips.Count - 1
                                myStrips(iLastCenter).UsePileRef = True
                                myStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = f.Piles(columnIndices(i)).localX, .Y = f.Piles(columnIndices(i)).localY}
                                myStrips(iLastCenter).PileRefIndex = columnIndices(i)
                                myStrips(iLastCenter).PileRefTag = f.Piles(columnIndices(i)).GetPileName
                            End If
                        End If


                    Next
                    ' At this point myStrips holds only pile-centred strips, so all of them are
                    ' flagged; the flag sends them down the pile-strip branch of
                    ' GenerateBarsSlabStrip.
                    For Each st In myStrips
                        st.IsPileStrip = True   'it is pile strip
                    Next
                End If

                x1 = -f.BaseWidthX / 2
                Dim dMin_X_Between_Strips As Double
                ' Gaps between neighbouring pile strips narrower than a quarter of W get no filler
                ' strips. Example: W 0.6 gives 0.15.
                dMin_X_Between_Strips = W / 4
                Dim MyTolProj As Double
                ' Smallest edge gap that still gets a strip: 0.25 in US units and 0.1 in any unit
                ' system whose enum value is above eUS.
                MyTolProj = 0.25
                If MOD_3D_Project.GeneralInfo().UnitSystem > eUnitSystem.eUS Then MyTolProj = 0.1
                If myStrips.Count > 1 Then
                    ' In VB the loop bound is evaluated once, so the gap strips appended inside
                    ' the loop are never visited; only neighbouring pile strips, which are in
                    ' ascending X, are compared. Example: a right edge at -1.1 and a next left
                    ' edge at -0.5 leave a gap of 0.6, which gets one strip 0.6 wide when W is
                    ' 0.6.
                    For IC = 0 To myStrips.Count - 2
                        x1 = myStrips(IC).StartNode.X + myStrips(IC).Width / 2
                        x2 = myStrips(IC + 1).StartNode.X - myStrips(IC + 1).Width / 2
                        If (x2 - x1 > dMin_X_Between_Strips) Then myStrips.AddRange(GenerateStripsAtXintervals(x1, x2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2, W))
                    Next
                End If

                ' The left edge strip covers from the base edge to the left edge of the first pile
                ' strip. It is skipped when the base edge already lies inside some strip, which
                ' happens when a pile strip was clipped to the edge.
                If myStrips.Count > 0 Then  'We need a strip from (-bx/2) to (a2(0)-width(0)/2)
                    x1 = -f.BaseWidthX / 2
                    x2 = myStrips(0).StartNode.X - myStrips(0).Width / 2
                    If Not XCoordinateAlreadyInStrips(myStrips, x1) Then

                        If (x2 - x1 > MyTolProj) Then myStrips.AddRange(GenerateStripsAtXintervals(x1, x2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2, W))
                    End If


                    ' The right edge gap starts at the largest right edge over every strip so far,
                    ' including the gap and left edge strips just appended, so the edge strips
                    ' never overlap them.
                    x1 = myStrips(0).StartNode.X + myStrips(0).Width / 2

                    For j = 0 To myStrips.Count - 1
                        x1 = Math.Max(x1, myStrips(j).StartNode.X + myStrips(j).Width / 2)
                    Next
                    x2 = FT.BaseWidthX / 2
                    If Not XCoordinateAlreadyInStrips(myStrips, x2) Then

                        If (x2 - x1 > MyTolProj) Then myStrips.AddRange(GenerateStripsAtXintervals(x1, x2, FT.BaseWidthY / 2, -FT.BaseWidthY / 2, W))
                    End If
                End If
                ' The Y direction repeats the same steps on rows. Row strips and edge strips go
                ' into myHorStrips, while the gap strips between rows go into myStrips. The edge
                ' checks below only look at myHorStrips, and the largest right edge there is still
                ' the last row strip, because gap strips lie between rows.
                Dim myHorStrips As New List(Of SlabStrip)
                If Yr.Count > 0 Then
                    Dim pW As Double
                    ' Example: a row at Y = 1.5 on a base 4 deep with pW 0.9 gives a band from
                    ' 1.05 to min(1.95, 2) = 1.95.
                    pW = GetPileStripWidth(f, rowIndices(0), W)
                    x1 = Yr(0) - 0.5 * pW
                    x1 = Math.Max(x1, -FT.BaseWidthY / 2)
                    x2 = Yr(0) + 0.5 * pW
                    x2 = Math.Min(x2, FT.BaseWidthY / 2)
                    ' GenerateStripAtY takes the Y band first and then the X span; the resulting
                    ' strip runs left to right at the band's middle Y.
                    myHorStrips.Add(GenerateStripAtY(x1, x2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2))
                    iLastCenter = myHorStrips.Count - 1
                    myHorStrips(iLastCenter).UsePileRef = True
                    myHorStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = f.Piles(rowIndices(0)).localX, .Y = f.Piles(rowIndices(0)).localY}
                    myHorStrips(iLastCenter).PileRefIndex = rowIndices(0)
                    myHorStrips(iLastCenter).PileRefTag = f.Piles(rowIndices(0)).GetPileName
                    For i = 1 To Yr.Count - 1

                        ' Same skip and no-overlap rule as for columns; here pW is recalculated
                        ' for each row's own reference pile before the band is placed.
                        If Yr(i) > (x2) Then
                            pW = GetPileStripWidth(f, rowIndices(i), W)
                            x1 = Math.Max(x2, Yr(i) - 0.5 * pW)
                            x2 = Yr(i) + 0.5 * pW
                            x2 = Math.Min(x2, FT.BaseWidthY / 2)
                            If x2 > x1 Then
                                myHorStrips.Add(GenerateStripAtY(x1, x2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2))
                                iLastCenter = myHorStrips.Count - 1
                                myHorStrips(iLastCenter).UsePileRef = True
                                myHorStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = f.Piles(rowIndices(i)).localX, .Y = f.Piles(rowIndices(i)).localY}
                                myHorStrips(iLastCenter).PileRefIndex = rowIndices(i)
                                myHorStrips(iLastCenter).PileRefTag = f.Piles(rowIndices(i)).GetPileName
                            End If


                        End If
                    Next
                    ' Only the row strips are flagged here; the X gap strips added earlier are not
                    ' touched by this loop.
                    For Each st In myHorStrips
                        st.IsPileStrip = True   'it is pile strip
                    Next
                End If

                ' Loop bound fixed at entry, as for columns; the Y gap strips land in myStrips, so
                ' they never enter this comparison.
                If myHorStrips.Count > 1 Then
                    For IC = 0 To myHorStrips.Count - 2
                        x1 = myHorStrips(IC).StartNode.Y + myHorStrips(IC).Width / 2
                        x2 = myHorStrips(IC + 1).StartNode.Y - myHorStrips(IC + 1).Width / 2
                        If (x2 - x1 > dMin_X_Between_Strips) Then myStrips.AddRange(GenerateStripsAtYintervals(x1, x2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2, W))
                    Next
                End If

                ' The bottom edge gap runs from -BaseWidthY/2 up to the lower edge of the first
                ' row strip, under the same inside-a-strip and MyTolProj tests as the left edge.
                If myHorStrips.Count > 0 Then  'We need a strip from (-by/2) to (a2(0)-width(0)/2)
                    x1 = -FT.BaseWidthY / 2
                    x2 = myHorStrips(0).StartNode.Y - myHorStrips(0).Width / 2
                    If Not YCoordinateAlreadyInStrips(myHorStrips, x1) Then
                        If (x2 - x1 > MyTolProj) Then myHorStrips.AddRange(GenerateStripsAtYintervals(x1, x2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2, W))
                    End If

                    ' The top edge gap starts at the highest upper edge among the row and bottom
                    ' edge strips.
                    x1 = myHorStrips(0).StartNode.Y + myHorStrips(0).Width / 2

                    For j = 0 To myHorStrips.Count - 1
                        x1 = Math.Max(x1, myHorStrips(j).StartNode.Y + myHorStrips(j).Width / 2)
                    Next
                    x2 = FT.BaseWidthY / 2
                    If Not YCoordinateAlreadyInStrips(myHorStrips, x2) Then

                        If (x2 - x1 > MyTolProj) Then myHorStrips.AddRange(GenerateStripsAtYintervals(x1, x2, -FT.BaseWidthX / 2, FT.BaseWidthX / 2, W))
                    End If

                End If


                ' Final order: the X-band pile, gap and edge strips, then the Y gap strips, then
                ' the Y-band row and edge strips.
                myStrips.AddRange(myHorStrips)
            End If
            Return myStrips
        End Function
        ''' <summary>
        ''' Width of the strip centred on pile iPILE, chosen by SlabDesignData.Category: cap
        ''' thickness plus pile diameter, pile diameter alone, cap thickness, or MaxSpacing; any
        ''' other category returns MyBaseWidth unchanged. Diameters come from GetDiameterBasic with
        ''' first argument 0 and are rounded to 3 decimals. Example: thickness 0.6 and diameter 0.3
        ''' in the first mode give 0.9.
        ''' </summary>
        Public Shared Function GetPileStripWidth(ByRef F As FootingModule.Footing, ByRef iPILE As Integer, ByVal MyBaseWidth As Double) As Double
            GetPileStripWidth = MyBaseWidth
            Select Case F.SlabDesignData.Category
                Case ePileCapStripMode.AutoPileDiameterPlus
                    Dim pD As Double
                    pD = F.Piles(iPILE).Element.MyPile.GetDiameterBasic(0, MOD_3D_Project.Project3D.GeneralInfo)
                    GetPileStripWidth = Math.Round(F.Thickness + pD, 3)
                Case ePileCapStripMode.AutoPileDiameter
                    GetPileStripWidth = Math.Round(F.Piles(iPILE).Element.MyPile.GetDiameterBasic(0, MOD_3D_Project.Project3D.GeneralInfo), 3)
                Case ePileCapStripMode.UseBaseWidth
                    GetPileStripWidth = F.Thickness
                Case ePileCapStripMode.UseUserSelected
                    ' In this mode the user's MaxSpacing value is used directly as the strip
                    ' width.
                    GetPileStripWidth = F.SlabDesignData.MaxSpacing
            End Select
        End Function
        ''' <summary>
        ''' Builds one strip for the band xmin..xMax that runs from Ytop down to YBot along the
        ''' band's middle X. The strip holds a single segment as wide as the band, and its
        ''' LocalRefDirectionRad is pi/2, against 0 for Y-band strips. Example: the band -2 to -1.1
        ''' gives a centre at -1.55 and a width of 0.9.
        ''' </summary>
        Public Shared Function GenerateStripAtX(ByRef xmin As Double, ByRef xMax As Double,
                                         ByRef Ytop As Double, ByRef YBot As Double) As SlabStrip
            Dim ls As New SlabStrip
            Dim myseg As StripModel.StripSegment
            ls.RefPT.X = 0.0#
            ls.RefPT.Y = 0.0#
            ls.RefPT.Z = 0.0#
            ' Direction pi/2 marks a strip running along Y; RefPT stays at the origin unless the
            ' caller replaces it with a pile point.
            ls.LocalRefDirectionRad = Math.PI / 2
            ls.StartNode.Y = Ytop
            ls.StartNode.X = 0.5 * (xmin + xMax)
            ls.EndNode.Y = YBot
            ls.EndNode.X = ls.StartNode.X
            ls.Width = xMax - xmin
            myseg = New StripModel.StripSegment(ls.StartNode, ls.EndNode, ls.Width)
            ls.Strips.Add(myseg)
            Return ls
        End Function

        ''' <summary>
        ''' Splits the band xmin..xMax into n equal strips, where n is the band width over MyWidth
        ''' converted to Integer and is at least 1. CType rounds to the nearest whole number, with
        ''' ties going to the even one, so strips come out near MyWidth but can be wider or
        ''' narrower. MyWidth must be positive: zero makes the ratio infinite and the conversion
        ''' throws OverflowException.
        ''' </summary>
        Public Shared Function GenerateStripsAtXintervals(ByRef xmin As Double, ByRef xMax As Double,
                                   ByRef Ytop As Double, ByRef YBot As Double,
                                   ByRef MyWidth As Double) As List(Of SlabStrip)
            Dim lstStrips As New List(Of SlabStrip)
            Dim n As Integer
            ' Example: a band 2.5 wide with MyWidth 0.6 gives 4.17, so n = 4 strips of 0.625; a
            ' band 0.2 wide gives 0, raised to 1 strip of 0.2.
            n = CType((xMax - xmin) / MyWidth, Integer)
            n = Math.Max(n, 1)
            Dim DX As Double = (xMax - xmin) / n
            Dim x1 As Double = xmin
            Dim x2 As Double

            ' Each edge is computed from xmin rather than by adding DX repeatedly, so rounding
            ' error does not build up across the strips.
            For i = 1 To n
                x1 = xmin + (i - 1) * DX
                x2 = xmin + (i) * DX
                lstStrips.Add(GenerateStripAtX(x1, x2, Ytop, YBot))
            Next

            Return lstStrips

        End Function
        ''' <summary>
        ''' Y counterpart of GenerateStripsAtXintervals: the same count rule on ymax - ymin, with
        ''' every strip spanning xLeft to xRight.
        ''' </summary>
        Public Shared Function GenerateStripsAtYintervals(ByRef ymin As Double, ByRef ymax As Double,
                                                  ByRef xLeft As Double, ByRef xRight As Double,
                                                  ByRef MyWidth As Double)
            Dim lststrips As New List(Of SlabStrip)
            Dim n As Integer
            n = CType((ymax - ymin) / MyWidth, Integer)
            n = Math.Max(n, 1)
            Dim DY As Double = (ymax - ymin) / n
            Dim y1 As Double
            Dim y2 As Double
            For i = 1 To n
                y1 = ymin + (i - 1) * DY
                y2 = ymin + (i) * DY
                lststrips.Add(GenerateStripAtY(y1, y2, xLeft, xRight))
            Next
            Return lststrips

        End Function
        ''' <summary>
        ''' Builds one strip for the band Ymin..Ymax running from xLEFT to xRIGHT at the band's
        ''' middle Y, with the band height as its width and a direction of 0.
        ''' </summary>
        Public Shared Function GenerateStripAtY(ByRef Ymin As Double, ByRef Ymax As Double,
                         ByRef xLEFT As Double, ByRef xRIGHT As Double) As SlabStrip
            Dim ls As New SlabStrip
            Dim myseg As StripModel.StripSegment
            ls.RefPT.X = 0.0#
            ls.RefPT.Y = 0.0#
            ls.RefPT.Z = 0.0#
            ls.LocalRefDirectionRad = 0.0#
            ls.StartNode.Y = 0.5 * (Ymin + Ymax)
            ls.StartNode.X = xLEFT
            ls.EndNode.Y = ls.StartNode.Y
            ls.EndNode.X = xRIGHT
            ls.Width = Ymax - Ymin
            myseg = New StripModel.StripSegment(ls.StartNode, ls.EndNode, ls.Width)
            ls.Strips.Add(myseg)
            Return ls
        End Function
        ''' <summary>
        ''' Collects each pile's localX, removes duplicates with ListRemoveDuplicates and sorts
        ''' ascending; an empty Piles gives an empty list. The strip builders walk this list from
        ''' left to right.
        ''' </summary>
        Public Shared Function GeneratePileXposList(ByRef F As FootingModule.Footing) As List(Of Double)
            GeneratePileXposList = New List(Of Double)
            For Each p In F.Piles
                GeneratePileXposList.Add(p.localX)
            Next
            ' Duplicates are removed before sorting, so each column appears once and the index
            ' pairing in the strip builders gives one strip per column.
            GeometryHelpers.ListRemoveDuplicates(GeneratePileXposList)
            GeneratePileXposList.Sort()
        End Function
        Public Shared Function GeneratePileYposList(ByRef F As FootingModule.Footing) As List(Of Double)
            GeneratePileYposList = New List(Of Double)
            For Each p In F.Piles
                GeneratePileYposList.Add(p.localY)
            Next
            GeometryHelpers.ListRemoveDuplicates(GeneratePileYposList)
            GeneratePileYposList.Sort()
        End Function
        ''' <summary>
        ''' True when xLocal lies within the X extent of any strip, edges included, taking each
        ''' strip as centred at StartNode.X with half its Width either side. That extent only fits
        ''' X-band strips, and the callers use it before any Y-band strip joins the list they pass.
        ''' </summary>
        Public Shared Function XCoordinateAlreadyInStrips(ByRef v As List(Of SlabStrip), ByRef xLocal As Double) As Boolean
            For Each st In v
                If (st.StartNode.X - st.Width / 2 <= xLocal And xLocal <= st.StartNode.X + st.Width / 2) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Y counterpart: true when yLocal lies within StartNode.Y plus or minus half the Width of
        ''' any strip in the list.
        ''' </summary>
        Public Shared Function YCoordinateAlreadyInStrips(ByRef v As List(Of SlabStrip), ByRef yLocal As Double) As Boolean
            For Each st In v
                If (st.StartNode.Y - st.Width / 2 <= yLocal And yLocal <= st.StartNode.Y + st.Width / 2) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Same layout as GenerateSlabStripsRect for footings of any outline. Its bounds are the
        ''' bounding box of the path from GeneratePathPTS, and every strip is cut to that path by
        ''' the _withPath builders. Those builders return Nothing when a band does not properly
        ''' cross the outline, so gap and edge calls can yield fewer strips than the band width
        ''' suggests. The starting width is the cap thickness.
        ''' </summary>
        Public Shared Function GenerateSlabAnyShape(ByRef F As FootingModule.Footing, Optional PrefWidth As Double = -1) As List(Of SlabStrip)
            Dim myStrips As New List(Of SlabStrip)
            Dim FT As FootingModule.Footing = F
            Dim MyBaseWidth As Double
            MyBaseWidth = FT.Thickness
            Dim Xmin As Double
            Dim Xmax As Double
            Dim Ymin As Double
            Dim Ymax As Double
            Dim xrec As Double()
            Dim yrect As Double()
            ' The outline comes back in xrec and yrect; its extremes form the bounding box that
            ' stands in for the base edges used by the rectangular version.
            FT.GeneratePathPTS(xrec, yrect, False, True)
            Xmin = GeometryHelpers.Array_FindMin(xrec)
            Xmax = GeometryHelpers.Array_FindMax(xrec)
            Ymax = GeometryHelpers.Array_FindMax(yrect)
            Ymin = GeometryHelpers.Array_FindMin(yrect)
            If F.Piles.Count = 0 Then
                ' GenerateStripsAtXintervalsWithPath takes Ymax before Ymin but hands them on as
                ' Ymin, Ymax to GenerateStripAtX_withPath.
                myStrips.AddRange(GenerateStripsAtXintervalsWithPath(Xmin, Xmax, Ymax, Ymin, MyBaseWidth, xrec, yrect))
                myStrips.AddRange(GenerateStripsAtYintervalsWithPath(Ymin, Ymax, Xmin, Xmax, MyBaseWidth, xrec, yrect))
            Else
                Dim Xr As New List(Of Double)
                ' Columns and rows are paired with their first matching pile exactly as in
                ' GenerateSlabStripsRect.
                Xr = GeneratePileXposList(FT)
                Dim columnIndices As New List(Of Integer)
                Dim rowIndices As New List(Of Integer)
                If Xr.Count > 0 Then

                    For i = 0 To Xr.Count - 1
                        For j = 0 To F.Piles.Count - 1
                            If F.Piles(j).localX = Xr(i) Then
                                columnIndices.Add(j)
                                Exit For

                            End If

                        Next

                    Next
                End If

                Dim Yr As New List(Of Double)
                Yr = GeneratePileYposList(FT)
                If Yr.Count > 0 Then

                    For i = 0 To Yr.Count - 1
                        For j = 0 To F.Piles.Count - 1
                            If F.Piles(j).localY = Yr(i) Then
                                rowIndices.Add(j)
                                Exit For

                            End If

                        Next

                    Next
                End If


                Dim iLastCenter As Integer = -1

                Dim x1 As Double
                Dim x2 As Double
                If Xr.Count > 0 Then
                    Dim pW As Double
                    pW = GetPileStripWidth(F, columnIndices(0), MyBaseWidth)
                    x1 = Xr(0) - 0.5 * pW
                    ' The pile band is clipped to the bounding box here; the outline cut inside
                    ' GenerateStripAtX_withPath then sets the strip's actual length.
                    x1 = Math.Max(x1, Xmin)
                    x2 = Xr(0) + 0.5 * pW
                    x2 = Math.Min(x2, Xmax)
                    Dim LS As SlabStrip
                    ' GenerateStripAtX_withPath takes the Y limits as yMin then yMax, which is the
                    ' reverse of the order used by GenerateStripAtX.
                    LS = GenerateStripAtX_withPath(x1, x2, Ymin, Ymax, xrec, yrect)
                    If LS IsNot Nothing Then myStrips.Add(LS)
                    iLastCenter = myStrips.Count - 1
                    myStrips(iLastCenter).UsePileRef = True
                    myStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = F.Piles(columnIndices(0)).localX, .Y = F.Piles(columnIndices(0)).localY}
                    myStrips(iLastCenter).PileRefIndex = columnIndices(0)
                    myStrips(iLastCenter).PileRefTag = F.Piles(columnIndices(0)).GetPileName

                    ' Same skip and no-overlap rule as the rectangular version; a band the outline
                    ' does not cross produces no strip and no pile tag.
                    For i = 1 To Xr.Count - 1
                        If Xr(i) > x2 Then
                            MyBaseWidth = GetPileStripWidth(F, columnIndices(i), MyBaseWidth)
                            x1 = Math.Max(x2, Xr(i) - 0.5 * pW)
                            x2 = Xr(i) + 0.5 * pW
                            x2 = Math.Min(x2, Xmax)
                            If x2 > x1 Then
                                Dim LS2 As SlabStrip
                                LS2 = GenerateStripAtX_withPath(x1, x2, Ymin, Ymax, xrec, yrect)
                                If LS2 IsNot Nothing Then
                                    myStrips.Add(LS2)
                                    iLastCenter = myStrips.Count - 1
                                    myStrips(iLastCenter).UsePileRef = True
                                    myStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = F.Piles(columnIndices(i)).localX, .Y = F.Piles(columnIndices(i)).localY}
                                    myStrips(iLastCenter).PileRefIndex = columnIndices(i)
                                    myStrips(iLastCenter).PileRefTag = F.Piles(columnIndices(i)).GetPileName

                                End If
                            End If
                        End If
                    Next
                    ' Only the pile strips exist in myStrips at this point, so they are the only
                    ' ones flagged.
                    For Each st In myStrips
                        st.IsPileStrip = True   'it is pile strip
                    Next
                End If

                x1 = Xmin
                Dim dMin_X_Between_Strips As Double
                ' Gaps narrower than a quarter of the current working width stay unfilled.
                dMin_X_Between_Strips = MyBaseWidth / 4
                Dim MyTolProj As Double
                MyTolProj = 0.25
                If MOD_3D_Project.GeneralInfo().UnitSystem > eUnitSystem.eUS Then MyTolProj = 0.1
                ' The loop bound is fixed at entry, so only neighbouring pile strips are compared;
                ' filler strips are cut to the outline and may be dropped.
                If myStrips.Count > 1 Then
                    For IC = 0 To myStrips.Count - 2
                        x1 = myStrips(IC).StartNode.X + myStrips(IC).Width / 2
                        x2 = myStrips(IC + 1).StartNode.X - myStrips(IC + 1).Width / 2
                        If (x2 - x1 > dMin_X_Between_Strips) Then
                            myStrips.AddRange(GenerateStripsAtXintervalsWithPath(x1, x2, Ymax, Ymin, MyBaseWidth, xrec, yrect))
                        End If
                    Next
                End If


                ' The left edge strips run from the bounding box minimum to the first pile strip
                ' and are skipped when Xmin already lies inside a strip.
                If myStrips.Count > 0 Then  'We need a strip from (xmin) to (a2(0)-width(0)/2)
                    x1 = Xmin
                    x2 = myStrips(0).StartNode.X - myStrips(0).Width / 2
                    If Not XCoordinateAlreadyInStrips(myStrips, x1) Then

                        If (x2 - x1 > MyTolProj) Then
                            myStrips.AddRange(GenerateStripsAtXintervalsWithPath(x1, x2, Ymax, Ymin, MyBaseWidth, xrec, yrect))
                        End If
                    End If


                    ' The right edge gap starts after the highest right edge among all strips
                    ' added so far.
                    x1 = myStrips(0).StartNode.X + myStrips(0).Width / 2

                    For j = 0 To myStrips.Count - 1
                        x1 = Math.Max(x1, myStrips(j).StartNode.X + myStrips(j).Width / 2)
                    Next
                    x2 = Xmax
                    If Not XCoordinateAlreadyInStrips(myStrips, x2) Then

                        If (x2 - x1 > MyTolProj) Then
                            myStrips.AddRange(GenerateStripsAtXintervalsWithPath(x1, x2, Ymax, Ymin, MyBaseWidth, xrec, yrect))
                        End If
                    End If
                End If  '.countGT0

                ' Rows repeat the same steps with GenerateStripAtY_withPath; as in the rectangular
                ' version, the gap strips between rows go to myStrips.
                Dim myHorStrips As New List(Of SlabStrip)
                If Yr.Count > 0 Then
                    Dim pW As Double
                    pW = GetPileStripWidth(F, rowIndices(0), MyBaseWidth)
                    x1 = Yr(0) - 0.5 * pW
                    x1 = Math.Max(x1, Ymin)
                    x2 = Yr(0) + 0.5 * pW
                    x2 = Math.Min(x2, Ymax)
                    Dim LS As SlabStrip
                    ' GenerateStripAtY_withPath takes the X span first and then the Y band.
                    LS = GenerateStripAtY_withPath(Xmin, Xmax, x1, x2, xrec, yrect)
                    If LS IsNot Nothing Then myHorStrips.Add(LS)
                    iLastCenter = myHorStrips.Count - 1
                    myHorStrips(iLastCenter).UsePileRef = True
                    myHorStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = F.Piles(rowIndices(0)).localX, .Y = F.Piles(rowIndices(0)).localY}
                    myHorStrips(iLastCenter).PileRefIndex = rowIndices(0)
                    myHorStrips(iLastCenter).PileRefTag = F.Piles(rowIndices(0)).GetPileName
                    For i = 1 To Yr.Count - 1

                        If Yr(i) > (x2) Then
                            pW = GetPileStripWidth(F, rowIndices(i), MyBaseWidth)
                            x1 = Math.Max(x2, Yr(i) - 0.5 * pW)
                            x2 = Yr(i) + 0.5 * pW
                            x2 = Math.Min(x2, Ymax)
                            If x2 > x1 Then
                                Dim LS2 As SlabStrip
                                LS2 = GenerateStripAtY_withPath(Xmin, Xmax, x1, x2, xrec, yrect)
                                If LS2 IsNot Nothing Then
                                    myHorStrips.Add(LS2)
                                    iLastCenter = myHorStrips.Count - 1
                                    myHorStrips(iLastCenter).UsePileRef = True
                                    myHorStrips(iLastCenter).RefPT = New SlabReinforcement.SlabPoint With {.X = F.Piles(rowIndices(i)).localX, .Y = F.Piles(rowIndices(i)).localY}
                                    myHorStrips(iLastCenter).PileRefIndex = rowIndices(i)
                                    myHorStrips(iLastCenter).PileRefTag = F.Piles(rowIndices(i)).GetPileName
                                End If
                            End If
                        End If
                    Next
                    For Each st In myHorStrips
                        st.IsPileStrip = True   'it is pile strip
                    Next
                End If

                ' Gaps between neighbouring row strips that are wider than a quarter of the
                ' working width are filled with strips cut to the outline.
                If myHorStrips.Count > 1 Then
                    For IC = 0 To myHorStrips.Count - 2
                        x1 = myHorStrips(IC).StartNode.Y + myHorStrips(IC).Width / 2
                        x2 = myHorStrips(IC + 1).StartNode.Y - myHorStrips(IC + 1).Width / 2
                        If (x2 - x1 > dMin_X_Between_Strips) Then
                            myStrips.AddRange(GenerateStripsAtYintervalsWithPath(x1, x2, Xmin, Xmax, MyBaseWidth, xrec, yrect))
                        End If
                    Next
                End If

                If myHorStrips.Count > 0 Then  'We need a strip from (ymin) to (a2(0)-width(0)/2)
                    x1 = Ymin
                    x2 = myHorStrips(0).StartNode.Y - myHorStrips(0).Width / 2
                    If Not YCoordinateAlreadyInStrips(myHorStrips, x1) Then
                        If (x2 - x1 > MyTolProj) Then
                            myHorStrips.AddRange(GenerateStripsAtYintervalsWithPath(x1, x2, Xmin, Xmax, MyBaseWidth, xrec, yrect))
                        End If
                    End If

                    x1 = myHorStrips(0).StartNode.Y + myHorStrips(0).Width / 2

                    For j = 0 To myHorStrips.Count - 1
                        x1 = Math.Max(x1, myHorStrips(j).StartNode.Y + myHorStrips(j).Width / 2)
                    Next
                    x2 = Ymax
                    If Not YCoordinateAlreadyInStrips(myHorStrips, x2) Then

                        If (x2 - x1 > MyTolProj) Then myHorStrips.AddRange(GenerateStripsAtYintervalsWithPath(x1, x2, Xmin, Xmax, MyBaseWidth, xrec, yrect))
                    End If

                End If


                ' X-band strips and Y gap strips come first, the row and edge strips of
                ' myHorStrips last.
                myStrips.AddRange(myHorStrips)
            End If

            Return myStrips
        End Function
        ''' <summary>
        ''' Splits a band into n strips with the same count rule as GenerateStripsAtXintervals and
        ''' cuts each strip to the outline x, y; strips the outline does not cross are dropped, so
        ''' fewer than n can come back.
        ''' </summary>
        Public Shared Function GenerateStripsAtXintervalsWithPath(ByRef xmin As Double, ByRef xMax As Double, ByRef Ymax As Double, ByRef Ymin As Double,
                                                   ByRef MyWidth As Double, ByRef x() As Double, ByRef y() As Double) As List(Of SlabStrip)

            Dim myStrips As New List(Of SlabStrip)
            Dim LS2 As SlabStrip
            Dim n As Integer
            n = CType((xMax - xmin) / MyWidth, Integer)
            n = Math.Max(n, 1)
            Dim DX As Double = (xMax - xmin) / n
            Dim x1 As Double = xmin
            Dim x2 As Double
            For i = 1 To n
                x1 = xmin + (i - 1) * DX
                x2 = xmin + (i) * DX

                ' The band's Y limits are passed as Ymin, Ymax, the order
                ' GenerateStripAtX_withPath expects.
                LS2 = GenerateStripAtX_withPath(x1, x2, Ymin, Ymax, x, y)

                If LS2 IsNot Nothing Then myStrips.Add(LS2)
            Next

            Return myStrips

        End Function
        ''' <summary>
        ''' Cuts a line through the middle of the band against the outline and turns the crossings
        ''' into segments. Crossings are taken in pairs, each pair being one stretch inside the
        ''' outline, so a concave outline can give one strip with several segments. Crossings on the
        ''' band's two edge lines only stretch the overall extent. Returns Nothing when the middle
        ''' line misses the outline or touches it once, or when its top crossing equals yMin.
        ''' </summary>
        Public Shared Function GenerateStripAtX_withPath(ByRef xmin As Double, ByRef xMax As Double,
                                                         ByRef yMin As Double, ByRef yMax As Double,
                                            ByRef x() As Double, ByRef y() As Double) As SlabStrip
            '' simule un PMM check comme en elements finis pour un point en compression, cad on trouve le segment du path à "gauche" du cap
            '' au niveau du poteau et on trouve egalement le segment à "droite du point

            Dim ls As New SlabStrip
            '********************************************************************************
            '*( cas special on fait que le point 1 soit inclu à l'intérieure du polygon     *
            '********************************************************************************
            Dim a1x() As Double
            Dim a1y() As Double
            ' The line runs from yMin - 1 to yMax + 1, so it reaches past the bounding box on both
            ' sides and catches every crossing.
            Dim xIntercept1 As Double = 0.5 * (xmin + xMax)
            Dim yIntercept1 As Double = yMax + 1
            Dim yIntercept2 As Double = yMin - 1
            ' False here means no crossing at all; a result with a single crossing (upper bound 0)
            ' only grazes the outline and cannot form a stretch.
            If Not GeometryHelpers.Path_Segment_Intersect_List(x, y, xIntercept1, yIntercept2, xIntercept1, yIntercept1, a1x, a1y) Then
                Return Nothing
            End If
            If a1y.GetUpperBound(0) = 0 Then Return Nothing
            Dim YT1 As Double
            Dim YB1 As Double
            YT1 = GeometryHelpers.Array_FindMax(a1y)
            YB1 = GeometryHelpers.Array_FindMin(a1y)
            ' A top crossing at yMin would leave a strip of zero height along the lower edge of
            ' the box.
            If YT1 = yMin Then Return Nothing

            Dim a2x() As Double
            Dim a2y() As Double
            ' The edge lines at xmin and xMax are cut the same way, but their crossings only widen
            ' YT1 and YB1; they add no segments.
            If GeometryHelpers.Path_Segment_Intersect_List(x, y, xmin, yIntercept2, xmin, yIntercept1, a2x, a2y) Then
                If a2x IsNot Nothing Then
                    YB1 = Math.Min(YB1, GeometryHelpers.Array_FindMin(a2y))
                    YT1 = Math.Max(YT1, GeometryHelpers.Array_FindMax(a2y))
                End If

            End If

            a2x = Nothing
            a2y = Nothing
            If GeometryHelpers.Path_Segment_Intersect_List(x, y, xMax, yIntercept2, xMax, yIntercept1, a2x, a2y) Then
                If a2x IsNot Nothing Then
                    YB1 = Math.Min(YB1, GeometryHelpers.Array_FindMin(a2y))
                    YT1 = Math.Max(YT1, GeometryHelpers.Array_FindMax(a2y))
                End If
            End If
            ls.RefPT.X = 0.0#
            ls.RefPT.Y = 0.0#
            ls.RefPT.Z = 0.0#
            ls.LocalRefDirectionRad = Math.PI / 2
            ' These nodes first span the whole extent; the loop below overwrites them with each
            ' segment's ends, so afterwards they hold the last segment.
            ls.StartNode.Y = YT1
            ls.StartNode.X = xIntercept1
            ls.EndNode.Y = YB1
            ls.EndNode.X = ls.StartNode.X
            ls.Width = xMax - xmin

            ' The first crossing is raised to at least YT1 and the last lowered to at most YB1, so
            ' the outer segment ends reach the extent found on the edge lines.
            a1y(0) = Math.Max(a1y(0), YT1)
            a1y(a1y.GetUpperBound(0)) = Math.Min(a1y(a1y.GetUpperBound(0)), YB1)

            ' Crossings are paired as 0-1, 2-3 and so on, each pair becoming one segment; an odd
            ' trailing crossing is left out by the Exit For. Example: crossings 3, 1, -1, -3
            ' across a U-shaped outline give the segments 3 to 1 and -1 to -3.
            For i = 0 To a1y.GetUpperBound(0) Step 2
                If i + 1 > a1y.Count - 1 Then Exit For

                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                With N1
                    .X = xIntercept1
                    .Y = a1y(i)


                End With
                With N2
                    .X = xIntercept1
                    .Y = a1y(i + 1)
                End With
                ' Clones keep each segment's nodes separate from the strip's own nodes, which are
                ' replaced again on the next pass.
                ls.StartNode = N1.Clone
                ls.EndNode = N2.Clone
                Dim myseg As New StripModel.StripSegment(ls.StartNode, ls.EndNode, ls.Width)
                ls.Strips.Add(myseg)

            Next

            Return ls

        End Function

        ''' <summary>
        ''' Y counterpart: splits ymin..ymax into n bands with the same count rule and keeps only
        ''' the strips GenerateStripAtY_withPath returns.
        ''' </summary>
        Public Shared Function GenerateStripsAtYintervalsWithPath(ByRef ymin As Double, ByRef ymax As Double,
                                                   ByRef xMIN As Double, ByRef xMAX As Double,
                                       ByRef MyWidth As Double, ByRef x() As Double, ByRef y() As Double) As List(Of SlabStrip)

            Dim myStrips As New List(Of SlabStrip)
            Dim LS2 As SlabStrip
            Dim n As Integer
            n = CType((ymax - ymin) / MyWidth, Integer)
            n = Math.Max(n, 1)
            Dim DY As Double = (ymax - ymin) / n
            Dim y1 As Double
            Dim y2 As Double

            For i = 1 To n
                y1 = ymin + (i - 1) * DY
                y2 = ymin + (i) * DY
                LS2 = GenerateStripAtY_withPath(xMIN, xMAX, y1, y2, x, y)

                If LS2 IsNot Nothing Then myStrips.Add(LS2)
            Next

            Return myStrips
        End Function

        ''' <summary>
        ''' Horizontal counterpart of GenerateStripAtX_withPath. It cuts a line at the band's middle
        ''' Y against the outline and pairs the X crossings into segments, widening the extent with
        ''' crossings on the lines y = yMin and y = yMax. Returns Nothing when there are no
        ''' crossings or only one, or when the widened extent has zero length.
        ''' </summary>
        Public Shared Function GenerateStripAtY_withPath(ByRef xmin As Double, ByRef xMax As Double,
                                 ByRef yMin As Double, ByRef yMax As Double,
                                 ByRef x() As Double, ByRef y() As Double) As SlabStrip
            Dim ls As New SlabStrip
            '********************************************************************************
            '*( cas special on fait que le point 1 soit inclu à l'intérieure du polygone     *
            '********************************************************************************
            Dim a1x() As Double
            Dim a1y() As Double
            ' The line runs from xmin - 1 to xMax + 1 so it always reaches past the bounding box.
            Dim yIntercept1 As Double = 0.5 * (yMin + yMax)
            Dim xIntercept1 As Double = xmin - 1
            Dim xIntercept2 As Double = xMax + 1
            If Not GeometryHelpers.Path_Segment_Intersect_List(x, y, xIntercept1, yIntercept1, xIntercept2, yIntercept1, a1x, a1y) Then
                Return Nothing
            End If

            ' A single crossing only grazes the outline, so no stretch inside it can be formed.
            If a1y.GetUpperBound(0) = 0 Then Return Nothing
            Dim XR1 As Double = GeometryHelpers.Array_FindMax(a1x)
            Dim XL1 As Double = GeometryHelpers.Array_FindMin(a1x)
            Dim a2x() As Double
            Dim a2y() As Double
            ' Crossings with the band's lower and upper edge lines widen XL1 and XR1 but add no
            ' segments.
            If GeometryHelpers.Path_Segment_Intersect_List(x, y, xIntercept1, yMin, xIntercept2, yMin, a2x, a2y) Then
                If a2x IsNot Nothing Then
                    XL1 = Math.Min(XL1, GeometryHelpers.Array_FindMin(a2x))
                    XR1 = Math.Max(XR1, GeometryHelpers.Array_FindMax(a2x))
                End If

            End If
            a2x = Nothing
            a2y = Nothing
            If GeometryHelpers.Path_Segment_Intersect_List(x, y, xIntercept1, yMax, xIntercept2, yMax, a2x, a2y) Then
                If a2x IsNot Nothing Then
                    XL1 = Math.Min(XL1, GeometryHelpers.Array_FindMin(a2x))
                    XR1 = Math.Max(XR1, GeometryHelpers.Array_FindMax(a2x))
                End If
            End If
            ' Equal extremes mean the band touches the outline at a single X only.
            If XL1 = XR1 Then Return Nothing
            ls.RefPT.X = 0.0#
            ls.RefPT.Y = 0.0#
            ls.RefPT.Z = 0.0#
            ls.LocalRefDirectionRad = 0.0#
            ls.StartNode.Y = yIntercept1
            ls.StartNode.X = XL1
            ls.EndNode.Y = yIntercept1
            ls.EndNode.X = ls.StartNode.X
            ls.Width = yMax - yMin
            a1x(0) = Math.Max(a1x(0), XR1)
            a1x(a1x.GetUpperBound(0)) = Math.Min(a1x(a1x.GetUpperBound(0)), XL1)
            ' Crossings are paired 0-1, 2-3 and so on into segments along X at the band's middle
            ' Y; an odd trailing crossing is left out.
            For i = 0 To a1x.GetUpperBound(0) Step 2
                If i + 1 > a1x.Count - 1 Then Exit For
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                With N1
                    .X = a1x(i)
                    .Y = yIntercept1

                End With
                With N2
                    .X = a1x(i + 1)
                    .Y = yIntercept1
                End With
                ls.StartNode = N1.Clone
                ls.EndNode = N2.Clone
                Dim myS As New StripModel.StripSegment(ls.StartNode, ls.EndNode, ls.Width)
                ls.Strips.Add(myS)

            Next


            Return ls
        End Function

        ''' <summary>
        ''' For each strip segment this integrates moments and shears for every load case, gives all
        ''' segments capacities, and builds factored envelopes and utilisation ratios. A strip's
        ''' RAT_STR_MCAP and RAT_STR_VCAP are the largest over its segments. The footing-wide maxima
        ''' go to SecondaryMoment (moment) and SlabOffsetZ (shear), with ExtraDepth the larger of
        ''' the two. Each step's exceptions are collected in myResults so that a failing segment
        ''' does not stop the rest.
        ''' </summary>
        Public Shared Sub CalculateStripsForFooting(ByRef F As FootingModule.Footing, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByVal IndxFT As Integer)
            '*( Calculate obtains the maximum moments (factored) etc. from the results by considering the minimum and maximum design cases.*
            '(  Results are stored within each class                                                 *
            '*************************************************************************************************
            Dim myResults As New List(Of String)
            Dim RatMaxMoment As Double = 0.0
            Dim RatmaxSHEAR As Double = 0
            ' A rock footing loses all its strips and nothing is computed.
            If F.MaterialType = eMaterialType.Rock Then
                F.SlabStrips.Clear()
                Exit Sub
            End If
            For Each s In F.SlabStrips
                s.RAT_STR_MCAP = 0.0
                s.RAT_STR_VCAP = 0.0
                For Each w In s.Strips
                    Try
                        ' CAP_RIGID reads the footing's pile spring plots; CAP_FE_MESH reads the
                        ' FE pile group at IndxFT. In any other mode no moments are computed and
                        ' the segment keeps whatever RES it already held.
                        If DS.DeepFNDanalysisMode = eDeepFNDanalysisMode.CAP_RIGID Then
                            CalculateMomentsForStripSegment(w, F.PileSprings, MyI, F)

                        ElseIf DS.DeepFNDanalysisMode = eDeepFNDanalysisMode.CAP_FE_MESH Then
                            CalculateMomentsForStripSegmentFE(w, DS.systematicFEMmodel.pilegroups(IndxFT), MyI, F)

                        End If

                        ' Capacities must be on the current segment's newly built results before
                        ' CalculateMaxMinFactoredForSlabStripSegment reads McapTop, McapBot and
                        ' Vcap.
                        SetStripSegmentUltimateMomentCapacitiesForFooting(F, DS)

                    Catch ex As Exception
                        myResults.Add(ex.ToString)
                    End Try
                    ' Run in its own Try, so envelopes are still formed when the moment or
                    ' capacity step failed.
                    Try
                        CalculateMaxMinFactoredForSlabStripSegment(w, DS)
                    Catch ex As Exception
                        myResults.Add(ex.ToString)
                    End Try
                    ' Ratios are only ever raised, so they stay at 0 for strips whose segments
                    ' produced no results.
                    s.RAT_STR_MCAP = Math.Max(s.RAT_STR_MCAP, w.RSTR_MAX_M)
                    s.RAT_STR_VCAP = Math.Max(s.RAT_STR_VCAP, w.RSTR_MAX_V)
                    RatMaxMoment = Math.Max(RatMaxMoment, s.RAT_STR_MCAP)
                    RatmaxSHEAR = Math.Max(RatmaxSHEAR, s.RAT_STR_VCAP)

                Next
            Next
            ' The footing-level fields receive the largest moment ratio and the largest shear
            ' ratio over every strip.
            F.SecondaryMoment = RatMaxMoment
            F.SlabOffsetZ = RatmaxSHEAR
            F.ExtraDepth = Math.Max(F.SecondaryMoment, F.SlabOffsetZ)

        End Sub
        ''' <summary>
        ''' Rebuilds the segment's results with one StripResults per plot in R, each holding n
        ''' stations between N1global and N2global. Only load cases active on the footing are
        ''' integrated; the others keep their reset values. F.IsActive must have at least as many
        ''' entries as R.
        ''' </summary>
        Public Shared Sub CalculateMomentsForStripSegment(ByRef o As StripModel.StripSegment, ByRef R As List(Of DeformationPlotHelpers.DeformationPlot),
                                                   ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef F As FootingModule.Footing)
            '*( Calculate the results of the slab strip segment coordinates and results                           *
            '(  These results are used to design longitudinal and transverse reinforcement                         *
            '*************************************************************************************************
            Dim myL As Double
            myL = Node_DistancePlan(o.StartNode, o.EndNode)
            Dim DX As Double = 0.25
            ' n is the plan length over 0.25, rounded, and at least 4. Example: a length of 3.1
            ' gives 12.4, so 12 stations.
            Dim n As Integer = CType(myL / DX, Integer)
            n = Math.Max(n, 4)

            Dim iMax As Integer = R.Count - 1
            o.RES.Clear()
            Dim i As Integer
            ' The result list is cleared first, so o.RES(i) lines up with plot R(i) and load case
            ' i.
            For i = 0 To iMax
                Dim SSR As New StripModel.StripResults
                SSR.Reset(n)   'pass the 4 node coordinates for the segment results
                'now read the Res values and update the coordinates
                SSR.SetCoordinates(o.N1global, o.N2global, n)
                o.RES.Add(SSR)
            Next
            Dim ii As Integer
            For i = 0 To iMax  'iMax  loadcases
                If F.IsActive(i) Then
                    ii = Math.Min(i, R.Count - 1)
                    GetSlabStripSegmentTotalMoments(o.RES(i), o.Width, DX, R(ii))
                End If
            Next

        End Sub
        ''' <summary>
        ''' Same as CalculateMomentsForStripSegment, but the number of load cases follows the
        ''' footing's IsActive array, and the load case index i goes to the FE slab lookups.
        ''' </summary>
        Public Shared Sub CalculateMomentsForStripSegmentFE(ByRef o As StripModel.StripSegment, ByRef R As FEpilegroup3D,
                                                    ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef F As FootingModule.Footing)
            '*( Calculate the results of the slab strip segment coordinates and results                           *
            '(  These results are used to design longitudinal and transverse reinforcement                         *
            '*************************************************************************************************

            Dim myL As Double
            myL = Node_DistancePlan(o.StartNode, o.EndNode)
            Dim DX As Double = 0.25
            Dim n As Integer = CType(myL / DX, Integer)
            n = Math.Max(n, 4)

            ' The upper bound of IsActive sets the number of results, so RES(i) matches load case
            ' i.
            Dim Lcs As Integer = F.IsActive.GetUpperBound(0)

            o.RES.Clear()
            Dim i As Integer
            For i = 0 To Lcs
                Dim SSR As New StripModel.StripResults
                SSR.Reset(n)   'pass the 4 node coordinates for the segment results
                'now read the Res values and update the coordinates
                SSR.SetCoordinates(o.N1global, o.N2global, n)
                o.RES.Add(SSR)
            Next

            For i = 0 To Lcs  'iMax  loadcases
                If F.IsActive(i) Then
                    GetSlabStripSegmentTotalMomentsFE(o.RES(i), o.Width, DX, R, i)
                End If
            Next

        End Sub

        Public Shared Sub GetSlabStripSegmentTotalMoments(ByRef o As StripModel.StripResults,
                                        ByRef Width As Double, ByRef DX As Double, ByRef R As DeformationPlotHelpers.DeformationPlot)

            '!( Get Moments of strip by integration of the slab analysis results,   *
            '(     Only moments are integrated in this section considering contributions from shear and torsion
            '(  the integration is done at distances every DX, up to 0.5 width             *
            '(  for every integration point, also Shear in strip direction is added to moment          *
            '( Add also contributions of shear in both directions normal and parallel to the strip          *
            '(  The results are the section total moments at the centerline of the strip including shear    *
            Dim iMax As Integer
            iMax = o.XCoordinates.GetUpperBound(0)

            Dim Ang As Double
            ' The angle is taken from the last station to the first; AngDirN turns it by a quarter
            ' turn to give the offset direction across the strip.
            Ang = FindAnglefromX(o.XCoordinates(iMax), o.YCoordinates(iMax), o.XCoordinates(0), o.YCoordinates(0))
            '** Compute used width
            If Math.Round(Ang, 0) = 0.0 Then Ang = Ang
            Dim AngDirN As Double
            AngDirN = (Ang + Math.PI / 2)
            Dim N As Integer
            ' N is half the width over DX, rounded and at least 1, so each side gets about one
            ' line per DX.
            N = CType((0.5 * Width / DX), Integer)
            N = Math.Max(N, 1)
            Dim NL As New List(Of StripModel.StripResults)
            Dim j As Integer
            ' The first loop places lines in direction AngDirN, starting at Width/2 for j = 0 and
            ' moving inward in steps of Width/(2N).
            For j = 0 To N - 1
                Dim SSRL As New StripModel.StripResults
                SSRL.Reset(iMax)
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1 = o.N1global.Clone
                N2 = o.N2global.Clone
                Dim Delta As Double
                Delta = (N - j) * Width / (2 * N)
                N1 = OffSetNode3DRad(N1, Delta, AngDirN, 0.0)
                N2 = OffSetNode3DRad(N2, Delta, AngDirN, 0.0)
                SSRL.SetCoordinates(N1, N2, iMax)
                NL.Add(SSRL)
            Next
            Dim k As Integer
            ' The second loop adds the unshifted centre line for k = 0, then lines offset by k
            ' steps in direction -AngDirN out to Width/2.
            For k = 0 To N
                Dim SSRL As New StripModel.StripResults
                SSRL.Reset(iMax)
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1 = o.N1global.Clone
                N2 = o.N2global.Clone
                Dim Delta As Double
                Delta = k * Width / (2 * N)
                '**Offset first the points
                If k > 0 Then
                    N1 = OffSetNode3DRad(N1, Delta, -AngDirN, 0.0)
                    N2 = OffSetNode3DRad(N2, Delta, -AngDirN, 0.0)
                End If
                SSRL.SetCoordinates(N1, N2, iMax)
                NL.Add(SSRL)

            Next


            ' Each line's stations are sampled against the plot, which fills their Mxx and Shears
            ' per unit width.
            For Each myR In NL
                Call GetSlabStripSegmentMoment(myR, R)
            Next

            ' Trapezoid rule: yy is the plan gap between neighbouring lines, measured at their
            ' first stations, and it multiplies the mean of their values. Example: values of 10
            ' and 14 with a gap of 0.25 add 3.0.
            For j = 0 To NL.Count - 2

                Dim yy As Double
                yy = Node_DistancePlan(NL(j).N1global, NL(j + 1).N1global)
                For i = 0 To iMax
                    Dim DmyMxx As Double
                    Dim DmyVxx As Double
                    DmyMxx = yy * 0.5 * (NL(j).Mxx(i) + NL(j + 1).Mxx(i))
                    DmyVxx = yy * 0.5 * (NL(j).Shears(i) + NL(j + 1).Shears(i))
                    o.Mxx(i) += DmyMxx
                    o.Shears(i) += DmyVxx

                Next
            Next
            ' Station envelope for this load case; CalculateMaxMinFactoredForSlabStripSegment
            ' later scales it by the load factor.
            o.Mmax = GeometryHelpers.Array_FindMax(o.Mxx)
            o.Mmin = GeometryHelpers.Array_FindMin(o.Mxx)
            o.Vmax = GeometryHelpers.Array_FindMax(o.Shears)
            o.Vmin = GeometryHelpers.Array_FindMin(o.Shears)
        End Sub
        ''' <summary>
        ''' Same width integration as GetSlabStripSegmentTotalMoments, but the samples come from the
        ''' FE slab results for load case MyN.
        ''' </summary>
        Public Shared Sub GetSlabStripSegmentTotalMomentsFE(ByRef o As StripModel.StripResults,
                                        ByRef Width As Double, ByRef DX As Double, ByRef R As FEpilegroup3D,
                                        ByRef MyN As Integer)

            '!( Get Moments of strip by integration of the slab analysis results,   *
            '(     Only moments are integrated in this section considering contributions from shear and torsion
            '(  the integration is done at distances every DX, up to 0.5 width             *
            '(  for every integration point, also Shear in strip direction is added to moment          *
            '( Add also contributions of shear in both directions normal and parallel to the strip          *
            '(  The results are the section total moments at the centerline of the strip including shear    *
            Dim iMax As Integer
            iMax = o.XCoordinates.GetUpperBound(0)

            Dim Ang As Double
            Ang = FindAnglefromX(o.XCoordinates(iMax), o.YCoordinates(iMax), o.XCoordinates(0), o.YCoordinates(0))
            '** Compute used width
            If Math.Round(Ang, 0) = 0.0 Then Ang = Ang
            Dim AngDirN As Double
            AngDirN = (Ang + Math.PI / 2)
            Dim N As Integer
            N = CType((0.5 * Width / DX), Integer)
            N = Math.Max(N, 1)
            Dim NL As New List(Of StripModel.StripResults)
            Dim j As Integer
            For j = 0 To N - 1
                Dim SSRL As New StripModel.StripResults
                SSRL.Reset(iMax)
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1 = o.N1global.Clone
                N2 = o.N2global.Clone
                Dim Delta As Double
                Delta = (N - j) * Width / (2 * N)
                N1 = OffSetNode3DRad(N1, Delta, AngDirN, 0.0)
                N2 = OffSetNode3DRad(N2, Delta, AngDirN, 0.0)
                SSRL.SetCoordinates(N1, N2, iMax)

                NL.Add(SSRL)
            Next
            Dim k As Integer
            For k = 0 To N
                Dim SSRL As New StripModel.StripResults
                SSRL.Reset(iMax)
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1 = o.N1global.Clone
                N2 = o.N2global.Clone
                Dim Delta As Double
                Delta = k * Width / (2 * N)
                '**Offset first the points
                If k > 0 Then
                    N1 = OffSetNode3DRad(N1, Delta, -AngDirN, 0.0)
                    N2 = OffSetNode3DRad(N2, Delta, -AngDirN, 0.0)
                End If
                SSRL.SetCoordinates(N1, N2, iMax)

                NL.Add(SSRL)

            Next

            For Each myR In NL
                Call GetSlabStripSegmentMomentFE(myR, R, MyN)
            Next
            For j = 0 To NL.Count - 2
                Dim yy As Double
                yy = Node_DistancePlan(NL(j).N1global, NL(j + 1).N1global)
                For i = 0 To iMax
                    Dim DmyMxx As Double
                    Dim DmyVxx As Double
                    DmyMxx = yy * 0.5 * (NL(j).Mxx(i) + NL(j + 1).Mxx(i))
                    DmyVxx = yy * 0.5 * (NL(j).Shears(i) + NL(j + 1).Shears(i))
                    o.Mxx(i) += DmyMxx
                    o.Shears(i) += DmyVxx

                Next

            Next
            o.Mmax = GeometryHelpers.Array_FindMax(o.Mxx)
            o.Mmin = GeometryHelpers.Array_FindMin(o.Mxx)
            o.Vmax = GeometryHelpers.Array_FindMax(o.Shears)
            o.Vmin = GeometryHelpers.Array_FindMin(o.Shears)
        End Sub
        ''' <summary>
        ''' At each station this reads Mxx, Myy, qx and qy from the plot and resolves them onto the
        ''' strip direction Ang, taken from the first station to the last.
        ''' </summary>
        Public Shared Sub GetSlabStripSegmentMoment(ByRef o As StripModel.StripResults,
                                        ByRef R As DeformationPlotHelpers.DeformationPlot)

            Dim iMax As Integer
            iMax = o.XCoordinates.GetUpperBound(0)
            Dim Ang As Double
            Ang = FindAnglefromX(o.XCoordinates(0), o.YCoordinates(0), o.XCoordinates(iMax), o.YCoordinates(iMax))
            '** Compute used width
            Dim bf As Double
            Dim qn As Double
            For i = 0 To iMax
                bf = CDbl(R.getMxxslabValue(o.XCoordinates(i), o.YCoordinates(i)))
                qn = CDbl(R.getMyyslabValue(o.XCoordinates(i), o.YCoordinates(i)))
                Dim q1 As Double
                Dim q2 As Double
                q1 = CDbl(R.getqxslabValue(o.XCoordinates(i), o.YCoordinates(i)))
                q2 = CDbl(R.getqyslabValue(o.XCoordinates(i), o.YCoordinates(i)))
                ' Moment = -Mxx·cos + Myy·sin and shear = qx·cos + qy·sin. Example: a strip along
                ' X (Ang 0) takes -Mxx and qx; a strip along Y (Ang pi/2) takes Myy and qy.
                o.Mxx(i) = -bf * Math.Cos(Ang) + qn * Math.Sin(Ang)
                o.Shears(i) = q1 * Math.Cos(Ang) + q2 * Math.Sin(Ang)
            Next

        End Sub
        ''' <summary>
        ''' FE counterpart of GetSlabStripSegmentMoment: it resolves the FE slab moments and shears
        ''' for load case MyN with the same cos/sin rule.
        ''' </summary>
        Public Shared Sub GetSlabStripSegmentMomentFE(ByRef o As StripModel.StripResults,
                                        ByRef R As FEpilegroup3D, ByRef MyN As Integer)

            Dim iMax As Integer
            iMax = o.XCoordinates.GetUpperBound(0)
            Dim Ang As Double
            Ang = FindAnglefromX(o.XCoordinates(0), o.YCoordinates(0), o.XCoordinates(iMax), o.YCoordinates(iMax))
            '** Compute used width
            Dim bf As Double
            Dim qn As Double
            For i = 0 To iMax
                bf = CDbl(R.slab.getMxslabValue(MyN, o.XCoordinates(i), o.YCoordinates(i)))
                qn = CDbl(R.slab.getMyslabValue(MyN, o.XCoordinates(i), o.YCoordinates(i)))
                Dim q1 As Double
                Dim q2 As Double
                q1 = CDbl(R.slab.getQxslabValue(MyN, o.XCoordinates(i), o.YCoordinates(i)))
                q2 = CDbl(R.slab.getQyslabValue(MyN, o.XCoordinates(i), o.YCoordinates(i)))
                o.Mxx(i) = -bf * Math.Cos(Ang) + qn * Math.Sin(Ang)
                o.Shears(i) = q1 * Math.Cos(Ang) + q2 * Math.Sin(Ang)
            Next

        End Sub
        ''' <summary>
        ''' Builds factored envelopes over all of the segment's load cases and updates its
        ''' utilisation ratios after each case. Every envelope starts at zero, so MmaxU stays at or
        ''' above 0, MminU at or below 0, and VmaxU at or above 0.
        ''' </summary>
        Public Shared Sub CalculateMaxMinFactoredForSlabStripSegment(ByRef o As StripModel.StripSegment, ByRef DS As SummaryTableBuilder.DesignSection)
            '*( Calculates the maximum and minimum factored slab strip segment analysis results,              *
            '(  These results are used to design longitudinal and transverse reinforcement                         *
            '*************************************************************************************************
            Dim NR As Integer = DS.GetNumberOfStages
            Dim myIndex As Integer
            ' Envelopes and ratios are reset here, so each call reflects only the current RES.
            o.MmaxU = 0.0#
            o.MminU = 0.0#
            o.VmaxU = 0.0#
            o.RSTR_MAX_M = 0.0
            o.RSTR_MAX_V = 0.0
            o.MmaxUglobal = 0.0#
            o.MminUglobal = 0.0#
            o.VmaxUglobal = 0.0#
            For i = 0 To o.RES.Count - 1

                myIndex = Math.Min(i, NR)
                Dim MYSOIL As SoilCodeDefaults.SoilCodeSet
                Reset_SoilCode(MYSOIL)
                DS.Return_TempUserCode(i, DS.Return_UserCodeIndex, MYSOIL)
                ' The factor is 1 unless the stage or the first case of the user code enables the
                ' wall factor. The user code is applied last, so it wins. Example: a stage factor
                ' of 1.3 and a user factor of 1.5, both enabled, give 1.5.
                Dim F As Double = 1.0
                If DS.Stages(myIndex).UseWallFS Then F = DS.Stages(i).FS_STR_Wall
                If MYSOIL.Cases(0).UseWallFS Then F = MYSOIL.Cases(0).F_Wall

                ' Example: F = 1.5 with Mmax 20, Mmin -8 and Vmin -30 gives MmaxU 30, MminU -12
                ' and VmaxU 45.
                o.MmaxU = Math.Max(o.MmaxU, F * o.RES(i).Mmax)
                o.MminU = Math.Min(o.MminU, F * o.RES(i).Mmin)
                o.VmaxU = Math.Max(o.VmaxU, F * o.RES(i).Vmax)
                o.VmaxU = Math.Max(o.VmaxU, Math.Abs(F * o.RES(i).Vmin))

                ' The ratio divides the running envelope by this case's capacity, and every case
                ' holds the same capacity after SetStripSegmentUltimateMomentCapacitiesForFooting.
                ' Example: MmaxU 30 against McapTop 60 gives 0.5. A demand against a capacity of
                ' zero or below sets 100.
                If o.MmaxU > 0.0 Then
                    If o.RES(i).McapTop(0) > 0.0 Then
                        o.RSTR_MAX_M = Math.Max(o.RSTR_MAX_M, o.MmaxU / o.RES(i).McapTop(0))
                    Else
                        o.RSTR_MAX_M = 100.0
                    End If
                End If

                ' The negative envelope is checked against the bottom capacity using its
                ' magnitude, with the same 100 when that capacity is not positive.
                If o.MminU < 0.0 Then
                    If o.RES(i).McapBot(0) > 0.0 Then
                        o.RSTR_MAX_M = Math.Max(o.RSTR_MAX_M, Math.Abs(o.MminU) / o.RES(i).McapBot(0))

                    Else
                        o.RSTR_MAX_M = 100.0
                    End If
                End If

                ' When the shear capacity is not positive the shear ratio is left as it was
                ' instead of being set to 100.
                If o.VmaxU <> 0.0 AndAlso o.RES(i).Vcap(0) > 0.0 Then
                    o.RSTR_MAX_V = Math.Max(o.RSTR_MAX_V, Math.Abs(o.VmaxU) / Math.Abs(o.RES(i).Vcap(0)))

                End If

            Next
            ' The global fields receive the final envelopes; the redesign routines read them.
            o.MmaxUglobal = o.MmaxU
            o.MminUglobal = o.MminU
            o.VmaxUglobal = o.VmaxU
        End Sub
        ''' <summary>
        ''' Resets every segment to the footing's default bars. Segments whose cosine, rounded to
        ''' one decimal, is 0 (within about 3 degrees of the Y axis) get the primary top and bottom
        ''' groups; all others get the secondary ones. Each group is a clone, so segments do not
        ''' share group objects.
        ''' </summary>
        Public Shared Sub PassStandardReinforcements(ByRef F As FootingModule.Footing)
            For Each s In F.SlabStrips

                For Each x In s.Strips


                    x.RBOT.Clear()
                    x.RTOP.Clear()

                    Dim myAngle As Double = FindAnglefromX(x.StartNode, x.EndNode)

                    Dim R_Bot As New SectionModule.RebarGroup
                    Dim R_Top As New SectionModule.RebarGroup
                    ' Math.Round uses round-to-even, so a |cos| up to about 0.05 still counts as
                    ' 0.
                    If Math.Round(Math.Abs(Math.Cos(myAngle)), 1) = 0.0 Then
                        R_Top = F.SlabDesignData.TopPrimary.clone
                        R_Bot = F.SlabDesignData.BottomPrimary.clone

                    Else
                        R_Top = F.SlabDesignData.TopSecondary.clone
                        R_Bot = F.SlabDesignData.BottomSecondary.clone

                    End If
                    ' The bar count is the width converted by ConvLD over the spacing, and the
                    ' area is that count times one bar's area. Example: a converted width of 1200
                    ' with spacing 200 gives 6 bars.
                    R_Top.Position2 = s.Width * MOD_3D_Project.GeneralInfo().ConvLD / R_Top.Space
                    R_Top.SteelArea = R_Top.Position2 * R_Top.Bar.SteelArea
                    R_Bot.Position2 = s.Width * MOD_3D_Project.GeneralInfo().ConvLD / R_Bot.Space
                    R_Bot.SteelArea = R_Bot.Position2 * R_Bot.Bar.SteelArea
                    x.RTOP.Add(R_Top)
                    x.RBOT.Add(R_Bot)

                Next
            Next
        End Sub
        ''' <summary>
        ''' Represents the segment as a rectangular concrete section of height H and width equal to
        ''' the strip width times ConvLD, with area and both inertias from RectIxx (width first for
        ''' X, arguments swapped for Y). Top and bottom groups are cloned from the segment, and each
        ''' one's count is recomputed for the section width.
        ''' </summary>
        Public Shared Function GenerateConcreteSectionFromStripSeg(ByRef o As StripModel.StripSegment, ByRef H As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As ConcreteSection
            Dim j As Integer
            GenerateConcreteSectionFromStripSeg = New ConcreteSection(j)
            GenerateConcreteSectionFromStripSeg.Height = H
            GenerateConcreteSectionFromStripSeg.ConcMatIndex = o.ConcMatIndex
            GenerateConcreteSectionFromStripSeg.RebarMatIndex = o.RebarMatIndex
            GenerateConcreteSectionFromStripSeg.FlangeWidth = o.Width * MyI.ConvLD
            ' The web thickness equals the flange width, so the section acts as a plain rectangle.
            GenerateConcreteSectionFromStripSeg.WebThickness = GenerateConcreteSectionFromStripSeg.FlangeWidth
            GenerateConcreteSectionFromStripSeg.Area = GenerateConcreteSectionFromStripSeg.FlangeWidth * GenerateConcreteSectionFromStripSeg.Height
            GenerateConcreteSectionFromStripSeg.MomentOfInertiaX = RectIxx(GenerateConcreteSectionFromStripSeg.FlangeWidth, GenerateConcreteSectionFromStripSeg.Height)
            GenerateConcreteSectionFromStripSeg.InertiaY = RectIxx(GenerateConcreteSectionFromStripSeg.Height, GenerateConcreteSectionFromStripSeg.FlangeWidth)
            GenerateConcreteSectionFromStripSeg.Type = eConcreteSectionType.Rectangular
            Dim jmax As Integer

            ' When the segment has no top groups, RStop is left as the constructor made it; the
            ' same holds for the bottom groups.
            jmax = o.RTOP.Count - 1
            If jmax >= 0 Then
                ReDim GenerateConcreteSectionFromStripSeg.RStop(0 To jmax)

                For j = 0 To jmax
                    GenerateConcreteSectionFromStripSeg.RStop(j) = New SectionModule.RebarGroup
                    Dim RR As SectionModule.RebarGroup
                    RR = o.RTOP(j).clone
                    ' Count = section width over spacing, at least 1. Example: 1200 over 250 gives
                    ' 4.8.
                    RR.Position2 = Math.Max((GenerateConcreteSectionFromStripSeg.FlangeWidth / RR.Space), 1.0)
                    GenerateConcreteSectionFromStripSeg.RStop(j) = RR.clone


                Next
            End If
            jmax = o.RBOT.Count - 1
            If jmax >= 0 Then
                ReDim GenerateConcreteSectionFromStripSeg.RSbot(0 To jmax)

                For j = 0 To jmax
                    GenerateConcreteSectionFromStripSeg.RSbot(j) = New SectionModule.RebarGroup
                    Dim RR As SectionModule.RebarGroup
                    RR = o.RBOT(j).clone
                    RR.Position2 = Math.Max((GenerateConcreteSectionFromStripSeg.FlangeWidth / RR.Space), 1.0)
                    GenerateConcreteSectionFromStripSeg.RSbot(j) = RR.clone

                Next
            End If

        End Function
        ''' <summary>
        ''' Gives every segment of every strip the footing's materials and computes its capacities
        ''' from its current bars. Segments need their RTOP and RBOT groups before this runs. The
        ''' same values are written to every station of every load case result, with the shear
        ''' capacity being the smaller of the top and bottom values.
        ''' </summary>
        Public Shared Sub SetStripSegmentUltimateMomentCapacitiesForFooting(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection)
            'This strip should have been provided with the input reinforcement and with factored moments
            Dim H As Double
            H = F.Thickness * DS.ProjectInfo.ConvLD

            For Each s In F.SlabStrips

                For Each w In s.Strips
                    ' Materials are copied first because the section built in
                    ' StripSegmentCalculateMcapTopBotUltimate reads them through the segment.
                    w.ConcMatIndex = F.ConcMatIndex
                    w.RebarMatIndex = F.RebarMatIndex
                    Dim McapU_TOP As Double
                    Dim McapU_BOT As Double
                    Dim VcapTop As Double
                    Dim VcapBot As Double
                    StripSegmentCalculateMcapTopBotUltimate(w, ConcreteCodes(DS.ConcCodeIndex), H, DS.ProjectInfo, McapU_TOP, McapU_BOT, VcapTop, VcapBot)
                    ' The smaller shear capacity is used for every case, whichever face is in
                    ' tension.
                    Dim V As Double = Math.Min(VcapBot, VcapTop)
                    For Each d In w.RES
                        GeometryHelpers.ArraySetVal(d.McapBot, McapU_BOT)
                        GeometryHelpers.ArraySetVal(d.McapTop, McapU_TOP)
                        GeometryHelpers.ArraySetVal(d.Vcap, V)
                    Next
                Next

            Next
        End Sub
        ''' <summary>
        ''' Builds the segment's section, sets its material strengths and derives moment and shear
        ''' capacities. Moments come from the section state's envelope at an axial force of 0, read
        ''' as magnitudes. Shear is computed twice: a unit positive moment gives the bottom value
        ''' and a unit negative one the top value.
        ''' </summary>
        Public Shared Sub StripSegmentCalculateMcapTopBotUltimate(ByRef o As StripModel.StripSegment, ByRef CC As ConcreteCode, ByRef Hcap As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef McapTOP As Double, ByRef McapBOT As Double, ByRef vCAPtop As Double, ByRef vCAPbot As Double)
            '**************************************************************
            '* Get The positive and negative moment capacities for each strip segment       *
            '* either with user input or using automated routines that calculate mcap
            '**************************************************************
            Dim CSB As ConcreteSection = GenerateConcreteSectionFromStripSeg(o, Hcap, MyI)

            Dim CRS1 As New ShearDesign.ShearCalculator

            ' Strengths and modulus come from the global material tables at the segment's indices,
            ' so those indices must be valid.
            CSB.ConcreteStrength = ModMain.Concrete(CSB.ConcMatIndex).Fc
            CSB.SteelYieldStrength = ModMain.RebarSteel(CSB.RebarMatIndex).Fb
            CSB.Pass_Fcd_Fyd(CC)
            CSB.ElasticModulus = ModMain.Concrete(CSB.ConcMatIndex).E
            Dim CL As New SectionAnalysis.SectionState
            Dim MbotEnv As Double
            Dim MtopEnv As Double
            Dim IsSpecial As Boolean
            Dim T_cap As Double
            Dim Mcrack As Double
            Dim UseCrack As Boolean
            Dim EpsSh As Double
            Dim A_Pol As Double
            Dim phiMAT As Double = GFRP_DesignCode.Return_PHI_MAT(True, True)
            CL.SetFromConcreteSection(CSB, 0.0, True, True, False, 0, True, 0, ModMain.Concrete, ModMain.RebarSteel, MyI)
            CL.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, CSB, CC, phiMAT, MyI, False, False, 0.0)

            ' Both allowable moments are read at an axial force of 0 and stored as magnitudes, so
            ' capacities are never negative.
            Call CL.DetermineAllowableMomentsFromEnvelope(MbotEnv, MtopEnv, 0.0, True)
            McapBOT = Math.Abs(MbotEnv)
            McapTOP = Math.Abs(MtopEnv)
            Dim CRS As New ShearDesign.ShearCalculator

            Dim j As Integer
            ' ACI selects code 2 and EC2 code 0; any other code leaves j at 0, the same as EC2.
            If CC.IsACI() Then
                j = 2
            ElseIf CC.IsEC2() Then
                j = 0
            End If
            CRS.Code_Selected = j
            Dim mc As Integer = CC.Index
            Dim BB As New FormulaFormatting.FractionBuilder

            Dim BE As New BeamLoad
            ' Only the sign of MomentX changes between the two calls: +1 is stored as the bottom
            ' capacity and -1 as the top.
            BE.MomentX = 1.0
            vCAPbot = CRS.ConcreteSection_ShearCapacity(CSB, CC, BB, BE, False, IsSpecial, T_cap, Mcrack <> 0.0, MyI, UseCrack, 0.0, EpsSh, A_Pol)
            BE.MomentX = -1.0
            vCAPtop = CRS.ConcreteSection_ShearCapacity(CSB, CC, BB, BE, False, IsSpecial, T_cap, Mcrack <> 0.0, MyI, UseCrack, 0.0, EpsSh, A_Pol)

        End Sub
        ''' <summary>
        ''' Places bars for every segment. For any shape other than the plain rectangle, each placed
        ''' top and bottom bar is then clipped to the footing outline offset by the bottom primary
        ''' cover.
        ''' </summary>
        Public Shared Sub GenerateFootingCapBars(ByRef FT As FootingModule.Footing, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'dar los bars a los slab strips
            For Each s In FT.SlabStrips

                For Each w In s.Strips
                    GenerateBarsSlabStrip(w, FT.BaseElevation, FT.Thickness, s.IsPileStrip, MyI, s)
                Next


            Next

            ' Rectangles skip clipping because the rectangular strips already span exactly the
            ' base.
            If FT.Shape > eShape.MonoPolygon Then
                Dim xpath() As Double
                Dim ypath() As Double
                FT.GeneratePathPTS(xpath, ypath, True, True)

                ' The offset distance is minus the bottom primary group's CentreCoord converted by
                ' ConvDX, and Offset_Path uses it to shift the whole outline; top bars are clipped
                ' to the same shifted outline.
                Dim dIns As Double = -FT.SlabDesignData.BottomPrimary.CentreCoord * MOD_3D_Project.GeneralInfo().ConvDX
                Dim xrebar() As Double
                Dim yrebar() As Double
                Offset_Path(xpath, ypath, xrebar, yrebar, dIns, False)
                For Each s In FT.SlabStrips

                    For Each w In s.Strips
                        For Each rb In w.PlacedBottom
                            TrimRebarBar3DInteresected(xrebar, yrebar, rb)
                        Next
                        For Each rb1 In w.PlacedTop
                            TrimRebarBar3DInteresected(xrebar, yrebar, rb1)
                        Next
                    Next

                Next
            End If


        End Sub
        ''' <summary>
        ''' Creates straight placed bars for each bar group of the segment. NN bars are spaced
        ''' equally across the width with half a spacing at each edge, each bar is pulled in by the
        ''' cover at both ends along the strip, and it sits at ELref + CentreCoord (bottom) or ELref
        ''' + t - CentreCoord (top). Earlier placed bars are cleared first.
        ''' </summary>
        Public Shared Sub GenerateBarsSlabStrip(ByRef o As StripModel.StripSegment, ByRef ELref As Double, ByRef t As Double, ByRef isPileStrip As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef st As SlabStrip)
            '********************************************************
            '* Generates the reinforcement bars   with coordindates along the slabstrip or the strip segment
            '**************************************************************
            o.PlacedBottom.Clear()
            o.PlacedTop.Clear()
            Dim AngT As Double
            AngT = FindAnglefromX(o.N1global, o.N2global)
            Dim ANgB As Double
            ANgB = AngT + Math.PI / 2
            ' Pile strips lay their bars along the whole strip's nodes (st) and honour Leader
            ' placement; other strips use the segment's own nodes and always trim by the cover.
            If isPileStrip Then


                For Each R In o.RBOT
                    Dim NN As Integer
                    ' The count starts at Position2; when UseSpacing is on it is raised to the
                    ' converted width over the spacing, then rounded and kept at 1 or more.
                    NN = R.Position2
                    If R.Bar.Diameter > 0.0 Then
                        If R.UseSpacing And R.Space > 0.0 Then
                            Dim SPB As Double = R.Space
                            NN = CType(Math.Max(NN, o.Width * MyI.ConvLD / R.Space), Integer)

                        End If


                        NN = Math.Max(NN, 1)
                        ' Example: width 1.2 and NN 4 give DY 0.3 and offsets -0.45, -0.15, 0.15
                        ' and 0.45 from the centre line.
                        Dim DY As Double = o.Width / NN
                        Dim YT = -0.5 * o.Width
                        Dim YB As Double
                        For i = 1 To NN
                            'find the angle of the y direction 90 degrees from fromx

                            YT = -0.5 * o.Width + 0.5 * DY + DY * (i - 1)
                            'Now offset
                            Dim N1 As New SlabReinforcement.SlabPoint
                            Dim N2 As New SlabReinforcement.SlabPoint
                            ' N1 and N2 are replaced by the offset results just below, so the
                            ' elevation is set again after the offsets.
                            N1.Z = ELref + R.CentreCoord * MyI.ConvDX
                            N2.Z = ELref + R.CentreCoord * MyI.ConvDX
                            N1 = OffSetNode3DRad(st.N1global, YT, ANgB, 0.0)

                            N2 = OffSetNode3DRad(st.N2global, YT, ANgB, 0.0)

                            ' The cover YB is the group's CentreCoord converted by ConvDX; it
                            ' trims both ends along the strip and is kept as the bar's Gap.
                            YB = R.CentreCoord * MyI.ConvDX
                            Select Case o.PlacementType
                                ' Leader: both ends start at the offset start point and move
                                ' Length1 and Length2 along the strip, so the bar lies between
                                ' those two distances from the start.
                                Case ePlacemenType.Leader
                                    N2 = N1.Clone


                                    N1 = OffSetNode3DRad(N1, o.Length1, AngT, 0.0)
                                    N2 = OffSetNode3DRad(N2, o.Length2, AngT, 0.0)


                                ' Default: N1 moves forward and N2 backward by YB along AngT,
                                ' which shortens the bar by the cover at each end.
                                Case Else
                                    N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)


                                    N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)


                            End Select
                            ' Both ends share one elevation, so every bar is level.
                            N1.Z = ELref + R.CentreCoord * MyI.ConvDX
                            N2.Z = N1.Z  'put at same level
                            Dim myrebar As New StripModel.PlacedRebar
                            myrebar.Rebar = R.Bar
                            myrebar.offset = YT
                            ' offset records the position across the strip and Gap the end cover;
                            ' RepositionSlabStripPlacedRebars reads both back.
                            myrebar.Gap = YB   'do not change the ref
                            'ok assign to the bar the nodes at two extremes 
                            myrebar.Points.Add(N1.Clone)
                            myrebar.Points.Add(N2.Clone)
                            o.PlacedBottom.Add(myrebar)

                        Next
                    End If


                Next

                ' Top bars in pile strips follow the same steps, measured down from the top face
                ' at ELref + t.
                For Each R In o.RTOP
                    Dim NN As Integer
                    NN = R.Position2
                    If R.Bar.Diameter > 0.0 Then
                        If R.UseSpacing And R.Space > 0.0 Then
                            Dim SPB As Double = R.Space
                            NN = CType(Math.Max(NN, o.Width * MyI.ConvLD / R.Space), Integer)

                        End If


                        NN = Math.Max(NN, 1)
                        Dim DY As Double = o.Width / NN
                        Dim YT = -0.5 * o.Width
                        Dim YB As Double

                        For i = 1 To NN
                            'find the angle of the y direction 90 degrees from fromx

                            YT = -0.5 * o.Width + 0.5 * DY + DY * (i - 1)
                            'Now offset
                            Dim N1 As New SlabReinforcement.SlabPoint
                            Dim N2 As New SlabReinforcement.SlabPoint
                            ' The top elevation is the cap top minus the group's centre
                            ' coordinate, converted by ConvDX.
                            N1.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N2.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N1 = OffSetNode3DRad(st.N1global, YT, ANgB, 0.0)

                            N2 = OffSetNode3DRad(st.N2global, YT, ANgB, 0.0)

                            YB = R.CentreCoord * MyI.ConvDX
                            Select Case o.PlacementType
                                Case ePlacemenType.Leader
                                    N2 = N1.Clone


                                    N1 = OffSetNode3DRad(N1, o.Length1, AngT, 0.0)
                                    N2 = OffSetNode3DRad(N2, o.Length2, AngT, 0.0)


                                Case Else
                                    N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)


                                    N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)


                            End Select
                            N1.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N2.Z = N1.Z  'put at same level
                            Dim myrebar As New StripModel.PlacedRebar
                            myrebar.Rebar = R.Bar

                            myrebar.Gap = YB
                            'ok assign to the bar the nodes at two extremes 
                            myrebar.Points.Add(N1.Clone)
                            myrebar.Points.Add(N2.Clone)
                            myrebar.offset = YT
                            o.PlacedTop.Add(myrebar)

                        Next
                    End If


                Next

            Else
                ' Strips that are not pile strips use the segment's own nodes and always trim by
                ' the cover; PlacementType is not consulted.
                For Each R In o.RBOT
                    Dim NN As Integer
                    NN = R.Position2
                    If R.Bar.Diameter > 0.0 Then
                        If R.UseSpacing And R.Space > 0.0 Then
                            Dim SPB As Double = R.Space
                            NN = CType(Math.Max(NN, o.Width * MyI.ConvLD / R.Space), Integer)

                        End If


                        NN = Math.Max(NN, 1)
                        Dim DY As Double = o.Width / NN
                        Dim YT = -0.5 * o.Width
                        Dim YB As Double
                        For i = 1 To NN
                            'find the angle of the y direction 90 degrees from fromx

                            YT = -0.5 * o.Width + 0.5 * DY + DY * (i - 1)
                            'Now offset
                            Dim N1 As New SlabReinforcement.SlabPoint
                            Dim N2 As New SlabReinforcement.SlabPoint
                            N1.Z = ELref + R.CentreCoord * MyI.ConvDX
                            N2.Z = ELref + R.CentreCoord * MyI.ConvDX
                            ' Bars follow this segment only, so a strip cut into several segments
                            ' gets separate bar runs per segment.
                            N1 = OffSetNode3DRad(o.N1global, YT, ANgB, 0.0)

                            N2 = OffSetNode3DRad(o.N2global, YT, ANgB, 0.0)

                            YB = R.CentreCoord * MyI.ConvDX
                            N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)


                            N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)



                            N1.Z = ELref + R.CentreCoord * MyI.ConvDX
                            N2.Z = N1.Z  'put at same level
                            Dim myrebar As New StripModel.PlacedRebar
                            myrebar.Rebar = R.Bar
                            myrebar.Gap = YB
                            myrebar.offset = YT
                            'ok assign to the bar the nodes at two extremes 
                            myrebar.Points.Add(N1.Clone)
                            myrebar.Points.Add(N2.Clone)
                            o.PlacedBottom.Add(myrebar)

                        Next
                    End If


                Next


                ' Top bars of strips that are not pile strips follow the same steps from the top
                ' face.
                For Each R In o.RTOP
                    Dim NN As Integer
                    NN = R.Position2
                    If R.Bar.Diameter > 0.0 Then
                        If R.UseSpacing And R.Space > 0.0 Then
                            Dim SPB As Double = R.Space
                            NN = CType(Math.Max(NN, o.Width * MyI.ConvLD / R.Space), Integer)

                        End If


                        NN = Math.Max(NN, 1)
                        Dim DY As Double = o.Width / NN
                        Dim YT = -0.5 * o.Width
                        Dim YB As Double

                        For i = 1 To NN
                            'find the angle of the y direction 90 degrees from fromx

                            YT = -0.5 * o.Width + 0.5 * DY + DY * (i - 1)
                            'Now offset
                            Dim N1 As New SlabReinforcement.SlabPoint
                            Dim N2 As New SlabReinforcement.SlabPoint
                            N1.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N2.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N1 = OffSetNode3DRad(o.N1global, YT, ANgB, 0.0)
                            N2 = OffSetNode3DRad(o.N2global, YT, ANgB, 0.0)
                            YB = R.CentreCoord * MyI.ConvDX
                            N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)
                            N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)
                            N1.Z = ELref + t - R.CentreCoord * MyI.ConvDX
                            N2.Z = N1.Z  'put at same level
                            Dim myrebar As New StripModel.PlacedRebar
                            myrebar.Rebar = R.Bar
                            myrebar.offset = YT
                            myrebar.Gap = YB
                            'ok assign to the bar the nodes at two extremes 
                            myrebar.Points.Add(N1.Clone)
                            myrebar.Points.Add(N2.Clone)
                            o.PlacedTop.Add(myrebar)

                        Next
                    End If


                Next

            End If
        End Sub
        ''' <summary>
        ''' Applies the per-segment overload to every segment of every strip, passing the footing's
        ''' base elevation and thickness.
        ''' </summary>
        Public Shared Sub RepositionSlabStripPlacedRebars(ByRef F As FootingModule.Footing)
            For Each s In F.SlabStrips
                For Each w In s.Strips
                    RepositionSlabStripPlacedRebars(w, F.BaseElevation, F.Thickness)
                Next
            Next
        End Sub
        Public Shared Sub RepositionSlabStripPlacedRebars(ByRef o As StripModel.StripSegment, ByRef ELref As Double, ByRef T As Double)
            Dim AngT As Double
            AngT = FindAnglefromX(o.N1global, o.N2global)
            Dim ANgB As Double
            ANgB = AngT + Math.PI / 2

            For Each rb In o.PlacedBottom
                Dim YT As Double
                YT = rb.offset
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1.Z = ELref + rb.Gap
                N2.Z = ELref + rb.Gap
                N1 = OffSetNode3DRad(o.N1global, YT, ANgB, 0.0)
                N2 = OffSetNode3DRad(o.N2global, YT, ANgB, 0.0)
                Dim YB As Double
                YB = rb.Gap
                N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)
                N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)

            Next


            For Each rb In o.PlacedTop
                Dim YT As Double
                YT = rb.offset
                Dim N1 As New SlabReinforcement.SlabPoint
                Dim N2 As New SlabReinforcement.SlabPoint
                N1.Z = ELref + T - rb.Gap
                N2.Z = ELref + T - rb.Gap
                N1 = OffSetNode3DRad(o.N1global, YT, ANgB, 0.0)
                N2 = OffSetNode3DRad(o.N2global, YT, ANgB, 0.0)
                Dim YB As Double
                YB = rb.Gap
                N1 = OffSetNode3DRad(N1, YB, AngT, 0.0)
                N2 = OffSetNode3DRad(N2, -YB, AngT, 0.0)

            Next
        End Sub
        ''' <summary>
        ''' Clips a bar to the outline xp, yp. When the bar crosses the outline, each end lying
        ''' outside is moved to the nearest crossing point. Ends inside the outline are kept, and a
        ''' bar that does not cross, or has fewer than two points, is left unchanged. Example: ends
        ''' at x = -3 and 1 with crossings at -2 and 2 move the first end to -2.
        ''' </summary>
        Public Shared Sub TrimRebarBar3DInteresected(ByRef xp() As Double, ByRef yp() As Double, ByRef R3 As StripModel.PlacedRebar)
            Dim xt() As Double
            Dim yt() As Double
            ' Only the first two points are examined, as a straight bar from Points(0) to
            ' Points(1).
            If R3.Points.Count > 1 Then
                If Path_Segment_Intersect_List(xp, yp, R3.Points(0).X, R3.Points(0).Y, R3.Points(1).X, R3.Points(1).Y, xt, yt) Then
                    Dim depth As Double = R3.Gap
                    Dim G = MOD_3D_Project.GeneralInfo()


                    ' The nearest crossing is found by plain distance over every crossing point
                    ' returned.
                    If PointInPolygon(xp, yp, R3.Points(0).X, R3.Points(0).Y) = False Then
                        Dim Dmin As Double
                        Dmin = Math.Sqrt((R3.Points(0).X - xt(0)) ^ 2 + (R3.Points(0).Y - yt(0)) ^ 2)
                        Dim imin As Integer = 0
                        Dim D As Double
                        For i = 1 To xt.GetUpperBound(0)
                            D = Math.Sqrt((R3.Points(0).X - xt(i)) ^ 2 + (R3.Points(0).Y - yt(i)) ^ 2)

                            If D < Dmin Then
                                imin = i
                                Dmin = D

                            End If


                        Next
                        R3.Points(0).X = xt(imin)
                        R3.Points(0).Y = yt(imin)



                    End If
                    ' The far end is treated the same way, independently, so both ends can move
                    ' when the bar runs right through.
                    If PointInPolygon(xp, yp, R3.Points(1).X, R3.Points(1).Y) = False Then
                        Dim Dmin As Double
                        Dmin = Math.Sqrt((R3.Points(1).X - xt(0)) ^ 2 + (R3.Points(1).Y - yt(0)) ^ 2)
                        Dim imin As Integer = 0
                        Dim D As Double
                        For i = 1 To xt.GetUpperBound(0)
                            D = Math.Sqrt((R3.Points(1).X - xt(i)) ^ 2 + (R3.Points(1).Y - yt(i)) ^ 2)

                            If D < Dmin Then
                                imin = i
                                Dmin = D

                            End If


                        Next
                        R3.Points(1).X = xt(imin)
                        R3.Points(1).Y = yt(imin)

                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Redesigns bars in two groups, the strips the footing returns for True (described as pile
        ''' strips) and those for False (between piles). Each group is designed from its critical
        ''' strip and the result is copied to the others. If either group changed, all placed bars
        ''' are rebuilt. Returns True when either group reported a change.
        ''' </summary>
        Public Shared Function Redesign_FootingReinforcement(ByRef F As FootingModule.Footing, ByRef MyResult As String, ByRef DS As SummaryTableBuilder.DesignSection) As Boolean
            Dim pt As ConcreteCode = ConcreteCodes(DS.ConcCodeIndex)
            Dim ConcIndex As Integer = DS.ConcCodeIndex

            Dim OK As Boolean = False
            'revisar results de cada perfil
            Dim ListOfSlabStrips As List(Of SlabStrip) = F.ReturnListOfPileStripMatch(True)
            Dim Ldeg = New List(Of Double)
            Dim TreatAsOneSlabStrip As Boolean = True
            F.ReturnListOfAngleDirectionsForSlabStrips(ListOfSlabStrips, 5)

            ' An empty group is skipped and counts as unchanged.
            If ListOfSlabStrips.Count > 0 Then
                OK = Redesign_SlabStripSet(ListOfSlabStrips, F, MyResult, pt, ConcIndex, DS, TreatAsOneSlabStrip, " for pile strips ")
            End If
            ' Strips not in the first list are handled as a separate group with its own critical
            ' strips.
            Dim ListOfSlabStrips_nonelem As List(Of SlabStrip) = F.ReturnListOfPileStripMatch(False)
            Dim Ldeg_nonelem = New List(Of Double)
            F.ReturnListOfAngleDirectionsForSlabStrips(ListOfSlabStrips_nonelem, 5)
            Dim OK2 As Boolean

            If ListOfSlabStrips_nonelem.Count > 0 Then
                OK2 = Redesign_SlabStripSet(ListOfSlabStrips_nonelem, F, MyResult, pt, ConcIndex, DS, TreatAsOneSlabStrip, " between piles ")
            End If
            ' Placed bars are rebuilt only after a change, so their coordinates match the new
            ' groups.
            If OK Or OK2 Then
                GenerateFootingCapBars(F, DS.ProjectInfo)

            End If

            If OK = True Or OK2 = True Then
                Redesign_FootingReinforcement = True
            Else
                Redesign_FootingReinforcement = False
            End If

        End Function
        ''' <summary>
        ''' Finds the strip with the largest positive factored moment per width for top bars and the
        ''' largest negative one for bottom bars, redesigns only those, and copies the new groups
        ''' from the critical strip's first segment to every segment of the other strips. A summary
        ''' naming the first bar is appended to MyResult.
        ''' </summary>
        Public Shared Function Redesign_SlabStripSet(ByRef vps As List(Of SlabStrip), ByRef F As FootingModule.Footing, ByRef MyResult As String, ByRef MyC As ConcreteCode,
                                                     ByRef ConcreteCodeIndex As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByVal TreatAsSlab As Boolean, Optional ByVal addDescribe As String = "") As Boolean
            'this method is called to design a slab strip element, it should be used with the input from a reinforced concrete SLAB in x or y directions
            Dim PassTopRebar As Boolean = False
            Dim PassBotRebar As Boolean = False

            Dim PassGlobal As Boolean = True
            Dim iCriticalT As Integer
            Dim iCriticalB As Integer
            If vps.Count > 0 Then
                ' The smallest bar spacing is 3 in US units and 0.1 converted by ConvLD in any
                ' other unit system.
                Dim MinSpacing As Double = 3.0
                If DS.ProjectInfo.UnitSystem > eUnitSystem.eUS Then MinSpacing = DS.ProjectInfo.ConvLD * 0.1
                Dim MaxSpacing As Double = -1.0
                ' Either search returns -1 when no strip has a nonzero moment of that sign, and
                ' that face is then not redesigned.
                iCriticalT = ReturnSlabStripMaxMomentPerWidthIndex(vps, PassGlobal)
                iCriticalB = ReturnSlabStripMinMomentPerWidthIndex(vps, PassGlobal)
                If iCriticalT >= 0 Then
                    PassTopRebar = Redesign_SlabStrip(vps(iCriticalT), F, MyResult, MyC, ConcreteCodeIndex, DS, True, False, addDescribe & " max top moment ", TreatAsSlab, MinSpacing, MaxSpacing)
                End If

                If iCriticalB >= 0 Then
                    PassBotRebar = Redesign_SlabStrip(vps(iCriticalB), F, MyResult, MyC, ConcreteCodeIndex, DS, False, True, addDescribe & " max bottom moment ", TreatAsSlab, MinSpacing, MaxSpacing)
                End If
                ' The critical strip already holds its new groups, so it is skipped when copying.
                If PassTopRebar = True Then
                    MyResult = MyResult & "Top reinforcement optimized " & addDescribe & vps(iCriticalT).Strips(0).RTOP(0).Bar.Name
                    For i = 0 To vps.Count - 1
                        If i <> iCriticalT Then
                            For Each e In vps(i).Strips
                                vps(iCriticalT).Strips(0).CloneTopReinforcementSetTo(e)

                            Next


                        End If
                    Next
                End If
                ' Bottom groups are copied the same way from the strip found for the largest
                ' negative moment.
                If PassBotRebar = True Then
                    MyResult = MyResult & "Bottom reinforcement optimized " & addDescribe & vps(iCriticalB).Strips(0).RBOT(0).Bar.Name

                    For i = 0 To vps.Count - 1
                        If i <> iCriticalB Then
                            For Each e In vps(i).Strips
                                vps(iCriticalB).Strips(0).CloneBotReinforcementSetTo(e)

                            Next


                        End If
                    Next
                End If
            End If


            If PassBotRebar = True Or PassTopRebar = True Then
                Return True
            Else
                Return False
            End If


        End Function
        ''' <summary>
        ''' Builds design loads for the requested faces from the strip's segment envelopes and
        ''' optimises the section of its first segment. When the optimiser returns True, the
        ''' designed groups are passed to every segment of the strip. Any exception ends the design
        ''' with the value HasDesignErrors already held, and that value is what the call returns.
        ''' </summary>
        Public Shared Function Redesign_SlabStrip(ByRef MyS As SlabStrip,
                                    ByRef F As FootingModule.Footing, ByRef MyResult As String, ByRef MyC As ConcreteCode,
                                    ByRef ConcreteCodeIndex As Integer, ByRef DS As SummaryTableBuilder.DesignSection,
                            ByVal PassTopReinforcement As Boolean, ByVal PassBotReinforcement As Boolean, ByVal AddBaseDescribe As String, Optional ByVal TreatAsSlab As Boolean = False,
                            Optional MinSpacing As Double = -1.0, Optional ByVal MaxSpacing As Double = -1.0) As Boolean
            '*********************************************
            '* Call the optimize reinforcement for footings as plane solids   *
            '*********************************************
            Dim vP_u() As BeamLoad
            Dim Wf() As Double

            Dim HasDesignErrors As Boolean = False
            Dim C_Criteria As Integer
            Dim IsDActuation As Boolean = False  'for Design section
            Dim MYSOIL As New SoilCodeDefaults.SoilCodeSet
            Dim S As Integer = 0
            MYSOIL.ResetCases(S)
            C_Criteria = -1
            Dim PHI_c As Double = 0.7
            Dim PHI_s As Double = 2.0
            If DS.ExamineHighSeismicReinfRequire = True Then
                If DS.Stages(C_Criteria).EQ_Use Then IsDActuation = True
            End If

            Dim Pu() As Double
            Dim vu() As Double
            Dim uu() As Double
            'use positive moments
            Dim Mu_Xpos() As Double
            Dim Mu_Ypos() As Double
            Dim Tu() As Double

            ' With both faces requested two load cases are built; otherwise one.
            If PassBotReinforcement And PassTopReinforcement Then
                'Also for pile caps
                ReDim Pu(0 To 1)
                ReDim vu(0 To 1)
                ReDim uu(0 To 1)
                ReDim Mu_Xpos(0 To 1)
                ReDim Mu_Ypos(0 To 1)
                ReDim Tu(0 To 1)


                For Each myss In MyS.Strips
                    Mu_Xpos(0) = Math.Max(Mu_Xpos(0), -myss.MmaxUglobal)
                    Mu_Xpos(1) = Math.Min(Mu_Xpos(1), -myss.MminUglobal)
                    'Shear global

                    vu(0) = Math.Max(vu(0), Math.Abs(myss.VmaxUglobal))
                    vu(1) = vu(0)

                    'Assume conventional ref (internal coordinate 1) segment...need to be changed later on
                    Dim ConcMatIndex As Integer
                    Dim RebarMatIndex As Integer
                    ConcMatIndex = myss.ConcMatIndex
                    RebarMatIndex = myss.RebarMatIndex
                Next


            ElseIf PassTopReinforcement Then
                ' Top-only design reads the global envelopes with the moment sign reversed, and
                ' shear as the largest magnitude.
                ReDim Pu(0 To 0)
                ReDim vu(0 To 0)
                ReDim uu(0 To 0)
                ReDim Mu_Xpos(0 To 0)
                ReDim Mu_Ypos(0 To 0)
                ReDim Tu(0 To 0)

                For Each myss In MyS.Strips
                    Mu_Xpos(0) = Math.Max(Mu_Xpos(0), -myss.MmaxUglobal)
                    'Shear global

                    vu(0) = Math.Max(vu(0), Math.Abs(myss.VmaxUglobal))

                    'Assume conventional ref (internal coordinate 1) segment...need to be changed later on
                    Dim ConcMatIndex As Integer
                    Dim RebarMatIndex As Integer
                    ConcMatIndex = myss.ConcMatIndex
                    RebarMatIndex = myss.RebarMatIndex
                Next

            ElseIf PassBotReinforcement Then
                ' Bottom-only design reads MminU and VmaxU rather than their global copies; these
                ' are equal after CalculateMaxMinFactoredForSlabStripSegment.
                ReDim Pu(0 To 0)
                ReDim vu(0 To 0)
                ReDim uu(0 To 0)
                ReDim Mu_Xpos(0 To 0)
                ReDim Mu_Ypos(0 To 0)
                ReDim Tu(0 To 0)

                For Each myss In MyS.Strips

                    Mu_Xpos(0) = Math.Max(Mu_Xpos(0), -myss.MminU)

                    'Shear global

                    vu(0) = Math.Max(vu(0), Math.Abs(myss.VmaxU))
                    'Assume conventional ref (internal coordinate 1) segment...need to be changed later on
                    Dim ConcMatIndex As Integer
                    Dim RebarMatIndex As Integer
                    ConcMatIndex = myss.ConcMatIndex
                    RebarMatIndex = myss.RebarMatIndex

                Next

            End If

            ' The design section is built from the first segment's width and current bars at a
            ' height of thickness times ConvLD.
            S = 0
            Dim CSB As New ConcreteSection(S)
            Dim H As Double
            H = F.Thickness * DS.ProjectInfo.ConvLD
            CSB = GenerateConcreteSectionFromStripSeg(MyS.Strips(0), H, DS.ProjectInfo)
            Try
                Dim i As Integer
                ' One BeamLoad is built per design case with a weight of 1; the array length is 1
                ' or 2, following the faces requested.
                ReDim vP_u(0 To Pu.GetUpperBound(0))
                ReDim Wf(0 To Pu.GetUpperBound(0))
                For i = 0 To Pu.GetUpperBound(0)
                    Wf(i) = 1.0
                    vP_u(i).AxialForce = Pu(i)
                    vP_u(i).MomentX = Mu_Xpos(i)
                    vP_u(i).MomentY = Mu_Ypos(i)
                    vP_u(i).Torsion = Tu(i)
                    vP_u(i).ShearX = vu(i)
                    vP_u(i).ShearY = uu(i)
                Next


                ' Code settings are handed to the calculator before optimising, so it uses the
                ' design section's concrete code.
                Dim cRs1 As New ShearDesign.ShearCalculator
                cRs1.PassConcreteCodeSettings(ConcreteCodes(DS.ConcCodeIndex), DS.ConcCodeIndex)
                Dim HasCapDisplacementFailure As Boolean = False

                HasDesignErrors = cRs1.OptimizeConcreteSectionWithMinMaxSpacing(CSB, HasCapDisplacementFailure, MyC, ConcreteCodeIndex, IsDActuation, DS.ProjectInfo, 0.0, False, Wf, vP_u, PHI_c, PHI_s, ModMain.RebarSteel, _
                                                        ModMain.Concrete, MyResult, DS.SizeStandard, False, False, 1, AddBaseDescribe, TreatAsSlab, MinSpacing, MaxSpacing)
                ' Only a True result from the optimiser passes bars back; otherwise the segments
                ' keep their groups.
                If HasDesignErrors = True Then
                    For Each myss In MyS.Strips
                        PassConcreteSectionToSlabStrip(myss, CSB, DS.ProjectInfo, PassTopReinforcement, PassBotReinforcement)
                    Next

                End If

            Catch ex As Exception

            End Try

            Return HasDesignErrors
        End Function
        ''' <summary>
        ''' Replaces the segment's bottom and/or top groups with clones of the designed groups,
        ''' switched to spacing mode. The designed count is kept and the spacing is set from this
        ''' segment's width, so a segment of another width keeps the count and changes the spacing.
        ''' </summary>
        Public Shared Sub PassConcreteSectionToSlabStrip(ByRef o As StripModel.StripSegment, ByRef C As ConcreteSection, ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                          ByVal PassTopReinforcement As Boolean, ByVal PassBotReinforcement As Boolean)
            If PassBotReinforcement = True Then
                o.RBOT.Clear()
                For i = 0 To C.RSbot.GetUpperBound(0)
                    Dim R As New SectionModule.RebarGroup
                    R = C.RSbot(i).clone
                    R.UseSpacing = True
                    ' Space = converted width over count, then Position2 is recomputed from it and
                    ' gives the same count. Example: a width of 1200 with 6 bars gives spacing
                    ' 200.
                    R.Space = o.Width * MyI.ConvLD / R.Position2
                    R.Position2 = o.Width * MyI.ConvLD / R.Space

                    o.RBOT.Add(R)
                Next
            End If
            If PassTopReinforcement = True Then
                o.RTOP.Clear()
                For i = 0 To C.RStop.GetUpperBound(0)
                    Dim R As New SectionModule.RebarGroup
                    R = C.RStop(i).clone
                    R.UseSpacing = True
                    R.Space = o.Width * MyI.ConvLD / R.Position2
                    R.Position2 = o.Width * MyI.ConvLD / R.Space
                    o.RTOP.Add(R)
                Next
            End If


        End Sub
        ''' <summary>
        ''' Returns the index of the strip holding the segment with the largest MmaxUglobal (or
        ''' MmaxU) per unit width. Only values above 0 count and ties keep the first strip; an empty
        ''' list or no positive value gives -1.
        ''' </summary>
        Public Shared Function ReturnSlabStripMaxMomentPerWidthIndex(ByRef L As System.Collections.Generic.List(Of SlabStrip), ByVal UseGlobal As Boolean) As Integer
            Dim myi As Integer = -1
            ReturnSlabStripMaxMomentPerWidthIndex = -1
            If L.Count = 0 Then Exit Function
            ' Because the search starts at 0, a strip with only negative moments is never chosen
            ' for top bars.
            Dim Maxmoment As Double = 0.0
            If UseGlobal = True Then
                For i = 0 To L.Count - 1


                    For Each watch In L(i).Strips
                        If watch.MmaxUglobal / watch.Width > Maxmoment Then  'default 1 meter width
                            Maxmoment = watch.MmaxUglobal / watch.Width
                            myi = i

                        End If

                    Next
                Next
            Else
                Dim i As Integer
                For i = 0 To L.Count - 1

                    For Each watch In L(i).Strips
                        If watch.MmaxU / watch.Width > Maxmoment Then  'default 1 meter width
                            Maxmoment = watch.MmaxU / watch.Width
                            myi = i

                        End If

                    Next
                Next

            End If
            Return myi
        End Function
        ''' <summary>
        ''' Same search on the magnitude of MminUglobal (or MminU) per unit width, used to choose
        ''' the strip for bottom bars.
        ''' </summary>
        Public Shared Function ReturnSlabStripMinMomentPerWidthIndex(ByRef L As System.Collections.Generic.List(Of SlabStrip), ByVal UseGlobal As Boolean) As Integer
            Dim myi As Integer = -1
            ReturnSlabStripMinMomentPerWidthIndex = -1
            If L.Count = 0 Then Exit Function
            Dim Maxmoment As Double = 0.0
            If UseGlobal = True Then
                For i = 0 To L.Count - 1

                    For Each watch In L(i).Strips
                        If System.Math.Abs(watch.MminUglobal / watch.Width) > Maxmoment Then  'default 1 meter width
                            Maxmoment = System.Math.Abs(watch.MminUglobal / watch.Width)
                            myi = i

                        End If

                    Next

                Next
            Else
                Dim i As Integer
                For i = 0 To L.Count - 1

                    For Each watch In L(i).Strips
                        If System.Math.Abs(watch.MminU / watch.Width) > Maxmoment Then  'default 1 meter width
                            Maxmoment = System.Math.Abs(watch.MminU / watch.Width)

                            myi = i

                        End If

                    Next
                Next

            End If
            Return myi
        End Function
        ''' <summary>
        ''' Rebuilds punching perimeters for every load case. For each pile active in a case, one
        ''' compression perimeter goes into that case's top group. Piles with a header plate also
        ''' get a tension perimeter in the bottom group. Both lists gain one group per load case
        ''' even when it is empty, so their order follows IsActive.
        ''' </summary>
        Public Shared Sub CalculatePunchingZones(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection)
            F.PunchingShearData.TopResults.Clear()
            F.PunchingShearData.BottomResults.Clear()
            If F.MaterialType = eMaterialType.Rock Then Exit Sub

            'generate a stage at a time
            'generate an initial perimeter same shape as pile shaft with THETA angle 15 degrees diverging at middle depth of cap
            'for each part of path,  trim at intersection witht the footing perimeter
            Dim xF() As Double
            Dim yF() As Double

            ' The outline is built once and shared by every pile and load case.
            F.GeneratePathPTS(xF, yF, True, True)

            For i = 0 To F.IsActive.GetUpperBound(0)
                Dim stageres As New StripModel.ResultGroup
                Dim stageResT As New StripModel.ResultGroup
                stageres.MyN = i
                Dim indxP As Integer = -1

                For Each p In F.Piles



                    ' indxP is the pile's position in Piles; it becomes the perimeter's Index,
                    ' which later checks use to find the pile.
                    indxP += 1

                    If p.Element.IsActive(i) Then
                        Dim pv As New StripModel.LoadCase
                        'there is 1 P.shear perimeter per pile and load case

                        pv = GenerateInitialPunchingZone(p, F.Thickness, xF, yF, DS.ProjectInfo, F, indxP, i, False)
                        stageres.Cases.Add(pv)
                        ' Only piles with a header plate get a tension perimeter.
                        If p.UseHeaderPlate Then
                            'generate also the tension regionis different it has angle 0 with the vertical or direction same as pile
                            Dim pvT As New StripModel.LoadCase
                            pvT = GenerateInitialPunchingZone(p, F.Thickness, xF, yF, DS.ProjectInfo, F, indxP, i, True)
                            stageResT.Cases.Add(pvT)

                        End If
                    End If

                Next
                ' Groups are added in load case order, so list position i is load case i.
                F.PunchingShearData.TopResults.Add(stageres)
                F.PunchingShearData.BottomResults.Add(stageResT)
            Next

        End Sub
        ''' <summary>
        ''' Builds the critical perimeter for one pile. The pile or header plate outline is taken in
        ''' plan, offset by -dZa and then passed with the footing outline to CalculateShortestPath.
        ''' The resulting pieces become PathSegments. If CalculateShortestPath returns no pieces or
        ''' Nothing, the whole offset outline, closed, is used instead.
        ''' </summary>
        Public Shared Function GenerateInitialPunchingZone(ByRef p As FootingModule.FootingPile, ByRef T As Double, ByRef xF() As Double, ByRef yF() As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef F As FootingModule.Footing, ByRef iPILE As Integer, ByRef MyN As Integer, ByVal LookAtTension As Boolean) As StripModel.LoadCase
            GenerateInitialPunchingZone = New StripModel.LoadCase
            Dim PdZ As Double = 0.0  'Plate thickness
            If p.UseHeaderPlate Then
                If p.PlateT > 0.0 Then PdZ = p.PlateT
            End If
            Dim dZa As Double 'vertical distance between cap and initial prefimeter or pile perimeter

            ' For compression dZa is half the depth above the embedded pile and plate. Example:
            ' with T 0.9, embedment 0.1, plate 0.02 and ConvDX 1, dZa = 0.5 × (0.9 - 0.12) = 0.39.
            dZa = 0.5 * (T - Math.Max(p.EmbedmentIntoCap + PdZ, 0.0) * MyI.ConvDX)
            ' For tension dZa is half the embedment depth. Example: an embedment of 0.1 gives
            ' 0.05.
            If LookAtTension = True Then dZa = 0.5 * (p.EmbedmentIntoCap) * MyI.ConvDX

            Dim Outerpoly As List(Of SlabReinforcement.SlabPoint)
            ' The outline is turned by the footing THETA minus the pile's localROT, in degrees
            ' converted to radians.
            Dim dLocalAng As Double = F.THETA - p.localROT
            Dim Ang As Double
            Ang = ToRadians(dLocalAng)
            Outerpoly = New List(Of SlabReinforcement.SlabPoint)
            Dim LX As Double
            Dim LY As Double
            ' Helical piles without a plate use the anchor's own coordinate path; those with a
            ' plate of positive width use a square of that width.
            If p.Element.IsHelical Then
                If p.UseHeaderPlate = False Then
                    With p.Element
                        Outerpoly = ModMain.HelicalAnchors(.MyPile.Index).ReturnCoordinatePath(.X, .Y, MyI.ConvDX, Ang)
                        If ModMain.HelicalAnchors(.MyPile.Index).SectionType = eHel_Pile_Section_type.Pipe Or ModMain.HelicalAnchors(.MyPile.Index).HasExternalPipe Or ModMain.HelicalAnchors(.MyPile.Index).HasExternalRC Then
                        End If


                    End With
                Else
                    If p.PlateB > 0.0 Then
                        Outerpoly.Clear()
                        LY = p.PlateB * MyI.ConvDX
                        LX = LY

                        Outerpoly = SetPathRect(LX, LY, p.Element.X, p.Element.Y, Ang, True)
                        Outerpoly.RemoveAt(4)
                    End If
                End If
            Else
                ' Piles that are not helical take the section of their first layer's
                ' NonHelicalIndex and build the outline from it.
                Dim S As Integer = 1
                Dim i As Integer
                Dim CSB As New ConcreteSection(S)

                i = p.Element.MyPile.Li(0).NonHelicalIndex
                CopySections(ModMain.NonHelicalSections(i).getConcreteSection, CSB)
                Dim Rdetail As New SectionAnalysis.SectionState
                Rdetail.SetFromConcreteSection(CSB, 0.0, True, False, True, 0, CSB.IsEnabled, 1, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
                Select Case CSB.Type
                    Case eConcreteSectionType.Circular_Composite_RC
                        ' Round steel cores give a circle of half the section depth, which is not
                        ' turned; other steel types give a rectangle of depth by flange width,
                        ' turned by the pile angle.
                        Select Case CSB.SteelBeams(0).SteelSection.Type
                            Case eSteelShape.CircularBar, eSteelShape.Pipe
                                Dim D As Double
                                D = CSB.SteelBeams(0).SteelSection.D * 0.5 * MyI.ConvDX
                                Outerpoly = SetCircularNodePath(D, p.Element.X, p.Element.Y, True)
                            Case Else                                 'Square RC  Composite
                                Dim W As Double
                                Dim H As Double
                                W = CSB.SteelBeams(0).SteelSection.bf * MyI.ConvDX
                                H = CSB.SteelBeams(0).SteelSection.D * MyI.ConvDX
                                Outerpoly = SetPathRect(H, W, p.Element.X, p.Element.Y, Ang, True)

                        End Select
                        ' A header plate of positive width replaces the core outline with a square
                        ' of the plate width.
                        If p.UseHeaderPlate Then
                            If p.PlateB > 0.0 Then
                                Outerpoly.Clear()
                                LY = p.PlateB * MyI.ConvDX
                                LX = LY

                                Outerpoly = SetPathRect(LX, LY, p.Element.X, p.Element.Y, Ang, True)
                            End If

                        End If

                    ' Other section types take the section's contour 1 from the section state.
                    Case Else
                        'generate a path from the concrete composite region
                        For i = 1 To Rdetail.Slice.Contours(1).Nodes.Count - 1
                            Outerpoly.Add(New SlabReinforcement.SlabPoint With {.X = Rdetail.Slice.Contours(1).Nodes(i).x, .Y = Rdetail.Slice.Contours(1).Nodes(i).y})

                        Next

                        Dim xc As Double
                        Dim yc As Double
                        ' Contour points are local to the section, so they are scaled by ConvDX
                        ' and moved to the pile's plan position (its local position plus the
                        ' footing centre).
                        xc = p.localX + F.CenterX
                        yc = p.localY + F.CenterY
                        For Each n In Outerpoly
                            n.X *= MyI.ConvDX
                            n.Y *= MyI.ConvDX
                            n.Z *= MyI.ConvDX
                            n.X += xc
                            n.Y += yc
                        Next

                End Select

            End If
            'we need to generate an inner path
            Dim Innerpoly As New List(Of SlabReinforcement.SlabPoint)
            ' The inner path is the outline offset by -dZa in plan.
            Innerpoly = Offset_NodePathXYplane(Outerpoly, -dZa, False)
            'we need to tace the outer footing path

            Dim OuterFooting As New ObbeNia.sPolylineType
            ' Both polylines are closed so that the containment and intersection tests treat them
            ' as areas.
            For i = 0 To xF.Count - 1
                OuterFooting.addVertex(New ObbeNia.sPolylineVertexType(xF(i), yF(i), 0.0))
            Next
            OuterFooting.closed = True
            Dim polyInnerPile As New ObbeNia.sPolylineType
            For i = 0 To Innerpoly.Count - 1

                polyInnerPile.addVertex(New ObbeNia.sPolylineVertexType(Innerpoly(i).X, Innerpoly(i).Y, Innerpoly(i).Z))
            Next

            polyInnerPile.closed = True

            Dim shortestPath As List(Of ObbeNia.sPolylineType)
            ' CalculateShortestPath returns perimeter pieces and shortcut lines to the footing
            ' edge; each becomes one PointPath.
            shortestPath = CalculateShortestPath(OuterFooting, polyInnerPile)
            If shortestPath IsNot Nothing Then
                For Each gg In shortestPath
                    Dim NN As New List(Of SlabReinforcement.SlabPoint)
                    For Each v In gg.vertex
                        NN.Add(New SlabReinforcement.SlabPoint With {.X = v.x, .Y = v.y, .Z = v.z})


                    Next
                    Dim myR As New StripModel.PointPath
                    myR.Points.AddRange(NN)
                    GenerateInitialPunchingZone.PathSegments.Add(myR)

                Next
                ' An empty result falls back to the whole inner path, closed by repeating its
                ' first point when the first and last points do not match in plan.
                If shortestPath.Count = 0 Then
                    Dim Nn As New StripModel.PointPath
                    Nn.Points.AddRange(Innerpoly)
                    If Innerpoly.Count > 0 Then
                        If Not Innerpoly(0).NodeMatchesToPlan(Innerpoly(Innerpoly.Count - 1), 8) Then Nn.Points.Add(Innerpoly(0).Clone)
                    End If
                    GenerateInitialPunchingZone.PathSegments.Add(Nn)
                End If


            Else
                'just add the path
                Dim myR As New StripModel.PointPath
                myR.Points.AddRange(Innerpoly)
                If Innerpoly.Count > 0 Then
                    If Not Innerpoly(0).NodeMatchesToPlan(Innerpoly(Innerpoly.Count - 1), 8) Then myR.Points.Add(Innerpoly(0).Clone)
                End If
                GenerateInitialPunchingZone.PathSegments.Add(myR)
            End If


            ' Index links the perimeter to its pile, and Note carries the pile name for reporting.
            GenerateInitialPunchingZone.Index = iPILE
            GenerateInitialPunchingZone.Note = p.Element.MyPile.Name
        End Function
        ''' <summary>
        ''' Trims a pile perimeter against the footing outline and looks for shortcuts from
        ''' perimeter vertices to the outline. Vertices outside the outline are replaced by the
        ''' outline crossings. With more than two crossings the perimeter splits into pieces and the
        ''' longest is kept. A result under 6 vertices is returned as the only item. Otherwise the
        ''' result lists perimeter pieces between shortcut vertices, followed by every shortcut line
        ''' kept.
        ''' </summary>
        Public Shared Function CalculateShortestPath(polyOuter As ObbeNia.sPolylineType, polyInnerOriginal As ObbeNia.sPolylineType) As List(Of ObbeNia.sPolylineType)
            ' A flag per perimeter vertex marks it as outside the outline; intOuterOutside turns
            ' True if any vertex is.
            Dim isOuterOuside(0 To polyInnerOriginal.maxVertex) As Boolean
            Dim intOuterOutside As Boolean = False
            'determine points of inner vertexes that are outside of the outer polygon
            For i = 0 To polyInnerOriginal.vertex.Count - 1
                If polyOuter.containsVertex(polyInnerOriginal.vertex(i)) Then
                    isOuterOuside(i) = False
                Else
                    isOuterOuside(i) = True
                    intOuterOutside = True
                End If
            Next

            '**********************************************************************
            '*  then we generate a path which only consists on those segments     * 
            '*   which lie outside the outer polygon                              *
            '*   if there are more than 4, all the points between the first and last part of the path for the points that lie outside must be ready for trimming *
            '*   The determination of those points that are included in the resulting segments is straigthforward . since the path is ccw the points after the first point in the polygon are all included, the points previous to the last are not left out  *
            '*   We only need to re-write those points before the first point that lies withthe polygon   *
            Dim polyInner As New ObbeNia.sPolylineType
            Dim contAdded As Integer = 0
            Dim contAddedLast As Integer = 0
            Dim listvertexAdd As New List(Of Integer)
            ' When every vertex lies inside, the perimeter is used as given.
            If intOuterOutside Then
                ' Walks each edge of the closed perimeter, wrapping the last back to the first. An
                ' edge with both ends inside adds both ends. An edge with one end outside adds its
                ' crossing with the outline, plus its far end when that end is inside. Edges
                ' wholly outside add nothing.
                For i = 0 To polyInnerOriginal.vertex.Count - 1
                    Dim indexVertexThis As Integer = i Mod polyInnerOriginal.vertex.Count
                    Dim indexVertexNext As Integer = (i + 1) Mod polyInnerOriginal.vertex.Count
                    If Not isOuterOuside(indexVertexThis) And Not isOuterOuside(indexVertexNext) Then
                        'both vertexes are inside do nothing
                        polyInner.addVertex(polyInnerOriginal.vertex(indexVertexThis))
                        polyInner.addVertex(polyInnerOriginal.vertex(indexVertexNext))
                    ElseIf Not (isOuterOuside(indexVertexThis) And isOuterOuside(indexVertexNext)) Then
                        Dim slin1 As ObbeNia.slineType
                        slin1 = polyInnerOriginal.getSegmentFromIndex(indexVertexThis)
                        Dim listIntPoint As List(Of ObbeNia.sVertexType)
                        listIntPoint = polyOuter.calcIntersectPointsWithLine(slin1)
                        ' A single crossing is used as it is. With several, a crossing is kept
                        ' only if it passes the side test and lies on the edge within 0.001,
                        ' judged by the two end distances summing to the edge length.
                        If listIntPoint.Count = 1 Then
                            polyInner.addVertex(listIntPoint(0))
                            contAdded += 1
                        Else
                            For Each vert0 In listIntPoint
                                If slin1.pointOnWhichSide(vert0, 0.0) <> 0 Then
                                    Dim D1 As Double
                                    Dim D2 As Double
                                    D1 = slin1.Vertices(0).distanceToVertex(vert0)
                                    D2 = slin1.Vertices(1).distanceToVertex(vert0)
                                    If D1 + D2 - slin1.length() < 0.001 Then
                                        polyInner.addVertex(vert0)
                                        contAdded += 1
                                    End If

                                End If
                            Next
                        End If
                        ' contAddedLast is the position of the latest crossing in polyInner;
                        ' listvertexAdd collects every such position, marking where the perimeter
                        ' enters or leaves the outline.
                        contAddedLast = polyInner.vertex.Count - 1
                        listvertexAdd.Add(contAddedLast)
                        If Not isOuterOuside(indexVertexNext) Then polyInner.addVertex(polyInnerOriginal.vertex(indexVertexNext))

                    End If

                Next
                ' When vertex 0 is inside, polyInner is rotated to start at the last crossing, so
                ' each inside piece runs between consecutive crossings.
                If Not isOuterOuside(0) Then
                    'all the vertexes previous to contadded need to be removed
                    Dim listVertChange As New List(Of ObbeNia.sPolylineVertexType)
                    For kk = contAddedLast To contAddedLast + polyInner.vertex.Count - 1
                        listVertChange.Add(polyInner.vertex(kk Mod (polyInner.vertex.Count)))

                    Next
                    polyInner.vertex = listVertChange
                    Dim listpartitionOut As New List(Of Integer)
                    ' The recorded crossing positions are moved by the same rotation and shifted
                    ' one place in the list; with two or fewer crossings the list is left empty.
                    If contAdded > 2 Then
                        For kk = 0 To listvertexAdd.Count - 1
                            listpartitionOut.Add(listvertexAdd((kk + listvertexAdd.Count - 1) Mod listvertexAdd.Count))
                            listpartitionOut(kk) = (listpartitionOut(kk) + polyInner.vertex.Count - contAddedLast) Mod polyInner.vertex.Count
                        Next
                    End If
                    listvertexAdd = listpartitionOut
                End If
            Else
                ' With no vertex outside, the original perimeter is used.
                polyInner = polyInnerOriginal

            End If
            ' With no crossings the perimeter is closed by repeating its first vertex at the end.
            If contAdded = 0 Then  'we need to close the polygon
                polyInner.vertex.Add(polyInner.vertex(0).clone)
            End If
            ' Positions are paired 0-1, 2-3 and so on, each pair bounding one piece; the longest
            ' piece replaces polyInner. Example: pieces 1.2 and 0.4 long keep the 1.2 piece.
            If contAdded > 2 Then
                'find among the partitioned path that lies outside the longest?
                Dim listLongerPaths As New List(Of ObbeNia.sPolylineType)
                For i = 0 To listvertexAdd.Count - 1 Step 2
                    Dim polyTmp As New ObbeNia.sPolylineType
                    For j = listvertexAdd(i) To listvertexAdd(i + 1)
                        polyTmp.vertex.Add(polyInner.vertex(j))
                    Next
                    listLongerPaths.Add(polyTmp)
                Next

                Dim longerLeng As Double = 0.0
                Dim longerIn As Integer = 0
                Dim LLT As Double
                For i = 0 To listLongerPaths.Count - 1
                    LLT = listLongerPaths(i).length()
                    If LLT > longerLeng Then
                        longerLeng = LLT
                        longerIn = i
                    End If
                Next
                'substitute polyinner with the longest path in the list
                polyInner = listLongerPaths(longerIn)

            End If

            ' Under 6 vertices the shortcut search is skipped and the trimmed perimeter is
            ' returned on its own.
            If polyInner.vertex.Count < 6 Then
                Dim NL As New List(Of ObbeNia.sPolylineType)
                NL.Add(polyInner)
                Return NL
            End If
            polyInner.closed = True
            Dim lengthP = polyInner.length
            ' Half the perimeter length caps how far a vertex may lie from the outline and still
            ' get a shortcut.
            Dim LT As Double = lengthP / 2.0
            Dim stepP(0 To polyInner.maxVertex) As Double
            Dim idxs(0 To polyInner.maxVertex) As Integer
            Dim pointListB(0 To polyInner.maxVertex) As ObbeNia.sVertexType
            ' For each vertex the nearest projection onto the lines of the outline segments is
            ' kept, with that segment's index in idxs; -1 means no projection came closer than LT.
            For i = 0 To polyInner.vertex.Count - 1
                Dim vertexB As ObbeNia.sVertexType = polyInner.vertex(i)
                Dim LTremaining As Double = LT
                idxs(i) = -1
                For j = 0 To polyOuter.vertex.Count - 1

                    Dim projV As ObbeNia.sVertexType = vertexB.projectOnLine(polyOuter.getSegmentFromIndex(j))
                    Dim DD As Double = vertexB.distanceToVertex(projV)
                    If DD < LTremaining Then
                        LTremaining = DD
                        stepP(i) = DD
                        idxs(i) = j
                        pointListB(i) = projV
                    End If
                Next
            Next
            'now check for possible interference with the rest of segments
            For i = 0 To polyInner.vertex.Count - 1
                ' A shortcut is dropped when a point 1% along it, or along a copy nudged by 0.001
                ' in x and y, lies inside the perimeter, meaning the line would run back through
                ' the pile zone.
                If idxs(i) > -1 Then
                    Dim lowp As New ObbeNia.slineType(polyInner.vertex(i), pointListB(i), "0", "ByLayer")
                    Dim lowpShift As New ObbeNia.slineType(polyInner.vertex(i), New ObbeNia.sVertexType(pointListB(i).x + 0.001, pointListB(i).y + 0.001, 0.0), "0", "ByLayer")
                    Dim ptNear As ObbeNia.sVertexType = lowp.getPointAtDistanceFraction(0.01)
                    Dim ptNearShift As ObbeNia.sVertexType = lowpShift.getPointAtDistanceFraction(0.01)
                    If idxs(i) <> -1 Then
                        If polyInner.containsVertex(ptNear) Or polyInner.containsVertex(ptNearShift) Then
                            'invalidate
                            stepP(i) = LT
                            idxs(i) = -1
                        Else
                            For Each vt As ObbeNia.sVertexType In polyInner.vertex
                                If lowp.pointOnWhichSide(vt, 0.0) = 0 Then
                                    'invalidate
                                    stepP(i) = LT
                                    idxs(i) = -1
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            'Now make tests, if we traverse the list a way point must start with a value>-1 and finalize by -1 but not start with -1
            Dim ceroConsec(0 To idxs.Count) As Boolean

            ' A vertex is marked when the vertex after it keeps a shortcut and the vertex before
            ' it did too; such a vertex with its own shortcut is set to -2 below, which takes it
            ' out of the > -1 tests.
            Dim prevIndex As Integer = idxs(polyInner.vertex.Count - 1)
            For i = 0 To polyInner.vertex.Count
                Dim vertexc As Integer = i Mod polyInner.vertex.Count
                Dim vertexd As Integer = (i + 1) Mod polyInner.vertex.Count
                Dim thisIndex As Integer = idxs(vertexc)
                If idxs(vertexd) > -1 AndAlso (prevIndex > -1 Or prevIndex = -999) Then ceroConsec(vertexc) = True
                prevIndex = thisIndex
            Next
            'now make -2 when can change a big segment

            For i = 0 To polyInner.vertex.Count - 1
                ' -2 keeps a vertex out of both the > -1 and the = -1 tests below.
                If ceroConsec(i) And idxs(i) > -1 Then idxs(i) = -2

            Next
            ' countIntersections counts runs, meaning each vertex with a shortcut that directly
            ' follows one without; the first vertex sees the last as its predecessor.
            Dim startsUp As Boolean = False
            If idxs(polyInner.vertex.Count - 1) = -1 Then startsUp = True
            Dim countIntersections As Integer = 0
            For i = 0 To polyInner.vertex.Count - 1
                If startsUp And idxs(i) > -1 Then
                    countIntersections += 1

                End If
                If idxs(i) = -1 Then
                    startsUp = True
                Else
                    startsUp = False
                End If
            Next
            'now with the first segment pointing to vertex with idxs>-1
            'Trim segments of interest and add them as closed poly
            'push initial vertex to the end and forget aboutthe last vertex
            Dim SL1 As Double = 0.0
            ' SL1 totals the length of the pieces built below; it is compared with the perimeter
            ' length at the end.
            Dim FoundPath As Boolean = False
            Dim listpoly As New List(Of ObbeNia.sPolylineType)
            Dim TheseSAreOk As Boolean = False
            Dim pushP As New ObbeNia.sPolylineType
            Dim conts As Integer = 0
            ' Walks up to twice round the perimeter. Each piece starts at a vertex with a shortcut
            ' followed by one without, and collects the shortcut end, that vertex and the vertices
            ' without shortcuts. It ends at the next vertex with a shortcut and that vertex's
            ' shortcut end. Walking stops once countIntersections pieces are built.
            For i = 0 To polyInner.vertex.Count * 2
                Dim ii As Integer = i Mod polyInner.vertex.Count
                Dim jj As Integer = (i + 1) Mod polyInner.vertex.Count
                If Not FoundPath Then
                    ' A piece opens with the shortcut end, the vertex itself and the next vertex.
                    If idxs(ii) > -1 And idxs(jj) = -1 Then
                        SL1 += pointListB(ii).distanceToVertex(polyInner.vertex(ii))
                        pushP.addVertex(pointListB(ii))
                        pushP.addVertex(polyInner.vertex(ii))
                        SL1 += polyInner.vertex(ii).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))

                        FoundPath = True

                    End If
                Else
                    ' Vertices without shortcuts extend the open piece along the perimeter.
                    If idxs(ii) = -1 Then
                        SL1 += polyInner.vertex(ii).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))

                    End If
                    ' The next vertex with a shortcut closes the piece with its shortcut end, and
                    ' a new piece is started unless enough are done.
                    If idxs(jj) > -1 Then

                        SL1 += pointListB(jj).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))
                        pushP.addVertex(pointListB(jj))
                        'here we trim the segments, but we need to insert the intersection points which could create a further big triangle
                        listpoly.Add(pushP)
                        conts += 1
                        'now cycle again when conts is equal to countintersection
                        If conts >= countIntersections Then
                            TheseSAreOk = True
                            Exit For
                        Else
                            pushP = New ObbeNia.sPolylineType

                        End If

                    End If

                End If

            Next


            ' Pieces are returned only when every run closed and they are shorter than the
            ' perimeter or more than one; shortcut lines for every vertex that kept one are then
            ' added.
            Dim NLL As New List(Of ObbeNia.sPolylineType)
            'add the polys projected to the list as lines  and only keep those projected points that are inside the polygon
            If TheseSAreOk AndAlso (SL1 < lengthP Or listpoly.Count > 1) Then
                For Each pp In listpoly
                    NLL.Add(pp)

                Next

            End If
            ' Each kept shortcut becomes a two-point line from the vertex to its projection.
            For i = 0 To idxs.Count - 1
                If idxs(i) > -1 Then
                    Dim np As New ObbeNia.sPolylineType
                    np.addVertex(polyInner.vertex(i))
                    np.addVertex(pointListB(i))
                    NLL.Add(np)

                End If

            Next


            Return NLL
        End Function
        ''' <summary>
        ''' Variant of CalculateShortestPath. It closes the input perimeter and replaces outside
        ''' vertices with crossings without splitting or rotating, and returns the trimmed perimeter
        ''' at once when exactly four crossings are found. Shortcuts are capped by the full
        ''' perimeter length. A shortcut is dropped when it crosses a perimeter edge not next to its
        ''' vertex. A vertex with a shortcut between two vertices without one loses it.
        ''' </summary>
        Public Shared Function CalculateShortestPath_old(polyOuter As ObbeNia.sPolylineType, polyInnerOriginal As ObbeNia.sPolylineType) As List(Of ObbeNia.sPolylineType)
            Dim isOuterOuside(0 To polyInnerOriginal.maxVertex) As Boolean
            Dim intOuterOutside As Boolean = False

            polyInnerOriginal.closed = True
            'determine points of inner vertexes that are outside of the outer polygon
            For i = 0 To polyInnerOriginal.vertex.Count - 1
                If polyOuter.containsVertex(polyInnerOriginal.vertex(i)) Then
                    isOuterOuside(i) = False
                Else
                    isOuterOuside(i) = True
                    intOuterOutside = True
                End If
            Next
            Dim polyInner As New ObbeNia.sPolylineType
            Dim contAdded As Integer = 0
            ' Edges with both ends inside add only their start vertex here, so shared vertices are
            ' not repeated.
            If intOuterOutside Then
                For i = 0 To polyInnerOriginal.vertex.Count
                    Dim indexVertexThis As Integer = i Mod polyInnerOriginal.vertex.Count
                    Dim indexVertexNext As Integer = (i + 1) Mod polyInnerOriginal.vertex.Count
                    If Not isOuterOuside(indexVertexThis) And Not isOuterOuside(indexVertexNext) Then
                        polyInner.addVertex(polyInnerOriginal.vertex(indexVertexThis))
                    ElseIf Not (isOuterOuside(indexVertexThis) And isOuterOuside(indexVertexNext)) Then
                        Dim slin1 As ObbeNia.slineType
                        slin1 = polyInnerOriginal.getSegmentFromIndex(indexVertexThis)
                        Dim listIntPoint As List(Of ObbeNia.sVertexType)
                        listIntPoint = polyOuter.calcIntersectPointsWithLine(slin1)
                        If listIntPoint.Count = 1 Then
                            polyInner.addVertex(listIntPoint(0))
                            contAdded += 1
                        Else
                            For Each vert0 In listIntPoint
                                If slin1.pointOnWhichSide(vert0, 0.0) <> 0 Then
                                    Dim D1 As Double
                                    Dim D2 As Double
                                    D1 = slin1.Vertices(0).distanceToVertex(vert0)
                                    D2 = slin1.Vertices(1).distanceToVertex(vert0)
                                    If D1 + D2 - slin1.length() < 0.001 Then
                                        polyInner.addVertex(vert0)
                                        contAdded += 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                polyInner.closed = True
            Else
                polyInner = polyInnerOriginal
            End If
            ' Four crossings return the trimmed perimeter without any shortcut search.
            If contAdded = 4 Then
                Return New List(Of ObbeNia.sPolylineType) From {polyInner}
            End If
            isOuterOuside = Nothing
            Dim lengthP As Double
            'get the length of the polyline
            For i = 0 To polyInner.vertex.Count - 1
                lengthP += polyInner.getSegmentFromIndex(i).length
            Next
            'half of the length is just the lentgh. we need to find two points that lie equal distance from the removed from the shortest vertex
            Dim LT As Double = lengthP
            ' Here the cap on shortcut length is the whole perimeter length rather than half of
            ' it.
            Dim stepP(0 To polyInner.maxVertex) As Double
            Dim idxs(0 To polyInner.maxVertex) As Integer
            Dim pointListB(0 To polyInner.maxVertex) As ObbeNia.sVertexType


            For i = 0 To polyInner.vertex.Count - 1
                Dim vertexB As ObbeNia.sVertexType = polyInner.vertex(i)
                Dim LTremaining As Double = LT
                idxs(i) = -1
                For j = 0 To polyOuter.vertex.Count - 1

                    Dim projV As ObbeNia.sVertexType = vertexB.projectOnLine(polyOuter.getSegmentFromIndex(j))
                    Dim DD As Double = vertexB.distanceToVertex(projV)
                    If DD < LTremaining Then
                        LTremaining = DD
                        stepP(i) = DD
                        idxs(i) = j
                        pointListB(i) = projV
                    End If
                Next
            Next
            'now check for possible interference with the rest of segments
            For i = 0 To polyInner.vertex.Count - 1
                ' A shortcut is dropped when it intersects any perimeter edge other than the one
                ' ending at its vertex and the one starting there.
                If idxs(i) > -1 Then
                    Dim lowp As New ObbeNia.slineType(polyInner.vertex(i), pointListB(i), "0", "ByLayer")
                    For j = 0 To polyInner.vertex.Count - 1
                        If Not ((i = j) Or i = j + 1 Or (i = 0 And j = polyInner.maxVertex)) Then
                            If lowp.calcIntersectionWithLineContained(polyInner.getSegmentFromIndex(j), True, 0) IsNot Nothing Then
                                'invalidate
                                stepP(i) = lengthP
                                idxs(i) = -1
                            End If
                        End If
                    Next
                End If
            Next

            'if in this easy transition there are two adjacent points in polyInner(i)> points of interference .. the middle point needs to be eliminated

            For i = 1 To polyInner.vertex.Count - 2
                ' A single vertex with a shortcut between two without one loses it; the first and
                ' last vertices are not tested.
                If (idxs(i - 1) = -1 And idxs(i + 1) = -1) And idxs(i) > -1 Then
                    idxs(i) = -1

                End If
            Next
            'Now make tests, if we traverse the list a way point must start with a value>-1 and finalize by -1 but not start with -1
            Dim ceroConsec(0 To idxs.Count) As Boolean

            Dim prevIndex As Integer = idxs(polyInner.vertex.Count - 1)
            For i = 0 To polyInner.vertex.Count
                Dim vertexc As Integer = i Mod polyInner.vertex.Count
                Dim vertexd As Integer = (i + 1) Mod polyInner.vertex.Count
                Dim thisIndex As Integer = idxs(vertexc)
                If idxs(vertexd) > -1 AndAlso (prevIndex > -1 Or prevIndex = -999) Then ceroConsec(vertexc) = True
                prevIndex = thisIndex
            Next
            'now make -2 when can change a big segment

            For i = 0 To polyInner.vertex.Count - 1
                If ceroConsec(i) And idxs(i) > -1 Then idxs(i) = -2

            Next
            Dim startsUp As Boolean = False
            If idxs(polyInner.vertex.Count - 1) = -1 Then startsUp = True
            Dim countIntersections As Integer = 0
            For i = 0 To polyInner.vertex.Count - 1
                If startsUp And idxs(i) > -1 Then
                    countIntersections += 1

                End If
                If idxs(i) = -1 Then
                    startsUp = True
                Else
                    startsUp = False
                End If
            Next
            'now with the first segment pointing to vertex with idxs>-1
            'Trim segments of interest and add them as closed poly
            'push initial vertex to the end and forget aboutthe last vertex
            Dim SL1 As Double = 0.0
            Dim FoundPath As Boolean = False
            Dim listpoly As New List(Of ObbeNia.sPolylineType)
            Dim TheseSAreOk As Boolean = False
            Dim pushP As New ObbeNia.sPolylineType
            Dim conts As Integer = 0
            For i = 0 To polyInner.vertex.Count * 2
                Dim ii As Integer = i Mod polyInner.vertex.Count
                Dim jj As Integer = (i + 1) Mod polyInner.vertex.Count
                If Not FoundPath Then
                    If idxs(ii) > -1 And idxs(jj) = -1 Then
                        SL1 += pointListB(ii).distanceToVertex(polyInner.vertex(ii))
                        pushP.addVertex(pointListB(ii))
                        pushP.addVertex(polyInner.vertex(ii))
                        SL1 += polyInner.vertex(ii).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))

                        FoundPath = True

                    End If
                Else
                    If idxs(ii) = -1 Then
                        SL1 += polyInner.vertex(ii).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))

                    End If
                    If idxs(jj) > -1 Then

                        SL1 += pointListB(jj).distanceToVertex(polyInner.vertex(jj))
                        pushP.addVertex(polyInner.vertex(jj))
                        pushP.addVertex(pointListB(jj))
                        'here we trim the segments, but we need to insert the intersection points which could create a further big triangle
                        listpoly.Add(pushP)
                        conts += 1
                        'now cycle again when conts is equal to countintersection
                        If conts >= countIntersections Then
                            TheseSAreOk = True
                            Exit For
                        Else
                            pushP = New ObbeNia.sPolylineType

                        End If

                    End If

                End If

            Next


            ' Pieces and shortcut lines are collected with the same rules as in
            ' CalculateShortestPath.
            Dim NLL As New List(Of ObbeNia.sPolylineType)
            'add the polys projected to the list as lines  and only keep those projected points that are inside the polygon
            If TheseSAreOk AndAlso (SL1 < lengthP Or listpoly.Count > 1) Then
                For Each pp In listpoly
                    NLL.Add(pp)

                Next

            End If
            For i = 0 To idxs.Count - 1
                If idxs(i) > -1 Then
                    Dim np As New ObbeNia.sPolylineType
                    np.addVertex(polyInner.vertex(i))
                    np.addVertex(pointListB(i))
                    NLL.Add(np)

                End If

            Next


            Return NLL
        End Function
        ''' <summary>
        ''' Projects ver onto the line through lin and returns the point only when it lies on the
        ''' segment, judged by the two end distances summing to the length within 0.0001; otherwise
        ''' it returns Nothing.
        ''' </summary>
        Public Shared Function GetProjectionOnSegment(ByVal ver As ObbeNia.sVertexType, ByVal lin As ObbeNia.slineType) As ObbeNia.sVertexType
            Dim np As ObbeNia.sVertexType = ver.projectOnLine(lin)
            Dim D1 As Double = np.distanceToVertex(lin.Vertices(0))
            Dim D2 As Double = np.distanceToVertex(lin.Vertices(1))
            ' Example: for a segment from 0 to 4, a projection at 5 gives 5 + 1 - 4 = 2, so
            ' Nothing is returned.
            If D1 + D2 - lin.length < 0.0001 Then
                Return np
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Checks every perimeter that CalculatePunchingZones stored. Each case's ratio comes from
        ''' PunchingShearPerimeterCalcCapEtc with its load case factor. Each group keeps its largest
        ''' ratio and the pile giving it, and TotalValue is the largest over all groups; for rock it
        ''' stays 0.
        ''' </summary>
        Public Shared Sub CalculatePunchingCapacitiesAndChecks(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection)
            'Punching Is calculated
            'the capacities are calculated
            'the capacities are compared
            F.PunchingShearData.TotalValue = 0.0
            ' TotalValue is reset before the rock test, so a rock footing reports 0.
            If F.MaterialType = eMaterialType.Rock Then Exit Sub
            'Calculate punching zones
            Dim a As New ShearDesign.ShearCalculator
            ' The starting stress comes from ACI_318_2019_PunchingShearStressVc using the
            ' footing's concrete strength.
            Dim fc As Double = ModMain.Concrete(F.ConcMatIndex).Fc
            Dim res As New FormulaFormatting.FractionBuilder
            Dim varstress As Double = a.ACI_318_2019_PunchingShearStressVc(fc, res, DS.ProjectInfo)
            Dim fy As Double = ModMain.RebarSteel(F.RebarMatIndex).Fb
            ' The stress is converted by ConvEA times ConvLD squared into the units in which it is
            ' later multiplied by perimeter length and depth.
            varstress = varstress * DS.ProjectInfo.ConvEA * DS.ProjectInfo.ConvLD ^ 2
            Dim NC As Integer
            NC = DS.GetNumberOfStages
            Dim MyCode As ConcreteCode = ConcreteCodes(DS.ConcCodeIndex)
            'solve, make sure we can solve with square or circular concrete sections with MU nu
            'The punching check is done for simplicity of a square or circular RC hole in the center, every load case                             .
            Dim htot As Double
            ' htot is the cap thickness converted by ConvDX, used as the depth when reading the
            ' reinforcement ratios.
            htot = F.Thickness * DS.ProjectInfo.ConvDX
            ' Top results hold the compression perimeters, one group per load case.
            For Each o In F.PunchingShearData.TopResults
                o.Demand = 0.0
                'per load case check this 
                For Each d In o.Cases
                    'get the factors from the DS
                    If d.Origin Is Nothing Then
                        ' Perimeters without an origin get the pile's plan position and pile Z,
                        ' where the reinforcement ratios are read.
                        d.Origin = New SlabReinforcement.SlabPoint With {.X = F.Piles(d.Index).Element.X, .Y = F.Piles(d.Index).Element.Y, .Z = F.Piles(d.Index).Element.MyPile.Z}
                    End If
                    ' MyN is the group's load case; MyN2 clamps it to at most NC for the stage
                    ' lookup.
                    Dim MyN As Integer = o.MyN
                    Dim MyN2 As Integer = Math.Min(MyN, NC)

                    Dim soilC As New SoilCodeDefaults.SoilCodeSet
                    Reset_SoilCode(soilC)
                    DS.Return_TempUserCode(MyN, DS.Return_UserCodeIndex, soilC)
                    Dim F_WALL As Double = 1.0
                    ' The factor rule matches the envelope step: 1 by default, the stage wall
                    ' factor if enabled, and the user code value last.
                    If DS.Stages(MyN2).UseWallFS Then F_WALL = DS.Stages(MyN).FS_STR_Wall
                    If soilC.Cases(0).UseWallFS Then F_WALL = soilC.Cases(0).F_Wall
                    ' For codes other than ACI the stress is recomputed per perimeter from the X
                    ' and Y reinforcement ratios found in the strips at the pile point.
                    If MyCode.IsACI() = False Then
                        Dim C_E As Double = 1.0
                        Dim v_rdx As Double
                        Dim v_rdy As Double
                        Dim v_rd0 As Double
                        SlabStrip.CalculateReinforcementRatiosXYatPoint(F.SlabStrips, d.Origin.X, d.Origin.Y, v_rdx, v_rdy, htot)
                        varstress = a.PunchingShearStressStrength(fc, res, DS.ProjectInfo, fy, v_rd0, v_rdx, v_rdy, True, MyCode, 0.0, C_E)
                        varstress *= DS.ProjectInfo.ConvEA * DS.ProjectInfo.ConvLD ^ 2

                    End If
                    ' False selects compression: the positive pile force against the depth above
                    ' the embedded pile.
                    PunchingShearPerimeterCalcCapEtc(d, F, varstress, DS.ProjectInfo, F_WALL, o.MyN, False)
                    ' The group keeps the pile index of its largest ratio as ActiveCase.
                    If d.Ratio > o.Demand Then
                        o.ActiveCase = d.Index
                        o.Demand = Math.Max(o.Demand, d.Ratio)
                    End If
                Next
                F.PunchingShearData.TotalValue = Math.Max(F.PunchingShearData.TotalValue, o.Demand)
            Next
            ' Bottom results hold the tension perimeters of piles with header plates.
            For Each o In F.PunchingShearData.BottomResults
                o.Demand = 0.0
                'per load case check this 
                For Each d In o.Cases
                    Dim MyN As Integer = o.MyN
                    Dim MyN2 As Integer = Math.Min(MyN, NC)

                    Dim soilC As New SoilCodeDefaults.SoilCodeSet
                    Reset_SoilCode(soilC)
                    DS.Return_TempUserCode(MyN, DS.Return_UserCodeIndex, soilC)
                    Dim F_WALL As Double = 1.0
                    If DS.Stages(MyN2).UseWallFS Then F_WALL = DS.Stages(MyN).FS_STR_Wall
                    If soilC.Cases(0).UseWallFS Then F_WALL = soilC.Cases(0).F_Wall
                    If MyCode.IsACI() = False Then
                        Dim C_E As Double = 1.0
                        Dim v_rdx As Double
                        Dim v_rdy As Double
                        Dim v_rd0 As Double
                        SlabStrip.CalculateReinforcementRatiosXYatPoint(F.SlabStrips, d.Origin.X, d.Origin.Y, v_rdx, v_rdy, htot)
                        varstress = a.PunchingShearStressStrength(fc, res, DS.ProjectInfo, fy, v_rd0, v_rdx, v_rdy, True, MyCode, 0.0, C_E)

                    End If
                    ' True selects tension: the negative pile force against the embedment depth.
                    PunchingShearPerimeterCalcCapEtc(d, F, varstress, DS.ProjectInfo, F_WALL, o.MyN, True)
                    If d.Ratio > o.Demand Then
                        o.ActiveCase = d.Index
                        o.Demand = Math.Max(o.Demand, d.Ratio)

                    End If
                Next
                F.PunchingShearData.TotalValue = Math.Max(F.PunchingShearData.TotalValue, o.Demand)
            Next
        End Sub
        ''' <summary>
        ''' Capacity is the total path length times the capacity stress times the effective depth,
        ''' and the demand is the factored axial pile force for load case MyN.
        ''' </summary>
        Public Shared Sub PunchingShearPerimeterCalcCapEtc(ByRef o As StripModel.LoadCase, ByRef FT As FootingModule.Footing, ByRef fvc As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef FS As Double, ByRef MyN As Integer, ByVal OptTensionOnly As Boolean)
            Dim Lt As Double = 0.0
            For Each p In o.PathSegments
                Lt += p.GetLength
            Next
            ' Embedment below zero is clamped to 0, and a header plate adds its thickness.
            Dim ecap As Double
            ecap = FT.Piles(o.Index).EmbedmentIntoCap
            ecap = Math.Max(ecap, 0.0)
            If FT.Piles(o.Index).UseHeaderPlate Then ecap += FT.Piles(o.Index).PlateT

            Dim Dism As Double
            Select Case MyI.UnitSystem
                Case eUnitSystem.eSI


            End Select
            ' Compression depth is the cap thickness minus the converted embedment. Example: 0.9 -
            ' 0.12 = 0.78.
            Dism = FT.Thickness - ecap * (MyI.ConvDX)
            ' Tension uses the pile's EmbedmentIntoCap value as the depth.
            If OptTensionOnly Then Dism = FT.Piles(o.Index).EmbedmentIntoCap
            ' Example: a length of 4, stress 1000 and depth 0.7 give a capacity of 2800.
            o.Threshold = Lt * fvc * Math.Abs(Dism)
            ' Compression keeps only the positive part of Fx times FS and tension only the
            ' negative part; the ratio is then |Shear| over the capacity. Example: Fx 1400 with FS
            ' 1.0 against a capacity of 2800 gives 0.5.
            If Not OptTensionOnly Then
                o.Shear = Math.Max(FT.Piles(o.Index).Element.MyRes.Fx(MyN) * FS, 0.0)
            Else
                If FT.Piles(o.Index).Element.MyRes.Fx(MyN) < 0.0 Then
                    o.Shear = Math.Min(FT.Piles(o.Index).Element.MyRes.Fx(MyN) * FS, 0.0)

                Else
                    o.Shear = 0.0
                End If
            End If

            'lookup that results are stores with structural load casses
            'these are non sorted (arent)
            o.Ratio = Math.Abs(o.Shear) / o.Threshold

        End Sub
    End Class


End Module
