' Computes a pressure value at a point set by depth and horizontal distance from a line load with
' a vertical and a horizontal component. While it calculates, it appends each intermediate step to
' a FractionBuilder. SH_LineLoad first chooses one of four calculation sections, either from an
' explicit methodIndex offset or from the isSurfaceLoad and useWallHeightMethod flags. It computes
' the vertical-load part in that section, then adds a horizontal-load part by one of two
' expressions chosen by isSurfaceLoad. Constants, array sizes, slot indices and rounding digits
' come from BinaryResources, and display labels come from TextDecoder.
Partial Friend Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Returns the vertical contribution from the chosen section plus the horizontal
        ''' contribution added after the Select. Only formula output is produced along the way; the
        ''' returned Double is never rounded, and each displayed figure is a separately rounded
        ''' copy. Because wallHeight is ByVal, the replacement made for a non-positive height in
        ''' section 1 stays local to this call.
        ''' </summary>
        Public Shared Function SH_LineLoad(ByVal horizontalLoad As Double, ByVal verticalLoad As Double, ByVal poissonFactor As Double, ByVal depth As Double, ByVal distance As Double, ByVal isSurfaceLoad As Boolean, ByRef loadDepth As Double, ByVal wallHeight As Double, ByRef useWallHeightMethod As Boolean, ByRef methodIndex As Integer, ByRef formula As FormulaFormatting.FractionBuilder, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim pressure As Double, ratio As Double, radius1 As Double, radius2 As Double, depthSum As Double
            Dim distanceTerm As Double, termA As Double, termB As Double, ratioN As Double
            Dim numA() As String, numB() As String, numC() As String, numD() As String
            Dim denA() As String, denB() As String, denC() As String, denD() As String
            Dim termA2 As Double, termA3 As Double, termB1 As Double, termB2 As Double, termB3 As Double

            ' A section of -1 means no section has been picked yet. An explicit methodIndex only
            ' counts when it exceeds GetInt(1) and its offset from GetInt(0) lands on 0, 1 or 2.
            ' Any other offset leaves -1, and the flag-based fallback below then decides.
            Dim section As Integer = -1
            If methodIndex > BinaryResources.GetInt(1) Then
                Select Case methodIndex - BinaryResources.GetInt(0)
                    Case 0
                        section = 0
                    Case 1
                        section = 1
                    Case 2
                        section = 2
                End Select
            End If
            ' Fallback choice: a load that is not on the surface always goes to section 3 (Case
            ' Else). A surface load goes to section 1 when useWallHeightMethod is set and to
            ' section 0 otherwise. For example, isSurfaceLoad False with methodIndex not above
            ' GetInt(1) gives section 3, whatever useWallHeightMethod says.
            If section < 0 Then
                If Not isSurfaceLoad Then
                    section = 3
                ElseIf useWallHeightMethod Then
                    section = 1
                Else
                    section = 0
                End If
            End If

            Select Case section
                Case 0
                    ' distanceTerm is the sum of powers of distance and depth, itself raised to
                    ' the GetDouble(11) power. It is rebuilt with the same expression after the
                    ' Select for the surface horizontal part, so the two must be changed together.
                    distanceTerm = (distance ^ BinaryResources.GetDouble(11) + depth ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                    ' The vertical part in this section scales linearly with verticalLoad and
                    ' depth. Division by GetDouble(10) times distanceTerm means distance and depth
                    ' both zero gives a zero denominator in Double arithmetic.
                    pressure = BinaryResources.GetDouble(11) * verticalLoad * distance ^ BinaryResources.GetDouble(11) * depth / (BinaryResources.GetDouble(10) * distanceTerm)
                    formula.Add_SimpleText(TextDecoder.Decode("", 62305))
                    ' Writes the distanceTerm step, rounded to GetInt(2) digits for display only;
                    ' pressure on the previous line already used the unrounded value.
                    formula.Add_ThreeParameterMerge(GeometryHelpers.ConfigTextEleven & TextDecoder.Decode("", 60541), "", TextDecoder.Decode("", 62579) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 59785), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61877), TextDecoder.Decode("", 58514), "", TextDecoder.Decode("", 61035), "", TextDecoder.Decode("", 58514), "", CStr(Math.Round(distanceTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60326))
                    ' The numerator arrays are sized by GetInt(2) and the denominator arrays by
                    ' GetInt(3). Every slot written below uses a GetInt index that must stay
                    ' inside these bounds, or the assignment throws IndexOutOfRangeException. numD
                    ' and denD are sized but never filled in this section.
                    ReDim numA(BinaryResources.GetInt(2) - 1)
                    ReDim numB(BinaryResources.GetInt(2) - 1)
                    ReDim numC(BinaryResources.GetInt(2) - 1)
                    ReDim numD(BinaryResources.GetInt(2) - 1)
                    ReDim denA(BinaryResources.GetInt(3) - 1)
                    ReDim denB(BinaryResources.GetInt(3) - 1)
                    ReDim denC(BinaryResources.GetInt(3) - 1)
                    ReDim denD(BinaryResources.GetInt(3) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58089)
                    numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61877)
                    numA(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextEleven
                    numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63573)
                    numC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58514)
                    numA(BinaryResources.GetInt(3)) = GeometryHelpers.ConfigTextEleven
                    numB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61877)
                    numC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                    denA(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel
                    denA(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextEleven
                    denB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60405)
                    denC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63591)
                    ' Add_FractionGeneric receives the four numerator and four denominator arrays
                    ' in a fixed order (D, A, B, C), followed by the rounded result and
                    ' info.Grade. Every section that draws a fraction follows this same argument
                    ' order.
                    formula.Add_FractionGeneric(TextDecoder.Decode("", 60726), TextDecoder.Decode("", 58464), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(pressure, BinaryResources.GetInt(2))), info.Grade)

                ' Section 1 normalises distance and depth by wallHeight. It then picks a
                ' closed-form expression or delegates to SH_LineLoad_ChinaDB33_T1008_2014,
                ' depending on the normalised distance.
                Case 1
                    ' A wallHeight at or below GetDouble(8) is replaced by GetDouble(9) before it
                    ' is used as a divisor in the next steps, so neither ratio nor ratioN divides
                    ' by a zero or negative height.
                    If wallHeight <= BinaryResources.GetDouble(8) Then
                        wallHeight = BinaryResources.GetDouble(9)
                    End If
                    formula.Add_SimpleText(TextDecoder.Decode("", 58031))
                    ' ratio uses the absolute value of distance / wallHeight, so loads on either
                    ' side give the same ratio. Math.Max keeps it no lower than GetDouble(8). The
                    ' displayed inputs to the step are also absolute and rounded.
                    ratio = Math.Max(Math.Abs(distance / wallHeight), BinaryResources.GetDouble(8))
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63069), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), "", TextDecoder.Decode("", 59724), TextDecoder.Decode("", 62472), "", CStr(Math.Round(ratio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63646), Math.Abs(Math.Round(distance, BinaryResources.GetInt(2))), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Abs(Math.Round(wallHeight, BinaryResources.GetInt(2))))
                    ' ratioN is not passed through Math.Abs, unlike ratio. A negative depth is
                    ' therefore lifted to the GetDouble(8) floor by Math.Max rather than mirrored.
                    ratioN = Math.Max(depth / wallHeight, BinaryResources.GetDouble(8))
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59539), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61877), "", TextDecoder.Decode("", 59724), TextDecoder.Decode("", 62472), "", CStr(Math.Round(ratioN, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63646), Math.Abs(Math.Round(depth, BinaryResources.GetInt(2))), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Abs(Math.Round(wallHeight, BinaryResources.GetInt(2))))
                    ' The threshold GetDouble(22) splits section 1. A ratio at or below it uses
                    ' the closed form in terms of ratioN alone, and a larger ratio uses the
                    ' delegated calculation. ratio equal to the threshold takes the closed-form
                    ' branch.
                    If ratio <= BinaryResources.GetDouble(22) Then
                        formula.Add_SimpleText(TextDecoder.Decode("", 62656))
                        ' In this branch pressure depends on distance only through the branch
                        ' choice. The expression itself uses verticalLoad, wallHeight and ratioN,
                        ' with ratioN raised to GetDouble(11) inside a term raised to
                        ' GetDouble(43).
                        pressure = BinaryResources.GetDouble(82) * verticalLoad / wallHeight * ratioN / (BinaryResources.GetDouble(460) + ratioN ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(43)
                        ReDim numA(BinaryResources.GetInt(3) - 1)
                        ReDim numB(BinaryResources.GetInt(3) - 1)
                        ReDim numC(BinaryResources.GetInt(3) - 1)
                        ReDim numD(BinaryResources.GetInt(3) - 1)
                        ReDim denA(BinaryResources.GetInt(15) - 1)
                        ReDim denB(BinaryResources.GetInt(15) - 1)
                        ReDim denC(BinaryResources.GetInt(15) - 1)
                        ReDim denD(BinaryResources.GetInt(15) - 1)
                        numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58089)
                        numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61877)
                        numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61503)
                        denA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59724)
                        denB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62472)
                        denA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61163)
                        denA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61503)
                        denC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                        denA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61035)
                        denC(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62691)
                        formula.Add_FractionGeneric(TextDecoder.Decode("", 60726), TextDecoder.Decode("", 58464), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(pressure, BinaryResources.GetInt(2))), info.Grade)
                    Else
                        ' Passes the already adjusted wallHeight, so the delegated calculation
                        ' never sees a height at or below GetDouble(8). horizontalLoad is not
                        ' passed; the horizontal part is added after the Select as in every other
                        ' section.
                        pressure = SH_LineLoad_ChinaDB33_T1008_2014(verticalLoad, poissonFactor, depth, distance, isSurfaceLoad, loadDepth, wallHeight, BinaryResources.GetDouble(11))
                        formula.Add_SimpleText(TextDecoder.Decode("", 61536))
                        ReDim numA(BinaryResources.GetInt(2) - 1)
                        ReDim numB(BinaryResources.GetInt(2) - 1)
                        ReDim numC(BinaryResources.GetInt(2) - 1)
                        ReDim numD(BinaryResources.GetInt(2) - 1)
                        ReDim denA(BinaryResources.GetInt(15) - 1)
                        ReDim denB(BinaryResources.GetInt(15) - 1)
                        ReDim denC(BinaryResources.GetInt(15) - 1)
                        ReDim denD(BinaryResources.GetInt(15) - 1)
                        numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60538)
                        numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61877)
                        numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61503)
                        numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61029)
                        numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61503)
                        numB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62832)
                        numC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58514)
                        denA(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62093)
                        denB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62472)
                        denA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62634)
                        denB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61029)
                        denC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58514)
                        denA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62278)
                        denB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62832)
                        denC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                        denA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61035)
                        denC(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58514)
                        formula.Add_FractionGeneric(TextDecoder.Decode("", 60726), TextDecoder.Decode("", 58464), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(pressure, BinaryResources.GetInt(2))), info.Grade)
                    End If

                Case 2
                    ReDim numA(BinaryResources.GetInt(2) - 1)
                    ReDim numB(BinaryResources.GetInt(2) - 1)
                    ReDim numC(BinaryResources.GetInt(2) - 1)
                    ReDim numD(BinaryResources.GetInt(2) - 1)
                    ReDim denA(BinaryResources.GetInt(15) - 1)
                    ReDim denB(BinaryResources.GetInt(15) - 1)
                    ReDim denC(BinaryResources.GetInt(15) - 1)
                    ReDim denD(BinaryResources.GetInt(15) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61090)
                    numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61877)
                    numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61503)
                    numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61493)
                    numC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                    denA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59724)
                    denB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62472)
                    denA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60614)
                    denC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58514)
                    denA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62278)
                    denC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                    denA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61035)
                    denC(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58514)

                ' Section 3 builds the vertical part from two radii measured from a point at depth
                ' and a mirror point offset by loadDepth, plus a Poisson-based ratio. It writes
                ' every partial term to the formula before combining them.
                Case Else
                    formula.Add_SimpleText(TextDecoder.Decode("", 63212))
                    ' ratio is derived from poissonFactor alone. A poissonFactor of zero makes it
                    ' infinite or NaN in Double arithmetic, and that value then flows into both
                    ' the termA and termB scale factors.
                    ratio = (BinaryResources.GetDouble(9) - poissonFactor) / poissonFactor
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63069), "", TextDecoder.Decode("", 61183), "", "", TextDecoder.Decode("", 62864), "", "", CStr(Math.Round(ratio, BinaryResources.GetInt(15))), "", BinaryResources.GetDouble(9) - poissonFactor, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), poissonFactor)
                    ' radius1 and radius2 are kept in locals because the non-surface horizontal
                    ' part after the Select reuses them. That part tests radius2 against
                    ' GetDouble(8) to tell whether this section has already computed them.
                    radius1 = Math.Sqrt(distance ^ BinaryResources.GetDouble(11) + depth ^ BinaryResources.GetDouble(11))
                    formula.Add_ThreeParameterMerge(TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58029), TextDecoder.Decode("", 62579) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 59785), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61877), TextDecoder.Decode("", 58514), "", TextDecoder.Decode("", 61035), "", TextDecoder.Decode("", 60725), "", CStr(Math.Round(radius1, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63646))
                    formula.Add_SimpleEqual(TextDecoder.Decode("", 58252), "", CStr(Math.Round(loadDepth, BinaryResources.GetInt(2))), info.Panel)
                    ' depthSum is depth plus loadDepth, so depthSum - loadDepth recovers depth and
                    ' loadDepth + depthSum is depth plus twice loadDepth. For example, depth 3
                    ' with loadDepth 1 gives depthSum 4, depthSum - loadDepth 3 and loadDepth +
                    ' depthSum 5.
                    depthSum = depth + loadDepth
                    formula.Add_TwoParameterAdd(TextDecoder.Decode("", 61877), "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 61877), TextDecoder.Decode("", 58252), "", CStr(Math.Round(depthSum, BinaryResources.GetInt(2))), info.Panel)
                    radius2 = Math.Sqrt(distance ^ BinaryResources.GetDouble(11) + (loadDepth + depthSum) ^ BinaryResources.GetDouble(11))
                    formula.Add_ThreeParameterMerge(TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 62579) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 59785), "", TextDecoder.Decode("", 63078), "", TextDecoder.Decode("", 58514), "", TextDecoder.Decode("", 61035), "", TextDecoder.Decode("", 60725), "", CStr(Math.Round(radius2, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63646))
                    ' termA is computed here in one expression, with three added parts. The first
                    ' uses radius1, the second and third use radius2. The first part is repeated
                    ' inline in the next call, and the other two are recomputed as termA2 and
                    ' termA3 only for display. Any change to one copy must be mirrored in the
                    ' others, or the shown steps will disagree with the result.
                    termA = (depthSum - loadDepth) * distance ^ BinaryResources.GetDouble(11) / radius1 ^ BinaryResources.GetDouble(15) + ((depthSum + loadDepth) * (distance ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11) * loadDepth ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(11) * loadDepth * distance ^ BinaryResources.GetDouble(11)) / radius2 ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(93) * loadDepth * depthSum * (loadDepth + depthSum) * distance ^ BinaryResources.GetDouble(11) / radius2 ^ BinaryResources.GetDouble(92)
                    ' The first part of termA is shown with GetInt(15) digits, while the final
                    ' pressure is shown with GetInt(2) digits.
                    formula.Add_FractionTwoByOne(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 62003), TextDecoder.Decode("", 62196), "", "", GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58029), TextDecoder.Decode("", 63591), CStr(Math.Round((depthSum - loadDepth) * distance ^ BinaryResources.GetDouble(11) / radius1 ^ BinaryResources.GetDouble(15), BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    ' For the partial-term fractions, numerator arrays use GetInt(16) slots and
                    ' denominator arrays use GetInt(0) slots, the reverse of the shapes used for
                    ' the final pressure fraction.
                    ReDim numA(BinaryResources.GetInt(16) - 1)
                    ReDim numB(BinaryResources.GetInt(16) - 1)
                    ReDim numC(BinaryResources.GetInt(16) - 1)
                    ReDim numD(BinaryResources.GetInt(16) - 1)
                    ReDim denA(BinaryResources.GetInt(0) - 1)
                    ReDim denB(BinaryResources.GetInt(0) - 1)
                    ReDim denC(BinaryResources.GetInt(0) - 1)
                    ReDim denD(BinaryResources.GetInt(0) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62617)
                    numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62579) & GeometryHelpers.ConfigTextEleven
                    numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63573)
                    numC(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58514)
                    numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 61882)
                    numC(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                    numA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59837) & GeometryHelpers.ConfigTextEleven
                    numB(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63573)
                    numC(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58514)
                    numA(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61035)
                    denA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60405)
                    denB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58514)
                    denC(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63591)
                    ' termA2 repeats the middle part of termA for display only. Its value is never
                    ' added back into termA, which already contains it.
                    termA2 = ((depthSum + loadDepth) * (distance ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(11) * loadDepth ^ BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(11) * loadDepth * distance ^ BinaryResources.GetDouble(11)) / radius2 ^ BinaryResources.GetDouble(15)
                    formula.Add_FractionGeneric(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 63606), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(termA2, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    termA3 = BinaryResources.GetDouble(93) * loadDepth * depthSum * (loadDepth + depthSum) * distance ^ BinaryResources.GetDouble(11) / radius2 ^ BinaryResources.GetDouble(92)
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 58701), TextDecoder.Decode("", 61152) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 63591), CStr(Math.Round(termA3, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    ' The unscaled sum in termA is multiplied by (ratio + GetDouble(9)) /
                    ' (GetDouble(11) * ratio). Only this scaled value feeds pressure; the earlier
                    ' partial displays show unscaled parts.
                    termA = termA * (ratio + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * ratio)
                    ReDim numA(BinaryResources.GetInt(16) - 1)
                    ReDim numB(BinaryResources.GetInt(16) - 1)
                    ReDim numC(BinaryResources.GetInt(16) - 1)
                    ReDim numD(BinaryResources.GetInt(16) - 1)
                    ReDim denA(BinaryResources.GetInt(0) - 1)
                    ReDim denB(BinaryResources.GetInt(0) - 1)
                    ReDim denC(BinaryResources.GetInt(0) - 1)
                    ReDim denD(BinaryResources.GetInt(0) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59823)
                    numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62003)
                    numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62961)
                    numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 63606)
                    numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62961)
                    numB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58701)
                    numA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61035)
                    numA(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62486)
                    denA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58438)
                    formula.Add_FractionGeneric(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 58029), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(termA, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    ' termB is computed whole, including its scale factor (ratio - GetDouble(9)) /
                    ' (GetDouble(15) * ratio). termB1, termB2 and termB3 below repeat its three
                    ' bracketed parts for display only, so a change to termB must be mirrored in
                    ' them.
                    termB = (-(depthSum - loadDepth) / radius1 ^ BinaryResources.GetDouble(11) + (depthSum + BinaryResources.GetDouble(43) * loadDepth) / radius2 ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15) * depthSum * distance ^ BinaryResources.GetDouble(11) / radius2 ^ BinaryResources.GetDouble(15)) * (ratio - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * ratio)
                    ' termB1 carries the leading minus sign of the first bracketed part of termB,
                    ' so the displayed part and the part inside termB have the same sign.
                    termB1 = -(depthSum - loadDepth) / radius1 ^ BinaryResources.GetDouble(11)
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 61791), TextDecoder.Decode("", 58422), TextDecoder.Decode("", 60405), "", TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58029), TextDecoder.Decode("", 58514), CStr(Math.Round(termB1, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    termB2 = (depthSum + BinaryResources.GetDouble(43) * loadDepth) / radius2 ^ BinaryResources.GetDouble(11)
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 58431), TextDecoder.Decode("", 62580), TextDecoder.Decode("", 60405), "", TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 58514), CStr(Math.Round(termB2, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    termB3 = BinaryResources.GetDouble(15) * depthSum * distance ^ BinaryResources.GetDouble(11) / radius2 ^ BinaryResources.GetDouble(15)
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 58180), TextDecoder.Decode("", 60485) & GeometryHelpers.ConfigTextEleven, TextDecoder.Decode("", 63573), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 60405), TextDecoder.Decode("", 58514), TextDecoder.Decode("", 63591), CStr(Math.Round(termB3, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    ReDim numA(BinaryResources.GetInt(16) - 1)
                    ReDim numB(BinaryResources.GetInt(16) - 1)
                    ReDim numC(BinaryResources.GetInt(16) - 1)
                    ReDim numD(BinaryResources.GetInt(16) - 1)
                    ReDim denA(BinaryResources.GetInt(0) - 1)
                    ReDim denB(BinaryResources.GetInt(0) - 1)
                    ReDim denC(BinaryResources.GetInt(0) - 1)
                    ReDim denD(BinaryResources.GetInt(0) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59823)
                    numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61791)
                    numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62961)
                    numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58431)
                    numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62961)
                    numB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58180)
                    numA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61470)
                    denA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61197)
                    formula.Add_FractionGeneric(TextDecoder.Decode("", 61769), TextDecoder.Decode("", 58514), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(termB, BinaryResources.GetInt(15))), TextDecoder.Decode("", 63646))
                    ' The vertical part of section 3 is verticalLoad / GetDouble(10) times the sum
                    ' of the two scaled terms, so each of termA and termB already includes its own
                    ' Poisson-based factor.
                    pressure = verticalLoad / BinaryResources.GetDouble(10) * (termA + termB)
                    ' The arrays are sized twice here; only the second sizing, on the next lines,
                    ' is in effect when the final fraction is built.
                    ReDim numA(BinaryResources.GetInt(0) - 1)
                    ReDim numB(BinaryResources.GetInt(0) - 1)
                    ReDim numC(BinaryResources.GetInt(0) - 1)
                    ReDim numD(BinaryResources.GetInt(0) - 1)
                    ReDim denA(BinaryResources.GetInt(15) - 1)
                    ReDim denB(BinaryResources.GetInt(15) - 1)
                    ReDim denC(BinaryResources.GetInt(15) - 1)
                    ReDim denD(BinaryResources.GetInt(15) - 1)
                    ReDim numA(BinaryResources.GetInt(15) - 1)
                    ReDim numB(BinaryResources.GetInt(15) - 1)
                    ReDim numC(BinaryResources.GetInt(15) - 1)
                    ReDim numD(BinaryResources.GetInt(15) - 1)
                    ReDim denA(BinaryResources.GetInt(0) - 1)
                    ReDim denB(BinaryResources.GetInt(0) - 1)
                    ReDim denC(BinaryResources.GetInt(0) - 1)
                    ReDim denD(BinaryResources.GetInt(0) - 1)
                    numA(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60582)
                    numB(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61877)
                    denA(BinaryResources.GetInt(1)) = GeometryHelpers.SecondaryLabel
                    numA(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59823)
                    numB(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 58029)
                    numA(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62961)
                    numB(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 58514)
                    numA(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61035)
                    ' Draws the final vertical-pressure fraction with a label that joins a decoded
                    ' prefix and ConfigTextFour. Like the other sections, it ends with info.Grade
                    ' rather than the unit label used by the partial terms.
                    formula.Add_FractionGeneric(TextDecoder.Decode("", 61740) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58464), numD, numA, numB, numC, denD, denA, denB, denC, CStr(Math.Round(pressure, BinaryResources.GetInt(2))), info.Grade)
            End Select

            ' The horizontal part is added to whatever the chosen section left in pressure. No
            ' formula step is written for it, so the returned value can differ from the last
            ' pressure figure shown.
            If isSurfaceLoad Then
                distanceTerm = (distance ^ BinaryResources.GetDouble(11) + depth ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                ' The surface horizontal part rebuilds distanceTerm with the section 0 expression,
                ' because section 1 never sets distanceTerm. It scales with horizontalLoad and
                ' distance raised to GetDouble(43).
                pressure += BinaryResources.GetDouble(11) * horizontalLoad * distance ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(10) * distanceTerm)
            Else
                ' radius2 still equals GetDouble(8) when section 3 did not run or computed
                ' nothing. The geometry and ratio are then rebuilt with the same expressions
                ' section 3 uses. This also replaces a ratio that section 1 may have left as a
                ' normalised distance.
                If radius2 = BinaryResources.GetDouble(8) Then
                    ratio = (BinaryResources.GetDouble(9) - poissonFactor) / poissonFactor
                    radius1 = Math.Sqrt(distance ^ BinaryResources.GetDouble(11) + depth ^ BinaryResources.GetDouble(11))
                    depthSum = depth + loadDepth
                    radius2 = Math.Sqrt(distance ^ BinaryResources.GetDouble(11) + (loadDepth + depthSum) ^ BinaryResources.GetDouble(11))
                End If
                ' The horizontal part is added only when radius2 is above GetDouble(8). Geometry
                ' where radius2 ends up at or below that value adds nothing, which also avoids
                ' dividing by powers of radius2.
                If radius2 > BinaryResources.GetDouble(8) Then
                    ' This termA reuses the variable from section 3 but follows a different
                    ' expression, built from radius1, radius2, loadDepth and depthSum. The
                    ' vertical value it held has already gone into pressure.
                    termA = distance ^ BinaryResources.GetDouble(11) / radius1 ^ BinaryResources.GetDouble(15) + (distance ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(93) * loadDepth * depthSum + BinaryResources.GetDouble(92) * loadDepth ^ BinaryResources.GetDouble(11)) / radius2 ^ BinaryResources.GetDouble(15) + BinaryResources.GetDouble(93) * loadDepth * depthSum * (loadDepth + depthSum) ^ BinaryResources.GetDouble(11) / radius2 ^ BinaryResources.GetDouble(92)
                    termA = termA * (ratio + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * ratio)
                    ' termB for the horizontal part is scaled by the same (ratio - GetDouble(9)) /
                    ' (GetDouble(15) * ratio) factor as in section 3, so a zero poissonFactor
                    ' affects it in the same way.
                    termB = (BinaryResources.GetDouble(9) / radius1 ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(43) / radius2 ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) * depthSum * (loadDepth + depthSum) / radius2 ^ BinaryResources.GetDouble(15)) * (ratio - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * ratio)
                    ' The horizontal part is multiplied by distance as well as horizontalLoad, so
                    ' a load point with distance 0 adds nothing here.
                    pressure += horizontalLoad * distance / BinaryResources.GetDouble(10) * (termA + termB)
                End If
            End If
            ' Returns the unrounded sum of the vertical and horizontal parts; only the formula
            ' copies were rounded.
            Return pressure
        End Function

    End Class

End Module
