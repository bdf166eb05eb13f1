' Computes the resisting moment that wall supports add about the center of a circular slip surface
' made of slices. Mresist_Supports loops over a section's supports and sums Mresist_Support for
' each one active at the stage. Mresist_Support sorts each support by type, finds a force per unit
' width and turns it into a moment about the center. For tiebacks it first calls EFF_Tieback,
' which finds where the anchor line crosses the slip surface and cuts the geotechnical capacity to
' the bond beyond that point. With the base-shear option on, tieback forces are added into the
' crossed slice's fields, and PverticalTiebackSupportAtPointOfApplication puts the vertical
' component on the slice under the head, so these calls change analysis.Slices and add again each
' time they run.
Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' No return type is declared, so the Double sum comes back as Object. Any exception is
        ''' swallowed, and the sum of the supports already handled is returned, so a failure part
        ''' way through gives a smaller resisting moment and no error.
        ''' </summary>
        Function Mresist_Supports(ByVal stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef direction As Integer, ByRef analysis As SlopeAnalysis, ByRef settings As SlopeSearchSettings, ByRef center As SlipPoint, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef boring As BoringHelpers.Boring, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef radius As Double, ByRef isSeismic As Boolean, ByRef useSoilCode As Boolean, ByRef project As CountryLookup.ProjectModel, Optional includeMSE As Boolean = True)
            Dim iSup As Integer, pSup As Double = 0, psum As Double
            Try
                For iSup = 0 To section.Supports2.Count - 1
                    pSup = 0
                    If section.Supports2(iSup).IsActive(stage) Then

                        ' Mresist_Support checks IsActive again and returns 0 when it is false, so
                        ' the check here only skips the call.
                        pSup = Mresist_Support(section.Supports2(iSup), analysis, settings, stage, boring, center, direction, radius, section.ProjectInfo.UnitSystem, soils, codeSet, section, isSeismic, useSoilCode, project, includeMSE)
                        psum += pSup
                    End If

                Next
            Catch ex As Exception

            End Try
            Return psum
        End Function
        ''' <summary>
        ''' Returns one support's moment about center per unit width (force divided by Spacing). It
        ''' returns 0 when the support is inactive, when settings.SUP_Type is 3, or when a type's
        ''' geometry check rejects it. SUP_Type chooses the force: 0 is the stage axial force, 1 the
        ''' allowable structural load PallSTR, 2 the ultimate structural load PultSTR.
        ''' </summary>
        Function Mresist_Support(ByRef support As SoilReinforcement.Support, ByRef analysis As SlopeAnalysis, ByRef settings As SlopeSearchSettings, ByRef stage As Integer, ByRef boring As BoringHelpers.Boring, ByRef center As SlipPoint, ByRef direction As Integer, ByRef radius As Double, ByRef unitSystem As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef isSeismic As Boolean, ByRef useSoilCode As Boolean, ByRef project As CountryLookup.ProjectModel, Optional includeMSE As Boolean = True) As Double
            Dim Pe0 As Double, tpout As Double, Ptriwedge_base_mid_Str As Double, Ptriwedge_base_mid_Str2 As Double
            Dim LowYpointtriWEdgeIndex As Integer
            Dim TiebackSliceIndex As Integer
            Dim Pt1 As Double, Pt3 As Double
            Dim N_Nails As Integer
            Dim psum As Double = 0, pvalue As Boolean = False
            Dim Ktension As Double

            Dim xstart As Double, X_end As Double, SupportAxial As Double
            Dim b_Vertical_Tieback As Boolean = False
            If support.IsActive(stage) = True Then
                If settings.SUP_Type <> 3 Then
                    Dim Rtiebacks As Double = 0, Pgeo As Double = 0.0
                    ' xstart and X_end are the horizontal ends of the slip surface: the left edge
                    ' of the first slice and the right edge of the last.
                    Dim Ni As Double = analysis.Slices.GetUpperBound(0)
                    xstart = analysis.Slices(0).LeftX
                    X_end = analysis.Slices(Ni).RightX
                    Dim FS_REQ As Double = 0
                    Select Case support.Type
                        Case 0 'tieback
                            ' Along with the returned ratio, this fills Pe0 (allowable
                            ' geotechnical load), tpout (ultimate), the crossing point, the
                            ' crossed slice index and pvalue, which is True when the crossing is
                            ' on an end face and not on a slice base.
                            Pgeo = EFF_Tieback(stage, support, analysis, boring, project.Slots, Pe0, tpout, direction, unitSystem, soils, codeSet, section, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, LowYpointtriWEdgeIndex, pvalue, isSeismic, useSoilCode, project)
                            FS_REQ = 1
                            If Pgeo > 0 Then
                                Pgeo = Pgeo
                            End If
                            Select Case settings.SUP_Type
                                Case 0
                                    ' The structural force is capped by the geotechnical load. For
                                    ' example, axial 120, Pe0 90 and spacing 2 give min(120, 90) /
                                    ' 2 = 45 per unit width. Case 2 pairs the ultimate structural
                                    ' load with the ultimate geotechnical load tpout.
                                    SupportAxial = Math.Min(Math.Abs(support.AxialForces(stage)), Pe0) / support.Spacing
                                Case 1
                                    SupportAxial = Math.Min(support.PallSTR(stage), Pe0) / support.Spacing
                                Case 2
                                    SupportAxial = Math.Min(support.PultSTR(stage), tpout) / support.Spacing
                            End Select
                            ' If EFF_Tieback found no crossing, its loads are 0, so SupportAxial
                            ' is 0 and this tieback adds nothing.
                            If SupportAxial > 0 Then
                                Dim reversedBaseAngle, supportAngleRad As Double
                                ' Here the crossing lies on a slice base. reversedBaseAngle takes pi
                                ' minus that slice's base angle.
                                If pvalue = False Then
                                    ' LowYpointtriWEdgeIndex is the slice whose base segment the
                                    ' anchor crosses.
                                    reversedBaseAngle = Math.PI - analysis.Slices(LowYpointtriWEdgeIndex).BaseAngle
                                    If settings.Option_IncreaseBaseShearDueToTiebacks = False Then
                                        supportAngleRad = support.Angle * Math.PI / 180
                                        ' The tieback shear is turned straight into a moment about
                                        ' the center here and added through Rtiebacks at the end.
                                        Rtiebacks = Moment_ForceShearAtSlice(SupportAxial, supportAngleRad, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, center.X, center.Y, reversedBaseAngle, analysis.Slices(LowYpointtriWEdgeIndex).FrictionAngle)
                                        If settings.UseFactorForTiebackShear = True Then
                                            ' Capping the factor at 1 means this setting can only
                                            ' shrink the tieback shear moment and never raise it.
                                            Rtiebacks = Rtiebacks * System.Math.Min(settings.FactorTiebackShear, 1)
                                        End If
                                    Else
                                        ' Here the tieback is applied as slice forces and not as a
                                        ' direct moment. The user factor scales only the shear
                                        ' passed to ForceShearAtSlice_DueToF, and it is not capped
                                        ' at 1 in this branch.
                                        Dim fsShear As Double = 1
                                        If settings.UseFactorForTiebackShear = True Then fsShear = settings.FactorTiebackShear
                                        analysis.Slices(LowYpointtriWEdgeIndex).UpliftForce += ForceShearAtSlice_DueToF(fsShear * SupportAxial, support.Angle * Math.PI / 180, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, center.X, center.Y, reversedBaseAngle, analysis.Slices(LowYpointtriWEdgeIndex).FrictionAngle)
                                        'added 2014
                                        analysis.Slices(LowYpointtriWEdgeIndex).Cohesion3 += SupportAxial * Math.Sin(support.Angle * Math.PI / 180 + analysis.Slices(LowYpointtriWEdgeIndex).Gap)
                                        ' The component terms use the support angle plus the
                                        ' slice's Gap value, and Drag uses the absolute cosine so
                                        ' it is never negative.
                                        analysis.Slices(LowYpointtriWEdgeIndex).Drag += SupportAxial * Math.Abs(Math.Cos(support.Angle * Math.PI / 180 + analysis.Slices(LowYpointtriWEdgeIndex).Gap))
                                        analysis.Slices(LowYpointtriWEdgeIndex).HorizontalDelta += SupportAxial * Math.Cos(support.Angle * Math.PI / 180)
                                        analysis.Slices(LowYpointtriWEdgeIndex).ExternalForceB += SupportAxial * Math.Sin(support.Angle * Math.PI / 180)

                                        ' This flag stops the direct moment below, because the
                                        ' force now acts only through the slice fields changed
                                        ' above.
                                        b_Vertical_Tieback = True
                                        If settings.IgnoreTiebackNormalAtWall = False Then
                                            ' The returned index is kept in TiebackSliceIndex, but
                                            ' nothing else in this method reads it.
                                            TiebackSliceIndex = PverticalTiebackSupportAtPointOfApplication(stage, support, analysis, TiebackSliceIndex, section, LowYpointtriWEdgeIndex)
                                        End If
                                    End If
                                Else
                                    ' The crossing is on an end face, index 0 for the left end and
                                    ' the last slice for the right. Soil is looked up at the
                                    ' crossing point, and a fixed value takes the place of
                                    ' reversedBaseAngle.
                                    If LowYpointtriWEdgeIndex = 0 Then
                                        ' The left face (index 0) uses the fixed value 2.25 and
                                        ' the right face uses 4. No shear moment is added when the
                                        ' soil found at the crossing has a friction angle of zero
                                        ' or less.
                                        Dim Usp As Boolean = UseSoilMassParameters(Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2)
                                        Dim soil As EarthPressure.SoilLayer2 = SoilAt_XYZ_DS(stage, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, section, boring, soils, codeSet, True, isSeismic, useSoilCode, Usp, project.Slabs, project, 0)
                                        If soil.FrictionAngle > 0 Then
                                            supportAngleRad = support.Angle * Math.PI / 180
                                            Rtiebacks = Moment_ForceShearAtSlice(SupportAxial, supportAngleRad, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, center.X, center.Y, 2.25, soil.FrictionAngle)
                                        End If
                                    ElseIf LowYpointtriWEdgeIndex > 0 Then
                                        Dim Usp As Boolean = UseSoilMassParameters(Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2)
                                        Dim soil As EarthPressure.SoilLayer2 = SoilAt_XYZ_DS(stage, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, section, boring, soils, codeSet, True, isSeismic, useSoilCode, Usp, project.Slabs, project, 0)
                                        If soil.FrictionAngle > 0 Then
                                            supportAngleRad = support.Angle * Math.PI / 180
                                            Rtiebacks = Moment_ForceShearAtSlice(SupportAxial, supportAngleRad, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, center.X, center.Y, 4, soil.FrictionAngle)
                                        End If
                                    End If
                                End If

                            End If
                            ' Taking the absolute value means the tieback shear term always adds
                            ' to the resisting moment, whichever side of the center it acts on.
                            Rtiebacks = Math.Abs(Rtiebacks)
                        Case 1 'right transverse normal active
                            ' The free-length end sits at BaseOffset - Lfree*cos(angle). When cos
                            ' < 0 that end lies to the right of the head. The support is skipped
                            ' if the head lies outside [xstart, X_end], or if the head is inside
                            ' and the free end also stays at or before X_end. So only a free
                            ' length that reaches past the surface's right end counts.
                            If Math.Cos(support.Angle * Math.PI / 180) < 0 Then 'left to right
                                If support.BaseOffset < xstart Then
                                    Pgeo = 0
                                    ' psum is still 0 here, so every early return in these type
                                    ' checks gives a zero moment.
                                    Return psum
                                ElseIf support.BaseOffset > X_end Then
                                    Pgeo = 0
                                    Return psum
                                ElseIf (support.BaseOffset >= xstart) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) <= X_end) Then
                                    Pgeo = 0
                                    Return psum
                                End If
                            Else
                                If support.BaseOffset > X_end Then
                                    Pgeo = 0
                                    Return psum
                                ElseIf (support.BaseOffset >= X_end) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) >= xstart) Then
                                    Pgeo = 0
                                    Return psum
                                ElseIf support.BaseOffset < xstart Then
                                    Pgeo = 0
                                    Return psum
                                End If
                            End If
                            Pgeo = 1
                            ' FS_REQ scales only the horizontal-component term of the final
                            ' moment, so 1.5 makes this support's horizontal force count 1.5
                            ' times.
                            FS_REQ = 1.5
                            Select Case settings.SUP_Type
                                Case 0
                                    SupportAxial = support.AxialForces(stage) / support.Spacing
                                Case 1
                                    SupportAxial = support.PallSTR(stage) / support.Spacing
                                Case 2
                                    SupportAxial = support.PultSTR(stage) / support.Spacing
                            End Select
                        ' A head outside the surface gives 0. Inside it, FS_REQ depends on
                        ' direction: 1 when the free length points right, 1.5 when it points left.
                        Case 2 'left transverse normal passive
                            If support.BaseOffset < xstart Then
                                Pgeo = 0
                                Return psum
                            ElseIf support.BaseOffset > X_end Then
                                Pgeo = 0
                                Return psum
                            Else
                                If Math.Cos(support.Angle * Math.PI / 180) < 0 Then ' left to right
                                    ' The head is already known to be within range, so this
                                    ' rejects the support only when its free end also ends at or
                                    ' before X_end.
                                    If (support.BaseOffset >= xstart) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) <= X_end) Then
                                        Pgeo = 0
                                        Return psum
                                    Else
                                        FS_REQ = 1
                                    End If
                                Else
                                    If (support.BaseOffset >= X_end) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) >= xstart) Then
                                        Pgeo = 0
                                        Return psum
                                    Else
                                        FS_REQ = 1.5
                                    End If
                                End If
                                Pgeo = 1
                                Select Case settings.SUP_Type
                                    Case 0
                                        SupportAxial = support.AxialForces(stage) / support.Spacing
                                    Case 1
                                        SupportAxial = support.PallSTR(stage) / support.Spacing
                                    Case 2
                                        SupportAxial = support.PultSTR(stage) / support.Spacing
                                End Select
                            End If
                        Case 3 'vertical active
                            ' Unlike type 1, a head to the right of X_end is not rejected when cos
                            ' < 0, because its free end then lies further right. When cos >= 0, a
                            ' head left of xstart is likewise kept.
                            If Math.Cos(support.Angle * Math.PI / 180) < 0 Then 'left to right
                                If support.BaseOffset < xstart Then
                                    Pgeo = 0
                                    Return psum
                                ElseIf (support.BaseOffset >= xstart) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) <= X_end) Then
                                    Pgeo = 0
                                    Return psum
                                End If
                            Else
                                If support.BaseOffset > X_end Then
                                    Pgeo = 0
                                    Return psum
                                ElseIf (support.BaseOffset >= X_end) And (support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) >= xstart) Then
                                    Pgeo = 0
                                    Return psum
                                End If
                            End If
                            FS_REQ = 1.5
                            Pgeo = 1
                            Select Case settings.SUP_Type
                                Case 0
                                    SupportAxial = support.AxialForces(stage) / support.Spacing
                                Case 1
                                    SupportAxial = support.PallSTR(stage) / support.Spacing
                                Case 2
                                    SupportAxial = support.PultSTR(stage) / support.Spacing
                            End Select

                        ' Spring restraints and transverse active pressure use the stage axial
                        ' force whatever SUP_Type is, with FS_REQ 1. Multiplying by Pgeo = 1
                        ' leaves the value unchanged.
                        Case 4 '"Spring Restraint"
                            If support.BaseOffset < xstart Then
                                Pgeo = 0
                                Return psum
                            ElseIf support.BaseOffset > X_end Then
                                Pgeo = 0
                                Return psum
                            Else
                                Pgeo = 1
                                FS_REQ = 1
                                SupportAxial = Pgeo * support.AxialForces(stage) / support.Spacing
                            End If
                        Case 5 '"Transverse active Pressure"
                            If support.BaseOffset < xstart Then
                                Pgeo = 0
                                Return psum
                            ElseIf support.BaseOffset > X_end Then
                                Pgeo = 0
                                Return psum
                            Else

                                FS_REQ = 1
                                Pgeo = 1
                                SupportAxial = Pgeo * support.AxialForces(stage) / support.Spacing
                            End If

                        Case 8, 9, 10 'MSEW and NAIL 

                            ' With includeMSE False, SupportAxial stays 0 for these types, so they
                            ' add no moment.
                            If includeMSE Then
                                Dim Btens As Double = support.Angle * Math.PI / 180
                                FS_REQ = 1
                                ' This returns a tension capacity and sets LowYpointtriWEdgeIndex.
                                ' A negative index leaves SupportAxial at 0.
                                Dim Mresist_Nails1 As Double = CAP_MSE_Reinforcement_Tension(stage, support, analysis, boring, Pt1, Pt3, direction, soils, codeSet, section, Ptriwedge_base_mid_Str, Ptriwedge_base_mid_Str2, LowYpointtriWEdgeIndex, pvalue, N_Nails)
                                If LowYpointtriWEdgeIndex >= 0 Then
                                    Select Case settings.SUP_Type
                                        '0=PTension 1=PallStr 2=PUltStr
                                        Case 0
                                            SupportAxial = support.AxialForces(stage)
                                            Ktension = Mresist_Nails1 / support.ChildSupports(stage).f(0)
                                        Case 1
                                            SupportAxial = support.PallSTR(stage)
                                            ' The allowable structural load is capped by the
                                            ' pullout capacity divided by the stage geotechnical
                                            ' factor. For example, PallSTR 50, capacity 60 and
                                            ' FS_GEO 1.5 give min(50, 40) = 40.
                                            SupportAxial = Math.Min(SupportAxial, Mresist_Nails1 / support.FS_GEO(stage))
                                        Case 2
                                            SupportAxial = support.PultSTR(stage)
                                            SupportAxial = Math.Min(SupportAxial, Mresist_Nails1)
                                    End Select

                                    ' Here the spacing division is done once, after the capacity
                                    ' caps, unlike the tieback branch, which divides inside each
                                    ' case.
                                    SupportAxial = SupportAxial / support.Spacing
                                End If


                            End If
                    End Select
                    If b_Vertical_Tieback = False Then
                        ' Only supports whose elevation is within one radius of the center,
                        ' measured vertically, get the direct moment. The others still add
                        ' Rtiebacks, which is nonzero only for tiebacks.
                        If Math.Abs(center.Y - support.Elevation) <= radius Then

                            ' direction flips the sign of the horizontal-force term to suit which
                            ' way the slip surface faces.
                            FS_REQ = FS_REQ * -direction


                            ' Example: center (10, 20), support at BaseOffset 4 and elevation 15,
                            ' angle 15°, SupportAxial 100, direction 1 and FS_REQ 1.5, so FS_REQ
                            ' becomes -1.5. The moment is 5 × -1.5 × 100 × 0.966 - 6 × 100 × 0.259
                            ' = -724.4 - 155.3 = -879.7.
                            psum = (center.Y - support.Elevation) * FS_REQ * SupportAxial * Math.Cos(support.Angle * Math.PI / 180) + -(center.X - support.BaseOffset) * SupportAxial * Math.Sin(support.Angle * Math.PI / 180)


                        End If
                        psum = psum + Rtiebacks
                    End If

                End If
            End If
            Return psum
        End Function

#Region "TIEBACK "
        ''' <summary>
        ''' Returns the ratio of the reduced ultimate geotechnical capacity to PultGEO, capped at 1.
        ''' Through its ByRef arguments it also sets the allowable and ultimate loads, the crossing
        ''' point, the crossed slice index and whether the crossing lies on an end face. It returns
        ''' 0 with zero loads when no crossing is found, or when the whole bond lies at or above the
        ''' slip surface.
        ''' </summary>
        Function EFF_Tieback(ByRef stage As Integer, ByRef support As SoilReinforcement.Support, ByRef analysis As SlopeAnalysis, ByRef boring As BoringHelpers.Boring, ByRef tiebacks() As Calculations.Tieback, ByRef allowableLoad As Double, ByRef ultimateLoad As Double, ByRef direction As Integer, ByRef unitSystem As Integer, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef xCross As Double, ByRef yCross As Double, ByRef sliceIndex As Integer, ByRef atWallEnd As Boolean, ByRef isSeismic As Boolean, ByRef useSoilCode As Boolean, ByRef project As CountryLookup.ProjectModel) As Double
            Dim FSrequired As Double
            Dim anglerad As Double = support.Angle * Math.PI / 180
            Dim xw As Double, yw As Double, XT As Double, yt As Double
            Dim yp As Double, xp As Double
            Dim i1 As Integer, NiM1 As Integer
            Dim r_y1 As Double, Ta_y1 As Double
            Dim TiebackID As String

            ' These defaults stay when the method leaves early, so callers see index -1 and not an
            ' end face.
            sliceIndex = -1
            atWallEnd = False

            ' The anchor runs from its head at (BaseOffset, Elevation) back along the angle. (xw,
            ' yw) is the end of the free length, where the bond starts, and (XT, yt) is the tip.
            ' For example, head (0, 10), angle 15° and Lfree 5 give xw = -4.83 and yw = 8.71.
            xw = support.BaseOffset - support.Lfree * Math.Cos(anglerad)
            yw = support.Elevation - support.Lfree * Math.Sin(anglerad)
            XT = support.BaseOffset - (support.Lfree + support.Lfix) * Math.Cos(anglerad)
            yt = support.Elevation - (support.Lfree + support.Lfix) * Math.Sin(anglerad)
            Dim b_deadzone As Boolean = False
            ' The flag and height that come back for each point are compared below: the flag picks
            ' the case, and the point's y is checked against the returned height.
            Dim bend_active As Boolean = Y_SlidingSurfaceBase(analysis, xw, r_y1)
            Dim b_end_active As Boolean = Y_SlidingSurfaceBase(analysis, XT, Ta_y1)
            ' When the bond start fails the test, the full stage geotechnical loads are kept. The
            ' search segment is then moved to start at the head, so the whole anchor is checked
            ' for a crossing.
            If bend_active = False Then
                FSrequired = 1
                allowableLoad = support.PallGEO(stage)
                ultimateLoad = support.PultGEO(stage)
                b_deadzone = True
                xw = support.BaseOffset
                yw = support.Elevation
            Else
                If bend_active = True And b_end_active = True Then
                    ' Both the bond start and the tip are at or above the returned heights, so the
                    ' method returns 0 at once.
                    If yw >= r_y1 And yt >= Ta_y1 Then
                        FSrequired = 0
                        allowableLoad = 0
                        ultimateLoad = 0
                        GoTo END_NAILS_CODES
                    End If
                End If
                ' A bond start at or below the surface, with either the tip outside the surface or
                ' the tip also below it, is handled like the case above: full loads and a search
                ' from the head.
                If bend_active = True And b_end_active = False AndAlso yw <= r_y1 Then
                    FSrequired = 1
                    allowableLoad = support.PallGEO(stage)
                    ultimateLoad = support.PultGEO(stage)
                    b_deadzone = True
                    xw = support.BaseOffset
                    yw = support.Elevation
                ElseIf bend_active = True And b_end_active = True AndAlso yw <= r_y1 And yt <= Ta_y1 Then
                    FSrequired = 1
                    allowableLoad = support.PallGEO(stage)
                    ultimateLoad = support.PultGEO(stage)
                    b_deadzone = True
                    xw = support.BaseOffset
                    yw = support.Elevation
                End If
            End If
            NiM1 = analysis.Slices.GetUpperBound(0)
            Dim is_inside As Boolean = False

            ' The left end face is tested only when it has height, that is, when LeftHead is above
            ' the bottom of the first slice.
            If analysis.Slices(0).LeftHead > analysis.Slices(0).BottomLeftY Then
                is_inside = LineSegmentsIntesect(analysis.Slices(0).LeftX, analysis.Slices(0).BottomLeftY,
                                          analysis.Slices(0).LeftX, analysis.Slices(0).LeftHead, xw, yw, XT, yt, xp, yp)
                If is_inside = True Then
                    xCross = xp
                    yCross = yp
                    sliceIndex = 0
                    atWallEnd = True
                    GoTo SKIP
                End If
            End If
            ' Checked only if the left face was not hit. The right face runs from the last slice's
            ' BottomLevel up to its RightHead.
            If analysis.Slices(NiM1).RightHead > analysis.Slices(NiM1).BottomLevel Then
                is_inside = LineSegmentsIntesect(analysis.Slices(NiM1).RightX, analysis.Slices(NiM1).BottomLevel,
                                          analysis.Slices(NiM1).RightX, analysis.Slices(NiM1).RightHead, xw, yw, XT, yt, xp, yp)
                If is_inside = True Then
                    xCross = xp
                    yCross = yp
                    sliceIndex = NiM1
                    atWallEnd = True
                    GoTo SKIP
                End If
            End If
            ' Slice bases are tested from left to right, and the first base segment the anchor
            ' crosses is the one used.
            For i1 = 0 To NiM1
                is_inside = LineSegmentsIntesect(analysis.Slices(i1).LeftX, analysis.Slices(i1).BottomLeftY, analysis.Slices(i1).RightX, analysis.Slices(i1).BottomLevel, xw, yw, XT, yt, xp, yp)
                If is_inside = True Then
                    xCross = xp
                    yCross = yp
                    sliceIndex = i1

                    GoTo SKIP
                End If
            Next
            ' This also runs in the full-load cases above, so an anchor that crosses neither the
            ' end faces nor any base ends with zero loads, not PallGEO and PultGEO.
            If is_inside = False Then
                FSrequired = 0
                allowableLoad = 0
                ultimateLoad = 0
                GoTo END_NAILS_CODES
            End If
