' Turns one DeepFND JSON document into a set of in-memory DataTables and writes them out as CSV
' files. FlattenDeepFNDJSON parses the text once and hands the root element to ten extractors.
' Each extractor walks one branch (ProjectInfo, DesignSections, Items, AnalysisResults or
' BearingCapacity) and emits one row per leaf record, tagged with the owning group's index so
' tables can be joined back. Leaf values go through the GetSafe readers, which turn a missing or
' mistyped property into "", NaN, -1 or False instead of throwing. Settlement curves are also
' summarised through CurveMetrics and a linear interpolator, and ExportTablesToCSV then writes
' each non-empty table to its own file.
Imports System.Text.Json
Imports System.IO

''' <summary>
''' All members are Shared and the class holds no fields, so the flatten and export calls need no
''' instance and share no state between calls; the only required order is to flatten first and then
''' pass the resulting dictionary to export.
''' </summary>
Public Class DeepFNDDataFlattener

    ''' <summary>
    ''' Flattens DeepFND JSON data into relational tables for CSV export
    ''' </summary>
    ''' <param name="jsonString">The raw JSON string containing DeepFND data</param>
    ''' <returns>Dictionary of DataTables, one per entity type</returns>
    Public Shared Function FlattenDeepFNDJSON(jsonString As String) As Dictionary(Of String, DataTable)
        Dim tables As New Dictionary(Of String, DataTable)

        Try
            ' Parse throws on malformed text, TryGetProperty throws on a non-object and
            ' EnumerateArray throws on a non-array. The extractors do not guard against these, so
            ' such a shape anywhere in the walked branches lands in the Catch below and no tables
            ' are returned.
            Dim document = JsonDocument.Parse(jsonString)
            Dim root = document.RootElement

            ' Create separate tables for all entities using flattened structure
            tables("ProjectInfo") = ExtractProjectData(root)
            ' The extractors are independent and read only from root, so their order here matters
            ' only for the dictionary's insertion order, which is the order ExportTablesToCSV
            ' visits them.
            tables("DesignSections") = ExtractDesignSectionsData(root)
            tables("Piles") = ExtractPileData(root)
            tables("SoilLayers") = ExtractSoilLayersData(root)
            tables("Stages") = ExtractStagesData(root)
            tables("LoadTests") = ExtractLoadTestData(root)
            tables("LoadDisplacementCurves") = ExtractLoadDisplacementData(root)
            tables("Settlements") = ExtractSettlementData(root)
            tables("AnalysisResults") = ExtractAnalysisResultsData(root)
            ' ExtractFittedSoilData calls ExtractSoilLayersData internally to obtain its columns,
            ' so the Items strata walk runs a second time here before those rows are cleared.
            tables("FittedSoil") = ExtractFittedSoilData(root)

        Catch ex As Exception
            ' The new exception carries only the inner message text with a prefix, so callers see
            ' this one message form for both JSON syntax errors and unexpected element kinds.
            Throw New Exception($"Error parsing DeepFND JSON data: {ex.Message}")
        End Try

        Return tables
    End Function

    ''' <summary>
    ''' Extracts project-level data into a simple table
    ''' </summary>
    Private Shared Function ExtractProjectData(root As JsonElement) As DataTable
        ' Column names mirror the ProjectInfo property names, including the "Langitude" spelling,
        ' which is also the key read below; renaming one without the other leaves that column NaN.
        Dim dt As New DataTable("ProjectInfo")
        dt.Columns.Add("Company", GetType(String))
        dt.Columns.Add("Owner", GetType(String))
        dt.Columns.Add("Engineer", GetType(String))
        dt.Columns.Add("Building", GetType(String))
        dt.Columns.Add("Location", GetType(String))
        dt.Columns.Add("Stage", GetType(String))
        dt.Columns.Add("LastModified", GetType(String))
        dt.Columns.Add("Langitude", GetType(Double))
        dt.Columns.Add("Latitude", GetType(Double))
        dt.Columns.Add("PileFoundationType", GetType(String))
        dt.Columns.Add("ReportMode", GetType(Integer))
        dt.Columns.Add("ConvertFromDev", GetType(Boolean))

        ' The row is added even when ProjectInfo is absent, in which case every field stays DBNull
        ' and exports as an empty quoted field; this keeps the table at one row, so
        ' ExportTablesToCSV always writes it.
        Dim row As DataRow = dt.NewRow()

        ' TryGetProperty with Nothing as the out argument serves only as an existence test here
        ' and throughout the class; the value is then fetched again with GetProperty.
        If root.TryGetProperty("ProjectInfo", Nothing) Then
            Dim proj = root.GetProperty("ProjectInfo")
            row("Company") = GetSafeStringValue(proj, "Company")
            row("Owner") = GetSafeStringValue(proj, "Owner")
            row("Engineer") = GetSafeStringValue(proj, "Engineer")
            row("Building") = GetSafeStringValue(proj, "Building")
            row("Location") = GetSafeStringValue(proj, "Location")
            row("Stage") = GetSafeStringValue(proj, "Stage")
            row("LastModified") = GetSafeStringValue(proj, "LastModified")
            ' Coordinates that are missing or not JSON numbers come back as Double.NaN rather than
            ' zero, so a zero in these columns came from the document itself.
            row("Langitude") = GetSafeDoubleValue(proj, "Langitude")
            row("Latitude") = GetSafeDoubleValue(proj, "Latitude")
            row("PileFoundationType") = GetSafeStringValue(proj, "PileFoundationType")
            row("ReportMode") = GetSafeIntValue(proj, "ReportMode")
            row("ConvertFromDev") = GetSafeBoolValue(proj, "ConvertFromDev")
        End If

        dt.Rows.Add(row)
        Return dt
    End Function

    ''' <summary>
    ''' Extracts design sections data
    ''' </summary>
    Private Shared Function ExtractDesignSectionsData(root As JsonElement) As DataTable
        ' One row per element of the root DesignSections array, in document order; an empty or
        ' absent array gives an empty table, which ExportTablesToCSV skips.
        Dim dt As New DataTable("DesignSections")
        dt.Columns.Add("DesignSectionID", GetType(Integer))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("CommonStratrumID", GetType(Integer))
        dt.Columns.Add("LinkedBoreholeID", GetType(Integer))

        If root.TryGetProperty("DesignSections", Nothing) Then
            For Each section In root.GetProperty("DesignSections").EnumerateArray()
                Dim row As DataRow = dt.NewRow()
                ' ID fields are read as Int32, so a missing, fractional or out-of-range value
                ' becomes -1 here.
                row("DesignSectionID") = GetSafeIntValue(section, "DesignSectionID")
                row("Name") = GetSafeStringValue(section, "Name")
                row("CommonStratrumID") = GetSafeIntValue(section, "CommonStratrumID")
                row("LinkedBoreholeID") = GetSafeIntValue(section, "LinkedBoreholeID")
                dt.Rows.Add(row)
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Extracts pile data from nested Items array - includes geometry and axis plan details
    ''' </summary>
    Private Shared Function ExtractPileData(root As JsonElement) As DataTable
        ' Items is read on two levels: root Items is a list of groups, each with its own Index and
        ' an inner Items list of piles, and one row is written per inner pile. Columns read
        ' directly from the pile fall back to the GetSafe defaults, while columns filled from a
        ' nested object stay DBNull when that object is absent.
        Dim dt As New DataTable("Piles")
        ' ItemIndex holds the enclosing group's Index, shared by every pile in that group, and is
        ' the key the other tables use to point back to a group; it is -1 when the group has no
        ' numeric Index.
        dt.Columns.Add("ItemIndex", GetType(Integer)) ' Added column for Item array index

        ' Core Item table fields
        dt.Columns.Add("ClientID", GetType(Integer))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Type", GetType(String))
        dt.Columns.Add("NumOfIncline", GetType(Integer))
        dt.Columns.Add("Inclines", GetType(String))
        dt.Columns.Add("UseSectionStratrum", GetType(String))

        ' Pile Geometry fields
        dt.Columns.Add("XAxisPlan", GetType(Double))
        dt.Columns.Add("YAxisPlan", GetType(Double))
        dt.Columns.Add("AxisLength", GetType(Double))
        dt.Columns.Add("AxisSlope", GetType(Double))
        dt.Columns.Add("Diameter", GetType(Double))
        dt.Columns.Add("DiameterEnd", GetType(Double))
        dt.Columns.Add("Perimeter", GetType(Double))
        dt.Columns.Add("TopElevation", GetType(Double))
        dt.Columns.Add("HVertical", GetType(Double))
        dt.Columns.Add("HAxis", GetType(Double))

        ' Core Pile additional fields
        dt.Columns.Add("Is2015", GetType(Boolean))
        dt.Columns.Add("IsMacro", GetType(Boolean))
        dt.Columns.Add("Index", GetType(Integer))
        dt.Columns.Add("DesignLevel", GetType(Integer))
        dt.Columns.Add("DesignSectionHaveResults", GetType(String))
        dt.Columns.Add("DesignSectionResults", GetType(String))

        If root.TryGetProperty("Items", Nothing) Then
            For Each itemGroup In root.GetProperty("Items").EnumerateArray()
                ' Get the index of this item group
                Dim itemIndex As Integer = GetSafeIntValue(itemGroup, "Index")

                ' A group without an inner Items property adds no rows; its Index is read
                ' beforehand but used only inside this loop.
                If itemGroup.TryGetProperty("Items", Nothing) Then
                    For Each pile In itemGroup.GetProperty("Items").EnumerateArray()
                        Dim row As DataRow = dt.NewRow()

                        ' Set the item index for tracking
                        row("ItemIndex") = itemIndex

                        ' Core Item fields
                        row("ClientID") = GetSafeIntValue(pile, "ClientID")
                        ' Name, NumOfIncline, Inclines and UseSectionStratrum are read from the
                        ' pile object itself, while Type lives one level down under PileGeometry.
                        row("Name") = GetSafeStringValue(pile, "Name")
                        ' Extract Type from PileGeometry
                        If pile.TryGetProperty("PileGeometry", Nothing) Then
                            ' When PileGeometry is missing, Type and every geometry and core-pile
                            ' column below stay DBNull rather than "" or NaN.
                            Dim pileGeo = pile.GetProperty("PileGeometry")
                            row("Type") = GetSafeStringValue(pileGeo, "Type")
                        End If
                        row("NumOfIncline") = GetSafeIntValue(pile, "NumOfIncline")
                        row("Inclines") = GetSafeStringValue(pile, "Inclines")
                        row("UseSectionStratrum") = GetSafeStringValue(pile, "UseSectionStratrum")

                        ' Extract Pile Geometry properties (nested under PileGeometry)
                        If pile.TryGetProperty("PileGeometry", Nothing) Then
                            ' Most geometry values sit directly on PileGeometry. Perimeter,
                            ' HVertical and HAxis come from the Shape and AlongHAxis children and
                            ' stay DBNull when those children are absent.
                            Dim pileGeo = pile.GetProperty("PileGeometry")

                            row("XAxisPlan") = GetSafeDoubleValue(pileGeo, "XAxisPlan")
                            row("YAxisPlan") = GetSafeDoubleValue(pileGeo, "YAxisPlan")
                            row("AxisLength") = GetSafeDoubleValue(pileGeo, "AxisLength")
                            row("AxisSlope") = GetSafeDoubleValue(pileGeo, "AxisSlope")
                            row("Diameter") = GetSafeDoubleValue(pileGeo, "Diameter")
                            row("DiameterEnd") = GetSafeDoubleValue(pileGeo, "DiameterEnd")
                            row("TopElevation") = GetSafeDoubleValue(pileGeo, "TopElevation")

                            ' Extract Perimeter from Shape object
                            If pileGeo.TryGetProperty("Shape", Nothing) Then
                                Dim shape = pileGeo.GetProperty("Shape")
                                row("Perimeter") = GetSafeDoubleValue(shape, "Perimeter")
                            End If

                            ' Extract HVertical and HAxis from AlongHAxis
                            If pileGeo.TryGetProperty("AlongHAxis", Nothing) Then
                                Dim alongHAxis = pileGeo.GetProperty("AlongHAxis")
                                ' The JSON names differ from the column names: VerticalH feeds
                                ' HVertical and AlongAxisH feeds HAxis.
                                row("HVertical") = GetSafeDoubleValue(alongHAxis, "VerticalH")
                                row("HAxis") = GetSafeDoubleValue(alongHAxis, "AlongAxisH")
                            End If

                            ' Core Pile fields - Extract from Item > PileGeometry > Pile
                            If pileGeo.TryGetProperty("Pile", Nothing) Then
                                ' The Pile object nested in PileGeometry supplies the flags, its
                                ' own Index and the design-section details; this Index is separate
                                ' from the group Index stored in ItemIndex.
                                Dim coreItm = pileGeo.GetProperty("Pile")
                                row("Is2015") = GetSafeBoolValue(coreItm, "Is2015")
                                row("IsMacro") = GetSafeBoolValue(coreItm, "IsMacro")
                                row("Index") = GetSafeIntValue(coreItm, "Index")

                                ' Extract Design sections information
                                If coreItm.TryGetProperty("DesignSection", Nothing) Then
                                    Dim designSection = coreItm.GetProperty("DesignSection")
                                    row("DesignLevel") = GetSafeIntValue(designSection, "DesignLevel")

                                    ' Extract DesignSectionHaveResults count
                                    If designSection.TryGetProperty("DesignSectionHaveResults", Nothing) Then
                                        Dim designSectionHaveResults = designSection.GetProperty("DesignSectionHaveResults")
                                        ' Only the number of entries is stored, not their
                                        ' contents, and the Integer is converted to text because
                                        ' the column is typed String. GetArrayLength throws if the
                                        ' property is not an array, which aborts the whole flatten
                                        ' through the outer Catch.
                                        row("DesignSectionHaveResults") = designSectionHaveResults.GetArrayLength()
                                    End If

                                    ' Extract DesignSectionResults count
                                    If designSection.TryGetProperty("DesignSectionResults", Nothing) Then
                                        Dim designSectionResults = designSection.GetProperty("DesignSectionResults")
                                        ' The count is taken the same way as above; for example,
                                        ' three result objects give the text "3".
                                        row("DesignSectionResults") = designSectionResults.GetArrayLength()
                                    End If
                                End If
                            End If
                        End If

                        dt.Rows.Add(row)
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Extracts soil layers data including strata and fitted soil properties
    ''' </summary>
    Private Shared Function ExtractSoilLayersData(root As JsonElement) As DataTable
        ' ExtractFittedSoilData reuses this column set unchanged, so adding, removing or renaming
        ' a column changes both tables, and AddSoilLayerRow must write only names that exist here.
        Dim dt As New DataTable("SoilLayers")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("StratrumID", GetType(Integer))
        dt.Columns.Add("StratrumName", GetType(String))
        dt.Columns.Add("FittedSoilID", GetType(Integer))
        dt.Columns.Add("FittedSoilName", GetType(String))
        dt.Columns.Add("Dis", GetType(Double))
        dt.Columns.Add("BoreLogID", GetType(String))
        dt.Columns.Add("BoreLogName", GetType(String))
        dt.Columns.Add("GroupUnit", GetType(Integer))
        dt.Columns.Add("WaterType", GetType(String))
        ' Main structure properties
        dt.Columns.Add("Z", GetType(Double))
        dt.Columns.Add("Rnpv", GetType(Double))
        dt.Columns.Add("ES", GetType(Double))
        dt.Columns.Add("N", GetType(Double))
        dt.Columns.Add("Y", GetType(Double))
        dt.Columns.Add("G", GetType(Double))
        dt.Columns.Add("DS", GetType(Double))
        dt.Columns.Add("RtcStandard", GetType(Double))
        ' Descriptor properties
        dt.Columns.Add("Fs100", GetType(Double))
        dt.Columns.Add("Fs2Mm", GetType(Double))
        dt.Columns.Add("UsedTestTypeQc", GetType(Double))
        dt.Columns.Add("Qc", GetType(Double))
        ' Soil description
        dt.Columns.Add("Rtc", GetType(Double))
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Symbol", GetType(String))

        If root.TryGetProperty("Items", Nothing) Then
            For Each itemGroup In root.GetProperty("Items").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(itemGroup, "Index")

                If itemGroup.TryGetProperty("Items", Nothing) Then
                    For Each pile In itemGroup.GetProperty("Items").EnumerateArray()
                        ' Extract strata data
                        If pile.TryGetProperty("DesignSectionStratrums", Nothing) Then
                            ' Rows come only from strata that carry a FittedSoil object; a stratum
                            ' without one is skipped, and each stratum yields at most one row.
                            For Each stratrum In pile.GetProperty("DesignSectionStratrums").EnumerateArray()
                                Dim stratrumName As String = GetSafeStringValue(stratrum, "StratrumName")
                                If stratrum.TryGetProperty("FittedSoil", Nothing) Then
                                    ' Extract fitted soil data with safe property access
                                    Dim fittedSoil = stratrum.GetProperty("FittedSoil")

                                    ' The literal "Fitted" is written into FittedSoilName, so in
                                    ' this table that column marks the source branch rather than
                                    ' holding a name from the JSON.
                                    AddSoilLayerRow(dt, fittedSoil, stratrumName, "Fitted", itemIndex)

                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Extracts fitted soil data from analysis results - using same format as soil layers data
    ''' </summary>
    Private Shared Function ExtractFittedSoilData(root As JsonElement) As DataTable
        ' Use the same extraction logic as ExtractSoilLayersData since both have identical structure
        Dim dt As New DataTable("FittedSoil")

        ' Get the same data structure as soil layers
        dt = ExtractSoilLayersData(root)

        ' Change table name to FittedSoil and clear existing rows, keeping only structure
        dt.Clear()
        ' Clear removes the rows from the reused call but keeps its columns and types. The
        ' dictionary key, not TableName, decides the CSV file name.
        dt.TableName = "FittedSoil"

        ' Here the soil objects come from AnalysisResults → EachStrData → OneStrDatas → Fits, with
        ' one row per Fits element. ItemIndex is read from an "ItemIndex" property rather than the
        ' "Index" used under Items.
        If root.TryGetProperty("AnalysisResults", Nothing) Then
            For Each item In root.GetProperty("AnalysisResults").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(item, "ItemIndex")

                If item.TryGetProperty("EachStrData", Nothing) Then
                    For Each strData In item.GetProperty("EachStrData").EnumerateArray()
                        Dim stratrumName As String = GetSafeStringValue(strData, "StratrumName")

                        If strData.TryGetProperty("OneStrDatas", Nothing) Then
                            For Each oneStrData In strData.GetProperty("OneStrDatas").EnumerateArray()
                                ' Extract fitted soil properties from Fits array - all on one row
                                If oneStrData.TryGetProperty("Fits", Nothing) Then
                                    For Each FittedSoil In oneStrData.GetProperty("Fits").EnumerateArray()
                                        ' The stratrum name comes from the enclosing EachStrData
                                        ' entry, so every fit beneath it shares that name;
                                        ' FittedSoilName is set to the literal "FittedSoil".
                                        AddSoilLayerRow(dt, FittedSoil, stratrumName, "FittedSoil", itemIndex)

                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Helper function to add a soil layer row to the datatable
    ''' </summary>
    Private Shared Sub AddSoilLayerRow(dt As DataTable, soilElement As JsonElement, stratrumName As String, soilType As String, itemIndex As Integer)
        ' Builds one row for either soil table. The caller supplies ItemIndex, the stratum name
        ' and the source label, and everything else is read from the soil element and its
        ' PropDatas child. The target table must have the SoilLayers column set, or the row
        ' indexer throws for an unknown column.
        Dim row As DataRow = dt.NewRow()

        ' Common structure
        row("ItemIndex") = itemIndex
        row("StratrumName") = stratrumName
        row("FittedSoilName") = soilType
        row("FittedSoilID") = GetSafeIntValue(soilElement, "ID")
        ' ID and Dis sit on the soil element itself. The separate ID column below is PropDatas'
        ' own ID, so one row can carry two different IDs.
        row("Dis") = GetSafeDoubleValue(soilElement, "Dis")

        ' Main soil properties
        If soilElement.TryGetProperty("PropDatas", Nothing) Then
            ' When PropDatas is missing, only the five columns above are filled and every soil
            ' property stays DBNull.
            Dim PropData As JsonElement = soilElement.GetProperty("PropDatas")
            row("BoreLogID") = GetSafeStringValue(PropData, "BoreLogID")
            row("BoreLogName") = GetSafeStringValue(PropData, "BoreLogName")
            row("GroupUnit") = GetSafeIntValue(PropData, "GroupUnit")
            row("WaterType") = GetSafeStringValue(PropData, "WaterType")
            row("Z") = GetSafeDoubleValue(PropData, "Z")
            row("Rnpv") = GetSafeDoubleValue(PropData, "Rnpv")
            row("ID") = GetSafeIntValue(PropData, "ID")
            row("Symbol") = GetSafeStringValue(PropData, "Symbol")

            ' Main structure properties
            If PropData.TryGetProperty("Structure", Nothing) Then
                Dim [structure] = PropData.GetProperty("Structure")
                ' JSON keys are mixed-case here: Es and Ds feed the ES and DS columns, while N, Y
                ' and G keep their names.
                row("ES") = GetSafeDoubleValue([structure], "Es")
                row("N") = GetSafeDoubleValue([structure], "N")
                row("Y") = GetSafeDoubleValue([structure], "Y")
                row("G") = GetSafeDoubleValue([structure], "G")
                row("DS") = GetSafeDoubleValue([structure], "Ds")
            End If

            ' Descriptor properties
            If PropData.TryGetProperty("Descriptor", Nothing) Then
                Dim descriptor = PropData.GetProperty("Descriptor")
                row("Fs100") = GetSafeDoubleValue(descriptor, "Fs100")
                row("Fs2Mm") = GetSafeDoubleValue(descriptor, "Fs2Mm")
                row("UsedTestTypeQc") = GetSafeDoubleValue(descriptor, "UsedTestTypeQc")
                row("Qc") = GetSafeDoubleValue(descriptor, "Qc")
            End If

            ' Soil description
            If PropData.TryGetProperty("Rtc", Nothing) Then
                Dim rtc = PropData.GetProperty("Rtc")
                ' Both values come from the Rtc child object, whose own Rtc property feeds the Rtc
                ' column; RtcStandard sits among the structure columns in the table layout but is
                ' filled here.
                row("Rtc") = GetSafeDoubleValue(rtc, "Rtc")
                row("RtcStandard") = GetSafeDoubleValue(rtc, "RtcStandard")
            End If
        End If

        dt.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Extracts load test data from AnalysisResults with ProcessLTMethods
    ''' </summary>
    Private Shared Function ExtractLoadTestData(root As JsonElement) As DataTable
        ' Walks AnalysisResults → LTResults → LTHorDatas and writes up to two rows per LTHorDatas
        ' entry: one from its CalLTCVData object, then one from its Original object. An entry with
        ' neither object adds nothing.
        Dim dt As New DataTable("LoadTests")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("LTResultsName", GetType(String))
        dt.Columns.Add("HorLoadName", GetType(String))
        dt.Columns.Add("Method", GetType(String))
        dt.Columns.Add("Type1", GetType(String))
        dt.Columns.Add("Type2", GetType(Integer))
        dt.Columns.Add("Stress", GetType(String))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("IsCompField", GetType(Boolean))
        dt.Columns.Add("CalIsNegative", GetType(Boolean))
        dt.Columns.Add("Sp", GetType(Double))
        dt.Columns.Add("S0", GetType(Double))
        dt.Columns.Add("L0", GetType(Double))
        dt.Columns.Add("Gmax", GetType(Double))
        dt.Columns.Add("StressP", GetType(Double))
        dt.Columns.Add("SettleP", GetType(Double))

        If root.TryGetProperty("AnalysisResults", Nothing) Then
            For Each item In root.GetProperty("AnalysisResults").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(item, "ItemIndex")

                ' Process LTResults
                If item.TryGetProperty("LTResults", Nothing) Then
                    For Each ltResult In item.GetProperty("LTResults").EnumerateArray()
                        ' The result's Name goes into LTResultsName and the horizontal entry's
                        ' Name goes into HorLoadName, so these two text columns plus ItemIndex
                        ' locate each row in the tree.
                        Dim ltResultName As String = GetSafeStringValue(ltResult, "Name")

                        ' Process LTHorData
                        If ltResult.TryGetProperty("LTHorDatas", Nothing) Then
                            For Each ltHorData In ltResult.GetProperty("LTHorDatas").EnumerateArray()
                                Dim horLoadName As String = GetSafeStringValue(ltHorData, "Name")

                                ' Process CalLTCVData
                                If ltHorData.TryGetProperty("CalLTCVData", Nothing) Then
                                    ' The ltHorData element is also passed because StressP and
                                    ' SettleP are read from it rather than from the CalLTCVData or
                                    ' Original object, so both rows from one entry share those two
                                    ' values.
                                    AddLoadTestRow(dt, ltHorData.GetProperty("CalLTCVData"), ltResultName, horLoadName, "CalLTCVData", ltHorData, itemIndex)
                                End If

                                ' Process Original
                                If ltHorData.TryGetProperty("Original", Nothing) Then
                                    AddLoadTestRow(dt, ltHorData.GetProperty("Original"), ltResultName, horLoadName, "Original", ltHorData, itemIndex)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Helper function to add a load test row from ProcessLTMethod
    ''' </summary>
    Private Shared Sub AddLoadTestRow(dt As DataTable, ltMethod As JsonElement, ltResultName As String, horLoadName As String, method As String, ltHorData As JsonElement, itemIndex As Integer)
        ' Method, Type1, Type2, Stress, Name and the two flags are read from the passed object.
        ' Type2 is read as Int32, so a missing or fractional value becomes -1, and missing flags
        ' become False.
        Dim row As DataRow = dt.NewRow()
        row("ItemIndex") = itemIndex
        row("LTResultsName") = ltResultName
        row("HorLoadName") = horLoadName
        row("Method") = GetSafeStringValue(ltMethod, "Method")
        row("Type1") = GetSafeStringValue(ltMethod, "Type1")
        row("Type2") = GetSafeIntValue(ltMethod, "Type2")
        row("Stress") = GetSafeStringValue(ltMethod, "Stress")
        row("Name") = GetSafeStringValue(ltMethod, "Name")
        row("IsCompField") = GetSafeBoolValue(ltMethod, "IsCompField")
        row("CalIsNegative") = GetSafeBoolValue(ltMethod, "CalIsNegative")

        ' LTPile data
        If ltMethod.TryGetProperty("LTPile", Nothing) Then
            ' Sp, S0, L0 and Gmax come from the nested LTPile object and stay DBNull when it is
            ' absent, whereas missing keys inside it give NaN.
            Dim LTPile As JsonElement = ltMethod.GetProperty("LTPile")
            row("Sp") = GetSafeDoubleValue(LTPile, "Sp")
            row("S0") = GetSafeDoubleValue(LTPile, "S0")
            row("L0") = GetSafeDoubleValue(LTPile, "L0")
            row("Gmax") = GetSafeDoubleValue(LTPile, "Gmax")
        End If

        ' LTHorData P values
        row("StressP") = GetSafeDoubleValue(ltHorData, "StressP")
        row("SettleP") = GetSafeDoubleValue(ltHorData, "SettleP")

        dt.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Extracts load-displacement data from LoadDisplacementCurve in AnalysisResults
    ''' </summary>
    Private Shared Function ExtractLoadDisplacementData(root As JsonElement) As DataTable
        ' Writes one row per curve point, so this table grows with curve length: each
        ' AnalysisResults item's LoadDisplacementCurve entries, each of their FittedSoil entries,
        ' and three named curves under each.
        Dim dt As New DataTable("LoadDisplacementCurves")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("ItemStratrumName", GetType(String))
        dt.Columns.Add("FittedSoilName", GetType(String))
        dt.Columns.Add("CurveType", GetType(String))
        dt.Columns.Add("PointNo", GetType(Integer))
        dt.Columns.Add("Displacement", GetType(Double))
        dt.Columns.Add("Load", GetType(Double))

        If root.TryGetProperty("AnalysisResults", Nothing) Then
            For Each item In root.GetProperty("AnalysisResults").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(item, "ItemIndex")

                If item.TryGetProperty("LoadDisplacementCurve", Nothing) Then
                    For Each loadDisplacementCurve In item.GetProperty("LoadDisplacementCurve").EnumerateArray()
                        ' The stratum name is taken once per curve entry and repeated on every
                        ' point row beneath it.
                        Dim ItemStratrumName = GetSafeStringValue(loadDisplacementCurve, "ItemStratrumName")
                        ' FittedSoil level
                        If loadDisplacementCurve.TryGetProperty("FittedSoil", Nothing) Then
                            For Each FittedSoil In loadDisplacementCurve.GetProperty("FittedSoil").EnumerateArray()
                                ' In this branch the fitted soil's label is read from
                                ' FittedSoilName, whereas the settlement walk reads its label from
                                ' Name.
                                Dim FittedSoilName As String = GetSafeStringValue(FittedSoil, "FittedSoilName")

                                ' Extract each curve type
                                ExtractCurveData(dt, FittedSoil, ItemStratrumName, FittedSoilName, "LTCurveP", itemIndex)
                                ' The three calls run in a fixed order, so for one fitted soil all
                                ' LTCurveP points come first, then LTCurveS, then CurveZ; an
                                ' absent curve contributes no rows.
                                ExtractCurveData(dt, FittedSoil, ItemStratrumName, FittedSoilName, "LTCurveS", itemIndex)
                                ExtractCurveData(dt, FittedSoil, ItemStratrumName, FittedSoilName, "CurveZ", itemIndex)

                            Next
                        End If

                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Helper function to extract curve data from LoadDisplacementCurve
    ''' </summary>
    Private Shared Sub ExtractCurveData(dt As DataTable, loadDisplacementCurve As JsonElement, ItemStratrumName As String, FittedSoilName As String, curveName As String, itemIndex As Integer)
        ' curveName serves both as the JSON property to read and as the CurveType value written,
        ' so the strings passed in must match the document's keys exactly.
        If loadDisplacementCurve.TryGetProperty(curveName, Nothing) Then
            Dim curve = loadDisplacementCurve.GetProperty(curveName)
            ' PointNo is 1-based and restarts for each curve, so a four-point curve gets 1, 2, 3
            ' and 4 in array order. Points lacking U or P are still written, with NaN, and still
            ' take a number.
            Dim pointNo As Integer = 1

            For Each point In curve.EnumerateArray()
                Dim row As DataRow = dt.NewRow()
                row("ItemIndex") = itemIndex
                row("ItemStratrumName") = ItemStratrumName
                row("FittedSoilName") = FittedSoilName
                row("CurveType") = curveName
                row("PointNo") = pointNo
                row("Displacement") = GetSafeDoubleValue(point, "U")
                row("Load") = GetSafeDoubleValue(point, "P")
                dt.Rows.Add(row)
                pointNo += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Extracts analysis stages data from DesignSectionResults in Items
    ''' </summary>
    Private Shared Function ExtractStagesData(root As JsonElement) As DataTable
        ' Writes one row per element of each pile's DesignSectionResults array within the
        ' two-level Items structure; StageType is always the literal "DesignSectionResults".
        Dim dt As New DataTable("Stages")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("ItemStratrumName", GetType(String))
        dt.Columns.Add("StageType", GetType(String))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Stage", GetType(Double))
        dt.Columns.Add("PileArea", GetType(Double))
        dt.Columns.Add("CalType", GetType(String))
        dt.Columns.Add("UseForFoundation", GetType(Boolean))
        dt.Columns.Add("UseForSttement", GetType(Boolean))
        dt.Columns.Add("UseForBearingCapacity", GetType(Boolean))
        dt.Columns.Add("UseForShakeDown", GetType(Boolean))

        If root.TryGetProperty("Items", Nothing) Then
            For Each itemGroup In root.GetProperty("Items").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(itemGroup, "Index")

                If itemGroup.TryGetProperty("Items", Nothing) Then
                    For Each pile In itemGroup.GetProperty("Items").EnumerateArray()
                        ' StratrumName is read from the pile object, so every stage row for that
                        ' pile carries the same name.
                        Dim ItemStratrumName As String = GetSafeStringValue(pile, "StratrumName")

                        If pile.TryGetProperty("DesignSectionResults", Nothing) Then
                            For Each designSectionResult In pile.GetProperty("DesignSectionResults").EnumerateArray()
                                Dim row As DataRow = dt.NewRow()
                                row("ItemIndex") = itemIndex
                                row("ItemStratrumName") = ItemStratrumName
                                row("StageType") = "DesignSectionResults"
                                row("Name") = GetSafeStringValue(designSectionResult, "Name")
                                ' Stage is read as a Double here, while the AnalysisResults table
                                ' reads a Stage under PilebcSFLD as an Int32.
                                row("Stage") = GetSafeDoubleValue(designSectionResult, "Stage")
                                row("CalType") = GetSafeStringValue(designSectionResult, "CalType")

                                ' Extract PileArea from Pile object
                                If designSectionResult.TryGetProperty("Pile", Nothing) Then
                                    Dim pileObj = designSectionResult.GetProperty("Pile")
                                    row("PileArea") = GetSafeDoubleValue(pileObj, "PileArea")
                                End If

                                ' Check if use fields exist
                                row("UseForFoundation") = designSectionResult.TryGetProperty("UseForFoundation", Nothing)
                                ' Each UseFor column records whether the property exists on the
                                ' result object; the property's value is not read.
                                row("UseForSttement") = designSectionResult.TryGetProperty("UseForSttement", Nothing)
                                row("UseForBearingCapacity") = designSectionResult.TryGetProperty("UseForBearingCapacity", Nothing)
                                row("UseForShakeDown") = designSectionResult.TryGetProperty("UseForShakeDown", Nothing)

                                dt.Rows.Add(row)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Extracts settlement calculations data from SettlementPile in AnalysisResults
    ''' </summary>
    Private Shared Function ExtractSettlementData(root As JsonElement) As DataTable
        ' Writes one row per FittedSoil entry that has a CurveSFLD object, walking AnalysisResults
        ' → SettlementPile → FittedSoil; entries without CurveSFLD add nothing.
        Dim dt As New DataTable("Settlements")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("ItemStratrumName", GetType(String))
        dt.Columns.Add("FittedSoilName", GetType(String))
        dt.Columns.Add("SettlementType", GetType(String))

        ' Settlement data columns
        dt.Columns.Add("SS", GetType(Double))
        dt.Columns.Add("S0", GetType(Double))
        dt.Columns.Add("Z", GetType(Double))
        dt.Columns.Add("StressP", GetType(Double))
        dt.Columns.Add("SettleP", GetType(Double))
        dt.Columns.Add("YS", GetType(Double))
        dt.Columns.Add("Gmax", GetType(Double))
        dt.Columns.Add("Stress", GetType(Double))
        ' PointNo holds how many curve points had both U and P, not a position. It is 0 when
        ' PileSettleCurve is present with no usable points and DBNull when PileSettleCurve is
        ' absent.
        dt.Columns.Add("PointNo", GetType(Integer)) '' Pile settlement point No
        ' Process only SettlementPile

        If root.TryGetProperty("AnalysisResults", Nothing) Then
            For Each item In root.GetProperty("AnalysisResults").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(item, "ItemIndex")

                If item.TryGetProperty("SettlementPile", Nothing) Then
                    For Each settlementPile In item.GetProperty("SettlementPile").EnumerateArray()
                        Dim itemStratrumName As String = GetSafeStringValue(settlementPile, "ItemStratrumName")
                        If settlementPile.TryGetProperty("FittedSoil", Nothing) Then
                            For Each FittedSoil In settlementPile.GetProperty("FittedSoil").EnumerateArray()

                                ' The fitted soil's label is read from its Name property.
                                Dim FittedSoilName As String = GetSafeStringValue(FittedSoil, "Name")

                                ' FittedSoil level
                                If FittedSoil.TryGetProperty("CurveSFLD", Nothing) Then
                                    Dim curveSFLD = FittedSoil.GetProperty("CurveSFLD")

                                    Dim row As DataRow = dt.NewRow()
                                    row("ItemIndex") = itemIndex
                                    row("ItemStratrumName") = itemStratrumName
                                    row("FittedSoilName") = FittedSoilName
                                    row("SettlementType") = GetSafeStringValue(curveSFLD, "SettlementType")
                                    ' Extract basic settlement data (row-level properties)
                                    If curveSFLD.TryGetProperty("SettlementData", Nothing) Then
                                        ' SS, S0 and Z are first taken directly from
                                        ' SettlementData when it is present.
                                        Dim settlementData = curveSFLD.GetProperty("SettlementData")
                                        row("SS") = GetSafeDoubleValue(settlementData, "SS")
                                        row("S0") = GetSafeDoubleValue(settlementData, "S0")
                                        row("Z") = GetSafeDoubleValue(settlementData, "Z")
                                    End If


                                    ' Extract pile settlement curve data
                                    If curveSFLD.TryGetProperty("PileSettleCurve", Nothing) Then
                                        ' When PileSettleCurve is present, its summary replaces
                                        ' the SettlementData values in SS, S0 and Z and fills the
                                        ' remaining columns, so a curve with fewer than two usable
                                        ' points leaves those three as NaN. Only the summary is
                                        ' stored; individual curve points are not written to this
                                        ' table.
                                        Dim pileCurve = curveSFLD.GetProperty("PileSettleCurve")
                                        Dim settlementCurve As CurveMetrics = ProcessSettlementCurveData(pileCurve)
                                        ' CurveMetrics has no link to column names, so the pairing
                                        ' of each column with a metric exists only in these
                                        ' assignments, and renaming either side needs a matching
                                        ' edit here.
                                        row("SS") = settlementCurve.MaxLoad
                                        row("S0") = settlementCurve.DisplacementAtMaxLoad
                                        row("Z") = settlementCurve.LoadAtQuaternaryDisplacement
                                        row("StressP") = settlementCurve.LoadAtPrimaryDisplacement
                                        row("SettleP") = settlementCurve.LoadAtSecondaryDisplacement
                                        row("YS") = settlementCurve.MaxDisplacement
                                        row("Gmax") = settlementCurve.LoadAtTertiaryDisplacement
                                        row("Stress") = settlementCurve.FinalStiffness
                                        row("PointNo") = settlementCurve.PointCount
                                    End If

                                    dt.Rows.Add(row)
                                End If
                            Next
                        End If
                    Next
                End If
            Next

        End If

        Return dt
    End Function

    ''' <summary>
    ''' Processes settlement curve data and extracts summary characteristics
    ''' </summary>
    Private Shared Function ProcessSettlementCurveData(curveArray As JsonElement) As CurveMetrics
        ' Reads a JSON array of points with U and P into tuples and derives the summary values
        ' from them. Every metric starts at NaN, so any metric this code does not reach stays NaN.
        Dim dataFlattenerCurveData As New CurveMetrics()
        ' Each tuple stores U as Item1 and P as Item2, and every later step refers to Item1 and
        ' Item2 by position.
        Dim settlementPoints As New List(Of Tuple(Of Double, Double))()

        ' Collect all settlement points for processing
        For Each point In curveArray.EnumerateArray()
            Dim displacement = GetSafeDoubleValue(point, "U")
            Dim load = GetSafeDoubleValue(point, "P")
            ' A point is kept only when both values are JSON numbers; any other point is dropped,
            ' so PointCount can be smaller than the array length.
            If Not Double.IsNaN(displacement) AndAlso Not Double.IsNaN(load) Then
                settlementPoints.Add(Tuple.Create(displacement, load))
            End If
        Next
        ' PointCount is set before the size check, so a curve with zero or one usable point still
        ' reports its count while every other metric stays NaN.
        dataFlattenerCurveData.PointCount = settlementPoints.Count
        ' Only process if we have data
        If settlementPoints.Count > 1 Then
            ' Extract basic settlement characteristics
            dataFlattenerCurveData.MaxLoad = settlementPoints.Max(Function(p) p.Item1)
            ' MaxLoad is the largest Item1 and MaxDisplacement is the largest Item2, each taken
            ' over all kept points independently, so the two may come from different points.
            dataFlattenerCurveData.MaxDisplacement = settlementPoints.Max(Function(p) p.Item2)

            ' Find the displacement at the maximum load
            Dim minLoadPoint = settlementPoints.FirstOrDefault(Function(p) Math.Abs(p.Item1 - dataFlattenerCurveData.MaxLoad) < 0.001)
            If minLoadPoint IsNot Nothing Then
                dataFlattenerCurveData.DisplacementAtMaxLoad = minLoadPoint.Item2
            End If

            ' Find typical loads at standard percentages of the maximum
            dataFlattenerCurveData.LoadAtPrimaryDisplacement = InterpolateLoadAtDisplacement(settlementPoints, dataFlattenerCurveData.MaxLoad * 0.75) ' 75% of ultimate
            dataFlattenerCurveData.LoadAtSecondaryDisplacement = InterpolateLoadAtDisplacement(settlementPoints, dataFlattenerCurveData.MaxLoad * 0.5)   ' 50% of ultimate
            dataFlattenerCurveData.LoadAtTertiaryDisplacement = InterpolateLoadAtDisplacement(settlementPoints, dataFlattenerCurveData.MaxLoad * 0.25)   ' 25% of ultimate
            dataFlattenerCurveData.LoadAtQuaternaryDisplacement = InterpolateLoadAtDisplacement(settlementPoints, dataFlattenerCurveData.MaxLoad * 0.1)    ' 10% of ultimate
            ' Calculate stiffness from the first two points of the curve
            If settlementPoints.Count >= 3 Then
                ' The stiffness is the change in Item1 divided by the change in Item2 between the
                ' first two kept points in array order, and it is set only when three or more
                ' points were kept. For points (1, 10) then (3, 30), it is (3 - 1) / (30 - 10) =
                ' 0.1.
                Dim p2 = settlementPoints(1) ' Second point
                Dim p1 = settlementPoints(0) ' First point
                ' A gap in Item2 of 0.001 or less leaves FinalStiffness at NaN instead of dividing
                ' by nearly zero.
                If Math.Abs(p2.Item2 - p1.Item2) > 0.001 Then
                    dataFlattenerCurveData.FinalStiffness = (p2.Item1 - p1.Item1) / (p2.Item2 - p1.Item2)
                End If
            End If
        End If
        Return dataFlattenerCurveData
    End Function

    ''' <summary>
    ''' Interpolates load value at a given displacement
    ''' </summary>
    Private Shared Function InterpolateLoadAtDisplacement(settlementPoints As List(Of Tuple(Of Double, Double)), targetDisplacement As Double) As Double
        ' The sort by Item2 is redone on every call, four times per curve. OrderBy is stable, so
        ' points with equal Item2 keep their array order.
        Dim sortedPoints = settlementPoints.OrderBy(Function(p) p.Item2).ToList() ' Sort by displacement
        ' Find the two points that bracket our target displacement
        For i As Integer = 0 To sortedPoints.Count - 2
            ' Pairs are checked from the lowest Item2 upward and the first bracketing pair wins;
            ' because both bounds are inclusive, a target equal to a shared point's Item2 is
            ' resolved by the lower pair.
            Dim p1 = sortedPoints(i)
            Dim p2 = sortedPoints(i + 1)

            If targetDisplacement >= p1.Item2 AndAlso targetDisplacement <= p2.Item2 Then
                ' Linear interpolation
                If Math.Abs(p2.Item2 - p1.Item2) > 0.001 Then
                    ' For pairs (2, 10) and (4, 20) with a target of 15, t = (15 - 10) / (20 - 10)
                    ' = 0.5, and the result is 2 + 0.5 × (4 - 2) = 3.
                    Dim t = (targetDisplacement - p1.Item2) / (p2.Item2 - p1.Item2)
                    Return p1.Item1 + t * (p2.Item1 - p1.Item1)
                Else
                    ' When the two Item2 values are within 0.001 of each other, the lower point's
                    ' Item1 is returned directly to avoid dividing by nearly zero.
                    Return p1.Item1
                End If
            End If
        Next
        ' If target displacement is outside range, return endpoints
        If sortedPoints.Count > 0 Then
            ' Targets below the lowest Item2 clamp to the first point's Item1, and targets above
            ' the highest clamp to the last point's Item1. With a single point the loop does not
            ' run, and any non-NaN target returns that point's Item1 here.
            If targetDisplacement <= sortedPoints.First().Item2 Then
                Return sortedPoints.First().Item1
            ElseIf targetDisplacement >= sortedPoints.Last().Item2 Then
                Return sortedPoints.Last().Item1
            End If
        End If
        ' Reached only for an empty list or a NaN target, since NaN fails every comparison above.
        Return Double.NaN
    End Function

    ''' <summary>
    ''' Extracts analysis results data including ultimate loads
    ''' </summary>
    Private Shared Function ExtractAnalysisResultsData(root As JsonElement) As DataTable
        ' Rows come from the root BearingCapacity branch, not from AnalysisResults: one row per
        ' BearingCapacityOneItem entry of each item, keyed by that item's ItemIndex.
        Dim dt As New DataTable("AnalysisResults")
        dt.Columns.Add("ItemIndex", GetType(Integer))
        dt.Columns.Add("StratrumName", GetType(String))
        dt.Columns.Add("Ultimate", GetType(Double))
        dt.Columns.Add("LimitQuantity", GetType(Double))
        dt.Columns.Add("Froces", GetType(Double))
        dt.Columns.Add("PileForcesMin", GetType(Double))
        dt.Columns.Add("SettleEdge", GetType(Integer))
        dt.Columns.Add("Stage", GetType(Integer))

        If root.TryGetProperty("BearingCapacity", Nothing) Then
            For Each item In root.GetProperty("BearingCapacity").EnumerateArray()
                Dim itemIndex As Integer = GetSafeIntValue(item, "ItemIndex")

                If item.TryGetProperty("BearingCapacityOneItem", Nothing) Then
                    For Each bearingCapacityOneItem In item.GetProperty("BearingCapacityOneItem").EnumerateArray()
                        Dim row As DataRow = dt.NewRow()
                        row("ItemIndex") = itemIndex
                        row("StratrumName") = GetSafeStringValue(bearingCapacityOneItem, "StratrumName")

                        ' Extract ultimate values
                        If bearingCapacityOneItem.TryGetProperty("BollasUltmately", Nothing) Then
                            ' The four load values come from the BollasUltmately child and stay
                            ' DBNull when it is absent; "Froces" is both the key read and the
                            ' column name.
                            Dim ultimate = bearingCapacityOneItem.GetProperty("BollasUltmately")
                            row("Ultimate") = GetSafeDoubleValue(ultimate, "Ultimate")
                            row("LimitQuantity") = GetSafeDoubleValue(ultimate, "LimitQuantity")
                            row("Froces") = GetSafeDoubleValue(ultimate, "Froces")
                            row("PileForcesMin") = GetSafeDoubleValue(ultimate, "PileForcesMin")
                        End If

                        ' Extract additional analysis data
                        If bearingCapacityOneItem.TryGetProperty("PilebcSFLD", Nothing) Then
                            ' SettleEdge and Stage are read as Int32 from PilebcSFLD, so a
                            ' fractional value becomes -1.
                            Dim pilebcSFLD = bearingCapacityOneItem.GetProperty("PilebcSFLD")
                            row("SettleEdge") = GetSafeIntValue(pilebcSFLD, "SettleEdge")
                            row("Stage") = GetSafeIntValue(pilebcSFLD, "Stage")
                        End If

                        dt.Rows.Add(row)
                    Next
                End If
            Next
        End If

        Return dt
    End Function

    ''' <summary>
    ''' Safely gets string values from a JsonElement
    ''' </summary>
    Private Shared Function GetSafeStringValue(element As JsonElement, Optional propertyName As String = "") As String
        ' Any exception, such as one raised for a non-object element, is caught and turned into
        ' "", so callers never see an error from this reader.
        Try
            ' With no property name, the element itself is read, which lets a caller pass a string
            ' element directly.
            If String.IsNullOrEmpty(propertyName) Then
                Return If(element.ValueKind = JsonValueKind.String, element.GetString(), "")
            Else
                Dim prop As JsonElement
                ' Only a JSON string yields text; a number, boolean, object or JSON null under
                ' that name yields "", the same as a missing property.
                Return If(element.TryGetProperty(propertyName, prop) AndAlso prop.ValueKind = JsonValueKind.String,
                      prop.GetString(), "")
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Safely gets double values from a JsonElement
    ''' </summary>
    Private Shared Function GetSafeDoubleValue(element As JsonElement, propertyName As String) As Double
        Try
            Dim prop As JsonElement
            ' Only JSON numbers are accepted, so a numeric value written as a string, such as
            ' "1.5", gives NaN. NaN is the missing marker throughout the tables and exports as the
            ' culture's NaN text.
            Return If(element.TryGetProperty(propertyName, prop) AndAlso prop.ValueKind = JsonValueKind.Number,
                  prop.GetDouble(), Double.NaN)
        Catch
            Return Double.NaN
        End Try
    End Function

    ''' <summary>
    ''' Safely gets integer values from a JsonElement
    ''' </summary>
    Private Shared Function GetSafeIntValue(element As JsonElement, propertyName As String) As Integer
        Try
            Dim prop As JsonElement
            ' GetInt32 throws for numbers with a fraction or outside the Int32 range, for example
            ' 2.5 or 3000000000; the Catch turns that into -1, the same value a missing property
            ' gives.
            Return If(element.TryGetProperty(propertyName, prop) AndAlso prop.ValueKind = JsonValueKind.Number,
                  prop.GetInt32(), -1)
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Safely gets boolean values from a JsonElement
    ''' </summary>
    Private Shared Function GetSafeBoolValue(element As JsonElement, propertyName As String) As Boolean
        Try
            Dim prop As JsonElement
            ' Missing properties and elements that are not objects both give False.
            If element.TryGetProperty(propertyName, prop) Then
                ' Only the JSON literals true and false are read as booleans; strings such as
                ' "true", numbers and other kinds give False.
                If prop.ValueKind = JsonValueKind.True OrElse prop.ValueKind = JsonValueKind.False Then
                    Return prop.GetBoolean()
                Else
                    Return prop.ValueKind = JsonValueKind.True
                End If
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Holds summary values of a settlement curve
    ''' </summary>
    Private Class CurveMetrics

        ''' <summary>
        ''' The defaults match the readers' missing markers, 0 points and NaN for every metric, so a
        ''' metric left unfilled exports as NaN.
        ''' </summary>
        Property PointCount As Integer = 0

        Property MaxLoad As Double = Double.NaN

        Property DisplacementAtMaxLoad As Double = Double.NaN

        Property LoadAtQuaternaryDisplacement As Double = Double.NaN

        Property LoadAtPrimaryDisplacement As Double = Double.NaN

        Property LoadAtSecondaryDisplacement As Double = Double.NaN

        Property MaxDisplacement As Double = Double.NaN
        Property LoadAtTertiaryDisplacement As Double = Double.NaN

        Property FinalStiffness As Double = Double.NaN

    End Class

    ''' <summary>
    ''' Writes one file per dictionary entry into outputDirectory, named from the dictionary key
    ''' rather than DataTable.TableName; for example, the key Piles produces DeepFND_Piles.csv.
    ''' </summary>
    Public Shared Sub ExportTablesToCSV(tables As Dictionary(Of String, DataTable),
                                       outputDirectory As String)
        For Each kvp In tables
            Dim tableName = kvp.Key
            Dim dt = kvp.Value

            ' A table with no rows produces no file, so any existing file with that name in the
            ' directory is left untouched.
            If dt.Rows.Count > 0 Then
                ' Path.Combine does not create the directory, and the StreamWriter below throws if
                ' the directory does not exist.
                Dim csvPath = Path.Combine(outputDirectory, $"DeepFND_{tableName}.csv")
                ExportDataTableToCSV(dt, csvPath)
            End If
        Next
    End Sub

    Public Shared Sub ExportDataTableToCSV(dt As DataTable, filePath As String)
        ' StreamWriter opened on a path writes UTF-8 without a byte-order mark and replaces any
        ' existing file; the Using block closes the file even if a write fails.
        Using writer As New StreamWriter(filePath)
            ' Header names are written unquoted in column order, and ItemArray below follows the
            ' same order, so each data line lines up with the header.
            Dim headers = dt.Columns.Cast(Of DataColumn).Select(Function(col) col.ColumnName).ToArray()
            writer.WriteLine(String.Join(",", headers))

            For Each row As DataRow In dt.Rows
                ' Every value is wrapped in double quotes and formatted with the current culture
                ' by string interpolation, so a comma decimal separator stays inside one field.
                ' DBNull renders as an empty string, so fields that were never set appear as "".
                Dim fields = row.ItemArray.Select(Function(field) $"""{field}""").ToArray()
                writer.WriteLine(String.Join(",", fields))
            Next
        End Using
    End Sub


End Class
