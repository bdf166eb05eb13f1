Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form

    Sub New(ByVal iHelix As Integer, ByVal nSectionCur1 As Integer, ByRef H As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Dim ni As Integer
        Dim nSPile As Integer = 0
        ReDim _sections(0)
        Try
            For ni = 0 To nSPile
                _sections(ni) = New CodeTables.HelicalAnchor
                _sections(ni).Copy(CType(H, CodeTables.HelicalAnchor), _sections(ni))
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

        SectionList.SelectedIndex = 0

        UpdateHelicalForm(_sections(_currentAnchorIndex), _pointIndex)

        _isDirty = True
        OptionsGroup.Visible = False
        ShowDialog()
        If GetValues Then
            ni = 0
            _sections(ni).Copy(_sections(ni), H)
        End If
    End Sub


    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    Private Sub UpdateHelicalForm(ByRef anchor As CodeTables.HelicalAnchor, ByRef helixIndex As Integer)
        NameBox.Text = anchor.Name
        ManShortBox.Text = anchor.Manufacturer
        ManBox.Text = anchor.WEB
        TelBox.Text = anchor.Telephone
        FamilyComboBox.Text = anchor.YieldStrength
        FuComboBox.Text = anchor.UltimateStrength
        TubeNameBox.Text = anchor.ElasticModulus
        DpBox.Text = anchor.PipeDiameter
        TpBox.Text = anchor.PipeThickness
        PipeNameBox.Text = anchor.CrossSectionArea
        ValueBox.Text = anchor.MomentOfInertia
        SxBox.Text = anchor.SectionModulusX
        ZxBox.Text = anchor.PlasticModulusX
        JBox.Text = anchor.TorsionalConstant
        RBox.Text = anchor.RadiusOfGyration
        TelasticBox.Text = anchor.YieldTorque
        TplasticBox.Text = anchor.Tplastic
        QtensionBox.Text = anchor.ShaftCapacity
        EndOffsetBox.Text = anchor.InitialOffset
        HelixNameBox.Text = anchor.Helices(helixIndex).HelixDiameter
        QshaftBox.Text = anchor.Helices(helixIndex).HelixThickness
        PitchBox.Text = anchor.Helices(helixIndex).Pitch
        SBox.Text = anchor.Helices(helixIndex).Spacing
        EffectiveHelixBox.Text = anchor.Helices(helixIndex).AhelixEffective
        QsBox.Text = anchor.Helices(helixIndex).ShaftResistance
        ShaftBox.Text = anchor.TipCapacity
        NHelixBox.Text = anchor.Nhelix

        TubeNameBox.Text = anchor.ElasticModulus
        SectionTypeBox.SelectedIndex = anchor.SectionType
        ECTextBox.Text = anchor.ConcreteModulus
        FcComboBox.Text = anchor.ConcreteStrength
        TorqueRatingBox.Text = anchor.TorqueRating
        KtBox.Text = anchor.TipStiffness
        PlateShapeComboBox.SelectedIndex = anchor.PlateShape
        UpdateDGV(anchor)
        UseDifferentPlatesCheck.Checked = anchor.UseDifferentPlates
        DetailPanel.Visible = anchor.UseDifferentPlates
        If anchor.UseDifferentPlates Then
            HostPanel.Visible = False
        Else
            HostPanel.Visible = True
        End If
        ShaftTextBox.Text = anchor.QyMechanical
        MechanicalConnectionCheck.Checked = anchor.HasMechanicalConnection
        PerTextBox.Text = anchor.PerimeterUser
        IxxTextBox.Text = anchor.ElasticModulusXY
        ExternalPipeCheck.Checked = anchor.HasExternalPipe
        UpdateHelicalPipeProperties(anchor.ExternalPipe)
        UpdatePlateConfigList(anchor)
        UseRcCheckBox.Checked = anchor.HasExternalRC
        UseFinsCheckBox.Checked = anchor.HasFins

        FinStartTextBox.Text = anchor.CoatingModel.Offset
        FinThetaTextBox.Text = anchor.CoatingModel.THETA_DEG

        Dim J As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.CoatingModel.ConfigTag)
        J += 1
        PileFinComboBox.SelectedIndex = J


        EnableItems(anchor)
    End Sub
    Private Sub UpdateHelicalPipeProperties(ByRef pipe As CodeTables.SectionProperties)
        ApPipeTextBox.Text = pipe.Area
        DpPipeTextBox.Text = pipe.OuterDiameter
        PipeIxxTextBox.Text = pipe.MomentOfInertia
        PipeSxxTextBox.Text = pipe.SectionModulusXX
        PipeZxxTextBox.Text = pipe.PlasticModulusXX
        PipeRTextBox.Text = pipe.RadiusOfGyration
        TopPipeTextBox.Text = pipe.WallThickness
        JPipeTextBox.Text = pipe.TorsionalConstant
    End Sub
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
    Private Sub EnableItems(ByRef anchor As CodeTables.HelicalAnchor)

    End Sub

    Private Sub LST_Tiebacks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SectionList.SelectedIndexChanged
        _currentAnchorIndex = SectionList.SelectedIndex
        Try
            UpdateHelicalForm(_sections(_currentAnchorIndex), _pointIndex)
        Catch ex As Exception
        End Try


    End Sub