SKIP:
            ' In the full-load cases the loads from PallGEO and PultGEO stay as they are, and
            ' FSrequired stays 1.
            If b_deadzone = False Then


                ' A working copy of the support is made so its lengths can be changed without
                ' touching the real support.
                Dim dpMinSO1 As New SoilReinforcement.Support
                Dim iCode As Integer = 20
                SoilReinforcement.REDIM_Support_Results(stage, dpMinSO1, False, project.Slabs, section.ProjectInfo)

                CopySupport(support, dpMinSO1, False, True, True)
                ' The free length now runs to the crossing, and the fixed length is only the bond
                ' beyond it. For example, head (0, 10) and crossing (-6, 8.4) give Lfree = sqrt(36
                ' + 2.56) = 6.21.
                dpMinSO1.Lfree = Math.Sqrt((support.BaseOffset - xp) ^ 2 + (support.Elevation - yp) ^ 2)
                dpMinSO1.Lfix = Math.Sqrt((xp - XT) ^ 2 + (yp - yt) ^ 2)


                ' tiebacks(support.Index) is passed by reference, and its GeoSafetyFactor is read
                ' only after this call.
                ultimateLoad = Calculations.Tieback.Tieback_CAPG(stage, dpMinSO1, section.Walls(support.WallIndex).Stages(stage), section.Water(support.WallIndex, stage), section.MyWall(support.WallIndex), boring, iCode, unitSystem, soils, codeSet, section, section.UseSoilBonds, tiebacks(support.Index), isSeismic, useSoilCode, TiebackID, section.Walls(support.WallIndex).Settings, project)
                Dim FStopM1 As Double = 1
                Dim FStrM1 As Double = 1
                Dim FSmosM1 As Double = 1
                Dim FGeoUltimate As Double = tiebacks(support.Index).GeoSafetyFactor, Fmobiliz_Global As Double = 1
                Dim FSglobal As Double = tiebacks(support.Index).GeoSafetyFactor

                ' The default anchor factor comes from the first case of codeSet: F_ANCH_P for
                ' permanent supports and F_ANCH_T for temporary ones.
                FStrM1 = codeSet.Cases(0).F_ANCH_T
                FSmosM1 = codeSet.Cases(0).F_ANCH_P
                If support.IsPermanent Then
                    FStopM1 = FSmosM1
                Else
                    FStopM1 = FStrM1
                End If
                ' The user GEO factor and the code flags are read from the first wall's stage,
                ' whatever support.WallIndex is.
                If section.Walls(0).Stages(stage).Use_UserTiebackGEOFS Then
                    FGeoUltimate = section.Walls(0).Stages(stage).FS_TiebackGEO

                End If
                If section.Walls(0).Stages(stage).SoilCode_Use Or section.Walls(0).Stages(stage).UseMultipleCodes Or useSoilCode Then
                    Fmobiliz_Global = codeSet.Cases(0).F_Qskin
                    If codeSet.Cases(0).AllowFSgeoUSER = False Then
                        FGeoUltimate = 1
                    End If
                End If
                ' With useSoilCode, the anchor and skin factors are taken from the code column and
                ' case set on the first support in section.Supports. This overrides the values
                ' chosen above.
                If useSoilCode Then
                    If support.IsPermanent Then
                        FStopM1 = SoilCodeDefaults.Columns(section.Supports(0).SoilCode_Index).Cases(section.Supports(0).SoilCode_Case).F_ANCH_P
                    Else
                        FStopM1 = SoilCodeDefaults.Columns(section.Supports(0).SoilCode_Index).Cases(section.Supports(0).SoilCode_Case).F_ANCH_T
                    End If
                    Fmobiliz_Global = SoilCodeDefaults.Columns(section.Supports(0).SoilCode_Index).Cases(section.Supports(0).SoilCode_Case).F_Qskin
                    If SoilCodeDefaults.Columns(section.Supports(0).SoilCode_Index).Cases(section.Supports(0).SoilCode_Case).AllowFSgeoUSER = False Then
                        FGeoUltimate = 1
                    End If
                End If

                ' Example: capacity 300 with an anchor factor of 1.5 gives 200, which is under
                ' PultGEO 250 and so is kept. With GEO factor 1.5 and skin factor 1, allowable =
                ' 200 / 1.5 = 133.3 and FSrequired = 200 / 250 = 0.8.
                ultimateLoad = ultimateLoad / FStopM1

                ultimateLoad = Math.Min(ultimateLoad, support.PultGEO(stage))

                FSglobal = FGeoUltimate * Fmobiliz_Global
                allowableLoad = ultimateLoad / FSglobal
                Try
                    FSrequired = ultimateLoad / support.PultGEO(stage)
                Catch ex As Exception
                    FSrequired = 0
                End Try
                ' The cap keeps the ratio at most 1, even when the reduced bond capacity goes
                ' above PultGEO.
                FSrequired = Math.Min(FSrequired, 1)

            End If
