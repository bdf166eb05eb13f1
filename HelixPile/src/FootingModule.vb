Partial Module FootingModule
    ''' <summary>
    ''' Shared footing list. Every routine in this module takes its footing list as an argument
    ''' instead of reading this field.
    ''' </summary>
    Public Footings As New List(Of Footing)
#Region "Draw/Redim/CheckCorruptFiles/Optimize"
    ''' <summary>
    ''' For each footing in n that is active at stage i, draws the footing on the axis turned by
    ''' section.AngleFromY. When the footing carries piles, it also draws their side view, using the
    ''' CountryLookup tables, the UnitConversions display settings and the optional scour line.
    ''' Inactive footings are skipped, piles included.
    ''' </summary>
    Public Sub Draw_Footings(ByRef gfx As System.Drawing.Graphics, ByRef n As List(Of Footing),
                             ByRef i As Integer, ByRef pe As GraphDrawing2.GraphSettings,
                             ByVal originX As Double, ByVal originY As Double, ByRef pc As ProjectInfoHelper.ProjectInfo2, ByRef section As SummaryTableBuilder.DesignSection,
                             ByVal DrawScourDepth As Boolean, ByVal MudLine As Double, ByVal ScourDepth As Double)
        For j As Integer = 0 To n.Count - 1
            If n(j).IsActive(i) Then
#Region "Draw footing"
                n(j).DrawOnRotatedAxis(gfx, pe.XScale, pe.YScale, pe, i, originX, originY, pc, True, True, section.AngleFromY,
                                       0, 0)
#End Region
#Region "Draw Piles if exist"
                If n(j).IsActive(i) And n(j).Piles.Count > 0 Then
                    n(j).DrawSideViewPiles(gfx, pe, i, originX, originY, pc, CountryLookup.NonHelicalSections(), CountryLookup.HelicalAnchors(),
                                           UnitConversions.ShowGridNumbers, UnitConversions.CutoffDepth, UnitConversions.TitleFont, 0,
                                           DrawScourDepth, MudLine, ScourDepth, False)
                End If
