''' <summary>
''' A modal dialog for choosing a qs value paired with a PL value, either typed into two text boxes
''' or picked from correlation curves drawn on CorrelationPicker. The second constructor fills the
''' chart according to its flags, shows the dialog itself and returns only after the dialog is
''' hidden, so callers read MyQS, MyPL and Result straight after New. Chart clicks copy the selected
''' point into MyPL, MyQS and both boxes. Typed values are checked in Validating and stored on
''' Validated, and PL edits are also handed to
''' UnitConversions.InterpolateValuesFromCorrelationControl together with the QS box. Result becomes
''' True only when Accept parses both boxes.
''' </summary>
Public Class ESTform_TiebackBond
    ''' <summary>
    ''' Current qs value, rounded to 3 decimals when it comes from the chart. Chart picks and edits
    ''' overwrite it even if the dialog is later exited, so check Result before using it.
    ''' </summary>
    Public MyQS As Double
    Public MyPL As Double
    Public Result As Boolean = False 'FALSE if CAncel is done
    ''' <summary>
    ''' Set only by the Accept handler, and only after both text boxes parse as numbers. The
    ''' constructor copies it into Result once ShowDialog returns.
    ''' </summary>
    Private IsAccepted As Boolean

    ''' <summary>
    ''' This constructor does not show the dialog or draw any curves. It only builds and localizes
    ''' the form, then passes the form, xDoc and node to AddControlFormToXml.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        AddControlFormToXml(Me, xDoc, node)
    End Sub


    ''' <summary>
    ''' The flags pick which curve families are drawn. With neither "only" flag set, the standard
    ''' set is drawn, plus the Bustamante set when IncludeBustamanteB is True. UseOnlyXP94
    ''' suppresses both and draws the XP94 set instead. For example, (Include=True, OnlyB=False,
    ''' OnlyXP=False) draws the standard and Bustamante curves, and (Include=True, OnlyB=True,
    ''' OnlyXP=False) draws only the Bustamante curves with the extra info text.
    ''' </summary>
    Public Sub New(qs As Double, PL As Double, IncludeBustamanteB As Boolean, ByVal UseOnlyBustamanteB As Boolean, ByVal UseOnlyXP94 As Boolean)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        ' The unit labels and both axis titles take their unit text from GeneralInfo before any
        ' curve is drawn, so labels and plotted values share one unit system.
        PlUnitLabel.Text = MOD_3D_Project.GeneralInfo.m
        QsUnitLabel.Text = MOD_3D_Project.GeneralInfo.q
        CorrelationPicker.XAxisTitle &= " " & MOD_3D_Project.GeneralInfo.m & " "
        CorrelationPicker.YAxisTitle &= " " & MOD_3D_Project.GeneralInfo.q & " "

        If UseOnlyBustamanteB = False And UseOnlyXP94 = False Then
            ' Any failure while building the standard curves is swallowed, so the dialog still
            ' opens, possibly with only some of the curves drawn.
            Try
                UpdateSelector(MOD_3D_Project.GeneralInfo.UnitSystem)
            Catch ex As Exception

            End Try
        End If

        If IncludeBustamanteB And UseOnlyXP94 = False Then
            UpdateSelectorBustamante(MOD_3D_Project.GeneralInfo.UnitSystem)

            If UseOnlyBustamanteB Then
                Dim txt As String

                txt = "Offerta basata su Bustamante-Giuanelli (Paris 1982) speciale: "

                txt &= vbNewLine
                txt &= "Pendio indefinito - Non-cemented"
                txt &= vbNewLine
                txt &= "per pali interamente perforati o micropali"
                txt &= vbNewLine

                txt &= "1) fs: qs= 0,0257*Pl + 0,005 [MPa]"
                txt &= vbNewLine

                txt &= "e  "
                txt &= vbNewLine
                txt &= "fb: qs= 150fs"
                txt &= vbNewLine

                txt &= "[Da: EL-GHOUNA, M. (2007): Evolution des methodes du Pressiometre et de leur utilisation en Calcul d' Ouvrage, Laboratoire central des ponts et chaussees, Paris]"

                InfoTextBox.Text = txt
            End If

        End If


        If UseOnlyXP94 Then

            UpdateSelectorXP_94(MOD_3D_Project.GeneralInfo.UnitSystem, True)

            Dim txt As String

            txt = "qs= qsr "
            txt &= vbNewLine

            txt &= "qsr<qlim (clay) - "
            txt &= vbNewLine

            txt &= "qsr<qlim + 10 (silt)"
            txt &= vbNewLine

            txt &= "qsr<MIN(qlim + 20; 2000) (soil)"
            txt &= vbNewLine
            txt &= "NON SOLLECITARE IL TERRENO!!"

            InfoTextBox.Text = txt

        End If

        Try
            MyQS = qs
            MyPL = PL
        Catch ex As Exception
            MyQS = 0
            MyPL = 0
        End Try

        ' The boxes must show the incoming values before ShowDialog, because ShowDialog blocks
        ' until Accept or Exit hides the form.
        UpdateForm(MyQS, MyPL)
        ShowDialog()

        ' Result stays False when the dialog is exited or when Accept could not parse a box.
        If IsAccepted Then
            Result = True
        End If

    End Sub

    ''' <summary>
    ''' Option Strict is off, so each rounded Double is converted implicitly to text in the current
    ''' culture. Math.Round uses banker's rounding, so 1.23456 shows as "1.235" and 2.0005 as "2".
    ''' </summary>
    Private Sub UpdateForm(qsValue As Double, plValue As Double)
        PlTextBox.Text = Math.Round(plValue, 3)
        QsTextBox.Text = Math.Round(qsValue, 3)

    End Sub


    ''' <summary>
    ''' i is the unit-system number, and MaterialTable is indexed at i - 1. With i = 2, FF stays 1;
    ''' any other i scales the sampled x positions by MaterialTable(1).D / MaterialTable(i - 1).D.
    ''' </summary>
    Private Sub UpdateSelector(i As Integer)

        Try

            ' VB array bounds are inclusive, so freq = 54 yields 55 samples. At FF = 1 they run 0,
            ' 16, 32 … 864, and index 3 gives x = 48.
            Dim freq As Integer = 54
            Dim X(freq) As Double
            Dim Y(freq) As Double
            Dim y01(freq) As Double
            Dim y05(freq) As Double
            Dim y1(freq) As Double
            Dim y5(freq) As Double
            Dim y10(freq) As Double
            Dim y15(freq) As Double
            Dim y02(freq) As Double

            Dim MyIndex As Integer
            Dim CurveName As String
            Dim FF As Double = 1

            If i <> 2 Then FF = UnitConversions.MaterialTable(1).D / UnitConversions.MaterialTable(i - 1).D


            For MyIndex = 0 To freq
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, 2)
                Y(MyIndex) = EarthPressure.Soil_EST_BondPL_FHWA2003(X(MyIndex), i)
                ' Cases 1 to 5 of Soil_EST_BondPL_FranceProject62 are sampled on the same x array
                ' as the FHWA2003 curve, one case per diameter-range curve added below.
                y01(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 1)
                y05(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 2)
                y1(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 3)
                y5(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 4)
                y10(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 5)

            Next

            CurveName = "FHWA2003"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Black, X, Y))

            CurveName = "AFPS>70mm, <120mm"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Red, X, y01))

            CurveName = "AFPS>120mm, <170mm"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.OrangeRed, X, y05))

            CurveName = "AFPS>170mm, <260mm"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Orange, X, y1))

            CurveName = "AFPS>260mm, <355mm"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkBlue, X, y5))

            CurveName = "AFPS>355mm, <465mm"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Blue, X, y10))

            ' ReDim without Preserve gives the variables new arrays. The arrays already handed to
            ' the curves above are not touched, so X can be reused for the next curve.
            ReDim y15(38)
            ReDim X(38)

            For MyIndex = 0 To 38
                ' These series start at 1 instead of 0 (1, 17, 33 … 609 at FF = 1). They are
                ' rounded to the number of decimals given by MaterialTable(i - 1).m rather than to
                ' 2.
                X(MyIndex) = Math.Round((1 + MyIndex * 16) * FF, UnitConversions.MaterialTable(i - 1).m)
                y15(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 6)
            Next

            CurveName = "<E64T16 , Cemented"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Gray, X, y15))

            'CementedY
            ReDim X(42)
            ReDim y02(42)
            For MyIndex = 0 To 42
                ' The same offset grid as above, extended to 43 points (up to 673 at FF = 1),
                ' feeds case 7.
                X(MyIndex) = Math.Round((1 + MyIndex * 16) * FF, UnitConversions.MaterialTable(i - 1).m)
                y02(MyIndex) = EarthPressure.Soil_EST_BondPL_FranceProject62(X(MyIndex), i, 7)
            Next

            CurveName = ">E90T16. Cemented"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkGray, X, y02))

            ' SymbolSize and Invalidate come last, so the chart repaints once with every curve
            ' that was added. An exception at any earlier step skips both, and the remaining
            ' curves are never added.
            CorrelationPicker.SymbolSize = 5

            CorrelationPicker.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same unit scaling and 16-unit step as UpdateSelector, but samples cases 1 to 8 of
    ''' Soil_EST_BondPL_Bustamante. Groups of curves get longer x ranges.
    ''' </summary>
    Private Sub UpdateSelectorBustamante(i As Integer)

        Try
            Dim freq As Integer = 54
            Dim X((freq)) As Double
            Dim Y((freq)) As Double
            Dim Y1((freq)) As Double
            Dim Y2((freq)) As Double
            Dim Y3((freq)) As Double
            Dim Y4((freq)) As Double
            Dim z1((freq)) As Double
            Dim z2((freq)) As Double
            Dim w1((freq)) As Double

            Dim MyIndex As Integer
            Dim CurveName As String
            Dim FF As Double = 1

            If i <> 2 Then FF = UnitConversions.MaterialTable(1).D / UnitConversions.MaterialTable(i - 1).D


            For MyIndex = 0 To freq
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, 2)
                ' Y starts as a copy of the x grid and serves as the x axis for the two limestone
                ' fs curves.
                Y(MyIndex) = X(MyIndex)
                Y1(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(X(MyIndex), i, 1)
                Y2(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(X(MyIndex), i, 2)


            Next


            ReDim Preserve Y(70)
            ReDim Y3(70)
            ReDim Y4(70)

            For MyIndex = 0 To 70
                Y3(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(X(MyIndex), i, 3) 'CALCARE
                Y4(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(X(MyIndex), i, 4)
            Next

            ' freqZ = 364 gives 365 points, 0 to 5824 at FF = 1, for the two fb curves.
            Dim freqZ As Integer = 364
            Dim Z(freqZ) As Double
            ReDim z1(freqZ)
            ReDim z2(freqZ)
            For MyIndex = 0 To freqZ
                Z(MyIndex) = Math.Round(MyIndex * 16 * FF, 2)
                z1(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(Z(MyIndex), i, 5)
                z2(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(Z(MyIndex), i, 6)


            Next

            ' freqW = 461 gives 462 points, 0 to 7376 at FF = 1, for the two wall curves. Each
            ' pair of curves shares one x array.
            Dim freqW As Integer = 461
            Dim w(freqW) As Double
            ReDim w1(freqW)
            Dim w2(freqW) As Double
            For MyIndex = 0 To freqW
                w(MyIndex) = Math.Round(MyIndex * 16 * FF, 2)
                w1(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(w(MyIndex), i, 7)
                w2(MyIndex) = EarthPressure.Soil_EST_BondPL_Bustamante(w(MyIndex), i, 8)


            Next

            CurveName = "Pali - BNC .6-2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Red, X, Y1))

            CurveName = "Pali - BNC >2 MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.OrangeRed, X, Y2))

            CurveName = "fs - Calcare B .6-2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkGreen, Y, Y3))

            CurveName = "fs - Calcare B >2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Green, Y, Y4))

            CurveName = "fb - BNC .6-2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkBlue, Z, z1))

            CurveName = "fb - BNC >2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Blue, Z, z2))

            CurveName = "Walls - BNC .6-2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Black, w, w1))

            CurveName = "Walls - BNC >2MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkGray, w, w2))

            CorrelationPicker.SymbolSize = 5

            CorrelationPicker.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' showFhwa decides whether the FHWA2003 reference curve is drawn alongside the Xp_P_94_240
    ''' cases. The constructor always passes True.
    ''' </summary>
    Private Sub UpdateSelectorXP_94(i As Integer, showFhwa As Boolean)

        Try

            Dim freq As Integer = 54
            Dim X(freq) As Double
            Dim Y(freq) As Double

            Dim y5(freq) As Double

            Dim MyIndex As Integer
            Dim CurveName As String
            Dim FF As Double = 1

            If i <> 2 Then FF = UnitConversions.MaterialTable(1).D / UnitConversions.MaterialTable(i - 1).D


            For MyIndex = 0 To freq
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, 2)
                Y(MyIndex) = EarthPressure.Soil_EST_BondPL_FHWA2003(X(MyIndex), i)
                y5(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 2)


            Next

            If showFhwa Then
                CurveName = "FHWA2003"  'We add a curve
                CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Black, X, Y))
            End If

            CurveName = "kP<0.1MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.OrangeRed, X, y5))


            ' The kP>0.1MPa curve uses case 1 on an 82-point grid from 0 (up to 1296 at FF = 1),
            ' with MaterialTable(i - 1).m decimals.
            Dim y0(81) As Double
            ReDim X(81)

            For MyIndex = 0 To 81
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, UnitConversions.MaterialTable(i - 1).m)
                y0(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 1)
            Next

            CurveName = "kP>0.1MPa"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Red, X, y0))


            'CementedY
            Dim c(38) As Double
            Dim f(38) As Double
            ReDim X(38)

            ' Cases 3 and 6 are sampled together on one 39-point grid, and case 3 is plotted right
            ' away. Case 6 is plotted at the end, after X has been replaced.
            For MyIndex = 0 To 38
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, UnitConversions.MaterialTable(i - 1).m)
                c(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 3)
                f(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 6)

            Next
            CurveName = "Ra>30°"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Orange, X, c))

            'cementedX
            Dim X1(75) As Double
            Dim y1(75) As Double
            ReDim X(75)

            ' Cases 4 and 5 share a 76-point grid (0 to 1200 at FF = 1).
            For MyIndex = 0 To 75
                X(MyIndex) = Math.Round(MyIndex * 16 * FF, UnitConversions.MaterialTable(i - 1).m)
                X1(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 4)
                y1(MyIndex) = EarthPressure.Soil_EST_BondPL_Xp_P_94_240(X(MyIndex), i, 5)
            Next
            CurveName = "Ra<30°, rock"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.DarkBlue, X, X1))

            CurveName = "Ra<30°, soil"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Blue, X, y1))

            CurveName = "Ra>30°, cohesive"  'We add a curve
            CorrelationPicker.addCurve(New correlationControl.GraphCurve(CurveName, Color.Gray, X, f))


            CorrelationPicker.SymbolSize = 5

            CorrelationPicker.Invalidate()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the chart's selected point rather than the point argument, rounds both values to 3
    ''' decimals and shows them in the boxes.
    ''' </summary>
    Private Sub CorrelationValuePicker1_OnSelectPoint(sender As Object, e As EventArgs, point As ZedGraph.PointD)
        MyPL = Math.Round(CorrelationPicker.SelectedXValue, 3)
        MyQS = Math.Round(CorrelationPicker.SelectedYValue, 3)

        Try
            UpdateForm(MyQS, MyPL)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' A double-click is routed through the single-click handler, so both gestures update the
    ''' values in the same way.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click(sender As Object, e As EventArgs) Handles CorrelationPicker.DoubleClick
        Try
            CorrelationValuePicker1_Click_1(sender, e)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only the chart's selected X and Y values are read, so the pick is whatever CorrelationPicker
    ''' last selected.
    ''' </summary>
    Private Sub CorrelationValuePicker1_Click_1(sender As Object, e As EventArgs) Handles CorrelationPicker.Click

        MyPL = Math.Round(CorrelationPicker.SelectedXValue, 3)
        MyQS = Math.Round(CorrelationPicker.SelectedYValue, 3)

        Try
            UpdateForm(MyQS, MyPL)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' QS is parsed before PL. If only PL fails, MyQS already holds the new box value, but
    ''' IsAccepted stays False. The form is hidden either way, which ends ShowDialog in the
    ''' constructor.
    ''' </summary>
    Private Sub BTN_Accept_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click

        Try
            MyQS = CDbl(QsTextBox.Text)
            MyPL = CDbl(PlTextBox.Text)
            IsAccepted = True
        Catch ex As Exception
        End Try

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Hides the form without setting IsAccepted, so Result stays False.
    ''' </summary>
    Private Sub BTN_EXIT_Click(sender As Object, e As EventArgs) Handles ExitButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' In WinForms, Validated runs only when Validating was not cancelled, so the text here already
    ''' passed the number and non-negative checks.
    ''' </summary>
    Private Sub TXT_PL_Validated(sender As Object, e As EventArgs) Handles PlTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim TXTPL As String = sender.Text
        Try
            MyPL = CDbl(TXTPL)
            ' The new PL is passed with the chart, MyQS, the QS box and precision 3. A failure
            ' leaves MyPL updated but the QS box unchanged.
            UnitConversions.InterpolateValuesFromCorrelationControl(CorrelationPicker, MyPL, MyQS, QsTextBox, 3)
        Catch exp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Enter applies the same PL update as Validated, without waiting for focus to leave the box.
    ''' Other keys only clear the error mark.
    ''' </summary>
    Private Sub TXT_PL_Keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PlTextBox.KeyDown
        ValidationErrors.SetError(sender, "")
        If e.KeyValue = Keys.Enter Then

            Dim TXTDFK As String = sender.Text

            Try
                MyPL = CDbl(TXTDFK)
                UnitConversions.InterpolateValuesFromCorrelationControl(CorrelationPicker, MyPL, MyQS, QsTextBox, 3)
            Catch exp As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Only stores the value. Unlike a PL edit, a QS edit does not consult the chart.
    ''' </summary>
    Private Sub TXT_qS_Validated(sender As Object, e As EventArgs) Handles QsTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim TXTQS As String = sender.Text
        Try
            MyQS = CDbl(TXTQS)
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both boxes. Any exception from ValidateNumber, from parsing or from a negative
    ''' value cancels the event, which keeps focus in the box and shows the message through
    ''' ValidationErrors. Zero is accepted.
    ''' </summary>
    Private Sub TXTqs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles QsTextBox.Validating, PlTextBox.Validating

        Try
            UnitConversions.ValidateNumber(sender)
            If CDbl(sender.Text) < 0 Then Throw New Exception("Positive value required.")
        Catch exp As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs right after InitializeComponent in both constructors, so localized texts are in place
    ''' before the unit labels and axis titles are appended.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
