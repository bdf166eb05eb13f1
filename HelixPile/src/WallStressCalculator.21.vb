' Adds the bearing and surcharge effects of a wall's loaded bottom segments, and of its base load,
' to stage results for stage s. One overload loads the wall's own result nodes in RES. The other
' loads the line segments of a second wall, p2. Both overloads build a working StageSettings,
' SecF, from fsee. Both then reuse one Surcharge object, tqx, first for each qualifying segment of
' p and then for a base strip. The base strip's horizontal load comes from Heights(s)/BaseWidth
' and is split between its two ends by qMax and SeriesCa. Depending on MaxIterations or
' MeshSetting, each strip is either added point by point through SH_StripLoad or handed to a
' strip-surcharge or triangle-traction routine.
Partial Friend Module WallStressCalculator


    ''' <summary>
    ''' Single-wall overload. Each qualifying segment of p becomes a strip load on WP, and the base
    ''' load is added only when p has few footing piles. The results for stage s are summed into
    ''' RES.SurchargeK and RES.SurchargeL.
    ''' </summary>
    Public Sub CALC_RT_Wall_ImpactSurchargeBearing(ByVal s As Integer, ByRef p As WallData, ByRef RES As WallAnalysis.WallSolver, ByRef fsee As StageListHelpers.StageSettings, ByVal WW As Integer, ByRef f As SummaryTableBuilder.DesignSection, ByRef WP As WallAnalysis.RetainingWall, ByRef ui As CountryLookup.ProjectModel)


        Dim FF As Double = BinaryResources.GetDouble(103)
        Dim PO As GraphDrawing2.DataPoint = Nothing
        Dim au_ As Double
        Dim av_ As Double
        Dim aw_ As Double
        Dim ax_ As Double
        ' FC scales every strip-load value added here. It stays at its resource value, whereas the
        ' other overload can replace it with the soil-code F_LV factor.
        Dim FC As Double = BinaryResources.GetDouble(9)


        Dim a_ As Boolean
        Dim c_ As Boolean


        ' SecF starts as a new settings object filled from fsee by the two Copy calls. The surface
        ' elevations lowered later are written to SecF's surface points.
        Dim SecF As New StageListHelpers.StageSettings

        Dim SS As StageListHelpers.StageSettings = fsee
        SS.Copy_Methods(SecF, BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        SS.CopyStage_Surfaces(SecF, BinaryResources.GetInt(0), BinaryResources.GetInt(1))
        ' ReturnActiveWallBottom sets which wall bottom SecF treats as active for wall WW at stage
        ' s.
        SecF.WallBottomActive = f.ReturnActiveWallBottom(WP, s, WW, c_)


        Dim LS As New SoilCodeDefaults.SoilCodeSet
        ' LS is reset to soil-code defaults before it is passed to Calculate_StripSurcharge and to
        ' the soil lookup near the end.
        SoilCodeDefaults.Reset_SoilCode(LS)


        Dim Nelev As Integer

        Try
            ' If p.LineSegments is not allocated, GetUpperBound throws, and the Catch returns at
            ' once, so no surcharge is added for this wall.
            Nelev = p.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception

            Exit Sub
        End Try


        ' tqx is one Surcharge object reused for every segment and then for the base strip.
        ' RedimStages sizes its stage array to the section's stage count, so Stages(s) can be
        ' addressed.
        Dim tqx As New SurchargeCalculations.Surcharge
        Dim NSt As Integer = f.GetNumberOfStages
        Dim StrX2 As Double
        Dim StrY As Double
        Dim Mat As Double
        tqx.RedimStages(NSt)

        tqx.WallIndex = WW
        ' ActiveIndices holds only WW, which ties the surcharge to this wall.
        tqx.ActiveIndices = New List(Of Integer)
        tqx.ActiveIndices.Add(WW)

        Dim RB As BoringHelpers.Boring
        ' The boring used by the delegated and soil-lookup paths is taken at the result x when
        ' DR_Side is at or below the bound, and otherwise at the X of a RightSurface point.
        If SecF.DR_Side <= BinaryResources.GetInt(1) Then
            RB = f.BoringAtX(RES.RES.x, s, ui.Sleeves, ui.Borings, ui, BinaryResources.GetInt(1))
        Else
            RB = f.BoringAtX(SecF.RightSurface(BinaryResources.GetInt(1)).X, s, ui.Sleeves, ui.Borings, ui, BinaryResources.GetInt(1))
        End If

        For tg = BinaryResources.GetInt(1) To Nelev Step BinaryResources.GetInt(0)
            ' Only segments whose IsAtBot array exists and whose IsAtBot or IsKey flag is set are
            ' processed. AndAlso checks for Nothing first, so a missing array is skipped rather
            ' than indexed.
            If p.LineSegments(tg).IsAtBot IsNot Nothing AndAlso (p.LineSegments(tg).IsAtBot(BinaryResources.GetInt(1)) Or p.LineSegments(tg).IsKey(BinaryResources.GetInt(1))) Then


                ' ej is the segment's last point index. The strip spans the segment from its first
                ' to its last point, taking x, elevation and the stage-s vertical load sy at both
                ' ends.
                Dim ej = p.LineSegments(tg).xp.GetUpperBound(BinaryResources.GetInt(1))
                tqx.X1 = p.LineSegments(tg).xp(BinaryResources.GetInt(1))
                tqx.X2 = p.LineSegments(tg).xp(ej)


                tqx.Stages(s).Z1 = p.LineSegments(tg).yp(BinaryResources.GetInt(1))
                tqx.Stages(s).Z2 = p.LineSegments(tg).yp(ej)
                tqx.Stages(s).qZ1 = p.LineSegments(tg).sy(BinaryResources.GetInt(1), s)
                tqx.Stages(s).qZ2 = p.LineSegments(tg).sy(ej, s)
                tqx.Stages(s).qX1 = BinaryResources.GetDouble(8)
                tqx.Stages(s).qX2 = BinaryResources.GetDouble(8)
                tqx.IsSurface = BinaryResources.GetInt(0)
                If p.LineSegments(tg).yp(BinaryResources.GetInt(1)) = p.LineSegments(tg).yp(ej) Then
                    tqx.Stages(s).qX1 = BinaryResources.GetDouble(8)
                    tqx.Stages(s).qX2 = BinaryResources.GetDouble(8)
                    tqx.IsSurface = BinaryResources.GetInt(0)

                End If

                ' For a vertical segment (equal x at both ends), the vertical loads are cleared
                ' and IsSurface is set the other way. SH_StripLoad later receives this as a_.
                If p.LineSegments(tg).xp(BinaryResources.GetInt(1)) = p.LineSegments(tg).xp(ej) Then
                    tqx.Stages(s).qZ1 = BinaryResources.GetDouble(8)
                    tqx.Stages(s).qZ2 = BinaryResources.GetDouble(8)
                    tqx.IsSurface = BinaryResources.GetInt(1)
                End If


                ' A strip whose vertical and horizontal end values all equal the clearing value
                ' carries no load. It is skipped before any surface is changed.
                If tqx.GetStageZ(BinaryResources.GetInt(1), s) = BinaryResources.GetDouble(8) And tqx.GetStageZ(BinaryResources.GetInt(0), s) = BinaryResources.GetDouble(8) Then
                    If tqx.GetStageX(BinaryResources.GetInt(1), s) = BinaryResources.GetDouble(8) And tqx.GetStageX(BinaryResources.GetInt(0), s) = BinaryResources.GetDouble(8) Then Continue For

                End If


                ' The strip's start x picks a side: at or left of WP.X is the left face, and at or
                ' beyond WP.X + WallWidth is the right face. A start inside the wall's width
                ' matches neither branch, so StrX2, StrY and Mat keep their values from the
                ' previous segment.
                If tqx.GetX(BinaryResources.GetInt(1)) <= WP.X Then

                    StrX2 = WP.X

                    Dim m As Integer = SecF.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    ' StrY is the lower of the last left-surface point and the segment start, and
                    ' it is written back into SecF. Example: with the surface at 10.0 and a
                    ' segment starting at 8.5, StrY and the surface both become 8.5, and a later
                    ' segment starting at 9.0 keeps 8.5.
                    StrY = Math.Min(SecF.LeftSurface(m).Y, p.LineSegments(tg).yp(BinaryResources.GetInt(1)))
                    SecF.LeftSurface(m).Y = StrY
                    Mat = BinaryResources.GetDouble(9)

                ElseIf tqx.GetX(BinaryResources.GetInt(1)) >= (WP.X + WP.WallWidth) Then

                    StrX2 = WP.X + WP.WallWidth
                    Dim iw As Integer = BinaryResources.GetInt(1)

                    ' On the right side, the surface point at index GetInt(1) is used and lowered
                    ' in the same way.
                    StrY = Math.Min(SecF.RightSurface(iw).Y, p.LineSegments(tg).yp(BinaryResources.GetInt(1)))
                    SecF.RightSurface(iw).Y = StrY

                    Mat = BinaryResources.GetDouble(9)

                End If

                ' PO.X is fixed at the chosen wall face, and PO.Y is set for each node below.
                ' Every SH_StripLoad call therefore evaluates a point on that face.
                PO.X = StrX2

                a_ = tqx.IsSurface


                ' With MaxIterations 0, loads are summed node by node here. Any other value hands
                ' the whole strip to Calculate_StripSurcharge and passes the iteration count
                ' through.
                Select Case f.MaxIterations
                    Case 0
                        Dim N2 As Integer = RES.NodeCount

                        For er = BinaryResources.GetInt(1) To N2 Step BinaryResources.GetInt(0)


                            PO.Y = RES.RES.EL(er)
                            ' Only nodes at or below StrY receive load. Example: with StrY 8.5, a
                            ' node at 9.0 is skipped and one at 8.0 is loaded.
                            If RES.RES.EL(er) <= StrY Then




                                ' SH_StripLoad is called twice at the same point, once with
                                ' PressureAu and once with PressureAv as the coefficient, and both
                                ' results are scaled by Mat and FC.
                                au_ = RES.PressureAu(er)

                                av_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, au_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC

                                aw_ = RES.PressureAv(er)

                                ax_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, aw_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC


                                ' The values are added rather than assigned, so contributions from
                                ' several segments and from the base strip accumulate at each
                                ' node.
                                RES.SurchargeK(er, s) = RES.SurchargeK(er, s) + av_
                                RES.SurchargeL(er, s) = RES.SurchargeL(er, s) + ax_

                            End If


                        Next
                    Case Else

                        ' The stage is marked active on tqx before the strip is handed over.
                        tqx.Stages(s).IsActive = BinaryResources.GetInt(0)

                        ' The delegated routine receives the working SecF, LS, the boring RB, WP
                        ' and tqx. The remaining literal arguments come from the resource table.
                        SoilSpringSetup.MseCalculator.Calculate_StripSurcharge(s, RES, SecF, WW, f, LS, BinaryResources.GetInt(1), "", SecF.DR_Side, BinaryResources.GetInt(1), BinaryResources.GetDouble(8), BinaryResources.GetInt(1), BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1), Nothing, f.MaxIterations, RB, ui.Sleeves, WP, tqx, BinaryResources.GetInt(1), BinaryResources.GetDouble(9), Nothing, ui)


                End Select


            End If

        Next

        ' The base strip is built only when p.FootingPiles.Count is at or below the bound. It
        ' overwrites tqx to span BaseWidth from the first node, at that node's elevation, with no
        ' vertical load.
        If p.FootingPiles.Count <= BinaryResources.GetInt(1) Then
            tqx.X1 = p.NodeX(BinaryResources.GetInt(1))
            tqx.X2 = p.NodeX(BinaryResources.GetInt(1)) + p.BaseWidth
            tqx.Stages(s).Z1 = p.NodeY(BinaryResources.GetInt(1))
            tqx.Stages(s).Z2 = p.NodeY(BinaryResources.GetInt(1))
            tqx.Stages(s).qZ1 = BinaryResources.GetDouble(8)
            tqx.Stages(s).qZ2 = BinaryResources.GetDouble(8)


            ' The horizontal intensity is Heights(s)/BaseWidth at both ends. Example: 60 over 3
            ' gives 20. A zero BaseWidth yields Infinity or NaN under Double division rather than
            ' an exception.
            aw_ = p.Heights(s) / p.BaseWidth
            ax_ = aw_

            ' The side is chosen as for the segments. Only the start-end intensity aw_ is scaled,
            ' by Mat on the left and by GetDouble(3) on the right.
            If tqx.GetX(BinaryResources.GetInt(1)) <= WP.X Then
                StrX2 = RES.RES.x
                Dim m As Integer = SecF.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                StrY = SecF.LeftSurface(m).Y
                Mat = BinaryResources.GetDouble(9)
                aw_ *= Mat
            ElseIf tqx.GetX(BinaryResources.GetInt(1)) >= (WP.X + WP.WallWidth) Then
                StrX2 = WP.X + WP.WallWidth
                Dim iw As Integer = BinaryResources.GetInt(1)
                StrY = SecF.RightSurface(iw).Y
                Mat = BinaryResources.GetDouble(9)
                aw_ *= BinaryResources.GetDouble(3)
            End If


            ' MirrorU starts from a resource value. Each listed case reads DR_Side of a wall in
            ' f.Walls at stage s, and a value at or below the bound changes MirrorU.
            Dim MirrorU As Boolean = BinaryResources.GetInt(1)
            Select Case WW
                Case 0
                    If f.Walls(BinaryResources.GetInt(0)).Stages(s).DR_Side <= BinaryResources.GetInt(1) Then
                        MirrorU = BinaryResources.GetInt(0)
                    End If
                Case BinaryResources.GetInt(0)
                    If f.Walls(BinaryResources.GetInt(1)).Stages(s).DR_Side <= BinaryResources.GetInt(1) Then
                        MirrorU = BinaryResources.GetInt(0)
                    End If
            End Select


            ' When qMax(s) is positive, the ends are split by GetDouble(11) times
            ' SeriesCa/(qMax+SeriesCa) and qMax/(qMax+SeriesCa), and MirrorU swaps which end gets
            ' which share. Example: qMax 30 and SeriesCa 10 give shares 0.25 and 0.75 of that
            ' factor.
            If p.Analysis.qMax(s) > BinaryResources.GetDouble(8) Then
                If MirrorU Then
                    aw_ *= BinaryResources.GetDouble(11) * p.Analysis.SeriesCa(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                    ax_ *= BinaryResources.GetDouble(11) * p.Analysis.qMax(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                Else
                    ax_ *= BinaryResources.GetDouble(11) * p.Analysis.SeriesCa(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                    aw_ *= BinaryResources.GetDouble(11) * p.Analysis.qMax(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                End If
            End If

            ' qX1 applies at X1 and qX2 at X2, so the horizontal traction varies linearly between
            ' the strip ends.
            tqx.Stages(s).qX1 = aw_
            tqx.Stages(s).qX2 = ax_


            PO.X = StrX2


            tqx.IsSurface = BinaryResources.GetInt(0)

            ' MeshSetting 0 repeats the node-by-node sum using the base strip. Case GetInt(0)
            ' places a triangular traction instead.
            Select Case f.MeshSetting
                Case 0


                    Dim N2 As Integer = RES.NodeCount

                    For er = BinaryResources.GetInt(1) To N2 Step BinaryResources.GetInt(0)


                        PO.Y = RES.RES.EL(er)

                        If RES.RES.EL(er) <= StrY Then


                            au_ = RES.PressureAu(er)

                            av_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, au_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC

                            aw_ = RES.PressureAv(er)

                            ax_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, aw_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC


                            RES.SurchargeK(er, s) = RES.SurchargeK(er, s) + av_
                            RES.SurchargeL(er, s) = RES.SurchargeL(er, s) + ax_


                        End If


                    Next


                Case BinaryResources.GetInt(0)
                    Dim X00 As Double
                    Dim Z00 As Double
                    X00 = tqx.GetX(BinaryResources.GetInt(0))
                    ' The soil is looked up at the strip's end x and at its elevation lowered by
                    ' GetDouble(241), which gives a point just beneath the base.
                    Z00 = tqx.GetZ(BinaryResources.GetInt(0), s) - BinaryResources.GetDouble(241)
                    Dim Ic As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(s, X00, Z00, f, RB, ui.Sleeves, LS, BinaryResources.GetInt(0), f.UseCustomLineMode, BinaryResources.GetInt(1), BinaryResources.GetInt(1), ui.Slabs, ui, BinaryResources.GetDouble(8))
                    ' qw is linear in that layer's friction angle: a constant plus a factor times
                    ' FrictionAngle.
                    Dim qw As Double = BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * Ic.FrictionAngle


                    RT_Wall_PlaceHorizontalTractionSurchargeTriangleApproachOnRegularWall(s, SecF, tqx, SecF.DR_Side, qw, WP, RES)


            End Select

        End If

    End Sub

    ''' <summary>
    ''' Two-wall overload. Strip loads from p are evaluated at the points of p2's segments and added
    ''' into p2.LineSegments(tj).qx for stage s. LastReg picks which point of p2's last non-bottom
    ''' segment supplies the friction angle.
    ''' </summary>
    Public Sub CALC_RT_Wall_ImpactSurchargeBearing(ByVal s As Integer, ByRef p As WallData, ByRef RES As WallAnalysis.WallSolver, ByRef fsee As StageListHelpers.StageSettings, ByVal WW As Integer, ByRef f As SummaryTableBuilder.DesignSection, ByRef p2 As WallData, ByRef WP As WallAnalysis.RetainingWall, ByRef ui As CountryLookup.ProjectModel, ByRef LastReg As Integer)

        Dim FF As Double = BinaryResources.GetDouble(103)
        Dim PO As GraphDrawing2.DataPoint = Nothing
        Dim av_ As Double
        Dim aw_ As Double
        Dim ax_ As Double

        Dim FC As Double = BinaryResources.GetDouble(9)
        ' When the stage uses a soil code, FC becomes F_LV from the selected column and case.
        ' Otherwise it keeps the resource value.
        If fsee.SoilCode_Use Then
            FC = SoilCodeDefaults.Columns(fsee.SoilCode_Index).Cases(fsee.SoilCode_Case).F_LV
        End If

        Dim a_ As Boolean
        Dim c_ As Boolean
        Dim IsLeftWall As Boolean
        Dim mult As Integer
        Dim StrX2 As Double
        Dim StrY As Double
        Dim Mat As Double


        Dim SecF As New StageListHelpers.StageSettings

        Dim SS As StageListHelpers.StageSettings = fsee

        SS.Copy_Methods(SecF, BinaryResources.GetInt(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
        SS.CopyStage_Surfaces(SecF, BinaryResources.GetInt(0), BinaryResources.GetInt(1))

        SecF.WallBottomActive = f.ReturnActiveWallBottom(WP, s, WW, c_)


        Dim Nelev As Integer

        Try
            Nelev = p.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception

            Exit Sub
        End Try

        Dim tqx As New SurchargeCalculations.Surcharge
        Dim NSt As Integer = f.GetNumberOfStages
        tqx.RedimStages(NSt)

        tqx.WallIndex = WW
        tqx.ActiveIndices = New List(Of Integer)
        tqx.ActiveIndices.Add(WW)

        Dim Md_x As Double = p.FindXcenter
        Dim md_x2 As Double = p2.FindXcenter

        ' The side follows from the two centres. When p's centre is at or left of p2's, IsLeftWall
        ' is assigned from the resource value; otherwise it keeps the Boolean default False, which
        ' selects the right-surface branch.
        If Md_x <= md_x2 Then
            IsLeftWall = BinaryResources.GetInt(0)
        End If


        For tg = BinaryResources.GetInt(1) To Nelev Step BinaryResources.GetInt(0)
            If p.LineSegments(tg).IsAtBot IsNot Nothing AndAlso (p.LineSegments(tg).IsAtBot(BinaryResources.GetInt(1)) Or p.LineSegments(tg).IsKey(BinaryResources.GetInt(1))) Then


                Dim ej = p.LineSegments(tg).xp.GetUpperBound(BinaryResources.GetInt(1))

                Dim mmel1 = BinaryResources.GetInt(1)
                Dim mmel2 = ej
                ' The strip is trimmed to its loaded part. If the first point carries the cleared
                ' load, mmel1 moves to one loop step before the first loaded point, clamped to the
                ' first index.
                If p.LineSegments(tg).sy(BinaryResources.GetInt(1), s) = BinaryResources.GetDouble(8) Then
                    For mg = BinaryResources.GetInt(1) To ej Step BinaryResources.GetInt(0)
                        If p.LineSegments(tg).sy(mg, s) > BinaryResources.GetDouble(8) Then
                            mmel1 = Math.Max(mg - BinaryResources.GetInt(0), BinaryResources.GetInt(1))
                            Exit For
                        End If
                    Next
                End If

                ' The end is trimmed the same way from the back, clamped to ej. If no point is
                ' loaded, both ends stay at the full segment.
                If p.LineSegments(tg).sy(ej, s) = BinaryResources.GetDouble(8) Then

                    Dim mgk As Integer
                    For mgk = ej - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        If p.LineSegments(tg).sy(mgk, s) > BinaryResources.GetDouble(8) Then

                            mmel2 = Math.Min(mgk + BinaryResources.GetInt(0), ej)
                            Exit For
                        End If

                    Next


                End If

                tqx.X1 = p.LineSegments(tg).xp(mmel1)
                tqx.X2 = p.LineSegments(tg).xp(mmel2)


                tqx.Stages(s).Z1 = p.LineSegments(tg).yp(mmel1)
                tqx.Stages(s).Z2 = p.LineSegments(tg).yp(mmel2)
                tqx.Stages(s).qZ1 = p.LineSegments(tg).sy(mmel1, s)
                tqx.Stages(s).qZ2 = p.LineSegments(tg).sy(mmel2, s)
                tqx.Stages(s).qX1 = BinaryResources.GetDouble(8)
                tqx.Stages(s).qX2 = BinaryResources.GetDouble(8)
                tqx.IsSurface = BinaryResources.GetInt(0)

                ' These two checks still compare the untrimmed first and last points, not mmel1
                ' and mmel2.
                If p.LineSegments(tg).yp(BinaryResources.GetInt(1)) = p.LineSegments(tg).yp(ej) Then
                    tqx.Stages(s).qX1 = BinaryResources.GetDouble(8)
                    tqx.Stages(s).qX2 = BinaryResources.GetDouble(8)
                    tqx.IsSurface = BinaryResources.GetInt(0)

                End If

                If p.LineSegments(tg).xp(BinaryResources.GetInt(1)) = p.LineSegments(tg).xp(ej) Then
                    tqx.Stages(s).qZ1 = BinaryResources.GetDouble(8)
                    tqx.Stages(s).qZ2 = BinaryResources.GetDouble(8)
                    tqx.IsSurface = BinaryResources.GetInt(1)

                End If


                If IsLeftWall Then
                    Dim m As Integer = SecF.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                    StrY = Math.Min(SecF.LeftSurface(m).Y, p.LineSegments(tg).yp(BinaryResources.GetInt(1)))
                    SecF.LeftSurface(m).Y = StrY
                    Mat = BinaryResources.GetDouble(9)
                    ' mult records the side: the right branch uses -1. Only p2 segments whose
                    ' first xDir equals mult receive load, which ties the loaded segments to the
                    ' chosen side.
                    mult = BinaryResources.GetInt(0)

                Else


                    Dim iw As Integer = BinaryResources.GetInt(1)


                    StrY = Math.Min(SecF.RightSurface(iw).Y, p.LineSegments(tg).yp(BinaryResources.GetInt(1)))
                    SecF.RightSurface(iw).Y = StrY

                    Mat = BinaryResources.GetDouble(9)
                    mult = -1

                End If

                PO.X = StrX2


                a_ = tqx.IsSurface

                For tj = BinaryResources.GetInt(1) To p2.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Segments with no points, or with their first bottom flag set, jump to P_410,
                    ' which simply advances the loop.
                    If p2.LineSegments(tj).xp Is Nothing Then GoTo p_410
                    If p2.LineSegments(tj).IsAtBot IsNot Nothing AndAlso p2.LineSegments(tj).IsAtBot(BinaryResources.GetInt(1)) Then GoTo p_410


                    If p2.LineSegments(tj).xDir(BinaryResources.GetInt(1)) = mult Then

                        ' Only MaxIterations 0 adds anything to p2. For other values, this segment
                        ' loop changes only tqx and SecF.
                        Select Case f.MaxIterations
                            Case 0
                                Dim hmx = p2.LineSegments(tj).xp.GetUpperBound(BinaryResources.GetInt(1))


                                For er = BinaryResources.GetInt(1) To hmx Step BinaryResources.GetInt(0)
                                    PO.Y = p2.LineSegments(tj).yp(er)
                                    PO.X = p2.LineSegments(tj).xp(er)
                                    If PO.Y <= StrY Then
                                        ' Find_iAtEL locates PO.Y in RES.RES.EL. A result below
                                        ' the first index falls back to the first node's
                                        ' PressureAv.
                                        Dim indid = WallDesign.Find_iAtEL(RES.RES.EL, PO.Y)

                                        av_ = RES.PressureAv(If(indid >= BinaryResources.GetInt(1), indid, BinaryResources.GetInt(1)))


                                        aw_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, av_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC

                                        ' The strip load is added to p2's horizontal load at this
                                        ' point, so repeated calls and segments accumulate.
                                        p2.LineSegments(tj).qx(er, s) = p2.LineSegments(tj).qx(er, s) + aw_

                                    End If
                                Next
                        End Select
                    End If

P_410:
                Next
            End If

        Next

        ' Here the base strip is built unconditionally, with no footing-pile check. Its geometry
        ' and load split match the single-wall overload.
        tqx.X1 = p.NodeX(BinaryResources.GetInt(1))
        tqx.X2 = p.NodeX(BinaryResources.GetInt(1)) + p.BaseWidth
        tqx.Stages(s).Z1 = p.NodeY(BinaryResources.GetInt(1))
        tqx.Stages(s).Z2 = p.NodeY(BinaryResources.GetInt(1))
        tqx.Stages(s).qZ1 = BinaryResources.GetDouble(8)
        tqx.Stages(s).qZ2 = BinaryResources.GetDouble(8)


        aw_ = p.Heights(s) / p.BaseWidth
        ax_ = aw_
        Dim oko As Integer

        If tqx.GetX(BinaryResources.GetInt(1)) <= WP.X Then
            StrX2 = RES.RES.x
            oko = SecF.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
            StrY = SecF.LeftSurface(oko).Y
            Mat = BinaryResources.GetDouble(9)
            aw_ *= Mat
        ElseIf tqx.GetX(BinaryResources.GetInt(1)) > WP.X Then
            StrX2 = WP.X + WP.WallWidth
            Dim iw As Integer = BinaryResources.GetInt(1)
            StrY = SecF.RightSurface(iw).Y
            Mat = BinaryResources.GetDouble(9)
            aw_ *= BinaryResources.GetDouble(3)
        End If


        Dim MirrorU As Boolean = BinaryResources.GetInt(1)
        Select Case WW
            Case 0
                If f.Walls(BinaryResources.GetInt(0)).Stages(s).DR_Side <= BinaryResources.GetInt(1) Then
                    MirrorU = BinaryResources.GetInt(0)
                End If
            Case BinaryResources.GetInt(0)
                If f.Walls(BinaryResources.GetInt(1)).Stages(s).DR_Side <= BinaryResources.GetInt(1) Then
                    MirrorU = BinaryResources.GetInt(0)
                End If
        End Select


        If p.Analysis.qMax(s) > BinaryResources.GetDouble(8) Then
            If MirrorU Then
                aw_ *= BinaryResources.GetDouble(11) * p.Analysis.SeriesCa(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                ax_ *= BinaryResources.GetDouble(11) * p.Analysis.qMax(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
            Else
                ax_ *= BinaryResources.GetDouble(11) * p.Analysis.SeriesCa(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
                aw_ *= BinaryResources.GetDouble(11) * p.Analysis.qMax(s) / (p.Analysis.qMax(s) + p.Analysis.SeriesCa(s))
            End If
        End If

        tqx.Stages(s).qX1 = aw_
        tqx.Stages(s).qX2 = ax_

        PO.X = StrX2


        tqx.IsSurface = BinaryResources.GetInt(0)

        Select Case f.MeshSetting
            Case 0
                ' MeshSetting 0 repeats the point-by-point loading of p2 with the base strip. It
                ' relies on mult and a_ left from the last processed p segment.
                For tj = BinaryResources.GetInt(1) To p2.LineSegments.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If p2.LineSegments(tj).xp Is Nothing Then GoTo P_810
                    If p2.LineSegments(tj).IsAtBot IsNot Nothing AndAlso p2.LineSegments(tj).IsAtBot(BinaryResources.GetInt(1)) Then GoTo P_810


                    If p2.LineSegments(tj).xDir(BinaryResources.GetInt(1)) = mult Then

                        Dim hmx = p2.LineSegments(tj).xp.GetUpperBound(BinaryResources.GetInt(1))

                        For er = BinaryResources.GetInt(1) To hmx Step BinaryResources.GetInt(0)

                            PO.Y = p2.LineSegments(tj).yp(er)
                            PO.X = p2.LineSegments(tj).xp(er)
                            If PO.Y <= StrY Then
                                Dim indid = WallDesign.Find_iAtEL(RES.RES.EL, PO.Y)


                                If indid >= BinaryResources.GetInt(1) Then
                                    av_ = RES.PressureAv(indid)
                                Else
                                    av_ = RES.PressureAv(BinaryResources.GetInt(1))
                                End If


                                aw_ = Mat * SoilSpringSetup.MseCalculator.SH_StripLoad(tqx, s, PO, av_, a_, SecF, WP, f, BinaryResources.GetInt(1), tqx.CutOffAboveElevation, ui, BinaryResources.GetInt(1)) * FC

                                p2.LineSegments(tj).qx(er, s) = p2.LineSegments(tj).qx(er, s) + aw_

                            End If
                        Next
                    End If

P_810:
                Next


            Case BinaryResources.GetInt(0)
                Dim ej As Integer = p2.LineSegments.GetUpperBound(BinaryResources.GetInt(1))
                Dim tj As Integer


                ' Scanning back from the last segment, the first segment whose IsAtBot array
                ' exists with its first flag clear sets ej one loop step before it. If no such
                ' segment exists, ej stays at the last index.
                For tj = ej To BinaryResources.GetInt(1) Step -1
                    If p2.LineSegments(tj).IsAtBot IsNot Nothing Then
                        If Not p2.LineSegments(tj).IsAtBot(BinaryResources.GetInt(1)) Then
                            ej = tj - BinaryResources.GetInt(0)
                            Exit For
                        End If
                    End If
                Next

                Dim iet As Integer
                ' With LastReg at or below the bound, the friction angle is read at point np of
                ' segment ej; otherwise it is read at the first index.
                If LastReg <= BinaryResources.GetInt(1) Then
                    iet = p2.LineSegments(ej).np
                Else
                    iet = BinaryResources.GetInt(1)
                End If
                Dim qw As Double = BinaryResources.GetDouble(231) + BinaryResources.GetDouble(17) * p2.LineSegments(ej).frj(iet)


                ' The triangular traction is placed on p2 using fsee rather than the modified
                ' SecF, with the section's wall WW.
                RT_Wall_PlaceHorizontalTractionSurchargeTriangleApproach(s, p2, fsee, tqx, LastReg, qw, f.MyWall(WW))

        End Select


    End Sub


End Module
