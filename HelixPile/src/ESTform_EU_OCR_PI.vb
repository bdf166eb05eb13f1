''' <summary>
''' Modal dialog for picking an OCR value and an Eu value, either by typing them or by clicking a
''' chart of Eu/Su ratio against OCR. The value constructor sets the unit labels, draws the chart
''' curves through UpdateSelector, shows the starting values through UpdateForm and then blocks in
''' ShowDialog. Chart clicks turn the picked point into OCR and a ratio, rebuild Eu as Su times that
''' ratio, and redisplay everything. The Validating and Validated handlers range-check each box and
''' copy its value into the matching public field. After construction the caller reads Result, OCR,
''' EulerNumber and SuValue; Result is True only if the accept button converted both the OCR and Eu
''' boxes.
''' </summary>
Public Class ESTform_EU_OCR_PI

    Inherits System.Windows.Forms.Form

    Public EulerNumber, SuValue, RATIO, OCR As Double
    Public Result As Boolean
    ''' <summary>
    ''' Set only by the accept handler, after both boxes convert. The value constructor copies it
    ''' into Result once ShowDialog returns, so leaving through Exit keeps Result False.
    ''' </summary>
    Private done As Boolean

    ''' <summary>
    ''' Builds the controls and registers them into the given XML document through FormLocalizer.
    ''' Unlike the other constructor, it shows nothing and sets no values.
    ''' </summary>
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' Runs the whole dialog during construction. By the time New returns, the user has accepted or
    ''' left, and the caller reads the public fields from the instance.
    ''' </summary>
    Sub New(ByVal MyOCR As Double, ByVal MyEu As Double, ByVal MyPIindex As Double, ByVal MySU As Double)

        ' This call is required by the designer.
        InitializeComponent()

        InitFormLocale()

        UnitLabel.Text = CountryLookup.GeneralInfo().SuSymbol
        UnitNameLabel.Text = CountryLookup.GeneralInfo().SuSymbol
        ' The += appends the unit text to whatever Y-axis title the chart already has.
        CorrelationGraph.YAxisTitle += "Eu (" + CountryLookup.GeneralInfo().SuSymbol + ")"

        Try
            ' Any exception while drawing the curves is swallowed, so the form still opens with an
            ' empty or partial chart.
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem, MyPIindex)
        Catch ex As Exception

        End Try

        ' A negative Eu is clamped to zero before display, in line with the non-negative rule in
        ' the Eu validator.
        MyEu = Math.Max(MyEu, 0.0)

        Try
            SuValue = MySU
            EulerNumber = MyEu
            OCR = MyOCR
        Catch ex As Exception
            EulerNumber = 0.0
            OCR = 0.0
        End Try

        UpdateForm(OCR, EulerNumber, SuValue)

        ' Blocks until the accept or exit handler hides the form.
        Me.ShowDialog()

        If done Then
            Result = True
        End If

    End Sub

    ''' <summary>
    ''' Writes the three values, rounded to three decimals, into the boxes and recomputes RATIO as
    ''' Eu/Su rounded to two decimals. For example, Eu 12.345 and Su 5 give 2.469, shown as 2.47.
    ''' </summary>
    Private Sub UpdateForm(ByVal ocrInput As Double, ByVal euInput As Double, ByVal suInput As Double)

        OcrTextBox.Text = Math.Round(ocrInput, 3)
        EuTextBox.Text = Math.Round(euInput, 3)
        SuTextBox.Text = Math.Round(suInput, 3)


        Try
            ' With Su = 0 the Double division gives Infinity, or NaN when Eu is also 0, and the
            ' label shows that value.
            RATIO = Math.Round(euInput / suInput, 2)
        Catch ex As Exception
            RATIO = 0.0
        End Try

        RatioLabel.Text = CType(RATIO, String)

    End Sub

    Private Sub UpdateSelector(ByVal unitSystem As Integer, ByVal plasticityIndex As Double)

        Try

            ' Assigning 1000/2.8 to an Integer rounds 357.14 to 357, so each array holds 358
            ' points, at indices 0 to 357.
            Dim N As Integer = 1000 / 2.8
            Dim OCR(N), RU(N), Pi_J(N), Pi_J_2(N), Pi_J_3(N), Pi_J_M(N) As Double
            Dim StayHereDuringYourLife As String

            ' Each step is 0.07 × 2.8 = 0.196, so OCR runs from 0.1 at i = 0 to 0.1 + 357 × 0.196
            ' = 70.072 at the last point.
            For i As Integer = 0 To N

                'x axis
                OCR(i) = 0.1 + i * (0.07 * 2.8)

                Pi_J(i) = 214.84 * OCR(i) ^ 4 - 317.88 * OCR(i) ^ 3 + 189.34 * OCR(i) ^ 2 - 46.309 * OCR(i) - 2.3211                                                  ' pi = 0.05
                Pi_J_2(i) = 215.12 * OCR(i) ^ 4 - 159.94 * OCR(i) ^ 3 - 62.958 * OCR(i) ^ 2 + 61.572 * OCR(i) + 0.0355                                                 ' pi = 0.60
                Pi_J_3(i) = 139.87 * OCR(i) ^ 4 + 235.21 * OCR(i) ^ 3 - 136.78 * OCR(i) ^ 2 + 60.414 * OCR(i) + 2.0934                                                ' pi = 0.85
                Pi_J_M(i) = 121.57 * OCR(i) ^ 4 + 184.73 * OCR(i) ^ 3 - 104.9 * OCR(i) ^ 2 + 54.206 * OCR(i) + 1.8216                                                 ' pi = 0.95

                ' Blends the 0.05 and 0.60 curves with the weight (1 − e^(−10.321·PI)) / (1 −
                ' e^(−0.0304)). At PI = 0 the weight is 0, so RU equals the 0.05 curve.
                RU(i) = Pi_J(i) - (Pi_J(i) - Pi_J_2(i)) * (Math.Exp(-10.321 * plasticityIndex) - Math.Exp(0)) / (Math.Exp(-0.0304) - Math.Exp(0))
                RU(0) = Math.Round(RU(i), 2)

                ' The reference curves are rounded to two decimals only after RU has used their
                ' unrounded values.
                Pi_J(i) = Math.Round(Pi_J(i), 2)
                Pi_J_2(i) = Math.Round(Pi_J_2(i), 2)
                Pi_J_3(i) = Math.Round(Pi_J_3(i), 2)
                Pi_J_M(i) = Math.Round(Pi_J_M(i), 2)

            Next

            RU(0) = RU(1)

            StayHereDuringYourLife = "Pi = " + CType(plasticityIndex, String)
            ' The caller's curve is drawn in black, and all five curves share the OCR array as
            ' their x values.
            CorrelationGraph.addCurve(New correlationControl.GraphCurve(StayHereDuringYourLife, Color.Black, OCR, RU))

            StayHereDuringYourLife = "Pi = 0.05"
            CorrelationGraph.addCurve(New correlationControl.GraphCurve(StayHereDuringYourLife, Color.DarkGray, OCR, Pi_J))

            StayHereDuringYourLife = "Pi = 0.60"
            CorrelationGraph.addCurve(New correlationControl.GraphCurve(StayHereDuringYourLife, Color.Gray, OCR, Pi_J_2))

            StayHereDuringYourLife = "Pi = 0.85"
            CorrelationGraph.addCurve(New correlationControl.GraphCurve(StayHereDuringYourLife, Color.Blue, OCR, Pi_J_3))

            StayHereDuringYourLife = "Pi = 0.95"
            CorrelationGraph.addCurve(New correlationControl.GraphCurve(StayHereDuringYourLife, Color.DarkGreen, OCR, Pi_J_M))

            CorrelationGraph.SymbolSize = 5
            CorrelationGraph.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the chart Click handler below: the picked point becomes OCR and RATIO, and Eu
    ''' is rebuilt from the Su box.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As System.EventArgs, ByVal point As ZedGraph.PointD)

        OCR = Math.Round(CorrelationGraph.SelectedXValue, 3)
        RATIO = Math.Round(CorrelationGraph.SelectedYValue, 3)

        Try

            SuValue = SuTextBox.Text
            EulerNumber = SuValue * RATIO

            EulerNumber = Math.Round(EulerNumber, 3)

            UpdateForm(OCR, EulerNumber, SuValue)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A double-click only reports the picked point as "x + y" in a message box and changes no
    ''' field.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CorrelationGraph.DoubleClick

        Try

            Dim mySelection As Double = CorrelationGraph.SelectedXValue
            Dim myvalue As Double = CorrelationGraph.SelectedYValue
            MessageBox.Show(CType(mySelection & " + " & myvalue, String), "CorrelationValuePicker Selection")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Takes the picked x as OCR and the picked y as RATIO, then sets Eu to Su × RATIO. For
    ''' example, Su 50 and a picked ratio of 0.2 give Eu = 10.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CorrelationGraph.Click

        OCR = Math.Round(CorrelationGraph.SelectedXValue, 3)
        RATIO = Math.Round(CorrelationGraph.SelectedYValue, 3)

        Try

            ' Su is reread from its box. Non-numeric text throws here and is swallowed, which
            ' leaves OCR and RATIO already changed but the boxes unchanged.
            SuValue = SuTextBox.Text
            EulerNumber = SuValue * RATIO

            EulerNumber = Math.Round(EulerNumber, 3)

            UpdateForm(OCR, EulerNumber, SuValue)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Both conversions must succeed for done to be set; a failed conversion still hides the form,
    ''' so Result stays False. SuValue is not reread here and keeps whatever the Su handlers last
    ''' stored.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            EulerNumber = EuTextBox.Text
            OCR = OcrTextBox.Text
            done = True
        Catch ex As Exception

        End Try

        ' Hiding the modal form ends ShowDialog inside the constructor.
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Leaves done False, so Result stays False.
    ''' </summary>
    Private Sub BTN_EXIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.Click

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Runs only when Validating did not cancel. It clears the error mark and stores the parsed
    ''' value, skipping text that fails to convert.
    ''' </summary>
    Private Sub TXT_OCR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles OcrTextBox.Validated
        ErrorNotifier.SetError(sender, "")
        Dim S As String = sender.Text
        Try
            OCR = CType(S, Double)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Accepts OCR from 0.1 to 85 inclusive. Out-of-range or non-numeric text cancels the focus
    ''' change and shows the exception message next to the box.
    ''' </summary>
    Private Sub TXT_OCR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OcrTextBox.Validating

        Try

            UnitConversions.ValidateNumber(sender)
            Dim x As Double = CType(sender.Text, Double)

            If x < 0.1 Then
                Throw New Exception("Valor menor a 0.1")
            ElseIf x > 85 Then
                Throw New Exception("Valor mayor a 85.0")
            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)

        End Try

    End Sub

    Private Sub TXT_EU_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EuTextBox.Validated
        ErrorNotifier.SetError(sender, "")
        Dim S As String = sender.Text
        Try
            EulerNumber = CType(S, Double)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Eu and Su validators reject only negative values, so zero passes.
    ''' </summary>
    Private Sub TXT_EU_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EuTextBox.Validating

        Try

            UnitConversions.ValidateNumber(sender)
            Dim x As Double = CType(sender.Text, Double)

            If x < 0.0 Then
                Throw New Exception("Valor fuera de rango.")
            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)

        End Try

    End Sub

    Private Sub TXT_SU_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SuTextBox.Validated
        ErrorNotifier.SetError(sender, "")
        Dim S As String = sender.Text
        Try
            SuValue = CType(S, Double)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_SU_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SuTextBox.Validating

        Try

            UnitConversions.ValidateNumber(sender)
            Dim x As Double = CType(sender.Text, Double)

            If x < 0.0 Then
                Throw New Exception("Valor fuera de rango.")
            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)

        End Try

    End Sub

#Region "Form-name Locale "

    ''' <summary>
    ''' Both constructors call this right after InitializeComponent.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

#End Region

End Class
