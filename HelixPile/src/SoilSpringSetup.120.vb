Imports System.Math

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        Public Shared Sub SetImpactStresses_MyWToW2(ByRef s As Integer, ByRef r1 As WallSolver, ByRef r2 As WallSolver, _
                                             ByRef MyWall1 As StageSettings, ByRef MyWall2 As StageSettings,
                                             ByRef BottomEl As Integer, ByRef ActiveWidth As Double, ByRef msg As String, ByRef MsgEx As String, ByRef msg_shortened As Boolean, _
                                             ByRef paragraph As FractionBuilder, ByRef v As ProjectInfoHelper.ProjectInfo2)
            Dim NetHydrostatic As Double = 0
            Dim WallTopEL As Double = 0
            ' Any exception ends the routine silently through the empty Catch. Spring values
            ' already added before the failure stay in place.
            Try

                ' Node index at the first wall's active bottom. Both sums below stop one node
                ' above it, so the i + 1 index stays inside the summed range.
                Dim iBottom As Integer = WallDesign.Find_iAtEL(r1, MyWall1.WallBottomActive)

                Dim WallBottom As Double
                Dim HeightICDR As Double
                Dim NetPress As Double
                Dim Increment As Double
                Dim i As Integer

                ' BottomEl picks the side. With 1, r1's active springs are read and r2's passive
                ' springs are written. With -1, r1's passive springs are read and r2's active
                ' springs are written. Any other value leaves the sum at 0, so no message is
                ' written and no spring changes.
                If BottomEl = 1 Then
                    For i = r1.RES.bb(s) To iBottom - 1
                        NetHydrostatic += (r1.ActiveSpringsB(i).R(s) + r1.ActiveSpringsA(i + 1).R(s)) * (r1.RES.EL(i) - r1.RES.EL(i + 1)) / 11
                    Next
                End If
                If BottomEl = -1 Then
                    For i = r1.RES.bb(s) To iBottom - 1
                        ' Same trapezoid sum, read from r1's passive springs when BottomEl is -1.
                        NetHydrostatic += (r1.PassiveSpringsB(i).R(s) + r1.PassiveSpringsA(i + 1).R(s)) * (r1.RES.EL(i) - r1.RES.EL(i + 1)) / 11
                    Next
                End If

                ' The second wall's top for the spread is the higher of its two ground surfaces,
                ' but never above its active top.
                Dim WallTopELl2 As Double = Max(MyWall2.GetSurfaceELleft, MyWall2.GetSurfaceELright)
                WallTopELl2 = Min(WallTopELl2, MyWall2.WallTopActive)
                ' A zero sum means nothing to transfer, so the messages and the spring walk are
                ' both skipped.
                If NetHydrostatic <> 0 Then
                    WallBottom = WallTopELl2 - MyWall1.WallBottomActive
                    WallBottom = Max(WallBottom, 0.1)

                    HeightICDR = WallBottom
                    ' Turns the sum into a resultant per unit height times ActiveWidth, and
                    ' Increment turns that into a slope per unit of depth. Example: sum 24/11,
                    ' height 4 and width 1 give NetPress = 11 * (24/11) / 4 = 6 and Increment = 6
                    ' / 4 = 1.5, so a node 2 below the top gains 3.
                    NetPress = 11 * NetHydrostatic / HeightICDR * ActiveWidth
                    Increment = NetPress / HeightICDR

                    'MESSAGES
                    msg &= vbCrLf & MsgEx & " Wall Bottom:" & vbTab & Round(WallBottom, 3) & v.Panel & vbCrLf
                    ' Lines are appended to msg, which belongs to the caller, so repeated calls
                    ' keep adding to the same text.
                    msg &= MsgEx & " Σp1:" & vbTab & Round(NetHydrostatic, 3) & v.Material & "*" & v.Panel & vbCrLf
                    msg &= MsgEx & " Residual water:" & vbTab & Round(ActiveWidth, 3) & " σ1:" & vbTab & vbTab & Round(NetHydrostatic, 3) & "*" & Round(HeightICDR, 3) & " Σp2:" & vbTab & vbTab & Round(NetPress, 3) & v.Grade & vbCrLf
                    msg &= MsgEx & " Wall Height to divide:" & vbTab & Round(Max(WallTopEL - HeightICDR, MyWall2.WallBottomActive), 3) & v.Panel & "  >"
                    ' The structured paragraph is built only for the shortened report; msg is
                    ' filled in both cases.
                    If msg_shortened Then
                        paragraph.Add_SimpleText("Rankine Redistribution:")
                        paragraph.Add_SimpleEqual("Σp", "Σp1" & vbTab & "=", Round(NetHydrostatic, 3), v.Material & vbTab & " =" & vbTab & " p'1*" & v.Panel & vbTab)
                        paragraph.Add_FractionTwoByOne("'= p1*(1-", "1", vbTab & "=", vbTab & vbTab & "/" & vbTab & vbTab, "", "Σp", "Σp1" & vbTab & "=", "", "1'", vbTab & "=", "", Round(NetPress, 3), v.Grade & vbTab)
                        paragraph.Add_TwoParameterSubtract("Bottom", "=" & vbTab, "H'", vbTab & vbTab & vbTab, "1'", vbTab & "=", Round(Max(WallTopEL - HeightICDR, MyWall2.WallBottomActive), 3), v.Panel & vbTab)
                    End If

                    ' The target wall's top depends on the side. Case -1 uses the last point of
                    ' the left surface and case 1 the first point of the right surface, each
                    ' capped by the active top.
                    Select Case BottomEl
                        Case -1

                            WallTopEL = Min(MyWall2.WallTopActive, MyWall2.LeftSurface(MyWall2.LeftSurface.GetUpperBound(0)).Y)
                            ' The walk runs from the node at that top down to the node at the
                            ' second wall's active bottom, both found in r2's node elevations.
                            Dim iBot1Excav As Integer = WallDesign.Find_iAtEL(r2, MyWall2.WallBottomActive)
                            Dim iCurrent As Integer = WallDesign.Find_iAtEL(r2, WallTopEL)
                            ' Each node inside the band (WallTopEL - HeightICDR, WallTopEL] gains
                            ' Increment times its depth below WallTopEL, so the added load grows
                            ' linearly with depth. Interior nodes whose next node is still in the
                            ' band load both element ends A and B. The last node of the walk, a
                            ' node exactly at the band bottom, and the last node before the band
                            ' ends load end A only.
                            For i = iCurrent To iBot1Excav
                                If i = iBot1Excav Then
                                    ' The final node of the walk is loaded only if it still lies
                                    ' within the band.
                                    If r2.RES.EL(i) >= WallTopEL - HeightICDR Then
                                        Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                        r2.ActiveSpringsA(i).R(s) += IncrToAdd
                                    End If
                                ElseIf (i < iBot1Excav) And r2.RES.EL(i + 1) >= WallTopEL - HeightICDR Then
                                    Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                    ' The node must sit at or below the top and strictly above the
                                    ' band bottom. A node above WallTopEL is skipped, but the walk
                                    ' continues.
                                    If r2.RES.EL(i) <= WallTopEL And r2.RES.EL(i) > WallTopEL - HeightICDR Then
                                        r2.ActiveSpringsA(i).R(s) += IncrToAdd
                                        r2.ActiveSpringsB(i).R(s) += IncrToAdd
                                    End If
                                ElseIf r2.RES.EL(i) = WallTopEL - HeightICDR Then
                                    Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                    r2.ActiveSpringsA(i).R(s) += IncrToAdd
                                ElseIf (i < iBot1Excav) And r1.RES.EL(i) >= WallTopEL - HeightICDR And r2.RES.EL(i + 1) < WallTopEL - HeightICDR Then
                                    Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                    r2.ActiveSpringsA(i).R(s) += IncrToAdd
                                    Exit For
                                End If
                                ' Once a node is at or below the band bottom, no node further down
                                ' can gain load, so the walk stops.
                                If r2.RES.EL(i) <= WallTopEL - HeightICDR Then Exit For
                            Next
                        ' Mirror of case -1 for the right-hand side, writing to r2's passive
                        ' springs instead of its active springs.
                        Case 1
                            WallTopEL = Min(MyWall2.WallTopActive, MyWall2.RightSurface(0).Y)
                            Dim iBot1Excav As Integer = WallDesign.Find_iAtEL(r2, MyWall2.WallBottomActive)
                            Dim iCurrent As Integer = WallDesign.Find_iAtEL(r2, WallTopEL)
                            ' Same band rules as the active-side walk above, with the same early
                            ' exit.
                            For i = iCurrent To iBot1Excav
                                If i = iBot1Excav Then
                                    If r2.RES.EL(i) >= WallTopEL - HeightICDR Then
                                        Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                        r2.PassiveSpringsA(i).R(s) += IncrToAdd
                                    End If
                                ElseIf (i < iBot1Excav) And r2.RES.EL(i + 1) >= WallTopEL - HeightICDR Then
                                    If r2.RES.EL(i) <= WallTopEL And r2.RES.EL(i) > WallTopEL - HeightICDR Then
                                        Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                        r2.PassiveSpringsA(i).R(s) += IncrToAdd
                                        r2.PassiveSpringsB(i).R(s) += IncrToAdd
                                    End If
                                ElseIf r2.RES.EL(i) = WallTopEL - HeightICDR Then
                                    Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                    r2.PassiveSpringsA(i).R(s) += IncrToAdd
                                ElseIf (i < iBot1Excav) And r1.RES.EL(i) >= WallTopEL - HeightICDR And r2.RES.EL(i + 1) < WallTopEL - HeightICDR Then
                                    Dim IncrToAdd = (Increment * (WallTopEL - r2.RES.EL(i)))
                                    r2.PassiveSpringsA(i).R(s) += IncrToAdd
                                    Exit For
                                End If
                                If r2.RES.EL(i) <= WallTopEL - HeightICDR Then Exit For
                            Next

                    End Select
                End If

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Computes the same net sum for stage i but returns a pressure diagram through the ByRef
        ''' outputs instead of changing springs. State 1 reads active springs and -1 passive
        ''' springs; other values leave the sum at 0 and the diagram outputs unchanged. The caller
        ''' receives HydrostaticBottom as the diagram top, BottomEL as its bottom, p1Value as the
        ''' signed pressure, plus BottomFieldLine and LineOffset. The empty Catch leaves whatever
        ''' outputs were already set.
        ''' </summary>
        Public Shared Sub SetImpactStresses_MyWToW2(ByRef i As Integer, ByRef r1 As WallSolver, ByRef r2 As WallSolver, _
                                             ByRef MyWall1 As StageSettings, ByRef State As Integer, _
                                             ByRef IncrA As Double, ByRef HydrostaticBottom As Double, ByRef BottomEL As Double, ByRef p1Value As Double, _
                                             ByRef BottomFieldLine As Double, ByRef LineOffset As Double,
                                             ByRef NetLine As RetainingWall, ByRef MyWall2 As StageSettings)
            Dim NetHydrostatic As Double = 0
            Try

                If State = 1 Then
                    ' Here the sum runs to the last element of the spring array, not only to the
                    ' active bottom.
                    For j As Integer = r1.RES.bb(i) To r1.ActiveSpringsA.GetUpperBound(0) - 1
                        NetHydrostatic += (r1.ActiveSpringsB(j).R(i) + r1.ActiveSpringsA(j + 1).R(i)) * (r1.RES.EL(j) - r1.RES.EL(j + 1)) / 11
                    Next
                    ' The field line value at node bb(i) comes from ResultsRa on this side, and
                    ' the offset adds RES.x to the wall width. A failed lookup sets
                    ' BottomFieldLine to 0.
                    Try
                        BottomFieldLine = r1.ResultsRa(r1.RES.bb(i), i)
                        LineOffset = r1.RES.x + NetLine.WallWidth
                    Catch ex As Exception
                        BottomFieldLine = 0
                    End Try
                End If
                If State = -1 Then
                    For j As Integer = r1.RES.bb(i) To r1.PassiveSpringsB.GetUpperBound(0) - 1
                        NetHydrostatic += (r1.PassiveSpringsB(j).R(i) + r1.PassiveSpringsA(j + 1).R(i)) * (r1.RES.EL(j) - r1.RES.EL(j + 1)) / 11
                    Next
                    Try
                        ' On the passive side the field line comes from AtRestV, and the offset is
                        ' the wall width alone.
                        BottomFieldLine = r1.AtRestV(r1.RES.bb(i), i)
                        LineOffset = NetLine.WallWidth
                    Catch ex As Exception
                        BottomFieldLine = 0
                    End Try
                End If
                ' Node index from Find_iExc, clamped into 0..NodeCount before it indexes the
                ' elevation array.
                Dim jjj As Integer = Find_iExc(r1, MyWall1)
                jjj = Max(jjj, 0)
                jjj = Min(jjj, r1.NodeCount)
                ' Spread height from that node down to the active bottom, at least 0.1. Example:
                ' EL 12 over a bottom of 9 gives 3, while EL 9 over a bottom of 9.5 gives 0.1.
                Dim ForMaxEL2 As Double = Max(r1.RES.EL(jjj) - MyWall1.WallBottomActive, 0.1)

                ' Same scaling as the spring version, with IncrA in the role of the width.
                ' Example: a sum of 24/11 over a height of 3 with IncrA 1 gives 11 * (24/11) / 3 =
                ' 8.
                Dim NetPress = (11 * NetHydrostatic / ForMaxEL2 * IncrA)
                Dim Increment As Double = NetPress / ForMaxEL2

                ' The diagram hangs from the second wall's top on the matching surface and spans
                ' ForMaxEL2 downward. p1Value is negated for State 1 and kept positive for -1.
                Select Case State
                    Case -1
                        Dim WallTopE2 As Double = Min(MyWall2.WallTopActive, MyWall2.GetSurfaceELleft)
                        HydrostaticBottom = WallTopE2
                        BottomEL = WallTopE2 - ForMaxEL2
                        p1Value = NetPress
                    Case 1
                        Dim WallTopE2 As Double = Min(MyWall2.WallTopActive, MyWall2.GetSurfaceELright)
                        HydrostaticBottom = WallTopE2
                        BottomEL = WallTopE2 - ForMaxEL2
                        p1Value = -NetPress

                End Select
            Catch
            End Try
        End Sub

        ' DIAMETRIKI
        Public Shared Sub CalculateImpactStresses(ByVal i As Integer, ByRef ListOfResults As List(Of SoilReinforcement.Support), _
                                         ByRef ExcavStageData As List(Of EarthPressure.SoilLayer2),
                                         ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef evaluations As SoilCodeSet, ByRef DesignSets As SummaryTableBuilder.DesignSection,
                                         ByRef msgbox As TextBox,
                                         ByRef ErrorStage() As Integer, ByRef TotalErrors As Integer,
                                         ByRef ErrorWalls As TextBox, ByRef loadingBar As ProgressBar,
                                         ByRef FirstExc As Integer, ByRef generate_elastoplastic_excavationOFFLINE As Boolean,
                                         ByRef specialmessage As String, ByRef MainSectionPreview As FormMainNew,
                                         ByRef DoExport As Boolean, ByRef TotalSteps As Integer, ByRef AffectedWalls As List(Of Integer), ByRef e5 As LogFile, ByRef e6 As ProjectModel)
            ' For each wall index in AffectedWalls, runs the pairwise check with its left
            ' neighbour and then its right neighbour. Walls are indexed 0 to NumberOfWalls, so
            ' wall 0 gets no left pair and wall NumberOfWalls no right pair. Example:
            ' NumberOfWalls 3 and AffectedWalls {2} give the pairs (1, 2) and (2, 3). A pair
            ' shared by two listed walls is processed twice.
            Dim NumberOfWalls = DesignSets.GetNumberOfWalls
            ' Marks each listed wall. The array has NumberOfWalls + 1 entries, one per wall index.
            Dim BooleanCalculateWall_lola(NumberOfWalls) As Boolean
            Dim iWall As Integer = -1
            ' iWall starts at -1 and is incremented before use, so the first pass reads item 0.
            ' The loop ends once the list is exhausted.
            Do While iWall <= NumberOfWalls
                iWall += 1
                If iWall > AffectedWalls.Count - 1 Then Exit Do
                Dim wall = AffectedWalls.Item(iWall)
                BooleanCalculateWall_lola(wall) = True
                Dim prev_iWall As Integer = wall - 1
                Dim next_iWall = wall + 1
                If prev_iWall >= 0 Then
                    CalculateImpactStresses(i, ListOfResults, ExcavStageData,
                                project, evaluations, DesignSets,
                                msgbox, ErrorStage, TotalErrors,
                                ErrorWalls, loadingBar,
                                FirstExc, generate_elastoplastic_excavationOFFLINE,
                                 specialmessage, MainSectionPreview, DoExport, TotalSteps, prev_iWall, wall, e5, e6)
                End If
                If next_iWall <= NumberOfWalls Then
                    CalculateImpactStresses(i, ListOfResults, ExcavStageData,
                               project, evaluations, DesignSets,
                               msgbox, ErrorStage, TotalErrors,
                               ErrorWalls, loadingBar,
                               FirstExc, generate_elastoplastic_excavationOFFLINE,
                                specialmessage, MainSectionPreview, DoExport, TotalSteps, wall, next_iWall, e5, e6)
                End If
            Loop

        End Sub

        ' ANAMESA DUO TOIXON
        Public Shared Sub CalculateImpactStresses(ByVal i As Integer, ByRef ListOfResults As List(Of SoilReinforcement.Support), _
                                         ByRef ExcavStageData As List(Of EarthPressure.SoilLayer2),
                                         ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef evaluations As SoilCodeSet, ByRef DesignSets As SummaryTableBuilder.DesignSection,
                                         ByRef msgbox As TextBox,
                                         ByRef ErrorStage() As Integer, ByRef TotalErrors As Integer,
                                         ByRef ErrorWalls As TextBox, ByRef loadingBar As ProgressBar,
                                         ByRef FirstExc As Integer, ByRef generate_elastoplastic_excavationOFFLINE As Boolean,
                                         ByRef specialmessage As String, ByRef MainSectionPreview As FormMainNew,
                                         ByRef DoExport As Boolean, ByRef TotalSteps As Integer, ByVal WallLeft As Integer,
                                         ByVal WallRight As Integer, ByRef e5 As LogFile, ByRef e6 As ProjectModel)

            Dim ph As Double = 0
            ' ErrorStage is replaced on every call with GetNumberOfStages + 1 entries, so after
            ' the driver runs it holds only the last pair's results. Each entry stays -1 unless a
            ' transfer is found at that stage.
            ReDim ErrorStage(DesignSets.GetNumberOfStages)
            Dim iStageRight As Integer

            ' One FractionBuilder is shared by all stages of this pair, so its content accumulates
            ' across the loop.
            Dim SpecMsg As FractionBuilder = New FractionBuilder
            Dim WriteToLogFile As Boolean
            For iStageRight = 0 To DesignSets.GetNumberOfStages
                ErrorStage(iStageRight) = -1
                ph = 0
                ' Reset to True for each stage, because the branch taken below depends on the
                ' value it holds after SteppedWalls_ImpactFactor returns.
                WriteToLogFile = True
                Dim msg As String = vbCrLf

                ' ph is the factor for this stage between the left and right walls; only a
                ' positive value leads to any change.
                ph = SteppedWalls_ImpactFactor( _
                    iStageRight, DesignSets.Walls(WallLeft).MyWall, DesignSets.Walls(WallRight).MyWall, _
                    DesignSets.Walls(WallLeft).Stages(iStageRight), DesignSets.Walls(WallRight).Stages(iStageRight), _
                    WriteToLogFile, msg, specialmessage, False, SpecMsg, e6.GeneralInfo)

                ' When the flag stays True, the right wall's stage is marked for spring
                ' recalculation and ErrorStage records the left wall. With multiple codes,
                ' combination i is set with 0 when springs are used or 3 for conventional
                ' analysis. Springs take precedence when both are enabled.
                If WriteToLogFile And ph > 0 Then
                    ' The message is logged only when a log file is supplied.
                    If Not e5 Is Nothing Then
                        e5.WriteMSG(msg)
                    End If
                    ErrorStage(iStageRight) = WallLeft

                    DesignSets.Walls(WallRight).Stages(iStageRight).SpringIsCalculated = False
                    If DesignSets.Walls(WallRight).Stages(iStageRight).UseMultipleCodes Then
                        If DesignSets.UseSprings Then
                            DesignSets.Walls(WallRight).Stages(iStageRight).Mult_CodesIsIncludedSet(i, 0)
                        ElseIf DesignSets.UseConventional Then
                            DesignSets.Walls(WallRight).Stages(iStageRight).Mult_CodesIsIncludedSet(i, 3)
                        End If
                    End If
                End If

                ' When the flag comes back False, the roles swap: the left wall's stage is reset
                ' and ErrorStage records the right wall.
                If Not WriteToLogFile And ph > 0 Then
                    If Not e5 Is Nothing Then
                        e5.WriteMSG(msg)
                    End If
                    DesignSets.Walls(WallLeft).Stages(iStageRight).SpringIsCalculated = False
                    ErrorStage(iStageRight) = WallRight
                    If DesignSets.Walls(WallLeft).Stages(iStageRight).UseMultipleCodes Then
                        If DesignSets.UseSprings Then
                            DesignSets.Walls(WallLeft).Stages(iStageRight).Mult_CodesIsIncludedSet(i, 0)
                        ElseIf DesignSets.UseConventional Then
                            DesignSets.Walls(WallLeft).Stages(iStageRight).Mult_CodesIsIncludedSet(i, 3)
                        End If
                    End If

                End If

            Next

        End Sub

    End Class

End Module
