Partial Module UnitConversions
    ' Design-code protection (SoilSpringSetup.SetDesignCodeAdvancedParameters, AmplifyResults,
    ' AmplifyPileResults). Nothing in this program sets the pad, the advanced flag or the advanced
    ' parameters, and no design code node is loaded: they keep the answer of a program without a
    ' licence, and SetDesignCodeAdvancedParameters picks the method from them.
    Public IsPadEnabled As Boolean
    Public IsAdvancedFlagActive As Boolean
    Public IsAdvancedParametersSet As Boolean
    Public UseAlternativeMethod As Boolean
    Public UseSecondaryMethod As Boolean
    Public UseTertiaryMethod As Boolean
    Public DesignCodeNode As GeometryHelpers.NodeWithLayers
    Public DesignCodeNodeSource As GeometryHelpers.NodeWithLayers
    ''' <summary>
    ''' Start values of the fields below come from BinaryResources: each Boolean is whatever GetInt
    ''' returns for the argument shown, compared with zero. The argument is therefore not itself the
    ''' start value, and two fields with the same argument start alike.
    ''' </summary>
    Public AnalysisCheckEnabled As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowWarnings As Boolean = BinaryResources.GetInt(0) <> 0
    Public EnableLogging As Boolean = BinaryResources.GetInt(0) <> 0
    Public UseMetric As Boolean = BinaryResources.GetInt(1) <> 0
    Public AnalysisWarningCount As Integer = BinaryResources.GetInt(1)
    ''' <summary>
    ''' Left unassigned, so it holds DateTime.MinValue until some code sets it.
    ''' </summary>
    Public LastCheckDate As DateTime
    Public DataFileFound As Boolean = BinaryResources.GetInt(1) <> 0
    Public ApplyScaleFactor As Boolean = BinaryResources.GetInt(1) <> 0
    Public UseEquivalentBoring As Boolean = BinaryResources.GetInt(1) <> 0
    Public UseNailMode As Boolean = BinaryResources.GetInt(1) <> 0
    Public AppTitle As String = TextDecoder.Decode("", 61940)
    Public ScaleFactor As Double = BinaryResources.GetDouble(306)
    Public IsDirty As Boolean
    Public IsCalculated2 As Boolean = BinaryResources.GetInt(1) <> 0
    Public HasCustomStrength As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsLoaded As Boolean = BinaryResources.GetInt(1) <> 0
    Public AllowEdit As Boolean = BinaryResources.GetInt(1) <> 0


    Public CurrentLabel As String = ""
    ''' <summary>
    ''' Created once, when the module is first touched. As a module field it is one shared instance,
    ''' so every caller that draws through UnitConversions.Plotter works on the same plotter state.
    ''' </summary>
    Public Plotter As New HelixPile.FEM_Plotter
    Public MyVersion As Double = BinaryResources.GetDouble(3407)
    Public IsEnabled As Boolean = BinaryResources.GetInt(1) <> 0
    Public ColumnCount As Integer = BinaryResources.GetInt(448)
    Public ShowMembers As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsCalculationRunning As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowAxes As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowDisplacements As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowPressures As Boolean = BinaryResources.GetInt(1) <> 0
    Public UseSiUnits As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsAutoSave As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsSnapEnabled As Boolean = BinaryResources.GetInt(0) <> 0
    Public AutoSave As Boolean = BinaryResources.GetInt(1) <> 0
    Public ConfirmDelete As Boolean = BinaryResources.GetInt(1) <> 0
    Public RoundResults As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowRigid As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowSoil As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowTooltips As Boolean = BinaryResources.GetInt(1) <> 0
    Public CheckOnOpen As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsSummaryVisible As Boolean = BinaryResources.GetInt(1) <> 0
    Public SaveBackups As Boolean = BinaryResources.GetInt(1) <> 0
    Public PrintPrecision As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowCoordinates As Boolean = BinaryResources.GetInt(0) <> 0
    Public ReportTemplate As String = TextDecoder.Decode("", 57987)
    Public IncludeLoadCases As Boolean = BinaryResources.GetInt(0) <> 0
    Public IncludeMaterials As Boolean = BinaryResources.GetInt(0) <> 0
    Public IncludeSections As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowAsBox As Boolean = BinaryResources.GetInt(1) <> 0

    Public ProjectFolder As String

    ''' <summary>
    ''' Nothing until assigned elsewhere, so reading an element before then raises
    ''' NullReferenceException. The flag arrays below differ: they are sized at declaration.
    ''' </summary>
    Public MaterialTable() As UnitConversion

    Public ShowHints As Boolean = BinaryResources.GetInt(1) <> 0
    Public ResultsStore As New SectionCollection
    Public StringSetting1 As String
    Public StringSetting2 As String

    Public EquivalentBorings As Boolean = BinaryResources.GetInt(1) <> 0

    Public HasChanges As Boolean = BinaryResources.GetInt(1) <> 0

    Public HasWater As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsCancelled As Boolean = BinaryResources.GetInt(1) <> 0


    Public ToleranceValue As Double = BinaryResources.GetDouble(17)
    ''' <summary>
    ''' Starts at -1, a value outside every zero-based index; CurrentStep and SelectedNode start the
    ''' same way.
    ''' </summary>
    Public ActiveSoilIndex As Integer = -1
    Public IsMetric As Boolean
    Public IsSolving As Boolean
    Public HasUnsavedChanges As Boolean
    Public IsReadOnly As Boolean
    Public ShowSectionLabels As Boolean = BinaryResources.GetInt(1) <> 0

    Public StageCount As Integer = BinaryResources.GetInt(1)
    Public ActiveModel As FormLocalizer.LanguageRegistry.LanguageInfo
    Public SelectedLoadCase As Integer
    ''' <summary>
    ''' A VB array declaration names the upper bound, so subtracting one gives exactly GetInt(304)
    ''' elements, each False at start. ColumnFlags and Springs are sized the same way.
    ''' </summary>
    Public MemberFlags(BinaryResources.GetInt(304) - 1) As Boolean
    Public ShowMeshNodes As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowMeshLines As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowSupportIcons As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowLoadArrows As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowSpringSymbols As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowHingeSymbols As Boolean = BinaryResources.GetInt(0) <> 0

    Public IsCalibrated As Boolean = BinaryResources.GetInt(0) <> 0

    Public HasSoil As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowWeldMarks As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowBoltMarks As Boolean = BinaryResources.GetInt(0) <> 0

    Public HasZoneData As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowEnvelope As Boolean = BinaryResources.GetInt(0) <> 0

    Public ClipToPlate As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowGridAxes As Boolean
    Public ShowCentroids As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowAnnotations As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowDimensionLines As Boolean = BinaryResources.GetInt(1) <> 0

    ''' <summary>
    ''' Holds GetInt(0) elements. If that call returns zero, the upper bound is -1 and the array is
    ''' empty but not Nothing, so loops over it run no times.
    ''' </summary>
    Public Springs(BinaryResources.GetInt(0) - 1) As NamedSeries
    Public IsDrawingReady As Boolean
    Public IsPrintPreview As Boolean
    Public DefaultOrigin As NodeTools.Node
    Public ReferenceOrigin As NodeTools.Node
    ''' <summary>
    ''' The object initializer runs after the constructor, so the X, Y and Z given here replace any
    ''' coordinates the constructor's Boolean argument may have produced.
    ''' </summary>
    Public FlowNetData As New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = BinaryResources.GetDouble(449), .Y = BinaryResources.GetDouble(9), .Z = BinaryResources.GetDouble(11)}
    Public AllowRotation As Boolean = BinaryResources.GetInt(1) <> 0

    Public ForceRecalc As Boolean = BinaryResources.GetInt(0) <> 0

    Public UseLiveUpdate As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowProgress As Boolean = BinaryResources.GetInt(1) <> 0

    Public ConfirmExit As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowSplashOnStart As Boolean = BinaryResources.GetInt(1) <> 0

    Public UseDarkTheme As Boolean = BinaryResources.GetInt(0) <> 0
    Public ActiveZoneCount As Integer = BinaryResources.GetInt(290)
    Public MaxNodes As Integer = BinaryResources.GetInt(38)
    Public ShowGridNumbers As Boolean = BinaryResources.GetInt(0) <> 0

    ''' <summary>
    ''' CutoffDepth and ForceUnitScale read the same resource entry, so they start equal. Changing
    ''' one later leaves the other as it was.
    ''' </summary>
    Public CutoffDepth As Double = BinaryResources.GetDouble(87)
    Public ForceUnitScale As Double = BinaryResources.GetDouble(87)
    Public PressureUnitScale As Double = BinaryResources.GetDouble(195)
    Public GroundLayers As GraphDrawing2.SeriesStyle()
    Public ShowTextBoxes As Boolean

    ''' <summary>
    ''' The three fonts share one family name, decoded from the same argument. TitleFont and
    ''' LabelFont differ only in size, and ValueFont also takes its style from an integer resource
    ''' cast to FontStyle. All three live as long as the module.
    ''' </summary>
    Public TitleFont As Font = New Font(TextDecoder.Decode("", 59854), BinaryResources.GetFloat(7))
    Public LabelFont As Font = New Font(TextDecoder.Decode("", 59854), BinaryResources.GetFloat(5))
    Public ValueFont As Font = New Font(TextDecoder.Decode("", 59854), BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle))
    Public ShowFootnotes As Boolean = BinaryResources.GetInt(0) <> 0
    Public IsCalibrated2 As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowHeader As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowFooter As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowPageNumbers As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowMargins As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowRulers As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowColumnHeaders As Boolean
    Public ShowRowHeaders As Boolean
    Public AutoFitColumns As Boolean = BinaryResources.GetInt(1) <> 0

    Public AutoFitRows As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowSummary As Boolean = BinaryResources.GetInt(0) <> 0
    Public ShowCharts As Boolean = BinaryResources.GetInt(0) <> 0
    Public ExportFolder As String = TextDecoder.Decode("", 63300)
    Public ShowLogWindow As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowPropertyGrid As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowOutputPane As Boolean = BinaryResources.GetInt(0) <> 0

    Public ShowSearchBar As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsCalculated As Boolean
    ''' <summary>
    ''' Eighteen independent pushed-state flags, numbered 1 to 18, all False at start; no shown code
    ''' ties one to another.
    ''' </summary>
    Public DrawButton1Pushed As Boolean
    Public DrawButton2Pushed As Boolean
    Public DrawButton3Pushed As Boolean
    Public DrawButton4Pushed As Boolean
    Public DrawButton5Pushed As Boolean
    Public DrawButton6Pushed As Boolean
    Public DrawButton7Pushed As Boolean
    Public DrawButton8Pushed As Boolean
    Public DrawButton9Pushed As Boolean

    Public DrawButton10Pushed As Boolean
    Public DrawButton11Pushed As Boolean
    Public DrawButton12Pushed As Boolean
    Public DrawButton13Pushed As Boolean
    Public DrawButton14Pushed As Boolean
    Public DrawButton15Pushed As Boolean
    Public DrawButton16Pushed As Boolean
    Public DrawButton17Pushed As Boolean
    Public DrawButton18Pushed As Boolean
    Public EnableChartRefresh As Boolean
    Public EnableChartUndo As Boolean
    Public EnableChartRedo As Boolean
    Public ShowAdvancedOptions As Boolean = BinaryResources.GetInt(1) <> 0

    Public ShowExpertOptions As Boolean

    Public NodalLoads As Double()
    Public NodalDisplacements As Double()
    Public IsSymmetric As Boolean

    Public ActiveTab As Integer


    Public AllowOverwrite As Boolean = BinaryResources.GetInt(0) <> 0

    Public CurrentStep As Integer = -1
    Public ProjectName As String
    Public ProjectPath As String
    Public ShowWizard As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowTips As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowNews As Boolean = BinaryResources.GetInt(1) <> 0


    Public FirstDigit As Integer
    Public FlagFe As Boolean
    Public FileNameA As String = TextDecoder.Decode("", 58240)
    Public FileNameB As String = TextDecoder.Decode("", 61811)
    Public FileNameC As String = TextDecoder.Decode("", 63456)
    Public FileNameD As String = TextDecoder.Decode("", 63517)
    Public ColumnFlags(BinaryResources.GetInt(15) - 1) As Boolean
    Public FlagFk As Boolean

    Public DefaultSpacing As Double = BinaryResources.GetDouble(476)
    Public UseTightLayout As Boolean
    Public LoadFactor As Double = BinaryResources.GetDouble(11)
    Public IsPreview As Boolean
    Public MinimumValue As Double
    Public MaximumValue As Double
    Public Sections As SlabDesign.DesignCode()
    Public AllowEmptyInput As Boolean = BinaryResources.GetInt(1) <> 0

    Public ActiveProjectIndex As Integer = BinaryResources.GetInt(21)
    Public TitleText As String
    Public AuthorName As String = TextDecoder.Decode("", 61008)
    Public CompanyName As String = TextDecoder.Decode("", 62362)
    Public ShowCopyright As Boolean = BinaryResources.GetInt(1) <> 0
    Public ShowRevision As Boolean = BinaryResources.GetInt(0) <> 0
    Public FileNameZ As String = TextDecoder.Decode("", 63064)
    ' The local folder of the project repository whose data base files the drawing project reads and lists (under
    ' the program's documents folder, as its other working folders)
    Public ReadOnly Property DEFAULT_DEEPEX2_CLOUDREPO As String
        Get
            ' Built again on every read, so it follows any change in the documents folder. The
            ' trailing backslash lets callers append a file name directly.
            Return FileUtilities.GetDeepEXDocumentsFolder() & "\Repository\"
        End Get
    End Property
    Public MaterialName As String
    Public StatusMessage As String = TextDecoder.Decode("", 62449)
    Public IsDesignMode As Boolean = BinaryResources.GetInt(1) <> 0

    Public ReadCanadianSteelMemberDatabase As Boolean = BinaryResources.GetInt(1) <> 0
    Public IsGeometryValid As Boolean = BinaryResources.GetInt(0) <> 0

    Public UseTrialMode As Boolean = BinaryResources.GetInt(1) <> 0

    Public AllowExport As Boolean = BinaryResources.GetInt(1) <> 0

    Public DemoSettings As String
    Public ActiveLayer As Integer
    Public SelectedNode As Integer = -1
    Public GroupFlag As Boolean

    Public LoadCaseCount As Integer = BinaryResources.GetInt(295)
    Public MemberCount As Integer = BinaryResources.GetInt(76)
    Public ColumnHeaderText As String = TextDecoder.Decode("", 60156)
    Public RowHeaderText As String = TextDecoder.Decode("", 61760)
    ' Folders the start-up routine assigns (SummaryTableBuilder.27) beside the library folders above.
    Public DefaultSoilThumbnailDirectory As String
    Public DefaultTemporaryFileFolder As String
    ' The folder OpenSees runs in (ModMain.OpenSeesDIR, which the folder set-up assigns with a
    ' closing backslash), without that backslash, as FRM_Main's OpenSees copy appends "\name.exe".
    Public ReadOnly Property OpensPathTemp As String
        Get
            ' TrimEnd strips every trailing backslash, not just one: both Work\OS\ and Work\OS\\
            ' give Work\OS. If OpenSeesDIR is Nothing, the call raises NullReferenceException.
            Return ModMain.OpenSeesDIR.TrimEnd("\"c)
        End Get
    End Property
    Public ErrorMessage As String = TextDecoder.Decode("", 58908)
    Public WarningMessage As String = TextDecoder.Decode("", 62449)
    Public InfoMessage As String = TextDecoder.Decode("", 61406)
    Public SuccessMessage As String = TextDecoder.Decode("", 62442)
    Public CancelMessage As String = TextDecoder.Decode("", 59912)
    ''' <summary>
    ''' Two 3D fonts built from different integer resources; nothing else here distinguishes them.
    ''' </summary>
    Public BoldFont3D As New HelixPile.font3D(BinaryResources.GetInt(1))
    Public ThinFont3D As New HelixPile.font3D(BinaryResources.GetInt(0))
    Public ShowOrientation As Boolean

    Public ZoomLevel As Integer
    Public IsZoomEnabled As Boolean = BinaryResources.GetInt(1) <> 0

    Public PageWidth As Integer
    Public PageHeight As Integer
    Public HeaderText As String
    Public FooterText As String = TextDecoder.Decode("", 58117)
    Public DefaultTitle As String = TextDecoder.Decode("", 60628)
    Public MessagePrefix As String = TextDecoder.Decode("", 61201)

    ''' <summary>
    ''' Checks a control late-bound through CallByName, with property names decoded at run time. A
    ''' missing member raises MissingMemberException out of the method, and failure is reported only
    ''' by throwing.
    ''' </summary>
    Public Sub ValidatePositiveNumber(control As Object)
        Dim number As Long
        Try
            If IsNumeric(control.ToString()) Then
                If number < BinaryResources.GetInt(1) Then
                    Throw New Exception(TextDecoder.Decode("", 62369))
                End If
                Return
            End If
        Catch ex As Exception
        End Try
        ' Reads a property of a property of the control and rejects the input when it equals
        ' GetInt(1). This runs before the numeric test, so that condition wins even for numeric
        ' text.
        If CallByName(CallByName(control, TextDecoder.Decode("", 60202), CallType.Get), TextDecoder.Decode("", 60256), CallType.Get) = BinaryResources.GetInt(1) Then
            Throw New Exception(TextDecoder.Decode("", 60548))
        End If
        ' The same property is read as text three times in this method. This numeric test gates
        ' the CLng below, which would otherwise raise InvalidCastException on text.
        Dim isNumber As Boolean = IsNumeric(CStr(CallByName(control, TextDecoder.Decode("", 60202), CallType.Get)))
        If Not isNumber Then
            Throw New Exception(TextDecoder.Decode("", 59754))
        End If
        If isNumber Then
            ' CLng rounds half to even, so "2.5" becomes 2 and "3.5" becomes 4 before the
            ' lower-bound test. Text beyond the Long range raises OverflowException, which leaves
            ' the method uncaught.
            number = CLng(CallByName(control, TextDecoder.Decode("", 60202), CallType.Get))
            If number < BinaryResources.GetInt(1) Then
                Throw New Exception(TextDecoder.Decode("", 62369))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Late-bound like ValidatePositiveNumber. When the nested property equals GetInt(1), the
    ''' control's property is overwritten with a decoded default text and the method returns at
    ''' once, so that text is never checked. Otherwise only IsNumeric is tested, with no range.
    ''' </summary>
    Public Sub ValidateNumber(control As Object)
        If CallByName(CallByName(control, TextDecoder.Decode("", 60371), CallType.Get), TextDecoder.Decode("", 61137), CallType.Get) = BinaryResources.GetInt(1) Then
            CallByName(control, TextDecoder.Decode("", 60371), CallType.Let, TextDecoder.Decode("", 60404))
            Return
        End If
        If Not IsNumeric(CStr(CallByName(control, TextDecoder.Decode("", 60371), CallType.Get))) Then
            Throw New Exception(TextDecoder.Decode("", 57900))
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule to a grid cell. Empty formatted text is replaced by a decoded fill-in
    ''' value without error; any other text must pass IsNumeric, which follows the current culture,
    ''' or the method throws.
    ''' </summary>
    Public Sub ValidateNumberDataGridViewCell(cell As DataGridViewCell)
        If cell.FormattedValue.ToString().Length = 0 Then
            cell.Value = TextDecoder.Decode("", 62431)
            Return
        End If
        If Not IsNumeric(CStr(cell.FormattedValue)) Then
            Throw New Exception(TextDecoder.Decode("", 61083))
        End If
    End Sub

    ''' <summary>
    ''' Adds an inclusive range to the plain check. With minValue 0 and maxValue 100, "100" passes,
    ''' while "100.5" throws with a message made of a decoded prefix, the bound, a decoded joiner
    ''' and fieldName. fieldName is only read, despite ByRef. The empty-input shortcut returns
    ''' before the range is tested.
    ''' </summary>
    Public Sub ValidateNumber(control As Object, minValue As Double, maxValue As Double, ByRef fieldName As String)
        If CallByName(CallByName(control, TextDecoder.Decode("", 59418), CallType.Get), TextDecoder.Decode("", 58041), CallType.Get) = BinaryResources.GetInt(1) Then
            CallByName(control, TextDecoder.Decode("", 59418), CallType.Let, TextDecoder.Decode("", 63729))
            Return
        End If
        Dim text As String = CStr(CallByName(control, TextDecoder.Decode("", 59418), CallType.Get))
        If Not IsNumeric(text) Then
            Throw New Exception(TextDecoder.Decode("", 57553))
        End If
        If CDbl(text) < minValue Then
            Throw New Exception(TextDecoder.Decode("", 59716) & CStr(minValue) & TextDecoder.Decode("", 58744) & fieldName)
        End If
        If CDbl(text) > maxValue Then
            Throw New Exception(TextDecoder.Decode("", 60522) & CStr(maxValue) & TextDecoder.Decode("", 58744) & fieldName)
        End If
    End Sub

    ''' <summary>
    ''' Reads the chart's X and Y arrays by late-bound names and asks GeometryHelpers.Find_VALatX
    ''' for the Y at xValue. Only a True answer touches the outputs: result gets the value rounded
    ''' to digits (half to even, so 0.125 with 2 digits gives 0.12), while target's property gets
    ''' the unrounded value. A failed cast, a digits value outside 0 to 15, or any other exception
    ''' is swallowed and leaves both unchanged.
    ''' </summary>
    Public Sub InterpolateValuesFromCorrelationControl(ByRef chart As Object, ByRef xValue As Double, ByRef result As Double, ByRef target As Object, digits As Integer)
        Dim xValues, yValues As Double()
        Dim yValue As Double
        Try
            xValues = CType(CallByName(chart, TextDecoder.Decode("", 61552), CallType.Get), Double())
            yValues = CType(CallByName(chart, TextDecoder.Decode("", 61745), CallType.Get), Double())
            If GeometryHelpers.Find_VALatX(xValues, yValues, xValue, yValue, BinaryResources.GetInt(1)) Then
                result = Math.Round(yValue, digits)
                CallByName(target, TextDecoder.Decode("", 58188), CallType.Let, yValue)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes value into the box only when it passes limit, using &gt;= when allowEqual and &gt;
    ''' otherwise. A failing value leaves the decoded starting text. Example: with limit 0 and
    ''' allowEqual False, 0 shows the starting text and 0.5 shows "0.5". The ByRef parameters are
    ''' only read.
    ''' </summary>
    Public Sub WriteTextBox(ByRef value As Double, ByRef textBox As Object, ByRef limit As Double, ByRef allowEqual As Boolean)
        Dim text As String = TextDecoder.Decode("", 63400)
        If allowEqual Then
            If value >= limit Then
                text = CStr(value)
            End If
        ElseIf value > limit Then
            text = CStr(value)
        End If
        CallByName(textBox, TextDecoder.Decode("", 60555), CallType.Let, text)
    End Sub

    ''' <summary>
    ''' Reads and normalises a box in one pass. A value passing limit (&gt;= when allowEqual, &gt;
    ''' otherwise) becomes result and is written back as text. A failing value is clamped to limit
    ''' when useLimit is set; otherwise the empty exception sends it to the Catch. Example: with
    ''' limit 1, allowEqual False and useLimit True, input 1 gives result 1.
    ''' </summary>
    Public Sub GetTextBox(ByRef textBox As Object, ByRef limit As Double, ByRef allowEqual As Boolean, ByRef result As Double, ByRef useLimit As Boolean)
        Dim value As Double
        Dim text As String = TextDecoder.Decode("", 59431)
        Try
            value = CDbl(CallByName(textBox, TextDecoder.Decode("", 62409), CallType.Get))
            If allowEqual Then
                If value >= limit Then
                    result = value
                    text = CStr(value)
                Else
                    If Not useLimit Then
                        Throw New Exception("")
                    End If
                    result = limit
                    text = CStr(result)
                End If
            ElseIf value > limit Then
                result = value
                text = CStr(value)
            Else
                If Not useLimit Then
                    Throw New Exception("")
                End If
                result = limit
                text = CStr(result)
            End If
        Catch ex As Exception
            ' Reached by non-numeric text (CDbl fails) or by a refused value. result becomes limit
            ' less a resource offset, and text keeps its decoded starting value, which the closing
            ' write puts into the box.
            result = limit - BinaryResources.GetDouble(9)
        End Try
        ' Runs after every outcome, outside the Try, so the box ends up showing the accepted
        ' value, the clamped limit or the starting text.
        CallByName(textBox, TextDecoder.Decode("", 62409), CallType.Let, text)
    End Sub

End Module
