Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

#Region "Conc"
    'B. Conc
    Private Sub TXT_Euser_Validated(sender As Object, e As EventArgs) Handles UserTextBox.Validated
        ' The selected index of SecondaryList is used directly as the array index, so the list
        ' order must match _secondaryMaterials. The text is converted implicitly to the property's
        ' type, which relies on Validating having rejected bad input.
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.SecondaryList.SelectedIndex
        _secondaryMaterials(indsD).ElasticModulus = sender.Text
    End Sub
    Private Sub TXT_Euser_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles UserTextBox.Validating
        Try
            ' Every Validating handler here uses the same pattern. The check throws with a message
            ' on bad text, and the catch cancels so focus stays and the message is shown. The
            ' matching Validated handler later clears that message.
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Fc_Validated(sender As Object, e As EventArgs) Handles ConcreteStrengthTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        Dim inp_FC As Double
        Dim Pre_FC As Double
        indsD = Me.ConcreteList.SelectedIndex
        inp_FC = sender.Text
        ' The old strength is kept so the modulus prompt appears only when the value really
        ' changed, and only for the standard at index 3.
        Pre_FC = _concreteMaterials(indsD).CompressiveStrength
        _concreteMaterials(indsD).CompressiveStrength = inp_FC
        If Me.ConcreteStandardBox.SelectedIndex = 3 And Pre_FC <> inp_FC Then
            If MsgBox("If you want to change the Modulus of Elasticity to the recommended one acording to ACI318, " & Me.ConcreteStandardBox.SelectedItem.ToString & ", click Yes", MsgBoxStyle.YesNo, TextDecoder.Decode("", 62953)) = vbYes Then
                ' In Kg_cm units ConcreteE takes the strength as it is. For Ton_m and any unit
                ' code above it, the strength is multiplied by a stored factor before ConcreteE
                ' and the result divided by the same factor. Both paths round to a whole number.
                ' Any other unit system leaves the modulus unchanged.
                If CountryLookup.DesignSections(0).ProjectInfo.UnitSystem = eUnitSystem.Kg_cm Then
                    _concreteMaterials(indsD).ElasticModulus = Math.Round(MaterialRoutines.ConcreteE(_concreteMaterials(indsD).CompressiveStrength), 0)
                End If
                If CountryLookup.DesignSections(0).ProjectInfo.UnitSystem >= eUnitSystem.Ton_m Then
                    _concreteMaterials(indsD).ElasticModulus = Math.Round(MaterialRoutines.ConcreteE(_concreteMaterials(indsD).CompressiveStrength * BinaryResources.GetDouble(3395)) / BinaryResources.GetDouble(3395), 0)
                End If
            End If
        End If
        ' The modulus box is refreshed whether or not the modulus changed. Any error while setting
        ' its text is ignored.
        Try
            _elasticityBox.Text = CStr(_concreteMaterials(indsD).ElasticModulus)
        Catch
        End Try


    End Sub
    Private Sub TXT_Fc_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ConcreteStrengthTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FyRebar_Validated(sender As Object, e As EventArgs) Handles RebarFyTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.RebarList.SelectedIndex
        ' A rebar yield value is stored twice, as BaseStrength and as the first entry of Stresses.
        _rebarMaterials(indsD).BaseStrength = sender.Text
        _rebarMaterials(indsD).Stresses(0) = sender.Text
    End Sub
    Private Sub TXT_FyRebar_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RebarFyTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_ECONC_Validated(sender As Object, e As EventArgs) Handles _elasticityBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.ConcreteList.SelectedIndex
        _concreteMaterials(indsD).ElasticModulus = sender.Text
    End Sub
    Private Sub TXT_ECONC_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _elasticityBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FCTP_Validated(sender As Object, e As EventArgs) Handles FctpTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        ' Unlike the handlers above, conversion and lookup sit in a Try. Bad text or no selection
        ' leaves the material unchanged, with no message.
        Try
            indsD = Me.ConcreteList.SelectedIndex
            _concreteMaterials(indsD).SecondaryStrength = CDbl(c)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_FCTP_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FctpTextBox.Validating
        Try
            ' Only a general number check runs here, then the range checks. Values of 8 or below,
            ' or above 180, are rejected with a message. Values above 140 up to 180 ask for
            ' confirmation, and a Yes answer writes 2000 into the box. A No answer keeps the
            ' entered value.
            ValidateNumber(sender)
            Dim Fc As Double

            Fc = sender.Text
            If Fc <= 8 Then Throw New Exception("This out-of-range Concrete Strength (Fc) is outside the bounds for recommended data (" & "8 Kg/cm2" & "/" & "114 psi" & ")" & vbCrLf & "Recommended minimum value for Fc is 210 Kg/cm2 (3000 psi).")
            If Fc > 180 Then Throw New Exception("This out-of-range Concrete Strength (Fc) is outside the bounds for recommended data (" & "180 Kg/cm2" & "/" & "2560 psi" & ")" & vbCrLf & "Recommended maximum value for Fc is 140 Kg/cm2 (2000 psi).")
            If Fc > 140 Then
                If MsgBox("WARNING! You have input a high value for the Concrete Strength of Cylinders (Fc)!" & vbCrLf & "The actual Concrete Strength of Cylinders (Fc') will be substantially higher (" & "about 8 Kg/cm2" & " or " & "114 psi" & ")" & vbCrLf & "and consequently the Elasticity will also be higher." & "If Not amend accordingly" & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " Max recommended = 140") = vbYes Then Me.FctpTextBox.Text = 2000
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FySteel_Validated(sender As Object, e As EventArgs) Handles FtValueBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        ' Steel yield and ultimate values go into the first entry of Stresses and of
        ' UltimateStresses. Any failure is ignored.
        Try
            Dim indsD As Integer
            indsD = Me.SteelList.SelectedIndex
            _steelMaterials(indsD).Stresses(0) = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_FySteel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FtValueBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FuSteel_Validated(sender As Object, e As EventArgs) Handles FutValueBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Try
            Dim indsD As Integer
            indsD = Me.SteelList.SelectedIndex
            _steelMaterials(indsD).UltimateStresses(0) = sender.Text
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TXT_FuSteel_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FutValueBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    '09. Wood

    Private Sub TXT_FbuWood_Validated(sender As Object, e As EventArgs) Handles FbuWoodTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        ' The wood boxes all write to the _otherMaterials entry chosen in OtherList, each to its
        ' own property.
        indsD = Me.OtherList.SelectedIndex
        _otherMaterials(indsD).BaseStrength = sender.Text
    End Sub
    ''' <summary>
    ''' One handler validates both FbuWoodTextBox and FbuWoodInput. FbuWoodInput's value is then
    ''' written as CompressiveStrength by TXT_FcuWood_Validated.
    ''' </summary>
    Private Sub TXT_FbuWood_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FbuWoodTextBox.Validating, FbuWoodInput.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FcuWood_Validated(sender As Object, e As EventArgs) Handles FbuWoodInput.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.OtherList.SelectedIndex
        _otherMaterials(indsD).CompressiveStrength = sender.Text
    End Sub
    Private Sub TXT_FtuWood_Validated(sender As Object, e As EventArgs) Handles FtuWoodTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.OtherList.SelectedIndex
        _otherMaterials(indsD).Stresses(0) = sender.Text
    End Sub
    Private Sub TXT_FtuWood_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FtuWoodTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_FvuWood_Validated(sender As Object, e As EventArgs) Handles FvuWoodTextBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim c As String = sender.Text
        Dim indsD As Integer
        indsD = Me.OtherList.SelectedIndex
        _otherMaterials(indsD).ShearStrength = sender.Text
    End Sub
    Private Sub TXT_FvuWood_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FvuWoodTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub BTN_Import_RebarSteel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportRebarSteelButton.Click
        Dim tmpM As String
        Dim ind As Integer
        Dim Fc_OBJ As Integer
        Try
            ' The grade comes from the selected item of RebarComboBox. The unit index from
            ' ConcreteUnits is clamped to 0 when nothing is selected. The database values are
            ' loaded into the selected rebar material itself.
            tmpM = Me.RebarComboBox.SelectedItem.ToString
            Fc_OBJ = Me.RebarList.SelectedIndex
            ind = Me.ConcreteUnits.SelectedIndex
            ind = Math.Max(ind, 0)
            MaterialRoutines.ReinforcementMaterials_GetFromDataBase(tmpM, ind, CountryLookup.Project3D.GeneralInfo, _rebarMaterials(Fc_OBJ))
        Catch ex As Exception

        End Try
        ' Each step has its own Try. A failed import still refreshes the panel and the list name
        ' from whatever the material now holds.
        Try
            Update_REB_Panel(_rebarMaterials(Fc_OBJ))
        Catch
        End Try
        Try
            Me.RebarList.Items(Fc_OBJ) = _rebarMaterials(Fc_OBJ).Name
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_Import_Conc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportConcreteButton.Click
        Dim tmpM As String
        Dim ind As Integer
        Dim Fc_OBJ As Integer
        Try
            ' This works the same as the rebar import, with the grade from ConcreteGradeBox and
            ' the standard from ConcreteStandardBox clamped to 0. The list entry is renamed to
            ' match the imported material.
            tmpM = Me.ConcreteGradeBox.SelectedItem.ToString
            Fc_OBJ = Me.ConcreteList.SelectedIndex
            ind = Me.ConcreteStandardBox.SelectedIndex
            ind = Math.Max(ind, 0)
            MaterialRoutines.ConcreteMaterials_GetFromDataBase(tmpM, ind, CountryLookup.Project3D.GeneralInfo, _concreteMaterials(Fc_OBJ))
        Catch ex As Exception

        End Try
        Try
            Update_Conc_Panel(_concreteMaterials(Fc_OBJ))
        Catch
        End Try
        Try
            Me.ConcreteList.Items(Fc_OBJ) = _concreteMaterials(Fc_OBJ).Name
        Catch ex As Exception

        End Try


    End Sub
    Private Sub BTN_Add_Conc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConcreteButton.Click
        Dim tmpM As String
        Dim ind As Integer
        Dim Fc_OBJ As Integer
        Dim aMat As MaterialRoutines.Material
        Dim good As Boolean
        Try
            Fc_OBJ = Me.ConcreteGradeBox.SelectedIndex
        Catch er As Exception
            Fc_OBJ = 0
        End Try
        If Fc_OBJ < 0 Then Fc_OBJ = 0
        ' A new material is built in aMat rather than in a selected entry. Resetting it first
        ' gives any field the database load does not fill the values set by ResetMat.
        MaterialRoutines.ResetMat(aMat)
        Try
            tmpM = Me.ConcreteGradeBox.Text
            With Me.ConcreteStandardBox
                ' Here the typed text of the grade box is used, not its selected item. The
                ' standard index is passed without clamping.
                good = MaterialRoutines.ConcreteMaterials_GetFromDataBase(tmpM, .SelectedIndex, CountryLookup.Project3D.GeneralInfo, aMat)
            End With
        Catch ex As Exception
            ' A failed load shows the error and leaves good False, so no material is added.
            MsgBox(ex.ToString, TextDecoder.Decode("", 59048))
            good = False
        End Try
        Try
            If good Then
                ' Both arrays grow by one together, which keeps _concreteIndices the same length
                ' as _concreteMaterials. The name is appended to ConcreteList, so list position
                ' and array index stay aligned only while the list and array counts match.
                ind = _concreteMaterials.GetUpperBound(0)
                ind = ind + 1
                ReDim Preserve _concreteMaterials(ind)
                ReDim Preserve _concreteIndices(ind)
                _concreteIndices(ind) = -1
                MaterialRoutines.Copy_Material(aMat, _concreteMaterials(ind))
                Me.ConcreteList.Items.Add(_concreteMaterials(ind).Name)
                Update_Conc_Panel(_concreteMaterials(ind))
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
