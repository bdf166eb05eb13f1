' A modal dialog lets the user pick a Dx value and an R value, either by clicking a point on a
' chart of three straight-line curves or by typing into text boxes. The value-taking constructor
' builds the chart, fills the boxes, shows itself modally and blocks until Accept or Exit hides
' it. The caller then reads the public fields. The click, validation and accept handlers all write
' those shared fields, and Result becomes True only after Accept has parsed every box.
Imports ZedGraph
Imports correlationControl
Imports System.ComponentModel

Public Class EST_DxPermissibleEC8_EQ
    ''' <summary>
    ''' Only builds the form and registers its controls with the localizer; it does not fill the
    ''' fields or show the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

        InitFormLocale()

        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public DX As Double
    Public MyR As Double
    Public MySS As Double
    Public MyST As Double
    Public MyAbase As Double
    Public MyIMP As Double
    Public Result As Boolean
    Private changeApplied As Boolean

    Sub New(ByVal DX1 As Double, ByVal MyR1 As Double, ByVal MySS1 As Double, ByVal MyST1 As Double,
            ByVal MyAbase1 As Double, ByVal MyIMP1 As Double)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        InitFormLocale()

        ' The unit string is appended to the existing Y axis title in square brackets.
        Me.UnitLabel.Text = CountryLookup.Project3D.GeneralInfo.Panel
        Me.CorrelationPicker.YAxisTitle += " [" & CountryLookup.Project3D.GeneralInfo.Panel & "]"

        ' Errors while building the curves are swallowed, so the dialog still opens, possibly with
        ' an empty chart.
        Try
            Me.UpdateSelector(CountryLookup.Project3D.GeneralInfo.UnitSystem)
        Catch ex As Exception

        End Try

        Try
            DX = DX1
            MyR = MyR1
            MySS = MySS1
            MyST = MyST1
            MyAbase = MyAbase1
            MyIMP = MyIMP1
        Catch ex As Exception
            DX = 8
            MyR = 9
            MySS = 9
            MyST = 9
            MyAbase = MyAbase1
            MyIMP = 9
        End Try

        ' Dx and R are written to their boxes by UpdateForm, so only these four boxes are filled
        ' here, each rounded to three decimals.
        Me.AbaseTextBox.Text = Math.Round(MyAbase, 3)
        Me.SsTextBox.Text = Math.Round(MySS, 3)
        Me.StTextBox.Text = Math.Round(MyST, 3)
        Me.ImpTextBox.Text = Math.Round(MyIMP, 3)

        Me.UpdateForm(Me.DX, Me.MyR)

        ' Blocks until a button handler calls Hide, so the code after it runs only once the user
        ' has finished.
        Me.ShowDialog()

        ' Result is never reset to False here, so it keeps any earlier True value.
        If changeApplied = True Then
            Result = True
        End If

    End Sub

    Private Sub UpdateForm(dxValue As Double, rValue As Double)

        Me.RTextBox.Text = Math.Round(rValue, 3)
        Me.DxTextBox.Text = Math.Round(dxValue, 3)

    End Sub
    Private Sub UpdateSelector(unitSystem As Integer)
        Try
            Dim p As Integer
            ' Unit system 2 keeps 85; any other system scales it by the ratio of the Dx entries at
            ' index unitSystem-1 and index 1 of MaterialTable.
            Dim s2 As Double = 85.0#
            s2 = 85.0#
            If Not (unitSystem = 2) Then
                s2 *= UnitConversions.MaterialTable(unitSystem - 1).Dx / UnitConversions.MaterialTable(1).Dx
            End If

            Dim n As Integer = 54
            Dim x(n) As Double
            Dim Ordinate(n) As Double
            Dim Ordinate1(n) As Double
            Dim Ordinate2(n) As Double

            ' x steps by 0.003, giving 55 points from 0 to 0.162. Each curve is a line through the
            ' origin whose slope is a fixed coefficient divided by s2.
            For p = 0 To n
                Dim i1 As Double = p * (0.005 * 60 / 100)
                x(p) = i1
                Ordinate(p) = 75 / 100 * 155 / 196 * x(p) / s2
                Ordinate1(p) = 1 / 100 * 310 / 196 * x(p) / s2
                Ordinate2(p) = 1 / 100 * 220 / 196 * x(p) / s2
            Next

            Dim tit As String
            tit = "R=20"

            ' The order in which curves are added sets their index in cmbCurves, which the click
            ' handler turns into R.
            Me.CorrelationPicker.addCurve(New GraphCurve(tit, Color.Black, x, Ordinate))
            tit = "R=50"
            Me.CorrelationPicker.addCurve(New GraphCurve(tit, Color.OrangeRed, x, Ordinate1))
            tit = "R=70"
            Me.CorrelationPicker.addCurve(New GraphCurve(tit, Color.Orange, x, Ordinate2))
            Me.CorrelationPicker.SymbolSize = 5

            Me.CorrelationPicker.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal sender As Object, ByVal e As EventArgs, ByVal value As PointD)
    End Sub

    Private Sub CorrelationValuePicker1_Click(sender As Object, e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            ' Shows the selected coordinates in a message box and changes no field.
            Dim valueX As Double = Me.CorrelationPicker.SelectedXValue
            Dim valueY As Double = Me.CorrelationPicker.SelectedYValue
            MessageBox.Show(valueX & " ; " & valueY, "CorrelationValuePicker1.SelectedXValue")
        Catch ex As Exception

        End Try
    End Sub


    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CorrelationPicker.Click
        ' The point's X divided by MySS*MyST*MyIMP gives Abase, and its Y becomes DX. For example,
        ' X 0.12 with SS 1.2, ST 1 and IMP 1 gives Abase 0.1.
        Dim temp1 As Double = Math.Round(Me.CorrelationPicker.SelectedXValue, 3)
        DX = Math.Round(Me.CorrelationPicker.SelectedYValue, 3)
        Dim curveIndex As Integer = Me.CorrelationPicker.cmbCurves.SelectedIndex

        ' Curve index 0, 1 and 2 give R = 9, 26 and 43.
        MyR = 9 + curveIndex * 17

        Try
            Me.RTextBox.Text = MyR
            MyAbase = temp1 / (MySS * MyST * MyIMP)
            Me.AbaseTextBox.Text = Math.Round(MyAbase, 3)

            UpdateForm(DX, MyR)
        Catch ex As Exception
        End Try


    End Sub

    Private Sub BTN_Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            ' If a parse fails, the fields assigned before it keep their new values, changeApplied
            ' stays False and the form still hides.
            MyR = CDbl(Me.RTextBox.Text)
            DX = CDbl(Me.DxTextBox.Text)
            MyAbase = CDbl(Me.AbaseTextBox.Text)
            changeApplied = True
        Catch ex As Exception
        End Try
        Me.Hide()
    End Sub

    Private Sub BTN_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    Private Sub TXT_Dx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DxTextBox.Validated
        ' Clears any earlier error, then recomputes R from the new Dx, the Abase box and the
        ' stored SS, ST, IMP and unit system.
        Me.ValidationErrors.SetError(sender, "")
        Dim tempo As String = sender.Text
        Try
            DX = CDbl(tempo)
            MyAbase = CDbl(Me.AbaseTextBox.Text)
            MyR = SeismicCalculations.EquilibriumSolver.R_SeismicFromDallow(DX, MySS, MyAbase, CountryLookup.Project3D.GeneralInfo.UnitSystem, MyST, MyIMP)

            Me.RTextBox.Text = Math.Round(MyR, 3)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub TXT_R_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTextBox.Validated
        ' Stores R only; Dx and Abase are not recomputed from it.
        Me.ValidationErrors.SetError(sender, "")
        Dim tempo As String = sender.Text
        Try
            MyR = CDbl(tempo)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
           Handles DxTextBox.Validating, AbaseTextBox.Validating
        ' Setting Cancel keeps focus in the box while the error provider shows the message. The
        ' lower limit of 8 applies to both the Dx and the Abase boxes.
        Try
            UnitConversions.ValidateNumber(sender)
            If sender.Text < 8 Then Throw New Exception("Please insert a number Dallow > 8 m")
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_R_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
         Handles RTextBox.Validating
        Try
            UnitConversions.ValidateNumber(sender)
            If sender.Text < 9 Then Throw New Exception("Please insert a number R > 9 ")
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same X/Y mapping as the chart click but keeps the current R.
    ''' </summary>
    Public Sub OnChangeCorrelationValue()

        Dim DX1 As Double = System.Math.Round(CorrelationPicker.SelectedXValue, 3)
        DX = System.Math.Round(CorrelationPicker.SelectedYValue, 3)

        Try
            MyAbase = DX1 / (MySS * MyST * MyIMP)
            Me.AbaseTextBox.Text = System.Math.Round(MyAbase, 3)
            UpdateForm(DX, Me.MyR)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub InitFormLocale()

        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
