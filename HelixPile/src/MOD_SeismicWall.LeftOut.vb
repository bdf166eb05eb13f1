' Computes Wood-method seismic earth pressures along one wall face and stores them per node in the
' solver's EarthquakeAc and EarthquakeAd arrays. For each soil it picks either an effective-stress
' load or a total-stress load by comparing a soil value with a permeability limit for impervious
' behaviour. Both loads come from vertical stress differences between the bottom node and the
' ground-surface node, taken from the solver's stored results and multiplied by Ax and (1 - Az). A
' node loop assigns one load to each node at or below the surface, optionally averages the profile
' into a uniform pressure of equal thrust, then clamps, signs and stores it. Each step adds a line
' to the echo text, and to the formula builder when XML recording is on, and the summary
' elevations and pressures are written back into the stage settings.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator
        ''' <summary>
        ''' DR_SIDE picks the face: zero or negative uses the left face at RES.x, and 1 uses the
        ''' right face at RES.x + RES.W. A value above 1 matches neither stress branch, so SV1, SvT1
        ''' and Ztop_Free stay zero, but it still runs the right-face node loop. MyW, ST and
        ''' tempECHO are changed in place.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Automatic(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyB As BoringHelpers.Boring, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal UseAverageEQB As Boolean, ByRef tempECHO As String, ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef MySpaceS As String, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef P3 As CountryLookup.ProjectModel)

            ' Set the boundary between pervious and impervious soils
            Dim MyIMPERVIOUS_Klimit As Double = 0.0005 ' [m/sec]
            ' Convert the limit to the project length units
            MyIMPERVIOUS_Klimit *= UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L

            Dim j, Nd, Nexc As Integer
            Dim iEL0, LastSoil As Integer
            Dim YwB, YwT, ELB, ELT As Double
            ' Per node, PEQ_A holds the pressure on the segment above the node and PEQ_B the
            ' pressure on the segment below, as the thrust integration pairs PEQ_B(j - 1) with
            ' PEQ_A(j).
            Dim PEQ_A(), PEQ_B() As Double
            Dim Kp, DEQ_a, DEQ_S1, DEQ_Kp, Ytop, LinearDEQ_a1, Ztop As Double
            Dim tempText0, tempText1 As String
            Dim Ztop_Free, UEQ_Top, SV1, SvT1 As Double
            Dim NexcUpper As Integer
            Dim myEQ, PEQ_a_Max, PEQ_b_Max, ACy_tildae As Double
            Dim PosiveAUeq, VDeqPositive, MYK As Double

            If OptRecordXML Then
                With MyXML
                    .Add_SimpleText("Seismic pressures according to Wood method with pervious-impervious behavior determined automatically from EC8 limits.")
                    ' The limit is rounded to 8 decimals only for display; the unrounded value
                    ' drives the permeability checks.
                    .Add_SimpleEqual("K", "limit", Math.Round(MyIMPERVIOUS_Klimit, 8), (MyI.UnitL + " per sec (EC8 permeability limit for impervious behavior)"))
                End With
            End If


            ' In custom line mode the equivalent boring is regenerated at the face being loaded,
            ' before the soil lookups in the node loops.
            If UseCustomLineMode = True Then

                If DR_SIDE <= 0 Then
                    DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, MyB, P3.Sleeves, P3)
                Else
                    DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x + MyW.RES.W, DS, MyB, P3.Sleeves, P3)
                End If
            End If

            ' The default application point is the wall's last node; the excavation flag below
            ' changes only the message text, since Nexc also equals NodeCount.
            Nd = MyW.NodeCount
            tempText1 = "Seismic pressures are applied to the wall bottom at EL= " & Math.Round(MyW.RES.EL(Nd), 3) & MyI.UnitL

            Ytop = MyW.RES.Top
            LinearDEQ_a1 = MyW.RES.L
            ' Water elevations at both faces; the side branch later copies the one on its own face
            ' into Ztop, which becomes the top of the reported seismic zone when it is above the
            ' ground surface.
            YwB = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x)
            YwT = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x + MyW.RES.W)
            ' ELB and ELT both equal the toe elevation (top minus length), so the height computed
            ' from them further down is zero.
            ELB = MyW.RES.Top - MyW.RES.L
            ELT = ELB
            Nexc = MyW.NodeCount
            tempText0 = "Ground surface at EL= " & Math.Round(MyW.RES.EL(NexcUpper), 3) & MyI.UnitL

            If ST.EQ_Hexc = True Then
                Nd = Nexc
                tempText1 = "Seismic pressures are applied to the excavation at EL= " & Math.Round(MyW.RES.EL(Nd), 3) & MyI.UnitL
                If OptRecordXML Then
                    MyXML.Add_SimpleText("Seismic pressures assumed to excavation subgrade at El. " & Math.Round(MyW.RES.EL(Nd), 3) & MyI.UnitL)
                End If
            End If

            '------------------------------------
            tempECHO = tempECHO & MySpaceS & "* " & tempText0 & vbNewLine
            tempECHO = tempECHO & MySpaceS & "* " & tempText1 & vbNewLine

            Call ModMain.Y_Surface(MyW.RES.x, ST)
            Call ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)

            Nd = MyW.NodeCount
            ' Arrays run from 0 to NodeCount, one entry per node, and start at zero.
            ReDim PEQ_A(MyW.NodeCount), PEQ_B(MyW.NodeCount)
            ' Ax is taken as a magnitude while Az keeps its sign, so a negative Az raises the (1 -
            ' Az) factor above 1.
            PEQ_a_Max = Math.Abs(ST.EQ_ax)
            PEQ_b_Max = ST.EQ_az

            myEQ = PEQ_a_Max / (1.0F - PEQ_b_Max)
            ACy_tildae = 1.0F
            ' This factor multiplies both loads; e.g. Az = 0.1 gives 0.9.
            ACy_tildae = 1.0F - PEQ_b_Max
            '-----------------------
            tempECHO = tempECHO & MySpaceS & "* Automatic calculation of Wood seismic pressures for wall: " & MyW.XCoordinate & " , with Ax= " & PEQ_a_Max & "g, " &
                "Az= " & PEQ_b_Max & "g" & vbNewLine

            ' Left face: ground level is read at RES.x, and iEL0 is the node at that elevation,
            ' clamped to 0 so a negative search result still indexes the arrays. SV1 and SvT1 are
            ' bottom-minus-surface differences of AtRestV and AtRestT.
            If DR_SIDE <= 0 Then
                NexcUpper = ST.LeftSurface.GetUpperBound(0)
                Ztop_Free = ModMain.Y_Surface(MyW.RES.x, ST)
                iEL0 = MyW.Find_iAtEL(Ztop_Free)
                iEL0 = Math.Max(iEL0, 0)
                SV1 = MyW.AtRestV(Nd, MyN) - MyW.AtRestV(iEL0, MyN)
                SvT1 = MyW.AtRestT(Nd, MyN) - MyW.AtRestT(iEL0, MyN)
                PosiveAUeq = SV1 * PEQ_a_Max
                Ztop = YwB
                tempECHO = tempECHO & MySpaceS & "* Vertical net effective stress SV1 = sv'.bottom - sv'surface = " &
                   Math.Round(MyW.AtRestV(Nd, MyN), 3) & " - " & Math.Round(MyW.AtRestV(iEL0, MyN), 3) & " = " & Math.Round(SV1, 3) & vbNewLine
                tempECHO = tempECHO & MySpaceS & "* Vertical net total stress SVT1 = svt.bottom - svt.surface = " &
                         Math.Round(MyW.AtRestT(Nd, MyN), 3) & " - " & Math.Round(MyW.AtRestT(iEL0, MyN), 3) & " = " & Math.Round(SvT1, 3) & vbNewLine
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Bot", Math.Round(MyW.AtRestT(Nd, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Top.(" & Math.Round(Ztop_Free, 3) & ")", Math.Round(MyW.AtRestT(iEL0, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Bot", Math.Round(MyW.AtRestV(Nd, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Top.(" & Math.Round(Ztop_Free, 3) & ")", Math.Round(MyW.AtRestV(iEL0, MyN), 3), MyI.UnitS)
                End If
            ElseIf DR_SIDE = 1 Then
                NexcUpper = 0
                Ztop_Free = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                iEL0 = MyW.Find_iAtEL(Ztop_Free)
                iEL0 = Math.Max(iEL0, 0)
                SV1 = MyW.ResultsRa(Nd, MyN) - MyW.ResultsRa(iEL0, MyN)
                SvT1 = MyW.AtRestU(Nd, MyN) - MyW.AtRestU(iEL0, MyN)
                PosiveAUeq = SV1 * PEQ_a_Max
                Ztop = YwT
                tempECHO = tempECHO & MySpaceS & "* Vertical net effective stress SV1 = sv'.bottom - sv'surface = " & Math.Round(MyW.ResultsRa(Nd, MyN), 3) &
                   " - " & Math.Round(MyW.ResultsRa(iEL0, MyN), 3) & " = " & Math.Round(SV1, 3) & vbNewLine
                tempECHO = tempECHO & MySpaceS & "* Vertical net total stress SV2 = svt.bottom - svt.surface = " & Math.Round(MyW.AtRestU(Nd, MyN), 3) &
                           " - " & Math.Round(MyW.AtRestU(iEL0, MyN), 3) & " = " & Math.Round(SvT1, 3) & vbNewLine
                If OptRecordXML Then
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Bot", Math.Round(MyW.AtRestU(Nd, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.Top.(" & Math.Round(Ztop_Free, 3) & ")", Math.Round(MyW.AtRestU(iEL0, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Bot", Math.Round(MyW.ResultsRa(Nd, MyN), 3), MyI.UnitS)
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vEff.Top.(" & Math.Round(Ztop_Free, 3) & ")", Math.Round(MyW.ResultsRa(iEL0, MyN), 3), MyI.UnitS)
                End If
            End If

            ' Worked example: SV1 = 100, Ax = 0.2 and Az = 0.1 give DEQ_a = 100 x 0.2 x 0.9 = 18,
            ' and SvT1 = 150 gives DEQ_S1 = 27. Each is one uniform value, not a depth profile.
            DEQ_a = SV1 * PEQ_a_Max * ACy_tildae
            DEQ_S1 = SvT1 * PEQ_a_Max * ACy_tildae

            ' The echo rounds the inputs to 3 decimals but prints the load unrounded.
            tempECHO = tempECHO & MySpaceS & "* For pervious soils seismic load =>   DEQ1 = sv1 x Ax x (1-Az) = " &
            Math.Round(SV1, 3) & " x " & Math.Round(PEQ_a_Max, 3) & " x (1 - " & Math.Round(PEQ_b_Max, 3) & ")= " & DEQ_a & vbNewLine

            tempECHO = tempECHO & MySpaceS & "* For impervious soils seismic load => DEQ2 = sv2 x Ax x (1-Az) = " &
                       Math.Round(SvT1, 3) & " x " & Math.Round(PEQ_a_Max, 3) & " x (1 - " & Math.Round(PEQ_b_Max, 3) & ")= " & DEQ_S1 & vbNewLine

            ' Each equation is built from four text parameters plus the computed value; EqParams
            ' is refilled for the second equation after the first has been added.
            If OptRecordXML Then
                Dim EqParams(3) As String
                EqParams(0) = MyXML.Return_OneParameter("(" & GREEK_Sigma, "vEff.Bot", "")
                EqParams(1) = MyXML.Return_OneParameter(" - " & GREEK_Sigma, "vEff.El(" & Math.Round(Ztop_Free, 3) & ")", "")
                EqParams(2) = MyXML.Return_OneParameter(")(1 - A", "z", "")
                EqParams(3) = MyXML.Return_OneParameter(") A", "x", "")
                MyXML.Add_GenericEquations(GREEK_DELTA_CAP & "EQ", "1", EqParams, Math.Round(DEQ_a, 3), (MyI.UnitS & " (Wood earthquake pressure for pervious soils)"))
                EqParams(0) = MyXML.Return_OneParameter("(" & GREEK_Sigma, "vTot.Bot", "")
                EqParams(1) = MyXML.Return_OneParameter(" - " & GREEK_Sigma, "vTot.El(" & Math.Round(Ztop_Free, 3) & ")", "")
                EqParams(2) = MyXML.Return_OneParameter(")(1 - A", "z", "")
                EqParams(3) = MyXML.Return_OneParameter(") A", "x", "")
                MyXML.Add_GenericEquations(GREEK_DELTA_CAP & "EQ", "2", EqParams, Math.Round(DEQ_S1, 3), (MyI.UnitS & " (Wood earthquake pressure for impervious soils)"))
            End If


            UEQ_Top = Math.Max(Ztop - MyW.RES.EL(Nd), 0)
            LinearDEQ_a1 = Math.Max(ELT - ELB, 0)

            Kp = 1

            DEQ_Kp = PEQ_a_Max * Kp
            SV1 = SV1 * DEQ_Kp
            SvT1 = SvT1 * DEQ_Kp

            ' Starting at -1 makes the first node at or below the surface print a soil header, as
            ' a non-negative soil index always differs from it.
            LastSoil = -1

            If DR_SIDE <= 0 Then
                For j = 0 To Nd
                    ' Only nodes at or below the ground surface are loaded; nodes above it get
                    ' zero.
                    If MyW.RES.EL(j) <= Ztop_Free Then
                        ' The soil's ShearStiffnessX at this node is the Kx value compared with
                        ' the permeability limit.
                        MYK = ModMain.SoilAt_XYZ(MyN, MyW.RES.x, MyW.RES.EL(j), ST, MyB, P3.Sleeves, tempUserCode, False, DS, False, False, False, P3).ShearStiffnessX

                        ' Below the limit the node takes the total-stress load DEQ_S1, otherwise
                        ' the effective-stress load DEQ_a; with the example values an impervious
                        ' node gets 27 and a pervious node 18.
                        If MYK < MyIMPERVIOUS_Klimit Then
                            PosiveAUeq = DEQ_S1
                        Else
                            PosiveAUeq = DEQ_a
                        End If

                        ' A header is written only where the active-spring soil index changes down
                        ' the wall, so a layer spanning many nodes is reported once, with the Kx
                        ' of its first loaded node.
                        If MyW.ActiveSpringsA(j).SoilIndex(MyN) <> LastSoil Then
                            LastSoil = MyW.ActiveSpringsA(j).SoilIndex(MyN)
                            tempECHO = tempECHO & vbNewLine & MySpaceS & "* Soils type " & LastSoil & " at EL= " & Math.Round(MyW.RES.EL(j), 3) & MyI.UnitL & ", name: " & P3.Sleeves(LastSoil).Name & vbNewLine
                            If MYK < MyIMPERVIOUS_Klimit Then
                                tempECHO = tempECHO & MySpaceS & "* Permeability check Kx < Klimit (" & MYK & " " & DS.ProjectInfo.UnitL & "/sec" & " <" & MyIMPERVIOUS_Klimit & " " & DS.ProjectInfo.UnitL & "/sec" & ") . Soil is treated as impervious use DEQ2 = " & Math.Round(DEQ_S1, 3) & MyI.UnitS & vbNewLine

                            Else
                                tempECHO = tempECHO & MySpaceS & "* Permeability check Kx >= Klimit (" & MYK & " " & DS.ProjectInfo.UnitL & "/sec" & " <" & MyIMPERVIOUS_Klimit & " " & DS.ProjectInfo.UnitL & "/sec" & ") . Soil is treated as pervious use DEQ1 = " & Math.Round(DEQ_a, 3) & MyI.UnitS & vbNewLine
                            End If

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Seismic pressures for soil type " & P3.Sleeves(LastSoil).Name & " at El. " & Math.Round(MyW.RES.EL(j), 3) & MyI.UnitL)
                                MyXML.Add_SimpleEqual("K", "x", Math.Round(MYK, 10), (MyI.UnitL & " per sec"))
                                If MYK < MyIMPERVIOUS_Klimit Then
                                    MyXML.Add_SimpleEqual("Permeability check Kx smaller than Klimit. Soil is treated as impervious use " & GREEK_DELTA_CAP & "EQ", "2", Math.Round(DEQ_S1, 3), MyI.UnitS)
                                Else
                                    MyXML.Add_SimpleEqual("Permeability check Kx greater than Klimit. Soil is treated as pervious use " & GREEK_DELTA_CAP & "EQ", "1", Math.Round(DEQ_a, 3), MyI.UnitS)
                                End If
                            End If
                        End If
                    Else
                        PosiveAUeq = 0.0F
                    End If

                    ' The same value goes on both sides of the node, so within one soil the
                    ' profile is constant and steps only at layer changes.
                    PEQ_A(j) = PosiveAUeq
                    PEQ_B(j) = PosiveAUeq
                Next j
            Else  ' right side
                For j = 0 To Nd
                    If MyW.RES.EL(j) <= Ztop_Free Then
                        ' The right-face soil lookup uses XCoordinate + RES.W as x, and
                        ' passive-spring soil indices decide where headers appear.
                        MYK = ModMain.SoilAt_XYZ(MyN, MyW.XCoordinate + MyW.RES.W, MyW.RES.EL(j), ST, MyB, P3.Sleeves, tempUserCode, False, DS, False, False, False, P3).ShearStiffnessX

                        If MYK < MyIMPERVIOUS_Klimit Then
                            PosiveAUeq = DEQ_S1
                        Else
                            PosiveAUeq = DEQ_a
                        End If

                        If MyW.PassiveSpringsA(j).SoilIndex(MyN) <> LastSoil Then
                            LastSoil = MyW.PassiveSpringsA(j).SoilIndex(MyN)
                            tempECHO = tempECHO & vbNewLine & MySpaceS & "* Soils type " & LastSoil & " at EL= " & Math.Round(MyW.RES.EL(j), 3) & MyI.UnitL & ", name: " & P3.Sleeves(LastSoil).Name & vbNewLine
                            If MYK < MyIMPERVIOUS_Klimit Then
                                tempECHO = tempECHO & MySpaceS & "* Permeability check Kx < Klimit (" & MYK & " " & DS.ProjectInfo.UnitL & "/sec" & " <" & MyIMPERVIOUS_Klimit & " " & DS.ProjectInfo.UnitL & "/sec" & ") . Soil is treated as impervious use DEQ2 = " & Math.Round(DEQ_S1, 3) & MyI.UnitS & vbNewLine
                            Else
                                tempECHO = tempECHO & MySpaceS & "* Permeability check Kx >= Klimit (" & MYK & " " & DS.ProjectInfo.UnitL & "/sec" & " <" & MyIMPERVIOUS_Klimit & " " & DS.ProjectInfo.UnitL & "/sec" & ") . Soil is treated as pervious use DEQ1 = " & Math.Round(DEQ_a, 3) & MyI.UnitS & vbNewLine
                            End If

                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Seismic pressures for soil type " & P3.Sleeves(LastSoil).Name & " at El. " & Math.Round(MyW.RES.EL(j), 3) & MyI.UnitL)
                                MyXML.Add_SimpleEqual("K", "x", Math.Round(MYK, 10), (MyI.UnitL & " per sec"))
                                If MYK < MyIMPERVIOUS_Klimit Then
                                    MyXML.Add_SimpleEqual("Permeability check Kx smaller than Klimit. Soil is treated as impervious use " & GREEK_DELTA_CAP & "EQ", "2", Math.Round(DEQ_S1, 3), MyI.UnitS)
                                Else
                                    MyXML.Add_SimpleEqual("Permeability check Kx greater than Klimit. Soil is treated as pervious use " & GREEK_DELTA_CAP & "EQ", "1", Math.Round(DEQ_a, 3), MyI.UnitS)
                                End If
                            End If
                        End If

                    Else
                        PosiveAUeq = 0.0F
                    End If

                    PEQ_A(j) = PosiveAUeq
                    PEQ_B(j) = PosiveAUeq
                Next j

            End If  '  -> LEFT OR RIGHT

            ' Clears any nodes past Nd so no pressure remains below the application point.
            If Nd < MyW.NodeCount Then
                For j = Nd + 1 To MyW.NodeCount
                    PEQ_A(j) = 0.0F
                    PEQ_B(j) = 0.0F
                Next j
            End If

            ' When the ground surface is above the water level on the loaded face, the value just
            ' above the surface node is zeroed.
            If Ztop_Free > Ztop Then  ' isalos panw apo to nero (filtra)
                PEQ_A(iEL0) = 0.0F
            End If

            ' FIND POINT WHERE pressure becomes zero
            If UseAverageEQB = True Then
                ' Trapezoidal integration: each segment adds the mean of PEQ_B(j - 1) and PEQ_A(j)
                ' times its height EL(j - 1) - EL(j). E.g. nodes at 0 and -2 with PEQ_B(0) = 0 and
                ' PEQ_A(1) = 18 add (0 + 18) x 2 / 2 = 18.
                VDeqPositive = 0.0#
                For j = 1 To Nd
                    VDeqPositive = VDeqPositive + ((PEQ_B(j - 1) + PEQ_A(j)) * (MyW.RES.EL(j - 1) - MyW.RES.EL(j))) / 2
                Next j
                tempECHO = tempECHO & MySpaceS & "* Seismic force is averaged, total soil horizontal thrust = " & Math.Round(VDeqPositive, 3) & " " & MyI.Pigment & vbNewLine
                Try
                    ' Gives the uniform pressure with the same thrust over the height from the
                    ' surface node down to node Nd; the example thrust of 18 over a height of 2
                    ' gives 9.
                    PosiveAUeq = VDeqPositive / (MyW.RES.EL(iEL0) - MyW.RES.EL(Nd))

                    tempECHO = tempECHO & MySpaceS & "* Averaged seismic pressure EQK.ave = " & Math.Round(VDeqPositive, 3) & "/H = " & Math.Round(PosiveAUeq, 3) & MyI.UnitS & vbNewLine
                Catch ex As Exception
                    PosiveAUeq = 0
                End Try
                If OptRecordXML Then
                    With MyXML
                        .Add_SimpleEqual("Seismic force is averaged, total seismic thrust F", "eq.h", Math.Round(VDeqPositive, MyI.RoundF), MyI.UnitF)
                        .Add_FractionOneByTwo(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "ave", "F", "eq.h", "", "EL", "surface", "", "- EL", "base", "", Math.Round(PosiveAUeq, 3), MyI.UnitS)
                    End With
                End If
                ' Averaged envelope: zero above the surface node, then the uniform value from that
                ' node down to Nd.
                PEQ_A(iEL0) = 0.0
                PEQ_B(iEL0) = PosiveAUeq
                For j = iEL0 + 1 To Nd
                    PEQ_A(j) = PosiveAUeq
                    PEQ_B(j) = PosiveAUeq
                Next j
            End If

            ' Nothing acts above the first node or below the last one, and any negative value is
            ' clipped to zero.
            PEQ_A(0) = 0.0
            PEQ_B(Nd) = 0.0
            For j = 0 To Nd
                PEQ_A(j) = Math.Max(PEQ_A(j), 0.0F)
                PEQ_B(j) = Math.Max(PEQ_B(j), 0.0F)
            Next j

            ' DR_SIDE = 1 stores negated pressures so the load on the right face acts the other
            ' way; every other value stores them positive.
            If DR_SIDE = 1 Then
                For j = 0 To Nd
                    MyW.EarthquakeAc(j, MyN) = -PEQ_A(j)
                    MyW.EarthquakeAd(j, MyN) = -PEQ_B(j)
                Next j
            Else
                For j = 0 To Nd
                    MyW.EarthquakeAc(j, MyN) = PEQ_A(j)
                    MyW.EarthquakeAd(j, MyN) = PEQ_B(j)
                Next j
            End If

            ' With the excavation option the pressure below node Nd is zeroed, and so are any
            ' later nodes.
            If ST.EQ_Hexc Then
                MyW.EarthquakeAd(Nd, MyN) = 0.0F
                For j = Nd + 1 To MyW.NodeCount
                    If j <= MyW.NodeCount Then
                        MyW.EarthquakeAc(j, MyN) = 0.0F
                        MyW.EarthquakeAd(j, MyN) = 0.0F
                    End If
                Next j
            End If

            ' Stage summary: the top is the higher of ground surface and water level. EQ_Utop is
            ' the last value held in PosiveAUeq, which is the average when averaging and otherwise
            ' the value set at node Nd. EQ_Ubot is the signed stored value at Nd, so it is
            ' negative for the right face.
            Try
                ST.EQ_Ztop = Math.Round(Math.Max(Ztop_Free, Ztop), 3)
                ST.EQ_Zbot = Math.Round(MyW.RES.EL(Nd), 3)
                ST.EQ_Utop = Math.Round(PosiveAUeq, 3)
                ST.EQ_Ubot = Math.Round(MyW.EarthquakeAc(Nd, MyN), 3)
            Catch ex As Exception

            End Try

            ' Reports the stored, rounded summary values rather than the working variables.
            If OptRecordXML Then
                With MyXML
                    .Add_SimpleEqual("EQ", "top", Math.Round(ST.EQ_Utop, 3), (MyI.UnitS & " (seismic pressure at Ztop)"))
                    .Add_SimpleEqual("Z", "top", Math.Round(ST.EQ_Ztop, 3), (MyI.UnitL & " (top elevation for seismic pressures)"))
                    .Add_SimpleEqual("EQ", "bot", Math.Round(ST.EQ_Ubot, 3), (MyI.UnitS & " (seismic pressure at Zbot)"))
                    .Add_SimpleEqual("Z", "bot", Math.Round(ST.EQ_Zbot, 3), (MyI.UnitL & " (bottom elevation for seismic pressures)"))
                End With
            End If

        End Sub
    End Class
End Module
