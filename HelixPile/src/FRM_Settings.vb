' A settings dialog that copies project and application state into its controls, lets the user
' edit it, and writes chosen values back. The Boolean constructor reads code indices from the
' selected design section, relabels some controls, fills every control through UpdateMyForm and
' loads a logo image. It then shows itself modally and disposes when the dialog ends. OK runs
' SaveDefault, which joins company, engineer, option index and unit choice into one text record
' written through file number 45. OpenDefault reads such a record back through the same file
' number, in the same field order.
Option Strict Off
Public Class FRM_Settings
	''' <summary>
	''' These hold code indices copied from the selected design section at construction;
	''' SizeStandard is passed on to UpdateMyForm.
	''' </summary>
	Private NomenFrame2, Frm2, Frm2Stat, Nomen, Frame, Frm1, Frm1Stat, SizeStandard As Integer
	Private CurFont As Drawing.Font
	Private FontLoad As Boolean = NumericConstants.GetInt(1) <> 0
	Private AutoSavEvery As Integer = -1
	Private OrgXValue, OrgYValue As Double
	''' <summary>
	''' Public so the caller can read it after the dialog closes; Button1_Click sets it.
	''' </summary>
	Public ResetDefaultB As Boolean
	Private IsFirstTime As Boolean
	Private LogoBitmap As Drawing.Bitmap = Nothing

	''' <summary>
	''' This constructor only localizes the form and registers its controls under the given XML
	''' node; it neither reads project state nor shows the dialog.
	''' </summary>
	Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
		InitializeComponent()
		InitFormLocale()
		FormLocalizer.AddControlFormToXml(Me, xDoc, node)
		' OkButton has no Handles clause, so each constructor wires its click to BTNOk_Click by
		' hand.
		AddHandler OkButton.Click, AddressOf BTNOk_Click
	End Sub

	''' <summary>
	''' This constructor runs the whole dialog: ShowDialog blocks until the form is hidden or
	''' closed, and the form is disposed before New returns.
	''' </summary>
	Public Sub New(IsFirstTimeB As Boolean)

		' This call is required by the Windows Form Designer.
		InitializeComponent()
		InitFormLocale()

		' Add any initialization after the InitializeComponent() call.
		IsFirstTime = IsFirstTimeB

		' These reads are not inside a Try, so UnitConversions.SelectedLoadCase must be a valid
		' index into DesignSections or construction fails here.
		SizeStandard = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard

		Nomen = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SteelCodeIndex

		Frame = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ConcCodeIndex

		Frm1 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportConcCodeALL

		Frm1Stat = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportConcCodeULT

		Frm2 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeALL

		Frm2Stat = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT

		' Labels and combo lists are replaced only for this option index; otherwise the localized
		' designer text stays. Each list is cleared first so it holds exactly these entries, which
		' the SelectedIndex values set in UpdateMyForm index into.
		If AppState.OptionIndex = NumericConstants.GetInt(0) Then
			FontFamilyTextBox.LabelText = StringResources.Decode("", 58816)
			SectionTypeCombo.LabelText = StringResources.Decode("", 59466)
			SectionTypeCombo.Items.Clear()
			SectionTypeCombo.Items.Add(StringResources.Decode("", 58773))
			SectionTypeCombo.Items.Add(StringResources.Decode("", 62499))
			SectionTypeCombo.Items.Add(StringResources.Decode("", 61470))

			ConcreteTypeCombo.LabelText = StringResources.Decode("", 63415)
			ConcreteTypeCombo.Items.Clear()
			ConcreteTypeCombo.Items.Add(StringResources.Decode("", 58773))
			ConcreteTypeCombo.Items.Add(StringResources.Decode("", 58300))
			ConcreteTypeCombo.Items.Add(StringResources.Decode("", 58442))
			ConcreteTypeCombo.Items.Add(StringResources.Decode("", 62499))

			NumericInput.LabelText = StringResources.Decode("", 60528)
			StackDiagramCombo.LabelText = StringResources.Decode("", 59679)

			StackDiagramCombo.Items.Clear()
			StackDiagramCombo.Items.Add(StringResources.Decode("", 59501))
			StackDiagramCombo.Items.Add(StringResources.Decode("", 63490))
			StackDiagramCombo.Items.Add(StringResources.Decode("", 60899))
			StackDiagramCombo.Items.Add(StringResources.Decode("", 59533))
			StackDiagramCombo.Items.Add(StringResources.Decode("", 62900))

			SelectFontsButton.Text = StringResources.Decode("", 59095)
		End If
		' This must follow the item filling above, because UpdateMyForm sets SelectedIndex on
		' these combos.
		UpdateMyForm(Me, CountryLookup.Project3D.GeneralInfo, SizeStandard)
		Try
			' CurFont starts as the common font so the font picker opens on the current choice.
			CurFont = AppState.CommonFont
		Catch uuux As Exception

		End Try

		OptionsListBox.SelectedIndex = AppState.OptionIndex

		Try
			' If the logo file exists under the special folder it replaces ReportModule.LogoImage;
			' any failure is swallowed and the previous logo stays.
			Dim sPath As String = Environment.GetFolderPath(CType(NumericConstants.GetInt(16), Environment.SpecialFolder)).ToString & StringResources.Decode("", 58127)
			sPath = sPath & UnitConversions.FileNameZ & StringResources.Decode("", 63595)
			If My.Computer.FileSystem.FileExists(sPath) Then
				ReportModule.LogoImage = CType(Drawing.Image.FromFile(sPath), Drawing.Bitmap)

			End If
		Catch exxr As Exception


		End Try
		' This runs outside the Try, so ReportModule.LogoImage must already hold an image when no
		' file was loaded; GetHbitmap makes a GDI bitmap from which the preview image is built.
		LogoPictureBox.Image = Drawing.Image.FromHbitmap(ReportModule.LogoImage.GetHbitmap)

		' Registered before ShowDialog, which blocks until the dialog ends.
		AddHandler OkButton.Click, AddressOf BTNOk_Click
		ShowDialog()
		MyBase.Dispose()

	End Sub

	''' <summary>
	''' Copies names, unit system, autosave, display flags and fonts into the controls, then picks
	''' the three combo selections from ground-layer and design-section data. Each unit test
	''' compares info.UnitSystem with one constant and sets that radio from a constant comparison.
	''' </summary>
	Private Sub UpdateMyForm(ByRef form As FRM_Settings, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef unitIndex As Integer)
		CompanyTextBox.Text = UnitConversions.CompanyName
		EngineerTextBox.Text = UnitConversions.AuthorName
		If info.UnitSystem = NumericConstants.GetInt(0) Then
			form.UnitRadioZero.Checked = NumericConstants.GetInt(0) <> 0
		End If
		If info.UnitSystem = NumericConstants.GetInt(3) Then
			form.UnitRadioThree.Checked = NumericConstants.GetInt(0) <> 0
		End If
		If info.UnitSystem = NumericConstants.GetInt(2) Then
			form.UnitRadioTwo.Checked = NumericConstants.GetInt(0) <> 0
		End If
		If info.UnitSystem = NumericConstants.GetInt(15) Then
			form.UnitRadioFifteen.Checked = NumericConstants.GetInt(0) <> 0
		End If
		If info.UnitSystem = NumericConstants.GetInt(16) Then
			form.UnitRadioSixteen.Checked = NumericConstants.GetInt(0) <> 0
		End If
		If info.UnitSystem = NumericConstants.GetInt(17) Then
			form.UnitRadioSeventeen.Checked = NumericConstants.GetInt(0) <> 0
		End If
		EnableNumericCheck.Checked = UnitConversions.AutoSave
		NumericInput.Text = CStr(ModMain.AutoSaveTime)
		SaveOnExitCheck.Checked = AppState.OpenWelcomeOnStartup
		DisplayOptionThree.Checked = AppState.DisplayOptionThreeOn
		DisplayOptionTwo.Checked = AppState.DisplayOptionTwoOn
		DisplayOptionOne.Checked = AppState.DisplayOptionOneOn
		DisplayOptionFive.Checked = AppState.DisplayOptionFiveOn
		FontFamilyTextBox.Text = AppState.CommonFont.FontFamily.Name.ToString
		FontSizeCombo.Text = AppState.CommonFont.Size.ToString
		HeadingFontSizeCombo.Text = AppState.HeadingFont.Size.ToString
		TitleFontSizeCombo.Text = UnitConversions.TitleFont.Size.ToString
		BoldToggle.Pressed = UnitConversions.TitleFont.Bold
		Dim index, layerIndex As Integer
		Dim showRight, showLeft As Boolean
		Dim leftType, rightType As Integer
		' Priority values 0, 2 and 3 each map to an index; any other value keeps the initial
		' index, and a failing lookup or out-of-range index is swallowed, leaving the combo as it
		' was.
		Try
			index = NumericConstants.GetInt(1)
			Select Case UnitConversions.GroundLayers(NumericConstants.GetInt(19)).Priority
				Case 0
					index = NumericConstants.GetInt(1)
				Case 2
					index = NumericConstants.GetInt(0)
				Case 3
					index = NumericConstants.GetInt(3)
			End Select
			SectionTypeCombo.SelectedIndex = index
		Catch ex As Exception
		End Try
		' If this lookup throws, showLeft and showRight stay False and the mapping below runs on
		' those defaults.
		Try
			layerIndex = NumericConstants.GetInt(1)
			showLeft = UnitConversions.GroundLayers(layerIndex).FillArea
			showRight = UnitConversions.GroundLayers(layerIndex).ShowBars
		Catch ex As Exception
		End Try
		' The branches are tested in order and the first match wins; with no match the index keeps
		' its initial value. Example: both flags True take the first branch and give GetInt(3).
		index = NumericConstants.GetInt(1)
		If showLeft And showRight Then
			index = NumericConstants.GetInt(3)
		ElseIf showLeft And If(showRight, 1, 0) = NumericConstants.GetInt(1) Then
			index = NumericConstants.GetInt(2)
		ElseIf If(showLeft, 1, 0) = NumericConstants.GetInt(1) And If(showRight, 1, 0) = NumericConstants.GetInt(1) Then
			index = NumericConstants.GetInt(1)
		ElseIf If(showLeft, 1, 0) = NumericConstants.GetInt(1) And showRight Then
			index = NumericConstants.GetInt(0)
		End If
		' Not inside a Try, so an index outside this combo's item range throws here.
		ConcreteTypeCombo.SelectedIndex = index
		index = NumericConstants.GetInt(1)
		' leftType and rightType stay 0 if the section lookup throws.
		Try
			leftType = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeL
			rightType = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeR
		Catch ex As Exception
		End Try
		' Four left/right pairs map to indices; any other pair keeps the initial index. Example:
		' leftType -1 and rightType -1 skip the first test and take the second, giving GetInt(3).
		If leftType = -1 And rightType = NumericConstants.GetInt(0) Then
			index = NumericConstants.GetInt(0)
		ElseIf leftType = -1 And rightType = -1 Then
			index = NumericConstants.GetInt(3)
		ElseIf leftType = NumericConstants.GetInt(0) And rightType = NumericConstants.GetInt(0) Then
			index = NumericConstants.GetInt(2)
		ElseIf leftType = NumericConstants.GetInt(1) And rightType = NumericConstants.GetInt(1) Then
			index = NumericConstants.GetInt(15)
		End If
		StackDiagramCombo.SelectedIndex = index
	End Sub

	''' <summary>
	''' Apply: fills empty names with a placeholder, pushes the company into the selected section
	''' and GeneralInfo, the engineer into UnitConversions.AuthorName, and stores the option index
	''' and two flags. Nothing is written to disk here.
	''' </summary>
	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
		If CompanyTextBox.Text = "" Then
			CompanyTextBox.Text = StringResources.Decode("", 59179)
		End If
		If EngineerTextBox.Text = "" Then
			EngineerTextBox.Text = StringResources.Decode("", 59179)
		End If
		CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company = CompanyTextBox.Text
		CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company
		' GeneralInfo takes the company through the section, so both end up with the same text.
		CountryLookup.Project3D.GeneralInfo.Company = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company
		UnitConversions.AuthorName = EngineerTextBox.Text
		AppState.UseAsDefault = NumericConstants.GetInt(0) <> 0
		AppState.OptionIndex = OptionsListBox.SelectedIndex
		ResetDefaultB = NumericConstants.GetInt(0) <> 0
	End Sub

	''' <summary>
	''' Builds a four-field record of company, author, option index and unit index, each followed by
	''' the same separator, and writes it to a file in a folder under a special folder. OpenDefault
	''' parses fields in this order, so the two must change together.
	''' </summary>
	Private Sub SaveDefault()
		Dim fileName, content As String
		Dim unitIndex As Integer = NumericConstants.GetInt(0)
		If CompanyTextBox.Text = "" Then
			CompanyTextBox.Text = StringResources.Decode("", 62032)
		End If
		If EngineerTextBox.Text = "" Then
			EngineerTextBox.Text = StringResources.Decode("", 62032)
		End If
		CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company = CompanyTextBox.Text
		UnitConversions.CompanyName = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company
		UnitConversions.AuthorName = EngineerTextBox.Text
		AppState.OptionIndex = OptionsListBox.SelectedIndex
		' The radios are tested in order, so if several were checked the last one tested would
		' win; with none checked unitIndex keeps its initial value.
		If UnitRadioZero.Checked Then
			unitIndex = NumericConstants.GetInt(0)
		End If
		If UnitRadioThree.Checked Then
			unitIndex = NumericConstants.GetInt(3)
		End If
		If UnitRadioTwo.Checked Then
			unitIndex = NumericConstants.GetInt(2)
		End If
		If UnitRadioFifteen.Checked Then
			unitIndex = NumericConstants.GetInt(15)
		End If
		If UnitRadioSixteen.Checked Then
			unitIndex = NumericConstants.GetInt(16)
		End If
		If UnitRadioSeventeen.Checked Then
			unitIndex = NumericConstants.GetInt(17)
		End If
		content = content & CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Company & StringResources.Decode("", 59496)
		content = content & UnitConversions.AuthorName & StringResources.Decode("", 59496)
		content = content & CStr(AppState.OptionIndex) & StringResources.Decode("", 59496)
		content = content & CStr(unitIndex) & StringResources.Decode("", 59496)
		' This flag comes from the check box but is not part of the written record.
		AppState.OpenWelcomeOnStartup = SaveOnExitCheck.Checked
		' This path is replaced when the folder exists; if the folder is missing nothing is
		' written and no error is shown.
		fileName = UnitConversions.ProjectFolder & StringResources.Decode("", 61878)
		Dim folder As String
		Try
			' Closes file number 45 in case an earlier read or write left it open; the error
			' raised when it is not open is ignored.
			FileClose(NumericConstants.GetInt(45))
		Catch ex As Exception
		End Try
		folder = Environment.GetFolderPath(CType(NumericConstants.GetInt(16), Environment.SpecialFolder)).ToString & StringResources.Decode("", 57368)
		folder = folder & UnitConversions.FileNameZ & StringResources.Decode("", 57402)
		If My.Computer.FileSystem.DirectoryExists(folder) Then
			Try
				fileName = folder & StringResources.Decode("", 60832)
				' Open, write or close errors are shown as exception text and the save is
				' abandoned.
				FileOpen(NumericConstants.GetInt(45), fileName, CType(NumericConstants.GetInt(3), OpenMode))
				PrintLine(NumericConstants.GetInt(45), content)
				FileClose(NumericConstants.GetInt(45))
			Catch ex As Exception
				MessageBox.Show(ex.ToString)
			End Try
		End If
	End Sub

	''' <summary>
	''' Prefers the per-user file when it exists, else a file under the project folder. All lines
	''' are joined with a separator, then GetTextToChar extracts four fields in turn, each time
	''' moving position past the value plus a constant offset.
	''' </summary>
	Private Sub OpenDefault()
		Dim content As String = Nothing
		Dim position As Integer
		Dim value As String = UnitConversions.ProjectFolder & StringResources.Decode("", 60634)
		Dim line As String
		Dim lastIndex As Integer
		Dim unitValue As Integer
		Dim userPath As String = Environment.GetFolderPath(CType(NumericConstants.GetInt(16), Environment.SpecialFolder)).ToString & StringResources.Decode("", 61742)
		userPath = userPath & UnitConversions.FileNameZ & StringResources.Decode("", 61397)
		If My.Computer.FileSystem.FileExists(userPath) Then
			value = userPath
		End If
		Try
			' If opening fails, for example because file 45 is still open, the file is closed and
			' opened once more; a second failure reaches the outer Catch.
			Try
				FileOpen(NumericConstants.GetInt(45), value, CType(NumericConstants.GetInt(0), OpenMode))
			Catch ex As Exception
				FileClose(NumericConstants.GetInt(45))
				FileOpen(NumericConstants.GetInt(45), value, CType(NumericConstants.GetInt(0), OpenMode))
			End Try
			Do While Not EOF(NumericConstants.GetInt(45))
				line = LineInput(NumericConstants.GetInt(45))
				content = content & line & StringResources.Decode("", 57555)
			Loop
			FileClose(NumericConstants.GetInt(45))
			lastIndex = content.Length - NumericConstants.GetInt(0)
			CompanyTextBox.Text = UnitConversions.GetTextToChar(content, position, lastIndex, StringResources.Decode("", 57555), NumericConstants.GetInt(0) <> 0)
			value = CompanyTextBox.Text
			position = position + value.Length + NumericConstants.GetInt(3)
			EngineerTextBox.Text = UnitConversions.GetTextToChar(content, position, lastIndex, StringResources.Decode("", 57555), NumericConstants.GetInt(0) <> 0)
			value = EngineerTextBox.Text
			position = position + value.Length + NumericConstants.GetInt(3)
			value = UnitConversions.GetTextToChar(content, position, lastIndex, StringResources.Decode("", 57555), NumericConstants.GetInt(0) <> 0)
			' The stored option index is offset by a constant before it selects a list entry.
			OptionsListBox.SelectedIndex = CInt(CDbl(value) - NumericConstants.GetDouble(9))
			position = position + value.Length + NumericConstants.GetInt(3)
			value = UnitConversions.GetTextToChar(content, position, lastIndex, StringResources.Decode("", 57555), NumericConstants.GetInt(0) <> 0)
			unitValue = CInt(value)
			position = position + value.Length + NumericConstants.GetInt(3)
		Catch ex As Exception
			' On any failure the exception text is shown and the controls fall back to the values
			' held in UnitConversions and the project.
			MessageBox.Show(ex.ToString)
			CompanyTextBox.Text = UnitConversions.CompanyName
			EngineerTextBox.Text = UnitConversions.AuthorName
			OptionsListBox.SelectedIndex = CInt(value)
			UpdateMyForm(Me, CountryLookup.Project3D.GeneralInfo, SizeStandard)
		End Try
		' Runs on both the success and the failure path.
		SaveOnExitCheck.Checked = AppState.OpenWelcomeOnStartup
	End Sub

	''' <summary>
	''' Hide ends the ShowDialog call in the constructor, which then disposes the form.
	''' </summary>
	Private Sub BTNOk_Click(sender As Object, e As EventArgs)
		SaveDefault()
		Me.Hide()
	End Sub

	''' <summary>
	''' Cancel hides without saving; anything already applied with Apply stays applied.
	''' </summary>
	Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
		Me.Hide()
	End Sub

	''' <summary>
	''' Fills an empty name with a placeholder, then copies the engineer into GeneralInfo and into
	''' each design section the loop visits.
	''' </summary>
	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles ApplyEngineerButton.Click
		If EngineerTextBox.Text = "" Then
			EngineerTextBox.Text = StringResources.Decode("", 59094)
		End If
		CountryLookup.Project3D.GeneralInfo.Engineer = EngineerTextBox.Text
		For sectionIndex As Integer = NumericConstants.GetInt(1) To CountryLookup.Project3D.DesignSections.GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
			CountryLookup.Project3D.DesignSections(sectionIndex).ProjectInfo.Engineer = EngineerTextBox.Text
			CountryLookup.Project3D.DesignSections(sectionIndex).ProjectInfo.Engineer = EngineerTextBox.Text
		Next
	End Sub

	''' <summary>
	''' The picker starts on CurFont; any error keeps the previous CurFont and leaves the text boxes
	''' unchanged.
	''' </summary>
	Private Sub BTN_SelectFonts_Click(sender As Object, e As EventArgs) Handles SelectFontsButton.Click
		Try
			FontPicker.Font = CurFont
			FontPicker.ShowDialog()
			CurFont = FontPicker.Font
			Dim familyName As String = CurFont.FontFamily.Name.ToString
			FontFamilyTextBox.Text = familyName
			FontSizeCombo.Text = CStr(CurFont.Size)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Also fires when UpdateMyForm changes Checked, so the input's enabled state follows the
	''' loaded autosave flag.
	''' </summary>
	Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles EnableNumericCheck.CheckedChanged
		NumericInput.Enabled = EnableNumericCheck.Checked
	End Sub

	Private Sub InitFormLocale()
		FormLocalizer.InitFormLocale(Me)
	End Sub

	''' <summary>
	''' selectReportLogo fills LogoBitmap by reference; the preview changes only when a bitmap came
	''' back, and ReportModule.LogoImage is not touched here.
	''' </summary>
	Private Sub BTN_SelectLogo_Click(sender As Object, e As EventArgs) Handles SelectLogoButton.Click
		Dim logoPath As String = Nothing
		FRM_Reports.selectReportLogo(logoPath, LogoBitmap)
		If LogoBitmap IsNot Nothing Then
			LogoPictureBox.Image = Drawing.Image.FromHbitmap(LogoBitmap.GetHbitmap)
		End If
	End Sub

	''' <summary>
	''' Shared by both text boxes: the property named by the decoded string is read late-bound from
	''' sender, one substring is replaced, and the result is written back. Any error leaves the text
	''' as it was.
	''' </summary>
	Private Sub TXT_DefaultCompany_Validated(sender As Object, e As EventArgs) Handles EngineerTextBox.Validated, CompanyTextBox.Validated
		Try
			Dim value As String = CStr(CallByName(sender, StringResources.Decode("", 61989), CallType.Get))
			value = value.Replace(StringResources.Decode("", 62563), StringResources.Decode("", 59548))
			CallByName(sender, StringResources.Decode("", 61989), CallType.Let, value)
		Catch ex As Exception
		End Try
	End Sub
End Class
