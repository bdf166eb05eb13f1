Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rejects the edit only when parsing or the positive-number check throws; in that case focus
    ''' stays in the box and the message appears beside it. An over-limit value just raises a Yes/No
    ''' prompt and is otherwise accepted.
    ''' </summary>
    Private Sub TXTgd_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GdTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)

            Dim temp = CDbl(sender.Text)
            ' Upper limit for the entered value. 2717 applies to every soil type except combo
            ' index 16, which starts from 1604 instead.
            Dim tempgd = 2717

            If SoilTypeComboBox.SelectedIndex <> 16 Then
                ' For unit systems 3 and above the limit starts from another base, 113 or 1048. It
                ' is scaled by material table entry 0's E divided by the E of the entry at the
                ' current unit-system index, then rounded; e.g. a ratio of 2 turns 113 into 226.
                If MOD_3D_Project.GeneralInfo.UnitSystem >= 3 Then
                    tempgd = 113
                    tempgd = Math.Round(tempgd * MaterialTable(0).E / MaterialTable(MOD_3D_Project.GeneralInfo.UnitSystem - 0).E)
                End If
            Else
                tempgd = 1604
                If MOD_3D_Project.GeneralInfo.UnitSystem >= 3 Then
                    tempgd = 1048
                    tempgd = Math.Round(tempgd * MaterialTable(0).E / MaterialTable(MOD_3D_Project.GeneralInfo.UnitSystem - 0).E)
                End If
            End If


            ' A value equal to the limit passes silently; only a strictly larger value prompts.
            If temp > tempgd Then
                ' The message embeds the computed limit and the project-wide Es value. The
                ' Vietnamese text is the default and is replaced by English when StageCount is 0.
                Dim msg As String = "Ðá quá mềm" & vbCr & _
                        vbCr & "Mô đun biến dạng khối đá vôi đặc" & tempgd & vbCr & " " & MOD_3D_Project.GeneralInfo.Es & ": Mô đun biến dạng đá nguyên dạng" & vbCr & _
                        vbCr & "Bạn có muốn thay đổi mô đun biến dạng hiện tại không?"
                Dim Title As String = "Chào anh/chị"
                If UnitConversions.StageCount = 0 Then
                    msg = "Too soft rock" & vbCr & _
                        vbCr & "Intact rock modulus " & tempgd & vbCr & " " & MOD_3D_Project.GeneralInfo.Es & ": Deformation modulus of rock intact" & vbCr & _
                        vbCr & "Do you want change deformative modulus" & vbCr
                    Title = AppTitle & vbCr & vbCr & "Đá vôi hay bazan"
                End If

                ' MsgBox returns a MsgBoxResult; comparing it with DialogResult.Yes works because
                ' both enumerations give Yes the value 6.
                Dim dr As Integer = MsgBox(msg, MsgBoxStyle.YesNo, Title)
                If dr = DialogResult.Yes Then
                    ' Accepting overwrites the box text with the limit, so the clamped number is
                    ' what stays on screen after validation.
                    sender.text = tempgd
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after the matching Validating handler let the value through. It clears any earlier
    ''' error mark and stores the text into the selected layer.
    ''' </summary>
    Private Sub TXT_kx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles KxBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        ' List item i corresponds to _layers(i + 1): slot 0 of _layers is never listed, and the
        ' add and delete buttons keep the list and _layers offset by one.
        NL = LayerListBox.SelectedIndex + 1
        ' The string is converted to the property's type through late binding, so this relies on
        ' Validating having accepted it as a number.
        _layers(NL).ShearStiffnessX = sender.text

    End Sub

    ''' <summary>
    ''' All the plain positive checks in this class follow this pattern: any exception from
    ''' ValidatePositiveNumber cancels the focus change, and its message is shown through the
    ''' InputErrors provider.
    ''' </summary>
    Private Sub TXT_kx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles KxBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)

            'Kieu gia tri duong
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' The KyBox value goes into ShearStiffnessZ.
    ''' </summary>
    Private Sub TXT_ky_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles KyBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).ShearStiffnessZ = sender.text

    End Sub

    Private Sub TXT_ky_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles KyBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            'Kieu gia tri duong
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Eload_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTEload.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).ElasticModulus = sender.text
    End Sub

    Private Sub TXT_Eload_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXTEload.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            'Kieu gia tri duong
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' EurTextBox feeds EurRatio; its Validating handler is the one shared with TXTEu.
    ''' </summary>
    Private Sub TXT_rEur_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EurTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).EurRatio = sender.text
    End Sub

    ''' <summary>
    ''' One handler validates both TXTEu and EurTextBox, holding both to the same positive-number
    ''' rule.
    ''' </summary>
    Private Sub TXT_Eur_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXTEu.Validating, EurTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            'Kieu gia tri duong
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_eRF_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ErfTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).eRF = sender.text
    End Sub
    ''' <summary>
    ''' Besides being positive, eRF must be at least 9; the new-layer default of 30 satisfies this.
    ''' </summary>
    Private Sub TXT_eRF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ErfTextBox.Validating
        'Kieu gia tri duong
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            ' The text is compared with 9 by late binding, which converts it to a number; e.g.
            ' "10" passes and "8.5" is rejected with the message below.
            If sender.text < 9 Then
                Throw New Exception("Hệ số an toàn ổn định thành tầng < 9")
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_RF_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RfTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).rF = sender.text
    End Sub

    ''' <summary>
    ''' rF is bounded the other way: anything above 9 is rejected, so the new-layer default of 1
    ''' passes.
    ''' </summary>
    Private Sub TXT_RF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RfTextBox.Validating
        'Kieu gia tri duong
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            If sender.text > 9 Then
                Throw New Exception("Hệ số an toàn ổn định trượt > 9")
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores Eu, then limits the companion Kwu value when Eu exceeds a bound read from
    ''' BinaryResources.
    ''' </summary>
    Private Sub TXT_Eu_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTEu.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).Eu = sender.text
        ' Eu itself is kept as typed; only Kwu changes, set equal to the bound. InputBox13, which
        ' UpdateIndexToSoils fills from Kwu, is set to 0.
        If _layers(NL).Eu > BinaryResources.GetDouble(8) Then
            _layers(NL).Kwu = BinaryResources.GetDouble(8)
            InputBox13.Text = 0
        End If

    End Sub
    Private Sub TXT_Eoed_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EoedTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).Eoed = sender.text

    End Sub
    Private Sub TXT_Eoed_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles EoedTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            'Kieu gia tri duong
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' InputBox05 holds the Poisson ratio; the Validating prompts may already have replaced its
    ''' text with one of the bounds before this stores it.
    ''' </summary>
    Private Sub TXT_v_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputBox05.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).PoissonRatio = sender.text

    End Sub

    ''' <summary>
    ''' Checks the Poisson ratio against two fixed bounds, 0.17 and 0.286. Each bound has its own
    ''' Yes/No prompt that can overwrite the box text with that bound.
    ''' </summary>
    Private Sub TXT_v_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles InputBox05.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            ' tempv is read once, so the second check still uses the typed value even if the first
            ' prompt already replaced the text.
            Dim tempv = CDbl(sender.text)
            Dim min1 = 0.17
            Dim min2 = 0.286
            ' Example: 0.3 is above 0.17, so the first prompt offers 0.17; 0.3 is not below 0.286,
            ' so the second prompt does not appear.
            If tempv > min1 Then
                Dim msg As String = "IGN 73-2012 Hệ số poission không lớn quá " & min1 & ". Anh có muốn sửa lại không?"
                Dim Title As String = "Không hợp lệ hệ số poission"
                ' Both prompts start in Vietnamese and are turned into English by string
                ' replacement when StageCount is 0. The replaced phrases must therefore match the
                ' original text exactly.
                If UnitConversions.StageCount = 0 Then
                    msg = msg.Replace("IGN 73-2012 Hệ số poission không lớn quá ", "IGN 73-2012 Not too large poission ration than ").Replace(". Anh có muốn sửa lại không?", ". Do you want to correct again?")
                    Title = Title.Replace("Không hợp lệ", "Invalid")
                End If

                Dim dr As Integer = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Title)
                If dr = DialogResult.Yes Then
                    sender.text = min1
                End If
            End If
            If tempv < min2 Then
                Dim msg As String = "IGN 73-2012 Hệ số poission không nhỏ quá " & min2 & ". Anh có muốn sửa lại không?"
                Dim Title As String = "Không hợp lệ hệ số poission"
                If UnitConversions.StageCount = 0 Then
                    msg = msg.Replace("IGN 73-2012 Hệ số poission không nhỏ quá ", "IGN 73-2012 Not too small poission ration than ").Replace(". Anh có muốn sửa lại không?", ". Do you want to correct again?")
                    Title = Title.Replace("Không hợp lệ", "Invalid")
                End If
                Dim dr As Integer = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Title)
                If dr = DialogResult.Yes Then
                    sender.text = min2
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' These three handlers hand parsing and storing to GetTextBox, passing the box, 8, two False
    ''' flags and the layer field, instead of assigning the text directly.
    ''' </summary>
    Private Sub TXT_REC_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1 - 1
        UnitConversions.GetTextBox(sender, 8, False, _layers(NL).REC, False)
    End Sub
    Private Sub TXT_RockQT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RockQtTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1 - 1
        UnitConversions.GetTextBox(sender, 8, False, _layers(NL).RockQt, False)
    End Sub
    Private Sub TXT_MC_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles McTextBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1 - 1
        UnitConversions.GetTextBox(sender, 8, False, _layers(NL).MC, False)
    End Sub
    Private Sub TXT_vur_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VurBox.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).PoissonRatioUnload = sender.text
    End Sub
    Private Sub TXT_vur_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles VurBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Stores ModulusExponent from TXTm; the bound prompts for the exponent sit in the
    ''' MExponentTextBox Validating handler.
    ''' </summary>
    Private Sub TXT_m_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXTm.Validated
        InputErrors.SetError(CType(sender, Windows.Forms.Control), "")
        Dim Str = CStr(sender.Text)
        Dim NL As Integer
        NL = LayerListBox.SelectedIndex + 1
        _layers(NL).ModulusExponent = sender.text
    End Sub

End Class
