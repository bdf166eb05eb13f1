' A modal dialog for choosing a DR value and an Eload value, either by typing them into two text
' boxes or by clicking a point on a chart that plots two curves against D. The value constructor
' draws the curves (UpdateSelector), raises Eload to a floor, writes both values into the text
' boxes (UpdateForm), then blocks in ShowDialog until Accept or Exit hides the form. While the
' form is open, chart clicks and text box events keep overwriting the public Eload and DR fields.
' Accept parses both text boxes back into those fields. The caller reads Eload, DR and Result once
' the constructor returns.
Imports System.ComponentModel
Imports System.Xml
Imports ZedGraph
Imports correlationControl


Public Class ESTform_EloadomDR


    ''' <summary>
    ''' Public results read by the caller after the blocking constructor returns; chart clicks, text
    ''' box events and Accept all overwrite Eload and DR.
    ''' </summary>
    Public Eload As Double, DR As Double, Result As Boolean
    ''' <summary>
    ''' Set to False only by Accept, and only after both text boxes parse; when it is True after the
    ''' dialog closes, Result is forced to False.
    ''' </summary>
    Private bCancel As Boolean


    ''' <summary>
    ''' Builds and localizes the form and registers its controls under node in xDoc, without
    ''' plotting curves or showing the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As XmlDocument, ByRef node As XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Me.InitFormLocale()

        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub


    Public Sub New(ByVal MyDR As Double, ByVal MyEload As Double)

        ' Required by the Windows Form Designer
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.InitFormLocale()
        Me.LabelUnitSuffix.Text = CountryLookup.GeneralInfo().uL
        Me.CorrelationPicker.YAxisTitle &= "energy (" & CountryLookup.GeneralInfo().uL & ")"
        ' Any error while building the curves is swallowed, so the dialog still opens, with an
        ' empty chart.
        Try
            UpdateSelector(CountryLookup.GeneralInfo().UnitSystem)
        Catch ex As Exception

        End Try

        ' Raises Eload to at least GetDouble(8), the same lower bound the EloadTextBox validators
        ' enforce.
        MyEload = Math.Max(MyEload, NumericConstants.GetDouble(8))

        Try
            Eload = MyEload
            DR = MyDR
        Catch ex As Exception
            Eload = NumericConstants.GetDouble(8)
            DR = NumericConstants.GetDouble(8)
        End Try

        UpdateForm(DR, Eload)

        ' Blocks until Accept or Exit calls Hide, so the code after this line runs only once the
        ' user has finished.
        Me.ShowDialog()

        If bCancel Then Result = False

    End Sub

    ''' <summary>
    ''' Rounds both values to GetInt(2) decimal places and converts them to text using the current
    ''' culture.
    ''' </summary>
    Private Sub UpdateForm(ByVal drValue As Double, ByVal eloadValue As Double)


        Me.DrTextBox.Text = Math.Round(drValue, NumericConstants.GetInt(2))
        Me.EloadTextBox.Text = Math.Round(eloadValue, NumericConstants.GetInt(2))


    End Sub

    ''' <summary>
    ''' Fills D from GetInt(1) to np with each index plus an offset. Eload is built from two linear
    ''' pieces split at D = GetDouble(317); maxD is built from three pieces split at GetDouble(325)
    ''' and GetDouble(317). For unit systems other than GetInt(3), both curves are scaled by a ratio
    ''' of MaterialTable SectionModulus values, and np changes.
    ''' </summary>
    Private Sub UpdateSelector(ByVal unitSystem As Integer)

        Try

            Dim np As Integer = NumericConstants.GetInt(350)
            Dim D As Double() = Nothing
            Dim Eload As Double() = Nothing
            Dim maxD As Double() = Nothing
            Dim gName As String
            Dim ff As Double = NumericConstants.GetDouble(9)

            If unitSystem <> NumericConstants.GetInt(3) Then
                ff *= UnitConversions.MaterialTable(NumericConstants.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(unitSystem - NumericConstants.GetInt(0)).SectionModulus
                np = NumericConstants.GetInt(362)
            End If

            ' Elements below index GetInt(1) are never assigned, so they keep the zero default
            ' given by ReDim.
            ReDim D(0 To np), Eload(0 To np), maxD(0 To np)

            For i As Integer = NumericConstants.GetInt(1) To np

                D(i) = i + NumericConstants.GetInt(26)

                If D(i) <= NumericConstants.GetDouble(317) Then
                    Eload(i) = (NumericConstants.GetDouble(195) + NumericConstants.GetDouble(87) * (D(i) - NumericConstants.GetDouble(96)) / NumericConstants.GetDouble(87)) * NumericConstants.GetDouble(86)
                Else
                    Eload(i) = (NumericConstants.GetDouble(324) + NumericConstants.GetDouble(88) * (D(i) - NumericConstants.GetDouble(317)) / NumericConstants.GetDouble(316)) * NumericConstants.GetDouble(86)
                End If

                If D(i) <= NumericConstants.GetDouble(325) Then
                    maxD(i) = (NumericConstants.GetDouble(98) + NumericConstants.GetDouble(195) * (D(i) - NumericConstants.GetDouble(96)) / NumericConstants.GetDouble(326)) * NumericConstants.GetDouble(86)
                ElseIf D(i) > NumericConstants.GetDouble(325) And If(Not (D(i) <= NumericConstants.GetDouble(317)), 1, 0) = NumericConstants.GetInt(1) Then
                    maxD(i) = (NumericConstants.GetDouble(198) + NumericConstants.GetDouble(98) * (D(i) - NumericConstants.GetDouble(325)) / NumericConstants.GetDouble(327)) * NumericConstants.GetDouble(86)
                Else
                    maxD(i) = (NumericConstants.GetDouble(91) + NumericConstants.GetDouble(87) * (D(i) - NumericConstants.GetDouble(317)) / NumericConstants.GetDouble(316)) * NumericConstants.GetDouble(86)
                End If

                ' Scaling is applied after the piece has been chosen, so the breakpoints stay in D
                ' units while only the Y values change.
                Eload(i) *= ff
                maxD(i) *= ff

                Eload(i) = Math.Round(Eload(i), NumericConstants.GetInt(3))
                maxD(i) = Math.Round(maxD(i), NumericConstants.GetInt(3))

            Next

            gName = "Energy consumed"
            ' Both curves share the same D array as their X values.
            CorrelationPicker.addCurve(New GraphCurve(gName, Color.Red, D, Eload))

            gName = "Max.drop"
            CorrelationPicker.addCurve(New GraphCurve(gName, Color.OrangeRed, D, maxD))

            CorrelationPicker.SymbolSize = NumericConstants.GetInt(16)
            CorrelationPicker.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the picker's selected X into DR and its selected Y into Eload, each rounded, then
    ''' refreshes the text boxes.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As EventArgs, ByVal p As PointD)

        DR = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(2))
        Eload = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(2))

        Try
            UpdateForm(DR, Eload)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Double-click only reports the raw, unrounded selected coordinates; it leaves DR and Eload
    ''' unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try

            Dim x, y As Double
            x = CorrelationPicker.SelectedXValue
            y = CorrelationPicker.SelectedYValue
            MessageBox.Show(x & ", " & y, "Coordinates of selected point")

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CorrelationValuePicker1_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles CorrelationPicker.Click

        DR = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(2))
        Eload = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(2))

        Try
            UpdateForm(DR, Eload)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Eload is parsed before DR, so if DR fails to parse, Eload is already updated and bCancel is
    ''' unchanged; the form hides either way.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try

            Me.Eload = CDbl(EloadTextBox.Text)
            DR = CDbl(DrTextBox.Text)
            bCancel = False

        Catch ex As Exception

        End Try
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Hides the form without resetting anything, so the values last set by chart clicks or text
    ''' box events stay in Eload and DR.
    ''' </summary>
    Private Sub BTN_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clears any shown error, parses DR, then asks UnitConversions to derive the matching value
    ''' from the picker into EloadTextBox. If parsing fails, DR keeps its old value and the helper
    ''' is not called.
    ''' </summary>
    Private Sub TXT_DR_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrTextBox.Validated
        Me.Validator.SetError(DirectCast(sender, Control), "")

        Dim [aS] As String = sender.text


        Try
            DR = CDbl([aS])
            UnitConversions.InterpolateValuesFromCorrelationControl(Me.CorrelationPicker, DR, Me.Eload, Me.EloadTextBox, NumericConstants.GetInt(2))

        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_DR_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DrTextBox.KeyDown
        Me.Validator.SetError(DirectCast(sender, Control), "")
        ' Only the key matching GetInt(24) triggers the same parse and interpolation as
        ' validation, so that key updates the values without leaving the field.
        If e.KeyValue = NumericConstants.GetInt(24) Then
            Dim [aS] As String = sender.text
            Try
                DR = CDbl([aS])

                UnitConversions.InterpolateValuesFromCorrelationControl(Me.CorrelationPicker, DR, Me.Eload, Me.EloadTextBox, NumericConstants.GetInt(2))

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' If the text cannot be parsed, Eload keeps its previous value.
    ''' </summary>
    Private Sub TXT_qS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EloadTextBox.Validated
        Me.Validator.SetError(DirectCast(sender, Control), "")

        Dim [aS] As String = sender.text

        Try
            Eload = CDbl([aS])
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any failure is shown through Validator next to the text box, and focus is still allowed to
    ''' leave the field.
    ''' </summary>
    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EloadTextBox.Validating
        Try

            UnitConversions.ValidateNumber(sender)
            If CDbl(sender.text) < NumericConstants.GetDouble(8) Then Throw New Exception("Value must be > " & NumericConstants.GetDouble(8))

        Catch ex As Exception
            e.Cancel = False
            Me.Validator.SetError(sender, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Adds an upper bound of GetDouble(88) on top of the lower bound GetDouble(8).
    ''' </summary>
    Private Sub TXT_PAR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EloadTextBox.Validating
        Try
            UnitConversions.ValidateNumber(sender)
            Dim R As Double = (sender.text)
            If R < NumericConstants.GetDouble(8) Then Throw New Exception("R must be > " & NumericConstants.GetDouble(8))
            If R > NumericConstants.GetDouble(88) Then Throw New Exception("R must be < " & NumericConstants.GetDouble(88))
        Catch ex As Exception
            e.Cancel = False
            Me.Validator.SetError(DirectCast(sender, Control), ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Called by both constructors right after InitializeComponent, before any text is set.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)

    End Sub




End Class
