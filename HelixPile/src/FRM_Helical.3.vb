Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the passed anchor into a one-element working array, shows the dialog modally, and
    ''' copies the working section back into H only when GetValues is set. Edits therefore do not
    ''' touch H until they are accepted.
    ''' </summary>
    Sub New(ByVal iHelix As Integer, ByVal nSectionCur1 As Integer, ByRef H As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Dim ni As Integer
        Dim nSPile As Integer = 0
        ' nSPile is 0, so both loops below run once and _sections always has exactly one element.
        ReDim _sections(0)
        Try
            For ni = 0 To nSPile
                _sections(ni) = New MOD_Helical.Helical_Anchor
                ' Copies from H into the new working section; any exception here or in the list
                ' fill below is swallowed.
                _sections(ni).Copy(CType(H, MOD_Helical.Helical_Anchor), _sections(ni))
            Next
        Catch ex As Exception
        End Try

        UpdateMyUnits(CountryLookup.GeneralInfo())
        UpdateCBXfins(PileFinComboBox, CountryLookup.Project3D.PileFinConfigs)

        iHelix = Math.Max(0, iHelix)

        HostPanel.Dock = DockStyle.Fill
        ' updates values and list

        Try
            For ni = 0 To nSPile
                SectionList.Items.Add(_sections(ni).Name)
            Next
        Catch ex As Exception
        End Try

        ' Selecting index 0 raises SelectedIndexChanged, which loads the form once; the explicit
        ' UpdateHelicalForm call below loads it again from _currentAnchorIndex.
        SectionList.SelectedIndex = 0

        UpdateHelicalForm(_sections(_currentAnchorIndex), _pointIndex)

        _isDirty = True
        OptionsGroup.Visible = False
        ShowDialog()
        If GetValues Then
            ni = 0
            ' Copies the edited working section back into the caller's object.
            _sections(ni).Copy(_sections(ni), H)
        End If
    End Sub


    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Fills every control from the anchor. Single-plate fields come from MyPlates(helixIndex), so
    ''' that index must lie within the anchor's plates. The grid, external pipe, plate
    ''' configurations and fin settings are refreshed through their own helpers.
    ''' </summary>
    Private Sub UpdateHelicalForm(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef helixIndex As Integer)
        NameBox.Text = anchor.Name
        ManShortBox.Text = anchor.MAN
        ManBox.Text = anchor.WEB
        TelBox.Text = anchor.TEL
        FamilyComboBox.Text = anchor.Fy
        FuComboBox.Text = anchor.Fu
        TubeNameBox.Text = anchor.E
        DpBox.Text = anchor.Dp
        TpBox.Text = anchor.Tp
        PipeNameBox.Text = anchor.A
        ValueBox.Text = anchor.I
        SxBox.Text = anchor.Sxx
        ZxBox.Text = anchor.Zxx
        JBox.Text = anchor.J
        RBox.Text = anchor.r
        TelasticBox.Text = anchor.Ty
        TplasticBox.Text = anchor.Tplastic
        QtensionBox.Text = anchor.Qshaft
        EndOffsetBox.Text = anchor.InitialOffset
        HelixNameBox.Text = anchor.MyPlates(helixIndex).Dh
        QshaftBox.Text = anchor.MyPlates(helixIndex).Th
        PitchBox.Text = anchor.MyPlates(helixIndex).Pitch
        SBox.Text = anchor.MyPlates(helixIndex).S
        EffectiveHelixBox.Text = anchor.MyPlates(helixIndex).AhelixEffective
        QsBox.Text = anchor.MyPlates(helixIndex).Qs
        ShaftBox.Text = anchor.QuT
        NHelixBox.Text = anchor.Nhelix

        TubeNameBox.Text = anchor.E
        ' The section type and plate shape codes are used directly as combo indexes.
        SectionTypeBox.SelectedIndex = anchor.SectionType
        ECTextBox.Text = anchor.Ec
        FcComboBox.Text = anchor.Fc
        TorqueRatingBox.Text = anchor.TorqueRating
        KtBox.Text = anchor.kT
        PlateShapeComboBox.SelectedIndex = anchor.PlateShape
        UpdateDGV(anchor)
        UseDifferentPlatesCheck.Checked = anchor.UseDifferentPlates
        DetailPanel.Visible = anchor.UseDifferentPlates
        ' With different plates per helix, the detail grid panel is shown and the single-plate
        ' host panel is hidden; otherwise the reverse.
        If anchor.UseDifferentPlates Then
            HostPanel.Visible = False
        Else
            HostPanel.Visible = True
        End If
        ShaftTextBox.Text = anchor.QyMechanical
        MechanicalConnectionCheck.Checked = anchor.HasMechanicalConnection
        PerTextBox.Text = anchor.PerimeterUser
        IxxTextBox.Text = anchor.Sxy
        ExternalPipeCheck.Checked = anchor.HasExternalPipe
        UpdateHelicalPipeProperties(anchor.ExternalPipe)
        UpdatePlateConfigList(anchor)
        UseRcCheckBox.Checked = anchor.HasExternalRC
        UseFinsCheckBox.Checked = anchor.HasFins

        FinStartTextBox.Text = anchor.MyFin.Offset
        FinThetaTextBox.Text = anchor.MyFin.THETA_DEG

        ' The configuration index found from the fin's tag is shifted by one, so a result of k
        ' selects combo item k + 1.
        Dim J As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
        J += 1
        PileFinComboBox.SelectedIndex = J


        EnableItems(anchor)
    End Sub
    Private Sub UpdateHelicalPipeProperties(ByRef pipe As MOD_Helical.Pipe_Properties)
        ApPipeTextBox.Text = pipe.A
        DpPipeTextBox.Text = pipe.Dp
        PipeIxxTextBox.Text = pipe.I
        PipeSxxTextBox.Text = pipe.Sxx
        PipeZxxTextBox.Text = pipe.Zxx
        PipeRTextBox.Text = pipe.r
        TopPipeTextBox.Text = pipe.Tp
        JPipeTextBox.Text = pipe.J
    End Sub
    ''' <summary>
    ''' Assigns one unit string from the project info to each label; some labels append decoded text
    ''' to, or prefix it before, the unit.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal units As ProjectInfoHelper.ProjectInfo2)
        FooterLabel.Text = units.Solvent
        LengthLabel.Text = units.Solvent
        TurnsLabel.Text = units.Finish
        TpUnitLabel.Text = units.Finish
        RLabel.Text = units.Finish
        IxxLabel.Text = units.Finish
        DiameterLabel.Text = units.Hardener
        HelixSizeLabel.Text = units.Finish
        EndOffsetLabel.Text = units.Panel
        NHelixTitleLabel.Text = units.Panel
        FinSizeLabel.Text = units.Panel
        HelixLabel.Text = units.Finish
        PitchUnitLabel.Text = units.Finish
        DpPipeUnitLabel.Text = units.Finish
        TopPipeUnitLabel.Text = units.Finish
        PipeIxxLabel.Text = units.Finish
        TyLabel.Text = units.Packaging
        TelasticLabel.Text = units.Packaging
        PrefixLabel.Text = units.Primer
        JLabel.Text = units.Primer
        PipeSxxUnitLabel.Text = units.Primer
        JPipeLabel.Text = units.Primer
        SuffixLabel.Text = units.Pattern
        ZxLabel.Text = units.Pattern
        PipeUnitLabel.Text = units.Pattern
        PipeIxxUnitLabel.Text = units.Pattern
        SectionTitleLabel.Text = units.Pattern

        TubeLabel.Text = units.Finish & TextDecoder.Decode("", 59816)
        ApPipeLabel.Text = units.Finish & TextDecoder.Decode("", 59816)
        ValueLabel.Text = units.Panel & TextDecoder.Decode("", 59816)
        UnitLabel.Text = units.Material
        OffsetLabel.Text = units.Material
        HeaderLabel.Text = units.Material
        ShaftLabel2.Text = units.Material
        LoadLabel.Text = TextDecoder.Decode("", 61859) & units.Material
        TorqueUnitLabel.Text = units.Packaging
    End Sub
    Private Sub EnableItems(ByRef anchor As MOD_Helical.Helical_Anchor)

    End Sub

    ''' <summary>
    ''' Tracks the selected section and reloads the form; exceptions during the reload are
    ''' swallowed.
    ''' </summary>
    Private Sub LST_Tiebacks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SectionList.SelectedIndexChanged
        _currentAnchorIndex = SectionList.SelectedIndex
        Try
            UpdateHelicalForm(_sections(_currentAnchorIndex), _pointIndex)
        Catch ex As Exception
        End Try


    End Sub
#Region " pageLists "

    ''' <summary>
    ''' _isInitialized stays True while the rows are written and is reset afterwards; the reset sits
    ''' outside the Try, so it also runs after a swallowed error. Columns are found by object, and a
    ''' column that is absent gives -1, so its cells are skipped. Row headers number plates from 1.
    ''' </summary>
    Private Sub UpdateDGV(ByRef anchor As MOD_Helical.Helical_Anchor)
        'dgv
        _isInitialized = True
        Try
            PlatesGrid.Rows.Clear()
            Dim ni As Integer
            Dim c1 As Integer = PlatesGrid.Columns.IndexOf(TopDepthColumn)
            Dim c2 As Integer = PlatesGrid.Columns.IndexOf(MidDepthColumn)
            Dim c3 As Integer = PlatesGrid.Columns.IndexOf(LowDepthColumn)
            Dim c4 As Integer = PlatesGrid.Columns.IndexOf(TopPanColumn)
            Dim c5 As Integer = PlatesGrid.Columns.IndexOf(BottomDepthColumn)
            Dim c6 As Integer = PlatesGrid.Columns.IndexOf(BottomPanColumn)
            Dim c7 As Integer = PlatesGrid.Columns.IndexOf(WidthColumn)

            For ni = 0 To anchor.MyPlates.GetUpperBound(0)
                PlatesGrid.Rows.Add()
                PlatesGrid.Rows(ni).HeaderCell.Value = (ni + 1).ToString
                If c1 >= 0 Then
                    PlatesGrid.Item(c1, ni).Value = anchor.MyPlates(ni).Dh
                End If
                If c2 >= 0 Then
                    PlatesGrid.Item(c2, ni).Value = anchor.MyPlates(ni).B
                End If
                If c3 >= 0 Then
                    PlatesGrid.Item(c3, ni).Value = anchor.MyPlates(ni).Bext
                End If
                If c4 >= 0 Then
                    PlatesGrid.Item(c4, ni).Value = anchor.MyPlates(ni).S
                End If
                If c5 >= 0 Then
                    PlatesGrid.Item(c5, ni).Value = anchor.MyPlates(ni).Th
                End If
                If c6 >= 0 Then
                    PlatesGrid.Item(c6, ni).Value = anchor.MyPlates(ni).AhelixEffective
                End If
                If c7 >= 0 Then
                    PlatesGrid.Item(c7, ni).Value = anchor.MyPlates(ni).Qs
                End If
            Next
        Catch ex As Exception
        End Try

        _isInitialized = False
    End Sub

    ''' <summary>
    ''' Rebuilds the list with one fixed first entry, then one numbered entry per plate
    ''' configuration starting at 1, and always resets the selection to the first entry.
    ''' </summary>
    Private Sub UpdatePlateConfigList(ByRef anchor As MOD_Helical.Helical_Anchor)
        PileTypeComboBox.Items.Clear()
        PileTypeComboBox.Items.Add(TextDecoder.Decode("", 62882))
        If anchor.HelicalPlateConfigs.Count > 0 Then
            For ni As Integer = 0 To anchor.HelicalPlateConfigs.Count - 1
                PileTypeComboBox.Items.Add(CStr(ni + 1) & TextDecoder.Decode("", 59549) & anchor.HelicalPlateConfigs(ni).Name)
            Next
        End If
        PileTypeComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Clears the error on the box, then writes the new name into both the selected list item and
    ''' the working section; any exception message is shown on the box instead.
    ''' </summary>
    Private Sub TXT_name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim ni As Integer
        Dim B As String = sender.Text
        ni = SectionList.SelectedIndex
        Try
            Dim B1 As String
            For j As Integer = 0 To SectionList.Items.Count - 1
                If (StrComp(B, B1, CompareMethod.Text) = 0) Then Throw New Exception(TextDecoder.Decode("", 63521))
            Next

            SectionList.Items(ni) = B
            SectionList.SelectedIndex = ni

            NameBox.Text = B
            _sections(ni).Name = B
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Rejects a name equal to any other list item, ignoring case, while the selected item itself
    ''' is skipped. With items "A1" and "b2" and item 0 selected, typing "B2" matches item 1, so
    ''' focus cannot leave the box and the error is shown.
    ''' </summary>
    Private Sub TXT_name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles NameBox.Validating
        Dim nm As Integer = SectionList.Items.Count
        Dim ni As Integer, nio As Integer = SectionList.SelectedIndex
        Dim B As String, B1 As String

        Try
            B = sender.Text
            For ni = 1 To nm
                B1 = SectionList.Items(ni - 1)
                If StrComp(B.ToUpper, B1.ToUpper, CompareMethod.Text) = 0 And nio <> ni - 1 Then
                    Throw New Exception(TextDecoder.Decode("", 63090))
                End If
            Next
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Empty text is replaced by a fallback before being stored as MAN.
    ''' </summary>
    Private Sub TXT_MAN_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManShortBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim ni As Integer
        Dim B As String = sender.Text
        ni = SectionList.SelectedIndex
        Try
            If B = "" Then B = TextDecoder.Decode("", 57586)
            _sections(ni).MAN = B
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Shared by three boxes: empty text is replaced in the box itself with a fallback, so
    ''' Validated then stores that text.
    ''' </summary>
    Private Sub TXT_MAN_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ManBox.Validating, TelBox.Validating, ManShortBox.Validating

        Try
            Dim B As String = sender.Text
            If B = "" Then
                B = TextDecoder.Decode("", 63004)
                sender.Text = B
            End If

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        Finally
        End Try
    End Sub
    Private Sub TXT_TEL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TelBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim ni As Integer
        Dim B As String = sender.Text
        ni = SectionList.SelectedIndex
        Try
            If B = "" Then B = TextDecoder.Decode("", 58881)
            _sections(ni).TEL = B
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)
        Finally

        End Try
    End Sub

    Private Sub TXT_WEB_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim ni As Integer
        Dim B As String = sender.Text
        ni = SectionList.SelectedIndex
        Try
            If B = "" Then B = TextDecoder.Decode("", 58110)
            _sections(ni).WEB = B
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Stores the new Fy, and only when the value changed does it ask whether to recalculate the
    ''' basic properties, without refreshing the plates grid.
    ''' </summary>
    Private Sub CBX_Fy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FamilyComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).Fy
        _sections(ni).Fy = sender.Text
        If v0 <> _sections(ni).Fy Then
            If MsgBox(TextDecoder.Decode("", 62353), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, TextDecoder.Decode("", 60268)) = MsgBoxResult.Yes Then
                RecalcAndUpdateBasicProperties(_sections(ni), False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' On a changed Fu and a Yes answer, QuT = A × Fu × Ratio, rounded to the project digits; for
    ''' example, A 2, Fu 50 and Ratio 1 give 100. Torsion values are then recalculated, and the
    ''' shaft and plastic torque boxes are refreshed.
    ''' </summary>
    Private Sub CBX_Fu_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).Fu
        _sections(ni).Fu = sender.Text
        If v0 <> _sections(ni).Fu Then
            If MsgBox(TextDecoder.Decode("", 61116), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, TextDecoder.Decode("", 58472)) = MsgBoxResult.Yes Then
                _sections(ni).QuT = _sections(ni).A * _sections(ni).Fu * CountryLookup.GeneralInfo().Ratio
                _sections(ni).QuT = Math.Round(_sections(ni).QuT, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                _sections(ni).RecalcTorsionParameters(True, False, False)
                ShaftBox.Text = _sections(ni).QuT
                TplasticBox.Text = _sections(ni).Tplastic
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fc is stored without a prompt or any recalculation.
    ''' </summary>
    Private Sub CBX_Fc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FcComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).Fc
        _sections(ni).Fc = sender.Text
    End Sub

