' Computes a seismic active earth-pressure coefficient for a wall from seismic coefficients, soil
' and wall-friction angles, wall inclination and backfill slope, and can log each step into a
' report builder. The seismic angle θ comes from the horizontal and vertical coefficients, scaled
' by a unit-weight ratio when the soil is submerged. One of two closed forms is chosen from the
' slope angle, and the result is optionally reduced to its horizontal part. Errors inside the
' calculation return a sentinel value with the warning flag raised.
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver


        ''' <summary>
        ''' All angles must share one unit, chosen by anglesInRadians; when writeReport is True,
        ''' report must be usable because every step appends to it.
        ''' </summary>
        Public Shared Function Mononobe_Kae(ByRef horizontalCoefficient As Double, ByRef verticalCoefficient As Double, ByRef useDryWeight As Boolean, ByRef isSubmerged As Boolean, ByRef saturatedWeight As Double, ByRef dryWeight As Double, ByRef waterWeight As Double, _
                                             ByVal wallAngle As Double, ByVal frictionAngle As Double, ByVal wallFriction As Double, ByVal slopeAngle As Double, ByVal anglesInRadians As Boolean, ByRef horizontalComponent As Boolean, ByRef hasWarning As Boolean, ByRef writeReport As Boolean, ByRef report As FormulaFormatting.FractionBuilder) As Double


            Dim xi As Double

            Dim A_para As Double
            Dim B_para As Double
            Dim C_para As Double

            Dim Radiants As Double
            Dim Theta As Double

            Dim Kae0 As Double

            ' Radiants holds the wall angle ψ; the other angles are ByVal, so converting them in
            ' place leaves the caller's values untouched.
            Radiants = wallAngle

            If anglesInRadians = False Then
                Radiants = Radiants * (Math.PI / 180)
                frictionAngle = frictionAngle * (Math.PI / 180)
                wallFriction = wallFriction * (Math.PI / 180)
                slopeAngle = slopeAngle * (Math.PI / 180)
            End If

            ' Report lines always show degrees rounded to three places, whatever unit the input
            ' used.
            If writeReport = True Then report.Add_SimpleEqual(GeometryHelpers.ConfigTextThree, "", Math.Round(Radiants * 180 / Math.PI, 3), "°")
            If writeReport = True Then report.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", Math.Round(frictionAngle * 180 / Math.PI, 3), "°")
            If writeReport = True Then report.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, "", Math.Round(wallFriction * 180 / Math.PI, 3), "°")
            If writeReport = True Then report.Add_SimpleEqual(GeometryHelpers.CaptionText, "", Math.Round(slopeAngle * 180 / Math.PI, 3), "°")

            Try

                ' θ depends on xi; with kh = 0.2 and kv = 0.1, xi = 0.2 / 0.9 ≈ 0.222, so θ ≈
                ' 12.5°.
                If isSubmerged = False Then
                    xi = horizontalCoefficient / (1 - verticalCoefficient)
                    If writeReport = True Then report.Add_TwoParameterFractionExtended(GeometryHelpers.ConfigTextThirteen & " =", "", "1", "+", "", "0.50", " k ' / ", "", Math.Round(xi, 2), "I.C2.1")
                Else

                    ' Only slots 0 and 1 are filled; they are the fraction fragments passed to
                    ' Add_GenericEquations.
                    Dim DP(2) As String

                    If useDryWeight = False Then
                        ' Submerged soil scales xi by saturated over buoyant weight; with 20 and
                        ' water 10, the factor is 2, so the dry-case 0.222 becomes 0.444 (θ ≈
                        ' 24°).
                        xi = saturatedWeight / (saturatedWeight - waterWeight) * (horizontalCoefficient / (1 - verticalCoefficient))
                        If writeReport = True Then DP(1) = report.Return_FractionOneByTwo("", GeometryHelpers.ConfigTextNine, " k ' ", GeometryHelpers.ConfigTextNine, " k ' -", "", GeometryHelpers.ConfigTextNine & " k '", "φ B.2.", "")
                        If writeReport = True Then DP(0) = report.Return_TwoParameterFraction("", "1", "+", "0.50", " k ' / ")
                        If writeReport = True Then report.Add_GenericEquations(GeometryHelpers.ConfigTextThirteen & " =", "", DP, Math.Round(xi, 2), "φ I.C2.2.")
                    Else
                        ' Only the numerator changes to the dry weight; the denominator stays
                        ' saturated minus water, so dry 18 gives a factor of 1.8.
                        xi = dryWeight / (saturatedWeight - waterWeight) * (horizontalCoefficient / (1 - verticalCoefficient))
                        If writeReport = True Then DP(1) = report.Return_FractionOneByTwo("", GeometryHelpers.ConfigTextNine, " k ' ", GeometryHelpers.ConfigTextNine, " k ' -", "", GeometryHelpers.ConfigTextNine & " k '", "φ B.2.", "")
                        If writeReport = True Then DP(0) = report.Return_TwoParameterFraction("", "1", "+", "0.50", " k ' / ")
                        If writeReport = True Then report.Add_GenericEquations(GeometryHelpers.ConfigTextThirteen & " =", "", DP, Math.Round(xi, 2), "ψ I.C2.2")

                    End If
                End If

                Theta = Math.Atan(xi) : If writeReport = True Then report.Add_SimpleEqual(GeometryHelpers.ConfigTextThirteen, "", Math.Round(Theta * 180 / Math.PI, 2), "°")

                ' When β exceeds φ − θ, sin(φ − β − θ) is negative, so the square-root term used
                ' in the other branch would take a negative argument; this branch leaves that term
                ' out.
                If slopeAngle > frictionAngle - Theta Then
                    ' Same numerator and denominator as A_para and C_para below, but with no
                    ' square-root factor.
                    Kae0 = (Math.Sin(Radiants + frictionAngle - Theta) ^ (1.5)) / ((Math.Cos(Theta) * (Math.Sin(Radiants)) ^ 1.5) * Math.Sin(Radiants - Theta - wallFriction))

                    If writeReport Then report.Add_TwoParameterFractionExtended("Kae", "=", _
                                "sin ( " & GeometryHelpers.ConfigTextThree & "+" & GeometryHelpers.ConfigTextTwo & "-" & GeometryHelpers.ConfigTextThirteen & ")", "", _
                                " = ", " cos " & GeometryHelpers.ConfigTextThirteen & ") * sin (" & GeometryHelpers.ConfigTextThree & "-" & GeometryHelpers.ConfigTextThirteen & "-" & GeometryHelpers.ConfigTextTen & ") * sin (" & GeometryHelpers.ConfigTextThree & ")", _
                                "", " = ", Math.Round(Kae0, 2), _
                                "2.5 " & GeometryHelpers.CaptionText & " " & GeometryHelpers.ConfigTextTwo & "-" & GeometryHelpers.ConfigTextThirteen & ")" _
                               )

                    hasWarning = False

                Else
                    A_para = (Math.Sin(Radiants + frictionAngle - Theta) ^ (1.5))
                    C_para = Math.Cos(Theta) * (Math.Sin(Radiants)) ^ (1.5) * Math.Sin(Radiants - Theta - wallFriction)
                    ' B_para is (1 + √ratio)^1.5; for the root to be real, the product of sines
                    ' must not be negative.
                    B_para = (1 + Math.Sqrt(Math.Sin(frictionAngle + wallFriction) * Math.Sin(frictionAngle - slopeAngle - Theta) / (Math.Sin(Radiants - Theta - wallFriction) * Math.Sin(Radiants + slopeAngle)))) ^ 1.5

                    Kae0 = A_para / (C_para * B_para)

                    If writeReport Then
                        ' XX recomputes the ratio under the square root so that the report shows
                        ' this intermediate value.
                        Dim XX As Double = Math.Sin(frictionAngle + wallFriction) * Math.Sin(frictionAngle - slopeAngle - Theta) / (Math.Sin(Radiants - Theta - wallFriction) * Math.Sin(Radiants + slopeAngle))
                        report.Add_TwoParameterFraction( _
                                   "2.5", "[1", _
                                "sin ( " & GeometryHelpers.ConfigTextTwo & "+" & GeometryHelpers.ConfigTextTen & ") * sin (" & GeometryHelpers.ConfigTextTwo & "-" & GeometryHelpers.CaptionText & "-" & GeometryHelpers.ConfigTextThirteen & ")", "", _
                                "sin ( " & GeometryHelpers.ConfigTextThree & "-" & GeometryHelpers.ConfigTextThirteen & "-" & GeometryHelpers.ConfigTextTen & ") * sin (" & GeometryHelpers.ConfigTextThree & "+" & GeometryHelpers.CaptionText & ")", "", Math.Round(XX, 2), "φ B.1.")

                        Dim DR(0) As String

                        Dim DP(0) As String
                        Dim DS(0) As String
                        Dim DK(0) As String

                        Dim G1(2) As String
                        Dim G2(2) As String
                        Dim G3(2) As String
                        Dim G4(2) As String

                        DP(0) = "sin (" & GeometryHelpers.ConfigTextThree & "+" & GeometryHelpers.ConfigTextTwo & "-" & GeometryHelpers.ConfigTextThirteen & ")*"

                        DK(0) = " = "

                        G2(0) = " cos " & GeometryHelpers.ConfigTextThirteen & ") * sin (" & GeometryHelpers.ConfigTextThree & "-" & GeometryHelpers.ConfigTextThirteen & "-" & GeometryHelpers.ConfigTextTen & " *  sin (" & GeometryHelpers.ConfigTextThree & ")*"
                        G4(0) = " = "

                        G2(1) = "{ [1+"
                        G3(1) = "[1"
                        G4(1) = "]"
                        G2(2) = ")"
                        G4(2) = " = "

                        ' DR, DS and G1 stay empty; the filled G and D slots supply the text
                        ' fragments of the full fraction.
                        report.Add_FractionGeneric("Kae", "=", DR, DP, DS, DK, G1, G2, G3, G4, Math.Round(Kae0, 2), "φ B.1.")

                    End If

                    hasWarning = True
                End If

                '--------- Kae -----------

                If horizontalComponent = True Then
                    ' cos(π/2 − ψ + δ) equals sin(ψ − δ); for a vertical wall (ψ = 90°) with δ = 0
                    ' the factor is 1 and Kae is unchanged.
                    Kae0 = Kae0 * Math.Cos(Math.PI / 2 - Radiants + wallFriction)
                    If writeReport = True Then
                        report.Add_TwoParameterMultiply("Kae", "Cp", "Kae", "=", " k*" & GeometryHelpers.SecondaryLabel & "-" & GeometryHelpers.ConfigTextThree & "+" & GeometryHelpers.ConfigTextTen & ")", "", Math.Round(Kae0, 2), "φ B.1.")
                    End If
                End If
                ' On the normal path, the flag always leaves as False whichever branch ran, so
                ' only the exception handler returns it True.
                hasWarning = False
                Return Kae0

            Catch ex As Exception
                ' Double division by zero yields Infinity or NaN rather than throwing, so such
                ' values pass through the Try; the sentinel appears only when an exception is
                ' actually raised.
                Kae0 = 999999
                hasWarning = True

                If writeReport = True Then
                    report.Add_SimpleEqual("Kae0", "=", "∞ ", "524;32770")
                End If

            End Try

            ' This line is reached only after the catch, because the Try block returns at its end.
            Return Kae0

        End Function


    End Class

End Module
