Imports System.Math

Partial Module SteelDesignChecks
    ' Opening and closing of a plain text line of a FractionBuilder, as its Add_SimpleText writes them.
    Private Const ocr_income As String = "<item xml:space=""preserve"">"
    Private Const ocr_outcome As String = "</item>"
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Builds a nominal moment Mn through shape branches chosen by ShapeSteel.Type and
        ''' IsCustom. Each step is appended to EF.Formulas as report text, EqnStr is left holding a
        ''' decoded label for the case that last set Mn, and the method returns Fu.Width * Mn /
        ''' GetDouble(95). The Type tests are separate If blocks. Unless a GoTo L4 intervenes, a
        ''' shape matching more than one test (IsCustom together with Type 1, 2, 5, 6 or 9) runs
        ''' each matching block in turn, and the later block can overwrite Mn. A Type that matches
        ''' no block returns with Mn at 0.
        ''' </summary>
        Public Function MuX_AISC_360_22(ByRef ShapeSteel As SteelBeamXml.SteelBeamSection, ByRef DsgMember As SteelBeamXml.BeamCheckData,
                                        ByRef Fu As SteelCodes.SteelCode, ByRef EqnStr As String,
                                        ByRef EF As FormulaFormatting.FractionBuilder) As Double
            ' Mn carries the running result and starts at 0, the Double default. Mn1 and Mn2 hold
            ' candidate values. Where a branch combines a candidate with Min, the candidate can
            ' only lower Mn; other steps assign Mn outright.
            Dim Mn, Mn1, Mn2 As Double
            ' Lamdaw holds different ratios at different points: T/tw after the classification,
            ' bf/(GetDouble(11)*tf) inside the flange block for class 0, D/tP in the Type 1/9
            ' block, and (bf - GetDouble(11)*tw)/tf in the Type 2 block. Its value at any step
            ' depends on which assignment ran last.
            Dim Mp, Mrcb, Lp, Lr, FL, tmp, Lamdaw, Lamda_rf, Lamda_pf, Lamdaw_rw, Lamdaw_pw As Double
            Dim StrTmp As String
            Dim Lamda_f, LamdaBox As Double
            ' TruongThaiGioiHan holds the class of the T/tw ratio and Cap_TiepDiem the class of
            ' Lamda_f. Each is 0, 1 or 2, set by a three-way comparison against a lower and an
            ' upper limit. Both start at 0, so a shape that skips a classification is treated as
            ' class 0 by the blocks that test them.
            Dim TruongThaiGioiHan As Integer = 0
            Dim Cap_TiepDiem As Integer = 0
            ' Mp and Mrcb are computed once for every shape and reused below as caps and as ends
            ' of interpolations. Mrcb equals Fy*Sxx, so later expressions written as Fy*Sxx or
            ' Rpc*Mrcb relate to it directly.
            Mp = ShapeSteel.Zxx * ShapeSteel.Fy
            Mrcb = ShapeSteel.Sxx * ShapeSteel.Fy
            ' These two lines are added before any branch, so every report starts with them.
            ' Numbers are joined by VB string concatenation, which formats with the current thread
            ' culture. Math.Round with a digit count rounds midpoints to even.
            StrTmp = "Plastic momemt (about x-axix): " & "Mp = Zxx*Fy = " & Round(Mp, 2) & " (kN.m)"
            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
            StrTmp = "Limiting buckling moment (about x-axix): " & "Mrcb = Sxx*Fy = " & Round(Mrcb, 2) & " (kN.m)"
            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
            ' This block handles Type 0, Type 3 and any IsCustom shape whatever its Type. It
            ' classifies Lamda_f and T/tw, then runs the blocks below that are keyed on the two
            ' classes. A GoTo L4 inside it skips every later Type block.
            If ShapeSteel.Type = 0 Or ShapeSteel.Type = 3 Or ShapeSteel.IsCustom Then
                ' kc is the GetDouble(17) constant, except for Type 3, which uses GetDouble(9). kc
                ' scales bf/tf: with bf = 200 and tf = 10, Lamda_f is 20 times kc.
                Dim kc As Double = BinaryResources.GetDouble(17)
                If ShapeSteel.Type = 3 Then
                    kc = BinaryResources.GetDouble(9)
                End If
                Lamda_f = kc * ShapeSteel.bf / ShapeSteel.tf
                Dim ho, Fcr, rt, aw, kcs, Rpg As Double
                ' Welded or custom shapes take both flange limits as constants times (E/Fy) raised
                ' to GetDouble(17). Other shapes compute kcFlange from T/tw and let it scale only
                ' the upper limit Lamda_rf. A change in T/tw therefore moves the flange class of
                ' those shapes but not of welded ones.
                If ShapeSteel.IsWelded Or ShapeSteel.IsCustom Then
                    Lamda_pf = BinaryResources.GetDouble(968) * (ShapeSteel.E / ShapeSteel.Fy) ^ BinaryResources.GetDouble(17)
                    Lamda_rf = BinaryResources.GetDouble(9) * (ShapeSteel.E / ShapeSteel.Fy) ^ BinaryResources.GetDouble(17)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59745) & Round(kc, 3) & TextDecoder.Decode("", 62875) & Round(Lamda_f, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62928) & Round(Lamda_pf, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59595) & Round(Lamda_rf, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                Else
                    ' kcFlange = GetDouble(15)/Sqrt(T/tw). With T/tw = 100 the root is 10, giving
                    ' GetDouble(15)/10 before the clamp. Max runs first and Min last, so if the
                    ' lower bound GetDouble(103) ever exceeded the upper bound GetDouble(979), the
                    ' upper bound would win.
                    Dim kcFlange As Double = BinaryResources.GetDouble(15) / Sqrt(ShapeSteel.T / ShapeSteel.tw)
                    kcFlange = Min(Max(kcFlange, BinaryResources.GetDouble(103)), BinaryResources.GetDouble(979))
                    StrTmp = TextDecoder.Decode("", 62217) & Round(kcFlange, 3) & TextDecoder.Decode("", 63622)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    Lamda_pf = BinaryResources.GetDouble(968) * (ShapeSteel.E / ShapeSteel.Fy) ^ BinaryResources.GetDouble(17)
                    Lamda_rf = BinaryResources.GetDouble(248) * (kcFlange * ShapeSteel.E / ShapeSteel.Fy) ^ BinaryResources.GetDouble(17)
                    ' In this branch Lamda_f is still kc*bf/tf from above. kcFlange enters only
                    ' Lamda_rf, and the coefficient printed is kc.
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59745) & Round(kc, 3) & TextDecoder.Decode("", 62875) & Round(Lamda_f, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62928) & Round(Lamda_pf, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61594) & Round(Lamda_rf, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                End If
                ' Lamda_f above Lamda_pf and up to Lamda_rf gives class 1, above Lamda_rf gives
                ' class 2, and anything else gives 0. With limits 9 and 25, a ratio of 9 stays 0,
                ' ratios of 12 and 25 give 1, and 26 gives 2. A NaN ratio fails both comparisons
                ' and falls to 0. tf = 0 with a positive bf gives infinity and class 2.
                If Lamda_f > Lamda_pf And Lamda_f <= Lamda_rf Then
                    Cap_TiepDiem = 1
                    StrTmp = TextDecoder.Decode("", 57605) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62513) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63228) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61583)
                ElseIf Lamda_f > Lamda_rf Then
                    Cap_TiepDiem = 2
                    StrTmp = TextDecoder.Decode("", 63062) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58737) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61583)
                Else
                    StrTmp = TextDecoder.Decode("", 61847) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62499) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60499)
                End If
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                ' T/tw is split the same way against GetDouble(973) and GetDouble(445) times
                ' Sqrt(E/Fy), producing TruongThaiGioiHan. The strict > means a ratio exactly
                ' equal to Lamdaw_pw stays class 0.
                Lamdaw = ShapeSteel.T / ShapeSteel.tw
                Lamdaw_pw = BinaryResources.GetDouble(973) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                Lamdaw_rw = BinaryResources.GetDouble(445) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                If Lamdaw > Lamdaw_pw And Lamdaw <= Lamdaw_rw Then
                    TruongThaiGioiHan = 1
                    StrTmp = TextDecoder.Decode("", 62656)
                ElseIf Lamdaw > Lamdaw_rw Then
                    TruongThaiGioiHan = 2
                    StrTmp = TextDecoder.Decode("", 57955)
                Else
                    StrTmp = TextDecoder.Decode("", 59214)
                End If
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                ' ho = D - tf feeds the Lr and Fcr expressions of the two blocks below, for
                ' TruongThaiGioiHan 0 and 1.
                ho = ShapeSteel.D - ShapeSteel.tf

                ' Runs for TruongThaiGioiHan = 0. Cap_TiepDiem is only ever 0, 1 or 2 here, so its
                ' test is always true and every flange class enters. The block sets Mn from Lb
                ' against Lp and Lr. Flange classes 1 and 2 then continue into the next block,
                ' which can lower Mn.
                If TruongThaiGioiHan = 0 And Cap_TiepDiem >= 0 Then
                    StrTmp = TextDecoder.Decode("", 62162)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = TextDecoder.Decode("", 58465)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' Lp is GetDouble(971)*rY*Sqrt(E/Fy), scaled by GetDouble(304). Lr gets the
                    ' same scale at its end, so DsgMember.Lb is compared with both limits on one
                    ' footing.
                    Lp = BinaryResources.GetDouble(971) * ShapeSteel.rY * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    EF.Formulas.Add(TextDecoder.Decode("", 63324) & Round(Lp, 2) & TextDecoder.Decode("", 58640))
                    ' For Lb up to Lp, Mn = Mp, and with flange class 0 control jumps straight to
                    ' L4. With flange class 1 or 2 it falls through: Lr is still computed and
                    ' reported, neither range test below matches, and Mn stays Mp until the flange
                    ' block.
                    If DsgMember.Lb <= Lp Then
                        Mn = Mp
                        EqnStr = TextDecoder.Decode("", 57390)
                        StrTmp = TextDecoder.Decode("", 63351)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        StrTmp = "Mn = " & Round(Mn, 2) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        If Cap_TiepDiem = 0 Then
                            GoTo L4
                        End If
                    End If
                    ' rts = Sqrt(Sqrt(Iyy*Cw)/Sxx), so rts squared is Sqrt(Iyy*Cw)/Sxx. For Iyy*Cw
                    ' = 10000 and Sxx = 4, that is 100/4 = 25, and rts = 5.
                    Dim rts As Double = Sqrt(Sqrt(ShapeSteel.Iyy * ShapeSteel.Cw) / ShapeSteel.Sxx)
                    StrTmp = TextDecoder.Decode("", 60262) & Round(rts, 3) & TextDecoder.Decode("", 61999)
                    EF.Formulas.Add(TextDecoder.Decode("", 59480) & Round(rts ^ BinaryResources.GetDouble(11), 2) & TextDecoder.Decode("", 60228))
                    EF.Formulas.Add(TextDecoder.Decode("", 59533) & Round(rts, 2) & ocr_outcome)
                    ' cCoef is GetDouble(9) by default, and Type 3 replaces it with
                    ' ho*GetDouble(17)*Sqrt(Iyy/Cw). It multiplies J in both Lr and the elastic
                    ' Fcr below, so Type 3 changes both together.
                    Dim cCoef As Double = BinaryResources.GetDouble(9)
                    If ShapeSteel.Type = 3 Then
                        cCoef = ho * BinaryResources.GetDouble(17) * Sqrt(ShapeSteel.Iyy / ShapeSteel.Cw)
                        StrTmp = TextDecoder.Decode("", 59832)
                        EF.Formulas.Add(TextDecoder.Decode("", 62295) & Round(cCoef, 2) & TextDecoder.Decode("", 60567))
                    Else
                        StrTmp = TextDecoder.Decode("", 61297)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                    ' Lr is built in three steps. First, tmp = GetDouble(9) +
                    ' GetDouble(978)*(GetDouble(2)*Fy*Sxx*ho/(E*J*cCoef)). Next, tmp =
                    ' Sqrt(GetDouble(9) + Sqrt(tmp)). Finally Lr multiplies tmp by rts,
                    ' E/(GetDouble(2)*Fy) and Sqrt(J*cCoef/(Sxx*ho)), and is scaled by
                    ' GetDouble(304) like Lp.
                    tmp = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (BinaryResources.GetDouble(2) * ShapeSteel.Fy * ShapeSteel.Sxx * ho / (ShapeSteel.E * ShapeSteel.J * cCoef))
                    tmp = Sqrt(BinaryResources.GetDouble(9) + Sqrt(tmp))
                    Lr = BinaryResources.GetDouble(888) * rts * (ShapeSteel.E / (BinaryResources.GetDouble(2) * ShapeSteel.Fy)) * Sqrt(ShapeSteel.J * cCoef / (ShapeSteel.Sxx * ho)) * tmp
                    Lr *= BinaryResources.GetDouble(304)
                    EF.Formulas.Add(TextDecoder.Decode("", 58525) & Round(Lr, 2) & TextDecoder.Decode("", 57389))
                    ' Mn drops in a straight line from Mp at Lb = Lp to GetDouble(2)*Fy*Sxx at Lb
                    ' = Lr, times Eccentricity. With Mp = 100, a lower end of 70, Lp = 2, Lr = 6
                    ' and Lb = 4, the fraction is 0.5 and Mn = Eccentricity*85. The range test
                    ' already implies Lr > Lp, so the divisor is positive.
                    If DsgMember.Lb > Lp And DsgMember.Lb <= Lr Then
                        StrTmp = TextDecoder.Decode("", 58385)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        Mn = DsgMember.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * ShapeSteel.Fy * ShapeSteel.Sxx) * ((DsgMember.Lb - Lp) / (Lr - Lp)))
                        EF.Formulas.Add(TextDecoder.Decode("", 57781) & Round(Mn, 2) & TextDecoder.Decode("", 60141))
                        EqnStr = TextDecoder.Decode("", 63702)
                    ElseIf DsgMember.Lb > Lr Then
                        StrTmp = TextDecoder.Decode("", 62257)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        ' Beyond Lr, Fcr uses the slenderness Lb*GetDouble(95)/rts raised to
                        ' GetDouble(11) twice: once dividing E, and once inside the square root
                        ' with J*cCoef/(Sxx*ho). It is scaled by Eccentricity before Mn = Fcr*Sxx.
                        Fcr = DsgMember.Eccentricity * BinaryResources.GetDouble(953) * ShapeSteel.E / (DsgMember.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11) * Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * ShapeSteel.J * cCoef / (ShapeSteel.Sxx * ho) * (DsgMember.Lb * BinaryResources.GetDouble(95) / rts) ^ BinaryResources.GetDouble(11))
                        EF.Formulas.Add(TextDecoder.Decode("", 62130) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58785) & Round(Fcr, 2) & TextDecoder.Decode("", 57956))
                        Mn = Fcr * ShapeSteel.Sxx
                        EF.Formulas.Add(TextDecoder.Decode("", 59191) & Round(Mn, 2) & TextDecoder.Decode("", 60092))
                        EqnStr = TextDecoder.Decode("", 57836)
                    End If
                    ' Caps Mn at Mp, so an Eccentricity above 1 cannot lift it past Mp. With Mp =
                    ' 100 and Eccentricity = 1.2 on the interpolated 85, 102 becomes 100. After an
                    ' Lb <= Lp result this leaves Mn = Mp unchanged.
                    Mn = Min(Mn, Mp)
                    EF.Formulas.Add(TextDecoder.Decode("", 61713) & Round(Mn, 2) & TextDecoder.Decode("", 62085))
                End If

                ' Flange block for TruongThaiGioiHan = 0 with flange class 1 or 2. It computes a
                ' flange result Mn1, keeps the smaller of Mn1 and the Mn from the block above, and
                ' appends a suffix to EqnStr. It always jumps to L4, so the Type 1/9, 2 and 5/6
                ' blocks are skipped even for a custom shape.
                If TruongThaiGioiHan = 0 And Cap_TiepDiem >= 1 Then
                    StrTmp = TextDecoder.Decode("", 60680)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' Lamdaw is overwritten here with bf/(GetDouble(11)*tf). The class 1
                    ' interpolation below uses this value rather than Lamda_f from the
                    ' classification.
                    Lamdaw = ShapeSteel.bf / (BinaryResources.GetDouble(11) * ShapeSteel.tf)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60693) & Round(Lamdaw, 2)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = TextDecoder.Decode("", 61899) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57363) & Round(Lamdaw, 3) & TextDecoder.Decode("", 59702)
                    EF.Formulas.Add(TextDecoder.Decode("", 61907) & StrTmp & TextDecoder.Decode("", 60542))
                    If Cap_TiepDiem = 1 Then
                        Mn1 = DsgMember.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * ShapeSteel.Fy * ShapeSteel.Sxx) * ((Lamdaw - Lamda_pf) / (Lamda_rf - Lamda_pf)))
                        StrTmp = TextDecoder.Decode("", 60728)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        StrTmp = TextDecoder.Decode("", 58520) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62729) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57672) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60727) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61877) & Round(Mn1, 2) & TextDecoder.Decode("", 61829)
                        EF.Formulas.Add(TextDecoder.Decode("", 61347) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58341) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59225) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58324) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60454) & Round(Mn1, 2) & TextDecoder.Decode("", 57858))
                        EqnStr = TextDecoder.Decode("", 61430)
                    ElseIf Cap_TiepDiem = 2 Then
                        StrTmp = TextDecoder.Decode("", 61192)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        ' For class 2, tmp = GetDouble(15)/Sqrt(T/tw) is reported raw, then
                        ' clamped below by GetDouble(489) and above by GetDouble(979), Max before
                        ' Min. The clamped value scales E*Sxx divided by Lamdaw raised to
                        ' GetDouble(11).
                        tmp = BinaryResources.GetDouble(15) / Sqrt(ShapeSteel.T / ShapeSteel.tw)
                        EF.Formulas.Add(TextDecoder.Decode("", 63225) & Round(tmp, 3) & TextDecoder.Decode("", 60747))
                        tmp = Max(tmp, BinaryResources.GetDouble(489))
                        tmp = Min(tmp, BinaryResources.GetDouble(979))
                        EF.Formulas.Add(TextDecoder.Decode("", 62129) & Round(tmp, 3) & ocr_outcome)
                        Mn1 = BinaryResources.GetDouble(247) * ShapeSteel.E * tmp * ShapeSteel.Sxx / Lamdaw ^ BinaryResources.GetDouble(11)
                        EF.Formulas.Add(TextDecoder.Decode("", 62370) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63421) & Round(Mn1, 2) & TextDecoder.Decode("", 58383))
                        EqnStr = TextDecoder.Decode("", 57750)
                    End If
                    ' EqnStr was set to the flange label in the class branch above, even if Mn1
                    ' turns out larger than Mn and the lateral result governs. The suffix on the
                    ' next lines is added in either case.
                    Mn = Min(Mn, Mn1)
                    EF.Formulas.Add(TextDecoder.Decode("", 61713) & Round(Mn, 2) & TextDecoder.Decode("", 62085))
                    EqnStr = EqnStr & TextDecoder.Decode("", 58418)
                    GoTo L4
                End If

                ' Block for TruongThaiGioiHan = 1, again entered for every flange class. Rpc
                ' starts at GetDouble(9) and changes only when IycRatio exceeds GetDouble(618). Mn
                ' = Rpc*Fy*Sxx then serves as a base that the lateral and flange results can only
                ' lower, through Min.
                If TruongThaiGioiHan = 1 And Cap_TiepDiem >= 0 Then
                    StrTmp = TextDecoder.Decode("", 60547)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    Dim Rpc As Double = BinaryResources.GetDouble(9)
                    ' IycRatio divides SteelBeamXml.RectIxx(tf, bf) by Iyy. The same ratio later
                    ' decides, in the elastic branch, whether J is replaced by GetDouble(8).
                    Dim IycRatio As Double = SteelBeamXml.RectIxx(ShapeSteel.tf, ShapeSteel.bf) / ShapeSteel.Iyy
                    StrTmp = TextDecoder.Decode("", 59668) & Round(IycRatio, 3)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    If IycRatio > BinaryResources.GetDouble(618) Then
                        EF.Formulas.Add(TextDecoder.Decode("", 63183))
                        If ShapeSteel.T / ShapeSteel.tw > Lamdaw_pw Then
                            ' Lamdaw is still T/tw here, and class 1 already places it above
                            ' Lamdaw_pw and at most Lamdaw_rw. So Rpc runs linearly from Mp/Mrcb
                            ' at Lamdaw_pw to GetDouble(9) at Lamdaw_rw. With Mp/Mrcb = 1.12 and
                            ' Lamdaw halfway between the limits, Rpc lies halfway between 1.12 and
                            ' GetDouble(9). The Min below keeps it at most Mp/Mrcb.
                            Rpc = Mp / Mrcb - (Mp / Mrcb - BinaryResources.GetDouble(9)) * (Lamdaw - Lamdaw_pw) / (Lamdaw_rw - Lamdaw_pw)
                            StrTmp = TextDecoder.Decode("", 57751) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60936) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59794) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60042) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57731) & Round(Rpc, 3) & TextDecoder.Decode("", 61816)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            EF.Formulas.Add(TextDecoder.Decode("", 59212) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58341) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62207) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58466) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58104) & Round(Rpc, 2) & TextDecoder.Decode("", 63123))
                            Rpc = Min(Rpc, Mp / Mrcb)
                            StrTmp = TextDecoder.Decode("", 57671) & Round(Mp / Mrcb, 3) & TextDecoder.Decode("", 61636) & Round(Rpc, 3)
                            EF.Formulas.Add(TextDecoder.Decode("", 62309) & Round(Rpc, 2) & TextDecoder.Decode("", 63123))
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        Else
                            Rpc = Mp / Mrcb
                            StrTmp = TextDecoder.Decode("", 59229) & Round(Rpc, 3) & TextDecoder.Decode("", 57784) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60109)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            EF.Formulas.Add(TextDecoder.Decode("", 60435) & Round(Rpc, 2) & TextDecoder.Decode("", 61367))
                        End If
                    Else
                        StrTmp = TextDecoder.Decode("", 58660)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                    ' Since Mrcb = Sxx*Fy, this base Mn equals Rpc*Mrcb, the upper end of the Lb
                    ' interpolation below. That interpolation therefore starts from Mn times
                    ' Eccentricity.
                    Mn = Rpc * ShapeSteel.Fy * ShapeSteel.Sxx
                    EqnStr = TextDecoder.Decode("", 62926)
                    StrTmp = TextDecoder.Decode("", 63439) & Round(Mn, 2) & TextDecoder.Decode("", 63075)
                    EF.Formulas.Add(TextDecoder.Decode("", 57643) & Round(Mn, 2) & TextDecoder.Decode("", 59637))
                    StrTmp = TextDecoder.Decode("", 60882)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' FL = GetDouble(2)*Fy is the stress at the lower end of both interpolations
                    ' in this block, the one on Lb and the one on Lamda_f.
                    FL = BinaryResources.GetDouble(2) * ShapeSteel.Fy
                    StrTmp = TextDecoder.Decode("", 58142) & Round(FL, 2) & TextDecoder.Decode("", 61364)
                    EF.Formulas.Add(TextDecoder.Decode("", 62091) & Round(FL, 2) & TextDecoder.Decode("", 59149))
                    ' aw = T*tw/(GetDouble(17)*(A - T*tw)), and rt =
                    ' bf/Sqrt(GetDouble(95)*(GetDouble(9) + aw/GetDouble(92))). If A equals T*tw,
                    ' the aw divisor is 0 and aw becomes infinite for a positive T*tw. In this
                    ' block rt takes the place of rts for Lp, Lr and Fcr.
                    aw = ShapeSteel.T * ShapeSteel.tw / (BinaryResources.GetDouble(17) * (ShapeSteel.A - ShapeSteel.T * ShapeSteel.tw))
                    StrTmp = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59165) & Round(aw, 3) & TextDecoder.Decode("", 60958)
                    EF.Formulas.Add(ocr_income & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58976) & Round(aw, 3) & TextDecoder.Decode("", 59104))
                    rt = ShapeSteel.bf / Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    EF.Formulas.Add(TextDecoder.Decode("", 57986) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 58107) & Round(rt, 3) & TextDecoder.Decode("", 63693))
                    ' Lp = GetDouble(102)*rt*Sqrt(E/Fy). Lr is built from FL, J and ho, with no
                    ' cCoef, and its inner ratio is raised to GetDouble(11). Both are scaled by
                    ' GetDouble(304), like the limits of the block above.
                    Lp = BinaryResources.GetDouble(102) * rt * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                    Lp *= BinaryResources.GetDouble(304)
                    EF.Formulas.Add(TextDecoder.Decode("", 60626) & Round(Lp, 3) & TextDecoder.Decode("", 60580))
                    tmp = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(978) * (FL * ShapeSteel.Sxx * ho / (ShapeSteel.E * ShapeSteel.J)) ^ BinaryResources.GetDouble(11)
                    tmp = Sqrt(BinaryResources.GetDouble(9) + Sqrt(tmp))
                    Lr = BinaryResources.GetDouble(888) * rt * (ShapeSteel.E / FL) * Sqrt(ShapeSteel.J / (ShapeSteel.Sxx * ho)) * tmp
                    Lr *= BinaryResources.GetDouble(304)
                    EF.Formulas.Add(TextDecoder.Decode("", 57623) & Round(Lr, 3) & TextDecoder.Decode("", 61044))
                    If DsgMember.Lb > Lp And DsgMember.Lb <= Lr Then
                        StrTmp = TextDecoder.Decode("", 61381)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        ' Mn1 drops linearly from Eccentricity*Rpc*Mrcb at Lp to
                        ' Eccentricity*FL*Sxx at Lr. EqnStr switches to this case only when Mn1 is
                        ' below Mn, and Min keeps the smaller. For Lb at or below Lp, neither
                        ' branch runs and Mn stays Rpc*Fy*Sxx.
                        Mn1 = DsgMember.Eccentricity * (Rpc * Mrcb - (Rpc * Mrcb - FL * ShapeSteel.Sxx) * (DsgMember.Lb - Lp) / (Lr - Lp))
                        StrTmp = TextDecoder.Decode("", 57400) & Round(Mn1, 2) & TextDecoder.Decode("", 59262)
                        EF.Formulas.Add(TextDecoder.Decode("", 59664) & Round(Mn, 2) & TextDecoder.Decode("", 59725))
                        If Mn1 < Mn Then
                            EqnStr = TextDecoder.Decode("", 62998)
                        End If
                        Mn = Min(Mn1, Mn)
                        StrTmp = TextDecoder.Decode("", 61377) & Round(Mn, 2) & TextDecoder.Decode("", 63284)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ElseIf DsgMember.Lb > Lr Then
                        StrTmp = TextDecoder.Decode("", 57473)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        ' Jeff is J unless IycRatio is at most GetDouble(618), in which case
                        ' GetDouble(8) replaces it inside the Fcr square root. Otherwise Fcr
                        ' follows the elastic form of the block above, with rt in place of rts and
                        ' Jeff in place of J*cCoef.
                        Dim Jeff As Double = ShapeSteel.J
                        If IycRatio <= BinaryResources.GetDouble(618) Then
                            Jeff = BinaryResources.GetDouble(8)
                            StrTmp = TextDecoder.Decode("", 58539)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        End If
                        Fcr = DsgMember.Eccentricity * BinaryResources.GetDouble(953) * ShapeSteel.E / (DsgMember.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11) * Sqrt(BinaryResources.GetDouble(9) + BinaryResources.GetDouble(832) * Jeff / (ShapeSteel.Sxx * ho) * (DsgMember.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11))
                        EF.Formulas.Add(TextDecoder.Decode("", 62130) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58131) & Round(Fcr, 2) & TextDecoder.Decode("", 62339))
                        Mn1 = Fcr * ShapeSteel.Sxx
                        EF.Formulas.Add(TextDecoder.Decode("", 61028) & Round(Mn1, 2) & TextDecoder.Decode("", 59488))
                        If Mn1 < Mn Then
                            EqnStr = TextDecoder.Decode("", 58535)
                        End If
                        Mn = Min(Mn1, Mn)
                        StrTmp = TextDecoder.Decode("", 61377) & Round(Mn, 2) & TextDecoder.Decode("", 63284)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                    StrTmp = TextDecoder.Decode("", 59662)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' Flange check under TruongThaiGioiHan 1. Class 1 interpolates on Lamda_f
                    ' between Rpc*Mrcb and FL*Sxx. Class 2 uses the clamped kcs over Lamda_f
                    ' raised to GetDouble(11). Class 0 only adds a report line. Neither Mn2 is
                    ' scaled by Eccentricity, and each lowers Mn only through Min.
                    If Cap_TiepDiem = 1 Then
                        StrTmp = TextDecoder.Decode("", 59653)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        ' Class 1 means Lamda_pf < Lamda_f <= Lamda_rf, so the divisor is positive
                        ' and the fraction lies in (0, 1]. At Lamda_f = Lamda_rf, Mn2 = FL*Sxx.
                        Mn2 = Rpc * Mrcb - (Rpc * Mrcb - FL * ShapeSteel.Sxx) * (Lamda_f - Lamda_pf) / (Lamda_rf - Lamda_pf)
                        EF.Formulas.Add(TextDecoder.Decode("", 57720) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58341) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62207) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58466) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60553) & Round(Mn2, 2) & TextDecoder.Decode("", 61085))
                        If Mn2 < Mn Then
                            EqnStr = TextDecoder.Decode("", 61708)
                        End If
                        Mn = Min(Mn, Mn2)
                        StrTmp = TextDecoder.Decode("", 57944) & Round(Mn, 2) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ElseIf Cap_TiepDiem = 2 Then
                        StrTmp = TextDecoder.Decode("", 61143)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        kcs = BinaryResources.GetDouble(15) / Sqrt(ShapeSteel.T / ShapeSteel.tw)
                        StrTmp = TextDecoder.Decode("", 62217) & Round(kcs, 3) & TextDecoder.Decode("", 63622)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        kcs = Max(BinaryResources.GetDouble(103), kcs)
                        kcs = Min(kcs, BinaryResources.GetDouble(979))
                        StrTmp = TextDecoder.Decode("", 62879) & Round(kcs, 3)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        Mn2 = BinaryResources.GetDouble(247) * ShapeSteel.E * ShapeSteel.Sxx * kcs / Lamda_f ^ BinaryResources.GetDouble(11)
                        StrTmp = TextDecoder.Decode("", 58477) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59029) & Round(Mn2, 2) & TextDecoder.Decode("", 61021)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        If Mn2 < Mn Then
                            EqnStr = TextDecoder.Decode("", 61364)
                        End If
                        Mn = Min(Mn, Mn2)
                        StrTmp = TextDecoder.Decode("", 57944) & Round(Mn, 2) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    Else
                        StrTmp = TextDecoder.Decode("", 57873)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                End If

                ' Block for TruongThaiGioiHan 2, entered for every flange class. Its base is Mn =
                ' Rpg*Fy*Sxx. The Lb check, and the flange check for flange class 1 or 2, can each
                ' lower that base through Min.
                If TruongThaiGioiHan >= 2 And Cap_TiepDiem >= 0 Then
                    StrTmp = TextDecoder.Decode("", 58242)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = TextDecoder.Decode("", 62101)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' rt is computed from aw before aw is capped at GetDouble(85) a few lines
                    ' below. So rt uses the uncapped value while Rpg uses the capped one, and
                    ' moving the cap up would change rt.
                    aw = ShapeSteel.T * ShapeSteel.tw / (BinaryResources.GetDouble(17) * (ShapeSteel.A - ShapeSteel.T * ShapeSteel.tw))
                    rt = ShapeSteel.bf / Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                    StrTmp = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59165) & Round(aw, 3) & TextDecoder.Decode("", 60958)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    aw = Min(aw, BinaryResources.GetDouble(85))
                    StrTmp = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63105) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59458) & Round(aw, 3) & TextDecoder.Decode("", 61734)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = TextDecoder.Decode("", 57488) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60242) & Round(rt, 3) & TextDecoder.Decode("", 61373)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' The bracket T/tw - GetDouble(445)*Sqrt(E/Fy) is T/tw minus Lamdaw_rw, and
                    ' class 2 means T/tw > Lamdaw_rw, so the bracket is positive here. Rpg is
                    ' GetDouble(9) minus aw/(GetDouble(510) + GetDouble(443)*aw) times that
                    ' excess.
                    Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (ShapeSteel.T / ShapeSteel.tw - BinaryResources.GetDouble(445) * Sqrt(ShapeSteel.E / ShapeSteel.Fy))
                    StrTmp = TextDecoder.Decode("", 62386) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61679) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60492) & Round(Rpg, 3) & TextDecoder.Decode("", 63692)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    Mn = Rpg * ShapeSteel.Fy * ShapeSteel.Sxx
                    EqnStr = TextDecoder.Decode("", 58424)
                    StrTmp = TextDecoder.Decode("", 58448) & Round(Mn, 2) & TextDecoder.Decode("", 61431)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    StrTmp = TextDecoder.Decode("", 58465)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' In this block Lp and Lr are divided by GetDouble(95) instead of being scaled
                    ' by GetDouble(304). Lr =
                    ' GetDouble(10)*rt*Sqrt(E/(GetDouble(2)*Fy))/GetDouble(95), and it is computed
                    ' only when Lb exceeds Lp.
                    Lp = BinaryResources.GetDouble(102) * rt * Sqrt(ShapeSteel.E / ShapeSteel.Fy) / BinaryResources.GetDouble(95)
                    StrTmp = TextDecoder.Decode("", 57779) & Round(Lp, 3) & TextDecoder.Decode("", 59419)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    If DsgMember.Lb > Lp Then
                        Lr = BinaryResources.GetDouble(10) * rt * Sqrt(ShapeSteel.E / (BinaryResources.GetDouble(2) * ShapeSteel.Fy)) / BinaryResources.GetDouble(95)
                        StrTmp = TextDecoder.Decode("", 62161) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58748) & Round(Lr, 3) & TextDecoder.Decode("", 63067)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        If DsgMember.Lb > Lp And DsgMember.Lb <= Lr Then
                            StrTmp = TextDecoder.Decode("", 61807)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            ' Fcr falls linearly from Fy by GetDouble(5)*Fy times the fraction (Lb
                            ' - Lp)/(Lr - Lp), is scaled by Eccentricity, and is then capped at
                            ' Fy. With Lb halfway between the limits, Fcr = Eccentricity*(Fy -
                            ' GetDouble(5)*Fy*0.5).
                            Fcr = DsgMember.Eccentricity * (ShapeSteel.Fy - BinaryResources.GetDouble(5) * ShapeSteel.Fy * (DsgMember.Lb - Lp) / (Lr - Lp))
                            StrTmp = TextDecoder.Decode("", 57518) & Round(Fcr, 2) & TextDecoder.Decode("", 57662)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Fcr = Min(Fcr, ShapeSteel.Fy)
                            StrTmp = TextDecoder.Decode("", 58508) & Round(Fcr, 2) & TextDecoder.Decode("", 57486)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Mn1 = Rpg * Fcr * ShapeSteel.Sxx
                            StrTmp = TextDecoder.Decode("", 60145) & Round(Mn1, 2) & TextDecoder.Decode("", 60074)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            If Mn1 < Mn Then
                                EqnStr = TextDecoder.Decode("", 63520)
                            End If
                        ElseIf DsgMember.Lb > Lr Then
                            StrTmp = TextDecoder.Decode("", 63654)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            ' Beyond Lr the elastic Fcr has no square-root term: it is only E over
                            ' the slenderness Lb*GetDouble(95)/rt raised to GetDouble(11). It is
                            ' also capped at Fy.
                            Fcr = DsgMember.Eccentricity * BinaryResources.GetDouble(953) * ShapeSteel.E / (DsgMember.Lb * BinaryResources.GetDouble(95) / rt) ^ BinaryResources.GetDouble(11)
                            StrTmp = TextDecoder.Decode("", 60275) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62237) & Round(Fcr, 2) & TextDecoder.Decode("", 63491)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Fcr = Min(Fcr, ShapeSteel.Fy)
                            StrTmp = TextDecoder.Decode("", 58508) & Round(Fcr, 2) & TextDecoder.Decode("", 57486)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Mn1 = Rpg * Fcr * ShapeSteel.Sxx
                            StrTmp = TextDecoder.Decode("", 60145) & Round(Mn1, 2) & TextDecoder.Decode("", 60074)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            If Mn1 < Mn Then
                                EqnStr = TextDecoder.Decode("", 59682)
                            End If
                        End If
                        ' Each range sets Mn1 before this Min. EqnStr switched only where Mn1 was
                        ' lower, so the label matches the Min outcome.
                        Mn = Min(Mn1, Mn)
                        StrTmp = TextDecoder.Decode("", 63091) & Round(Mn, 2) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    Else
                        StrTmp = TextDecoder.Decode("", 61515)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                    ' Flange check under TruongThaiGioiHan 2. aw, rt and Rpg are recomputed with
                    ' the same expressions as above, so Rpg matches the one in the base Mn. kcs is
                    ' GetDouble(15)/Sqrt(T/tw), clamped between GetDouble(103) and GetDouble(979).
                    If Cap_TiepDiem > 0 Then
                        StrTmp = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 63734)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        aw = ShapeSteel.T * ShapeSteel.tw / (BinaryResources.GetDouble(17) * (ShapeSteel.A - ShapeSteel.T * ShapeSteel.tw))
                        rt = ShapeSteel.bf / Sqrt(BinaryResources.GetDouble(95) * (BinaryResources.GetDouble(9) + aw / BinaryResources.GetDouble(92)))
                        aw = Min(aw, BinaryResources.GetDouble(85))
                        Rpg = BinaryResources.GetDouble(9) - aw / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * aw) * (ShapeSteel.T / ShapeSteel.tw - BinaryResources.GetDouble(445) * Sqrt(ShapeSteel.E / ShapeSteel.Fy))
                        kcs = BinaryResources.GetDouble(15) / Sqrt(ShapeSteel.T / ShapeSteel.tw)
                        StrTmp = TextDecoder.Decode("", 59424) & Round(kcs, 3)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        kcs = Max(kcs, BinaryResources.GetDouble(103))
                        kcs = Min(kcs, BinaryResources.GetDouble(979))
                        StrTmp = TextDecoder.Decode("", 57876) & Round(kcs, 3)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        If Cap_TiepDiem = 1 Then
                            ' Class 1 Fcr drops linearly from Fy as Lamda_f moves from Lamda_pf to
                            ' Lamda_rf, with no Eccentricity factor and no cap. Mn2 = Rpg*Fcr*Sxx.
                            Fcr = ShapeSteel.Fy - BinaryResources.GetDouble(5) * ShapeSteel.Fy * (Lamda_f - Lamda_pf) / (Lamda_rf - Lamda_pf)
                            StrTmp = TextDecoder.Decode("", 61257) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57943) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59195) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59327) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61837) & Round(Fcr, 2) & TextDecoder.Decode("", 62834)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Mn2 = Rpg * Fcr * ShapeSteel.Sxx
                            StrTmp = TextDecoder.Decode("", 59710) & Round(Mn2, 2) & TextDecoder.Decode("", 62891)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            If Mn2 < Mn Then
                                EqnStr = TextDecoder.Decode("", 61720)
                            End If
                        ElseIf Cap_TiepDiem = 2 Then
                            ' This denominator rebuilds the flange ratio as GetDouble(17)*bf/tf,
                            ' the default kc, instead of reading Lamda_f. For Type 3 it can
                            ' therefore differ from the ratio that set the class.
                            Fcr = BinaryResources.GetDouble(247) * ShapeSteel.E * kcs / (BinaryResources.GetDouble(17) * ShapeSteel.bf / ShapeSteel.tf) ^ BinaryResources.GetDouble(11)
                            StrTmp = TextDecoder.Decode("", 57512) & Round(Fcr, 2) & TextDecoder.Decode("", 62285)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            Mn2 = Rpg * Fcr * ShapeSteel.Sxx
                            StrTmp = TextDecoder.Decode("", 59710) & Round(Mn2, 2) & TextDecoder.Decode("", 62891)
                            EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                            If Mn2 < Mn Then
                                EqnStr = TextDecoder.Decode("", 61502)
                            End If
                        End If
                        ' Cap_TiepDiem > 0 allows only classes 1 and 2, and each of those branches
                        ' sets Mn2 before this Min.
                        Mn = Min(Mn, Mn2)
                        StrTmp = TextDecoder.Decode("", 61029) & Round(Mn, 2) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                End If
            End If

            ' Types 1 and 9 use the single ratio D/tP with three limits proportional to E/Fy:
            ' GetDouble(827), GetDouble(146) and GetDouble(23) times it. With E/Fy = 600 the
            ' limits are 600 times each constant, and D/tP is tested against them in turn.
            If ShapeSteel.Type = 1 Or ShapeSteel.Type = 9 Then
                StrTmp = TextDecoder.Decode("", 62735)
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                Lamdaw = ShapeSteel.D / ShapeSteel.tP
                Lamda_pf = BinaryResources.GetDouble(827) * ShapeSteel.E / ShapeSteel.Fy
                Lamda_rf = BinaryResources.GetDouble(146) * ShapeSteel.E / ShapeSteel.Fy
                tmp = BinaryResources.GetDouble(23) * ShapeSteel.E / ShapeSteel.Fy
                StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62451) & Round(Lamdaw, 3)
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58100) & Round(Lamda_pf, 3)
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59778) & Round(Lamda_rf, 3)
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                StrTmp = TextDecoder.Decode("", 61023) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57730) & Round(tmp, 3)
                EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                ' Above the last limit, Mn becomes GetDouble(8) and control jumps to L4. tP = 0
                ' with a positive D gives an infinite ratio, which also takes this exit.
                If Lamdaw > tmp Then
                    Mn = BinaryResources.GetDouble(8)
                    EqnStr = TextDecoder.Decode("", 62107)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57979) & Round(tmp, 3) & TextDecoder.Decode("", 61493)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    GoTo L4
                End If
                ' Up to Lamda_pf, Mn = Fy*Zxx, the same value as Mp. The next two ranges use
                ' E/(D/tP) forms and are capped at Mp only when they exceed it.
                If Lamdaw <= Lamda_pf Then
                    Mn = ShapeSteel.Fy * ShapeSteel.Zxx
                    EqnStr = TextDecoder.Decode("", 62393)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60875) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57560)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    EF.Formulas.Add(TextDecoder.Decode("", 63220) & Round(Mn, 2) & TextDecoder.Decode("", 59163))
                ElseIf Lamdaw > Lamda_pf And Lamdaw <= Lamda_rf Then
                    Mn = (BinaryResources.GetDouble(980) * ShapeSteel.E / (ShapeSteel.D / ShapeSteel.tP) + ShapeSteel.Fy) * ShapeSteel.Sxx
                    EqnStr = TextDecoder.Decode("", 60932)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60875) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 63293) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61845)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    EF.Formulas.Add(TextDecoder.Decode("", 62408) & Round(Mn, 3) & TextDecoder.Decode("", 58311))
                    If Mn > Mp Then
                        Mn = Min(Mn, Mp)
                        StrTmp = TextDecoder.Decode("", 58010) & Round(Mn, 3) & " (kN.m)"
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    End If
                ElseIf Lamdaw > Lamda_rf And Lamdaw <= tmp Then
                    Mn = BinaryResources.GetDouble(429) * ShapeSteel.E * ShapeSteel.Sxx / (ShapeSteel.D / ShapeSteel.tP)
                    EqnStr = TextDecoder.Decode("", 61957)
                    StrTmp = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62549) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62174)
                    EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                    ' The EqnStr set two lines above is replaced here by a composed label, so this
                    ' later value is what the caller receives.
                    EqnStr = TextDecoder.Decode("", 58941) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57923) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61020)
                    EF.Formulas.Add(TextDecoder.Decode("", 63011) & Round(Mn, 3) & TextDecoder.Decode("", 60218))
                    If Mn > Mp Then
                        Mn = Min(Mn, Mp)
                        StrTmp = TextDecoder.Decode("", 58010) & Round(Mn, 3) & " (kN.m)"
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                    End If
                End If
            End If

            ' Type 2 starts from Mn = Mp = Fy*Zxx. It classifies the flange ratio (bf -
            ' GetDouble(11)*tw)/tf against GetDouble(974) and GetDouble(52) times Sqrt(E/Fy) into
            ' Cap_TiepDiem, reassigning it whatever the first block left there. The flange result
            ' then lowers Mn through Min.
            If ShapeSteel.Type = 2 Then
                Mn = ShapeSteel.Fy * ShapeSteel.Zxx
                Mp = Mn
                EqnStr = TextDecoder.Decode("", 57664)
                tmp = ShapeSteel.bf - BinaryResources.GetDouble(11) * ShapeSteel.tw
                Lamda_pf = BinaryResources.GetDouble(974) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                Lamda_rf = BinaryResources.GetDouble(52) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                Lamdaw = tmp / ShapeSteel.tf
                If Lamdaw <= Lamda_pf Then
                    Cap_TiepDiem = 0
                ElseIf Lamdaw > Lamda_pf And Lamdaw <= Lamda_rf Then
                    Cap_TiepDiem = 1
                ElseIf Lamdaw > Lamda_rf Then
                    Cap_TiepDiem = 2
                End If
                Dim LpBox, LbBox As Double
                Select Case Cap_TiepDiem
                    Case 1
                        ' Mn1 interpolates from Mp at Lamda_pf to Fy*Sxx, which equals Mrcb, at
                        ' Lamda_rf. For example, Mp = 100, Mrcb = 80 and Lamdaw three quarters of
                        ' the way gives 85.
                        Mn1 = Mp - (Mp - ShapeSteel.Fy * ShapeSteel.Sxx) * (Lamdaw - Lamda_pf) / (Lamda_rf - Lamda_pf)
                        StrTmp = TextDecoder.Decode("", 62517) & Round(Mn1, 3) & TextDecoder.Decode("", 62557)
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                        Mn1 = Min(Mp, Mn1)
                        If Mn1 < Mn Then
                            EqnStr = TextDecoder.Decode("", 60288)
                        End If
                        Mn = Min(Mn1, Mn)
                    Case 2
                        Dim Se As Double
                        ' be is a width built from tf, Sqrt(E/Fy) and Lamdaw. It is capped at tmp
                        ' = bf - GetDouble(11)*tw, the width the flange ratio was taken over, so
                        ' bf - be below is at least GetDouble(11)*tw.
                        Dim be As Double = BinaryResources.GetDouble(107) * ShapeSteel.tf * Sqrt(ShapeSteel.E / ShapeSteel.Fy) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(968) / Lamdaw * Sqrt(BinaryResources.GetDouble(193) / ShapeSteel.Fy))
                        be = Min(be, tmp)
                        StrTmp = TextDecoder.Decode("", 62212) & Round(be, 3) & TextDecoder.Decode("", 59422)
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                        ' IxReduce is tf*(bf - be) times (GetDouble(17)*(D - GetDouble(17)*tf))
                        ' raised to GetDouble(11). Se removes it from Ixx and divides by
                        ' GetDouble(17)*D. Mn1 = Fy*Se is then capped at Mrcb.
                        Dim IxReduce As Double = ShapeSteel.tf * (ShapeSteel.bf - be) * (BinaryResources.GetDouble(17) * (ShapeSteel.D - BinaryResources.GetDouble(17) * ShapeSteel.tf)) ^ BinaryResources.GetDouble(11)
                        StrTmp = TextDecoder.Decode("", 61956) & Round(IxReduce, 3) & TextDecoder.Decode("", 58374)
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                        Se = (ShapeSteel.Ixx - IxReduce) / (BinaryResources.GetDouble(17) * ShapeSteel.D)
                        StrTmp = TextDecoder.Decode("", 62205) & Round(Se, 3) & TextDecoder.Decode("", 62134)
                        Mn1 = ShapeSteel.Fy * Se
                        Mn1 = Min(Mn1, Mrcb)
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                        If Mn1 < Mn Then
                            EqnStr = TextDecoder.Decode("", 59510)
                        End If
                        Mn = Min(Mn1, Mn)
                    Case 0
                End Select
                ' A second classification of the same shape, on (D - GetDouble(11)*tf)/tw against
                ' GetDouble(975) and GetDouble(445) times Sqrt(E/Fy). TruongThaiGioiHan is
                ' reassigned and reused as this class.
                tmp = ShapeSteel.D - BinaryResources.GetDouble(11) * ShapeSteel.tf
                LamdaBox = tmp / ShapeSteel.tw
                Lamdaw_pw = BinaryResources.GetDouble(975) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                Lamdaw_rw = BinaryResources.GetDouble(445) * Sqrt(ShapeSteel.E / ShapeSteel.Fy)
                If LamdaBox <= Lamdaw_pw Then
                    TruongThaiGioiHan = 0
                ElseIf LamdaBox > Lamdaw_pw And LamdaBox <= Lamdaw_rw Then
                    TruongThaiGioiHan = 1
                ElseIf LamdaBox > Lamdaw_rw Then
                    TruongThaiGioiHan = 2
                End If
                Select Case TruongThaiGioiHan
                    Case 1
                        ' Mn2 interpolates from Mp at Lamdaw_pw to Mrcb at Lamdaw_rw and is capped
                        ' at Mp. It replaces Mn, together with its label, only when lower.
                        Mn2 = Mp - (Mp - Mrcb) * (LamdaBox - Lamdaw_pw) / (Lamdaw_rw - Lamdaw_pw)
                        StrTmp = TextDecoder.Decode("", 63646) & Round(Mn2, 3) & TextDecoder.Decode("", 60972)
                        EF.Formulas.Add(TextDecoder.Decode("", 63411) & StrTmp & ocr_outcome)
                        Mn2 = Min(Mn2, Mp)
                        If Mn2 < Mn Then
                            EqnStr = TextDecoder.Decode("", 59830)
                            Mn = Mn2
                        End If
                    ' Class 2 assigns Mn outright, first GetDouble(8) and then RpgBox*Fy*Sxx, so a
                    ' lower flange result from the first Select is not kept past this point. awBox
                    ' = GetDouble(11)*T*tw/(bf*tf) feeds the same Rpg form used for the other
                    ' shapes.
                    Case 2
                        Mn = BinaryResources.GetDouble(8)
                        Dim awBox As Double = BinaryResources.GetDouble(11) * ShapeSteel.T * ShapeSteel.tw / (ShapeSteel.bf * ShapeSteel.tf)
                        StrTmp = GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61496) & Round(awBox, 3) & TextDecoder.Decode("", 62178)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        Dim RpgBox As Double = BinaryResources.GetDouble(9) - awBox / (BinaryResources.GetDouble(510) + BinaryResources.GetDouble(443) * awBox) * (ShapeSteel.T / ShapeSteel.tw - BinaryResources.GetDouble(445) * Sqrt(ShapeSteel.E / ShapeSteel.Fy))
                        StrTmp = TextDecoder.Decode("", 62386) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 61679) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 60492) & Round(RpgBox, 3) & TextDecoder.Decode("", 63692)
                        EF.Formulas.Add(ocr_income & StrTmp & ocr_outcome)
                        Mn = RpgBox * ShapeSteel.Fy * ShapeSteel.Sxx
                        StrTmp = TextDecoder.Decode("", 60319) & Round(Mn, 3) & TextDecoder.Decode("", 63525)
                        EqnStr = TextDecoder.Decode("", 59586)
                    Case 0
                End Select
                ' Lateral check on LbBox = Lb*GetDouble(95) against LpBox and LrBox, both
                ' proportional to E*rY times a square root of J*A over a moment. Beyond LrBox an
                ' elastic value applies; between the limits an interpolation from Mp to
                ' GetDouble(2)*Mrcb, capped at Mp, applies. Each replaces Mn and EqnStr only when
                ' lower, and at or below LpBox Mn is left as it is.
                LpBox = BinaryResources.GetDouble(616) * ShapeSteel.E * ShapeSteel.rY * Sqrt(ShapeSteel.J * ShapeSteel.A / Mp)
                LbBox = DsgMember.Lb * BinaryResources.GetDouble(95)
                If LbBox > LpBox Then
                    Dim LrBox As Double = BinaryResources.GetDouble(11) * ShapeSteel.E * ShapeSteel.rY * Sqrt(ShapeSteel.J * ShapeSteel.A / (BinaryResources.GetDouble(2) * ShapeSteel.Fy * ShapeSteel.Sxx))
                    If LbBox > LrBox Then
                        Dim McrElastic As Double = BinaryResources.GetDouble(11) * ShapeSteel.E * DsgMember.Eccentricity * Sqrt(ShapeSteel.J * ShapeSteel.A) / (LbBox / ShapeSteel.rY)
                        If McrElastic < Mn Then
                            Mn = McrElastic
                            EqnStr = TextDecoder.Decode("", 61106)
                        End If
                    Else
                        ' This branch is reached only when LpBox < LbBox <= LrBox, so LrBox -
                        ' LpBox is positive and the fraction lies in (0, 1].
                        Dim McrInelastic As Double = DsgMember.Eccentricity * (Mp - (Mp - BinaryResources.GetDouble(2) * Mrcb) * (LbBox - LpBox) / (LrBox - LpBox))
                        McrInelastic = Min(McrInelastic, Mp)
                        If McrInelastic < Mn Then
                            Mn = McrInelastic
                            EqnStr = TextDecoder.Decode("", 60321)
                        End If
                    End If
                End If
            End If

            ' Types 5 and 6 take Mn = Fy*Sxx, equal to Mrcb, with no report line of their own.
            ' EqnStr keeps the value the caller passed in.
            If ShapeSteel.Type = 6 Or ShapeSteel.Type = 5 Then
                Mn = ShapeSteel.Fy * ShapeSteel.Sxx
            End If
' L4 is reached by falling through or by a GoTo from three places: the flange-class-0 Lb <= Lp
' case, the flange block for TruongThaiGioiHan 0, and the Type 1/9 exit. From here one report line
' and the return use whatever Mn holds.
L4:
            EF.Formulas.Add(ocr_income & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59151) & Round(Fu.Width, 3) & TextDecoder.Decode("", 59324) & Round(Mn, 2) & TextDecoder.Decode("", 63062) & Round(Fu.Width * Mn / BinaryResources.GetDouble(95), 2) & TextDecoder.Decode("", 59784))
            ' Returns Fu.Width * Mn / GetDouble(95) unrounded. The report line above shows the
            ' same expression rounded to 2 places, and Fu.Width rounded to 3.
            Return Fu.Width * Mn / BinaryResources.GetDouble(95)
        End Function
    End Class
End Module
