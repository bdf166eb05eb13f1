Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Unlike the other validators of this form, this one sets Cancel True, so focus stays in the
    ''' box until it holds a positive number, and the clamp in the Validated handler only sees text
    ''' that CDbl can parse.
    ''' </summary>
    Private Sub TXT_Dgrout_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DgroutBox.Validating
        Try

            Call ValidatePositiveNumber(sender)
            Dim b As Double = CDbl(sender.Text)

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub CHK_Active_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CHK_AdjustPrestress_CheckedChanged_1(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' The anchor list, the angle group and the Z box are enabled whatever a is; only the offset
    ''' and length groups follow a. Exceptions from the two controls inside the Try are ignored.
    ''' </summary>
    Private Sub EnableGRBoxes(ByVal a As Boolean)
        Dim uHst As Boolean = False
        If a Then uHst = True
        AnchorComboBox.Enabled = True
        Try
            AngleGroupBox.Enabled = True
            ZTextBox.Enabled = True
        Catch ex As Exception

        End Try

        OffsetGroupBox.Enabled = uHst
        LengthGroupBox.Enabled = uHst

    End Sub
    Private Sub CHK_UserUnbraced_CheckedChanged(sender As Object, e As EventArgs) Handles UserCheckBox.CheckedChanged
        ' The custom unbraced lengths can only be typed while the box is checked, and the bell
        ' option is shown only then as well.
        If UserCheckBox.Checked Then
            HeightTextBox.Enabled = True
            UserTextBox.Enabled = True
        Else
            HeightTextBox.Enabled = False
            UserTextBox.Enabled = False
        End If
        BellOptionCheckBox.Visible = UserCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Writes the grid back into the pile for the chosen type, reconciles the tower lengths with
    ''' the deepest layer, then records the type and decides whether GetValues is set.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Select Case SectionComboBox.SelectedIndex
            Case PileType.Helical_Anchor
                Call updateFormToPile(CellGrid, LayerTypeColumn)

            Case PileType.TOWER
                Call updateFormToPile(ScGrid, LayerSoilColumn)

        End Select
        ' Both length boxes must parse as Single, or Convert throws out of this handler.
        Dim tlen As Single = Convert.ToSingle(FreeLengthTextBox3.Text) + Convert.ToSingle(FixedLengthTextBox2.Text)
        ' The entered lengths as a proportion (total and fixed length per unit of free length), so
        ' both follow the sections' length in the proportion the user gave them.
        Dim secOA = New With {.AREA = tlen / Convert.ToSingle(FreeLengthTextBox3.Text), .Acorr = Convert.ToSingle(FixedLengthTextBox2.Text) / Convert.ToSingle(FreeLengthTextBox3.Text)}
        ' The last entry of HelixEnd.Li is read for its UpperBound, so the list must hold at least
        ' one layer or this throws. For example, with free 10 and fixed 5, tlen is 15, AREA is 1.5
        ' and Acorr is 0.5.
        Dim ilast As Single = HelixEnd.Li.Item(HelixEnd.Li.Count - 1).UpperBound
        Select Case SectionComboBox.SelectedIndex
            Case PileType.TOWER
                ' For towers whose entered total differs from that depth: if the depth is beyond
                ' the free length, only the fixed length changes (depth 12 with free 10 gives
                ' fixed 2); otherwise both are rescaled from the ratios (depth 8 gives free 8/1.5
                ' = 5.333 and fixed 8 × 0.5 / 1.5 = 2.667), which keeps their 2:1 split.
                If tlen <> ilast Then
                    If HelixEnd.Li.Item(HelixEnd.Li.Count - 1).UpperBound > FreeLengthTextBox3.Text Then
                        FixedLengthTextBox2.Text = HelixEnd.Li.Item(HelixEnd.Li.Count - 1).UpperBound - FreeLengthTextBox3.Text

                    Else
                        FreeLengthTextBox3.Text = HelixEnd.Li.Item(HelixEnd.Li.Count - 1).UpperBound / secOA.AREA
                        FixedLengthTextBox2.Text = HelixEnd.Li.Item(HelixEnd.Li.Count - 1).UpperBound * secOA.Acorr / secOA.AREA

                    End If
                End If

        End Select

        HelixEnd.GeneralType = SectionComboBox.SelectedIndex

        ' When results already exist, the user must confirm, and the wording depends on whether
        ' StageCount is zero; MsgBox style 1 offers OK and Cancel, and only OK sets GetValues.
        If UnitConversions.IsCalculated Then
            Dim DESC As String = "The same Helical Anchor Label exists !"
            DESC &= vbCrLf & "Continue ?"
            Dim MSGTITLE As String = UnitConversions.AppTitle & "Warning"
            If UnitConversions.StageCount = 0 Then
                MSGTITLE = UnitConversions.AppTitle & "Information"
                DESC = "CANNOT find an existing section with the same label. Proceed ?"
            End If

            If MsgBox(DESC, 1, MSGTITLE) = MsgBoxResult.Ok Then
                GetValues = True


            End If
        Else
            GetValues = True
        End If
        ' The form is hidden, not closed, on every path, so its controls keep their values.
        Me.Hide()

    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton2.Click
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Copies the form's controls into tHST for stage tEMP; which boxes are read depends on
    ''' SectionComboBox, and all branches then share the code after the Select, which also marks
    ''' prestress over a range of stages.
    ''' </summary>
    Private Sub GetSupport(ByRef tHST As MOD_Helical.Helical_Pile, ByVal tEMP As Integer)

        tHST.IsActive(tEMP) = ShaftOptionCheckBox.Checked
        ''IS STAGE BASED ?
        Dim iff As Integer = tEMP
        Dim ilf As Integer = tEMP
        ' By default only stage tEMP gets the prestress setting; ProtectionRadioButton widens this
        ' to every stage of the current section, and PrestFromToRadioButton, tested last,
        ' overrides both with MinStageBox to MaxStageBox, so From/To 2 and 4 sets stages 2, 3 and
        ' 4.
        If ProtectionRadioButton.Checked Then
            iff = 1
            ilf = CountryLookup.DesignSections(RowCount).Nstages
        End If
        If PrestFromToRadioButton.Checked Then
            iff = MinStageBox.Text
            ilf = MaxStageBox.Text
        End If
        tHST.IsNotRedundant = PostTensioningCheckBox.Checked
        ' tLrc keeps the Double default of 0, so each branch sets S to 0.
        Dim tLf As Double, tLd, tLrc, tDBASE As Double
        Select Case SectionComboBox.SelectedIndex
            Case PileType.Helical_Anchor
                tHST.GeneralType = PileType.Helical_Anchor
                tHST.Index = AnchorComboBox.SelectedIndex
                ' Helical anchors take -1 as the install method, while the tower and secant
                ' branches take the PileTypeCombo index plus one, so 1 upward.
                tHST.PileInstallMethod = -1
                tLf = CDbl(FreeLengthTextBox2.Text)
                tLd = CDbl(FixedLengthTextBox.Text)
                tDBASE = CDbl(AngleTextBox.Text)
                tHST.LrcONLY = CDbl(FinishTextBox.Text)
                tHST.Lfree = tLf
                tHST.Lfix = tLd
                tHST.Angle = tDBASE

                tHST.Lexternal = CDbl(FreeLengthTextBox.Text)
                tHST.S = tLrc
                tHST.X = CDbl(XTextBox.Text)
                tHST.Z = CDbl(ZTextBox.Text)
                tHST.ProtectionType = ProtectTypeComboBox.SelectedIndex
                tHST.UseProtection = IncludeCorrosionCheckBox.Checked
                tHST.Tgalvanize = CDbl(ProtectTextBox.Text)
                If UserCheckBox.Checked Then
                    tHST.UseCustomUnbraced = True
                Else
                    tHST.UseCustomUnbraced = False
                End If
                ' Here the horizontal length comes from HeightTextBox and the vertical one from
                ' UserTextBox; the tower branches take both from UserTextBox.
                tHST.LuH = CDbl(HeightTextBox.Text)
                tHST.LuV = CDbl(UserTextBox.Text)
                HelixStart.Lexternal = CDbl(FreeLengthTextBox.Text)

                If PileTypeComboBox.SelectedIndex = 0 Then
                    tHST.IsPermanent = True
                Else
                    tHST.IsPermanent = False
                End If

                tHST.ShaftIsGrouted = ShaftIsGroutedCheckBox.Checked
                tHST.ShaftGroutDiameter = DgroutBox.Text
                tHST.ShaftGrout_Offset = CDbl(ShaftGroutOffsetTextBox.Text)
                tHST.ShaftGroutLimitLength = ShaftGroutLimitLengthCheckBox.Checked
                ' A grouted shaft's grout diameter is raised to at least the anchor's Dp, the same
                ' rule the grout box applies on Validated; tLf is reused here to hold Dp.
                If tHST.ShaftIsGrouted Then
                    tLf = CountryLookup.HelicalAnchors(tHST.Index).Dp
                    tHST.ShaftGroutDiameter = Math.Max(tHST.ShaftGroutDiameter, tLf)
                End If

                ' Called after the lengths, angle, offsets and grout settings have been assigned,
                ' with True and the project's extra settings.
                Call tHST.GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)

            Case PileType.TOWER
                tHST.GeneralType = PileType.TOWER
                tHST.PileInstallMethod = PileTypeCombo.SelectedIndex + 1
                tLf = CDbl(FreeLengthTextBox3.Text)
                tLd = CDbl(FixedLengthTextBox2.Text)
                tDBASE = CDbl(AngleTextBox2.Text)
                ' Tower piles keep a plate array with a single element.
                ReDim tHST.MyPlates(0)
                tHST.Lfree = tLf
                tHST.Lfix = tLd
                tHST.Angle = tDBASE

                tHST.S = tLrc
                tHST.X = CDbl(XTextBox2.Text)
                tHST.Z = CDbl(ZTextBox2.Text)
                If PileTypeComboBox.SelectedIndex = 0 Then
                    tHST.IsPermanent = True
                Else
                    tHST.IsPermanent = False
                End If
                ' Any layers tHST already had are dropped, and the list is rebuilt from HelixEnd
                ' with each layer added as its clone.
                tHST.Li.Clear()
                For i As Integer = 1 To HelixEnd.Li.Count
                    tHST.Li.Add(HelixEnd.Li(i - 1).clone)
                Next
                If UserCheckBox.Checked Then
                    tHST.UseCustomUnbraced = True
                Else
                    tHST.UseCustomUnbraced = False
                End If
                tHST.LuH = CDbl(UserTextBox.Text)
                tHST.LuV = CDbl(UserTextBox.Text)
                tHST.PileTypeDD = ExtraBox.SelectedIndex
            ' A secant pile is stored with the tower general type; its free length comes from
            ' MomentTextBox, and the fixed length, first read from FixedLengthTextBox2, is
            ' replaced by tHST.GetLength minus the free length.
            Case PileType.SecantPile
                tHST.GeneralType = PileType.TOWER
                tHST.PileInstallMethod = PileTypeCombo.SelectedIndex + 1
                tLf = CDbl(MomentTextBox.Text)
                tLd = CDbl(FixedLengthTextBox2.Text)
                tDBASE = CDbl(AngleTextBox2.Text)
                tLd = tHST.GetLength - tLf
                ReDim tHST.MyPlates(0)
                tHST.Lfree = tLf
                tHST.Lfix = tLd
                tHST.Angle = tDBASE

                tHST.S = tLrc
                tHST.X = CDbl(PileXTextBox.Text)
                tHST.Z = CDbl(PileZTextBox.Text)
                If PileTypeComboBox.SelectedIndex = 0 Then
                    tHST.IsPermanent = True
                Else
                    tHST.IsPermanent = False
                End If
                tHST.Li.Clear()
                For i As Integer = 1 To HelixEnd.Li.Count
                    tHST.Li.Add(HelixEnd.Li(i - 1).clone)
                Next
                If UserCheckBox.Checked Then
                    tHST.UseCustomUnbraced = True
                Else
                    tHST.UseCustomUnbraced = False
                End If
                tHST.LuH = CDbl(UserTextBox.Text)
                tHST.LuV = CDbl(UserTextBox.Text)
        End Select
        ' From here on, every pile type takes the same fields, and the bell data comes from
        ' HelixEnd, not from the form's boxes.
        tHST.UnbracedMainShaftDoNotUse = BellOptionCheckBox.Checked
        tHST.PrecastTypeDriven = Me.MethodComboBox.SelectedIndex
        tHST.PileTipPlugCondition = Me.BottomBox.SelectedIndex
        tHST.UseBelledCaisson = Me.UseBellCheckBox.Checked
        tHST.BelledDiam = HelixEnd.BelledDiam
        tHST.BelledHeight = HelixEnd.BelledHeight
        tHST.BelledTbase = HelixEnd.BelledTbase
        tHST.kUnbraced = CDbl(UnbracedTextBox.Text)
        ' The loop runs from iff to ilf, so when iff exceeds ilf nothing is set; Prestress is
        ' written only for stages marked prestressed, so other stages keep whatever value they
        ' already had.
        For i As Integer = iff To ilf
            tHST.IsPrestressed(i) = IncludePostTensioningCheckBox.Checked
            If tHST.IsPrestressed(i) Then
                tHST.Prestress(i) = CDbl(PostTensioningTextBox.Text)
            End If
        Next

        ' The fins are taken from HelixStart through CloneList.
        tHST.MyFins = PileFinModule.PileFinArrangement.CloneList(HelixStart.MyFins)
    End Sub

    ''' <summary>
    ''' Opens FRM_Helical for the current anchor, then reloads the anchor list and restores the
    ''' selection.
    ''' </summary>
    Private Sub RBTN_EditSection_Click(sender As Object, e As EventArgs) Handles EditSectionButton.Click
        Dim ixs As Integer
        Try

            ixs = AnchorComboBox.SelectedIndex

            ' The index is clamped into the anchor table: -1 (nothing selected) becomes 0, and an
            ' index past the end becomes the last entry.
            ixs = Math.Max(ixs, 0)
            ixs = Math.Min(ixs, CountryLookup.HelicalAnchors().GetUpperBound(0))
            Dim frmx As New FRM_Helical(ixs, RowCount)
            ' The list is cleared before refilling, so names are not added twice.
            AnchorComboBox.Items.Clear()
            For i As Integer = 0 To CountryLookup.HelicalAnchors().GetUpperBound(0)
                AnchorComboBox.Items.Add(CountryLookup.HelicalAnchors(i).Name)
            Next

            If ixs <= CountryLookup.HelicalAnchors().GetUpperBound(0) Then
                SelectedIndex = ixs
                AnchorComboBox.SelectedIndex = SelectedIndex

            Else
                SelectedIndex = 0
                AnchorComboBox.SelectedIndex = 0
            End If

            ' The load input group is shown only for anchors with an external pipe or an external
            ' RC; any exception in this handler is ignored.
            If CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).HasExternalPipe Or CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).HasExternalRC Then
                LoadInputGroupBox.Visible = True
            Else
                LoadInputGroupBox.Visible = False
            End If


        Catch ex As Exception

        End Try


    End Sub
    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Appends every anchor name without clearing the list first, so calling it on a filled list
    ''' repeats the names; the edit handler clears the list before adding.
    ''' </summary>
    Private Sub UpdateHelicalAnchorList()
        Try
            For i As Integer = 0 To CountryLookup.HelicalAnchors().GetUpperBound(0)
                AnchorComboBox.Items.Add(CountryLookup.HelicalAnchors(i).Name)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_PrestFromTo_CheckedChanged(sender As Object, e As EventArgs) Handles PrestFromToRadioButton.CheckedChanged
        MinStageBox.Enabled = PrestFromToRadioButton.Checked
        MaxStageBox.Enabled = PrestFromToRadioButton.Checked
    End Sub

    Private Sub CHK_IncludeCorrosion_CheckedChanged(sender As Object, e As EventArgs) Handles IncludeCorrosionCheckBox.CheckedChanged
        PrestressPanel.Visible = IncludeCorrosionCheckBox.Checked
    End Sub

    Private Sub CBX_ProtectType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProtectTypeComboBox.SelectedIndexChanged
        If ProtectTypeComboBox.SelectedIndex = 0 Then
            ProtectGroupBox.Visible = True

        Else
            ProtectGroupBox.Visible = False
        End If
    End Sub

    Private Sub CHK_ShaftIsGrouted_CheckedChanged_1(sender As Object, e As EventArgs) Handles ShaftIsGroutedCheckBox.CheckedChanged
        InputPanel.Visible = ShaftIsGroutedCheckBox.Checked
        Call GraphicsUpdate()
    End Sub

    Private Sub BTN_ToolLuV_Click(sender As Object, e As EventArgs) Handles ToolbarButton.Click

        ' The menu is placed to the right of the clicked button, using fixed offsets of 26 and 69
        ' pixels added to the locations of the tab control and the group box.
        Dim Lx As Integer = MainTabControl.Location.X + sender.Location.X + 26 + sender.Width
        Dim Ly As Integer = MainTabControl.Location.Y + SectionGroupBox.Location.Y + sender.Location.Y + 69

        SoilContextMenu.Show(Me, Lx, Ly)
    End Sub

    Private Sub VerySoftSoilLu20FtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerySoftSoilMenuItem.Click, SoilOptionTwoMenuItem.Click, SoilOptionThreeMenuItem.Click, SoilOptionFourMenuItem.Click
        Try
            ' Each menu item stores its length in Tag; when UnitSystem is above 1, the value is
            ' scaled by 1.524 and rounded to 2 places, so a tag of 20 becomes 30.48. A non-numeric
            ' tag is ignored.
            Dim LUNB As Double = CDbl(sender.Tag)
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                LUNB = Math.Round(LUNB * 1.52400000000001, 2)
            End If
            UserTextBox.Text = LUNB
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CantileverK20ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CantileverMenuItem.Click, CantileverOptionTwoMenuItem.Click, CantileverOptionThreeMenuItem.Click, CantileverOptionFourMenuItem.Click
        ' The factor is copied straight from the item's Tag, with no unit scaling.
        UnbracedTextBox.Text = sender.Tag
    End Sub

    Private Sub BTN_kUnbraced_Click(sender As Object, e As EventArgs) Handles UnbracedButton.Click

        Dim Lx As Integer = MainTabControl.Location.X + sender.Location.X + 26 + sender.Width
        Dim Ly As Integer = MainTabControl.Location.Y + SectionGroupBox.Location.Y + sender.Location.Y + 69

        CantileverContextMenu.Show(Me, Lx, Ly)


    End Sub

    Private Sub CHK_ShaftGroutLimitLength_CheckedChanged_1(sender As Object, e As EventArgs) Handles ShaftGroutLimitLengthCheckBox.CheckedChanged
        ResultPanel.Visible = ShaftGroutLimitLengthCheckBox.Checked
        Call GraphicsUpdate()
    End Sub

    Private Sub BTN_ShowCalcs_Click(sender As Object, e As EventArgs) Handles ShowCalcsButton.Click
        ' Only a calculated load case can be reviewed; the XML comes from SupportResult when it is
        ' set, otherwise from the section's Anchors3 entry at DefaultStatus, indexed by
        ' ColumnCount.
        If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
            Try

                Dim tCaption As String
                tCaption = "_Plate Design Calculations"
                Dim tWindow As FRM_XMLcalcReview
                If IsNothing(SupportResult) Then
                    tWindow = New FRM_XMLcalcReview(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(DefaultStatus).MyRes.MyXML(ColumnCount), _
                                         UnitConversions.HeaderText, tCaption)
                Else
                    tWindow = New FRM_XMLcalcReview(UnitConversions.SelectedLoadCase, SupportResult.MyXML(ColumnCount), _
                                         UnitConversions.HeaderText, tCaption)


                End If
            Catch ex As Exception
                ' Errors such as an index outside the results are shown in full in a message box
                ' rather than thrown.
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "_error")
            End Try
        End If

    End Sub

    Private Sub DGV_PLATE_XML_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles PlateXmlGrid.CellContentClick
        If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
            Try

                Dim tCaption As String

                tCaption = "_Plate Design Calculations"
                ' The clicked row picks the plate result, so row n shows the XML of plate n; a
                ' header click gives row -1, which fails inside the Try and is reported.
                Dim IRW As Integer = e.RowIndex
                Dim tWindow As FRM_XMLcalcReview
                tWindow = New FRM_XMLcalcReview(UnitConversions.SelectedLoadCase, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Anchors3(DefaultStatus).MyRes.MyPlates(IRW).MyXML(ColumnCount), _
                                     UnitConversions.HeaderText, tCaption)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "_error")
            End Try
        End If
        Exit Sub
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Dim myfrmSelectType As New FRM_selectsectiontype

        myfrmSelectType.ShowDialog()

    End Sub

    Public Sub GraphicsUpdate()
        ' Invalidating queues a repaint, so the drawing is done by the Paint handler with the
        ' current control values.
        PilePictureBox.Invalidate()
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PilePictureBox.Paint

        ' Index 0 draws the helical anchor and index 1 draws the layered pile from HelixEnd; for
        ' index 2 nothing is drawn.
        Select Case SectionComboBox.SelectedIndex
            Case 0
                ' All four boxes must be numeric, otherwise an empty plot is drawn; the scale
                ' passed is the slider value divided by its maximum.
                If IsNumeric(DgroutBox.Text) And IsNumeric(FixedLengthTextBox.Text) And IsNumeric(FreeLengthTextBox2.Text) And IsNumeric(ShaftGroutOffsetTextBox.Text) Then

                    SectionSetting.addL(CSng(FreeLengthTextBox2.Text), CSng(FixedLengthTextBox.Text), CSng(ScaleSlider.Value / ScaleSlider.Maximum))

                    ' The external RC length defaults to HelixStart.LrcONLY and is taken from
                    ' FinishTextBox only when the chosen anchor has an external RC.
                    Dim tempLrc As Double = HelixStart.LrcONLY
                    With CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex)
                        If .HasExternalRC Then
                            tempLrc = CDbl(FinishTextBox.Text)
                        End If
                    End With

                    Call SectionSetting.DrawSectionPlot(CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex),
                                             PilePictureBox, e.Graphics,
                                             ShaftIsGroutedCheckBox.Checked, ShaftGroutLimitLengthCheckBox.Checked,
                                             CSng(DgroutBox.Text), CSng(ShaftGroutOffsetTextBox.Text),
                                             CSng(FreeLengthTextBox.Text), tempLrc)

                Else
                    With SectionSetting
                        Call .DrawEmpty(PilePictureBox, e.Graphics)
                    End With
                End If
            Case 1
                If (HelixEnd.Li.Count > 0) Then
                    SectionSetting.addLandIndex(HelixEnd.Li)
                    ' This branch passes 9 minus the slider ratio as its scale, so a ratio of 0.5
                    ' gives 8.5.
                    Call SectionSetting.DrawSectionPlotNH(PilePictureBox, e.Graphics, 9 - ScaleSlider.Value / ScaleSlider.Maximum, HelixEnd)
                Else
                    With SectionSetting
                        Call .DrawEmpty(PilePictureBox, e.Graphics)
                    End With
                End If

        End Select

    End Sub
    ' The pile kinds of SectionComboBox, by its index (0 helical, 1 pile, 2 stone column, as the form's load selects them).
    Private Enum PileType
        Helical_Anchor = 0
        TOWER = 1
        SecantPile = 2
    End Enum
End Class
