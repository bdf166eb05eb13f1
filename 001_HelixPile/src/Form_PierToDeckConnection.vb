''' <summary>
''' The bearings between a pier and the deck (the pier's pierDeckConnection): a grid of Nx by Ny bearings
''' of one type at spacings Sx, Sy, turned with the pier, as the abutment's deck connection window sets its own.
''' </summary>
Public Class Form_PierToDeckConnection
    Inherits Form

    Private ReadOnly pier As Pier
    Private ReadOnly BearingComboBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly NxTextBox As New TextBox
    Private ReadOnly NyTextBox As New TextBox
    Private ReadOnly SxTextBox As New TextBox
    Private ReadOnly SyTextBox As New TextBox
    Private WithEvents OkButton As New Button With {.Text = "OK"}
    Private WithEvents CancelButton1 As New Button With {.Text = "Cancel"}

    Public Sub New(ByRef pier As Object)
        MyBase.New()
        Me.pier = pier
        Me.Text = "Pier to deck connection"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(300, 210)
        Dim rows As New List(Of Control) From {BearingComboBox, NxTextBox, NyTextBox, SxTextBox, SyTextBox}
        Dim labels() As String = {"Bearing", "Nx", "Ny", "Sx", "Sy"}
        For i = 0 To rows.Count - 1
            Me.Controls.Add(New Label With {.Text = labels(i), .Location = New Point(10, 13 + 30 * i), .AutoSize = True})
            rows(i).Location = New Point(90, 10 + 30 * i)
            rows(i).Width = 190
            Me.Controls.Add(rows(i))
        Next
        OkButton.Location = New Point(110, 170)
        CancelButton1.Location = New Point(200, 170)
        Me.Controls.Add(OkButton)
        Me.Controls.Add(CancelButton1)
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButton1

        For k = 0 To AppState.bearingList.bearings.Count - 1
            BearingComboBox.Items.Add(AppState.bearingList.bearings(k).bearingType)
        Next
        If IsNothing(Me.pier.pierDeckConnection) Then
            If BearingComboBox.Items.Count > 0 Then BearingComboBox.SelectedIndex = 0
            NxTextBox.Text = 1
            NyTextBox.Text = 2
            SxTextBox.Text = 0
            SyTextBox.Text = 1
        Else
            With Me.pier.pierDeckConnection
                If .bearid < BearingComboBox.Items.Count Then BearingComboBox.SelectedIndex = .bearid
                NxTextBox.Text = .GridCountX
                NyTextBox.Text = .GridCountY
                SxTextBox.Text = .SpacingX
                SyTextBox.Text = .SpacingY
            End With
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If IsNumeric(NxTextBox.Text) And IsNumeric(NyTextBox.Text) And IsNumeric(SxTextBox.Text) And IsNumeric(SyTextBox.Text) And
            BearingComboBox.SelectedIndex > -1 Then
            pier.pierDeckConnection = New ContineousPierToDeckConnection(
                Convert.ToDouble(Convert.ToDecimal(SxTextBox.Text)),
                Convert.ToDouble(Convert.ToDecimal(SyTextBox.Text)),
                Convert.ToInt32(NxTextBox.Text),
                Convert.ToInt32(NyTextBox.Text),
                BearingComboBox.SelectedIndex,
                -pier.startpoint.RotationZ)
            pier.pierDeckConnection.predefined = True
            Me.Close()
        Else
            MsgBox("The input data entered are improper.")
        End If
    End Sub

    Private Sub CancelButton1_Click(sender As Object, e As EventArgs) Handles CancelButton1.Click
        Me.Close()
    End Sub
End Class
