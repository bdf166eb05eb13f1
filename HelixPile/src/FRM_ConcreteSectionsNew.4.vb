Partial Public Class FRM_ConcreteSectionsNew
    Inherits Form


    ''' <summary>
    ''' Makes the ribbon and panels match section a. The type drop-down copies the caption and
    ''' images of the button for a.Type, and a preview icon is picked. The visible input panels
    ''' depend on both a.Type and the form-level _sectionIndex. GetForm reads the same controls
    ''' back, so the two must agree.
    ''' </summary>
    Private Sub UpdateSectionImageOptions(ByRef a As SectionModule.ConcreteSection)
        ' Icon index into IconImageList. A type with no Case below keeps 0, the first icon.
        Dim i As Integer = 0
        Select Case a.Type
            Case 0
                TypeDropDown.Text = TypeRectButton.Text
                TypeDropDown.DefaultLargeImage = TypeRectButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeRectButton.DefaultSmallImage
                i = 0
            Case 1
                TypeDropDown.Text = TypeCircleButton.Text
                TypeDropDown.DefaultLargeImage = TypeCircleButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeCircleButton.DefaultSmallImage
                i = 1
            Case 2
                TypeDropDown.Text = TypeTeeButton.Text
                TypeDropDown.DefaultLargeImage = TypeTeeButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeTeeButton.DefaultSmallImage
                i = 2
            Case 3
                TypeDropDown.Text = TypeAngleButton.Text
                TypeDropDown.DefaultLargeImage = TypeAngleButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeAngleButton.DefaultSmallImage
                i = 3
            Case 4
                TypeDropDown.Text = TypeChannelButton.Text
                TypeDropDown.DefaultLargeImage = TypeChannelButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeChannelButton.DefaultSmallImage
                i = 4
            ' Types 7 and 8 use icon 4, the same as type 4, so only the drop-down caption and
            ' images tell the three apart.
            Case 7
                TypeDropDown.Text = TypeIButton.Text
                TypeDropDown.DefaultLargeImage = TypeIButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeIButton.DefaultSmallImage
                i = 4
            Case 9
                TypeDropDown.Text = TypePipeButton.Text
                TypeDropDown.DefaultLargeImage = TypePipeButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypePipeButton.DefaultSmallImage
                i = 5
            Case 8
                TypeDropDown.Text = TypeBoxButton.Text
                TypeDropDown.DefaultLargeImage = TypeBoxButton.DefaultLargeImage
                TypeDropDown.DefaultSmallImage = TypeBoxButton.DefaultSmallImage
                i = 4
            ' Type 10 copies only the caption, so the drop-down keeps the images the previous type
            ' left on it.
            Case 10
                TypeDropDown.Text = TypeCustomButton.Text
                i = 6
        End Select
        SectionPictureBox.Image = IconImageList.Images(i)

        ' Flags applied together after both Select blocks: vis1 Bf, vis2 Beff, vis3 Radius, vis4
        ' ButtonPanel2, vis5 the channel button, vis6 the circle, tee and angle buttons, vis7
        ' LeftPanel and vis8 FooterPanel. vis4 is never changed, so ButtonPanel2 is always shown.
        Dim vis1 As Boolean = False
        Dim vis2 As Boolean = False
        Dim vis3 As Boolean = False
        Dim vis4 As Boolean = True
        Dim vis5 As Boolean = False
        Dim vis6 As Boolean = False
        Dim vis7 As Boolean = False
        Dim vis8 As Boolean = False

        ' Hidden first, and only the listed type cases turn it back on. A type not listed for the
        ' current _sectionIndex leaves the stirrup panel hidden, along with the Bf, Beff and
        ' Radius panels.
        StirrupPanel.Visible = False
        TypeButtonPanel.Visible = False

        ' _sectionIndex picks which family of types the form offers. 0 shows the circle, tee and
        ' angle buttons and LeftPanel; 1 shows the channel button instead and hides LeftPanel. Any
        ' other value leaves every flag at its default.
        Select Case _sectionIndex
            Case 0
                Select Case a.Type
                    Case 0
                        vis1 = True
                        vis2 = False
                        vis3 = False
                        StirrupPanel.Visible = True
                    Case 1
                        vis1 = True
                        vis2 = True
                        vis3 = False
                        StirrupPanel.Visible = True
                    Case 2
                        vis1 = True
                        vis2 = True
                        vis3 = False
                        StirrupPanel.Visible = True
                    Case 3
                        vis1 = True
                        vis2 = True
                        vis3 = False
                        StirrupPanel.Visible = True
                    ' Type 7 is the only type that shows the footer panel, and it does so in both
                    ' families.
                    Case 7
                        vis1 = False
                        vis2 = False
                        vis3 = True
                        vis8 = True
                        StirrupPanel.Visible = True
                End Select
                vis5 = False
                vis7 = True
                vis6 = True
                ' The second title gets configured text in family 0 and is cleared in family 1.
                TitleLabel2.Text = SelectConfigTextByIndex(BinaryResources.GetInt(894))
            Case 1
                Select Case a.Type
                    Case 0
                        vis1 = True
                        vis2 = False
                        vis3 = False
                        StirrupPanel.Visible = True
                    Case 4
                        vis1 = False
                        vis2 = False
                        vis3 = True
                        StirrupPanel.Visible = True
                    Case 8
                        vis1 = False
                        vis2 = False
                        vis3 = True
                        StirrupPanel.Visible = True
                    Case 7
                        vis1 = False
                        vis2 = False
                        vis3 = True
                        vis8 = True
                        StirrupPanel.Visible = True
                End Select
                vis5 = True
                vis7 = False
                vis6 = False
                TitleLabel2.Text = ""
        End Select

        ' Selects the combo entry whose resource value equals the stored leg count. GetForm maps
        ' the three indexes back to the same three values. A count matching none of them leaves
        ' the current combo selection unchanged.
        Select Case a.N_stirrup_legs
            Case BinaryResources.GetDouble(11)
                StirrupLegsComboBox.SelectedIndex = 0
                Exit Select
            Case BinaryResources.GetDouble(43)
                StirrupLegsComboBox.SelectedIndex = 1
            Case BinaryResources.GetDouble(15)
                StirrupLegsComboBox.SelectedIndex = 2
        End Select

        BfPanel.Visible = vis1
        BeffPanel.Visible = vis2
        RadiusPanel.Visible = vis3
        ButtonPanel2.Visible = vis4
        TypeChannelButton.Visible = vis5
        TypeCircleButton.Visible = vis6
        TypeTeeButton.Visible = vis6
        TypeAngleButton.Visible = vis6
        LeftPanel.Visible = vis7
        FooterPanel.Visible = vis8
        ' RebarGroup is shown only for the type number from resource 21, the same type that
        ' GetForm reads from the timber controls.
        If a.Type = BinaryResources.GetInt(21) Then
            RebarGroup.Visible = True
        Else
            RebarGroup.Visible = False
        End If

    End Sub
    Private Sub GetForm(ByRef a As SectionModule.ConcreteSection)