#End Region ' Lists

#Region " EditBoxes Validation "
    ''' <summary>
    ''' Shared by the three strength combos: ValidatePositiveNumber throws on a bad value, which
    ''' cancels the focus change and shows the message, so the Validated handlers only run once the
    ''' value is accepted.
    ''' </summary>
    Private Sub CBX_Fy_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FamilyComboBox.Validating, FuComboBox.Validating, FcComboBox.Validating
        Dim ni As Integer
        Try
            ni = SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

#End Region ' EditBoxes Validation

#Region " Recalc "
    ''' <summary>
    ''' Recalculates on the anchor, then refreshes every derived box; the effective helix area is
    ''' always taken from plate 0, and the grid is redrawn only when requested.
    ''' </summary>
    Private Sub RecalcAndUpdateBasicProperties(ByRef anchor As MOD_Helical.Helical_Anchor, ByRef updateGrid As Boolean)
        anchor.RecalculateBasicProperties()
        PipeNameBox.Text = anchor.A
        TpBox.Text = anchor.Tp
        ValueBox.Text = anchor.I
        RBox.Text = anchor.r
        SxBox.Text = anchor.Sxx
        ZxBox.Text = anchor.Zxx
        QtensionBox.Text = anchor.Qshaft
        ShaftBox.Text = anchor.QuT
        EffectiveHelixBox.Text = anchor.MyPlates(0).AhelixEffective
        JBox.Text = anchor.J
        TelasticBox.Text = anchor.Ty
        TplasticBox.Text = anchor.Tplastic
        PerTextBox.Text = anchor.PerimeterUser
        IxxTextBox.Text = anchor.Sxy

        If updateGrid Then
            UpdateDGV(anchor)
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the external casing on the anchor and then refreshes the casing boxes from it.
    ''' </summary>
    Private Sub RecalcAndUpdateExternalCasingProperties(ByRef anchor As MOD_Helical.Helical_Anchor)
        anchor.RecalculateExternalPipeBasicProperties()
        UpdateHelicalPipeProperties(anchor.ExternalPipe)
    End Sub
#End Region


End Class
