Partial Module CptAnalysis

    Partial Public Class CptSounding


        ''' <summary>
        ''' Model coordinates of the sounding. ExportToJSON writes CoordinateY and CoordinateZ under
        ''' the keys "y" and "z", next to CoordinateX under "x".
        ''' </summary>
        Public CoordinateY As Double
        Public CoordinateZ As Double
        ''' <summary>
        ''' The geographic position is exported unchanged under the keys "Latitude" and "Longitude".
        ''' </summary>
        Public Latitude As Double
        Public Longitude As Double

        ''' <summary>
        ''' Reads a text file already opened under fileNumber, line by line until EOF, and builds
        ''' LogPoints from it. Header lines starting with "#" are skipped, except #COLUMN_INFO
        ''' lines. Each of those records a zero-based column and a type code for one quantity. Every
        ''' other line is a data row, parsed with that column map. A row only fills the types
        ''' registered so far, so header lines must come before the rows they describe. After the
        ''' last line, the unit names collected from the header go to HandleACSUnits.
        ''' </summary>
        Public Sub ImportGEFDrillingRecord(ByRef fileNumber As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim qtUnit As String
            Dim depthUnit As String
            Dim porePressureUnit As String
            ' r holds the upper bound of LogPoints after the latest data row. It stays -1 when the
            ' file has no data rows, and then the post-processing at the end is skipped.
            Dim r As Integer = -1

            ' store the column No that has saved each quantity
            Dim FieldColumnNo As New List(Of Integer)
            ' TypeColumnNo runs parallel to FieldColumnNo and ColumnNames, so entry k of each
            ' describes the same #COLUMN_INFO line. Codes are 0 depth, 1 cone resistance, 2 sleeve
            ' friction and 3 pore pressure. An unrecognised unit word gets -1, which the data loop
            ' ignores.
            Dim TypeColumnNo As New List(Of Integer)
            Dim ColumnNames As New List(Of String)
            Dim j As Integer

            ' Name is cleared on every import, and this method does not set it again.
            Name = ""
            While Not EOF(fileNumber)
                Dim line As String = LineInput(fileNumber)
                If line IsNot Nothing Then

                    If line.StartsWith("#") Then
                        'Line In ID Record 
                        'we extract only the #COLUMN_INFO= lines
                        If line.StartsWith("#COLUMN_INFO") Then
                            'first: ID
                            Dim parts() As String = line.Split(",")
                            ' The field before the first comma is split on "=", and its second
                            ' piece is the 1-based column number; "#COLUMN_INFO=3" stores index 2.
                            ' A line without "=" or with a non-numeric number throws, and the
                            ' exception leaves the method.
                            Dim columnIndex As Integer = CInt(parts(0).Split("=")(1)) - 1
                            FieldColumnNo.Add(columnIndex)
                            ' The second comma field is kept as the column name. It is also the
                            ' value the unit variables below receive.
                            parts(1) = parts(1).Replace("#COLUMN_INFO=", "")
                            ColumnNames.Add(parts(1))

                            ' The third field must equal the unit word with no surrounding spaces,
                            ' otherwise the column gets code -1. The case comments in the data
                            ' loop name the quantity each code feeds.
                            Select Case parts(2)
                                Case "centimetres"
                                    TypeColumnNo.Add(0)
                                    depthUnit = parts(1)
                                Case "millimetres"
                                    TypeColumnNo.Add(1)
                                    qtUnit = parts(1)
                                Case "newtons"
                                    TypeColumnNo.Add(2)
                                Case "bar"
                                    TypeColumnNo.Add(3)
                                    porePressureUnit = parts(1)
                                Case Else
                                    TypeColumnNo.Add(-1)
                            End Select

                        End If
                    Else
                        ' Check the -- not starting with CPT ID RECORD
                        Dim parts() As String = line.Split(" ")


                        ' Each non-header line is one reading. Fields are counted by single
                        ' spaces, so two spaces in a row create an empty field and shift every
                        ' later column index. A column index beyond the number of fields throws.
                        If (parts IsNot Nothing) Then
                            ' The point to fill is taken as the last element of LogPoints after
                            ' AddCPTlogPoint runs.
                            AddCPTlogPoint()
                            r = LogPoints.GetUpperBound(0)
                            For iz As Integer = 0 To TypeColumnNo.Count - 1
                                Select Case TypeColumnNo(iz)
                                    Case 0 ' Depth
                                        ' The string field is converted to Double on assignment.
                                        ' Each point's StartDepth is the previous point's
                                        ' EndDepth, and the first point keeps its default
                                        ' StartDepth. Example: depths 0.02 then 0.04 give the
                                        ' second point the interval 0.02 to 0.04.
                                        LogPoints(r).EndDepth = parts(FieldColumnNo(iz))
                                        If r > 0 Then LogPoints(r).StartDepth = LogPoints(r - 1).EndDepth
                                    Case 1 ' Qt
                                        LogPoints(r).Correlations.ConeResistance = parts(FieldColumnNo(iz))
                                    Case 2 'Qfs
                                        LogPoints(r).Correlations.SleeveFriction = parts(FieldColumnNo(iz))
                                    Case 3 'U
                                        LogPoints(r).Correlations.PoreWaterPressure = parts(FieldColumnNo(iz))
                                End Select

                            Next
                            ' Row filter. A zero EndDepth sets LogPoints to Nothing, dropping
                            ' every point read so far. A row shallower than 3 depth units with
                            ' negative cone resistance is removed by shrinking the array by one
                            ' element. If that row is the only point, the array is cleared
                            ' instead.
                            If LogPoints(r).EndDepth = 0 Then
                                LogPoints = Nothing
                            Else
                                If LogPoints(r).EndDepth < 3 AndAlso LogPoints(r).Correlations.ConeResistance < 0 Then
                                    If r = 0 Then
                                        LogPoints = Nothing
                                    Else
                                        ReDim Preserve LogPoints(r - 1)
                                    End If

                                End If
                            End If
                        End If


                    End If

                End If
            End While
            ' Called once, after the whole file, with the last unit name seen for each quantity. A
            ' quantity with no matching #COLUMN_INFO line passes an unassigned String.
            HandleACSUnits(qtUnit, depthUnit, porePressureUnit, projectInfo)
            ' Post-processing runs only when the last data row left r above 0, that is, with at
            ' least two points. Test_Depth takes the last EndDepth, negative cone resistance is
            ' raised to 0, and Qt is set to cone resistance plus sleeve friction. Example: -0.1
            ' and 0.05 give ConeResistance 0 and Qt 0.05.
            If r > 0 Then
                Test_Depth = LogPoints(r).EndDepth
                For j = 0 To r
                    LogPoints(j).Correlations.ConeResistance = Math.Max(LogPoints(j).Correlations.ConeResistance, 0)
                    LogPoints(j).Correlations.Qt = LogPoints(j).Correlations.ConeResistance + LogPoints(j).Correlations.SleeveFriction
                Next
            End If

        End Sub


#Region "CPT Info"

        ''' <summary>
        ''' Maps an exploration type index from 0 to 10 to its short code; any other index gives an
        ''' empty string. GetExplorationCPTTypeDescription, GetExplorationCPTTypeFromCode and
        ''' GetAllExplorationCPTTypeCodes use the same indices, so all four must stay in the same
        ''' order.
        ''' </summary>
        Public Function GetExplorationCPTTypeCode(i As Integer) As String
            Select Case i
                Case 0
                    Return "DT "
                Case 1
                    Return "CST"
                Case 2
                    Return "CSP"
                Case 3
                    Return "DS"
                Case 4
                    Return "PO"
                Case 5
                    Return "BO"
                Case 6
                    Return "RC"
                Case 7
                    Return "CTT"
                Case 8
                    Return "Agua"
                Case 9
                    Return "Água"
                Case 10
                    Return "WST"
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' Returns the description for the same 0 to 10 indices as GetExplorationCPTTypeCode; any
        ''' other index gives an empty string.
        ''' </summary>
        Public Function GetExplorationCPTTypeDescription(i As Integer) As String
            Select Case i
                Case 0
                    Return "Drilling Type"
                Case 1
                    Return "Static Cone Test-Mechanical CPT"
                Case 2
                    Return "Static Cone Test-Pore Pressure Cone CPT"
                Case 3
                    Return "Dynamic sampling"
                Case 4
                    Return "Percussion drilling"
                Case 5
                    Return "Boring"
                Case 6
                    Return "Rotary Core Drilling"
                Case 7
                    Return "Cable Tools Drilling"
                Case 8
                    Return "Water"
                Case 9
                    Return "Água"
                Case 10
                    Return "WST(Wet Soil Test)"
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' Reverse of GetExplorationCPTTypeCode. The code is trimmed and upper-cased before
        ''' matching, so "cst " and "Cst" both give 1, and "agua" gives 8. Unknown codes give -1,
        ''' and a Nothing code throws on Trim.
        ''' </summary>
        Public Function GetExplorationCPTTypeFromCode(code As String) As Integer
            Select Case code.Trim.ToUpper
                Case "DT "
                    Return 0
                Case "CST"
                    Return 1
                Case "CSP"
                    Return 2
                Case "DS"
                    Return 3
                Case "PO"
                    Return 4
                Case "BO"
                    Return 5
                Case "RC"
                    Return 6
                Case "CTT"
                    Return 7
                Case "AGUA"
                    Return 8
                Case "ÁGUA"
                    Return 9
                Case "WST"
                    Return 10
                Case Else
                    Return -1
            End Select

        End Function

        ''' <summary>
        ''' Checks if the given exploration type is valid (see GetExplorationCPTTypeFromCode())
        ''' </summary>
        Public Function IsValidExplorationCPTTypeCode(code As String) As Boolean
            Return GetExplorationCPTTypeFromCode(code) <> -1
        End Function

        ''' <summary>
        ''' Codes are listed in index order, so element i equals GetExplorationCPTTypeCode(i).
        ''' </summary>
        Public Function GetAllExplorationCPTTypeCodes() As List(Of String)
            Return New List(Of String)({"DT ", "CST", "CSP", "DS", "PO", "BO", "RC", "CTT", "Agua", "Água", "WST"})
        End Function

        ''' <summary>
        ''' Keys 0 to 10 map to their descriptions. If a type is added, the fixed upper bound 10
        ''' here must be raised together with the Select Case lists.
        ''' </summary>
        Public Function GetAllExplorationCPTTypes() As Dictionary(Of Integer, String)
            Dim Dict As New Dictionary(Of Integer, String)
            For i = 0 To 10
                Dict.Add(i, GetExplorationCPTTypeDescription(i))
            Next

            Return Dict
        End Function

        ''' <summary>
        ''' Builds a three-column table (ID, Code, Description) with one row per type index from 0
        ''' to 10.
        ''' </summary>
        Public Function GetExplorationCPTTypesAsDataTable() As DataTable
            Dim Table As New DataTable()

            Table.Columns.Add("ID", GetType(Integer))
            Table.Columns.Add("Code", GetType(String))
            Table.Columns.Add("Description", GetType(String))

            For i = 0 To 10
                Table.Rows.Add(i, GetExplorationCPTTypeCode(i), GetExplorationCPTTypeDescription(i))
            Next

            Return Table
        End Function


        ''' <summary>
        ''' Formats as "(code) description". Index 1 gives "(CST) Static Cone Test-Mechanical CPT",
        ''' and an index outside 0 to 10 gives "() ".
        ''' </summary>
        Public Function GetExplorationCPTTypeInfo(i As Integer) As String
            Return $"({GetExplorationCPTTypeCode(i)}) {GetExplorationCPTTypeDescription(i)}"
        End Function

        ''' <summary>
        ''' Case-insensitive substring search over the descriptions, after trimming the query.
        ''' "cone" matches indices 1 and 2, and an empty or blank query matches all 11 types. A
        ''' Nothing query throws on Trim.
        ''' </summary>
        Public Function FindExplorationCPTTypesByDescription(text As String) As List(Of KeyValuePair(Of Integer, String))
            Dim Results As New List(Of KeyValuePair(Of Integer, String))
            Dim q As String = text.Trim.ToLower

            For i = 0 To 10
                If GetExplorationCPTTypeDescription(i).ToLower.Contains(q) Then Results.Add(New KeyValuePair(Of Integer, String)(i, GetExplorationCPTTypeDescription(i)))
            Next

            Return Results
        End Function


#End Region

        ''' <summary>
        ''' Flattens the sounding into nested dictionaries and lists of plain values for a JSON
        ''' serializer. Each LogPoints element becomes one per-point dictionary, and a Nothing
        ''' LogPoints gives an empty "Log_Points" list. Any exception during the build returns
        ''' Nothing rather than a partial dictionary.
        ''' </summary>
        Public Function ExportToJSON() As Dictionary(Of String, Object)
            Try
                Dim Dict As New Dictionary(Of String, Object)

                Dict.Add("Name", Name)
                Dict.Add("Number_of_Samples", Number_of_Samples)
                Dict.Add("Test_Depth", Test_Depth)
                Dict.Add("WaterDepth", WaterDepth)
                Dict.Add("Units", Units)
                Dict.Add("nKT", BearingCapacityFactor)
                Dict.Add("alpha", alpha)

                Dict.Add("Maxqt", MaxConeResistance)
                Dict.Add("Maxfs", Maxfs)
                Dict.Add("MaxU", MaxU)
                Dict.Add("MinU", MinU)
                Dict.Add("x", CoordinateX)
                Dict.Add("y", CoordinateY)
                Dict.Add("z", CoordinateZ)
                Dict.Add("k", HasGeoReference)
                Dict.Add("Latitude", Latitude)
                Dict.Add("Longitude", Longitude)
                Dict.Add("ExplorationTypeCPT", ExplorationTypeCPT)

                Dim CPTLogPointsJSON As New List(Of Dictionary(Of String, Object))

                If LogPoints IsNot Nothing Then
                    For Each logPoint In LogPoints
                        Dim CPTPointJSON As New Dictionary(Of String, Object)
                        CPTPointJSON.Add("Start_Depth", logPoint.StartDepth)
                        CPTPointJSON.Add("End_Depth", logPoint.EndDepth)
                        CPTPointJSON.Add("qt", logPoint.Correlations.Qt)
                        CPTPointJSON.Add("fs", logPoint.Correlations.ConeResistance)
                        CPTPointJSON.Add("Δu2", logPoint.Correlations.SleeveFriction)
                        CPTPointJSON.Add("u0", logPoint.Correlations.PoreWaterPressure)

                        CPTPointJSON.Add("MeanIc", logPoint.MeanIc)
                        CPTPointJSON.Add("SBTn", logPoint.SBTn)
                        CPTPointJSON.Add("SBTnDescription", logPoint.SBTnDescription)
                        CPTPointJSON.Add("Bq", logPoint.Correlations.FrictionRatioPercent)

                        CPTPointJSON.Add("Mean_Phi", logPoint.MeanPhi)

                        ' Non-positive values are left out entirely rather than written as 0, so
                        ' readers must treat these two keys as optional.
                        If logPoint.MeanSu > 0 Then CPTPointJSON.Add("MeanSu", logPoint.MeanSu)
                        If logPoint.MeanOCR > 0 Then CPTPointJSON.Add("MeanOCR", logPoint.MeanOCR)

                        CPTPointJSON.Add("K0", logPoint.Ko)
                        CPTPointJSON.Add("svt", logPoint.SVt)
                        CPTPointJSON.Add("Ustatic", logPoint.Ustatic)
                        CPTPointJSON.Add("SVeffect", logPoint.SVeffect)

                        CPTLogPointsJSON.Add(CPTPointJSON)
                    Next
                End If

                Dict.Add("Log_Points", CPTLogPointsJSON)

                Return Dict
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Looks up a sounding by name, and the first exact case-insensitive match in list order
        ''' wins. Otherwise, when RecursionF is True, names starting with searchName are collected.
        ''' A single such match is returned directly. Several are resolved to the sounding with the
        ''' most LogPoints, and ties keep the earlier index. Example: searching "cpt1" in CPT10 (40
        ''' points) and CPT11 (55 points) returns CPT11's index. No match, or an empty list, gives
        ''' -1.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef soundings As List(Of CptSounding), ByRef searchName As String, Optional RecursionF As Boolean = True) As Integer
            If soundings.Count = 0 Then Return -1
            For i = 0 To soundings.Count - 1

                Select Case soundings(i).Name.ToLower = searchName.ToLower

                    Case True
                        Return i
                End Select
            Next
            If RecursionF Then

                Dim matches As New List(Of Integer)
                For i = 0 To soundings.Count - 1
                    If soundings(i).Name.ToLower.StartsWith(searchName.ToLower) Then
                        matches.Add(i)
                    End If
                Next
                If matches.Count > 0 Then
                    If matches.Count = 1 Then Return matches(0)
                    Dim NLM As Double = matches(0)
                    For i = 1 To matches.Count - 1
                        If soundings(matches(i)).LogPoints.Count > soundings(NLM).LogPoints.Count Then NLM = matches(i)
                    Next
                    Return NLM
                End If
            End If
            Return -1
        End Function

    End Class

    Partial Public Class SoilLayer2
        ''' <summary>
        ''' The importer fills StartDepth from the previous point's EndDepth. EndDepth is the depth
        ''' used by the import filters, by the exported Test_Depth and by the layer name in
        ''' AdjustSoilProp.
        ''' </summary>
        Public StartDepth As Double
        Public EndDepth As Double 'The Dept of this point
        Public Color As Integer ' Color of the rectangle

        'Geotechnical Parameters
        ' Soil Behavior Type ( SBT)
        Public MeanQt As Double 'Mean Cone Resistance
        Public StdDevQt As Double
        Public MeanFriction As Double 'Mean Cone Friction
        Public StdDevFriction As Double
        ''' <summary>
        ''' ProcessDataPoint writes MeanIc, SBTn and SBTnDescription together. SBTn is -1 when no
        ''' chart zone matched, which gives an empty description.
        ''' </summary>
        Public MeanIc As Double
        Public SBTn As Integer
        Public SBTnDescription As String
        Public MeanKsbt As Double

        Public StdDevKsbt As Double

        'N60 SPT by Correlations 
        Public MeanN60 As Double
        Public StdDevN60 As Double

        ' Young's Modulus Es(MPa) (Robertson and Cabal, 2010)
        Public MeanEs As Double
        Public StdDevEs As Double
        ' Soil Relative Density (Dr)
        Public MeanDr As Double
        Public StdDevDr As Double
        'Internal Friction Angle (φ)
        Public MeanPhi As Double
        Public StdDevPhi As Double
        'Constrained Modulus from(Mayne,2006)
        Public MeanM As Double
        Public StdDevM As Double
        'Small strain shear modulus from(Mayne,2006)
        Public MeanG0 As Double
        Public StdDevG0 As Double
        'Undrained shear strength (Su)
        Public MeanSu As Double
        Public StdDevSu As Double
        Public MeanSuRatio As Double
        Public StdDevSuRatio As Double
        ' Over consodilation ration (OCR)
        Public MeanOCR As Double
        Public StdDevOCR As Double
        'Soil Density 
        Public MeanGamma As Double
        Public StdDevGamma As Double


        ''' <summary>
        ''' Ko, SVt, Ustatic and SVeffect are exported per point. ProcessDataPoint also uses
        ''' SVeffect as the effective stress for N1 and OCR, and AdjustSoilProp hands it on as Pref.
        ''' </summary>
        Public Ko As Double ' at rest coefficient K0

        Public SVt As Double ' totale stress
        Public Ustatic As Double ' static pressure
        Public SVeffect As Double ' stress effect
        ''' <summary>
        ''' CptSample is a Structure, so assigning Correlations copies the readings, and changes
        ''' made to a copy do not reach this field.
        ''' </summary>
        Public Correlations As CptSample ' the rectangle to represent the reading

        ''' <summary>
        ''' Zone constants 1 to 9. ReturnCPTsoilDescriptions, ReturnColorBasedOnSBTn and
        ''' ReturnGeneralSoilType all handle SBTn values in this same 1 to 9 range.
        ''' </summary>
        Public Const CodeOne As Integer = 1 ' Dessiccated
        Public Const ZoneCode2 As Integer = 2 ' sensitive fine
        Public Const LevelThree As Integer = 3 ' Organic soils-clay
        Public Const CodeFour As Integer = 4 ' Clays -silty clay till clay
        Public Const CodeFive As Integer = 5 ' sandy silt-silty sand
        Public Const CodeSix As Integer = 6 ' sands-clear dustry 
        Public Const CodeSeven As Integer = 7 ' gravelly sand to sand
        Public Const CodeEight As Integer = 8 ' Very stiff fine grains
        Public Const CodeNine As Integer = 9 ' sand stiff to cemented 

        Public Sub New()
        End Sub
    End Class

End Module
