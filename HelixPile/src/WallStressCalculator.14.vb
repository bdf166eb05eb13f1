Partial Friend Module WallStressCalculator

    ''' <summary>
    ''' Spreads one footing's load over the segments of surface line ysur for stage nosc and adds
    ''' the resulting intensities into column nosc of ysur.qy. Each segment's share is scaled by the
    ''' soil code factor, divided by the spread depth and then by the segment's horizontal length.
    ''' </summary>
    Public Sub Calc_RT_Line_FootingSur(ByRef nosc As Integer, ByRef ysur As SectionGeometry.RtLine, ByRef ftg As FootingModule.Footing, ByRef Omega As WallAnalysis.WallSolver, ByRef DL As Double, ByRef FS As Double, ByRef SP As StageListHelpers.StageSettings,
                               ByRef nom As Integer, ByRef Sect As SummaryTableBuilder.DesignSection, ByRef SoilCode As SoilCodeDefaults.SoilCodeSet, ByVal YOffsetUp As Double, ByVal YOffsetDown As Double,
                               ByRef SP_DesignEdgePressure As WallAnalysis.RetainingWall, ByRef uf As CountryLookup.ProjectModel, ByVal Is_EnvM As Boolean)
        Dim i As Integer
        Dim nLoads As Integer
        Dim SoilLoadOnFooting, SoilPEPLoadOnFooting As Double
        Dim Pstrip As Double ' Line load P/m on the strip
        Dim PrevPoint, NextPoint As Double
        Dim lsedge, y1sur As Double ' Y-coordinates of the surface points
        Dim p_FtgX1, p_FtgX2 As Double ' Edge coordinates of the footing
        Dim FPEP As Double
        Dim Biy As Double
        Dim Ydepth As Double
        ' These give a band around Omega.RES.y from the two offsets, but each segment below
        ' replaces Ylow and Yhigh with a band based on depth.
        Dim Ylow As Double = Omega.RES.y - YOffsetDown
        Dim Yhigh As Double = Omega.RES.y + YOffsetUp

        Try
            ' Only the first soil code case supplies the factor. Is_EnvM swaps F_LP for F_LPfavor,
            ' and that single factor multiplies every segment's load.
            FPEP = SoilCode.Cases(0).F_LP
            If Is_EnvM Then
                FPEP = SoilCode.Cases(0).F_LPfavor
            End If

            ' A footing that is inactive at this stage leaves ysur.qy untouched.
            If ftg.IsActive(nosc) Then

                ' Projected width of the footing
                Biy = ftg.BaseWidthX * System.Math.Sin(ftg.THETA * (2 * System.Math.PI) / 360) + ftg.BaseWidthY * System.Math.Cos(ftg.THETA * (2 * System.Math.PI) / 360)

                'Determine the edge coordinates of the footing
                p_FtgX1 = ftg.CenterX - ftg.BaseWidthX / 2
                ' The footing's X edges are CenterX ± BaseWidthX/2; for example, CenterX 5 and
                ' width 2 give 4 and 6. Biy above converts THETA from degrees to radians, so THETA
                ' 0 gives BaseWidthY and THETA 90 gives BaseWidthX.
                p_FtgX2 = ftg.CenterX + ftg.BaseWidthX / 2

                ' Exceptions here are caught and discarded. Because qy is only added to after
                ' every segment has been processed, a failure inside the segment loop leaves qy
                ' unchanged for this footing.
                Try
                    ' Without x points or IsAtBot data the line receives no footing load.
                    If ysur.xp IsNot Nothing AndAlso ysur.IsAtBot IsNot Nothing Then
                        ' Check to see if the end is open
                        nLoads = ysur.xp.GetUpperBound(0)
                        ' Only lines whose first and last x differ are loaded. A single-point line
                        ' (nLoads = 0) compares a point with itself and is skipped.
                        If ysur.xp(0) <> ysur.xp(nLoads) Then
                            ' Holds one value per surface point, starting at zero, so this
                            ' footing's contribution is built completely before it is merged into
                            ' qy.
                            Dim Ftg_qy(nLoads) As Double

                            ' Each pass handles the segment from point i to point i+1, so nLoads+1
                            ' points give nLoads segments.
                            For i = 0 To nLoads - 1
                                SoilLoadOnFooting = 0
                                SoilPEPLoadOnFooting = 0

                                ' The start point supplies lsedge, which sets the spread depth for
                                ' the whole segment.
                                PrevPoint = ysur.xp(i)
                                lsedge = ysur.yp(i)
                                NextPoint = ysur.xp(i + 1)
                                y1sur = ysur.yp(i + 1)

                                SurfaceCalculations.Y_Surface(nosc, PrevPoint, SP, SP_DesignEdgePressure, uf, False)
                                SurfaceCalculations.Y_Surface(nosc, NextPoint, SP, SP_DesignEdgePressure, uf, False)

                                ' Spread of the footing load down to the surface
                                Ylow = Omega.RES.y - (Biy + ftg.BaseElevation - lsedge) * 0.5
                                ' The band spans half of (Biy + BaseElevation − lsedge) on each
                                ' side of Omega.RES.y. For example, Biy 2, BaseElevation 10 and
                                ' lsedge 8 give an extent of 4, so the band runs from RES.y−2 to
                                ' RES.y+2.
                                Yhigh = Omega.RES.y + (Biy + ftg.BaseElevation - lsedge) * 0.5
                                ' Uses the same extent as the band (4 in that example), but as an
                                ' absolute value so it can divide the load.
                                Ydepth = System.Math.Abs(Biy + ftg.BaseElevation - lsedge)

                                Pstrip = 0
                                ' The footing load falling between the two segment x values and
                                ' inside the Y band is multiplied by the code factor.
                                Pstrip = FPEP * FootingModule.P_FootingWithinSlice(ftg, nosc, Ylow, Yhigh, PrevPoint, NextPoint, Sect, lsedge, y1sur, uf)

                                ' A zero depth skips the division, so the load stays unspread
                                ' rather than causing a division by zero.
                                If Ydepth > 0 Then
                                    Pstrip /= Ydepth
                                End If

                                ' Segments that carry no load leave their Ftg_qy entries as they
                                ' are.
                                If Pstrip <> 0 Then
                                    ' Dividing by the horizontal segment length gives an
                                    ' intensity; for example, a Pstrip of 12 over a segment from x
                                    ' 2 to x 5 gives 4.
                                    SoilLoadOnFooting = Pstrip / System.Math.Abs(PrevPoint - NextPoint)
                                    SoilPEPLoadOnFooting = Pstrip / System.Math.Abs(PrevPoint - NextPoint)
                                    ' Both ends of the segment get the same intensity. A point
                                    ' shared with the next segment is overwritten whenever that
                                    ' next segment carries load, so it ends up with the later
                                    ' segment's value.
                                    Ftg_qy(i) = SoilLoadOnFooting
                                    Ftg_qy(i + 1) = SoilPEPLoadOnFooting
                                End If
                            Next
                            ' Each footing's values are added to qy, so footings on the same line add up.
                            For i = 0 To nLoads
                                ' Only the column for stage nosc changes, and earlier values in it
                                ' are kept.
                                ysur.qy(i, nosc) += Ftg_qy(i)
                            Next

                        End If

                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies Calc_RT_Line_FootingSur to each footing in the list that is active at stage nosc, so
    ''' all of them add into the same ysur.qy column.
    ''' </summary>
    Public Sub Calc_RT_LineFootingsSur(ByRef nosc As Integer, ByRef ysur As SectionGeometry.RtLine, ByRef ftgs As List(Of FootingModule.Footing), ByRef Omega As WallAnalysis.WallSolver, ByRef DL As Double, ByRef FS As Double, ByRef SP As StageListHelpers.StageSettings,
                                   ByRef nom As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef Sect As SummaryTableBuilder.DesignSection, ByRef SoilCode As SoilCodeDefaults.SoilCodeSet,
                                   ByRef SP_DesignEdgePressure As WallAnalysis.RetainingWall, ByRef uf As CountryLookup.ProjectModel, ByRef GammaDense As Double, ByVal Is_EnvM As Boolean)
        'It calculates the foundation load of extended footings as a line load

        If ftgs.Count <> 0 Then
            ' An empty list does nothing.
            Dim i As Integer
            ' Half of GammaDense, but never less than 1; for example, 18 gives 9 and 1.5 gives 1.
            Dim GammaWaterTable As Double = GammaDense * 0.5
            GammaWaterTable = System.Math.Max(GammaWaterTable, 1)

            ' The same value is used for both band offsets, so the starting band in the callee is
            ' symmetric about Omega.RES.y.
            Dim GammaWallTable As Double = GammaWaterTable
            Try
                'Check for existing footings
                For i = 0 To ftgs.Count - 1

                    If ftgs(i).IsActive(nosc) Then
                        ' In this call Omega.RES.y takes the FS position, and the two gamma values
                        ' take the YOffsetUp and YOffsetDown positions. The callee checks IsActive
                        ' again.
                        Calc_RT_Line_FootingSur(nosc, ysur, ftgs(i), Omega, DL, Omega.RES.y, SP, nom, Sect, SoilCode, GammaWaterTable, GammaWallTable, SP_DesignEdgePressure, uf, Is_EnvM)
                    End If

                Next
            Catch ex As Exception
            End Try
        End If

    End Sub

    Public Sub Calc_RT_Line_BuildingsSur(ByRef nosc As Integer, ByRef buildings As List(Of BuildingModel.Building), ByRef ysur As SectionGeometry.RtLine, ByRef Omega As WallAnalysis.WallSolver, ByRef DL As Double, ByRef FS As Double, ByRef SP As StageListHelpers.StageSettings,
                                   ByRef nom As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef Sect As SummaryTableBuilder.DesignSection, ByRef SoilCode As SoilCodeDefaults.SoilCodeSet,
                                   ByRef SP_DesignEdgePressure As WallAnalysis.RetainingWall, ByRef uf As CountryLookup.ProjectModel, ByRef GammaDense As Double, ByVal Is_EnvM As Boolean)
        'It calculates the foundation load of the buildings active at stage nosc: their footings (Foot) as line loads, as Calc_RT_LineFootingsSur does for the project's footings
        If buildings Is Nothing Then Exit Sub
        ' Building loads pile onto the same qy column as any footings already applied to the line.
        For Each building As BuildingModel.Building In buildings
            ' Skips a building whose IsActive array is missing, is too short for stage nosc, or is
            ' False at nosc, so indexing never goes out of range.
            If building.IsActive Is Nothing OrElse nosc > building.IsActive.GetUpperBound(0) OrElse Not building.IsActive(nosc) Then Continue For
            If building.Foot Is Nothing Then Continue For
            ' A new list is built for each building, leaving out null footings, so the callee
            ' never sees a Nothing entry.
            Dim ftgs As New List(Of FootingModule.Footing)
            For Each ftg As FootingModule.Footing In building.Foot
                If ftg IsNot Nothing Then ftgs.Add(ftg)
            Next
            ' The building's own footings are handled exactly like project footings, with the same
            ' gamma and factor rules.
            Calc_RT_LineFootingsSur(nosc, ysur, ftgs, Omega, DL, FS, SP, nom, SoilLayers, Sect, SoilCode, SP_DesignEdgePressure, uf, GammaDense, Is_EnvM)
        Next
    End Sub

    ''' <summary>
    ''' Adds the top-of-wall strip effects of every footing active at stage nosc onto the caller's
    ''' running totals. The totals are not cleared here, so the caller must set them to zero before
    ''' the first call.
    ''' </summary>
    Public Sub Calc_RT_Wall_FootingsOnTop(ByRef nosc As Integer, ByRef ftgs As List(Of FootingModule.Footing), ByRef WL As WallData, ByRef SP_DesignEdgePressure As WallAnalysis.RetainingWall, ByRef SP As StageListHelpers.StageSettings, ByRef nom As Integer,
                                        ByRef DL As Double, ByRef FS As Double, ByRef P_Stripftgwithsur As Double, ByRef PF_Stripftgwithsur As Double, ByRef P_Stripfootingsurforces As Double, ByRef PF_Stripfootingsurforces As Double, ByRef PL_Stripfootingsurforces As Double, ByRef DLoffoot As Double, ByRef DLfootoffoot As Double, ByRef uf As CountryLookup.ProjectModel)

        Try
            Dim i As Integer
            Dim Poffoot As Double
            Dim PfSeismicsurcharge As Double
            Dim PpsurDL As Double
            Dim Pxftgwithsur As Double
            Dim Plftgwithsur As Double
            Dim LZsur As Double

            ' An exception stops the loop, and totals from the footings already handled are kept.
            For i = 0 To ftgs.Count - 1
                'Don't include inactive footings
                If ftgs(i).IsActive(nosc) Then
                    'Compute the forces due to the footing and the surcharge.
                    Poffoot = 0
                    ' The per-footing results are set to zero for each footing, so one footing's
                    ' values never carry into the next.
                    PfSeismicsurcharge = 0
                    PpsurDL = 0
                    Pxftgwithsur = 0
                    LZsur = 0
                    Plftgwithsur = 0

                    ' DLfootoffoot is passed straight through rather than summed here.
                    Calc_RT_Wall_FootingOnTop(nosc, ftgs(i), WL, SP_DesignEdgePressure, SP, nom, DL, FS, Poffoot, PfSeismicsurcharge, PpsurDL, Pxftgwithsur, Plftgwithsur, LZsur, DLfootoffoot, uf)
                    'Add results to the totals
                    P_Stripftgwithsur = P_Stripftgwithsur + Poffoot
                    ' The results are mapped to totals as follows: Poffoot to P_Stripftgwithsur,
                    ' PfSeismicsurcharge to PF_Stripftgwithsur, PpsurDL to
                    ' P_Stripfootingsurforces, Pxftgwithsur to PF_Stripfootingsurforces, LZsur to
                    ' DLoffoot, and Plftgwithsur to PL_Stripfootingsurforces.
                    PF_Stripftgwithsur = PF_Stripftgwithsur + PfSeismicsurcharge
                    P_Stripfootingsurforces = P_Stripfootingsurforces + PpsurDL
                    PF_Stripfootingsurforces = PF_Stripfootingsurforces + Pxftgwithsur
                    DLoffoot = DLoffoot + LZsur
                    PL_Stripfootingsurforces = PL_Stripfootingsurforces + Plftgwithsur
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Turns the part of a footing that lies on the wall top and within this section's tributary
    ''' width into a vertical line load. That load is then passed to Calc_RT_MlineLoad, which fills
    ''' the force outputs.
    ''' </summary>
    Public Sub Calc_RT_Wall_FootingOnTop(ByRef nosc As Integer, ByRef ftg As FootingModule.Footing, ByRef WL As WallData, ByRef SP_DesignEdgePressure As WallAnalysis.RetainingWall, ByRef SP As StageListHelpers.StageSettings, ByRef nom As Integer, ByRef DL As Double, ByRef FS As Double, ByRef Poffoot As Double,
                                          ByRef PfSeismicsurcharge As Double, ByRef PpsurDL As Double, ByRef Pxftgwithsur As Double, ByRef Plftgwithsur As Double, ByRef LZsur As Double, ByRef DLfootoffoot As Double, ByRef uf As CountryLookup.ProjectModel)
        'Calculates the strip load from a footing on the top of the wall
        Dim Xs As Double

        Try
            ' The X window is inclusive at both ends, from X to X + TopSpacingMin.
            If ftg.IsActive(nosc) = False Then Exit Sub

            'Exclude footings to the left or right of the top of the wall
            If ftg.CenterX < SP_DesignEdgePressure.X Or ftg.CenterX > SP_DesignEdgePressure.X + WL.TopSpacingMin Then Exit Sub

            'Exclude footings that are not at the top of the wall
            If ftg.BaseElevation <> SP_DesignEdgePressure.Top Then Exit Sub

            'Tributary width of the wall section
            Dim HalfSpacing As Double = SP_DesignEdgePressure.WallSpacing() * 0.5
            ' The tributary band is Y ± half the wall spacing; for example, Y 10 and spacing 4
            ' give a band from 8 to 12.
            Dim HalfSpacing2 As Double = HalfSpacing
            Dim startX As Double = SP_DesignEdgePressure.Y - HalfSpacing
            Dim endX As Double = SP_DesignEdgePressure.Y + HalfSpacing2

            'Projected width of the footing
            Dim Biy As Double = ftg.BaseWidthX * System.Math.Sin(ftg.THETA * (2 * System.Math.PI) / 360) + ftg.BaseWidthY * System.Math.Cos(ftg.THETA * (2 * System.Math.PI) / 360)

            ' Each footing edge is clamped into the band. For example, CenterY 11 and Biy 3 give
            ' 9.5 to 12.5, which clamps to 9.5 to 12, so the overlap is 2.5.
            Dim sfx As Double = ftg.CenterY - Biy / 2
            Dim efx As Double = ftg.CenterY + Biy / 2
            If sfx < startX Then
                sfx = startX
            ElseIf sfx >= startX And sfx <= endX Then
                sfx = sfx
            Else
                sfx = endX
            End If
            If efx < startX Then
                efx = startX
            ElseIf efx >= startX And efx <= endX Then
                efx = efx
            Else
                efx = endX
            End If

            'Length of the footing that lies within the wall section
            Xs = efx - sfx
            ' A footing entirely outside the band has both edges clamped to the same bound, giving
            ' a zero overlap, so the method exits before any load is made.
            If Xs = 0 Then Exit Sub

            ' The stage pressure is scaled by the fraction of the projected width inside the band;
            ' for example, pressure 30 × 2.5 / 3 = 25.
            Dim Pz As Double = ftg.Pressures(nosc) * Xs / Biy

            Dim PointLoadFootings As New LineLoads.LineLoad()
            ' The arrays are sized to the footing's stage count, but only the entries at index
            ' nosc are filled. PxLoads stays zero, so the load is purely vertical.
            Dim nStage As Integer = ftg.IsActive.GetUpperBound(0)
            ReDim Preserve PointLoadFootings.ZPositions(nStage)
            ReDim Preserve PointLoadFootings.PzLoads(nStage)
            ReDim Preserve PointLoadFootings.PxLoads(nStage)
            ReDim Preserve PointLoadFootings.ZPositions(nStage)
            ReDim Preserve PointLoadFootings.IsActive(nStage)
            PointLoadFootings.IsActive(nosc) = True
            PointLoadFootings.ZPositions(nosc) = ftg.BaseElevation
            PointLoadFootings.PzLoads(nosc) = Pz
            ' In the call below, the outputs are given in a different order from this method's own
            ' parameters (PfSeismicsurcharge, Poffoot, Pxftgwithsur, PpsurDL), so each result is
            ' bound by position.
            PointLoadFootings.XPosition = ftg.CenterX

            'calculate the line load.
            Calc_RT_MlineLoad(nosc,
                              PointLoadFootings,
                              WL,
                              SP_DesignEdgePressure,
                              SP,
                              DL,
                              FS,
                              PfSeismicsurcharge,
                              Poffoot,
                              Pxftgwithsur,
                              PpsurDL,
                              nom,
                              Plftgwithsur,
                              LZsur,
                              DLfootoffoot,
                              uf)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload applies a factor of 1 to both soil and concrete. It sends non-permanent strip
    ''' loads to the first set of totals and permanent ones to the *_Perm totals.
    ''' </summary>
    Public Sub Calc_RT_WallStripLoads_Mx(ByRef nosc As Integer, ByRef stps_sur As List(Of SurchargeCalculations.Surcharge), ByRef WL As WallData, ByRef SP As StageListHelpers.StageSettings,
                                      ByRef DL As Double, ByRef Z_top As Double, ByRef Mx_OT As Double, ByRef Mx_R As Double, ByRef Px_OT As Double,
                                      ByRef Px_R As Double, ByRef Ps As Double, ByRef q_DLoffoot As Double, ByRef q_FSsurAllSur As Double,
                                      ByRef Mx_OT_Perm As Double, ByRef Mx_R_Perm As Double, ByRef Px_OT_Perm As Double, ByRef Px_R_Perm As Double, ByRef q_DLoffootPerm As Double, ByRef q_FSsurAllSurPerm As Double)

        ' With no strip loads, every total is left unchanged.
        If stps_sur.Count <> 0 Then
            Dim i As Integer
            Dim Gamma As Double = 1

            'Check for existing strip loads
            Try
                Gamma = 1
                For i = 0 To stps_sur.Count - 1

                    'Check to see if the strip load is active
                    If stps_sur(i).IsActive(nosc) Then

                        ' The load type decides which set of accumulators the moments and forces
                        ' go to. Ps is shared by both.
                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(stps_sur(i).Type) = False Then
                            Calc_RT_WallStripLoad_Mx(nosc, stps_sur(i), WL, SP, DL, Z_top, Mx_OT, Mx_R, Px_OT, Px_R, Ps, q_DLoffoot, q_FSsurAllSur, Gamma, Gamma)
                        Else 'else the strip load is permanent
                            Calc_RT_WallStripLoad_Mx(nosc, stps_sur(i), WL, SP, DL, Z_top, Mx_OT_Perm, Mx_R_Perm, Px_OT_Perm, Px_R_Perm, Ps, q_DLoffootPerm, q_FSsurAllSurPerm, Gamma, Gamma)
                        End If

                    End If

                Next
            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub Calc_RT_WallStripLoads_Mx(ByRef nosc As Integer, ByRef stps_sur As List(Of SurchargeCalculations.Surcharge), ByRef WL As WallData, ByRef SP As StageListHelpers.StageSettings,
                                      ByRef DL As Double, ByRef Z_top As Double, ByRef Mx_OT As Double, ByRef Mx_R As Double, ByRef Px_OT As Double,
                                      ByRef Px_R As Double, ByRef Ps As Double, ByRef q_DLoffoot As Double, ByRef q_FSsurAllSur As Double,
                                      ByRef Mx_OT_Perm As Double, ByRef Mx_R_Perm As Double, ByRef Px_OT_Perm As Double, ByRef Px_R_Perm As Double, ByRef q_DLoffootPerm As Double, ByRef q_FSsurAllSurPerm As Double, ByRef SCC As SoilCodeDefaults.SoilCodeCase)

        ' Same as the overload above, except that each strip load gets its soil and concrete
        ' factors from its type and the SCC case.
        Dim i As Integer
        Dim GammaSoil As Double
        Dim GammaConcretePerLoad As Double
        If stps_sur.Count <> 0 Then

            'Check for existing strip loads
            Try

                ' An exception stops the loop, and contributions already added are kept.
                For i = 0 To stps_sur.Count - 1

                    'Check to see if the strip load is active
                    If stps_sur(i).IsActive(nosc) Then
                        ' Load factors for soil and concrete for this strip load
                        SoilCodeDefaults.SetSoilCaseLoadFactors(stps_sur(i).Type, SCC, GammaSoil, GammaConcretePerLoad, False, False)

                        ' Permanent loads use the *_Perm totals, with factors worked out per load.
                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(stps_sur(i).Type) = False Then
                            Calc_RT_WallStripLoad_Mx(nosc, stps_sur(i), WL, SP, DL, Z_top, Mx_OT, Mx_R, Px_OT, Px_R, Ps, q_DLoffoot, q_FSsurAllSur, GammaSoil, GammaConcretePerLoad)
                        Else 'else the strip load is permanent
                            Calc_RT_WallStripLoad_Mx(nosc, stps_sur(i), WL, SP, DL, Z_top, Mx_OT_Perm, Mx_R_Perm, Px_OT_Perm, Px_R_Perm, Ps, q_DLoffootPerm, q_FSsurAllSurPerm, GammaSoil, GammaConcretePerLoad)
                        End If

                    End If

                Next
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Adds one wall strip load's moment about Z_top and its horizontal force to either the
    ''' resisting or the overturning totals, depending on sign. Resisting terms use GammaConc and
    ''' overturning terms use GammaSoil.
    ''' </summary>
    Public Sub Calc_RT_WallStripLoad_Mx(ByRef nosc As Integer, ByRef stp As SurchargeCalculations.Surcharge, ByRef WL As WallData, ByRef SP As StageListHelpers.StageSettings,
                                             ByRef DL_FS As Double, ByRef Z_top As Double, ByRef Mx_OT As Double, ByRef Mx_R As Double, ByRef Px_OT As Double,
                                             ByRef Px_R As Double, ByRef Ps As Double, ByRef q_DLoffoot As Double, ByRef q_FSsurAllSur As Double, ByRef GammaSoil As Double, ByRef GammaConc As Double)
        Dim zw As Double
        Dim PstarStripLoad As Double
        Dim yyy As Double
        Dim MStarStripLoad As Double
        Dim StripLoad_Mx As Double
        Dim dowTrapVolumeFunctionHeightRight As Double

        Try

            ' Loads that are inactive or not on the wall add nothing.
            If stp.IsActive(nosc) = False Then Exit Sub
            If Not stp.IsOnWall Then Exit Sub

            'Height of the strip load
            Dim Ystar As Double = System.Math.Abs(stp.GetZ(0, nosc) - stp.GetZ(1, nosc))

            'Resultant of the trapezoidal pressure
            PstarStripLoad = Ystar * (stp.GetStageX(0, nosc) + stp.GetStageX(1, nosc)) * 0.5
            ' The resultant is the trapezoid area, height × mean intensity; for example, Z 0 and 3
            ' with intensities 2 and 4 give 3 × 3 = 9. A zero resultant exits with no change.
            If PstarStripLoad = 0 Then Exit Sub

            zw = System.Math.Abs(stp.GetZ(0, nosc) - stp.GetZ(1, nosc))
            ' The centroid offset is measured from end 0 toward end 1, which is why the sign below
            ' depends on which end is higher.
            dowTrapVolumeFunctionHeightRight = GeometryHelpers.TrapezoidRight_Center(zw, stp.GetStageX(0, nosc), stp.GetStageX(1, nosc))

            'Elevation of the resultant
            If stp.GetZ(0, nosc) > stp.GetZ(1, nosc) Then
                yyy = stp.GetZ(0, nosc) - dowTrapVolumeFunctionHeightRight
            Else
                yyy = stp.GetZ(0, nosc) + dowTrapVolumeFunctionHeightRight
            End If

            ' The lever arm is the resultant's elevation minus Z_top. For example, yyy 2, Z_top 5,
            ' P 9 and Ps 1 give −27, which is overturning.
            MStarStripLoad = (yyy - Z_top) * PstarStripLoad * Ps

            ' A zero moment goes to the resisting side.
            If MStarStripLoad >= 0 Then
                Mx_R = Mx_R + System.Math.Abs(MStarStripLoad) * GammaConc
            Else
                Mx_OT = Mx_OT + System.Math.Abs(MStarStripLoad) * GammaSoil
            End If

            ' With positive factors, only one of the two horizontal totals receives a nonzero
            ' amount. For example, Ps −1 and P 9 with GammaSoil 1.35 add 12.15 to Px_OT and
            ' nothing to Px_R.
            StripLoad_Mx = System.Math.Abs(System.Math.Max(Ps * PstarStripLoad * GammaConc, 0))
            Px_R = Px_R + StripLoad_Mx

            StripLoad_Mx = System.Math.Abs(System.Math.Max(-Ps * PstarStripLoad * GammaSoil, 0))
            Px_OT = Px_OT + StripLoad_Mx
        Catch ex As Exception
        End Try

    End Sub

    Public Sub Calc_RT_Wall_HeelToeCap(ByRef nosc As Integer, ByRef WL As WallData, ByRef GammaConc As Double, ByRef SP_Row As Integer, ByRef Fb As Integer, ByVal v As Boolean, ByRef lf As ConcreteCodeDefaults.ConcreteCode, ByRef Sect As SummaryTableBuilder.DesignSection, ByRef nom As Integer, ByRef uf As CountryLookup.ProjectModel)
        'Determines the shear and moment capacity of the heel and toe slabs.
        Dim MSlabSection As SectionModule.ConcreteSection
        Dim PHI_MNheel As Double
        Dim PhiMTT As Double
        Dim Lxbar As Double
        Dim Ltp As Double
        Dim Is_ShearCheck As Boolean
        Dim PoF As SlabDesign.ConcreteCheckResults
        Dim ShearStress As Double

        ' The capacity check is skipped entirely for wall type 25 unless its GeneralType is 2.
        If Not (WL.Type = 25 And WL.GeneralType <> 2) Then
            MSlabSection = New SectionModule.ConcreteSection(0)

            Dim NewLoad(0) As BeamLoadFunctions.BeamLoad
            Dim VS_H_T(0) As SlabDesign.ConcreteCheckResults

            ' Heel results (FrictionAngles and EffectiveStresses) are only written when the wall
            ' has a heel, and they are not cleared otherwise.
            If WL.UseHeel Then
                'create the Heel Slab Section
                MSlabSection = WL.ReturnHeelSlabSection(uf.GeneralInfo, SP_Row, uf, Lxbar, Ltp, Is_ShearCheck)

                ' The heel moment demand comes from ActiveForces and the shear demand from
                ' Heights2, the same values reported in summary rows 74 and 75.
                NewLoad(0).MomentX = WL.ActiveForces(nosc)
                NewLoad(0).ShearX = WL.Heights2(nosc)

                ' The shear demand is multiplied by GammaConc before the capacity call, and the
                ' capacity is divided by GammaConc afterward. This only happens for beam-type
                ' codes.
                If lf.IsBeam Then
                    ShearStress = NewLoad(0).ShearX * GammaConc
                    PoF.Inertia = SlabDesign.Vconc_Cap_Slab(MSlabSection, ShearStress, Sect.ProjectInfo) / GammaConc
                End If
                WL.FrictionAngles(nosc) = PoF.Inertia

                ' The moment capacity is stored after dividing by GammaConc.
                PHI_MNheel = SlabDesign.Mn_Conc_Rect(MSlabSection, Is_ShearCheck, SlabDesign.MaterialCodes(Sect.ConcCodeIndex).AllowBending, Fb)
                WL.EffectiveStresses(nosc) = PHI_MNheel / GammaConc
            End If

            ' Toe results start at zero, so a wall without a toe reports 0 for both.
            WL.CohesionValues(nosc) = 0
            WL.DepthLimits(nosc) = 0

            If WL.UseToe Then
                'create the Toe Slab Section
                MSlabSection = WL.ReturnToeSlabSection(uf.GeneralInfo, SP_Row, uf, Lxbar, Ltp, Is_ShearCheck)

                ' Toe demand uses Deflections2 for moment and PassiveForces for shear.
                NewLoad(0).MomentX = WL.Deflections2(nosc)
                NewLoad(0).ShearX = WL.PassiveForces(nosc)
                PoF.Lx = 1
                PoF.Ly = 1
                VS_H_T(0).Lx = 1

                If lf.IsBeam Then
                    ShearStress = NewLoad(0).ShearX * GammaConc
                    PoF.Inertia = SlabDesign.Vconc_Cap_Slab(MSlabSection, ShearStress, Sect.ProjectInfo) / GammaConc
                End If
                ' The toe shear capacity goes to DepthLimits and the toe moment capacity to
                ' CohesionValues, the reverse order of the heel fields.
                WL.DepthLimits(nosc) = PoF.Inertia

                PhiMTT = SlabDesign.Mn_Conc_Rect(MSlabSection, Is_ShearCheck, SlabDesign.MaterialCodes(Sect.ConcCodeIndex).AllowBending, Fb)
                PhiMTT *= 1 / GammaConc
                WL.CohesionValues(nosc) = PhiMTT
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills rslts with one column per stage and 77 text rows of rounded wall results. The stage
    ''' count comes from WL.Uplifts, so sp must hold at least that many stages.
    ''' </summary>
    Public Sub GenerateSummaryTable_RT_Wall(ByRef WL As WallData, ByRef rslts(,) As String, ByRef sp As List(Of StageListHelpers.StageSettings), ByRef pinfo As ProjectInfoHelper.ProjectInfo2)

        Try
            Dim nosc As Integer
            Dim nop As Integer = WL.Uplifts.GetUpperBound(0)

            ' ReDim without Preserve throws away whatever the caller passed in. Rows 4–13, 29–41
            ' and 44–65 are never assigned and stay Nothing.
            ReDim rslts(76, nop)

            For nosc = 0 To nop
                rslts(0, nosc) = sp(nosc).Name
                ' Pressures and the factor rows are rounded to 2 decimals. Other rows use
                ' pinfo.Flags or pinfo.Style as the number of decimals.
                rslts(1, nosc) = CStr(System.Math.Round(sp(nosc).ToePressure, 2))
                rslts(3, nosc) = CStr(System.Math.Round(sp(nosc).ToePressureSurcharge, 2))
                rslts(2, nosc) = CStr(System.Math.Round(sp(nosc).HeelPressure, 2))

                rslts(15, nosc) = CStr(System.Math.Round(WL.Uplifts(nosc), pinfo.Flags))
                rslts(16, nosc) = CStr(System.Math.Round(WL.UnitWeights(nosc), pinfo.Flags))

                ' Row 17 is the sum of Deflections and AddedMoments; row 73 repeats AddedMoments
                ' on its own.
                rslts(17, nosc) = CStr(System.Math.Round(WL.Deflections(nosc) + WL.AddedMoments(nosc), pinfo.Style))
                rslts(18, nosc) = CStr(System.Math.Round(WL.Weights(nosc), pinfo.Style))
                rslts(19, nosc) = CStr(System.Math.Round(WL.NetMoments(nosc), pinfo.Style))

                rslts(20, nosc) = CStr(System.Math.Round(WL.Qmax(nosc), pinfo.Style))
                rslts(21, nosc) = CStr(System.Math.Round(WL.Accelerations(nosc), pinfo.Style))
                rslts(22, nosc) = CStr(System.Math.Round(WL.StemMoments(nosc), pinfo.Style))
                rslts(23, nosc) = CStr(System.Math.Round(WL.StemShears(nosc), pinfo.Style))

                rslts(24, nosc) = CStr(System.Math.Round(WL.SlidingFactors(nosc), 2))
                rslts(25, nosc) = CStr(System.Math.Round(WL.OverturningFactors(nosc), 2))
                rslts(26, nosc) = CStr(System.Math.Round(WL.BearingFactors(nosc), 2))
                rslts(27, nosc) = CStr(System.Math.Round(WL.Angles(nosc), 2))
                rslts(28, nosc) = CStr(System.Math.Round(WL.UpliftFactors(nosc), 2))
                rslts(14, nosc) = CStr(System.Math.Round(WL.GlobalFactors(nosc), 2))

                rslts(66, nosc) = CStr(System.Math.Round(WL.Fcd(nosc), 2))
                rslts(42, nosc) = CStr(System.Math.Round(WL.ConcreteStresses(nosc), 2))
                rslts(67, nosc) = CStr(System.Math.Round(WL.SteelStresses(nosc), 2))
                rslts(68, nosc) = CStr(System.Math.Round(WL.Accumulators(nosc), 2))
                rslts(69, nosc) = CStr(System.Math.Round(WL.ShearStresses(nosc), 2))
                rslts(70, nosc) = CStr(System.Math.Round(WL.BondStresses(nosc), 2))

                ' WallWeight does not depend on the stage, so every column gets the same value.
                rslts(71, nosc) = CStr(System.Math.Round(WL.WallWeight, pinfo.Style))
                rslts(72, nosc) = CStr(System.Math.Round(WL.Yields(nosc), pinfo.Style))
                rslts(73, nosc) = CStr(System.Math.Round(WL.AddedMoments(nosc), pinfo.Style))

                'Only print if the wall has a heel
                If WL.UseHeel Then
                    ' Without a heel, rows 74 and 75 are empty strings rather than zero.
                    rslts(74, nosc) = CStr(System.Math.Round(WL.ActiveForces(nosc), pinfo.Flags))
                    rslts(75, nosc) = CStr(System.Math.Round(WL.Heights2(nosc), pinfo.Style))
                Else
                    rslts(74, nosc) = ""
                    rslts(75, nosc) = ""
                End If

                ' Row 76 shows Bearings only for walls with a key.
                If WL.UseKey Then
                    rslts(76, nosc) = CStr(System.Math.Round(WL.Bearings(nosc), pinfo.Style))
                Else
                    rslts(76, nosc) = ""
                End If

                ' If an exception occurs, columns filled before it are kept and the rest of the
                ' table stays Nothing.
                rslts(43, nosc) = CStr(System.Math.Round(WL.Depths(nosc), pinfo.Style))
            Next
        Catch ex As Exception
        End Try

    End Sub

End Module