#End Region
            End If
        Next
    End Sub
    ''' <summary>
    ''' Calculates the P at XY Coordinates AtX, AtY located on a Footing PGE
    ''' </summary>
    ''' <remarks></remarks>
    Public Function P_FootingWithinSlice(ByRef f As Footing, ByRef stageNum As Integer,
                                        ByRef AtX As Double, ByRef AtY As Double,
                                        ByRef X1 As Double, ByRef X2 As Double,
                                        ByRef pc As SummaryTableBuilder.DesignSection,
                                        ByRef Y1 As Double, ByRef Y2 As Double,
                                        ByRef TriReturnValues As CountryLookup.ProjectModel) As Double
        '------------------------------------------------------------------------------------------
        'PURPOSE: Calculates the P at XY Coordinates AtX, AtY located on a Footing PGE
        Dim Vx As Double
        Dim tmpY, tmpVyStage As Double
        ' The result starts at zero, so an inactive footing, an early exit or an exception
        ' swallowed by the Catch below returns zero, or whatever value was already set.
        ' Qy_footings passes its own Y1/Y2 as AtX/AtY. It passes the slice end abscissas as X1/X2
        ' and the slice end ordinates as Y1/Y2, so here X1..X2 is the slice width and Y1..Y2 the
        ' slice base at its ends.
        P_FootingWithinSlice = 0
        If (f.IsActive(stageNum)) Then
            Dim IntersectX1 As Double, IntersectY1 As Double
            ' Vy is the stage Pressures value spread over the rectangular plan area: 200 over a 2
            ' by 4 base gives 25. A zero width gives an infinite or NaN value, since Double
            ' division does not throw.
            Dim Vy As Double = f.Pressures(stageNum) / (f.BaseWidthX * f.BaseWidthY)
            Try
                'If the footing has been defined as Surface Footing,
                'then we accumulate Vy * Ax for this footing
                If f.IsSurface Then
                    ' A surface footing skips every elevation test. Its share is the pressure
                    ' times what A_FootingWithinXY returns for the part of the footing inside
                    ' X1..X2.
                    Vx = f.A_FootingWithinXY(X1, X2, AtX, AtY)
                    P_FootingWithinSlice = Vy * Vx
                Else
                    'FOOTING IS EMBEDDED
                    'To calculate Contact Area 3 conditions are checked in the following order
                    'If Spt is not cutting the surface AND footing is not cutting the surface then no need to integrate any section
                    If SurfaceCalculations.Y_SurfaceGeneral(stageNum, f.CenterX, pc) < f.BaseElevation Then Exit Function

                    'Calculate the Wx for the strip - if 0 then no need to integrate this slice
                    Vx = f.A_FootingWithinXY(X1, X2, AtX, AtY)
                    If Vx <= 0 Then Exit Function

                    'If actual elevation (f.BaseElevation) is higher than both existing inclinations at the same elevation
                    If f.BaseElevation < System.Math.Min(Y1, Y2) Then Exit Function
                    'If both elevations are at the same elevation and actual (f.BaseElevation) is below that, then return the length of the slice Wx * P
                    If Y1 = Y2 And f.BaseElevation >= Y1 Then
                        ' Flat slice base at or below BaseElevation: the whole overlap counts. The
                        ' same holds further down when BaseElevation is at or above both ends of a
                        ' sloping slice base.
                        P_FootingWithinSlice = Vx * Vy
                        Exit Function
                    End If
                    'If actual elevation (f.BaseElevation) is lower than both existing inclinations at the same elevation
                    'then return the length of the slice Wx * P
                    If f.BaseElevation >= System.Math.Max(Y1, Y2) Then
                        P_FootingWithinSlice = Vx * Vy
                        Exit Function
                    End If

                    'If slope inclination intersect the Rigid line, then Integrate the region of the strip that 'OVERDESIGNS'
                    Dim tmpA1 As Double, tmpA2 As Double
                    ' tmpA1 and tmpA2 are the footing's x-extents, CenterX plus and minus half of
                    ' BaseWidthX. Only a slice base that LinesIntersect finds crossing the line at
                    ' BaseElevation reaches the partial cases; no crossing leaves the result at
                    ' zero.
                    tmpA1 = f.CenterX + f.BaseWidthX / 2
                    tmpA2 = f.CenterX - f.BaseWidthX / 2
                    If Not GeometryHelpers.LinesIntersect(tmpA1, f.BaseElevation, 0, X1,
                                            Y1, X2, Y2,
                                            IntersectY1, IntersectX1) Then Exit Function
                    'There is an intersection, we will check for which X direction we will add Vx * P
                    If Y1 > Y2 Then
                        'To the Left
                        If IntersectY1 >= tmpA1 Then Exit Function
                        ' Slice base falling to the right: IntersectY1 is used as the crossing's x
                        ' position. The loaded part runs from the crossing, or the left edge if
                        ' that is further right, up to the right edge.
                        If tmpA2 <= tmpA1 And tmpA1 > IntersectY1 Then
                            tmpY = System.Math.Min(tmpA1, X2)
                            tmpVyStage = System.Math.Max(IntersectY1, tmpA2)
                            ' The overlap is scaled by the loaded fraction of the clipped span.
                            ' For example, CenterX 5 and BaseWidthX 4 give edges 3 and 7. With
                            ' X1=2, X2=8 and the crossing at 4, the fraction is
                            ' (min(7,8)-max(4,3))/(min(7,8)-max(3,2)) = 3/4, so three quarters of
                            ' Vx*Vy is returned.
                            P_FootingWithinSlice = Vy * Vx * ((tmpY) - (tmpVyStage)) / (System.Math.Min(tmpA1, X2) - System.Math.Max(tmpA2, X1))
                        End If
                    ElseIf Y1 < Y2 Then
                        'To the Right
                        If IntersectY1 <= tmpA2 Then Exit Function
                        ' Slice base rising to the right: a crossing at or left of the left edge
                        ' returns zero. A crossing inside the span uses the same fraction as the
                        ' falling case, so the counted part still runs from the crossing to the
                        ' right edge.
                        If IntersectY1 > tmpA2 And (IntersectY1 <= tmpA1) Then
                            tmpY = System.Math.Min(tmpA1, X2)
                            tmpVyStage = System.Math.Max(IntersectY1, tmpA2)
                            P_FootingWithinSlice = Vy * Vx * ((tmpY) - (tmpVyStage)) / (System.Math.Min(tmpA1, X2) - System.Math.Max(tmpA2, X1))
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Function
    ''' <summary>
    ''' Adds footing loads to the slices of dr. Each segment between consecutive abscissas gets
    ''' DRYSI times P_FootingWithinSlice, summed over every footing in n. The totals are added onto
    ''' dr.AreaFactors, so a second call adds the footing share again.
    ''' </summary>
    Public Sub Qy_footings(ByRef i As Integer, ByRef dr As SlopeStability2.SlopeSurfaceData, ByRef pc As SummaryTableBuilder.DesignSection, ByRef n As List(Of Footing),
                           ByRef Y1 As Double, ByRef Y2 As Double, ByVal NRMLZD As Boolean, ByRef DRYSI As Double,
                           ByRef TriReturnValues As CountryLookup.ProjectModel)
        If n.Count = 0 Then Exit Sub

        Dim UBNODES As Integer = dr.Abscissas.GetUpperBound(0)
        Dim UBFOOTINGS As Integer = n.Count - 1
        ' There is one entry per segment: UBNODES+1 abscissas give UBNODES segments, indexed
        ' 0..UBNODES-1, matching the j/j+1 pairs read below.
        Dim LoadX(UBNODES - 1) As Double
        For k = 0 To UBFOOTINGS
            For j = 0 To UBNODES - 1
                ' A failure for one footing and segment drops only that term; the other segments
                ' and footings still add their share.
                Try
                    'The (Y) parameters are switched here on purpose
                    LoadX(j) += DRYSI * P_FootingWithinSlice(n(k), i, Y1, Y2,
                                                             dr.Abscissas(j), dr.Abscissas(j + 1), pc, dr.Ordinates(j), dr.Ordinates(j + 1), TriReturnValues)
                Catch ex As Exception
                End Try
            Next
        Next
        ' Normalising divides each segment total by the distance between Y1 and Y2: 30 with Y1=2
        ' and Y2=5 becomes 10. Equal Y1 and Y2 make the totals infinite or NaN.
        If NRMLZD = True Then
            For j = 0 To UBNODES - 1
                LoadX(j) = LoadX(j) / Math.Abs(Y2 - Y1)
            Next
        End If
        For j = 0 To UBNODES - 1
            dr.AreaFactors(j) += LoadX(j)
        Next
    End Sub
    ''' <summary>
    ''' Follows P_FootingWithinSlice, but the surface test uses Y_SurfaceNoWalls, and the branches
    ''' that set a force also record the ends tmpX and tmpY of the loaded strip. The force can then
    ''' be turned into a moment about quanit. Exit Try is used instead of Exit Function, so early
    ''' exits and caught exceptions also reach the final multiplication.
    ''' </summary>
    Public Function MP_FootingWithinSlice(ByRef f As Footing, ByRef stageNum As Integer,
                                         ByRef AtX As Double, ByRef AtY As Double,
                                         ByRef X1 As Double, ByRef X2 As Double, ByRef pc As StageListHelpers.StageSettings, ByRef OutofPCUnits As WallAnalysis.RetainingWall,
                                         ByRef Y1 As Double, ByRef Y2 As Double, ByRef quanit As Double,
                                         ByRef Beta As Double,
                                         ByRef TriReturnValues As CountryLookup.ProjectModel) As Double
        '------------------------------------------------------------------------------------------
        'PURPOSE: Calculates the MP at XY Coordinates AtX, AtY
        'located on a Footing PGE
        '------------------------------------------------------------------------------------------
        Dim Vx As Double
        Dim tmpX, tmpY, tmpVyStage As Double
        Dim AtCenterLeft As Double, AtCenterRight As Double

        If f.IsActive(stageNum) Then
            Dim IntersectX1 As Double, IntersectY1 As Double
            ' AtCenterLeft is CenterX plus half of BaseWidthX and AtCenterRight is CenterX minus
            ' it. Together they clip the strip to the footing's x-span.
            AtCenterLeft = f.CenterX + f.BaseWidthX / 2
            AtCenterRight = f.CenterX - f.BaseWidthX / 2
            Dim Vy As Double = f.Pressures(stageNum) / (f.BaseWidthX * f.BaseWidthY)
            Try
                'If the footing has been defined as Surface Footing,
                'then we accumulate Vy * Ax for this footing
                If f.IsSurface Then
                    Vx = f.A_FootingWithinXY(X1, X2, AtX, AtY)
                    MP_FootingWithinSlice = Vy * Vx
                    ' Surface footing: the strip is the overlap of the footing's x-span with
                    ' X1..X2. A span of 3..7 with a slice of 2..8 gives ends 7 and 3.
                    tmpX = System.Math.Min(AtCenterLeft, X2)
                    tmpY = System.Math.Max(AtCenterRight, X1)
                    Exit Try
                End If
                'FOOTING IS EMBEDDED
                'To calculate Contact Area 3 conditions are checked in the following order
                'If Spt is not cutting the surface AND footing is not cutting the surface then no need to integrate any section
                If SurfaceCalculations.Y_SurfaceNoWalls(stageNum, f.CenterX, pc) < f.BaseElevation Then Exit Try

                'Calculate the Wx for the strip - if 0 then no need to integrate this slice
                Vx = f.A_FootingWithinXY(X1, X2, AtX, AtY)
                If Vx <= 0 Then Exit Try
                'If actual elevation (f.BaseElevation) is higher than both existing inclinations at the same elevation
                If f.BaseElevation < System.Math.Min(Y1, Y2) Then Exit Try
                'If both elevations are at the same elevation and actual (f.BaseElevation) is below that, then return the length of the slice Wx * P
                If Y1 = Y2 And f.BaseElevation >= Y1 Then
                    MP_FootingWithinSlice = Vx * Vy
                    tmpX = System.Math.Min(AtCenterLeft, X2)
                    tmpY = System.Math.Max(AtCenterRight, X1)
                    Exit Try
                End If

                'If slope inclination intersect the Rigid line, then Integrate the region of the strip that 'OVERDESIGNS'
                Dim tmpA1 As Double, tmpA2 As Double
                tmpA1 = f.CenterX + f.BaseWidthX / 2
                tmpA2 = f.CenterX - f.BaseWidthX / 2
                If Not GeometryHelpers.LinesIntersect(tmpA1, f.BaseElevation, 0, X1,
                                        Y1, X2, Y2,
                                        IntersectY1, IntersectX1) Then Exit Try
                'There is an intersection, we will check for which X direction we will add Vx * P
                If Y1 > Y2 Then
                    'To the Left
                    If IntersectY1 >= tmpA1 Then Exit Try
                    If tmpA2 <= tmpA1 And tmpA1 > IntersectY1 Then
                        tmpY = System.Math.Min(tmpA1, X2)
                        tmpVyStage = System.Math.Max(IntersectY1, tmpA2)
                        MP_FootingWithinSlice = Vy * Vx * ((tmpY) - (tmpVyStage)) / (System.Math.Min(tmpA1, X2) - System.Math.Max(tmpA2, X1))

                        ' Falling slice base: the strip ends are the smaller of the right edge and
                        ' X2, and the larger of the left edge and the crossing.
                        tmpX = System.Math.Min(tmpA1, X2)
                        tmpY = System.Math.Max(tmpA2, IntersectY1)
                    End If
                ElseIf Y1 < Y2 Then
                    'To the Right
                    If IntersectY1 <= tmpA2 Then Exit Try
                    If IntersectY1 > tmpA2 And (IntersectY1 <= tmpA1) Then
                        tmpY = System.Math.Min(tmpA1, X2)
                        tmpVyStage = System.Math.Max(IntersectY1, tmpA2)
                        MP_FootingWithinSlice = Vy * Vx * ((tmpY) - (tmpVyStage)) / (System.Math.Min(tmpA1, X2) - System.Math.Max(tmpA2, X1))

                        ' Rising slice base: the strip ends are the smaller of the crossing and
                        ' X2, and the larger of the left edge and X1.
                        tmpX = System.Math.Min(IntersectY1, X2)
                        tmpY = System.Math.Max(tmpA2, X1)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        ' The lever arm is quanit minus the strip midpoint. Ends 7 and 4 give 5.5, so with quanit
        ' 10 the force is multiplied by 4.5. Paths that set neither end also leave the force at
        ' zero, so the product is zero.
        Dim tmpT As Double = (tmpX + tmpY) / 2
        MP_FootingWithinSlice = MP_FootingWithinSlice * (quanit - tmpT)
    End Function

    ''' <summary>
    '''Deletes a Footing from the list of Footings
    ''' </summary>
    ''' <param name="nu"> the list of Footings</param>
    ''' <param name="index">the index of the Footing to be deleted</param>
    ''' <remarks></remarks>
    Public Sub EraseFooting(ByRef nu As List(Of Footing), ByVal index As Integer)
        ' An index outside the list raises an exception that is caught here, so the list is left
        ' as it was.
        Try
            nu.RemoveAt(index)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Aligns every footing's stage arrays with the section that has the most stages. NGA becomes
    ''' the largest GetNumberOfStages over SN, and NGAA the first section that reaches it. A footing
    ''' with more stages is cut back. A footing with fewer is grown, and each new stage copies the
    ''' footing's former last stage through CopyStage with section NGAA.
    ''' </summary>
    Public Sub Footings_RecheckStages(ByRef SN() As SummaryTableBuilder.DesignSection, ByRef FF As List(Of Footing))
        If FF Is Nothing Then Exit Sub
        Dim NGA As Integer = -1, NGAP As Integer
        Dim NGAA As Integer = -1
        For i = 0 To SN.GetUpperBound(0)
            If NGA < SN(i).GetNumberOfStages Then NGAA = i : NGA = SN(i).GetNumberOfStages
        Next
        For i = 0 To FF.Count - 1
            ' NGAP is the footing's last stage index and is compared directly with the count NGA.
            ' With NGAP 3 and NGA 5, the footing is grown to 5 and stage 3 is copied into stages 4
            ' and 5.
            NGAP = FF(i).IsActive.GetUpperBound(0)
            If NGAP > NGA Then
                FF(i).RedimStages(NGA, True)
            ElseIf NGAP < NGA Then
                FF(i).RedimStages(NGA, True)
                For j = NGAP + 1 To NGA
                    FF(i).CopyStage(NGAP, j, SN(NGAA))
                Next
            End If
        Next
    End Sub
#Region "Optimizations"
    ''' <summary>
    ''' Runs only when UnitConversions.IsSnapEnabled is set and the user answers Yes. It redesigns
    ''' footing sil of section i, then copies that reinforcement to footing sil of every linked
    ''' section other than i that is already calculated. Linked sections not yet calculated keep
    ''' their old reinforcement.
    ''' </summary>
    Public Sub FootingOptimizeReinforcement(ByRef Sections() As SummaryTableBuilder.DesignSection, ByRef sil As Integer, ByRef i As Integer, ByRef TriReturnValues As CountryLookup.ProjectModel)
        If UnitConversions.IsSnapEnabled = False Then
            MsgBox("Currently this function is only available for Deep Excavation.", MsgBoxStyle.Information, UnitConversions.AppTitle & " - Warning")
            Exit Sub
        End If
        Dim eg As String = "Are you sure you want to Optimize Rebars for this Pile?" & vbNewLine & "Current reinforcement will be lost."
        Dim ui = MsgBox(eg, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, UnitConversions.AppTitle & " - Warning")
        If ui = MsgBoxResult.Yes Then
            Dim Performed As Boolean
            Dim FootingNew As Footing
            Dim tmpList As New List(Of Integer)
            Try
                ' Performed is set only by this call. If a later copy step throws, the error
                ' message appears, and if the redesign had already succeeded the success message
                ' follows it.
                Performed = MOD_SlabStripGenerator.SlabStripGenerator.Redesign_FootingReinforcement(Sections(i).Footings(sil), eg, Sections(i))
                tmpList = Sections(i).GetListOfLinkedDesignSections(i, Sections)
                For Each dI In tmpList
                    If dI = i Then Continue For
                    If Sections(dI).IsCalculated = True Then
                        ' Footing is a class, so FootingNew refers to the footing in section i
                        ' itself; it is the source copied into the same-index footing of section
                        ' dI.
                        FootingNew = Sections(i).Footings(sil)
                        FootingNew.CopySlabStripReinforcementsToFooting(Sections(dI).Footings(sil))
                    End If
                Next
            Catch ex As Exception
                MsgBox("Something went wrong while optimizing the reinforcement of this pile - optimization was terminated!",, UnitConversions.AppTitle)
            End Try
            If Performed = True Then
                MsgBox("Reinforcement optimized.",, UnitConversions.AppTitle)
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returns through Pw the horizontal stress at X, Y, Z from footing f at stage TT, scaled by AA
    ''' and COEF. A point-load footing uses a closed-form solution picked by ElasticityEquation. An
    ''' area footing is evaluated directly when the plane at Beta is parallel or perpendicular to
    ''' it, and integrated at any other angle. Negative values are clamped to zero before scaling,
    ''' and a pile-free footing may add a shear term.
    ''' </summary>
    Public Sub Footing_Sx(ByRef f As Footing, ByVal TT As Integer, ByRef pc As StageListHelpers.StageSettings, ByVal X As Double, ByVal Y As Double, ByVal Z As Double,
                                   ByRef Pw As Double, ByVal AA As Integer, ByRef OutofPCUnits As WallAnalysis.RetainingWall, ByRef quanit As Double,
                                   ByRef Beta As Double, ByVal COEF As Double, ByRef NEGATIVE As Boolean, ByRef pe As SummaryTableBuilder.DesignSection, ByRef TriReturnValues As CountryLookup.ProjectModel, Optional ByVal AML As WallAnalysis.WallSolver = Nothing)
        Dim tmpAx As Double = 0
        Dim tmpY As Double
        ' Stages beyond the footing's arrays reuse its last stage: TT 8 on a footing with stages
        ' up to 5 reads stage 5.
        Dim tmpTT As Integer = System.Math.Min(f.IsActive.GetUpperBound(0), TT)
        'If PGE Z is below the footing's, then the pressure is 0
        If Z > f.BaseElevation Then tmpAx = 0 : GoTo AkiGuloAgios
        Dim NewPos As Double

        ' NewPos is the footing projected on the section's local x axis, taken from AML when given
        ' and from the first wall's settings otherwise. The embedded checks read the ground there.
        If AML Is Nothing Then
            NewPos = f.GetProjectedXCoordinateToDSlocalXaxis(pe.Walls(0).Settings)
        Else
            NewPos = f.GetProjectedXCoordinateToDSlocalXaxis(AML)
        End If
        If f.TreatAsPointLoad(tmpTT) Then
            ' Codes 0 and 1 multiply COEF by pc.mElasticLoads. Code 0 then continues after the
            ' Select, as unlisted codes do, while code 1 jumps to the surface solution even for an
            ' embedded footing. Codes 3 and 4 use their own 3D routines and skip the embedment
            ' checks.
            Select Case f.ElasticityEquation
                Case 0
                    '2D only --- Coefficient is multiplied by pc.mElasticLoads
                    COEF *= pc.mElasticLoads
                Case 1
                    '2D only --- Coefficient is multiplied by pc.mElasticLoads
                    COEF *= pc.mElasticLoads
                    GoTo check_salakies
                Case 3
                    Dim AA3 As Double = pc.WallTopActive
                    ' AA3 is the active wall top, capped by the higher of the last left-surface
                    ' point and the first right-surface point. CD3 is its height above the active
                    ' wall bottom.
                    AA3 = System.Math.Min(System.Math.Max(pc.LeftSurface(pc.LeftSurface.GetUpperBound(0)).Y, pc.RightSurface(0).Y), AA3)
                    Dim CD3 As Double = AA3 - pc.WallBottomActive
                    Dim tmpResult As DeepExLink.Vertex = f.GetTransformedCoordinates(X, Y, Beta * 180 / Math.PI)
                    If Beta <> 0.0 Then
                        tmpAx = CDbl(Point_Load_Sx_3D_DB33(f.Pressures(tmpTT), tmpResult.X, tmpResult.Y, f.BaseElevation, X, Y, Z, CD3, 0))
                    Else
                        tmpAx = CDbl(Point_Load_Sx_3D_DB33(f.Pressures(tmpTT), tmpResult.X, tmpResult.Y, f.BaseElevation, X, Y, Z, CD3, Beta))
                    End If
                    GoTo AkiGuloAgios
                Case 4
                    Dim AA3 As Double = pc.WallTopActive
                    AA3 = System.Math.Min(System.Math.Max(pc.LeftSurface(pc.LeftSurface.GetUpperBound(0)).Y, pc.RightSurface(0).Y), AA3)
                    Dim CD3 As Double = AA3 - pc.WallBottomActive
                    Dim tmpResult As DeepExLink.Vertex = f.GetTransformedCoordinates(X, Y, Beta * 180 / Math.PI)
                    If Beta <> 0.0 Then
                        tmpAx = Point_Load_Sx_3D_AREMA(f.Pressures(tmpTT), tmpResult.X, tmpResult.Y, f.BaseElevation, X, Y, Z, CD3, 0)
                    Else
                        tmpAx = Point_Load_Sx_3D_AREMA(f.Pressures(tmpTT), tmpResult.X, tmpResult.Y, f.BaseElevation, X, Y, Z, CD3, Beta)
                    End If
                    GoTo AkiGuloAgios
            End Select
            ' Reached by every code other than 1, 3 and 4: an embedded footing goes to the
            ' ground-level test and a surface footing to the Boussinesq solution.
            If Not f.IsSurface Then GoTo AkiGuloEdoFooting
