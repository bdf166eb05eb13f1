Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole dialog inside the constructor: loads the anchor at index MyCurrentSP into
    ''' HelixStart, builds HelixEnd from its layers, fills lists and grids, shows the form modally,
    ''' and only when GetValues is True afterwards writes back into the stored pile. The caller
    ''' learns the outcome through ValuesAreChangedB once New returns.
    ''' </summary>
    Public Sub New(
                        ByRef MyCurrentSP As Integer,
                        ByVal MyStage As Integer,
                        ByVal nSectionCur1 As Integer,
                        ByRef ValuesAreChangedB As Boolean
                        )

        Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-RIBBON-LICENSE-KEY"
        InitializeComponent()

        ' Appends the project name in parentheses, so a header of Length in project P1 becomes
        ' Length (P1).
        LayerThicknessColumn.HeaderText = LayerThicknessColumn.HeaderText + " (" + MOD_3D_Project.GeneralInfo.ProjectName + ")"


        Me.IsDirty = True
        InitFormLocale()

        ColumnCount = MyStage
        RowCount = nSectionCur1
        ' RowCount becomes the section GetMyDSparent returns, used for units, loading and
        ' write-back; a few reads below still use nSectionCur1 directly, so they read the
        ' requested section rather than the returned one.
        RowCount = GetMyDSparent(MOD_3D_Project.DesignSections(), RowCount)
        Call UpdateMyUnits(CountryLookup.DesignSections(RowCount).Geometry)

        UpdateHelicalAnchorList()

        'Bring drilled in capacity list
        ExtraBox.Items.Clear()
        For i = 0 To 20
            ExtraBox.Items.Add(MOD_Helical.Helical_Pile.GetDrilledInDescription(i))
        Next

        ' Copy is called on the stored pile with HelixStart as argument; UpdateSupportForm and
        ' InitiateDataGridSC read HelixStart afterwards, while UpdateResults is given the stored
        ' pile itself.
        CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).MyPile.Copy(HelixStart)
        DefaultStatus = MyCurrentSP
        ' The install method before editing is kept so that, after the dialog, a change to it can
        ' trigger the offer of suggested settings.
        SelectedRow = CountryLookup.DesignSections(nSectionCur1).Anchors3(MyCurrentSP).MyPile.PileInstallMethod
        ShaftLength = CountryLookup.DesignSections(RowCount).ProjectInfo.Left
        ShaftDiameter = CountryLookup.DesignSections(RowCount).ProjectInfo.Right
        ' The section combo stays enabled only when ShowWarnings and EnableLogging are both True;
        ' with ShowWarnings True but logging off it is also forced to the second entry and the
        ' first tab page is removed.
        If BeamDrawing.ShowWarnings = False Then SectionComboBox.Enabled = False
        If BeamDrawing.ShowWarnings And UnitConversions.EnableLogging = False Then
            SectionComboBox.Enabled = False
            SectionComboBox.SelectedIndex = 1
            MainTabControl2.TabPages.Remove(FirstTabPage)
        End If

        HelixEnd = New MOD_Helical.Helical_Pile
        ' A pile with no layers gets one covering its whole length: with Lfree 4 and Lfix 6 the
        ' single Lsection is built from 10 and 0.
        If HelixStart.Li.Count <= 0 Then
            HelixStart.Li.Add(New Lsection(HelixStart.Lfree + HelixStart.Lfix, 0))
        End If

        ' Entries are added in order, so HelixEnd.Li(i) matches HelixStart.Li(i) and grid row i,
        ' which the cell handlers rely on when they index HelixEnd.Li by row.
        For i = 1 To HelixStart.Li.Count
            Call HelixEnd.Li.Add(HelixStart.Li(i - 1).clone)
        Next

        HelixEnd.BelledDiam = HelixStart.BelledDiam
        HelixEnd.BelledHeight = HelixStart.BelledHeight
        HelixEnd.BelledTbase = HelixStart.BelledTbase
        HelixEnd.UseBelledCaisson = HelixStart.UseBelledCaisson

        If CountryLookup.NonHelicalSections.Count = 0 Then
            CountryLookup.NonHelicalSections.Add(New CircularConcreteSection("#2 - 0.049 in"))
        End If

        Call UpdateSectionLists()

        MainTabControl2.ItemSize = New System.Drawing.Size(0, 1)  'No visible Tabs
        MainTabControl2.SizeMode = TabSizeMode.Fixed


        ' The section combo and grid follow the pile kind: helical piles use entry 0 and the
        ' standard grid, GeneralType 0 uses entry 1 and the standard grid, GeneralType 2 uses
        ' entry 2 and ScGrid; any other GeneralType leaves both untouched.
        If HelixStart.IsHelical Then
            SectionComboBox.SelectedIndex = 0
            Call InitiateDataGrid()
        Else
            Select Case HelixStart.GeneralType
                Case 0
                    SectionComboBox.SelectedIndex = 1
                    Call InitiateDataGrid()
                Case 2
                    SectionComboBox.SelectedIndex = 2
                    Call InitiateDataGridSC(ScGrid)
            End Select
        End If


        ' Overwrites the first two entries, so PileTypeComboBox must already hold at least two
        ' items.
        If PlanRenderer2.StageCount = 0 Then
            PileTypeComboBox.Items(0) = "5 mts."
            PileTypeComboBox.Items(1) = "2 ft"
        End If
        ' No space is inserted: a title of Support with stage 2 becomes SupportFase2.
        Me.Text = Me.Text + "Fase" + CStr(MyStage)

        PitchValue = CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Top
        ThicknessValue = CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Bottom
        PileTypeCombo.Items.Clear()
        For i = 2 To LookupStrings.GetUpperBound(0)
            PileTypeCombo.Items.Add(LookupStrings(i))
        Next
        Call UpdateFHWADFLTOpts()

        UpdateSupportForm(HelixStart, MyStage, CountryLookup.DesignSections(nSectionCur1).Anchors3(MyCurrentSP).MyRes)
        UpdateResults(CountryLookup.DesignSections(nSectionCur1).Anchors3(MyCurrentSP).MyPile, MyStage, CountryLookup.DesignSections(nSectionCur1).Anchors3(MyCurrentSP).MyRes)
        SelectedIndex = HelixStart.Index

        ' A GetUpperBound(0) of 0 means a single design section, where applying the pile to every
        ' section has nothing else to act on, so the option is hidden.
        If CountryLookup.DesignSections.GetUpperBound(0) = 0 Then
            GroutOptionCheckBox.Visible = False
        End If
        ' Blocks until the form closes; everything below runs afterwards, and stored data changes
        ' only when GetValues is True.
        Me.ShowDialog()

        ValuesAreChangedB = False
        If GetValues Then
            ValuesAreChangedB = True
            ' GetSupport writes the form's state into the stored pile for this stage; plate
            ' positions, load coordinates and the section bottom are then brought in line with it.
            Call GetSupport(CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).MyPile, MyStage)


            If CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).IsHelical Then CountryLookup.DesignSections(RowCount).UpdateAllPlatePositions(True)


            CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).MyLoads.X = CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).X
            CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).MyLoads.Z = CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Z
            ' The ground clearance constant is picked by UnitSystem: one value for 0, another for
            ' any higher system.
            Dim minLground As Double = NumericConstants.GetDouble(85)
            If MOD_3D_Project.GeneralInfo.UnitSystem > 0 Then minLground = NumericConstants.GetDouble(43)
            ' The section bottom is kept at least minLground below the anchor's lower end, Z -
            ' Lfix - Lfree. Example: with Z 0, Lfix 6, Lfree 4 and minLground 1 the limit is -11,
            ' so a Bottom of -8 is lowered to -11 while -12 is left alone.
            If CountryLookup.DesignSections(RowCount).ProjectInfo.Bottom >
                 CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Z - CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Lfix -
                 CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Lfree - minLground Then
                CountryLookup.DesignSections(RowCount).ProjectInfo.Bottom = CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Z -
                    CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Lfix -
                    CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).Lfree - minLground

                CountryLookup.DesignSections(RowCount).Geometry = CountryLookup.DesignSections(RowCount).ProjectInfo
            End If

            SummaryTableBuilder.ExamineAllLinks(RowCount, CountryLookup.DesignSections())

            Dim MyAnswerizedOK As Boolean
            ' Suggestions are offered only when the install method differs from the one saved
            ' before the dialog and the section's settings are not already the suggested ones; a
            ' Yes is remembered so the loop below repeats it in every section.
            If SelectedRow <> CountryLookup.DesignSections(RowCount).Anchors3(MyCurrentSP).MyPile.PileInstallMethod AndAlso
                    Not CountryLookup.DesignSections(RowCount).NHsettingsAreSuggested Then
                If MsgBox("The geometry/axial geometry settings have been changed." & vbNewLine &
                    "Would you like to apply the suggested geometry/axial geometry configuration ?", MsgBoxStyle.YesNo, "New settings") = vbYes Then
                    CountryLookup.DesignSections(RowCount).ApplyAxialGeoSuggestedSettings()
                    MyAnswerizedOK = True
                End If
            End If

            ' With the option ticked and more than one section, the anchor at index MyCurrentSP is
            ' written and clamped in every design section, this one included again, so each
            ' section needs an anchor at that index. The stage is capped at each section's last:
            ' MyStage 4 in a three-stage section becomes 2.
            If CountryLookup.DesignSections.GetUpperBound(0) > 0 And GroutOptionCheckBox.Checked Then
                Dim MyF As Integer
                For i = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                    MyF = MyStage
                    MyF = Math.Min(MyF, CountryLookup.DesignSections(i).Stages.Count - 1)
                    Call GetSupport(CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).MyPile, MyF)

                    MOD_3D_Project.DesignSections(i).UpdateAllPlatePositions(True)
                    CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).MyLoads.X = CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).X
                    CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).MyLoads.Z = CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Z

                    If CountryLookup.DesignSections(i).ProjectInfo.Bottom >
                         CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Z - CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Lfix -
                         CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Lfree - minLground Then
                        CountryLookup.DesignSections(i).ProjectInfo.Bottom = CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Z -
                         CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Lfix -
                         CountryLookup.DesignSections(i).Anchors3(MyCurrentSP).Lfree - minLground

                        CountryLookup.DesignSections(i).Geometry = CountryLookup.DesignSections(i).ProjectInfo
                    End If

                    If MyAnswerizedOK Then
                        CountryLookup.DesignSections(i).ApplyAxialGeoSuggestedSettings()
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow for a support passed as an Object, so members such as Z, Lfix and
    ''' PileInstallMethod are resolved at run time. HelixStart is built fresh and filled through
    ''' CopySupport, and GetSupport writes straight back into the passed object. This constructor
    ''' skips UpdateSectionLists, ExtraBox and the ShowWarnings checks.
    ''' </summary>
    Public Sub New(
                       ByRef MyCurrentSP As Object,
                       ByVal MyStage As Integer,
                       ByRef ValuesAreChangedB As Boolean,
                       ByRef nSectionCur1 As Integer,
                       ByRef MyRES As Object
                                )
        InitializeComponent()

        SupportResult = MyRES

        LayerThicknessColumn.HeaderText = LayerThicknessColumn.HeaderText + " (" + MOD_3D_Project.GeneralInfo.ProjectName + ")"


        Me.IsDirty = True
        InitFormLocale()

        ColumnCount = MyStage
        RowCount = nSectionCur1
        RowCount = GetMyDSparent(MOD_3D_Project.DesignSections(), RowCount)
        Call UpdateMyUnits(CountryLookup.DesignSections(RowCount).Geometry)

        UpdateHelicalAnchorList()
        HelixStart = New MOD_Helical.Helical_Pile

        HelixStart.CopySupport(MyCurrentSP, HelixStart, False, False)

        SelectedRow = HelixStart.PileInstallMethod
        ShaftLength = CountryLookup.DesignSections(RowCount).ProjectInfo.Left
        ShaftDiameter = CountryLookup.DesignSections(RowCount).ProjectInfo.Right

        HelixEnd = New MOD_Helical.Helical_Pile
        If HelixStart.Li.Count <= 0 Then
            HelixStart.Li.Add(New Lsection(HelixStart.Lfree + HelixStart.Lfix, 0))
        End If

        For i = 1 To HelixStart.Li.Count
            Call HelixEnd.Li.Add(HelixStart.Li(i - 1).clone)
        Next

        HelixEnd.BelledDiam = HelixStart.BelledDiam
        HelixEnd.BelledHeight = HelixStart.BelledHeight
        HelixEnd.BelledTbase = HelixStart.BelledTbase
        HelixEnd.UseBelledCaisson = HelixStart.UseBelledCaisson

        If CountryLookup.NonHelicalSections.Count = 0 Then
            CountryLookup.NonHelicalSections.Add(New CircularConcreteSection("2 - 0.049 in"))
        End If

        MainTabControl2.ItemSize = New System.Drawing.Size(0, 1)  'No visible Tabs
        MainTabControl2.SizeMode = TabSizeMode.Fixed


        If HelixStart.IsHelical Then
            SectionComboBox.SelectedIndex = 0
            Call InitiateDataGrid()
        Else
            Select Case HelixStart.GeneralType
                Case 0
                    SectionComboBox.SelectedIndex = 1
                    Call InitiateDataGrid()
                Case 2
                    SectionComboBox.SelectedIndex = 2
                    Call InitiateDataGridSC(ScGrid)
            End Select
        End If


        If PlanRenderer2.StageCount = 0 Then
            PileTypeComboBox.Items(0) = "5 mts."
            PileTypeComboBox.Items(1) = "2 ft"
        End If

        Me.Text = Me.Text + "Phase" + CStr(MyStage)

        PitchValue = CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Top
        ThicknessValue = CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Bottom
        PileTypeCombo.Items.Clear()
        For i = 2 To LookupStrings.GetUpperBound(0)
            PileTypeCombo.Items.Add(LookupStrings(i))
        Next
        Call UpdateFHWADFLTOpts()

        UpdateSupportForm(HelixStart, MyStage, MyRES)
        UpdateResults(HelixStart, MyStage, MyRES)
        SelectedIndex = HelixStart.Index

        If CountryLookup.DesignSections.GetUpperBound(0) = 0 Then
            GroutOptionCheckBox.Visible = False
        End If
        Me.ShowDialog()

        ValuesAreChangedB = False
        If GetValues Then
            ValuesAreChangedB = True
            Call GetSupport(MyCurrentSP, MyStage)
            Dim minLground As Double = NumericConstants.GetDouble(85)
            If MOD_3D_Project.GeneralInfo.UnitSystem > 0 Then minLground = NumericConstants.GetDouble(43)
            If CountryLookup.DesignSections(RowCount).ProjectInfo.Bottom >
                 MyCurrentSP.Z - MyCurrentSP.Lfix - MyCurrentSP.Lfree - minLground Then
                CountryLookup.DesignSections(RowCount).ProjectInfo.Bottom = MyCurrentSP.Z - MyCurrentSP.Lfix - MyCurrentSP.Lfree - minLground
                CountryLookup.DesignSections(RowCount).Geometry = CountryLookup.DesignSections(RowCount).ProjectInfo
            End If
            SummaryTableBuilder.ExamineAllLinks(RowCount, CountryLookup.DesignSections())
            If SelectedRow <> MyCurrentSP.PileInstallMethod Then
            End If

        End If

        ' The form is disposed before New returns, so results reach the caller only through
        ' MyCurrentSP and ValuesAreChangedB.
        MyBase.Dispose()

    End Sub
    ''' <summary>
    ''' Shown fires the first time the form is displayed, so both grids' checkbox states are set
    ''' once, after the constructor has loaded them.
    ''' </summary>
    Private Sub FRM_HelicalPileSupport_Shown(
                                            sender As System.Object,
                                            e As System.EventArgs
                                                ) Handles MyBase.Shown
        UpdateCheckboxStatus()
        UpdateCheckboxStatusStoneC(ScGrid)
    End Sub
    ''' <summary>
    ''' Recomputes CellGrid column 2 with IsDirty held False so its own writes skip the change
    ''' handler. The first pass maps each row's type name to its NonHelicalSections index, or -1
    ''' when empty; the second decides each checkbox from that row and the one above. Every branch
    ''' leaves the cell read-only; they differ only in keeping an existing tick.
    ''' </summary>
    Public Sub UpdateCheckboxStatus()
        IsDirty = False
        Dim N As Integer = CellGrid.Rows.Count
        ' With no rows, or only the new-row placeholder, there is nothing to check, and IsDirty is
        ' restored before leaving.
        If N = 0 Then
            IsDirty = True
            Exit Sub
        Else
            If CellGrid.Rows(N - 1).IsNewRow Then N -= 1
        End If
        If N = 0 Then
            IsDirty = True
            Exit Sub
        End If 'No rows
        ' Sized N + 1 and read 1-based, so entry i belongs to grid row i - 1 and entry i - 1 to
        ' the row above; entry 0 is never set or read.
        Dim MyListLinksTypes(N) As Integer
        For i = 1 To N
            If CellGrid.Rows(i - 1).IsNewRow Then Continue For
            If CellGrid(1, i - 1).Value Is Nothing Then
                If HelixEnd.Li.Count - 1 > i - 1 Then CellGrid(1, i - 1).Value = LayerTypeColumn.Items.IndexOf(Me.HelixEnd.Li.Item(i - 1).NonHelicalIndex)
            End If
            If (CellGrid(1, i - 1).Value.ToString <> "") Then
                MyListLinksTypes(i) = LayerTypeColumn.Items.IndexOf(CellGrid(1, i - 1).Value)
            Else
                MyListLinksTypes(i) = -1
            End If

        Next
        For i = 1 To N
            If CellGrid.Rows(i - 1).IsNewRow Then Continue For
            If CellGrid(1, i - 1).Value.ToString = "" Or (i - 1 = 0) Or MyListLinksTypes(i) = -1 Then
                CellGrid(2, i - 1).Value = False
                CellGrid(2, i - 1).ReadOnly = True
            Else
                ' A tick is kept only when both rows' sections have PileFamily 2 and isEndlessMat
                ' 1, or both have PileFamily 4; every other pair is cleared. Example: adjacent
                ' family 2 rows with isEndlessMat 1 and 0 lose their tick.
                If CountryLookup.NonHelicalSections(MyListLinksTypes(i)).PileFamily = 2 And _
                 CountryLookup.NonHelicalSections(MyListLinksTypes(i - 1)).PileFamily = 2 Then
                    If CountryLookup.NonHelicalSections(MyListLinksTypes(i)).isEndlessMat = 1 And
                        CountryLookup.NonHelicalSections(MyListLinksTypes(i - 1)).isEndlessMat = 1 Then
                        CellGrid(2, i - 1).ReadOnly = True
                    Else
                        CellGrid(2, i - 1).Value = False
                        CellGrid(2, i - 1).ReadOnly = True
                    End If

                ElseIf (CountryLookup.NonHelicalSections(MyListLinksTypes(i)).PileFamily = 4 And _
                         CountryLookup.NonHelicalSections(MyListLinksTypes(i - 1)).PileFamily = 4) Then
                    CellGrid(2, i - 1).ReadOnly = True
                Else
                    CellGrid(2, i - 1).Value = False
                    CellGrid(2, i - 1).ReadOnly = True
                End If
            End If
        Next
        IsDirty = True
    End Sub
End Class
