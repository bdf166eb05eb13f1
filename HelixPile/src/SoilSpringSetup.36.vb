Option Compare Text

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Computes the Flow value of layer s from a passive coefficient, the vertical input kc and the
    ''' layer cohesion, and writes the equation steps into sbP when reporting is requested. kc is
    ''' ByVal, so replacing it below does not reach the caller. Kp_C is only read, into pp.
    ''' </summary>
    Sub SoilSpringPressuresKpBase(ByVal s As Integer, ByVal kc As Double, ByRef spG As SoilMath.SoilData2, ByRef spE As StageListHelpers.StageSettings, ByRef Kp_C As Double, ByRef bSkip_KpC As Boolean, ByRef sbP As FormulaFormatting.FractionBuilder, ByVal cuHR As Double, ByRef logC As ProjectInfoHelper.ProjectInfo2)
        Dim Kp_A, Kaq As Double
        Dim pp As Double
        ' An inactive layer skips the computation. Flow, Porosity and Pressure all get the
        ' GetDouble(8) value, and Sv records kc, so later readers of the row see consistent
        ' values.
        If spG.IsActive(s) = False Then
            spG.Flow(s) = BinaryResources.GetDouble(8)
            spG.Porosity(s) = BinaryResources.GetDouble(8)
            spG.Pressure(s) = BinaryResources.GetDouble(8)
            spG.Sv(s) = kc
        Else
            ' pp keeps its default unless the stage enables the wall term. It enters only the
            ' cohesion part of the Flow formula.
            If spE.UseWallKpC Then
                pp = Kp_C
            End If
            ' For the soil type matching GetInt(0), case 2 of the UndrainedAnalysis offset makes
            ' cuHR the vertical input used in both the report and the Flow formula.
            If spG.SoilType(s) = BinaryResources.GetInt(0) Then
                Select Case spE.UndrainedAnalysis - BinaryResources.GetInt(0)
                    Case 2
                        kc = cuHR
                End Select
            End If
            ' Kaq is (c - sin)/(c + sin), where c is GetDouble(9) and sin is the sine of
            ' VoidRatio(s). Kp_A is c divided by Kaq, so a sine equal to c gives Kaq zero and Kp_A
            ' becomes infinite in Double arithmetic.
            Kaq = (BinaryResources.GetDouble(9) - Math.Sin(spG.VoidRatio(s))) / (BinaryResources.GetDouble(9) + Math.Sin(spG.VoidRatio(s)))
            Kp_A = BinaryResources.GetDouble(9) / Kaq
            ' The report block runs only when bSkip_KpC is set and kc equals the GetDouble(8)
            ' value. The If(...,1,0) turns that comparison into an integer that is compared with
            ' GetInt(1). VB And evaluates both sides.
            If bSkip_KpC And If(kc = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                ' Both branches print the VoidRatio scaled by GetDouble(90)/GetDouble(10), then
                ' the cohesion, kc and Kp_A, each rounded. The two branches differ only in their
                ' label strings.
                If spG.SoilType(s) = BinaryResources.GetInt(0) And spE.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                    sbP.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61263) & CStr(s), CStr(Math.Round(spG.VoidRatio(s) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3))), TextDecoder.Decode("", 58295))
                    sbP.Add_SimpleEqual(TextDecoder.Decode("", 59062), TextDecoder.Decode("", 59749) & CStr(s), CStr(Math.Round(spG.Cohesion(s), BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 62180))
                    sbP.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59822), CStr(Math.Round(kc, BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 59580))
                    sbP.Add_TwoParameterFraction(TextDecoder.Decode("", 61026), TextDecoder.Decode("", 62924), TextDecoder.Decode("", 60971), "", TextDecoder.Decode("", 61026), TextDecoder.Decode("", 60208), CStr(Math.Round(Kp_A, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58061))
                Else
                    sbP.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59749) & CStr(s), CStr(Math.Round(spG.VoidRatio(s) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(3))), TextDecoder.Decode("", 58295))
                    sbP.Add_SimpleEqual(TextDecoder.Decode("", 63053), TextDecoder.Decode("", 59749) & CStr(s), CStr(Math.Round(spG.Cohesion(s), BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 62918))
                    sbP.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60248), CStr(Math.Round(kc, BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 62208))
                    sbP.Add_TwoParameterFraction(TextDecoder.Decode("", 61026), TextDecoder.Decode("", 60151), TextDecoder.Decode("", 60971), "", TextDecoder.Decode("", 61026), TextDecoder.Decode("", 60208), CStr(Math.Round(Kp_A, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58061))
                End If
            End If
            ' When PassiveMethod matches GetInt(0), the Kp_CaquotKerisel result replaces Kp_A. The
            ' Kp_A already written to the report can then differ from the one used in Flow.
            If spE.PassiveMethod = BinaryResources.GetInt(0) Then
                Kp_A = EarthPressure.Kp_CaquotKerisel(spG.VoidRatio(s), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(0) <> 0)
            End If
            ' Flow = Kp_A*kc + a*Cohesion*(Kp_A*(b + pp))^e, where a, b and e are the
            ' GetDouble(11), (9) and (17) values. The next line clamps the result from below at
            ' the GetDouble(8) value.
            spG.Flow(s) = Kp_A * kc + BinaryResources.GetDouble(11) * spG.Cohesion(s) * ((Kp_A * (BinaryResources.GetDouble(9) + pp)) ^ BinaryResources.GetDouble(17))
            spG.Flow(s) = Math.Max(BinaryResources.GetDouble(8), spG.Flow(s))
            ' This uses the same gate as the first report block. The label arrays are sized from
            ' GetInt(16) and filled only at the indices picked by GetInt. Lableb is left with no
            ' entries set, and Labp gets one entry.
            If bSkip_KpC And If(kc = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
                Dim Lablea(BinaryResources.GetInt(16) - 1), Labz(BinaryResources.GetInt(16) - 1), Lableb(BinaryResources.GetInt(16) - 1), Labp(BinaryResources.GetInt(16) - 1) As String
                Lablea(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61026)
                Labz(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60151)
                Lablea(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                Labz(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60248)
                Lablea(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62644)
                Labz(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60151)
                Lablea(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57748) & GeometryHelpers.ConfigTextSeven
                Labz(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62291)
                Lablea(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61288)
                Labp(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 62505)
                ' The undrained clay case swaps two label entries before the merged equation is
                ' emitted.
                If spG.SoilType(s) = BinaryResources.GetInt(0) And spE.UndrainedAnalysis = BinaryResources.GetInt(2) Then
                    Labz(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59822)
                    Lablea(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 62854)
                End If
                ' The merged equation shows the rounded Flow, followed by pp, Ko(s) and
                ' Pressure(s). This method never assigns Pressure for an active layer, so the
                ' report prints the value the layer already holds.
                sbP.Add_MergeGeneric(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 59422), Lableb, Lablea, Labz, Labp, CStr(Math.Round(spG.Flow(s), BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 61678))
                sbP.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 62291), CStr(Math.Round(pp, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63285))
                sbP.Add_SimpleEqual(TextDecoder.Decode("", 61026), TextDecoder.Decode("", 58085), CStr(Math.Round(spG.Ko(s), BinaryResources.GetInt(2))), TextDecoder.Decode("", 61619))
                sbP.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58085), TextDecoder.Decode("", 61026), TextDecoder.Decode("", 58085), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62568), CStr(Math.Round(spG.Pressure(s), BinaryResources.GetInt(2))), logC.Grade & TextDecoder.Decode("", 59683))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps i, shifted by GetInt(0), onto ten decoded strings and returns the chosen one
    ''' Base64-decoded as UTF-8 text. Any other i leaves bReturn empty. FromBase64String throws if
    ''' the decoded string is not valid Base64.
    ''' </summary>
    Public Function GetFlowToken(ByVal i As Integer) As String
        Dim bReturn As String = ""
        Select Case i - BinaryResources.GetInt(0)
            Case 0
                bReturn = TextDecoder.Decode("", 63481)
            Case 1
                bReturn = TextDecoder.Decode("", 63084)
            Case 2
                bReturn = TextDecoder.Decode("", 61992)
            Case 3
                bReturn = TextDecoder.Decode("", 63494)
            Case 4
                bReturn = TextDecoder.Decode("", 58097)
            Case 5
                bReturn = TextDecoder.Decode("", 62974)
            Case 6
                bReturn = TextDecoder.Decode("", 59986)
            Case 7
                bReturn = TextDecoder.Decode("", 58599)
            Case 8
                bReturn = TextDecoder.Decode("", 57542)
            Case 9
                bReturn = TextDecoder.Decode("", 59584)
        End Select
        ' An empty bReturn returns immediately, so unknown indexes never reach the Base64
        ' conversion.
        If bReturn = "" Then
            Return ""
        End If
        Return Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(bReturn))
    End Function
    ''' <summary>
    ''' Returns GetInt(1) unless AnalysisCheckEnabled is on and bt.nsd.d equals GetInt(2). In that
    ''' case it stores a new CloudServiceWrapper in bt.nsd.k and returns GetInt(2). If construction
    ''' throws, it shows a message, copies the token into SectionTitle and returns -1.
    ''' </summary>
    Public Function GetInitialStructuralCode() As Integer
        If UnitConversions.AnalysisCheckEnabled Then
            If bt.nsd.d = BinaryResources.GetInt(2) Then
                Try
                    bt.nsd.k = New DeepExCloud.CloudServiceWrapper
                    Return BinaryResources.GetInt(2)
                Catch ex As Exception
                    MsgBox(GetFlowToken(BinaryResources.GetInt(18)), CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 63020) & GetFlowToken(BinaryResources.GetInt(18)))
                    SummaryTableBuilder.SectionTitle = GetFlowToken(BinaryResources.GetInt(18))
                    Return -1
                End Try
            End If
        End If
        Return BinaryResources.GetInt(1)
    End Function
    ''' <summary>
    ''' Returns Ja on normal completion and a clone of FlowNetData when CheckDesignCodeSpecial
    ''' passes. It returns Nothing on the token-3 result, on a bt.nsd.d mismatch, on a failed later
    ''' pass, or on any exception. DesignCode, ckd and RunInitdialogOrGetZero act as outputs.
    ''' </summary>
    Public Function InitialStructuralCodeSettings(ByRef DesignCode As Integer, ByRef ckd As String, ByRef fjj As FileUtilities.LogFile, ByRef RunInitdialogOrGetZero As Boolean) As NodeTools.Node
        Dim fvs As Boolean
        Dim Ja As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
        Try
            If UnitConversions.AnalysisCheckEnabled Then
                fjj.WriteMSG(TextDecoder.Decode("", 60229))
                ' A zero bt.nsd.d is set to GetInt(2); otherwise DesignCode is taken from it.
                If bt.nsd.d = 0 Then
                    bt.nsd.d = BinaryResources.GetInt(2)
                    fjj.WriteMSG(TextDecoder.Decode("", 62475))
                Else
                    DesignCode = bt.nsd.d
                    fjj.WriteMSG(TextDecoder.Decode("", 58549))
                End If
                Dim jj As Integer = BinaryResources.GetInt(1)
                Do
                    fvs = BinaryResources.GetInt(1) <> 0
                    ' And binds tighter than Or here, so this reads DesignCode = GetInt(0) Or
                    ' (DesignCode = GetInt(3) And jj = GetInt(0)).
                    If DesignCode = BinaryResources.GetInt(0) Or DesignCode = BinaryResources.GetInt(3) And jj = BinaryResources.GetInt(0) Then
                        ckd = GetFlowToken(BinaryResources.GetInt(16))
                        fvs = BinaryResources.GetInt(0) <> 0
                    End If
                    ' fvs is reset on each pass, so token 15 replaces ckd only on a pass where the
                    ' previous condition did not clear fvs.
                    If jj > BinaryResources.GetInt(1) And If(fvs, 1, 0) = BinaryResources.GetInt(1) Then
                        ckd = GetFlowToken(BinaryResources.GetInt(15))
                    End If
                    ' If Caps Lock is on at this point, ckd is blanked before the check runs.
                    If My.Computer.Keyboard.CapsLock Then
                        ckd = ""
                    End If
                    ' CheckDesignCodeSpecial writes GetInt(2) into bt.nsd.d, and the comparisons
                    ' that follow read that value.
                    RunInitdialogOrGetZero = CheckDesignCodeSpecial(ckd, fjj)
                    If RunInitdialogOrGetZero = True Then
                        UnitConversions.ColumnFlags(BinaryResources.GetInt(3)) = RunInitdialogOrGetZero
                        Return UnitConversions.FlowNetData.Clone(BinaryResources.GetInt(1) <> 0)
                    Else
                        If bt.nsd.d <> BinaryResources.GetInt(2) Then ckd = GetFlowToken(BinaryResources.GetInt(0))
                    End If
                    If ckd = GetFlowToken(BinaryResources.GetInt(3)) Then
                        Return Nothing
                    End If
                    If bt.nsd.d <> BinaryResources.GetInt(2) Then
                        Return Nothing
                    Else
                        ' A failure on the first pass (jj = 0) retries with token 2 as ckd. A
                        ' failure on a later pass shows a message and returns Nothing.
                        If RunInitdialogOrGetZero = False Then
                            If jj = 0 Then
                                ckd = GetFlowToken(BinaryResources.GetInt(2))
                                ' Jumps straight to the counter step, bypassing no other statement
                                ' of the pass.
                                GoTo 222
                            Else
                                MsgBox(GetFlowToken(BinaryResources.GetInt(2)), CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & TextDecoder.Decode("", 61607) & GetFlowToken(BinaryResources.GetInt(17)))
                                Return Nothing
                            End If
                        End If
                    End If
