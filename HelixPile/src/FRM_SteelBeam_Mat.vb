''' <summary>
''' A modal dialog for picking a steel material by clicking one of its option buttons. Creating the
''' form shows it at once. A click stores that button's tag as valFy and its name as Designation,
''' then hides the form so the caller can read both fields.
''' </summary>
Public Class FRM_SteelBeam_Mat


    ''' <summary>
    ''' Stays 3 if the dialog is closed without any button being clicked.
    ''' </summary>
    Public valFy As Double = 3
    Public Designation As String


    Sub New()
        InitializeComponent()
        ' Blocks the constructor until the form is hidden or closed.
        ShowDialog()

    End Sub
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles OptionButton16.Click, OptionButton15.Click, OptionButton2.Click, OptionButton3.Click, OptionButton0.Click, OptionButton1.Click, OptionButton18.Click, OptionButton17.Click, OptionButton20.Click, OptionButton19.Click, OptionButton21.Click, OptionButton23.Click, OptionButton22.Click, OptionButton28.Click, OptionButton27.Click, OptionButton27.Click, OptionButton26.Click, OptionButton25.Click, OptionButton24.Click, OptionButton66.Click, OptionButton14.Click, OptionButton68.Click, OptionButton42.Click, OptionButton73.Click, OptionButton72.Click, OptionButton71.Click, OptionButton70.Click, OptionButton69.Click, OptionButton75.Click, OptionButton74.Click

        ' Late-bound read of the clicked button's tag, converted to Double.
        valFy = sender.tag
        If CountryLookup.GeneralInfo().UnitSystem <> 0 Then
            ' Unit system 0 keeps the tag value unchanged. Any other system scales it by entry 1's
            ' DensityFactor divided by that system's entry.
            valFy *= (UnitConversions.MaterialTable(1).DensityFactor / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 0).DensityFactor)

            valFy = Math.Round(valFy, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

        End If

        Designation = sender.name

        ' Hiding rather than closing ends ShowDialog and keeps the fields readable.
        Me.Hide()


    End Sub



End Class
