Partial Module SoilSpringSetup
    ''' <summary>
    ''' Recomputes, for one stage, the n and R values of each active spring on one wall. Each pair
    ''' is scaled by an earth-pressure ratio built from the spring's e angle, a wall angle and an
    ''' optional wall friction δ, and a per-layer report is appended to TextToWrite. AnalysisMode -1
    ''' works on ActiveSpringsA/B with angles from WaterLoadAw, and mode 1 works on
    ''' PassiveSpringsA/B with angles from BottomReaction. Any other mode changes nothing. The n
    ''' values read on entry are overwritten, so a second call for the same stage scales the already
    ''' scaled values again.
    ''' </summary>
    Public Sub Drive_ReCALC_WallFriction_With_Bwall(ByVal StageC As Integer, ByVal AnalysisMode As Integer, ByRef GeoW As WallAnalysis.WallSolver, ByRef Bwall As StageListHelpers.StageSettings, ByRef UseRankineSkinForSeismic As Boolean, ByRef UseRecommendedWallAndSoilFrictionDeltaR As Boolean, ByRef TextToWrite As String, ByRef TextToWriteParam As String, ByRef WallDeltaKO As WallAnalysis.RetainingWall, ByRef Soils As List(Of EarthPressure.SoilLayer2))
        ' TCC holds the soil index of the last layer written to the report. Starting at -1 makes
        ' the first active spring write a header unless its own index is -1. Both spring sets
        ' share TCC, so a header is written whenever the index differs from the one last written
        ' by either set.
        Dim TCC As Integer = -1
        Dim i As Integer
        Dim MTAW As Double
        Dim EaCoeff As Double, Ea As Double, Pa As Double, C As Double
        Dim runi As Double, Active_wall_friction_angle_delta_r_rad As Double, KO As Double, rcp As Double
        Dim ai As Double
        If AnalysisMode = -1 Then '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>><Semi3d>
            ' The upper bound is inclusive, so WaterLoadAw and both spring arrays must hold an
            ' entry at index NodeCount().
            For i = 0 To GeoW.NodeCount()
                Dim alpha As Double = GeoW.WaterLoadAw(i)
                Dim sinAlpha As Double = 1
                ' This flag replaces the node's angle with π/4 (45°), so WaterLoadAw is ignored
                ' for this node.
                If UseRankineSkinForSeismic Then alpha = Math.PI / 4.0
                ' sinAlpha stays 1 unless this flag is set. With alpha = π/4 it becomes about
                ' 0.707.
                If UseRecommendedWallAndSoilFrictionDeltaR Then sinAlpha = Math.Sin(alpha)
                ' Springs that are inactive at this stage, or whose e is zero or negative, are
                ' skipped and keep their n and R unchanged.
                If GeoW.ActiveSpringsA(i).IsActive(StageC) AndAlso GeoW.ActiveSpringsA(i).e(StageC) > 0 Then
                    ' e is used as an angle in radians: it goes into Math.Sin and is converted to
                    ' degrees for the report. n is the value being scaled, and R is scaled by the
                    ' same ratio further down.
                    ai = GeoW.ActiveSpringsA(i).e(StageC)
                    runi = GeoW.ActiveSpringsA(i).R(StageC)
                    MTAW = GeoW.ActiveSpringsA(i).n(StageC)
                    ' With wall friction on, δ comes from WallDeltaKO for this angle, and sinAlpha
                    ' becomes sin(alpha − δ), overriding the flag-based value. Without wall
                    ' friction, δ is 0.
                    If Bwall.UseWallFRA Then
                        Active_wall_friction_angle_delta_r_rad = Return_ActiveWallFrictionDeltaRAD(WallDeltaKO, ai)
                        sinAlpha = Math.Sin(alpha - Active_wall_friction_angle_delta_r_rad)
                    Else : Active_wall_friction_angle_delta_r_rad = 0
                    End If
                    ' KO = (1 − sin ai)/(1 + sin ai). For ai = 30°, sin ai = 0.5, so KO = 0.5/1.5
                    ' ≈ 0.333. KO is a divisor in every ratio below, so ai at 90° would make it
                    ' zero.
                    KO = (1 - Math.Sin(ai)) / (1 + Math.Sin(ai))
                    ' rcp is the fallback coefficient used when Coulomb_Ka gives NaN. With δ = 0
                    ' it reduces to cos²ai/(1 + sin ai)², so ai = 30° gives 0.75/2.25 ≈ 0.333.
                    rcp = Math.Cos(ai) * Math.Cos(ai) / (Math.Cos(Active_wall_friction_angle_delta_r_rad) * Math.Pow((1 + Math.Sqrt(Math.Sin(Active_wall_friction_angle_delta_r_rad + ai) * Math.Sin(ai) / Math.Cos(Active_wall_friction_angle_delta_r_rad))), 2))
                    EaCoeff = EarthPressure.Coulomb_Ka(ai, alpha, 0, Active_wall_friction_angle_delta_r_rad, True, False)
                    ' When alpha lies within ±90° and does not round to zero at three decimals, a
                    ' NaN from Coulomb_Ka is replaced by rcp·sin|alpha|. sinAlpha is then reset to
                    ' 1 so the angle factor is not applied a second time. Outside ±90° the
                    ' returned value is kept as it is.
                    If (Math.Abs(alpha) > Math.PI / 2) = False And (Math.Round(alpha, 3) = 0) = False Then
                        If Double.IsNaN(EaCoeff) Then
                            EaCoeff = rcp * Math.Sin(Math.Abs(alpha))
                            sinAlpha = 1
                        End If
                    Else
                        ' An angle that rounds to 0.000 forces EaCoeff to 0. That makes Ea, C and
                        ' Pa all zero, and the new R zero as well.
                        If Math.Round(alpha, 3) = 0 Then EaCoeff = 0
                    End If
                    Ea = EaCoeff * sinAlpha
                    ' C = 2·c·(Ea/√KO − √Ea), and Pa = max(n·Ea/KO + C, 0), so Pa is never
                    ' negative. Example: n = 10, Ea = 0.25, KO = 1/3 and c = 1 give C ≈ 2·(0.433 −
                    ' 0.5) = −0.134 and Pa ≈ 7.5 − 0.134 = 7.366.
                    C = 2 * GeoW.ActiveSpringsA(i).c(StageC) * (Ea / Math.Sqrt(KO) - Math.Sqrt(Ea)) : Pa = Math.Max(MTAW * Ea / KO + C, 0)
                    GeoW.ActiveSpringsA(i).n(StageC) = Pa
                    ' R is scaled by the same factor as n, which is Pa/n when n was nonzero: R =
                    ' 2, n = 10 and Pa = 7.5 give 1.5. When n was zero, R is scaled by Ea/KO
                    ' instead, avoiding a division by zero.
                    If (MTAW = 0) Then
                        GeoW.ActiveSpringsA(i).R(StageC) = runi * Ea / KO
                    Else
                        GeoW.ActiveSpringsA(i).R(StageC) = runi * GeoW.ActiveSpringsA(i).n(StageC) / MTAW
                    End If

                    ' Consecutive springs in one layer share a single report block. Values are
                    ' rounded only for the text, while n and R keep full precision.
                    If TCC <> GeoW.ActiveSpringsA(i).SoilIndex(StageC) Then
                        TextToWrite &= vbCrLf
                        ' Soils is indexed by the spring's SoilIndex, so that index must lie
                        ' within the list.
                        TextToWrite &= TextToWriteParam & "Layer= " & Soils(GeoW.ActiveSpringsA(i).SoilIndex(StageC)).Name & vbCrLf
                        TextToWrite &= TextToWriteParam & "δactive = " & Math.Round(ai * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "δ = " & Math.Round(Active_wall_friction_angle_delta_r_rad * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "K0 = " & Math.Round(KO, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Rankine = " & Math.Round(rcp, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Coulomb = " & Math.Round(EaCoeff, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "α_wall = " & Math.Round(180 * alpha / Math.PI, 3) & "°" & vbCrLf
                        TextToWrite &= TextToWriteParam & "sinα = " & Math.Round(Ea, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Pa = " & Math.Round(C, 3) & vbCrLf
                        TCC = GeoW.ActiveSpringsA(i).SoilIndex(StageC)
                    End If
                End If
                ' The B set repeats the A steps at the same node, reusing this node's alpha and
                ' the shared TCC.
                If GeoW.ActiveSpringsB(i).IsActive(StageC) AndAlso GeoW.ActiveSpringsB(i).e(StageC) > 0 Then
                    ai = GeoW.ActiveSpringsB(i).e(StageC)
                    runi = GeoW.ActiveSpringsB(i).R(StageC)
                    MTAW = GeoW.ActiveSpringsB(i).n(StageC)
                    If Bwall.UseWallFRA Then Active_wall_friction_angle_delta_r_rad = Return_ActiveWallFrictionDeltaRAD(WallDeltaKO, ai) Else Active_wall_friction_angle_delta_r_rad = 0
                    KO = (1 - Math.Sin(ai)) / (1 + Math.Sin(ai))
                    rcp = Math.Cos(ai) * Math.Cos(ai) / (Math.Cos(Active_wall_friction_angle_delta_r_rad) * Math.Pow((1 + Math.Sqrt(Math.Sin(Active_wall_friction_angle_delta_r_rad + ai) * Math.Sin(ai) / Math.Cos(Active_wall_friction_angle_delta_r_rad))), 2))
                    EaCoeff = EarthPressure.Coulomb_Ka(ai, alpha, 0, Active_wall_friction_angle_delta_r_rad, True, False)
                    If (Math.Abs(alpha) > Math.PI / 2) = False And (Math.Round(alpha, 3) = 0) = False Then
                        If Double.IsNaN(EaCoeff) Then
                            EaCoeff = rcp * Math.Sin(Math.Abs(alpha))
                            sinAlpha = 1
                        End If
                    Else
                        If Math.Round(alpha, 3) = 0 Then EaCoeff = 0
                    End If
                    Ea = EaCoeff * sinAlpha
                    C = 2 * GeoW.ActiveSpringsB(i).c(StageC) * (Ea / Math.Sqrt(KO) - Math.Sqrt(Ea)) : Pa = Math.Max(MTAW * Ea / KO + C, 0)
                    GeoW.ActiveSpringsB(i).n(StageC) = Pa
                    If (MTAW = 0) Then
                        GeoW.ActiveSpringsB(i).R(StageC) = runi * Ea / KO
                    Else
                        GeoW.ActiveSpringsB(i).R(StageC) = runi * GeoW.ActiveSpringsB(i).n(StageC) / MTAW
                    End If

                    If TCC <> GeoW.ActiveSpringsB(i).SoilIndex(StageC) Then
                        TextToWrite &= vbCrLf
                        TextToWrite &= TextToWriteParam & "Layer= " & Soils(GeoW.ActiveSpringsB(i).SoilIndex(StageC)).Name & vbCrLf
                        TextToWrite &= TextToWriteParam & "δactive = " & Math.Round(ai * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "δ = " & Math.Round(Active_wall_friction_angle_delta_r_rad * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "K0 = " & Math.Round(KO, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Rankine = " & Math.Round(rcp, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Coulomb = " & Math.Round(EaCoeff, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "α_wall = " & Math.Round(180 * alpha / Math.PI, 3) & "°" & vbCrLf
                        TextToWrite &= TextToWriteParam & "sinα = " & Math.Round(Ea, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Pa = " & Math.Round(C, 3) & vbCrLf
                        TCC = GeoW.ActiveSpringsB(i).SoilIndex(StageC)
                    End If
                End If

            Next i
        End If '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<</Semi3d>


        ' The same scaling is applied to the passive spring sets, with the node angle taken from
        ' BottomReaction. The inclusive bound again needs an entry at index NodeCount() in
        ' BottomReaction and both passive arrays.
        If AnalysisMode = 1 Then '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>><Section-Base>
            For i = 0 To GeoW.NodeCount()
                Dim alpha As Double = GeoW.BottomReaction(i)
                Dim sinAlpha As Double = 1
                If UseRankineSkinForSeismic Then alpha = Math.PI / 4.0
                If UseRecommendedWallAndSoilFrictionDeltaR Then sinAlpha = Math.Sin(alpha)
                ' As in the active branch, passive springs that are inactive at this stage or have
                ' e ≤ 0 are left untouched.
                If GeoW.PassiveSpringsA(i).IsActive(StageC) AndAlso GeoW.PassiveSpringsA(i).e(StageC) > 0 Then
                    ai = GeoW.PassiveSpringsA(i).e(StageC)
                    runi = GeoW.PassiveSpringsA(i).R(StageC)
                    MTAW = GeoW.PassiveSpringsA(i).n(StageC)
                    If Bwall.UseWallFRA Then
                        Active_wall_friction_angle_delta_r_rad = Return_ActiveWallFrictionDeltaRAD(WallDeltaKO, ai)
                        sinAlpha = Math.Sin(alpha - Active_wall_friction_angle_delta_r_rad)
                    Else : Active_wall_friction_angle_delta_r_rad = 0
                    End If
                    KO = (1 - Math.Sin(ai)) / (1 + Math.Sin(ai))
                    rcp = Math.Cos(ai) * Math.Cos(ai) / (Math.Cos(Active_wall_friction_angle_delta_r_rad) * Math.Pow((1 + Math.Sqrt(Math.Sin(Active_wall_friction_angle_delta_r_rad + ai) * Math.Sin(ai) / Math.Cos(Active_wall_friction_angle_delta_r_rad))), 2))
                    ' The A passive set gets its coefficient from Coulomb_Ka with the same
                    ' arguments as the active sets.
                    EaCoeff = EarthPressure.Coulomb_Ka(ai, alpha, 0, Active_wall_friction_angle_delta_r_rad, True, False)
                    If (Math.Abs(alpha) > Math.PI / 2) = False And (Math.Round(alpha, 3) = 0) = False Then
                        If Double.IsNaN(EaCoeff) Then
                            EaCoeff = rcp * Math.Sin(Math.Abs(alpha))
                            sinAlpha = 1
                        End If
                    Else
                        If Math.Round(alpha, 3) = 0 Then EaCoeff = 0
                    End If
                    Ea = EaCoeff * sinAlpha
                    ' The zero floor matters most when n is small. With n = 0, Ea = 0.25, KO = 1/3
                    ' and c = 1, C ≈ −0.134, so Pa is clamped to 0 rather than going negative.
                    C = 2 * GeoW.PassiveSpringsA(i).c(StageC) * (Ea / Math.Sqrt(KO) - Math.Sqrt(Ea)) : Pa = Math.Max(MTAW * Ea / KO + C, 0)

                    GeoW.PassiveSpringsA(i).n(StageC) = Pa
                    ' With n = 0 the ratio Ea/KO is used. For example, runi = 2, Ea = 0.25 and KO
                    ' = 1/3 give R = 1.5, even though n itself stays 0 after the clamp above.
                    If (MTAW = 0) Then
                        GeoW.PassiveSpringsA(i).R(StageC) = runi * Ea / KO
                    Else
                        GeoW.PassiveSpringsA(i).R(StageC) = runi * GeoW.PassiveSpringsA(i).n(StageC) / MTAW
                    End If
                    If TCC <> GeoW.PassiveSpringsA(i).SoilIndex(StageC) Then
                        TextToWrite &= vbCrLf
                        TextToWrite &= TextToWriteParam & "Layer= " & Soils(GeoW.PassiveSpringsA(i).SoilIndex(StageC)).Name & vbCrLf
                        TextToWrite &= TextToWriteParam & "δactive = " & Math.Round(ai * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "δ = " & Math.Round(Active_wall_friction_angle_delta_r_rad * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "K0 = " & Math.Round(KO, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Rankine = " & Math.Round(rcp, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Coulomb = " & Math.Round(EaCoeff, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "α_wall = " & Math.Round(180 * alpha / Math.PI, 3) & "°" & vbCrLf
                        TextToWrite &= TextToWriteParam & "sinα = " & Math.Round(Ea, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Pa = " & Math.Round(C, 3) & vbCrLf

                        ' TCC is updated only inside the report branch, so the next header appears
                        ' only after the soil index changes.
                        TCC = GeoW.PassiveSpringsA(i).SoilIndex(StageC)
                    End If
                End If
                If GeoW.PassiveSpringsB(i).IsActive(StageC) AndAlso GeoW.PassiveSpringsB(i).e(StageC) > 0 Then
                    ai = GeoW.PassiveSpringsB(i).e(StageC)
                    runi = GeoW.PassiveSpringsB(i).R(StageC)
                    MTAW = GeoW.PassiveSpringsB(i).n(StageC)
                    If Bwall.UseWallFRA Then
                        Active_wall_friction_angle_delta_r_rad = Return_ActiveWallFrictionDeltaRAD(WallDeltaKO, ai)
                        sinAlpha = Math.Sin(alpha - Active_wall_friction_angle_delta_r_rad)
                    Else : Active_wall_friction_angle_delta_r_rad = 0
                    End If
                    KO = (1 - Math.Sin(ai)) / (1 + Math.Sin(ai))
                    rcp = Math.Cos(ai) * Math.Cos(ai) / (Math.Cos(Active_wall_friction_angle_delta_r_rad) * Math.Pow((1 + Math.Sqrt(Math.Sin(Active_wall_friction_angle_delta_r_rad + ai) * Math.Sin(ai) / Math.Cos(Active_wall_friction_angle_delta_r_rad))), 2))
                    ' The B passive set computes its coefficient inline instead of calling
                    ' Coulomb_Ka: sin²(alpha+ai) / (sin²alpha·sin(alpha−δ)·(1 + √(sin(ai+δ)·sin ai
                    ' / (sin(alpha−δ)·sin alpha)))²). With alpha = 90°, δ = 0 and ai = 30°, this
                    ' gives 0.75/2.25 ≈ 0.333.
                    EaCoeff = Math.Sin(alpha + ai) * Math.Sin(alpha + ai) / (Math.Sin(alpha) * Math.Sin(alpha) * Math.Sin(alpha - Active_wall_friction_angle_delta_r_rad) * Math.Pow((1 + Math.Sqrt((Math.Sin(ai + Active_wall_friction_angle_delta_r_rad) * Math.Sin(ai)) / (Math.Sin(alpha - Active_wall_friction_angle_delta_r_rad) * Math.Sin(alpha)))), 2))
                    ' The NaN fallback also covers the inline formula, for example when the term
                    ' under the square root is negative or sin alpha is zero.
                    If (Math.Abs(alpha) > Math.PI / 2) = False And (Math.Round(alpha, 3) = 0) = False Then
                        If Double.IsNaN(EaCoeff) Then
                            EaCoeff = rcp * Math.Sin(Math.Abs(alpha))
                            sinAlpha = 1
                        End If
                    Else
                        If Math.Round(alpha, 3) = 0 Then EaCoeff = 0
                    End If
                    Ea = EaCoeff * sinAlpha
                    ' Cohesion and the zero floor act here exactly as for the other three sets, so
                    ' all four sets stay consistent for a given node.
                    C = 2 * GeoW.PassiveSpringsB(i).c(StageC) * (Ea / Math.Sqrt(KO) - Math.Sqrt(Ea)) : Pa = Math.Max(MTAW * Ea / KO + C, 0)
                    GeoW.PassiveSpringsB(i).n(StageC) = Pa
                    If (MTAW = 0) Then
                        GeoW.PassiveSpringsB(i).R(StageC) = runi * Ea / KO
                    Else
                        ' R keeps its ratio to n: it is multiplied by Pa/n, the same factor
                        ' applied to n, so R/n before and after match.
                        GeoW.PassiveSpringsB(i).R(StageC) = runi * GeoW.PassiveSpringsB(i).n(StageC) / MTAW
                    End If
                    If TCC <> GeoW.PassiveSpringsB(i).SoilIndex(StageC) Then
                        TextToWrite &= vbCrLf
                        TextToWrite &= TextToWriteParam & "Layer= " & Soils(GeoW.PassiveSpringsB(i).SoilIndex(StageC)).Name & vbCrLf
                        TextToWrite &= TextToWriteParam & "δactive = " & Math.Round(ai * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "δ = " & Math.Round(Active_wall_friction_angle_delta_r_rad * 180 / Math.PI, 2) & vbCrLf
                        TextToWrite &= TextToWriteParam & "K0 = " & Math.Round(KO, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Rankine = " & Math.Round(rcp, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Coulomb = " & Math.Round(EaCoeff, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "α_wall = " & Math.Round(180 * alpha / Math.PI, 3) & "°" & vbCrLf
                        TextToWrite &= TextToWriteParam & "sinα = " & Math.Round(Ea, 3) & vbCrLf
                        TextToWrite &= TextToWriteParam & "Pa = " & Math.Round(C, 3) & vbCrLf

                        ' This TCC update also governs the next A passive spring, because both
                        ' sets share the variable.
                        TCC = GeoW.PassiveSpringsB(i).SoilIndex(StageC)
                    End If
                End If
            Next i
        End If '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<</Section-Base>

    End Sub

End Module
