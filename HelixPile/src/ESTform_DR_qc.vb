' Lets the user pick a sand relative density DR from a cone resistance Qc in a modal dialog opened
' by the three-value constructor. That constructor sets unit labels and draws a mean Jamiolkowski
' Qc–DR curve for MySVE, with bands 15 below and above it. It then loads the start values into the
' text boxes and blocks in ShowDialog. Chart clicks or a typed Qc (DR recomputed from SveInput)
' change the shared DR and Qc fields, and Accept parses the boxes into them before Result is set.
Imports System.Math
Imports correlationControl

Imports ZedGraph


Public Class ESTform_DR_qC
    ''' <summary>
    ''' DR, Qc and Result are read by the caller after the constructor returns, since the dialog
    ''' runs inside it.
    ''' </summary>
    Public DR As Double
    Public Qc As Double
    Public Result As Boolean
    ''' <summary>
    ''' Set only by a successful Accept, and turned into Result once ShowDialog returns.
    ''' </summary>
    Private IsAccepted As Boolean


    ''' <summary>
    ''' Called as UpdateForm(Qc, DR), so a is Qc and b is DR, each shown to two decimals.
    ''' </summary>
    Private Sub UpdateForm(a As Double, b As Double)
        'UPDATE GUI
        Me.QcInput.Text = Math.Round(a, 2)
        Me.DrInput.Text = Math.Round(b, 2)

    End Sub
    ''' <summary>
    ''' A is the project unit system and B the value passed to the correlation; any exception leaves
    ''' the chart with whatever curves were added before it.
    ''' </summary>
    Private Sub UpdateSelector(A As Integer, B As Double)
        Try

            'OCR Jamiolkowsky1988
            Dim X As Double = 85
            Dim IMAX As Integer = 40
            If (A > 3) Then
                ' For unit systems above 3 the step is scaled by the ratio of two MaterialTable
                ' entries; systems 2 and 3 keep 85.
                X = X * (UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(A - 1).SectionModulus) 'from Kpa to tsf
                IMAX = 40
            End If
            If A = 1 Then
                ' Unit system 1 steps by 1, so x runs 1..55 instead of 85..3485 (41 × 85).
                X = 1
                IMAX = 54
            End If

            ' VB bounds are inclusive, so each array holds IMAX + 1 points.
            Dim xData(IMAX) As Double

            Dim yData1(IMAX), yData2(IMAX), yData3(IMAX) As Double
            Dim i As Integer
            For i = 0 To IMAX
                xData(i) = (i + 1) * X
                yData1(i) = EarthPressure.Soil_EST_DR_Sand_Qc_Jamiolkowski1988(xData(i), B, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                ' Band curves are the mean ±15, clamped to 0..85; the mean itself is not clamped.
                yData2(i) = yData1(i) - 15
                yData2(i) = Min(yData2(i), 85)
                yData2(i) = Max(yData2(i), 0)
                yData3(i) = yData1(i) + 15
                yData3(i) = Min(yData3(i), 85)
                yData3(i) = Max(yData3(i), 0)
            Next
            'Mean
            Dim GraphName0 As String = "Media(SPT vs DR)"
            Me.CorrelationPicker.addCurve(New GraphCurve(GraphName0, System.Drawing.Color.Black, xData, yData1))
            'Low Bound
            GraphName0 = "Limite inferiore"
            Me.CorrelationPicker.addCurve(New GraphCurve(GraphName0, System.Drawing.Color.OrangeRed, xData, yData2))
            'UP Bound
            GraphName0 = "Limite superiore"
            Me.CorrelationPicker.addCurve(New GraphCurve(GraphName0, System.Drawing.Color.Orange, xData, yData3))
            'end Jamiolkowsky
            'END SECTION


            Me.CorrelationPicker.SymbolSize = 16
            Me.CorrelationPicker.Invalidate()
        Catch ex As Exception
            'Try End
        End Try
    End Sub
    Private Sub CorrelationValuePicker1_OnSelectPoint(ByVal a As Object, ByVal b As EventArgs, c As PointD)
        ' Rounds the chart's selected point to two decimals, as the Click handler does.
        Qc = Math.Round(CorrelationPicker.SelectedXValue, 2)
        DR = Math.Round(CorrelationPicker.SelectedYValue, 2)

        Try
            UpdateForm(Qc, DR)
        Catch ex As Exception
            'Try End
        End Try
    End Sub

    ''' <summary>
    ''' Both Click and DoubleClick fire on a double-click, so the fields are copied and then the raw
    ''' unrounded point is shown.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(sender As Object, e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            Dim xX As Double = Me.CorrelationPicker.SelectedXValue
            Dim yY As Double = Me.CorrelationPicker.SelectedYValue
            System.Windows.Forms.MessageBox.Show(xX & " , " & yY, "Avviso")
        Catch ex As Exception
            'Try End
        End Try
        Return
    End Sub

    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CorrelationPicker.Click
        Qc = Math.Round(CorrelationPicker.SelectedXValue, 2)
        DR = Math.Round(CorrelationPicker.SelectedYValue, 2)
        Try
            UpdateForm(Qc, DR)
        Catch ex As Exception
            'Try End
        End Try
    End Sub
    'END GRAPH SECTION

    Private Sub BTN_Accept_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click
        Try
            ' Implicit text-to-Double conversion; a bad DR throws before IsAccepted is set,
            ' leaving the form open, while a bad Qc leaves the new DR already stored.
            DR = Me.DrInput.Text
            Qc = Me.QcInput.Text
            IsAccepted = True
            Me.Hide()
        Catch ex As Exception
            'End Try
        End Try
    End Sub
    Private Sub BTN_EXIT_Click(sender As Object, e As EventArgs) Handles ExitButton.Click
        ' Hiding a modal form ends ShowDialog, with IsAccepted still False.
        Me.Hide()
    End Sub
    Private Sub TXT_Qc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QcInput.Validated
        ' Clears any error left by TXT_Validating, which runs first.
        Me.InputErrors.SetError(sender, "")
        Dim mySending As String = sender.Text
        Try
            ' Parsed before Qc, so an unparsable SveInput leaves both Qc and DR unchanged.
            Dim mySVE As Double = Me.SveInput.Text


            Qc = mySending
            DR = EarthPressure.Soil_EST_DR_Sand_Qc_Jamiolkowski1988(Qc, mySVE, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            ' Rounded to one decimal here, while chart picks keep two.
            DR = Math.Round(DR, 1)
            Me.DrInput.Text = DR


        Catch ex As Exception
            'End Try
        End Try


    End Sub

    Private Sub TXT_Qc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles QcInput.KeyDown
        'Risposta ad un tasto premuto dall'utente
        If e.KeyValue = 24 Then ' INVIO
            Dim mySending As String = sender.Text
            Try
                Dim mySVE As Double = Me.SveInput.Text

                Qc = mySending
                DR = EarthPressure.Soil_EST_DR_Sand_Qc_Jamiolkowski1988(Qc, mySVE, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                DR = Math.Round(DR, 1)
                Me.DrInput.Text = DR


            Catch ex As Exception
                'End Try
            End Try
        End If
    End Sub

    Private Sub TXT_qS_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrInput.Validated
        Me.InputErrors.SetError(sender, "")
        Dim mySending As String = sender.Text
        Try
            ' Typing DR directly does not change Qc.
            DR = mySending

        Catch ex As Exception
            'End Try
        End Try
    End Sub
    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DrInput.Validating, QcInput.Validating
        Try
            UnitConversions.ValidateNumber(sender)
            ' Only negative values are rejected; zero passes.
            If CDbl(sender.Text) < 0 Then Throw New System.Exception("diverso da zero")
        Catch ex As Exception
            ' Cancelling keeps focus in the box until a valid number is entered.
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
            Return
        End Try

    End Sub

    Private Sub InitFormLocale()
        'INITIALIZE LANGUAGE TEXTS
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Builds the form only to write its controls into xDoc under node; it is never shown.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        Me.InitializeComponent()
        'INITIALIZE LANGUAGE TEXTS
        Me.InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(MyQC As Double, MyDR As Double, MySVE As Double)
        ' Chiamata richiesta dalla finestra di progettazione.
        Me.InitializeComponent()
        'INITIALIZE LANGUAGE TEXTS
        Me.InitFormLocale()
        Me.QcUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitName
        Me.DrUnitTwoLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitName
        Me.ResultUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.UnitName
        Me.CorrelationPicker.XAxisTitle = Me.CorrelationPicker.XAxisTitle & " [" & CountryLookup.Project3D.GeneralInfo.UnitName & "]"
        Try
            UpdateSelector(CountryLookup.Project3D.GeneralInfo.UnitSystem, MySVE)
        Catch ex As Exception

        End Try
        'Update SVE
        Dim c As Double = 18 'Ton/m3 o kN/m3 o kN/m3 o lb/ft3
        ' Every unit system other than 3 scales the value 18 by the MaterialTable ratio before it
        ' goes into ConvertedSveInput.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem <> 3 Then 'Not metric
            c = c * (UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(CountryLookup.Project3D.GeneralInfo.UnitSystem - 1).SectionModulus)
            c = Math.Round(c, 2)
        End If
        ' SveInput keeps the caller's MySVE, which the Qc handlers use.
        Me.SveInput.Text = MySVE
        Me.ConvertedSveInput.Text = c


        'Qc Qs
        Try
            DR = MyDR
            Qc = MyQC
        Catch ex As Exception
            DR = 0
            Qc = 0
        End Try
        'update Result GUI
        UpdateForm(Qc, DR)
        ' Blocks until Accept, Exit or closing the window; DR and Qc may already reflect chart
        ' picks even if not accepted.
        Me.ShowDialog()
        ' Result stays False unless Accept succeeded.
        If IsAccepted Then
            Result = True ' SALVA I RISULTATI
        End If

    End Sub

End Class
