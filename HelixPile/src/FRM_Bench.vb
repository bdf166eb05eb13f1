''' <summary>
''' Modal dialog that rebuilds the left ground-surface polyline of one or more stages in a design
''' section as one of three profiles: a plain slope, a slope ending in a flat step, or a slope
''' between a lower and an upper flat level. The constructor that takes side, type and stage numbers
''' does all the work: it resolves the parent design section, seeds the controls from that section's
''' stage surface and project extents, shows itself modally, and only if OK set the ok flag rewrites
''' the chosen stages through GetBenchVals and then calls ExamineAllLinks. Each textbox has a
''' Validating handler that cancels focus change and posts its message to the ValidationErrors
''' provider until the text passes, and a Validated handler that clears it. The profile radio
''' handlers keep mt and the preview image in step with the selected profile.
''' </summary>
Public Class FRM_Bench
    ''' <summary>
    ''' Set only by the OK and Cancel handlers; the constructor reads it after ShowDialog returns to
    ''' decide whether any stage is rewritten.
    ''' </summary>
    Private ok As Boolean = False
    ''' <summary>
    ''' Side passed to the constructor, reused by the radio handlers to pick the left or right
    ''' preview image set.
    ''' </summary>
    Private mb As Boolean
    ''' <summary>
    ''' Profile type 0, 1 or 2, kept equal to the checked profile radio by the CheckedChanged
    ''' handlers.
    ''' </summary>
    Private mt As Integer
    ''' <summary>
    ''' Project right extent; upper limit for the offset and the X of the last point of every
    ''' rebuilt surface.
    ''' </summary>
    Private mright As Double
    ''' <summary>
    ''' Project top and bottom (md, mc) bound the Zb value in its validation handler.
    ''' </summary>
    Private md As Double
    Private mc As Double
    ''' <summary>
    ''' Limits the Z box value is compared against while that box is enabled.
    ''' </summary>
    Private mzmax As Double
    Private mzmin As Double
    Private mw As Integer
    ''' <summary>
    ''' Index into CountryLookup.DesignSections used by every read and write; after construction it
    ''' holds the parent section returned by GetMyDSparent rather than the index passed in.
    ''' </summary>
    Private m_iSectCur1 As Integer

    ''' <summary>
    ''' Designer and localization path: builds the controls and registers them into the given XML
    ''' node through FormLocalizer, without showing the dialog or touching any design section.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.New()
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub


    Public Sub New(ByVal IsLeft As Boolean, ByVal MyType As Integer, ByVal MyN As Integer, ByVal nW1 As Integer, ByVal nSectionCur1 As Integer)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Seeded with the raw index so GetMyDSparent can resolve the parent from it on the next
        ' step.
        Me.m_iSectCur1 = nSectionCur1
        ' Filled by reference from SingleStageSurfaceAlpha; it is only used when that call reports
        ' success.
        Dim Bench As Double
        Me.m_iSectCur1 = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections(), Me.m_iSectCur1)

        Me.mw = nW1
        ' Must run after m_iSectCur1 is resolved, because it reads the last surface point of stage
        ' MyN from that section.
        Update_BenchForm(MyN, NumericConstants.GetDouble(88), IsLeft, MyType, nW1)
        ' Any failure in the angle lookup is swallowed, leaving the angle box with whatever text
        ' it already had.
        Try
            If SoilSpringSetup.SingleStageSurfaceAlpha(Bench, CountryLookup.DesignSections(nSectionCur1).Stages(MyN), IsLeft) Then
                ' Scaled by the constant ratio that GetBenchVals inverts when it reads the angle
                ' back, and rounded to three decimals for display.
                Me.AngleTextBox.Text = Math.Round(Bench * NumericConstants.GetDouble(90) / NumericConstants.GetDouble(10), 3)
            End If
        Catch ex As Exception
        End Try

        mb = IsLeft
        mt = MyType
        mright = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right
        ' Default stage range runs from the first to the last stage index; with 5 stages the boxes
        ' show 0 and 4.
        Me.StageStartTextBox.Text = 0
        Me.StageCountTextBox.Text = CountryLookup.DesignSections(Me.m_iSectCur1).Stages.Count - 1
        md = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Top
        mc = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Bottom
        ' Blocks until the OK or Cancel handler calls Hide, which ends the modal loop without
        ' disposing the form.
        Me.ShowDialog()
        If ok Then
            GetBenchVals(MyN, IsLeft, nW1)
            ' Run only after the stage surfaces have been rewritten, so it works on the new
            ' geometry.
            SummaryTableBuilder.ExamineAllLinks(Me.m_iSectCur1, CountryLookup.DesignSections())
        End If

        ' The form disposes itself inside its constructor, so callers receive a disposed instance
        ' and see results only through the changed design sections.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Seeds the Z box with the Y of the last LeftSurface point of stage MyN and Zb with that Y
    ''' plus a constant, forces the right-side radio, then sets which boxes are enabled for the
    ''' type.
    ''' </summary>
    Private Sub Update_BenchForm(ByVal MyN As Integer, ByVal defaultValue As Double, ByVal IsLeft As Boolean, ByVal MyType As Integer, ByVal nW As Integer)

        ' This Select follows Update_MyPic, so for type 1 the Zb box starts enabled here, while a
        ' later click on that radio goes through Update_MyPic alone and leaves Zb disabled.
        Update_MyPic(IsLeft, MyType)
        Me.SlopeRightRadio.Checked = True
        Dim z As Integer
        Dim zu As Double
        ' GetUpperBound(0) is the last index; an empty surface array gives -1 and the indexing on
        ' the next line would throw.
        z = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(MyN).LeftSurface.GetUpperBound(0)
        zu = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(MyN).LeftSurface(z).Y
        Me.SlopeLeftRadio.Enabled = False
        Me.ZTextBox.Text = zu
        Me.ZbTextBox.Text = zu + NumericConstants.GetDouble(85)
        Select Case MyType
            Case 0
                Me.SlopeNoBenchRadio.Checked = True
                Me.ZbTextBox.Enabled = False
                Me.OffsetTextBox.Enabled = False
            Case 1
                Me.SlopeBenchRadio.Checked = True
                Me.ZbTextBox.Enabled = True
                Me.OffsetTextBox.Enabled = True
            Case 2
                Me.BenchRadio.Checked = True
                Me.ZbTextBox.Enabled = True
                Me.OffsetTextBox.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Image index is the type plus 3 for the right side, so right side with type 2 shows image 5.
    ''' The radio and enable settings follow: type 0 enables neither box, type 1 only the offset,
    ''' type 2 both.
    ''' </summary>
    Private Sub Update_MyPic(ByVal IsLeft As Boolean, ByVal MyType As Integer)
        If IsLeft Then
            Select Case MyType
                Case 0

                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(0)
                Case 1

                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(1)
                Case 2
                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(2)
            End Select
        Else
            Select Case MyType
                Case 0
                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(3)
                Case 1
                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(4)
                Case 2
                    Me.PreviewPicture.Image = Me.IconImages.Images.Item(5)
            End Select
        End If

        ' Setting Checked on an already checked radio raises no CheckedChanged, so the call back
        ' from a radio handler does not recurse.
        Select Case MyType
            Case 0
                Me.SlopeNoBenchRadio.Checked = True
                Me.ZbTextBox.Enabled = False
                Me.OffsetTextBox.Enabled = False
            Case 1
                Me.SlopeBenchRadio.Checked = True
                Me.ZbTextBox.Enabled = False
                Me.OffsetTextBox.Enabled = True
            Case 2
                Me.BenchRadio.Checked = True
                Me.ZbTextBox.Enabled = True
                Me.OffsetTextBox.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Rejects empty and non-numeric text, then converts with CLng and rejects negatives; zero
    ''' passes. CLng rounds, so "-0.4" becomes 0 and passes, and text beyond the Long range throws
    ''' an overflow whose message the caller's Catch displays.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal ctl As Object)
        If ctl.Text.Length = 0 Then
            Throw New Exception(My.Resources.FRM_Bench_GiveAnotherValueMustBeDifferent)
        End If

        Dim HasText As Boolean = IsNumeric(CStr(ctl.Text))
        If HasText = False Then Throw New Exception(My.Resources.FRM_Bench_GiveANumber)
        If HasText = True Then
            If CLng(ctl.Text) < 0 Then
                Throw New Exception(My.Resources.FRM_Bench_GiveANumberBigger1)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Empty text is replaced by "0.1" and accepted; there is no sign check, so negative numbers
    ''' pass.
    ''' </summary>
    Private Sub ValidateNumber(ByVal ctl As Object)
        If ctl.Text.Length = 0 Then
            ctl.Text = "0.1"
            Return
        End If

        Dim HasText As Boolean = IsNumeric(CStr(ctl.Text))
        If HasText = False Then Throw New Exception(My.Resources.FRM_Bench_GiveNumber)
    End Sub

    ''' <summary>
    ''' Validated runs only when Validating was not cancelled, so clearing the error here removes a
    ''' message left by an earlier failed attempt.
    ''' </summary>
    Private Sub TXT_Offset_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Offset must be a non-negative number and, while its box is enabled, no larger than mright,
    ''' since GetBenchVals places the step edge at right minus offset.
    ''' </summary>
    Private Sub TXT_Offset_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OffsetTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            ' Late-bound conversion of the sender's text; ValidatePositiveNumber has already
            ' ensured it is numeric.
            Dim c As Double = sender.Text
            If Me.OffsetTextBox.Enabled = True Then
                If c > Me.mright Then Throw New Exception(My.Resources.FRM_Bench_TooBig & Math.Round(Me.mright, 2))
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Z_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Z accepts any number via ValidateNumber, then, when the box is enabled, must lie between
    ''' mzmin and mzmax.
    ''' </summary>
    Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ZTextBox.Validating
        Try
            ValidateNumber(sender)
            ' After ValidateNumber an empty box holds "0.1", so this conversion cannot fail on
            ' empty text.
            Dim c As Double = sender.Text
            If Me.ZTextBox.Enabled = True Then
                If c < Me.mzmin Or c > Me.mzmax Then
                    Throw New Exception(My.Resources.FRM_Bench_GiveNumberBetween & Math.Round(Me.mzmin, 2) & My.Resources.FRM_Bench_And & Math.Round(Me.mzmax, 2))
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Zb_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZbTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Zb, the lower bench level, must lie between the project bottom mc and top md while its box
    ''' is enabled.
    ''' </summary>
    Private Sub TXT_Zb_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ZbTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim c As Double = sender.Text
            If Me.ZbTextBox.Enabled = True Then
                If c < mc Or c > md Then
                    Throw New Exception(My.Resources.FRM_Bench_GiveNumberBetween & Math.Round(mc, 2) & My.Resources.FRM_Bench_And & Math.Round(md, 2))
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_A_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AngleTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Angle must lie between two constant limits while its box is enabled; empty text becomes 0.1
    ''' first.
    ''' </summary>
    Private Sub TXT_A_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AngleTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim c As Double = sender.Text
            If Me.AngleTextBox.Enabled = True Then
                If c < NumericConstants.GetDouble(3166) Or c > NumericConstants.GetDouble(98) Then
                    Throw New Exception("Aφήστε δεδομένα από " & Math.Round(Me.mc, 2) & My.Resources.FRM_Bench_And & Math.Round(Me.md, 2))
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StageStartTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Start stage must be a non-negative integer; the text is written back as the converted
    ''' Integer, so "2.6" becomes 3. Its upper limit is the larger of the end box and the last stage
    ''' index: with end 2 and 5 stages the limit is max(2, 4) = 4.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles StageStartTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim c As Integer = sender.Text
            sender.Text = c
            Dim tei As Integer
            tei = Me.StageCountTextBox.Text
            tei = Math.Max(tei, CountryLookup.DesignSections(Me.m_iSectCur1).Stages.Count - 1)
            Dim mi As Integer = 0
            If c < mi Or c > tei Then
                Throw New Exception(My.Resources.FRM_Bench_GiveNumberBetween & mi & My.Resources.FRM_Bench_And & tei)
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StageCountTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' End stage must lie between the start box value, floored at 0, and the section's Nstages; the
    ''' text is written back normalized like the start box.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles StageCountTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim c As Integer = sender.Text
            sender.Text = c
            Dim mi As Integer
            Dim tei As Integer = CountryLookup.DesignSections(Me.m_iSectCur1).Nstages
            mi = Me.StageStartTextBox.Text
            mi = Math.Max(0, mi)
            If c < mi Or c > tei Then
                Throw New Exception(My.Resources.FRM_Bench_TooManyStages & mi & My.Resources.FRM_Bench_And & tei)
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_XkeepBack_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_XkeepBack_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ValidatePositiveNumber(sender)
            Dim c As Double = sender.Text
            If Me.OffsetTextBox.Enabled = True Then
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes the slope angle from height over radius with the same constant scaling; if it
    ''' falls outside the constant limits, height is replaced by the sign of the angle times the
    ''' tangent of a constant.
    ''' </summary>
    Private Sub TXT_H_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadiusTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim fxx As Double
        Dim h As Double = Me.HeightTextBox.Text
        Dim hk As Double = Me.RadiusTextBox.Text
        ' A zero radius gives an infinite or NaN quotient in Double arithmetic instead of an
        ' exception; Atan of infinity is a right angle, and NaN fails both comparisons below so
        ' nothing changes.
        fxx = Math.Atan(h / hk) * NumericConstants.GetDouble(90) / NumericConstants.GetDouble(10)
        If fxx > NumericConstants.GetDouble(89) Or fxx < NumericConstants.GetDouble(2815) Then
            ' fxx / Math.Abs(fxx) is the sign of the angle, +1 or -1.
            h = fxx / Math.Abs(fxx) * Math.Tan(NumericConstants.GetDouble(3390))
            Me.HeightTextBox.Text = h
        End If
    End Sub
    ''' <summary>
    ''' Radius must be non-negative and, while its box is enabled, between two constant limits.
    ''' </summary>
    Private Sub TXT_H_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RadiusTextBox.Validating
        Dim min, max As Double
        min = NumericConstants.GetDouble(9)
        max = NumericConstants.GetDouble(85)
        Dim mi As Double
        Try
            ValidatePositiveNumber(sender)
            mi = sender.Text
            If Me.RadiusTextBox.Enabled = True Then
                If mi < min Or mi > max Then
                    Throw New Exception(My.Resources.FRM_Bench_GiveNumberBetween & Math.Round(min, 2) & My.Resources.FRM_Bench_And & Math.Round(max, 2))
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same angle check as after a radius edit, but on clamping it sets the radius to 1 and the
    ''' height to the clamped height divided by the old radius.
    ''' </summary>
    Private Sub TXT_V_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeightTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim fxx As Double
        Dim h As Double = Me.HeightTextBox.Text
        Dim hk As Double = Me.RadiusTextBox.Text
        fxx = Math.Atan(h / hk) * NumericConstants.GetDouble(90) / NumericConstants.GetDouble(10)
        If fxx > NumericConstants.GetDouble(89) Or fxx < NumericConstants.GetDouble(2815) Then
            h = fxx / Math.Abs(fxx) * Math.Tan(NumericConstants.GetDouble(3390))
            Me.RadiusTextBox.Text = 1
            Me.HeightTextBox.Text = h / hk
        End If
    End Sub
    ''' <summary>
    ''' Height goes through ValidateNumber, so negative values pass the first check and only the
    ''' constant limits bound them.
    ''' </summary>
    Private Sub TXT_V_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles HeightTextBox.Validating
        Dim min As Double = NumericConstants.GetDouble(1653)
        Dim max As Double = NumericConstants.GetDouble(85)
        Dim c As Double
        Try
            ValidateNumber(sender)
            c = sender.Text
            If Me.HeightTextBox.Enabled = True Then
                If c < min Or c > max Then
                    Throw New Exception(My.Resources.FRM_Bench_GiveNumberBetween & Math.Round(min, 2) & My.Resources.FRM_Bench_And & Math.Round(max, 2))
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the stage range from the range radios, derives the slope angle A, then replaces each
    ''' chosen stage's LeftSurface with a new point array for the checked profile. If no range radio
    ''' is checked, nmin and nMax stay 0 and only stage 0 changes.
    ''' </summary>
    Public Sub GetBenchVals(ByVal MyN As Integer, ByVal IsLeft As Boolean, ByRef nW As Integer)
        Dim nmin As Integer
        Dim nMax As Integer
        If Me.AllStagesRadio.Checked Then
            nmin = 0
            nMax = CountryLookup.DesignSections(Me.m_iSectCur1).Stages.Count - 1
        End If
        If Me.StagesRangeRadio.Checked Then

            nmin = Me.StageStartTextBox.Text
            nMax = Me.StageCountTextBox.Text
        End If
        If Me.SingleStageRadio.Checked Then
            nmin = MyN
            nMax = MyN
        End If
        Dim i As Integer
        Dim z, zb, p, offset, A, d As Double
        Dim zu As Double
        Dim x0, x1 As Double
        z = Me.ZTextBox.Text
        zb = Me.ZbTextBox.Text

        offset = Me.OffsetTextBox.Text
        ' If both angle modes are checked the height/radius angle below overrides this one; if
        ' neither is, A stays 0 and the slopes come out flat.
        If Me.AngleRadio.Checked Then
            A = Me.AngleTextBox.Text * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(90)
        End If
        If Me.ModeRadioAll.Checked Then
            d = Me.RadiusTextBox.Text
            A = Math.Atan(Me.HeightTextBox.Text / d)
        End If
        ' Only the first point's X (x0) of the old surface is kept; every other point is
        ' recomputed.
        For i = nmin To nMax
            x0 = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X
            zu = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).Y
            x1 = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface.GetUpperBound(0)).X
            zu = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface.GetUpperBound(0)).Y

            ' Two points from x0 to the project right edge; each Y rises by tan(A) times the
            ' horizontal distance from the first anchor, signed for the first point and absolute
            ' for the second. With anchor X 10, x0 0, right 20, z 5 and tan(A) 0.5: Y values 0 and
            ' 10.
            If Me.SlopeNoBenchRadio.Checked Then 'No bench
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface = New GraphDrawing2.DataPoint(1) {}
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X = x0
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right
                p = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X - CountryLookup.DesignSections(Me.m_iSectCur1).Anchors3(0).X()
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).Y = z + Math.Tan(A) * p
                p = Math.Abs(CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X - CountryLookup.DesignSections(Me.m_iSectCur1).Anchors3(0).X())
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).Y = z + Math.Tan(A) * p
            End If
            ' Three points: slope from x0 up to the step edge at right minus offset, then flat at
            ' z to the right edge. With x0 0, right 20, offset 4, z 5, tan(A) 0.5: p is 16 and the
            ' first Y is 13.
            If Me.SlopeBenchRadio.Checked Then 'Bench_Slope
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface = New GraphDrawing2.DataPoint(2) {}
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X = x0
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).Y = z
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).Y = z
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right - offset
                p = Math.Abs(CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X - CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X)
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).Y = (z + Math.Tan(A) * p)
            End If
            ' Four points: flat at zb, slope up to the step edge at right minus offset, flat at z
            ' to the right edge. The slope run p is |z - zb| / |tan(A)|: with z 5, zb 1 and tan(A)
            ' 0.5, p is 8, so with right 20 and offset 4 the slope spans X 8 to 16.
            If Me.BenchRadio.Checked Then 'Bench_Normal
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface = New GraphDrawing2.DataPoint(3) {}
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(3).Y = z
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(3).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).Y = z
                ' With A equal to 0 the tangent is 0 and p becomes infinite, so the slope foot
                ' falls at minus infinity and the else branch below is taken.
                p = Math.Abs(Math.Abs((z - zb)) / Math.Abs(Math.Tan(A)))
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right - offset
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X = CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).X - p
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).Y = zb
                CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X = x0
                ' When the slope foot lies right of Geometry.Left, the first point becomes the
                ' lower level at that edge, replacing the x0 set just above.
                If CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X > CountryLookup.DesignSections(Me.m_iSectCur1).Geometry.Left Then
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).Y = zb
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X = CountryLookup.DesignSections(Me.m_iSectCur1).Geometry.Left

                Else
                    ' The foot would lie at or beyond the left edge, so the surface is rebuilt as
                    ' the three-point slope-and-step shape starting at Geometry.Left instead.
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface = New GraphDrawing2.DataPoint(2) {}
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X = CountryLookup.DesignSections(Me.m_iSectCur1).Geometry.Left
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).Y = z
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(2).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).Y = z
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X = CountryLookup.DesignSections(Me.m_iSectCur1).ProjectInfo.Right - offset
                    p = Math.Abs(CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(1).X - CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).X)
                    CountryLookup.DesignSections(Me.m_iSectCur1).Stages(i).LeftSurface(0).Y = (z + Math.Tan(A) * p)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wired to both CheckedChanged and Click; the Checked test makes the radio being unchecked do
    ''' nothing, so only the newly selected type reaches mt.
    ''' </summary>
    Private Sub RB_Slope_NoBench_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SlopeNoBenchRadio.CheckedChanged, SlopeNoBenchRadio.Click
        If sender.Checked = True Then
            Me.mt = 0
            Me.Update_MyPic(Me.mb, Me.mt)
        End If
    End Sub
    Private Sub RB_Slope_Bench_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SlopeBenchRadio.CheckedChanged, SlopeBenchRadio.Click
        If sender.Checked = True Then
            Me.mt = 1
            Me.Update_MyPic(Me.mb, Me.mt)
        End If
    End Sub
    Private Sub RB_Bench_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BenchRadio.CheckedChanged, BenchRadio.Click
        If sender.Checked = True Then
            Me.mt = 2
            Me.Update_MyPic(Me.mb, Me.mt)
        End If
    End Sub
    ''' <summary>
    ''' If a global calculated flag or the current stage's flag is set, the user must confirm; only
    ''' the OK answer sets ok. The form hides either way, so declining the warning closes the dialog
    ''' without changing any stage.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim d As Integer
        If UnitConversions.IsCalculated Or CountryLookup.DesignSections(Me.m_iSectCur1).Stages(CountryLookup.DesignSections(Me.m_iSectCur1).CurrentStage).IsCalculated Then
            d = MsgBox(My.Resources.Common_Warning1, MsgBoxStyle.OkCancel, My.Resources.Common_Warning2)
            If d = MsgBoxResult.Ok Then Me.ok = True

        Else

            Me.ok = True
        End If
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clears ok so the constructor skips GetBenchVals after ShowDialog returns.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.ok = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Applies localized texts to this form's controls through FormLocalizer; both constructors
    ''' call it right after InitializeComponent.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub


End Class
