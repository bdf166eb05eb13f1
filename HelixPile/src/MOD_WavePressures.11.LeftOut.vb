' Computes wave overtopping discharge at a wall with EurOtop formulas, plus ASCE 7-22 wave height,
' period, wavelength, scour and pile-force helpers. OvertopFlowRate first gathers the geometry
' (water depth, berm widths, freeboard and wave steepness) and decides whether the foreshore
' counts. It then picks an equation code, either the user's or an automatic choice, and sends it
' to one of the q_EQ_6_49 to q_EQ_6_54 functions. Each of those scales a dimensionless rate by
' SQRTgHmo3 and 1000 and, when a builder is given, writes a formatted line into it. Codes 0 to 7
' mean the same thing in OverTopMethodString, OverTopMethodShortString and the combo box, so a
' combo index equals its code.
Imports System.Windows.Forms

Partial Module MOD_WavePressures
    Partial Public Class WaveAnalysisSettings
        '-------------------------------------------------------------
        '---- CALCULATION OF OVERTOPPING RATE

        Function OvertopFlowRate(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FT As FootingModule.Footing, ByRef ELW As Double, ByRef EL_SUR As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MySIDE As Integer, ByRef EQ_USED As Integer, ByRef PTFT As List(Of SlabReinforcement.SlabPoint)) As Double
            ' EQ_USED is cleared first so a caller still sees 0 after the early returns: -1 when
            ' overtopping is switched off (EuroTopEquation <= 0) and -2 when the surface slope is
            ' too steep.
            EQ_USED = 0
            If EuroTopEquation <= 0 Then Return -1
            MyXML.Add_SimpleText("Calculate water overtopping flow rates:")

            Dim a As Double, B As Double, myx As Double
            Dim bb As Double, hh As Double, hb As Double, hw As Double

            Dim EQ As Integer
            ' The stage selected by MyN supplies the surface geometry used for the berm and slope
            ' checks below.
            Dim MyStage As StageListHelpers.StageSettings = DS.Stages(MyN)
            a = EL_SUR
            ' myx is the X of the first footing point, or of the last one when MySIDE > 0; it
            ' tells the berm routine which side of the wall to measure.
            myx = PTFT.Item(0).X
            If MySIDE > 0 Then myx = PTFT.Item(PTFT.Count - 1).X
            ' Because a equals EL_SUR, B and hw hold the same value, ELW - EL_SUR.
            B = ELW - a
            hw = ELW - EL_SUR
            MyXML.Add_SimpleEqual("d", "water", Math.Round(B, 3), DS.ProjectInfo.UnitL & " water depth to wall base")
            MyXML.Add_SimpleEqual("d", "f", Math.Round(B, 3), DS.ProjectInfo.UnitL & " water depth to ground surface")

            GeometryHelpers.ToRadians(BETA)

            ' Return_BermHeightAndBaseWidth returns the berm height and fills hb, hh and bb
            ' through its ByRef arguments, so those three are only valid after this call.
            Dim HBerm As Double = Return_BermHeightAndBaseWidth(MyStage, MySIDE, hb, hh, bb, DS.ProjectInfo, MyN, myx)
            MyXML.Add_SimpleEqual("B", "b.base", Math.Round(hb, 3), DS.ProjectInfo.UnitL & " berm width at base")
            MyXML.Add_SimpleEqual("B", "b.top", Math.Round(bb, 3), DS.ProjectInfo.UnitL & " top berm width")
            MyXML.Add_SimpleEqual("h", "b", Math.Round(HBerm, 3), DS.ProjectInfo.UnitL & " berm height")
            ' The mean of the top and base berm widths, e.g. bb = 2 and hb = 4 give bsur = 3.
            Dim bsur As Double = 0.5 * (bb + hb)
            MyXML.Add_FractionTwoByOne("B", "eq", "B", "b.base", "", "B", "b.top", "", "2", "", "", Math.Round(bsur, 3), DS.ProjectInfo.UnitL & " average berm widht")
            ' hs_mo is the water level minus the surface elevation that Y_SurfaceGeneral returns
            ' at hh for this stage.
            Dim hs_mo As Double = ELW - ModMain.Y_SurfaceGeneral(MyN, hh, DS) 'Depth below mean operational water level another representation of water depth
            Dim LL As Double = ReturnWaveLength(WaveLengthMethod, DS.ProjectInfo, MyXML)
            ' Example: Hmo = 2 and a wave length of 40 give s_mo = 0.05.
            Dim s_mo As Double = Hmo / LL 'wave steepness
            MyXML.Add_SimpleEqual("H", "mo", Math.Round(Hmo, 3), DS.ProjectInfo.UnitL)
            MyXML.Add_FractionSimple("s", "mo", "", "H", "mo", "", "", "L", "wave", "", "", Math.Round(s_mo, 3), " wave steepness")


            EQ = EuroTopEquation
            ' Freeboard is the wall top minus the water level, so it is negative when the water
            ' stands above the crest.
            Dim Rc As Double = FT.GetSideWallElevationTOP - ELW 'freeboard
            MyXML.Add_TwoParameterSubtract("R", "c", "EL", "wall.top", "EL", "water", Math.Round(Rc, 3), DS.ProjectInfo.UnitL)
            ' The foreshore is assumed to count unless a case below turns it off; values of
            ' InfluenceOfForeshore other than 0 and 2 keep it on with no slope check.
            Dim WithForeshore As Boolean = True
            Select Case InfluenceOfForeshore
                Case 2
                    WithForeshore = False
                    MyXML.Add_SimpleText("Freshore action ignored by user selection.")
                Case 0
                    Dim ALPHA As Double
                    Dim SurfaceOk As Boolean
                    ' The final flag passed to SingleStageSurfaceAlpha is True for MySIDE <= 0 and
                    ' False for MySIDE > 0, so the slope is taken on the matching side.
                    If MySIDE <= 0 Then
                        SurfaceOk = ModMain.SingleStageSurfaceAlpha(ALPHA, MyStage, True)
                    Else
                        SurfaceOk = ModMain.SingleStageSurfaceAlpha(ALPHA, MyStage, False)
                    End If
                    If SurfaceOk Then
                        MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(ALPHA), 2), "deg single surface angle")
                        ' The angle is rounded in radians, so any slope under 0.005 rad is treated
                        ' as flat and the foreshore is dropped.
                        If Math.Round(ALPHA, 2) = 0 Then
                            WithForeshore = False
                            MyXML.Add_SimpleText("Surface angle is close to zero, foreshore action ignored.")
                        Else
                            MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(ALPHA), 2), "deg approximate surface angle")
                            ' A tangent of at most 0.1 means a slope of 1:10 or flatter. A steeper
                            ' slope returns -2 before EQ_USED is set, so the caller sees code 0.
                            If Math.Abs(Math.Tan(ALPHA)) <= 0.1 Then
                                MyXML.Add_SimpleText("Tangent of surface angle is smaller equal to 0.1, foreshore action included.")
                                WithForeshore = True
                            Else
                                MyXML.Add_SimpleText("Tangent of surface angle is greater than 0.1, foreshore cannot be made based on current methods.")
                                Return -2
                            End If
                        End If

                    Else
                        ' When no single surface angle is found, ALPHA is reported as whatever
                        ' SingleStageSurfaceAlpha left in it, and the foreshore stays included.
                        MyXML.Add_SimpleEqual(GREEK_ALPHA, "surface", Math.Round(DEG(ALPHA), 2), "deg approximate surface angle for irregular berm")
                        MyXML.Add_SimpleText("Freshore action included in overtopping calculations.")
                        WithForeshore = True
                    End If
            End Select


            ' Automatic selection runs only for code 1. Any other code is used as given. Without a
            ' foreshore the automatic choice stays at 2 (Eq. 6.49).
            If EuroTopEquation = 1 Then
                EQ = 2

                MyXML.Add_SimpleText("Overtopping calculations performed according to EuroTop equations, initially as EQ. 6-49:")
                Dim rat As Double = Rc / Hmo
                MyXML.Add_FractionSimple("rat", "2", "R", "c", "H", "mo", Math.Round(rat, 3), " ")
                If WithForeshore Then
                    MyXML.Add_SimpleText("For foreshore action:")
                    ' RAT1 compares hw with hs_mo. For example, hw = 3 and hs_mo = 4 give 0.75,
                    ' which is above 0.6 and takes the vertical-wall branch.
                    Dim RAT1 As Double = hw / hs_mo
                    MyXML.Add_FractionSimple("rat", "1", "d", "f", "H", "mo", Math.Round(RAT1, 3), " ")

                    If RAT1 > 0.6 Then
                        MyXML.Add_SimpleText("rat.1 is greater than 0.6 treat case as vertical wall:")
                        ' Example: hs_mo = 4, Hmo = 2 and L = 40 give v2 = 16/80 = 0.2, below
                        ' 0.23. With Rc = 1, rat = 0.5 < 1.35, so Eq. 6.51 (code 4) is chosen.
                        Dim v2 As Double = hs_mo ^ 2 / (Hmo * L)
                        MyXML.Add_FractionOneByTwo("v", "2", "h", "s.water", "2", "H", "mo", "", "L", "", "", Math.Round(v2, 3), " ")
                        If v2 < 0.23 Then
                            If rat < 1.35 Then
                                EQ = 4
                                MyXML.Add_SimpleText("v2 smaller than 0.23 and rat.2 is smaller than 1.35, low freeboard use Eq. 6-51.")
                            Else
                                EQ = 5
                                MyXML.Add_SimpleText("v2 smaller than 0.23 and rat.2= 1.35 or greater, low freeboard use Eq. 6-52.")
                            End If
                        Else
                            EQ = 3
                            MyXML.Add_SimpleText("v2= 0.23 or greater, no possible breaking use Eq. 6-50.")
                        End If
                    Else
                        MyXML.Add_SimpleText("rat.1 is greater than 0.6 treat as composite wall (shape)")
                        ' In the composite-wall branch, v2 uses hs_mo times hw instead of hs_mo
                        ' squared, and the no-breaking threshold rises to 0.65.
                        Dim v2 As Double = hs_mo * hw / (Hmo * L)
                        MyXML.Add_FractionTwoByTwo("v", "2", "h", "s.water", "", "d", "f", "", "H", "mo", "", "L", "", "", Math.Round(v2, 3), " ")
                        If v2 >= 0.65 Then
                            EQ = 3
                            MyXML.Add_SimpleText("v2= 0.65 or greater, use Eq. 6-50.")
                        Else
                            If rat < 1.35 Then
                                EQ = 6
                                MyXML.Add_SimpleText("v2 smaller than 0.65 and rat.2 is smaller than 1.35, low freeboard use Eq. 6-53.")
                            Else
                                EQ = 7
                                MyXML.Add_SimpleText("v2 smaller than 0.65 and rat.2= 1.35 or greater, low freeboard use Eq. 6-54.")
                            End If
                        End If
                    End If


                End If
            End If

            ' EQ_USED reports the code that was actually evaluated, which may differ from
            ' EuroTopEquation after automatic selection.
            EQ_USED = EQ
            Dim S As String = OverTopMethodString(EQ)
            If S <> "" Then MyXML.Add_SimpleText(S)
            Dim Q As Double
            ' Any code outside 2 to 7 matches no case and leaves Q at its default of 0.
            Select Case EQ
                Case 2

                    Q = q_EQ_6_49(Hmo, Rc, DS.ProjectInfo, MyXML)

                Case 3
                    Q = q_EQ_6_50(Hmo, Rc, DS.ProjectInfo, MyXML)
                Case 4
                    Q = q_EQ_6_51(Hmo, Rc, hs_mo, s_mo, DS.ProjectInfo, MyXML)
                Case 5
                    Q = q_EQ_6_52(Hmo, Rc, hs_mo, s_mo, DS.ProjectInfo, MyXML)
                Case 6
                    Q = q_EQ_6_53(Hmo, Rc, s_mo, hw, hs_mo, DS.ProjectInfo, MyXML)
                Case 7
                    Q = q_EQ_6_54(Hmo, Rc, s_mo, hw, hs_mo, DS.ProjectInfo, MyXML)

            End Select
            Return Q
        End Function
        ''' <summary>
        ''' Gives a long label for codes 0 to 7 and an empty string for any other code;
        ''' OvertopFlowRate prints it only when it is not empty.
        ''' </summary>
        Public Shared Function OverTopMethodString(ByRef EQ As Integer) As String
            OverTopMethodString = ""
            Select Case EQ
                Case 0 : OverTopMethodString = "Do Not calculate overtopping"
                Case 1 : OverTopMethodString = "Automatic selection with EurOtop"
                Case 2 : OverTopMethodString = "EurOtop (6.49): For walls without an influencing foreshore"
                Case 3 : OverTopMethodString = "EurOtop (6.50): For vertical and composite walls without breaking waves"
                Case 4 : OverTopMethodString = "EurOtop (6.51): For vertical wall with breaking wave and possible low freeboard"
                Case 5 : OverTopMethodString = "EurOtop (6:52): For vertical wall with breaking wave and possible high freeboard"
                Case 6 : OverTopMethodString = "EurOtop (6:53): For composite wall with breaking wave and possible low freeboard"
                Case 7 : OverTopMethodString = "EurOtop (6:54): For composite wall with breaking wave and possible low freeboard"

            End Select
        End Function

        ''' <summary>
        ''' Gives shorter labels for the same codes 0 to 7, and an empty string for other codes.
        ''' </summary>
        Public Shared Function OverTopMethodShortString(ByRef EQ As Integer) As String
            OverTopMethodShortString = ""
            Select Case EQ
                Case 0 : OverTopMethodShortString = "Do not calculate overtopping"
                Case 1 : OverTopMethodShortString = "Automatic selection with EurOtop"
                Case 2 : OverTopMethodShortString = "EurOtop (6.49): without foreshore"
                Case 3 : OverTopMethodShortString = "EurOtop (6.50): Vert/Comp. wlls w/o braking waves"
                Case 4 : OverTopMethodShortString = "EurOtop (6.51): Vert. wall, breaking wave, low freeboard"
                Case 5 : OverTopMethodShortString = "EurOtop (6:52): Vert. wall, breaking wave, high freeboard"
                Case 6 : OverTopMethodShortString = "EurOtop (6:53): Comp. wall, breaking wave, low freeboard"
                Case 7 : OverTopMethodShortString = "EurOtop (6:54): Comp. wall, breaking wave, low freeboard"

            End Select
        End Function
        ''' <summary>
        ''' Adds eight entries in code order, so the selected index of the combo box can be stored
        ''' directly as the equation code.
        ''' </summary>
        Public Shared Sub PopulateOverTopComboBox(ByRef c As ComboBox)
            c.Items.Clear()
            For i As Integer = 0 To 7
                c.Items.Add(OverTopMethodString(i))
            Next
        End Sub
        Public Function q_EQ_6_49(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' Example: Rc/Hmo = 0.5 gives 2.12 × 0.5 = 1.06, 1.06^1.3 ≈ 1.079 and exp(-1.079) ≈
            ' 0.340, so the rate is about 0.054 × 0.340 ≈ 0.0184.
            Dim rat As Double = 0.054 * Math.Exp(-(2.12 * Rc / Hmo1) ^ 1.3)
            ' Multiplying by sqrt(g·Hmo³) in metres gives m³/s per metre of wall; the factor 1000
            ' turns that into liters per second.
            rat *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("q", "overtop", "0.054 Exp(-(2.12 Rc/Hmo)^1.3) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(rat, 2), " liters per second, Eq. 6-49")


            Return rat
        End Function
        ''' <summary>
        ''' A height in feet (UnitSystem = 1) is turned into metres so that g = 9.81 holds. For
        ''' example, Hmo = 2 m gives sqrt(9.81 × 8) ≈ 8.86.
        ''' </summary>
        Function SQRTgHmo3(ByRef Hmo1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Hmo As Double = Hmo1
            If MyI.UnitSystem = 1 Then Hmo *= 0.3048
            Return Math.Sqrt(9.81 * Hmo ^ 3)
        End Function
        Public Function q_EQ_6_50(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim rat As Double
            ' Unlike Eq. 6.49, the exponent here is linear in Rc/Hmo, with no power of 1.3.
            rat = 0.062 * Math.Exp(-(2.61 * Rc / Hmo1))
            rat *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("q", "overtop", "0.062 Exp(-(2.61 Rc/Hmo)) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(rat, 2), " liters per second, Eq. 6-50")
            Return rat
        End Function
        Public Function q_EQ_6_51(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef h As Double, ByRef s_mo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' The ratio is clamped to the low-freeboard range 0.101 to 1.3499, e.g. Rc/Hmo = 0.05
            ' is used as 0.101. This keeps zero or negative freeboard from raising the exponential
            ' above its value at the lower bound.
            Dim rat As Double = Rc / Hmo1
            rat = Math.Max(0.101, rat)
            rat = Math.Min(1.3499, rat)
            ' h is the depth hs_mo passed in by OvertopFlowRate, and s_mo is the wave steepness.
            Dim Answer As Double = 0.0115 * (Hmo1 / (h * s_mo)) ^ 0.5 * Math.Exp(-(2.2 * rat))
            Answer *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then
                MyXML.Add_FractionSimple("r", "r1", "R", "c", "H", "mo", Math.Round(rat, 3), " but between 0.101 and 1.3499")
                MyXML.Add_SimpleEqual("q", "overtop", "0.0115 (Hmo/(h s_mo))^0.5 * Exp(-(2.2 rr1)) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(Answer, 2), " liters per second, Eq. 6-51")
            End If
            Return Answer
        End Function
        Public Function q_EQ_6_52(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef h As Double, ByRef s_mo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim rat As Double = Rc / Hmo1
            ' The ratio is raised to at least 1.35, so rat^-3 never exceeds about 0.406 even when
            ' the freeboard is small or negative.
            rat = Math.Max(1.35, rat)
            Dim Answer As Double = 0.0014 * (Hmo1 / (h * s_mo)) ^ 0.5 * (rat ^ -3)
            Answer *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then
                MyXML.Add_FractionSimple("r", "r1", "R", "c", "H", "mo", Math.Round(rat, 3), " but not smaller than 1.35")
                MyXML.Add_SimpleEqual("q", "overtop", "0.0014(Hmo/(h * s_mo))^0.5 (rr1^-3) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(Answer, 2), " liters per second, Eq. 6-52")
            End If
            Return Answer
        End Function
        Public Function q_EQ_6_53(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef s_mo As Double, ByRef d As Double, ByRef h As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' Only an upper limit is applied here, so a negative freeboard passes through and
            ' makes the exponential larger than 1.
            Dim rat As Double = Rc / Hmo1
            rat = Math.Min(1.34999, rat)
            ' d is hw and h is hs_mo from the caller. The factor 1.3·sqrt(d/h) scales the
            ' breaking-wave rate for a composite wall.
            Dim Answer As Double = 1.3 * (d / h) ^ 0.5 * 0.011 * (Hmo1 / (h * s_mo)) ^ 0.5 * Math.Exp(-(2.2 * rat))
            Answer *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then
                MyXML.Add_FractionSimple("r", "r1", "R", "c", "H", "mo", Math.Round(rat, 3), " but not greater than 1.35")
                MyXML.Add_SimpleEqual("q", "overtop", "1.3(df/h)^0.5 * 0.011(Hmo/(h s_mo))^0.5 Exp(-(2.2 rr1)) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(Answer, 2), " liters per second, Eq. 6-53")
            End If
            Return Answer
        End Function
        Public Function q_EQ_6_54(ByRef Hmo1 As Double, ByRef Rc As Double, ByRef s_mo As Double, ByRef d As Double, ByRef h As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim rat As Double = Rc / Hmo1
            rat = Math.Max(1.35, rat)
            ' This is the same power law as Eq. 6.52, with the composite factor 1.3·sqrt(d/h) and
            ' a coefficient of 0.0014.
            Dim Answer As Double = 1.3 * (d / h) ^ 0.5 * 0.0014 * (Hmo1 / (h * s_mo)) ^ 0.5 * ((rat) ^ -3)
            Answer *= SQRTgHmo3(Hmo1, MyI) * 1000
            If MyXML IsNot Nothing Then
                MyXML.Add_FractionSimple("r", "r1", "R", "c", "H", "mo", Math.Round(rat, 3), " but not smaller than 1.35")
                MyXML.Add_SimpleEqual("q", "overtop", "1.3 (df/h)^0.5 * 0.0014(Hmo/h s_mo))^0.5 *(rr1^-3) (g.acc hmo.meters^3)^0.5 *1000 = " & Math.Round(Answer, 2), " liters per second, Eq. 6-54")
            End If
            Return Answer
        End Function
        ''' <summary>
        ''' Risk categories 0 to 3 map to fixed factors, and category 4 returns the user's Cp. Any
        ''' other value returns the default of 0.
        ''' </summary>
        Public Function ReturnCP_ASCE7() As Double
            Dim ONE As Double
            Select Case ASCE7_RISK_CATEGORY
                Case 0 : ONE = 1.6
                Case 1 : ONE = 2.8
                Case 2 : ONE = 3.2
                Case 3 : ONE = 3.5
                Case 4 : ONE = Cp
            End Select
            Return ONE

        End Function
        ''' <summary>
        ''' Method 0 gives the depth-limited height 0.78·df. Other methods take the smaller of
        ''' 1.6·Hs (scaled by category when the 100-year wave controls) and 0.78·df. Example: Hs =
        ''' 1, df = 3, category 2 with the flag set gives Hdi = 2.16 and hdm = 2.34, so the result
        ''' is 2.16.
        ''' </summary>
        Public Function Hdesign_ASCE7_22(ByRef df As Double, ByRef ASCE_METHOD As Integer, ByRef ASCE_RISK_CATEGORY As Integer, ControllingWaveFrom100YEAR As Boolean) As Double

            Select Case ASCE_METHOD
                Case 0
                    Hdesign_ASCE7_22 = df * 0.78
                Case Else
                    'USING EQUATION 6-7, 6-9
                    Dim Hdi As Double = 1.6 * Hs 'EL 6-7 design wave height
                    Dim hdm As Double = 0.78 * df '0.78db 
                    If ControllingWaveFrom100YEAR Then
                        Dim MULT As Double = 1
                        ' Categories outside 0 to 3 keep the multiplier at 1.
                        Select Case ASCE_RISK_CATEGORY
                            Case 0
                                MULT = 1
                            Case 1
                                MULT = 1.3
                            Case 2
                                MULT = 1.35
                            Case 3
                                MULT = 1.4
                        End Select
                        Hdi *= MULT
                    End If

                    Hdesign_ASCE7_22 = Math.Min(Hdi, hdm)
            End Select

        End Function
        Shared Function Tp_ASCE7_22_Equation539(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Hdesign As Double) As Double
            'Simplify to Tp=12.1(hdesign/g)^0.5
            Dim g As Double = 32.2
            ' Unit systems 0 and 1 both use 32.2 ft/s²; only values above 1 switch to 9.81 m/s².
            If MyI.UnitSystem > 1 Then g = 9.81
            ' Example: Hdesign = 2 m with g = 9.81 gives 12.1 × sqrt(0.204) ≈ 5.46 s.
            Return 12.1 * Math.Sqrt(Hdesign / g)
        End Function
        Shared Function WaveLength_ASCE7_22(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef df As Double, ByRef Tp As Double) As Double
            Dim g As Double = 32.2
            If MyI.UnitSystem > 1 Then g = 9.81

            ' gTp²/2π is the deep-water length. As df grows, the bracket tends to 1; in shallow
            ' water it shrinks the length.
            Return g * Tp ^ 2 / (2 * Math.PI) * (1 - Math.Exp(-(2 * Math.PI / Tp * Math.Sqrt(df / g)) ^ 2.5)) ^ 0.4

        End Function
        Public Function Tp_ASCE7_22(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef ASCE_METHOD1 As Integer) As Double

            ' Methods 2 and 3 return the stored Tp field unchanged. Every other method derives Tp
            ' from the Hdesign field through Eq. 5-39.
            Select Case ASCE_METHOD1
                Case 2, 3
                    'THIS IS WHAT EXCEL IS FOR SPECIAL WAVE STUDY
                    Return Tp
                Case Else
                    Return Tp_ASCE7_22_Equation539(MyI, Hdesign)
            End Select


        End Function
        Public Shared Function ScourDepth_ASCE722_NonBreakingWaves(ByRef Hdesign As Double, ByRef Df As Double, ByRef Lwaves As Double) As Double
            'EQUATION 6-11, ds COEFFICIENT IS OMITTED
            'dmax= min[.25Hd/sinh(2pi Df/L)^1.35, Hd]
            Dim d11 As Double = 0.25 * Hdesign
            Dim d11_A As Double
            d11_A = 2 * Math.PI * Df / Lwaves

            Return Math.Min(d11 / Sinh(d11_A) ^ 1.35, Hdesign)

        End Function
        Shared Function ScourDepthSinglePile_ASCE722(ByRef dPILE As Double, ByVal IsSquare As Double) As Double
            ' IsSquare is compared numerically with False: zero gives a scour depth of 2·dPILE,
            ' and any nonzero value gives 1.4·dPILE.
            If IsSquare = False Then Return 2 * dPILE
            Return 1.4 * dPILE

        End Function
        ''' <summary>
        ''' The force is 0.5 × Cp × gWater × ConvG × H² × D. Cp is 0.7 for round piles and 2.25 when
        ''' IsRect is True.
        ''' </summary>
        Shared Function FwaveVerticalPile_ASCE7_NonBreaking(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef gWater As Double, ByRef Hdesign As Double, ByRef Dpile As Double, ByVal IsRect As Boolean) As Double
            Dim coefCd As Double = 0.5
            Dim coef_Cp As Double = 0.7
            'coef_Cp For nonSQUARE is 0.7 and 2.25 for square.
            If IsRect = True Then
                coef_Cp = 2.25
            End If

            Return coefCd * coef_Cp * gWater * MyI.ConvG * Hdesign ^ 2 * Dpile
        End Function

        Shared Function FwaveVerticalPile_ASCE7_Breaking(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef gWater As Double, ByRef Hdesign As Double, ByRef Dpile As Double, ByVal IsRect As Boolean) As Double
            '6.29 
            Dim coefCd As Double = 0.5
            ' For breaking waves, round piles take Cp = 1.75, while rectangular piles keep the
            ' same 2.25 as in the non-breaking case.
            Dim coef_Cp As Double = 1.75
            'Cp for nonSQUARE is 1.75 and 2.25 for square.
            If IsRect = True Then
                coef_Cp = 2.25
            End If
            Return coefCd * coef_Cp * gWater * MyI.ConvG * Hdesign ^ 2 * Dpile
        End Function
    End Class
End Module
