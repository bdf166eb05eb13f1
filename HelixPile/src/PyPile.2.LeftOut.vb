' Builds a three-dimensional OpenSees Tcl model of one pile in soil, writes it to a file and then
' runs it. The script is assembled in a fixed order under file number 1: per-node soil spring
' materials, optional nonlinear pile materials and sections, nodes, fixities, zero-length soil
' elements, a geometric transformation, beam elements, and then the loading and analysis block.
' The loading block depends on lateralinfo.AnalysisType: 0 is static, 1 is a
' displacement-controlled pushover, and 2 is static followed by dynamic patterns. Every step
' prints while file 1 is open, so the order of the calls sets the order of the Tcl commands.
Imports OpenSees = OpenSeesPoint.OpenSeesPoint
Imports HelixToolsCloud
Imports TaperGeometryCls
Imports System.IO
Imports optimization6D
Imports RenveVo

Partial Module MOD_PyPile
    Partial Public Class PyPile

        ''' <summary>
        ''' Multiplies theta only where it is passed to soil spring materials; the zero-length
        ''' elements further down receive theta unsigned.
        ''' </summary>
        Dim thetaSign As Single
        ''' <summary>
        ''' Writes and runs the model for the given pile. When FS_RES is exactly 1 the soil springs
        ''' are left unscaled; any other value scales them by 1/FS_RES. For a pushover, pushoverdir
        ''' selects the driven degree of freedom as pushoverdir + 1.
        ''' </summary>
        Public Sub ModelTclsingle3D(ByVal tclsavedir As String, ByVal tclfilename As String, ByRef pile As Helical_Pile, ByRef FS_RES As Double, Optional ByVal pushoverdir As Integer = 0)
            ' Plain concatenation, so tclsavedir must already end with a path separator; for
            ' example "dir\" and "pile" give "dir\pile.tcl".
            Dim tclfilenamewithpath As String = tclsavedir & tclfilename & ".tcl"


            ' Tag base for soil materials. Node i (1-based) gets matid + 2(i-1) + 1 for its X
            ' spring and the next tag for its Y spring, so node 3 gets 10000005 and 10000006. The
            ' zero-length elements below rebuild the same tags.
            Dim matid As Integer = 10000000
            ' Tag base for pile sections (secid + j) and for the geometric transformation (secid +
            ' 3).
            Dim secid As Integer = 1000000
            Dim trorssd As Integer = 10000

            'Opening file and writing nodes 
            Try
                ' Closes any handle left open on file number 1 by an earlier run; the error raised
                ' when nothing is open is ignored.
                FileClose(1)
            Catch ex As Exception

            End Try

            FileOpen(1, tclfilenamewithpath, OpenMode.Output)


            Print(1, "model BasicBuilder -ndm 3 -ndf 6" & vbNewLine)
            ' Header: a 3D model with six degrees of freedom per node, plus a very soft elastic
            ' uniaxial material.
            Print(1, "uniaxialMaterial Elastic 10000001 0.0001" & vbNewLine)


            ' Unscaled branch. The Else branch repeats the same four cases, adding the 1/FS_RES
            ' factor.
            If FS_RES = 1 Then
                ' Soil comes either from a per-node list (SoilLayersBySTP, indexed like PileNodes)
                ' or from a depth search over SoilLayers.
                If UseSoilPropertiesFromStressPoints Then
                    For i = 1 To PileNodes.Count
                        ' Only nodes with z at or below Depth0 get spring materials; nodes above
                        ' it are given a plain spring at the zero-length element step, which
                        ' applies the same test.
                        If PileNodes(i - 1).z <= Depth0 Then
                            If lateralinfo.UsePYmultipliers Then
                                ' Distance in the X–Z plane from the node to the pile reference
                                ' point, used as the lookup depth for the multipliers. For a pile
                                ' at (0,0) and a node at x = 0.3, z = -4, this is sqrt(16 + 0.09)
                                ' ≈ 4.01.
                                Dim wi As Double = System.Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).X + pile.X) ^ 2)
                                ' The X spring uses Dx and the X multipliers (lateralinfo); the Y
                                ' spring on the next line uses Dy and lateralinfoY. Both receive a
                                ' P and a y multiplier.
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfo.ReturnPYmultsAtDepth(wi).P, lateralinfo.ReturnPYmultsAtDepth(wi).y)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfoY.ReturnPYmultsAtDepth(wi).P, lateralinfoY.ReturnPYmultsAtDepth(wi).y)

                            Else
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta)

                            End If
                        End If

                    Next
                Else
                    If lateralinfo.UsePYmultipliers Then
                        For i = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                ' Picks the first layer whose range holds z, with the upper bound
                                ' inclusive and the lower bound exclusive. A node at -2 between
                                ' layers 0..-2 and -2..-5 falls in the first. Exit For writes at
                                ' most one material pair per node; a node outside every layer gets
                                ' none.
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    Dim wi As Double = System.Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).X + pile.X) ^ 2)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfo.ReturnPYmultsAtDepth(wi).P, lateralinfo.ReturnPYmultsAtDepth(wi).y)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfoY.ReturnPYmultsAtDepth(wi).P, lateralinfoY.ReturnPYmultsAtDepth(wi).y)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For i = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta)

                                    Exit For
                                End If
                            Next
                        Next
                    End If

                End If

            Else
                ' Scales only the P multiplier, never y; FS_RES = 2 gives 0.5. Because "/" is
                ' floating division, FS_RES = 0 yields Infinity rather than an exception.
                Dim fac As Double = 1 / FS_RES
                If UseSoilPropertiesFromStressPoints Then
                    For i = 1 To PileNodes.Count
                        If PileNodes(i - 1).z <= Depth0 Then
                            If lateralinfo.UsePYmultipliers Then
                                Dim wi As Double = System.Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).X + pile.X) ^ 2)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac * lateralinfo.ReturnPYmultsAtDepth(wi).P, lateralinfo.ReturnPYmultsAtDepth(wi).y)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac * lateralinfoY.ReturnPYmultsAtDepth(wi).P, lateralinfoY.ReturnPYmultsAtDepth(wi).y)

                            Else
                                ' Without p-y multipliers, the factor is passed alone as the extra
                                ' argument.
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac)

                            End If
                        End If
                    Next
                Else
                    If lateralinfo.UsePYmultipliers Then
                        For i = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    Dim wi As Double = System.Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).X + pile.X) ^ 2)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac * lateralinfo.ReturnPYmultsAtDepth(wi).P, lateralinfo.ReturnPYmultsAtDepth(wi).y)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac * lateralinfoY.ReturnPYmultsAtDepth(wi).P, lateralinfoY.ReturnPYmultsAtDepth(wi).y)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For i = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then

                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, fac)
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                End If


            End If

            ' Starts at the second element, matching the zero-length loop below, so PZElements(0)
            ' is never written.
            For i = 2 To PileNodes.Count
                PZElements(i - 1).recordUniaxialMaterials()
            Next
            For i = 1 To PZPlateElements.Count
                PZPlateElements(i - 1).recordUniaxialMaterials()
            Next
            ' Nonlinear pile materials are tagged matid plus their own id, and sections are tagged
            ' secid plus their 1-based position.
            If lateralinfo.NonLinearPile Then
                For j = 1 To materials.Count
                    materials(j - 1).printmaterial(matid + materials(j - 1).id)
                Next
                For j = 1 To PileSections.Count
                    PileSections(j - 1).SectionRecorder(secid + j)
                Next
            End If

            ' Nodes come before fixities and elements, because those commands refer to node tags.
            For j = 1 To PileNodes.Count
                PileNodes(j - 1).recordNode3D()

            Next
            For j = 1 To restrictedNodes.Count
                restrictedNodes(j - 1).recordNode3D()

            Next


            ' Restricted nodes are fixed in all six degrees of freedom.
            For i = 1 To restrictedNodes.Count
                restrictedNodes(i - 1).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next


            ' A free head is restrained only in the sixth degree of freedom. A fixed head also
            ' restrains the fourth and fifth, leaving only translations free.
            If lateralinfo.HeadIsFixedForRotation = False Then
                PileNodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)
            Else
                PileNodes(0).recordfixity3D(0, 0, 0, 1, 1, 1)

            End If


            ' PY element i is paired with node i, so PYElements must not outnumber PileNodes.
            ' Nodes in soil get a zero-length element using the two material tags built above.
            For i = 1 To PYElements.Count
                If PileNodes(i - 1).z <= Depth0 Then
                    PYElements(i - 1).recordZeroElement3D(matid + 2 * (i - 1) + 1, matid + 2 * (i - 1) + 2, theta, planAngle)
                Else
                    PYElements(i - 1).recordZeroSpring3D(theta, planAngle)
                End If

            Next
            'Record Zero length element for RVS model
            For i = 2 To PileNodes.Count
                ' Only enabled elements are written; each uses its own matId and the fixed
                ' argument 3.
                If PZElements(i - 1).enable Then
                    PZElements(i - 1).recordZeroElement(PZElements(i - 1).matId, 3, theta, planAngle)
                End If

            Next
            For i = 1 To PZPlateElements.Count
                If PZPlateElements(i - 1).enable Then
                    PZPlateElements(i - 1).recordZeroElement(PZPlateElements(i - 1).matId, 3, theta, planAngle)
                End If

            Next

            'Recording Elashic Beam Elements Transformation
            If lateralinfo.IncludePdeltaEffects Then
                ' Transformation tag secid + 3 with vector (0, 1, 0); P-Delta is chosen when
                ' second-order effects are requested.
                Print(1, "geomTransf PDelta " & secid + 3 & " " & 0 & " " & 1 & " " + "0" & vbNewLine)
            Else
                Print(1, "geomTransf Linear " & secid + 3 & " " & 0 & " " & 1 & " " + "0" & vbNewLine)
            End If

            'Record Pile Elements
            For i = 1 To PileElements.Count
                ' Maps the element's section tag back to a list index by subtracting secid; a
                ' negative result is clamped to the first section.
                PileElements(i - 1).recordElement3D(PileSections(Math.Max(PileElements(i - 1).sectionId - secid, 0)), secid + 3)
            Next

            ' Static analysis: one linear pattern, then dumps of the results.
            If lateralinfo.AnalysisType = 0 Then
                ' Pattern 1 holds all nodal point loads and trapezoidal element loads.
                Print(1, "pattern	Plain 1 Linear {" & vbNewLine)
                For i = 1 To PileNodes.Count
                    PileNodes(i - 1).recordPointLoad3D()
                Next

                For i = 1 To PileElements.Count
                    PileElements(i - 1).recordtrapezoidalLoad3D()
                Next
                Print(1, "}" & vbNewLine)
                OpenSeesOperator.recordStaticANalysis(lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent)

                ' Node displacements are dumped for tags 1..PileNodes.Count. The Tcl loop bound is
                ' exclusive, hence the +1.
                Print(1, "set Disp  [ open ""disp.txt"" w+]" & vbNewLine)
                Print(1, "for {set i 1} {$i < " & PileNodes.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $Disp [nodeDisp $i]" & vbNewLine)
                Print(1, "}" & vbNewLine)
                Print(1, "close $Disp" & vbNewLine)


                Print(1, "set stressPile  [ open ""stressPile.txt"" w+]" & vbNewLine)
                ' Pile beam elements are read from tag PYElements.Count + 1 onward, which assumes
                ' they are numbered straight after the PY elements.
                Print(1, "for {set i " & PYElements.Count + 1 & "} {$i < " & PYElements.Count + PileElements.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $stressPile [eleResponse $i  localForces]" & vbNewLine)
                Print(1, "}" & vbNewLine)
                Print(1, "close $stressPile" & vbNewLine)


                Print(1, "set stressPY  [ open ""StressPY.txt"" w+]" & vbNewLine)
                Print(1, "for {set i 1} {$i < " & PYElements.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $stressPY [eleResponse $i  localForces]" & vbNewLine)
                Print(1, "}" & vbNewLine)

                Print(1, "close $stressPY" & vbNewLine)


                ' The script must be closed before RunTcl below reads it.
                FileClose(1)
            ElseIf lateralinfo.AnalysisType = 1 Then
                ' pile loading
                PileNodes(0).recordDispRecorder(pushoverdir + 1)
                ' Passes exclusive loop bounds for nodes, pile elements and PY elements to the
                ' pushover commands written later.
                Print(1, "set numdisp " & PileNodes.Count + 1 & vbNewLine)
                Print(1, "set numpile1 " & PYElements.Count + 1 & vbNewLine)
                Print(1, "set numpile2 " & PYElements.Count + PileElements.Count + 1 & vbNewLine)
                Print(1, "set numpy " & PYElements.Count + 1 & vbNewLine)


                Try
                    FileClose(2)

                Catch ex As Exception

                End Try

                ' Writes the target displacement history beside the script, one converted value
                ' per line. Exact zeros are replaced by 1e-7.
                FileOpen(2, tclsavedir & "disphist.out", OpenMode.Output)

                For i = 1 To lateralinfo.DX.GetUpperBound(0) + 1
                    Dim value As Double = lateralinfo.DX(i - 1) * MOD_3D_Project.GeneralInfo.ConvDX
                    If value = 0 Then value = 0.0000001
                    Print(2, value & vbNewLine)
                Next

                FileClose(2)

                ' Drives node 1 in degree of freedom pushoverdir + 1 through one step per history
                ' value. It uses the same element tag ranges as the static dumps.
                OpenSeesOperator.recordPushoverANalysis3D(1, pushoverdir + 1, PYElements.Count + 1, PYElements.Count + PileElements.Count + 1, lateralinfo.DX.GetUpperBound(0) + 1, pushoverdir, lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent)
                ' pile loading
                FileClose(1)


            ElseIf lateralinfo.AnalysisType = 2 Then
                ' Repeats the static stage and its dumps before the dynamic stage.
                Print(1, "pattern	Plain 1 Linear {" & vbNewLine)
                For i = 1 To PileNodes.Count
                    PileNodes(i - 1).recordPointLoad3D()
                Next

                For i = 1 To PileElements.Count
                    PileElements(i - 1).recordtrapezoidalLoad3D()
                Next
                Print(1, "}" & vbNewLine)

                OpenSeesOperator.recordStaticANalysis(lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent)

                Print(1, "set Disp  [ open ""disp.txt"" w+]" & vbNewLine)
                Print(1, "for {set i 1} {$i < " & PileNodes.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $Disp [nodeDisp $i]" & vbNewLine)
                Print(1, "}" & vbNewLine)
                Print(1, "close $Disp" & vbNewLine)


                Print(1, "set stressPile  [ open ""stressPile.txt"" w+]" & vbNewLine)
                Print(1, "for {set i " & PYElements.Count + 1 & "} {$i < " & PYElements.Count + PileElements.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $stressPile [eleResponse $i  localForces]" & vbNewLine)
                Print(1, "}" & vbNewLine)
                Print(1, "close $stressPile" & vbNewLine)


                Print(1, "set stressPY  [ open ""StressPY.txt"" w+]" & vbNewLine)
                Print(1, "for {set i 1} {$i < " & PYElements.Count + 1 & "} {incr i} {" & vbNewLine)
                Print(1, "puts $stressPY [eleResponse $i  localForces]" & vbNewLine)
                Print(1, "}" & vbNewLine)

                Print(1, "close $stressPY" & vbNewLine)
                'record pattern and time history
                Dim patternCount As Integer = 2
                ' Time series are written with 1-based tags.
                For i = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers(i).record(i + 1, tclsavedir)
                Next
                'Record lateral dynamic patterns
                For i = 0 To PointDynamicLoads.Count - 1
                    ' Dynamic patterns are numbered from 2, since pattern 1 is the static one, and
                    ' use NodeId + 1 as their series tag. The load is always applied at the head
                    ' node PileNodes(0), with the sixth component set to zero.
                    Print(1, "pattern Plain " & patternCount & " " & PointDynamicLoads(i).NodeId + 1 & " {" & vbNewLine)
                    Print(1, "load " & PileNodes(0).id & " " & PointDynamicLoads(i).ForceX & " " & PointDynamicLoads(i).ForceY & " " & PointDynamicLoads(i).ForceZ & " " & PointDynamicLoads(i).MomentXX & " " & PointDynamicLoads(i).MomentYY & " " & 0 & vbNewLine)
                    Print(1, "}" & vbNewLine)
                    patternCount = patternCount + 1
                Next
                ' Runs a transient analysis of DYN_N steps of size DYN_dt.
                recordDynamicANalysis(lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent, lateralinfo.DYN_dt, lateralinfo.DYN_N)
                FileClose(1)

            End If

            ' Run OpenSees using Tcl file
            OpenSeesOperator.RunTcl(tclsavedir, tclfilename)
            ' The exit code is read only for static and dynamic runs, not for pushover.
            If lateralinfo.AnalysisType = 0 Or lateralinfo.AnalysisType = 2 Then
                OpenSeesOperator.getExitCode(tclsavedir)
            End If

        End Sub

    End Class
End Module
