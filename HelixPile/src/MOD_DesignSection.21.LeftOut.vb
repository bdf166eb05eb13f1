' Reads OpenSees results back for the current stage, checks licence flags before pile caps are
' analysed, recomputes footing load groups, and merges the per-footing result summaries into one
' pile-cap summary. ImportOutputFEM chooses the result name from the current stage and dynamic
' step. CalculatePileCapSummary has each footing's results build their own summary first and then
' takes the maxima across footings.
Option Strict Off
Option Explicit On

Imports clipper2lib

Partial Module MOD_DesignSection

    Partial Public Class DesignSection

#Region "import output FEM"
        Public Sub ImportOutputFEM(ByRef DSindex As Integer)
            ' nDesignSection = -1 means no section is selected. The analysis type is read from the
            ' selected section's current stage, while DSindex sets the result folder.
            If nDesignSection = -1 Then Exit Sub
            If MOD_3D_Project.DesignSections(nDesignSection).Stages(StageCur).HelicalSettings.LateralAssume.AnalysisType <> 2 Then
                systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", StageCur)
            Else
                ' With analysis type 2 and a dynamic step chosen (currentDynaStep > -1), results
                ' are read under stg<stage>dyn<step>; for example, stage 1 and step 3 give
                ' "stg1dyn3". Otherwise the stage number alone is used.
                If MOD_3D_Project.DesignSections(DSindex).currentDynaStep > -1 Then
                    systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", "stg" & StageCur & "dyn" & MOD_3D_Project.DesignSections(DSindex).currentDynaStep)
                Else
                    systematicFEMmodel.importOutputOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", StageCur)

                End If
            End If

        End Sub
#End Region


#Region "creating systematicFEMmodel3D"



#End Region

        Public Function Warnforcaps(ByRef temps As Object) As Boolean
            ' Checks apply only when there are footings and DeepFNDanalysisMode is above 0. The
            ' message goes back through temps, and True means a module is missing. When nothing is
            ' missing the function falls through and returns the default False.
            If Footings.Count > 0 And DeepFNDanalysisMode > 0 Then
                If Not EnablePileGroups Then
                    temps = "Pile cap module not enabled. Please contact sales@vendor.example to purchase."
                    Return True
                End If

                If Not EnablePileRafts Then
                    ' A single footing treated as a pile raft is enough to raise the raft message.
                    For Each ft In Footings
                        If ft.TreatAsPileRaft Then
                            temps = "Pile raft module not enabled. Please contact sales@vendor.example to purchase. "
                            Return True
                        End If
                    Next
                End If


            End If
        End Function


#Region "Footings"

        Public Sub CalculateFootingLoads()
            ' Each footing's load groups are recomputed for all stages against this section.
            For Each ft In Footings
                For Each lg In ft.MyLoads
                    lg.CalculateAllLoadsAllStages(Me)
                Next
            Next
        End Sub

#End Region

        Public Sub CalculatePileCapSummary()
            ' All fields are zeroed before the maxima are taken, so every maximum is at least 0.
            ' Pmin is reset here but never updated.
            PileCapPileSummary.Vxmax = 0
            PileCapPileSummary.Vymax = 0
            PileCapPileSummary.Mxmax = 0
            PileCapPileSummary.Mymax = 0
            PileCapPileSummary.Dxmax = 0
            PileCapPileSummary.Dymax = 0
            PileCapPileSummary.Dmax = 0
            PileCapPileSummary.Vmax = 0
            PileCapPileSummary.Mmax = 0
            PileCapPileSummary.MxMaxCap = 0
            PileCapPileSummary.MyMaxCap = 0
            PileCapPileSummary.Dmax = 0
            PileCapPileSummary.Pmax = 0
            PileCapPileSummary.Pmin = 0
            For Each ft In Footings
                ft.RES.CalculatePileCapSummary(ft)
                PileCapPileSummary.Dxmax = Math.Max(PileCapPileSummary.Dxmax, ft.RES.Summary.Dxmax)
                PileCapPileSummary.Dymax = Math.Max(PileCapPileSummary.Dymax, ft.RES.Summary.Dymax)
                PileCapPileSummary.Dmax = Math.Max(PileCapPileSummary.Dmax, ft.RES.Summary.Dmax)
                PileCapPileSummary.Mxmax = Math.Max(PileCapPileSummary.Mxmax, ft.RES.Summary.MaxValue3)
                PileCapPileSummary.Mymax = Math.Max(PileCapPileSummary.Mymax, ft.RES.Summary.MaxValue4)
                PileCapPileSummary.Mmax = Math.Max(PileCapPileSummary.Mmax, ft.RES.Summary.Mmax)
                PileCapPileSummary.MxMaxCap = Math.Max(PileCapPileSummary.MxMaxCap, ft.RES.Summary.MaxValue5)
                PileCapPileSummary.MyMaxCap = Math.Max(PileCapPileSummary.MyMaxCap, ft.RES.Summary.MaxValue6)
                PileCapPileSummary.Vxmax = Math.Max(PileCapPileSummary.Vxmax, ft.RES.Summary.MaxValue1)
                PileCapPileSummary.Vymax = Math.Max(PileCapPileSummary.Vymax, ft.RES.Summary.MaxValue2)
                PileCapPileSummary.Pmax = Math.Max(PileCapPileSummary.Pmax, ft.RES.Summary.Pmax)
            Next
            ' The combined values come from the per-axis maxima; for example, Vxmax 12 and Vymax
            ' 15 give Vmax 15.
            PileCapPileSummary.Vmax = Math.Max(PileCapPileSummary.Vxmax, PileCapPileSummary.Vymax)
            PileCapPileSummary.Mmax = Math.Max(PileCapPileSummary.Mmax, Math.Max(PileCapPileSummary.Mxmax, PileCapPileSummary.Mymax))
            PileCapPileSummary.MmaxCAP = Math.Max(PileCapPileSummary.MxMaxCap, PileCapPileSummary.MyMaxCap)
            PileCapPileSummary.Dmax = Math.Max(PileCapPileSummary.Dmax, Math.Max(PileCapPileSummary.Dxmax, PileCapPileSummary.Dymax))
            ' Pmax is floored at 1, so with no footings, or with only zero axial loads, it ends up
            ' as 1.
            PileCapPileSummary.Pmax = Math.Max(PileCapPileSummary.Pmax, 1)
        End Sub



    End Class


End Module