END_NAILS_CODES:
            Return FSrequired

        End Function
        ''' <summary>
        ''' Adds the stage axial force's vertical component, per unit width, to ExternalForceB of
        ''' the slice whose x range holds the head. It skips the slice given as skipSlice, which has
        ''' already taken the base-crossing load. It returns that slice's index minus 1, or -1 when
        ''' nothing is added. This uses the raw stage axial force and not the capped SupportAxial.
        ''' </summary>
        Public Function PverticalTiebackSupportAtPointOfApplication(ByRef stage As Integer, ByRef support As SoilReinforcement.Support, ByRef analysis As SlopeAnalysis, ByRef sliceIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef skipSlice As Integer) As Double
            sliceIndex = -1
            Dim i1w As Integer

            ' With a right wall in use, a support whose start and end walls are both set and are
            ' different gets nothing added.
            If section.UseRightWall = True Then
                If support.WallIndexEnd >= 0 And support.WallIndex >= 0 And support.WallIndexEnd <> support.WallIndex Then Return sliceIndex
            End If

            Dim Ni As Integer = analysis.Slices.GetUpperBound(0)
            For i1w = 0 To Ni
                ' When the head lies exactly on a shared slice edge and the first slice is
                ' skipSlice, the loop goes on and can load the next slice, since its LeftX is not
                ' greater than BaseOffset.
                If support.BaseOffset >= analysis.Slices(i1w).LeftX And support.BaseOffset <= analysis.Slices(i1w).RightX Then
                    Find_VALinBetweenX(support.BaseOffset, analysis.Slices(i1w).LeftX, analysis.Slices(i1w).LeftHead, analysis.Slices(i1w).RightX, analysis.Slices(i1w).BottomLevel)
                    Find_VALinBetweenX(support.BaseOffset, analysis.Slices(i1w).LeftX, analysis.Slices(i1w).BottomLeftY, analysis.Slices(i1w).RightX, analysis.Slices(i1w).BottomLevel)
                    ' A support with no wall index (negative) adds no load.
                    If support.WallIndex >= 0 Then
                        Dim dwall = section.Walls(support.WallIndex).MyWall.Top
                        If skipSlice <> i1w Then
                            analysis.Slices(i1w).ExternalForceB += support.AxialForces(stage) * Math.Sin(support.Angle * Math.PI / 180) / support.Spacing
                            sliceIndex = i1w - 1
                            Exit For
                        End If
                    End If

                End If

                ' Slices are ordered by x, so once a slice starts right of the head no later slice
                ' can contain it.
                If analysis.Slices(i1w).LeftX > support.BaseOffset Then Exit For

            Next
            Return sliceIndex
        End Function
#End Region

    End Class
End Module
