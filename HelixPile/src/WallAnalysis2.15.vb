' Computes passive-side earth pressures for a wall stage, and stores and restores the analysis
' settings that drive that computation. AnalyzeWallThrustsPassive is the entry point. It finds the
' ground elevation on the chosen side and builds a boring at the search start. It then lays out
' search surfaces and has the Candidates run their passive surface searches. Finally it resets
' spring pressures with a Rankine passive coefficient and adjusts the pressures on the wall. Class
' fields such as Is3D, Width3D, RC_Side, UseLimitSVE3D and SVEmaxLIM3D are shared state copied
' into each candidate, so they must be set before the search runs; the ToString/FromString pairs
' and WriteToXML serialize them, with each text reader consuming tokens in the order its writer
' emits them.
Imports System.Xml

Partial Module WallAnalysis2
    Partial Public Class AnalysisSettings

        ''' <summary>
        ''' Applies monotonic smoothing within confined layers and preserves layer boundary discontinuities
        ''' </summary>
        Private Sub ApplyMonotonicSmoothingWithinLayer(ByRef pressures As Double(),
                                                   ByRef smoothed As Double(),
                                                   ByRef elevations As Double(),
                                                   ByRef layerZ As Integer())

            ' n is taken from pressures, so smoothed, elevations and layerZ must each hold at
            ' least n entries, or the copy and the index reads below throw.
            Dim n As Integer = pressures.Length

            ' Copy original pressures to smoothed array
            Array.Copy(pressures, smoothed, n)

            ' Strategy 1: 3-point smoothing kernel applied within confined layers only
            For i As Integer = BinaryResources.GetInt(0) To n - BinaryResources.GetInt(3)

                ' Only smooth if all three points are in the same layer
                If layerZ(i - BinaryResources.GetInt(0)) = layerZ(i) AndAlso layerZ(i) = layerZ(i + BinaryResources.GetInt(0)) Then

                    ' Apply 3-point weighted average
                    Dim prevVal As Double = smoothed(i - BinaryResources.GetInt(0))
                    Dim currentVal As Double = smoothed(i)
                    Dim nextVal As Double = smoothed(i + BinaryResources.GetInt(0))

                    ' Values are read from and written to smoothed in the same pass, so a
                    ' neighbour already updated earlier in this loop feeds into later points; a
                    ' point is only averaged when its neighbours share its layerZ, which keeps
                    ' pressure jumps at layer boundaries intact.
                    smoothed(i) = BinaryResources.GetDouble(1) * prevVal + BinaryResources.GetDouble(17) * currentVal + BinaryResources.GetDouble(1) * nextVal

                End If
            Next i

            ' Strategy 2: Enforce monotonic change within each layer
            For i As Integer = n - BinaryResources.GetInt(3) To BinaryResources.GetInt(1) Step -1

                ' Only enforce monotonicity within the same layer
                If layerZ(i) = layerZ(i + BinaryResources.GetInt(0)) Then

                    ' If current pressure exceeds the next pressure,
                    ' reduce it to maintain monotonic change
                    If smoothed(i) > smoothed(i + BinaryResources.GetInt(0)) Then
                        ' Allow a small tolerance
                        Dim tolerance As Double = BinaryResources.GetDouble(684)
                        ' The loop runs from the top index downward, so a value capped here
                        ' becomes the reference for the point before it and the cap can carry
                        ' through a whole layer; e.g. with the next value 8 and the current 10,
                        ' the current becomes 8 times the tolerance factor.
                        smoothed(i) = smoothed(i + BinaryResources.GetInt(0)) * tolerance
                    End If

                End If

            Next i

            ' Strategy 3: Final pass to handle artifacts within layers
            For i As Integer = BinaryResources.GetInt(0) To n - BinaryResources.GetInt(3)

                ' Only process points within a layer
                If layerZ(i - BinaryResources.GetInt(0)) = layerZ(i) AndAlso layerZ(i) = layerZ(i + BinaryResources.GetInt(0)) Then

                    ' Check if this is a local maximum or valley within the layer
                    Dim isLocalMax As Boolean = (smoothed(i) > smoothed(i - BinaryResources.GetInt(0))) AndAlso (smoothed(i) > smoothed(i + BinaryResources.GetInt(0)))
                    Dim isLocalMin As Boolean = (smoothed(i) < smoothed(i - BinaryResources.GetInt(0))) AndAlso (smoothed(i) < smoothed(i + BinaryResources.GetInt(0)))

                    ' Average local extrema with their neighbors
                    If isLocalMax OrElse isLocalMin Then
                        ' Only strict extrema are replaced: with neighbours 4 and 6 and a value of
                        ' 9, isLocalMax holds and the point becomes (4 + 6) divided by the
                        ' resource divisor, while a value equal to either neighbour is left alone.
                        smoothed(i) = (smoothed(i - BinaryResources.GetInt(0)) + smoothed(i + BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                    End If

                End If

            Next i

            ' Final constraint: clamp each smoothed value
            For i As Integer = BinaryResources.GetInt(1) To n - BinaryResources.GetInt(0)
                ' As the last pass its bounds hold over the earlier ones: each value is first
                ' capped at elevations(i) and then floored at the resource value, so the floor
                ' wins when elevations(i) lies below it.
                smoothed(i) = Math.Max(BinaryResources.GetDouble(8), Math.Min(smoothed(i), elevations(i)))
            Next i

        End Sub


        ''' <summary>
        ''' The order matters: search surfaces are laid out before the candidate search, the wedge
        ''' force is adjusted from the search results, and only then are spring pressures rebuilt
        ''' and reshaped on the wall. IsCalculated is assigned on entry and again only after a
        ''' completed run.
        ''' </summary>
        Public Sub AnalyzeWallThrustsPassive(ByRef iAltRES As Integer, ByRef ZWP As WallAnalysis.WallSolver, ByRef iQD As Integer, ByRef tCURWD As StageListHelpers.StageSettings, ByRef pp As SummaryTableBuilder.DesignSection, ByRef PC As BoringHelpers.Boring, ByRef dl As List(Of EarthPressure.SoilLayer2), ByRef txtLog As TextBox, ByRef FormMain As HelixPile.FormMainNew, ByRef AnalyzeSpringNodalSVEm As Boolean, ByRef AnalyzeSpringNodalFHm As Boolean, ByRef AnalyzeSpringNodalFVm As Boolean, ByRef tRES As CountryLookup.ProjectModel, ByRef IntgrtMN As Integer)

            ' Analyze thrusts from passive wedge
            IsCalculated = BinaryResources.GetInt(1) <> 0

            Dim atEL As Double
            ' iQD picks the side: at or below the resource threshold the last point of LeftSurface
            ' gives the ground elevation, otherwise the RightSurface point at the resource index
            ' does; the same iQD later selects the spring set and each candidate's SideIndex.
            If iQD <= BinaryResources.GetInt(1) Then
                atEL = tCURWD.LeftSurface(tCURWD.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            Else
                atEL = tCURWD.RightSurface(BinaryResources.GetInt(1)).Y
            End If


            Dim iAtTOP As Integer
            Dim iAtWALL As Integer
            Dim iAtEL As Integer

            iAtTOP = WallDesign.Find_iAtEL(ZWP, tCURWD.WallTopActive)
            iAtWALL = WallDesign.Find_iAtEL(ZWP, tCURWD.WallBottomActive)
            iAtEL = WallDesign.Find_iAtEL(ZWP, atEL)
            ' iAtTOP keeps whichever of the wall-top and ground indices is larger, and that index
            ' bounds the pressure adjustments further down.
            iAtTOP = Math.Max(iAtTOP, iAtEL)

            ' Nothing is computed when the elevation at iAtTOP minus that at iAtWALL does not
            ' exceed the resource threshold, leaving IsCalculated at its entry value and the
            ' springs untouched.
            If Not (ZWP.RES.EL(iAtTOP) - ZWP.RES.EL(iAtWALL) <= BinaryResources.GetDouble(8)) Then
                Dim tCurveNew As New BoringHelpers.Boring(BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)

                ' Search surface start at right end of pwp
                Dim atX As Double = ZWP.RES.x
                ' Left-side searches start at ZWP.RES.x; right-side ones start at the X of the
                ' same RightSurface point whose Y gave atEL, so the boring and surfaces line up
                ' with that ground elevation.
                If iQD > BinaryResources.GetInt(1) Then atX = tCURWD.RightSurface(BinaryResources.GetInt(1)).X

                'ELEVATION OF SEARCH SURFACE CRITICAL POINTS WILL NOT CHANGE BUT
                'LAYER STRATIGRAPHY WILL VARY BASED ON SEARCH SURFACE STARTING XL

                If pp.UseCustomLineMode Then
                    ' In custom line mode the boring is regenerated at atX from the surface lines
                    ' so stratigraphy follows the search start; otherwise PC is copied into
                    ' tCurveNew.
                    pp.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(iAltRES, atX, pp, tCurveNew, dl, tRES)
                Else
                    PC.CopyTo(tCurveNew, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                End If

                'Set Search Surfaces for Active Wall Only
                Dim useTopEL1 As Double = Math.Min(tCURWD.WallTopActive, atEL)
                Dim BelowResTEMP() As Double = Nothing
                ' The search top is the lower of the wall top and the ground. The layer split
                ' fills BelowResTEMP, the spacing check then works on that array with
                ' ElevationStep, and only then are the search surfaces reset from it, so these
                ' three calls must stay in this order.
                SplitLayerElevationsInActiveWall(useTopEL1, tCURWD.WallBottomActive, BelowResTEMP, tCurveNew, BinaryResources.GetInt(0) <> 0)
                CheckElevationSpacings(BelowResTEMP, ElevationStep, useTopEL1)
                ResetSearchSurfaces(BelowResTEMP, useTopEL1, iQD, atX, pp.ProjectInfo)

                ' Must precede the search, because AnalyzeCriticalSurfacesPassive copies
                ' SVEmaxLIM3D into each candidate's CenterRadius; when Is3D is false the field
                ' keeps whatever value it already held.
                If Is3D Then SVEmaxLIM3D = MaxLimitingSVE3D_Passive(ZWP, tCURWD, iAltRES)

                ' Now Analyze
                AnalyzeCriticalSurfacesPassive(iAltRES, pp, tCurveNew, dl, txtLog, FormMain, AnalyzeSpringNodalSVEm, AnalyzeSpringNodalFHm, iQD, AnalyzeSpringNodalFVm, tRES, IntgrtMN)

                ' Increase passive wedge force for lower search surfaces
                AdjustPassiveWedgeForceForLowerForce(iAltRES, ZWP, iAtTOP)

                ' Spring pressures are rebuilt only after the wedge force adjustment, and
                ' AdjustPressuresOnWall then reshapes them from iAtTOP. The enhanced adjustment
                ' runs on top of that only when the right-side SmoothingMethod exceeds the
                ' resource threshold.
                SetUpLateralSoilPressuresPassive(iAltRES, ZWP, iQD, tCURWD)
                AdjustPressuresOnWall(iAltRES, ZWP, iAtTOP, iQD, BinaryResources.GetInt(1) <> 0)
                If tCURWD.FactorSettingsRight.SmoothingMethod > BinaryResources.GetInt(1) Then AdjustPressuresOnWallEnhanced(iAltRES, ZWP, iAtTOP, iQD, BinaryResources.GetInt(1) <> 0, tRES, pp, IntgrtMN)

                IsCalculated = BinaryResources.GetInt(0) <> 0
            End If

        End Sub

        ''' <summary>
        ''' Only two iQD values change anything: -1 rewrites both active spring sets from the
        ''' at-rest column AtRestV, and the resource-indexed case rewrites both passive spring sets
        ''' from ResultsRa. Any other iQD leaves every spring as it was, and the A and B springs at
        ''' an elevation always receive the same stress.
        ''' </summary>
        Private Sub SetUpLateralSoilPressuresPassive(ByRef iALT As Integer, ByRef ZWP As WallAnalysis.WallSolver, ByRef iQD As Integer, ByRef tCURWD As StageListHelpers.StageSettings)

            Dim tELEV As Double
            Dim iAtTOP As Integer
            Dim iAtWALL As Integer
            Dim iE As Integer

            If iQD <= BinaryResources.GetInt(1) Then
                tELEV = tCURWD.LeftSurface(tCURWD.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y
            Else
                tELEV = tCURWD.RightSurface(BinaryResources.GetInt(1)).Y
            End If

            ' Find index to database where ZWP.RES(i)=tCurWD.WallTopActive
            iAtTOP = WallDesign.Find_iAtEL(ZWP, tCURWD.WallTopActive)
            iAtWALL = WallDesign.Find_iAtEL(ZWP, tCURWD.WallBottomActive)

            Select Case iQD
                Case -1
                    ' Each loop walks the elevations of ZWP.RES.EL from the resource start index
                    ' up to its last entry.
                    For iE = BinaryResources.GetInt(1) To ZWP.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                        SetSpringKpRankine(ZWP.ActiveSpringsA(iE), iALT, ZWP.AtRestV(iE, iALT))
                        SetSpringKpRankine(ZWP.ActiveSpringsB(iE), iALT, ZWP.AtRestV(iE, iALT))
                    Next
                Case BinaryResources.GetInt(0)
                    For iE = BinaryResources.GetInt(1) To ZWP.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                        SetSpringKpRankine(ZWP.PassiveSpringsA(iE), iALT, ZWP.ResultsRa(iE, iALT))
                        SetSpringKpRankine(ZWP.PassiveSpringsB(iE), iALT, ZWP.ResultsRa(iE, iALT))
                    Next
            End Select

        End Sub

        Private Sub SetSpringKpRankine(ByRef sp As SoilMath.SoilData2, ByRef ialt As Integer, ByRef ExStress As Double)

            Dim Kp As Double

            ' Springs not active for ialt are skipped, so their Porosity and R keep their previous
            ' values.
            If sp.IsActive(ialt) Then

                Kp = EarthPressure.Rankine_Kp(sp.VoidRatio(ialt), BinaryResources.GetInt(0) <> 0)
                ' The pressure is Kp times the stress plus the resource factor times Cohesion
                ' times the square root of Kp. For example, Kp 3, stress 10 and zero cohesion give
                ' 30. Kp comes from sp.VoidRatio through Rankine_Kp.
                sp.Porosity(ialt) = Kp * ExStress + BinaryResources.GetDouble(11) * sp.Cohesion(ialt) * Math.Sqrt(Kp)
                sp.Porosity(ialt) = Math.Max(sp.Porosity(ialt), BinaryResources.GetDouble(8))
                ' The floored value is mirrored into R so both fields agree for this stage.
                sp.R(ialt) = sp.Porosity(ialt)

            End If

        End Sub

        Private Sub AnalyzeCriticalSurfacesPassive(ByRef ialt As Integer, ByRef pp As SummaryTableBuilder.DesignSection, ByRef tCurve As BoringHelpers.Boring, ByRef dl As List(Of EarthPressure.SoilLayer2), ByRef txtLog As TextBox, ByRef FormMain As HelixPile.FormMainNew, ByRef AnalyzeSpringNodalSVEm As Boolean, ByRef AnalyzeSpringNodalFHm As Boolean, ByRef IgnoreLimitingSVE As Integer, ByRef AnalyzeSpringNodalFVm As Boolean, ByRef tRES As CountryLookup.ProjectModel, ByRef IntgrtMN As Integer)

            Dim i As Integer

            ' Each candidate in range gets a fresh SlopeAnalysis boundary and copies of this
            ' object's 3D and search settings before its search, so no candidate reuses another's
            ' boundary. IgnoreLimitingSVE receives the caller's iQD and becomes SideIndex.
            For i = BinaryResources.GetInt(1) To Candidates.GetUpperBound(BinaryResources.GetInt(1))
                Candidates(i).Boundary = New SlopeStability2.SlopeAnalysis
                Candidates(i).Is3D = Is3D
                Candidates(i).RC_Side = RC_Side
                Candidates(i).CenterRadius = SVEmaxLIM3D
                Candidates(i).ApplyCorrection = UseLimitSVE3D
                Candidates(i).Width3D = Width3D
                ' A Width3D equal to the resource value at 8 is replaced by the one at 236 on the
                ' candidate only; this object's Width3D is unchanged.
                If Candidates(i).Width3D = BinaryResources.GetDouble(8) Then Candidates(i).Width3D = BinaryResources.GetDouble(236)
                Candidates(i).IncludeNailsInRes = IncludeNailsInRes
                Candidates(i).SideIndex = IgnoreLimitingSVE
                Candidates(i).SearchAlgorithm = SearchAlgorithm
                Candidates(i).AnalyzePassiveSurfaceAutoIterationWithAlgorithmSelection(ialt, pp, tCurve, dl, Candidates(i).Boundary, txtLog, FormMain, AnalyzeSpringNodalSVEm, AnalyzeSpringNodalFHm, IgnoreLimitingSVE, AnalyzeSpringNodalFVm, BinaryResources.GetInt(1) <> 0, Nothing, BinaryResources.GetInt(1) <> 0, tRES, IntgrtMN)
            Next

        End Sub

        Public Function MaxLimitingSVE3D_Passive(ByRef ZWP As WallAnalysis.WallSolver, ByRef tCURWD As StageListHelpers.StageSettings, ByRef iAltRES As Integer) As Double

            Dim topEL As Double, tempVal As Double
            Dim tempHt As Double
            ' Starts from the lower of the two ground surfaces. Example: ground 10 and wall bottom
            ' -20 give height 30; with UseHwall3D and Limit3DHP 0.5 the depth is 15, capped by
            ' Width3D 12 to 12, so the stress is read at elevation -2.
            topEL = Math.Min(tCURWD.LeftSurface(tCURWD.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, tCURWD.RightSurface(BinaryResources.GetInt(1)).Y)
            tempHt = topEL - tCURWD.WallBottomActive
            If UseHwall3D Then
                tempVal = tempHt * (Limit3DHP)
                tempVal = Math.Min(tempVal, Width3D)
            Else
                tempVal = Width3D
            End If
            topEL = topEL - tempVal

            Dim iAtEL As Integer
            iAtEL = WallDesign.Find_iAtEL(ZWP, topEL)
            ' The index is clamped between the resource start index and the last elevation, so an
            ' elevation outside the table still reads a valid row.
            iAtEL = Math.Min(iAtEL, ZWP.RES.EL.GetUpperBound(BinaryResources.GetInt(1)))
            iAtEL = Math.Max(iAtEL, BinaryResources.GetInt(1))
            ' DR_Side at or below the threshold reads the at-rest column and otherwise ResultsRa,
            ' the same two columns that SetUpLateralSoilPressuresPassive uses.
            If tCURWD.DR_Side <= BinaryResources.GetInt(1) Then
                Return ZWP.AtRestV(iAtEL, iAltRES)
            Else
                Return ZWP.ResultsRa(iAtEL, iAltRES)
            End If

        End Function

        ''' <summary>
        ''' Builds the text record for one settings object. Each value is followed by delimiter,
        ''' slots are filled by resource indices, and String.Concat joins them in index order.
        ''' FromString reads nDIV, ElevationStep, LayerCount, DXtol, DXstart and mMin in that
        ''' sequence.
        ''' </summary>
        Public Function ToString(ByRef delimiter As String, ByRef fileVersion As Double) As String
            Dim sa(BinaryResources.GetInt(23) - 1) As String
            sa(BinaryResources.GetInt(1)) = CStr(nDIV)
            sa(BinaryResources.GetInt(0)) = delimiter
            sa(BinaryResources.GetInt(3)) = CStr(ElevationStep)
            sa(BinaryResources.GetInt(2)) = delimiter
            sa(BinaryResources.GetInt(15)) = CStr(LayerCount)
            sa(BinaryResources.GetInt(16)) = delimiter
            sa(BinaryResources.GetInt(17)) = CStr(DXtol)
            sa(BinaryResources.GetInt(18)) = delimiter
            sa(BinaryResources.GetInt(19)) = CStr(DXstart)
            sa(BinaryResources.GetInt(20)) = delimiter
            sa(BinaryResources.GetInt(21)) = CStr(mMin)
            sa(BinaryResources.GetInt(22)) = delimiter

            ToString = String.Concat(sa)

            ' This version threshold must match the one in FromString, or a reader would take the
            ' 3D fields for mMax.
            If fileVersion >= BinaryResources.GetDouble(686) Then
                Dim sa1(BinaryResources.GetInt(24) - 1) As String

                sa1(BinaryResources.GetInt(1)) = ToString
                sa1(BinaryResources.GetInt(0)) = CStr(Is3D)
                sa1(BinaryResources.GetInt(3)) = delimiter
                sa1(BinaryResources.GetInt(2)) = CStr(Width3D)
                sa1(BinaryResources.GetInt(15)) = delimiter
                sa1(BinaryResources.GetInt(16)) = CStr(RC_Side)
                sa1(BinaryResources.GetInt(17)) = delimiter
                sa1(BinaryResources.GetInt(18)) = CStr(UseLimitSVE3D)
                sa1(BinaryResources.GetInt(19)) = delimiter
                sa1(BinaryResources.GetInt(20)) = CStr(UseHwall3D)
                sa1(BinaryResources.GetInt(21)) = delimiter
                sa1(BinaryResources.GetInt(22)) = CStr(Limit3DHP)
                sa1(BinaryResources.GetInt(23)) = delimiter

                ToString = String.Concat(sa1)
            End If

            ' mMax and, for newer versions, IncludeNailsInRes are appended after the delimited
            ' fields, each followed by its own terminator rather than delimiter.
            ToString = ToString & CStr(mMax) & TextDecoder.Decode("", 59681)

            If fileVersion >= BinaryResources.GetDouble(494) Then

                ToString = ToString & CStr(IncludeNailsInRes) & TextDecoder.Decode("", 59681)

            End If

        End Function

        ''' <summary>
        ''' Reads fields in the order ToString wrote them, each call advancing index past the next
        ''' separator. A token that fails CInt, CDbl or CBool throws, and fields already read stay
        ''' changed.
        ''' </summary>
        Public Function FromString(ByRef instr As String, ByRef index As Integer, ByRef delimiter As String, ByRef fileVersion As Double, ByRef tBASE As ProjectInfoHelper.ProjectInfo2) As Object
            nDIV = CInt(UnitConversions.GetTextToCharNew(instr, index, delimiter))
            ElevationStep = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))
            LayerCount = CInt(UnitConversions.GetTextToCharNew(instr, index, delimiter))
            DXtol = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))
            DXstart = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))
            mMin = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))

            If fileVersion >= BinaryResources.GetDouble(686) Then

                Is3D = CBool(UnitConversions.GetTextToCharNew(instr, index, delimiter))
                Width3D = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))
                RC_Side = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))
                UseLimitSVE3D = CBool(UnitConversions.GetTextToCharNew(instr, index, delimiter))
                UseHwall3D = CBool(UnitConversions.GetTextToCharNew(instr, index, delimiter))
                Limit3DHP = CDbl(UnitConversions.GetTextToCharNew(instr, index, delimiter))

            Else
                ' Older files carry no 3D fields, so those fields are reset from tBASE rather than
                ' keeping whatever this object held.
                Reset3D(tBASE)
            End If

            ' mMax and IncludeNailsInRes end at a fixed character rather than at delimiter, as
            ' they are the last tokens of the record.
            mMax = CDbl(UnitConversions.GetTextToCharNew(instr, index, ChrW(BinaryResources.GetInt(24))))
            If fileVersion >= BinaryResources.GetDouble(494) Then
                IncludeNailsInRes = CBool(UnitConversions.GetTextToCharNew(instr, index, ChrW(BinaryResources.GetInt(24))))
            Else
                ' Files below the version threshold get the resource default for
                ' IncludeNailsInRes.
                IncludeNailsInRes = BinaryResources.GetInt(1) <> 0
            End If

        End Function


        ''' <summary>
        ''' Writes a tagged block made of four parts: an opening marker with tag, then the upper
        ''' bound of items (-1 when items is Nothing), then each item's record in index order from
        ''' the resource start index, and finally a closing marker with tag. The collection
        ''' FromString below depends on exactly this layout.
        ''' </summary>
        Public Function ToString(ByRef delimiter As String, ByRef fileVersion As Double, ByRef items() As AnalysisSettings, ByRef tag As String) As String

            Dim iu As Integer = -1
            ToString = TextDecoder.Decode("", 58315) & tag & TextDecoder.Decode("", 58001)
            If items IsNot Nothing Then
                iu = items.GetUpperBound(BinaryResources.GetInt(1))
            End If
            ToString = ToString & iu & TextDecoder.Decode("", 57869)
            If iu >= BinaryResources.GetInt(1) Then
                Dim j As Integer
                For j = BinaryResources.GetInt(1) To iu
                    ToString = ToString & items(j).ToString(delimiter, fileVersion)
                Next
            End If
            ToString = ToString & TextDecoder.Decode("", 60929) & tag & TextDecoder.Decode("", 58001)

        End Function

        ''' <summary>
        ''' Consumes the block written above: it skips the opening token, reads the upper bound
        ''' cMax, builds one new AnalysisSettings per record, and skips the closing token. items is
        ''' cleared first, so a cMax below the start index leaves it Nothing.
        ''' </summary>
        Public Function FromString(ByRef instr As String, ByRef index As Integer, ByRef delimiter As String, ByRef fileVersion As Double, ByRef items() As AnalysisSettings, ByRef tag As String, ByRef tBase As ProjectInfoHelper.ProjectInfo2) As String
            Dim cMax As Integer
            Dim c1 As Integer
            items = Nothing
            UnitConversions.GetTextToCharNew(instr, index, ChrW(BinaryResources.GetInt(24)))
            cMax = CInt(UnitConversions.GetTextToCharNew(instr, index, ChrW(BinaryResources.GetInt(24))))
            If cMax >= BinaryResources.GetInt(1) Then
                For c1 = BinaryResources.GetInt(1) To cMax
                    ' ReDim Preserve copies the array on every pass, so the cost grows with the
                    ' square of the item count.
                    ReDim Preserve items(c1)
                    items(c1) = New AnalysisSettings(tBase)
                    items(c1).FromString(instr, index, delimiter, fileVersion, tBase)
                Next
            End If
            UnitConversions.GetTextToCharNew(instr, index, ChrW(BinaryResources.GetInt(24)))
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME, with ID as an attribute and one child element per
        ''' setting; values pass through CStr and so follow the current culture. Unlike the text
        ''' format, it also writes SVEmaxLIM3D and the increment, search and smoothing options. The
        ''' caller must supply an open writer, and WriteEndElement closes only this element.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef GENNAME As String, ByRef ID As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(CStr(TextDecoder.Decode("", 60637)), ID)

            w.WriteElementString(CStr(TextDecoder.Decode("", 60904)), CStr(nDIV))
            w.WriteElementString(CStr(TextDecoder.Decode("", 60783)), CStr(ElevationStep))
            w.WriteElementString(CStr(TextDecoder.Decode("", 62765)), CStr(DXtol))
            w.WriteElementString(CStr(TextDecoder.Decode("", 57576)), CStr(DXstart))
            w.WriteElementString(CStr(TextDecoder.Decode("", 58639)), CStr(mMin))
            w.WriteElementString(CStr(TextDecoder.Decode("", 59337)), CStr(mMax))
            w.WriteElementString(CStr(TextDecoder.Decode("", 60540)), CStr(Is3D))
            w.WriteElementString(CStr(TextDecoder.Decode("", 61442)), CStr(Width3D))
            w.WriteElementString(CStr(TextDecoder.Decode("", 60304)), CStr(RC_Side))
            w.WriteElementString(CStr(TextDecoder.Decode("", 60231)), CStr(UseLimitSVE3D))
            w.WriteElementString(CStr(TextDecoder.Decode("", 58760)), CStr(UseHwall3D))
            w.WriteElementString(CStr(TextDecoder.Decode("", 59080)), CStr(Limit3DHP))
            w.WriteElementString(CStr(TextDecoder.Decode("", 61187)), CStr(SVEmaxLIM3D))
            w.WriteElementString(CStr(TextDecoder.Decode("", 61214)), CStr(IncludeNailsInRes))
            w.WriteElementString(CStr(TextDecoder.Decode("", 63500)), CStr(InitialIncrementType))
            w.WriteElementString(CStr(TextDecoder.Decode("", 63112)), CStr(StepIncrement))
            w.WriteElementString(CStr(TextDecoder.Decode("", 62179)), CStr(SearchAlgorithm))
            w.WriteElementString(CStr(TextDecoder.Decode("", 57733)), CStr(SmoothingMethod))
            w.WriteEndElement()

        End Sub


    End Class
End Module
