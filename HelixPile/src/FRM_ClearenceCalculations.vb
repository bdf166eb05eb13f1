''' <summary>
''' A modal dialog that picks a top rebar and a shear rebar from the country rebar list, shows each
''' one's diameter scaled by 0.85, and on Estimate works out clearance distances from the text
''' boxes. The index-taking constructor fills the combo boxes and applies the passed selections and
''' defaults. It then shows the dialog, and afterwards may write the chosen indices and a scaled
''' UserC back through its ByRef parameters. The Rtop and Rv fields are re-read from the combo
''' selections by the load step, the Estimate button and both selection handlers.
''' </summary>
Public Class FRM_ClearenceCalculations

    Public GetVals As Boolean = True
    Public ValuesChanged As Boolean = True
    Dim Tens_Index As Integer
    Dim ShearIndex As Integer
    Dim UserC As Double
    Dim DL As Double
    Dim As_t As Double
    Dim band As Double
    Dim as_txt As Double
    Dim c1 As Double
    Dim c2 As Double
    Dim c3 As Double
    Dim c4 As Double
    Dim Tc As Double
    Dim bot_cvr As Double
    Dim Rtop As SlabDesign.Rebar
    Dim Rv As SlabDesign.Rebar
    Dim SelectedSenarioIndex As Integer
