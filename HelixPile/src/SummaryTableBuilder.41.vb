' Checks design-section input and repairs it in place: soil surface points that share an X with
' the wall-side end point, slave flags on supports, and the extents of surface surcharges. Each
' function builds a message string while it corrects the data, and returns the messages to the
' caller. The functions share no state with each other beyond the section's own collections, so
' they can be called in any order.
Option Strict Off
Option Explicit On

Partial Friend Module SummaryTableBuilder

    Partial Public Class DesignSection

        ''' <summary>
        ''' The left surface is compared against its last point and the right surface against its
        ''' first point. Only interior indices 1 to UpperBound-1 are checked. Each match is erased
        ''' and the scan restarts, because a For loop's upper bound is fixed when the loop starts
        ''' and the array shrinks after an erase. Example: left X values {0,2,5,5} have UpperBound
        ''' 3. Point 2 matches X=5 and is erased, leaving {0,2,5}, and the rescan finds no match.
        ''' </summary>
        Public Function ExamineSameXPointsInSurfaceNextToWall(ByRef MySoilSurface As StageListHelpers.StageSettings,
                                                              ByRef IndexSameX As Integer) As String

            Dim ErrorString As String = ""

1:          While (1)
                Dim i As Integer
                For i = 1 To MySoilSurface.LeftSurface.GetUpperBound(0) - 1
                    If MySoilSurface.LeftSurface(MySoilSurface.LeftSurface.GetUpperBound(0)).X = MySoilSurface.LeftSurface(i).X Then
                        ErrorString = ErrorString & "Η επιφάνεια " & i & "σε σειρά " & IndexSameX & " έχει ίδιο X με το σημείο της στενής πλευράς " & MySoilSurface.LeftSurface(MySoilSurface.LeftSurface.GetUpperBound(0)).X & TextDecoder.Decode("", 59370)
                        ' The True argument selects the left surface, and the False argument in
                        ' the second loop selects the right one.
                        Erase_SurfacePoint(MySoilSurface, i, True)

                        GoTo 1
                    End If

                Next
                Exit While
            End While

2:          While (1)
                Dim i As Integer
                For i = 1 To MySoilSurface.RightSurface.GetUpperBound(0) - 1
                    If MySoilSurface.RightSurface(0).X = MySoilSurface.RightSurface(i).X Then
                        ErrorString = ErrorString & "Η επιφάνεια " & i & "σε σειρά " & IndexSameX & " έχει ίδιο X με το σημείο της εύκαμπτης πλευράς " & MySoilSurface.RightSurface(0).X & TextDecoder.Decode("", 62147)
                        Erase_SurfacePoint(MySoilSurface, i, False)
                        GoTo 2
                    End If

                Next
                Exit While
            End While
            Return ErrorString
        End Function

        ''' <summary>
        ''' Slave supports are allowed only on a wall that also carries a slave anchor. Any other
        ''' slave support gets a message and has its IsSlave flag cleared. ErrorString starts as
        ''' Nothing, so Nothing is returned if no message is added.
        ''' </summary>
        Public Function ExamineSlaveElementSettings() As String
            Dim ErrorString As String

            ' There are two slots, one per wall, indexed by WallIndex 0 and 1.
            Dim OnlySlaveWall(1) As Boolean

            If Me.Anchors Is Nothing = False And Me.Supports2 Is Nothing = False Then
                Dim i As Integer
                ' Walls are marked only when both collections are non-empty. With no anchors,
                ' every slave support below is reported.
                If Me.Anchors.Count <> 0 Then
                    If Me.Supports2.Count <> 0 Then
                        For i = 0 To Me.Anchors.Count - 1
                            If Me.Anchors(i).IsSlave = True Then
                                OnlySlaveWall(Me.Anchors(i).WallIndex) = True
                            End If
                        Next
                    End If
                End If

                For i = 0 To Me.Supports2.Count - 1
                    If Me.Supports2(i).IsSlave = True Then
                        If OnlySlaveWall(Me.Supports2(i).WallIndex) = False Then
                            If Me.Supports2(i).WallIndex = 0 Then ErrorString = ErrorString & "Η ορισμός της επιφάνειας " & i & " είναι λανθασμένος καθώς ορίζεται ως σύζευξη με την αριστερή τοιχωματική ράβδο, η οποία όμως είναι ήδη σύζευξη" & vbCrLf
                            If Me.Supports2(i).WallIndex = 1 Then ErrorString = ErrorString & "Η ορισμός της επιφάνειας " & i & " είναι λανθασμένος καθώς ορίζεται ως σύζευξη με την δεξιά τοιχωματική ράβδο, η οποία όμως είναι ήδη σύζευξη" & vbCrLf
                            Me.Supports2(i).IsSlave = False
                        End If
                    End If
                Next
            End If

            Return ErrorString
        End Function

        ''' <summary>
        ''' Surface surcharges are corrected one by one, based on X2-X1 compared with the stored
        ''' constant at index 8. Equal-length cases are moved against the walls or limits. Shorter
        ''' ones have their ends swapped.
        ''' </summary>
        Public Function ExamineSurcharges() As String
            Dim ErrorString As String = ""
            Dim L As Double

            Dim LeftWallX, RightWallX, SurchargeX1, SurchargeX2 As Double

            If Me.Surcharges.Count <> 0 Then


                LeftWallX = Me.Walls(0).MyWall.X
                ' SurchargeX1 is the left limit, taken from the first right-surface point of the
                ' left wall's first stage.
                SurchargeX1 = Me.Walls(0).Stages(0).RightSurface(0).X

                If Me.UseRightWall = True Then
                    RightWallX = Me.Walls(1).MyWall.X
                    ' RightWallX and SurchargeX2 are set only here. The branches that read them
                    ' are reached only when UseRightWall is True.
                    SurchargeX2 = Me.Walls(1).Stages(1).RightSurface(0).X
                End If

                For i = 0 To Me.Surcharges.Count - 1
                    If Me.Surcharges(i).IsSurface = True Then
                        L = Me.Surcharges(i).X2 - Me.Surcharges(i).X1
                        If L = BinaryResources.GetDouble(8) Then
                            ' Both sides are rounded to 4 decimals so that tiny floating
                            ' differences still count as equal.
                            If Math.Round(Me.Surcharges(i).X2, 4) <= Math.Round(LeftWallX, 4) Then
                                Me.Surcharges(i).X1 = Me.Surcharges(i).X2 - BinaryResources.GetDouble(9)
                                ErrorString = ErrorString & "Σημείο επιφανειακού φορτίου " & i & " είναι όμοιο της αριστερής τοιχωματικής ράβδου" _
                                    & vbCrLf
                            ElseIf Me.UseRightWall = False Then
                                'means that Use right wall is false
                                ErrorString = ErrorString & "Σημείο επιφανειακού φορτίου " & i & "δεν χρησιμοποιείται η δεξιά τοιχωματική ράβδος" & vbCrLf

                                Me.Surcharges(i).X2 = Me.Surcharges(i).X1 + BinaryResources.GetDouble(9)

                            ElseIf Math.Round(Me.Surcharges(i).X1, 4) >= Math.Round(SurchargeX2, 4) Then
                                ErrorString = ErrorString & "Σημείο επιφανειακού φορτίου " & i & "είναι όμοιο της δεξιάς τοιχωματικής ράβδου" & vbCrLf
                                Me.Surcharges(i).X2 = Me.Surcharges(i).X1 + BinaryResources.GetDouble(9)

                            Else

                                ' The ends are shifted by stored constants first and then clamped,
                                ' so X1 never falls below SurchargeX1 and X2 never exceeds
                                ' RightWallX.
                                Me.Surcharges(i).X1 += BinaryResources.GetDouble(392)
                                Me.Surcharges(i).X2 += BinaryResources.GetDouble(17)
                                Me.Surcharges(i).X1 = Math.Max(Me.Surcharges(i).X1, SurchargeX1)
                                Me.Surcharges(i).X2 = Math.Min(Me.Surcharges(i).X2, RightWallX)
                                ErrorString = ErrorString & "Σημείο επιφανειακού φορτίου " & i & "είναι εκτός των άκρων" & vbCrLf

                            End If
                        ElseIf L < BinaryResources.GetDouble(8) Then
                            ' The stage X and Z endpoints are swapped as well, so that each stage
                            ' stays paired with its swapped X1 and X2.
                            GeometryHelpers.SwapValues(Me.Surcharges(i).X2, Me.Surcharges(i).X1)
                            For j = 0 To Me.Surcharges(i).Stages.Count - 1
                                GeometryHelpers.SwapValues(Me.Surcharges(i).GetStageX(1, j), Me.Surcharges(i).GetStageX(0, j))
                                GeometryHelpers.SwapValues(Me.Surcharges(i).GetStageZ(1, j), Me.Surcharges(i).GetStageZ(0, j))
                            Next j

                            ErrorString = ErrorString & "Σημείο επιφανειακού φορτίου " & i & " συμμετρικό" & vbCrLf

                        End If

                    End If
                Next

            End If

            Return ErrorString
        End Function


    End Class

End Module
