' Solves one multi-support retaining wall for one wall, stage and load case by treating the wall
' between its active supports as a continuous beam. The enum gives the Stage.UndrainedAnalysis
' code that switches on undrained handling. FEM_Solution_Fixed_RT_wall gathers and sorts the
' supports, and fills node pressure and line-load arrays through Place_LineLoadQ, Place_TotalPres
' and Pass_WL_ToWall. It finds the last loaded node and balances the support moments by iterative
' moment distribution to get the reactions. Those reactions feed the supports, the shear, moment,
' slope and deflection routines and the sliding and toe safety checks, and the results end in
' Solver.RES and Solver.DisplacementDx for column Wn.
Partial Module SoilSpringSetup
    ' Stage.UndrainedAnalysis code of the combined analysis (phi and c, Su zero), as FRM_Main's drained/undrained
    ' buttons set it (its UndrainedAnalysisMethod.Combined_φc_Su_zero)
    Public Enum UndrainedEnum As Integer
        Combined = 1
    End Enum
    ''' <summary>
    ''' Stage, Solver and Supports are changed in place. Stage receives the support count and the
    ''' safety factors, and Solver receives the shear, moment and displacement columns for Wn. A
    ''' StageNum of -1 or 1 picks which sign of pressure ends the loaded length; any other value
    ''' uses the full node count.
    ''' </summary>
    Public Sub FEM_Solution_Fixed_RT_wall(ByVal Wn As Integer, ByRef Solver As WallAnalysis.WallSolver, ByRef Stage As StageListHelpers.StageSettings, ByRef Supports As List(Of SoilReinforcement.Support), ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef BoringData As BoringHelpers.Boring, ByVal StageNum As Integer, ByVal LastStageNum As Integer, ByVal La As Integer, ByRef WallFixedTop As Integer, ByVal WallIdx As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef CaseIndex As Integer, ByRef CheckFlag As Boolean, ByRef LoadValue As Double, ByRef MessageA As String, ByRef MessageB As String, ByRef SupportFlag As Boolean, ByRef Fractions As FormulaFormatting.FractionBuilder, ByVal MaxWWDepth As Double, ByRef RtWall As WallAnalysis.RetainingWall, ByRef m_w As CountryLookup.ProjectModel)

        ' Decided once, then passed to both the pressure placement and the two factor-of-safety
        ' checks, so they agree on the water method.
        Dim UseNetWater As Boolean = StageArrayUtils.UseNetWaterMethod(Stage, Codes.Cases(CaseIndex))

        'Redistribution of Shared Reactions -----------------------------------------

        Dim cc_ON As Integer = -1
        Dim dx_ct_ON() As Integer
        Dim dy_PileON() As Integer

        'This part sets up the arrays with the Active parameters of normal supports

        For kk = 0 To Supports.Count - 1 Step 1
            ' A support is kept only if it is neither a pile nor a tiedown, is active for Wn, and
            ' is attached to this wall at its start or end.
            If WallStressCalculator.SupportIsPile(Wn, Section.Walls(WallIdx).TieRods, WallIdx, Supports(kk), False) = False Then
                If WallStressCalculator.SupportIsTiedown(Wn, Section.Walls(WallIdx).TieRods, WallIdx, Supports(kk), False) = False Then
                    If Supports(kk).IsActive(Wn) = True Then
                        If Supports(kk).WallIndex = WallIdx Or Supports(kk).WallIndexEnd = WallIdx Then

                            cc_ON = cc_ON + 1

                            ReDim Preserve dx_ct_ON(cc_ON)
                            ReDim Preserve dy_PileON(cc_ON)

                            ' dx_ct_ON holds the solver node at the support elevation and
                            ' dy_PileON holds its index in Supports. The two arrays stay paired
                            ' through every sort and resize so each reaction can later be written
                            ' back to the right support.
                            dx_ct_ON(cc_ON) = WallDesign.Find_iAtEL(Solver, Supports(kk).Elevation)
                            dy_PileON(cc_ON) = kk

                        End If
                    End If
                End If
            End If
        Next

        ' Records the number of kept supports before any are trimmed by the loaded length below.
        Stage.cf = cc_ON + 1

        'This part sorts out the active supports from most upper to most buttom

        Dim d_ct_ON_temp As Integer
        Dim d_PileON_temp As Integer

        ' Exchange sort by node index, ascending, swapping both arrays together. For example,
        ' nodes {12, 4, 8} become {4, 8, 12}.
        For jj = 0 To cc_ON
            For ii = jj To cc_ON
                If dx_ct_ON(jj) > dx_ct_ON(ii) Then
                    d_ct_ON_temp = dx_ct_ON(jj)
                    d_PileON_temp = dy_PileON(jj)
                    dx_ct_ON(jj) = dx_ct_ON(ii)
                    dy_PileON(jj) = dy_PileON(ii)
                    dx_ct_ON(ii) = d_ct_ON_temp
                    dy_PileON(ii) = d_PileON_temp
                End If
            Next ii
        Next jj

        'Redistribution of Shared Reactions END ---------------------------------------------

        Dim jj_top As Integer
        Dim Z_ax_top As Double

        ' The wall top is the lower of the last left-surface point and the first right-surface
        ' point, lowered further to ELpass when UseElPass is set.
        jj_top = Stage.LeftSurface.GetUpperBound(0)

        Z_ax_top = Math.Min(Stage.LeftSurface(jj_top).Y, Stage.RightSurface(0).Y)

        If RtWall.UseElPass = True Then
            Z_ax_top = Math.Min(Z_ax_top, RtWall.ELpass)
        End If

        '   Z_ax_top is the highest point of the wall

        Dim sn As Integer
        sn = Solver.NodeCount()
        ' Node arrays run from 0 to sn because the element loops read node i+1. In the sums below,
        ' MyFEM_BeforeRot(j) is the pressure at an element's upper end and UR(j+1) is the pressure
        ' at its lower end.
        Dim Vi(sn) As Double
        Dim Vj(sn) As Double
        Dim Mi(sn) As Double
        Dim MyFEM_BeforeRot(sn) As Double
        Dim dw(sn) As Double
        Dim Ry(sn) As Double
        Dim UR(sn) As Double
        Dim LineLoadAtNode(sn) As Double
        Dim DX(sn) As Double
        Dim Dy(sn) As Double

        Dim IsUnd As Boolean = False

        Place_LineLoadQ(Wn, LineLoadAtNode, Solver, Stage, Options, BoringData, Z_ax_top, StageNum, WallIdx, Section, Codes, CaseIndex, CheckFlag, LoadValue, MessageA, MessageB)

        ' The placed line loads are also copied into Solver.ShearLoadQl for column Wn.
        GeometryHelpers.Array_TransferSingleRowToDoubleArray(LineLoadAtNode, Solver.ShearLoadQl, Wn)

        If Stage.UndrainedAnalysis = UndrainedEnum.Combined Then
            IsUnd = True
        End If

        Dim waveFactorForce As Double
        Dim WallRES As Double = 1
        Dim WallFloodFactor As Double
        Dim WallFloodFactorPass As Double = 1

        ' WallFloodFactorPass is the wave factor capped at 1: a wave factor of 1.3 gives 1, and
        ' 0.9 gives 0.9.
        waveFactorForce = Codes.Cases(CaseIndex).ReturnWaveFactorUnfavorable(Stage.WaterData.UseInitialHead, Stage.FloodSettings.IsCoastal)
        WallFloodFactor = Codes.Cases(CaseIndex).ReturnFloodWallFactor(Stage.FloodSettings.IsCoastal, Stage.WaterData.UseBoundaryCondition)

        WallFloodFactorPass = Math.Min(waveFactorForce, WallFloodFactorPass)
        WallRES = Codes.Cases(CaseIndex).ReturnFloodWallFactorResisting(Stage.FloodSettings.IsCoastal, Stage.WaterData.UseBoundaryCondition)

        Dim IgnorePointForFHWAwater As Integer
        ' Computed from the stage and solver and handed to Place_TotalPres along with the water
        ' and flood factors.
        IgnorePointForFHWAwater = ReturnIgnorePointForFHWAwater(Stage, Solver, Wn)
        Place_TotalPres(Wn, Solver, UR, MyFEM_BeforeRot, Z_ax_top, StageNum, Codes.Cases(CaseIndex).F_WaterDR, Codes.Cases(CaseIndex).F_WaterRES, UseNetWater, IsUnd, waveFactorForce, WallFloodFactorPass, WallFloodFactor, WallRES, IgnorePointForFHWAwater)

        ' Must follow Place_TotalPres, because it reads the UR and MyFEM_BeforeRot values just
        ' filled.
        Pass_WL_ToWall(Solver, Wn, UR, MyFEM_BeforeRot)

        Dim lastActiveNode As Integer = 0
        Dim d_PL_ON_bottom As Double = 0

        Select Case StageNum

            Case Is = -1

                Dim ri As Integer = 0

                ' Scans down from the wall's first node bb(Wn) for the first node, short of the
                ' last, whose upper-end pressure is zero or negative. Only this case records
                ' d_PL_ON_bottom.
                For ri = Solver.RES.bb(Wn) To sn
                    If (MyFEM_BeforeRot(ri) <= 0) = True And ri < sn Then
                        ' Keeps the crossing node if its pressure is no larger than the lower-end
                        ' pressure of the node above; otherwise it steps back one node. For
                        ' example, -2 against 5 keeps ri.
                        If Math.Abs(MyFEM_BeforeRot(ri)) <= Math.Abs(UR(ri - 1)) Then
                            lastActiveNode = ri
                            d_PL_ON_bottom = Solver.RES.EL(lastActiveNode)
                            Exit For
                        Else
                            lastActiveNode = ri - 1
                            d_PL_ON_bottom = Solver.RES.EL(lastActiveNode)
                            Exit For
                        End If
                    End If
                Next

            Case Is = 1

                Dim ri As Integer = 0
                For ri = Solver.RES.bb(Wn) To sn
                    ' Mirror of the -1 case: it stops at the first upper-end pressure that is zero
                    ' or positive.
                    If (MyFEM_BeforeRot(ri) >= 0) = True And ri < sn Then
                        If Math.Abs(MyFEM_BeforeRot(ri)) <= Math.Abs(UR(ri - 1)) Then
                            lastActiveNode = ri
                            Exit For
                        Else
                            lastActiveNode = ri - 1
                            Exit For
                        End If
                    End If
                Next

            Case Else

                lastActiveNode = Solver.NodeCount()

        End Select

        ' La caps the scanned result.
        lastActiveNode = Math.Min(La, lastActiveNode)

        Dim Place_MostCriticalWL_Node As Boolean = False

        Select Case Section.Walls(WallIdx).TieRods.Type
            Case Is = WallStressCalculator.SoilNailType.RT_Wall
                ' For an RT_Wall tie-rod type, the node count minus one replaces both the scan and
                ' the La cap.
                lastActiveNode = Solver.NodeCount() - 1
        End Select

        ' Because the list is sorted, the first support below lastActiveNode cuts the arrays
        ' there. For example, nodes {4, 8, 12} with lastActiveNode 10 leave {4, 8} and cc_ON = 1.
        For i = 0 To cc_ON

            If dx_ct_ON(i) > lastActiveNode Then

                cc_ON = i - 1
                ReDim Preserve dx_ct_ON(cc_ON)
                ReDim Preserve dy_PileON(cc_ON)

                Exit For

            End If

        Next

        Dim LDP As Integer = cc_ON

        ' LDP starts as cc_ON, the deepest support, so the arrays below hold every support
        ' whether or not that support sits exactly on lastActiveNode.
        If dx_ct_ON(cc_ON) = lastActiveNode Then

            LDP = cc_ON

        ElseIf dx_ct_ON(cc_ON) < lastActiveNode And Place_MostCriticalWL_Node = True Then

            ' A dy_PileON of -1 marks the added node as having no entry in Supports.
            LDP = cc_ON + 1

            ReDim Preserve dx_ct_ON(cc_ON + 1)
            ReDim Preserve dy_PileON(cc_ON + 1)

            dx_ct_ON(cc_ON + 1) = lastActiveNode
            dy_PileON(cc_ON + 1) = -1

        End If

        If Place_MostCriticalWL_Node = True Then
            LDP = cc_ON
        End If

        Dim dxx(cc_ON) As Double
        Dim dMt_bot(LDP) As Double
        Dim dxa(LDP) As Double
        Dim dxra(LDP) As Double
        Dim dxrb(LDP) As Double
        Dim dxraa(LDP) As Double
        Dim dxrbb(LDP) As Double
        Dim FV_GEO_BOTT(LDP) As Double
        Dim FV2(LDP) As Double
        Dim Ra_2(LDP) As Double

        ' dMt_bot is each support's elevation, and dxx(i) is the span between supports i and i+1,
        ' which is positive as elevation falls. For example, elevations 10, 6 and 1 give spans 4
        ' and 5.
        For ii = 0 To LDP
            dMt_bot(ii) = Solver.RES.EL(dx_ct_ON(ii))
        Next ii

        For i = 1 To LDP
            dxx(i - 1) = dMt_bot(i - 1) - dMt_bot(i)
        Next i

        Dim DXM_1(LDP) As Double
        Dim DXM_2(LDP) As Double
        Dim DXT1(LDP) As Double
        Dim DXT2(LDP) As Double
        Dim DXT3(LDP) As Double
        Dim DXT4(LDP) As Double

        DXM_1(0) = 0
        DXM_2(0) = 1

        ' At each interior support, the balancing moment is split between the span above (DXM_1)
        ' and the span below (DXM_2) in proportion to 1/length. With spans 4 and 5, the weights
        ' are 0.25 and 0.2, so the split is 0.556 and 0.444. The top support's fixed 0 and 1 send
        ' everything into the span below, which leaves the cantilever moment above it untouched.
        For i = 0 To cc_ON
            If i > 0 Then
                DXM_1(i) = (1 / dxx(i - 1)) / (1 / dxx(i - 1) + 1 / dxx(i))
                DXM_2(i) = (1 / dxx(i)) / (1 / dxx(i - 1) + 1 / dxx(i))
            End If
        Next i

        ' The bottom support gets zero for both factors, so its end moment is never rebalanced.
        ' This also replaces whatever the loop above wrote for that index.
        If Place_MostCriticalWL_Node = True Then
            DXM_1(cc_ON) = 0
            DXM_2(cc_ON) = 0
        Else
            DXM_1(LDP) = 0
            DXM_2(LDP) = 0
        End If

        Dim Felement As Double
        Dim FV_TOT As Double
        Dim Elev_Start As Double
        Dim Elev_end As Double
        Dim FE_top As Double
        Dim FE_bott As Double
        Dim Der_WX As Double
        Dim dx_bot As Double
        Dim dx_top As Double

        Try

            ' DXT2(0) is the moment of the load above the top support. Any exception leaves it at
            ' zero.
            DXT2(0) = Mtop_about_i(dx_ct_ON(0), 0, Solver, LineLoadAtNode, UR, MyFEM_BeforeRot, 0, StageNum, RtWall)

        Catch ex As Exception

            DXT2(0) = 0

        End Try

        If Place_MostCriticalWL_Node = False Then

            For i = 0 To cc_ON - 1

                Elev_Start = Solver.RES.EL(dx_ct_ON(i))
                Elev_end = Solver.RES.EL(dx_ct_ON(i + 1))

                FE_top = MyFEM_BeforeRot(dx_ct_ON(i))
                FE_bott = UR(dx_ct_ON(i + 1))

                ' DXT1(i) is the fixed-end moment of span i at its upper support. DXT2(i+1),
                ' filled later from CalculateNormalMomentIntegralTwo, is the same span's moment at
                ' its lower support.
                DXT1(i) = CalculateNormalMomentIntegralOne(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i), dx_ct_ON(i + 1), Solver)
                CalculateMomentIntegralOne(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i), dx_ct_ON(i + 1), Solver, RtWall)

            Next i

        Else

            For i = 0 To cc_ON - 1

                DXT1(i) = CalculateNormalMomentIntegralOne(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i), dx_ct_ON(i + 1), Solver)
                CalculateMomentIntegralOne(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i), dx_ct_ON(i + 1), Solver, RtWall)

            Next i

        End If

        If Place_MostCriticalWL_Node = False Then

            ' There is no span below the bottom support, so its lower-side moment is zero.
            DXT1(LDP) = 0

        Else

            Try

                DXT1(LDP) = Mbot_about_i(dx_ct_ON(LDP), Solver.NodeCount(), Solver, LineLoadAtNode, UR, MyFEM_BeforeRot, 0, StageNum, RtWall)
                Mbot_about_i(dx_ct_ON(LDP), Solver.NodeCount(), Solver, LineLoadAtNode, UR, MyFEM_BeforeRot, 0, StageNum, RtWall)

            Catch ex As Exception

            End Try

        End If

        For i = 1 To LDP
            DXT2(i) = CalculateNormalMomentIntegralTwo(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i - 1), dx_ct_ON(i), Solver)
            CalculateMomentIntegralTwo(Wn, UR, MyFEM_BeforeRot, LineLoadAtNode, dx_ct_ON(i - 1), dx_ct_ON(i), Solver)
        Next i

        ' The first balancing step negates each support's unbalanced sum and shares it out. For
        ' example, DXT2 = 30 and DXT1 = -10 give Felement = 20, then DXT3 = -11.1 and DXT4 = -8.9,
        ' which leaves 18.9 and -18.9 summing to zero.
        For i = 0 To LDP

            Felement = DXT2(i) + DXT1(i)

            DXT3(i) = -DXM_1(i) * Felement
            DXT4(i) = -DXM_2(i) * Felement

            DXT2(i) = DXT2(i) + DXT3(i)
            DXT1(i) = DXT1(i) + DXT4(i)

        Next i

        If Place_MostCriticalWL_Node = False Then

            ' Each pass carries half of every balancing moment to the far end of the same span and
            ' then rebalances the carried amounts. It runs for a fixed 364 passes with no
            ' convergence test. dxra(0) and dxrb(LDP) are never set, so the end supports receive
            ' no carry-over.
            For pp = 1 To 364

                For i = 0 To cc_ON - 1
                    dxra(i + 1) = DXT4(i) / 2
                    dxrb(i) = DXT3(i + 1) / 2

                    DXT2(i + 1) = DXT2(i + 1) + dxra(i + 1)
                    DXT1(i) = DXT1(i) + dxrb(i)
                Next i

                For i = 0 To LDP
                    Felement = dxra(i) + dxrb(i)
                    DXT3(i) = -DXM_1(i) * Felement
                    DXT4(i) = -DXM_2(i) * Felement

                    DXT2(i) = DXT2(i) + DXT3(i)
                    DXT1(i) = DXT1(i) + DXT4(i)
                Next i

            Next pp

        Else

            For pp = 1 To 54

                For i = 0 To cc_ON - 1
                    dxra(i + 1) = DXT4(i) / 2
                    dxrb(i) = DXT3(i + 1) / 2

                    DXT2(i + 1) = DXT2(i + 1) + dxra(i + 1)
                    DXT1(i) = DXT1(i) + dxrb(i)
                Next i

                For i = 0 To cc_ON
                    Felement = dxra(i) + dxrb(i)
                    DXT3(i) = -DXM_1(i) * Felement
                    DXT4(i) = -DXM_2(i) * Felement

                    DXT2(i) = DXT2(i) + DXT3(i)
                    DXT1(i) = DXT1(i) + DXT4(i)
                Next i
            Next pp

        End If

        Try

            ' Everything above the top support is added to it: trapezoidal pressure areas plus
            ' line loads. For example, pressures of 0 and 10 over a 2 m element add 10.
            For i = 0 To dx_ct_ON(0) - 1
                FV_GEO_BOTT(0) = FV_GEO_BOTT(0) + (MyFEM_BeforeRot(i) + UR(i + 1)) * (Solver.RES.EL(i) - Solver.RES.EL(i + 1)) / 2 + LineLoadAtNode(i)
            Next i

            FV_GEO_BOTT(0) = FV_GEO_BOTT(0) + LineLoadAtNode(dx_ct_ON(0))

        Catch ex As Exception

            FV_GEO_BOTT(0) = 0

        End Try

        If Place_MostCriticalWL_Node = True Then

            Try

                For i = dx_ct_ON(cc_ON) To Solver.NodeCount() - 1
                    FV2(cc_ON) = FV2(cc_ON) + (MyFEM_BeforeRot(i) + UR(i + 1)) * (Solver.RES.EL(i) - Solver.RES.EL(i + 1)) / 2 + LineLoadAtNode(i)
                Next i

                FV2(0) = FV2(0) + LineLoadAtNode(dx_ct_ON(cc_ON))

            Catch ex As Exception
            End Try

        End If

        ' Each span is split as a simple beam. FV_GEO_bot is the span's total load, and FV_GEO_top
        ' is its moment about the lower support. Dividing that moment by the span length gives the
        ' upper support's share. For example, a uniform 10 over a span of 4 gives a total of 40
        ' and a moment of 80, so each support takes 20.
        For i = 1 To LDP

            Dim FV_GEO_bot As Double = 0
            Dim FV_GEO_top As Double = 0

            For j = dx_ct_ON(i - 1) To dx_ct_ON(i) - 1
                FV_GEO_bot = FV_GEO_bot + (MyFEM_BeforeRot(j) + UR(j + 1)) * (Solver.RES.EL(j) - Solver.RES.EL(j + 1)) / 2 + LineLoadAtNode(j)
                ' Pressure varies linearly over the element from UR(j+1) at the bottom to
                ' MyFEM_BeforeRot(j) at the top. The FV_GEO_top terms are the exact integral of
                ' pressure times distance from the lower support.
                Der_WX = (MyFEM_BeforeRot(j) - UR(j + 1)) / (Solver.RES.EL(j) - Solver.RES.EL(j + 1))
                dx_bot = Solver.RES.EL(j) - Solver.RES.EL(dx_ct_ON(i))
                dx_top = Solver.RES.EL(j + 1) - Solver.RES.EL(dx_ct_ON(i))
                FV_GEO_top = FV_GEO_top + UR(j + 1) * (dx_bot ^ 2 / 2 - dx_top ^ 2 / 2) + Der_WX * (dx_bot ^ 3 / 3 - dx_top ^ 3 / 3) - Der_WX * (dx_top * dx_bot ^ 2 / 2 - dx_top * dx_top ^ 2 / 2)
                FV_GEO_top = FV_GEO_top + LineLoadAtNode(j) * dx_bot
            Next j

            FV2(i - 1) = (FV_GEO_top) / dxx(i - 1)

            FV_GEO_BOTT(i) = FV_GEO_bot - FV2(i - 1)

        Next i

        If Place_MostCriticalWL_Node = False Then

            ' The continuity correction for each span is the sum of its end moments divided by its
            ' length. It is subtracted at the upper support and added at the lower one, so a sum
            ' of 8 over a span of 4 gives -2 and +2.
            For i = 0 To cc_ON - 1
                FV_TOT = DXT1(i) + DXT2(i + 1)
                dxraa(i) = (-FV_TOT / dxx(i))
                dxrbb(i + 1) = (FV_TOT / dxx(i))
            Next

        Else

            For i = 0 To cc_ON - 1
                FV_TOT = DXT1(i) + DXT2(i + 1)
                dxraa(i) = (-FV_TOT / dxx(i))
                dxrbb(i + 1) = (FV_TOT / dxx(i))
            Next

        End If

        ' Each reaction adds the simple-span share from the span above (FV_GEO_BOTT) and from the
        ' span below (FV2) to the two moment corrections.
        For i = 0 To LDP
            Ra_2(i) = FV_GEO_BOTT(i) + FV2(i) + dxraa(i) + dxrbb(i)
        Next

        ' Ry is written with its sign reversed at each support node and is later read by
        ' Place_Shear.
        For i = 0 To LDP
            Ry(dx_ct_ON(i)) = -Ra_2(i)
        Next i

        ' Receives dy_PileON so each entry of Ra_2 lines up with its entry in Supports.
        RedistributeSharedReactions(dy_PileON, Supports, Ra_2)

        For i = 0 To cc_ON
            ' Each support's reaction is stored on the support object, with Solver.Spacing passed
            ' alongside.
            Place_SupportReaction(Wn, Supports(dy_PileON(i)), Solver.Spacing, Ra_2(i), StageNum, WallIdx, SupportFlag, Fractions, MaxWWDepth, RtWall, Section.ProjectInfo)
        Next

        Place_Shear(Wn, Solver, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, Ry, RtWall)
        Place_Moment(Wn, Solver, Mi, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, RtWall)

        ' Stiffness is set from the final moments Mi before the slope and deflection routines use
        ' it.
        Call WallDesign.SetUpWallEI(Solver, Wn, Mi, WallFixedTop, Section, DirectCast(Section.GetWallSection(WallIdx, m_w), WallDesign.Wall), Section.UseRT_Wall(WallIdx), WallIdx, m_w)

        If Place_MostCriticalWL_Node = False Then

            ' Below the last loaded node, pressures, shears, line loads and moments are zeroed so
            ' slope and deflection see no load there. Nothing is cleared when lastActiveNode is at
            ' or beyond the second-to-last node.
            If lastActiveNode + 1 < Solver.NodeCount() Then

                MyFEM_BeforeRot(lastActiveNode) = 0
                Vj(lastActiveNode) = 0

                For i = lastActiveNode + 1 To Solver.NodeCount()

                    UR(i) = 0
                    MyFEM_BeforeRot(i) = 0
                    Vi(i) = 0
                    Vj(i) = 0
                    LineLoadAtNode(i) = 0
                    Mi(i) = 0

                Next i

            End If

            Place_CantSlope(Wn, Solver, dw, Mi, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, Section.ProjectInfo, RtWall)
            Place_CantDeflections(Wn, Solver, DX, Dy, dw, Mi, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, Section.ProjectInfo, RtWall)

            ' Deflections are realigned from the bottom up: first from lastActiveNode to the
            ' deepest support, then each span in turn, so each span is adjusted after the one
            ' beneath it.
            Reallign_DX(Wn, Solver, lastActiveNode, dx_ct_ON(cc_ON), DX, 0, 0, False, True, False)

            For i = cc_ON To 1 Step -1
                Reallign_DX(Wn, Solver, dx_ct_ON(i), dx_ct_ON(i - 1), DX, 0, 0, False, True, False)
            Next

        Else

            Place_CantSlope(Wn, Solver, dw, Mi, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, Section.ProjectInfo, RtWall)
            Place_CantDeflections(Wn, Solver, DX, Dy, dw, Mi, Vi, Vj, UR, MyFEM_BeforeRot, LineLoadAtNode, Section.ProjectInfo, RtWall)

            Reallign_DX(Wn, Solver, dx_ct_ON(LDP), dx_ct_ON(cc_ON - 1), DX, 0, 0, False, True, True)

            If cc_ON - 1 > 1 Then
                For i = cc_ON - 1 To 1 Step -1
                    Try
                        Reallign_DX(Wn, Solver, dx_ct_ON(i), dx_ct_ON(i - 1), DX, 0, 0, False, True, False)
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
            End If

        End If

        Try

            Dim Sh_Str As Double = 0
            Dim Dim_YM As Double
            Dim WtBack_Def As Double
            Dim WtBack_Len As Double
            Dim WtBack_Thi As Double
            Dim Mpass As Double
            Dim Mrot As Double
            Dim uStress_Soil As EarthPressure.SoilLayer2

            ' Dim_YM is the concrete's g as-is when WallFixedTop is 1, scaled by ProjectInfo.v
            ' when it is 2 or more, and stays 0 otherwise.
            Sh_Str = m_w.Concrete(Section.Walls(WallIdx).TieRods.ConcMatIndex).g

            Select Case WallFixedTop

                Case 1
                    Dim_YM = Sh_Str

                Case Is >= 2
                    Dim_YM = Sh_Str * Section.ProjectInfo.v

            End Select

            ' Fills WtBack_Def, WtBack_Len and WtBack_Thi through its ByRef arguments.
            WallStressCalculator.Calc_RT_Wall_SelfW(Section.Walls(WallIdx).TieRods, WtBack_Def, WtBack_Len, WtBack_Thi, Dim_YM, m_w.GeneralInfo, Section.Walls(WallIdx).MyWall.X)

            uStress_Soil = UnitConversions.SoilAt_XYZ_DS(Wn, Solver.RES.x, Stage.WallBottomActive, Section, BoringData, m_w.Sleeves, Codes, False, Section.UseCustomLineMode, True, True, m_w.Slabs, m_w, 0.0)

            ' Base friction uses BaseDeltaPercent of the soil friction angle. For example, 66.67%
            ' of 30° gives 20°, and tan 20° ≈ 0.364, so a WtBack_Def of 100 gives 36.4.
            Dim DeltaB As Double = WtBack_Def * Math.Tan(RtWall.BaseDeltaPercent / 100 * uStress_Soil.FrictionAngle * Math.PI / 180)
            Dim aB As Double = RtWall.adhesionPer / 100 * uStress_Soil.Cohesion

            ' Sliding resistance is the base friction plus adhesionPer of cohesion times the wall
            ' base and ProjectInfo.w. Both safety checks below receive it.
            Dim Vrbf As Double = (DeltaB + aB * Section.Walls(WallIdx).TieRods.ReturnWallBase(GeometryHelpers.ToRadians(RtWall.BetaWall)) * Section.ProjectInfo.w)

            Dim TEST123 As Double

            If Stage.Use_FS_ROT = True Then

                TEST123 = Vrbf * Solver.RES.EL(CInt(dx_ct_ON(cc_ON) - Stage.WallBottomActive))
                ' Stores the rotation factor in Stage.bn and returns its moment through Mrot.
                Stage.bn = FS_Toe_MULTI(Wn, Solver, Stage, StageNum, dx_ct_ON(cc_ON), LineLoadAtNode, Solver.RES.EL(Solver.RES.bb(Wn)), Mrot, Codes.Cases(CaseIndex).F_WaterDR, Codes.Cases(CaseIndex).F_WaterRES, UseNetWater, Stage.bo, Stage.bp, 0, MessageA, MessageB, SupportFlag, Fractions, IsUnd, RtWall, Section.ProjectInfo, TEST123)

            End If

            If Place_MostCriticalWL_Node = False Then

                If Stage.Use_FS_PAS = True Then

                    ' The passive check receives the bottom support's reaction and node, stores
                    ' its factor in Stage.bq and returns its moment through Mpass.
                    Stage.bq = FS_Toe_MULTI_PAS(Wn, Solver, Stage, StageNum, dx_ct_ON(cc_ON), LineLoadAtNode, Solver.RES.EL(Solver.RES.bb(Wn)), Ra_2(LDP), dx_ct_ON(LDP), Mpass, Codes.Cases(CaseIndex).F_WaterDR, Codes.Cases(CaseIndex).F_WaterRES, UseNetWater, Stage.br, Stage.bs, MessageA, MessageB, SupportFlag, Fractions, IsUnd, Vrbf, RtWall, Section.ProjectInfo, 0)

                End If

            Else

                If Stage.Use_FS_PAS = True Then

                    Dim AbsoluteHALF As Integer = CInt(Int(dx_ct_ON(cc_ON) + Solver.RES.bb(Wn)) / 2)
                    Stage.bq = FS_Toe_MULTI_PAS(Wn, Solver, Stage, StageNum, dx_ct_ON(cc_ON), LineLoadAtNode, Solver.RES.EL(Solver.RES.bb(Wn)), 0, AbsoluteHALF, Mpass, Codes.Cases(CaseIndex).F_WaterDR, Codes.Cases(CaseIndex).F_WaterRES, UseNetWater, Stage.br, Stage.bs + Vrbf, MessageA, MessageB, SupportFlag, Fractions, IsUnd, Vrbf, RtWall, Section.ProjectInfo, 0)

                End If
            End If

            ' With both checks on, the lower factor and the larger moment are kept; with one on,
            ' that check's values are used. With neither on, bm and bl keep their earlier values.
            If Stage.Use_FS_PAS = True And Stage.Use_FS_ROT = True Then

                Stage.bm = Math.Min(Stage.bq, Stage.bn)
                Stage.bl = Math.Max(Mpass, Mrot)

            End If

            If Stage.Use_FS_PAS = True And Stage.Use_FS_ROT = False Then
                Stage.bm = Stage.bq
                Stage.bl = Mpass

            ElseIf Stage.Use_FS_PAS = False And Stage.Use_FS_ROT = True Then
                Stage.bm = Stage.bn

                Stage.bl = Mrot

            End If

            ' bk is true only when the governing factor is at least 1.
            If Stage.bm < 1 Then
                Stage.bk = False
            Else
                Stage.bk = True
            End If

        Catch ex As Exception

            ' Any exception in the block forces bm = 1 and bk = False, even if a factor had
            ' already been written.
            Stage.bm = 1
            Stage.bk = False

        End Try

        If Place_MostCriticalWL_Node = False Then

            ' Mi and Vj are passed the deepest support's node and Vi the node after it. A failure
            ' on Vi is ignored.
            Set_Value(0, dx_ct_ON(LDP), Solver.NodeCount(), Mi)
            Set_Value(0, dx_ct_ON(LDP), Solver.NodeCount(), Vj)

            Try
                Set_Value(0, dx_ct_ON(LDP) + 1, Solver.NodeCount(), Vi)

            Catch ex As Exception

            End Try

        End If

        ' Copies the results into the Wn column for every node from 0 through NodeCount.
        For i = 0 To Solver.NodeCount()
            Solver.RES.ShearI(i, Wn) = Vi(i)
            Solver.RES.ShearJ(i, Wn) = Vj(i)
            Solver.RES.Moment(i, Wn) = Mi(i)
            Solver.DisplacementDx(i, Wn) = DX(i)
        Next

    End Sub

End Module
