''' <summary>
''' Shows a modal form for editing a project's shared details and the current design section's name
''' and angle. The second constructor runs the whole exchange: SetProjectData fills the controls
''' from the passed object, ShowDialog blocks until OK or Cancel hides the form, and only when
''' DataAccepted is set does GetProjectInfo copy the controls back and push name, file number and
''' engineer into the CountryLookup.DesignSections records. The OK handler decides DataAccepted and
''' may reset the current section's calculated stage results through UnitConversions and
''' SummaryTableBuilder. The Validating handlers bound each coordinate box against its partner box,
''' and the unit radio buttons keep nUnitsSystem in step while UpdateUnitsOnForm refills five text
''' boxes.
''' </summary>
Public Class ProjectData
    ''' <summary>
    ''' Read by the second constructor after ShowDialog returns; the OK handler writes it, while
    ''' Cancel leaves it at this initial value.
    ''' </summary>
    Private DataAccepted As Boolean = NumericConstants.GetInt(1) <> 0
    ''' <summary>
    ''' Loaded from the passed object at construction and replaced by each unit radio Click handler;
    ''' GetProjectInfo derives UnitSystem from the radio buttons rather than from this field.
    ''' </summary>
    Private nUnitsSystem As Integer
    ''' <summary>
    ''' Index into CountryLookup.DesignSections used for the section name, angle, UseRightWall test
    ''' and the stage reset in the OK handler.
    ''' </summary>
    Private nSectionCur As Integer

    ''' <summary>
    ''' Builds the form only to register its controls into the given XML node for localization; it
    ''' neither shows the form nor touches project data.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        ' InitializeComponent and InitFormLocale must run first so the controls exist when they
        ' are written into the XML.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Runs the whole dialog inside New, so when construction returns the edits are already in MyI
    ''' and in the global section records, and the form is disposed.
    ''' </summary>
    Public Sub New(ByRef MyI As Object, ByRef nSectionCur1 As Object)

        InitializeComponent()
        InitFormLocale()

        ' Must be set before SetProjectData, which reads the section name and angle through this
        ' index.
        nSectionCur = CInt(nSectionCur1)    'index of the design section

        ' Late-bound read through CallByName; it throws at run time if MyI has no such property.
        nUnitsSystem = CInt(CallByName(MyI, StringResources.Decode("", 62809), CallType.Get))
        ' MyI is converted to ProjectInfo2 for the ByVal parameter, and the controls are filled
        ' before the form becomes visible.
        Me.SetProjectData(Me, MyI)
        ' ShowDialog blocks until one of the buttons calls Hide, which ends the modal loop and
        ' resumes this constructor.
        Me.ShowDialog()

        If DataAccepted Then
            ' Passed ByRef, so what GetProjectInfo assigns to info is copied back into the
            ' caller's MyI variable.
            Me.GetProjectInfo(Me, MyI)
        End If
        ' Disposal comes last because GetProjectInfo still reads the controls' Text values.
        MyBase.Dispose()
    End Sub

