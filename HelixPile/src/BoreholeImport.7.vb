' Maps borehole soil descriptions and test records onto the analysis models used for pile design.
' AdjustSoilForSecondaryCode checks a soil name against keyword rules and overwrites strength,
' stiffness and p-y settings on a layer. GeneratePressureEnvelopes turns labelled layer readings
' into plotted point series. SPT rows read from a table become SptRecord objects through
' ConvertTableToSPTResults. ParseSPTDataFromDingo then groups those records by label into
' BoringRecord arrays, and ImporSPTrecordsToDeepFND stores them on the project model.
Imports EXCEL = Microsoft.Office.Interop.Excel

Partial Friend Module BoreholeImport
    Partial Public Class BoreholeRowExtractor

        ''' <summary>
        ''' Both arguments are ByRef, so the layer changes and any edit to the name reach the
        ''' caller. A null or empty name leaves the layer untouched. The keyword blocks are separate
        ''' Ifs, not ElseIf, so a name can match several of them. Each later match overwrites the
        ''' fields an earlier one set, and fields a block does not touch keep their earlier value.
        ''' </summary>
        Public Shared Sub AdjustSoilForSecondaryCode(ByRef Stratum As EarthPressure.SoilLayer2, ByRef SoilName As String, Optional phi As Double = 32, Optional phd As Double = 26, Optional phr As Double = 22, Optional su_soft As Double = 40, Optional su_stiff As Double = 40, Optional su_verystiff As Double = 35, Optional Es As Double = 30000, Optional Es_stiff As Double = 20000, Optional Es_dense As Double = 60000)
            If SoilName IsNot Nothing Then
                If SoilName.EndsWith("⼩" & "䄠") Then SoilName = SoilName.TrimEnd(CChar(" "))
                If SoilName <> "" Then

                    ' Names that contain, start with or end with these keywords get the soft
                    ' cohesive setup: SoilType 0, p-y model 17, e50 0.02, and the su_soft,
                    ' Es_stiff and phr defaults, which are 40, 20000 and 22.
                    If SoilName.Contains("滩涂") Or SoilName.ToLower.StartsWith("软土") Or SoilName.ToLower.EndsWith("软土") Or SoilName.ToLower.EndsWith("淤泥") Or SoilName.ToLower.Contains("软弱") Or SoilName.ToLower.Contains("稻田") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = su_soft
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.ModulusExponent = 0.4
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If
                    If SoilName.ToLower.StartsWith("粘土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = su_soft
                        Stratum.Cohesion = su_soft / 6
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If

                    If SoilName.ToLower.StartsWith("粘质砂土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 86
                        Stratum.ElasticModulus = 480
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = 21
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If


                    ' This block sets kReese, the unit weights and Model, but the name also ends
                    ' with "砂", so the sand block at the end still runs. For "砾砂", SoilType ends
                    ' up 1, FrictionAngle phi (32) and ElasticModulus Es (30000), while kReese
                    ' 19000 and the unit weights of 15 are kept.
                    If SoilName.ToLower.StartsWith("砾砂") Then
                        Stratum.SoilType = 3
                        Stratum.UndrainedShearStrength = 86
                        Stratum.ElasticModulus = 1882
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = 21
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 3
                        Stratum.kReese = 19000
                        Stratum.e50 = 0.02
                        Stratum.UnitWeightTotal = 15
                        Stratum.UnitWeightDry = 15
                        Stratum.Model = 0
                    End If

                    If SoilName.ToLower.StartsWith("粘土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = su_soft
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If
                    ' A name starting with "粉土" first gets Su 120 here. The "粉土" blocks further
                    ' down then replace it with Su 19 and ElasticModulus Es_stiff * 11, which is
                    ' 220000 with the default Es_stiff.
                    If SoilName.ToLower.StartsWith("粘性土") Or SoilName.ToLower.StartsWith("粉土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 120
                        Stratum.ElasticModulus = 2055
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = 21
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If
                    If SoilName.ToLower.Contains("粘性土") And SoilName.ToLower.Contains("全新世冲洪积层") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 120
                        Stratum.ElasticModulus = 2055
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = 21
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If

                    If SoilName.ToLower.Contains("硬塑土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 386
                        Stratum.ElasticModulus = 5228
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = 21
                        Stratum.IsUndrained = False
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If
                    If SoilName.ToLower.Contains("钙质砂土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 91
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 17
                        Stratum.PYmodel = 15
                        Stratum.e50 = 0.006
                    End If
                    If SoilName.ToLower.Contains("粉土") And SoilName.ToLower.Contains("软土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 91
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 17
                        Stratum.PYmodel = 15
                        Stratum.e50 = 0.006
                    End If
                    If SoilName.ToLower.Contains("粉质土") And SoilName.ToLower.Contains("中密") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 98
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 25
                        Stratum.PYmodel = 17
                        Stratum.e50 = 0.02
                    End If
                    If SoilName.ToLower.Contains("粉质土") And SoilName.ToLower.Contains("粉土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 88
                        Stratum.ElasticModulus = Es_stiff
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 11
                        Stratum.PYmodel = 15
                        Stratum.e50 = 0.02
                    End If
                    ' Any name containing "粉土" reaches this block, so its values win over every
                    ' earlier "粉土" rule, including the combined checks just above.
                    If SoilName.ToLower.Contains("粉土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 19
                        Stratum.ElasticModulus = Es_stiff * 11
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 1.1
                        Stratum.PYmodel = 15
                        Stratum.e50 = 0.02
                    End If
                    If SoilName.ToLower.Contains("粉土") And SoilName.ToLower.Contains("粉土") Then
                        Stratum.SoilType = 0
                        Stratum.UndrainedShearStrength = 19
                        Stratum.ElasticModulus = Es_stiff * 11
                        Stratum.ModulusExponent = 0.4
                        Stratum.FrictionAngle = phr
                        Stratum.IsUndrained = False
                        Stratum.OCR = 1.1
                        Stratum.PYmodel = 15
                        Stratum.e50 = 0.02
                    End If

                    ' These names only switch the layer to SoilType 2 with the dense-soil modulus
                    ' and phd. Su, the p-y model and e50 stay as earlier blocks or the caller left
                    ' them.
                    If SoilName.ToLower.StartsWith("流砂") Or SoilName.ToLower.EndsWith("流砂") Or SoilName.ToLower.EndsWith("后退") Or SoilName.ToLower.EndsWith("麻") Then
                        Stratum.SoilType = 2
                        Stratum.ElasticModulus = Es_dense
                        Stratum.FrictionAngle = phd
                        ' Math.Min caps cohesion at 60 but keeps a lower existing value: 80
                        ' becomes 60, while 25 stays 25.
                        Stratum.Cohesion = Math.Min(Stratum.Cohesion, 60)
                        Stratum.ModulusExponent = 0.4
                    End If
                    If SoilName.ToLower.Contains("液化砂") Then
                        Stratum.SoilType = 2
                        Stratum.ElasticModulus = Es_dense
                        Stratum.FrictionAngle = phd
                        Stratum.Cohesion = 43
                        Stratum.UnitWeightTotal = 24
                        Stratum.ModulusExponent = 0.4
                    End If


                    ' Sand runs last, so a name that starts or ends with "砂" ends up as SoilType 1
                    ' whatever matched before. Names starting with "软弱" are excluded, so they keep
                    ' the soft-soil setup from the first block.
                    If (SoilName.ToLower.StartsWith("砂") Or SoilName.ToLower.EndsWith("砂")) AndAlso Not SoilName.ToLower.StartsWith("软弱") Then
                        Stratum.SoilType = 1
                        Stratum.FrictionAngle = phi
                        Stratum.ElasticModulus = Es
                        Stratum.ModulusExponent = 0.4

                    End If


                    Stratum.Name = Stratum.Name
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds one point series per label. Only layers with both Pressure and Temperature take
        ''' part, and each group's points are sorted by ascending Pressure before they are added.
        ''' </summary>
        Public Function GeneratePressureEnvelopes(layers As List(Of LayerRecord), offset As Double, Optional factor As Double = 10) As List(Of UnitConversions.PressureProfile)
            Dim envelopes As New Dictionary(Of String, UnitConversions.PressureProfile)
            For Each layerGroup In (From layer In layers Where layer.Pressure.HasValue AndAlso layer.Temperature.HasValue).GroupBy(Function(p) p.Label)
                Dim envelopeName As String = layerGroup.Key
                Dim envelope As New UnitConversions.PressureProfile
                envelope.Name = envelopeName
                Dim ordered = From entry In layerGroup Order By entry.Pressure.Value
                For Each item In ordered
                    Dim depth As Double = item.Pressure.Value
                    Dim strength As Double = item.Temperature.Value
                    ' Y is the negated Pressure shifted by offset, and X is the gap between
                    ' Temperature and Pressure scaled by factor. With Pressure 5, Temperature 8,
                    ' factor 10 and offset 100, the point is X = 30, Y = 95.
                    Dim y As Double = -depth
                    Dim x As Double = (strength - depth) * factor
                    envelope.Points.Add(New GraphDrawing2.DataPoint With {.X = x, .Y = y + offset})
                Next
                ' GroupBy yields each label once, so each Add gets a new key.
                envelopes.Add(envelopeName, envelope)
            Next
            Return envelopes.Values.ToList
        End Function
        Public Sub ImporSPTrecordsToDeepFND(ByRef result As ProjectData2, ByRef PrjFND As CountryLookup.ProjectModel)
            ' The list is replaced before the empty check, so missing or empty DepthRecords leave
            ' an empty list rather than records from an earlier import.
            PrjFND.SptRecords = New List(Of SptAnalysis.BoringRecord)
            If result.DepthRecords Is Nothing OrElse result.DepthRecords.Count = 0 Then
                Exit Sub
            End If
            PrjFND.SptRecords = ParseSPTDataFromDingo(result.DepthRecords)
        End Sub
        ''' <summary>
        ''' Builds one BoringRecord per distinct non-blank label, with a point for every record in
        ''' that group. Operator, company, efficiency 89 and the zero elevations are fixed values,
        ''' and the date is the time of import.
        ''' </summary>
        Public Function ParseSPTDataFromDingo(input As List(Of SptRecord)) As List(Of SptAnalysis.BoringRecord)
            Dim result As New List(Of SptAnalysis.BoringRecord)

            'Grouping per SPT Name
            For Each group In input.GroupBy(Function(s) s.Label)

                Dim SPTarName = group.Key
                ' Blank labels, including those read from empty cells, are dropped with all their
                ' records.
                If String.IsNullOrWhiteSpace(SPTarName) Then Continue For

                Dim sptArray As New SptAnalysis.BoringRecord With {
                                                        .Name = SPTarName,
                                                        .MyDate = Date.Now,
                                                        .MyOperator = "FND",
                                                        .MyCompany = "FND",
                                                        .WaterEL = 0,
                                                        .nEfficiency = 89,
                                                        .TopEL = 0,
                                                        .IsTexasCone = True,
                                                        .SequenceNumber = 1
                                                    }

                'Levels below zero are turned into depths below the last point
                Dim vals = group.OrderBy(Function(s) s.Depth).ToList()
                ' A negative second depth after the ascending sort marks the group as levels
                ' rather than depths. Each value is then measured down from the last, highest
                ' level: for -10, -5 and -2 the depths become 8, 3 and 0. They are not sorted
                ' again, so the points run from deepest to shallowest.
                If vals.Count > 1 AndAlso vals(1).Depth < 0 Then
                    Dim lastIndex = vals.Count - 1
                    Dim x = vals(lastIndex).Depth.Value
                    For Each z In vals
                        z.Depth = x - z.Depth
                    Next
                End If

                ' The group holds at least one record, so the array has at least one slot, one per
                ' point.
                ReDim sptArray.Points(vals.Count - 1)

                For i As Integer = 0 To vals.Count - 1
                    Dim point As New SptAnalysis.SPT_Point
                    point.Z = vals(i).Depth.GetValueOrDefault(0)
                    point.SPT = vals(i).Sequence.GetValueOrDefault(vals(i).Sequence.GetValueOrDefault(1))


                    ' Handling SPT1, SPT2, SPT3
                    ' Try to split the notes into SPT1, SPT2, SPT3
                    If Not String.IsNullOrEmpty(vals(i).Notes) Then
                        ' Split always returns at least one part here, so the second branch covers
                        ' exactly one part. A part that fails to parse makes TryParse write 0 into
                        ' that count.
                        Dim parts = vals(i).Notes.Split(New Char() {"_"c})
                        If parts.Length >= 2 Then
                            Integer.TryParse(parts(0).Trim, point.SPT1)
                            Integer.TryParse(parts(1).Trim, point.SPT2)
                            If parts.Length > 2 Then Integer.TryParse(parts(2).Trim, point.SPT3)
                        ElseIf parts.Length = 1 Then
                            Dim total As Integer
                            If Integer.TryParse(parts(0).Trim, total) Then
                                ' A single total is split in halves with integer division, and the
                                ' third count takes the remainder. 15 gives 7, 7 and 1, and 14
                                ' gives 7, 7 and 0.
                                point.SPT1 = total \ 2
                                point.SPT2 = total \ 2
                                point.SPT3 = total - (point.SPT1 + point.SPT2)
                            End If
                        End If
                    Else
                        ' Without notes, divide SPT equally and adjust rounding remainder
                        Dim totalSPT As Integer = CInt(point.SPT)
                        ' Rows from ConvertTableToSPTResults always have empty Notes, so they take
                        ' this branch. Their blow count is the Sequence value, which that method
                        ' fills from the ID column.
                        point.SPT1 = totalSPT \ 2
                        point.SPT2 = totalSPT \ 2
                        point.SPT3 = totalSPT - (point.SPT1 + point.SPT2)
                    End If

                    ' Borings built here carry no core data, so RQD and recovery are set to zero.
                    point.RQD = 0
                    point.REC = 0
                    sptArray.Points(i) = point
                Next

                result.Add(sptArray)
            Next

            Return result

        End Function
        ''' <summary>
        ''' Reads the SPTName, Depth, Hardness and ID columns of each row. A column that fails to
        ''' parse leaves its property unset rather than raising an error.
        ''' </summary>
        Public Function ConvertTableToSPTResults(dt As EXCEL.DataTable) As List(Of SptRecord)
            Dim result As New List(Of SptRecord)

            For Each row As DataRow In dt.Rows

                Dim spt As New SptRecord
                ' DBNull.ToString gives an empty string, so rows with no name get a blank label,
                ' which ParseSPTDataFromDingo skips.
                spt.Label = row("SPTName").ToString
                Dim d As Double
                If Double.TryParse(row("Depth").ToString, d) Then
                    spt.Depth = d
                End If

                Dim hardness As Double
                If Double.TryParse(row("Hardness").ToString, hardness) Then
                    ' The Hardness column is stored in Thickness.
                    spt.Thickness = hardness
                End If

                Dim id As Integer
                If Integer.TryParse(row("ID").ToString, id) Then
                    ' The ID column fills Sequence, which ParseSPTDataFromDingo later reads as the
                    ' SPT blow count.
                    spt.Sequence = id
                End If
                ' Empty text fields send these records down the no-notes path, where the blow
                ' count is split evenly.
                spt.Method = ""
                spt.Notes = ""
                spt.Remarks = ""
                result.Add(spt)
            Next
            Return result
        End Function

    End Class


End Module
