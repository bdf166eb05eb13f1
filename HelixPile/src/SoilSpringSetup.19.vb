Imports System.Math

Partial Module SoilSpringSetup
    ' The divisor that turns the wall adhesion (adhesionPerSu) into a ratio of the cohesion, as its other
    ' readers take it (SoilSpringSetup.4: adhesionPerSu / the same number).
    Private ReadOnly ONE_THIRD_RAD As Double = BinaryResources.GetDouble(88)
    ''' <summary>
    ''' Recomputes the passive-side spring values of node SI_p for wall friction. It derives a
    ''' friction angle Fr, then uses WallSoil.CalcMethodKp to pick a passive coefficient with
    ''' friction (Kp) and a reference one (Kp_Def). Node.R and Node.Flow are scaled by the ratio of
    ''' the two passive pressures. Report text goes to TextToWrite, and to WorkSheet when FileOpen,
    ''' only for a node whose soil index differs from PrevInc_WallSoil or for the last wall node;
    ''' PrevInc_WallSoil is then updated for the caller's next call.
    ''' </summary>
    Sub Resist_ReCALC_WallFriction_SoilSpring(ByRef Node As SoilMath.SoilData2, ByRef SI_p As Integer, ByRef WallSoil As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.WallSolver, ByRef PrevInc_WallSoil As Integer, ByRef PrevSect_WallSoil As Integer, ByRef TextToWrite As String, ByRef TextToWriteParam As String, ByRef FS As Double, ByRef ULS_FS_Resist As Double, ByRef FileOpen As Boolean, ByRef WorkSheet As FormulaFormatting.FractionBuilder, ByRef NodeVarName As String, ByRef vOfEdge_Node As Double, ByRef Inc_Node As Integer, ByRef WallSoil_SoilMechVars As WallAnalysis.RetainingWall, ByRef Soils As List(Of EarthPressure.SoilLayer2), ByRef PrintReport As ProjectInfoHelper.ProjectInfo2)

        ' Phi is used below as an angle in radians; the φ report line converts it with 180/PI.
        Dim Phi As Double = Node.VoidRatio(SI_p)
        Dim Kp, Kp_Def As Double
        ' R and Flow are saved before scaling because they are overwritten from these copies
        ' further down, so the ratio applies once to the incoming values.
        Dim FR_Node_SoilLayerPrev As Double = Node.R(SI_p)
        Dim FR_Cum_SoilLayerPrev As Double = Node.Flow(SI_p)
        Dim Fr, Fr_Def As Double


        ' Delta normally comes from BottomReaction at PrevSect_WallSoil. It feeds
        ' Return_WallFriction, the inclined-wall adjustment and the Kp calls of cases 4 to 6 and
        ' Else.
        Dim Delta As Double = Wall.BottomReaction(PrevSect_WallSoil)
        ' For an Inc_Node of zero or below, WaterLoadAw at the same index replaces the
        ' BottomReaction value.
        If Inc_Node <= 0 Then
            Delta = Wall.WaterLoadAw(PrevSect_WallSoil)
        End If

        Dim Kp_Wall As Double
        ' Fr is reported in degrees as δ and is the friction argument of every Kp call below;
        ' Kp_Wall is filled by this call but not read again here.
        Fr = Return_WallFriction(Phi, WallSoil_SoilMechVars, Delta, Kp_Wall, WallSoil.UseWallFRP, False)


        ' This report test recurs in every case and once more after the scaling. Every test in one
        ' call sees the old PrevInc_WallSoil, because it is only updated at the end.
        If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
            (PrevSect_WallSoil = Wall.NodeCount()) Then

            TextToWrite &= vbTab & vbTab
            TextToWrite &= TextToWriteParam & vbTab & vbTab & vbTab & vbTab & NodeVarName & vbTab & vbTab & vbTab & Soils(Node.SoilIndex(SI_p)).Name & vbTab & vbTab
            TextToWrite &= TextToWriteParam & "φ= " & Math.Round(Phi * 180 / PI, 2) & vbTab & vbTab
            TextToWrite &= TextToWriteParam & "δ= " & Math.Round(Fr * 180 / PI, 2) & vbTab & vbTab

            ' The heading row carries the node elevation rounded to 3 decimals and the panel name
            ' joined to the soil name.
            If FileOpen = True Then
                WorkSheet.Add_SimpleEqual("",
                                          "",
                                          Math.Round(Wall.RES.EL(PrevSect_WallSoil), 3),
                                          PrintReport.Panel & "" & Soils(Node.SoilIndex(SI_p)).Name)
            End If

        End If


        ' Values other than 1 to 6 fall to Case Else. In cases 6 and Else, Kp_Def is the
        ' closed-form Rankine value rather than a call.
        Select Case WallSoil.CalcMethodKp

            Case 3
                ' Kp_Def passes zero for the friction and factor arguments, while Kp passes Fr, FS
                ' and ULS_FS_Resist.
                Kp_Def = EarthPressure.Lancellota_Kp(Phi, 0, 0, True, True, 0, 0)
                Kp = EarthPressure.Lancellota_Kp(Phi, 0, Fr, True, True, FS, ULS_FS_Resist)


                ' Only cases 1, 2 and 3 adjust Kp for an inclined wall. Kp_Def is never adjusted,
                ' so the inclination reaches R and Flow only through the ratio below.
                If WallSoil_SoilMechVars.WallIsInclined Then
                    Dim clsKP As New KpFactorModule.InclinedWallKpCalculator
                    Kp = clsKP.Adjust_Kp_InclinedWall(Kp, Phi, Delta, True)
                End If


                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp,EC7,Lancellota=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,EC7,Lancellota",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        ' The return value is discarded: Kp_Def was already set above, and this
                        ' call only writes the working into WorkSheet.
                        EarthPressure.Lancellota_Kp(Phi, 0, 0, True, True, 0, 0, WorkSheet)

                        If WallSoil_SoilMechVars.WallIsInclined Then
                            WorkSheet.Add_SimpleText("inclined wall and δ<0 according to Caquot and kerisel (Bowles,1988)=" & Math.Round(Delta * 180 / PI, 3) & "°")

                        End If

                    End If


                End If


            Case 1

                Kp_Def = EarthPressure.Kp_ButteeTable(0, 0, Phi, True, True)
                ' The zero-friction and friction variants differ only in the second argument, 0
                ' versus Fr.
                Kp = EarthPressure.Kp_ButteeTable(0, Fr, Phi, True, True)

                If WallSoil_SoilMechVars.WallIsInclined Then
                    Dim clsKP As New KpFactorModule.InclinedWallKpCalculator
                    Kp = clsKP.Adjust_Kp_InclinedWall(Kp, Phi, Delta, True)
                End If

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp,EC7,Lancellota=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp(δ=0)=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then

                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp",
                                                  Math.Round(Kp, 3),
                                                  "")

                    End If

                End If


            Case 2
                Kp_Def = EarthPressure.Kp_CaquotKerisel(Phi, 0, 0, True, True)
                ' Fr is the second argument here, against 0 in the Kp_Def call above.
                Kp = EarthPressure.Kp_CaquotKerisel(Phi, Fr, 0, True, True)

                If WallSoil_SoilMechVars.WallIsInclined Then
                    Dim clsKP As New KpFactorModule.InclinedWallKpCalculator
                    Kp = clsKP.Adjust_Kp_InclinedWall(Kp, Phi, Delta, True)
                End If

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp,Caquot & Kerisel=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp(δ=0)=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp",
                                                  Math.Round(Kp, 3),
                                                  "")

                        If WallSoil_SoilMechVars.WallIsInclined Then
                            WorkSheet.Add_SimpleText("inclined wall and δ<0 according to Caquot and kerisel (Bowles,1988)=" & Math.Round(Delta * 180 / PI, 3) & "°")

                        End If

                    End If

                End If


            Case 4
                ' Kp_Def passes the enum value and 0 where the Kp call passes Delta and Fr.
                Kp_Def = EarthPressure.EurocodePassiveCoefficient(Phi, 0, EC7Conditions.Dry_DryLoose, 0, True, True)
                Kp = EarthPressure.EurocodePassiveCoefficient(Phi, 0, Delta, Fr, True, True)

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp,Caquot & Kerisel=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        ' When FileOpen, Kp is replaced by this report variant's result, and that
                        ' value drives the scaling below. Otherwise the value from the plain call
                        ' stands.
                        Kp = EarthPressure.EurocodePassiveCoefficientWithReport(Phi, 0, Delta, Fr, True, True, WorkSheet)

                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,EC7",
                                                  Math.Round(Kp, 3),
                                                  "")

                        If WallSoil_SoilMechVars.WallIsInclined Then
                            WorkSheet.Add_SimpleText("inclined wall and δ<0= " _
                                                     & Math.Round(Delta * 180 / PI, 3) & "°")

                        End If

                    End If


                End If


            Case 5
                Kp_Def = EarthPressure.EurocodePassiveCoefficientAlternate(Phi, 0, EC7Conditions.Dry_DryLoose, 0, True, True)
                Kp = EarthPressure.EurocodePassiveCoefficientAlternate(Phi, 0, Delta, Fr, True, True)

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp,Caquot & Kerisel=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        ' As in case 4, an open file makes ComputeEc7KpOrr's result replace Kp
                        ' before the scaling.
                        Kp = EarthPressure.ComputeEc7KpOrr(Phi, 0, Delta, Fr, True, True, WorkSheet)

                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp(EC7-Orr)",
                                                  Math.Round(Kp, 3),
                                                  "")

                        If WallSoil_SoilMechVars.WallIsInclined Then
                            WorkSheet.Add_SimpleText("inclined wall and δ<0= " _
                                                     & Math.Round(Delta * 180 / PI, 3) & "°")

                        End If

                    End If


                End If


            Case 6

                ' This is the Rankine passive coefficient. For Phi of 30°, sin is 0.5, giving 1.5
                ' / 0.5 = 3. The denominator shrinks toward zero as Phi nears 90°.
                Kp_Def = (1 + Sin(Phi)) / (1 - Sin(Phi))
                ' Case 6 takes Kp from Coulomb_Kp_DAS, whereas Case Else uses Coulomb_Kp.
                Kp = EarthPressure.Coulomb_Kp_DAS(Phi, 0, Delta, Fr, True, True, 0, 0)

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp(Coulomb-Das)=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp(δ)=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        EarthPressure.Coulomb_Kp(Phi, 0, Delta, Fr, True, True, 0, 0)


                    End If


                End If


            Case Else

                Kp_Def = (1 + Sin(Phi)) / (1 - Sin(Phi))
                Kp = EarthPressure.Coulomb_Kp(Phi, 0, Delta, Fr, True, True, 0, 0)

                If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
                    (PrevSect_WallSoil = Wall.NodeCount()) Then

                    TextToWrite &= TextToWriteParam & ""
                    TextToWrite &= TextToWriteParam & "Kp(Coulomb-Das)=" & Math.Round(Kp_Def, 3) & vbTab & vbTab
                    TextToWrite &= TextToWriteParam & "Kp(δ)=" & Math.Round(Kp, 3) & vbTab & vbTab

                    If FileOpen = True Then
                        WorkSheet.Add_SimpleEqual("",
                                                  "Kp,Butee Handbook",
                                                  Math.Round(Kp_Def, 3),
                                                  "")

                        ' The return value is discarded, so Kp keeps the value computed above.
                        EarthPressure.Coulomb_Kp(Phi, 0, Delta, Fr, True, True, 0, 0)


                    End If


                End If


        End Select

        ' Fr_Def keeps its default 0 unless UseWallKpC is set and adhesionPerSu is positive. With
        ' 0, both square-root terms below reduce to Sqrt(Kp) and Sqrt(Kp_Def).
        If WallSoil.UseWallKpC AndAlso WallSoil_SoilMechVars.adhesionPerSu > 0 Then Fr_Def = WallSoil_SoilMechVars.adhesionPerSu / ONE_THIRD_RAD

        Dim QWallFriction, KpGamma1, DeltaAdim As Double
        ' This is the passive pressure with friction at vertical stress vOfEdge_Node. For Kp 4, v
        ' 10, cohesion 5 and Fr_Def 0: 40 + 2·5·2 = 60.
        QWallFriction = (Kp * vOfEdge_Node +
                                    2 * Node.Cohesion(SI_p) * Sqrt(Kp * (1 + Fr_Def)))

        ' The same form is built with Kp_Def, so the ratio treats the cohesion term by the square
        ' root of the coefficient, not linearly. With Kp_Def 1, v 10 and cohesion 5: 10 + 10 = 20.
        KpGamma1 = (Kp_Def * vOfEdge_Node +
                                    2 * Node.Cohesion(SI_p) * Sqrt(Kp_Def * (1 + Fr_Def)))


        ' Zero or negative reference pressure, for example v 0 and cohesion 0, cannot serve as a
        ' divisor, so the branch falls back to the plain coefficient ratio, which ignores
        ' cohesion.
        If KpGamma1 > 0 Then
            ' Continuing the example, 60 / 20 gives DeltaAdim 3, so an incoming R of 5 becomes 15.
            DeltaAdim = QWallFriction / KpGamma1
            Node.R(SI_p) = FR_Node_SoilLayerPrev * DeltaAdim
            Node.Flow(SI_p) = FR_Cum_SoilLayerPrev * DeltaAdim
        Else
            ' For Kp 6 and Kp_Def 3, both values double.
            Node.R(SI_p) = FR_Node_SoilLayerPrev * Kp / Kp_Def
            Node.Flow(SI_p) = FR_Cum_SoilLayerPrev * Kp / Kp_Def

        End If

        If (Node.SoilIndex(SI_p) <> PrevInc_WallSoil) Or
            (PrevSect_WallSoil = Wall.NodeCount()) Then

            ' The update comes after every report test of this call. The next call for the same
            ' soil index then writes no report unless it is the last wall node.
            PrevInc_WallSoil = Node.SoilIndex(SI_p)

            If FileOpen = True Then
                WorkSheet.Add_SimpleText("")
                ' The fraction row shows the elevation, the new R, PrintReport.Grade, the previous
                ' R, QWallFriction and KpGamma1, so the scaling can be checked from the report.
                WorkSheet.Add_FractionTwoByOneExtended(GeometryHelpers.ConfigTextFour,
                                                       "EL.=" & Math.Round(Wall.RES.EL(PrevSect_WallSoil), 3) & "m",
                                                       GeometryHelpers.ConfigTextFour,
                                                       "",
                                                       "",
                                                       GeometryHelpers.ConfigTextFour,
                                                       "" & GeometryHelpers.ConfigTextTen,
                                                       "",
                                                       GeometryHelpers.ConfigTextFour,
                                                       "" & GeometryHelpers.ConfigTextTen & "",
                                                       "",
                                                       Math.Round(Node.R(SI_p), 3),
                                                       PrintReport.Grade,
                                                       Math.Round(FR_Node_SoilLayerPrev, 3),
                                                       1, 1, Math.Round(QWallFriction, 3), 1, Math.Round(KpGamma1, 3))

            End If


        End If


    End Sub


    ''' <summary>Soil conditions of the EC7 passive coefficient</summary>
    Private Enum EC7Conditions
        ''' <summary>
        ''' Its value 0 fills the slot of the case 4 and 5 Kp_Def calls where the Kp calls pass
        ''' Delta.
        ''' </summary>
        Dry_DryLoose = 0
    End Enum
End Module
