Partial Module SeismicCalculations
    Partial Class EquilibriumSolver
        '------------------------------------------------------------------
        'Subroutine Seismic_SEMIRIGID
        '------------------------------------------------------------------
        'Computes the seismic nodal loads on the wall (for flexible or semi-rigid diaphragms)

        Public Shared Sub Seismic_SEMIRIGID(ByRef index_level As Integer, ByRef load_index As Integer, ByRef La As WallAnalysis.WallSolver, ByRef EQ As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef LengthUnits As ProjectInfoHelper.ProjectInfo2, ByRef str As String, ByRef str_end As String, ByRef print_Txt As Boolean, ByRef MyEq As FormulaFormatting.FractionBuilder)
            Dim i As Integer, nls As Integer
            nls = La.NodeCount()
            Dim nzones As Integer
            Dim H As Double
            Dim F As Double
            Dim zSDS As Double

            ' ht is RES.Top minus RES.L; it appears only in the formatted output, and only when
            ' EQ_Hexc is off.
            Dim ht As Double = La.RES.Top - La.RES.L

            nls = La.NodeCount()
            ' The heading added to the text log depends on EQ_Hexc; every append to str starts
            ' with str_end, so str grows as one running log that the caller gets back through
            ' ByRef.
            If EQ.EQ_Hexc Then
                nls = La.NodeCount()
                str = str & str_end & TextDecoder.Decode("", 60456)
            Else
                str = str & str_end & TextDecoder.Decode("", 62638)
            End If


            ' print_Txt controls only the formatted equations in MyEq; the plain text log in str
            ' is written either way.
            If print_Txt Then
                If EQ.EQ_Hexc Then
                    MyEq.Add_SimpleText(TextDecoder.Decode("", 62431))
                Else
                    MyEq.Add_SimpleEqual(TextDecoder.Decode("", 60895), TextDecoder.Decode("", 59869), Math.Round(ht, 3), LengthUnits.Panel)
                End If
            End If

            Dim wi(nls) As Double

            Dim Top_El As Double = 0
            ' Ground elevations without walls at the wall's left edge (RES.x) and right edge
            ' (RES.x + RES.W); comparing them below decides which nodes take the load.
            Dim Top_el_y = SurfaceCalculations.Y_SurfaceNoWalls(La.RES.x, EQ)
            Dim Bot_el_y = SurfaceCalculations.Y_SurfaceNoWalls(La.RES.x + La.RES.W, EQ)
            Dim hDIAl As Double

            'Assign the loads:
            nls = La.NodeCount()
            ' Any exception in this block, such as an index outside the node arrays, ends the
            ' routine quietly and leaves the loads written so far in place.
            Try
                ' By default the loaded band runs from node RES.bc(index_level) down to the last
                ' node, nls.
                nzones = La.RES.bc(index_level)
                Select Case load_index
                    ' load_index −1 takes the pressure magnitude from AtRestT at the last node.
                    Case -1
                        Top_El = La.AtRestT(nls, index_level)
                        ' In a single-line If, every statement after a colon belongs to Then, so
                        ' when the right ground is higher both band ends move to the last node and
                        ' the band shrinks to that one node.
                        If Bot_el_y > Top_el_y Then nzones = La.NodeCount() : nls = La.NodeCount()
                        str = str & str_end & TextDecoder.Decode("", 59017) & Top_el_y & TextDecoder.Decode("", 63628) & Bot_el_y & TextDecoder.Decode("", 60820)
                    ' load_index 1 takes AtRestU instead; when the right ground is lower, the band
                    ' starts at the node found at that lower elevation.
                    Case 1
                        Top_El = La.AtRestU(nls, index_level)
                        If Bot_el_y < Top_el_y Then nzones = La.Find_iAtEL(Bot_el_y) : nls = La.NodeCount()
                        str = str & str_end & TextDecoder.Decode("", 59017) & Bot_el_y & TextDecoder.Decode("", 63628) & Top_el_y & TextDecoder.Decode("", 60820)
                End Select
                str = str & str_end & TextDecoder.Decode("", 59527) & Math.Round(Top_El, 3) & LengthUnits.Grade & TextDecoder.Decode("", 60820)

                ' H is the band's height, the first node's elevation minus the last node's; a band
                ' shrunk to one node gives 0 before the lower bound is applied.
                H = La.RES.EL(nzones) - La.RES.EL(nls)
                H = Math.Max(H, BinaryResources.GetDouble(8))
                If print_Txt Then
                    MyEq.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63326), Math.Round(Top_El, 3), LengthUnits.Grade & TextDecoder.Decode("", 61823))
                    MyEq.Add_SimpleEqual(TextDecoder.Decode("", 59371), TextDecoder.Decode("", 60286), Math.Round(H, 3), LengthUnits.Panel & TextDecoder.Decode("", 57992))
                End If
                ' When H sits exactly at its lower bound, Top_El is replaced by that same value,
                ' so F follows from it and not from the at-rest magnitude.
                If H = BinaryResources.GetDouble(8) Then Top_El = BinaryResources.GetDouble(8)

                zSDS = EQ.EQ_R
                zSDS = Math.Max(BinaryResources.GetDouble(9), zSDS)
                ' F scales Top_El by (GetDouble(9) − EQ_az), EQ_ax and EQ_B; it is a single
                ' uniform value for every node of the band.
                F = Top_El * (BinaryResources.GetDouble(9) - EQ.EQ_az) * EQ.EQ_ax * EQ.EQ_B
                str = str & str_end & TextDecoder.Decode("", 61959)
                str = str & str_end & TextDecoder.Decode("", 59022) & Math.Round(Top_El, 3) & TextDecoder.Decode("", 62251) & Math.Round(EQ.EQ_az, 3) & TextDecoder.Decode("", 62655) & Math.Round(EQ.EQ_ax, 3) & TextDecoder.Decode("", 57777) & EQ.EQ_B & TextDecoder.Decode("", 61323) & Math.Round(F, 3) & LengthUnits.Grade & TextDecoder.Decode("", 57667)

                If print_Txt Then
                    MyEq.Add_SimpleEqual(TextDecoder.Decode("", 59925), TextDecoder.Decode("", 60286), Math.Round(EQ.EQ_B, 3), TextDecoder.Decode("", 57932))
                    MyEq.Add_GenericEquations(TextDecoder.Decode("", 58057), TextDecoder.Decode("", 60650), New String() {MyEq.Return_OneParameter(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63326), ""),
                                                                                             MyEq.Return_OneParameter(TextDecoder.Decode("", 57361), TextDecoder.Decode("", 57382), ""),
                                                                                             MyEq.Return_OneParameter(TextDecoder.Decode("", 62052), TextDecoder.Decode("", 63032), ""),
                                                                                             MyEq.Return_OneParameter(TextDecoder.Decode("", 59925), TextDecoder.Decode("", 60286), "")},
                                             Math.Round(F, 3), LengthUnits.Grade & TextDecoder.Decode("", 63434))
                End If

                ' Both element ends get −load_index × F, so load_index −1 gives +F and 1 gives −F;
                ' for example, with nzones 3 and nls 10, nodes 3 to 10 are filled, and then Ac at
                ' node 3 and Ad at node 10 are reset below.
                For i = nzones To nls
                    La.EarthquakeAc(i, index_level) = -load_index * F
                    La.EarthquakeAd(i, index_level) = -load_index * F
                Next

                If EQ.EQ_Hexc Then
                    If nls < La.NodeCount() Then
                        La.EarthquakeAd(nls, index_level) = BinaryResources.GetDouble(8)
                        For i = nls + 1 To La.NodeCount()
                            La.EarthquakeAc(i, index_level) = BinaryResources.GetDouble(8)
                            La.EarthquakeAd(i, index_level) = BinaryResources.GetDouble(8)
                        Next
                    End If
                End If
                'Reset: M or H at line load
                La.EarthquakeAc(nzones, index_level) = BinaryResources.GetDouble(8)
                La.EarthquakeAd(nls, index_level) = BinaryResources.GetDouble(8)

                hDIAl = EQ.EQ_ax

                Dim F1(La.NodeCount()), F2(La.NodeCount()) As Double

                Dim nz As Integer

                'always in compression
                For nz = 0 To nls
                    F1(nz) = Math.Max(F1(nz), BinaryResources.GetDouble(8))
                    F2(nz) = Math.Max(F2(nz), BinaryResources.GetDouble(8))
                Next

                ' F1 and F2 are applied to every node of the wall, not just the band; they are
                ' added for load_index −1 and subtracted for 1.
                Select Case load_index
                    Case -1
                        For nz = 0 To La.NodeCount()
                            La.EarthquakeAc(nz, index_level) += F1(nz)
                            La.EarthquakeAd(nz, index_level) += F2(nz)
                        Next
                    Case 1
                        For nz = 0 To La.NodeCount()
                            La.EarthquakeAc(nz, index_level) += -F1(nz)
                            La.EarthquakeAd(nz, index_level) += -F2(nz)
                        Next
                End Select
            Catch ex As Exception
            End Try

        End Sub

        'END OF Seismic_SEMIRIGID


        'User defined linear seismic pressure between a top and a bottom elevation
        'CALC_EQ_USER
        Public Shared Sub CALC_EQ_USER(ByRef index_level As Integer, load_index As Integer, ByRef La As WallAnalysis.WallSolver, ByRef EQ As StageListHelpers.StageSettings, ByRef print_Txt As Boolean, ByRef MyEq As FormulaFormatting.FractionBuilder, ByRef LengthUnits As ProjectInfoHelper.ProjectInfo2)
            ' Writes a straight-line pressure between a user top and bottom elevation into the
            ' nodes of level index_level, leaving nodes outside that span untouched.
            Dim p As Double
            Dim i As Integer, nls As Integer

            nls = La.NodeCount()
            ' nls is capped at the upper bound of RES.EL, so every EL(i) read in the loops below
            ' stays inside the array.
            nls = Math.Min(nls, La.RES.EL.GetUpperBound(0))

            ' The four user inputs (pressure and elevation at top and bottom) are echoed only when
            ' print_Txt is set.
            If print_Txt Then
                MyEq.Add_SimpleEqual(TextDecoder.Decode("", 61123), TextDecoder.Decode("", 61707), (Math.Round(EQ.EQ_Utop, 3)), LengthUnits.Grade & TextDecoder.Decode("", 63093))
                MyEq.Add_SimpleEqual(TextDecoder.Decode("", 57782), TextDecoder.Decode("", 61707), (Math.Round(EQ.EQ_Ztop, 3)), LengthUnits.Panel & TextDecoder.Decode("", 63381))
                MyEq.Add_SimpleEqual(TextDecoder.Decode("", 61123), TextDecoder.Decode("", 59501), Math.Round(EQ.EQ_Ubot, 3), LengthUnits.Grade & TextDecoder.Decode("", 62653))
                MyEq.Add_SimpleEqual(TextDecoder.Decode("", 57782), TextDecoder.Decode("", 59501), Math.Round(EQ.EQ_Zbot, 3), LengthUnits.Panel & TextDecoder.Decode("", 61056))
            End If
            Try
                ' Linear interpolation between (EQ_Ztop, EQ_Utop) and (EQ_Zbot, EQ_Ubot): with
                ' Utop 10, Ubot 30, Ztop 0 and Zbot −4, the slope is 20/−4 = −5, so a node at EL
                ' −2 gets p = 10 + (−5)(−2) = 20.
                Dim slope As Double = (-EQ.EQ_Utop + EQ.EQ_Ubot) / (EQ.EQ_Zbot - EQ.EQ_Ztop)
                ' Double division does not throw; equal elevations with equal pressures give 0/0 =
                ' NaN, and that skips all assignments.
                If Not Double.IsNaN(slope) Then
                    For i = 0 To nls
                        ' Only nodes with EL between EQ_Zbot and EQ_Ztop, both ends included, are
                        ' written; nodes outside keep whatever the arrays already held.
                        If La.RES.EL(i) <= EQ.EQ_Ztop = True And La.RES.EL(i) >= EQ.EQ_Zbot = True Then
                            p = EQ.EQ_Utop + slope * (La.RES.EL(i) - EQ.EQ_Ztop)
                            ' Negated by load_index, the same sign convention as
                            ' Seismic_SEMIRIGID.
                            La.EarthquakeAc(i, index_level) = -load_index * p
                            La.EarthquakeAd(i, index_level) = -load_index * p
                        End If
                    Next
                    ' The first node at or below Ztop has its Ac reset, and the next scan does the
                    ' same for Ad at Zbot; each scan stops at its first match.
                    For i = 0 To nls
                        If La.RES.EL(i) <= EQ.EQ_Ztop Then
                            La.EarthquakeAc(i, index_level) = BinaryResources.GetDouble(8)
                            Exit For
                        End If
                    Next
                    For i = 0 To nls
                        If La.RES.EL(i) <= EQ.EQ_Zbot Then
                            La.EarthquakeAd(i, index_level) = BinaryResources.GetDouble(8)
                            Exit For
                        End If
                    Next
                    ' Ac of the first node and Ad of node nls are reset as well, whatever the
                    ' span.
                    La.EarthquakeAc(0, index_level) = BinaryResources.GetDouble(8)
                    La.EarthquakeAd(nls, index_level) = BinaryResources.GetDouble(8)
                End If

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Builds a piecewise linear pressure profile from the (Y, P) points in EQ.PressureSettings
        ''' and writes it to every node, with qN going to EarthquakeAc and qM to EarthquakeAd.
        ''' </summary>
        Public Shared Sub Calc_EQ_Custom(ByRef index_level As Integer, ByRef load_index As Integer, ByRef La As WallAnalysis.WallSolver, ByRef EQ As StageListHelpers.StageSettings)
            Dim ii, iterpunti As Integer
            Dim nels = La.NodeCount()
            Dim i As Integer
            Dim m, jjj As Integer
            Dim pinf_i As Double
            Dim qj, qtop As Double

            ' New Double arrays start at zero, so any node that no segment reaches ends with zero
            ' load.
            Dim qN() As Double = New Double(nels) {}
            Dim qM() As Double = New Double(nels) {}

            ' iterpunti is the index of the last point, which is also the number of segments; an
            ' empty point list gives −1 and skips both branches.
            iterpunti = EQ.PressureSettings.Points.Count - 1

            If iterpunti > 0 Then
                For m = 0 To iterpunti - 1
                    ' A segment whose second point is lower gets interpolated, two points at the
                    ' same Y form a step, and a rising segment is ignored.
                    If EQ.PressureSettings.Y(m + 1) < EQ.PressureSettings.Y(m) Then
                        Try
                            ' Slope dP/dY of this segment; for points (0, 5) and (−2, 9) it is (9
                            ' − 5)/(−2 − 0) = −2, so a node at EL −1 gets 5 + (−2)(−1) = 7.
                            pinf_i = (EQ.PressureSettings.P(m + 1) - EQ.PressureSettings.P(m)) / (EQ.PressureSettings.Y(m + 1) - EQ.PressureSettings.Y(m))
                        Catch ex As Exception
                        End Try
                        For jjj = 0 To La.NodeCount()
                            ' Nodes within the segment's Y range, ends included, get the same
                            ' value at both element ends; a node on a shared point is overwritten
                            ' by the later segment.
                            If La.RES.EL(jjj) <= EQ.PressureSettings.Y(m) = True And La.RES.EL(jjj) >= EQ.PressureSettings.Y(m + 1) = True Then
                                qtop = EQ.PressureSettings.P(m) + pinf_i * (La.RES.EL(jjj) - EQ.PressureSettings.Y(m))
                                qN(jjj) = qtop : qM(jjj) = qtop
                            End If
                            ' The scan stops at the first node below the segment's lower point,
                            ' which presumes that EL decreases as the index grows.
                            If La.RES.EL(jjj) < EQ.PressureSettings.Y(m + 1) Then Exit For
                        Next
                    ElseIf EQ.PressureSettings.Y(m) = EQ.PressureSettings.Y(m + 1) Then
                        For ii = 0 To La.NodeCount() - 1
                            ' At a step, the node ii whose element spans Y(m) (EL(ii) ≥ Y(m) >
                            ' EL(ii + 1)) takes the first point's pressure as qN and the second
                            ' point's pressure as qM.
                            If EQ.PressureSettings.Y(m) <= La.RES.EL(ii) = True And EQ.PressureSettings.Y(m) > La.RES.EL(ii + 1) Then
                                qN(ii) = EQ.PressureSettings.P(m)
                                qM(ii) = EQ.PressureSettings.P(m + 1)
                            End If
                        Next
                    End If

                Next
                ' The node at the last point's elevation has qM reset if its index is above 0 and
                ' not beyond nels; "jjj > nels = False" reads as jjj ≤ nels.
                jjj = La.Find_iAtEL(EQ.PressureSettings.Y(iterpunti))
                If (jjj > 0 And jjj > nels = False) Then
                    qM(jjj) = BinaryResources.GetDouble(8)
                End If
            ElseIf iterpunti = 0 Then
                ' A single point gives the uniform pressure P(0) on every node below Y(0); a node
                ' exactly at Y(0) gets qN reset and qM = P(0).
                qj = EQ.PressureSettings.P(0)
                For ii = 0 To La.NodeCount()
                    If La.RES.EL(ii) < EQ.PressureSettings.Y(0) Then
                        qN(ii) = qj
                        qM(ii) = qj
                    End If
                    If La.RES.EL(ii) = EQ.PressureSettings.Y(0) Then
                        qN(ii) = BinaryResources.GetDouble(8)
                        qM(ii) = qj
                    End If
                Next

            End If
            ' The last node's qM is always reset, whatever the point list held.
            qM(La.NodeCount()) = BinaryResources.GetDouble(8)

            ' Unlike CALC_EQ_USER, every node is overwritten here, with the sign set by
            ' −load_index.
            For i = 0 To La.NodeCount()
                La.EarthquakeAc(i, index_level) = -load_index * qN(i)
                La.EarthquakeAd(i, index_level) = -load_index * qM(i)
            Next

        End Sub
    End Class
End Module
