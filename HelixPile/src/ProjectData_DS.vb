''' <summary>
''' A modal dialog that edits the project information of one design section in
''' CountryLookup.DesignSections, together with the parent section it resolves to through
''' MOD_DesignSection.GetMyDSparent. Each editing constructor runs the whole dialog itself: it fills
''' the controls with SetProjectData, blocks on ShowDialog, and afterwards copies the controls back
''' with GetProjectInfo only when bAccept is True, then disposes the form. The OK and Cancel
''' handlers only decide bAccept and hide the form so that ShowDialog returns. Two indices are
''' shared by every method: iSelect names the parent, which receives the geometry, boring and angle,
''' and iSelect1 names the section that was opened, which receives the name and the link settings.
''' Validating handlers keep the limit and angle boxes in range, and the unit radio buttons rescale
''' the four limit boxes whenever the choice crosses between system 1 and the other systems.
''' </summary>
Public Class ProjectData_DS
    ''' <summary>
    ''' Unit system whose scale the four limit boxes currently hold, from 1 to 6, matching the six
    ''' radio buttons. Each CheckedChanged handler compares this value before deciding whether to
    ''' rescale, then overwrites it.
    ''' </summary>
    Dim iUnitSystem As Integer
    ''' <summary>
    ''' Index of the parent section returned by GetMyDSparent. Boring, angle, ground profile and
    ''' stage resets are always written here.
    ''' </summary>
    Dim iSelect As Integer
    ''' <summary>
    ''' Index of the section the dialog was opened for. The link checks compare against it, and the
    ''' name is saved to it.
    ''' </summary>
    Dim iSelect1 As Integer
    ''' <summary>
    ''' Set only by the OK handler and read by the constructors after ShowDialog returns. Cancel
    ''' leaves it False, so nothing is saved.
    ''' </summary>
    Dim bAccept As Boolean = False

    ''' <summary>
    ''' Builds and localizes the form without loading any section or showing it, then passes the
    ''' form, the document and the node to FormLocalizer.AddControlFormToXml.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Full editor. The dialog lives entirely inside this constructor, which blocks at ShowDialog
    ''' and disposes the form before returning, so the caller gets no usable instance afterwards.
    ''' nSectionCur1 is converted implicitly to an integer wherever it is used as an index.
    ''' </summary>
    Public Sub New(ByRef nSectionCur1 As Object)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        'stores the current cantilever index and selected base cantilever index
        iSelect = nSectionCur1
        ' Both indices start out equal. Only iSelect is redirected to the parent below, so for a
        ' section with no parent both GetProjectInfo calls write into the same element.
        iSelect1 = nSectionCur1

        'set the current selected cantilever base to the selected cantilever base
        '(this is in case the selected cantilever is currently a link.  if not it is
        'reset to the current cantilever
        iSelect = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections, iSelect)

        'calls the initialization routine to populate the list of boring point names
        Update_Blist()

        'populate the combo box with the list of cantilevers
        If CountryLookup.DesignSections.GetUpperBound(0) > 0 Then
            ' Linking needs at least two sections. An upper bound of 0 means only section 0
            ' exists.
            LinkSectionCheck.Enabled = True
        Else
            LinkSectionCheck.Enabled = False
        End If

        ' Item i is section i, so the combo's SelectedIndex is used directly as a section index
        ' and stored as LinkIndex. Items must therefore follow array order, with none skipped.
        For i As Integer = 0 To CountryLookup.DesignSections.GetUpperBound(0)
            LinkSectionCombo.Items.Add(CStr(i) & " " & CountryLookup.DesignSections(i).Name)
        Next

        'updates the information displayed in the cantilever data form
        iUnitSystem = CountryLookup.DesignSections(iSelect).ProjectInfo.UnitSystem

        ' The displayed field values come from the parent's ProjectInfo, while the section name
        ' and link state come from nSectionCur1. iUnitSystem is set just before this call so that
        ' the radio button checked inside it does not trigger a rescale.
        SetProjectData(Me, CountryLookup.DesignSections(iSelect).ProjectInfo, CountryLookup.DesignSections(nSectionCur1).ProjectInfo, nSectionCur1)

        ' All four captions show the parent's Panel text.
        LeftSideLabel.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        BottomHeading.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        RightSideLabel.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        TopHeading.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        LinkGroup.Visible = False

        ' Height comes from NumericConstants. The partial constructor uses a different key.
        Me.Height = NumericConstants.GetInt(1067)

        Me.ShowDialog()

        'capture the data from the form if accepted by the user
        If bAccept = True Then
            ' The first call writes the opened section and includes its name and link. The second
            ' call writes the parent without them. Both calls read the same controls, so the two
            ' ProjectInfo records get identical text values. The parent's ground profile only
            ' matches the form after the second call.
            GetProjectInfo(Me, CountryLookup.DesignSections(nSectionCur1).ProjectInfo, True, True, nSectionCur1)
            GetProjectInfo(Me, CountryLookup.DesignSections(iSelect).ProjectInfo, False, False, iSelect)
            CountryLookup.DesignSections(nSectionCur1).ResetLeftRightLimits()
            CountryLookup.DesignSections(iSelect).ResetLeftRightLimits()

            ' Runs after both records, including the new LinkIndex, have been stored.
            SummaryTableBuilder.ExamineAllLinks(nSectionCur1, CountryLookup.DesignSections)
        End If

        ' Disposed here because the instance is never returned to the caller for reuse.
        Me.Dispose()

    End Sub
    'this constructor is used when only a portion of the cantilever form is requested
    '(for instance adjustment of the limits of the cantilever wall
    Public Sub New(ByRef nSectionCur1 As Int32, ByVal OptShowOnlyLinkB As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        'stores the current cantilever index and selected base cantilever index
        iSelect = nSectionCur1
        ' Same index setup as the full editor: only iSelect is moved to the parent below.
        iSelect1 = nSectionCur1

        iSelect = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections, iSelect)

        'populates the list of boring points
        Update_Blist()

        'diasbles the link button if it is a link
        If CountryLookup.DesignSections.GetUpperBound(0) > 0 Then
            LinkSectionCheck.Enabled = True
            ' When the resolved section at iSelect carries the link flag, the link, limits and
            ' offset groups are disabled in addition to being hidden below.
            If CountryLookup.DesignSections(iSelect).LinkToDesignSection = True Then
                LinkSectionGroup.Enabled = False
                LimitsGroup.Enabled = False
                OffsetGroup.Enabled = False
            End If
        Else
            ' With a single section there is nothing to link to, so the whole link group is
            ' disabled.
            LinkSectionCheck.Enabled = False
            LinkGroup.Enabled = False
        End If

        'disables the form
        TopSectionGroup.Enabled = False

        ' These groups are hidden, so only the groups that remain visible can be edited in this
        ' mode.
        LinkSectionGroup.Visible = False
        LimitsGroup.Visible = False
        OffsetGroup.Visible = False

        Me.Height = NumericConstants.GetInt(41)

        'displays the list of cantilevers
        For i As Integer = 0 To CountryLookup.DesignSections.GetUpperBound(0)
            ' The separator text differs from the full editor, but item i is still section i, so
            ' SelectedIndex still maps to the array.
            LinkSectionCombo.Items.Add(CStr(i) & "密封墙" & CountryLookup.DesignSections(i).Name)
        Next

        'displays the information for the cantilever being edited
        iUnitSystem = CountryLookup.DesignSections(iSelect).ProjectInfo.UnitSystem

        ' Filled the same way as the full editor: field values from the parent, name and link from
        ' nSectionCur1.
        SetProjectData(Me, CountryLookup.DesignSections(iSelect).ProjectInfo, CountryLookup.DesignSections(nSectionCur1).ProjectInfo, nSectionCur1)

        LeftSideLabel.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        BottomHeading.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        RightSideLabel.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel
        TopHeading.Text = CountryLookup.DesignSections(iSelect).ProjectInfo.Panel

        'displays the form
        Me.ShowDialog()

        'this stores the data in the form if it has been accepted by the user
        If bAccept = True Then
            ' The same two-step save as the full editor, except that ResetLeftRightLimits is not
            ' called afterwards.
            GetProjectInfo(Me, CountryLookup.DesignSections(nSectionCur1).ProjectInfo, True, True, nSectionCur1)
            GetProjectInfo(Me, CountryLookup.DesignSections(iSelect).ProjectInfo, False, False, iSelect)
            SummaryTableBuilder.ExamineAllLinks(nSectionCur1, CountryLookup.DesignSections)
        End If

        'clean up after ouselves
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Chooses bAccept and then hides the form so that ShowDialog in the constructor returns. A
    ''' recalculation warning is shown only when UnitConversions.IsCalculated is set, and the
    ''' message text depends on whether StageCount is 1.
    ''' </summary>
    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click

        If UnitConversions.IsCalculated Then
            Dim iRet As Integer
            If UnitConversions.StageCount = 1 Then
                iRet = MsgBox("警告 : 更改当前数据会导致设计剖面重新计算需要一段时间，是否继续进行?", MsgBoxStyle.OkCancel, "重新计算警告")
            Else
                iRet = MsgBox("警告:更改当前数据会导致设计剖面重新计算需要一段时间，是否继续？", MsgBoxStyle.OkCancel, "重新计算警告")
            End If

            ' Answering OK to the warning clears IsCalculated and marks the parent's stages for
            ' recalculation from stage 0 before the form hides.
            If iRet = MsgBoxResult.Ok Then
                'accept = False means that all the data on the screen should be rejected
                bAccept = False
                UnitConversions.IsCalculated = False
                'the next two line set the calculations to be dome
                SummaryTableBuilder.ResetCalculated(CountryLookup.DesignSections(iSelect).Stages, 0, True)

            Else

                bAccept = True
            End If
        Else
            bAccept = True
        End If

        ' The form is hidden rather than closed, so its controls remain readable by GetProjectInfo
        ' after ShowDialog returns. The constructor disposes it afterwards.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Leaves bAccept unchanged, so the constructor skips saving.
    ''' </summary>
    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Lists borings starting at entry 1, so combo index k stands for boring k+1. For example,
    ''' Count 4 adds borings 1 to 3 at indices 0 to 2, and a stored BoringIndex of 3 selects index
    ''' 2. Any exception stops filling silently and keeps the items added so far.
    ''' </summary>
    Private Sub Update_Blist()
        Dim i As Int32

        Try
            For i = 1 To CountryLookup.Project3D.Borings.Count - 1
                BoringComboBox.Items.Add(CountryLookup.Project3D.Borings(i).Name)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies one ProjectInfo2 into the controls. Checking a radio button fires its CheckedChanged
    ''' handler, which calls UpdateUnitsOnForm. The five unit text boxes are assigned after that so
    ''' the stored Finish, Coating, Material, Panel and Grade values replace those labels.
    ''' </summary>
    Private Sub SetProjectData(ByRef frm As ProjectData_DS, ByVal info As ProjectInfoHelper.ProjectInfo2, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef sectionIndex As Int32)
        ' A value outside 1 to 6 checks no button, and the radios keep their designer state.
        If info.UnitSystem = 1 Then frm.EnglishRadio.Checked = True
        If info.UnitSystem = 2 Then frm.MetricRadio.Checked = True
        If info.UnitSystem = 3 Then frm.Metric1Radio.Checked = True
        If info.UnitSystem = 4 Then frm.Metric2Radio.Checked = True
        If info.UnitSystem = 5 Then frm.Metric3Radio.Checked = True
        If info.UnitSystem = 6 Then frm.Metric4Radio.Checked = True

        frm.NameBox.Text = info.Name
        frm.FileNumberBox.Text = info.FileNumber
        frm.EngineerBox.Text = info.Engineer
        frm.DescriptionBox.Text = info.Description

        ' Numeric limits are assigned to Text through implicit conversion.
        frm.BottomLimitBox.Text = info.Bottom
        frm.TopLimitBox.Text = info.Top
        frm.LeftLimitBox.Text = info.Left
        frm.RightLimitBox.Text = info.Right

        frm.UnitLabelBox.Text = info.Finish
        frm.SecondaryNumberBox.Text = info.Coating
        frm.UnitNameBox.Text = info.Material
        frm.PrimaryNumberBox.Text = info.Panel
        frm.UnitCodeBox.Text = info.Grade

        ' The angle is read from the parent, while the name is read from sectionIndex.
        frm.AngleBox.Text = CountryLookup.DesignSections(iSelect).AngleFromY
        frm.SectionNameBox.Text = CountryLookup.DesignSections(sectionIndex).Name

        ' This is the inverse of the +1 in GetProjectInfo. A BoringIndex of 0 gives -1, which
        ' leaves no boring selected.
        BoringComboBox.SelectedIndex = CountryLookup.DesignSections(iSelect).BoringIndex - 1

        Dim iUB As Int32
        Try
            'sets the selected base cantilever if it has been set previously
            iUB = CountryLookup.DesignSections.GetUpperBound(0)
            ' Selects the stored link when it lies within the array and is not the section itself.
            ' A LinkIndex of -1 passes both tests and sets SelectedIndex to -1, so nothing is
            ' selected. Setting the index raises SelectedIndexChanged, which may show its link
            ' message while the form loads.
            If CountryLookup.DesignSections(sectionIndex).LinkIndex <= iUB And CountryLookup.DesignSections(sectionIndex).LinkIndex <> sectionIndex Then
                LinkSectionCombo.SelectedIndex = CountryLookup.DesignSections(sectionIndex).LinkIndex
            End If
        Catch e1 As Exception
            ' Any exception above falls back to selecting the parent.
            LinkSectionCombo.SelectedIndex = iSelect
        End Try

        ' With a single section, the link fields on the section are cleared here, while the form
        ' is being filled. That change stays in place even if the dialog is later cancelled.
        If iUB > 0 Then
            LinkSectionCheck.Checked = CountryLookup.DesignSections(sectionIndex).LinkToDesignSection
        Else

            CountryLookup.DesignSections(sectionIndex).LinkToDesignSection = False
            CountryLookup.DesignSections(sectionIndex).LinkIndex = -1
            LinkSectionCheck.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the controls into info and updates the parent's boring, angle, stage flags and ground
    ''' profile on every call. assignName and assignLink limit the name and link writes to the call
    ''' made for the opened section.
    ''' </summary>
    Private Sub GetProjectInfo(ByVal frm As ProjectData_DS, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef assignLink As Boolean, ByRef assignName As Boolean, ByVal sectionIndex As Int32)
        info.Name = frm.NameBox.Text
        info.FileNumber = frm.FileNumberBox.Text
        info.Engineer = frm.EngineerBox.Text
        ' Every save stamps the current date, whether or not any field changed.
        info.CalcDate = DateTime.Today
        info.Description = frm.DescriptionBox.Text
        info.Left = frm.LeftLimitBox.Text
        info.Right = frm.RightLimitBox.Text
        info.Top = frm.TopLimitBox.Text
        info.Bottom = frm.BottomLimitBox.Text

        info.Finish = frm.UnitLabelBox.Text
        info.Coating = frm.SecondaryNumberBox.Text
        info.Material = frm.UnitNameBox.Text
        info.Panel = frm.PrimaryNumberBox.Text
        info.Grade = frm.UnitCodeBox.Text

        ' Only one radio can be checked, so at most one assignment runs. If none is checked,
        ' UnitSystem stays unchanged.
        If EnglishRadio.Checked = True Then info.UnitSystem = 1
        If MetricRadio.Checked = True Then info.UnitSystem = 2
        If Metric1Radio.Checked = True Then info.UnitSystem = 3
        If Metric2Radio.Checked = True Then info.UnitSystem = 4
        If Metric3Radio.Checked = True Then info.UnitSystem = 5
        If Metric4Radio.Checked = True Then info.UnitSystem = 6

        'holds the boring point associated with this segment
        CountryLookup.DesignSections(iSelect).BoringIndex = BoringComboBox.SelectedIndex + 1

        'saves the name of the cantilever
        Try
            ' An empty name is replaced in the visible box itself, so the default text is also
            ' what the second call sees. Any exception in this block skips the remaining name and
            ' angle writes.
            If SectionNameBox.Text = "" Then SectionNameBox.Text = "密封墙 - "
            CountryLookup.DesignSections(iSelect).AngleFromY = AngleBox.Text
            If assignName = True Then
                CountryLookup.DesignSections(iSelect1).Name = SectionNameBox.Text
                CountryLookup.DesignSections(iSelect1).AngleFromY = AngleBox.Text
            End If
        Catch ex As Exception

        End Try
        Dim b1 As Boolean = CountryLookup.DesignSections(iSelect).UseRightWall


        'set the flag to recalculate the selected design section
        Try
            ' The parent is marked for recalculation on every save. Failures are ignored.
            SummaryTableBuilder.ResetCalculated(CountryLookup.DesignSections(iSelect).Stages, 0, True)
        Catch ex As Exception

        End Try

        Try
            ' The bounds are read from the parent's ProjectInfo, not from info. On the first call
            ' they therefore take the parent's previous limits. The second call, which writes the
            ' parent's ProjectInfo first, brings them in line with the form.
            CountryLookup.DesignSections(iSelect).GroundProfile.Xmax = CountryLookup.DesignSections(iSelect).ProjectInfo.Right
            CountryLookup.DesignSections(iSelect).GroundProfile.Xmin = CountryLookup.DesignSections(iSelect).ProjectInfo.Left
            CountryLookup.DesignSections(iSelect).GroundProfile.Ymax = CountryLookup.DesignSections(iSelect).ProjectInfo.Top
            CountryLookup.DesignSections(iSelect).GroundProfile.Ymin = CountryLookup.DesignSections(iSelect).ProjectInfo.Bottom

            CountryLookup.DesignSections(iSelect).Geometry = CountryLookup.DesignSections(iSelect).ProjectInfo
        Catch ex As Exception

        End Try


        'assigns the link portion of this cantilever
        If assignLink = True Then
            Try
                ' The checkbox and combo are stored as they are, and the cases below then clear
                ' the link. For example, with sections 0 to 2, opening section 2 and choosing item
                ' 2 resets it to unlinked with LinkIndex -1.
                CountryLookup.DesignSections(sectionIndex).LinkToDesignSection = LinkSectionCheck.Checked
                CountryLookup.DesignSections(sectionIndex).LinkIndex = LinkSectionCombo.SelectedIndex

                'makes sure that cantilever is not its own parent
                If LinkSectionCombo.SelectedIndex = sectionIndex Then
                    CountryLookup.DesignSections(sectionIndex).LinkToDesignSection = False
                    CountryLookup.DesignSections(sectionIndex).LinkIndex = -1
                ElseIf CountryLookup.DesignSections.GetUpperBound(0) = 0 Then
                    'handles the case where only one design section has been defined
                    CountryLookup.DesignSections(sectionIndex).LinkToDesignSection = False
                    CountryLookup.DesignSections(sectionIndex).LinkIndex = -1
                ElseIf LinkSectionCombo.SelectedIndex >= 0 Then

                    ' A section may not point to a target that is itself a link, so chains of
                    ' links are never saved.
                    If CountryLookup.DesignSections(LinkSectionCombo.SelectedIndex).LinkToDesignSection = True Then
                        CountryLookup.DesignSections(sectionIndex).LinkToDesignSection = False
                        CountryLookup.DesignSections(sectionIndex).LinkIndex = -1
                    End If
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reports problems by throwing, so a Validating handler's catch can turn the message into
    ''' error text. It rejects empty text, non-numeric text, and values that CLng rounds below zero;
    ''' for example, -0.4 rounds to 0 and passes.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal ctl As Object)

        If ctl.Text.Length = 0 Then Throw New Exception("负值不允许.")
        Dim bNumeric As Boolean = IsNumeric(ctl.Text)
        If bNumeric = False Then Throw New Exception("数据方式")
        If bNumeric = True AndAlso CLng(ctl.Text) < 0 Then Throw New Exception("数值小于0")

    End Sub

    ''' <summary>
    ''' Empty text is rewritten to "0" and accepted, so a cleared box is then range-checked as zero.
    ''' Otherwise only IsNumeric is checked, and a failure throws for the caller to catch.
    ''' </summary>
    Private Sub ValidateNumber(ByVal ctl As Object)

        If ctl.Text.Length = 0 Then
            ctl.Text = "0"
            Return
        End If

        Dim bNumeric As Boolean = IsNumeric(ctl.Text)
        If bNumeric = False Then Throw New Exception("必须输入数值格式.")

    End Sub

    ''' <summary>
    ''' Validated runs only after Validating was not cancelled, so the error shown for the box is
    ''' cleared here.
    ''' </summary>
    Private Sub TXT_Xleft_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftLimitBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim xx As String = sender.Text
    End Sub

    ''' <summary>
    ''' Sets an upper bound equal to the first anchor's X plus an offset from NumericConstants. The
    ''' key used depends on the global unit system and is overridden when MetricRadio, and no other
    ''' metric button, is checked. A value equal to the bound passes; for example, with anchor X 10
    ''' and offset d, 10+d is accepted and anything above it is rejected.
    ''' </summary>
    Private Sub TXT_Xleft_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LeftLimitBox.Validating

        Dim Xn As Double = NumericConstants.GetDouble(1653) + CountryLookup.DesignSections(iSelect).Anchors3(0).X

        Try
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                Xn = NumericConstants.GetDouble(453) + CountryLookup.DesignSections(iSelect).Anchors3(0).X
            End If

            ValidateNumber(sender)
            Dim val As Double = sender.Text

            If MetricRadio.Checked Then Xn = NumericConstants.GetDouble(453) + CountryLookup.DesignSections(iSelect).Anchors3(0).X

            If val > Xn Then
                Beep()
                Throw New Exception("必须严格小于当前值:" & CStr(Xn))
            End If

        Catch eee As Exception
            ' Cancelling keeps focus in the box, and the message is shown beside it.
            e.Cancel = True
            ValidationErrors.SetError(sender, eee.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same clearing as the other Validated handlers.
    ''' </summary>
    Private Sub TXT_Right_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightLimitBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim xx As String = sender.Text
    End Sub

    ''' <summary>
    ''' Sets a lower bound equal to the first anchor's X plus an offset whose key changes only when
    ''' MetricRadio is checked. A value equal to the bound passes.
    ''' </summary>
    Private Sub TXT_Right_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RightLimitBox.Validating
        Dim Xn As Double = NumericConstants.GetDouble(92) + CountryLookup.DesignSections(iSelect).Anchors3(0).X

        Try

            ValidateNumber(sender)
            Dim val As Double = sender.Text

            If MetricRadio.Checked = True Then Xn = NumericConstants.GetDouble(60) + CountryLookup.DesignSections(iSelect).Anchors3(0).X

            If val < Xn Then
                Beep()
                Throw New Exception("必须大于当前值:" & CType(Xn, String))
            End If

        Catch eee As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, eee.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same clearing as the other Validated handlers.
    ''' </summary>
    Private Sub TXT_TOP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLimitBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim xx As String = sender.Text
    End Sub

    ''' <summary>
    ''' The top limit must be at least the first anchor's Z plus a margin. The English radio selects
    ''' one NumericConstants key, and every other unit selects another.
    ''' </summary>
    Private Sub TXT_TOP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TopLimitBox.Validating
        Dim Yn As Double = CountryLookup.DesignSections(iSelect).Anchors3(0).Z + NumericConstants.GetDouble(60)
        Try
            ValidateNumber(sender)
            Dim val As Double = sender.Text
            If EnglishRadio.Checked = True Then
                Yn = CountryLookup.DesignSections(iSelect).Anchors3(0).Z + NumericConstants.GetDouble(85)
                If val < Yn Then
                    Beep()
                    Throw New Exception("必须大于以前的值" & CType(Yn, String) & "(请留出空间放置冠梁(" & CType(Yn, String) & ")).")
                End If
            Else
                Yn = CountryLookup.DesignSections(iSelect).Anchors3(0).Z + NumericConstants.GetDouble(60)
                If val < Yn Then
                    Beep()
                    Throw New Exception("必须大于以前的值" & CType(Yn, String) & "(请留出空间放置冠梁(" & CType(Yn, String) & ")).")
                End If
            End If

        Catch eee As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, eee.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same clearing as the other Validated handlers.
    ''' </summary>
    Private Sub TXT_BOT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomLimitBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim xx As String = sender.Text
    End Sub

    ''' <summary>
    ''' The bottom limit must not exceed an upper bound taken below the first anchor's Z. For
    ''' example, with Z 0, Lfix 8 and Lfree 3, the English branch gives -5 minus its margin, and the
    ''' other branch gives -11 minus its margin.
    ''' </summary>
    Private Sub TXT_BOT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BottomLimitBox.Validating
        Dim Yn As Double = CountryLookup.DesignSections(iSelect).Anchors3(0).Z - (CountryLookup.DesignSections(iSelect).Anchors3(0).Lfix - CountryLookup.DesignSections(iSelect).Anchors3(0).Lfree) - NumericConstants.GetDouble(60)
        Try
            ValidateNumber(sender)
            Dim val As Double = sender.Text

            If EnglishRadio.Checked = True Then
                Yn = CountryLookup.DesignSections(iSelect).Anchors3(0).Z - _
                     (CountryLookup.DesignSections(iSelect).Anchors3(0).Lfix - _
                      CountryLookup.DesignSections(iSelect).Anchors3(0).Lfree) - _
                     NumericConstants.GetDouble(60)
                If val > Yn Then
                    Beep()
                    Throw New Exception("必须小于以前  : " & CType(Yn, String) & "(请留出空间离开基槽底(" & CType(Yn, String) & "))")
                End If
            Else
                Yn = CountryLookup.DesignSections(iSelect).Anchors3(0).Z - _
                (CountryLookup.DesignSections(iSelect).Anchors3(0).Lfix + _
                     CountryLookup.DesignSections(iSelect).Anchors3(0).Lfree) - _
                NumericConstants.GetDouble(11)

                If val > Yn Then
                    Beep()
                    Throw New Exception("必须小于以前  : " & CType(Yn, String) & "(请留出空间离开基槽底(" & CType(Yn, String) & "))")
                End If
            End If


        Catch eee As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, eee.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same clearing as the other Validated handlers.
    ''' </summary>
    Private Sub TXT_Yangle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AngleBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim xx As String = sender.Text
    End Sub

    ''' <summary>
    ''' The angle must lie within a range read from NumericConstants, and both ends are accepted. An
    ''' empty box becomes 0 and is then checked against the range.
    ''' </summary>
    Private Sub TXT_Yangle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AngleBox.Validating
        Dim max As Double = NumericConstants.GetDouble(4321)
        Dim min As Double = NumericConstants.GetDouble(4322)

        Try
            ValidateNumber(sender)
            Dim val As Double = sender.Text

            If val < min Then
                Beep()
                Throw New Exception("数据需要大于:" & CType(min, String))
            End If

            If val > max Then
                Beep()
                Throw New Exception("数据需要小于  : " & CType(max, String))
            End If


        Catch eee As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, eee.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converting from any other system to system 1 divides the four limits by the NumericConstants
    ''' factor and rounds them to whole numbers. For example, 10 converted to metric becomes 10·k
    ''' rounded to one decimal, and converting back rounds to an integer, so a round trip can drop
    ''' fractions.
    ''' </summary>
    Private Sub RB_English_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnglishRadio.CheckedChanged
        If EnglishRadio.Checked = True Then
            If iUnitSystem > 1 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text / NumericConstants.GetDouble(448), 0)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text / NumericConstants.GetDouble(448), 0)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text / NumericConstants.GetDouble(448), 0)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text / NumericConstants.GetDouble(448), 0)
            End If
            iUnitSystem = 1
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub

    ''' <summary>
    ''' Rescales only when leaving system 1. Moving between systems 2 and 6 leaves the numbers alone
    ''' because all of them take the metric path.
    ''' </summary>
    Private Sub RB_Metric_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetricRadio.CheckedChanged
        If MetricRadio.Checked = True Then
            If iUnitSystem < 2 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text * NumericConstants.GetDouble(448), 1)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text * NumericConstants.GetDouble(448), 1)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text * NumericConstants.GetDouble(448), 1)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text * NumericConstants.GetDouble(448), 1)
            End If
            iUnitSystem = 2
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub
    ''' <summary>
    ''' Same rescaling as MetricRadio; only the stored system number differs.
    ''' </summary>
    Private Sub RB_Metric1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metric1Radio.CheckedChanged
        If Metric1Radio.Checked = True Then
            If iUnitSystem < 2 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text * NumericConstants.GetDouble(448), 1)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text * NumericConstants.GetDouble(448), 1)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text * NumericConstants.GetDouble(448), 1)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text * NumericConstants.GetDouble(448), 1)
            End If
            iUnitSystem = 3
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub

    ''' <summary>
    ''' Same rescaling as MetricRadio; only the stored system number differs.
    ''' </summary>
    Private Sub RB_Metric2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metric2Radio.CheckedChanged
        If Metric2Radio.Checked = True Then
            If iUnitSystem < 2 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text * NumericConstants.GetDouble(448), 1)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text * NumericConstants.GetDouble(448), 1)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text * NumericConstants.GetDouble(448), 1)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text * NumericConstants.GetDouble(448), 1)
            End If
            iUnitSystem = 4
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub
    ''' <summary>
    ''' Same rescaling as MetricRadio; only the stored system number differs.
    ''' </summary>
    Private Sub RB_Metric3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metric3Radio.CheckedChanged
        If Metric3Radio.Checked = True Then
            If iUnitSystem < 2 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text * NumericConstants.GetDouble(448), 1)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text * NumericConstants.GetDouble(448), 1)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text * NumericConstants.GetDouble(448), 1)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text * NumericConstants.GetDouble(448), 1)
            End If
            iUnitSystem = 5
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub
    ''' <summary>
    ''' Same rescaling as MetricRadio; only the stored system number differs.
    ''' </summary>
    Private Sub RB_Metric4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Metric4Radio.CheckedChanged
        If Metric4Radio.Checked = True Then
            If iUnitSystem < 2 Then
                BottomLimitBox.Text = Math.Round(BottomLimitBox.Text * NumericConstants.GetDouble(448), 1)
                TopLimitBox.Text = Math.Round(TopLimitBox.Text * NumericConstants.GetDouble(448), 1)
                LeftLimitBox.Text = Math.Round(LeftLimitBox.Text * NumericConstants.GetDouble(448), 1)
                RightLimitBox.Text = Math.Round(RightLimitBox.Text * NumericConstants.GetDouble(448), 1)
            End If
            iUnitSystem = 6
            UpdateUnitsOnForm(iUnitSystem)
        End If
    End Sub

    ''' <summary>
    ''' Writes unit labels into the five boxes that GetProjectInfo saves as Finish, Coating,
    ''' Material, Panel and Grade. A unit change therefore also changes the saved Panel, which is
    ''' the text the constructors put in the headings. Values outside 1 to 6 leave the boxes
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateUnitsOnForm(ByVal iU As Integer)
        Select Case iU
            Case 1
                UnitLabelBox.Text = "英寸"
                SecondaryNumberBox.Text = "英寸"
                UnitNameBox.Text = "英尺"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "磅"
            Case 2
                UnitLabelBox.Text = "毫米"
                SecondaryNumberBox.Text = "厘米"
                UnitNameBox.Text = "米"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "千牛"
            Case 3
                UnitLabelBox.Text = "毫米"
                SecondaryNumberBox.Text = "厘米"
                UnitNameBox.Text = "米"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "千牛"
            Case 4
                UnitLabelBox.Text = "毫米"
                SecondaryNumberBox.Text = "厘米"
                UnitNameBox.Text = "米"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "千牛"
            Case 5
                UnitLabelBox.Text = "毫米"
                SecondaryNumberBox.Text = "厘米"
                UnitNameBox.Text = "米"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "千牛"
            Case 6
                UnitLabelBox.Text = "英尺"
                SecondaryNumberBox.Text = "厘米"
                UnitNameBox.Text = "米"
                PrimaryNumberBox.Text = "英尺"
                UnitCodeBox.Text = "磅"
        End Select


    End Sub

    ''' <summary>
    ''' The checkbox shows, hides and enables the combo and its label together.
    ''' </summary>
    Private Sub CHK_LinkDesignSection_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkSectionCheck.CheckedChanged
        Try
            Dim bVal As Boolean = LinkSectionCheck.Checked

            LinkSectionLabel.Visible = bVal
            LinkSectionCombo.Visible = bVal
            LinkSectionCombo.Enabled = bVal
        Catch eee As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops focus from leaving the combo when the chosen section is itself a link or is the
    ''' section being edited. With no selection, cur is -1 and the array access throws; that is
    ''' caught here too, so focus stays until a section is chosen.
    ''' </summary>
    Private Sub CBX_BaseDS_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LinkSectionCombo.Validating

        Try
            'ensure that a combo box cannot have other sections as links if the
            'base design section itself is a linked section not a parent
            'array design sectionsfied to the combobox cannot link to a design sections
            'that is itself a link, or the base design section since the base design section
            'is automatically linked
            Dim str As String
            Dim ub As Int32 = CountryLookup.DesignSections.GetUpperBound(0)

            Dim cur As Int32 = LinkSectionCombo.SelectedIndex 'array design sections index in combobox

            'array design sections cannot link to a link
            If CountryLookup.DesignSections(cur).LinkToDesignSection = True Then
                str = "密封墙" & cur & " - " & CountryLookup.DesignSections(cur).Name & _
                        " 是一个链接 密封墙" & CountryLookup.DesignSections(cur).LinkIndex _
                        & " - " & CountryLookup.DesignSections(CountryLookup.DesignSections(cur).LinkIndex).Name & _
                        ". 请重新选择合适的基础密封墙."
                MsgBox(str, MsgBoxStyle.OkOnly, "设计段重新分配")
                Throw New Exception(str)
            ElseIf cur = iSelect1 Then
                'array design sections cannot link to itself
                str = "不能链接到桩自身.请重新选择基础密封墙"
                MsgBox(str, MsgBoxStyle.OkOnly, "设计段重新分配")
                Throw New Exception(str)
            End If

        Catch eee As Exception
            ' Cancel only blocks the focus change. The rejected index stays selected.
            e.Cancel = True
        End Try


    End Sub

    ''' <summary>
    ''' Runs the same checks whenever the selection changes, including when SetProjectData sets it.
    ''' On rejection, it restores the parent's stored LinkIndex. For example, a stored value of 1
    ''' with item 3 being a link shows the message and reselects 1.
    ''' </summary>
    Private Sub CBX_BaseDS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkSectionCombo.SelectedIndexChanged
        Dim iLast As Int32

        Try
            'ensure that a combo box cannot have other sections as links if the
            'base design section itself is a linked section not a parent
            'array design sectionsfied to the combobox cannot link to a design sections
            'that is itself a link, or the base design section since the base design section
            'is automatically linked
            Dim str As String
            ' Read before the checks so that the catch below can fall back to it.
            iLast = CountryLookup.DesignSections(iSelect).LinkIndex

            Dim ub As Int32 = CountryLookup.DesignSections.GetUpperBound(0)
            Dim cur As Int32 = LinkSectionCombo.SelectedIndex       'array design sections index in combobox

            'array design sections cannot link to a link
            If CountryLookup.DesignSections(cur).LinkToDesignSection = True Then
                str = "密封墙" & cur & " - " & CountryLookup.DesignSections(cur).Name & _
                        " 是一个链接 密封墙" & CountryLookup.DesignSections(cur).LinkIndex _
                        & " - " & CountryLookup.DesignSections(CountryLookup.DesignSections(cur).LinkIndex).Name & _
                        ". 请重新选择合适的基础密封墙."
                MsgBox(str, MsgBoxStyle.OkOnly, "设计段重新分配")
                Throw New Exception(str)
            ElseIf cur = iSelect1 Then
                'array design sections cannot link to itself
                str = "不能链接到桩自身.请重新选择基础密封墙"
                MsgBox(str, MsgBoxStyle.OkOnly, "设计段重新分配")
                Throw New Exception(str)
            End If

        Catch eee As Exception
            ' Setting SelectedIndex here raises this handler again, which re-checks the restored
            ' index. When iLast is -1 or the opened section itself, the rejected choice stays
            ' selected for Validating to catch.
            If iLast >= 0 And iLast <> iSelect1 Then
                LinkSectionCombo.SelectedIndex = iLast
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Called by every constructor right after InitializeComponent, once the controls exist.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
