' Builds lateral P-y spring curves for a helical pile and writes OpenSees Tcl commands for its
' loads and a transient dynamic analysis. getLateralPYsprings picks a soil material for each pile
' node. It takes the material either by node index from the stress-point layer list or from the
' depth band that holds the node. That material then records a P-y curve, and createPYres copies
' each curve into the returned array. recordDynamicANalysis writes to file number 1, which must
' already be open, and its script expects nodes numbered from 1 and PY elements numbered before
' pile elements.
Imports System.Security.Cryptography
Imports DEEPSOILv7

Imports ZalreRelCloud
Imports OpenTK

Partial Module MOD_PyPile


    Partial Class PyPile


        ''' <summary>
        ''' Returns one PYresponse for each pile node with z &lt;= Depth0, in node order. When
        ''' FS_RES is exactly 1 the P multiplier is used as given. Any other value divides the P
        ''' multiplier by FS_RES and leaves y alone, so FS_RES = 2 halves the resistance of every
        ''' curve. An empty node list gives an empty array.
        ''' </summary>
        Public Function getLateralPYsprings(ByRef pile As Helical_Pile, ByRef FS_RES As Double) As MOD_HelicalPileResults.PYresponse()


            '--------------------------------------------------------------------------------------------------
            Dim returnlst As New List(Of MOD_HelicalPileResults.PYresponse)
            If FS_RES = 1 Then

                ' Stress-point mode pairs node ii with SoilLayersBySTP(ii - 1), so that list must
                ' have an entry for every node that passes the Depth0 check.
                If Me.UseSoilPropertiesFromStressPoints Then

                    For ii As Integer = 1 To PileNodes.Count

                        If PileNodes(ii - 1).z <= Me.Depth0 Then
                            Dim P(), y()
                            If Me.lateralinfo.UsePYmultipliers Then
                                ' r is the distance from this node to the pile's reference point
                                ' in the x-z plane. For example, a node at x=0, z=-3 and a pile at
                                ' X=4, Z=0 give r = 5, and the multipliers are looked up at that
                                ' distance.
                                Dim r As Double = Math.Sqrt((-PileNodes(ii - 1).z + pile.Z) ^ 2 + (-PileNodes(ii - 1).x + pile.X) ^ 2)
                                ' P and y are only declared above; the curve that createPYres
                                ' reads comes from this call, which gets the signed angle and then
                                ' the P and y multipliers as its last two arguments.
                                Me.SoilLayersBySTP(ii - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(ii - 1).z, PileNodes(ii - 1).Dx, PileNodes(ii - 1).ProjectionLength, Me.thetaSign * Me.theta, Me.lateralinfo.ReturnPYmultsAtDepth(r).P, Me.lateralinfo.ReturnPYmultsAtDepth(r).y)
                            Else
                                ' Without multipliers both factors are 1, so the curve is the
                                ' material's own.
                                Me.SoilLayersBySTP(ii - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(ii - 1).z, PileNodes(ii - 1).Dx, PileNodes(ii - 1).ProjectionLength, Me.thetaSign * Me.theta, 1, 1)

                            End If
                            If PileNodes(ii - 1).z <= Me.Depth0 Then
                                returnlst.Add(createPYres(PileNodes(ii - 1).z, P, y))
                            End If

                        End If

                    Next
                Else
                    '--------------------------------------------------------------------------------------------------
                    '--------------------------------------------------------------------------------------------------

                    If lateralinfo.UsePYmultipliers Then

                        For j As Integer = 1 To PileNodes.Count
                            Dim P(), y()
                            For i As Integer = 1 To SoilLayers.Count

                                ' Layers are bands with StartDepth >= z > EndDepth. A node exactly
                                ' on a boundary at z=-5 therefore falls in the layer that starts
                                ' at -5, not in the one that ends there.
                                If Me.SoilLayers(i - 1).StartDepth >= Me.PileNodes(j - 1).z And Me.PileNodes(j - 1).z > Me.SoilLayers(i - 1).EndDepth Then
                                    Dim r As Double = Math.Sqrt((-PileNodes(j - 1).z + pile.Z) ^ 2 + (-PileNodes(j - 1).x + pile.X) ^ 2)
                                    Me.SoilLayers(i - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(j - 1).z, PileNodes(j - 1).Dx, PileNodes(j - 1).ProjectionLength, Me.thetaSign * Me.theta, Me.lateralinfo.ReturnPYmultsAtDepth(r).P, Me.lateralinfo.ReturnPYmultsAtDepth(r).y)


                                    ' Leaving at the first match means that if layer bands
                                    ' overlap, the earliest layer in the list wins.
                                    Exit For


                                End If

                            Next

                            ' Unlike the stress-point branch, this branch queries the material for
                            ' every node, and the Depth0 check only decides which curves are kept.
                            If PileNodes(j - 1).z <= Me.Depth0 Then
                                returnlst.Add(createPYres(PileNodes(j - 1).z, P, y))
                            End If
                        Next

                    Else


                        For j As Integer = 1 To PileNodes.Count
                            Dim P(), y()
                            For i As Integer = 1 To SoilLayers.Count

                                If Me.SoilLayers(i - 1).StartDepth >= Me.PileNodes(j - 1).z And Me.PileNodes(j - 1).z > Me.SoilLayers(i - 1).EndDepth Then
                                    Me.SoilLayers(i - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(j - 1).z, PileNodes(j - 1).Dx, PileNodes(j - 1).ProjectionLength, Me.thetaSign * Me.theta, 1, 1)


                                    Exit For


                                End If

                            Next

                            If PileNodes(j - 1).z <= Me.Depth0 Then
                                returnlst.Add(createPYres(PileNodes(j - 1).z, P, y))
                            End If
                        Next

                    End If

                End If

            Else





                ' fsi is the reciprocal of the factor of safety, so FS_RES = 1.5 gives about
                ' 0.667. A zero FS_RES gives an infinite factor rather than an error, because this
                ' is Double division.
                Dim fsi As Double = 1 / FS_RES

                    If Me.UseSoilPropertiesFromStressPoints Then

                        For ii As Integer = 1 To PileNodes.Count

                            If PileNodes(ii - 1).z <= Me.Depth0 Then
                                Dim P(), y()
                                If Me.lateralinfo.UsePYmultipliers Then

                                    Dim r As Double = Math.Sqrt((-PileNodes(ii - 1).z + pile.Z) ^ 2 + (-PileNodes(ii - 1).x + pile.X) ^ 2)
                                    ' Only the P multiplier is scaled by fsi; the y multiplier
                                    ' from the lookup passes through unchanged.
                                    Me.SoilLayersBySTP(ii - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(ii - 1).z, PileNodes(ii - 1).Dx, PileNodes(ii - 1).ProjectionLength, Me.thetaSign * Me.theta, fsi * Me.lateralinfo.ReturnPYmultsAtDepth(r).P, Me.lateralinfo.ReturnPYmultsAtDepth(r).y)
                                Else
                                ' With no multipliers, fsi alone reduces P and y keeps a factor of
                                ' 1.
                                Me.SoilLayersBySTP(ii - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(ii - 1).z, PileNodes(ii - 1).Dx, PileNodes(ii - 1).ProjectionLength, Me.thetaSign * Me.theta, fsi, 1)

                            End If
                            If PileNodes(ii - 1).z <= Me.Depth0 Then
                                    returnlst.Add(createPYres(PileNodes(ii - 1).z, P, y))
                                End If

                            End If
                        Next
                    Else
                        '--------------------------------------------------------------------------------------------------
                        '--------------------------------------------------------------------------------------------------

                        If lateralinfo.UsePYmultipliers Then

                            For j As Integer = 1 To PileNodes.Count
                                Dim P(), y()
                                For i As Integer = 1 To SoilLayers.Count

                                    If Me.SoilLayers(i - 1).StartDepth >= Me.PileNodes(j - 1).z And Me.PileNodes(j - 1).z > Me.SoilLayers(i - 1).EndDepth Then
                                        Dim r As Double = Math.Sqrt((-PileNodes(j - 1).z + pile.Z) ^ 2 + (-PileNodes(j - 1).x + pile.X) ^ 2)
                                        Me.SoilLayers(i - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(j - 1).z, PileNodes(j - 1).Dx, PileNodes(j - 1).ProjectionLength, Me.thetaSign * Me.theta, fsi * Me.lateralinfo.ReturnPYmultsAtDepth(r).P, Me.lateralinfo.ReturnPYmultsAtDepth(r).y)

                                        Exit For


                                    End If

                                Next

                                If PileNodes(j - 1).z <= Me.Depth0 Then
                                    returnlst.Add(createPYres(PileNodes(j - 1).z, P, y))
                                End If
                            Next

                        Else


                            For j As Integer = 1 To PileNodes.Count
                                Dim P(), y()
                                For i As Integer = 1 To SoilLayers.Count

                                    If Me.SoilLayers(i - 1).StartDepth >= Me.PileNodes(j - 1).z And Me.PileNodes(j - 1).z > Me.SoilLayers(i - 1).EndDepth Then
                                    Me.SoilLayers(i - 1).MaterialRecorderDeepFEM(P, y, 0, PileNodes(j - 1).z, PileNodes(j - 1).Dx, PileNodes(j - 1).ProjectionLength, Me.thetaSign * Me.theta, fsi, 1)

                                    Exit For


                                    End If

                                Next

                                If PileNodes(j - 1).z <= Me.Depth0 Then
                                    returnlst.Add(createPYres(PileNodes(j - 1).z, P, y))
                                End If
                            Next

                        End If

                    End If
                End If

            ' An empty list gives retarr(-1), a zero-length array, so callers get an empty array
            ' rather than Nothing.
            Dim retarr(returnlst.Count - 1) As MOD_HelicalPileResults.PYresponse
            For i As Integer = 0 To returnlst.Count - 1
                retarr(i) = returnlst(i)
            Next
            Return retarr

            '--------------------------------------------------------------------------------------------------
        End Function
        ''' <summary>
        ''' Copies the curve into new arrays on a fresh PYresponse, and each Object entry is
        ''' converted to the result's element type on assignment. The loop runs over P's bounds for
        ''' both arrays, so Y must have at least as many entries as P.
        ''' </summary>
        Public Function createPYres(ByRef pos As Object, ByRef P As Object(), ByRef Y As Object()) As MOD_HelicalPileResults.PYresponse

            Dim returnitem As New MOD_HelicalPileResults.PYresponse
            returnitem.POS = pos
            ReDim returnitem.P(P.GetUpperBound(0))
            ReDim returnitem.y(Y.GetUpperBound(0))
            For kk = 0 To P.GetUpperBound(0)
                returnitem.P(kk) = P(kk)
                returnitem.y(kk) = Y(kk)
            Next
            Return returnitem
        End Function
        '--------------------------------------------------------------------------------------------------


        Public Sub TCLloads()
            'helicals
            For i As Integer = 1 To Me.PileNodes.Count
                ' Every node's point load is recorded before any element's trapezoidal load, so
                ' node loads come first in the output.
                Me.PileNodes(i - 1).recordPointLoad3D()

            Next

            For i As Integer = 1 To Me.PileElements.Count
                Me.PileElements(i - 1).recordtrapezoidalLoad3D()
            Next

        End Sub
        ''' <summary>
        ''' Writes the transient analysis block to file number 1. The script runs dtnumber steps of
        ''' size dt, writes results after each step and records the final status in ExitCode.txt.
        ''' </summary>
        Public Sub recordDynamicANalysis(ByRef UseCustomTol As Boolean, ByRef CustomTol As Double, ByVal dt As Double, ByVal dtnumber As Integer)
            Dim CustomTolerance As String = "1.e-3"
            If UseCustomTol Then
                ' CustomTol is read as a percentage, so 0.5 becomes 0.005; the Double turns into
                ' text on assignment to the String.
                CustomTolerance = (CustomTol / 100)

                ' The NormUnbalance test emitted further down, before analysis Transient, replaces
                ' this RelativeNormUnbalance test, so the later test governs each step's first
                ' attempt.
                PrintLine(1, "test RelativeNormUnbalance " & CustomTolerance & " 500 0;")

            Else

                PrintLine(1, "test RelativeNormUnbalance 1.e-3 500 0;")
            End If
            PrintLine(1, "set DtAnalysis" & vbTab & " " & dt & ";")

            ' Tmax is computed here and written as a number. For example, dt = 0.01 and dtnumber =
            ' 500 give 5, and the script then derives Nsteps = int(5/0.01) from it.
            PrintLine(1, "set TmaxAnalysis [expr " & dtnumber * dt & " ]")
            PrintLine(1, " ")
            PrintLine(1, " ")
            PrintLine(1, "set Tol " & CustomTolerance & "; ")
            PrintLine(1, "set maxNumIter 100;  ")
            PrintLine(1, "test NormUnbalance $Tol $maxNumIter")
            PrintLine(1, "constraints Transformation")
            PrintLine(1, "numberer RCM")
            PrintLine(1, "system SparseSYM")
            PrintLine(1, "algorithm KrylovNewton")

            ' Newmark with gamma 0.5 and beta 0.25 is the average-acceleration scheme.
            PrintLine(1, "integrator Newmark 0.5 0.25 ")
            PrintLine(1, "analysis Transient")
            PrintLine(1, " set Nsteps [expr int($TmaxAnalysis/$DtAnalysis)];")

            ' Each step first tries KrylovNewton at Tol (1.e-3 or the custom tolerance) with 100
            ' iterations. On failure it retries at 5.e-3 with 400, then with NewtonLineSearch. These
            ' looser settings stay in force for all later steps. If every attempt fails, the loop
            ' breaks.
            PrintLine(1, "for {set tid 0} {$tid < $Nsteps} {incr tid} {")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis];")
            ' Prints the step index to the console to show progress.
            PrintLine(1, "puts $tid")
            PrintLine(1, "if {$ok != 0} {      ;")

            PrintLine(1, "set Tol 5.e-3; ")
            PrintLine(1, "set maxNumIter 400;")
            PrintLine(1, "test  NormUnbalance $Tol $maxNumIter  0")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis]")

            PrintLine(1, "if {$ok != 0}  {")
            PrintLine(1, "algorithm NewtonLineSearch .8")
            PrintLine(1, "set ok [analyze 1 $DtAnalysis]")
            PrintLine(1, "}")
            ' This fallback is written as Tcl comments, so it takes no part in the run.
            PrintLine(1, "#if {$ok != 0} {")
            PrintLine(1, "#algorithm Newton -initial")
            PrintLine(1, "#Set ok [analyze 1 $DtAnalysis]")
            PrintLine(1, "#}")
            PrintLine(1, "if {$ok != 0} {")
            PrintLine(1, " break")
            PrintLine(1, "}")
            PrintLine(1, "}; ")
            ' This is still inside the step loop: each completed step writes its own
            ' disp<tid>.txt, one line per node for ids 1 to PileNodes.Count. A step that breaks
            ' out never reaches these writes.
            PrintLine(1, "set Disp  [ open ""disp$tid.txt"" w+]")
            PrintLine(1, "for {set i 1} {$i < " & PileNodes.Count + 1 & "} {incr i} {")

            PrintLine(1, "puts $Disp [nodeDisp $i]")
            PrintLine(1, "}")
            PrintLine(1, "close $Disp")
            PrintLine(1, "set stressPile  [ open ""stressPile$tid.txt"" w+]")
            ' This range expects pile elements to be numbered right after the PY elements. For
            ' example, 10 PY and 8 pile elements give ids 11 to 18 here and 1 to 10 in the PY loop
            ' below.
            PrintLine(1, "for {set i " & PYElements.Count + 1 & "} {$i < " & PYElements.Count + PileElements.Count + 1 & "} {incr i} {")

            PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPile")
            PrintLine(1, "set stressPY  [ open ""StressPY$tid.txt"" w+]")
            PrintLine(1, "for {set i 1} {$i < " & PYElements.Count + 1 & "} {incr i} {")

            PrintLine(1, "puts $stressPY [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPY")


            PrintLine(1, "}")
            ' ExitCode.txt gets the last value of $ok, which is 0 when the final step converged,
            ' so the caller can tell whether the loop broke early.
            PrintLine(1, "set ExitCode  [ open ""ExitCode.txt"" w+]")
            PrintLine(1, "puts $ExitCode  $ok")
            PrintLine(1, "close $ExitCode")

            ' loadConst holds the applied loads constant and resets the domain time to 0, so any
            ' later analysis starts from this state.
            PrintLine(1, "loadConst -time 0.0")

        End Sub


    End Class
End Module
