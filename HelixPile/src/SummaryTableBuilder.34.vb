' Keeps surface surcharges, line loads and the per-stage ground surfaces consistent with the wall
' positions in a design section. A surface surcharge gets per-stage elevations Z1 and Z2, and
' sometimes clamped X1 and X2, from the left or right surface polyline of the wall it sits beside.
' The list overload picks the wall and the side, then hands off to the single-wall overload, which
' interpolates with SurfaceElevationAtX or falls back to the general surface lookup. The Recheck
' routines pin the end points of each stage's left and right surfaces to wall positions, then
' delete intermediate points that cross them. The remaining helpers resize per-stage line-load
' arrays and switch stage activation flags.
Partial Friend Module SummaryTableBuilder

    Public Sub AdjustSurfaceSurcharge(ByRef s As SurchargeCalculations.Surcharge, ByRef G As List(Of StageHelpers.WallModel), ByRef [ON] As DesignSection)
        '------------------------------------------------------
        'Για την hot track, στις παραμέτρους της επιφόρτισης,
        'Προσαρμόζει την επιφόρτιση και τις ελαστικές ωθήσεις
        '-----------------------------------------------------
        Dim LastIndex As Integer
        Dim KatiInt As Integer
        ' LastIndex is -1 for an empty list, 0 for a single wall and so on; with one wall the loop
        ' below is skipped and G(0) is used directly.
        LastIndex = G.Count - 1
        ' With two or more walls, walls are tried in list order and the first match decides both
        ' the wall and the side.
        If LastIndex > 0 Then
            For KatiInt = 0 To LastIndex
                ' The test point is the start plus the surcharge width times a stored factor; if
                ' it lies at or left of this wall's X, the surcharge is treated as the left side
                ' of this wall.
                If s.GetX(0) + BinaryResources.GetDouble(234) * (s.GetX(1) - s.GetX(0)) <= G(KatiInt).MyWall.X Then
                    AdjustSurfaceSurcharge(s, G(KatiInt), [ON], True)
                    Return
                End If
                ' Otherwise the surcharge belongs to the right side when its end falls after the
                ' wall X and no further than the right limit of the wall's first stage.
                If s.GetX(1) > G(KatiInt).MyWall.X And s.GetX(1) <= G(KatiInt).Stages(0).GetRightXLimit Then
                    AdjustSurfaceSurcharge(s, G(KatiInt), [ON], False)
                    Return
                End If
            Next KatiInt
            ' A surcharge matching no wall is left unchanged.
            Return
        End If
        ' A single wall only compares the start: a start left of the wall X means the left side,
        ' anything else the right side.
        If s.GetX(0) < G(0).MyWall.X Then
            AdjustSurfaceSurcharge(s, G(0), [ON], True)
            Return
        End If
        AdjustSurfaceSurcharge(s, G(0), [ON], False)
    End Sub
    Public Sub AdjustSurfaceSurcharge(ByRef s As SurchargeCalculations.Surcharge, ByRef G As StageHelpers.WallModel, ByRef [ON] As DesignSection, ByVal d As Boolean)
        '------------------------------------------------------
        'Για την hot track, στις παραμέτρους της επιφόρτισης,
        'Προσαρμόζει την επιφόρτιση και τις ελαστικές ωθήσεις
        '-----------------------------------------------------
        Dim i As Integer
        Dim NumOfStages As Integer
        ' The loop runs to NumOfStages inclusive, so the wall stages, their surfaces and s.Stages
        ' must each hold NumOfStages+1 entries.
        NumOfStages = [ON].GetNumberOfStages
        For i = 0 To NumOfStages
            ' d selects the surface: True reads each stage's LeftSurface, False its RightSurface.
            If d Then
                '-------------------------
                'Επιφόρτιση στην από αριστερά της στάθμης
                '--------------------------
                If s.IsFieldSurcharge Then
                    ' A field surcharge is stretched over the whole left surface, from its first
                    ' point to its last, and its elevations are read at those new bounds because
                    ' GetX is read after X1 and X2 are set.
                    s.X1 = G.Stages(i).LeftSurface(0).X
                    s.X2 = G.Stages(i).LeftSurface(G.Stages(i).LeftSurface.GetUpperBound(0)).X
                    s.Stages(i).Z1 = SurfaceElevationAtX(G.Stages(i).LeftSurface, s.GetX(0))
                    s.Stages(i).Z2 = SurfaceElevationAtX(G.Stages(i).LeftSurface, s.GetX(1))
                Else
                    ' A strip surcharge whose end passes the last left-surface point is clamped
                    ' only for bounded stages; unbounded stages keep their X values and use the
                    ' general lookup.
                    If s.GetX(1) > G.Stages(i).LeftSurface(G.Stages(i).LeftSurface.GetUpperBound(0)).X Then
                        If G.Stages(i).IsBounded Then
                            ' X1 is pulled left when needed so the strip keeps at least the stored
                            ' minimum width below X(1).
                            s.X1 = Math.Min(s.GetX(0), s.GetX(1) - BinaryResources.GetDouble(17))
                            If s.IsActive(i) Then
                                ' X2 is clamped to the last left-surface point only in stages
                                ' where the surcharge is active.
                                s.X2 = G.Stages(i).LeftSurface(G.Stages(i).LeftSurface.GetUpperBound(0)).X
                            End If
                            s.Stages(i).Z1 = SurfaceElevationAtX(G.Stages(i).LeftSurface, s.GetX(0))
                            s.Stages(i).Z2 = SurfaceElevationAtX(G.Stages(i).LeftSurface, s.GetX(1))
                        Else
                            s.Stages(i).Z1 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(0), [ON], CountryLookup.Project3D)
                            s.Stages(i).Z2 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(1), [ON], CountryLookup.Project3D)
                        End If
                    Else
                        ' A strip wholly before the last left-surface point keeps its bounds and
                        ' takes its elevations from the general surface.
                        s.Stages(i).Z1 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(0), [ON], CountryLookup.Project3D)
                        s.Stages(i).Z2 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(1), [ON], CountryLookup.Project3D)
                    End If
                End If
            Else
                '-------------------------
                'Επιφόρτιση στην από δεξιά της στάθμης
                '-------------------------
                If s.IsFieldSurcharge Then
                    s.X1 = G.Stages(i).RightSurface(0).X
                    s.X2 = G.Stages(i).RightSurface(G.Stages(i).RightSurface.GetUpperBound(0)).X
                    s.Stages(i).Z1 = SurfaceElevationAtX(G.Stages(i).RightSurface, s.GetX(0))
                    s.Stages(i).Z2 = SurfaceElevationAtX(G.Stages(i).RightSurface, s.GetX(1))
                Else
                    If G.Stages(i).IsBounded Then
                        ' X1 is pushed right to at least the first right-surface point; for
                        ' example, a start of 2 with the surface starting at 3 gives X1 = 3.
                        s.X1 = Math.Max(s.GetX(0), G.Stages(i).RightSurface(0).X)
                        ' X2 stays at least the stored minimum width past the start.
                        s.X2 = Math.Max(s.GetX(1), s.GetX(0) + BinaryResources.GetDouble(17))
                        s.Stages(i).Z1 = SurfaceElevationAtX(G.Stages(i).RightSurface, s.GetX(0))
                        s.Stages(i).Z2 = SurfaceElevationAtX(G.Stages(i).RightSurface, s.GetX(1))
                    Else
                        s.Stages(i).Z1 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(0), [ON], CountryLookup.Project3D)
                        s.Stages(i).Z2 = SurfaceCalculations.Y_SurfaceGeneral(i, s.GetX(1), [ON], CountryLookup.Project3D)
                    End If
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Flags surface surcharges not placed on a wall whose span does not lie wholly in one zone:
    ''' left of wall 0, between wall 0 and wall 1, or right of wall 1. Any qualifying surcharge
    ''' makes it read Walls(1).
    ''' </summary>
    Public Sub Remove_BAD_SurfaceSurcharges(ByRef al As List(Of SurchargeCalculations.Surcharge), ByRef [ON] As DesignSection)
        '-----------------------------------------------------------
        'Ανιχνεύει και σβήνει όσες επιφορττήσεις εδάφους
        'πέφτουν στο εξωτερικό πρανές του τοιχείου.
        '-----------------------------------------------------------
        If al.Count = 0 Then Return
        Dim i As Integer
        Dim j As Integer
        Dim NumOfStages As Integer
        NumOfStages = [ON].GetNumberOfStages
        Dim LastIndex As Integer
        LastIndex = al.Count - 1
        ' One delete flag per surcharge, all False at first.
        Dim Dele(LastIndex) As Boolean
        ' With no walls, nothing is removed.
        If [ON].GetNumberOfWalls = 0 Then Return
        For i = 0 To LastIndex
            If al(i).IsSurface And al(i).IsOnWall = False Then
                For j = 0 To NumOfStages
                    ' Example with walls at X=0 and X=10: a span of 3..8 passes the second test
                    ' and is kept, while -2..3 fails all three tests and is flagged.
                    If al(i).GetX(1) <= [ON].Walls(0).MyWall.X Then GoTo lblSkip
                    If al(i).GetX(0) > [ON].Walls(0).MyWall.X And al(i).GetX(1) <= [ON].Walls(1).MyWall.X Then GoTo lblSkip
                    If al(i).GetX(0) > [ON].Walls(1).MyWall.X And al(i).GetX(1) > [ON].Walls(1).MyWall.X Then GoTo lblSkip
                    Dele(i) = True
lblSkip:
                Next j
            End If
        Next i
        ' Deletion runs from the highest index down, so each removal only touches positions above
        ' the ones still to visit.
        For i = LastIndex To 0 Step -1
            If Dele(i) Then Erase_Surcharge(i, al)
        Next i
    End Sub
    ''' <summary>
    ''' Sets the activation flag for stages FromStage through ToStage inclusive. Indices outside
    ''' s.Stages throw inside the Try and are ignored, so a range running past the array still
    ''' updates the valid stages. FromStage &gt; ToStage changes nothing.
    ''' </summary>
    Public Sub ActivateSurcharge(ByRef s As SurchargeCalculations.Surcharge, ByVal [ON] As Boolean, ByVal FromStage As Integer, ByVal ToStage As Integer)
        Dim i As Integer
        For i = FromStage To ToStage
            Try
                s.Stages(i).IsActive = [ON]
            Catch ex As Exception

            End Try
        Next i
    End Sub
    ''' <summary>
    ''' Cuts or grows the array to exactly one load, keeps its existing values, and sizes its
    ''' per-stage arrays to i+1 entries.
    ''' </summary>
    Public Sub RedimMyLineLoads(ByRef l() As LineLoads.LineLoad, ByRef i As Integer)
        '--------------------------------------------------------------
        'Προσθέτει στα υπάρχοντα Ενεργητικά Φορτία και ένα επιπλέον
        '--------------------------------------------------------------
        ReDim Preserve l(0)
        ReDim Preserve l(0).IsActive(i)
        ReDim Preserve l(0).ZPositions(i)
        ReDim Preserve l(0).PxLoads(i)
        ReDim Preserve l(0).PzLoads(i)
        ' The single remaining load is marked elastic and its name is set to 0.
        l(0).IsElastic = True
        l(0).name = 0
    End Sub
    ''' <summary>
    ''' Only loads flagged as surface loads are moved. Each stage's Z becomes the general surface
    ''' elevation at the load's X, so ZPositions needs NumberOfStages+1 entries.
    ''' </summary>
    Public Sub AdjustSurfaceLineLoad(ByRef l As LineLoads.LineLoad, ByRef [ON] As DesignSection, ByRef SD As CountryLookup.ProjectModel)
        '-----------------------------------------------------------------------------------------------
        'Για την hot track, στις παραμέτρους της Ενεργητικής Φόρτισης,
        '-----------------------------------------------------------------------------------------------
        Dim j As Integer
        Dim totalNum As Integer
        If l.IsSurface Then
            totalNum = [ON].GetNumberOfStages
            For j = 0 To totalNum
                l.ZPositions(j) = SurfaceCalculations.Y_SurfaceGeneral(j, l.XPosition, [ON], SD)
            Next j
        End If
    End Sub
    ''' <summary>
    ''' Same inclusive-range rule as ActivateSurcharge: out-of-range stage indices throw inside the
    ''' Try and are skipped.
    ''' </summary>
    Public Sub ActivateLineLoad(ByRef l As LineLoads.LineLoad, ByVal [ON] As Boolean, ByVal FromStage As Integer, ByVal ToStage As Integer)
        Dim i As Integer
        For i = FromStage To ToStage
            Try
                l.IsActive(i) = [ON]
            Catch ex As Exception

            End Try

        Next i
    End Sub
    ''' <summary>
    ''' Linear interpolation along a polyline whose points are expected in rising X order.
    ''' </summary>
    Public Function SurfaceElevationAtX(ByVal p() As GraphDrawing2.DataPoint, ByVal x As Double) As Double
        '----------------------------------------------------
        '1)Παίρνει σαν είσοδο το διάνυσμα της επιφάνειας και 
        'το Χ μιας σημείου (π.χ Ελαστική φόρτιση, Greenfiled object)
        '2)Επιστρέφει τη στάθμη στο Χ αυτό
        '---------------------------------------------------
        Dim i As Integer
        Dim j As Integer
        Dim crb As Double
        ' Default result: an x before the first point, or past the last point, returns the first
        ' point's Y.
        SurfaceElevationAtX = p(0).Y
        j = p.GetUpperBound(0)
        ' The loop below uses half-open intervals and never matches the last X exactly, so that
        ' case is handled here.
        If x = p(j).X Then SurfaceElevationAtX = p(j).Y : Return SurfaceElevationAtX
        '-----------------------------------
        For i = 0 To j - 1
            ' Example with p = (0,5),(10,3) and x = 4: the slope is -0.2, so the result is 5 - 0.8
            ' = 4.2.
            If x >= p(i).X And x < p(i + 1).X Then
                Try
                    crb = (p(i + 1).Y - p(i).Y) / (p(i + 1).X - p(i).X)
                Catch
                    'Ειδικα Όπου ΔΧ=0
                    crb = BinaryResources.GetDouble(8)
                End Try
                SurfaceElevationAtX = p(i).Y + crb * (x - p(i).X)
                ' The first segment containing x wins.
                Exit For
            End If
        Next i
        Return SurfaceElevationAtX
    End Function
    ''' <summary>
    ''' Resizes the four per-stage arrays to i+1 entries, keeping their existing values.
    ''' </summary>
    Public Sub RedimLineLoad(ByRef l As LineLoads.LineLoad, ByRef i As Integer)
        ReDim Preserve l.IsActive(i)
        ReDim Preserve l.ZPositions(i)
        ReDim Preserve l.PxLoads(i)
        ReDim Preserve l.PzLoads(i)
    End Sub
    ''' <summary>
    ''' Re-pins each stage's surfaces to the wall. The left surface ends at w.X and the right
    ''' surface starts at w.X plus the section width, with an extra shift for an inclined wall.
    ''' Points that then cross those ends are deleted.
    ''' </summary>
    Public Sub Recheck_StagePoints(ByRef s As List(Of StageListHelpers.StageSettings), ByRef w As WallAnalysis.RetainingWall, ByRef NW() As WallDesign.Wall)
        '----------------------------------------------------
        'Μετά την επαναφορά του τοιχείου στην αρχική του
        'θέση, ρυθμίζει και τα σημεία των επιφανειών. Αν 
        'προβάλλει αποξέσεις, τότε διαγράφονται αυτόματα 
        'από τις επιφάνειες αυτές (εκτός από την πρώτη).
        '----------------------------------------------------
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim SW As Double
        l = s.Count - 1
        For i = 0 To l
            For j = 0 To l
                ' The last left-surface point is pinned to the wall X; the inner loop repeats the
                ' same assignment.
                s(i).LeftSurface(s(i).LeftSurface.GetUpperBound(0)).X = w.X
            Next j
        Next i
        ' Section width comes from the wall design entry at the wall's own index.
        SW = NW(w.MyWallIndex).GetSectionWidth
        ' j = 0 makes the next loops address the first right-surface point.
        j = 0
        For i = 0 To l
            s(i).RightSurface(j).X = w.X + SW
        Next i
        If w.WallIsInclined Then
            For i = 0 To l
                ' Each point is shifted by (Top - Y) times the tangent of the wall angle, so
                ' points lower down shift more; for example, Top = 10 and Y = 4 give 6 times that
                ' tangent.
                s(i).RightSurface(j).X += (w.Top - s(i).RightSurface(j).Y) * Math.Tan(w.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Next i
            For i = 0 To l
' After each deletion the scan restarts, because the upper bound has shrunk and the indices have
' moved.
RestartLeftInclined:
                ' The last left point, the pinned one, is never deleted; any earlier point beyond
                ' it is.
                For j = 0 To s(i).LeftSurface.GetUpperBound(0) - 1
                    If s(i).LeftSurface(j).X > s(i).LeftSurface(s(i).LeftSurface.GetUpperBound(0)).X Then
                        Erase_SurfacePoint(s(i), j, True)
                        GoTo RestartLeftInclined
                    End If
                Next j
            Next i
            For i = 0 To l
RestartRightInclined:
                ' Starting at 1 and stopping before the upper bound keeps both the first and last
                ' right points.
                For j = 1 To s(i).RightSurface.GetUpperBound(0) - 1
                    If s(i).RightSurface(j).X <= s(i).RightSurface(0).X Then
                        Erase_SurfacePoint(s(i), j, False)
                        GoTo RestartRightInclined
                    End If
                Next j
            Next i
        Else
            For i = 0 To l
RestartLeft:
                For j = 0 To s(i).LeftSurface.GetUpperBound(0) - 1
                    ' Without inclination, the pinned ends are exactly w.X and w.X + SW, so these
                    ' values are compared directly.
                    If s(i).LeftSurface(j).X > w.X Then
                        Erase_SurfacePoint(s(i), j, True)
                        GoTo RestartLeft
                    End If
                Next j
            Next i
            For i = 0 To l
RestartRight:
                For j = 1 To s(i).RightSurface.GetUpperBound(0) - 1
                    If s(i).RightSurface(j).X <= w.X + SW Then
                        Erase_SurfacePoint(s(i), j, False)
                        GoTo RestartRight
                    End If
                Next j
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Same pinning for a section around one wall. An optional previous wall fixes the start of the
    ''' left surface. ON_RAILWAY fixes the end of the left surface and the start of the right
    ''' surface, or for an RT wall takes limits from Find_RT_Xlimits_AtEL. An optional ONW fixes the
    ''' end of the right surface.
    ''' </summary>
    Public Sub Recheck_StagePoints_OneWall(ByRef s As List(Of StageListHelpers.StageSettings), ByRef ON_RAILWAY As WallAnalysis.RetainingWall, ByRef ON_OLD_RAILWAY As WallAnalysis.RetainingWall, ByRef ONW As WallAnalysis.RetainingWall, ByRef NW() As WallDesign.Wall, ByRef X As WallStressCalculator.WallData)
        '----------------------------------------------------
        'Μετά την επαναφορά του τοιχείου στην αρχική του
        'θέση, ρυθμίζει και τα σημεία των επιφανειών. Αν 
        'προβάλλει αποξέσεις, τότε διαγράφονται αυτόματα 
        'από τις επιφάνειες αυτές (εκτός από την πρώτη).
        '----------------------------------------------------
        Dim i As Integer
        Dim j As Integer
        Dim l As Integer
        Dim Xleft_OLD_RAILWAY As Double
        Dim Xright_OLD_RAILWAY As Double
        Dim Xleft_RAILWAY As Double
        Dim Xright_RAILWAY As Double
        Dim SW As Double
        l = s.Count - 1  'O αριθμός των Στάσεων
        If Not ON_OLD_RAILWAY Is Nothing Then
            ' This width belongs to the previous wall and is used only for the left-surface start;
            ' it is replaced below.
            SW = NW(ON_OLD_RAILWAY.MyWallIndex).GetSectionWidth
            'Προσάρμοση της επιφάνειας της αμέσως κατάντη της σιδηροτροχιάς
            For i = 0 To l
                s(i).LeftSurface(0).X = ON_OLD_RAILWAY.X + SW
            Next i
            If ON_OLD_RAILWAY.WallIsInclined Then
                For i = 0 To l
                    s(i).LeftSurface(0).X += (ON_OLD_RAILWAY.Top - s(i).LeftSurface(0).Y) * Math.Tan(GeometryHelpers.ToRadians(ON_OLD_RAILWAY.BetaWall))
                Next i
            End If
        End If
        ' Without an RT wall, the left surface ends at the wall X; with one, it ends at the left
        ' limit found at that point's elevation.
        If ON_RAILWAY.UseRT_Wall = False Then
            'Προσάρμοση της επιφάνειας από πάνω σιδηροτροχιά 
            For i = 0 To l
                j = s(i).LeftSurface.GetUpperBound(0)
                For k As Integer = 0 To l
                    s(i).LeftSurface(j).X = ON_RAILWAY.X
                Next k
            Next i
            If ON_RAILWAY.WallIsInclined Then
                For i = 0 To l
                    j = s(i).LeftSurface.GetUpperBound(0)
                    s(i).LeftSurface(j).X += (ON_RAILWAY.Top - s(i).LeftSurface(j).Y) * Math.Tan(GeometryHelpers.ToRadians(ON_RAILWAY.BetaWall))
                Next i
            End If
        ElseIf Not X Is Nothing Then
            For i = 0 To l
                j = s(i).LeftSurface.GetUpperBound(0)
                If s(i).IsBounded Then
                    ' Only bounded stages are moved, and only when a limit is found; otherwise the
                    ' point keeps its X.
                    If WallStressCalculator.Find_RT_Xlimits_AtEL(X, s(i).LeftSurface(j).Y, Xleft_RAILWAY, Xright_RAILWAY) Then
                        s(i).LeftSurface(j).X = Xleft_RAILWAY
                    End If
                End If

            Next i

        End If
        ' All right-side work and both deletion passes depend on stage 0 having a right surface.
        If Not s(0).RightSurface Is Nothing Then
            'Προσάρμοση της επιφάνειας της αμέσως ανάντη της σιδηροτροχιάς
            j = 0
            SW = NW(ON_RAILWAY.MyWallIndex).GetSectionWidth
            For i = 0 To l
                s(i).RightSurface(j).X = ON_RAILWAY.X + SW
            Next i
            If ON_RAILWAY.UseRT_Wall Then
                If Not X Is Nothing Then
                    For i = 0 To l
                        If s(i).IsBounded Then
                            ' For an RT wall, the right start moves to the right limit at its
                            ' elevation, replacing X + SW when a limit is found.
                            If WallStressCalculator.Find_RT_Xlimits_AtEL(X, s(i).RightSurface(0).Y, Xleft_OLD_RAILWAY, Xright_OLD_RAILWAY) Then
                                s(i).RightSurface(0).X = Xright_OLD_RAILWAY
                            End If
                        End If
                    Next i
                End If
            End If
            ' The inclination shift is added after any RT replacement, so it applies on top of
            ' either start value.
            If ON_RAILWAY.WallIsInclined Then
                For i = 0 To l
                    s(i).RightSurface(j).X += (ON_RAILWAY.Top - s(i).RightSurface(j).Y) * Math.Tan(GeometryHelpers.ToRadians(ON_RAILWAY.BetaWall))
                Next i
            End If
            If Not ONW Is Nothing Then
                For i = 0 To l
                    j = s(i).RightSurface.GetUpperBound(0)
                    ' With a further wall present, the right surface ends at that wall's X, plus
                    ' its own inclination shift.
                    s(i).RightSurface(j).X = ONW.X
                Next i
                If ONW.WallIsInclined Then
                    For i = 0 To l
                        j = s(i).RightSurface.GetUpperBound(0)
                        s(i).RightSurface(j).X += (ONW.Top - s(i).RightSurface(j).Y) * Math.Tan(GeometryHelpers.ToRadians(ONW.BetaWall))
                    Next i
                End If
            End If

            'Διαγραφή των σημείων της επιφάνειας του εξωτερικού
            'πρανούς που υπερβαίνει τους όποιου τοίχο
            For i = 0 To l
RestartLeftOneWall:
                For j = 0 To s(i).LeftSurface.GetUpperBound(0) - 1
                    ' Left deletion compares with ON_RAILWAY.X, not with the pinned last point,
                    ' which may sit elsewhere after the RT or inclination changes.
                    If s(i).LeftSurface(j).X > ON_RAILWAY.X Then
                        Erase_SurfacePoint(s(i), j, True)
                        GoTo RestartLeftOneWall
                    End If
                Next j
            Next i
            'Προσάρμοση της επιφάνειας της αμέσως ανάντη 
            For i = 0 To l
RestartRightOneWall:
                For j = 1 To s(i).RightSurface.GetUpperBound(0) - 1
                    ' Right deletion uses ON_RAILWAY.X + SW even where the first point was moved
                    ' elsewhere.
                    If s(i).RightSurface(j).X <= ON_RAILWAY.X + SW Then
                        Erase_SurfacePoint(s(i), j, False)
                        GoTo RestartRightOneWall
                    End If
                Next j
            Next i

        End If
    End Sub
    ''' <summary>
    ''' Copies each source stage's right surface into the left surface of the destination stage at
    ''' the same index; Dest must have at least as many stages as Source.
    ''' </summary>
    Public Sub CopyStageSurfaceRightSideToLeft(ByRef Source As List(Of StageListHelpers.StageSettings), ByRef Dest As List(Of StageListHelpers.StageSettings))
        Dim i As Integer
        Dim MyMax As Integer
        MyMax = Source.Count - 1
        For i = 0 To MyMax
            StageArrayUtils.Copy_Surface(Source(i).RightSurface, Dest(i).LeftSurface)
        Next i
    End Sub
End Module