#Disable Warning BC42016
        ' Copies every editor control into section a. Text boxes are converted to numbers
        ' implicitly, so a non-numeric text throws InvalidCastException out of this method, and
        ' fields set before the failing line keep their new values.
        a.ConcreteStrength = RebarCountComboBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.SteelYieldStrength = RebarSizeComboBox.Text
#Enable Warning BC42016
        a.Name = NameTextBox.Text
#Disable Warning BC42016
        a.FlangeWidth = BfTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.WebThickness = BwTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.FlangeThickness = TfTextBox.Text
#Enable Warning BC42016
        ' This test uses the type a held before the call, because a.Type is taken from the
        ' drop-down's Tag only further down.
        If a.Type = 4 Or
            a.Type = BinaryResources.GetInt(19) Or
            a.Type = BinaryResources.GetInt(18) Or
            a.Type = BinaryResources.GetInt(20) Then
#Disable Warning BC42016
            a.Height = RTextBox.Text
#Enable Warning BC42016
        ElseIf a.Type = BinaryResources.GetInt(21) Then
            a.Height = TimberDimensionTextBox.Text
            a.TimberMatIndex = TimberMatComboBox.SelectedIndex
        ElseIf a.Type = 0 Then
            a.FlangeWidth = BwTextBox.Text
            a.WebThickness = BwTextBox.Text
        Else
