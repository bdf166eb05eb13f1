Option Explicit On
Imports DeepEx
Partial Public Class Form_PierSections
    Inherits System.Windows.Forms.Form

    Private Sub TXT_sectionName_Validated(sender As Object, e As EventArgs) Handles SectionDetailsBox.Validated
        Dim Sectionflag As Boolean = True
        For i = 0 To Me.PierSectionstemp.Sections.Count - 1 Step 1
            ' The right side parses as (SectionList.SelectedIndex = i) = False, so the selected
            ' section's own name never counts as a clash. Example: names A and B with A selected;
            ' typing B matches at i = 1 and is rejected, while typing A again passes.
            If SectionDetailsBox.Text = Me.PierSectionstemp.Sections(i).name And SectionList.SelectedIndex = i = False Then
                Sectionflag = False
            End If
        Next
        If Not Sectionflag Then
            MsgBox("name already exists.")
            ' On rejection the box is reset to the stored name, so the section is left unchanged.
            SectionDetailsBox.Text = Me.PierSectionstemp.Sections(SectionList.SelectedIndex).name
        Else
            Me.PierSectionstemp.Sections(SectionList.SelectedIndex).name = SectionDetailsBox.Text
        End If
    End Sub
    ''' <summary>
    ''' OK and Cancel run the same code: each only closes the form, and PierSectionstemp keeps every
    ''' edit already stored by the Validated handlers.
    ''' </summary>
    Private Sub ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.Close()
    End Sub
    Private Sub cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''----------------------------------------------------
    ''change of section type
    Public Sub ChangeOfSectionType()
        ' The selected entry is replaced by a new object of the chosen kind, built from a clone of
        ' the old one, and the editors are reloaded from it; any other index leaves the section
        ' untouched.
        If SectionTypeBox.SelectedIndex = 0 Then
            Me.PierSectionstemp.Sections(SectionList.SelectedIndex) = New ConcreteCircularLORNETIA(Me.PierSectionstemp.Sections(SectionList.SelectedIndex).clone)
            loadCircularSection(Me.PierSectionstemp.Sections(SectionList.SelectedIndex))
        ElseIf SectionTypeBox.SelectedIndex = NumericConstants.GetInt(2) Then
            Me.PierSectionstemp.Sections(SectionList.SelectedIndex) = New ConcreteRecHollowLORNETIA(Me.PierSectionstemp.Sections(SectionList.SelectedIndex).clone)
            loadRectangularHollowSection(Me.PierSectionstemp.Sections(SectionList.SelectedIndex))
        End If
    End Sub
    ''' <summary>
    ''' Draws through drawChart on a CreateGraphics surface, which the next Paint replaces with the
    ''' output of Draw.
    ''' </summary>
    Public Sub GraphicsUpdate()
        If Not SectionList.SelectedIndex = -1 Then
            Me.PierSectionstemp.Sections(SectionList.SelectedIndex).drawChart(SectionPreview, SectionPreview.CreateGraphics)
        End If
    End Sub
    ''' <summary>
    ''' pier is late-bound, so each member is resolved by name at run time. Setting the two choice
    ''' boxes here writes nothing back, because their handlers run on Validated rather than on
    ''' selection.
    ''' </summary>
    Public Sub loadCircularSection(pier As Object)
        Diameter.Text = pier.outDiameter
        CircleHeightTextBox.Text = pier.cover
        LongitudinalBarCount.Text = pier.nlong
        ' The box shows a value derived from the stored single-bar area through NumericConstants
        ' factors, while Cir_Dlong_Validated turns a typed value back into an area as d squared
        ' times pi over 4.
        DLongTextBox.Text = Math.Sqrt(NumericConstants.GetInt(15) * pier.Alongsingle / NumericConstants.GetDouble(1636))
        TranTextBox.Text = Math.Sqrt(NumericConstants.GetInt(15) * pier.Alongstirup / NumericConstants.GetDouble(1636))
        STextBox.Text = pier.Spacing
        ' The grade is used as a list index, so it must lie within the items the constructor added
        ' from the material list.
        ConcreteChoiceBox.SelectedIndex = pier.ConcreteGrade
        SteelChoiceBox.SelectedIndex = pier.SteelGrade
    End Sub

    Private Sub Cir_D_Validated(sender As Object, e As EventArgs) Handles Diameter.Validated
        ' Every geometry handler here follows one pattern: numeric check, lower-bound check,
        ' write, setupAreaCentroid, redraw. A rejected value stays in the box but is not stored;
        ' for example 0.05 is rejected and 0.06 is stored.
        If IsNumeric(Diameter.Text) Then
            If CDbl(Diameter.Text) > 0.05 Then
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).outDiameter = Diameter.Text
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("structure diameter is out of range! must be more than 0.05 meter.")
            End If
        Else
            MsgBox("structure diameter is not numeric!")
        End If
    End Sub
    Private Sub Cir_hc_Validated(sender As Object, e As EventArgs) Handles CircleHeightTextBox.Validated
        If IsNumeric(CircleHeightTextBox.Text) Then
            If CDbl(CircleHeightTextBox.Text) > 0.05 Then
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).cover = CircleHeightTextBox.Text
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("cover thickness is out of range! must be more than 0.05 meter.")
            End If
        Else
            MsgBox("cover thickness is not numeric!")
        End If
    End Sub
    Private Sub Cir_Nlong_Validated(sender As Object, e As EventArgs) Handles LongitudinalBarCount.Validated
        If IsNumeric(LongitudinalBarCount.Text) Then
            ' The check goes through CDbl, so a fractional count such as 2.5 passes it; what is
            ' stored then depends on the type of nlong.
            If CDbl(LongitudinalBarCount.Text) > 0 Then
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).nlong = LongitudinalBarCount.Text
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("number of longitudinal steels is out of range! must be more than zero.")
            End If
        Else
            MsgBox("number of longitudinal steels is not numeric!")
        End If
    End Sub
    Private Sub Cir_Dlong_Validated(sender As Object, e As EventArgs) Handles DLongTextBox.Validated
        If IsNumeric(DLongTextBox.Text) Then
            If CDbl(DLongTextBox.Text) > 0.001 Then
                ' The section keeps an area, not a diameter. Example: 0.02 gives 0.02 squared
                ' times pi over 4, about 0.000314.
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).Alongsingle = (CDbl(DLongTextBox.Text) ^ 2 * Math.PI) / 4
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("longitudinal steels diameter is out of range! must be more than 0.001 meter.")
            End If
        Else
            MsgBox("longitudinal steels diameter is not numeric!")
        End If
    End Sub
    Private Sub Cir_S_Validated(sender As Object, e As EventArgs) Handles STextBox.Validated
        If IsNumeric(STextBox.Text) Then
            If CDbl(STextBox.Text) > 0.02 Then
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).Spacing = STextBox.Text
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("stirup spacing is out of range! must be more than 0.02 meter.")
            End If
        Else
            MsgBox("stirup spacing is not numeric!")
        End If
    End Sub
    Private Sub Cir_Dtran_Validated(sender As Object, e As EventArgs) Handles TranTextBox.Validated
        If IsNumeric(TranTextBox.Text) Then
            If CDbl(TranTextBox.Text) > 0.001 Then
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).Alongstirup = (CDbl(TranTextBox.Text) ^ 2 * Math.PI) / 4
                Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
                GraphicsUpdate()
            Else
                MsgBox("stirup diameter is out of range! must be more than 0.001 meter.")
            End If
        Else
            MsgBox("stirup diameter is not numeric!")
        End If
    End Sub
    Private Sub Cir_Concrete_Validated(sender As Object, e As EventArgs) Handles ConcreteChoiceBox.Validated
        ' Grades are stored only when focus leaves the box, and setupAreaCentroid runs without a
        ' redraw.
        Me.PierSectionstemp.Sections(SectionList.SelectedIndex).ConcreteGrade = ConcreteChoiceBox.SelectedIndex
        Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
    End Sub
    Private Sub Cir_Steel_Validated(sender As Object, e As EventArgs) Handles SteelChoiceBox.Validated
        Me.PierSectionstemp.Sections(SectionList.SelectedIndex).SteelGrade = SteelChoiceBox.SelectedIndex
        Me.PierSectionstemp.Sections(SectionList.SelectedIndex).setupAreaCentroid()
    End Sub
End Class
