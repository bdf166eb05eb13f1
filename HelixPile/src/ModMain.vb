' Shared application state and small helpers used across the program. Public fields hold
' process-wide feature flags, display toggles, tool states, material and code tables, folder paths
' and mesh limits, and any routine can read or change them. Validation subs check text boxes or
' grid cells and throw exceptions whose messages are meant for the user, so callers must catch
' them. GetTextBox and WriteTextBox move numbers between text boxes and parameters against a lower
' limit, using "Omitted" as the display text. SetDefaultGlobal derives graph defaults from project
' extents, and the CopyStage routines copy loads and analysis settings from one construction stage
' to another.
Imports Microsoft.VisualBasic.Strings
Imports System.Windows.Forms.AxHost
Imports OpenTK

Partial Module ModMain

    ' NonHelicalSections(i).SectionType of the concrete piles: 3 and 4 are the concrete sections whose axial capacity
    ' the settlement analysis re-derives; no file tells which of the two is drilled, the drilled pile takes the first
    Public Enum NonHelicalAnchorSectionType As Integer
        ConcreteDrilledPile = 3
        ConcreteDrivenPile = 4
    End Enum

    ''' <summary>
    ''' Each Public field below is one shared value for the whole process; the initializers give
    ''' only the state at module load.
    ''' </summary>
    Public EnablePiles As Boolean = False
    Public EnablePileGroups As Boolean = False
    Public EnablePileRafts As Boolean = False
    Public Enable2019 As Boolean = True
    Public EnableFEM As Boolean = True
    Public EnablePileCapDesign As Boolean = True
    Public VersionDemo As Boolean = False
    Public VersionRelease As Boolean = True
    Public VersionIsNetwork As Boolean = False
    Public VersionNonHelical As Boolean = False
    Public VersionEnableHelicals As Boolean = True
    Public EstablishedDX As Boolean = False  'make true for release
    Public RunsDX As Integer = 0    'set 999 for release
    Public MyProgName As String = "HelixPile"
    Public VerDes As Double = 24

    Public MyVersion As Double = 2.01

    Public TimeDX As DateTime

    ''' <summary>
    ''' Arrays declared without a size, such as this one, are Nothing until some routine assigns
    ''' them, so indexing them before then throws.
    ''' </summary>
    Public UnitConvert() As UnitConversion
    Public PierComponents As New PierComponentList
    Public ParentDirectory As String
    Public SnapOn As Boolean = False
    Public ShowAxes As Boolean = False
    Public ShowGrid As Boolean = False
    Public GridOn As Boolean = False
    Public Snap As Double = 0.5
    Public CopyStage As Integer = -1
    Public LangIsUpdating As Boolean = False
    Public LangNumber As Integer = 0
    ''' <summary>
    ''' Declares 53 flags, indices 0 to 52, all False until set.
    ''' </summary>
    Public DrawMyResults(52) As Boolean
    ''' <summary>Torque installation factor profiles of the project, saved with it as TorqueInstallationFactors.</summary>
    Public TorqueInstallationProfiles() As MOD_Helical.TorqueFactorProfile

    Public ShowBoringOnSide As Boolean = True
    Public Show_MinMax As Boolean = True
    Public Show_WaterElevations As Boolean = True
    Public Show_LinkedWarning As Boolean = True
    Public Show_SoilTestData As Boolean = False
    Public Show_Assumptions As Boolean = True
    Public Show_Dimensions As Boolean = True

    Public ShowDebugMsg As Boolean = False
    Public ShowResultLegend As Boolean = True
    Public Show_InfoOnSide As Boolean = True
    Public Show_InfoOnSideInPrint As Boolean = False
    Public Show_XY As Boolean = False
    Public Show_CapacityM As Boolean = True
    Public Show_CapacityV As Boolean = False
    Public Show_ToeFS As Boolean = False
    Public Show_WallRatiosAsDiagrams As Boolean = False
    Public ShowInfoOnSideInReports As Boolean = False
    Public ShowAssumptionsOnBottomReports As Boolean = True
    Public XoGen As Integer = 60
    Public ZoGen As Integer = 120
    Public OpenSeesDIR As String
    Public graphics3dDIR As String
    Public ShowTransparentModel As Boolean = True
    Public ShowTransparentLevel As Double = 50
    Public ShowTransparentMinWalls As Double = 50
    Public ShowTransparentMinSupports As Double = 30

    ''' <summary>
    ''' These Font objects are created once when the module initializes and are shared by every
    ''' caller, so callers should use them rather than dispose them.
    ''' </summary>
    Public MyFontSmall As Font = New Font("Calibri", 7)
    Public MyFontMedium As Font = New Font("Calibri", 8)
    Public MyFontLarge As Font = New Font("Calibri", 10, FontStyle.Bold)


    Public debugLateralAnalysis As Boolean = False

    Public DrawResultsSettings() As GraphDrawing2.SeriesStyle

    Public EnableSoilSpringParameters As Boolean = True
    Public Auto_SoilKP As Boolean = True
    Public Auto_SoilKP_Caquot As Boolean = False
    Public ZoomMoveButton As Boolean = False
    Public Show_Ratio_Combined As Boolean = False
    Public Show_Ratio_Moment As Boolean = False
    Public Show_Ratio_Shear As Boolean = False
    Public Show_AnalysisSummary As Boolean = True

    Public CalculationPhase As Integer = -1
    Public HelicalAnchors() As Helical_Anchor
    Public PushSelect As Boolean
    Public PushDraw As Boolean
    Public PushErase As Boolean
    Public PushSplit As Boolean
    Public PushAddWall As Boolean
    Public PushAddTieback As Boolean
    Public PushAddStrut As Boolean
    Public PushAddRaker As Boolean
    Public PushAddSlab As Boolean
    Public PushAddFixity As Boolean
    Public PushAddSpring As Boolean
    Public PushAddSurcharge As Boolean
    Public PushAddPointLoad As Boolean
    Public PushAddWallSurcharge As Boolean
    Public PushAddWallLineLoad As Boolean
    Public PushExcavate As Boolean
    Public PushBackfill As Boolean
    Public PushAutodesign As Boolean
    Public PushAddFooting As Boolean
    Public PushAddBuilding As Boolean
    Public PushAddPrescribed As Boolean
    Public ResetClicks As Boolean
    Public ClickedX() As Double
    Public ClickedY() As Double
    Public UseClickedXY As Boolean
    Public ClickXY As Integer
    Public UpdateTreeItem As Integer
    Public UpdateTreeAll As Boolean
    Public FileIsBeingOpened As Boolean = False

    Public OptionDrawPaperStyle As Boolean
    Public ShowAllFactors As Boolean
    Public Show_Envelopes As Boolean
    Public Show_GlobalEnvelopes As Boolean
    Public Show_ResultAllGEOvalues As Boolean ' pile drawings show every geotechnical capacity value, not only the governing one
    Public Show_CPT_SBTN As Boolean ' the section drawing shows the CPT soil behaviour type graph
    Public Show_Soil_CF As Boolean

    Public Codes() As MOD_Concrete.DesignCode
    Public Concrete() As MaterialRoutines.Material
    Public Steel() As MaterialRoutines.Material
    Public RebarSteel() As MaterialRoutines.Material
    Public Timber() As MaterialRoutines.Material
    Public UserMat() As MaterialRoutines.Material
    Public CurrentLanguage As FormLocalizer.LanguageRegistry.LanguageInfo
    Public nDesignSection As Integer
    Public OptionSetActualScale As Boolean
    Public OptionSetCustomResultScale As Boolean
    Public OptionUseCustomResultPositions As Boolean
    Public ActualUserScale As Double = 500
    Public CustomResultUserScale As Double = 2
    Public PositionLeftWallResultsX As Double
    Public PositionRightWallResultsX As Double

    Public UpdateTabViewsNow As Boolean = False
    Public UpdateGenTreeNow As Boolean = False

    Public AutoSave As Boolean = False
    Public AutoSaveTime As Integer = 10

    Public DefaultEngineer As String = "New Engineer"
    Public DefaultCompany As String = "New Company"
    Public ResetDefault As Boolean = False
    ''' <summary>
    ''' The name is relative and ends in a backslash, so a file name can be appended directly.
    ''' </summary>
    Public TemporaryFilesDirectory As String = "HelixPileTemporaryFiles\"
    Public BackUp_Directory As String
    Public FullTemporaryFilesDirectory As String
    Public XMLcalcDirectory As String
    Public SLabFEMresults As Integer
    Public SoilFEMresults As Integer = -1
    Public SlabDeformedMeshIsVisible As Boolean
    Public MaxMeshPile As Integer = 70
    Public minmeshPile As Integer = 30

    ''' <summary>
    ''' The sender is late-bound and must expose a Text property; failures reach the caller as
    ''' exceptions carrying a user message.
    ''' </summary>
    Public Sub ValidatePositiveNumber(sender As Object)
        Dim MyValue As Long
        ' Any exception raised in this block, including the one thrown inside it, is caught and
        ' execution falls through to the Text checks below.
        Try
            ' When the sender's own ToString is numeric, the sub returns here without reading
            ' Text; MyValue is still 0 at this point.
            If IsNumeric(sender.ToString) Then
                If MyValue >= 0 Then
                Else
                    Throw New System.Exception("Enter a positive value")
                End If
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' Empty text is reported as a missing required value before any numeric test.
        If sender.Text.Length = 0 Then
            Throw New System.Exception("This is a required field")
        End If

        If IsNumeric(sender.Text) Then
            ' Assigning the text to a Long rounds it, so "12.6" becomes 13 and passes the sign
            ' check.
            MyValue = sender.Text
            If MyValue >= 0 Then
            Else
                Throw New System.Exception("Enter a positive value")
            End If
        Else
            Throw New System.Exception("Enter a numeric value")
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, empty input is not an error: the box is filled with "0" and
    ''' accepted, and negative numbers pass.
    ''' </summary>
    Public Sub ValidateNumber(sender As Object)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
            Exit Sub
        End If
        If IsNumeric(sender.Text) Then
        Else
            Throw New System.Exception("Enter a numeric value")
        End If
    End Sub

    ''' <summary>
    ''' Grid cell counterpart of ValidateNumber; it tests the displayed FormattedValue but writes
    ''' the "0" default into the cell's Value.
    ''' </summary>
    Public Sub ValidateNumberDataGridViewCell(sender As DataGridViewCell)
        If sender.FormattedValue.ToString.Length = 0 Then
            sender.Value = "0"
            Exit Sub
        End If
        If IsNumeric(sender.FormattedValue) Then
        Else
            Throw New System.Exception("Enter a numeric value")
        End If
    End Sub


    ''' <summary>
    ''' Range-checked overload. Empty text is set to "0" and the sub returns before the range tests
    ''' run. With LimitMin 0, LimitMax 100, MyUnitS "m" and text "150", the second check throws
    ''' "Value must be &lt;= 100 m".
    ''' </summary>
    Public Sub ValidateNumber(sender As Object, LimitMin As Double, LimitMax As Double, ByRef MyUnitS As String)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
            Exit Sub
        End If
        Dim MyValue As String = sender.text
        If IsNumeric(MyValue) Then
        Else
            Throw New System.Exception("Enter a numeric value")
        End If

        ' Both bounds are inclusive; a value equal to LimitMin or LimitMax passes.
        If CDbl(MyValue) < LimitMin Then
            Throw New System.Exception("Value must be >= " & CStr(LimitMin) & " " & MyUnitS)
        End If
        If CDbl(MyValue) > LimitMax Then
            Throw New System.Exception("Value must be <= " & CStr(LimitMax) & " " & MyUnitS)
        End If
    End Sub

    ''' <summary>
    ''' Reads the selected curve arrays from a late-bound control, asks Find_VALatX for the Y value
    ''' at MyXval and, when it reports success, writes the result back twice.
    ''' </summary>
    Public Sub InterpolateValuesFromCorrelationControl(ByRef sender As Object, ByRef MyXval As Double, ByRef MyYval As Double, ByRef TXT As Object, RoundDigits As Integer)
        Try
            Dim MyX() As Double, MyY() As Double
            MyX = sender.selectedCurveXValues
            MyY = sender.selectedCurveYValues
            Dim MyVal As Double
            ' With RoundDigits 2 and a found value of 3.14159, MyYval becomes 3.14 while TXT shows
            ' 3.14159, because the text gets the unrounded value.
            If Find_VALatX(MyX, MyY, MyXval, MyVal, 0) Then
                MyYval = Math.Round(MyVal, RoundDigits)
                TXT.Text = MyVal
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows Value only when it passes the limit test, otherwise "Omitted". With limValue 0 and
    ''' GreaterEqual False, a Value of 0 shows "Omitted", while with GreaterEqual True it shows 0.
    ''' </summary>
    Public Sub WriteTextBox(ByRef Value As Double, ByRef target As Object, ByRef limValue As Double, ByRef GreaterEqual As Boolean)
        Dim MyS As String = "Omitted"
        If GreaterEqual Then
            If Value >= limValue Then MyS = Value
        Else
            If Value > limValue Then MyS = Value
        End If
        target.text = MyS
    End Sub



    ''' <summary>
    ''' Reverse of WriteTextBox. Parses the box, stores a passing value in Parameter, and always
    ''' rewrites the box text from the outcome.
    ''' </summary>
    Public Sub GetTextBox(ByRef sender As Object, ByRef limValue As Double, ByRef GreaterEqual As Boolean, ByRef Parameter As Double, ByRef ReplaceWithLimValue As Boolean)
        Dim MyS As String = "Omitted"
        Dim Value As Double

        Try
            ' A non-numeric text makes CDbl throw, which lands in the Catch like a rejected value.
            Value = CDbl(sender.text)
            If GreaterEqual Then
                If Value >= limValue Then
                    Parameter = Value
                    MyS = Value
                Else
                    ' With ReplaceWithLimValue the failing entry is clamped: for limValue 0 and
                    ' text "-3", Parameter becomes 0 and the box shows 0.
                    If ReplaceWithLimValue Then
                        Parameter = limValue
                        MyS = Parameter
                    Else
                        ' The empty exception only routes control to the Catch, which marks the
                        ' parameter as omitted.
                        Throw New System.Exception("")
                    End If
                End If
            Else  'NOT GREATER EQUAL
                If Value > limValue Then
                    Parameter = Value
                    MyS = Value
                Else
                    If ReplaceWithLimValue Then
                        Parameter = limValue
                        MyS = Parameter
                    Else
                        Throw New System.Exception("")
                    End If
                End If
            End If
        Catch ex As Exception
            ' limValue - 1 is the value that lies below the limit and marks "omitted": for
            ' limValue 0 and text "-3" without replacement, Parameter becomes -1 and the box shows
            ' "Omitted", since MyS was never changed from its initial text.
            Parameter = limValue - 1
        End Try
        sender.text = MyS
    End Sub

    ''' <summary>
    ''' Fills a graph settings object from the project extents; the graph is left disabled and
    ''' hidden, and the caller decides when to show it.
    ''' </summary>
    Public Sub SetDefaultGlobal(ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2)
        ' X spans Left to Right and Y spans Bottom to Top of the project, in the project's length
        ' unit.
        MyG.Xmin = MyI.Left
        MyG.Xmax = MyI.Right
        MyG.ShowGrid = True
        MyG.ShowLegend = True
        MyG.ShowTicks = True
        MyG.Ymax = MyI.Top
        MyG.Ymin = MyI.Bottom
        MyG.FramePen = New Pen(Color.Black)
        MyG.AxisPen = New Pen(Color.Black)
        MyG.FramePen.Width = 1.0F
        MyG.AxisPen.Width = 1.0F
        MyG.ShowGrid = True
        MyG.XScale = 50.0
        MyG.YScale = 50.0
        MyG.ShowFill = True
        MyG.AbsoluteLabels = True
        MyG.PlotWidth = 10
        MyG.ShowBorder = True
        MyG.ShowAxisNames = True
        MyG.PlotHeight = 10
        MyG.ShowPoints = False
        MyG.AutoScale = False
        ' MinValue, MaxValue, Offset and Spacing get fixed values here, but the derived values
        ' assigned further down replace them, so those later lines decide the result.
        MyG.MinValue = 10.0
        MyG.MaxValue = 2.5
        MyG.Enabled = False
        MyG.Visible = False
        MyG.Offset = 10.0
        MyG.Spacing = 2.5
        MyG.ReverseXAxis = False
        MyG.DrawCurve = True
        MyG.MinorGridPen = New Pen(Color.DarkGray)
        MyG.MajorGridPen = New Pen(Color.Gray)
        MyG.MinorGridPen.Width = 1.0F
        MyG.MajorGridPen.Width = 1.0F
        MyG.ZeroLinePen = New Pen(Color.DarkGray)
        MyG.TickPen = New Pen(Color.Gray)
        MyG.ZeroLinePen.Width = 1.0F
        MyG.TickPen.Width = 1.0F
        ' Both axis labels use the same length unit from the project info.
        MyG.XLabel = "X (" & MyI.UnitL & ")"
        MyG.YLabel = "Z (" & MyI.UnitL & ")"

        ' Steps are tenths of the extents, halved for the second value. For Left 0, Right 50, Top
        ' 0, Bottom -30: MinValue 5, MaxValue 2.5, Offset 3, Spacing 1.5.
        MyG.MinValue = Math.Round((MyI.Right - MyI.Left) / 10.0, 3)
        MyG.Offset = Math.Round((MyI.Top - MyI.Bottom) / 10.0, 3)
        MyG.MaxValue = Math.Round(MyG.MinValue / 2.0, 3)
        MyG.Spacing = Math.Round(MyG.Offset / 2.0, 3)
        MyG.PlotWidth = 10
        MyG.PlotHeight = 10
        MyG.MarginLeft = 5
        MyG.MarginTop = 5
        MyG.ShowLegend = True
        MyG.SelectedIndex = 3
    End Sub

    Public Arial14 As New font3D(0)
    Public Arial20 As New font3D(1)
    ''' <summary>
    ''' Passes both stage indices to each surcharge's own CopyStage; an empty list does nothing.
    ''' </summary>
    Public Sub CopyStage_Surcharges(ByRef S As List(Of SurchargeCalculations.Surcharge), MyN1 As Integer, MyN2 As Integer)
        Dim i As Integer
        For i = 0 To S.Count - 1
            S(i).CopyStage(MyN1, MyN2)
        Next i
    End Sub

    ''' <summary>
    ''' Copies the active flag, horizontal and vertical loads and Z positions stored at stage MyN1
    ''' into stage MyN2 of each line load. Both indices must lie within every per-stage array, and L
    ''' must not be Nothing, since GetUpperBound is called on it; an empty array gives no
    ''' iterations.
    ''' </summary>
    Public Sub CopyStage_LineLoads(ByRef L() As LineLoads.LineLoad, MyN1 As Integer, MyN2 As Integer)
        Dim i As Integer
        For i = 0 To L.GetUpperBound(0)
            L(i).IsActive(MyN2) = L(i).IsActive(MyN1)
            L(i).PxLoads(MyN2) = L(i).PxLoads(MyN1)
            L(i).PzLoads(MyN2) = L(i).PzLoads(MyN1)
            L(i).ZPositions(MyN2) = L(i).ZPositions(MyN1)
        Next i
    End Sub

    ''' <summary>
    ''' Copies the analysis settings of stage ST1 into ST2. Missing sub-objects of ST1 are created
    ''' first, so ST1 itself can change. The three flags choose whether soil code entries and custom
    ''' slope surfaces are copied.
    ''' </summary>
    Public Sub CopyStage_Methods(ByRef ST1 As StageListHelpers.StageSettings, ByRef ST2 As StageListHelpers.StageSettings, ByRef CopySoilCodeOptionsB As Boolean, ByRef CopyCustomPressuresB As Boolean, ByRef CopyCustomSlopeSurfaces As Boolean)

        Dim i As Integer

        ' Both stages need a GeneralInfo built from the project's general info so that CopyTo has
        ' a source and a target.
        If ST1.GeneralInfo Is Nothing Then ST1.GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo())
        If ST2.GeneralInfo Is Nothing Then ST2.GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo())

        ST1.GeneralInfo.CopyTo(ST2.GeneralInfo)

        If ST1.WaveSettings Is Nothing Then ST1.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings

        ' ST2 receives the result of Clone on ST1's wave settings rather than ST1's object itself.
        ST2.WaveSettings = ST1.WaveSettings.Clone

        If ST1.FloodSettings Is Nothing Then ST1.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings

        ST2.FloodSettings = ST1.FloodSettings.Clone

        ST2.Calculate_BasalFS = ST1.Calculate_BasalFS
        ST2.Clough_Calculate = ST1.Clough_Calculate
        ST2.Converge = ST1.Converge
        ST2.Drive_Custom = ST1.Drive_Custom
        ST2.Drive_ForceKaBelowSubgrade = ST1.Drive_ForceKaBelowSubgrade
        ST2.Drive_Ka = ST1.Drive_Ka
        ST2.Drive_Ka_Htri = ST1.Drive_Ka_Htri
        ST2.Drive_Ka_HtriBot = ST1.Drive_Ka_HtriBot
        ST2.Drive_Ka_Mult = ST1.Drive_Ka_Mult
        ST2.Drive_KaTrapezoid = ST1.Drive_KaTrapezoid
        ST2.Drive_Ko = ST1.Drive_Ko
        ST2.Drive_Peck = ST1.Drive_Peck
        ST2.Drive_TwoStep_Rect = ST1.Drive_TwoStep_Rect
        ST2.Drive_TwoStep_RM1 = ST1.Drive_TwoStep_RM1
        ST2.Drive_TwoStep_RM2 = ST1.Drive_TwoStep_RM2
        ST2.Drive_Zero_BelowSubgrade = ST1.Drive_Zero_BelowSubgrade
        ST2.mClay = ST1.mClay
        ST2.Drive_FHWA = ST1.Drive_FHWA
        ST2.FixedEarth = ST1.FixedEarth
        ST2.FreeEarth = ST1.FreeEarth
        ST2.FS_STR_Wall = ST1.FS_STR_Wall
        ST2.Multi_Auto = ST1.Multi_Auto
        ST2.Multi_DistributeF = ST1.Multi_DistributeF
        ST2.Multi_Fixed = ST1.Multi_Fixed
        ST2.Mutli_PreviousDx = ST1.Mutli_PreviousDx
        ST2.Resist_Ko = ST1.Resist_Ko
        ST2.Resist_Ko_Custom = ST1.Resist_Ko_Custom
        ST2.Resist_Ko_M = ST1.Resist_Ko_M
        ST2.Resist_Kp = ST1.Resist_Kp
        ST2.Resist_KpDIV = ST1.Resist_KpDIV
        ST2.Resist_KpMult = ST1.Resist_KpMult
        ST2.Stage_Duration = ST1.Stage_Duration
        ST2.Stage_EndDate = ST1.Stage_EndDate
        ST2.Stage_Overlap = ST1.Stage_Overlap
        ST2.Stage_StartDate = ST1.Stage_StartDate
        ST2.UndrainedAnalysis = ST1.UndrainedAnalysis
        ST2.Use_FS_Embed = ST1.Use_FS_Embed
        ST2.Use_FS_PAS = ST1.Use_FS_PAS
        ST2.Use_FS_ROT = ST1.Use_FS_ROT
        ST2.UseConventional = ST1.UseConventional
        ST2.UseFE = ST1.UseFE
        ST2.UseSprings = ST1.UseSprings
        ST2.UseWallAxial = ST1.UseWallAxial
        ST2.UseWallFRA = ST1.UseWallFRA
        ST2.UseWallFRP = ST1.UseWallFRP
        ST2.UseWallFS = ST1.UseWallFS
        ST2.UseWallKaC = ST1.UseWallKaC
        ST2.UseWallKpC = ST1.UseWallKpC
        ST2.Resist_UseCaquot = ST1.Resist_UseCaquot
        ST2.Resist_CaquotEquation = ST1.Resist_CaquotEquation
        ST2.Clough_Factors = ST1.Clough_Factors
        ST2.STRIP_BETA = ST1.STRIP_BETA
        ST2.Use_Zcut = ST1.Use_Zcut
        ST2.Zcut = ST1.Zcut
        ST2.UseSimpleSpanMoments = ST1.UseSimpleSpanMoments

        ' When soil code options are copied, ST2's entry list is emptied and refilled with a clone
        ' of each ST1 entry, in the same order.
        If CopySoilCodeOptionsB Then
            ST2.SoilCode_Case = ST1.SoilCode_Case
            ST2.SoilCode_Index = ST1.SoilCode_Index
            ST2.SoilCode_Use = ST1.SoilCode_Use
            ST2.UseMultipleCodes = ST1.UseMultipleCodes
            ST2.MultCode.Clear()
            Try
                Dim MyDummyMin As Integer = 0, MyMaxSoil As Integer = ST1.MultCode.Count - 1
                For Each My As StageListHelpers.SoilCodeEntry In ST1.MultCode
                    ST2.MultCode.Add(My.Clone)
                Next
            Catch ex As Exception
                Dim MyMaxSoil As Integer = SoilCodeDefaults.ColumnList.Count - 1
                If ST2.MultCode.Count = 0 Then
                    ST2.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True})
                End If
            End Try
        Else
            ' Without copying, ST2 keeps its own entries, but an empty list gets one disabled
            ' entry; if reading SoilCodeDefaults.ColumnList throws, the list is left as it is.
            Try
                Dim MyDummy As Integer = SoilCodeDefaults.ColumnList.Count - 1
                If ST2.MultCode.Count = 0 Then
                    ST2.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = False})
                End If
            Catch ex As Exception

            End Try
        End If

        ' Earthquake, water, tieback safety factor and limit settings are copied one field at a
        ' time; a field left out of this list keeps ST2's old value.
        ST2.mElasticLoads = ST1.mElasticLoads
        ST2.Resist_UseLancellotta = ST1.Resist_UseLancellotta
        ST2.EQ_ax = ST1.EQ_ax
        ST2.EQ_ay = ST1.EQ_ay
        ST2.EQ_az = ST1.EQ_az
        ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
        ST2.EQ_CodeIndex = ST1.EQ_CodeIndex
        ST2.EQ_Hexc = ST1.EQ_Hexc
        ST2.EQ_Method = ST1.EQ_Method
        ST2.EQ_Use = ST1.EQ_Use
        ST2.EQ_B = ST1.EQ_B
        ST2.EQ_kFlag = ST1.EQ_kFlag
        ST2.EQ_Ru = ST1.EQ_Ru
        ST2.EQ_Ubot = ST1.EQ_Ubot
        ST2.EQ_Utop = ST1.EQ_Utop
        ST2.EQ_Zbot = ST1.EQ_Zbot
        ST2.EQ_Ztop = ST1.EQ_Ztop
        ST2.EQ_aHbase = ST1.EQ_aHbase
        ST2.EQ_aMax = ST1.EQ_aMax
        ST2.EQ_DXallowDes = ST1.EQ_DXallowDes
        ST2.EQ_Gamma = ST1.EQ_Gamma
        ST2.EQ_R = ST1.EQ_R
        ST2.EQ_kH = ST1.EQ_kH
        ST2.EQ_Kv_DH = ST1.EQ_Kv_DH
        ST2.EQ_S = ST1.EQ_S
        ST2.EQ_St = ST1.EQ_St
        ST2.EQ_Tc = ST1.EQ_Tc
        ST2.EQ_vMax = ST1.EQ_vMax
        ST2.EQ_VmaxByAmax = ST1.EQ_VmaxByAmax
        ST2.EQ_ZS = ST1.EQ_ZS
        ST2.EQ_Fo = ST1.EQ_Fo
        ST2.EQ_UseCodeAx = ST1.EQ_UseCodeAx
        ST2.EQ_SoilType = ST1.EQ_SoilType
        ST2.EQ_WallIsRigid = ST1.EQ_WallIsRigid
        ST2.EQ_Rmethod = ST1.EQ_Rmethod
        ST2.EQ_ITA_alpha = ST1.EQ_ITA_alpha
        ST2.EQ_ITA_beta = ST1.EQ_ITA_beta
        ST2.EQ_ITA_Us = ST1.EQ_ITA_Us
        ST2.EQ_UseWallInertia = ST1.EQ_UseWallInertia
        ST2.EQ_UseCustomHwall = ST1.EQ_UseCustomHwall
        ST2.EQ_Hwall = ST1.EQ_Hwall
        ST2.UseNetWaterForceMethod = ST1.UseNetWaterForceMethod
        ST2.Use50PerCentLimitStiffProfiles = ST1.Use50PerCentLimitStiffProfiles
        ST2.EQ_HydroDynamic_UsePressures = ST1.EQ_HydroDynamic_UsePressures
        ST2.Use_UserTiebackGEOFS = ST1.Use_UserTiebackGEOFS
        ST2.FS_TiebackGEO = ST1.FS_TiebackGEO
        ST2.Use_UserTiebackSTRFS = ST1.Use_UserTiebackSTRFS
        ST2.FS_TiebackSTR = ST1.FS_TiebackSTR
        ST2.PassiveMaxPressure = ST1.PassiveMaxPressure
        ST2.UseMaxPassivePressure = ST1.UseMaxPassivePressure
        ST2.UseElasticityRigidityEquations = ST1.UseElasticityRigidityEquations
        ST2.PARATIE_UseConventionalFS = ST1.PARATIE_UseConventionalFS
        ST2.UseLongTermConditions = ST1.UseLongTermConditions
        ST2.UseWedgeOptimization = ST1.UseWedgeOptimization
        ST2.LimitValue5 = ST1.LimitValue5
        ST2.LimitValue6 = ST1.LimitValue6
        ST2.UseLowerLimit = ST1.UseLowerLimit
        ST2.UseUpperLimit = ST1.UseUpperLimit
        ST2.LimitValue2 = ST1.LimitValue2
        ST2.LimitValue1 = ST1.LimitValue1
        ST2.LimitValue4 = ST1.LimitValue4
        ST2.LimitValue3 = ST1.LimitValue3
        ST2.UseDifferentCenterWaterEL = ST1.UseDifferentCenterWaterEL
        ST2.OptionStoreIntermediateSlopes = ST1.OptionStoreIntermediateSlopes
        ST2.IncludeWallFrictionForClays = ST1.IncludeWallFrictionForClays
        ST2.SlopeCharacterize = ST1.SlopeCharacterize
        ST2.FSslopeMinSuggested = ST1.FSslopeMinSuggested
        ST2.Calculate_AxialGEO = ST1.Calculate_AxialGEO
        ST2.LoadTestIndex = ST1.LoadTestIndex
        ST2.SafetyFactorMode = ST1.SafetyFactorMode

        ' When ST1 has no surface list, ST2's list is cleared. Otherwise one new SurfaceLine is
        ' appended per source line and filled through MyS2.Copy, which writes into
        ' ST2.SurfaceLineList(i). That index matches the newly appended entry only when ST2's list
        ' starts out empty, and ST2.SurfaceLineList must not be Nothing.
        If CopyCustomSlopeSurfaces Then
            ' MyS2 serves only as the instance through which Copy is called; its own data is not
            ' used.
            Dim MyS2 As New SurfaceLine
            If ST1.SurfaceLineList Is Nothing Then
                ST2.SurfaceLineList.Clear()
            Else
                For i = 0 To ST1.SurfaceLineList.Count - 1
                    ST2.SurfaceLineList.Add(New SurfaceLine)
                    MyS2.Copy(ST1.SurfaceLineList(i), ST2.SurfaceLineList(i))
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entries are typed Object, so members such as SectionType are resolved late-bound at run
    ''' time, and a missing member fails only when it is read.
    ''' </summary>
    Friend NonHelicalSections As New List(Of Object)

End Module
