Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form


    'db
    Private Sub BTN_DataBaseSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataBaseSaveButton.Click

        ' Saves only the section selected in SectionList. Its Name is offered as the file name,
        ' and because AddExtension is set the dialog appends .XML when the user types no
        ' extension. A failure in SaveXMLFile is caught and shown with the full exception text, so
        ' the form stays open.
        Dim ProgramDBDirectory As String = UnitConversions.ProjectFolder & "\Helicals"
        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        Dim ind As Integer = Me.SectionList.SelectedIndex

        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "XML"
        SaveFileDialog1.Title = "Αποθήκευση Δεδομένων"
        SaveFileDialog1.InitialDirectory = ProgramDBDirectory
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.FileName = _sections(ind).Name
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                _sections(ind).SaveXMLFile(SaveFileDialog1.FileName)
            Catch Ex As Exception
                MsgBox(Ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " : Πρόβλημα Αποθήκευσης Δεδομένων")
            End Try
        End If

    End Sub
    'new
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionButton.Click

        ' ReDim Preserve with upper bound 0 shrinks _sections to its first element, keeps that
        ' element's data and drops every other section. The list is then rebuilt to match, so list
        ' positions and array indices stay aligned, as the other handlers assume.
        ReDim Preserve _sections(0)
        Me.SectionList.Items.Clear()
        Me.SectionList.Items.Add(_sections(0).Name)
        Me.SectionList.SelectedIndex = 0


    End Sub

    ''' <summary>
    ''' Loads a section from an XML file into a scratch Helical_Anchor first. A file that
    ''' OpenFromXML rejects therefore leaves _sections and the list untouched.
    ''' </summary>
    Private Sub BTN_DataBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataBaseButton.Click

        Dim ProgramDBDirectory As String = UnitConversions.ProjectFolder & "\Helicals"
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog()
        Dim ind As Integer = Me.SectionList.SelectedIndex

        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "XML"
        OpenFileDialog1.Title = "Διαβάσμα Δεδομένων Ελικοειδούς"
        OpenFileDialog1.InitialDirectory = ProgramDBDirectory
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim tmp As New MOD_Helical.Helical_Anchor
            If tmp.OpenFromXML(OpenFileDialog1.FileName) Then
                Dim message As String = "Δημιουργία νέου στοιχείου?"
                Dim answer As MsgBoxResult
                ' The user is asked about appending only when _isDirty is False. When it is True,
                ' the loaded data always overwrites the selected slot without a prompt.
                If Me._isDirty = False Then
                    answer = MsgBox(message, vbYesNo, UnitConversions.AppTitle & " : Παρατήρηση")
                    If answer = vbYes Then
                        ' Appends one slot. With sections 0..2 the upper bound is 2, so ind
                        ' becomes 3 and the array grows to four elements; the list item is added
                        ' at the same position.
                        ind = _sections.GetUpperBound(0) + 1
                        ReDim Preserve _sections(ind)
                        _sections(ind) = New MOD_Helical.Helical_Anchor
                        Me.SectionList.Items.Add(tmp.Name)
                    Else
                        Me.SectionList.Items.Item(ind) = tmp.Name
                    End If
                Else
                    Me.SectionList.Items.Item(ind) = tmp.Name
                End If
                ' Every branch leaves ind pointing at the target slot. The loaded data is copied
                ' into it, then the list selection and the form controls are refreshed from that
                ' section.
                tmp.Copy(tmp, _sections(ind))
                Me.SectionList.SelectedIndex = ind
                UpdateHelicalForm(_sections(ind), 0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the fields that fit the chosen section type and relabels the two dimension labels. It
    ''' runs when code sets SelectedIndex too, so it touches only controls, never the section data.
    ''' </summary>
    Private Sub CBX_SectionType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionTypeBox.SelectedIndexChanged

        ' Integer to Boolean: 1 becomes True and 0 becomes False. HasPipePart is never cleared
        ' below, so PerPanel stays visible for every type.
        Dim HasPipePart As Boolean = 1
        Dim HasSolidPart As Boolean = 1
        Dim tmp1, tmp2 As String

        Select Case Me.SectionTypeBox.SelectedIndex
            Case 0 'pipe
                tmp1 = "D"
                tmp2 = "t"

            Case 1 'pipe+solid
                ' Only the pipe+solid type (index 1) hides the middle-connector thickness fields.
                HasSolidPart = 0
                tmp1 = "d"
                tmp2 = "D"

            Case 2 'solid
                tmp1 = "d"
                tmp2 = "D"

            ' Any other index, such as -1 with no selection, leaves tmp1 and tmp2 unassigned. Both
            ' labels are then set to Nothing and show empty.
            Case Else

        End Select

        'middle connector
        Me.TpLabel.Visible = HasSolidPart
        Me.TpBox.Visible = HasSolidPart
        Me.TpUnitLabel.Visible = HasSolidPart

        'pipe
        Me.PerPanel.Visible = HasPipePart

        'details
        Me.ParameterLabelOne.Text = tmp1
        Me.HeightLabel.Text = tmp2

    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user choice, not when code sets SelectedIndex.
    ''' Loading a section into the form therefore neither overwrites its type nor triggers the
    ''' prompt. The type is stored before asking, so answering No keeps the new type alongside the
    ''' old derived properties.
    ''' </summary>
    Private Sub CBX_SectionType_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionTypeBox.SelectionChangeCommitted

        Dim ind As Integer = Me.SectionList.SelectedIndex
        Dim message As String = "Επανυπολογισμός Χαρακτηριστικών Μγήθους?"
        Dim answer As MsgBoxResult

        _sections(ind).SectionType = Me.SectionTypeBox.SelectedIndex

        answer = MsgBox(message, vbYesNo, " : Παρατήρηση")
        If answer = vbYes Then
            RecalcAndUpdateBasicProperties(_sections(ind), False)
            MsgBox("Τα χαρακτηριστικά έχουν επαναυπολογιστεί !", vbOKOnly, UnitConversions.AppTitle & " : Ενημέρωση")
        End If


    End Sub

    ''' <summary>
    ''' Writes every section to the chosen folder, one file per section, named from the section's
    ''' Name with no extension added here. Sections that share a Name map to the same path.
    ''' </summary>
    Private Sub BTN_Save_ALL_ToDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAllButton.Click

        Dim ProgramDBDirectory As String = UnitConversions.ProjectFolder & "\Helicals"
        Dim FolderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog
        Dim AllHelicalDataFile As String
        Dim ind As Int32

        FolderBrowserDialog1.Description = "Φάκελος για Αποθήκευση Όλων των αρχείων δεδομένων Ελικοειδών"
        FolderBrowserDialog1.SelectedPath = ProgramDBDirectory

        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Try
                Dim AllHelicalDataFileDir As String = FolderBrowserDialog1.SelectedPath
                For ind = 0 To _sections.GetUpperBound(0)
                    AllHelicalDataFile = FolderBrowserDialog1.SelectedPath & "\" & _sections(ind).Name
                    _sections(ind).SaveXMLFile(AllHelicalDataFile)
                Next ind
            Catch Ex As Exception
                ' An exception ends the loop, so sections after the failing one are not written.
                ' ind still holds the failing index, so the message names that section.
                MsgBox(Ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " : Πρόβλημα Αποθήκευσης Δεδομένων Ελικοειδούς στο " & _sections(ind).Name)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when code sets Checked, so this handler only toggles panel
    ''' visibility. The model is written in the Click handler below, which responds to the user.
    ''' </summary>
    Private Sub CHK_HasMechanicalConnection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MechanicalConnectionCheck.CheckedChanged

        Me.ConnectionPanel.Visible = Me.MechanicalConnectionCheck.Checked

    End Sub
    Private Sub CHK_HasMechanicalConnection_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MechanicalConnectionCheck.Click

        Dim ind As Int32 = Me.SectionList.SelectedIndex
        _sections(ind).HasMechanicalConnection = Me.MechanicalConnectionCheck.Checked

    End Sub

    ''' <summary>
    ''' Shared by the manufacturer buttons; the dialog opens in the Helicals subfolder named by
    ''' manufacturer, which is only read here despite ByRef. Unlike the database load, it always
    ''' asks whether to append a new section.
    ''' </summary>
    Private Sub OpenStandardManufacturer(ByRef manufacturer As String)

        Dim ProgramDBDirectory As String = UnitConversions.ProjectFolder & "\Helicals\" & manufacturer
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog()
        Dim ind As Integer = Me.SectionList.SelectedIndex

        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "XML"
        OpenFileDialog1.Title = "Διαβάσμα Δεδομένων Ελικοειδούς Χάλυβα"
        OpenFileDialog1.InitialDirectory = ProgramDBDirectory
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim tmp As New MOD_Helical.Helical_Anchor
            If tmp.OpenFromXML(OpenFileDialog1.FileName) = True Then

                Dim message As String = "Δημιουργία νέου στοιχείου?"
                Dim answer As MsgBoxResult
                answer = MsgBox(message, vbYesNo, UnitConversions.AppTitle & " : Παρατήρηση")
                If answer = vbYes Then
                    ind = _sections.GetUpperBound(0) + 1
                    ReDim Preserve _sections(ind)
                    _sections(ind) = New MOD_Helical.Helical_Anchor
                    ' This placeholder text is replaced a few lines down by the loaded section's
                    ' Name, once the copy has filled the new slot.
                    Me.SectionList.Items.Add("Νέο στοιχείο")
                End If

                ' When the answer is No, ind still holds the selected index, so the loaded data
                ' overwrites the current section.
                tmp.Copy(tmp, _sections(ind))
                Me.SectionList.Items.Item(ind) = _sections(ind).Name
                Me.SectionList.SelectedIndex = ind
                UpdateHelicalForm(_sections(ind), 0)

            End If
        End If

    End Sub
    Private Sub BTN_CHANCE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChanceButton.Click

        Dim manufacturer As String = "Χειρικοί Ορισμοί"
        OpenStandardManufacturer(manufacturer)

    End Sub

    Private Sub CHK_HasExternalPipe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExternalPipeCheck.CheckedChanged

        Me.ExternalPipeGroup.Enabled = Me.ExternalPipeCheck.Checked

    End Sub
    ''' <summary>
    ''' Clicking the external pipe box clears HasExternalRC every time. CHK_UseRC_Click in turn sets
    ''' the pipe flag, so the two options are adjusted from both sides.
    ''' </summary>
    Private Sub CHK_HasExternalPipe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExternalPipeCheck.Click

        Dim ind As Int32 = Me.SectionList.SelectedIndex
        _sections(ind).HasExternalPipe = Me.ExternalPipeCheck.Checked
        _sections(ind).HasExternalRC = False

    End Sub

    'McClean
    Private Sub BTN_McClean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles McCleanButton.Click

        Dim manufacturer As String = "McClean"
        OpenStandardManufacturer(manufacturer)

    End Sub

    'pipe properties
    Private Sub TXT_PIPE_Dp_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DpPipeTextBox.Validating

        ' Every Validating handler here follows one pattern. A throw from the UnitConversions
        ' check cancels the focus change and shows the exception message on the control through
        ' ValidationErrors. The matching Validated handler clears that error and writes the
        ' accepted text to the section.
        Dim Value As Double
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub
    Private Sub TXT_PIPE_Dp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DpPipeTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        ' Validated runs only after Validating passed, so sender.Text holds a checked number here.
        ' Assigning it to the Double property relies on late-bound string conversion.
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        ' The old diameter is kept so that the prompt below appears only on a real change;
        ' re-entering the same value skips it.
        Dim Dp As Double = _sections(ind).ExternalPipe.Dp
        _sections(ind).ExternalPipe.Dp = sender.Text
        ' Caps the wall thickness: Tp becomes the smaller of its current value and Dp divided by
        ' GetDouble(11). Shrinking the diameter can lower Tp, but enlarging it never raises Tp.
        Dim Factor As Double = _sections(ind).ExternalPipe.Dp / NumericConstants.GetDouble(11)
        Dim tp As Double = Math.Min(Factor, _sections(ind).ExternalPipe.Tp)
        _sections(ind).ExternalPipe.Tp = tp

        If Dp <> _sections(ind).ExternalPipe.Dp Then
            Dim message As String = "Επανυπολογισμός Χαρακτηριστικών Εξωτερικού Σωλήνα?"
            Dim answer As MsgBoxResult
            answer = MsgBox(message, vbYesNo, " : Παρατήρηση")
            If answer = vbYes Then
                RecalcAndUpdateExternalCasingProperties(_sections(ind))
            End If
        End If

    End Sub
    Private Sub TXT_PIPE_tp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopPipeTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        ' As with Dp, the previous thickness is kept so the recalculation prompt appears only when
        ' the stored value actually changes.
        Dim tp As Double = _sections(ind).ExternalPipe.Tp
        _sections(ind).ExternalPipe.Tp = sender.Text

        If tp <> _sections(ind).ExternalPipe.Tp Then
            Dim message As String = "Επανυπολογισμός Χαρακτηριστικών Εξωτερικού Σωλήνα?"
            Dim answer As MsgBoxResult
            answer = MsgBox(message, vbYesNo, " : Παρατήρηση")
            If answer = vbYes Then
                RecalcAndUpdateExternalCasingProperties(_sections(ind))
            End If
        End If

    End Sub
    Private Sub TXT_PIPE_tp_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TopPipeTextBox.Validating

        Dim Value As Double
        Try
            Dim ind As Int32 = Me.SectionList.SelectedIndex
            ' The upper bound is a multiple of the stored ExternalPipe.Dp, so it follows the last
            ' validated diameter. The lower bound comes from NumericConstants and the last
            ' argument from GeneralInfo.d.
            UnitConversions.ValidateNumber(sender, NumericConstants.GetDouble(426), NumericConstants.GetDouble(17) * _sections(ind).ExternalPipe.Dp, CountryLookup.Project3D.GeneralInfo.d)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub
    Private Sub TXT_PIPE_Ap_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ApPipeTextBox.Validated

        ' Area, inertia, section moduli and J are stored exactly as typed, with no recalculation
        ' prompt, unlike Dp and Tp.
        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        Dim Ap As Double = _sections(ind).ExternalPipe.A
        _sections(ind).ExternalPipe.A = sender.Text

    End Sub
    Private Sub TXT_PIPE_Ap_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ApPipeTextBox.Validating

        Dim Value As Double
        Try

            Dim ind As Int32 = Me.SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub
    Private Sub TXT_PIPE_Ixx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeIxxTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        _sections(ind).ExternalPipe.I = sender.Text

    End Sub
    Private Sub TXT_PIPE_Ixx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PipeIxxTextBox.Validating

        Dim Value As Double
        Try

            Dim ind As Int32 = Me.SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try

    End Sub
    Private Sub TXT_PIPE_Sxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeSxxTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        _sections(ind).ExternalPipe.Sxx = sender.Text

    End Sub
    Private Sub TXT_PIPE_Zxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeZxxTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        _sections(ind).ExternalPipe.Zxx = sender.Text

    End Sub
    Private Sub TXT_PIPE_J_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles JPipeTextBox.Validated

        Me.ValidationErrors.SetError(CType(sender, Control), "")
        Dim tmp1 As String = sender.Name
        Dim ind As Int32 = Me.SectionList.SelectedIndex
        Dim J As Double = _sections(ind).ExternalPipe.J
        _sections(ind).ExternalPipe.J = sender.Text

    End Sub

End Class
