Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Same modal cycle as the other editing constructor, but it works on the given section object
    ''' directly and calls no link examination afterwards.
    ''' </summary>
    Friend Sub New(stageIndex As Integer, showValues As Boolean, fromTable As Boolean, section As SummaryTableBuilder.DesignSection)
        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        InitFormLocale()

        ' stageIndex As Integer         'Номер стадии расчёта для которой идёт вызов

        Me._editRight = showValues
        Me._editBoth = fromTable

        ' The parameters group starts hidden; only the manual and user-defined handlers make it
        ' visible again.
        ParametersGroup.Visible = False

        ' Unlike the integer-index constructor, _useSprings here copies section.UseSprings
        ' directly.
        If section.UseSprings = True Then
            Me._useSprings = True
        Else
            Me._useSprings = False
        End If

        Dim Curr_EQ As StageListHelpers.StageSettings = section.Stages(stageIndex)

        Update_CalcForm(Curr_EQ, section)

        ' _counter4 stays 1 while this dialog is open, unlike the -1 left by the other editing
        ' constructor.
        Me._counter4 = 1

        Me._stageIndex = stageIndex
        ' Update_CalcForm writes this box only when EQ_UseCustomHwall is set, so this line makes
        ' the stored wall height appear in every case.
        Me.ItaManualTextBox.Text = CStr(section.Stages(stageIndex).EQ_Hwall)

        ' Each note label is the project's UnitPrefix followed by decoded text.
        NoteLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitPrefix + TextDecoder.Decode("Измените толщины грунтовых слоев с помощью сдвига линий границ", 58967)
        UnitLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitPrefix + TextDecoder.Decode("Изменение исходных допущений предполагает пересчет решения", 62240)
        UnitLabelOne.Text = CountryLookup.Project3D.GeneralInfo.SecondUnitName
        UnitLabelFive.Text = CountryLookup.Project3D.GeneralInfo.UnitName
        UnitLabelFour.Text = CountryLookup.Project3D.GeneralInfo.UnitName
        ManualLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitPrefix
        ManualNoteLabel.Text = CountryLookup.Project3D.GeneralInfo.SecondUnitName

        Me._flag4 = False

        ' ShowDialog returns once OK or Cancel hides the form; the controls are still alive, so
        ' GetCalcData can read them before Dispose.
        ShowDialog()

        If GetValues = True Then
            ' Any exception from GetCalcData, such as a non-numeric text box, is swallowed. Stage
            ' fields assigned before the failing one keep their new values.
            Try
                GetCalcData(stageIndex, showValues, fromTable, section)
            Catch ex As Exception

            End Try
        End If

        Dispose()
    End Sub

    ''' <summary>
    ''' Copies one stage's earthquake settings into the controls; GetCalcData performs the reverse
    ''' mapping with the same control-to-field pairs.
    ''' </summary>
    Private Sub Update_CalcForm(ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection)
        ' служебная процедура, заполняющая форму соответствующими характеристиками

        OptionCheckBox.Checked = stage.EQ_Use
        ValueBoxTwo.Text = CStr(stage.EQ_Utop)
        ValueBoxOne.Text = CStr(stage.EQ_Ubot)
        ValueBoxFour.Text = CStr(stage.EQ_Ztop)
        ValueBoxThree.Text = CStr(stage.EQ_Zbot)
        EqRuBox.Text = CStr(stage.EQ_Ru)

        ' EQ_kFlag 1, 0 and -1 select RigidOptionTwoRadio, FirstOptionRadio and AlluvialOption.
        ' Any other value leaves the radios as they were.
        If stage.EQ_kFlag = 1 Then
            RigidOptionTwoRadio.Checked = True
        ElseIf stage.EQ_kFlag = 0 Then
            FirstOptionRadio.Checked = True
        ElseIf stage.EQ_kFlag = -1 Then
            AlluvialOption.Checked = True
        End If

        AxResultBox.Text = CStr(stage.EQ_ax)
        FirstValueBox.Text = CStr(stage.EQ_ay)
        CodeValueTextBox.Text = CStr(stage.EQ_B)
        BaseValueBox.Text = CStr(stage.EQ_aHbase)
        ParameterFourBox.Text = CStr(stage.EQ_S)
        CoefficientBox.Text = CStr(stage.EQ_Gamma)
        OutputBox.Text = CStr(stage.EQ_R)
        ParameterThreeBox.Text = CStr(stage.EQ_St)
        DxBox.Text = CStr(stage.EQ_DXallowDes)
        DisplacementXTextBox.Text = CStr(stage.EQ_aMax)
        DisplacementYTextBox.Text = CStr(stage.EQ_vMax)
        DepthBox.Text = CStr(stage.EQ_VmaxByAmax)

        'Панели
        Me.EqRuLabel.Visible = section.UseSprings
        Me.EqRuBox.Visible = section.UseSprings

        Me.FirstOptionRadio.Visible = True

        Me.RigidOptionTwoRadio.Visible = True

        ' A true EQ_Hexc selects the soil option, and false selects rock; GetCalcData stores
        ' SoilOption.Checked back.
        If stage.EQ_Hexc Then
            SoilOption.Checked = True
        Else
            RockOption.Checked = True
        End If

        ' This is outside any Try, so an EQ_Method outside the combo's item range throws
        ' ArgumentOutOfRangeException and aborts the constructor.
        FactorComboBox.SelectedIndex = stage.EQ_Method

        UseCodeCheck.Checked = stage.EQ_UseCodeAx
        ' The code selection and soil class combos are editable only while the code-based option
        ' is on.
        CodeSelectionCombo.Enabled = stage.EQ_UseCodeAx
        SoilClassCombo.Enabled = stage.EQ_UseCodeAx

        UseCustomTrapezoidCheckBox.Checked = stage.EQ_UseCustomTrapezoid
        TopTrapTextBox.Text = CStr(stage.EQ_TrapTopPercent)

        ' This Nothing is the EventArgs passed to the method handlers called directly below.
        Dim e As EventArgs = Nothing
        Try
            ' Runs before SoilClassCombo.Text is assigned from the stage; a failure is ignored and
            ' the text assignment is still attempted.
            UpdateSoilTypeClassForCode(stage.EQ_CodeIndex, SoilClassCombo)
        Catch ex As Exception

        End Try

        CodeSelectionCombo.SelectedIndex = stage.EQ_CodeIndex

        ' Unlike the lines around it, these two lines have no Try, so a code index with no
        ' matching item throws here.
        CodeSelectionCombo.Text = CodeSelectionCombo.Items(stage.EQ_CodeIndex)

        Try
            SoilClassCombo.Text = stage.EQ_SoilType
        Catch ex As Exception

        End Try

        Try
            If Not stage.EQ_WallIsRigid Then
                WallFlexibleRadio.Checked = True
            Else
                WallRigidRadio.Checked = True
            End If
        Catch ex As Exception

        End Try

        Try
            ' EQ_Rmethod 0 to 3 selects the user, building code, Liao-Whitman or Richards-Elms
            ' radio. Methods 1 to 3 also call their handler directly with e as Nothing. Other
            ' values change no radio.
            Select Case stage.EQ_Rmethod
                Case 0
                    UserDefinedRadio.Checked = True
                Case 1
                    BuildingCodeRadio.Checked = True
                    RB_R_BuildingCode_Click(BuildingCodeRadio, e)
                Case 2
                    LiaoWhitmanRadio.Checked = True
                    RB_R_LiaoWhitman_CheckedChanged(LiaoWhitmanRadio, e)
                Case 3
                    RichardsElmsRadio.Checked = True
                    RB_R_RichardsElms_CheckedChanged(RichardsElmsRadio, e)
            End Select
        Catch ex As Exception

        End Try


        Try
            ' The wall height box is overwritten only when a custom height is stored; otherwise it
            ' keeps what the caller put there.
            If stage.EQ_UseCustomHwall Then ItaManualTextBox.Text = CStr(stage.EQ_Hwall)
            ManualValueBox.Text = CStr(stage.EQ_ITA_alpha)
            ManualBox.Text = CStr(stage.EQ_ITA_beta)
            ManualTextBox.Text = CStr(stage.EQ_ITA_Us)
        Catch ex As Exception

        End Try

        AutoCheck.Checked = stage.EQ_UseWallInertia
        ItaManualCheck.Checked = stage.EQ_UseCustomHwall

        WidthTextBox.Text = CStr(stage.EQ_Fo)
        CustomCheckBox.Checked = stage.EQ_HydroDynamic_UsePressures
        LockCheckBox.Checked = stage.EQ_IgnoreFreeWaterHydrodynamic
        ' MononobeFormulation is used as an item index, so it must lie within SecondaryComboBox's
        ' items.
        SecondaryComboBox.SelectedIndex = stage.MononobeFormulation

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when called. FNDManual is False, which disables both
    ''' foundation radios and the alluvial option and hides the Ru box and label.
    ''' </summary>
    Private Sub RB_SemiRigid_CheckedChanged()
        ResultsGroup.Enabled = False
        SourceGroup.Enabled = True
        CodeValueTextBox.Enabled = True

        ParametersGroup.Visible = False
        CodeValueTextBox.Enabled = True
        Dim FNDManual As Boolean = False

        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Visible = True

        FirstOptionRadio.Enabled = FNDManual
        RigidOptionTwoRadio.Enabled = FNDManual

        EqRuLabel.Visible = False
        AlluvialOption.Enabled = False
        EqRuBox.Enabled = FNDManual
        EqRuBox.Visible = FNDManual
        EqRuLabel.Visible = FNDManual

        ' With the code option on and code index 1 selected, the B value is locked at 1. The same
        ' rule appears in the other semi-automatic handlers.
        If UseCodeCheck.Checked = True And CodeSelectionCombo.SelectedIndex = 1 Then
            CodeValueTextBox.Enabled = False
            CodeValueTextBox.Text = CStr(1)
        End If

        ' The flexible-wall groups are only ever enabled here, never disabled, so with a rigid
        ' wall they keep their previous state.
        If WallFlexibleRadio.Checked Then
            FlexibleWallGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = True
            FlexibleDetailsGroup.Enabled = True
        End If
    End Sub

    Private Sub RB_RichardsShi_CheckedChanged()
        ResultsGroup.Enabled = True

        SourceGroup.Enabled = True
        CodeValueTextBox.Enabled = True

        ParametersGroup.Visible = False
        AlluvialOption.Enabled = False
        Dim FNDManual As Boolean = True
        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Visible = True
        FirstOptionRadio.Enabled = FNDManual
        RigidOptionTwoRadio.Enabled = FNDManual
        AlluvialOption.Enabled = FNDManual
        AlluvialOption.Visible = FNDManual
        EqRuBox.Enabled = FNDManual
        EqRuBox.Visible = FNDManual
        EqRuLabel.Visible = FNDManual

        If UseCodeCheck.Checked = True And CodeSelectionCombo.SelectedIndex = 1 Then
            CodeValueTextBox.Enabled = False
            CodeValueTextBox.Text = CStr(1)
        End If

        If WallFlexibleRadio.Checked Then
            FlexibleWallGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = True
            FlexibleDetailsGroup.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables and shows everything for foundation and Ru. The flexible options and details groups
    ''' are always disabled, whatever the wall type.
    ''' </summary>
    Private Sub RB_WoodAutomatic_CheckedChanged()
        ResultsGroup.Enabled = True
        ResultsGroup.Visible = True

        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Enabled = True
        FirstOptionRadio.Enabled = True
        RigidOptionTwoRadio.Visible = True
        RigidOptionTwoRadio.Enabled = True
        EqRuBox.Visible = True
        EqRuBox.Enabled = True
        EqRuLabel.Visible = True

        SourceGroup.Enabled = True
        CodeValueTextBox.Enabled = True
        ParametersGroup.Visible = False
        AlluvialOption.Enabled = True

        If UseCodeCheck.Checked = True And CodeSelectionCombo.SelectedIndex = 1 Then
            CodeValueTextBox.Enabled = False
            CodeValueTextBox.Text = CStr(1)
        End If

        FlexibleWallGroup.Enabled = True
        FlexibleOptionsGroup.Enabled = False
        FlexibleDetailsGroup.Enabled = False
    End Sub

    ''' <summary>
    ''' Disables the results, source and B inputs. The flexible-wall groups are touched only when
    ''' the wall is flexible.
    ''' </summary>
    Private Sub RB_BuildingCode_CheckedChanged()
        ResultsGroup.Enabled = False

        SourceGroup.Enabled = False
        CodeValueTextBox.Enabled = False
        ParametersGroup.Visible = False

        If WallFlexibleRadio.Checked Then
            FlexibleWallGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = True
            FlexibleDetailsGroup.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Shows the parameters group. An alluvial selection is moved to RigidOptionTwoRadio first,
    ''' because the alluvial option may be disabled just after.
    ''' </summary>
    Private Sub RB_WoodManual_CheckedChanged()
        ResultsGroup.Enabled = True
        SourceGroup.Enabled = False
        CodeValueTextBox.Enabled = False

        ParametersGroup.Visible = True
        ParametersGroup.Enabled = True

        If AlluvialOption.Checked Then
            AlluvialOption.Checked = False
            AlluvialOption.Enabled = False
            RigidOptionTwoRadio.Checked = True

        End If

        AlluvialOption.Enabled = Me._useSprings
        ValueLabel.Visible = Me._useSprings

        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Enabled = True
        FirstOptionRadio.Enabled = True
        RigidOptionTwoRadio.Enabled = True
        EqRuBox.Enabled = Me._useSprings
        EqRuLabel.Visible = Me._useSprings
    End Sub

    ''' <summary>
    ''' Matches RB_WoodManual_CheckedChanged except that the Ru box is always disabled and its label
    ''' hidden. With a flexible wall, only the first flexible group stays enabled.
    ''' </summary>
    Private Sub RB_UserEQ()
        ResultsGroup.Enabled = True
        SourceGroup.Enabled = False
        CodeValueTextBox.Enabled = False

        ParametersGroup.Visible = True
        ParametersGroup.Enabled = True
        If AlluvialOption.Checked Then
            AlluvialOption.Checked = False
            AlluvialOption.Enabled = False
            RigidOptionTwoRadio.Checked = True

        End If
        AlluvialOption.Enabled = Me._useSprings
        ValueLabel.Visible = Me._useSprings

        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Enabled = True
        FirstOptionRadio.Enabled = True
        RigidOptionTwoRadio.Enabled = True

        EqRuBox.Enabled = False
        EqRuLabel.Visible = False

        If WallFlexibleRadio.Checked Then
            FlexibleWallGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = False
            FlexibleDetailsGroup.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Source inputs are enabled but B is not. Foundation radios, the alluvial option and Ru are
    ''' enabled, while the value label and options panel are hidden.
    ''' </summary>
    Private Sub RB_MononobeOkabe_CheckedChanged()
        ResultsGroup.Enabled = True
        SourceGroup.Enabled = True
        CodeValueTextBox.Enabled = False

        ParametersGroup.Visible = False

        AlluvialOption.Enabled = False

        Dim FNDManual As Boolean = True

        FirstOptionRadio.Visible = True
        RigidOptionTwoRadio.Visible = True
        FirstOptionRadio.Enabled = FNDManual
        RigidOptionTwoRadio.Enabled = FNDManual
        AlluvialOption.Enabled = FNDManual
        AlluvialOption.Visible = FNDManual

        ValueLabel.Visible = False

        EqRuBox.Enabled = FNDManual
        EqRuBox.Visible = FNDManual

        OptionsPanel.Visible = False

        EqRuLabel.Visible = FNDManual

        If WallFlexibleRadio.Checked Then
            FlexibleWallGroup.Enabled = True
            FlexibleOptionsGroup.Enabled = True
            FlexibleDetailsGroup.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Процедура записывает в переменные значения, характеризующие расчётные коэффициенты
    ''' </summary>
    Private Sub GetCalcData(stageIndex As Integer, showValues As Boolean, fromTable As Boolean, ByRef section As SummaryTableBuilder.DesignSection)
        ' stageIndex As Integer                                'Номер стадии расчёта
        Dim Flag As Integer
        ' Flag and FlagToSet bound an inclusive stage range. Unchecked ExtraCheck gives just
        ' stageIndex. Checked, it covers 0 through GetNumberOfStages of the selected load case's
        ' section. If that returns 3, stages 0, 1, 2 and 3 are written into section.
        Dim FlagToSet As Integer
        If ExtraCheck.Checked = False Then
            Flag = stageIndex
            FlagToSet = stageIndex
        Else
            Flag = 0
            FlagToSet = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GetNumberOfStages
        End If

        ' EQ_Use is saved only for stageIndex, and it is saved even when the remaining values are
        ' not.
        section.Stages(stageIndex).EQ_Use = OptionCheckBox.Checked

        ' The values are copied only when showValues is False or fromTable is True. With
        ' showValues True and fromTable False, only EQ_Use is stored.
        If showValues = False Or fromTable = True Then
            For i As Integer = Flag To FlagToSet

                ' CDbl parses with the current culture; a blank or non-numeric box throws
                ' InvalidCastException, which ends the loop part-way through a stage.
                section.Stages(i).EQ_ax = CDbl(AxResultBox.Text)
                section.Stages(i).EQ_ay = CDbl(FirstValueBox.Text)
                section.Stages(i).EQ_B = CDbl(CodeValueTextBox.Text)
                section.Stages(i).EQ_aHbase = CDbl(BaseValueBox.Text)
                section.Stages(i).EQ_DXallowDes = CDbl(DxBox.Text)
                section.Stages(i).EQ_Gamma = CDbl(CoefficientBox.Text)
                section.Stages(i).EQ_S = CDbl(ParameterFourBox.Text)
                section.Stages(i).EQ_R = CDbl(OutputBox.Text)
                section.Stages(i).EQ_aMax = CDbl(DisplacementXTextBox.Text)
                section.Stages(i).EQ_vMax = CDbl(DisplacementYTextBox.Text)
                section.Stages(i).EQ_VmaxByAmax = CDbl(DepthBox.Text)


                Dim k As Integer = 0       ' k - вспомогательная переменная

                section.Stages(i).EQ_Hexc = SoilOption.Checked
                section.Stages(i).EQ_Method = FactorComboBox.SelectedIndex

                section.Stages(i).MononobeFormulation = SecondaryComboBox.SelectedIndex

                section.Stages(i).EQ_Utop = CDbl(ValueBoxTwo.Text)
                section.Stages(i).EQ_Ubot = CDbl(ValueBoxOne.Text)
                section.Stages(i).EQ_Ztop = CDbl(ValueBoxFour.Text)
                section.Stages(i).EQ_Zbot = CDbl(ValueBoxThree.Text)

                section.Stages(i).EQ_UseCustomTrapezoid = UseCustomTrapezoidCheckBox.Checked

                section.Stages(i).EQ_TrapTopPercent = CDbl(TopTrapTextBox.Text)

                section.Stages(i).EQ_IgnoreFreeWaterHydrodynamic = LockCheckBox.Checked

                section.Stages(i).EQ_Ru = CDbl(EqRuBox.Text)

                ' If none of the three foundation radios is checked, the stage keeps its previous
                ' EQ_kFlag.
                If RigidOptionTwoRadio.Checked Then
                    section.Stages(i).EQ_kFlag = 1
                ElseIf FirstOptionRadio.Checked Then
                    section.Stages(i).EQ_kFlag = 0
                ElseIf AlluvialOption.Checked Then
                    section.Stages(i).EQ_kFlag = -1
                End If

                section.Stages(i).EQ_SoilType = SoilClassCombo.Text
                section.Stages(i).EQ_UseCodeAx = UseCodeCheck.Checked
                section.Stages(i).EQ_CodeIndex = CodeSelectionCombo.SelectedIndex

                section.Stages(i).EQ_WallIsRigid = WallRigidRadio.Checked

                section.Stages(i).EQ_UseWallInertia = AutoCheck.Checked
                section.Stages(i).EQ_St = CDbl(ParameterThreeBox.Text)
                section.Stages(i).EQ_Hwall = CDbl(ItaManualTextBox.Text)
                section.Stages(i).EQ_UseCustomHwall = ItaManualCheck.Checked

                section.Stages(i).EQ_ITA_alpha = CDbl(ManualValueBox.Text)
                section.Stages(i).EQ_ITA_beta = CDbl(ManualBox.Text)
                section.Stages(i).EQ_ITA_Us = CDbl(ManualTextBox.Text)

                ' The checks run in order, so the last checked radio wins; with none checked,
                ' EQ_Rmethod becomes 0.
                Dim r As Integer = 0
                If UserDefinedRadio.Checked Then r = 0

                If BuildingCodeRadio.Checked Then r = 1
                If LiaoWhitmanRadio.Checked Then r = 2
                If RichardsElmsRadio.Checked Then r = 3
                section.Stages(i).EQ_Rmethod = r

                section.Stages(i).EQ_Fo = CDbl(WidthTextBox.Text)
                section.Stages(i).EQ_HydroDynamic_UsePressures = CustomCheckBox.Checked
            Next
        End If
    End Sub

    ''' <summary>
    ''' Results already exist, so the user confirms first. OK clears the global flag and each
    ''' stage's IsCalculated for indexes 0 through GetNumberOfStages inclusive, then sets GetValues.
    ''' Declining sets GetValues False. In every branch the form is hidden rather than closed, so
    ''' ShowDialog returns to the constructor.
    ''' </summary>
    Private Sub RBTN_OK_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        If UnitConversions.IsCalculated Then
            Dim Warning As String = TextDecoder.Decode("расчёт несущей способности уже проводился", 63482) + TextDecoder.Decode("Необходимо будет проводить расчёт заново! Продолжить?", 58238)
            Beep()
            If MsgBox(Warning, MsgBoxStyle.OkCancel, TextDecoder.Decode("Изменение расчёта", 63066)) = MsgBoxResult.Ok Then
                UnitConversions.IsCalculated = False
                For i As Integer = 0 To CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GetNumberOfStages
                    CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).IsCalculated = False
                Next
                GetValues = True
                Me.Hide()
            Else
                GetValues = False
                Me.Hide()
            End If
        Else
            GetValues = True
            Me.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Only hides the form; GetValues is left unchanged.
    ''' </summary>
    Private Sub RBTN_Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

#Region " BuildingsCat1ToolStripMenuItem "

    ''' <summary>
    ''' One handler serves the five building-category items, and each item's Tag holds the
    ''' coefficient. The Tag is converted to Double through late binding; a missing or non-numeric
    ''' Tag throws, the exception is ignored, and CoefficientBox keeps its text.
    ''' </summary>
    Private Sub BuildingsCat1ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles BuildingsCat1Item.Click, BuildingsCat2Item.Click, BuildingsCat3Item.Click, BuildingsCat4Item.Click, BuildingsCat5Item.Click
        Dim Kter As Double

        Try
            Kter = sender.Tag
            CoefficientBox.Text = CStr(Kter)
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
