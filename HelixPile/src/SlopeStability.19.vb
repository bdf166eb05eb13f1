Partial Module SlopeStability
    ''' <summary>
    ''' Builds the groundwater geometry text for stage WCount. A GeomUndergroundStreamline row pairs
    ''' the last LeftSurface elevation with the first RightSurface elevation. Unless WaterData.Mode
    ''' is 4, a GeomUnderground row follows, built from the two water elevations. Each row starts
    ''' with + and ends with &amp; and a newline.
    ''' </summary>
    Public Function PAR_ADD_GEOM_WATER(ByRef WCount As Integer, ByRef WVert As List(Of StageListHelpers.StageSettings), ByRef IsBelowSL As Boolean,
                                       ByRef UF As ProjectInfoHelper.ProjectInfo2, ByRef En As WallAnalysis.WallSolver, ByRef ValleySide As Integer, ByRef GS As SummaryTableBuilder.DesignSection) As String
        Dim m1, m2 As Double

        Dim m As Integer

        Dim ValleyElev, ValleyElevBelowSL As Double
        Dim s, txt, t1, t2 As String
        Dim WaterElev As Double


        s = ""
        t1 = ""

        txt = "+"
        t2 = ""

        ' m1 and m2 are used after this call as the water elevations at En.RES.x. The rows below
        ' write either m1 with m1 - m2 or m2 with m2 - m1.
        WVert(WCount).GetLeftRightWaterElev(m1, m2, En.RES.x)
        If WVert(WCount).WaterData.Mode = 1 Then
            ' In mode 1 the level written is half a unit above the highest of m1, m2 and
            ' En.RES.Top, so m1 3, m2 5 and Top 4 give ^5.5. Other modes write the active wall
            ' bottom rounded to four decimals.
            WaterElev = Math.Max(Math.Max(m1, m2), En.RES.Top) + 0.5
            t1 = "^" & WaterElev
        Else
            t1 = "^" & Math.Round(WVert(WCount).WallBottomActive, 4)
        End If
        Dim Upress As String = "Piez. Head"
        If WVert(WCount).WaterData.UpdatePressures Then Upress = "WradeaHead"

        ' t2 adds the lining or drain keyword and then the pressure label, after t1 on the
        ' GeomUnderground row.
        If WVert(WCount).WaterData.UseLining Then t2 = "^Linings^" & Upress Else t2 = "^UWADRAIN^ " & Upress

        ' Both branches choose the row order the same way. ValleySide -1 always ends at the
        ' ValleyElev-first order (label 10 or 30), and 1 at the reversed order (20 or 40),
        ' whatever the user-side and equal-elevation tests find. Any other value falls to the
        ' elevation test. Labels 10 and 30 write the same text, as do 20 and 40.
        If IsBelowSL = True Then
            m = WVert(WCount).LeftSurface.GetUpperBound(0)
            ' Both surfaces need at least one point for these reads.
            ValleyElev = WVert(WCount).LeftSurface(m).Y
            ValleyElevBelowSL = WVert(WCount).RightSurface(0).Y
            If GS.UserDrivingSide = True Then
                If ValleySide = -1 Then
                    GoTo 10
                ElseIf ValleySide = 1 Then
                    GoTo 20
                End If
            End If
            If ValleyElev = ValleyElevBelowSL Then
                If ValleySide = -1 Then
                    GoTo 10
                ElseIf ValleySide = 1 Then
                    GoTo 20
                End If
            End If

            If ValleySide = 0 Then

            ElseIf ValleySide = -1 Then
                GoTo 10
            ElseIf ValleySide = 1 Then
                GoTo 20

            End If
            ' With ValleySide 0, ValleyElev 10 and ValleyElevBelowSL 12 the test sends control to
            ' 20. That writes streamline 12 , 10 and underground m2 , m2 - m1; an equal or higher
            ' ValleyElev falls through to label 10.
            If Not (ValleyElev >= ValleyElevBelowSL) Then GoTo 20

