Option Strict Off
Option Explicit On

Partial Module MOD_WavePressures

    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Returns the effective water pressure associated with the determined wave climate
        ''' </summary>
        ''' <param name="Method">1= sainflou</param>
        Function Return_po(ByRef Method As Integer,
                           ByRef pg_water As Double,
                           ByRef Hlocal As Double, ByRef Hinc As Double,
                           ByRef d_water As Double, ByRef Hwave As Double, ByRef Lwave As Double,
                           ByRef MyXML As FormulaFormatting.FractionBuilder,
                           ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            ' The methods differ in the height used and in the cosh argument. Method 1 uses 2
            ' Hlocal and pi d/L, methods 2 and 3 use Hinc and Hinc twice with 2 pi d/L, and method
            ' 4 uses Hwave. Any other Method returns 0 and reports nothing. Lwave must be nonzero.
            Select Case Method

                Case 1 'sainflou
                    'unit pressure below tidal level

                    Return_po = pg_water * 2 * Hlocal / Math.Cosh(Math.PI * d_water / Lwave)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_FractionTwoByTwo("p", "o", " 2 pg", "water", "", "H", "local", "", "cosh(" & GREEK_PI & " d", "water", "", "/Lwave)",
                         "", "", Math.Round(Return_po, MyI.RoundF + 1), MyI.UnitS & " Sainflou")
                    Else
                    End If

                Case 2
                    'Leidraad Kustwerken 2003
                    Return_po = pg_water * Hinc / Math.Cosh(2 * Math.PI * d_water / Lwave)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_FractionTwoByTwo("p", "o", " pg", "water", "", "H", "inc", "", "cosh(2" & GREEK_PI & " d", "water", "", "/Lwave)",
                              "", "", Math.Round(Return_po, MyI.RoundF + 1), MyI.UnitS & " Leidraad Kustwerken 2003")
                    Else
                    End If

                Case 3 'CEM
                    ' Example: pg = 10, Hinc = 2, d = 10 and L = 100 give cosh(0.628) = 1.204 and
                    ' po = 40 / 1.204 = 33.2.
                    Return_po = pg_water * 2 * Hinc / Math.Cosh(2 * Math.PI * d_water / Lwave)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_FractionTwoByTwo("p", "o", "2 pg", "water", "", "H", "inc", "", "cosh(2" & GREEK_PI & " d", "water", "", "/Lwave)",
                         "", "", Math.Round(Return_po, MyI.RoundF + 1), MyI.UnitS & " CEM 2002")
                    Else
                    End If
                Case 4 'seaward
                    'should be calculated with the H and the d water at the FRONT side.

                    Return_po = pg_water * Hwave / Math.Cosh(2 * Math.PI * d_water / Lwave)

                    If MyXML IsNot Nothing Then
                        MyXML.Add_FractionTwoByTwo("p", "o", "pg", "water", "", "H", "wave", "", "cosh(2" & GREEK_PI & " d", "water", "", "/Lwave)",
                         "", "", Math.Round(Return_po, MyI.RoundF + 1), MyI.UnitS & " CEM 2002")
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Return the wave pressure at the front side at elevation of the still water level.
        ''' </summary>
        ''' <param name="pg_water">Specific weight of water</param>
        Function SainFlou_p1(ByRef pg_water As Double, ByRef alpha_loc As Double, ByRef ho As Double) As Double
            SainFlou_p1 = pg_water * (alpha_loc + ho)
            'no XML reporting needed, is 'F' formula

        End Function
        ''' <summary>
        ''' Returns the wave pressure at a vertical sea wall based on Sainflou
        ''' </summary>
        ''' <param name="po">the pressure at overtop level (or still water level)</param>
        ''' <param name="Hd">the wave height at the retaining wall</param>
        ''' <param name="pg_water">the weight of water</param>
        ''' <param name="d_water">The difference in height between TWL and base of retaining wall</param>
        Function SainFlou_p1_Alt(ByRef pg_water As Double, ByRef Hd As Double, ByRef ho As Double, ByRef d_water As Double, ByRef po As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            ' Scales po plus the hydrostatic part over the height d + Hd + ho. Example: po = 33.2,
            ' pg = 10, d = 10, Hd = 2 and ho = 0.5 give 133.2 * 2.5 / 12.5 = 26.6.
            SainFlou_p1_Alt = (po + pg_water * d_water) * (Hd + ho) / (d_water + Hd + ho)

            If MyXML IsNot Nothing Then
                MyXML.Add_OneParameterMergeTwoParameterFraction("p", "1", "(po + pg.water * d.water)", "", "", "Hd + ho", "", "d.water + Hd + Ho", "", Math.Round(SainFlou_p1_Alt, 3), MyI.UnitL & " Sainflou Alternative method")
            End If
        End Function
        ''' <summary>
        ''' returns p3 or p4 for the low wave base when waves at base of wall, by strictly no pressure at the seaside.
        ''' </summary>
        ''' <param name="pg_water">The weight of water per unit volume</param>
        ''' <param name="ho">The wave height at still water level</param>
        ''' <param name="Hinc">the wave height of the incident waves</param>
        ''' <param name="Method">1 = seaward, 0= leidraad kustwerken</param>
        Function SainFlou_p3(ByRef pg_water As Double, ByRef ho As Double,
         ByRef Hinc As Double, ByRef Method As Integer,
         ByRef MyXML As FormulaFormatting.FractionBuilder,
         ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef subscriptHo As String) As Double

            Select Case Method
                Case 1 'the same as seaward
                    ' Example: pg = 10, Hinc = 2 and ho = 0.5 give 1.27 * 10 * 1.5 = 19.05; the
                    ' basic equation gives 15. When ho exceeds Hinc the result is negative.
                    SainFlou_p3 = 1.27 * pg_water * (Hinc - ho)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_ThreeParameterMerge("p", "3.low", "1.27 pg", "water",
                             "", "", "(", "H", "inc", "", "-", "h", subscriptHo, "", ")", Math.Round(SainFlou_p3, MyI.RoundF + 1), MyI.UnitS & " Seaward SainFlou-McConnell")
                    End If
                Case Else 'this should yield positive, the sign is checked later
                    'the basic equation
                    SainFlou_p3 = pg_water * (Hinc - ho)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_ThreeParameterMerge("p", "3.low", "pg", "water",
                             "", "", "(", "H", "inc", "", "-", "h", subscriptHo, "", ")", Math.Round(SainFlou_p3, MyI.RoundF + 1), MyI.UnitS & " seaward basic equation")
                    End If
            End Select

        End Function
        ''' <summary>
        ''' calculates the bottom pressure p2 for the high wave case in basic standard reference.
        ''' </summary>
        ''' <param name="pg_water">The weight of water.</param>
        ''' <param name="po">The pressure acting at the waterlevel</param>
        ''' <param name="Hinc">the height of the incident wave</param>
        Function SailFlou_p2bot_seaward(ByRef pg_water As Double, ByRef po As Double,
         ByRef Hinc As Double, ByRef d_water As Double, ByRef Lwave As Double,
         ByRef Method As Integer,
         ByRef MyXML As FormulaFormatting.FractionBuilder,
         ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef subscriptHinc As String) As Double
            Select Case Method
                Case 1
                    SailFlou_p2bot_seaward = 1.27 * pg_water * Hinc / Math.Cosh(2 * Math.PI * d_water / Lwave)
                    If MyXML IsNot Nothing Then
                        MyXML.Add_FractionTwoByTwo("p", "2.bot.seaward", "1.27 pg", "water", "", "H", subscriptHinc, "", "cosh(2" & GREEK_PI & " d", "water", "", "/Lwave)", "", "", Math.Round(SailFlou_p2bot_seaward, MyI.RoundF + 1), MyI.UnitS & " Seaward SainFlou-McConnell")
                    End If

                ' Every method other than 1 returns po unchanged.
                Case Else
                    If MyXML IsNot Nothing Then
                        MyXML.Add_SimpleEqual("p", "2.bot.seaward", Math.Round(po, MyI.RoundF + 1), MyI.UnitF & " set to po")
                    End If

                    Return po
            End Select

        End Function
        ''' <summary>
        ''' Nstar is the position of the working point of the resultant
        ''' </summary>
        ''' <param name="Brad">the radial angle, betaRad</param>
        ''' <returns>Returns the distance from TWL to the line of action of the pressure force.</returns>
        Function Goda_nStar(ByRef Brad As Double,
                ByRef Lamda1 As Double, ByRef Hd As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' Brad is in radians. Example: beta = 0, lambda1 = 1 and Hd = 2 give 0.75 * 2 * 1 * 2
            ' = 3.0.
            Goda_nStar = 0.75 * (1 + Math.Cos(Brad)) * Lamda1 * Hd

            If MyXML IsNot Nothing Then
                MyXML.Add_ThreeParameterMerge("n", "*", "0.75(1+cos(" & GREEK_BETA & "))", "", "", "", "",
                                              GREEK_Lamda, "1", "", "", "H", "d", "", "", Math.Round(Goda_nStar, 3), " ")
            End If

        End Function
        ''' <summary>
        ''' gives the middle hoogte van de golfdruk zonder brekende golven volgens GODA.
        ''' </summary>
        ''' <param name="LD">lengte van de golf ter plaatse van de elevation head</param>
        ''' <param name="h_front">the still water level</param>
        ''' <returns>The 'hoogte van de druk zonder golfbreking', 1-alpha 1 = hcult, which is used to check whether the water level has broken at the front, and thus reducing the pressure is allowed.</returns>
        Function Goda_a1(ByRef h_front As Double, ByRef Ld As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim Hoogte As Double = 0.6
            Dim wavP As Double = 0.5
            ' fac1 and fac2 hold the same value, the numerator and the sinh argument 4 pi h_front
            ' / Ld. Ld must be nonzero.
            Dim fac1 As Double = 4 * Math.PI * h_front / (Ld)
            Dim fac2 As Double = 4 * Math.PI * h_front / (Ld)
            Goda_a1 = Hoogte + wavP * (fac1 / sinh(fac2)) ^ 2
            If MyXML IsNot Nothing Then

                MyXML.Add_OneParameterMergeTwoParameterFractionWithExponent(GREEK_ALPHA, "1", "0.6", "", " +0.5", "[4 " & GREEK_PI & " h.front/L", "d", "sinh(4 " & GREEK_PI & " h.front/Ld)", "", Math.Round(Goda_a1, 3), " Goda parameter", "2")
            End If
        End Function
        ''' <summary>
        ''' return the GODA depth increase factor
        ''' </summary>
        ''' <param name="Hd">wave height Hd, this is hb</param>
        ''' <param name="d_front">Water depth of the front side of the retaining wall.</param>
        ''' <returns>a2->old v = LD_PV -> opstuwfactor dat rekening houdt met onstaan brekende golven.</returns>
        ''' <remarks>Verkort geschreven als in oude mathcad formulieren</remarks>
        Function Goda_a2(ByRef hb As Double, ByRef Hd As Double, ByRef d_front As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim p2 As Double
            Dim p3 As Double
            ' v1 = ((hb - d) / (3 hb)) (Hd / d)^2 is negative when d_front exceeds hb. Example: hb
            ' = 12, d = 10 and Hd = 2 give (2/36) * 0.04 = 0.0022.
            p2 = ((hb - d_front) / (3.0 * hb)) * (Hd / d_front) ^ 2
            ' v2 = 2 d / Hd; with the numbers above it is 10, so alpha2 takes the smaller value
            ' 0.0022. d_front and Hd must be nonzero.
            p3 = 2 * d_front / Hd
            Goda_a2 = Math.Min(p2, p3)

            If MyXML IsNot Nothing Then

                MyXML.Add_OneParameterMergeTwoParameterFractionWithExponent("v", "1", "(hb -d.front)/(3 hb)", "", "", "H", "d", "d", "front", Math.Round(p2, 3), "", "2")
                MyXML.Add_FractionSimple("v", "2", "", "d", "front", "", "", "H", "d", "", "", Math.Round(p3, 3), "")
                MyXML.Add_TwoParameterMinComma(GREEK_ALPHA, "2", "v", "1", "v", "2", Math.Round(Goda_a2, 3), " according to Goda")
            End If

        End Function
        ''' <summary>
        ''' Returns the value a3, which is the approximate factor for the bottom pressure determination according to GODA.
        ''' </summary>
        Function Goda_a3(ByRef h_front As Double, ByRef h_prime As Double, ByRef Ld As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' Example: h = 10, h' = 8 and Ld = 100 give 1 / cosh(0.628) = 0.831 and alpha3 = 1 -
            ' 0.8 * 0.169 = 0.864.
            Goda_a3 = 1 - h_prime / h_front * (1 - 1 / Math.Cosh(2 * Math.PI * h_front / Ld))
            If MyXML IsNot Nothing Then
                MyXML.Add_SimpleEqual(GREEK_ALPHA, "3", "1 -(h.prime/h.front)(1 - 1/(Cosh(2 " & GREEK_PI & " h.front/Ld))) = " & Math.Round(Goda_a3, 3), " according to Goda")
            End If
        End Function
        ''' <summary>
        ''' Returns the alpha 4 factor according to Goda for bottom pressures in deep water.
        ''' </summary>
        ''' <param name="nStar"> the distance from TWL to the resultant of the wave pressure, namely nStar</param>
        Function Goda_a4(ByRef nStar As Double, ByRef hc As Double, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' alpha4 is nonzero only when n* exceeds hc, and then it lies between 0 and 1.
            ' Example: n* = 3 and hc = 1.5 give 0.5.
            If nStar > hc Then
                Goda_a4 = 1 - hc / nStar
                If MyXML IsNot Nothing Then
                    MyXML.Add_OneParameterMergeTwoParameterFraction(GREEK_ALPHA, "4", "1", "", "-", "h", "c", "n", "*", Math.Round(Goda_a4, 3), " because n* is greater than hc")
                End If
            Else
                If MyXML IsNot Nothing Then
                    MyXML.Add_SimpleEqual(GREEK_ALPHA, "4", "0", " because nStar smaller equal to hc")
                End If
                Goda_a4 = 0
            End If
        End Function

        ''' <summary>
        ''' Bottom pressure acting at the seaside together with the fact that the wave pressure will not act at the landside
        ''' </summary>
        Function Goda_p1(ByRef BETArad As Double, ByRef LAMDA1 As Double, ByRef a1 As Double, ByRef LAMDA2 As Double, ByRef a_star As Double, ByRef Hd As Double, ByRef pg_water As Double) As Double
            ' In VB, Math.Cos(BETArad) ^ 2 squares the cosine before the multiplication. Example:
            ' beta = 0, lambda1 = lambda2 = 1, a1 = 0.9, a* = 0, pg = 10 and Hd = 2 give 0.9 * 10
            ' * 2 = 18.
            Goda_p1 = 0.5 * (1 + Math.Cos(BETArad)) * (LAMDA1 * a1 + LAMDA2 * a_star * Math.Cos(BETArad) ^ 2) * pg_water * Hd
        End Function

        ''' <summary>
        ''' Gives the wave ratio based on Takahashi, which is a function of the water depth and the wave height
        ''' When the water level is higher than the tidal water level, the wave is fully developed
        ''' </summary>
        ''' <param name="Hwave">the design wave height</param>
        ''' <param name="d_front">The water depth at the front side</param>
        ''' <returns>the ratio between the wave height and the water depth according to Takahashi</returns>
        Function Takahashi_alpha_i0(ByRef Hwave As Double, ByRef d_front As Double) As Double
            ' The ratio H/d is capped at 2. Example: H = 3 and d = 2 give 1.5, while H = 5 and d =
            ' 2 give 2.
            If Hwave <= (2 * d_front) Then
                Takahashi_alpha_i0 = Hwave / d_front ' lower than tidal level
            Else
                Takahashi_alpha_i0 = 2 ' equal or higher than tidal level.
            End If
        End Function
        ''' <summary>
        ''' Returns the ratio of Hs to d2, according to Takahashi.
        ''' </summary>
        ''' <param name="d2">influence length area II or III.</param>
        ''' <param name="d1">Influence length area I</param>
        Function Takahash_alpha_i1(ByRef d2 As Double, ByRef d1 As Double) As Double
            ' Non-positive d2 uses cos(d2) / cosh(d1); positive d2 uses 1 / (cosh(d1)
            ' sqrt(cosh(d2))).
            If d2 <= 0 Then
                Takahash_alpha_i1 = Math.Cos(d2) / Math.Cosh(d1)
            Else
                Takahash_alpha_i1 = 1 / (Math.Cosh(d1) * Math.Pow(Math.Cosh(d2), 0.5))
            End If
        End Function
        ''' <summary>
        ''' Returns the influence length of Takahashi due to wave height, related to the design wave height
        ''' </summary>
        Function Takahashi_d1(ByRef d11 As Double) As Double
            ' The sign of d11 is kept; only the scale changes, 20 for values up to 0 and 15 above.
            If d11 <= 0 Then
                Return 20 * d11
            Else
                Return 15 * d11
            End If
        End Function
        Function Takahashi_d2(ByRef d22 As Double) As Double
            ' The sign of d22 is kept, with scale 3 for positive values and 4.9 otherwise.
            If d22 > 0 Then
                Return 3 * d22
            Else
                Return 4.9 * d22
            End If
        End Function
        ''' <summary>
        ''' Returns the influence length based on ratio of Bm &lt;-&gt; lwave and the ratio hfar &lt;-&gt; dfront
        ''' </summary>
        Function Takahashi_d11(ByRef Bm As Double, ByRef Lwave As Double, ByRef h_far As Double, ByRef d_front As Double) As Double
            ' h_far and Lwave must be nonzero. Example: Bm = 12, L = 100, h_far = 15 and d = 10
            ' give 0 + 0.36 * (0.333 - 0.6) = -0.096, so d1 = -1.92.
            Return 0.93 * (Bm / Lwave - 0.12) + 0.36 * ((h_far - d_front) / h_far - 0.6)
        End Function
        ''' <summary>
        ''' Returns the influence length based on the ratio of Bm &lt;-&gt; lwave and the ratio hfar &lt;-&gt; dfront
        ''' </summary>
        Function Takahashi_d22(ByRef Bm As Double, ByRef Lwave As Double, ByRef h_far As Double, ByRef d_front As Double) As Double
            ' Uses the same two ratio terms as d11 with the coefficients swapped and the first
            ' negated. The example above gives d22 = -0.248, so d2 = -1.215.
            Return -0.36 * (Bm / Lwave - 0.12) + 0.93 * ((h_far - d_front) / h_far - 0.6)
        End Function
        ''' <summary>
        ''' Returns the wave length in m for dimensions or sec for period
        ''' </summary>
        Function ReturnWaveLength(ByRef MyType As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            Dim Tuse As Double
            Dim Greal As Double = 9.81
            ' UnitSystem 1 converts g from m/s2 to ft/s2, about 32.19, so the length comes out in
            ' feet.
            If MyI.UnitSystem = 1 Then Greal = Greal * 3.280839895013123
            ' Any MyType other than 0 to 3 leaves Tuse at 0, so the length comes out 0.
            Select Case MyType
                Case 0  ' fixed value L
                    If MyXML IsNot Nothing Then
                        MyXML.Add_SimpleEqual("L", "wave", Math.Round(L, 3), MyI.UnitL & " user defined wave length.")
                    End If
                    Return L
                Case 2  ' based on T1_3, no check here whether this value agrees with the peak Tp or average Tavg
                    Tuse = T1_3
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("T", "wave", " ", "", "T", "1_3", Math.Round(Tuse, 3), "sec")
                    End If
                Case 3  ' based on average value
                    Tuse = Tavg
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("T", "wave", " ", "", "T", "average", Math.Round(Tuse, 3), "sec")
                    End If
                Case 1  ' based on Tp
                    Tuse = Tp
                    If MyXML IsNot Nothing Then
                        MyXML.Add_TwoParameterMultiply("T", "wave", " ", "", "T", "peak", Math.Round(Tuse, 3), "sec")
                    End If
            End Select
            ' Deep water wave length L = g T^2 / (2 pi). Example: T = 8 s and g = 9.81 give 9.81 *
            ' 64 / 6.283 = 99.9 m.
            ReturnWaveLength = (Greal * Tuse ^ 2) / (2 * Math.PI)

            If MyXML IsNot Nothing Then
                MyXML.Add_SimpleEqual("g", "", Math.Round(Greal, 2), MyI.UnitL & "/sec2")
                MyXML.Add_FractionTwoByOne("L", "wave", "g", "", "", "T", "wave", "2", "2" & GREEK_PI, "", "", Math.Round(ReturnWaveLength, 3), MyI.UnitL)
            End If

        End Function
        ''' <summary>
        ''' Determines the wave pressure results of the given stage and stores them in the wave result.
        ''' </summary>
        ''' <param name="AmplifyWavePressures">Whether the wave pressure should be amplified or not.</param>
        ''' <param name="StandardFactor">The factor by which the wave load factor is divided (standard specification method).</param>
        ''' <param name="UseStandardFactor">Whether the wave load factor should be divided by the standard factor.</param>
        Sub CalculateWavePressures(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef FT As FootingModule.Footing, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Wres As DeformationPlotHelpers.PileRecord, ByVal AmplifyWavePressures As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByVal UseStandardFactor As Boolean, ByVal StandardFactor As Double)
            If EnableQuayModule = False Then Exit Sub   ' skip when disabled
            Dim MySt As StageListHelpers.StageSettings = DS.Stages(MyN)
            Dim ang As Double = AngleWaveDEG
            ' This reads this object's Side, while the side selection below reads the stage's
            ' WaveSettings.Side. Side 2 ignores AngleWaveDEG and always uses 180 degrees.
            If Side = 2 Then ang = 180
            ' PT_wall(0) is used as the left point and PT_wall(1) as the right point, so the list
            ' must hold at least two points.
            Dim PT_wall As List(Of SlabReinforcement.SlabPoint) = FT.ReturnMinMaxPTSatVector(ang)  ' perpendicular vector
            ' surface levels
            Dim lsl As Double = ModMain.Y_Surface(MyN, PT_wall(0).X, DS.Stages(MyN))
            Dim rsl As Double = ModMain.Y_Surface(MyN, PT_wall(1).X, DS.Stages(MyN))

            ' Exits before any wall points are added to Wres, so a stage skipped here stores
            ' neither points nor an overtopping rate.
            If FT.BaseElevation + FT.Thickness <= Math.Min(rsl, lsl) Then Exit Sub  ' skip when the lowest point is above the surface levels

            Wres.Layers.AddRange(PT_wall)
            Dim YWl As Double = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, PT_wall(0).X, FT.CenterX)  ' water level
            Dim YWr As Double = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, PT_wall(1).X, FT.CenterX)  ' water level

            ' From here on MyXML is called without a Nothing check, so the caller must pass a
            ' report.
            MyXML.Add_SimpleText("Examine wave pressures for stage " & MySt.Name)

            MyXML.Add_SimpleEqual("EL", "wL", Math.Round(YWl, 3), DS.ProjectInfo.UnitL & " water level of left side")
            MyXML.Add_SimpleEqual("EL", "wR", Math.Round(YWr, 3), DS.ProjectInfo.UnitL & " water level of right side")

            ' determine on which side wave pressures can act
            Dim LEFTSIDE As Boolean
            Dim RIGHTSIDE As Boolean

            ' Side 0, 1 and 3 select only the left side and 2 only the right. Any other value
            ' selects neither side, so no wave pressures are stored and overtopping runs with a
            ' strike level and bottom of 0.
            Select Case MySt.WaveSettings.Side
                Case 0, 1, 3  ' whatever or left side
                    LEFTSIDE = True
                Case 2 ' right hand side
                    RIGHTSIDE = True
                Case Else
            End Select

            ' find out which part of the wall can be struck by water.
            ' find out which side the water flows on into the wharf.
            Dim YWstrike As Double ' the highest point to which the water strikes.
            Dim minbottom As Double  ' the level where water strikes the bottom

            Try  ' trap errors in overtopping.
                Dim ClockDir As Integer = 1  ' unknown direction
                If LEFTSIDE = True And RIGHTSIDE = False Then
                    YWstrike = YWl
                    minbottom = lsl
                    ClockDir = -1 'counter clock wise
                End If
                If LEFTSIDE = False And RIGHTSIDE = True Then
                    YWstrike = YWr
                    minbottom = rsl
                    ClockDir = 1  ' clockwise
                End If
                If LEFTSIDE = True And RIGHTSIDE = True Then
                    ' find out which side picks up the highest water level.
                    If WaterTypeDirectionLeft(MySt) > 0 Then
                        '  Then water flows from left to right
                        YWstrike = YWl
                        minbottom = lsl
                        ClockDir = -1
                    Else
                        '  Then water flows from right to left
                        YWstrike = YWr
                        minbottom = rsl
                        ClockDir = 1
                    End If
                End If

                Wres.OffsetD = OvertopFlowRate(MyN, DS, FT, YWstrike, minbottom, MyXML, ClockDir, Wres.Count, PT_wall)
            Catch ex As Exception
                ' A q_OverTop of -1 marks a failed overtopping calculation. Any exception in the
                ' block lands here, and the pressure steps below still run.
                Wres.OffsetD = -1
            End Try
            ' Part II
            ' distinguish left and right

            If LEFTSIDE = True Then  ' so water strikes at the front side, left side x coordinate
                Dim DirLeft As Integer = WaterTypeDirectionLeft(MySt)
                ' A direction of 0 applies no pressure on this side. A value other than 1 or -1
                ' computes the base values but stores nothing.
                If DirLeft <> 0 Then
                    Dim ELtop As Double
                    Dim ELmax As Double
                    Dim ELbot As Double
                    Dim P1max As Double
                    Dim P2base As Double
                    Dim P3min As Double
                    Dim ELmaxLow As Double
                    Dim P2min As Double
                    Dim Mymin1 As Double
                    Dim Mymin2 As Double
                    ' The -1 marks the left side; the right side passes 1. The ELtop through
                    ' Mymin2 locals are filled by reference.
                    GenerateWavePressureBaseValues(MyN, DS, FT, YWl, lsl, MyXML, -1, ELtop, ELmax, ELbot, P1max, P2base, P3min, ELmaxLow, DesignMethod, P2min, Mymin1, Mymin2)
                    Select Case DirLeft
                        Case 1   ' left side clockwise, so water runs into the wall
                            'high wave height and base
                            If MyXML IsNot Nothing Then
                                MyXML.Add_SimpleText("Apply high wave pressures on left side")
                            End If
                            Wres.Spacing = ELmax
                            Wres.Height = ELbot
                            Wres.Depth = ELtop
                            Wres.Radius = P1max
                            Wres.Thickness = P2base
                            Wres.Scale = Mymin1
                        Case -1  ' wave opposite direction, water runs out
                            'low wave
                            'low wave bottom
                            If MyXML IsNot Nothing Then
                                MyXML.Add_SimpleText("Apply retreating wave pressures on left side")
                            End If
                            ' A retreating wave keeps the still water level as top and negates
                            ' P3min and P2min, so these pressures act away from the wall.
                            Wres.Spacing = ELmaxLow
                            Wres.Height = ELbot
                            Wres.Depth = YWl
                            Wres.Radius = -P3min
                            Wres.Thickness = -P2min

                            ' Without the uplift assumption, the base pressure from the low wave
                            ' changes sign.
                            If LowWaveBaseAssumeUplift = False Then Mymin2 *= -1 'only valid for retaining wall
                            Wres.Scale = Mymin2
                    End Select
                End If
            End If
            If RIGHTSIDE = True Then
                Dim DirRight As Integer = WaterTypeDirectionRight(MySt)
                If DirRight <> 0 Then
                    Dim ELtop As Double
                    Dim ELmax As Double
                    Dim ELbot As Double
                    Dim P1max As Double
                    Dim P2base As Double
                    Dim P3min As Double
                    Dim ELmaxLow As Double
                    Dim P2min As Double
                    Dim Mymin1 As Double
                    Dim Mymin2 As Double
                    GenerateWavePressureBaseValues(MyN, DS, FT, YWr, rsl, MyXML, 1, ELtop, ELmax, ELbot, P1max, P2base, P3min, ELmaxLow, DesignMethod, P2min, Mymin1, Mymin2)
                    Select Case DirRight
                        Case 1  ' right side clockwise, so water runs into the wall
                            'high wave height and base
                            If MyXML IsNot Nothing Then
                                MyXML.Add_SimpleText("Apply high wave pressures on right side")
                            End If
                            ' The right side writes the same result fields as the left side; only
                            ' the base pressure goes to pu_wave_baseR instead of pu_wave_baseL.
                            Wres.Spacing = ELmax
                            Wres.Height = ELbot
                            Wres.Depth = ELtop
                            Wres.Radius = P1max
                            Wres.Thickness = P2base
                            Wres.Bias = Mymin1
                        Case -1  ' right side counterclockwise, so water runs away from the wall
                            'find wave at low water level resulting in high uplifts.
                            'low wave
                            'low wave bottom
                            If MyXML IsNot Nothing Then
                                MyXML.Add_SimpleText("Apply retreating wave pressures on right side")
                            End If
                            Wres.Spacing = ELmaxLow
                            Wres.Height = ELbot
                            Wres.Depth = YWr
                            Wres.Radius = -P3min
                            Wres.Thickness = -P2min
                            If LowWaveBaseAssumeUplift = False Then Mymin2 *= -1 'only valid for retaining wall
                            Wres.Bias = Mymin2
                    End Select
                End If
            End If
            '
            ' Part 3 apply amplification factor
            If AmplifyWavePressures = True Then
                ' The factor comes from the first soil code set, so tempUserCode.S(0) must exist.
                Dim MyFactor As Double = tempUserCode.Cases(0).ReturnWaveFactorUnfavorable(False, True)
                Dim MyFactor2 As Double = MyFactor
                If UseStandardFactor = True Then ' Standard specification method
                    ' Example: a factor of 1.5 with StandardFactor 1.25 gives 1.5 / 1.25 = 1.2.
                    ' StandardFactor must be nonzero.
                    MyFactor = MyFactor * (1 / StandardFactor)
                    MyFactor2 = MyFactor2 * (1 / StandardFactor)
                End If
                If MyXML IsNot Nothing Then
                    MyXML.Add_SimpleEqual("LF", "wave.pressures", Math.Round(MyFactor, 3), " multiplier for waver pressures")
                End If
                Wres.Radius *= MyFactor
                Wres.Thickness *= MyFactor
                Wres.Scale *= MyFactor2
                Wres.Bias *= MyFactor2
            End If
        End Sub


    End Class
End Module
