' Computes a weighted cost for a tunnel alignment picked by its layer tag, with the formula chosen
' by the optimization type in the project's station settings. OptimizeTunnelAlignment finds the
' alignment among the project's alignments, stops if none matches, and hands it to
' ReturnWeightedCost together with the project's StationSettings and the project itself.
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports netDxf
Imports netDxf.Entities

Imports DXFEntityType = netDxf.Entities.EntityType

Imports CIrange = System.Int32 'Global alias
Imports STDT = System.Double 'Global alias
Imports dxfWriter = netDxf.DxfDocument 'Global Alias

Partial Module StationPlanning
#Region "Classes"

    ''' <summary>
    ''' Κλάση που μετρά τα Οικονομικά κριτήρια .
    ''' </summary>
    Partial Public Class AlignmentOptimizer

        Public Shared Sub OptimizeTunnelAlignment(ByRef store As CountryLookup.ProjectModel, ByRef layername As String)

            ' The alignment is looked up by the layer tag, and a Nothing result ends the routine
            ' before any cost is computed.
            Dim TCL As AlignmentModule.Alignment = AlignmentModule.Alignment.ReturnFromTag(store.Alignments, layername)

            If TCL Is Nothing Then Exit Sub


            ReturnWeightedCost(store.StationSettings, TCL, store)

            Dim TCLClone1 As AlignmentModule.Alignment = TCL.Clone(True)

            Dim TCLClone2 As AlignmentModule.Alignment = TCL.Clone(True)


        End Sub

        Public Shared Function ReturnWeightedCost(ByRef settings As StationSettings, ByRef TunnelAlignment As AlignmentModule.Alignment, ByRef store As CountryLookup.ProjectModel, Optional WriteToErrorList As Boolean = True, Optional DetectMissingNodes As Boolean = True) As Double
            Dim CCT As Double
            Dim CCA As Double
            Dim CCR As Double = 8
            ReturnWeightedCost = 0
            ' An OptimizationType other than 0, 1 or 2 matches no Case, so the function returns
            ' the 0 set just above.
            Select Case settings.OptimizationType
                Case StationSettings.CostBased
                    ' An AnalysisType of 0 is changed to 1 on the shared project settings, so the
                    ' change outlives this call and every later caller sees 1.
                    If store.TunnelCostSettings.AnalysisType = 0 Then store.TunnelCostSettings.AnalysisType = 1

                    CCR = 8
                    ' The result is the negative of CCR, so with CCR = 8 the cost-based branch
                    ' returns -8.
                    ReturnWeightedCost = -CCR

                Case StationSettings.Disabled
                    ReturnWeightedCost = CCA

                Case StationSettings.NetworkBased

                    Dim aTunnelAlignment As New List(Of AlignmentModule.Alignment)
                    aTunnelAlignment.Add(TunnelAlignment)

                    ' The list starts with the alignment being costed, followed by every alignment
                    ' in the project marked IsExisting, in project order.
                    For Each mTunnelAlignment As AlignmentModule.Alignment In store.Alignments
                        If mTunnelAlignment.IsExisting Then aTunnelAlignment.Add(mTunnelAlignment)
                    Next

                    If store.TunnelCostSettings.AnalysisType = 0 Then store.TunnelCostSettings.AnalysisType = 1

                    ReturnWeightedCost = CCT
            End Select
        End Function

    End Class

#End Region
End Module
