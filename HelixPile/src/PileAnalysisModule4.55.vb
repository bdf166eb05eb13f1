' Routines that only the twin MOD_PileSettlementAnalysis.PileAnalysisCalculator held, moved here unchanged.
Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer
        ' LateralAssume.AnalysisType 1, the pushover (p-multiplier p-y) analysis, as the design
        ' section's own PushOverLateralAnalysisToBePerformed reads it.
        Private Enum Lateral_Analysis_Types
            P_Multiplier_Py = 1
        End Enum
        ''' <summary>
        ''' Returns True as soon as any load case has a non-zero primary or secondary horizontal X
        ''' load; otherwise, or if reading the arrays raises an error, control reaches the end and
        ''' the function returns its default False.
        ''' </summary>
        Public Function LateralAnalysisToBePerformed(ByRef MyAxLoads As LoadGroup) As Boolean
            On Error GoTo myerror
            For s As Integer = 0 To MyAxLoads.HorizontalXPrimary.GetUpperBound(0)
                If (MyAxLoads.HorizontalXSecondary(s) <> 0) Or (MyAxLoads.HorizontalXPrimary(s) <> 0) Then Return True
            Next
myerror:

        End Function
        Public Function LateralAnalysisToBePerformed(ByRef MyN As Integer, ByRef MyAxLoads As LoadGroup) As Boolean
            On Error GoTo myerror
            ' Only the load case at index MyN is tested, clamped to the last index; with upper
            ' bound 4 and MyN 7, case 4 is read.
            Dim i As Integer = Math.Min(MyAxLoads.HorizontalXPrimary.GetUpperBound(0), MyN)
            For s As Integer = 0 To MyAxLoads.HorizontalXPrimary.GetUpperBound(0)
                If (MyAxLoads.HorizontalXSecondary(i) <> 0) Or (MyAxLoads.HorizontalXPrimary(i) <> 0) Then Return True
            Next
myerror:
        End Function
        Public Function PushOverLateralAnalysisToBePerformed(ByRef HA As Helical_Analysis_Settings) As Boolean
            On Error GoTo myerror
            ' Any analysis type other than 1 falls through to the default False.
            If HA.LateralAssume.AnalysisType = Lateral_Analysis_Types.P_Multiplier_Py Then Return True
myerror:
        End Function
    End Class
End Module
