''' <summary>
''' Modal dialog that chooses concrete, steel and timber design codes and applies them to every
''' design section. The constructor fills the combos, preselects the values of section nDES, then
''' blocks in ShowDialog. Only when OK sets GetValues does it write the choices back. The steel
''' combo shows only part of the steel records, so the nus array maps each combo position to its
''' record index.
''' </summary>
Public Class FRM_CodeOptions
    Public GetValues As Boolean

    Public Sub New(ByRef nDES As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        Call UpdtConcCodes(SlabDesign.MaterialCodes, Me.ConcCodeCombo)
        ' nus starts as the identity map 0..upper bound, and the removals below trim it so that
        ' nus(i) is the record shown at steel combo position i.
        Dim nus(SteelCodes.CodeRecords.GetUpperBound(0)) As Integer
        For i = 0 To SteelCodes.CodeRecords.GetUpperBound(0)
            nus(i) = i
        Next
        Call GeometryHelpers.Array_RemoveItem(nus, 22)
        Call GeometryHelpers.Array_RemoveItem(nus, 21)
        Call GeometryHelpers.Array_RemoveItem(nus, 20)
        Call GeometryHelpers.Array_RemoveItem(nus, 19)
        Call GeometryHelpers.Array_RemoveItem(nus, 18)
        Call GeometryHelpers.Array_RemoveItem(nus, 15)
        Call GeometryHelpers.Array_RemoveItem(nus, 2)
        Call GeometryHelpers.Array_RemoveItem(nus, 3)
        Call GeometryHelpers.Array_RemoveItem(nus, 0)


        Call UpdtSteelCodes(SteelCodes.CodeRecords, Me.SteelCodeCombo, nus)
        For j = 0 To TimberDesignModule.TimberDesignCodes.Count - 1
            Me.SupportCodeCombo.Items.Add(TimberDesignModule.TimberDesignCodes(j).Name)
        Next
        Me.ConcCodeCombo.SelectedIndex = CountryLookup.DesignSections(nDES).ConcCodeIndex
        Me.SupportCodeCombo.SelectedIndex = CountryLookup.DesignSections(nDES).ConcCodeUlt

        ' If section nDES has a steel index that is not in nus, nCode stays 0 and the first listed
        ' code is selected.
        Dim nCode As Integer
        For i = 0 To nus.GetUpperBound(0)
            If nus(i) = CountryLookup.DesignSections(nDES).SteelCodeIndex Then nCode = i
        Next
        Me.SteelCodeCombo.SelectedIndex = nCode
        ' Cancel or closing the window leaves GetValues False, so no section is changed.
        Me.ShowDialog()
        If Me.GetValues = True Then
            Dim nIndx As Integer = Me.ConcCodeCombo.SelectedIndex
            ' This translates the combo position back to a record index through nus.
            Dim mCode As Integer = nus(Me.SteelCodeCombo.SelectedIndex)
            Dim nCode2 As Integer = mCode
            ' Only the ULT support steel code swaps record 0 for 17; every other choice keeps
            ' mCode.
            If mCode = 0 Then nCode2 = 17
            ' The choices go to every design section, not just nDES.
            For i = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                CountryLookup.DesignSections(i).ConcCodeIndex = nIndx
                CountryLookup.DesignSections(i).MySupportConcCodeALL = nIndx
                CountryLookup.DesignSections(i).MySupportConcCodeULT = nIndx
                CountryLookup.DesignSections(i).MySteelCode = mCode
                CountryLookup.DesignSections(i).SteelCodeIndex = mCode
                CountryLookup.DesignSections(i).MySupportSteelCodeALL = mCode
                CountryLookup.DesignSections(i).MySupportSteelCodeULT = nCode2
                CountryLookup.DesignSections(i).ConcCodeUlt = Me.SupportCodeCombo.SelectedIndex
            Next
        End If

    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        GetValues = True
        ' Hide rather than Close keeps the controls readable by the constructor after ShowDialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub UpdtConcCodes(ByRef Codes() As ConcreteCodeDefaults.ConcreteCode, ByRef Box As ComboBox)
        Box.Items.Clear()
        For i = 0 To Codes.GetUpperBound(0)
            Box.Items.Add(i + 1 & ". " & Codes(i).Name)
        Next
    End Sub

    Private Sub UpdtSteelCodes(ByRef Codes() As SteelCodes.SteelCode, ByRef Box As ComboBox)
        Box.Items.Clear()
        For i = 0 To Codes.GetUpperBound(0)
            Box.Items.Add(i + 1 & ". " & Codes(i).Name)
        Next
    End Sub
    Private Sub UpdtSteelCodes(ByRef Codes() As SteelCodes.SteelCode, ByRef Box As ComboBox, ByRef Indices() As Integer)
        Box.Items.Clear()
        For i = 0 To Indices.GetUpperBound(0)
            ' Labels are numbered by combo position, not by record index, so they run 1..n without
            ' gaps.
            Box.Items.Add(i + 1 & ". " & Codes(Indices(i)).Name)
        Next
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Hide()
    End Sub
End Class
