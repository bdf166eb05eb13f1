Imports System.ComponentModel

Partial Public Class FRM_ConcreteSectionsNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the Y bar count for the section selected in SectionList. Any exception lands in the
    ''' Catch: from the validator, from converting the text, or from indexing _sections while
    ''' SectionList has no selection (SelectedIndex -1). The Catch cancels the event, so focus stays
    ''' in the box and InputErrorProvider shows the message.
    ''' </summary>
    Private Sub TXT_PrestressNy_Validating(sender As Object, e As CancelEventArgs) Handles PrestressNbarsYBox.Validating
        Try
            ValidateNumber(sender)
            Dim m1 As Double = sender.Text
            ' Converting text to Integer rounds to the nearest whole number, with halves going to
            ' even: "3.7" stores 4 and "2.5" stores 2.
            Dim nrebars As Integer = PrestressNbarsYBox.Text
            _sections(SectionList.SelectedIndex).Prestress.PrestressSet_NbarsY = nrebars
            ' Writing the rounded count back makes the box show exactly the number that was
            ' stored.
            sender.Text = nrebars
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the bar-count pattern for a positive Double, but the value goes into
    ''' Prestress.ConcreteEfficiency unrounded and the box text is left as typed.
    ''' </summary>
    Private Sub TXT_PRS_ce_Validating(sender As Object, e As CancelEventArgs) Handles CeBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            Dim ce As Double = CeBox.Text
            _sections(SectionList.SelectedIndex).Prestress.ConcreteEfficiency = ce
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PRS_ti_validating(sender As Object, e As CancelEventArgs) Handles TendonTiTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            Dim ti As Double = TendonTiTextBox.Text
            _sections(SectionList.SelectedIndex).Prestress.InitialStress = ti
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PRS_tf_validating(sender As Object, e As CancelEventArgs) Handles TendonTfTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            Dim tf As Double = TendonTfTextBox.Text
            _sections(SectionList.SelectedIndex).Prestress.FinalStress = tf
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PRS_td_validating(sender As Object, e As CancelEventArgs) Handles TdBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            Dim td As Double = TdBox.Text
            _sections(SectionList.SelectedIndex).Prestress.DesignStress = td
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_PRS_h_validating(sender As Object, e As CancelEventArgs) Handles HBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            ' A value above BinaryResources.GetDouble(88) is not rejected: the box is reset to
            ' "0", and 0 is what gets stored in Prestress.Height.
            If m1 > BinaryResources.GetDouble(88) Then HBox.Text = "0"
            Dim prestressHeight As Double = HBox.Text
            _sections(SectionList.SelectedIndex).Prestress.Height = prestressHeight
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when code sets Checked, so the panel follows the box whenever a
    ''' section is loaded, while the model is written only from Click.
    ''' </summary>
    Private Sub CHK_PRS_JackLimit_CheckedChanged(sender As Object, e As EventArgs) Handles JackAtStressLimitCheck.CheckedChanged
        JackPanel.Visible = JackAtStressLimitCheck.Checked
    End Sub

    ''' <summary>
    ''' Click comes from the user and not from setting Checked in code, so loading a section never
    ''' writes jackAtStressLimit back. The guard skips the write when no section is selected.
    ''' </summary>
    Private Sub CHK_PRS_JackLimit_Click(sender As Object, e As EventArgs) Handles JackAtStressLimitCheck.Click
        If Not SectionList.SelectedIndex < 0 Then
            _sections(SectionList.SelectedIndex).Prestress.jackAtStressLimit = JackAtStressLimitCheck.Checked
        End If
    End Sub

    Private Sub TXT_PRS_JACK_MAX_P_validating(sender As Object, e As CancelEventArgs) Handles JackMaxPTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim m1 As Double = sender.Text
            ' Same cap as the height box: a percentage above BinaryResources.GetDouble(88) becomes
            ' 0.
            If m1 > BinaryResources.GetDouble(88) Then JackMaxPTextBox.Text = "0"
            Dim jackPercentage As Double = JackMaxPTextBox.Text
            _sections(SectionList.SelectedIndex).Prestress.jackPercentage = jackPercentage
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised only for picks the user makes, so this is where the
    ''' combo's choice changes a section's ClearanceType and recomputes its layer values.
    ''' </summary>
    Private Sub CBX_CLEAR_SelectedValCommit(sender As Object, e As EventArgs) Handles ClearComboBox.SelectionChangeCommitted
        If Not SectionList.SelectedIndex < 0 Then
            Dim previous As Integer = _sections(SectionList.SelectedIndex).ClearanceType
            Dim newChoice As Integer = ClearComboBox.SelectedIndex
            _sections(SectionList.SelectedIndex).ClearanceType = newChoice
            ' An unselected combo gives -1, which is stored as 0; for example, a previous type 1
            ' with index -1 becomes ClearanceType 0 and triggers a recompute.
            _sections(SectionList.SelectedIndex).ClearanceType = Math.Max(_sections(SectionList.SelectedIndex).ClearanceType, 0)

            ' Picking the entry that is already current leaves the layer values untouched; only a
            ' real change recomputes them and refreshes the boxes.
            If Not previous = _sections(SectionList.SelectedIndex).ClearanceType Then
                Select Case _sections(SectionList.SelectedIndex).ClearanceType
                    Case 0
                        ' C for all layers
                        _sections(SectionList.SelectedIndex).SetCvalueAll()
                    Case 1
                        ' Cclear from C
                        _sections(SectionList.SelectedIndex).SetCclearFromC()
                End Select
                UpdateClearanceValues(_sections(SectionList.SelectedIndex))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the first rebar group's value for the section's clearance type: CentreCoord for 0 and
    ''' Cclear for 1. A Nothing or zero-length layer array (upper bound -1) shows "0", and any other
    ''' type leaves the box text unchanged.
    ''' </summary>
    Private Sub UpdateCvalueTextBoxFromSection(ByRef section As SectionModule.ConcreteSection, ByRef layer As SectionModule.RebarGroup(), ByRef textB As TextBox)

        If layer Is Nothing Then
            textB.Text = "0"
            Exit Sub
        ElseIf layer.GetUpperBound(0) < 0 Then
            textB.Text = "0"
            Exit Sub
        End If

        Select Case section.ClearanceType
            Case 0
                textB.Text = layer(0).CentreCoord
            Case 1
                textB.Text = layer(0).Cclear
        End Select

    End Sub
    ''' <summary>
    ''' Recomputes the derived layer values for the current ClearanceType, then refreshes the boxes.
    ''' A type other than 0 or 1 skips the recompute but still refreshes.
    ''' </summary>
    Private Sub SetAndUpdateCvaluesAndTextBoxes(ByRef section As SectionModule.ConcreteSection)
        Select Case section.ClearanceType
            Case 0
                ' Cclear from C
                section.SetCclearFromC()
            Case 1
                ' C for all layers
                section.SetCvalueAll()
        End Select

        UpdateClearanceValues(section)

    End Sub
    ''' <summary>
    ''' Both top boxes read the first group of RStop, and the bottom box reads RSbot; each shows C
    ''' or Cclear according to ClearanceType.
    ''' </summary>
    Private Sub UpdateClearanceValues(ByRef section As SectionModule.ConcreteSection)

        UpdateCvalueTextBoxFromSection(section, section.RStop, CclearStopBox)
        UpdateCvalueTextBoxFromSection(section, section.RStop, CvalueStopBox)
        UpdateCvalueTextBoxFromSection(section, section.RSbot, CvalueBottomBox)

    End Sub

    ''' <summary>
    ''' Also raised when code sets SelectedIndex, so the boxes follow every change of the combo.
    ''' Unlike the commit handler, it never changes the section itself.
    ''' </summary>
    Private Sub CBX_CLEAR_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ClearComboBox.SelectedIndexChanged
        If Not SectionList.SelectedIndex < 0 Then
            UpdateClearanceValues(_sections(SectionList.SelectedIndex))
        End If
    End Sub

End Class
