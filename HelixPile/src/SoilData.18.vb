Imports DeepEx
Imports ED = HelixPile.EarthquakeDesign
Imports OOP = HelixPile.TransferOBjectsToPanel
Imports PL = HelixPile.PileLibrary
Imports PM = HelixPile.PileMaterialLibrary
Imports PS = HelixPile.ProjectStandard
Imports SD = HelixPile.SoilMechanicDesign
Imports SL = HelixPile.SoilLibrary
Imports SM = HelixPile.SectionDesigner

Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    Private Sub InitFormLocale()
        ' The form is localized first. Then every top-level item of each listed menu is passed to
        ' FormLocalizer.InitToolMenuItem together with the form name.
        Call FormLocalizer.InitFormLocale(Me)
        ' The loop variable is typed ToolStripMenuItem, so each listed menu may contain only menu
        ' items. A separator or other ToolStripItem would raise InvalidCastException, and nothing
        ' in this method catches it.
        For Each objMenu As ToolStripMenuItem In Me.AtmMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu1.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.EstimateMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.DrContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.SecondarySoilMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.PrimarySoilMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.CurrencyMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.LoadMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.SoilContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.KoNcMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.PrimaryContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.ClaySoftContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next

        For Each objMenu As ToolStripMenuItem In Me.KaCvMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.KpMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next

        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu2.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu3.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.CntmContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        ' FrCvClay1MenuItem is passed on its own, outside the menu loops.
        Call FormLocalizer.InitToolMenuItem(Me.FrCvClay1MenuItem, Me.Name)
        For Each objMenu As ToolStripMenuItem In Me.FrcvContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.FrPeakClayContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.FrPeakContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.SecondaryContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next

        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu4.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu5.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
        For Each objMenu As ToolStripMenuItem In Me.ParameterMenu6.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next

        For Each objMenu As ToolStripMenuItem In Me.SuEstContextMenu.Items
            Call FormLocalizer.InitToolMenuItem(objMenu, Me.Name)
        Next
    End Sub
    Private Sub PL_NSPT1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlNsptMenuItem.Click, PlNspt2MenuItem.Click, PlNspt3MenuItem.Click
        ' Three menu items share this handler. The layer index is the list index plus zero; with
        ' no selection it is negative and the handler exits.
        Dim soilIndex As Integer = LayerListBox.SelectedIndex + 0
        If soilIndex < 0 Then Exit Sub
        Dim bearTypeIndex As Integer
        Dim NSPT As Double
        Dim PL As Double
        Try
            ' NSPT comes from the text box, not from the layer. An empty or non-numeric entry
            ' fails the implicit conversion and leads to the message below.
            NSPT = NsptTextBox.Text
            ' The clicked item's index, read late-bound from sender, is passed to
            ' EstimatePLfromSPT as the bearing type, so each of the three items gives its own
            ' estimate.
            bearTypeIndex = sender.index
            PL = EarthPressure.EstimatePLfromSPT(NSPT, CountryLookup.Project3D.GeneralInfo.UnitSystem, bearTypeIndex)
            ' PL is rounded to two decimals (for example, 1.2345 becomes 1.23), and the box shows
            ' the stored value.
            _layers(soilIndex).PL = Math.Round(PL, 2)
            PlTextBox.Text = _layers(soilIndex).PL
        Catch ex As Exception
            MsgBox("Please enter NSPT", vbExclamation)
            NsptTextBox.Focus()
        End Try

    End Sub
    Private Sub BTN_EstPlFromSPT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EstPlFromSptButton.Click

        ' The position sums the tab control, PlGroup and the button's location with further terms.
        ' Only the Show call is guarded.
        Dim x As Integer = MainTabControl.Location.X + PlGroup.Location.X + sender.Location.X + 3 + sender.text
        Dim y As Integer = MainTabControl.Location.Y + PlGroup.Location.Y + sender.Location.Y + 69
        Try
            PlEstimateMenu.Show(Me, x, y)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub CHK_IsDrained_CheckedClicked(ByVal sender As Object, ByVal e As EventArgs) Handles IsDrainedCheckBox.Click
        Dim index = LayerListBox.SelectedIndex + 0
        If index < 0 Then Exit Sub

        ' This runs on Click, when Checked already holds the new state. Unchecked sets IsDrained
        ' and checked sets IsUndrained, and the two flags are always set opposite each other.
        If IsDrainedCheckBox.Checked = False Then
            _layers(index).IsDrained = True
            _layers(index).IsUndrained = False

        Else
            _layers(index).IsDrained = False
            _layers(index).IsUndrained = True

        End If


    End Sub
    Private Sub RB_Clay_EU_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ClayUsRadio.CheckedChanged, ClayEuRadio.CheckedChanged
        Dim b1 = False
        Dim b2 = False
        Try
            ' Tag 0 enables only EurTextBox, Tag 1 enables only InputBox13, and any other Tag
            ' disables both.
            Select Case sender.tag
                Case 0
                    b1 = True
                Case 1
                    b2 = True
            End Select
            EurTextBox.Enabled = b1
            InputBox13.Enabled = b2
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RB_Clay_EU_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClayUsRadio.Click, ClayEuRadio.Click
        Try
            Dim index = LayerListBox.SelectedIndex + 0
            ' Either radio resets SpringType to 0 and stores its Tag as SimpleClayType. Any error,
            ' including one from having no selection, is ignored.
            Dim t As Integer = sender.tag
            _layers(index).SpringType = 0
            _layers(index).SimpleClayType = t
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CHK_EnableKaKp_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub CHK_Auto_KaKP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AutoCheckBox.CheckedChanged
        Dim b1 = False
        ' When Auto is checked, KpGroup is enabled but always hidden and KaKpPanel is shown. When
        ' unchecked, KpGroup is disabled and both are hidden.
        If AutoCheckBox.Checked Then b1 = True

        KpGroup.Enabled = b1
        KpGroup.Visible = False
        KaKpPanel.Visible = b1
    End Sub
    Private Sub TOG_ShowTestData_PressedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ShowTestDataToggle.PressedChanged
        ' The first assignment is overridden inside the If. When pressed, the tab control stays
        ' hidden and the form widens by its width. When released, the tab control is shown and the
        ' form narrows to the description panel plus 16.
        MainTabControl.Visible = ShowTestDataToggle.Pressed
        If ShowTestDataToggle.Pressed = True Then
            Me.Width = DescriptionPanel.Location.X + DescriptionPanel.Width + 16 + MainTabControl.Width
            MainTabControl.Visible = False
        Else
            Me.Width = DescriptionPanel.Location.X + DescriptionPanel.Width + 16
            MainTabControl.Visible = True
        End If
        ' LeftPanel follows the new form width minus 26, so it is resized in either state.
        LeftPanel.Width = Me.Width - 26
        Me.Refresh()
    End Sub
    Private Sub BTN_ResetToRankine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetRankineButton.Click
        Dim msg As String
        Dim ttl As String
        ' Both branches build the same English message; only the title depends on whether
        ' StageCount is zero.
        If UnitConversions.StageCount = 0 Then
            ttl = "Set spring force vector"
            msg = "Please note that every section design" & vbCrLf

            msg = msg & "result will be reset to zero."
            msg = msg & vbCrLf
            msg = msg & "Do you want to continue?"
        Else
            ttl = "تعریف برای بردار نیروی فنر"
            msg = "Please note that every section design" & vbCrLf

            msg = msg & "result will be reset to zero."
            msg = msg & vbCrLf
            msg = msg & "Do you want to continue?"
        End If
        ' A YesNo box returns only Yes or No, so any answer other than Yes skips both resets.
        Dim k = MsgBox(msg, MsgBoxStyle.YesNo, ttl)
        If k = MsgBoxResult.Yes Then
            ' On Yes, the design-section results are cleared first and the layers are reset to
            ' Rankine second. A failure in the soil reset is ignored.
            Call MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections)
            Try
                Call Global.HelixPile.EarthPressure.ResetSoilsToRankine(_layers)
            Catch ex As Exception
            End Try
        End If

        Try
            ' The panel is reloaded from the selected layer whatever the answer, so it shows any
            ' reset values.
            Dim index As Integer = LayerListBox.SelectedIndex
            index += +0
            Call TransferSoiltoPanel(index)
        Catch ex As Exception

        End Try
    End Sub


End Class
