Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Adds each footing's factored vertical load to the BottomWaterForce of the slices it
        ''' bears on. The loads are first summed per slice in the local array L_F_. They are then
        ''' divided by the strip width if IsThereSeismic is set, and only then added to the slices.
        ''' As a result, the seismic division acts on the combined total of all footings rather than
        ''' footing by footing.
        ''' </summary>
        Public Sub Qy_footings(ByRef e1 As Integer,
                               ByRef NewSlice As SlopeAnalysis,
                               ByRef Bw As SummaryTableBuilder.DesignSection,
                               ByRef AllFootings As List(Of FootingModule.Footing),
                               ByRef SB_X1 As Double,
                               ByRef SB_X2 As Double,
                               ByVal IsThereSeismic As Boolean,
                               ByRef e10 As Integer,
                               ByRef soil As SoilCodeDefaults.SoilCodeSet,
                               ByRef e11 As Integer,
                               ByRef isSTATIC As Boolean,
                               ByRef Delta_Fi As Double,
                               ByRef IsSlidingProbable As Boolean,
                               ByRef Nw As SlipPoint,
                               ByRef Lst As CountryLookup.ProjectModel)


            ' With no footings the method leaves every slice's BottomWaterForce untouched.
            If AllFootings.Count = 0 Then Return

            Dim i1, e8, e9 As Integer
            ' The starting value of Load_Factor is never used in a product: each footing replaces
            ' it through LoadFactorSlope_Footing before the slice loop reads it.
            Dim Load_Factor As Double = BinaryResources.GetDouble(9)
            ' e9 is the last slice index in the dimension given by BinaryResources.GetInt(1). It
            ' bounds both the per-slice accumulator and every slice loop below.
            e9 = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
            ' Ai_Yar is the last footing index visited; it is derived from the list count, so the
            ' loop covers the list from index BinaryResources.GetInt(1) up to it.
            Dim Ai_Yar As Integer = AllFootings.Count - BinaryResources.GetInt(0)

            Dim Ldg_Ang As String
            ' One accumulator per slice, indexed exactly like NewSlice.Slices; VB initialises the
            ' Double elements to zero, so sums start clean on each call.
            Dim L_F_(e9) As Double

            For e8 = BinaryResources.GetInt(1) To Ai_Yar

                ' Cleared before each footing so text set for the previous footing is not handed
                ' to the next factor call.
                Ldg_Ang = ""
                ' One factor per footing, computed from the footing, its list index, the sliding
                ' and static flags, the soil set, Delta_Fi and Nw's X and Y. The same factor then
                ' multiplies that footing's share in every slice.
                Load_Factor = LoadFactorSlope_Footing(e1,
                                                     AllFootings(e8),
                                                     e8,
                                                     Bw,
                                                     IsSlidingProbable,
                                                     soil,
                                                     e11,
                                                     Ldg_Ang,
                                                     e10,
                                                     isSTATIC,
                                                     Delta_Fi,
                                                     Nw.X,
                                                     Nw.Y)

                ' Every slice is tried for every footing; P_FootingWithinSlice receives the
                ' slice's X range and its two base levels to find the part of the footing load
                ' that falls inside it.
                For i1 = BinaryResources.GetInt(1) To e9
                    ' An exception for one footing-slice pair is swallowed, so that pair adds
                    ' nothing and the loop moves on to the next slice.
                    Try
                        L_F_(i1) += Load_Factor * FootingModule.P_FootingWithinSlice(AllFootings(e8), e1, SB_X1, SB_X2, NewSlice.Slices(i1).LeftX, NewSlice.Slices(i1).RightX, Bw, NewSlice.Slices(i1).BottomLeftY, NewSlice.Slices(i1).BottomLevel, Lst)
                    Catch ex As Exception

                    End Try
                Next
            Next

            ' Dividing the totals by |SB_X2 - SB_X1| turns them into per-width values; e.g. slice
            ' totals 30 and 12 with SB_X1 = 1 and SB_X2 = 4 become 10 and 4.
            If IsThereSeismic Then
                For i1 = BinaryResources.GetInt(1) To e9
                    L_F_(i1) /= Math.Abs(SB_X2 - SB_X1)
                Next i1
            End If


            ' Totals are added to, not written over, BottomWaterForce, so loads placed earlier by
            ' the other Qy_ methods stay in the slice.
            For i1 = BinaryResources.GetInt(1) To e9
                NewSlice.Slices(i1).BottomWaterForce += L_F_(i1)

            Next i1
        End Sub

        ''' <summary>
        ''' Places a single point load on the slice whose X range holds it, provided the load's
        ''' depth lies between the ground surface and the slip base at that X. The load is scaled by
        ''' SB_X1 over the height of the window from SB_X2 to SB_Y. At most one slice receives it,
        ''' because the method returns on the first match.
        ''' </summary>
        Public Sub Qy_PointLoad(ByRef e1 As Integer,
                                 ByRef Pn As LoadCalculator.PointLoad,
                                 ByRef NewSlice As SlopeAnalysis,
                                 ByRef Bw As SummaryTableBuilder.DesignSection,
                                 ByRef SB_X1 As Double, ByRef SB_X2 As Double, ByRef SB_Y As Double, ByRef Lst As CountryLookup.ProjectModel)

            Dim i1 As Integer
            ' Clamps the stage index to the last entry of IsActive. For example, e1 = 5 with an
            ' upper bound of 2 reads entry 2, so later stages reuse the last defined values; the
            ' same index is used for Depths and LoadValues.
            Dim e1j As Integer = Math.Min(e1, Pn.IsActive.GetUpperBound(BinaryResources.GetInt(1)))

            ' An inactive load at this stage adds nothing.
            If Pn.IsActive(e1j) = False Then Return
            ' The load's YCoord must lie inside the closed window SB_X2..SB_Y; the same two bounds
            ' give the divisor used when the load is added.
            If Pn.YCoord < SB_X2 Or Pn.YCoord > SB_Y Then Return

            For i1 = BinaryResources.GetInt(1) To NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
                ' The X test is half-open (LeftX included, RightX excluded). A load exactly on a
                ' shared edge therefore goes to the right-hand slice, and one exactly at the last
                ' slice's RightX matches no slice.
                If Not (Pn.XCoord >= NewSlice.Slices(i1).LeftX And Pn.XCoord < NewSlice.Slices(i1).RightX) Then
                    Continue For
                End If

                ' Zmn is the ground surface elevation at the load's X for the clamped stage.
                Dim Zmn As Double = SurfaceCalculations.Y_SurfaceGeneral(e1j, Pn.XCoord, Bw, Lst)
                ' Zmx is the slip base elevation at the load's X, interpolated linearly from
                ' BottomLeftY at LeftX to BottomLevel one DeltaX to the right. For example,
                ' BottomLeftY 2, BottomLevel 4, DeltaX 2, LeftX 10 and X 11 give 3.
                Dim Zmx As Double = (NewSlice.Slices(i1).BottomLevel - NewSlice.Slices(i1).BottomLeftY) / NewSlice.Slices(i1).DeltaX * (Pn.XCoord - NewSlice.Slices(i1).LeftX) + NewSlice.Slices(i1).BottomLeftY
                ' The depth must lie between base and surface, inclusive at both ends; a load
                ' above the ground or below the slip surface is not added.
                If Zmn >= Pn.Depths(e1j) And Pn.Depths(e1j) >= Zmx Then
                    ' Example: load 100, SB_X1 = 2, SB_Y = 5, SB_X2 = 1 gives 100 × 2 / 4 = 50
                    ' added to this slice; the Return stops further slices from being checked.
                    NewSlice.Slices(i1).BottomWaterForce += Pn.LoadValues(e1j) * SB_X1 / Math.Abs(SB_Y - SB_X2)
                    Return
                End If


            Next

        End Sub

        ''' <summary>
        ''' Treats each vehicle axle as two point positions, read at second index
        ''' BinaryResources.GetInt(1) and then BinaryResources.GetInt(0). Each position is placed
        ''' with the same Y-window, half-open X and depth tests as Qy_PointLoad. The axle load is
        ''' scaled by BinaryResources.GetDouble(17) and by SB_X1 / |SB_Y - SB_X2|. Each position
        ''' reaches at most one slice, and the two positions are handled independently.
        ''' </summary>
        Public Sub Qy_Vehicle(ByRef e1 As Integer,
                               ByRef Vl As LoadCalculator.Vehicle,
                               ByRef NewSlice As SlopeAnalysis,
                               ByRef Bw As SummaryTableBuilder.DesignSection,
                               ByRef SB_X1 As Double, ByRef SB_X2 As Double, ByRef SB_Y As Double, ByRef Lst As CountryLookup.ProjectModel)

            Dim i2 As Integer

            ' e1j clamps the stage to the last IsActive entry, as in Qy_PointLoad; all axle arrays
            ' are read at that stage.
            Dim e1j As Integer = Math.Min(e1, Vl.IsActive.GetUpperBound(BinaryResources.GetInt(1))), ko, Ce As Integer
            Dim TMP_Buf As Double

            If Vl.IsActive(e1j) = False Then Return

            ' Every axle listed in AxleOffset is visited; AxleOffset itself is used only for its
            ' bound.
            For ko = BinaryResources.GetInt(1) To Vl.AxleOffset.GetUpperBound(BinaryResources.GetInt(1))
                Ce = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
                ' A first position whose Y lies outside SB_X2..SB_Y is skipped, but the second
                ' position of the same axle is still tested.
                If Not (Vl.AxleYBounds(ko, BinaryResources.GetInt(1), e1j) < SB_X2 Or Vl.AxleYBounds(ko, BinaryResources.GetInt(1), e1j) > SB_Y) Then
                    For i2 = BinaryResources.GetInt(1) To Ce
                        If Vl.AxleXBounds(ko, BinaryResources.GetInt(1), e1j) >= NewSlice.Slices(i2).LeftX And Vl.AxleXBounds(ko, BinaryResources.GetInt(1), e1j) < NewSlice.Slices(i2).RightX Then
                            Dim Z_Surface As Double = SurfaceCalculations.Y_SurfaceGeneral(e1j, Vl.AxleXBounds(ko, BinaryResources.GetInt(1), e1j), Bw, Lst)
                            ' TMP_Buf is the slip base elevation interpolated at the position's X,
                            ' the same formula as in Qy_PointLoad.
                            TMP_Buf = (NewSlice.Slices(i2).BottomLevel - NewSlice.Slices(i2).BottomLeftY) / NewSlice.Slices(i2).DeltaX * (Vl.AxleXBounds(ko, BinaryResources.GetInt(1), e1j) - NewSlice.Slices(i2).LeftX) + NewSlice.Slices(i2).BottomLeftY
                            If Z_Surface >= Vl.AxleZValues(ko, BinaryResources.GetInt(1), e1j) And Vl.AxleZValues(ko, BinaryResources.GetInt(1), e1j) >= TMP_Buf Then
                                ' Exit For leaves only the slice loop, so the second position and
                                ' the remaining axles are still processed.
                                NewSlice.Slices(i2).BottomWaterForce += BinaryResources.GetDouble(17) * Vl.AxleLoad(ko) * SB_X1 / Math.Abs(SB_Y - SB_X2)
                                Exit For
                            End If
                        End If
                    Next
                End If

                ' The second position repeats the steps above with index
                ' BinaryResources.GetInt(0); it is added whether or not the first position found a
                ' slice.
                If Not (Vl.AxleYBounds(ko, BinaryResources.GetInt(0), e1j) < SB_X2 Or Vl.AxleYBounds(ko, BinaryResources.GetInt(0), e1j) > SB_Y) Then
                    For i2 = BinaryResources.GetInt(1) To Ce
                        If Vl.AxleXBounds(ko, BinaryResources.GetInt(0), e1j) >= NewSlice.Slices(i2).LeftX And Vl.AxleXBounds(ko, BinaryResources.GetInt(0), e1j) < NewSlice.Slices(i2).RightX Then
                            Dim Z_Surface As Double = SurfaceCalculations.Y_SurfaceGeneral(e1j, Vl.AxleXBounds(ko, BinaryResources.GetInt(0), e1j), Bw, Lst)
                            TMP_Buf = (NewSlice.Slices(i2).BottomLevel - NewSlice.Slices(i2).BottomLeftY) / NewSlice.Slices(i2).DeltaX * (Vl.AxleXBounds(ko, BinaryResources.GetInt(0), e1j) - NewSlice.Slices(i2).LeftX) + NewSlice.Slices(i2).BottomLeftY
                            If Z_Surface >= Vl.AxleZValues(ko, BinaryResources.GetInt(0), e1j) And Vl.AxleZValues(ko, BinaryResources.GetInt(0), e1j) >= TMP_Buf Then
                                NewSlice.Slices(i2).BottomWaterForce += BinaryResources.GetDouble(17) * Vl.AxleLoad(ko) * SB_X1 / Math.Abs(SB_Y - SB_X2)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Spreads an area surcharge over the slices lying wholly within the X extent of its
        ''' outline. Each such slice whose vertical band contains Tr.Z receives the outline area
        ''' inside the slice's box, multiplied by a pressure that is scaled once for the call.
        ''' </summary>
        Public Sub Qy_UniformAreaSurcharge(ByRef e1 As Integer,
                                           ByRef Tr As UniformSurchargeTools.UniformSurcharge,
                                           ByRef NewSlice As SlopeAnalysis,
                                           ByRef SB_X1 As Double,
                                           ByRef SB_X2 As Double, ByRef SB_Y As Double)

            Dim i1 As Integer
            ' ms clamps the stage index to the last IsActive entry and is then used for LoadValues
            ' and Z.
            Dim ms As Integer = Math.Min(e1, Tr.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            If Tr.IsActive(ms) = False Then Return
            ' e03 and e02 are the largest and smallest outline X values, used to reject slices
            ' before any area is computed.
            Dim e03 As Double = GeometryHelpers.Array_FindMax(Tr.X)
            Dim e02 As Double = GeometryHelpers.Array_FindMin(Tr.X)
            Dim e4 As Integer = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim Sala As Double

            ' Sala is computed once for all slices, e.g. pressure 20, SB_X1 = 2, SB_Y = 5, SB_X2 =
            ' 1 gives 20 × 2 / 4 = 10.
            Sala = Tr.LoadValues(ms) * SB_X1 / Math.Abs(SB_Y - SB_X2)



            Dim xi_1 As Double
            Dim xi_2 As Double
            Dim Z_Max As Double
            Dim Z_Min As Double
            For i1 = BinaryResources.GetInt(1) To e4
                ' A slice that sticks out of the outline's X extent on either side is skipped
                ' entirely rather than clipped. With an outline spanning 0..10, a slice from 9 to
                ' 11 receives nothing.
                If NewSlice.Slices(i1).LeftX < e02 Then Continue For
                If NewSlice.Slices(i1).RightX > e03 Then Continue For
                xi_1 = NewSlice.Slices(i1).LeftX
                xi_2 = NewSlice.Slices(i1).RightX

                ' Z_Min and Z_Max apply the same BinaryResources.GetDouble(17) factor, one to the
                ' sum of the slice's two base levels and one to the sum of its LeftHead and
                ' RightHead; they give the band that Tr.Z must fall in.
                Z_Min = BinaryResources.GetDouble(17) * (NewSlice.Slices(i1).BottomLeftY + NewSlice.Slices(i1).BottomLevel)
                Z_Max = BinaryResources.GetDouble(17) * (NewSlice.Slices(i1).LeftHead + NewSlice.Slices(i1).RightHead)

                If Tr.Z(ms) > Z_Max Or Tr.Z(ms) < Z_Min Then Continue For
                ' The outline's area is taken inside the box bounded by the slice's RightX and
                ' LeftX and by SB_Y and SB_X2, so only the part of the outline within both the
                ' slice and the window counts.
                Dim Tp As Double = GeometryHelpers.Path_Area_WithinBoundaries(Tr.X, Tr.Y, NewSlice.Slices(i1).RightX, NewSlice.Slices(i1).LeftX, SB_Y, SB_X2) * Sala

                NewSlice.Slices(i1).BottomWaterForce += Tp

            Next


        End Sub

        ' Load of a building's footings (its grid of column footings) on the slices, as Qy_footings
        ' loads the section's footings: each footing's load within each slice at SB_X1, SB_X2 times
        ' the load factor, divided by |SB_X2 - SB_X1| when IsThereSeismic is set, as there.
        Public Sub Qy_Buildingfootings(ByRef e1 As Integer,
                                       ByRef NewSlice As SlopeAnalysis,
                                       ByRef Bw As SummaryTableBuilder.DesignSection,
                                       ByRef Feet(,) As FootingModule.Footing,
                                       ByRef SB_X1 As Double,
                                       ByRef SB_X2 As Double,
                                       ByVal IsThereSeismic As Boolean,
                                       ByRef Load_Factor As Double,
                                       ByRef Lst As CountryLookup.ProjectModel)
            Dim i1 As Integer
            ' This method indexes slices from a literal 0 and bounds them with dimension 0, unlike
            ' the BinaryResources indices used elsewhere in the class.
            Dim e9 As Integer = NewSlice.Slices.GetUpperBound(0)
            ' Width is computed once and guarded below: the division is skipped when Width is 0.
            Dim Width As Double = Math.Abs(SB_X2 - SB_X1)
            ' For Each over the two-dimensional Feet array visits every element in both
            ' dimensions.
            For Each Foot As FootingModule.Footing In Feet
                For i1 = 0 To e9
                    Try
                        Dim P As Double = Load_Factor * FootingModule.P_FootingWithinSlice(Foot, e1, SB_X1, SB_X2, NewSlice.Slices(i1).LeftX, NewSlice.Slices(i1).RightX, Bw, NewSlice.Slices(i1).BottomLeftY, NewSlice.Slices(i1).BottomLevel, Lst)
                        ' Dividing each footing-slice share separately gives the same slice total
                        ' as dividing the sum once, because the division is linear.
                        If IsThereSeismic AndAlso Width > 0 Then P /= Width
                        ' An exception from one footing-slice pair is caught below, so that pair
                        ' adds nothing while the other pairs still do.
                        NewSlice.Slices(i1).BottomWaterForce += P
                    Catch ex As Exception

                    End Try
                Next
            Next
        End Sub


        ''' <summary>
        ''' Sums the contributions of the line loads and strip surcharges that are active at stage
        ''' e1. Each load gets its own factor from LoadFactorSlope_LineLoad or
        ''' LoadFactorSlope_StripSurcharge, and MQx_LineLoad or MQx_StripLoad turns it into a value.
        ''' That value is weighted by (BinaryResources.GetInt(1) - Me.DR_Side) before it is added,
        ''' and the total starts from BinaryResources.GetDouble(8).
        ''' </summary>
        Public Function MQX_Loads(ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                          ByRef e1 As Integer,
                                          ByRef Bw As SoilCodeDefaults.SoilCodeSet,
                                          ByRef NewSlice As SlopeAnalysis,
                                          ByRef CurSurf As SlipPoint,
                                          ByRef SSV As Boolean,
                                          ByRef NCP As Integer,
                                          ByRef IsUP_Sh As Boolean,
                                          ByRef C_S_X As Double,
                                          ByRef SB_X1 As Double, ByRef ms As Double,
                                          ByRef Lst As CountryLookup.ProjectModel) As Double
            Dim Yekun As Double = BinaryResources.GetDouble(8)
            Dim NCS As Double
            Dim Ldg_Ang As String

            ' Line loads are processed only when their count exceeds BinaryResources.GetInt(1),
            ' while surcharges below are processed for any non-zero count; the two lists are gated
            ' differently.
            If NewFEM.LineLoads.Count > BinaryResources.GetInt(1) Then
                ' The Try encloses the whole loop: an exception ends the remaining line loads but
                ' keeps what was already summed, and the surcharges are still processed.
                Try
                    Dim CTS_ As Integer = NewFEM.LineLoads.Count - BinaryResources.GetInt(0)
                    For i_NP As Integer = BinaryResources.GetInt(1) To CTS_
                        If NewFEM.LineLoads(i_NP).IsActive(e1) Then
                            ' The factor depends on the load and its index, the section, the SSV
                            ' and IsUP_Sh flags, NCP, C_S_X, Me.DR_Side and CurSurf's X and Y, so
                            ' it is recomputed for each load.
                            Dim Lf_ As Double = LoadFactorSlope_LineLoad(e1, NewFEM.LineLoads(i_NP), i_NP, NewFEM, SSV, Bw, NCP, Ldg_Ang, Me.DR_Side, IsUP_Sh, C_S_X, CurSurf.X, CurSurf.Y)
                            NCS = MQx_LineLoad(e1, NewFEM.LineLoads(i_NP), NewSlice, CurSurf, NewFEM, Lf_, Lst)
                            ' The same weight multiplies every line load and surcharge term.
                            Yekun += (BinaryResources.GetInt(1) - Me.DR_Side) * NCS
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            If NewFEM.Surcharges.Count <> 0 Then
                Try
                    ' c_s is the last surcharge index, derived from the count in the same way as
                    ' for the line loads.
                    Dim c_s As Integer = NewFEM.Surcharges.Count - BinaryResources.GetInt(0)
                    For i_NP As Integer = BinaryResources.GetInt(1) To c_s
                        If NewFEM.Surcharges(i_NP).IsActive(e1) Then
                            Dim Lf_ As Double = LoadFactorSlope_StripSurcharge(e1, NewFEM.Surcharges(i_NP), i_NP, SSV, NewFEM, Bw, NCP, Ldg_Ang, Me.DR_Side, IsUP_Sh, C_S_X, CurSurf.X, CurSurf.Y)

                            NCS = MQx_StripLoad(e1, NewFEM.Surcharges(i_NP), NewSlice, CurSurf, NewFEM, Lf_, Lst)
                            Yekun += (BinaryResources.GetInt(1) - Me.DR_Side) * NCS
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If

            Return Yekun

        End Function

        ''' <summary>
        ''' Returns PxLoads(e1) × lever arm × L_F. The lever arm Yekun is CurSurf.Y - ZPositions(e1)
        ''' when the load counts and keeps its starting value otherwise. A load on the wall always
        ''' counts. A surface load counts when its X lies within the slices' span. A buried load
        ''' counts only when it lies at or below the ground and above the slip base at its X.
        ''' </summary>
        Public Function MQx_LineLoad(ByRef e1 As Integer,
                                     ByRef Ln As LineLoads.LineLoad,
                                     ByRef NewSlice As SlopeAnalysis,
                                     ByVal CurSurf As SlipPoint,
                                     ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                     ByRef L_F As Double, ByRef Lst As CountryLookup.ProjectModel) As Double

            Dim Yekun As Double = BinaryResources.GetDouble(8)
            Dim ms As Integer
            Dim e4, Yar2 As Integer

            If Ln.IsActive(e1) Then

                If Ln.IsOnWall = False Then

                    e4 = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))

                    ' The span test includes both ends, from the first slice's LeftX to the last
                    ' slice's RightX.
                    If Ln.XPosition >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And Ln.XPosition <= NewSlice.Slices(e4).RightX Then
                        If Ln.IsSurface = True Then
                            Yekun = CurSurf.Y - Ln.ZPositions(e1)
                        Else
                            ' The surface elevation is rounded to an Integer with CInt before
                            ' comparing, e.g. surface 10.6 becomes 11, so a load at 10.8 is
                            ' treated as not above the ground.
                            ms = CInt(SurfaceCalculations.Y_SurfaceGeneral(e1, Ln.XPosition, NewFEM, Lst))
                            If Ln.ZPositions(e1) > ms Then
                                Yekun = BinaryResources.GetDouble(8)
                            Else
                                For i2 As Integer = BinaryResources.GetInt(1) To e4
                                    ' Both slice edges are inclusive here, so a load on a shared
                                    ' edge matches the left-hand slice first and the loop stops
                                    ' there.
                                    If Ln.XPosition >= NewSlice.Slices(i2).LeftX And Ln.XPosition <= NewSlice.Slices(i2).RightX Then
                                        ' Yar2 is the slip base elevation interpolated at the
                                        ' load's X and rounded by CInt, the same interpolation as
                                        ' in Qy_PointLoad.
                                        Yar2 = CInt(NewSlice.Slices(i2).BottomLeftY + (Ln.XPosition - NewSlice.Slices(i2).LeftX) * (NewSlice.Slices(i2).BottomLevel - NewSlice.Slices(i2).BottomLeftY) / NewSlice.Slices(i2).DeltaX)
                                        If Not (Ln.ZPositions(e1) > Yar2) Then Exit For
                                        Yekun = CurSurf.Y - Ln.ZPositions(e1)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                Else
                    Yekun = CurSurf.Y - Ln.ZPositions(e1)

                End If
            End If

            ' Example: PxLoads 10, CurSurf.Y 20 and ZPositions 8 give 10 × 12 × L_F. An uncounted
            ' load returns PxLoads × BinaryResources.GetDouble(8) × L_F.
            Return Ln.PxLoads(e1) * Yekun * L_F
        End Function

        ''' <summary>
        ''' Returns the strip surcharge's moment-type sum times L_F, using one of three layouts: on
        ''' a wall, on the surface, or buried. The surface and buried cases split the strip into c_s
        ''' pieces. Each piece adds force mi times the lever arm CurSurf.Y minus its centroid
        ''' elevation st, provided the centroid passes the span and position tests.
        ''' </summary>
        Public Function MQx_StripLoad(ByRef e1 As Integer,
                                      ByRef Sur As SurchargeCalculations.Surcharge,
                                      ByRef NewSlice As SlopeAnalysis,
                                      ByRef CurSurf As SlipPoint,
                                      ByRef NewFEM As SummaryTableBuilder.DesignSection, ByRef L_F As Double, ByRef Lst As CountryLookup.ProjectModel) As Double

            Dim Yekun As Double = BinaryResources.GetDouble(8)
            Dim ms, st, su As Double
            Dim pl As Double
            Dim xa, xb, Z1, Z2, za, zb, zc, zd, Ag As Double
            Dim ta, tb As Double
            Dim Z_l, Z_top, szl, mi As Double
            Dim Sz As Boolean
            ' c_s is the number of pieces the strip is split into; it also divides the X and Z
            ' spans into step sizes.
            Dim c_s As Integer = BinaryResources.GetInt(37)
            ' c_e is the last slice index, used for the right end of the slices' X span.
            Dim c_e As Integer = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim ISInside As Boolean


            Try

                ' Exit Try jumps past the whole block, so the function returns the current Yekun
                ' times L_F.
                If Not Sur.IsActive(e1) Then Exit Try
                If Sur.IsOnWall Then
                    pl = Sur.GetStageX(BinaryResources.GetInt(1), e1) + Sur.GetStageX(BinaryResources.GetInt(0), e1)
                    Z1 = Sur.GetZ(BinaryResources.GetInt(0), e1)
                    Z2 = Sur.GetZ(BinaryResources.GetInt(1), e1)

                    ' The wall resultant is the sum of the two end intensities times the height
                    ' between the two Z values, divided by BinaryResources.GetDouble(11).
                    Yekun = pl * Math.Abs(Z1 - Z2) / BinaryResources.GetDouble(11)
                    ' A zero resultant (equal Z values or zero intensities) ends the wall case
                    ' early.
                    If Yekun = BinaryResources.GetDouble(8) Then Exit Try

                    ' The branch picks the higher Z end so the height Z2 is never negative. The
                    ' centroid offset Ag from TrapezoidRight_Center is then subtracted from that
                    ' higher Z to get the resultant's elevation.
                    If Sur.GetZ(BinaryResources.GetInt(0), e1) <= Sur.GetZ(BinaryResources.GetInt(1), e1) Then
                        Z2 = Sur.GetZ(BinaryResources.GetInt(1), e1) - Sur.GetZ(BinaryResources.GetInt(0), e1)
                        Z1 = Sur.GetStageX(BinaryResources.GetInt(1), e1)
                        zb = Sur.GetStageX(BinaryResources.GetInt(0), e1)
                        Ag = GeometryHelpers.TrapezoidRight_Center(Z2, Z1, zb)
                        Z2 = Sur.GetZ(BinaryResources.GetInt(1), e1) - Ag


                    Else
                        Z2 = Sur.GetZ(BinaryResources.GetInt(0), e1) - Sur.GetZ(BinaryResources.GetInt(1), e1)
                        Z1 = Sur.GetStageX(BinaryResources.GetInt(0), e1)
                        zb = Sur.GetStageX(BinaryResources.GetInt(1), e1)
                        Ag = GeometryHelpers.TrapezoidRight_Center(Z2, Z1, zb)
                        Z2 = Sur.GetZ(BinaryResources.GetInt(0), e1) - Ag
                    End If
                    ' The resultant is multiplied by its lever arm, the distance from the
                    ' resultant's elevation up to CurSurf.Y.
                    Yekun *= (CurSurf.Y - Z2)

                ElseIf Sur.IsSurface Then
                    xb = Sur.GetX(BinaryResources.GetInt(0))
                    ' xa is the X step: the strip's X span divided into c_s equal parts.
                    xa = (xb - Sur.GetX(BinaryResources.GetInt(1))) / c_s

                    ta = Sur.GetX(BinaryResources.GetInt(1))
                    tb = Sur.GetZ(BinaryResources.GetInt(1), e1)
                    za = Sur.GetStageX(BinaryResources.GetInt(1), e1)
                    ' zc starts as the intensity difference between the two ends and becomes the
                    ' change per unit X just below.
                    zc = Sur.GetStageX(BinaryResources.GetInt(0), e1) - Sur.GetStageX(BinaryResources.GetInt(1), e1)

                    ' With both X ends equal, the surface case adds nothing and Yekun keeps its
                    ' starting value.
                    If Sur.GetX(BinaryResources.GetInt(0)) <> Sur.GetX(BinaryResources.GetInt(1)) Then
                        zc /= (Sur.GetX(BinaryResources.GetInt(0)) - Sur.GetX(BinaryResources.GetInt(1)))
                        For i_t As Integer = BinaryResources.GetInt(1) To c_s
                            Z1 = ta + xa
                            Z2 = za + zc * xa
                            ' Z_l is the ground elevation at the piece's end X, so the piece
                            ' follows the surface profile.
                            Z_l = SurfaceCalculations.Y_SurfaceGeneral(e1, Z1, NewFEM, Lst)
                            ' Ag is the piece's length along the ground, combining the step xa and
                            ' the rise Z_l - tb under Math.Sqrt.
                            Ag = Math.Sqrt((xa ^ BinaryResources.GetDouble(11)) + ((Z_l - tb) ^ BinaryResources.GetDouble(11)))
                            ' mi is the piece's force: the sum of its two end intensities times
                            ' Ag, divided by BinaryResources.GetDouble(11).
                            mi = (za + Z2) * Ag / BinaryResources.GetDouble(11)
                            ' Find_Centroid_TrapezoidVals writes the centroid X into ms and its
                            ' elevation into st; its Boolean result gates the contribution.
                            Sz = GeometryHelpers.Find_Centroid_TrapezoidVals(ta, tb, Z1, Z_l, za, Z2, ms, st)

                            ' Only pieces whose centroid X lies within the slices' span,
                            ' inclusive, are added.
                            If Sz AndAlso (ms >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And ms <= NewSlice.Slices(c_e).RightX) Then


                                zd = CurSurf.Y - st

                                Yekun += zd * mi

                            End If
                        Next
                    End If

                Else
                    xb = Sur.GetX(BinaryResources.GetInt(0))
                    ' For a buried strip both X and Z are stepped, xa and za being the per-piece
                    ' increments over c_s pieces.
                    xa = (xb - Sur.GetX(BinaryResources.GetInt(1))) / c_s
                    zb = Sur.GetZ(BinaryResources.GetInt(0), e1)
                    za = (zb - Sur.GetZ(BinaryResources.GetInt(1), e1)) / c_s

                    ta = Sur.GetX(BinaryResources.GetInt(1))
                    tb = Sur.GetZ(BinaryResources.GetInt(1), e1)
                    zc = Sur.GetStageX(BinaryResources.GetInt(1), e1)

                    If Sur.GetX(BinaryResources.GetInt(0)) <> Sur.GetX(BinaryResources.GetInt(1)) Then
                        ' Gap is the intensity change per unit X along the strip.
                        Dim Gap As Double = Sur.GetStageX(BinaryResources.GetInt(0), e1) - Sur.GetStageX(BinaryResources.GetInt(1), e1)
                        Gap /= (Sur.GetX(BinaryResources.GetInt(0)) - Sur.GetX(BinaryResources.GetInt(1)))
                        For i_t As Integer = BinaryResources.GetInt(1) To c_s
                            Z1 = ta + xa
                            Z2 = zc + Gap * xa
                            Z_l = CDbl(tb = za)
                            Ag = Math.Sqrt((xa ^ BinaryResources.GetDouble(11)) + ((Z_l - tb) ^ BinaryResources.GetDouble(11)))
                            mi = (zc + Z2) * Ag / BinaryResources.GetDouble(11)
                            Sz = GeometryHelpers.Find_Centroid_TrapezoidVals(ta, tb, Z1, Z_l, zc, Z2, ms, st)

                            ' The centroid must first lie within the slices' X span before the
                            ' ground and slip base are looked up there.
                            If ms >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And ms <= NewSlice.Slices(c_e).RightX Then


                                ' Z_top is the ground elevation above the centroid.
                                Z_top = SurfaceCalculations.Y_SurfaceGeneral(e1, ms, NewFEM, Lst)


                                ' Y_SlidingSurfaceBase writes the slip base elevation at the
                                ' centroid X into su and reports whether that X lies on the slip
                                ' surface.
                                ISInside = Y_SlidingSurfaceBase(NewSlice, ms, su)

                                ' A piece counts only when the centroid is found, lies on the slip
                                ' surface, and sits between the slip base and the ground,
                                ' inclusive.
                                If (ISInside And Sz) AndAlso
                           (st <= Z_top And st >= su) Then
                                    zd = CurSurf.Y - st
                                    Yekun += zd * mi
                                End If
                            End If
                        Next
                    Else
                        ' When both X ends are equal the strip is vertical, so each piece's length
                        ' is the Z step |za| instead of a sloped length.
                        za = (Sur.GetZ(BinaryResources.GetInt(0), e1) - Sur.GetZ(BinaryResources.GetInt(1), e1)) / c_s

                        ta = Sur.GetX(BinaryResources.GetInt(1))
                        Z1 = ta
                        tb = Sur.GetZ(BinaryResources.GetInt(1), e1)
                        zc = Sur.GetStageX(BinaryResources.GetInt(1), e1)

                        szl = Math.Abs(za)
                        For i_t As Integer = BinaryResources.GetInt(1) To c_s
                            mi = (zc + Z2) * szl / BinaryResources.GetDouble(11)
                            Sz = GeometryHelpers.Find_Centroid_TrapezoidVals(ta, tb, Z1, Z_l, zc, Z2, ms, st)
                            If ms >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And ms <= NewSlice.Slices(c_e).RightX Then
                                Z_top = SurfaceCalculations.Y_SurfaceGeneral(e1, ms, NewFEM, Lst)
                                ISInside = Y_SlidingSurfaceBase(NewSlice, ms, su)
                                If (ISInside And Sz) AndAlso
                       (st <= Z_top And st >= su) Then
                                    zd = CurSurf.Y - st
                                    Yekun += zd * mi
                                End If
                            End If
                        Next
                    End If

                End If

            Catch ex As Exception
                ' Any exception discards the partial sum by resetting Yekun to the same starting
                ' value used above.
                Yekun = BinaryResources.GetDouble(8)

            End Try

            Return Yekun * L_F

        End Function

        ''' <summary>
        ''' Returns Pressures × lever arm × L_F / TotWid for one footing. The lever arm is CurSurf.Y
        ''' - BaseElevation when the footing counts. The footing's centre must lie between
        ''' Me.BottomElevation and Me.CenterY, and within the slices' X span. A buried footing
        ''' counts only when its base is at or below the rounded ground and above the rounded slip
        ''' base at its centre X.
        ''' </summary>
        Public Function MQx_Footing(ByRef e1 As Integer,
                        ByRef NewF_ As FootingModule.Footing,
                                    ByRef NewSlice As SlopeAnalysis,
                                    ByVal CurSurf As SlipPoint,
                                    ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                    ByRef L_F As Double, ByRef Lst As CountryLookup.ProjectModel) As Double

            Dim Yekun As Double = BinaryResources.GetDouble(8)
            Dim ms As Integer
            Dim i_e, Yar2 As Integer

            Dim TotWid As Double

            ' NCP clamps the stage to the last IsActive entry and is used for Pressures and the
            ' surface lookup.
            Dim NCP As Integer = Math.Min(e1, NewF_.IsActive.GetUpperBound(BinaryResources.GetInt(1)))

            If NewF_.IsActive(NCP) = False Then Return Yekun
            ' TotWid comes from this instance's own CenterY and BottomElevation, not from
            ' NewSlice, and divides the result.
            TotWid = Me.CenterY - Me.BottomElevation

            i_e = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))

            ' Both tests are inclusive at each end; a footing outside either range keeps the
            ' starting lever arm.
            If (NewF_.CenterY >= Me.BottomElevation And NewF_.CenterY <= Me.CenterY) AndAlso
               (NewF_.CenterX >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And NewF_.CenterX <= NewSlice.Slices(i_e).RightX) Then

                If NewF_.IsSurface = True Then
                    Yekun = CurSurf.Y - NewF_.BaseElevation
                Else
                    ms = CInt(SurfaceCalculations.Y_SurfaceGeneral(NCP, NewF_.CenterX, NewFEM, Lst))
                    If NewF_.BaseElevation > ms Then
                        Yekun = BinaryResources.GetDouble(8)
                    Else
                        For i2 As Integer = BinaryResources.GetInt(1) To i_e
                            If NewF_.CenterX >= NewSlice.Slices(i2).LeftX And NewF_.CenterX <= NewSlice.Slices(i2).RightX Then
                                ' Yar2 is the interpolated slip base at the footing's centre X,
                                ' rounded by CInt.
                                Yar2 = CInt(NewSlice.Slices(i2).BottomLeftY + (NewF_.CenterX - NewSlice.Slices(i2).LeftX) * (NewSlice.Slices(i2).BottomLevel - NewSlice.Slices(i2).BottomLeftY) / NewSlice.Slices(i2).DeltaX)
                                If Not (NewF_.BaseElevation > Yar2) Then Exit For
                                Yekun = CurSurf.Y - NewF_.BaseElevation
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' Example: Pressures 50, lever arm 6, L_F 1.2 and TotWid 4 give 50 × 6 × 1.2 / 4 = 90.
            Return NewF_.Pressures(NCP) * Yekun * L_F / TotWid

        End Function

        ''' <summary>
        ''' Follows MQx_Footing but has no surface-load case. The point's depth is always tested
        ''' against the rounded ground and slip base at its X, and the load is used at the clamped
        ''' stage NCP. The result is LoadValues × lever arm × L_F / TotWid.
        ''' </summary>
        Public Function MQx_PointLoad(ByRef e1 As Integer,
                        ByRef NewPoint As LoadCalculator.PointLoad,
                                      ByRef NewSlice As SlopeAnalysis,
                                      ByVal CurSurf As SlipPoint,
                                      ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                      ByRef L_F As Double, ByRef Lst As CountryLookup.ProjectModel) As Double

            Dim Yekun As Double = BinaryResources.GetDouble(8)
            Dim ms As Integer
            Dim i_e, Yar2 As Integer

            Dim TotWid As Double

            Dim NCP As Integer = Math.Min(e1, NewPoint.IsActive.GetUpperBound(BinaryResources.GetInt(1)))

            If NewPoint.IsActive(NCP) = False Then Return Yekun
            TotWid = CenterY - BottomElevation

            i_e = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))

            ' The point's YCoord must lie between BottomElevation and CenterY, and its XCoord
            ' within the slices' span, both inclusive.
            If (NewPoint.YCoord >= BottomElevation And NewPoint.YCoord <= CenterY) AndAlso
               (NewPoint.XCoord >= NewSlice.Slices(BinaryResources.GetInt(1)).LeftX And NewPoint.XCoord <= NewSlice.Slices(i_e).RightX) Then

                ms = CInt(SurfaceCalculations.Y_SurfaceGeneral(NCP, NewPoint.XCoord, NewFEM, Lst))

                ' A point above the rounded ground keeps the starting lever arm, so it gives
                ' LoadValues × BinaryResources.GetDouble(8) × L_F / TotWid.
                If NewPoint.Depths(NCP) > ms Then
                    Yekun = BinaryResources.GetDouble(8)
                Else
                    For i2 As Integer = BinaryResources.GetInt(1) To i_e
                        If NewPoint.XCoord >= NewSlice.Slices(i2).LeftX And NewPoint.XCoord <= NewSlice.Slices(i2).RightX Then
                            Yar2 = CInt(NewSlice.Slices(i2).BottomLeftY + (NewPoint.XCoord - NewSlice.Slices(i2).LeftX) * (NewSlice.Slices(i2).BottomLevel - NewSlice.Slices(i2).BottomLeftY) / NewSlice.Slices(i2).DeltaX)
                            If Not (NewPoint.Depths(NCP) > Yar2) Then Exit For
                            Yekun = CurSurf.Y - NewPoint.Depths(NCP)

                            Exit For
                        End If
                    Next
                End If
            End If

            ' Like MQx_Footing, the result is divided by CenterY - BottomElevation of this
            ' instance.
            Return NewPoint.LoadValues(NCP) * Yekun * L_F / TotWid
        End Function

        ''' <summary>
        ''' Sums MQx_PointLoad over both positions of every axle by reusing one temporary PointLoad.
        ''' For each position the method writes that position's coordinates, depth and scaled axle
        ''' load into the object and calls MQx_PointLoad again. Buf starts at VB's default zero and
        ''' is returned unchanged when the vehicle is inactive.
        ''' </summary>
        Public Function MQx_Vehicle(ByRef e1 As Integer,
                                    ByRef NewVehicle As LoadCalculator.Vehicle,
                                    ByRef NewSlice As SlopeAnalysis,
                                    ByVal CurSurf As SlipPoint,
                                    ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                    ByRef L_F As Double, ByRef Lst As CountryLookup.ProjectModel) As Double

            Dim Buf As Double
            Dim NCP As Integer = Math.Min(e1, NewVehicle.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            If NewVehicle.IsActive(NCP) = False Then Return Buf

            ' The temporary load is created for stage NCP, so only that stage's entries of Depths,
            ' LoadValues and IsActive are filled below.
            Dim NewPL As New LoadCalculator.PointLoad(NCP, TextDecoder.Decode("", 60750))

            For i1 As Integer = BinaryResources.GetInt(1) To NewVehicle.AxleOffset.GetUpperBound(BinaryResources.GetInt(1))
                Dim yekun As Double
                NewPL.XCoord = NewVehicle.AxleXBounds(i1, BinaryResources.GetInt(1), NCP)
                NewPL.YCoord = NewVehicle.AxleYBounds(i1, BinaryResources.GetInt(1), NCP)
                NewPL.Depths(NCP) = NewVehicle.AxleZValues(i1, BinaryResources.GetInt(1), NCP)
                ' The axle load is scaled by BinaryResources.GetDouble(17), the same factor
                ' Qy_Vehicle applies.
                NewPL.LoadValues(NCP) = NewVehicle.AxleLoad(i1) * BinaryResources.GetDouble(17)

                ' IsActive is set before the first call only; the second position reuses the same
                ' object, so the flag still holds.
                NewPL.IsActive(NCP) = CBool(BinaryResources.GetInt(0))

                ' NCP is passed as the stage, and MQx_PointLoad clamps it again against the
                ' temporary load's IsActive bound.
                yekun = MQx_PointLoad(NCP, NewPL, NewSlice, CurSurf, NewFEM, L_F, Lst)
                Buf += yekun

                NewPL.XCoord = NewVehicle.AxleXBounds(i1, BinaryResources.GetInt(0), NCP)
                NewPL.YCoord = NewVehicle.AxleYBounds(i1, BinaryResources.GetInt(0), NCP)
                NewPL.Depths(NCP) = NewVehicle.AxleZValues(i1, BinaryResources.GetInt(0), NCP)
                NewPL.LoadValues(NCP) = NewVehicle.AxleLoad(i1) * BinaryResources.GetDouble(17)

                yekun = MQx_PointLoad(NCP, NewPL, NewSlice, CurSurf, NewFEM, L_F, Lst)
                Buf += yekun
            Next

            Return Buf
        End Function

        ''' <summary>
        ''' Takes the area of the surcharge outline inside the box spanning the slices' X range and
        ''' this instance's BottomElevation to CenterY, together with the centroid the helper
        ''' returns. It returns area × pressure × L_F × (CurSurf.X - X_c) / |CenterY -
        ''' BottomElevation|. An inactive or non-positive area gives zero.
        ''' </summary>
        Public Function MQx_UniformAreaSurcharge(ByRef e1 As Integer,
                                                 ByRef Tr As UniformSurchargeTools.UniformSurcharge,
                                    ByRef NewSlice As SlopeAnalysis,
                                    ByVal CurSurf As SlipPoint,
                                    ByRef NewFEM As SummaryTableBuilder.DesignSection,
                                    ByRef L_F As Double) As Double

            Dim e2 As Integer = Math.Min(e1, Tr.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
            Dim CS As Double
            Dim e4 As Integer
            Dim loadArea As Double
            Dim X_c, Y_c As Integer

            If Tr.IsActive(e2) = False Then Return CS

            e4 = NewSlice.Slices.GetUpperBound(BinaryResources.GetInt(1))
            ' An exception anywhere in the block is swallowed, and CS is returned as it was, zero
            ' unless the final assignment ran.
            Try
                Dim LoadLenght As Double = Math.Abs(CenterY - BottomElevation)

                ' The slice bounds are passed right before left and top before bottom. X_c and Y_c
                ' are Integer variables receiving the centroid.
                loadArea = GeometryHelpers.Path_Area_WithinBoundaries(Tr.X, Tr.Y, NewSlice.Slices(e4).RightX, NewSlice.Slices(BinaryResources.GetInt(1)).LeftX, CenterY, BottomElevation, X_c, Y_c)

                If loadArea > BinaryResources.GetDouble(8) Then
                    ' Example: area 3, pressure 10, L_F 1, CurSurf.X 8, X_c 5 and LoadLenght 6
                    ' give 3 × 10 × 1 × 3 / 6 = 15.
                    CS = loadArea * Tr.LoadValues(e2) * L_F * (CurSurf.X - X_c) / LoadLenght
                End If
            Catch ex As Exception

            End Try

            Return CS
        End Function

        ''' <summary>
        ''' Sums BottomWaterForce over every slice, which is the total placed by the Qy_ methods
        ''' plus any value the slices already held. A missing array, or an upper bound below
        ''' BinaryResources.GetInt(1), returns BinaryResources.GetDouble(8).
        ''' </summary>
        Public Function GetTotalQyLoad() As Double
            If Me.Slices Is Nothing Then Return BinaryResources.GetDouble(8)
            If Me.Slices.GetUpperBound(BinaryResources.GetInt(1)) < BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(8)
            Dim Buf As Double
            For i As Integer = BinaryResources.GetInt(1) To Me.Slices.GetUpperBound(BinaryResources.GetInt(1))
                Buf += Me.Slices(i).BottomWaterForce
            Next
            Return Buf

        End Function

        ''' <summary>
        ''' Sums LoadFactor × Curvature × (RS_X - Moment) over the slices of RS_2. For example,
        ''' terms 2 × 1 × (5 - 3) = 4 and 1 × 3 × (5 - 9) = -12 give -8. When SSV is set, i1 equals
        ''' BinaryResources.GetInt(0) and the sum is below BinaryResources.GetDouble(8), the sum's
        ''' absolute value is returned instead, so -8 would become 8.
        ''' </summary>
        Public Function M_seismic_AX(ByRef RS_2 As SlopeAnalysis,
                                     ByRef RS_X As Double,
                                     ByRef SSV As Boolean,
                                     ByRef i1 As Integer) As Double
            Dim Sala As Double
            For i As Integer = BinaryResources.GetInt(1) To RS_2.Slices.GetUpperBound(BinaryResources.GetInt(1))
                Sala += RS_2.Slices(i).LoadFactor * RS_2.Slices(i).Curvature * (RS_X - RS_2.Slices(i).Moment)
            Next

            If SSV = True AndAlso (i1 = BinaryResources.GetInt(0) And Sala < BinaryResources.GetDouble(8)) Then Sala = Math.Abs(Sala)
            Return Sala
        End Function

    End Class


End Module