check_salakies:
            tmpAx = Point_Load_Boussinesq_Sx_3D(f.Pressures(tmpTT), f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, quanit, Beta)
            GoTo AkiGuloAgios
AkiGuloEdoFooting:
            ' The ground level at NewPos picks the solution. A base above ground gives zero, a
            ' base exactly at ground uses Boussinesq, and a buried base uses Mindlin with that
            ' ground level as reference.
            tmpY = SurfaceCalculations.Y_Surface(TT, NewPos, pc, OutofPCUnits, TriReturnValues, False)
            If f.BaseElevation > tmpY Then
                tmpAx = 0
            ElseIf f.BaseElevation = tmpY Then
                tmpAx = Point_Load_Boussinesq_Sx_3D(f.Pressures(tmpTT), f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, quanit, Beta)
            ElseIf f.BaseElevation < tmpY Then
                tmpAx = Point_Load_Mindlin_Sx_3D(f.Pressures(tmpTT), tmpY, f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, quanit, Beta)
            End If
        End If
        If Not f.TreatAsPointLoad(tmpTT) Then
            ' The angle between THETA (turned to radians) and Beta is tested through its cosine
            ' rounded to two places. THETA 90 with Beta π/2 gives 1 (parallel), and THETA 0 with
            ' Beta π/2 gives 0 (perpendicular). THETA 45 with Beta 0 gives 0.71, which falls to
            ' integration.
            If Math.Abs(Math.Round(Math.Cos(GeometryHelpers.ToRadians(f.THETA) - Beta), 2)) = 1 Then
                'PGE is parallel to Footing's
                If f.IsSurface Then
                    'Footing is a Surface footing
                    Try
                        tmpAx = f.qX_Footing_Rect_AtXYZ(tmpTT, X, Y, Z)
                    Catch ex As Exception
                        tmpAx = 0
                    End Try
                Else
                    'Footing is Embedded
                    tmpY = SurfaceCalculations.Y_Surface(TT, NewPos, pc, OutofPCUnits, TriReturnValues, False)
                    If f.BaseElevation > tmpY Then
                        tmpAx = 0
                    Else
                        Try
                            tmpAx = f.qX_Footing_Rect_AtXYZ(tmpTT, X, Y, Z)
                        Catch ex As Exception
                            tmpAx = 0
                        End Try
                    End If
                End If
            ElseIf Math.Abs(Math.Round(Math.Cos(GeometryHelpers.ToRadians(f.THETA) - Beta), 2)) = 0 Then
                'PGE is perpendicular to the Footing - transform the footing :)
                Dim TNEG As Double = Beta * 180 / Math.PI
                ' The perpendicular case works on a copy, so f keeps its position and angle. The
                ' copy's centre is re-expressed about X, Y rotated by Beta in degrees, its THETA
                ' is turned by the same angle, and it is then evaluated at local 0, 0.
                Dim tmpf As New Footing(False)
                f.Copy(tmpf, True, False)
                'TRANSFORM THE COPY
                Dim tmpX2(1 - 1), tmpY2(1 - 1) As Double
                tmpX2(1 - 1) = f.CenterX : tmpY2(1 - 1) = f.CenterY
                'Transform the center coordinates of the Slice
                GeometryHelpers.TransformCoordinatesXref(tmpX2, tmpY2, X, Y, TNEG, True)
                tmpf.CenterX = tmpX2(1 - 1) : tmpf.CenterY = tmpY2(1 - 1)
                tmpf.THETA += TNEG

                If f.IsSurface Then
                    Try
                        tmpAx = tmpf.qX_Footing_Rect_AtXYZ(tmpTT, 0, 0, Z)
                    Catch ex As Exception
                        tmpAx = 0
                    End Try
                Else
                    ' The embedded check reads the ground at the centre transformed with the last
                    ' flag False, not at the copy's centre.
                    Dim tmpSI(1 - 1), tmpSX(1 - 1) As Double
                    tmpSI(1 - 1) = f.CenterX : tmpSX(1 - 1) = f.CenterY
                    'Transform the center coordinates of the Slice
                    GeometryHelpers.TransformCoordinatesXref(tmpSI, tmpSX, X, Y, TNEG, False)
                    tmpY = SurfaceCalculations.Y_Surface(TT, tmpSI(1 - 1), pc, OutofPCUnits, TriReturnValues, False)
                    If f.BaseElevation > tmpY Then
                        tmpAx = 0
                    Else
                        Try
                            tmpAx = tmpf.qX_Footing_Rect_AtXYZ(tmpTT, 0, 0, Z)
                        Catch ex As Exception
                            tmpAx = 0
                        End Try
                    End If
                End If
            Else
                tmpAx = IntegrateFootingLoad(f, TT, pc, OutofPCUnits, X, Y, Z, quanit, Beta, NEGATIVE, TriReturnValues)
            End If
        End If
