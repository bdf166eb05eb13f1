Partial Module WarningChecks

#Region "2x SLOPE STABILITY"
    ''' <summary>
    ''' For each stage from the GetInt(1) index to GetNumberOfStages, takes the basal FS of the wall
    ''' at Walls(GetInt(1)) and, when UseRightWall is set, of the wall at Walls(GetInt(0)). It keeps
    ''' the governing value of the two and checks it against the standard warning d(GetInt(42)),
    ''' adding a warning to c when it fails. It then checks every soil-layer equation of each wall
    ''' through AddBasalFSWarningFromRequirements. Any exception ends the whole scan silently, so
    ''' warnings added to c before the failure stay and later stages are skipped.
    ''' </summary>
    Public Sub Warnings_BasalStability(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer, ByRef c As List(Of WarningItem), ByRef d As List(Of WarningItem))
        'Check Basal Stability
        Try
            ' i records whether either wall gave a computed basal FS at this stage; it is reset at
            ' the top of every stage. m holds the wall index of the governing FS and starts at -1;
            ' neither m nor l is reset between stages.
            Dim g As Integer, h As Integer, i As Boolean, j As Double, k As Double, l As Double, m As Integer = -1

            Dim Maxstage As Integer = a.GetNumberOfStages
            For h = BinaryResources.GetInt(1) To Maxstage Step BinaryResources.GetInt(0)
                i = CBool(BinaryResources.GetInt(1))
                ' A real FS is taken only when the stage both calculates basal FS and is active;
                ' otherwise j gets the GetDouble(192) fill value. And (not AndAlso) evaluates both
                ' properties even when the first is False.
                If a.Walls(BinaryResources.GetInt(1)).Stages(h).Calculate_BasalFS And a.Walls(BinaryResources.GetInt(1)).Stages(h).IsActive = True Then j = a.Walls(BinaryResources.GetInt(1)).Stages(h).FS_BasalStability : i = CBool(BinaryResources.GetInt(0)) Else j = BinaryResources.GetDouble(192) 'if basal stab. is calculated then assign real FS for stage otherwise set to fake high values 

                ' Presetting k to the fill value means that, with no right wall, k never passes
                ' the strictly-greater test below and so cannot govern.
                k = BinaryResources.GetDouble(192)
                If a.UseRightWall = True Then
                    If a.Walls(BinaryResources.GetInt(0)).Stages(h).Calculate_BasalFS And a.Walls(BinaryResources.GetInt(0)).Stages(h).IsActive = True Then i = CBool(BinaryResources.GetInt(0)) : k = a.Walls(BinaryResources.GetInt(0)).Stages(h).FS_BasalStability Else k = BinaryResources.GetDouble(192)
                End If
                If i = True Then


                    ' Only values strictly greater than the GetDouble(192) fill count as present;
                    ' the fill itself fails the test because it is only equal.
                    If j > BinaryResources.GetDouble(192) Then l = j : m = BinaryResources.GetInt(1)

                    ' Picks the smaller of the two present values. For example, with j = 1.8 and k
                    ' = 1.4 both present, l = 1.4 and m = GetInt(0), the right wall. With only k
                    ' present, l = k. With only j present, l = j and m = GetInt(1).
                    If k > BinaryResources.GetDouble(192) Then
                        If j > BinaryResources.GetDouble(192) Then
                            If k < j Then m = BinaryResources.GetInt(0) : l = k
                        Else
                            l = k : m = BinaryResources.GetInt(0)
                        End If
                    End If
                    Dim Sec_Err As String
                    If i = True Then
                        g = BinaryResources.GetInt(42)
                        ' The same shared standard item is later reused by
                        ' AddBasalFSWarningFromRequirements, which also sets Comparison to -1
                        ' before it compares.
                        d(g).Comparison = -1
                        ' The required FS always comes from the CodeSettings of Walls(GetInt(1)),
                        ' even when the right wall's FS governs.
                        If d(g).CompareToValue(d(g), l, a.Walls(BinaryResources.GetInt(1)).Stages(h).CodeSettings.FS_Basal) Then
                            Sec_Err = TextOf.MinimumFoSForBasalStabilityIsNotSatisfied & " " & TextOf.At & "-  "
                            ' The message suffix distinguishes the walls: "-" by default, and "+"
                            ' when the governing FS came from the right wall (m = GetInt(0)).
                            If m = BinaryResources.GetInt(0) Then Sec_Err = TextOf.MinimumFoSForBasalStabilityIsNotSatisfied & " " & TextOf.At & "+  "
                            ' m is passed as the wall index, and h as both the first and the last
                            ' stage of the warning.
                            d(g).AddFromStandardWarning(c, d(g), b, m, h, h, "", l, Sec_Err, a.Walls(BinaryResources.GetInt(1)).Stages(h).CodeSettings.FS_Basal)
                        End If
                    End If

                    Dim wbn As Integer, wbs As Integer
                    ' Each soil-layer equation is checked on its own, so one stage can add several
                    ' warnings, one per failing layer.
                    If a.Walls(BinaryResources.GetInt(1)).Stages(h).SoilLayerList.Count >= BinaryResources.GetInt(0) Then
                        wbs = a.Walls(BinaryResources.GetInt(1)).Stages(h).SoilLayerList.Count - BinaryResources.GetInt(0)
                        For wbn = BinaryResources.GetInt(1) To wbs Step BinaryResources.GetInt(0)
                            AddBasalFSWarningFromRequirements(c, d, a.Walls(BinaryResources.GetInt(1)).Stages(h), a.Walls(BinaryResources.GetInt(1)).Stages(h).SoilLayerList(wbn), BinaryResources.GetInt(1), h, b)
                        Next
                    End If
                    ' The right wall's layers are passed with wall index GetInt(0). That makes
                    ' AddBasalFSWarningFromRequirements label them with TextOf.AtToe, while the
                    ' other wall's layers get TextOf.AtHeel.
                    If a.UseRightWall = True Then
                        If a.Walls(BinaryResources.GetInt(0)).Stages(h).SoilLayerList.Count >= BinaryResources.GetInt(0) Then
                            wbs = a.Walls(BinaryResources.GetInt(0)).Stages(h).SoilLayerList.Count - BinaryResources.GetInt(0)
                            For wbn = BinaryResources.GetInt(1) To wbs Step BinaryResources.GetInt(0)
                                AddBasalFSWarningFromRequirements(c, d, a.Walls(BinaryResources.GetInt(0)).Stages(h), a.Walls(BinaryResources.GetInt(0)).Stages(h).SoilLayerList(wbn), BinaryResources.GetInt(0), h, b)
                            Next
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Checks one basal-stability equation of one stage and wall. EquationType selects both the
    ''' method name for the message and which CodeSettings FS option is the requirement.
    ''' EquationValue is then compared with that option through the shared standard warning
    ''' wl(GetInt(42)), and a failure is appended to wlr. shr chooses the heel or toe label and is
    ''' passed on as the wall index; shs serves as both the start and the end stage.
    ''' </summary>
    Public Sub AddBasalFSWarningFromRequirements(ByRef wlr As List(Of WarningItem), ByRef wl As List(Of WarningItem), ByRef dx As StageListHelpers.StageSettings, ByRef dxl As EquationModule.Equation, ByRef shr As Integer, ByRef shs As Integer, ByRef wct As Integer)
        Dim spo As Double = BinaryResources.GetDouble(3)
        Dim methodText As String
        Dim wst As String = TextOf.AtHeel
        If shr = BinaryResources.GetInt(0) Then wst = TextOf.AtToe
        Dim cgt As Integer = BinaryResources.GetInt(42)
        wl(cgt).Comparison = -1
        Dim vl As Double = dxl.EquationValue
        Dim rfs As SoilCodeDefaults.FsOption
        ' The type codes map as follows: 0 is conventional with FS_Basal, 3 is modified hand
        ' element with FS_Basal_Prandtl, 1 is modified hand with FS_Basal_PrandtlCN, and 2 is
        ' circular arc with FS_Basal_Circular. For any other code no case matches, so methodText
        ' stays Nothing (it concatenates as empty) and rfs keeps its declared default.
        Select Case dxl.EquationType
            Case 0
                methodText = TextOf.Conventional
                spo = dx.ToeFSvalWarning(dx.CodeSettings.FS_Basal, spo)
                rfs = dx.CodeSettings.FS_Basal
            Case 3
                methodText = TextOf.ModifiedHandElementMethod
                spo = dx.ToeFSvalWarning(dx.CodeSettings.FS_Basal_Prandtl, spo)
                rfs = dx.CodeSettings.FS_Basal_Prandtl
            Case 1
                methodText = TextOf.ModifiedHand
                spo = dx.ToeFSvalWarning(dx.CodeSettings.FS_Basal_PrandtlCN, spo)
                rfs = dx.CodeSettings.FS_Basal_PrandtlCN
            Case 2
                methodText = TextOf.CircularArcMethod
                spo = dx.ToeFSvalWarning(dx.CodeSettings.FS_Basal_Circular, spo)
                rfs = dx.CodeSettings.FS_Basal_Circular
        End Select
        If wl(cgt).CompareToValue(wl(cgt), vl, rfs) Then
            ' The decoded piece joins the method name to the heel or toe label.
            Dim warningText As String = TextOf.BasalStabilityFosIsLessThanSufficient & " " & methodText & TextDecoder.Decode("", 59508) & wst
            wl(cgt).AddFromStandardWarning(wlr, wl(cgt), wct, shr, shs, shs, "", vl, warningText, rfs)
        End If

    End Sub
    ''' <summary>
    ''' Slope stability of each active stage that runs it: its smallest FS (the value the summary
    ''' tables report) checked against the standard warning the caller names.
    ''' </summary>
    Public Sub Warnings_SlopeStability(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer, ByVal g As Integer, ByRef c As List(Of WarningItem), ByRef d As List(Of WarningItem))
        ' Only Walls(0) is consulted, and the wall index in the warning is -1. The loop runs from
        ' 0 to GetNumberOfStages inclusive, so that value must be a valid stage index. The
        ' two-argument CompareToValue is used, with no code FS option.
        Try
            Dim h As Integer, l As Double
            Dim Maxstage As Integer = a.GetNumberOfStages
            For h = 0 To Maxstage
                If a.Walls(0).Stages(h).UseSlopeStability And a.Walls(0).Stages(h).IsActive = True Then
                    l = a.Walls(0).Stages(h).SlopeStability.MinFS
                    If d(g).CompareToValue(d(g), l) Then
                        d(g).AddFromStandardWarning(c, d(g), b, -1, h, h, "", l, "")
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Returns the total ExtraLayers.Count over the sections marked IsCalculated, scanning indices
    ''' from GetInt(1) to the array's upper bound. The sum builds up in the function's own return
    ''' variable, so an exception returns whatever had been summed by then.
    ''' </summary>
    Public Function WarningNumbers(ByRef a As SummaryTableBuilder.DesignSection()) As Integer
        Dim slittn As Integer, MAXSLIP As Integer, slip As Integer
        Try

            MAXSLIP = a.GetUpperBound(BinaryResources.GetInt(1))
            For slip = BinaryResources.GetInt(1) To MAXSLIP Step BinaryResources.GetInt(0)

                If a(slip).IsCalculated Then
                    slittn = a(slip).ExtraLayers.Count
                    WarningNumbers += slittn
                End If

            Next slip
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Runs only when RES.bi is set. It checks the column dimension (standard item 350), then, when
    ''' RES.bo is False, the girder spacing against a minimum RES.bm (item 389) and a maximum RES.bn
    ''' (item 359). After each warning it sets Recommend on the last item of j, which relies on
    ''' AddFromStandardWarning appending the new warning to j.
    ''' </summary>
    Public Sub Warnings_WallReinforcement(ByRef b As WallAnalysis.WallSolver, ByRef j As List(Of WarningItem), ByRef k As List(Of WarningItem), ByRef RwSHR As Integer, ByRef RwSHS As Integer, ByRef a2 As WallDesign.Wall)
        Dim cgt As Integer
        Dim delminf2 As Double
        If b.RES.bi Then
            'CHECK FOR MINIMUM COLUMN DIMENSION
            cgt = BinaryResources.GetInt(350)
            ' Each half turns a Boolean into 1 or 0 and compares it with GetInt(1), so the outcome
            ' rests on that constant; And evaluates both halves.
            If (If(b.RES.bj, 1, 0) = BinaryResources.GetInt(1)) And (If(Not (b.RES.bk >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Then
                ' delminf2 has not been assigned yet at this point, so the value passed is the
                ' Double default of 0.
                k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextOf.Column & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionsIsSmallerThanMinimum, delminf2, TextOf.Column & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionsIsSmallerThanMinimum)
                ' j.Count - GetInt(0) addresses the warning just appended; its recommendation is
                ' RES.bk rounded to GetInt(16) places.
                j.Item(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(b.RES.bk, BinaryResources.GetInt(16))
            End If
            'CHECK FOR MINIMUM BEAM DIMENSION
            If b.RES.bo = False Then
                cgt = BinaryResources.GetInt(389)
                ' The spacing is the ShearSpacingVertical of Diaphragm(GetInt(1)). A limit counts
                ' only when it exceeds GetDouble(8).
                If a2.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical > b.RES.bm And b.RES.bm > BinaryResources.GetDouble(8) Then
                    delminf2 = Math.Round(a2.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical, BinaryResources.GetInt(16))
                    k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextOf.Girder & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionIsSmallerThanMinimumDimension, delminf2, TextOf.Girder & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionIsSmallerThanMinimumDimension)
                    j.Item(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(b.RES.bm, BinaryResources.GetInt(16))

                End If

                cgt = BinaryResources.GetInt(359)
                ' This is the mirror check: the spacing must not fall below RES.bn, and the
                ' recommendation becomes RES.bn.
                If a2.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical < b.RES.bn And b.RES.bn > BinaryResources.GetDouble(8) Then
                    delminf2 = Math.Round(a2.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical, BinaryResources.GetInt(16))
                    k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextOf.Girder & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionIsGreaterThanMaximum, delminf2, TextOf.Girder & " " & RwSHS + BinaryResources.GetInt(0) & " " & TextOf.DimensionIsGreaterThanMaximum)
                    j.Item(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(b.RES.bn, BinaryResources.GetInt(16))

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' For each active column b, scans every elevation row a and keeps running maxima of demand
    ''' ratios. Negative moments are divided by StiffnessMatrix (ratio delmaxlcf, force delmaxfv),
    ''' positive moments by ModulusTop (delmaxlcv, delmaxfu), and shears by Compliance (delmaxfc,
    ''' delmaxfd). After the scan, each ratio above GetDouble(9) raises its own standard warning
    ''' with the governing force. Separate Try blocks mean a failure in one block skips only that
    ''' block for that row.
    ''' </summary>
    Public Sub Warnings_WallElementCapacity(ByRef Wall As BeamDrawing.WallElement, ByRef RwSHR As Integer, ByRef RwSHS As Integer, ByRef j As List(Of WarningItem), ByRef k As List(Of WarningItem), ByRef a3 As Integer)
        Dim cgt As Integer, a As Integer, b As Integer, delmaxfu As Double, delmaxfc As Double, delmaxfv As Double, delmaxfd As Double, delmaxfl As Double, delmaxld As Double, delmaxlcf As Double, delmaxlcv As Double, delmaxlct As Double, delmaxlci As Integer, delmaxlcvi As Integer, delmaxldi As Integer, delmaxfi As Integer
        Try
            For b = BinaryResources.GetInt(1) To Wall.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                If Wall.IsActive(b) = True Then

                    ' The maxima are reset per column, but the column indices reported in the
                    ' warnings (delmaxldi, delmaxlcvi, delmaxfi, delmaxlci) are not.
                    delmaxlcv = BinaryResources.GetDouble(8) : delmaxlcf = BinaryResources.GetDouble(8) : delmaxld = BinaryResources.GetDouble(8) : delmaxfc = BinaryResources.GetDouble(8) : delmaxfu = BinaryResources.GetDouble(8) : delmaxfv = BinaryResources.GetDouble(8)

                    For a = BinaryResources.GetInt(1) To Wall.Elevations.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        ' A divisor not above GetDouble(8) yields the GetDouble(86) fill ratio
                        ' instead of a division.
                        delmaxlct = BinaryResources.GetDouble(8)
                        Try

                            If Wall.MomentI(a, b) < BinaryResources.GetDouble(8) Then
                                ' Example, assuming both values pass their GetDouble(8) tests:
                                ' MomentI = -120 and StiffnessMatrix = 40 give |-120/40| = 3. If 3
                                ' beats delmaxlcf, it becomes the new maximum and 120 is stored as
                                ' the force.
                                If Wall.StiffnessMatrix(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.MomentI(a, b) / Wall.StiffnessMatrix(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxlcf < delmaxlct Then
                                    delmaxlcf = Math.Max(delmaxlcf, delmaxlct)
                                    delmaxfv = Math.Abs(Wall.MomentI(a, b))
                                End If
                            ElseIf Wall.MomentI(a, b) > BinaryResources.GetDouble(8) Then
                                If Wall.ModulusTop(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.MomentI(a, b) / Wall.ModulusTop(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxlcv < delmaxlct Then
                                    ' delmaxldi is updated only here. A larger J-end positive
                                    ' ratio raises delmaxlcv without changing the index reported
                                    ' with it.
                                    delmaxldi = b
                                    delmaxlcv = Math.Max(delmaxlcv, delmaxlct)
                                    delmaxfu = Math.Abs(Wall.MomentI(a, b))
                                End If
                            End If

                            If Wall.MomentJ(a, b) <> Wall.MomentI(a, b) Then
                                If Wall.MomentJ(a, b) < BinaryResources.GetDouble(8) Then
                                    If Wall.StiffnessMatrix(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.MomentJ(a, b) / Wall.StiffnessMatrix(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                    If delmaxlcf < delmaxlct Then
                                        ' delmaxlcvi is set only for J-end negative moments. A
                                        ' governing I-end negative ratio leaves it unchanged.
                                        delmaxlcvi = b
                                        delmaxlcf = Math.Max(delmaxlcf, delmaxlct)
                                        delmaxfv = Math.Abs(Wall.MomentJ(a, b))
                                    End If
                                ElseIf Wall.MomentJ(a, b) > BinaryResources.GetDouble(8) Then
                                    If Wall.ModulusTop(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.MomentJ(a, b) / Wall.ModulusTop(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                    If delmaxlcv < delmaxlct Then
                                        delmaxlcv = Math.Max(delmaxlcv, delmaxlct)
                                        delmaxfu = Math.Abs(Wall.MomentJ(a, b))
                                    End If
                                End If
                            End If


                        Catch ex As Exception

                        End Try

                        Try
                            ' Only shears above GetDouble(8) are considered, at each end; the
                            ' I-end hit records its column in delmaxfi.
                            If Wall.ShearI(a, b) > BinaryResources.GetDouble(8) Then
                                If Wall.Compliance(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.ShearI(a, b) / Wall.Compliance(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxfc < delmaxlct Then
                                    delmaxfi = b
                                    delmaxfc = Math.Max(delmaxfc, delmaxlct)
                                    delmaxfd = Math.Abs(Wall.ShearI(a, b))
                                End If
                            ElseIf Wall.ShearI(a, b) > BinaryResources.GetDouble(8) Then
                                If Wall.ElasticModulusMajor(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.ShearI(a, b) / Wall.Compliance(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxld < delmaxlct Then
                                    delmaxlci = b
                                    delmaxld = Math.Max(delmaxld, delmaxlct)
                                    delmaxfl = Math.Abs(Wall.ShearI(a, b))
                                End If
                            End If

                        Catch EX As Exception

                        End Try


                        ' Resetting here keeps the I-end shear ratio from carrying into the J-end
                        ' test.
                        delmaxlct = BinaryResources.GetDouble(8)

                        Try
                            If Wall.ShearJ(a, b) > BinaryResources.GetDouble(8) Then
                                If Wall.Compliance(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.ShearJ(a, b) / Wall.Compliance(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxfc < delmaxlct Then
                                    delmaxfc = Math.Max(delmaxfc, delmaxlct)
                                    delmaxfd = Math.Abs(Wall.ShearJ(a, b))
                                End If
                            ElseIf Wall.ShearJ(a, b) > BinaryResources.GetDouble(8) Then
                                If Wall.ElasticModulusMajor(a, b) > BinaryResources.GetDouble(8) Then delmaxlct = Math.Abs(Wall.ShearJ(a, b) / Wall.Compliance(a, b)) Else delmaxlct = BinaryResources.GetDouble(86)
                                If delmaxld < delmaxlct Then
                                    delmaxld = Math.Max(delmaxld, delmaxlct)
                                    delmaxfl = Math.Abs(Wall.ShearJ(a, b))
                                End If
                            End If
                        Catch EX As Exception

                        End Try


                    Next a

                    ' Each warning gets RwSHR, RwSHS, the recorded column index, a3 and the
                    ' governing force rounded to GetInt(2) places. The four ratios map to standard
                    ' items 305, 830, 362 and 448 in that order.
                    If delmaxlcv > BinaryResources.GetDouble(9) Then
                        cgt = BinaryResources.GetInt(305)
                        k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, RwSHS, delmaxldi, a3, "", Math.Round(delmaxfu, BinaryResources.GetInt(2)), "")
                    End If
                    If delmaxlcf > BinaryResources.GetDouble(9) Then
                        cgt = BinaryResources.GetInt(830)
                        k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, RwSHS, delmaxlcvi, a3, "", Math.Round(delmaxfv, BinaryResources.GetInt(2)), "")

                    End If
                    If delmaxld > BinaryResources.GetDouble(9) Then
                        cgt = BinaryResources.GetInt(362)
                        k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, RwSHS, delmaxlci, a3, "", Math.Round(delmaxfl, BinaryResources.GetInt(2)), "")
                    End If
                    If delmaxfc > BinaryResources.GetDouble(9) Then
                        cgt = BinaryResources.GetInt(448)
                        k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, RwSHS, delmaxfi, a3, "", Math.Round(delmaxfd, BinaryResources.GetInt(2)), "")
                    End If

                End If

            Next b
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Performs the same column and girder dimension checks as Warnings_WallReinforcement, but for
    ''' every active and fixed column sp of a WallElement. The per-column inputs are Anchors,
    ''' Clearances, HasBraces, Capacities and NodalValuesW, and the spacing comes from
    ''' Wallpair(WallProperty(sp)). There is no Try here, so an exception such as a WallProperty
    ''' beyond Wallpair's bounds reaches the caller. Messages are built from decoded pieces around
    ''' RwSHS + GetInt(0) and wcsn.
    ''' </summary>
    Public Sub Warnings_WallElementReinforcement(ByRef Wall As BeamDrawing.WallElement, ByRef j As List(Of WarningItem), ByRef k As List(Of WarningItem), ByRef RwSHR As Integer, ByRef RwSHS As Integer, ByRef Wallpair As WallDesign.Wall(), ByVal wcsn As Integer)
        Dim cgt As Integer
        Dim delminf2 As Double
        Dim wpn As Integer

        For sp = BinaryResources.GetInt(1) To Wall.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If Wall.IsActive(sp) = True Then
                wpn = Wall.WallProperty(sp)
                If Wall.IsFixed(sp) = True Then
                    'CHECK FOR MINIMUM COLUMN DIMENSION

                    cgt = BinaryResources.GetInt(350)
                    ' Both halves compare their 1/0 results through GetInt(1), as in the column
                    ' check of Warnings_WallReinforcement.
                    If (If(If(If(Wall.Anchors(sp) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1), True, False)) And (If(Not (Wall.Clearances(sp) >= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1)) Then
                        ' delminf2 is not reset per column. It is 0 on the first hit and otherwise
                        ' holds the spacing rounded by the last girder check.
                        k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextDecoder.Decode("", 61258) & RwSHS + BinaryResources.GetInt(0) & TextDecoder.Decode("", 61555), delminf2, TextDecoder.Decode("", 61258) & wcsn & TextDecoder.Decode("", 61634))
                        j(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(Wall.Clearances(sp), BinaryResources.GetInt(16))
                    End If
                    'CHECK FOR MINIMUM BEAM DIMENSION
                    If Wall.HasBraces(sp) = False Then
                        cgt = BinaryResources.GetInt(389)
                        ' Capacities(sp) acts as the minimum spacing and also becomes the
                        ' recommendation; it counts only when above GetDouble(8).
                        If Wallpair(wpn).Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical > Wall.Capacities(sp) And Wall.Capacities(sp) > BinaryResources.GetDouble(8) Then
                            delminf2 = Math.Round(Wallpair(wpn).Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical, BinaryResources.GetInt(16))
                            k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextDecoder.Decode("", 61258) & RwSHS + BinaryResources.GetInt(0) & TextDecoder.Decode("", 61555), delminf2, TextDecoder.Decode("", 61258) & wcsn & TextDecoder.Decode("", 61634))
                            j.Item(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(Wall.Capacities(sp), BinaryResources.GetInt(16))

                        End If

                        cgt = BinaryResources.GetInt(359)
                        ' NodalValuesW(sp) acts as the maximum spacing and becomes the
                        ' recommendation when the spacing falls below it.
                        If Wallpair(wpn).Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical < Wall.NodalValuesW(sp) And Wall.NodalValuesW(sp) > BinaryResources.GetDouble(8) Then
                            delminf2 = Math.Round(Wallpair(wpn).Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical, BinaryResources.GetInt(16))
                            k(cgt).AddFromStandardWarning(j, k(cgt), RwSHR, BinaryResources.GetInt(1), -1, RwSHS, TextDecoder.Decode("", 61258) & RwSHS + BinaryResources.GetInt(0) & TextDecoder.Decode("", 61555), delminf2, TextDecoder.Decode("", 61258) & wcsn & TextDecoder.Decode("", 61634))
                            j.Item(j.Count - BinaryResources.GetInt(0)).Recommend = Math.Round(Wall.NodalValuesW(sp), BinaryResources.GetInt(16))

                        End If
                    End If
                End If
            End If
        Next sp
    End Sub

End Module
