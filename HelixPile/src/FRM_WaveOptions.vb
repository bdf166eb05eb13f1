Imports System.Xml

Partial Public Class FRM_WaveOptions
    Inherits System.Windows.Forms.Form

    Private WithEvents CemEstimateButton As Elegant.Ui.Button

    'create a new form 
    Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale(Me)
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    'set up on a general Plne UI From call 
    Sub New(ByRef o As Object)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale(Me)
        UpdateUnits(CountryLookup.GeneralInfo)
        UpdateFRM(o)

        ShowDialog()

        StageComboBox.Visible = NumericConstants.GetInt(1)

        'add afterwards
        If GetVals Then

            GetFRM(o)

        End If

    End Sub

    'have to make additional modifications when pile is selected. 
    Sub New(ByRef nDES1 As Integer, ByRef Windex As Integer, ByRef iST As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        Dim iDS As Integer
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale(Me)

        iDS = GetMyDSparent(MOD_3D_Project.DesignSections, nDES1)

        UpdateUnits(CountryLookup.GeneralInfo)

        'need to specifically update the stage combo box for the local selection. 
        StageListHelpers.UpdateStageListComboBox(CountryLookup.DesignSections(iDS).Walls(NumericConstants.GetInt(1)), ComboBox04)
        StageListHelpers.UpdateStageListComboBox(CountryLookup.DesignSections(iDS).Walls(NumericConstants.GetInt(1)), ComboBox06)
        StageListHelpers.UpdateStageListComboBox(CountryLookup.DesignSections(iDS).Walls(NumericConstants.GetInt(1)), ComboBox05)

        Dim nBlocks As Integer = System.Math.Max(NumericConstants.GetInt(1), Windex)


        UpdateFRM(CountryLookup.DesignSections(iDS).Stages(iST).WaveSettings)

        'set the combo box
        StageComboBox.Items.Add(StringResources.Decode("", 58481))

        StageComboBox.Visible = NumericConstants.GetInt(1)
        StageComboBox.SelectedIndex = NumericConstants.GetInt(1)
        ComboBox04.SelectedIndex = iST
        ApplyToStageRadio.Checked = NumericConstants.GetInt(0)

        ShowDialog()

        'add afterwards
        If GetVals Then

            Dim i As Integer = StageComboBox.SelectedIndex - NumericConstants.GetInt(0)

            GetForm(CountryLookup.DesignSections(iDS), i)

        End If


    End Sub

    Private Sub UpdateFRM(ByRef a As WaveAnalysisModule.WaveAnalysisSettings)

        'update the design method
        DesignMethodCombo.SelectedIndex = a.DesignMethod

        'update the seaward design method
        SeawardDesignMethodComboBox.SelectedIndex = a.DesignMethod_Seaward

        'update the beta
        TextBox02.Text = CStr(a.BETA)

        'update the factored design wave height 
        TextBox01.Text = CStr(a.Hdesign)
        HdesignCombo.SelectedIndex = a.Hdesign_Option
        TextBox03.Text = CStr(a.Hs)

        TextBox04.Text = CStr(a.WaveHeight)
        TextBox05.Text = CStr(a.H1_3)
        TextBox06.Text = CStr(a.H1_10)
        HmoTextBox.Text = CStr(a.Hmo)

        LowWaveBaseAssumeUpliftCheckBox.Checked = a.LowWaveBaseAssumeUplift
        LowWaveBaseLandwardCheckBox.Checked = a.LowWaveBaseUplift_UseLandwardValue

        TextBox07.Text = CStr(a.Duration) 'WavePeriod
        TextBox08.Text = CStr(a.PeakPeriod)
        TextBox09.Text = CStr(a.SignificantPeriod)
        TextBox10.Text = CStr(a.Tavg)
        TextBox11.Text = CStr(a.Tloc)


        TextBox12.Text = CStr(a.WaveLength) 'stored value 

        WaveLengthMethodCombo.SelectedIndex = a.WaveLengthMethod 'Calculation method.

        SideCombo.SelectedIndex = a.Side

        ComboBox01.SelectedIndex = a.WaveType

        ComboBox03.SelectedIndex = a.WaveTypeLeft
        ComboBox02.SelectedIndex = a.WaveTypeRight

        TextBox15.Text = CStr(a.Goda_l1)
        TextBox14.Text = CStr(a.Goda_l2)
        TextBox13.Text = CStr(a.Goda_l3)

        HsiTextBox.Text = CStr(a.Hsi)
        BrokenTopComboBox.SelectedIndex = a.BrokenTopOption
        RubbleMoundComboBox.SelectedIndex = a.RubbleMoundReductions

        'lowWaveAdjust 
        UseLowWaveAdjustmentCheckBox.Checked = a.UseLowWaveAdjustment
        LowWaveAdjustTextBox.Text = CStr(a.lowWaveAdjust)

        CrTextBox.Text = CStr(a.Cr)

        WaveAnalysisModule.WaveAnalysisSettings.PopulateOverTopComboBox(EuroTopEquationComboBox)

        EuroTopEquationComboBox.SelectedIndex = a.EuroTopEquation

        AwComboBox.SelectedIndex = a.AlphaMode

        CpTextBox.Text = CStr(a.Cp)

        AsceRiskCategoryComboBox.SelectedIndex = a.ASCE7_RISK_CATEGORY

        AsceBreakingWaveCheckBox.Checked = a.isASCEbreakingWave

        FootingUpliftCheckBox.Checked = a.FootingIncludeUplift


    End Sub

    Private Sub GetFRM(ByRef a As WaveAnalysisModule.WaveAnalysisSettings)

        'get the calculation method 
        a.DesignMethod = DesignMethodCombo.SelectedIndex

        'get the seaward calculation method 
        a.DesignMethod_Seaward = SeawardDesignMethodComboBox.SelectedIndex

        'get the beta
        a.BETA = CDbl(TextBox02.Text)

        'get the factored design wave height 
        a.Hdesign = CDbl(TextBox01.Text)
        a.Hdesign_Option = HdesignCombo.SelectedIndex

        'update the low wave base checkbox 
        a.LowWaveBaseAssumeUplift = LowWaveBaseAssumeUpliftCheckBox.Checked
        a.LowWaveBaseUplift_UseLandwardValue = LowWaveBaseLandwardCheckBox.Checked

        'get the Input significant wave height
        a.Hs = CDbl(TextBox03.Text)
        a.H1_3 = CDbl(TextBox05.Text)
        a.H1_10 = CDbl(TextBox06.Text)
        a.WaveHeight = CDbl(TextBox04.Text)
        a.Hmo = CDbl(HmoTextBox.Text)

        'get the wave period 
        a.Duration = CDbl(TextBox07.Text)
        a.PeakPeriod = CDbl(TextBox08.Text)
        a.SignificantPeriod = CDbl(TextBox09.Text)
        a.Tavg = CDbl(TextBox10.Text)
        a.Tloc = CDbl(TextBox11.Text)

        'get the wavelength method 
        a.WaveLength = CDbl(TextBox12.Text)
        a.WaveLengthMethod = WaveLengthMethodCombo.SelectedIndex

        'critical wall selection 
        a.Side = SideCombo.SelectedIndex

        'wave type 
        a.WaveType = ComboBox01.SelectedIndex

        'Wave Type in the case of complex waves. 
        a.WaveTypeLeft = ComboBox03.SelectedIndex
        a.WaveTypeRight = ComboBox02.SelectedIndex

        'get the Goda's Parameter. 
        a.Goda_l1 = CDbl(TextBox15.Text)
        a.Goda_l2 = CDbl(TextBox14.Text)
        a.Goda_l3 = CDbl(TextBox13.Text)

        a.BrokenTopOption = BrokenTopComboBox.SelectedIndex
        a.RubbleMoundReductions = RubbleMoundComboBox.SelectedIndex
        a.Hsi = CDbl(HsiTextBox.Text)

        'lowWaveAdjust 
        a.UseLowWaveAdjustment = UseLowWaveAdjustmentCheckBox.Checked
        a.lowWaveAdjust = CDbl(LowWaveAdjustTextBox.Text)

        a.Cr = CDbl(CrTextBox.Text)
        a.AlphaMode = AwComboBox.SelectedIndex

        a.EuroTopEquation = EuroTopEquationComboBox.SelectedIndex

        a.Cp = CDbl(CpTextBox.Text)
        a.ASCE7_RISK_CATEGORY = AsceRiskCategoryComboBox.SelectedIndex
        a.isASCEbreakingWave = AsceBreakingWaveCheckBox.Checked

        a.FootingIncludeUplift = FootingUpliftCheckBox.Checked

    End Sub


    Private Sub UpdateUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)

        Label03.Text = a.Panel

        Label07.Text = a.Panel
        Label09.Text = a.Panel
        Label11.Text = a.Panel
        Label13.Text = a.Panel

        Label26.Text = a.Panel
        UnitsLabel2.Text = a.Panel
        UnitsLabel1.Text = a.Panel

    End Sub

End Class