#Region "General"

    ''' <summary>
    ''' Only initialises and registers the form's controls into the given XML node for localization;
    ''' it loads no rebars and does not show the dialog.
    ''' </summary>
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
    Sub New(ByRef Tens_Index As Integer,
    ByRef Shear_index As Integer, ByRef UserC As Double, ByRef Section_index As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        ' The combo boxes must be filled here before Update_Form sets their SelectedIndex from the
        ' passed indices.
        UpdateShapeLists()
        ' Add any initialization after the InitializeComponent() call.
        Me.Tens_Index = Tens_Index
        Me.ShearIndex = Shear_index
        Me.UserC = UserC
        Me.SelectedSenarioIndex = Section_index
        Rtop = Nothing
        Rv = Nothing
        PanelTopRebar.Visible = 1
        Update_Form()
        UpdateMyUnits(CountryLookup.GeneralInfo())
        ' Blocks until BtnOk or BtnCancel hides the form; the fields read below hold whatever the
        ' dialog left in them.
        Me.ShowDialog()
        If GetVals Then
            If ValuesChanged Then
                GetForm()
                Tens_Index = Me.Tens_Index
                Shear_index = Me.ShearIndex
                ' The returned UserC is rescaled by the project's Clearance divided by its Span.
                UserC = Me.UserC * CountryLookup.GeneralInfo().Clearance / CountryLookup.GeneralInfo().Span
            End If

        End If


    End Sub
    Private Sub UpdateMyUnits(ByVal Info As ProjectInfoHelper.ProjectInfo2)
        Dim UnitSystem = Info.UnitSystem
        Dim Unit As String = Nothing
        ' UnitSystem 0, and any value other than 3, leaves Unit as Nothing, so every unit label
        ' below is cleared.
        If UnitSystem = 0 Then 'system international
        ElseIf Info.UnitSystem = 3 Then 'Metric
            Unit = " (cm)"
        End If

        LblUnitTop.Text = Unit
        LblUnitRv.Text = Unit
        LblUnitFactorTwo.Text = Unit
        LblUnitSpacing.Text = Unit
        LblUnitUser.Text = Unit
        LblUnitFactorOne.Text = Unit
        LblUnitExtra.Text = Unit
    End Sub
    Private Sub Update_Form()
        CmbRtopRebar.SelectedIndex = Tens_Index
        CmbRvRebar.SelectedIndex = ShearIndex
        Dim RtopStr As String = CmbRtopRebar.SelectedItem
        Dim RvStr As String = CmbRvRebar.SelectedItem
        Rtop = SlabDesign.RebarFrom(CountryLookup.Rebars(), RtopStr)
        Rv = SlabDesign.RebarFrom(CountryLookup.Rebars(), RvStr)
        ' The shown diameter is the library diameter times 0.85, the same scaling used by Estimate
        ' and the selection handlers.
        TxtRtopDiameter.Text = Rtop.Diameter * 0.85
        TxtRvDiameter.Text = Rv.Diameter * 0.85

        TxtFactorOne.Text = 1
        TxtFactorTwo.Text = 1
        TxtFactorThree.Text = 1
        ' Default inputs that Estimate reads back: three factors of 1, spacing 71 and extra cover
        ' 21.
        TxtSpacing.Text = (71)
        TxtExtra.Text = 21
        EstimatePanel.Visible = 0
        TxtResult.Text = "Press Estimate C Button"
    End Sub
    Private Sub UpdateShapeLists()
        SlabDesign.UploadARebarCBX(CmbRtopRebar, CountryLookup.Rebars(), ShearDesign.DesignState.TS)
        SlabDesign.UploadARebarCBX(CmbRvRebar, CountryLookup.Rebars(), ShearDesign.DesignState.TS)

    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        GetVals = False
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Hide()
    End Sub
    Private Sub GetForm()
        Me.Tens_Index = CmbRtopRebar.SelectedIndex
        Me.ShearIndex = CmbRvRebar.SelectedIndex
    End Sub
    Private Sub BTN_Estimate_Click(sender As Object, e As EventArgs) Handles BtnEstimate.Click
        Dim RtopStr As String = CmbRtopRebar.SelectedItem
        Dim RvStr As String = CmbRvRebar.SelectedItem
        Rtop = SlabDesign.RebarFrom(CountryLookup.Rebars(), RtopStr)
        Rv = SlabDesign.RebarFrom(CountryLookup.Rebars(), RvStr)
        TxtRtopDiameter.Text = Rtop.Diameter * 0.85
        ' The scaled Rtop diameter fills both DL and As_t; the scaled Rv diameter becomes as_txt.
        DL = TxtRtopDiameter.Text
        TxtRvDiameter.Text = Rv.Diameter * 0.85
        as_txt = TxtRvDiameter.Text
        As_t = TxtRtopDiameter.Text
        band = TxtFactorOne.Text
        c1 = TxtFactorTwo.Text
        c2 = TxtFactorThree.Text
        Tc = TxtSpacing.Text
        ' With the defaults, ClearDistance = 1 + 1 + 1 + 71 = 74.
        Dim ClearDistance As Double = band + c1 + c2 + Tc
        ' c is the largest of the top bar's scaled diameter, the summed clear distance and 0.85;
        ' for example, with a 1.7 scaled diameter, max(1.7, 74, 0.85) = 74.
        c4 = Math.Max(As_t, ClearDistance)
        c4 = Math.Max(c4, 0.85)
        Dim Txt As String = "Clear Raio between largest rebar edges (c) = " + CStr(c4) + " cm" + vbCrLf
        bot_cvr = TxtExtra.Text
        ' d adds the extra cover: 74 + 21 = 95.
        c3 = c4 + bot_cvr
        Txt += "clear distance from the top edge of the section to the center of the extreme bottom rebar (d) = " + CStr(c3) + " cm" + vbCrLf
        ' dv adds the scaled shear diameter and a twelfth of the top diameter: with 0.85 and 1.7
        ' this gives 95 + 0.85 + 0.1417 ≈ 95.99.
        UserC = c3 + as_txt + DL / 12
        Txt += "Distance from the top edge of the section to the center of the Tension reinforcement (dv) =" + CStr(UserC) + " cm" + vbCrLf

        EstimatePanel.Visible = 0
        TxtResult.Text = Txt


        ' Cleared after an estimate; the constructor reads this flag once the dialog closes.
        ValuesChanged = 0
    End Sub
    Private Sub CBX_Rtop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbRtopRebar.SelectedIndexChanged
        Dim Tens_Index = CmbRtopRebar.SelectedIndex
        Dim Item As String = CmbRtopRebar.SelectedItem
        ' Index 0 is skipped, so Rtop and its diameter text keep their previous values.
        If Tens_Index >= 1 Then
            Rtop = SlabDesign.RebarFrom(CountryLookup.Rebars(), Item)
            TxtRtopDiameter.Text = Rtop.Diameter * 0.85
        End If
    End Sub
    Private Sub CBX_Rv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbRvRebar.SelectedIndexChanged
        Dim ShearSelIndex = CmbRvRebar.SelectedIndex
        Dim Item As String = CmbRvRebar.SelectedItem
        ' As with the top bar, index 0 leaves Rv and its diameter text unchanged.
        If ShearSelIndex >= 1 Then
            Rv = SlabDesign.RebarFrom(CountryLookup.Rebars(), Item)
            TxtRvDiameter.Text = Rv.Diameter * 0.85
        End If
    End Sub
#End Region

End Class
