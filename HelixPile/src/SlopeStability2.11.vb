' Works out the data a slope-stability search needs: the out-of-plane Y band that loads cover, a
' seismic moment summed over slices, a second copy of one slice-surface structure, and the search
' settings written out as delimited text. The Y-limit routine only ever widens the y1min and y1max
' it is given, so a caller can run it many times to build up one band. The moment sum reads
' Ordinates one element past each slice index. That matches the layout the copy routine sizes,
' where point arrays are one longer than per-slice arrays. The settings text has a fixed field
' order, and its later fields appear only when CurVersion reaches their thresholds.
Imports System.Math
Imports DeepEx
Imports System.Drawing.Drawing2D

Partial Module SlopeStability2
    ''' <summary>
    ''' Picks a local band from ls.L3D_Type and merges it into y1min and y1max. For example, under
    ''' type 0 with soil_limit.Y = 10 and WallSpacing 4 the band is 8 to 12, so an incoming 9 to 11
    ''' becomes 8 to 12.
    ''' </summary>
    Public Sub Find_Ylimits_UniformAreaSurcharges(ByRef i2 As Integer, ByRef soil_limit As WallAnalysis.RetainingWall, ByRef UniformAreaSurcharges As List(Of SoilReinforcement.Support), ByRef PointLoadsA As List(Of UniformSurchargeTools.UniformSurcharge), ByRef y1min As Double, ByRef y1max As Double, ByRef ls As SlopeSearchSettings)
        '---------------------------------------------------------------------------------------------
        '   get y-limits associated with Uniform Area Surcharges
        '...............................................................................................

        ' 1. account for initial surcharge
        Dim y1minL As Double, y1maxL As Double
        ' Records whether any active load set the band. Type 1 uses it to choose its fallback.
        Dim isinit As Boolean = False
        Dim iset As Double
        ' Type 0 uses a band one wall spacing wide, centred on soil_limit.Y.
        If ls.L3D_Type = 0 Then
            y1minL = soil_limit.Y - soil_limit.WallSpacing() / 2
            y1maxL = soil_limit.Y + soil_limit.WallSpacing() / 2
        ElseIf ls.L3D_Type = 1 Then
            ' Type 1 starts from a zero-width band at soil_limit.Y, so Min and Max over point-load
            ' Y values can only grow it from that point.
            y1minL = soil_limit.Y
            y1maxL = soil_limit.Y
            '-------------------------------------------------------------
            ' account for point loads
            '..............................................................
            Try
                For iset = 0 To PointLoadsA.Count - 1
                    Dim i4 As Double = i2
                    ' Clamps the stage index to the last IsActive entry, so a stage past the end
                    ' of the array reuses the last flag. For example, i2 = 7 with upper bound 4
                    ' reads index 4.
                    i4 = Min(i4, PointLoadsA(iset).IsActive.GetUpperBound(0))
                    For iy As Double = 0 To PointLoadsA(iset).Y.GetUpperBound(0)
                        ' The flag depends only on the set and the stage, not on iy. Either every
                        ' Y value of a set enters the band or none does.
                        If PointLoadsA(iset).IsActive(i4) Then
                            y1minL = Min(y1minL, PointLoadsA(iset).Y(iy))
                            y1maxL = Max(y1maxL, PointLoadsA(iset).Y(iy))
                            isinit = True
                        End If
                    Next
                Next
                ' With no active point load the band falls back to the wall-spacing width instead
                ' of staying zero-wide at soil_limit.Y.
                If Not isinit Then
                    y1minL = soil_limit.Y - soil_limit.WallSpacing() / 2
                    y1maxL = soil_limit.Y + soil_limit.WallSpacing() / 2
                End If
            Catch ex As Exception
                '...............................................................................................
                'Catch error in PointLoads
                '   don't terminate
                '...............................................................................................
                y1minL = soil_limit.Y - soil_limit.WallSpacing() / 2
                y1maxL = soil_limit.Y + soil_limit.WallSpacing() / 2
            End Try
        ElseIf ls.L3D_Type = 2 Then
            '--------------------------------------------------------------
            'get max length of strip footing
            Dim S_length As Double = soil_limit.WallSpacing()
            y1minL = soil_limit.Y - soil_limit.WallSpacing() / 2
            y1maxL = soil_limit.Y + soil_limit.WallSpacing() / 2
            Try
                ' An empty list throws on purpose. The catch then leaves the wall-spacing band,
                ' which is the same band set just above.
                Dim nSur As Double = UniformAreaSurcharges.Count - 1
                If nSur < 0 Then Throw New Exception()
                For iset = 0 To nSur
                    ' Unlike type 1, i2 is not clamped here. An index past the flag array throws
                    ' into the catch, which restores the wall-spacing band.
                    If UniformAreaSurcharges(iset).IsActive(i2) Then
                        ' The widest active spacing wins, but S_length never drops below
                        ' WallSpacing. For example, WallSpacing 4 with active spacings 3 and 6
                        ' gives 6, so the band is Y minus 3 to Y plus 3.
                        S_length = Max(S_length, UniformAreaSurcharges(iset).Spacing)
                        isinit = True
                    End If
                Next
                y1minL = soil_limit.Y - S_length / 2
                y1maxL = soil_limit.Y + S_length / 2
            Catch ex As Exception
                y1minL = soil_limit.Y - soil_limit.WallSpacing() / 2
                y1maxL = soil_limit.Y + soil_limit.WallSpacing() / 2
            End Try
        ElseIf ls.L3D_Type = 3 Then
            ' Type 3 uses fixed offsets from soil_limit.Y, and Min and Max make their order
            ' irrelevant. With Y = 10, L3D_Ymin = -3 and L3D_Yplus = 5 the band is 7 to 15, and it
            ' stays the same if the two offsets are swapped.
            y1minL = soil_limit.Y + Min(ls.L3D_Ymin, ls.L3D_Yplus)
            y1maxL = soil_limit.Y + Max(ls.L3D_Yplus, ls.L3D_Ymin)
        End If
        ' Save...
        y1min = Min(y1min, y1minL)
        y1max = Max(y1max, y1maxL)
        '---------------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Sums, for each slice, Thicknesses times hz times the lever arm from y3 down to that slice's
    ''' reference level. Ms starts at zero.
    ''' </summary>
    Public Function M_seismic_AX(ByRef slope_search_specific As SlopeSurfaceData, ByRef y1 As Double, ByRef y3 As Double, ByRef hz As Double) As Double
        '---------------------------------------------------------------------------------------------
        '   return the moment due to the seismic forces
        '   load is calculated AFTER load distribution !
        '___________________________________________________________________________________________
        Dim Ms As Double
        ' The slice count comes from Thicknesses. If it has no elements the upper bound is -1, the
        ' loop is skipped and the result is 0.
        Dim iel As Integer = slope_search_specific.Thicknesses.GetUpperBound(0)
        Dim idest(iel) As Double
        Dim i As Integer
        For i = 0 To iel
            ' The reference level is the mean of four values. It needs Ordinates(i + 1), so
            ' Ordinates must hold at least one more element than Thicknesses. For example, 4, 6, 5
            ' and 5 average to 5, and with thickness 2, hz 0.1 and y3 10 the slice adds 2 × 0.1 ×
            ' 5 = 1.0.
            idest(i) = (slope_search_specific.Ordinates(i) + slope_search_specific.Elevations(i) + slope_search_specific.Ordinates(i + 1) + slope_search_specific.ShearStresses(i)) / 4
            Ms += slope_search_specific.Thicknesses(i) * hz * (y3 - idest(i))
        Next
        '----------------------------------------------------------------------------------------------
        Return Ms
        '----------------------------------------------------------------------------------------------
    End Function
    ''' <summary>
    ''' Sizes every array in SpecificPhi from the source's Abscissas, then assigns each field and
    ''' the four scalar flags and angles from the source.
    ''' </summary>
    Public Sub Copy_SlopeSurfaceTo(ByRef slope_search_specific As SlopeSurfaceData, ByRef SpecificPhi As SlopeSurfaceData)
        '------------------------------------------------------------------------------------------
        ' copy slope_search_specific to SpecificPhi structure
        '...........................................................................................
        Dim nL As Integer, nn As Integer
        ' The upper bound of Abscissas sets every size. Point arrays get nL + 1 elements and
        ' per-slice arrays get nL. For example, 11 abscissas give point arrays 0..10 and slice
        ' arrays 0..9.
        nL = slope_search_specific.Abscissas.GetUpperBound(0)
        '1. define length
        nn = nL - 1
        ReDim SpecificPhi.Abscissas(nL), SpecificPhi.Ordinates(nL), SpecificPhi.NormalForces(nL), SpecificPhi.FrictionForces(nL), SpecificPhi.Depths(nL), SpecificPhi.Elevations(nL), SpecificPhi.ShearStresses(nL), SpecificPhi.Radii(nL), SpecificPhi.GravityLoads(nL), SpecificPhi.HorizontalLoads(nL)
        ReDim SpecificPhi.Stresses(nL), SpecificPhi.EffectiveStresses(nL), SpecificPhi.Intercepts(nL), SpecificPhi.JointForces(nL)
        ' With a single abscissa, nn is -1, so these slice arrays are created with zero elements
        ' rather than failing.
        ReDim SpecificPhi.Normals(nn), SpecificPhi.Masses(nn), SpecificPhi.Slopes(nn), SpecificPhi.Lengths(nn), SpecificPhi.AngleSines(nn), SpecificPhi.Offsets(nn), SpecificPhi.Forces(nn)
        ReDim SpecificPhi.SliceSpacings(nn), SpecificPhi.Thicknesses(nn), SpecificPhi.Widths(nn), SpecificPhi.XCoordinates(nn), SpecificPhi.YCoordinates(nn), SpecificPhi.ZCoordinates(nn)
        ReDim SpecificPhi.DeltaTheta(nn), SpecificPhi.DeltaPhi(nn), SpecificPhi.AreaFactors(nn), SpecificPhi.Bases(nn), SpecificPhi.Velocities(nn), SpecificPhi.UnitWeights(nn)
        '2. copy values
        SpecificPhi.IsPhreatic = slope_search_specific.IsPhreatic
        SpecificPhi.IsSubmerged = slope_search_specific.IsSubmerged
        SpecificPhi.Alpha = slope_search_specific.Alpha
        SpecificPhi.Beta = slope_search_specific.Beta
        SpecificPhi.Abscissas = slope_search_specific.Abscissas
        SpecificPhi.Ordinates = slope_search_specific.Ordinates
        SpecificPhi.NormalForces = slope_search_specific.NormalForces
        SpecificPhi.FrictionForces = slope_search_specific.FrictionForces
        SpecificPhi.Depths = slope_search_specific.Depths
        SpecificPhi.Elevations = slope_search_specific.Elevations
        SpecificPhi.ShearStresses = slope_search_specific.ShearStresses
        SpecificPhi.Radii = slope_search_specific.Radii
        SpecificPhi.GravityLoads = slope_search_specific.GravityLoads
        SpecificPhi.HorizontalLoads = slope_search_specific.HorizontalLoads
        SpecificPhi.Stresses = slope_search_specific.Stresses
        SpecificPhi.EffectiveStresses = slope_search_specific.EffectiveStresses
        SpecificPhi.Intercepts = slope_search_specific.Intercepts
        SpecificPhi.JointForces = slope_search_specific.JointForces
        SpecificPhi.Normals = slope_search_specific.Normals
        SpecificPhi.Masses = slope_search_specific.Masses
        SpecificPhi.Slopes = slope_search_specific.Slopes
        SpecificPhi.Lengths = slope_search_specific.Lengths
        SpecificPhi.Velocities = slope_search_specific.Velocities
        SpecificPhi.UnitWeights = slope_search_specific.UnitWeights
        SpecificPhi.AngleSines = slope_search_specific.AngleSines
        SpecificPhi.Offsets = slope_search_specific.Offsets
        SpecificPhi.Forces = slope_search_specific.Forces
        SpecificPhi.SliceSpacings = slope_search_specific.SliceSpacings
        SpecificPhi.Thicknesses = slope_search_specific.Thicknesses
        SpecificPhi.Widths = slope_search_specific.Widths
        SpecificPhi.XCoordinates = slope_search_specific.XCoordinates
        SpecificPhi.YCoordinates = slope_search_specific.YCoordinates
        SpecificPhi.ZCoordinates = slope_search_specific.ZCoordinates
        SpecificPhi.DeltaTheta = slope_search_specific.DeltaTheta
        SpecificPhi.DeltaPhi = slope_search_specific.DeltaPhi
        SpecificPhi.AreaFactors = slope_search_specific.AreaFactors
        SpecificPhi.Bases = slope_search_specific.Bases
        '---------------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Appends the settings to strT in a fixed order, with sep after every value, so the text
    ''' always ends with sep. A reader has to take fields back in exactly this order.
    ''' </summary>
    Public Sub SlopeSearch_ToString(ByRef strT As String, ByRef A As SlopeSearchSettings, ByRef sep As String, ByRef CurVersion As Double)
        '-------------------------------------------------------------------------------------------------
        '   convert results from SlopeSearch_Result to strT
        '   strT = input/output
        '   sep  = separation character
        '...................................................................................................
        Dim UseSingleCenter = SlopeReturnUseSingleCenterRad(A.CenterSearchMethod, True)
        ' The two values written in place of stored center and exact-coordinate flags come from
        ' helpers fed CenterSearchMethod, not directly from A.
        Dim UseExactC = SlopeReturnUseExactCoord(A.CenterSearchMethod, True)
        ' Booleans are written as True or False through string concatenation, and numbers through
        ' their default string conversion.
        strT = strT & A.A_act & sep & A.PassiveArea & sep & A.SliceWidth & sep
        strT = strT & A.IncludeAct & sep & A.IncludePas & sep & A.nIter & sep
        strT = strT & A.nMIN & sep & A.RadiusCount & sep & A.XSteps & sep & A.YSteps & sep
        strT = strT & A.R_FinType & sep & A.R_StartType & sep & A.FinishRadiusEL & sep
        strT = strT & A.Rf_StrP & sep & A.Rs_FromBot & sep & A.Rs_FromSub & sep
        strT = strT & A.SUP_Type & sep & A.Tolerance & sep & A.Type & sep & A.UseWallShear & sep
        strT = strT & A.UseWallVult & sep & A.VER_Ndiv & sep & A.VER_Type & sep
        strT = strT & A.LeftX & sep & A.RightX & sep & A.BottomY & sep & A.TopY & sep
        strT = strT & A.L3D_Type & sep & A.L3D_Ymin & sep & A.L3D_Yplus & sep
        strT = strT & A.Rotation & sep & UseSingleCenter & sep & A.UseSingleRadius & sep & A.Option_IncreaseBaseShearDueToTiebacks & sep & A.rSingle & sep
        strT = strT & A.MP_FSinitial & sep & A.MP_LamdaZero & sep & A.MP_mEXP & sep & A.MP_vEXP & sep
        strT = strT & UseExactC & sep & A.UseExactRadius & sep & A.UseRadiiPoints & sep
        strT = strT & A.CenterX & sep & A.CenterY & sep & A.DeltaX & sep & A.DeltaZ & sep
        strT = strT & A.R_Start & sep & A.FinishRadius & sep & A.RPstart.X & sep & A.RPstart.Y & sep & A.RPfinish.X & sep & A.RPfinish.Y & sep
        strT = strT & A.UseTensionCrack & sep & A.Crack_FillWithWater & sep & A.Crack_Auto & sep & A.Crack_Depth & sep
        strT = strT & A.UseBlockAnalysis & sep & A.BL_Ndiv & sep & A.BlockPointStart.X & sep & A.BlockPointStart.Y & sep & A.BlockPointEnd.X & sep & A.BlockPointEnd.Y & sep
        strT = strT & A.Sweep_Act & sep & A.Sweep_Pas & sep & A.Sweep_ActUse & sep & A.Sweep_PasUse & sep & A.Sweep_ActN & sep & A.Sweep_PasN & sep

        ' From this field on, output depends on CurVersion. The thresholds do not rise in writing
        ' order, since 739 and 1657 come after 3225, so a reader must test the same thresholds in
        ' the same sequence. For example, CurVersion 1700 adds only UseUserSurface,
        ' IsNailSpacingFixed and CenterSearchMethod.
        strT = strT & A.UseUserSurface & sep
        If CurVersion >= 3224 Then strT = strT & A.IsNailLayoutFixed & sep
        ' Three nail-mobilization fields go out together once CurVersion reaches 3225.
        If CurVersion >= 3225 Then strT = strT & A.SoilNails_CalculateMobilizationFromIteration & sep & A.SoilNails_MobilizationInteractionFactor & sep & _
                              A.SoilsNails_MinMobilizationFactor & sep
        If CurVersion >= 739 Then strT = strT & A.IsNailSpacingFixed & sep
        ' Twelve fields, the force-correction flag, the AUTO search group and both force
        ' tolerances, are added together at 3226 or above.
        If CurVersion >= 3226 Then
            strT = strT & A.MP_ApplyForceCorrectionsForNails & sep
            strT = strT & A.AUTO_Use & sep
            strT = strT & A.AUTO_DXi & sep
            strT = strT & A.AUTO_DYi & sep
            strT = strT & A.AUTO_nP & sep
            strT = strT & A.AUTO_XLmin & sep
            strT = strT & A.AUTO_XLmax & sep
            strT = strT & A.AUTO_XRmin & sep
            strT = strT & A.AUTO_XRmax & sep
            strT = strT & A.AUTO_MaxIter & sep
            strT = strT & A.ForceTolerance & sep
            strT = strT & A.ExamineForceTol & sep
        End If
        ' CenterSearchMethod is written here even though earlier positions already used values
        ' derived from it.
        If CurVersion >= 1657 Then strT = strT & A.CenterSearchMethod & sep
        If CurVersion >= 3227 Then _
            strT = strT & A.UseFactorForTiebackShear & sep & A.FactorTiebackShear & sep
        If CurVersion >= 3228 Then _
            strT = strT & A.IgnoreTiebackNormalAtWall & sep
        If CurVersion >= 3229 Then _
            strT = strT & A.UseAvailableNailShearMethod & sep
        ' This is the highest threshold, so a CurVersion of 3230 or more writes every field in the
        ' routine.
        If CurVersion >= 3230 Then _
            strT = strT & A.ForceUltimateWallShear & sep & A.LimitNegativeAngle & sep & A.NegAngLim & sep

        '-------------------------------------------------------------------------------------------------
    End Sub
End Module
