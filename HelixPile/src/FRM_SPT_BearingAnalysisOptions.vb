''' <summary>
''' Modal dialog for editing the SPT bearing-analysis options held in SptAnalysis.Analysis: the
''' constructor copies the options into the controls, shows the form and, only if OK was pressed,
''' copies the controls back and resets every design section. UpdateFrm and GetFrm must keep the
''' same control-to-slot pairing: indices 1, 3, 0, 15, 16 and 2 go to the sands, silts, clays, IGM,
''' rock and gravel controls, and to the six parameter boxes in the same order. Each check box shows
''' or hides its soil's panel. The two FHWA buttons only refill controls, so nothing reaches the
''' options until OK.
''' </summary>
Public Class FRM_SPT_BearingAnalysisOptions


    ''' <summary>
    ''' Set only by the OK handler. It stays False after Cancel or closing the window, so the
    ''' constructor then writes nothing back.
    ''' </summary>
    Public GetValues As Boolean

    ''' <summary>
    ''' The pressure factor of unit system n (numbered as GeneralInfo.UnitSystem, from 1): the FHWA buttons
    ''' give their Qmax in system 1 and scale it by the ratio, as SPT_Bearing_Analysis.ModifyUnits scales
    ''' Qmax by the unit set's SectionModulus.
    ''' </summary>
    Private Function LengthUnit(ByVal n As Integer) As UnitFactor
        ' MaterialTable is indexed from 0 while unit systems count from 1, hence n - 1. The button
        ' handlers call this only when UnitSystem > 0.
        Return New UnitFactor With {.Factor = UnitConversions.MaterialTable(n - 1).SectionModulus}
    End Function
    ''' <summary>
    ''' Wraps a single factor so LengthUnit(n).Factor reads as one value in the scaling expressions.
    ''' </summary>
    Private Structure UnitFactor
        Public Factor As Double
    End Structure
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateFrm(SptAnalysis.Analysis)
        ' ShowDialog blocks until the OK or Cancel handler hides the form, so the code below runs
        ' after the user has finished. Creating this form therefore also runs the whole dialog.
        Me.ShowDialog()

        If GetValues Then
            ' CDbl throws on text that is not a number. Slots already assigned before the failing
            ' box stay changed, and the exception leaves the constructor.
            GetFrm(SptAnalysis.Analysis)
            Dim DesignSections As SummaryTableBuilder.DesignSection() = CountryLookup.DesignSections
            ' Runs after GetFrm, so the design sections are reset against the updated options.
            MOD_DesignSection.ResetALLDesignSections(DesignSections)
        End If


    End Sub
    Private Sub UpdateFrm(ByRef options As SptAnalysis.SPT_Bearing_Analysis)
        PrimaryValueBox.Text = options.ParameterA(1)
        QuinaryValueBox.Text = options.ParameterA(3)
        QuaternaryValueBox.Text = options.ParameterA(0)
        TertiaryValueBox.Text = options.ParameterA(15)
        SecondaryValueBox.Text = options.ParameterA(16)
        FirstNoteValueBox.Text = options.ParameterA(2)
        HeadingValueBox.Text = options.UnitFactor
        UnitLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        SandsValueBox.Text = options.Qmax(1)
        SiltsValueBox.Text = options.Qmax(3)
        ClaysValueBox.Text = options.Qmax(0)
        IgmValueBox.Text = options.Qmax(15)
        RockValueBox.Text = options.Qmax(16)
        GravelValueBox.Text = options.Qmax(2)
        ' Assigning Checked raises CheckedChanged when the value changes, so the panel handlers
        ' below bring each panel's visibility into line with the loaded flag.
        SandsCheckBox.Checked = options.CapQmaxFlag(1)
        SiltsCheckBox.Checked = options.CapQmaxFlag(3)
        ClaysCheckBox.Checked = options.CapQmaxFlag(0)
        IgmCheckBox.Checked = options.CapQmaxFlag(15)
        RockCheckBox.Checked = options.CapQmaxFlag(16)
        GravelCheckBox.Checked = options.CapQmaxFlag(2)
        SandsLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        GravelLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        SiltsLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        ClaysLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        IgmLabel.Text = CountryLookup.GeneralInfo.LengthUnit
        RockLabel.Text = CountryLookup.GeneralInfo.LengthUnit
    End Sub

    ''' <summary>Reads the boxes back into the options, slot for slot as UpdateFrm fills them.</summary>
    Private Sub GetFrm(ByRef options As SptAnalysis.SPT_Bearing_Analysis)
        options.ParameterA(1) = CDbl(PrimaryValueBox.Text)
        options.ParameterA(3) = CDbl(QuinaryValueBox.Text)
        options.ParameterA(0) = CDbl(QuaternaryValueBox.Text)
        options.ParameterA(15) = CDbl(TertiaryValueBox.Text)
        options.ParameterA(16) = CDbl(SecondaryValueBox.Text)
        options.ParameterA(2) = CDbl(FirstNoteValueBox.Text)
        options.UnitFactor = CDbl(HeadingValueBox.Text)
        options.Qmax(1) = CDbl(SandsValueBox.Text)
        options.Qmax(3) = CDbl(SiltsValueBox.Text)
        options.Qmax(0) = CDbl(ClaysValueBox.Text)
        options.Qmax(15) = CDbl(IgmValueBox.Text)
        options.Qmax(16) = CDbl(RockValueBox.Text)
        options.Qmax(2) = CDbl(GravelValueBox.Text)
        options.CapQmaxFlag(1) = SandsCheckBox.Checked
        options.CapQmaxFlag(3) = SiltsCheckBox.Checked
        options.CapQmaxFlag(0) = ClaysCheckBox.Checked
        options.CapQmaxFlag(15) = IgmCheckBox.Checked
        options.CapQmaxFlag(16) = RockCheckBox.Checked
        options.CapQmaxFlag(2) = GravelCheckBox.Checked
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' The flag must be set before Hide, because Hide ends ShowDialog and the constructor tests
        ' it right after.
        GetValues = True

        Me.Hide()
    End Sub

    Private Sub CHK_Qmax_Sands_CheckedChanged(sender As Object, e As EventArgs) Handles SandsCheckBox.CheckedChanged
        SandsPanel.Visible = SandsCheckBox.Checked
    End Sub

    Private Sub CHK_Qmax_IGM_CheckedChanged(sender As Object, e As EventArgs) Handles IgmCheckBox.CheckedChanged
        IgmPanel.Visible = IgmCheckBox.Checked
    End Sub

    Private Sub CHK_Qmax_Clays_CheckedChanged(sender As Object, e As EventArgs) Handles ClaysCheckBox.CheckedChanged
        ClaysPanel.Visible = ClaysCheckBox.Checked
    End Sub

    Private Sub CHK_Qmax_Silts_CheckedChanged(sender As Object, e As EventArgs) Handles SiltsCheckBox.CheckedChanged
        SiltsPanel.Visible = SiltsCheckBox.Checked
    End Sub

    Private Sub CHK_Qmax_Gravel_CheckedChanged(sender As Object, e As EventArgs) Handles GravelCheckBox.CheckedChanged
        GravelPanel.Visible = GravelCheckBox.Checked
    End Sub

    Private Sub CHK_Qmax_Rock_CheckedChanged(sender As Object, e As EventArgs) Handles RockCheckBox.CheckedChanged
        RockPanel.Visible = RockCheckBox.Checked
    End Sub


    Private Sub BTN_FHWA_GEC10_Click(sender As Object, e As EventArgs) Handles Gec10Button.Click
        ' Preset values are in unit system 1. They are scaled into the current system below.
        Dim Qmax_Soil_1 As Double = 98
        Dim Qmax_Soil_3 As Double = 137

        If CountryLookup.GeneralInfo.UnitSystem > 0 Then
            ' Multiplying by factor(1)/factor(current) converts the preset. With system 1 the
            ' ratio is 1, so only rounding applies. If the current factor were twice system 1's,
            ' 98 would become 49.
            Qmax_Soil_1 *= LengthUnit(1).Factor / LengthUnit(CountryLookup.GeneralInfo.UnitSystem).Factor
            Qmax_Soil_3 *= LengthUnit(1).Factor / LengthUnit(CountryLookup.GeneralInfo.UnitSystem).Factor
            Qmax_Soil_1 = Math.Round(Qmax_Soil_1, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            Qmax_Soil_3 = Math.Round(Qmax_Soil_3, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
        End If
        ' Clearing every flag also hides every panel through the CheckedChanged handlers. The
        ' values below are still written, and GetFrm saves them on OK.
        SandsCheckBox.Checked = False
        SiltsCheckBox.Checked = False
        ClaysCheckBox.Checked = False
        IgmCheckBox.Checked = False
        RockCheckBox.Checked = False
        GravelCheckBox.Checked = False
        SandsValueBox.Text = Qmax_Soil_1
        SiltsValueBox.Text = Qmax_Soil_1
        ClaysValueBox.Text = Qmax_Soil_1
        IgmValueBox.Text = Qmax_Soil_1
        ' Rock is the only soil that gets the second preset. Every other soil gets the first.
        RockValueBox.Text = Qmax_Soil_3
        GravelValueBox.Text = Qmax_Soil_1
    End Sub

    Private Sub BTN_ApplyFHWA_GEC8_Click(sender As Object, e As EventArgs) Handles ApplyGec8Button.Click

        Dim Qmax_Soil_1 As Double = 198
        Dim Qmax_Soil_3 As Double = 137

        If CountryLookup.GeneralInfo.UnitSystem > 0 Then
            Qmax_Soil_1 *= LengthUnit(1).Factor / LengthUnit(CountryLookup.GeneralInfo.UnitSystem).Factor
            Qmax_Soil_3 *= LengthUnit(1).Factor / LengthUnit(CountryLookup.GeneralInfo.UnitSystem).Factor
            Qmax_Soil_1 = Math.Round(Qmax_Soil_1, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            Qmax_Soil_3 = Math.Round(Qmax_Soil_3, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
        End If
        SandsCheckBox.Checked = False
        SiltsCheckBox.Checked = False
        ' Clays is the only flag this preset turns on. Its value box is left untouched below, so
        ' it keeps whatever it already held.
        ClaysCheckBox.Checked = True
        IgmCheckBox.Checked = False
        RockCheckBox.Checked = False
        GravelCheckBox.Checked = False
        SandsValueBox.Text = Qmax_Soil_1
        SiltsValueBox.Text = Qmax_Soil_1
        IgmValueBox.Text = Qmax_Soil_1
        RockValueBox.Text = Qmax_Soil_3
        GravelValueBox.Text = Qmax_Soil_1
        ' Only when the message box result equals 17 are the three parameter boxes for slots 1, 3
        ' and 2 overwritten with the same default. Any other answer leaves them as they were.
        If MsgBox("Do you want  to return to default values for the Pipe Dimensions", CType(15, MsgBoxStyle), "Select Action") = 17 Then
            Dim Default_Value As Double = 3396
            Dim TMP1 As Double = Default_Value
            Dim TMP2 As Double = Default_Value
            PrimaryValueBox.Text = Default_Value
            QuinaryValueBox.Text = TMP2
            FirstNoteValueBox.Text = TMP1
        End If

    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Hides without setting GetValues, so the constructor skips GetFrm and the design-section
        ' reset.
        Me.Hide()
    End Sub

End Class
