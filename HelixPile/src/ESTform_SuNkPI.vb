' Dialog for choosing the cone factor Nk and a plasticity index, either from three linear
' correlation curves or by typing them, and for deriving undrained shear strength from vertical
' stress, cone resistance and Nk through EarthPressure.Soil_EST_Su_qCNK. The value constructor
' draws the curves, loads the starting values into the text boxes, then shows itself modally, so
' the caller reads the public fields once the constructor returns. Clicking the chart, or
' validating the Nk, qc or vertical stress box, updates the fields and refreshes every box through
' UpdateForm. Only the Accept button sets the flag behind Result, and both buttons just hide the
' form, which ends ShowDialog.
Imports System.Xml
Imports ZedGraph
Imports correlationControl
Imports System.ComponentModel
Public Class ESTform_SuNkPI

    Public ConeFactorNk As Double
    Public ConeResistance As Double
    Public PIindex As Double
    Public UndrainedShearStrength As Double
    Public VerticalStress As Double
    ''' <summary>
    ''' True only when the dialog was closed with Accept and both the Nk and PI boxes parsed as
    ''' numbers; it stays False after Exit.
    ''' </summary>
    Public Result As Boolean
#Region "Initialize"
    ''' <summary>
    ''' Localization constructor: it registers the form's controls in the given XML node and never
    ''' loads values or shows the dialog.
    ''' </summary>
    Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        MyBase.New()
        InitializeComponent() 'Necessary information for designer
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Sub New(ByVal MyPIindex As Double, ByVal MyNk As Double, ByVal MySU As Double,
            ByVal MySVT As Double, ByVal MyqC As Double)
        MyBase.New()
        InitializeComponent() 'Necessary information for designer
        InitFormLocale()
        Try
            ' The curves are drawn before any values are loaded, and a failure while drawing is
            ' swallowed so the dialog still opens.
            Call UpdateSelector(CountryLookup.GeneralInfo.UnitSystem)
        Catch ex As Exception
        End Try
        ' Nk is raised to at least 8 before it is stored, matching the lower bound in the Nk box's
        ' Validating check; for example 5 becomes 8, while 12 stays 12.
        MyNk = Math.Max(MyNk, 8)
        Try
            ConeFactorNk = MyNk
            PIindex = MyPIindex
            UndrainedShearStrength = MySU
            VerticalStress = MySVT
            ConeResistance = MyqC
        Catch ex As Exception
            ConeFactorNk = 8
            PIindex = 8
        End Try
        Me.UnitLabelOne.Text = CountryLookup.GeneralInfo.c
        Me.UnitLabelTwo.Text = CountryLookup.GeneralInfo.c
        Me.UnitLabelThree.Text = CountryLookup.GeneralInfo.c
        Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        ' Blocks until Accept or Exit calls Hide, so Result is set only after the user has
        ' finished with the form.
        ShowDialog()
        If Aceptado Then Result = True
    End Sub
    ''' <summary>
    ''' Parameter order is PI, Nk, Su, qc, vertical stress, so callers must pass cone resistance
    ''' fourth and vertical stress fifth. Every box shows its value rounded to two decimals.
    ''' </summary>
    Private Sub UpdateForm(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double)
        PlasticityIndexTextBox.Text = Math.Round(a, 2)
        NkTextBox.Text = Math.Round(b, 2)
        SuTextBox.Text = Math.Round(c, 2)
        SvtTextBox.Text = Math.Round(e, 2)
        QcTextBox.Text = Math.Round(d, 2)
    End Sub
    Private Sub UpdateSelector(ByVal a As Integer)
        Try
            ' t = 288 gives arrays of 289 points, with PI running from 15 (i = 0) to 303 (i =
            ' 288).
            Dim t As Integer = 288
            Dim PI(t) As Double
            Dim Nk(t) As Double
            Dim Nk7(t) As Double
            Dim Nk8(t) As Double
            Dim i As Integer

            For i = 0 To t
                PI(i) = 15 + (i)
                ' All three series share the same slope in PI and differ only in their leading
                ' constant; at i = 0 the PI term is zero, so each curve starts exactly at that
                ' constant.
                Nk(i) = 374 - 375 * (PI(i) - 15) / (376)
                Nk7(i) = 377 - 375 * (PI(i) - 15) / (376)
                Nk8(i) = 113 - 375 * (PI(i) - 15) / (376)
            Next
            Dim serie As String
            serie = "Nk' 60-->7.5"
            CorrelationPicker.addCurve((New GraphCurve(serie, Color.Red, PI, Nk)))
            serie = "Nk' 7>"
            CorrelationPicker.addCurve((New GraphCurve(serie, Color.Orange, PI, Nk7)))
            serie = "Nk' 8<"
            CorrelationPicker.addCurve((New GraphCurve(serie, Color.Blue, PI, Nk8)))
            CorrelationPicker.SymbolSize = 16
            CorrelationPicker.Invalidate()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' PI and Nk come from the picker's selected X and Y, rounded to three decimals, before the Try
    ''' block, so they change even if parsing the vertical stress or qc box fails and Su is then
    ''' left unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal a As Object, ByVal b As System.EventArgs, ByVal c As ZedGraph.PointD)

        PIindex = Math.Round(CorrelationPicker.SelectedXValue, 3)
        ConeFactorNk = Math.Round(CorrelationPicker.SelectedYValue, 3)

        Try
            VerticalStress = CDbl(SvtTextBox.Text)
            ConeResistance = CDbl(QcTextBox.Text)
            UndrainedShearStrength = Math.Round(EarthPressure.Soil_EST_Su_qCNK(VerticalStress, ConeFactorNk, ConeResistance), 2)
            Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Double-click only shows the selected X and Y values in a message box and changes no fields.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim value As Double = CorrelationPicker.SelectedXValue
            Dim key As Double = CorrelationPicker.SelectedYValue
            MessageBox.Show(value & " , " & key, "Select Point")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A single click does the same work as the select-point handler: PI and Nk are taken from the
    ''' selected point, then Su is recomputed from the current vertical stress and qc boxes and all
    ''' boxes are refreshed.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(ByVal a As Object, ByVal b As System.EventArgs) Handles CorrelationPicker.Click
        PIindex = Math.Round(CorrelationPicker.SelectedXValue, 3)
        ConeFactorNk = Math.Round(CorrelationPicker.SelectedYValue, 3)
        Try
            VerticalStress = CDbl(SvtTextBox.Text)
            ConeResistance = CDbl(QcTextBox.Text)
            UndrainedShearStrength = Math.Round(EarthPressure.Soil_EST_Su_qCNK(VerticalStress, ConeFactorNk, ConeResistance), 2)
            Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Aceptado becomes True only if both boxes parse; the form is hidden either way, which returns
    ''' control to the constructor after ShowDialog.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles AcceptButton.Click
        Try
            ConeFactorNk = CDbl(NkTextBox.Text)
            PIindex = CDbl(PlasticityIndexTextBox.Text)
            Aceptado = True
        Catch ex As Exception
        End Try
        Hide()
    End Sub
    Private Sub BTN_EXIT_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles ExitButton.Click
        Hide()
    End Sub
    ''' <summary>
    ''' Written only by the Accept handler and read once after ShowDialog to set Result.
    ''' </summary>
    Dim Aceptado As Boolean
    ''' <summary>
    ''' Stores the typed PI without recalculating Su, because PI does not enter the Su formula.
    ''' </summary>
    Private Sub TXT_PIindex_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles PlasticityIndexTextBox.Validated
        ValidationErrorProvider.SetError(a, "")
        Dim CValue As String = a.Text
        Try
            PIindex = CDbl(CValue)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Accepts values from 2 to 20 inclusive. On failure, Cancel keeps the focus in the box and the
    ''' error provider shows the message.
    ''' </summary>
    Private Sub TXT_PI_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles PlasticityIndexTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            Dim v As Double = CDbl(a.Text)
            If v < 2.0 Then Throw New Exception("cannot be less than 2")
            If v > 20 Then Throw New Exception("must be less than 20")
        Catch ex As Exception
            b.Cancel = True
            ValidationErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A new Nk recomputes Su from the stored vertical stress and cone resistance, and all boxes
    ''' are rewritten through UpdateForm.
    ''' </summary>
    Private Sub TXT_Nk_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles NkTextBox.Validated
        ValidationErrorProvider.SetError(a, "")
        Dim CValue As String = a.Text
        Try
            ConeFactorNk = CDbl(CValue)
            UndrainedShearStrength = EarthPressure.Soil_EST_Su_qCNK(VerticalStress, ConeFactorNk, ConeResistance)
            Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Accepts Nk from 8 to 113 inclusive; 113 passes and 113.5 is rejected.
    ''' </summary>
    Private Sub TXT_Nk_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles NkTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            Dim v As Double = CDbl(a.Text)
            If v < 8.0 Then Throw New Exception("cannot be less than 8")
            If v > 113.0 Then Throw New Exception("must be less than 113")
        Catch ex As Exception
            b.Cancel = True
            ValidationErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A new cone resistance triggers the same Su recalculation and refresh as a new Nk.
    ''' </summary>
    Private Sub TXT_Qc_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles QcTextBox.Validated
        ValidationErrorProvider.SetError(a, "")
        Dim CValue As String = a.Text
        Try
            ConeResistance = CDbl(CValue)
            UndrainedShearStrength = EarthPressure.Soil_EST_Su_qCNK(VerticalStress, ConeFactorNk, ConeResistance)
            Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_QC_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles QcTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            ' Only a lower bound of 8 is checked; there is no upper limit.
            If CDbl(a.Text) < 8 Then Throw New Exception("cannot be less than 8")
        Catch ex As Exception
            b.Cancel = True
            ValidationErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXT_SVT_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles SvtTextBox.Validated
        ValidationErrorProvider.SetError(a, "")
        Dim CValue As String = a.Text
        Try
            ' The vertical stress is stored first so that the Su call that follows uses the new
            ' value.
            VerticalStress = CDbl(CValue)
            UndrainedShearStrength = EarthPressure.Soil_EST_Su_qCNK(VerticalStress, ConeFactorNk, ConeResistance)
            Call UpdateForm(PIindex, ConeFactorNk, UndrainedShearStrength, ConeResistance, VerticalStress)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_SVT_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles SvtTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            If CDbl(a.Text) < 8 Then Throw New Exception("cannot be less than 8")
        Catch ex As Exception
            b.Cancel = True
            ValidationErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A typed Su is stored as entered and is not checked against the other values; any later
    ''' change to Nk, qc or vertical stress overwrites it with a computed value.
    ''' </summary>
    Private Sub TXT_SU_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles SuTextBox.Validated
        ValidationErrorProvider.SetError(a, "")
        Dim CValue As String = a.Text
        Try
            UndrainedShearStrength = CDbl(CValue)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_SU_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles SuTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            ' Su has the same lower bound of 8 as qc and vertical stress.
            If CDbl(a.Text) < 8 Then Throw New Exception("cannot be less than 8")
        Catch ex As Exception
            b.Cancel = True
            ValidationErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
#End Region
End Class
