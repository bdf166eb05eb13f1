' Computes seismic hydrodynamic water pressures along a wall and the seismic coefficients behind
' them. CALC_EQ_Hydrodynamic walks the wall nodes once per side and gets each node's Westergaard
' pressure from DynamicWaterPressure; the overload taking MyXML also writes the formula for
' sampled nodes. It zeroes the pressure where the permeability mode treats the soil as impervious
' and sums both sides into EQIw and EQJw. The impervious test uses the same threshold as
' SoilIsDynamicallyPerviousEC8, which Return_KaEQ uses to choose pervious or impervious
' Mononobe-Okabe input. Seismic_BuildingCodeAx, DM08_EQ_Italian and the DM08_EQ_* helpers rewrite
' the stage's EQ_ax, EQ_az and alpha/beta factors from soil type, wall height and grain size.
Partial Module MOD_Seismic
Partial Public Class SeismicWallResultCalculator
    ' Stage.EQ_Method code of the Seed-Whitman method with EC8 factors (Bray et al.): 15, the method for which the seismic form forces R to 1
    Private Enum EQmethod As Integer
        SeedWhitmanWithEC8_as_Bray_etal = 15
    End Enum

    ''' <summary>
    ''' Fills EQIw and EQJw, each sized WresultsNDIR+1, with the left-side plus right-side
    ''' hydrodynamic pressure at each wall node; the two arrays get identical values except at node
    ''' iLtopEL. kFlag picks the permeability rule: -1 tests each soil's ShearStiffnessX against
    ''' limK, 0 zeroes every node that reaches the permeability step, and 1 or any other value keeps
    ''' the Westergaard value. When DR_SIDE is 1 or more, every value is negated at the end.
    ''' </summary>
    Public Shared Sub CALC_EQ_Hydrodynamic(ByRef MyN As Integer, ByRef kFlag As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyB As BoringHelpers.Boring, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef EQIw() As Double, ByRef EQJw() As Double, ByRef ModelFromWaterPressureB As Boolean, ByRef tempECHO As String, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef OptRecordXML As Boolean,
                                                    ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                    ByRef P3 As CountryLookup.ProjectModel)
        Dim i As Integer, Wtype As Double, rMINW As Double, AbsGW As Double, WresultsNDIR As Integer, Z As Double, ELw As Double
        Dim LeftActiveL As Double, RightActiveL As Double, preZWL As Double, preZWR As Double
        Dim iLtopEL As Integer, ZSL As Double, ZSR As Double, firstOne As Boolean
        Dim layerINDX As Integer, _
             kH As Double, kEQ As Double, limK As Double, tempKx As Double, gw As Double, Outcrop As Double,
            iZwallBot As Integer
        Dim Hw_depth() As Double
        ' With custom surface lines, an equivalent boring is generated at the wall face before any
        ' soil is queried below: at RES.x for DR_SIDE of 0 or less, at XCoordinate + RES.W
        ' otherwise.
        If UseCustomLineMode Then
            If DR_SIDE <= 0 Then
                'Left side (default )
                DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.RES.x, DS, MyB, MySoils, P3)
            Else
                DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, MyW.XCoordinate + MyW.RES.W, DS, MyB, MySoils, P3)
            End If
        End If

        ' Permeability threshold below which a soil counts as impervious under kFlag -1. The value
        ' 5.0E-04 is scaled by the ratio of the length factors of unit set 1 and the project's
        ' unit set, the same conversion SoilIsDynamicallyPerviousEC8 applies.
        limK = 5.0E-04
        'convert to x/s
        limK = limK * (UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L)

        If OptRecordXML And kFlag = -1 Then
            MyXML.Add_SimpleEqual("K", "x.limit", Math.Round(limK, 9), MyI.UnitL & " per sec. permeability limit per EC8 for impervious behavior")
        End If


        WresultsNDIR = MyW.NodeCount

        'force a higher WpresL and WpresR calc if necessary 
        If ST.EQ_Hexc Then
            WresultsNDIR = MyW.RES.bb(MyN)
        End If

        iZwallBot = MyW.NodeCount
        ' With EQ_Hexc the node range ends at NodeCount, and a negative count exits before the
        ' arrays are resized, leaving EQIw and EQJw as the caller passed them.
        If ST.EQ_Hexc = True Then
            WresultsNDIR = iZwallBot
            If WresultsNDIR < 0 Then Exit Sub
        End If

        ' ReDim gives zero-filled arrays of WresultsNDIR+1 entries, so the ignore option below
        ' returns all zeros with both arrays correctly sized.
        ReDim EQIw(WresultsNDIR)
        ReDim EQJw(WresultsNDIR)

        If ST.EQ_IgnoreFreeWaterHydrodynamic Then

            If OptRecordXML = False Then
            Else
                MyXML.Add_SimpleText("Hydrodynamic water pressures (Westergaard) ignored by user option.")
            End If
            Return

        End If
        ReDim Hw_depth(WresultsNDIR)

        ' Only the magnitude of the horizontal acceleration drives the pressure: kH below is
        ' |EQ_ax| times an Outcrop factor of 1.
        rMINW = Math.Abs(ST.EQ_ax)
        AbsGW = ST.EQ_az

        kEQ = rMINW / (1.0 - AbsGW)

        If DR_SIDE <= 0 Then
            ZSL = ModMain.Y_Surface(MyW.XCoordinate + MyW.RES.W, ST)
            ZSR = MyW.ReturnBottom
            iZwallBot = MyW.NodeCount
        Else
            Dim tempID As Integer = ST.LeftSurface.GetUpperBound(0)
            iZwallBot = CInt(MyW.ReturnBottom)
            ZSL = ModMain.Y_Surface(MyW.XCoordinate, ST)
        End If


        ' On the default side, Z and ZSL are the ground at the wall's X and the water level comes
        ' from WaterData.Z. On the opposite side, Z and ZSR are the ground at X+W, iLtopEL is the
        ' node at that elevation, and the water level is WaterData.PrimaryValue.
        If DR_SIDE <= 0 Then
            'Left side (default )   
            Dim tempID As Integer = ST.LeftSurface.GetUpperBound(0)
            Z = ModMain.Y_Surface(MyW.XCoordinate, ST)
            ELw = ST.WaterData.Z
            ZSL = Z
        Else
            'opposite side (DR_SIDE = 1)
            Z = ModMain.Y_Surface(MyW.XCoordinate + MyW.RES.W, ST)
            iLtopEL = MyW.Find_iAtEL(Z)
            ELw = ST.WaterData.PrimaryValue
            ZSR = Z
        End If
        ' iLtopEL starts at 0, the default for an Integer local, and is set only on the opposite
        ' side; the clamp keeps the write after the left loop at a non-negative index.
        iLtopEL = Math.Max(iLtopEL, 0)

        ST.GetLeftRightWaterElev(preZWL, preZWR, MyW)
        ' The Westergaard height Hw on each side is the water level above the elevation of the
        ' last node in range, never negative. For example, left water at 10 and the last node at
        ' -5 gives LeftActiveL = 15, while water below that node gives 0.
        LeftActiveL = Math.Max(preZWL - MyW.RES.EL(WresultsNDIR), 0.0)
        RightActiveL = Math.Max(preZWR - MyW.RES.EL(WresultsNDIR), 0.0)


        ' gw enters DynamicWaterPressure as the water unit weight, shown as gamma w in the
        ' recorded formula.
        gw = GWT.Height * MyI.ConvG
        Outcrop = 1.0
        kH = rMINW * Outcrop


        layerINDX = -1
        'left side
        For i = 0 To WresultsNDIR

            ' Left loop: nodes at or above the left water level get 0. Below it, the Westergaard
            ' value is computed from the left water level and the node's WaterPressureO.
            If MyW.RES.EL(i) >= preZWL Then
                Wtype = 0.0
                GoTo Continuation
            Else
                firstOne = False
                If ST.UseCenterWaterDrawdown AndAlso MyW.RES.EL(i) >= ZSL Then GoTo Continuation
                'Hydrodynamic pressure, Westergaard
                Wtype = DynamicWaterPressure(gw, kH, LeftActiveL, preZWL, MyW.RES.EL(i), ModelFromWaterPressureB,
                                              MyW.WaterPressureO(i, MyN))


                If OptRecordXML = True Then
                    'record  calculation for latest soil layer in XML file... 
                    If (layerINDX <> MyW.ActiveSpringsA(i).SoilIndex(MyN)) Or (i = WresultsNDIR) Or (i = iZwallBot) Then
                        MyXML.Add_SimpleText("Sample hydrodynamic pressure calculation on left side at El. " & Math.Round(MyW.RES.EL(i), 3))
                        Wtype = _
            DynamicWaterPressure(gw, kH, LeftActiveL, preZWL, MyW.RES.EL(i), ModelFromWaterPressureB, _
                                  MyW.WaterPressureO(i, MyN), MyXML, MyI)

                        layerINDX = MyW.ActiveSpringsA(i).SoilIndex(MyN)
                        firstOne = True
                    End If
                End If



            End If


            ' Nodes above the surface ZSL, while the wall top is also above it, keep the
            ' free-water value without the permeability test; all other nodes go through kFlag.
            If MyW.RES.EL(i) >= ZSL And ST.WallTopActive > ZSL Then
                Wtype = Wtype
            Else

                Select Case kFlag
                    Case Is = -1
                        If MyW.RES.EL(i) <= ZSL Then 'this check should be unecessary, but we may want to skip projecting lines in unexcavated soils
                            tempKx = ModMain.SoilAt_XYZ(MyN, MyW.RES.x, MyW.RES.EL(i), ST, MyB, P3.Sleeves, tempUserCode, False, DS, False, False, False, P3).ShearStiffnessX
                            ' Only values strictly below limK count as impervious, so a value
                            ' equal to limK keeps the pressure, matching
                            ' SoilIsDynamicallyPerviousEC8.
                            If tempKx < limK Then
                                'consider this impervious context
                                Wtype = 0.0
                                If OptRecordXML = True Then
                                    If firstOne Then
                                        'record  calculation for latest soil layer in XML file... 
                                        MyXML.Add_SimpleEqual("K", "x", CStr(Math.Round(tempKx, 8)), MyI.UnitL & " per sec")
                                        MyXML.Add_SimpleEqual("q", "hydrodynamic", "0", MyI.UnitS & " (soil treated as impervious)")
                                        firstOne = False
                                    End If
                                End If
                            End If
                        End If
                    Case Is = 0
                        Wtype = 0.0
                        If OptRecordXML = True Then
                            If firstOne Then
                                'record  calculation for latest soil layer in XML file... 
                                MyXML.Add_SimpleEqual("q", "hydrodynamic", "0", MyI.UnitS & " (soil treated as impervious)")
                                firstOne = False
                            End If
                        End If
                    Case Is = 1
                    Case Else
                End Select
                ' Reset here so an impervious note is written only for the node at which a sample
                ' was just recorded.
                firstOne = False
            End If
Continuation:

            ' The left loop assigns and the right loop adds, so the right loop must run second for
            ' the arrays to hold the sum of both sides.
            EQIw(i) = Wtype
            EQJw(i) = Wtype
        Next

        ' When the reference surface is above the water level, the value in EQIw at node iLtopEL
        ' is cleared while EQJw keeps it; an out-of-range index is absorbed by the empty Catch.
        If Z > ELw Then
            Try
                EQIw(iLtopEL) = 0.0
            Catch ex As Exception
            End Try
        End If


        layerINDX = -1
        'right side
        For i = 0 To WresultsNDIR
            If MyW.RES.EL(i) >= preZWR Then
                Wtype = 0.0
                GoTo Continuation2
            Else
                firstOne = False
                If ST.UseSeepage AndAlso MyW.RES.EL(i) >= ZSR Then GoTo Continuation2
                'Hydrodynamic pressure, Westergaard
                Wtype = _
            DynamicWaterPressure(gw, kH, RightActiveL, preZWR, MyW.RES.EL(i), ModelFromWaterPressureB, _
                                  MyW.WaterPressureP(i, MyN))

                If OptRecordXML = True Then
                    'record  calculation for latest soil layer in XML file... 
                    If (layerINDX <> MyW.PassiveSpringsA(i).SoilIndex(MyN)) Or (i = WresultsNDIR) Or (i = iZwallBot) Then
                        MyXML.Add_SimpleText("Sample hydrodynamic pressure calculation on right side at El. " & Math.Round(MyW.RES.EL(i), 3))
                        Wtype = _
            DynamicWaterPressure(gw, kH, RightActiveL, preZWR, MyW.RES.EL(i), ModelFromWaterPressureB, _
                                  MyW.WaterPressureP(i, MyN), MyXML, MyI)

                        layerINDX = MyW.PassiveSpringsA(i).SoilIndex(MyN)
                        firstOne = True
                    End If
                End If
            End If

            If MyW.RES.EL(i) >= ZSR And ST.WallTopActive > ZSR Then
                Wtype = Wtype
            Else

                Select Case kFlag
                    Case Is = -1
                        If MyW.RES.EL(i) <= ZSR Then 'this check should be unecessary, but we may want to skip projecting lines in unexcavated soils
                            tempKx = ModMain.SoilAt_XYZ(MyN, MyW.RES.x, MyW.RES.EL(i), ST, MyB, P3.Sleeves, tempUserCode, False, DS, False, False, False, P3).ShearStiffnessX
                            If tempKx < limK Then
                                'consider this impervious context
                                Wtype = 0.0
                                If OptRecordXML = True Then
                                    If firstOne Then
                                        'record  calculation for latest soil layer in XML file... 
                                        MyXML.Add_SimpleEqual("K", "x", Math.Round(tempKx, 8), MyI.UnitL & " per sec")
                                        MyXML.Add_SimpleEqual("q", "hydrodynamic", "0", MyI.UnitS & " (soil treated as impervious)")
                                        firstOne = False
                                    End If
                                End If
                            End If
                        End If
                    Case Is = 0
                        Wtype = 0.0
                        If OptRecordXML = True Then
                            If firstOne Then
                                'record  calculation for latest soil layer in XML file... 
                                MyXML.Add_SimpleEqual("q", "hydrodynamic", "0", MyI.UnitS & " (soil treated as impervious)")
                                firstOne = False
                            End If
                        End If
                    Case Is = 1
                    Case Else
                End Select
                firstOne = False
            End If
Continuation2:
            EQIw(i) += Wtype
            EQJw(i) += Wtype
        Next

        ' Opposite-side runs flip the sign of every summed value.
        If DR_SIDE >= 1 Then
            Try
                For i = 0 To WresultsNDIR
                    EQIw(i) *= -1.0
                    EQJw(i) *= -1.0
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' ww is the depth of Zcur below ELwater, floored at 0. Without pore pressures, q = 7/8 * kH *
    ''' gw * sqrt(Hw * ww); for example kH 0.2, gw 9.81, Hw 10 and ww 4 give 0.175 * 9.81 *
    ''' sqrt(40), about 10.86. With UseWaterPressureB, the pore pressure u takes the place of gw *
    ''' ww, so q = 7/8 * kH * sqrt(gw * u * Hw), equal to the first form when u equals gw * ww. Any
    ''' exception yields 0.
    ''' </summary>
    Public Shared Function DynamicWaterPressure(ByRef gw As Double, ByRef kH As Double, ByRef Hw As Double, _
                                                ByRef ELwater As Double, ByRef Zcur As Double, _
                                                ByRef UseWaterPressureB As Boolean, ByRef u As Double) As Double
        Dim ww As Double, WhydrodynamicPressures As Double
        Try
            ww = Math.Max(0.0, (ELwater - Zcur))
            If UseWaterPressureB = False Then
                WhydrodynamicPressures = 7.0# * kH * gw * Math.Sqrt((Hw * ww)) / 8.0# 'Westergaard
            Else
                WhydrodynamicPressures = 7.0# * kH * Math.Sqrt((gw * u * Hw)) / 8.0# 'Westergaard
            End If

            DynamicWaterPressure = WhydrodynamicPressures
        Catch ex As Exception
            DynamicWaterPressure = 0.0
        End Try
    End Function
    ''' <summary>
    ''' Same arithmetic as the overload above. It also writes the formula, the result rounded to 3
    ''' decimals and the unit to MyXML, and CALC_EQ_Hydrodynamic calls it only for sampled nodes.
    ''' </summary>
    Public Shared Function DynamicWaterPressure(ByRef gw As Double, ByRef kH As Double, ByRef Hw As Double, _
                                                ByRef ELwater As Double, ByRef Zcur As Double, _
                                                ByRef UseWaterPressureB As Boolean, ByRef u As Double,
                                                ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
        Dim ww As Double, WhydrodynamicPressures As Double
        Try
            ww = Math.Max(0.0, (ELwater - Zcur))
            If UseWaterPressureB = False Then
                WhydrodynamicPressures = 7.0# * kH * gw * Math.Sqrt((Hw * ww)) / 8.0# 'Westergaard
                MyXML.Add_GenericEquations("q", "hydrodynamic", New String() {MyXML.Return_OneParameter(Math.Round(CDbl(7 / 8), 4) & " A", "x", ""), MyXML.Return_OneParameter(GREEK_GAMMA, "w", ""), MyXML.Return_OneParameter("(z H", "w", ""), MyXML.Return_OneParameter(")", "", "0.5")}, Math.Round(WhydrodynamicPressures, 3), MyI.UnitS & " (according to Westeergard)")
            Else
                WhydrodynamicPressures = 7.0# * kH * Math.Sqrt((gw * u * Hw)) / 8.0# 'Westergaard
                MyXML.Add_GenericEquations("q", "hydrodynamic", New String() {MyXML.Return_OneParameter(Math.Round(CDbl(7 / 8), 4) & " A", "x", ""), MyXML.Return_OneParameter("(" & GREEK_GAMMA, "w", ""), MyXML.Return_OneParameter("u H", "w", ""), MyXML.Return_OneParameter(")", "", "0.5")}, Math.Round(WhydrodynamicPressures, 3), MyI.UnitS & " (according to Westeergard, using water pressures)")
            End If
            DynamicWaterPressure = WhydrodynamicPressures
        Catch ex As Exception
            DynamicWaterPressure = 0.0
        End Try
    End Function

    ''' <summary>
    ''' Pervious unless Kx is strictly below the converted threshold; the unit scaling matches the
    ''' limK in CALC_EQ_Hydrodynamic, so both give the same verdict for the same Kx.
    ''' </summary>
    Public Shared Function SoilIsDynamicallyPerviousEC8(ByRef Kx As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Boolean
        Dim limK As Double 
        limK = 5.0E-04
        'convert to x/s
        limK = limK * (UnitConvert(1).L / UnitConvert(MyI.UnitSystem - 1).L)
        SoilIsDynamicallyPerviousEC8 = True
        If Kx < limK Then SoilIsDynamicallyPerviousEC8 = False
    End Function

 
    'Return the soil factors calculated with user-defined building code options
    Public Shared Sub Seismic_BuildingCodeAx(ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef MyU As Integer, ByRef nCode As Integer)

        Try


            ' Only nCode 1 with EQ_Rmethod 1 changes the stage, through DM08_EQ_Italian. Codes 0,
            ' 2 and any others leave it as is, and any exception is swallowed.
            Select Case nCode
                Case 1 'MOROCCO; Durand and Mezouar, 2009 
                    If ST.EQ_Rmethod = 1 Then
                        'only if user-defined site factors are used. 
                        Call DM08_EQ_Italian(MyW, ST, MyU)
                    Else
                        'use the EC8 values for a and b (set in .EQ_ITA_alpha and .EQ_ITA_beta
                    End If
                Case 0 'Eurocode
                    'this coefficients are ready-calculated
                Case 2 'EC8 FRANCE??? 


            End Select

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub DM08_EQ_Italian(ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, ByRef MyU As Integer)
        'A research article from DURAND E AND MEZOUAR C
        'Earthquake Design of Gravity Wall Including Soil-Structure Interaction: #Case Study in Marrakech, 2009
        'this modification is appropriate for Moroccan Construction practices
        'modification to EC8-B was made to better fit moroccan construction
        'assign this aswell for consistency
        'only use if .EQ_Rmethod =1 (user-defined coefficients)
        Dim a As Double, b As Double, ratioTANDELTA As Double
        ' a and b each fall back to 1 if their helper throws, and both are forced to 1 for
        ' EQ_Method 15 before being stored on the stage.
        Try
            a = DM08_EQ_a(MyW, MyST, MyU, MyST.EQ_SoilType)
        Catch ex As Exception
            a = 1.0
        End Try
        Try
            b = DM08_EQ_b(MyST.EQ_ITA_Us, MyU)
        Catch ex As Exception
            b = 1.0
        End Try

        If MyST.EQ_Method = EQmethod.SeedWhitmanWithEC8_as_Bray_etal Then
            b = 1.0
            a = 1.0
        End If

        MyST.EQ_ITA_alpha = a
        MyST.EQ_ITA_beta = b

        MyST.EQ_B = 1.0
        '(just keep the ratio of ax/ay constant)
        'tand(delta) still stays BIG since ay< ax early on and will be a crazy number.  JUST SET <90
        If MyST.EQ_ax <> 0.0 Then ratioTANDELTA = MyST.EQ_az / MyST.EQ_ax Else ratioTANDELTA = 1.0

        ' The a*b product is floored at 0.2 and the result rounded to 3 decimals. For example,
        ' EQ_aHbase 0.1, S 1.2, St 1, a 0.6 and b 0.3 (product 0.18, raised to 0.2) with Gamma 1
        ' give EQ_ax = 0.024.
        MyST.EQ_ax = Math.Round(MyST.EQ_aHbase * MyST.EQ_S * MyST.EQ_St * Math.Max(b * a, 0.2) * MyST.EQ_Gamma, 3)
        MyST.EQ_az *= ratioTANDELTA

        MyST.EQ_az = Math.Round(MyST.EQ_az, 3)

    End Sub
    Public Shared Function DM08_EQ_a(ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef MyU As Integer, ByVal SoilType As String) As Double
        'use soil type and wall height to determine 'a' coefficient
        Dim Hwall As Double 
        DM08_EQ_a = 1.0

        Try
            ' Wall height is the ground at the wall's X minus the wall toe elevation RES.Top -
            ' RES.L, at least 1 in project units. EQ_UseCustomHwall overrides it, and any
            ' exception leaves a = 1.
            Hwall = ModMain.Y_Surface(MyW.XCoordinate, ST) - (MyW.RES.Top - MyW.RES.L)
            Hwall = Math.Max(Hwall, 1)
            'if user wants to custom-define Hwall...
            If ST.EQ_UseCustomHwall Then Hwall = ST.EQ_Hwall
            DM08_EQ_a = DM08_EQ_a(Hwall, MyU, SoilType)
        Catch ex As Exception
        End Try

    End Function
    Public Shared Function DM08_EQ_a(ByRef Hwall As Double, ByRef MyU As Integer, ByVal SoilType As String) As Double
        'use soil type and wall height to determine 'a' coefficient
        DM08_EQ_a = 1.0
        Try
            Dim Hwall_meter As Double = Hwall
            ' Hwall_meter is Hwall scaled by the length-factor ratio between the project's unit
            ' set and set 1; the class breakpoints below are in that unit.
            Hwall_meter *= (UnitConvert(MyU - 1).L / UnitConvert(1).L)

            ' Each class falls linearly from 1 at a lower height to a floor at an upper height and
            ' is clamped to that range: B from 16 to 50 down to 0.63, C from 8 to 40 down to 0.3,
            ' D from 4 to 20 down to 0.3. For example, class C at 24 gives 1 - (16/32) * 0.7 =
            ' 0.65. Class A, any other letter, or a Nothing SoilType (caught) gives 1.
            Select Case SoilType.ToUpper
                Case Is = "A"
                    DM08_EQ_a = 1.0
                Case Is = "B"
                    DM08_EQ_a = 1.0 - (((Hwall_meter - 16.0) / (50.0 - 16.0)) * (1.0 - 0.63))
                    DM08_EQ_a = Math.Min(DM08_EQ_a, 1.0)
                    DM08_EQ_a = Math.Max(DM08_EQ_a, 0.63)
                Case Is = "C"
                    DM08_EQ_a = 1.0 - (((Hwall_meter - 8.0) / (40.0 - 8.0)) * (1.0 - 0.3))
                    DM08_EQ_a = Math.Min(DM08_EQ_a, 1.0)
                    DM08_EQ_a = Math.Max(DM08_EQ_a, 0.3)
                Case Is = "D"
                    DM08_EQ_a = 1.0 - (((Hwall_meter - 4.0) / (20.0 - 4.0)) * (1.0 - 0.3))
                    DM08_EQ_a = Math.Min(DM08_EQ_a, 1.0)
                    DM08_EQ_a = Math.Max(DM08_EQ_a, 0.3)
            End Select
        Catch ex As Exception
        End Try
    End Function
    Public Shared Function DM08_EQ_b(ByRef DX As Double, ByRef MyU As Integer) As Double
        'use the mean grain size of soil, Dx to determine b factor for wall and soil
        DM08_EQ_b = 1.0
        Dim tempDX As Double = DX
        Try

            ' Unit set 2 input is used as given; other unit sets are converted with the Dx factor
            ' before the 0.01 scaling.
            If MyU <> 2 Then
                tempDX *= (UnitConvert(MyU - 1).Dx / UnitConvert(1).L)
            End If
            'data puts Dx in % of an inch   %inch = Dx mm /25.4 
            'convert to mm   %in mm = %inch*25.4     (1 decimal inch = 25.4 mm) 
            'convert mm to % in mm 
            'like 0.16 mm = 0.16 or 0.0016 as a % 
            tempDX *= 0.01
            ' b = -0.133436 * ln(tempDX) + 0.076554, then clamped to the range 0.2 to 1; for
            ' example, tempDX 0.01 gives about 0.691. Zero or negative sizes give 1.
            If tempDX > 0.0 Then
                DM08_EQ_b = (-0.133436 * Math.Log(tempDX)) + 0.076554
            Else
                DM08_EQ_b = 1.0
            End If
        Catch ex As Exception
            DM08_EQ_b = 1.0
        End Try

        DM08_EQ_b = Math.Min(DM08_EQ_b, 1.0)
        DM08_EQ_b = Math.Max(DM08_EQ_b, 0.2)
    End Function


    'Return Soil/systemFactor calculated with Durand & Mezouar, 2009 for equilibrium +Earthquake conditions
    'Morocco SOIL FACTOR
    'S FACTOR DETERMINATION
    'Note:  can be re-written to account for actual input ground acceleration as a % of gravitational acceleration g
    'See fig.5 - >assume Ag/ag = 1.0.  
    Public Shared Function DM08_EQ_SsFactor(ByVal SoilDes As String, ByVal Fo As Double, ByVal Abase As Double) As Double
        Dim Sfactor As Double = 1.0, beta As Double = 1.0, GAMMA As Double = 1.0
        ' S = c0 - c1 * Fo * Abase per soil class, then clamped between beta (lower bound) and
        ' GAMMA (upper bound). For example, class C with Fo 2.5 and Abase 0.2 gives 1.7 - 0.3 =
        ' 1.4, inside 1 to 1.5. Class D's lower bound of 0.9 lets S drop below 1, and a letter
        ' with no case keeps S = 1.
        Select Case SoilDes
            Case Is = "A"
                Sfactor = 1.0
                beta = 1.0
                GAMMA = 1.0
            Case Is = "B"
                beta = 1.0
                GAMMA = 1.2
                Sfactor = (1.4 - (0.4 * Fo * Abase))
            Case Is = "C"
                beta = 1.0
                GAMMA = 1.5
                Sfactor = (1.7 - (0.6 * Fo * Abase))
            Case Is = "D"
                beta = 0.9
                GAMMA = 1.8 '% Assume Ag/ag = 1.0 
                Sfactor = (2.4 - (1.5 * Fo * Abase))
            Case Is = "E"
                beta = 1.0
                GAMMA = 1.6
                Sfactor = (2.0 - (1.1 * Fo * Abase))
        End Select
        Sfactor = Math.Max(Sfactor, beta)
        Sfactor = Math.Min(Sfactor, GAMMA)

        DM08_EQ_SsFactor = Sfactor


    End Function

    'Italian study suggest that only a=1, b=1 would appear as dry
    Public Shared Function SeismicParatieDoNotUse(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyB As BoringHelpers.Boring, ByRef SL As List (Of EarthPressure.SoilLayer2)) As Boolean
        'if brinch Hansen is used, and if a drainage layer is the soil...
        'use BrinchHansen coefficients and Mononobe-Okabe K - total
        'see SECTION 7.2.(9) from eurocode 7 part 1.
        Dim UseBrinchHansen As Boolean = False, DrainagePresent As Boolean = False
        Dim i As Integer
        ' Layers are scanned only when springs are used, from 1 to Nlayers through each layer's
        ' SoilTypeIndex, and the loop stops at the first layer whose soil type is SAND.
        If DS.UseSprings Then
            For i = 1 To MyB.Nlayers
                If SL(MyB.Layers(i).SoilTypeIndex).SoilType = MODsoils.SoilType.SAND Then
                    DrainagePresent = True
                    Exit For
                End If
            Next
        End If


        SeismicParatieDoNotUse = UseBrinchHansen
    End Function

    Public Shared Function Return_KaEQ(ByVal FR As Double, ByRef FRisRAD As Boolean, _
    ByRef KxPerm As Double, ByRef GT As Double, ByRef GD As Double, ByRef GW As Double, _
    ByVal UseWallFrictionB As Boolean, ByRef ax As Double, ByRef ay As Double, _
    ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef IsSubmerged As Boolean, _
    ByRef MyPermeabilityCheck As Integer, ByVal BetaWall As Double, ByRef AlphaSurface As Double, _
    ByRef EQisVALID As Boolean, ByRef echo As String, ByRef tempSpace As String, ByRef OptRecordXML As Boolean,
    ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Winst As WallInstance, ByRef ST As StageListHelpers.StageSettings) As Double
        Dim UsePerviousB As Boolean, _
            DeltaRAD As Double

        ' FR is passed ByVal, so converting it to radians leaves the caller's value unchanged.
        ' AlphaSurface is taken as already in radians, since the echo converts it to degrees.
        If FRisRAD = False Then
            'make all angles radians
            FR = FR * Math.PI / 180
        Else
            'already radians
        End If

        ' -1 applies the EC8 permeability threshold to KxPerm, 1 forces pervious, and any other
        ' value means impervious.
        Select Case MyPermeabilityCheck
            Case Is = -1
                UsePerviousB = SoilIsDynamicallyPerviousEC8(KxPerm, MyI)
            Case Is = 1
                UsePerviousB = True
            Case Else
                'Case Is = 0
                UsePerviousB = False
        End Select

        DeltaRAD = 0.0
        ' Without wall friction, the wall friction angle stays 0.
        If UseWallFrictionB Then
            DeltaRAD = ST.Return_ActiveWallFrictionDeltaRAD(FR)
        End If

        ' echo gets one entry per call, ending in vbCrLf, that records the permeability
        ' assumption, angles, accelerations, submergence and the resulting KaEQ.
        echo &= tempSpace
        If UsePerviousB Then
            echo &= "*Layer treated as pervious. "
        Else
            echo &= "*Layer treated as impervious. "
        End If
        echo &= "Ka Mononobe-Okabe: Friction = " & CStr(Math.Round(FR * 180 / Math.PI, 5)) & "deg, "
        echo &= " Alpha surface: " & CStr(Math.Round(AlphaSurface * 180 / Math.PI, 5)) & "deg, "

        echo &= " Ax= " & CStr(Math.Round(ax, 5)) & "g, Az= " & CStr(Math.Round(ay, 5)) & " g. "
        If IsSubmerged Then
            echo &= ", assumed submerged (below water)"
        Else
            echo &= ", assumed dry (above water)"
        End If
        ' If Mononobe_Kae throws, the result is 1 and EQisVALID is cleared, which the echo then
        ' flags; otherwise EQisVALID is whatever Mononobe_Kae leaves in it.
        Try
            Return_KaEQ = Mononobe_Kae(ax, ay, UsePerviousB, IsSubmerged, GT, GD, GW, BetaWall, FR, DeltaRAD, AlphaSurface, True, True, EQisVALID, OptRecordXML, MyXML)
        Catch ex As Exception
            EQisVALID = False
            Return_KaEQ = 1.0
        End Try
        If Not EQisVALID Then
            echo &= (" KaEQ= 1, WARNING: EQUATION IS NOT VALID" & vbCrLf)
        Else
            echo &= (" KaEQ = " & CStr(Math.Round(Return_KaEQ, 4)) & vbCrLf)
        End If

    End Function


End Class
End Module
