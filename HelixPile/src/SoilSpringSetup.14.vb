Imports System.Math

Partial Module SoilSpringSetup
    ''' <summary>
    ''' For load case pcount, visits every node of stg and, for each active spring on side A and
    ''' side B, derives a coefficient ka, turns it into a floored pressure R and stores R as both n
    ''' and R of that spring, appending the working to txtCurrent and ReportTXTfile as it goes.
    ''' state picks the pass: -1 runs the active-spring pass seeded from AtRestV, and a state equal
    ''' to GetInt(0) runs the passive-spring pass seeded from ResultsRa. The spring arrays in stg
    ''' are changed in place, and txtCurrent only ever grows.
    ''' </summary>
    Public Sub Drive_Ka_Alpha_DFR(ByRef pcount As Integer, ByRef stg As WallAnalysis.WallSolver, ByRef stm As StageListHelpers.StageSettings, ByRef state As Integer, ByRef BackSLOPE As Double, ByRef STNo As Integer,
                               ByVal SPH As Boolean, ByVal Horizontal As Boolean, ByRef txtCurrent As String, ByRef txt As String, ByRef ReportTXTfile As FormulaFormatting.FractionBuilder, ByRef ActiveWinProp As WallAnalysis.RetainingWall,
                               ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef WordReport As ProjectInfoHelper.ProjectInfo2, ByVal DFRFLAG As Boolean)

        ' LEN is the last index of WaterLoadAw along dimension GetInt(1). Both passes clamp the
        ' node index with Min(i, LEN), so nodes past the end reuse the last entry: with LEN 5,
        ' node 8 reads entry 5.
        Dim LEN As Integer = stg.WaterLoadAw.GetUpperBound(BinaryResources.GetInt(1))
        ' soilLayers is indexed with SoilIndex, so a valid index is never -1, and the first active
        ' spring always writes its soil blocks. prevSOIL is shared by the A and B springs of every
        ' node and is never reset. It holds the last soil whose pressure block was written, not
        ' simply the last soil seen.
        Dim prevSOIL As Integer = -1
        ' ka is declared once for the whole Sub and never reset. When STNo is not 0 and the
        ' flat-slope test below fails, a spring reuses the ka of the previous spring, or zero
        ' before any has been set.
        Dim ka As Double
        ' The stage name heads the report section before state is tested, so it is written even
        ' when state matches neither pass.
        ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62443) & stm.Name)
        If state = -1 Then
            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62849))
            ' The loop runs from GetInt(1) to NodeCount() inclusive, and the same i indexes the
            ' spring arrays, RES.EL and AtRestV.
            For i As Integer = BinaryResources.GetInt(1) To stg.NodeCount()

                ' By is the per-node value passed to Coulomb_Ka and printed beside delta,
                ' BackSLOPE and DW.
                Dim By As Double = stg.WaterLoadAw(Min(i, LEN))
                ' With SPH set, every node uses GetDouble(12) in place of its array entry.
                If SPH = True Then By = BinaryResources.GetDouble(12)
                If Horizontal = True Then Sin(By)

                ' A spring that is not active for pcount is left untouched and keeps whatever R
                ' and n it already had.
                If stg.ActiveSpringsA(i).IsActive(pcount) = True Then
                    ' DF only feeds the wall friction lookup. R is overwritten before it is read,
                    ' so its starting value never reaches the result.
                    Dim DF As Double = stg.ActiveSpringsA(i).delta(pcount)
                    Dim R As Double = stg.ActiveSpringsA(i).R(pcount)
                    Dim n As Double = stg.ActiveSpringsA(i).n(pcount)
                    Dim DW As Double
                    ' DW comes from the wall friction lookup only when the stage enables it and
                    ' DFRFLAG is clear. Otherwise DW is GetDouble(8), and that value is also what
                    ' the report prints.
                    If stm.UseWallFRA = True And DFRFLAG = False Then
                        DW = Return_ActiveWallFrictionDeltaRAD(ActiveWinProp, DF)
                        Sin(By - DW)
                    Else
                        DW = BinaryResources.GetDouble(8)
                    End If


                    ' Only STNo 0 computes a Coulomb ka. Any other STNo leaves ka unchanged unless
                    ' the flat-slope test below sets it.
                    Select Case STNo
                        Case 0
                            ' ka comes from this call. The later call with ReportTXTfile repeats
                            ' the same arguments and its return value is discarded.
                            ka = EarthPressure.Coulomb_Ka(stg.ActiveSpringsA(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal)
                            ' The angle summary and the Coulomb working are written only when this
                            ' spring's soil differs from prevSOIL, so a run of nodes in one layer
                            ' is described once. prevSOIL is advanced further down, not here.
                            If prevSOIL <> stg.ActiveSpringsA(i).SoilIndex(pcount) Then
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61185) & Round(stg.ActiveSpringsA(i).delta(pcount) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58750) & Round(BackSLOPE * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61148) & Round(DW * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62363) & Round(By * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57844)
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                                ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.ActiveSpringsA(i).SoilIndex(pcount)).Name)
                                EarthPressure.Coulomb_Ka(stg.ActiveSpringsA(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal, ReportTXTfile)
                            End If
                    End Select
                    ' VB evaluates the comparisons before And, so the test reads: delta equals
                    ' GetDouble(8) and BackSLOPE does not. The test runs after the Select, so when
                    ' it holds its ratio replaces any Coulomb ka computed just above.
                    If (stg.ActiveSpringsA(i).delta(pcount) = BinaryResources.GetDouble(8)) And (BackSLOPE = BinaryResources.GetDouble(8)) = False Then
                        ' Bhor is the same GetDouble(231) for every node, so only BackSLOPE
                        ' changes this ratio.
                        Dim Bhor As Double = BinaryResources.GetDouble(231)
                        ka = GeometryHelpers.TriangleAreaRatioWithBhorizontal(Bhor, BackSLOPE)
                        ' The replacement ka is reported under the same soil-change rule as the
                        ' Coulomb working, once per run of nodes in a layer.
                        If prevSOIL <> stg.ActiveSpringsA(i).SoilIndex(pcount) Then
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 63545)
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.ActiveSpringsA(i).SoilIndex(pcount)).Name)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62807))
                            ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62105), Round(ka, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61469))
                        End If
                    End If

                    ' ka scales the seed pressure, and a cohesion term in c times Sqrt(ka) is
                    ' subtracted. Max then floors the result at GetDouble(8). For example, AtRestV
                    ' 40, ka 0.25 and c 0 give 40 x 0.25 = 10, so R is 10 unless GetDouble(8) is
                    ' larger.
                    R = Max(stg.AtRestV(i, pcount) * ka - BinaryResources.GetDouble(11) * stg.ActiveSpringsA(i).c(pcount) * Sqrt(ka), BinaryResources.GetDouble(8))


                    ' The pressure block is written on a soil change or at the last node, so the
                    ' last node always appears in the report. This block is the only place where
                    ' the active A spring advances prevSOIL.
                    If (prevSOIL = stg.ActiveSpringsA(i).SoilIndex(pcount)) = False Or i = stg.NodeCount() Then
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62875) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 60720)
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61707) & Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 60600) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57799) & Round(stg.ActiveSpringsA(i).c(pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62983) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61619) & Round(R, BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62898)
                        ' After this block prevSOIL equals this A spring's soil in every case. The
                        ' B spring at the same node therefore writes its blocks only if its soil
                        ' differs from the A spring's.
                        prevSOIL = stg.ActiveSpringsA(i).SoilIndex(pcount)
                        ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62894) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel)
                        ' The report shows c, the seed pressure and the merged equation ending in
                        ' R, all rounded to GetInt(2) places, while R itself is stored unrounded.
                        ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 61821), "", Round(stg.ActiveSpringsA(i).c(pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 59536))
                        ReportTXTfile.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 58822))
                        ReportTXTfile.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60025), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), "", "", "", TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), "", TextDecoder.Decode("", 57738), TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), TextDecoder.Decode("", 58094), "", Round(R, BinaryResources.GetInt(2)), WordReport.Grade)
                    End If

                    If R > BinaryResources.GetDouble(443) Then
                        R = R
                    End If
                    ' n and R end up equal, so any earlier n is discarded.
                    stg.ActiveSpringsA(i).n(pcount) = R
                    stg.ActiveSpringsA(i).R(pcount) = R
                End If

                ' The B spring repeats the A steps with its own delta, c and soil index. It uses
                ' the same By of the node and shares ka and prevSOIL with the A spring.
                If stg.ActiveSpringsB(i).IsActive(pcount) = True Then
                    Dim DF As Double = stg.ActiveSpringsB(i).delta(pcount)
                    Dim R As Double = stg.ActiveSpringsB(i).R(pcount)
                    Dim n As Double = stg.ActiveSpringsB(i).n(pcount)
                    Dim DW As Double
                    ' No Sin call follows this lookup on the B side; DW is found the same way as
                    ' for the A spring.
                    If stm.UseWallFRA = True And DFRFLAG = False Then
                        DW = Return_ActiveWallFrictionDeltaRAD(ActiveWinProp, DF)
                    Else
                        DW = BinaryResources.GetDouble(8)
                    End If

                    Select Case STNo
                        Case 0
                            ' As on the A side, the call with ReportTXTfile below only adds
                            ' working, and its result is not assigned.
                            ka = EarthPressure.Coulomb_Ka(stg.ActiveSpringsB(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal)
                            If prevSOIL <> stg.ActiveSpringsB(i).SoilIndex(pcount) Then
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61185) & Round(stg.ActiveSpringsB(i).delta(pcount) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57391) & Round(BackSLOPE * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62909) & Round(DW * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59093) & Round(By * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57844)
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                                ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.ActiveSpringsB(i).SoilIndex(pcount)).Name)
                                EarthPressure.Coulomb_Ka(stg.ActiveSpringsB(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal, ReportTXTfile)
                            End If
                    End Select
                    ' This uses the same comparison order as the A spring: delta equals
                    ' GetDouble(8) and BackSLOPE does not.
                    If (stg.ActiveSpringsB(i).delta(pcount) = BinaryResources.GetDouble(8)) And (BackSLOPE = BinaryResources.GetDouble(8)) = False Then
                        Dim Bhor As Double = BinaryResources.GetDouble(231)
                        ka = GeometryHelpers.TriangleAreaRatioWithBhorizontal(Bhor, BackSLOPE)
                        If prevSOIL <> stg.ActiveSpringsB(i).SoilIndex(pcount) Then
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 63545)
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.ActiveSpringsB(i).SoilIndex(pcount)).Name)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62807))
                            ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62105), Round(ka, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61469))
                        End If
                    End If

                    ' This uses the same formula and floor as the A spring, with the B spring's
                    ' own c.
                    R = Max(stg.AtRestV(i, pcount) * ka - BinaryResources.GetDouble(11) * stg.ActiveSpringsB(i).c(pcount) * Sqrt(ka), BinaryResources.GetDouble(8))


                    ' Unlike the A spring, this test has no last-node condition, so the block is
                    ' written only on a soil change.
                    If prevSOIL <> stg.ActiveSpringsB(i).SoilIndex(pcount) Then
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62875) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 60720)
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61707) & Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 60600) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57799) & Round(stg.ActiveSpringsB(i).c(pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62983) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61619) & Round(R, BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62898)
                        prevSOIL = stg.ActiveSpringsB(i).SoilIndex(pcount)
                        ' prevSOIL has just been set to this spring's soil, so the layer name
                        ' printed is the B spring's own.
                        ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62894) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(prevSOIL).Name)
                        ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 61821), "", Round(stg.ActiveSpringsB(i).c(pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 59536))
                        ReportTXTfile.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 58822))
                        ReportTXTfile.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60025), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), "", "", "", TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), "", TextDecoder.Decode("", 57738), TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), TextDecoder.Decode("", 58094), "", Round(R, BinaryResources.GetInt(2)), WordReport.Grade)
                    End If
                    ' n and R are set to the same floored value, as on the A side.
                    stg.ActiveSpringsB(i).n(pcount) = R
                    stg.ActiveSpringsB(i).R(pcount) = R
                End If
            Next
            ' After the loop, the B spring at the last node gets GetDouble(8) as R whether or not
            ' it was active. This replaces the value the loop stored, but its n keeps the loop
            ' value.
            stg.ActiveSpringsB(stg.NodeCount()).R(pcount) = BinaryResources.GetDouble(8)
        End If

        '' PASSIVE FORCES INITIALLY
        If state = BinaryResources.GetInt(0) Then
            ' The passive pass is a separate If, not an ElseIf. It runs whenever state equals
            ' GetInt(0), and prevSOIL and ka carry over from the active pass if that pass also
            ' ran.
            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 59274))
            For i As Integer = BinaryResources.GetInt(1) To stg.NodeCount()
                ' By is read from BottomReaction here, clamped with the LEN taken from
                ' WaterLoadAw's bound.
                Dim By As Double = stg.BottomReaction(Min(i, LEN))
                If SPH = True Then By = BinaryResources.GetDouble(12)
                ' SPH overrides By with the same GetDouble(12) as in the active pass.
                If Horizontal = True Then Sin(By)

                ' Each passive spring follows the active-spring steps, with ResultsRa as the seed
                ' pressure.
                If stg.PassiveSpringsA(i).IsActive(pcount) = True Then
                    Dim DF As Double = stg.PassiveSpringsA(i).delta(pcount)
                    Dim R As Double = stg.PassiveSpringsA(i).R(pcount)
                    Dim n As Double = stg.PassiveSpringsA(i).n(pcount)
                    Dim DW As Double
                    ' DW is chosen by the same UseWallFRA and DFRFLAG rule as in the active pass.
                    If stm.UseWallFRA = True And DFRFLAG = False Then
                        DW = Return_ActiveWallFrictionDeltaRAD(ActiveWinProp, DF)
                        Sin(By - DW)
                    Else
                        DW = BinaryResources.GetDouble(8)
                    End If

                    Select Case STNo
                        Case 0


                            ' ka is taken from these calls. The later call with ReportTXTfile only
                            ' adds working, and its result is discarded.
                            ka = EarthPressure.Coulomb_Ka(stg.PassiveSpringsA(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal)
                            ka = EarthPressure.Coulomb_Ka(stg.PassiveSpringsA(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal)
                            ' The angle summary is gated on prevSOIL, which may still hold the
                            ' soil of the last spring reported in the active pass.
                            If prevSOIL <> stg.PassiveSpringsA(i).SoilIndex(pcount) Then
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61185) & Round(stg.PassiveSpringsA(i).delta(pcount) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57391) & Round(BackSLOPE * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62909) & Round(DW * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59093) & Round(By * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57844)
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                                ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.PassiveSpringsA(i).SoilIndex(pcount)).Name)
                                EarthPressure.Coulomb_Ka(stg.PassiveSpringsA(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal, ReportTXTfile)
                            End If
                    End Select
                    ' The flat-slope test again runs after the Select and overrides the Coulomb ka
                    ' when delta equals GetDouble(8) and BackSLOPE does not.
                    If (stg.PassiveSpringsA(i).delta(pcount) = BinaryResources.GetDouble(8)) And (BackSLOPE = BinaryResources.GetDouble(8)) = False Then
                        Dim Bhor As Double = BinaryResources.GetDouble(231)
                        ka = GeometryHelpers.TriangleAreaRatioWithBhorizontal(Bhor, BackSLOPE)
                        If prevSOIL <> stg.PassiveSpringsA(i).SoilIndex(pcount) Then
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 63545)
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.PassiveSpringsA(i).SoilIndex(pcount)).Name)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62807))
                            ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62105), Round(ka, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61469))
                        End If
                    End If

                    ' Only the seed changes to ResultsRa. The ka scaling, the cohesion term and
                    ' the GetDouble(8) floor are the same as in the active pass.
                    R = Max(stg.ResultsRa(i, pcount) * ka - BinaryResources.GetDouble(11) * stg.PassiveSpringsA(i).c(pcount) * Sqrt(ka), BinaryResources.GetDouble(8))


                    ' No last-node condition here, so the block is written only when the soil
                    ' changes.
                    If prevSOIL <> stg.PassiveSpringsA(i).SoilIndex(pcount) Then
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62875) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 60720)
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61707) & Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 60600) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57799) & Round(stg.PassiveSpringsA(i).c(pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62983) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61619) & Round(R, BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62898)
                        ' prevSOIL advances only inside this block, so the passive B spring at the
                        ' same node reports only if its soil differs.
                        prevSOIL = stg.PassiveSpringsA(i).SoilIndex(pcount)
                        ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62894) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(prevSOIL).Name)
                        ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 61821), "", Round(stg.PassiveSpringsA(i).c(pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 59536))
                        ' The seed shown in this equation is ResultsRa, rounded to GetInt(2)
                        ' places.
                        ReportTXTfile.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), Round(stg.ResultsRa(i, pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 58822))
                        ReportTXTfile.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60025), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), "", "", "", TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), "", TextDecoder.Decode("", 57738), TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), TextDecoder.Decode("", 58094), "", Round(R, BinaryResources.GetInt(2)), WordReport.Grade)
                    End If

                    ' Both n and R take the floored value, and any earlier n is discarded.
                    stg.PassiveSpringsA(i).n(pcount) = R
                    stg.PassiveSpringsA(i).R(pcount) = R
                End If

                ' The passive B spring shares By, ka and prevSOIL with the passive A spring of the
                ' same node.
                If stg.PassiveSpringsB(i).IsActive(pcount) = True Then
                    Dim DF As Double = stg.PassiveSpringsB(i).delta(pcount)
                    Dim R As Double = stg.PassiveSpringsB(i).R(pcount)
                    Dim n As Double = stg.PassiveSpringsB(i).n(pcount)
                    Dim DW As Double
                    If stm.UseWallFRA = True And DFRFLAG = False Then
                        DW = Return_ActiveWallFrictionDeltaRAD(ActiveWinProp, DF)
                        Sin(By - DW)
                    Else
                        DW = BinaryResources.GetDouble(8)
                    End If

                    Select Case STNo
                        Case 0
                            ka = EarthPressure.Coulomb_Ka(stg.PassiveSpringsB(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal)
                            ' The flag passed to Coulomb_Ka is CBool(GetInt(0)), the same in every
                            ' call in this Sub.
                            If prevSOIL <> stg.PassiveSpringsB(i).SoilIndex(pcount) Then
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61185) & Round(stg.PassiveSpringsB(i).delta(pcount) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57391) & Round(BackSLOPE * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62909) & Round(DW * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59093) & Round(By * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57844)
                                txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                                ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.PassiveSpringsB(i).SoilIndex(pcount)).Name)
                                EarthPressure.Coulomb_Ka(stg.PassiveSpringsB(i).delta(pcount), By, BackSLOPE, DW, CBool(BinaryResources.GetInt(0)), Horizontal, ReportTXTfile)
                            End If
                    End Select
                    ' The override rule is the same: delta at GetDouble(8) with a BackSLOPE that
                    ' is not.
                    If (stg.PassiveSpringsB(i).delta(pcount) = BinaryResources.GetDouble(8)) And (BackSLOPE = BinaryResources.GetDouble(8)) = False Then
                        Dim Bhor As Double = BinaryResources.GetDouble(231)
                        ka = GeometryHelpers.TriangleAreaRatioWithBhorizontal(Bhor, BackSLOPE)
                        If prevSOIL <> stg.PassiveSpringsB(i).SoilIndex(pcount) Then
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 63545)
                            txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62975) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62898)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 58913) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(stg.PassiveSpringsB(i).SoilIndex(pcount)).Name)
                            ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62807))
                            ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 63636), TextDecoder.Decode("", 62105), Round(ka, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61469))
                        End If
                    End If
                    ' The seed comes from ResultsRa and the floor is GetDouble(8), as for the
                    ' passive A spring.
                    R = Max(stg.ResultsRa(i, pcount) * ka - BinaryResources.GetDouble(11) * stg.PassiveSpringsB(i).c(pcount) * Sqrt(ka), BinaryResources.GetDouble(8))
                    ' This block is written only on a soil change, with no last-node case.
                    If prevSOIL <> stg.PassiveSpringsB(i).SoilIndex(pcount) Then
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 62875) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 60720)
                        txtCurrent = txtCurrent & txt & TextDecoder.Decode("", 61707) & Round(stg.AtRestV(i, pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 60600) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57799) & Round(stg.PassiveSpringsB(i).c(pcount), BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62983) & Round(ka, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61619) & Round(R, BinaryResources.GetInt(2)) & WordReport.Grade & TextDecoder.Decode("", 62898)
                        ' prevSOIL takes this spring's soil before the layer name is printed, so
                        ' the name matches this spring.
                        prevSOIL = stg.PassiveSpringsB(i).SoilIndex(pcount)
                        ReportTXTfile.Add_SimpleText(TextDecoder.Decode("", 62894) & Round(stg.RES.EL(i), BinaryResources.GetInt(2)) & WordReport.Panel & TextDecoder.Decode("", 57778) & soilLayers(prevSOIL).Name)
                        ReportTXTfile.Add_SimpleEqual(TextDecoder.Decode("", 61821), "", Round(stg.PassiveSpringsB(i).c(pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 59536))
                        ReportTXTfile.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), Round(stg.ResultsRa(i, pcount), BinaryResources.GetInt(2)), WordReport.Grade & TextDecoder.Decode("", 58822))
                        ReportTXTfile.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60025), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 57856), "", "", "", TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), "", TextDecoder.Decode("", 57738), TextDecoder.Decode("", 63720), TextDecoder.Decode("", 61157), TextDecoder.Decode("", 58094), "", Round(R, BinaryResources.GetInt(2)), WordReport.Grade)
                    End If
                    ' n and R are stored as the same floored value.
                    stg.PassiveSpringsB(i).n(pcount) = R
                    stg.PassiveSpringsB(i).R(pcount) = R
                End If
            Next

            ' As in the active pass, the last node's passive B spring gets GetDouble(8) as R after
            ' the loop. This overrides the value the loop stored and leaves n as computed.
            stg.PassiveSpringsB(stg.NodeCount()).R(pcount) = BinaryResources.GetDouble(8)

        End If
    End Sub


End Module
