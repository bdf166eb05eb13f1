Imports CountryLookup

Partial Public Class FRM_ModSupport
    Inherits Form

    ''' <summary>
    ''' Handler for the nonlinear checkbox. The checked and unchecked branches are mirror images:
    ''' each sets KUnitTextBox, ElplTextBox, KeyInputTwo and the material checkbox's visibility to
    ''' the flag of constant key 0 or key 1, with the keys swapped between branches. The final block
    ''' then shows or hides seven label, combo and text controls together from NonLinearEnabled.
    ''' </summary>
    Private Sub CHK_NonLinear_CheckedChanged(sender As Object, e As EventArgs) Handles NonLinearCheckBox.CheckedChanged
        ' This starting value is what the final visibility block uses when the nonlinear box is
        ' unchecked, because only the checked branch reassigns NonLinearEnabled.
        Dim NonLinearEnabled As Boolean = CBool(NumericConstants.GetInt(1))

        If NonLinearCheckBox.Checked Then
            KUnitTextBox.Enabled = CBool(NumericConstants.GetInt(0))
            ElplTextBox.Enabled = CBool(NumericConstants.GetInt(0))
            KeyInputTwo.Enabled = CBool(NumericConstants.GetInt(1))

            ElplUseMaterialCheckBox.Visible = CBool(NumericConstants.GetInt(0))
            ' When nonlinear is on, the material checkbox decides which group is shown: checked
            ' gives the key-0 flag and unchecked gives the key-1 flag.
            If ElplUseMaterialCheckBox.Checked Then
                NonLinearEnabled = CBool(NumericConstants.GetInt(0))
            Else
                NonLinearEnabled = CBool(NumericConstants.GetInt(1))
            End If

            ' ActiveGroupBox is touched only when ModeSelector is at constant key 16. In every
            ' other mode it keeps whatever enabled state it already had.
            If ModeSelector.SelectedIndex = NumericConstants.GetInt(16) Then
                ActiveGroupBox.Enabled = CBool(NumericConstants.GetInt(0))
            End If
        Else
            ElplUseMaterialCheckBox.Visible = CBool(NumericConstants.GetInt(1))
            KeyInputTwo.Enabled = CBool(NumericConstants.GetInt(0))
            KUnitTextBox.Enabled = CBool(NumericConstants.GetInt(1))
            ElplTextBox.Enabled = CBool(NumericConstants.GetInt(1))
            If ModeSelector.SelectedIndex = NumericConstants.GetInt(16) Then
                ActiveGroupBox.Enabled = CBool(NumericConstants.GetInt(1))
            End If
        End If

        KLabel.Visible = NonLinearEnabled
        FieldLabel03.Visible = NonLinearEnabled
        FieldLabel01.Visible = NonLinearEnabled
        FieldLabel02.Visible = NonLinearEnabled
        ElplMatIndexComboBox.Visible = NonLinearEnabled
        MatTypeComboBox.Visible = NonLinearEnabled
        KTextBox.Visible = NonLinearEnabled

    End Sub

    ''' <summary>
    ''' Rebuilds IndexComboBox for the support type chosen in ModeSelector. Each case clamps the
    ''' requested index into the range of one project collection, may construct the matching editor
    ''' form, refills the combo with the collection's names starting at constant key 1, and stores
    ''' the chosen position in _modeIndex. Exceptions from the rebuild are swallowed, and the status
    ''' label is refreshed in a separate Try so it still runs after a failed rebuild.
    ''' </summary>
    Private Sub RBTN_EditSection_Click(sender As Object, e As EventArgs) Handles EditButton.Click
        Try
            Dim CurrentIndex As Integer = IndexComboBox.SelectedIndex
            ' SelectedIndex is -1 when nothing is selected. Math.Max lifts it to the key-1 floor
            ' before each case caps it from above with Math.Min.
            CurrentIndex = Math.Max(CurrentIndex, NumericConstants.GetInt(1))

            ' Modes not listed here, such as 4 and 5, fall through with no change to the combo or
            ' to _modeIndex.
            Select Case ModeSelector.SelectedIndex
                Case 0
                    'tieback or helical pile
                    If CodeTables.IsPileCheckEnabled = CBool(NumericConstants.GetInt(1)) Or Me.IsHelicalCheckBox.Checked = CBool(NumericConstants.GetInt(1)) Then
                        ' GetUpperBound takes a dimension number, here the one given by constant
                        ' key 1. That same bound caps the index and ends the fill loop.
                        CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Slots.GetUpperBound(NumericConstants.GetInt(1)))
                        ' The tieback editor takes the stage, the section and the clamped slot
                        ' index, in that order.
                        Dim pl As New FRM_Tiebacks(_stage, _sectionIndex, CurrentIndex)
                        ' Clearing the items also drops the current selection, so every case
                        ' reselects an entry after it refills the list.
                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Slots.GetUpperBound(NumericConstants.GetInt(1))
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Slots(i).Name)
                        Next i
                        If CurrentIndex <= CountryLookup.Project3D.Slots.GetUpperBound(NumericConstants.GetInt(1)) Then
                            _modeIndex = CurrentIndex
                            ' Setting SelectedIndex can raise SelectedValueChanged, which runs
                            ' CBX_Index_SelectionCommitted and so UpdateStatusParatie before this
                            ' method reaches its own call.
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    Else
                        ' This branch is taken when neither the pile-check flag nor the helical
                        ' checkbox matches the key-1 flag. It lists ExtraSettings instead of
                        ' Slots.
                        CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.ExtraSettings.GetUpperBound(NumericConstants.GetInt(1)))
                        ' FRM_Helical takes the index first and the section second, the reverse of
                        ' the argument order used for FRM_Tiebacks.
                        Dim ps As New FRM_Helical(CurrentIndex, _sectionIndex)
                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.ExtraSettings.GetUpperBound(NumericConstants.GetInt(1))
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.ExtraSettings(i).Name)
                        Next i
                        If CurrentIndex <= CountryLookup.Project3D.ExtraSettings.GetUpperBound(NumericConstants.GetInt(1)) Then
                            _modeIndex = CurrentIndex
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    End If

                ' Modes 1 and 2 share one handling. SectionTypeCombo then picks the list: Corners
                ' for W/I profiles, Hangers for channels and Stiffeners for tubulars. Any other
                ' section type leaves the combo as it was.
                Case 1, 2
                    Select Case SectionTypeCombo.SelectedIndex
                        Case 0  ' W or I profile 
                            ' These collections are bounded by Count minus constant key 0 rather
                            ' than by GetUpperBound. Items are read from key 1 up to that bound.
                            CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Corners.Count - NumericConstants.GetInt(0))

                            IndexComboBox.Items.Clear()
                            For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Corners.Count - NumericConstants.GetInt(0)
                                Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Corners.Item(i).name)
                            Next i
                            If CurrentIndex <= CountryLookup.Project3D.Corners.Count - NumericConstants.GetInt(0) Then
                                _modeIndex = CurrentIndex
                                IndexComboBox.SelectedIndex = _modeIndex
                            Else
                                _modeIndex = NumericConstants.GetInt(1)
                                IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                            End If

                        Case 1  ' Channel Profile 

                            CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Hangers.Count - NumericConstants.GetInt(0))
                            Me.IndexComboBox.Items.Clear()
                            For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Hangers.Count - NumericConstants.GetInt(0)
                                Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Hangers.Item(i).Name)
                            Next i
                            If CurrentIndex <= CountryLookup.Project3D.Hangers.Count - NumericConstants.GetInt(0) Then
                                _modeIndex = CurrentIndex
                                IndexComboBox.SelectedIndex = _modeIndex
                            Else
                                _modeIndex = NumericConstants.GetInt(1)
                                IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                            End If


                        Case 2  ' Tubulares    

                            CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0))
                            IndexComboBox.Items.Clear()
                            For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0)
                                Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Stiffeners.Item(i).Name)
                            Next i
                            If CurrentIndex <= CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0) Then
                                _modeIndex = CurrentIndex
                                IndexComboBox.SelectedIndex = _modeIndex
                            Else
                                _modeIndex = NumericConstants.GetInt(1)
                                IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                            End If

                    End Select

                Case 3
                    'slab
                    CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Slabs.GetUpperBound(NumericConstants.GetInt(1)))
                    IndexComboBox.Items.Clear()
                    For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Slabs.GetUpperBound(NumericConstants.GetInt(1))
                        Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Slabs(i).Name)
                    Next i
                    If CurrentIndex <= CountryLookup.Project3D.Slabs.GetUpperBound(NumericConstants.GetInt(1)) Then
                        _modeIndex = CurrentIndex
                        IndexComboBox.SelectedIndex = _modeIndex
                    Else
                        _modeIndex = NumericConstants.GetInt(1)
                        IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                    End If


                Case 6 'waler
                    ' Walers are listed from BeamDesignHelpers.Entries rather than from a
                    ' collection on the project.
                    CurrentIndex = Math.Min(CurrentIndex, BeamDesignHelpers.Entries.Count - NumericConstants.GetInt(0))
                    Dim waleSection As Object
                    ' The list is rebuilt only when UseFEM equals the key-0 flag. Otherwise the
                    ' combo keeps its old items and _modeIndex is unchanged.
                    If waleSection.UseFEM = CBool(NumericConstants.GetInt(0)) Then

                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To BeamDesignHelpers.Entries.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(BeamDesignHelpers.Entries(i).Name)
                        Next i
                        If CurrentIndex <= BeamDesignHelpers.Entries.Count - NumericConstants.GetInt(0) Then
                            ' Only this case applies the key-1 floor a second time when it stores
                            ' _modeIndex.
                            _modeIndex = Math.Max(CurrentIndex, NumericConstants.GetInt(1))
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    End If

                Case 7 'concrete
                    ' For concrete, FRM_ConcreteSectionsNew is built with constant key 0 and the
                    ' clamped index, and each list entry's name comes from ReturnToParentName
                    ' instead of a Name property.
                    CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.NonHelicalSections.Count - NumericConstants.GetInt(0))
                    Dim l As New FRM_ConcreteSectionsNew(NumericConstants.GetInt(0), CurrentIndex)
                    IndexComboBox.Items.Clear()
                    For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.NonHelicalSections.Count - NumericConstants.GetInt(0)
                        Me.IndexComboBox.Items.Add(CountryLookup.Project3D.NonHelicalSections.Item(i).ReturnToParentName())
                    Next i
                    If CurrentIndex <= CountryLookup.Project3D.NonHelicalSections.Count - NumericConstants.GetInt(0) Then
                        _modeIndex = CurrentIndex
                        IndexComboBox.SelectedIndex = _modeIndex
                    Else
                        _modeIndex = NumericConstants.GetInt(1)
                        IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                    End If

                Case 8 'masonry
                    CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.MasonrySectionList.Count - NumericConstants.GetInt(0))
                    Dim masonrySection As Object
                    ' Masonry rebuilds the list only when UseFEM is True, the reverse of the test
                    ' used for walers.
                    If masonrySection.UseFEM Then

                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.MasonrySectionList.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.MasonrySectionList.Item(i).Name)
                        Next i
                        If CurrentIndex <= CountryLookup.Project3D.MasonrySectionList.Count - NumericConstants.GetInt(0) Then
                            _modeIndex = CurrentIndex
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    End If

                Case 9 'timber
                    ' Timber reads the Stiffeners collection, the same one the tubular profile
                    ' case lists.
                    CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0))
                    Dim timberSection As Object
                    If timberSection.UseFEM Then

                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Stiffeners.Item(i).Name)
                        Next i
                        If CurrentIndex <= CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0) Then
                            _modeIndex = CurrentIndex
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    End If

                Case 10 'geotextile

                    CurrentIndex = Math.Min(CurrentIndex, CountryLookup.Project3D.GeoTextiles.Count - NumericConstants.GetInt(0))

                    ' The geotextile editor takes constant key 1, the currently selected load case
                    ' and the clamped index.
                    Dim l As New FRM_Geotextiles(NumericConstants.GetInt(1), UnitConversions.SelectedLoadCase, CurrentIndex)
                    ' The list is refreshed only when GetValues returns True. A False result
                    ' leaves the combo and _modeIndex untouched.
                    If l.GetValues Then
                        IndexComboBox.Items.Clear()
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.GeoTextiles.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.GeoTextiles.Item(i).Name)
                        Next i
                        If CurrentIndex <= CountryLookup.Project3D.GeoTextiles.Count - NumericConstants.GetInt(0) Then
                            _modeIndex = CurrentIndex
                            IndexComboBox.SelectedIndex = _modeIndex
                        Else
                            _modeIndex = NumericConstants.GetInt(1)
                            IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
                        End If
                    End If

            End Select
        Catch ex As Exception
        End Try
        Try
            UpdateStatusParatie()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CBX_MatType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MatTypeComboBox.SelectedValueChanged
        ' Refills the material combo from the four project material collections, filtered by the
        ' chosen type index.
        MaterialRoutines.UpdateMaterialListFrom4Types(Me.ElplMatIndexComboBox, Me.MatTypeComboBox.SelectedIndex, CountryLookup.Project3D.Steel, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.StructuralMaterials)
        ' Selecting the key-1 entry raises SelectedIndexChanged on the material combo, so
        ' _matIndex is updated through CBX_ELPL_MatIndex_SelectedIndexChanged.
        ElplMatIndexComboBox.SelectedIndex = NumericConstants.GetInt(1)
    End Sub

    ''' <summary>
    ''' Decides which stiffness inputs apply when the material checkbox changes. If the nonlinear
    ''' box is unchecked, the material box is ignored and the key-1 flag is used.
    ''' </summary>
    Private Sub CHK_ELPL_UseMaterial_CheckedChanged(sender As Object, e As EventArgs) Handles ElplUseMaterialCheckBox.CheckedChanged
        Dim rbtnNonlinear As Boolean
        If Me.NonLinearCheckBox.Checked Then
            rbtnNonlinear = Me.ElplUseMaterialCheckBox.Checked
        Else
            rbtnNonlinear = CBool(NumericConstants.GetInt(1))
        End If
        Dim NonlinEnabled As Boolean
        ' NonlinEnabled maps True to the key-1 flag and False to the key-0 flag. It drives the key
        ' inputs and the footer panel, while the seven material and label controls follow
        ' rbtnNonlinear directly.
        If rbtnNonlinear Then
            NonlinEnabled = CBool(NumericConstants.GetInt(1))
        Else
            NonlinEnabled = CBool(NumericConstants.GetInt(0))
        End If
        Me.KeyInputOne.Enabled = NonlinEnabled
        Me.KeyInputTwo.Enabled = NonlinEnabled
        Me.FooterPanel.Visible = NonlinEnabled
        Me.KLabel.Visible = rbtnNonlinear
        Me.FieldLabel03.Visible = rbtnNonlinear
        Me.FieldLabel01.Visible = rbtnNonlinear
        Me.FieldLabel02.Visible = rbtnNonlinear
        Me.ElplMatIndexComboBox.Visible = rbtnNonlinear
        Me.MatTypeComboBox.Visible = rbtnNonlinear
        Me.KTextBox.Visible = rbtnNonlinear
        ' KTextBox is the only one of these controls whose Enabled state is also tied to
        ' rbtnNonlinear, not just its visibility.
        Me.KTextBox.Enabled = rbtnNonlinear
    End Sub

    Private Sub CBX_ELPL_MatIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ElplMatIndexComboBox.SelectedIndexChanged
        ' The floor at key 1 keeps -1 from an empty or cleared combo out of _matIndex.
        Me._matIndex = Math.Max(NumericConstants.GetInt(1), Me.ElplMatIndexComboBox.SelectedIndex)
    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Writes the support behaviour description into DetailLabel06, only for design sections that
    ''' use springs. The string comes from the mode index, the index-combo position, the current
    ''' wall index range, the nonlinear checkbox, Slots and Corners.
    ''' </summary>
    Private Sub UpdateStatusParatie()
        If CountryLookup.Project3D.DesignSections(_sectionIndex).UseSprings Then

            Dim SupType As Integer = Me.ModeSelector.SelectedIndex
            Dim SupIndex As Integer = Me.IndexComboBox.SelectedIndex
            ' "?" is never displayed: the label is written only after GetSupportBehaviorString
            ' returns, so a throw leaves the previous text in place.
            Dim SupSt As String = "?"
            Try
                If CountryLookup.Project3D.DesignSections(_sectionIndex).UseSprings Then
                    SupSt = SoilReinforcement.GetSupportBehaviorString(SupType, SupIndex, _currentSettings.WallIndex, _currentSettings.WallIndexEnd, Me.NonLinearCheckBox.Checked, CountryLookup.Project3D.Slots, CountryLookup.Project3D.Corners)

                    ' Tag holds the fixed prefix, so each refresh rebuilds the whole text from Tag
                    ' instead of appending to the old text.
                    Me.DetailLabel06.Text = Me.DetailLabel06.Tag & SupSt

                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' This also fires whenever other handlers set IndexComboBox.SelectedIndex, so the status label
    ''' follows every programmatic reselection as well as user picks.
    ''' </summary>
    Private Sub CBX_Index_SelectionCommitted(sender As Object, e As EventArgs) Handles IndexComboBox.SelectedValueChanged
        Try
            UpdateStatusParatie()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Redraws the correlation chart for one concrete section. It first scales the section's
    ''' AxialLoads and BarDiametersY by divider and plots them as a curve, optionally adds a second
    ''' curve normalised by NeqBod_kN, and then plots either the slab interaction data plus a table
    ''' of support values or a single point from the NM arrays.
    ''' </summary>
    Private Sub UpdateMomentEnv(ByRef SectionM As SectionModule.ConcreteSection, iStage As Integer, ByRef tCurveNM_NM As Double(), ByRef tCurveNM_M As Double(), ByRef Neq_kN As Double, ByRef NeqBod_kN As Double)
        Try
            Me.CorrelationPicker.clearCurves()
        Catch ex As Exception

        End Try

        ' Sized from constant key 15. The one array is reused for every grid row, and only the
        ' slots for keys 0 to 3 are written.
        Dim GridRowText(NumericConstants.GetInt(15) - 1) As String

        Try

            Dim i As Integer

            ' The tCurve and divided arrays get umax + 1 elements, because a VB array bound is the
            ' last index. BarDiametersY is read over the same range, so it must be at least as
            ' long as AxialLoads.
            Dim umax As Integer = SectionM.AxialLoads.GetUpperBound(NumericConstants.GetInt(1))
            Dim tCurve_M(umax) As Double
            Dim tCurve_N(umax) As Double

            Dim Ndivided(umax) As Double
            Dim Mdivided(umax) As Double

            ' divider keeps the key-9 default unless the first curve is built. The slab branch
            ' below scales its data with whichever value divider holds by then.
            Dim divider As Double = NumericConstants.GetDouble(9)
            If umax > NumericConstants.GetInt(1) Then
                ' Each point becomes value × constant / Neq_kN. For example, an axial load of 400
                ' with Neq_kN of 200 is plotted as twice the key-9 constant.
                divider = NumericConstants.GetDouble(9) / Neq_kN

                For i = 0 To umax
                    tCurve_N(i) = SectionM.AxialLoads(i) * divider
                    tCurve_M(i) = SectionM.BarDiametersY(i) * divider
                Next

                ' After the For loop, i equals umax + 1, so the name carries the point count. With
                ' umax = 10, it starts "Ni = 11".
                Dim NCurveName As String = "Ni = " & i & StringResources.Decode("", 58740) & SectionM.Name

                Dim gCurve1 As New correlationControl.GraphCurve(NCurveName, Color.DarkOrange, tCurve_N, tCurve_M)

                Me.CorrelationPicker.addCurve(gCurve1)

                If NeqBod_kN > NumericConstants.GetDouble(9) Then
                    For i = 0 To umax
                        ' This curve divides the already scaled values again, by NeqBod_kN.
                        Ndivided(i) = tCurve_N(i) / NeqBod_kN
                        Mdivided(i) = tCurve_M(i) / NeqBod_kN
                    Next

                    ' The legend shows NeqBod_kN rounded to the number of decimals given by
                    ' constant key 2.
                    Dim NCurveName_eq As String = "Pjedd. " & CStr(Math.Round(NeqBod_kN, NumericConstants.GetInt(2)))

                    Dim gCurve4 As New correlationControl.GraphCurve(NCurveName_eq, Color.Red, Ndivided, Mdivided)

                    Me.CorrelationPicker.addCurve(gCurve4)

                End If

            End If

            ' The slab path needs more NM points than the key-1 threshold. Otherwise only a single
            ' point is plotted from the else branch.
            If tCurveNM_NM.GetUpperBound(NumericConstants.GetInt(1)) > NumericConstants.GetInt(1) Then
                Dim tCurveSlab_N(tCurveNM_NM.GetUpperBound(NumericConstants.GetInt(1))) As Double
                Dim tCurveSlab_M(tCurveNM_NM.GetUpperBound(NumericConstants.GetInt(1))) As Double

                For i = 0 To tCurveNM_NM.GetUpperBound(NumericConstants.GetInt(1))
                    tCurveSlab_N(i) = tCurveNM_NM(i) * divider
                    tCurveSlab_M(i) = tCurveNM_M(i) * divider
                Next

                ' This curve passes M as the first series and N as the second, the reverse of the
                ' order used for gCurve1.
                Me.CorrelationPicker.addCurve(New correlationControl.GraphCurve(" i.f. = ", Color.Black, tCurveSlab_M, tCurveSlab_N), CBool(NumericConstants.GetInt(0)))

                Dim SupportLeft As Double()
                Dim SupportRight As Double()
                Dim SupportCentre As Double()

                Dim SupportLeftSpan As Double()
                Dim SupportRightSpan As Double()
                Dim SupportCentreSpan As Double()

                Dim Loading As Double = NumericConstants.GetDouble(9)
                Dim VerticalSpacing As Double = NumericConstants.GetDouble(9)


                ' The six support arrays are declared without values and are read only after this
                ' call, so it must supply them. Otherwise the GetUpperBound below throws and the
                ' Catch skips the rest of the chart and table.
                SummaryTableBuilder.DetermineSlabSupportCombinations(Me._currentSettings, Me._stage, SupportLeft, SupportRight, SupportCentre, SupportLeftSpan, SupportRightSpan, SupportCentreSpan, Loading,
                                                    VerticalSpacing, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseFE())

                ' The headers are extended with &= rather than replaced, so each pass through this
                ' branch adds another bracketed unit suffix to those columns.
                ModGrid.Columns(NumericConstants.GetInt(1)).HeaderText &= " [ " & MOD_3D_Project.Project3D.GeneralInfo.Coating & " ]"
                ModGrid.Columns(NumericConstants.GetInt(0)).HeaderText &= " [ " & MOD_3D_Project.Project3D.GeneralInfo.Panel & " ]"
                ModGrid.Columns(NumericConstants.GetInt(3)).HeaderText &= " [ " & MOD_3D_Project.Project3D.GeneralInfo.Coating & " ]"

                Dim SlabSection As New StressCheckHelpers.SlabStressChecker
                Dim uSlab As Integer = SupportLeft.GetUpperBound(NumericConstants.GetInt(1))

                Dim NCurveSlab(uSlab) As Double
                Dim MCurveSlab(uSlab) As Double
                Dim VCurveSlab(uSlab) As Double

                ' The checker fills the N, M and V curves for the slab at _currentSettings.Index
                ' from the left support values and their spans. Only VCurveSlab is used below.
                SlabSection.UltimateMoments_STRChecksStageMultiplePoints(CountryLookup.Project3D.Slabs(_currentSettings.Index), CBool(NumericConstants.GetInt(0)), SupportLeft, SupportLeftSpan, NCurveSlab, MCurveSlab, VCurveSlab)

                ' One grid row is written per left-support point. SupportRight is read at the same
                ' index, so it must be at least as long as SupportLeft.
                For i = 0 To SupportLeft.GetUpperBound(NumericConstants.GetInt(1))
                    GridRowText(NumericConstants.GetInt(1)) = CStr(Math.Round(SupportLeft(i), MOD_3D_Project.Project3D.GeneralInfo.RoundingDigits))
                    GridRowText(NumericConstants.GetInt(0)) = CStr(Math.Round(SupportLeftSpan(i), MOD_3D_Project.Project3D.GeneralInfo.LengthRoundingDigits))
                    GridRowText(NumericConstants.GetInt(3)) = CStr(Math.Round(SupportRight(i), MOD_3D_Project.Project3D.GeneralInfo.RoundingDigits))

                    GridRowText(NumericConstants.GetInt(2)) = CStr(Math.Round(VCurveSlab(i), NumericConstants.GetInt(2)))

                    ModGrid.Rows.Add(GridRowText)
                    ' Labels the header cell of the row just added with its point index.
                    ModGrid.Rows(ModGrid.Rows.Count - NumericConstants.GetInt(0)).HeaderCell.Value = i.ToString
                Next

                ModGrid.Visible = CBool(NumericConstants.GetInt(0))
                ModGrid.ReadOnly = CBool(NumericConstants.GetInt(1))

                ' The raw span and support arrays go straight to the ZedGraph pane, bypassing
                ' addCurve. The symbol type is cast from constant key 0.
                Me.CorrelationPicker.GraphControl.GraphPane.AddCurve(" " & CStr(Me._stage) & " ]", SupportLeftSpan, SupportLeft, Color.Blue, CType(NumericConstants.GetInt(0), ZedGraph.SymbolType))
            Else
                ' Both arrays are sized from constant key 3. Only the slot at key 0 is set, and
                ' the remaining elements stay zero.
                Dim N(NumericConstants.GetInt(3) - 1) As Double
                Dim M(NumericConstants.GetInt(3) - 1) As Double

                ' The values are taken crosswise: N gets the moment-array entry and M gets the
                ' NM-array entry, both at index key 1.
                N(NumericConstants.GetInt(0)) = tCurveNM_M(NumericConstants.GetInt(1))
                M(NumericConstants.GetInt(0)) = tCurveNM_NM(NumericConstants.GetInt(1))

                Me.CorrelationPicker.addCurve(New correlationControl.GraphCurve(" ", Color.Black, N, M), CBool(NumericConstants.GetInt(0)))
            End If

            Me.CorrelationPicker.showCheckShowMarkers(CBool(NumericConstants.GetInt(0)))

        Catch ex As Exception

        End Try
        ' SymbolSize and Invalidate sit outside the Try, so the chart is still resized and
        ' repainted after a failure part-way through.
        Me.CorrelationPicker.SymbolSize = NumericConstants.GetInt(16)
        Me.CorrelationPicker.Invalidate()
    End Sub

    Private Sub BTN_SlabPin_Click(sender As Object, e As EventArgs) Handles PinButton.Click
        ' Pin resets the depth to zero, while Fix sets it to constant key 45.
        Me.DepthNumericUpDown.Value = 0
    End Sub

    Private Sub BTN_SlabFix_Click(sender As Object, e As EventArgs) Handles FixButton.Click
        Me.DepthNumericUpDown.Value = NumericConstants.GetInt(45)
    End Sub

    ''' <summary>
    ''' Wired to Click, not CheckedChanged. With AutoCheck on, a CheckBox has already toggled
    ''' Checked when Click is raised, so the new state is read here.
    ''' </summary>
    Private Sub CHK_IsHelical_CheckedChanged(sender As Object, e As EventArgs) Handles IsHelicalCheckBox.Click
        Try
            If Me.ModeSelector.SelectedIndex = 0 Then
                IndexComboBox.Items.Clear()
                ' Only mode 0 repopulates the list. The helical-plus-pile-check case lists
                ' ExtraSettings and selects key 1, while the Slots branch leaves no selection, so
                ' the status label is not refreshed from here.
                If (Me.IsHelicalCheckBox.Checked = True And CodeTables.IsPileCheckEnabled) Then
                    For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.ExtraSettings.GetUpperBound(NumericConstants.GetInt(1))
                        Me.IndexComboBox.Items.Add(CountryLookup.Project3D.ExtraSettings(i).Name)
                    Next i
                    IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)

                Else
                    For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Slots.GetUpperBound(NumericConstants.GetInt(1))
                        Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Slots(i).Name)
                    Next i
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CBX_SectionType_SelectedIndex(sender As Object, e As EventArgs) Handles SectionTypeCombo.SelectedIndexChanged
        Try
            ' Runs only for modes keyed 0 or 3. The section type decides the list: Hangers at key
            ' 0, Stiffeners at key 3, and Corners for anything else. The Corners branch sets no
            ' selection.
            If Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(0) Or Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(3) Then
                IndexComboBox.Items.Clear()
                Select Case Me.SectionTypeCombo.SelectedIndex
                    Case NumericConstants.GetInt(0)  ' Channel
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Hangers.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Hangers.Item(i).Name)
                        Next i
                        IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)

                    Case NumericConstants.GetInt(3) ' tubulares   
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Stiffeners.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Stiffeners.Item(i).Name)
                        Next i
                        IndexComboBox.SelectedIndex = NumericConstants.GetInt(1)

                    Case Else
                        'I section
                        For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.Corners.Count - NumericConstants.GetInt(0)
                            Me.IndexComboBox.Items.Add(CountryLookup.Project3D.Corners.Item(i).name)
                        Next i

                End Select

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_SlaveNo_Click(sender As Object, e As EventArgs) Handles SlaveNoButton1.Click, SlaveNoButton2.Click
        ' Both slave buttons share this handler. Checked is read late-bound from sender, so any
        ' sender without a Checked property throws at run time.
        Dim bc As Boolean = sender.Checked
        SlaveCheckBox.Checked = bc
    End Sub

    ''' <summary>
    ''' The checkbox shows and enables the type selector and the two panels. The current mode index
    ''' separately decides whether the depth box, the mode dropdown, the nonlinear box, the pin box
    ''' and the helical box are shown.
    ''' </summary>
    Private Sub CHK_ChangeType_CheckedChanged(sender As Object, e As EventArgs) Handles ChangeTypeCheckBox.CheckedChanged

        Me.ModeSelector.Visible = Me.ChangeTypeCheckBox.Checked
        Me.ModeSelector.Enabled = Me.ChangeTypeCheckBox.Checked

        If (Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(2)) Then

            Me.DepthNumericUpDown.Visible = CBool(NumericConstants.GetInt(0))
            Me.ModeDropDown.Visible = CBool(NumericConstants.GetInt(0))

        Else

            Me.DepthNumericUpDown.Visible = CBool(NumericConstants.GetInt(1))
            Me.ModeDropDown.Visible = CBool(NumericConstants.GetInt(1))
        End If

        If (Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(16)) Then
            Me.NonLinearCheckBox.Visible = CBool(NumericConstants.GetInt(0))
        Else
            Me.NonLinearCheckBox.Visible = CBool(NumericConstants.GetInt(1))
        End If

        If Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(0) Or Me.ModeSelector.SelectedIndex = NumericConstants.GetInt(3) Then
            Me.PinCheckBox.Visible = CBool(NumericConstants.GetInt(0))
        Else
            Me.PinCheckBox.Visible = CBool(NumericConstants.GetInt(1))
        End If
        If Me.ModeSelector.SelectedIndex = 0 Then

            Me.IsHelicalCheckBox.Visible = CBool(NumericConstants.GetInt(0))
        Else
            Me.IsHelicalCheckBox.Visible = CBool(NumericConstants.GetInt(1))
        End If

        Me.OptionsPanel.Visible = Me.ChangeTypeCheckBox.Checked
        Me.ActionPanel.Visible = Me.ChangeTypeCheckBox.Checked

    End Sub

    Private Sub RB_PrestFromTo_CheckedChanged(sender As Object, e As EventArgs) Handles PrestFromToRadioButton.CheckedChanged
        ' The stage range boxes can be edited only while the from-to radio button is checked.
        Me.MinStageBox.Enabled = Me.PrestFromToRadioButton.Checked
        Me.MaxStageBox.Enabled = Me.PrestFromToRadioButton.Checked
    End Sub

    Private Sub FRM_ModSupport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub BTN_wl_ApplyToAll_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Called with the wale-support state rather than wired as an event handler. When on, it lists
    ''' the BeamDesignHelpers entries, reselects the current settings index capped at the list
    ''' bound, shows the wale groups and removes the prestress and detail tabs. When off, it hides
    ''' only two groups.
    ''' </summary>
    Private Sub RB_WaleSupport_CheckedChanged(ByVal isChecked As Boolean)
        Me.OptionsPanel2.Visible = isChecked
        Dim startvalue As Integer = Me._currentSettings.Index
        If isChecked Then

            Me.IndexComboBox.Items.Clear()
            For j As Integer = NumericConstants.GetInt(1) To BeamDesignHelpers.Entries.Count - NumericConstants.GetInt(0)
                Me.IndexComboBox.Items.Add(BeamDesignHelpers.Entries.Item(j).Name)
            Next j
            ' startvalue is capped only from above, so it relies on _currentSettings.Index being a
            ' valid combo position or -1.
            startvalue = Math.Min(startvalue, BeamDesignHelpers.Entries.Count - NumericConstants.GetInt(0))
            Me.IndexComboBox.SelectedIndex = startvalue
            Me.SectionGroup05.Visible = CBool(NumericConstants.GetInt(1))
            Me.ActiveGroupBox.Visible = CBool(NumericConstants.GetInt(1))
            Me.ChangeTypeCheckBox.Visible = CBool(NumericConstants.GetInt(1))

            ' The prestress and detail tabs are removed here and are not put back by the else
            ' branch.
            Me.MainTabs2.TabPages.Remove(PrestressTab)
            Me.MainTabs2.TabPages.Remove(DetailTab)
            ' The element panel appears only for design sections that use springs.
            Me.ElementPanel.Visible = CountryLookup.Project3D.DesignSections(Me._sectionIndex).UseSprings

            Me.SectionGroup11.Visible = CBool(NumericConstants.GetInt(1))
            Me.ModGroup.Visible = CBool(NumericConstants.GetInt(1))
            Me.AdjustGroupBox.Visible = CBool(NumericConstants.GetInt(1))
            Me.ResultGroupBox.Visible = CBool(NumericConstants.GetInt(1))
            Me.SpringGroup.Visible = CBool(NumericConstants.GetInt(1))
            Me.SectionTypeCombo.Visible = CBool(NumericConstants.GetInt(1))

        Else
            Me.SectionGroup05.Visible = CBool(NumericConstants.GetInt(0))
            Me.ActiveGroupBox.Visible = CBool(NumericConstants.GetInt(0))
        End If

        ' These two controls follow isChecked in both branches.
        Me.SecondaryPyComboBox.Visible = isChecked
        Me.PyGroupBox.Visible = isChecked
    End Sub


    Private Sub CHK_ConnectToHeelBlock_CheckedChanged(sender As Object, e As EventArgs) Handles ConnectToHeelBlockCheckBox.CheckedChanged
        ' The heel block selector is shown only while the connect option is checked.
        Me.HeelBlockComboBox.Visible = Me.ConnectToHeelBlockCheckBox.Checked
    End Sub



End Class
