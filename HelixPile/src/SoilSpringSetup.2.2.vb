' Applies every strip surcharge active in a stage to the vertical stress arrays on the left and
' right of the wall. The singular entry point takes its horizontal limits from the first and last
' points of the stage's left surface and passes them to the plural routine. The plural routine
' sizes both stress arrays to the solver's elevation list and computes a load factor for each
' active surcharge. It then lets StripSurcharge_ApplyToVerticalStress add that surcharge's
' contribution, so results accumulate surcharge by surcharge.
Partial Module SoilSpringSetup
    Partial Public Class MseCalculator
        Public Shared Sub StripSurcharges_ApplyToVerticalStress(ByRef surcharges() As SurchargeCalculations.Surcharge, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef leftStress() As Double, ByRef rightStress() As Double, ByRef distributionAngle As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef factorIndex As Integer, ByRef factorName As String, ByRef factorMode As Integer, ByRef factorFlag As Boolean, ByRef factorValue As Double, ByRef factorLabel As String)
            Dim dblXLeft As Double = stage.LeftSurface(0).X
            ' These limits rely on LeftSurface being ordered by X, so that index 0 is its leftmost
            ' point and the upper bound is its rightmost point.
            Dim dblXRight As Double = stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).X
            StripSurcharges_ApplyToVerticalStresses(surcharges, solver, stage, section, stageIndex, leftStress, rightStress, distributionAngle, dblXLeft, dblXRight, codeSet, factorIndex, factorName, factorMode, factorFlag, factorValue, factorLabel)
        End Sub
        Public Shared Sub StripSurcharges_ApplyToVerticalStresses(ByRef surcharges() As SurchargeCalculations.Surcharge, ByRef solver As WallAnalysis.WallSolver, ByRef stage As StageListHelpers.StageSettings, ByRef section As SummaryTableBuilder.DesignSection, _
                                                                  ByRef stageIndex As Integer, ByRef leftStress() As Double, ByRef rightStress() As Double, ByRef distributionAngle As Double, ByRef xLeftLimit As Double, _
                                                                  ByRef xRightLimit As Double, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef factorIndex As Integer, ByRef factorName As String, ByRef factorMode As Integer, ByRef factorFlag As Boolean, _
                                                                  ByRef factorValue As Double, ByRef factorLabel As String)

            If surcharges Is Nothing Then Exit Sub
            ' Nothing or an empty array returns at once, leaving the stress arrays unsized and
            ' untouched.
            If surcharges.GetUpperBound(0) < 0 Then Exit Sub

            Dim ubLeft As Integer = leftStress.GetUpperBound(0)
            Dim ubRight As Integer = rightStress.GetUpperBound(0)
            Dim ubElev As Integer = solver.RES.EL.GetUpperBound(0)
            ' ReDim without Preserve replaces a mismatched array with a zero-filled one, so any
            ' earlier stress in it is lost; arrays that already match keep their values and are
            ' added to.
            If ubLeft <> ubElev Then ReDim leftStress(ubElev)
            If ubRight <> ubElev Then ReDim rightStress(ubElev)

            Dim i As Integer
            Dim dblLF As Double
            For i = 0 To surcharges.GetUpperBound(0)
                If surcharges(i).IsActive(stageIndex) Then

                    ' The surcharge index i is passed along with the surcharge so that its factor
                    ' can be determined per surcharge. Contributions pile up across surcharges
                    ' because the apply step adds with +=.
                    dblLF = LoadFactor_StripSurcharge(stageIndex, surcharges(i), i, section, stage, codeSet, factorIndex, factorName, factorMode, factorFlag, factorValue, factorLabel, False, Nothing)

                    StripSurcharge_ApplyToVerticalStress(surcharges(i), solver, stage, section, stageIndex, xLeftLimit, xRightLimit, leftStress, rightStress, distributionAngle, dblLF)

                End If
            Next
        End Sub
    End Class
End Module
