''' <summary>
''' A dialog edits a slabSpring. The constructor stores the passed object, copies its three
''' stiffnesses, two centre coordinates and name into text boxes, and sets unit labels from
''' CountryLookup.GeneralInfo. Validation handlers replace bad stiffness entries with 1 and bad
''' coordinates with 0. OK copies every box back into the stored spring and closes, while Cancel
''' closes without copying.
''' </summary>
Public Class FRM_slabspring 
    Sub New(ByRef LA As Object, ByRef MyN As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        spring = LA
        ' updatefrm reads only its parameter, so passing the freshly stored field shows the
        ' caller's values.
        updatefrm(spring)
        updateUnits()

    End Sub
    Public Sub updatefrm(ByVal spring As slabSpring)

        KxTextBox.Text = spring.Kx
        KyTextBox.Text = spring.Ky
        KzTextBox.Text = spring.Kz
        XcTextBox.Text = spring.xc
        YcTextBox.Text = spring.yc
        NameTextBox.Text = spring.name


    End Sub
    Dim spring As New slabSpring

    Sub updateUnits()
        XcUnitLabel.Text = CountryLookup.GeneralInfo.pan
        YcUnitLabel.Text = CountryLookup.GeneralInfo.pan
        ' Stiffness labels join the force unit b and the length unit pan with a slash.
        KxUnitLabel.Text = CountryLookup.GeneralInfo.b + "/" + CountryLookup.GeneralInfo.pan
        KyUnitLabel.Text = CountryLookup.GeneralInfo.b + "/" + CountryLookup.GeneralInfo.pan
        KzUnitLabel.Text = CountryLookup.GeneralInfo.b + "/" + CountryLookup.GeneralInfo.pan
    End Sub
    Private Sub Button2_Click(ByVal a As Object, ByVal b As EventArgs) Handles CancelButton.Click
        Close()
    End Sub
    Private Sub Button1_Click(ByVal a As Object, ByVal b As EventArgs) Handles OkButton.Click

        spring.Kx = KxTextBox.Text
        spring.Ky = KyTextBox.Text
        spring.Kz = KzTextBox.Text
        spring.xc = XcTextBox.Text
        spring.yc = YcTextBox.Text
        spring.name = NameTextBox.Text


        Close()
    End Sub
    Private Sub TXT_k_TextChanged(ByVal a As Object, ByVal b As EventArgs) Handles KzTextBox.Validated, KxTextBox.Validated, KyTextBox.Validated

        If IsNumeric(a.text) Then
            ' Zero, negatives and fractions such as 0.5 are replaced by 1.
            If a.text < 1 Then
                MsgBox("Invalid input, Setting it to 1")
                a.text = 1
            End If
        Else
            MsgBox("Invalid input, Setting it to 1")
            a.text = 1
        End If
    End Sub

    Private Sub TXT_X1_TextChanged(ByVal a As Object, ByVal b As EventArgs) Handles YcTextBox.Validated, XcTextBox.Validated

        ' Coordinates accept any number, including zero and negatives; only non-numeric text is
        ' reset.
        If Not IsNumeric(a.text) Then
            MsgBox("Invalid input, Setting it to 0")
            a.text = 0
        End If

    End Sub
End Class