#Region " Project Data Form Methods "

    ''' <summary>
    ''' When results are marked calculated, the user is asked to confirm first, with wording that
    ''' depends on whether StageCount matches the constant. A matching answer sets DataAccepted and
    ''' IsCalculated from constants and resets the current section's stage results; any other answer
    ''' sets DataAccepted from a different constant. When nothing is calculated, DataAccepted is set
    ''' with no prompt.
    ''' </summary>
    Private Sub BTNok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If UnitConversions.IsCalculated Then
            If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                ' Button set and icon are constants cast to the MessageBox enums, and the returned
                ' DialogResult is compared with another constant to pick the branch.
                If MessageBox.Show(StringResources.Decode("", 63557) + StringResources.Decode("", 61721), UnitConversions.AppTitle + StringResources.Decode("", 60318), CType(NumericConstants.GetInt(0), MessageBoxButtons), CType(NumericConstants.GetInt(77), MessageBoxIcon)) = NumericConstants.GetInt(0) Then
                    DataAccepted = NumericConstants.GetInt(0) <> 0
                    UnitConversions.IsCalculated = NumericConstants.GetInt(1) <> 0
                    ' Only the stages of the section at nSectionCur are passed, so stage results
                    ' of other sections are not touched here.
                    SummaryTableBuilder.ResetCalculated(CountryLookup.DesignSections(nSectionCur).Stages(), NumericConstants.GetInt(1), NumericConstants.GetInt(0) <> 0)
                Else
                    DataAccepted = NumericConstants.GetInt(1) <> 0
                End If
            Else
                ' Same decision as the branch above; only the message text differs, and the
                ' caption here is not prefixed with AppTitle.
                If MessageBox.Show(StringResources.Decode("", 63320) + StringResources.Decode("", 57907), StringResources.Decode("", 63128), CType(NumericConstants.GetInt(0), MessageBoxButtons), CType(NumericConstants.GetInt(77), MessageBoxIcon)) = NumericConstants.GetInt(0) Then
                    DataAccepted = NumericConstants.GetInt(0) <> 0
                    UnitConversions.IsCalculated = NumericConstants.GetInt(1) <> 0
                    SummaryTableBuilder.ResetCalculated(CountryLookup.DesignSections(nSectionCur).Stages(), NumericConstants.GetInt(1), NumericConstants.GetInt(0) <> 0)
                Else
                    DataAccepted = NumericConstants.GetInt(1) <> 0
                End If
            End If
        Else
            DataAccepted = NumericConstants.GetInt(0) <> 0
        End If
        ' Every path ends here, handing control back to the constructor that called ShowDialog.
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' UnitSystem is matched against the same six constants that GetProjectInfo and the radio Click
    ''' handlers write, so all three places must change together.
    ''' </summary>
    Private Sub SetProjectData(ByRef dataForm As ProjectData, ByVal info As ProjectInfoHelper.ProjectInfo2)
        If info.UnitSystem = NumericConstants.GetInt(0) Then
            dataForm.EnglishRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If
        If info.UnitSystem = NumericConstants.GetInt(3) Then
            dataForm.MetricRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If
        If info.UnitSystem = NumericConstants.GetInt(2) Then
            dataForm.MetricOneRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If
        If info.UnitSystem = NumericConstants.GetInt(15) Then
            dataForm.MetricTwoRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If
        If info.UnitSystem = NumericConstants.GetInt(16) Then
            dataForm.MetricThreeRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If
        If info.UnitSystem = NumericConstants.GetInt(17) Then
            dataForm.MetricFourRadio.Checked = NumericConstants.GetInt(0) <> 0
        End If

        dataForm.ProjectNameBox.Text = info.Name
        dataForm.FileNumberBox.Text = info.FileNumber
        dataForm.EngineerBox.Text = info.Engineer

        dataForm.DescriptionBox.Text = info.Description

        ' Numbers are turned into text with CStr and read back with CDbl in GetProjectInfo; both
        ' follow the current culture, so the round trip stays consistent.
        dataForm.BottomBox.Text = CStr(info.Bottom)
        dataForm.TopBox.Text = CStr(info.Top)
        dataForm.LeftBox.Text = CStr(info.Left)
        dataForm.RightBox.Text = CStr(info.Right)

        ' These five boxes are also overwritten by UpdateUnitsOnForm when a unit radio is clicked;
        ' the field each box maps to here is the same one GetProjectInfo reads it back into.
        dataForm.LatitudeBox.Text = info.Finish
        dataForm.LongitudeBox.Text = info.Coating
        dataForm.CoordinateBox.Text = info.Material
        dataForm.PanBox.Text = info.Panel
        dataForm.CodeBox.Text = info.Grade

        ' Section name and angle come from the global section record, not from info, and
        ' GetProjectInfo writes them back there.
        dataForm.SectionNameBox.Text = CountryLookup.DesignSections(nSectionCur).Name
        dataForm.AngleBox.Text = CStr(CountryLookup.DesignSections(nSectionCur).AngleFromY)

        ' Guards the Keywords.ToString call below, which would throw NullReferenceException on
        ' Nothing.
        If info.Keywords Is Nothing Then
            info.Keywords = ""
        End If

        dataForm.NoteBoxOne.Text = info.Author.ToString
        dataForm.NoteBoxTwo.Text = info.Comments
        dataForm.NoteBoxFour.Text = info.Remarks.ToString
        dataForm.NoteBoxFive.Text = info.Keywords.ToString
        dataForm.NoteBoxThree.Text = info.Reference.ToString

    End Sub

    ''' <summary>
    ''' Copies every control back into info and stamps CalcDate with today's date in the current
    ''' culture's short text form.
    ''' </summary>
    Private Sub GetProjectInfo(ByVal dataForm As ProjectData, ByRef info As ProjectInfoHelper.ProjectInfo2)

        info.Name = dataForm.ProjectNameBox.Text
        info.FileNumber = dataForm.FileNumberBox.Text
        info.Engineer = dataForm.EngineerBox.Text
        info.CalcDate = CStr(Date.Today)
        info.Description = dataForm.DescriptionBox.Text
        ' CDbl throws on text it cannot convert; these four lines are outside any Try, so such an
        ' error leaves the constructor before the section records are updated.
        info.Left = CDbl(dataForm.LeftBox.Text)
        info.Right = CDbl(dataForm.RightBox.Text)
        info.Top = CDbl(dataForm.TopBox.Text)
        info.Bottom = CDbl(dataForm.BottomBox.Text)
        info.Finish = dataForm.LatitudeBox.Text
        info.Coating = dataForm.LongitudeBox.Text
        info.Material = dataForm.CoordinateBox.Text
        info.Panel = dataForm.PanBox.Text
        info.Grade = dataForm.CodeBox.Text

        ' These checks read the form's own radio buttons instead of dataForm's; they are the same
        ' objects because the constructor passes Me.
        If EnglishRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(0)
        End If
        If MetricRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(3)
        End If
        If MetricOneRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(2)
        End If
        If MetricTwoRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(15)
        End If
        If MetricThreeRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(16)
        End If
        If MetricFourRadio.Checked = True Then
            info.UnitSystem = NumericConstants.GetInt(17)
        End If

        info.Author = dataForm.NoteBoxOne.Text
        info.Comments = dataForm.NoteBoxTwo.Text
        info.Remarks = dataForm.NoteBoxFour.Text
        info.Keywords = dataForm.NoteBoxFive.Text
        info.Reference = dataForm.NoteBoxThree.Text

        ' Copies name, file number and engineer into the design section records so they share the
        ' project identity just entered; the loop bounds and step all come from NumericConstants.
        For i As Integer = NumericConstants.GetInt(1) To CountryLookup.DesignSections().GetUpperBound(NumericConstants.GetInt(1)) Step NumericConstants.GetInt(0)
            CountryLookup.DesignSections(i).ProjectInfo.Name = info.Name
            CountryLookup.DesignSections(i).Geometry.Name = info.Name
            CountryLookup.DesignSections(i).ProjectInfo.FileNumber = info.FileNumber
            CountryLookup.DesignSections(i).Geometry.Name = info.FileNumber
            CountryLookup.DesignSections(i).ProjectInfo.Engineer = info.Engineer
            CountryLookup.DesignSections(i).Geometry.Name = info.Engineer
        Next

        Try
            ' An empty section name is replaced with a resource default before saving, so the
            ' section is not stored without a name.
            If SectionNameBox.Text = "" Then SectionNameBox.Text = StringResources.Decode("", 57854)
            CountryLookup.DesignSections(nSectionCur).Name = SectionNameBox.Text
            ' If AngleBox cannot be converted, the catch below swallows the error after the name
            ' has already been stored, so the section keeps its new name and its old angle.
            CountryLookup.DesignSections(nSectionCur).AngleFromY = CDbl(AngleBox.Text)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order: the nested late-bound property against a constant, then IsNumeric, then
    ''' a CLng lower bound, each failing with its own resource message. CLng rounds half to even, so
    ''' fractional text is rounded before that comparison.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal box As Object)
        If CallByName(CallByName(box, StringResources.Decode("", 60079), CallType.Get), StringResources.Decode("", 57473), CallType.Get) = NumericConstants.GetInt(1) Then
            Throw New Exception(StringResources.Decode("", 60362))
        Else
            Dim NumberTest As Boolean = IsNumeric(CStr(CallByName(box, StringResources.Decode("", 60079), CallType.Get)))
            If NumberTest = False Then
                Throw New Exception(StringResources.Decode("", 62477))
            ElseIf (NumberTest = True) AndAlso (CLng(CallByName(box, StringResources.Decode("", 60079), CallType.Get)) < NumericConstants.GetInt(1)) Then
                Throw New Exception(StringResources.Decode("", 62835))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, the first case writes a resource default into the box through
    ''' CallType.Let instead of throwing, so the caller's later CDbl reads that default; otherwise
    ''' non-numeric text throws.
    ''' </summary>
    Private Sub ValidateNumber(ByVal box As Object)
        If CallByName(CallByName(box, StringResources.Decode("", 57563), CallType.Get), StringResources.Decode("", 61338), CallType.Get) = NumericConstants.GetInt(1) Then
            CallByName(box, StringResources.Decode("", 57563), CallType.Let, StringResources.Decode("", 59427))
        Else
            If IsNumeric(CStr(CallByName(box, StringResources.Decode("", 57563), CallType.Get))) = False Then
                Throw New Exception(StringResources.Decode("", 58940))
            End If

        End If
    End Sub

