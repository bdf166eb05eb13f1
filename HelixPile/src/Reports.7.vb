' Builds three report sections as DevExpress XtraReports through XtraReportBuilder: the
' partial-factor table of one design section, the layer table of that section's boring, and two
' property tables for every soil that any design section uses. Each function creates its own
' builder and follows the same order: an underlined title, a small gap, intro text from
' ReportContent, one or more tables, then a legend block. Table data is first written into a
' two-dimensional string array whose first index is the column and second the row, with header
' text in the first one or two rows. All data is read from shared project state (Project3D,
' SoilCodeDefaults, CountryLookup), and any exception makes a function return Nothing instead of a
' report.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Partial Module Reports
    Partial Public Class SubReport

        Public Const SECTION_TEXT_HEIGHT As Integer = 14

        ''' <summary>
        ''' Returns the design-code section for the design section at dsIndex, with one table row
        ''' per stage, or one row per default code when stage 0 is set to use multiple codes.
        ''' </summary>
        Public Shared Function designCodes(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim BIL As New XtraReportBuilder
                ' An out-of-range dsIndex throws here and ends in the Catch, so the caller
                ' receives Nothing.
                Dim DS As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections(dsIndex)
                Dim blockName As String = "DesignApproach"
                ' addLine returns the added control, and the With block gives it a 2-unit bottom
                ' border that underlines the title; the other two sections repeat this pattern.
                With BIL.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock(blockName, "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                BIL.addSpace(4)
                BIL.addLines(0, ReportContent.getBlock(blockName, "text"), SECTION_TEXT_FONT)

                '--------------------DESIGN CODES
                'Codes
                Dim uppIndex As Integer
                ' Only stage 0's UseMultipleCodes flag picks the layout. uppIndex becomes the last
                ' data-row index, so the row count follows either the number of default codes or
                ' the number of stages. An empty Stages list throws here and the section becomes
                ' Nothing.
                If DS.Stages(0).UseMultipleCodes Then
                    uppIndex = SoilCodeDefaults.ColumnList.Count - 1
                Else
                    uppIndex = DS.Stages.Count - 1
                End If

                ' Nineteen widths, one per column: 40 for the stage label, 80 for the code name,
                ' 90 for the case name, and 50 for each of the 16 factor columns. The count must
                ' match the first dimension of TXT.
                Dim ColW() As Integer = {40, 80, 90, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50, 50}
                ' Nineteen columns by uppIndex + 3 rows: two header rows, then one data row for
                ' each index 0..uppIndex. For example, three stages give uppIndex 2, rows 0..4,
                ' and data in rows 2, 3 and 4.
                Dim TXT(18, uppIndex + 2) As String
                'construct table
                TXT(0, 0) = "Stage" : TXT(0, 1) = ""
                TXT(1, 0) = "Design Code" : TXT(1, 1) = "Name"
                TXT(2, 0) = "Design Case" : TXT(2, 1) = ""
                ' Long factor labels are split across the two header rows so that each cell stays
                ' narrow, e.g. "F(tan" above "fr)".
                TXT(3, 0) = "F(tan" : TXT(3, 1) = "fr)"
                TXT(4, 0) = "F" : TXT(4, 1) = "(c')"
                TXT(5, 0) = "F" : TXT(5, 1) = "(Su)"
                TXT(6, 0) = "F" : TXT(6, 1) = "(EQ)"
                TXT(7, 0) = "F(perm" : TXT(7, 1) = "load)"
                TXT(8, 0) = "F(temp" : TXT(8, 1) = "load)"
                TXT(9, 0) = "F(perm" : TXT(9, 1) = "sup)"
                TXT(10, 0) = "F(temp" : TXT(10, 1) = "sup)"
                TXT(11, 0) = "F Earth" : TXT(11, 1) = "(Dstab)"
                TXT(12, 0) = "F Earth" : TXT(12, 1) = "(stab)"
                TXT(13, 0) = "F GWT" : TXT(13, 1) = "(Dstab)"
                TXT(14, 0) = "F GWT" : TXT(14, 1) = "(stab)"
                TXT(15, 0) = "F HYD" : TXT(15, 1) = "(Dstab)"
                TXT(16, 0) = "F HYD" : TXT(16, 1) = "(stab)"
                TXT(17, 0) = "F UPL" : TXT(17, 1) = "(Dstab)"
                TXT(18, 0) = "F UPL" : TXT(18, 1) = "(stab)"

                ' SStageNum is the index of the stage's code in SoilCodeDefaults.Columns, and
                ' uniqueCode is the index of the chosen case within that code.
                Dim SStageNum, uniqueCode As Integer
                If DS.Stages(0).UseMultipleCodes Then
                    ' Multiple-code layout: data row s + 2 shows default code s, always with its
                    ' first case, and the stage cell reads "ALL". Each factor is rounded to two
                    ' decimals and printed without padding, so 1.50 shows as "1.5".
                    For s As Integer = 0 To uppIndex
                        TXT(0, s + 2) = "ALL"
                        TXT(1, s + 2) = SoilCodeDefaults.ColumnList.Item(s).Name
                        TXT(2, s + 2) = SoilCodeDefaults.ColumnList.Item(s).Cases(0).Name
                        TXT(3, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_Fr, 2).ToString
                        TXT(4, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_C, 2).ToString
                        TXT(5, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_Su, 2).ToString
                        TXT(6, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_EQ, 2).ToString
                        TXT(7, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_LP, 2).ToString
                        TXT(8, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_LV, 2).ToString
                        TXT(9, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_ANCH_P, 2).ToString
                        TXT(10, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_ANCH_T, 2).ToString
                        TXT(11, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_DriveEarth, 2).ToString
                        TXT(12, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_RES, 2).ToString
                        TXT(13, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_WaterDR, 2).ToString
                        TXT(14, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_WaterRES, 2).ToString
                        TXT(15, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_HYDgDST, 2).ToString
                        TXT(16, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_HYDgSTAB, 2).ToString
                        TXT(17, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_gDSTAB, 2).ToString
                        TXT(18, s + 2) = Math.Round(SoilCodeDefaults.ColumnList.Item(s).Cases(0).F_gSTAB, 2).ToString
                    Next
                Else
                    ' Single-code layout: data row s + 2 describes stage s, and the stage cell
                    ' prints the zero-based index, so the first stage shows "0".
                    For s As Integer = 0 To uppIndex
                        SStageNum = DS.Stages(s).SoilCode_Index
                        uniqueCode = DS.Stages(s).SoilCode_Case
                        ' A stage that uses a code reads the case it selected. For example,
                        ' SoilCode_Index 2 with SoilCode_Case 1 fills the row from
                        ' Columns(2).Cases(1). An index outside either list throws and the whole
                        ' section becomes Nothing.
                        If DS.Stages(s).SoilCode_Use Then
                            TXT(0, s + 2) = s.ToString
                            TXT(1, s + 2) = SoilCodeDefaults.Columns(SStageNum).Name
                            ' Only this branch strips the "Comb. " prefix from the case name. The
                            ' names written in the other two branches print as stored.
                            TXT(2, s + 2) = SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).Name.Replace("Comb. ", "")
                            TXT(3, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_Fr, 2).ToString
                            TXT(4, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_C, 2).ToString
                            TXT(5, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_Su, 2).ToString
                            TXT(6, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_EQ, 2).ToString
                            TXT(7, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_LP, 2).ToString
                            TXT(8, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_LV, 2).ToString
                            TXT(9, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_ANCH_P, 2).ToString
                            TXT(10, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_ANCH_T, 2).ToString
                            TXT(11, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_DriveEarth, 2).ToString
                            TXT(12, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_RES, 2).ToString
                            TXT(13, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_WaterDR, 2).ToString
                            TXT(14, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_WaterRES, 2).ToString
                            TXT(15, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_HYDgDST, 2).ToString
                            TXT(16, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_HYDgSTAB, 2).ToString
                            TXT(17, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_gDSTAB, 2).ToString
                            TXT(18, s + 2) = Math.Round(SoilCodeDefaults.Columns(SStageNum).Cases(uniqueCode).F_gSTAB, 2).ToString
                        Else
                            ' A stage that doesn't use a code still gets a full row, taken from
                            ' the first case of the first code, so every stage has a row and the
                            ' table has no blank rows.
                            TXT(0, s + 2) = s.ToString
                            TXT(1, s + 2) = SoilCodeDefaults.Columns(0).Name
                            TXT(2, s + 2) = SoilCodeDefaults.Columns(0).Cases(0).Name
                            TXT(3, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_Fr, 2).ToString
                            TXT(4, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_C, 2).ToString
                            TXT(5, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_Su, 2).ToString
                            TXT(6, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_EQ, 2).ToString
                            TXT(7, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_LP, 2).ToString
                            TXT(8, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_LV, 2).ToString
                            TXT(9, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_ANCH_P, 2).ToString
                            TXT(10, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_ANCH_T, 2).ToString
                            TXT(11, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_DriveEarth, 2).ToString
                            TXT(12, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_RES, 2).ToString
                            TXT(13, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_WaterDR, 2).ToString
                            TXT(14, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_WaterRES, 2).ToString
                            TXT(15, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_HYDgDST, 2).ToString
                            TXT(16, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_HYDgSTAB, 2).ToString
                            TXT(17, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_gDSTAB, 2).ToString
                            TXT(18, s + 2) = Math.Round(SoilCodeDefaults.Columns(0).Cases(0).F_gSTAB, 2).ToString
                        End If

                    Next
                End If
                BIL.addSpace(4)
                ' The whole array is passed in column-first order, together with the widths and a
                ' border on all four sides of the cells.
                BIL.addTable(0, ColW, TXT, BorderSide.Left Or BorderSide.Right Or BorderSide.Top Or BorderSide.Bottom, TABLE_FONT2, 2, True)

                ' The legend follows the table, so it sits directly under the factors it explains.
                BIL.addLines(0, ReportContent.getBlock(blockName, "legend"), SECTION_TEXT_FONT)
                Return BIL.getReport
            Catch ex As Exception
                ' Every failure inside the section, such as a bad index or missing data, is
                ' swallowed here. The caller gets no report and no error detail.
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Returns the soil-type section: for the boring of design section dsIndex, one row per
        ''' layer with its top elevation, soil name, OCR and Ko.
        ''' </summary>
        Public Shared Function soilTypes(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim BIL As New XtraReportBuilder
                Dim SBC As List(Of BoringHelpers.Boring) = MOD_3D_Project.Project3D.Borings
                Dim BBt As Integer = SBC.Count - 1
                With BIL.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SoilTypes", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                BIL.addSpace(4)
                BIL.addLines(0, ReportContent.getBlock("SoilTypes", "text"), SECTION_TEXT_FONT)
                ' The start and end bounds are both the section's BoringIndex, read from
                ' CountryLookup.DesignSections, so the loop runs once and prints only that boring.
                For b As Integer = CountryLookup.DesignSections(dsIndex).BoringIndex To CountryLookup.DesignSections(dsIndex).BoringIndex

                    Dim NL As Integer = SBC(b).Nlayers
                    ' Column widths in the order elevation, soil type, OCR and Ko.
                    Dim BoreTestTable(3) As Integer
                    BoreTestTable(0) = 80
                    BoreTestTable(1) = 80
                    BoreTestTable(2) = 60
                    BoreTestTable(3) = 60

                    ' Row 0 holds the headers and rows 1..NL hold the layers, so the boring's
                    ' per-layer arrays are read with 1-based indices. For example, NL = 3 fills
                    ' rows 1, 2 and 3.
                    Dim TXTTT(4, NL) As String
                    TXTTT(0, 0) = "Top elev."
                    TXTTT(1, 0) = "Soil type"
                    TXTTT(2, 0) = "OCR"
                    TXTTT(3, 0) = "Ko"

                    ' Layer j goes to row j. The soil name comes indirectly: MyLayerIndex(j) picks
                    ' the Sleeves entry whose Name is printed. When NL is 0, the loop is skipped
                    ' and only the header row is filled.
                    For j As Integer = 1 To NL
                        TXTTT(0, j) = Math.Round(SBC(b).EL(j), 2).ToString
                        TXTTT(1, j) = MOD_3D_Project.Project3D.Sleeves(SBC(b).MyLayerIndex(j)).Name
                        TXTTT(2, j) = Math.Round(SBC(b).OCR(j), 2).ToString
                        TXTTT(3, j) = Math.Round(SBC(b).Ko(j), 2).ToString
                    Next
                    'BoreTestTable
                    BIL.addTable(0, lstr(376) & SBC(b).Name & ", " & lstr(377) & "(" & SBC(b).X.ToString & ", " & SBC(b).Y.ToString & ")",
                                          BoreTestTable, TXTTT,
                                          BorderSide.Left Or BorderSide.Right Or BorderSide.Top Or BorderSide.Bottom, SECTION_TEXT_FONT, Drawing.Color.Black, Drawing.Color.White, Drawing.Color.White, 1, Drawing.Color.LightCyan, True)
                    ' The legend is added inside the loop, so it would follow each boring's table.
                    ' With the single pass above, it appears once.
                    BIL.addLines(0, ReportContent.getBlock("SoilTypes", "legend"), SECTION_TEXT_FONT)
                Next
                ' getReport hands back everything the builder collected, in the order it was
                ' added.
                Return BIL.getReport
            Catch ex As Exception


                ' Any exception, such as a BoringIndex outside the Borings list, leaves this
                ' section as Nothing.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the soil-layer section: two tables of properties, each with one row per soil
        ''' used in any design section, followed by a legend.
        ''' </summary>
        Public Shared Function soilLayers() As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim BIL As New XtraReportBuilder
                Dim BBt As Integer = MOD_3D_Project.Project3D.Sleeves.Count - 1
                With BIL.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SoilLayers", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                BIL.addSpace(4)
                BIL.addLines(0, ReportContent.getBlock("SoilLayers", "text"), SECTION_TEXT_FONT)
                Dim DS() As SummaryTableBuilder.DesignSection = MOD_3D_Project.Project3D.DesignSections
                Dim usedLayers() As Integer
                ' Fills usedLayers with Sleeves indices, so soils that no design section uses are
                ' left out. If usedLayers stays Nothing, GetUpperBound below throws and the
                ' section becomes Nothing.
                MODsoils.UsedSoilsInAllDesignSections(DS, MOD_3D_Project.Project3D.Borings, usedLayers)
                ' This replaces the value set from Sleeves.Count, so row counts follow the used
                ' soils only. For example, four used soils give BBt = 3 and data rows 2..5.
                BBt = usedLayers.GetUpperBound(0)
                ' Seventeen widths for the first table, one per column from Name to Color.
                Dim SoilLayerTable(16) As Integer
                SoilLayerTable(0) = 65
                SoilLayerTable(1) = 46
                SoilLayerTable(2) = 46
                SoilLayerTable(3) = 33
                SoilLayerTable(4) = 33
                SoilLayerTable(5) = 33
                SoilLayerTable(6) = 33
                SoilLayerTable(7) = 33
                SoilLayerTable(8) = 43
                SoilLayerTable(9) = 43
                SoilLayerTable(10) = 33
                SoilLayerTable(11) = 33
                SoilLayerTable(12) = 33
                SoilLayerTable(13) = 33
                SoilLayerTable(14) = 30
                SoilLayerTable(15) = 40
                SoilLayerTable(16) = 32

                ' Seventeen columns by BBt + 3 rows: a header row of names, a row of units, then
                ' one row per used soil.
                Dim TXTTT(16, BBt + 2) As String
                Dim TableName As XRTable
                TXTTT(0, 0) = "Name"
                TXTTT(1, 0) = "g tot"
                TXTTT(2, 0) = "g dry"
                TXTTT(3, 0) = "Frict"
                TXTTT(4, 0) = "C'"
                TXTTT(5, 0) = "Su"
                TXTTT(6, 0) = "FRp"
                TXTTT(7, 0) = "FRcv"
                TXTTT(8, 0) = "Eload"
                TXTTT(9, 0) = "rEur"
                TXTTT(10, 0) = "kAp"
                TXTTT(11, 0) = "kPp"
                TXTTT(12, 0) = "kAcv"
                TXTTT(13, 0) = "kPcv"
                TXTTT(14, 0) = "Vary"
                TXTTT(15, 0) = "Spring"
                TXTTT(16, 0) = "Color"

                TXTTT(0, 1) = " "
                ' Unit labels come from the project's GeneralInfo unit strings, wrapped in
                ' parentheses. Angle columns use a fixed "(deg)" label instead.
                TXTTT(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")"
                TXTTT(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")"
                TXTTT(3, 1) = "(deg)"
                TXTTT(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")"
                TXTTT(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")"
                TXTTT(6, 1) = "(deg)"
                TXTTT(7, 1) = "(deg)"
                TXTTT(8, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitS & ")"
                TXTTT(9, 1) = " "
                TXTTT(10, 1) = "NL"
                TXTTT(11, 1) = "NL"
                TXTTT(12, 1) = "NL"
                TXTTT(13, 1) = "NL"
                TXTTT(14, 1) = ""
                TXTTT(15, 1) = "Model"
                TXTTT(16, 1) = ""

                Dim s As Integer
                ' Data row Is0 + 2 shows soil usedLayers(Is0), so rows keep the order of
                ' usedLayers.
                For Is0 As Integer = 0 To BBt
                    s = usedLayers(Is0)
                    TXTTT(0, Is0 + 2) = MOD_3D_Project.Project3D.Sleeves(s).Name
                    TXTTT(1, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).UnitWeightTotal, 2).ToString
                    TXTTT(2, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).UnitWeightDry, 2).ToString
                    TXTTT(3, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).FrictionAngle, 2).ToString
                    TXTTT(4, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).Cohesion, 2).ToString
                    ' Undrained strength, peak friction and constant-volume friction are printed
                    ' only for CLAY soils. All other soil types show "N/A".
                    If MOD_3D_Project.Project3D.Sleeves(s).SoilType = MODsoils.SoilType.CLAY Then
                        TXTTT(5, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).UndrainedShearStrength, 2).ToString
                        TXTTT(6, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).FRpeak, 2).ToString
                        TXTTT(7, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).ConstantVolumeFrictionAngle, 2).ToString
                    Else
                        TXTTT(5, Is0 + 2) = "N/A"
                        TXTTT(6, Is0 + 2) = "N/A"
                        TXTTT(7, Is0 + 2) = "N/A"
                    End If

                    TXTTT(8, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).ElasticModulus, 2).ToString
                    TXTTT(9, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).EurRatio, 2).ToString
                    TXTTT(10, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).RankineActiveCoefficient, 2).ToString
                    TXTTT(11, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).RankinePassiveCoefficient, 2).ToString
                    ' The constant-volume earth-pressure coefficients follow the same rule: values
                    ' for CLAY, "N/A" otherwise.
                    If MOD_3D_Project.Project3D.Sleeves(s).SoilType = MODsoils.SoilType.CLAY Then
                        TXTTT(12, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).ActiveCoefficientCv, 2).ToString
                        TXTTT(13, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).PassiveCoefficientCv, 2).ToString
                    Else
                        TXTTT(12, Is0 + 2) = "N/A"
                        TXTTT(13, Is0 + 2) = "N/A"
                    End If
                    TXTTT(14, Is0 + 2) = MOD_3D_Project.Project3D.Sleeves(s).UseInVariation.ToString
                    ' Model values map to the labels of the models enum below. A value outside
                    ' those four cases leaves this cell unset.
                    Select Case MOD_3D_Project.Project3D.Sleeves(s).Model
                        Case models.Linear : TXTTT(15, Is0 + 2) = "Linear"
                        Case models.EXP : TXTTT(15, Is0 + 2) = "EXP"
                        Case models.SUB : TXTTT(15, Is0 + 2) = "SUB"
                        Case models.simc : TXTTT(15, Is0 + 2) = "SIMC"
                    End Select
                    ' The color column gets no text. It is filled after the table is built by
                    ' setting each cell's background.
                    TXTTT(16, Is0 + 2) = ""
                Next

                BIL.addSpace(4)
                ' The returned XRTable is kept so that its cells can be changed after they exist.
                TableName = BIL.addTable(0, SoilLayerTable, TXTTT, BorderSide.Left Or BorderSide.Right Or BorderSide.Top Or BorderSide.Bottom, TABLE_FONT, 2, True)
                ' Table row r shows usedLayers(r - 2), matching the +2 offset used when the rows
                ' were filled. For example, row 2 is colored with the first used soil's Color.
                For row As Integer = 2 To BBt + 2
                    TableName.Rows(row).Cells(16).BackColor = MOD_3D_Project.Project3D.Sleeves(usedLayers(row - 2)).Color
                Next
                BIL.addSpace(2)
                ' Shrinks the width array to 12 entries for the second table. Every entry is then
                ' reassigned: 65 for the name and 45 for each of the other 11 columns.
                ReDim Preserve SoilLayerTable(11)
                SoilLayerTable(0) = 65
                SoilLayerTable(1) = 45
                SoilLayerTable(2) = 45
                SoilLayerTable(3) = 45
                SoilLayerTable(4) = 45
                SoilLayerTable(5) = 45
                SoilLayerTable(6) = 45
                SoilLayerTable(7) = 45
                SoilLayerTable(8) = 45
                SoilLayerTable(9) = 45
                SoilLayerTable(10) = 45
                SoilLayerTable(11) = 45

                ' ReDim without Preserve allocates a new, empty array for the second table. The
                ' first table's array object is not changed by this.
                ReDim TXTTT(11, BBt + 2)
                TXTTT(0, 0) = "Name"
                TXTTT(1, 0) = "Poisson"
                TXTTT(2, 0) = "Min Ka"
                TXTTT(3, 0) = "Min sh"
                TXTTT(4, 0) = "ko.NC"
                TXTTT(5, 0) = "nOCR"
                TXTTT(6, 0) = "aH.EXP"
                TXTTT(7, 0) = "aV.EXP"
                TXTTT(8, 0) = "qSkin"
                TXTTT(9, 0) = "qNails"
                TXTTT(10, 0) = "kS.nails"
                TXTTT(11, 0) = "PL"


                TXTTT(0, 1) = " "
                TXTTT(1, 1) = "v"
                TXTTT(2, 1) = "(clays)"
                TXTTT(3, 1) = "(clays)"
                TXTTT(4, 1) = "-"
                TXTTT(5, 1) = "-"
                TXTTT(6, 1) = "(0 to 1)"
                TXTTT(7, 1) = "(0 to 1)"
                TXTTT(8, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")"
                TXTTT(9, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")"
                TXTTT(10, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & "/" & MOD_3D_Project.GeneralInfo.UnitL & "3)"
                TXTTT(11, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitE & ")"

                For Is0 As Integer = 0 To BBt
                    s = usedLayers(Is0)
                    TXTTT(0, Is0 + 2) = MOD_3D_Project.Project3D.Sleeves(s).Name
                    TXTTT(1, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).PoissonRatio, 2).ToString
                    If MOD_3D_Project.Project3D.Sleeves(s).SoilType = MODsoils.SoilType.CLAY Then
                        ' The minimum Ka and minimum sh columns apply to clays only and are
                        ' rounded to three decimals. Other soil types show "-".
                        TXTTT(2, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).MinK, 3).ToString
                        TXTTT(3, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).MinSh, 3).ToString
                    Else
                        TXTTT(2, Is0 + 2) = "-"
                        TXTTT(3, Is0 + 2) = "-"
                    End If

                    TXTTT(4, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).KoNormallyConsolidated, 3).ToString
                    TXTTT(5, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).NormalisedOcr, 2).ToString
                    ' The horizontal and vertical exponent coefficients are printed only for the
                    ' EXP model. All other models show "-".
                    If MOD_3D_Project.Project3D.Sleeves(s).Model = models.EXP Then
                        TXTTT(6, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).Coefh, 3).ToString
                        TXTTT(7, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).Coefv, 3).ToString
                    Else
                        TXTTT(6, Is0 + 2) = "-"
                        TXTTT(7, Is0 + 2) = "-"
                    End If
                    TXTTT(8, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).Bond, 3).ToString
                    TXTTT(9, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).BondNails, 3).ToString
                    TXTTT(10, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).Ks_Nails, 2).ToString
                    ' PL is printed only when it is positive. Zero or negative values show as "-".
                    If MOD_3D_Project.Project3D.Sleeves(s).PL > 0 Then
                        TXTTT(11, Is0 + 2) = Math.Round(MOD_3D_Project.Project3D.Sleeves(s).PL, 2).ToString
                    Else
                        TXTTT(11, Is0 + 2) = "-"
                    End If
                Next
                ' No reference is kept here, because this table needs no changes after it is
                ' built.
                BIL.addTable(0, SoilLayerTable, TXTTT, BorderSide.Left Or BorderSide.Right Or BorderSide.Top Or BorderSide.Bottom, TABLE_FONT, 2, True)
                BIL.addSpace(2)
                BIL.addLines(0, ReportContent.getBlock("SoilLayers", "legend"), SECTION_TEXT_FONT)
                Return BIL.getReport
            Catch ex As Exception


                ' As in the other sections, any exception returns Nothing instead of a partial
                ' report.
                Return Nothing
            End Try
        End Function


    ' Soil.Model codes with the labels the soil tables print for them.
    Private Enum models As Integer
        Linear = 0
        EXP = 1
        ''' <summary>
        ''' The brackets are needed because Sub is a Visual Basic keyword. The labels printed for
        ''' the four models come from the Select Case in soilLayers.
        ''' </summary>
        [SUB] = 2
        simc = 3
    End Enum
    End Class

End Module
