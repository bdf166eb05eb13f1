' A modal dialog edits the water settings of one stage in a design section and, on OK, writes them
' to a chosen range of stages. The five-argument constructor stores the section and stage indexes,
' fills the controls from `CountryLookup.DesignSections`, and then blocks in `ShowDialog`. OK or
' Cancel only hide the form. Afterwards the constructor checks `GetValues`, calls `GetWater` and
' `SummaryTableBuilder.ExamineAllLinks` if it is set, and then disposes the form. The Validating
' handlers keep focus in a box until its text passes, and `CustomPressures` holds a working copy
' of the stage's pressure profile until it is copied back.
Imports System.Xml

Public Class WaterData
	''' <summary>
	''' Set True only by the OK handler, and read by the constructor after `ShowDialog` returns.
	''' </summary>
	Public GetValues As Boolean = False

	Private nSectionCur As Integer
	Private nstageCur As Integer
	Private nstageWork As Integer

	''' <summary>
	''' Replaced in the five-argument constructor by a clone of the stage's `UPRESSL`, so editing it
	''' leaves the stage untouched until `GetWater` runs.
	''' </summary>
	Private CustomPressures As New UnitConversions.PressureProfile


	''' <summary>
	''' Only initialises and localises the form and passes it with the given document and node to
	''' `FormLocalizer.AddControlFormToXml`; it never shows the dialog.
	''' </summary>
	Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

		InitializeComponent()

		InitFormLocale()

		FormLocalizer.AddControlFormToXml(Me, xDoc, node)


	End Sub


	Public Sub New(ByRef UseRSide As Object, ByVal nW As Object, ByVal nSectionCur1 As Object, ByVal MyN As Object, ByRef Sender As Object)

		' Must be set first, because every later lookup into `DesignSections` uses it.
		nSectionCur = nSectionCur1

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		InitFormLocale()
		UpdateMyUnits(CountryLookup.DesignSections(nSectionCur).Geometry)
		nstageCur = MyN
		CustomPressures = CountryLookup.DesignSections(nSectionCur).Stages(nstageCur).UPRESSL.Clone


		Text = Text & txtIDcur & MyN
		' The max-stage box starts at the section's `Nstages`, so by default the custom range runs
		' up to the last stage.
		Me.MaxStageTextBox.Text = CountryLookup.DesignSections(nSectionCur).Nstages
		nstageWork = nW


		' Only if Use Right Wall is True then this feature is displayed.

		''''DESIGNS
		If CountryLookup.DesignSections(nSectionCur1).UseRightWall Then
			RightWallGroup.Visible = True
			Me.SubgradeGroup.Text = txtRightWall
			If UnitConversions.StageCount = 1 Then
				Me.SubgradeGroup.Text = txtRightWall & "Time Error"
			End If
		End If
		Dim Rb As Boolean = False
		' `Rb` is True only when `nW` equals 1.
		If nstageWork = 1 Then
			Rb = True
		End If
		UpdateMyWaterForm(MyN, Rb, nstageWork, CountryLookup.DesignSections(nSectionCur))


		' Blocks until an OK or Cancel handler hides the form. The controls are still alive then,
		' so `GetWater` can read them before `Dispose`.
		Me.ShowDialog()

		If GetValues Then

			GetWater(Me, MyN, nstageWork, CountryLookup.DesignSections(nSectionCur))
			SummaryTableBuilder.ExamineAllLinks(nSectionCur, CountryLookup.DesignSections())
		End If

		Me.Dispose()

	End Sub

	''' <summary>
	''' Throws for empty, non-numeric or negative text; zero passes. The sign test uses `CLng`,
	''' which rounds, so "-0.4" becomes 0 and is accepted.
	''' </summary>
	Private Sub ValidatePositiveNumber(ByVal box As Object)
		If box.Text.Length = 0 Then
			Throw New Exception("")
		End If
		Dim isNumber As Boolean = IsNumeric(CStr(box.Text))
		If Not isNumber Then
			Throw New Exception("")
		End If
		If isNumber AndAlso CLng(box.Text) < 0 Then
			Throw New Exception("")
		End If
	End Sub

	''' <summary>
	''' Unlike `ValidatePositiveNumber`, empty text is accepted here; only non-numeric text is
	''' rejected.
	''' </summary>
	Private Sub ValidateNumber(ByVal box As Object)
		If box.Text.Length = 0 Then
			box.Text = ""
			Return
		End If
		If Not IsNumeric(CStr(box.Text)) Then
			Throw New Exception("")
		End If
	End Sub

	Private Sub TXThydrostaticwater_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles HydrostaticTextBox.Validated, SubgradeTextBox.Validated
		ValidationErrors.SetError(sender, "")
	End Sub

	''' <summary>
	''' Setting `e.Cancel` keeps focus in the failing box until its text validates.
	''' </summary>
	Private Sub TXThydrostaticwater_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles HydrostaticTextBox.Validating, SubgradeTextBox.Validating
		Try
			ValidateNumber(sender)
		Catch ex As Exception
			e.Cancel = True
			ValidationErrors.SetError(sender, ex.Message)
		End Try
	End Sub

	Private Sub TXTgw_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles GatewayTextBox.Validated
		ValidationErrors.SetError(sender, "")
	End Sub

	Private Sub TXTgw_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GatewayTextBox.Validating
		Try
			ValidatePositiveNumber(sender)
		Catch ex As Exception
			e.Cancel = True
			ValidationErrors.SetError(sender, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinStageTextBox.Validated
		ValidationErrors.SetError(sender, "")
	End Sub

	''' <summary>
	''' The value is rounded by `CInt` and written back, so "2.6" becomes "3". The allowed range is
	''' 0 to the larger of the max box and `Nstages`; for example, with max box 2 and `Nstages` 4,
	''' any value 0 to 4 passes. Non-numeric max-box text makes `CInt` throw, and that error is
	''' shown on this box.
	''' </summary>
	Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MinStageTextBox.Validating
		Try
			ValidatePositiveNumber(sender)
			Dim value As Integer = CInt(sender.Text)
			sender.Text = value
			Dim upper As Integer = CInt(MaxStageTextBox.Text)
			upper = Math.Max(upper, CountryLookup.DesignSections(nSectionCur).Nstages)
			Dim lower As Integer = 0
			If value < lower Or value > upper Then
				Throw New Exception("" & CStr(lower) & "" & CStr(upper))
			End If
		Catch ex As Exception
			e.Cancel = True
			ValidationErrors.SetError(sender, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxStageTextBox.Validated
		ValidationErrors.SetError(sender, "")
	End Sub

	''' <summary>
	''' The range is max(0, min box) through `Nstages`; with min box 1 and `Nstages` 4, the values 1
	''' to 4 pass.
	''' </summary>
	Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MaxStageTextBox.Validating
		Try
			ValidatePositiveNumber(sender)
			Dim value As Integer = CInt(sender.Text)
			sender.Text = value
			Dim upper As Integer = CountryLookup.DesignSections(nSectionCur).Nstages
			Dim lower As Integer = CInt(MinStageTextBox.Text)
			lower = Math.Max(0, lower)
			If value < lower Or value > upper Then
				Throw New Exception("" & CStr(lower) & "" & CStr(upper))
			End If
		Catch ex As Exception
			e.Cancel = True
			ValidationErrors.SetError(sender, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Only `UnitLabel` takes `Coating`; every other label shows the `Panel` unit.
	''' </summary>
	Private Sub UpdateMyUnits(ByVal units As ProjectInfoHelper.ProjectInfo2)
		UnitLabel.Text = units.Coating
		HydrostaticUnitLabel.Text = units.Panel
		GroundwaterUnitLabel.Text = units.Panel
		SubgradeUnitLabel.Text = units.Panel
		DepthUnitLabel.Text = units.Panel
		WallLabel.Text = units.Panel
	End Sub

	Private Sub UpdateMyWaterForm(ByVal nStage As Integer, ByVal isWorking As Boolean, ByVal nWork As Integer, ByRef section As SummaryTableBuilder.DesignSection)
		' This default stays when the stored mode is outside 1 to 4. Type values other than 0 to 2
		' leave all three type radios as they were.
		NoneModeRadio.Checked = True
		Select Case section.Stages(nStage).WaterData.Mode
			Case 1
				NoneModeRadio.Checked = True
			Case 2
				PartialModeRadio.Checked = True
			Case 3
				FullModeRadio.Checked = True
			Case 4
				UserRadio.Checked = True
		End Select
		GatewayTextBox.Text = CStr(section.Water().Height)
		HydrostaticTextBox.Text = CStr(section.Stages(nStage).WaterData.Z)
		If section.Stages(nStage).WaterData.Type = 0 Then
			SubgradeRadio.Checked = True
		End If
		If section.Stages(nStage).WaterData.Type = 1 Then
			DewaterRadio.Checked = True
		End If
		If section.Stages(nStage).WaterData.Type = 2 Then
			GeneralGwtRadio.Checked = True
		End If
		UpdatePressuresCheck.Checked = section.Stages(nStage).WaterData.UpdatePressures
		UseLiningCheck.Checked = section.Stages(nStage).WaterData.UseLining
		' Only stage 0's `UseSprings` decides this, whichever stage is being edited.
		If Not section.Stages(0).UseSprings Then
			UpdatePressuresCheck.Visible = False
			SpringsCheck.Visible = False
		End If
		ConstantHeadCheck.Checked = section.Stages(nStage).WaterData.ConstantHead
		NoteLabel.Text = CStr(nStage) & "" & section.Stages(nStage).Name
	End Sub

	''' <summary>
	''' The default range comes from the min and max boxes. `RangeRadio` widens it to every stage,
	''' and `AllStagesRadio`, tested later, narrows it to `nStage` alone.
	''' </summary>
	Private Sub GetWater(ByRef frm As WaterData, ByVal nStage As Integer, ByVal nWork As Integer, ByRef section As SummaryTableBuilder.DesignSection)
		Dim i, keepZ As Integer
		Dim firstStage As Integer = CInt(MinStageTextBox.Text)
		Dim lastStage As Integer = CInt(MaxStageTextBox.Text)
		' `Nstages` is reset to the last stage index first, so a section whose `Stages()` count is
		' 5 gets `Nstages` 4 and a full range of 0 to 4.
		CountryLookup.DesignSections(nSectionCur).Nstages = CountryLookup.DesignSections(nSectionCur).Stages().Count - 1
		If RangeRadio.Checked Then
			firstStage = 0
			lastStage = CountryLookup.DesignSections(nSectionCur).Nstages
		End If
		If AllStagesRadio.Checked Then
			firstStage = nStage
			lastStage = nStage
		End If
		If CustomRangeRadio.Checked Then
			firstStage = firstStage
			lastStage = lastStage
		End If
		' The groundwater height goes to every wall from 1 to `GetNumberOfWalls`, independent of
		' the stage range.
		For iWall As Integer = 1 To section.GetNumberOfWalls()
			section.Walls(iWall).GroundWater.Height = CDbl(frm.GatewayTextBox.Text)
		Next
		For i = firstStage To lastStage
			Dim opts As FlowBoundaryHelpers.AnalysisOptions = section.Stages(i).WaterData
			If frm.NoneModeRadio.Checked Then
				opts.Mode = 1
			End If
			If frm.PartialModeRadio.Checked Then
				opts.Mode = 2
			End If
			If frm.FullModeRadio.Checked Then
				opts.Mode = 3
			End If
			If frm.UserRadio.Checked Then
				opts.Mode = 4
			End If
			If frm.SubgradeRadio.Checked Then
				opts.Type = 0
			End If
			If frm.DewaterRadio.Checked Then
				opts.Type = 1
			End If
			If frm.GeneralGwtRadio.Checked Then
				opts.Type = 2
			End If
			opts.UseLining = UseLiningCheck.Checked
			opts.UpdatePressures = UpdatePressuresCheck.Checked
			opts.ConstantHead = ConstantHeadCheck.Checked
			If keepZ = 0 Then
				opts.Z = CDbl(frm.HydrostaticTextBox.Text)
			End If
			' `PrimaryValue` is copied from `Z` after `Z` may have been changed just above.
			opts.PrimaryValue = opts.Z
			' `Clone` is called once per stage in the range, so each stage gets its own result
			' rather than the dialog's `CustomPressures` object.
			section.Stages(i).UPRESSL = CustomPressures.Clone
		Next
	End Sub

	''' <summary>
	''' When results already exist, the user must confirm. Choosing OK sets `GetValues` and clears
	''' `IsCalculated` on both the section and this stage. Cancelling the box still hides the form
	''' with `GetValues` False, so nothing is saved.
	''' </summary>
	Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
		If UnitConversions.IsCalculated Then
			Dim answer As Integer
			If UnitConversions.StageCount = 1 Then
				Dim msg As String = "" & ""
				Beep()
				answer = MsgBox(msg, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "")
			Else
				Dim msg As String = "" & ""
				Beep()
				answer = MsgBox(msg, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "")
			End If
			If answer = MsgBoxResult.Ok Then
				GetValues = True
				CountryLookup.DesignSections(nSectionCur).IsCalculated = False
				CountryLookup.DesignSections(nSectionCur).Stages(nstageCur).IsCalculated = False
			End If
		Else
			GetValues = True
		End If
		Me.Hide()
	End Sub

	''' <summary>
	''' Hides with `GetValues` False, so the constructor skips `GetWater`.
	''' </summary>
	Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
		Me.Hide()
	End Sub

	''' <summary>
	''' Each of the three type radios leaves at most one of the groundwater and subgrade boxes
	''' enabled: subgrade enables neither, dewater enables groundwater, and general enables
	''' subgrade.
	''' </summary>
	Private Sub RB_GWTatSubgrade_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubgradeRadio.CheckedChanged
		If SubgradeRadio.Checked Then
			GroundwaterTextBox.Enabled = False
			SubgradeTextBox.Enabled = False
		End If
	End Sub

	Private Sub RB_Dewater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DewaterRadio.CheckedChanged
		If DewaterRadio.Checked Then
			GroundwaterTextBox.Enabled = True
			SubgradeTextBox.Enabled = False
		End If
	End Sub

	Private Sub RB_GWTgeneral_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralGwtRadio.CheckedChanged
		If GeneralGwtRadio.Checked Then
			GroundwaterTextBox.Enabled = False
			SubgradeTextBox.Enabled = True
		End If
	End Sub

	Private Sub InitFormLocale()
		FormLocalizer.InitFormLocale(Me)
	End Sub

	''' <summary>
	''' The new-pressures and right-wall buttons are usable only while user mode is selected.
	''' </summary>
	Private Sub RB_User_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserRadio.CheckedChanged
		UserNewButton.Enabled = UserRadio.Checked
		RightWallButton.Enabled = UserRadio.Checked
		UserNewButton.Visible = UserRadio.Checked
	End Sub

	Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightWallCheck.CheckedChanged
		WallTextBox.Visible = RightWallCheck.Checked
		WallLabel.Visible = RightWallCheck.Checked
		WallNoteLabel.Visible = RightWallCheck.Checked
		WallPanel.Visible = RightWallCheck.Checked
	End Sub

	''' <summary>
	''' Constant head is offered only for full mode.
	''' </summary>
	Private Sub RBwaterFull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FullModeRadio.CheckedChanged
		ConstantHeadCheck.Visible = FullModeRadio.Checked
	End Sub

	''' <summary>
	''' Shows both checkboxes on any change, including unchecking, which reverses the hiding done
	''' for sections whose stage 0 has no springs.
	''' </summary>
	Private Sub CHK_UseLining_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseLiningCheck.CheckedChanged
		UpdatePressuresCheck.Visible = True
		SpringsCheck.Visible = True
	End Sub

	Private Sub BTN_UserNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserNewButton.Click
		' Hands over the dialog's own `CustomPressures` object, which `GetWater` later clones into
		' each stage.
		Dim pressuresForm As New FRM_CustomPressures(CustomPressures)
	End Sub
End Class
