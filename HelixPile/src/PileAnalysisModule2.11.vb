Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        ''' <summary>
        ''' Writes the model records for one pile of a group through the recorder calls and
        ''' PrintLine: p-y materials, soil and beam materials, nodes, fixities, zero-length links,
        ''' an eigen command and the elements. lastmatID and LastSectionID are ByRef; the code
        ''' advances them at the end so the next pile's ids start above this one's. The return value
        ''' is the first node's id, boxed as Object.
        ''' </summary>
        Public Function ModelTclPilegroup(ByRef p As MOD_Helical.Helical_Pile, ByRef lastmatID As Integer, ByRef LastSectionID As Integer, ByRef SpringType As Integer, ByRef slope As Double) As Object

            Dim i As Integer
            Dim j As Integer
            Dim dist As Double
            Dim slopeFactor As Double

            ' A slope of exactly 1 records the multipliers unscaled. Any other value goes to the
            ' Else branch, which divides P multipliers by slope.
            If slope = 1 Then
                ' A shallow model takes the material owner from NodeLayers, indexed by node. Only
                ' nodes whose z is at or below GroundLevel get p-y materials, and the other nodes
                ' get no material ids.
                If Me.IsShallow Then
                    For i = 1 To Me.Nodes.Count
                        If Me.Nodes(i - 1).z <= Me.GroundLevel Then
                            If Me.PrimaryResults.UsePYmultipliers Then
                                ' dist is the straight-line distance in the x–z plane from this
                                ' node to pile p, and it is the lookup key for the multipliers.
                                ' Example: node (x=0, z=-2) and p (X=1.5, Z=0) give sqrt(4 + 2.25)
                                ' = 2.5.
                                dist = Math.Sqrt((-Me.Nodes(i - 1).z + p.Z) ^ 2 + (-Me.Nodes(i - 1).x + p.X) ^ 2)
                                ' Each node reserves two consecutive material ids, +1 for the X
                                ' response and +2 for the Y response. Example: lastmatID=100 and
                                ' i=3 give ids 105 and 106. X takes its multipliers from
                                ' PrimaryResults and Y from SecondaryResults. The same ids are
                                ' linked again by recordZeroElement3D further down.
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).P, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).y)
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).P, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).y)
                            Else
                                ' Without multipliers, both the P and the y multiplier are 1, so
                                ' the curve keeps its unscaled values.
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                            End If
                        End If
                    Next
                ElseIf Me.PrimaryResults.UsePYmultipliers Then
                    ' A layered model finds the owning layer for each node. It is the first layer
                    ' where StartDepth >= z > EndDepth, so a z equal to a layer's EndDepth belongs
                    ' to the next layer. Exit For stops at the first match, so overlapping layers
                    ' never record twice. A node matching no layer gets no materials.
                    For i = 1 To Me.Nodes.Count
                        For j = 1 To Me._layers.Count
                            If Me._layers(j - 1).StartDepth >= Me.Nodes(i - 1).z And Me.Nodes(i - 1).z > Me._layers(j - 1).EndDepth Then
                                dist = Math.Sqrt((-Me.Nodes(i - 1).z + p.Z) ^ 2 + (-Me.Nodes(i - 1).x + p.X) ^ 2)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).P, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).y)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).P, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).y)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    ' This branch follows the same layer search with unit multipliers.
                    For i = 1 To Me.Nodes.Count
                        For j = 1 To Me._layers.Count
                            If Me._layers(j - 1).StartDepth >= Me.Nodes(i - 1).z And Me.Nodes(i - 1).z > Me._layers(j - 1).EndDepth Then
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                Exit For
                            End If
                        Next
                    Next
                End If
            Else
                ' slopeFactor scales only the P multiplier, and y is left unchanged. Example:
                ' slope = 2 gives slopeFactor = 0.5, so a looked-up P multiplier of 0.8 is
                ' recorded as 0.4.
                slopeFactor = 1 / slope
                If Me.IsShallow Then
                    For i = 1 To Me.Nodes.Count
                        If Me.Nodes(i - 1).z <= Me.GroundLevel Then
                            If Me.PrimaryResults.UsePYmultipliers Then
                                dist = Math.Sqrt((-Me.Nodes(i - 1).z + p.Z) ^ 2 + (-Me.Nodes(i - 1).x + p.X) ^ 2)
                                ' Both directions get the same slopeFactor, applied to their own
                                ' looked-up P value.
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor * Me.PrimaryResults.ReturnPYmultsAtDepth(dist).P, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).y)
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor * Me.SecondaryResults.ReturnPYmultsAtDepth(dist).P, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).y)
                            Else
                                ' With no multipliers, the P multiplier passed is slopeFactor
                                ' itself, for example 0.5 when slope = 2.
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor, 1)
                                Me.NodeLayers(i - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor, 1)
                            End If
                        End If
                    Next
                ElseIf Me.PrimaryResults.UsePYmultipliers Then
                    ' The layered search is the same as in the unscaled branch, but the P
                    ' multipliers are scaled by slopeFactor.
                    For i = 1 To Me.Nodes.Count
                        For j = 1 To Me._layers.Count
                            If Me._layers(j - 1).StartDepth >= Me.Nodes(i - 1).z And Me.Nodes(i - 1).z > Me._layers(j - 1).EndDepth Then
                                dist = Math.Sqrt((-Me.Nodes(i - 1).z + p.Z) ^ 2 + (-Me.Nodes(i - 1).x + p.X) ^ 2)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor * Me.PrimaryResults.ReturnPYmultsAtDepth(dist).P, Me.PrimaryResults.ReturnPYmultsAtDepth(dist).y)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor * Me.SecondaryResults.ReturnPYmultsAtDepth(dist).P, Me.SecondaryResults.ReturnPYmultsAtDepth(dist).y)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    ' The layered search with no multipliers passes slopeFactor as the P
                    ' multiplier and 1 as y.
                    For i = 1 To Me.Nodes.Count
                        For j = 1 To Me._layers.Count
                            If Me._layers(j - 1).StartDepth >= Me.Nodes(i - 1).z And Me.Nodes(i - 1).z > Me._layers(j - 1).EndDepth Then
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 1, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionX, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor, 1)
                                Me._layers(j - 1).MaterialRecorder(lastmatID + 2 * (i - 1) + 2, Me.Nodes(i - 1).z, Me.Nodes(i - 1).DeflectionY, Me.Nodes(i - 1).ProjectionLength, Me.AuxiliaryLength * theta, slopeFactor, 1)
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            ' The loop starts at the second node, so SoilElements(0) is never recorded here.
            ' SoilElements must hold at least Nodes.Count entries.
            For i = 2 To Me.Nodes.Count
                Me.SoilElements(i - 1).recordUniaxialMaterials()
            Next
            For i = 1 To Me.BeamElements.Count
                Me.BeamElements(i - 1).recordUniaxialMaterials()
            Next

            ' Materials and sections are written only for a nonlinear pile. Each material is
            ' offset by lastmatID plus its own id, and each section by LastSectionID plus its
            ' position. Example: LastSectionID=4 gives sections 5, 6 and so on.
            If Me.PrimaryResults.NonLinearPile Then
                '---Recorded model is not linear elastic---
                For i = 1 To Me._materials.Count
                    Me._materials(i - 1).printmaterial(lastmatID + Me._materials(i - 1).id)
                Next
                For i = 1 To Me._sections.Count
                    Me._sections(i - 1).SectionRecorder(LastSectionID + i)
                Next
            End If

            ' Nodes, both pile and fixed, are recorded before any fixity command that refers to
            ' them.
            For i = 1 To Me.Nodes.Count
                Me.Nodes(i - 1).recordNode3D()
            Next
            For i = 1 To Me.FixedNodes.Count
                Me.FixedNodes(i - 1).recordNode3D()
            Next

            ' Fixed nodes are restrained in all six degrees of freedom.
            For i = 1 To Me.FixedNodes.Count
                Me.FixedNodes(i - 1).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next
            ' The first pile node is restrained only in its sixth degree of freedom, and the other
            ' five stay free.
            Me.Nodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)

            ' SecondaryItems is walked with the same index as Nodes, so Nodes needs at least as
            ' many entries. A node at or below GroundLevel gets a zero-length element built from
            ' its two p-y material ids from above. A node above it gets a plain zero spring.
            For i = 1 To Me.SecondaryItems.Count
                If Me.Nodes(i - 1).z <= Me.GroundLevel Then
                    Me.SecondaryItems(i - 1).recordZeroElement3D(lastmatID + 2 * (i - 1) + 1, lastmatID + 2 * (i - 1) + 2, theta, Me._rotationAngle)
                Else
                    Me.SecondaryItems(i - 1).recordZeroSpring3D(theta, Me._rotationAngle)
                End If
            Next

            ' Only rigid soil and beam elements get an extra zero-length element, and each one
            ' passes its own matId.
            For i = 2 To Me.Nodes.Count
                If Me.SoilElements(i - 1).IsRigid Then Me.SoilElements(i - 1).recordZeroElement(Me.SoilElements(i - 1).matId, 3, theta, Me._rotationAngle)
            Next
            For i = 1 To Me.BeamElements.Count
                If Me.BeamElements(i - 1).IsRigid Then Me.BeamElements(i - 1).recordZeroElement(Me.BeamElements(i - 1).matId, 3, theta, Me._rotationAngle)
            Next

            '----Solve for eigenValue---------
            Dim modalprocedure As String = ""
            ' With P-Delta enabled, the eigen command gets the "with P-Delta" suffix.
            If Me.PrimaryResults.IncludePdeltaEffects Then
                modalprocedure = "with P-Delta"
            End If

            ' A _rotationAngle of exactly -20 writes the eigen line without direction values. Any
            ' other angle appends -Sin and Cos of _rotationAngle/180*2π. Example: 45 gives π/2,
            ' which writes -1 and a value near 0. PrintLine writes to file number 1, so that file
            ' must already be open.
            If Me._rotationAngle = -20 Then
                PrintLine(1, "eigen" & modalprocedure & " " & SpringType & "")
            Else
                PrintLine(1, "eigen" & modalprocedure & " " & SpringType & " " & -Math.Sin(Me._rotationAngle / 180 * 2 * Math.PI) & " " & Math.Cos(Me._rotationAngle / 180 * 2 * Math.PI) & "")
            End If

            ' The section index is Kind minus LastSectionID, clamped at 0. Example: Kind 7 with
            ' LastSectionID 5 picks _sections(2), and Kind 3 picks _sections(0). This must run
            ' before LastSectionID is advanced below.
            For i = 1 To Me.Elements.Count
                Me.Elements(i - 1).recordElement3D(Me._sections(Math.Max(Me.Elements(i - 1).Kind - LastSectionID, 0)), SpringType)
            Next

            ' Advancing the ByRef counters keeps the next pile's ids from colliding with this
            ' pile's. Example: 4 beam elements and 10 nodes raise lastmatID by 4 + 30 = 34.
            LastSectionID += Me._sections.Count
            lastmatID += Me.BeamElements.Count + 3 * Me.Nodes.Count

            Return Me.Nodes(0).id

        End Function

    End Class
End Module
