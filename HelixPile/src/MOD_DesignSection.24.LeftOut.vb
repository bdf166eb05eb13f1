' Edits stage ground-surface elevations, resolves the bearing and shaft factors of safety for each
' stage, builds string tables that summarize each stage's helical analysis assumptions, and sizes
' the panels for lateral-analysis result plots. The factor routines share one order of precedence:
' a general setting floored at 1, then the stage wave value, then the stage's soil code table,
' then its user code, which wins last. A risk-based setting bypasses that chain and returns the
' reciprocal of a resistance factor. PILE_TYPE is turned into a resistance-case row by two mapping
' tables; Return_SoilCodePileType exposes that same choice to callers.
Partial Module MOD_DesignSection
    Partial Class DesignSection

#Region "Subs-and-funcs"
        ''' <summary>
        ''' Sets every left-surface point of stages n1 through n2 inclusive to elevation MyEL, which
        ''' flattens the ground line. When n1 &gt; n2 nothing changes. An exception, such as an
        ''' index past Stages, is swallowed, so earlier stages keep the new elevation and later ones
        ''' stay untouched.
        ''' </summary>
        Public Sub SetLevelSurface(ByRef MyEL As Double, ByRef nW1 As Integer, ByRef n1 As Integer, ByRef n2 As Integer)
            Try
                Dim I As Integer, j As Integer
                For I = n1 To n2
                    For j = 0 To Stages(I).LeftSurface.GetUpperBound(0)
                        Stages(I).LeftSurface(j).Y = MyEL
                    Next
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Shifts every point of the surface vertically by DZ and keeps its shape; a negative DZ
        ''' lowers it. Any exception, such as one from an unallocated array, is swallowed and the
        ''' points already moved stay moved.
        ''' </summary>
        Public Sub MoveSurfaceEL(ByRef S() As GraphDrawing2.DataPoint, ByRef DZ As Double)
            Try
                Dim I As Integer
                For I = 0 To S.GetUpperBound(0)
                    S(I).Y += DZ
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Bearing factor for helical plates in stage MyN, always read from resistance case 2
        ''' whatever the pile type.
        ''' </summary>
        Public Function Return_FS_BearingHelical(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef HA As Helical_Analysis_Settings) As Double
            Dim FS As Double
            FS = Math.Max(1, HA.FS_HelicalBearing)
            If DS.Stages(MyN).UseWave Then FS = DS.Stages(MyN).WaveValue2
            ' A risk method turns a resistance factor into an equivalent factor of safety; for
            ' example, 0.5 gives 2. This return sits outside the Try, so a failure in
            ' Return_PHI_g_ULT reaches the caller.
            If HA.RiskSettings.RiskMethod > 0 Then
                Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, -1)
            End If
            Try
                If DS.Stages(MyN).SoilCode_Use Then
                    ' GammaB is indexed by the load-combination number (RcombPiles) of the stage's
                    ' chosen code case.
                    FS = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(2).GammaB(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                End If
                ' This check runs after the soil code, so a user code overrides it.
                ' Return_TempUserCode fills the temporary set, which is then read at its first
                ' combination.
                If DS.Stages(MyN).UseMultipleCodes Then
                    Dim K As Integer = DS.Return_UserCodeIndex()
                    Dim TMP_SC As New SoilCodeDefaults.SoilCodeSet(0)
                    DS.Return_TempUserCode(MyN, K, TMP_SC)
                    FS = TMP_SC.PileResistanceCases(2).GammaB(0)
                End If
            Catch ex As Exception

            End Try
            ' Lookup failures are swallowed, so the result is the last value assigned before the
            ' failure, for example the general or wave value when the code table index is out of
            ' range.
            Return FS
        End Function

        ''' <summary>
        ''' Shaft counterpart of the helical bearing factor, always using the GammaST column of case
        ''' 2. With UseBondValue it returns the code's F_Qskin instead of the gamma.
        ''' </summary>
        Public Function Return_FS_ShaftHelical(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef UseBondValue As Boolean, ByRef HA As Helical_Analysis_Settings) As Double
            Dim FS As Double
            FS = Math.Max(1, HA.FS_HelicalShaft)
            Dim F_Skin As Double
            If DS.Stages(MyN).UseWave Then
                FS = DS.Stages(MyN).WaveValue1
            End If
            If HA.RiskSettings.RiskMethod > 0 Then
                Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, -1)
            End If
            ' F_Skin is copied after the wave override but before the code lookups, so when no
            ' code applies both return paths give the same number.
            F_Skin = FS
            Try
                If DS.Stages(MyN).SoilCode_Use Then
                    FS = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(2).GammaST(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                    F_Skin = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_Qskin
                End If
                If DS.Stages(MyN).UseMultipleCodes Then
                    Dim K As Integer = DS.Return_UserCodeIndex()
                    Dim TMP_SC As New SoilCodeDefaults.SoilCodeSet(0)
                    DS.Return_TempUserCode(MyN, K, TMP_SC)
                    FS = TMP_SC.PileResistanceCases(2).GammaST(0)
                    F_Skin = TMP_SC.Cases(0).F_Qskin
                End If
            Catch ex As Exception
            End Try
            If UseBondValue = True Then
                Return F_Skin
            Else
                Return FS
            End If
        End Function

        ''' <summary>
        ''' Bearing factor for any pile type. PILE_TYPE picks the resistance-case row (QCindex,
        ''' default 2), and SL supplies the soil type for the tip-resistance branch.
        ''' </summary>
        Public Function Return_FS_Bearing(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef PILE_TYPE As Integer, ByRef SL As EarthPressure.SoilLayer2, ByRef HA As Helical_Analysis_Settings) As Double
            Dim FS As Double
            FS = Math.Max(1, HA.FS_HelicalBearing)
            If DS.Stages(MyN).UseWave Then FS = DS.Stages(MyN).WaveValue2
            Dim QCindex As Integer = 2
            Try
                ' Unlike the helical version, this return is inside the Try, so a failure in
                ' Return_PHI_g_ULT is swallowed and FS comes back as set above.
                If HA.RiskSettings.RiskMethod > 0 Then
                    Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, -1)
                End If
                If DS.Stages(MyN).SoilCode_Use Then
                    ' When the code case carries its own risk method, that method is passed
                    ' instead of -1.
                    If SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RiskBasedMethodForPileCapacity > 0 Then
                        'risk factor already defined in the soil code
                        Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RiskBasedMethodForPileCapacity)
                    Else
                        ' First mapping table: types -1, 1, 3 and 4 go to row 1, type 2 to row 0,
                        ' types 5 and 6 to row 2; any other type keeps row 2. Type 4 shows the
                        ' difference between tables: row 1 here, row 2 in the other table.
                        If Not SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).IsActive6 Then
                            Select Case PILE_TYPE
                                Case -1, 1, 3, 4
                                    QCindex = 1
                                Case 2
                                    QCindex = 0
                                Case 5, 6
                                    QCindex = 2
                            End Select
                            FS = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(QCindex).GammaB(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                        Else
                            ' In this branch the factor is the reciprocal of a tip resistance
                            ' looked up by soil type, not a gamma. Type -1 and unlisted types stay
                            ' on row 1.
                            QCindex = 1 'SPT
                            Select Case PILE_TYPE
                                Case 1, 3
                                    QCindex = 1
                                Case 4
                                    QCindex = 2
                                Case 2
                                    QCindex = 0
                                Case 5, 6
                                    QCindex = 1
                            End Select
                            ' A zero tip resistance gives an infinite factor rather than an
                            ' exception, because Double division does not throw.
                            FS = 1 / SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Reinforcements(QCindex).Return_TipResist(SL.SoilType, QCindex)
                        End If
                    End If
                End If
                ' The user code is checked last and overrides the soil code; its own risk method
                ' returns early.
                If DS.Stages(MyN).UseMultipleCodes Then
                    Dim K As Integer = DS.Return_UserCodeIndex()
                    Dim TMP_SC As New SoilCodeDefaults.SoilCodeSet(0)
                    DS.Return_TempUserCode(MyN, K, TMP_SC)
                    If TMP_SC.Cases(0).RiskBasedMethodForPileCapacity > 0 Then
                        Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, TMP_SC.Cases(0).RiskBasedMethodForPileCapacity)
                    End If
                    ' Provisional value using the soil-code row or the default 2. Both branches
                    ' below replace it, so it survives only if a later lookup throws.
                    FS = TMP_SC.PileResistanceCases(QCindex).GammaB(0)
                    If Not TMP_SC.IsActive6 Then
                        Select Case PILE_TYPE
                            Case -1, 1, 3, 4
                                QCindex = 1
                            Case 2
                                QCindex = 0
                            Case 5, 6
                                QCindex = 2
                        End Select
                        FS = TMP_SC.PileResistanceCases(QCindex).GammaB(TMP_SC.Cases(0).RcombPiles)
                    Else
                        'AASHTO
                        QCindex = 1
                        ' Type 6 is not listed here, so it keeps row 1 and ends up on the same row
                        ' as type 5.
                        Select Case PILE_TYPE
                            Case 1, 3
                                QCindex = 1
                            Case 4
                                QCindex = 2
                            Case 2
                                QCindex = 0
                            Case 5
                                QCindex = 1
                        End Select
                        FS = 1 / TMP_SC.Reinforcements(QCindex).Return_TipResist(SL.SoilType, QCindex)
                    End If
                End If
            Catch ex As Exception
            End Try
            Return FS
        End Function

        ''' <summary>
        ''' Shaft factor for any pile type. OptIsTension selects the GammaST column when true and
        ''' GammaS otherwise, and UseBondValue returns F_Qskin instead.
        ''' </summary>
        Public Function Return_FS_Shaft(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef UseBondValue As Boolean, ByRef PILE_TYPE As Integer, ByVal OptIsTension As Boolean, ByRef HA As Helical_Analysis_Settings) As Double
            Dim QCindex As Integer
            Dim FS As Double
            FS = Math.Max(1, HA.FS_HelicalShaft)
            If DS.Stages(MyN).UseWave Then FS = DS.Stages(MyN).WaveValue1

            Dim F_Skin As Double
            F_Skin = FS
            QCindex = 2
            Try
                If HA.RiskSettings.RiskMethod > 0 Then
                    Return 1 / HA.Return_PHI_g_ULT(HA.RiskSettings, -1)
                End If
                If DS.Stages(MyN).SoilCode_Use Then
                    ' The code table is used only when IsActive6 is false. Otherwise FS and F_Skin
                    ' keep the general or wave value.
                    If Not SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).IsActive6 Then
                        Select Case PILE_TYPE
                            Case -1, 1, 3, 4
                                QCindex = 1
                            Case 2
                                QCindex = 0
                            Case 5, 6
                                QCindex = 2
                        End Select
                        If OptIsTension = False Then
                            FS = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(QCindex).GammaS(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                        Else
                            FS = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(QCindex).GammaST(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles)
                        End If
                        F_Skin = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_Qskin
                    End If
                End If
                ' From a user code, F_Qskin is taken from its first case whether or not IsActive6
                ' is set, but the gamma only when it is not.
                If DS.Stages(MyN).UseMultipleCodes Then
                    Dim K As Integer = DS.Return_UserCodeIndex()
                    Dim TMP_SC As New SoilCodeDefaults.SoilCodeSet(0)
                    DS.Return_TempUserCode(MyN, K, TMP_SC)
                    If Not TMP_SC.IsActive6 Then
                        Select Case PILE_TYPE
                            Case -1, 1, 3, 4
                                QCindex = 1
                            Case 2
                                QCindex = 0
                            Case 5, 6
                                QCindex = 2
                        End Select
                        If OptIsTension = False Then
                            FS = TMP_SC.PileResistanceCases(QCindex).GammaS(0)
                        Else
                            FS = TMP_SC.PileResistanceCases(QCindex).GammaST(0)
                        End If
                    End If
                    F_Skin = TMP_SC.Cases(0).F_Qskin
                End If
            Catch ex As Exception
            End Try
            If UseBondValue Then
                Return F_Skin
            Else
                Return FS
            End If
        End Function

        ''' <summary>
        ''' Returns the same row index the bearing routine would choose, using the same two tables
        ''' and the same precedence: user code over soil code, default 2. There is no Try here, so a
        ''' bad stage or code index throws to the caller.
        ''' </summary>
        Public Function Return_SoilCodePileType(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef PILE_TYPE As Integer) As Integer
            Dim QCindex As Integer = 2
            If DS.Stages(MyN).SoilCode_Use Then
                If Not SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).IsActive6 Then
                    Select Case PILE_TYPE
                        Case -1, 1, 3, 4
                            QCindex = 1
                        Case 2
                            QCindex = 0
                        Case 5, 6
                            QCindex = 2
                    End Select
                Else
                    QCindex = 1 'SPT
                    Select Case PILE_TYPE
                        Case 1, 3
                            QCindex = 1
                        Case 4
                            QCindex = 2
                        Case 2
                            QCindex = 0
                        Case 5, 6
                            QCindex = 1
                    End Select
                End If
            End If
            If DS.Stages(MyN).UseMultipleCodes Then
                Dim K As Integer = DS.Return_UserCodeIndex()
                Dim TMP_SC As New SoilCodeDefaults.SoilCodeSet(0)
                DS.Return_TempUserCode(MyN, K, TMP_SC)
                If Not TMP_SC.IsActive6 Then
                    Select Case PILE_TYPE
                        Case -1, 1, 3, 4
                            QCindex = 1
                        Case 2
                            QCindex = 0
                        Case 5, 6
                            QCindex = 2
                    End Select
                Else
                    QCindex = 1 'SPT
                    Select Case PILE_TYPE
                        Case 1, 3
                            QCindex = 1
                        Case 4
                            QCindex = 2
                        Case 2
                            QCindex = 0
                        Case 5
                            QCindex = 1
                    End Select
                End If
            End If
            Return QCindex
        End Function

        ''' <summary>
        ''' Regenerates plate positions on each support's pile. On Error Resume Next means a failure
        ''' on one support moves on to the next.
        ''' </summary>
        Public Sub UpdateAllPlatePositions(ByVal OptIncludeExternalRC As Boolean)
            On Error Resume Next
            For I As Integer = 0 To Supports.Count - 1
                Supports(I).MyPile.GeneratePlatePositions(OptIncludeExternalRC)
            Next
        End Sub

        ''' <summary>
        ''' Fills S as a string grid of rows and columns. Row 0 holds stage names and rows 1–9 hold
        ''' one assumption each; columns 0 and 1 hold the two-part row label and column I+2 holds
        ''' stage I. With three stages (upper bound 2), ReDim gives S(9,4), that is 10 rows by 5
        ''' columns. Numeric values become strings by implicit conversion.
        ''' </summary>
        Public Sub GenerateHelicalAnalysisAssumptionsTable(ByRef S(,) As String)
            Dim I As Integer, J As Integer, T As String
            J = Stages.GetUpperBound(0)
            ReDim S(9, J + 2)
            S(0, 0) = " "
            S(0, 1) = "Stage"

            S(1, 0) = "FS Bearing"
            S(1, 1) = "-"
            S(2, 0) = "FS Shaft"
            S(2, 1) = "-"

            S(3, 0) = "Degign"
            S(3, 1) = "Time (years)"

            S(4, 0) = "Tip"
            S(4, 1) = "Resistance"

            S(5, 0) = "Limit"
            S(5, 1) = "sigma v'"

            S(6, 0) = "Shaft"
            S(6, 1) = "Friction"

            S(7, 0) = "Shaft Friction"
            S(7, 1) = "Method"

            S(8, 0) = "Corrosion"
            S(8, 1) = "Method"

            S(9, 0) = "Plate"
            S(9, 1) = "Method"

            Dim KK As Integer
            For I = 0 To J
                KK = I + 2
                S(0, KK) = Stages(I).Name
                ' Under a soil code the factors come from load combinations, so no single number
                ' is shown.
                If Stages(I).SoilCode_Use = False Then
                    S(1, KK) = Math.Round(Stages(I).GeneralInfo.FS_HelicalBearing, 3)
                    S(2, KK) = Math.Round(Stages(I).GeneralInfo.FS_HelicalShaft, 3)
                Else
                    S(1, KK) = "Load comb."
                    S(2, KK) = "Load comb."
                End If

                If Stages(I).GeneralInfo.ExamineDesignLife = True Then
                    S(3, KK) = Stages(I).GeneralInfo.TimeDesign
                    T = "N/A"
                    ' Corrosion approach codes other than 0 and 1 are shown as "N/A".
                    Select Case Stages(I).GeneralInfo.CorrosionApproach
                        Case 0
                            T = "ICC AC355"
                        Case 1
                            T = "AASHTO(2004)"
                    End Select
                    S(8, KK) = T
                Else
                    S(3, KK) = "N/A"
                    S(8, KK) = "N/A"
                End If

                If Stages(I).GeneralInfo.IncludeTipResistance = True Then
                    S(4, KK) = "Included"
                Else
                    S(4, KK) = "Ignored"
                End If

                If Stages(I).GeneralInfo.UseLimitingEffectiveStress = True Then
                    S(5, KK) = Math.Round(Stages(I).GeneralInfo.LimitSVE, 2) & " " & MOD_3D_Project.GeneralInfo.UnitS
                Else
                    S(5, KK) = "N/A"
                End If

                If Stages(I).GeneralInfo.IncludeShaftFriction = True Then
                    S(6, KK) = "Included"
                    ' Only the first support's pile is checked, for every stage. "Soil bonds" is
                    ' shown only when the shaft is grouted, UseSoilBonds is set, and the grout
                    ' diameter exceeds Dp of the HelicalAnchors entry at the pile's Index.
                    If Supports(0).MyPile.ShaftIsGrouted = True Then
                        If Stages(I).GeneralInfo.UseSoilBonds = False Then
                            S(7, KK) = "Effective stress"
                        Else
                            If Supports(0).MyPile.ShaftGroutDiameter > ModMain.HelicalAnchors(Supports(0).MyPile.Index).Dp Then
                                S(7, KK) = "Soil bonds"
                            Else
                                S(7, KK) = "Effective stress"
                            End If
                        End If
                    Else
                        S(7, KK) = "Effective stress"
                    End If
                Else
                    S(6, KK) = "Ignored"
                    S(7, KK) = "N/A"
                End If

                T = " "
                ' Unlisted equation codes leave a single space.
                Select Case Stages(I).GeneralInfo.BearingCapEquation
                    Case 1
                        T = "Meyerhof/Hansen"
                    Case 0
                        T = "Vesic-1974"
                    Case 2
                        T = "SPT"
                    Case 3
                        T = "CPT"
                    Case 4
                        T = "Eurocode 7"
                    Case 5
                        T = "Sprangler Handy"
                    Case 6
                        T = "Brinch Hansen"
                    Case 7
                        T = "Texas Cone"
                    Case 8
                        T = "Salman 24 (rock)"
                    Case 9
                        T = "DCP (TRM)"
                    Case 10
                        T = "IS 2911 (2010)"
                End Select
                ' "+T-z" is appended only when both settlement flags are set; And evaluates both
                ' sides.
                If Stages(I).GeneralInfo.PerformSettlementAnalysis = True And Stages(I).GeneralInfo.DefineCapFromSettlement = True Then
                    T = T & "+T-z"
                End If
                S(9, KK) = T 'bearing analysis method


            Next
        End Sub
        ''' <summary>
        ''' Same grid layout, with rows 1–7 holding shaft-friction parameters. They are filled only
        ''' when shaft friction is included without soil bonds; otherwise the whole column reads
        ''' "N/A".
        ''' </summary>
        Public Sub GenerateHelicalAnalysisAssumptionsTable_EffectiveStressMethod(ByRef S(,) As String)
            Dim I As Integer, J As Integer
            J = Stages.GetUpperBound(0)
            ReDim S(7, J + 2)
            S(0, 0) = " "
            S(0, 1) = "Stage"

            S(1, 0) = "Friction"
            S(1, 1) = "on steel(%)"
            S(2, 0) = "Friction"
            S(2, 1) = "on grout (%)"
            S(3, 0) = "Adhesion factor"
            S(3, 1) = "alpha c' or Su"
            S(4, 0) = "c1_limit"
            S(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitS & ")"
            S(5, 0) = "adhesion"
            S(5, 1) = "factor at c1"
            S(6, 0) = "c2_limt"
            S(6, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitS & ")"
            S(7, 0) = "adhesion"
            S(7, 1) = "factor at c2"
            Dim KK As Integer
            For I = 0 To J
                KK = I + 2
                S(0, KK) = Stages(I).Name
                If Stages(I).GeneralInfo.IncludeShaftFriction = True And Stages(I).GeneralInfo.UseSoilBonds = False Then
                    S(1, KK) = Math.Round(Stages(I).GeneralInfo.DFRP, 2)
                    S(2, KK) = Math.Round(Stages(I).GeneralInfo.DFRC, 2)
                    If Stages(I).GeneralInfo.MyTB.Adhesion_Mode = 1 Then 'if load dependent, adhesion value is fixed
                        S(3, KK) = Math.Round(Stages(I).GeneralInfo.MyTB.Cmult, 3)
                    Else
                        S(3, KK) = "N/A"
                    End If
                    ' Mode 0 shows the two limit/factor pairs and mode 1 shows only Cmult, so any
                    ' other mode gives "N/A" in rows 3–7.
                    If Stages(I).GeneralInfo.MyTB.Adhesion_Mode <> 0 Then
                        S(4, KK) = "N/A"
                        S(5, KK) = "N/A"
                        S(6, KK) = "N/A"
                        S(7, KK) = "N/A"
                    Else
                        S(4, KK) = Math.Round(Stages(I).GeneralInfo.MyTB.Clim1, 3)
                        S(5, KK) = Math.Round(Stages(I).GeneralInfo.MyTB.aC1, 3)
                        S(6, KK) = Math.Round(Stages(I).GeneralInfo.MyTB.Clim2, 3)
                        S(7, KK) = Math.Round(Stages(I).GeneralInfo.MyTB.aC2, 3)
                    End If
                Else
                    S(1, KK) = "N/A"
                    S(2, KK) = "N/A"
                    S(3, KK) = "N/A"
                    S(4, KK) = "N/A"
                    S(5, KK) = "N/A"
                    S(6, KK) = "N/A"
                    S(7, KK) = "N/A"
                End If
            Next
        End Sub
        ''' <summary>
        ''' Copies stage MyN's left surface into parallel x and y arrays, replacing what the caller
        ''' passed. An upper bound J gives J+1 elements in each.
        ''' </summary>
        Public Sub GenerateSurfaceArray(ByRef MyN As Integer, ByRef x() As Double, ByRef y() As Double)
            Dim I As Integer, J As Integer
            J = Stages(MyN).LeftSurface.GetUpperBound(0)
            ReDim x(J), y(J)
            For I = 0 To J
                x(I) = Stages(MyN).LeftSurface(I).X
                y(I) = Stages(MyN).LeftSurface(I).Y
            Next
        End Sub
#End Region
#Region "Results"
#Region "Lateral analysis"
        ''' <summary>
        ''' iC starts at -1 and counts the selected panels, so iC+1 is the panel count; with none
        ''' selected, nothing is drawn.
        ''' </summary>
        Public Sub DrawLateralAnalysisResults(ByRef g As Graphics, ByRef MyN As Integer, ByRef SP As MOD_PileClass.Pile, ByRef MyDrawResults() As Boolean, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef OptShowAxistype As Integer)
            Dim iC As Integer = -1
            If MyDrawResults(0) = True Then iC += 1
            If MyDrawResults(6) = True Then iC += 1
            If MyDrawResults(8) = True Then iC += 1
            If MyDrawResults(9) = True Then iC += 1
            If MyDrawResults(10) = True Then iC += 1
            If MyDrawResults(42) = True Then iC += 1
            ' Flags 44 and 48 share one panel, so selecting both still adds one.
            If MyDrawResults(44) = True Or MyDrawResults(48) = True Then iC += 1
            If MyDrawResults(49) = True Then iC += 1
            If MyDrawResults(50) = True Then iC += 1
            If MyDrawResults(51) = True Then iC += 1
            If MyDrawResults(52) = True Then iC += 1
            If iC >= 0 Then
                Dim GWID As Double, GVIR As Double
                ' Panel width is the pixel span from the project's left edge to the pile, less a
                ' 150-pixel margin, floored at 100 and split evenly. For example, pile X 20, Left
                ' 0, XScale 30 gives 600-150=450; with three panels that is 150 px each and GVIR 5
                ' model units.
                GWID = (SP.MyPile.X - ProjectInfo.Left) * MyG.XScale - 150
                GWID = Math.Max(GWID, 100)
                GWID /= (iC + 1)
                GVIR = GWID / MyG.XScale
                ' Passes the width in pixels and in model units, plus the pile's result set, to
                ' the overload that does the drawing.
                DrawLateralAnalysisResults(g, MyN, SP, MyDrawResults, MyG, MyXo, MyYo, GWID, GVIR, SP.MyRes, OptShowAxistype)
            End If
        End Sub
#End Region


#End Region


    End Class

End Module
