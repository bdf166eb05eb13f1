' Sets up the soil spring pressures for one stage i at every wall node, and can also write a
' calibration report. First, SoilSpringPressures runs with reporting off for the A and B active
' springs, using AtRestV and AtRestT. It then does the same for the A and B passive springs, using
' ResultsRa and AtRestU. When isCalib is set, two more passes (active, then passive) repeat these
' calls with reporting on, but only where the soil layer changes. Each of those calls is preceded
' by an elevation and layer-name line written to strB.
Partial Module SoilSpringSetup
    Public Sub SetUp_SPRpressures(ByVal i As Integer, ByRef cvr As WallAnalysis.WallSolver, ByRef soil As StageListHelpers.StageSettings, ByRef isCalib As Boolean, ByRef strB As FormulaFormatting.FractionBuilder, ByRef shet As WallAnalysis.RetainingWall, ByRef Project_Soils As List(Of EarthPressure.SoilLayer2), ByRef Units As ProjectInfoHelper.ProjectInfo2)
        ' Every SoilSpringPressures call below uses this single adhesion value, derived from the
        ' wall's adhesionPerSu.
        Dim adh As Double = shet.adhesionPerSu / BinaryResources.GetDouble(88)
        ' The range is inclusive, so NodeCount()+1 nodes are visited. Index i picks the stage
        ' column of each two-dimensional array and the layer index of each spring.
        For j = 0 To cvr.NodeCount()
            SoilSpringPressures(i, cvr.AtRestV(j, i), cvr.ActiveSpringsA(j), soil, adh, False, strB, cvr.AtRestT(j, i), Units)
            SoilSpringPressures(i, cvr.AtRestV(j, i), cvr.ActiveSpringsB(j), soil, adh, False, strB, cvr.AtRestT(j, i), Units)

            SoilSpringPressures(i, cvr.ResultsRa(j, i), cvr.PassiveSpringsA(j), soil, adh, False, strB, cvr.AtRestU(j, i), Units)

            SoilSpringPressures(i, cvr.ResultsRa(j, i), cvr.PassiveSpringsB(j), soil, adh, False, strB, cvr.AtRestU(j, i), Units)
        Next
        If isCalib = True Then
            strB.Add_SimpleText("XL effective parameters for each layer " & soil.Name)
            Dim ly As Integer = -1
            For j = 0 To cvr.NodeCount()
                ' Nodes whose at-rest value equals the resource constant are left out of the
                ' report.
                If cvr.AtRestV(j, i) <> BinaryResources.GetDouble(8) Then
                    ' A report is written when the A-side layer differs from the last one
                    ' reported, or at the final node. For example, layers 0,0,1 on nodes 0 to 2
                    ' report at node 0 (ly is -1) and at node 2.
                    If (ly = cvr.ActiveSpringsA(j).SoilIndex(i)) = False Or j = cvr.NodeCount() Then
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.ActiveSpringsA(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.AtRestV(j, i), cvr.ActiveSpringsA(j), soil, adh, True, strB, cvr.AtRestT(j, i), Units)
                        ly = cvr.ActiveSpringsA(j).SoilIndex(i)
                    End If

                    ' ly may have just been set to the A-side layer here. If A and B at the same
                    ' node fall in different layers, both sides are reported and ly ends on B's
                    ' layer.
                    If cvr.ActiveSpringsB(j).SoilIndex(i) <> ly Then
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.ActiveSpringsA(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.AtRestV(j, i), cvr.ActiveSpringsA(j), soil, adh, True, strB, cvr.AtRestT(j, i), Units)
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.ActiveSpringsB(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.AtRestV(j, i), cvr.ActiveSpringsB(j), soil, adh, True, strB, cvr.AtRestT(j, i), Units)
                        ly = cvr.ActiveSpringsB(j).SoilIndex(i)

                    End If
                End If

            Next


            ' The reset makes the passive pass start fresh, with the same change rules applied to
            ' ResultsRa and AtRestU.
            ly = -1
            For j = 0 To cvr.NodeCount()
                If cvr.ResultsRa(j, i) <> BinaryResources.GetDouble(8) Then
                    If (ly = cvr.PassiveSpringsA(j).SoilIndex(i)) = False Or j = cvr.NodeCount() Then
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.PassiveSpringsA(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.ResultsRa(j, i), cvr.PassiveSpringsA(j), soil, adh, True, strB, cvr.AtRestU(j, i), Units)
                        ly = cvr.PassiveSpringsA(j).SoilIndex(i)
                    End If

                    If cvr.PassiveSpringsB(j).SoilIndex(i) <> ly Then
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.PassiveSpringsA(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.ResultsRa(j, i), cvr.PassiveSpringsA(j), soil, adh, True, strB, cvr.AtRestU(j, i), Units)
                        strB.Add_SimpleText("Elevation =" & Math.Round(cvr.RES.EL(j), 3) & Units.Panel & " " & " At Layer " & Project_Soils(cvr.PassiveSpringsB(j).SoilIndex(i)).Name)
                        SoilSpringPressures(i, cvr.ResultsRa(j, i), cvr.PassiveSpringsB(j), soil, adh, True, strB, cvr.AtRestU(j, i), Units)
                        ly = cvr.PassiveSpringsB(j).SoilIndex(i)

                    End If
                End If

            Next
            strB.Add_SimpleText("End of effective parameters" & soil.Name)

        End If
    End Sub

End Module
