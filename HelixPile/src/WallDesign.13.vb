Partial Module WallDesign
    Private ReadOnly Ν As String = HiddenNames.Ν, Μ As String = HiddenNames.Μ

    ''' <summary>
    ''' Places nSegs interior circles of diameter x2 along a line of length D at multiples of skip =
    ''' D / (nSegs + 1), with a circle of diameter x1 centred at each end, 0 and D. Each interior
    ''' circle is intersected with each end circle, and the meeting points are sorted, cleared of
    ''' near-duplicates and summarised. For D = 10, nSegs = 1 and x1 = x2 = 12, one circle sits at 5
    ''' and gives points at 2.5 and 7.5, each with a chord of about 10.91. Two points are fewer than
    ''' three, so that result is invalid.
    ''' </summary>
    Public Function CalculateIntersectionSpanDistance(D As Double, x1 As Double, x2 As Double, nSegs As Integer) As IntersectionSpanResult
        Dim skip As Double, Retval As New IntersectionSpanResult
        Retval.Width = D
        Retval.Count = nSegs
        ' With nSegs = 0 neither loop runs, the lists stay empty and IsValid comes out False.
        skip = D / (nSegs + 1)
        Dim L1 As Double = x1 / 2
        Dim L2 As Double = x2 / 2

        ' Lists to store X and Y coordinates symmetrically
        Dim X_values As New List(Of Double)()
        Dim Y_values As New List(Of Double)()

        ' Sweep along the horizontal axis from 0 to D
        For i As Integer = 1 To nSegs
            Dim currentX As Double = i * skip

            ' The first pass pairs each interior circle with the end circle at 0. Centres at least
            ' L1 + L2 apart cannot meet and are skipped here, while the case of one circle inside
            ' the other is rejected inside CalculateIntersectionPoint.
            If currentX < L1 + L2 Then
                Dim yInt As Double
                Dim xInt As Double = CalculateIntersectionPoint(0, currentX, L1, L2, yInt)
                ' A return of -1 means no intersection, and any other negative x is dropped by the
                ' same test.
                If xInt >= 0 Then
                    X_values.Add(xInt)
                    Y_values.Add(yInt)
                End If
            End If
        Next

        'mirror
        For i As Integer = 1 To nSegs
            Dim currentX As Double = i * skip

            ' The mirror pass repeats the test against the end circle at D, using D - currentX as
            ' the centre distance, and discards an x outside 0 to D.
            If (Math.Abs(D - currentX) < L1 + L2) Then
                Dim yInt As Double
                Dim xInt As Double = CalculateIntersectionPoint(D, currentX, L1, L2, yInt)
                If (xInt >= 0) And (xInt <= D) Then
                    X_values.Add(xInt)
                    Y_values.Add(yInt)
                End If
            End If
        Next

        ' X and Y are zipped into tuples so that sorting by X keeps each chord with its own
        ' position.
        Dim mpair As New List(Of Tuple(Of Double, Double))
        For i As Integer = 0 To X_values.Count - 1
            mpair.Add(New Tuple(Of Double, Double)(X_values(i), Y_values(i)))
        Next

        mpair.Sort(Function(x, y) x.Item1.CompareTo(y.Item1))

        Dim mindist As Double = 0.0001
        Dim filteredXValues As New List(Of Double)()
        Dim filteredYValues As New List(Of Double)()

        ' Iterate through X_values and add to filtered list if difference with previous is at least 0.0001
        For i As Integer = 0 To mpair.Count - 1
            ' Each point is compared with the previous sorted point, not the previous kept one. A
            ' chain of points each within 0.0001 of its neighbour therefore keeps only its first
            ' member, and duplicates from the two passes collapse to one.
            If i = 0 OrElse Math.Abs(mpair(i).Item1 - mpair(i - 1).Item1) > mindist Then
                filteredXValues.Add(mpair(i).Item1)
                filteredYValues.Add(mpair(i).Item2)
            End If
        Next

        Retval.Values = filteredXValues.ToArray
        Retval.Weights = filteredYValues.ToArray

        ' StartIndex is set to the number of distinct points that were kept.
        Retval.StartIndex = filteredXValues.Count
        ' At least three points are needed for a result. Length and Offset are then the smallest
        ' and largest x, Spacing is the distance between them, Weight is the mean chord and Limit
        ' the largest chord. For points at 2.0, 4.5 and 8.0, Spacing is 6.0.
        If filteredXValues.Count >= 3 Then
            Retval.IsValid = True
            Retval.Length = filteredXValues(0)
            Retval.Offset = filteredXValues(filteredXValues.Count - 1)
            Retval.Spacing = filteredXValues(filteredXValues.Count - 1) - filteredXValues(0)
            Retval.Weight = GeometryHelpers.List_FindAverage(filteredYValues)
            Retval.Limit = GeometryHelpers.List_FindMAX(filteredYValues)
        Else
            ' With fewer than three points, Spacing, Weight and Limit are zeroed, but Values and
            ' Weights still hold any points that were found.
            Retval.IsValid = False
            Retval.Spacing = 0
            Retval.Weight = 0
            Retval.Limit = 0
        End If
        Return Retval
    End Function
    ''' <summary>
    ''' Returns the x of the radical line of two circles centred on the x axis and passes back the
    ''' full length of their common chord through ret_y. For centres 0 and 5 with radii 6 and 6: aa
    ''' = (36 - 36 + 25) / 10 = 2.5, t_y = 6 - 2.5 = 3.5, t = acos(2.5 / 6), ret_y = 2 * 6 * sin t ≈
    ''' 10.91, and x = 0 + 2.5.
    ''' </summary>
    Private Function CalculateIntersectionPoint(center1 As Double, center2 As Double, r1 As Double, r2 As Double, ByRef ret_y As Double) As Double
        ' Calculate the distance between the centers of the two circles
        Dim distance As Double = Math.Abs(center2 - center1)
        ' ret_y is cleared first, so the early return leaves it at 0.
        ret_y = 0
        ' Check for non-overlapping or one circle completely contained within another
        If distance >= r1 + r2 OrElse distance <= Math.Abs(r1 - r2) Then
            ' Both bounds are inclusive, so circles that merely touch, or where one lies inside
            ' the other, also return -1.
            Return -1 ' No intersection
        End If

        ' Calculate the distance from the center of the first circle to the radical line
        Dim aa As Double = (r1 * r1 - r2 * r2 + distance * distance) / (2 * distance)
        ' aa is the signed distance from center1 to the radical line and is negative when r2²
        ' exceeds r1² plus the squared distance. t_y is r2 minus the distance from center2 to that
        ' line, so (r2 - t_y) / r2 is the cosine of the half-angle at center2. Math.Abs covers the
        ' case where the line lies beyond center2.
        Dim t_y As Double = r2 - (distance - aa)

        ' Calculate the y-coordinate of the intersection point
        If t_y > 0 Then
            Dim t As Double = Math.Acos(Math.Abs((r2 - t_y) / r2))
            ret_y = 2 * r2 * Math.Sin(t)
        End If

        ' Calculate the x-coordinates of the intersection points
        Dim x As Double
        ' aa is measured from center1 toward center2. It is added when center2 lies to the right
        ' and subtracted when it lies to the left, which is the mirror pass from D.
        If center1 < center2 Then
            x = center1 + aa
        Else
            x = center1 - aa
        End If

        Return x ' Return the x-coordinate of the intersection point
    End Function
    ''' <summary>
    ''' Returns only the span between the outermost points, which is 0 when fewer than three
    ''' distinct points are found.
    ''' </summary>
    Public Function GetIntersectionSpanDistance(D As Double, x1 As Double, x2 As Double, nSegs As Integer) As Double
        Dim RetVal As IntersectionSpanResult = CalculateIntersectionSpanDistance(D, x1, x2, nSegs)
        Return RetVal.Spacing
    End Function

    ''' <summary>
    ''' Finds the critical moment positions, works out the unsupported lengths there and redesigns
    ''' the section according to the wall type. It then recomputes the wall capacities for every
    ''' stage with the new section. The Boolean result comes from the chosen redesign routine; it
    ''' stays False on the UseRT_Wall path and for any wall type not listed in the Select.
    ''' </summary>
    Public Function Redesign_Wall_WithSupports(ByRef SUB_SOILDATA As WallAnalysis.RetainingWall, ByRef SUB_bh As List(Of StageListHelpers.StageSettings), ByRef SwSupports As List(Of SoilReinforcement.Support), ByRef SupportedWallType As RedesignHelpers.RedesignSettings, RSSW As ProjectInfoHelper.ProjectInfo2, Ysup As Integer, ByRef name_of_SUP As SummaryTableBuilder.DesignSection,
                                               ByRef Jmin As Integer, ByRef WorkingRes As WallAnalysis.WallSolver, ByRef ThisWall As Wall, ByRef ThisWall_Concrete_Reinforcement As CountryLookup.ProjectModel, Optional CutOffIndex As Integer = -1) As Boolean

        Redesign_Wall_WithSupports = False

        Dim Mstar_crit, M_crit As Double
        Dim Jcrit_M, Jcrit_Mstar, Icrit_M, Icrit_Mstar As Integer
        Dim Luat, LuatStar, P_crit, Pstar_crit, Lu_Base As Double

        Redesign_Wall_DetCritical(WorkingRes, SUB_bh, Mstar_crit, M_crit, Pstar_crit, P_crit, Luat, LuatStar, Jcrit_M, Jcrit_Mstar, Icrit_M, Icrit_Mstar)

        ' Without a support list, the length depends only on the stage bottom. With supports, the
        ' elevations of active supports on wall Ysup bracket the node.
        If SwSupports Is Nothing Then
            Luat = Lu_Wall_At_I_noSupports(Icrit_M, WorkingRes, SUB_bh, WorkingRes.RES.ElementLengths(Jcrit_M), Lu_Base, True)
            LuatStar = Lu_Wall_At_I_noSupports(Icrit_Mstar, WorkingRes, SUB_bh, WorkingRes.RES.ElementLengths(Jcrit_Mstar), Lu_Base, True)
        Else
            Luat = Lu_Wall_At_I_wSupports(Icrit_M, WorkingRes, SwSupports, SUB_bh, WorkingRes.RES.ElementLengths(Jcrit_M), Lu_Base, Ysup, True)
            LuatStar = Lu_Wall_At_I_wSupports(Icrit_Mstar, WorkingRes, SwSupports, SUB_bh, WorkingRes.RES.ElementLengths(Jcrit_Mstar), Lu_Base, Ysup, True)
        End If

        ' The UseRT_Wall route optimises reinforcement through WallStressCalculator and never
        ' assigns the return value.
        If SUB_SOILDATA.UseRT_Wall = True Then
            WallStressCalculator.OptimizeReinforcementBasedOnPoint(WorkingRes, name_of_SUP, name_of_SUP.Walls(Ysup).TieRods, ThisWall, Jcrit_M, Icrit_M, Jcrit_Mstar, Icrit_Mstar, SupportedWallType, ThisWall_Concrete_Reinforcement, ThisWall_Concrete_Reinforcement.WallDataItems(name_of_SUP.Walls(Ysup).MyWall.MyRT_WallIndex))
        Else
            Select Case ThisWall.WallType
                Case WallTypes.Soldier_Pile
                    ' Soldier, secant and tangent piles share the same order of choice. No
                    ' reinforcement comes first, then the reinforced routine unless plain concrete
                    ' is set, then the plain-concrete routine.
                    If ThisWall.UseReinforcement = False Then
                        Redesign_Wall_WithSupports = Redesign_SoldierPileWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW.UnitSystem, RSSW, name_of_SUP.SizeStandard, WorkingRes, ThisWall_Concrete_Reinforcement, name_of_SUP.Soils, name_of_SUP, Jmin)
                    ElseIf ThisWall.UsePlainConcrete = False Then
                        Redesign_Wall_WithSupports = Redesign_ReinforcedPileWall(ThisWall, SUB_bh, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW, WorkingRes, ThisWall_Concrete_Reinforcement)
                    Else
                        Redesign_Wall_WithSupports = Redesign_PlainConcreteWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, SUB_bh, RSSW.UnitSystem, RSSW, WorkingRes)
                    End If
                Case WallTypes.Sheet_Pile
                    Redesign_Wall_WithSupports = Redesign_Wall_SheetPile(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW.UnitSystem, name_of_SUP, Ysup, WorkingRes, Jmin, CutOffIndex)
                Case WallTypes.Secant_Pile
                    ' Secant and tangent piles share Redesign_SecantPileWall. Contiguous piles
                    ' always take that route with a different size-list argument, whatever their
                    ' reinforcement flags.
                    If ThisWall.UseReinforcement = False Then
                        Redesign_Wall_WithSupports = Redesign_SecantPileWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW.UnitSystem, RSSW, name_of_SUP.SizeStandard, WorkingRes, ThisWall_Concrete_Reinforcement,
                                                                             name_of_SUP.Soils.ReturnPrefferedWallSizeArray(4, False, RSSW), name_of_SUP, Jmin)
                    ElseIf ThisWall.UsePlainConcrete = False Then
                        Redesign_Wall_WithSupports = Redesign_ReinforcedPileWall(ThisWall, SUB_bh, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW, WorkingRes, ThisWall_Concrete_Reinforcement)
                    Else
                        Redesign_Wall_WithSupports = Redesign_PlainConcreteWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, SUB_bh, RSSW.UnitSystem, RSSW, WorkingRes)
                    End If
                Case WallTypes.Tangent_Pile
                    If ThisWall.UseReinforcement = False Then
                        Redesign_Wall_WithSupports = Redesign_SecantPileWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW.UnitSystem, RSSW, name_of_SUP.SizeStandard, WorkingRes, ThisWall_Concrete_Reinforcement,
                                                                             name_of_SUP.Soils.ReturnPrefferedWallSizeArray(4, False, RSSW), name_of_SUP, Jmin)
                    ElseIf ThisWall.UsePlainConcrete = False Then
                        Redesign_Wall_WithSupports = Redesign_ReinforcedPileWall(ThisWall, SUB_bh, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW, WorkingRes, ThisWall_Concrete_Reinforcement)
                    Else
                        Redesign_Wall_WithSupports = Redesign_PlainConcreteWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, SUB_bh, RSSW.UnitSystem, RSSW, WorkingRes)
                    End If
                Case WallTypes.Diaphragm_Wall
                    Redesign_Wall_WithSupports = Redesign_DiaphragmWall(ThisWall, SUB_bh, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW, WorkingRes, ThisWall_Concrete_Reinforcement)
                Case WallTypes.Contiguous_Pile
                    Redesign_Wall_WithSupports = Redesign_SecantPileWall(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.MySteelCode, SupportedWallType, RSSW.UnitSystem, RSSW, name_of_SUP.SizeStandard,
                                                                         WorkingRes, ThisWall_Concrete_Reinforcement, name_of_SUP.Soils.ReturnPrefferedWallSizeArray(16, False, RSSW), name_of_SUP, Jmin)
                Case WallTypes.Timber_Sheet_Pile
                    Redesign_Wall_WithSupports = Redesign_Wall_TimberSheetPile(ThisWall, Icrit_M, Jcrit_M, Icrit_Mstar, Jcrit_Mstar, Luat, LuatStar, name_of_SUP.ConcCodeUlt, SupportedWallType, RSSW.UnitSystem, name_of_SUP, Ysup, WorkingRes, True, ThisWall_Concrete_Reinforcement)
            End Select
        End If

        ' X holds one pressure per node, 0 to Nd, for the current stage, and the same array is
        ' reused across stages.
        Dim X(SUB_SOILDATA.Nd) As Double, oNcritical As New SoilCodeDefaults.SoilCodeSet, Min_FS As Double = 1, Is_WallFS_Used As Boolean, oWallInfo As PlateSupportData
        For IG = 0 To SUB_bh.Count - 1
            ' The factor is reset to 1 for each stage so that one stage's wall factor never
            ' carries into the next.
            Is_WallFS_Used = False
            Min_FS = 1
            If SUB_bh(IG).UseWallFS = True Then
                Is_WallFS_Used = True
                Min_FS = SUB_bh(IG).FS_STR_Wall
            End If

            ' Return_TempUserCode fills oNcritical for stage IG and Jmin. If its first case uses a
            ' wall factor, that value replaces the stage's own.
            name_of_SUP.Return_TempUserCode(IG, Jmin, oNcritical)

            If oNcritical.Cases(0).UseWallFS = True Then
                Is_WallFS_Used = True
                Min_FS = oNcritical.Cases(0).F_Wall
            End If

            For ICW = 0 To SUB_SOILDATA.Nd
                X(ICW) = WorkingRes.RES.Pressure(ICW, IG)
            Next ICW
            oWallInfo = New PlateSupportData()
            oWallInfo.SetFromWallType(WorkingRes.RES, name_of_SUP.Supports2, Ysup, IG, SUB_bh(IG), ThisWall)
            ' Capacities are recalculated with ThisWall after the redesign, using support data
            ' built for this stage.
            Update_WallCapacity_M(WorkingRes.RES, X, IG, RSSW, name_of_SUP.Walls(Ysup).MyWall, SUB_bh(IG), name_of_SUP, ThisWall_Concrete_Reinforcement.Concrete, ThisWall_Concrete_Reinforcement.RebarSteel, Is_WallFS_Used, Min_FS, ThisWall, True, ThisWall_Concrete_Reinforcement, oWallInfo, Ysup)
        Next IG
    End Function

    ''' <summary>
    ''' Runs a redesign on copies of the solver results and the main wall, and copies the redesigned
    ''' section into mWall only when the redesign reports success. With InclPTopDefultFos set, each
    ''' stage's moments in the copy are first replaced by that stage's strut extremes, and a failed
    ''' strut stops the process with a message. Returns True only when Redesign_Wall_WithSupports
    ''' returned True.
    ''' </summary>
    Public Function DET_ReqWall(ByRef SUB_DATA1 As WallAnalysis.WallSolver, ByRef SUB_bh As List(Of StageListHelpers.StageSettings), ByRef mWall As Wall, ByRef SwSupports As List(Of SoilReinforcement.Support), ByRef SupportedWallType As RedesignHelpers.RedesignSettings, ByRef RSSW As ProjectInfoHelper.ProjectInfo2, InclPTopDefultFos As Boolean, ByRef name_of_SUP As SummaryTableBuilder.DesignSection,
                                ByRef Jmin As Integer, ByRef CopyIndex As Integer, ByRef MainWall As Wall, ByRef Gamma_M_Wall_Defined As WallAnalysis.RetainingWall, ByRef icounter1 As FileUtilities.LogFile, ByRef SupportedWallTypeConcrete As CountryLookup.ProjectModel) As Boolean

        Dim SUB_DATA As New WallAnalysis.WallSolver, cWall As New Wall, oldRSSW As New ProjectInfoHelper.ProjectInfo2, sGTXT As String,
        newCr As Boolean = False
        Dim k As String = HiddenNames.k

        oldRSSW = RSSW

        Try
            Try
                ' The copies are made first, so the moment overwrite below changes SUB_DATA and
                ' cWall rather than SUB_DATA1 or MainWall.
                CopyWall(SUB_DATA1, SUB_DATA, SUB_bh.Count - 1, True, True, True, False, False, name_of_SUP, False, -1, True, True, False, CopyIndex, True, False, False)
                CopyWallSection(MainWall, cWall, True, False, False)

                If InclPTopDefultFos = True Then
                    For ISU = 0 To SUB_bh.Count - 1

                        ' A failed strut in any stage shows a message unless SuppressMessages is
                        ' set and writes it to the log when one is given. It then exits with the
                        ' default False; stages handled before it were overwritten only in the
                        ' copy.
                        If SUB_bh(ISU).StrutData.Failed = True Then
                            sGTXT = Ζ & Α & Ρ & Ν & Ι & Ν & Γ & Ζ
                            sGTXT = sGTXT & Ζ & γ & ο & υ & λ & σ & Ω & Ρ & Ε & ω & Ρ & Ο & σ & Τ & Ρ & Ι & Ε & φ & ν & Ε & Ι & γ & Μ & Ε & Ν & Γ & Ζ
                            If SuppressMessages = False Then MsgBox(sGTXT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & Ρ & Ε & ω & Ρ & Ο & σ & Τ & Ρ & Ι & Ε & φ & Γ & Ι & Ν & Α & Ρ & Ι & Σ & Μ & Α)

                            If icounter1 IsNot Nothing Then icounter1.WriteMSG(_REMARK & sGTXT)

                            Exit Function
                        End If

                        'Redfine Wall Moments
                        For ICW = 0 To SUB_DATA.RES.Moment.GetUpperBound(0)
                            ' Every node's moment in this stage becomes a negated strut extreme:
                            ' -Mmax where the moment was zero or positive, and -Mmin where it was
                            ' negative.
                            If SUB_DATA.RES.Moment(ICW, ISU) >= 0 Then
                                SUB_DATA.RES.Moment(ICW, ISU) = -SUB_bh(ISU).StrutData.Mmax
                            Else
                                SUB_DATA.RES.Moment(ICW, ISU) = -SUB_bh(ISU).StrutData.Mmin
                            End If
                        Next ICW
                    Next ISU

                End If
            Catch ex As Exception
                ' An error while copying or overwriting is shown and ends the function with False
                ' before any redesign runs.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " Error")
                Exit Function
            End Try

            ' The redesign runs only when the support list has at least one entry, always for wall
            ' index 0 and without a cut-off index. Any exception it throws is swallowed by the
            ' outer Catch, leaving newCr False.
            If SwSupports.Count - 1 >= 0 Then
                newCr = Redesign_Wall_WithSupports(Gamma_M_Wall_Defined, SUB_bh, SwSupports, SupportedWallType, oldRSSW, 0, name_of_SUP,
                               Jmin, SUB_DATA, cWall, SupportedWallTypeConcrete, -1)
            End If
        Catch ex As Exception

        End Try

        Try
            Try
                If newCr = True Then
                    ' Only a successful redesign reaches mWall. Otherwise mWall is left as it was,
                    ' and a message is shown and logged.
                    CopyWallSection(cWall, mWall, True, False, False)
                Else
                    sGTXT = Ζ & γ & ο & υ & λ & σ & Ω & Ρ & Ε & ω & Ρ & Ο & σ & Τ & Ρ & Ι & Ε & φ & Γ & Ι & Ν & Α & Ρ & Ι & Σ & Μ & Ο & Σ & Τ & Ο & Ι & Χ & Ε & Ι & Ο & Ι & Ο & Γ & Ι & k & Ο & Μ & Ε & Ι & Σ & Ζ
                    If SuppressMessages = False Then MsgBox(sGTXT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & Ρ & Ε & ω & Ρ & Ο & σ & Τ & Ρ & Ι & Ε & φ & Γ & Ι & Ν & Α & Ρ & Ι & Σ & Μ & Α)
                    If icounter1 IsNot Nothing Then icounter1.WriteMSG(_REMARK & sGTXT)
                End If
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " Error")
            End Try
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & Ρ & Ε & ω & Ρ & Ο & σ & Τ & Ρ & Ι & Ε & φ & Γ & Ι & Ν & Α & Ρ & Ι & Σ & Μ & Α)
        End Try

        Return newCr
    End Function

    ''' <summary>
    ''' Scans every stage, and every node in that stage's active range, for the most critical
    ''' positive and negative moments. The first pass ranks nodes with a non-zero capacity by moment
    ''' over capacity. The second pass lets a zero-capacity node take over when its moment is more
    ''' extreme than the one already chosen, and the results come back as magnitudes with node
    ''' index, stage index and pressure.
    ''' </summary>
    Public Sub Redesign_Wall_DetCritical(ByRef SoundWall As WallAnalysis.WallSolver, ByRef SUB_bh As List(Of StageListHelpers.StageSettings), ByRef Mstar_crit As Double, ByRef M_crit As Double, ByRef Pstar_crit As Double, ByRef P_crit As Double, ByRef Luat As Double, ByRef LuatStar As Double,
                                         ByRef j_Crit_M As Integer, ByRef j_crit_star As Integer, ByRef i_Crit_M As Integer, ByRef i_crit_star As Integer)

        Dim j, i As Integer, M_div_p, Mmax, Mmin, P_atMax, P_atMin As Double
        Dim iPos, iNeg, jPos, jNeg As Integer, RatioPos, RatioNeg As Double
        Dim k As Integer = SUB_bh.Count - 1

        M_div_p = 0

        For i = 0 To k
            ' NodeCount() is the inclusive upper bound of the loop. Nodes whose ElementLengths lie
            ' above WallTopActive or below WallBottomActive for the stage are skipped.
            For j = 0 To SoundWall.NodeCount() 'From back node to last node
                If SoundWall.RES.ElementLengths(j) > SUB_bh(i).WallTopActive Then Continue For
                If SoundWall.RES.ElementLengths(j) < SUB_bh(i).WallBottomActive Then Continue For
                ' Zero moments count as positive. RatioPos starts at zero, so a node is chosen
                ' only for a ratio strictly above every earlier one, and on a tie the first node
                ' found stays. For example, M = 100 over a capacity of 200 (0.5) beats M = 150
                ' over 400 (0.375).
                If (SoundWall.RES.CapacityPositive(j, i) <> 0) And (SoundWall.RES.Moment(j, i) >= 0) Then
                    M_div_p = Math.Abs(SoundWall.RES.Moment(j, i) / SoundWall.RES.CapacityPositive(j, i))
                    If M_div_p > RatioPos Then
                        RatioPos = M_div_p
                        jPos = j
                        iPos = i
                        P_atMax = SoundWall.RES.Pressure(j, i)
                        Mmax = SoundWall.RES.Moment(j, i)
                    End If
                End If
                ' Negative moments are checked against the negative capacity in the same way, with
                ' RatioNeg tracked separately.
                If (SoundWall.RES.CapacityNegative(j, i) <> 0) And (SoundWall.RES.Moment(j, i) < 0) Then
                    M_div_p = Math.Abs(SoundWall.RES.Moment(j, i) / SoundWall.RES.CapacityNegative(j, i))
                    If M_div_p > RatioNeg Then
                        RatioNeg = M_div_p
                        jNeg = j
                        iNeg = i
                        P_atMin = SoundWall.RES.Pressure(j, i)
                        Mmin = SoundWall.RES.Moment(j, i)
                    End If
                End If
            Next j
        Next i

        For i = 0 To k

            For j = 0 To SoundWall.NodeCount() 'From back node to last node
                If SoundWall.RES.ElementLengths(j) > SUB_bh(i).WallTopActive Then Continue For
                If SoundWall.RES.ElementLengths(j) < SUB_bh(i).WallBottomActive Then Continue For
                ' In the second pass, a zero-capacity node replaces the positive choice when its
                ' moment exceeds Mmax. Continuing the example, M = 120 at such a node beats the
                ' 100 found by ratio. If nothing was chosen in the first pass, Mmax is still zero
                ' here.
                If (SoundWall.RES.CapacityPositive(j, i) = 0 AndAlso SoundWall.RES.Moment(j, i) > Mmax) Then
                    jPos = j : iPos = i : P_atMax = SoundWall.RES.Pressure(j, i) : Mmax = SoundWall.RES.Moment(j, i)
                End If
                If (SoundWall.RES.CapacityNegative(j, i) = 0 AndAlso SoundWall.RES.Moment(j, i) < Mmin) Then
                    jNeg = j : iNeg = i : P_atMin = SoundWall.RES.Pressure(j, i) : Mmin = SoundWall.RES.Moment(j, i)
                End If
            Next j
        Next i

        j_Crit_M = jPos
        i_Crit_M = iPos
        P_crit = P_atMax
        ' Both critical moments are returned as magnitudes, so the sign of Mmin does not reach the
        ' caller.
        M_crit = Math.Abs(Mmax)
        j_crit_star = jNeg
        i_crit_star = iNeg
        Pstar_crit = P_atMin
        Mstar_crit = Math.Abs(Mmin)

    End Sub

    ''' <summary>
    ''' Returns the unsupported length at wall position CurrentYWall for stage I. Below the stage
    ''' bottom, ElementLengths at bb(I), the result is wS_Theory_Base_Exc. Otherwise it collects the
    ''' elevations of active supports on wall Ko_Wall that lie above the bottom, together with the
    ''' bottom itself, and returns the gap between the two entries that bracket the position, or Top
    ''' minus the position when it is above all of them. The result is boxed as Object.
    ''' </summary>
    Public Function Lu_Wall_At_I_wSupports(ByRef I As Integer, ByRef WorkingRes As WallAnalysis.WallSolver, ByRef SwSupports As List(Of SoilReinforcement.Support),
                                                ByRef SUB_bh As List(Of StageListHelpers.StageSettings),
                                                ByRef CurrentYWall As Integer, ByRef wS_Theory_Base_Exc As Double,
                                                ByRef Ko_Wall As Integer, ByRef Konditional As Boolean
                                                ) As Object

        Dim WallAt_I_At_BOTTOM As Double = WorkingRes.RES.ElementLengths(WorkingRes.RES.bb(I)), LuatI As Double
        If CurrentYWall < WallAt_I_At_BOTTOM Then

            LuatI = wS_Theory_Base_Exc

        Else

            Dim LBas, y, U, Uas As Integer, LUAT(), Uu As Double
            LBas = SwSupports.Count - 1
            U = -1
            For y = 0 To LBas
                If SwSupports(y).IsActive(I) = True AndAlso (SwSupports(y).WallIndex = Ko_Wall Or SwSupports(y).WallIndexEnd = Ko_Wall) Then

                    If SwSupports(y).Elevation > WallAt_I_At_BOTTOM Then
                        U = U + 1
                        ReDim Preserve LUAT(U)
                        LUAT(U) = SwSupports(y).Elevation
                    End If
                End If
            Next y

            'Sort ASsending
            U = U + 1
            ' The bottom is appended last, so with no qualifying support U is 0 and LUAT holds
            ' only the bottom.
            ReDim Preserve LUAT(U)
            LUAT(U) = WallAt_I_At_BOTTOM

            ' With only the bottom in the list, the position is treated as free all the way up to
            ' Top.
            If U = 0 Then
                LuatI = WorkingRes.RES.Top - CurrentYWall
                GoTo 942
            ElseIf U >= 1 Then
                ' Each pair is swapped when the later value is larger, which leaves LUAT in
                ' descending order: highest support first, bottom last.
                For y = 0 To U - 1
                    For Uas = y + 1 To U
                        If LUAT(Uas) > LUAT(y) Then
                            Uu = LUAT(y)
                            LUAT(y) = LUAT(Uas)
                            LUAT(Uas) = Uu
                        End If
                    Next Uas
                Next y
            End If


            ' Above the highest entry the length runs up to Top; below the last entry the base
            ' length is used.
            If CurrentYWall >= LUAT(0) Then
                LuatI = WorkingRes.RES.Top - CurrentYWall
                GoTo 942
            ElseIf CurrentYWall < LUAT(U) Then
                LuatI = wS_Theory_Base_Exc
                GoTo 942
            Else
                For y = 0 To U - 1
                    ' For supports at 10 and 6 with the bottom at 2, LUAT is 10, 6, 2. A position
                    ' of 4 lies between 6 and 2 and gives 4, and because 2 is the last entry,
                    ' Konditional adds wS_Theory_Base_Exc.
                    If CurrentYWall <= LUAT(y) And CurrentYWall >= LUAT(y + 1) Then
                        LuatI = LUAT(y) - LUAT(y + 1)
                        If y + 1 = LUAT.GetUpperBound(0) AndAlso Konditional = True Then LuatI = LuatI + wS_Theory_Base_Exc
                        GoTo 942
                    End If
                Next y
            End If

        End If
942:
        Lu_Wall_At_I_wSupports = LuatI

    End Function
    ''' <summary>
    ''' Gives the unsupported length when there are no supports. At or above the stage bottom it is
    ''' Top minus the position, plus wS_Theory_Base_Exc when InclWallFs is True; below the bottom it
    ''' is wS_Theory_Base_Exc alone. For Top 12 and a position of 5 above a bottom of 3, the length
    ''' is 7 before any base addition.
    ''' </summary>
    Public Function Lu_Wall_At_I_noSupports(ByRef I As Integer, ByRef WorkingRes As WallAnalysis.WallSolver,
                                                ByRef SUB_bh As List(Of StageListHelpers.StageSettings), ByRef CurrentYWall As Double, ByRef wS_Theory_Base_Exc As Double, ByRef InclWallFs As Boolean) As Double
        Dim WallAt_I_At_BOTTOM As Double = WorkingRes.RES.ElementLengths(WorkingRes.RES.bb(I)), LuatI As Double

        If CurrentYWall >= WallAt_I_At_BOTTOM Then

            LuatI = WorkingRes.RES.Top - CurrentYWall
            If InclWallFs = True Then LuatI = LuatI + wS_Theory_Base_Exc

        Else
            LuatI = wS_Theory_Base_Exc
        End If
        Lu_Wall_At_I_noSupports = LuatI
    End Function

End Module
