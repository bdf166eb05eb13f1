' Clips the left and right surface point arrays of every stage to the section margins and wall
' faces, changing the arrays in place. Both routines first clean each stage's left surface.
' Interior points left of the left margin are dropped, and the first point is set onto that
' margin. They then cut or extend the right surface so that it ends exactly at the right margin,
' with the Y value there taken from SurfaceCalculations.Y_Surface. Recheck_StageCoord also moves
' surface ends onto inclined wall faces, while Recheck_StageCoord_OneWall takes both margins from
' the first stage's own surfaces.
Imports System.Numerics

Partial Module StageArrayUtils
    Public Const Unit As Integer = 1
#Region "Tramos"
    ''' <summary>
    ''' AllWalls(0) is always read, and AllWalls(1) is read whenever the right wall is in use, so
    ''' the list must hold those entries for the call to succeed.
    ''' </summary>
    Public Sub Recheck_StageCoord(ByRef AllStgCoordInRiverPoint As List(Of StageListHelpers.StageSettings), ByRef AllWalls As List(Of StageHelpers.WallModel), ByRef [aS] As ProjectInfoHelper.ProjectInfo2, ByRef aWySect As SummaryTableBuilder.DesignSection, ByRef DataDiseño As CountryLookup.ProjectModel)
        Dim nn, MM As Integer
        Dim YmenorRM_aguas_arriba, YmenorRM_aguas_abajo As Double
        Dim YSUPRIGHTMarg_Superior As Double
        Dim a As Integer
        Dim UbupperRM As Integer
        Dim nmax As Integer = AllStgCoordInRiverPoint.Count - 1
        Dim LeftMargen As Double = [aS].Left
        Dim X_rightMARG As Double
        X_rightMARG = [aS].Right
        Dim nwalls As Integer = aWySect.GetNumberOfWalls
        ' When a right wall is in use, the right margin becomes the X of the second wall instead
        ' of the project's Right value.
        If aWySect.UseRightWall = True And nwalls > 0 Then
            X_rightMARG = AllWalls(1).MyWall.X
        End If
        Dim Count As Integer
        For Count = 0 To nmax
