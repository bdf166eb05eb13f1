Imports Newtonsoft.Json

Partial Friend Module SummaryTableBuilder

    Partial Public Class DesignSection
        Public Const Code9 As Integer = 9

        ''' <summary>
        ''' Generates analysis result summary data for export to JSON format
        ''' </summary>
        ''' <param name="DesignCode">Design code number</param>
        ''' <param name="SuperSectionGeometry">Project model to be analyzed</param>
        ''' <returns>JSON string containing summarized analysis results for each section</returns>
        Public Function AnalysisResultsToJSON(ByRef DesignCode As Integer, ByRef SuperSectionGeometry As CountryLookup.ProjectModel) As String

            ' Create summary table object
            Dim SummaryTable(,) As String = Nothing

            ' Populate summary table
            CreateSummaryTableAllDesignSectionsExtendedViewOneDS(Me, SummaryTable, True, DesignCode, SuperSectionGeometry)

            ' Create dictionary to hold serialized result
            Dim AnalysisResultsDict As New Dictionary(Of String, Object)

            ' Get number of stages in analysis results
            Dim numStages As Integer = Me.GetNumberOfStages()

            ' Create JSON object - Common information

            AnalysisResultsDict.Add(sf.sis.secname, Me.Name)
            AnalysisResultsDict.Add(sf.sis.deSecSet, DesignCode)
            AnalysisResultsDict.Add(sf.sis.numStages, numStages + 1)

            ' Loop through each stage and create stage objects

            Dim stagelist As New List(Of Dictionary(Of String, Object))

            For cStage = 1 To numStages

                Dim stageResultDict As New Dictionary(Of String, Object)

                ' Create JSON object - Common information
                stageResultDict.Add(sf.sis.stage, SummaryTable(1, cStage))                           ' StageName 
                stageResultDict.Add(sf.sis.combo, SummaryTable(0, cStage))                   ' Combination
                stageResultDict.Add(sf.sis.Xtot, ParseNumericOrNA(SummaryTable(3, cStage)))  ' Total axial compression X to the centroid [t]
                stageResultDict.Add(sf.sis.Ytot, ParseNumericOrNA(SummaryTable(2, cStage)))  ' Total axial compression Y to the centroid [t]
                stageResultDict.Add(sf.sis.MXtot, ParseNumericOrNA(SummaryTable(15, cStage))) ' Total MX to the centroid [t.m]
                stageResultDict.Add(sf.sis.MYtot, ParseNumericOrNA(SummaryTable(16, cStage))) ' Total MY to the centroid [t.m]
                stageResultDict.Add(sf.sis.Nid, ParseNumericOrNA(SummaryTable(17, cStage))) ' Design axial force N,id [t]
                stageResultDict.Add(sf.sis.xe, ParseNumericOrNA(SummaryTable(18, cStage))) ' Eccentricity on X-axis, xe [m]
                stageResultDict.Add(sf.sis.ye, ParseNumericOrNA(SummaryTable(19, cStage))) ' Eccentricity on Y-axis, ye [m]
                stageResultDict.Add(sf.sis.A, ParseNumericOrNA(SummaryTable(20, cStage))) ' Net Concrete Area, A [m^2]
                stageResultDict.Add(sf.sis.Ag, ParseNumericOrNA(SummaryTable(21, cStage))) ' Gross Concrete Area, Ag [m^2]
                stageResultDict.Add(sf.sis.Icm, ParseNumericOrNA(SummaryTable(22, cStage))) ' Gross area of concrete inertia, Icm [m^4]
                stageResultDict.Add(sf.sis.rm, ParseNumericOrNA(SummaryTable(23, cStage))) ' Radius of gyration, rm [m]
                stageResultDict.Add(sf.sis.slenderness, ParseNumericOrNA(SummaryTable(24, cStage))) ' Slenderness ratio, λ
                stageResultDict.Add(sf.sis.Xcom, ParseNumericOrNA(SummaryTable(25, cStage))) ' X-coordinate of center of mass, Xcom [m]
                stageResultDict.Add(sf.sis.Ycom, ParseNumericOrNA(SummaryTable(26, cStage))) ' Y-coordinate of center of mass, Ycom [m]
                stageResultDict.Add(sf.sis.Xcen, ParseNumericOrNA(SummaryTable(27, cStage))) ' X-coordinate of centroid, Xcen [m]
                stageResultDict.Add(sf.sis.Ycen, ParseNumericOrNA(SummaryTable(28, cStage))) ' Y-coordinate of centroid, Ycen [m]
                stageResultDict.Add(sf.sis.Scex, ParseNumericOrNA(SummaryTable(14, cStage))) ' Shear capacity coefficient about X-axis, Scex
                stageResultDict.Add(sf.sis.Sut, ParseNumericOrNA(SummaryTable(66, cStage))) ' Shear utilization coefficient about X-axis
                stageResultDict.Add(sf.sis.Nx, ParseNumericOrNA(SummaryTable(42, cStage))) ' Steel tensile strength about X-axis, Nx [t]
                stageResultDict.Add(sf.sis.NxR, ParseNumericOrNA(SummaryTable(67, cStage))) ' Cross-tensile capacity to X-axis, NxR [t]
                stageResultDict.Add(sf.sis.Cidx1, ParseNumericOrNA(SummaryTable(68, cStage))) ' Compressive stress of steel, σ-, X1 [t/m^2]
                stageResultDict.Add(sf.sis.Cidx2, ParseNumericOrNA(SummaryTable(69, cStage))) ' Compressive stress of steel, σ-, X2 [t/m^2]
                stageResultDict.Add(sf.sis.T1x, ParseNumericOrNA(SummaryTable(70, cStage))) ' Tensile stress of steel, σ+, X1 [t/m^2]
                stageResultDict.Add(sf.sis.T2x, ParseNumericOrNA(SummaryTable(71, cStage))) ' Tensile stress of steel, σ+, X2 [t/m^2]
                stageResultDict.Add(sf.sis.Ncx, ParseNumericOrNA(SummaryTable(72, cStage))) ' Compressive capacity of steel in x, Ncx [t]
                stageResultDict.Add(sf.sis.FnRcx, ParseNumericOrNA(SummaryTable(73, cStage))) ' Steel compressive force utilization ratio for x
                stageResultDict.Add(sf.sis.Tx, ParseNumericOrNA(SummaryTable(74, cStage))) ' Tensile capacity of steel in x, Tx [t]
                stageResultDict.Add(sf.sis.FnRtx, ParseNumericOrNA(SummaryTable(75, cStage))) ' Steel tensile force utilization ratio, FnRtx
                stageResultDict.Add(sf.sis.Vex, ParseNumericOrNA(SummaryTable(76, cStage))) ' Shear capacity to X-axis, Vex [t]
                stageResultDict.Add(sf.sis.Nz, ParseNumericOrNA(SummaryTable(43, cStage))) ' Steel tensile strength about Y-axis, Nz [t]
                stageResultDict.Add(sf.sis.ezr, ParseNumericOrNA(SummaryTable(77, cStage))) ' Real eccentricity on the X-axis, ez [m]
                stageResultDict.Add(sf.sis.nomrec, ParseNumericOrNA(SummaryTable(78, cStage))) ' Nominal Reinforcement [cm2]
                stageResultDict.Add(sf.sis.nomcap, ParseNumericOrNA(SummaryTable(79, cStage))) ' Nominal moment capacity [t.m]

                stagelist.Add(stageResultDict)

            Next

            AnalysisResultsDict.Add(sf.sis.stagedef, stagelist)

            ' Serialize to JSON
            Return JsonConvert.SerializeObject(AnalysisResultsDict, Formatting.None)

        End Function

        ''' <summary>
        ''' Checks if the string is numeric. If it is converts it to numeric value. Otherwise it keeps it as string
        ''' </summary>
        Private Function ParseNumericOrNA(str As String) As Object

            ' First, check if it's numeric
            If IsNumeric(str) Then
                Return CDbl(str) ' Convert to numeric if possible
            ElseIf str = "N/A" OrElse str = "N.U" OrElse str = "N.A." OrElse str = "OK" OrElse str.Contains("Unstp.") Then
                Return str ' Keep the value as string
            Else
                ' For other strings, try to parse as double (covers values like "1.234")
                Dim num As Double
                If Double.TryParse(str, num) Then
                    Return num
                Else
                    Return str ' Otherwise keep the string
                End If
            End If

        End Function


        Public Function AddAnalysisWarningsToJSON() As Dictionary(Of String, Object)

            ' Create the root dictionary
            Dim AnalysisWarningDict As New Dictionary(Of String, Object)

            ' Add num items
            If Me.ExtraLayers Is Nothing OrElse Me.ExtraLayers.Count = 0 Then
                AnalysisWarningDict.Add(sf.sis.numWarn, 0)
                AnalysisWarningDict.Add(sf.sis.warningDef, New List(Of Object))
                Return AnalysisWarningDict
            End If

            ' Proceed to serialize
            AnalysisWarningDict.Add(sf.sis.numWarn, Me.ExtraLayers.Count)

            Dim warningList As New List(Of Dictionary(Of String, Object))

            ' Add each warning as an object
            For i = 0 To Me.ExtraLayers.Count - 1

                Dim warningDict As New Dictionary(Of String, Object)

                Dim awarning As WarningChecks.WarningItem = Me.ExtraLayers(i)

                ' General properties
                warningDict.Add(sf.sis.warnNum, i + 1)
                warningDict.Add(sf.sis.vital, awarning.Vital)
                warningDict.Add(sf.sis.vitalstatus, If(awarning.Vital, "Error", "Warning"))

                ' Stage
                If awarning.StageNo < 0 Then
                    warningDict.Add(sf.sis.Stage, "N/A")

                Else
                    warningDict.Add(sf.sis.StageNo, awarning.StageNo)
                    warningDict.Add(sf.sis.Stage, "Stage " & awarning.StageNo)
                End If

                ' Watertable Level
                If awarning.WLindex < 0 Then
                    warningDict.Add(sf.sis.waterName, "N/A")
                Else
                    warningDict.Add(sf.sis.WLindex, awarning.WLindex)
                    warningDict.Add(sf.sis.waterName, If(awarning.WLindex = 0, "None", "Custom"))
                End If

                ' Description and Values
                warningDict.Add(sf.sis.desc, awarning.Description)
                warningDict.Add(sf.sis.value, awarning.Value)
                warningDict.Add(sf.sis.valRec, awarning.ValueRec)
                warningDict.Add(sf.sis.recom, awarning.Recommend)

                ' Optional
                If awarning.Index >= 0 Then
                    warningDict.Add(sf.sis.index, awarning.Index)
                End If
                If awarning.Type >= 0 Then
                    warningDict.Add(sf.sis.typewar, awarning.Type)
                End If

                warningList.Add(warningDict)

            Next

            AnalysisWarningDict.Add(sf.sis.warningDef, warningList)

            Return AnalysisWarningDict

        End Function

    End Class

End Module
