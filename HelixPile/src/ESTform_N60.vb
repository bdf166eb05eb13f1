''' <summary>
''' A dialog that estimates a corrected SPT N60 value from a blow count, effective vertical stress
''' and hammer value, using one of two methods chosen by radio buttons. The second constructor loads
''' the inputs, checks the matching radio button (whose CheckedChanged handler does the first
''' calculation) and then shows itself modally. Validated handlers re-read the text boxes and
''' recompute through UpdateEqN60 with the method held in Eq60. OK and the other button only hide
''' the form, so the caller can read CorrectedN60 and Result afterwards.
''' </summary>
Public NotInheritable Class ESTform_N60
    Public CorrectedN60 As Double
    Public Result As Boolean
    Public EffectiveStress As Double
    Public HammerEnergy As Double
    Public SptCount As Double
    Public UnitSystem As Integer
    ''' <summary>
    ''' Current method: 1 or 2 selects an equation in UpdateEqN60; any other value matches no case
    ''' there.
    ''' </summary>
    Dim Eq60 As Integer = 0
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because the localizer needs the controls to exist.
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub
    Sub New(ByVal NSPT1 As Double, ByVal EQ As Integer, ByVal MyResult As Boolean, ByVal SVE1 As Double, ByVal n1 As Double, ByVal MyU1 As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        SptCount = NSPT1 : EffectiveStress = SVE1 : HammerEnergy = n1
        SptTextBox.Text = SptCount : HammerTextBox.Text = HammerEnergy : SVeffTextBox.Text = EffectiveStress
        Me.UnitLabel.Text = CountryLookup.GeneralInfo().c
        UnitSystem = CountryLookup.GeneralInfo().UnitSystem
        ' Inputs of 1 or less become 1, so EQ = 0 selects the first method. EQ = 2 keeps the
        ' second, and EQ = 3 is stored unchanged with no radio button checked.
        If EQ <= 1 Then
            Eq60 = 1
        Else
            Eq60 = EQ
        End If

        ' Setting Checked raises CheckedChanged, which fills the labels and result box before the
        ' dialog appears.
        Select Case Eq60
            Case 1
                Me.LiaoRadio.Checked = True
            Case 2
                Me.JamiolkowskiRadio.Checked = True
        End Select

        ' ShowDialog blocks, so New returns only after OK or the other button hides the form.
        Me.ShowDialog()
    End Sub

    Private Sub BTN_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Result = True

        ' Implicit text-to-Double conversion throws on non-numeric text, which is stored as 0.
        Try
            CorrectedN60 = ResultTextBox.Text
        Catch ex As Exception
            CorrectedN60 = 0
        End Try

        ' Hide, not Close, keeps the instance alive so its public fields stay readable.
        Me.Hide()
    End Sub

    Private Sub RibbonButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Result = False

        Me.Hide()
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so this runs whenever the state of
    ''' this button flips.
    ''' </summary>
    Private Sub RB_Liao_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LiaoRadio.CheckedChanged
        SptCount = SptTextBox.Text
        EffectiveStress = SVeffTextBox.Text
        HammerEnergy = HammerTextBox.Text
        Eq60 = 1
        UpdateEqN60(1, SptCount, HammerEnergy, EffectiveStress, UnitSystem)
    End Sub
    Private Sub RB_Jamiolkowski_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles JamiolkowskiRadio.CheckedChanged
        SptCount = SptTextBox.Text
        EffectiveStress = SVeffTextBox.Text
        HammerEnergy = HammerTextBox.Text
        Eq60 = 2
        UpdateEqN60(2, SptCount, HammerEnergy, EffectiveStress, UnitSystem)

    End Sub

    Private Sub UpdateEqN60(ByVal method As Integer, ByRef spt As Integer, ByVal hammer As Double, ByVal stress As Double, ByVal units As Integer)
        Dim CN As Double
        Me.N60ValueLabel.Text = Math.Round(spt, 0)
        Dim N60Est_USCS As Double
        Dim TB_Words As Double
        ' If an estimate call throws, N60Est_USCS and CN remain 0 and the labels below still
        ' update with those zeros.
        Try
            Select Case method
                Case 1
                    N60Est_USCS = EarthPressure.Soil_EST_N60_LiaoWhitman(spt, stress, hammer, units, CN)
                    TB_Words = 17
                Case 2
                    N60Est_USCS = EarthPressure.Soil_EST_N60_Jamiolkowski(spt, stress, hammer, units, CN)
                    TB_Words = 33
            End Select
        Catch ex As Exception
        End Try

        ' Values are rounded only for display; the result box holds the estimate to zero decimals,
        ' which becomes CorrectedN60 on OK.
        Me.CorrectedValueLabel.Text = Math.Round(hammer, 1) & " hammer"
        Me.StressLabel.Text = Math.Round(CN, 1) & " ; SVeff = " & Math.Round(stress, 1)
        Me.EquationLabel.Text = TB_Words
        Me.ResultTextBox.Text = Math.Round(N60Est_USCS, 0)

    End Sub
    Private Sub TXT_SVeff_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SVeffTextBox.Validated
        Me.ValidationErrors.SetError(DirectCast(sender, Control), "") 'To delete Error provider Mark
        SptCount = SptTextBox.Text
        EffectiveStress = SVeffTextBox.Text
        HammerEnergy = HammerTextBox.Text
        UpdateEqN60(Eq60, SptCount, HammerEnergy, EffectiveStress, UnitSystem)
    End Sub

    ''' <summary>
    ''' Validated runs only when this handler does not cancel, so a bad value keeps focus here and
    ''' skips the recalculation.
    ''' </summary>
    Private Sub TXT_SVeff_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SVeffTextBox.Validating
        Try
            UnitConversions.GetTextBox(sender, 0, True, EffectiveStress, True)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(DirectCast(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_nSPT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SptTextBox.Validated
        Me.ValidationErrors.SetError(DirectCast(sender, Control), "") 'To delete Error provider Mark
        SptCount = SptTextBox.Text
        EffectiveStress = SVeffTextBox.Text
        HammerEnergy = HammerTextBox.Text
        UpdateEqN60(Eq60, SptCount, HammerEnergy, EffectiveStress, UnitSystem)
    End Sub

    Private Sub TXT_nSPT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SptTextBox.Validating
        Try
            ' A parse failure here is reported with a fixed message instead of the exception text.
            UnitConversions.GetTextBox(sender, 0, True, SptCount, True)

        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(DirectCast(sender, Control), "Must be number")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other two boxes, no recalculation happens here; a new hammer value is used once
    ''' another box validates or a radio button changes.
    ''' </summary>
    Private Sub TXT_nHAMMER_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HammerTextBox.Validated
        Me.ValidationErrors.SetError(DirectCast(sender, Control), "") 'To delete Error provider Mark
    End Sub

    Private Sub TXT_nHammer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles HammerTextBox.Validating
        Try
            UnitConversions.GetTextBox(sender, 0, True, HammerEnergy, True)
            HammerEnergy = Math.Min(HammerEnergy, 88)
            ' Values outside 87 to 373 prompt to reset to 317; answering No keeps the entered
            ' value.
            If HammerEnergy < 87 Or HammerEnergy > 373 Then
                Dim DR As Integer = MsgBox("The permissible range of nHammer is 87 to 373. Do you want change to Standard value(317) ?", MsgBoxStyle.YesNo, "nHammer")
                If DR = vbYes Then
                    HammerEnergy = 317
                End If
            End If
            ' Writes the final value back so the box shows what was kept.
            HammerTextBox.Text = HammerEnergy
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(DirectCast(sender, Control), ex.Message)
        End Try
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
