' Builds the lateral pressure values held in the wall solver's spring sets for one stage column.
' Drive_PlaceTrapezoidalPressures lays a flat or trapezoidal band on the active springs (L_R = -1)
' or the passive springs (L_R = 1). Drive_Peck fills the band between nodes RES.bc and RES.bb from
' Ppeck and builds report text in ssTitle and FEMMcl. Both methods write only their column of each
' spring's R array, zero the nodes above the band, and carry a floor value down to XC.NodeCount
' below it. Drive_Peck calls Drive_Ka before it reads the pressure integrals that set its scaling
' factor.
Imports DeepEx2.CalculationPhase

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Writes a pressure of size PressFinal into column indexPt of the spring set chosen by L_R,
    ''' over nodes HPres to HPresTopLast; an L_R other than -1 or 1 changes nothing. PressTopSlope
    ''' and PressBottSlope are depth lengths below EL(HPres) over which the value ramps up from zero
    ''' and back down, and PressBott is the depth where the lower ramp ends.
    ''' </summary>
    Public Sub Drive_PlaceTrapezoidalPressures(ByRef indexPt As Integer, ByRef L_R As Integer, ByRef XC As WallAnalysis.WallSolver, ByRef HPres As Integer, ByRef HPresTopLast As Integer, ByRef PressBott As Double, ByRef PressTopSlope As Double, ByRef PressBottSlope As Double, ByRef PressFinal As Double)
        Dim i As Integer
        Dim LocalTemp As Double
        If L_R = -1 Then
            ' Clears the active springs from node 0 through node RES.bc, so nothing acts above
            ' that node.
            For i = 0 To XC.RES.bc(indexPt)
                XC.ActiveSpringsA(i).R(indexPt) = 0
                XC.ActiveSpringsB(i).R(indexPt) = 0
            Next

            If PressTopSlope > 0 Or PressBottSlope > 0 Then
                For i = HPres To HPresTopLast
                    ' LocalTemp is the depth of node i below the band's top node HPres.
                    LocalTemp = XC.RES.EL(HPres) - XC.RES.EL(i)
                    ' With PressFinal 30 and a top ramp of 2, depth 1 gives 30*1/2 = 15. With
                    ' PressBott 10 and a bottom ramp of 2, depth 9 gives 30*(10-9)/2 = 15, because
                    ' the numerator reduces to PressBott minus depth. Depths between the ramps get
                    ' the full 30. The top ramp is tested first, so it wins where the two ramps
                    ' overlap.
                    If LocalTemp <= PressTopSlope And PressTopSlope > 0 Then XC.ActiveSpringsA(i).R(indexPt) = PressFinal * LocalTemp / PressTopSlope Else If LocalTemp >= (PressBott - PressBottSlope) And PressBottSlope > 0 Then XC.ActiveSpringsA(i).R(indexPt) = PressFinal * (PressBottSlope + (PressBott - PressBottSlope - LocalTemp)) / PressBottSlope Else XC.ActiveSpringsA(i).R(indexPt) = PressFinal
                    ' The B entry of the last band node is left alone here, so the floor step
                    ' below decides it.
                    If i < HPresTopLast Then XC.ActiveSpringsB(i).R(indexPt) = XC.ActiveSpringsA(i).R(indexPt)
                Next i
                ' Forces zero at the A entry of node RES.bc, whatever the ramp gave there.
                XC.ActiveSpringsA(XC.RES.bc(indexPt)).R(indexPt) = 0
            Else

                ' Without ramps, the constant band starts at node RES.bc rather than HPres.
                For i = XC.RES.bc(indexPt) To HPresTopLast
                    XC.ActiveSpringsA(i).R(indexPt) = PressFinal
                    XC.ActiveSpringsB(i).R(indexPt) = XC.ActiveSpringsA(i).R(indexPt)
                Next i
                XC.ActiveSpringsA(XC.RES.bc(indexPt)).R(indexPt) = 0
            End If

            ' Nodes below the band get PressFinal as a floor and keep any larger value already
            ' stored. This step is skipped when the band ends on the last node or one node above
            ' it.
            If HPresTopLast + 1 < XC.NodeCount Then

                ' The last band node's B entry is raised to the floor only when RES.bb for this
                ' column is positive.
                If XC.RES.bb(indexPt) > 0 Then XC.ActiveSpringsB(HPresTopLast).R(indexPt) = Math.Max(PressFinal, XC.ActiveSpringsB(HPresTopLast).R(indexPt))
                For i = HPresTopLast + 1 To XC.NodeCount
                    XC.ActiveSpringsA(i).R(indexPt) = Math.Max(PressFinal, XC.ActiveSpringsA(i).R(indexPt))
                    XC.ActiveSpringsB(i).R(indexPt) = Math.Max(PressFinal, XC.ActiveSpringsB(i).R(indexPt))
                Next
            End If
            ' The active side zeroes the bottom node's B entry even when the floor step was
            ' skipped.
            XC.ActiveSpringsB(XC.NodeCount).R(indexPt) = 0
        End If

        If L_R = 1 Then
            ' The passive side clears through HPres instead of RES.bc, so HPres is the band top
            ' here.
            For i = 0 To HPres
                XC.PassiveSpringsA(i).R(indexPt) = 0
                XC.PassiveSpringsB(i).R(indexPt) = 0
            Next i
            If PressTopSlope > 0 Or PressBottSlope > 0 Then

                For i = HPres To HPresTopLast
                    LocalTemp = XC.RES.EL(HPres) - XC.RES.EL(i)
                    If LocalTemp <= PressTopSlope And PressTopSlope > 0 Then XC.PassiveSpringsA(i).R(indexPt) = PressFinal * LocalTemp / PressTopSlope Else If LocalTemp >= (PressBott - PressBottSlope) And PressBottSlope > 0 Then XC.PassiveSpringsA(i).R(indexPt) = PressFinal * (PressBottSlope + (PressBott - PressBottSlope - LocalTemp)) / PressBottSlope Else XC.PassiveSpringsA(i).R(indexPt) = PressFinal
                    If i < HPresTopLast Then XC.PassiveSpringsB(i).R(indexPt) = XC.PassiveSpringsA(i).R(indexPt)
                Next i


                ' Zeroes the A entry of the top node, and of the bottom node when a bottom ramp
                ' exists, so both ramp ends meet zero.
                XC.PassiveSpringsA(HPres).R(indexPt) = 0
                If PressBottSlope > 0 Then XC.PassiveSpringsA(HPresTopLast).R(indexPt) = 0

            Else

                For i = HPres To HPresTopLast
                    XC.PassiveSpringsA(i).R(indexPt) = PressFinal
                    XC.PassiveSpringsB(i).R(indexPt) = XC.PassiveSpringsA(i).R(indexPt)
                Next i

                XC.PassiveSpringsA(HPres).R(indexPt) = 0


            End If

            If HPresTopLast + 1 < XC.NodeCount Then

                If HPresTopLast > 0 Then XC.PassiveSpringsB(HPresTopLast).R(indexPt) = Math.Max(PressFinal, XC.PassiveSpringsB(HPresTopLast).R(indexPt))
                ' The loop starts at HPresTopLast but raises A only below it, which keeps an A
                ' entry zeroed by the bottom ramp; B is raised at every node.
                For i = HPresTopLast To XC.NodeCount
                    If i > HPresTopLast Then XC.PassiveSpringsA(i).R(indexPt) = Math.Max(PressFinal, XC.PassiveSpringsA(i).R(indexPt))
                    XC.PassiveSpringsB(i).R(indexPt) = Math.Max(PressFinal, XC.PassiveSpringsB(i).R(indexPt))
                Next
                ' Unlike the active side, the passive side zeroes the bottom B entry only when the
                ' floor step ran.
                XC.PassiveSpringsB(XC.NodeCount).R(indexPt) = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills column i between node RES.bc(i), the band top, and node RES.bb(i) with values from
    ''' Ppeck: active springs for L_R = -1, passive springs for L_R = 1. At report points Ppeck is
    ''' called a second time with the flag True, and that call's return value is discarded.
    ''' </summary>
    Public Sub Drive_Peck(ByVal i As Integer, ByRef XC As WallAnalysis.WallSolver, ByVal L_R As Integer, ByRef TotalActivePressure As Double, ByRef PartialPressure As Boolean, ByRef ssTitle As String, ByRef ss2 As String, ByRef WaterPresFromFile As Boolean, ByRef ExtMapValue As Double, ByRef FEMMcl As FormulaFormatting.FractionBuilder, ByRef vFrictAngle As List(Of EarthPressure.SoilLayer2), ByRef GeoIdMat As ProjectInfoHelper.ProjectInfo2, ByRef VanCod As Integer)
        Dim JVaria As Integer
        Dim HLocal, valveInt, ActivePressPeck, SBB As Double
        Dim AA As Integer
        Dim ss1 As String
        Dim HEXC As Double
        Dim PPeck1 As Double
        Dim PressValue As Double
        Dim distBetwpeck As Integer
        ' AA holds the last reported soil index; starting at -1 makes the first band node always
        ' reported.
        AA = -1
        ' IntIntAttiveD scales every Ppeck call and stays 1 unless one of the two cases below
        ' changes it.
        Dim IntIntAttiveD As Double = 1
        ssTitle = ssTitle & ss2 & MSG(63002)
        Call Drive_Ka(i, XC, L_R)

        ' ExtMapValue goes to Math.Sin, so it is read in radians; zero leaves the factor at 1.
        If WaterPresFromFile = True And ExtMapValue <> 0 Then IntIntAttiveD = 1 + Math.Sin(ExtMapValue)

        Dim valvesommaT, valvesommap As Double
        Dim BottIndex As Integer = XC.RES.bb(i)
        valvesommaT = 0
        valvesommap = 0

        If WaterPresFromFile = False Then
            ' Without file water pressure, the factor is the integrated active pressure divided by
            ' the integrated Rankine active pressure from node 0 to RES.bb(i): 120 over 100 gives
            ' 1.2. A Rankine integral of zero or less keeps the factor at 1 and avoids a divide by
            ' zero.
            valvesommaT = Integrate_ActivePressures(XC, i, 0, BottIndex, L_R)
            valvesommap = IntegrateCalculate_ActiveRankinePressures(XC, i, 0, BottIndex, L_R)
            If valvesommap > 0 Then IntIntAttiveD = valvesommaT / valvesommap
        End If

        ' HLocal is the band height, the elevation drop from node RES.bc(i) to node RES.bb(i).
        HLocal = XC.RES.EL(XC.RES.bc(i)) - XC.RES.EL(XC.RES.bb(i))

        Call FEMMcl.Add_SimpleText(MSG(57998) & i)
        ' The factor is reported only when it differs from 1.
        If IntIntAttiveD <> 1 And WaterPresFromFile = True Then
            Call FEMMcl.Add_TwoParameterAdd(MSG(61093), MSG(62193), MSG(61028), "", MSG(62710) & GeometryHelpers.ConfigTextSeven & MSG(60483), "", Math.Round(IntIntAttiveD, 3), MSG(58271))

        ElseIf WaterPresFromFile = False And IntIntAttiveD <> 1 Then
            Call FEMMcl.Add_TwoParameterFractionExtended(MSG(62171), MSG(62193), MSG(58866), MSG(57483), "", MSG(58866), MSG(62588), "", Math.Round(IntIntAttiveD, 3), MSG(58737), Math.Round(valvesommaT, 3), 1, 1, Math.Round(valvesommap, 3))
            Call FEMMcl.Add_SimpleText(MSG(58501))
        End If
        ssTitle = ssTitle & ss2 & MSG(63427)
        If L_R = -1 Then
            ' The active case takes the reference pressure from AtRestV at the bottom node, and
            ' SBB from the AtRestT difference across the band.
            ActivePressPeck = XC.AtRestV(XC.RES.bb(i), i)
            SBB = XC.AtRestT(XC.RES.bb(i), i) - XC.AtRestT(XC.RES.bc(i), i)
            ssTitle = ssTitle & ss2 & "<_peckSABB>" & ActivePressPeck & "</_peckSABB>"
            For JVaria = 0 To XC.RES.bc(i)
                XC.ActiveSpringsA(JVaria).R(i) = 0
                XC.ActiveSpringsB(JVaria).R(i) = 0
            Next JVaria
            ' Midpoint node used as an extra report point. The division is floating-point, and the
            ' implicit conversion to Integer rounds half to even: bc 3 and bb 8 give 5.5, so node
            ' 6; bc 3 and bb 6 give 4.5, so node 4.
            distBetwpeck = XC.RES.bc(i) + (XC.RES.bb(i) - XC.RES.bc(i)) / 2
            For JVaria = XC.RES.bc(i) To XC.RES.bb(i)
                ss1 = ""
                ' HEXC is the depth of this node below the band top; it is passed to Ppeck
                ' together with HLocal.
                HEXC = XC.RES.EL(XC.RES.bc(i)) - XC.RES.EL(JVaria)
                PressValue = Ppeck(XC.ActiveSpringsA(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, False, FEMMcl, GeoIdMat, SBB, VanCod)
                XC.ActiveSpringsA(JVaria).R(i) = PressValue

                ' Reports at a soil change, at the bottom node and at the midpoint. ss1 still
                ' holds the text from the value call just above and is appended before the
                ' reporting call, and the reporting call's ss1 is cleared afterwards.
                If AA <> XC.ActiveSpringsA(JVaria).SoilIndex(i) Or JVaria = XC.RES.bb(i) Or JVaria = distBetwpeck Then
                    ssTitle = ssTitle & ss2 & MSG(60121) & Math.Round(XC.RES.EL(JVaria), 3) & "</ksn-narrative>"
                    ssTitle = ssTitle & ss1
                    AA = XC.ActiveSpringsA(JVaria).SoilIndex(i)
                    Call FEMMcl.Add_SimpleText(MSG(60463) & Math.Round(XC.RES.EL(JVaria), 3) & GeoIdMat.Grade & MSG(57429) & vFrictAngle(XC.ActiveSpringsA(JVaria).SoilIndex(i)).Name)
                    Call Ppeck(XC.ActiveSpringsA(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, True, FEMMcl, GeoIdMat, SBB, VanCod)
                End If

                ss1 = ""
                ' The bottom node gets no B value from Ppeck; the floor step after the loop
                ' handles it. B reports only on a soil change, and because AA is shared with A, B
                ' is compared against the A entry of the same node.
                If JVaria < XC.RES.bb(i) Then
                    PressValue = Ppeck(XC.ActiveSpringsB(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, False, FEMMcl, GeoIdMat, SBB, VanCod)
                    XC.ActiveSpringsB(JVaria).R(i) = PressValue
                    If AA <> XC.ActiveSpringsB(JVaria).SoilIndex(i) Then
                        ssTitle = ssTitle & ss2 & MSG(60121) & Math.Round(XC.RES.EL(JVaria), 3) & "</ksn-narrative>"
                        ssTitle = ssTitle & ss1
                        AA = XC.ActiveSpringsB(JVaria).SoilIndex(i)
                        Call FEMMcl.Add_SimpleText(MSG(60463) & Math.Round(XC.RES.EL(JVaria), 3) & GeoIdMat.Grade & MSG(57429) & vFrictAngle(XC.ActiveSpringsB(JVaria).SoilIndex(i)).Name)
                        Call Ppeck(XC.ActiveSpringsB(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, True, FEMMcl, GeoIdMat, SBB, VanCod)

                    End If
                End If
                ss1 = ""
            Next JVaria
            ' Forces zero at the band top after the loop, whatever Ppeck returned there.
            JVaria = XC.RES.bc(i)
            XC.ActiveSpringsA(JVaria).R(i) = 0
            ' The bottom band value becomes a floor for every node below. B copies A below the
            ' bottom node, and B at NodeCount is zeroed.
            valveInt = XC.ActiveSpringsA(XC.RES.bb(i)).R(i)
            If XC.RES.bb(i) < XC.NodeCount Then
                For JVaria = XC.RES.bb(i) To XC.NodeCount
                    XC.ActiveSpringsA(JVaria).R(i) = Math.Max(valveInt, XC.ActiveSpringsA(JVaria).R(i))
                    If JVaria > XC.RES.bb(i) Then XC.ActiveSpringsB(JVaria).R(i) = XC.ActiveSpringsA(JVaria).R(i)
                Next
                XC.ActiveSpringsA(XC.RES.bb(i)).R(i) = valveInt
                XC.ActiveSpringsB(XC.NodeCount).R(i) = 0
            End If

        End If


        If L_R = 1 Then
            ' The passive case takes the reference from ResultsRa and SBB from AtRestU.
            ' distBetwpeck is set only in the active branch, so here it keeps its default 0 and
            ' the midpoint test matches only node 0.
            ActivePressPeck = XC.ResultsRa(XC.RES.bb(i), i)
            SBB = XC.AtRestU(XC.RES.bb(i), i) - XC.AtRestU(XC.RES.bc(i), i)
            ssTitle = ssTitle & ss2 & "<_peckSABB>" & ActivePressPeck & "</_peckSABB>"
            For JVaria = 0 To XC.RES.bc(i)
                XC.PassiveSpringsA(JVaria).R(i) = 0
                XC.PassiveSpringsB(JVaria).R(i) = 0
            Next JVaria

            For JVaria = XC.RES.bc(i) To XC.RES.bb(i)
                HEXC = XC.RES.EL(XC.RES.bc(i)) - XC.RES.EL(JVaria)
                ss1 = ""
                XC.PassiveSpringsA(JVaria).R(i) = Ppeck(XC.PassiveSpringsA(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, False, FEMMcl, GeoIdMat, SBB, VanCod)

                If AA <> XC.PassiveSpringsA(JVaria).SoilIndex(i) Or JVaria = XC.RES.bb(i) Or JVaria = distBetwpeck Then
                    ssTitle = ssTitle & ss2 & MSG(60121) & Math.Round(XC.RES.EL(JVaria), 3) & "</ksn-narrative>"
                    ssTitle = ssTitle & ss1
                    AA = XC.PassiveSpringsA(JVaria).SoilIndex(i)
                    Call FEMMcl.Add_SimpleText(MSG(60463) & Math.Round(XC.RES.EL(JVaria), 3) & GeoIdMat.Grade & MSG(57429) & vFrictAngle(XC.PassiveSpringsA(JVaria).SoilIndex(i)).Name)
                    Call Ppeck(XC.PassiveSpringsA(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, True, FEMMcl, GeoIdMat, SBB, VanCod)
                End If
                ss1 = ""
                If JVaria < XC.RES.bb(i) Then
                    XC.PassiveSpringsB(JVaria).R(i) = Ppeck(XC.PassiveSpringsB(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, False, FEMMcl, GeoIdMat, SBB, VanCod)
                    If AA <> XC.PassiveSpringsB(JVaria).SoilIndex(i) Then
                        ssTitle = ssTitle & ss2 & MSG(60121) & Math.Round(XC.RES.EL(JVaria), 3) & "</ksn-narrative>"
                        ssTitle = ssTitle & ss1
                        AA = XC.PassiveSpringsB(JVaria).SoilIndex(i)
                        Call FEMMcl.Add_SimpleText(MSG(60463) & Math.Round(XC.RES.EL(JVaria), 3) & GeoIdMat.Grade & MSG(57429) & vFrictAngle(XC.PassiveSpringsB(JVaria).SoilIndex(i)).Name)
                        Call Ppeck(XC.PassiveSpringsB(JVaria), i, ActivePressPeck, HEXC, HLocal, PPeck1, TotalActivePressure, PartialPressure, ss1, ss2 & MSG(62480), IntIntAttiveD, ExtMapValue, True, FEMMcl, GeoIdMat, SBB, VanCod)
                    End If

                    ss1 = ""
                End If

            Next JVaria
            ' The same finish as the active side: zero at the band top, then the bottom value is a
            ' floor for the nodes below.
            JVaria = XC.RES.bc(i)
            XC.PassiveSpringsA(JVaria).R(i) = 0
            valveInt = XC.PassiveSpringsA(XC.RES.bb(i)).R(i)
            If XC.RES.bb(i) < XC.NodeCount Then
                For JVaria = XC.RES.bb(i) To XC.NodeCount
                    XC.PassiveSpringsA(JVaria).R(i) = Math.Max(valveInt, XC.PassiveSpringsA(JVaria).R(i))
                    If JVaria > XC.RES.bb(i) Then XC.PassiveSpringsB(JVaria).R(i) = XC.PassiveSpringsA(JVaria).R(i)
                Next
                XC.PassiveSpringsA(XC.RES.bb(i)).R(i) = valveInt
                XC.PassiveSpringsB(XC.NodeCount).R(i) = 0
            End If
        End If
    End Sub

End Module
