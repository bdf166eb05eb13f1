Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Αποτίμηση Μεγίστων Διαγραμμάτων Μετακινήσεων, Διατμητικών Δυνάμεων και Ροπών Κάμψης
        ''' </summary>
        ''' <param name="MyStageAnalysis"></param>
        ''' <param name="myResults"></param>
        ''' <param name="XMLSave"></param>
        ''' <param name="CalcStressCheck"></param>
        ''' <param name="MyListDisplacements"></param>
        ''' <param name="RT_Wall"></param>
        ''' <param name="MSGUpdate"></param>
        ''' <param name="WallNo"></param>
        ''' <param name="StageComment"></param>
        Public Shared Sub Calculate_Menvelope(ByRef MyStageAnalysis As WallAnalysis.WallSolver, ByRef myResults As SummaryTableBuilder.DesignSection, ByRef XMLSave As Boolean, CalcStressCheck As Boolean, ByRef MyListDisplacements As List(Of StageListHelpers.StageSettings), ByRef RT_Wall As WallDesign.Wall, ByRef MSGUpdate As FileUtilities.LogFile, ByRef WallNo As Integer, ByRef StageComment As CountryLookup.ProjectModel)

            Dim ThereIsMoment As Boolean = CBool(BinaryResources.GetInt(0))

            Dim DW As Integer = Nothing
            Dim DP As Integer = Nothing
            Dim MaxRatio As Double = Nothing
            Dim MaxM_At_MaxRatio As Double = Nothing
            Dim MinRatio As Double = Nothing
            Dim MinM_At_MinRatio As Double = Nothing
            Dim WALLMd As Double = Nothing
            Dim WALLMc As Double = Nothing

            Dim DV As Integer = Nothing
            Dim DU As Integer = Nothing
            Dim NodeMaxV As Integer = Nothing
            Dim NodeMinV As Integer = Nothing
            Dim StageMaxV As Integer = Nothing
            Dim StageMinV As Integer = Nothing
            Dim MaxRatioV As Double = Nothing
            Dim MaxV_At_MaxRatioV As Double = Nothing
            Dim MinRatioV As Double = Nothing
            Dim MinV_At_MinRatioV As Double = Nothing
            Dim WALLVId As Double = Nothing
            Dim WALLVJd As Double = Nothing
            Dim RtioV As Double = Nothing
            Dim RtioVj As Double = Nothing

            MyStageAnalysis.NodeCount()

            Dim Last_Stage As Integer = myResults.GetNumberOfStages()

            MyStageAnalysis.RES.DPAIMPlus = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.dpj1 = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.ail1 = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.aifc = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.lns = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.lns1 = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.MAXM1 = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MAXM2 = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MAXV1 = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.MAXV2 = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.ajf = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.aif = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.TOTALMAXRATIO = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.UtRatio_Min_M = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.UtRatio_Min_V = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.STAGEWALLRATIO = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.STAGEWALLJ = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.STAGEWALLI = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.STAGECRITICAL = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MAXMOMENT = BinaryResources.GetInt(1)
            MyStageAnalysis.RES.MAXSHEAR = BinaryResources.GetInt(1)

            MyStageAnalysis.ForceAg = BinaryResources.GetDouble(8)
            MyStageAnalysis.ForceAh = BinaryResources.GetDouble(8)
            MyStageAnalysis.StageAi = BinaryResources.GetInt(1)
            MyStageAnalysis.StageAj = BinaryResources.GetInt(1)

            MyStageAnalysis.RES.rmax = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.Pmax = BinaryResources.GetDouble(8)

            MyStageAnalysis.RES.Rowe = BinaryResources.GetDouble(8)
            MyStageAnalysis.RES.Rowa = BinaryResources.GetDouble(8)

            Dim ms As Integer = MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

            MyStageAnalysis.RES.ail = New Double(ms) {}
            MyStageAnalysis.RES.ajl = New Double(ms) {}

            MyStageAnalysis.RES.aivm = New Double(ms) {}
            MyStageAnalysis.RES.ajvm = New Double(ms) {}

            MyStageAnalysis.RES.aivl = New Double(ms) {}
            MyStageAnalysis.RES.ajvl = New Double(ms) {}

            MyStageAnalysis.SurchargeTerms = New Double(ms) {}
            MyStageAnalysis.AtRestTerms = New Double(ms) {}

            MyStageAnalysis.RES.AIMLPLUS = New Double(Last_Stage) {}
            MyStageAnalysis.RES.AIML11 = New Double(Last_Stage) {}

            MyStageAnalysis.RES.Aiml = New Double(Last_Stage) {}
            MyStageAnalysis.RES.Ajml = New Double(Last_Stage) {}

            MyStageAnalysis.RES.PAKFAIMAX = New Double(Last_Stage) {}
            MyStageAnalysis.RES.PAKFSLIPMAX = New Double(Last_Stage) {}

            MyStageAnalysis.RES.STAGEKMIN = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGEKPAL = New Double(Last_Stage) {}

            MyStageAnalysis.RES.BMS = New Double(Last_Stage) {}
            MyStageAnalysis.RES.BVS = New Double(Last_Stage) {}

            MyStageAnalysis.RES.ROLLBACKJ = New Double(Last_Stage) {}
            MyStageAnalysis.RES.ROLLBACKI = New Double(Last_Stage) {}

            MyStageAnalysis.RES.STAGEMAXQRATIO = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGE_WALL_MRATIO = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGE_WALL_VRATIO = New Double(Last_Stage) {}

            MyStageAnalysis.RES.STAGEKPAL = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGEKMIN = New Double(Last_Stage) {}

            MyStageAnalysis.RES.STAGEMAXMLRATIO = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGEKMINMSPART3D = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGEWALLMRATIO3D = New Double(Last_Stage) {}
            MyStageAnalysis.RES.STAGEWALLJ3D = New Double(Last_Stage) {}

            For i = BinaryResources.GetInt(1) To Last_Stage

                'Stage Use True
                Dim SkipNodes As Boolean = False
                If myResults.STAT_Use Then

                    'Do not calculate  after failure stage.
                    If myResults.UseSprings And myResults.Walls(BinaryResources.GetInt(1)).Stages(i).IsWaterRise Then
                        SkipNodes = True
                    End If

                End If

                If Not SkipNodes Then
                    For k = BinaryResources.GetInt(1) To Math.Min(MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1)), MyStageAnalysis.RES.ail.GetUpperBound(BinaryResources.GetInt(1)))

                        'M and V are not defined for the current phase if M=EMPTY and V=EMPTY...
                        If MyStageAnalysis.RES.NotDefined(k, i) = False Then

                            Try
                                MyStageAnalysis.RES.ail(k) = Math.Max(MyStageAnalysis.RES.ail(k), MyStageAnalysis.RES.Moment(k, i))
                                If MyStageAnalysis.RES.ail(k) > Math.Abs(MyStageAnalysis.RES.aifc) Then
                                    MyStageAnalysis.RES.DPAIMPlus = k
                                    MyStageAnalysis.RES.aifc = -MyStageAnalysis.RES.ail(k)
                                    MyStageAnalysis.RES.lns = i
                                End If

                                MyStageAnalysis.RES.ajl(k) = Math.Min(MyStageAnalysis.RES.ajl(k), MyStageAnalysis.RES.Moment(k, i))
                                If MyStageAnalysis.RES.ajl(k) < -MyStageAnalysis.RES.ail1 Then
                                    MyStageAnalysis.RES.ail1 = -MyStageAnalysis.RES.ajl(k)
                                    MyStageAnalysis.RES.dpj1 = k
                                    MyStageAnalysis.RES.lns1 = i
                                End If


                                MyStageAnalysis.SurchargeTerms(k) = Math.Max(MyStageAnalysis.SurchargeTerms(k), MyStageAnalysis.DisplacementDx(k, i))
                                MyStageAnalysis.AtRestTerms(k) = Math.Min(MyStageAnalysis.AtRestTerms(k), MyStageAnalysis.DisplacementDx(k, i))

                                'RESULTS NEW CODE
                                If MyStageAnalysis.RES.AIMLPLUS(i) < -MyStageAnalysis.RES.Moment(k, i) Then
                                    MyStageAnalysis.RES.AIMLPLUS(i) = -MyStageAnalysis.RES.Moment(k, i)
                                End If

                                If MyStageAnalysis.RES.AIML11(i) > -MyStageAnalysis.RES.Moment(k, i) Then
                                    MyStageAnalysis.RES.AIML11(i) = -MyStageAnalysis.RES.Moment(k, i)
                                End If


                                MyStageAnalysis.RES.aivm(k) = Math.Max(MyStageAnalysis.RES.aivm(k), MyStageAnalysis.RES.ShearI(k, i))
                                MyStageAnalysis.RES.ajvm(k) = Math.Max(MyStageAnalysis.RES.ajvm(k), MyStageAnalysis.RES.ShearJ(k, i))

                                If MyStageAnalysis.RES.aif < MyStageAnalysis.RES.aivm(k) Or MyStageAnalysis.RES.aif < MyStageAnalysis.RES.ajvm(k) Then
                                    MyStageAnalysis.RES.aif = Math.Max(MyStageAnalysis.RES.aif, MyStageAnalysis.RES.ajvm(k))
                                    MyStageAnalysis.RES.aif = Math.Max(MyStageAnalysis.RES.aif, MyStageAnalysis.RES.aivm(k))
                                End If
                                MyStageAnalysis.RES.aivl(k) = Math.Min(MyStageAnalysis.RES.aivl(k), MyStageAnalysis.RES.ShearI(k, i))
                                MyStageAnalysis.RES.ajvl(k) = Math.Min(MyStageAnalysis.RES.ajvl(k), MyStageAnalysis.RES.ShearJ(k, i))

                                If MyStageAnalysis.RES.ajf > MyStageAnalysis.RES.aivl(k) Or MyStageAnalysis.RES.ajf > MyStageAnalysis.RES.ajvl(k) Then
                                    MyStageAnalysis.RES.ajf = Math.Min(MyStageAnalysis.RES.ajf, MyStageAnalysis.RES.ajvl(k))
                                    MyStageAnalysis.RES.ajf = Math.Min(MyStageAnalysis.RES.ajf, MyStageAnalysis.RES.aivl(k))
                                End If

                                MyStageAnalysis.RES.Aiml(i) = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.Aiml(i))
                                MyStageAnalysis.RES.Aiml(i) = Math.Max(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.Aiml(i))

                                MyStageAnalysis.RES.Ajml(i) = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.Ajml(i))
                                MyStageAnalysis.RES.Ajml(i) = Math.Min(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.Ajml(i))
                            Catch ex As Exception
                                If Not MseCalculator.IsEnabled Then
                                    If ThereIsMoment Then
                                        MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(921)))
                                    End If
                                End If
                            End Try
                        End If
                        'RESULTS NEW CODE
                        Try
                            If MyStageAnalysis.DisplacementDx(k, i) >= MyStageAnalysis.ForceAg Then
                                MyStageAnalysis.ForceAg = MyStageAnalysis.DisplacementDx(k, i)
                                MyStageAnalysis.StageAi = i
                            End If
                            If MyStageAnalysis.DisplacementDx(k, i) <= MyStageAnalysis.ForceAh Then
                                MyStageAnalysis.ForceAh = MyStageAnalysis.DisplacementDx(k, i)
                                MyStageAnalysis.StageAj = i
                            End If
                            'ΤΑΣΕΙΣ ΘΛΙΨΗΣ
                            MyStageAnalysis.RES.PAKFAIMAX(i) = Math.Max(MyStageAnalysis.RES.Pressure(k, i), MyStageAnalysis.RES.PAKFAIMAX(i))
                            MyStageAnalysis.RES.PAKFSLIPMAX(i) = Math.Max(MyStageAnalysis.RES.Pressure(k, i), MyStageAnalysis.RES.PAKFSLIPMAX(i))
                            MyStageAnalysis.RES.STAGEKPAL(i) = Math.Max(MyStageAnalysis.RES.T1(k, i), MyStageAnalysis.RES.STAGEKPAL(i))
                            MyStageAnalysis.RES.STAGEKMIN(i) = Math.Min(MyStageAnalysis.RES.T1(k, i), MyStageAnalysis.RES.STAGEKMIN(i))
                            MyStageAnalysis.RES.STAGEKPAL(i) = Math.Max(MyStageAnalysis.RES.T2(k, i), MyStageAnalysis.RES.STAGEKPAL(i))
                            MyStageAnalysis.RES.STAGEKMIN(i) = Math.Min(MyStageAnalysis.RES.T2(k, i), MyStageAnalysis.RES.STAGEKMIN(i))

                            ' ROLL-BACK
                            If MyStageAnalysis.RES.UseRollback And MyListDisplacements(i).IsWaterAffected Then


                                MyStageAnalysis.RES.ROLLBACKJ(i) = Math.Max(MyStageAnalysis.RES.ROLLBACKJ(i), MyStageAnalysis.RES.ROLLBACK1(k, i))
                                MyStageAnalysis.RES.ROLLBACKI(i) = Math.Max(MyStageAnalysis.RES.ROLLBACKI(i), MyStageAnalysis.RES.ROLLBACK2(k, i))

                            End If
                            '===================END OF SECTION========================

                        Catch ex As Exception
                            If Not MseCalculator.IsEnabled Then
                                If ThereIsMoment Then
                                    MsgBox(ex.ToString(), CType(BinaryResources.GetInt(1), MsgBoxStyle), ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(921)))
                                End If
                            End If
                        End Try
                    Next
                End If
                '===================END OF SECTION========================

                MyStageAnalysis.RES.Pmax = Math.Max(MyStageAnalysis.RES.Pmax, MyStageAnalysis.RES.PAKFAIMAX(i))
                MyStageAnalysis.RES.rmax = Math.Max(MyStageAnalysis.RES.rmax, MyStageAnalysis.RES.PAKFSLIPMAX(i))

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX EFFORT ACCEPTABLE AT WALL= " & MyStageAnalysis.RES.Pmax)
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX EFFORT ACCEPTABLE AT BED= " & MyStageAnalysis.RES.rmax)

                If MyStageAnalysis.RES.UseRollback And MyListDisplacements(i).IsWaterAffected Then


                    MyStageAnalysis.RES.Rowe = Math.Max(MyStageAnalysis.RES.ROLLBACKJ(i), MyStageAnalysis.RES.Rowe)
                    MyStageAnalysis.RES.Rowa = Math.Max(MyStageAnalysis.RES.ROLLBACKI(i), MyStageAnalysis.RES.Rowa)

                End If

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT= " & MyStageAnalysis.RES.AIMLPLUS(i))
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL RIGHT= " & MyStageAnalysis.RES.AIML11(i))

                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT BENDING MOMENT= " & MyStageAnalysis.RES.Aiml(i))
                MSGUpdate?.WriteMSG("Stage No. " & i & ": MAX INSIDE WALL LEFT SHEAR FORCE= " & MyStageAnalysis.RES.Ajml(i) & TextDecoder.Decode("", 61655))

            Next

            If Not myResults.MyWall(WallNo).UseRT_Wall OrElse myResults.Walls(WallNo).RTWall.Type <> BinaryResources.GetInt(25) OrElse myResults.Walls(WallNo).RTWall.LinkedWall IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Last_Stage
                    'REPORT VALUES FOR EVERY STAGE THAT THE WATER HAS RAISED.
                    If MyListDisplacements(i).IsWaterAffected Then
                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

                            If Not MyStageAnalysis.RES.NotDefined(k, i) Then
                                Dim WALLMpl As Double = Math.Max(MyStageAnalysis.RES.Moment(k, i), BinaryResources.GetDouble(8))

                                Dim WALLMjn As Double = Math.Max(-MyStageAnalysis.RES.Moment(k, i), BinaryResources.GetDouble(8))

                                WALLMd = MyStageAnalysis.RES.MDReinf(k, i)
                                WALLMc = MyStageAnalysis.RES.Mubil(k, i)

                                Dim RtioM1 As Double = BinaryResources.GetDouble(8)
                                If WALLMpl <> BinaryResources.GetDouble(8) Then
                                    If WALLMd > BinaryResources.GetDouble(8) Then
                                        RtioM1 = WALLMpl / WALLMd

                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_TwoParameterFraction("MOMENT CHECK", "Max Positive Moment", CStr(Math.Round(WALLMpl, BinaryResources.GetInt(2))) & myResults.ProjectInfo.r_formula, "", CStr(Math.Round(WALLMd, BinaryResources.GetInt(2))) & StageComment.GeneralInfo.r_formula, "", CStr(Math.Round(RtioM1, BinaryResources.GetInt(2))), "<=1.00")
                                        End If

                                    Else
                                        RtioM1 = BinaryResources.GetDouble(88) 'Θα τον θεωρήσουμε ως απείρως μεγάλο ωστε να μπορέσει να βρει όντως το σημείο (δλδ το σημείο που έχει ως αποτέλεσμα άπειρη αντοχή)
                                        'σε συνδυασμό και με την επόμενη Αν
                                    End If
                                End If

                                If RtioM1 > MaxRatio Then
                                    MaxM_At_MaxRatio = WALLMd
                                    MaxRatio = RtioM1
                                    DW = k
                                    DV = i
                                End If

                                Dim RtioM2 As Double = BinaryResources.GetDouble(8)
                                If WALLMjn <> BinaryResources.GetDouble(8) Then
                                    If WALLMc > BinaryResources.GetDouble(8) Then
                                        RtioM2 = WALLMjn / WALLMc

                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_TwoParameterFraction("MOMENT CHECK", "Max Negative Moment", CStr(Math.Round(WALLMjn, BinaryResources.GetInt(2))) & myResults.ProjectInfo.r_formula, "", CStr(Math.Round(WALLMc, BinaryResources.GetInt(2))) & StageComment.GeneralInfo.r_formula, "", CStr(Math.Round(RtioM2, BinaryResources.GetInt(2))), "<=1.00")
                                        End If
                                    Else
                                        RtioM2 = BinaryResources.GetDouble(88)
                                    End If
                                End If

                                If RtioM2 > MinRatio Then
                                    MinM_At_MinRatio = WALLMc
                                    MinRatio = RtioM2
                                    DP = k
                                    DU = i
                                End If

                                'REPORT ULTIMATE VALUES SUCH EQ. (1.9.32)
                                Try
                                    MyStageAnalysis.RES.StressCheckM(k, i) = Math.Max(Math.Abs(RtioM1), Math.Abs(RtioM2))
                                    If CalcStressCheck AndAlso MyStageAnalysis.RES.StressCheckM(k, i) > MyStageAnalysis.RES.StressCheck(k, i) Then
                                        If XMLSave Then
                                            MyStageAnalysis.RES.MyXML(k, i).Add_SimpleEqual("COMPRESSION CHECK", "Max Combined Ulimate Stress", CStr(Math.Round(MyStageAnalysis.RES.StressCheck(k, i), BinaryResources.GetInt(2))), " < ")

                                            MyStageAnalysis.RES.MyXML(k, i).Add_SimpleEqual(" = ", "Max Combined Ulimate Stress", CStr(Math.Round(MyStageAnalysis.RES.StressCheckM(k, i), BinaryResources.GetInt(2))), "<=1.00")

                                        End If
                                        MyStageAnalysis.RES.StressCheck(k, i) = MyStageAnalysis.RES.StressCheckM(k, i)


                                    End If
                                Catch ex As Exception


                                End Try

                                Try
                                    MyStageAnalysis.RES.STAGE_WALL_MRATIO(i) = Math.Max(MyStageAnalysis.RES.STAGE_WALL_MRATIO(i), MyStageAnalysis.RES.StressCheckM(k, i))
                                Catch ex As Exception

                                End Try


                                Try
                                    MyStageAnalysis.RES.STAGEMAXQRATIO(i) = Math.Max(MyStageAnalysis.RES.STAGEMAXQRATIO(i), MyStageAnalysis.RES.StressCheck(k, i))
                                Catch ex As Exception

                                End Try

                                Try
                                    If MyStageAnalysis.RES.StressCheck(k, i) > MyStageAnalysis.RES.TOTALMAXRATIO Then
                                        MyStageAnalysis.RES.TOTALMAXRATIO = Math.Max(MyStageAnalysis.RES.StressCheck(k, i), MyStageAnalysis.RES.TOTALMAXRATIO)
                                        MyStageAnalysis.RES.STAGEWALLRATIO = i
                                    End If
                                Catch ex As Exception

                                End Try


                            End If
                        Next
                    End If
                Next

            End If


            MyStageAnalysis.RES.UtRatio_Min_M = Math.Max(Math.Abs(MinRatio), Math.Abs(MaxRatio))


            If Math.Abs(MinRatio) < Math.Abs(MaxRatio) Then
                MyStageAnalysis.RES.STAGEWALLJ = DV
                MyStageAnalysis.RES.MAXMOMENT = DW
            Else
                MyStageAnalysis.RES.STAGEWALLJ = DU
                MyStageAnalysis.RES.MAXMOMENT = DP
            End If


            If MinRatio = BinaryResources.GetDouble(8) Then
                MinM_At_MinRatio = WALLMc
            End If


            If MaxRatio = BinaryResources.GetDouble(8) Then
                MaxM_At_MaxRatio = WALLMd
            End If
            MyStageAnalysis.RES.MAXM1 = MaxM_At_MaxRatio
            MyStageAnalysis.RES.MAXM2 = MinM_At_MinRatio

            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 62830) & MyStageAnalysis.RES.MAXM1)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 57620) & MyStageAnalysis.RES.MAXM2)
            '========================END OF SECTION ================================
            'ΕΛΕΓΧΟΣ ΤΟΥ ΤΟΙΧΟΥ ΓΙΑ ΤΗΝ ΔΙΑΤΜΗΤΙΚΗ ΤΟΥ ΑΝΤΟΧΗ ΚΑΙ ΤΗΝ ΔΙΑΤΜΗΤΙΚΗ ΤΟΥ ΚΑΘΙΕΡΩΣΗ
            If Not myResults.MyWall(WallNo).UseRT_Wall OrElse myResults.Walls(WallNo).RTWall.Type <> BinaryResources.GetInt(25) Then
                For i = BinaryResources.GetInt(1) To Last_Stage

                    'REPORT VALUES FOR EVERY STAGE THAT THE WATER HAS RAISED.
                    If MyListDisplacements(i).IsWaterAffected Then
                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Moment.GetUpperBound(BinaryResources.GetInt(1))

                            If Not MyStageAnalysis.RES.NotDefined(k, i) Then

                                Dim WALLVImin As Double = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.ShearJ(k, i))
                                Dim WALLVJmax As Double = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.ShearJ(k, i))
                                WALLVImin = Math.Min(BinaryResources.GetDouble(8), WALLVImin)
                                WALLVJmax = Math.Max(BinaryResources.GetDouble(8), WALLVJmax)

                                If Double.IsNaN(WALLVImin) Then
                                    WALLVImin = BinaryResources.GetDouble(8)
                                    MyStageAnalysis.RES.ShearI(k, i) = BinaryResources.GetDouble(8)
                                End If
                                If Double.IsNaN(WALLVJmax) Then
                                    WALLVJmax = BinaryResources.GetDouble(8)
                                    MyStageAnalysis.RES.ShearI(k, i) = BinaryResources.GetDouble(8)
                                End If

                                WALLVId = MyStageAnalysis.RES.Vid(k, i)
                                WALLVJd = MyStageAnalysis.RES.Vjd(k, i)

                                If WALLVImin <> BinaryResources.GetDouble(8) Then
                                    If WALLVId = BinaryResources.GetDouble(8) Then
                                        RtioV = BinaryResources.GetDouble(88)
                                    Else
                                        RtioV = Math.Abs(WALLVImin / WALLVId)
                                    End If
                                End If

                                If RtioV > MaxRatioV Then
                                    MaxV_At_MaxRatioV = WALLVId
                                    MaxRatioV = RtioV
                                    NodeMaxV = k
                                    StageMaxV = i
                                End If

                                If WALLVJmax <> BinaryResources.GetDouble(8) Then
                                    If WALLVJd = BinaryResources.GetDouble(8) Then
                                        RtioVj = BinaryResources.GetDouble(88)
                                    Else
                                        RtioVj = Math.Abs(WALLVJmax / WALLVJd)
                                    End If
                                End If
                                If RtioVj > MinRatioV Then
                                    MinV_At_MinRatioV = WALLVJd
                                    MinRatioV = RtioVj
                                    NodeMinV = k
                                    StageMinV = i
                                End If

                                '===============================
                                'REPORT ULTIMATE VALUES SUCH EQ. (1.9.32)
                                Try

                                    MyStageAnalysis.RES.StressCheckV(k, i) = Math.Max(RtioV, RtioVj)
                                Catch ex As Exception
                                    MyStageAnalysis.RES.StressCheckV(k, i) = BinaryResources.GetDouble(88)
                                End Try

                                'Report for each coupled analysis the max shear ratio
                                Try
                                    MyStageAnalysis.RES.STAGE_WALL_VRATIO(i) = Math.Max(MyStageAnalysis.RES.STAGE_WALL_VRATIO(i), MyStageAnalysis.RES.StressCheckV(k, i))

                                Catch ex As Exception

                                End Try

                            End If
                        Next
                    End If
                Next
            End If

            If myResults.Walls(WallNo).MyWall.UseRT_Wall Then

                If myResults.Walls(WallNo).RTWall.Type = BinaryResources.GetInt(25) Then
                    For i = BinaryResources.GetInt(1) To Last_Stage


                        For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.EL.GetUpperBound(BinaryResources.GetInt(1))
                            MyStageAnalysis.RES.StressCheck(k, i) = BinaryResources.GetDouble(8)
                            MyStageAnalysis.RES.StressCheckM(k, i) = BinaryResources.GetDouble(8)
                            MyStageAnalysis.RES.StressCheckV(k, i) = BinaryResources.GetDouble(8)
                        Next
                        MyStageAnalysis.RES.STAGE_WALL_VRATIO(i) = BinaryResources.GetDouble(8)

                        MyStageAnalysis.RES.STAGE_WALL_MRATIO(i) = BinaryResources.GetDouble(8)
                        MyStageAnalysis.RES.STAGEMAXQRATIO(i) = BinaryResources.GetDouble(8)


                    Next i
                    MyStageAnalysis.RES.TOTALMAXRATIO = BinaryResources.GetDouble(8)
                    MyStageAnalysis.RES.UtRatio_Min_M = BinaryResources.GetDouble(8)
                    MyStageAnalysis.RES.UtRatio_Min_V = BinaryResources.GetDouble(8)

                    myResults.Walls(WallNo).Analysis.RES.UtRatio_Min_V = BinaryResources.GetDouble(8)
                End If
            Else

                Select Case RT_Wall.WallType
                    Case BinaryResources.GetInt(3)
                        If Not RT_Wall.UseReinforcement Then
                            WallDesign.SecantPile_Wall_CheckArching(RT_Wall, myResults, MyStageAnalysis, MSGUpdate, StageComment, WallNo)
                        End If

                    Case BinaryResources.GetInt(16)
                        WallDesign.SPTC_Wall_CheckArching(RT_Wall, myResults, MyStageAnalysis, MSGUpdate, StageComment, WallNo)
                End Select

            End If


            'X-Z ΔΙΑΣΤΑΣΕΙΣ ΦΟΡΤΙΑ ΤΟΥ ΤΟΙΧΟΥ
            If MyStageAnalysis.RES.Is3D Then
                For i = BinaryResources.GetInt(1) To Last_Stage
                    For k = BinaryResources.GetInt(1) To MyStageAnalysis.RES.Nd()

                        If MyStageAnalysis.RES.STAGEMAXMLRATIO(i) < MyStageAnalysis.RES.M3D(k, i) Then MyStageAnalysis.RES.STAGEMAXMLRATIO(i) = MyStageAnalysis.RES.M3D(k, i)

                        If MyStageAnalysis.RES.STAGEKMINMSPART3D(i) > MyStageAnalysis.RES.M3D(k, i) Then MyStageAnalysis.RES.STAGEKMINMSPART3D(i) = MyStageAnalysis.RES.M3D(k, i)

                        MyStageAnalysis.RES.STAGEWALLMRATIO3D(i) = Math.Max(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.STAGEWALLMRATIO3D(i))


                        MyStageAnalysis.RES.STAGEWALLMRATIO3D(i) = Math.Max(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.STAGEWALLMRATIO3D(i))


                        MyStageAnalysis.RES.STAGEWALLJ3D(i) = Math.Min(MyStageAnalysis.RES.ShearI(k, i), MyStageAnalysis.RES.STAGEWALLJ3D(i))

                        MyStageAnalysis.RES.STAGEWALLJ3D(i) = Math.Min(MyStageAnalysis.RES.ShearJ(k, i), MyStageAnalysis.RES.STAGEWALLJ3D(i))
                    Next
                Next
            End If


            MyStageAnalysis.RES.UtRatio_Min_V = Math.Max(Math.Abs(MaxRatioV), Math.Abs(MinRatioV))

            If Math.Abs(MinRatioV) < Math.Abs(MaxRatioV) Then
                MyStageAnalysis.RES.STAGEWALLI = StageMaxV
                MyStageAnalysis.RES.MAXSHEAR = NodeMaxV
            Else
                MyStageAnalysis.RES.STAGEWALLI = StageMinV
                MyStageAnalysis.RES.MAXSHEAR = NodeMinV
            End If

            If RtioVj = BinaryResources.GetDouble(8) Then
                MinV_At_MinRatioV = WALLVJd

            End If
            If RtioV = BinaryResources.GetDouble(8) Then
                MaxV_At_MaxRatioV = WALLVId

            End If
            MyStageAnalysis.RES.MAXV1 = MaxV_At_MaxRatioV
            MyStageAnalysis.RES.MAXV2 = MinV_At_MinRatioV

            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 58646) & MyStageAnalysis.RES.MAXV1)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 59500) & MyStageAnalysis.RES.MAXV2)
            '=================================================
            myResults.MaxDemand = Math.Max(myResults.MaxDemand, MyStageAnalysis.RES.UtRatio_Min_M)
            MSGUpdate?.WriteMSG(TextDecoder.Decode("", 60974) & myResults.MaxDemand & TextDecoder.Decode("", 61655))
            '=================================================

        End Sub

    End Class

End Module