222:
                    ' The loop counter starts at GetInt(1), grows by GetInt(0) and continues while
                    ' it is at most GetInt(0).
                    jj += BinaryResources.GetInt(0)
                Loop While jj <= BinaryResources.GetInt(0)
            Else
                ' With the check disabled, every flag receives the GetInt(0) <> 0 value and Ja is
                ' returned.
                RunInitdialogOrGetZero = BinaryResources.GetInt(0) <> 0
                MOD_PileSettlementAnalysis.EnableLateralPileAnalysis = BinaryResources.GetInt(0) <> 0
                UnitConversions.IsCalculationRunning = BinaryResources.GetInt(0) <> 0
                UnitConversions.ShowAxes = BinaryResources.GetInt(0) <> 0
                UnitConversions.IsAutoSave = BinaryResources.GetInt(0) <> 0
                UnitConversions.IsSnapEnabled = BinaryResources.GetInt(0) <> 0
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        ' Records the outcome in ColumnFlags(GetInt(3)) for the normal exit, matching the
        ' early-success path.
        If UnitConversions.AnalysisCheckEnabled Then UnitConversions.ColumnFlags(BinaryResources.GetInt(3)) = RunInitdialogOrGetZero
        Return Ja
    End Function
    ''' <summary>
    ''' Clears AppFlags.ocv, marks the network check and sets bt.nsd.d, then runs
    ''' AppFlags.CheckRemote with ckd, which the call can rewrite.
    ''' </summary>
    Public Function CheckDesignCodeSpecial(ByRef ckd As String, Optional ByRef fjj As FileUtilities.LogFile = Nothing) As Boolean
        Dim dePass As Boolean
        AppFlags.ocv = ""
        NetworkCheck.NetworkChecked = BinaryResources.GetInt(1) <> 0
        bt.nsd.d = BinaryResources.GetInt(2)
        If bt.nsd.d = BinaryResources.GetInt(2) Or My.Computer.Keyboard.CapsLock Then
            dePass = AppFlags.CheckRemote(BinaryResources.GetInt(0) <> 0, ckd, fjj)
            ' If ckd comes back equal to token 3, the method returns GetInt(1) <> 0 whatever the
            ' remote result was. Otherwise a pass stores an unflagged clone of FlowNetData in
            ' ReferenceOrigin before returning dePass.
            If ckd <> GetFlowToken(BinaryResources.GetInt(0)) Then
                If ckd = GetFlowToken(BinaryResources.GetInt(3)) Then
                    Return BinaryResources.GetInt(1) <> 0
                End If
                If dePass Then
                    UnitConversions.ReferenceOrigin = UnitConversions.FlowNetData.Clone(BinaryResources.GetInt(0) <> 0)
                End If
                Return dePass
            End If
            If dePass Then
                UnitConversions.ReferenceOrigin = UnitConversions.FlowNetData.Clone(BinaryResources.GetInt(0) <> 0)
            End If
            Return dePass
        Else
            ' In this branch CheckRemote has not run, so dePass still holds its Boolean default.
            If dePass Then
                UnitConversions.ReferenceOrigin = UnitConversions.FlowNetData.Clone(BinaryResources.GetInt(0) <> 0)
            End If
            Return dePass
        End If
    End Function
End Module
