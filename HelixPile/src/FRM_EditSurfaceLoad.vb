''' <summary>
''' Edits one surcharge of a design section in a modal dialog. The stage-aware constructor loads the
''' surcharge's geometry, load type and per-stage values into the controls, then calls ShowDialog.
''' The OK and Cancel handlers only hide the form, so control returns to the constructor, which
''' copies the controls back into the section's surcharge through GetSurchargeForm when GetValues is
''' True, and then disposes the form. Each text box has a Validating/Validated pair. Validating
''' shows any problem as an ErrorProvider message but always leaves Cancel False, so focus can still
''' move on. Validated clears that message.
''' </summary>
Public Class FRM_EditSurfaceLoad
    Public GetValues As Boolean = False
    Private tmp As New SurchargeCalculations.Surcharge
    Private myStageParent As Integer
    Private Xup As Double
    Private ZUp As Double
    Private Xdw As Double
    Private zDw As Double

    ''' <summary>
    ''' Rejects empty or non-numeric text. It then rounds with CLng and requires at least 1, so
    ''' "0.4" becomes 0 and is rejected while "0.6" becomes 1 and passes.
    ''' </summary>
    Private Sub ValidatePositiveNumber(a)
        If a.Text.Length = 0 Then Throw New Exception("Value must be greater than zero.")
        Dim IsNumber = IsNumeric(a.Text)
        If Not IsNumber Then Throw New Exception("The entered value is not a number")
        If IsNumber AndAlso CLng(a.Text) < 1 Then Throw New Exception("Positive integer must be a number > 0")
    End Sub
    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty box is not an error. It is filled with "0.01" and
    ''' accepted before the numeric test runs.
    ''' </summary>
    Private Sub ValidateNumber(a)
        If a.Text.Length = 0 Then a.Text = "0.01" : Exit Sub
        Dim IsNumber = IsNumeric(a.Text)
        If Not IsNumber Then Throw New Exception("The entered value is not a number")
    End Sub

    Private Sub TXT_X_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles X1TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' The x range is enforced only while X1TextBox is enabled, which is not the case for surface
    ''' surcharges. The bounds Xup and Xdw come from the ground profile in the constructor. If the
    ''' surcharge is on a wall they are never assigned and stay at zero.
    ''' </summary>
    Private Sub TXT_X_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles X1TextBox.Validating
        Try
            ValidateNumber(a)
            Dim theP As Double = a.Text
            If X1TextBox.Enabled Then
                If theP < Xup Or theP > Xdw Then
                    Throw New Exception("x must be between: " & CStr(System.Math.Round(Xup, 3)) & " and: " & CStr(System.Math.Round(Xdw, 3)))
                End If
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Z_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles Z1TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Mirrors the x check, but for the vertical bounds zDw (ground Ymin) and ZUp (ground Ymax). It
    ''' applies only while Z1TextBox is enabled.
    ''' </summary>
    Private Sub TXT_Z_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles Z1TextBox.Validating
        Try
            ValidateNumber(a)
            Dim theP As Double = a.Text
            If Z1TextBox.Enabled Then
                If theP < zDw Or theP > ZUp Then
                    Throw New Exception("z must be between: " & CStr(System.Math.Round(zDw, 3)) & " and: " & CStr(System.Math.Round(ZUp, 3)))
                End If
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr1_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles FromStageTextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Assigning to an Integer rounds the text, and writing it back shows the rounded stage number.
    ''' The upper bound is the smaller of the To box and the section's stage count. For example, To
    ''' = 5 with 3 stages allows 1 to 3. A non-numeric To box makes the conversion throw, and that
    ''' message appears on this box.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles FromStageTextBox.Validating
        Try
            ValidatePositiveNumber(a)
            Dim myP As Integer = a.Text
            a.Text = myP
            Dim Mystage2 As Integer = Me.ToStageTextBox.Text
            Mystage2 = Math.Min(Mystage2, CountryLookup.DesignSections(myStageParent).Nstages)
            Dim mystage1 As Integer = 1
            If myP < mystage1 Or myP > Mystage2 Then
                Throw New Exception("Stage must be between: " & CStr(mystage1) & " and: " & CStr(Mystage2))
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles ToStageTextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' The lower bound is the From value, raised to at least 1. The upper bound is the section's
    ''' stage count. For example, From = 2 with 4 stages allows 2 to 4.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles ToStageTextBox.Validating
        Try
            ValidatePositiveNumber(a)
            Dim myP As Integer = a.Text
            a.Text = myP
            Dim Mystage2 As Integer = CountryLookup.DesignSections(myStageParent).Nstages
            Dim mystage1 As Integer = Me.FromStageTextBox.Text
            mystage1 = Math.Max(1, mystage1)
            If myP < mystage1 Or myP > Mystage2 Then
                Throw New Exception("Stage must be between: " & CStr(mystage1) & " and: " & CStr(Mystage2))
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Px_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles StageX1TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Checks only that the text is numeric. The surcharge values themselves have no range limit
    ''' here.
    ''' </summary>
    Private Sub TXT_Px_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles StageX1TextBox.Validating
        Try
            ValidateNumber(a)
            Dim myP As Double = a.Text
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub


    Private Sub TXT_Pz_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles StageZ1TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    Private Sub TXT_Pz_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles StageZ1TextBox.Validating
        Try
            ValidateNumber(a)
            Dim myP As Double = a.Text
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub


    Private Sub TXT_XkeepBack_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles KeepBehindTextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Uses the positive-integer rule, so the keep-behind value must round to at least 1, even
    ''' though TopElevation is later stored as a Double.
    ''' </summary>
    Private Sub TXT_XkeepBack_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles KeepBehindTextBox.Validating
        Try
            ValidatePositiveNumber(a)
            Dim myP As Double = a.Text
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_X2_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles X2TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Applies the same x bounds as X1. The check depends on X1TextBox's enabled state, which the
    ''' surface logic toggles together with this box.
    ''' </summary>
    Private Sub TXT_X2_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles X2TextBox.Validating
        Try
            ValidateNumber(a)
            Dim theP As Double = a.Text
            If X1TextBox.Enabled Then
                If theP < Xup Or theP > Xdw Then
                    Throw New Exception("x must be between: " & CStr(System.Math.Round(Xup, 3)) & " and: " & CStr(System.Math.Round(Xdw, 3)))
                End If
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Z2_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles Z2TextBox.Validated
        ErrorProvider.SetError(a, "")
    End Sub
    ''' <summary>
    ''' Applies the same z bounds as Z1. The check depends on Z1TextBox's enabled state.
    ''' </summary>
    Private Sub TXT_Z2_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles Z2TextBox.Validating
        Try
            ValidateNumber(a)
            Dim theP As Double = a.Text
            If Z1TextBox.Enabled Then
                If theP < zDw Or theP > ZUp Then
                    Throw New Exception("z must be between: " & CStr(System.Math.Round(zDw, 3)) & " and: " & CStr(System.Math.Round(ZUp, 3)))
                End If
            End If
        Catch ex As Exception
            b.Cancel = False
            ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' GetValues tells the constructor whether to write the edits back. When results already exist,
    ''' the user must confirm that they will be discarded, and No is the default button. Answering
    ''' No hides the form with GetValues still False, so nothing is saved. Hide is used rather than
    ''' Close so the constructor can still read the controls after ShowDialog returns.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles OkButton.Click

        If IsCalculated Then
            Dim Resp As Integer
            ' The wording of the prompt depends on whether UnitConversions.StageCount is zero;
            ' either way the Yes/No outcome is handled the same.
            If UnitConversions.StageCount = 0 Then
                Resp = MsgBox("Existing results will be deleted." & _
                              vbCrLf & "Once deleted, they cannot be recovered." & _
                              vbCrLf & vbCrLf & _
                              "Do you want to continue?", _
                              MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, _
                              AppTitle & " ")
            Else
                Resp = MsgBox("Results found." & _
                              vbCrLf & vbCrLf & _
                              "Delete?", _
                              MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, _
                              AppTitle & " ")
            End If
            ' Confirming clears both the global calculated flag and the flag on the section's
            ' current stage before the edit is applied.
            If Resp = vbYes Then
                GetValues = True
                IsCalculated = False
                CountryLookup.DesignSections(myStageParent).Stages(CountryLookup.DesignSections(myStageParent).CurrentStage).IsCalculated = False
            End If
        Else
            GetValues = True
        End If
        Me.Hide()
    End Sub
    ''' <summary>
    ''' GetValues stays False, so the constructor skips the write-back and just disposes the form.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds and localises the controls and hands them to AddControlFormToXml. It loads no
    ''' surcharge and never shows the dialog.
    ''' </summary>
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Runs the whole edit session: setup, modal display, optional write-back and disposal all
    ''' happen inside this call. MyCurrentSP indexes the section's Surcharges, and MyStage selects
    ''' which stage's values are shown. Section index nSectionCur1 is passed through GetMyDSparent,
    ''' and the result is used for every later section lookup.
    ''' </summary>
    Sub New(ByRef MyCurrentSP As Integer, ByVal MyStage As Integer, nSectionCur1 As Integer)
        InitializeComponent()
        InitFormLocale()
        myStageParent = nSectionCur1
        myStageParent = GetMyDSparent(MOD_3D_Project.DesignSections, myStageParent)
        UpdateMyUnits(CountryLookup.DesignSections(myStageParent).Geometry)
        UpdateLoadTypes(Me.LoadTypeCombo)
        tmp = CountryLookup.DesignSections(myStageParent).Surcharges(MyCurrentSP)
        Me.AllStagesRadio.Text = Me.AllStagesRadio.Text & " " & CStr(MyStage)
        ' A blank name is replaced with "Surcharge" before display, matching the default
        ' GetSurchargeForm applies on save.
        If tmp.Name = "" Then tmp.Name = "Surcharge"
        Me.NameTextBox.Text = tmp.Name
        Dim nWall As Integer = CountryLookup.DesignSections(nSectionCur1).Surcharges(MyCurrentSP).WallIndex
        ' Range bounds and the keep-behind settings are loaded only for surcharges not on a wall.
        ' If TopElevation cannot be shown as text, the box falls back to 0.
        If Not tmp.IsOnWall Then
            Xup = CountryLookup.DesignSections(myStageParent).GroundProfile.Xmin
            Xdw = CountryLookup.DesignSections(myStageParent).GroundProfile.Xmax
            KeepFromWallCheck.Checked = tmp.KeepBehindWall
            Try
                KeepBehindTextBox.Text = tmp.TopElevation
            Catch
                KeepBehindTextBox.Text = 0
            End Try
            ZUp = CountryLookup.DesignSections(myStageParent).GroundProfile.Ymax
            zDw = CountryLookup.DesignSections(myStageParent).GroundProfile.Ymin
        End If
        X1TextBox.Text = tmp.X1
        Z1TextBox.Text = tmp.Stages(MyStage).Z1
        X2TextBox.Text = tmp.X2
        Z2TextBox.Text = tmp.Stages(MyStage).Z2
        CutOffCheck.Checked = tmp.CutOffAboveElevation
        WallInfoLabel.Text &= "Surcharge" & tmp.WallIndex
        ' For a surface surcharge the x ends are locked and only the z boxes can be edited.
        ' Integer 0 and 1 convert to False and True.
        If tmp.IsSurface Then
            X1TextBox.Enabled = 0
            Z1TextBox.Enabled = 1
            X2TextBox.Enabled = 0
            Z2TextBox.Enabled = 1
        End If
        StageX1TextBox.Text = tmp.Stages(MyStage).qX1
        StageZ1TextBox.Text = tmp.Stages(MyStage).qZ1
        StageX2TextBox.Text = tmp.Stages(MyStage).qX2
        StageZ2TextBox.Text = tmp.Stages(MyStage).qZ2
        ' Setting this check raises CHK_Surface_CheckedChanged when the value changes, which
        ' re-applies the z-box and cut-off states.
        SurfaceCheck.Checked = tmp.IsSurface
        ' The To box starts at the section's stage count, so a range edit covers the last stage by
        ' default.
        Me.ToStageTextBox.Text = CountryLookup.DesignSections(myStageParent).Nstages
        Me.IsActiveCheck.Checked = tmp.Stages(MyStage).IsActive
        Me.PermanentRadio.Checked = tmp.IsPermanent
        If tmp.IsOnWall Then
            Me.FieldSurchargeCheck.Visible = 1
        Else
            Me.FieldSurchargeCheck.Visible = 0
        End If

        Me.FieldSurchargeCheck.Checked = tmp.IsFieldSurcharge

        'Type:
        Me.LoadTypeCombo.SelectedIndex = tmp.Type

        ' Blocks until OK or Cancel hides the form. The links are re-examined only after a saved
        ' edit.
        Me.ShowDialog()
        If Me.GetValues Then
            GetSurchargeForm(CountryLookup.DesignSections(myStageParent).Surcharges(MyCurrentSP), MyStage)
            SummaryTableBuilder.ExamineAllLinks(myStageParent, CountryLookup.DesignSections)
        End If
        Me.Dispose()
    End Sub
    Private Sub UpdateLoadTypes(ByRef a As System.Windows.Forms.ComboBox)
        a.Items.Clear()
        ' Element 0 of LoadTypeDescriptions is skipped. The combo therefore holds UpperBound
        ' entries, with index 0 being catalog entry 1.
        For c = 1 To LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions.GetUpperBound(0)
            a.Items.Add(LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(c))
        Next
    End Sub
    Private Sub UpdateMyUnits(ByVal a As ProjectInfoHelper.ProjectInfo2)
        Me.KeepBehindUnitLabel.Text = a.Panel
        Me.ZUnitLabel.Text = a.Grade
        Me.StageZUnitLabel.Text = a.Grade
        Me.StageXUnitLabel.Text = a.Grade
        Me.StageXEndUnitLabel.Text = a.Grade
    End Sub

    ''' <param name="myStage">The active stage</param>
    Private Sub GetSurchargeForm(ByRef theSurcharge As SurchargeCalculations.Surcharge, ByVal myStage As Integer)
        If Me.NameTextBox.Text = "" Then
            theSurcharge.Name = "Surcharge"
        Else
            theSurcharge.Name = Me.NameTextBox.Text
        End If
        theSurcharge.X1 = X1TextBox.Text
        theSurcharge.X2 = X2TextBox.Text
        ' Nstages is reset from the Stages count first, so the loops below use the section's
        ' actual stage count.
        CountryLookup.DesignSections(myStageParent).Nstages = CountryLookup.DesignSections(myStageParent).Stages.Count - 0
        theSurcharge.Type = LoadTypeCombo.SelectedIndex
        If Me.AllStagesRadio.Checked Then
            'apply to all stages
            For e = 1 To CountryLookup.DesignSections(myStageParent).Nstages
                theSurcharge.Stages(e).qX1 = StageX1TextBox.Text
                theSurcharge.Stages(e).qZ1 = StageZ1TextBox.Text
                theSurcharge.Stages(e).qX2 = StageX2TextBox.Text
                theSurcharge.Stages(e).qZ2 = StageZ2TextBox.Text
            Next
        End If
        If Me.RangeStagesRadio.Checked Then
            'apply from to:
            Dim First As Integer = FromStageTextBox.Text
            ' Last is clamped to the stage count, and stages are 1-based. If First is greater than
            ' Last, the loop runs zero times and nothing changes.
            Dim Last As Integer = Math.Min(CInt(ToStageTextBox.Text), CountryLookup.DesignSections(myStageParent).Nstages)
            For e = First To Last
                theSurcharge.Stages(e).qX1 = StageX1TextBox.Text
                theSurcharge.Stages(e).qZ1 = StageZ1TextBox.Text
                theSurcharge.Stages(e).qX2 = StageX2TextBox.Text
                theSurcharge.Stages(e).qZ2 = StageZ2TextBox.Text
            Next
        End If
        If Me.CurrentStageRadio.Checked Then
            'Apply to the active stage
            theSurcharge.Stages(myStage).qX1 = StageX1TextBox.Text
            theSurcharge.Stages(myStage).qZ1 = StageZ1TextBox.Text
            theSurcharge.Stages(myStage).qX2 = StageX2TextBox.Text
            theSurcharge.Stages(myStage).qZ2 = StageZ2TextBox.Text
        End If
        theSurcharge.IsSurface = SurfaceCheck.Checked
        theSurcharge.IsFieldSurcharge = FieldSurchargeCheck.Checked
        ' Surface surcharges get their per-stage elevations from
        ' SummaryTableBuilder.AdjustSurfaceSurcharge. Otherwise the two z values from the form are
        ' copied to every stage.
        If SurfaceCheck.Checked Then
            SummaryTableBuilder.AdjustSurfaceSurcharge(theSurcharge, CountryLookup.DesignSections(myStageParent).Stages, CountryLookup.DesignSections(myStageParent))
        Else
            For e = 1 To CountryLookup.DesignSections(myStageParent).Stages.Count - 0
                theSurcharge.Stages(e).Z1 = Z1TextBox.Text
                theSurcharge.Stages(e).Z2 = Z2TextBox.Text
            Next
        End If
        If KeepFromWallCheck.Checked Then
            theSurcharge.KeepBehindWall = 0
        Else
            theSurcharge.KeepBehindWall = 1
        End If
        ' A KeepBehindTextBox value that cannot be converted is stored as 0.01 instead of raising
        ' an error.
        Try
            theSurcharge.TopElevation = KeepBehindTextBox.Text
        Catch
            theSurcharge.TopElevation = 0.01 'default
        End Try

        theSurcharge.Stages(myStage).IsActive = Me.IsActiveCheck.Checked
        ' Keeps X1 at or below X2. When the ends are swapped, each stage's Z and load values are
        ' swapped with them, so every value stays with its end. For example, X1 = 5 and X2 = 2
        ' become X1 = 2 and X2 = 5, with Z1 and Z2 exchanged.
        If theSurcharge.X2 < theSurcharge.X1 Then
            Dim tmp1 As Double = theSurcharge.X2
            theSurcharge.X2 = theSurcharge.X1
            theSurcharge.X1 = tmp1
            For e = 1 To CountryLookup.DesignSections(myStageParent).Nstages
                tmp1 = theSurcharge.Stages(e).Z2
                theSurcharge.Stages(e).Z2 = theSurcharge.Stages(e).Z1
                theSurcharge.Stages(e).Z1 = tmp1
                tmp1 = theSurcharge.Stages(e).qX2
                theSurcharge.Stages(e).qX2 = theSurcharge.Stages(e).qX1
                theSurcharge.Stages(e).qX1 = tmp1
                tmp1 = theSurcharge.Stages(e).qZ2
                theSurcharge.Stages(e).qZ2 = theSurcharge.Stages(e).qZ1
                theSurcharge.Stages(e).qZ1 = tmp1
            Next
        End If
        theSurcharge.CutOffAboveElevation = CutOffCheck.Checked
        theSurcharge.IsPermanent = PermanentRadio.Checked
    End Sub
    ''' <summary>
    ''' Surface mode allows z edits, turns off the field-surcharge option and shows the cut-off
    ''' check. Clearing it reverses all three.
    ''' </summary>
    Private Sub CHK_Surface_CheckedChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles SurfaceCheck.CheckedChanged
        If SurfaceCheck.Checked Then
            Z1TextBox.Enabled = 1
            Z2TextBox.Enabled = 1
            Me.FieldSurchargeCheck.Enabled = 0
            Me.CutOffCheck.Visible = 1
        Else
            Z1TextBox.Enabled = 0
            Z2TextBox.Enabled = 0
            Me.FieldSurchargeCheck.Enabled = 1
            Me.CutOffCheck.Visible = 0
        End If
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Cut-off is shown when the surcharge is a field surcharge, and always when it is a surface
    ''' surcharge. The keep-behind group is then enabled to match the cut-off check's visibility.
    ''' </summary>
    Private Sub CHK_IsFieldSurcharge_CheckedChanged(sender As Object, e As EventArgs) Handles FieldSurchargeCheck.CheckedChanged
        If FieldSurchargeCheck.Checked Then
            Me.CutOffCheck.Visible = 1
            Me.KeepBehindGroup.Visible = 1
        Else
            Me.CutOffCheck.Visible = 0
        End If
        If SurfaceCheck.Checked Then Me.CutOffCheck.Visible = 1
        Me.KeepBehindGroup.Enabled = Me.CutOffCheck.Visible
    End Sub

    ''' <summary>
    ''' The keep-behind distance can be typed only while the keep-from-wall option is checked.
    ''' </summary>
    Private Sub CHK_KeepFromWall_CheckedChanged(sender As Object, e As EventArgs) Handles KeepFromWallCheck.CheckedChanged
        Me.KeepBehindTextBox.Enabled = KeepFromWallCheck.Checked
    End Sub

    ''' <summary>
    ''' The From and To boxes are editable only in range mode. Their values are used only when this
    ''' radio button is checked.
    ''' </summary>
    Private Sub RB_PrestFromTo_CheckedChanged(sender As Object, e As EventArgs) Handles RangeStagesRadio.CheckedChanged
        Me.FromStageTextBox.Enabled = Me.RangeStagesRadio.Checked
        Me.ToStageTextBox.Enabled = Me.RangeStagesRadio.Checked
    End Sub
End Class
