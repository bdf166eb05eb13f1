' A modal dialog for editing one steel strut section, handed in by the caller and handed back only
' when the user confirms. The constructor fills the beam, double-beam, pipe and hollow-section
' lists, copies the section into the text boxes with UpdateStrutForm and blocks in ShowDialog.
' While the dialog is open, list choices, typed designations and file loads build or replace
' StrutProperties and refill the boxes. Pipe designations are parsed into a diameter and wall
' thickness, from which the pipe properties are computed. OK sets GetValues and hides the form,
' and the constructor then rebuilds the section from the text boxes with GetStrutFromForm and
' writes it back to the caller's variable.
Partial Public Class FRM_SteelBeam
    ''' <summary>
    ''' Section being edited; the database lookups replace it with a new object, carrying over only
    ''' E, Fy and the flat flag, so fields held nowhere else are lost on each lookup.
    ''' </summary>
    Dim StrutProperties As SteelBeamXml.SteelBeamSection
    ''' <summary>
    ''' Set True only by the OK handler, after the yield stress check passes; Cancel or closing the
    ''' window leaves it False so the caller's section is not overwritten.
    ''' </summary>
    Public GetValues As Boolean
    ' millimetres in an inch and in a centimetre (and its square and cube), for the sizes read from a section's description
    Private Const inch As Double = 25.4
    Private Const cm As Double = 10.0
    Private Const cm2 As Double = 100.0
    Private Const cm3 As Double = 1000.0
