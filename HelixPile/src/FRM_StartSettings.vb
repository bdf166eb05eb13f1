''' <summary>
''' Lets the user pick a country option or an all-millimetre mode and applies it to the summary
''' table settings. The constructor shows the form modally, so it returns only after the OK handler
''' has hidden the form. The handler reads the pressed button into CountryCase, hands it and the
''' stored units flag to SummaryTableBuilder.GetFirstCountrySettings, then clears GetVals.
''' </summary>
Public Class FRM_StartSettings
    Public CountryCase As Integer
    Public GetVals As Boolean
    Private OptModyfUnitsB As Boolean
    Public Sub New(ByRef OptModifyUnitsB As Boolean)
        ' Этот вызов является обязательным.
        InitializeComponent()
        ' Must be stored before ShowDialog, which blocks; the OK handler reads this field while
        ' the dialog is open.
        OptModyfUnitsB = OptModifyUnitsB
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        ShowDialog()
    End Sub


    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetSettings(OptModyfUnitsB)
        ' Settings are already applied here, so CountryCase is final when the constructor returns.
        GetVals = False
        Hide()
    End Sub
    Private Sub GetSettings(ByRef optModifyUnits As Boolean)
        ' The checks are separate Ifs, so if two buttons report Pressed, the later check wins; if
        ' none do, CountryCase keeps its earlier value, which is 0 on a new form.
        If NoCountryButton.Pressed = True Then
            CountryCase = -1 'включена опция "Все величины в мм"
        End If
        If CountryButton1.Pressed = True Then
            CountryCase = NumericConstants.GetInt(1)
        End If
        If CountryButton0.Pressed = True Then
            CountryCase = NumericConstants.GetInt(0)
        End If
        If CountryButton3.Pressed = True Then
            CountryCase = NumericConstants.GetInt(3)
        End If
        If CountryButton2.Pressed = True Then
            CountryCase = NumericConstants.GetInt(2)
        End If
        If CountryButton15.Pressed = True Then
            CountryCase = NumericConstants.GetInt(15)
        End If
        If CountryButton16.Pressed = True Then
            CountryCase = NumericConstants.GetInt(16)
        End If
        If CountryButton17.Pressed = True Then
            CountryCase = NumericConstants.GetInt(17)
        End If
        If CountryButton18.Pressed = True Then
            CountryCase = NumericConstants.GetInt(18)
        End If
        If CountryButton19.Pressed = True Then
            CountryCase = NumericConstants.GetInt(19)
        End If
        If CountryButton20.Pressed = True Then
            CountryCase = NumericConstants.GetInt(20)
        End If
        If CountryButton21.Pressed = True Then
            CountryCase = NumericConstants.GetInt(21)
        End If
        If CountryButton23.Pressed = True Then
            CountryCase = NumericConstants.GetInt(23)
        End If
        If CountryButton24.Pressed = True Then
            CountryCase = NumericConstants.GetInt(24)
        End If
        SummaryTableBuilder.GetFirstCountrySettings(CountryCase, optModifyUnits, CountryLookup.Project3D)
    End Sub

End Class
