' Extends a wall data class with helpers for a retaining-wall model: it sums block contributions,
' tests whether a point lies inside the wall outline, sizes and fills the Reinforcements list,
' picks a catalog bar by required area, finds profile nodes, fills water pressures on line
' segments from a solver's elevation tables, builds an active earth-pressure profile line at an
' edge, and turns the heel and toe slabs into concrete sections. Most members share the instance's
' Reinforcements, Blocks, NodeX/NodeY and LineSegments. ResizeReinforcementSet must run before
' anything that indexes or reads Reinforcements by position. SetRTlineAtEdge is Shared and gets
' all its context through parameters. A small Gallery class holds a circle with samples and can
' copy itself.
Partial Module WallStressCalculator
#Region "Classes"
    Partial Public Class WallData


        ''' <summary>
        ''' Adds each block's WnetBlock at (x, y) into the implicit return variable, which starts at
        ''' zero, so a wall with an empty Blocks collection returns 0.
        ''' </summary>
        Public Function WnetAtXBlockWall(ByRef x As Double, ByRef y As Double) As Double
            For Each Block In Blocks
                WnetAtXBlockWall += Block.WnetBlock(x, y)
            Next

        End Function
        ''' <summary>
        ''' Needs both limit lookups to succeed and X to pass both range tests. The Y limits are
        ''' never compared with Y; only the success of that lookup counts. Every other path reaches
        ''' End Function and returns False.
        ''' </summary>
        Public Function PointIsWithin(ByRef X As Double, ByRef Y As Double) As Boolean
            Dim LeftX As Double, RightX As Double
            If Find_RT_Xlimits_AtEL(Me, Y, LeftX, RightX) Then
                ' Each inner If yields 1 when X falls outside one side (left of LeftX or right of
                ' RightX). Both flags are compared with the same table value, so the two tests
                ' must agree for the point to count as inside.
                If (If(Not (X >= LeftX), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (X <= RightX), 1, 0) = BinaryResources.GetInt(1)) Then
                    Dim LeftY As Double, RightY As Double
                    If Find_RT_Ylimits_AtX(Me, X, LeftY, RightY) Then
                        Return True
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Exits quietly when the list is Nothing or empty, so Reinforcements must be sized first.
        ''' Each group in the loop range gets the same bar and count n, with SteelArea set to bar
        ''' area times n. For example, a bar of area 200 with n = 4 gives 800.
        ''' </summary>
        Public Sub SetAllReinforcement(ByRef Rebar As SlabDesign.Rebar, ByRef n As Integer)
            If Reinforcements Is Nothing Then Exit Sub
            If Reinforcements.Count <> 0 Then
                For i = BinaryResources.GetInt(1) To Reinforcements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    Reinforcements(i).Bar = Rebar
                    Reinforcements(i).Position2 = n
                    Reinforcements(i).SteelArea = Rebar.SteelArea * n
                Next
            End If
        End Sub
        ''' <summary>
        ''' Required area is a table default. When the unit system code is above a table value, it
        ''' becomes p.Scale times a table constant instead.
        ''' </summary>
        Public Sub SetAllReinforcementAndSelectBar(ByRef p As ProjectInfoHelper.ProjectInfo2)
            Dim ReqSection As Double = BinaryResources.GetDouble(248)
            If p.UnitSystem > BinaryResources.GetInt(0) Then
                ReqSection = p.Scale * BinaryResources.GetDouble(827)
            End If
            ' Fallback bar used when no catalog entry reaches the required area.
            Dim Rebar As SlabDesign.Rebar = CountryLookup.Rebars(BinaryResources.GetInt(17))
            ' Takes the first catalog bar, in catalog order, whose area meets the requirement.
            ' That is the smallest adequate bar only if the catalog is sorted by area.
            For i = BinaryResources.GetInt(1) To CountryLookup.Rebars().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If CountryLookup.Rebars(i).SteelArea >= ReqSection Then
                    Rebar = CountryLookup.Rebars(i)
                    Exit For
                End If
            Next
            ' The chosen bar and a table count are written to every reinforcement group.
            Dim n As Integer = BinaryResources.GetInt(3)
            SetAllReinforcement(Rebar, n)


        End Sub
        ''' <summary>
        ''' Searches for the first node lying on the line through (wall.X, wall.Top). That line has
        ''' slope tan(Alpha), where Alpha is a table default, or the wall's batter angle in radians
        ''' when the wall is inclined.
        ''' </summary>
        Public Function ReturnTopLeftWallPT(ByRef wall As WallAnalysis.RetainingWall) As Integer
            Dim Alpha As Double = BinaryResources.GetDouble(8)
            If wall.WallIsInclined Then

                Alpha = GeometryHelpers.ToRadians(wall.BetaWall)
            End If
            For i = BinaryResources.GetInt(1) To Me.NodeY.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' Both sides are rounded to the same number of digits, so small floating
                ' differences still count as a match. Nodes are scanned in index order, so the
                ' lowest matching index wins.
                If Math.Round(wall.Top + (Me.NodeX(i) - wall.X) * Math.Tan(Alpha), BinaryResources.GetInt(15)) = Math.Round(Me.NodeY(i), BinaryResources.GetInt(15)) Then
                    Return i
                End If
            Next
            ' Table fallback index returned when no node lies on the line.
            Return BinaryResources.GetInt(0)
        End Function

        ''' <summary>
        ''' Returns the first node index, in array order, whose Y is at or above the given Y.
        ''' Returns -1 when none is, and callers must check for that before indexing.
        ''' </summary>
        Public Function FindRTPointFromLeft(ByRef Y As Double) As Integer

            For i = BinaryResources.GetInt(1) To Me.NodeY.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If Y <= Me.NodeY(i) Then
                    Return i
                End If
            Next i
            Return -1
        End Function
        ''' <summary>
        ''' Fills uFlow column Flow of each line segment with water values interpolated from the
        ''' solver's elevation tables.
        ''' </summary>
        Public Sub SetFlowPressures(ByRef GWC As WallAnalysis.WallSolver, ByRef Flow As Integer, ByRef Fw As StageListHelpers.StageSettings, ByRef ps As SummaryTableBuilder.DesignSection)

            'Setting wall hydrostatic pressures
            Dim Nd As Integer = GWC.GetNd()
            Dim WtTop As Double, wtb As Double
            Dim FirstR As Double

            ' Scans the solver tables from the top index Nd downward. It keeps the first entry
            ' that differs from the table's sentinel value.
            For i = Nd To BinaryResources.GetInt(1) Step -1
                If GWC.WaveAa(i, Flow) <> BinaryResources.GetDouble(8) Then
                    wtb = GWC.WaveAa(i, Flow)
                    Exit For
                End If
            Next
            For i = Nd To BinaryResources.GetInt(1) Step -1
                If GWC.SeismicAb(i, Flow) <> BinaryResources.GetDouble(8) Then
                    WtTop = GWC.SeismicAb(i, Flow)
                    Exit For
                End If
            Next

            FirstR = Me.NodeX(BinaryResources.GetInt(1))
            Dim L As Double = BaseWidth / BinaryResources.GetDouble(11)
            ' Setting random line pressures
            For Each lc In LineSegments

                ' Segments without coordinates are skipped.
                If lc.xp IsNot Nothing Then

                    ' The last index comes from uFlow's first dimension, so uFlow must have as
                    ' many rows as xp and yp have points.
                    Dim LastPt As Integer = lc.uFlow.GetUpperBound(BinaryResources.GetInt(1))
                    Dim StartX As Double = lc.xp(BinaryResources.GetInt(1))
                    Dim EndX As Double = lc.xp(LastPt)
                    ' Only segments whose end elevations differ, and whose start is not flagged as
                    ' at the bottom, get values. Flat segments keep whatever uFlow already holds.
                    If lc.yp(BinaryResources.GetInt(1)) <> lc.yp(LastPt) AndAlso lc.IsAtBot(BinaryResources.GetInt(1)) = False Then

                        'Left To Right
                        If lc.xDir(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                            For i = BinaryResources.GetInt(1) To LastPt Step BinaryResources.GetInt(0)
                                lc.uFlow(i, Flow) = GWC.FindValAtEL(Flow, GWC.WaveAa, lc.yp(i))

                            Next
                            'Right To Left
                        Else
                            For i = BinaryResources.GetInt(1) To LastPt Step BinaryResources.GetInt(0)
                                lc.uFlow(i, Flow) = GWC.FindValAtEL(Flow, GWC.SeismicAb, lc.yp(i))
                            Next
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Builds an RtLine profile down from (X, Y) to the ground surface at the chosen side. It
        ''' places stations at ReferenceDepth spacing and fills each station with soil properties,
        ''' pore pressure, vertical stresses, Coulomb active coefficients and the resulting
        ''' horizontal stresses. When UniformSoilAbove is set, it also adds the horizontal stress
        ''' from footings, line loads and surcharges.
        ''' </summary>
        Public Shared Function SetRTlineAtEdge(ByRef LeftOrRightPoint As Integer, ByRef X As Double, ByRef Y As Double, ByRef I As SummaryTableBuilder.DesignSection, ByRef cD As ProjectInfoHelper.ProjectInfo2, ByRef Fw As StageListHelpers.StageSettings, ByRef Coder As Integer, ByRef FeaMode As Integer, ByRef S As CountryLookup.ProjectModel, ByRef DS As List(Of EarthPressure.SoilLayer2), ByRef f As SoilCodeDefaults.SoilCodeSet, ByRef l As FlowBoundaryHelpers.AnalysisOptions, ByRef GWC As WallAnalysis.WallSolver, ByRef PermIndex As Integer, ByRef Consolidated As Boolean, ByRef DesignFS As Double, ByVal UniformSoilAbove As Boolean, ByRef WallIndex As Integer, ByRef MinForceInTension As Double) As SectionGeometry.RtLine
            Dim Ln As New List(Of SlabReinforcement.SlabPoint)
            Dim StartPtIndex As Integer = -1
            Dim SlopeAngle As Double = I.AngleFromY * Math.PI / 180
            Dim Ka_Js As New List(Of Double), Ka_Is As New List(Of Double)
            Dim Pa_Is As New List(Of Double), Pa_Js As New List(Of Double)
            Ln.Add(New SlabReinforcement.SlabPoint With {.X = X, .Z = Y})
            ' xMax is read back from the list just built, so the second point sits on the ground
            ' surface (Y_SurfaceGeneral) at the same X as the start.
            Dim xMax As Double = Ln(Ln.Count - BinaryResources.GetInt(0)).X
            Dim yMin As Double = SurfaceCalculations.Y_SurfaceGeneral(LeftOrRightPoint, xMax, I, S)
            Ln.Add(New SlabReinforcement.SlabPoint With {.X = xMax, .Z = yMin})

            Dim c As Boolean = BinaryResources.GetInt(0) <> 0
            If FeaMode > BinaryResources.GetInt(1) Then c = BinaryResources.GetInt(1) <> 0
            ' The result of this call is not kept, so only effects made through its ByRef
            ' arguments matter. Its flag c depends on whether FeaMode is above a table value.
            SurfaceCalculations.SurfaceAngle_AtX(LeftOrRightPoint, I.MyWall(Coder), Fw, c, xMax, S)

            'Adding points to linear elements generating stations for solution to solve load conditions of area elements.
            Dim NewLn As New List(Of SlabReinforcement.SlabPoint)
            ' Densifying walks the segments from the last point back to the first. NewLn therefore
            ' starts at the surface end and ends at the starting point.
            StartPtIndex = Ln.Count - BinaryResources.GetInt(0)
            ' ReferenceDepth is the station spacing and must be positive for the inner loop to
            ' advance.
            Dim StepR As Double = I.ReferenceDepth
            NewLn.Add(Ln(StartPtIndex).Clone)
            Dim xx As Double = Ln(StartPtIndex).Z
            For idx = StartPtIndex - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                Dim Dist As Double = GeometryHelpers.Node_Distance(Ln(idx + BinaryResources.GetInt(0)), Ln(idx))
                Dim StartL As Double = BinaryResources.GetDouble(8) + StepR
                Dim EndL As Double = Dist - BinaryResources.GetDouble(241)
                Dim StepLen As Double = StepR
                Dim ij As SlabReinforcement.SlabPoint = Nothing
                ' Stations start one step in from the segment's near end and stop a table margin
                ' short of its far end, so no station duplicates the endpoint added after the
                ' loop. For example, with StartL 1, EndL 4.9 and step 1, Lpos runs 1, 2, 3, 4.
                For Lpos = StartL To EndL Step StepLen

                    ij = New SlabReinforcement.SlabPoint
                    If GeometryHelpers.Find_NodeBetweenNodes3DFull(Ln(idx + BinaryResources.GetInt(0)), Ln(idx), Lpos, ij, BinaryResources.GetInt(0) <> 0) Then
                        NewLn.Add(ij.Clone)
                    End If
                Next
                NewLn.Add(Ln(idx).Clone)

            Next

            Dim Profile As New SectionGeometry.RtLine
            ' np is the top station index. Redim_RT_Line sizes every per-station array of Profile
            ' from it, so np must be set first.
            Profile.np = NewLn.Count - BinaryResources.GetInt(0)

            Dim Sa_ps_i(Profile.np, LeftOrRightPoint) As Double, Sa_ps_j(Profile.np, LeftOrRightPoint) As Double

            Redim_RT_Line(Profile, LeftOrRightPoint, BinaryResources.GetInt(0) <> 0)

            Dim IsForShoring As Integer = BinaryResources.GetInt(0)
            ' The shoring flag becomes -1 only when FeaMode equals a table value. It is passed on
            ' to the 3D load calculation.
            If FeaMode = BinaryResources.GetInt(0) Then IsForShoring = -1
            Dim LoadFactor As Double = BinaryResources.GetDouble(3)

            ' Every xDir entry is set from FeaMode, so the profile direction follows the side
            ' being analysed. an gets a table preset, and that preset is what the Ka calls below
            ' read. The geometric angles are only written after all stresses are computed.
            GeometryHelpers.ArraySetVal(Profile.xDir, BinaryResources.GetInt(1) - FeaMode)
            GeometryHelpers.ArraySetVal(Profile.an, BinaryResources.GetDouble(12))

            For idx = BinaryResources.GetInt(1) To Profile.np Step BinaryResources.GetInt(0)
                Profile.xp(idx) = NewLn(idx).X
                Profile.yp(idx) = NewLn(idx).Z
                ' The boring is found at each station's X. The soil lookup on the next line uses
                ' xMax with the station elevation.
                Dim Boring = I.BoringAtX(Profile.xp(idx), LeftOrRightPoint, DS, S.Borings, S, BinaryResources.GetInt(1) <> 0)
                Dim SP As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(LeftOrRightPoint, xMax, Profile.yp(idx), I, Boring, DS, f, BinaryResources.GetInt(1) <> 0, I.UseCustomLineMode, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, S.Slabs, S, BinaryResources.GetDouble(8))
                ' Friction is converted from degrees to radians. The i and j ends of a station
                ' share the same friction and cohesion, and cohesion is scaled by
                ' ProjectInfo.Offset.
                Profile.fri(idx) = SP.FrictionAngle * Math.PI / 180
                Profile.frj(idx) = Profile.fri(idx)
                Profile.ci(idx) = SP.Cohesion * I.ProjectInfo.Offset
                Profile.cj(idx) = Profile.ci(idx)
                Profile.SoilType(idx) = SP.SoilType
                Profile.Kx(idx) = SP.ShearStiffnessX
                Profile.gd(idx) = SP.UnitWeightDry
                Profile.gt(idx) = SP.UnitWeightTotal
                Profile.v(idx) = SP.PoissonRatio

                FlowBoundaryHelpers.Water_EL(LeftOrRightPoint, l, Profile.xp(idx), I.MyWall(Coder).X, I.Walls(BinaryResources.GetInt(1)).Stages(LeftOrRightPoint))
                ' Pore pressure at the station for the given side. It is stored per side in the
                ' second dimension.
                Profile.up(idx, LeftOrRightPoint) = FlowBoundaryHelpers.Water_UatXYZ(LeftOrRightPoint, l, I.MyWall(Coder), Fw, Fw, Profile.xp(idx), Profile.yp(idx), BinaryResources.GetDouble(8), I.ProjectInfo.UnitSystem, I.ProjectInfo, I, GWC, S)
                Profile.sve(idx, LeftOrRightPoint) = SurfaceCalculations.SVE_QUICK(LeftOrRightPoint, Profile.xp(idx), Profile.yp(idx), Boring, DS, I, BinaryResources.GetInt(1) <> 0, f, S)

                Dim qOffset As Double = SoilSpringSetup.QfieldSuchargesAtX(LeftOrRightPoint, Profile.xp(idx), I.Surcharges)
                ' Surcharge at the station's X is added to the effective vertical stress. The
                ' total stress is then effective stress plus pore pressure: for example, sve 50
                ' plus surcharge 10 gives 60, and with up 20, svt is 80.
                Profile.sve(idx, LeftOrRightPoint) += qOffset
                Profile.svt(idx, LeftOrRightPoint) = Profile.sve(idx, LeftOrRightPoint) + Profile.up(idx, LeftOrRightPoint)
                ' The wall friction angle is used only when the stage enables it. Otherwise a
                ' table default is stored. Pa_Is and Pa_Js are read back by idx below, so their
                ' list positions must line up with station indices.
                If Fw.UseWallFRA = True Then
                    Pa_Is.Add(SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(I.MyWall(Coder), Profile.fri(idx)))
                Else
                    Pa_Is.Add(BinaryResources.GetDouble(8))
                End If

                If Fw.UseWallFRA = True Then
                    Pa_Js.Add(SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(I.MyWall(Coder), Profile.frj(idx)))
                Else
                    Pa_Js.Add(BinaryResources.GetDouble(8))
                End If
                ' The averaging window for the surface angle starts at the first station's X. It
                ' is clipped against the near end of the left or right surface, depending on
                ' FeaMode.
                Dim ComputeX1 As Double = Profile.xp(BinaryResources.GetInt(1))
                If FeaMode <= BinaryResources.GetInt(1) Then
                    ComputeX1 = Math.Min(ComputeX1, Fw.LeftSurface(Fw.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
                Else
                    ComputeX1 = Math.Max(ComputeX1, Fw.RightSurface(BinaryResources.GetInt(1)).X)
                End If
                ' The window extends in the FeaMode direction by a table factor times the
                ' station's depth below the first station. A table minimum keeps shallow stations
                ' from getting an empty window. It is then clipped to the far end of the same
                ' surface.
                Dim ComputeX2 As Double = ComputeX1 + FeaMode * BinaryResources.GetDouble(17) * Math.Max(Math.Abs(Profile.yp(BinaryResources.GetInt(1)) - Profile.yp(idx)), BinaryResources.GetDouble(16))
                If FeaMode <= BinaryResources.GetInt(1) Then
                    ComputeX2 = Math.Max(ComputeX2, Fw.LeftSurface(BinaryResources.GetInt(1)).X)
                Else
                    ComputeX2 = Math.Min(ComputeX2, Fw.RightSurface(Fw.RightSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
                End If
                ' Sampling step for the average is that depth divided by the station index, with a
                ' table floor on the divisor.
                Dim Step123 As Double = Math.Abs(Profile.yp(BinaryResources.GetInt(1)) - Profile.yp(idx)) / Math.Max(idx, BinaryResources.GetInt(0))
                Dim AverageAngle As Double = SurfaceCalculations.AverageSurfaceAngle_X1X2(LeftOrRightPoint, ComputeX1, ComputeX2, Fw, I.Walls(Coder).MyWall, S, Step123)
                ' Multiplying by FeaMode gives the average angle the sign of the analysed side.
                AverageAngle = AverageAngle * FeaMode

                ' The j end reads the next station's angle, clamped to np so the last station uses
                ' its own.
                Dim NextNode As Integer = Math.Min(idx + BinaryResources.GetInt(0), Profile.np)

                Ka_Is.Add(EarthPressure.Coulomb_Ka(Profile.fri(idx), Profile.an(idx), AverageAngle, Pa_Is(idx), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0))
                Ka_Js.Add(EarthPressure.Coulomb_Ka(Profile.frj(idx), Profile.an(NextNode), AverageAngle, Pa_Js(idx), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0))

                ' Active horizontal stress is σ'v·Ka minus a table factor times c·√Ka, floored at
                ' a table value. For example, with the floor at or below it, σ'v 60, Ka 0.3, c 5
                ' and a factor of 2 give 18 − 5.48 = 12.52.
                Profile.sxi(idx, LeftOrRightPoint) = Math.Max(Profile.sve(idx, LeftOrRightPoint) * Ka_Is(idx) - BinaryResources.GetDouble(11) * Profile.ci(idx) * Math.Sqrt(Ka_Is(idx)), BinaryResources.GetDouble(8))
                Profile.sxj(idx, LeftOrRightPoint) = Math.Max(Profile.sve(idx, LeftOrRightPoint) * Ka_Js(idx) - BinaryResources.GetDouble(11) * Profile.cj(idx) * Math.Sqrt(Ka_Js(idx)), BinaryResources.GetDouble(8))

                ' Inclined-thrust components are formed only when a wall friction angle was
                ' stored. These local arrays do not become part of the returned profile.
                If Pa_Is(idx) <> BinaryResources.GetDouble(8) Then
                    Sa_ps_i(idx, LeftOrRightPoint) = Profile.sxi(idx, LeftOrRightPoint) * Math.Cos(Profile.an(idx) - Pa_Is(idx)) / Math.Sin(Profile.an(idx) - Pa_Is(idx))
                End If
                If Pa_Js(idx) <> BinaryResources.GetDouble(8) Then
                    Sa_ps_j(idx, LeftOrRightPoint) = Profile.sxj(idx, LeftOrRightPoint) * Math.Cos(Profile.an(idx) - Pa_Js(idx)) / Math.Sin(Profile.an(idx) - Pa_Js(idx))
                End If
            Next

            Dim Flag As Boolean
            ' Load-induced horizontal stress is added only for uniform soil above. Without walls,
            ' every station uses the Coder wall and the given stage.
            If UniformSoilAbove Then
                If I.GetNumberOfWalls = 0 Then
                    For idx = BinaryResources.GetInt(1) To Profile.np Step BinaryResources.GetInt(0)
                        Dim qx As Double = SummaryTableBuilder.Calculate_SX3D_AtPoint(LeftOrRightPoint, S.FoundationElements, S.Footings, I.LineLoads, I.Surcharges, Profile.xp(idx), I.MyWall(Coder).Y, Profile.yp(idx), Profile.v(idx), Fw, I.MyWall(Coder), I, IsForShoring, SlopeAngle, f, FeaMode, PermIndex, Consolidated, DesignFS, BinaryResources.GetInt(1) <> 0, Flag, S, BinaryResources.GetInt(1))
                        ' The raw value is negated and scaled by LoadFactor, then floored. For
                        ' example, a raw −12 with a factor of 1.5 becomes 18 before the floor.
                        qx = Math.Max(-qx * LoadFactor, BinaryResources.GetDouble(8))
                        Profile.qx(idx, LeftOrRightPoint) = qx
                    Next
                Else
                    For idx = BinaryResources.GetInt(1) To Profile.np Step BinaryResources.GetInt(0)
                        ' With several walls at a station's X, the first or last in the list is
                        ' used depending on FeaMode, along with that wall's stage for the side.
                        ' Otherwise the Coder wall is used.
                        Dim Lst = I.ListOfWallsAtX(Profile.xp(idx), LeftOrRightPoint)
                        Dim WCi As Integer = Coder
                        If Lst IsNot Nothing AndAlso Lst.Count > BinaryResources.GetInt(1) Then
                            If FeaMode <= BinaryResources.GetInt(1) Then
                                WCi = Lst(BinaryResources.GetInt(1))
                            Else
                                WCi = Lst(Lst.Count - BinaryResources.GetInt(0))
                            End If
                        End If
                        Dim qx As Double = SummaryTableBuilder.Calculate_SX3D_AtPoint(LeftOrRightPoint, S.FoundationElements, S.Footings, I.LineLoads, I.Surcharges, Profile.xp(idx), I.MyWall(WCi).Y, Profile.yp(idx), Profile.v(idx), I.Walls(WCi).Stages(LeftOrRightPoint), I.MyWall(WCi), I, IsForShoring, SlopeAngle, f, FeaMode, PermIndex, Consolidated, DesignFS, BinaryResources.GetInt(1) <> 0, Flag, S, BinaryResources.GetInt(1))
                        qx = Math.Max(-qx * LoadFactor, BinaryResources.GetDouble(8))
                        Profile.qx(idx, LeftOrRightPoint) = qx
                    Next

                End If
            End If

            ' Each station's angle is measured from the previous station. The first station then
            ' copies the angle of its neighbour.
            For idx = BinaryResources.GetInt(0) To Profile.np Step BinaryResources.GetInt(0)
                Profile.an(idx) = GeometryHelpers.FindAnglefromX(Profile.xp(idx), Profile.yp(idx), Profile.xp(idx - BinaryResources.GetInt(0)), Profile.yp(idx - BinaryResources.GetInt(0)))
            Next
            Profile.an(BinaryResources.GetInt(1)) = Profile.an(BinaryResources.GetInt(0))
            ' np is reset from xp's upper bound, so it matches the arrays as Redim_RT_Line
            ' allocated them.
            Profile.np = Profile.xp.GetUpperBound(BinaryResources.GetInt(1))

            Return Profile
        End Function

        ''' <summary>
        ''' Walls whose Type differs from a table code return a constant at once. For block walls,
        ''' the first block that meets either offset test or has any of its four copes active
        ''' returns the opposite constant. The loop ending returns the first constant again.
        ''' </summary>
        Public Function HasOffsetsOrCopes() As Boolean
            If Type <> BinaryResources.GetInt(25) Then Return BinaryResources.GetInt(1) <> 0

            For Each Block In Blocks
                If (If(Block.Offset = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Or (If(Block.OffsetTop = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then Return BinaryResources.GetInt(0) <> 0
                If Block.CopeBottomL.Active Then Return BinaryResources.GetInt(0) <> 0
                If Block.CopeBottomR.Active Then Return BinaryResources.GetInt(0) <> 0
                If Block.CopeTopL.Active Then Return BinaryResources.GetInt(0) <> 0
                If Block.CopeTopR.Active Then Return BinaryResources.GetInt(0) <> 0
            Next
            Return BinaryResources.GetInt(1) <> 0
        End Function
        ''' <summary>
        ''' Makes the list hold groups up to index ReqSize, keeping existing groups unless IsNew is
        ''' set or the list is Nothing.
        ''' </summary>
        Public Sub ResizeReinforcementSet(ByRef ReqSize As Integer, ByVal IsNew As Boolean)

            If Reinforcements Is Nothing Or IsNew Then Reinforcements = New List(Of SectionModule.RebarGroup)()

            ' A ReqSize below a table minimum leaves an empty list.
            If ReqSize < BinaryResources.GetInt(1) Then
                Reinforcements = New List(Of SectionModule.RebarGroup)()

            Else
                ' The current top index is compared with ReqSize. New empty groups are appended up
                ' to it, or groups are removed from the end.
                Dim CurrentRebarCount As Integer = Reinforcements.Count - BinaryResources.GetInt(0)
                If CurrentRebarCount < ReqSize Then
                    For i = CurrentRebarCount + BinaryResources.GetInt(0) To ReqSize Step BinaryResources.GetInt(0)
                        Reinforcements.Add(New SectionModule.RebarGroup())
                    Next
                ElseIf CurrentRebarCount > ReqSize Then
                    ' Removal walks downward from the last index, so each RemoveAt leaves the
                    ' lower indices it still has to visit unchanged.
                    For i = CurrentRebarCount To ReqSize + BinaryResources.GetInt(0) Step -1
                        Reinforcements.RemoveAt(i)
                    Next
                End If
            End If

        End Sub
        ''' <summary>
        ''' Builds a rectangular concrete section for the heel slab with width p.Scale and depth Th
        ''' × Scale. It returns Nothing when the wall has no heel, before any reinforcement is read.
        ''' </summary>
        Public Function ReturnHeelSlabSection(ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef ip As Integer, ByRef S As CountryLookup.ProjectModel, ByRef HeelXStartPt As Integer, ByRef HeelXEndPt As Integer, ByRef IsAsym As Boolean) As SectionModule.ConcreteSection
            Dim ConcreteHeel As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Dim Bf As Double = p.Scale
            If UseHeel = False Then Return Nothing
            Dim Hh As Double = Th * Bf
            Dim DessBot As Double = BinaryResources.GetDouble(8), DessTop As Double = BinaryResources.GetDouble(8)
            ' Any ip at or below a table value sets IsAsym one way and anything above sets it the
            ' other. The toe method uses the opposite mapping.
            If ip <= BinaryResources.GetInt(1) Then IsAsym = BinaryResources.GetInt(0) <> 0 Else IsAsym = BinaryResources.GetInt(1) <> 0
            ' The heel uses a fixed table index and an index derived from the list count, that is,
            ' near its end. Both are handed back through the ByRef start and end points.
            Dim sa As Double = BinaryResources.GetDouble(9), sb As Double = Reinforcements.Count - BinaryResources.GetInt(0)
            HeelXStartPt = CInt(sa)
            HeelXEndPt = CInt(sb)
            'Find Heel Reinforcement
            Dim R0 As Double = GetReinforcementCover(sa)
            Dim RS As Double = GetReinforcementSpacing(sa)
            Dim BtArea As Double = GetReinforcementCount(sa)
            If REB_Use(sa) = True Then
                Dim bttot As Double = GetReinforcementArea(sa)
                ' Steel per section width is group area × width / spacing. For example, area 600,
                ' width 1000 and spacing 200 give 3000.
                DessBot = bttot * Bf / RS
            End If
            Dim R1 As Double = GetReinforcementCover(sb)
            Dim RS1 As Double = GetReinforcementSpacing(sb)
            Dim UpperArea As Double = GetReinforcementCount(sb)
            If REB_Use(sb) <> False Then
                Dim UPP As Double = GetReinforcementArea(sb)
                DessTop = UPP * Bf / RS1
            End If

            ConcreteHeel.Area = Bf * Hh
            ' The group read at sb is written to RSbot and the one at sa to RStop, and their
            ' covers follow the same pairing.
            ConcreteHeel.RSbot(BinaryResources.GetInt(1)).SteelArea = DessTop
            ConcreteHeel.RStop(BinaryResources.GetInt(1)).SteelArea = DessBot
            ConcreteHeel.FlangeWidth = Bf
            ConcreteHeel.WebThickness = Bf
            ConcreteHeel.RSbot(BinaryResources.GetInt(1)).CentreCoord = R1
            ConcreteHeel.RStop(BinaryResources.GetInt(1)).CentreCoord = R0
            ConcreteHeel.Height = Hh
            ConcreteHeel.ElasticModulus = S.Concrete(ConcMatIndex).E
            ConcreteHeel.ConcreteStrength = S.Concrete(ConcMatIndex).Fc
            ConcreteHeel.SteelYieldStrength = S.RebarSteel(ConcSteelIndex).Fb
            ConcreteHeel.Type = BinaryResources.GetInt(1)
            ' Both inertias are a table coefficient times width and depth with one of them raised
            ' to a table exponent. The two axes swap which dimension is raised.
            ConcreteHeel.MomentOfInertiaX = BinaryResources.GetDouble(304) * (Bf * (Hh ^ BinaryResources.GetDouble(43)))
            ConcreteHeel.InertiaY = BinaryResources.GetDouble(304) * ((Bf ^ BinaryResources.GetDouble(43)) * Hh)
            ConcreteHeel.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
            ConcreteHeel.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
            ' Each layer's steel is split over a table bar count. Bar diameter is recovered from
            ' the per-bar area with table constants.
            ConcreteHeel.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea = DessTop / ConcreteHeel.RSbot(BinaryResources.GetInt(1)).Position2
            ConcreteHeel.RSbot(BinaryResources.GetInt(1)).Bar.Diameter = Math.Sqrt(BinaryResources.GetDouble(15) * ConcreteHeel.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea / BinaryResources.GetDouble(10))
            ConcreteHeel.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = DessBot / ConcreteHeel.RStop(BinaryResources.GetInt(1)).Position2
            ConcreteHeel.RStop(BinaryResources.GetInt(1)).Bar.Diameter = Math.Sqrt(BinaryResources.GetDouble(15) * ConcreteHeel.RStop(BinaryResources.GetInt(1)).Bar.SteelArea / BinaryResources.GetDouble(10))
            ConcreteHeel.FlangeThickness = Bf
            ConcreteHeel.WebThickness = Bf
            Return ConcreteHeel


        End Function
        ''' <summary>
        ''' Builds the toe slab's concrete section the same way as the heel, but finds its
        ''' reinforcement groups from the geometry. It returns Nothing when the wall has no toe.
        ''' </summary>
        Public Function ReturnToeSlabSection(ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef ip As Integer, ByRef S As CountryLookup.ProjectModel, ByRef ToeXStartPt As Integer, ByRef ToeXEndPt As Integer, ByRef IsAsym As Boolean) As SectionModule.ConcreteSection

            Dim c0 As Double
            If UseToe = False Then Return Nothing
            Dim ConcreteToe As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            Dim Bf As Double = p.Scale
            Dim Ht As Double = Tt * Bf
            Dim DessBot As Double = BinaryResources.GetDouble(8), DessTop As Double = BinaryResources.GetDouble(8)
            If ip <= BinaryResources.GetInt(1) Then IsAsym = BinaryResources.GetInt(1) <> 0 Else IsAsym = BinaryResources.GetInt(0) <> 0


            ' The toe's top edge is at the first node's Y plus Tt, and its end is at the first
            ' node's X plus BaseWidth.
            Dim ToeLevel As Double = Me.NodeY(BinaryResources.GetInt(1)) + Tt
            Dim ToeX As Double = Me.NodeX(BinaryResources.GetInt(1)) + BaseWidth
            For i = BinaryResources.GetInt(1) To LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If LineSegments(i).xp IsNot Nothing Then
                    Dim MaxPt As Integer = LineSegments(i).xp.GetUpperBound(BinaryResources.GetInt(1))
                    ' Exact floating equality is used, so a segment is found only if its stored
                    ' coordinates equal these sums exactly. If none matches, c0 keeps Double's
                    ' default of 0.
                    If LineSegments(i).xp(BinaryResources.GetInt(1)) = ToeX Or LineSegments(i).xp(MaxPt) = ToeX Then
                        If LineSegments(i).yp(BinaryResources.GetInt(1)) = ToeLevel And LineSegments(i).yp(MaxPt) = ToeLevel Then
                            c0 = i : Exit For
                        End If
                    End If
                End If
            Next

            ' The second group index is a table offset from the matched segment index.
            Dim c1 As Double = c0 + BinaryResources.GetDouble(11)
            ToeXStartPt = CInt(c0)
            ToeXEndPt = CInt(c1)
            'Find Toe Reinforcement
            Dim R0 As Double = GetReinforcementCover(c0)
            Dim RS As Double = GetReinforcementSpacing(c0)

            Dim BtArea As Double = GetReinforcementCount(c0)
            If REB_Use(c0) = True Then
                Dim bttot As Double = GetReinforcementArea(c0)
                DessBot = bttot * Bf / RS
            End If
            Dim R1 As Double = GetReinforcementCover(c1)
            Dim RS1 As Double = GetReinforcementSpacing(c1)
            Dim UpperArea As Double = GetReinforcementCount(c1)
            If REB_Use(c1) <> False Then
                Dim UPP As Double = GetReinforcementArea(c1)
                DessTop = UPP * Bf / RS1
            End If
            ConcreteToe.Area = Bf * Ht
            ' As in the heel, the group at c1 goes to RSbot and the group at c0 to RStop.
            ConcreteToe.RSbot(BinaryResources.GetInt(1)).SteelArea = DessTop
            ConcreteToe.RStop(BinaryResources.GetInt(1)).SteelArea = DessBot
            ConcreteToe.FlangeWidth = Bf
            ConcreteToe.WebThickness = Bf
            ConcreteToe.RSbot(BinaryResources.GetInt(1)).CentreCoord = R1
            ConcreteToe.RStop(BinaryResources.GetInt(1)).CentreCoord = R0

            ConcreteToe.Height = Ht
            ConcreteToe.ElasticModulus = S.Concrete(ConcMatIndex).E
            ConcreteToe.ConcreteStrength = S.Concrete(ConcMatIndex).Fc
            ConcreteToe.SteelYieldStrength = S.RebarSteel(ConcSteelIndex).Fb
            ConcreteToe.Type = BinaryResources.GetInt(1)
            ' Only the toe section sets the spiral flag. Otherwise its properties are computed as
            ' for the heel.
            ConcreteToe.IsSpiral = BinaryResources.GetInt(1) <> 0
            ConcreteToe.MomentOfInertiaX = BinaryResources.GetDouble(304) * (Bf * (Ht ^ BinaryResources.GetDouble(43)))
            ConcreteToe.InertiaY = BinaryResources.GetDouble(304) * ((Bf ^ BinaryResources.GetDouble(43)) * Ht)
            ConcreteToe.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
            ConcreteToe.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(11)
            ConcreteToe.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea = DessTop / ConcreteToe.RSbot(BinaryResources.GetInt(1)).Position2
            ConcreteToe.RSbot(BinaryResources.GetInt(1)).Bar.Diameter = Math.Sqrt(BinaryResources.GetDouble(15) * ConcreteToe.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea / BinaryResources.GetDouble(10))
            ConcreteToe.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = DessBot / ConcreteToe.RStop(BinaryResources.GetInt(1)).Position2
            ConcreteToe.RStop(BinaryResources.GetInt(1)).Bar.Diameter = Math.Sqrt(BinaryResources.GetDouble(15) * ConcreteToe.RStop(BinaryResources.GetInt(1)).Bar.SteelArea / BinaryResources.GetDouble(10))
            ConcreteToe.FlangeThickness = Bf
            ConcreteToe.WebThickness = Bf
            Return ConcreteToe
        End Function

        ''' <summary>
        ''' Copies one layer into the group at ReqSetIndex, which must already exist (see
        ''' ResizeReinforcementSet). Spacing is Height divided by the bar count, with a table floor
        ''' guarding small counts. For example, Height 1000 and 4 bars give a spacing of 250 and a
        ''' SteelArea of 4 × bar area.
        ''' </summary>
        Public Sub SetReinforcementSetFromReinforcementLayer(ByRef ReqSetIndex As Integer, ByRef l As SectionModule.RebarGroup, ByRef Height As Double)
            Reinforcements(ReqSetIndex).CentreCoord = l.CentreCoord
            Reinforcements(ReqSetIndex).Bar = l.Bar
            Reinforcements(ReqSetIndex).Space = Height / Math.Max(l.Position2, BinaryResources.GetDouble(9))
            Reinforcements(ReqSetIndex).SteelArea = l.Position2 * l.Bar.SteelArea
        End Sub
        ''' <summary>
        ''' Resets type codes and flags to an L-wall layout. Heel and toe thickness are both thi,
        ''' the base width is thb and the stem thickness is WallFw. A catalog bar is then applied to
        ''' the existing groups only, so a Nothing or empty Reinforcements list stays unchanged.
        ''' </summary>
        Public Sub SetTypicalLwall(ByRef WallH As Double, ByRef thi As Double, ByRef thb As Double, ByRef WallFw As Double)
            Type = BinaryResources.GetInt(1)
            GeneralType = BinaryResources.GetInt(1)
            UseKey = BinaryResources.GetInt(1) <> 0
            WallHeight = WallH
            BaseWidth = thb
            Th = thi
            Tt = thi
            Ts = WallFw
            UseBackSlope = BinaryResources.GetInt(1) <> 0
            UseFrontSlope = BinaryResources.GetInt(1) <> 0
            Xs = BinaryResources.GetDouble(8)
            SetAllReinforcement(CountryLookup.Rebars(BinaryResources.GetInt(16)), BinaryResources.GetInt(0))
        End Sub
    End Class
    Partial Public Class Gallery
        ''' <summary>
        ''' Circle centre and radius, plus a list of sampled values.
        ''' </summary>
        Public CenterX As Double
        Public CenterY As Double
        Public Radius As Double
        Public Samples As New List(Of Double)
        ''' <summary>
        ''' The copy gets its own Samples list filled from this one, so adding to or removing from
        ''' either list does not affect the other.
        ''' </summary>
        Public Function Clone() As Gallery
            Dim B As New Gallery
            B.CenterX = CenterX : B.CenterY = CenterY : B.Radius = Radius
            B.Samples.AddRange(Samples)
            Return B
        End Function

    End Class
#End Region
End Module
