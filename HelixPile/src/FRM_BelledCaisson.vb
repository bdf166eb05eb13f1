''' <summary>
''' Edits the belled-caisson dimensions of a helical pile and draws a live preview of them. The
''' constructor sets the four unit labels from the project info. It also computes sc by reading a
''' property, by name, from a non-helical section chosen through an entry of pile.Li, and
''' multiplying it by the project Span. The form then keeps the pile in oBC. On load, the height,
''' base and diameter boxes are filled from oBC, and YBox is filled from sc. Any edit to the four
''' boxes, and every Paint event, runs the same check: the shape is drawn through
''' GraphicsBelledCaisson only when all four values are numeric and above zero, otherwise an empty
''' drawing is shown. OK writes height, base and diameter back to oBC, but not YBox, and then
''' disposes the form; Cancel only hides it.
''' </summary>
Public Class FRM_BelledCaisson
    Dim Graphingbc As GraphicsBelledCaisson = New GraphicsBelledCaisson
    Dim oBC As MOD_Helical.Helical_Pile = New MOD_Helical.Helical_Pile
    Dim sc As Single

    Friend Sub New(ByRef pile As MOD_Helical.Helical_Pile)
        InitializeComponent()

        UpdateMyUnits(CountryLookup.GeneralInfo())
        sc = CallByName(CountryLookup.NonHelicalSections(pile.Li(pile.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex), TextDecoder.Decode("", 59576), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}) * CountryLookup.GeneralInfo().Span
        oBC = pile


    End Sub
    Public Sub GraphicsUpdate()

        If IsNumeric(TbaseBox.Text) And IsNumeric(HeightBox.Text) And IsNumeric(DiameterBox.Text) And IsNumeric(YBox.Text) Then
            If TbaseBox.Text > 0 And HeightBox.Text > 0 And DiameterBox.Text > 0 And YBox.Text > 0 Then
                Graphingbc.define(DrawingCanvas, DrawingCanvas.BackColor, True, 1)
                Graphingbc.inputDrawdata(TbaseBox.Text, HeightBox.Text, DiameterBox.Text, YBox.Text, 1, 1, True, 1)
                Graphingbc.rendering(DrawingCanvas.CreateGraphics)
            Else
                Graphingbc.DrawEmpty(DrawingCanvas, DrawingCanvas.CreateGraphics)
            End If
        Else
            Graphingbc.DrawEmpty(DrawingCanvas, DrawingCanvas.CreateGraphics)
        End If

    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles DrawingCanvas.Paint
        If IsNumeric(TbaseBox.Text) And IsNumeric(HeightBox.Text) And IsNumeric(DiameterBox.Text) And IsNumeric(YBox.Text) Then
            If TbaseBox.Text > 0 And HeightBox.Text > 0 And DiameterBox.Text > 0 And YBox.Text > 0 Then
                Graphingbc.define(DrawingCanvas, DrawingCanvas.BackColor, True, 1)
                Graphingbc.inputDrawdata(TbaseBox.Text, HeightBox.Text, DiameterBox.Text, YBox.Text, 1, 1, True, 1)
                Graphingbc.rendering(e.Graphics)
            Else
                Graphingbc.DrawEmpty(DrawingCanvas, e.Graphics)
            End If
        Else
            Graphingbc.DrawEmpty(DrawingCanvas, e.Graphics)
        End If
    End Sub

    Private Sub TXT_H_TextChanged(sender As Object, e As EventArgs) Handles HeightBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_Ho_TextChanged(sender As Object, e As EventArgs) Handles TbaseBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_W_TextChanged(sender As Object, e As EventArgs) Handles DiameterBox.TextChanged
        GraphicsUpdate()
    End Sub

    Private Sub TXT_Wo_TextChanged(sender As Object, e As EventArgs) Handles YBox.TextChanged
        GraphicsUpdate()
    End Sub
    Private Sub UpdateMyUnits(ByVal units As ProjectInfoHelper.ProjectInfo2)
        HeightUnitLabel.Text = units.Panel
        TbaseUnitLabel.Text = units.Panel
        DiameterUnitLabel.Text = units.Panel
        YUnitLabel.Text = units.Panel
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        oBC.BelledHeight = HeightBox.Text
        oBC.BelledTbase = TbaseBox.Text
        oBC.BelledDiam = DiameterBox.Text
        Me.Dispose()
    End Sub
    Private Sub FRM_BelledCaisson_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        HeightBox.Text = oBC.BelledHeight
        TbaseBox.Text = oBC.BelledTbase
        DiameterBox.Text = oBC.BelledDiam
        YBox.Text = sc

    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub
End Class
