' A dialog for editing a list of slab sections. The index constructor copies the shared Slabs
' array into a private working array, fills the combo boxes and the section list, and shows the
' form modally. While the form is open, the list selection picks which working entry the controls
' show, and change and validation handlers write each edited value straight into that entry. Only
' when OK was pressed is the working array copied back into Slabs, and a concrete analysis of all
' items runs after the dialog closes either way. The XML constructor only builds, localizes and
' records the form's controls, with no data loaded or shown.
Imports System.ComponentModel
Imports System.Math
Public Class FRM_SlabSections
    ''' <summary>
    ''' Working copies of Slabs; every edit lands here first, so Cancel leaves Slabs untouched.
    ''' </summary>
    Private ConcreteSections() As SlabReinforcement.Slab
    ''' <summary>
    ''' Set only by the OK button and read after ShowDialog returns, to decide whether the working
    ''' copies replace Slabs.
    ''' </summary>
    Public GetVals As Boolean = False
    Private CurrentSection As SlabReinforcement.Slab
    Private NumberOfSections As Integer

    Public ValuesChanged As Boolean
    ''' <summary>
    ''' Builds the form and adds its controls to the given XML node; it loads no sections and never
    ''' shows the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' The four material handlers are attached in code rather than by Handles clauses, so each
        ' constructor attaches them itself.
        AddHandler CbxRebarMaterial.SelectedIndexChanged, AddressOf CBX_RebarMat_SelectedIndexChanged
        AddHandler CbxRebarMaterial.SelectedValueChanged, AddressOf CBX_RebarMat_SelectedValueChanged
        AddHandler CbxConcreteMaterial.SelectedIndexChanged, AddressOf CBX_ConcMat_SelectedIndexChanged
        AddHandler CbxConcreteMaterial.SelectedValueChanged, AddressOf CBX_ConcMat_SelectedValueChanged
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' selected_Section_index must be a valid index into Slabs; it picks both the first section
    ''' shown and the list selection.
    ''' </summary>
    Public Sub New(ByRef selected_Section_index As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        AddHandler CbxRebarMaterial.SelectedIndexChanged, AddressOf CBX_RebarMat_SelectedIndexChanged
        AddHandler CbxRebarMaterial.SelectedValueChanged, AddressOf CBX_RebarMat_SelectedValueChanged
        AddHandler CbxConcreteMaterial.SelectedIndexChanged, AddressOf CBX_ConcMat_SelectedIndexChanged
        AddHandler CbxConcreteMaterial.SelectedValueChanged, AddressOf CBX_ConcMat_SelectedValueChanged
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        UpdateMaterials1()
        ' Grade and rebar lists must be filled before UpdateMyForm sets their SelectedIndex or
        ' Text.
        UpdateYieldStrengths(CountryLookup.GeneralInfo())

        UpdateShapeLists()


        ' N is the upper bound, so three slabs give N = 2 and three working slots, each filled
        ' with a separate copy.
        Dim N = UBound(Slabs)
        ReDim ConcreteSections(N)
        Dim I As Integer
        For I = 0 To N
            ConcreteSections(I) = New SlabReinforcement.Slab
            Copy_Slab_Sections(Slabs(I), ConcreteSections(I))
        Next
        For I = 0 To N
            LstSections.Items.Add(Slabs(I).Name)
        Next
        ' The list has no selection yet here, so the material index handlers write nothing back
        ' while the form is filled.
        UpdateMyForm(ConcreteSections(selected_Section_index))

        UpdateMyUnits(CountryLookup.GeneralInfo)
        ' If this changes the selection, the list handler fills the form again from the same
        ' entry.
        LstSections.SelectedIndex = selected_Section_index

        ' Blocks until OK or Cancel hides the form, which ends the modal loop.
        ShowDialog()
        If GetVals Then
            ' Grade text is not stored by any change handler, so the controls are read once more
            ' into the selected entry. Max turns a missing selection (-1) into entry 0.
            GetForm(ConcreteSections(Max(LstSections.SelectedIndex, 0)))
            'Copy info back to main module
            N = ConcreteSections.GetUpperBound(0)
            ' Resizing Slabs to the working length keeps added sections and trims trailing slots
            ' after deletes; new slots are Nothing, so a Slab is created before copying.
            ReDim Preserve Slabs(N)
            For I = 0 To N
                If Slabs(I) Is Nothing Then Slabs(I) = New SlabReinforcement.Slab
                Copy_Slab_Sections(ConcreteSections(I), Slabs(I))
            Next
        End If


        ' Runs whether or not OK was pressed, using the concrete code index of the first design
        ' section.
        Dim FloorStressArraysForItem = New FormulaFormatting.FractionBuilder
        ShearDesign.DesignState.AnalyzeConcreteElementsForAllItems(
                        True, True, FloorStressArraysForItem,
                        MaterialCodes(CountryLookup.DesignSections(0).ConcCodeIndex),
                        CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
    End Sub


    Private Sub UpdateYieldStrengths(ByRef a As ProjectInfoHelper.ProjectInfo2)
        ' Only unit system 2 replaces the grade lists, with fixed concrete grades and three rebar
        ' grades; other systems keep the lists as they are.
        If a.UnitSystem = 2 Then
            Me.CbxConcreteGrade.Items.Clear()
            CbxConcreteGrade.Items.Add(230)
            CbxConcreteGrade.Items.Add(250)
            CbxConcreteGrade.Items.Add(280)
            CbxConcreteGrade.Items.Add(340)
            CbxConcreteGrade.Items.Add(350)
            CbxConcreteGrade.Items.Add(360)
            CbxConcreteGrade.Items.Add(410)
            Me.CbxRebarGrade.Items.Clear()
            CbxRebarGrade.Items.Add(BinaryResources.GetInt(1530))
            CbxRebarGrade.Items.Add(BinaryResources.GetInt(65))
            CbxRebarGrade.Items.Add(BinaryResources.GetInt(861))
        End If
    End Sub
    Private Sub UpdateMaterials1()
        ' Each list is filled in its own Try, so a failure on concrete still lets the rebar list
        ' load.
        Try : UpdateMaterialList(Me.CbxConcreteMaterial, CountryLookup.Project3D.Concrete) : Catch ex As Exception : End Try
        Try : UpdateMaterialList(Me.CbxRebarMaterial, CountryLookup.Project3D.RebarSteel) : Catch ex As Exception : End Try
    End Sub
    Private Sub UpdateShapeLists()
        ' Both bar combos get the same bar list from CountryLookup.Rebars.
        SlabDesign.UploadARebarCBX(CbxBottomRebar, CountryLookup.Rebars, ShearDesign.DesignState.ClosestBarIndex)
        SlabDesign.UploadARebarCBX(CbxTopRebar, CountryLookup.Rebars, ShearDesign.DesignState.ClosestBarIndex)
    End Sub

    Private Sub UpdateMyForm(ByRef a As SlabReinforcement.Slab)
        Me.TxtName.Text = a.Name
        Me.TxtHeight.Text = a.Height
        ' The width box holds the cover value, not a width.
        Me.TxtWidth.Text = a.Cover

        ' The material index doubles as the grade index. Setting the material combos next raises
        ' SelectedValueChanged, which overwrites the grade text with that material's strength.
        Me.CbxConcreteGrade.SelectedIndex = a.ConcMatIndex
        Me.CbxRebarGrade.SelectedIndex = a.RebarMatIndex

        Me.CbxConcreteMaterial.SelectedIndex = a.ConcMatIndex
        Me.CbxRebarMaterial.SelectedIndex = a.RebarMatIndex

        ' The Try covers rebar arrays that are empty or Nothing; a blank bar name is shown as
        ' "Empty".
        Try
            If a.BottomRebars(0).Name <> "" Then
                Me.CbxBottomRebar.Text = a.BottomRebars(0).Name
            Else : Me.CbxBottomRebar.Text = "Empty"
            End If
        Catch ex As Exception
        End Try
        Try
            If a.BottomRebars2(0).Name <> "" Then
                Me.CbxTopRebar.Text = a.BottomRebars2(0).Name
            Else : Me.CbxTopRebar.Text = "Empty"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateMyUnits(ByVal a As ProjectInfoHelper.ProjectInfo2)

        Dim Area As String
        Dim Dim1 As String
        Dim Stress As String

        ' The unit branches only decide Stress: a system other than 1 or 2 leaves it Nothing, and
        ' Dim1 and Area are replaced by the Finish value right after.
        If (a.UnitSystem = 1) Then
            Dim1 = "in"
            Stress = "psi"
        End If
        If (a.UnitSystem = 2) Then
            Dim1 = "cm"
            Stress = "kg/cm2"
            Area = "cm2"
        End If

        Dim1 = CountryLookup.GeneralInfo.Finish
        Area = CountryLookup.GeneralInfo.Finish
        Me.LblUnitHeight.Text = Dim1
        Me.LblUnitWidth.Text = Area
        Me.LblRebarUnit.Text = Stress
        Me.LblConcreteUnit.Text = Stress
    End Sub

    Private Sub BTNOk_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnOk.Click
        ' The flag must be set before Hide, since Hide ends ShowDialog and the constructor then
        ' reads it.
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnCancel.Click
        ' GetVals stays False, so the constructor discards the working copies.
        Me.Hide()
    End Sub

    Private Sub BTNNew_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnNew.Click
        ' The new section copies the last one and is named from its index: with two sections (N =
        ' 1), slot 2 copies slot 1 and becomes "Sec2".
        Dim N = ConcreteSections.GetUpperBound(0)
        ReDim Preserve ConcreteSections(N + 1)
        ConcreteSections(N + 1) = ConcreteSections(N)
        ConcreteSections(N + 1) = New SlabReinforcement.Slab
        Copy_Slab_Sections(ConcreteSections(N), ConcreteSections(N + 1))

        ConcreteSections(N + 1).Name = "Sec" & N + 1
        LstSections.Items.Add(ConcreteSections(N + 1).Name)
        ' Selecting the new item already refreshes the form through the list handler; UpdateMyForm
        ' repeats it in case the handler failed.
        LstSections.SelectedIndex = N + 1
        UpdateMyForm(ConcreteSections(N + 1))

    End Sub
    Private Sub BTNdelete_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnDelete.Click
        Dim N = ConcreteSections.GetUpperBound(0)
        Dim I As Integer
        Dim sec As Integer = LstSections.SelectedIndex
        ' At least two sections and a selection are required, so the last section can never be
        ' deleted.
        If N > 0 AndAlso sec >= 0 Then
            If sec < N Then
                ' For sec = 1 and N = 3, Copy runs on the pairs (2,1) and (3,2), then the final
                ' slot is dropped and the list item at sec removed.
                For I = sec To N - 1
                    ConcreteSections(I + 1).Copy(ConcreteSections(I))
                Next
            End If
            ReDim Preserve ConcreteSections(N - 1)
            LstSections.Items.RemoveAt(sec)
        End If
    End Sub

    ''' <summary>
    ''' Text fields are converted to Double implicitly, so non-numeric text throws here and is not
    ''' caught.
    ''' </summary>
    Private Sub GetForm(ByRef a As SlabReinforcement.Slab)
#Disable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
        a.ConcreteStrength = CbxConcreteGrade.Text
#Enable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
#Disable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
        a.SteelYield = CbxRebarGrade.Text
#Enable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
        a.Name = TxtName.Text
        ' Beff is always set to 1.
        a.Beff = 1
#Disable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
        a.Height = TxtHeight.Text
#Enable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.

        a.RebarMatIndex = CbxRebarMaterial.SelectedIndex
        a.ConcMatIndex = CbxConcreteMaterial.SelectedIndex

        ' Cover is not read from the form here but comes from the width box's validation, so
        ' height 20 and cover 3 give an effective depth of 17.
        a.EffectiveDepth = a.Height - a.Cover
        Try
            ' A blank bottom bar only renames it "Empty" and leaves the top bar alone; otherwise
            ' both bars are looked up by name, and any failure names both "Empty".
            If CbxBottomRebar.Text = "" Then a.BottomRebars(0).Name = "Empty"
            If CbxBottomRebar.Text <> "" Then
                a.BottomRebars(0).Name = CbxBottomRebar.Text
                a.BottomRebars2(0).Name = CbxTopRebar.Text
                a.BottomRebars(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, a.BottomRebars(0).Name)
                a.BottomRebars2(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, a.BottomRebars2(0).Name)
            End If
        Catch ex As Exception
            a.BottomRebars(0).Name = "Empty"
            a.BottomRebars2(0).Name = "Empty"
        End Try
    End Sub
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Index As Integer = LstSections.SelectedIndex
        ' Writes into the entry selected in the list and ignores a missing selection on either
        ' control.
        If Index >= 0 AndAlso CbxConcreteMaterial.SelectedIndex >= 0 Then ConcreteSections(Index).ConcMatIndex = CbxConcreteMaterial.SelectedIndex
    End Sub
    Private Sub CBX_ConcMat_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Updates the concrete grade from the selected concrete material
        Dim ConcInd As Integer = CbxConcreteMaterial.SelectedIndex
        ' The grade text follows the material's Fc; a lookup failure leaves the text unchanged.
        If ConcInd < 0 Then Exit Sub
        Try
            CbxConcreteGrade.Text = CStr(CountryLookup.Project3D.Concrete(ConcInd).Fc)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CBX_RebarMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Index As Integer = LstSections.SelectedIndex
        If Index >= 0 AndAlso CbxRebarMaterial.SelectedIndex >= 0 Then ConcreteSections(Index).RebarMatIndex = CbxRebarMaterial.SelectedIndex
    End Sub
    Private Sub CBX_RebarMat_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Updates the rebar grade from the selected reinforcing steel material
        Dim SteelInd As Integer = CbxRebarMaterial.SelectedIndex
        If SteelInd < 0 Then Exit Sub
        Try
            ' Only the first element of the material's Ft array is shown as the rebar grade.
            CbxRebarGrade.Text = CStr(CountryLookup.Project3D.RebarSteel(SteelInd).Ft(0))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CBX_Rx_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CbxBottomRebar.SelectedIndexChanged
        Dim Index As Integer
        Dim Index_c As Integer
        Dim TheName As String
        Index = LstSections.SelectedIndex
        Index_c = CbxBottomRebar.SelectedIndex
        TheName = CbxBottomRebar.SelectedItem
        ' The bottom bar is replaced with the bar found by the selected name; a cleared selection
        ' (-1) changes nothing.
        If Index_c >= 0 Then
            ConcreteSections(Index).BottomRebars(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, TheName)
        End If
    End Sub
    Private Sub CBX_Ry_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CbxTopRebar.SelectedIndexChanged
        Dim Index As Integer
        Dim Index_c As Integer
        Dim TheName As String
        Index = LstSections.SelectedIndex
        Index_c = CbxTopRebar.SelectedIndex
        TheName = CbxTopRebar.SelectedItem
        ' The top combo stores its bar in BottomRebars2.
        If Index_c >= 0 Then
            ConcreteSections(Index).BottomRebars2(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, TheName)
        End If
    End Sub

    Private Sub ValidatePositiveNumber(ByVal a As Object)
        ' Empty and non-numeric text throw; the sign test uses CLng, which rounds, so -0.4 becomes
        ' 0 and passes.
        If a.Text = "" Then Throw New Exception("Value can not be empty")
        Dim IsN = IsNumeric(a.Text)
        If IsN = False Then Throw New Exception("Enter a number")
        If IsN = True Then
            If CLng(a.Text) < 0 Then Throw New Exception("Please enter a positive number")
        End If
    End Sub
    Private Sub ValidateNumber(ByVal a As Object)
        ' Empty text is turned into "0" and accepted; non-numeric text throws with a message the
        ' callers show.
        If a.Text = "" Then
            a.Text = "0"
            Exit Sub
        End If
        Dim IsN = IsNumeric(a.Text)
        If IsN = False Then Throw New Exception("Enter a number")
    End Sub
    Private Sub TXT_Hf_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles TxtHeight.Validated
        ' Clears the error once validation passed.
        Me.ValidationErrors.SetError(a, "")
    End Sub
    Private Sub TXT_Hf_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles TxtHeight.Validating
        ' Any exception cancels the focus change and shows its message; a valid height is stored
        ' in the selected entry at once.
        Try
            ValidateNumber(a)
            Dim N As Double = a.Text
            Dim Index As Integer
            Index = LstSections.SelectedIndex
#Disable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
            N = Me.TxtHeight.Text
#Enable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
            ConcreteSections(Index).Height = N
        Catch ex As Exception
            b.Cancel = True
            Me.ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_C_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles TxtWidth.Validated
        Me.ValidationErrors.SetError(a, "")
    End Sub
    ''' <summary>
    ''' The width box holds the cover, so a valid value goes to Cover.
    ''' </summary>
    Private Sub TXT_C_Validating(ByVal a As System.Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles TxtWidth.Validating
        Try
            ValidateNumber(a)
            Dim N As Double = a.Text
            Dim Index As Integer
            Index = LstSections.SelectedIndex
#Disable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
            N = Me.TxtWidth.Text
#Enable Warning BC42016 ' Conversion from 'String' to 'Double' is not allowed. Use a conversion function.
            ConcreteSections(Index).Cover = N
        Catch ex As Exception
            b.Cancel = True
            Me.ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Name_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles TxtName.Validated
        Dim Index As Integer
        ' The list item is renamed too; errors such as a missing selection are ignored.
        Try
            Index = LstSections.SelectedIndex
            ConcreteSections(Index).Name = a.Text
            LstSections.Items(Index) = ConcreteSections(Index).Name
        Catch ex As Exception
        End Try
    End Sub
    Private Sub LST_ConcreteSections_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles LstSections.SelectedIndexChanged
        Try
            Dim Index = LstSections.SelectedIndex
            ' A missing selection only repaints; filling the form can raise the material handlers,
            ' which write back into this same entry.
            If Index >= 0 Then
                UpdateMyForm(ConcreteSections(Index))
            End If
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CBX_Rx_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CbxBottomRebar.Validated
        ValidationErrors.SetError(a, "")

        Dim txt As String
        Dim Index As Integer

        txt = a.Text
        Index = LstSections.SelectedIndex
        Try
            ' The bar is looked up from the typed text and its area rounded to three decimals, so
            ' 0.78539 becomes 0.785; lookup errors are ignored.
            ConcreteSections(Index).BottomRebars(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, txt)
            ConcreteSections(Index).BottomRebars(0).SteelArea = Round(ConcreteSections(Index).BottomRebars(0).SteelArea, 3)
        Catch ex As Exception
        End Try

        Me.Invalidate()
    End Sub
    Private Sub CBX_Rx_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles CbxBottomRebar.Validating
        Dim Data As String
        Dim i As Integer
        Try
            Data = a.Text
            'Use StrComp to do textcompare
            For i = 0 To Me.CbxBottomRebar.Items.Count - 1
                If StrComp(Data, Me.CbxBottomRebar.Items(i), vbTextCompare) = 0 Then Exit For
            Next
            ' With an empty item list the loop never runs and i = 0, so every entry fails; the
            ' thrown message "Empty" is shown and focus stays.
            If i >= Me.CbxBottomRebar.Items.Count Then
                ' No match. Hope the number is just different. Correct the text.
                Data = "Empty"
                Data = "Empty"
                Throw New System.Exception(Data)
            End If
        Catch ex As Exception
            b.Cancel = True
            ' Show the error
            Me.ValidationErrors.SetError(CType(a, Control), ex.Message)
        End Try

    End Sub
    Private Sub CBX_Ry_Validated(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CbxTopRebar.Validated
        ValidationErrors.SetError(a, "")

        Dim txt As String
        Dim Index As Integer

        txt = a.Text
        Index = LstSections.SelectedIndex
        Try
            ' Same as the bottom combo, but stored in BottomRebars2.
            ConcreteSections(Index).BottomRebars2(0) = SlabDesign.RebarFrom(CountryLookup.Rebars, txt)
            ConcreteSections(Index).BottomRebars2(0).SteelArea = Round(ConcreteSections(Index).BottomRebars2(0).SteelArea, 3)
        Catch ex As Exception
        End Try

        Me.Invalidate()
    End Sub
    Private Sub CBX_Ry_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles CbxTopRebar.Validating
        Dim Data As String
        Dim i As Integer
        Try
            Data = a.Text
            'Use StrComp to do textcompare
            For i = 0 To Me.CbxTopRebar.Items.Count - 1
                If StrComp(Data, Me.CbxTopRebar.Items(i), vbTextCompare) = 0 Then Exit For
            Next
            ' No match cancels validation and shows "Empty" as the error on the top combo.
            If i >= Me.CbxTopRebar.Items.Count Then
                ' No match. Hope the number is just different. Correct the text.
                Data = "Empty"
                Data = "Empty"
                Throw New System.Exception(Data)
            End If
        Catch ex As Exception
            b.Cancel = True
            ' Show the error
            Me.ValidationErrors.SetError(CType(a, Control), ex.Message)
        End Try

    End Sub

End Class
