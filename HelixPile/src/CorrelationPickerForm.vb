' Lets the user pick an N60 blow count and a relative density DR, either by clicking a plotted
' DR–N60 curve or by typing into two text boxes. The value constructor draws the curve, fills both
' boxes and shows the form modally. It then sets Result from whether the accept button closed the
' form, so callers read DR and N60 after construction returns. Curve clicks round the picked
' coordinates to three decimals and push them into the boxes. The XML constructor only localizes
' the form and records its controls into the given node, without showing it.
Imports System.ComponentModel

Public Class CorrelationPickerForm

    Public DR As Double
    Public N60 As Double
    Public Result As Boolean
    Private ExitByContinue As Boolean

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Call InitFormLocale()

        'Update xml node
        Call FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub


    Public Sub New(ByVal MyN60 As Double, ByVal MyDR As Double)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        Call InitFormLocale()

        ' Any failure while building the curve is ignored, so the dialog still opens with an empty
        ' chart.
        Try
            Call UpdateSelector(CountryLookup.GeneralInfo().UnitSystem, MyN60)
        Catch ex As Exception
        End Try

        ' The unrounded value shown here is replaced by the rounded one when UpdateForm runs
        ' below.
        Me.N60TextBox.Text = MyN60

        Try
            Me.DR = MyDR
            Me.N60 = MyN60
        Catch ex As Exception
            Me.DR = 0.0R
            Me.N60 = 0.0R
        End Try

        'Form setup
        Call UpdateForm(MyN60, Me.DR)

        ' Blocks until an accept or exit handler hides the form or the user closes it; only then
        ' are Result, DR and N60 final.
        Me.ShowDialog()

        'Result
        If ExitByContinue Then
            Me.Result = True
        Else
            Me.Result = False
        End If

    End Sub

    ''' <summary>
    ''' Rounds to three decimals for display, e.g. 12.34567 is shown as 12.346.
    ''' </summary>
    Private Sub UpdateForm(ByVal n60Value As Double, ByVal drValue As Double)

        'Sincronizzazione form
        Me.N60TextBox.Text = Math.Round(n60Value, 3)
        Me.DrTextBox.Text = Math.Round(drValue, 3)

    End Sub

    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As System.EventArgs,
                                                      ByVal point As ZedGraph.PointD)

        ''Read and Set DR value
        Me.N60 = Math.Round(CurvePicker.SelectedXValue, 3)
        Me.DR = Math.Round(CurvePicker.SelectedYValue, 3)

        Try

            Call UpdateForm(Me.N60, Me.DR)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurvePicker.DoubleClick

        Dim qmin As Double
        Dim qmax As Double

        Try

            '' For debug
            qmin = CurvePicker.SelectedXValue
            qmax = CurvePicker.SelectedYValue
            ' Shows the picked coordinates on a double click; any error while building or showing
            ' the message is ignored.
            MessageBox.Show(qmin + "; " + qmax, "Valori coordinate abaco inseriti")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A single click reads the picked point as N60 on the x axis and DR on the y axis.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurvePicker.Click

        ''Read and Set DR value
        Me.N60 = Math.Round(CurvePicker.SelectedXValue, 3)
        Me.DR = Math.Round(CurvePicker.SelectedYValue, 3)

        Try
            Call UpdateForm(Me.N60, Me.DR)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            ' Both boxes are re-read as Double. If either conversion fails, ExitByContinue stays
            ' False and Result becomes False, but a DR already assigned keeps its new value.
            Me.DR = Me.DrTextBox.Text
            Me.N60 = Me.N60TextBox.Text
            ExitByContinue = True
        Catch ex As Exception
        End Try

        Me.Hide()

    End Sub

    Private Sub BTN_EXIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitButton.Click

        Me.Hide()

    End Sub

    Private Sub TXT_N60_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles N60TextBox.Validated

        ' Validated only follows a Validating pass that was not cancelled, so any earlier error
        ' mark is cleared here.
        Me.Errors.SetError(sender, "")
        Dim Name As String = sender.Name

        Try
            Dim N60 As Double
            N60 = Me.N60TextBox.Text
            Me.N60 = N60
        Catch ex As Exception
        End Try

    End Sub

    Private Sub TXT_DR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrTextBox.Validated

        Me.Errors.SetError(sender, "")

        Dim Value As String = sender.Text

        Try
            Me.DR = CDbl(Value)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' This and TXT_Validating both handle N60TextBox.Validating. Together they accept only numbers
    ''' from 0 to 88 inclusive; setting Cancel keeps focus in the box.
    ''' </summary>
    Private Sub TXT_n60Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles N60TextBox.Validating

        Try

            Call UnitConversions.ValidateNumber(sender)

            If CDbl(sender.Text) < 0.0R Then
                Throw New Exception("Inserire un valore maggiore di 0.0")
            End If

        Catch ex As Exception

            e.Cancel = True
            Me.Errors.SetError(sender, ex.Message)

        End Try

    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles N60TextBox.Validating

        Try

            Call UnitConversions.ValidateNumber(sender)

            Dim Value As Double = CDbl(sender.Text)

            If (Value < 0.0R) Then
                Throw New Exception("Inserire un valore compreso tra 0.0 e 100.O")
            End If

            If (Value > 88.0R) Then
                Throw New Exception("Inserire un valore compreso tra 0.0 e 100.O")
            End If

        Catch ex As Exception

            e.Cancel = True
            Me.Errors.SetError(sender, ex.Message)

        End Try

    End Sub

    Private Sub UpdateSelector(ByVal unitSystem As Integer, ByVal n60Value As Double)

        'Curve of the relative density of sands from N60 (EarthPressure.Soil_EST_DR_Sand_Nspt), over N60 up
        'to twice the given value (50 at least); N60 has no units, so the unit system changes nothing
        Dim np As Integer = CInt(Math.Max(50.0R, 2.0R * n60Value))
        ' VB array bounds are inclusive. For n60Value 30, np is 60, so the arrays hold 61 points
        ' with N60 from 0 to 60.
        Dim xValue(np) As Double
        Dim yValue(np) As Double
        For ni As Integer = 0 To np
            xValue(ni) = ni
            yValue(ni) = EarthPressure.Soil_EST_DR_Sand_Nspt(xValue(ni))
        Next

        ' Adds a new curve on each call; the value constructor calls this once per form.
        CurvePicker.addCurve(New correlationControl.GraphCurve("Dr - N60", System.Drawing.Color.Red, xValue, yValue))
        CurvePicker.Invalidate()

    End Sub

    Private Sub InitFormLocale()

        'translate
        Call FormLocalizer.InitFormLocale(Me)

    End Sub

End Class
