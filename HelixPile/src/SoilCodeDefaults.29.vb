Partial Friend Module SoilCodeDefaults
    Public Const CodeEight As Integer = 8
    Public Const FactorIndexBk As Integer = 59
    Public Const FactorIndexBl As Integer = 60
    ''' <summary>
    ''' Load type index for the FS_WA row of the AASHTO table.
    ''' </summary>
    Public Const FactorWa As Integer = 70
    ' Load type codes as SetSoilCaseLoadFactors reads them: WS ends the basic set (a > 72 is
    ' extended), SNOW and the crane dead loads as its extended branches list them, the AS1170
    ' live loads 127 to 136 and the additional AS1170 factors 173 to 177.
    Private Const WS As Integer = 72
    Private Const SNOW As Integer = 86
    Private Const CRANE_DL_P As Integer = 88
    ''' <summary>
    ''' CRANE_DL_V and CRANE_DL_P are separate load types, but both rows show FS_CRANE_DL.
    ''' </summary>
    Private Const CRANE_DL_V As Integer = 85
    Private Const LVU_DL_DIS_F1 As Integer = 127
    Private Const LVU_DL_DIS_F2 As Integer = 128
    Private Const LVU_DL_DIS_R1 As Integer = 129
    Private Const LVU_DL_DIS_R2 As Integer = 130
    Private Const LVU_DL_CON_F1 As Integer = 131
    Private Const LVU_DL_CON_F2 As Integer = 132
    Private Const LVU_DL_CON_R1 As Integer = 133
    Private Const LVU_DL_CON_R2 As Integer = 134
    Private Const LVU_DL_CON_R3 As Integer = 135
    Private Const LVU_DL_LOT As Integer = 136
    Private Const LVU_DL_FL_P1_1 As Integer = 173
    ''' <summary>
    ''' The five types from LVU_DL_FL_P1_1 to this one map, by offsets 0 to 4, to FS_Additional1
    ''' through FS_Additional5.
    ''' </summary>
    Private Const LVU_DL_FL_P3_CTMA_ As Integer = 177
    ' Rows the risk-based (LRFD) pile capacity adds to the table: the one varies-with-combination row.
    Private Const countLRFDlines As Integer = 1

    ''' <summary>
    ''' Builds the two-column label/value table that describes one soil case under the AASHTO deep
    ''' foundation method. It first counts rows in num_LVs and sizes descriptionTABLE, then fills it
    ''' in a fixed order, with ccount as the last written row. The order is: optional header rows,
    ''' an optional accidental factor row, one row per present load type with its factor, five soil
    ''' factor rows, an optional skin friction row, and either nine nominal resistance rows or one
    ''' varies-with-combination row. Sizing and filling must stay in step, or an index past the end
    ''' is hit.
    ''' </summary>
    Public Sub GenerateSoilCodeCaseTableVerticalAASHTO_DeepFND(ByRef descriptionTABLE(,) As String, ByRef var As SoilCodeCase, ByVal CalculateLoadsNow As Boolean, ByVal SoilCode As String, ByRef UserGivenLoadCase As Boolean,
                                                         ByRef GivenLoadCase As Loads.LoadGroup, ByRef StageIndex As Integer, ByRef DeepFoundationQUlt As PileResistanceFactor, ByRef StatusIndex As Integer, ByRef DcIndex As Integer, ByRef IS_FIRST_PILE_WITH_DRAG As Boolean)

        '---------------------------------------
        'Here the description table is generated
        '---------------------------------------
        Dim ccount As Integer = -1
        Dim I, num_LVs As Integer
        ' num_La is the upper bound of the load type catalog, and the three per-type arrays span 0
        ' to num_La. The fixed indices used below reach 177, so the catalog must have at least 178
        ' entries.
        Dim num_La As Integer = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
        Dim LoadTypes As Boolean() = New Boolean(num_La) {}
        Dim LoadValues As Double() = New Double(num_La) {}
        Dim DEADLOADS As Double() = New Double(num_La) {}
        ' The row budget starts at DelimiterCode (24), which covers the fixed soil factor and
        ' resistance rows. The steps below add one row for each optional row.
        num_LVs = DelimiterCode

        ' Reserves the skin friction row, which is written only when AllowFSgeoUSER is False.
        If var.AllowFSgeoUSER = False Then num_LVs = num_LVs + 1
        ' Reserves the accidental factor row, which is written only when both conditions hold.
        If var.UseCustomAccidental = True And IS_FIRST_PILE_WITH_DRAG = True Then num_LVs = num_LVs + 1

        ' A user-given load case marks every type as present and reserves one row per type, so all
        ' load type rows listed below are written. LoadValues and DEADLOADS stay zero in this
        ' case.
        If UserGivenLoadCase = True Then
            num_LVs = num_LVs + (num_La + 1)
            For I = 0 To num_La
                LoadTypes(I) = True
            Next
        Else
            ' Without a load list, no load types are marked and only the fixed rows appear.
            If GivenLoadCase.MyLoads Is Nothing = False Then
                For I = 0 To GivenLoadCase.MyLoads.Count - 1
                    ' Only loads active in this stage count. Each one adds a row to the budget
                    ' even when several share a Type, but only one row per type is written, so the
                    ' table can end with empty rows. Example: two active loads of Type 0 reserve
                    ' two rows and fill one.
                    If GivenLoadCase.MyLoads.Item(I).IsActive(StageIndex) = True Then
                        ' Type indexes the per-type arrays directly, so it must lie between 0 and
                        ' num_La.
                        LoadTypes(GivenLoadCase.MyLoads.Item(I).Type) = True
                        LoadValues(GivenLoadCase.MyLoads.Item(I).Type) += GivenLoadCase.MyLoads.Item(I).FZ(StageIndex)
                        ' For each type, LoadValues sums the raw FZ of this stage, and DEADLOADS
                        ' sums CalculateStageLoad of that FZ with factor 1.
                        DEADLOADS(GivenLoadCase.MyLoads.Item(I).Type) += GivenLoadCase.MyLoads.Item(I).CalculateStageLoad(GivenLoadCase.MyLoads.Item(I).FZ(StageIndex), var, 1, StageIndex)
                        num_LVs = num_LVs + 1
                    End If
                Next I
            End If
        End If

        ' Reserves the single row written in the risk-based branch at the end.
        If var.RiskBasedMethodForPileCapacity > 0 Then num_LVs += countLRFDlines
        ' ReDim without Preserve discards whatever the caller passed in. The first index, 0 to 2,
        ' gives three columns, of which columns 0 and 1 are filled.
        If CalculateLoadsNow = False Then
            ReDim descriptionTABLE(2, num_LVs)
        Else
            ' With CalculateLoadsNow, the table gets two extra rows and starts with three header
            ' rows: the method or load case name, the soil case name and the AASHTO factor note.
            ReDim descriptionTABLE(2, num_LVs + 2)

            ' With a single stage, SoilCode is labelled as the analysis method; otherwise the same
            ' value is labelled as the load case name. The other two header rows are identical in
            ' both branches.
            If UnitConversions.StageCount = 1 Then
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_AnalysisMethod)
                descriptionTABLE(1, ccount) = SoilCode
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_SoilCaseName)
                descriptionTABLE(1, ccount) = var.Name
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_AASHTOfactor)
                descriptionTABLE(1, ccount) = LangMngr.GetMessageByID(msgID_LoadProvidedByUser)
            Else
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_LoadCaseName)
                descriptionTABLE(1, ccount) = SoilCode
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_SoilCaseName)
                descriptionTABLE(1, ccount) = var.Name
                ccount += 1
                descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_AASHTOfactor)
                descriptionTABLE(1, ccount) = LangMngr.GetMessageByID(msgID_LoadProvidedByUser)
            End If
        End If

        ' The label gets ConfigTextTwo appended. The value is rounded to two places and followed
        ' by a note in brackets; for example, 1.234 becomes 1.23 followed by the note.
        If var.UseCustomAccidental = True And IS_FIRST_PILE_WITH_DRAG = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_EC7Factor) & GeometryHelpers.ConfigTextTwo
            descriptionTABLE(1, ccount) = CStr(Math.Round(var.AccidentalFactor, 2)) & " (" & LangMngr.GetMessageByID(msgID_LossOfFoundationMassAccountANDMasterAndSlaveDeepFoundation) & ")"
        End If

        ' Load type rows follow the order of these checks, not the type numbers, so type 3 comes
        ' before types 0, 1 and 2. Each row shows the catalog description and the factor formatted
        ' by ReturnAASHTOfactorString.
        If LoadTypes(3) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(3)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_EQ)
        End If
        If LoadTypes(0) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(0)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_DeadLoad)
        End If
        If LoadTypes(1) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(1)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_LiveLoad)
        End If
        If LoadTypes(2) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(2)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CR)
        End If
        If LoadTypes(ExcavateCaseCode) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(ExcavateCaseCode)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_DW)
        End If
        If LoadTypes(FactorDdrag) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorDdrag)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_DDRAG)
        End If
        If LoadTypes(CodeSeventeen) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CodeSeventeen)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_EH)
        End If
        If LoadTypes(FactorEl) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorEl)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_EL)
        End If
        If LoadTypes(AashtoCaseCode) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(AashtoCaseCode)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_ES)
        End If
        If LoadTypes(FactorEv) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorEv)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_EV)
        End If
        If LoadTypes(FactorPs) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorPs)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_PS)
        End If
        If LoadTypes(CodeTwentyTwo) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CodeTwentyTwo)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_SH)
        End If
        If LoadTypes(FactorBr) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorBr)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_BR)
        End If
        If LoadTypes(DelimiterCode) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(DelimiterCode)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CE)
        End If
        If LoadTypes(CanadianCaseFactorA) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CanadianCaseFactorA)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CT)
        End If
        If LoadTypes(CanadianCaseFactorB) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CanadianCaseFactorB)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CV)
        End If
        If LoadTypes(CanadianCaseFactorC) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CanadianCaseFactorC)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_FR)
        End If
        If LoadTypes(BaseColumnCount) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(BaseColumnCount)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Other)
        End If
        If LoadTypes(CanadianCaseCodeA) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CanadianCaseCodeA)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_IM)
        End If
        If LoadTypes(FactorLs) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorLs)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_LS)
        End If
        If LoadTypes(AsdModeCode42) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(AsdModeCode42)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_PL)
        End If
        If LoadTypes(AremaModeCode67) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(AremaModeCode67)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_SE)
        End If
        If LoadTypes(FactorTg) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorTg)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_TG)
        End If
        If LoadTypes(FactorTu) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorTu)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_TU)
        End If
        If LoadTypes(FactorWa) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorWa)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_WA)
        End If
        If LoadTypes(FactorWl) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(FactorWl)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_WL)
        End If
        ' WS is the last type of the basic set. SNOW and the crane types below belong to the
        ' extended set.
        If LoadTypes(WS) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(WS)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_WS)
        End If
        If LoadTypes(SNOW) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(SNOW)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_SNOW)
        End If

        If LoadTypes(CRANE_DL_P) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CRANE_DL_P)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CRANE_DL)
        End If
        If LoadTypes(CRANE_DL_V) = True Then
            ccount += 1
            descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(CRANE_DL_V)
            descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_CRANE_DL)
        End If

        ' With AS1170 factors, each AS1170 live load type shows its own factor. Otherwise every
        ' one of them shows F_LV rounded to two places.
        If var.HasAS1170Factors = True Then
            ' Loops over the consecutive types 127 to 136 and picks the matching factor for each
            ' type.
            For I = LVU_DL_DIS_F1 To LVU_DL_LOT
                If LoadTypes(I) = True Then
                    ccount += 1
                    descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(I)
                    Select Case I
                        Case LVU_DL_DIS_F1 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_FLOORS_DISTRIBUTED)
                        Case LVU_DL_DIS_F2 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER)
                        Case LVU_DL_DIS_R1 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT)
                        Case LVU_DL_DIS_R2 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_ROOFS_DISTRIBUTED_OTHER)
                        Case LVU_DL_CON_F1 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_FLOORS_CONCENTRATED)
                        Case LVU_DL_CON_F2 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC)
                        Case LVU_DL_CON_R1 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT)
                        Case LVU_DL_CON_R2 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_ROOFS_CONCENTRATED_OTHER)
                        Case LVU_DL_CON_R3 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES)
                        Case LVU_DL_LOT : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT)
                    End Select
                End If
            Next

            For I = LVU_DL_FL_P1_1 To LVU_DL_FL_P3_CTMA_
                If LoadTypes(I) = True Then
                    ccount += 1
                    descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(I)
                    ' Maps the type to its offset within the block. For example, type 175 gives
                    ' offset 2 and shows FS_Additional3.
                    Select Case I - LVU_DL_FL_P1_1
                        Case 0 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Additional1)
                        Case 1 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Additional2)
                        Case 2 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Additional3)
                        Case 3 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Additional4)
                        Case 4 : descriptionTABLE(1, ccount) = ValueRange.ReturnAASHTOfactorString(var.FS_Additional5)
                    End Select
                End If
            Next
        Else

            ' Same rows as in the AS1170 branch, but all showing F_LV. For example, an F_LV of
            ' 1.456 is shown as 1.46.
            For I = LVU_DL_DIS_F1 To LVU_DL_LOT
                If LoadTypes(I) = True Then
                    ccount += 1
                    descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(I)
                    descriptionTABLE(1, ccount) = CStr(Math.Round(var.F_LV, 2))
                End If
            Next
            For I = LVU_DL_FL_P1_1 To LVU_DL_FL_P3_CTMA_
                If LoadTypes(I) = True Then
                    ccount += 1
                    descriptionTABLE(0, ccount) = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(I)
                    descriptionTABLE(1, ccount) = CStr(Math.Round(var.F_LV, 2))
                End If
            Next
        End If

        ' These five soil factor rows are written in every case, with values shown unrounded
        ' through CStr.
        ccount += 1
        descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_ADHESIONFactor)
        descriptionTABLE(1, ccount) = CStr(var.F_ANCH_T)

        ccount += 1
        descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_BearingCapacityFactor)
        descriptionTABLE(1, ccount) = CStr(var.F_ANCH_P)

        ccount += 1
        descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_FrictionFactor)
        descriptionTABLE(1, ccount) = CStr(var.F_Fr)

        ccount += 1
        descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_PremultiplierCohesionFactor)
        descriptionTABLE(1, ccount) = CStr(var.F_C)

        ccount += 1
        descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_UndrainedShearStrengthSuFactor)
        descriptionTABLE(1, ccount) = CStr(var.F_Su)

        ' Shown only when AllowFSgeoUSER is False, matching the row reserved at the top. The value
        ' carries the F2 unit message.
        If var.AllowFSgeoUSER = False Then
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_AvgSoilSkinFriction)
            descriptionTABLE(1, ccount) = CStr(var.F_Qskin) & " " & LangMngr.GetMessageByID(msgID_Unit_F2)
        End If

        ' A zero RiskBasedMethodForPileCapacity shows fixed nominal resistances read from
        ' DeepFoundationQUlt for StatusIndex. Any other value replaces them with one row saying
        ' that the resistance varies with the load combination.
        If var.RiskBasedMethodForPileCapacity = 0 Then
            Dim Qside1, Qside2, Qside3, QsideUPL1, QsideUPL2, QsideUPL3, QsideDragShaft, QsideUPL_DragShaft, Qtip, Qtip2, Qtip3, Qtip4 As Double
            ' The first argument selects a variant from 0 to 3. Variant 2 feeds the drag rows
            ' (Qside3, QsideUPL3, Qtip4), and variant 3 feeds the master rows (QsideDragShaft,
            ' QsideUPL_DragShaft, Qtip3).
            Qside1 = DeepFoundationQUlt.Return_SideResist(0, StatusIndex, DcIndex)
            Qside2 = DeepFoundationQUlt.Return_SideResist(1, StatusIndex, DcIndex)
            QsideDragShaft = DeepFoundationQUlt.Return_SideResist(3, StatusIndex, DcIndex)
            Qside3 = DeepFoundationQUlt.Return_SideResist(2, StatusIndex, DcIndex)
            QsideUPL1 = DeepFoundationQUlt.Return_SideResistUplift(0, StatusIndex, DcIndex)
            QsideUPL2 = DeepFoundationQUlt.Return_SideResistUplift(1, StatusIndex, DcIndex)
            QsideUPL_DragShaft = DeepFoundationQUlt.Return_SideResistUplift(3, StatusIndex, DcIndex)
            QsideUPL3 = DeepFoundationQUlt.Return_SideResistUplift(2, StatusIndex, DcIndex)
            ' Unlike the side resistances, tip resistance takes no DcIndex.
            Qtip = DeepFoundationQUlt.Return_TipResist(0, StatusIndex)
            Qtip2 = DeepFoundationQUlt.Return_TipResist(1, StatusIndex)
            Qtip3 = DeepFoundationQUlt.Return_TipResist(3, StatusIndex)
            Qtip4 = DeepFoundationQUlt.Return_TipResist(2, StatusIndex)

            ' The first row is a heading whose value names the compression and tension pair that
            ' follows.
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_NominalResistance)
            descriptionTABLE(1, ccount) = LangMngr.GetMessageByID(msgID_CompressionAndTension)
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_NominalSideResistance)
            ' Each side row shows compression / uplift, each rounded to two places. For example,
            ' 123.456 and 78.9 give 123.46 / 78.9.
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qside1, 2)) & " / " & CStr(Math.Round(QsideUPL1, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_NominalSideResistanceWithNegativeSkin)
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qside2, 2)) & " / " & CStr(Math.Round(QsideUPL2, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_DragNominalSideResistance)
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qside3, 2)) & " / " & CStr(Math.Round(QsideUPL3, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_MasterNominalSideResistance)
            descriptionTABLE(1, ccount) = CStr(Math.Round(QsideDragShaft, 2)) & " / " & CStr(Math.Round(QsideUPL_DragShaft, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_NominalTipResistance)
            ' Tip rows show a single value with no uplift part.
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qtip, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_NominalTipResistanceCoupleType2)
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qtip2, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_DragNominalTipResistance)
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qtip4, 2))
            ccount += 1
            descriptionTABLE(0, ccount) = LangMngr.GetMessageByID(msgID_MasterNominalTipResistance)
            descriptionTABLE(1, ccount) = CStr(Math.Round(Qtip3, 2))
        Else
            ' This is the one row reserved by countLRFDlines.
            ccount += 1
            descriptionTABLE(0, ccount) = GeometryHelpers.ConfigTextTwo & LangMngr.GetMessageByID(msgID_NominalResistanceVariesWithLoadCombination)
            descriptionTABLE(1, ccount) = LangMngr.GetMessageByID(msgID_NCN)

        End If


    End Sub

    ''' <summary>
    ''' Copies one soil code set into Target: the name, then clones of every case, every pile
    ''' resistance case and every additional load factor. The clones are held in Target's own lists.
    ''' Existing Target objects are overwritten in place. A Nothing Target gets a new set, which
    ''' reaches the caller because Target is ByRef. Any exception is swallowed, leaving Target
    ''' copied only up to the failing step.
    ''' </summary>
    Public Sub CopySoilCode(ByRef Source As SoilCodeSet, ByRef Target As SoilCodeSet)

        Try
            Dim num_sc As Integer = Source.Cases.Count - 1, i As Integer
            Dim resistance As PileResistanceFactors
            If Target Is Nothing Then Target = New SoilCodeSet

            Target.Name = Source.Name

            ' Clearing first makes Target end with exactly Source's cases rather than appending
            ' them to its old ones.
            Target.Cases.Clear()
            For i = 0 To num_sc
                Target.Cases.Add(Source.Cases.Item(i).Clone)
            Next

            num_sc = Source.PileResistanceCases.Count - 1

            Target.PileResistanceCases.Clear()
            For Each resistance In Source.PileResistanceCases
                Target.PileResistanceCases.Add(resistance.Clone)
            Next

            ' Factors is always replaced by a new list, which is left empty when Source has none.
            Target.Factors = New List(Of AdditionalLoad)
            If Source.Factors Is Nothing = False Then
                For Each factor As AdditionalLoad In Source.Factors
                    Target.Factors.Add(factor.Clone)
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

    'copies soil codes
    Public Sub CopySoilCodes(ByRef Source() As SoilCodeSet, ByRef Target() As SoilCodeSet)
        Dim num_p As Integer, I As Integer

        Try
            ' An empty Source gives an upper bound of -1 and therefore an empty Target. A Nothing
            ' Source throws here, and the Catch leaves Target unchanged.
            num_p = Source.GetUpperBound(0)
            ' ReDim makes a fresh array of Nothing entries, so each CopySoilCode call creates a
            ' new set for its entry.
            ReDim Target(num_p)
            For I = 0 To num_p
                CopySoilCode(Source(I), Target(I))
            Next

        Catch ex As Exception

        End Try

    End Sub

    Public Sub EraseSoilCode(ByRef SC() As SoilCodeSet, ByRef I As Integer)
        Dim I1, num_p As Integer

        Try
            num_p = SC.GetUpperBound(0)

            ' Removing the last of several entries needs no shift.
            If I = num_p And num_p > 0 Then
                ReDim Preserve SC(num_p - 1)
            ElseIf num_p = 0 Then
                Erase SC
            Else
                ' Example: with entries 0 to 3 and I = 1, entry 2 is copied into entry 1 and entry
                ' 3 into entry 2. The array is then cut to entries 0 to 2.
                For I1 = I To num_p - 1
                    CopySoilCode(SC(I1 + 1), SC(I1))
                Next
                ReDim Preserve SC(num_p - 1)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Module
