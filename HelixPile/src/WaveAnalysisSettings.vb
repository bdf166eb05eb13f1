Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings



        Public Const FlowStageOne As Integer = 1
        Public Const FlowStageTwo As Integer = 2


        ''' <summary>
        ''' Sets the properties for the Wave Climate (shared between Goda and SainFlou).
        ''' </summary>
        Public Sub SetSainFlouValues(ByRef pitop As Double, ByRef DataSetX As StageListHelpers.StageSettings, ByRef MyPrj As SummaryTableBuilder.DesignSection, ByRef WaterfaceID As Integer, ByRef j As Integer, ByRef Rbase2 As Double, ByRef HshoreAfter As Double, _
                                ByRef DepthScour As Double, ByRef Rvert_toe As Double, ByRef Xpion_before As Double, ByRef directurvale As Double, ByRef ho As Double, ByRef Ztop As Double, _
                                ByRef fl2 As Double, ByRef p_top As Double, ByRef MyDoc As FormulaFormatting.FractionBuilder, _
                                ByVal n As Integer, ByRef pstat As Double, ByRef MySurf As CountryLookup.ProjectModel)

            ' The section heading goes to the stage's own XML output (DataSetX.MyXML), while later
            ' formula lines go to MyDoc; Return_Hinc below also writes its incident-height line to
            ' that same XML output.
            DataSetX.MyXML.Add_SimpleText("STATIC WATER PRESSURES")

            ' Hinc comes from Return_Hinc, which picks the design height according to
            ' Hdesign_Option, so every pressure that follows scales with that choice.
            Dim Hinc As Double = Return_Hinc(DataSetX.MyXML, MyPrj.ProjectInfo)
            ' Rvert_hbph is read from the class-level WaveHeight and is passed to Return_po in two
            ' argument positions.
            Dim Rvert_hbph As Double = WaveHeight

            ' ewheight multiplies Rbase2 to set how far from the structure the shoreline reference
            ' point is placed.
            Dim ewheight As Double = BinaryResources.GetDouble(101)

            Dim Rdis_Shoreline As Double


            ' When Side is -1 the reference point lies left of the wall by ewheight * Rbase2 and
            ' is clamped to the first left-surface point; otherwise it lies right of the first
            ' right-surface point and is clamped to GetRightXLimit. Example: wall X 50, ewheight
            ' 2, Rbase2 10 gives 30, and if LeftSurface(0).X is 35 the result becomes 35.
            If Side = -1 Then
                Rdis_Shoreline = MyPrj.Walls(j).MyWall.X - ewheight * Rbase2
                Rdis_Shoreline = Math.Max(Rdis_Shoreline, DataSetX.LeftSurface(0).X)
            Else
                Rdis_Shoreline = DataSetX.RightSurface(0).X + ewheight * Rbase2
                Rdis_Shoreline = Math.Min(Rdis_Shoreline, DataSetX.GetRightXLimit)
            End If
            ' Rdwf is the elevation of the surface selected by WaterfaceID at the reference point,
            ' computed with the project and surface model.
            Dim Rdwf As Double = SurfaceCalculations.Y_SurfaceGeneral(WaterfaceID, Rdis_Shoreline, MyPrj, MySurf)

            Dim Hbase As Double = DepthScour
            ' Hbase is the vertical distance from HshoreAfter down to that surface elevation; for
            ' example HshoreAfter 5.0 and Rdwf 1.5 give Hbase 3.5.
            Hbase = HshoreAfter - Rdwf

            ' These report lines show the reference point, its surface elevation and Hbase, each
            ' rounded to GetInt(2) digits, with unit text taken from ProjectInfo.Panel.
            MyDoc.Add_SimpleText(TextDecoder.Decode("", 61251))
            MyDoc.Add_SimpleEqual(TextDecoder.Decode("", 58645), TextDecoder.Decode("", 57775), CStr(Math.Round(Rdis_Shoreline, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel)
            MyDoc.Add_SimpleEqual(TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60101), CStr(Math.Round(Rdwf, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel & TextDecoder.Decode("", 60695))
            MyDoc.Add_SimpleEqual(TextDecoder.Decode("", 59630), TextDecoder.Decode("", 60252), CStr(Math.Round(Hbase, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel & TextDecoder.Decode("", 58180))


            Dim p1 As Double
            Dim py As Double

            ' p1 is Hinc divided by a stored divisor and is written to the report as a product
            ' line.
            p1 = Hinc / BinaryResources.GetDouble(11)
            MyDoc.Add_TwoParameterMultiply(TextDecoder.Decode("", 58855), TextDecoder.Decode("", 62867), TextDecoder.Decode("", 61890), "", TextDecoder.Decode("", 63588), TextDecoder.Decode("", 62673), CStr(Math.Round(p1, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel)

            ' hoValue depends on DesignMethod and on Hbase, so it is computed before the
            ' method-specific branch that consumes it.
            Dim hoValue As Double = Return_ho(DesignMethod, Hinc, Hbase, Rvert_hbph, Rbase2, MyDoc, DepthScour, MyPrj.ProjectInfo)

            ' poValue is computed once here and is later reused both as the Ztop output and as an
            ' input to the seaward bottom pressure.
            Dim poValue As Double = Return_po(DesignMethod, pitop, Rvert_hbph, Hinc, DepthScour, Rvert_hbph, Rbase2, MyDoc, MyPrj.ProjectInfo)

            ' DesignMethod decides how py is obtained: one case uses a direct product, while the
            ' other two both call SainFlou_p1_Alt and differ only in the heading written before
            ' it.
            Select Case DesignMethod
                Case BinaryResources.GetInt(3)
                    ' Example: pitop 10, hoValue 0.5 and Hinc 3 give py = 10 * 3.5 = 35. The
                    ' reported value is rounded to Style + 1 digits and labelled with the Grade
                    ' units, unlike the Panel units used elsewhere.
                    py = pitop * (hoValue + Hinc)

                    MyDoc.Add_SimpleText(TextDecoder.Decode("", 60070))
                    MyDoc.Add_ThreeParameterMerge(TextDecoder.Decode("", 60962), TextDecoder.Decode("", 58033), TextDecoder.Decode("", 61870), TextDecoder.Decode("", 58595), "", "", _
                        TextDecoder.Decode("", 60133), TextDecoder.Decode("", 59713), TextDecoder.Decode("", 62330), "", TextDecoder.Decode("", 59240), TextDecoder.Decode("", 63588), _
                        TextDecoder.Decode("", 62673), "", TextDecoder.Decode("", 59129), _
                        CStr(Math.Round(py, MyPrj.ProjectInfo.Style + 1)), MyPrj.ProjectInfo.Grade)

                Case BinaryResources.GetInt(2)
                    MyDoc.Add_SimpleText(TextDecoder.Decode("", 61935))

                    py = SainFlou_p1_Alt(pitop, Hinc, hoValue, DepthScour, poValue, MyDoc, MyPrj.ProjectInfo)

                Case Else
                    MyDoc.Add_SimpleText(TextDecoder.Decode("", 63271))

                    py = SainFlou_p1_Alt(pitop, Hinc, hoValue, DepthScour, poValue, MyDoc, MyPrj.ProjectInfo)

            End Select


            ' py_toe defaults to hoValue; only n = 1 replaces it with the McConnell toe value, and
            ' every other n just reports the default.
            Dim py_toe As Double = hoValue
            Select Case n
                Case 1
                    py_toe = Return_ho_Sainflou_McConnell(Hinc, Rbase2, DepthScour, MyDoc, MyPrj.ProjectInfo)
                Case Else
                    MyDoc.Add_SimpleEqual(TextDecoder.Decode("", 59713), TextDecoder.Decode("", 61416), CStr(Math.Round(py_toe, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel & TextDecoder.Decode("", 58419))
            End Select

            ' fl2 is derived from py_toe, so it depends on the n-based choice made just above.
            fl2 = SainFlou_p3(pitop, py_toe, Hinc, n, MyDoc, MyPrj.ProjectInfo, TextDecoder.Decode("", 61416))
            ' The ByRef outputs overwrite the caller's variables: ho receives py, Ztop receives
            ' poValue, and pstat receives the seaward bottom pressure.
            ho = py
            Ztop = poValue
            pstat = SailFlou_p2bot_seaward(pitop, poValue, Hinc, DepthScour, Rbase2, n, MyDoc, MyPrj.ProjectInfo, TextDecoder.Decode("", 62673))

            ' All three levels are measured from HshoreAfter. Example: HshoreAfter 5, Hinc 3 and
            ' hoValue 0.5 give Rvert_toe 8.5, Xpion_before 5.5 and p_top 2.5.
            Rvert_toe = HshoreAfter + Hinc + hoValue
            Xpion_before = HshoreAfter + hoValue
            p_top = HshoreAfter + hoValue - Hinc
            ' These three report lines are written only when a document is supplied; the values
            ' above are set in either case.
            If MyDoc IsNot Nothing Then
                MyDoc.Add_ThreeParameterAdd(TextDecoder.Decode("", 58658), TextDecoder.Decode("", 62990), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 58595), "", _
                    TextDecoder.Decode("", 59240), TextDecoder.Decode("", 63588), TextDecoder.Decode("", 62673), "", TextDecoder.Decode("", 59240), TextDecoder.Decode("", 59713), _
                    TextDecoder.Decode("", 62330), "", CStr(Math.Round(Rvert_toe, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel & TextDecoder.Decode("", 59705))
                MyDoc.Add_TwoParameterAdd(TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60265), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 58595), _
                    TextDecoder.Decode("", 59713), TextDecoder.Decode("", 62330), CStr(Math.Round(Xpion_before, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel)
                MyDoc.Add_ThreeParameterAdd(TextDecoder.Decode("", 58658), TextDecoder.Decode("", 60361), TextDecoder.Decode("", 58658), TextDecoder.Decode("", 58595), "", _
                    TextDecoder.Decode("", 59240), TextDecoder.Decode("", 63588), TextDecoder.Decode("", 62330), "", TextDecoder.Decode("", 63196), TextDecoder.Decode("", 59713), _
                    TextDecoder.Decode("", 62673), "", CStr(Math.Round(p_top, BinaryResources.GetInt(2))), MyPrj.ProjectInfo.Panel)
            End If

        End Sub


        Public Function Return_Hinc(ByRef MyDoc As FormulaFormatting.FractionBuilder, ByRef MyProjectInfo As ProjectInfoHelper.ProjectInfo2) As Double

            ' The result starts at Hdesign, so any Hdesign_Option not listed below returns Hdesign
            ' unchanged.
            Dim Hinc As Double = Hdesign

            ' Options 1, 2 and 4 scale Hs or H1_3 by stored factors, option 3 uses Hs as it is,
            ' and option 0 returns Hdesign. Each report line is written only when MyDoc is not
            ' Nothing, so callers can pass Nothing to get the value without any output.
            Select Case Hdesign_Option

                Case 1
                    If MyDoc IsNot Nothing Then
                        ' The reported value repeats the product assigned on the next line, so the
                        ' printed figure and the returned Hinc agree for this option.
                        MyDoc.Add_TwoParameterMultiply("H", "inc", TextDecoder.Decode("", 61418), "", "H", TextDecoder.Decode("", 62290), CStr(Math.Round(BinaryResources.GetDouble(843) * Hs, BinaryResources.GetInt(2))), MyProjectInfo.Panel & TextDecoder.Decode("", 59320))
                    End If
                    Hinc = BinaryResources.GetDouble(843) * Hs
                Case 2
                    If MyDoc IsNot Nothing Then
                        MyDoc.Add_TwoParameterMultiply("H", "inc", TextDecoder.Decode("", 60797), "", "H", TextDecoder.Decode("", 58759), CStr(Math.Round(BinaryResources.GetDouble(239) * H1_3, BinaryResources.GetInt(2))), MyProjectInfo.Panel & TextDecoder.Decode("", 59320))
                    End If
                    ' Option 2 works from H1_3 rather than Hs, with its own stored factor.
                    Hinc = BinaryResources.GetDouble(239) * H1_3
                Case 3
                    If MyDoc IsNot Nothing Then
                        MyDoc.Add_TwoParameterMultiply("H", "inc", TextDecoder.Decode("", 63290), "", "H", TextDecoder.Decode("", 62290), CStr(Math.Round(Hs, BinaryResources.GetInt(2))), MyProjectInfo.Panel & TextDecoder.Decode("", 59694))
                    End If
                    Hinc = Hs
                Case 0
                    If MyDoc IsNot Nothing Then
                        MyDoc.Add_TwoParameterMultiply("H", "inc", TextDecoder.Decode("", 63290), "", "H", TextDecoder.Decode("", 57913), CStr(Math.Round(Hs, BinaryResources.GetInt(2))), MyProjectInfo.Panel & TextDecoder.Decode("", 59865))
                    End If
                    Hinc = Hdesign
                Case 4
                    If MyDoc IsNot Nothing Then
                        MyDoc.Add_TwoParameterMultiply("H", "inc", TextDecoder.Decode("", 61846), "", "H", TextDecoder.Decode("", 62290), CStr(Math.Round(Hs, BinaryResources.GetInt(2))), MyProjectInfo.Panel & TextDecoder.Decode("", 59224))
                    End If
                    ' Option 4 scales Hs by a stored factor different from the one option 1 uses.
                    Hinc = BinaryResources.GetDouble(83) * Hs

            End Select

            Return Hinc

        End Function

        ''' <summary>
        ''' Amplifies the pressures with the target pressures
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub AmplifyStageWavePressures(ByRef BoundaryConditionsLeft As Double, ByRef BoundaryConditionsRight As Double, ByRef DataSetPhreaticLevel As WallAnalysis.WallSolver, ByRef pID As Integer)
            ' The loop runs from 0 to GetNd inclusive and scales only column pID: WaveLoad by the
            ' left factor and LoadZ by the right factor. The scaling is in place, so a second call
            ' compounds it; for example, a factor of 1.2 turns 10 into 12 and then 14.4.
            For pid_struc As Integer = 0 To DataSetPhreaticLevel.GetNd
                DataSetPhreaticLevel.WaveLoad(pid_struc, pID) *= BoundaryConditionsLeft
                DataSetPhreaticLevel.LoadZ(pid_struc, pID) *= BoundaryConditionsRight
            Next
        End Sub

        ''' <summary>
        ''' Amplifies the pressures with the target pressures
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub AmplifyStageFlowPressures(ByRef BoundaryConditionsLeft As Double, ByRef BoundaryConditionsRight As Double, ByRef MyWF As WallAnalysis.WallSolver, ByRef pID As Integer)
            ' Same in-place scaling as AmplifyStageWavePressures, applied to WaveAa with the left
            ' factor and SeismicAb with the right factor.
            For pid_struc As Integer = 0 To MyWF.GetNd
                MyWF.WaveAa(pid_struc, pID) *= BoundaryConditionsLeft
                MyWF.SeismicAb(pid_struc, pID) *= BoundaryConditionsRight
            Next
        End Sub

        Public Function Return_BermWidthTop(ByRef dirID As Integer, ByRef DataSetX As StageListHelpers.StageSettings, ByRef WallSide As Integer, ByRef xwallright As Double) As Double
            ' The berm top width is measured from a wall position. The reference elevation is the
            ' surface height at that position, and the width ends at the first surface point found
            ' below that elevation.
            Dim result As Double

            Select Case WallSide

                Case -1

                    ' With WallSide -1 the default width runs back to the first surface point. The
                    ' scan moves leftward from the second-to-last point and stops at the first
                    ' point that is left of the wall and lower than the reference.
                    Dim caseB_intZorQ As Double = SurfaceCalculations.Y_SurfaceNoWalls(dirID, xwallright, DataSetX)
                    result = xwallright - DataSetX.LeftSurface(0).X
                    For j As Integer = DataSetX.LeftSurface.GetUpperBound(0) - 1 To 0 Step -1
                        If DataSetX.LeftSurface(j).X < xwallright AndAlso DataSetX.LeftSurface(j).Y < caseB_intZorQ Then
                            ' The width ends at the point just after the lower one, capped at the
                            ' wall. Example: points x 0, 10, 20, 30 with y -5, -5, 0, 0, a wall at
                            ' 25 and a reference of 0; j = 2 is not lower and j = 1 is, so the
                            ' width is 25 - 20 = 5.
                            result = xwallright - Math.Min(DataSetX.LeftSurface(j + 1).X, xwallright)
                            Exit For
                        End If
                    Next
                Case Else
                    ' For any other side value this also reads LeftSurface: the default width runs
                    ' to its last point, and the scan moves rightward from index 1.
                    Dim ubSurface As Integer = DataSetX.LeftSurface.GetUpperBound(0)
                    Dim caseB_intZorQ As Double = SurfaceCalculations.Y_SurfaceNoWalls(dirID, xwallright, DataSetX)
                    result = DataSetX.LeftSurface(ubSurface).X - xwallright
                    For j As Integer = 1 To ubSurface - 1
                        If DataSetX.LeftSurface(j).X > xwallright AndAlso DataSetX.LeftSurface(j).Y < caseB_intZorQ Then
                            ' The width runs from the wall to the point before the lower one,
                            ' which is raised to the wall if it lies to its left.
                            result = Math.Max(xwallright, DataSetX.LeftSurface(j - 1).X) - xwallright
                            Exit For
                        End If
                    Next
            End Select

            Return result


        End Function

        Public Function Return_BermWidthTop(ByRef DataSetX As StageListHelpers.StageSettings, ByRef WallDirection As Integer) As Double
            ' This overload uses no wall position. The reference elevation is the surface end next
            ' to the structure, and the width runs from that end to the point where the profile
            ' first drops below it.
            Dim result As Double
            Select Case WallDirection

                Case -1

                    'The following algorithms find the exterior berm height and width

                    Dim toe_height As Double = DataSetX.LeftSurface(DataSetX.LeftSurface.GetUpperBound(0)).Y
                    ' Default width is the full left-surface span; it is used when no point lower
                    ' than the last point's elevation is found.
                    result = DataSetX.LeftSurface(DataSetX.LeftSurface.GetUpperBound(0)).X - DataSetX.LeftSurface(0).X
                    For j As Integer = DataSetX.LeftSurface.GetUpperBound(0) - 1 To 0 Step -1
                        If DataSetX.LeftSurface(j).Y < toe_height Then
                            ' The width is measured from the point after the first lower one to
                            ' the last point. Example: x 0, 10, 20 with y -4, 0, 0 gives j = 0, so
                            ' the width is 20 - 10 = 10.
                            result = DataSetX.LeftSurface(DataSetX.LeftSurface.GetUpperBound(0)).X - DataSetX.LeftSurface(j + 1).X
                            Exit For
                        End If
                    Next

                Case Else

                    'first, find the edge of the leftmost berm
                    Dim ubSurface As Integer = DataSetX.RightSurface.GetUpperBound(0)
                    ' On this side the reference is the first right-surface point, the scan runs
                    ' forward, and the width starts at RightSurface(0).
                    Dim toe_height As Double = DataSetX.RightSurface(0).Y
                    result = DataSetX.RightSurface(ubSurface).X - DataSetX.RightSurface(0).X

                    For j As Integer = 1 To DataSetX.RightSurface.GetUpperBound(0)
                        If DataSetX.RightSurface(j).Y < toe_height Then
                            result = DataSetX.RightSurface(j + 1).X - DataSetX.RightSurface(0).X
                            Exit For
                        End If
                    Next
            End Select


            Return result


        End Function


        ''' <summary>
        ''' Returns the height and base width (between seawall toe and beginning of adjacent berm) of the berm adjacent to a seawall
        ''' The seawall is assumed to be vertical, and the algorithm performs the checks if whether the retaining structure is tilted or not for passive and active side seawalls.
        ''' </summary>
        ''' <param name="MyStage">
        ''' MyStage =1: Active side
        ''' =2: passive Side</param>
        ''' <remarks></remarks>
        Public Function Return_BermHeightAndBaseWidth(ByRef MySurf As StageListHelpers.StageSettings, ByRef MyStage As Integer, ByRef Rbase2 As Double, ByRef Rh2 As Double, ByRef xberm_top As Double, _
                                                       ByRef MyProj As ProjectInfoHelper.ProjectInfo2, ByRef dirID As Integer, ByRef xwall As Double) As Double

            'Xberm_top =the edge of the berm top, for the side of interest for the analysis
            xberm_top = BinaryResources.GetDouble(8)
            ' Returns the berm height and sets Rbase2 (horizontal base), Rh2 (x position) and
            ' xberm_top. xberm_top is reset above so that early returns leave it at that stored
            ' value.
            Dim Rdelev As Double
            Dim SingleStageBoolean As Boolean

            Dim dv As Double

            ' A stage value of 1 or less is treated as the left side (True); anything larger is
            ' treated as the right side. The call also fills dv.
            If MyStage <= 1 Then
                SingleStageBoolean = SoilSpringSetup.SingleStageSurfaceAlpha(dv, MySurf, True)
            Else
                SingleStageBoolean = SoilSpringSetup.SingleStageSurfaceAlpha(dv, MySurf, False)
            End If

            Dim toeElevation As Double

            ' A single-stage surface whose dv, rounded to GetInt(3) digits, equals the stored
            ' value GetDouble(8) gives a height of that value. Rbase2 then spans from the wall to
            ' the matching surface end.
            If SingleStageBoolean And Math.Round(dv, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                If MyStage <= 1 Then
                    Rbase2 = xwall - MySurf.LeftSurface(0).X
                Else
                    Rbase2 = MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).X - xwall
                End If

                Rh2 = xwall
                Return BinaryResources.GetDouble(8)
            Else

                'find the depth of the depth profile at the location of interest
                Rdelev = SurfaceCalculations.Y_SurfaceNoWalls(dirID, xwall, MySurf)
                Rh2 = xwall

                If SingleStageBoolean Then
                    If MyStage <= 1 Then
                        Rbase2 = Rh2 - MySurf.LeftSurface(0).X
                        ' For a single-stage surface the height is the wall elevation minus the
                        ' first point's elevation.
                        Return Rdelev - MySurf.LeftSurface(0).Y
                    Else
                        Rbase2 = MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).X - Rh2
                        Return Rdelev - MySurf.LeftSurface(0).Y - MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).Y
                    End If
                Else
                    ' For a multi-stage surface the toe is found on a profile truncated at the
                    ' wall. The same call fills toeElevation, which must happen before the height
                    ' below is computed.
                    Rh2 = ReturnToeLocationX(MySurf, MyStage, toeElevation, MyProj, xwall)
                    If MyStage <= 1 Then
                        Rbase2 = xwall - Rh2
                    Else
                        Rbase2 = xwall - Rh2
                    End If
                    ' MyStage is passed as the side selector of the wall-based width overload,
                    ' which compares it against -1.
                    xberm_top = Return_BermWidthTop(dirID, MySurf, MyStage, xwall)

                    ' The height is floored at GetDouble(8). Example: Rdelev 2 and a toe at -3
                    ' give 5.
                    Return Math.Max(Rdelev - toeElevation, BinaryResources.GetDouble(8))
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the height and base width (between seawall toe and beginning of adjacent berm) of the berm adjacent to a seawall
        ''' The seawall is assumed to be vertical, and the algorithm performs the checks if whether the retaining structure is tilted or not for passive and active side seawalls.
        ''' </summary>
        ''' <param name="MyStage">
        ''' MyStage =1: Active side
        ''' =2: passive Side</param>
        ''' <remarks></remarks>
        Public Function Return_BermHeightAndBaseWidth(ByRef MySurf As StageListHelpers.StageSettings, ByRef MyStage As Integer, ByRef Rbase2 As Double, ByRef Rh2 As Double, ByRef xberm_top As Double, _
                                                       ByRef MyProj As ProjectInfoHelper.ProjectInfo2) As Double

            'Xberm_top =the edge of the berm top, for the side of interest for the analysis
            xberm_top = BinaryResources.GetDouble(8)
            ' This version measures from the surface ends rather than from a wall position: Rh2
            ' becomes the left start or GetRightXLimit, and Rbase2 spans to the opposite end of
            ' that side's surface.
            Dim Rdelev As Double
            Dim SingleStageBoolean As Boolean

            Dim dv As Double

            If MyStage <= 1 Then
                SingleStageBoolean = SoilSpringSetup.SingleStageSurfaceAlpha(dv, MySurf, True)
            Else
                SingleStageBoolean = SoilSpringSetup.SingleStageSurfaceAlpha(dv, MySurf, False)
            End If

            ' This is the same single-stage, rounded-dv test as the wall-based overload; that case
            ' returns the stored GetDouble(8) value.
            If SingleStageBoolean And Math.Round(dv, BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8) Then
                If MyStage <= 1 Then
                    Rbase2 = MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).X - MySurf.LeftSurface(0).X
                    Rh2 = MySurf.LeftSurface(0).X
                Else
                    Rh2 = MySurf.GetRightXLimit()
                    Rbase2 = Rh2 - MySurf.RightSurface(0).X
                End If


                Return BinaryResources.GetDouble(8)
            ElseIf SingleStageBoolean Then
                If MyStage <= 1 Then
                    Rh2 = MySurf.LeftSurface(0).X
                    Rbase2 = MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).X - MySurf.LeftSurface(0).X
                    ' A sloped single-stage surface gets a height equal to that side's surface
                    ' elevation minus the elevation of the side's first point.
                    Return MySurf.GetSurfaceELleft() - MySurf.LeftSurface(0).Y
                Else
                    Rh2 = MySurf.GetRightXLimit()
                    Rbase2 = Rh2 - MySurf.RightSurface(0).X
                    Return MySurf.GetRightLimitEL() - MySurf.RightSurface(0).Y
                End If
            Else

                ' ReturnToeLocationX returns the toe x and writes the toe elevation into Rdelev
                ' through its ByRef third argument.
                Rh2 = ReturnToeLocationX(MySurf, MyStage, Rdelev, MyProj)


                ' Vertical distance between berm and the start of the seabed depth; i.e. the depth of the berm is the GreatestY - Y(ReturnTOeX)
                Dim temp_elevation As Double
                If MyStage <= 1 Then
                    temp_elevation = MySurf.GetSurfaceELleft
                    Rbase2 = MySurf.LeftSurface(MySurf.LeftSurface.GetUpperBound(0)).X - Rh2
                Else
                    temp_elevation = MySurf.GetSurfaceELright
                    Rbase2 = Rh2 - MySurf.RightSurface(0).X
                End If
                xberm_top = Return_BermWidthTop(MySurf, MyStage)

                ' The height is the side's surface elevation minus the toe elevation, floored at
                ' GetDouble(8).
                Return Math.Max(temp_elevation - Rdelev, BinaryResources.GetDouble(8))
            End If

        End Function


        ''' <summary>
        ''' Returns the x-coordinate of the toe
        ''' </summary>
        ''' <returns>Returns the x-coordinate of the toe </returns>
        ''' <remarks></remarks>
        Public Function ReturnToeLocationX(ByRef MySurf As StageListHelpers.StageSettings, ByRef MySide As Integer, ByRef Rbase2 As Double, ByRef MyProject As ProjectInfoHelper.ProjectInfo2) As Double
            ' The scan treats a point as part of the toe when it is no higher than the current toe
            ' plus a margin, so the toe moves along near-flat or falling ground and settles on the
            ' last point that qualifies.
            Dim toepoint As Double
            Dim toeheight As Double

            Dim margin As Double = BinaryResources.GetDouble(17)
            ' UnitSystem 1 uses a different stored margin, so the tolerance follows the project's
            ' units.
            If MyProject.UnitSystem = 1 Then margin = BinaryResources.GetDouble(9)


            If MySide <= 1 Then
                toeheight = MySurf.LeftSurface(0).Y
                toepoint = MySurf.LeftSurface(0).X
                For i As Integer = 1 To MySurf.LeftSurface.GetUpperBound(0)

                    ' Example with a margin of 0.1 and y values -5, -4.95, -3, -5.05: the toe
                    ' moves to -4.95, skips -3, then moves to -5.05 at index 3.
                    If MySurf.LeftSurface(i).Y <= toeheight + margin Then
                        toepoint = MySurf.LeftSurface(i).X
                        toeheight = MySurf.LeftSurface(i).Y
                    End If
                Next
            Else
                ' The right side starts from GetRightLimitEL and scans the right surface backward
                ' from its second-to-last point.
                toeheight = MySurf.GetRightLimitEL
                For i As Integer = MySurf.RightSurface.GetUpperBound(0) - 1 To 0 Step -1
                    If MySurf.RightSurface(i).Y <= toeheight + margin Then
                        toepoint = MySurf.RightSurface(i).X
                        toeheight = MySurf.RightSurface(i).Y
                    End If
                Next

            End If

            ' The ByRef Rbase2 receives the toe elevation, not a width.
            Rbase2 = toeheight

            Return toepoint

        End Function

        ''' <summary>
        ''' Returns the x-coordinate of the toe
        ''' </summary>
        ''' <param name="Rdis_Shoreline">Estimated x-coordinate of the toe</param>
        ''' <remarks></remarks>
        Public Function ReturnToeLocationX(ByRef MySurf As StageListHelpers.StageSettings, ByRef MySide As Integer, ByRef Rbase2 As Double, ByRef MyProject As ProjectInfoHelper.ProjectInfo2, ByRef Rdis_Shoreline As Double) As Double
            ' This overload runs the same toe scan on a profile cut at Rdis_Shoreline, so toe
            ' points beyond that x are not considered.
            Dim toepoint As Double
            Dim toeheight As Double

            Dim margin As Double = BinaryResources.GetDouble(17)
            If MyProject.UnitSystem = 1 Then margin = BinaryResources.GetDouble(9)


            Dim TemporarySet As New List(Of GraphDrawing2.DataPoint)
            ' The surface elevation at the cut gives the profile a point exactly at
            ' Rdis_Shoreline.
            Dim Rdelev As Double = SurfaceCalculations.Y_SurfaceNoWalls(Rdis_Shoreline, MySurf)

            If MySide <= 1 Then
                For k As Integer = 0 To MySurf.LeftSurface.GetUpperBound(0)
                    ' On the left side the profile keeps the points strictly left of the cut and
                    ' then appends the cut point, so the cut point is last.
                    If MySurf.LeftSurface(k).X < Rdis_Shoreline Then TemporarySet.Add(MySurf.LeftSurface(k))
                Next
                TemporarySet.Add(New GraphDrawing2.DataPoint With {
                                         .X = Rdis_Shoreline,
                                         .Y = Rdelev})

            Else
                ' On the other side the cut point comes first, followed by the LeftSurface points
                ' strictly right of it.
                TemporarySet.Add(New GraphDrawing2.DataPoint With {
                                      .X = Rdis_Shoreline,
                                      .Y = Rdelev})

                For k As Integer = 0 To MySurf.LeftSurface.GetUpperBound(0)
                    If MySurf.LeftSurface(k).X > Rdis_Shoreline Then TemporarySet.Add(MySurf.LeftSurface(k))
                Next
            End If

            Dim UB As Integer = TemporarySet.Count - 1
            If MySide <= 1 Then
                toeheight = TemporarySet(0).Y
                toepoint = TemporarySet(0).X
                For i As Integer = 1 To UB
                    If TemporarySet(i).Y <= toeheight + margin Then
                        toepoint = TemporarySet(i).X
                        toeheight = TemporarySet(i).Y
                    End If
                Next
            Else
                ' This scan starts from the last profile point's elevation and moves backward, so
                ' the toe is searched starting from the far end of the profile.
                toeheight = TemporarySet(UB).Y
                For i As Integer = UB - 1 To 0 Step -1
                    If TemporarySet(i).Y <= toeheight + margin Then
                        toepoint = TemporarySet(i).X
                        toeheight = TemporarySet(i).Y
                    End If
                Next

            End If

            Rbase2 = toeheight

            Return toepoint

        End Function

        ''' <summary>
        ''' Converts WaveSettings.ReferenceDepth from degrees to radians, and adds a stored offset
        ''' when WaveSettings.Side equals GetInt(3). The Double is returned as an Object, so callers
        ''' must convert it back.
        ''' </summary>
        Public Shared Function GetFlowDirection(ByRef MySurf As StageListHelpers.StageSettings) As Object
            'Compute direction of flow which is dependent on the wall angle
            Dim oji_RAD As Double = GeometryHelpers.ToRadians(MySurf.WaveSettings.ReferenceDepth)

            If MySurf.WaveSettings.Side = BinaryResources.GetInt(3) Then
                oji_RAD += BinaryResources.GetDouble(10)
            End If

            Return oji_RAD
        End Function


    End Class



End Module