#Disable Warning BC42016
            a.Height = DTextBox.Text
#Enable Warning BC42016
        End If

#Disable Warning BC42016
        a.Dinside = DinTextBox.Text
#Enable Warning BC42016
        ' Tag holds the type number and is converted implicitly, so the drop-down must carry a
        ' numeric Tag.
        a.Type = TypeDropDown.Tag
        a.RebarMatIndex = RebarMatComboBox.SelectedIndex
        a.ConcMatIndex = ConcMatComboBox.SelectedIndex
        a.TimberMatIndex = TimberMatComboBox.SelectedIndex
#Disable Warning BC42016
        a.Area = ResultTextBox.Text
#Enable Warning BC42016

        ' Same two-way choice as TXT_C_Validating. Any other ClearanceType leaves the cover
        ' untouched.
        Select Case a.ClearanceType
            Case 0
                a.SetCclearFromC(CclearStopBox.Text, a.ShearRebar)
            Case 1
                a.SetCvalueAll(CclearStopBox.Text, a.ShearRebar)
        End Select

        ' An empty combo clears the shear bar name. If the table lookup throws, the name is
        ' cleared as well.
        Try
            If ValidatedComboBox.Text = "" Then
                a.ShearRebar.Name = ""
            Else
                a.ShearRebar.Name = ValidatedComboBox.Text
                a.ShearRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), a.ShearRebar.Name)
            End If
        Catch ef As Exception
            a.ShearRebar.Name = ""
        End Try

        ' These spacings are converted implicitly outside any Try, so a non-numeric text throws
        ' out of GetForm.
        a.ShearSpacingVertical = SecondValueBox.Text
        a.ShearSpacingHorizontal = FirstValueBox.Text

        ' Top and bottom bars are read only when the top combo has text. An empty top combo clears
        ' only the top name and leaves the bottom bar as it was. Left and right layers, where
        ' present, take the top bar.
        Try
            If RightTopComboBox.Text = "" Then
                a.RStop(0).Bar.Name = ""
            Else
                a.RStop(0).Bar.Name = RightTopComboBox.Text
                a.RSbot(0).Bar.Name = RightBottomComboBox.Text
                a.RStop(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), a.RStop(0).Bar.Name)
                a.RSbot(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), a.RSbot(0).Bar.Name)
                If Not a.RSleft Is Nothing Then
                    a.RSleft(0).Bar.Name = RightTopComboBox.Text
                    a.RSleft(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), a.RStop(0).Bar.Name)
                End If
                If Not a.RSright Is Nothing Then
                    ' Here the combo text is written after the lookup, so the name keeps the typed
                    ' spelling while the rest of the bar comes from the table.
                    a.RSright(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), a.RStop(0).Bar.Name)
                    a.RSright(0).Bar.Name = RightTopComboBox.Text
                End If
            End If
        Catch ef As Exception
            ' A failure anywhere in the block clears only the top name, and assignments made
            ' before the failure stay.
            a.RStop(0).Bar.Name = ""

        End Try

        ' Reverse of the mapping in UpdateSectionImageOptions. With no selection (-1) the stored
        ' count is kept.
        Select Case StirrupLegsComboBox.SelectedIndex
            Case 0
                a.N_stirrup_legs = BinaryResources.GetDouble(11)
            Case 1
                a.N_stirrup_legs = BinaryResources.GetDouble(43)
            Case 2
                a.N_stirrup_legs = BinaryResources.GetDouble(15)
        End Select

        a.HasSteelBeams = HasSteelSectionsCheckBox.Checked
        a.SteelSecHasConc = SteelSecHasConcCheckBox.Checked
        a.UseUserRebars = CustomReinforcementCheck.Checked
        a.UseGFRP = UseGfrpCheckBox.Checked
        a.GFRPmatIndex = GfrpComboBox.SelectedIndex
        ' That type never carries steel beams, whatever the check box says.
        If a.Type = BinaryResources.GetInt(21) Then
            a.HasSteelBeams = False
        End If

        ' Prestress settings are stored as combo indexes, so the order of the combo items defines
        ' what each value means.
        a.Prestress.PrestressType = SectionSubTypeComboBox.SelectedIndex
        a.Prestress.PrestressBarLayout = PrestressLayoutComboBox.SelectedIndex
        a.Prestress.PrestressBarIndex = MaterialTypeComboBox.SelectedIndex
