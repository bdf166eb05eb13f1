' Builds lateral spring response curves along a pile by asking the soil material at each node to
' record its P and y arrays, then packs each node's arrays into response records.
' getLateralPYsprings picks the material in one of two ways. In the shallow case it uses each
' node's own NodeLayers entry. Otherwise it scans _layers for a match. It can also apply
' multipliers looked up from the node's offset to the pile, and it rescales them when factor
' differs from a stored constant. createPYres copies one node's arrays into a record, and TCLloads
' has every node, then every element, record its loads.
Partial Module PileAnalysisModule2

    Partial Public Class PileModel

        ''' <summary>
        ''' Returns one record per node that passes the ground test. The two outer branches differ
        ''' only in scaling: on the unscaled path the multipliers pass through as looked up, while
        ''' on the other path the P-side argument is multiplied by scale.
        ''' </summary>
        Public Function getLateralPYsprings(ByRef pile As MOD_Helical.Helical_Pile, ByRef factor As Double) As MOD_HelicalPileResults.PYresponse()
            Dim curves As New List(Of MOD_HelicalPileResults.PYresponse)
            Dim result() As MOD_HelicalPileResults.PYresponse
            ' MaterialRecorderDeepFEM fills dummy1 and dummy3, and createPYres copies them. They
            ' are declared once, so their contents carry from node to node until a recorder call
            ' overwrites them.
            Dim dummy1(), dummy3() As Object
            ' The unscaled path is taken only on exact Double equality with the stored value, so
            ' any other factor, even one that differs only by rounding, goes through the scale
            ' branch.
            If factor = BinaryResources.GetDouble(9) Then

                ' In the shallow case NodeLayers is indexed in step with Nodes, so no search is
                ' needed. In the other case the node's layer is found by scanning _layers.
                If IsShallow = True Then
                    ' The counter starts at a stored offset and every access subtracts that same
                    ' offset, so pairing it with Count as the upper bound walks Nodes in order.
                    For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                        ' Only nodes whose z is at or below GroundLevel get a material call and a
                        ' curve. Other nodes are skipped entirely.
                        If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                            If SecondaryResults.UsePYmultipliers = True Then
                                ' The offset is built from pile.Z - z and pile.X - x, each raised
                                ' to a stored exponent, then summed and square-rooted.
                                ' ReturnPYmultsAtDepth is called twice with this same value, once
                                ' for P and once for y.
                                Dim dummy2 As Double = Math.Sqrt((-(Nodes(p1 - BinaryResources.GetInt(0)).z) + pile.Z) ^ BinaryResources.GetDouble(11) + (-(Nodes(p1 - BinaryResources.GetInt(0)).x) + pile.X) ^ BinaryResources.GetDouble(11))
                                ' The recorder receives the node's z, DeflectionX,
                                ' ProjectionLength and AuxiliaryLength times theta, followed by
                                ' the P and y multipliers. It writes its output arrays into dummy1
                                ' and dummy3.
                                NodeLayers(p1 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, SecondaryResults.ReturnPYmultsAtDepth(dummy2).P, SecondaryResults.ReturnPYmultsAtDepth(dummy2).y)
                            Else
                                ' With multipliers off, the same stored integer fills both
                                ' multiplier slots.
                                NodeLayers(p1 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                            End If
                            ' This repeats the enclosing ground check, so in the shallow branch
                            ' every node that was recorded also yields a curve.
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        End If
                    Next
                Else
                    If SecondaryResults.UsePYmultipliers = True Then
                        For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                            ' If several layers pass the test, the earliest one in _layers order
                            ' records the node, because Exit For ends the scan.
                            For p2 As Integer = BinaryResources.GetInt(0) To _layers.Count
                                If _layers(p2 - BinaryResources.GetInt(0)).StartDepth < Nodes(p1 - BinaryResources.GetInt(0)).z = BinaryResources.GetInt(1) And Nodes(p1 - BinaryResources.GetInt(0)).z > _layers(p2 - BinaryResources.GetInt(0)).EndDepth Then
                                    Dim dummy2 As Double = Math.Sqrt((-(Nodes(p1 - BinaryResources.GetInt(0)).z) + pile.Z) ^ BinaryResources.GetDouble(11) + (-(Nodes(p1 - BinaryResources.GetInt(0)).x) + pile.X) ^ BinaryResources.GetDouble(11))
                                    _layers(p2 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, SecondaryResults.ReturnPYmultsAtDepth(dummy2).P, SecondaryResults.ReturnPYmultsAtDepth(dummy2).y)
                                    Exit For
                                End If
                            Next
                            ' The curve is built from whatever dummy1 and dummy3 currently hold,
                            ' whether or not the scan above found a layer for this node.
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        Next
                    Else
                        ' This loop mirrors the multiplier loop, but it omits the offset lookup
                        ' and passes the stored integer for both multipliers.
                        For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                            For p2 As Integer = BinaryResources.GetInt(0) To _layers.Count
                                If _layers(p2 - BinaryResources.GetInt(0)).StartDepth < Nodes(p1 - BinaryResources.GetInt(0)).z = BinaryResources.GetInt(1) And Nodes(p1 - BinaryResources.GetInt(0)).z > _layers(p2 - BinaryResources.GetInt(0)).EndDepth Then
                                    _layers(p2 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, BinaryResources.GetInt(0), BinaryResources.GetInt(0))
                                    Exit For
                                End If
                            Next
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        Next
                    End If
                End If
            Else
                ' A larger factor gives a smaller scale. A factor of zero produces an infinite or
                ' NaN value under Double division rather than an exception.
                Dim scale As Double = BinaryResources.GetDouble(9) / factor
                If IsShallow = True Then
                    For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                        If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                            If SecondaryResults.UsePYmultipliers = True Then
                                Dim dummy2 As Double = Math.Sqrt((-(Nodes(p1 - BinaryResources.GetInt(0)).z) + pile.Z) ^ BinaryResources.GetDouble(11) + (-(Nodes(p1 - BinaryResources.GetInt(0)).x) + pile.X) ^ BinaryResources.GetDouble(11))
                                ' Only the P multiplier is scaled, and the y multiplier passes
                                ' unchanged.
                                NodeLayers(p1 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, scale * SecondaryResults.ReturnPYmultsAtDepth(dummy2).P, SecondaryResults.ReturnPYmultsAtDepth(dummy2).y)
                            Else
                                ' With multipliers off, scale itself takes the P-multiplier slot
                                ' and the stored integer fills the y slot.
                                NodeLayers(p1 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, scale, BinaryResources.GetInt(0))
                            End If
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        End If
                    Next
                Else
                    If SecondaryResults.UsePYmultipliers = True Then
                        For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                            For p2 As Integer = BinaryResources.GetInt(0) To _layers.Count
                                If _layers(p2 - BinaryResources.GetInt(0)).StartDepth < Nodes(p1 - BinaryResources.GetInt(0)).z = BinaryResources.GetInt(1) And Nodes(p1 - BinaryResources.GetInt(0)).z > _layers(p2 - BinaryResources.GetInt(0)).EndDepth Then
                                    Dim dummy2 As Double = Math.Sqrt((-(Nodes(p1 - BinaryResources.GetInt(0)).z) + pile.Z) ^ BinaryResources.GetDouble(11) + (-(Nodes(p1 - BinaryResources.GetInt(0)).x) + pile.X) ^ BinaryResources.GetDouble(11))
                                    ' As in the shallow path, scale applies to the P multiplier
                                    ' only.
                                    _layers(p2 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, scale * SecondaryResults.ReturnPYmultsAtDepth(dummy2).P, SecondaryResults.ReturnPYmultsAtDepth(dummy2).y)
                                    Exit For
                                End If
                            Next
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        Next
                    Else
                        For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                            For p2 As Integer = BinaryResources.GetInt(0) To _layers.Count
                                If _layers(p2 - BinaryResources.GetInt(0)).StartDepth < Nodes(p1 - BinaryResources.GetInt(0)).z = BinaryResources.GetInt(1) And Nodes(p1 - BinaryResources.GetInt(0)).z > _layers(p2 - BinaryResources.GetInt(0)).EndDepth Then
                                    ' The scan stops at the first matching layer, and scale stands
                                    ' in for the P multiplier here.
                                    _layers(p2 - BinaryResources.GetInt(0)).MaterialRecorderDeepFEM(dummy1, dummy3, BinaryResources.GetInt(1), Nodes(p1 - BinaryResources.GetInt(0)).z, Nodes(p1 - BinaryResources.GetInt(0)).DeflectionX, Nodes(p1 - BinaryResources.GetInt(0)).ProjectionLength, AuxiliaryLength * theta, scale, BinaryResources.GetInt(0))
                                    Exit For
                                End If
                            Next
                            If Nodes(p1 - BinaryResources.GetInt(0)).z <= GroundLevel Then
                                curves.Add(createPYres(Nodes(p1 - BinaryResources.GetInt(0)).z, dummy1, dummy3))
                            End If
                        Next
                    End If
                End If
            End If
            ' The list is copied into a fixed array sized from curves.Count less the stored
            ' offset. The copy loop below fills indices from the other stored value up to that
            ' bound.
            ReDim result(curves.Count - BinaryResources.GetInt(0))
            For p1 As Integer = BinaryResources.GetInt(1) To curves.Count - BinaryResources.GetInt(0)
                result(p1) = curves.Item(p1)
            Next
            ' The caller gets a new array, while the records inside are the ones createPYres
            ' built.
            getLateralPYsprings = result
        End Function

        ''' <summary>
        ''' Builds one record: POS takes depth, and P and y are sized from the upper bounds of
        ''' pValues and yValues along the same dimension.
        ''' </summary>
        Public Function createPYres(ByRef depth As Object, ByRef pValues() As Object, ByRef yValues() As Object) As MOD_HelicalPileResults.PYresponse
            ' Starting from Nothing resets every field, so nothing carries over from an earlier
            ' record.
            createPYres = Nothing
            createPYres.POS = depth
            ReDim createPYres.P(pValues.GetUpperBound(BinaryResources.GetInt(1)))
            ReDim createPYres.y(yValues.GetUpperBound(BinaryResources.GetInt(1)))
            ' Both arrays are filled up to the bound of pValues. If yValues is shorter, indexing
            ' it fails. If yValues is longer, its extra entries in y stay at their defaults.
            For p1 As Integer = BinaryResources.GetInt(1) To pValues.GetUpperBound(BinaryResources.GetInt(1))
                createPYres.P(p1) = pValues(p1)
                createPYres.y(p1) = yValues(p1)
            Next
        End Function

        ''' <summary>
        ''' Has each node record its point load, then has each element record its trapezoidal load.
        ''' All node calls run before any element call.
        ''' </summary>
        Public Sub TCLloads()
            ' This uses the same offset indexing as the node loops above, so the subtraction must
            ' match the loop start.
            For p1 As Integer = BinaryResources.GetInt(0) To Nodes.Count
                Nodes(p1 - BinaryResources.GetInt(0)).recordPointLoad3D()
            Next
            ' Elements are indexed the same way, running up to Elements.Count.
            For p1 As Integer = BinaryResources.GetInt(0) To Elements.Count
                Elements(p1 - BinaryResources.GetInt(0)).recordtrapezoidalLoad3D()
            Next
        End Sub

    End Class

End Module
