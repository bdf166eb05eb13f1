Partial Module MOD_Helical
    Partial Public Class Helical_Pile
        ' Exponents of the pile's tip and shaft load-settlement curves in the plate-mode settlement
        ' analysis, which floors them at 0.99 (the value the other settlement routines pass).
        Public EXPTIP As Double
        Public EXPShaft As Double
        Public Function Kaxial_NH(ByRef NHsp As Object, ByRef dsn As CountryLookup.ProjectModel, ByRef Ltot As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef pileIndolder As Integer, Optional ByVal isCapacity As Boolean = False, Optional ByVal FireLoad As Single = 1) As Double
            Dim hj As New SectionModule.ConcreteSection(1)
            If isCapacity Then
                hj = NHsp.GetEA(True, FireLoad)
            Else
                hj = NHsp.GetEA()
            End If
            Return (hj.GetEA(GeneralInfo, pileIndolder, dsn) / (Ltot * GeneralInfo.Scale))
        End Function
    End Class
End Module