10:         s = s & txt & "^" & "GeomUndergroundStreamline" & "^" & ValleyElev & "^" & "," & "^" & ValleyElevBelowSL & "^" & "&" & vbNewLine
            If WVert(WCount).WaterData.Mode <> 4 Then
                s = s & txt & "^" & "GeomUnderground" & "^" & m1 & "^" & "," & "^" & (m1 - m2) & t1 & t2 & "^" & "&" & vbNewLine

            End If
            GoTo 50
20:         s = s & txt & "^" & "GeomUndergroundStreamline" & "^" & ValleyElevBelowSL & "^" & "," & "^" & ValleyElev & "^" & "&" & vbNewLine
            If WVert(WCount).WaterData.Mode = 4 OrElse WVert(WCount).WaterData.Mode = 4 Then
            Else
                s = s & txt & "^" & "GeomUnderground" & "^" & m2 & "^" & "," & "^" & (m2 - m1) & t1 & t2 & "^" & "&" & vbNewLine

            End If


        Else
            m = WVert(WCount).LeftSurface.GetUpperBound(0)
            ValleyElev = WVert(WCount).LeftSurface(m).Y
            ValleyElevBelowSL = WVert(WCount).RightSurface(0).Y
            ' Here the user-side shortcut also needs GS to report at least one wall, though the
            ' ValleySide tests below reach the same order anyway.
            If GS.UserDrivingSide = True And GS.GetNumberOfWalls > 0 Then
                If ValleySide = -1 Then
                    GoTo 30
                ElseIf ValleySide = 1 Then
                    GoTo 40
                End If
            End If
            If ValleyElev = ValleyElevBelowSL Then
                If ValleySide = -1 Then
                    GoTo 30
                ElseIf ValleySide = 1 Then
                    GoTo 40
                End If
            End If

            If ValleySide = 0 Then


            ElseIf ValleySide = -1 Then
                ' These jumps land on labels 10 and 20 inside the other branch. They write the
                ' same rows as 30 and 40, then finish at 50.
                GoTo 10
            ElseIf ValleySide = 1 Then
                GoTo 20

            End If
            If Not (ValleyElev >= ValleyElevBelowSL) Then GoTo 40


30:         s = s & txt & "^" & "GeomUndergroundStreamline" & "^" & ValleyElev & "^" & "," & "^" & ValleyElevBelowSL & "^" & "&" & vbNewLine
            If WVert(WCount).WaterData.Mode = 4 Then
            Else
                s = s & txt & "^" & "GeomUnderground" & "^" & m1 & "^" & "," & "^" & (m1 - m2) & t1 & t2 & "^" & "&" & vbNewLine

            End If
            GoTo 50
40:         s = s & txt & "^" & "GeomUndergroundStreamline" & "^" & ValleyElevBelowSL & "^" & "," & "^" & ValleyElev & "^" & "&" & vbNewLine
            If WVert(WCount).WaterData.Mode <> 4 Then
                s = s & txt & "^" & "GeomUnderground" & "^" & m2 & "^" & "," & "^" & (m2 - m1) & t1 & t2 & "^" & "&" & vbNewLine
            End If

        End If
