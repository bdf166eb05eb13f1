Partial Module WallAnalysis2
    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ''' <summary>
        ''' Procedure for automatic iteration, in Full routine
        ''' </summary>
        Public Sub AnalyzeActiveSurfaceAutoIterationFull(ByRef Jx As Integer, ByRef WL As SummaryTableBuilder.DesignSection, ByRef US As SoilCodeDefaults.SoilCodeSet, ByRef Ax As Integer, ByRef BLi As BoringHelpers.Boring, ByRef GeoL As List(Of EarthPressure.SoilLayer2), ByRef EQ_Ax As Integer, ByRef FeLi As SlopeStability2.SlopeAnalysis, ByRef txtbox As TextBox, ByRef FV As Integer, ByRef SkipAnalysis As Boolean, ByRef AH() As Double, ByRef dAW() As Double, ByRef D_Lim As Boolean, ByRef FELi_X As Double, ByRef FELi_DX As Double, ByRef _FormMain As HelixPile.FormMainNew, ByRef FLim As Boolean, ByRef Analyzed As Boolean, ByRef SkipFPLim As Boolean, ByRef PassiveFailure As Boolean, ByRef Sa As SurfaceLineModule.SurfaceLine, ByRef Failure_Message As FileUtilities.LogFile, ByRef vBearingLoad As Boolean, ByRef FS As CountryLookup.ProjectModel, Optional globalFSLowerThanTargetFS As Boolean = False, Optional globals_Bearing_Mode As Boolean = False)
            ' Only one of the two side flags is set, from the sign of Ax; every
            ' CustomSurface_HorizontalForce call receives IsPassiveSide, and both flags go to
            ' AUTO_MovePoints.
            Dim IsPassiveSide As Boolean
            Dim IsActiveSide As Boolean
            Dim SlipValue As Double
            Dim SurfaceOK As Boolean
            Dim GeometryOK_echo As Boolean
            Dim InvalidGeometry_temp As Boolean
            Dim SlipPt As SlopeStability2.SlipPoint
            Dim SurfaceFound As Boolean
            Dim Start_Analysis As Boolean
            Dim PointIndex As Integer
            Dim DeltaMoveX As Double
            Dim DeltaMoveY As Double
            Dim RelativeChange As Double
            Dim SavedPoint As GraphDrawing2.DataPoint

            StatusText = ""
            ' CheckFlag goes to every force evaluation and surface examination; DeltaLat goes to
            ' every force evaluation.
            Dim CheckFlag As Boolean = True
            Dim DeltaLat As Double = 0
            ' Ax at or below zero is the active side and above zero the passive side; Ax is also
            ' read as -1 or 1 to pick the direction of the point walk.
            If Ax <= 0 Then
                IsActiveSide = True
            Else
                IsPassiveSide = True
            End If
            ' SideOffset derives from RC_Side and is passed to every force evaluation.
            Dim SideOffset As Double = BinaryResources.GetDouble(9) - RC_Side
            Dim ExamineFlag As Boolean = False
            ' Counts reported improvements; once it exceeds HorizontalForceFailureAtFS the
            ' progress text box is cleared and the count restarts, keeping the log short.
            Dim HorizontalForceCountFailureAtFS As Integer = 0
            Dim HorizontalForceFailureAtFS As Integer = BinaryResources.GetInt(21)
            Dim FX_Final As Double = 0
            Dim FX_Trial As Double = 0
            Dim BSG_Surface As New SurfaceLineModule.SurfaceLine
            Dim Fx_Temp_Max As Double
            Dim x As Integer
            Dim current_message As String
            Dim CSxmin As Double
            Dim CSxmax As Double
            Dim CSymin As Double
            Dim Scope As Double
            Dim Act_Area As Double = SearchLimits.A_act
            Dim Pas_Area As Double = SearchLimits.PassiveArea

            ' DR_Side records the side before any analysis; Ax is later passed ByRef and is saved
            ' and restored around the soil-only analysis.
            DR_Side = Ax

            With SearchLimits
                CSxmin = .CenterX
                CSxmax = CSxmin + .DeltaX
                CSymin = .CenterY
            End With
            Dim CSymax As Double = CSymin + SearchLimits.DeltaZ

            ' Grid spacing of the search box: DeltaX 10 over 5 XSteps gives 2.
            Dim delsx As Double = (CSxmax - CSxmin) / SearchLimits.XSteps
            Dim delsy As Double = (CSymax - CSymin) / SearchLimits.YSteps

            Dim Start_Point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim End_Point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim Extended_Wall_Point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Start_Point.X = SearchLimits.BlockPointStart.X
            Start_Point.Y = SearchLimits.BlockPointStart.Y
            End_Point.X = SearchLimits.BlockPointEnd.X
            End_Point.Y = SearchLimits.BlockPointEnd.Y

            ' Orders the block points so Start_Point has the smaller X: start (12, 3) and end (4,
            ' 1) become start (4, 1) and end (12, 3).
            If SearchLimits.BlockPointEnd.X < SearchLimits.BlockPointStart.X Then
                End_Point.X = SearchLimits.BlockPointStart.X
                End_Point.Y = SearchLimits.BlockPointStart.Y
                Start_Point.X = SearchLimits.BlockPointEnd.X
                Start_Point.Y = SearchLimits.BlockPointEnd.Y
            End If

            ' Rotation is scaled by the same GetDouble(10) / GetDouble(90) ratio the private
            ' ToRadians applies to non-radian angles.
            Dim Beyond_Factor As Double = (SearchLimits.Rotation * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            ' The stage's co flag is cleared at the start of every search, whatever the outcome.
            WL.Walls(0).Stages(Jx).co = False

            ' A negative BL_Ndiv is clamped to zero divisions.
            Dim DivsBeyondWall As Integer = Math.Max(SearchLimits.BL_Ndiv, 0)

            Dim Wall_Point As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim Wall_Point2 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            Dim nXi As Integer = -1

            Dim Beta1 As New SurfaceLineModule.SurfaceLine
            Dim Beta2 As New SurfaceLineModule.SurfaceLine
            Dim Beta3 As New SurfaceLineModule.SurfaceLine

            ' Floored at BinaryResources.GetDouble(240), the same constant later used as SLTOL.
            Dim ZeroForceTolerance As Double = Math.Max(SearchLimits.ForceTolerance / BinaryResources.GetDouble(88), BinaryResources.GetDouble(240))

            Dim XL As Double
            Dim XR As Double
            ' RI = 8 splits each range into eight intervals, so the uniform scans visit nine
            ' pairs: XL from 0 to 8 and XR from 20 down to 12 give (0, 20), (1, 19) … (8, 12).
            ' XR_Delta is negative when AUTO_XRmin is below AUTO_XRmax, moving XR from its maximum
            ' toward its minimum.
            Dim RI As Integer = 8
            Dim XL_Delta As Double
            Dim XR_Delta As Double
            ' Running minimum factor of safety for the fallback scan.
            Dim finalSCmin As Double = BinaryResources.GetDouble(86)
            XL_Delta = (SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / RI
            XR_Delta = (SearchLimits.AUTO_XRmin - SearchLimits.AUTO_XRmax) / RI
            ' Both branches start XL and XR at the middle of their ranges; the seeding scans
            ' overwrite them.
            If Ax <= 0 Then
                XL = 0.5 * (SearchLimits.AUTO_XLmin + SearchLimits.AUTO_XLmax)
                XR = 0.5 * (SearchLimits.AUTO_XRmin + SearchLimits.AUTO_XRmax)
            Else
                XL = 0.5 * (SearchLimits.AUTO_XLmin + SearchLimits.AUTO_XLmax)
                XR = 0.5 * (SearchLimits.AUTO_XRmin + SearchLimits.AUTO_XRmax)
            End If

            Dim FXmax_Temp_Sub As Double
            Dim FXmax_Temp_Sub_old As Double
            Dim Wedge_Surface As SurfaceLineModule.SurfaceLine
            Dim IDn As Integer
            Dim ScopeR As Double
            Dim ScopeL As Double
            Dim DeltaX As Double
            Dim DeltaY As Double
            Dim tmpFX As Double
            Dim DirectionX() As Integer
            Dim DirectionY() As Integer
            Dim PTMax As Integer
            Dim TEMP_DelX() As Double
            Dim TEMP_DelY() As Double
            Dim LastPointIndex As Integer
            Dim StartPoint As Integer
            Dim PointStep As Integer
            Dim Increment As Integer
            Dim PointMoved As Boolean
            Dim SLTOL As Double
            Dim ForceChange As Double
            Dim DeltaLimit As Double
            Dim SurfaceCompleted As Boolean
            Dim NoImprovementCount As Integer
            Dim NoImprovementLimit As Integer
            Dim PassCount As Integer
            Dim ZeroForceIterationLimit As Integer
            Dim RefreshInterval As Integer
            Dim tSystem As DateTime
            Dim PointIterationCounter As Integer
            Dim ReductionCount As Integer

            ' A passive failure skips the search: the supplied surface Sa is evaluated once, with
            ' the caller's globalFSLowerThanTargetFS and globals_Bearing_Mode, which every other
            ' evaluation passes as False, and the result goes straight to BestForce. A zero
            ' SliceWidth is first defaulted to the first support's DeltaX.
            If PassiveFailure Then
                If SearchLimits.SliceWidth = 0 Then
                    SearchLimits.SliceWidth = WL.Supports(0).DeltaX
                End If

                FX_Final = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Sa, D_Lim, FELi_X, FELi_DX, SkipFPLim, globalFSLowerThanTargetFS, globals_Bearing_Mode, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

            Else
                ' Best seed force so far; a candidate replaces it only when it is larger, positive
                ' and not NaN, and the surface that produced it is copied into Beta2.
                FXmax_Temp_Sub = BinaryResources.GetDouble(672)
                FXmax_Temp_Sub_old = FXmax_Temp_Sub
                Wedge_Surface = New SurfaceLineModule.SurfaceLine

                ' Type 0 seeds with evenly spaced endpoint pairs and type 1 with exponentially
                ' spaced ones; any other value seeds nothing, leaving SurfaceFound False so the
                ' fallback scan runs.
                Select Case InitialIncrementType
                    Case 0
                        For x = 0 To RI
                            XL = SearchLimits.AUTO_XLmin + XL_Delta * x
                            XR = SearchLimits.AUTO_XRmax + XR_Delta * x

                            ' A failed custom surface ends the whole Sub after logging, leaving
                            ' BestForce and IsComplete as they were.
                            SurfaceOK = GenerateReasonableTrialCustomSurface(Jx, WL, XL, XR, Beta1, SearchLimits.AUTO_nP, Ax, US, BLi, GeoL, SearchLimits, FLim, FS)

                            If Not SurfaceOK Then
                                current_message = "Failure to generate surfaces on This side, Number: " & Jx & " - Deleted from the input"
                                UnitConversions.ProjectName = current_message
                                UnitConversions.Update_TXTbox(txtbox, current_message)
                                Exit Sub
                            End If

                            FXmax_Temp_Sub = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta1, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                            If Not Double.IsNaN(FXmax_Temp_Sub) Then
                                If FXmax_Temp_Sub > FXmax_Temp_Sub_old And FXmax_Temp_Sub > 0 Then
                                    Beta1.Copy(Beta1, Beta2)
                                    FXmax_Temp_Sub_old = FXmax_Temp_Sub
                                    'Store the surface
                                    SurfaceFound = True
                                End If
                            End If

                            'These are generated as active surfaces regardless so there is no need to specify that.
                            If GenerateReasonableTrialSurfaceWedge(Jx, WL, XL, XR, Wedge_Surface, SearchLimits.AUTO_nP, Ax, US, BLi, GeoL, SearchLimits, FLim, FS) Then

                                ' A wedge trial on the same XL and XR competes with the custom
                                ' surface; if no wedge can be generated the pair simply
                                ' contributes the custom result, whereas a custom failure ends the
                                ' Sub.
                                FXmax_Temp_Sub = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Wedge_Surface, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                                If Not Double.IsNaN(FXmax_Temp_Sub) Then
                                    If FXmax_Temp_Sub > FXmax_Temp_Sub_old And FXmax_Temp_Sub > 0 Then
                                        Beta1.Copy(Wedge_Surface, Beta2)
                                        FXmax_Temp_Sub_old = FXmax_Temp_Sub
                                        'Store the surface
                                        SurfaceFound = True
                                    End If
                                End If

                            End If

                        Next
                    Case 1
                        'Exponential increment
                        Dim PointLst As New List(Of Double)
                        Dim PointRst As New List(Of Double)
                        ' Factor scales the range into growing steps: with Factor times range 0.5
                        ' and StepIncrement 2 the steps are 0.5, 1, 2, 4 …, so active XL runs
                        ' XLmax, XLmax - 0.5, XLmax - 1.5, XLmax - 3.5 … while XR stays at XRmax.
                        ' Both lists end with RI + 1 entries, filled in order so index x - 1
                        ' always exists.
                        Dim Factor As Double = GeometryHelpers.ExponentialSegmentFactorLength(RI, StepIncrement)
                        Dim factorL As Double
                        Dim baseXXL As Double

                        'Exponential increment of X value from base point
                        If Ax <= 0 Then
                            factorL = Factor * (SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin)
                            Scope = factorL
                            PointLst.Add(SearchLimits.AUTO_XLmax)
                            PointRst.Add(SearchLimits.AUTO_XRmax)
                            For x = 1 To RI
                                Scope = factorL * StepIncrement ^ (x - 1)
                                PointLst.Add(PointLst(x - 1) - Scope)
                                PointRst.Add(SearchLimits.AUTO_XRmax)
                            Next
                        Else
                            'This is in reverse for passive earth at present
                            baseXXL = Factor * (SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin)
                            ' Passive seeding mirrors this: XL stays at AUTO_XLmin while XR grows
                            ' from AUTO_XRmin by the same kind of steps.
                            Scope = baseXXL
                            PointLst.Add(SearchLimits.AUTO_XLmin)
                            PointRst.Add(SearchLimits.AUTO_XRmin)
                            For x = 1 To RI
                                Scope = baseXXL * StepIncrement ^ (x - 1)
                                PointRst.Add(PointRst(x - 1) + Scope)
                                PointLst.Add(SearchLimits.AUTO_XLmin)
                            Next
                        End If

                        ' Seeds are tried in list order with the same custom-then-wedge evaluation
                        ' and the same exit on a failed custom surface as the uniform scan.
                        For x = 0 To PointLst.Count - 1

                            XL = PointLst(x)
                            XR = PointRst(x)

                            SurfaceOK = GenerateReasonableTrialCustomSurface(Jx, WL, XL, XR, Beta1, SearchLimits.AUTO_nP, Ax, US, BLi, GeoL, SearchLimits, FLim, FS)

                            If Not SurfaceOK Then
                                current_message = "Failure to generate surfaces on This side, Number: " & Jx & " - Deleted from the input"
                                UnitConversions.ProjectName = current_message
                                UnitConversions.Update_TXTbox(txtbox, current_message)
                                Exit Sub
                            End If

                            FXmax_Temp_Sub = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta1, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                            If Not Double.IsNaN(FXmax_Temp_Sub) Then
                                If FXmax_Temp_Sub > FXmax_Temp_Sub_old And FXmax_Temp_Sub > 0 Then
                                    'A surface was successfully created
                                    Beta1.Copy(Beta1, Beta2)
                                    FXmax_Temp_Sub_old = FXmax_Temp_Sub
                                    SurfaceFound = True
                                End If
                            End If

                            'These are generated as active surfaces regardless so there is no need to specify that.
                            If GenerateReasonableTrialSurfaceWedge(Jx, WL, XL, XR, Wedge_Surface, SearchLimits.AUTO_nP, Ax, US, BLi, GeoL, SearchLimits, FLim, FS) Then

                                FXmax_Temp_Sub = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Wedge_Surface, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                                If Not Double.IsNaN(FXmax_Temp_Sub) Then
                                    If FXmax_Temp_Sub > FXmax_Temp_Sub_old And FXmax_Temp_Sub > 0 Then
                                        'A surface was successfully created
                                        Beta1.Copy(Wedge_Surface, Beta2)
                                        FXmax_Temp_Sub_old = FXmax_Temp_Sub
                                        SurfaceFound = True
                                    End If
                                End If
                            End If
                        Next
                End Select

                ' Fallback when no seed gave a positive force: the uniform pairs are ranked by
                ' factor of safety from AnalyzeSlopeStabilityCaseSoilOnly, keeping the lowest; an
                ' analysis that throws sets HasResult False so that pair is ignored.
                If Not SurfaceFound Then
                    For x = 0 To RI
                        XL = SearchLimits.AUTO_XLmin + XL_Delta * x
                        XR = SearchLimits.AUTO_XRmax + XR_Delta * x
                        SurfaceOK = GenerateReasonableTrialCustomSurface(Jx, WL, XL, XR, Beta1, SearchLimits.AUTO_nP, Ax, US, BLi, GeoL, SearchLimits, FLim, FS)

                        If Not SurfaceOK Then
                            current_message = "Failure to generate surfaces on This side, Number: " & Jx & " - Deleted from the input"
                            UnitConversions.ProjectName = current_message
                            UnitConversions.Update_TXTbox(txtbox, current_message)
                            Exit Sub
                        End If

                        Try
                            AnalyzeSlopeStabilityCaseSoilOnly(Jx, WL, US, Ax, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta1, D_Lim, FELi_X, FELi_DX, True, False, 0, 0, 0, 0, Failure_Message, vBearingLoad, FS)
                        Catch ex As Exception
                            HasResult = False
                        End Try

                        If HasResult AndAlso Not Double.IsNaN(FactorOfSafety) AndAlso FactorOfSafety < finalSCmin Then
                            finalSCmin = FactorOfSafety
                            Beta1.Copy(Beta1, Beta2)
                            SurfaceFound = True
                        End If
                    Next
                Else
                    Beta1.Copy(Beta1, Beta2)
                End If

                ' With still no surface, the jump to Final_End leaves BestForce and IsComplete
                ' untouched.
                If Not SurfaceFound Then GoTo Final_End

                ' Ax is passed ByRef to the soil-only analysis, so it is held in IDn and restored;
                ' analysing Beta2 sets finalSCmin and prepares the baseline force.
                IDn = Ax
                AnalyzeSlopeStabilityCaseSoilOnly(Jx, WL, US, Ax, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta2, D_Lim, FELi_X, FELi_DX, True, False, 0, 0, 0, 0, Failure_Message, vBearingLoad, FS)
                Ax = IDn
                finalSCmin = FactorOfSafety

                Fx_Temp_Max = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta2, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                ' A NaN baseline is reset to 0 because every comparison with NaN is False, so no
                ' candidate could ever replace it.
                If Double.IsNaN(Fx_Temp_Max) Then Fx_Temp_Max = 0

                ' A non-positive AUTO_DXi is replaced by BinaryResources.GetDouble(9).
                If SearchLimits.AUTO_DXi <= 0 Then SearchLimits.AUTO_DXi = BinaryResources.GetDouble(9)

                ' Grid steps for the endpoint scan: the active side divides the XL range by
                ' GetDouble(60) and the XR range by GetDouble(15); the passive side swaps those
                ' divisors and caps both steps at AutoIncrement.
                If Ax <= 0 Then
                    DeltaX = Math.Abs(SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / BinaryResources.GetDouble(60)
                    DeltaY = Math.Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / BinaryResources.GetDouble(15)
                Else
                    DeltaX = Math.Min(Math.Abs(SearchLimits.AUTO_XLmax - SearchLimits.AUTO_XLmin) / BinaryResources.GetDouble(15), AutoIncrement)
                    DeltaY = Math.Min(Math.Abs(SearchLimits.AUTO_XRmax - SearchLimits.AUTO_XRmin) / BinaryResources.GetDouble(60), AutoIncrement)
                End If
                tmpFX = Fx_Temp_Max
                ' A non-positive step is replaced because a For loop with Step 0 never advances,
                ' and a step of the wrong sign would skip the scan.
                If DeltaY <= 0 Then DeltaY = BinaryResources.GetDouble(9)
                If DeltaX <= 0 Then DeltaX = BinaryResources.GetDouble(9)

                ' Full endpoint grid: XL walks down from AUTO_XLmax and XR up from AUTO_XRmin, and
                ' a pair is examined only when SurfacePointIsWithinActiveWall is negative for both
                ' ends. ExamineSlidingSurfaceToExistingAutoActive returns the pair's force through
                ' tmpFX, and only a larger, valid, non-NaN value becomes the new best.
                For ScopeL = SearchLimits.AUTO_XLmax To SearchLimits.AUTO_XLmin Step -DeltaX
                    XL = ScopeL
                    For ScopeR = SearchLimits.AUTO_XRmin To SearchLimits.AUTO_XRmax Step DeltaY
                        XR = ScopeR
                        If SurfacePointIsWithinActiveWall(XL, Jx, WL) < 0 And SurfacePointIsWithinActiveWall(XR, Jx, WL) < 0 Then
                            SurfaceOK = ExamineSlidingSurfaceToExistingAutoActive(Jx, Fx_Temp_Max, Beta1, XL, XR, WL, US, Ax, BLi, GeoL, SearchLimits, EQ_Ax, FV, SkipAnalysis, AH, dAW, D_Lim, FELi_X, FELi_DX, SlipPt, SlipValue, Wall_Point, Wall_Point2, Act_Area, Pas_Area, GeometryOK_echo, Extended_Wall_Point, InvalidGeometry_temp, IsPassiveSide, tmpFX, SkipFPLim, ExamineFlag, CheckFlag, Is3D, Width3D, FS)

                            If tmpFX > Fx_Temp_Max And SurfaceOK AndAlso Not Double.IsNaN(tmpFX) Then
                                Fx_Temp_Max = tmpFX
                                ' The best value is updated before this block, so an exception
                                ' from progress display or the form is ignored without undoing the
                                ' improvement.
                                Try
                                    Start_Analysis = True
                                    Beta1.Copy(Beta1, Beta2)
                                    HorizontalForceCountFailureAtFS += 1
                                    If HorizontalForceCountFailureAtFS > HorizontalForceFailureAtFS Then
                                        If Not txtbox Is Nothing Then
                                            txtbox.Text = ""
                                        End If
                                        HorizontalForceCountFailureAtFS = 0
                                    End If
                                    current_message = "(" & Math.Round(XL, 3) & ", " & Math.Round(XR, 3) & ")   FX:  " & Math.Round(tmpFX, 3) & WL.ProjectInfo.b & " Next Step..."
                                    UnitConversions.Update_TXTbox(txtbox, current_message)
                                    ' Lets the main form draw the current best surface while the
                                    ' search continues.
                                    If _FormMain IsNot Nothing Then _FormMain.SetTemporarySurfaceForAutoIteration(Me)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                Next

                ' If the grid improved on the seed, this analyzer's results and slices go to FeLi
                ' and Beta2 is copied back into Beta1, so the point walk starts from the grid's
                ' best surface.
                If Start_Analysis Then
                    Copy(Me, FeLi)
                    CopySlices(Me, FeLi)
                    SlipPt.IsSelected = True
                    Beta2.Copy(Beta2, Beta1)
                End If

                For ScopeL = SearchLimits.AUTO_XLmax To SearchLimits.AUTO_XLmin Step -DeltaX
                    If SurfacePointIsWithinActiveWall(XL, Jx, WL) < 0 And SurfacePointIsWithinActiveWall(XR, Jx, WL) < 0 Then
                        SurfaceOK = ExamineSlidingSurfaceToExistingAutoActive(Jx, Fx_Temp_Max, Beta1, XL, XR, WL, US, Ax, BLi, GeoL, SearchLimits, EQ_Ax, FV, SkipAnalysis, AH, dAW, D_Lim, FELi_X, FELi_DX, SlipPt, SlipValue, Wall_Point, Wall_Point2, Act_Area, Pas_Area, GeometryOK_echo, Extended_Wall_Point, InvalidGeometry_temp, IsPassiveSide, tmpFX, SkipFPLim, ExamineFlag, CheckFlag, Is3D, Width3D, FS)

                        ' Same acceptance rule and progress reporting as the grid above.
                        If tmpFX > Fx_Temp_Max And SurfaceOK AndAlso Not Double.IsNaN(tmpFX) Then
                            Fx_Temp_Max = tmpFX
                            Try
                                Start_Analysis = True
                                Beta1.Copy(Beta1, Beta2)
                                current_message = "(" & Math.Round(XL, 3) & ", " & Math.Round(XR, 3) & ")   FX:  " & Math.Round(tmpFX, 3) & WL.ProjectInfo.b & " Next Step..."
                                HorizontalForceCountFailureAtFS += 1
                                If HorizontalForceCountFailureAtFS > HorizontalForceFailureAtFS Then
                                    If Not txtbox Is Nothing Then
                                        txtbox.Text = ""
                                    End If
                                    HorizontalForceCountFailureAtFS = 0
                                End If
                                UnitConversions.Update_TXTbox(txtbox, current_message)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next

                ' Direction tables of GetInt(20) entries come from AUTO_SetDirectionVectors; the
                ' per-point step arrays match Beta2's point count. The Y steps of both end points
                ' are zeroed here, and their vertical move is forced to zero again inside the
                ' loop.
                DirectionX = New Integer(BinaryResources.GetInt(20) - 1) {}
                DirectionY = New Integer(BinaryResources.GetInt(20) - 1) {}
                AUTO_SetDirectionVectors(DirectionX, DirectionY)
                PTMax = Beta2.Points.GetUpperBound(0)
                TEMP_DelX = New Double(PTMax) {}
                TEMP_DelY = New Double(PTMax) {}
                AUTO_PassInitialDeltas(TEMP_DelX, TEMP_DelY, SearchLimits)
                TEMP_DelY(0) = 0
                TEMP_DelY(PTMax) = 0
                PointStep = 1
                Increment = 0
                ' SLTOL is the relative force change accepted as convergence; DeltaLimit, from
                ' BestForceValue, is the size a point's step must exceed to keep growing and is
                ' checked by AUTO_DXiCheckTolerance.
                SLTOL = BinaryResources.GetDouble(240)
                LastPointIndex = Beta1.Points.GetUpperBound(0)
                DeltaLimit = BestForceValue

                ' Sets the walk direction. For Ax = -1 the last point's steps are zeroed and the
                ' first advance lands on LastPointIndex - 1; for Ax = 1 PointIndex starts at -1,
                ' so the first advance lands on index 0, whose steps were zeroed. Other Ax values
                ' keep PointIndex at 0 with step 1, and the clamps inside the loop do not apply to
                ' them.
                Select Case Ax
                    Case -1
                        PointIndex = LastPointIndex
                        PointStep = -1
                        TEMP_DelX(PointIndex) = 0
                        TEMP_DelY(PointIndex) = 0
                    Case 1
                        PointIndex = -1
                        PointStep = 1
                        TEMP_DelX(0) = 0
                        TEMP_DelY(0) = 0
                End Select

                ' StartPoint remembers where the walk began, so each completed pass restarts
                ' there.
                StartPoint = PointIndex
                ' Increment is compared with 8 below: under 8 more directions remain for the
                ' current point, and 8 means they are used up.
                Increment = 6
                ' The iteration cap is at least BinaryResources.GetInt(1382), raised by
                ' AUTO_MaxIter when that is larger.
                Dim Max_Pnt_Iterations As Integer = Math.Max(BinaryResources.GetInt(1382), SearchLimits.AUTO_MaxIter)
                NoImprovementCount = 0
                NoImprovementLimit = BinaryResources.GetInt(37)
                PassCount = 0
                ZeroForceIterationLimit = BinaryResources.GetInt(45)
                ' The baseline is scaled by GetDouble(247) before the walk, so the first trial
                ' competes against the scaled value rather than the grid result.
                Fx_Temp_Max *= BinaryResources.GetDouble(247)
                SLTOL = BinaryResources.GetDouble(240)
                ' RefreshInterval, measured from tSystem by TimeFromStartExceedsLimit, throttles
                ' form refreshes during progress reports.
                RefreshInterval = BinaryResources.GetInt(65)
                tSystem = Now
                PointIterationCounter = 0
                ReductionCount = 0

                ' Each iteration moves one point of Beta2 and evaluates the surface; the body is
                ' inside Try, so an exception ends that iteration silently and the loop goes on
                ' with the next nXi.
                For nXi = 1 To Max_Pnt_Iterations
                    Try
                        SurfaceOK = False
                        If nXi <= 0 Then GoTo EvaluateSurface

                        ' With no positive force after ZeroForceIterationLimit iterations, the
                        ' search stops with a final force of 0.
                        If nXi > ZeroForceIterationLimit And Fx_Temp_Max <= 0 Then
                            FX_Final = 0
                            Exit For
                        End If

                        PointIterationCounter = 0
' Advances to the next point in the walk direction, clamped to the first or last index so it stays
' inside the point array.
NextPoint:
                        PointIndex = PointIndex + PointStep

                        Select Case Ax
                            Case -1
                                PointIndex = Math.Max(PointIndex, 0)
                            Case 1
                                PointIndex = Math.Min(PointIndex, LastPointIndex)
                        End Select

                        ' Move sizes are the magnitudes of the point's stored steps through
                        ' AUTO_ReturnNormalDelta; the point's position is kept in SavedPoint so a
                        ' move that does not raise the force can be undone.
                        DeltaMoveX = Math.Abs(AUTO_ReturnNormalDelta(TEMP_DelX(PointIndex)))
                        DeltaMoveY = Math.Abs(AUTO_ReturnNormalDelta(TEMP_DelY(PointIndex)))
                        If PointIndex = 0 Or PointIndex = PTMax Then DeltaMoveY = 0
                        SavedPoint = Beta2.Points(PointIndex)
MovePoint:
                        PointMoved = False
                        AUTO_MovePoints(Beta2, WL, Jx, PointIndex, DeltaMoveX, DeltaMoveY, SearchLimits, DirectionX, DirectionY, Increment, PointMoved, AH, dAW, SavedPoint, IsPassiveSide, ReferencePoint.Y, IsActiveSide, ReferencePoint.Y, FS)

                        ' While directions remain, a moved point is moved again without
                        ' evaluation: with NoImprovementLimit L, moves 1 to L loop straight back,
                        ' move L + 1 uses the first reduction, and move L + 2 falls through to
                        ' evaluation. An unmoved point goes straight to evaluation.
                        If PointMoved Then
                            If Increment < 8 Then
                                PointIterationCounter += 1
                                If PointIterationCounter <= NoImprovementLimit Then GoTo MovePoint
                                ReductionCount += 1
                                If ReductionCount < 2 Then GoTo MovePoint
                            Else
                                ' With directions used up, the end point where the walk began ends
                                ' the iteration; otherwise the walk skips ahead up to L points,
                                ' then enlarges DeltaMoveX by GetDouble(43), floored at
                                ' GetDouble(9), halves the counter and allows one more round.
                                Select Case Ax
                                    Case -1
                                        If PointIndex = LastPointIndex Then Continue For
                                    Case 1
                                        If PointIndex = 0 Then Continue For
                                End Select
                                PointIterationCounter += 1
                                If PointIterationCounter <= NoImprovementLimit Then GoTo NextPoint
                                DeltaMoveX = Math.Max(DeltaMoveX * BinaryResources.GetDouble(43), BinaryResources.GetDouble(9))
                                PointIterationCounter = CInt(PointIterationCounter * 0.5)
                                ReductionCount += 1
                                If ReductionCount < 2 Then GoTo NextPoint
                            End If
                        End If

' All move paths meet here; the counters restart so the next point gets a fresh allowance.
EvaluateSurface:
                        PointIterationCounter = 0
                        ReductionCount = 0

                        FX_Trial = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta2, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)

                        If Not Double.IsNaN(FX_Trial) Then
                            ' Stagnation stop, checked before the new trial is compared: after
                            ' NoImprovementLimit trials in a row without a gain, the best force so
                            ' far is final and the results go to FeLi. With SkipFPLim,
                            ' ActiveForce2 is recomputed on Beta1 with that option off and
                            ' CognitiveCoefficient keeps the difference; otherwise ActiveForce2 is
                            ' the final force and the coefficient 0.
                            If NoImprovementCount >= NoImprovementLimit Then
                                FX_Final = Fx_Temp_Max
                                Copy(Me, FeLi)
                                CopySlices(Me, FeLi)
                                IsSolutionFound = True
                                If SkipFPLim Then
                                    Me.ActiveForce2 = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta1, D_Lim, FELi_X, FELi_DX, False, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)
                                    Me.CognitiveCoefficient = FX_Final - Me.ActiveForce2
                                Else
                                    Me.ActiveForce2 = FX_Final
                                    Me.CognitiveCoefficient = 0
                                End If
                                Exit For
                            End If

                            ' A gain resets the stagnation count and records its size for the
                            ' relative convergence test.
                            If FX_Trial > Fx_Temp_Max Then
                                NoImprovementCount = 0
                                ForceChange = Math.Abs(FX_Trial - Fx_Temp_Max)
                                current_message = "Failure to generate surfaces on This side, Number: " & Jx & "" & Math.Round(FX_Trial, 4) & WL.ProjectInfo.b & " Next Step..."
                                Slices.GetUpperBound(0)
                                UnitConversions.ProjectName = current_message
                                Try
                                    ' Progress is shown only when the gain shows at four decimals
                                    ' and Analyzed is set; form refreshes are throttled, and
                                    ' display failures are ignored.
                                    If Math.Round(FX_Trial, 4) > Math.Round(Fx_Temp_Max, 4) And Analyzed Then
                                        HorizontalForceCountFailureAtFS += 1
                                        If HorizontalForceCountFailureAtFS > HorizontalForceFailureAtFS Then
                                            If Not txtbox Is Nothing Then
                                                txtbox.Text = ""
                                            End If
                                            HorizontalForceCountFailureAtFS = 0
                                        End If
                                        UnitConversions.Update_TXTbox(txtbox, current_message)
                                        If _FormMain IsNot Nothing Then
                                            _FormMain.SetTemporarySurfaceForAutoIteration(Me)
                                            If TimeFromStartExceedsLimit(tSystem, RefreshInterval) Then
                                                _FormMain.Refresh()
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try

                                ' In this branch FX_Trial exceeds Fx_Temp_Max, so the comparison
                                ' below always holds and FeLi receives the improved analysis with
                                ' its side.
                                FX_Final = Fx_Temp_Max
                                If Fx_Temp_Max <= FX_Trial Then
                                    Copy(Me, FeLi)
                                    CopySlices(Me, FeLi)
                                    FeLi.DR_Side = Ax
                                End If
                                If nXi = 0 Then Continue For
                                ' Gain relative to the previous best: 100 to 100.5 gives 0.005.
                                ' With a non-positive previous best, RelativeChange keeps its last
                                ' value, initially 0.
                                If Fx_Temp_Max > 0 Then
                                    RelativeChange = Math.Abs(ForceChange / Fx_Temp_Max)
                                End If
                                FX_Final = FX_Trial

                                ' Convergence needs a relative gain within SLTOL, a positive force
                                ' and AUTO_DXiCheckTolerance passing on the step arrays against
                                ' DeltaLimit.
                                If RelativeChange <= SLTOL And FX_Final > 0 AndAlso AUTO_DXiCheckTolerance(TEMP_DelX, TEMP_DelY, DeltaLimit) Then
                                    If _FormMain IsNot Nothing Then _FormMain.Refresh()
                                    SurfaceOK = True
                                    FX_Final = FX_Trial
                                    Copy(Me, FeLi)
                                    CopySlices(Me, FeLi)
                                    IsSolutionFound = True
                                    ' Vertical offset by unit system: GetDouble(85), or
                                    ' GetDouble(43) when UnitSystem exceeds 1. WallSpacing is then
                                    ' set from the first and last slices on the side given by Ax,
                                    ' with Y the higher of the last slice's right surface and the
                                    ' first slice's Eta, plus this offset.
                                    Scope = BinaryResources.GetDouble(85)
                                    If WL.ProjectInfo.UnitSystem > 1 Then
                                        Scope = BinaryResources.GetDouble(43)
                                    End If
                                    Select Case Ax
                                        Case -1
                                            WL.Walls(0).Stages(Jx).WallSpacing.X = Slices(Slices.GetUpperBound(0)).RightX - BinaryResources.GetDouble(1) * (Slices(Slices.GetUpperBound(0)).RightX - -Slices(0).LeftX)
                                            WL.Walls(0).Stages(Jx).WallSpacing.Y = Math.Max(Slices(Slices.GetUpperBound(0)).RightSurfaceY, Slices(0).Eta) + Scope
                                        Case 1
                                            WL.Walls(0).Stages(Jx).WallSpacing.X = Slices(0).LeftX + BinaryResources.GetDouble(1) * (Slices(Slices.GetUpperBound(0)).RightX - -Slices(0).LeftX)
                                            WL.Walls(0).Stages(Jx).WallSpacing.Y = Math.Max(Slices(Slices.GetUpperBound(0)).RightSurfaceY, Slices(0).Eta) + Scope
                                    End Select
                                    ' Same ActiveForce2 and CognitiveCoefficient split as the
                                    ' stagnation stop, but recomputed on Beta2.
                                    If SkipFPLim Then
                                        Me.ActiveForce2 = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta2, D_Lim, FELi_X, FELi_DX, False, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)
                                        Me.CognitiveCoefficient = FX_Final - Me.ActiveForce2
                                    Else
                                        Me.ActiveForce2 = FX_Final
                                        Me.CognitiveCoefficient = 0
                                    End If
                                    Exit For
                                End If

                                ' A step above DeltaLimit grows by the distance the point actually
                                ' moved: a step of 0.5 after a move of 0.3 becomes 0.8, so
                                ' productive points take longer strides.
                                If TEMP_DelX(PointIndex) > DeltaLimit Then
                                    TEMP_DelX(PointIndex) += Math.Abs(Beta2.Points(PointIndex).X - SavedPoint.X)
                                End If
                                If TEMP_DelY(PointIndex) > DeltaLimit Then
                                    TEMP_DelY(PointIndex) += Math.Abs(Beta2.Points(PointIndex).Y - SavedPoint.Y)
                                End If
                                Increment = 0

                                ' Wraps the walk: for Ax = -1, index 0 becomes PTMax so the next
                                ' advance lands on PTMax - 1; for Ax = 1, PTMax becomes 0 and the
                                ' next advance lands on 1.
                                Select Case Ax
                                    Case -1
                                        If PointIndex = 0 Then PointIndex = PTMax
                                    Case 1
                                        If PointIndex = PTMax Then PointIndex = 0
                                End Select
                                ' The trial becomes the new baseline and the next iteration
                                ' starts.
                                Fx_Temp_Max = FX_Trial
                                Continue For
                            End If

                            ' A trial without a gain counts toward the stagnation stop and the
                            ' point is restored; once all directions are used, the point's steps
                            ' are halved.
                            NoImprovementCount += 1
                            If nXi = 0 Then Continue For
                            Beta2.Points(PointIndex) = SavedPoint
                            If Increment = 8 Then
                                TEMP_DelX(PointIndex) *= 0.5
                                TEMP_DelY(PointIndex) *= 0.5
                            End If
                        End If

                        ' Directions remain, so the same point is tried again within this
                        ' iteration.
                        If Increment <> 8 Then GoTo MovePoint

                        ' A pass ends when the walk reaches its last index (0 for Ax = -1,
                        ' LastPointIndex for Ax = 1), and the index returns to StartPoint.
                        PassCount += 1
                        SurfaceCompleted = False
                        Select Case Ax
                            Case -1
                                If PointIndex = 0 Then
                                    PointIndex = StartPoint
                                    SurfaceCompleted = True
                                End If
                            Case 1
                                If PointIndex = LastPointIndex Then
                                    PointIndex = StartPoint
                                    SurfaceCompleted = True
                                End If
                        End Select

                        If SurfaceCompleted Then
                            ' AUTO_ExtrapolateSurface builds Beta3 from the previous pass surface
                            ' Beta1 and the current Beta2; if Beta3 gives a larger, non-NaN force
                            ' than the last trial it becomes the working surface and baseline.
                            ' Beta2 is then saved as Beta1, the reference for the next pass.
                            If AUTO_ExtrapolateSurface(Beta1, Beta2, Beta3, AH, dAW) Then
                                Dim FX_Extrapolated As Double = CustomSurface_HorizontalForce(IsPassiveSide, True, DeltaLat, Jx, WL, US, BLi, GeoL, SearchLimits, SlipPt, SlipValue, EQ_Ax, FV, AH, dAW, SkipAnalysis, Beta3, D_Lim, FELi_X, FELi_DX, SkipFPLim, False, False, 0, 0, 0, CheckFlag, True, Is3D, Width3D, ApplyCorrection, CenterRadius, SideOffset, IncludeNailsInRes, FS)
                                If Not Double.IsNaN(FX_Extrapolated) And Not Double.IsNaN(FX_Trial) AndAlso FX_Extrapolated > FX_Trial Then
                                    Fx_Temp_Max = FX_Extrapolated
                                    Copy(Me, FeLi)
                                    CopySlices(Me, FeLi)
                                    FeLi.DR_Side = Ax
                                    Beta3.Copy(Beta3, Beta2)
                                End If
                            End If
                            Beta2.Copy(Beta2, Beta1)
                        End If
                        Increment = 0
                    Catch ex As Exception
                    End Try
                Next
            End If

            ' Reached after the walk or the passive-failure evaluation. With SkipFPLim the result
            ' is ActiveForce2, which the passive-failure path does not set in this call, so it
            ' keeps its earlier value there; negatives are clamped to 0 and IsComplete is set only
            ' on this path.
            BestForce = FX_Final

            If SkipFPLim Then
                BestForce = Me.ActiveForce2
            End If

            If BestForce < 0 Then BestForce = 0
            IsComplete = True

' Target of the no-surface jump; no result field is updated after it.
Final_End:
        End Sub

    End Class

End Module