#Disable Warning BC42016
        a.Prestress.f = PrestressBTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.e = PrestressDxTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.InitialStress = TendonTiTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.FinalStress = TendonTfTextBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.DesignStress = TdBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.Height = HBox.Text
#Enable Warning BC42016
#Disable Warning BC42016
        a.Prestress.ConcreteEfficiency = CeBox.Text
#Enable Warning BC42016

        a.Prestress.jackAtStressLimit = JackAtStressLimitCheck.Checked
#Disable Warning BC42016
        a.Prestress.jackPercentage = JackMaxPTextBox.Text
#Enable Warning BC42016

    End Sub

    ''' <summary>
    ''' GetVals marks that the user confirmed. The form is hidden rather than closed, so the
    ''' instance and its _sections stay alive.
    ''' </summary>
    Private Sub BTNOk_Click(a As Object, b As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(a As Object, b As EventArgs) _
    Handles CancelButton.Click
        ' Cancel hides the form without setting GetVals. Edits already validated into _sections
        ' are not undone here.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Appends a section. The array grows by one, the new entry is built for the current
    ''' _sectionIndex and is passed to CopySections together with the previous last section, and it
    ''' is named from the old upper bound. With upper bound 2 the new section is index 3 and is
    ''' named "S3", because + binds tighter than &amp;.
    ''' </summary>
    Private Sub BTNNew_Click(a As Object, b As EventArgs) Handles NewButton.Click
        Dim c As Integer = _sections.GetUpperBound(0)
        ReDim Preserve _sections(c + 1)
        _sections(c + 1) = _sections(c)
        _sections(c + 1) = New SectionModule.ConcreteSection(_sectionIndex)
        SectionModule.CopySections(_sections(c), _sections(c + 1))
        _sections(c + 1).Name = "S" & c + 1
        SectionList.Items.Add(_sections(c + 1).Name)
        ' Selecting the new row raises SelectedIndexChanged, which redraws from _rebarGroups.
        ' ResetDetailedSection then builds the analysis state for the new index.
        SectionList.SelectedIndex = c + 1
        UpdateMyWaleForm(_sections(c + 1))
        ResetDetailedSection(SectionList.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Removes the selected section by calling Copy between each pair of neighbours from the
    ''' selected index upward, then trims the last array slot and the list row. With a single
    ''' section (upper bound 0) nothing happens, so one section always remains. _rebarGroups keeps
    ''' its length.
    ''' </summary>
    Private Sub BTNdelete_Click(a As Object, b As EventArgs) _
    Handles DeleteButton.Click
        Dim c As Integer = _sections.GetUpperBound(0)
        Dim k As Integer
        Dim i = SectionList.SelectedIndex
        If c > 0 Then
            For k = i To c - 1
                _sections(k + 1).Copy(_sections(k))
            Next
            ReDim Preserve _sections(c - 1)
            SectionList.Items.RemoveAt(i)
        End If

    End Sub

    ''' <summary>
    ''' Checks only flipped type 0 sections. The largest of FlangeWidth, Height and WebThickness
    ''' falls below, between (inclusive) or above two resource thresholds, which gives 2, 3 or 4
    ''' legs. If the stored count differs, the user is asked, and only a Yes replaces it.
    ''' </summary>
    Private Sub Check_Number_of_stirrup_legs(ByRef a As SectionModule.ConcreteSection)
        Dim Expected As Integer
        If a.IsFlipped And a.Type = 0 Then
            Dim Maxdimension As Double = Math.Max(Math.Max(a.FlangeWidth, a.Height), a.WebThickness)
            If Maxdimension < BinaryResources.GetDouble(146) Then
                Expected = 2
            ElseIf Maxdimension >= BinaryResources.GetDouble(146) AndAlso Maxdimension <= BinaryResources.GetDouble(161) Then
                Expected = 3
            ElseIf Maxdimension > BinaryResources.GetDouble(161) Then
                Expected = 4
            End If
            If a.N_stirrup_legs <> Expected Then
                If MsgBox(SelectConfigTextByIndex(BinaryResources.GetInt(2084)) & a.Name & SelectConfigTextByIndex(BinaryResources.GetInt(879)) & _
                        CStr(a.N_stirrup_legs) & "" & SelectConfigTextByIndex(BinaryResources.GetInt(2089)) & CStr(Expected) & "" & _
                        SelectConfigTextByIndex(BinaryResources.GetInt(2150)), MsgBoxStyle.YesNo, SelectConfigTextByIndex(BinaryResources.GetInt(2151))) = MsgBoxResult.Yes Then
                    a.N_stirrup_legs = Expected
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Throws with an empty message for empty or non-numeric text or for a negative value. The
    ''' check goes through CLng, which rounds first, so "-0.4" becomes 0 and passes.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal a As Object)
        If a.text.Length = 0 Then
            Throw New Exception("")
        Else : Dim numtesat As Boolean = IsNumeric(a.text)
            If Not numtesat Then Throw New Exception("")
            If numtesat = True Then
                If CLng(a.text) < 0 Then Throw New Exception("")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empty text is left empty here, but every caller then converts the text to Double, which
    ''' throws on an empty string. The caller's Try then cancels the edit.
    ''' </summary>
    Private Sub ValidateNumber(ByVal a As Object)
        If a.text.Length = 0 Then
            a.text = ""
        Else
            Dim numtest As Boolean = IsNumeric(a.text)
            If Not numtest Then Throw New Exception("")
        End If
    End Sub

    ''' <summary>
    ''' Runs only when Validating was not cancelled. It clears the error icon and rebuilds the
    ''' analysis state for the shown section.
    ''' </summary>
    Private Sub TXT_Theta_Validated(ByVal a As Object, ByVal b As EventArgs) Handles _
        ThetaBox.Validated
        InputErrorProvider.SetError(a, "")
        ResetDetailedSection(SectionList.SelectedIndex)
    End Sub
    Private Sub TXT_Theta_Validating(ByVal a As Object,
                                    ByVal b As System.ComponentModel.CancelEventArgs) Handles _
        ThetaBox.Validating
        Try

            ValidateNumber(a)
            Dim hValue As Double = a.text
            hValue = ThetaBox.Text
            ' Theta is scaled by the ratio of two resource values before Math.Tan, which takes
            ' radians. The shown length is a resource value divided by that tangent. A Theta of 0
            ' gives Tan 0 and an infinite length, which always triggers the warning.
            Dim initteta As Double = hValue * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim Dint As Double = BinaryResources.GetDouble(9) / Math.Tan(initteta)
            LeftCaptionLabel.Text = "" & Math.Round(Dint, 3)
            Dim vfb As Double = Math.Round(Dint, 3)
            ' A length above the development length of the material code used by the first design
            ' section only shows a message. The value is still accepted and stored below.
            If vfb > Math.Round(SlabDesign.MaterialCodes(CountryLookup.DesignSections(0).
                                                ConcCodeIndex).DevelopmentLength, 3) Then
                MsgBox(SelectConfigTextByIndex(BinaryResources.GetInt(33)) & "" & Math.Round(Dint, 3) & "" & Math.Round(SlabDesign.MaterialCodes(CountryLookup.DesignSections(0).
                                                ConcCodeIndex).DevelopmentLength, 3), MsgBoxStyle.OkOnly, SelectConfigTextByIndex(BinaryResources.GetInt(42)))
            End If

            _sections(SectionList.SelectedIndex).Theta = hValue
        Catch ex As Exception
            b.Cancel = True
            InputErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Name_Validated(ByVal a As Object,
                                   ByVal b As EventArgs) Handles NameTextBox.Validated
        ' Any exception, for example from index -1 when no row is selected, is caught and ignored.
        Try

            InputErrorProvider.SetError(a, "")
            _sections(SectionList.SelectedIndex).Name = a.TEXT
            SectionList.Items(SectionList.SelectedIndex) = a.text
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the inner and outer dimension boxes.
    ''' </summary>
    Private Sub TXT_D_Validated(ByVal a As Object, ByVal b As EventArgs) Handles _
    DinTextBox.Validated, DTextBox.Validated
        InputErrorProvider.SetError(a, "")
        ResetDetailedSection(SectionList.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Stores Height directly in the selected section. An empty or non-numeric value cancels the
    ''' focus change and shows the exception message beside the box.
    ''' </summary>
    Private Sub TXT_D_Validating(ByVal a As Object,
                             ByVal b As System.ComponentModel.CancelEventArgs) Handles DTextBox.Validating
        Try
            ValidateNumber(a)
            Dim hValue As Double = a.text
            hValue = DTextBox.Text

            _sections(SectionList.SelectedIndex).Height = hValue
        Catch ex As Exception
            b.Cancel = True
            InputErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow for the inner dimension, which is stored as Dinside.
    ''' </summary>
    Private Sub TXT_Din_Validating(ByVal a As Object,
                                  ByVal b As System.ComponentModel.CancelEventArgs) Handles _
        DinTextBox.Validating
        Try
            ValidateNumber(a)
            Dim hValue As Double = a.text
            hValue = DinTextBox.Text
            _sections(SectionList.SelectedIndex).Dinside = hValue
        Catch ex As Exception
            b.Cancel = True
            InputErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Bw_Validated(ByVal a As Object, ByVal b As EventArgs) Handles _
        BwTextBox.Validated
        InputErrorProvider.SetError(a, "")
        ResetDetailedSection(SectionList.SelectedIndex)
    End Sub

    ' Each button of the type drop-down gives the selected section the type number that
    ' UpdateSectionImageOptions shows for it, then the form shows that section again.
    Private Sub TypeButton_Click(sender As Object, e As EventArgs) Handles TypeRectButton.Click, TypeCircleButton.Click, TypeTeeButton.Click,
        TypeAngleButton.Click, TypeChannelButton.Click, TypeIButton.Click, TypeBoxButton.Click, TypePipeButton.Click, TypeCustomButton.Click
        ' The two arrays are parallel: the sender's position in buttons picks the type number at
        ' the same position, so both lists must keep the same order.
        Dim buttons() As Object = {TypeRectButton, TypeCircleButton, TypeTeeButton, TypeAngleButton, TypeChannelButton, TypeIButton, TypePipeButton, TypeBoxButton, TypeCustomButton}
        Dim types() As Integer = {0, 1, 2, 3, 4, 7, 9, 8, 10}
        ' With no selected row, the first section receives the type.
        Dim i As Integer = Math.Max(SectionList.SelectedIndex, 0)
        _sections(i).Type = types(Array.IndexOf(buttons, sender))
        UpdateMyWaleForm(_sections(i))
        ResetDetailedSection(i)
    End Sub
End Class
