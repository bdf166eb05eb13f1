' A dialog for choosing an Nspt value and an EVC value, either typed into two text boxes or picked
' as a point on a chart of five correlation curves. The three-argument constructor builds the
' curves with UpdateSelector, fills the text boxes with UpdateForm, and then blocks in ShowDialog,
' so callers read the public fields once construction returns. Chart clicks, the Validated events
' and Accept each overwrite the shared EVC and Nspt fields. Accept and Exit only hide the form,
' which ends ShowDialog.
Imports System.ComponentModel
Imports correlationControl
Imports ZedGraph

Public Class ESTform_EvcNspt
    Public EVC As Double
    Public Nspt As Double
    Public nPoisson As Double
    Public Result As Boolean
    Dim ClickOn As Boolean

    'Inizializzazione
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        ' This constructor only passes the form and node to AddControlFormToXml; it builds no
        ' chart and shows no dialog.
        Call AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByVal MyN As Double, ByVal Eload As Double, v As Double)

        InitializeComponent()

        InitFormLocale()

        InfoLabel.Text = MOD_3D_Project.GeneralInfo.Panel

        CorrelationPicker.YAxisTitle = CorrelationPicker.YAxisTitle & My.Resources.str49 & MOD_3D_Project.GeneralInfo.Panel & ")"

        Try
            ' UpdateSelector swallows its own errors, so this Try only guards the call itself.
            Call UpdateSelector(MOD_3D_Project.GeneralInfo.UnitSystem)
        Catch ex As Exception
        End Try
        Try
            EVC = Eload
            Nspt = MyN
            nPoisson = v
        Catch ex As Exception
            EVC = 0.0
            Nspt = 0.0
        End Try

        ' The boxes show both values rounded, while the fields keep the unrounded inputs until the
        ' user changes them.
        Call UpdateForm(Nspt, EVC)

        ShowDialog()

        If ClickOn = True Then
            Result = False
        End If
    End Sub

    ''' <summary>
    ''' The Double results are assigned straight to Text through implicit conversion, with a as Nspt
    ''' and b as EVC.
    ''' </summary>
    Private Sub UpdateForm(ByVal a As Double, ByVal b As Double)
        NsptTextBox.Text = Math.Round(a, NumericConstants.GetInt(2))
        EvcTextBox.Text = Math.Round(b, NumericConstants.GetInt(2))
    End Sub

    ''' <summary>
    ''' The parameter a is the unit system, passed unchanged to every correlation. Arrays declared
    ''' with (cnt) hold cnt + 1 elements, so the loop fills indices 0 through cnt inclusive.
    ''' </summary>
    Private Sub UpdateSelector(ByVal a As Integer)
        Try
            Dim cnt As Integer = NumericConstants.GetInt(45)

            Dim MyN(cnt) As Double
            Dim MyEnl(cnt) As Double
            Dim MyED_49(cnt) As Double
            Dim MyED_89_2(cnt) As Double
            Dim MyED_89_1(cnt) As Double
            Dim MyESi(cnt) As Double

            Dim i As Integer
            For i = 0 To cnt
                MyN(i) = i
                ' Each x value is the integer i, so i = 10 adds the point (10, correlation(10)) to
                ' every curve.
                Dim E As Double = i
                MyEnl(i) = EarthPressure.Soil_EST_E_RandolphNSPT(E, nPoisson, a)
                MyED_49(i) = EarthPressure.Soil_EST_E_DApollonia1970(E, a)
                MyED_89_2(i) = EarthPressure.Soil_EST_E_BowlesSandGravel1(E, a)
                MyED_89_1(i) = EarthPressure.Soil_EST_E_BowlesSandGravel2(E, a)
                MyESi(i) = EarthPressure.Soil_EST_E_BowlesSiltySand(E, a)
            Next i

            Dim MyCurve As String
            Dim Col As Color = Color.Black

            MyCurve = My.Resources.str1105

            CorrelationPicker.addCurve(New GraphCurve(MyCurve, Col, MyN, MyEnl))

            MyCurve = My.Resources.str1106
            Col = Color.Red

            CorrelationPicker.addCurve(New GraphCurve(MyCurve, Col, MyN, MyED_49))

            MyCurve = My.Resources.str1107
            Col = Color.OrangeRed

            CorrelationPicker.addCurve(New GraphCurve(MyCurve, Col, MyN, MyED_89_2))

            MyCurve = My.Resources.str1108
            Col = Color.Orange

            CorrelationPicker.addCurve(New GraphCurve(MyCurve, Col, MyN, MyED_89_1))


            MyCurve = My.Resources.str1109
            Col = Color.DarkBlue

            CorrelationPicker.addCurve(New GraphCurve(MyCurve, Col, MyN, MyESi))

            CorrelationPicker.SymbolSize = NumericConstants.GetInt(16)

            ' The chart is redrawn once, after all five curves are added. Any exception above
            ' leaves only the curves added before it.
            CorrelationPicker.Invalidate()


        Catch ex1 As Exception

        End Try

    End Sub


    Private Sub CorrelationValuePicker1_OnSelectPoint(a As Object, b As EventArgs, c As PointD)
        ' Values are rounded the same way as the single-click handler below.
        Nspt = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(2))
        EVC = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(2))

        Try
            Call UpdateForm(Nspt, EVC)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' A double-click only reports the selected point, unrounded, in a message box and leaves the
    ''' fields unchanged.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(a As Object, b As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim MyVect(1) As Double
            MyVect(0) = CorrelationPicker.SelectedXValue     'sinistra
            MyVect(1) = CorrelationPicker.SelectedYValue     'destra
            MessageBox.Show(MyVect(0) & My.Resources.str1110 & MyVect(1), My.Resources.str1100)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CorrelationValuePicker1_Click_1(a As Object, b As EventArgs) Handles CorrelationPicker.Click
        ' The selected point is rounded before it is stored, so the fields and the text boxes
        ' agree.
        Nspt = Math.Round(CorrelationPicker.SelectedXValue, NumericConstants.GetInt(2))
        EVC = Math.Round(CorrelationPicker.SelectedYValue, NumericConstants.GetInt(2))
        Try
            Call UpdateForm(Nspt, EVC)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_Accept_Click(a As Object, b As EventArgs) Handles AcceptButton.Click
        Try
            ' The text is converted to Double implicitly. If the Nspt text fails after EVC
            ' succeeded, only EVC changes, and the form still hides.
            EVC = EvcTextBox.Text
            Nspt = NsptTextBox.Text
            ClickOn = False

        Catch ex As Exception

        End Try

        Me.Hide()
    End Sub


    ''' <summary>
    ''' Exit does not undo values already stored by clicks or Validated events.
    ''' </summary>
    Private Sub BTN_EXIT_Click(a As Object, b As EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    Private Sub TXT_Nspt_Validated(sender As Object, e As EventArgs) Handles NsptTextBox.Validated
        ErrorNotifier.SetError(sender, "")
        Dim value As String = sender.Text
        Try
            ' Unparsable text leaves Nspt at its previous value.
            Nspt = CDbl(value)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub TXT_qS_Validated(sender As Object, e As EventArgs) Handles EvcTextBox.Validated
        ErrorNotifier.SetError(sender, "")
        Dim value As String = sender.Text
        Try
            EVC = CDbl(value)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_Validating(sender As Object, e As CancelEventArgs) Handles EvcTextBox.Validating, NsptTextBox.Validating
        Try
            UnitConversions.ValidateNumber(sender)
            ' A negative value is turned into an exception so that it shares the error path with
            ' non-numeric input.
            If CDbl(sender.Text) < 0 Then Throw New Exception(My.Resources.str51)
        Catch ex As Exception
            ' Because Cancel stays False, focus still leaves the box, and the Validated handler
            ' then runs and clears this error.
            e.Cancel = False
            ErrorNotifier.SetError(sender, ex.Message)
        End Try
    End Sub


    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)

    End Sub
End Class
