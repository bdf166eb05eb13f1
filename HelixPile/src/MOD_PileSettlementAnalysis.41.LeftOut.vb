' The older p-y pile group's overload of PassPointLoadsToPileCapGroup, left out with that
' class (MOD_PyPileGroup.LeftOut.vb): its callers build the slab-pile model, whose overload
' in MOD_PileSettlementAnalysis.41.vb does the same.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ''' <summary>
        ''' Adds the footing's loads for index iST to P.slab as point loads, in the way chosen by
        ''' F.LoadType. Any LoadType other than 0, 1 or 2 adds nothing. Axial and pressure values
        ''' are negated before they are passed.
        ''' </summary>
        Public Sub PassPointLoadsToPileCapGroup(ByRef F As FootingModule.Footing, ByRef iST As Integer, ByRef P As MOD_PyPileGroup.Pilegroup, ByRef FS_LL As Double)
            ' Only case 0 multiplies by FS_LL. Cases 1 and 2 pass the values unscaled.
            Select Case F.LoadType
                ' One resultant load at (0, 0), with each component scaled. For example, with
                ' FS_LL = 1.5 and ShearX = 10, FX becomes 15.
                Case 0
                    Dim FX = F.ShearX(iST) * FS_LL
                    Dim FY = F.ShearY(iST) * FS_LL
                    Dim FZ = -F.Pressures(iST) * FS_LL
                    Dim MX = F.MomentX(iST) * FS_LL
                    Dim MY = F.MomentY(iST) * FS_LL
                    Dim MZ = F.Torsion(iST) * FS_LL
                    P.slab.addSlabPointLoad(FX, FY, FZ, MY, MX, MZ, 0, 0)
                Case 1
                    ' These holders are overwritten on every loop pass, so each addSlabPointLoad
                    ' call sees only the current item's values.
                    Dim axialLoad As Double
                    Dim FyyLoad As Double
                    Dim FxxLoad As Double
                    Dim MxxLoad As Double
                    Dim MyyLoad As Double

                    ' No torsion comes from the load items, so every call in this case passes zero
                    ' torsion.
                    Dim TorstionLoad = 0.0
                    ' Adds one point load per load item, placed at that item's X and Y, built from
                    ' its critical results for iST.
                    For i = 0 To F.MyLoads.Count - 1
                        axialLoad = -F.MyLoads(i).ReturnCriticalLoadAxial(iST)
                        FyyLoad = F.MyLoads(i).ReturnCriticalLoadHorizontalyy(iST)
                        FxxLoad = F.MyLoads(i).ReturnCriticalLoadHorizontalxx(iST)
                        MxxLoad = F.MyLoads(i).MomentResults(iST)
                        MyyLoad = F.MyLoads(i).ExtraResultsH(iST)
                        P.slab.addSlabPointLoad(FxxLoad, FyyLoad, axialLoad, MyyLoad, MxxLoad, TorstionLoad, F.MyLoads(i).X, F.MyLoads(i).Y)


                        For ip = 0 To F.MyLoads(i).MyLoads.Count - 1 'add line pointloads lifted to footing level
                            ' Sub-loads that are not flagged as dynamic excitation are skipped
                            ' here. They are placed at the parent item's X and Y and carry their
                            ' excitation multiplier id.
                            If F.MyLoads(i).MyLoads(ip).isDynamicExcitation Then
                                FxxLoad = F.MyLoads(i).MyLoads(ip).FX(iST)
                                FyyLoad = F.MyLoads(i).MyLoads(ip).FY(iST)
                                axialLoad = -F.MyLoads(i).MyLoads(ip).FZ(iST)
                                MxxLoad = F.MyLoads(i).MyLoads(ip).Mx(iST)
                                MyyLoad = F.MyLoads(i).MyLoads(ip).My(iST)
                                P.slab.addSlabPointLoad(FxxLoad, FyyLoad, axialLoad, MxxLoad, MyyLoad, TorstionLoad, F.MyLoads(i).X, F.MyLoads(i).Y, F.MyLoads(i).MyLoads(ip).isDynamicExcitation, F.MyLoads(i).MyLoads(ip).excitationMultiplierId)
                            End If
                        Next
                    Next
                Case 2
                    ' The footing resultant goes at (0, 0), followed by every sub-load whether or
                    ' not it is dynamic.
                    Dim FX = F.ShearX(iST)
                    Dim FY = F.ShearY(iST)
                    Dim FZ = -F.Pressures(iST)
                    Dim MX = F.MomentX(iST)
                    Dim MY = F.MomentY(iST)
                    Dim MZ = F.Torsion(iST)
                    P.slab.addSlabPointLoad(FX, FY, FZ, MX, MY, MZ, 0, 0)
                    For i = 0 To F.MyLoads.Count - 1
                        For ip = 0 To F.MyLoads(i).MyLoads.Count - 1
                            FX = F.MyLoads(i).MyLoads(ip).FX(iST)
                            FY = F.MyLoads(i).MyLoads(ip).FY(iST)
                            FZ = -F.MyLoads(i).MyLoads(ip).FZ(iST)
                            MX = F.MyLoads(i).MyLoads(ip).Mx(iST)
                            MY = F.MyLoads(i).MyLoads(ip).My(iST)
                            ' MZ is not reassigned in the loop, so each sub-load carries the
                            ' footing torsion read before the loop.
                            P.slab.addSlabPointLoad(FX, FY, FZ, MX, MY, MZ, F.MyLoads(i).X, F.MyLoads(i).Y, F.MyLoads(i).MyLoads(ip).isDynamicExcitation, F.MyLoads(i).MyLoads(ip).excitationMultiplierId)
                        Next
                    Next
            End Select
        End Sub
    End Class
End Module
