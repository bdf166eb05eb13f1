Partial Module FootingModule
    Partial Public Class Footing

        ''' <summary>
        ''' Computes one bearing-capacity factor for the scheme chosen by mms (0 to 3) and appends
        ''' its printed formula to cp. Each case reuses the Nq-type factor from FOOT_Nq and combines
        ''' it with a stored constant and tan of the scaled friction angle. If mms is outside 0 to
        ''' 3, no branch runs, nothing is written to cp, and Ng is returned as its default zero.
        ''' </summary>
        Public Function FOOT_Ng(ByVal mms As Integer, ByRef gama_1 As Double, ByRef cp As FormulaFormatting.FractionBuilder) As Object
            Dim Ng As Double
            ' fai1 is gama_1 multiplied and divided by two stored constants before it reaches
            ' Math.Tan, which works in radians. gama_1 itself is passed on unscaled to FOOT_Nq.
            Dim fai1 As Double = gama_1 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim Nq1 As Double = FOOT_Nq(gama_1)
            Select Case mms
                Case 0
                    ' Case 0 adds a stored constant to Nq1, while cases 2 and 3 subtract it. Cases
                    ' 0 and 3 differ only in that sign and in the text written to cp.
                    Ng = BinaryResources.GetDouble(11) * (Nq1 + BinaryResources.GetDouble(9)) * Math.Tan(fai1)
                    ' Only the rounded value goes into the printed line, and the rounding
                    ' precision is read from the stored integer table. The unrounded Ng is what
                    ' the method returns.
                    cp.Add_TwoParameterMultiply(TextDecoder.Decode("", 61716), TextDecoder.Decode("", 63151), TextDecoder.Decode("", 62387), TextDecoder.Decode("", 58220), TextDecoder.Decode("", 59552) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59123), "", System.Math.Round(Ng, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60639))
                Case 1
                    ' Case 1 applies its multiplier inside the tangent, scaling the angle, not
                    ' outside it as the other cases do.
                    Ng = (Nq1 - BinaryResources.GetDouble(9)) * Math.Tan(BinaryResources.GetDouble(52) * fai1)
                    cp.Add_TwoParameterMultiply(TextDecoder.Decode("", 61716), TextDecoder.Decode("", 63151), TextDecoder.Decode("", 59522), TextDecoder.Decode("", 58220), TextDecoder.Decode("", 59202) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59123), "", System.Math.Round(Ng, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59196))
                Case 2
                    Ng = BinaryResources.GetDouble(83) * (Nq1 - BinaryResources.GetDouble(9)) * Math.Tan(fai1)
                    cp.Add_TwoParameterMultiply(TextDecoder.Decode("", 61716), TextDecoder.Decode("", 63151), TextDecoder.Decode("", 57669), TextDecoder.Decode("", 58220), TextDecoder.Decode("", 60066) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59123), "", System.Math.Round(Ng, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63031))
                Case 3
                    Ng = BinaryResources.GetDouble(11) * (Nq1 - BinaryResources.GetDouble(9)) * Math.Tan(fai1)
                    cp.Add_TwoParameterMultiply(TextDecoder.Decode("", 61716), TextDecoder.Decode("", 63151), TextDecoder.Decode("", 62387), TextDecoder.Decode("", 58220), TextDecoder.Decode("", 60066) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59123), "", System.Math.Round(Ng, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58593))
            End Select
            Return Ng
        End Function
        ''' <summary>
        ''' Returns an Nq-type factor built as tan² of a shifted half-angle times an exponential in
        ''' tan of the angle. When fd is False the angle is first scaled by a stored constant, so
        ''' callers pass one of two angle units and fd says which.
        ''' </summary>
        Public Function FOOT_Nq(ByRef gama2 As Double, ByRef fd As Boolean) As Object
            Dim gama3 As Double
            ' The work happens on the local copy gama3, so scaling it never changes the caller's
            ' variable, even though gama2 is passed ByRef.
            gama3 = gama2
            If Not fd Then
                gama3 = gama3 * BinaryResources.GetDouble(242)
            End If
            ' The shifted half-angle is a stored offset plus gama3 divided by a stored constant.
            ' Math.Pow raises its tangent to a stored exponent, and Math.Exp scales a stored
            ' constant times tan(gama3).
            Return Math.Pow(Math.Tan(BinaryResources.GetDouble(231) + gama3 / BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11)) * Math.Exp(BinaryResources.GetDouble(10) * Math.Tan(gama3))
        End Function
        ''' <summary>
        ''' Computes the Nc-type factor from the Nq-type factor and the cotangent of the angle.
        ''' Special-casing one value keeps the cotangent's division away from a zero sine.
        ''' </summary>
        Public Function FOOT_Nc(ByRef gama2 As Double, ByRef fd As Boolean) As Double
            Dim gama3 As Double
            Dim Nc As Double
            gama3 = gama2
            If Not fd Then
                gama3 = gama3 * BinaryResources.GetDouble(242)
            End If
            ' The test is on gama2 as passed, not on the scaled gama3. A match returns a fixed
            ' stored value instead of evaluating cos/sin.
            If gama2 = BinaryResources.GetDouble(8) Then
                Nc = BinaryResources.GetDouble(446)
            Else
                ' Cos/Sin is the cotangent of the scaled angle, while FOOT_Nq receives the raw
                ' gama2 through its own overload.
                Nc = (FOOT_Nq(gama2) - BinaryResources.GetDouble(9)) * Math.Cos(gama3) / Math.Sin(gama3)
            End If
            Return Nc
        End Function
        ''' <summary>
        ''' Adapter over the two-argument FOOT_Ng overload: when downPotential is True the angle is
        ''' scaled by a stored constant first. The result is forced to Double before it is boxed as
        ''' Object.
        ''' </summary>
        Public Function FOOT_Ng(ByVal mms As Integer, ByRef Beita As Double, ByRef downPotential As Boolean) As Object
            Dim rad As Double
            ' Copying Beita keeps the ByRef argument unchanged when it is scaled.
            rad = Beita
            If downPotential Then
                rad = rad * BinaryResources.GetDouble(194)
            End If
            Return CDbl(FOOT_Ng(mms, rad))
        End Function
        ''' <summary>
        ''' Shape factor Fcs for the scheme in mms. It defaults to a stored base value and stays
        ''' there when fd is True or mms matches no case. This overload writes no text; the cp
        ''' overload below follows the same formulas while also recording them.
        ''' </summary>
        Public Function FOOT_Fcs(ByVal mms As Integer, ByRef b As Double, ByRef L0 As Double, ByVal fd As Boolean, ByVal a As Double, ByRef Nq As Double, ByRef Nc As Double) As Double
            Dim Fcs As Double
            Fcs = BinaryResources.GetDouble(9)
            If Not fd Then
                Select Case mms
                    Case 7
                        ' Cases 7 and 0 use the same expression b·Nq/(L0·Nc) with its operands
                        ' reordered. A zero L0 or Nc gives an infinite or NaN Double, not an
                        ' exception.
                        Fcs = BinaryResources.GetDouble(9) + b * Nq / (L0 * Nc)
                    Case 2

                        Dim rads As Double
                        rads = a
                        ' In case 2, a is scaled into rads before Math.Sin, so a is supplied in
                        ' the unscaled angle unit. The ByVal a is left untouched.
                        rads *= BinaryResources.GetDouble(242)
                        Fcs = BinaryResources.GetDouble(9) + b / L0 * Math.Sin(rads)
                    Case 1
                        ' Below a stored threshold angle, case 1 uses only the b/L0 ratio times a
                        ' stored coefficient. At or above it, the ratio is multiplied by the
                        ' squared tangent of a shifted half-angle.
                        If a < BinaryResources.GetDouble(85) Then
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * b / L0
                        Else
                            Dim rads As Double
                            ' The shifted half-angle is a stored offset plus a divided by a stored
                            ' constant, then scaled for Math.Tan. It is the same construction
                            ' FOOT_Fqs and FOOT_Fgs use for their mms-equals-1 style branches.
                            rads = BinaryResources.GetDouble(309) + a / BinaryResources.GetDouble(11)
                            rads *= BinaryResources.GetDouble(242)
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * (b / L0) * Math.Pow(Math.Tan(rads), BinaryResources.GetDouble(11))
                        End If
                    Case 3
                        ' An exact equality test on a Double: only a value of a exactly equal to
                        ' the stored constant takes the simple b/L0 branch.
                        If a = BinaryResources.GetDouble(8) Then
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * b / L0
                        Else
                            Dim rads As Double
                            rads = a
                            rads *= BinaryResources.GetDouble(242)
                            ' Case 3 derives Fcs from Nq and a sine-based ratio, as (d·Nq − k)/(Nq
                            ' − k). If Nq equals the subtracted constant, the denominator is zero
                            ' and the Double result becomes infinite or NaN.
                            Fcs = ((BinaryResources.GetDouble(9) + b * Math.Sin(rads) / L0) * Nq - BinaryResources.GetDouble(9)) / (Nq - BinaryResources.GetDouble(9))
                        End If
                    Case 0
                        Fcs = BinaryResources.GetDouble(9) + Nq * b / (Nc * L0)
                End Select
            End If
            Return Fcs
        End Function
        ''' <summary>
        ''' Same formulas as the overload above, but each branch also appends a rendered equation to
        ''' cp showing the rounded result. An unmatched mms records a note through Add_SimpleEqual.
        ''' When fd is True nothing is written to cp.
        ''' </summary>
        Public Function FOOT_Fcs(ByVal mms As Integer, ByRef b As Double, ByRef L0 As Double, ByVal fd As Boolean, ByVal a As Double, ByRef Nq As Double, ByRef Nc As Double, ByRef cp As FormulaFormatting.FractionBuilder) As Double
            Dim Fcs As Double
            Fcs = BinaryResources.GetDouble(9)
            If Not fd Then
                Select Case mms
                    Case 7
                        Fcs = BinaryResources.GetDouble(9) + b * Nq / (L0 * Nc)
                        cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 61211), TextDecoder.Decode("", 57346), TextDecoder.Decode("", 59796), TextDecoder.Decode("", 63100), System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58826))
                    Case 2
                        Dim rads As Double
                        rads = a
                        rads *= BinaryResources.GetDouble(242)
                        Fcs = BinaryResources.GetDouble(9) + b / L0 * Math.Sin(rads)
                        cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 61472) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59045), "", TextDecoder.Decode("", 57681), "", System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 57711))
                    Case 1
                        If a < BinaryResources.GetDouble(85) Then
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * b / L0
                            cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 62130), "", TextDecoder.Decode("", 57681), "", System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59134))
                        Else
                            Dim rads As Double
                            rads = BinaryResources.GetDouble(309) + a / BinaryResources.GetDouble(11)
                            rads *= BinaryResources.GetDouble(242)
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * (b / L0) * Math.Pow(Math.Tan(rads), BinaryResources.GetDouble(11))
                            cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 60601) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59239), "", TextDecoder.Decode("", 57681), "", System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 63004))
                        End If
                    Case 3
                        If a = BinaryResources.GetDouble(8) Then
                            Fcs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * b / L0
                            cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 61096), "", TextDecoder.Decode("", 57681), "", System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58794))
                        Else
                            Dim rads As Double
                            rads = a
                            rads *= BinaryResources.GetDouble(242)
                            Dim dr As Double
                            dr = BinaryResources.GetDouble(9) + b * Math.Sin(rads) / L0
                            ' The intermediate ratio dr is printed on its own line before the
                            ' final fraction. It is rounded for display only; the unrounded dr
                            ' feeds the next step.
                            cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 59259), TextDecoder.Decode("", 57346), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 61472) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59045), "", TextDecoder.Decode("", 57681), "", System.Math.Round(dr, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59446))
                            Fcs = (dr * Nq - BinaryResources.GetDouble(9)) / (Nq - BinaryResources.GetDouble(9))
                            ' The second record shows the two-by-two fraction built from dr and
                            ' Nq, with Fcs rounded for display.
                            cp.Add_FractionTwoByTwo(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 58804), TextDecoder.Decode("", 57346), "", TextDecoder.Decode("", 58326), "", "", TextDecoder.Decode("", 57474), TextDecoder.Decode("", 57346), "", TextDecoder.Decode("", 58326), "", "", System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62208))
                        End If
                    Case 0
                        Fcs = BinaryResources.GetDouble(9) + Nq * b / (Nc * L0)
                        cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), "", TextDecoder.Decode("", 59999), TextDecoder.Decode("", 61211), TextDecoder.Decode("", 57346), TextDecoder.Decode("", 59796), TextDecoder.Decode("", 63100), System.Math.Round(Fcs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58138))
                    Case Else
                        cp.Add_SimpleEqual(TextDecoder.Decode("", 60822), TextDecoder.Decode("", 61132), TextDecoder.Decode("", 60646), TextDecoder.Decode("", 62950))
                End Select
            End If
            Return Fcs
        End Function
        ''' <summary>
        ''' Shape factor Fqs without printing. It keeps its base value when cq is True or mms
        ''' matches neither case.
        ''' </summary>
        Public Function FOOT_Fqs(ByVal mms As Integer, ByRef b As Double, ByRef L0 As Double, ByVal cq As Boolean, ByVal fi As Double) As Double
            Dim Fqs As Double
            Dim Fi1 As Double
            Fqs = BinaryResources.GetDouble(9)
            If Not cq Then
                Select Case mms
                    Case 0
                        ' Case 0 scales fi by the ratio of two stored constants before Math.Tan.
                        Fi1 = fi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        Fqs = BinaryResources.GetDouble(9) + b * Math.Tan(Fi1) / L0
                    ' This Case label is read from the stored integer table at run time. Select
                    ' Case tests clauses in order, so if that value is 0, Case 0 above always wins
                    ' and this branch is never reached.
                    Case BinaryResources.GetInt(0)
                        If fi < BinaryResources.GetDouble(85) Then
                            Fqs = BinaryResources.GetDouble(9)
                        Else
                            Fi1 = BinaryResources.GetDouble(309) + fi / BinaryResources.GetDouble(11)
                            Fi1 *= BinaryResources.GetDouble(242)
                            ' Above the threshold, the b/L0 ratio is weighted by a stored
                            ' coefficient and by the squared tangent of the shifted half-angle.
                            Fqs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (b / L0) * Math.Pow(Math.Tan(Fi1), BinaryResources.GetDouble(11))
                        End If
                End Select
            End If
            Return Fqs
        End Function
        ''' <summary>
        ''' Printing variant of FOOT_Fqs with identical branch logic. It also records a note for the
        ''' below-threshold case and for an unmatched mms, but writes nothing when cq is True.
        ''' </summary>
        Public Function FOOT_Fqs(ByVal mms As Integer, ByRef b As Double, ByRef L0 As Double, ByVal cq As Boolean, ByVal fi As Double, ByRef cp As FormulaFormatting.FractionBuilder) As Double
            Dim Fqs As Double
            Dim fi1 As Double
            Fqs = BinaryResources.GetDouble(9)
            If Not cq Then
                Select Case mms
                    Case 0
                        fi1 = fi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                        Fqs = BinaryResources.GetDouble(9) + b * Math.Tan(fi1) / L0
                        cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60966), TextDecoder.Decode("", 57609), TextDecoder.Decode("", 61418), "", TextDecoder.Decode("", 59516), TextDecoder.Decode("", 63067) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59172), "", TextDecoder.Decode("", 62018), "", System.Math.Round(Fqs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59865))
                    Case BinaryResources.GetInt(0)
                        If fi < BinaryResources.GetDouble(85) Then
                            Fqs = BinaryResources.GetDouble(9)
                            cp.Add_SimpleEqual(TextDecoder.Decode("", 60966), TextDecoder.Decode("", 57609), TextDecoder.Decode("", 61418), TextDecoder.Decode("", 61961))
                        Else
                            fi1 = BinaryResources.GetDouble(309) + fi / BinaryResources.GetDouble(11)
                            fi1 *= BinaryResources.GetDouble(242)
                            Fqs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (b / L0) * Math.Pow(Math.Tan(fi1), BinaryResources.GetDouble(11))
                            cp.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60966), TextDecoder.Decode("", 58996), TextDecoder.Decode("", 61418), "", TextDecoder.Decode("", 59516), TextDecoder.Decode("", 59253) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59990), "", TextDecoder.Decode("", 62018), "", System.Math.Round(Fqs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60635))
                        End If
                    Case Else
                        cp.Add_SimpleEqual(TextDecoder.Decode("", 60966), TextDecoder.Decode("", 57609), TextDecoder.Decode("", 61418), TextDecoder.Decode("", 60094))
                End Select
            End If
            Return Fqs
        End Function
        ''' <summary>
        ''' Shape factor Fgs for the scheme in mms. It returns the stored base value when cg is True
        ''' or mms matches none of 7, 1, 0, 2 and 3.
        ''' </summary>
        Public Function FOOT_Fgs(ByVal mms As Integer, ByRef b As Double, ByRef L0 As Double, ByVal cg As Boolean, ByVal fi As Double) As Double
            Dim Fgs As Double
            Dim Fi1 As Double
            Fgs = BinaryResources.GetDouble(9)
            If Not cg Then
                ' This scaled angle is computed for every scheme, but only case 1 needs an angle,
                ' and that branch overwrites Fi1 with its own half-angle.
                Fi1 = fi * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                Select Case mms
                    Case 7
                        Fgs = BinaryResources.GetDouble(9) - b / L0
                    Case 1
                        If fi < BinaryResources.GetDouble(85) Then
                            Fgs = BinaryResources.GetDouble(9)
                        Else
                            Fi1 = BinaryResources.GetDouble(309) + fi / BinaryResources.GetDouble(11)
                            Fi1 *= BinaryResources.GetDouble(242)
                            Fgs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (b / L0) * Math.Pow(Math.Tan(Fi1), BinaryResources.GetDouble(11))
                        End If
                    Case 0, 2
                        ' Cases 0 and 2 reduce the base value by a multiple of b/L0, with Math.Max
                        ' holding the result at or above a stored lower bound. Case 3 applies no
                        ' such floor, so a large b/L0 can drive it below zero.
                        Fgs = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(22) * b / L0, BinaryResources.GetDouble(111))
                    Case 3
                        Fgs = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(5) * b / L0
                End Select
            End If
            Return Fgs
        End Function
    End Class
End Module
