' Turns already-parsed tables, whose rows are dictionaries from column key to cell text, into
' typed site-investigation and pile records that the rest of the importer consumes. Most
' extractors share one pattern: return an empty result for a missing or empty table, build one
' record per row by copying only the columns that row contains, convert numeric columns through
' SafeParseDouble or SafeParseInteger, and keep the record only when its identifying key is
' non-blank. Project info is read differently, from a keyword-and-value row layout, with a regex
' pulling the groundwater figure out of free text. The extractors share no state and each depends
' only on its table argument, so they can be called in any order.
Imports RenveVo
Imports GI
Imports NetOffice.ExcelApi
Imports CBIOS4NET
Imports System.Linq
Imports RenveVo.General
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Partial Module MOD_ImportDingo
    Partial Public Class DingoImporter

        ' ================================================================
        '  SECTION 3: Data extractors for gINT tables
        ' ================================================================

        ''' <summary>
        ''' Extracts project info from PROJ table.
        ''' Looks for known rows by their first cell and takes the value from the second cell.
        ''' </summary>
        Private Function ExtractProjectInfo(projTable As DingoDataTable) As DingoProjectInfo
            ' A fresh object is returned even for a missing or empty table, so callers get default
            ' fields rather than Nothing.
            Dim info As New DingoProjectInfo()
            If projTable Is Nothing OrElse projTable.Rows.Count = 0 Then Return info

            ' Try to find standard project rows
            ' Row layout: {Keyword, ""} : first cell = keyword, second = value
            ' Project ID : Row 1
            If projTable.Headers.Length >= 2 Then
                info.Id = projTable.Headers(1)
            End If

            For r = 0 To projTable.Rows.Count - 1
                Dim row = projTable.Rows(r)
                If row.Count >= 2 Then
                    Dim keys = row.Keys.ToArray()
                    ' The keyword and value are taken by position in the dictionary's enumeration,
                    ' so this relies on the row yielding its cells in column order, with the
                    ' keyword first.
                    Dim vals = row.Values.ToArray()
                    Dim field1 = vals(0)
                    Dim value = ""
                    If row.Count > 1 Then value = vals(1)

                    ' Matching is on the whole keyword text; rows with any other keyword are
                    ' ignored, and "Level Source" is matched but its value is discarded.
                    Select Case field1
                        Case "Location" : info.Location = value
                        Case "Year" : info.Year = value
                        Case "Remarks" : info.Remarks = value
                        Case "Reference Level" : info.Reference = value
                        Case "Level Source"
                        Case "Groundwater depth" 'need extract value from string
                            ' Only the first "Groundwater depth" row that yields a number sets the
                            ' level; a first row with no digits leaves it unset, so a later row
                            ' can still supply it.
                            If info.GroundWaterLevel Is Nothing Then        ' this will capture FIRST appeareance of groundwater level
                                ' The pattern takes the first run of digits with an optional
                                ' decimal part, so "approx. 2.35 m" gives 2.35, "-1.2" gives 1.2
                                ' because the sign is not captured, and "2,35" gives 2.
                                Dim m As Match = Regex.Match(value, "\d+\.?\d*")
                                Dim val As Double
                                ' Invariant culture makes "." the decimal separator whatever the
                                ' machine's regional settings are.
                                If m.Success AndAlso Double.TryParse(m.Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, val) Then
                                    info.GroundWaterLevel = val
                                End If
                            End If
                    End Select
                End If
            Next

            ' If Name missing, construct from Fields
            If String.IsNullOrEmpty(info.Name) AndAlso projTable.FieldIds.Length >= 2 Then
                info.Name = projTable.FieldIds(0) & " " & projTable.FieldIds(1)
            End If

            Return info
        End Function
        ''' <summary>
        ''' Alternative reading of the project table that looks up each item with FindRow. It
        ''' expects a "PROJ" column holding the keyword, with the value stored under the blank
        ''' column key, and each item stays unset when its row or that key is absent.
        ''' </summary>
        Private Function ExtractProjectInfoOLD(projTable As DingoDataTable) As DingoProjectInfo
            Dim info As New DingoProjectInfo()

            If projTable Is Nothing OrElse projTable.Rows.Count = 0 Then Return info

            ' PROJ.ID
            Dim idRow = FindRow(projTable, "PROJ", "ID")
            If idRow IsNot Nothing AndAlso idRow.ContainsKey("") Then info.Id = idRow("")

            ' PROJ.NAME
            Dim nameRow = FindRow(projTable, "PROJ", "Name")
            If nameRow IsNot Nothing AndAlso nameRow.ContainsKey("") Then info.Name = nameRow("")


            ' Get additional project data
            Dim LocationRow = FindRow(projTable, "PROJ", "Location")
            If LocationRow IsNot Nothing AndAlso LocationRow.ContainsKey("") Then info.Location = LocationRow("")

            Dim YearRow = FindRow(projTable, "PROJ", "Year")
            If YearRow IsNot Nothing AndAlso YearRow.ContainsKey("") Then info.Year = YearRow("")

            Dim RemarksRow = FindRow(projTable, "PROJ", "Remarks")
            If RemarksRow IsNot Nothing AndAlso RemarksRow.ContainsKey("") Then info.Remarks = RemarksRow("")

            ' Here the keyword looked for is "Reference", not "Reference Level".
            Dim ReferenceRow = FindRow(projTable, "PROJ", "Reference")
            If ReferenceRow IsNot Nothing AndAlso ReferenceRow.ContainsKey("") Then info.Reference = ReferenceRow("")

            Dim GroundWaterRow = FindRow(projTable, "PROJ", "Groundwater depth")
            ' CDbl uses the current culture and throws on text such as "2.5 m", and the exception
            ' propagates to the caller because nothing here catches it.
            If GroundWaterRow IsNot Nothing AndAlso GroundWaterRow.ContainsKey("") Then info.GroundWaterLevel = CDbl(GroundWaterRow(""))


            Return info
        End Function

        ''' <summary>
        ''' Finds a row where a specific field matches a value.
        ''' </summary>
        Private Function FindRow(table As DingoDataTable, keyField As String, keyValue As String) As Dictionary(Of String, String)
            ' Returns the first row whose keyField cell equals keyValue exactly. It returns
            ' Nothing for a missing or empty table, when no row matches, or when rows lack that
            ' column.
            If table Is Nothing OrElse table.Rows.Count = 0 Then Return Nothing
            For Each row In table.Rows
                If row.ContainsKey(keyField) AndAlso row(keyField) = keyValue Then
                    Return row
                End If
            Next
            Return Nothing
        End Function

        ' --- LOCA (Locations) ---

        Private Function ExtractLocations(locaTable As DingoDataTable) As List(Of DingoLocation)
            Dim list As New List(Of DingoLocation)
            If locaTable Is Nothing OrElse locaTable.Rows.Count = 0 Then Return list

            For Each row In locaTable.Rows
                Dim loc As New DingoLocation()
                ' Location values are assigned straight from the cell text, without going through
                ' SafeParseDouble.
                If row.ContainsKey("LOCA_ID") Then loc.Id = row("LOCA_ID")
                If row.ContainsKey("LOCA_NATE") Then loc.Easting = row("LOCA_NATE")
                If row.ContainsKey("LOCA_NATN") Then loc.Northing = row("LOCA_NATN")
                If row.ContainsKey("LOCA_GL") Then loc.GroundLevel = row("LOCA_GL")
                If row.ContainsKey("LOCA_FDEP") Then loc.FinalDepth = row("LOCA_FDEP")
                If row.ContainsKey("LOCA_SOU") Then loc.Source = row("LOCA_SOU")
                If row.ContainsKey("LOCA_REM") Then loc.Remarks = row("LOCA_REM")

                ' Rows without a LOCA_ID, such as blank spacer rows, are dropped, so every
                ' returned location has an identifier.
                If loc.Id IsNot Nothing AndAlso loc.Id <> "" Then list.Add(loc)
            Next

            Return list
        End Function

        ' --- GEOL (Geology) ---

        Private Function ExtractGeology(geolTable As DingoDataTable) As List(Of GeologyLayer)
            Dim list As New List(Of GeologyLayer)
            If geolTable Is Nothing OrElse geolTable.Rows.Count = 0 Then Return list

            For Each row In geolTable.Rows
                Dim layer As New GeologyLayer()
                If row.ContainsKey("LOCA_ID") Then layer.LocationId = row("LOCA_ID")
                ' Depths go through SafeParseDouble, while the legend, geology code and
                ' description stay as text.
                If row.ContainsKey("GEOL_TOP") Then layer.TopDepth = SafeParseDouble(row("GEOL_TOP"))
                If row.ContainsKey("GEOL_BASE") Then layer.BaseDepth = SafeParseDouble(row("GEOL_BASE"))
                If row.ContainsKey("GEOL_LEG") Then layer.LegendCode = row("GEOL_LEG")
                If row.ContainsKey("GEOL_GEOL") Then layer.GeologyCode = row("GEOL_GEOL")
                If row.ContainsKey("GEOL_DESC") Then layer.Description = row("GEOL_DESC")

                ' Layers are linked to locations only by the LocationId text; a layer is not
                ' checked against the extracted locations.
                If layer.LocationId IsNot Nothing AndAlso layer.LocationId <> "" Then list.Add(layer)
            Next

            Return list
        End Function

        ' --- PIEZOMETRIC HEAD ---

        Private Function ExtractPiezometricHead(ByRef pTable As DingoDataTable) As List(Of DingoPiezometricHead)
            Dim PiezoList As New List(Of DingoPiezometricHead)
            If pTable Is Nothing OrElse pTable.Rows.Count = 0 Then Return PiezoList

            For Each row In pTable.Rows
                Dim p As New DingoPiezometricHead()
                If row.ContainsKey("LOCA_ID") Then p.LocationId = row("LOCA_ID")
                If row.ContainsKey("SAMP_TOP") Then p.TopDepth = SafeParseDouble(row("SAMP_TOP"))
                If row.ContainsKey("SAMP_REF") Then p.SampleRef = row("SAMP_REF")

                ' Throwing inside the Try is how an unparsable head is skipped: the catch swallows
                ' it, so that row is not added and the loop goes on with the next row.
                Try
                    ' A row is added only when it has a PIEZ_HEAD column whose text parses as a
                    ' number and a non-blank LOCA_ID, so "12.4" is kept and "n/a" is dropped.
                    If row.ContainsKey("PIEZ_HEAD") Then
                        ' This TryParse uses the current culture, unlike the groundwater parse in
                        ' ExtractProjectInfo.
                        If Not Double.TryParse(row("PIEZ_HEAD"), p.PiezometricHead) Then Throw New Exception
                        If p.LocationId IsNot Nothing AndAlso p.LocationId <> "" Then PiezoList.Add(p)
                    End If
                Catch ex As Exception
                End Try
            Next

            Return PiezoList
        End Function

        ' --- PARAMETERS ---

        Private Function ExtractParameters(paraTable As DingoDataTable) As List(Of DingoParameter)
            Dim list As New List(Of DingoParameter)
            If paraTable Is Nothing OrElse paraTable.Rows.Count = 0 Then Return list

            For Each row In paraTable.Rows
                Dim p As New DingoParameter()
                ' Parameter rows describe a geology unit rather than a borehole, so GEOL_GEOL is
                ' their key.
                If row.ContainsKey("GEOL_GEOL") Then p.GeologyCode = row("GEOL_GEOL")
                If row.ContainsKey("GEOL_DESC") Then p.GeologyDescription = row("GEOL_DESC")
                ' Every parameter value is copied as raw cell text, with no numeric conversion.
                If row.ContainsKey("PARA_BU") Then p.BulkDensity = row("PARA_BU")
                If row.ContainsKey("PARA_UN") Then p.Undrained = row("PARA_UN")
                If row.ContainsKey("PARA_CRI") Then p.CriticalState = row("PARA_CRI")
                If row.ContainsKey("PARA_EFF") Then p.EffectiveAngle = row("PARA_EFF")
                If row.ContainsKey("PARA_CON") Then p.Consolidation = row("PARA_CON")
                If row.ContainsKey("PARA_SPT") Then p.SPTValue = row("PARA_SPT")
                If row.ContainsKey("PARA_MC") Then p.MoistureContent = row("PARA_MC")
                If row.ContainsKey("PARA_LL") Then p.LiquidLimit = row("PARA_LL")
                If row.ContainsKey("PARA_PI") Then p.PlasticityIndex = row("PARA_PI")
                If row.ContainsKey("PARA_UNC") Then p.UnconfinedCompression = row("PARA_UNC")
                If row.ContainsKey("PARA_REM") Then p.Remarks = row("PARA_REM")
                ' Rows without a geology code are dropped, even when they carry parameter values.
                If p.GeologyCode IsNot Nothing AndAlso p.GeologyCode <> "" Then list.Add(p)
            Next

            Return list
        End Function

        ' --- ISPT (SPT Results) ---

        Private Function ExtractSPTData(isptTable As DingoDataTable) As List(Of DingoSPTResult)
            Dim list As New List(Of DingoSPTResult)
            If isptTable Is Nothing OrElse isptTable.Rows.Count = 0 Then Return list

            For Each row In isptTable.Rows
                Dim s As New DingoSPTResult()
                If row.ContainsKey("LOCA_ID") Then s.LocationId = row("LOCA_ID")
                ' When both depth columns are present, ISPT_TOP wins because it is assigned last,
                ' so ISPT_DPTH 3.0 with ISPT_TOP 3.5 gives a depth of 3.5.
                If row.ContainsKey("ISPT_DPTH") Then s.Depth = SafeParseDouble(row("ISPT_DPTH"))
                If row.ContainsKey("ISPT_TOP") Then s.Depth = SafeParseDouble(row("ISPT_TOP"))
                ' In the same way ISPT_SPTN overrides ISPT_NVAL. The first is parsed as a double
                ' and the second as an integer, both into TestValue.
                If row.ContainsKey("ISPT_NVAL") Then s.TestValue = SafeParseInteger(row("ISPT_NVAL"))
                If row.ContainsKey("ISPT_SPTN") Then s.TestValue = SafeParseDouble(row("ISPT_SPTN"))
                If row.ContainsKey("ISPT_CVAL") Then s.CorrectedValue = SafeParseDouble(row("ISPT_CVAL"))
                ' Seating and main drive values stay as text, while depth and the test values are
                ' numeric.
                If row.ContainsKey("ISPT_SEAT") Then s.SeatingDrive = row("ISPT_SEAT")
                If row.ContainsKey("ISPT_MAIN") Then s.MainDrive = row("ISPT_MAIN")
                If row.ContainsKey("ISPT_REM") Then s.Remarks = row("ISPT_REM")

                If s.LocationId IsNot Nothing AndAlso s.LocationId <> "" Then list.Add(s)
            Next

            Return list
        End Function

        ' --- LLPL (Atterberg Limits) ---

        Private Function ExtractAtterbergLimits(llplTable As DingoDataTable) As List(Of AtterbergLimit)
            Dim list As New List(Of AtterbergLimit)
            If llplTable Is Nothing OrElse llplTable.Rows.Count = 0 Then Return list

            For Each row In llplTable.Rows
                Dim a As New AtterbergLimit()
                If row.ContainsKey("LOCA_ID") Then a.LocationId = row("LOCA_ID")
                ' Each limit is read from its own column: PI is taken as given, not derived from
                ' LL minus PL.
                If row.ContainsKey("LLPL_DPTH") Then a.Depth = SafeParseDouble(row("LLPL_DPTH"))
                If row.ContainsKey("LLPL_MC") Then a.MoistureContent = SafeParseDouble(row("LLPL_MC"))
                If row.ContainsKey("LLPL_LL") Then a.LiquidLimit = SafeParseDouble(row("LLPL_LL"))
                If row.ContainsKey("LLPL_PL") Then a.PlasticLimit = SafeParseDouble(row("LLPL_PL"))
                If row.ContainsKey("LLPL_PI") Then a.PlasticityIndex = SafeParseDouble(row("LLPL_PI"))
                If row.ContainsKey("LLPL_DESC") Then a.Description = row("LLPL_DESC")

                If a.LocationId IsNot Nothing AndAlso a.LocationId <> "" Then list.Add(a)
            Next

            Return list
        End Function

        ' --- TRIG (Triaxial) ---

        Private Function ExtractTriaxialTests(trigTable As DingoDataTable) As List(Of DingoTriaxialTest)
            Dim list As New List(Of DingoTriaxialTest)
            If trigTable Is Nothing OrElse trigTable.Rows.Count = 0 Then Return list

            For Each row In trigTable.Rows
                Dim t As New DingoTriaxialTest()
                If row.ContainsKey("LOCA_ID") Then t.LocationId = row("LOCA_ID")
                ' Column prefixes are mixed here, with depth from SAMP_TOP and values from both
                ' TRIT_ and TRIG_ columns, so a column's prefix must match exactly or the field
                ' stays at its default.
                If row.ContainsKey("SAMP_TOP") Then t.Depth = SafeParseDouble(row("SAMP_TOP"))
                If row.ContainsKey("TRIT_CU") Then t.UndrainedShearStrength = SafeParseDouble(row("TRIT_CU"))
                If row.ContainsKey("TRIG_CELL") Then t.CellPressure = SafeParseDouble(row("TRIG_CELL"))
                If row.ContainsKey("TRIT_SDIA") Then t.SpecimenDiameter = SafeParseDouble(row("TRIT_SDIA"))
                If row.ContainsKey("TRIG_TYPE") Then t.TestType = row("TRIG_TYPE")
                If row.ContainsKey("TRIG_REM") Then t.Remarks = row("TRIG_REM")

                If t.LocationId IsNot Nothing AndAlso t.LocationId <> "" Then list.Add(t)
            Next

            Return list
        End Function

        ''' <summary>
        ''' One record per pile row, mixing text fields with numeric ones converted by
        ''' SafeParseDouble. Rows without a PILE_ID are dropped, and that ID is what the bored,
        ''' driven and test extractors link back to.
        ''' </summary>
        Private Function ExtractPiles(pileTable As DingoDataTable) As List(Of DingoPile)
            Dim list As New List(Of DingoPile)
            If pileTable Is Nothing OrElse pileTable.Rows.Count = 0 Then Return list

            For Each row In pileTable.Rows
                Dim p As New DingoPile()
                If row.ContainsKey("PILE_ID") Then p.Id = row("PILE_ID")
                If row.ContainsKey("PILE_CON") Then p.Material = row("PILE_CON")
                If row.ContainsKey("PILE_INST") Then p.InstallationMethod = row("PILE_INST")
                If row.ContainsKey("PILE_LEN") Then p.Length = SafeParseDouble(row("PILE_LEN"))
                If row.ContainsKey("PILE_GL") Then p.GroundLevel = SafeParseDouble(row("PILE_GL"))
                If row.ContainsKey("PILE_BASE") Then p.BaseLevel = SafeParseDouble(row("PILE_BASE"))
                If row.ContainsKey("PILE_SLVD") Then p.CasingDepth = SafeParseDouble(row("PILE_SLVD"))
                If row.ContainsKey("PILE_CAS") Then p.CasingType = row("PILE_CAS")
                If row.ContainsKey("PILE_CIRC") Then p.ShaftCircumference = SafeParseDouble(row("PILE_CIRC"))
                If row.ContainsKey("PILE_ASH") Then p.ShaftArea = SafeParseDouble(row("PILE_ASH"))
                If row.ContainsKey("PILE_ABS") Then p.BaseArea = SafeParseDouble(row("PILE_ABS"))
                If row.ContainsKey("PILE_SHAP") Then p.Shape = row("PILE_SHAP")
                If row.ContainsKey("PILE_DIM") Then p.Dimension = SafeParseDouble(row("PILE_DIM"))
                If row.ContainsKey("PILE_BDIM") Then p.BaseDimension = SafeParseDouble(row("PILE_BDIM"))
                If row.ContainsKey("PILE_THCK") Then p.WallThickness = SafeParseDouble(row("PILE_THCK"))
                If row.ContainsKey("PILE_PURP") Then p.Purpose = row("PILE_PURP")
                If row.ContainsKey("PILE_DSWL") Then p.DesignLoad = SafeParseDouble(row("PILE_DSWL"))
                If row.ContainsKey("PILE_REM") Then p.Remarks = row("PILE_REM")
                If row.ContainsKey("PILE_CSTR") Then p.ConcreteStrengthClass = row("PILE_CSTR")
                If row.ContainsKey("PILE_CDC") Then p.ConcreteDesignClass = row("PILE_CDC")
                ' The support fluid is read from the PILE_FYTP column.
                If row.ContainsKey("PILE_FYTP") Then p.SupportFluid = row("PILE_FYTP")

                If p.Id IsNot Nothing AndAlso p.Id <> "" Then list.Add(p)
            Next

            Return list
        End Function

        ''' <summary>
        ''' Installation times for bored piles are kept as raw text, and only the diameter is
        ''' converted to a number.
        ''' </summary>
        Private Function ExtractBoredDetails(boreTable As DingoDataTable) As List(Of DingoBoredPileDetail)
            Dim list As New List(Of DingoBoredPileDetail)
            If boreTable Is Nothing OrElse boreTable.Rows.Count = 0 Then Return list

            For Each row In boreTable.Rows
                Dim d As New DingoBoredPileDetail()
                If row.ContainsKey("PILE_ID") Then d.PileId = row("PILE_ID")
                If row.ContainsKey("BORE_PRE") Then d.StartTime = row("BORE_PRE")
                If row.ContainsKey("BORE_SHAF") Then d.ShaftBoredTime = row("BORE_SHAF")
                If row.ContainsKey("BORE_BASE") Then d.BaseBoredTime = row("BORE_BASE")
                If row.ContainsKey("BORE_CONC") Then d.ConcretedTime = row("BORE_CONC")
                If row.ContainsKey("BORE_DIA") Then d.Diameter = SafeParseDouble(row("BORE_DIA"))
                If row.ContainsKey("BORE_REM") Then d.Remarks = row("BORE_REM")
                If row.ContainsKey("BORE_GRO") Then d.GroutDetails = row("BORE_GRO")

                ' The detail is matched to its pile only through the PileId text. Rows without one
                ' are dropped and nothing checks that the pile exists.
                If d.PileId IsNot Nothing AndAlso d.PileId <> "" Then list.Add(d)
            Next

            Return list
        End Function

        ''' <summary>
        ''' Driving times stay as text, the blow count is parsed as an integer, and the rate and
        ''' penetration are parsed as doubles.
        ''' </summary>
        Private Function ExtractDrivenDetails(drivTable As DingoDataTable) As List(Of DingoDrivenPileDetail)
            Dim list As New List(Of DingoDrivenPileDetail)
            If drivTable Is Nothing OrElse drivTable.Rows.Count = 0 Then Return list

            For Each row In drivTable.Rows
                Dim d As New DingoDrivenPileDetail()
                If row.ContainsKey("PILE_ID") Then d.PileId = row("PILE_ID")
                If row.ContainsKey("DRIV_PRE") Then d.PreboreTime = row("DRIV_PRE")
                If row.ContainsKey("DRIV_TIM") Then d.DrivingTime = row("DRIV_TIM")
                If row.ContainsKey("DRIV_INST") Then d.InstallationRate = SafeParseDouble(row("DRIV_INST"))
                If row.ContainsKey("DRIV_CAST") Then d.CastTime = row("DRIV_CAST")
                If row.ContainsKey("DRIV_BLOW") Then d.Blows = SafeParseInteger(row("DRIV_BLOW"))
                If row.ContainsKey("DRIV_PEN") Then d.Penetration = SafeParseDouble(row("DRIV_PEN"))
                If row.ContainsKey("DRIV_SHOE") Then d.ShoeDetails = row("DRIV_SHOE")
                If row.ContainsKey("DRIV_GRO") Then d.GroutDetails = row("DRIV_GRO")
                If row.ContainsKey("DRIV_REM") Then d.Remarks = row("DRIV_REM")

                If d.PileId IsNot Nothing AndAlso d.PileId <> "" Then list.Add(d)
            Next

            Return list
        End Function

        ''' <summary>
        ''' A test row is kept when it has a PILE_ID, even if PTST_ID is missing, so TestId can be
        ''' unset on returned tests.
        ''' </summary>
        Private Function ExtractPileTests(ptstTable As DingoDataTable) As List(Of DingoPileTest)
            Dim list As New List(Of DingoPileTest)
            If ptstTable Is Nothing OrElse ptstTable.Rows.Count = 0 Then Return list

            For Each row In ptstTable.Rows
                Dim t As New DingoPileTest()
                If row.ContainsKey("PILE_ID") Then t.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then t.TestId = row("PTST_ID")
                If row.ContainsKey("PTST_TYPE") Then t.LoadingType = row("PTST_TYPE")
                If row.ContainsKey("PTST_TIM") Then t.TimeFromInstall = row("PTST_TIM")
                If row.ContainsKey("PTST_RATE") Then t.TestRate = SafeParseDouble(row("PTST_RATE"))
                If row.ContainsKey("PTST_REM") Then t.Remarks = row("PTST_REM")

                If t.PileId IsNot Nothing AndAlso t.PileId <> "" Then list.Add(t)
            Next

            Return list
        End Function

        ''' <summary>
        ''' Result rows carry the same PILE_ID and PTST_ID pair as the pile test rows, which is how
        ''' a result is tied to its test. Load cell depths are kept as text, while the loads,
        ''' settlements and time are numeric.
        ''' </summary>
        Private Function ExtractStaticLoadTests(psltTable As DingoDataTable) As List(Of DingoStaticLoadTestResult)
            Dim list As New List(Of DingoStaticLoadTestResult)
            If psltTable Is Nothing OrElse psltTable.Rows.Count = 0 Then Return list

            For Each row In psltTable.Rows
                Dim s As New DingoStaticLoadTestResult()
                If row.ContainsKey("PILE_ID") Then s.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then s.TestId = row("PTST_ID")
                If row.ContainsKey("PSLT_LOA1") Then s.Load = SafeParseDouble(row("PSLT_LOA1"))
                If row.ContainsKey("PSLT_SET1") Then s.Settlement = SafeParseDouble(row("PSLT_SET1"))
                If row.ContainsKey("PSLT_TIME") Then s.Time = SafeParseDouble(row("PSLT_TIME"))
                If row.ContainsKey("PSLT_LOC2") Then s.LoadCell2Depth = row("PSLT_LOC2")
                If row.ContainsKey("PSLT_LOA2") Then s.LoadCell2Load = SafeParseDouble(row("PSLT_LOA2"))
                If row.ContainsKey("PSLT_SET2") Then s.LoadCell2Settlement = SafeParseDouble(row("PSLT_SET2"))
                If row.ContainsKey("PSLT_LOC3") Then s.LoadCell3Depth = row("PSLT_LOC3")
                If row.ContainsKey("PSLT_LOA3") Then s.LoadCell3Load = SafeParseDouble(row("PSLT_LOA3"))
                If row.ContainsKey("PSLT_SET3") Then s.LoadCell3Settlement = SafeParseDouble(row("PSLT_SET3"))
                If row.ContainsKey("PSLT_LOC4") Then s.LoadCell4Depth = row("PSLT_LOC4")
                If row.ContainsKey("PSLT_LOA4") Then s.LoadCell4Load = SafeParseDouble(row("PSLT_LOA4"))
                If row.ContainsKey("PSLT_SET4") Then s.LoadCell4Settlement = SafeParseDouble(row("PSLT_SET4"))
                If row.ContainsKey("PSLT_DESC") Then s.Description = row("PSLT_DESC")

                ' As with pile tests, only PileId decides inclusion, so results without a test ID
                ' are still returned.
                If s.PileId IsNot Nothing AndAlso s.PileId <> "" Then list.Add(s)
            Next

            Return list
        End Function


    End Class
    ' ================================================================

End Module
