Imports System.ComponentModel

Partial Public Class FRM_SeismicNew
    Inherits Form

    Private Sub BTN_R_DM08_ITA_Calc_Clicked(a As Object, b As EventArgs) Handles R_DM08CalcButton.Click
        Dim PlastIndex As Double
        Dim LiqLimit As Double
        Dim FSLS As Double
        Dim Amax As Double
        Dim LScode As Integer
        Dim Ss As Double
        Dim S1 As Double
        Dim SoilClass As String
        Dim DM As Double
        Dim Hcbf As Double
        Dim b1 As Double
        Dim Ru As Double
        Dim check As Double
        Dim area As Double
        Dim b2 As Double
        Dim k1 As Double
        Try
            ' Liquid limit and plasticity index come from the two manual boxes, and the soil class
            ' is the combo's SelectedItem.
            LiqLimit = ItaManualTextBox.Text
            PlastIndex = ManualTextBox.Text
            SoilClass = SoilClassCombo.SelectedItem 'get soil site classification

            ' A zero plasticity index shows a warning and throws. LScode 1 tells the Catch to
            ' return focus to ManualTextBox.
            If PlastIndex = 0 Then
                LScode = 1
                MsgBox("Warning for EQ DM08 = 0" + "Warning for EQ DM08 = 0B", MsgBoxStyle.OkOnly, "Warning")
                Throw New System.Exception()
            End If

            ' Each factor has its own Try, so a solver failure sets just that factor to 1 and the
            ' calculation continues.
            Try
                Ss = SeismicCalculations.EquilibriumSolver.GetSeismicReductionFactor(LiqLimit, CountryLookup.Project3D.GeneralInfo.UnitSystem, SoilClass)
            Catch ex As Exception
                Ss = 1
            End Try

            Try
                S1 = SeismicCalculations.EquilibriumSolver.GetLogarithmicSeismicFactor(PlastIndex, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            Catch ex As Exception
                S1 = 1
            End Try

            Me.CodeValueTextBox.Text = 1

            DM = BaseValueBox.Text
            Hcbf = ParameterFourBox.Text
            b1 = ParameterThreeBox.Text
            Ru = CoefficientBox.Text
            FSLS = AxResultBox.Text
            Amax = FirstValueBox.Text
            ' check is the Amax / FSLS ratio, or 1 when FSLS is zero. FSLS is read from
            ' AxResultBox before that box is overwritten below.
            If FSLS <> 0 Then
                check = Amax / FSLS  ' ratio check
            Else
                check = 1
            End If
            ' Math.Max keeps the S1 * Ss factor at 0.01 or more. Example: DM 2, Hcbf 1.5, b1 1, Ru
            ' 1 and S1 * Ss = 0.5 give area 1.5.
            area = Math.Round(DM * Hcbf * b1 * Math.Max(S1 * Ss, 0.01) * Ru, 2)
            b2 *= check
            Try
                ' k1 is the same product without the factor divided by area, so it is about 1 /
                ' max(S1 * Ss, 0.01) before rounding. With the example above that is 3 / 1.5 = 2.
                k1 = Math.Round(DM * Hcbf * b1 * Ru / area, 2)
            Catch ex As Exception
                k1 = 1
            End Try
            OutputBox.Text = k1
            b2 = Math.Round(b2, 2)

            AxResultBox.Text = area
            FirstValueBox.Text = b2

            ManualBox.Text = Math.Round(S1, 2)
            ManualValueBox.Text = Math.Round(Ss, 2)

        Catch
            ' Every failure exits silently. Only the zero plasticity-index case moves focus.
            If LScode = 1 Then
                ManualTextBox.Focus()
            End If

            Exit Sub
        End Try

    End Sub
    Private Sub LST_EQ_SoilClass_SelectedValueChanged(a As Object, b As EventArgs) Handles SoilClassCombo.SelectedValueChanged
        Try
            ' only for DM08 code after change soil class
            If UseCodeCheck.Checked And _flag4 = False Then
                Dim s As String
                Dim SoilModel As String
                Dim caption As String

                'Get the selected item from soil class
                s = SoilClassCombo.SelectedIndex
                ' s holds SelectedIndex as text. Testing > 0 skips both the first entry and -1,
                ' which means no selection.
                If CDbl(s) > 0 Then

                    If ModMain.LangNumber = 1 Then
                        caption = "Ερώτηση"
                        SoilModel = "Επιλέξατε νέα τάξη εδάφους. Επιθυμείτε την αυτόματη επιλογή του κατάλληλου μοντέλου της επιβάρυνσης λόγω σεισμού? "
                        SoilModel += "Βεβαιωθείτε πως η επιλογή σας είναι σύμφωνη με τις προβλέψεις του κανονισμού σας."
                    Else
                        caption = "Question"
                        SoilModel = "You have selected a specific soil class. Would you like the model of the seismic load to be automatically adjusted? "
                        SoilModel += "Use this option only when you are sure that the according to your code this is the correct case. "
                    End If

                    If MsgBox(SoilModel, MsgBoxStyle.YesNo, caption) = vbYes Then

                        Dim selectedSoilClass As String = CodeSelectionCombo.SelectedIndex

                        ' With no code selected (-1), the soil index picks a category item's Tag
                        ' for ParameterFourBox. 1, 3, 2, 4, 5 and 6 map to CatAItemOne,
                        ' CatAItemTwo, CatAMenuItem, CatCMenuItem, CatAItemThree and CatBMenuItem.
                        ' Any other index leaves ModelFactor at 0.
                        If selectedSoilClass = CStr(-1) Then
                            Dim ModelFactor As Double
                            Dim s1 As String = s
                            Select Case s1
                                Case "1"
                                    ModelFactor = Me.CatAItemOne.Tag
                                Case "3"
                                    ModelFactor = Me.CatAItemTwo.Tag
                                Case "2"
                                    ModelFactor = Me.CatAMenuItem.Tag
                                Case "4"
                                    ModelFactor = Me.CatCMenuItem.Tag
                                Case "5"
                                    ModelFactor = Me.CatAItemThree.Tag
                                Case "6"
                                    ModelFactor = Me.CatBMenuItem.Tag
                            End Select
                            ParameterFourBox.Text = ModelFactor
                        ElseIf selectedSoilClass = "1" Then
                            ' Code index 1 recomputes the Ss factor by calling the menu handler
                            ' directly with Nothing args.
                            S_CatOtherOptions_Click(Me.CatOtherMenuItem, Nothing)
                        End If

                        If ModMain.LangNumber = 1 Then
                            caption = "Πληροφορία"
                            SoilModel = "Επεξεργαστείτε τις παραμέτρους μετακίνησης εδάφους όπως και την αντοχή καθώς είναι υποχρεωτικό τόσο για τον υπολογισμό του συντελεστή ενίσχυσης του μοντέλου ST όσο και την ανάλυση της οικοδομικής άδειας. "
                        Else
                            SoilModel = "You should complete proper soil parameters for strength and deformation as it required by DM08 for the calculation of the StFactor and the Soil TestPass. "
                            caption = "Information"
                        End If
                        MsgBox(SoilModel, MsgBoxStyle.OkOnly, caption)
                    End If

                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Flags, captions and Tag values are computed inside the Try and applied to the menus after
    ''' it, so controls get their defaults even if the Try fails. Only n = 1 sets anything. For any
    ''' other n, every item is hidden, captions are empty and zone Tags become 0. The six category
    ''' and five zone visibility flags are never set True.
    ''' </summary>
    Sub CodeOptionsChanged1(ByVal n As Integer)
        Dim showCatAItemOne As Boolean
        Dim showCatAItemTwo As Boolean
        Dim showCatAMenu As Boolean
        Dim showCatC As Boolean
        Dim showCatAItemThree As Boolean
        Dim showCatB As Boolean

        Dim BTN_CatOtherOptions As Boolean
        Dim BTN_CatOtherOptionsName As String
        Dim showZone1 As Boolean
        Dim showZone2 As Boolean
        Dim showZone3 As Boolean
        Dim showZone4 As Boolean
        Dim showZone1Menu As Boolean
        Dim LBL_R_Other As Boolean
        Dim zone1Value As Double
        Dim zone2Value As Double
        Dim zone3Value As Double
        Dim zone4Value As Double
        Dim zone1MenuValue As Double
        Dim lbl_MSF_Parameters As String
        Dim showTopTrap As Boolean


        Try
            BTN_CatOtherOptionsName = ""
            lbl_MSF_Parameters = ""

            Select Case n
                Case 1
                    BTN_CatOtherOptions = True
                    BTN_CatOtherOptionsName = "Other region parameters EC"

                    LBL_R_Other = True
                    lbl_MSF_Parameters = "Liquefaction Parameters EC"
                    If ModMain.LangNumber = 1 Then 'Greek
                        BTN_CatOtherOptionsName = "Παράμετροι σύμφωνα με τον Εθνικό Προσαρμογέα"
                        lbl_MSF_Parameters = "Παράμετροι"
                    End If

                    ' Zone Tags are filled from NumericConstants and later copied into
                    ' BaseValueBox by Zone1_Click. Zone1MenuItem's value is never assigned, so its
                    ' Tag becomes 0.
                    zone1Value = NumericConstants.GetDouble(103)
                    zone2Value = NumericConstants.GetDouble(1)
                    zone3Value = NumericConstants.GetDouble(286)
                    zone4Value = NumericConstants.GetDouble(69)
                    showTopTrap = True

                    ' Under code index 1, a CodeValueTextBox value other than 1 triggers a
                    ' message, and the box is reset to 1 before Exit Select.
                    If CDbl(CodeValueTextBox.Text) <> 1 And UseCodeCheck.Checked AndAlso (UseCodeCheck.Checked And CodeSelectionCombo.SelectedIndex = 1) Then
                        Dim MessageTemp As String = "Error Message EC8 Ag"

                        If ModMain.LangNumber = 1 Then
                            MessageTemp = "If used Eurocode, either set Ag or use model A and input values" & vbCrLf & "for α1 α2 α3 α4 α5 α6 α7 α8"
                        End If

                        MsgBox(MessageTemp, MsgBoxStyle.OkOnly, "Error")

                        CodeValueTextBox.Text = 1
                        Exit Select
                    End If
                Case 0
                Case 2
            End Select

        Catch
        End Try

        MenuItemSix.Visible = LBL_R_Other
        MenuItemSix.Enabled = LBL_R_Other
        MenuItemSix.Text = lbl_MSF_Parameters

        Zone1Item.Tag = zone1Value
        Zone2Item.Tag = zone2Value
        Zone3Item.Tag = zone3Value
        Zone4Item.Tag = zone4Value
        Zone1MenuItem.Tag = zone1MenuValue

        CatAItemOne.Enabled = showCatAItemOne
        CatAItemOne.Visible = showCatAItemOne
        CatAItemTwo.Enabled = showCatAItemTwo
        CatAItemTwo.Visible = showCatAItemTwo
        CatAMenuItem.Enabled = showCatAMenu
        CatAMenuItem.Visible = showCatAMenu
        CatCMenuItem.Enabled = showCatC
        CatCMenuItem.Visible = showCatC
        CatAItemThree.Enabled = showCatAItemThree
        CatAItemThree.Visible = showCatAItemThree
        CatBMenuItem.Enabled = showCatB
        CatBMenuItem.Visible = showCatB

        CatOtherMenuItem.Visible = BTN_CatOtherOptions
        CatOtherMenuItem.Enabled = BTN_CatOtherOptions
        CatOtherMenuItem.Text = BTN_CatOtherOptionsName

        Zone1Item.Visible = showZone1
        Zone1Item.Enabled = showZone1
        Zone2Item.Visible = showZone2
        Zone2Item.Enabled = showZone2
        Zone3Item.Visible = showZone3
        Zone3Item.Enabled = showZone3
        Zone4Item.Visible = showZone4
        Zone4Item.Enabled = showZone4
        Zone1MenuItem.Visible = showZone1Menu
        Zone1MenuItem.Enabled = showZone1Menu

        TopTrapLabel.Visible = showTopTrap
        WidthTextBox.Visible = showTopTrap
    End Sub


    Private Sub S_CatOtherOptions_Click(a As Object, b As EventArgs) Handles CatOtherMenuItem.Click
        ' Runs only in code mode with code index 1. The Ss factor from DM08_EQ_SsFactor(soil class
        ' text, WidthTextBox, BaseValueBox) goes into ParameterFourBox rounded to two decimals.
        If UseCodeCheck.Checked Then
            Dim ax As Double
            Dim ay As Double
            Dim Ss_factor As Double

            ax = CDbl(BaseValueBox.Text)
            ay = CDbl(WidthTextBox.Text)

            Select Case CodeSelectionCombo.SelectedIndex
                Case Is = 1
                    Try
                        Ss_factor = SeismicCalculations.EquilibriumSolver.DM08_EQ_SsFactor(SoilClassCombo.Text, ay, ax)
                        ParameterFourBox.Text = Math.Round(Ss_factor, 2)
                    Catch

                    End Try
            End Select
        End If

    End Sub


    ''' <summary>
    ''' The form is hidden rather than closed, so the caller can still read its controls. GetValues
    ''' marks the entries as accepted.
    ''' </summary>
    Private Sub BTN_ok_Click(a As Object, b As EventArgs) Handles BTN_ok.Click
        GetValues = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Cancel hides without setting GetValues, so it keeps whatever value it already had.
    ''' </summary>
    Private Sub BTN_cancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Localizes the form, then every item of the seven context menus, passing the form's Name to
    ''' each call.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
        Dim ij As ToolStripItem
        For Each ij In ContextMenuABase.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In BuildingsMenu.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In MainContextMenu.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In CatAMenu.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In AnchorContextMenu.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In ContextMenuVmax.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
        For Each ij In ContextMenuEqR.Items : FormLocalizer.InitToolMenuItem(ij, Me.Name) : Next
    End Sub

#Region "Seismic Input Form Validation"
    ''' <summary>
    ''' The pore-pressure box must fall within 0 to 1. When ValidateNumber throws, the exception
    ''' text is shown by the error provider and Cancel keeps focus in the box until the value is
    ''' corrected.
    ''' </summary>
    Private Sub TXT_EQ_RU_Validating(a As Object, b As CancelEventArgs) Handles EqRuBox.Validating
        Try
            UnitConversions.ValidateNumber(EqRuBox, 0, 1, "General Validation Pore Pressure Failed")

        Catch ex As Exception
            ' Cancel the event.
            ValidationProvider.SetError(a, ex.ToString)
            b.Cancel = True
        End Try
    End Sub
    Private Sub TXT_EQ_RU_Validated(a As Object, b As EventArgs) Handles EqRuBox.Validated
        ' If all conditions have been met, clear the ErrorProvider of errors. 
        ValidationProvider.SetError(a, "")
    End Sub
#End Region
    Private Sub CHK_EQ_UseCustomTrapezoi_CheckedChanged(a As Object, b As EventArgs) Handles UseCustomTrapezoidCheckBox.CheckedChanged
        ' The custom trapezoid panel is shown only while the checkbox is ticked.
        CustomPanel.Visible = UseCustomTrapezoidCheckBox.Checked
    End Sub

    Private Sub TXT_EQ_TopTrap_Validated(a As Object, b As EventArgs) Handles TopTrapTextBox.Validated
        ' If all conditions have been met, clear the ErrorProvider of errors. 
        ValidationProvider.SetError(a, "")
    End Sub
End Class
