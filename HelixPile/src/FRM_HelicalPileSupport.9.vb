Imports HelixToolsDOT4
Imports DeepEx
Imports System.ComponentModel
Imports TriangleNet.Geometry
Imports System.Math
Imports DeepEx.basicFEmath

Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' This runs when the user commits a choice in the type combo editor. If a row follows the
    ''' current one, the chosen section's SectionType may clear that next row's taper flag. The
    ''' section list is then topped up when empty, the chosen item is written to the current row,
    ''' and check boxes and graphics are refreshed.
    ''' </summary>
    Private Sub ComboBox_SelectionchangeCommitted(ByVal A As Object, ByVal B As System.EventArgs)
        Dim CB As ComboBox
        CB = CType(A, ComboBox)
        Dim index As Integer = CB.SelectedIndex()
        ' The next-row update needs an entry after the current row. For example, with 3 sections,
        ' current row 1 gives 2 > 1 and row 2 is touched, while current row 2 gives 2 > 2 and
        ' nothing happens.
        If Me.HelixEnd.Li.Count - 1 > CellGrid.CurrentCell.RowIndex Then

            ' SectionType 3 clears the next row's taper unless that entry's NonHelicalIndex is 1,
            ' SectionType 4 leaves it, and any other type clears it. The model and grid column 3
            ' are both set so that they stay in step.
            If CountryLookup.NonHelicalSections(CB.SelectedIndex).SectionType = 3 Then
                'nonhelical
                If CountryLookup.NonHelicalSections(CB.SelectedIndex).NonHelicalIndex <> 1 Then
                    Me.HelixEnd.Li(CellGrid.CurrentCell.RowIndex + 1).IsTampered = False
                    CellGrid.Rows(CellGrid.CurrentCell.RowIndex + 1).Cells(3).Value = False
                End If

            ElseIf Not (CountryLookup.NonHelicalSections(CB.SelectedIndex).SectionType = 4) Then
                Me.HelixEnd.Li(CellGrid.CurrentCell.RowIndex + 1).IsTampered = False
                CellGrid.Rows(CellGrid.CurrentCell.RowIndex + 1).Cells(3).Value = False
            End If
        End If

        'If changing from a helical pile to a nonhelical pilesection, ensure there is at least one nonhelical pile segment!

        Select Case Me.HelixEnd.GeneralType
            ' Only general type 0 tops up an empty section list; type 1 has no action.
            Case 0 'Helical
                AdjustForEmptyLI()
            Case 1 'nonhelical
        End Select


        'update pilesections
        CellGrid.Rows(CellGrid.CurrentCell.RowIndex).Cells(1).Value = CB.SelectedItem
        ' Writing the cell above raises CellValueChanged, which rebuilds HelixEnd.Li while IsDirty
        ' is True, before these refreshes run.
        UpdateCheckboxStatus()
        GraphicsUpdate()

    End Sub
    ''' <summary>
    ''' When HelixEnd.Li is empty, one section is added from lower bound 20 up to HelixEnd.Lfix plus
    ''' HelixStart.Lfree, with Increment equal to that upper bound. For example, Lfix 6 and Lfree 2
    ''' give UpperBound 8 and Increment 8.
    ''' </summary>
    Friend Sub AdjustForEmptyLI()
        'Check if the section list contains records. If not, create one.

        If Me.HelixEnd.Li.Count = 0 Then
            Dim L As New Lsection(3, 0)
            L.NonHelicalIndex = 0
            L.LowerBound = 20
            L.UpperBound = HelixEnd.Lfix + Me.HelixStart.Lfree
            L.Increment = L.UpperBound
            Me.HelixEnd.Li.Add(L)
        End If

    End Sub
    'update datagriview cells dynamically
    Friend Sub CellValueChanged(ByVal A As Object, ByVal B As System.Windows.Forms.DataGridViewCellEventArgs) Handles CellGrid.CellValueChanged
        ' The pile is rebuilt only while IsDirty is True, so code that writes cells with the flag
        ' cleared does not trigger a rebuild.
        If Me.IsDirty = True Then
            updateFormToPile(CellGrid, LayerTypeColumn)
            GraphicsUpdate()
        End If
    End Sub
    Private Sub ScaleToFit_CheckedChanged(ByVal A As Object, ByVal B As System.EventArgs) Handles ScaleToFitCheckBox.CheckedChanged

        GraphicsUpdate()
    End Sub

    Private Sub NH_TXT_Lfree_Validated(ByVal A As Object, ByVal B As System.EventArgs) Handles FreeLengthTextBox3.Validated

        ' Each Validated handler clears the error text that the matching Validating handler sets
        ' when it fails.
        ValidationErrors.SetError(A, "")

    End Sub
    Private Sub NH_TXT_Lfix_Validated(ByVal A As Object, ByVal B As System.EventArgs) Handles FixedLengthTextBox2.Validated

        ValidationErrors.SetError(A, "")

    End Sub
    Private Sub NH_TXT_Angle_Validated(ByVal A As Object, ByVal B As System.EventArgs) Handles AngleTextBox2.Validated

        ValidationErrors.SetError(A, "")

    End Sub
    Private Sub NH_TXT_Z_Validated(ByVal A As Object, ByVal B As System.EventArgs) Handles ZTextBox2.Validated

        ValidationErrors.SetError(A, "")

    End Sub
    Private Sub NH_TXT_X_Validated(ByVal A As Object, ByVal B As System.EventArgs) Handles XTextBox2.Validated

        ValidationErrors.SetError(A, "")

    End Sub
    ''' <summary>
    ''' ValidatePositiveNumber and CDbl throw on bad input, and the Catch cancels the event, which
    ''' keeps focus on the box and shows the message. Values under 60 prompt a units warning in both
    ''' unit systems, and Yes replaces the value.
    ''' </summary>
    Private Sub NH_TXT_Lfree_Validating(ByVal A As Object, ByVal B As System.ComponentModel.CancelEventArgs) Handles FreeLengthTextBox3.Validating
        Dim PropertyValue As Double
        Dim message As String
        Dim caption As String

        Try
            ValidatePositiveNumber(A)
            PropertyValue = CDbl(A.Text)

            caption = UnitConversions.AppTitle & " - Warning"
            If ModMain.LangNumber = 1 Then
                caption = UnitConversions.AppTitle & " - Waarschuwing"
            End If

            If (CountryLookup.DesignSections(RowCount).ProjectInfo.UnitSystem = 1) Then
                If PropertyValue < 60 Then

                    message = "The value entered is relatively small" & vbCrLf
                    message = message & "Please check whether you entered the value in the correct units" & vbCrLf
                    If ModMain.LangNumber = 1 Then
                        message = "De waarde is betrekkelijk klein ingevuld." & vbCrLf
                        message = message & "Controleer a.u.b. of u de waarde in de juiste eenheden hebt ingevoerd." & vbCrLf

                    End If
                    If MsgBox(message, vbYesNo, caption) = vbYes Then
                        A.Text = 5
                        PropertyValue = 60 'inches
                    End If


                End If
            Else
                If PropertyValue < 60 Then
                    message = "The value entered is relatively small" & vbCrLf
                    message = message & "Please check whether you entered the value in the correct units" & vbCrLf
                    If ModMain.LangNumber = 1 Then
                        message = "De waarde is betrekkelijk klein ingevuld." & vbCrLf
                        message = message & "Controleer a.u.b. of u de waarde in de juiste eenheden hebt ingevoerd." & vbCrLf
                    End If
                    If MsgBox(message, vbYesNo, caption) = vbYes Then
                        A.Text = 83.0
                        PropertyValue = 83 'mm
                    End If

                End If
            End If


            ' This floor uses PropertyValue, which changes only when the warning is accepted. For
            ' example, 10 with No gives a text of 16, while 10 with Yes in the other unit system
            ' gives 83.
            If PropertyValue < 16 Then

                A.text = 16.0

            End If

        Catch ex As Exception
            'cancel the event
            B.Cancel = True
            ValidationErrors.SetError(A, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' A value under the anchor's minimum fixed length, rounded to 2 places, shows a message, and
    ''' the minimum is then written to FixedLengthTextBox.
    ''' </summary>
    Private Sub NH_TXT_Lfix_Validating(ByVal A As Object, ByVal B As System.ComponentModel.CancelEventArgs) Handles FixedLengthTextBox2.Validating
        Dim PropertyValue As Double
        Dim message As String
        Dim caption As String

        Try
            ValidatePositiveNumber(A)
            PropertyValue = CDbl(A.Text)

            caption = UnitConversions.AppTitle & " - Warning"
            If ModMain.LangNumber = 1 Then
                caption = UnitConversions.AppTitle & " - Waarschuwing"
            End If

            'minimum toegestaand aantal schroeven. sterke overschrijding indien voor niet-continue lift
            Dim MinLfix As Double
            ' Math.Max turns a SelectedIndex of -1 (nothing selected) into 0, so the lookup never
            ' uses a negative index.
            MinLfix = Round(CountryLookup.HelicalAnchors(Math.Max(AnchorComboBox.SelectedIndex, 0)).Return_MinFixedLength, 2)

            If PropertyValue < MinLfix Then
                message = "Minimum Lfix = " & MinLfix & " " & CountryLookup.GeneralInfo.pan & " (changed)"
                If ModMain.LangNumber = 1 Then
                    message = "Minimum Lfix = " & MinLfix & " " & CountryLookup.GeneralInfo.pan & " (changed)"
                End If
                ' The Yes/No result is not read, so the minimum is written whichever button is
                ' pressed.
                MsgBox(message, vbYesNo, Nothing)
                FixedLengthTextBox.Text = (MinLfix)
            End If

        Catch ex As Exception
            'cancel the event
            B.Cancel = True
            ValidationErrors.SetError(A, ex.Message)


        End Try

    End Sub
    ''' <summary>
    ''' While ZTextBox is enabled, the value must lie between ThicknessValue and PitchValue
    ''' inclusive. Both fields start at 0, so until they are assigned only 0 passes.
    ''' </summary>
    Private Sub NH_TXT_Z_Validating(ByVal A As Object, ByVal B As System.ComponentModel.CancelEventArgs) Handles ZTextBox2.Validating
        Dim PropertyValue As Double
        Try
            ValidateNumber(A)
            PropertyValue = CDbl(A.Text)
            Dim lfct As Double = CDbl(ZTextBox.Text)
            If ZTextBox.Enabled = True Then
                If PropertyValue < ThicknessValue Or PropertyValue > PitchValue Then Throw New Exception("Lfree should be: " & Round(ThicknessValue, 2) & " /" & Round(PitchValue, 2))
            End If
        Catch ex As Exception
            'cancel the event
            B.Cancel = True
            ValidationErrors.SetError(A, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as the Z check, using the ShaftLength and ShaftDiameter fields as the bounds
    ''' while XTextBox is enabled.
    ''' </summary>
    Private Sub NH_TXT_X_Validating(ByVal A As Object, ByVal B As System.ComponentModel.CancelEventArgs) Handles XTextBox2.Validating
        Dim PropertyValue As Double
        Try
            ValidateNumber(A)
            PropertyValue = CDbl(A.Text)
            Dim lfct As Double = CDbl(ZTextBox.Text)
            If XTextBox.Enabled = True Then
                If PropertyValue < ShaftLength Or PropertyValue > ShaftDiameter Then Throw New Exception("Lfree should be: " & Round(ShaftLength, 2) & " /" & Round(ShaftDiameter, 2))
            End If
        Catch ex As Exception
            'cancel the event
            B.Cancel = True
            ValidationErrors.SetError(A, ex.Message)
        End Try

    End Sub
    Private Sub NH_TXT_Angle_Validating(ByVal A As Object, ByVal B As System.ComponentModel.CancelEventArgs) Handles AngleTextBox2.Validating
        Dim PropertyValue As Double
        Dim minvalue As Double = 8
        Dim maxvalue As Double = 90
        Try
            ValidateNumber(A)
            PropertyValue = CDbl(A.Text)
            ' Outside 8 to 90 inclusive, the message box is shown and then the exception is
            ' thrown, so the Catch cancels validation and sets the same text as the error.
            If PropertyValue < minvalue Or PropertyValue > maxvalue Then
                Dim message As String = "Value must be between: " & minvalue & " and " & maxvalue & "."
                MsgBox(message, vbOKOnly, "...")
                Throw New Exception(message)
            End If

            If PropertyValue < 88 And PropertyValue > 324 Then
                If Not MsgBox("Warning: Ranges between 88 < δ < 324° are unrealistic. " & vbCrLf & "Python engine may therefore not yield valid pile results. Continue input?", MsgBoxStyle.OkCancel, "Warning") = vbOK Then
                    Throw New Exception("Warning")
                End If

            End If
            If PropertyValue < 479 And PropertyValue > 722 Then
                If Not MsgBox("Warning: Ranges between 88 < δ < 324° are unrealistic. " & vbCrLf & "Python engine may therefore not yield valid pile results. Continue input?", MsgBoxStyle.OkCancel, "Warning") = vbOK Then
                    Throw New Exception("Warning")
                End If

            End If

            If PropertyValue < 723 And PropertyValue > 724 Then
                If Not MsgBox("Warning: Ranges between 88 < δ < 324° are unrealistic. " & vbCrLf & "Python engine may therefore not yield valid pile results. Continue input?", MsgBoxStyle.OkCancel, "Warning") = vbOK Then
                    Throw New Exception("Warning")
                End If

            End If

        Catch ex As Exception
            'cancel the event
            B.Cancel = True
            ValidationErrors.SetError(A, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Index 1 shows FirstPanel, 0 or 2 shows BellPanel, 0 shows ConcretePanel, and 5 shows
    ''' ButtonPanel. For example, index 3 hides all four panels.
    ''' </summary>
    Private Sub CBX_PileTypeMethod_SelectedIndexChanged(ByVal A As Object, ByVal B As System.EventArgs) Handles PileTypeCombo.SelectedIndexChanged
        Dim vis_compmethod As Boolean = False
        Dim vis_nht As Boolean = False 'gewijzigd 1-3-2021
        If PileTypeCombo.SelectedIndex = 1 Then vis_compmethod = True

        If PileTypeCombo.SelectedIndex = 0 Or PileTypeCombo.SelectedIndex = 2 Then vis_nht = True 'aangepast 1-3-2021

        Me.FirstPanel.Visible = vis_compmethod
        Me.BellPanel.Visible = vis_nht

        If PileTypeCombo.SelectedIndex = 0 Then
            Me.ConcretePanel.Visible = True
        Else
            Me.ConcretePanel.Visible = False
        End If


        If PileTypeCombo.SelectedIndex = 5 Then
            Me.ButtonPanel.Visible = True
        Else
            Me.ButtonPanel.Visible = False
        End If

    End Sub
    Private Sub DataGridView1_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles CellGrid.CellMouseUp
        'als combobox is, dan exit edit en laat indexchanged event vuren op het moment dat de gebruiker in een andere cel klikt (mouse up)
        If e.ColumnIndex = 3 And e.RowIndex <> -1 Then
            ' Header clicks have RowIndex -1 and are skipped; for data rows in column 3, ending
            ' the edit commits the value when the mouse is released.
            CellGrid.EndEdit()
        End If

    End Sub
    Public Sub dataGridView1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CellGrid.CurrentCellDirtyStateChanged
        If CellGrid.IsCurrentCellDirty Then
            ' Committing as soon as the cell turns dirty makes check box and combo changes raise
            ' CellValueChanged immediately.
            CellGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
#End Region

End Class
