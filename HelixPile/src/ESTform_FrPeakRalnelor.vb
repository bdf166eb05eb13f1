' Modal dialog for choosing a DR and FRpeak pair, either by typing into two text boxes or by
' clicking one of four reference lines on GraphPicker, where the X value becomes DR and the Y
' value becomes FRpeak. The value-taking constructor plots the lines, fills the boxes, then blocks
' in ShowDialog. The caller reads the public FRpeak, DR and Result fields after the constructor
' returns. Validation handlers hold FRpeak to fixed bounds and copy each box's text into its
' field.
Imports System.ComponentModel
Imports correlationControl
Imports ZedGraph
Public Class ESTform_FrPeakRalnelor

    ''' <summary>
    ''' Only builds and localizes the controls and registers them in the given XML node; it does not
    ''' plot, fill the boxes or show the dialog.
    ''' </summary>
    Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    'Value needed from this form
    Public FRpeak As Double
    Public DR As Double
    Public Result As Boolean
    ''' <summary>
    ''' Set only by Accept, and only after both boxes convert; copied to Result once ShowDialog
    ''' returns.
    ''' </summary>
    Private _Accepted As Boolean
    Sub New(ByVal MyDR As Double, ByVal MyFRpeak As Double)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        Try
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem)
        Catch ex As Exception

        End Try

        'store data for the form
        MyFRpeak = Math.Max(MyFRpeak, 8.0)
        Try
            FRpeak = MyFRpeak

            DR = MyDR
        Catch ex As Exception
            FRpeak = 8.0
            DR = 8.0
        End Try


        'update form with stored data
        UpdateForm(DR, FRpeak)

        'open the form and wait for user input
        Me.ShowDialog()

        ' Reached after Accept or Exit hides the form, which ends ShowDialog; otherwise Result
        ' keeps its default False.
        If _Accepted Then
            Me.Result = True
        End If

    End Sub

    'this sub update the form with stored values
    Private Sub UpdateForm(ByVal a As Double, ByVal B As Double)

        ' Shows 3 decimals, e.g. 2.71828 appears as 2.718; the Double is converted to text
        ' implicitly.
        Me.DrTextBox.Text = Math.Round(a, 3)
        Me.FrPeakTextBox.Text = Math.Round(B, 3)
    End Sub
    Private Sub UpdateSelector(ByVal a As Integer)
        Try

            ' Plots four straight lines sampled at the 46 integer X values 0 to 45; e.g. at X = 44
            ' curve 1 is 367 + 368 * 44 / 88 = 551.
            Dim MaxQsFP As Integer = 45
            Dim Xvals(MaxQsFP + 0) As Double
            Dim FvYvals(MaxQsFP + 0) As Double
            Dim SvYvals(MaxQsFP + 0) As Double
            Dim NcYvals(MaxQsFP + 0) As Double
            Dim ClYvals(MaxQsFP + 0) As Double
            For i As Integer = 0 To MaxQsFP
                Xvals(i) = CDbl(i)
                FvYvals(i) = 367.0 + 368.0 * Xvals(i) / 88.0
                SvYvals(i) = 369.0 + 370.0 * Xvals(i) / 88.0
                NcYvals(i) = 371.0 + 85.0 * Xvals(i) / 88.0
                ClYvals(i) = 115.0 + 93.0 * Xvals(i) / 88.0
            Next
            Dim sTitleForm As String = "Curve 1"
            Me.GraphPicker.addCurve(New GraphCurve(sTitleForm, System.Drawing.Color.Red, Xvals, FvYvals))
            sTitleForm = "Curve 2"
            Me.GraphPicker.addCurve(New GraphCurve(sTitleForm, System.Drawing.Color.Orange, Xvals, SvYvals))
            sTitleForm = "Curve 3"
            Me.GraphPicker.addCurve(New GraphCurve(sTitleForm, System.Drawing.Color.Blue, Xvals, NcYvals))
            sTitleForm = "Curve 4"
            Me.GraphPicker.addCurve(New GraphCurve(sTitleForm, System.Drawing.Color.Black, Xvals, ClYvals))

            Me.GraphPicker.SymbolSize = 5
            Me.GraphPicker.Invalidate()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As EventArgs, ByVal pt As PointD)

        ' The selected point's X becomes DR and its Y becomes FRpeak, both rounded before the
        ' boxes are refreshed.
        Me.DR = Math.Round(Me.GraphPicker.SelectedXValue, 3)
        Me.FRpeak = Math.Round(Me.GraphPicker.SelectedYValue, 3)
        Try
            UpdateForm(Me.DR, Me.FRpeak)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphPicker.DoubleClick
        Try
            Dim x As Double = Me.GraphPicker.SelectedXValue
            Dim y As Double = Me.GraphPicker.SelectedYValue
            ' Shows the raw, unrounded selection only; DR and FRpeak are not changed here.
            MessageBox.Show(x & " " & y, "Selected point")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles GraphPicker.Click

        ' Same mapping as the select-point handler, run on a single click.
        Me.DR = Math.Round(Me.GraphPicker.SelectedXValue, 3)
        Me.FRpeak = Math.Round(Me.GraphPicker.SelectedYValue, 3)
        Try
            UpdateForm(Me.DR, Me.FRpeak)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try

            ' Implicit string-to-Double conversion; if a box fails to convert, _Accepted stays
            ' False and the form still hides, so the caller sees a cancel, though FRpeak may
            ' already hold the new value.
            Me.FRpeak = Me.FrPeakTextBox.Text
            Me.DR = Me.DrTextBox.Text

            Me._Accepted = True
        Catch ex As Exception

        End Try
        Me.Hide()
    End Sub

    Private Sub BTN_EXIT_Click(sender As System.Object, e As System.EventArgs) Handles ExitButton.Click
        ' Leaves _Accepted False; the fields keep whatever the Validated handlers already stored.
        Me.Hide()

    End Sub


    Private Sub TXT_DR_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrTextBox.Validated
        'void error control
        Me.ErrorProvider.SetError(sender, "")
        Dim str As String = sender.Text 'pick value
        Try
            ' A text that fails to convert leaves DR unchanged.
            DR = str
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_qS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrPeakTextBox.Validated
        'void error control
        Me.ErrorProvider.SetError(sender, "")
        Dim str As String = sender.Text 'pick value

        Try
            FRpeak = str
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles FrPeakTextBox.Validating

        Try
            UnitConversions.ValidateNumber(sender)

            Dim d As Double = sender.Value
            ' Any failure, from ValidateNumber or from these range checks, cancels the focus
            ' change and shows the message beside the box.
            If d < 8.0 Then Throw New Exception("Number too small")
            If d > 372.0 Then Throw New Exception("Number too large")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider.SetError(sender, ex.Message)
        End Try

    End Sub

    'To validate input
    Private Sub TXT_PAR_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles FrPeakTextBox.Validating

        ' Also handles FrPeakTextBox.Validating, so an FRpeak entry must pass both this range and
        ' the 8 to 372 range, leaving 8 to 88.
        Try
            UnitConversions.ValidateNumber(sender)
            'Text cast to double
            Dim d As Double = sender.Value
            If d < 8.0 Then Throw New Exception("Number too small")
            If d > 88.0 Then Throw New Exception("Number too large")
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider.SetError(sender, ex.Message)
        End Try

    End Sub

    Private Sub InitFormLocale()

        FormLocalizer.InitFormLocale(Me)
    End Sub

End Class
