' A modal dialog edits one line load of a design section held in CountryLookup.DesignSections. The
' main constructor fills the controls from the load and shows the form. If OK was accepted, it
' writes the controls back through GetLineLoadForm and then calls
' SummaryTableBuilder.ExamineAllLinks. Each input box has a Validating handler that cancels the
' focus change and sets an ErrorProvider message on bad input, and a Validated handler that clears
' that message. Radio buttons choose whether the loads apply to every stage, to a stage range, or
' only to the current stage. The XML constructor only builds and localizes the form for export and
' never shows it.
Imports System.Xml

Public Class FRM_EditLineLoad

   ''' <summary>
   ''' Only the OK handler sets this to True; the constructor reads it after ShowDialog returns to
   ''' decide whether anything is written back.
   ''' </summary>
   Public GetValues As Boolean = False
   ''' <summary>
   ''' Used only to fill the controls; the write-back indexes the section's LineLoads list again
   ''' instead of going through this field.
   ''' </summary>
   Private TempLP As LineLoads.LineLoad
   Private myStartPnt As Point
   Private myarrowid As Integer = 0
   ''' <summary>
   ''' Inclusive bounds for the X and Z checks. They are set only for loads not on the wall and
   ''' otherwise keep the Double default of zero.
   ''' </summary>
   Dim Xmin, Xmax, Ymin, Ymax As Double
   ''' <summary>
   ''' Index into CountryLookup.DesignSections, read by the constructor, the validators, the OK
   ''' handler and GetLineLoadForm.
   ''' </summary>
   Private nSectionCur As Integer


    Public Sub New(ByRef xDoc As XmlDocument,
                   ByRef node As XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        InitFormLocale()

        ' Adds this form's controls under node in xDoc; this constructor never calls ShowDialog.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Runs the whole edit session: fill, show modally, write back, dispose. MyStage indexes the
    ''' per-stage arrays (PxLoads, PzLoads, ZPositions, IsActive) and is shown next to the radio
    ''' caption.
    ''' </summary>
    Public Sub New(ByRef MyCurrentLP As Integer,
                   MyStage As Integer,
                  nSectionCur1 As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        nSectionCur = nSectionCur1
        ' Sets the unit labels before any values are shown.
        UpdateMyUnits(CountryLookup.DesignSections(nSectionCur).Geometry)
        TempLP = CountryLookup.DesignSections(nSectionCur).LineLoads(MyCurrentLP)

        If TempLP.name = "" Then
            TempLP.name = CStr("")
        End If
        NameBox.Text = TempLP.name
        ' Appends the stage number to the caption, so stage 3 adds " 3".
        PointRadio.Text &= " " & MyStage


        If Not TempLP.IsOnWall Then
            'not on wall
            Xmin = CountryLookup.DesignSections(nSectionCur).GroundProfile.Xmin
            Xmax = CountryLookup.DesignSections(nSectionCur).GroundProfile.Xmax
            XTextBox.Enabled = True
        End If

        KeepBehindCheck.Checked = TempLP.KeepBehindWall
        ' If KeepBackX cannot be turned into text, the box falls back to 0.
        Try
            KeepBackTextBox.Text = TempLP.KeepBackX
        Catch
            KeepBackTextBox.Text = CStr(0)
        End Try

        XTextBox.Text = CStr(TempLP.XPosition)
        ZTextBox.Text = CStr(TempLP.ZPositions(MyStage))

        If Not TempLP.IsOnWall Then
            'not on wall
            Ymin = CountryLookup.DesignSections(nSectionCur).ProjectInfo.Bottom
            Ymax = CountryLookup.DesignSections(nSectionCur).ProjectInfo.Top
        End If

        ' For a surface load Z is not edited; on save, AdjustSurfaceLineLoad runs instead of
        ' writing ZPositions.
        If TempLP.IsSurface Then
            XTextBox.Enabled = True
            ZTextBox.Enabled = False
        End If

        PxTextBox.Text = CStr(TempLP.PxLoads(MyStage))
        PzTextBox.Text = CStr(TempLP.PzLoads(MyStage))

        ' Setting Checked here raises CHK_Surface_CheckedChanged, which can re-enable Z and show
        ' CutOffCheck.
        SurfaceCheck.Checked = TempLP.IsSurface

        ' The range end defaults to the section's last stage; FromStageBox keeps its designer
        ' value.
        ToStageBox.Text = CStr(CountryLookup.DesignSections(nSectionCur).Nstages)
        ActiveCheck.Checked = TempLP.IsActive(MyStage)
        CutOffCheck.Checked = TempLP.CutOffAboveElevation

        ' This comes after the SurfaceCheck assignment, so hiding the cut-off option for wall
        ' loads is not undone by the surface handler.
        If TempLP.IsOnWall Then
            CutOffCheck.Visible = False
        End If


        ' Blocks until OK or Cancel calls Hide, which ends the modal loop.
        Me.ShowDialog()
        If GetValues Then
            '
            GetLineLoadForm(CountryLookup.DesignSections(nSectionCur).LineLoads(MyCurrentLP), MyStage)
            SummaryTableBuilder.ExamineAllLinks(nSectionCur, CountryLookup.DesignSections())

        End If
        MyBase.Dispose()

    End Sub

   ''' <summary>
   ''' An empty box throws. IsNumeric rejects non-numbers, and CLng rounds before the sign test, so
   ''' "-0.4" becomes 0 and passes. Zero is accepted. The thrown message becomes the ErrorProvider
   ''' text.
   ''' </summary>
   Private Sub ValidatePositiveNumber(ByVal ctrl As Object)

      If (ctrl.Text.Length = 0) Then Throw New Exception("Enter positive integer ")

      Dim success As Boolean = False
      Dim number As Long
      success = IsNumeric(CStr(ctrl.Text))
      If Not success Then Throw New Exception("Input must be numeric ")

      If (success) Then

         number = CLng(ctrl.Text)
         If number < 0 Then
            Throw New Exception("The number must be positive ")
         End If
      End If
   End Sub
   ''' <summary>
   ''' A blank box is rewritten as "0" and accepted, so blank means zero. Otherwise only IsNumeric
   ''' is tested, and any sign or fraction passes.
   ''' </summary>
   Private Sub ValidateNumber(ByVal ctrl As Object)
      If (ctrl.Text.Length = 0) Then
         ctrl.Text = "0"

         Exit Sub
      End If


      Dim success As Boolean = False

      success = IsNumeric(CStr(ctrl.Text))
        If Not success Then Throw New Exception("Input must be numeric")
    End Sub
    Private Sub TXT_X_Validated(sender As Object, e As System.EventArgs) Handles XTextBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' X must be numeric and, while the box is enabled, lie within Xmin..Xmax inclusive. CDbl of
    ''' ZTextBox also runs here, so a non-numeric Z text makes X fail as well.
    ''' </summary>
    Private Sub TXT_X_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles XTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim number As Double = CDbl(sender.Text)
            Dim number2 As Double = CDbl(ZTextBox.Text)

            If XTextBox.Enabled Then
                If number < Xmin Or number > Xmax Then
                    ' Bounds are shown rounded to three decimals, e.g. 12.34567 shows as 12.346.
                    Throw New Exception("Enter a value between " & Math.Round(Xmin, 3) & " and " & Math.Round(Xmax, 3))
                End If
            End If


        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_Z_Validated(sender As Object, e As System.EventArgs) Handles ZTextBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    Private Sub TXT_Z_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ZTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim number2 As Double = CDbl(sender.Text)
            ' The range check is skipped while Z is disabled, as for surface loads.
            If ZTextBox.Enabled Then
                If number2 < Ymin Or number2 > Ymax Then
                    Throw New Exception("Enter a value between " & Math.Round(Ymin, 3) & " and " & Math.Round(Ymax, 3))
                End If

            End If

        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr1_Validated(sender As Object, e As System.EventArgs) Handles FromStageBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The upper bound is the larger of the To box and Nstages; with To 5 and 8 stages, From may be
    ''' 0 to 8. CInt of a To text that cannot be converted throws and cancels this box too.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FromStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim number As Integer
            number = CInt(sender.Text)
            ' Writes the rounded integer back, so "2.6" is shown as 3.
            sender.Text = number
            Dim NumStageMax As Integer = CInt(ToStageBox.Text)
            NumStageMax = Math.Max(NumStageMax, CountryLookup.DesignSections(nSectionCur).Nstages)
            Dim NumStageMin As Integer = 0
            If (number < NumStageMin Or number > NumStageMax) Then
                Throw New Exception("Enter a value between " & NumStageMin & " and " & NumStageMax)
            End If

        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(sender As Object, e As System.EventArgs) Handles ToStageBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Allowed range runs from the From value (clamped at 0) to Nstages; with From 2 and 6 stages,
    ''' To must be 2 to 6.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ToStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim number As Integer
            number = CInt(sender.Text)
            sender.Text = number
            Dim NumStageMax As Integer = CountryLookup.DesignSections(nSectionCur).Nstages
            Dim NumStageMin As Integer = CInt(FromStageBox.Text)
            NumStageMin = Math.Max(0, NumStageMin)
            If (number < NumStageMin Or number > NumStageMax) Then
                Throw New Exception("Enter a value between " & NumStageMin & " and " & NumStageMax)
            End If

        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_Px_Validated(sender As Object, e As System.EventArgs) Handles PxTextBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Any numeric value of either sign is accepted for the horizontal load; blank means zero.
    ''' </summary>
    Private Sub TXT_Px_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PxTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim number As Double = CDbl(sender.Text)

        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_Pz_Validated(sender As Object, e As System.EventArgs) Handles PzTextBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    Private Sub TXT_Pz_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PzTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim number2 As Double = CDbl(sender.Text)

        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub TXT_XkeepBack_Validated(sender As Object, e As System.EventArgs) Handles KeepBackTextBox.Validated
        ErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The keep-back distance must be a non-negative number; blank is rejected.
    ''' </summary>
    Private Sub TXT_XkeepBack_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles KeepBackTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim number2 As Double = CDbl(sender.Text)


        Catch ex As Exception
            ' Cancel the event.
            e.Cancel = True
            ErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

   ''' <summary>
   ''' When results exist the user must confirm; declining leaves GetValues False, so nothing is
   ''' written back. ResetALLDesignSections and Hide still run in both branches.
   ''' </summary>
   Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

      Dim MyResult As Integer


      If IsCalculated Then

         ' Only the wording and caption of the warning depend on StageCount.
         If UnitConversions.StageCount = 1 Then
            MyResult = MsgBox("Saving data " & System.Environment.NewLine & " This will invalidate all results", MsgBoxStyle.OkCancel, AppTitle & ", Prestations")
         Else
            MyResult = MsgBox("Saving data " & System.Environment.NewLine & " This will reset all previous results", MsgBoxStyle.OkCancel, AppTitle & ", Saving data")
         End If
         If MyResult = vbOK Then

                GetValues = True

                ' Marks both the section and its current stage as not calculated.
                CountryLookup.DesignSections(nSectionCur).IsCalculated = False
                CountryLookup.DesignSections(nSectionCur).Stages(CountryLookup.DesignSections(nSectionCur).CurrentStage).IsCalculated = False
            Else
            End If
      Else
            GetValues = True
        End If
        SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
        Me.Hide()

    End Sub

   Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click


      Me.Hide()

   End Sub

   Private Sub UpdateMyUnits(myUnits As ProjectInfoHelper.ProjectInfo2)
      KeepBackLabel.Text = myUnits.Panel

      PxUnitLabel.Text = myUnits.Material & "/" & myUnits.Panel
      PzUnitLabel.Text = myUnits.Material & "/" & myUnits.Panel
   End Sub


   ''' <summary>
   ''' Writes X and name first, then the loads for the chosen mode, then Z or the surface
   ''' adjustment, then the flags. If no mode radio is checked, no load or Z values are written.
   ''' </summary>
   Private Sub GetLineLoadForm(ByRef R As LineLoads.LineLoad, MyStage As Integer)
      'Function to get the Line Loads from the UI
      R.XPosition = CDbl(XTextBox.Text)

      If NameBox.Text = "" Then
            R.name = CStr("")
        Else
            R.name = NameBox.Text
        End If

        Dim k As Integer
        If PointRadio.Checked Then


         ' All-stages mode writes indices 0 through Nstages inclusive, so each per-stage array
         ' needs Nstages+1 entries.
         For k = 0 To CountryLookup.DesignSections(nSectionCur).Nstages
            R.PxLoads(k) = CDbl(PxTextBox.Text)
            R.PzLoads(k) = CDbl(PzTextBox.Text)
         Next k
      End If
      If RangeRadio.Checked Then

         'Prestation from top to bottom
         For k = CInt(FromStageBox.Text) To Math.Min(CInt(ToStageBox.Text), CountryLookup.DesignSections(nSectionCur).Stages.Count - 1)
            R.PxLoads(k) = CDbl(PxTextBox.Text)
            R.PzLoads(k) = CDbl(PzTextBox.Text)
         Next
      End If
      If SingleStageRadio.Checked Then

         R.PxLoads(MyStage) = CDbl(PxTextBox.Text)
         R.PzLoads(MyStage) = CDbl(PzTextBox.Text)
      End If

        If SurfaceCheck.Checked Then
            R.IsSurface = True
            ' Called after the loads are set; ZTextBox is ignored for surface loads.
            SummaryTableBuilder.AdjustSurfaceLineLoad(R, CountryLookup.DesignSections(nSectionCur).Stages, CountryLookup.DesignSections(nSectionCur))

        Else
            R.IsSurface = False

            If PointRadio.Checked Then

                For k = 0 To CountryLookup.DesignSections(nSectionCur).Nstages
                    R.ZPositions(k) = CDbl(ZTextBox.Text)
                Next k
            End If
            If RangeRadio.Checked Then


                'Prestation from top to bottom
                For k = CInt(FromStageBox.Text) To Math.Min(CInt(ToStageBox.Text), CountryLookup.DesignSections(nSectionCur).Stages.Count - 1)
                    R.ZPositions(k) = CDbl(ZTextBox.Text)
                Next
            End If
            If SingleStageRadio.Checked Then

                R.ZPositions(MyStage) = CDbl(ZTextBox.Text)
            End If

        End If

        If KeepBehindCheck.Checked Then

            R.KeepBehindWall = True
        Else
            R.KeepBehindWall = False
        End If
      ' A keep-back text that does not convert is stored as 0.
      Try
            R.KeepBackX = CDbl(KeepBackTextBox.Text)
        Catch
            R.KeepBackX = 0
        End Try
        ' Activity is stored only for the current stage, whatever mode is chosen.
        R.IsActive(MyStage) = ActiveCheck.Checked
        R.CutOffAboveElevation = CutOffCheck.Checked

   End Sub

   ''' <summary>
   ''' Surface loads take no Z input and hide the cut-off option; clearing the check restores both.
   ''' </summary>
   Private Sub CHK_Surface_CheckedChanged(sender As Object, e As EventArgs) Handles SurfaceCheck.CheckedChanged
        If SurfaceCheck.Checked Then
            ZTextBox.Enabled = False
            CutOffCheck.Visible = False
        Else
            ZTextBox.Enabled = True
            CutOffCheck.Visible = True
        End If
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)

    End Sub

   ''' <summary>
   ''' The keep-back distance can be typed only while keep-behind-wall is checked.
   ''' </summary>
   Private Sub CHK_KeepFromWall_CheckedChanged(sender As Object, e As EventArgs) Handles KeepBehindCheck.CheckedChanged
      KeepBackTextBox.Enabled = KeepBehindCheck.Checked
   End Sub

   ''' <summary>
   ''' The stage-range boxes can be edited only in range mode.
   ''' </summary>
   Private Sub RB_PrestFromTo_CheckedChanged(sender As Object, e As EventArgs) Handles RangeRadio.CheckedChanged
      FromStageBox.Enabled = RangeRadio.Checked
      ToStageBox.Enabled = RangeRadio.Checked
   End Sub
End Class
