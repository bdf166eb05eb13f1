' Keeps the design section's Stages array at a requested size and fills in analysis options across
' its stages. ResetStages grows or shrinks the array one stage at a time through AddStage and
' DeleteStage. It allocates a new array only when there are no stages yet. AddStagesForCPTmethods
' first reads every stage's side-friction method code. It then appends one preset stage for each
' of the codes 5, 4 and 3 that no stage uses yet.
Partial Module MOD_DesignSection
    Partial Public Class DesignSection

        Sub ResetStages(ByRef nST As Integer)
            Dim iMax As Integer = -1
            If Not IsNothing(Me.Stages) Then
                iMax = Me.Stages.GetUpperBound(0)
            End If

            If iMax >= 0 Then
                If iMax = nST Then
                    Exit Sub
                ElseIf iMax > nST Then
                    ' nST is the target upper bound, so nST + 1 stages remain. Deleting from the
                    ' top down leaves the indices of stages not yet visited unchanged. For
                    ' example, iMax = 4 and nST = 2 deletes index 4 and then index 3.
                    For i = iMax To nST + 1 Step -1
                        Me.DeleteStage(Me.Stages, i)
                    Next
                Else 'iMax<nST
                    For i = iMax + 1 To nST
                        Me.AddStage(Me.Stages, i)
                    Next
                End If
            Else
                ' Reached when Stages is Nothing or is an empty array (upper bound -1). Each new
                ' stage gets a SurfaceL array with upper bound 1.
                ReDim Me.Stages(nST)
                For i = 0 To nST
                    ReDim Me.Stages(i).SurfaceL(1)
                Next

            End If

        End Sub
        Public Sub SetLateralAnalysisModeAllStagesIgnore(ByRef val As Boolean)
            For Each st In Me.Stages
                st.HelicalSettings.LateralAssume.IgnoreLateralAnalysisSinglepiles = val
            Next
        End Sub
        Public Sub AddStagesForCPTmethods()
            Dim n As Integer = Me.GetNumberOfStages()
            Dim fsSideKerisel As Boolean, fsSideLCPC As Boolean, fsSideEC7 As Boolean
            ' n is used as an upper bound, so stages 0 through n are checked.
            For i = 0 To n
                Dim st As MOD_StageClass.Stage = Me.Stages(i)
                If st.HelicalSettings.CPT_fsSideMethod = 5 Then fsSideKerisel = True
                If st.HelicalSettings.CPT_fsSideMethod = 4 Then fsSideLCPC = True
                If st.HelicalSettings.CPT_fsSideMethod = 3 Then fsSideEC7 = True
            Next

            ' Each missing method is appended after the current last stage, and n moves on so the
            ' next append lands after it. For example, if only code 4 is present, the stage with
            ' code 5 goes to n+1 and the stage with code 3 goes to n+2.
            If Not fsSideKerisel Then
                AddStage(Me.Stages, n + 1)
                n = n + 1
                Me.Stages(n).Name = "CPT Eslami - " & Me.Stages(n).Name
                Me.Stages(n).HelicalSettings.CPT_fsSideMethod = 5
                Me.Stages(n).HelicalSettings.CPT_TipMethod = 5
                Me.Stages(n).HelicalSettings.CPT_TipSearchMethod = 2
                Me.Stages(n).HelicalSettings.CPT_TipUseGeometricAverage = True
            End If
            If Not fsSideLCPC Then
                AddStage(Me.Stages, n + 1)
                n = n + 1
                Me.Stages(n).Name = "CPT LCPC - " & Me.Stages(n).Name
                Me.Stages(n).HelicalSettings.CPT_fsSideMethod = 4
                Me.Stages(n).HelicalSettings.CPT_TipMethod = 4
                Me.Stages(n).HelicalSettings.CPT_TipSearchMethod = 2
                Me.Stages(n).HelicalSettings.CPT_TipUseGeometricAverage = True
            End If

            If Not fsSideEC7 Then
                AddStage(Me.Stages, n + 1)
                n = n + 1
                Me.Stages(n).Name = "CPT EC7 - " & Me.Stages(n).Name
                Me.Stages(n).HelicalSettings.CPT_fsSideMethod = 3
                Me.Stages(n).HelicalSettings.CPT_TipMethod = 3
                Me.Stages(n).HelicalSettings.CPT_TipSearchMethod = 2
                Me.Stages(n).HelicalSettings.CPT_TipUseGeometricAverage = True
            End If
        End Sub

    End Class
End Module
