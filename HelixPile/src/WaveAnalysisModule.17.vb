Partial Module WaveAnalysisModule

    Partial Public Class WaveAnalysisSettings

        ''' <summary>
        ''' Overload that walks the same threshold indices and returns the same codes as the footing
        ''' version. Water_Level takes the place of MinY_Cross and mySection.RES.x serves as the
        ''' cross position. There is no early -1 check before the report is written.
        ''' </summary>
        Function PROVERBS_METHOD(ByRef iString As Integer, ByRef p As SummaryTableBuilder.DesignSection, ByRef mySection As WallAnalysis.WallSolver,
                                 ByRef Water_Level As Double, ByRef CrestLevel As Double, ByRef Report As FormulaFormatting.FractionBuilder,
                                 ByRef level As Integer, ByRef MyList As CountryLookup.ProjectModel) As Integer

            Dim w As StageListHelpers.StageSettings = p.Stages(iString)
            Dim RightBank_Level As Double = SurfaceCalculations.Y_SurfaceNoWalls(mySection.RES.x, w)
            Dim LeftBank_Level As Double = mySection.RES.Top

            GeometryHelpers.ToRadians(Me.BETA)
            ' B, Z and LM start at 0 and are read only after Return_BermHeightAndBaseWidth runs.
            ' They sit in the argument positions of AtHeight, AtWigth and AtSpase in the other
            ' overload, so LP here is built the way DeltaX is there.
            Dim hm As Double, BermHeightAndBaseWidth As Double, B As Double, Z As Double, LM As Double
            Dim DEPTH_Left As Double, LP As Double

            'Lưu tên
            Report.Add_SimpleText(TextDecoder.Decode("", 61493))

            'Lưu tổng chiều cao sóng
            hm = Me.Hsi

            'Phân loại sóng
            BermHeightAndBaseWidth = Return_BermHeightAndBaseWidth(w, level, B,
                                Z, LM, p.ProjectInfo, iString, mySection.RES.x)

            'Tra Bảng 4-21: Xác định dạng sóng nước nông
            LP = BinaryResources.GetDouble(17) * (LM + B)

            'xác định mực nước 
            DEPTH_Left = Water_Level - SurfaceCalculations.Y_SurfaceNoWalls(Z, w)

            ' Values are rounded to GetInt(2) digits for display only; the ratios use full
            ' precision. DEPTH_Left samples Y_SurfaceNoWalls at Z, where the footing overload
            ' samples Y_SurfaceGeneral.
            Report.Add_SimpleEqual(TextDecoder.Decode("", 63437), TextDecoder.Decode("", 58695), Math.Round(DEPTH_Left, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 60693))
            Report.Add_SimpleEqual(TextDecoder.Decode("", 63437), TextDecoder.Decode("", 57706), Math.Round(BermHeightAndBaseWidth, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 60438))
            Report.Add_SimpleEqual(TextDecoder.Decode("", 57670), TextDecoder.Decode("", 63704), Math.Round(hm, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 61307))
            Report.Add_SimpleEqual(TextDecoder.Decode("", 57706), TextDecoder.Decode("", 62187), Math.Round(LM, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 61512))
            Report.Add_SimpleEqual(TextDecoder.Decode("", 57706), TextDecoder.Decode("", 61812), Math.Round(LM, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 61646))
            Report.Add_FractionTwoByOne(TextDecoder.Decode("", 57706), TextDecoder.Decode("", 62902), TextDecoder.Decode("", 57706), TextDecoder.Decode("", 62187), "",
                                        TextDecoder.Decode("", 58189), TextDecoder.Decode("", 61812), "", TextDecoder.Decode("", 58994), "", "",
                                        Math.Round(LP, BinaryResources.GetInt(2)), p.ProjectInfo.pan & TextDecoder.Decode("", 62656))

            ' Double division makes a DEPTH_Left of 0 give infinity or NaN rather than an
            ' exception. With BermHeightAndBaseWidth 2, hm 4 and DEPTH_Left 8, b_h is 0.25 and
            ' hm_d is 0.5.
            Dim b_h As Double = BermHeightAndBaseWidth / DEPTH_Left
            Dim hm_d As Double = hm / DEPTH_Left

            Report.Add_FractionSimple(TextDecoder.Decode("", 63437), TextDecoder.Decode("", 61938), "", TextDecoder.Decode("", 63437), TextDecoder.Decode("", 57706), "", "",
                                      TextDecoder.Decode("", 63437), TextDecoder.Decode("", 58695), "", "", Math.Round(b_h, BinaryResources.GetInt(2)), "")
            Report.Add_FractionSimple(TextDecoder.Decode("", 57670), TextDecoder.Decode("", 63609), "", TextDecoder.Decode("", 63437), TextDecoder.Decode("", 63704), "", "",
                                      TextDecoder.Decode("", 63437), TextDecoder.Decode("", 58695), "", "", Math.Round(hm_d, BinaryResources.GetInt(2)), "")

            ' Brealk and SlailyBreaks read the same index and so are equal. These four entries are
            ' the ones the footing overload uses, so both overloads return the same set of codes
            ' plus -1.
            Dim Brealk As Integer = BinaryResources.GetInt(18)
            Dim SlailyBreaks As Integer = BinaryResources.GetInt(18)
            Dim Broken As Integer = BinaryResources.GetInt(19)
            Dim NOBROKEN As Integer = BinaryResources.GetInt(25)

            ' At or under the index-5 limit, hm_d alone picks the code and no wave length is
            ' computed.
            If b_h <= BinaryResources.GetDouble(5) Then

                If hm_d < BinaryResources.GetDouble(103) Then
                    Report.Add_SimpleText(TextDecoder.Decode("", 59588))
                    Return Brealk
                Else
                    Report.Add_SimpleText(TextDecoder.Decode("", 58393))
                    Return Broken
                End If

            Else
                Report.Add_SimpleText(TextDecoder.Decode("", 57796))
                ' Select Case tests its Case Is clauses in order, so b_h at or above the index-247
                ' limit stops here with -1 and every smaller value reaches the wave-length call.
                Select Case b_h
                    Case Is >= BinaryResources.GetDouble(247)
                        Report.Add_SimpleText(TextDecoder.Decode("", 59734))
                        Return -1
                    Case Else
                        ' LL is used only by the B_LL branch. The call still runs for every b_h
                        ' under the index-247 limit and receives Report, so anything it adds comes
                        ' before the classification text.
                        Dim LL As Double = ReturnWaveLength(Me.WaveLengthMethod, p.ProjectInfo, Report)

                        Select Case b_h
                            Case Is < BinaryResources.GetDouble(111)
                                Report.Add_SimpleText(TextDecoder.Decode("", 61109))
                                If hm_d < BinaryResources.GetDouble(82) Then
                                    Report.Add_SimpleText(TextDecoder.Decode("", 60543))
                                    Return Brealk
                                ElseIf If(Not hm_d >= BinaryResources.GetDouble(82), 1, 0) = BinaryResources.GetInt(1) And hm_d < BinaryResources.GetDouble(111) Then
                                    Report.Add_SimpleText(TextDecoder.Decode("", 57684))
                                    Return Broken
                                Else
                                    Report.Add_SimpleText(TextDecoder.Decode("", 58877))
                                    Return -1
                                End If

                            Case Else

                                Report.Add_SimpleText(TextDecoder.Decode("", 59246))
                                If hm_d < BinaryResources.GetDouble(82) Then
                                    Report.Add_SimpleText(TextDecoder.Decode("", 59240))
                                    Return SlailyBreaks
                                ElseIf If(Not hm_d >= BinaryResources.GetDouble(82), 1, 0) = BinaryResources.GetInt(1) And hm_d < BinaryResources.GetDouble(111) Then

                                    ' B_LL is the LP span over the wave length. LP 12 and LL 48
                                    ' give 0.25, which the index-469 and index-22 limits place
                                    ' into SlailyBreaks, Broken or NOBROKEN.
                                    Dim B_LL As Double = LP / LL
                                    Report.Add_FractionSimple(TextDecoder.Decode("", 57706), TextDecoder.Decode("", 59934), "", TextDecoder.Decode("", 57706), TextDecoder.Decode("", 62902), "", "",
                                                              TextDecoder.Decode("", 63501), TextDecoder.Decode("", 58873), "", "", Math.Round(B_LL, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60594))
                                    ' The middle test below uses the same 1-or-0 against GetInt(1)
                                    ' form as the hm_d tests, so it holds only when that flag
                                    ' equals the stored integer.
                                    If B_LL <= BinaryResources.GetDouble(469) Then
                                        Report.Add_SimpleText(TextDecoder.Decode("", 58901))
                                        Return SlailyBreaks
                                    ElseIf B_LL > BinaryResources.GetDouble(469) And If(Not B_LL <= BinaryResources.GetDouble(22), 1, 0) = BinaryResources.GetInt(1) Then
                                        Report.Add_SimpleText(TextDecoder.Decode("", 57410))
                                        Return Broken
                                    ElseIf B_LL > BinaryResources.GetDouble(22) Then
                                        Report.Add_SimpleText(TextDecoder.Decode("", 63231))
                                        Return NOBROKEN
                                    End If

                                ElseIf hm_d >= BinaryResources.GetDouble(111) Then
                                    Report.Add_SimpleText(TextDecoder.Decode("", 62191))
                                    Return NOBROKEN

                                End If

                        End Select

                End Select

                ' False converts to 0 for the Integer return; execution gets here only if no inner
                ' branch returned.
                Return False

            End If

        End Function


        ''' <summary>
        ''' V is a coefficient times B times DEPTH to the PowerExponent power, times (HC / DEPTH)
        ''' raised to a second exponent. H only chooses which coefficient and second exponent apply;
        ''' it does not enter the product.
        ''' </summary>
        Public Function Qwh_Allsop(ByRef H As Double, ByRef B As Double, ByRef HC As Double,
                                   ByRef DEPTH As Double, ByRef Report As FormulaFormatting.FractionBuilder) As Double

            Dim V As Double

            ' When HC equals DEPTH the ratio term is 1, so V reduces to the coefficient times B
            ' times DEPTH to the PowerExponent power. A DEPTH of 0 makes the ratio infinite or
            ' NaN.
            If H <= BinaryResources.GetDouble(456) Then
                V = BinaryResources.GetDouble(403) * B * DEPTH ^ BinaryResources.GetDouble(PowerExponent) * (HC / DEPTH) ^ BinaryResources.GetDouble(2984)
                ' Report is optional; passing Nothing still returns V but writes no line.
                If Report IsNot Nothing Then
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 62559), TextDecoder.Decode("", 59879), TextDecoder.Decode("", 59277) & Math.Round(V, BinaryResources.GetInt(CodeFifteen)), TextDecoder.Decode("", 63455))
                End If

            Else
                V = BinaryResources.GetDouble(2985) * B * DEPTH ^ BinaryResources.GetDouble(PowerExponent) * (HC / DEPTH) ^ BinaryResources.GetDouble(2986)
                If Report IsNot Nothing Then
                    Report.Add_SimpleEqual(TextDecoder.Decode("", 62559), TextDecoder.Decode("", 59879), TextDecoder.Decode("", 58595) & Math.Round(V, BinaryResources.GetInt(CodeFifteen)), TextDecoder.Decode("", 62934))
                End If
            End If


            Return V

        End Function

        ''' <summary>
        ''' Everything is multiplied in one expression with no branch. The bracketed factor is the
        ''' index-9 value minus the relative gap |HC - Hs| / Hs, so HC 3 and Hs 2 subtract 0.5. V
        ''' changes sign once that gap exceeds the index-9 value, and an Hs of 0 gives infinity or
        ''' NaN.
        ''' </summary>
        Public Function Qwh_Cuomo_2010(ByRef Q As Double, ByRef HC As Double, ByRef Hs As Double, ByRef Tp As Double,
                                       ByRef bg As Double, ByRef d As Double, ByRef Report As FormulaFormatting.FractionBuilder) As Double

            Dim V As Double = Q * Tp * bg * (BinaryResources.GetDouble(9) - (Math.Abs(HC - Hs) / Hs)) * d ^ BinaryResources.GetDouble(108)

            If Report IsNot Nothing Then
                Report.Add_SimpleEqual(TextDecoder.Decode("", 61062), TextDecoder.Decode("", 57802), TextDecoder.Decode("", 60570) & Math.Round(V, BinaryResources.GetInt(CodeFifteen)), TextDecoder.Decode("", 61747))
            End If

            Return V

        End Function

    End Class

End Module
