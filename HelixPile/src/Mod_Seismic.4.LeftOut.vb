Partial Module MOD_Seismic
    ''' <summary>
    ''' This class holds only shared functions with no stored state. Each call reads its arguments
    ''' and writes only IsValid and the optional report.
    ''' </summary>
    Public Class SeismicWallResultCalculator

        ''' <summary>
        ''' compute seismic earth pressure on retaining using Mononobe Odabe method for seismic earth pressure 
        ''' </summary>
        ''' <param name="BetaWall">the inclination of the wall from vertical in radians angle is positive with TAN of angle positive for logic checks to determine active versus passive pressure</param>
        ''' <param name="FR"> the internal frictional angle of the retained material in radians</param>
        ''' <param name="DFR">the friction angle between the soil and retaining wall in radians</param>
        ''' <param name="B">the inclination of the backfill slope to the horizontal back in radians measured as angle backfill rises to the right as positive</param>
        ''' <param name="ToHorizontalB"> true if project coefficient to a horizontal direction (perpendicular to the wall) false if project in the direction 180deg - beta</param>
        Public Shared Function Mononobe_Kae(ByRef Kh As Double,
                                            ByRef Kv As Double,
                                            ByRef IsPervious As Boolean, 'behavior of the soil during seismic loading
                                            ByRef IsBelowWaterB As Boolean, 'the wall is geotechnically below the water table
                                            ByRef gammaTotal As Double, 'total unit weight of soil
                                            ByRef gammaDry As Double, 'dry unit weight of soil
                                            ByRef gammaW As Double, 'unit weight of water
                                            ByVal BetaWall As Double,
                                            ByVal FR As Double,
                                            ByVal DFR As Double,
                                            ByVal B As Double,
                                            ByVal IsRad As Boolean,
                                            ByRef ToHorizontalB As Boolean,
                                            ByRef IsValid As Boolean,
                                            ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double

            ' BETA is a local copy so the degree conversion does not touch BetaWall.
            Dim BETA As Double = BetaWall
            If IsRad = False Then
                BETA = BETA * (Math.PI / 180)
                ' FR, DFR and B are ByVal, so converting them to radians changes only local
                ' copies. The caller keeps its degree values.
                FR = FR * (Math.PI / 180)
                DFR = DFR * (Math.PI / 180)
                B = B * (Math.PI / 180)
            End If

            ' MyXML is only written to when OptRecordXML is True.
            With MyXML
                If OptRecordXML Then
                    ' The report always shows degrees rounded to two places, whatever IsRad says.
                    .Add_SimpleEqual(GREEK_PSI, "", System.Math.Round(BETA * 180 / Math.PI, 2), " deg")
                    .Add_SimpleEqual(GREEK_PHI, "", System.Math.Round(FR * 180 / Math.PI, 2), " deg")
                    .Add_SimpleEqual(GREEK_DELTA, "", System.Math.Round(DFR * 180 / Math.PI, 2), " deg")
                    .Add_SimpleEqual(GREEK_BETA, "", System.Math.Round(B * 180 / Math.PI, 2), " deg")
                End If
            End With

            Dim CAE As Double = 0
            Try
                Dim NAE As Double = 0
                Dim KAE As Double = 0
                Dim THETAEQ As Double = 0

                With MyXML
                    If IsBelowWaterB = False Then ' the wall is above the water table, use normal saturated unit weight
                        ' This is the tangent of the seismic inertia angle. For example, Kh 0.2
                        ' and Kv 0 give 0.2, and atan gives about 11.31 deg. Kv = 1 divides by
                        ' zero.
                        THETAEQ = Kh / (1 - Kv)
                        If OptRecordXML Then
                            .Add_TwoParameterFractionExtended("tan(" & GREEK_THETA & ")", "",
                                      "A", "x", "", "1 - A", "z", "", Math.Round(THETAEQ, 3),
                                      " (above water table)")
                        End If
                    Else
                        ' Both entries are filled before Add_GenericEquations reads them.
                        Dim SubEquation(1) As String  'sub fraction for the equation for the effective unit weight of soil under water table
                        If IsPervious = False Then 'is impervious
                            ' The seismic angle is scaled by total weight over buoyant weight. For
                            ' example, gammaTotal 120, gammaW 62.4, Kh 0.2 and Kv 0 give 120 /
                            ' 57.6 * 0.2 = 0.417. gammaTotal equal to gammaW divides by zero.
                            THETAEQ = (gammaTotal / (gammaTotal - gammaW)) * (Kh / (1 - Kv))
                            If OptRecordXML Then
                                SubEquation(0) = .Return_FractionOneByTwo("", GREEK_GAMMA, "t", GREEK_GAMMA, "t", "", " - " & GREEK_GAMMA, "w", "")
                                SubEquation(1) = .Return_TwoParameterFraction("", "A", "x", "1 - A", "z")
                                .Add_GenericEquations("tan(" & GREEK_THETA & ")", "", SubEquation, Math.Round(THETAEQ, 3), " (below water table, impervious behavior)")
                            End If
                        Else 'is pervious
                            ' This is the same scaling with dry weight in the numerator and
                            ' buoyant weight below. gammaDry smaller than gammaTotal gives a
                            ' smaller angle than the impervious case.
                            THETAEQ = (gammaDry / (gammaTotal - gammaW)) * (Kh / (1 - Kv))
                            If OptRecordXML Then
                                SubEquation(0) = .Return_FractionOneByTwo("", GREEK_GAMMA, "dry", GREEK_GAMMA, "t", "", " - " & GREEK_GAMMA, "w", "")
                                SubEquation(1) = .Return_TwoParameterFraction("", "A", "x", "1 - A", "z")
                                .Add_GenericEquations("tan(" & GREEK_THETA & ")", "", SubEquation, Math.Round(THETAEQ, 3), " (below water table, dynamically pervious (highly pervious))")
                            End If
                        End If
                    End If

                    'now compute the seismic angle
                    NAE = Math.Atan(THETAEQ) '//pi/4 too much  'The expression for the inclination of the failure plane’s reaction, measured 
                    'from the horizontal to the normal of the wall back, is given by: 

                    If OptRecordXML Then
                        ' The seismic angle is reported in degrees. NAE itself stays in radians
                        ' for the formulas below.
                        .Add_SimpleEqual(GREEK_THETA, "", System.Math.Round(NAE * 180 / Math.PI, 3), " ")
                    End If

                    ' Both angles are in radians here. When the backfill slope reaches FR - NAE,
                    ' sin(FR - B - NAE) in X turns negative for ordinary angles, and Math.Sqrt
                    ' would give NaN. This branch therefore uses the closed form that equals the
                    ' general expression with X set to zero. At exactly B = FR - NAE the else
                    ' branch gives X = 0 and KAE = 1, so both forms meet.
                    If B > (FR - NAE) Then  'MO when beta > FR - theta_AE
                        CAE = System.Math.Sin(BETA + FR - NAE) ^ 2 / (System.Math.Cos(NAE) * System.Math.Sin(BETA) ^ 2 * System.Math.Sin(BETA - NAE - DFR))
                        If OptRecordXML Then
                            .Add_TwoParameterFractionExtended("K", "ae",
                                 "sin(" & GREEK_PSI & " + " & GREEK_PHI & " - " & GREEK_THETA & ")", "",
                                 "2",
                                 "cos(" & GREEK_THETA & ") sin(" & GREEK_PSI & " - " & GREEK_THETA & " - " & GREEK_DELTA & ") sin(" & GREEK_PSI & ")", "",
                                 "2", Math.Round(CAE, 3), " (" & GREEK_BETA & " greater than " & GREEK_PHI & " - " & GREEK_THETA & ")")
                        End If
                        ' IsValid is set again after the projection.
                        IsValid = True
                    Else
                        Dim ratio As Double = Math.Sin(BETA + FR - NAE) ^ 2
                        ' CAE holds only the denominator's first factor here. It becomes the
                        ' coefficient on the later line that divides by CAE * KAE, so those two
                        ' lines must stay in this order.
                        CAE = Math.Cos(NAE) * Math.Sin(BETA) ^ 2 * Math.Sin(BETA - NAE - DFR)
                        Dim X As Double = Math.Sin(FR + DFR) * Math.Sin(FR - B - NAE) /
                               (Math.Sin(BETA - NAE - DFR) * Math.Sin(BETA + B))
                        ' For example, X = 0.25 gives KAE = (1 + 0.5)^2 = 2.25.
                        KAE = (1.0 + Math.Sqrt(X)) ^ 2
                        CAE = ratio / (CAE * KAE)
                        If OptRecordXML Then
                            ' VarX repeats the X expression only for the report line. The result
                            ' does not depend on it.
                            Dim VarX As Double = Math.Sin(FR + DFR) * Math.Sin(FR - B - NAE) /
                               (Math.Sin(BETA - NAE - DFR) * Math.Sin(BETA + B))
                            .Add_TwoParameterFraction("m", "d", "sin(" & GREEK_PHI & " + " & GREEK_DELTA & ") sin(" & GREEK_PHI & " - " & GREEK_BETA & " - " & GREEK_THETA & ")", "",
                                       "sin(" & GREEK_PSI & " - " & GREEK_THETA & " - " & GREEK_DELTA & ") sin(" & GREEK_PSI & " + " & GREEK_BETA & ")", "",
                                       Math.Round(VarX, 3), " ")
                            ' Only index 0 of the numerator arrays is filled. Coefficient and
                            ' subscript entries stay Nothing.
                            Dim NumCoef(0) As String
                            Dim NumText(0) As String
                            Dim NumSub(0) As String
                            Dim NumSup(0) As String
                            Dim DenCoef(2) As String
                            Dim DenText(2) As String
                            Dim DenSub(2) As String
                            Dim DenSup(2) As String
                            NumText(0) = "[sin(" & GREEK_PSI & " + " & GREEK_PHI & " - " & GREEK_THETA & ")]"
                            NumSup(0) = "2"
                            DenText(0) = "cos(" & GREEK_THETA & ") sin(" & GREEK_PSI & " - " & GREEK_THETA & " - " & GREEK_DELTA & ") [sin(" & GREEK_PSI & ")]"
                            DenSup(0) = "2"
                            DenText(1) = "(1 + m"
                            DenSub(1) = "d"
                            ' The superscript 0.5 shows the square root of m_d. Each index of the
                            ' Den arrays is one printed factor, and unset entries stay Nothing.
                            DenSup(1) = "0.5"
                            DenText(2) = ")"
                            DenSup(2) = "2"
                            .Add_FractionGeneric("K", "ae", NumCoef, NumText, NumSub, NumSup,
                                       DenCoef, DenText, DenSub, DenSup,
                                       Math.Round(CAE, 3), " ")
                        End If

                    End If

                    If ToHorizontalB = True Then
                        ' This projects the coefficient with cos(pi/2 - BETA + DFR). For example,
                        ' BETA 90 deg and DFR 20 deg give cos(20 deg) = 0.940.
                        CAE = CAE * Math.Cos(Math.PI / 2 - BETA + DFR)
                        If OptRecordXML Then
                            .Add_TwoParameterMultiply("K", "ae.h", "K", "ae", "cos(0.5" & GREEK_PI & " - " & GREEK_PSI & " + " & GREEK_DELTA & ")", "", Math.Round(CAE, 3), " ")

                        End If
                    End If

                    ' Any path that reaches here without an exception reports valid, including
                    ' after the horizontal projection.
                    IsValid = True

                End With

            Catch ex As Exception
                ' Any exception returns 1.0 with IsValid False. When recording is on, it adds a
                ' note that the program set the value.
                CAE = 1.0
                IsValid = False
                With MyXML
                    If OptRecordXML Then
                        .Add_SimpleEqual("MO method not valid K", "ae", 1, " value set by program")
                    End If
                End With
            End Try

            Return CAE
        End Function

        ''' <summary>
        ''' compute seismic earth pressure on retaining using Mononobe Okabe method for seismic earth pressure 
        ''' Used the version found in Kramer 1996. Compute the increased lateral coefficient due to vertical and 
        ''' horizontal ground acceleration, applies when retaining material is limitless
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>NAVFAC ITL-92-11 MO formulation</remarks>
        Public Shared Function Mononobe_Kae_KramerEquation(ByRef Kh As Double,
                                                           ByRef Kv As Double,
                                                           ByRef IsPervious As Boolean, 'behavior of the soil during seismic loading
                                                           ByRef IsBelowWaterB As Boolean, 'the wall is geotechnically below the water table
                                                           ByRef gammaTotal As Double, 'total unit weight of soil
                                                           ByRef gammaDry As Double, 'dry unit weight of soil
                                                           ByRef gammaW As Double, 'unit weight of water
                                                           ByVal BetaWall As Double,
                                                           ByVal FR As Double,
                                                           ByVal DFR As Double,
                                                           ByVal B As Double,
                                                           ByVal IsRad As Boolean,
                                                           ByRef ToHorizontalB As Boolean,
                                                           ByRef IsValid As Boolean,
                                                           ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double

            ' BETARAW and BETA start equal, and only BETA is turned into the complement later.
            Dim BETARAW As Double = BetaWall 'raw beta value
            Dim BETA As Double = BetaWall

            If IsRad = False Then
                BETA = BETA * (Math.PI / 180)
                FR = FR * (Math.PI / 180)
                DFR = DFR * (Math.PI / 180)
                B = B * (Math.PI / 180)
                BETARAW = BETARAW * (Math.PI / 180)
            End If

            ' Everything after this line uses BETA as the complement of the given angle. For
            ' example, 90 deg gives 0 and 80 deg gives 10 deg. BETARAW still holds the unconverted
            ' angle for the sine-form branch.
            BETA = Math.PI / 2 - BETA 'change to angle from horizontal rather than vertical

            With MyXML
                If OptRecordXML Then
                    .Add_SimpleText("NAVFAC ITL-92-11 MO formulation (Kraemer)")
                    .Add_SimpleEqual(GREEK_THETA, "", System.Math.Round(BETA * 180 / Math.PI, 2), " deg wall inclination from vertical")
                    .Add_SimpleEqual(GREEK_PHI, "", System.Math.Round(FR * 180 / Math.PI, 2), " deg")
                    .Add_SimpleEqual(GREEK_DELTA, "", System.Math.Round(DFR * 180 / Math.PI, 2), " deg")
                    .Add_SimpleEqual(GREEK_BETA, "", System.Math.Round(B * 180 / Math.PI, 2), " deg surface angle")
                End If
            End With

            Dim CAE As Double = 0
            Try
                Dim NAE As Double = 0
                Dim KAE As Double = 0
                Dim THETAEQ As Double = 0

                With MyXML
                    If IsBelowWaterB = False Then ' the wall is above the water table, use normal saturated unit weight
                        THETAEQ = Kh / (1 - Kv)
                        If OptRecordXML Then
                            ' In this report psi labels the seismic angle and theta labels the
                            ' wall angle, which is the reverse of the labels in Mononobe_Kae.
                            .Add_TwoParameterFractionExtended("tan(" & GREEK_PSI & ")", "",
                                          "A", "x", "", "1 - A", "z", "", Math.Round(THETAEQ, 3), " (above water table)")
                        End If
                    Else
                        Dim SubEquation(1) As String  'sub fraction for the equation for the effective unit weight of soil under water table
                        If IsPervious = False Then 'is impervious
                            THETAEQ = (gammaTotal / (gammaTotal - gammaW)) * (Kh / (1 - Kv))
                            If OptRecordXML Then
                                SubEquation(0) = .Return_FractionOneByTwo("", GREEK_GAMMA, "t", GREEK_GAMMA, "t", "", " - " & GREEK_GAMMA, "w", "")
                                SubEquation(1) = .Return_TwoParameterFraction("", "A", "x", "1 - A", "z")
                                .Add_GenericEquations("tan(" & GREEK_PSI & ")", "", SubEquation, Math.Round(THETAEQ, 3), " (below water table, impervious behavior)")
                            End If
                        Else 'is pervious
                            THETAEQ = (gammaDry / (gammaTotal - gammaW)) * (Kh / (1 - Kv))
                            If OptRecordXML Then
                                SubEquation(0) = .Return_FractionOneByTwo("", GREEK_GAMMA, "dry", GREEK_GAMMA, "t", "", " - " & GREEK_GAMMA, "w", "")
                                SubEquation(1) = .Return_TwoParameterFraction("", "A", "x", "1 - A", "z")
                                .Add_GenericEquations("tan(" & GREEK_PSI & ")", "", SubEquation, Math.Round(THETAEQ, 3), " (below water table, dynamically pervious (highly pervious))")
                            End If
                        End If
                    End If

                    'now compute the seismic angle
                    NAE = Math.Atan(THETAEQ) 'pi/4 too much 'The expression for the inclination of the failure plane’s reaction, measured 
                    If OptRecordXML Then
                        ' The seismic angle is reported in degrees to three places. NAE itself
                        ' stays in radians.
                        .Add_SimpleEqual(GREEK_PSI, "", System.Math.Round(NAE * 180 / Math.PI, 3), " deg seismic angle")
                    End If
                    'from the horizontal to the normal of the wall back, is given by: 

                    If B > (FR - NAE) Then  'MO when beta > FR - theta_AE
                        ' BETARAW keeps the wall angle as given, so this sine form is the same
                        ' expression as the cosine form below with X set to zero. With BETA = pi/2
                        ' - BETARAW, sin(BETARAW + FR - NAE) = cos(FR - NAE - BETA), and
                        ' sin(BETARAW - NAE - DFR) = cos(BETA + NAE + DFR).
                        CAE = System.Math.Sin(BETARAW + FR - NAE) ^ 2 / (System.Math.Cos(NAE) * System.Math.Sin(BETARAW) ^ 2 * System.Math.Sin(BETARAW - NAE - DFR))
                        If OptRecordXML Then
                            .Add_TwoParameterFractionExtended("K", "ae",
                             "sin(" & GREEK_THETA & ".wall.v + " & GREEK_PHI & " - " & GREEK_PSI & ")", "",
                             "2",
                             "cos(" & GREEK_PSI & ") sin(" & GREEK_THETA & ".wall.v - " & GREEK_PSI & " - " & GREEK_DELTA & ") sin(" & GREEK_THETA & ".wall.v)", "",
                             "2", Math.Round(CAE, 3), " (" & GREEK_BETA & " greater than " & GREEK_PHI & " - " & GREEK_THETA & ")")
                        End If
                        ' IsValid is set again at the end of the Try block.
                        IsValid = True 'are we within the bounds of the coefficient solution equation
                    Else
                        ' ratio and CAE are the numerator and the first denominator factor. CAE is
                        ' overwritten with the coefficient after KAE is known.
                        Dim ratio As Double = Math.Cos(FR - NAE - BETA) ^ 2
                        CAE = Math.Cos(NAE) * Math.Cos(BETA) ^ 2 * Math.Cos(NAE + BETA + DFR)
                        Dim X As Double = Math.Sin(FR + DFR) * Math.Sin(FR - NAE - B) /
                                          (Math.Cos(DFR + NAE + BETA) * Math.Cos(B - BETA))
                        KAE = (1.0 + Math.Sqrt(X)) ^ 2
                        CAE = ratio / (CAE * KAE)
                        If OptRecordXML Then
                            ' VariableX repeats X only so the report can show m_d. The coefficient
                            ' uses X.
                            Dim VariableX As Double = Math.Sin(FR + DFR) * Math.Sin(FR - NAE - B) /
                                                      (Math.Cos(DFR + NAE + BETA) * Math.Cos(B - BETA))
                            .Add_TwoParameterFraction("m", "d", "sin(" & GREEK_PHI & " + " & GREEK_DELTA & ") sin(" & GREEK_PHI & " - " & GREEK_PSI & " - " & GREEK_BETA & ")", "",
                                           "cos(" & GREEK_DELTA & " + " & GREEK_PSI & " + " & GREEK_THETA & ") cos(" & GREEK_BETA & " - " & GREEK_THETA & ")", "",
                                           Math.Round(VariableX, 3), " ")
                            Dim NumCoef(0) As String
                            Dim NumText(0) As String
                            Dim NumSub(0) As String
                            Dim NumSup(0) As String
                            Dim DenCoef(2) As String
                            Dim DenText(2) As String
                            Dim DenSub(2) As String
                            Dim DenSup(2) As String
                            NumText(0) = "[cos(" & GREEK_PHI & " - " & GREEK_PSI & " - " & GREEK_THETA & ")]"
                            NumSup(0) = "2"
                            DenText(0) = "cos(" & GREEK_PSI & ") cos(" & GREEK_PSI & " + " & GREEK_THETA & " + " & GREEK_DELTA & ") [cos(" & GREEK_THETA & ")]"
                            DenSup(0) = "2"
                            DenText(1) = "(1 + m"
                            DenSub(1) = "d"
                            DenSup(1) = "0.5"
                            DenText(2) = ")"
                            DenSup(2) = "2"
                            .Add_FractionGeneric("K", "ae", NumCoef, NumText, NumSub, NumSup,
                                               DenCoef, DenText, DenSub, DenSup,
                                               Math.Round(CAE, 3), " ")
                        End If
                    End If

                    If ToHorizontalB = True Then
                        ' This is the same projection as in Mononobe_Kae, since cos(BETA + DFR) =
                        ' cos(pi/2 - BETARAW + DFR).
                        CAE = CAE * Math.Cos(BETA + DFR)
                        If OptRecordXML Then
                            .Add_TwoParameterMultiply("K", "ae.h", "K", "ae", "cos(" & GREEK_THETA & " + " & GREEK_DELTA & ")", "", Math.Round(CAE, 3), " ")
                        End If
                    End If

                    ' Any path that reaches here without an exception reports valid.
                    IsValid = True
                End With
            Catch ex As Exception
                ' Any exception returns 1.0 with IsValid False.
                CAE = 1.0
                IsValid = False
                With MyXML
                    If OptRecordXML Then
                        .Add_SimpleEqual("MO method not valid K", "ae", 1, " value set by program")
                    End If
                End With
            End Try

            Return CAE
        End Function

    End Class
End Module
