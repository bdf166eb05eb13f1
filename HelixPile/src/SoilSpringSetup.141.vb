Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ' Load factors of the strip surcharge on the vertical-stress routes: the permanent load
        ' factor (1.0, the default FootingLoadFactors gives the same name) and the multiplier of
        ' the dynamic increment (1.0: no increment). No file sets either: they keep these values.
        Public Shared LF_Permanent As Double = 1.0
        ''' <summary>
        ''' Both strip routes build their working factor as (LF_Permanent - q) times this value, so
        ''' with both fields at 1.0 and q = 0.2 the factor passed on is 0.8.
        ''' </summary>
        Public Shared Surcharge_CoefOfdynamicIncrMaker As Double = 1.0

        ''' <summary>
        ''' The result depends only on a, c, z, z0 and X1: the depth and the offset c are each
        ''' scaled by X1, and the stress falls with the square of the summed squared ratios.
        ''' </summary>
        Public Shared Function SH_LineLoad_ChinaDB33_T1008_2014(ByVal a As Double,
                                                   ByVal b As Double,
                                                   ByVal c As Double,
                                                   ByVal z As Double,
                                                   ByVal ActiveOnLeft As Boolean,
                                                   ByRef Z_Levels As Double,
                                                    ByVal X1 As Double,
                                                    ByRef z0 As Double) As Double

            Dim v, h As Double

            ' X1 divides both ratios and the denominator, so a zero X1 returns 0 instead of
            ' producing an infinite or NaN Double.
            If X1 = 0 Then Return 0

            ' Taking absolute values makes the sign of the result follow a, z0 and X1 only,
            ' whichever side the load lies on.
            v = Math.Abs(z / X1)
            h = Math.Abs(c / X1)
            ' Example: a = 10, z0 = 1, X1 = 2, z = 2 and c = 2 give v = h = 1, so the result is
            ' 2·1·10·1·1 / (π·2·4) = 20 / (8π), about 0.80.
            Return 2 * z0 * a * (v ^ 2) * h / (Math.PI * X1 * ((v ^ 2 + h ^ 2) ^ 2))

        End Function

        ''' <summary>
        ''' Adds the stress from the vertical part b and the horizontal part a of a line load at
        ''' offsets mXdist and mZdist; a surface load uses closed half-space forms, a buried one
        ''' uses forms in which DistanceFromWall enters as (1 - DistanceFromWall) and (1 -
        ''' 2·DistanceFromWall).
        ''' </summary>
        Public Shared Function SZ_LineLoad(ByVal a As Double, ' Load intensity
                                            ByVal b As Double, ' Load intensity
                                            ByVal DistanceFromWall As Double,
                                            ByVal mZdist As Double,
                                            ByVal mXdist As Double,
                                            ByVal IsSurface As Boolean
                                          ) As Double

            ' r2 means different things in the two branches: the fourth power of the distance for
            ' a surface load and the square of the distance for a buried one.
            Dim Q, r2 As Double

            If IsSurface Then
                r2 = (mXdist ^ 2 + mZdist ^ 2) ^ 2
                ' Example: b = 10 straight below (mXdist = 0, mZdist = 2) gives r2 = 16 and Q =
                ' 2·10·8 / (16π) = 10/π, about 3.18; if both offsets are 0, the Double division
                ' yields NaN, not an exception.
                Q = 2 * b * mZdist ^ 3 / (Math.PI * r2)
            Else
                r2 = mXdist ^ 2 + mZdist ^ 2
                ' Math.Max clips the buried vertical term at zero, so it can add stress but never
                ' remove it; a DistanceFromWall of 1 leaves a zero in the denominator.
                Q = b * Math.Max(mZdist / (2 * Math.PI * (1 - DistanceFromWall) * r2) * (-(1 - 2 * DistanceFromWall) / 2 + mXdist ^ 2 / r2), 0)
            End If

            If IsSurface Then
                r2 = (mXdist ^ 2 + mZdist ^ 2) ^ 2
                ' The horizontal part carries the sign of mXdist, so a load on the other side of
                ' the point reduces Q.
                Q += 2 * a * mXdist * mZdist ^ 2 / (Math.PI * r2)
            Else
                r2 = mXdist ^ 2 + mZdist ^ 2
                ' The horizontal part of a buried load is also clipped at zero, independently of
                ' the vertical part, before it is added.
                Q += a * Math.Max(mZdist / (2 * Math.PI * (1 - DistanceFromWall) * r2) * ((3 - 2 * DistanceFromWall) / 2 - mXdist ^ 2 / r2), 0)
            End If

            Return Q

        End Function

        ''' <summary>
        ''' Sums the factored stress from every line load that is active in stage j and not attached
        ''' to a wall, at the point (x0, z); the factored stress of non-permanent loads is also
        ''' added to AppliedSurcahrge, which the caller must reset between points.
        ''' </summary>
        Public Shared Function Calculate_SZ_LineLoads_AtPoint(ByRef [j] As Integer,
                                          ByRef LineLoads As List(Of LineLoads.LineLoad),
                                          ByRef x0 As Double,
                                          ByRef z0 As Double,
                                          ByRef z As Double,
                                          ByRef Z_Levels As Double,
                                          ByRef myStageA As StageListHelpers.StageSettings,
                                          ByRef designSection As SummaryTableBuilder.DesignSection,
                                          ByRef AppliedSurcahrge As Double,
                                          ByRef SoilCase As SoilCodeDefaults.SoilCodeCase) As Double

            ' An empty list returns 0 and leaves AppliedSurcahrge unchanged.
            If LineLoads.Count = 0 Then Return 0

            Dim qIntensity, XX As Double
            Dim i As Integer

            ' Only the left-hand multiplier is applied below; the right-hand one is filled but not
            ' used in this sum.
            Dim mXdist, mZdist, RHS_Multplier, LHS_Multplier As Double

            ' An exception from any load ends the loop, and the sum built up to that point is
            ' still returned.
            Try
                For i = 0 To LineLoads.Count - 1
                    If LineLoads(i).IsActive([j]) And LineLoads(i).IsOnWall = False Then
                        ' The offsets run from the point to the load, as SZ_LineLoad expects.
                        mZdist = LineLoads(i).ZPositions([j]) - z
                        mXdist = LineLoads(i).XPosition - x0

                        ' Z_Levels goes into the DistanceFromWall slot, so for buried loads it is
                        ' the value used in (1 - Z_Levels).
                        qIntensity = SZ_LineLoad(LineLoads(i).PxLoads([j]), LineLoads(i).PzLoads([j]), Z_Levels, mZdist, mXdist, LineLoads(i).IsSurface)

                        SoilCodeDefaults.SetSoilCaseLoadFactors(LineLoads(i).Type, SoilCase, LHS_Multplier, RHS_Multplier, False, False)

                        ' Both branches add the same factored value to XX. Example: a permanent 5
                        ' and a variable 3, each with factor 1.5, give XX = 12 and add 4.5 to
                        ' AppliedSurcahrge.
                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(LineLoads(i).Type) Then
                            XX += qIntensity * LHS_Multplier
                        Else
                            XX += qIntensity * LHS_Multplier
                            AppliedSurcahrge += qIntensity * LHS_Multplier
                        End If

                    End If
                Next i
            Catch ex As Exception

            End Try


            Return XX


        End Function

        ''' <summary>
        ''' Sums the horizontal pressure of active, not-on-wall line loads at (x0, z); the loads can
        ''' be filtered to one side of x0, and each term is multiplied by its left-hand load factor
        ''' and by AppliedSurcahrge, which here acts as a multiplier rather than an accumulator.
        ''' </summary>
        Public Shared Function Calculate_SH_LineLoads_AtPoint(ByRef [j] As Integer,
                                   ByRef LineLoads As List(Of LineLoads.LineLoad),
                                   ByRef x0 As Double,
                                   ByRef z0 As Double,
                                   ByRef z As Double,
                                   ByRef Z_Levels As Double,
                                   ByRef myStage As StageListHelpers.StageSettings,
                                   ByRef myStageA As WallAnalysis.WallSolver,
                                   ByRef designSection As SummaryTableBuilder.DesignSection,
                                   ByRef ActiveLineLoadDir As Integer,
                                   ByRef SoilCase As SoilCodeDefaults.SoilCodeCase,
                                   ByRef AppliedSurcahrge As Double,
                                   ByRef MyProjectInfo As CountryLookup.ProjectModel) As Double

            If LineLoads.Count = 0 Then Return 0

            Dim X, qIntensity, z_Benchmark, Surface, Z_BM_AtWall, L As Double
            Dim i As Integer

            Try
                ' The benchmark is the ground level at the wall's X minus the wall bottom; if
                ' either lookup throws, it stays 0 and the floor below turns it into 1.
                z_Benchmark = SurfaceCalculations.Y_SurfaceNoWalls(myStageA.XCoordinate(), myStage) - myStageA.ReturnBottom()
            Catch ex As Exception

            End Try
            Try
                Z_BM_AtWall = z_Benchmark
            Catch ex As Exception

            End Try
            ' Both heights are floored at 1, so a ground at 10 over a bottom at 12 (a value of -2)
            ' is used as 1.
            If z_Benchmark <= 0 Then z_Benchmark = 1
            If Z_BM_AtWall <= 0 Then Z_BM_AtWall = 1

            Dim InActive As Boolean = False
            Dim LHS_ForceFactor As Double = 1
            Dim RHS_ForceFactor As Double = 1

            Try

                For i = 0 To LineLoads.Count - 1

                    If LineLoads(i).IsActive([j]) And LineLoads(i).IsOnWall = False Then

                        ' L restarts from the benchmark height for each load, because the cut-off
                        ' below may lower it.
                        If LineLoads(i).XPosition <= myStageA.XCoordinate() Then
                            L = z_Benchmark
                        Else
                            L = Z_BM_AtWall
                        End If

                        Dim mZdist = LineLoads(i).ZPositions([j]) - z
                        Dim mXdist = LineLoads(i).XPosition - x0

                        ' A direction other than -1 or 1 keeps every load with its signed offset.
                        Select Case ActiveLineLoadDir
                            Case -1    ' Include line loads only on the right side of the wall
                                ' A load exactly at x0 is excluded for both directions -1 and 1.
                                If LineLoads(i).XPosition <= x0 Then
                                    Continue For
                                End If
                            Case 1    ' Include line loads only on the left side of the wall
                                If LineLoads(i).XPosition >= x0 Then
                                    Continue For
                                Else
                                    ' For loads on the left the offset is made positive. Example:
                                    ' x0 = 5 and a load at 2 give mXdist = 3, not -3.
                                    mXdist = x0 - LineLoads(i).XPosition
                                End If
                        End Select

                        ' Surface loads keep Surface = 0; for buried loads it becomes the ground
                        ' level at the load's X minus the load's level.
                        Surface = 0

                        If Not LineLoads(i).IsSurface Then
                            Surface = SurfaceCalculations.Y_SurfaceGeneral([j], LineLoads(i).XPosition, designSection, MyProjectInfo) - designSection.LineLoads(i).ZPositions([j])
                        End If

                        Dim YSurfMod = LineLoads(i).IsSurface

                        ' The cut-off treats the load as not on the surface, and limits L to the
                        ' height of the load above the active wall bottom. Example: a load at 8, a
                        ' bottom at 2 and a benchmark of 10 give L = 6; a bottom at 7.5 gives 0.5,
                        ' which is raised to 1.
                        If LineLoads(i).CutOffAboveElevation = True Then

                            YSurfMod = False

                            L = Math.Min(L, LineLoads(i).ZPositions(j) - myStage.WallBottomActive)
                            L = Math.Max(L, 1)
                            ' Surface is also capped at the load's own level.
                            Surface = Math.Min(Surface, LineLoads(i).ZPositions(j))

                            ' A load with no horizontal part adds nothing at points above its
                            ' level; the next load is taken.
                            If LineLoads(i).PxLoads(j) = 0 Then
                                If z > LineLoads(i).ZPositions(j) Then
                                    Continue For
                                End If
                            End If

                        End If

                        ' InActive is False on every call from here; L, Surface and the load's
                        ' elasticity equation go to the SH_LineLoad overload along with the
                        ' offsets.
                        qIntensity = SH_LineLoad(LineLoads(i).PxLoads([j]), LineLoads(i).PzLoads([j]), Z_Levels, mZdist, mXdist, YSurfMod, Surface, L, InActive, LineLoads(i).ElasticityEquation, designSection.ProjectInfo)

                        SoilCodeDefaults.SetSoilCaseLoadFactors(LineLoads(i).Type, SoilCase, LHS_ForceFactor, RHS_ForceFactor, False, False)

                        ' Example: an intensity of 4, a factor of 1.35 and AppliedSurcahrge = 1
                        ' add 5.4; an AppliedSurcahrge of 0 removes every term.
                        X += qIntensity * LHS_ForceFactor * AppliedSurcahrge

                    End If
                Next i
            Catch ex As Exception

            End Try

            Return X

        End Function

        ''' <summary>
        ''' For each surcharge attached to wall WallNum and active in stage j, gets a load factor
        ''' from LoadFactor_StripSurcharge, finds the nodes at its two end levels, and adds the
        ''' linearly interpolated, factored intensity to SurchargeK and SurchargeL over that node
        ''' range; the text produced is appended to mystring and to the log.
        ''' </summary>
        Public Shared Sub Calculate_WallSurcharges(ByVal j As Integer, ByRef thisStage As WallAnalysis.WallSolver,
                                                     ByRef myStageA As StageListHelpers.StageSettings, ByVal WallNum As Integer, ByRef designSection As SummaryTableBuilder.DesignSection,
                                            ByRef myPhases As SoilCodeDefaults.SoilCodeSet, ByRef StageNum As Integer, ByRef mystring As String, ByRef phaseNum As Integer,
                                            ByRef Smoothed_STRIP As Boolean, ByRef CiriaSP_95_1993_ApplyHorizontalSurcharges As Double,
            ByRef ApprovalMode As Boolean, ByRef myReport As FormulaFormatting.FractionBuilder, ByRef ProgressWriter As FileUtilities.LogFile)

            '1) initialize variables

            If designSection.Surcharges.Count = 0 Then Exit Sub

            Dim m, t As Integer

            Dim F_Factor As Double = 1

            ' stageName is passed to LoadFactor_StripSurcharge and put in front of each log line.
            Dim stageName As String = ""

            For m = 0 To designSection.Surcharges.Count - 1

                ' The factor is reset for each surcharge, so one surcharge's factor never carries
                ' over to the next.
                F_Factor = 1

                If designSection.Surcharges(m).IsOnWall = True And designSection.Surcharges(m).IsActive(j) AndAlso designSection.Surcharges(m).WallIndex = WallNum Then

                    If ApprovalMode Then
                        ' In approval mode the report lists both ends (index 0 and 1) with their
                        ' positions, levels and stage intensities.
                        myReport.Add_SimpleText("")
                        myReport.Add_SimpleText("Surcharge No:" & m & " name:" & designSection.Surcharges(m).Name & " applied to wall:" & designSection.Walls(WallNum).MyWall.Name)
                        myReport.Add_SimpleEqual("H1,A", "", Math.Round(designSection.Surcharges(m).GetX(0), 3), designSection.ProjectInfo.pan)
                        myReport.Add_SimpleEqual("H1,A", "", Math.Round(designSection.Surcharges(m).GetX(1), 3), designSection.ProjectInfo.pan)
                        myReport.Add_SimpleEqual("Elev1,A", "", Math.Round(designSection.Surcharges(m).GetZ(0, j), 3), designSection.ProjectInfo.pan)
                        myReport.Add_SimpleEqual("Elev1,A", "", Math.Round(designSection.Surcharges(m).GetZ(1, j), 3), designSection.ProjectInfo.pan)
                        myReport.Add_SimpleEqual("Qa", "", Math.Round(designSection.Surcharges(m).GetStageX(0, j), 3), designSection.ProjectInfo.c & "t/m/mw")
                        myReport.Add_SimpleEqual("Qa", "", Math.Round(designSection.Surcharges(m).GetStageX(1, j), 3), designSection.ProjectInfo.pan & "kN/m/lm")
                    End If

                    Dim CurrentSurchargeEffects As String = ""

                    F_Factor = LoadFactor_StripSurcharge(j, designSection.Surcharges(m), m, designSection, myStageA, myPhases, StageNum, CurrentSurchargeEffects, phaseNum, Smoothed_STRIP, CiriaSP_95_1993_ApplyHorizontalSurcharges, stageName, ApprovalMode, myReport)

                    mystring += CurrentSurchargeEffects

                    ' A return of -1 is treated below as a level not found on the wall.
                    Dim I_SurchargeTop As Integer = WallDesign.Find_iAtEL(thisStage, designSection.Surcharges(m).GetZ(0, j))
                    Dim I_SurchargeBottom As Integer = WallDesign.Find_iAtEL(thisStage, designSection.Surcharges(m).GetZ(1, j))

                    If Not ProgressWriter Is Nothing Then

                        ProgressWriter.WriteMSG(stageName & CurrentSurchargeEffects)
                        ProgressWriter.WriteMSG(stageName & "F_Factor " & F_Factor)

                    End If

                    ' The factored intensities are written to the report even outside approval
                    ' mode whenever the factor changes them.
                    If F_Factor <> 1 Then

                        myReport.Add_SimpleEqual("Qa", "", Math.Round(designSection.Surcharges(m).GetStageX(0, j) * F_Factor, 3), designSection.ProjectInfo.c & "t/m/mw")
                        myReport.Add_SimpleEqual("Qa", "", Math.Round(designSection.Surcharges(m).GetStageX(1, j) * F_Factor, 3), designSection.ProjectInfo.pan & "kN/m/lm")

                    End If

                    ' Exit For leaves the surcharge loop, so every later surcharge is skipped as
                    ' well, not just this one.
                    If I_SurchargeTop = -1 Or I_SurchargeBottom = -1 Then

                        Exit For

                    Else

                        Dim i1, i2, it As Integer

                        ' Determine if EL(I1)>EL(12)
                        If designSection.Surcharges(m).GetZ(0, j) >= designSection.Surcharges(m).GetZ(1, j) Then  'EL(I1)>EL(12)
                            ' i1 always names the higher end and i2 the lower end, whichever order
                            ' the surcharge stores them in.
                            i1 = 0
                            i2 = 1
                        Else
                            i1 = 1
                            i2 = 0
                        End If
                        '
                        ' NOW FIND IF THERE IS AN EXCAVATION ELEVATION WITHIN THE LAYER RANGE
                        '
                        If I_SurchargeTop = I_SurchargeBottom Then I_SurchargeBottom = I_SurchargeTop + 1
                        ' After the swap, I_SurchargeTop is the smaller index, which the range
                        ' loop needs to run at all.
                        If I_SurchargeTop > I_SurchargeBottom Then
                            it = I_SurchargeTop
                            I_SurchargeTop = I_SurchargeBottom
                            I_SurchargeBottom = it
                        End If

                        Dim Q1 As Double
                        ' Q1 is the change in intensity per unit of level. Example: 10 at the top
                        ' (EL 5) and 20 at the bottom (EL 3) give Q1 = 10/2 = 5, so a node at EL 4
                        ' receives 15.
                        Q1 = (designSection.Surcharges(m).GetStageX(i2, j) - designSection.Surcharges(m).GetStageX(i1, j)) / (thisStage.RES.EL(I_SurchargeTop) - thisStage.RES.EL(I_SurchargeBottom))

                        If Not ProgressWriter Is Nothing Then ProgressWriter.WriteMSG(stageName & "I_SurchargeTop " & I_SurchargeTop & " I_SurchargeBottom " & I_SurchargeBottom & " Q1 " & Q1 & "")

                        ' The range includes both end nodes, and SurchargeK and SurchargeL receive
                        ' identical values.
                        For t = I_SurchargeTop To I_SurchargeBottom
                            thisStage.SurchargeK(t, j) += F_Factor * (designSection.Surcharges(m).GetStageX(i1, j) + Q1 * (thisStage.RES.EL(I_SurchargeTop) - thisStage.RES.EL(t)))
                            thisStage.SurchargeL(t, j) += F_Factor * (designSection.Surcharges(m).GetStageX(i1, j) + Q1 * (thisStage.RES.EL(I_SurchargeTop) - thisStage.RES.EL(t)))
                        Next t

                        ' Removing the end values makes the top node net zero in SurchargeK and
                        ' the bottom node net zero in SurchargeL. With the example, 10 - 10 = 0
                        ' and 20 - 20 = 0.
                        thisStage.SurchargeK(I_SurchargeTop, j) -= designSection.Surcharges(m).GetStageX(i1, j) * F_Factor
                        thisStage.SurchargeL(I_SurchargeBottom, j) -= designSection.Surcharges(m).GetStageX(i2, j) * F_Factor

                    End If

                End If

            Next m

        End Sub

        ''' <summary>
        ''' Sets which walls each surcharge applies to. With no walls, every surcharge gets index 0;
        ''' otherwise each surcharge not on a wall gets the walls found at both of its end X
        ''' positions, but only when the two lists match.
        ''' </summary>
        Public Shared Sub Surcharge_WallIndexes(ByRef SurchargesList As List(Of SurchargeCalculations.Surcharge),
                                                 ByRef designSection As SummaryTableBuilder.DesignSection, ByVal OverWriteExisting As Boolean)

            If SurchargesList.Count = 0 Then Exit Sub

            Dim i As Integer
            Dim c As Integer

            Dim NumOfWalls As Integer = designSection.GetNumberOfWalls()

            Try
                c = SurchargesList.Count - 1

                If NumOfWalls = 0 Then
                    For i = 0 To c
                        SurchargesList.Item(i).WallIndex = 0

                        ' ActiveIndices is replaced, not extended, so earlier entries are lost.
                        SurchargesList.Item(i).ActiveIndices = New List(Of Integer)
                        SurchargesList.Item(i).ActiveIndices.Add(0)

                    Next i
                ElseIf NumOfWalls > 0 Then
                    For i = 0 To c
                        If SurchargesList.Item(i).IsOnWall = False Then

                            ' The list is cleared before matching, so a surcharge whose ends see
                            ' different walls keeps an empty list and its old WallIndex.
                            SurchargesList.Item(i).ActiveIndices = New List(Of Integer)

                            Dim zeroWalls As List(Of Integer) = designSection.ListOfWallsAtX(SurchargesList.Item(i).GetX(0), 0)
                            Dim oneWalls As List(Of Integer) = designSection.ListOfWallsAtX(SurchargesList.Item(i).GetX(1), 0)

                            Dim isSame As Boolean = True

                            ' The lists must have the same non-zero count; an end that touches no
                            ' wall leaves the surcharge unassigned.
                            If zeroWalls.Count = oneWalls.Count And zeroWalls.Count > 0 Then

                                Dim t As Integer
                                ' The comparison is by position, so the same walls in a different
                                ' order count as different.
                                For t = 0 To zeroWalls.Count - 1
                                    If zeroWalls(t) <> oneWalls(t) Then
                                        isSame = False
                                    End If
                                Next t
                            Else
                                isSame = False
                            End If

                            If isSame Then

                                SurchargesList.Item(i).ActiveIndices.AddRange(zeroWalls)

                                If designSection.GetNumberOfWalls() = 1 Then
                                    ' With a single wall, two matching entries set WallIndex to
                                    ' -1; otherwise the first matched wall is used.
                                    If SurchargesList.Item(i).ActiveIndices.Count = 2 Then
                                        SurchargesList.Item(i).WallIndex = -1
                                    Else
                                        SurchargesList.Item(i).WallIndex = SurchargesList.Item(i).ActiveIndices(0)
                                    End If
                                End If

                            End If

                        End If
                    Next i
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Assigns each line load to a side. With no walls every load gets 0; with one wall and
        ''' OverWriteExisting set, loads not on a wall are placed by their X relative to the faces
        ''' of Walls(0) and Walls(1); any other case changes nothing.
        ''' </summary>
        Public Shared Sub LineLoad_WallIndexes(ByRef LineLoadsList As List(Of LineLoads.LineLoad),
        ByRef designSection As SummaryTableBuilder.DesignSection, ByVal OverWriteExisting As Boolean)

            If LineLoadsList.Count = 0 Then Exit Sub

            Dim i As Integer

            Dim NumOfWalls As Integer = designSection.GetNumberOfWalls()

            Try
                Dim c As Integer = LineLoadsList.Count - 1

                If NumOfWalls = 0 Then
                    For i = 0 To c
                        LineLoadsList.Item(i).WallIndex = 0
                    Next i
                ElseIf NumOfWalls = 1 And OverWriteExisting Then
                    For i = 0 To c
                        If LineLoadsList.Item(i).IsOnWall = False Then
                            ' A load at or left of the first wall's X gets 0, one between the
                            ' first wall's right face and Walls(1).X gets -1, and one at or beyond
                            ' the right face of Walls(1) gets 1.
                            If LineLoadsList.Item(i).XPosition <= designSection.Walls(0).MyWall.X Then
                                LineLoadsList.Item(i).WallIndex = 0
                            ElseIf LineLoadsList.Item(i).XPosition > designSection.Walls(0).MyWall.X + designSection.Walls(0).MyWall.WallWidth() And LineLoadsList.Item(i).XPosition <= designSection.Walls(1).MyWall.X = True Then
                                LineLoadsList.Item(i).WallIndex = -1
                            ElseIf LineLoadsList.Item(i).XPosition >= designSection.Walls(1).MyWall.X + designSection.Walls(1).MyWall.WallWidth() _
                                And LineLoadsList.Item(i).XPosition >= designSection.Walls(1).MyWall.X + designSection.Walls(1).MyWall.WallWidth() = True Then
                                LineLoadsList.Item(i).WallIndex = 1
                            End If
                        End If
                    Next i
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the strip-surcharge method: stageNum 5 uses the CIRIA routine and returns;
        ''' otherwise the vertical-stress-and-Ka routes run unless UseOnlyLateralEarthPressure
        ''' selects the elastic-then-Ka route. The choice uses stageNum, while myStageNum is what
        ''' the routines receive.
        ''' </summary>
        Public Shared Sub StripSurcharges_ApplyFromVerticalStressAndKa(ByRef Surcharge As SurchargeCalculations.Surcharge,
             ByRef thisStage As WallAnalysis.WallSolver,
             ByRef myStageA As StageListHelpers.StageSettings,
             ByRef designSection As SummaryTableBuilder.DesignSection,
             ByRef myStageNum As Integer,
             ByVal q As Double,
             ByRef upperLimitOfSurcharge As Double,
            ByRef Smoothed_STRIP As Boolean,
            ByRef ToeXA As Double,
            ByRef DesignPhases As SoilCodeDefaults.SoilCodeSet,
            ByRef UseOnlyLateralEarthPressure As Boolean,
            ByRef SoilLayers As List(Of EarthPressure.SoilLayer2),
            ByRef myResults As BoringHelpers.Boring,
            ByRef stageNum As Integer, ByRef MyProjectInfo As CountryLookup.ProjectModel)

            If stageNum = 5 Then
                StripSurcharge_CiriaSP95_1993_MEthod(myStageNum, thisStage, designSection, myStageA, Surcharge,
                                                     DesignPhases, SoilLayers, upperLimitOfSurcharge, MyProjectInfo)
                Exit Sub
            End If

            If UseOnlyLateralEarthPressure = False Then

                If Smoothed_STRIP Then

                    StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(Surcharge, thisStage, myStageA, designSection, myStageNum, q, upperLimitOfSurcharge)

                Else

                    ' ShortTerm stays False except for stageNum 7, which makes the one-direction
                    ' route clear nodes from the excavation down.
                    Dim ShortTerm As Boolean
                    If stageNum = 7 Then
                        ShortTerm = True
                    End If

                    StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(Surcharge, thisStage, myStageA, designSection, myStageNum, q, upperLimitOfSurcharge,
                                                                            ToeXA, DesignPhases, ShortTerm, MyProjectInfo)

                End If
            Else

                StripSurcharge_ElasticToVerticalThenKa(Surcharge, myStageNum, thisStage, myStageA, upperLimitOfSurcharge,
                                                           designSection, myResults, SoilLayers, DesignPhases, MyProjectInfo)

            End If

        End Sub

        ''' <summary>
        ''' Finds the vertical stress of the strip along the wall nodes between the first and last
        ''' left-surface X, then trims the loaded band differently in two copies of the levels
        ''' before turning vertical stress into lateral load.
        ''' </summary>
        Public Shared Sub StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(ByRef Surcharge As SurchargeCalculations.Surcharge,
                                                                             ByRef myStage As WallAnalysis.WallSolver,
         ByRef myStageA As StageListHelpers.StageSettings,
         ByRef designSection As SummaryTableBuilder.DesignSection,
          ByRef myStageNum As Integer,
          ByVal q As Double,
          ByRef upperLimitOfSurcharge As Double)

            ' Every array is sized to the node level array, so indices match the solver's nodes.
            Dim ub = myStage.RES.EL.GetUpperBound(0)

            Dim ElevsOnWall(ub) As Double
            Dim Vert_S(ub) As Double
            Dim ElevsOnWall_Revised(ub) As Double
            Dim Vert_S_Revised(ub) As Double

            Dim x As Double = myStageA.LeftSurface(0).X
            Dim x1 As Double = myStageA.LeftSurface(myStageA.LeftSurface.GetUpperBound(0)).X

            ' load factors
            Dim L As Double
            L = LF_Permanent - q
            L = L * Surcharge_CoefOfdynamicIncrMaker

            ' This call fills ElevsOnWall and Vert_S; a level of 0 marks a node outside the loaded
            ' band.
            StripSurcharge_ApplyToVerticalStress(Surcharge, myStage, myStageA, designSection, myStageNum, x, x1, ElevsOnWall, Vert_S, L, upperLimitOfSurcharge)

            ' Copies are taken so that the start and the end of the band can be trimmed in
            ' separate arrays.
            GeometryHelpers.Array_Copy(ElevsOnWall, ElevsOnWall_Revised)
            GeometryHelpers.Array_Copy(Vert_S, Vert_S_Revised)

            Dim i As Integer

            For i = 1 To ub

                ' Zeroes, in the revised copy only, the first node where the band starts after a
                ' zero. Example: [0,0,5,4,3,0] becomes [0,0,0,4,3,0].
                If ElevsOnWall(i) <> 0 And ElevsOnWall(i - 1) = 0 Then

                    ElevsOnWall_Revised(i) = 0

                    Exit For

                End If

            Next i

            For i = ub To 1 Step -1

                ' Scanning upward from the last node, zeroes in the original array the last loaded
                ' node before the trailing zeros: the same example becomes [0,0,5,4,0,0].
                If ElevsOnWall(i) = 0 And ElevsOnWall(i - 1) <> 0 Then

                    ElevsOnWall(i - 1) = 0

                    Exit For
                End If

            Next i

            ' Both trimmed level arrays and both stress arrays are passed together.
            SurchargeApplyLateralFromVertical(myStage, myStageNum, myStageA, ElevsOnWall_Revised, ElevsOnWall, Vert_S_Revised, Vert_S)

        End Sub

        ''' <summary>
        ''' Builds the strip's vertical stress and the active and passive strip pressures along the
        ''' wall from one side, clears them below the excavation for short-term stages, and hands
        ''' them to Surcharge_ApplySVE_toQ over the full node range.
        ''' </summary>
        Public Shared Sub StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(ByRef Surcharge As SurchargeCalculations.Surcharge,
         ByRef thisStage As WallAnalysis.WallSolver,
         ByRef myStageA As StageListHelpers.StageSettings,
         ByRef designSection As SummaryTableBuilder.DesignSection,
         ByRef myStageNum As Integer,
         ByVal q As Double,
         ByRef upperLimitOfSurcharge As Double,
         ByRef ToeElXA As Double,
          ByRef myDesignPhases As SoilCodeDefaults.SoilCodeSet,
          ByVal ShortTerm As Boolean,
        ByRef MyProjectInfo As CountryLookup.ProjectModel)

            Dim ub = thisStage.RES.EL.GetUpperBound(0)

            Dim ElevsOnWall(ub) As Double
            Dim Strip_S_A(ub) As Double
            Dim Strip_S_P(ub) As Double
            Dim Vert_S(ub) As Double

            Dim x As Double = myStageA.LeftSurface(0).X
            Dim x1 As Double = myStageA.LeftSurface(myStageA.LeftSurface.GetUpperBound(0)).X

            ' load factors
            Dim L As Double
            L = LF_Permanent - q
            L = L * Surcharge_CoefOfdynamicIncrMaker

            ' The benchmark is read from the solver's result x value.
            Dim z_Benchmark As Double = thisStage.RES.x

            StripSurcharge_ApplyToVerticalOneDirection(Surcharge, myStageNum, z_Benchmark, myStageA, designSection, x, x1, L,
                          thisStage.RES.EL, ElevsOnWall, Strip_S_A, Strip_S_P, Vert_S, upperLimitOfSurcharge, ToeElXA, myDesignPhases, MyProjectInfo)

            Dim e, j As Integer

            If ShortTerm Then

                ' A negative index means no excavation node was found, and the arrays are left
                ' unchanged.
                e = Find_iExc(thisStage, myStageA)
                If e >= 0 Then
                    ' The clearing runs from the excavation node up to NodeCount() inclusive.
                    For j = e To thisStage.NodeCount()
                        ElevsOnWall(j) = 0
                        Strip_S_A(j) = 0
                        Strip_S_P(j) = 0
                        Vert_S(j) = 0
                    Next j
                End If

            End If

            Surcharge_ApplySVE_toQ(thisStage, myStageNum, myStageA, Strip_S_A, ElevsOnWall, Vert_S, Strip_S_P, 0, ub)

        End Sub

        ''' <summary>
        ''' Multiplies an active earth pressure coefficient by sv for soil entry i. RET keeps its
        ''' default 0 unless the entry is active and the test on sv is met.
        ''' </summary>
        Public Shared Function SurchargeOnSpringFromKaSV(ByRef myThisProjectInfo As SoilMath.SoilData2, ByRef i As Integer, ByRef sv As Double, ByRef myWall As StageListHelpers.StageSettings) As Double

            Dim K_A As Double
            Dim RET As Double

            If myThisProjectInfo.IsActive(i) And sv = 0 Then

                Dim delta As Double = myWall.Return_ActiveWallFrictionDeltaRAD(myThisProjectInfo.VoidRatio(i))

                ' A zero wall friction angle selects Rankine; otherwise Coulomb is used with a
                ' back angle of π/2 radians and the friction angle delta, with VoidRatio(i) as the
                ' first argument in both.
                If delta <> 0 Then
                    K_A = EarthPressure.Coulomb_Ka(myThisProjectInfo.VoidRatio(i), Math.PI / 2, 0, delta, False, False)
                Else
                    K_A = EarthPressure.Rankine_Ka(myThisProjectInfo.VoidRatio(i), False)
                End If

                RET = K_A * sv

            End If

            Return RET

        End Function

    End Class

End Module
