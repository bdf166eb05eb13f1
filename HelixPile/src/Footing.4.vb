Partial Module FootingModule
#Region "1.FOOT2022"

    Partial Public Class Footing
#Region "1.承载力计算"
#Region "1.1.地基承载力特征值计算"
        ''' <summary>
        ''' FOOT_Fgs
        ''' </summary>
        ''' <param name="I">基础类别</param>
        ''' <param name="FY_bk">基础宽度</param>
        ''' <param name="FX_bk">基础长度</param>
        ''' <param name="Is_rock">是否岩层</param>
        ''' <param name="FY_kf">埋深</param>
        ''' <param name="Solution">结果保存</param>
        Public Function FOOT_Fgs(I%, ByRef FY_bk#, ByRef FX_bk#, Is_rock As Boolean, FY_kf#, ByRef Solution As FormulaFormatting.FractionBuilder) As Double
            ' The result starts at the base factor and keeps it for rock (Is_rock True) and for
            ' any category the Select below doesn't compute, so callers always get a number. FY_bk
            ' and FX_bk are passed ByRef but only read. Every ratio below divides by FX_bk, and /
            ' on Doubles doesn't throw, so a zero FX_bk yields an infinite or NaN factor instead
            ' of an error.
            FOOT_Fgs = BinaryResources.GetDouble(9)
            If Is_rock = False Then
                Dim PPH# = FY_kf * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                ' Each branch computes the factor and then writes that same result, rounded for
                ' display only, into Solution. The value returned is never rounded.
                Select Case I
                    Case 7
                        ' This branch subtracts the plain width-to-length ratio FY_bk / FX_bk with
                        ' no coefficient and no floor, unlike the scaled and clamped subtractions
                        ' further down.
                        FOOT_Fgs = BinaryResources.GetDouble(9) - FY_bk / FX_bk
                        Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 63259), TextDecoder.Decode("", 61557), "",
                            TextDecoder.Decode("", 63196), TextDecoder.Decode("", 57752), "", TextDecoder.Decode("", 63319),
                            TextDecoder.Decode("", 58347), CStr(Math.Round(FOOT_Fgs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60360))
                    Case ShapeCircular
                        ' Below the depth threshold the base factor is kept and only a simple
                        ' equality is recorded. The test is a strict <, so a depth exactly at the
                        ' threshold takes the depth-dependent formula.
                        If FY_kf < BinaryResources.GetDouble(85) Then
                            FOOT_Fgs = BinaryResources.GetDouble(9)
                            Solution.Add_SimpleEqual(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 58065), TextDecoder.Decode("", 61557), TextDecoder.Decode("", 59782))
                        Else
                            ' The angle is an offset plus FY_kf divided by a constant, then scaled
                            ' before it reaches Math.Tan, which works in radians. The tangent is
                            ' raised to a power and multiplied by the width-to-length ratio.
                            PPH = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                            PPH *= BinaryResources.GetDouble(242)
                            FOOT_Fgs = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (FY_bk / FX_bk) * Math.Pow(Math.Tan(PPH), BinaryResources.GetDouble(11))
                            Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 58065), TextDecoder.Decode("", 61557), "",
                                TextDecoder.Decode("", 63196), TextDecoder.Decode("", 63210) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 61172), "", TextDecoder.Decode("", 63319),
                                "", CStr(Math.Round(FOOT_Fgs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59636))
                        End If
                    ' Categories ShapeRectangular and 2 share the clamped formula.
                    Case ShapeRectangular, 2
                        ' Math.Max puts a floor under the factor, so however large the scaled
                        ' ratio gets, the result never drops below GetDouble(111).
                        FOOT_Fgs = Math.Max(BinaryResources.GetDouble(9) - BinaryResources.GetDouble(22) * FY_bk / FX_bk, BinaryResources.GetDouble(111))
                        Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 59901), TextDecoder.Decode("", 61557), "",
                            TextDecoder.Decode("", 63145), TextDecoder.Decode("", 61670), "", TextDecoder.Decode("", 63319),
                            "", CStr(Math.Round(FOOT_Fgs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62402))
                    Case 3
                        ' This is the same linear decrease with its own coefficient and no floor,
                        ' so a large ratio can push this factor lower than the clamped branch
                        ' above allows.
                        FOOT_Fgs = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(5) * FY_bk / FX_bk
                        Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 63259), TextDecoder.Decode("", 61557), "",
                            TextDecoder.Decode("", 63145), TextDecoder.Decode("", 61670), "", TextDecoder.Decode("", 63319),
                            TextDecoder.Decode("", 58347), CStr(Math.Round(FOOT_Fgs, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62444))
                    Case Else
                        ' Unrecognised categories keep the base factor, and only a plain equality
                        ' line is written to Solution.
                        Solution.Add_SimpleEqual(TextDecoder.Decode("", 61283), TextDecoder.Decode("", 58065), TextDecoder.Decode("", 61557), TextDecoder.Decode("", 57811))
                End Select
            End If
        End Function

        ''' <summary>
        ''' Computes the exponential factor exp(k·Ratio·tan Phi), with Phi in radians. The result
        ''' comes back boxed as Object, so callers must convert it to Double. A Ratio or Phi of zero
        ''' makes the exponent zero and returns exactly 1.
        ''' </summary>
        Public Function Foot_bq(ByRef Ratio#, ByRef Phi#) As Object
            Return Math.Exp(BinaryResources.GetDouble(192) * Ratio * Math.Tan(Phi))
        End Function

        ''' <summary>
        ''' Has the same form as Foot_bq but a different coefficient. A zero Ratio or Phi also
        ''' returns 1 here.
        ''' </summary>
        Public Function Foot_bg(ByRef Ratio#, ByRef Phi#) As Object
            Return Math.Exp(BinaryResources.GetDouble(2778) * Ratio * Math.Tan(Phi))
        End Function

        ''' <summary>
        ''' Repeats the Foot_bq calculation and also writes the formula and its rounded value to
        ''' Solution. The exponent has to stay identical to the two-argument overload, or the
        ''' reported value and the unrecorded path will disagree.
        ''' </summary>
        Public Function Foot_bq(ByRef Ratio#, ByRef Phi#, ByRef Solution As FormulaFormatting.FractionBuilder) As Object
            Dim Value# = Math.Exp(BinaryResources.GetDouble(192) * Ratio * Math.Tan(Phi))
            ' Parts is sized from a resource count and filled by resource indices rather than in
            ' order. Any slot left unassigned is Nothing, which String.Concat treats as an empty
            ' string, so gaps drop out of the joined text.
            Dim Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
            Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63076)
            Parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextThirteen
            Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57955)
            Parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
            Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 60098)
            ' Only the displayed copy is rounded; Value itself is returned at full precision.
            Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Value, BinaryResources.GetInt(2)))
            Solution.Add_SimpleEqual(TextDecoder.Decode("", 57676), TextDecoder.Decode("", 60924), String.Concat(Parts), TextDecoder.Decode("", 60305))
            Return Value
        End Function

        ''' <summary>
        ''' This is the recording twin of the two-argument Foot_bg. It is built the same way as the
        ''' Foot_bq overload above, with its own text pieces.
        ''' </summary>
        Public Function Foot_bg(ByRef Ratio#, ByRef Phi#, ByRef Solution As FormulaFormatting.FractionBuilder) As Object
            Dim Value# = Math.Exp(BinaryResources.GetDouble(2778) * Ratio * Math.Tan(Phi))
            Dim Parts As String() = New String(BinaryResources.GetInt(17) - 1) {}
            Parts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60199)
            Parts(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextThirteen
            Parts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 57415)
            Parts(BinaryResources.GetInt(2)) = GeometryHelpers.ConfigTextTwo
            Parts(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61443)
            Parts(BinaryResources.GetInt(16)) = CStr(Math.Round(Value, BinaryResources.GetInt(2)))
            Solution.Add_SimpleEqual(TextDecoder.Decode("", 58746), TextDecoder.Decode("", 63447), String.Concat(Parts), TextDecoder.Decode("", 63309))
            Return Value
        End Function
#End Region
#Region "1.2.冲切承载力计算"
        ''' <summary>
        ''' 冲切承载力计算
        ''' </summary>
        Public Function FOOT_Fcd(I%, ByRef FY_bk#, ByRef FX_bk#, Is_rock As Boolean, FY_kf#, ByRef C52#, ByRef FX_Zg#) As Double
            ' The base factor is what rock, unmatched categories and any path that skips
            ' assignment return.
            FOOT_Fcd = BinaryResources.GetDouble(9)
            If Is_rock = False Then
                Select Case I
                    ' ShapeRectangular, 2 and 3 share one formula here, while FOOT_Fgs gives
                    ' category 3 its own.
                    Case ShapeRectangular, 2, 3
                        ' The ratio here is FX_bk / FY_bk, the inverse of the one FOOT_Fgs uses.
                        ' Up to the threshold the factor grows linearly with it. Above the
                        ' threshold Math.Atan takes over, so growth flattens and can't exceed base
                        ' + coefficient·π/2. For a ratio of 2, Atan gives about 1.107 instead of
                        ' 2.
                        If FX_bk / FY_bk <= BinaryResources.GetDouble(9) Then
                            FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * FX_bk / FY_bk
                        Else
                            FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * Math.Atan(FX_bk / FY_bk)
                        End If
                    Case ShapeCircular
                        ' Select Case on a Double with Case Is < compares FY_kf to the depth
                        ' threshold; a value equal to the threshold falls to Case Else.
                        Select Case FY_kf
                            Case Is < BinaryResources.GetDouble(85)
                                FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * FX_bk / FY_bk
                            Case Else
                                ' The deep case uses the same offset-plus-depth angle as FOOT_Fgs,
                                ' but here tan of the angle multiplies the ratio directly instead
                                ' of being raised to a power.
                                Dim Alpha# = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                                Alpha *= BinaryResources.GetDouble(242)
                                FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * (FX_bk / FY_bk) * Math.Tan(Alpha)
                        End Select
                        ' Leaves at once with the value just computed; the rectangular branch
                        ' reaches End Function by falling through with the same effect.
                        Exit Function
                End Select
            End If
        End Function
        ''' <summary>
        ''' This recording overload has the same branches and formulas as the method above, each
        ''' followed by a Solution entry with the rounded value, so both must change together. It
        ''' adds a Case Else that records the base value for unknown categories. For rock nothing is
        ''' written to Solution at all.
        ''' </summary>
        Public Function FOOT_Fcd(I%, ByRef FY_bk#, ByRef FX_bk#, Is_rock As Boolean, FY_kf#, ByRef C52#, ByRef FX_Zg#, ByRef Solution As FormulaFormatting.FractionBuilder) As Double
            FOOT_Fcd = BinaryResources.GetDouble(9)
            If Is_rock = False Then
                Dim NE#
                Select Case I
                    Case ShapeRectangular, 2, 3
                        If FX_bk / FY_bk <= BinaryResources.GetDouble(9) Then
                            FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * FX_bk / FY_bk
                            Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62260), TextDecoder.Decode("", 61953), TextDecoder.Decode("", 59736), "",
                                TextDecoder.Decode("", 63219), TextDecoder.Decode("", 59209), TextDecoder.Decode("", 61178), TextDecoder.Decode("", 58872),
                                "", CStr(Math.Round(FOOT_Fcd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62388))
                        Else
                            FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * Math.Atan(FX_bk / FY_bk)
                            Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62260), TextDecoder.Decode("", 61953), TextDecoder.Decode("", 59736), "",
                                TextDecoder.Decode("", 57602), TextDecoder.Decode("", 62198), TextDecoder.Decode("", 61178), TextDecoder.Decode("", 58872),
                                "", CStr(Math.Round(FOOT_Fcd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58524))
                        End If
                    Case ShapeCircular
                        Select Case FY_kf
                            Case Is < BinaryResources.GetDouble(85)
                                FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * FX_bk / FY_bk
                                Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62260), TextDecoder.Decode("", 61953), TextDecoder.Decode("", 59736), "",
                                    TextDecoder.Decode("", 63219), TextDecoder.Decode("", 58674), TextDecoder.Decode("", 61178), TextDecoder.Decode("", 58872),
                                    "", CStr(Math.Round(FOOT_Fcd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58951))
                            Case Else
                                NE = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                                NE *= BinaryResources.GetDouble(242)
                                FOOT_Fcd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * (FX_bk / FY_bk) * Math.Tan(NE)
                                Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62260), TextDecoder.Decode("", 62302), TextDecoder.Decode("", 59736), "",
                                    TextDecoder.Decode("", 63219), TextDecoder.Decode("", 60713) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59525), "", TextDecoder.Decode("", 58872),
                                    "", CStr(Math.Round(FOOT_Fcd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60625))
                        End Select
                        Exit Function
                    Case Else
                        Solution.Add_SimpleEqual(TextDecoder.Decode("", 62260), TextDecoder.Decode("", 61953), TextDecoder.Decode("", 59736), TextDecoder.Decode("", 63723))
                End Select
            End If
        End Function
        ''' <summary>
        ''' There is no rock flag, so this shape factor is computed for rock foundations as well.
        ''' Categories outside the two Case lists return the base value.
        ''' </summary>
        Public Function FOOT_Fqd(I%, ByRef FY_bk#, ByRef FX_bk#, FY_kf#) As Double
            FOOT_Fqd = BinaryResources.GetDouble(9)
            Dim NE#
            Select Case I
                Case ShapeRectangular, 2, 3
                    Dim Alpha#
                    ' Uses the same ratio split as FOOT_Fcd: linear FX_bk / FY_bk up to the
                    ' threshold, Atan of it beyond. The trigonometric terms multiply whichever of
                    ' the two is chosen.
                    If FX_bk / FY_bk <= BinaryResources.GetDouble(9) Then
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * (FX_bk / FY_bk) * Math.Tan(Alpha) * Math.Pow(BinaryResources.GetDouble(9) - Math.Sin(Alpha), BinaryResources.GetDouble(11))
                    Else
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Math.Atan(FX_bk / FY_bk) * Math.Tan(Alpha) * Math.Pow(BinaryResources.GetDouble(9) - Math.Sin(Alpha), BinaryResources.GetDouble(11))
                    End If
                Case ShapeCircular
                    ' In the circular category the shallow case uses FOOT_Fcd's linear formula.
                    ' The deep case uses coefficient GetDouble(16), matching FOOT_Fgs rather than
                    ' FOOT_Fcd's deep case.
                    If FY_kf < BinaryResources.GetDouble(85) Then
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * FX_bk / FY_bk
                    Else
                        NE = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                        NE *= BinaryResources.GetDouble(242)
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (FX_bk / FY_bk) * Math.Tan(NE)
                    End If
            End Select
        End Function
        ''' <summary>
        ''' This is the recording twin of FOOT_Fqd. Rectangular cases write a four-term sum to
        ''' Solution, circular cases a fraction, and unknown categories a plain equality with the
        ''' base value.
        ''' </summary>
        Public Function FOOT_Fqd(I%, ByRef FY_bk#, ByRef FX_bk#, FY_kf#, ByRef Solution As FormulaFormatting.FractionBuilder) As Double
            FOOT_Fqd = BinaryResources.GetDouble(9)
            Dim NE#
            Select Case I
                Case ShapeRectangular, 2, 3
                    Dim Alpha#
                    If FX_bk / FY_bk <= BinaryResources.GetDouble(9) Then
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * (FX_bk / FY_bk) * Math.Tan(Alpha) * Math.Pow(BinaryResources.GetDouble(9) - Math.Sin(Alpha), BinaryResources.GetDouble(11))
                        Solution.Add_FourParameterAdd(TextDecoder.Decode("", 60540), TextDecoder.Decode("", 63003), TextDecoder.Decode("", 62253), "", "",
                            TextDecoder.Decode("", 61749), TextDecoder.Decode("", 57600), "", "", "",
                            TextDecoder.Decode("", 60822) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60320), "", "", "",
                            TextDecoder.Decode("", 63146) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60320), "",
                            TextDecoder.Decode("", 57544), CStr(Math.Round(FOOT_Fqd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62401))
                    Else
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Math.Atan(FX_bk / FY_bk) * Math.Tan(Alpha) * Math.Pow(BinaryResources.GetDouble(9) - Math.Sin(Alpha), BinaryResources.GetDouble(11))
                        Solution.Add_FourParameterAdd(TextDecoder.Decode("", 60540), TextDecoder.Decode("", 63003), TextDecoder.Decode("", 62253), "", "",
                            TextDecoder.Decode("", 61749), TextDecoder.Decode("", 59625), "", "", "",
                            TextDecoder.Decode("", 60822) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60320), "", "", "",
                            TextDecoder.Decode("", 63146) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60320), "",
                            TextDecoder.Decode("", 57544), CStr(Math.Round(FOOT_Fqd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58424))
                    End If
                Case ShapeCircular
                    If FY_kf < BinaryResources.GetDouble(85) Then
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(82) * FX_bk / FY_bk
                        Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60540), TextDecoder.Decode("", 63003), TextDecoder.Decode("", 62253), "",
                            TextDecoder.Decode("", 61749), TextDecoder.Decode("", 59076), TextDecoder.Decode("", 58184), TextDecoder.Decode("", 58437),
                            "", CStr(Math.Round(FOOT_Fqd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62119))
                    Else
                        NE = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                        NE *= BinaryResources.GetDouble(242)
                        FOOT_Fqd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (FX_bk / FY_bk) * Math.Tan(NE)
                        Solution.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60540), TextDecoder.Decode("", 60753), TextDecoder.Decode("", 62253), "",
                            TextDecoder.Decode("", 61749), TextDecoder.Decode("", 60762) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60320), "", TextDecoder.Decode("", 58437),
                            "", CStr(Math.Round(FOOT_Fqd, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60998))
                    End If
                Case Else
                    Solution.Add_SimpleEqual(TextDecoder.Decode("", 60540), TextDecoder.Decode("", 63003), TextDecoder.Decode("", 62253), TextDecoder.Decode("", 58224))
            End Select
        End Function
        ''' <summary>
        ''' Only the rectangular category and the category equal to GetInt(0) are handled; every
        ''' other category returns the base value. VB allows a non-constant Case expression, which
        ''' is evaluated at run time, and the first matching Case wins.
        ''' </summary>
        Public Function FOOT_Fgd(I%, ByRef FY_bk#, ByRef FX_bk#, FY_kf#) As Double
            FOOT_Fgd = BinaryResources.GetDouble(9)
            Dim NE# = FY_kf * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Select Case I
                Case ShapeRectangular
                    FOOT_Fgd = BinaryResources.GetDouble(9)
                Case BinaryResources.GetInt(0)
                    ' Below the depth threshold it returns the base factor at once. Otherwise it
                    ' reuses the offset-plus-depth angle and the GetDouble(16) coefficient of
                    ' FOOT_Fgs's deep circular case, without the power.
                    If FY_kf < BinaryResources.GetDouble(85) Then
                        FOOT_Fgd = BinaryResources.GetDouble(9)
                        Exit Function
                    Else
                        NE = BinaryResources.GetDouble(309) + FY_kf / BinaryResources.GetDouble(11)
                        NE *= BinaryResources.GetDouble(242)
                        FOOT_Fgd = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(16) * (FX_bk / FY_bk) * Math.Tan(NE)
                    End If
            End Select
        End Function

#End Region

#End Region

    End Class


#End Region
End Module
