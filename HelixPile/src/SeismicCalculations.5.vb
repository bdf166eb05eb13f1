' Computes the earthquake pressure profile on one wall side for stage j and writes it into
' sp.EarthquakeAc and sp.EarthquakeAd, appending a readable report of the equivalent linear
' parameters to FILE_VIEW. For each node it reads a base value from the at-rest data, scales two
' spring sets (A and B) and passes each through KEFF_R_SHI, which is called silently for every
' node and again in its reporting form whenever the soil index changes. The per-node products are
' integrated over the node spacing into one total and redistributed as a linear profile from node
' MY_EL_i downward. The profile is clipped at the floor value and stored with a sign set by ITER.
' If a check fails part-way, a message box is shown and the method jumps straight to storing
' results.
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        Public Shared Sub CALC_EQ_R_SHI(ByRef j As Integer, ByRef ITER As Integer, ByRef sp As WallAnalysis.WallSolver, ByRef dp As StageListHelpers.StageSettings, ByRef xp As FlowBoundaryHelpers.FlowSettings, ByRef rp As ProjectInfoHelper.ProjectInfo2, ByRef FILE_VIEW As String, ByRef NewLine As String)
            'ITER=-1 LEFT WALL
            'ITER=1 RIGHT WALL
            Dim last_Layer_ind As Integer
            Dim NLAYER As Integer = sp.NodeCount
            Dim NWALL As Integer = sp.RES.Nd
            ' Every per-node array below is sized from this count, so indices run 0 to NLAYER
            ' inclusive. qky and qry are sized from sp.NodeCount instead, because the
            ' redistribution may write up to that node.
            NLAYER = NWALL
            Dim MY_EL_s As Double = SurfaceCalculations.Y_SurfaceNoWalls(sp.RES.x, dp)
            Dim MY_EL_i As Integer = sp.Find_iAtEL(MY_EL_s)
            Dim MY_EL_top As Double

            MY_EL_i = CInt(MY_EL_top = sp.RES.Top - sp.RES.L)
            NWALL = sp.RES.Nd
            NLAYER = NWALL

            Dim KEFF(NLAYER) As Double
            Dim VMAXOUTR(NLAYER) As Double
            Dim shsq(NLAYER) As Double
            Dim bALT As Boolean

            Dim QCY_i As Double
            Dim QEY_i As Double
            Dim GMAXORG As Double
            Dim PHIS As Double
            Dim PHISORG As Double
            Dim ZTHICK As Double
            Dim Ro As Double
            Dim QEY(NLAYER) As Double
            Dim QCY(NLAYER) As Double
            Dim qky(sp.NodeCount) As Double
            Dim qry(sp.NodeCount) As Double
            Dim rufL(NLAYER) As Double
            Dim FILE_CULPRIT As String
            Dim gl As Double
            Dim gr As Double
            Dim ru As Double

            Dim WATER_LEVEL_LEFT As Double
            Dim WATER_LEVEL_RIGHT As Double
            Dim SOILINDEX As Integer
            Dim bPressure As Double

            ' Water levels are sampled at the wall's left face (x) and right face (x + W). Only
            ' the branch matching ITER compares its level with the ground surface.
            WATER_LEVEL_LEFT = FlowBoundaryHelpers.Y_water(j, dp.WaterData, sp.RES.x, sp.RES.x)
            WATER_LEVEL_RIGHT = FlowBoundaryHelpers.Y_water(j, dp.WaterData, sp.RES.x + sp.RES.W, sp.RES.x + sp.RES.W)

            ZTHICK = Math.Abs(dp.EQ_ax)
            Ro = dp.EQ_az

            ' ru is the limit each scaled e-spring value is compared with after every KEFF_R_SHI
            ' evaluation. PHIS and PHISORG share one stored factor, so c and e values are scaled
            ' alike.
            ru = (ZTHICK / (BinaryResources.GetDouble(9) - Ro))
            PHIS = BinaryResources.GetDouble(9)
            PHISORG = BinaryResources.GetDouble(9)

            ' ITER = -1 uses the at-rest T data and the Active spring sets with WaterPressureO.
            ' Any other value takes the right-wall branch, but results are stored only for -1 and
            ' 1.
            If ITER = -1 Then

                Dim dbYsToil As Double

                dbYsToil = SurfaceCalculations.Y_SurfaceNoWalls(sp.RES.x, dp)
                If dbYsToil < WATER_LEVEL_LEFT Then
                    ' Only positive submergence counts. For example, water at 5 and ground at 3
                    ' give 2 × Height × Gap. With the ground at or above the water, bPressure
                    ' stays 0.
                    bPressure = (WATER_LEVEL_LEFT - dbYsToil) * xp.Height * rp.Gap
                End If

                ' Left-wall loop. SOILINDEX starts at the Integer default of 0 and holds the soil
                ' index last written to the report.
                For i = 0 To NLAYER
                    GMAXORG = sp.AtRestT(i, j)
                    QEY_i = sp.ActiveSpringsA(i).c(j) * PHISORG
                    QCY_i = sp.ActiveSpringsA(i).e(j) * PHIS
                    ' Only nodes above the floor value get a factor. Other nodes keep KEFF(i) = 0
                    ' from array creation, so their qky(i) is 0.
                    If GMAXORG > BinaryResources.GetDouble(8) Then
                        KEFF(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT)
                        ' CInt of a comparison is 0 only when it is False. A header is written
                        ' when this node's soil index differs from the last reported one, and also
                        ' at the final node.
                        If CInt(sp.ActiveSpringsA(i).SoilIndex(j) = SOILINDEX) = 0 Or i = NLAYER Then
                            FILE_VIEW = FILE_VIEW & NewLine & "EQUIVALENT LINEAR PARAMETERS FOR " & Math.Round((sp.RES.EL(i)), 3) & vbCrLf

                            ' This second call uses the reporting overload, which appends its own
                            ' detail to FILE_VIEW. That is why the elevation header must be
                            ' appended just before it and the value line just after it.
                            KEFF(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT, FILE_VIEW, NewLine, rp)
                            qky(i) = GMAXORG * KEFF(i) * (BinaryResources.GetDouble(9) - Ro)
                            FILE_VIEW = FILE_VIEW & NewLine & "at elev = " & Math.Round(qky(i), 3) & " Layer " & rp.Grade & "    "
                            SOILINDEX = sp.ActiveSpringsA(i).SoilIndex(j)
                        End If
                    End If
                    ' Recomputed outside the If so that every node, including those at or below
                    ' the floor, gets a qky entry.
                    qky(i) = GMAXORG * KEFF(i) * (BinaryResources.GetDouble(9) - Ro)

                    ' bALT is set after each spring evaluation and is also passed into the next
                    ' KEFF_R_SHI call. So the B-set call for node i, and the A-set call for node i
                    ' + 1, see the outcome of the check just before them.
                    If (ru < QCY_i) Then
                        bALT = True
                    Else
                        bALT = False
                    End If

                    ' CInt(True) is -1, so this branch runs only when bALT is False, meaning the
                    ' e-spring value did not exceed ru. The jump skips the rest of the method's
                    ' calculation. QEY and QCY are still all zero, so every node is stored as 0.
                    If CInt(bALT) = 0 And GMAXORG > BinaryResources.GetDouble(8) Then
                        FILE_CULPRIT = "For static elastic moduli" & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "dynamic effects are likely to be more significant, and " & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "accelerations in this structure may be underestimated. " & vbCrLf
                        MsgBox(FILE_CULPRIT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Isoil")
                        ' Every line break in the warning is followed by NewLine and another
                        ' break, so the warning text appears with line separation in the report.
                        FILE_CULPRIT = vbCrLf & FILE_CULPRIT.Replace(vbCrLf, vbCrLf & NewLine & vbCrLf)
                        FILE_VIEW = FILE_VIEW & FILE_CULPRIT & vbCrLf
                        GoTo WriteResults
                    End If

                    ' The B spring set repeats the A-set steps into VMAXOUTR and qry. Its header
                    ' test has no final-node case, so a header is written only when the soil index
                    ' changes.
                    QEY_i = sp.ActiveSpringsB(i).c(j) * PHISORG
                    QCY_i = sp.ActiveSpringsB(i).e(j) * PHIS

                    If GMAXORG > BinaryResources.GetDouble(8) Then
                        VMAXOUTR(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT)

                        If sp.ActiveSpringsB(i).SoilIndex(j) <> SOILINDEX Then

                            FILE_VIEW = FILE_VIEW & NewLine & "EQUIVALENT LINEAR PARAMETERS FOR " & Math.Round((sp.RES.EL(i)), 3) & vbCrLf

                            VMAXOUTR(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT, FILE_VIEW, NewLine, rp)
                            qry(i) = GMAXORG * VMAXOUTR(i) * (BinaryResources.GetDouble(9) - Ro)
                            FILE_VIEW = FILE_VIEW & NewLine & "at elev = " & Math.Round(qry(i), 3) & " Layer " & rp.Grade & "    "
                            SOILINDEX = sp.ActiveSpringsB(i).SoilIndex(j)
                        End If
                    End If
                    qry(i) = GMAXORG * VMAXOUTR(i) * (BinaryResources.GetDouble(9) - Ro)

                    If (ru < QCY_i) Then
                        bALT = True
                    Else
                        bALT = False
                    End If

                    If CInt(bALT) = 0 And GMAXORG > BinaryResources.GetDouble(8) Then
                        FILE_CULPRIT = "For static elastic moduli" & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "dynamic effects are likely to be more significant, and " & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "accelerations in this structure may be underestimated. " & vbCrLf

                        MsgBox(FILE_CULPRIT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Isoil")
                        FILE_CULPRIT = vbCrLf & FILE_CULPRIT.Replace(vbCrLf, vbCrLf & NewLine & vbCrLf)
                        FILE_VIEW = FILE_VIEW & FILE_CULPRIT & vbCrLf
                        GoTo WriteResults
                    End If
                    ' This is reached only when neither check caused a jump, so after an early
                    ' exit shsq keeps zeros.
                    shsq(i) = ZTHICK
                Next

                For i = 0 To NLAYER
                    ' Each node's water-pressure magnitude for this stage is scaled by ZTHICK.
                    rufL(i) = Math.Abs(sp.WaterPressureO(i, j)) * shsq(i)
                Next

            Else  'FUNCTION RIGHT WALL

                Dim dbYsToil As Double

                ' Right-wall branch. The surface and water level are sampled at x + W.
                dbYsToil = SurfaceCalculations.Y_SurfaceNoWalls(sp.RES.x + sp.RES.W, dp)
                If dbYsToil < WATER_LEVEL_RIGHT Then
                    bPressure = (WATER_LEVEL_RIGHT - dbYsToil) * xp.Height * rp.Gap
                End If
                ' Starting at -1 makes the first reported A-set node print its header, whatever
                ' its soil index is.
                SOILINDEX = -1

                For i = 0 To NLAYER

                    ' On this side the submerged pressure is subtracted before the floor test. A
                    ' large enough bPressure can therefore push a node below the floor and leave
                    ' its factors at 0.
                    GMAXORG = sp.AtRestU(i, j) - bPressure
                    QEY_i = sp.PassiveSpringsA(i).c(j) * PHISORG
                    QCY_i = sp.PassiveSpringsA(i).e(j) * PHIS
                    If GMAXORG > BinaryResources.GetDouble(8) Then
                        KEFF(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT)

                        If CInt(sp.PassiveSpringsA(i).SoilIndex(j) = SOILINDEX) = 0 Or i = NLAYER Then
                            FILE_VIEW = FILE_VIEW & NewLine & "EQUIVALENT LINEAR PARAMETERS FOR " & Math.Round((sp.RES.EL(i)), 3) & vbCrLf

                            KEFF(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT, FILE_VIEW, NewLine, rp)
                            qky(i) = GMAXORG * KEFF(i) * (BinaryResources.GetDouble(9) - Ro)
                            FILE_VIEW = FILE_VIEW & NewLine & "at elev = " & Math.Round(qky(i), 3) & " Layer " & rp.Grade & "    "
                            SOILINDEX = sp.PassiveSpringsA(i).SoilIndex(j)
                        End If
                    End If
                    qky(i) = GMAXORG * KEFF(i) * (BinaryResources.GetDouble(9) - Ro)
                    If (ru < QCY_i) Then
                        bALT = True
                    Else
                        bALT = False
                    End If

                    ' Unlike the left-wall branch, the right-wall warning is only shown in a
                    ' message box and is not appended to FILE_VIEW.
                    If CInt(bALT) = 0 And GMAXORG > BinaryResources.GetDouble(8) Then
                        FILE_CULPRIT = "For static elastic moduli" & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "dynamic effects are likely to be more significant, and " & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "accelerations in this structure may be underestimated. " & vbCrLf
                        MsgBox(FILE_CULPRIT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Isoil")
                        GoTo WriteResults
                    End If

                    QEY_i = sp.PassiveSpringsB(i).c(j) * PHISORG
                    QCY_i = sp.PassiveSpringsB(i).e(j) * PHIS

                    If GMAXORG > BinaryResources.GetDouble(8) Then
                        VMAXOUTR(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT)
                        If sp.PassiveSpringsB(i).SoilIndex(j) <> SOILINDEX Then
                            FILE_VIEW = FILE_VIEW & NewLine & "EQUIVALENT LINEAR PARAMETERS FOR " & Math.Round((sp.RES.EL(i)), 3) & vbCrLf

                            VMAXOUTR(i) = KEFF_R_SHI(QCY_i, QEY_i, ZTHICK, Ro, GMAXORG, bALT, FILE_VIEW, NewLine, rp)
                            qry(i) = GMAXORG * VMAXOUTR(i) * (BinaryResources.GetDouble(9) - Ro)
                            FILE_VIEW = FILE_VIEW & NewLine & "at elev = " & Math.Round(qry(i), 3) & " Layer " & rp.Grade & vbCrLf
                            SOILINDEX = sp.PassiveSpringsB(i).SoilIndex(j)
                        End If
                    End If
                    qry(i) = GMAXORG * VMAXOUTR(i) * (BinaryResources.GetDouble(9) - Ro)
                    If (ru < QCY_i) Then
                        bALT = True
                    Else
                        bALT = False
                    End If

                    If CInt(bALT) = 0 And GMAXORG > BinaryResources.GetDouble(8) Then
                        FILE_CULPRIT = "For static elastic moduli" & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "dynamic effects are likely to be more significant, and " & vbCrLf
                        FILE_CULPRIT = FILE_CULPRIT & "accelerations in this structure may be underestimated. " & vbCrLf
                        MsgBox(FILE_CULPRIT, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "Isoil")
                        GoTo WriteResults
                    End If
                    shsq(i) = ZTHICK
                Next
                For i = 0 To NLAYER
                    ' This side uses WaterPressureP.
                    rufL(i) = Math.Abs(sp.WaterPressureP(i, j)) * shsq(i)
                Next

            End If


            Dim ElementCum As Double
            ' Trapezoid-like accumulation over consecutive node pairs. It pairs qky of the lower
            ' node with qry of the upper node and divides by a stored constant. For example, with
            ' spacing 2 and qky(1) + qry(0) = 6, that interval adds 12 divided by that constant.
            ' Sums below the floor are raised to the floor first.
            For i = 0 To NLAYER - 1
                gl = sp.RES.EL(i) - sp.RES.EL(i + 1)
                ElementCum = ElementCum + (gl * Math.Max(qky(i + 1) + qry(i), BinaryResources.GetDouble(8)) / BinaryResources.GetDouble(11))
            Next

            Dim qms As Double, qmb As Double


            ' Both branches replace the per-node values from MY_EL_i down with a linear profile.
            ' The upper end is c155·qms and the slope is qmb. Since qmb·gr = c111·qms, the far end
            ' is qms·(c155 − c111). The branches differ only in whether the profile ends at
            ' sp.NodeCount or at NLAYER. If gr is 0, the Double divisions give infinity or NaN
            ' rather than throwing.
            If dp.EQ_Hexc = False Then
                gr = sp.RES.EL(MY_EL_i) - sp.RES.EL(sp.NodeCount)
                qms = BinaryResources.GetDouble(11) * ElementCum / gr
                qmb = BinaryResources.GetDouble(111) * qms / gr
                For i = MY_EL_i To sp.NodeCount
                    qky(i) = BinaryResources.GetDouble(155) * qms - qmb * (sp.RES.EL(MY_EL_i) - sp.RES.EL(i))
                    qry(i) = BinaryResources.GetDouble(155) * qms - qmb * (sp.RES.EL(MY_EL_i) - sp.RES.EL(i))

                Next

                ' The A-side value is forced to the floor at the starting node, and the B-side
                ' value at the last node.
                qky(MY_EL_i) = BinaryResources.GetDouble(8)
                qry(sp.NodeCount) = BinaryResources.GetDouble(8)
            Else
                gr = sp.RES.EL(MY_EL_i) - sp.RES.EL(NLAYER)
                qms = BinaryResources.GetDouble(11) * ElementCum / gr
                qmb = BinaryResources.GetDouble(111) * qms / gr
                For i = MY_EL_i To NLAYER
                    qky(i) = BinaryResources.GetDouble(155) * qms - qmb * (sp.RES.EL(MY_EL_i) - sp.RES.EL(i))
                    qry(i) = BinaryResources.GetDouble(155) * qms - qmb * (sp.RES.EL(MY_EL_i) - sp.RES.EL(i))
                Next

                If NWALL < NLAYER Then
                    qry(MY_EL_i) = BinaryResources.GetDouble(8)
                    For i = NWALL + 1 To NLAYER
                        qky(i) = BinaryResources.GetDouble(8)
                        qry(i) = BinaryResources.GetDouble(8)
                    Next
                    qky(sp.NodeCount) = BinaryResources.GetDouble(8)
                    qry(sp.NodeCount) = BinaryResources.GetDouble(8)
                End If
            End If


            ' Sums the profile into QEY and QCY while clipping every node at the floor. QEY and
            ' QCY are otherwise still zero here, so each result is max(qky(i), floor), except at
            ' index 0. There QEY(0) was first set to the floor and the floor is added once.
            last_Layer_ind = Math.Max(last_Layer_ind, 0)
            QEY(last_Layer_ind) = BinaryResources.GetDouble(8)
            For i = 0 To NLAYER
                QEY(i) = Math.Max(qky(i) + QEY(i), BinaryResources.GetDouble(8))
                QCY(i) = Math.Max(qry(i) + QCY(i), BinaryResources.GetDouble(8))

            Next

WriteResults:
            Select Case ITER
                Case -1
                    For i = 0 To NLAYER
                        sp.EarthquakeAc(i, j) = QEY(i)
                        sp.EarthquakeAd(i, j) = QCY(i)
                    Next
                Case 1
                    For i = 0 To NLAYER
                        sp.EarthquakeAc(i, j) = -QEY(i)
                        sp.EarthquakeAd(i, j) = -QCY(i)
                    Next
            End Select

            ' With EQ_Hexc set, the B-side value at NLAYER and both values at every node past
            ' NLAYER up to sp.NodeCount are reset to the floor. When sp.NodeCount does not exceed
            ' NLAYER, the loop does not run.
            If dp.EQ_Hexc = True Then
                sp.EarthquakeAd(NLAYER, j) = BinaryResources.GetDouble(8)

                For i = NLAYER + 1 To sp.NodeCount
                    If i <= sp.NodeCount Then
                        sp.EarthquakeAc(i, j) = BinaryResources.GetDouble(8)
                        sp.EarthquakeAd(i, j) = BinaryResources.GetDouble(8)
                    End If
                Next
            End If

        End Sub


    End Class

End Module