' The label sits inside the loop, so a jump back here rescans the same stage from its first point
' and reads the upper bound again after it has shrunk.
comprueba:
            Dim UpperRM As Integer = AllStgCoordInRiverPoint(Count).LeftSurface.GetUpperBound(0)
            If AllWalls(0).MyWall.WallIsInclined Then
                ' For an inclined first wall, the last left point is moved onto the wall face:
                ' wall X plus (Top minus the point's Y) times the tangent of BetaWall, scaled by
                ' the ratio of the two BinaryResources values.
                AllStgCoordInRiverPoint(Count).LeftSurface(UpperRM).X = AllWalls(0).MyWall.X + (AllWalls(0).MyWall.Top - AllStgCoordInRiverPoint(Count).LeftSurface(UpperRM).Y) * Math.Tan(AllWalls(0).MyWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            End If
            For a = 0 To UpperRM
                ' The first and last points are never removed. Example with LeftMargen 3 and X =
                ' [2, 1, 5, 8]: point 1 is dropped by shifting later points down, giving [2, 5,
                ' 8]. The scan then restarts, and the first X becomes 3.
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X < LeftMargen And a > 0 And a < UpperRM Then
                    Dim b As Integer
                    For b = a To UpperRM - 1
                        AllStgCoordInRiverPoint(Count).LeftSurface(b).X = AllStgCoordInRiverPoint(Count).LeftSurface(b + 1).X
                        AllStgCoordInRiverPoint(Count).LeftSurface(b).Y = AllStgCoordInRiverPoint(Count).LeftSurface(b + 1).Y
                    Next
                    ReDim Preserve AllStgCoordInRiverPoint(Count).LeftSurface(0 To UpperRM - 1)
                    GoTo comprueba '       por si tuviera tab menor del borde izqdo
                End If
                ' Together with the next check, the first point always ends with X equal to
                ' LeftMargen, whichever side of the margin it started on.
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X < LeftMargen And a = 0 Then
                    AllStgCoordInRiverPoint(Count).LeftSurface(a).X = LeftMargen
                End If
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X > LeftMargen And a = 0 Then
                    AllStgCoordInRiverPoint(Count).LeftSurface(a).X = LeftMargen
                End If
            Next
        Next
        ' For an inclined first wall, the first right point is placed on the far face, offset by
        ' the section width of the design wall at MyWallIndex. The jump then skips the margin
        ' clipping below.
        If AllWalls(0).MyWall.WallIsInclined Then
            For Count = 0 To nmax
                AllStgCoordInRiverPoint(Count).RightSurface(0).X = AllWalls(0).MyWall.X + DataDiseño.Walls(AllWalls(0).MyWall.MyWallIndex).GetSectionWidth + (AllWalls(0).MyWall.Top - AllStgCoordInRiverPoint(Count).RightSurface(0).Y) * Math.Tan(AllWalls(0).MyWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            Next
            GoTo tratarRM
        End If
        ' Guardar coordenada X del punto superior en margen derecha
        For Count = 0 To nmax
            ' The second Y_Surface overload also receives the tie rods of the section's first
            ' wall.
            If aWySect.Walls(0).MyWall.UseRT_Wall = False Then
                YSUPRIGHTMarg_Superior = SurfaceCalculations.Y_Surface(Count, X_rightMARG, AllStgCoordInRiverPoint(Count), AllWalls(0).MyWall, DataDiseño, False)
            Else
                YSUPRIGHTMarg_Superior = SurfaceCalculations.Y_Surface(Count, X_rightMARG, AllStgCoordInRiverPoint(Count), AllWalls(0).MyWall, aWySect.Walls(0).TieRods, DataDiseño)
            End If
            UbupperRM = AllStgCoordInRiverPoint(Count).RightSurface.GetUpperBound(0)
            ' With only two points, the end point is simply replaced by the margin point.
            If UbupperRM = 1 Then
                AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X = X_rightMARG
                AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).Y = YSUPRIGHTMarg_Superior
            Else
                ' A surface that stops short of the margin is extended by moving its last point.
                ' Otherwise it is cut at the first segment that crosses the margin.
                If AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X < X_rightMARG Then
                    AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X = X_rightMARG
                    AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).Y = YSUPRIGHTMarg_Superior
                Else
                    For a = 1 To UbupperRM
                        'toma XSUPRIGHTMarg_Superior:
                        YmenorRM_aguas_arriba = AllStgCoordInRiverPoint(Count).RightSurface(a).X
                        YmenorRM_aguas_abajo = AllStgCoordInRiverPoint(Count).RightSurface(a - 1).X
                        ' Example with X = [0, 4, 11, 12] and margin 10: at a = 2, 11 ≥ 10 and 4 <
                        ' 10, so the array is shrunk to indices 0..2. Point 2 becomes (10, Y) and
                        ' the point at 12 is discarded.
                        If YmenorRM_aguas_arriba >= X_rightMARG And YmenorRM_aguas_abajo < X_rightMARG Then
                            ReDim Preserve AllStgCoordInRiverPoint(Count).RightSurface(0 To a - 1 + 1)
                            AllStgCoordInRiverPoint(Count).RightSurface(a).X = X_rightMARG
                            AllStgCoordInRiverPoint(Count).RightSurface(a).Y = YSUPRIGHTMarg_Superior
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
tratarRM:
        ' This step is reached after either the inclined-wall jump or the clipping. With a right
        ' wall and any inclined wall, the last right point is placed on the second wall's face,
        ' and the surface is cut where it first reaches that X.
        If aWySect.UseRightWall AndAlso (AllWalls(0).MyWall.WallIsInclined OrElse AllWalls(1).MyWall.WallIsInclined) Then
            For Count = 0 To nmax
                MM = AllStgCoordInRiverPoint(Count).RightSurface.GetUpperBound(0)
                AllStgCoordInRiverPoint(Count).RightSurface(MM).X = AllWalls(1).MyWall.X + (AllWalls(1).MyWall.Top - AllStgCoordInRiverPoint(Count).RightSurface(MM).Y) * Math.Tan(AllWalls(1).MyWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                X_rightMARG = AllStgCoordInRiverPoint(Count).RightSurface(MM).X : YSUPRIGHTMarg_Superior = AllStgCoordInRiverPoint(Count).RightSurface(MM).Y
                ' Because X_rightMARG now equals the last X, a crossing is always found by MM at
                ' the latest. Example with X = [0, 9, 5, 8]: at nn = 1, 9 ≥ 8 and 0 < 8, so only
                ' [0, (8, Y)] remains.
                For nn = 1 To MM
                    'toma XSUPRIGHTMarg_Superior:
                    YmenorRM_aguas_arriba = AllStgCoordInRiverPoint(Count).RightSurface(nn).X
                    YmenorRM_aguas_abajo = AllStgCoordInRiverPoint(Count).RightSurface(nn - 1).X
                    If YmenorRM_aguas_arriba >= X_rightMARG And YmenorRM_aguas_abajo < X_rightMARG Then
                        ReDim Preserve AllStgCoordInRiverPoint(Count).RightSurface(0 To nn - 1 + 1)
                        AllStgCoordInRiverPoint(Count).RightSurface(nn).X = X_rightMARG
                        AllStgCoordInRiverPoint(Count).RightSurface(nn).Y = YSUPRIGHTMarg_Superior
                        Exit For
                    End If
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Applies the same left and right clipping against a single retaining wall, without placing
    ''' any points on inclined wall faces.
    ''' </summary>
    Public Sub Recheck_StageCoord_OneWall(ByRef AllStgCoordInRiverPoint As List(Of StageListHelpers.StageSettings), ByRef OneWall As WallAnalysis.RetainingWall, ByVal [aS] As ProjectInfoHelper.ProjectInfo2, ByRef DataDiseño As CountryLookup.ProjectModel)
        Dim YmenorRM_aguas_arriba, YmenorRM_aguas_abajo As Double
        Dim YSUPRIGHTMarg_Superior As Double
        Dim a As Integer
        Dim UbupperRM As Integer
        Dim nmax As Integer = AllStgCoordInRiverPoint.Count - 1
        ' Both margins are read from stage 0 before any changes are made, so stage 0's first left
        ' point and last right point set the limits for every stage.
        Dim LeftMargen As Double = AllStgCoordInRiverPoint(0).LeftSurface(0).X
        Dim RightMargen As Double = AllStgCoordInRiverPoint(0).RightSurface(AllStgCoordInRiverPoint(0).RightSurface.GetUpperBound(0)).X
        Dim Count As Integer
        For Count = 0 To nmax
comprueba:
            Dim UpperRM As Integer = AllStgCoordInRiverPoint(Count).LeftSurface.GetUpperBound(0)
            ' This follows the same left-surface rules as Recheck_StageCoord: interior points left
            ' of the margin are removed with a restart, and the first point is pinned to
            ' LeftMargen.
            For a = 0 To UpperRM
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X < LeftMargen And a > 0 And a < UpperRM Then
                    Dim b As Integer
                    For b = a To UpperRM - 1
                        AllStgCoordInRiverPoint(Count).LeftSurface(b).X = AllStgCoordInRiverPoint(Count).LeftSurface(b + 1).X
                        AllStgCoordInRiverPoint(Count).LeftSurface(b).Y = AllStgCoordInRiverPoint(Count).LeftSurface(b + 1).Y
                    Next
                    ReDim Preserve AllStgCoordInRiverPoint(Count).LeftSurface(0 To UpperRM - 1)
                    GoTo comprueba '       por si tuviera tab menor del borde izqdo
                End If
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X < LeftMargen And a = 0 Then
                    AllStgCoordInRiverPoint(Count).LeftSurface(a).X = LeftMargen
                End If
                If AllStgCoordInRiverPoint(Count).LeftSurface(a).X > LeftMargen And a = 0 Then
                    AllStgCoordInRiverPoint(Count).LeftSurface(a).X = LeftMargen
                End If
            Next
        Next
        For Count = 0 To nmax
            ' Y is evaluated at RightMargen for this stage against OneWall, using the overload
            ' without tie rods.
            YSUPRIGHTMarg_Superior = SurfaceCalculations.Y_Surface(Count, RightMargen, AllStgCoordInRiverPoint(Count), OneWall, DataDiseño, False)
            UbupperRM = AllStgCoordInRiverPoint(Count).RightSurface.GetUpperBound(0)
            If UbupperRM = 1 Then
                AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X = RightMargen
                AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).Y = YSUPRIGHTMarg_Superior
            Else
                If AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X < RightMargen Then
                    AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).X = RightMargen
                    AllStgCoordInRiverPoint(Count).RightSurface(UbupperRM).Y = YSUPRIGHTMarg_Superior
                    ' The jump lands on the label just before Next, so it only skips the crossing
                    ' search and moves on to the next stage.
                    GoTo tratarRM
                Else
                    For a = 1 To UbupperRM
                        'toma XSUPRIGHTMarg_Superior:
                        YmenorRM_aguas_arriba = AllStgCoordInRiverPoint(Count).RightSurface(a).X
                        YmenorRM_aguas_abajo = AllStgCoordInRiverPoint(Count).RightSurface(a - 1).X
                        If YmenorRM_aguas_arriba >= RightMargen And YmenorRM_aguas_abajo < RightMargen Then
                            ' The array is shrunk so that index a is its last point, and that
                            ' point is replaced by the margin point.
                            ReDim Preserve AllStgCoordInRiverPoint(Count).RightSurface(0 To a - 1 + 1)
                            AllStgCoordInRiverPoint(Count).RightSurface(a).X = RightMargen
                            AllStgCoordInRiverPoint(Count).RightSurface(a).Y = YSUPRIGHTMarg_Superior
                            Exit For
                        End If
                    Next
                End If
            End If
tratarRM:
        Next

    End Sub

#End Region
End Module
