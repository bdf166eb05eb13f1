' Shows a modal dialog listing the soils held in a project input, with the selected soil's
' parameters converted for display. The constructor stores the input, fills the list and selects
' an entry, which raises SelectedIndexChanged to fill the labels before ShowDialog blocks. Each
' label value goes through ReturnModifiedUnitString, using factors from a unit convertor chosen
' for each soil.
Option Compare Text

Imports SoilParametersGeneration

Public Class FRM_ShowcaseSoilProfiles
    Private ProjectInput As SoilParametersGeneration.ProjectInputForGpt = New SoilParametersGeneration.ProjectInputForGpt
    Private UnitConvertor As UnitConversions.UnitConversion = Nothing
    Friend Sub New(ByRef soilInput As SoilParametersGeneration.ProjectInputForGpt)
        ProjectInput = soilInput

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        generatesoilprofile()
        ' ShowDialog blocks, so New returns only after the dialog is hidden by OK.
        Me.ShowDialog()
    End Sub
    Private Sub generatesoilprofile()
        SoilsListBox.Items.Clear()
        For Each ll In ProjectInput.Soils
            SoilsListBox.Items.Add(ll.Name)
        Next

        ' The second entry is selected; with zero or one soil nothing is selected and the labels
        ' keep their designer text.
        If SoilsListBox.Items.Count > 1 Then
            SoilsListBox.SelectedIndex = 1
        Else
            Me.Hide()
        End If
    End Sub
    Private Sub SoilsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SoilsListBox.SelectedIndexChanged
        For Each ll In ProjectInput.Soils
            ' With Option Compare Text this name match ignores case, and Exit For means duplicate
            ' names always show the first match.
            If ll.Name = SoilsListBox.Items(SoilsListBox.SelectedIndex) Then
                Dim tick = 3
                Dim t As Double
                ' Tick stays 3 unless GammaTot parses above 87, for example "120" gives 0 while
                ' "18" or non-numeric text keeps 3.
                If Double.TryParse(ll.SoilTrain_out.GammaTot, t) Then
                    If t > 87 Then
                        tick = 0
                    End If
                End If
                UnitConvertor = UnitConversions.DetermineUnitConvertor(tick, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                NameLabel.Text = ll.Name
                TypeLabel.Text = ll.Type
                DescriptionLabel.Text = ll.Description
                ESoilValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.E_soil, UnitConvertor.SectionModulus, UnitConvertor.o, CountryLookup.Project3D.GeneralInfo.UnitName)
                ' ToLower makes the prefix test case-insensitive, so "Cohesive" gets an Su value.
                If ll.Type.ToLower.StartsWith("co") Then
                    SuValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.SU, UnitConvertor.CohesionCoefficient, UnitConvertor.p, CountryLookup.Project3D.GeneralInfo.f)
                Else
                    SuValueLabel.Text = "N/A"
                End If
                ' 360 / 40 evaluates to 9, so a Phi of "30" shows as "270 DEG".
                PhiValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.Phi, 360 / 40, 3, "DEG")
                CohesionValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.Cohesion, UnitConvertor.CohesionCoefficient, UnitConvertor.p, CountryLookup.Project3D.GeneralInfo.f)
                GammaTotValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.GammaTot, UnitConvertor.Gravity, UnitConvertor.k, CountryLookup.Project3D.GeneralInfo.e)
                MFactorValueLabel.Text = ReturnModifiedUnitString(ll.SoilTrain_out.MFactor, 360 / 40, 2, "")
                FittedRatioValueLabel.Text = ReturnModifiedUnitString(ll.FittedSoilRatio, 360 / 40, 2, "")
                Exit For
            End If
        Next
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Non-numeric text comes back unchanged without a unit; "2.5" with factor 9 and 2 digits gives
    ''' "22.5 ".
    ''' </summary>
    Private Function ReturnModifiedUnitString(ByRef value As String, ByRef factor As Double, ByRef digits As Integer, ByRef unitText As String) As String
        Dim parsed As Double
        If Double.TryParse(value, parsed) Then
            Return Math.Round(parsed * factor, digits) & " " & unitText
        Else
            Return value
        End If
    End Function
End Class