#Region "Initiate"

    ''' <summary>
    ''' S is the caller's variable and is reassigned only after OK; the three Enable flags hide the
    ''' matching radio button and list, and EnableIsFlatB enables or disables the orientation group.
    ''' </summary>
    Public Sub New(ByRef S As Object, ByRef EnableHS As Boolean, ByRef EnablePipes As Boolean, ByRef EnableH As Boolean, ByVal EnableIsFlatB As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        AddHandler SaveAsButton.Click, AddressOf tplSaveAs_Click
        AddHandler LoadTemplateButton.Click, AddressOf tplLoad_Click

        StrutProperties = S
        ' Unit captions come from the project info of the currently selected load case, so they
        ' follow that case's unit system.
        UpdateMyUnits(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo)

        'read steel beam sections
        SteelBeamXml.UpdateBeamListFromDataBase(BeamSectionComboBox, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard, UnitConversions.IsDesignMode, False, True, UnitConversions.ReadCanadianSteelMemberDatabase)

        ' The double-beam list copies the beam list's item texts, so both offer the same
        ' designations; this must run after the beam list is loaded from the database.
        For i = 0 To BeamSectionComboBox.Items.Count - 1
            DoubleBeamSectionComboBox.Items.Add(BeamSectionComboBox.Items(i).ToString)
        Next

        ' The pipe list and the hollow-section list are each filled from the size standard of the
        ' selected load case.
        SteelBeamXml.UpdatePipeListFromDB("T", PipeSectionComboBox, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard)

        UpdateEUdesignations(UnitConversions.ShowGridAxes)
        SteelBeamXml.UpdateHSSsecitonListFromDB(HssSectionComboBox, CountryLookup.Project3D.GeneralInfo.UnitSystem, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard)
        ' The form is filled only after every list is loaded, so the section names written into
        ' the combo boxes can match existing items.
        UpdateStrutForm(StrutProperties)
        ' Radio buttons checked inside UpdateStrutForm may have changed the orientation group;
        ' this assignment runs afterwards and so decides its enabled state at start.
        OrientationGroupBox.Enabled = EnableIsFlatB

        ' Hiding runs after the form is filled, so it overrides any visibility that the
        ' CheckedChanged handlers set while UpdateStrutForm was checking a radio button.
        If EnableHS = False Then
            HollowSectionRadioButton.Visible = False
            HssSectionComboBox.Visible = False
        End If
        If EnablePipes = False Then
            PipeRadioButton.Visible = False
            PipeSectionComboBox.Visible = False
            SectionTitleLabel.Visible = False
        End If
        If EnableH = False Then
            BeamRadioButton.Visible = False
            BeamSectionComboBox.Visible = False
        End If
        ' ShowDialog blocks until OK or Cancel hides the form; the controls still exist
        ' afterwards, so their text can still be read.
        Me.ShowDialog()
        If GetValues = True Then

            ' The result is read from the text boxes, not from the fields the Validated handlers
            ' updated, so whatever the boxes show at OK is what the caller gets.
            GetStrutFromForm(StrutProperties)
            S = StrutProperties

        End If

    End Sub
    ''' <summary>
    ''' Copies the unit strings of the given project info into the unit captions; several captions
    ''' share one string, and most size-related captions take unit.Finish.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal unit As ProjectInfoHelper.ProjectInfo2)
        ''update form according to the selcected Unit
        Dim m, k, N, lbf, HP, Wt As String
        m = unit.Primer
        k = unit.Pattern
        N = unit.Texture
        lbf = unit.Solvent
        HP = unit.Hardener
        Wt = unit.Binder

        ' This caption shows the unit.Finish string with a squared sign appended.
        DesignStandardLabel.Text = unit.Finish + "²"
        RadiusXLabel.Text = unit.Hardener

        SecondaryHeaderLabel.Text = N
        AreaUnitLabel.Text = unit.Finish
        ThicknessLabel.Text = unit.Finish
        WidthUnitLabel.Text = unit.Finish
        DiameterUnitLabel.Text = unit.Finish
        ModulusUnitLabel.Text = unit.Finish
        InertiaYUnitLabel.Text = unit.Finish
        ShearAreaUnitLabel.Text = unit.Finish
        LengthUnitLabel.Text = unit.Finish

        SpanLabel.Text = m
        TorsionUnitLabel.Text = m
        ExtraUnitLabel.Text = m

        ZzUnitLabel.Text = k
        FlangeSizeUnitLabel.Text = k
        PlasticModulusUnitLabel.Text = k
        DesignationTextLabel.Text = k

        RotationUnitLabel.Text = Wt
        StressUnitLabel.Text = lbf
        RadiusXLabel.Text = HP
    End Sub
    ''' <summary>
    ''' Every CDbl throws on empty or non-numeric text and nothing here catches it, so the exception
    ''' reaches the caller, which is either the constructor or the Save As handler.
    ''' </summary>
    Private Sub GetStrutFromForm(ByRef S As SteelBeamXml.SteelBeamSection)
        S.A = CDbl(AreaTextBox.Text)
        S.bf = CDbl(WidthTextBox.Text)

        S.D = CDbl(OuterDiameterTextBox.Text)
        S.E = CDbl(ModulusTextBox.Text)
        ' A modulus of zero falls back to the E of the first entry in CountryLookup.Steel.
        If S.E = 0 Then S.E = CountryLookup.Steel(0).E
        S.Fy = CDbl(YieldStressTextBox.Text)
        S.Ixx = CDbl(IxxTextBox.Text)
        S.Iyy = CDbl(IyyTextBox.Text)
        S.k = CDbl(TorsionalFactorTextBox.Text)
        S.Sxx = CDbl(SxxTextBox.Text)
        S.Syy = CDbl(SyyTextBox.Text)
        ' One wall thickness box serves both tw and tP, so both always leave here with the same
        ' value.
        S.tw = CDbl(WallThicknessTextBox.Text)
        S.tP = CDbl(WallThicknessTextBox.Text)
        S.tf = CDbl(FlangeThicknessTextBox.Text)
        S.rX = CDbl(RadiusXTextBox.Text)
        S.rY = CDbl(RyTextBox.Text)
        S.J = CDbl(JTextBox.Text)
        S.W = CDbl(WeightTextBox.Text)
        S.Cw = CDbl(WarpingTextBox.Text)
        S.Zxx = CDbl(ZxxTextBox.Text)
        S.Zyy = CDbl(ZyyTextBox.Text)
        S.rT = CDbl(TorsionRadiusTextBox.Text)


        ' Type codes set here: 0 for beam, 3 for beam with manual section, 1 for pipe, 2 for
        ' hollow section and 21 for double beam; if no radio button is checked, S.Type keeps its
        ' previous value.
        If BeamRadioButton.Checked = True Then
            S.Type = 0
            S.tw = CDbl(WallThicknessTextBox.Text)
            If ManualSectionCheckBox.Checked = True Then S.Type = 3
        End If
        If PipeRadioButton.Checked = True Then
            S.Type = 1
            S.tP = CDbl(WallThicknessTextBox.Text)
        End If
        If HollowSectionRadioButton.Checked = True Then
            S.Type = 2
        End If
        ' Tested last, so a checked double-beam button wins over any earlier match.
        If DoubleBeamRadioButton.Checked Then
            S.Type = 21
        End If

        If FlatRadioButton.Checked = True Then
            S.IsFlat = True
        Else
            S.IsFlat = False
        End If

        ' Rotation depends only on the flat choice: 0 when flat and 90 otherwise; the rotation
        ' text box is not read here.
        If S.IsFlat = True Then
            S.Rotation = 0
        Else
            S.Rotation = 90
        End If

    End Sub
    ''' <summary>
    ''' Fills the text boxes from S, with each Double converted implicitly to text, then picks the
    ''' radio button, list and enabled fields that match S.Type, IsCustom, IsFlat and Rotation.
    ''' </summary>
    Private Sub UpdateStrutForm(ByRef S As SteelBeamXml.SteelBeamSection)
        AreaTextBox.Text = S.A
        WidthTextBox.Text = S.bf

        OuterDiameterTextBox.Text = S.D
        ModulusTextBox.Text = S.E

        YieldStressTextBox.Text = S.Fy
        IxxTextBox.Text = S.Ixx
        IyyTextBox.Text = S.Iyy
        TorsionalFactorTextBox.Text = S.k
        SxxTextBox.Text = S.Sxx
        SyyTextBox.Text = S.Syy
        WallThicknessTextBox.Text = S.tw
        FlangeThicknessTextBox.Text = S.tf
        RadiusXTextBox.Text = S.rX
        RyTextBox.Text = S.rY
        JTextBox.Text = S.J
        WeightTextBox.Text = S.W
        WarpingTextBox.Text = S.Cw
        ZxxTextBox.Text = S.Zxx
        ZyyTextBox.Text = S.Zyy
        TorsionRadiusTextBox.Text = S.rT


        ' Checking the radio button fires its CheckedChanged handler, which calls EnableBeam and
        ' sets the status caption; the lines that follow run after it and so have the final say.
        If S.Type = 0 Or S.Type = 3 Then
            Try
                ' A failure while setting the combo text is shown as the full exception text, and
                ' the rest of the method still runs.
                BeamSectionComboBox.Text = S.Section
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            BeamRadioButton.Checked = True
            EnableBeam(True, False, False, False)
            WallThicknessTextBox.Text = S.tw
            SectionStatusLabel.Text = "t_w"
        End If

        If S.Type = 21 Then
            Try
                DoubleBeamSectionComboBox.Text = S.Section
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            DoubleBeamRadioButton.Checked = True
            EnableBeam(True, False, False, True)
            WallThicknessTextBox.Text = S.tw
            SectionStatusLabel.Text = "t_w"
        End If
        ' Type 3 has already been handled as a beam above; this step only ticks the manual section
        ' box.
        If S.Type = 3 Then
            ManualSectionCheckBox.Checked = True
        End If
        If S.Type = 1 Then
            PipeSectionComboBox.Text = S.Section
            PipeRadioButton.Checked = True
            EnableBeam(False, True, False, False)
            SectionStatusLabel.Text = "t_w"
            WallThicknessTextBox.Text = S.tP
        End If

        ' Hollow sections put their name into the pipe combo box, while EnableBeam shows the
        ' hollow-section list.
        If S.Type = 2 Then
            PipeSectionComboBox.Text = S.Section
            HollowSectionRadioButton.Checked = True
            EnableBeam(False, False, True, False)
            SectionStatusLabel.Text = "t_w"
            WallThicknessTextBox.Text = S.tP
        End If

        ' A custom section overrides the type branches above: the hollow-section list is shown,
        ' and both the beam and the pipe lists are disabled.
        If S.IsCustom = True Then
            EnableBeam(False, False, True, False)
            BeamSectionComboBox.Enabled = False
            PipeSectionComboBox.Enabled = False
            SectionStatusLabel.Text = "t_w"
        End If

        RotationTextBox.Text = S.Rotation

        ' Flat forces rotation 0 and locks the box; if not flat, rotation 0 selects vertical, and
        ' any other value, such as 90, selects custom and unlocks the box showing 90.
        If S.IsFlat = True Then
            FlatRadioButton.Checked = True
            RotationTextBox.Enabled = False
            RotationTextBox.Text = CStr(0)
        Else

            If S.Rotation = 0 Then
                VerticalRadioButton.Checked = True
                RotationTextBox.Enabled = False
            Else
                RotateCustomRadioButton.Checked = True
                RotationTextBox.Enabled = True


            End If

        End If
        ' When IsSlender is False, DES replaces the text of all three lists, overwriting the
        ' Section name written above.
        If S.IsSlender = False Then
            HssSectionComboBox.Text = S.DES
            PipeSectionComboBox.Text = S.DES
            BeamSectionComboBox.Text = S.DES
        End If

    End Sub

#End Region


#Region "Static Class---------"
    ' The Save As and Load buttons keep the section on the form in a file, through the steel beam
    ' XML writer and reader the walls and connections use.
    Private Sub tplSaveAs_Click(sender As Object, e As EventArgs)
        Dim sfd As New SaveFileDialog
        sfd.Filter = "XML (*.xml)|*.xml"
        sfd.FilterIndex = 1
        ' Cancelling the dialog exits before anything is read or written.
        If sfd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The section is refreshed from the boxes first, so the file holds what the form shows; a
        ' non-numeric box throws here before any file is created.
        GetStrutFromForm(StrutProperties)
        ' XmlWriter.Create creates the file, or overwrites it if it exists, as soon as it is
        ' called.
        Dim w As Xml.XmlWriter = Xml.XmlWriter.Create(sfd.FileName, New Xml.XmlWriterSettings With {.Indent = True})
        Try
            w.WriteStartDocument()
            SteelBeamXml.WriteSteelBeamToXML(StrutProperties, w, StrutProperties.Name)
            w.WriteEndDocument()
        Finally
            w.Close()
        End Try
    End Sub

    Private Sub tplLoad_Click(sender As Object, e As EventArgs)
        Dim ofd As New OpenFileDialog
        ofd.Filter = "XML (*.xml)|*.xml"
        ofd.FilterIndex = 1
        ' The existence check guards against a name typed into the dialog that does not point to a
        ' file.
        If ofd.ShowDialog() <> DialogResult.OK OrElse Not IO.File.Exists(ofd.FileName) Then Exit Sub
        Dim doc As New Xml.XmlDocument
        ' XmlDocument.Load throws on malformed XML, and this handler does not catch it.
        doc.Load(ofd.FileName)
        If doc.DocumentElement Is Nothing Then Exit Sub
        ' The file is read into the current section and the form is refreshed; GetValues is
        ' unchanged, so the loaded values reach the caller only after OK.
        SteelBeamXml.ReadSteelBeamFromXML(StrutProperties, doc.DocumentElement)
        UpdateStrutForm(StrutProperties)
    End Sub

    ''' <summary>
    ''' This Click handler and the CheckedChanged handler both set SectionStatusLabel, so whichever
    ''' runs last decides its text.
    ''' </summary>
    Private Sub RB_IsBeam_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeamRadioButton.Click
        BeamRadioButton.Checked = True
        If BeamRadioButton.Checked = True Then
            EnableBeam(True, False, False, False)
            SectionStatusLabel.Text = "t_f_w"
        End If
    End Sub
    Private Sub RB_IsPipe_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeRadioButton.Click
        PipeRadioButton.Checked = True
        If PipeRadioButton.Checked = True Then
            EnableBeam(False, True, False, False)
            SectionStatusLabel.Text = "D/t"
        End If
    End Sub
    ''' <summary>
    ''' BeamEnabled drives the beam list and every flange, torsion and warping field; PipeEnabled
    ''' drives only the pipe list; HssVisible shows the hollow-section list and the width fields
    ''' again; DoubleEnabled swaps the beam list for the double-beam list.
    ''' </summary>
    Private Sub EnableBeam(ByVal BeamEnabled As Boolean, ByVal PipeEnabled As Boolean, ByRef HssVisible As Boolean, Optional ByVal DoubleEnabled As Boolean = False)

        BeamSectionComboBox.Enabled = BeamEnabled
        PipeSectionComboBox.Enabled = PipeEnabled
        HssSectionComboBox.Visible = HssVisible
        ' The double-beam list is turned off first, so every call without DoubleEnabled leaves it
        ' disabled; for example, EnableBeam(True, False, False, True) enables the double-beam list
        ' and disables the beam list.
        DoubleBeamSectionComboBox.Enabled = False
        If DoubleEnabled = True Then
            DoubleBeamSectionComboBox.Enabled = True
            BeamSectionComboBox.Enabled = False
        End If

        WidthTextBox.Enabled = BeamEnabled
        WidthTextBox.Visible = BeamEnabled
        WidthLabel.Visible = BeamEnabled
        ThicknessLabel.Visible = BeamEnabled

        ' Hollow sections also need a width, so they show the width box and captions that a False
        ' BeamEnabled just hid.
        If HssVisible = True Then
            WidthTextBox.Enabled = HssVisible
            WidthTextBox.Visible = HssVisible
            WidthLabel.Visible = HssVisible
            ThicknessLabel.Visible = HssVisible
        End If

        TorsionalFactorTextBox.Enabled = BeamEnabled
        TorsionalFactorTextBox.Visible = BeamEnabled
        ThicknessUnitLabel.Visible = BeamEnabled
        ModulusUnitLabel.Visible = BeamEnabled

        TorsionRadiusTextBox.Enabled = BeamEnabled
        TorsionRadiusTextBox.Visible = BeamEnabled
        FlangeUnitLabel.Visible = BeamEnabled
        LengthUnitLabel.Visible = BeamEnabled

        FlangeThicknessTextBox.Enabled = BeamEnabled
        FlangeThicknessTextBox.Visible = BeamEnabled
        ZUnitLabel.Visible = BeamEnabled
        WidthUnitLabel.Visible = BeamEnabled

        WarpingTextBox.Enabled = BeamEnabled
        WarpingTextBox.Visible = BeamEnabled
        WarpingUnitLabel.Visible = BeamEnabled
        DesignStandardLabel.Visible = BeamEnabled
    End Sub


#End Region

#Region "Dynamic Funktions -----------"
    ''' <summary>
    ''' Returns True only when results exist and the user presses OK; in that case the global flag
    ''' and the flag of every stage of the selected load case are cleared, and otherwise all flags
    ''' stay as they were.
    ''' </summary>
    Private Function MSG_ResetCalculation(ByRef ReCalc As Boolean) As Boolean
        ''reset calculation
        Dim rslt As Integer
        Dim Reset As Boolean = False
        If UnitConversions.IsCalculated Then
            ' A single stage gets the open-window warning; more stages get the warning about
            ' invalidated results.
            If UnitConversions.StageCount = 1 Then
                Dim message As String = "If you perform calculations on an open calculation window," _
                                         + "  calculation results might differ from calculations in the main setup."
                Call Beep()
                rslt = MsgBox(message, MsgBoxStyle.OkCancel, "Calculation Results")
            Else
                Dim message As String = "Any changes in descripted the calculations already performed " _
                & "as regards introduced data will make the results darkish and require re-running calculations."
                Call Beep()
                rslt = MsgBox(message, MsgBoxStyle.OkCancel, "Calculation Results")
            End If
            If rslt = MsgBoxResult.Ok Then
                Reset = True
                UnitConversions.IsCalculated = False
                For i As Integer = 0 To CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1
                    CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Stages(i).IsCalculated = False
                Next
            End If
        Else
            Reset = False
        End If


        Return Reset


    End Function
#End Region

#Region "Triggers"
    'Check if positive Number
    Private Sub ValidatePositiveNumber(ByVal box)
        ' Empty and non-numeric text throw, and the exception message becomes the error shown next
        ' to the box; zero passes, because only a value whose CLng is below zero is rejected.
        If box.Text.Length = 0 Then Throw New System.Exception("You cannot divide by zero")
        Dim Number As Boolean = IsNumeric(CStr(box.Text))

        If Number = False Then Throw New System.Exception("Input is not a number")

        If Number = True AndAlso CLng(box.Text) < 0 Then Throw New System.Exception("Input a positive Number greater than zero")

    End Sub
    'Check if negative Number
    Private Sub ValidateNumber(ByVal box)
        ' Empty text is accepted without an error, and only non-numeric text throws.
        If box.Text.Length = 0 Then
            box.Text = ""
            Exit Sub
        End If
        If IsNumeric(CStr(box.Text)) = False Then
            Throw New System.Exception("Input is not a number")
        End If

    End Sub
    ''' <summary>
    ''' A Validated handler runs only when Validating did not cancel, so the text is numeric here;
    ''' it clears the box's error and stores the value into the section through an implicit
    ''' conversion from text.
    ''' </summary>
    Private Sub TXT_Afree_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ValidationErrorProvider.SetError(sender, "")
        Dim value As String = sender.Text
        StrutProperties.A = sender.Text
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps the focus in the box until the text passes; every other Validating
    ''' handler in this form follows the same pattern.
    ''' </summary>
    Private Sub TXT_Afree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_D_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ValidationErrorProvider.SetError(sender, "")
        Dim value As String = sender.Text
        StrutProperties.D = sender.Text
        ' For a pipe, a wall thickness over one eleventh of the diameter is cleared: D = 100 and
        ' tP = 10 gives 100 < 110, so tP becomes 0.
        If StrutProperties.Type = 1 AndAlso StrutProperties.D < 11 * StrutProperties.tP Then
            StrutProperties.tP = 0
        End If
    End Sub

    Private Sub TXT_D_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Fy_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ValidationErrorProvider.SetError(sender, "")
        Dim Fy As String = sender.Text
        StrutProperties.Fy = sender.Text

    End Sub

    Private Sub TXT_Fy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The modulus box has no fallback here; a zero is replaced by the default steel E only in
    ''' GetStrutFromForm.
    ''' </summary>
    Private Sub TXT_E_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModulusTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.E = sender.Text
    End Sub
    Private Sub TXT_E_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ModulusTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Ixx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IxxTextBox.Validated

        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Ixx = sender.Text

    End Sub

    Private Sub TXT_Ixx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IxxTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Iyy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IyyTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Iyy = sender.Text
    End Sub

    Private Sub TXT_Iyy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IyyTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_k_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TorsionalFactorTextBox.Validated

        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.k = sender.Text


    End Sub
    Private Sub TXT_k_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TorsionalFactorTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Sxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SxxTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Sxx = sender.Text

    End Sub
    Private Sub TXT_Sxx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SxxTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Syy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyyTextBox.Validated

        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Syy = sender.Text
    End Sub
    Private Sub TXT_Syy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SyyTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_tf_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlangeThicknessTextBox.Validated

        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.tf = sender.Text

    End Sub
    Private Sub TXT_tf_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FlangeThicknessTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_tW_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles WallThicknessTextBox.Validated

        ValidationErrorProvider.SetError(sender, "")
        ' A single box holds both the web thickness and the pipe wall thickness, so both fields
        ' get the same value.
        StrutProperties.tw = sender.Text
        StrutProperties.tP = sender.Text

    End Sub
    Private Sub TXT_tW_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WallThicknessTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Zxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZxxTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Zxx = sender.Text
    End Sub
    Private Sub TXT_Zxx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ZxxTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Zyy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZyyTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.Zyy = sender.Text
    End Sub
    Private Sub TXT_Zyy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ZyyTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_J_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles JTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.J = sender.Text

    End Sub

    Private Sub TXT_J_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles JTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_W_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles WeightTextBox.Validated
        ValidationErrorProvider.SetError(sender, "")
        StrutProperties.W = sender.Text

    End Sub
    Private Sub TXT_W_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WeightTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter writes the upper-cased text back without the carriage return and marks the key
    ''' handled; the character with code 24 looks the typed text up as a beam section, and any other
    ''' key is left to the combo box.
    ''' </summary>
    Private Sub CBX_SteelSection_keypressed(sender As Object, e As KeyPressEventArgs) Handles BeamSectionComboBox.KeyPress
        Dim Text As String = CStr(sender.Text)
        Text = Text.ToUpper
        If CStr(e.KeyChar) = vbCr Then
            Text = Text.Replace(vbCr, "")
            sender.Text = Text
            e.Handled = True
        Else
            If AscW(e.KeyChar) = 24 Then
                StrutProperties.Section = Text
                BeamSectionComboBox.Text = Text
                BeamSectionEnterNew(Text)

            Else
                Text = Text

            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the designation in the beam database; when nothing is found, the section and the
    ''' form stay unchanged.
    ''' </summary>
    Private Sub BeamSectionEnterNew(ByVal DescriptionText As String, Optional ByVal IsDoubleBeam As Boolean = False)
        '' look up the steel beam in the database
        '' name of Section: S.Section
        Dim ExistingSection As New SteelBeamXml.SteelBeamSection
        Dim E As Double
        Dim Fy As Double
        Dim Flat As Boolean
        Dim iType As Int32
        Dim SectionModify As Boolean = True
        If SteelBeamXml.GetSteelBeamFromDataBaseNew(DescriptionText, ExistingSection, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, SectionModify) Then

            ''start editing Section
            If (IsDoubleBeam = True) Then
                ' For a double beam, the single section found is turned into a double-H box
                ' section and given type 21.
                ExistingSection = SteelBeamXml.BoxSectionCalculator.CalculateDoubleHBoxSection(ExistingSection, False)
                iType = 21
                ExistingSection.Type = 21
            End If

            ' E, Fy and the flat flag are saved before the section is replaced, so the user's
            ' material and orientation survive the lookup.
            E = StrutProperties.E
            Fy = StrutProperties.Fy
            Flat = StrutProperties.IsFlat
            ' The type is read after the double-beam branch, so 21 is kept for a double beam and
            ' the database type is used otherwise.
            iType = ExistingSection.Type

            ''load data from Section class to Form
            StrutProperties = ExistingSection

            ' The stored name becomes the database designation, not the text as typed.
            StrutProperties.Section = StrutProperties.DES
            StrutProperties.E = E
            StrutProperties.Fy = Fy
            StrutProperties.IsFlat = Flat
            StrutProperties.Type = iType

            UpdateStrutForm(StrutProperties)

        End If

    End Sub
    ''' <summary>
    ''' Builds a pipe section from outer size D1 and wall T1, using the StrutFunctions pipe
    ''' formulas, and shows it; a round pipe is symmetric, so the y-axis values copy the x-axis
    ''' values.
    ''' </summary>
    Public Sub UpdateMyPipeProp(ByVal D1 As Double, ByVal T1 As Double)
        StrutProperties.Type = 1
        StrutProperties.IsCustom = False
        StrutProperties.D = D1
        StrutProperties.tP = T1
        StrutProperties.tw = T1
        StrutProperties.Ixx = StrutFunctions.PipeI(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.Iyy = StrutProperties.Ixx
        StrutProperties.Sxx = StrutFunctions.PipeSxx(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.Syy = StrutProperties.Sxx
        StrutProperties.A = StrutFunctions.PipeA(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        ' Radii of gyration are rounded to two decimals.
        StrutProperties.rX = Math.Round(StrutFunctions.Radius_Gyration(StrutProperties.Ixx, StrutProperties.A), 2)
        StrutProperties.rY = Math.Round(StrutFunctions.Radius_Gyration(StrutProperties.Iyy, StrutProperties.A), 2)
        StrutProperties.Zxx = StrutFunctions.PipeZ(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.Zyy = StrutFunctions.PipeZ(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.J = StrutFunctions.PipeJ(D1, T1, CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.Cw = 0
        ' A / cm2 * cm3 equals A × 10, for example A = 1000 gives W = 10000.
        StrutProperties.W = StrutProperties.A / cm2 * cm3
        Dim Unittype As Int32
        Unittype = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem
        ' For unit systems 2 and above, W is also scaled by the Weight of material table entry
        ' Unittype − 1 and rounded to that entry's t digits.
        If Unittype >= 2 Then
            StrutProperties.W *= (0 / UnitConversions.MaterialTable(Unittype - 1).Weight)
            StrutProperties.W = Math.Round(StrutProperties.W, UnitConversions.MaterialTable(Unittype - 1).t)
        End If
        UpdateStrutForm(StrutProperties)
    End Sub
    ''' <summary>
    ''' Only the pipe and beam choices are applied here; any exception from the lookup or the
    ''' parsing is swallowed, leaving the form as it was.
    ''' </summary>
    Private Sub BTN_ApplySection_Click(sender As Object, e As System.EventArgs) Handles ApplySectionButton.Click
        Try
            Dim SectionName As String
            If PipeRadioButton.Checked = True Then
                SectionName = PipeSectionComboBox.Text
                PipeSectionEnter(SectionName)
            End If
            If BeamRadioButton.Checked = True Then
                SectionName = BeamSectionComboBox.Text
                BeamSectionEnterNew(SectionName)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' For pipes only, the area, inertias and elastic moduli are recomputed from the diameter and
    ''' wall boxes and written to the boxes; they reach the section through GetStrutFromForm on OK.
    ''' </summary>
    Private Sub BTN_Recalculate_Click(sender As Object, e As System.EventArgs) Handles RecalculateButton.Click
        If PipeRadioButton.Checked = True Then


            Dim D1, T1 As Double
            ' If either box fails to parse, both values become 0 and the formulas run with zeros.
            Try
                D1 = CDbl(OuterDiameterTextBox.Text)
                T1 = CDbl(WallThicknessTextBox.Text)
            Catch ex As Exception
                D1 = 0
                T1 = 0
            End Try
            Dim F As Double
            Try
                F = CDbl(YieldStressTextBox.Text)
            Catch ex As Exception

            End Try


            AreaTextBox.Text = CStr(StrutFunctions.PipeA(D1, T1, CountryLookup.Project3D.GeneralInfo.ah))
            IxxTextBox.Text = CStr(StrutFunctions.PipeI(D1, T1, CountryLookup.Project3D.GeneralInfo.ah))
            IyyTextBox.Text = CStr(StrutFunctions.PipeI(D1, T1, CountryLookup.Project3D.GeneralInfo.ah))
            SxxTextBox.Text = CStr(StrutFunctions.PipeSxx(D1, T1, CountryLookup.Project3D.GeneralInfo.ah))
            SyyTextBox.Text = SxxTextBox.Text

        End If

    End Sub
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click

        ' The yield stress must be positive before the result is accepted; otherwise the focus
        ' goes back to its box and the dialog stays open.
        If CDbl(YieldStressTextBox.Text) <= 0 Then
            MsgBox("You have to assign a yielding stress to the Material! " + vbCr + " Please give value about Material Fy." + vbCr, MsgBoxStyle.OkOnly, UnitConversions.AppTitle + " - Material Fy")
            YieldStressTextBox.Focus()
            Exit Sub
        End If
        GetValues = True
        ' Hide ends ShowDialog in the constructor, which then reads the boxes because GetValues is
        ' True.
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        ' Hiding without setting GetValues returns control to the constructor with the caller's
        ' section untouched.
        Me.Hide()
    End Sub
    Private Sub RB_RotateCustom_CheckedChanged(sender As Object, e As System.EventArgs) Handles RotateCustomRadioButton.CheckedChanged
    End Sub
    Private Sub RB_IsVertical_CheckedChanged(sender As Object, e As System.EventArgs) Handles VerticalRadioButton.CheckedChanged
    End Sub
    Private Sub RB_IsFlat_CheckedChanged(sender As Object, e As System.EventArgs) Handles FlatRadioButton.CheckedChanged
    End Sub

    ''' <summary>
    ''' The properties group is editable only while this box is ticked, and the modulus box follows
    ''' the group.
    ''' </summary>
    Private Sub CHK_ManualEdit_CheckedChanged(sender As Object, e As System.EventArgs) Handles ManualEditCheckBox.CheckedChanged
        If sender.Checked = True Then
            PropertiesGroupBox.Enabled = True
        Else
            PropertiesGroupBox.Enabled = False
        End If
        ModulusTextBox.Enabled = PropertiesGroupBox.Enabled
    End Sub
    ''' <summary>
    ''' When the flag is True, the property captions are relabelled with the designations listed
    ''' below; when it is False, the existing captions are kept.
    ''' </summary>
    Private Sub UpdateEUdesignations(ByRef E As Boolean)
        ''update GB Charackterisics according to the selcected design specification
        If E = True Then
            DesignationLabel.Text = " Ac (mm²) ="
            WidthLabel.Text = "Wy (mm³) ="
            WarpingUnitLabel.Text = "Cm (-) "
            TorsionLabel.Text = "t_f "
            GeneralLabel.Text = "Cw (mm³) = "
            FactorLabel.Text = "Sy ="
            ElasticModulusLabel.Text = "J (mm⁴ ) ="
            ShearLabel.Text = "m ="
            FlangeUnitLabel.Text = "E (N/mm²) ="
            SectionNameLabel.Text = "Section"
            SymbolLabel.Text = "A (mm²) ="
            CodeLabel.Text = "Class"
            NotesLabel.Text = "Sy ="
        End If

    End Sub

    Private Sub InitFormLocale()
        Dim frm As System.Windows.Forms.Form = Me
        ' The form itself is passed to FormLocalizer.InitFormLocale.
        FormLocalizer.InitFormLocale(frm)
    End Sub
    ''' <summary>
    ''' The selected item text is the lookup key; E and Fy are copied into a fresh section before
    ''' the lookup, and on success that section replaces StrutProperties, with Section and DES set
    ''' to the chosen name.
    ''' </summary>
    Private Sub CBX_HSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HssSectionComboBox.SelectedValueChanged
        Try
            Dim Table As String
            Table = CStr(HssSectionComboBox.SelectedItem)
            Dim Index As Integer
            Dim HssSection As New SteelBeamXml.SteelBeamSection
            If Index >= 0 Then

                HssSection.E = StrutProperties.E
                HssSection.Fy = StrutProperties.Fy

                ''Find the selectet cross section
                If SteelBeamXml.HSS_Beam_FromDataBase(Table, HssSection, CountryLookup.DesignSections(0).SizeStandard, CountryLookup.Project3D.GeneralInfo.UnitSystem) = True Then
                    StrutProperties = HssSection

                    StrutProperties.Section = Table
                    StrutProperties.DES = Table
                    UpdateStrutForm(StrutProperties)

                End If
            End If
        Catch ex As Exception


        End Try

    End Sub
    ''' <summary>
    ''' Enter cleans the text as in the beam list; the character with code 24 copies the name into
    ''' the pipe list and looks it up as a hollow section, replacing the section only when it is
    ''' found.
    ''' </summary>
    Private Sub CBX_HSS_keypressed(sender As Object, e As KeyPressEventArgs) Handles HssSectionComboBox.KeyPress
        Dim Text As String = CStr(sender.Text)
        Text = Text.ToUpper
        If CStr(e.KeyChar) = vbCr Then
            Text = Text.Replace(vbCr, "")
            sender.Text = Text
            e.Handled = True
        Else
            Dim NewStrut As New SteelBeamXml.SteelBeamSection
            If AscW(e.KeyChar) = 24 Then
                StrutProperties.Section = Text
                PipeSectionComboBox.Text = Text
                NewStrut.E = StrutProperties.E
                NewStrut.Fy = StrutProperties.Fy


                If SteelBeamXml.HSS_Beam_FromDataBase(Text, NewStrut, CountryLookup.DesignSections(0).SizeStandard, CountryLookup.Project3D.GeneralInfo.UnitSystem) = True Then
                    ' The form is filled from NewStrut before NewStrut becomes StrutProperties.
                    UpdateStrutForm(NewStrut)

                    StrutProperties = NewStrut

                End If

            Else
                Text = Text

            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so each list is shown exactly while its own
    ''' radio button is checked.
    ''' </summary>
    Private Sub RB_IsBeam_CheckedChanged(sender As Object, e As System.EventArgs) Handles BeamRadioButton.CheckedChanged
        ''Set fit sizes of Datagrids
        If BeamRadioButton.Checked = True Then
            EnableBeam(True, False, False, False)
            SectionStatusLabel.Text = "Cb (-)"

            ' Beams can be turned, so the orientation group and the picture are shown; the pipe
            ' and hollow-section handlers hide them again.
            OrientationGroupBox.Visible = True
            OrientationGroupBox.Enabled = True
            SectionPictureBox.Visible = True
        End If
        BeamSectionComboBox.Visible = BeamRadioButton.Checked

    End Sub
    Private Sub RB_IsPipe_CheckedChanged(sender As Object, e As System.EventArgs) Handles PipeRadioButton.CheckedChanged
        ''Set fit sizes of Datagrids
        If PipeRadioButton.Checked = True Then
            EnableBeam(False, True, False, False)
            SectionStatusLabel.Text = "D/t"
            OrientationGroupBox.Visible = False
            OrientationGroupBox.Enabled = False
            SectionPictureBox.Visible = False
        End If
        PipeSectionComboBox.Visible = PipeRadioButton.Checked
        SectionTitleLabel.Visible = PipeRadioButton.Checked
    End Sub
    Private Sub RB_HollowSection_CheckedChanged(sender As Object, e As System.EventArgs) Handles HollowSectionRadioButton.CheckedChanged
        ''Set fit sizes of Datagrids
        If HollowSectionRadioButton.Checked = True Then
            EnableBeam(False, False, True, False)
            SectionStatusLabel.Text = "t/D"
            OrientationGroupBox.Visible = False
            OrientationGroupBox.Enabled = False
            SectionPictureBox.Visible = False

        End If
        HssSectionComboBox.Visible = HollowSectionRadioButton.Checked
    End Sub

    Private Sub RB_DoubleBeam_CheckedChanged(sender As Object, e As EventArgs) Handles DoubleBeamRadioButton.CheckedChanged
        ''Set fit sizes of Datagrids
        If DoubleBeamRadioButton.Checked = True Then
            EnableBeam(True, False, False, True)
            SectionStatusLabel.Text = "Cb (-)"

            OrientationGroupBox.Visible = True
            OrientationGroupBox.Enabled = True
            SectionPictureBox.Visible = True
        End If
        DoubleBeamSectionComboBox.Visible = DoubleBeamRadioButton.Checked

    End Sub

    Private Sub CBX_SteelSection_RegionChanged(sender As Object, e As EventArgs) Handles BeamSectionComboBox.RegionChanged

    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only on a choice made by the user, so the combo text set by
    ''' UpdateStrutForm does not start another lookup.
    ''' </summary>
    Private Sub CBX_SteelSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BeamSectionComboBox.SelectionChangeCommitted
        Try
            Dim SectionName As String
            SectionName = BeamSectionComboBox.SelectedItem

            BeamSectionEnterNew(SectionName)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' When no item is selected, SelectedItem is Nothing and the handler exits without parsing.
    ''' </summary>
    Private Sub CBX_Pipe_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PipeSectionComboBox.SelectedIndexChanged
        Dim SectionName As String
        SectionName = PipeSectionComboBox.SelectedItem
        If SectionName Is Nothing Then Exit Sub
        PipeSectionEnter(SectionName)

    End Sub
    Private Sub CBX_Pipe_keypressed(sender As Object, e As KeyPressEventArgs) Handles PipeSectionComboBox.KeyPress
        Dim Text As String = CStr(sender.Text)
        Text = Text.ToUpper
        If CStr(e.KeyChar) = vbCr Then
            Text = Text.Replace(vbCr, "")
            ' Enter sets SelectedItem to the upper-cased text, which selects the matching list
            ' item, if one exists, and through SelectedIndexChanged runs PipeSectionEnter.
            sender.SelectedItem = Text
            e.Handled = True
        Else
            If AscW(e.KeyChar) = 24 Then
                StrutProperties.Section = Text
                PipeSectionComboBox.Text = Text
                PipeSectionEnter(Text)
            Else
                Text = Text

            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses a designation with an OD, HSCS or HS prefix into an outer size and a wall thickness
    ''' separated by t, converts both to the project units, then builds and shows the pipe section;
    ''' any other prefix or any unparsable number leaves everything unchanged.
    ''' </summary>
    Private Sub PipeSectionEnter(ByVal DescriptionText As String)

        '' look up the steel pipe from its designation

        ''load values into form box

        Dim Des As String = DescriptionText.ToUpper
        ' Trailing M characters are removed, so OD168.3T7.1MM ends in 7.1, and a carriage return
        ' is appended to mark where the thickness ends.
        Des = Des.TrimEnd("M"c) + vbCr
        Dim PosA As Integer
        Dim EndA As Integer
        Dim Value, Heigth As String
        Dim Width As Double
        Dim Slash As Double
        EndA = Des.Length
        Value = Des(0) & Des(1)

        ' OD and HSCS share one path that differs only in the start position; HS, tested next, has
        ' its own unit conversion.
        If StrComp(Value, "OD", vbTextCompare) = 0 Or Des.StartsWith("HSCS") = True Then

            PosA = 2
            If Des.StartsWith("HSCS") = True Then
                PosA = 3
            End If
            Value = UnitConversions.GetTextToChar(Des, PosA, EndA, "t", True)
            Try
                Width = CDbl(Value)
            Catch ex As Exception

                Exit Sub
            End Try

            ' The position moves past the number just read plus one character for the t separator,
            ' so the next read starts at the thickness.
            PosA += Value.Length + 1
            Value = UnitConversions.GetTextToChar(Des, PosA, EndA, vbCr, True)
            Try
                Slash = CDbl(Value)
            Catch ex As Exception

                Exit Sub
            End Try

            ' A wall thicker than one eleventh of the outer size is rejected: size 168.3 allows up
            ' to 15.3, so 7.1 passes and 20 exits.
            If Slash > Width / 11 Then
                Exit Sub
            End If

            StrutProperties.Section = DescriptionText
            StrutProperties.DES = DescriptionText

            ' Unit system 0 converts millimetres to inches, for example 168.3 / 25.4 = 6.626;
            ' other systems go through centimetres and the ratio of material table length factors.
            If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem = 0 Then
                Width /= (inch)
                Slash /= (inch)
            Else
                Width = Width / cm * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
                Slash = Slash / cm * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
            End If

        ElseIf StrComp(Value, "HS", vbTextCompare) = 0 Then
            PosA = 2
            Value = UnitConversions.GetTextToChar(Des, PosA, EndA, "t", True)
            Try
                Width = CDbl(Value)
            Catch ex As Exception

                Exit Sub
            End Try

            PosA += Value.Length + 1

            Value = UnitConversions.GetTextToChar(Des, PosA, EndA, vbCr, True)
            Try
                Slash = CDbl(Value)
            Catch ex As Exception

                Exit Sub
            End Try
            If Slash > Width / 11 Then

                Exit Sub
            End If

            StrutProperties.Section = DescriptionText
            StrutProperties.DES = DescriptionText

            ' HS sizes are used as read in unit system 0, and are otherwise rescaled by the ratio
            ' of the length factors of table entry 0 and the current entry.
            If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem > 0 Then
                Width = Width * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
                Slash = Slash * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
            End If


        Else
            Exit Sub

        End If

        ' From here on, both prefix paths build the same pipe section; each property passes its
        ' own GeneralInfo setting as the last argument of its formula.
        StrutProperties.Type = 1
        StrutProperties.IsCustom = False
        StrutProperties.D = Width
        StrutProperties.tP = Slash
        StrutProperties.tw = Slash
        StrutProperties.Ixx = StrutFunctions.PipeI(Width, Slash, CountryLookup.Project3D.GeneralInfo.af)
        StrutProperties.Iyy = StrutProperties.Ixx
        StrutProperties.Sxx = StrutFunctions.PipeSxx(Width, Slash, CountryLookup.Project3D.GeneralInfo.ag)
        StrutProperties.Syy = StrutProperties.Sxx
        StrutProperties.A = StrutFunctions.PipeA(Width, Slash, CountryLookup.Project3D.GeneralInfo.ae)
        StrutProperties.rX = Math.Round(StrutFunctions.Radius_Gyration(StrutProperties.Ixx, StrutProperties.A), CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.rY = Math.Round(StrutFunctions.Radius_Gyration(StrutProperties.Iyy, StrutProperties.A), CountryLookup.Project3D.GeneralInfo.ah)
        StrutProperties.Zxx = StrutFunctions.PipeZ(Width, Slash, CountryLookup.Project3D.GeneralInfo.ag)
        StrutProperties.Zyy = StrutFunctions.PipeZ(Width, Slash, CountryLookup.Project3D.GeneralInfo.ag)
        StrutProperties.J = StrutFunctions.PipeJ(Width, Slash, CountryLookup.Project3D.GeneralInfo.af)
        StrutProperties.Cw = 0
        StrutProperties.W = StrutProperties.A / cm2 * cm3
        Dim Unittype As Int32 = CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem
        Dim U As UnitConversions.UnitConversion
        ' For unit systems 2 and above, W is rescaled by the ratios of the area factors and the
        ' weight factors between the material table entries.
        If Unittype >= 2 Then

            StrutProperties.W *= (UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).CrossSectionArea / UnitConversions.MaterialTable(0).CrossSectionArea)

            StrutProperties.W *= (UnitConversions.MaterialTable(0).Weight / UnitConversions.MaterialTable(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem - 1).Weight)

        End If
        U = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(Unittype - 1), UnitConversions.MaterialTable(Unittype - 1))
        ' The unit conversion is skipped only when the general unit system is 15 and W rounds to
        ' zero at U.t digits.
        If CountryLookup.GeneralInfo.UnitSystem <> 15 OrElse Math.Round(StrutProperties.W, U.t) <> 0 Then
            SteelBeamXml.ModifyUnits_SteelBeam(StrutProperties, U, False)
        End If
        UpdateStrutForm(StrutProperties)

        ' The name is set again after the conversion and the form update, so those calls do not
        ' change the stored designation.
        StrutProperties.Section = DescriptionText
        StrutProperties.DES = DescriptionText


    End Sub

    Private Sub CBX_SteelSectionDouble_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DoubleBeamSectionComboBox.SelectionChangeCommitted
        Try

            Dim SectionName As String = DoubleBeamSectionComboBox.SelectedItem
            ' The lookup runs in double-beam mode, so the section found is turned into a type 21
            ' box section.
            BeamSectionEnterNew(SectionName, True)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_SelectFy_Click(sender As Object, e As EventArgs) Handles SelectFyButton.Click
        Try
            Dim form2 As New FRM_SteelBeam_Mat
            ' Only a positive valFy replaces the yield stress box, and errors are swallowed; the
            ' new text reaches the section through GetStrutFromForm on OK.
            If form2.valFy > 0 Then YieldStressTextBox.Text = form2.valFy
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
