Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' Runs for one wall side nLR. It picks a node range, then gets a Mononobe-Kraemer dynamic
        ''' coefficient and a Coulomb static coefficient from each spring set at each qualifying
        ''' node, and turns their difference into a per-node increment. It integrates the increments
        ''' over elevation into FullH, spreads FullH with EQ_DistributeTrapezoid and passes the
        ''' clamped per-node values to EQ_PassToWall. Sw selects the data source: values up to
        ''' GetInt(1) use AtRestV with the active springs, and any other value uses ResultsRa with
        ''' the passive springs. Text is appended to the ByRef string s, with n as separator, and
        ''' report gets equations only when un is True.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_MononobeKraemer(ByRef nLR As Integer, ByRef Sw As Integer, ByRef wallSolver As WallAnalysis.WallSolver, ByRef SoilPar As StageListHelpers.StageSettings, ByRef flowSettings As FlowBoundaryHelpers.FlowSettings, ByRef mgr As ProjectInfoHelper.ProjectInfo2, ByRef eq_m As Integer, ByRef eq_Tw As Double, ByRef s As String, ByRef n As String, ByRef un As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef FullSoils As List(Of EarthPressure.SoilLayer2))

            'This subroutine calculates the dynamic pressures acting on the excavation wall based on the Mononobe Kraemer equations

            Dim ok As Boolean
            ' FullH is the running sum built in the integration loop; as a local Double it starts
            ' at zero. PAv is passed to EQ_DistributeTrapezoid together with FullH.
            Dim PAv As Double, FullH As Double
            ' uwL and uwR are filled by SoilPar.GetLeftRightWaterElev further down.
            Dim uwL As Double, uwR As Double
            Dim I As Integer
            ' iStart and iEnd bound the node range handled on this side, NdAll holds the wall's
            ' node count, iSurf indexes SoilPar.LeftSurface, and iRock holds the first node found
            ' on rock.
            Dim iStart As Integer, iEnd As Integer, NdAll As Integer, iSurf As Integer, iRock As Integer
            ' ElSurfL and ElSurfR are the ground elevations at the wall's two faces, x and x + W.
            ' ElTopL and ElTopR are taken again after the pressure distribution.
            Dim ElSurfL As Double, ElSurfR As Double, ElTopL As Double, ElTopR As Double
            ' ThetaL is the shared angle argument to both coefficient functions. DeltaL_Soil comes
            ' from each spring's e value, and DeltaL_Wall is the wall friction that replaces the
            ' default only when UseWallFRA is set.
            Dim ThetaL As Double, DeltaL_Wall As Double, DeltaL_Soil As Double, AlphaL As Double, AlphaR As Double
            '
            Dim PAL() As Double, PaeL() As Double, PaeLNoKd() As Double
            ' The L arrays hold the first spring set (A) and the R arrays the second (B). Pae* is
            ' the dynamic coefficient, PA* the static one, and Pae*NoKd the increment built from
            ' both.
            Dim PAR() As Double, PaeR() As Double, PaeRNoKd() As Double
            ' These accumulators start at zero because ReDim without Preserve clears them. The
            ' final loop adds the increments into them and clamps the result, and they are the
            ' arrays handed to EQ_PassToWall.
            Dim PaeBasedOnSoilParametersL() As Double, PaeBasedOnSoilParametersR() As Double
            '
            Dim ActivLYesNo() As Boolean
            ' PoissonWEIGHTED goes into every Mononobe call. EQax and EQaz are the accelerations,
            ' and FSw is the force multiplier used in each increment.
            Dim PoissonWEIGHTED As Double, EQax As Double, EQaz As Double, FSw As Double
            ' AskAgain controls whether the prompt about a failed coefficient can still appear. It
            ' also adds an extra note to s and to the report while it keeps its starting value.
            Dim AskAgain As Boolean
            ' s2 is the label shown for FSw in the report equations. sText first holds the
            ' bottom-of-range label and is later reused as the prompt message. sTop holds the
            ' top-of-range label.
            Dim s2 As String, sText As String, [sTop] As String
            ' Max_Soil holds the last soil index written out. It starts at -1, which no FullSoils
            ' index can match, so the <> tests report the first soil met.
            Dim Max_Soil As Integer
            ' dForce is the elevation step between neighbouring nodes, and h_eq_w is that strip's
            ' share of FullH.
            Dim dForce As Double, h_eq_w As Double

            ' By default the range ends at the last node, and that node's elevation labels the
            ' bottom in the text.
            iEnd = wallSolver.NodeCount()
            ' The label's elevation is rounded to GetInt(2) places and followed by the unit string
            ' mgr.Panel.
            sText = TextDecoder.Decode("", 58269) & Math.Round(wallSolver.RES.EL(iEnd), BinaryResources.GetInt(2)) & mgr.Panel
            ' NdAll gets the same node count in both branches; only the second branch also records
            ' iSurf from LeftSurface.
            If Sw <= BinaryResources.GetInt(1) Then
                NdAll = wallSolver.NodeCount()
            Else
                iSurf = SoilPar.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                NdAll = wallSolver.NodeCount()
            End If
            ' With EQ_Hexc the range end becomes NdAll.
            If SoilPar.EQ_Hexc Then
                iEnd = NdAll
                ' If there are too few nodes, the routine returns before touching s, report or the
                ' wall, so EQ_PassToWall is not called.
                If iEnd < BinaryResources.GetInt(1) Then
                    Exit Sub
                End If
                ' The bottom label is rebuilt with a different prefix for the EQ_Hexc case.
                sText = TextDecoder.Decode("", 62546) & Math.Round(wallSolver.RES.EL(iEnd), BinaryResources.GetInt(2)) & mgr.Panel
            End If
            ' The range starts at the node stored in RES.bc for this side.
            iStart = wallSolver.RES.bc(nLR)
            ' Surface elevations are taken at the left face x and the right face x + W, ignoring
            ' walls.
            ElSurfL = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.RES.x, SoilPar)
            ElSurfR = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.RES.x + wallSolver.RES.W, SoilPar)
            ' For Sw -1 the start moves only when the right surface is higher, and for the other
            ' case only when it is lower. In both cases it moves to the node at the lower surface
            ' and the end resets to the last node. Example: Sw -1, ElSurfL 5.0, ElSurfR 8.0 gives
            ' iStart = Find_iAtEL(5.0).
            Select Case Sw
                Case -1
                    If ElSurfR > ElSurfL Then
                        iStart = wallSolver.Find_iAtEL(ElSurfL)
                        iEnd = wallSolver.NodeCount()
                    End If
                Case BinaryResources.GetInt(0)
                    If ElSurfR < ElSurfL Then
                        iStart = wallSolver.Find_iAtEL(ElSurfR)
                        iEnd = wallSolver.NodeCount()
                    End If
            End Select
            ' The top-of-range label uses the possibly moved iStart.
            [sTop] = TextDecoder.Decode("", 61599) & Math.Round(wallSolver.RES.EL(iStart), BinaryResources.GetInt(2)) & mgr.Panel
            ' With EQ_MO_TO_ROCK the loop scans the range for the first node whose spring SoilType
            ' on this side equals GetInt(16). Sw -1 checks the active B springs and the other case
            ' checks the passive B springs. iRock stays -1 when no node matches.
            If SoilPar.EQ_MO_TO_ROCK Then
                iRock = -1
                Select Case Sw
                    Case -1
                        For I = iStart To iEnd Step BinaryResources.GetInt(0)
                            If wallSolver.ActiveSpringsB(I).SoilType(nLR) = BinaryResources.GetInt(16) Then
                                iRock = I
                                Exit For
                            End If
                        Next I
                    Case BinaryResources.GetInt(0)
                        For I = iStart To iEnd Step BinaryResources.GetInt(0)
                            If wallSolver.PassiveSpringsB(I).SoilType(nLR) = BinaryResources.GetInt(16) Then
                                iRock = I
                                Exit For
                            End If
                        Next I
                End Select
                ' The range is cut only when rock lies below the start. Rock at iStart itself
                ' leaves iEnd unchanged. Example: iStart 3 and rock at 12 gives iEnd 12, and every
                ' array below is sized from 12.
                If iRock > iStart Then
                    iEnd = iRock
                    ' The rock elevation is noted in s, and in the report only when un is set.
                    s = s & n & TextDecoder.Decode("", 60396) & Math.Round(wallSolver.RES.EL(iRock), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61839)
                    If un Then
                        report.Add_SimpleText(TextDecoder.Decode("", 60396) & Math.Round(wallSolver.RES.EL(iRock), BinaryResources.GetInt(2)))
                    End If
                End If
            End If
            ' Most arrays are sized from iEnd, which bounds all later per-node loops. The two NoKd
            ' arrays are sized from the full node count instead.
            ReDim PaeL(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PaeR(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PAL(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PAR(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim ActivLYesNo(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PaeBasedOnSoilParametersL(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PaeBasedOnSoilParametersR(iEnd + BinaryResources.GetInt(0) - 1)
            ReDim PaeLNoKd(wallSolver.NodeCount() + BinaryResources.GetInt(0) - 1)
            ReDim PaeRNoKd(wallSolver.NodeCount() + BinaryResources.GetInt(0) - 1)
            ' AskAgain starts at the GetInt(1) value that each prompt test compares against.
            AskAgain = BinaryResources.GetInt(1)

            PoissonWEIGHTED = flowSettings.Height * mgr.Gap  'We do not multiply with gammaf as we use this to find horizontal (stabilizing) forces (no excess pore pressure)
            ' GetLeftRightWaterElev fills uwL and uwR through its ByRef arguments for this wall.
            Call SoilPar.GetLeftRightWaterElev(uwL, uwR, wallSolver)

            ' Taking Abs makes the sign of the horizontal acceleration irrelevant. EQaz keeps its
            ' sign, so its direction changes the factor in each increment.
            EQax = Math.Abs(SoilPar.EQ_ax)
            EQaz = SoilPar.EQ_az

            ' The range header with the top and bottom labels is written to s before any per-node
            ' output.
            s = s & TextDecoder.Decode("", 61839) & n & TextDecoder.Decode("", 60014) & [sTop] & TextDecoder.Decode("", 61839)
            s = s & n & TextDecoder.Decode("", 60014) & sText & TextDecoder.Decode("", 61839)
            ' This line reports the accelerations and the angles, with radians converted by the
            ' GetDouble(90)/GetDouble(10) ratio that is also used for the friction angles.
            s = s & n & TextDecoder.Decode("", 60944) & Math.Round(EQax, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60937) & Math.Round(EQaz, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60386) & Math.Round(ThetaL * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59552) & Math.Round(eq_Tw * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) & TextDecoder.Decode("", 60663)
            '
            ThetaL = BinaryResources.GetDouble(12)
            ' Max_Soil is reset here, before the node loop starts.
            Max_Soil = -1
            '
            If Sw <= BinaryResources.GetInt(1) Then
                AlphaL = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.XCoordinate(), SoilPar)
                ' The node loop runs from GetInt(1) to iEnd. Each node is handled twice: first
                ' with the A springs into the L arrays, then with the B springs into the R arrays.
                For I = BinaryResources.GetInt(1) To iEnd Step BinaryResources.GetInt(0)
                    ' Nodes whose at-rest value is below the GetDouble(8) threshold skip all
                    ' coefficients and get zero increments in the Else branch.
                    If wallSolver.AtRestV(I, nLR) >= BinaryResources.GetDouble(8) Then
                        ' FSw is the node's at-rest value, and s2 starts with the default label.
                        FSw = wallSolver.AtRestV(I, nLR)
                        s2 = TextDecoder.Decode("", 62692)
                        'Selecting based on the external eq to use calculation of Kd or not....
                        Select Case eq_m
                            ' With eq_m -1 the flag comes from the EC8 perviousness test on the
                            ' spring's Kx. +1 and 0 force it, and any other eq_m leaves the ReDim
                            ' default of False.
                            Case -1
                                ActivLYesNo(I) = SoilIsDynamicallyPerviousEC8(wallSolver.ActiveSpringsA(I).Kx(nLR), mgr)
                            Case +1
                                ActivLYesNo(I) = BinaryResources.GetInt(0)
                            Case 0
                                ActivLYesNo(I) = BinaryResources.GetInt(1)
                        End Select
                        ' When the flag is set, s2 switches to the other label; FSw gets the same
                        ' at-rest value again.
                        If ActivLYesNo(I) Then
                            FSw = wallSolver.AtRestV(I, nLR)
                            s2 = TextDecoder.Decode("", 58657)
                        End If
                        '
                        DeltaL_Soil = wallSolver.ActiveSpringsA(I).e(nLR)
                        ' Wall friction defaults to GetDouble(8) and is replaced with a value
                        ' derived from the soil angle only when UseWallFRA is set.
                        DeltaL_Wall = BinaryResources.GetDouble(8)
                        If SoilPar.UseWallFRA Then
                            DeltaL_Wall = SoilPar.Return_ActiveWallFrictionDeltaRAD(DeltaL_Soil)
                        End If

                        '
                        PaeL(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.ActiveSpringsA(I).v(nLR), wallSolver.ActiveSpringsA(I).f(nLR), wallSolver.ActiveSpringsA(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(1), report)
                        ' The static Coulomb coefficient uses the same angles as the dynamic one,
                        ' so their difference isolates the seismic part.
                        PAL(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                        '
                        If ok = CBool(BinaryResources.GetInt(1)) And AskAgain = CBool(BinaryResources.GetInt(1)) Then
                            ' The prompt appears only while AskAgain still holds its start value
                            ' and ok equals GetInt(1). Its message names the side nLR and the
                            ' spring set.
                            sText = TextDecoder.Decode("", 63249) & nLR
                            sText &= TextDecoder.Decode("", 57762)
                            ' An answer equal to GetInt(18) jumps straight to PassToWall. At that
                            ' point the accumulator arrays are still all zero, so the wall
                            ' receives zero values.
                            If CInt(MsgBox(sText, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 58994))) = BinaryResources.GetInt(18) Then
                                GoTo PassToWall
                            End If
                            ' Any other answer reassigns AskAgain from GetInt(0) and processing
                            ' continues.
                            AskAgain = BinaryResources.GetInt(0)
                        End If
                        ' Because FSw equals AtRestV here, this is AtRestV × (PaeL × (GetDouble(9)
                        ' − EQaz) − PAL). Example: AtRestV 50, PaeL 0.40, PAL 0.30 and the
                        ' bracketed factor at 0.9 give 50 × (0.36 − 0.30) = 3.0.
                        PaeLNoKd(I) = FSw * PaeL(I) * (BinaryResources.GetDouble(9) - EQaz) - wallSolver.AtRestV(I, nLR) * PAL(I)
                        If (wallSolver.ActiveSpringsA(I).SoilIndex(nLR) = Max_Soil) = CBool(BinaryResources.GetInt(1)) Or I = iEnd Then
                            Max_Soil = wallSolver.ActiveSpringsA(I).SoilIndex(nLR)
                            ' FullSoils is indexed by the spring's SoilIndex, so that index must
                            ' lie within the list.
                            s = s & n & TextDecoder.Decode("", 57810) & Max_Soil & TextDecoder.Decode("", 63690) & FullSoils(Max_Soil).Name & TextDecoder.Decode("", 60759) & wallSolver.RES.EL(I) & mgr.Panel & TextDecoder.Decode("", 61839)
                            ' The next line of text states whether the node was treated as
                            ' dynamically pervious, according to the flag.
                            If ActivLYesNo(I) Then
                                s = s & n & TextDecoder.Decode("", 58780)
                            Else
                                s = s & n & TextDecoder.Decode("", 61179)
                            End If
                            'Line 3 for Mononobe-Kramer
                            s = s & n & TextDecoder.Decode("", 62161) & Math.Round(DeltaL_Soil * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63589) & Math.Round(DeltaL_Wall * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60063) & Math.Round(wallSolver.ActiveSpringsA(I).f(nLR), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60032) & Math.Round(wallSolver.ActiveSpringsA(I).g(nLR), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61839)
                            ' Both coefficients are written rounded to GetInt(2) places.
                            s = s & n & TextDecoder.Decode("", 63663) & Math.Round(PaeL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62831) & Math.Round(PAL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61839)
                            If AskAgain Then s = s & n & TextDecoder.Decode("", 60107)

                            ' When un is set, both functions run again with report so that their
                            ' working appears in the report. These two calls differ from the first
                            ' pair only in the fifteenth argument and the added report, and their
                            ' results are not stored.
                            If un Then
                                report.Add_SimpleText(TextDecoder.Decode("", 61910) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59197) & FullSoils(wallSolver.ActiveSpringsA(I).SoilIndex(nLR)).Name)

                                Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.ActiveSpringsA(I).v(nLR), wallSolver.ActiveSpringsA(I).f(nLR), wallSolver.ActiveSpringsA(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(0), report)

                                EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0), report)

                                '
                                Dim strArgument(BinaryResources.GetInt(16) - 1) As String

                                ' Only some slots of the GetInt(16)-sized argument array are
                                ' filled; the rest stay Nothing when passed to
                                ' Add_GenericEquations. The equation's result is the rounded
                                ' increment PaeLNoKd(I), with unit mgr.Grade.
                                strArgument(BinaryResources.GetInt(1)) = report.Return_OneParameter(GeometryHelpers.ConfigTextFour, s2, "")
                                strArgument(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60742), "")
                                strArgument(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 59435), TextDecoder.Decode("", 63552), "")
                                strArgument(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 61139) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58657), "")
                                strArgument(BinaryResources.GetInt(15)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60910), "")
                                report.Add_GenericEquations(TextDecoder.Decode("", 57807), TextDecoder.Decode("", 62242) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59526), strArgument, CStr(Math.Round(PaeLNoKd(I), BinaryResources.GetInt(2))), mgr.Grade & TextDecoder.Decode("", 60988))

                                ' While AskAgain keeps its start value, an extra note follows the
                                ' equation.
                                If AskAgain Then
                                    report.Add_SimpleText(TextDecoder.Decode("", 59900))
                                End If
                            End If
                        End If

                        ' The second pass on the same node uses the B springs and fills PaeR, PAR
                        ' and PaeRNoKd. FSw and s2 are reset first, because the A pass may have
                        ' changed s2.
                        FSw = wallSolver.AtRestV(I, nLR)
                        s2 = TextDecoder.Decode("", 62692)
                        'Selecting based on the external eq to use calculation of Kd or not....
                        Select Case eq_m
                            Case -1
                                ' The perviousness test here uses the B spring's Kx, so the two
                                ' springs can get different flags.
                                ActivLYesNo(I) = SoilIsDynamicallyPerviousEC8(wallSolver.ActiveSpringsB(I).Kx(nLR), mgr)
                            Case +1
                                ActivLYesNo(I) = BinaryResources.GetInt(0)
                            Case 0
                                ActivLYesNo(I) = BinaryResources.GetInt(1)
                        End Select
                        If ActivLYesNo(I) Then
                            FSw = wallSolver.AtRestV(I, nLR)
                            s2 = TextDecoder.Decode("", 58657)
                        End If
                        '
                        DeltaL_Soil = wallSolver.ActiveSpringsB(I).e(nLR)
                        ' The wall friction is set again from this spring's own soil angle.
                        DeltaL_Wall = BinaryResources.GetDouble(8)
                        If SoilPar.UseWallFRA Then
                            DeltaL_Wall = SoilPar.Return_ActiveWallFrictionDeltaRAD(DeltaL_Soil)
                        End If
                        '
                        PaeR(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.ActiveSpringsB(I).v(nLR), wallSolver.ActiveSpringsB(I).f(nLR), wallSolver.ActiveSpringsB(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(1), report)
                        ' PaeR and PAR come from the B spring's v, f, g and e values.
                        PAR(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                        '
                        If ok = CBool(BinaryResources.GetInt(1)) And AskAgain = CBool(BinaryResources.GetInt(1)) Then
                            ' The prompt for the B set uses a different message suffix, and the
                            ' same GetInt(18) answer jumps to PassToWall.
                            sText = TextDecoder.Decode("", 63249) & nLR
                            sText &= TextDecoder.Decode("", 57597)
                            If CInt(MsgBox(sText, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 58994))) = BinaryResources.GetInt(18) Then
                                GoTo PassToWall
                            End If
                            AskAgain = BinaryResources.GetInt(0)
                        End If
                        ' Same formula as the A pass, applied to the R coefficients.
                        PaeRNoKd(I) = FSw * PaeR(I) * (BinaryResources.GetDouble(9) - EQaz) - wallSolver.AtRestV(I, nLR) * PAR(I)
                        ' Unlike the A pass, this test uses <> against the shared Max_Soil. Its
                        ' output goes only to the report, not to s.
                        If Max_Soil <> wallSolver.ActiveSpringsB(I).SoilIndex(nLR) Then
                            Max_Soil = wallSolver.ActiveSpringsB(I).SoilIndex(nLR)
                            If un Then
                                report.Add_SimpleText(TextDecoder.Decode("", 61910) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59197) & FullSoils(wallSolver.ActiveSpringsB(I).SoilIndex(nLR)).Name)

                                ' These report-producing calls overwrite PaeR(I) and PAR(I) after
                                ' PaeRNoKd(I) has already been computed, so the stored increment
                                ' stays as it was.
                                PaeR(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.ActiveSpringsB(I).v(nLR), wallSolver.ActiveSpringsB(I).f(nLR), wallSolver.ActiveSpringsB(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(0), report)
                                PAR(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0), report)

                                '
                                Dim strArgument(BinaryResources.GetInt(16) - 1) As String

                                ' The argument slots follow the same layout as in the A pass, and
                                ' the result shown is PaeRNoKd(I).
                                strArgument(BinaryResources.GetInt(1)) = report.Return_OneParameter(GeometryHelpers.ConfigTextFour, s2, "")
                                strArgument(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60742), "")
                                strArgument(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 59435), TextDecoder.Decode("", 63552), "")
                                strArgument(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 61139) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58657), "")
                                strArgument(BinaryResources.GetInt(15)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60910), "")
                                report.Add_GenericEquations(TextDecoder.Decode("", 57807), TextDecoder.Decode("", 62242) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59526), strArgument, CStr(Math.Round(PaeRNoKd(I), BinaryResources.GetInt(2))), mgr.Grade & TextDecoder.Decode("", 60988))

                                ' The same conditional note is added to the report for the B set.
                                If AskAgain Then
                                    report.Add_SimpleText(TextDecoder.Decode("", 59900))
                                End If
                            End If
                        End If
                    Else
                        ' Nodes below the threshold get the GetDouble(8) value as both increments,
                        ' so they add nothing beyond that floor to FullH.
                        PaeLNoKd(I) = BinaryResources.GetDouble(8)
                        PaeRNoKd(I) = BinaryResources.GetDouble(8)
                    End If
                Next I
            Else
                ' In this branch ResultsRa replaces AtRestV, and the passive springs A and B
                ' replace the active ones; the steps are otherwise the same.
                AlphaR = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.XCoordinate() + wallSolver.RES.W, SoilPar)
                For I = BinaryResources.GetInt(1) To iEnd Step BinaryResources.GetInt(0)
                    ' The ResultsRa value is the gate for whether the node is processed, and it is
                    ' also the multiplier FSw.
                    If wallSolver.ResultsRa(I, nLR) >= BinaryResources.GetDouble(8) Then
                        FSw = wallSolver.ResultsRa(I, nLR)
                        s2 = TextDecoder.Decode("", 62692)
                        'Selecting based on the external eq to use calculation of Kd or not....
                        Select Case eq_m
                            Case -1
                                ' Perviousness is tested on the passive A spring's Kx.
                                ActivLYesNo(I) = SoilIsDynamicallyPerviousEC8(wallSolver.PassiveSpringsA(I).Kx(nLR), mgr)
                            Case +1
                                ActivLYesNo(I) = BinaryResources.GetInt(0)
                            Case 0
                                ActivLYesNo(I) = BinaryResources.GetInt(1)
                        End Select
                        If ActivLYesNo(I) Then
                            FSw = wallSolver.ResultsRa(I, nLR)
                            s2 = TextDecoder.Decode("", 58657)
                        End If

                        '
                        DeltaL_Soil = wallSolver.PassiveSpringsA(I).e(nLR)
                        ' Even for the passive springs the wall friction comes from
                        ' Return_ActiveWallFrictionDeltaRAD.
                        DeltaL_Wall = BinaryResources.GetDouble(8)
                        If SoilPar.UseWallFRA Then
                            DeltaL_Wall = SoilPar.Return_ActiveWallFrictionDeltaRAD(DeltaL_Soil)
                        End If
                        '
                        PaeL(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.PassiveSpringsA(I).v(nLR), wallSolver.PassiveSpringsA(I).f(nLR), wallSolver.PassiveSpringsA(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(1), report)
                        ' Static coefficient for the passive A spring.
                        PAL(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0))

                        '
                        If ok = CBool(BinaryResources.GetInt(1)) And AskAgain = CBool(BinaryResources.GetInt(1)) Then
                            ' The same one-time prompt applies, with the A-set suffix.
                            sText = TextDecoder.Decode("", 63249) & nLR
                            sText &= TextDecoder.Decode("", 57762)
                            If CInt(MsgBox(sText, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 58994))) = BinaryResources.GetInt(18) Then
                                GoTo PassToWall
                            End If
                            AskAgain = BinaryResources.GetInt(0)
                        End If
                        ' With FSw equal to ResultsRa, this is ResultsRa × (PaeL × (GetDouble(9) −
                        ' EQaz) − PAL).
                        PaeLNoKd(I) = FSw * PaeL(I) * (BinaryResources.GetDouble(9) - EQaz) - wallSolver.ResultsRa(I, nLR) * PAL(I)

                        ' Here the soil block is written whenever the index differs from Max_Soil.
                        If wallSolver.PassiveSpringsA(I).SoilIndex(nLR) <> Max_Soil Then
                            Max_Soil = wallSolver.PassiveSpringsA(I).SoilIndex(nLR)

                            ' The block opens with a different leading text from the one in the
                            ' AtRestV branch.
                            s = s & n & TextDecoder.Decode("", 58532) & Max_Soil & TextDecoder.Decode("", 63690) & FullSoils(Max_Soil).Name & TextDecoder.Decode("", 60759) & wallSolver.RES.EL(I) & mgr.Panel & TextDecoder.Decode("", 61839)
                            If ActivLYesNo(I) Then
                                s = s & n & TextDecoder.Decode("", 58780)
                            Else
                                s = s & n & TextDecoder.Decode("", 61179)
                            End If
                            'Line 3 for Mononobe-Kramer
                            s = s & n & TextDecoder.Decode("", 62161) & Math.Round(DeltaL_Soil * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 63589) & Math.Round(DeltaL_Wall * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61766) & Math.Round(wallSolver.PassiveSpringsA(I).f(nLR), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60032) & Math.Round(wallSolver.PassiveSpringsA(I).g(nLR), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61839)
                            ' PaeL and PAL are written from the first calculation, before the
                            ' report recalculation below.
                            s = s & n & TextDecoder.Decode("", 63663) & Math.Round(PaeL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62831) & Math.Round(PAL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61839)
                            If AskAgain Then s = s & n & TextDecoder.Decode("", 60107)

                            If un Then

                                report.Add_SimpleText(TextDecoder.Decode("", 61910) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59197) & FullSoils(wallSolver.PassiveSpringsA(I).SoilIndex(nLR)).Name)

                                ' Only the fifteenth argument and the report distinguish this call
                                ' from the one that set PaeL(I).
                                PaeL(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.PassiveSpringsA(I).v(nLR), wallSolver.PassiveSpringsA(I).f(nLR), wallSolver.PassiveSpringsA(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(0), report)

                                '
                                PAL(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0), report)

                                '
                                Dim strArgument(BinaryResources.GetInt(16) - 1) As String

                                ' The argument layout matches the other blocks, and the result
                                ' shown is the rounded PaeLNoKd(I).
                                strArgument(BinaryResources.GetInt(1)) = report.Return_OneParameter(GeometryHelpers.ConfigTextFour, s2, "")
                                strArgument(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60742), "")
                                strArgument(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 59435), TextDecoder.Decode("", 63552), "")
                                strArgument(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 61139) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58657), "")
                                strArgument(BinaryResources.GetInt(15)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60910), "")
                                report.Add_GenericEquations(TextDecoder.Decode("", 57807), TextDecoder.Decode("", 62242) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59526), strArgument, CStr(Math.Round(PaeLNoKd(I), BinaryResources.GetInt(2))), mgr.Grade & TextDecoder.Decode("", 60988))


                                ' The note appears only while AskAgain keeps its start value.
                                If AskAgain Then
                                    report.Add_SimpleText(TextDecoder.Decode("", 59900))
                                End If
                            End If
                        End If

                        ' This is the passive B-spring pass for the same node, filling the R
                        ' arrays.
                        FSw = wallSolver.ResultsRa(I, nLR)
                        s2 = TextDecoder.Decode("", 62692)
                        'Selecting based on the external eq to use calculation of Kd or not....
                        Select Case eq_m
                            Case -1
                                ' The flag is recomputed from the passive B spring's Kx.
                                ActivLYesNo(I) = SoilIsDynamicallyPerviousEC8(wallSolver.PassiveSpringsB(I).Kx(nLR), mgr)
                            Case +1
                                ActivLYesNo(I) = BinaryResources.GetInt(0)
                            Case 0
                                ActivLYesNo(I) = BinaryResources.GetInt(1)
                        End Select
                        If ActivLYesNo(I) Then
                            FSw = wallSolver.ResultsRa(I, nLR)
                            s2 = TextDecoder.Decode("", 58657)
                        End If

                        '
                        DeltaL_Soil = wallSolver.PassiveSpringsB(I).e(nLR)
                        ' Wall friction is taken again from this spring's soil angle when
                        ' UseWallFRA is set.
                        DeltaL_Wall = BinaryResources.GetDouble(8)
                        If SoilPar.UseWallFRA Then
                            DeltaL_Wall = SoilPar.Return_ActiveWallFrictionDeltaRAD(DeltaL_Soil)
                        End If
                        '
                        PaeR(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.PassiveSpringsB(I).v(nLR), wallSolver.PassiveSpringsB(I).f(nLR), wallSolver.PassiveSpringsB(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(1), report)
                        ' Static coefficient for the passive B spring.
                        PAR(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0))

                        '
                        If ok = CBool(BinaryResources.GetInt(1)) And AskAgain = CBool(BinaryResources.GetInt(1)) Then
                            ' The B-set prompt runs here, under the same one-time rule.
                            sText = TextDecoder.Decode("", 63249) & nLR
                            sText &= TextDecoder.Decode("", 57597)
                            If CInt(MsgBox(sText, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 58994))) = BinaryResources.GetInt(18) Then
                                GoTo PassToWall
                            End If
                            AskAgain = BinaryResources.GetInt(0)
                        End If
                        ' The R increment is formed the same way, with ResultsRa as both
                        ' multiplier and static weight.
                        PaeRNoKd(I) = FSw * PaeR(I) * (BinaryResources.GetDouble(9) - EQaz) - wallSolver.ResultsRa(I, nLR) * PAR(I)

                        ' A soil change on the B set writes only to the report.
                        If Max_Soil <> wallSolver.PassiveSpringsB(I).SoilIndex(nLR) Then
                            Max_Soil = wallSolver.PassiveSpringsB(I).SoilIndex(nLR)
                            If un Then
                                report.Add_SimpleText(TextDecoder.Decode("", 61910) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59197) & FullSoils(wallSolver.PassiveSpringsB(I).SoilIndex(nLR)).Name)

                                ' As in the other blocks, these calls overwrite PaeR and PAR after
                                ' the increment has been stored.
                                PaeR(I) = Mononobe_Kae_KramerEquation(EQax, EQaz, ActivLYesNo(I), wallSolver.PassiveSpringsB(I).v(nLR), wallSolver.PassiveSpringsB(I).f(nLR), wallSolver.PassiveSpringsB(I).g(nLR), PoissonWEIGHTED, ThetaL, DeltaL_Soil, DeltaL_Wall, eq_Tw, BinaryResources.GetInt(0), BinaryResources.GetInt(0), ok, BinaryResources.GetInt(0), report)
                                PAR(I) = EarthPressure.Coulomb_Ka(DeltaL_Soil, ThetaL, eq_Tw, DeltaL_Wall, BinaryResources.GetInt(0), BinaryResources.GetInt(0), report)

                                '
                                Dim strArgument(BinaryResources.GetInt(16) - 1) As String

                                ' Equation arguments for the report; the result is PaeRNoKd(I).
                                strArgument(BinaryResources.GetInt(1)) = report.Return_OneParameter(GeometryHelpers.ConfigTextFour, s2, "")
                                strArgument(BinaryResources.GetInt(0)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60742), "")
                                strArgument(BinaryResources.GetInt(3)) = report.Return_OneParameter(TextDecoder.Decode("", 59435), TextDecoder.Decode("", 63552), "")
                                strArgument(BinaryResources.GetInt(2)) = report.Return_OneParameter(TextDecoder.Decode("", 61139) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58657), "")
                                strArgument(BinaryResources.GetInt(15)) = report.Return_OneParameter(TextDecoder.Decode("", 57950), TextDecoder.Decode("", 60910), "")
                                report.Add_GenericEquations(TextDecoder.Decode("", 57807), TextDecoder.Decode("", 62242) & Math.Round(wallSolver.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59526), strArgument, CStr(Math.Round(PaeRNoKd(I), BinaryResources.GetInt(2))), mgr.Grade & TextDecoder.Decode("", 60988))

                                ' Conditional note, the same as in the other blocks.
                                If AskAgain Then
                                    report.Add_SimpleText(TextDecoder.Decode("", 59900))
                                End If
                            End If
                        End If
                    Else
                        ' Skipped nodes carry the floor value, as in the other branch.
                        PaeLNoKd(I) = BinaryResources.GetDouble(8)
                        PaeRNoKd(I) = BinaryResources.GetDouble(8)
                    End If
                Next I

            End If

            '
            For I = BinaryResources.GetInt(1) To iEnd - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                ' The strip height is the elevation drop to the next node. Example: elevations
                ' 10.0 and 9.5 give 0.5.
                dForce = wallSolver.RES.EL(I) - wallSolver.RES.EL(I + BinaryResources.GetInt(0))

                ' The left increment at the next node is paired with the right increment at this
                ' node. Their sum is clamped at the GetDouble(8) floor, multiplied by the strip
                ' height and divided by GetDouble(11), so a negative sum adds no less than the
                ' floor.
                h_eq_w = (dForce * (Math.Max(PaeLNoKd(I + BinaryResources.GetInt(0)) + PaeRNoKd(I), BinaryResources.GetDouble(8))) / BinaryResources.GetDouble(11))
                ' FullH collects every strip over the range and feeds both the text and
                ' EQ_DistributeTrapezoid.
                FullH += h_eq_w

            Next I

            '
            s = s & n & TextDecoder.Decode("", 59823) & Math.Round(FullH, BinaryResources.GetInt(2)) & mgr.Pigment & TextDecoder.Decode("", 61839)
            'Equations
            If un Then
                ' The report gets FullH rounded to mgr.Style places, then PAv.
                report.Add_SimpleEqual(TextDecoder.Decode("", 62389), TextDecoder.Decode("", 57683), CStr(Math.Round(FullH, mgr.Style)), mgr.Material & TextDecoder.Decode("", 57758) & mgr.Panel & TextDecoder.Decode("", 60261))
                report.Add_SimpleEqual(TextDecoder.Decode("", 61873), "", CStr(Math.Round(PAv, BinaryResources.GetInt(2))), mgr.Panel)
            End If
            ' EQ_DistributeTrapezoid receives the range, FullH, both increment arrays, s and
            ' report, and it runs before the clamped accumulation below.
            Call EQ_DistributeTrapezoid(SoilPar, wallSolver, iStart, PAv, FullH, iEnd, NdAll, s, n, PaeLNoKd, PaeRNoKd, mgr, un, report)
            ' The same Height × Gap product is recomputed here.
            PoissonWEIGHTED = flowSettings.Height * mgr.Gap
            '
            If Sw <= BinaryResources.GetInt(1) Then
                ' The top surface elevations are found again, once the distribution step has run.
                iSurf = SoilPar.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ElTopL = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.XCoordinate(), SoilPar)
                wallSolver.Find_iAtEL(ElTopL)
                ElTopR = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.XCoordinate() + wallSolver.RES.W, SoilPar)
            ElseIf Sw = BinaryResources.GetInt(0) Then
                iSurf = BinaryResources.GetInt(1)
                ElTopL = SurfaceCalculations.Y_SurfaceNoWalls(wallSolver.XCoordinate(), SoilPar)
                wallSolver.Find_iAtEL(ElTopL)
                ' In the Sw GetInt(0) case, ElTopR is the Y of the LeftSurface point at the upper
                ' bound stored in iSurf.
                iSurf = SoilPar.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ElTopR = SoilPar.LeftSurface(iSurf).Y
            End If
            ' NdAll is refreshed to the current node count.
            NdAll = wallSolver.NodeCount()
            ' Because the accumulators are still zero from ReDim, each entry becomes the increment
            ' raised to the GetDouble(8) floor. Example: an increment of 3.0 stays 3.0 when the
            ' floor is lower.
            For I = BinaryResources.GetInt(1) To iEnd Step BinaryResources.GetInt(0)
                PaeBasedOnSoilParametersL(I) = Math.Max(PaeLNoKd(I) + PaeBasedOnSoilParametersL(I), BinaryResources.GetDouble(8))
                PaeBasedOnSoilParametersR(I) = Math.Max(PaeRNoKd(I) + PaeBasedOnSoilParametersR(I), BinaryResources.GetDouble(8))
            Next I
' This label is reached both by falling through and by a GoTo from any of the four prompts.
PassToWall:
            ' The clamped left and right arrays, bounded by iEnd, are applied to the wall for side
            ' nLR according to Sw.
            Call EQ_PassToWall(wallSolver, nLR, Sw, PaeBasedOnSoilParametersL, PaeBasedOnSoilParametersR, SoilPar, iEnd)
        End Sub
    End Class

End Module
