' Computes a factor of safety for a sliced circular slip surface and places wall, wave and
' soil-nail loads onto the slices that feed it. SetSlices or SetSlicesCustomLimits builds the slip
' surface first, regenerating it when its departure side changes the wall or side indices, and
' then fills Slices. Slope_Bishop iterates the factor to convergence, while Slope_Ordinary
' computes it in one pass. Both combine per-slice moments about the slip centre with the
' instance-level sums ExternalLoad, BaseElevation, BaseLength and WallResistance. Nail forces are
' stored per nail index in the parallel result arrays, and Surface2 decides where nail-mass soil
' parameters apply.
Partial Friend Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Slices are always scanned from index BinaryResources.GetInt(1) up to the upper bound.
        ''' The lookups below assume the slices run left to right, so the first slice's LeftX and
        ''' the last slice's RightX bound the whole strip.
        ''' </summary>
        Public Slices() As Slice
        ''' <summary>
        ''' Written by Slope_Bishop, both on convergence and when it runs out of iterations, and by
        ''' Slope_Ordinary after its single pass.
        ''' </summary>
        Public FactorOfSafety As Double
        ''' <summary>
        ''' Set from BinaryResources.GetInt(0) on a converged or single-pass result, and from
        ''' GetInt(1) when Slope_Bishop exhausts SearchSettings.nIter.
        ''' </summary>
        Public HasResult As Boolean
        Public TotalWeight As Double

        ''' <summary>
        ''' Side sign passed into the nail tension and shear calculations. SetSlices sets it to -1
        ''' when the slip departs only at the left wall. In Bishop_PlaceSoilNailFxFyMXY it also sets
        ''' the direction of the shear-angle offset.
        ''' </summary>
        Public DR_Side As Integer
        Public Cohesion As Double
        ''' <summary>
        ''' Added to the driving sum ff in both methods, and cleared by ResetResults.
        ''' </summary>
        Public ExternalLoad As Double
        ''' <summary>
        ''' Added to the driving sum ff alongside ExternalLoad, and cleared by ResetResults.
        ''' </summary>
        Public BaseElevation As Double
        ''' <summary>
        ''' In Slope_Bishop it is added to the resisting sum after division by the current factor,
        ''' so its share changes on each iteration.
        ''' </summary>
        Public DrivingSideHelper As Double
        ''' <summary>
        ''' Holds the driving sum ff from the iteration at which Slope_Bishop converged.
        ''' </summary>
        Public AbsoluteForceSum As Double
        ''' <summary>
        ''' Holds the resisting sum GX from the iteration at which Slope_Bishop converged.
        ''' </summary>
        Public MomentSum As Double
        ''' <summary>
        ''' Added to the resisting sum GX in both methods.
        ''' </summary>
        Public BaseLength As Double
        ''' <summary>
        ''' Both methods read this instance's value, not the Analysis argument's, and add it to the
        ''' resisting sum.
        ''' </summary>
        Public WallResistance As Double
        ''' <summary>
        ''' Sum of the per-slice BoundaryPressure values, used as a force-equilibrium check. Both
        ''' methods reset it before their slice loops.
        ''' </summary>
        Public BaseForce As Double

        ''' <summary>
        ''' This array and the next four are indexed by nail position kw and filled by
        ''' Bishop_PlaceSoilNailFxFyMXY. Each must have a slot for every nail in
        ''' StageObject.SoilNails.
        ''' </summary>
        Public NailAxialForces() As Double
        Public NailResults() As Double
        Public BaseWidths() As Double
        Public ActiveForce() As Double
        Public BaseLength2() As Double
        Public AccumulatedLoad() As Double
        ''' <summary>
        ''' Passed by reference into CAP_SoilNail_GEO_Shear together with the nail index.
        ''' </summary>
        Public NailMatrix(,) As Double

        Public Radius As Double

        ''' <summary>
        ''' Outline of the soil-nail mass as built by GenerateSoilNailMassLine.
        ''' UseSoilMassParameters tests points against it.
        ''' </summary>
        Public Surface2 As SurfaceLineModule.SurfaceLine
        Public CrackDepth As Double
        Public BaseShearStrength As Double
        Private ChildAnalysis As SlopeAnalysis

        ''' <summary>
        ''' Applies a lateral load at two slices, each scaled by Wy. The left slice takes a WaveLoad
        ''' force found at the wall X, and the right slice takes the negated LoadZ force found at
        ''' the right boundary X. A slice receives nothing when no slice contains its point.
        ''' </summary>
        Public Sub MP_WavePressureQx_MFX(ByRef PI As WallAnalysis.WallSolver, ByRef i As Integer, ByRef Slices() As Slice, ByRef WaterSlice As Integer,
                                       ByRef Wy As Double, ByRef myWall As StageHelpers.WallModel)
            Dim QxR, QxL, MzR As Double
            Dim SIDE, MREF, EL As Double
            Dim L, R As Integer
            Dim RightSliceBottom As Double

            L = -1 : R = -1

            SIDE = WallAnalysis.WallSolver.ForceAndLocation(PI.WaveLoad, PI.RES.EL, i, EL, MREF)

            ' x starts as the wall's X. It is an Object so that it can be passed to
            ' Find_RT_Xlimits_AtEL.
            Dim x As Object = myWall.MyWall.X
            Dim Y As Object
            Dim Z As Double

            With myWall.MyWall
                ' For an RT wall, the right limit Y is taken at elevation Z, which lies below the
                ' top by a multiple of the wall length L. x is then restored to the wall X, so
                ' only Y survives from the call.
                If .UseRT_Wall Then
                    Z = .Top - BinaryResources.GetDouble(17) * .L
                    WallStressCalculator.Find_RT_Xlimits_AtEL(myWall.TieRods, Z, x, Y)
                    x = .X
                Else
                    ' Without an RT wall, the right limit is the X of the first point of a fixed
                    ' stage's right surface.
                    Y = myWall.Stages(BinaryResources.GetInt(1)).RightSurface(BinaryResources.GetInt(1)).X
                End If

                ' Both points are sought a fixed offset below the wall top.
                ' ReturnSliceIndexAtPoint gives -1 when the point lies outside the slice strip or
                ' inside no slice.
                L = ReturnSliceIndexAtPoint(Slices, x, .Top - BinaryResources.GetDouble(16))
                R = ReturnSliceIndexAtPoint(Slices, Y, .Top - BinaryResources.GetDouble(16))
            End With
            ' The RT right wall can cross the slope below the wall-top offset. When Y lies within
            ' the strip's span but no slice was found, the search is repeated at the elevation of
            ' stage i's right surface.
            If myWall.MyWall.UseRT_Wall Then

                'Does the right wall intersect the slope?
                'If so find the intersection
                If R < BinaryResources.GetInt(1) AndAlso (Y < Slices(Slices.GetUpperBound(BinaryResources.GetInt(1))).RightX And Y >= Slices(BinaryResources.GetInt(1)).LeftX) Then

                    R = ReturnSliceIndexAtPoint(Slices, Y, myWall.Stages(i).RightSurface(BinaryResources.GetInt(1)).Y)

                End If
            End If


            If L >= BinaryResources.GetInt(1) Then
                ' EL is replaced by the left slice's base-left elevation, so the wave force and
                ' its moment reference MREF are evaluated at the slip base under the wall.
                EL = Slices(L).BottomLeftY
                QxL = WallAnalysis.WallSolver.ForceAndLocation(PI.WaveLoad, PI.RES.EL, i, EL, MREF)

                ' The force is distributed only when it differs from the GetDouble(8) value. It is
                ' applied at x with moment reference MREF.
                If QxL <> BinaryResources.GetDouble(8) Then Slices(L).Force_GenerateMomentsForcesXYToSlices(QxL * Wy, BinaryResources.GetDouble(8), x, MREF, WaterSlice, BinaryResources.GetInt(0), BinaryResources.GetInt(1))

            End If
            If R >= BinaryResources.GetInt(1) Then
                RightSliceBottom = Slices(R).BottomLevel
                ' Uses PI.LoadZ rather than the wave load, evaluated at the right slice's bottom
                ' level. The sign is flipped so that the right-side force acts opposite to the
                ' left one.
                QxR = -WallAnalysis.WallSolver.ForceAndLocation(PI.LoadZ, PI.RES.EL, i, RightSliceBottom, MzR)

                If QxR <> BinaryResources.GetDouble(8) Then Slices(R).Force_GenerateMomentsForcesXYToSlices(QxR * Wy, BinaryResources.GetDouble(8), Y, MzR, WaterSlice, BinaryResources.GetInt(0), BinaryResources.GetInt(1))
            End If

        End Sub

        ''' <summary>
        ''' Returns, boxed in an Object, the index of the first slice tied to WallIndex, or -1 when
        ''' none is found. For an RT wall it instead locates the slice under the point (PX, PZ), so
        ''' that a continuous back wall is matched by position.
        ''' </summary>
        Public Function ReturnSliceAtWallIndex(ByRef Slices() As Slice, ByRef WallIndex As Integer, ByRef Bcheck_RT As Boolean,
                                               ByRef StageObject As SummaryTableBuilder.DesignSection, ByRef PX As Double, ByRef PZ As Double) As Object

            Dim i As Integer
            Dim e As Integer = -1
            If Not Bcheck_RT Then
                For i = BinaryResources.GetInt(1) To Slices.GetUpperBound(BinaryResources.GetInt(1))
                    If Slices(i).WallIndex = WallIndex Then Return i
                Next
            Else
                If Not StageObject.Walls(WallIndex).MyWall.UseRT_Wall Then
                    For i = BinaryResources.GetInt(1) To Slices.GetUpperBound(BinaryResources.GetInt(1))
                        If Slices(i).WallIndex = WallIndex Then Return i
                    Next
                Else
                    'Return the slice at the point to account for a continuous back wall
                    For i = BinaryResources.GetInt(1) To Slices.GetUpperBound(BinaryResources.GetInt(1))
                        ' The interval is open on the left and closed on the right, so a PX that
                        ' falls exactly on a shared boundary belongs to the left-hand slice.
                        If PX > Slices(i).LeftX And PX <= Slices(i).RightX Then
                            ' y is the slip-base elevation at PX, interpolated linearly between
                            ' the slice's base-left point and its bottom level at RightX.
                            Dim y As Double = GeometryHelpers.Find_VALinBetweenX(PX, Slices(i).LeftX, Slices(i).BottomLeftY, Slices(i).RightX, Slices(i).BottomLevel)
                            ' A point at or below the slip base stops the search and yields -1. A
                            ' point above the base returns this slice.
                            If PZ <= y Then
                                Exit For
                            Else
                                Return i
                            End If
                        End If
                    Next

                End If


            End If
            Return e
        End Function
        ''' <summary>
        ''' Gives the index of the first slice whose PointInSlice accepts (PX, PZ), or -1. Slices
        ''' must hold at least one slice, because both ends of the strip are read before the loop.
        ''' </summary>
        Public Function ReturnSliceIndexAtPoint(ByRef Slices() As Slice, ByRef PX As Double, ByRef PZ As Double) As Integer

            Dim i As Integer
            Dim e As Integer = -1
            Dim n As Integer = Slices.GetUpperBound(BinaryResources.GetInt(1))
            ' Points on or beyond the strip's outer edges are rejected before any slice is tested.
            If (PX <= Slices(BinaryResources.GetInt(1)).LeftX Or PX >= Slices(n).RightX) Then Return e
            For i = BinaryResources.GetInt(1) To n
                If Slices(i).PointInSlice(PX, PZ) Then
                    Return i
                End If
            Next

            Return e
        End Function

        ''' <summary>
        ''' Whether (x, y) lies in the soil-nail mass, where the nail mass parameters apply: inside
        ''' the outline of the nail mass line (Surface2, from the wall point at its foot along the
        ''' nail ends up to the top end) closed by the wall's vertical, or above the top end between
        ''' it and the wall. False when the stage has no nail mass line.
        ''' </summary>
        Public Function UseSoilMassParameters(ByVal x As Double, ByVal y As Double) As Boolean
            ' A closed outline needs at least two points. With fewer, or with no line, nail-mass
            ' parameters never apply.
            If Surface2 Is Nothing OrElse Surface2.Points Is Nothing OrElse Surface2.Points.Length < 2 Then Return False
            Dim pts() As GraphDrawing2.DataPoint = Surface2.Points
            Dim n As Integer = pts.GetUpperBound(0)
            Dim wall As GraphDrawing2.DataPoint = pts(0), top As GraphDrawing2.DataPoint = pts(n)
            ' The endpoints are ordered so that top is the higher one, whichever direction the
            ' line was stored in.
            If top.Y < wall.Y Then wall = pts(n) : top = pts(0)
            ' Above the top end, the test is whether x lies between top.X and wall.X, inclusive.
            ' With top.X=2 and wall.X=0, x=1 gives (1-2)(1-0)=-1, which is inside, and x=3 gives
            ' 1*3=3, which is outside.
            If y >= top.Y Then Return (x - top.X) * (x - wall.X) <= 0
            ' Ray cast over the closed outline: the line's segments and the wall's vertical from
            ' the top end's level down to the wall point.
            Dim poly As New List(Of GraphDrawing2.DataPoint)(pts)
            Dim corner As GraphDrawing2.DataPoint
            corner.X = wall.X : corner.Y = top.Y
            ' The corner (wall.X, top.Y) closes the outline. The wrap-around from the corner back
            ' to pts(0) then supplies the wall's vertical edge.
            poly.Add(corner)
            Dim inside As Boolean = False
            For k As Integer = 0 To poly.Count - 1
                Dim a As GraphDrawing2.DataPoint = poly(k), b As GraphDrawing2.DataPoint = poly((k + 1) Mod poly.Count)
                ' An edge counts only when it straddles the level y. The strict ">" on both ends
                ' keeps a shared vertex from being counted twice, and it skips horizontal edges,
                ' so b.Y - a.Y never divides by zero.
                If (a.Y > y) <> (b.Y > y) Then
                    ' The crossing's X is found by linear interpolation. For a=(0,0), b=(2,2) and
                    ' y=1 it is 0+1*2/2=1, so a point at x=0.5 toggles inside and one at x=1.5
                    ' does not.
                    If x < a.X + (y - a.Y) * (b.X - a.X) / (b.Y - a.Y) Then inside = Not inside
                End If
            Next
            Return inside
        End Function

        ''' <summary>
        ''' Builds Line from the end points of the nails active at stage Sti. It returns True only
        ''' when a line was written. An empty list, too few active nails or any exception returns
        ''' False, and exceptions are swallowed by the empty Catch.
        ''' </summary>
        Public Function GenerateSoilNailMassLine(ByRef Line As SurfaceLineModule.SurfaceLine, ByRef SupportElements As List(Of SoilNail), ByRef Sti As Integer) As Boolean
            'This function generates a surface line through the soil nail elements that are active in the stage
            Dim Generated As Boolean

            ' Generated still holds its default False here.
            If SupportElements.Count = 0 Then Return Generated

            Dim AnchorXs(), AnchorZs(), EndXs(), EndZs() As Double
            Dim i, j, k As Integer
            Dim n, SL As Integer
            Dim e As Double

            ' n is the last filled index. It starts at -1 and the four arrays grow by one slot for
            ' each active nail, so index n always holds the most recent nail.
            n = -1
            Try
                For k = BinaryResources.GetInt(1) To SupportElements.Count - BinaryResources.GetInt(0) 'Collect the active elements and store their points in four arrays
                    If SupportElements.Item(k).IsActive(Sti) Then
                        n = n + BinaryResources.GetInt(0)
                        ReDim Preserve EndXs(n), EndZs(n), AnchorXs(n), AnchorZs(n)
                        AnchorXs(n) = SupportElements(k).AnchorX
                        EndXs(n) = SupportElements(k).EndX
                        EndZs(n) = SupportElements(k).EndZ
                        AnchorZs(n) = SupportElements(k).AnchorZ
                    End If

                Next

                If n < BinaryResources.GetInt(1) Then Exit Try
                ' e, the largest anchor X, becomes the X of the line's anchor-side point.
                e = GeometryHelpers.Array_FindMax(AnchorXs)
                GeometryHelpers.Array_FindMin(AnchorXs)
                ' A single active nail leaves the function without a line.
                If n = 0 Then Exit Try
                ' Exchange sort that puts end elevations in descending order. All four arrays are
                ' swapped together so that each nail's coordinates stay aligned, and index n ends
                ' up holding the lowest nail.
                If n > BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To n - BinaryResources.GetInt(0)
                        For j = i + BinaryResources.GetInt(0) To n
                            If EndZs(i) < EndZs(j) Then
                                GeometryHelpers.SwapValues(EndZs(i), EndZs(j))
                                GeometryHelpers.SwapValues(EndXs(i), EndXs(j))
                                GeometryHelpers.SwapValues(AnchorXs(i), AnchorXs(j))
                                GeometryHelpers.SwapValues(AnchorZs(i), AnchorZs(j))
                            End If

                        Next
                    Next


                    'collect the surface line points
                    If AnchorXs(n) >= EndXs(n) Then
                        ReDim Preserve Line.Points(BinaryResources.GetInt(3) - 1)
                        Line.Points(BinaryResources.GetInt(1)).X = e
                        ' This point sits at the largest anchor X. It is lowered from the lowest
                        ' anchor toward that nail's end by the GetDouble(17) fraction of their
                        ' height difference.
                        Line.Points(BinaryResources.GetInt(1)).Y = AnchorZs(n) - BinaryResources.GetDouble(17) * (AnchorZs(n) - EndZs(n)) 'Ensure no intersection with non modified slice bottom
                        Line.Points(BinaryResources.GetInt(0)).X = EndXs(n)
                        Line.Points(BinaryResources.GetInt(0)).Y = EndZs(n)
                        SL = BinaryResources.GetInt(0)
                        ' Walks upward from the second-lowest nail. An end is appended only when
                        ' it reaches further left than the last point kept, so X keeps decreasing
                        ' along the line and nails that are shorter in plan are skipped.
                        For i = n - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                            If EndXs(i) < Line.Points(SL).X Then
                                SL = SL + BinaryResources.GetInt(0)
                                ReDim Preserve Line.Points(SL)
                                Line.Points(SL).X = EndXs(i)
                                Line.Points(SL).Y = EndZs(i)

                            End If
                        Next

                        ' Only this branch hands the point order to ReverseIfRequired. The
                        ' rightward branch below leaves its points in the order they were built.
                        Line.ReverseIfRequired()

                    Else
                        'collect the surface line points
                        ReDim Preserve Line.Points(BinaryResources.GetInt(3) - 1)
                        Line.Points(BinaryResources.GetInt(1)).X = e
                        ' For rightward nails, the anchor-side point takes the lowest nail's end
                        ' elevation rather than an interpolated one.
                        Line.Points(BinaryResources.GetInt(1)).Y = EndZs(n) 'Ensure no intersection with non modified slice bottom
                        Line.Points(BinaryResources.GetInt(0)).X = EndXs(n)
                        Line.Points(BinaryResources.GetInt(0)).Y = EndZs(n)
                        SL = BinaryResources.GetInt(0)
                        For i = n - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                            ' The mirror of the leftward walk: an end is kept only when it lies
                            ' further right than the last point kept.
                            If EndXs(i) > Line.Points(SL).X Then
                                SL = SL + BinaryResources.GetInt(0)
                                ReDim Preserve Line.Points(SL)
                                Line.Points(SL).X = EndXs(i)
                                Line.Points(SL).Y = EndZs(i)

                            End If
                        Next

                    End If

                    ' This is reached only when more than GetInt(1) nails are active, after one of
                    ' the two branches has filled Line.
                    Generated = True
                End If

            Catch ex As Exception

            End Try

            Return Generated
        End Function

        ''' <summary>
        ''' Iterative Bishop solution. Each pass computes every slice's base normal force from the
        ''' trial factor CurrentFS, then forms a new estimate as resisting over driving moment and
        ''' relaxes toward it until the two agree within SearchSettings.Tolerance. Results go to
        ''' Analysis, while the extra resisting terms are read from this instance.
        ''' </summary>
        Public Sub Slope_Bishop(ByRef wallI As Integer, ByRef StageObject As SummaryTableBuilder.DesignSection, ByRef Analysis As SlopeAnalysis, ByRef SearchSettings As SlopeSearchSettings,
                                ByRef InfoRT As BoringHelpers.Boring, ByRef Direction As Integer, ByRef PZ As SlipPoint, ByRef Wa As Double, ByRef Ws As Double,
                                ByRef CheckSumForce As Integer, ByRef pss As List(Of EarthPressure.SoilLayer2), ByRef OGate As SoilCodeDefaults.SoilCodeSet)

            Dim p, i, xx, LastIteration As Integer
            Dim ReqdFS2, CurrentFS As Double
            Dim VxSliceLeft, VzSliceLeft As Double
            Dim ff, GX, SS, SlopeFS, Z As Double
            Dim CosAlpha(), SinAlpha(), TanPhi() As Double
            Dim UserForceXLeft, UserForceYLeft As Double
            Dim Converged As Boolean
            Dim FCx, FCy As Double

            p = Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
            ReDim CosAlpha(p), SinAlpha(p), TanPhi(p)


            For i = BinaryResources.GetInt(1) To p
                CosAlpha(i) = Math.Cos(Analysis.Slices(i).BaseAngle)
                SinAlpha(i) = Math.Sin(Analysis.Slices(i).BaseAngle)
                ' SetSumFy is called on each slice before the loop reads its Heave.
                Analysis.Slices(i).SetSumFy()
                TanPhi(i) = Math.Tan(Analysis.Slices(i).FrictionAngle)
            Next

            ' When Direction equals GetInt(0) every base sine is negated. This mirrors the driving
            ' moments, and the normal-force terms that use the sine, for a slip facing the other
            ' way.
            If Direction = BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(1) To p
                    SinAlpha(i) = -SinAlpha(i)
                Next
            End If


            CurrentFS = BinaryResources.GetDouble(9)
            ReqdFS2 = BinaryResources.GetDouble(9)    'Assign a starting value
            ' These terms are read from this instance, not from Analysis, so the two must be set
            ' consistently when they are different objects.
            UserForceXLeft = WallResistance
            UserForceYLeft = DrivingSideHelper
            ' Converged doubles as a flag: when it is true at the top of a pass, that pass writes
            ' the boundary pressures and leaves the Sub.
            Converged = BinaryResources.GetInt(1)

            Dim N2(p), ZS(p), G(p), MS(p) As Double

            ' The code-case slope factor is floored at the GetDouble(9) value. Together with
            ' CurrentFS it scales the friction and cohesion terms of the normal force.
            SlopeFS = Math.Max(OGate.Cases(BinaryResources.GetInt(1)).F_Slope, BinaryResources.GetDouble(9))
            LastIteration = SearchSettings.nIter
            xx = BinaryResources.GetInt(1)
            Do While xx <= LastIteration

                FCx = BinaryResources.GetDouble(8)
                FCy = BinaryResources.GetDouble(8)
                Analysis.BaseForce = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(1) To p
                    G(i) = CosAlpha(i) + TanPhi(i) * SinAlpha(i) / (SlopeFS * CurrentFS)
                    ' Bishop's base normal force, computed as (weight minus cohesion times base
                    ' length times sine over F) divided by (cosine plus tanφ times sine over F),
                    ' with F = SlopeFS*CurrentFS. Heave plays the part of the slice weight here.
                    Analysis.Slices(i).Area = (Analysis.Slices(i).Heave - Analysis.Slices(i).Cohesion2 * Analysis.Slices(i).Length * SinAlpha(i) / (SlopeFS * CurrentFS)) / (CosAlpha(i) + TanPhi(i) * SinAlpha(i) / (SlopeFS * CurrentFS))
                    ' The normal force is floored at the GetDouble(8) value before it enters the
                    ' friction term.
                    Analysis.Slices(i).Area = Math.Max(Analysis.Slices(i).Area, BinaryResources.GetDouble(8))
                    N2(i) = Analysis.Slices(i).Area
                    ZS(i) = Analysis.Slices(i).Heave

                    'Driving moment of the slice
                    SS = Analysis.Slices(i).Radius * SinAlpha(i) * Analysis.Slices(i).Heave

                    ' Available shear strength: cohesion times base length plus normal force times
                    ' tanφ.
                    MS(i) = Analysis.Slices(i).Cohesion2 * Analysis.Slices(i).Length + Analysis.Slices(i).Area * TanPhi(i)
                    ' The mobilised force divides by the raw code-case F_Slope, not by the floored
                    ' SlopeFS used in the normal force.
                    Analysis.Slices(i).EffectiveForce = MS(i) / (OGate.Cases(BinaryResources.GetInt(1)).F_Slope * CurrentFS)
                    FCx = FCx + BinaryResources.GetDouble(8) * Z + Analysis.Slices(i).Radius * MS(i)
                    ' The uplift force's cosine component, times the slice radius, adds to the
                    ' resisting moment.
                    FCx = FCx + Analysis.Slices(i).UpliftForce * CosAlpha(i) * Analysis.Slices(i).Radius ' add vcos(theta)*R

                    FCy = FCy + SS


                Next
                If Converged Then
                    Analysis.BaseForce = BinaryResources.GetDouble(8) 'Reset to zero to check for equilibrium in forces
                    For i = BinaryResources.GetInt(1) To p
                        ' Per-slice horizontal balance. It combines the interslice, boundary and
                        ' loaded-side terms with the mobilised shear resolved by the cosine and
                        ' the base shear plus normal resolved by the sine. The whole is signed by
                        ' Direction, and BaseForce sums the results as an equilibrium check.
                        Analysis.Slices(i).BoundaryPressure = (Analysis.Slices(i).Bearing + Analysis.Slices(i).InterSliceForceLeft + Analysis.Slices(i).ForwardIncrement - Analysis.Slices(i).Kappa - Analysis.Slices(i).LeftLoad + Direction * Analysis.Slices(i).EffectiveForce * CosAlpha(i) - Direction * (Analysis.Slices(i).BaseShearForce + Analysis.Slices(i).Area) * SinAlpha(i) + Direction * (Analysis.Slices(i).ExternalLoad + Analysis.Slices(i).AuxiliaryLoad) * Math.Sin(Analysis.Slices(i).ForceInclination) + Analysis.Slices(i).Nu) * Direction + Analysis.Slices(i).HorizontalDelta
                        Analysis.BaseForce += Analysis.Slices(i).BoundaryPressure
                    Next
                    Exit Sub
                End If


                ' Driving sum: the absolute slice driving moment plus this instance's ExternalLoad
                ' and BaseElevation.
                ff = Math.Abs(FCy) + Analysis.ExternalLoad + Analysis.BaseElevation
                ' Resisting sum. The DrivingSideHelper term is divided by the trial factor, so it
                ' changes from pass to pass.
                GX = FCx + Analysis.BaseLength + UserForceXLeft + UserForceYLeft / CurrentFS



                ' Double division does not throw, so when ff is zero ReqdFS2 becomes Infinity or
                ' NaN and the Catch is never reached.
                Try
                    ReqdFS2 = GX / ff

                Catch ex As Exception

                End Try
                ' Convergence holds when the new estimate lies within a band of CurrentFS whose
                ' relative width is set by SearchSettings.Tolerance.
                If ReqdFS2 >= CurrentFS * (BinaryResources.GetDouble(9) - SearchSettings.Tolerance) And ReqdFS2 <= CurrentFS * (BinaryResources.GetDouble(9) + SearchSettings.Tolerance) Then
                    ReqdFS2 = GX / ff
                    Analysis.FactorOfSafety = ReqdFS2
                    Analysis.HasResult = BinaryResources.GetInt(0)
                    Analysis.AbsoluteForceSum = ff
                    Analysis.MomentSum = GX
                    ' xx is not advanced here. The loop therefore runs one more pass with the
                    ' converged factor, which recomputes the slice forces before the Converged
                    ' branch writes the boundary pressures and exits.
                    Converged = BinaryResources.GetInt(0)
                    Analysis.Slices(BinaryResources.GetInt(1)).InterSliceForceLeft = VxSliceLeft / CurrentFS
                    Analysis.Slices(p).LeftLoad = VzSliceLeft / CurrentFS
                    CurrentFS = ReqdFS2
                Else
                    Try
                        ' Damped update: only a fraction of the gap toward the new estimate is
                        ' taken, divided by the GetDouble(11) value, to stop the factor from
                        ' oscillating.
                        ReqdFS2 = CurrentFS + (ReqdFS2 - CurrentFS) / BinaryResources.GetDouble(11)
                    Catch ex As Exception

                    End Try


                    CurrentFS = ReqdFS2
                    ' Only non-converged passes count against SearchSettings.nIter.
                    xx = xx + BinaryResources.GetInt(0)
                End If

            Loop

            ' This point is reached only when every allowed pass failed to converge. The last
            ' iterate is kept as the factor, and HasResult takes the GetInt(1) value.
            Analysis.HasResult = BinaryResources.GetInt(1)
            Analysis.FactorOfSafety = CurrentFS
        End Sub

        ''' <summary>
        ''' Returns a water force times its lever arm below the slip centre's Y. The force is taken
        ''' at the first slice when Slice1Radius is at or below GetInt(1), and otherwise at the last
        ''' slice. For example, PZ.Y=10, Eta=4 and a ForwardIncrement of 5 above the floor give
        ''' 6*5=30.
        ''' </summary>
        Public Function Slope_FirstSliceWaterMoment(ByRef Analysis As SlopeAnalysis, ByRef PZ As SlipPoint, ByRef Slice1Radius As Integer) As Double
            Dim index As Integer
            Dim Mo, dx As Double

            If Slice1Radius <= BinaryResources.GetInt(1) Then
                index = BinaryResources.GetInt(1)
                dx = PZ.Y - Analysis.Slices(index).Eta
                ' Only the first slice's ForwardIncrement is used on this side, floored at the
                ' GetDouble(8) value.
                Mo = Math.Max(Analysis.Slices(index).ForwardIncrement, BinaryResources.GetDouble(8))
            Else
                index = Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
                dx = PZ.Y - Analysis.Slices(index).RightSurfaceY
                ' On the far side the last slice's Kappa is used, with the lever arm measured to
                ' its right surface elevation.
                Mo = Math.Max(Analysis.Slices(index).Kappa, BinaryResources.GetDouble(8))
            End If

            Return dx * Mo

        End Function

        ''' <summary>
        ''' Returns 0 when there are no nails or for the excluded SUP_Type. An exception ends the
        ''' loop and is passed on to the caller. NailAxialForces, BaseWidths, ActiveForce and
        ''' BaseLength2 must have a slot for every nail index.
        ''' </summary>
        Public Function Bishop_PlaceSoilNailFxFyMXY(ByRef Analysis As SlopeAnalysis, ByRef StageObject As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer,
                                    ByRef OGate As SoilCodeDefaults.SoilCodeSet, ByRef pss As List(Of EarthPressure.SoilLayer2), ByRef InfoRT As BoringHelpers.Boring, ByRef Support As SlopeSearchSettings,
                                    ByRef PZ As SlipPoint, ByRef Wa As Double, ByRef CheckEQ As Boolean, ByRef ST_Pt_i As CountryLookup.ProjectModel) As Double
            'Sums the moments of the soil nail forces about the slip centre

            CheckEQ = BinaryResources.GetInt(1)
            ' MomentTotal adds absolute moments, so a nail's force direction never reduces the
            ' total.
            Dim MomentTotal, sl As Double
            Dim kw, N3, NailZone, rt As Integer
            Dim TensionX, TensionY, NBS, UseTBS As Double
            Dim fp, Fx, AngleRad, ShearAngle As Double
            If StageObject.SoilNails.Count = 0 OrElse Support.SUP_Type = BinaryResources.GetInt(2) Then Return 0
            Try
                For kw = BinaryResources.GetInt(1) To StageObject.SoilNails.Count - BinaryResources.GetInt(0)

                    ' The per-stage geometry arrays are created only when missing, with one slot
                    ' per stage.
                    If StageObject.SoilNails(kw).Diameters Is Nothing Then
                        ReDim StageObject.SoilNails(kw).Diameters(StageObject.GetNumberOfStages)
                        ReDim StageObject.SoilNails(kw).DisplacedY(StageObject.GetNumberOfStages)
                        ReDim StageObject.SoilNails(kw).Rotations(StageObject.GetNumberOfStages)
                    End If

                    If StageObject.SoilNails(kw).IsActive(StageIndex) Then
                        ' N3 is reset before each call so that a value the tension routine does
                        ' not set stays -1, which excludes the shear step below.
                        N3 = -1
                        fp = StageObject.SoilNails(kw).CAP_SoilNail_Tension(StageIndex, StageObject.SoilNails(kw), Analysis, InfoRT, ST_Pt_i.Slots, TensionX, TensionY,
                                                                             DR_Side, StageObject.Geometry.UnitSystem, pss, OGate, StageObject, NBS, UseTBS, NailZone, rt, N3)
                        ' The tension is scaled by Wa before it is stored or used.
                        fp = fp * Wa

                        Analysis.NailAxialForces(kw) = fp
                        Analysis.BaseWidths(kw) = NBS
                        Analysis.ActiveForce(kw) = UseTBS
                        Analysis.BaseLength2(kw) = N3


                        ' AxialForce keeps the largest force seen for this stage across calls.
                        StageObject.SoilNails(kw).AxialForce(StageIndex) = Math.Max(fp, StageObject.SoilNails(kw).AxialForce(StageIndex))
                        If fp > BinaryResources.GetDouble(8) Then
                            CheckEQ = BinaryResources.GetInt(0)
                            ' The geometry is recorded only when this call produced the stored
                            ' maximum, so Diameters, DisplacedY and Rotations describe the
                            ' governing slip. A tie also overwrites them.
                            If StageObject.SoilNails(kw).AxialForce(StageIndex) = fp Then StageObject.SoilNails(kw).Diameters(StageIndex) = NBS : StageObject.SoilNails(kw).DisplacedY(StageIndex) = UseTBS : StageObject.SoilNails(kw).Rotations(StageIndex) = N3
                            fp = fp / StageObject.SoilNails(kw).Spacing 'change to line load kN/m to find the moment about the slip centre
                            ' AngleRad is the nail angle scaled by the ratio of two resource
                            ' values and is used directly in Math.Cos and Math.Sin.
                            AngleRad = StageObject.SoilNails(kw).Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                            ' The horizontal component of the tension acts about the slip centre
                            ' over the vertical lever arm PZ.Y - UseTBS.
                            sl = fp * Math.Cos(AngleRad) * (PZ.Y - UseTBS)
                            MomentTotal += Math.Abs(sl)

                            ' Shear is evaluated only for nails that allow it and for which the
                            ' tension call returned a zone index N3 at or above GetInt(1).
                            If N3 >= BinaryResources.GetInt(1) And StageObject.SoilNails(kw).IncludeShear Then

                                Fx = StageObject.SoilNails(kw).CAP_SoilNail_GEO_Shear(StageIndex, StageObject.SoilNails(kw), fp, ST_Pt_i.Slots, DR_Side, pss, OGate, StageObject.Geometry,
                                                                                       NBS, UseTBS, N3, BinaryResources.GetDouble(8), BinaryResources.GetInt(0), BinaryResources.GetInt(0), NailMatrix, kw)
                                Fx = Fx * Wa

                                ' AccumulatedLoad belongs to this instance, not to Analysis.
                                AccumulatedLoad(kw) = Fx
                                ' Per-zone and per-stage envelope of the shear force, computed
                                ' before the spacing division.
                                StageObject.SoilNails(kw).ShearForceMatrix(N3, StageIndex) = Math.Max(Fx, StageObject.SoilNails(kw).ShearForceMatrix(N3, StageIndex))
                                If Fx > BinaryResources.GetDouble(8) Then

                                    Fx = Fx / StageObject.SoilNails(kw).Spacing
                                    ' The shear acts at an offset from the nail angle whose
                                    ' direction follows DR_Side. The sine component then acts over
                                    ' the horizontal lever arm PZ.X - NBS.
                                    ShearAngle = AngleRad + DR_Side * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11)
                                    sl = Fx * Math.Sin(ShearAngle) * (PZ.X - NBS)
                                    MomentTotal += Math.Abs(sl)
                                End If

                            End If

                        End If
                    End If
                Next
            Catch ex As Exception
                ' Values already written to the result arrays and to the nails' envelopes stay in
                ' place when an exception is passed on.
                Throw
            End Try
            Return MomentTotal

        End Function

        ''' <summary>
        ''' Ordinary method of slices in one pass with no iteration: the factor is resisting moment
        ''' over driving moment. Nail effects come from slices with a nonzero Cohesion3, which
        ''' adjust the slice load, the friction and a separate resisting moment.
        ''' </summary>
        Public Sub Slope_Ordinary(ByRef wallI As Integer, ByRef StageObject As SummaryTableBuilder.DesignSection, ByRef Analysis As SlopeAnalysis, ByRef SearchSettings As SlopeSearchSettings,
                                  ByRef InfoRT As BoringHelpers.Boring, ByRef Direction As Integer, ByRef PZ As SlipPoint, ByRef Wa As Double, ByRef Ws As Double,
                                  ByRef CheckSumForce As Integer, ByRef pss As List(Of EarthPressure.SoilLayer2), ByRef OGate As SoilCodeDefaults.SoilCodeSet)

            Dim p, i As Integer
            Dim ReqdFS2, ff, GX As Double
            Dim CosAlpha(), SinAlpha(), TanPhi() As Double
            Dim UserForceXLeft As Double
            Dim sn, NailResist, gd, GY As Double
            Dim FCx, FCy As Double
            Dim Ms() As Double

            p = Analysis.Slices.GetUpperBound(BinaryResources.GetInt(1))
            ReDim CosAlpha(p), SinAlpha(p), TanPhi(p)


            For i = BinaryResources.GetInt(1) To p
                CosAlpha(i) = Math.Cos(Analysis.Slices(i).BaseAngle)
                SinAlpha(i) = Math.Sin(Analysis.Slices(i).BaseAngle)
                Analysis.Slices(i).SetSumFy()
                ' Heave is adjusted with the base sine before the Direction flip below, so this
                ' term always uses the unflipped sine. Each call changes Heave again, because the
                ' adjustment is added to the existing value.
                If Analysis.Slices(i).Cohesion3 <> BinaryResources.GetDouble(8) Then Analysis.Slices(i).Heave += -Analysis.Slices(i).Cohesion3 * Math.Abs(CosAlpha(i)) + Analysis.Slices(i).Drag * SinAlpha(i)
                TanPhi(i) = Math.Tan(Analysis.Slices(i).FrictionAngle)
            Next

            If Direction = BinaryResources.GetInt(0) Then
                For i = BinaryResources.GetInt(1) To p
                    SinAlpha(i) = -SinAlpha(i)
                Next
            End If


            ' As in Slope_Bishop, the wall resistance is read from this instance.
            UserForceXLeft = WallResistance

            ReDim Ms(p)

            FCx = BinaryResources.GetDouble(8)
            FCy = BinaryResources.GetDouble(8)
            Analysis.BaseForce = BinaryResources.GetDouble(8)
            NailResist = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(1) To p
                ' Weight excluding base water and supports. Its normal component, less
                ' BaseShearForce and floored at the GetDouble(8) value, is the base normal force.
                gd = Analysis.Slices(i).SumFyNoBottomWaterNoSupports()
                Analysis.Slices(i).Area = gd * Math.Abs(CosAlpha(i)) - Analysis.Slices(i).BaseShearForce
                Analysis.Slices(i).Area = Math.Max(Analysis.Slices(i).Area, BinaryResources.GetDouble(8))
                GY = gd * SinAlpha(i)
                ' The driving moment is the weight's tangential component times the slice radius.
                GY = GY * Analysis.Slices(i).Radius
                Ms(i) = Analysis.Slices(i).Cohesion2 * Analysis.Slices(i).Length + Analysis.Slices(i).Area * TanPhi(i)
                FCy = FCy + Ms(i) * Analysis.Slices(i).Radius
                If Analysis.Slices(i).Cohesion3 <> BinaryResources.GetDouble(8) Then
                    sn = Analysis.Slices(i).Drag + Analysis.Slices(i).UpliftForce
                    NailResist = NailResist + sn * Analysis.Slices(i).Radius
                    ' Area is raised after Ms(i) has been computed, so the friction term uses the
                    ' normal force before the nail increment.
                    Analysis.Slices(i).Area += Analysis.Slices(i).Cohesion3
                    Ms(i) += Analysis.Slices(i).UpliftForce 'This ensures Ms includes the vertical part normal to the failure plane that creates friction
                End If
                ' Unlike Slope_Bishop, the stored force is not divided by any factor.
                Analysis.Slices(i).EffectiveForce = Ms(i)

                FCx = FCx + GY
            Next

            ff = FCx + Analysis.ExternalLoad + Analysis.BaseElevation
            ' NailResist enters the resisting sum directly, and nothing is divided by a trial
            ' factor.
            GX = FCy + Analysis.BaseLength + UserForceXLeft + NailResist

            Try
                ' As in Slope_Bishop, a zero driving sum gives Infinity or NaN, not an exception.
                ReqdFS2 = GX / ff

            Catch ex As Exception

            End Try
            ' The factor is always marked as a result, because no convergence test applies to this
            ' method.
            Analysis.HasResult = BinaryResources.GetInt(0)
            Analysis.FactorOfSafety = ReqdFS2

        End Sub

        ''' <summary>
        ''' Clears only the two load sums that both methods add to the driving side, plus Cohesion.
        ''' Stale values in either sum would otherwise carry into the next factor.
        ''' </summary>
        Public Sub ResetResults()
            Cohesion = BinaryResources.GetDouble(8)
            BaseElevation = BinaryResources.GetDouble(8)
            ExternalLoad = BinaryResources.GetDouble(8)
        End Sub


        ''' <summary>
        ''' Generates the slip surface, then builds the slices from its points. When right-wall
        ''' checks are on and the exit point changes Pi or wallI, the surface is generated again
        ''' with the new indices, up to GetInt(3) attempts. The last X and Y are used even if they
        ''' are still unstable.
        ''' </summary>
        Public Sub SetSlices(ByRef radius_Stepcount As Integer, ByRef Pi As Integer, ByRef si As SummaryTableBuilder.DesignSection, ByRef ST_Pt_i As BoringHelpers.Boring,
                ByRef pss As List(Of EarthPressure.SoilLayer2), ByRef Support As SlopeSearchSettings, ByRef PZ As SlipPoint, ByRef ReqdFS As Double, ByRef wallI As Integer,
                ByRef OGate As SoilCodeDefaults.SoilCodeSet, ByVal IB1 As Boolean, ByRef LowerLimit() As Double, ByRef UpperLimit() As Double, ByRef maxT As Boolean,
                ByRef EntryPoint As GraphDrawing2.DataPoint, ByRef ExitPoint As GraphDrawing2.DataPoint, ByRef RangeStart As Double, ByRef RangeEnd As Double,
                ByRef xs As SurfaceLineModule.SurfaceLine, ByRef ModifySubSlicebottomTobeLinear As Boolean, ByRef CheckWallCoord As Boolean, ByRef WallL As Double,
                ByRef ComputeWaterForce As Boolean, ByVal CalcSteps As Boolean, ByRef ST_Pt_if As CountryLookup.ProjectModel, ByVal EQ_Enhance As Boolean)

            Dim X(), Y(), ZB() As Double
            Dim i, Attempt, StartPi, StartWallI As Integer

            Attempt = BinaryResources.GetInt(1)
            StartPi = Pi
            StartWallI = wallI
            ' Each attempt uses the stage from wall GetInt(1) but the wall object selected by the
            ' current wallI.
            Do
                'Acquire this failure surface
                GenerateSlipSurface(radius_Stepcount, X, Y, ZB, Support, si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount),
                                PZ.X, PZ.Y, ReqdFS, Pi, si.Walls(wallI).MyWall, si, LowerLimit, UpperLimit, OGate, ST_Pt_i, pss, maxT,
                                EntryPoint, ExitPoint, RangeStart, RangeEnd, xs, ModifySubSlicebottomTobeLinear, ComputeWaterForce, ST_Pt_if)

                ' i is one less than the last point's index, so i + GetInt(0) addresses the exit
                ' point.
                i = X.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                ' When CalcSteps is False the first surface is used as it is, and no departure
                ' check runs.
                If Not CalcSteps Then Exit Do

                'Following checks whether the slip departs at the right hand wall
                If si.UseRightWall Then

                    ' An exit point lower than the entry point means the slip involves only the
                    ' left wall. Side indices of -1 are set, and wallI moves to wall GetInt(0)
                    ' when the exit lies beyond that wall's X.
                    If Y(i + BinaryResources.GetInt(0)) < Y(BinaryResources.GetInt(1)) Then

                        'This departure point involves only the left hand wall
                        Pi = -1 : DR_Side = -1

                        If X(i + BinaryResources.GetInt(0)) > si.Walls(BinaryResources.GetInt(0)).MyWall.X Then wallI = BinaryResources.GetInt(0)

                    ElseIf X(i + BinaryResources.GetInt(0)) > si.Walls(BinaryResources.GetInt(0)).MyWall.X And X(BinaryResources.GetInt(1)) > si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount).RightSurface(BinaryResources.GetInt(1)).X Then

                        ' An exit point beyond wall GetInt(0) combined with an entry point past
                        ' the right surface switches all three indices to the GetInt(0) value.
                        wallI = BinaryResources.GetInt(0) : Pi = BinaryResources.GetInt(0) : DR_Side = BinaryResources.GetInt(0)

                    End If

                End If

                ' The loop stops as soon as both indices match the values they started with.
                If Pi = StartPi AndAlso wallI = StartWallI Then Exit Do

                Attempt = Attempt + BinaryResources.GetInt(0)
            Loop While Attempt < BinaryResources.GetInt(3)

            SetSlicesFromPoints(radius_Stepcount, Pi, si, ST_Pt_i, pss, Support, PZ, ReqdFS, OGate, IB1, LowerLimit, UpperLimit, maxT,
                                xs, ModifySubSlicebottomTobeLinear, CheckWallCoord, WallL, ComputeWaterForce, X, Y,
                                si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount).EQ_Use, ST_Pt_if, EQ_Enhance)


        End Sub

        ''' <summary>
        ''' Same retry loop as SetSlices, but the surface comes from GenerateSlipSurfaceCustom, with
        ''' no entry, exit or range arguments. There is no CalcSteps exit, so the departure check
        ''' always runs.
        ''' </summary>
        Public Sub SetSlicesCustomLimits(ByRef radius_Stepcount As Integer, ByRef Pi As Integer, ByRef si As SummaryTableBuilder.DesignSection, ByRef ST_Pt_i As BoringHelpers.Boring,
                ByRef pss As List(Of EarthPressure.SoilLayer2), ByRef Support As SlopeSearchSettings, ByRef PZ As SlipPoint, ByRef ReqdFS As Double, ByRef wallI As Integer,
                ByRef OGate As SoilCodeDefaults.SoilCodeSet, ByVal IB1 As Boolean, ByRef LowerLimit() As Double, ByRef UpperLimit() As Double, ByRef maxT As Boolean,
                ByRef xs As SurfaceLineModule.SurfaceLine, ByRef ModifySubSlicebottomTobeLinear As Boolean, ByRef CheckWallCoord As Boolean, ByRef WallL As Double,
                ByRef ComputeWaterForce As Boolean, ByRef ST_Pt_if As CountryLookup.ProjectModel, ByVal EQ_Enhance As Boolean)

            Dim X(), Y(), ZB() As Double
            Dim i, Attempt, StartPi, StartWallI As Integer

            Attempt = BinaryResources.GetInt(1)
            StartPi = Pi
            StartWallI = wallI
            Do
                'Acquire this failure surface
                GenerateSlipSurfaceCustom(radius_Stepcount, X, Y, ZB, Support, si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount),
                                PZ.X, PZ.Y, ReqdFS, Pi, si.Walls(wallI).MyWall, si, LowerLimit, UpperLimit, OGate, ST_Pt_i, pss, maxT,
                                xs, ModifySubSlicebottomTobeLinear, ComputeWaterForce, ST_Pt_if)
                i = X.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)

                'Following checks whether the slip departs at the right hand wall
                If si.UseRightWall Then

                    ' The departure tests and index changes match those in SetSlices, and they
                    ' also change this instance's DR_Side.
                    If Y(i + BinaryResources.GetInt(0)) < Y(BinaryResources.GetInt(1)) Then

                        'This departure point involves only the left hand wall
                        Pi = -1 : DR_Side = -1

                        If X(i + BinaryResources.GetInt(0)) > si.Walls(BinaryResources.GetInt(0)).MyWall.X Then wallI = BinaryResources.GetInt(0)

                    ElseIf X(i + BinaryResources.GetInt(0)) > si.Walls(BinaryResources.GetInt(0)).MyWall.X And X(BinaryResources.GetInt(1)) > si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount).RightSurface(BinaryResources.GetInt(1)).X Then

                        wallI = BinaryResources.GetInt(0) : Pi = BinaryResources.GetInt(0) : DR_Side = BinaryResources.GetInt(0)

                    End If

                End If

                If Pi = StartPi AndAlso wallI = StartWallI Then Exit Do
                Attempt = Attempt + BinaryResources.GetInt(0)
            Loop While Attempt < BinaryResources.GetInt(3)

            ' The final X and Y are passed on with the EQ_Use flag from the stage of wall
            ' GetInt(1).
            SetSlicesFromPoints(radius_Stepcount, Pi, si, ST_Pt_i, pss, Support, PZ, ReqdFS, OGate, IB1, LowerLimit, UpperLimit, maxT,
                                xs, ModifySubSlicebottomTobeLinear, CheckWallCoord, WallL, ComputeWaterForce, X, Y,
                                si.Walls(BinaryResources.GetInt(1)).Stages(radius_Stepcount).EQ_Use, ST_Pt_if, EQ_Enhance)

        End Sub


    End Class


End Module
