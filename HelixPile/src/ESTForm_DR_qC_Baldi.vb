' A modal dialog for choosing a relative density (DR) and a cone resistance (qc) for sand. They
' can be picked from a chart of nine correlation curves, typed in directly, or derived from a
' typed qc. The value constructor fills the chart and text boxes, then blocks in ShowDialog until
' a handler hides the form. The caller then reads RelativeDensity, ConeResistance and Result. The
' shared err flag starts True and is cleared only by Accept with parsable text or by a
' double-click on the chart, so Result tells whether a value was confirmed.
Imports System.ComponentModel
Imports correlationControl
Imports Elegant.Ui

Public Class ESTForm_DR_qC_Baldi

#Region " Public Variables"
    Public RelativeDensity As Double
    Public ConeResistance As Double
    Public Result As Boolean
#End Region

#Region " Local Variables"
    Dim err As Boolean = True
#End Region


#Region " PUBLIC"

    ''' <summary>
    ''' Builds the form only to register its controls for translation through FormLocalizer; it
    ''' never shows the dialog, so the public fields stay at their defaults.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        'TRADUZIONE
        InitFormLocale()
        'TRADUZIONE
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByVal MyQC As Double, ByVal MyDR As Double, ByVal MySVE As Double)
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        'TRADUZIONE
        InitFormLocale()
        'TRADUZIONE

        LabelSveValue.Text = CountryLookup.GeneralInfo().c
        LabelSveUnit.Text = CountryLookup.GeneralInfo().c

        'Initialize GRAPHs
        CurvePicker.XAxisTitle += CountryLookup.GeneralInfo().c
        CurvePicker.YAxisTitle += CountryLookup.GeneralInfo().c

        'Initialize VALUEs
        Try
            UpdateSelector(CountryLookup.GeneralInfo.UnitSystem, MySVE)
        Catch ex As Exception

        End Try
        ' This value is read back as the effective vertical stress whenever qc is edited, so it
        ' must hold a number for the qc-to-DR correlation to run.
        SveTextBox.Text = MySVE


        Try
            RelativeDensity = MyDR
            ConeResistance = (MyQC)

        Catch ex As Exception
            RelativeDensity = 0
            ConeResistance = 0
        End Try
        'Initialize FORM
        UpdateForm(ConeResistance, RelativeDensity)

        ' Hide in any handler ends ShowDialog, and the form is not disposed, so the caller can
        ' still read the fields after the constructor returns.
        Me.ShowDialog()
        ' Result stays False when Exit was pressed or Accept failed to parse, since err is then
        ' still True.
        If Me.err = False Then Result = True

    End Sub

    Private Sub UpdateForm(ByVal QC As Double, ByVal DR As Double)

        QcTextBox.Text = Math.Round(QC, 2)
        DrTextBox.Text = Math.Round(DR, 2)

    End Sub

    ''' <summary>
    ''' Each call is given an unset array pair, which is then plotted as one curve. The order of
    ''' addCurve calls fixes each curve's index in cmbCurves, and the click handlers turn that index
    ''' into DR, so reordering curves changes the DR picked. An exception stops adding the remaining
    ''' curves without any message.
    ''' </summary>
    Private Sub UpdateSelector(ByVal a As Integer, ByVal Sveff As Double)

        'Initialize curves 
        Dim x1(), x2() As Double
        Dim x3(), x4() As Double
        Dim x5(), x6() As Double
        Dim x7(), x8() As Double
        Dim x9(), x10() As Double
        Dim x11(), x12() As Double
        Dim x13(), x14() As Double
        Dim x15(), x16() As Double
        Dim x17(), x18() As Double

        Try
            'Generating Data
            EarthPressure.SetBaldiDRgraphs(82, x1, x2, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(5, x3, x4, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(22, x5, x6, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(17, x7, x8, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(111, x9, x10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(2, x11, x12, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(155, x13, x14, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(247, x15, x16, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            EarthPressure.SetBaldiDRgraphs(9, x17, x18, CountryLookup.Project3D.GeneralInfo.UnitSystem)

            Dim namex As String
            namex = "σ'vm=    (σa*=0.5)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x1, x2))

            namex = "σ'vm=    (σa*=1.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x3, x4))

            namex = "σ'vm=    (σa*=2.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x5, x6))

            namex = "σ'vm=    (σa*=3.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x7, x8))

            namex = "σ'vm=    (σa*=4.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x9, x10))

            namex = "σ'vm=    (σa*=5.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x11, x12))

            namex = "σ'vm=    (σa*=6.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x13, x14))

            namex = "σ'vm=    (σa*=7.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x15, x16))

            namex = "σ'vm=    (σa*=8.0)"
            Me.CurvePicker.addCurve(New GraphCurve(namex, System.Drawing.Color.Black, x17, x18))

            Me.CurvePicker.SymbolSize = 16

            'Refresh Graphs
            Me.CurvePicker.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A double-click takes the picked point as the final answer: it sets both values, clears err
    ''' and closes the dialog.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CurvePicker.DoubleClick

        ConeResistance = Math.Round(Me.CurvePicker.SelectedXValue, 2)

        'find the ratio (we assume always constant increase)
        Dim idx As Integer
        ' If reading the index throws, idx keeps its default 0, so DR becomes 42.
        Try : idx = Me.CurvePicker.cmbCurves.SelectedIndex : Catch ex As Exception : End Try
        ' DR is derived from the curve's position, not from its data: index 0 gives 42, index 2
        ' gives 42 + 42 = 84, index 8 gives 210.
        RelativeDensity = 42 + 21 * idx

        Try
            UpdateForm(ConeResistance, RelativeDensity)
        Catch ex As Exception
        End Try

        err = False
        Hide()

    End Sub

    ''' <summary>
    ''' A single click only previews the picked values in the text boxes. It leaves err set and the
    ''' dialog open.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(ByVal a As Object, ByVal b As System.EventArgs) Handles CurvePicker.Click

        ConeResistance = Math.Round(Me.CurvePicker.SelectedXValue, 2)

        'find the ratio (we assume always constant increase)
        Dim idx As Integer
        Try : idx = Me.CurvePicker.cmbCurves.SelectedIndex : Catch ex As Exception : End Try
        RelativeDensity = 42 + 21 * idx

        Try
            UpdateForm(ConeResistance, RelativeDensity)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Converting text to Double throws on non-numeric input, which skips clearing err. The dialog
    ''' still closes, with Result left False.
    ''' </summary>
    Private Sub BTN_Accept_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles AcceptButton.Click
        Try
            RelativeDensity = DrTextBox.Text
            ConeResistance = QcTextBox.Text
            err = False
        Catch ex As Exception

        End Try
        Hide()
    End Sub

    Private Sub BTN_EXIT_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ExitButton.Click
        Hide()
    End Sub

    ''' <summary>
    ''' Editing qc recomputes DR through the Jamiolkowski correlation, using the stress in
    ''' SveTextBox and the project unit system. DR is rounded to a whole number here, unlike the 2
    ''' decimals in UpdateForm.
    ''' </summary>
    Private Sub TXT_Qc_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles QcTextBox.Validated, QcTextBox.Validated
        Me.ErrorProvider.SetError(a, "")
        Dim value As String = a.Text
        Try
            Dim SvEff As Double = CDbl(Me.SveTextBox.Text)
            ConeResistance = CDbl(value)
            RelativeDensity = EarthPressure.Soil_EST_DR_Sand_Qc_Jamiolkowski1988(ConeResistance, SvEff, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            RelativeDensity = Math.Round(RelativeDensity, 0)
            DrTextBox.Text = RelativeDensity
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A typed DR is only stored; qc is not recomputed from it.
    ''' </summary>
    Private Sub TXT_qS_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles DrTextBox.Validated

        Me.ErrorProvider.SetError(a, "")
        Dim value As String = a.Text
        Try
            RelativeDensity = CDbl(value)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub TXT_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles QcTextBox.Validating, DrTextBox.Validating
        Try
            UnitConversions.ValidateNumber(a)
            ' The text is coerced to a number for the comparison, so negative input raises the
            ' message shown below.
            If a.Text < 0 Then
                Throw New Exception("Minimum value admitted is 0.")
            End If
        Catch ex As Exception
            ' Cancel stays False, so focus may leave the box; the problem is only flagged through
            ' ErrorProvider.
            b.Cancel = False
            Me.ErrorProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub CorrelCurveChanged(ByVal a As Object, ByVal b As System.EventArgs, ByVal c As ZedGraph.PointD)

    End Sub

    ''' <summary>
    ''' Applies the current language to the form's controls through FormLocalizer; both constructors
    ''' call it before anything else is set up.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

#End Region

End Class
