Partial Public Class SoilData
    Inherits Form

    ''' <summary>
    ''' Sets _isDirty to True, because 1 = 1 evaluates to True, so bond estimates from the menu
    ''' write to BondNails. It then shows ContextMenuStrip138 at an offset built from the parent and
    ''' the sender.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Me._isDirty = 1 = 1
        ' sender is Object, so Parent and Location are resolved late-bound.
        Dim X As Integer = Me.MainTabs.Location.X + sender.Parent.Location.X + 15 + sender.Location.X
        Dim Y As Integer = Me.MainTabs.Location.Y + sender.Parent.Location.Y + 843
        Try
            ContextMenuStrip138.Show(Me, X, Y)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets _isDirty to False, because 1 = 0 evaluates to False, so bond estimates write to Bond.
    ''' The menu's Y position also adds NailsGroup's offset.
    ''' </summary>
    Private Sub Button9N_Click(sender As Object, e As EventArgs) Handles Button9N.Click
        Me._isDirty = 1 = 0
        Dim X As Integer = Me.MainTabs.Location.X + sender.Parent.Location.X + 3 + sender.Location.X
        Dim Y As Integer = Me.MainTabs.Location.Y + Me.NailsGroup.Location.Y + sender.Parent.Location.Y + 69
        Try
            ContextMenuStrip139.Show(Me, X, Y)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Estimates the elastic modulus from Dr through ESTform_EloadomDR. It works only when both the
    ''' soil type combo and the model combo are at index 0; otherwise it shows a message and exits.
    ''' </summary>
    Private Sub EFromDRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EFromDrMenuItem.Click
        Dim errortext As String
        Dim eer1 = "Επιλέξτε ........"
        Dim tabs As Integer
        Try
            If Me.SoilTypeComboBox.SelectedIndex <> 0 Then
                errortext = "Ο υπολογισμός Ea μέσω Dr' ισχύει για ΑΜΜΟ'Υ "
                MsgBox(errortext, , "")
                Exit Sub
            End If
            If Me.ModelCombo.SelectedIndex <> 0 Then
                errortext = "Ο υπολογισμός δυνατός μόνο για ΑΜΜΟ'Υ Νορμάλ Φόρτισης"
                MsgBox(errortext, , "")
                Exit Sub
            End If
            ' tabs is first a field code for the focus step and later a layer index. A failure
            ' after the index is taken on the first layer still focuses DrTextBox.
            tabs = 0
            errortext = "Σφάλμα δεδομένων, ελέγξτε καταχωρήσεις Dr = "
            errortext = errortext & vbNewLine
            Dim Dr = CDbl(Me.DrTextBox.Text)
            ' A Dr of 8 or less, or non-numeric text, is rejected.
            If Dr <= 8 Then Throw New Exception
            ' The second constructor argument is read from ETextBox.
            Dim σv1 = CDbl(Me.ETextBox.Text)
            Dim dl1 = New ESTform_EloadomDR(Dr, σv1)
            tabs = Me.LayerListBox.SelectedIndex
            If dl1.Result Then
                ' The form's Eload is stored directly. DR passes through
                ' TEXT_ReturnParameterWhenDifferent with the label "Dr = " and the unit " (%) ".
                Me._layers(tabs).ElasticModulus = dl1.Eload
                Me._layers(tabs).DR = UnitConversions.TEXT_ReturnParameterWhenDifferent(Me._layers(tabs).DR, dl1.DR, "Dr = ", " (%) ")
                Me.ETextBox.Text = Me._layers(tabs).ElasticModulus
                Me.DrTextBox.Text = Me._layers(tabs).DR
            End If
        Catch ex As Exception
            MsgBox(errortext, , eer1)
            If Me.ShowTestDataToggle.Pressed = False Then Me.ShowTestDataToggle.Pressed = False
            If tabs = 0 Then Me.DrTextBox.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Estimates Eu from Su, PI and OCR through ESTform_EU_OCR_PI for the selected layer, then
    ''' stores Su, OCR and Eu. The validation builds errortext step by step.
    ''' </summary>
    Private Sub EuSuWithPIOCRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EuSuWithPiocrMenuItem.Click
        Dim tabs As Integer = 0
        Dim errortext As String
        Dim eer1 = "Επιλέξτε ........"
        errortext = "Σφάλμα δεδομένων, ελέγξτε καταχωρήσεις" & vbNewLine
        Dim tempError = ""

        Try
            ' Each label is appended before its check, so the message lists every label up to the
            ' failing one. Example: a failure on the third value shows the header followed by "Su
            ' = PI = OCR = ".
            errortext = errortext & "Su = "
            ' Su must be above 8. The parsed value is only checked; the Su used later comes from
            ' the layer.
            If CDbl(Me.InputBox18.Text) <= 8 Then Throw New Exception
            tempError = "PI = "
            ' tabs 3 and 2 are the codes the catch block maps to OcrTextBox and PiTextBox.
            tabs = 3
            errortext = errortext & tempError
            ' The value passed as PI is read from OcrTextBox and must be at least 9. The value
            ' passed as OCR is read from PiTextBox and must be at least 8.
            Dim PI = CDbl(Me.OcrTextBox.Text)
            If PI < 9 Then Throw New Exception
            tempError = "OCR = "
            tabs = 2
            errortext = errortext & tempError
            Dim OCR = CDbl(Me.PiTextBox.Text)
            If OCR < 8 Then Throw New Exception


            tabs = Me.LayerListBox.SelectedIndex
            ' Su is scaled by w for the form and divided by w again when stored.
            Dim Su = Me._layers(tabs).UndrainedShearStrength * CountryLookup.GeneralInfo.w
            Dim Eo = Me._layers(tabs).Eu
            Dim dl2 = New ESTform_EU_OCR_PI(PI, Eo, OCR, Su)
            If dl2.Result Then
                ' Math.Max keeps the stored Su at no less than 8 / w. Eu is taken from the form's
                ' EulerNumber.
                Me._layers(tabs).UndrainedShearStrength = Math.Max(dl2.SuValue, 8) / CountryLookup.GeneralInfo.w
                Me._layers(tabs).OCR = dl2.OCR
                Me._layers(tabs).Eu = dl2.EulerNumber

                Me.InputBox18.Text = Me._layers(tabs).UndrainedShearStrength
                Me.OcrTextBox.Text = Me._layers(tabs).OCR
                Me.EurTextBox.Text = Me._layers(tabs).Eu
            End If


        Catch ex As Exception
            MsgBox(errortext, , eer1)
            Me.MainTabControl.SelectTab(1)
            If Me.ShowTestDataToggle.Pressed = False Then Me.ShowTestDataToggle.Pressed = False
            If tabs = 0 Then Me.InputBox18.Focus()
            If tabs = 3 Then Me.OcrTextBox.Focus()
            If tabs = 2 Then Me.PiTextBox.Focus()

        End Try

    End Sub

    ''' <summary>
    ''' For soil type index 0, shows ContextMenuStrip22 at a position built from the button's Left,
    ''' Width and Top, ClayGroup's Top and fixed offsets. Any other soil type gets a message whose
    ''' title depends on StageCount.
    ''' </summary>
    Private Sub BTN_EST_EU_Click(success As Object, e As EventArgs) Handles BTN_EST_EU.Click
        If Me.SoilTypeComboBox.SelectedIndex = 0 Then
            Dim X = 76 + Me.BTN_EST_EU.Left + Me.BTN_EST_EU.Width + 1087
            Dim Y = Me.ClayGroup.Top + Me.BTN_EST_EU.Top + 1519
            Me.ContextMenuStrip22.Show(Me, X, Y)
        Else
            Dim errtxt, errmtxt As String
            If UnitConversions.StageCount = 0 Then
                errmtxt = UnitConversions.AppTitle & "(m)"
                errtxt = "Πεδίο 'Top of Layer': Απαιτείται αποθήκευση αρχικής κατάστασης - Βλέπε Κεφάλαιο Βοήθειας 4.10"
            Else
                errmtxt = "Απαιτείται αποθήκευση αρχικής κατάστασης"
                errtxt = "Πεδίο 'Top of Layer': Απαιτείται αποθήκευση αρχικής κατάστασης - Βλέπε Κεφάλαιο Βοήθειας 4.10"
            End If
            MsgBox(errtxt, , errmtxt)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shared by four preset items. Each item's Tag is parsed as a Poisson ratio and written to the
    ''' selected layer and InputBox05. A non-numeric Tag or a failed layer lookup is swallowed.
    ''' </summary>
    Private Sub SandLooseV04ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SandLooseV04ToolStripMenuItem.Click, SandMediumToolStripMenuItem.Click, SandDenseToolStripMenuItem.Click, SandVeryDenseToolStripMenuItem.Click
        Try
            Dim tabs = Me.LayerListBox.SelectedIndex
            Dim vs = CDbl(sender.Tag)
            Me._layers(tabs).PoissonRatio = vs
            Me.InputBox05.Text = vs


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picks the menu by soil type: indices 1 and 3 show ContextMenuStrip139r, index 0 shows
    ''' ContextMenuStrip142, and any other index shows nothing.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim X As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        Dim Y As Integer = Me.MainTabs.Location.Y + Me.EstimateSection.Location.Y + sender.Parent.Top + 69
        If Me.SoilTypeComboBox.SelectedIndex = 1 Or Me.SoilTypeComboBox.SelectedIndex = 3 Then
            Me.ContextMenuStrip139r.Show(Me, X, Y)
        End If
        If Me.SoilTypeComboBox.SelectedIndex = 0 Then
            Me.ContextMenuStrip142.Show(Me, X, Y)
        End If
    End Sub

    ''' <summary>
    ''' Same as the sand presets but shared by five items. The Tag value becomes the layer's Poisson
    ''' ratio.
    ''' </summary>
    Private Sub ClaySoftV04ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClaySoftV04MenuItem1.Click, ClaySoftV04MenuItem2.Click, ClaySoftV04MenuItem3.Click, ClaySoftV04MenuItem4.Click, ClaySoftV04MenuItem5.Click
        Try
            Dim tabs = Me.LayerListBox.SelectedIndex
            Dim vs = CDbl(sender.Tag)
            Me._layers(tabs).PoissonRatio = vs
            Me.InputBox05.Text = vs


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The item's Tag is multiplied by 241. For unit systems other than 3, it is then scaled by the
    ''' ratio of MaterialTable(0).L to the L entry at the current unit system. Example: a Tag of
    ''' 0.01 gives 2.41 before that unit scaling.
    ''' </summary>
    Private Sub Gravel001CmsecToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GravelCmsecMenuItem1.Click, GravelCmsecMenuItem2.Click, GravelCmsecMenuItem3.Click, GravelCmsecMenuItem4.Click, GravelCmsecMenuItem5.Click, GravelCmsecMenuItem6.Click
        Try
            Dim Kz = CDbl(sender.Tag)
            Dim ab As Double = 241
            Kz = Kz * ab
            If CountryLookup.GeneralInfo.UnitSystem <> 3 Then
                Kz = Kz * (UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem).L)
            End If
            Kz = Math.Round(Kz, 23)
            Dim tabs = Me.LayerListBox.SelectedIndex
            Me._layers(tabs).ShearStiffnessZ = Kz
            Me.KyBox.Text = Kz

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows ClaySoftContextMenu to the right of the button, offset by PermeabilityGroup's Top.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim X As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        Dim Y As Integer = Me.MainTabs.Location.Y + Me.PermeabilityGroup.Top + sender.Parent.Top + 69
        Me.ClaySoftContextMenu.Show(Me, X, Y)
    End Sub

    ''' <summary>
    ''' Derives the X stiffness by multiplying the value in KyBox by the item's Tag. Any parse
    ''' failure is swallowed, and the layer is left unchanged.
    ''' </summary>
    Private Sub Kx3KzToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtraMenuItem1.Click, ExtraMenuItem2.Click
        Try
            Dim Kza = CDbl(Me.KyBox.Text)
            Dim kg = CDbl(sender.Tag)
            Dim Kx = Kza * kg
            Kx = Math.Round(Kx, 23)
            Dim tabs = Me.LayerListBox.SelectedIndex
            Me._layers(tabs).ShearStiffnessX = Kx
            Me.KxBox.Text = Kx
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows PrimaryContextMenu at the same position scheme as Button2.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim X As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        Dim Y As Integer = Me.MainTabs.Location.Y + Me.PermeabilityGroup.Top + sender.Parent.Top + 69
        Me.PrimaryContextMenu.Show(Me, X, Y)
    End Sub
End Class
