Partial Friend Module SoilSpringSetup

#Region "Wall Body Functions"

    ''' <summary>
    ''' Calculates the wall envelope results, searches all stages, gets maximum bending 
    ''' moments, shear forces and axial forces across the wall. Also allocates the stability
    ''' results
    ''' </summary>
    ''' <param name="WallBody">The wall whose stage results are enveloped</param>
    ''' <param name="Results_BendingMoments">The high-level bending moments along the wall, you need to fill the Results_Depths parameter for this to work</param>
    ''' <param name="Results_ShearForces">The high-level shear forces along the wall, you need to fill the Results_Depths parameter for this to work</param>
    ''' <param name="Results_AxialForces">The high-level axial forces along the wall, you need to fill the Results_Depths parameter for this to work</param>
    ''' <param name="Results_Depths">The depths at which the results are calculated</param>
    ''' <param name="Results_Displacements">The displacements at the result depths</param>
    ''' <param name="Copy_Stability_Results_ToStages">True if you want the stability results exported to the stage results</param>
    ''' <param name="Max_FSOverturning">The overturning factors of safety per stage</param>
    ''' <param name="Max_PassiveSecurity">The passive security factors of safety per stage</param>
    ''' <param name="Max_GroundAnchorRequirement">The embedment factors of safety per stage</param>
    ''' <param name="Max_FSbasal">The basal stability factors of safety per stage</param>
    ''' <param name="Stages">The earth pressure stages</param>
    ''' <param name="Design">The design section</param>
    ''' <param name="Index_CriticalStage">The index of the critical stage</param>
    ''' <param name="Wall">The retaining wall</param>
    ''' <param name="Project">The project</param>
    Public Sub Calculate_CompositeWallEnvelopes(ByRef WallBody As WallAnalysis.WallSolver, ByRef Results_BendingMoments(,) As Double, ByRef Results_ShearForces(,) As Double, ByRef Results_AxialForces(,) As Double, ByRef Results_Depths() As Double,
                                                ByRef Results_Displacements(,) As Double, ByVal Copy_Stability_Results_ToStages As Boolean,
                                                ByRef Max_FSOverturning() As Double, ByRef Max_PassiveSecurity() As Double, ByRef Max_GroundAnchorRequirement() As Double,
                                                ByRef Max_FSbasal() As Double, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Design As SummaryTableBuilder.DesignSection,
                                                ByRef Index_CriticalStage As Integer, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)

        Dim UB_Depths As Integer
        '----------------------------------------------
        Dim UB_Stages As Integer = WallBody.ActiveSpringsA(0).IsActive.GetUpperBound(0)
        Dim UB_Stage_Depths As Integer = WallBody.RES.EL.GetUpperBound(0)
        Dim UB_BendingMoments As Integer
        Dim J As Integer
        '----------------------------
        Try
            '----------------------------------------
            'get all the infividual UB(s)
            UB_Depths = Results_Depths.GetUpperBound(0)
            '-----------
            If UB_Depths < 0 Then Throw New Exception()
            '---------------------
        Catch ex As Exception
            'if error occurs redimension the bending moments array
            Results_BendingMoments = New Double(UB_Stages, UB_Stage_Depths) {}
            Results_ShearForces = New Double(UB_Stages, UB_Stage_Depths) {}
            Results_AxialForces = New Double(UB_Stages, UB_Stage_Depths) {}
            '-------------------------------------------------------
            Results_Depths = New Double(UB_Stage_Depths) {}
            Results_Displacements = New Double(UB_Stages, UB_Stage_Depths) {}
            '--------------------------------------------------
            'dimensionaize FS storage
            ReDim Max_FSbasal(UB_Stages), Max_PassiveSecurity(UB_Stages), Max_GroundAnchorRequirement(UB_Stages), Max_FSOverturning(UB_Stages)
            'initialize stability results
            For i As Integer = 0 To UB_Stages
                Max_GroundAnchorRequirement(i) = BinaryResources.GetDouble(86)
                Max_FSOverturning(i) = BinaryResources.GetDouble(86)
                Max_PassiveSecurity(i) = BinaryResources.GetDouble(86)
                Max_FSbasal(i) = BinaryResources.GetDouble(86)
            Next
            '-------------------------
            For ii As Integer = 0 To UB_Stage_Depths
                Results_Depths(ii) = WallBody.RES.EL(ii)
            Next
        End Try
        '------------------------------
        'allocate memory to store each individual load line
        '--------------------------------
        Dim BM(UB_Stage_Depths) As Double
        Dim VI(UB_Stage_Depths) As Double
        Dim VJ(UB_Stage_Depths) As Double
        Dim DX(UB_Stage_Depths) As Double
        Dim LOAD_POINTS_DEPTH(UB_Stage_Depths) As Double
        '---criticality parameters
        Dim LIN_CRITICAL As Integer = 0
        '-----------------------------------------------------------------
        For ii As Integer = 0 To LOAD_POINTS_DEPTH.GetUpperBound(0)
            LOAD_POINTS_DEPTH(ii) = WallBody.RES.EL(ii)
        Next
        '-------------------
        'get the required values
        '-------------------------
        Dim MIN_EL As Double = BinaryResources.GetDouble(462)
        Dim MAX_EL As Double = BinaryResources.GetDouble(463)
        '------------------------
        For i As Integer = 0 To UB_Depths
            MIN_EL = Math.Min(MIN_EL, Results_Depths(i))
            MAX_EL = Math.Max(MAX_EL, Results_Depths(i))
        Next i
        '--------------------------------------
        'get the UB of the results
        UB_BendingMoments = Results_BendingMoments.GetUpperBound(0)
        '-----------------
        'get the maximum FS results for each stage
        For ii As Integer = 0 To Math.Min(UB_Stages, UB_BendingMoments)
            'get the factors of safety
            If Stages(ii).Use_FS_Embed Then Max_GroundAnchorRequirement(ii) = Math.Min(Max_GroundAnchorRequirement(ii), Stages(ii).FS_GroundAnchor)
            If Stages(ii).Use_FS_PAS Then Max_PassiveSecurity(ii) = Math.Min(Max_PassiveSecurity(ii), Stages(ii).FS_Passive_Security)
            If Stages(ii).Use_FS_ROT Then Max_FSOverturning(ii) = Math.Min(Max_FSOverturning(ii), Stages(ii).FS_OverTurning)
            If Stages(ii).Calculate_BasalFS And Stages(ii).Basal_IsCalculated Then Max_FSbasal(ii) = Math.Min(Max_FSbasal(ii), Stages(ii).FS_BasalStability)
            'get the nodal results
            For J = 0 To LOAD_POINTS_DEPTH.GetUpperBound(0)
                BM(J) = WallBody.RES.Moment(J, ii)
                VI(J) = WallBody.RES.ShearI(J, ii)
                VJ(J) = WallBody.RES.ShearJ(J, ii)
                DX(J) = WallBody.DisplacementDx(J, ii)
            Next J
            '---------------------------------------------------------
            'find the maximum bending moment values
            If Stages(ii).SpringIsCalculated = False And Design.UseSprings Then Continue For
            '-------------------------------------------------------------------------------------
            LIN_CRITICAL = 0
            For I As Integer = 0 To Results_Depths.GetUpperBound(0)
                'get the critical load line
                '-----------------------
                Dim VALUE As Double
                If GeometryHelpers.Find_VALatX(LOAD_POINTS_DEPTH, BM, Results_Depths(I), VALUE, LIN_CRITICAL) Then
                    'get the value
                    If Math.Abs(VALUE) > Math.Abs(Results_BendingMoments(ii, I)) Then
                        'store the value
                        Results_BendingMoments(ii, I) = VALUE
                    End If
                    '----------------------------------------------------
                    'get the shear force on the WALL - I
                    Dim temp_eL As Double = Results_Depths(I)
                    VALUE = GeometryHelpers.Find_VALinBetweenX(temp_eL, LOAD_POINTS_DEPTH(LIN_CRITICAL), VI(LIN_CRITICAL),
                                                LOAD_POINTS_DEPTH(LIN_CRITICAL + 1), VI(LIN_CRITICAL + 1))
                    If Math.Abs(VALUE) > Math.Abs(Results_ShearForces(ii, I)) Then
                        Results_ShearForces(ii, I) = VALUE
                    End If
                    'get the shear force on the WALL - J
                    temp_eL = Results_Depths(I)
                    VALUE = GeometryHelpers.Find_VALinBetweenX(temp_eL, LOAD_POINTS_DEPTH(LIN_CRITICAL), VJ(LIN_CRITICAL),
                                                LOAD_POINTS_DEPTH(LIN_CRITICAL + 1), VJ(LIN_CRITICAL + 1))
                    If Math.Abs(VALUE) > Math.Abs(Results_AxialForces(ii, I)) Then
                        Results_AxialForces(ii, I) = VALUE
                    End If
                    '--------------------------------------------------------
                    'get the displacement
                    temp_eL = Results_Depths(I)
                    VALUE = GeometryHelpers.Find_VALinBetweenX(temp_eL, LOAD_POINTS_DEPTH(LIN_CRITICAL), DX(LIN_CRITICAL),
                                               LOAD_POINTS_DEPTH(LIN_CRITICAL + 1), DX(LIN_CRITICAL + 1))
                    If Math.Abs(VALUE) > Math.Abs(Results_Displacements(ii, I)) Then
                        Results_Displacements(ii, I) = VALUE
                    End If
                    '---------------------------------------
                End If
            Next I
        Next ii
        '--------------------------------------------------------------------
        'we need to ensure that we calculate for a line load at the cross level
        '------------------------------------------------------
        'check if any of the force points are outside of the boundary of the wall level
        Dim Has_OverDig_Points As Boolean = False
        '----------------
        For I As Integer = 0 To LOAD_POINTS_DEPTH.GetUpperBound(0)
            If LOAD_POINTS_DEPTH(I) > MAX_EL Or LOAD_POINTS_DEPTH(I) < MIN_EL Then
                UB_Depths = UB_Depths + 1
                Has_OverDig_Points = True
                '-------------------------
                ReDim Preserve Results_Depths(UB_Depths)
                ReDim Preserve Results_BendingMoments(UB_BendingMoments, UB_Depths), Results_ShearForces(UB_BendingMoments, UB_Depths),
                    Results_AxialForces(UB_BendingMoments, UB_Depths)
                ReDim Preserve Results_Displacements(UB_BendingMoments, UB_Depths)
                '-----------------------
                Results_Depths(UB_Depths) = LOAD_POINTS_DEPTH(I)
                'get the relevant results values at this INTERVAL
                '-------------------------------------------------
                For J = 0 To Math.Min(UB_Stages, UB_BendingMoments)
                    'get the original moment curves
                    Results_BendingMoments(J, UB_Depths) = WallBody.RES.Moment(I, J)
                    Results_ShearForces(J, UB_Depths) = WallBody.RES.ShearI(I, J)
                    Results_AxialForces(J, UB_Depths) = WallBody.RES.ShearJ(I, J)
                    Results_Displacements(J, UB_Depths) = WallBody.DisplacementDx(I, J)
                Next
            End If
        Next I
        '--------------------------------------------------
        If Has_OverDig_Points Then
            'we should sort the bending moments at Depths matrix
            '-------------------------------------
            For I As Integer = 0 To Results_Depths.GetUpperBound(0) - 1
                For J = I + 1 To Results_Depths.GetUpperBound(0)
                    If Results_Depths(I) < Results_Depths(J) Then
                        'reverse the order
                        GeometryHelpers.SwapValues(Results_Depths(I), Results_Depths(J))
                        'swap all rows
                        For K As Integer = 0 To Results_BendingMoments.GetUpperBound(0)
                            GeometryHelpers.SwapValues(Results_BendingMoments(K, I), Results_BendingMoments(K, J))
                            GeometryHelpers.SwapValues(Results_ShearForces(K, I), Results_ShearForces(K, J))
                            GeometryHelpers.SwapValues(Results_AxialForces(K, I), Results_AxialForces(K, J))
                            GeometryHelpers.SwapValues(Results_Displacements(K, I), Results_Displacements(K, J))
                        Next
                    End If
                Next J
            Next I
        End If
        '------------------------------
        If Copy_Stability_Results_ToStages Then
            'if we need the stability results to be copied
            'copy the Results to the EarthPressureStages
            Copy_Results_ToStageFS(Stages, Max_FSbasal, Max_GroundAnchorRequirement, Max_FSOverturning, Max_PassiveSecurity)
            'copy the results to the wall body
            WallDesign.Copy_Results_ToWall(WallBody, Results_BendingMoments, Results_Depths, Results_ShearForces, Results_AxialForces, Results_Displacements, True, Stages, False, Design, Index_CriticalStage, Wall, Project)
        End If
    End Sub
    ''' <summary>
    ''' Sets the values for each of the, (stability) factors of safety in the earth 
    ''' pressure stage to the results within each stage
    ''' </summary>
    ''' <param name="Stages">The earth pressure stages</param>
    ''' <param name="Max_FSbasal">Basal stability factors of safety in the wall</param>
    ''' <param name="Max_GroundAnchorRequirement">Embedment factors of safety</param>
    ''' <param name="Max_FSOverturning">Overturning factors of safety</param>
    ''' <param name="Max_PassiveSecurity">Passive security factors of safety in the wall</param>
    Public Sub Copy_Results_ToStageFS(ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef Max_FSbasal() As Double, ByRef Max_GroundAnchorRequirement() As Double,
                                       ByRef Max_FSOverturning() As Double, ByRef Max_PassiveSecurity() As Double)
        For I As Integer = 0 To Math.Min(Stages.Count - 1, Max_GroundAnchorRequirement.GetUpperBound(0))
            'get the factors of safety
            If Stages(I).Use_FS_Embed Then Stages(I).FS_GroundAnchor = Max_GroundAnchorRequirement(I)
            If Stages(I).Use_FS_PAS Then Stages(I).FS_Passive_Security = Max_PassiveSecurity(I)
            If Stages(I).Use_FS_ROT Then Stages(I).FS_OverTurning = Max_FSOverturning(I)
            If Stages(I).Calculate_BasalFS And Stages(I).Basal_IsCalculated Then Stages(I).FS_BasalStability = Max_FSbasal(I)
        Next I
    End Sub


