' Turns parsed spreadsheet tables into typed records for a pile-design model: project details,
' locations, geology, piezometric heads, soil parameters, SPT, CPT, Atterberg and triaxial
' results, piles, bored and driven installation details, pile tests and static load tests. Each
' extractor takes one DingoDataTable, returns an empty result when the table is Nothing or has no
' rows, and otherwise walks its rows as lookups from column code to string. Present columns are
' copied as text or parsed through SafeParseDouble or SafeParseInteger. Every list extractor keeps
' a row only when its identifying key is non-empty. The methods share no state, so they can be
' called in any order.
Option Explicit On
Imports DeepFND.DeepsoilSite_Snippets
Imports DeepFND.MOD_ImportDPile


Partial Module MOD_ImportDingo
    Partial Public Class DingoExcelImporter
        ''' <summary>
        ''' Reads the project sheet as name/value pairs: in each row the first value is the
        ''' parameter name and the second is its value. The Id comes from the header row and the
        ''' Name from the field-id row, so this one table supplies all three sources.
        ''' </summary>
        Private Function ExtractProjectInfo(projTable As DingoDataTable) As DingoProjectInfo
            Dim projInfo As New DingoProjectInfo
            ' Returns a blank DingoProjectInfo rather than Nothing, so callers always get an
            ' object. On this early exit the Name fallback below is skipped too.
            If projTable Is Nothing OrElse projTable.Rows.Count = 0 Then Return projInfo

            ' Headers(1) is the second header cell, which needs at least two headers; with fewer,
            ' Id is left at its default.
            If projTable.Headers.Length >= 2 Then
                projInfo.Id = projTable.Headers(1)                ' Cell (2, 1)
            End If

            For i = 0 To projTable.Rows.Count - 1
                Dim projRow = projTable.Rows(i)
                ' Rows with fewer than two entries carry no value to pair with a name and are
                ' skipped whole.
                If projRow.Count >= 2 Then
                    Dim keys As String() = projRow.Keys.ToArray()
                    Dim vals As String() = projRow.Values.ToArray()
                    ' Relies on the row's values coming back in column order, so the name cell is
                    ' first.
                    Dim s1 = vals(0)                  ' This is the parameter key (e.g., "Location")
                    Dim s2 = ""
                    If projRow.Count > 1 Then
                        s2 = vals(1)                  ' This is the value (e.g., "Winnipeg")
                    End If
                    ' The match is exact and case-sensitive, so "location" or "Location " with a
                    ' trailing space falls through to Case Else and is ignored.
                    Select Case s1
                        Case "Location"
                            projInfo.Location = s2
                        Case "Year"
                            projInfo.Year = s2
                        Case "Remarks"
                            projInfo.Remarks = s2
                        Case "Reference Level"
                            projInfo.Reference = s2
                        ' "Level Source" is recognised but stores nothing, exactly like Case Else.
                        Case "Level Source"
                        Case "Groundwater depth"
                            ' Only the first row whose number parses sets the level. If an earlier
                            ' row fails to parse, the level stays Nothing and a later row can
                            ' still set it.
                            If projInfo.GroundWaterLevel Is Nothing Then
                                ' Takes the first run of digits, with an optional dot and
                                ' fraction, anywhere in the text. For example, "approx. 3.5 m
                                ' below GL" gives 3.5 and "12m" gives 12. A leading minus sign is
                                ' not part of the pattern, so "-2.0" gives 2.0.
                                Dim match = System.Text.RegularExpressions.Regex.Match(s2, "\d+\.?\d*")
                                Dim t As Double
                                ' The pattern matches a dot decimal, so it is parsed with the
                                ' invariant culture.
                                If match.Success AndAlso Double.TryParse(match.Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, t) Then projInfo.GroundWaterLevel = t
                            End If
                        Case Else
                    End Select
                End If
            Next i

            ' Name is not assigned in the loop above. When it is still empty and the field-id row
            ' has two entries, it becomes the first two joined by a space: FieldIds "P12" and
            ' "Depot" give "P12 Depot".
            If String.IsNullOrEmpty(projInfo.Name) AndAlso projTable.FieldIds.Length >= 2 Then _
        projInfo.Name = projTable.FieldIds(0) + " " + projTable.FieldIds(1)                ' Row 1 contains the project name and description
            Return projInfo
        End Function


        ''' <summary>
        ''' Builds one DingoLocation per row. Every field, including the coordinates and levels, is
        ''' copied as raw text with no numeric parsing.
        ''' </summary>
        Private Function ExtractLocations(locaTable As DingoDataTable) As List(Of DingoLocation)
            Dim locationList As New List(Of DingoLocation)
            If locaTable Is Nothing OrElse locaTable.Rows.Count = 0 Then Return locationList

            For Each row In locaTable.Rows
                Dim location As New DingoLocation
                ' A row without LOCA_ID leaves Id unset, and the check below then drops it.
                If row.ContainsKey("LOCA_ID") Then location.Id = row("LOCA_ID")
                If row.ContainsKey("LOCA_NATE") Then location.Easting = row("LOCA_NATE")
                If row.ContainsKey("LOCA_NATN") Then location.Northing = row("LOCA_NATN")
                If row.ContainsKey("LOCA_GL") Then location.GroundLevel = row("LOCA_GL")
                If row.ContainsKey("LOCA_FDEP") Then location.FinalDepth = row("LOCA_FDEP")
                If row.ContainsKey("LOCA_SOU") Then location.Source = row("LOCA_SOU")
                If row.ContainsKey("LOCA_REM") Then location.Remarks = row("LOCA_REM")
                ' Rows are not merged or de-duplicated, so a LOCA_ID repeated in the sheet yields
                ' several locations with the same Id.
                If location.Id IsNot Nothing AndAlso location.Id <> "" Then
                    locationList.Add(location)
                End If
            Next
            Return locationList
        End Function

        ''' <summary>
        ''' Builds geology layers tied to a location through LOCA_ID. Top and base depths go through
        ''' SafeParseDouble, while the codes and description stay as text.
        ''' </summary>
        Private Function ExtractGeology(geolTable As DingoDataTable) As List(Of GeologyLayer)
            Dim geologyList As New List(Of GeologyLayer)
            If geolTable Is Nothing OrElse geolTable.Rows.Count = 0 Then Return geologyList

            For Each row In geolTable.Rows
                Dim layer As New GeologyLayer
                If row.ContainsKey("LOCA_ID") Then layer.LocationId = row("LOCA_ID")
                ' No check is made that the top lies above the base, and layers keep the sheet's
                ' row order without sorting.
                If row.ContainsKey("GEOL_TOP") Then layer.TopDepth = SafeParseDouble(row("GEOL_TOP"))
                If row.ContainsKey("GEOL_BASE") Then layer.BaseDepth = SafeParseDouble(row("GEOL_BASE"))
                If row.ContainsKey("GEOL_LEG") Then layer.LegendCode = row("GEOL_LEG")
                If row.ContainsKey("GEOL_GEOL") Then layer.GeologyCode = row("GEOL_GEOL")
                If row.ContainsKey("GEOL_DESC") Then layer.Description = row("GEOL_DESC")
                ' A layer without a location id is dropped even if its depths and description are
                ' filled.
                If layer.LocationId IsNot Nothing AndAlso layer.LocationId <> "" Then
                    geologyList.Add(layer)
                End If
            Next
            Return geologyList
        End Function

        ''' <summary>
        ''' Builds piezometric readings. Unlike the other extractors, a row is kept only when
        ''' PIEZ_HEAD is present and parses as a number, as well as having a location id.
        ''' </summary>
        Private Function ExtractPiezometricHead(pTable As DingoDataTable) As List(Of DingoPiezometricHead)
            Dim PHeadlist As New List(Of DingoPiezometricHead)
            If pTable Is Nothing OrElse pTable.Rows.Count = 0 Then Return PHeadlist

            For Each row In pTable.Rows
                Dim Piezometric As New DingoPiezometricHead
                If row.ContainsKey("LOCA_ID") Then Piezometric.LocationId = row("LOCA_ID")
                ' SAMP_TOP goes through SafeParseDouble, so a bad depth does not reject the row;
                ' only the head value does.
                If row.ContainsKey("SAMP_TOP") Then Piezometric.TopDepth = SafeParseDouble(row("SAMP_TOP"))
                If row.ContainsKey("SAMP_REF") Then Piezometric.SampleRef = row("SAMP_REF")
                Try
                    ' The Add sits inside this branch, so a row lacking the PIEZ_HEAD column is
                    ' skipped silently, without reaching the Catch.
                    If row.ContainsKey("PIEZ_HEAD") Then
                        ' Double.TryParse here uses the current culture, unlike the invariant
                        ' parse used for groundwater depth in ExtractProjectInfo. A failed parse
                        ' such as "n/a" throws, which jumps to the Catch and skips the row.
                        If Not Double.TryParse(row("PIEZ_HEAD"), Piezometric.PiezometricHead) Then Throw New Exception
                        If Piezometric.LocationId IsNot Nothing AndAlso Piezometric.LocationId <> "" Then
                            PHeadlist.Add(Piezometric)
                        End If

                    End If
                Catch ex As Exception
                    ' Skip rows with invalid piezometric head values
                End Try
            Next
            Return PHeadlist
        End Function

        ''' <summary>
        ''' Builds soil parameter rows grouped by geology code rather than by location. A parameter
        ''' row with no LOCA_ID is still kept as long as GEOL_GEOL is filled.
        ''' </summary>
        Private Function ExtractParameters(paraTable As DingoDataTable) As List(Of DingoParameter)
            Dim parameterList As New List(Of DingoParameter)
            If paraTable Is Nothing OrElse paraTable.Rows.Count = 0 Then Return parameterList

            For Each row In paraTable.Rows
                Dim parameter As New DingoParameter
                If row.ContainsKey("GEOL_GEOL") Then parameter.GeologyCode = row("GEOL_GEOL")
                If row.ContainsKey("GEOL_DESC") Then parameter.GeologyDescription = row("GEOL_DESC")
                ' All parameter values, including the numeric ones, are stored as text exactly as
                ' they appear in the sheet.
                If row.ContainsKey("PARA_BU") Then parameter.BulkDensity = row("PARA_BU")
                If row.ContainsKey("PARA_UN") Then parameter.Undrained = row("PARA_UN")
                If row.ContainsKey("PARA_CRI") Then parameter.CriticalState = row("PARA_CRI")
                If row.ContainsKey("PARA_EFF") Then parameter.EffectiveAngle = row("PARA_EFF")
                If row.ContainsKey("PARA_CON") Then parameter.Consolidation = row("PARA_CON")
                If row.ContainsKey("PARA_SPT") Then parameter.SPTValue = row("PARA_SPT")
                If row.ContainsKey("PARA_MC") Then parameter.MoistureContent = row("PARA_MC")
                If row.ContainsKey("PARA_LL") Then parameter.LiquidLimit = row("PARA_LL")
                If row.ContainsKey("PARA_PI") Then parameter.PlasticityIndex = row("PARA_PI")
                If row.ContainsKey("PARA_UNC") Then parameter.UnconfinedCompression = row("PARA_UNC")
                If row.ContainsKey("LOCA_ID") Then parameter.Location = row("LOCA_ID")
                If row.ContainsKey("PARA_REM") Then parameter.Remarks = row("PARA_REM")
                ' The geology code is the only required key here.
                If parameter.GeologyCode IsNot Nothing AndAlso parameter.GeologyCode <> "" Then
                    parameterList.Add(parameter)
                End If
            Next
            Return parameterList
        End Function

        ''' <summary>
        ''' Builds SPT results. Two pairs of columns feed the same field, and the later assignment
        ''' wins when both columns are present.
        ''' </summary>
        Private Function ExtractSPTData(isptTable As DingoDataTable) As List(Of DingoSPTResult)
            Dim sptList As New List(Of DingoSPTResult)
            If isptTable Is Nothing OrElse isptTable.Rows.Count = 0 Then Return sptList

            For Each row In isptTable.Rows
                Dim sptResult As New DingoSPTResult
                If row.ContainsKey("LOCA_ID") Then sptResult.LocationId = row("LOCA_ID")
                ' If a row has both ISPT_DPTH "1.5" and ISPT_TOP "2.0", Depth ends up as 2.0
                ' because ISPT_TOP is assigned second.
                If row.ContainsKey("ISPT_DPTH") Then sptResult.Depth = SafeParseDouble(row("ISPT_DPTH"))
                If row.ContainsKey("ISPT_TOP") Then sptResult.Depth = SafeParseDouble(row("ISPT_TOP"))
                ' ISPT_NVAL is parsed as an integer and ISPT_SPTN as a double. When both are
                ' present, the ISPT_SPTN value replaces the ISPT_NVAL one.
                If row.ContainsKey("ISPT_NVAL") Then sptResult.TestValue = SafeParseInteger(row("ISPT_NVAL"))
                If row.ContainsKey("ISPT_SPTN") Then sptResult.TestValue = SafeParseDouble(row("ISPT_SPTN"))
                If row.ContainsKey("ISPT_CVAL") Then sptResult.CorrectedValue = SafeParseDouble(row("ISPT_CVAL"))
                ' The seating and main drive blow records are kept as text, not parsed.
                If row.ContainsKey("ISPT_SEAT") Then sptResult.SeatingDrive = row("ISPT_SEAT")
                If row.ContainsKey("ISPT_MAIN") Then sptResult.MainDrive = row("ISPT_MAIN")
                If row.ContainsKey("ISPT_REM") Then sptResult.Remarks = row("ISPT_REM")
                If sptResult.LocationId IsNot Nothing AndAlso sptResult.LocationId <> "" Then
                    sptList.Add(sptResult)
                End If
            Next
            Return sptList
        End Function

        ''' <summary>
        ''' Builds CPT data points. Besides the location id, a point needs a depth: a row with no
        ''' ICPT_TOP, or one whose parsed depth is Nothing, is dropped.
        ''' </summary>
        Private Function ExtractCPTData(cptTable As DingoDataTable) As List(Of CPTDataPointDingo)
            Dim cptList As New List(Of CPTDataPointDingo)
            If cptTable Is Nothing OrElse cptTable.Rows.Count = 0 Then Return cptList
            For Each row In cptTable.Rows
                With row
                    Dim cPTDataPoint As New CPTDataPointDingo
                    If row.ContainsKey("LOCA_ID") Then cPTDataPoint.LocationId = row("LOCA_ID")
                    If row.ContainsKey("ICPT_TOP") Then cPTDataPoint.Depth = SafeParseDouble(row("ICPT_TOP"))
                    If row.ContainsKey("ICPT_QT") Then cPTDataPoint.QtValue = SafeParseDouble(row("ICPT_QT"))
                    If row.ContainsKey("ICPT_QC") Then cPTDataPoint.QcValue = SafeParseDouble(row("ICPT_QC"))
                    If row.ContainsKey("ICPT_FS") Then cPTDataPoint.FsValue = SafeParseDouble(row("ICPT_FS"))
                    ' ICPT_U0 and ICPT_U1 both write to U1Value, so when both columns exist the
                    ' ICPT_U1 value is the one kept.
                    If row.ContainsKey("ICPT_U0") Then cPTDataPoint.U1Value = SafeParseDouble(row("ICPT_U0"))
                    If row.ContainsKey("ICPT_U1") Then cPTDataPoint.U1Value = SafeParseDouble(row("ICPT_U1"))
                    If row.ContainsKey("ICPT_U2") Then cPTDataPoint.U2Value = SafeParseDouble(row("ICPT_U2"))
                    If row.ContainsKey("ICPT_RF") Then cPTDataPoint.RfValue = SafeParseDouble(row("ICPT_RF"))
                    If row.ContainsKey("ICPT_TYPE") Then cPTDataPoint.SoilType = row("ICPT_TYPE")
                    If row.ContainsKey("ICPT_REM") Then cPTDataPoint.Remarks = row("ICPT_REM")
                    If cPTDataPoint.LocationId IsNot Nothing AndAlso cPTDataPoint.LocationId <> "" Then
                        ' Depth is tested against Nothing, so a depth of 0 is kept; only a missing
                        ' depth removes the point.
                        If Not cPTDataPoint.Depth Is Nothing Then
                            cptList.Add(cPTDataPoint)
                        End If
                    End If
                End With 'row
            Next 'row
            Return cptList
        End Function

        ''' <summary>
        ''' Builds Atterberg limit results. Every numeric column goes through SafeParseDouble, and
        ''' only the description stays as text.
        ''' </summary>
        Private Function ExtractAtterbergLimits(llplTable As DingoDataTable) As List(Of AtterbergLimit)
            Dim listAtterbergLimits As New List(Of AtterbergLimit)
            If llplTable Is Nothing OrElse llplTable.Rows.Count = 0 Then Return listAtterbergLimits
            For Each row In llplTable.Rows
                With row
                    Dim Atterbergdatapoint As New AtterbergLimit
                    If row.ContainsKey("LOCA_ID") Then Atterbergdatapoint.LocationId = row("LOCA_ID")
                    If row.ContainsKey("LLPL_DPTH") Then Atterbergdatapoint.Depth = SafeParseDouble(row("LLPL_DPTH"))
                    If row.ContainsKey("LLPL_MC") Then Atterbergdatapoint.MoistureContent = SafeParseDouble(row("LLPL_MC"))
                    If row.ContainsKey("LLPL_LL") Then Atterbergdatapoint.LiquidLimit = SafeParseDouble(row("LLPL_LL"))
                    If row.ContainsKey("LLPL_PL") Then Atterbergdatapoint.PlasticLimit = SafeParseDouble(row("LLPL_PL"))
                    ' The plasticity index is read from its own column and is not recomputed from
                    ' the liquid and plastic limits, so a sheet where PI differs from LL minus PL
                    ' keeps both values as given.
                    If row.ContainsKey("LLPL_PI") Then Atterbergdatapoint.PlasticityIndex = SafeParseDouble(row("LLPL_PI"))
                    If row.ContainsKey("LLPL_DESC") Then Atterbergdatapoint.Description = row("LLPL_DESC")
                    ' A row is kept only with a non-empty location id; missing depth or limits do
                    ' not drop it.
                    If Atterbergdatapoint.LocationId IsNot Nothing AndAlso Atterbergdatapoint.LocationId <> "" Then listAtterbergLimits.Add(Atterbergdatapoint)
                End With 'row
            Next 'row
            Return listAtterbergLimits
        End Function

        ''' <summary>
        ''' Builds triaxial test results from columns under both TRIT_ and TRIG_ codes plus SAMP_TOP
        ''' for depth, so the source table must carry all of these headings for every field to be
        ''' filled.
        ''' </summary>
        Private Function ExtractTriaxialTests(trigTable As DingoDataTable) As List(Of DingoTriaxialTest)
            Dim triaxialTests As New List(Of DingoTriaxialTest)
            If trigTable Is Nothing OrElse trigTable.Rows.Count = 0 Then Return triaxialTests

            For Each row In trigTable.Rows
                Dim triaxial As New DingoTriaxialTest
                If row.ContainsKey("LOCA_ID") Then triaxial.LocationId = row("LOCA_ID")
                If row.ContainsKey("SAMP_TOP") Then triaxial.Depth = SafeParseDouble(row("SAMP_TOP"))
                If row.ContainsKey("TRIT_CU") Then triaxial.UndrainedShearStrength = SafeParseDouble(row("TRIT_CU"))
                If row.ContainsKey("TRIG_CELL") Then triaxial.CellPressure = SafeParseDouble(row("TRIG_CELL"))
                If row.ContainsKey("TRIT_SDIA") Then triaxial.SpecimenDiameter = SafeParseDouble(row("TRIT_SDIA"))
                If row.ContainsKey("TRIG_TYPE") Then triaxial.TestType = row("TRIG_TYPE")
                If row.ContainsKey("TRIG_REM") Then triaxial.Remarks = row("TRIG_REM")
                ' The location id is the only required value, so a row with no strength figure
                ' still appears in the list.
                If triaxial.LocationId IsNot Nothing AndAlso triaxial.LocationId <> "" Then
                    triaxialTests.Add(triaxial)
                End If
            Next
            Return triaxialTests
        End Function


        ''' <summary>
        ''' Builds pile records keyed by PILE_ID. Dimensions, areas, levels and the design load go
        ''' through SafeParseDouble; material, installation method, shape, purpose and concrete
        ''' classes stay as text.
        ''' </summary>
        Private Function ExtractPiles(pileTable As DingoDataTable) As List(Of DingoPile)
            Dim piles As New List(Of DingoPile)
            If pileTable Is Nothing OrElse pileTable.Rows.Count = 0 Then Return piles

            For Each row In pileTable.Rows
                Dim pile As New DingoPile
                If row.ContainsKey("PILE_ID") Then pile.Id = row("PILE_ID")
                If row.ContainsKey("PILE_CON") Then pile.Material = row("PILE_CON")
                If row.ContainsKey("PILE_INST") Then pile.InstallationMethod = row("PILE_INST")
                If row.ContainsKey("PILE_LEN") Then pile.Length = SafeParseDouble(row("PILE_LEN"))
                If row.ContainsKey("PILE_GL") Then pile.GroundLevel = SafeParseDouble(row("PILE_GL"))
                If row.ContainsKey("PILE_BASE") Then pile.BaseLevel = SafeParseDouble(row("PILE_BASE"))
                ' PILE_SLVD feeds CasingDepth and PILE_FYTP feeds SupportFluid. These are the
                ' mappings least visible from the codes, so change them only together with the
                ' sheet layout.
                If row.ContainsKey("PILE_SLVD") Then pile.CasingDepth = SafeParseDouble(row("PILE_SLVD"))
                If row.ContainsKey("PILE_CAS") Then pile.CasingType = row("PILE_CAS")
                If row.ContainsKey("PILE_CIRC") Then pile.ShaftCircumference = SafeParseDouble(row("PILE_CIRC"))
                If row.ContainsKey("PILE_ASH") Then pile.ShaftArea = SafeParseDouble(row("PILE_ASH"))
                If row.ContainsKey("PILE_ABS") Then pile.BaseArea = SafeParseDouble(row("PILE_ABS"))
                If row.ContainsKey("PILE_SHAP") Then pile.Shape = row("PILE_SHAP")
                If row.ContainsKey("PILE_DIM") Then pile.Dimension = SafeParseDouble(row("PILE_DIM"))
                If row.ContainsKey("PILE_BDIM") Then pile.BaseDimension = SafeParseDouble(row("PILE_BDIM"))
                If row.ContainsKey("PILE_THCK") Then pile.WallThickness = SafeParseDouble(row("PILE_THCK"))
                If row.ContainsKey("PILE_PURP") Then pile.Purpose = row("PILE_PURP")
                If row.ContainsKey("PILE_DSWL") Then pile.DesignLoad = SafeParseDouble(row("PILE_DSWL"))
                If row.ContainsKey("PILE_REM") Then pile.Remarks = row("PILE_REM")
                If row.ContainsKey("PILE_CSTR") Then pile.ConcreteStrengthClass = row("PILE_CSTR")
                If row.ContainsKey("PILE_CDC") Then pile.ConcreteDesignClass = row("PILE_CDC")
                If row.ContainsKey("PILE_FYTP") Then pile.SupportFluid = row("PILE_FYTP")
                ' Piles are kept in sheet order, and a repeated PILE_ID produces more than one
                ' pile.
                If pile.Id IsNot Nothing AndAlso pile.Id <> "" Then
                    piles.Add(pile)
                End If
            Next
            Return piles
        End Function

        ''' <summary>
        ''' Builds bored-pile installation details linked to a pile by PILE_ID. The stage times are
        ''' stored as the raw text from the sheet, and only the diameter is parsed.
        ''' </summary>
        Private Function ExtractBoredDetails(boreTable As DingoDataTable) As List(Of DingoBoredPileDetail)
            Dim boredDetails As New List(Of DingoBoredPileDetail)
            If boreTable Is Nothing OrElse boreTable.Rows.Count = 0 Then Return boredDetails

            For Each row In boreTable.Rows
                Dim details As New DingoBoredPileDetail
                If row.ContainsKey("PILE_ID") Then details.PileId = row("PILE_ID")
                If row.ContainsKey("BORE_PRE") Then details.StartTime = row("BORE_PRE")
                If row.ContainsKey("BORE_SHAF") Then details.ShaftBoredTime = row("BORE_SHAF")
                If row.ContainsKey("BORE_BASE") Then details.BaseBoredTime = row("BORE_BASE")
                If row.ContainsKey("BORE_CONC") Then details.ConcretedTime = row("BORE_CONC")
                If row.ContainsKey("BORE_DIA") Then details.Diameter = SafeParseDouble(row("BORE_DIA"))
                If row.ContainsKey("BORE_REM") Then details.Remarks = row("BORE_REM")
                If row.ContainsKey("BORE_GRO") Then details.GroutDetails = row("BORE_GRO")
                ' A detail row without a pile id cannot be linked to a pile and is dropped.
                If details.PileId IsNot Nothing AndAlso details.PileId <> "" Then
                    boredDetails.Add(details)
                End If
            Next
            Return boredDetails
        End Function

        ''' <summary>
        ''' Builds driven-pile installation details. Blows go through SafeParseInteger, installation
        ''' rate and penetration through SafeParseDouble, and the time and shoe or grout fields stay
        ''' as text.
        ''' </summary>
        Private Function ExtractDrivenDetails(drivTable As DingoDataTable) As List(Of DingoDrivenPileDetail)
            Dim drivDetails As New List(Of DingoDrivenPileDetail)
            If drivTable Is Nothing OrElse drivTable.Rows.Count = 0 Then Return drivDetails

            For Each row In drivTable.Rows
                Dim drivPile As New DingoDrivenPileDetail
                If row.ContainsKey("PILE_ID") Then drivPile.PileId = row("PILE_ID")
                If row.ContainsKey("DRIV_PRE") Then drivPile.PreboreTime = row("DRIV_PRE")
                If row.ContainsKey("DRIV_TIM") Then drivPile.DrivingTime = row("DRIV_TIM")
                If row.ContainsKey("DRIV_INST") Then drivPile.InstallationRate = SafeParseDouble(row("DRIV_INST"))
                If row.ContainsKey("DRIV_CAST") Then drivPile.CastTime = row("DRIV_CAST")
                ' Blow counts are parsed as whole numbers, unlike the double-parsed numeric fields
                ' around them.
                If row.ContainsKey("DRIV_BLOW") Then drivPile.Blows = SafeParseInteger(row("DRIV_BLOW"))
                If row.ContainsKey("DRIV_PEN") Then drivPile.Penetration = SafeParseDouble(row("DRIV_PEN"))
                If row.ContainsKey("DRIV_SHOE") Then drivPile.ShoeDetails = row("DRIV_SHOE")
                If row.ContainsKey("DRIV_GRO") Then drivPile.GroutDetails = row("DRIV_GRO")
                If row.ContainsKey("DRIV_REM") Then drivPile.Remarks = row("DRIV_REM")
                ' Only the pile id is required; a row with no driving data is still kept.
                If drivPile.PileId IsNot Nothing AndAlso drivPile.PileId <> "" Then
                    drivDetails.Add(drivPile)
                End If
            Next
            Return drivDetails
        End Function

        ''' <summary>
        ''' Builds pile test headers. Each row links a test id to a pile, and the static load test
        ''' rows below refer back through the same PILE_ID and PTST_ID pair.
        ''' </summary>
        Private Function ExtractPileTests(ptstTable As DingoDataTable) As List(Of DingoPileTest)
            Dim pileTests As New List(Of DingoPileTest)
            If ptstTable Is Nothing OrElse ptstTable.Rows.Count = 0 Then Return pileTests

            For Each row In ptstTable.Rows
                Dim pileTest As New DingoPileTest
                If row.ContainsKey("PILE_ID") Then pileTest.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then pileTest.TestId = row("PTST_ID")
                If row.ContainsKey("PTST_TYPE") Then pileTest.LoadingType = row("PTST_TYPE")
                ' Time from installation is kept as text, while the test rate is parsed as a
                ' number.
                If row.ContainsKey("PTST_TIM") Then pileTest.TimeFromInstall = row("PTST_TIM")
                If row.ContainsKey("PTST_RATE") Then pileTest.TestRate = SafeParseDouble(row("PTST_RATE"))
                If row.ContainsKey("PTST_REM") Then pileTest.Remarks = row("PTST_REM")
                ' A test row is kept when PILE_ID is filled, even if PTST_ID is empty.
                If pileTest.PileId IsNot Nothing AndAlso pileTest.PileId <> "" Then
                    pileTests.Add(pileTest)
                End If
            Next
            Return pileTests
        End Function

        ''' <summary>
        ''' Builds static load test readings. Load and settlement come from the first columns (LOA1,
        ''' SET1), and up to three more load cells (2 to 4) each carry a depth, a load and a
        ''' settlement.
        ''' </summary>
        Private Function ExtractStaticLoadTests(psltTable As DingoDataTable) As List(Of DingoStaticLoadTestResult)
            Dim staticLoadTests As New List(Of DingoStaticLoadTestResult)
            If psltTable Is Nothing OrElse psltTable.Rows.Count = 0 Then Return staticLoadTests

            For Each row In psltTable.Rows
                Dim staticLoadTest As New DingoStaticLoadTestResult
                If row.ContainsKey("PILE_ID") Then staticLoadTest.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then staticLoadTest.TestId = row("PTST_ID")
                If row.ContainsKey("PSLT_LOA1") Then staticLoadTest.Load = SafeParseDouble(row("PSLT_LOA1"))
                If row.ContainsKey("PSLT_SET1") Then staticLoadTest.Settlement = SafeParseDouble(row("PSLT_SET1"))
                If row.ContainsKey("PSLT_TIME") Then staticLoadTest.Time = SafeParseDouble(row("PSLT_TIME"))
                ' Load cell depths are stored as text, while their loads and settlements are
                ' parsed as doubles, so depth comparisons need converting first.
                If row.ContainsKey("PSLT_LOC2") Then staticLoadTest.LoadCell2Depth = row("PSLT_LOC2")
                If row.ContainsKey("PSLT_LOA2") Then staticLoadTest.LoadCell2Load = SafeParseDouble(row("PSLT_LOA2"))
                If row.ContainsKey("PSLT_SET2") Then staticLoadTest.LoadCell2Settlement = SafeParseDouble(row("PSLT_SET2"))
                If row.ContainsKey("PSLT_LOC3") Then staticLoadTest.LoadCell3Depth = row("PSLT_LOC3")
                If row.ContainsKey("PSLT_LOA3") Then staticLoadTest.LoadCell3Load = SafeParseDouble(row("PSLT_LOA3"))
                If row.ContainsKey("PSLT_SET3") Then staticLoadTest.LoadCell3Settlement = SafeParseDouble(row("PSLT_SET3"))
                If row.ContainsKey("PSLT_LOC4") Then staticLoadTest.LoadCell4Depth = row("PSLT_LOC4")
                If row.ContainsKey("PSLT_LOA4") Then staticLoadTest.LoadCell4Load = SafeParseDouble(row("PSLT_LOA4"))
                If row.ContainsKey("PSLT_SET4") Then staticLoadTest.LoadCell4Settlement = SafeParseDouble(row("PSLT_SET4"))
                If row.ContainsKey("PSLT_DESC") Then staticLoadTest.Description = row("PSLT_DESC")
                ' Rows are kept by pile id alone, so a reading with no PTST_ID is still added and
                ' cannot be matched to a specific test.
                If staticLoadTest.PileId IsNot Nothing AndAlso staticLoadTest.PileId <> "" Then
                    staticLoadTests.Add(staticLoadTest)
                End If
            Next
            Return staticLoadTests
        End Function

    End Class

End Module
