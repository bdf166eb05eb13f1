Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends a steel material. Both steel arrays grow to the new upper bound ll, and the new
    ''' index entry is set to -1. The material is loaded from the database by MaterialComboBox.Text,
    ''' its name is added to SteelList, and its values are written into a new SteelGrid row before
    ''' Update_STL_Panel shows it.
    ''' </summary>
    Private Sub BTN_AddSteel_Click(sender As Object, e As EventArgs) Handles AddButton.Click

        Dim ll As Integer

        Try
            ' ll is the current upper bound plus NumericConstants.phn(0). If _steelMaterials is
            ' not yet allocated, GetUpperBound throws and ll falls back to
            ' NumericConstants.phn(1).
            ll = _steelMaterials.GetUpperBound(NumericConstants.phn(1))
            ll += NumericConstants.phn(0)
        Catch ex As Exception
            ll = NumericConstants.phn(1)
        End Try

        ReDim Preserve _steelMaterials(0 To ll)

        ReDim Preserve _steelIndices(0 To ll)

        _steelIndices(ll) = -1

        Dim selectedIndex As Integer
        Try
            selectedIndex = MaterialComboBox.SelectedIndex
        Catch ex As Exception
            selectedIndex = NumericConstants.phn(1)
        End Try

        If selectedIndex < NumericConstants.phn(1) Then selectedIndex = NumericConstants.phn(1)

        Try
            MaterialRoutines.Material_fromSteelWDatabase(MaterialComboBox.Text, _databasePath, _steelMaterials(ll), CountryLookup.Project3D.GeneralInfo.UnitSystem)

            SteelList.Items.Add(_steelMaterials(ll).Name)

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try

        ' These writes run before SteelGrid.Rows.Add, so when row ll does not exist yet they fail
        ' and are caught. The same cells are written again after the row is added, outside any
        ' Try.
        Try
            SteelGrid(NumericConstants.phn(1), ll).Value = _steelMaterials(ll).Name
            SteelGrid(NumericConstants.phn(0), ll).Value = _steelMaterials(ll).Stresses
            SteelGrid(NumericConstants.phn(3), ll).Value = _steelMaterials(ll).ElasticModulus
            SteelGrid(NumericConstants.phn(2), ll).Value = _steelMaterials(ll).UnitWeight
        Catch ex As Exception
        End Try

        SteelGrid.Rows.Add()
        SteelGrid(NumericConstants.phn(1), ll).Value = _steelMaterials(ll).Name
        SteelGrid(NumericConstants.phn(0), ll).Value = _steelMaterials(ll).Stresses
        SteelGrid(NumericConstants.phn(3), ll).Value = _steelMaterials(ll).ElasticModulus
        SteelGrid(NumericConstants.phn(2), ll).Value = _steelMaterials(ll).UnitWeight

        Update_STL_Panel(_steelMaterials(ll))
    End Sub

    ''' <summary>
    ''' Refills targetList with each material's Name, from index phn(1) up to the array's upper
    ''' bound. An unnamed material is listed by its index, so material 2 with an empty name shows as
    ''' 2. If the array is Nothing the loop throws and the list stays empty.
    ''' </summary>
    Private Sub Update_LST_Mat(ByRef targetList As ListBox, ByRef materials() As MaterialRoutines.Material)

        Try
            targetList.Items.Clear()
        Catch ex As Exception

        End Try

        Dim j As String

        Try
            For i As Integer = NumericConstants.phn(1) To materials.GetUpperBound(NumericConstants.phn(1))
                j = materials(i).Name
                If j = "" Then j = i
                targetList.Items.Add(j)
            Next i

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same listing for GFRP laminates held in a List, with the upper limit taken from Count minus
    ''' phn(0).
    ''' </summary>
    Private Sub Update_LST_GFRP_Mat(ByRef targetList As ListBox, ByRef laminates As List(Of MaterialLibrary.Laminate))

        Try
            targetList.Items.Clear()
        Catch ex As Exception

        End Try

        Dim j As String

        Try
            For i As Integer = NumericConstants.phn(1) To laminates.Count - NumericConstants.phn(0)
                j = laminates(i).Name
                If j = "" Then j = i
                targetList.Items.Add(j)
            Next i

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the selected concrete material in the panel. With no selection the index is -1, the
    ''' array access throws and the panel keeps its previous values.
    ''' </summary>
    Private Sub LST_CONC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConcreteList.SelectedIndexChanged
        Dim ll As Integer

        Try
            ll = ConcreteList.SelectedIndex
            Update_Conc_Panel(_concreteMaterials(ll))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the material's fields into the concrete boxes. Each box's Validated handler later
    ''' writes edits back to the material at whatever ConcreteList.SelectedIndex is at that moment.
    ''' </summary>
    Private Sub Update_Conc_Panel(ByRef mat As MaterialRoutines.Material)
        CustomNameTextBox.Text = mat.Name
        _elasticityBox.Text = mat.ElasticModulus
        FctpTextBox.Text = mat.SecondaryStrength
        ConcreteStrengthTextBox.Text = mat.CompressiveStrength
        ConcreteTextBox.Text = mat.UnitWeight
        ConcVInput.Text = mat.PoissonRatio
    End Sub
    ''' <summary>
    ''' SectionGrid is cleared on every selection change, even while _isLoaded is True. The panel is
    ''' only refilled when _isLoaded is False.
    ''' </summary>
    Private Sub LST_STL_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SteelList.SelectedIndexChanged
        Dim ll As Integer
        Try
            SectionGrid.Rows.Clear()
        Catch ex As Exception

        End Try
        Try
            ll = SteelList.SelectedIndex
            If Not _isLoaded Then
                Update_STL_Panel(_steelMaterials(ll))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the steel panel, taking Ft and Fu from the element at index phn(1) of Stresses and
    ''' UltimateStresses, then passes the material to Update_DGR_SteelM. There is no Try here, so if
    ''' either array lacks that element the exception goes to the caller.
    ''' </summary>
    Private Sub Update_STL_Panel(ByRef mat As MaterialRoutines.Material)
        SteelNameTextBox.Text = mat.Name
        SteelModulusTextBox.Text = mat.ElasticModulus
        FtValueBox.Text = mat.Stresses(NumericConstants.phn(1))
        SteelUnitWeightTextBox.Text = mat.UnitWeight
        FutValueBox.Text = mat.UltimateStresses(NumericConstants.phn(1))
        SteelVInput.Text = mat.PoissonRatio

        Update_DGR_SteelM(mat)
    End Sub

    Private Sub LST_REB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RebarList.SelectedIndexChanged
        Dim ll As Integer

        Try
            ll = RebarList.SelectedIndex
            Update_REB_Panel(_rebarMaterials(ll))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the rebar material. The yield box reads Stresses at index phn(1), and RValueInput
    ''' shows UltimateStrain.
    ''' </summary>
    Private Sub Update_REB_Panel(ByRef mat As MaterialRoutines.Material)
        RebarNameTextBox.Text = mat.Name
        EsteelTextBox.Text = mat.ElasticModulus
        RebarFyTextBox.Text = mat.Stresses(NumericConstants.phn(1))
        RValueInput.Text = mat.UltimateStrain
    End Sub
    Private Sub LST_User_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SecondaryList.SelectedIndexChanged
        Dim ll As Integer

        Try
            ll = SecondaryList.SelectedIndex
            Update_USER_Panel(_secondaryMaterials(ll))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Update_USER_Panel(ByRef mat As MaterialRoutines.Material)
        UserNameTextBox.Text = mat.Name
        UserTextBox.Text = mat.ElasticModulus
    End Sub

    ''' <summary>
    ''' Throws with a message for text starting with '-', for text IsNumeric rejects, and for a
    ''' value below phn(1). Callers turn the message into e.Cancel plus a ValidationErrors error.
    ''' Empty text fails on the first-character index and surfaces that exception's own message.
    ''' </summary>
    Private Sub ValidatePositiveNumber(box As Object)
        If box.Text(NumericConstants.phn(1)) = "-" Then
            Throw New Exception("Only positive numbers.")
        End If

        Dim IsItNumbre As Boolean = IsNumeric(box.Text)

        If Not IsItNumbre Then
            Throw New Exception("Only positive integer numbers.")
        End If


        If IsItNumbre Then
            If box.Text < NumericConstants.phn(1) Then

                Throw New Exception("Only positive integer numbers.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, a leading minus sign is not an error here. The text is
    ''' replaced by &lt;0 and the method returns before the numeric check.
    ''' </summary>
    Private Sub ValidateNumber(box As Object)
        If box.Text(0) = "-" Then
            box.Text = "<0"
            Exit Sub
        End If

        Dim IsItNumbre As Boolean = IsNumeric(box.Text)

        If Not IsItNumbre Then
            Throw New Exception("Only positive numbers.")
        End If

    End Sub


    ''' <summary>
    ''' Renames the selected concrete material once the name box has validated, clearing any error
    ''' shown for it. An empty name becomes New Material, and the ConcreteList item is replaced so
    ''' the list and array stay aligned. The steel, rebar, secondary and timber name handlers below
    ''' follow the same steps with their own list and array.
    ''' </summary>
    Private Sub TXT_C_Name_Validated(sender As Object, e As EventArgs) Handles CustomNameTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim newName As String = sender.Text


        Dim ll As Integer = ConcreteList.SelectedIndex

        If newName = "" Then newName = "New Material"
        _concreteMaterials(ll).Name = newName

        ConcreteList.Items(ll) = newName
    End Sub


    Private Sub TXT_S_Name_Validated(sender As Object, e As EventArgs) Handles SteelNameTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim newName As String = sender.Text


        Dim ll As Integer = SteelList.SelectedIndex

        If newName = "" Then newName = "New Material"
        _steelMaterials(ll).Name = newName

        SteelList.Items(ll) = newName
    End Sub

    Private Sub TXT_R_Name_Validated(sender As Object, e As EventArgs) Handles RebarNameTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim newName As String = sender.Text

        Dim ll As Integer = RebarList.SelectedIndex

        If newName = "" Then newName = "New Material"
        _rebarMaterials(ll).Name = newName

        RebarList.Items(ll) = newName
    End Sub

    Private Sub TXT_User_Name_Validated(sender As Object, e As EventArgs) Handles UserNameTextBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim newName As String = sender.Text

        Dim ll As Integer = SecondaryList.SelectedIndex

        If newName = "" Then newName = "New Material"
        _secondaryMaterials(ll).Name = newName

        SecondaryList.Items(ll) = newName
    End Sub

    Private Sub TXT_W_Name_Validated(sender As Object, e As EventArgs) Handles TimberNameBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim newName As String = sender.Text


        Dim ll As Integer = OtherList.SelectedIndex

        If newName = "" Then newName = "New Material"
        _otherMaterials(ll).Name = newName

        OtherList.Items(ll) = newName
    End Sub

    ''' <summary>
    ''' Stores the Poisson ratio for the selected concrete material through implicit conversion of
    ''' the text. Validated only runs after TXT_Poisson_Validating did not cancel, so the text has
    ''' already passed its checks.
    ''' </summary>
    Private Sub TXT_V_Conc_Validated(sender As Object, e As EventArgs) Handles ConcVInput.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = ConcreteList.SelectedIndex
        _concreteMaterials(ll).PoissonRatio = sender.Text
    End Sub
    Private Sub TXT_VSteel_Validated(sender As Object, e As EventArgs) Handles SteelVInput.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = SteelList.SelectedIndex
        _steelMaterials(ll).PoissonRatio = sender.Text
    End Sub

    ''' <summary>
    ''' Shared by the steel and concrete Poisson boxes: ValidatePositiveNumber runs first, then the
    ''' value is compared with bounds from NumericConstants.phq. Any exception sets e.Cancel from
    ''' phn(0), keeping focus in the box, and shows its message through ValidationErrors until a
    ''' Validated handler clears it.
    ''' </summary>
    Private Sub TXT_Poisson_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SteelVInput.Validating, ConcVInput.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim nu As Double = sender.Text
            If nu <= NumericConstants.phq(8) And nu > NumericConstants.phq(17) Then Throw New Exception("Please, Valide Poisson Ratio range: 0 to 0.5.")
        Catch ex As Exception
            e.Cancel = NumericConstants.phn(0)
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the concrete unit weight once TXT_gconc_Validating has let the box validate.
    ''' </summary>
    Private Sub TXT_gConc_Validated(sender As Object, e As EventArgs) Handles ConcreteTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = ConcreteList.SelectedIndex
        _concreteMaterials(ll).UnitWeight = sender.Text
    End Sub

    Private Sub TXT_gSteel_Validated(sender As Object, e As EventArgs) Handles SteelUnitWeightTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = SteelList.SelectedIndex
        _steelMaterials(ll).UnitWeight = sender.Text
    End Sub

    ''' <summary>
    ''' Shared unit-weight check for the steel, concrete and timber boxes. Converting the text to g
    ''' also makes text that cannot become a Double fail here.
    ''' </summary>
    Private Sub TXT_gconc_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SteelUnitWeightTextBox.Validating, ConcreteTextBox.Validating, TimberGBox.Validating
        Try
            ValidatePositiveNumber(sender)

            Dim g As Double = sender.Text
        Catch ex As Exception
            e.Cancel = NumericConstants.phn(0)
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the timber unit weight into _otherMaterials at OtherList's current selection.
    ''' </summary>
    Private Sub TXT_gWood_Validated(sender As Object, e As EventArgs) Handles TimberGBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = OtherList.SelectedIndex
        _otherMaterials(ll).UnitWeight = sender.Text
    End Sub

    Private Sub TXT_Ewood_Validated(sender As Object, e As EventArgs) Handles EwoodTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = OtherList.SelectedIndex
        _otherMaterials(ll).ElasticModulus = sender.Text
    End Sub

    Private Sub TXT_ESteel_Validated(sender As Object, e As EventArgs) Handles SteelModulusTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = SteelList.SelectedIndex
        _steelMaterials(ll).ElasticModulus = sender.Text
    End Sub

    ''' <summary>
    ''' The steel, rebar and timber modulus boxes only need a positive number; no upper range is
    ''' checked.
    ''' </summary>
    Private Sub TXT_ESTeel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SteelModulusTextBox.Validating, EsteelTextBox.Validating, EwoodTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = NumericConstants.phn(0)
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Erebar_Validated(sender As Object, e As EventArgs) Handles EsteelTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = RebarList.SelectedIndex
        _rebarMaterials(ll).ElasticModulus = sender.Text
    End Sub

    ''' <summary>
    ''' Stores RValueInput's text as the selected rebar material's UltimateStrain, the same field
    ''' Update_REB_Panel displays.
    ''' </summary>
    Private Sub TXT_R_eru_Validated(sender As Object, e As EventArgs) Handles RValueInput.Validated
        ValidationErrors.SetError(sender, "")
        Dim j As String = sender.Text
        Dim ll As Integer = RebarList.SelectedIndex
        _rebarMaterials(ll).UltimateStrain = sender.Text
    End Sub

End Class
