' Computes bending moments and shears along a waler, which is modelled as a chain of stations
' placed by Results.SpanLength or a QS coordinate array, and gathers the points where struts
' attach to a given waler. The integration routines walk adjacent station pairs. Each adds a
' closed-form segment term to a separate point-load sum, and both are scaled by a power of the
' span length. Place_Shear fills ShearRight, and Place_Moment reads it, so Place_Shear must run
' first; Recorrect_Fixed_FEM_M then shifts and tilts a moment array so that its ends meet given
' moments. The positioning routines add strut attachment distances either to the parallel arrays
' XBAS/NSTR/SEQUENZA/ELSTR, which are resized together, or as WalerFixity records in a shared
' Fixities list. They keep only members active at the design stage whose end uses the requested
' waler index.
Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Sums two contributions over the stations from startIndex to endIndex. The first is a
        ''' closed-form weighted integral of a straight line per segment, running from startValues
        ''' at the near station to endValues at the far station. The second is a point-load term
        ''' taken from loads at each far station. Both are divided by L raised to a BinaryResources
        ''' exponent, and the sum is returned with its sign unchanged, unlike
        ''' IntegrateTrapezoidRight.
        ''' </summary>
        Private Function IntegrateTrapezoidLeft(ByVal designStage As Integer, ByVal endValues() As Double, ByVal startValues() As Double, ByVal loads() As Double, ByVal startIndex As Integer, ByVal endIndex As Integer) As Double
            Dim i As Integer
            Dim M2 As Double = BinaryResources.GetDouble(8)
            Dim M1 As Double
            Dim BAR_L_MINUS_X As Double
            Dim DistWithSign As Double
            Dim sectionCOEFF As Double
            ' L is the span between the start and end stations, measured on Results.SpanLength.
            ' Every distance below is taken against it, and it is the base of the normalising
            ' power. If both stations share a position, the Double divisions give Infinity or NaN
            ' rather than throwing, so the Catch blocks do not see that case.
            Dim L As Double = Me.Results.SpanLength(endIndex) - Me.Results.SpanLength(startIndex)

            ' Each station i is paired with the station one BinaryResources offset further on. The
            ' upper limit is cut by the same offset so that the paired index stays within
            ' endIndex.
            For i = startIndex To endIndex - BinaryResources.GetInt(0) ' AXIL FROM FREE BODY RIGTH PART OF THE STRUT
                ' Both distances are measured from the start station, so the first segment begins
                ' at distance zero and the last one ends at L.
                Dim DistWithSign1 As Double = Me.Results.SpanLength(i) - Me.Results.SpanLength(startIndex)
                Dim DistWithSign2 As Double = Me.Results.SpanLength(i + BinaryResources.GetInt(0)) - Me.Results.SpanLength(startIndex)
                ' The near end of a segment is read from startValues and the far end from
                ' endValues, so the two arrays must be indexed by the same stations.
                Dim Ftemp1 As Double = startValues(i)
                Dim Ftemp2 As Double = endValues(i + BinaryResources.GetInt(0))
                Try
                    ' Coincident stations make a zero-length segment, and the slope below would
                    ' divide by zero there, so such a segment contributes the BinaryResources
                    ' default instead.
                    If DistWithSign2 = DistWithSign1 Then
                        sectionCOEFF = BinaryResources.GetDouble(8)
                    Else
                        ' This is the slope of the line across the segment. For example, values 2
                        ' and 5 at distances 1 and 4 give (5 - 2) / (4 - 1) = 1 per unit length.
                        Dim a222 As Double = (Ftemp2 - Ftemp1) / (DistWithSign2 - DistWithSign1)
                        ' A2, a11 and a0 are the polynomial coefficients built from the slope, the
                        ' near-end value and L. The next statement evaluates them as differences
                        ' of powers of the two end distances.
                        Dim A2 As Double = -a222 / BinaryResources.GetDouble(60)
                        Dim a11 As Double = (L * a222 + a222 * DistWithSign1 - Ftemp1) / BinaryResources.GetDouble(15)
                        Dim a0 As Double = (Ftemp1 * L - L * a222 * DistWithSign1) / BinaryResources.GetDouble(43)
                        sectionCOEFF = A2 * (System.Math.Pow(DistWithSign2, BinaryResources.GetDouble(60)) - System.Math.Pow(DistWithSign1, BinaryResources.GetDouble(60))) + a11 * (System.Math.Pow(DistWithSign2, BinaryResources.GetDouble(15)) - System.Math.Pow(DistWithSign1, BinaryResources.GetDouble(15))) + a0 * (System.Math.Pow(DistWithSign2, BinaryResources.GetDouble(43)) - System.Math.Pow(DistWithSign1, BinaryResources.GetDouble(43)))
                        ' This normalisation uses the same power of L as the point-load loop, so
                        ' the two parts can be added directly.
                        sectionCOEFF /= (System.Math.Pow(L, BinaryResources.GetDouble(11)))
                    End If
                Catch ex As Exception
                    ' Any exception in a segment is swallowed and that segment contributes the
                    ' default value, so one bad segment does not stop the sum.
                    sectionCOEFF = BinaryResources.GetDouble(8)
                End Try
                ' M1 has no initialiser, so it starts at the Double default of 0 and collects only
                ' the segment terms.
                M1 += sectionCOEFF
            Next i
            ' M2 is reset so that the point-load part is collected apart from the segment part.
            M2 = BinaryResources.GetDouble(8)
            For i = startIndex To endIndex - BinaryResources.GetInt(0) ' AXIL FROM FREE BODY LEFT PART OF THE STRUT
                DistWithSign = Me.Results.SpanLength(i + BinaryResources.GetInt(0)) - Me.Results.SpanLength(startIndex)
                BAR_L_MINUS_X = L - DistWithSign
                ' The point-load weight is load times (L - x) times x squared. For example, with L
                ' = 4, a load of 3 at x = 1 gives 3 * 3 * 1 * 1 = 9 before division by the power
                ' of L.
                M2 += loads(i + BinaryResources.GetInt(0)) * BAR_L_MINUS_X * DistWithSign * DistWithSign / (System.Math.Pow(L, BinaryResources.GetDouble(11)))
            Next i
            ' The returned total is the segment sum plus the point-load sum.
            M1 += M2

            Return (M1)
        End Function

        ''' <summary>
        ''' Mirrors IntegrateTrapezoidLeft, but measures each distance back from the end station.
        ''' The per-segment closed form is left to SoilSpringSetup.FX_M_TRAPEZOID_RIGHT. Point loads
        ''' are weighted by (L - x) squared times x, and the total is negated on return.
        ''' </summary>
        Private Function IntegrateTrapezoidRight(ByVal designStage As Integer, ByVal endValues() As Double, ByVal startValues() As Double, ByVal loads() As Double, ByVal startIndex As Integer, ByVal endIndex As Integer) As Double ' it is similar to fx_m but takes into account the real variation of bending moment  
            Dim i As Integer
            Dim Mcorr As Double = BinaryResources.GetDouble(8)
            Dim BAR_L_MINUS_X As Double
            Dim DistWithSign As Double
            Dim theta As Double
            Dim M2 As Double = BinaryResources.GetDouble(8)
            Dim DistanceWithSign_temp1 As Double
            Dim Distance_temp2 As Double
            Dim L As Double = Me.Results.SpanLength(endIndex) - Me.Results.SpanLength(startIndex)
            Dim Section_Axial_temp1 As Double
            Dim Section_Axial_temp2 As Double
            For i = startIndex To endIndex - BinaryResources.GetInt(0)  ' AXIL FROM FREE BODY LEFT PART OF THE STRUT
                ' These distances count back from the end station. With L = 4, a station 1 from
                ' the start sits at 3, so they shrink as i grows.
                DistanceWithSign_temp1 = L - (Me.Results.SpanLength(i) - Me.Results.SpanLength(startIndex))
                Distance_temp2 = L - (Me.Results.SpanLength(i + BinaryResources.GetInt(0)) - Me.Results.SpanLength(startIndex))
                Section_Axial_temp1 = startValues(i)

                Section_Axial_temp2 = endValues(i + BinaryResources.GetInt(0))
                Try

                    ' As in the Left routine, a zero-length segment is skipped so that the helper
                    ' never sees equal end distances.
                    If Distance_temp2 = DistanceWithSign_temp1 Then
                        theta = BinaryResources.GetDouble(8)
                    Else
                        theta = BinaryResources.GetDouble(8)
                        ' The helper gets both end values, both end distances, the seeded theta
                        ' and L, and its return value replaces theta.
                        theta = SoilSpringSetup.FX_M_TRAPEZOID_RIGHT(Section_Axial_temp1, Section_Axial_temp2, DistanceWithSign_temp1, Distance_temp2, theta, L)
                    End If

                Catch ex As Exception
                    ' A failure inside the helper is swallowed, and the segment contributes the
                    ' default value.
                    theta = BinaryResources.GetDouble(8)
                End Try
                Mcorr += theta
            Next i
            M2 = BinaryResources.GetDouble(8)
            For i = startIndex To endIndex - BinaryResources.GetInt(0) ' AXIL FROM FREE BODY RIGTH PART OF THE STRUT
                DistWithSign = Me.Results.SpanLength(i + BinaryResources.GetInt(0)) - Me.Results.SpanLength(startIndex)
                BAR_L_MINUS_X = L - DistWithSign
                ' Here the weight is load times (L - x) squared times x. With L = 4, a load of 3
                ' at x = 1 gives 3 * 3 * 3 * 1 = 27 before the division, against 9 in the Left
                ' routine.
                M2 += loads(i + BinaryResources.GetInt(0)) * BAR_L_MINUS_X * BAR_L_MINUS_X * DistWithSign / (System.Math.Pow(L, BinaryResources.GetDouble(11)))
            Next i
            Mcorr += M2
            ' The sum is negated, so this routine and IntegrateTrapezoidLeft return opposite sign
            ' conventions for the same loading.
            Return (-Mcorr)
        End Function

        ''' <summary>
        ''' Returns Mc plus the moment, about station aboutIndex, of all segment pressures and point
        ''' loads from fromIndex up to aboutIndex. Each segment carries a trapezoidal pressure made
        ''' of a part at SigmaArray(i) and an excess up to DIAG_EFF_F at the far station. Each part
        ''' acts at a lever arm shortened by a BinaryResources fraction of the segment width.
        ''' </summary>
        Private Function Mleft_about_i(ByVal aboutIndex As Integer, ByVal fromIndex As Integer, ByRef PointLoads() As Double, ByRef DIAG_EFF_F() As Double, SigmaArray() As Double, Mc As Double, ByRef QS() As Double) As Double
            Dim upperIndex As Integer = DIAG_EFF_F.GetUpperBound(BinaryResources.GetInt(1))
            Dim i As Integer
            Dim fmi As Double
            Dim ProvMoment As Double
            Dim dist As Double
            ' The result is seeded with Mc, so the loop only adds to a moment the caller already
            ' holds.
            Mleft_about_i = Mc
            For i = fromIndex To aboutIndex - BinaryResources.GetInt(0)
                ' The lever arm is the QS difference between the about station and station i.
                ' Because i lies before aboutIndex, its sign follows the direction in which QS
                ' runs.
                dist = QS(aboutIndex) - QS(i)
                ' ProvMoment holds the absolute segment width |QS(i) - QS(next)|, not a moment.
                ProvMoment = System.Math.Abs(QS(i) - QS(i + BinaryResources.GetInt(0)))

                ' The first term is the part at SigmaArray(i), taken over the segment width. The
                ' second is the triangular excess DIAG_EFF_F(next) - SigmaArray(i), scaled by a
                ' BinaryResources factor, with its own lever-arm offset.
                fmi = ProvMoment * SigmaArray(i) * (dist - ProvMoment / BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(17) * (DIAG_EFF_F(i + BinaryResources.GetInt(0)) - SigmaArray(i)) * ProvMoment * (dist - BinaryResources.GetDouble(11) * ProvMoment / BinaryResources.GetDouble(43))
                Mleft_about_i += fmi
                ' The point load at station i acts with the full lever arm to the about station.
                Mleft_about_i += PointLoads(i) * dist
            Next
        End Function

        ''' <summary>
        ''' The counterpart of Mleft_about_i for segments from aboutIndex to toIndex. There
        ''' QS(aboutIndex) - QS(i) starts at zero and takes the opposite sign, so loads on this side
        ''' turn the other way. The triangular excess here is scaled by dq over a BinaryResources
        ''' divisor rather than by a separate factor, so the two routines are not exact mirrors, and
        ''' a change to one does not carry over to the other.
        ''' </summary>
        Private Function Mright_about_i(ByVal aboutIndex As Integer, ByVal toIndex As Integer, ByRef PointLoads() As Double, ByRef DIAG_EFF_F() As Double, SigmaArray() As Double, Mc As Double, ByRef QS() As Double) As Double
            Dim upperIndex As Integer = DIAG_EFF_F.GetUpperBound(BinaryResources.GetInt(1))
            Dim i As Integer
            Dim dist As Double, dq As Double
            Mright_about_i = Mc
            For i = aboutIndex To toIndex - BinaryResources.GetInt(0)
                dist = QS(aboutIndex) - QS(i)
                dq = System.Math.Abs(QS(i) - QS(i + BinaryResources.GetInt(0)))

                Mright_about_i += SigmaArray(i) * dq * (dist - dq / BinaryResources.GetDouble(11)) + (DIAG_EFF_F(i + BinaryResources.GetInt(0)) - SigmaArray(i)) * dq / BinaryResources.GetDouble(11) * (dist - BinaryResources.GetDouble(11) * dq / BinaryResources.GetDouble(43))
                Mright_about_i += PointLoads(i) * dist
            Next
        End Function

        ''' <summary>
        ''' Builds shears station by station. Each station's left shear is the previous right shear
        ''' plus the segment pressure resultant, and its right shear adds the fixed loads at that
        ''' station. The final right shear is returned.
        ''' </summary>
        Private Function Place_Shear(ByVal designStage As Integer, ByRef ShearLeft() As Double, ByRef ShearRight() As Double, ByRef DIAG_EFF_F() As Double, ByRef SigmaArray() As Double, ByRef FixedInf() As Double, ByRef FixedSup() As Double, ByRef QS() As Double) As Double
            Dim i As Integer
            ' L here is the upper index of QS, a station count, not a length as in the integration
            ' routines.
            Dim L As Integer = QS.GetUpperBound(BinaryResources.GetInt(1))
            ShearLeft(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            ' The seed station's right shear starts from its fixed loads alone, so the recurrence
            ' begins with them already counted.
            ShearRight(BinaryResources.GetInt(1)) = FixedInf(BinaryResources.GetInt(1)) + FixedSup(BinaryResources.GetInt(1)) ' correction for the first element        
            For i = BinaryResources.GetInt(0) To L
                ' The segment resultant is (DIAG_EFF_F at this station + SigmaArray at the
                ' previous station) times the segment width over a BinaryResources divisor. The
                ' pressure at each end therefore comes from a different array.
                ShearLeft(i) = ShearRight(i - BinaryResources.GetInt(0)) + (DIAG_EFF_F(i) + SigmaArray(i - BinaryResources.GetInt(0))) * (QS(i) - QS(i - BinaryResources.GetInt(0))) / BinaryResources.GetDouble(11)
                ' Crossing the station adds both fixed-load arrays, so the right shear jumps by
                ' FixedInf(i) + FixedSup(i).
                ShearRight(i) = ShearLeft(i) + FixedInf(i) + FixedSup(i)
            Next i
            ' The right shear at the last station is the residual that the caller receives.
            Place_Shear = ShearRight(L)
        End Function

        ''' <summary>
        ''' Builds the moment at each station from the previous moment, the segment pressure moment
        ''' and ShearRight times the segment length. It then flips the sign of the whole array.
        ''' ShearRight must already hold the values from Place_Shear.
        ''' </summary>
        Private Function Place_Moment(ByVal designStage As Integer, ByRef Moment() As Double, ByRef ShearLeft() As Double, ByRef ShearRight() As Double, ByRef DIAG_EFF_F() As Double, ByRef SigmaArray() As Double, ByRef FixedLoads() As Double, ByRef QS() As Double) As Object
            Dim i As Integer
            Dim L As Integer = QS.GetUpperBound(BinaryResources.GetInt(1))
            Dim DDIS As Double
            Moment(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            For i = BinaryResources.GetInt(0) To L
                DDIS = QS(i) - QS(i - BinaryResources.GetInt(0))
                ' The segment moment splits into a part at SigmaArray(previous) and a triangular
                ' excess DIAG_EFF_F(i) - SigmaArray(previous). Each is multiplied by DDIS to a
                ' BinaryResources power and by its own coefficient. The carried shear then adds
                ' ShearRight(previous) * DDIS.
                Moment(i) = Moment(i - BinaryResources.GetInt(0)) - BinaryResources.GetDouble(17) * SigmaArray(i - BinaryResources.GetInt(0)) * System.Math.Pow(DDIS, BinaryResources.GetDouble(11)) - (DIAG_EFF_F(i) - SigmaArray(i - BinaryResources.GetInt(0))) * System.Math.Pow(DDIS, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(92) - ShearRight(i - BinaryResources.GetInt(0)) * DDIS
            Next i
            ' The sign flip runs over the whole array after the recurrence, so every stored moment
            ' uses the opposite sign to the terms above.
            For i = BinaryResources.GetInt(1) To L
                Moment(i) = -Moment(i)
            Next
            ' The result is the last station's moment after the flip, returned as a boxed Double
            ' because the function is declared As Object.
            Return Moment(L)
        End Function

        ''' <summary>
        ''' Adjusts a moment array so that its ends meet given values. First a constant shift DM
        ''' makes Moment(startIndex) equal -startMoment. Then a linear term, proportional to
        ''' position between the two stations, makes Moment(endIndex) equal endMoment. Only Moment
        ''' is changed.
        ''' </summary>
        Private Sub Recorrect_Fixed_FEM_M(ByRef Moment() As Double, ByRef startIndex As Integer, ByRef endIndex As Integer, ByRef startMoment As Double, ByRef endMoment As Double)
            Dim i As Integer
            ' For example, startMoment 5 and Moment(startIndex) 2 give DM = -5 - 2 = -7, so the
            ' start moment becomes -5.
            Dim DM As Double = -startMoment - Moment(startIndex)

            For i = startIndex To endIndex
                Moment(i) = Moment(i) + DM
            Next
            ' DMC is measured after the shift, so the second pass corrects only what the shift
            ' left at the end station.
            Dim DMC As Double = endMoment - Moment(endIndex)
            For i = endIndex To System.Math.Max(startIndex - BinaryResources.GetInt(0), BinaryResources.GetInt(1)) Step -1
                ' The ratio is 0 at startIndex and 1 at endIndex. With positions 0 and 10, a
                ' station at 4 gets (0 - 4) / (0 - 10) = 0.4 of DMC. The loop runs down to the
                ' larger of startIndex minus the offset and the floor index, where the same
                ' formula applies outside the span.
                Moment(i) = Moment(i) + DMC * (Me.Results.SpanLength(startIndex) - Me.Results.SpanLength(i)) / (Me.Results.SpanLength(startIndex) - Me.Results.SpanLength(endIndex))
            Next
        End Sub

        ''' <summary>
        ''' Without a plan point, sets the output distance to the BinaryResources default and
        ''' returns the floor index. With one, it measures the plan distance between the first
        ''' middle node and a start/end node, writes that distance to PlanDistanceFromStartWallNode
        ''' and converts it to a station index with Find_iAtX.
        ''' </summary>
        Public Function PositionIndexStartPoint(ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByVal FromPlanPoint As Boolean, ByRef PlanDistanceFromStartWallNode As Double) As Integer
            ' la distanza dal nodo trasversale, dal nodo della paratia se from planpoint e il nodo medio
            If FromPlanPoint = False Then
                PlanDistanceFromStartWallNode = BinaryResources.GetDouble(8) : Return BinaryResources.GetInt(1)
            Else
                Dim listNodes As List(Of NodeTools.Node) = GetStartEndNodes(WL_List, QL_List, Exc_List, Strut_List, BinaryResources.GetInt(0))
                Dim listMiddleNodes As List(Of NodeTools.Node) = GetStartEndNodes(WL_List, QL_List, Exc_List, Strut_List, FromPlanPoint)
                ' The ByRef distance is set before the index lookup, so the caller gets the
                ' distance together with the index.
                PlanDistanceFromStartWallNode = GeometryHelpers.Node_DistancePlan(listMiddleNodes(BinaryResources.GetInt(1)), listNodes(BinaryResources.GetInt(1)))
                ' Math.Max keeps the index at or above the floor index even when Find_iAtX returns
                ' something smaller.
                Return Math.Max(Find_iAtX(PlanDistanceFromStartWallNode), BinaryResources.GetInt(1))
            End If


        End Function

        ''' <summary>
        ''' Works like PositionIndexStartPoint but measures to a different entry of the start/end
        ''' node list and returns no distance. Without a plan point it returns the last index of
        ''' Results.CoordX.
        ''' </summary>
        Public Function PositionIndexENDPoint(ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByVal FromPlanPoint As Boolean) As Integer
            ' la distanza dal nodo trasversale, dal nodo della paratia se from planpoint e il nodo medio
            Dim CUMUL As Double
            Dim rtnVal As Integer
            If FromPlanPoint = False Then
                rtnVal = Me.Results.CoordX.GetUpperBound(BinaryResources.GetInt(1))
            Else
                Dim listNodes As List(Of NodeTools.Node) = GetStartEndNodes(WL_List, QL_List, Exc_List, Strut_List, BinaryResources.GetInt(0))
                Dim listMiddleNodes As List(Of NodeTools.Node) = GetStartEndNodes(WL_List, QL_List, Exc_List, Strut_List, FromPlanPoint)
                CUMUL = GeometryHelpers.Node_DistancePlan(listMiddleNodes(BinaryResources.GetInt(1)), listNodes(BinaryResources.GetInt(0)))
                rtnVal = Math.Max(Find_iAtX(CUMUL), BinaryResources.GetInt(1))


            End If
            Return rtnVal
        End Function

        ''' <summary>
        ''' Runs strut, then anchor, then extended-waler positioning on the same arrays. Each
        ''' routine appends, so this order sets the order of the entries. The node, connector,
        ''' perimeter and waler lists are taken from project.
        ''' </summary>
        Private Sub PositionAllAStrutAnchorWalerExtendedArrays(ByRef project As CountryLookup.ProjectModel, ByRef DesignStage As Integer, ByRef XBAS() As Double, ByRef NSTR() As Integer, ByRef SEQUENZA() As Integer, ByRef WalerIndex As Integer, ByRef ELSTR() As Integer, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean, ByRef PlanDistanceFromStartWallNode As Double)
            PositionStrutArrays(project.Struts, DesignStage, XBAS, NSTR, SEQUENZA, WalerIndex, ELSTR, project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, RegularizeToFace)
            PositionAnchorArrays(project.Anchors, DesignStage, XBAS, NSTR, SEQUENZA, WalerIndex, ELSTR, PlanDistanceFromStartWallNode, project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, RegularizeToFace)
            PositionExtendedWalerArrays(project.Walers, DesignStage, XBAS, NSTR, SEQUENZA, WalerIndex, ELSTR, project.Nodes, project.Connectors, project.WallPerimeters, RegularizeToFace, project)
        End Sub

        ''' <summary>
        ''' The same sequence, but it adds WalerFixity records to Fixities. The strut step passes a
        ''' BinaryResources MatchType, so struts whose GENERALTYPE equals it are left out here.
        ''' </summary>
        Private Sub PositionAllAStrutAnchorWalerExtendedArraysNew(ByRef project As CountryLookup.ProjectModel, ByRef DesignStage As Integer, ByRef Fixities As List(Of WalerFixity), ByRef WalerIndex As Integer, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean, ByRef PlanDistanceFromStartWallNode As Double)
            PositionStrutArraysWalerFixities(project.Struts, DesignStage, Fixities, WalerIndex, project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, RegularizeToFace, project, BinaryResources.GetInt(15))
            PositionAnchorArraysWalerFixities(project.Anchors, DesignStage, Fixities, WalerIndex, PlanDistanceFromStartWallNode, project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, RegularizeToFace)
            PositionExtendedWalerArraysWalerFixities(project.Walers, DesignStage, Fixities, WalerIndex, project.Nodes, project.Connectors, project.WallPerimeters, RegularizeToFace, project)
        End Sub

        ''' <summary>
        ''' For each strut active at DesignStage, each end that uses WalerIndex adds one entry
        ''' across the four parallel arrays. XBAS gets the distance from the start wale node, NSTR a
        ''' fixed value, SEQUENZA an end marker and ELSTR the strut's position in Struts.
        ''' </summary>
        Private Sub PositionStrutArrays(ByRef Struts As List(Of StrutHelpers.Strut), ByRef DesignStage As Integer, ByRef XBAS() As Double, ByRef NSTR() As Integer, ByRef SEQUENZA() As Integer, ByRef WalerIndex As Integer, ByRef ELSTR() As Integer, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean)
            Dim i As Integer
            Dim JSTART As Integer = -1
            ' JSTART is the last used index. It is -1 when XBAS is Nothing; otherwise new entries
            ' follow the existing upper bound of XBAS.
            If Not IsNothing(XBAS) Then JSTART = XBAS.GetUpperBound(BinaryResources.GetInt(1))


            If Not IsNothing(Struts) Then

                For i = BinaryResources.GetInt(1) To Struts.Count - BinaryResources.GetInt(0)
                    ' DesignStage is capped at the last entry of IsActive, so later stages reuse
                    ' the final state. For example, upper bound 3 and stage 5 read IsActive(3).
                    Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                    If Struts(i).IsActive(indexB) = True Then
                        If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                            JSTART += BinaryResources.GetInt(0)

                            ' All four arrays are resized to the same bound together, and Preserve
                            ' keeps earlier entries, so index JSTART describes one attachment in
                            ' every array.
                            ReDim Preserve XBAS(JSTART)
                            ReDim Preserve NSTR(JSTART)
                            ReDim Preserve SEQUENZA(JSTART)
                            ReDim Preserve ELSTR(JSTART)
                            NSTR(JSTART) = BinaryResources.GetInt(1)
                            XBAS(JSTART) = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                            SEQUENZA(JSTART) = BinaryResources.GetInt(1)
                            ' ELSTR links the entry back to the strut's index in Struts.
                            ELSTR(JSTART) = i
                        End If
                        If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                            JSTART += BinaryResources.GetInt(0)
                            ReDim Preserve XBAS(JSTART)
                            ReDim Preserve NSTR(JSTART)
                            ReDim Preserve SEQUENZA(JSTART)
                            ReDim Preserve ELSTR(JSTART)
                            NSTR(JSTART) = BinaryResources.GetInt(1)
                            XBAS(JSTART) = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                            ' SEQUENZA records which end of the strut attaches here, using
                            ' different BinaryResources values for the two ends.
                            SEQUENZA(JSTART) = BinaryResources.GetInt(0)
                            ELSTR(JSTART) = i
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same as the private overload, except that UseFixityByDefault adds every attached strut
        ''' end whatever its activity at DesignStage.
        ''' </summary>
        Public Sub PositionStrutArrays(ByRef Struts As List(Of StrutHelpers.Strut), ByRef DesignStage As Integer, ByRef XBAS() As Double, ByRef NSTR() As Integer, ByRef SEQUENZA() As Integer, ByRef WalerIndex As Integer, ByRef ELSTR() As Integer, ByRef UseFixityByDefault As Boolean, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean)
            Dim i As Integer
            Dim JSTART As Integer = -1
            If Not IsNothing(XBAS) Then JSTART = XBAS.GetUpperBound(BinaryResources.GetInt(1))

            If Not IsNothing(Struts) Then
                For i = BinaryResources.GetInt(1) To Struts.Count - BinaryResources.GetInt(0)
                    Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                    ' OrElse skips the IsActive lookup when UseFixityByDefault is set. The line
                    ' above still reads IsActive's bound, so IsActive must not be Nothing.
                    If UseFixityByDefault OrElse Struts(i).IsActive(indexB) = True Then
                        If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                            JSTART += BinaryResources.GetInt(0)

                            ReDim Preserve XBAS(JSTART)
                            ReDim Preserve NSTR(JSTART)
                            ReDim Preserve SEQUENZA(JSTART)
                            ReDim Preserve ELSTR(JSTART)
                            NSTR(JSTART) = BinaryResources.GetInt(1)
                            XBAS(JSTART) = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                            SEQUENZA(JSTART) = BinaryResources.GetInt(1)
                            ELSTR(JSTART) = i
                        End If
                        If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                            JSTART += BinaryResources.GetInt(0)
                            ReDim Preserve XBAS(JSTART)
                            ReDim Preserve NSTR(JSTART)
                            ReDim Preserve SEQUENZA(JSTART)
                            ReDim Preserve ELSTR(JSTART)
                            NSTR(JSTART) = BinaryResources.GetInt(1)
                            XBAS(JSTART) = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                            SEQUENZA(JSTART) = BinaryResources.GetInt(0)
                            ELSTR(JSTART) = i
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds WalerFixity records for struts whose GENERALTYPE differs from MatchType, which
        ''' defaults to 4. StrutPositionAnalysis picks the mode: one fixity per attached end, or two
        ''' fixities per end placed either side of the strut by a share of its projected plan width.
        ''' </summary>
        Private Sub PositionStrutArraysWalerFixities(ByRef Struts As List(Of StrutHelpers.Strut), ByRef DesignStage As Integer, ByRef Fixities As List(Of WalerFixity), ByRef WalerIndex As Integer, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean, ByRef wll As CountryLookup.ProjectModel, Optional ByVal MatchType As Integer = 4)
            Dim i As Integer
            Dim primaryCountAnchors As Integer = Fixities.Count - BinaryResources.GetInt(0)

            Select Case StrutPositionAnalysis
                Case 0

                    If IsNothing(Struts) = False Then
                        For i = BinaryResources.GetInt(0) To Struts.Count - BinaryResources.GetInt(0)
                            ' This routine skips struts of MatchType, and
                            ' PositionStrutArraysWalerFixitiesForMatchType keeps only those, so
                            ' between them each strut type is handled once.
                            If Struts(i).GENERALTYPE <> MatchType Then
                                Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))

                                If Struts(i).IsActive(indexB) = True Then
                                    If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        ' Rank takes a fixed value, EndSide marks which strut end
                                        ' attaches, and MemberIndex links back to the strut in
                                        ' Struts.
                                        newFixity.Rank = BinaryResources.GetInt(1)

                                        newFixity.Length3 = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        newFixity.EndSide = BinaryResources.GetInt(1)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                    End If
                                    If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        newFixity.Length3 = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        newFixity.EndSide = BinaryResources.GetInt(0)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)
                                    End If
                                End If
                            End If


                        Next
                    End If


                Case BinaryResources.GetInt(0)
                    ' The reference direction is the wall's horizontal angle in radians plus a
                    ' BinaryResources angle, and each strut's own angle is compared against it.
                    Dim TheMeanAngle As Double = GetHorizontalAngleRAD(wll.Nodes, wll.Connectors, wll.WallPerimeters, BinaryResources.GetInt(1))
                    TheMeanAngle += BinaryResources.GetDouble(84)
                    If IsNothing(Struts) = False Then
                        For i = BinaryResources.GetInt(0) To Struts.Count - BinaryResources.GetInt(0)
                            If Struts(i).GENERALTYPE <> MatchType Then
                                Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                                If Struts(i).IsActive(indexB) = True Then

                                    If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                                        Dim MyWidth As Double = Struts(i).PlanWidth(wll)
                                        Dim DistanceFromInitialTousedNode As Double = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        Dim MyAngleRAD As Double = Struts(i).MyAngle(wll.Nodes, wll.Walers, BinaryResources.GetInt(0), wll.WallPerimeters, wll)
                                        ' Dividing by |cos| stretches the plan width along the
                                        ' waler. A width of 0.6 at a 60 degree difference becomes
                                        ' 0.6 / 0.5 = 1.2, and a right angle drives the width
                                        ' toward infinity without throwing.
                                        MyWidth /= Math.Abs(Math.Cos(TheMeanAngle - MyAngleRAD))

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        ' The pair of fixities lies at the attachment distance
                                        ' minus and plus the same share of the projected width, so
                                        ' it straddles the strut centre.
                                        newFixity.Length3 = DistanceFromInitialTousedNode - BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity.EndSide = BinaryResources.GetInt(1)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity2 As New WalerFixity
                                        newFixity2.Rank = BinaryResources.GetInt(1)
                                        newFixity2.Length3 = DistanceFromInitialTousedNode + BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity2.EndSide = BinaryResources.GetInt(1)
                                        newFixity2.MemberIndex = i
                                        Fixities.Add(newFixity2)
                                    End If
                                    If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        ' The second end repeats the first end's width, angle and
                                        ' pairing, but takes its angle and distance from the
                                        ' strut's other end and stores the matching EndSide.
                                        Dim MyWidth As Double = Struts(i).PlanWidth(wll)
                                        Dim DistanceFromInitialTousedNode As Double = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        Dim MyAngleRAD As Double = Struts(i).MyAngle(wll.Nodes, wll.Walers, BinaryResources.GetInt(1), wll.WallPerimeters, wll)
                                        MyWidth /= Math.Abs(Math.Cos(TheMeanAngle - MyAngleRAD))

                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        newFixity.Length3 = DistanceFromInitialTousedNode - BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity.EndSide = BinaryResources.GetInt(0)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity2 As New WalerFixity
                                        newFixity2.Rank = BinaryResources.GetInt(1)
                                        newFixity2.Length3 = DistanceFromInitialTousedNode + BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity2.EndSide = BinaryResources.GetInt(0)
                                        newFixity2.MemberIndex = i
                                        Fixities.Add(newFixity2)
                                    End If
                                End If
                            End If
                        Next
                    End If

            End Select


        End Sub

        ''' <summary>
        ''' Same structure and modes as PositionStrutArraysWalerFixities, but it keeps only struts
        ''' whose GENERALTYPE equals MatchType, which the caller must supply.
        ''' </summary>
        Private Sub PositionStrutArraysWalerFixitiesForMatchType(ByRef Struts As List(Of StrutHelpers.Strut), ByRef DesignStage As Integer, ByRef Fixities As List(Of WalerFixity), ByRef WalerIndex As Integer, ByRef WL_List As List(Of NodeTools.Node), ByRef QL_List As List(Of GeometryHelpers.NodeWithLayers), ByRef Exc_List As List(Of WallModel.WallPerimeter), ByRef Strut_List As List(Of Waler), ByRef RegularizeToFace As Boolean, ByRef wll As CountryLookup.ProjectModel, ByVal MatchType As Integer)
            Dim i As Integer
            Dim primaryCountAnchors As Integer = Fixities.Count - BinaryResources.GetInt(0)

            Select Case StrutPositionAnalysis
                Case 0

                    If IsNothing(Struts) = False Then
                        For i = BinaryResources.GetInt(0) To Struts.Count - BinaryResources.GetInt(0)
                            ' This equality test is the only difference from the companion routine
                            ' in the single-point mode.
                            If Struts(i).GENERALTYPE = MatchType Then
                                Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))

                                If Struts(i).IsActive(indexB) = True Then
                                    If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)

                                        newFixity.Length3 = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        newFixity.EndSide = BinaryResources.GetInt(1)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                    End If
                                    If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        newFixity.Length3 = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        newFixity.EndSide = BinaryResources.GetInt(0)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)
                                    End If
                                End If
                            End If


                        Next
                    End If


                ' In the split mode, each matching strut end again produces two fixities
                ' straddling its attachment point.
                Case BinaryResources.GetInt(0)
                    Dim TheMeanAngle As Double = GetHorizontalAngleRAD(wll.Nodes, wll.Connectors, wll.WallPerimeters, BinaryResources.GetInt(1))
                    TheMeanAngle += BinaryResources.GetDouble(84)
                    If IsNothing(Struts) = False Then
                        For i = BinaryResources.GetInt(0) To Struts.Count - BinaryResources.GetInt(0)
                            If Struts(i).GENERALTYPE = MatchType Then
                                Dim indexB As Integer = Math.Min(DesignStage, Struts(i).IsActive.GetUpperBound(BinaryResources.GetInt(1)))
                                If Struts(i).IsActive(indexB) = True Then

                                    If Struts(i).UseWaleN1 AndAlso Struts(i).WL1_Index = WalerIndex Then
                                        Dim MyWidth As Double = Struts(i).PlanWidth(wll)
                                        Dim DistanceFromInitialTousedNode As Double = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(0), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        Dim MyAngleRAD As Double = Struts(i).MyAngle(wll.Nodes, wll.Walers, BinaryResources.GetInt(0), wll.WallPerimeters, wll)
                                        ' The plan width is projected with the same |cos|
                                        ' division, so a strut crossing the waler at an angle
                                        ' occupies a longer stretch of it.
                                        MyWidth /= Math.Abs(Math.Cos(TheMeanAngle - MyAngleRAD))

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        newFixity.Length3 = DistanceFromInitialTousedNode - BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity.EndSide = BinaryResources.GetInt(1)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity2 As New WalerFixity
                                        newFixity2.Rank = BinaryResources.GetInt(1)
                                        newFixity2.Length3 = DistanceFromInitialTousedNode + BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity2.EndSide = BinaryResources.GetInt(1)
                                        newFixity2.MemberIndex = i
                                        Fixities.Add(newFixity2)
                                    End If
                                    If Struts(i).UseWaleN2 AndAlso Struts(i).WL2_Index = WalerIndex Then
                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim MyWidth As Double = Struts(i).PlanWidth(wll)
                                        Dim DistanceFromInitialTousedNode As Double = Struts(i).DistanceFromStartWaleNode(Me, BinaryResources.GetInt(1), WL_List, QL_List, Exc_List, Strut_List, RegularizeToFace)
                                        Dim MyAngleRAD As Double = Struts(i).MyAngle(wll.Nodes, wll.Walers, BinaryResources.GetInt(1), wll.WallPerimeters, wll)
                                        MyWidth /= Math.Abs(Math.Cos(TheMeanAngle - MyAngleRAD))

                                        Dim newFixity As New WalerFixity
                                        newFixity.Rank = BinaryResources.GetInt(1)
                                        ' The end-2 pair uses the end-2 distance and angle, and
                                        ' the other EndSide value, so the two ends of one strut
                                        ' stay distinguishable in Fixities.
                                        newFixity.Length3 = DistanceFromInitialTousedNode - BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity.EndSide = BinaryResources.GetInt(0)
                                        newFixity.MemberIndex = i
                                        Fixities.Add(newFixity)

                                        primaryCountAnchors += BinaryResources.GetInt(0)
                                        Dim newFixity2 As New WalerFixity
                                        newFixity2.Rank = BinaryResources.GetInt(1)
                                        newFixity2.Length3 = DistanceFromInitialTousedNode + BinaryResources.GetDouble(23) * MyWidth ' questa è la distanza dal punto zero della paratia assegnata allo strut.. non dal punto zero strut., vd close to wall =0, far from wall =1
                                        newFixity2.EndSide = BinaryResources.GetInt(0)
                                        newFixity2.MemberIndex = i
                                        Fixities.Add(newFixity2)
                                    End If
                                End If
                            End If
                        Next
                    End If

            End Select


        End Sub
    End Class

End Module
