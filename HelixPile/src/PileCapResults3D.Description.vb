Partial Public Class PileCapResults3D

    ''' <summary>Colour bar heading for the slab result that SLabFEMresults selects (the same order as
    ''' getminValue and getmaxValue; units as EulerBeamResults3D.getDesctiption gives them).</summary>
    Public Function getDesctiption() As String
        Select Case SLabFEMresults
            Case 1 : Return "Ux " + CountryLookup.GeneralInfo().Finish
            Case 2 : Return "Uy " + CountryLookup.GeneralInfo().Finish
            Case 3 : Return "Uz " + CountryLookup.GeneralInfo().Finish
            Case 4 : Return "Q_1"
            Case 5 : Return "Q_2"
            Case 6 : Return "M_11"
            Case 7 : Return "M_22"
            Case 8 : Return "Reaction " + CountryLookup.GeneralInfo().Coating
        End Select
        Return ""
    End Function

End Class