AkiGuloAgios:
        ' Negative stresses are dropped before scaling: -3 becomes 0, while 12 with AA 2 and COEF
        ' 0.5 gives Pw 12.
        tmpAx = System.Math.Max(tmpAx, 0)
        Pw = tmpAx * AA * COEF
        'Add Shear if the case
        If f.Piles.Count = 0 AndAlso (f.ShearX(tmpTT) = 0 Or f.ShearY(tmpTT) = 0) Then
            ' Shear term, reached only for a footing without piles whose ShearX or ShearY at the
            ' stage is zero. Vx uses the cosine and Vy the sine of THETA. The ground at X, never
            ' below BaseElevation, is the reference level, and the absolute value of the Mindlin
            ' horizontal-load result is added to Pw.
            Dim Vx, Vy As Double
            Dim IR As Double = GeometryHelpers.ToRadians(f.THETA)
            Vx = f.ShearX(tmpTT) * COEF * Math.Cos(IR)
            Vy = f.ShearY(tmpTT) * COEF * Math.Sin(IR)
            tmpY = SurfaceCalculations.Y_SurfaceGeneral(TT, X, pe, TriReturnValues)
            tmpY = System.Math.Max(tmpY, f.BaseElevation)
            Dim FF = Point_Load_Mindlin_Sx_3D_HorLoadXY(Vx, Vy, tmpY, f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, quanit, Beta)
            Pw += Math.Abs(FF)

        End If
    End Sub
    ''' <summary>
    ''' Returns through Pw the vertical stress at X, Y, Z from footing f. Points at base level read
    ''' the contact pressure directly, and points above the base get zero. Points below use a
    ''' point-load solution or integration. The result is capped at the footing's own uniform
    ''' pressure and multiplied by tmpPoisson.
    ''' </summary>
    Public Sub Footing_Sz(ByRef f As Footing, ByRef TT As Integer, ByRef pc As StageListHelpers.StageSettings, ByRef X As Double, ByRef Y As Double, ByRef Z As Double,
                         ByRef Pw As Double, ByRef OutofPCUnits As WallAnalysis.RetainingWall, ByRef Beta As Double, ByRef COEF As Double, ByRef TriReturnValues As CountryLookup.ProjectModel)
        Dim tmpAx As Double = 0
        Dim tmpY As Double
        ' tmpPoisson stays 1 unless the stage uses a soil code; then the F_LP of the selected
        ' column and case replaces it.
        Dim tmpPoisson As Double = 1
        Dim tmpTT As Integer = System.Math.Min(f.IsActive.GetUpperBound(0), TT)
        If pc.SoilCode_Use Then tmpPoisson = SoilCodeDefaults.Columns(pc.SoilCode_Index).Cases(pc.SoilCode_Case).F_LP
        ' A point inside the unrotated x-span and above the base gets zero; this test ignores Y
        ' and THETA.
        If X <= f.CenterX + f.BaseWidthX / 2 And X >= f.CenterX - f.BaseWidthX / 2 AndAlso Z > f.BaseElevation Then
            tmpAx = 0
            GoTo LeLe
        End If
        Dim QX2(14), QY2(14) As Double
        Dim YatX() As Double
        ' At base level, compared to three decimals, the point gets the contact pressure
        ' Pressures/(BaseWidthX*BaseWidthY) when it lies in the plan rectangle, rotated by THETA
        ' when that is non-zero. Otherwise it gets zero. Only the first four array slots hold
        ' corners.
        If Math.Round(f.BaseElevation, 3) = Math.Round(Z, 3) Then
            QX2(1 - 1) = f.CenterX - f.BaseWidthX / 2 : QY2(1 - 1) = f.CenterY - f.BaseWidthY / 2
            QX2(2 - 1) = QX2(1 - 1) + f.BaseWidthX : QY2(2 - 1) = QY2(1 - 1)
            QX2(4 - 1) = QX2(2 - 1) : QY2(4 - 1) = f.CenterY + f.BaseWidthY / 2
            QX2(3 - 1) = QX2(1 - 1) : QY2(3 - 1) = QY2(4 - 1)
            If f.THETA Then GeometryHelpers.Rotate_CoordinatesMult(QX2, QY2, f.CenterX, f.CenterY, f.THETA * Math.PI / 180)
            If GeometryHelpers.Inter_ClosedPath_MultiYatX(QX2, QY2, YatX, X, Y <> 0) Then
                ' Y counts as inside when it lies between the first and last values returned for
                ' X, with both ends included.
                If Not (Y > System.Math.Max(YatX(0), YatX(YatX.GetUpperBound(0))) Or Y < System.Math.Min(YatX(0), YatX(YatX.GetUpperBound(0)))) Then
                    tmpAx = f.Pressures(tmpTT) / (f.BaseWidthX * f.BaseWidthY)
                Else
                    tmpAx = 0
                End If
            Else
                tmpAx = 0
            End If
            GoTo LeLe
        End If
        If Z > f.BaseElevation Then tmpAx = 0 : GoTo LeLe
        ' Point-load footing: a surface footing always uses Boussinesq. An embedded one compares
        ' BaseElevation with the ground at CenterX (read with the clamped stage) and gets zero,
        ' Boussinesq or Mindlin.
        If f.TreatAsPointLoad(tmpTT) Then
            If f.IsSurface Then
                tmpAx = Point_Load_Boussinesq_Sz_3D(f.Pressures(tmpTT), f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, Beta, COEF)
                GoTo LeLe
            Else
                tmpY = SurfaceCalculations.Y_Surface(tmpTT, f.CenterX, pc, OutofPCUnits, TriReturnValues, False)
                If f.BaseElevation > tmpY Then
                    tmpAx = 0
                    GoTo LeLe
                ElseIf f.BaseElevation = tmpY Then
                    tmpAx = Point_Load_Boussinesq_Sz_3D(f.Pressures(tmpTT), f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, Beta, COEF)
                    GoTo LeLe
                ElseIf f.BaseElevation < tmpY Then
                    tmpAx = Point_Load_Mindlin_Sz_3D(f.Pressures(tmpTT), tmpY, f.CenterX, f.CenterY, f.BaseElevation, X, Y, Z, Beta, COEF)
                    GoTo LeLe
                End If
            End If
        End If
        If Not f.TreatAsPointLoad(tmpTT) Then tmpAx = IntegrateFootingLoad_SZ(f, tmpTT, pc, OutofPCUnits, X, Y, Z, Beta, COEF, TriReturnValues)
' Every path ends here. The cap keeps the stress at or below the applied contact pressure, so 200
' on a 2 by 4 base limits it to 25.
LeLe:
        'Make sure that we are not taking more pressures than these that are applied on the Footing
        tmpAx = System.Math.Min(tmpAx, f.Pressures(tmpTT) / (f.BaseWidthX * f.BaseWidthY))
        Pw = tmpAx * tmpPoisson
    End Sub
#End Region
End Module
