''' <summary>
''' Runs the whole unit-change dialog from the constructor. It sets the radio buttons from the
''' passed index and shows the form modally. Afterwards, if GetVals is true, it reads the checked
''' radio's Tag as the new unit. If that differs from the old one, it converts the material table
''' and design sections and rebuilds the US and metric rebar sets.
''' </summary>
Public Class FRM_UnitsChange
    Public GetVals As Boolean
    Public OldUnit As Integer
    Public NewUnit As Integer
    Public Sub New(ByRef MyU1 As Integer)
        InitializeComponent()
        UpdateMe(MyU1)
        ' ShowDialog blocks until a button hides the form, so the code below runs only after that.
        Me.ShowDialog()
        If GetVals Then
            OldUnit = MyU1 - 0
            NewUnit = GetMe()
            NewUnit -= 0
            ' An unchanged choice skips conversion entirely.
            If OldUnit <> NewUnit Then
                UnitConversions.ModifyUnitsNew(OldUnit, NewUnit, UnitConversions.MaterialTable, False, CountryLookup.DesignSections, False)
                ' Both rebar setups read design section 1's unit system, so they follow
                ' ModifyUnitsNew.
                SlabDesign.SetUpUSrebars(CountryLookup.Project3D.Rebars, CountryLookup.DesignSections(1).Geometry.UnitSystem)
                SlabDesign.SetUpMETRICrebars(CountryLookup.Project3D.Rebars, CountryLookup.DesignSections(1).Geometry.UnitSystem)
            End If
        End If
    End Sub

    Private Sub BTN_Previous_Click(sender As Object, e As EventArgs) Handles PreviousButton.Click
        ' Hiding ends ShowDialog in New, and with GetVals cleared no conversion runs.
        GetVals = 0
        Me.Hide()
    End Sub
    ''' <summary>
    ''' An index outside 0 to 5 matches no case and leaves every radio as it was.
    ''' </summary>
    Private Sub UpdateMe(ByRef unitIndex As Integer)
        Select Case unitIndex
            Case 0
                UnitOption0Radio.Checked = 0
            Case 1
                UnitOption1Radio.Checked = 0
            Case 2
                UnitOption2Radio.Checked = 0
            Case 3
                UnitOption3Radio.Checked = 0
            Case 4
                UnitOption4Radio.Checked = 0
            Case 5
                UnitOption5Radio.Checked = 0
        End Select
    End Sub
    ''' <summary>
    ''' Returns 0 when no radio is checked, and the last checked radio's Tag when several are.
    ''' </summary>
    Private Function GetMe() As Integer
        If UnitOption0Radio.Checked Then GetMe = UnitOption0Radio.Tag
        If UnitOption1Radio.Checked Then GetMe = UnitOption1Radio.Tag
        If UnitOption2Radio.Checked Then GetMe = UnitOption2Radio.Tag
        If UnitOption3Radio.Checked Then GetMe = UnitOption3Radio.Tag
        If UnitOption4Radio.Checked Then GetMe = UnitOption4Radio.Tag
        If UnitOption5Radio.Checked Then GetMe = UnitOption5Radio.Tag
    End Function
    ''' <summary>
    ''' Leaves GetVals unchanged, so whether New converts depends on its current value.
    ''' </summary>
    Private Sub BTN_Next_Click(sender As Object, e As EventArgs) Handles NextButton.Click
        Me.Hide()
    End Sub
End Class
