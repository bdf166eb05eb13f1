' Writes connector definitions that join pile nodes to soil-mesh nodes at the same height, as text
' lines to file number 1, which must already be open. Both methods pair each pile node with every
' soil node at its rounded height that pointInPilePerimeter accepts for an entry of the perimeter
' returned by getPerimeterAtZ. The ByRef counters are running label numbers: each call starts from
' the caller's values and returns them advanced, so output from later calls does not reuse labels.
Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        ''' <summary>
        ''' Writes each matching pair as soon as it is found. A soil node accepted for several
        ''' perimeter entries is written once per entry. Each match advances fLine and nLine by one,
        ''' and the whole call advances idxInterf by one.
        ''' </summary>
        Sub fixedFEMsoilConnection(ByRef FEMsoil As List(Of NodeLORNETIA), ByRef fLine As Integer, ByRef nLine As Integer, ByRef idxInterf As Integer, ByRef idxFEMsoil As Integer)
            idxInterf += 1
            PrintLine(1, "**** Interface №" & idxInterf & " ****")
            PrintLine(1, "*CONNECTOR BEHAVIOR, NAME=STIF_FIXED")

            For i = 0 To Nodes.Count - 1
                Dim perimeter As Object = getPerimeterAtZ(Nodes(i).z)
                For j = 0 To CInt(perimeter.Count(0))
                    'Проверяем чтобы нода отсоса грунта не совпадала с Z координатой нод поверхности призмы
                    For k = 0 To FEMsoil.Count - 1
                        ' Heights are compared after rounding to 4 decimals, so 1.23456 and
                        ' 1.23459 both become 1.2346 and match.
                        If Math.Round(FEMsoil(k).z, 4) = Math.Round(Nodes(i).z, 4) Then
                            If pointInPilePerimeter(perimeter(j), FEMsoil(k).x, FEMsoil(k).y, Nodes(i).x, Nodes(i).y) Then
                                fLine += 1
                                ' The label is the text "2" followed by fLine, so fLine 7 gives
                                ' the label 27.
                                PrintLine(1, "2" & fLine & ", " & FEMsoil(k).x & ", " & FEMsoil(k).y & ", " & FEMsoil(k).z)
                                nLine += 1
                                PrintLine(1, "*NODE, NSET=FIX_N_" & nLine & ", " & Nodes(i).id & ", " & fLine & ", " & idxInterf)
                                PrintLine(1, "*NSET, NSET=FIX_N_" & FEMsoil(k).id & ", " & fLine & ", INTERNAL")
                            End If
                        End If
                    Next
                Next
            Next
        End Sub

        Sub interfaceFEMsoilConnection(ByRef FEMsoil As List(Of NodeLORNETIA), ByRef fLine As Integer, ByRef nLine As Integer, ByRef idxInterf As Integer, ByRef idxFEMsoil As Integer)
            PrintLine(1, "*CONNECTOR BEHAVIOR, NAME=INTERFACE_MODEL")
            ' C holds the pile node and D the soil node of each match at the same index. The
            ' output loops rely on the two lists staying the same length and aligned.
            Dim C As New List(Of NodeLORNETIA)
            Dim D As New List(Of NodeLORNETIA)
            Dim nEX As New List(Of Integer)
            For i = 0 To Nodes.Count - 1
                Dim perimeter As Object = getPerimeterAtZ(Nodes(i).z)
                For j = 0 To CInt(perimeter.Count(0))
                    For k = 0 To FEMsoil.Count - 1
                        If Math.Round(FEMsoil(k).z, 4) = Math.Round(Nodes(i).z, 4) Then
                            If pointInPilePerimeter(perimeter(j), FEMsoil(k).x, FEMsoil(k).y, Nodes(i).x, Nodes(i).y) Then
                                D.Add(New NodeLORNETIA(FEMsoil(k).id, FEMsoil(k).x, FEMsoil(k).y, FEMsoil(k).z, 1, 1, 1, 1))
                                C.Add(New NodeLORNETIA(Nodes(i).id, Nodes(i).x, Nodes(i).y, Nodes(i).z, 1, 1, 1, 1))
                            End If
                        End If
                    Next
                Next
            Next
            PrintLine(1, "**** Interface_F2 ****")
            idxInterf += 1
            ' idxInterf is raised just before this line, so the CTR_N set and every EX_N line of
            ' this call use the new index.
            PrintLine(1, "*NODE, NSET=CTR_N_" & idxInterf & ", INTERNAL")
            For i = 0 To C.Count - 1
                fLine += 1
                PrintLine(1, "2" & fLine & ", " & D(i).x & ", " & D(i).y & ", " & D(i).z)
                ' nEX keeps the first-pass label number for pair i so that the second pass can
                ' refer back to it.
                nEX.Add(fLine)
                nLine += 1
                PrintLine(1, "CPLN_N_" & fLine & ", " & D(i).id & ",")
                PrintLine(1, "*NODE, NSET=EX_N_" & nLine & ", " & C(i).id & ", " & fLine & ", " & idxInterf)
            Next
            PrintLine(1, "*NSET, NSET=CPLNGS_1, INTERNAL")
            For i = 0 To C.Count - 1
                ' The second pass takes a fresh fLine for each pair. With fLine starting at 10 and
                ' two pairs, the first pass uses 11 and 12 and this pass uses 13 and 14.
                fLine += 1
                PrintLine(1, "2" & fLine & ", " & D(i).x & ", " & D(i).y & ", " & D(i).z)
                PrintLine(1, "CPLN_N_" & fLine & ", " & nEX(i) & ",")
                idxFEMsoil += 1
                PrintLine(1, "*NODE, NSET=CPLN_N_" & idxFEMsoil & ", INTERNAL")
                nLine += 1
                PrintLine(1, "*NODE, NSET=FIX_N_" & nLine & ", " & D(i).id & ", " & fLine & ", " & idxFEMsoil & ", " & idxFEMsoil & ", " & idxFEMsoil & ",")
            Next
            PrintLine(1, "**** Interface_F2 ****")
        End Sub
    End Class
End Module
