' Fills a wall solver's per-node seismic pressure arrays, EarthquakeAc and EarthquakeAd at stage
' column MyN, for one construction stage, with one routine per pressure method: an
' effective-coefficient (Richards-Shi) method, a semirigid rectangular method, a user linear
' profile between two elevations, and a custom piecewise-linear profile. Every routine reads node
' elevations from MyW.RES.EL and treats them as falling with node index. Each stores pressure
' times -DR_SIDE, so side -1 gives positive values and side 1 negative ones. Ac and Ad carry two
' values per node, letting a pressure step sit at one node. The first two methods also append a
' readable calculation trace to tempECHO, and the semirigid and user methods can write formulas to
' MyXML.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator
        ''' <summary>
        ''' Computes a per-node seismic pressure for one side as SVT x Keff x (1 - kv), taking Keff
        ''' from KEFF_R_SHI with each spring's cohesion and friction. It then integrates that
        ''' pressure down the wall into a resultant UAE and redistributes UAE as a linear diagram
        ''' from nTOP down. Finally it clamps the diagram at zero and stores it with the side sign.
        ''' If the acceleration check fails at any node with positive stress, it shows a message and
        ''' jumps straight to the storing step.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_SHI(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempECHO As String, ByRef MySpaceS As String)
            'calculates Richards Shi earthquake pressure
            Dim h As Integer = MyW.NodeCount
            Dim nSupL As Integer = MyW.RES.Nd
            Dim nSupR As Integer = nSupL
            Dim iAtELTOP As Integer = MyW.Find_iAtEL(ModMain.Y_Surface(MyW.RES.x, ST))
            Dim ELtop As Double
            Dim nTOP As Integer = CInt(ELtop = MyW.RES.Top - MyW.RES.L)
            Dim nSeg As Integer = MyW.RES.Nd
            ' Soil loops run over RES.Nd + 1 nodes rather than NodeCount. Arrays sized by nSeg
            ' cover indices 0..nSeg, while the Top arrays span every node so the redistributed
            ' diagram can reach NodeCount.
            h = nSeg
            Dim delEl As Double
            Dim i As Integer = 0
            Dim Area(nSeg) As Double
            Dim str As String
            Dim asseismic_ey As Boolean
            Dim iSoilI As New Integer
            ' Starts at -1 so the first node with positive stress echoes a sample calculation,
            ' unless its soil index is also -1.
            iSoilI = -1
            Dim WSLeft As Double
            Dim WSRight As Double
            Dim SVT As Double
            Dim sigPAE As Double
            Dim signWpL As Double
            Dim signWpR As Double
            Dim KeffweightL(nSeg) As Double
            Dim KeffweightR(nSeg) As Double
            Dim EQClip(nSeg) As Double
            Dim EQCrop(nSeg) As Double
            Dim EQClipTop(MyW.NodeCount) As Double
            Dim EQCropTop(MyW.NodeCount) As Double
            Dim kh As Double
            Dim kv As Double
            Dim Kefref As Double
            Dim Kefwat As Double
            Dim Phir As Double
            Dim cr As Double
            Dim PhiFifty As Double
            Dim sigHAE As Double
            Dim YAE As Double
            ' Water elevations are taken at the left face (x) and the right face (x + W) of the
            ' wall.
            Dim gwL As Double = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x, MyW.RES.x)
            Dim gwR As Double = MODwater.Y_water(MyN, ST.WaterData, MyW.RES.x + MyW.RES.W, MyW.RES.x + MyW.RES.W)
            Dim dKAE As Double
            Dim UAE As Double
            Dim a As Integer
            ' The horizontal acceleration is used as a magnitude, so the load direction comes only
            ' from DR_SIDE. The vertical acceleration keeps its sign.
            kh = Math.Abs(ST.EQ_ax)
            kv = ST.EQ_az
            ' Reference coefficient checked against Phir at every node. For example, kh = 0.2 and
            ' kv = 0.1 give 0.2 / 0.9 = 0.222. With kv = 1 the quotient is infinite and every node
            ' with positive stress fails the check.
            Kefref = kh / (1.0# - kv)
            ' Both multipliers are fixed at 1, so the springs' friction and cohesion reach
            ' KEFF_R_SHI unchanged.
            PhiFifty = 1.0#
            Kefwat = 1.0#
            ' Side -1 uses the left ground surface, the AtRestT stresses and the active springs.
            ' Any other side uses the right surface, AtRestU and the passive springs.
            If DR_SIDE = -1 Then
                WSLeft = ModMain.Y_Surface(MyW.RES.x, ST)
                If WSLeft < gwL Then
                    ' Stays 0 when the ground surface is at or above the water elevation. Only the
                    ' right-side branch subtracts it from the vertical stress.
                    sigPAE = (gwL - WSLeft) * GWT.Height * MyI.ConvG 'in kPA
                End If
                For i = 0 To h
                    SVT = MyW.AtRestT(i, MyN)
                    cr = MyW.ActiveSpringsA(i).c(MyN) * Kefwat
                    Phir = MyW.ActiveSpringsA(i).Fr(MyN) * PhiFifty
                    If SVT > 0 Then
                        ' A quiet call gives the coefficient at every stressed node. The call with
                        ' the echo arguments repeats it when the soil index changes or at the last
                        ' node, so the log holds one sample per layer plus the bottom node.
                        Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey)
                        If MyW.ActiveSpringsA(i).SoilIndex(MyN) <> iSoilI Or i = h Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCr & vbLf
                            Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey, tempECHO, MySpaceS, MyI)
                            EQClipTop(i) = SVT * Area(i) * (1.0# - kv)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(EQClipTop(i), 3) & " " & MyI.UnitS & vbCr & vbLf
                            tempECHO &= vbCr & vbLf
                            iSoilI = MyW.ActiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    ' Recomputed for every node. Where SVT <= 0, Area(i) was never set, so the
                    ' pressure is zero.
                    EQClipTop(i) = SVT * Area(i) * (1.0# - kv)
                    ' The flag is reassigned here no matter what the earlier KEFF_R_SHI calls did
                    ' with it, so on the next node those calls receive this node's result.
                    If Kefref < Phir Then
                        asseismic_ey = True
                    Else
                        asseismic_ey = False
                    End If
                    If asseismic_ey = False And SVT > 0 Then
                        str = "Accelerations are outside permissible limits for" + vbCrLf
                        str += "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" + vbCrLf
                        str += "Seismic calculation will be aborted."
                        MsgBox(str, MsgBoxStyle.OkOnly, MyProgName & ": SEISMIC PRESSURES ERROR")
                        str = "* " & str.Replace(vbCrLf, vbCrLf & MySpaceS & "* ")
                        tempECHO &= str & vbCrLf
                        ' EQClip and EQCrop are still all zero at this point, because they are
                        ' filled only after the loops. An aborted stage therefore stores zeros for
                        ' nodes 0..h.
                        GoTo EndSub
                    End If
                    ' The second spring set at the same node uses the same SVT and fills
                    ' EQCropTop, the lower value at the node.
                    cr = MyW.ActiveSpringsB(i).c(MyN) * Kefwat
                    Phir = MyW.ActiveSpringsB(i).Fr(MyN) * PhiFifty
                    If SVT > 0 Then
                        Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey)
                        ' iSoilI is shared with the first spring set, so a sample prints here only
                        ' when this set's soil index differs from the index just recorded. There
                        ' is no bottom-node case here.
                        If MyW.ActiveSpringsB(i).SoilIndex(MyN) <> iSoilI Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCr & vbLf
                            Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey, tempECHO, MySpaceS, MyI)
                            EQCropTop(i) = SVT * Area(i) * (1.0# - kv)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(EQCropTop(i), 3) & " " & MyI.UnitS & vbCr & vbLf & vbCr & vbLf
                            iSoilI = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    EQCropTop(i) = SVT * Area(i) * (1.0# - kv)
                    If Kefref < Phir Then
                        asseismic_ey = True
                    Else
                        asseismic_ey = False
                    End If
                    If asseismic_ey = False And SVT > 0 Then
                        str = "Accelerations are outside permissible limits for" + vbCrLf
                        str += "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" + vbCrLf
                        str += "Seismic calculation will be aborted."
                        MsgBox(str, MsgBoxStyle.OkOnly, MyProgName & ": SEISMIC PRESSURES ERROR")
                        str = "* " & str.Replace(vbCrLf, vbCrLf & MySpaceS & "* ")
                        tempECHO &= str & vbCrLf
                        GoTo EndSub
                    End If
                    KeffweightL(i) = kh
                Next i
                ' 17.0106
                For i = 0 To h
                    signWpL = Math.Abs(MyW.WaterPressureO(i, MyN))
                    KeffweightL(i) = signWpL * KeffweightL(i)
                Next i
            Else
                'calculate water pressure
                WSRight = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                If WSRight < gwR Then
                    sigPAE = (gwR - WSRight) * GWT.Height * MyI.ConvG 'in kPA
                End If
                iSoilI = -1
                For i = 0 To h
                    ' On this side the vertical stress is reduced by the water term found above
                    ' before the coefficient is applied.
                    SVT = MyW.AtRestU(i, MyN) - sigPAE
                    cr = MyW.PassiveSpringsA(i).c(MyN) * Kefwat
                    Phir = MyW.PassiveSpringsA(i).Fr(MyN) * PhiFifty
                    If SVT > 0 Then
                        Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey)
                        If MyW.PassiveSpringsA(i).SoilIndex(MyN) <> iSoilI Or i = h Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCr & vbLf
                            Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey, tempECHO, MySpaceS, MyI)
                            EQClipTop(i) = SVT * Area(i) * (1.0# - kv)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(EQClipTop(i), 3) & " " & MyI.UnitS & vbCr & vbLf & vbCr & vbLf
                            iSoilI = MyW.PassiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    EQClipTop(i) = SVT * Area(i) * (1.0# - kv)
                    If Kefref < Phir Then
                        asseismic_ey = True
                    Else
                        asseismic_ey = False
                    End If
                    If asseismic_ey = False And SVT > 0 Then
                        str = "Accelerations are outside permissible limits for" + vbCrLf
                        str += "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" + vbCrLf
                        str += "Seismic calculation will be aborted."
                        MsgBox(str, MsgBoxStyle.OkOnly, MyProgName & ": SEISMIC PRESSURES ERROR")
                        ' Unlike the left side, this abort shows the message but adds nothing to
                        ' tempECHO.
                        GoTo EndSub
                    End If
                    cr = MyW.PassiveSpringsB(i).c(MyN) * Kefwat
                    Phir = MyW.PassiveSpringsB(i).Fr(MyN) * PhiFifty
                    If SVT > 0 Then
                        Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey)
                        If MyW.PassiveSpringsB(i).SoilIndex(MyN) <> iSoilI Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCr & vbLf
                            Area(i) = KEFF_R_SHI(Phir, cr, kh, kv, SVT, asseismic_ey, tempECHO, MySpaceS, MyI)
                            EQCropTop(i) = SVT * Area(i) * (1.0# - kv)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= SVtotal x Keffective * (1-Az) = " & Math.Round(EQCropTop(i), 3) & " " & MyI.UnitS & vbCr & vbLf
                            iSoilI = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    EQCropTop(i) = SVT * Area(i) * (1.0# - kv)
                    If Kefref < Phir Then
                        asseismic_ey = True
                    Else
                        asseismic_ey = False
                    End If
                    If asseismic_ey = False And SVT > 0 Then
                        str = "Accelerations are outside permissible limits for" + vbCrLf
                        str += "Richards-Shi 1994 Method (same criteria as Mononobe-Okabe)" + vbCrLf
                        str += "Seismic calculation will be aborted."
                        MsgBox(str, MsgBoxStyle.OkOnly, MyProgName & ": SEISMIC PRESSURES ERROR")
                        GoTo EndSub
                    End If
                    KeffweightR(i) = kh
                Next i
                For i = 0 To h
                    signWpR = Math.Abs(MyW.WaterPressureP(i, MyN))
                    KeffweightR(i) = signWpR * KeffweightR(i)
                Next i
            End If
            'ADD UP EQ PRESSURE INSIDE WALL:
            For i = 0 To h - 1
                ' Trapezoid integration per segment, using the lower node's Clip and the upper
                ' node's Crop, clamped at zero. Example: EL 10 to 8 with Crop(0) = 4 and Clip(1) =
                ' 6 adds 2 x 10 / 2 = 10 to UAE.
                delEl = MyW.RES.EL(i) - MyW.RES.EL(i + 1)
                UAE += delEl * Math.Max(EQClipTop(i + 1) + EQCropTop(i), 0.0#) / 2.0#
            Next

            ' Without EQ_Hexc the diagram spans nTOP to NodeCount. With it, the diagram stops at
            ' node h.
            If ST.EQ_Hexc = False Then
                'calculate total earhquake above excavation surface:
                YAE = MyW.RES.EL(nTOP) - MyW.RES.EL(MyW.NodeCount) 'vertical distance where earthquake is applied
                ' The diagram runs from 0.8 sigHAE at nTOP to 0.2 sigHAE at depth YAE, so its area
                ' (0.8 + 0.2) / 2 x sigHAE x YAE equals UAE. Example: UAE = 50 and YAE = 10 give
                ' sigHAE = 10 and dKAE = 0.6, so the diagram runs from 8 down to 2 with area 50.
                sigHAE = 2.0# * UAE / YAE
                dKAE = 0.6 * sigHAE / YAE
                'get a seismic force DIAGRAM (triangular)
                For i = nTOP To MyW.NodeCount
                    EQClipTop(i) = 0.8 * sigHAE - dKAE * (MyW.RES.EL(nTOP) - MyW.RES.EL(i))
                    EQCropTop(i) = 0.8 * sigHAE - dKAE * (MyW.RES.EL(nTOP) - MyW.RES.EL(i))
                Next
                ' Zeroing Ac at the top node and Ad at the bottom node makes the diagram open and
                ' close at zero, as the other routines here also do.
                EQClipTop(nTOP) = 0.0# : EQCropTop(MyW.NodeCount) = 0.0#
            Else 'max pressure applied only up to excavation level:
                YAE = MyW.RES.EL(nTOP) - MyW.RES.EL(h) 'IF 17.0106
                sigHAE = 2.0# * UAE / YAE
                dKAE = 0.6 * sigHAE / YAE
                'get a seismic force DIAGRAM (triangular)
                For i = nTOP To h
                    EQClipTop(i) = 0.8 * sigHAE - dKAE * (MyW.RES.EL(nTOP) - MyW.RES.EL(i))
                    EQCropTop(i) = 0.8 * sigHAE - dKAE * (MyW.RES.EL(nTOP) - MyW.RES.EL(i))
                Next
                If nSupR < h Then 'not sure if we come here
                    EQCropTop(nTOP) = 0.0#
                    For i = nSupR + 1 To h
                        EQClipTop(i) = 0.0#
                        EQCropTop(i) = 0.0#
                    Next i
                    EQClipTop(MyW.NodeCount) = 0.0#
                    EQCropTop(MyW.NodeCount) = 0.0#
                End If
            End If
            i = Math.Max(nTOP, 0)
            EQClip(i) = 0.0#
            'Clip and Crop for total VANGLE:
            For a = 0 To h 'from top to bottom
                ' EQClip and EQCrop start at zero, so this copies the diagram and drops any
                ' negative parts.
                EQClip(a) = Math.Max(EQClipTop(a) + EQClip(a), 0.0)
                EQCrop(a) = Math.Max(EQCropTop(a) + EQCrop(a), 0.0)
            Next a
' Reached both after a normal run and after an abort.
EndSub:
            'Clip and Crop add - for total soil earth pressure:
            Select Case DR_SIDE
                ' Side -1 stores the pressures as positive values, and side 1 stores them negated.
                Case -1
                    For a = 0 To h
                        MyW.EarthquakeAc(a, MyN) = EQClip(a)
                        MyW.EarthquakeAd(a, MyN) = EQCrop(a)
                    Next
                Case 1
                    For a = 0 To h
                        MyW.EarthquakeAc(a, MyN) = -EQClip(a)
                        MyW.EarthquakeAd(a, MyN) = -EQCrop(a)
                    Next a
            End Select
            ' Node h keeps its upper value but loses its lower one, and every node below h gets no
            ' seismic load.
            If ST.EQ_Hexc = True Then 'user selected to apply EQ pressure only down to excavation:
                MyW.EarthquakeAd(h, MyN) = 0.0# 'to be on the safe side
                For a = h + 1 To MyW.NodeCount
                    If a <= MyW.NodeCount Then
                        MyW.EarthquakeAc(a, MyN) = 0.0#
                        MyW.EarthquakeAd(a, MyN) = 0.0#
                    End If
                Next a
            End If
        End Sub
        ''' <summary>
        ''' Applies a uniform pressure q = SVT x (1 - az) x ax x EQ_B from nTOP down to node h. SVT
        ''' is the driving side's at-rest total stress at node h. h equals NodeCount on every path
        ''' shown, so the load runs to the bottom node. The method echoes its working to tempECHO
        ''' and optionally writes the formula to MyXML.
        ''' </summary>
        Public Shared Sub Seismic_SEMIRIGID(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim h As Integer = MyW.NodeCount
            Dim i As Integer
            Dim Hei As Double
            Dim AxH As Double

            Dim HexcSeism As Double
            Dim Bfact As Double

            'preliminary calculations:
            Hei = MyW.RES.Top - MyW.RES.L
            h = MyW.NodeCount

            If ST.EQ_Hexc = True Then
                h = MyW.NodeCount
                tempECHO &= MySpaceS & "* Seismic pressures are added only from top to excavation elevation" & vbCrLf
            Else
                tempECHO &= MySpaceS & "* Seismic pressures are added from top to bottom of wall." & vbCrLf
            End If
            If OptRecordXML = True Then 'write in xml document
                If ST.EQ_Hexc = True Then
                    MyXML.Add_SimpleText("Seismic pressures are added only from top to excavation subgrade:")
                Else
                    MyXML.Add_SimpleEqual("Seismic pressures are added from top to bottom of wall at El", "bot", Math.Round(Hei, 3), MyI.UnitL)
                End If
            End If

            Dim nTOP As Integer
            Dim VtotEX As Double
            Dim SVT As Double
            Dim WSLeft As Double
            Dim WSRight As Double

            'calculate total vertical pressure, EX in Centerline method for Eq calculations:
            'recalculate intial stage (point on ground surface & coresponding aVTot for y-centerline SemiRigid distance:
            WSLeft = ModMain.Y_Surface(MyW.RES.x, ST)
            WSRight = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)

            ' Any exception ends the routine silently, and values already written to the
            ' Earthquake arrays stay.
            Try
                ' The start node comes from the stage's RES.bc entry unless a branch below moves
                ' it.
                nTOP = MyW.RES.bc(MyN)
                Select Case DR_SIDE
                    Case -1
                        SVT = MyW.AtRestT(h, MyN)
                        ' For the left side, a higher right surface moves nTOP to the bottom node.
                        ' The seismic height is then zero and the pressure becomes zero.
                        If WSRight > WSLeft Then 'no need to recalcualte pressures higher
                            nTOP = MyW.NodeCount
                            h = MyW.NodeCount
                        End If
                        tempECHO &= MySpaceS & "* Surface elevation (left) ELtop = " & WSLeft & ", bottom (right) Elbot= " & WSRight & vbCrLf
                    Case 1
                        SVT = MyW.AtRestU(h, MyN)
                        ' For the right side, a lower right surface starts the load at the node
                        ' nearest the right surface elevation.
                        If WSRight < WSLeft Then
                            nTOP = MyW.Find_iAtEL(WSRight)
                            h = MyW.NodeCount
                        End If
                        tempECHO &= MySpaceS & "* Surface elevation (left) ELtop = " & WSRight & ", bottom (right) Elbot= " & WSLeft & vbCrLf
                End Select
                tempECHO &= MySpaceS & "* Total vertical stress on retained side at ELexc SVT= " & Math.Round(SVT, 3) & MyI.UnitS & vbCrLf

                ' Height from the start node to node h, clamped at zero.
                HexcSeism = MyW.RES.EL(nTOP) - MyW.RES.EL(h)  'height considered under earthquake pressures
                HexcSeism = Math.Max(HexcSeism, 0.0#)

                If OptRecordXML = True Then 'write in xml document
                    MyXML.Add_SimpleEqual(GREEK_Sigma, "vTot.bot", Math.Round(SVT, 3), MyI.UnitS & " (total vertical stress at bottom)")
                    MyXML.Add_SimpleEqual("H", "eq", Math.Round(HexcSeism, 3), MyI.UnitL & " (height considered in seismic pressures)")
                End If
                'ADD 08/30/2008
                If HexcSeism = 0.0# Then SVT = 0.0#

                Bfact = ST.EQ_R
                Bfact = Math.Max(1.0#, Bfact)
                ' Uses the signed horizontal acceleration. Example: SVT = 100, az = 0.1, ax = 0.2
                ' and EQ_B = 1.5 give 100 x 0.9 x 0.2 x 1.5 = 27.
                VtotEX = SVT * (1.0# - ST.EQ_az) * ST.EQ_ax * ST.EQ_B

                tempECHO &= MySpaceS & "* Seismic pressure (rectangular diagram) EQ =  SVFT x (1-Az) x Ax x Bfactor = " & vbCrLf
                tempECHO &= MySpaceS & "*     EQ= " & Math.Round(SVT, 3) & " x (1 - " & Math.Round(ST.EQ_az, 3) & ") x " & Math.Round(ST.EQ_ax, 3) & " x " & ST.EQ_B & " = " & Math.Round(VtotEX, 3) & MyI.UnitS & vbCrLf
                tempECHO &= vbCrLf
                If OptRecordXML = True Then 'write in xml document
                    MyXML.Add_SimpleEqual("B", "eq", Math.Round(ST.EQ_B, 3), " (semirigid seismic method factor)")
                    Dim s(3) As String
                    s(0) = MyXML.Return_OneParameter(GREEK_Sigma, "vTot.bot", "")
                    s(1) = MyXML.Return_OneParameter("(1 - A", "z", "")
                    s(2) = MyXML.Return_OneParameter(") A", "x", "")
                    s(3) = MyXML.Return_OneParameter("B", "eq", "")
                    MyXML.Add_GenericEquations("q", "h.eq", s, Math.Round(VtotEX, 3), MyI.UnitS & " (earthquake pressure applied as rectangular distribution)")
                End If
                For i = nTOP To h
                    ' Every node from nTOP to h gets the same value for both Ac and Ad, giving the
                    ' rectangular diagram.
                    MyW.EarthquakeAc(i, MyN) = -DR_SIDE * VtotEX
                    MyW.EarthquakeAd(i, MyN) = -DR_SIDE * VtotEX
                Next i
                If ST.EQ_Hexc = True AndAlso h < MyW.NodeCount Then
                    MyW.EarthquakeAd(h, MyN) = 0.0# 'set to zero for explicit zero load for excavator
                    For i = h + 1 To MyW.NodeCount

                        MyW.EarthquakeAc(i, MyN) = 0.0#
                        MyW.EarthquakeAd(i, MyN) = 0.0#
                    Next i
                End If

                'set to zero for top of wall
                MyW.EarthquakeAc(nTOP, MyN) = 0.0# : MyW.EarthquakeAd(h, MyN) = 0.0#

                'add seismic pressures for pressure
                AxH = ST.EQ_ax
                Dim EQClip(MyW.NodeCount), EQCrop(MyW.NodeCount) As Double
                For i = 0 To h
                    EQClip(i) = Math.Max(EQClip(i), 0.0#)
                    EQCrop(i) = Math.Max(EQCrop(i), 0.0#)
                Next


                Select Case DR_SIDE
                    Case -1
                        For i = 0 To MyW.NodeCount
                            MyW.EarthquakeAc(i, MyN) += EQClip(i)
                            MyW.EarthquakeAd(i, MyN) += EQCrop(i)
                        Next i

                    Case 1
                        For i = 0 To MyW.NodeCount
                            MyW.EarthquakeAc(i, MyN) += -EQClip(i)
                            MyW.EarthquakeAd(i, MyN) += -EQCrop(i)
                        Next i
                End Select
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Interpolates linearly between (EQ_Ztop, EQ_Utop) and (EQ_Zbot, EQ_Ubot) at nodes whose
        ''' elevation lies in that range. Nodes outside the range keep whatever the Earthquake
        ''' arrays already held. Afterwards Ac is zeroed at the first node at or below Ztop and at
        ''' node 0, and Ad is zeroed at the first node at or below Zbot and at node nn.
        ''' </summary>
        Public Shared Sub CALC_EQ_USER(ByRef MyN As Integer, ByVal DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'calculates user input EQ pressure
            Dim i As Integer
            Dim nn As Integer = MyW.NodeCount
            ' Caps the loop so indexing RES.EL stays within its bounds.
            nn = Math.Min(nn, MyW.RES.EL.GetUpperBound(0))
            Dim dy As Double
            Dim EQP As Double
            Dim EQSlope As Double

            If OptRecordXML = True Then 'write in xml document
                MyXML.Add_SimpleEqual("EQ", "top", Math.Round(ST.EQ_Utop, 3), MyI.UnitS & " (user defined seismic pressure at Ztop)")
                MyXML.Add_SimpleEqual("Z", "top", Math.Round(ST.EQ_Ztop, 3), MyI.UnitL & " (top elevation for seismic pressures)")
                MyXML.Add_SimpleEqual("EQ", "bot", Math.Round(ST.EQ_Ubot, 3), MyI.UnitS & " (user defined seismic pressure at Zbot)")
                MyXML.Add_SimpleEqual("Z", "bot", Math.Round(ST.EQ_Zbot, 3), MyI.UnitL & " (bottom elevation for seismic pressures)")
            End If
            Try
                ' Example: Utop = 0, Ubot = 20, Ztop = 10 and Zbot = 0 give a slope of 20 / -10 =
                ' -2. At EL 5, dy = -5 and EQP = 10. Floating division does not throw. When both
                ' elevations and both pressures are equal the slope is NaN, and nothing is
                ' written.
                EQSlope = (-ST.EQ_Utop + ST.EQ_Ubot) / (ST.EQ_Zbot - ST.EQ_Ztop) ' (EQP_bot - EQP_Top) / (Z_bot-Z_top)
                If Double.IsNaN(EQSlope) = False Then
                    For i = 0 To nn
                        If MyW.RES.EL(i) <= ST.EQ_Ztop And MyW.RES.EL(i) >= ST.EQ_Zbot Then 'within y-range are effected, if y-range is within elev range of wall
                            dy = (MyW.RES.EL(i) - ST.EQ_Ztop)  'get distance of current EL, from Y_top:
                            EQP = ST.EQ_Utop + EQSlope * dy 'get pressures from canstravined line
                            MyW.EarthquakeAc(i, MyN) = -DR_SIDE * EQP
                            MyW.EarthquakeAd(i, MyN) = -DR_SIDE * EQP
                        End If
                    Next i

                    ' Elevations fall with index, so the first match is the top node of the loaded
                    ' range.
                    For i = 0 To nn
                        If MyW.RES.EL(i) <= ST.EQ_Ztop Then
                            MyW.EarthquakeAc(i, MyN) = 0.0#
                            Exit For
                        End If
                    Next i
                    For i = 0 To nn
                        If MyW.RES.EL(i) <= ST.EQ_Zbot Then
                            MyW.EarthquakeAd(i, MyN) = 0.0#
                            Exit For
                        End If
                    Next i
                    MyW.EarthquakeAc(0, MyN) = 0.0#
                    MyW.EarthquakeAd(nn, MyN) = 0.0#
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Builds a piecewise-linear profile from the stage's PressureSettings points (Y, P) listed
        ''' from top down. EQI and EQJ are then written to every node, replacing earlier values and
        ''' leaving zero where no segment reaches.
        ''' </summary>
        Public Shared Sub Calc_EQ_Custom(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings)
            'calculates user custom EQ pressure:
            Dim i As Integer
            Dim nn As Integer = MyW.NodeCount
            Dim k As Integer
            Dim NumH As Integer
            Dim j As Integer
            Dim EQI(nn) As Double
            Dim EQJ(nn) As Double
            Dim Slope As Double
            Dim EQP As Double

            ' With an empty point list NumH is -1, so neither branch runs and every node receives
            ' zero.
            NumH = ST.PressureSettings.Points.Count - 1
            If NumH > 0 Then
                For j = 0 To NumH - 1
                    ' Only falling segments are interpolated and equal-Y segments form steps.
                    ' Rising segments are skipped.
                    If ST.PressureSettings.Y(j + 1) < ST.PressureSettings.Y(j) Then
                        Try
                            Slope = (ST.PressureSettings.P(j + 1) - ST.PressureSettings.P(j)) / (ST.PressureSettings.Y(j + 1) - ST.PressureSettings.Y(j))
                        Catch ex As Exception
                        End Try
                        For k = 0 To MyW.NodeCount
                            If MyW.RES.EL(k) <= ST.PressureSettings.Y(j) And MyW.RES.EL(k) >= ST.PressureSettings.Y(j + 1) Then
                                ' Example: points (10, 0) and (4, 30) give a slope of 30 / -6 =
                                ' -5. At EL 7 the pressure is 0 - 5 x (7 - 10) = 15.
                                EQP = ST.PressureSettings.P(j) + Slope * (MyW.RES.EL(k) - ST.PressureSettings.Y(j))
                                EQI(k) = EQP
                                EQJ(k) = EQP
                            End If
                            ' Elevations fall with k, so once a node is below this segment no
                            ' later node can be inside it.
                            If MyW.RES.EL(k) < ST.PressureSettings.Y(j + 1) Then Exit For
                        Next
                    ElseIf ST.PressureSettings.Y(j) = ST.PressureSettings.Y(j + 1) Then
                        'vertical line
                        For k = 0 To MyW.NodeCount - 1
                            ' Picks the node interval with EL(k) >= Y > EL(k+1). The upper value
                            ' goes to EQI and the lower value to EQJ, forming a pressure step at
                            ' that node.
                            If ST.PressureSettings.Y(j) <= MyW.RES.EL(k) And ST.PressureSettings.Y(j) > MyW.RES.EL(k + 1) Then 'within y-range are effected, if y-range is within elev range of wall
                                EQI(k) = ST.PressureSettings.P(j)
                                EQJ(k) = ST.PressureSettings.P(j + 1)
                            End If
                        Next
                    End If
                Next j
                ' Removes the lower value at the node nearest the last point's elevation, except
                ' at node 0, so the profile ends there.
                i = MyW.Find_iAtEL(ST.PressureSettings.Y(NumH))
                If i > 0 And i <= nn Then
                    EQJ(i) = 0.0#
                End If
            ElseIf NumH = 0 Then
                'Fill out top values:
                EQP = ST.PressureSettings.P(0)
                For k = 0 To MyW.NodeCount
                    If MyW.RES.EL(k) < ST.PressureSettings.Y(0) Then
                        EQI(k) = EQP
                        EQJ(k) = EQP
                    End If
                    If MyW.RES.EL(k) = ST.PressureSettings.Y(0) Then
                        EQI(k) = 0
                        EQJ(k) = EQP
                    End If
                Next
            End If
            ' The bottom node's lower value is always zero.
            EQJ(MyW.NodeCount) = 0.0#
            For i = 0 To MyW.NodeCount
                MyW.EarthquakeAc(i, MyN) = -DR_Side * EQI(i)
                MyW.EarthquakeAd(i, MyN) = -DR_Side * EQJ(i)
            Next i
        End Sub
    End Class
End Module
