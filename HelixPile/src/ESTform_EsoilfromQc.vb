''' <summary>
''' Dialog for choosing a cone resistance and soil modulus pair, either by typing into two text
''' boxes or by clicking on a correlation chart. The value-taking constructor fills the chart with
''' four straight-line curves, puts the passed values in the boxes, and shows the form modally.
''' After the form closes, Result is set to True only if Accept parsed both boxes. Chart clicks copy
''' the selected point into the public fields and boxes, and committing a cone resistance
''' interpolates the modulus from the chart. The XML constructor only initializes the form and
''' registers its controls with the localizer.
''' </summary>
Public Class ESTform_EsoilfromQc

    Public SoilModulus As Double
    Public ConeResistance As Double
    Public Result As Boolean
    Private _isvalid As Boolean

    '.....................................................................
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()

        'must be called here, after the form is initialized
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    '.....................................................................


    Public Sub New(MyQC As Double, Eload As Double)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()

        QcLabel.Text = CountryLookup.GeneralInfo().c
        EvcLabel.Text = CountryLookup.GeneralInfo().c

        'append unit convertion to axes titles
        CorrelationPicker.YAxisTitle = CorrelationPicker.YAxisTitle & " x " &
            CountryLookup.GeneralInfo().c & "/"

        CorrelationPicker.XAxisTitle = CorrelationPicker.XAxisTitle & " x " &
            CountryLookup.GeneralInfo().c & "/"

        Try
            ' A failure here leaves the chart without curves, but the dialog still opens and typed
            ' values still work.
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem)
        Catch ex As Exception

        End Try

        Try
            SoilModulus = Eload
            ConeResistance = MyQC
        Catch ex As Exception
            SoilModulus = 0
            ConeResistance = 0
        End Try

        ' The boxes show the inputs rounded to two decimals before the dialog appears.
        UpdateForm(ConeResistance, SoilModulus)

        ' ShowDialog blocks until Accept or Exit hides the form, so the check below runs only
        ' after the user is done.
        ShowDialog()

        ' After Exit or a failed parse, Result stays False, but the public fields may still hold
        ' values picked on the chart.
        If _isvalid = True Then
            Result = True
        End If

    End Sub

    '.....................................................
    Private Sub UpdateForm(ByVal a As Double, ByVal b As Double)
        ' The rounded Double is converted implicitly to text, for example 3.14159 becomes "3.14".
        QcTextBox.Text = Math.Round(a, 2)
        EvcTextBox.Text = Math.Round(b, 2)
    End Sub
    '.....................................................
    Private Sub UpdateSelector(ByVal myunit As Integer)

        Try
            ' By default the 363 points (indices 0 to 362) run from qc 0 to 3620 in steps of 10.
            Dim StepSize As Double = 10
            Dim myN As Integer = 362

            If myunit > 3 Then
                ' The step is scaled by the ratio of the SectionModulus entries at index 1 and at
                ' myunit - 1.
                StepSize *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(myunit - 1).SectionModulus
                myN = 362
            End If

            ' Unit 1 uses 374 points in steps of 0.25, so qc runs from 0 to 93.25.
            If myunit = 1 Then
                StepSize = 0.25
                myN = 373

            End If

            Dim qc(myN) As Double
            Dim Phi(myN) As Double
            Dim cpt(myN) As Double
            Dim cpte(myN) As Double
            Dim Es(myN) As Double

            ' Each curve is linear in qc. For example, at qc = 2: Dr = 30, cpt = 87, cpte = 30 and
            ' Es = 22, so Dr and cpte overlap.
            For i = 0 To myN
                Dim tempQC = i * StepSize
                qc(i) = tempQC
                Phi(i) = tempQC * 15
                cpt(i) = tempQC * 43.5
                cpte(i) = tempQC * 15
                Es(i) = tempQC * 11
            Next

            Dim myCurveLabel As String
            myCurveLabel = "Dr"
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(myCurveLabel, Drawing.Color.Red, qc, Phi))
            myCurveLabel = "cpt"
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(myCurveLabel, Drawing.Color.OrangeRed, qc, cpt))
            myCurveLabel = "cpte"
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(myCurveLabel, Drawing.Color.Orange, qc, cpte))
            myCurveLabel = "Es"
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(myCurveLabel, Drawing.Color.DarkBlue, qc, Es))

            CorrelationPicker.SymbolSize = 16

            ' Invalidate redraws the chart so the newly added curves appear.
            CorrelationPicker.Invalidate()

        Catch ex As Exception

        End Try
    End Sub
    '.....................................................
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As EventArgs, ByVal s As ZedGraph.PointD)
        ConeResistance = Math.Round(CorrelationPicker.SelectedXValue, 2)
        SoilModulus = Math.Round(CorrelationPicker.SelectedYValue, 2)
        Try
            UpdateForm(ConeResistance, SoilModulus)
        Catch ex As Exception

        End Try
    End Sub
    '.....................................................
    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim myX = CorrelationPicker.SelectedXValue
            Dim myY = CorrelationPicker.SelectedYValue
            ' A double click shows the raw selected values, without rounding.
            MessageBox.Show(myX & " / " & myY, "PICKED VALUES")
        Catch ex As Exception

        End Try
    End Sub

    '.....................................................
    Private Sub CorrelationValuePicker1_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles CorrelationPicker.Click
        ' A single click copies the current selection, rounded to two decimals, into both fields
        ' and both boxes.
        ConeResistance = Math.Round(CorrelationPicker.SelectedXValue, 2)
        SoilModulus = Math.Round(CorrelationPicker.SelectedYValue, 2)
        Try
            UpdateForm(ConeResistance, SoilModulus)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            ' The box texts are converted implicitly. If either fails, _isvalid stays False, but
            ' SoilModulus may already have been overwritten.
            SoilModulus = EvcTextBox.Text
            ConeResistance = QcTextBox.Text
            _isvalid = True
        Catch ex As Exception

        End Try
        Me.Hide()
    End Sub
    '.....................................................
    Private Sub BTN_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    Private Sub TXT_qC_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QcTextBox.Validated
        ' Any earlier error is cleared before the text is parsed again.
        ValidationErrors.SetError(sender, "")

        Dim myStr As String = sender.text
        Try
            ConeResistance = CDbl(myStr)

            ' A committed qc change passes the chart, qc, SoilModulus, the modulus box and two
            ' decimals to the interpolation helper, so the modulus side follows the chart.
            UnitConversions.InterpolateValuesFromCorrelationControl(CorrelationPicker, ConeResistance, SoilModulus, EvcTextBox, 2)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_qS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvcTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim myStr As String = sender.text
        Try
            ' Modulus edits only update the field; no lookup back to qc is done.
            SoilModulus = CDbl(myStr)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EvcTextBox.Validating, QcTextBox.Validating
        Try
            UnitConversions.ValidateNumber(sender)
            ' A negative entry is rejected like a non-number. Cancel keeps focus in the box, so
            ' Validated does not run for it.
            If sender.Text < 0 Then
                Throw New Exception("Value < 0")
            End If
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Qc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles QcTextBox.KeyDown
        ValidationErrors.SetError(sender, "")

        ' Enter applies the same update as leaving the box, without waiting for focus to move.
        If e.KeyValue = Keys.Enter Then
            Dim myStr As String = sender.text
            Try
                ConeResistance = CDbl(myStr)
                UnitConversions.InterpolateValuesFromCorrelationControl(CorrelationPicker, ConeResistance, SoilModulus, EvcTextBox, 2)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub


End Class
