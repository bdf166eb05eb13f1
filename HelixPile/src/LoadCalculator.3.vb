' Module routines that manage arrays of PointLoad and Vehicle and turn point loads into wall
' pressures and drawings. The add routines grow an array by one slot and clone the previous entry
' into it, while the delete routines shift later entries down by copying before shrinking the
' array. The CALC_PointLoad routines evaluate a SoilSpringSetup.MseCalculator stress formula at
' each target point and accumulate the result into a caller-supplied array. PointLoad_PlaceToWall
' builds those target points from a WallSolver's elevations, runs a calculator and adds the signed
' result into the solver's SurchargeK and SurchargeL columns for one stage. The drawing and
' detection routines first filter loads by view bounds or cursor position.
Imports System.Drawing.Drawing2D

Partial Module LoadCalculator


#Region "General Procedures Point Loads"


    ''' <summary>
    ''' Appends one load, treating a Nothing array as upper bound -1. The new entry is constructed
    ''' with stage arrays up to iStage. When a previous entry exists, CopyTo replaces all the new
    ''' entry's fields and arrays with that entry's values, so it starts as a duplicate of the last
    ''' load with only its name changed; the third load, for example, becomes P_2. Errors are
    ''' swallowed, so the array can already have grown when a later step fails.
    ''' </summary>
    Public Sub PointLoad_Add(ByRef Psld() As PointLoad,
                             ByRef iStage As Integer,
                             ByRef DL_Stages() As Double,
                             ByRef dl As Double,
                             ByRef RX1 As Double)
        Dim n As Integer
        Try
            n = Psld.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        Try
            n = n + 1
            ReDim Preserve Psld(n)
            Dim nDL_Stages As Integer = DL_Stages.GetUpperBound(0)
            If n = 0 Then
                Psld(n) = New PointLoad(iStage, "P_" & n)
            Else
                Psld(n) = New PointLoad(iStage, "P_" & n)
                Psld(n - 1).CopyTo(Psld(n))
                Psld(n).Name = "P_" & n
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes entry iPSLD. A one-entry array becomes Nothing, and deleting the last entry just
    ''' trims the array. Otherwise each later entry is copied onto its predecessor with CopyTo
    ''' before the last slot is dropped. Deleting index 1 of {A, B, C} therefore leaves A, plus B's
    ''' object holding C's data, which matters to any code that kept a reference to B.
    ''' </summary>
    Public Sub PointLoad_Delete(ByRef Psld() As PointLoad,
                                ByRef iPSLD As Integer)
        Dim i, n As Integer
        Try
            n = Psld.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        Try
            If n = 0 Then
                Psld = Nothing
            ElseIf n > 0 Then
                If n = iPSLD Then
                    ReDim Preserve Psld(n - 1)
                Else
                    For i = iPSLD + 1 To n
                        Psld(i).CopyTo(Psld(i - 1))
                    Next i
                    ReDim Preserve Psld(n - 1)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds this load's contribution, computed by Point_Load_Boussinesq_Sx_3D, into auxBase at each
    ''' target point (Xo, y_o, Zo, with angle Alpha), scaled by UnitMagnitude. Nothing is added when
    ''' the load is inactive at the clamped stage. A point whose evaluation throws contributes 0
    ''' without stopping the loop.
    ''' </summary>
    Public Sub CALC_PointLoadQx(ByRef Iter_Windex As Integer,
                                ByRef auxBase() As Double,
                                ByRef Xo() As Double,
                                ByRef y_o() As Double,
                                ByRef Zo() As Double,
                                ByRef Alpha() As Double,
                                ByRef p As PointLoad,
                                ByRef UnitMagnitude As Double,
                                ByRef UnitCordinates As Double)
        Dim i As Integer

        ' Xo sets the point count, so y_o, Zo, Alpha and auxBase need at least as many entries.
        ' auxBase is added to, not overwritten, so it must start at zero or deliberately hold
        ' earlier sums.
        Dim nDSUB As Integer = Xo.GetUpperBound(0)
        ' Clamping makes stages beyond the load's arrays reuse its last stored flag, depth and
        ' magnitude.
        Dim ia As Integer = Math.Min(Iter_Windex, p.IsActive.GetUpperBound(0))
        Dim q As Double
        If p.IsActive(ia) = True Then
            Dim PLOADFACTOR As Double = p.LoadValues(ia)
            Dim x As Double = p.XCoord
            Dim y As Double = p.YCoord
            For i = 0 To nDSUB
                Try
                    q = 0
                    q = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sx_3D(PLOADFACTOR, x, y, p.Depths(ia),
                                                                                 Xo(i), y_o(i), Zo(i),
                                                                                 Alpha(i), UnitCordinates)
                Catch ex As Exception
                    q = 0
                End Try
                auxBase(i) += q * UnitMagnitude
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same accumulation as CALC_PointLoadQx, but evaluated with Point_Load_Sx_3D_AREMA, which
    ''' receives deltaX as an extra argument.
    ''' </summary>
    Public Sub CALC_PointLoadQx_AREMA(ByRef Iter_Windex As Integer,
                                      ByRef auxBase() As Double,
                                      ByRef Xo() As Double,
                                      ByRef y_o() As Double,
                                      ByRef Zo() As Double,
                                      ByRef Alpha() As Double,
                                      ByRef p As PointLoad,
                                      ByRef UnitMagnitude As Double,
                                      ByRef UnitCordinates As Double,
                                      ByRef deltaX As Double)
        Dim i As Integer

        Dim nDSUB As Integer = Xo.GetUpperBound(0)
        Dim ia As Integer = Math.Min(Iter_Windex, p.IsActive.GetUpperBound(0))
        Dim q As Double
        If p.IsActive(ia) = True Then
            Dim PLOADFACTOR As Double = p.LoadValues(ia)
            Dim x As Double = p.XCoord
            Dim y As Double = p.YCoord
            For i = 0 To nDSUB
                x = p.XCoord
                y = p.YCoord
                p.GetTransformedCoordinates(Xo(i), y_o(i), UnitCordinates * 180 / Math.PI)
                Try
                    q = 0
                    q = SoilSpringSetup.MseCalculator.Point_Load_Sx_3D_AREMA(PLOADFACTOR, x, y, p.Depths(ia),
                                                                            Xo(i), y_o(i), Zo(i), deltaX, UnitCordinates)
                Catch ex As Exception
                    q = 0
                End Try
                auxBase(i) += q * UnitMagnitude
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same accumulation pattern using Point_Load_Boussinesq_Sz_3D, whose last argument is fixed at
    ''' 0 here rather than taken from the caller.
    ''' </summary>
    Public Sub CALC_PointLoadQz(ByRef Iter_Windex As Integer,
                                ByRef auxBase() As Double,
                                ByRef Xo() As Double,
                                ByRef y_o() As Double,
                                ByRef Zo() As Double,
                                ByRef Alpha() As Double,
                                ByRef p As PointLoad,
                                ByRef UnitMagnitude As Double)
        Dim i As Integer

        Dim nDSUB As Integer = Xo.GetUpperBound(0)
        Dim ia As Integer = Math.Min(Iter_Windex, p.IsActive.GetUpperBound(0))
        Dim q As Double
        If p.IsActive(ia) = True Then
            Dim PLOADFACTOR As Double = p.LoadValues(ia)
            Dim x As Double = p.XCoord
            Dim y As Double = p.YCoord
            For i = 0 To nDSUB
                Try
                    q = 0
                    q = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sz_3D(PLOADFACTOR, x, y, p.Depths(ia),
                                                                                 Xo(i), y_o(i), Zo(i),
                                                                                 Alpha(i), 0)
                Catch ex As Exception
                    q = 0
                End Try
                auxBase(i) += q * UnitMagnitude
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Grid form of CALC_PointLoadQz: the first dimension of Xo gives the rows and the second the
    ''' columns. Every two-dimensional array passed in must cover that same index range.
    ''' </summary>
    Public Sub CALC_PointLoadQzArray(ByRef Iter_Windex As Integer,
                                     ByRef auxBase(,) As Double,
                                     ByRef Xo(,) As Double,
                                     ByRef y_o(,) As Double,
                                     ByRef Zo(,) As Double,
                                     ByRef Alpha(,) As Double,
                                     ByRef p As PointLoad,
                                     ByRef UnitMagnitude As Double)
        Dim i As Integer
        Dim nDSUB As Integer = Xo.GetUpperBound(0)
        Dim j As Integer
        Dim nCols As Integer = Xo.GetUpperBound(1)
        Dim ia As Integer = Math.Min(Iter_Windex, p.IsActive.GetUpperBound(0))
        Dim q As Double
        If p.IsActive(ia) = True Then
            Dim PLOADFACTOR As Double = p.LoadValues(ia)
            Dim x As Double = p.XCoord
            Dim y As Double = p.YCoord
            For i = 0 To nDSUB
                For j = 0 To nCols
                    Try
                        q = 0
                        q = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sz_3D(PLOADFACTOR, x, y, p.Depths(ia),
                                                                                     Xo(i, j), y_o(i, j), Zo(i, j),
                                                                                     Alpha(i, j), 0)
                    Catch ex As Exception
                        q = 0
                    End Try
                    auxBase(i, j) += q * UnitMagnitude
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Adds one point load's effect for stage Windex into RES.SurchargeK and RES.SurchargeL. The
    ''' order is: skip inactive loads; transform the position into the wall frame and skip loads
    ''' beyond the wall; pick the first result row at the start elevation; build target points on
    ''' the wall face from that row to the last; run the AREMA calculator when FootingCount is 8,
    ''' otherwise the Boussinesq one; then clip and sign the results before accumulating. Exceptions
    ''' inside the main Try abort the rest silently.
    ''' </summary>
    Public Sub PointLoad_PlaceToWall(ByRef Windex As Integer,
                                     ByRef P As PointLoad,
                                     ByRef SETTS As StageListHelpers.StageSettings,
                                     ByRef RES As WallAnalysis.WallSolver,
                                     ByRef OPERATIONMODE As Integer,
                                     ByRef OPERATIONDIR As Integer,
                                     ByRef PlaneStrain As SoilCodeDefaults.SoilCodeSet,
                                     ByRef IntegrationSteps As Integer,
                                     ByRef OCRinput As SummaryTableBuilder.DesignSection,
                                     ByRef i_WallPressure As Integer,
                                     ByRef Str As String,
                                     ByRef PhaseIndex As Integer,
                                     ByRef BoussinesqWithABC As Boolean,
                                     ByRef Elast As Double,
                                     ByRef Settings As CountryLookup.ProjectModel)

        Dim ia As Integer = Math.Min(Windex, P.IsActive.GetUpperBound(0))
        If Not P.IsActive(ia) Then Exit Sub

        Dim Side As Integer
        Dim Xt(0), Yt(0) As Double
        Xt(0) = P.XCoord
        Yt(0) = P.YCoord
        Dim alpha As Double
        Dim aux_soilsurfaceY, aux_soilsurfaceYi As Double
        Dim FinalX As Double
        Dim i_FromRes As Integer
        Dim q As Double
        Dim Xwall As Double = RES.XCoordinate()
        Dim Ywall As Double = RES.YCoordinate()
        Dim WallAngle As Double = GeometryHelpers.DEG(RES.RES.ntf)
        ' Only the copies in Xt and Yt are transformed, using the wall's position and WallAngle. P
        ' itself keeps its coordinates, and the later side test uses the untransformed P.XCoord.
        GeometryHelpers.TransformCoordinatesXref(Xt, Yt, Xwall, Ywall, WallAngle, False)
        If Xt(0) > RES.XCoordinate() Then Exit Sub

        alpha = OCRinput.AngleFromY * Math.PI / 180
        ' The start elevation is the lower of the ground surface at the wall and the load's stage
        ' depth; surface 100 with depth 95 gives 95.
        aux_soilsurfaceYi = Math.Min(SurfaceCalculations.Y_SurfaceNoWalls(ia, RES.XCoordinate(), SETTS), P.Depths(ia))
        aux_soilsurfaceY = aux_soilsurfaceYi
        q = 1
        ' q, the load factor from FootingLoadFactors scaled by mElasticLoads, is the magnitude
        ' multiplier for the Boussinesq branch; the AREMA branch passes 1 instead.
        q = FootingLoadFactors.LoadFactor_PointLoad(ia, P, PhaseIndex, OCRinput, SETTS, PlaneStrain, IntegrationSteps, Str, i_WallPressure, BoussinesqWithABC, Elast)
        q *= SETTS.mElasticLoads

        If OPERATIONDIR >= 2 Then
            Dim UnitRatio As Double = UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(OPERATIONDIR - 1).L
        End If

        Try
            ' Omega is the active wall height: the wall top, limited by the ground surface at the
            ' wall, minus the wall bottom. Top 20, surface 18 and bottom 5 give 13. Omega reaches
            ' the AREMA calculator as deltaX.
            Dim OmegaTop As Double = SETTS.WallTopActive
            Dim SurfaceAtWall As Double
            ' Loads at or left of RES.RES.x act on the face at RES.RES.x with Side -1; loads to
            ' the right act on the face at RES.RES.x + RES.Width() with Side 1.
            If P.XCoord <= RES.RES.x Then
                i_FromRes = RES.Find_iAtEL(aux_soilsurfaceYi)
                FinalX = RES.RES.x
                Side = -1
                SurfaceAtWall = SurfaceCalculations.Y_SurfaceNoWalls(ia, RES.XCoordinate(), SETTS)
            Else
                i_FromRes = RES.Find_iAtEL(aux_soilsurfaceY)
                FinalX = RES.RES.x + RES.Width()
                Side = 1
                SurfaceAtWall = SurfaceCalculations.Y_SurfaceNoWalls(ia, RES.XCoordinate(), SETTS)
            End If
            ' A start row at or past the last row of SurchargeK leaves nothing to load.
            If i_FromRes >= RES.SurchargeK.GetUpperBound(0) Then Exit Sub
            OmegaTop = Math.Min(SurfaceAtWall, OmegaTop)
            Dim Omega As Double = OmegaTop - SETTS.WallBottomActive

            Dim n As Integer
            Dim aux_k() As Double
            Dim aux_l() As Double
            Dim aux_au() As Double
            Dim aux_av() As Double
            Dim aux_Pz() As Double
            Dim aux_Px() As Double
            Dim aux_yo() As Double
            Dim i As Integer
            Dim j As Integer

            ' n + 1 target points cover rows i_FromRes to the last row; with last row 50 and start
            ' 10, n is 40 and 41 points are built.
            n = RES.SurchargeK.GetUpperBound(0) - i_FromRes
            ReDim aux_k(n)
            ReDim aux_l(n)
            ReDim aux_au(n)
            ReDim aux_av(n)
            ReDim aux_Pz(n)
            ReDim aux_Px(n)
            ReDim aux_yo(n)

            ' Each target point takes the row's elevation as Zo, the chosen face X as Xo and the
            ' solver's y as y_o. The row's PressureAu or PressureAv serves as the angle for the K
            ' and L sums.
            For i = 0 To n
                j = i + i_FromRes
                aux_Pz(i) = RES.RES.EL(j)
                aux_Px(i) = FinalX
                aux_yo(i) = RES.RES.y
                aux_au(i) = RES.PressureAu(j)
                aux_av(i) = RES.PressureAv(j)
            Next i

            Select Case OCRinput.FootingCount
                Case 8
                    CALC_PointLoadQx_AREMA(ia, aux_k, aux_Px, aux_yo, aux_Pz, aux_au, P, 1, alpha, Omega)
                    CALC_PointLoadQx_AREMA(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, 1, alpha, Omega)
                Case Else
                    CALC_PointLoadQx(ia, aux_k, aux_Px, aux_yo, aux_Pz, aux_au, P, q, alpha)
                    CALC_PointLoadQx(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, q, alpha)
            End Select

            ' Negative contributions are dropped, and on the right side the kept values are
            ' negated. They are added to column Windex, the unclamped stage, so calls for several
            ' loads sum up.
            For i = 0 To n
                j = i + i_FromRes
                If Side = -1 Then
                    aux_k(i) = Math.Max(aux_k(i), 0.0)
                    aux_l(i) = Math.Max(aux_l(i), 0.0)
                ElseIf Side = 1 Then
                    aux_k(i) = -Math.Max(aux_k(i), 0.0)
                    aux_l(i) = -Math.Max(aux_l(i), 0.0)
                End If
                RES.SurchargeK(j, Windex) += aux_k(i)
                RES.SurchargeL(j, Windex) += aux_l(i)
            Next i
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws each load in section, skipping any whose plan Y lies outside [C1, C2], whose X is
    ''' outside the view, or whose stage depth is outside [Ymin, Ymax]. An error in one load only
    ''' skips that load, and a Nothing array is caught by the outer Try.
    ''' </summary>
    Public Sub Pointloads_Draw(ByRef g As Graphics,
                               ByRef Psl() As PointLoad,
                               ByRef iStage As Integer,
                               ByVal H As Integer,
                               ByVal V As Integer,
                               ByRef d As GraphDrawing2.GraphSettings,
                               ByRef iUNITs As ProjectInfoHelper.ProjectInfo2,
                               ByVal FACTORz As Double,
                               ByVal C1 As Double,
                               ByVal C2 As Double,
                               ByRef MyFont As Font)
        Try
            Dim i As Integer
            Dim n As Integer = Psl.GetUpperBound(0)
            Dim ia As Integer
            For i = 0 To n
                Try
                    ia = Math.Min(iStage, Psl(i).IsActive.GetUpperBound(0))
                    If Psl(i).YCoord < C1 Or Psl(i).YCoord > C2 Then Continue For
                    If Psl(i).XCoord < d.Xmin Or Psl(i).XCoord > d.Xmax Then Continue For
                    If Psl(i).Depths(ia) > d.Ymax Or Psl(i).Depths(ia) < d.Ymin Then Continue For
                    PointLoad_Draw2D(g, Psl(i), ia, H, V, d, FACTORz, MyFont, iUNITs)

                Catch : End Try
            Next i
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Plots the load at (XCoord, stage depth) as a leader with a label and a marker; the leader's
    ''' length is the rounded load times FACTORz. With Xmin 0, XScale 4 and HBase 50, XCoord 10
    ''' lands at pixel x 90.
    ''' </summary>
    Public Sub PointLoad_Draw2D(ByRef g As Graphics,
                                ByRef P1 As PointLoad,
                                ByRef iStage As Integer,
                                ByVal HBase As Integer,
                                ByVal VBase As Integer,
                                ByRef d As GraphDrawing2.GraphSettings,
                                ByVal FACTORz As Double,
                                ByRef MyFont As Font,
                                ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)

        Dim SL As Double = FACTORz
        Dim LoadSymbolLength As Integer = 8
        Dim Lpen As New System.Drawing.Pen(Color.DimGray)
        Dim LStyle As New System.Drawing.SolidBrush(Color.Red)
        Dim xp, yP As Integer

        Dim espaciouniformeX As Double = d.XScale
        Dim espaciouniformeY As Double = d.YScale
        Dim Pb As Double

        Dim FactorIX As Integer
        Dim FactorIY As Integer
        Dim Xintial, Yinitial As Double
        Dim ia As Integer
        Dim rr As Double
        ia = Math.Min(iStage, P1.IsActive.GetUpperBound(0))

        ' ReverseXAxis measures X from Xmax with the sign flipped. DrawCurve likewise measures Y
        ' from Ymax with a flipped sign; otherwise Y is measured from Ymin.
        If Not d.ReverseXAxis Then
            FactorIX = 1
            Xintial = d.Xmin
        Else
            FactorIX = -1
            Xintial = d.Xmax
        End If

        If Not d.DrawCurve Then
            FactorIY = 1
            Yinitial = d.Ymin
        Else
            FactorIY = -1
            Yinitial = d.Ymax
        End If

        Lpen.Width = 0
        xp = CInt(HBase + (P1.XCoord - Xintial) * FactorIX * espaciouniformeX)
        yP = CInt(VBase + (P1.Depths(ia) - Yinitial) * FactorIY * espaciouniformeY)
        Lpen.Color = Color.Red

        rr = 0

        Dim ms As New GraphDrawing2.SeriesStyle
        ms.MarkerSize = 3
        ' Active loads get a solid pen in the load's colour and a filled red marker; inactive ones
        ' get a dashed grey pen and an unfilled marker.
        If P1.IsActive(ia) Then
            Lpen.Width = 2
            Lpen.Color = P1.MyColor
            Lpen.DashStyle = DashStyle.Solid
            ms.LineColor = Color.Red
            ms.BackColor = Color.White
            ms.UseBackColor = True
            ms.MarkerSize = 4
            ms.LineWidth = 4
        Else
            Lpen.Width = 0
            Lpen.Color = Color.DimGray
            Lpen.DashStyle = DashStyle.Dash
            ms.LineColor = Color.DimGray
            ms.BackColor = Color.White
            ms.UseBackColor = False
            ms.MarkerSize = 4
            ms.LineWidth = 4
        End If

        Pb = Math.Round(P1.LoadValues(ia), 2)
        Dim info As String
        ' The label is the load rounded to two decimals, then the unit text, then a double-quote
        ' character appended by Chr(34).
        info = Pb & " " & i_UNIT.Material & Chr(34)
        Call GraphDrawing2.DrawLeader(g, xp, yP, Pb * SL, 90 - rr, LoadSymbolLength, 0, info, Lpen, MyFont)

        Call GraphDrawing2.DrawMark(g, xp, yP, ms)

    End Sub

    ''' <summary>
    ''' Draws loads in plan, skipping those outside the view's X and Y range. A Nothing array exits
    ''' at once, and any error stops the remaining loads.
    ''' </summary>
    Public Sub Pointloads_DrawPlan(ByRef iStage As Integer,
                                   ByRef Psld() As PointLoad,
                                   ByRef g As Graphics,
                                   ByRef d As GraphDrawing2.GraphSettings,
                                   ByRef GraphCenX As Integer,
                                   ByRef GraphbaseY As Integer,
                                   ByRef FACTORz As Double,
                                   ByRef C1 As Double,
                                   ByRef C2 As Double,
                                   ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)
        If Psld Is Nothing Then Exit Sub
        Try
            Dim i As Integer
            Dim n As Integer = Psld.GetUpperBound(0)
            For i = 0 To n
                If Psld(i).XCoord < d.Xmin Or Psld(i).XCoord > d.Xmax Then Continue For
                If Psld(i).YCoord < d.Ymin Or Psld(i).YCoord > d.Ymax Then Continue For
                Psld(i).Draw_Plan(g, Psld(i), iStage, d, GraphCenX, GraphbaseY, FACTORz, C1, C2, i_UNIT)
            Next i
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first load whose Detect reports a hit, scanning from index 0.
    ''' Returns -1 when none hits, the array is Nothing, or an error interrupts the scan.
    ''' </summary>
    Public Function DetectPointLoads(ByRef Windex As Integer,
                                     ByRef P() As PointLoad,
                                     ByRef x0 As Double,
                                     ByRef y0 As Double,
                                     ByRef cZero As Double,
                                     ByRef cMax As Double,
                                     ByRef h_Cursor As Double,
                                     ByRef j As Integer) As Integer
        Dim i As Integer
        DetectPointLoads = -1
        Try
            For i = 0 To P.GetUpperBound(0)

                If P(i).Detect(P(i), Windex, x0, y0, cZero, j, cMax, h_Cursor) Then
                    DetectPointLoads = i
                    Exit For
                End If
            Next i
        Catch : End Try
    End Function

#End Region

#Region "General Procedures Vehicles"

    ''' <summary>
    ''' Appends a vehicle of type 1 with stage arrays up to DL_Stages' upper bound. When a previous
    ''' vehicle exists, Copy overwrites the new one with its data and only the name is reset to Vh_
    ''' plus the index. A Nothing DL_Stages throws after the array has grown, leaving the new slot
    ''' Nothing.
    ''' </summary>
    Public Sub Vehicle_Add(ByRef Vh() As Vehicle,
                           ByRef iStage As Integer,
                           ByRef DL_Stages() As Double,
                           ByRef dl As Double,
                           ByRef RX1 As Double,
                           ByRef VehicleType As Integer)
        Dim n As Integer
        Try
            n = Vh.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        Try
            n = n + 1
            ReDim Preserve Vh(n)
            Dim nDL_Stages As Integer = DL_Stages.GetUpperBound(0)
            If n = 0 Then
                Vh(n) = New Vehicle(iStage, nDL_Stages, "Vh_" & n, 1, VehicleType)
            Else
                Vh(n) = New Vehicle(iStage, nDL_Stages, "Vh_" & n, 1, VehicleType)
                Vh(n - 1).Copy(Vh(n))
                Vh(n).name = "Vh_" & n
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws every vehicle in plan without any view filtering. A failure in one vehicle is caught
    ''' per item, so the others still draw.
    ''' </summary>
    Public Sub DrawPlan_Vehicles(ByRef g As Graphics,
                                 ByRef VH() As Vehicle,
                                 ByRef iStage As Integer,
                                 ByRef d As GraphDrawing2.GraphSettings,
                                 ByRef GraphCenX As Integer,
                                 ByRef GraphbaseY As Integer,
                                 ByRef FACTORz As Double,
                                 ByRef MyLoadSymbolLength As Double,
                                 ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)
        If VH Is Nothing Then Exit Sub
        Try
            Dim i As Integer
            Dim n As Integer = VH.GetUpperBound(0)
            For i = 0 To n
                Try
                    VH(i).DrawPlan(g, VH(i), iStage, d, GraphCenX, GraphbaseY, FACTORz, MyLoadSymbolLength, i_UNIT)
                Catch
                End Try

            Next i
        Catch
        End Try
    End Sub

#End Region


End Module
