' Computes Sainflou-style standing-wave pressures and elevations at a wall, and measures a beach
' berm in front of a footing. Both SetSainFlouValues overloads run the same chain: Return_Hinc
' gives the design incident height, and the ground 2.5 wavelengths out gives a far-field depth.
' That depth feeds Return_ho, while Return_po, a p1 branch, SainFlou_p3 and SailFlou_p2bot_seaward
' use the wall depth; results return through ByRef arguments and each step is written to the
' formula builder. Return_BermHeightAndBaseWidth chooses between a fixed base at the surface end
' and a toe search through ReturnToeLocationX and Return_BermWidthTop. Side -1, or MySide at or
' below 0, means the left side.
Partial Module MOD_WavePressures
    Partial Public Class WaveAnalysisSettings



        ''' <summary>
        ''' Footing overload: PTFT holds the footing points, whose first or last X marks the wall
        ''' face on the chosen side. Results come back through the ByRef pressure and elevation
        ''' arguments.
        ''' </summary>
        Public Sub SetSainFlouValues(ByRef pg_water As Double, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef FT As FootingModule.Footing, ByRef Lwave As Double, ByRef ELW As Double, ByRef d_water As Double, ByRef EL_TOP As Double,
                                        ByRef EL_MAX As Double, ByRef ELBOT As Double, ByRef p1_max As Double, ByRef p2_bot As Double, ByRef p3_lowWave As Double, ByRef EL_3 As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, Method_Seaward As Integer,
                                        ByRef p2_bot_seaward As Double, ByRef PTFT As List(Of SlabReinforcement.SlabPoint))
            MyXML.Add_SimpleText("Calculate wave pressures per Sain Flou methods:")

            ' Hinc depends only on Hdesign_Option and the stored heights (see Return_Hinc), so it
            ' can be computed before any geometry.
            Dim Hinc = Return_Hinc(MyXML, DS.ProjectInfo)
            Dim H = Me.H
            ' The far-field point sits this many wavelengths from the wall, where the natural
            ' ground sets the depth used for ho.
            Dim FarAway As Double = 2.5
            Dim HtFar As Double
            Dim WI = PTFT.Count - 1

            ' Left side: step left from the first footing point and clamp to the first surface
            ' point. For example, X=20 and Lwave=4 give 20-10=10, or the first surface X if that
            ' lies further right.
            If Side = -1 Then
                HtFar = PTFT(0).X
                HtFar = HtFar - FarAway * Lwave
                HtFar = Math.Max(HtFar, ST.LeftSurface(0).X)
            Else
                ' Right side: step right from the last footing point and clamp to the last surface
                ' point, so the far point never leaves the defined ground profile.
                HtFar = PTFT(WI).X
                HtFar = HtFar + FarAway * Lwave
                HtFar = Math.Min(HtFar, ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X)
            End If

            Dim eGR As Double = ModMain.Y_Surface(MyN, HtFar, DS)
            Dim dWatfar As Double = d_water
            ' Far depth is water level minus far ground and goes negative if the ground there
            ' rises above water. Only Return_ho receives it; po and p1 still use d_water at the
            ' wall.
            dWatfar = ELW - eGR

            MyXML.Add_SimpleText("Examine water And surface levels away from wall:")
            MyXML.Add_SimpleEqual("x", "far", Math.Round(HtFar, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_SimpleEqual("EL", "gr.far", Math.Round(eGR, 3), DS.ProjectInfo.UnitL & " ground elevation")
            MyXML.Add_SimpleEqual("d", "wat.far", Math.Round(dWatfar, 3), DS.ProjectInfo.UnitL & " water depth far")

            ' a is only written to the report; nothing later in this method reads it.
            Dim a As Double = Hinc / 2
            MyXML.Add_TwoParameterMultiply("a", "loc", "0.5", "", "H", "inc", Math.Round(a, 3), DS.ProjectInfo.UnitL)

            Dim ho As Double = Return_ho(DesignMethod, Hinc, dWatfar, H, Lwave, MyXML, d_water, DS.ProjectInfo)
            Dim po As Double = Return_po(DesignMethod, pg_water, H, Hinc, d_water, H, Lwave, MyXML, DS.ProjectInfo)


            Dim p1 As Double

            ' DesignMethod 2 computes p1 directly as pg_water times (ho + Hinc). Method 3 and
            ' every other value call the same SainFlou_p1_Alt and differ only in the label
            ' printed.
            Select Case DesignMethod
                Case 2
                    p1 = pg_water * (ho + Hinc)
                    MyXML.Add_SimpleText("Follow Leidraad-Kustwerken 2003 for wave pressure p1:")
                    MyXML.Add_ThreeParameterMerge("p", "1", "pg", "water", "", "", "(", "h", "o", "", "+", "H", "inc", "", ")", Math.Round(p1, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                Case 3
                    MyXML.Add_SimpleText("Follow CEM 2002 for wave pressure p1:")
                    p1 = SainFlou_p1_Alt(pg_water, Hinc, ho, d_water, po, MyXML, DS.ProjectInfo)
                Case Else
                    MyXML.Add_SimpleText("Follow Sainflou original approach for wave pressure p1:")
                    p1 = SainFlou_p1_Alt(pg_water, Hinc, ho, d_water, po, MyXML, DS.ProjectInfo)
            End Select

            ' The low-wave level height defaults to ho. Only Method_Seaward 1 replaces it with the
            ' McConnell value, which is also passed on to SainFlou_p3.
            Dim H3 = ho

            Select Case Method_Seaward
                Case 1
                    H3 = Return_ho_Sainflou_McConnell(Hinc, Lwave, d_water, MyXML, DS.ProjectInfo)
                Case Else
                    MyXML.Add_SimpleEqual("h", "o.low.wave", Math.Round(H3, 3), DS.ProjectInfo.UnitL & " equal to ho")
            End Select

            p3_lowWave = SainFlou_p3(pg_water, H3, Hinc, Method_Seaward, MyXML, DS.ProjectInfo, "o.low.wave")
            ' p1_max and p2_bot copy p1 and po unchanged; only the seaward bottom pressure gets
            ' its own calculation.
            p1_max = p1
            p2_bot = po
            p2_bot_seaward = SailFlou_p2bot_seaward(pg_water, po, Hinc, d_water, Lwave, Method_Seaward, MyXML, DS.ProjectInfo, "inc")

            ' Elevations stack on the still-water level ELW. With ELW=10, Hinc=4 and ho=0.5,
            ' EL_TOP is 14.5, EL_MAX is 10.5 and EL_3 is 6.5.
            EL_TOP = ELW + Hinc + ho
            EL_MAX = ELW + ho
            EL_3 = ELW + ho - Hinc

            If MyXML IsNot Nothing Then
                MyXML.Add_ThreeParameterAdd("EL", "top.wave", "EL", "water", "", "+", "H", "inc", "", "+", "h", "o", "", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL & " including swell")
                MyXML.Add_TwoParameterAdd("EL", "max", "EL", "water", "h", "o", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                MyXML.Add_ThreeParameterAdd("EL", "3", "EL", "water", "", "+", "H", "o", "", "-", "h", "inc", "", Math.Round(EL_3, 3), DS.ProjectInfo.UnitL)
            End If
        End Sub
        ''' <summary>
        ''' Wall-solver overload with the same chain as the footing one. The wall X comes from
        ''' Wres.RES.x on both sides, the right clamp uses ST.GetRightXLimit(), and ground is read
        ''' through Y_Surface(x, ST) without a stage index.
        ''' </summary>
        Public Sub SetSainFlouValues(ByRef pg_water As Double, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef Wres As WallAnalysis.WallSolver, ByRef Lwave As Double, ByRef ELW As Double, ByRef d_water As Double, ByRef EL_TOP As Double,
                                        ByRef EL_MAX As Double, ByRef ELBOT As Double, ByRef p1_max As Double, ByRef p2_bot As Double, ByRef p3_lowWave As Double, ByRef EL_3 As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, Method_Seaward As Integer,
                                        ByRef p2_bot_seaward As Double, ByRef P3 As CountryLookup.ProjectModel)
            MyXML.Add_SimpleText("Calculate wave pressures per Sain Flou methods:")

            Dim Hinc = Return_Hinc(MyXML, DS.ProjectInfo)
            Dim H = Me.H
            Dim FarAway As Double = 2.5
            Dim xWall As Double

            ' One wall X serves both sides, so only the direction of the 2.5-wavelength step and
            ' the clamp change with Side.
            If Side = -1 Then
                xWall = Wres.RES.x
                xWall = xWall - FarAway * Lwave
                xWall = Math.Max(xWall, ST.LeftSurface(0).X)
            Else
                xWall = Wres.RES.x
                xWall = xWall + FarAway * Lwave
                xWall = Math.Min(xWall, ST.GetRightXLimit())
            End If

            Dim eGR As Double = ModMain.Y_Surface(xWall, ST)
            Dim dWatfar As Double = d_water
            dWatfar = ELW - eGR

            MyXML.Add_SimpleText("Examine water And surface levels away from wall:")
            MyXML.Add_SimpleEqual("x", "far", Math.Round(xWall, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_SimpleEqual("EL", "gr.far", Math.Round(eGR, 3), DS.ProjectInfo.UnitL & " ground elevation")
            MyXML.Add_SimpleEqual("d", "wat.far", Math.Round(dWatfar, 3), DS.ProjectInfo.UnitL & " water depth far")

            Dim a As Double = Hinc / 2
            MyXML.Add_TwoParameterMultiply("a", "loc", "0.5", "", "H", "inc", Math.Round(a, 3), DS.ProjectInfo.UnitL)

            Dim ho As Double = Return_ho(DesignMethod, Hinc, dWatfar, H, Lwave, MyXML, d_water, DS.ProjectInfo)
            Dim po As Double = Return_po(DesignMethod, pg_water, H, Hinc, d_water, H, Lwave, MyXML, DS.ProjectInfo)

            Dim p1 As Double

            Select Case DesignMethod
                Case 2
                    p1 = pg_water * (ho + Hinc)
                    MyXML.Add_SimpleText("Follow Leidraad-Kustwerken 2003 for wave pressure p1:")
                    MyXML.Add_ThreeParameterMerge("p", "1", "pg", "water", "", "", "(", "h", "o", "", "+", "H", "inc", "", ")", Math.Round(p1, DS.ProjectInfo.RoundF + 1), DS.ProjectInfo.UnitS)
                Case 3
                    MyXML.Add_SimpleText("Follow CEM 2002 for wave pressure p1:")
                    p1 = SainFlou_p1_Alt(pg_water, Hinc, ho, d_water, po, MyXML, DS.ProjectInfo)
                Case Else
                    MyXML.Add_SimpleText("Follow Sainflou original approach for wave pressure p1:")
                    p1 = SainFlou_p1_Alt(pg_water, Hinc, ho, d_water, po, MyXML, DS.ProjectInfo)
            End Select

            Dim H3 = ho

            Select Case Method_Seaward
                Case 1
                    H3 = Return_ho_Sainflou_McConnell(Hinc, Lwave, d_water, MyXML, DS.ProjectInfo)
                Case Else
                    MyXML.Add_SimpleEqual("h", "o.low.wave", Math.Round(H3, 3), DS.ProjectInfo.UnitL & " equal to ho")
            End Select

            p3_lowWave = SainFlou_p3(pg_water, H3, Hinc, Method_Seaward, MyXML, DS.ProjectInfo, "o.low.wave")
            p1_max = p1
            p2_bot = po
            p2_bot_seaward = SailFlou_p2bot_seaward(pg_water, po, Hinc, d_water, Lwave, Method_Seaward, MyXML, DS.ProjectInfo, "inc")

            ' Same stacking as the footing overload: crest at ELW+Hinc+ho, mean raised level at
            ' ELW+ho, trough at ELW+ho-Hinc.
            EL_TOP = ELW + Hinc + ho
            EL_MAX = ELW + ho
            EL_3 = ELW + ho - Hinc

            If MyXML IsNot Nothing Then
                MyXML.Add_ThreeParameterAdd("EL", "top.wave", "EL", "water", "", "+", "H", "inc", "", "+", "h", "o", "", Math.Round(EL_TOP, 3), DS.ProjectInfo.UnitL & " including swell")
                MyXML.Add_TwoParameterAdd("EL", "max", "EL", "water", "h", "o", Math.Round(EL_MAX, 3), DS.ProjectInfo.UnitL)
                MyXML.Add_ThreeParameterAdd("EL", "3", "EL", "water", "", "+", "H", "o", "", "-", "h", "inc", "", Math.Round(EL_3, 3), DS.ProjectInfo.UnitL)
            End If
        End Sub

        ''' <summary>
        ''' Design incident height chosen by Hdesign_Option, with each case writing its factor to
        ''' the report when a builder is given. For example, option 1 with Hs=2 returns 4.4, and
        ''' option 4 returns 3.
        ''' </summary>
        Public Function Return_Hinc(ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Select Case Hdesign_Option
                Case 1
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("H", "inc", "2.2", "", "H", "s", Math.Round(2.2 * Hs, 3), MyI.UnitL & " per Leidrad")
                    End If
                    Return 2.2 * Hs
                Case 2
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("H", "inc", "1.8", "", "H", "1_3", Math.Round(1.8 * H1_3, 3), MyI.UnitL & " per Leidrad")
                    End If
                    Return 1.8 * H1_3
                Case 3
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("H", "inc", "1", "", "H", "s", Math.Round(Hs, 3), MyI.UnitL & " from user")
                    End If
                    Return Hs
                Case 0
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("H", "inc", "1", "", "H", "user", Math.Round(Hdesign, 3), MyI.UnitL & " from user value")
                    End If
                    Return Hdesign
                Case 4
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("H", "inc", "1.5", "", "H", "s", Math.Round(1.5 * Hs, 3), MyI.UnitL & " from ASCE 7-22")
                    End If
                    Return 1.5 * Hs
                ' Any unlisted option falls back to the user value Hdesign like option 0, but
                ' writes nothing to the report.
                Case Else

                    Return Hdesign

            End Select

        End Function

        ''' <summary>
        ''' Scales stage MyN's wave loads in place: WaveLoad by FactorLeft and LoadZ by FactorRight,
        ''' so calling it twice applies the factors twice.
        ''' </summary>
        Public Sub AmplifyStageWavePressures(ByRef FactorLeft As Double, ByRef FactorRight As Double, ByRef Wres As WallAnalysis.WallSolver, ByRef MyN As Integer)
            Dim Ns As Integer = Wres.GetNd
            Dim i As Integer
            ' Indices run from 0 through GetNd inclusive, one pass over both arrays together.
            For i = 0 To Ns
                Wres.WaveLoad(i, MyN) *= FactorLeft
                Wres.LoadZ(i, MyN) *= FactorRight
            Next

        End Sub
        ''' <summary>
        ''' Same in-place scaling for stage MyN, applied to WaveAa with FactorLeft and SeismicAb
        ''' with FactorRight.
        ''' </summary>
        Public Sub AmplifyStageFlowPressures(ByRef FactorLeft As Double, ByRef FactorRight As Double, ByRef Wres As WallAnalysis.WallSolver, ByRef MyN As Integer)
            Dim Ns As Integer = Wres.GetNd
            Dim i As Integer
            For i = 0 To Ns
                Wres.WaveAa(i, MyN) *= FactorLeft
                Wres.SeismicAb(i, MyN) *= FactorRight
            Next

        End Sub
        ''' <summary>
        ''' Width of ground at or above the footing surface level, measured from xFT toward the
        ''' chosen side. It defaults to the full span to the surface end when no lower point is
        ''' found.
        ''' </summary>
        Public Function Return_BermWidthTop(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MySide As Integer, ByRef xFT As Double) As Double
            Dim HTop As Double
            Select Case MySide
                Case -1
                    Dim UB As Integer = ST.LeftSurface.GetUpperBound(0)
                    Dim Yfoot As Double = ModMain.Y_Surface(MyN, xFT, ST)
                    HTop = xFT - ST.LeftSurface(0).X
                    Dim i As Integer
                    ' Scan from the right end toward the start and stop at the nearest point left
                    ' of xFT that lies below the footing level. The width runs from the following
                    ' point to xFT. With X=0,5,10, Y=0,3,3 and xFT=10, point 0 is lower, so the
                    ' width is 10-5=5.
                    For i = UB - 1 To 0 Step -1
                        If ST.LeftSurface(i).X < xFT AndAlso ST.LeftSurface(i).Y < Yfoot Then
                            HTop = xFT - Math.Min(ST.LeftSurface(i + 1).X, xFT)
                            Exit For
                        End If
                    Next

                Case Else
                    Dim UB As Integer = ST.LeftSurface.GetUpperBound(0)
                    Dim Yfoot As Double = ModMain.Y_Surface(MyN, xFT, ST)
                    HTop = ST.LeftSurface(UB).X - xFT
                    Dim i As Integer
                    ' Mirror scan rightward that skips both end points, stopping at the first
                    ' point right of xFT below the footing level. The width ends at the point
                    ' before it, never inside xFT.
                    For i = 1 To UB - 1
                        If ST.LeftSurface(i).X > xFT AndAlso ST.LeftSurface(i).Y < Yfoot Then
                            HTop = Math.Max(xFT, ST.LeftSurface(i - 1).X) - xFT
                            Exit For
                        End If
                    Next
            End Select
            Return HTop

        End Function

        '---------------------- BEACH FILL SECTION ---------------------------
        Public Function Return_BermHeightAndBaseWidth(ByRef ST As StageListHelpers.StageSettings, ByRef MySide As Integer, ByRef Width As Double, ByRef Xtoe As Double, ByRef TopBermWidth As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyN As Integer, ByRef xFT As Double) As Double
            ' TopBermWidth stays 0 unless the dynamic toe branch runs, so the fixed-base exits
            ' report no berm top.
            TopBermWidth = 0
            Dim UseFixedBase As Boolean
            Dim BermALPHA As Double

            ' SingleStageSurfaceAlpha fills BermALPHA for the requested side and returns whether a
            ' fixed base applies. MySide 0 is treated as left here.
            If MySide <= 0 Then
                UseFixedBase = ModMain.SingleStageSurfaceAlpha(BermALPHA, ST, True)
            Else
                UseFixedBase = ModMain.SingleStageSurfaceAlpha(BermALPHA, ST, False)
            End If

            ' A fixed base on a slope that rounds to 0 counts as flat. The width spans to the
            ' surface end, the toe stays at the footing and the height is 0.
            If UseFixedBase And Math.Round(BermALPHA, 2) = 0 Then
                'do not apply to flat surfaces
                If MySide <= 0 Then
                    Width = xFT - ST.LeftSurface(0).X
                Else
                    Width = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X - xFT
                End If
                Xtoe = xFT
                Return 0
            End If

            'dynamic selection for beach
            Dim yFt As Double = ModMain.Y_Surface(MyN, xFT, ST)
            Dim yTOe As Double
            Xtoe = xFT

            ' Fixed base on a real slope: the toe is placed at the footing X, while width and
            ' height are measured to the outermost surface point.
            If UseFixedBase Then
                If MySide <= 0 Then
                    Width = Xtoe - ST.LeftSurface(0).X
                    Return yFt - ST.LeftSurface(0).Y
                Else
                    Width = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X - Xtoe
                    Return yFt - ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).Y
                End If
            Else
                ' Dynamic case: ReturnToeLocationX finds the toe and its elevation through yTOe,
                ' and the width is the distance from footing to toe on that side.
                Xtoe = ReturnToeLocationX(ST, MySide, yTOe, MyI, xFT)
                If MySide <= 0 Then
                    Width = xFT - Xtoe
                Else
                    Width = Xtoe - xFT
                End If

                TopBermWidth = Return_BermWidthTop(MyN, ST, MySide, xFT)

                ' Clamped at 0 so a toe higher than the footing never gives a negative berm
                ' height.
                Return Math.Max(yFt - yTOe, 0)
            End If

        End Function
        ''' <summary>
        ''' Finds the berm toe by walking the surface from the far end toward the footing and
        ''' keeping points that rise by no more than L1 over the last kept point. The last kept
        ''' point's elevation is returned through yTOE.
        ''' </summary>
        Public Function ReturnToeLocationX(ByRef ST As StageListHelpers.StageSettings, ByRef MySide As Integer, ByRef yTOE As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef xFT As Double) As Double
            Dim Xtoe As Double
            Dim SlopiDelta As Double
            Dim BermSlope As Double
            ' Step tolerance of 0.5 length units, or 1 when UnitSystem is 1.
            Dim L1 As Double = 0.5
            If MyI.UnitSystem = 1 Then L1 = 1

            Dim MyT As New List(Of GraphDrawing2.DataPoint)
            Dim yFt As Double = ModMain.Y_Surface(xFT, ST)
            Dim NST As Integer
            Dim i As Integer

            ' MyT holds only the surface on the footing's side, with the footing point (xFT, yFt)
            ' added at the end nearest the wall. The footing itself can therefore become the toe,
            ' which makes the width 0.
            If MySide <= 0 Then
                For i = 0 To ST.LeftSurface.GetUpperBound(0)
                    If ST.LeftSurface(i).X < xFT Then
                        MyT.Add(ST.LeftSurface(i))
                    End If
                Next
                MyT.Add(New GraphDrawing2.DataPoint With {.X = xFT, .Y = yFt})
            Else
                MyT.Add(New GraphDrawing2.DataPoint With {.X = xFT, .Y = yFt})
                For i = 0 To ST.LeftSurface.GetUpperBound(0)
                    If ST.LeftSurface(i).X > xFT Then
                        MyT.Add(ST.LeftSurface(i))
                    End If
                Next
            End If

            NST = MyT.Count - 1

            If MySide <= 0 Then
                SlopiDelta = MyT(0).Y
                Xtoe = MyT(0).X
                ' The scan does not stop at a steep rise: higher points are skipped, and later
                ' points still count if within L1 of the last kept one. With Y=0, 0.3, 2, 0.4 and
                ' L1=0.5, the toe lands on the fourth point.
                For i = 1 To NST
                    If MyT(i).Y <= SlopiDelta + L1 Then
                        Xtoe = MyT(i).X
                        SlopiDelta = MyT(i).Y
                    End If
                Next

            Else
                ' Right side starts from the outermost point and moves back toward the footing at
                ' index 0, using the same rule.
                SlopiDelta = MyT(NST).Y
                For i = NST - 1 To 0 Step -1
                    If MyT(i).Y <= SlopiDelta + L1 Then
                        Xtoe = MyT(i).X
                        SlopiDelta = MyT(i).Y
                    End If
                Next
            End If

            ' yTOE ends as the last accepted elevation, which the caller subtracts from the
            ' footing level to get the berm height.
            yTOE = SlopiDelta
            Return Xtoe

        End Function

        ''' <summary>
        ''' Wave direction angle from ST.WaveSettings.ReferenceDepth passed through ToRadians. With
        ''' no As clause the Double comes back boxed as Object.
        ''' </summary>
        Public Shared Function GetFlowDirection(ByRef ST As StageListHelpers.StageSettings)
            Dim alpha As Double = ToRadians(ST.WaveSettings.ReferenceDepth)
            Select Case ST.WaveSettings.Side

                ' Side 2 reverses the direction by half a turn. For example, 0.5 rad becomes about
                ' 3.64 rad.
                Case 2
                    alpha += Math.PI

            End Select
            Return alpha

        End Function


    End Class


End Module
