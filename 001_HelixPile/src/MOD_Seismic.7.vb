#Region "GEOTEHNICAL and STRUCTURAL ANALYSIS and DESIGN"
'ooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooo
'                                                                        o
'     MM      MM  OOOOOOOO  DDDDDDD    SSSSSSS   OOOOOOOO  EEEEEEEE     o
'     M M    M M  O      O  D      D  S          O      O  E           o
'     M  M  M  M  O  OO  O  D      D  S          O  OO  O  EEEEEEEE     o
'     M   MM   M  O      O  D      D   SSSSSSS   O      O  E           o
'     M        M  OOOOOOOO  DDDDDDD           S  OOOOOOOO  EEEEEEEE     o
'                                                                        o
'ooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooooo
'
'************************************************************************************

Partial Module MOD_Seismic

    Partial Public Class SeismicWallResultCalculator
   
#Region "RESULT CALCULATION - Earth Pressure Coefficient - CSA & Ishihara & Machairas & Tsai"
        ''' <summary>
        ''' Spreads the total seismic thrust FEQ over the wall as a linear pressure from node iSUR
        ''' down to node nBase, writing the same value into EQ_I and EQ_J at each node. Elevations
        ''' in MyW.RES.EL fall as the index rises, so H is positive. H is ByRef and returns the
        ''' height used.
        ''' </summary>
        Public Shared Sub EQ_DistributeTrapezoid(ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef iSUR As Integer,
                        ByRef H As Double, ByRef FEQ As Double, ByRef nBase As Integer, ByRef nEXC As Integer, ByRef tempECHO As String, ByRef MySpaceS As String,
                        ByRef EQ_I() As Double, ByRef EQ_J() As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim i As Integer
            Dim myak As Double
            Dim myaki As Double
            '
            If ST.EQ_UseCustomTrapezoid = False Then
                If (ST.EQ_Hexc = False) Then
                    i = iSUR
                    ' H is zero when iSUR is the last node; Double division then gives Infinity or
                    ' NaN below rather than raising an error.
                    H = (MyW.RES.EL(iSUR) - MyW.RES.EL(MyW.NodeCount()))
                    myak = 2.0# * FEQ / H
                    ' Default shape: 1.6 FEQ/H at the top, falling by 1.2 FEQ/H per unit height to
                    ' 0.4 FEQ/H at depth H. The area equals FEQ and the resultant sits 0.6 H above
                    ' the base. Example: FEQ=100, H=10 gives 16 at top, 4 at base, (16+4)/2 x 10 =
                    ' 100.
                    myaki = 0.6 * myak / H
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 1.6 x Feqk x / H = 2 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.8 * myak, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.4 x Feqk x / H = 0.4 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.4 * FEQ / H, 3) & MyI.UnitS & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid with centroid at 60% of H:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "1.6 F", "eqk", "H", "wall", Math.Round(0.8 * myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "bot", "0.4 F", "eqk", "H", "wall", Math.Round(0.4 * FEQ / H, 3), MyI.UnitS & " (M-O soil Seismic pressure at top)")
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                        EQ_J(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                    Next i
                    EQ_I(iSUR) = 0.0#
                    EQ_J(MyW.NodeCount()) = 0.0#
                Else
                    'The effect of exacavation level nEXC is it forces the application of seismic pressures to occur from surface down to excavation level nEXC
                    i = iSUR
                    ' Here H runs from iSUR to nBase rather than to the last node, so the same
                    ' thrust is packed into a shorter height.
                    H = (MyW.RES.EL(i) - MyW.RES.EL(nBase))
                    myak = 2.0# * FEQ / H
                    myaki = 0.6 * myak / H
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 1.6 x Feqk x / H = 2 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.8 * myak, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.4 x Feqk x / H = 0.4 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.4 * FEQ / H, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Seismic pressures below bottom set to zero. " & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid with centroid at 60% of H:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "1.6 F", "eqk", "H", "exc", Math.Round(0.8 * myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "bot", "0.4 F", "eqk", "H", "exc", Math.Round(0.4 * FEQ / H, 3), MyI.UnitS & " (M-O soil Seismic pressure at top)")
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                        EQ_J(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                    Next i
                    EQ_I(iSUR) = 0.0#
                    ' CALC_EQ_R_Machairas_Iskander passes the same value for nEXC and nBase, so
                    ' this block is skipped for that call.
                    If nEXC < nBase Then
                        EQ_J(nEXC) = 0.0#
                        For i = nEXC + 1 To nBase
                            EQ_I(i) = 0.0#
                            EQ_J(i) = 0.0#
                        Next i
                        EQ_I(MyW.NodeCount()) = 0.0#
                        EQ_J(MyW.NodeCount()) = 0.0#
                    End If
                End If
            Else
                'User defined trapezoidal distribution for Mononobe Okabe, top percent
                tempECHO &= MySpaceS & "*     User defined trapezoidal distribution for Mononobe Okabe, top percent= " & Math.Round(ST.EQ_TrapTopPercent, 2) & "%" & vbCrLf
                Dim myLoadPercTop As Double = ST.EQ_TrapTopPercent
                '
                If (ST.EQ_Hexc = False) Then
                    'calculate unit loads at surface top
                    i = iSUR
                    H = (MyW.RES.EL(iSUR) - MyW.RES.EL(MyW.NodeCount()))
                    ' Custom shape with top percent p: top = 2 FEQ p/(100 H) and bottom = 2 FEQ/H
                    ' - top, so for p up to 100 the area stays FEQ. Example: FEQ=100, H=10, p=70
                    ' gives top 14, bottom 6, (14+6)/2 x 10 = 100. With p=50 the pressure is a
                    ' uniform 10.
                    myak = 2.0# * FEQ * (myLoadPercTop / 100.0#) / H
                    myaki = 0
                    ' At p of 100 or more the bottom stays zero, giving a triangle that peaks at
                    ' the surface.
                    If myLoadPercTop < 100 Then
                        'the excavation zone is set zero
                        myaki = Math.Max(FEQ * 2.0# / H - myak, 0)
                    End If
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid defined by user:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "2 " & Math.Round(myLoadPercTop, 3) & "% F", "eqk", "100 H", "wall", Math.Round(myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_OneParameterMergeTwoParameterFraction("EQ", "bot", "- EQ", "top", "-", "2 F", "eqk", "H", "wall", Math.Round(myaki, 3), MyI.UnitS)
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                        EQ_J(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                    Next i
                    EQ_I(iSUR) = 0.0#
                    EQ_J(MyW.NodeCount()) = 0.0#
                Else
                    'The effect of exacavation level nEXC is it forces the application of seismic pressures to occur from surface down to excavation level nEXC
                    'calculate unit loads at surface top
                    i = iSUR
                    H = (MyW.RES.EL(i) - MyW.RES.EL(nBase))
                    myak = 2.0# * FEQ * (myLoadPercTop / 100.0#) / H
                    myaki = 0
                    If myLoadPercTop < 100 Then
                        'the excavation zone is set zero
                        myaki = Math.Max(FEQ * 2.0# / H - myak, 0)
                    End If
                    tempECHO &= MySpaceS & "*     Seismic pressures below bottom set to zero. " & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid defined by user:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "2 " & Math.Round(myLoadPercTop, 3) & "% F", "eqk", "100 H", "exc", Math.Round(myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_OneParameterMergeTwoParameterFraction("EQ", "bot", "- EQ", "top", "-", "2 F", "eqk", "H", "exc", Math.Round(myaki, 3), MyI.UnitS)
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                        EQ_J(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                    Next i
                    EQ_I(iSUR) = 0.0#
                    If nEXC < nBase Then
                        EQ_J(nEXC) = 0.0#
                        For i = nEXC + 1 To nBase
                            EQ_I(i) = 0.0#
                            EQ_J(i) = 0.0#
                        Next i
                        EQ_I(MyW.NodeCount()) = 0.0#
                        EQ_J(MyW.NodeCount()) = 0.0#
                    End If
                End If
            End If
            '
            If nBase < MyW.NodeCount() Then
                'the depth of the wall is below excavation level, so there is no seismic pressure acting behind the wall below excavation level
                For i = nBase + 1 To MyW.NodeCount()
                    EQ_I(i) = 0.0#
                    EQ_J(i) = 0.0#
                Next i
            End If
        End Sub
        '
#Region "CALC EQ_R Mononobe-Okabe Values-- Machairas Iskander    4 Nov 2015"
        '
        Public Shared Sub EQ_PassToWall(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                        ByRef EQI() As Double, ByRef EQJ() As Double, ByRef ST As StageListHelpers.StageSettings, ByRef n As Integer)
            '--------------------------------
            '/ ASSIGN SEISMIC PRESSURE TO WALL
            Select Case DR_SIDE
                ' Column MyN of MyW.EQI and MyW.EQJ receives nodes 0 to n. A DR_SIDE other than
                ' -1, 0 or 1 leaves them untouched.
                Case 0
                    For i As Integer = 0 To n                   '// DEEP SOIL
                        MyW.EarthquakeAc(i, MyN) = EQI(i)
                        MyW.EarthquakeAd(i, MyN) = EQJ(i)
                    Next i
                Case -1
                    For i As Integer = 0 To n
                        MyW.EarthquakeAc(i, MyN) = EQI(i)
                        MyW.EarthquakeAd(i, MyN) = EQJ(i)
                    Next i
                Case 1
                    For i As Integer = 0 To n
                        ' Soil retained on the right pushes in the opposite direction, so the sign
                        ' is reversed.
                        MyW.EarthquakeAc(i, MyN) = -EQI(i)
                        MyW.EarthquakeAd(i, MyN) = -EQJ(i)
                    Next i
            End Select
            '
            If (ST.EQ_Hexc = True) Then
                MyW.EarthquakeAd(n, MyN) = 0.0# 'excavation at surface
                ' Zeroes nodes n+1 to Nd()-1; the i < Nd() test leaves the last node as it was.
                For i As Integer = n + 1 To MyW.NodeCount()
                    If i < MyW.NodeCount() Then                        '// DEEP SOIL
                        MyW.EarthquakeAc(i, MyN) = 0
                        MyW.EarthquakeAd(i, MyN) = 0
                    End If
                Next i
            End If
        End Sub

        Public Shared Sub CALC_EQ_R_Machairas_Iskander(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef aSUR As Double, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim iSUR As Integer
            Dim iLR_ As Integer

            Dim C As Double
            Dim F As Double
            Dim SV As Double

            Dim FEQ_L As Double

            iLR_ = MyW.NodeCount
            Dim nExc As Integer = iLR_

            iSUR = MyW.RES.bc(MyN)
            Dim YsurL As Double = ModMain.Y_Surface(MyW.RES.x, ST)
            Dim YsurR As Double = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)

            iLR_ = MyW.NodeCount
            Select Case DR_SIDE
                Case -1 'RETAIN ON LEFT OF SECTION
                    If (YsurR > YsurL) Then
                        'The wall retains on the right side
                        iSUR = MyW.NodeCount()
                        iLR_ = MyW.NodeCount()
                    End If
                Case 1 'RETAIN ON RIGHT OF SECTION
                    If (YsurR < YsurL) Then
                        ' When the right ground lies below the left, the thrust starts at the node
                        ' at the right surface elevation.
                        iSUR = MyW.Find_iAtEL(YsurR)
                        iLR_ = MyW.NodeCount()
                    End If
            End Select
            '
            Dim EQ_IL(iLR_) As Double, EQ_IR(iLR_) As Double, EQ_JL(iLR_) As Double, EQ_JR(iLR_) As Double
            Dim dKxEffL(iLR_) As Double, dKxEffR(iLR_) As Double
            Dim dKyEffL(iLR_) As Double, dKyEffR(iLR_) As Double
            Dim EQ_IL_Temp(iLR_) As Double, EQ_IR_Temp(iLR_) As Double
            Dim K_EQ_R(iLR_) As Double, UWEQ_R(iLR_) As Double
            Dim EQ_JL_SoilResult(iLR_) As Double, EQ_JR_SoilResult(iLR_) As Double 'Net Effective (EQ Soil pressure) - EQ
            Dim K_EQ_L(MyW.NodeCount) As Double, UWEQ_L(MyW.NodeCount) As Double  'total pressure
            Dim EQ_JL_WaterResult(iLR_) As Double 'Seismic loads (FWL) - UWEQ
            '
            Dim H As Double
            Dim alL As Double
            Dim alR As Double
            Dim Ysur As Double

            Dim WL_EQ As Double
            '
            ST.GetLeftRightWaterElev(alL, alR, MyW)

            ' Only the size of the horizontal acceleration matters. az enters as the vertical
            ' factor (1 - az).
            Dim aX As Double = Math.Abs(ST.EQ_ax)
            Dim aY As Double = ST.EQ_az
            Dim aWALL As Double = aX / (1.0# - aY)

            ' Both factors are 1, leaving c and friction unfactored.
            Dim gamma_Q = 1.0
            Dim gamma_s As Double = 1.0

            Dim isVALID As Boolean
            Dim totKEAA As Integer

            If DR_SIDE = -1 Then
#Region "LEFT SOIL"
                '/ FIND WATER FORCE FROM GROUND WATER TABLE- point of the EQ application
                Ysur = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).Y
                If (Ysur < alL) Then WL_EQ = (alL - Ysur) * GWT.Height * MyI.ConvG

                For i As Integer = 0 To iLR_
                    SV = MyW.AtRestV(i, MyN) 'Overburden pressures
                    C = MyW.ActiveSpringsA(i).c(MyN) * gamma_s
                    F = MyW.ActiveSpringsA(i).Fr(MyN) * gamma_Q
                    ' Nodes with no positive overburden keep the zero coefficient of the freshly
                    ' sized arrays, so they add no pressure.
                    If (SV > 0) Then
                        dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        ' A sample calculation is written only when the soil index changes, and
                        ' always at the last node. totKEAA holds the last index echoed.
                        If MyW.ActiveSpringsA(i).SoilIndex(MyN) <> totKEAA Or i = iLR_ Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            K_EQ_L(i) = SV * dKxEffL(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(K_EQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.ActiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    K_EQ_L(i) = SV * dKxEffL(i)
                    '
                    C = MyW.ActiveSpringsB(i).c(MyN) * gamma_s
                    F = MyW.ActiveSpringsB(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.ActiveSpringsB(i).SoilIndex(MyN) <> totKEAA Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            UWEQ_L(i) = SV * dKxEffR(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(UWEQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    UWEQ_L(i) = SV * dKxEffR(i)
                Next i

                '== WATER PRESSURE
                For i As Integer = 0 To iLR_ 'includes surface
                    EQ_JL_WaterResult(i) = Math.Abs(MyW.WaterPressureO(i, MyN)) * dKyEffL(i)
                Next i
#End Region
            Else
#Region "RIGHT SOIL"
                '/ FIND WATER FORCE FROM GROUND WATER TABLE- point of the EQ application
                Ysur = ModMain.Y_Surface(MyW.XCoordinate() + MyW.RES.W, ST)
                If (Ysur < alR) Then WL_EQ = (alR - Ysur) * GWT.Height * MyI.ConvG
                ' Starting at -1 makes any soil index of 0 or more differ at the first node.
                totKEAA = -1
                '
                For i As Integer = 0 To iLR_
                    ' WL_EQ is free water standing above the right surface, (alR - Ysur) times the
                    ' water unit weight, taken off the total vertical stress. Example: 2 of water
                    ' head with g 9.81 and ConvG 1 gives 19.62.
                    SV = MyW.AtRestU(i, MyN) - WL_EQ 'Overburden pressures
                    C = MyW.PassiveSpringsA(i).c(MyN) * gamma_s
                    F = MyW.PassiveSpringsA(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.PassiveSpringsA(i).SoilIndex(MyN) <> totKEAA Or i = iLR_ Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffL(i) = KEFF_R_SHI(F, C, aX, aY, SV, isVALID, tempECHO, MySpaceS, MyI)
                            K_EQ_L(i) = SV * dKxEffL(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(K_EQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.PassiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    K_EQ_L(i) = SV * dKxEffL(i)
                    '
                    C = MyW.PassiveSpringsB(i).c(MyN) * gamma_s
                    F = MyW.PassiveSpringsB(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.PassiveSpringsB(i).SoilIndex(MyN) <> totKEAA Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            UWEQ_L(i) = SV * dKxEffR(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective  = " & Math.Round(UWEQ_L(i), 3) & " " & MyI.UnitS & vbCrLf
                            totKEAA = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    UWEQ_L(i) = SV * dKxEffR(i)
                Next i

                '== WATER PRESSURE
                For i As Integer = 0 To iLR_ 'includes surface
                    'CALCULAIONS of EQ_wL
                    EQ_JL_WaterResult(i) = Math.Abs(MyW.WaterPressureP(i, MyN)) * dKyEffL(i)
                Next i
#End Region
            End If

            'NEGATIVE OVERBURDEN PRESSURE TREATMENT
            For i As Integer = 0 To iLR_ - 1
                ' Elevations fall with the index, so DeltaHI is the positive element height.
                Dim DeltaHI As Double = MyW.RES.EL(i) - MyW.RES.EL(i + 1)
                FEQ_L += DeltaHI * Math.Max(UWEQ_L(i) + K_EQ_L(i + 1), 0.0#) / 2.0#
            Next

            tempECHO &= MySpaceS & "*     TOTAL HORIZONTAL SEISMIC THRUST DUE TO SOIL Feqk= " & Math.Round(FEQ_L, 3) & MyI.Pigment & vbCrLf
            If OptRecordXML Then
                MyXML.Add_SimpleEqual("F", "eqk", Math.Round(FEQ_L, MyI.RoundF), MyI.UnitF & " per " & MyI.UnitL & "(total soil seismic thrust)")
                MyXML.Add_SimpleEqual("H", "", Math.Round(H, 3), MyI.UnitL)
            End If

            ' K_EQ_L and UWEQ_L are passed as EQ_I and EQ_J and are replaced by the trapezoid.
            ' iLR_ serves as both the base node and the excavation node.
            EQ_DistributeTrapezoid(ST, MyW, iSUR, H, FEQ_L, iLR_, nExc, tempECHO, MySpaceS, K_EQ_L, UWEQ_L, MyI, OptRecordXML, MyXML)
            '
            'FIND SURCHARGE IN ZONE ABOVE SURFACE
            Dim dSurchAbove As Double = 1.0
            Dim YsurSide As Double
            Dim YwaterSide As Double
            Dim yLsurcharge As Double
            Dim yRsurcharge As Double
            Dim iLRsurcharge As Integer
            If DR_SIDE = -1 Then '//RETAIN ON LEFT OF SECTION
                YsurSide = ModMain.Y_Surface(MyW.RES.x, ST)
                iLRsurcharge = MyW.NodeCount()
                YwaterSide = alL
                yLsurcharge = MyW.RES.Top - MyW.RES.L
                yRsurcharge = yLsurcharge
            ElseIf DR_SIDE = 1 Then
                YsurSide = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                iLRsurcharge = MyW.NodeCount()
                YwaterSide = alR
                yLsurcharge = MyW.RES.Top - MyW.RES.L
                yRsurcharge = yLsurcharge
            End If
            nExc = MyW.NodeCount()

            Dim YaboveL As Double = Math.Max((YwaterSide - YsurSide), 0)
            Dim YaboveR As Double = Math.Max((yRsurcharge - yLsurcharge), 0)
            For i As Integer = 0 To iLR_
                ' EQ_JL_SoilResult and EQ_JR_SoilResult start at zero, so this keeps only the
                ' non-negative trapezoid value.
                EQ_JL_SoilResult(i) = Math.Max(K_EQ_L(i) + EQ_JL_SoilResult(i), 0)
                EQ_JR_SoilResult(i) = Math.Max(UWEQ_L(i) + EQ_JR_SoilResult(i), 0)
            Next i
            EQ_PassToWall(MyW, MyN, DR_SIDE, EQ_JL_SoilResult, EQ_JR_SoilResult, ST, iLR_)

        End Sub

        '== CALCULATE EQ DATA FOR RIGHT SIDE ================================================================="
        'M-0 active earth pressure coefficient
        Public Shared Function KEFF_R_Machairas_Iskander(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double, ByRef GZ1 As Double,
                                                         ByRef isVALID As Boolean,
                                                         ByRef aSUR As Double, ByRef aWALL As Double) As Double
            Dim aiae As Double
            Dim Keae As Double
            Dim KeaeCoul As Double
            Dim aPsi As Double
            '
            Dim yFR As Double = Math.PI / 2.0# - aWALL
            isVALID = False
            Try
                '
                aiae = Math.Atan(aX / (1.0# - aY))
                Dim dNR As Double = GZ1 * Math.Cos(aSUR) * Math.Cos(aSUR + aiae) * (1.0# - aY) / Math.Cos(aiae) + C * Math.Cos(F) * Math.Sin(F)
                'sqrt       C**2*Cos(F)**2+2*Y*Cz*Cos(F)*Ca*Cos(S+A)*(1-ky)*Sin(F)/Cos(A)+Y**2*Cz**2*Ca**2*(1-ky)**2*(Cos(S+A)**2-Cos(F)**2)/Cos(A)**2
                Dim dRT As Double = Math.Pow((GZ1 * Math.Cos(aSUR) * (1.0# - aY)), 2) * (Math.Pow(Math.Cos(aSUR + aiae), 2) - Math.Pow(Math.Cos(F), 2)) / Math.Pow(Math.Cos(aiae), 2) +
                    Math.Pow(C * Math.Cos(F), 2) + 2.0# * C * GZ1 * Math.Cos(F) * Math.Sin(F) * Math.Cos(aSUR) * Math.Cos(aSUR + aiae) * (1.0# - aY) / Math.Cos(aiae)
                ' A negative radicand gives NaN here without an exception. The NaN check below
                ' then sets the coefficient to zero, and the final result becomes zero.
                dRT = Math.Sqrt(dRT)
                Dim dQ As Double = (dNR - dRT) / Math.Pow(Math.Cos(F), 2)
                'EX4: CALCULATE MACHAIRAS - ISKANDER SOIL PRESSURE
                'B=(2*Cos(A)*Cos(S+A)*Q/(Cos(S)*(1-ky)*Cz)-1)*Sin(2*(S-Phi)) + Sin(2*(A+Phi))
                Dim dY As Double = (2.0# * Math.Cos(aiae) * Math.Cos(aSUR + aiae) * dQ / (Math.Cos(aSUR) * (1.0# - aY) * GZ1) - 1.0#) * Math.Sin(2.0# * (aSUR - yFR)) + Math.Sin(2.0# * (aiae + yFR))
                'A=(2*Cos(A)*Cos(S+A)*Q/(Cos(S)*(1-ky)*Cz)-1)*(Cos(S-Phi))^2+(Sin(A+Phi))^2
                dRT = (2.0# * Math.Cos(aiae) * Math.Cos(aSUR + aiae) * dQ / (Math.Cos(aSUR) * (1.0# - aY) * GZ1) - 1.0#) * Math.Pow(Math.Cos(aSUR - yFR), 2) + Math.Pow(Math.Sin(aiae + yFR), 2)
                'X=atan(B/(2*A))
                Dim dX As Double = Math.Atan(dY / (2.0# * dRT))
                'KAEX = Cos(S)*(1-ky)*((Sin(A+Phi))^2-(Cos(S-Phi))^2)/(Cos(X)*Cos(S+A)*Cos(A))+2*Q*(Cos(S-Phi))^2/(Cz*Cos(X))
                Keae = Math.Cos(aSUR) * (1.0# - aY) * (Math.Pow(Math.Sin(aiae + yFR), 2) - Math.Pow(Math.Cos(aSUR - yFR), 2)) / (Math.Cos(dX) * Math.Cos(aSUR + aiae) * Math.Cos(aiae)) + 2.0# * dQ * Math.Pow(Math.Cos(aSUR - yFR), 2) / (GZ1 * Math.Cos(dX))
                'KAEX=KAEX*Cos(X+Phi)
                Keae *= Math.Cos(dX + yFR)
                ' A negative coefficient returns zero at once, skipping the Coulomb step.
                If (Keae < 0) Then
                    KEFF_R_Machairas_Iskander = 0.0#
                    Exit Function
                End If
                If Double.IsNaN(Keae) Then
                    Keae = 0
                End If
                'calculate Coulomb active earth pressure at AY
                KeaeCoul = MODsoils.Coulomb_Ka(F, aWALL, aSUR, dX, True, True)

                'CALCULATE COMPONENT CONTRIBUTED BY DISPLACEMENT THRESHHOLD5
                Dim KeaeMK As Double = Math.Max(GZ1 * KeaeCoul - 2.0# * C * Math.Sqrt(KeaeCoul), 0.0)
                '2. CALCULATE EFFECTIVE EQ Keae
                aPsi = (Keae * GZ1 - KeaeMK) / GZ1
                aPsi = Math.Max(aPsi, 0.0#)
            Catch ex As Exception
            End Try
            ' aPsi stays zero if anything in the Try block throws.
            KEFF_R_Machairas_Iskander = aPsi
        End Function
#End Region '== ROUTINE COULOMB ACTIVE EARTH PRESSURE FOR DISPLACEMENT THRESHHOLD
#End Region


    End Class
End Module
#End Region 'GEOTEHNICAL and STRUCTURAL ANALYSIS and DESIGN
