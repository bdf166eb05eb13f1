' Turns strip loads, line loads and footings beside a wall into lateral pressure diagrams added to
' the wall solver's SurchargeK and SurchargeL columns for case MyN. Each Calculate routine builds
' a one-slice influence zone through SetInflunceZoneAsSlidingSurface. That routine calls
' FindMaxElevationWithinInfluenceLine to find how far from the wall the zone reaches. The routine
' then gets from the slope-analysis or footing code the vertical load inside that slice. A nonzero
' load goes with its elevation and horizontal distance from the wall to SetWMATAsurcharge, which
' shapes the pressure from load-type coefficients. DR_SIDE chooses between two geometric branches
' and also sets the sign of the pressure.
Option Explicit On

Module MOD_WMATA
    Public Class WMATA_METHODS
        'Table N5114.4.4.3 For Ko
        Public Const LOADTYPE_INDIVIDUAL_FOOTING_AS_POINTLOAD = 0
        ''' <summary>
        ''' Load-type codes read by SetWMATAsurcharge, with code 0 above: codes 0 and 3 divide the
        ''' load by the square of the load height, codes 1 and 2 by its first power, and any other
        ''' code leaves every coefficient at 0, so nothing is added.
        ''' </summary>
        Public Const LOADTYPE_CONTINUOUS_FOOTING_AS_LINELOAD_PARALLEL = 1
        Public Const LOADTYPE_AERIAL_LOAD = 2
        Public Const LOADTYPE_CONTINOUS_FOOTING_AS_LINELOAD_PERPENDICULAR = 3

        ''' <summary>
        ''' Returns an elevation for the top of the influence zone and writes two outputs: MaxH, the
        ''' height from the wall bottom up to that elevation, and xLIM1, the far horizontal limit
        ''' where a 135-degree ray (DR_SIDE ≤ 0) or a 45-degree ray meets ST.LeftSurface.
        ''' </summary>
        Public Shared Function FindMaxElevationWithinInfluenceLine(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DR_SIDE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MaxH As Double, ByRef xLIM1 As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' zB is the wall bottom, raised to the surface if the wall does not reach below it, so
            ' the first MaxH is never negative.
            Dim Ysur As Double = ModMain.Y_Surface(MyW.XCoordinate, ST)
            Dim zB = Math.Min(MyW.ReturnBottom, Ysur)

            MaxH = Ysur - zB
            Dim betaNotUsed As Double
            Dim constantSlope As Boolean
            ' Only the constant-slope flag steers the branches below; the angle is used just to
            ' test whether it rounds to zero.
            If DR_SIDE <= 0 Then
                constantSlope = ModMain.SingleStageSurfaceAlpha(betaNotUsed, ST, True)
            Else
                constantSlope = ModMain.SingleStageSurfaceAlpha(betaNotUsed, ST, False)
            End If


            Dim InterSections As New List(Of NodeTools.NODE)
            Dim TEMPNODE As NodeTools.NODE
            Dim AngleVector1 As Double

            'I place it two feet below to determine if it is within bearing capacity line
            Dim xLIM_1_5H As Double
            ' Ray offset of 2 in the base unit system, or 0.61 (2 ft in metres) when UnitSystem is
            ' above 1; xLIM_1_5H, the exposed height less this offset, is the fallback length when
            ' no intersection is found.
            Dim DistFrom_Wall As Double = 2
            If MyI.UnitSystem > 1 Then
                DistFrom_Wall = Math.Round(2 * 0.3048, 2) ' 2 ft'
            End If

            xLIM_1_5H = Ysur - zB - DistFrom_Wall

            ' Level, constant-slope ground: the surface at the wall is returned and MaxH stays the
            ' exposed height, and only xLIM1 is searched, from the wall's X.
            If constantSlope And (Math.Round(betaNotUsed, 2) = 0) Then
                Dim iTemp As Integer
                If DR_SIDE <= 0 Then
                    iTemp = ST.LeftSurface.GetUpperBound(0)

                    TEMPNODE.X = MyW.XCoordinate
                    AngleVector1 = 135 * Math.PI / 180
                    InterSections = VectorSurfaceLineIntersect(TEMPNODE, AngleVector1, ST.LeftSurface, True)

                    ' Fallback is the last LeftSurface node's X less the fallback length; the
                    ' first intersection returned, if any, replaces it.
                    xLIM1 = ST.LeftSurface(iTemp).X - xLIM_1_5H
                    If InterSections.Count > 0 Then xLIM1 = InterSections(0).X

                Else
                    xLIM1 = xLIM_1_5H
                    TEMPNODE.X = MyW.XCoordinate
                    AngleVector1 = 45 * Math.PI / 180
                    InterSections = VectorSurfaceLineIntersect(TEMPNODE, AngleVector1, ST.LeftSurface, False)
                    If InterSections.Count > 0 Then xLIM1 = InterSections(0).X
                End If

                Return Ysur
            End If

            ' For sloping ground the ray origin is placed DistFrom_Wall below the wall bottom.
            TEMPNODE.Y = zB - DistFrom_Wall

            If DR_SIDE <= 0 Then
                Dim iTemp As Integer
                iTemp = ST.LeftSurface.GetUpperBound(0)

                TEMPNODE.X = ST.LeftSurface(iTemp).X
                AngleVector1 = 135 * Math.PI / 180
                InterSections = VectorSurfaceLineIntersect(TEMPNODE, AngleVector1, ST.LeftSurface, True)

                xLIM1 = ST.LeftSurface(iTemp).X - xLIM_1_5H
                If InterSections.Count > 0 Then xLIM1 = InterSections(0).X

                Ysur = ModMain.Y_Surface(MyN, xLIM1, ST)
                For ii = iTemp To 0 Step -1
                    If ST.LeftSurface(ii).X >= xLIM1 Then
                        Ysur = Math.Max(Ysur, ST.LeftSurface(ii).X)
                    End If

                Next
            Else
                Dim iTemp As Integer
                iTemp = ST.LeftSurface.GetUpperBound(0)

                ' Fallback is the wall X plus the fallback length, replaced by the first 45-degree
                ' intersection if one is found.
                xLIM1 = MyW.XCoordinate + xLIM_1_5H
                TEMPNODE.X = MyW.XCoordinate
                AngleVector1 = 45 * Math.PI / 180
                InterSections = VectorSurfaceLineIntersect(TEMPNODE, AngleVector1, ST.LeftSurface, False)
                If InterSections.Count > 0 Then xLIM1 = InterSections(0).X
                Ysur = ModMain.Y_Surface(MyN, xLIM1, ST)
                For ii = 0 To 1 Step -1
                    If ST.LeftSurface(ii).X <= xLIM1 Then
                        Ysur = Math.Max(Ysur, ST.LeftSurface(ii).X)
                    End If

                Next
            End If

            ' MaxH is recomputed from the Ysur found at the far limit rather than at the wall.
            MaxH = Ysur - zB
            Return Ysur
        End Function
        ''' <summary>
        ''' Adds a lateral pressure diagram for one vertical load Q to case MyN: zero at the load's
        ''' elevation, linear up to a peak QpH at elevation B, then linear to QoH at the wall
        ''' bottom. It adds nothing when the wall has no exposed height, the load is at or below the
        ''' wall bottom, B is at or below the wall bottom, or the peak works out to 0.
        ''' </summary>
        Public Shared Sub SetWMATAsurcharge(ByRef MyN As Integer, ByRef Q As Double, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef LOAD_TYPE As Integer, ByRef LOAD_ELEV As Double, ByRef X_FROM_WALL As Double, Optional ByRef Bfooting As Double = -1, Optional ByRef Yfooting As Double = -1)
            'go vertically to surface,
            'calculate H at location of surcharge
            'find the top of the influence area

            Dim LLmin1, LLmax1 As Double
            Dim LLmin, LLmax As Double
            Dim LL As Double

            Dim YSUR As Double = ModMain.Y_Surface(MyW.XCoordinate, ST)
            ' HP is the exposed wall height, so ELSURP below is the wall bottom elevation whenever
            ' HP is positive.
            Dim HP As Double = Math.Max(YSUR - MyW.ReturnBottom, 0.0)
            Dim ELSURP As Double
            Dim Z5, Z6 As Double ' end section

            If HP <= 0.0 Then Exit Sub

            ELSURP = YSUR - HP
            If LOAD_ELEV <= ELSURP Then Exit Sub

            ' Z5, copied to Z6, is the load's height above the wall bottom; LL = X_FROM_WALL/Z6
            ' drives every coefficient below.
            Z5 = LOAD_ELEV - ELSURP
            Z6 = Z5
            If Z5 <= 0 Then Exit Sub

            LL = X_FROM_WALL / Z6


            Dim i1 As Integer
            i1 = MyW.Find_iAtEL(LOAD_ELEV)
            Dim ncap As Integer = MyW.NodeCount
            i1 = Math.Max(i1, 0)


            Dim ncontinter As Integer = 1
            ' LLmin sets how far below the load the peak sits (LLmin·X), LLmin1 − LLmax1·LL the
            ' peak size, LLmax·LL the ratio of bottom value to peak, and ncontinter the power of
            ' Z6 that divides Q.
            If LOAD_TYPE = 0 Then
                LLmin = 0.6
                LLmax = 0.4
                LLmin1 = 2.1
                LLmax1 = 1.8
                ncontinter = 2
            ElseIf LOAD_TYPE = 1 Then
                LLmin = 0.4
                LLmax = 0.25
                LLmin1 = 1.1
                LLmax1 = 0.5
            ElseIf LOAD_TYPE = 2 Then
                LLmin = 0.6
                LLmax = 0.25
                LLmin1 = 0.8
                LLmax1 = 0.5
            ElseIf LOAD_TYPE = 3 Then
                LLmin = 0.6
                LLmax = 0.4
                LLmin1 = 1.4
                LLmax1 = 1.2
                ncontinter = 2
            End If

            'x/z = distance from line load / distance vertical
            'griten in terms of a
            Dim A As Double = X_FROM_WALL / Z6 'x/z
            ' A·Z6 equals X_FROM_WALL, so B is LLmin·X below the load; type 1 with X 3 puts the
            ' peak 1.2 below the load.
            Dim B As Double = LOAD_ELEV - LLmin * A * Z6
            If B <= ELSURP Then Exit Sub

            Dim temp_DRSIDE As Integer = DR_SIDE

            ' Sign follows −DR_SIDE. Type 1, X 3, Z6 10: LL 0.3, peak = −DR_SIDE·(1.1 − 0.15)·Q/10
            ' = −0.095·DR_SIDE·Q, bottom value 0.25·0.3 = 0.075 of that. Once LL reaches
            ' LLmin1/LLmax1 (2.2 for type 1) the peak clips to 0 and the routine exits.
            Dim NonTruncatedQpH As Double = -temp_DRSIDE * Math.Max(LLmin1 - LLmax1 * LL, 0.0) * Q / Z6 ^ ncontinter
            Dim NonTruncatedQoH As Double = LLmax * LL * NonTruncatedQpH


            If NonTruncatedQpH = 0.0 Then Exit Sub


            ''new method
            ''es just a triangle

            Dim i2 As Integer = MyW.Find_iAtEL(B)
            ' The peak node is kept at least one index past the load node, so the first ramp
            ' always spans two distinct nodes.
            i2 = Math.Max(i1 + 1, i2)


            ' Among this module's routines only CalculateFootingLoad passes Bfooting. MyW.RES.y
            ' outside Yfooting ± 5/6·Bfooting adds nothing, inside ±1/3·Bfooting the factor is 1,
            ' and each outer band ramps to 1 over Bfooting/2; e.g. Bfooting 3, Yfooting 0, RES.y
            ' −1.75 gives (−1.75 + 2.5)/1.5 = 0.5.
            If Bfooting > 0.0 Then
                Dim Utopvert As Double
                Dim Ubotvert As Double
                Dim UmidThirdTopvert As Double
                Dim UmidThirdBotvert As Double
                Utopvert = Yfooting + 5 / 6 * Bfooting
                Ubotvert = Yfooting - 5 / 6 * Bfooting
                UmidThirdTopvert = Yfooting + 1 / 3 * Bfooting
                UmidThirdBotvert = Yfooting - 1 / 3 * Bfooting
                If MyW.RES.y <= Ubotvert Or MyW.RES.y >= Utopvert Then Exit Sub
                Dim ImpFactor As Double = 1.0
                If MyW.RES.y > Ubotvert And MyW.RES.y < UmidThirdBotvert Then
                    ImpFactor = (MyW.RES.y - Ubotvert) / (1 / 2 * Bfooting)
                End If

                If MyW.RES.y > UmidThirdTopvert And MyW.RES.y < Utopvert Then
                    ImpFactor = (Utopvert - MyW.RES.y) / (1 / 2 * Bfooting)
                End If

                NonTruncatedQpH = NonTruncatedQpH * Math.Abs(ImpFactor)
            End If

            Dim QpH_Is As Double


            ' First ramp: zero at EL(i1) and the full peak at EL(i2), interpolated by elevation,
            ' with each value added to both SurchargeK and SurchargeL.
            For i = i1 To i2 '
                QpH_Is = (MyW.RES.EL(i1) - MyW.RES.EL(i)) * NonTruncatedQpH / (MyW.RES.EL(i1) - MyW.RES.EL(i2))
                MyW.SurchargeK(i, MyN) += QpH_Is
                MyW.SurchargeL(i, MyN) += QpH_Is
            Next


            ' Second ramp runs from the peak at EL(i2) to QoH at the wall-bottom elevation ELSURP,
            ' for nodes up to ncap − 1.
            For i = (i2 + 1) To (ncap - 1)
                QpH_Is = NonTruncatedQpH - (MyW.RES.EL(i2) - MyW.RES.EL(i)) * (NonTruncatedQpH - NonTruncatedQoH) / (MyW.RES.EL(i2) - ELSURP)
                MyW.SurchargeK(i, MyN) += QpH_Is
                MyW.SurchargeL(i, MyN) += QpH_Is

            Next


            ' The last node ncap gets the bottom value QoH in SurchargeK only; SurchargeL is not
            ' changed there.
            MyW.SurchargeK(ncap, MyN) += NonTruncatedQoH


        End Sub


        'TESTED
        Public Shared Sub CalculateStripSurcharge(ByRef S As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndx As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef LF As Double, ByRef P3 As CountryLookup.ProjectModel)

            ' Builds the one-slice influence zone for this case and side and passes it to the
            ' overload that takes inS.
            Dim YLIM1 As Double
            Dim A3 As New SlopeStability2.SlopeAnalysis
            A3 = SetInflunceZoneAsSlidingSurface(MyN, ST, MyW, DR_SIDE, DS, YLIM1, P3)

            Call CalculateStripSurcharge(S, MyN, DR_SIDE, ST, MyW, DS, tempUserCode, SoilCaseIndx, UseStandardFactorB, StandardFactor, LF, A3, P3)

        End Sub
        ''' <summary>
        ''' Loads on the wall and field surcharges are skipped. The vertical load inside the zone
        ''' comes from inS.Qy_StripLoad with the first slice's bounds, and a zero load adds nothing.
        ''' </summary>
        Public Shared Sub CalculateStripSurcharge(ByRef S As SurchargeCalculations.Surcharge, ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndx As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef LF As Double, ByRef inS As SlopeStability2.SlopeAnalysis, ByRef P3 As CountryLookup.ProjectModel)

            Dim ITOP As Integer
            Dim y3Dmin, y3Dmax As Double
            If S.IsOnWall OrElse S.IsFieldSurcharge Then Exit Sub
            ITOP = ST.LeftSurface.GetUpperBound(0)
            Dim XX As Double = MyW.XCoordinate

            Dim DQy As Double = inS.Qy_StripLoad(MyN, S, inS.Slices(0).LeftX, inS.Slices(0).BottomLeftY, inS.Slices(0).RightX, inS.Slices(0).BottomLevel, inS.Slices(0).Eta, inS.Slices(0).RightSurfaceY, DS, y3Dmin, y3Dmax, LF, P3)
            If DQy = 0.0 Then Exit Sub

            Dim Xload As Double
            Dim Yload As Double
            ' The strip edge used as the load point is index 1 for DR_SIDE ≤ 0 and index 0
            ' otherwise. Its distance from the wall and its elevation for case MyN go to
            ' SetWMATAsurcharge as a parallel line load.
            If DR_SIDE <= 0 Then
                Xload = S.GetX(1)
                Yload = S.GetZ(1, MyN)
            Else
                Xload = S.GetX(0)
                Yload = S.GetZ(0, MyN)
            End If

            Dim X_FROM_WALL_LINEARLOAD As Double

            X_FROM_WALL_LINEARLOAD = Math.Abs(XX - Xload)


            SetWMATAsurcharge(MyN, DQy, DR_SIDE, ST, MyW, LOADTYPE_CONTINUOUS_FOOTING_AS_LINELOAD_PARALLEL, Yload, X_FROM_WALL_LINEARLOAD)

        End Sub



        'tested
        Public Shared Sub CalculateLineLoad(ByRef S As LineLoads.LineLoad, ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndx As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef LF As Double, ByRef P3 As CountryLookup.ProjectModel)

            ' Same pattern as the strip overload: build the one-slice zone, then delegate to the
            ' overload that takes inS.
            Dim A3 As New SlopeStability2.SlopeAnalysis
            Dim YLIM1 As Double
            A3 = SetInflunceZoneAsSlidingSurface(MyN, ST, MyW, DR_SIDE, DS, YLIM1, P3)
            Call CalculateLineLoad(S, MyN, DR_SIDE, ST, MyW, DS, tempUserCode, SoilCaseIndx, UseStandardFactorB, StandardFactor, LF, A3, P3)

        End Sub

        ''' <summary>
        ''' Works on a new SlopeAnalysis A3 filled from inS by Copy and CopySlices, so Qy_LineLoad
        ''' runs on A3 and not on inS; GetTotalQyLoad on A3 gives the load passed on.
        ''' </summary>
        Public Shared Sub CalculateLineLoad(ByRef S As LineLoads.LineLoad, ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndx As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef LF As Double, ByRef inS As SlopeStability2.SlopeAnalysis, ByRef P3 As CountryLookup.ProjectModel)

            Dim ITOP As Integer
            If S.IsOnWall Then Exit Sub
            ITOP = ST.LeftSurface.GetUpperBound(0)
            Dim XX As Double = MyW.XCoordinate

            Dim DQy As Double
            Dim A3 As New SlopeStability2.SlopeAnalysis
            inS.Copy(inS, A3)
            inS.CopySlices(inS, A3)
            A3.Qy_LineLoad(MyN, S, DS, inS, LF, P3)
            DQy = A3.GetTotalQyLoad()
            If DQy = 0.0 Then Exit Sub


            ' The line load's X and its elevation for case MyN give the distance from the wall and
            ' the load elevation.
            Dim Xload As Double = S.XPosition
            Dim Yload As Double = S.ZPositions(MyN)
            Dim X_FROM_WALL_LINEARLOAD As Double

            X_FROM_WALL_LINEARLOAD = Math.Abs(XX - Xload)

            SetWMATAsurcharge(MyN, DQy, DR_SIDE, ST, MyW, LOADTYPE_CONTINUOUS_FOOTING_AS_LINELOAD_PARALLEL, Yload, X_FROM_WALL_LINEARLOAD)

        End Sub

        ''' <summary>
        ''' The vertical load is LF times what MOD_Footings.P_FootingWithinSlice returns for footing
        ''' F and the first slice's bounds; y3Dmin and y3Dmax are passed through to it.
        ''' </summary>
        Public Shared Sub CalculateFootingLoad(ByRef F As FootingModule.Footing, ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCaseIndx As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef LF As Double, ByRef y3Dmin As Double, ByRef y3Dmax As Double, ByRef P3 As CountryLookup.ProjectModel)

            Dim A3 As New SlopeStability2.SlopeAnalysis
            Dim YLIM1 As Double
            A3 = SetInflunceZoneAsSlidingSurface(MyN, ST, MyW, DR_SIDE, DS, YLIM1, P3)
            Dim DQy As Double = LF * MOD_Footings.P_FootingWithinSlice(F, MyN, y3Dmin, y3Dmax, A3.Slices(0).LeftX, A3.Slices(0).RightX, DS, A3.Slices(0).BottomLeftY, A3.Slices(0).BottomLevel, P3)

            If DQy = 0.0 Then Exit Sub


            Dim ITOP As Integer
            Dim XX, XfootBL As Double



            ITOP = ST.LeftSurface.GetUpperBound(0)

            XX = MyW.XCoordinate
            ' The centre shifts by half the rotated plan extent, toward lower X for DR_SIDE 1 and
            ' higher X for −1; e.g. THETA 0, BaseWidthX 4, CenterX 20, DR_SIDE 1 gives 18.
            XfootBL = F.CenterX - DR_SIDE * (F.BaseWidthX / 2 * Math.Cos(ToRadians(F.THETA)) + F.BaseWidthY / 2 * Math.Sin(ToRadians(F.THETA)))


            Dim Yload As Double
            Dim DFPROJECTED_ACROSSWALL As Double
            Dim X_FROM_WALL_POINTLOAD As Double

            Yload = F.BaseElevation

            X_FROM_WALL_POINTLOAD = Math.Abs(XX - XfootBL)

            'FOR SHALLOW FOOTING Q2 is the distance of footing from inside of wall L-(B2/2*Sin(Theta +B5/2*cos(theta)
            DFPROJECTED_ACROSSWALL = Math.Abs(F.BaseWidthX * Math.Cos(ToRadians(F.THETA))) + Math.Abs(F.BaseWidthY * Math.Sin(ToRadians(F.THETA)))
            ' The projected width across the wall becomes Bfooting and CenterY becomes Yfooting,
            ' which switches on the footing window in SetWMATAsurcharge; the load type is the
            ' individual-footing code 0.
            SetWMATAsurcharge(MyN, DQy, DR_SIDE, ST, MyW, LOADTYPE_INDIVIDUAL_FOOTING_AS_POINTLOAD, Yload, X_FROM_WALL_POINTLOAD, DFPROJECTED_ACROSSWALL, F.CenterY)


        End Sub

        ''' <summary>
        ''' Builds a SlopeAnalysis with one slice spanning from the wall to the far limit found by
        ''' FindMaxElevationWithinInfluenceLine, and returns that limit through XlimSearch.
        ''' </summary>
        Public Shared Function SetInflunceZoneAsSlidingSurface(ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DR_SIDE As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XlimSearch As Double, ByRef P3 As CountryLookup.ProjectModel) As SlopeStability2.SlopeAnalysis

            Dim A3 As New SlopeStability2.SlopeAnalysis
            Dim MaxH, xmax As Double

            FindMaxElevationWithinInfluenceLine(MyN, ST, MyW, DR_SIDE, DS.ProjectInfo, MaxH, xmax, P3)
            ReDim A3.Slices(0)
            A3.Slices(0) = New SlopeStability2.Slice(0)
            ' Slice depth below the wall's surface point is 2, or 0.61 when UnitSystem is above 1,
            ' the same offset used in the search.
            Dim DelSlice As Double = 2
            If DS.ProjectInfo.UnitSystem > 1 Then
                DelSlice = Math.Round(2 * 0.3048, 2) ' 2 ft'
            End If

            ' For DR_SIDE ≤ 0 the far limit is the slice's left side at the surface, and the
            ' bottom drops to DelSlice below the surface at the wall on the right; the other
            ' branch mirrors this, with the wall on the left.
            If DR_SIDE <= 0 Then
                A3.Slices(0).LeftX = xmax
                A3.Slices(0).BottomLeftY = ModMain.Y_Surface(MyN, xmax, ST)
                Dim ITOP As Integer = ST.LeftSurface.GetUpperBound(0)
                A3.Slices(0).RightX = MyW.XCoordinate
                A3.Slices(0).Eta = A3.Slices(0).BottomLeftY
                A3.Slices(0).RightSurfaceY = ModMain.Y_Surface(MyN, MyW.XCoordinate, ST)
                A3.Slices(0).BottomLevel = ModMain.Y_Surface(MyN, MyW.XCoordinate, ST) - DelSlice
            Else
                A3.Slices(0).RightX = xmax
                A3.Slices(0).BottomLevel = ModMain.Y_Surface(MyN, xmax, ST)
                A3.Slices(0).RightSurfaceY = A3.Slices(0).BottomLevel
                A3.Slices(0).LeftX = MyW.XCoordinate
                A3.Slices(0).Eta = ModMain.Y_Surface(MyN, MyW.XCoordinate, ST)
                A3.Slices(0).BottomLeftY = ModMain.Y_Surface(MyN, MyW.XCoordinate, ST) - DelSlice
            End If
            XlimSearch = xmax
            Return A3
        End Function


    End Class

End Module