#End Region
#Region "Earth Pressure Corrections"

    ''' <summary>
    ''' Applies a factor of safety (or prestress load) or deduction to the earth pressure profile.
    ''' </summary>
    ''' <param name="ConventionalWall">The wall whose pressures are modified</param>
    ''' <param name="Stage_E">The stage in which the load change should be applied</param>
    ''' <param name="SIDE_E">The Sides to which the FS should be applied where: -1 = LEFT, and 1 = RIGHT</param>
    ''' <param name="L_ACTIVE_FS">The factor of safety for the earth pressures on the side given by SIDE_E</param>
    ''' <param name="L_PASSIVE_FS">The factor of safety for the earth pressures on the opposite side</param>
    ''' <param name="R_ACTIVE_FS">The factor for the wall values on the side given by SIDE_E</param>
    ''' <param name="R_PASSIVE_FS">The factor for the wall values on the opposite side</param>
    ''' <param name="ApplyFSs">If TRUE, then the factors of safety applied are written to the report</param>
    ''' <param name="Reporter">The report that receives the applied factors</param>
    ''' <param name="lFSI">The project information used in the report lines</param>
    Public Sub Conventional_ApplyActionToEarthPressures(ByRef ConventionalWall As WallAnalysis.WallSolver, ByRef Stage_E As Integer, ByRef SIDE_E As Integer,
                                                        ByRef L_ACTIVE_FS As Double, ByRef L_PASSIVE_FS As Double,
                                                        ByRef R_ACTIVE_FS As Double, ByRef R_PASSIVE_FS As Double,
                                                        ByRef ApplyFSs As Boolean, ByRef Reporter As FormulaFormatting.FractionBuilder,
                                                        ByRef lFSI As ProjectInfoHelper.ProjectInfo2)
        Dim FSa_L As Double = BinaryResources.GetDouble(9)
        Dim FSa_R As Double = BinaryResources.GetDouble(9)
        Dim FSp_L As Double = BinaryResources.GetDouble(9)
        Dim FSp_R As Double = BinaryResources.GetDouble(9)
        Select Case SIDE_E
            Case -1
                FSa_L = L_ACTIVE_FS
                FSa_R = L_PASSIVE_FS
                FSp_L = R_ACTIVE_FS
                FSp_R = R_PASSIVE_FS
                If ApplyFSs Then
                    'report only if we are applying these factors of safety
                    If L_ACTIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual("Apply left active FS", TextDecoder.Decode("", 62557), CStr(Math.Round(L_ACTIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If L_PASSIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual("Apply left passive pressure FS" & GeometryHelpers.ConfigTextTwo, "to passive pressure:", CStr(Math.Round(L_PASSIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If R_ACTIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 62252), TextDecoder.Decode("", 60638), CStr(Math.Round(R_ACTIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If R_PASSIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 63299), TextDecoder.Decode("", 62557), CStr(Math.Round(R_PASSIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                End If
            Case 1
                FSa_R = L_ACTIVE_FS
                FSa_L = L_PASSIVE_FS
                FSp_R = R_ACTIVE_FS
                FSp_L = R_PASSIVE_FS
                If ApplyFSs Then
                    'report only if we are applying these factors of safety
                    If L_ACTIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 62069), TextDecoder.Decode("", 62557), CStr(Math.Round(L_ACTIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If L_PASSIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 58934) & GeometryHelpers.ConfigTextTwo, "to passive pressure:", CStr(Math.Round(L_PASSIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If R_ACTIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 63299), TextDecoder.Decode("", 60638), CStr(Math.Round(R_ACTIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                    If R_PASSIVE_FS <> BinaryResources.GetDouble(9) Then
                        Reporter.Add_SimpleEqual(TextDecoder.Decode("", 62252), TextDecoder.Decode("", 62557), CStr(Math.Round(R_PASSIVE_FS, BinaryResources.GetInt(2))), "")
                    End If
                End If
        End Select
        Try
            'for each stage result
            Dim UB As Integer = ConventionalWall.ActiveSpringsA.GetUpperBound(0)
            Dim lSoil_L As Integer = -1
            Dim lSoil_R As Integer = -1
            If ApplyFSs = False Then
                For I As Integer = 0 To UB
                    ConventionalWall.ActiveSpringsA(I).R(Stage_E) *= FSa_L
                    ConventionalWall.ActiveSpringsB(I).R(Stage_E) *= FSa_L
                    ConventionalWall.PassiveSpringsA(I).R(Stage_E) *= FSa_R
                    ConventionalWall.PassiveSpringsB(I).R(Stage_E) *= FSa_R
                    ConventionalWall.WaterPressureO(I, Stage_E) *= FSp_L
                    ConventionalWall.WaterPressureP(I, Stage_E) *= FSp_R
                Next
            Else
                'applying factor of safety as a load modifier
                For I As Integer = 0 To UB
                    ConventionalWall.ActiveSpringsA(I).R(Stage_E) *= FSa_L
                    ConventionalWall.ActiveSpringsB(I).R(Stage_E) *= FSa_L
                    If FSa_L <> BinaryResources.GetDouble(9) Then
                        If (ConventionalWall.ActiveSpringsA(I).SoilIndex(Stage_E) <> lSoil_L And ConventionalWall.AtRestV(I, Stage_E) > BinaryResources.GetDouble(8)) Or I = UB Then
                            Reporter.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, "Ea_L at EL = " & Math.Round(ConventionalWall.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61757), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60458), CStr(Math.Round(FSa_L, BinaryResources.GetInt(2))), "", CStr(Math.Round(ConventionalWall.ActiveSpringsA(I).R(Stage_E), BinaryResources.GetInt(2))), lFSI.Grade & TextDecoder.Decode("", 58054))
                            lSoil_L = ConventionalWall.ActiveSpringsA(I).SoilIndex(Stage_E)
                        End If
                        If (ConventionalWall.ActiveSpringsB(I).SoilIndex(Stage_E) <> lSoil_L And ConventionalWall.AtRestV(I, Stage_E) > BinaryResources.GetDouble(8)) Then
                            Reporter.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, "Ea_L at EL = " & Math.Round(ConventionalWall.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61757), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60458), CStr(Math.Round(FSa_L, BinaryResources.GetInt(2))), "", CStr(Math.Round(ConventionalWall.ActiveSpringsB(I).R(Stage_E), BinaryResources.GetInt(2))), lFSI.Grade & TextDecoder.Decode("", 58054))
                            lSoil_L = ConventionalWall.ActiveSpringsB(I).SoilIndex(Stage_E)
                        End If
                    End If
                    '-------------------------------------------------------------------
                    ConventionalWall.PassiveSpringsA(I).R(Stage_E) *= FSa_R
                    ConventionalWall.PassiveSpringsB(I).R(Stage_E) *= FSa_R
                    If FSa_R <> BinaryResources.GetDouble(9) Then
                        If (ConventionalWall.PassiveSpringsA(I).SoilIndex(Stage_E) <> lSoil_R And ConventionalWall.ResultsRa(I, Stage_E) > BinaryResources.GetDouble(8)) Or I = UB Then
                            Reporter.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, "Ea_R at EL = " & Math.Round(ConventionalWall.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61757), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60458), CStr(Math.Round(FSa_R, BinaryResources.GetInt(2))), "", CStr(Math.Round(ConventionalWall.PassiveSpringsA(I).R(Stage_E), BinaryResources.GetInt(2))), lFSI.Grade & TextDecoder.Decode("", 58054))
                            lSoil_R = ConventionalWall.PassiveSpringsA(I).SoilIndex(Stage_E)
                        End If
                        If (ConventionalWall.PassiveSpringsB(I).SoilIndex(Stage_E) <> lSoil_R And ConventionalWall.ResultsRa(I, Stage_E) > BinaryResources.GetDouble(8)) Then
                            Reporter.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, "Ea_R at EL = " & Math.Round(ConventionalWall.RES.EL(I), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61757), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 60458), CStr(Math.Round(FSa_R, BinaryResources.GetInt(2))), "", CStr(Math.Round(ConventionalWall.PassiveSpringsB(I).R(Stage_E), BinaryResources.GetInt(2))), lFSI.Grade & TextDecoder.Decode("", 58054))
                            lSoil_R = ConventionalWall.PassiveSpringsA(I).SoilIndex(Stage_E)
                        End If
                    End If
                    ConventionalWall.WaterPressureO(I, Stage_E) *= FSp_L
                    ConventionalWall.WaterPressureP(I, Stage_E) *= FSp_R
                Next
            End If
        Catch : End Try
    End Sub

#End Region

End Module
