' Text persistence for whole arrays of point loads and vehicles, plus routines that turn vehicles
' into point loads for the stress calculators. The ToString routines wrap each object's own record
' between an opening tag, followed by the array upper bound, and a closing tag. The matching
' FromString routines walk the same string through a shared ByRef startindex, re-creating the
' objects before each parses its own record in turn. The vehicle load routines split every axle
' into two PointLoads, each carrying half the axle load at a wheel point produced by
' GenerateCoordinates, and pass them to the point-load calculators. The rest draws, deletes and
' hit-tests vehicles in the same way as the point-load routines.
Partial Module LoadCalculator

    ''' <summary>
    ''' Produces &lt;PLDS&gt;, the upper bound n and a line break, then the records back to back,
    ''' then &lt;/PLDS&gt; and a line break. A Nothing or empty array gives n = -1 and no records.
    ''' An error in one record stops the later ones, but the closing tag is still written.
    ''' </summary>
    Public Function PointLoads_ToString(ByRef Psld() As PointLoad,
                                        ByRef tb As String) As String
        PointLoads_ToString = ""
        PointLoads_ToString += "<PLDS>"
        Dim Str As String
        Dim n As Integer
        Try
            n = Psld.GetUpperBound(0)
        Catch
            n = -1
        End Try
        PointLoads_ToString += n & vbCrLf
        If n < 0 Then GoTo fill
        Try
            For i = 0 To Psld.GetUpperBound(0)
                Str = Psld(i).ToString(tb)
                PointLoads_ToString += Str
            Next i
        Catch
        End Try
fill:
        PointLoads_ToString += "</PLDS>" & vbCrLf
        Return PointLoads_ToString
    End Function

    ''' <summary>
    ''' Reads the block PointLoads_ToString writes. It steps over the opening tag, reads the count
    ''' n, allocates n + 1 fresh loads and lets each parse its record in order from the shared
    ''' startindex, then steps to the end of the block. A negative n sets Psld to Nothing. A record
    ''' that fails to parse stops the loop, leaving the remaining loads at their placeholder values.
    ''' </summary>
    Public Sub PointLoads_FromString(ByRef Str As String,
                                     ByRef startindex As Integer,
                                     ByRef Psld() As PointLoad,
                                     ByRef tb As String,
                                     ByRef UNITm As Double)
        Dim index As Integer = Str.IndexOf("<PLDS>", startindex)
        Dim SubStr As String = Str.Substring(startindex, index - startindex)
        startindex = startindex + SubStr.Length + 2

        index = Str.IndexOf("<PLDS>", startindex)
        SubStr = Str.Substring(startindex, index - startindex)
        Dim n As Integer = SubStr
        startindex = startindex + SubStr.Length + 2

        Try
            If n < 0 Then
                Psld = Nothing
            Else
                ReDim Preserve Psld(n)
                For i = 0 To n
                    ' Placeholder with a single stage slot and the index as its name; FromString
                    ' replaces the name and resizes the arrays from the record.
                    Psld(i) = New PointLoad(0, i)
                Next i
            End If
        Catch : n = -1
        End Try

        If n >= 0 Then
            Try
                For i = 0 To n
                    Psld(i).FromString(startindex, Str, UNITm, tb)
                Next i
            Catch : index = index
            End Try
        End If

        index = Str.IndexOf("<PLDS>", startindex)
        SubStr = Str.Substring(startindex, index - startindex)
        startindex = startindex + SubStr.Length + 2
    End Sub

#Region "Vehicle"

    ''' <summary>
    ''' For an active vehicle, places a temporary PointLoad at each wheel point with half the axle
    ''' load and adds its grid result through CALC_PointLoadQzArray, scaled by Elast. Arguments map
    ''' by position: au becomes the accumulated grid, and av, ao, xo and yo become the four
    ''' coordinate and angle grids. A wheel whose elevation is at or below xo(0, 0) is skipped.
    ''' </summary>
    Public Sub Vehicle_surchargeArrayQZ(ByRef Windex As Integer,
                                        ByRef au(,) As Double,
                                        ByRef av(,) As Double,
                                        ByRef ao(,) As Double,
                                        ByRef xo(,) As Double,
                                        ByRef yo(,) As Double,
                                        ByRef V As Vehicle,
                                        ByRef Elast As Double)

        Dim i As Integer
        Dim ia As Integer = Math.Min(Windex, V.IsActive.GetUpperBound(0))
        ' P's stage arrays reach index ia, so setting Depths(ia), LoadValues(ia) and IsActive(ia)
        ' is enough for the calculator, which clamps to the same index.
        Dim P As New PointLoad(ia, "")

        Dim Elasticload As Double
        Elasticload = Elast
        ia = Math.Min(Windex, V.IsActive.GetUpperBound(0))
        If Not V.IsActive(ia) Then Exit Sub

        Try
            For i = 0 To V.AxleOffset.GetUpperBound(0)
                Try
                    P.XCoord = V.AxleXBounds(i, 0, ia)
                    P.YCoord = V.AxleYBounds(i, 0, ia)
                    P.Depths(ia) = V.AxleZValues(i, 0, ia)
                    ' An axle load of 20 puts 10 on each wheel.
                    P.LoadValues(ia) = V.AxleLoad(i) * 0.5
                    P.IsActive(ia) = True
                    ' The jump skips only this first wheel; the axle's second wheel is still
                    ' evaluated.
                    If P.Depths(ia) <= xo(0, 0) Then GoTo again
                    CALC_PointLoadQzArray(ia, au, av, ao, xo, yo, P, Elasticload)

again:
                    P.XCoord = V.AxleXBounds(i, 1, ia)
                    P.YCoord = V.AxleYBounds(i, 1, ia)
                    P.Depths(ia) = V.AxleZValues(i, 1, ia)
                    P.LoadValues(ia) = V.AxleLoad(i) * 0.5
                    If P.Depths(ia) <= xo(0, 0) Then GoTo next_i
                    CALC_PointLoadQzArray(ia, au, av, ao, xo, yo, P, Elasticload)
next_i:
                Catch
                End Try

            Next i
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Vehicle counterpart of PointLoad_PlaceToWall: the same target points on the wall face, the
    ''' same clipping, and accumulation into column Windex, with each axle's wheels fed as half-load
    ''' PointLoads. Only vehicles left of RES.RES.x contribute, so Side is always -1 and results are
    ''' kept non-negative. FootingCount 8 selects the AREMA calculator; otherwise the Boussinesq one
    ''' is used, scaled by q.
    ''' </summary>
    Public Sub Vehicle_PlaceQxToWall(ByRef Windex As Integer,
                                     ByRef V As Vehicle,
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

        Dim ia As Integer = Math.Min(Windex, V.IsActive.GetUpperBound(0))
        If Not V.IsActive(ia) Then Exit Sub

        Dim Side As Integer
        Dim alpha As Double = OCRinput.AngleFromY * Math.PI / 180

        Dim aux_soilsurfaceY, aux_soilsurfaceYi As Double
        Dim FinalX As Double
        Dim i_FromRes As Integer
        Dim q As Double
        Dim Xwall As Double = RES.XCoordinate()

        ' The start elevation is the lower of the surface at the wall and the vehicle's stage
        ' elevation; here the surface comes from Y_Surface with OCRinput.
        aux_soilsurfaceYi = Math.Min(SurfaceCalculations.Y_Surface(ia, Xwall, OCRinput), V.ZCoords(ia))
        aux_soilsurfaceY = aux_soilsurfaceYi
        q = FootingLoadFactors.LoadFactor_Vehicle(ia, V, PhaseIndex, OCRinput, SETTS, PlaneStrain, IntegrationSteps, Str, i_WallPressure, BoussinesqWithABC, Elast)
        q *= SETTS.mElasticLoads

        If OPERATIONDIR >= 2 Then
            Dim UnitRatio As Double = UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(OPERATIONDIR - 1).L
        End If

        Try
            Dim OmegaTop As Double = SETTS.WallTopActive
            Dim SurfaceAtWall As Double
            If V.XCoords(0) <= RES.RES.x Then
                i_FromRes = RES.Find_iAtEL(aux_soilsurfaceYi)
                FinalX = RES.RES.x
                Xwall = RES.XCoordinate()
                SurfaceAtWall = SurfaceCalculations.Y_Surface(ia, Xwall, OCRinput)
                Side = -1
            Else
                Exit Sub
            End If
            ' Omega is the wall top, limited by the surface at the wall, minus the wall bottom; it
            ' reaches the AREMA calculator as deltaX.
            OmegaTop = Math.Min(SurfaceAtWall, OmegaTop)
            Dim Omega As Double = OmegaTop - SETTS.WallBottomActive
            If i_FromRes >= RES.SurchargeK.GetUpperBound(0) Then Exit Sub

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

            n = RES.SurchargeK.GetUpperBound(0) - i_FromRes
            ReDim aux_k(n)
            ReDim aux_l(n)
            ReDim aux_au(n)
            ReDim aux_av(n)
            ReDim aux_Pz(n)
            ReDim aux_Px(n)
            ReDim aux_yo(n)

            Dim P As PointLoad
            ' Target points are the rows from i_FromRes to the last, at the face X and the
            ' solver's y, with PressureAu and PressureAv as the angles.
            For i = 0 To n
                j = i + i_FromRes
                aux_Pz(i) = RES.RES.EL(j)
                aux_Px(i) = FinalX
                aux_yo(i) = RES.RES.y
                aux_au(i) = RES.PressureAu(j)
                aux_av(i) = RES.PressureAv(j)
            Next i

            ' One PointLoad is reused for every wheel; each step overwrites its position, depth
            ' and load at stage ia before the calculator reads them.
            P = New PointLoad(ia, "")
            For i = 0 To V.AxleOffset.GetUpperBound(0)
                P.XCoord = V.AxleXBounds(i, 0, ia)
                P.YCoord = V.AxleYBounds(i, 0, ia)
                P.Depths(ia) = V.AxleZValues(i, 0, ia)
                P.LoadValues(ia) = V.AxleLoad(i) * 0.5
                P.IsActive(ia) = True
                Select Case OCRinput.FootingCount
                    Case 8
                        q *= 1 / SETTS.mElasticLoads
                        CALC_PointLoadQx_AREMA(ia, aux_k, aux_Px, aux_yo, aux_Pz, aux_au, P, 1, alpha, Omega)
                        CALC_PointLoadQx_AREMA(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, 1, alpha, Omega)
                    Case Else
                        CALC_PointLoadQx(ia, aux_k, aux_Px, aux_yo, aux_Pz, aux_au, P, q, alpha)
                        CALC_PointLoadQx(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, q, alpha)
                End Select

                P.XCoord = V.AxleXBounds(i, 1, ia)
                P.YCoord = V.AxleYBounds(i, 1, ia)
                P.Depths(ia) = V.AxleZValues(i, 1, ia)
                P.LoadValues(ia) = V.AxleLoad(i) * 0.5
                Select Case OCRinput.FootingCount
                    Case 8
                        CALC_PointLoadQx_AREMA(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, q, alpha, Omega)
                    Case Else
                        CALC_PointLoadQx(ia, aux_l, aux_Px, aux_yo, aux_Pz, aux_av, P, q, alpha)
                End Select
            Next i

            ' Negative values are dropped before being added to column Windex, so several vehicles
            ' accumulate into the same column.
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
    ''' Draws vehicles in section, skipping any whose stage elevation lies outside [Ymin, Ymax). It
    ''' also skips any whose wheel spans miss the bands: the Y span must overlap [MinX, MaxX] and
    ''' the X span must overlap the view's X range. Only the first and last axles' wheel points form
    ''' these spans. Errors are caught per vehicle.
    ''' </summary>
    Public Sub Vehicles_DrawSection(ByRef g As Graphics,
                                    ByRef iStage As Integer,
                                    ByRef Vh() As Vehicle,
                                    ByRef d As GraphDrawing2.GraphSettings,
                                    ByRef GraphCenX As Integer,
                                    ByRef GraphbaseY As Integer,
                                    ByRef FACTOR As Double,
                                    ByRef FACTORS As Double,
                                    ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2,
                                    ByRef MinX As Double,
                                    ByRef MaxX As Double)

        If Vh Is Nothing Then Exit Sub
        Dim i, np As Integer
        Dim ia As Integer
        Dim ElackMin, ElackMax As Double
        Dim Xmin, Xmax As Double

        Try
            For i = 0 To Vh.GetUpperBound(0)
                Try
                    ia = Math.Min(iStage, Vh(i).IsActive.GetUpperBound(0))
                    ' np is the last axle index of the derived arrays, so the spans depend on
                    ' GenerateCoordinates having run with the current axle data.
                    np = Vh(i).AxleXBounds.GetUpperBound(0)
                    If Vh(i).ZCoords(ia) >= d.Ymax Then Continue For
                    If Vh(i).ZCoords(ia) < d.Ymin Then Continue For

                    ElackMin = Math.Min(Vh(i).AxleYBounds(np, 0, ia), Vh(i).AxleYBounds(np, 1, ia))
                    ElackMin = Math.Min(Vh(i).AxleYBounds(0, 0, ia), ElackMin)
                    ElackMin = Math.Min(Vh(i).AxleYBounds(0, 1, ia), ElackMin)
                    ElackMax = Math.Max(Vh(i).AxleYBounds(np, 0, ia), Vh(i).AxleYBounds(np, 1, ia))
                    ElackMax = Math.Max(Vh(i).AxleYBounds(0, 0, ia), ElackMax)
                    ElackMax = Math.Max(Vh(i).AxleYBounds(0, 1, ia), ElackMax)
                    If ElackMax < MinX Then Continue For
                    If ElackMin > MaxX Then Continue For

                    Xmin = Math.Min(Vh(i).AxleXBounds(np, 0, ia), Vh(i).AxleXBounds(np, 1, ia))
                    Xmin = Math.Min(Vh(i).AxleXBounds(0, 0, ia), Xmin)
                    Xmin = Math.Min(Vh(i).AxleXBounds(0, 1, ia), Xmin)
                    Xmax = Math.Max(Vh(i).AxleXBounds(np, 0, ia), Vh(i).AxleXBounds(np, 1, ia))
                    Xmax = Math.Max(Vh(i).AxleXBounds(0, 0, ia), Xmax)
                    Xmax = Math.Max(Vh(i).AxleXBounds(0, 1, ia), Xmax)
                    If Xmax < d.Xmin Then Continue For
                    If Xmin > d.Xmax Then Continue For

                    Vh(i).DrawSection(g, Vh(i), ia, d, GraphCenX, GraphbaseY, FACTOR, FACTORS, i_UNIT)
                Catch
                End Try
            Next i
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Same scheme as PointLoad_Delete: a single entry becomes Nothing and the last entry is just
    ''' trimmed. Otherwise later vehicles are copied down with Copy, so the object at iV takes its
    ''' successor's data before the final slot is dropped.
    ''' </summary>
    Public Sub Vehicle_Delete(ByRef V() As Vehicle,
                              ByRef iV As Integer)
        Dim i, n As Integer
        Try
            n = V.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        Try
            If n = 0 Then
                V = Nothing
            ElseIf n > 0 Then
                If n = iV Then
                    ReDim Preserve V(n - 1)
                Else
                    For i = iV + 1 To n
                        V(i).Copy(V(i - 1))
                    Next i
                    ReDim Preserve V(n - 1)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first vehicle whose Detect reports a hit, scanning from 0, or -1 if
    ''' none hits or anything throws.
    ''' </summary>
    Public Function Vehicles_DetectSection(ByVal Windex As Integer,
                                           ByRef x0 As Double,
                                           ByRef y0 As Double,
                                           ByRef Vs() As Vehicle,
                                           ByRef j_UNIT As SummaryTableBuilder.DesignSection) As Integer
        Dim i As Integer
        Dim etop, ebase As Double
        Vehicles_DetectSection = -1
        Try
            For i = 0 To Vs.GetUpperBound(0)
                If Vs(i).Detect(Vs(i), Windex, x0, y0, etop, ebase) Then
                    Vehicles_DetectSection = i
                    Exit For
                End If
            Next i
        Catch
            Vehicles_DetectSection = -1
        End Try
    End Function

    ''' <summary>
    ''' Same framing as PointLoads_ToString, with &lt;Vhs&gt; and &lt;/Vhs&gt;: the upper bound, a
    ''' line break, then the records back to back. A Nothing or empty array gives -1 and no records.
    ''' </summary>
    Public Function Vehicles_ToString(ByRef Psld() As Vehicle,
                                      ByRef tb As String) As String
        Vehicles_ToString = ""
        Vehicles_ToString += "<Vhs>"
        Dim Str As String
        Dim n As Integer
        Try
            n = Psld.GetUpperBound(0)
        Catch
            n = -1
        End Try
        Vehicles_ToString += n & vbCrLf
        If n < 0 Then GoTo fill
        Try
            For i = 0 To Psld.GetUpperBound(0)
                Str = Psld(i).ToString(tb)
                Vehicles_ToString += Str
            Next i
        Catch
        End Try

fill:
        Vehicles_ToString += "</Vhs>" & vbCrLf
        Return Vehicles_ToString
    End Function

    ''' <summary>
    ''' Mirror of PointLoads_FromString for vehicles: each placeholder parses its record in turn
    ''' from the shared startindex, and a failed record stops the rest.
    ''' </summary>
    Public Sub Vehicles_FromString(ByRef Str As String,
                                   ByRef startindex As Integer,
                                   ByRef Psld() As Vehicle,
                                   ByRef tb As String,
                                   ByRef UNITm As Double)
        Dim index As Integer = Str.IndexOf("<Vhs>", startindex)
        Dim SubStr As String = Str.Substring(startindex, index - startindex)
        startindex = startindex + SubStr.Length + 2

        index = Str.IndexOf("<Vhs>", startindex)
        SubStr = Str.Substring(startindex, index - startindex)
        Dim n As Integer = SubStr
        startindex = startindex + SubStr.Length + 2

        Try
            If n < 0 Then
                Psld = Nothing
            Else
                ReDim Preserve Psld(n)
                For i = 0 To n
                    ' Placeholder with no axles, a single stage, Type 0 and its name taken from
                    ' the index; FromString sizes the arrays from the record.
                    Psld(i) = New Vehicle(0, 0, i, 0, 1)
                Next i
            End If
        Catch : n = -1
        End Try

        If n >= 0 Then
            Try
                For i = 0 To n
                    Psld(i).FromString(Str, startindex, tb, UNITm)
                Next i
            Catch
            End Try
        End If

        index = Str.IndexOf("<Vhs>", startindex)
        SubStr = Str.Substring(startindex, index - startindex)
        startindex = startindex + SubStr.Length + 2
    End Sub

#End Region

End Module
