' A dialog lets the user choose a DR and DFR pair, either by typing them in two text boxes or by
' clicking on a plot of two piecewise-linear curves. The constructor that takes two doubles builds
' the curves, fills the text boxes and then blocks in ShowDialog. It returns only after Accept or
' Exit hides the form, so the caller reads DR, DFR and Result afterwards. Plot clicks, text-box
' validation and Accept all write into the same two public fields. The XmlDocument constructor
' only initialises the form and registers its controls with FormLocalizer; it does not plot or
' show anything.
Imports System.Xml

Public Class ESTform_FpeakFromDR_Bolton
    Public DFR As Double
    Public DR As Double
    Public Result As Boolean
    ''' <summary>
    ''' Only ever assigned False, in the Accept handler, and read once after ShowDialog returns.
    ''' </summary>
    Private accept As Boolean
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)
        ' Llamada necesaria para diseñador.
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Callers get their values back through the DR and DFR fields, because this constructor shows
    ''' the form modally.
    ''' </summary>
    Public Sub New(MyDR As Double, MyDFR As Double)

        ' Llamada necesaria para diseñador.
        InitializeComponent()
        InitFormLocale()

        ' Any failure while building the curves is swallowed, so the dialog still opens with an
        ' empty plot.
        Try
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem)
        Catch ex As Exception
        End Try
        ' The incoming DFR is raised to at least NumericConstants.GetDouble(8) before it is
        ' stored.
        MyDFR = Math.Max(MyDFR, NumericConstants.GetDouble(8))

        Try
            Me.DFR = MyDFR
            Me.DR = MyDR
        Catch ex As Exception
            Me.DFR = NumericConstants.GetDouble(8)
            Me.DR = NumericConstants.GetDouble(8)
        End Try

        ' The text boxes are filled before ShowDialog, so the user sees the starting values.
        UpdateForm(DR, DFR)
        Me.ShowDialog()
        If accept Then Me.Result = False
    End Sub
    ''' <summary>
    ''' Both values are rounded with Math.Round, which rounds halves to even, and are then converted
    ''' implicitly to text using the current culture.
    ''' </summary>
    Private Sub UpdateForm(a As Double, b As Double)

        Me.DrTextBox.Text = Math.Round(a, NumericConstants.GetInt(2))
        Me.DfrTextBox.Text = Math.Round(b, NumericConstants.GetInt(2))

    End Sub

    Private Sub UpdateSelector(a As Integer)
        Try
            Dim np As Integer = NumericConstants.GetInt(45)
            Dim xValue(0 To np + NumericConstants.GetInt(0) - 1) As Double
            Dim yValue1(0 To np + NumericConstants.GetInt(0) - 1) As Double
            Dim yValue2(0 To np + NumericConstants.GetInt(0) - 1) As Double
            Dim ni As Integer
            ' Each pass fills one x position and its y values on both curves, so both curves share
            ' the same x array.
            For ni = NumericConstants.GetInt(1) To np Step NumericConstants.GetInt(0)

                xValue(ni) = ni
                ' The single x equal to GetDouble(92) is moved onto the first breakpoint,
                ' GetDouble(358), so it takes the flat branch.
                If xValue(ni) = NumericConstants.GetDouble(92) Then xValue(ni) = NumericConstants.GetDouble(358)
                If xValue(ni) <= NumericConstants.GetDouble(358) Then
                    yValue1(ni) = NumericConstants.GetDouble(8)
                ElseIf xValue(ni) > NumericConstants.GetDouble(358) And If(Not (xValue(ni) <= NumericConstants.GetDouble(359)), 1, 0) = NumericConstants.GetInt(1) Then
                    yValue1(ni) = NumericConstants.GetDouble(15) * (xValue(ni) - NumericConstants.GetDouble(358)) / NumericConstants.GetDouble(360)
                Else
                    yValue1(ni) = NumericConstants.GetDouble(15) + NumericConstants.GetDouble(95) * (xValue(ni) - NumericConstants.GetDouble(359)) / NumericConstants.GetDouble(98)
                End If
                ' The second curve is flat up to index GetInt(42) and then rises linearly from
                ' GetDouble(97).
                If ni <= NumericConstants.GetInt(42) Then
                    yValue2(ni) = NumericConstants.GetDouble(8)
                Else
                    yValue2(ni) = NumericConstants.GetDouble(85) * (xValue(ni) - NumericConstants.GetDouble(97)) / NumericConstants.GetDouble(324)
                End If
            Next

            Dim myCurve As String = ("Peak to Critical")
            CurvePlot.addCurve(New correlationControl.GraphCurve(myCurve, System.Drawing.Color.Red, xValue, yValue1))

            myCurve = ("Critical to End")
            CurvePlot.addCurve(New correlationControl.GraphCurve(myCurve, System.Drawing.Color.OrangeRed, xValue, yValue2))
            Me.CurvePlot.SymbolSize = NumericConstants.GetInt(16)

            ' Invalidate forces a repaint so the new curves appear.
            CurvePlot.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the plot's selected point, rounded, into DR and DFR, then refreshes the text boxes.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(a As Object, b As EventArgs, c As ZedGraph.PointD)

        Me.DR = Math.Round(CurvePlot.SelectedXValue, NumericConstants.GetInt(2))
        Me.DFR = Math.Round(CurvePlot.SelectedYValue, NumericConstants.GetInt(2))
        Try
            UpdateForm(DR, DFR)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking only reports the selected coordinates in a message box and leaves DR and DFR
    ''' unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(a As Object, b As EventArgs) Handles CurvePlot.DoubleClick
        Try
            Dim xValue = Me.CurvePlot.SelectedXValue
            Dim yValue = Me.CurvePlot.SelectedYValue

            System.Windows.Forms.MessageBox.Show(xValue & " , " & yValue, "")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A single click does the same work as OnSelectPoint.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CurvePlot.Click
        Me.DR = Math.Round(CurvePlot.SelectedXValue, NumericConstants.GetInt(2))
        Me.DFR = Math.Round(CurvePlot.SelectedYValue, NumericConstants.GetInt(2))
        Try
            UpdateForm(DR, DFR)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' If either text fails to convert to Double, the exception is swallowed and the fields keep
    ''' their earlier values, but the form is hidden either way.
    ''' </summary>
    Private Sub BTN_Accept_Click(a As Object, b As EventArgs) Handles AcceptButton.Click
        Try
            Me.DFR = Me.DfrTextBox.Text
            Me.DR = Me.DrTextBox.Text
            accept = False
        Catch ex As Exception

        End Try
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Exit leaves DR and DFR at whatever clicks or validation last set.
    ''' </summary>
    Private Sub BTN_EXIT_Click(a As Object, b As EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clears any earlier error, then stores the text; text that does not convert leaves DR
    ''' unchanged.
    ''' </summary>
    Private Sub TXT_DR_Validated(a As Object, b As EventArgs) Handles DrTextBox.Validated

        Me.ErrorSource.SetError(a, "")
        Dim value As String = a.text
        Try
            Me.DR = value
        Catch ex As Exception
        End Try
    End Sub


    Private Sub TXT_qS_Validated(a As Object, b As EventArgs) Handles DfrTextBox.Validated

        Me.ErrorSource.SetError(a, "")
        Dim value As String = a.text
        Try
            Me.DFR = value
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The text is compared with zero through an implicit conversion, and the error is shown
    ''' through ErrorSource; with Cancel set to False, focus can still leave the box.
    ''' </summary>
    Private Sub TXT_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles DfrTextBox.Validating

        Try
            UnitConversions.ValidateNumber(a)
            If a.Text < 0.0R Then Throw New System.Exception("qS cannot be less than 0.0 kPa")
        Catch ex As Exception
            b.Cancel = False
            Me.ErrorSource.SetError(a, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' This handler is also attached to DfrTextBox.Validating, so both checks run on the same box:
    ''' below 0 or above 88 is flagged.
    ''' </summary>
    Private Sub TXT_PAR_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles DfrTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)

            Dim value As Double = a.text
            If value < 0.0R Then Throw New System.Exception("DR Can Not Be Neagative")
            If value > 88.0R Then Throw New System.Exception("No more than 70kPa - An Assume")
        Catch ex As Exception
            b.Cancel = False
            Me.ErrorSource.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both constructors call this before any other setup.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
