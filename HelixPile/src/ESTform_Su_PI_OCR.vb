' Lets the user estimate an undrained strength Su from PI, OCR and SVE, either by typing values or
' by clicking a point on a chart of Su/SVE-ratio curves. The value constructor builds the curves,
' fills the text boxes and then runs the form modally with ShowDialog, so it returns only after
' Accept or Exit hides the form. The fields OCR, PIindex, Su, SVE and RATIO are shared by the
' constructor, the chart handlers and the text-box validation handlers. Each path ends in
' UpdateForm, which rewrites all five boxes from the current values. After the dialog closes, a
' caller reads the public fields and Result.
Imports System.ComponentModel
Imports System.Xml
Imports ZedGraph
Imports correlationControl
Public Class ESTform_Su_PI_OCR


    ''' <summary>
    ''' Working values shared by every handler; the caller reads them after the constructor returns.
    ''' </summary>
    Public OCR As Double, PIindex As Double, Su As Double, SVE As Double

    ''' <summary>
    ''' Su divided by SVE, rounded. It is recomputed by UpdateForm and overwritten with the chart's
    ''' Y value when a point is clicked.
    ''' </summary>
    Public RATIO As Double
    ''' <summary>
    ''' Set only after ShowDialog returns, and only when IsInitialized was set by the Accept button.
    ''' </summary>
    Public Result As Boolean
    '
    Private IsInitialized As Boolean

    '
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Localizes the form's controls before any text is written into them.
        InitFormLocale()

        ' This constructor only builds and localizes the form and records its controls into the
        ' given XML node; it never shows the dialog.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Building this form shows it modally. The constructor blocks until the user accepts or exits,
    ''' then leaves the results in the public fields.
    ''' </summary>
    Public Sub New(ByVal MyPIindex As Double, ByVal MyOCR As Double, ByVal MySU As Double, ByVal MySVE As Double)
        ' This call is required by the designer.
        InitializeComponent()

        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.

        'update the selector form
        Try
            ' A failure while drawing the chart is swallowed, so the dialog still opens, only
            ' without curves.
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem, MyPIindex)
        Catch ex As Exception
        End Try


        ' Raises an incoming OCR below the lower-bound constant up to that bound before it is
        ' stored.
        MyOCR = Math.Max(MyOCR, NumericConstants.GetDouble2(8))

        ' If any assignment fails, OCR and PIindex fall back to the same constant used as the OCR
        ' floor.
        Try
            OCR = MyOCR
            PIindex = MyPIindex
            Su = MySU
            SVE = MySVE
        Catch ex As Exception
            OCR = NumericConstants.GetDouble2(8)
            PIindex = NumericConstants.GetDouble2(8)

        End Try
        Try
            ' For example, Su = 25 and SVE = 100 give a ratio of 0.25 before rounding.
            RATIO = Math.Round(Su / SVE, NumericConstants.GetInt2(3))
        Catch ex As Exception
            RATIO = NumericConstants.GetDouble2(8)
        End Try
        '
        Me.UnitLabel.Text = CountryLookup.GeneralInfo().c
        ' Both unit labels get the same unit text from the general settings.
        Me.SuUnitLabel.Text = CountryLookup.GeneralInfo().c


        ' Fills the boxes and recomputes RATIO from the stored values, so the form opens
        ' consistent with the fields.
        UpdateForm(PIindex, OCR, Su, SVE)

        '
        ShowDialog()
        '
        If IsInitialized Then Result = NumericConstants.GetInt2(0) <> 0
    End Sub
    ''' <summary>
    ''' Shows the given values rounded in the boxes and recomputes RATIO from newSu and newSVE. It
    ''' does not store the PI, OCR, Su or SVE fields, so callers assign those first.
    ''' </summary>
    Private Sub UpdateForm(ByVal newPI As Double, ByVal newOCR As Double, ByVal newSu As Double, ByVal newSVE As Double)
        PiIndexTextBox.Text = Math.Round(newPI, NumericConstants.GetInt2(2))
        OcrTextBox.Text = Math.Round(newOCR, NumericConstants.GetInt2(2))
        SuTextBox.Text = Math.Round(newSu, NumericConstants.GetInt2(2))
        SveTextBox.Text = Math.Round(newSVE, NumericConstants.GetInt2(2))
        Try
            RATIO = Math.Round(newSu / newSVE, NumericConstants.GetInt2(3))
        Catch ex As Exception
            RATIO = NumericConstants.GetDouble2(8)
        End Try

        ' The rounded Double is converted implicitly to text for the box.
        RatioTextBox.Text = RATIO
    End Sub

    ''' <summary>
    ''' Builds twelve curves over one shared X axis: one for the given PI in black, and eleven for
    ''' fixed PI constants in light gray as reference lines. All are added to the chart picker.
    ''' unitSystem is accepted but not used in this method.
    ''' </summary>
    Private Sub UpdateSelector(ByVal unitSystem As Integer, ByVal piValue As Double)
        Dim i As Integer
        Dim X() As Double, Su() As Double
        Dim Su001() As Double, Su002() As Double, Su003() As Double, Su005() As Double
        Dim Su007() As Double, Su008() As Double, Su01() As Double, Su02() As Double
        Dim Su003HL() As Double, Su005HL() As Double, Su01HL() As Double

        Dim CurveTitle As String

        Dim LL As Double

        ' Everything runs in one Try. An exception stops the remaining steps silently, and any
        ' curves already added stay on the chart.
        Try
            Dim MAXOCR As Integer = NumericConstants.GetInt2(362)
            ' Every array has MAXOCR + 1 slots, so all curves share the same length as X.
            ReDim X(0 To MAXOCR)
            ReDim Su(0 To MAXOCR)
            ReDim Su001(0 To MAXOCR)
            ReDim Su002(0 To MAXOCR)
            ReDim Su003(0 To MAXOCR)
            ReDim Su005(0 To MAXOCR)
            ReDim Su007(0 To MAXOCR)
            ReDim Su008(0 To MAXOCR)
            ReDim Su01(0 To MAXOCR)
            ReDim Su02(0 To MAXOCR)
            ReDim Su003HL(0 To MAXOCR)
            ReDim Su005HL(0 To MAXOCR)
            ReDim Su01HL(0 To MAXOCR)


            ' X grows linearly with i, and each curve evaluates the same estimate at those X
            ' values. Only the PI argument changes from one curve to the next.
            For i = NumericConstants.GetInt2(1) To MAXOCR
                X(i) = i * NumericConstants.GetDouble2(16) + NumericConstants.GetDouble2(9)
                Su(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), piValue, LL), NumericConstants.GetInt2(3))
                Su001(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(8), LL), NumericConstants.GetInt2(3))
                Su002(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(85), LL), NumericConstants.GetInt2(3))
                Su003(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(97), LL), NumericConstants.GetInt2(3))
                Su005(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(195), LL), NumericConstants.GetInt2(3))
                Su007(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(359), LL), NumericConstants.GetInt2(3))
                Su008(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(87), LL), NumericConstants.GetInt2(3))
                Su01(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(98), LL), NumericConstants.GetInt2(3))
                Su02(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(89), LL), NumericConstants.GetInt2(3))
                Su003HL(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(324), LL), NumericConstants.GetInt2(3))
                Su005HL(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(198), LL), NumericConstants.GetInt2(3))
                Su01HL(i) = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(X(i), NumericConstants.GetDouble2(9), NumericConstants.GetDouble2(88), LL), NumericConstants.GetInt2(3))
            Next
            ' Only this curve's title uses the actual PI. The gray titles below are fixed text
            ' that is not derived from the constants passed in the loop.
            CurveTitle = "PI=" & piValue
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.Black, X, Su))
            CurveTitle = "PI=1/8.5"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su001))
            CurveTitle = "PI=1/85"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su002))
            CurveTitle = "PI=1/97"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su003))
            CurveTitle = "PI=1/195"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su005))
            CurveTitle = "PI=1/359"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su007))
            CurveTitle = "PI=1/87"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su008))
            CurveTitle = "PI=1/98"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su01))
            CurveTitle = "PI=1/89"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su02))
            CurveTitle = "PI=1/324"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su003HL))
            CurveTitle = "PI=1/198"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su005HL))
            CurveTitle = "PI=1/88"
            CorrelationPicker.addCurve(New GraphCurve(CurveTitle, Color.LightGray, X, Su01HL))
            ' Redraws the chart after all curves and the symbol size are set.
            CorrelationPicker.SymbolSize = NumericConstants.GetInt2(16)
            CorrelationPicker.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Takes OCR from the selected point's X and RATIO from its Y, then derives Su from the SVE
    ''' currently typed in the box. For example, a Y of 0.3 with SVE 100 gives Su = 30. PIindex is
    ''' kept unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As EventArgs, ByVal point As PointD)


        RATIO = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt2(3))
        OCR = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt2(3))
        Try
            ' A non-numeric SVE box throws here, so the form is left unchanged.
            SVE = CType(SveTextBox.Text, Double)

            Su = SVE * RATIO

            UpdateForm(PIindex, OCR, Su, SVE)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Wired to DoubleClick. It only displays the selected X and Y in a message box and changes no
    ''' values.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim XX As Double = CorrelationPicker.SelectedXValue
            Dim YY As Double = CorrelationPicker.SelectedYValue
            MessageBox.Show(XX & StringResources.Decode2("", 61382) & YY, StringResources.Decode2("", 62561))
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as CorrelationValuePicker1_OnSelectPoint, run on a single click of the chart.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CorrelationPicker.Click
        RATIO = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt2(3))
        OCR = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt2(3))
        Try
            SVE = CType(SveTextBox.Text, Double)

            Su = SVE * RATIO

            UpdateForm(PIindex, OCR, Su, SVE)
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Reads OCR and PI back from the boxes before setting IsInitialized. If either box fails to
    ''' convert, the flag is skipped, but the form still hides. Hiding the modal form ends
    ''' ShowDialog in the constructor.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            OCR = CType(OcrTextBox.Text, Double)
            PIindex = CType(PiIndexTextBox.Text, Double)
            IsInitialized = NumericConstants.GetInt2(0) <> 0
        Catch ex As Exception
        End Try
        Hide()
    End Sub

    ''' <summary>
    ''' Hides without touching IsInitialized, so Result is left unchanged.
    ''' </summary>
    Private Sub BTN_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Hide()
    End Sub


    ''' <summary>
    ''' Runs only after PiIndexTextBox.Validating has not cancelled. It clears the error mark,
    ''' stores the new PI and recomputes Su from the current OCR, SVE and RATIO. Then it refreshes
    ''' all boxes.
    ''' </summary>
    Private Sub TXT_PIindex_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles PiIndexTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim InvAsText As String = sender.Text
        '
        Try
            PIindex = CType(InvAsText, Double)

            Su = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(OCR, SVE, PIindex, RATIO), NumericConstants.GetInt2(2))

            UpdateForm(PIindex, OCR, Su, SVE)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rejects PI values outside the range between the two constants. A number below or above the
    ''' range throws a message, which the Catch shows beside the box while e.Cancel is set.
    ''' </summary>
    Private Sub TXT_PI_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles PiIndexTextBox.Validating
        '
        Try
            '
            UnitConversions.ValidateNumber(sender)

            Dim MyNumber As Double = CType(sender.Text, Double)

            If MyNumber < NumericConstants.GetDouble2(8) Then Throw New Exception(StringResources.Decode2("", 59587))
            If MyNumber > NumericConstants.GetDouble2(88) Then Throw New Exception(StringResources.Decode2("", 60250))

            '
        Catch ex As Exception
            '
            e.Cancel = NumericConstants.GetInt2(0) <> 0
            ValidationErrors.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Same steps as the PI handler, but stores the new OCR before recomputing Su.
    ''' </summary>
    Private Sub TXT_OCR_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles OcrTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim InvAsText As String = sender.Text
        '
        Try
            OCR = CType(InvAsText, Double)
            Su = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(OCR, SVE, PIindex, RATIO), NumericConstants.GetInt2(2))
            UpdateForm(PIindex, OCR, Su, SVE)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks the typed OCR against its own lower and upper bound constants. The error handling
    ''' matches the PI check.
    ''' </summary>
    Private Sub TXT_OCR_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles OcrTextBox.Validating
        '
        Try
            '
            UnitConversions.ValidateNumber(sender)

            Dim MyNumber As Double = CType(sender.Text, Double)

            If MyNumber < NumericConstants.GetDouble2(9) Then Throw New Exception(StringResources.Decode2("", 57744))
            If MyNumber > NumericConstants.GetDouble2(85) Then Throw New Exception(StringResources.Decode2("", 60335))

            '
        Catch ex As Exception
            '
            e.Cancel = NumericConstants.GetInt2(0) <> 0
            ValidationErrors.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Stores the new SVE and recomputes Su with it. UpdateForm then derives RATIO again from that
    ''' Su and SVE.
    ''' </summary>
    Private Sub TXT_SVE_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles SveTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim InvAsText As String = sender.Text
        '
        Try
            SVE = CType(InvAsText, Double)

            Su = Math.Round(EarthPressure.Soil_EST_Su_PI_OCR(OCR, SVE, PIindex, RATIO), NumericConstants.GetInt2(2))

            UpdateForm(PIindex, OCR, Su, SVE)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' SVE has only a lower bound; there is no upper limit.
    ''' </summary>
    Private Sub TXT_SVE_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles SveTextBox.Validating
        '
        Try
            '
            UnitConversions.ValidateNumber(sender)

            If CType(sender.Text, Double) < NumericConstants.GetDouble2(8) Then Throw New Exception(StringResources.Decode2("", 60395))

            '
        Catch ex As Exception
            '
            e.Cancel = NumericConstants.GetInt2(0) <> 0
            ValidationErrors.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Stores a typed Su as is. RATIO and the other boxes are not refreshed until another handler
    ''' calls UpdateForm.
    ''' </summary>
    Private Sub TXT_SU_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles SuTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim InvAsText As String = sender.Text
        '
        Try
            Su = CType(InvAsText, Double)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Su has only a lower bound, checked the same way as SVE.
    ''' </summary>
    Private Sub TXT_SU_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles SuTextBox.Validating
        '
        Try
            '
            UnitConversions.ValidateNumber(sender)

            If CType(sender.Text, Double) < NumericConstants.GetDouble2(8) Then Throw New Exception(StringResources.Decode2("", 57542))

            '
        Catch ex As Exception
            '
            e.Cancel = NumericConstants.GetInt2(0) <> 0
            ValidationErrors.SetError(sender, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Shared by both constructors; it hands the form to FormLocalizer.
    ''' </summary>
    Private Sub InitFormLocale()

        Dim form As Form = Me
        FormLocalizer.InitFormLocale(form)
    End Sub

End Class
