Partial Module PileAnalysisModule2

    Partial Public Class PileModel

        ''' <summary>
        ''' Writes a complete 3-D, 6-DOF Tcl model for one pile to mainDir + DataFileName + ".tcl",
        ''' then runs it and checks the exit code. The path is built by plain concatenation, so
        ''' mainDir must end with a separator. Output is built in order: soil materials, element
        ''' materials, sections, nodes, fixities, zero-length elements, beam elements, then loads
        ''' and analysis.
        ''' </summary>
        Public Sub ModelTcl(ByVal mainDir As String, ByVal DataFileName As String, ByRef Pj As MOD_Helical.Helical_Pile, ByRef Truncated_depth As Double)
            Dim txtFILE As String = mainDir + DataFileName + ".tcl"

            ' File number 1 may still be open from a previous model, and the error raised when it
            ' is not open is swallowed.
            Try

                FileClose(1)

            Catch ex As Exception

            End Try

            FileOpen(1, txtFILE, OpenMode.Output)
            ' Scale factor applied to soil materials. A Truncated_depth of 1 gives 9.5, which
            ' takes the unscaled branches; 2 gives 4.75, which is passed as the P factor.
            Dim DambisToFoosInverse As Double = 9.5 / Truncated_depth

            PrintLine(1, "wipe")

            'begin TCL code

            PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")

            ' In the shallow case, each node's material comes from its own NodeLayers entry, and
            ' only nodes with z at or below GroundLevel get one.
            If IsShallow = True Then

                For i As Integer = 1 To Nodes.Count
                    If Nodes(i - 1).z <= GroundLevel Then
                        If PrimaryResults.UsePYmultipliers = True Then

                            ' In-plane distance from the pile point (Pj.X, Pj.Z) to the node, used
                            ' as the key for the p-y multiplier lookup. ReturnPYmultsAtDepth is
                            ' called once for P and once for y.
                            Dim pypids As Double = CDbl(System.Math.Sqrt((-Nodes(i - 1).z + Pj.Z) ^ 2 + (-Nodes(i - 1).x + Pj.X) ^ 2))
                            NodeLayers(i - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, DambisToFoosInverse * PrimaryResults.ReturnPYmultsAtDepth(pypids).P,
                                                           PrimaryResults.ReturnPYmultsAtDepth(pypids).y)

                        Else
                            ' Exact comparison: only a factor of exactly 9.5 passes 1 and 1. Any
                            ' other value is passed as the P factor, with y left at 1.
                            If DambisToFoosInverse = 9.5 Then
                                NodeLayers(i - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, 1, 1)

                            Else
                                NodeLayers(i - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, DambisToFoosInverse, 1)
                            End If
                        End If
                    End If

                Next
            Else

                ' In the layered case, a node takes the first layer with StartDepth >= z >
                ' EndDepth. Exit For keeps it to one material per node. A node outside every layer
                ' gets no material.
                If PrimaryResults.UsePYmultipliers = True Then

                    For i As Integer = 1 To Nodes.Count
                        For j As Integer = 1 To _layers.Count
                            If ((_layers(j - 1).StartDepth >= Nodes(i - 1).z) = True) And (Nodes(i - 1).z > _layers(j - 1).EndDepth) Then
                                Dim pypids As Double = CDbl(System.Math.Sqrt((-Nodes(i - 1).z + Pj.Z) ^ 2 + (-Nodes(i - 1).x + Pj.X) ^ 2))
                                _layers(j - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, DambisToFoosInverse * PrimaryResults.ReturnPYmultsAtDepth(pypids).P,
                                                               PrimaryResults.ReturnPYmultsAtDepth(pypids).y)
                                Exit For

                            End If

                        Next
                    Next
                Else
                    If DambisToFoosInverse = 9.5 Then
                        For i As Integer = 1 To Nodes.Count
                            For j As Integer = 1 To _layers.Count
                                If ((_layers(j - 1).StartDepth >= Nodes(i - 1).z) = True) And (Nodes(i - 1).z > _layers(j - 1).EndDepth) Then
                                    _layers(j - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, 1, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For i As Integer = 1 To Nodes.Count
                            For j As Integer = 1 To _layers.Count
                                If ((_layers(j - 1).StartDepth >= Nodes(i - 1).z) = True) And (Nodes(i - 1).z > _layers(j - 1).EndDepth) Then
                                    _layers(j - 1).MaterialRecorder(i, Nodes(i - 1).z, Nodes(i - 1).Deflection, Nodes(i - 1).ProjectionLength, AuxiliaryLength * theta, DambisToFoosInverse, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If

            End If
            ' Starts at 2, so SoilElements(0) writes no materials here, matching the rigid-element
            ' loop below.
            For i As Integer = 2 To Nodes.Count
                SoilElements(i - 1).recordUniaxialMaterials()
            Next

            For i As Integer = 1 To BeamElements.Count

                BeamElements(i - 1).recordUniaxialMaterials()
            Next

            If PrimaryResults.NonLinearPile = True Then

                For i As Integer = 1 To _materials.Count
                    ' Material tags here are the raw ids, and section tags are 1-based positions.
                    ' The 3-D writers add offsets to these instead.
                    _materials(i - 1).printmaterial(_materials(i - 1).id)
                Next
                For i As Integer = 1 To _sections.Count
                    _sections(i - 1).SectionRecorder(i)
                Next

            End If
            'node record
            For i As Integer = 1 To Nodes.Count

                Nodes(i - 1).recordNode()

            Next
            For i As Integer = 1 To FixedNodes.Count
                FixedNodes(i - 1).recordNode()
            Next

            ' Every fixed node is restrained in its first three degrees of freedom. The head,
            ' Nodes(0), has its third degree of freedom fixed only when HeadIsFixedForRotation is
            ' set.
            For i As Integer = 1 To FixedNodes.Count
                FixedNodes(i - 1).recordfixity(1, 1, 1)
            Next

            If PrimaryResults.HeadIsFixedForRotation = True Then
                Nodes(0).recordfixity(0, 0, 1)
            End If
            'zero element record

            For i As Integer = 1 To SecondaryItems.Count
                If Nodes(i - 1).z <= GroundLevel Then
                    SecondaryItems(i - 1).recordZeroElement(i, 1, theta, 0)
                Else
                    SecondaryItems(i - 1).recordZeroSpring(theta)
                End If


            Next

            For i As Integer = 2 To Nodes.Count
                ' Only rigid soil and beam elements get a zero-length element, built from their
                ' own matId with type argument 2.
                If SoilElements(i - 1).IsRigid = True Then

                    SoilElements(i - 1).recordZeroElement(SoilElements(i - 1).matId, 2, theta, 0)

                End If
            Next

            For i As Integer = 1 To BeamElements.Count

                If BeamElements(i - 1).IsRigid = True Then

                    BeamElements(i - 1).recordZeroElement(BeamElements(i - 1).matId, 2, theta, 0)

                End If
            Next

            PrintLine(1, "")


            ' Here Kind is used directly as the zero-based index into _sections, with no offset.
            For i As Integer = 1 To Elements.Count
                Elements(i - 1).recordElement(_sections(Elements(i - 1).Kind))
            Next

            'load record
            If PrimaryResults.AnalysisType = AnalysisType.Static Then
                PrintLine(1, " ")

                For i As Integer = 1 To Nodes.Count
                    Nodes(i - 1).recordPointLoad()
                Next
                For i As Integer = 1 To Elements.Count
                    Elements(i - 1).recordtrapezoidalLoad()
                Next

                PrintLine(1, " ")
                AnalysisFileIO.recordStaticANalysis(PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent)

                PrintLine(1, "model BasicBuilder -ndm 3 -ndf 6")
                PrintLine(1, "#section for pushover load path   " + CStr(Nodes.Count + 1) + " is the head control node")

                PrintLine(1, "")
                PrintLine(1, " ")
                PrintLine(1, "")
                PrintLine(1, "")
                ' The control node printed is SecondaryItems.Count + 1. For example, 15 items give
                ' node 16.
                PrintLine(1, "integrator DisplacementControl " + CStr(SecondaryItems.Count + 1) + " 3 0.01 0.01" + CStr(SecondaryItems.Count + Elements.Count + 1) + " is the head control node")

                PrintLine(1, "test NormUnbalance 1e-9 500 2 ")
                PrintLine(1, " ")

                PrintLine(1, "test EnergyIncr 1e-9 500 1 ")
                PrintLine(1, "algorithm NewtonLineSearch ;#alternatively KrylovNewton;")
                PrintLine(1, "#section for pushover load path   " + CStr(SecondaryItems.Count + 1) + " is the head control node")
                PrintLine(1, "")

                PrintLine(1, " ")

                PrintLine(1, "analyze 1")

                FileClose(1)
            ElseIf PrimaryResults.AnalysisType = AnalysisType.Pushover Then
                Nodes(0).recordDispRecorder(1)
                PrintLine(1, "set ctrlNode " + CStr(Nodes.Count + 1))
                PrintLine(1, "set spr " + CStr(SecondaryItems.Count + 1))
                PrintLine(1, "set Load " + CStr(SecondaryItems.Count + Elements.Count + 1))
                PrintLine(1, "set Disp " + CStr(SecondaryItems.Count + 1))
                FileOpen(2, mainDir + "JDismtx.tcl", OpenMode.Output)
                For i As Integer = 1 To PrimaryResults.DX.GetUpperBound(0) + 1
                    PrintLine(2, PrimaryResults.DX(i - 1) * CountryLookup.GeneralInfo().x)
                Next

                FileClose(2)

                Dim rowspr As Single = SecondaryItems.Count + 1
                Dim rowLoad As Single = SecondaryItems.Count + Elements.Count + 1

                ' Same row numbering as the 3-D pushover: 15 items and 14 elements give 16 and 30.
                AnalysisFileIO.recordPushoverANalysis(1, 1, rowspr, rowLoad, PrimaryResults.DX.GetUpperBound(0) + 1)

                FileClose(1)
            End If
            ' File 1 must be closed before this call, and each of the two branches above closes
            ' it.
            AnalysisFileIO.RunTcl(mainDir, DataFileName, 0)
            AnalysisFileIO.getExitCode(mainDir, 0)
        End Sub

    End Class

End Module