50:     PAR_ADD_GEOM_WATER = s
    End Function
    ''' <summary>
    ''' Writes the UPRESSL table and then the LowerPressure table of stage WCount as UPresTable rows
    ''' for StructName. Each row holds IWLE, the name, an elevation and a pressure. Rows start at
    ''' point 1, so point 0 is never written.
    ''' </summary>
    Public Function PAR_ADD_UTAB(ByRef WCount As Integer, ByRef WVert As List(Of StageListHelpers.StageSettings), ByVal StructName As String,
                                 ByRef ValleySide As Integer, ByRef GS As SummaryTableBuilder.DesignSection, ByRef IWLE As String) As String
        Dim j, m As Integer
        Dim s As String
        Dim HasElev As Boolean
        Dim n, Val As Double
        s = ""

        HasElev = True

        ' The side test only chooses between the main block and the copy at label 200, which write
        ' the same rows in the same order. Without user sides it reads RightSurface(1), so that
        ' surface needs at least two points.
        If GS.UserDrivingSide = True Then
            If ValleySide <= 1 Then
                GoTo 200
            End If
        Else
            m = WVert(WCount).LeftSurface.GetUpperBound(0)
            Val = WVert(WCount).LeftSurface(m).Y
            n = WVert(WCount).RightSurface(1).Y
            If Val >= n Then GoTo 200
        End If
        ' When the first written point has pressure exactly 10, an extra row with the same
        ' pressure is placed 600 below it. A point at Y 5, P 10 adds -595 , 10 before the normal
        ' row 5 , 10. HasElev is always True here.
        If WVert(WCount).UPRESSL.P(1) = 10 And HasElev = True Then


            j = 1

            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & (WVert(WCount).UPRESSL.Y(j) - 600) & "^" & "," & "^" & WVert(WCount).UPRESSL.P(j) & "^" & "&" & vbNewLine

        End If

        For j = 1 To WVert(WCount).UPRESSL.Points.Count - 1
            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & WVert(WCount).UPRESSL.Y(j) & "^" & "," & "^" & WVert(WCount).UPRESSL.P(j) & "^" & "&" & vbNewLine
        Next

        ' The same extra-row rule applies to the lower table, read through its entry at index 1.
        If WVert(WCount).LowerPressure.P(1) = 10 And HasElev = True Then


            j = 1


            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & (WVert(WCount).LowerPressure.Y(j) - 600) & "^" & "," & "^" & WVert(WCount).LowerPressure.P(j) & "^" & "&" & vbNewLine

        End If
        For j = 1 To WVert(WCount).LowerPressure.Points.Count - 1
            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & WVert(WCount).LowerPressure.Y(j) & "^" & "," & "^" & WVert(WCount).LowerPressure.P(j) & "^" & "&" & vbNewLine
        Next
        GoTo 201
200:    If WVert(WCount).UPRESSL.P(1) = 10 And HasElev = True Then

            j = 1

            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & (WVert(WCount).UPRESSL.Y(j) - 600) & "^" & "," & "^" & WVert(WCount).UPRESSL.P(j) & "^" & "&" & vbNewLine

        End If

        For j = 1 To WVert(WCount).UPRESSL.Points.Count - 1
            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & WVert(WCount).UPRESSL.Y(j) & "^" & "," & "^" & WVert(WCount).UPRESSL.P(j) & "^" & "&" & vbNewLine
        Next

        If WVert(WCount).LowerPressure.P(1) = 10 And HasElev = True Then


            j = 1

            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & (WVert(WCount).LowerPressure.Y(j) - 600) & "^" & "," & "^" & WVert(WCount).LowerPressure.P(j) & "^" & "&" & vbNewLine

        End If
        For j = 1 To WVert(WCount).LowerPressure.Points.Count - 1
            s = s & IWLE & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & WVert(WCount).LowerPressure.Y(j) & "^" & "," & "^" & WVert(WCount).LowerPressure.P(j) & "^" & "&" & vbNewLine
        Next
201:    PAR_ADD_UTAB = s
    End Function
    ''' <summary>
    ''' Writes UPresTable rows for StructName from the solver's pressure columns for stage WCount,
    ''' WaterPressureO first and then WaterPressureP. Each row holds En.RES.EL(i) and the pressure,
    ''' both rounded to five decimals. Rows begin with a newline and carry no prefix. Index 0 serves
    ''' only as the previous value, so rows start at i = 1.
    ''' </summary>
    Public Function PAR_ADD_UTAB_FromWallPressures(ByRef WCount As Integer, ByRef En As WallAnalysis.WallSolver, ByRef WVert As List(Of StageListHelpers.StageSettings),
                                                   ByVal StructName As String, ByRef ValleySide As Integer, ByRef GS As SummaryTableBuilder.DesignSection,
                                                   Optional isUnder As Boolean = False) As String
        Dim MinTopW, MinTopE As Double
        Dim i, m As Integer
        Dim s As String

        Dim n, Val As Double
        s = ""

        ' The side test picks the filter. The main block writes only pressures above 10, while
        ' label 100 writes every pressure except exactly 10, including lower ones.
        If GS.UserDrivingSide = True Then
            If ValleySide > 0 Then
                GoTo 100
            End If
        Else
            m = WVert(WCount).LeftSurface.GetUpperBound(0)
            Val = WVert(WCount).LeftSurface(m).Y
            n = WVert(WCount).RightSurface(0).Y
            If Not (Val >= n) Then GoTo 100
        End If

        ' With isUnder, a zero-pressure row at MinTopW marks only the first place where
        ' WaterPressureO steps from exactly 10 to above 10. MinTopE gets such a row for every step
        ' in WaterPressureP. A column 10, 10, 25, 40 gives one row at MinTopW with 0, then rows
        ' for 25 and 40.
        If isUnder Then
            ' MinTopW and MinTopE are used after this call as the water elevations at the x of the
            ' last LeftSurface point.
            WVert(WCount).GetLeftRightWaterElev(MinTopW, MinTopE, WVert(WCount).LeftSurface(WVert(WCount).LeftSurface.GetUpperBound(0)).X)


            For i = 1 To En.WaterPressureO.GetUpperBound(0)
                If En.WaterPressureO(i, WCount) > 10 And En.WaterPressureO(i - 1, WCount) = 10 Then
                    s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(MinTopW, 5) & "^" & "," & "^" & Math.Round(0, 5) & "^" & "&" & vbNewLine
                    Exit For
                End If
            Next
            ' The WaterPressureP loops are bounded by the row count of WaterPressureO, so
            ' WaterPressureP needs at least that many rows.
            For i = 1 To En.WaterPressureO.GetUpperBound(0)
                If En.WaterPressureP(i, WCount) > 10 And En.WaterPressureP(i - 1, WCount) = 10 Then
                    s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(MinTopE, 5) & "^" & "," & "^" & Math.Round(0, 5) & "^" & "&" & vbNewLine
                End If
            Next
        End If


        For i = 1 To En.WaterPressureO.GetUpperBound(0)
            If En.WaterPressureO(i, WCount) > 10 Then
                s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(En.RES.EL(i), 5) & "^" & "," & "^" & Math.Round(En.WaterPressureO(i, WCount), 5) & "^" & "&" & vbNewLine
            End If
        Next

        For i = 1 To En.WaterPressureO.GetUpperBound(0)
            If En.WaterPressureP(i, WCount) > 10 Then
                s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(En.RES.EL(i), 5) & "^" & "," & "^" & Math.Round(En.WaterPressureP(i, WCount), 5) & "^" & "&" & vbNewLine
            End If
        Next

        GoTo 101
100:    If isUnder Then
            WVert(WCount).GetLeftRightWaterElev(MinTopW, MinTopE, WVert(WCount).LeftSurface(WVert(WCount).LeftSurface.GetUpperBound(0)).X)

            For i = 1 To En.WaterPressureO.GetUpperBound(0)
                If En.WaterPressureO(i, WCount) > 10 And En.WaterPressureO(i - 1, WCount) = 10 Then
                    s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(MinTopW, 5) & "^" & "," & "^" & Math.Round(0, 5) & "^" & "&" & vbNewLine
                    Exit For
                End If
            Next
            For i = 1 To En.WaterPressureO.GetUpperBound(0)
                If En.WaterPressureP(i, WCount) > 10 And En.WaterPressureP(i - 1, WCount) = 10 Then
                    s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(MinTopE, 5) & "^" & "," & "^" & Math.Round(0, 5) & "^" & "&" & vbNewLine
                End If
            Next
        End If

        For i = 1 To En.WaterPressureO.GetUpperBound(0)
            If (En.WaterPressureO(i, WCount) = 10) = False Then
                s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(En.RES.EL(i), 5) & "^" & "," & "^" & Math.Round(En.WaterPressureO(i, WCount), 5) & "^" & "&" & vbNewLine
            End If
        Next
        For i = 1 To En.WaterPressureO.GetUpperBound(0)
            If (En.WaterPressureP(i, WCount) = 10) = False Then
                s = s & vbNewLine & "^" & "UPresTable" & "^" & StructName & "^" & "," & "^" & Math.Round(En.RES.EL(i), 5) & "^" & "," & "^" & Math.Round(En.WaterPressureP(i, WCount), 5) & "^" & "&" & vbNewLine
            End If
        Next
101:    PAR_ADD_UTAB_FromWallPressures = s
    End Function

End Module
