Partial Module SoilSpringSetup

    ''' <summary>
    ''' Multiplies the spring values R for equation EQNo at the nodes from StartNode to the last
    ''' node by a factor, on the active side or the passive side depending on Method_L. When
    ''' CalcExcel is set it also appends equation lines to eqs_L that show the factor and the
    ''' resulting values.
    ''' </summary>
    Public Sub Conventional_MultiplDrivingPressuresBelowNode(ByRef tS As WallAnalysis.WallSolver,
                                                                    ByRef EQNo As Integer, ByRef Method_L As Integer, ByRef alphaPP_L As Double, ByRef StartNode As Integer,
                                                                    ByRef CalcExcel As Boolean,
                                                                    ByRef eqs_L As FormulaFormatting.FractionBuilder, ByRef attrs As ProjectInfoHelper.ProjectInfo2)


        ' Both factors start at the default from BinaryResources.GetDouble(9), and only one of
        ' them is replaced below. The side that is not selected is therefore never scaled by the
        ' caller's value.
        Dim alphaPP_L1 As Double = BinaryResources.GetDouble(9)
        Dim alphaPP_L2 As Double = BinaryResources.GetDouble(9)
        Dim i As Int32

        ' Method_L = -1 sends the caller's factor to the active side, and a value equal to
        ' BinaryResources.GetInt(0) sends it to the passive side. For example, Method_L = -1 with
        ' alphaPP_L = 1.5 gives alphaPP_L1 = 1.5 while alphaPP_L2 keeps the default.
        Select Case Method_L
            Case -1
                alphaPP_L1 = alphaPP_L

                ' The equation line is written only when the factor differs from the default. A
                ' default factor is applied silently.
                If CalcExcel And alphaPP_L <> BinaryResources.GetDouble(9) Then
                    eqs_L.Add_SimpleEqual(TextDecoder.Decode("", 57492), "=", Math.Round(alphaPP_L, BinaryResources.GetInt(2)), "")

                End If


            Case BinaryResources.GetInt(0)
                alphaPP_L2 = alphaPP_L

                If CalcExcel And alphaPP_L <> BinaryResources.GetDouble(9) Then
                    eqs_L.Add_SimpleEqual(TextDecoder.Decode("", 60787), "=", Math.Round(alphaPP_L, BinaryResources.GetInt(2)), "")
                End If
        End Select


        Try



            ' The last index of ActiveSpringsA, in the dimension given by
            ' BinaryResources.GetInt(1), bounds every loop below, including the loops over the
            ' passive arrays.
            Dim C_yyy2 As Int32 = tS.ActiveSpringsA.GetUpperBound(BinaryResources.GetInt(1))

            ' With StartNode at or past the last index nothing is scaled. For example, StartNode =
            ' 10 with an upper bound of 10 exits, even though the loop would cover one node.
            If StartNode >= C_yyy2 Then
                Exit Sub
            End If


            ' pL1 and pL2 hold the soil index of the last node written to eqs_L. The value -1
            ' means nothing has been written yet.
            Dim pL1 As Integer = -1
            Dim pL2 As Integer = -1

            If Not CalcExcel Then

                'Yes: multiply

                Select Case Method_L

                    ' This test is not the same as the first Select Case. A Method_L value that
                    ' matched neither case there still reaches one of these branches and scales by
                    ' the default factor.
                    Case Is <= BinaryResources.GetInt(1)

                        For i = StartNode To C_yyy2

                            ' The values are scaled in place, so a second call compounds. A factor
                            ' of 1.2 applied twice leaves R at 1.44 times its original value.
                            tS.ActiveSpringsA(i).R(EQNo) *= alphaPP_L1
                            tS.ActiveSpringsB(i).R(EQNo) *= alphaPP_L1

                        Next


                    Case Else

                        For i = StartNode To C_yyy2

                            tS.PassiveSpringsA(i).R(EQNo) *= alphaPP_L2
                            tS.PassiveSpringsB(i).R(EQNo) *= alphaPP_L2


                        Next



                End Select

            Else

                'No
                Select Case Method_L
                    Case Is <= BinaryResources.GetInt(1)

                        ' The StartNode line is written before the loop. It shows the R of
                        ' ActiveSpringsB at StartNode as it stands before any node is scaled here.
                        eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60267) & Math.Round(tS.RES.EL(StartNode), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58148), Math.Round(alphaPP_L1, BinaryResources.GetInt(2)), "",
                                                      Math.Round(tS.ActiveSpringsB(StartNode).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))

                        ' The soil index of the StartNode B spring seeds the comparison, so the
                        ' next line written depends on the soil index at later nodes.
                        pL1 = tS.ActiveSpringsB(StartNode).SoilIndex(EQNo)

                        ' The loop starts at StartNode plus the offset from
                        ' BinaryResources.GetInt(0), because the StartNode line was already
                        ' written above.
                        For i = StartNode + BinaryResources.GetInt(0) To C_yyy2

                            tS.ActiveSpringsA(i).R(EQNo) *= alphaPP_L1
                            tS.ActiveSpringsB(i).R(EQNo) *= alphaPP_L1

                            ' Scaling happens for every node in the range, but equation lines are
                            ' added only when the factor is not the default.
                            If alphaPP_L1 <> BinaryResources.GetDouble(9) Then

                                ' In VB, And binds tighter than Or, so this reads as (soil index
                                ' test And AtRestV above the threshold) Or last node. The last
                                ' node therefore always gets a line, regardless of its soil index.
                                If (If(tS.ActiveSpringsA(i).SoilIndex(EQNo) = pL1, 1, 0) = BinaryResources.GetInt(1)) And tS.AtRestV(i, EQNo) > BinaryResources.GetDouble(8) Or i = C_yyy2 Then
                                    eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60267) & Math.Round(tS.RES.EL(i), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58148), Math.Round(alphaPP_L1, BinaryResources.GetInt(2)), "",
                                                      Math.Round(tS.ActiveSpringsA(i).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))
                                    ' The B-spring test that follows compares against the soil
                                    ' index just written, not against the index carried in from
                                    ' earlier nodes.
                                    pL1 = tS.ActiveSpringsA(i).SoilIndex(EQNo)

                                End If

                                ' This B-spring line has no last-node clause. It appears only when
                                ' the soil index and the AtRestV tests both pass.
                                If (If(tS.ActiveSpringsB(i).SoilIndex(EQNo) = pL1, 1, 0) = BinaryResources.GetInt(1)) And tS.AtRestV(i, EQNo) > BinaryResources.GetDouble(8) Then
                                    eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60267) & Math.Round(tS.RES.EL(i), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58148), Math.Round(alphaPP_L1, BinaryResources.GetInt(2)), "",
                                                                                Math.Round(tS.ActiveSpringsB(i).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))
                                    pL1 = tS.ActiveSpringsB(i).SoilIndex(EQNo)

                                End If


                            End If


                        Next


                    Case BinaryResources.GetInt(0)


                        ' The passive branch mirrors the active one. It writes the StartNode line
                        ' from PassiveSpringsB and then seeds pL2 from PassiveSpringsA at the same
                        ' node.
                        eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59299) & Math.Round(tS.RES.EL(StartNode), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62277), Math.Round(alphaPP_L2, BinaryResources.GetInt(2)), "",
                                                              Math.Round(tS.PassiveSpringsB(StartNode).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))

                        pL2 = tS.PassiveSpringsA(StartNode).SoilIndex(EQNo)

                        For i = StartNode + BinaryResources.GetInt(0) To C_yyy2

                            tS.PassiveSpringsA(i).R(EQNo) *= alphaPP_L2
                            tS.PassiveSpringsB(i).R(EQNo) *= alphaPP_L2

                            If alphaPP_L2 <> BinaryResources.GetDouble(9) Then

                                ' Here the threshold test reads ResultsRa, whereas the active
                                ' branch reads AtRestV. The last node again forces a line through
                                ' the Or.
                                If (If(tS.PassiveSpringsA(i).SoilIndex(EQNo) = pL2, 1, 0) = BinaryResources.GetInt(1)) And tS.ResultsRa(i, EQNo) > BinaryResources.GetDouble(8) Or i = C_yyy2 Then
                                    eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59299) & Math.Round(tS.RES.EL(i), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62277), Math.Round(alphaPP_L2, BinaryResources.GetInt(2)), "",
                                                           Math.Round(tS.PassiveSpringsA(i).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))
                                    pL2 = tS.PassiveSpringsA(i).SoilIndex(EQNo)

                                End If

                                If (If(tS.PassiveSpringsB(i).SoilIndex(EQNo) = pL2, 1, 0) = BinaryResources.GetInt(1)) And (If(If((tS.ResultsRa(i, EQNo) > BinaryResources.GetDouble(8)) And BinaryResources.GetInt(1) = 0, -1, 0) = BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1)) Then
                                    eqs_L.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59299) & Math.Round(tS.RES.EL(i), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57369), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62277), Math.Round(alphaPP_L2, BinaryResources.GetInt(2)), "",
                                                                                Math.Round(tS.PassiveSpringsB(i).R(EQNo), BinaryResources.GetInt(2)), attrs.Grade & TextDecoder.Decode("", 58053))

                                    pL2 = tS.PassiveSpringsA(i).SoilIndex(EQNo)


                                End If


                            End If
                        Next


                End Select

            End If

        Catch ex As Exception


        End Try


    End Sub



    ''' <summary>
    ''' Runs the free-earth and/or fixed-earth cantilever analysis for stage T. It keeps the RT-wall
    ''' depth and elevation settings of T unchanged across those runs and finally recomputes
    ''' T.CodeSettings.
    ''' </summary>
    Public Sub Cantilever_Conventional(ByVal CalcLevel As Integer, ByRef s As WallAnalysis.WallSolver, ByRef T As StageListHelpers.StageSettings, ByRef Fixlist As StageListHelpers.StageSettings, ByRef gr As FlowBoundaryHelpers.AnalysisOptions, ByRef gp As BoringHelpers.Boring,
                              ByVal step1_H As Integer, ByVal Step2_FirstCalcMainPile As Integer, ByRef Step3_ToeLevel As Integer, ByVal loadcaseGlobal As Integer,
                              ByRef excav_infos As List(Of EarthPressure.SoilLayer2), ByRef subsoil As SoilCodeDefaults.SoilCodeSet,
                              ByRef waterT As SummaryTableBuilder.DesignSection,
                              ByRef Steel_possible As Boolean, ByRef Statik_Designmodel As Double, ByRef errMsg As String, ByRef TextboxStatik_OUT_Designmodel As System.Windows.Forms.TextBox,
                              ByRef CalcBothWaterPressures As Boolean, ByRef Endanker_Nodes As String, ByRef CalcEndAnker As Boolean,
                              ByRef eqs_L As FormulaFormatting.FractionBuilder, ByRef mainForm As HelixPile.FormMainNew,
                              ByRef CalcDiaphragm As Boolean,
                              ByRef attrs As WallAnalysis.RetainingWall,
                              ByRef logFile As FileUtilities.LogFile,
                              ByRef Statik As CountryLookup.ProjectModel)

        ' These locals copy the RT-wall fields of T on entry. They are filled only when UseRT_Wall
        ' is set, and they are written back at the end under the same condition.
        Dim CurrentRTWallFollowerdist As Double
        Dim CurrentRTfixWallFollowerdist As Double
        Dim currcantibottom As Double
        Dim currcantisteel As Double
        Dim currFooting As Boolean

        If attrs.UseRT_Wall Then
            CurrentRTWallFollowerdist = T.RTWall_DepthFollowerDist
            CurrentRTfixWallFollowerdist = T.RTWall_DepthFollowerDist_Fix
            currcantibottom = T.Cantilever_EL_bottomwall
            currcantisteel = T.Cantilever_EL_Start_Steel_Pile
            currFooting = T.HasFooting
        End If


        ' When both modes are requested, the fixed-earth solve wins. Because T is passed ByRef,
        ' the caller's stage keeps FreeEarth = False afterwards.
        If T.FreeEarth = True And T.FixedEarth = True Then

            T.FreeEarth = False

        End If


        If T.FreeEarth Then

            ' Logging is optional, and a Nothing logFile just skips the message.
            If logFile IsNot Nothing Then
                logFile.WriteMSG("Freier Erdauflagerpunkt")
            End If

            Cantilever_FreeEarth(CalcLevel, s, T, gr, gp, step1_H, Step2_FirstCalcMainPile, Step3_ToeLevel, loadcaseGlobal,
                                   waterT, subsoil, BinaryResources.GetInt(1), Steel_possible, Statik_Designmodel, errMsg, Endanker_Nodes, CalcEndAnker, eqs_L, attrs, Statik)

            ' The pile reduction runs only after a free-earth solve, and only when T.Interact is
            ' set. The fixed-earth path never calls it here.
            If T.Interact Then

                Dim interact_L As New RoweCalculations.PileReduction

                interact_L.ApplyRowesMethod_Cantilever(s, CalcLevel, T, loadcaseGlobal, waterT, Statik.Sleeves)
            End If
        End If


        ' This test reads FreeEarth and FixedEarth as they stand after the reconciliation above,
        ' so at most one of the two solves runs unless the free-earth call itself sets FixedEarth.
        If T.FixedEarth Then


            If logFile IsNot Nothing Then
                logFile.WriteMSG("Festgehaltener Erdauflagerpunkt")
            End If


            Cantilever_FixedEarth(CalcLevel, s, T, Fixlist, gr, gp, step1_H, Step2_FirstCalcMainPile, Step3_ToeLevel, loadcaseGlobal,
                                  excav_infos, subsoil, waterT, BinaryResources.GetInt(1), Steel_possible,
                                  Statik_Designmodel, errMsg, TextboxStatik_OUT_Designmodel, CalcBothWaterPressures, Endanker_Nodes,
                                  CalcEndAnker, eqs_L, mainForm, CalcDiaphragm, attrs, logFile, Statik)

        End If


        ' The saved values are restored so that changes the solves made to these fields of T do
        ' not outlast this call.
        If attrs.UseRT_Wall Then
            T.RTWall_DepthFollowerDist = CurrentRTWallFollowerdist
            T.RTWall_DepthFollowerDist_Fix = CurrentRTfixWallFollowerdist
            T.Cantilever_EL_bottomwall = currcantibottom
            T.Cantilever_EL_Start_Steel_Pile = currcantisteel
            T.HasFooting = currFooting
        End If


        ' CodeSettings is recomputed from the subsoil case selected by BinaryResources.GetInt(1)
        ' whichever mode ran. It replaces any value a solve left in T.
        T.CodeSettings = SetMinToeFSrequirements(subsoil.Cases(BinaryResources.GetInt(1)), BinaryResources.GetInt(0) <> 0)

    End Sub


End Module
