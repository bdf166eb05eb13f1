''' <summary>
''' Holds the per-stage results of a pile analysis in a partial PileAnalysis class, along with the
''' structures that carry point profiles, lateral results, p-y curves and push-over curves.
''' Redim_ResultsNstages gives every per-stage array one shared upper bound and has to run before
''' results are written. After that, the upper bound of IsActive serves as the stage count for
''' almost every loop. The critical-value methods scan those arrays for the governing stages and
''' fill the Critical fields and CheckStatus, while the UpdateLateral methods read the first point
''' of each stage's PYpileRES. The Generate methods turn stored values into table(column, row)
''' string grids with two header rows, and the UpdateCorrelationControl methods pass push-over
''' curves to a plotting control.
''' </summary>
Module PileResultCopier
    Partial Public Class PileAnalysis
        ''' <summary>
        ''' The per-stage arrays from here down are indexed by stage and resized together by
        ''' Redim_ResultsNstages. Each one gets the stage count passed in as its upper bound, so a
        ''' call with 3 yields indices 0 to 3. Stage loops elsewhere run to
        ''' IsActive.GetUpperBound(0), so every array they read must be at least that long.
        ''' </summary>
        Public Fx() As Double
        ''' <summary>
        ''' DetermineCriticalLoadsAndStages reads only the negative part of each stage's entry here
        ''' and reports it as a positive magnitude.
        ''' </summary>
        Public Deflection() As Double
        Public Stiffness() As Double
        Public ShearScale() As Double
        Public ForceScale() As Double
        Public MomentScale() As Double
        ''' <summary>
        ''' Its upper bound is the stage count that the plotting, critical and summary loops rely
        ''' on. Passing keepActive to Redim_ResultsNstages is the only way its contents survive a
        ''' resize.
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' The plotting methods skip a stage unless this flag is True. The all-stage plots also
        ''' require IsActive for the same stage.
        ''' </summary>
        Public ResultsExist() As Boolean
        Public StageValue1() As Double
        Public Moment() As Double
        Public StageValue2() As Double
        Public StageValue3() As Double
        Public StageValue4() As Double
        Public StageValue5() As Double
        Public StressCheck() As Double
        ''' <summary>
        ''' DetermineCriticalCompressionStage scans this array. Its upper bound is also the loop
        ''' limit in DetermineCriticalTensionStage, so the arrays read there must be at least as
        ''' long.
        ''' </summary>
        Public CompressionCheck() As Double
        Public l() As Double
        Public m() As Double
        Public n() As Double
        Public o() As Double
        Public StrUpliftRatio() As Double
        ''' <summary>
        ''' SupportStressColor uses this value when checkType is 0 and scope is 1. StressCheckAll
        ''' serves scope 2 of the same check.
        ''' </summary>
        Public StressCheckMax As Double
        ''' <summary>
        ''' A running maximum that DetermineCriticalStructuralCheck only ever raises. Nothing in
        ''' this class resets it, so a fresh run needs it cleared before the per-stage calls, or an
        ''' earlier run's peak carries over into MaxCheck.
        ''' </summary>
        Public CriticalStructural As Double
        Public CriticalCompression As Double
        Public CriticalTension As Double
        Public CriticalTotal As Double
        Public Pall() As Double
        Public Pult() As Double
        Public PallSTR() As Double
        Public PallGEO() As Double
        Public PultSTR() As Double
        Public PultGEO() As Double
        Public u() As Double
        Public v() As Double
        Public w() As Double
        Public x() As Double
        Public y() As Double
        Public z() As Double
        ''' <summary>
        ''' The largest of the compression, tension and structural ratios, rebuilt from zero by
        ''' DetermineCriticalLoadsAndStages. A value of 1 or more there sets CheckStatus to 2.
        ''' </summary>
        Public MaxCheck As Double
        Public Rmax As Double
        Public Rmin As Double
        Public ExtraValue1 As Double
        Public ExtraValue2 As Double
        Public StressCheckAll As Double
        Public StructuralCheckAll As Double
        Public CompressionCheckAll As Double
        Public StressCheckMaxIndex As Integer
        Public CriticalStructuralIndex As Integer
        Public CriticalCompressionIndex As Integer
        Public CriticalTotalIndex As Integer
        Public CriticalTensionIndex As Integer
        Public FS_ULT() As Double
        Public FS_GEO() As Double
        Public StageLabels1() As String
        Public StageLabels2() As String
        Public StageValue12() As Double
        Public StageValue13() As Double
        Public StageValue14() As Double
        Public aq() As Double
        Public ar() As CodeTables.PileStages
        ''' <summary>
        ''' One StressPoint per stage. The lateral summary and critical methods read element 0 of
        ''' each stage's PYpileRES as the reported point, so every stage they touch needs at least
        ''' one result point.
        ''' </summary>
        Public StressPoints() As StressPoint
        Public at() As Double
        Public au() As Double
        Public av() As Double
        Public aw() As Double
        Public ax() As Double
        Public ay() As Double
        Public az() As Double
        Public ba() As Double
        Public bb() As Double
        Public bc() As Double
        Public bd() As Double
        Public be() As Double
        Public bf() As Double
        Public bg() As Double
        Public bh As New CodeTables.PileStages
        Public bi() As Double
        Public bj() As Double
        Public bk() As Double
        Public StageValue33() As Double
        ''' <summary>
        ''' DepthCapacity1 to DepthCapacity4 and Depths are parallel arrays indexed by depth row.
        ''' EraseDepthResults clears all five and RedimPreserveDepthResults resizes them together,
        ''' so a row added to one exists in all of them.
        ''' </summary>
        Public DepthCapacity1() As Double
        Public DepthCapacity2() As Double
        Public DepthCapacity3() As Double
        Public DepthCapacity4() As Double
        Public Depths() As Double
        Public br() As PYCurve
        ''' <summary>
        ''' One PileStageResult per stage. Redim_ResultsNstages sizes its per-criterion arrays to
        ''' the settlement criteria count.
        ''' </summary>
        Public StageResults() As PileStageResult
        Public bt As Boolean
        ''' <summary>
        ''' TorqueDepths and TorqueValues are parallel series. GenerateDepthCapacityTable
        ''' interpolates TorqueValues at each capacity depth through Find_VALatX, so TorqueDepths
        ''' must be ordered the way that helper expects.
        ''' </summary>
        Public TorqueDepths() As Double
        Public TorqueValues() As Double
        Public ExtraValue3 As Double
        Public MyXML() As FormulaFormatting.FractionBuilder
        ''' <summary>
        ''' Push-over curves for each stage along each axis. The UpdateLateral methods write their
        ''' ForceReport, MomentReport and DXreport fields, and the plotting methods read their
        ''' LateralPoints.
        ''' </summary>
        Public LateralResultsX() As LateralStageResult
        Public LateralResultsY() As LateralStageResult
        ''' <summary>
        ''' Governing lateral points across stages, one per axis and one for the combined resultant,
        ''' built by the UpdateLateralCritical and UpdateLateralReported methods.
        ''' </summary>
        Public CriticalX As LateralPoint
        Public CriticalY As LateralPoint
        Public CriticalCombined As LateralPoint
        Public CriticalCompressionLoad As Double
        Public CriticalCompressionCapacity As Double
        Public CriticalTensionDeflection As Double
        Public CriticalTensionCapacity As Double
        Public MaxTensionCheck As Double
        Public MaxCompressionCheck As Double
        Public CriticalCompressionStage As Integer
        Public CriticalTensionStage As Integer
        Public ck As Double
        Public cl As Double
        Public cm As Double
        Public cn As Double
        ''' <summary>
        ''' Set to 1 or 2 by DetermineCriticalLoadsAndStages. It becomes 2 when MaxCheck reaches 1.
        ''' </summary>
        Public CheckStatus As Integer
        ''' <summary>
        ''' Redim_ResultsNstages replaces all four series with fresh instances at the end of every
        ''' resize, so load data does not outlive a change in stage layout.
        ''' </summary>
        Public LoadSeries1 As New LoadAnalysis.LoadSeries
        Public LoadSeries2 As New LoadAnalysis.LoadSeries
        Public LoadSeries3 As New LoadAnalysis.LoadSeries
        Public LoadSeries4 As New LoadAnalysis.LoadSeries
        Public GraphicsData As New List(Of DeformationPlotHelpers.PileGraphicsData)
        Public PermanentGEO() As PermanentGeoCheck
        Public PallAPI() As Double
        Public Pld() As Double
        Public PAxu() As Double
        Public PAxk() As Double
        Public Ke0() As Double
        Public Eta() As Double
        Public KFactor() As Double
        Public Bpan() As Double
        Public yi() As Double
        Public USEDdz() As DesignDisplacement

        ''' <summary>
        ''' Adds one stage's push-over curve to the picker, with displacement as the x series and
        ''' force as the y series. Nothing is drawn when ResultsExist is False for the stage or when
        ''' the curve has no points. Unlike the all-stage versions, it does not check IsActive, sets
        ''' no axis titles and assigns no symbol.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateral(ByRef results As LateralStageResult, ByRef picker As correlationControl.CorrelationValuePicker, ByRef stage As Integer)
            If ResultsExist(stage) Then
                Try
                    If results.LateralPoints IsNot Nothing Then
                        ' Both arrays get the same upper bound as LateralPoints, so each index
                        ' pairs one displacement with the force measured at it.
                        Dim lastPoint As Integer = results.LateralPoints.GetUpperBound(0)
                        Dim forces(lastPoint) As Double
                        Dim displacements(lastPoint) As Double
                        Dim curve As correlationControl.GraphCurve
                        For i As Integer = 0 To lastPoint
                            forces(i) = results.LateralPoints(i).ForceValue
                            displacements(i) = results.LateralPoints(i).Displacement
                        Next
                        ' The curve name is the stage number placed between two decoded fragments,
                        ' so curves from different stages can be told apart in the picker.
                        curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 62151) & CStr(stage) & TextDecoder.Decode("", 62356), Color.Black, displacements, forces)
                        picker.addCurve(curve, True)
                        picker.showPanel(False)
                    End If
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Plots every active stage that has results along one axis. useYDirection True reads
        ''' LateralResultsY and otherwise LateralResultsX, and the axis titles change with it. Both
        ''' branches build the same displacement-force curve per stage. The Y branch returns early,
        ''' so the X branch below runs only when useYDirection is False.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateralAllStages(ByRef picker As correlationControl.CorrelationValuePicker, useYDirection As Boolean)
            ' Shared by all stages in one call. It is raised before each use and reset to 0 once
            ' it passes 10, so curves get symbol values 1 through 11 in turn: the 11th curve gets
            ' 11 and the 12th gets 1 again. Stages that are skipped do not advance it.
            Dim symbolIndex As Integer = 0
            If useYDirection Then
                ' The axis titles splice project settings from CountryLookup.GeneralInfo() between
                ' decoded fragments. The Y and X branches use different leading fragments for
                ' their titles.
                picker.XAxisTitle = TextDecoder.Decode("", 62063) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 57525)
                picker.YAxisTitle = TextDecoder.Decode("", 63317) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57525)
                For stage As Integer = 0 To IsActive.GetUpperBound(0)
                    ' And, unlike AndAlso, evaluates both sides, so ResultsExist and IsActive are
                    ' both read for every stage. Both arrays must therefore reach each index up to
                    ' IsActive's bound.
                    If ResultsExist(stage) And IsActive(stage) Then
                        Try
                            ' A stage whose curve was never sized has LateralPoints set to Nothing
                            ' and is skipped rather than plotted empty.
                            If LateralResultsY(stage).LateralPoints IsNot Nothing Then
                                Dim lastPoint As Integer = LateralResultsY(stage).LateralPoints.GetUpperBound(0)
                                Dim forces(lastPoint) As Double
                                Dim displacements(lastPoint) As Double
                                Dim curve As correlationControl.GraphCurve
                                For i As Integer = 0 To lastPoint
                                    forces(i) = LateralResultsY(stage).LateralPoints(i).ForceValue
                                    displacements(i) = LateralResultsY(stage).LateralPoints(i).Displacement
                                Next
                                curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 61781) & CStr(stage) & TextDecoder.Decode("", 57525), Color.Black, displacements, forces)
                                symbolIndex = symbolIndex + 1
                                ' CType turns the counter into a ZedGraph.SymbolType, so the
                                ' marker shown depends on the order of that enum. Changing the
                                ' reset threshold changes which markers appear.
                                curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                                picker.addCurve(curve, True)
                                picker.showPanel(False)
                                If symbolIndex > 10 Then
                                    symbolIndex = 0
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Return
            End If
            ' X-direction titles. These lines run only when useYDirection is False, because the Y
            ' branch returned above.
            picker.XAxisTitle = TextDecoder.Decode("", 59310) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 57525)
            picker.YAxisTitle = TextDecoder.Decode("", 62205) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57525)
            ' The same per-stage loop as the Y branch, reading LateralResultsX instead.
            For stage As Integer = 0 To IsActive.GetUpperBound(0)
                If ResultsExist(stage) And IsActive(stage) Then
                    Try
                        If LateralResultsX(stage).LateralPoints IsNot Nothing Then
                            Dim lastPoint As Integer = LateralResultsX(stage).LateralPoints.GetUpperBound(0)
                            Dim forces(lastPoint) As Double
                            Dim displacements(lastPoint) As Double
                            Dim curve As correlationControl.GraphCurve
                            For i As Integer = 0 To lastPoint
                                forces(i) = LateralResultsX(stage).LateralPoints(i).ForceValue
                                displacements(i) = LateralResultsX(stage).LateralPoints(i).Displacement
                            Next
                            curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 58629) & CStr(stage) & TextDecoder.Decode("", 57525), Color.Black, displacements, forces)
                            symbolIndex = symbolIndex + 1
                            curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                            picker.addCurve(curve, True)
                            picker.showPanel(False)
                            If symbolIndex > 10 Then
                                symbolIndex = 0
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same structure as the force-displacement plot, but the y values are each point's
        ''' MomentValue, which gives one moment-against-displacement curve per stage. The Y branch
        ''' again returns early, and symbols cycle through 1 to 11 across the plotted stages.
        ''' </summary>
        Public Sub UpdateCorrelationControlMYlateralAllStages(ByRef picker As correlationControl.CorrelationValuePicker, ByRef useYDirection As Boolean)
            ' The counter restarts at 0 on every call, so the marker sequence does not depend on
            ' any earlier plot.
            Dim symbolIndex As Integer = 0
            If useYDirection Then
                picker.XAxisTitle = TextDecoder.Decode("", 61233) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 58546)
                picker.YAxisTitle = TextDecoder.Decode("", 57987) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 58546)
                For stage As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(stage) And IsActive(stage) Then
                        Try
                            If LateralResultsY(stage).LateralPoints IsNot Nothing Then
                                Dim lastPoint As Integer = LateralResultsY(stage).LateralPoints.GetUpperBound(0)
                                Dim moments(lastPoint) As Double
                                Dim displacements(lastPoint) As Double
                                Dim curve As correlationControl.GraphCurve
                                For i As Integer = 0 To lastPoint
                                    ' Moment and displacement are copied from the same point
                                    ' index, so each pair comes from one step of the push-over
                                    ' curve.
                                    moments(i) = LateralResultsY(stage).LateralPoints(i).MomentValue
                                    displacements(i) = LateralResultsY(stage).LateralPoints(i).Displacement
                                Next
                                curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 63532) & CStr(stage) & TextDecoder.Decode("", 58546), Color.Black, displacements, moments)
                                symbolIndex = symbolIndex + 1
                                curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                                picker.addCurve(curve, True)
                                picker.showPanel(False)
                                If symbolIndex > 10 Then
                                    symbolIndex = 0
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Return
            End If
            picker.XAxisTitle = TextDecoder.Decode("", 57584) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 58546)
            picker.YAxisTitle = TextDecoder.Decode("", 62481) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 58546)
            For stage As Integer = 0 To IsActive.GetUpperBound(0)
                If ResultsExist(stage) And IsActive(stage) Then
                    Try
                        If LateralResultsX(stage).LateralPoints IsNot Nothing Then
                            Dim lastPoint As Integer = LateralResultsX(stage).LateralPoints.GetUpperBound(0)
                            Dim moments(lastPoint) As Double
                            Dim displacements(lastPoint) As Double
                            Dim curve As correlationControl.GraphCurve
                            For i As Integer = 0 To lastPoint
                                moments(i) = LateralResultsX(stage).LateralPoints(i).MomentValue
                                displacements(i) = LateralResultsX(stage).LateralPoints(i).Displacement
                            Next
                            curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 57984) & CStr(stage) & TextDecoder.Decode("", 58546), Color.Black, displacements, moments)
                            symbolIndex = symbolIndex + 1
                            curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                            picker.addCurve(curve, True)
                            picker.showPanel(False)
                            If symbolIndex > 10 Then
                                symbolIndex = 0
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Plots moment against force rather than against displacement. The axis titles take
        ''' GeneralInfo's Material and Packaging settings in place of the Finish setting used by the
        ''' other two plots.
        ''' </summary>
        Public Sub UpdateCorrelationControlPMlateralAllStages(ByRef picker As correlationControl.CorrelationValuePicker, ByRef useYDirection As Boolean)
            Dim symbolIndex As Integer = 0
            If useYDirection Then
                picker.XAxisTitle = TextDecoder.Decode("", 59732) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 58889)
                picker.YAxisTitle = TextDecoder.Decode("", 63650) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 58889)
                For stage As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(stage) And IsActive(stage) Then
                        Try
                            If LateralResultsY(stage).LateralPoints IsNot Nothing Then
                                Dim lastPoint As Integer = LateralResultsY(stage).LateralPoints.GetUpperBound(0)
                                Dim moments(lastPoint) As Double
                                Dim forces(lastPoint) As Double
                                Dim curve As correlationControl.GraphCurve
                                For i As Integer = 0 To lastPoint
                                    moments(i) = LateralResultsY(stage).LateralPoints(i).MomentValue
                                    forces(i) = LateralResultsY(stage).LateralPoints(i).ForceValue
                                Next
                                ' forces is passed in the position where the other plots pass
                                ' displacements, which makes force the x series and moment the y
                                ' series.
                                curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 59015) & CStr(stage) & TextDecoder.Decode("", 58889), Color.Black, forces, moments)
                                symbolIndex = symbolIndex + 1
                                curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                                picker.addCurve(curve, True)
                                picker.showPanel(False)
                                If symbolIndex > 10 Then
                                    symbolIndex = 0
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Return
            End If
            picker.XAxisTitle = TextDecoder.Decode("", 59477) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 58889)
            picker.YAxisTitle = TextDecoder.Decode("", 60429) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 58889)
            For stage As Integer = 0 To IsActive.GetUpperBound(0)
                If ResultsExist(stage) And IsActive(stage) Then
                    Try
                        If LateralResultsX(stage).LateralPoints IsNot Nothing Then
                            Dim lastPoint As Integer = LateralResultsX(stage).LateralPoints.GetUpperBound(0)
                            Dim moments(lastPoint) As Double
                            Dim forces(lastPoint) As Double
                            Dim curve As correlationControl.GraphCurve
                            For i As Integer = 0 To lastPoint
                                moments(i) = LateralResultsX(stage).LateralPoints(i).MomentValue
                                forces(i) = LateralResultsX(stage).LateralPoints(i).ForceValue
                            Next
                            curve = New correlationControl.GraphCurve(TextDecoder.Decode("", 60821) & CStr(stage) & TextDecoder.Decode("", 58889), Color.Black, forces, moments)
                            symbolIndex = symbolIndex + 1
                            curve.Symbol = CType(symbolIndex, ZedGraph.SymbolType)
                            picker.addCurve(curve, True)
                            picker.showPanel(False)
                            If symbolIndex > 10 Then
                                symbolIndex = 0
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        ''' <summary>
        ''' Resets every per-stage array to upper bound stageCount and discards earlier contents,
        ''' except IsActive when keepActive is True. Example: stageCount 2 gives three stages with
        ''' indices 0 to 2, and with keepActive an earlier IsActive of {True, False} becomes {True,
        ''' False, False}. This must run before any analysis fills the arrays, because the stage
        ''' loops elsewhere index them by IsActive's bound.
        ''' </summary>
        Public Sub Redim_ResultsNstages(stageCount As Integer, keepActive As Boolean, ByRef pileCount As Integer)
            Dim i As Integer
            Dim lastStage As Integer = stageCount
            If keepActive Then
                ' ReDim Preserve keeps the existing flags and pads new slots with False. Shrinking
                ' drops the highest stages.
                ReDim Preserve IsActive(stageCount)
            Else
                ReDim IsActive(stageCount)
            End If
            ' A plain ReDim allocates new zero-filled arrays, so results from a previous run are
            ' gone after this call.
            ReDim StageValue2(lastStage)
            ReDim StageValue3(lastStage)
            ReDim StageValue4(lastStage)
            ReDim StageValue5(lastStage)
            ReDim Fx(lastStage)
            ReDim Deflection(lastStage)
            ReDim Stiffness(lastStage)
            ReDim ShearScale(lastStage)
            ReDim ForceScale(lastStage)
            ReDim MomentScale(lastStage)
            ReDim Moment(lastStage)
            ReDim StageValue1(lastStage)
            ReDim FS_ULT(lastStage)
            ReDim FS_GEO(lastStage)
            ReDim Pall(lastStage)
            ReDim Pult(lastStage)
            ReDim PallSTR(lastStage)
            ReDim PallGEO(lastStage)
            ReDim u(lastStage)
            ReDim PultSTR(lastStage)
            ReDim PultGEO(lastStage)
            ReDim v(lastStage)
            ReDim PallGEO(lastStage)
            ReDim PultSTR(lastStage)
            ReDim x(lastStage)
            ReDim w(lastStage)
            ReDim y(lastStage)
            ReDim z(lastStage)
            ReDim ResultsExist(lastStage)
            ReDim CompressionCheck(lastStage)
            ReDim l(lastStage)
            ReDim m(lastStage)
            ReDim n(lastStage)
            ReDim o(lastStage)
            ReDim StrUpliftRatio(lastStage)
            ReDim StressCheck(lastStage)
            ReDim CompressionCheck(lastStage)
            ReDim StageLabels2(lastStage)
            ReDim StageLabels1(lastStage)
            ReDim StageValue12(lastStage)
            ReDim StageValue13(lastStage)
            ReDim aq(lastStage)
            ReDim StageValue14(lastStage)
            ReDim StressPoints(lastStage)
            ReDim at(lastStage)
            ReDim au(lastStage)
            ReDim av(lastStage)
            ReDim aw(lastStage)
            ReDim ax(lastStage)
            ReDim ay(lastStage)
            ReDim az(lastStage)
            ReDim ba(lastStage)
            ReDim bb(lastStage)
            ReDim bc(lastStage)
            ReDim bd(lastStage)
            ReDim be(lastStage)
            ReDim bf(lastStage)
            ReDim bg(lastStage)
            ReDim bi(lastStage)
            ReDim bj(lastStage)
            ReDim bk(lastStage)
            ReDim StageValue33(lastStage)
            ReDim StageRatioA(lastStage)
            ReDim StageRatioB(lastStage)
            ReDim StageInclination(lastStage)
            ReDim frcCOMPARISON(lastStage)
            ReDim m_FX_mainPile(lastStage)
            ReDim m_FXcomp(lastStage)
            ReDim QuCompression(lastStage)
            ReDim QuTension(lastStage)
            ReDim QStatic(lastStage)
            ReDim QLimit(lastStage)
            ReDim SecondaryStressCheck(lastStage)
            ReDim TopCalculation(lastStage)
            ReDim BottomCalculation(lastStage)
            ReDim Ztot(lastStage)
            ReDim ToePenetration(lastStage)
            ReDim Fy(lastStage)
            ReDim Fy_Grouted(lastStage)
            ReDim DurationFactors(lastStage)
            ReDim Beta(lastStage)
            ReDim UNFACTOREDCRACKINGCapacity(lastStage)
            ReDim InstallationStressCheck(lastStage)
            ReDim InstallationStressCheckPlastic(lastStage)
            ReDim OverloadValues(lastStage)
            ReDim PermanentGEO(lastStage)
            ReDim PallAPI(lastStage)
            ReDim Pld(lastStage)
            ReDim PAxu(lastStage)
            ReDim PAxk(lastStage)
            ReDim Ke0(lastStage)
            ReDim Eta(lastStage)
            ReDim KFactor(lastStage)
            ReDim Bpan(lastStage)
            ReDim yi(lastStage)
            ReDim USEDdz(lastStage)
            ReDim UltimateSTR(lastStage)
            ReDim FactoredLoad(lastStage)
            ReDim DesignLoad(lastStage)
            ReDim GeoCapacity(lastStage)
            ReDim StrCapacity(lastStage)
            ReDim StabilityRatio(lastStage)
            ReDim LengthRatio(lastStage)
            ReDim CriticalLength(lastStage)
            ReDim CorrosionRate(lastStage)
            ReDim HeadResponse(lastStage)
            ReDim TipResponse(lastStage)
            ReDim CumulativeLossFactored(lastStage)
            ReDim br(lastStage)
            ReDim MyXML(lastStage)
            ' ReDim leaves the elements Nothing, so each stage gets its own new FractionBuilder
            ' here.
            For i = 0 To lastStage
                MyXML(i) = New FormulaFormatting.FractionBuilder
            Next
            ' A new CodeTables.PileStages replaces the old one before RedimStages sizes it to the
            ' same last stage index, so nothing from an earlier layout carries over.
            bh = New CodeTables.PileStages
            bh.RedimStages(lastStage)
            ' A negative pileCount skips this block and leaves ar as it was, while pileCount 0
            ' still creates one entry. Each entry is a new PileStages sized to lastStage.
            If pileCount >= 0 Then
                ReDim ar(pileCount)
                For i = 0 To pileCount
                    ar(i) = New CodeTables.PileStages
                    ar(i).RedimStages(lastStage)
                Next
            End If
            ' These are arrays of structures, so ReDim gives each element default fields whose
            ' inner arrays are Nothing until they are sized below or by Redim_LateralStageResults.
            ReDim StageResults(lastStage)
            ReDim LateralResultsX(lastStage)
            ReDim LateralResultsY(lastStage)
            ' Each stage's per-criterion arrays are sized to the settlement criteria count. When
            ' PileSettlementCriteria is Nothing they stay Nothing, and code that indexes Pult or
            ' Pall by criterion then has no array to read.
            For i = 0 To lastStage
                StageResults(i).PYResponses = Nothing
                If CodeTables.PileSettlementCriteria IsNot Nothing Then
                    Dim lastCriterion As Integer = CodeTables.PileSettlementCriteria.GetUpperBound(0)
                    ' ReDim on a field of StageResults(i) acts in place, because an array element
                    ' of a structure type is a variable and not a copy.
                    ReDim StageResults(i).PYResponses(lastCriterion)
                    ReDim StageResults(i).Pall(lastCriterion)
                    ReDim StageResults(i).Pult(lastCriterion)
                    ReDim StageResults(i).IsActiveFlags(lastCriterion)
                    ReDim StageResults(i).ResultArray(lastCriterion)
                    ReDim StageResults(i).ShearArray(lastCriterion)
                End If
            Next
            ' Fresh LoadSeries objects drop any load data that belonged to the previous stage
            ' layout.
            LoadSeries3 = New LoadAnalysis.LoadSeries
            LoadSeries2 = New LoadAnalysis.LoadSeries
            LoadSeries1 = New LoadAnalysis.LoadSeries
            LoadSeries4 = New LoadAnalysis.LoadSeries
        End Sub

        ''' <summary>
        ''' Sizes a stage's push-over point array to match settings.Multipliers.DX, giving one
        ''' LateralPoint per DX entry. results is ByRef, so the caller's structure is the one that
        ''' changes. When DX is Nothing the points stay Nothing, and the plotting methods then skip
        ''' that stage.
        ''' </summary>
        Public Sub Redim_LateralStageResults(ByRef results As LateralStageResult, ByRef settings As PileAnalysisModule3.PileAnalysisSettings)
            results.LateralPoints = Nothing
            If settings.Multipliers.DX IsNot Nothing Then
                Dim lastPoint As Integer = settings.Multipliers.DX.GetUpperBound(0)
                ReDim results.LateralPoints(lastPoint)
            End If
        End Sub



        ''' <summary>
        ''' Scans every stage for the governing tension and compression values, then combines them
        ''' with the structural ratio into MaxCheck and CheckStatus. It reads CriticalStructural, so
        ''' DetermineCriticalStructuralCheck has to run over the stages first. Every output it
        ''' writes is reset at the start, so repeating the call on the same data gives the same
        ''' result.
        ''' </summary>
        Public Sub DetermineCriticalLoadsAndStages()
            Dim maxStructural As Double = 0
            CriticalCompressionLoad = 0
            CriticalCompressionCapacity = 0
            CriticalTensionDeflection = 0
            CriticalTensionCapacity = 0
            MaxCompressionCheck = 0
            MaxTensionCheck = 0
            maxStructural = 0
            CriticalCompressionStage = 0
            CriticalTensionStage = 0
            ck = BinaryResources.GetDouble(3)
            cl = 0
            MaxCheck = 0
            For stage As Integer = 0 To IsActive.GetUpperBound(0)
                ' >= sends ties to the later stage, and because the running value starts at 0, any
                ' stage with a non-negative value can take over. Example: m = {0.4, 0.7, 0.7} ends
                ' with stage 2 as CriticalTensionStage.
                If m(stage) >= MaxTensionCheck Then
                    CriticalTensionStage = stage
                    MaxTensionCheck = m(stage)
                    CriticalTensionCapacity = u(stage)
                    ' Only a negative deflection counts: -4.2 gives 4.2, while 3.0 gives
                    ' Math.Min(3.0, 0) = 0.
                    CriticalTensionDeflection = Math.Abs(Math.Min(Deflection(stage), 0))
                End If
                If l(stage) >= MaxCompressionCheck Then
                    CriticalCompressionStage = stage
                    MaxCompressionCheck = CompressionCheck(stage)
                    CriticalCompressionCapacity = PallGEO(stage)
                    CriticalCompressionLoad = Fx(stage)
                End If
                maxStructural = Math.Max(maxStructural, CriticalStructural)
            Next
            ' MaxCheck is the largest of the three values. For example, compression 0.6, tension
            ' 0.8 and structural 1.1 give 1.1 and therefore CheckStatus 2.
            MaxCheck = Math.Max(MaxCompressionCheck, MaxTensionCheck)
            MaxCheck = Math.Max(MaxCheck, maxStructural)
            MaxCheck = Math.Max(MaxCheck, CriticalStructural)
            ' >= 1 means a ratio of exactly 1.0 already produces status 2.
            If MaxCheck >= 1 Then
                CheckStatus = 2
                Return
            End If
            CheckStatus = 1
        End Sub

        ''' <summary>
        ''' Raises CriticalStructural to this stage's n value when the stage is active, and leaves
        ''' it alone for inactive stages. It never lowers the value. Calling it for stages with 0.3,
        ''' 0.9 and 0.5 leaves 0.9, and a value left from an earlier run survives unless the caller
        ''' clears it.
        ''' </summary>
        Public Sub DetermineCriticalStructuralCheck(ByRef stage As Integer)
            If IsActive(stage) Then
                CriticalStructural = Math.Max(CriticalStructural, n(stage))
            End If
        End Sub

        ''' <summary>
        ''' Compares the stage's l and m values. A tie returns True, so only an l strictly greater
        ''' than m gives False.
        ''' </summary>
        Public Function CriticalStageIsTension(ByRef stage As Integer) As Boolean
            Dim result As Boolean
            If l(stage) > m(stage) Then
                result = False
            Else
                result = True
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the first stage with the strictly largest CompressionCheck. Strict &gt; keeps
        ''' the earlier stage on ties, unlike the &gt;= used in DetermineCriticalLoadsAndStages.
        ''' When no value exceeds 0, stage 0 is returned.
        ''' </summary>
        Public Function DetermineCriticalCompressionStage() As Integer
            Dim criticalStage As Integer = 0
            Dim maxValue As Double = 0
            For stage As Integer = 0 To CompressionCheck.GetUpperBound(0)
                If CompressionCheck(stage) > maxValue Then
                    criticalStage = stage
                    maxValue = Math.Max(maxValue, CompressionCheck(stage))
                End If
            Next
            Return criticalStage
        End Function

        ''' <summary>
        ''' The same scan over m, with ties and all-non-positive input resolved as in
        ''' DetermineCriticalCompressionStage. The loop limit comes from CompressionCheck, so m must
        ''' be at least that long.
        ''' </summary>
        Public Function DetermineCriticalTensionStage() As Integer
            Dim criticalStage As Integer = 0
            Dim maxValue As Double = 0
            For stage As Integer = 0 To CompressionCheck.GetUpperBound(0)
                If m(stage) > maxValue Then
                    criticalStage = stage
                    maxValue = Math.Max(maxValue, m(stage))
                End If
            Next
            Return criticalStage
        End Function

        ''' <summary>
        ''' Returns the push-over force at a given displacement by splitting the points into
        ''' displacement and force arrays and passing them to GeometryHelpers.Find_VALatX. A Nothing
        ''' point array and a lookup that returns False both yield 0, so callers cannot tell a
        ''' missing curve from a true zero force.
        ''' </summary>
        Public Shared Function FindLateralForceAtDX(ByRef points() As LateralPoint, ByRef displacement As Double) As Double
            Dim result As Double
            Dim forces() As Double, displacements() As Double
            Dim forceValue As Double = 0
            If points Is Nothing Then
                result = 0
            Else
                Dim lastPoint As Integer = points.GetUpperBound(0)
                ReDim forces(lastPoint)
                ReDim displacements(lastPoint)
                For i As Integer = 0 To lastPoint
                    forces(i) = points(i).ForceValue
                    displacements(i) = points(i).Displacement
                Next
                If GeometryHelpers.Find_VALatX(displacements, forces, displacement, forceValue, 0) Then
                    result = forceValue
                Else
                    result = 0
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Reads a p-y curve at a displacement the same way, with Pressure as the y series. Only
        ''' Pressure is checked for Nothing, so Displacement must be filled whenever Pressure is.
        ''' </summary>
        Public Shared Function FindForceAtY(ByRef curve As PYCurve, ByRef displacement As Double) As Double
            Dim result As Double, force As Double = 0
            If curve.Pressure Is Nothing Then
                result = 0
            Else
                If GeometryHelpers.Find_VALatX(curve.Displacement, curve.Pressure, displacement, force, 0) Then
                    result = force
                Else
                    result = 0
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the largest absolute moment over all points of a stage, taking both MTOP_XX and
        ''' MomentBottom at each point, so -12 and 8 give 12. Unlike GetMaxAbsMomentXX, it does not
        ''' check PYpileRES for Nothing, so the stage must already have results.
        ''' </summary>
        Public Function GetMaxAbsMoment(ByRef stage As Integer) As Double
            Dim maxValue As Double = 0
            For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MTOP_XX))
                maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MomentBottom))
            Next
            Return maxValue
        End Function

        ''' <summary>
        ''' The same scan over ShearTop and ShearBottom, with no Nothing check, so the stage must
        ''' have PYpileRES.
        ''' </summary>
        Public Function GetMaxAbsShear(ByRef stage As Integer) As Double
            Dim maxValue As Double = 0
            For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).ShearTop))
                maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).ShearBottom))
            Next
            Return maxValue
        End Function


        ''' <summary>
        ''' The same scan as GetMaxAbsMoment, but it returns 0 when the stage has no PYpileRES. That
        ''' lets the summary and critical methods call it for stages without lateral results.
        ''' </summary>
        Public Function GetMaxAbsMomentXX(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MTOP_XX))
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MomentBottom))
                Next
                result = maxValue
            End If
            Return result
        End Function


        ''' <summary>
        ''' The YY counterpart, reading MomentYYTop and MomentYYBottom, with the same zero result
        ''' for a stage without PYpileRES.
        ''' </summary>
        Public Function GetMaxAbsMomentYY(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MomentYYTop))
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).MomentYYBottom))
                Next
                result = maxValue
            End If
            Return result
        End Function


        ''' <summary>
        ''' Combines the two axes at each end of each point as a vector magnitude before taking the
        ''' maximum, so MTOP_XX 3 and MomentYYTop 4 give 5. Top values pair only with top values and
        ''' bottom with bottom, never across ends.
        ''' </summary>
        Public Function GetMaxAbsMomentComb(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Sqrt(StressPoints(stage).PYpileRES(i).MTOP_XX ^ 2 + StressPoints(stage).PYpileRES(i).MomentYYTop ^ 2))
                    maxValue = Math.Max(maxValue, Math.Sqrt(StressPoints(stage).PYpileRES(i).MomentBottom ^ 2 + StressPoints(stage).PYpileRES(i).MomentYYBottom ^ 2))
                Next
                result = maxValue
            End If
            Return result
        End Function



















        ''' <summary>
        ''' Builds a string table with one column per quantity and one row per depth, plus two
        ''' header rows, indexed as table(column, row). Helical piles get a sixth column of
        ''' installation torque. When Depths is Nothing, table is left Nothing.
        ''' </summary>
        Public Sub GenerateDepthCapacityTable(ByRef table(,) As String, ByRef pile As CodeTables.PileModel)
            table = Nothing
            Dim lastRow As Integer, row As Integer
            Dim torque As Double = 0
            If Depths IsNot Nothing Then
                lastRow = Depths.GetUpperBound(0)
                ' The two header rows push the data down: five depths (upper bound 4) give lastRow
                ' 6, with data in rows 2 to 6.
                lastRow = lastRow + 2
                If pile.IsHelical() Then
                    ReDim table(5, lastRow)
                Else
                    ReDim table(4, lastRow)
                End If
                row = 0
                table(0, row) = TextDecoder.Decode("", 58884)
                ' Row 1 of each column splices a CountryLookup.GeneralInfo() setting between
                ' decoded fragments. The depth column uses Panel and the capacity columns use
                ' Material.
                table(0, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 60546)
                table(1, row) = TextDecoder.Decode("", 62429)
                table(1, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 60546)
                table(2, row) = TextDecoder.Decode("", 58247)
                table(2, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 60546)
                table(3, row) = TextDecoder.Decode("", 62039)
                table(3, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 60546)
                table(4, row) = TextDecoder.Decode("", 59222)
                table(4, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 60546)
                If pile.IsHelical() Then
                    table(5, row) = TextDecoder.Decode("", 60127)
                    table(5, row + 1) = TextDecoder.Decode("", 59474) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 60546)
                    For i As Integer = 0 To Depths.GetUpperBound(0)
                        row = i + 2
                        ' Depth is always rounded to 3 places, while capacities use the project's
                        ' RoundingDigits.
                        table(0, row) = CStr(Math.Round(Depths(i), 3))
                        table(1, row) = CStr(Math.Round(DepthCapacity1(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        ' Column 2 holds DepthCapacity3 and column 3 holds DepthCapacity2, so the
                        ' column order does not follow the array numbering. Both branches use the
                        ' same mapping.
                        table(2, row) = CStr(Math.Round(DepthCapacity3(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        table(3, row) = CStr(Math.Round(DepthCapacity2(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        table(4, row) = CStr(Math.Round(DepthCapacity4(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        ' Torque is interpolated at each capacity depth from the separate torque
                        ' series. When Find_VALatX returns False, the cell gets a decoded
                        ' placeholder instead of a number.
                        If GeometryHelpers.Find_VALatX(TorqueDepths, TorqueValues, Depths(i), torque, 0) Then
                            table(5, row) = CStr(Math.Round(torque, CountryLookup.Project3D.GeneralInfo.Flags))
                        Else
                            table(5, row) = TextDecoder.Decode("", 57514)
                        End If
                    Next
                    ' Return stops the non-helical loop below from running again over the same
                    ' rows.
                    Return
                End If
                For i As Integer = 0 To Depths.GetUpperBound(0)
                    row = i + 2
                    table(0, row) = CStr(Math.Round(Depths(i), 3))
                    table(1, row) = CStr(Math.Round(DepthCapacity1(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    table(2, row) = CStr(Math.Round(DepthCapacity3(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    table(3, row) = CStr(Math.Round(DepthCapacity2(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    table(4, row) = CStr(Math.Round(DepthCapacity4(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Turns one StressPoint into a table with one row per soil layer entry. Helical piles get
        ''' 14 columns and others get 16, with different arrays in the later columns. withHeader
        ''' adds two header rows and shifts the data down by two.
        ''' </summary>
        Public Sub GenerateStressPointTable(ByRef point As StressPoint, ByRef table(,) As String, ByRef withHeader As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef pile As CodeTables.PileModel)
            table = Nothing
            Dim lastPoint As Integer
            ' With no soil layers, lastPoint is -1. With a header the table holds only its two
            ' header rows (lastRow 1); without one, lastRow is -1 and table stays Nothing.
            If point.SoilLayers Is Nothing Then
                lastPoint = -1
            Else
                lastPoint = point.SoilLayers.GetUpperBound(0)
            End If
            Dim lastRow As Integer = lastPoint
            Dim row As Integer, headerRows As Integer = 0
            If withHeader Then
                headerRows = 2
            End If
            lastRow = lastRow + headerRows
            If pile.IsHelical() Then
                If lastRow >= 0 Then
                    ReDim table(13, lastRow)
                End If
            ElseIf lastRow >= 0 Then
                ReDim table(15, lastRow)
            End If
            If withHeader Then
                If pile.IsHelical() Then
                    row = 0
                    ' Header row 0 uses decoded titles, some prefixed with GeometryHelpers config
                    ' text. Row 1 splices project settings from info between decoded fragments.
                    table(0, row) = TextDecoder.Decode("", 59566)
                    table(1, row) = TextDecoder.Decode("", 57726)
                    table(2, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 58461)
                    table(3, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61419)
                    table(4, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57766)
                    table(5, row) = TextDecoder.Decode("", 63162)
                    table(6, row) = GeometryHelpers.ConfigTextTwo
                    table(7, row) = TextDecoder.Decode("", 63043)
                    table(8, row) = TextDecoder.Decode("", 59668)
                    table(9, row) = TextDecoder.Decode("", 60148)
                    table(10, row) = TextDecoder.Decode("", 59605)
                    table(11, row) = TextDecoder.Decode("", 60948)
                    table(12, row) = TextDecoder.Decode("", 61321)
                    table(13, row) = TextDecoder.Decode("", 57427)
                    row = row + 1
                    table(0, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 60497)
                    table(1, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 60497)
                    table(2, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(3, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(4, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(5, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(6, row) = TextDecoder.Decode("", 61378)
                    table(7, row) = TextDecoder.Decode("", 62080) & info.Finishing & TextDecoder.Decode("", 60497)
                    table(8, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(9, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(10, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(11, row) = TextDecoder.Decode("", 62080) & info.Finish & TextDecoder.Decode("", 60497)
                    table(12, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(13, row) = TextDecoder.Decode("", 62080) & info.Finish & TextDecoder.Decode("", 60497)
                Else
                    row = 0
                    table(0, row) = TextDecoder.Decode("", 59566)
                    table(1, row) = TextDecoder.Decode("", 57726)
                    table(2, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 58461)
                    table(3, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 61419)
                    table(4, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 57766)
                    table(5, row) = TextDecoder.Decode("", 63162)
                    table(6, row) = GeometryHelpers.ConfigTextTwo
                    table(7, row) = TextDecoder.Decode("", 61937)
                    table(8, row) = TextDecoder.Decode("", 63545)
                    table(9, row) = TextDecoder.Decode("", 63043)
                    table(10, row) = TextDecoder.Decode("", 59668)
                    table(11, row) = GeometryHelpers.ConfigTextEighteen & TextDecoder.Decode("", 60791)
                    table(12, row) = TextDecoder.Decode("", 63211)
                    table(13, row) = TextDecoder.Decode("", 60148)
                    table(14, row) = TextDecoder.Decode("", 60948)
                    table(15, row) = TextDecoder.Decode("", 62198)
                    row = row + 1
                    table(0, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 60497)
                    table(1, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 60497)
                    table(2, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(3, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(4, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(5, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(6, row) = TextDecoder.Decode("", 61378)
                    table(7, row) = TextDecoder.Decode("", 63023)
                    table(8, row) = TextDecoder.Decode("", 63023)
                    table(9, row) = TextDecoder.Decode("", 62080) & info.Finishing & TextDecoder.Decode("", 60497)
                    table(10, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(11, row) = TextDecoder.Decode("", 61378)
                    table(12, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 63019) & info.Panel & TextDecoder.Decode("", 60497)
                    table(13, row) = TextDecoder.Decode("", 62080) & info.Grade & TextDecoder.Decode("", 60497)
                    table(14, row) = TextDecoder.Decode("", 62080) & info.Finish & TextDecoder.Decode("", 60497)
                    table(15, row) = TextDecoder.Decode("", 62080) & info.Panel & TextDecoder.Decode("", 60497)
                End If
            End If
            If lastPoint >= 0 Then
                If pile.IsHelical() Then
                    For i As Integer = 0 To lastPoint
                        row = i + headerRows
                        ' Every per-point array read here must be at least as long as SoilLayers,
                        ' because SoilLayers alone sets the row count.
                        table(0, row) = CStr(Math.Round(point.ZCoord(i), 3))
                        table(1, row) = CStr(Math.Round(point.XCoord(i), 3))
                        table(2, row) = CStr(Math.Round(point.SVeff(i), 3))
                        table(3, row) = CStr(Math.Round(point.a(i), 3))
                        table(4, row) = CStr(Math.Round(point.SVtot(i), 3))
                        table(5, row) = CStr(Math.Round(point.PorePressure(i), 3))
                        table(6, row) = CStr(Math.Round(point.FrictionResistance(i), 3))
                        table(7, row) = CStr(Math.Round(point.q(i), 3))
                        table(8, row) = CStr(Math.Round(point.c(i), 3))
                        table(9, row) = CStr(Math.Round(point.d(i), 3))
                        table(10, row) = CStr(Math.Round(point.h(i), 3))
                        ' The columns taken from i and l round to info.Alignment places instead of
                        ' 3.
                        table(11, row) = CStr(Math.Round(point.i(i), info.Alignment))
                        table(12, row) = CStr(Math.Round(point.k(i), 3))
                        table(13, row) = CStr(Math.Round(point.l(i), info.Alignment))
                    Next
                    Return
                End If
                For i As Integer = 0 To lastPoint
                    row = i + headerRows
                    table(0, row) = CStr(Math.Round(point.ZCoord(i), 3))
                    table(1, row) = CStr(Math.Round(point.XCoord(i), 3))
                    table(2, row) = CStr(Math.Round(point.SVeff(i), 3))
                    table(3, row) = CStr(Math.Round(point.a(i), 3))
                    table(4, row) = CStr(Math.Round(point.SVtot(i), 3))
                    table(5, row) = CStr(Math.Round(point.PorePressure(i), 3))
                    table(6, row) = CStr(Math.Round(point.FrictionResistance(i), 3))
                    table(7, row) = CStr(Math.Round(point.OverConsolidationRatio(i), 3))
                    table(8, row) = CStr(Math.Round(point.OverburdenIntensity(i), 3))
                    table(9, row) = CStr(Math.Round(point.q(i), 3))
                    table(10, row) = CStr(Math.Round(point.c(i), 3))
                    table(11, row) = CStr(Math.Round(point.aa(i), 3))
                    ' This column rounds to two more places than info.Alignment.
                    table(12, row) = CStr(Math.Round(point.z(i), info.Alignment + 2))
                    table(13, row) = CStr(Math.Round(point.d(i), 3))
                    table(14, row) = CStr(Math.Round(point.i(i), info.Alignment))
                    table(15, row) = CStr(Math.Round(point.PileEccentricityRatio(i), 3))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Lists the p-y model chosen for each layer and fills only the parameter columns that
        ''' model uses, putting a decoded placeholder in the rest. PYmodel 0, 1 and 2 fill the three
        ''' sand columns, 3, 4 and 6 fill the clay column, and 5 fills the three rock columns.
        ''' </summary>
        Public Sub GenerateStressPointTableLateral(ByRef point As StressPoint, ByRef table(,) As String, ByRef withHeader As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2)
            table = Nothing
            Dim lastPoint As Integer
            If point.SoilLayers Is Nothing Then
                lastPoint = -1
            Else
                lastPoint = point.SoilLayers.GetUpperBound(0)
            End If
            Dim lastRow As Integer = lastPoint
            Dim row As Integer, headerRows As Integer = 0
            If withHeader Then
                headerRows = 2
            End If
            lastRow = lastRow + headerRows
            If lastRow >= 0 Then
                ReDim table(9, lastRow)
            End If
            If withHeader Then
                row = 0
                table(0, row) = TextDecoder.Decode("", 63430)
                table(1, row) = TextDecoder.Decode("", 62321)
                table(2, row) = TextDecoder.Decode("", 57380)
                table(3, row) = TextDecoder.Decode("", 61522)
                table(4, row) = TextDecoder.Decode("", 62998)
                table(5, row) = TextDecoder.Decode("", 61178)
                table(6, row) = TextDecoder.Decode("", 62295)
                table(7, row) = TextDecoder.Decode("", 58643)
                table(8, row) = TextDecoder.Decode("", 59562)
                table(9, row) = TextDecoder.Decode("", 60564)
                row = row + 1
                table(0, row) = TextDecoder.Decode("", 62399) & info.Panel & TextDecoder.Decode("", 57358)
                table(1, row) = TextDecoder.Decode("", 62399) & info.Panel & TextDecoder.Decode("", 57358)
                table(2, row) = TextDecoder.Decode("", 57380)
                table(3, row) = TextDecoder.Decode("", 57660)
                table(4, row) = TextDecoder.Decode("", 57660)
                table(5, row) = TextDecoder.Decode("", 57660)
                table(6, row) = TextDecoder.Decode("", 62399) & info.Additive & TextDecoder.Decode("", 57358)
                table(7, row) = TextDecoder.Decode("", 58643)
                table(8, row) = TextDecoder.Decode("", 61158)
                table(9, row) = TextDecoder.Decode("", 62399) & info.Grade & TextDecoder.Decode("", 57358)
            End If
            Dim modelName As String = Nothing
            If lastPoint >= 0 Then
                Dim showSand As Boolean, showClay As Boolean, showRock As Boolean
                For i As Integer = 0 To lastPoint
                    row = i + headerRows
                    table(0, row) = CStr(Math.Round(point.ZCoord(i), 3))
                    table(1, row) = CStr(Math.Round(point.XCoord(i), 3))
                    ' The flags are reset on every row, so one layer's model cannot make the next
                    ' layer show columns it does not use.
                    showSand = False
                    showClay = False
                    showRock = False
                    ' Case order does not matter here. Case 6 sits with the clay cases and sets
                    ' the same flag as 3 and 4.
                    Select Case point.SoilLayers(i).PYmodel
                        Case 0
                            modelName = TextDecoder.Decode("", 59596)
                            showSand = True
                        Case 1
                            modelName = TextDecoder.Decode("", 58405)
                            showSand = True
                        Case 2
                            modelName = TextDecoder.Decode("", 59694)
                            showSand = True
                        Case 6
                            modelName = TextDecoder.Decode("", 60799)
                            showClay = True
                        Case 3
                            modelName = TextDecoder.Decode("", 59907)
                            showClay = True
                        Case 4
                            modelName = TextDecoder.Decode("", 60516)
                            showClay = True
                        Case 5
                            modelName = TextDecoder.Decode("", 58353)
                            showRock = True
                    End Select
                    table(2, row) = modelName
                    If showSand Then
                        ' The sand columns mix per-point arrays (LateralValue2, LateralValue3)
                        ' with the layer's own kReese value.
                        table(3, row) = CStr(Math.Round(point.LateralValue2(i), 3))
                        table(4, row) = CStr(Math.Round(point.LateralValue3(i), 3))
                        table(5, row) = CStr(Math.Round(point.SoilLayers(i).kReese, 3))
                    Else
                        table(3, row) = TextDecoder.Decode("", 57660)
                        table(4, row) = TextDecoder.Decode("", 57660)
                        table(5, row) = TextDecoder.Decode("", 57660)
                    End If
                    If showClay Then
                        table(6, row) = CStr(Math.Round(point.SoilLayers(i).e50, 3))
                    Else
                        table(6, row) = TextDecoder.Decode("", 57660)
                    End If
                    If showRock Then
                        ' Krm keeps 6 decimals and RQD keeps 2, unlike the 3 used in the other
                        ' columns.
                        table(7, row) = CStr(Math.Round(point.SoilLayers(i).Krm, 6))
                        table(8, row) = CStr(Math.Round(point.SoilLayers(i).RQD, 2))
                        table(9, row) = CStr(Math.Round(point.SoilLayers(i).RockQu, 3))
                    Else
                        table(7, row) = TextDecoder.Decode("", 57660)
                        table(8, row) = TextDecoder.Decode("", 57660)
                        table(9, row) = TextDecoder.Decode("", 57660)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes one row per point from point.PYpileRES, so PYpileRES must have at least as many
        ''' entries as SoilLayers. The table layout and header handling follow
        ''' GenerateStressPointTable, with 11 columns.
        ''' </summary>
        Public Sub GenerateLateralAnalysisPointResultsTable(ByRef point As StressPoint, ByRef table(,) As String, ByRef withHeader As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef stage As Integer)
            table = Nothing
            Dim lastPoint As Integer
            If point.SoilLayers Is Nothing Then
                lastPoint = -1
            Else
                lastPoint = point.SoilLayers.GetUpperBound(0)
            End If
            Dim lastRow As Integer = lastPoint
            Dim row As Integer, headerRows As Integer = 0
            If withHeader Then
                headerRows = 2
            End If
            lastRow = lastRow + headerRows
            If lastRow >= 0 Then
                ReDim table(10, lastRow)
            End If
            If withHeader Then
                row = 0
                table(0, row) = TextDecoder.Decode("", 58415)
                table(1, row) = TextDecoder.Decode("", 60061)
                table(2, row) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62300)
                table(3, row) = TextDecoder.Decode("", 57994)
                table(4, row) = TextDecoder.Decode("", 62659)
                table(5, row) = TextDecoder.Decode("", 57982)
                table(6, row) = GeometryHelpers.ConfigTextFour & TextDecoder.Decode("", 59148)
                table(7, row) = TextDecoder.Decode("", 58267)
                table(8, row) = TextDecoder.Decode("", 62191)
                table(9, row) = TextDecoder.Decode("", 60404)
                table(10, row) = TextDecoder.Decode("", 60264)
                row = row + 1
                table(0, row) = TextDecoder.Decode("", 58936) & info.Panel & TextDecoder.Decode("", 58890)
                table(1, row) = TextDecoder.Decode("", 58936) & info.Panel & TextDecoder.Decode("", 58890)
                table(2, row) = TextDecoder.Decode("", 58936) & info.Finish & TextDecoder.Decode("", 58890)
                table(3, row) = TextDecoder.Decode("", 58936) & info.Packaging & TextDecoder.Decode("", 58890)
                table(4, row) = TextDecoder.Decode("", 58936) & info.Material & TextDecoder.Decode("", 58890)
                table(5, row) = TextDecoder.Decode("", 63408)
                table(6, row) = TextDecoder.Decode("", 58936) & info.Grade & TextDecoder.Decode("", 58890)
                table(7, row) = TextDecoder.Decode("", 58936) & info.Material & TextDecoder.Decode("", 58419) & info.Finish & TextDecoder.Decode("", 57458)
                table(8, row) = TextDecoder.Decode("", 58936) & info.Material & TextDecoder.Decode("", 58890)
                table(9, row) = TextDecoder.Decode("", 58936) & info.Grade & TextDecoder.Decode("", 58890)
                table(10, row) = TextDecoder.Decode("", 58936) & info.Material & TextDecoder.Decode("", 61771) & info.Panel & TextDecoder.Decode("", 58890)
            End If
            If lastPoint >= 0 Then
                For i As Integer = 0 To lastPoint
                    row = i + headerRows
                    table(0, row) = CStr(Math.Round(point.ZCoord(i), 3))
                    table(1, row) = CStr(Math.Round(point.XCoord(i), 3))
                    ' Each result column uses its own precision from info: Alignment, Flags or
                    ' Style, with Style + 1 for the two force columns.
                    table(2, row) = CStr(Math.Round(point.PYpileRES(i).DX, info.Alignment))
                    table(3, row) = CStr(Math.Round(point.PYpileRES(i).MomentBottom, info.Flags))
                    table(4, row) = CStr(Math.Round(point.PYpileRES(i).ShearBottom, info.Style))
                    table(5, row) = CStr(Math.Round(point.PYpileRES(i).THETA, 7))
                    table(6, row) = CStr(Math.Round(point.SVtot(i), info.Style))
                    ' Stiffness is multiplied by the square of info.Scale before rounding.
                    table(7, row) = CStr(Math.Round(point.PYpileRES(i).Stiffness * info.Scale ^ 2, info.Alignment))
                    table(8, row) = CStr(Math.Round(point.PYpileRES(i).SoilReactionX, info.Style))
                    ' Column 9 shows SoilForce divided by the point's i value, and column 10 shows
                    ' SoilForce itself.
                    table(9, row) = CStr(Math.Round(point.PYpileRES(i).SoilForce / point.i(i), info.Style + 1))
                    table(10, row) = CStr(Math.Round(point.PYpileRES(i).SoilForce, info.Style + 1))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Lists torque against depth, and adds two capacity columns when depth results exist.
        ''' Torque rows appear only when bt is True; otherwise the table holds just its two header
        ''' rows.
        ''' </summary>
        Public Sub GenerateTorqueInstallationTable(ByRef table(,) As String)
            Dim lastRow As Integer, lastTorque As Integer
            If Not bt Then
                lastTorque = -1
            Else
                lastTorque = TorqueDepths.GetUpperBound(0)
            End If
            ' lastTorque -1 gives lastRow 1, which is only the header rows. Four torque points
            ' (upper bound 3) give lastRow 5.
            lastRow = lastTorque + 2
            Dim row As Integer
            Dim showCapacity As Boolean = False
            If Depths IsNot Nothing Then
                ReDim table(3, lastRow)
                showCapacity = True
            Else
                ReDim table(1, lastRow)
            End If
            row = 0
            table(0, row) = TextDecoder.Decode("", 59649)
            table(1, row) = TextDecoder.Decode("", 62476)
            row = 1
            table(0, row) = TextDecoder.Decode("", 59131) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 57529)
            table(1, row) = TextDecoder.Decode("", 59131) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 57529)
            If showCapacity Then
                row = 0
                table(2, row) = TextDecoder.Decode("", 59492)
                table(3, row) = TextDecoder.Decode("", 59393)
                row = 1
                table(2, row) = TextDecoder.Decode("", 59131) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57529)
                table(3, row) = TextDecoder.Decode("", 59131) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57529)
            End If
            If lastTorque >= 0 Then
                For i As Integer = 0 To lastTorque
                    row = i + 2
                    table(0, row) = CStr(Math.Round(TorqueDepths(i), 3))
                    table(1, row) = CStr(Math.Round(TorqueValues(i), CountryLookup.Project3D.GeneralInfo.Flags))
                    If showCapacity Then
                        ' Capacities are read at the torque row's index rather than looked up by
                        ' depth, so DepthCapacity1 and DepthCapacity3 need at least as many
                        ' entries as TorqueDepths.
                        table(2, row) = CStr(Math.Round(DepthCapacity1(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        table(3, row) = CStr(Math.Round(DepthCapacity3(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Reads a p-y curve at a displacement and holds the last pressure for any displacement
        ''' past the final point. Example: a curve ending at displacement 0.05 with pressure 120
        ''' returns 120 for 0.08. Below that end the value comes from Find_VALatX, with result
        ''' starting at 0. GetUpperBound is called on Displacement directly, so it must not be
        ''' Nothing.
        ''' </summary>
        Public Function ReturnPatY(ByRef curve As PYCurve, ByRef displacement As Double) As Double
            Dim result As Double = 0
            Dim lastDisplacement As Double = curve.Displacement(curve.Displacement.GetUpperBound(0))
            If displacement <= lastDisplacement Then
                GeometryHelpers.Find_VALatX(curve.Displacement, curve.Pressure, displacement, result, 0)
            Else
                result = curve.Pressure(curve.Pressure.GetUpperBound(0))
            End If
            Return result
        End Function







        ''' <summary>
        ''' Picks one ratio and maps it to a colour through UnitConversions.interpolatedColor.
        ''' checkType 0 reads the StressCheck group, 1 the n, CriticalStructural and
        ''' StructuralCheckAll group, and 2 the CompressionCheck group. scope 0 takes this stage's
        ''' entry, 1 the stored critical value and 2 the all-stage value. Any other checkType or
        ''' scope leaves ratio at 0.
        ''' </summary>
        Public Function SupportStressColor(ByRef stage As Integer, ByRef checkType As Integer, ByRef scope As Integer) As Color
            Dim result As Color
            Dim ratio As Double = 0
            Try
                Select Case checkType
                    Case 0
                        Select Case scope
                            Case 0
                                ratio = StressCheck(stage)
                            Case 1
                                ratio = StressCheckMax
                            Case 2
                                ratio = StressCheckAll
                        End Select
                    Case 1
                        Select Case scope
                            Case 0
                                ratio = n(stage)
                            Case 1
                                ratio = CriticalStructural
                            Case 2
                                ratio = StructuralCheckAll
                        End Select
                    Case 2
                        Select Case scope
                            Case 0
                                ratio = CompressionCheck(stage)
                            Case 1
                                ratio = CriticalCompression
                            Case 2
                                ratio = CompressionCheckAll
                        End Select
                End Select
                result = UnitConversions.interpolatedColor(ratio)
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Sets all five parallel depth arrays to Nothing together. GenerateDepthCapacityTable then
        ''' returns no table, because it checks Depths.
        ''' </summary>
        Public Sub EraseDepthResults()
            DepthCapacity1 = Nothing
            DepthCapacity3 = Nothing
            DepthCapacity2 = Nothing
            DepthCapacity4 = Nothing
            Depths = Nothing
        End Sub

        ''' <summary>
        ''' Resizes the five depth arrays together while keeping existing entries. lastIndex is the
        ''' new upper bound, so 9 gives ten rows. ReDim Preserve on an array that is Nothing simply
        ''' creates a zero-filled one.
        ''' </summary>
        Public Sub RedimPreserveDepthResults(ByRef lastIndex As Integer)
            ReDim Preserve DepthCapacity1(lastIndex)
            ReDim Preserve DepthCapacity3(lastIndex)
            ReDim Preserve DepthCapacity2(lastIndex)
            ReDim Preserve DepthCapacity4(lastIndex)
            ReDim Preserve Depths(lastIndex)
        End Sub

        ''' <summary>
        ''' Returns the largest value in the first stage's i array. The running maximum starts at 0,
        ''' so the result is never negative, and only StressPoints(0) is read.
        ''' </summary>
        Public Function GetNHpileDmax() As Double
            Dim maxValue As Double = 0
            For i As Integer = 0 To StressPoints(0).i.GetUpperBound(0)
                maxValue = Math.Max(maxValue, StressPoints(0).i(i))
            Next
            Return maxValue
        End Function

        ''' <summary>
        ''' Summarises each stage in one row: the stage name, three texts chosen from that stage's
        ''' multiplier flags, then shear at the first point, its displacement and the largest
        ''' moment, once for X and once for Y. section.Stages must cover every stage in IsActive,
        ''' and each stage needs PYpileRES with at least one point.
        ''' </summary>
        Public Sub GenerateLateralPY_ResultTable(ByRef table(,) As String, ByRef section As SummaryTableBuilder.DesignSection)
            Dim row As Integer
            Dim lastRow As Integer = IsActive.GetUpperBound(0) + 2
            ReDim table(9, lastRow)
            table(0, 0) = TextDecoder.Decode("", 57415)
            table(0, 1) = TextDecoder.Decode("", 60174)
            table(1, 0) = TextDecoder.Decode("", 61319)
            table(1, 1) = TextDecoder.Decode("", 58844)
            table(2, 0) = TextDecoder.Decode("", 60204)
            table(2, 1) = TextDecoder.Decode("", 59006)
            table(3, 0) = TextDecoder.Decode("", 58045)
            table(3, 1) = TextDecoder.Decode("", 58773)
            table(4, 0) = TextDecoder.Decode("", 61293)
            table(4, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57782)
            table(5, 0) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57783)
            table(5, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 57782)
            table(6, 0) = TextDecoder.Decode("", 59665)
            table(6, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 57782)
            table(7, 0) = TextDecoder.Decode("", 58974)
            table(7, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57782)
            table(8, 0) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 62568)
            table(8, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 57782)
            table(9, 0) = TextDecoder.Decode("", 62054)
            table(9, 1) = TextDecoder.Decode("", 57516) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 57782)
            Dim maxMoment As Double
            Dim text As String
            For stage As Integer = 0 To IsActive.GetUpperBound(0)
                row = stage + 2
                table(0, row) = section.Stages(stage).Name
                ' Each flag-driven cell starts with a default text and is overwritten only when
                ' the multiplier flag is set.
                text = TextDecoder.Decode("", 59504)
                If section.Stages(stage).GeneralInfo.Multipliers.HeadIsFixedForRotation Then
                    text = TextDecoder.Decode("", 61981)
                End If
                table(1, row) = text
                text = TextDecoder.Decode("", 59436)
                If section.Stages(stage).GeneralInfo.Multipliers.IsCyclicLoading Then
                    ' For cyclic loading the cell shows the number of cycles followed by a decoded
                    ' suffix.
                    text = CStr(section.Stages(stage).GeneralInfo.Multipliers.NoCycles) & TextDecoder.Decode("", 60500)
                End If
                table(2, row) = text
                text = TextDecoder.Decode("", 57853)
                If section.Stages(stage).GeneralInfo.Multipliers.NonLinearPile Then
                    text = TextDecoder.Decode("", 59820)
                End If
                table(3, row) = text
                table(4, row) = CStr(Math.Round(StressPoints(stage).PYpileRES(0).ShearBottom, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                table(5, row) = CStr(Math.Round(StressPoints(stage).PYpileRES(0).DX, CountryLookup.Project3D.GeneralInfo.Alignment))
                ' The X moment uses GetMaxAbsMomentXX and the Y moment below uses
                ' GetMaxAbsMomentYY, so neither column combines the two axes.
                maxMoment = GetMaxAbsMomentXX(stage)
                table(6, row) = CStr(Math.Round(maxMoment, CountryLookup.Project3D.GeneralInfo.Flags))
                table(7, row) = CStr(Math.Round(StressPoints(stage).PYpileRES(0).ShearYYBottom, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                table(8, row) = CStr(Math.Round(StressPoints(stage).PYpileRES(0).DY, CountryLookup.Project3D.GeneralInfo.Alignment))
                maxMoment = GetMaxAbsMomentYY(stage)
                table(9, row) = CStr(Math.Round(maxMoment, CountryLookup.Project3D.GeneralInfo.Flags))
            Next
        End Sub

        ''' <summary>
        ''' Writes one row per push-over point with its index, displacement, force and moment,
        ''' copying the values into local arrays before rounding. When LateralPoints is Nothing,
        ''' table is left as the caller passed it.
        ''' </summary>
        Public Sub GenerateLateralPY_PushOverTable(ByRef table(,) As String, ByRef results As LateralStageResult)
            Dim forces() As Double = Nothing, displacements() As Double = Nothing, moments() As Double = Nothing
            If results.LateralPoints IsNot Nothing Then
                Dim lastPoint As Integer = results.LateralPoints.GetUpperBound(0)
                Dim row As Integer
                ReDim forces(lastPoint)
                ReDim displacements(lastPoint)
                ReDim moments(lastPoint)
                For i As Integer = 0 To lastPoint
                    forces(i) = results.LateralPoints(i).ForceValue
                    displacements(i) = results.LateralPoints(i).Displacement
                    moments(i) = results.LateralPoints(i).MomentValue
                Next
                ' Four columns, and two header rows added to the point rows, so ten points give
                ' rows 0 to 11.
                ReDim table(3, lastPoint + 2)
                table(0, 0) = TextDecoder.Decode("", 58969)
                table(0, 1) = TextDecoder.Decode("", 61948)
                table(1, 0) = TextDecoder.Decode("", 62838)
                table(1, 1) = TextDecoder.Decode("", 63072) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 62269)
                table(2, 0) = TextDecoder.Decode("", 63264)
                table(2, 1) = TextDecoder.Decode("", 63072) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 62269)
                table(3, 0) = TextDecoder.Decode("", 58429)
                table(3, 1) = TextDecoder.Decode("", 63072) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 62269)
                For i As Integer = 0 To lastPoint
                    row = i + 2
                    table(0, row) = CStr(i)
                    table(1, row) = CStr(Math.Round(displacements(i), CountryLookup.Project3D.GeneralInfo.Alignment))
                    table(2, row) = CStr(Math.Round(forces(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    table(3, row) = CStr(Math.Round(moments(i), CountryLookup.Project3D.GeneralInfo.Flags))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes 19 columns per point, covering top and bottom moments and shears for both axes,
        ''' displacements, soil reactions, Deflection values passed through GeometryHelpers.DEG,
        ''' stiffness and THETA. The coordinates come from StressPoints(0), so ZCoord and XCoord
        ''' there must be at least as long as results.
        ''' </summary>
        Public Sub GenerateLateralResultTableForSingleLoad(ByRef table(,) As String, ByRef results() As PileResult)
            Dim lastPoint As Integer, row As Integer = 0
            If results IsNot Nothing Then
                lastPoint = results.GetUpperBound(0)
                ReDim table(18, lastPoint + 2)
                table(0, row) = TextDecoder.Decode("", 57376)
                table(1, row) = TextDecoder.Decode("", 59707)
                table(2, row) = TextDecoder.Decode("", 61928)
                table(3, row) = TextDecoder.Decode("", 60556)
                table(4, row) = TextDecoder.Decode("", 62814)
                table(5, row) = TextDecoder.Decode("", 59450)
                table(6, row) = TextDecoder.Decode("", 59187)
                table(7, row) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 61928)
                table(8, row) = TextDecoder.Decode("", 60330)
                table(9, row) = GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 60102)
                table(10, row) = TextDecoder.Decode("", 60412)
                table(11, row) = TextDecoder.Decode("", 58534)
                table(12, row) = TextDecoder.Decode("", 62676)
                table(13, row) = TextDecoder.Decode("", 60827)
                table(14, row) = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 58891)
                table(15, row) = TextDecoder.Decode("", 59575)
                table(16, row) = GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 57517)
                table(17, row) = TextDecoder.Decode("", 60016)
                table(18, row) = TextDecoder.Decode("", 61515)
                row = 1
                table(0, row) = TextDecoder.Decode("", 61873)
                table(1, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61735)
                table(2, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61735)
                table(3, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 61735)
                table(4, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 61735)
                table(5, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61735)
                table(6, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61735)
                table(7, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 61735)
                table(8, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 58722) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61735)
                table(9, row) = TextDecoder.Decode("", 57349)
                table(10, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 61735)
                table(11, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Packaging & TextDecoder.Decode("", 61735)
                table(12, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61735)
                table(13, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61735)
                table(14, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 61735)
                table(15, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 58722) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61735)
                table(16, row) = TextDecoder.Decode("", 57349)
                table(17, row) = TextDecoder.Decode("", 63085) & CountryLookup.GeneralInfo().Hardener & TextDecoder.Decode("", 60060) & CountryLookup.GeneralInfo().Primer & TextDecoder.Decode("", 61735)
                ' This header splices the literal 1 in place of a GeneralInfo setting before the
                ' Panel setting.
                table(18, row) = TextDecoder.Decode("", 63085) & 1 & TextDecoder.Decode("", 60060) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 61735)
                For i As Integer = 0 To lastPoint
                    ' row is advanced before writing, so the first point lands in row 2, right
                    ' after the two header rows.
                    row = row + 1
                    table(0, row) = CStr(i)
                    table(1, row) = CStr(Math.Round(StressPoints(0).ZCoord(i), 3))
                    table(2, row) = CStr(Math.Round(StressPoints(0).XCoord(i), 3))
                    table(3, row) = CStr(Math.Round(results(i).MTOP_XX, CountryLookup.Project3D.GeneralInfo.Flags))
                    table(4, row) = CStr(Math.Round(results(i).MomentBottom, CountryLookup.Project3D.GeneralInfo.Flags))
                    table(5, row) = CStr(Math.Round(results(i).ShearTop, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(6, row) = CStr(Math.Round(results(i).ShearBottom, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(7, row) = CStr(Math.Round(results(i).DX, CountryLookup.Project3D.GeneralInfo.Alignment))
                    table(8, row) = CStr(Math.Round(results(i).SoilReactionX, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(9, row) = CStr(Math.Round(GeometryHelpers.DEG(results(i).Deflection), 3))
                    table(10, row) = CStr(Math.Round(results(i).MomentYYTop, CountryLookup.Project3D.GeneralInfo.Flags))
                    table(11, row) = CStr(Math.Round(results(i).MomentYYBottom, CountryLookup.Project3D.GeneralInfo.Flags))
                    table(12, row) = CStr(Math.Round(results(i).ShearYYTop, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(13, row) = CStr(Math.Round(results(i).ShearYYBottom, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(14, row) = CStr(Math.Round(results(i).DY, CountryLookup.Project3D.GeneralInfo.Alignment))
                    table(15, row) = CStr(Math.Round(results(i).SoilReactionY, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(16, row) = CStr(Math.Round(GeometryHelpers.DEG(results(i).DeflectionY), 3))
                    table(17, row) = CStr(Math.Round(results(i).Stiffness, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1))
                    table(18, row) = CStr(Math.Round(results(i).THETA, 5))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds all three critical lateral points from stage results: X first, then Y, then the
        ''' combined resultant. Each call writes its own fields and the combined one reads only
        ''' StressPoints, so their order does not change the outcome.
        ''' </summary>
        Public Sub UpdateAlllateralReported(ByRef section As SummaryTableBuilder.DesignSection, ByRef useForce As Boolean)
            UpdateLateralCriticalDX(section, useForce)
            UpdateLateralCriticalDY(section, useForce)
            UpdateLateralCriticalDcomb()
        End Sub

        ''' <summary>
        ''' When AnalysisType is 1 and ReportAtDXlevel is set, reports each stage's force and moment
        ''' at the fixed displacement multipliers.DXreport by interpolating that stage's push-over
        ''' curve. Otherwise it takes values directly from the stage results through
        ''' UpdateLateralCriticalDX.
        ''' </summary>
        Public Sub UpdateLateralReportedDX(ByRef multipliers As PileAnalysisModule3.DepthMultiplierTable, ByRef section As SummaryTableBuilder.DesignSection, ByRef useForce As Boolean)
            Dim moments() As Double = Nothing, forces() As Double = Nothing, displacements() As Double = Nothing
            Dim lastStage As Integer
            Dim force As Double = 0
            If multipliers.AnalysisType = 1 And multipliers.ReportAtDXlevel Then
                ' Absolute values let a curve pushed in the negative direction still be read at a
                ' positive DXreport: points at -0.01 and -0.02 become 0.01 and 0.02.
                PassPushOverResultsToArrays(LateralResultsX(0), moments, forces, displacements, True)
                GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, CriticalX.ForceValue, 0)
                GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, CriticalX.MomentValue, 0)
                ' The reported displacement is the requested level itself, not a value taken from
                ' the results.
                CriticalX.Displacement = multipliers.DXreport
                LateralResultsX(0).ForceReport = CriticalX.ForceValue
                LateralResultsX(0).MomentReport = CriticalX.MomentValue
                LateralResultsX(0).DXreport = CriticalX.Displacement
                If IsActive.GetUpperBound(0) > 0 Then
                    lastStage = IsActive.GetUpperBound(0)
                    For stage As Integer = 1 To lastStage
                        ' The three arrays are reused for every stage. PassPushOverResultsToArrays
                        ' reallocates them each time, so a shorter curve leaves no stale entries
                        ' from a longer one.
                        PassPushOverResultsToArrays(LateralResultsX(stage), moments, forces, displacements, True)
                        GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, force, 0)
                        LateralResultsX(stage).ForceReport = force
                        GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, LateralResultsX(stage).ForceReport, 0)
                        GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, LateralResultsX(stage).MomentReport, 0)
                        If force < CriticalX.ForceValue Then
                            GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, CriticalX.MomentValue, 0)
                            CriticalX.ForceValue = force
                        End If
                    Next
                    Return
                End If
            Else
                UpdateLateralCriticalDX(section, useForce)
            End If
        End Sub

        ''' <summary>
        ''' Stage 0 seeds CriticalX from its first point's DX and shear and its largest XX moment,
        ''' and each later stage replaces all three values when it governs. With useForce, every
        ''' stage is judged by absolute shear. Otherwise each stage's own AnalysisType decides: 0
        ''' compares displacement, 1 compares shear, and any other value never replaces the current
        ''' point.
        ''' </summary>
        Public Sub UpdateLateralCriticalDX(ByRef section As SummaryTableBuilder.DesignSection, ByRef useForce As Boolean)
            CriticalX.Displacement = StressPoints(0).PYpileRES(0).DX
            CriticalX.ForceValue = Math.Abs(StressPoints(0).PYpileRES(0).ShearBottom)
            CriticalX.MomentValue = GetMaxAbsMomentXX(0)
            LateralResultsX(0).ForceReport = CriticalX.ForceValue
            LateralResultsX(0).MomentReport = CriticalX.MomentValue
            LateralResultsX(0).DXreport = CriticalX.Displacement
            If IsActive.GetUpperBound(0) > 0 Then
                For stage As Integer = 1 To IsActive.GetUpperBound(0)
                    If useForce Then
                        ' The comparisons use absolute values, and strict < keeps the earlier
                        ' stage on a tie. Example: a seed shear of 50 and a stage 1 shear of -65
                        ' give a critical force of 65.
                        If Math.Abs(CriticalX.ForceValue) < Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom) Then
                            CriticalX.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DX)
                            CriticalX.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom)
                            CriticalX.MomentValue = GetMaxAbsMomentXX(stage)
                        End If
                    Else
                        Select Case section.Stages(stage).GeneralInfo.Multipliers.AnalysisType
                            Case 0
                                If Math.Abs(CriticalX.Displacement) < Math.Abs(StressPoints(stage).PYpileRES(0).DX) Then
                                    CriticalX.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DX)
                                    CriticalX.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom)
                                    CriticalX.MomentValue = GetMaxAbsMomentXX(stage)
                                End If
                            Case 1
                                If Math.Abs(CriticalX.ForceValue) < Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom) Then
                                    CriticalX.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DX)
                                    CriticalX.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom)
                                    CriticalX.MomentValue = GetMaxAbsMomentXX(stage)
                                End If
                        End Select
                    End If
                    ' The report fields are written for every stage from 1 on, whether or not that
                    ' stage governs, and always as absolute values.
                    LateralResultsX(stage).ForceReport = Math.Abs(StressPoints(stage).PYpileRES(0).ShearBottom)
                    LateralResultsX(stage).MomentReport = GetMaxAbsMomentXX(stage)
                    LateralResultsX(stage).DXreport = Math.Abs(StressPoints(stage).PYpileRES(0).DX)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Mirror of UpdateLateralReportedDX for the Y curves. The reporting level is still read
        ''' from multipliers.DXreport and stored in each result's DXreport field.
        ''' </summary>
        Public Sub UpdateLateralReportedDY(ByRef multipliers As PileAnalysisModule3.DepthMultiplierTable, ByRef section As SummaryTableBuilder.DesignSection, ByRef useForce As Boolean)
            Dim moments() As Double = Nothing, forces() As Double = Nothing, displacements() As Double = Nothing
            Dim lastStage As Integer
            Dim force As Double = 0
            If multipliers.AnalysisType = 1 And multipliers.ReportAtDXlevel Then
                PassPushOverResultsToArrays(LateralResultsY(0), moments, forces, displacements, True)
                GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, CriticalY.ForceValue, 0)
                GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, CriticalY.MomentValue, 0)
                CriticalY.Displacement = multipliers.DXreport
                LateralResultsY(0).ForceReport = CriticalY.ForceValue
                LateralResultsY(0).MomentReport = CriticalY.MomentValue
                LateralResultsY(0).DXreport = CriticalY.Displacement
                If IsActive.GetUpperBound(0) > 0 Then
                    lastStage = IsActive.GetUpperBound(0)
                    For stage As Integer = 1 To lastStage
                        PassPushOverResultsToArrays(LateralResultsY(stage), moments, forces, displacements, True)
                        GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, force, 0)
                        LateralResultsY(stage).ForceReport = force
                        GeometryHelpers.Find_VALatX(displacements, forces, multipliers.DXreport, LateralResultsY(stage).ForceReport, 0)
                        GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, LateralResultsY(stage).MomentReport, 0)
                        If force < CriticalY.ForceValue Then
                            GeometryHelpers.Find_VALatX(displacements, moments, multipliers.DXreport, CriticalY.MomentValue, 0)
                            CriticalY.ForceValue = force
                        End If
                    Next
                    Return
                End If
            Else
                UpdateLateralCriticalDY(section, useForce)
            End If
        End Sub

        ''' <summary>
        ''' Mirror of UpdateLateralCriticalDX, using DY, ShearYYBottom and moments about the other
        ''' axis. Later stages take their moment from GetMaxAbsMomentYY, and the AnalysisType rules
        ''' and tie handling are the same.
        ''' </summary>
        Public Sub UpdateLateralCriticalDY(ByRef section As SummaryTableBuilder.DesignSection, ByRef useForce As Boolean)
            CriticalY.Displacement = StressPoints(0).PYpileRES(0).DY
            CriticalY.ForceValue = Math.Abs(StressPoints(0).PYpileRES(0).ShearYYBottom)
            CriticalY.MomentValue = GetMaxAbsMomentComb(0)
            LateralResultsY(0).ForceReport = CriticalY.ForceValue
            LateralResultsY(0).MomentReport = CriticalY.MomentValue
            LateralResultsY(0).DXreport = CriticalY.Displacement
            If IsActive.GetUpperBound(0) > 0 Then
                For stage As Integer = 1 To IsActive.GetUpperBound(0)
                    If useForce Then
                        If Math.Abs(CriticalY.ForceValue) < Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom) Then
                            CriticalY.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DY)
                            CriticalY.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom)
                            CriticalY.MomentValue = GetMaxAbsMomentYY(stage)
                        End If
                    Else
                        Select Case section.Stages(stage).GeneralInfo.Multipliers.AnalysisType
                            Case 0
                                If Math.Abs(CriticalY.Displacement) < Math.Abs(StressPoints(stage).PYpileRES(0).DY) Then
                                    CriticalY.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DY)
                                    CriticalY.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom)
                                    CriticalY.MomentValue = GetMaxAbsMomentYY(stage)
                                End If
                            Case 1
                                If Math.Abs(CriticalY.ForceValue) < Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom) Then
                                    CriticalY.Displacement = Math.Abs(StressPoints(stage).PYpileRES(0).DY)
                                    CriticalY.ForceValue = Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom)
                                    CriticalY.MomentValue = GetMaxAbsMomentYY(stage)
                                End If
                        End Select
                    End If
                    LateralResultsY(stage).ForceReport = Math.Abs(StressPoints(stage).PYpileRES(0).ShearYYBottom)
                    LateralResultsY(stage).MomentReport = GetMaxAbsMomentYY(stage)
                    LateralResultsY(stage).DXreport = Math.Abs(StressPoints(stage).PYpileRES(0).DY)
                Next
            End If
        End Sub

        ''' <summary>
        ''' In report-at-level mode the combined update is skipped and CriticalCombined keeps
        ''' whatever it held before. Otherwise it is recomputed from the stage results.
        ''' </summary>
        Public Sub UpdateLateralReportedCombined(ByRef multipliers As PileAnalysisModule3.DepthMultiplierTable)
            If Not (multipliers.AnalysisType = 1 And multipliers.ReportAtDXlevel) Then
                UpdateLateralCriticalDcomb()
            End If
        End Sub

        ''' <summary>
        ''' Each component is maximised on its own across stages, so displacement, force and moment
        ''' may come from different stages. Example: stage 0 with DX 3 and DY 4 gives displacement
        ''' 5, and a later stage with DX 0 and DY 6 raises it to 6, while the force can still come
        ''' from stage 0.
        ''' </summary>
        Public Sub UpdateLateralCriticalDcomb()
            CriticalCombined.Displacement = Math.Sqrt(StressPoints(0).PYpileRES(0).DX ^ 2 + StressPoints(0).PYpileRES(0).DY ^ 2)
            CriticalCombined.ForceValue = Math.Sqrt(StressPoints(0).PYpileRES(0).ShearYYBottom ^ 2 + StressPoints(0).PYpileRES(0).ShearBottom ^ 2)
            CriticalCombined.MomentValue = GetMaxAbsMomentComb(0)
            If IsActive.GetUpperBound(0) > 0 Then
                For stage As Integer = 1 To IsActive.GetUpperBound(0)
                    CriticalCombined.Displacement = Math.Max(CriticalCombined.Displacement, Math.Sqrt(StressPoints(stage).PYpileRES(0).DX ^ 2 + StressPoints(stage).PYpileRES(0).DY ^ 2))
                    CriticalCombined.ForceValue = Math.Max(CriticalCombined.ForceValue, Math.Sqrt(StressPoints(stage).PYpileRES(0).ShearYYBottom ^ 2 + StressPoints(stage).PYpileRES(0).ShearBottom ^ 2))
                    CriticalCombined.MomentValue = Math.Max(CriticalCombined.MomentValue, GetMaxAbsMomentComb(stage))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Replaces the three caller arrays with new ones sized to the curve and copies each
        ''' point's moment, displacement and force into them, taking absolute values when
        ''' useAbsolute is True. GetUpperBound is called on LateralPoints directly, so it must not
        ''' be Nothing.
        ''' </summary>
        Public Sub PassPushOverResultsToArrays(ByRef results As LateralStageResult, ByRef moments() As Double, ByRef forces() As Double, ByRef displacements() As Double, useAbsolute As Boolean)
            Dim lastPoint As Integer = results.LateralPoints.GetUpperBound(0)
            ReDim moments(lastPoint)
            ReDim forces(lastPoint)
            ReDim displacements(lastPoint)
            Dim i As Integer
            If useAbsolute Then
                For i = 0 To lastPoint
                    moments(i) = Math.Abs(results.LateralPoints(i).MomentValue)
                    displacements(i) = Math.Abs(results.LateralPoints(i).Displacement)
                    forces(i) = Math.Abs(results.LateralPoints(i).ForceValue)
                Next
                Return
            End If
            For i = 0 To lastPoint
                moments(i) = results.LateralPoints(i).MomentValue
                displacements(i) = results.LateralPoints(i).Displacement
                forces(i) = results.LateralPoints(i).ForceValue
            Next
        End Sub

        ''' <summary>
        ''' Builds a per-stage table for the renderer at index only when some stage has PallGEO
        ''' above 0; otherwise table stays Nothing. lastStage sets the row count and must not exceed
        ''' the upper bound of StageResults. Stages with PultGEO at or below 0 get a decoded
        ''' placeholder in every value column.
        ''' </summary>
        Public Sub GenerateSummaryPYresponse(ByRef table(,) As String, ByRef renderers As List(Of CylinderDrawings.PileRenderer), ByRef index As Integer, ByRef lastStage As Integer)
            table = Nothing
            Dim lastRow As Integer = lastStage
            Dim hasResults As Boolean = False
            Dim row As Integer
            If renderers(index).Results.StageResults IsNot Nothing Then
                For i As Integer = 0 To renderers(index).Results.StageResults.GetUpperBound(0)
                    If renderers(index).Results.StageResults(i).PallGEO > 0 Then
                        hasResults = True
                        Exit For
                    End If
                Next
            End If
            If hasResults Then
                ReDim table(4, lastRow + 2)
                table(0, 0) = TextDecoder.Decode("", 58662)
                table(0, 1) = TextDecoder.Decode("", 62116)
                table(1, 0) = TextDecoder.Decode("", 62324)
                table(1, 1) = TextDecoder.Decode("", 63568) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61798)
                table(2, 0) = TextDecoder.Decode("", 57742)
                table(2, 1) = TextDecoder.Decode("", 63568) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 61798)
                table(3, 0) = TextDecoder.Decode("", 60702)
                table(3, 1) = TextDecoder.Decode("", 63568) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 61798)
                table(4, 0) = TextDecoder.Decode("", 62185)
                table(4, 1) = TextDecoder.Decode("", 63568) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 61798)
                For stage As Integer = 0 To lastRow
                    row = stage + 2
                    table(0, row) = TextDecoder.Decode("", 57545) & CStr(stage)
                    If renderers(index).Results.StageResults(stage).PultGEO > 0 Then
                        table(1, row) = CStr(Math.Round(renderers(index).Results.StageResults(stage).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        table(2, row) = CStr(Math.Round(renderers(index).Results.StageResults(stage).OelValue, CountryLookup.Project3D.GeneralInfo.Alignment))
                        table(3, row) = CStr(Math.Round(renderers(index).Results.StageResults(stage).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        table(4, row) = CStr(Math.Round(renderers(index).Results.StageResults(stage).ForceArray, CountryLookup.Project3D.GeneralInfo.Alignment))
                    Else
                        ' table.GetUpperBound(0) is the last column, 4 here, so columns 1 to 4 get
                        ' the placeholder.
                        For col As Integer = 1 To table.GetUpperBound(0)
                            table(col, row) = TextDecoder.Decode("", 57885)
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Lists a p-y curve point by point. The table is allocated even when Pressure is Nothing:
        ''' lastPoint is then -1 and the table holds only its two header rows. Displacement is read
        ''' at the same index as Pressure, so it must be at least as long.
        ''' </summary>
        Public Sub GenerateSummaryPYdata(ByRef table(,) As String, ByRef curve As PYCurve)
            Dim lastPoint As Integer
            If curve.Pressure Is Nothing Then
                lastPoint = -1
            Else
                lastPoint = curve.Pressure.GetUpperBound(0)
            End If
            ReDim table(2, lastPoint + 2)
            table(0, 0) = TextDecoder.Decode("", 63166)
            table(0, 1) = TextDecoder.Decode("", 60775)
            table(1, 0) = TextDecoder.Decode("", 59277)
            table(1, 1) = TextDecoder.Decode("", 62118) & CountryLookup.GeneralInfo().Material & TextDecoder.Decode("", 57604)
            table(2, 0) = TextDecoder.Decode("", 58872)
            table(2, 1) = TextDecoder.Decode("", 62118) & CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 57604)
            If lastPoint >= 0 Then
                Dim row As Integer
                For i As Integer = 0 To lastPoint
                    row = i + 2
                    table(0, row) = CStr(i)
                    table(1, row) = CStr(Math.Round(curve.Pressure(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    table(2, row) = CStr(Math.Round(curve.Displacement(i), CountryLookup.Project3D.GeneralInfo.Alignment))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds one row per stage and a group of columns per active criterion: four columns for
        ''' an ultimate criterion and one for any other, while inactive criteria get none. Example:
        ''' an active ultimate, an inactive and an active non-ultimate criterion give col 5, so
        ''' columns 0 to 5, with column 0 holding stage names.
        ''' </summary>
        Public Sub GenerateSummaryTablePYcriteria(ByRef table(,) As String, ByRef criteria() As FailureCriteria.CriterionSettings, ByRef section As SummaryTableBuilder.DesignSection)
            table = Nothing
            If criteria IsNot Nothing Then
                Dim i As Integer
                Dim lastCriterion As Integer = criteria.GetUpperBound(0)
                Dim lastStage As Integer
                Dim col As Integer = 0
                Dim row As Integer
                For i = 0 To lastCriterion
                    If criteria(i).IsActive Then
                        If criteria(i).IsUltimateCriterion Then
                            col = col + 4
                        Else
                            col = col + 1
                        End If
                    End If
                Next
                lastStage = StageResults.GetUpperBound(0)
                ' table was set to Nothing above, so ReDim Preserve here just creates a new array
                ' of this size.
                ReDim Preserve table(col, lastStage + 2)
                table(0, 0) = TextDecoder.Decode("", 61238)
                table(0, 1) = TextDecoder.Decode("", 57662)
                col = 0
                For i = 0 To lastCriterion
                    If criteria(i).IsActive Then
                        If criteria(i).IsUltimateCriterion Then
                            col = col + 1
                            table(col, 0) = criteria(i).Name
                            table(col, 1) = TextDecoder.Decode("", 60565) & section.ProjectInfo.Material & TextDecoder.Decode("", 59809)
                            col = col + 1
                            table(col, 0) = criteria(i).Name
                            table(col, 1) = TextDecoder.Decode("", 63210) & section.ProjectInfo.Finish & TextDecoder.Decode("", 59809)
                            col = col + 1
                            table(col, 0) = criteria(i).Name
                            table(col, 1) = TextDecoder.Decode("", 57782) & section.ProjectInfo.Material & TextDecoder.Decode("", 59809)
                            col = col + 1
                            table(col, 0) = criteria(i).Name
                            table(col, 1) = TextDecoder.Decode("", 57928) & section.ProjectInfo.Finish & TextDecoder.Decode("", 59809)
                        Else
                            col = col + 1
                            table(col, 0) = criteria(i).Name
                            table(col, 1) = TextDecoder.Decode("", 59338)
                        End If
                    End If
                Next
                ' The column counter is rebuilt in the same order as the headers, so each value
                ' lands under its criterion's name. The StageResults arrays are indexed by
                ' criterion position i, inactive criteria included.
                For stage As Integer = 0 To lastStage
                    row = stage + 2
                    table(0, row) = section.Stages(stage).Name
                    col = 0
                    For i = 0 To lastCriterion
                        If criteria(i).IsActive Then
                            If criteria(i).IsUltimateCriterion Then
                                col = col + 1
                                table(col, row) = CStr(Math.Round(StageResults(stage).Pult(i), section.ProjectInfo.Style))
                                col = col + 1
                                table(col, row) = CStr(Math.Round(StageResults(stage).ShearArray(i), section.ProjectInfo.Alignment))
                                col = col + 1
                                table(col, row) = CStr(Math.Round(StageResults(stage).Pall(i), section.ProjectInfo.Style))
                                col = col + 1
                                table(col, row) = CStr(Math.Round(StageResults(stage).ResultArray(i), section.ProjectInfo.Alignment))
                            Else
                                col = col + 1
                                ' Non-ultimate criteria show a decoded placeholder rather than a
                                ' value.
                                table(col, row) = TextDecoder.Decode("", 58128)
                            End If
                        End If
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills the combined fields of every point in every stage as the vector magnitude of the X
        ''' and Y parts, so DX 0.3 and DY 0.4 give ResultantS 0.5. It should run after both axes are
        ''' analysed and before any Comb field or ResultantS is read. Stages with no PYpileRES are
        ''' skipped.
        ''' </summary>
        Public Sub SetCombinedStressPointResults()
            If StressPoints IsNot Nothing Then
                For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                    If StressPoints(stage).PYpileRES IsNot Nothing Then
                        For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                            ' Writing through StressPoints(stage).PYpileRES(i) changes the stored
                            ' structure in place. Copying the element into a local variable first
                            ' would change only the copy.
                            StressPoints(stage).PYpileRES(i).ResultantS = Math.Sqrt(StressPoints(stage).PYpileRES(i).DX ^ 2 + StressPoints(stage).PYpileRES(i).DY ^ 2)
                            StressPoints(stage).PYpileRES(i).MomentCombBottom = Math.Sqrt(StressPoints(stage).PYpileRES(i).MomentBottom ^ 2 + StressPoints(stage).PYpileRES(i).MomentYYBottom ^ 2)
                            StressPoints(stage).PYpileRES(i).MomentCombTop = Math.Sqrt(StressPoints(stage).PYpileRES(i).MTOP_XX ^ 2 + StressPoints(stage).PYpileRES(i).MomentYYTop ^ 2)
                            StressPoints(stage).PYpileRES(i).ShearCombTop = Math.Sqrt(StressPoints(stage).PYpileRES(i).ShearTop ^ 2 + StressPoints(stage).PYpileRES(i).ShearYYTop ^ 2)
                            StressPoints(stage).PYpileRES(i).ShearCombBottom = Math.Sqrt(StressPoints(stage).PYpileRES(i).ShearBottom ^ 2 + StressPoints(stage).PYpileRES(i).ShearYYBottom ^ 2)
                            StressPoints(stage).PYpileRES(i).SoilReactionComb = Math.Sqrt(StressPoints(stage).PYpileRES(i).SoilReactionX ^ 2 + StressPoints(stage).PYpileRES(i).SoilReactionY ^ 2)
                        Next
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the index just before the first point whose SVeff is positive, with 0 as the
        ''' floor. Example: SVeff {0, 0, 12, 20} gives 1. All zeros gives 0, and so does a positive
        ''' first value.
        ''' </summary>
        Public Function FindPointIndexAtGround(ByRef stage As Integer) As Integer
            For i As Integer = 0 To StressPoints(stage).SVeff.GetUpperBound(0)
                If StressPoints(stage).SVeff(i) > 0 Then
                    Return Math.Max(i - 1, 0)
                End If
            Next
            Return 0
        End Function

        Public Function FindPointIndexFromTop(ByRef stage As Integer, ByRef distance As Double) As Integer
            Dim result As Integer
            If StressPoints Is Nothing Then
                result = -1
            ElseIf StressPoints(stage).ZCoord Is Nothing Then
                result = -1
            Else
                Dim lastPoint As Integer = StressPoints(stage).ZCoord.GetUpperBound(0)
                If lastPoint < 0 Then
                    result = -1
                Else
                    Dim distances(lastPoint) As Double
                    For i As Integer = 0 To lastPoint
                        ' XCoord and YCoord are indexed alongside ZCoord, so both must be at least
                        ' as long as ZCoord.
                        distances(i) = Math.Sqrt((StressPoints(stage).XCoord(0) - StressPoints(stage).XCoord(i)) ^ 2 + (StressPoints(stage).YCoord(0) - StressPoints(stage).YCoord(i)) ^ 2 + (StressPoints(stage).ZCoord(0) - StressPoints(stage).ZCoord(i)) ^ 2)
                        ' >= makes a point lying exactly at the requested distance count as the
                        ' match.
                        If distances(i) >= distance Then
                            Return i
                        End If
                    Next
                    result = -1
                End If
            End If
            Return result
        End Function




    End Class
    ''' <summary>
    ''' Per-stage profile along the pile. The arrays are parallel and indexed by point, and the
    ''' length of SoilLayers sets the row count in the table builders, so every array they read
    ''' needs at least that many entries. PYpileRES carries the lateral results for the same points.
    ''' </summary>
    Public Structure StressPoint
        Public ZCoord() As Double
        Public XCoord() As Double
        Public YCoord() As Double
        Public SVeff() As Double
        Public a() As Double
        Public OverburdenIntensity() As Double
        Public SVtot() As Double
        Public PorePressure() As Double
        Public FrictionResistance() As Double
        Public q() As Double
        Public c() As Double
        Public d() As Double
        Public PointValue4() As Double
        Public F_Down() As Double
        Public PointValue6() As Double
        Public h() As Double
        Public i() As Double
        Public j() As Double
        Public k() As Double
        Public l() As Double
        Public m() As Double
        Public n() As Double
        Public SoilLayers() As EarthPressure.SoilLayer2
        Public OverConsolidationRatio() As Double
        Public PYpileRES() As PileResult
        Public PYpileResultLists As List(Of PileResult())
        Public PYResponsesP() As PYCurve
        Public PYResponsesR() As PYCurve
        Public PYResponsesS As List(Of PYCurve)
        Public LateralValue1() As Double
        Public LateralValue2() As Double
        Public LateralValue3() As Double
        Public SptN60() As Double
        Public w() As Double
        Public PointValue14() As Double
        Public PointValue15() As Double
        Public MyXML() As FormulaFormatting.FractionBuilder
        Public z() As Double
        Public aa() As Double
        Public ab() As Integer
        Public ThicknessOfEquivalentLayer() As Double
        Public UpperLayerIndex() As Integer
        Public PileEccentricityRatio() As Double
        Public IsPinned() As Boolean
        Public PYpileRES3D() As PileResult
        Public Amplifier As Double
        Public AmplifierY As Double
        Public Precision As Double
        Public PrecisionY As Double
        Public Dxmax As Double
        Public Dymax As Double
        Public Tolerance As Double
        Public ToleranceY As Double
        Public X3D() As Double
        Public Y3D() As Double
        Public Z3D() As Double
        Public LateralResult4() As Double
        Public ap() As Double
        Public aq() As Double
        Public ar() As Double
        Public [as]() As Double
        Public PYResponsesAt() As PYCurve
    End Structure
    ''' <summary>
    ''' Lateral result at one point, with each quantity stored at the top and bottom ends for both
    ''' axes. The Comb fields and ResultantS are the magnitudes that SetCombinedStressPointResults
    ''' derives from those axis pairs.
    ''' </summary>
    Public Structure PileResult
        Dim MTOP_XX As Double
        Dim MomentBottom As Double
        Dim ShearTop As Double
        Dim ShearBottom As Double
        Dim MomentYYTop As Double
        Dim MomentYYBottom As Double
        Dim ShearYYTop As Double
        Dim ShearYYBottom As Double
        Dim Result1 As Double
        Dim Result2 As Double
        Dim Result3 As Double
        Dim Result4 As Double
        Dim Result5 As Double
        Dim Result6 As Double
        Dim Result7 As Double
        Dim Result8 As Double
        Dim MomentCombTop As Double
        Dim MomentCombBottom As Double
        Dim ShearCombTop As Double
        Dim ShearCombBottom As Double
        Dim DX As Double
        Dim DY As Double
        Dim DZ As Double
        Dim ResultantS As Double
        Dim ProfileT() As Double
        Dim ProfileU() As Double
        Dim ProfileV() As Double
        Dim Deflection As Double
        Dim DeflectionY As Double
        Dim Result9 As Double
        Dim SoilReactionX As Double
        Dim SoilReactionY As Double
        Dim Result10 As Double
        Dim Result11 As Double
        Dim SoilReactionComb As Double
        Dim SoilForce As Double
        Dim af As Double
        Dim SECTION_TYPE As Integer
        Dim Paxial As Double
        Dim AxialLoad As Double
        Dim McapXX As Double
        Dim McapYY As Double
        Dim VcapTOP As Double
        Dim VcapBOT As Double
        Dim Result13 As Double
        Dim Result14 As Double
        Dim Vcap As Double
        Dim MinorAxisShearCap As Double
        Dim Pcap As Double
        Dim StressCheck As Double
        Dim StressCheckP As Double
        Dim StressCheckM As Double
        Dim StressCheckV As Double
        Dim Stiffness As Double
        Dim THETA As Double
        Dim Result16 As Double
        Dim Result17 As Double

    End Structure
    ''' <summary>
    ''' Pressure and Displacement are parallel arrays. ReturnPatY treats the last Displacement entry
    ''' as the end of the curve and holds the last Pressure beyond it.
    ''' </summary>
    Public Structure PYCurve
        Dim Pressure() As Double
        Dim Displacement() As Double
        Dim POS As Double
        Dim Name As String
    End Structure
    ''' <summary>
    ''' The per-criterion arrays are sized by Redim_ResultsNstages to the settlement criteria count
    ''' and indexed by criterion position. The scalar fields feed GenerateSummaryPYresponse.
    ''' </summary>
    Public Structure PileStageResult
        Dim PYResponses() As PYCurve
        Dim IsActiveFlags() As Boolean
        Dim Pult() As Double
        Dim ShearArray() As Double
        Dim Pall() As Double
        Dim ResultArray() As Double
        Dim PallGEO As Double
        Dim ForceArray As Double
        Dim PultGEO As Double
        Dim OelValue As Double           'Pile head deflection
    End Structure
    ''' <summary>
    ''' Redim_LateralStageResults sizes LateralPoints. The UpdateLateral methods write the three
    ''' report fields, and for LateralResultsY the DXreport field holds the Y displacement.
    ''' </summary>
    Public Structure LateralStageResult
        Dim LateralPoints() As LateralPoint
        Dim IsValid As Boolean
        Dim DXreport As Double
        Dim MomentReport As Double
        Dim ForceReport As Double
    End Structure
    ''' <summary>
    ''' One push-over point. The plots and tables read its three values together, so one index gives
    ''' a matching displacement, moment and force.
    ''' </summary>
    Public Structure LateralPoint
        Dim Displacement As Double
        Dim MomentValue As Double
        Dim ForceValue As Double
    End Structure
    Public Structure PushOverPoint
        Dim Diameter As Double
        Dim PushForce As Double
        Dim PushDisplacement As Double
    End Structure
End Module
