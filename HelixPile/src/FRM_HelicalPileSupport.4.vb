Imports System.Math

Partial Public Class FRM_HelicalPileSupport
    Inherits Form

#Region "Subs & Functions"

    ''' <summary>
    ''' Updates the checkbox of graphics take stone column into consideration
    ''' </summary>
    Public Sub UpdateCheckboxStatusStoneC(ByRef D As DataGridView)

        ' IsDirty is held False while the grid's checkbox cells are changed in code and is set
        ' back to True at the end of the method; an exception in between leaves it False.
        IsDirty = False
        ' The upper bound is Rows.Count, so the array has Count+1 slots. Only slots 1..Count are
        ' filled, each offset by one from its grid row, and slot 0 stays 0.
        Dim LstLenghts(D.Rows.Count) As Integer

        'Update of the Equivalence in the length of the rows based on what is defined as "Equivalent length to calculation Stone Columns"

        For i As Integer = 1 To D.Rows.Count
            ' A blank layer-type cell is marked -1. Otherwise the cell text is looked up in
            ' LayerTypeColumn's item list, and IndexOf also gives -1 when the text is not in that
            ' list.
            If D.Rows(i - 1).Cells(1).Value <> "" Then
                LstLenghts(i) = LayerTypeColumn.Items.IndexOf(D.Rows(i - 1).Cells(1).Value)
            Else
                LstLenghts(i) = -1
            End If
        Next

        ' Column 2's checkbox is unchecked and locked for the first row, for blank rows and for
        ' rows whose type was not found. Rows that pass are left as they are and are not
        ' re-enabled here. Example with three rows "A", "" and an unlisted "Z": all three get
        ' locked, for three different reasons.
        For i As Integer = 1 To D.Rows.Count
            If (D.Rows(i - 1).Cells(1).Value = "") Or (i - 1 = 0) Or (LstLenghts(i) = -1) Then
                D(2, i - 1).Value = False
                D(2, i - 1).ReadOnly = True
            End If
        Next

        IsDirty = True
    End Sub
    ''' <summary>
    ''' Unit captions are copied from anUnit onto the labels: Material goes to most force labels,
    ''' Panel to length labels, Finish to the two grout/summary labels and Pigment to SoilLabel05.
    ''' Packaging is the pressure unit and is used twice.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal anUnit As ProjectInfoHelper.ProjectInfo2)

        Dim PressureUnit As String = anUnit.Packaging

        Me.SoilLabel05.Text = anUnit.Pigment
        Me.SoilLabel03.Text = anUnit.Material
        Me.PostTensioningLabel03.Text = anUnit.Material
        Me.PostTensioningLabel04.Text = anUnit.Material
        Me.PlateXmlLabel16.Text = anUnit.Material
        Me.CapacityUnitLabel2.Text = anUnit.Material
        Me.PlateXmlLabel15.Text = anUnit.Material
        Me.ToleranceUnitLabel.Text = anUnit.Material
        Me.PlateXmlLabel06.Text = anUnit.Material
        Me.SoilLabel01.Text = anUnit.Material
        Me.PlateXmlLabel07.Text = anUnit.Material
        Me.SettingsLabel02.Text = anUnit.Material
        Me.SettingsLabel06.Text = anUnit.Material
        Me.ResultsLabel01.Text = anUnit.Material
        Me.LoadLabel02.Text = PressureUnit
        Me.YLabel.Text = anUnit.Panel
        Me.XLabel.Text = anUnit.Panel
        Me.ExternalLengthUnitLabel.Text = anUnit.Panel
        Me.ExternalLengthLabel.Text = anUnit.Panel
        Me.ToolbarLabel.Text = anUnit.Panel
        Me.TableHeadingLabel.Text = anUnit.Panel
        Me.LoadLabel2.Text = anUnit.Panel
        Me.LengthLabel.Text = anUnit.Panel
        Me.DiameterLabel2.Text = anUnit.Panel
        Me.DiameterLabel.Text = anUnit.Panel
        Me.LoadLabel.Text = anUnit.Panel
        Me.LoadUnitLabel.Text = anUnit.Panel
        Me.LoadValueLabel.Text = anUnit.Panel
        Me.ZoneValueLabel.Text = anUnit.Panel
        Me.ZoneLabel.Text = anUnit.Panel
        Me.FinishLabel.Text = anUnit.Panel

        Me.DgroutLabel.Text = anUnit.Finish
        Me.SummaryValueLabel.Text = anUnit.Finish


        ' The result-unit caption depends on the project-wide UnitSystem from CountryLookup, not
        ' on anUnit. Unit system 1 picks one decoded string and every other value picks the other.
        If CountryLookup.GeneralInfo().UnitSystem = 1 Then
            Me.ResultUnitLabel.Text = TextDecoder.Decode("", 59578)
        Else
            Me.ResultUnitLabel.Text = TextDecoder.Decode("", 57927)
        End If
        Me.PlateXmlLabel01.Text = PressureUnit

    End Sub
    ''' <summary>
    ''' Updates the fields related to support calculation in the corresponding form.
    ''' </summary>
    Private Sub UpdateSupportForm(ByVal hSupport As MOD_Helical.Helical_Pile, ByVal anIndex As Integer, ByRef HelX As MOD_HelicalPileResults.HelicalPileResults)

        ' IsDirty stays False while all fields of hSupport are pushed into the controls, up to the
        ' reset after the comparison grid. Result grids and plots are filled after that point.
        IsDirty = False
        Me.ShaftOptionCheckBox.Checked = hSupport.IsActive(anIndex)  ' Check if support is active or not

        '----------
        'initialize
        '----------
        With CountryLookup.GeneralInfo()
        End With
        With CountryLookup.GeneralInfo()
        End With

        ' A permanent pile maps to combo index 0; anything else maps to index 1.
        If hSupport.IsPermanent = True Then
            Me.PileTypeComboBox.SelectedIndex = 0
        Else
            Me.PileTypeComboBox.SelectedIndex = 1
        End If

        ' The same lengths appear on several tabs. Lfix fills two boxes, Lfree fills three
        ' (including MomentTextBox), and Lexternal goes into FreeLengthTextBox.
        Me.FixedLengthTextBox.Text = hSupport.Lfix
        Me.FreeLengthTextBox2.Text = hSupport.Lfree
        Me.FreeLengthTextBox.Text = hSupport.Lexternal
        Me.FinishTextBox.Text = hSupport.LrcONLY
        Me.FixedLengthTextBox2.Text = hSupport.Lfix
        Me.FreeLengthTextBox3.Text = hSupport.Lfree
        Me.MomentTextBox.Text = hSupport.Lfree

        ' The layer grids are rebuilt from the pile's layer list: general type 0 or 1 fills
        ' CellGrid, type 3 fills ScGrid, and other types leave both grids untouched.
        UpdateDataGridsFromPileType(hSupport.GeneralType, hSupport)

        ' The load-input group is shown only when the anchor selected by hSupport.Index has an
        ' external pipe.
        Me.LoadInputGroupBox.Visible = CountryLookup.HelicalAnchors(hSupport.Index).HasExternalPipe



        ' This value from HelixStart is overwritten further down by hSupport.UseBelledCaisson, so
        ' the pile's own flag is what finally shows.
        Me.UseBellCheckBox.Checked = Me.HelixStart.UseBelledCaisson


        ' X, Z and angle are mirrored into three sets of boxes, which the Validating handlers
        ' check against the same ranges.
        Me.XTextBox.Text = hSupport.X
        Me.ZTextBox.Text = hSupport.Z
        Me.AngleTextBox.Text = hSupport.Angle

        Me.XTextBox2.Text = hSupport.X
        Me.ZTextBox2.Text = hSupport.Z
        Me.AngleTextBox2.Text = hSupport.Angle

        Me.PileXTextBox.Text = hSupport.X
        Me.PileZTextBox.Text = hSupport.Z


        ' The stage range is set to 1..Nstages only when the design section at RowCount has at
        ' least one stage. Otherwise both boxes keep their previous text.
        If (CountryLookup.DesignSections(Me.RowCount).Nstages >= 1) Then
            Me.MinStageBox.Text = 1
            Me.MaxStageBox.Text = CountryLookup.DesignSections(Me.RowCount).Nstages
        End If


        ' The prestress box is editable only if the prestress checkbox is checked at load time.
        Me.IncludePostTensioningCheckBox.Checked = hSupport.IsPrestressed(anIndex)

        Me.PostTensioningTextBox.Text = hSupport.Prestress(anIndex)
        Me.PostTensioningTextBox.Enabled = Me.IncludePostTensioningCheckBox.Checked


        ' When the custom unbraced length is off, UserCheckBox is not unchecked, only the two
        ' boxes are disabled. LuH and LuV are loaded into them in either case.
        If hSupport.UseCustomUnbraced Then
            Me.UserCheckBox.Checked = True
            Me.HeightTextBox.Enabled = True
            Me.UserTextBox.Enabled = True
        Else
            Me.HeightTextBox.Enabled = False
            Me.UserTextBox.Enabled = False
        End If

        Me.HeightTextBox.Text = hSupport.LuH
        Me.UserTextBox.Text = hSupport.LuV

        Me.BellOptionCheckBox.Checked = hSupport.UnbracedMainShaftDoNotUse


        Me.UnbracedTextBox.Text = hSupport.kUnbraced

        Me.PostTensioningCheckBox.Checked = hSupport.IsNotRedundant


        ' Support types 0–3 enable the section group and the user checkbox, and types 4 and 5
        ' disable them. Any other type leaves their previous state.
        Select Case hSupport.Type
            Case 0, 1, 2, 3
                Me.SectionGroupBox.Enabled = True
                Me.UserCheckBox.Enabled = True
            Case 4, 5
                Me.SectionGroupBox.Enabled = False
                Me.UserCheckBox.Enabled = False
        End Select


        Me.IncludeCorrosionCheckBox.Checked = hSupport.UseProtection
        Me.AnchorComboBox.SelectedIndex = hSupport.Index
        Me.ProtectTypeComboBox.SelectedIndex = hSupport.ProtectionType
        Me.ProtectTextBox.Text = hSupport.Tgalvanize

        Me.ShaftIsGroutedCheckBox.Checked = hSupport.ShaftIsGrouted
        Me.DgroutBox.Text = hSupport.ShaftGroutDiameter
        Me.ShaftGroutLimitLengthCheckBox.Checked = hSupport.ShaftGroutLimitLength
        Me.BottomBox.SelectedIndex = hSupport.PileTipPlugCondition
        Me.ShaftGroutOffsetTextBox.Text = hSupport.ShaftGrout_Offset
        Me.DgroutLabel.Text = CountryLookup.GeneralInfo().Finish

        ' PileInstallMethod is 1-based and is clamped to at least 1 before the shift to a 0-based
        ' index: a stored 0 shows index 0 and a stored 3 shows index 2.
        Dim tempPileInstallMethod As Integer = hSupport.PileInstallMethod
        tempPileInstallMethod = Max(tempPileInstallMethod, 1)
        Me.PileTypeCombo.SelectedIndex = tempPileInstallMethod - 1
        Me.MethodComboBox.SelectedIndex = hSupport.PrecastTypeDriven


        Me.UseBellCheckBox.Checked = hSupport.UseBelledCaisson

        '----------------------
        'Pile Forces Comparison
        '----------------------

        If HelX.frcCOMPARISON Is Nothing Then
            ' Without comparison forces the results tab is removed from the tab control entirely.
            Me.MainTabControl.TabPages.Remove(Me.ResultsTabPage)
        Else
            ' The headers are extended with +=, so each call appends another unit suffix to the
            ' existing header text.
            Me.ResultsColumnTwo.HeaderText += TextDecoder.Decode("", 58239) +
                                           CountryLookup.GeneralInfo().Material + TextDecoder.Decode("", 59694)
            Me.ResultsColumnOne.HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Panel +
                                           TextDecoder.Decode("", 59694)
            Me.ResultsColumnThree.HeaderText += TextDecoder.Decode("", 58239) +
                                           CountryLookup.GeneralInfo().Material + TextDecoder.Decode("", 59694)

            ' One grid row is added per comparison entry, filling columns 0, 1 and 3 and leaving
            ' column 2 empty. m_FX_mainPile and m_FXcomp are read at the same index, so they need
            ' at least as many elements as frcCOMPARISON.
            For i As Integer = 0 To HelX.frcCOMPARISON.GetUpperBound(0)
                Me.ResultsGrid.Rows.Add()
                Me.ResultsGrid.Item(0, i).Value = Round(HelX.frcCOMPARISON(i), 2)
                Me.ResultsGrid.Item(1, i).Value = Round(HelX.m_FX_mainPile(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Me.ResultsGrid.Item(3, i).Value = Round(HelX.m_FXcomp(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            Next

        End If

        ' Editing is marked live again before the read-only result grids and plots are filled.
        IsDirty = True

        ' The outer Try swallows any failure in the result section or in the combo selections
        ' below it. Everything after the failing line is then skipped without notice.
        Try
            If HelX.ResultsExist IsNot Nothing Then
                ' Result grids are filled only when results exist for this support index. The
                ' combo selections after this block still run.
                If HelX.ResultsExist(anIndex) = True Then

                    Try
                        ' The P-Y response grid shows P rounded to RoundingDigits and y rounded to
                        ' DisplacementDigits. The same arrays are then plotted as one black curve
                        ' with the Y axis reversed.
                        If HelX.PYresponse(anIndex).y IsNot Nothing Then

                            For i As Integer = 0 To HelX.PYresponse(anIndex).y.GetUpperBound(0)
                                Me.CorrelationGrid2.Rows.Add()
                                Me.CorrelationGrid2.Item(0, i).Value = Round(HelX.PYresponse(anIndex).P(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                                Me.CorrelationGrid2.Item(1, i).Value = Round(HelX.PYresponse(anIndex).y(i), CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                            Next

                            Dim gcurve As New correlationControl.GraphCurve(TextDecoder.Decode("", 63488), Color.Black, HelX.PYresponse(anIndex).P, HelX.PYresponse(anIndex).y)
                            Me.CorrelationPicker2.addCurve(gcurve, True)
                            Me.CorrelationPicker2.showPanel(False)
                            Me.CorrelationPicker2.GraphControl.GraphPane.YAxis.Scale.IsReverse = True
                        End If
                        ' The unit suffixes are appended even when y is Nothing, because these
                        ' lines sit outside the If but inside the inner Try.
                        Me.CorrelationGrid2.Columns.Item(0).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode("", 59694)
                        Me.CorrelationGrid2.Columns.Item(1).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Finish + TextDecoder.Decode("", 59694)
                    Catch ex As Exception
                    End Try

                    'LOAD_3 Data

                    Try
                        ' The lateral P-Y table holds DX, Fx and M per point in columns 0, 1 and
                        ' 3, each with its own digit setting. The curve is then drawn on
                        ' SecondCorrelationPicker.
                        If HelX.LateralPY(anIndex).PY IsNot Nothing Then

                            For i As Integer = 0 To HelX.LateralPY(anIndex).PY.GetUpperBound(0)
                                Me.SecondCorrelationGrid.Rows.Add()
                                Me.SecondCorrelationGrid.Item(0, i).Value = Round(HelX.LateralPY(anIndex).PY(i).DX, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                                Me.SecondCorrelationGrid.Item(1, i).Value = Round(HelX.LateralPY(anIndex).PY(i).Fx, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                                Me.SecondCorrelationGrid.Item(3, i).Value = Round(HelX.LateralPY(anIndex).PY(i).M, CountryLookup.Project3D.GeneralInfo.MomentDigits)
                            Next

                            Me.SecondCorrelationGrid.Columns.Item(0).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Finish + TextDecoder.Decode("", 59694)
                            Me.SecondCorrelationGrid.Columns.Item(1).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode("", 59694)
                            Me.SecondCorrelationGrid.Columns.Item(3).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Packaging + TextDecoder.Decode("", 59694)

                            HelX.UpdateCorrelationControlPYlateral(HelX.LateralPY(anIndex),
                                                                   Me.SecondCorrelationPicker,
                                                                   anIndex)
                            ' A load-test overlay is drawn only when load-test records exist and
                            ' the stage's LoadTestIndex lies within 0..upper bound. The stage is
                            ' looked up through SelectedLoadCase, not RowCount.
                            If CountryLookup.LoadTestRecordsLat IsNot Nothing Then
                                If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(anIndex).LoadTestIndex >= 0 Then
                                    If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(anIndex).LoadTestIndex <= CountryLookup.LoadTestRecordsLat.GetUpperBound(0) Then
                                        CountryLookup.LoadTestRecordsLat(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(anIndex).LoadTestIndex).UpdateCorrelationControlPYlateral(Me.SecondCorrelationPicker, anIndex)
                                    End If
                                End If
                            End If


                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' The YY direction repeats the lateral P-Y fill into ValueGrid and
                        ' CorrelationPicker3, with no load-test overlay.
                        If HelX.LateralPY_YY(anIndex).PY IsNot Nothing Then

                            For i As Integer = 0 To HelX.LateralPY_YY(anIndex).PY.GetUpperBound(0)
                                Me.ValueGrid.Rows.Add()
                                Me.ValueGrid.Item(0, i).Value = Round(HelX.LateralPY_YY(anIndex).PY(i).DX, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                                Me.ValueGrid.Item(1, i).Value = Round(HelX.LateralPY_YY(anIndex).PY(i).Fx, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                                Me.ValueGrid.Item(3, i).Value = Round(HelX.LateralPY_YY(anIndex).PY(i).M, CountryLookup.Project3D.GeneralInfo.MomentDigits)
                            Next


                            Me.ValueGrid.Columns.Item(0).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Finish + TextDecoder.Decode("", 59694)
                            Me.ValueGrid.Columns.Item(1).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Material + TextDecoder.Decode("", 59694)
                            Me.ValueGrid.Columns.Item(3).HeaderText += TextDecoder.Decode("", 58239) + CountryLookup.GeneralInfo().Packaging + TextDecoder.Decode("", 59694)

                            HelX.UpdateCorrelationControlPYlateral(HelX.LateralPY_YY(anIndex),
                                                                   Me.CorrelationPicker3,
                                                                   anIndex)


                        End If
                    Catch ex As Exception
                    End Try

                    ' And does not short-circuit, so IsHelical() and the ModelType lookup are both
                    ' evaluated. The template list is cleared and refilled with one numbered entry
                    ' per plate configuration of the selected anchor, counting from 1.
                    If hSupport.IsHelical() And CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ModelType = 1 Then

                        Me.ResultsGroup2.Enabled = True
                        Me.TemplateComboBox.Items.Clear()
                        For i As Integer = 1 To CountryLookup.HelicalAnchors(hSupport.Index).HelicalPlateConfigs.Count


                            Me.TemplateComboBox.Items.Add(TextDecoder.Decode("", 63573) + CStr(i))


                        Next

                    End If

                End If


            End If

            ' These selections run whether or not results exist, but any out-of-range index throws
            ' into the outer Catch and skips the remaining selections.
            Me.FhwaTipTreatmentBox.SelectedIndex = hSupport.PileTipTreatment

            'Pile Capacity 
            Me.DriveSequenceBox.SelectedIndex = hSupport.DriveSequenceCode
            Me.DriveSequence2Box.SelectedIndex = hSupport.DriveSequence2Code
            Me.DeepFoundationTypeComboBox.SelectedIndex = hSupport.DeepFoundationTypeCode

            Me.BottomCleanOutBox.SelectedIndex = hSupport.BottomCleanOutMethod

            Me.ConcretePlacementBox.SelectedIndex = hSupport.ConcretePlacementMethod

            Me.ExtraBox.SelectedIndex = hSupport.PileTypeDD
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The rows of the chosen grid are rebuilt from hPile.Li, one row per layer: increment, layer
    ''' type, a fixed decoded label and the tamped flag. IsDirty is held False only around the row
    ''' fill.
    ''' </summary>
    Private Sub UpdateDataGridsFromPileType(aType As Integer, ByRef hPile As MOD_Helical.Helical_Pile)

        Select Case aType

            Case 0, 1
                Me.CellGrid.Rows.Clear()

                IsDirty = False
                For i As Integer = 1 To hPile.Li.Count

                    Me.CellGrid.Rows.Add()

                    With Me.CellGrid
                        .Rows(i - 1).Cells(0).Value = hPile.Li(i - 1).Increment

                        ' NonHelicalIndex is used directly as a position in LayerTypeColumn's item
                        ' list. It is clamped only in the stone-column case below.
                        .Rows(i - 1).Cells(1).Value = Me.LayerTypeColumn.Items.Item(hPile.Li(i - 1).NonHelicalIndex)
                        .Rows(i - 1).Cells(3).Value = TextDecoder.Decode("", 62130)
                        .Rows(i - 1).Cells(2).Value = hPile.Li(i - 1).IsTampered
                    End With
                Next
                IsDirty = True

            Case 3
                Me.ScGrid.Rows.Clear()

                IsDirty = False
                For i As Integer = 1 To hPile.Li.Count

                    Me.ScGrid.Rows.Add()

                    ' The index is clamped into 0..Count-1 and written back into the pile's layer,
                    ' so loading the form can change hPile. With 5 sections an index of 7 becomes
                    ' 4 and -2 becomes 0. With no sections, Min gives -1 and Max then lifts it to
                    ' 0.
                    hPile.Li(i - 1).NonHelicalIndex = Min(hPile.Li(i - 1).NonHelicalIndex, CountryLookup.Project3D.StoneColumnSections.Count - 1)
                    hPile.Li(i - 1).NonHelicalIndex = Max(0, hPile.Li(i - 1).NonHelicalIndex)

                    Me.ScGrid.Item(0, i - 1).Value = hPile.Li(i - 1).Increment

                    Me.ScGrid.Item(1, i - 1).Value = Me.LayerSoilColumn.Items.Item(hPile.Li(i - 1).NonHelicalIndex)
                    Me.ScGrid.Item(3, i - 1).Value = TextDecoder.Decode("", 62130)
                    Me.ScGrid.Item(2, i - 1).Value = hPile.Li(i - 1).IsTampered

                Next
                IsDirty = True

        End Select
    End Sub

    ''' <summary>
    ''' Fills the summary labels from the results for one support index. Everything sits inside one
    ''' Try, so a missing array skips the rest silently.
    ''' </summary>
    Private Sub UpdateResults(ByVal hSupport As MOD_Helical.Helical_Pile, ByVal anIndex As Integer,
                              ByRef HelX As MOD_HelicalPileResults.HelicalPileResults)

        ' The Style value is used as the number of rounding digits for the capacity labels.
        Dim i_PL As Integer = CountryLookup.GeneralInfo().Style
        Dim j_PL As Integer = CountryLookup.GeneralInfo().Alignment

        'Profile Analysis Results
        Try


            ' A Nothing ResultsExist throws here, and the Catch then skips the whole update.
            If HelX.ResultsExist(anIndex) = True Then

                Me.LoadLabel09.Text = Round(HelX.Fx(anIndex), 1)
                Me.LoadLabel07.Text = Round(HelX.M(anIndex), 1)
                Me.LoadLabel06.Text = Round(HelX.Flat(anIndex), 1)
                ' This is lateral force per spacing S, for example Flat 12.5 with S 2.5 gives
                ' 5.000. With S at 0 the Double division does not throw.
                Me.SoilLabel06.Text = Round(HelX.Flat(anIndex) / hSupport.S, 3)


                ' All optional labels are hidden first and then re-shown per support type. Type 0
                ' shows the two FS labels, and type 1 shows a group of labels that this method
                ' never hides.
                Me.LoadLabel06.Visible = False
                Me.SoilLabel06.Visible = False
                Me.LoadLabel08.Visible = False
                Me.SoilLabel04.Visible = False
                Me.SoilLabel05.Visible = False
                Me.SoilLabel01.Visible = False
                Me.PlateXmlLabel11.Visible = False
                Me.PlateXmlLabel12.Visible = False


                Select Case hSupport.Type
                    Case 0
                        Me.PlateXmlLabel11.Visible = True
                        Me.PlateXmlLabel12.Visible = True
                    Case 1
                        Me.FactorValueLabel.Visible = True
                        Me.FactorUnitLabel.Visible = True
                        Me.SubtitleLabel.Visible = True
                        Me.TitleLabel2.Visible = True
                        Me.FactorLabel.Visible = True
                        Me.ToleranceNoteLabel.Visible = True
                        Me.SummaryNoteLabel.Visible = True
                        Me.CapacityLabel2.Visible = True
                End Select
                ' FS_ULT sits in its own Try so a missing value leaves the label unchanged without
                ' stopping the remaining labels.
                Try
                    Me.SummaryNoteLabel.Text = Round(HelX.FS_ULT(anIndex), 2)
                Catch ex As Exception

                End Try
                Me.ToleranceLabel.Text = Round(HelX.PallSTR(anIndex), i_PL)
                Me.ToleranceValueLabel.Text = Round(HelX.PultSTR(anIndex), i_PL)
                Me.SettingsLabel04.Text = Round(HelX.QuCompression(anIndex), i_PL)
                Me.SettingsLabel05.Text = Round(HelX.QuTension(anIndex), i_PL)

                Me.PostTensioningLabel05.Text = Round(HelX.Pall(anIndex), i_PL)
                Me.PostTensioningLabel08.Text = Round(HelX.Pult(anIndex), i_PL)
                Me.PlateXmlLabel13.Text = Round(HelX.PallGEO(anIndex), i_PL)
                Me.PlateXmlLabel17.Text = Round(HelX.PultGEO(anIndex), i_PL)

                Me.PlateXmlLabel04.Text = Round(HelX.QStatic(anIndex), i_PL)
                Me.PlateXmlLabel08.Text = Round(HelX.QLimit(anIndex), i_PL)


                Try
                    Me.PlateXmlLabel11.Text = Round(HelX.FS_GEO(anIndex), 2)
                Catch ex As Exception

                End Try


                Try

                    ' The label shows the governing stress ratio, the larger of the two checks:
                    ' 0.82 and 0.91 show 0.91.
                    Me.PostTensioningLabel01.Text = Round(Max(HelX.StressCheck(anIndex), HelX.SecondaryStressCheck(anIndex)), 2)

                Catch ex As Exception

                End Try


                If HelX.TopCalculation(anIndex) IsNot Nothing Then
                    Me.PlateXmlLabel10.Text = HelX.TopCalculation(anIndex)
                End If
                If HelX.BottomCalculation(anIndex) IsNot Nothing Then
                    Me.SummaryUnitLabel.Text = HelX.BottomCalculation(anIndex)
                End If


                ' Ztot is rounded to 15 digits, the most Math.Round accepts. The same rounded
                ' value turns the label red above 2.0.
                Me.SummaryLabel.Text = Round(HelX.Ztot(anIndex), 15)
                Me.ResultValueLabel.Text = Round(HelX.TlossProtect(anIndex), 3)


                Me.ResultGroup.Visible = True
                If hSupport.ProtectionType = 0 Then
                    Me.ResultPanel2.Visible = True

                    ' This check applies only for protection type 0. The loss label turns red when
                    ' the galvanize thickness does not exceed the computed loss: 0.086 against
                    ' 0.090 turns it red. It is never reset to another colour here.
                    If Round(hSupport.Tgalvanize, 3) <= Round(HelX.TlossProtect(anIndex), 3) Then
                        Me.ResultValueLabel.ForeColor = Color.Red
                    End If

                Else
                    Me.ResultPanel2.Visible = False
                End If

                If Round(HelX.Ztot(anIndex), 15) > 2.0 Then
                    Me.SummaryLabel.ForeColor = Color.Red

                End If


                Me.PlateXmlLabel02.Text = Round(HelX.ImpactEnergy, CountryLookup.Project3D.GeneralInfo.MomentDigits)
                Me.TableNoteLabel.Text = Round(HelX.ToePenetration(anIndex), 2)

                ' One row is appended per plate, labelled with a decoded prefix and the 1-based
                ' plate number. The grid is not cleared first, so repeated calls add more rows.
                For i As Integer = 0 To HelX.MyPlates.GetUpperBound(0)
                    Me.PlateXmlGrid.Rows.Add()
                    Me.PlateXmlGrid.Rows(i).HeaderCell.Value = i + 1
                    Me.PlateXmlGrid.Item(0, i).Value = TextDecoder.Decode("", 62622) + CStr(i + 1)
                Next
                Me.PlateXmlGrid.RowHeadersVisible = False
                Me.PlateXmlGrid.Visible = True

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raises an exception with a decoded message for each failed check, and the Validating
    ''' handlers turn that into an error icon and cancel the focus change. The first check reads a
    ''' member of the Text string by a decoded name through late binding and rejects when it yields
    ''' 0.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal aControl As Object)

        If CallByName(aControl.Text, TextDecoder.Decode("", 58684), CallType.Get) = 0 Then
            Throw New Exception(TextDecoder.Decode("", 60674))
        End If

        ' Text must pass IsNumeric before the sign check, so non-numeric text never reaches CLng.
        Dim el As Boolean = IsNumeric(CStr(aControl.Text))
        If el = False Then
            Throw New Exception(TextDecoder.Decode("", 59480))
        End If

        If el Then
            ' CLng rounds before comparing, so only values that round below zero are rejected:
            ' "-0.4" becomes 0 and passes, and "0" passes too.
            If CLng(aControl.Text) < 0 Then
                Throw New Exception(TextDecoder.Decode("", 61126))
            End If
        End If


    End Sub


#End Region

End Class