#End Region

#Region " Validations "

    ''' <summary>
    ''' Validated fires only when Validating was not cancelled, so this clears any message left by
    ''' an earlier failed attempt.
    ''' </summary>
    Private Sub TXT_Xleft_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftBox.Validated
        ErrorProvider.SetError(CType(sender, Control), "")
        Dim enteredText As String = CStr(CallByName(sender, StringResources.Decode("", 61228), CallType.Get))
    End Sub

    Private Sub TXT_Xleft_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LeftBox.Validating

        ' Computed before the Try, so a failure converting RightBox.Text is not handled by the
        ' catch below.
        Dim CheckVal As Double = NumericConstants.GetDouble(1687) + CDbl(RightBox.Text)

        Try
            ValidateNumber(sender)
            Dim testVal As Double = CDbl(CallByName(sender, StringResources.Decode("", 58916), CallType.Get))
            ' The metric radio swaps in a different offset; with RightBox at 10 and offset c, the
            ' upper limit is c + 10.
            If MetricRadio.Checked = True Then
                CheckVal = NumericConstants.GetDouble(453) + CDbl(RightBox.Text)
            End If
            If testVal > CheckVal Then
                Throw New Exception(StringResources.Decode("", 61397) + CStr(CheckVal))
            End If
        Catch ex As Exception
            ' Reached for any failure, whether from ValidateNumber, the conversion or the bound;
            ' e.Cancel is set from the constant and the message appears beside the box.
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorProvider.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_Right_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightBox.Validated
        ErrorProvider.SetError(CType(sender, Control), "")
        Dim enteredText As String = CStr(CallByName(sender, StringResources.Decode("", 59684), CallType.Get))
    End Sub

    ''' <summary>
    ''' Mirror of the LeftBox check, a lower bound formed as an offset plus LeftBox; the metric
    ''' radio overrides the offset chosen by the UseRightWall test because it is applied later.
    ''' </summary>
    Private Sub TXT_Right_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RightBox.Validating

        Dim CheckVal As Double = NumericConstants.GetDouble(92) + CDbl(LeftBox.Text)
        Try
            ValidateNumber(sender)
            Dim testVal As Double = CDbl(CallByName(sender, StringResources.Decode("", 63599), CallType.Get))
            If CountryLookup.DesignSections(nSectionCur).UseRightWall Then
                CheckVal = NumericConstants.GetDouble(92) + CDbl(LeftBox.Text)
            End If
            If MetricRadio.Checked = True Then
                CheckVal = NumericConstants.GetDouble(83) + CDbl(LeftBox.Text)
            End If
            ' With LeftBox at 5 and offset c, any right value below c + 5 fails and the message
            ' quotes that limit.
            If testVal < CheckVal Then
                Throw New Exception(StringResources.Decode("", 63069) + CStr(CheckVal))
            End If
        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorProvider.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_TOP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopBox.Validated
        ErrorProvider.SetError(CType(sender, Control), "")
        Dim enteredText As String = CStr(CallByName(sender, StringResources.Decode("", 61716), CallType.Get))
    End Sub

    ''' <summary>
    ''' Top must be at least BottomBox plus an offset whose constant depends on the English radio;
    ''' both branches build the message around the same limit, which appears twice.
    ''' </summary>
    Private Sub TXT_TOP_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TopBox.Validating

        Dim CheckVal As Double = CDbl(BottomBox.Text) + NumericConstants.GetDouble(85)

        Try
            ValidateNumber(sender)
            Dim testVal As Double = CDbl(CallByName(sender, StringResources.Decode("", 63465), CallType.Get))
            If EnglishRadio.Checked = True Then
                CheckVal = CDbl(BottomBox.Text) + NumericConstants.GetDouble(85)
                If testVal < CheckVal Then
                    Throw New Exception(StringResources.Decode("", 59035) + CStr(CheckVal) + StringResources.Decode("", 58186) + StringResources.Decode("", 59693) + CStr(CheckVal) + StringResources.Decode("", 57746))
                End If
            Else

                ' Every non-English radio shares this single offset; no metric variant has its
                ' own.
                CheckVal = CDbl(BottomBox.Text) + NumericConstants.GetDouble(11)
                If testVal < CheckVal Then
                    Throw New Exception(StringResources.Decode("", 59035) + CStr(CheckVal) + StringResources.Decode("", 58186) + StringResources.Decode("", 60672) + CStr(CheckVal) + StringResources.Decode("", 57746))
                End If
            End If

        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorProvider.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_BOT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomBox.Validated
        ErrorProvider.SetError(CType(sender, Control), "")
        Dim enteredText As String = CStr(CallByName(sender, StringResources.Decode("", 59160), CallType.Get))
    End Sub

    ''' <summary>
    ''' Bottom must not exceed TopBox minus an offset; the English offset uses a different constant
    ''' from the one TXT_TOP adds, so the two checks need not give the same gap.
    ''' </summary>
    Private Sub TXT_BOT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BottomBox.Validating

        Dim CheckVal As Double = CDbl(TopBox.Text) - NumericConstants.GetDouble(60)
        Try
            ValidateNumber(sender)
            Dim testVal As Double = CDbl(CallByName(sender, StringResources.Decode("", 58398), CallType.Get))
            If EnglishRadio.Checked = True Then
                CheckVal = CDbl(TopBox.Text) - NumericConstants.GetDouble(60)
                If testVal > CheckVal Then
                    Throw New Exception(StringResources.Decode("", 58767) + CStr(CheckVal) + StringResources.Decode("", 61694) + StringResources.Decode("", 57385) + CStr(CheckVal) + StringResources.Decode("", 58466))
                End If
            Else
                ' Non-English systems share the same constant that the Top check uses for them.
                CheckVal = CDbl(TopBox.Text) - NumericConstants.GetDouble(11)
                If testVal > CheckVal Then
                    Throw New Exception(StringResources.Decode("", 58767) + CStr(CheckVal) + StringResources.Decode("", 61694) + StringResources.Decode("", 63189) + CStr(CheckVal) + StringResources.Decode("", 58466))
                End If

            End If
        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorProvider.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Attached to RightBox.Validated, the same event as TXT_Right_Validated, so both clear the
    ''' error on that box.
    ''' </summary>
    Private Sub TXT_Yangle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightBox.Validated
        ErrorProvider.SetError(CType(sender, Control), "")
        Dim enteredText As String = CStr(CallByName(sender, StringResources.Decode("", 58040), CallType.Get))
    End Sub

    ''' <summary>
    ''' Attached to RightBox.Validating alongside TXT_Right_Validating, so both run on the same box
    ''' and either can set e.Cancel and the error text. The limits here are fixed constants and do
    ''' not depend on other boxes.
    ''' </summary>
    Private Sub TXT_Yangle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RightBox.Validating

        Dim upperLimit As Double = NumericConstants.GetDouble(4321)
        Dim lowerLimit As Double = NumericConstants.GetDouble(4322)
        Try
            ValidateNumber(sender)
            Dim testVal As Double = CDbl(CallByName(sender, StringResources.Decode("", 60227), CallType.Get))

            ' The lower limit is tested first, so a value outside both limits reports only the
            ' lower one.
            If testVal < lowerLimit Then
                Throw New Exception(StringResources.Decode("", 59951) + CStr(lowerLimit))
            ElseIf testVal > upperLimit Then
                Throw New Exception(StringResources.Decode("", 58020) + CStr(upperLimit))
            End If
        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorProvider.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub

#End Region

#Region " Units "

    ''' <summary>
    ''' The value minus a constant picks one of six fixed sets of text for the five boxes; any other
    ''' result leaves them unchanged. Text the user typed in those boxes is replaced.
    ''' </summary>
    Private Sub UpdateUnitsOnForm(ByVal unitSystem As Integer)
        Select Case unitSystem - NumericConstants.GetInt(0)
            Case 0
                LatitudeBox.Text = StringResources.Decode("", 59220)
                LongitudeBox.Text = StringResources.Decode("", 59158)
                CoordinateBox.Text = StringResources.Decode("", 57864)
                PanBox.Text = StringResources.Decode("", 59266)
                CodeBox.Text = StringResources.Decode("", 59423)
            Case 1
                LatitudeBox.Text = StringResources.Decode("", 60420)
                LongitudeBox.Text = StringResources.Decode("", 59707)
                CoordinateBox.Text = StringResources.Decode("", 62200)
                PanBox.Text = StringResources.Decode("", 62970)
                CodeBox.Text = StringResources.Decode("", 60275)
            Case 2
                LatitudeBox.Text = StringResources.Decode("", 62631)
                LongitudeBox.Text = StringResources.Decode("", 58862)
                CoordinateBox.Text = StringResources.Decode("", 59575)
                PanBox.Text = StringResources.Decode("", 62970)
                CodeBox.Text = StringResources.Decode("", 61313)
            Case 3
                LatitudeBox.Text = StringResources.Decode("", 60420)
                LongitudeBox.Text = StringResources.Decode("", 57728)
                CoordinateBox.Text = StringResources.Decode("", 57781)
                PanBox.Text = StringResources.Decode("", 62970)
                CodeBox.Text = StringResources.Decode("", 58736)
            Case 4
                LatitudeBox.Text = StringResources.Decode("", 60420)
                LongitudeBox.Text = StringResources.Decode("", 61462)
                CoordinateBox.Text = StringResources.Decode("", 62805)
                PanBox.Text = StringResources.Decode("", 62970)
                CodeBox.Text = StringResources.Decode("", 62824)
            Case 5
                LatitudeBox.Text = StringResources.Decode("", 62970)
                LongitudeBox.Text = StringResources.Decode("", 59707)
                CoordinateBox.Text = StringResources.Decode("", 62200)
                PanBox.Text = StringResources.Decode("", 62970)
                CodeBox.Text = StringResources.Decode("", 63019)
        End Select
    End Sub

    ''' <summary>
    ''' Every unit radio Click handler follows this pattern: the Checked guard skips a click that
    ''' leaves the button unchecked, then the field and the five text boxes are updated from the
    ''' same constant SetProjectData matches.
    ''' </summary>
    Private Sub rbtEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnglishRadio.Click
        If EnglishRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(0)
            UpdateUnitsOnForm(nUnitsSystem)
        End If

    End Sub

    Private Sub rbtMetric_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetricRadio.Click
        If MetricRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(3)
            UpdateUnitsOnForm(nUnitsSystem)
        End If
    End Sub

    Private Sub rbtMetric1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetricOneRadio.Click
        If MetricOneRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(2)
            UpdateUnitsOnForm(nUnitsSystem)
        End If
    End Sub

    Private Sub rbtMetric2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetricTwoRadio.Click
        If MetricTwoRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(15)
            UpdateUnitsOnForm(nUnitsSystem)
        End If
    End Sub

    Private Sub rbtMetric3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetricThreeRadio.Click
        If MetricThreeRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(16)
            UpdateUnitsOnForm(nUnitsSystem)
        End If
    End Sub

    Private Sub rbtMetric4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetricFourRadio.Click
        If MetricFourRadio.Checked = True Then
            nUnitsSystem = NumericConstants.GetInt(17)
            UpdateUnitsOnForm(nUnitsSystem)
        End If
    End Sub

    ''' <summary>
    ''' Asks the mode stored at a constant index whether the mode selected in the combo box can be
    ''' applied to all design sections. Any exception, such as one from the lookup, leaves mOK at
    ''' its Boolean default of False, which disables the combo box.
    ''' </summary>
    Private Sub CHK_UseCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCodeCheckBox.CheckedChanged
        Dim mOK As Boolean

        Try
            mOK = SoilCodeDefaults.CodeModes(NumericConstants.GetInt(1)).CodeModeCanBeApplied(CountryLookup.DesignSections(), SoilCodeDefaults.CodeModes(Me.CodeIndexComboBox.SelectedIndex), NumericConstants.GetInt(0) <> 0)
        Catch ex As Exception

        End Try

        CodeIndexComboBox.Enabled = mOK
    End Sub

    ''' <summary>
    ''' A user click raises both this and CheckedChanged, and each sets CodeIndexComboBox.Enabled.
    ''' In the unchecked branch the result comes from a constant, with no CodeModeCanBeApplied call.
    ''' </summary>
    Private Sub CHK_UseCode_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCodeCheckBox.Click
        Dim mOK As Boolean = NumericConstants.GetInt(0) <> 0
        If UseCodeCheckBox.Checked Then
            Try
                mOK = SoilCodeDefaults.CodeModes(NumericConstants.GetInt(1)).CodeModeCanBeApplied(CountryLookup.DesignSections(), SoilCodeDefaults.CodeModes(Me.CodeIndexComboBox.SelectedIndex), NumericConstants.GetInt(0) <> 0)
            Catch ex As Exception
            End Try
        Else
            mOK = NumericConstants.GetInt(1) <> 0
        End If

        CodeIndexComboBox.Enabled = mOK
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user selections, not when code changes
    ''' SelectedIndex, so a programmatic change skips this check.
    ''' </summary>
    Private Sub CBX_CodeIndex_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CodeIndexComboBox.SelectionChangeCommitted
        Dim mOK As Boolean
        Try
            mOK = SoilCodeDefaults.CodeModes(NumericConstants.GetInt(1)).CodeModeCanBeApplied(CountryLookup.DesignSections(), SoilCodeDefaults.CodeModes(Me.CodeIndexComboBox.SelectedIndex), NumericConstants.GetInt(0) <> 0)
        Catch ex As Exception

        End Try

        If mOK = False Then
            ' Clearing the check box raises CheckedChanged when it was checked, which reruns the
            ' applicability test.
            Me.UseCodeCheckBox.Checked = mOK
        End If

        CodeIndexComboBox.Enabled = mOK

    End Sub

#End Region

#Region " Form Locale "

    ''' <summary>
    ''' Called right after InitializeComponent in both constructors, so every control already exists
    ''' when FormLocalizer walks the form.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)

    End Sub

#End Region

    Private Sub TXT_Engineer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles EngineerBox.KeyPress

    End Sub

    ''' <summary>
    ''' When focus leaves the box, one resource string in the engineer text is replaced with
    ''' another, before GetProjectInfo reads it; any failure leaves the text as typed.
    ''' </summary>
    Private Sub TXT_Engineer_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EngineerBox.Validated
        Try
            Dim nConverStr As String = CStr(CallByName(sender, StringResources.Decode("", 58318), CallType.Get))

            nConverStr = nConverStr.Replace(StringResources.Decode("", 60173), StringResources.Decode("", 61528))
            CallByName(sender, StringResources.Decode("", 58318), CallType.Let, nConverStr)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects every excavation point from SoilParametersGeneration and hands them, with a
    ''' constant flag, to the map form, then reads its GetVals.
    ''' </summary>
    Private Sub BTN_MAP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MapButton.Click
        Dim allPts As List(Of SoilParametersGeneration.MapExcavationPoints) = SoilParametersGeneration.GetAllLatLong()
        Dim mapping As New FRM_MapLocateNew(NumericConstants.GetInt(1) <> 0, allPts)

        Dim vals = mapping.GetVals
    End Sub

End Class
