' Generates Tcl model and result-dump script text for one pile of a pile group, writing every line
' with PrintLine to file number 1, which the caller must already have open. ModelTclPilegroup
' first writes soil spring materials at each pile node. It then writes interaction materials,
' optional nonlinear materials and sections, nodes, boundary fixities, zero-length spring
' elements, the geometric transformation and the beam elements, and finally advances the caller's
' material and section id counters so the next pile gets fresh id ranges. The Recorders routines
' append Tcl loops that dump node displacements, element local forces or eigenvector values to
' text files named from an index string. They walk ids from the first to the last entry of each
' list, so they expect those ids to be consecutive.
Partial Module MOD_PyPile
    Partial Public Class PyPile
        ''' <summary>
        ''' Returns the id of the first pile node, boxed as Object. matid and sectionid are read as
        ''' base offsets and updated in place, and geotrid is the transformation tag given to every
        ''' beam element. An FS_RES of exactly 1 leaves soil resistance unscaled; any other value
        ''' divides the p multiplier by it.
        ''' </summary>
        Public Function ModelTclPilegroup(ByRef pile As MOD_Helical.Helical_Pile, ByRef matid As Integer,
                                          ByRef sectionid As Integer, ByRef geotrid As Integer,
                                          ByRef FS_RES As Double) As Object

            ''' define tclscript for pile and uls
            ''' create both PY bearing and skin element along pile depth

            Dim DistanceProjected As Double
            Dim geotype As String
            ' The two halves below differ only in the p factor handed to MaterialRecorder: here it
            ' is the table multiplier itself (or 1), while in the other half it is multiplied by
            ' 1/FS_RES.
            If FS_RES = 1 Then
                ''''Define nodal elements
                If UseSoilPropertiesFromStressPoints Then
                    Dim soilLayerCount As Integer
                    soilLayerCount = PileNodes.Count
                    ' Each node (0-based index i-1) owns two material ids: matid + 2(i-1) + 1 for
                    ' the Dx direction and + 2 for Dy. With matid 100, the third node gets 105 and
                    ' 106. The zero-length elements written further down refer to these same ids.
                    For i = 1 To soilLayerCount
                        ' Only nodes with z <= Depth0 get soil materials in this branch. The
                        ' element loop further down uses the same test to choose a zero-length
                        ' element over a plain spring.
                        If PileNodes(i - 1).z <= Depth0 Then
                            If lateralinfo.UsePYmultipliers Then
                                ' Distance in the x-z plane between the pile reference point
                                ' (pile.X, pile.Z) and this node. The multiplier tables are looked
                                ' up by this distance.
                                DistanceProjected = Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).x + pile.X) ^ 2)
                                ' The X-direction material uses lateralinfo's multipliers and Dx,
                                ' and the next call uses lateralinfoY and Dy. Whether multipliers
                                ' apply at all is decided by lateralinfo alone. Node i reads
                                ' SoilLayersBySTP at the same index, so that list needs an entry
                                ' for every qualifying node.
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).y)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).y)
                            Else
                                ' Multipliers of 1 leave the soil curve unscaled in both
                                ' directions.
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, 1, 1)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, 1, 1)
                            End If
                        End If
                    Next
                Else
                    Dim soilLayerCount, layercount As Integer
                    soilLayerCount = PileNodes.Count
                    layercount = SoilLayers.Count
                    If lateralinfo.UsePYmultipliers Then
                        For i = 1 To soilLayerCount
                            For j = 1 To layercount
                                ' Picks the layer whose range contains z, with StartDepth
                                ' inclusive and EndDepth exclusive: for a layer from 0 to -5, z =
                                ' 0 is inside and z = -5 is not. A node matching no layer gets no
                                ' material, but its two ids stay reserved by the 2(i-1) formula.
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then

                                    DistanceProjected = Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).x + pile.X) ^ 2)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).y)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).y)

                                    ' Leaves only the layer loop, so a node is written by the
                                    ' first matching layer only and the next node is then searched
                                    ' from the top.
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        ' Same layer search without multipliers. Unlike the stress-point branch,
                        ' there is no Depth0 filter on nodes here.
                        For i = 1 To soilLayerCount
                            For j = 1 To layercount
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, 1, 1)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, 1, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                End If
            Else
                ' Resistance reduction: FS_RES 2 gives p = 0.5, so a table p multiplier of 0.8
                ' becomes 0.4, while the y multiplier is passed unchanged.
                Dim p As Double = 1 / FS_RES
                If UseSoilPropertiesFromStressPoints Then
                    Dim soilLayerCount As Integer
                    soilLayerCount = PileNodes.Count
                    For i = 1 To soilLayerCount
                        If PileNodes(i - 1).z <= Depth0 Then
                            If lateralinfo.UsePYmultipliers Then
                                DistanceProjected = Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).x + pile.X) ^ 2)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p * lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).y)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p * lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).y)
                            Else
                                ' Without multipliers, the reduction factor alone scales p and y
                                ' stays at 1.
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p, 1)
                                SoilLayersBySTP(i - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p, 1)
                            End If

                        End If
                    Next
                Else
                    Dim soilLayerCount, layercount As Integer
                    soilLayerCount = PileNodes.Count
                    layercount = SoilLayers.Count
                    If lateralinfo.UsePYmultipliers Then
                        For i = 1 To soilLayerCount
                            For j = 1 To layercount
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    DistanceProjected = Math.Sqrt((-PileNodes(i - 1).z + pile.Z) ^ 2 + (-PileNodes(i - 1).x + pile.X) ^ 2)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p * lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfo.ReturnPYmultsAtDepth(DistanceProjected).y)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p * lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).p, lateralinfoY.ReturnPYmultsAtDepth(DistanceProjected).y)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For i = 1 To soilLayerCount
                            For j = 1 To layercount
                                If SoilLayers(j - 1).StartDepth >= PileNodes(i - 1).z And PileNodes(i - 1).z > SoilLayers(j - 1).EndDepth Then
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 1, PileNodes(i - 1).z, PileNodes(i - 1).Dx, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p, 1)
                                    SoilLayers(j - 1).MaterialRecorder(matid + 2 * (i - 1) + 2, PileNodes(i - 1).z, PileNodes(i - 1).Dy, PileNodes(i - 1).ProjectionLength, thetaSign * theta, p, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                End If
            End If

            ' PZElements index 0 is skipped, matching the element loop further down, which also
            ' starts at the second node.
            For i = 2 To PileNodes.Count
                PZElements(i - 1).recordUniaxialMaterials()
            Next
            For i = 1 To PZPlateElements.Count
                PZPlateElements(i - 1).recordUniaxialMaterials()
            Next
            ' Material ids are offset by matid plus each material's own id, and section tags run
            ' from sectionid + 1 upward in list order. The beam elements later map their section
            ' tags back to PileSections positions.
            If lateralinfo.NonLinearPile Then
                For i = 1 To materials.Count
                    materials(i - 1).printmaterial(matid + materials(i - 1).id)
                Next
                For i = 1 To PileSections.Count
                    PileSections(i - 1).SectionRecorder(sectionid + i)
                Next
            End If
            ' Nodes are declared before any fixity or element in the script refers to them.
            For i = 1 To PileNodes.Count
                PileNodes(i - 1).recordNode3D()
            Next
            For i = 1 To restrictedNodes.Count
                restrictedNodes(i - 1).recordNode3D()
            Next
            ' Restricted nodes are fixed in all six degrees of freedom. The pile's first node, on
            ' the next line after the loop, is restrained only in the sixth and left free in the
            ' other five.
            For i = 1 To restrictedNodes.Count
                restrictedNodes(i - 1).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next
            PileNodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)
            For i = 1 To PYElements.Count
                ' PYElements(i-1) is paired with PileNodes(i-1), so there must be at least as many
                ' nodes as p-y elements. In the stress-point branch, the same Depth0 test decided
                ' whether this node's two material ids were written.
                If PileNodes(i - 1).z <= Depth0 Then
                    PYElements(i - 1).recordZeroElement3D(matid + 2 * (i - 1) + 1, matid + 2 * (i - 1) + 2, theta, planAngle)
                Else
                    PYElements(i - 1).recordZeroSpring3D(theta, planAngle)
                End If
            Next
            ' Only enabled interaction elements are written, although their materials were
            ' recorded above whether enabled or not.
            For i = 2 To PileNodes.Count
                If PZElements(i - 1).enable Then PZElements(i - 1).recordZeroElement(PZElements(i - 1).matId, 3, theta, planAngle)
            Next
            For i = 1 To PZPlateElements.Count
                If PZPlateElements(i - 1).enable Then PZPlateElements(i - 1).recordZeroElement(PZPlateElements(i - 1).matId, 3, theta, planAngle)
            Next

            ' Every pile element shares this single transformation through geotrid, so P-delta is
            ' switched on or off for the whole pile at once.
            geotype = "Linear"
            If lateralinfo.IncludePdeltaEffects Then
                geotype = "PDelta"
            End If


            ' The three numbers are the vector that fixes the local x-z plane. At zero the exact
            ' integers 0 1 0 are written instead of computed doubles.
            If planAngle = 0 Then
                PrintLine(1, "geomTransf " & geotype & " " & geotrid & " " & 0 & " " & 1 & " " & 0)
            Else
                ' planAngle is in degrees and converted to radians: 90 gives about (-1, 0, 0) and
                ' 180 about (0, -1, 0).
                PrintLine(1, "geomTransf " & geotype & " " & geotrid & " " & -Math.Sin(planAngle / 360 * 2 * Math.PI) & " " & Math.Cos(planAngle / 360 * 2 * Math.PI) & " " & 0)
            End If
            For i = 1 To PileElements.Count
                ' An element's sectionId is absolute, so sectionid is subtracted to get the list
                ' index: with sectionid 10 and sectionId 12, PileSections(2) is used. Results
                ' below zero clamp to the first section. This must run before sectionid is
                ' advanced.
                PileElements(i - 1).recordElement3D(PileSections(Math.Max(PileElements(i - 1).sectionId - sectionid, 0)), geotrid)
            Next
            ' Advances the shared counters for the next pile: sections by the number defined here.
            sectionid = sectionid + PileSections.Count
            ' Materials advance by the plate element count plus three per node, which covers the
            ' two p-y ids reserved per node above.
            matid = matid + PZPlateElements.Count + 3 * PileNodes.Count
            Return PileNodes(0).id
        End Function
        ''' <summary>
        ''' Writes Tcl that opens three files suffixed with index and writes one line per id. The
        ''' files hold node displacements, pile element local forces and p-y element local forces.
        ''' </summary>
        Public Sub RecordersTclPileroup(ByRef index As String)


            ' The doubled quotes emit a literal quote, so with index 3 the script reads open
            ' "disp3.txt" w+. The w+ mode truncates any earlier file of that name.
            PrintLine(1, "set Disp  [ open " & """disp" & index & ".txt" & """ w+]")

            ' The upper bound is the last id + 1 with a strict less-than, so both end ids are
            ' included. Every id in between is queried, so the pile's node ids must run without
            ' gaps.
            PrintLine(1, "for {set i " & PileNodes(0).id & "} {$i < " & PileNodes(PileNodes.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $Disp [nodeDisp $i]")
            PrintLine(1, "}")
            PrintLine(1, "close $Disp")

            PrintLine(1, "set stressPile  [ open " & """stressPile" & index & ".txt" & """ w+]")

            PrintLine(1, "for {set i " & PileElements(0).id & "} {$i < " & PileElements(PileElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPile")

            PrintLine(1, "set stressPY  [ open " & """StressPY" & index & ".txt" & """ w+]")

            ' p-y element ids are walked the same way, from the first entry's id to the last
            ' entry's id inclusive.
            PrintLine(1, "for {set i " & PYElements(0).id & "} {$i < " & PYElements(PYElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPY [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPY")

        End Sub
        ''' <summary>
        ''' Same three dumps as RecordersTclPileroup, but the file names end in dyn$tid. Tcl
        ''' substitutes $tid when the script runs, so the script must set tid before these lines,
        ''' and each value of tid gets its own set of files.
        ''' </summary>
        Public Sub RecordersTclPileroupdyn(ByRef index As String)


            PrintLine(1, "set Disp  [ open " & """disp" & index & "dyn$tid.txt" & """ w+]")

            PrintLine(1, "for {set i " & PileNodes(0).id & "} {$i < " & PileNodes(PileNodes.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $Disp [nodeDisp $i]")
            PrintLine(1, "}")
            PrintLine(1, "close $Disp")

            PrintLine(1, "set stressPile  [ open " & """stressPile" & index & "dyn$tid.txt" & """ w+]")

            PrintLine(1, "for {set i " & PileElements(0).id & "} {$i < " & PileElements(PileElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPile")

            PrintLine(1, "set stressPY  [ open " & """StressPY" & index & "dyn$tid.txt" & """ w+]")

            PrintLine(1, "for {set i " & PYElements(0).id & "} {$i < " & PYElements(PYElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPY [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPY")

        End Sub
        ''' <summary>
        ''' Writes only node displacements and pile element forces. Unlike the other two variants,
        ''' no p-y element file is produced.
        ''' </summary>
        Public Sub RecordersTclPileroupFEM(ByRef index As String)

            PrintLine(1, "set Disp  [ open " & """disp" & index & ".txt" & """ w+]")

            PrintLine(1, "for {set i " & PileNodes(0).id & "} {$i < " & PileNodes(PileNodes.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $Disp [nodeDisp $i]")
            PrintLine(1, "}")
            PrintLine(1, "close $Disp")

            PrintLine(1, "set stressPile  [ open " & """stressPile" & index & ".txt" & """ w+]")

            PrintLine(1, "for {set i " & PileElements(0).id & "} {$i < " & PileElements(PileElements.Count - 1).id + 1 & "} {incr i} {")
            PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
            PrintLine(1, "}")
            PrintLine(1, "close $stressPile")


        End Sub
        ''' <summary>
        ''' The mode number goes into both the file name and the query: mode 2 with index A writes
        ''' eigen2pileA.txt.
        ''' </summary>
        Public Sub RecordersTclPileroupEigen(ByRef eigenmode As Integer, ByRef index As String)

            PrintLine(1, "set eigen  [ open " & """eigen" & eigenmode & "pile" & index & ".txt" & """ w+]")

            PrintLine(1, "for {set i " & PileNodes(0).id & "} {$i < " & PileNodes(PileNodes.Count - 1).id + 1 & "} {incr i} {")
            ' Each line holds the eigenvector components of one pile node for this mode, in node
            ' id order.
            PrintLine(1, "puts $eigen [ nodeEigenvector  $i " & eigenmode & " ]")
            PrintLine(1, "}")
            PrintLine(1, "close $eigen")


        End Sub
    End Class

End Module
