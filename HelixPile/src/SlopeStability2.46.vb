' Builds per-pile shear resistance profiles for a slope analysis and answers slice-level queries
' on the slip mass. SetSupportElementShearProfiles clears Constraints and, for each qualifying
' support element, picks a boring at its start X and calls SetSupportElementShearProfile. That
' function samples the pile at fixed steps from its top, runs a pushover analysis at each station
' and keeps the governing lateral capacity per unit spacing. TshearSupportElementPile later uses
' IntersectsLine to find where a pile crosses the slice bases, then reads a profile at that
' distance from the pile top. The remaining functions sum seismic and friction terms over Slices
' or check slice geometry.
Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        Public Function TshearSupportElementPile(ByRef pile As SupportElements.SupportElement, ByRef ProjectTypeLoading As Integer, ByRef FoundationLayers As SummaryTableBuilder.DesignSection, ByRef DistributedLoadIndex As Integer, ByRef oWall As SlopeAnalysis, ByRef oWallStrutForces As SlopeSearchSettings, ByRef WallEnvelop As SlipPoint, ByRef Boreholes As List(Of EarthPressure.SoilLayer2), ByRef soilGenerator As BoringHelpers.Boring, ByRef Mainsettings As SoilCodeDefaults.SoilCodeSet, ByRef ErrorIndex As Integer, ByRef v0 As InterslicePoint) As Object

            ' IntersectsLine overwrites this with the index of the crossed slice, or -1 when
            ' nothing is crossed.
            ErrorIndex = -1
            Dim oWall1 As SlopeAnalysis = oWall

            Dim newx, newz As Double
            ' The pile is treated as the segment from its start to its end point, and newx and
            ' newz receive the crossing point on a slice base.
            If oWall1.IntersectsLine(newx, newz, pile.StartX, pile.StartZ, pile.EndX, pile.EndZ, ErrorIndex) = True Then
                ' This is the distance along the pile from its start, the same measure the profile
                ' stations in Xs use. For example, a start at (0, 10) and a crossing at (0, 7)
                ' give 3.
                Dim distnewPointtoTop As Double = System.Math.Sqrt((pile.StartX - newx) ^ 2 + (pile.StartZ - newz) ^ 2)
                Dim ProfileShear As Double
                If GeometryHelpers.Find_VALatX(v0.Xs, v0.Fx, distnewPointtoTop, ProfileShear, 0) = True Then
                    Return ProfileShear
                Else
                    ' When the lookup fails, the last sampled station and its value are paired
                    ' with the pile end at zero, and the result is taken between those two points.
                    Dim pileLength As Double = System.Math.Sqrt((pile.StartX - pile.EndX) ^ 2 + (pile.StartZ - pile.EndZ) ^ 2)
                    Dim lastIndex = v0.Xs.GetUpperBound(0)
                    Return GeometryHelpers.Find_VALinBetweenX(distnewPointtoTop, v0.Xs(lastIndex), v0.Fx(lastIndex), pileLength, 0.0)
                End If
            Else

                ' If the pile crosses no slice base, it contributes no shear.
                Return 0.0
                'The pile cannot be positioned adjacent to the wall. therefore no shear profile is found
            End If
        End Function

        ''' <summary>
        ''' Slices are tested in array order, and the first base segment hit wins. If a pile crosses
        ''' two bases, the lower slice index is reported. Each base runs from (LeftX, BottomLeftY)
        ''' to (RightX, BottomLevel).
        ''' </summary>
        Public Function IntersectsLine(ByRef x As Double, ByRef z As Double, ByRef x1 As Double, ByRef z1 As Double, ByRef x2 As Double, ByRef z2 As Double, ByRef ErrorIndex As Integer) As Boolean
            Dim index As Integer = -1
            For Each sl In Slices
                index += 1
                If GeometryHelpers.LineSegmentsIntesect(sl.LeftX, sl.BottomLeftY, sl.RightX, sl.BottomLevel, x1, z1, x2, z2, x, z) Then
                    ErrorIndex = index
                    Return True
                End If
            Next
            ' A miss resets ErrorIndex so callers never see a stale slice index.
            ErrorIndex = -1
            Return False
        End Function

        Public Sub SetSupportElementShearProfiles(ByRef FoundationLayers As SummaryTableBuilder.DesignSection, ByRef ProjectTypeLoading As Integer, ByRef DistributedLoadIndex As Integer, ByRef Boreholes As List(Of EarthPressure.SoilLayer2), ByRef soilGenerator As BoringHelpers.Boring, ByRef projectData As CountryLookup.ProjectModel)
            'computing each of the pile's section shear resistance - shear profile
            Constraints.Clear()
            Dim MinimumSoilHeight As Double
            ' With no support elements, Constraints stays empty after the Clear.
            If FoundationLayers.Surcharges2.Count <> 0 Then
                MinimumSoilHeight = BinaryResources.GetDouble(60)
                ' For a positive unit system, the sampling step is fixed at 2.0 instead of the
                ' stored value.
                If FoundationLayers.ProjectInfo.UnitSystem > 0 Then
                    MinimumSoilHeight = 2.0
                End If
                For Each oPile As SupportElements.SupportElement In FoundationLayers.Surcharges2
                    Dim singleSliceSectionsShearProfile As New InterslicePoint
                    ' Elements that are inactive for this loading or of another type get no
                    ' Constraints entry. Constraints positions therefore follow only the
                    ' qualifying elements, in Surcharges2 order.
                    If oPile.IsActive(ProjectTypeLoading) And oPile.Type = BinaryResources.GetInt(15) Then
                        Dim Borehole As New BoringHelpers.Boring(False, False)


                        ' The boring built just above is replaced by the one found at the pile's
                        ' start X.
                        Borehole = FoundationLayers.BoringAtX(oPile.StartX(), ProjectTypeLoading, Boreholes, projectData.Borings, projectData, True)

                        If (FoundationLayers.UseCustomLineMode Or FoundationLayers.SoilZones.Count > 0) Then
                            ' The loop starts at 1, so the first layer's elevation is left
                            ' unrounded.
                            For i = 1 To Borehole.Layers.Count - 1
                                Borehole.Layers(i).EL = Math.Round(Borehole.Layers(i).EL, BinaryResources.GetInt(16))
                            Next
                        End If
                        singleSliceSectionsShearProfile = SetSupportElementShearProfile(MinimumSoilHeight, oPile, ProjectTypeLoading, FoundationLayers, DistributedLoadIndex, Boreholes, Borehole, projectData)
                        Constraints.Add(singleSliceSectionsShearProfile)
                    End If
                Next
            End If
        End Sub
        Public Function SetSupportElementShearProfile(ByRef MinimumSoilHeight As Double, ByRef SoilPile As SupportElements.SupportElement, ByRef eITProjectLoading As Integer, ByRef oFoundationSoilLayers As SummaryTableBuilder.DesignSection, ByRef DistributedLoadIndex As Integer, ByRef Boreholes As List(Of EarthPressure.SoilLayer2), ByRef singleSoilBorehole As BoringHelpers.Boring, ByRef projectData As CountryLookup.ProjectModel) As InterslicePoint
            Dim singleSliceSectionsShearProfile As New InterslicePoint
            ' This is the pile length, which sets how many stations fit along it.
            Dim Soilheight As Double = System.Math.Sqrt((SoilPile.StartX() - SoilPile.EndX) ^ 2 + (SoilPile.StartZ - SoilPile.EndZ) ^ 2)
            ' Assigning a Double to an Integer rounds rather than truncates, so the next check
            ' steps the count back down. For example, a length of 11 with a step of 2 gives 5.5,
            ' which rounds to 6. Since 12 > 11, the count becomes 5, giving stations 0 to 5 at 0,
            ' 2, ..., 10.
            Dim nump As Integer = Soilheight / (MinimumSoilHeight)
            If MinimumSoilHeight * nump > Soilheight Then
                nump -= 1
            End If
            ' The count never drops below zero, so at least one station is always computed.
            nump = System.Math.Max(nump, 0)
            ReDim singleSliceSectionsShearProfile.Xs(nump)
            ReDim singleSliceSectionsShearProfile.Nodes(nump)
            ReDim singleSliceSectionsShearProfile.Fx(nump)
            Dim s As Double = 0.0


            Dim newPile As New SupportElements.SupportElement
            ' The analyses run on a copy, so the caller's element and its axial loads are not
            ' altered by the pushover runs.
            SoilPile.CopyTo(newPile, True)
            SoilPile.CopyAxLoads(newPile)

            For i = 0 To nump
                Dim dummyPushOver As New MOD_HelicalPileResults.HelicalPileResults

                Dim oPilesoil1 As New PileAnalysisModule.PileAnalyzer
                singleSliceSectionsShearProfile.Xs(i) = s
                s += MinimumSoilHeight
                ' The station distance is raised to at least a stored floor value. The running
                ' counter s is unaffected, so later stations keep the regular spacing.
                singleSliceSectionsShearProfile.Xs(i) = System.Math.Max(singleSliceSectionsShearProfile.Xs(i), BinaryResources.GetDouble(16))

                ' The station's elevation is the start Z lowered by sin(angle) times the distance
                ' along the pile. The pushover is then run with the pile top at that level.
                Dim newPileTop As Double = newPile.StartZ - (System.Math.Sin(GeometryHelpers.ToRadians(SoilPile.Angle)) * singleSliceSectionsShearProfile.Xs(i))

                dummyPushOver = oPilesoil1.PerformePilePushOverAllStagesAtLengthFromTop(oFoundationSoilLayers, newPile, Boreholes, newPileTop, eITProjectLoading, projectData, DistributedLoadIndex)
                Dim VcapAtDepth As Double = dummyPushOver.GetVcapAtDepth(singleSliceSectionsShearProfile.Xs(i), eITProjectLoading)
                Dim McapAtDepth As Double = dummyPushOver.GetMcapAtDepth(singleSliceSectionsShearProfile.Xs(i), eITProjectLoading, DistributedLoadIndex)

                Dim nmaxPushIndto = dummyPushOver.LateralPY(eITProjectLoading).PY.GetUpperBound(0)
                ReDim singleSliceSectionsShearProfile.Nodes(i).PY(nmaxPushIndto)
                ' Moments are made absolute in the pushover's own curve as well as in the copy.
                ' The lookup below therefore reads positive moments.
                For j = 0 To nmaxPushIndto

                    dummyPushOver.LateralPY(eITProjectLoading).PY(j).M = System.Math.Abs(dummyPushOver.LateralPY(eITProjectLoading).PY(j).M)
                    singleSliceSectionsShearProfile.Nodes(i).PY(j).M = dummyPushOver.LateralPY(eITProjectLoading).PY(j).M
                    singleSliceSectionsShearProfile.Nodes(i).PY(j).DX = dummyPushOver.LateralPY(eITProjectLoading).PY(j).DX
                    singleSliceSectionsShearProfile.Nodes(i).PY(j).Fx = dummyPushOver.LateralPY(eITProjectLoading).PY(j).Fx
                Next
                ' This finds the lateral force at which the curve reaches the moment capacity at
                ' this depth.
                Dim FxatM As Double = dummyPushOver.ReturnLateralFxAtMoment(dummyPushOver.LateralPY(eITProjectLoading), McapAtDepth)
                ' The governing capacity is the smaller of the shear capacity and the
                ' moment-limited force, divided by spacing to give a per-unit-width value. For
                ' example, Vcap 50, FxatM 30 and spacing 2 give 15.
                singleSliceSectionsShearProfile.Fx(i) = System.Math.Min(VcapAtDepth, FxatM) / SoilPile.Spacing
                ' NaN results, such as 0/0, are stored as zero so later lookups on the profile
                ' still get a number.
                If Double.IsNaN(singleSliceSectionsShearProfile.Fx(i)) Then
                    singleSliceSectionsShearProfile.Fx(i) = 0.0
                End If
            Next
            Return singleSliceSectionsShearProfile
        End Function

        ''' <summary>
        ''' Returns the Mx Moments which are the Lateral Land Slide Forces About pivot point Pt
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function MX_SeismicAboutPT(ByRef Pt As GraphDrawing2.DataPoint, ByRef IndexColumn As Integer) As Double
            ' Each slice's moment about Pt for the given column is added. Without slices the total
            ' is zero.
            Dim SumSliceMomentX As Double
            If Slices Is Nothing Then
                Return 0.0
            End If
            For Each sl In Slices
                SumSliceMomentX += sl.MX_SeismicAboutPT(Pt, IndexColumn)
            Next
            Return SumSliceMomentX
        End Function

        ''' <summary>
        ''' Returns the total weight as it loads the (slipped or not slided) over Z 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SumSliceUpSeismicForce() As Double
            ' This adds up each slice's ExtraLoadY3.
            Dim SumSliceUpSW As Double
            If Slices Is Nothing Then
                Return 0.0
            End If
            For Each sl In Slices

                SumSliceUpSW += sl.ExtraLoadY3

            Next
            Return SumSliceUpSW
        End Function
        ''' <summary>
        ''' Returns the total weight as it loads the (slipped) over X 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SumSliceHorizontalSeismicForce() As Double
            ' This adds up each slice's Bearing value.
            Dim SumSliceHorizontalSW As Double
            If Slices Is Nothing Then
                Return 0.0
            End If
            For Each sl In Slices

                SumSliceHorizontalSW += sl.Bearing

            Next
            Return SumSliceHorizontalSW
        End Function

        ''' <summary>
        ''' Returns the cumulative soil weight load applied on the failure plane
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SumSliceSeismicBaseShearChangeOnFrictionHorizontal() As Double
            Dim SumLoadHorizontal As Double
            If Slices Is Nothing Then
                Return 0.0
            End If

            'http://www.fhwa.dot.gov/engineering/geotech/pubs/009058/geo_07h.cfm
            'Ncot= cos(a)*cos(w-b)*Wn/cos(b)
            'Ncot= cos(90-w)*cos(90-w-b)*Wn/cos(b)
            'Ncot= sin(w)*sin(w+90-b)*Wn/cos(b)
            'Ncot= sin(w)*sin(w+90-b)*Wn/cos(b)
            'on WEbsite: Ncot= sin(w)*[sin(w-b)*Wn/cos(b)]
            'long version Ncot= sin(w)*sin(b-w)*Wn/sin(90-b)

            For Each sl In Slices
                ' Each slice contributes -ExtraLoadY3 * tan(FrictionAngle) * cos(BaseAngle), with
                ' angles in radians as Math expects. For example, 10 with tan 0.5 and cos 0.8
                ' gives -4.
                SumLoadHorizontal += (-1) * sl.ExtraLoadY3 * System.Math.Tan(sl.FrictionAngle) * System.Math.Cos(sl.BaseAngle)
            Next
            Return SumLoadHorizontal
        End Function
        ''' <summary>
        ''' This returns the indices of slices whose left and right X are equal, or an empty list if
        ''' there are none. Unlike the sums above, it requires Slices to be set.
        ''' </summary>
        Public Function HasZeroSliceWidths() As List(Of Integer)
            Dim HasZeroFlag As New List(Of Integer)
            For i = 0 To Slices.GetUpperBound(0)
                If Slices(i).LeftX = Slices(i).RightX Then
                    'the slice is zero width
                    HasZeroFlag.Add(i)
                Else
                    ' the slice has width
                End If
            Next
            Return HasZeroFlag
        End Function
        Public Function HasNegativeHeight() As Boolean
            For s = 0 To Slices.GetUpperBound(0)
                ' A slice counts as negative height when its base lies above its head on either
                ' side, and the first such slice ends the search.
                If Slices(s).BottomLeftY > Slices(s).LeftHead Then
                    Return True
                End If
                If Slices(s).BottomLevel > Slices(s).RightHead Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

End Module
