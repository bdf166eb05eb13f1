' Computes a stress distribution across a wall base from an axial force and a change in moment,
' writes it into the qualifying line segments for one stage, and returns the larger of the two
' edge stresses. The function first picks a width B and derives a value z from the axial force and
' the moment change over verticalForce, then raises z to a lower bound. wallMode and the position
' of z against plus or minus the axial force over a resource constant then fix two edge stresses
' and the interval z1..z3 that carries them. Every segment point inside that interval gets a value
' built from those stresses, points outside get a constant, and z1, z3 and the far-edge stress go
' back through the ByRef startX, endX and endStress. Logging and report output run only when
' logFile or report is not Nothing.
Imports System.Math

Partial Module WallStressCalculator

#Region "إجهادات نتيجة التحميل"
    ''' <summary>
    ''' أقصى إجهاد للجدار
    ''' </summary>
    ''' <returns>أقصى إجهاد للجدار</returns>
    Public Function Calc_RT_Wall_BaseStresses(ByRef stageIndex As Integer, ByRef wall As WallData, ByRef stage As StageListHelpers.StageSettings, ByRef wallMode As Integer, ByRef initialMoment As Double, ByRef finalMoment As Double, ByRef verticalForce As Double, ByRef auxValue1 As Double, ByRef auxValue2 As Double, ByRef auxValue3 As Double, ByRef startX As Double, ByRef endX As Double, ByRef endStress As Double, ByRef axialForce As Double, ByRef logFile As FileUtilities.LogFile, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, Optional ByVal label As String = "") As Double
        ' The width B used in every stress formula below starts as resource constant 9. For
        ' GeneralType 2 or 3 it is replaced by wall.AbutmentWidth, so those walls scale their
        ' stresses by their own width. A zero width makes the Double divisions below give Infinity
        ' or NaN instead of throwing.
        Dim Diameter_B As Double = BinaryResources.GetDouble(9)

        If wall.GeneralType = 2 Or wall.GeneralType = 3 Then
            Diameter_B = wall.AbutmentWidth
        End If
        ' These locals carry results from the branches into the segment loop. dblShearInitial and
        ' dblShearFinal are the stresses placed at z1 and z3, and dblMomentFinalTens becomes
        ' endStress. dblMomentFinalComp first holds a strip width and is later reused for each
        ' point's value.
        Dim dblShearInitial As Double, dblShearFinal As Double, dblMomentInitialComp As Double, dblMomentFinalTens As Double, dblMomentFinalComp As Double
        ' z1 and z3 start from startX and endX and bound the interval that receives stress. sz
        ' holds the last point index of the segment being filled.
        Dim z As Double, z1 As Double, z3 As Double, sz As Integer
        If logFile IsNot Nothing Then logFile.WriteMSG("")
        If logFile IsNot Nothing Then logFile.WriteMSG("احسب إجهاد السطح الأولي:")
        If logFile IsNot Nothing Then logFile.WriteMSG("ضغط الايكنف المحوري  دائماً =" & startX & " , عزم =" & endX)
        If logFile IsNot Nothing Then logFile.WriteMSG("القطر المحسوب B=" & Round(Diameter_B, 3) & info.Panel & TextDecoder.Decode("", 57371))
        ' The axial force is copied once, and every bound and formula below reads this copy. The
        ' axialForce argument itself is never written back.
        Dim MainAxial_Force As Double = axialForce
        If logFile IsNot Nothing Then logFile.WriteMSG("القوة المحورية المحسوبة قبل الزلازل =" & MainAxial_Force)
        ' Each report block repeats the values just logged, rounded to three places. The report
        ' may be Nothing independently of the log.
        If report IsNot Nothing Then
            report.Add_SimpleText(TextDecoder.Decode("", 58757))
            report.Add_SimpleText(TextDecoder.Decode("", 57350) & Round(startX, 3) & " , عزم =" & Round(endX, 3))
            report.Add_SimpleText(TextDecoder.Decode("", 62484) & Round(Diameter_B, 3) & info.Panel & TextDecoder.Decode("", 57371))
        End If
        ' Before any branch runs, the interval is the caller's startX..endX. Both middle cases
        ' leave it unchanged, so there the whole range receives stress.
        z3 = endX
        z1 = startX
        ' z is the axial force over resource constant 11, minus the moment change divided by
        ' verticalForce. For example, finalMoment 30, initialMoment 10 and verticalForce 4 give a
        ' second term of 20 / 4 = 5, so z is axialForce / constant 11 minus 5. Equal moments leave
        ' only the first term.
        z = MainAxial_Force / BinaryResources.GetDouble(11) - (finalMoment - initialMoment) / verticalForce
        If report IsNot Nothing Then
            report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 62258), TextDecoder.Decode("", 63638), TextDecoder.Decode("", 60830), "", TextDecoder.Decode("", 62737), TextDecoder.Decode("", 62603), "", TextDecoder.Decode("", 62298), TextDecoder.Decode("", 58559), CStr(Round(z, 3)), info.Panel & "): ")
        End If
        ' The lower bound is minus the axial force over resource constant 92. A z below it is
        ' logged first and then raised to exactly that bound. The same quotient, with either sign,
        ' defines the three cases tested in both wall modes below.
        If z < -MainAxial_Force / BinaryResources.GetDouble(92) Then
            If logFile IsNot Nothing Then logFile.WriteMSG(" z1=" & Round(z, 3))
            ''صحيح لان ان كان تحت القدم او اعلى بكثير من القمة
            z = -MainAxial_Force / BinaryResources.GetDouble(92)
            If report IsNot Nothing Then report.Add_SimpleText("z=" & Round(z, 3))
        End If
        If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: يتم التحقق من الناضج z=" & Round(z, 3))

        ' A wallMode of zero or below selects the thin-wall branches, and anything above selects
        ' the thick-wall ones. Both modes use the same stress expressions. They differ only in
        ' which edge receives which stress and at which end the loaded strip is anchored.
        If wallMode <= 0 Then
            '------------------------------------------------حالة الجدران الرقيقة---------------------------------------------
            If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: استخدم حالة الجدران الرقيقة ")
            ' In the middle case, z lies within plus or minus the quotient, so both edges get a
            ' computed stress and the caller's full interval is loaded.
            If z <= MainAxial_Force / BinaryResources.GetDouble(92) And z >= -MainAxial_Force / BinaryResources.GetDouble(92) Then    ''''''تقع الحركة في المنتصف اذا المقطع له نفس الضغط (CRACKING)
                ' Each edge stress is verticalForce over the axial force, times (constant 9 plus
                ' or minus constant 92 times z over the axial force), all over B. The two differ
                ' only in the sign of the z term, so at z = 0 they are equal.
                dblMomentInitialComp = verticalForce / MainAxial_Force * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * z / MainAxial_Force) / Diameter_B
                dblMomentFinalTens = verticalForce / MainAxial_Force * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * z / MainAxial_Force) / Diameter_B
                ' In thin mode the minus-term value goes to z1 and the plus-term value goes to z3.
                ' The thick-mode middle case assigns them the other way round.
                dblShearInitial = dblMomentFinalTens
                dblShearFinal = dblMomentInitialComp
                ' This log line prints z1 and z3 still holding the caller's startX and endX.
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: dblAxialInitial=" & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: كلاهما في الإجهاد t=" & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: + ضغط مكثف=" & Round(dblMomentFinalTens, 3))
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 62153) & Round(z1, 3) & " + " & Round(z3, 3))
                    ' Report labels get the optional label suffix, and values are rounded to
                    ' info.Style + 2 places.
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 60580) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 62629) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                End If
            ElseIf z > MainAxial_Force / BinaryResources.GetDouble(92) Then   ''''''تقع الحركة في المنتصف اذا المقطع له نفس الضغط (CRACKING)
                ' In the upper case, the peak stress is constant 15 times verticalForce over
                ' (constant 43 times (axial force minus constant 11 times z)), all over B. The
                ' denominator shrinks as z grows and reaches zero when z equals the axial force
                ' over constant 11.
                dblMomentInitialComp = BinaryResources.GetDouble(15) * verticalForce / (BinaryResources.GetDouble(43) * (MainAxial_Force - BinaryResources.GetDouble(11) * z)) / Diameter_B
                ' The other edge gets resource constant 8, which is also what endStress receives
                ' at the end.
                dblMomentFinalTens = BinaryResources.GetDouble(8)
                ' The loaded width is constant 11 times verticalForce over the peak stress, over
                ' B. The next lines place this width so the strip ends at endX, with z1 moved
                ' inward from it.
                dblMomentFinalComp = BinaryResources.GetDouble(11) * verticalForce / dblMomentInitialComp / Diameter_B
                z3 = endX
                z1 = z3 - dblMomentFinalComp
                ' Thin mode puts the constant at z1 and the peak at z3, matching a strip anchored
                ' at endX.
                dblShearInitial = dblMomentFinalTens
                dblShearFinal = dblMomentInitialComp

                If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 63493) & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل : كلاهما في الإجهاد t=" & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: +ضغط مكثف=" & dblMomentFinalTens)
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58432) & Round(z1, 3) & " + " & Round(z3, 3))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 59943) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 57499) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                End If
            Else   ''''''تقع الحركة في المنتصف اذا المقطع له نفس الضغط (CRACKING) اعتقد انه صحيح لان الشد الاعظمي موجود عند هذه الحالة فقط
                ' The else case uses the same peak formula but with the absolute value of z. A
                ' negative z therefore reduces the denominator in the same way a positive z does
                ' in the upper case.
                dblMomentInitialComp = BinaryResources.GetDouble(15) * verticalForce / (BinaryResources.GetDouble(43) * (MainAxial_Force - BinaryResources.GetDouble(11) * Abs(z))) / Diameter_B
                dblMomentFinalTens = BinaryResources.GetDouble(8)
                z1 = startX
                ' Here the width is verticalForce over (constant 11 times the peak), over B. The
                ' strip starts at startX and extends to z3, and the peak is put at z1.
                dblMomentFinalComp = verticalForce / (BinaryResources.GetDouble(11) * dblMomentInitialComp) / Diameter_B
                z3 = z1 + dblMomentFinalComp
                dblShearInitial = dblMomentInitialComp
                dblShearFinal = dblMomentFinalTens
                If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 63493) & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 60058) & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: +ضغط مكثف=" & dblMomentFinalTens)
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58432) & Round(z1, 3) & " + " & Round(z3, 3))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 59797) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 57499) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                End If
            End If

        Else
            If logFile IsNot Nothing Then logFile.WriteMSG("التحليل : استخدم حالة الجدران السميكة")
            ''حالة الجدار السميك---------------------------------------------------------------------------------------------------------------------
            If z <= MainAxial_Force / BinaryResources.GetDouble(92) And z >= -MainAxial_Force / BinaryResources.GetDouble(92) Then
                ' The thick-mode middle case computes the same two stresses as the thin-mode
                ' middle case. It puts the plus-term value at z1 and the minus-term value at z3.
                dblMomentInitialComp = verticalForce / MainAxial_Force * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(92) * z / MainAxial_Force) / Diameter_B
                dblMomentFinalTens = verticalForce / MainAxial_Force * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(92) * z / MainAxial_Force) / Diameter_B
                '------------------------------------------------
                dblShearInitial = dblMomentInitialComp
                dblShearFinal = dblMomentFinalTens
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: dblAxialInitial=" & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: كلاهما في الإجهاد t=" & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: + ضغط مكثف=" & Round(dblMomentFinalTens, 3))
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 62153) & Round(z1, 3) & " + " & Round(z3, 3))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 60580) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 62629) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                End If
            ElseIf (z > MainAxial_Force / BinaryResources.GetDouble(92)) Then   ''''''تقع الحركة في المنتصف اذا المقطع له نفس الضغط (CRACKING)
                ' The thick-mode upper case computes the same peak and width as the thin-mode
                ' upper case. It anchors the strip at startX and puts the peak at z1, the reverse
                ' of the thin-mode placement.
                dblMomentInitialComp = BinaryResources.GetDouble(15) * verticalForce / (BinaryResources.GetDouble(43) * (MainAxial_Force - BinaryResources.GetDouble(11) * z)) / Diameter_B
                dblMomentFinalTens = BinaryResources.GetDouble(8)
                '------------------------------------
                z1 = startX
                dblMomentFinalComp = BinaryResources.GetDouble(11) * verticalForce / dblMomentInitialComp / Diameter_B
                z3 = z1 + dblMomentFinalComp
                dblShearInitial = dblMomentInitialComp
                dblShearFinal = dblMomentFinalTens
                If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 63493) & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل : كلاهما في الإجهاد t=" & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: +ضغط مكثف=" & dblMomentFinalTens)
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58432) & Round(z1, 3) & " + " & Round(z3, 3))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 59943) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 57499) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                End If

            Else   ''''''تقع الحركة في المنتصف اذا المقطع له نفس الضغط (CRACKING)
                ' The thick-mode else case anchors the strip at endX instead, with the peak at z3
                ' and the constant at z1.
                dblMomentInitialComp = BinaryResources.GetDouble(15) * verticalForce / (BinaryResources.GetDouble(43) * (MainAxial_Force - BinaryResources.GetDouble(11) * Abs(z))) / Diameter_B
                dblMomentFinalTens = BinaryResources.GetDouble(8)
                z3 = endX
                '---------------------------------------------------
                dblMomentFinalComp = BinaryResources.GetDouble(11) * verticalForce / dblMomentInitialComp / Diameter_B
                z1 = endX - dblMomentFinalComp
                dblShearFinal = dblMomentInitialComp
                dblShearInitial = dblMomentFinalTens
                If logFile IsNot Nothing Then logFile.WriteMSG(TextDecoder.Decode("", 63493) & z1 & " + " & z3)
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل : كلاهما في الإجهاد t=" & Round(dblMomentInitialComp, 3))
                If logFile IsNot Nothing Then logFile.WriteMSG("التحليل: +ضغط مكثف=" & dblMomentFinalTens)
                If report IsNot Nothing Then
                    report.Add_SimpleText(TextDecoder.Decode("", 58432) & Round(z1, 3) & " + " & Round(z3, 3))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 58707) & label, TextDecoder.Decode("", 59797) & Round(dblMomentInitialComp, info.Style + 2), info.Grade & TextDecoder.Decode("", 63057))
                    report.Add_SimpleEqual(TextDecoder.Decode("", 61143), TextDecoder.Decode("", 60692) & label, TextDecoder.Decode("", 57499) & Round(dblMomentFinalTens, info.Style + 2), info.Grade & TextDecoder.Decode("", 57385))
                End If
            End If
        End If
        ' Every path below loops over all segments 0..EndIndex and, for each qualifying segment,
        ' over every point 0..sz.
        Dim EndIndex As Integer = wall.LineSegments.GetUpperBound(0)
        ' There are three filling rules. With user points, st is divided by the absolute cosine of
        ' the segment angle. With wall Type equal to resource integer 25, sy is divided instead.
        ' Any other type writes the same value to both.
        If wall.useUserPTS Then
            ' Any exception inside the loops is caught and dropped, and the function still returns
            ' its result and passes z1 and z3 back. Points written before the exception keep their
            ' new values, and the rest keep their old ones.
            Try
                For jRec As Integer = 0 To EndIndex
                    ' A segment qualifies only when xp and IsAtBot exist and its first IsAtBot or
                    ' IsKey flag is set. Or evaluates both flags, so IsKey is read even when
                    ' IsAtBot(0) is true.
                    If wall.LineSegments(jRec).xp IsNot Nothing AndAlso wall.LineSegments(jRec).IsAtBot IsNot Nothing AndAlso (wall.LineSegments(jRec).IsAtBot(0) Or wall.LineSegments(jRec).IsKey(0)) Then
                        sz = wall.LineSegments(jRec).xp.GetUpperBound(0)
                        ' Segments whose first and last xp are equal are skipped whole, which
                        ' leaves their st and sy entries for this stage untouched.
                        If wall.LineSegments(jRec).xp(0) <> wall.LineSegments(jRec).xp(sz) Then
                            ' The angle is taken from the last point to the first. Its absolute
                            ' cosine then scales st for every point of the segment.
                            Dim AlphaRadian As Double = GeometryHelpers.FindAnglefromX(wall.LineSegments(jRec).xp(sz), wall.LineSegments(jRec).yp(sz), wall.LineSegments(jRec).xp(0), wall.LineSegments(jRec).yp(0))
                            Dim AcosRad As Double = Abs(Cos(AlphaRadian))
                            If logFile IsNot Nothing Then logFile.WriteMSG("start x=" & jRec & ", المخطوط المُبسطة الزاوية =" & Round(AlphaRadian * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 3) & TextDecoder.Decode("", 62939))
                            If logFile IsNot Nothing Then logFile.WriteMSG("احسب المحور:")
                            For kRec As Integer = 0 To sz
                                ' A point with xp inside z1..z3, ends included, gets the value
                                ' returned by Find_VALinBetweenX for that xp and the pairs (z1,
                                ' dblShearInitial) and (z3, dblShearFinal). A point outside the
                                ' interval gets constant 8 in both arrays.
                                If wall.LineSegments(jRec).xp(kRec) >= z1 And wall.LineSegments(jRec).xp(kRec) <= z3 Then
                                    ''اذا كانت السماكة منتظمة فسيتم حساب اجهاد القص
                                    ''اذا كان المقطع ذات سماكة متغيرة فلا بد من حساب اجهاد القطر القصير
                                    ''فيكون القطر الناتج اكبر من المطلوب هنا
                                    ''هنا يفضل ان يكون القص على المحور العمودي اي بصورة حساب عمودية للمحور مع ان القص الحقيقي على المحور الطولي
                                    ''لكن هذا افضل لتوزيع الاجهاد الافقي
                                    dblMomentFinalComp = GeometryHelpers.Find_VALinBetweenX(wall.LineSegments(jRec).xp(kRec), z1, dblShearInitial, z3, dblShearFinal)
                                    ' st for this stage is the point value divided by the absolute
                                    ' cosine, while sy keeps the value itself. A cosine of zero
                                    ' makes st Infinity or NaN.
                                    wall.LineSegments(jRec).st(kRec, stageIndex) = dblMomentFinalComp / AcosRad
                                    wall.LineSegments(jRec).sy(kRec, stageIndex) = dblMomentFinalComp
                                Else
                                    wall.LineSegments(jRec).sy(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                    wall.LineSegments(jRec).st(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                End If
                            Next
                        End If
                    End If
                Next

            Catch ex As Exception

            End Try
        Else
            Try
                ' Resource integer 25 selects the type that divides sy, not st, by the cosine.
                ' This path does not log the angle.
                If wall.Type = BinaryResources.GetInt(25) Then
                    For jRec As Integer = 0 To EndIndex
                        If wall.LineSegments(jRec).xp IsNot Nothing AndAlso wall.LineSegments(jRec).IsAtBot IsNot Nothing AndAlso (wall.LineSegments(jRec).IsAtBot(0) Or wall.LineSegments(jRec).IsKey(0)) Then
                            sz = wall.LineSegments(jRec).xp.GetUpperBound(0)
                            If wall.LineSegments(jRec).xp(0) <> wall.LineSegments(jRec).xp(sz) Then
                                Dim AcosRad As Double = Abs(Cos(GeometryHelpers.FindAnglefromX(wall.LineSegments(jRec).xp(sz), wall.LineSegments(jRec).yp(sz), wall.LineSegments(jRec).xp(0), wall.LineSegments(jRec).yp(0))))
                                For kRec As Integer = 0 To sz
                                    If wall.LineSegments(jRec).xp(kRec) >= z1 And wall.LineSegments(jRec).xp(kRec) <= z3 Then
                                        ''اذا كانت السماكة منتظمة فسيتم حساب اجهاد القص
                                        ''اذا كان المقطع ذات سماكة متغيرة فلا بد من حساب اجهاد القطر القصير
                                        ''فيكون القطر الناتج اكبر من المطلوب هنا
                                        dblMomentFinalComp = GeometryHelpers.Find_VALinBetweenX(wall.LineSegments(jRec).xp(kRec), z1, dblShearInitial, z3, dblShearFinal)
                                        ''هنا يفضل ان يكون القص على المحور العمودي اي بصورة حساب عمودية للمحور مع ان القص الحقيقي على المحور الطولي
                                        ''لكن هذا افضل لتوزيع الاجهاد الافقي
                                        wall.LineSegments(jRec).st(kRec, stageIndex) = dblMomentFinalComp
                                        wall.LineSegments(jRec).sy(kRec, stageIndex) = dblMomentFinalComp / AcosRad
                                    Else
                                        wall.LineSegments(jRec).sy(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                        wall.LineSegments(jRec).st(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                    End If

                                Next
                            End If
                        End If
                    Next
                Else
                    ' Other types skip the angle entirely and write the same point value to both
                    ' arrays.
                    For jRec As Integer = 0 To EndIndex
                        If wall.LineSegments(jRec).xp IsNot Nothing AndAlso wall.LineSegments(jRec).IsAtBot IsNot Nothing AndAlso (wall.LineSegments(jRec).IsAtBot(0) Or wall.LineSegments(jRec).IsKey(0)) Then
                            sz = wall.LineSegments(jRec).xp.GetUpperBound(0)
                            If wall.LineSegments(jRec).xp(0) <> wall.LineSegments(jRec).xp(sz) Then
                                For kRec As Integer = 0 To sz
                                    If wall.LineSegments(jRec).xp(kRec) >= z1 And wall.LineSegments(jRec).xp(kRec) <= z3 Then
                                        ''اذا كانت السماكة منتظمة فسيتم حساب اجهاد القص
                                        ''اذا كان المقطع ذات سماكة متغيرة فلا بد من حساب اجهاد القطر القصير
                                        ''فيكون القطر الناتج اكبر من المطلوب هنا
                                        dblMomentFinalComp = GeometryHelpers.Find_VALinBetweenX(wall.LineSegments(jRec).xp(kRec), z1, dblShearInitial, z3, dblShearFinal)
                                        ''هنا يفضل ان يكون القص على المحور العمودي اي بصورة حساب عمودية للمحور مع ان القص الحقيقي على المحور الطولي
                                        ''لكن هذا افضل لتوزيع الاجهاد الافقي
                                        wall.LineSegments(jRec).sy(kRec, stageIndex) = dblMomentFinalComp
                                        wall.LineSegments(jRec).st(kRec, stageIndex) = dblMomentFinalComp
                                    Else
                                        wall.LineSegments(jRec).sy(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                        wall.LineSegments(jRec).st(kRec, stageIndex) = BinaryResources.GetDouble(8)
                                    End If

                                Next
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try
        End If

        ' Because startX and endX are ByRef, the caller's variables now hold z1 and z3 instead of
        ' the values passed in.
        startX = z1   ''''الضغط على مسافة افقية z
        endX = z3
        ' endStress receives dblMomentFinalTens. In the upper and else cases this is constant 8,
        ' and in the middle case it is the minus-term stress.
        endStress = dblMomentFinalTens
        ' The result is the larger of the two edge stresses, whichever edge each was placed on.
        Return Max(dblShearInitial, dblShearFinal)
    End Function
#End Region

End Module
