''' <summary>
''' Dialog that edits the bearing connection between an abutment and the deck. The constructor fills
''' the bearing list from AppState.bearingList and shows either default grid values or those of the
''' abutment's existing connection. OK validates the text boxes and, if they pass, replaces the
''' abutment's AbutmentToDeckConnection with a new object marked predefined, then closes. Cancel
''' closes without touching the abutment. The gap checkboxes enable their text boxes, the connection
''' type list enables the input group, and the bearing button reopens the bearing editor and
''' rebuilds the list.
''' </summary>
Public Class Form_AbutmentDeckConnection
    ''' <summary>
    ''' Holds the abutment for OK and loadBearingConnection, converted implicitly from the Object
    ''' passed to New.
    ''' </summary>
    Dim abut As SeatTypeAbutment

    Sub New(ByRef abut As Object)

        InitializeComponent()
        Me.abut = abut

        ' A fixed tab size of 0 by 1 hides the tab headers, so pages are switched only from code;
        ' the first page is shown.
        DetailTabs.ItemSize = New Size(0, 1)
        DetailTabs.SizeMode = TabSizeMode.Fixed
        DetailTabs.SelectTab(0)
        ' Items are added in the order of bearingList.bearings, so SelectedIndex doubles as the
        ' bearing id stored in the connection.
        For k = 0 To AppState.bearingList.bearings.Count - 1
            BearingComboBox.Items.Add(AppState.bearingList.bearings(k).bearingType)
        Next

        ' Setting index 1 raises SelectedIndexChanged, which enables the connection input group.
        ConnectionTypeComboBox.SelectedIndex = 1

        ' Inside New, abut is the Object parameter, so this check and the load below are
        ' late-bound. With no connection yet, defaults are shown: the first bearing (the list must
        ' not be empty), a 1 by 2 grid, spacings 0 and 1, and no gaps.
        If IsNothing(abut.AbutmentToDeckConnection) Then
            BearingComboBox.SelectedIndex = 0
            NxTextBox.Text = 1
            NyTextBox.Text = 2
            SxTextBox.Text = 0
            SyTextBox.Text = 1
            HasLongGapCheckBox.Checked = False
            HasTransGapCheckBox.Checked = False
        Else
            loadBearingConnection()
        End If



    End Sub


    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        Dim gapx As Double
        Dim gapy As Double
        Dim check1 As Boolean
        Dim check2 As Boolean

        ' And does not short-circuit, so all four IsNumeric checks always run, and a bearing must
        ' be selected. A gap value is read only when its checkbox is ticked; a ticked box with a
        ' non-numeric value shows a message and leaves the dialog open.
        If IsNumeric(NxTextBox.Text) And IsNumeric(NyTextBox.Text) And IsNumeric(SxTextBox.Text) And IsNumeric(SyTextBox.Text) And
            BearingComboBox.SelectedIndex > -1 Then

            If HasLongGapCheckBox.Checked Then
                If IsNumeric(LongGapTextBox.Text) Then
                    gapy = Convert.ToDouble(Convert.ToDecimal(LongGapTextBox.Text))
                    check1 = True
                Else
                    MsgBox("Εισάγετε τιμή διαμήκους κενού")
                    Exit Sub
                End If
            Else
                check1 = False
            End If

            If HasTransGapCheckBox.Checked Then
                If IsNumeric(TransGapTextBox.Text) Then
                    gapx = Convert.ToDouble(Convert.ToDecimal(TransGapTextBox.Text))
                    check2 = True
                Else
                    MsgBox("Εισάγετε τιμή εγκάρσιου κενού")
                    Exit Sub
                End If
            Else
                check2 = False
            End If

            ' The new object replaces any existing connection. The grid counts come from Nx and
            ' Ny, the bearing id is the combo index, and the rotation is the abutment's RotationZ
            ' negated. An unticked gap passes False and a gap of 0.
            abut.AbutmentToDeckConnection =
                New AbutmentDeckConnection(
                Convert.ToDouble(Convert.ToDecimal(SxTextBox.Text)),
                Convert.ToDouble(Convert.ToDecimal(SyTextBox.Text)),
                Convert.ToInt32(NxTextBox.Text),
                Convert.ToInt32(NyTextBox.Text),
                Convert.ToInt32(BearingComboBox.SelectedIndex),
                -abut.position.RotationZ, check2, gapx, check1, gapy)
            abut.AbutmentToDeckConnection.predefined = True
            Me.Close()
            Exit Sub
        Else
            ' Shown when any of the four fields is non-numeric or no bearing is selected; the
            ' dialog stays open.
            MsgBox("The input data entized are improper.")
        End If


    End Sub



    ''' <summary>
    ''' Copies the abutment's current connection into the controls. bearid must be a valid index
    ''' into the combo, which is filled from bearingList in the same order. A gap flag that is False
    ''' leaves its box unchecked and its text unchanged.
    ''' </summary>
    Public Sub loadBearingConnection()

        SxTextBox.Text = abut.AbutmentToDeckConnection.SpacingX
        SyTextBox.Text = abut.AbutmentToDeckConnection.SpacingY
        NxTextBox.Text = abut.AbutmentToDeckConnection.GridCountX
        NyTextBox.Text = abut.AbutmentToDeckConnection.GridCountY

        BearingComboBox.SelectedIndex = abut.AbutmentToDeckConnection.bearid


        If abut.AbutmentToDeckConnection.hasGapX Then
            HasLongGapCheckBox.Checked = True
            LongGapTextBox.Text = abut.AbutmentToDeckConnection.FrontGapSize
        Else
            HasLongGapCheckBox.Checked = False

        End If

        If abut.AbutmentToDeckConnection.hasgapy Then
            HasTransGapCheckBox.Checked = True
            TransGapTextBox.Text = abut.AbutmentToDeckConnection.gapdy
        Else
            HasTransGapCheckBox.Checked = False
        End If


    End Sub

    Private Sub CBX_connectiontype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConnectionTypeComboBox.SelectedIndexChanged

        ' Index 0 disables the connection input group and index 1 enables it; any other index
        ' leaves it as it was.
        If ConnectionTypeComboBox.SelectedIndex = 0 Then
            ConnectionInputGroup.Enabled = False
        ElseIf ConnectionTypeComboBox.SelectedIndex = 1 Then
            ConnectionInputGroup.Enabled = True
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles SelectBearingButton.Click

        ' After the bearing editor closes, the list is rebuilt from bearingList and the first
        ' entry is selected, dropping the previous choice. Selecting index 0 requires at least one
        ' bearing.
        Dim window As New Form_BearingSections
        window.ShowDialog()
        BearingComboBox.Items.Clear()

        For k = 0 To AppState.bearingList.bearings.Count - 1
            BearingComboBox.Items.Add(AppState.bearingList.bearings(k).bearingType)
        Next
        BearingComboBox.SelectedIndex = 0

    End Sub

    Private Sub HaslongGap_CheckedChanged(sender As Object, e As EventArgs) Handles HasLongGapCheckBox.CheckedChanged

        ' The text box is enabled only while its checkbox is ticked, and OK reads the value under
        ' the same condition.
        If HasLongGapCheckBox.Checked Then
            LongGapTextBox.Enabled = True
        Else
            LongGapTextBox.Enabled = False
        End If

    End Sub

    Private Sub HasTransGap_CheckedChanged(sender As Object, e As EventArgs) Handles HasTransGapCheckBox.CheckedChanged

        If HasTransGapCheckBox.Checked Then
            TransGapTextBox.Enabled = True
        Else
            TransGapTextBox.Enabled = False
        End If

    End Sub

End Class
