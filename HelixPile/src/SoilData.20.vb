' Fills six soil classification combo boxes from lookup functions, writes each committed combo
' choice into the selected entry of _layers, and asks the user to confirm the selected layer's
' description. Each handler stores the combo's SelectedIndex, so the saved value is the item's
' position in the order UpdateClassificationOptions added it. Every method finds its layer from
' LayerListBox.SelectedIndex plus a resource offset, so the list box and _layers must stay in the
' same order.
Partial Public Class SoilData
    Inherits System.Windows.Forms.Form
    ' Soil data

    ' Soil Description Dingo Database
    Private Function CheckDingoDBdescription(ByVal value As Integer) As Integer
        ' value is used only in the range test below. Each comparison becomes 1 or 0, and both
        ' results must equal the same resource integer before the prompt appears. Otherwise the
        ' function goes straight to the OK code.
        Dim i As Integer
        Dim c As String

        '
        ' Soil Data Description: display it!!!
        '
        ' Check before update
        '
        If (If(value < BinaryResources.GetInt(66), 1, 0) = BinaryResources.GetInt(1)) And (If(value > BinaryResources.GetInt(304), 1, 0) = BinaryResources.GetInt(1)) Then

            c = ""
            ' The layer is found the same way as in the combo handlers.
            i = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            c = _layers(i).Description

            Dim message As String
            message = TextDecoder.Decode("", 57422) + c + TextDecoder.Decode("", 59278)

            ' The box style and the answer that stops the check both come from resources. On that
            ' answer, focus moves to DescribeTextBox so the user can edit, and -1 reports the
            ' failure to the caller.
            If (MsgBox(message & TextDecoder.Decode("", 58616), CType(BinaryResources.GetInt(15), MsgBoxStyle), UnitConversions.AppTitle + TextDecoder.Decode("", 62336)) = BinaryResources.GetInt(18)) Then
                DescribeTextBox.Focus()
                Return -1
            End If
        End If
        Return BinaryResources.GetInt(1) ' Return OK code
    End Function

    ''' <summary>
    ''' Items are added and never cleared, so a second call duplicates every entry. The loop counter
    ''' is the code passed to each lookup, and the item order fixes the index the handlers later
    ''' store.
    ''' </summary>
    Private Sub UpdateClassificationOptions()

        '
        ' UPDATING SOIL DESCRIPTION CLASSIFICATION
        '
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(321) Step BinaryResources.GetInt(0)
            AstmCombo.Items.Add(EarthPressure.SoilLayer2.GetASTMcode(i))
        Next i

        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            UscsCombo.Items.Add(EarthPressure.StatusCodes.GetUSCSCodeString(i))
        Next i

        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(16) Step BinaryResources.GetInt(0)
            FhwaDescribeCombo.Items.Add(EarthPressure.SoilLayer2.GetGeneralSoilTypeCodeFHWADFLT2(i))
        Next i

        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
            PlasticityCombo.Items.Add(EarthPressure.SoilLayer2.GetSoilPlasticityDescription(i))
        Next i

        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(75) Step BinaryResources.GetInt(0)
            ' Each entry joins a short code and its description with a decoded separator, but only
            ' its position is saved.
            FhwaCodeCombo.Items.Add(EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryCode(i) + TextDecoder.Decode("", 63301) + EarthPressure.SoilLayer2.GetSoilDescriptionPrimaryDescription(i))
        Next i

        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            SecondaryCombo.Items.Add(EarthPressure.SoilLayer2.GetSecondarySoilShortCodeFromCode(i) + TextDecoder.Decode("", 63301) + EarthPressure.SoilLayer2.GetSecondarySoilDescriptionFromCode(i))
        Next i
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires when the user commits a choice, not when code sets
    ''' SelectedIndex, so filling the combos for a layer does not write back.
    ''' </summary>
    Private Sub CBX_USCS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UscsCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).USCS_Code = UscsCombo.SelectedIndex
    End Sub

    Private Sub CBX_ASTM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AstmCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        ' The ASTM choice is stored in ColorCode.
        _layers(index).ColorCode = AstmCombo.SelectedIndex
    End Sub

    Private Sub CBX_FHWADLF2_Describe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FhwaDescribeCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).SoilDescriptionFHWADFLT2 = FhwaDescribeCombo.SelectedIndex
    End Sub

    Private Sub CBX_PlasticityDescribe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlasticityCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).SoilPlasticityDescribe = PlasticityCombo.SelectedIndex
    End Sub

    Private Sub CBX_FHWACODE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FhwaCodeCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).SoilDescriptionFHWADFLT2_FULL = FhwaCodeCombo.SelectedIndex
    End Sub

    Private Sub CBX_SecondaryDes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecondaryCombo.SelectionChangeCommitted
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).SoilDescriptionFHWADFLT2_Secondary = SecondaryCombo.SelectedIndex
    End Sub

End Class
