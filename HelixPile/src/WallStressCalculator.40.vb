Partial Module WallStressCalculator
    Partial Public Class WallData

        Public Const DefaultIndex As Integer = 0

        ''' <summary>
        ''' Builds the pile summary for stage ikh as a string grid indexed (row, column): column 0
        ''' holds row labels, column 1 units or sub-labels, and pile i goes in column i + 2, so
        ''' three piles give a 14 × 5 grid. This loop starts at pile 0 and reads
        ''' Analysis.Junctions(i) at the same index as FootingPiles(i), so both lists must line up.
        ''' With no piles the grid holds only the two header columns.
        ''' </summary>
        Public Function GeneratePileSummaryTable(ByRef ikh As Integer, ByRef Seis() As MOD_Helical.Helical_Anchor, ByRef GH As List(Of Object), ByRef PR As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim NoP As Integer = FootingPiles.Count - 1
            Dim M(13, NoP + 2) As String
            M(0, 0) = lbl.Pile & " " & lbl.Name
            M(0, 1) = lbl.Number
            M(1, 0) = lbl.Location
            M(1, 1) = PR.Panel
            M(2, 0) = lbl.Length & " (m)"
            M(2, 1) = PR.Panel
            M(3, 0) = lbl.Diameter & " (m)"
            M(3, 1) = PR.Panel
            M(4, 0) = lbl.Top & " " & lbl.Elevation & " (m +MSL)"
            M(4, 1) = lbl.X & " (m)"
            M(5, 0) = lbl.Angle
            M(5, 1) = PR.Panel
            M(6, 0) = lbl.Embed & " " & lbl.Depth & " (m)"
            M(6, 1) = lbl.Number
            M(7, 0) = lbl.Axial & " " & lbl.Stress
            M(7, 1) = PR.Material
            M(8, 0) = lbl.Axial & " " & lbl.Capacity
            M(8, 1) = PR.Material
            M(9, 0) = lbl.Pallowable & " " & lbl.GeotechCap
            M(9, 1) = PR.Material
            M(10, 0) = lbl.MaxAbsMomentXX
            M(10, 1) = PR.Packaging
            M(11, 0) = lbl.MaxAbsShearVertical
            M(11, 1) = PR.Material
            M(12, 0) = lbl.HorizDisp & "(+Dirt xDir)"
            M(12, 1) = "(m)"
            M(13, 0) = lbl.HorizDisp & "(-Dirt xDir)"
            M(13, 1) = "(m)"

            Dim yk As Integer = 2
            For i = 0 To NoP
                yk = i + 2
                M(0, yk) = FootingPiles(i).Element.MyPile.Name
                M(1, yk) = Math.Round(FootingPiles(i).Element.X, 3)
                M(2, yk) = Math.Round(FootingPiles(i).Element.Y, 3)
                M(3, yk) = Math.Round(FootingPiles(i).Element.Z, 3)
                M(4, yk) = Math.Round(FootingPiles(i).Element.Angle, 3)
                M(5, yk) = Math.Round(FootingPiles(i).Element.MyPile.GetLength, 3)
                M(6, yk) = FootingPiles(i).GetPileName
                M(8, yk) = Math.Round(Analysis.Junctions(i).PallSTR(ikh), PR.Style)
                ' The axial row shows whichever of Fx and FxTension is larger in magnitude, paired
                ' with the matching geotechnical capacity; Fx -120 and FxTension 80 select Fx and
                ' PallGEO, and equal magnitudes select the tension pair.
                If Math.Abs(Analysis.Junctions(i).Fx(ikh)) > Math.Abs(Analysis.Junctions(i).FxTension(ikh)) Then
                    M(7, yk) = Math.Round(Analysis.Junctions(i).Fx(ikh), PR.Style)
                    M(9, yk) = Math.Round(Analysis.Junctions(i).PallGEO(ikh), PR.Style)
                Else
                    M(7, yk) = Math.Round(Analysis.Junctions(i).FxTension(ikh), PR.Style)
                    M(9, yk) = Math.Round(Analysis.Junctions(i).PallGEOtension(ikh), PR.Style)

                End If
                M(10, yk) = Math.Round(Analysis.Junctions(i).ReturnMaxLatMoment(ikh), PR.Flags)
                M(11, yk) = Math.Round(Analysis.Junctions(i).GetMaxAbsShearXX(ikh), PR.Style)
                ' Rows 12 and 13 carry the STR and GEO stress checks for the stage, rounded to
                ' three places.
                M(12, yk) = Math.Round(Analysis.Junctions(i).StressCheckSTR(ikh), 3)
                M(13, yk) = Math.Round(Analysis.Junctions(i).StressCheckGEO(ikh), 3)

            Next i

            Return M
        End Function
        ''' <summary>
        ''' Builds the pile input grid with the same layout as the summary, pile i in column i + 2,
        ''' listing position, angle, length, free length and pile name for every pile from index 0.
        ''' </summary>
        Public Function GeneratePileInput(ByRef Seis() As MOD_Helical.Helical_Anchor, ByRef GH As List(Of Object), ByRef PR As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim NoP As Integer = FootingPiles.Count - 1
            Dim M(7, NoP + 2) As String
            M(0, 0) = lbl.Pile & " " & lbl.Name
            M(0, 1) = lbl.Number
            M(1, 0) = lbl.Location
            M(1, 1) = PR.Panel
            M(2, 0) = lbl.Length & " (m)"
            M(2, 1) = PR.Panel
            M(3, 0) = lbl.Diameter & " (m)"
            M(3, 1) = PR.Panel
            M(4, 0) = lbl.Top & " " & lbl.Elevation & " (m +MSL)"
            M(4, 1) = lbl.X & " (m)"
            M(5, 0) = lbl.Angle
            M(5, 1) = PR.Panel
            M(6, 0) = lbl.Free & " " & lbl.Length & " (m)"
            M(6, 1) = lbl.Angle
            M(7, 0) = lbl.Pile & " " & lbl.SoilLayers
            M(7, 1) = lbl.Number

            Dim yk As Integer = 2
            For i = 0 To NoP
                yk = i + 2
                M(0, yk) = FootingPiles(i).Element.MyPile.Name
                M(1, yk) = Math.Round(FootingPiles(i).Element.X, 3)
                M(2, yk) = Math.Round(FootingPiles(i).Element.Y, 3)
                M(3, yk) = Math.Round(FootingPiles(i).Element.Z, 3)
                M(4, yk) = Math.Round(FootingPiles(i).Element.Angle, 3)
                M(5, yk) = Math.Round(FootingPiles(i).Element.MyPile.GetLength, 3)
                M(6, yk) = Math.Round(FootingPiles(i).Element.Lfree, 3)
                M(7, yk) = FootingPiles(i).GetPileName
            Next i

            Return M
        End Function
        ''' <summary>
        ''' Returns through x and y a reference point of the outline. A positive h gives node 0.
        ''' Otherwise Type 14 takes the last node, scanning backward, whose X differs from node 0's
        ''' X; other types take the last segment, scanning backward, whose first point is both
        ''' IsAtBot and IsKey, and use its lower end point, the end at index hK on a tie. If nothing
        ''' matches, x and y keep the values they came in with.
        ''' </summary>
        Public Sub SetXcYc(ByRef h As Integer, ByRef x As Double, ByRef y As Double)
            Dim H0 As Integer = Me.NodeX.GetUpperBound(0)

            If h <= 0 Then
                Dim hH As Integer = LineSegments.GetUpperBound(0)
                If Type = 14 Then
                    For i = Me.NodeX.GetUpperBound(0) To 0 Step -1
                        If Me.NodeX(i) <> Me.NodeX(0) Then
                            y = Me.NodeY(i)
                            x = Me.NodeX(i)
                            Exit Sub
                        End If
                    Next i
                    Exit Sub
                End If
                Dim hK As Integer
                For i = hH To 0 Step -1
                    If LineSegments(i).xp IsNot Nothing AndAlso LineSegments(i).IsAtBot IsNot Nothing AndAlso (LineSegments(i).IsAtBot(0) And LineSegments(i).IsKey(0)) Then
                        hK = LineSegments(i).xp.GetUpperBound(0)

                        If LineSegments(i).yp(0) >= LineSegments(i).yp(hK) Then
                            y = LineSegments(i).yp(hK)
                            x = LineSegments(i).xp(hK)
                        Else
                            y = LineSegments(i).yp(0)
                            x = LineSegments(i).xp(0)
                        End If
                        Exit Sub
                    End If
                Next i

            Else
                x = Me.NodeX(0)
                y = Me.NodeY(0)
            End If

        End Sub

        ''' <summary>
        ''' Sets xMin and xMax to the x range covered by node 0 and both end points of every segment
        ''' whose first point is IsAtBot or whose last point is IsKey. An exception ends the scan
        ''' quietly and leaves the limits as far as they had been widened, or as passed in if node 0
        ''' could not be read.
        ''' </summary>
        Public Sub SetBaseXlimits(ByRef xMin As Double, ByRef xMax As Double)
            Try
                xMin = Me.NodeX(0) : xMax = Me.NodeX(0)
                Dim hr As Integer
                For i = 0 To LineSegments.GetUpperBound(0)
                    If LineSegments(i).xp Is Nothing Or LineSegments(i).IsAtBot Is Nothing Then Continue For
                    hr = LineSegments(i).xp.GetUpperBound(0)
                    If LineSegments(i).IsAtBot(0) Or LineSegments(i).IsKey(hr) Then
                        xMax = Math.Max(xMax, LineSegments(i).xp(0))
                        xMax = Math.Max(xMax, LineSegments(i).xp(hr))
                        xMin = Math.Min(xMin, LineSegments(i).xp(0))
                        xMin = Math.Min(xMin, LineSegments(i).xp(hr))
                    End If
                Next i
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Computes a moment about the base centre Cx, the midpoint of the SetBaseXlimits range.
        ''' The point x0 from SetXcYc is shifted by F / ang, left when h ≤ 0 and right otherwise,
        ''' and the lever arm to Cx is multiplied by ang: x0 = 2, F = 10, ang = 5, h = 1 and a base
        ''' from 0 to 6 give x = 4 and (4 − 3) × 5 = 5. With ang = 0 the result is -F. If SetXcYc
        ''' finds no point, x0 stays 0.
        ''' </summary>
        Public Function MomentAboutBaseCenter(ByRef h As Integer, ByRef F As Double, ByRef ang As Double) As Double
            Dim x, x0, sx, Mo As Double

            SetXcYc(h, x0, sx)

            Dim MinX, MaxX2 As Double
            SetBaseXlimits(MinX, MaxX2)
            Dim Cx As Double = 0.5 * (MinX + MaxX2)

            If ang <> 0 Then
                If h <= 0 Then
                    x = x0 - F / ang
                Else
                    x = x0 + F / ang
                End If
                Mo = (x - Cx) * ang
            Else
                x = x0 : Mo = -F
            End If

            Return Mo

        End Function
        ''' <summary>
        ''' Generate String Array for Showing Reinforcement of Wall
        ''' </summary>
        Public Function GenerateReinforcementTable(ByRef PR As ProjectInfoHelper.ProjectInfo2) As String(,)
            If Reinforcements Is Nothing Then Return Nothing
            If Reinforcements.Count = 0 Then Return Nothing

            ' TotineED ends as the number of reinforcements marked by REB_Use minus 1, so the grid
            ' has two header columns plus one column per used entry.
            Dim Ni As Integer = Reinforcements.Count - 1
            Dim TotineED As Integer = -1
            For i = 0 To Ni
                If REB_Use(i) Then
                    TotineED += 1
                End If
            Next i
            If TotineED < 0 Then Return Nothing
            Dim M(7, TotineED + 2) As String
            ' 65 is the character code of "A". Each used reinforcement is lettered by its position
            ' among all reinforcements, not only the used ones, and links to the next letter, the
            ' last wrapping back to "A"; with three entries the third reads C to A. Its row 0
            ' number is likewise its position plus 1.
            Dim huk As Integer = 65
            M(0, 0) = "Reinforce" & " " & lbl.Name
            M(1, 0) = lbl.Range
            M(2, 0) = "Connect" & " " & lbl.Name
            M(3, 0) = lbl.Steel & " " & lbl.Grade
            M(4, 0) = "As (mm" & PR.Finish & ")"
            M(5, 0) = lbl.Number
            M(6, 0) = "C (mm)"
            M(7, 0) = "S" & " (m)"

            M(0, 1) = lbl.Number
            M(1, 1) = lbl.Name
            M(2, 1) = lbl.Name
            M(3, 1) = lbl.Name
            M(4, 1) = lbl.Area & " (mm" & PR.Finish & ")"
            M(5, 1) = lbl.Number & " " & lbl.Bars
            M(6, 1) = lbl.Area & " (mm" & PR.Finish & ")"
            M(7, 1) = lbl.Area & " (mm" & PR.Finish & "/m)"

            Dim yk As Integer = 1
            For i = 0 To Ni
                If REB_Use(i) Then
                    yk += 1
                    M(0, yk) = i + 1
                    M(1, yk) = Chr(huk + i)
                    If i < Ni Then
                        M(2, yk) = Chr(huk + i + 1)
                    Else
                        M(2, yk) = Chr(huk)
                    End If
                    M(3, yk) = GetReinforcement(i).Name
                    M(4, yk) = GetReinforcementSpacing(i)
                    M(5, yk) = GetReinforcementCount(i)
                    M(6, yk) = GetReinforcementCover(i)
                    M(7, yk) = GetReinforcementArea(i)
                End If
            Next i

            Return M
        End Function
        ''' <summary>
        ''' Returns the smallest and largest DZ of the first p-y result point over all piles and
        ''' every stage where the element is active. Both limits start at 0, so zMin never exceeds 0
        ''' and zMax is never below 0, even when every DZ has the same sign.
        ''' </summary>
        Public Sub ReturnMixMaxPileSettlement(ByRef zMin As Double, ByRef zMax As Double)
            zMin = 0
            zMax = 0
            For i = 0 To FootingPiles.Count - 1
                For j = 0 To FootingPiles(i).Element.MyPile.IsActive.GetUpperBound(0)
                    If FootingPiles(i).Element.IsActive(j) Then
                        zMin = Math.Min(Analysis.Junctions(i).StressPoints(j).PYpileRES(0).DZ, zMin)
                        zMax = Math.Max(Analysis.Junctions(i).StressPoints(j).PYpileRES(0).DZ, zMax)
                    End If
                Next j
            Next i
        End Sub
        ''' <summary>
        ''' Fills uWave at stage Ni for each segment that has points; segments without xp keep their
        ''' earlier values. Horizontal segments read WaveLoad or LoadZ at their elevation by which
        ''' side of xRight their midpoint lies, are zeroed at the elevation of RES.EL(0), and are
        ''' spread across the base when at or below node 0. Bottom segments are spread the same way,
        ''' and the rest read WaveLoad or LoadZ per point by the sign of xDir(0).
        ''' </summary>
        Public Sub SetWavePressures(ByRef Sr As WallAnalysis.WallSolver, ByRef Ni As Integer, ByRef R As StageListHelpers.StageSettings, ByRef Para As SummaryTableBuilder.DesignSection)
            Dim nrc0, nrc1 As Double

            Dim GH As Integer = Sr.GetNd
            Dim xRight As Double
            For i = GH To 0 Step -1
                If Sr.WaveLoad(i, Ni) <> 0 Then
                    nrc0 = Sr.WaveLoad(i, Ni)
                    Exit For
                End If
            Next i
            For i = GH To 0 Step -1
                If Sr.LoadZ(i, Ni) <> 0 Then
                    nrc1 = Sr.LoadZ(i, Ni)
                    Exit For
                End If
            Next i
            ' nrc0 and nrc1 finish as the stage's ValuesCc and ValuesCd, the end values handed to
            ' Find_VALinBetweenX, nrc0 at node 0's x and nrc1 at the far end.
            nrc0 = Sr.ValuesCc(Ni) : nrc1 = Sr.ValuesCd(Ni)
            xRight = Me.NodeX(0) + BaseWidth / 2
            For Each j As SectionGeometry.RtLine In LineSegments
                If j.xp Is Nothing Then Continue For
                ' lo comes from uWave's first dimension and also indexes xp and yp, so all three
                ' must have the same point count.
                Dim lo As Integer = j.uWave.GetUpperBound(0)
                Dim xCenterNVC As Double = 0.5 * (j.xp(0) + j.xp(lo))

                If j.yp(0) = j.yp(lo) Then
                    Dim uSL As Double
                    If xCenterNVC < xRight Then
                        uSL = Sr.FindValAtEL(Ni, Sr.WaveLoad, j.yp(0))
                    Else
                        uSL = Sr.FindValAtEL(Ni, Sr.LoadZ, j.yp(0))
                    End If
                    If Math.Round(j.yp(0), 3) = Math.Round(Sr.RES.EL(0), 3) Then uSL = 0
                    For i = 0 To lo
                        j.uWave(i, Ni) = uSL
                    Next i

                    ' At or below node 0's elevation, compared to three decimals, the values just
                    ' set are replaced by ones between nrc0 at node 0's x and nrc1 one BaseWidth
                    ' further right.
                    If Math.Round(j.yp(0), 3) <= Math.Round(Me.NodeY(0), 3) Then
                        Dim xa As Double = Me.NodeX(0)
                        Dim xb As Double = xa + BaseWidth
                        For i = 0 To lo
                            j.uWave(i, Ni) = GeometryHelpers.Find_VALinBetweenX(j.xp(i), xa, nrc0, xb, nrc1)
                        Next i
                    End If
                ElseIf j.IsAtBot(0) Then
                    Dim xa As Double = Me.NodeX(0)
                    ' For a bottom segment the far end is node 0's x plus the segment's own first
                    ' x, not BaseWidth.
                    Dim xb As Double = xa + j.xp(0)

                    For i = 0 To lo
                        j.uWave(i, Ni) = GeometryHelpers.Find_VALinBetweenX(j.xp(i), xa, nrc0, xb, nrc1)
                    Next i

                ElseIf j.xDir(0) > 0 Then
                    For i = 0 To lo
                        j.uWave(i, Ni) = Sr.FindValAtEL(Ni, Sr.WaveLoad, j.yp(i))
                    Next i
                Else
                    For i = 0 To lo
                        j.uWave(i, Ni) = Sr.FindValAtEL(Ni, Sr.LoadZ, j.yp(i))
                    Next i
                End If
            Next j

            AdjustWavePressuresForNovVerticalSides(Sr, Ni, R, Para)

        End Sub
        ''' <summary>
        ''' Scales only when BrokenTopOption is 1. The right side runs first, when
        ''' FindMaxAbsWavePressure is non-zero for LoadZ, then the left side when it is non-zero for
        ''' WaveLoad. Within one call each segment is scaled at most once, because horizontal
        ''' segments are split by the base centre and the others by the sign of xDir(0).
        ''' </summary>
        Public Sub AdjustWavePressuresForNovVerticalSides(ByRef Sr As WallAnalysis.WallSolver, ByRef Ni As Integer, ByRef R As StageListHelpers.StageSettings, ByRef Para As SummaryTableBuilder.DesignSection)
            Dim nrc0 As Double = FindMaxAbsWavePressure(Sr, Ni, Nothing, Sr.WaveLoad)
            Dim nrc1 As Double = FindMaxAbsWavePressure(Sr, Ni, Nothing, Sr.LoadZ)
            Dim opt As Integer = R.WaveSettings.BrokenTopOption
            If opt = 1 Then
                If nrc1 <> 0 Then
                    AdjustWavePressuresForNonVerticalWallRightSide(Sr, Para, Ni, R)
                End If

                If nrc0 <> 0 Then
                    AdjustWavePressuresForNonVerticalWallLeftSide(Sr, Para, Ni, R)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Scales pressures on the side found by FindBrearingFacePTright; nothing changes when that
        ''' index is not positive or BP, the water elevation at the bearing segment's end point
        ''' above that point, is negative. Horizontal segments with midpoint at or right of the base
        ''' centre, and vertical ones with negative xDir(0), get the Lamda_Lv_GODA factor; sloped
        ''' ones get Lamda_SL_GODA times |sin angTau|. Segments whose first and last stage values
        ''' are both 0 are skipped.
        ''' </summary>
        Public Sub AdjustWavePressuresForNonVerticalWallRightSide(ByRef Sr As WallAnalysis.WallSolver, ByRef Para As SummaryTableBuilder.DesignSection, ByRef Ni As Integer, ByRef R As StageListHelpers.StageSettings)
            Dim kBearingPTonDirtJump, kNode, by, dBrearingFace As Integer
            Dim x0, x1, BP As Double

            kBearingPTonDirtJump = FindBrearingFacePTright(Ni)
            If kBearingPTonDirtJump <= 0 Then Exit Sub
            kNode = LineSegments(kBearingPTonDirtJump).xp.GetUpperBound(0)
            x0 = LineSegments(kBearingPTonDirtJump).xp(kNode)
            x1 = LineSegments(kBearingPTonDirtJump).yp(kNode)

            Dim hi As Double = FlowBoundaryHelpers.Water_EL(Ni, x0, Para, dBrearingFace, Para.Walls(0).Stages(Ni))
            BP = hi - x1
            If BP < 0 Then Exit Sub

            Dim xCenter As Double = Me.NodeX(0) + BaseWidth / 2
            Dim Hinc As Double = R.WaveSettings.Return_Hinc(R.MyXML, Para.ProjectInfo)
            Dim LamdaWave As Double = R.WaveSettings.ReturnWaveLength(R.WaveSettings.WaveLengthMethod, Para.ProjectInfo, R.MyXML)
            Dim Lamda As Double = R.WaveSettings.Lamda_Lv_GODA(BP, Hinc, LamdaWave, R.MyXML)

            For Each j As SectionGeometry.RtLine In LineSegments
                by = j.uWave.GetUpperBound(0)
                If j.uWave(0, Ni) = 0 And j.uWave(by, Ni) = 0 Then Continue For
                Dim xCenterNVC As Double = 0.5 * (j.xp(0) + j.xp(by))
                If j.yp(0) = j.yp(by) Then 'Horizontal Side
                    If xCenterNVC < xCenter Then Continue For
                    MultiplyWavePressures(j, Ni, Lamda)
                ElseIf Math.Round(j.xp(0), 4) = Math.Round(j.xp(by), 4) Then
                    If j.xDir(0) >= 0 Then Continue For
                    MultiplyWavePressures(j, Ni, Lamda)
                Else
                    If j.xDir(0) >= 0 Then Continue For
                    ' an(0) = 1.25π gives angTau = π/2 − 0.25π = 0.25π, so the factor is
                    ' multiplied by sin(0.25π) ≈ 0.707.
                    Dim angTau As Double = Math.PI / 2 - (j.an(0) - Math.PI)
                    Dim Lamda2 As Double = R.WaveSettings.Lamda_SL_GODA(angTau, Hinc, LamdaWave, R.MyXML) * Math.Abs(Math.Sin(angTau))
                    MultiplyWavePressures(j, Ni, Lamda2)
                End If
            Next j

        End Sub
        ''' <summary>
        ''' Mirror of the right-side routine using FindBrearingFacePTLeft: horizontal segments with
        ''' midpoint left of the base centre, and vertical or sloped ones with positive xDir(0), are
        ''' scaled, so a midpoint exactly at the centre belongs to the right side. Here angTau is
        ''' an(0) itself.
        ''' </summary>
        Public Sub AdjustWavePressuresForNonVerticalWallLeftSide(ByRef Sr As WallAnalysis.WallSolver, ByRef Para As SummaryTableBuilder.DesignSection, ByRef Ni As Integer, ByRef R As StageListHelpers.StageSettings)
            Dim kBearingPTonDirtJump, kNode, by, dBrearingFace As Integer
            Dim x0, x1, BP As Double

            kBearingPTonDirtJump = FindBrearingFacePTLeft(Ni)
            If kBearingPTonDirtJump <= 0 Then Exit Sub
            kNode = LineSegments(kBearingPTonDirtJump).xp.GetUpperBound(0)
            x0 = LineSegments(kBearingPTonDirtJump).xp(kNode)
            x1 = LineSegments(kBearingPTonDirtJump).yp(kNode)

            Dim hi As Double = FlowBoundaryHelpers.Water_EL(Ni, x0, Para, dBrearingFace, Para.Walls(0).Stages(Ni))
            BP = hi - x1
            If BP < 0 Then Exit Sub

            Dim xCenter As Double = Me.NodeX(0) + BaseWidth / 2
            Dim Hinc As Double = R.WaveSettings.Return_Hinc(R.MyXML, Para.ProjectInfo)
            Dim LamdaWave As Double = R.WaveSettings.ReturnWaveLength(R.WaveSettings.WaveLengthMethod, Para.ProjectInfo, R.MyXML)
            Dim Lamda As Double = R.WaveSettings.Lamda_Lv_GODA(BP, Hinc, LamdaWave, R.MyXML)

            For Each j As SectionGeometry.RtLine In LineSegments
                by = j.uWave.GetUpperBound(0)
                If j.uWave(0, Ni) = 0 And j.uWave(by, Ni) = 0 Then Continue For
                Dim xCenterNVC As Double = 0.5 * (j.xp(0) + j.xp(by))
                If j.yp(0) = j.yp(by) Then 'Horizontal Side
                    If xCenterNVC >= xCenter Then Continue For
                    MultiplyWavePressures(j, Ni, Lamda)
                ElseIf Math.Round(j.xp(0), 4) = Math.Round(j.xp(by), 4) Then
                    If j.xDir(0) <= 0 Then Continue For
                    MultiplyWavePressures(j, Ni, Lamda)
                Else
                    If j.xDir(0) <= 0 Then Continue For
                    Dim angTau As Double = j.an(0)
                    Dim Lamda2 As Double = R.WaveSettings.Lamda_SL_GODA(angTau, Hinc, LamdaWave, R.MyXML) * Math.Abs(Math.Sin(angTau))
                    MultiplyWavePressures(j, Ni, Lamda2)
                End If
            Next j

        End Sub
        ''' <summary>
        ''' Multiplies every point's value at stage Ni in place, so a second call on the same
        ''' segment compounds; 0.8 applied twice gives 0.64.
        ''' </summary>
        Public Sub MultiplyWavePressures(ByRef j As SectionGeometry.RtLine, ByRef Ni As Integer, ByRef Lamda3 As Double)
            For i = 0 To j.uWave.GetUpperBound(0)
                j.uWave(i, Ni) *= Lamda3
            Next i
        End Sub
    End Class



End Module
