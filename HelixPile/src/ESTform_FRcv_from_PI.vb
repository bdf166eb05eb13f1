''' <summary>
''' Modal dialog that lets the user pick a PI index and an FRcv value, either by typing them or by
''' clicking a point on a chart of three correlation curves. The value constructor fills the text
''' boxes, draws the curves, then blocks in ShowDialog until Accept or Exit hides the form, so
''' callers read FRcv, PIindex and Result once New returns. Clicks on the chart copy the selected
''' point into both fields and text boxes, and the Validating handlers reject FRcv entries outside
''' the limits set by NumericConstants. Accept parses both boxes and sets myChange, which the
''' constructor turns into Result after the dialog ends.
''' </summary>
Public Class ESTform_FRcv_from_PI

    Public FRcv As Double
    Public PIindex As Double
    Public Result As Boolean
    Private myChange As Boolean

#Region " DEBUG FORM FILL "
    ''' <summary>
    ''' Builds and localizes the form without showing it and writes its controls into the given XML
    ''' node, so no dialog runs and no values are set.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub
#End Region


    Public Sub New(ByVal MyPIindex As Double,
                   ByVal MyFRcv As Double)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        Try
            ' A chart failure is swallowed so the dialog still opens with just the text boxes.
            Call UpdateSelector(CountryLookup.GeneralInfo().UnitSystem)
        Catch ex As Exception

        End Try

        ' FRcv is raised to at least the lower limit that the Validating handlers enforce, so the
        ' box never starts with a value they would reject.
        MyFRcv = Math.Max(MyFRcv, NumericConstants.GetDouble(8))

        Try
            FRcv = MyFRcv
            PIindex = MyPIindex

        Catch ex As Exception
            FRcv = NumericConstants.GetDouble(8)
            PIindex = NumericConstants.GetDouble(8)
        End Try

        UpdateForm(PIindex, FRcv)


        ' Blocks until a button handler calls Hide; everything after this runs only once the user
        ' is done.
        Me.ShowDialog()

        ' Result changes only when Accept parsed both boxes; after Exit it keeps its default of
        ' False.
        If myChange Then
            Result = NumericConstants.GetInt(0) <> 0
        End If


    End Sub

    ''' <summary>
    ''' Rounding to NumericConstants.GetInt(2) digits happens only for display, and the Double is
    ''' converted to text implicitly; the stored fields keep full precision.
    ''' </summary>
    Private Sub UpdateForm(ByVal a As Double, ByVal b As Double)

        PiIndexTextBox.Text = Math.Round(a, NumericConstants.GetInt(2))
        FrcvTextBox.Text = Math.Round(b, NumericConstants.GetInt(2))

    End Sub

    ''' <summary>
    ''' Fills parallel arrays over integer x from NumericConstants.GetInt(1) to wn. y1 and y2 are
    ''' two polynomials in x, and y3 is their sum divided by the same constant used as the exponent.
    ''' All three share xv and are added to the picker in red, orange and blue.
    ''' </summary>
    Private Sub UpdateSelector(ByVal a As Integer)

        Try

            Dim wn As Integer = NumericConstants.GetInt(45)
            Dim xv(wn + NumericConstants.GetInt(0) - 1) As Double
            Dim y1(wn + NumericConstants.GetInt(0) - 1) As Double
            Dim y2(wn + NumericConstants.GetInt(0) - 1) As Double
            Dim y3(wn + NumericConstants.GetInt(0) - 1) As Double
            For i As Integer = NumericConstants.GetInt(1) To wn Step NumericConstants.GetInt(0)
                xv(i) = i
                y1(i) = NumericConstants.GetDouble(361) * xv(i) ^ NumericConstants.GetDouble(11) - NumericConstants.GetDouble(362) * xv(i) + NumericConstants.GetDouble(363)
                y2(i) = NumericConstants.GetDouble(364) * xv(i) ^ NumericConstants.GetDouble(11) - NumericConstants.GetDouble(365) * xv(i) + NumericConstants.GetDouble(366)
                y3(i) = (y1(i) + y2(i)) / NumericConstants.GetDouble(11)
            Next

            Dim sname As String
            sname = StringResources.Decode("", 60611)
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(sname, Drawing.Color.Red, xv, y1))

            sname = StringResources.Decode("", 57952)
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(sname, Drawing.Color.Orange, xv, y2))

            sname = StringResources.Decode("", 62670)
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(sname, Drawing.Color.Blue, xv, y3))

            CorrelationPicker.SymbolSize = NumericConstants.GetInt(16)
            CorrelationPicker.Invalidate()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same work as the Click handler: copies the selected chart point into both fields, rounded to
    ''' NumericConstants.GetInt(3) digits, and refreshes the boxes.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal a As Object, ByVal b As EventArgs, ByVal c As ZedGraph.PointD)

        PIindex = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(3))
        FRcv = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(3))

        Try
            UpdateForm(PIindex, FRcv)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Double-click only reports the selected coordinates in a message box and leaves the fields
    ''' unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(sender As Object, e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim x As Double = CorrelationPicker.SelectedXValue
            Dim y As Double = CorrelationPicker.SelectedYValue
            MessageBox.Show(x + StringResources.Decode("", 62114) + y, StringResources.Decode("", 58192))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CorrelationPicker.Click

        PIindex = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(3))
        FRcv = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(3))

        Try
            UpdateForm(PIindex, FRcv)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' FRcv is assigned before PIindex is parsed, so bad PI text leaves the new FRcv in place but
    ''' myChange unset.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal a As Object, ByVal b As EventArgs) Handles AcceptButton.Click

        Try
            FRcv = CDbl(FrcvTextBox.Text)
            PIindex = CDbl(PiIndexTextBox.Text)
            'close form 
            myChange = NumericConstants.GetInt(0) <> 0
        Catch ex As Exception

        End Try

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Hides without touching myChange, so the constructor leaves Result unchanged.
    ''' </summary>
    Private Sub BTN_EXIT_Click(ByVal a As Object, ByVal b As EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    Private Sub TXT_PIindex_Validated(ByVal a As Object, ByVal b As EventArgs) Handles PiIndexTextBox.Validated

        ErrorNotifier.SetError(a, "")
        ' The text property is read late-bound, and the string is converted to Double implicitly
        ' on assignment; bad text throws and leaves PIindex as it was.
        Dim s As String = CallByName(a, StringResources.Decode("", 60135), CallType.Get)
        Try
            PIindex = s
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_qS_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FrcvTextBox.Validated

        ErrorNotifier.SetError(a, "")
        Dim s As String = CallByName(a, StringResources.Decode("", 62846), CallType.Get)

        Try
            FRcv = s
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box until the entry passes; the error icon shows the
    ''' exception message.
    ''' </summary>
    Private Sub TXT_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FrcvTextBox.Validating
        Dim S As Double
        Try
            UnitConversions.ValidateNumber(sender)
            S = CallByName(sender, StringResources.Decode("", 63619), CallType.Get)
            If S < NumericConstants.GetDouble(8) Then
                Throw New Exception(StringResources.Decode("", 59933))
            End If

        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorNotifier.SetError(sender, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Also handles FrcvTextBox.Validating, so both checks run on each edit; this one also enforces
    ''' the upper limit NumericConstants.GetDouble(88).
    ''' </summary>
    Private Sub TXT_PAR_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FrcvTextBox.Validating
        Dim s As Double

        Try
            UnitConversions.ValidateNumber(sender)
            s = CallByName(sender, StringResources.Decode("", 60335), CallType.Get)
            If s < NumericConstants.GetDouble(8) Then
                Throw New Exception(StringResources.Decode("", 58636))
            ElseIf s > NumericConstants.GetDouble(88) Then
                Throw New Exception(StringResources.Decode("", 58286))
            End If
        Catch ex As Exception
            e.Cancel = NumericConstants.GetInt(0) <> 0
            ErrorNotifier.SetError(sender, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to FormLocalizer so both constructors localize the form the same way.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

End Class