#Region " pageLists "

    Private Sub UpdateDGV(ByRef anchor As CodeTables.HelicalAnchor)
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

            For ni = 0 To anchor.Helices.GetUpperBound(0)
                PlatesGrid.Rows.Add()
                PlatesGrid.Rows(ni).HeaderCell.Value = (ni + 1).ToString
                If c1 >= 0 Then
                    PlatesGrid.Item(c1, ni).Value = anchor.Helices(ni).HelixDiameter
                End If
                If c2 >= 0 Then
                    PlatesGrid.Item(c2, ni).Value = anchor.Helices(ni).Width
                End If
                If c3 >= 0 Then
                    PlatesGrid.Item(c3, ni).Value = anchor.Helices(ni).Bext
                End If
                If c4 >= 0 Then
                    PlatesGrid.Item(c4, ni).Value = anchor.Helices(ni).Spacing
                End If
                If c5 >= 0 Then
                    PlatesGrid.Item(c5, ni).Value = anchor.Helices(ni).HelixThickness
                End If
                If c6 >= 0 Then
                    PlatesGrid.Item(c6, ni).Value = anchor.Helices(ni).AhelixEffective
                End If
                If c7 >= 0 Then
                    PlatesGrid.Item(c7, ni).Value = anchor.Helices(ni).ShaftResistance
                End If
            Next
        Catch ex As Exception
        End Try

        _isInitialized = False
    End Sub

    Private Sub UpdatePlateConfigList(ByRef anchor As CodeTables.HelicalAnchor)
        PileTypeComboBox.Items.Clear()
        PileTypeComboBox.Items.Add(TextDecoder.Decode("", 62882))
        If anchor.Attachments.Count > 0 Then
            For ni As Integer = 0 To anchor.Attachments.Count - 1
                PileTypeComboBox.Items.Add(CStr(ni + 1) & TextDecoder.Decode("", 59549) & anchor.Attachments(ni).Name)
            Next
        End If
        PileTypeComboBox.SelectedIndex = 0
    End Sub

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

    Private Sub TXT_MAN_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ManShortBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim ni As Integer
        Dim B As String = sender.Text
        ni = SectionList.SelectedIndex
        Try
            If B = "" Then B = TextDecoder.Decode("", 57586)
            _sections(ni).Manufacturer = B
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)
        Finally
        End Try
    End Sub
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
            _sections(ni).Telephone = B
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
    Private Sub CBX_Fy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FamilyComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).YieldStrength
        _sections(ni).YieldStrength = sender.Text
        If v0 <> _sections(ni).YieldStrength Then
            If MsgBox(TextDecoder.Decode("", 62353), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, TextDecoder.Decode("", 60268)) = MsgBoxResult.Yes Then
                RecalcAndUpdateBasicProperties(_sections(ni), False)
            End If
        End If
    End Sub
    Private Sub CBX_Fu_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FuComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).UltimateStrength
        _sections(ni).UltimateStrength = sender.Text
        If v0 <> _sections(ni).UltimateStrength Then
            If MsgBox(TextDecoder.Decode("", 61116), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, TextDecoder.Decode("", 58472)) = MsgBoxResult.Yes Then
                _sections(ni).TipCapacity = _sections(ni).CrossSectionArea * _sections(ni).UltimateStrength * CountryLookup.GeneralInfo().Ratio
                _sections(ni).TipCapacity = Math.Round(_sections(ni).TipCapacity, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                _sections(ni).RecalcTorsionParameters(True, False, False)
                ShaftBox.Text = _sections(ni).TipCapacity
                TplasticBox.Text = _sections(ni).Tplastic
            End If
        End If
    End Sub
    Private Sub CBX_Fc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FcComboBox.Validated

        ValidationErrors.SetError(sender, "")

        Dim B As String = sender.Text
        Dim ni As Integer = SectionList.SelectedIndex
        Dim v0 As Double = _sections(ni).ConcreteStrength
        _sections(ni).ConcreteStrength = sender.Text
    End Sub

#End Region ' Lists

#Region " EditBoxes Validation "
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
    Private Sub RecalcAndUpdateBasicProperties(ByRef anchor As CodeTables.HelicalAnchor, ByRef updateGrid As Boolean)
        anchor.RecalculateBasicProperties()
        PipeNameBox.Text = anchor.CrossSectionArea
        TpBox.Text = anchor.PipeThickness
        ValueBox.Text = anchor.MomentOfInertia
        RBox.Text = anchor.RadiusOfGyration
        SxBox.Text = anchor.SectionModulusX
        ZxBox.Text = anchor.PlasticModulusX
        QtensionBox.Text = anchor.ShaftCapacity
        ShaftBox.Text = anchor.TipCapacity
        EffectiveHelixBox.Text = anchor.Helices(0).AhelixEffective
        JBox.Text = anchor.TorsionalConstant
        TelasticBox.Text = anchor.YieldTorque
        TplasticBox.Text = anchor.Tplastic
        PerTextBox.Text = anchor.PerimeterUser
        IxxTextBox.Text = anchor.ElasticModulusXY

        If updateGrid Then
            UpdateDGV(anchor)
        End If
    End Sub
    Private Sub RecalcAndUpdateExternalCasingProperties(ByRef anchor As CodeTables.HelicalAnchor)
        anchor.RecalculateExternalPipeBasicProperties()
        UpdateHelicalPipeProperties(anchor.ExternalPipe)
    End Sub
#End Region


End Class
