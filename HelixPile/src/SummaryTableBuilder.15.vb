Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Lowers the stage's LeftSurface polyline to the excavation profile exX/exY in four passes
    ''' over the same array, which is changed in place through i. First it splits surface segments
    ''' where excavation segments cross them, then it removes duplicate points, then it inserts
    ''' excavation vertices that lie below the surface, and last it pulls surface Y values down to
    ''' the excavation line. PerformBackfill runs the same passes but raises the surface instead.
    ''' </summary>
    Public Sub PerformExcavation(ByVal ProjectNumber As Integer, ByRef i As StageListHelpers.StageSettings, ByRef exX() As Double, ByVal exY() As Double)

        Dim i_pt As Integer
        Dim j_sg As Integer
        Dim pointsExcLast As Integer = exX.GetUpperBound(0)


        Dim DrivenPoints(pointsExcLast) As Double

        Dim X1, z1, X2, z2 As Double
        Dim xs, zs As Double
        Dim shift As Integer

        Dim surfaceLastPt As Integer
        Dim X3, z3, X4, z4, zTemp As Double

        ' Each pass works on one excavation segment at a time, from point i_pt to i_pt + 1, so the
        ' profile needs at least two points before the segment loops do anything.
        For i_pt = 0 To pointsExcLast - 1

            ' identify corners of the excavation segemnt
            X1 = exX(i_pt)
            z1 = exY(i_pt)
            X2 = exX(i_pt + 1)
            z2 = exY(i_pt + 1)

            ' Orders the segment ends so that X1 <= X2. For example, exX = {12, 2} gives X1 = 2
            ' and X2 = 12, and the matching Y values travel with them.
            If X1 > X2 Then
                X2 = X1
                z2 = z1
                X1 = exX(i_pt + 1)
                z1 = exY(i_pt + 1)
            End If

            ' The bound is read again for every excavation segment because earlier segments may
            ' have added points. VB evaluates the For bound below only once, so points added
            ' during this scan do not extend it.
            surfaceLastPt = i.LeftSurface.GetUpperBound(0)

            ' Vertical excavation segments have no X span, so they add no crossings here. Their
            ' end points are still handled in the corner pass.
            If X1 <> X2 Then

                ' scan for intersections

                For j_sg = 0 To surfaceLastPt - 1

                    ' identify corners of the excavation segemnt
                    X3 = i.LeftSurface(j_sg).X
                    z3 = i.LeftSurface(j_sg).Y
                    X4 = i.LeftSurface(j_sg + 1).X
                    z4 = i.LeftSurface(j_sg + 1).Y

                    ' scan for intersection
                    If GeometryHelpers.LineSegmentsIntesect(X3, z3, X4, z4, X1, z1, X2, z2, xs, zs) Then
                        ' A crossing that rounds to an end X of the excavation segment, such as xs
                        ' = 12.0004 against X2 = 12 (both 12.000), adds no point. Those vertices
                        ' are placed by the corner pass instead.
                        If Math.Round(xs, 3) <> Math.Round(X1, 3) AndAlso Math.Round(xs, 3) <> Math.Round(X2, 3) Then
                            surfaceLastPt += 1
                            ReDim Preserve i.LeftSurface(surfaceLastPt)
                            ' Moves every point from index j_sg + 1 onward one slot to the right,
                            ' working from the end so that no point is overwritten. This opens
                            ' slot j_sg + 1 between the two ends of the crossed segment.
                            For shift = surfaceLastPt To j_sg + 1 Step -1
                                i.LeftSurface(shift).X = i.LeftSurface(shift - 1).X
                                i.LeftSurface(shift).Y = i.LeftSurface(shift - 1).Y

                            Next
                            i.LeftSurface(j_sg + 1).X = xs
                            i.LeftSurface(j_sg + 1).Y = zs
                        End If
                    End If

                Next

            End If

        Next

' Restart label for the duplicate scan. After each removal the scan starts again because the
' indices and the upper bound have changed. Each restart removes one point, so the loop ends.
Start:
        ' eliminate coinsident points
        surfaceLastPt = i.LeftSurface.GetUpperBound(0)
        For i_pt = 0 To surfaceLastPt
            ' Because j_sg starts at 1, point 0 is never the one removed. When point 0 matches a
            ' later point, the later one is dropped.
            For j_sg = 1 To surfaceLastPt
                If j_sg <> i_pt Then
                    ' Two points count as the same when both X and Y agree after rounding to three
                    ' decimals.
                    If Math.Round(i.LeftSurface(i_pt).X, 3) = Math.Round(i.LeftSurface(j_sg).X, 3) And Math.Round(i.LeftSurface(i_pt).Y, 3) = Math.Round(i.LeftSurface(j_sg).Y, 3) Then

                        ' Closes the gap by moving the points after j_sg one slot left. A match at
                        ' the last index needs no shift, because the ReDim below cuts it off.
                        If j_sg < surfaceLastPt Then
                            For shift = j_sg To surfaceLastPt - 1
                                i.LeftSurface(shift).X = i.LeftSurface(shift + 1).X
                                i.LeftSurface(shift).Y = i.LeftSurface(shift + 1).Y
                            Next

                        End If

                        ReDim Preserve i.LeftSurface(surfaceLastPt - 1)

                        GoTo Start

                    End If
                End If
            Next
        Next

        ' insert excavation segment corners
        For i_pt = 0 To pointsExcLast
            X1 = exX(i_pt)
            z1 = exY(i_pt)

            surfaceLastPt = i.LeftSurface.GetUpperBound(0)

            For j_sg = 0 To surfaceLastPt - 1

                ' identify corners of the pullout segemnt
                X3 = i.LeftSurface(j_sg).X
                z3 = i.LeftSurface(j_sg).Y
                X4 = i.LeftSurface(j_sg + 1).X
                z4 = i.LeftSurface(j_sg + 1).Y

                ' The strict comparisons mean a vertex whose X equals an existing surface point
                ' adds nothing.
                If X1 > X3 And X1 < X4 Then
                    zTemp = GeometryHelpers.Find_VALinBetweenX(X1, X3, z3, X4, z4)
                    ' The vertex is inserted only when the surface value from Find_VALinBetweenX
                    ' at X1 is higher than the vertex. Vertices above ground leave the surface
                    ' unchanged.
                    If zTemp > z1 Then
                        surfaceLastPt += 1
                        ReDim Preserve i.LeftSurface(surfaceLastPt)
                        For shift = surfaceLastPt To j_sg + 1 Step -1
                            i.LeftSurface(shift).X = i.LeftSurface(shift - 1).X
                            i.LeftSurface(shift).Y = i.LeftSurface(shift - 1).Y
                        Next
                        i.LeftSurface(j_sg + 1).X = X1
                        i.LeftSurface(j_sg + 1).Y = z1

                    End If

                End If

            Next

        Next

        ' appling elevations to surface line

        For i_pt = 0 To pointsExcLast - 1

            ' identify corners of the pullout segemnt
            X1 = exX(i_pt)
            z1 = exY(i_pt)
            X2 = exX(i_pt + 1)
            z2 = exY(i_pt + 1)

            If X1 > X2 Then
                X2 = X1
                z2 = z1
                X1 = exX(i_pt + 1)
                z1 = exY(i_pt + 1)
            End If

            'replace surface with pullout z values
            If X1 <> X2 Then
                surfaceLastPt = i.LeftSurface.GetUpperBound(0)
                For j_sg = 0 To surfaceLastPt

                    ' identify corners of the pullout segemnt
                    X3 = i.LeftSurface(j_sg).X
                    z3 = i.LeftSurface(j_sg).Y

                    If (X1 <= X3) = True And (X3 <= X2) = True Then
                        zTemp = GeometryHelpers.Find_VALinBetweenX(X3, X1, z1, X2, z2)
                        ' Only lowers the point, never raises it. With overlapping segments, the
                        ' lowest value any of them gives wins.
                        If z3 > zTemp Then
                            i.LeftSurface(j_sg).Y = zTemp
                        End If

                    End If

                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Mirrors PerformExcavation, running the same four passes, but it raises LeftSurface up to the
    ''' fill profile exX/exY. Vertices are inserted where the surface is below them, and the clip
    ''' pass takes the higher of the surface and fill values.
    ''' </summary>
    Public Sub PerformBackfill(ByVal ProjectNumber As Integer, ByRef i As StageListHelpers.StageSettings, ByRef exX() As Double, ByVal exY() As Double)

        Dim i_pt As Integer
        Dim j_sg As Integer
        Dim pointsExcLast As Integer = exX.GetUpperBound(0)


        Dim DrivenPoints(pointsExcLast) As Double

        Dim X1, z1, X2, z2 As Double
        Dim xs, zs As Double
        Dim shift As Integer

        Dim surfaceLastPt As Integer
        Dim X3, z3, X4, z4, zTemp As Double

        For i_pt = 0 To pointsExcLast - 1

            ' identify corners of the excavation segemnt
            X1 = exX(i_pt)
            z1 = exY(i_pt)
            X2 = exX(i_pt + 1)
            z2 = exY(i_pt + 1)

            If X1 > X2 Then
                X2 = X1
                z2 = z1
                X1 = exX(i_pt + 1)
                z1 = exY(i_pt + 1)
            End If

            surfaceLastPt = i.LeftSurface.GetUpperBound(0)

            If X1 <> X2 Then

                ' scan for intersections

                For j_sg = 0 To surfaceLastPt - 1

                    ' identify corners of the excavation segemnt
                    X3 = i.LeftSurface(j_sg).X
                    z3 = i.LeftSurface(j_sg).Y
                    X4 = i.LeftSurface(j_sg + 1).X
                    z4 = i.LeftSurface(j_sg + 1).Y

                    ' scan for intersection
                    If GeometryHelpers.LineSegmentsIntesect(X3, z3, X4, z4, X1, z1, X2, z2, xs, zs) Then
                        ' As in excavation, crossings that round to an end X of the fill segment
                        ' are left for the corner pass.
                        If Math.Round(xs, 3) <> Math.Round(X1, 3) AndAlso Math.Round(xs, 3) <> Math.Round(X2, 3) Then
                            surfaceLastPt += 1
                            ReDim Preserve i.LeftSurface(surfaceLastPt)
                            For shift = surfaceLastPt To j_sg + 1 Step -1
                                i.LeftSurface(shift).X = i.LeftSurface(shift - 1).X
                                i.LeftSurface(shift).Y = i.LeftSurface(shift - 1).Y

                            Next
                            i.LeftSurface(j_sg + 1).X = xs
                            i.LeftSurface(j_sg + 1).Y = zs
                        End If
                    End If

                Next

            End If

        Next

' Duplicate removal restarts from here after every deletion, for the same reasons as in
' PerformExcavation.
Start:
        ' eliminate coinsident points
        surfaceLastPt = i.LeftSurface.GetUpperBound(0)
        For i_pt = 0 To surfaceLastPt
            ' Reads the current bound for each outer index. After a deletion the GoTo restarts the
            ' scan with a fresh bound anyway.
            surfaceLastPt = i.LeftSurface.GetUpperBound(0)
            For j_sg = 1 To surfaceLastPt
                If j_sg <> i_pt Then
                    If Math.Round(i.LeftSurface(i_pt).X, 3) = Math.Round(i.LeftSurface(j_sg).X, 3) And Math.Round(i.LeftSurface(i_pt).Y, 3) = Math.Round(i.LeftSurface(j_sg).Y, 3) Then

                        If j_sg < surfaceLastPt Then
                            For shift = j_sg To surfaceLastPt - 1
                                i.LeftSurface(shift).X = i.LeftSurface(shift + 1).X
                                i.LeftSurface(shift).Y = i.LeftSurface(shift + 1).Y
                            Next

                        End If

                        ReDim Preserve i.LeftSurface(surfaceLastPt - 1)

                        GoTo Start

                    End If
                End If
            Next
        Next

        ' insert excavation segment corners
        For i_pt = 0 To pointsExcLast
            X1 = exX(i_pt)
            z1 = exY(i_pt)

            surfaceLastPt = i.LeftSurface.GetUpperBound(0)

            For j_sg = 0 To surfaceLastPt - 1

                ' identify corners of the pullout segemnt
                X3 = i.LeftSurface(j_sg).X
                z3 = i.LeftSurface(j_sg).Y
                X4 = i.LeftSurface(j_sg + 1).X
                z4 = i.LeftSurface(j_sg + 1).Y

                If X1 > X3 And X1 < X4 Then
                    zTemp = GeometryHelpers.Find_VALinBetweenX(X1, X3, z3, X4, z4)
                    ' A fill vertex is inserted only where the surface value at its X is lower
                    ' than the vertex, that is, where fill sits above ground.
                    If zTemp < z1 Then

                        surfaceLastPt += 1
                        ReDim Preserve i.LeftSurface(surfaceLastPt)
                        For shift = surfaceLastPt To j_sg + 1 Step -1
                            i.LeftSurface(shift).X = i.LeftSurface(shift - 1).X
                            i.LeftSurface(shift).Y = i.LeftSurface(shift - 1).Y
                        Next
                        i.LeftSurface(j_sg + 1).X = X1
                        i.LeftSurface(j_sg + 1).Y = z1
                        ' Steps past the inserted point so the next test starts at the segment
                        ' that now begins at the new vertex. The For bound fixed at entry still
                        ' limits how far the scan goes.
                        j_sg += 1
                    End If

                End If

            Next

        Next


        ' appling elevations to surface line

        For i_pt = 0 To pointsExcLast - 1

            ' identify corners of the backfill segment
            X1 = exX(i_pt)
            z1 = exY(i_pt)
            X2 = exX(i_pt + 1)
            z2 = exY(i_pt + 1)

            If X1 > X2 Then
                X2 = X1
                z2 = z1
                X1 = exX(i_pt + 1)
                z1 = exY(i_pt + 1)
            End If

            'replace surface with pullout z values
            If X1 <> X2 Then
                surfaceLastPt = i.LeftSurface.GetUpperBound(0)
                For j_sg = 0 To surfaceLastPt

                    ' identify corners of the pullout segemnt
                    X3 = i.LeftSurface(j_sg).X
                    z3 = i.LeftSurface(j_sg).Y

                    If (X1 <= X3) = True And (X3 <= X2) = True Then
                        zTemp = GeometryHelpers.Find_VALinBetweenX(X3, X1, z1, X2, z2)
                        ' Only raises a point, so the result is the higher of the existing surface
                        ' and the fill line at each point within [X1, X2].
                        If z3 < zTemp Then
                            i.LeftSurface(j_sg).Y = zTemp
                        End If

                    End If

                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Draws every surface line of the section with the same first tie. That tie's label and
    ''' caption flags are set from UnitConversions.AllowRotation before drawing starts.
    ''' </summary>
    Public Sub DrawCustomLayerLines(ByRef g As Graphics, ByRef s As DesignSection, ByRef vm As GraphDrawing2.GraphSettings, ByRef xCor3d_Layer As Integer, ByRef yCor3d_Layer As Integer, ByRef fnt As Font)

        Try

            Dim i_SrfL As Integer
            Dim Nlasti_SrfL As Integer = s.SurfaceLines.Count - 1


            ' Needs at least one entry in s.Ties. With none, the exception is caught and no line
            ' is drawn.
            s.Ties(0).ShowDataLabels = UnitConversions.AllowRotation
            s.Ties(0).ShowCaption = UnitConversions.AllowRotation

            ' Any exception ends the loop silently, so lines after a failing one are not drawn.
            For i_SrfL = 0 To Nlasti_SrfL

                s.SurfaceLines(i_SrfL).Draw(g, xCor3d_Layer, yCor3d_Layer, s.Geometry, s.Ties(0), vm, fnt)

            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Creates a fresh SurfaceLine only to call DrawRegionsFromLayers, which draws the section's
    ''' layer regions. The caller's ByRef drawing state (LastX, LastY, DrawPortalLine, segmentIctr)
    ''' is passed along, and errors are swallowed.
    ''' </summary>
    Public Sub DrawCustomSoilLayers(ByRef g As Graphics, ByRef vCustomAxis As GraphDrawing2.GraphSettings, ByRef stringer As Integer, ByRef s As DesignSection, ByRef LastX As Double, ByRef LastY As Double, ByRef DrawPortalLine As Boolean, ByRef segmentIctr As Integer)

        Dim surfaceLineL As SurfaceLineModule.SurfaceLine = New SurfaceLineModule.SurfaceLine

        Try
            surfaceLineL.DrawRegionsFromLayers(g, stringer, vCustomAxis, LastX, LastY, s, CountryLookup.Project3D.Sleeves, DrawPortalLine, segmentIctr)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws the alternate surface lines as dashed blue lines. It does nothing when that list is
    ''' Nothing, and an exception stops the drawing silently.
    ''' </summary>
    Public Sub DrawPorePressureLines(ByRef g As Graphics, ByRef s As DesignSection, ByRef vm As GraphDrawing2.GraphSettings, ByRef xCor3d_Layer As Integer, ByRef yCor3d_Layer As Integer, ByRef fnt As Font, ByRef xarib As Integer)

        If s.AlternateSurfaceLines IsNot Nothing Then

            Try
                Dim i_SrfL As Integer
                Dim Nlasti_SrfL As Integer = s.AlternateSurfaceLines.Count - 1
                Dim blue As Pen = New Pen(Color.Blue)
                blue.DashStyle = Drawing2D.DashStyle.Dash

                For i_SrfL = 0 To Nlasti_SrfL

                    s.AlternateSurfaceLines(i_SrfL).Draw(g, xCor3d_Layer, yCor3d_Layer, vm, blue)

                Next
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Serializes the custom surface lines. The header holds UseCustomLineMode, the
    ''' globalRhino3dUnits string and the last index Ns, followed by a new line. Each line follows
    ''' with a label and its own ToString text, and "end" closes the text.
    ''' </summary>
    Public Function CustomSurfaceLinesToString(ByRef s As DesignSection, ByRef globalRhino3dUnits As String, ByRef globalDisplayUnitsLength As Double) As String
        Dim r As String


        r &= ""

        Dim Ns As Integer

        ' A missing list is written as Ns = -1, so the header is still produced but no line
        ' entries follow. Three lines give Ns = 2 and entries 0 to 2.
        If s.SurfaceLines Is Nothing Then
            Ns = -1
        Else
            Ns = s.SurfaceLines.Count - 1
        End If

        r = r & s.UseCustomLineMode & globalRhino3dUnits & Ns & "" & vbNewLine
        Dim i As Integer
        If Ns >= 0 Then
            For i = 0 To Ns
                r &= "vCustomPhreaticLine(" & i & ")="
                Dim r2 As String = s.SurfaceLines(i).ToString(globalRhino3dUnits, globalDisplayUnitsLength)
                r &= r2
            Next
        End If

        r &= "end"

        Return r

    End Function
    ''' <summary>
    ''' Parses custom surface lines starting at cursor i and moves i past everything it consumes.
    ''' Each token runs from i up to the next delimiter, and i then moves by the token length plus
    ''' the delimiter length. If a delimiter is missing, IndexOf returns -1 and Substring throws.
    ''' </summary>
    Public Sub StringToCustomSurfaceLines(ByRef tmpstr As String, ByRef i As Integer, ByRef s As DesignSection, ByRef globalRhino3dUnits As String, ByRef globalDisplayUnitsLength As Double)

        Dim TmpStr2 As String
        Dim j As Integer


        ' The text before the first "#" is skipped without being stored.
        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)

        i += TmpStr2.Length + "#".Length

        ' The mode runs up to the globalRhino3dUnits string, which serves as the separator here,
        ' matching the header order the writer uses.
        j = tmpstr.IndexOf(globalRhino3dUnits, i)

        TmpStr2 = tmpstr.Substring(i, j - i)

        s.UseCustomLineMode = TmpStr2

        i += TmpStr2.Length + globalRhino3dUnits.Length

        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)

        Dim Ns As Integer

        ' Implicit String-to-Integer conversion, which throws on text that is not numeric.
        Ns = TmpStr2

        i += TmpStr2.Length + "#".Length

        ' Existing lines are replaced, not merged. A negative Ns leaves the list empty.
        s.SurfaceLines.Clear()

        If Ns >= 0 Then

            For iii = 0 To Ns
                s.SurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                ' Skips each line's label up to its "#" and then hands the cursor to FromString,
                ' which reads that line's data.
                j = tmpstr.IndexOf("#", i)

                TmpStr2 = tmpstr.Substring(i, j - i)

                i += TmpStr2.Length + "#".Length

                s.SurfaceLines(iii).FromString(tmpstr, globalRhino3dUnits, i, globalDisplayUnitsLength)
            Next


        Else

            ' With no lines stored, the mode is set to 1.
            s.UseCustomLineMode = 1

        End If

        ' Consumes the closing token up to its "#" so that i ends just after the block.
        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)

        i += TmpStr2.Length + "#".Length

    End Sub


    ''' <summary>
    ''' Serializes the pore-pressure lines. The header holds the last index and a fixed label, each
    ''' line adds its label and ToString text, and "end" closes it. A list that is Nothing is
    ''' written as -1 with no entries.
    ''' </summary>
    Public Function CustomPorePressureLinesToString(ByRef s As DesignSection, ByRef globalRhino3dUnits As String, ByRef globalDisplayUnitsLength As Double) As String
        Dim r As String


        r &= ""

        Dim Ns As Integer

        If s.AlternateSurfaceLines Is Nothing Then
            Ns = -1
        Else
            Ns = s.AlternateSurfaceLines.Count - 1
        End If

        r &= Ns & "  PORE PRESSURE CUSTOM LINE COUNT" & vbNewLine
        Dim i As Integer
        If Ns >= 0 Then
            For i = 0 To Ns
                r &= "pore pressure custom line(" & i & ")="
                Dim r2 As String = s.AlternateSurfaceLines(i).ToString(globalRhino3dUnits, globalDisplayUnitsLength)
                r &= r2
            Next
        End If

        r &= "end"

        CustomPorePressureLinesToString = r

    End Function
    Public Sub StringToCustomPorePressureLines(ByRef tmpstr As String, ByRef i As Integer, ByRef s As DesignSection, ByRef globalRhino3dUnits As String, ByRef globalDisplayUnitsLength As Double)

        Dim TmpStr2 As String
        Dim j As Integer
        Dim Ns As Integer

        ' Below this fixed threshold the method returns at once, leaving both i and
        ' AlternateSurfaceLines unchanged.
        If globalDisplayUnitsLength < 2.6280839895013124000000000000 Then Exit Sub


        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)
        ' Here each token skip moves past the token plus two characters, the "#" and the one after
        ' it, not just the delimiter.
        i += TmpStr2.Length + 2


        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)

        ' CInt throws on a count that is not numeric, and the Clear below needs
        ' AlternateSurfaceLines to exist.
        Ns = CInt(TmpStr2)

        i += TmpStr2.Length + 2

        s.AlternateSurfaceLines.Clear()

        If Ns >= 0 Then

            For iii = 0 To Ns
                s.AlternateSurfaceLines.Add(New SurfaceLineModule.SurfaceLine)
                j = tmpstr.IndexOf("#", i)

                TmpStr2 = tmpstr.Substring(i, j - i)

                i += TmpStr2.Length + 2

                s.AlternateSurfaceLines(iii).FromString(tmpstr, globalRhino3dUnits, i, globalDisplayUnitsLength)
            Next


        End If


        ' Consumes the closing token so the cursor lands after this block.
        j = tmpstr.IndexOf("#", i)

        TmpStr2 = tmpstr.Substring(i, j - i)
        i += TmpStr2.Length + 2

    End Sub

    ' line loads
    Public Sub AddNewSurfaceLineLoad(ByRef ed_LineLoads As List(Of LineLoads.LineLoad), ByVal forSurface As Boolean, ByVal x As Double, ByVal z1 As Double, ByVal z2 As Double, ByVal px As Double, ByVal curSecNumber As Integer)


        ' Resets Nstages to the last stage index from the Stages list. The per-stage arrays below
        ' get one slot per stage, from 0 to Nlasti_Stage.
        CountryLookup.Project3D.DesignSections(curSecNumber).Nstages = CountryLookup.Project3D.DesignSections(curSecNumber).Stages.Count - 1
        Dim Nlasti_Stage = CountryLookup.Project3D.DesignSections(curSecNumber).Nstages
        Dim stageIndex As Integer = CountryLookup.Project3D.DesignSections(curSecNumber).CurrentStage
        Dim i As Integer
        If forSurface = False Then
            i = ed_LineLoads.Count - 1
            i += 1
        End If

        If forSurface = True Then
            i = 1
        End If

        ' The new load is appended, and i becomes its index, which is also stored as its Name.
        ed_LineLoads.Add(New LineLoads.LineLoad)
        i = ed_LineLoads.Count - 1

        ed_LineLoads(i).Name = i
        ed_LineLoads(i).XPosition = x

        ' default props
        ed_LineLoads(i).IsSurface = False
        ed_LineLoads(i).IsElastic = False
        ed_LineLoads(i).IsOnWall = True
        ed_LineLoads(i).KeepBehindWall = True

        ' A new Boolean array starts all False. Stage 0 keeps that value, because the loop below
        ' starts at stage 1.
        ed_LineLoads(i).IsActive = New Boolean(Nlasti_Stage) {}

        ' ReDim Preserve keeps any values already present and sizes the arrays to match IsActive.
        ReDim Preserve ed_LineLoads(i).ZPositions(Nlasti_Stage)
        ReDim Preserve ed_LineLoads(i).PxLoads(Nlasti_Stage)
        ReDim Preserve ed_LineLoads(i).PzLoads(Nlasti_Stage)

        ' Stages 1 and up get the horizontal load px and the value z2 in PzLoads. Stage 0 keeps
        ' the default left by ReDim.
        For stageIndex = 1 To Nlasti_Stage
            ed_LineLoads(i).PxLoads(stageIndex) = px
            ed_LineLoads(i).PzLoads(stageIndex) = z2
            ed_LineLoads(i).IsActive(stageIndex) = True

            ' AdjustSurfaceLineLoad only rewrites ZPositions when IsSurface is set. The defaults
            ' above leave it False.
            AdjustSurfaceLineLoad(ed_LineLoads(i), CountryLookup.Project3D.DesignSections(curSecNumber).Stages, CountryLookup.Project3D.DesignSections(curSecNumber))
        Next

        If ed_LineLoads(i).IsSurface Then
            AdjustSurfaceLineLoad(ed_LineLoads(i), CountryLookup.Project3D.DesignSections(curSecNumber).Stages, CountryLookup.Project3D.DesignSections(curSecNumber))
        End If

        ActivateLineLoad(ed_LineLoads(i), False, CountryLookup.Project3D.DesignSections(curSecNumber).CurrentStage, Nlasti_Stage)


    End Sub


    ' surcharges
    Public Sub AddNewSurfaceSurcharge(ByRef ed_Surcharges As List(Of SurchargeCalculations.Surcharge), ByVal x1 As Double, ByVal ph1 As Double, ByVal x2 As Double, ByVal px As Double, ByVal pz As Double, ByVal sw As Double, ByVal secNumber As Integer)
        ' Uses CountryLookup.DesignSections, while line loads use
        ' CountryLookup.Project3D.DesignSections. Nstages is reset to the last stage index first.
        CountryLookup.DesignSections(secNumber).Nstages = CountryLookup.DesignSections(secNumber).Stages.Count - 1
        Dim lastStage = CountryLookup.DesignSections(secNumber).Nstages
        Dim stageIndex As Integer
        Dim i As Integer
        Dim SurfaceSurcharge As SurchargeCalculations.Surcharge = New SurchargeCalculations.Surcharge

        ' The surcharge is named with the current count, which becomes its index once it is added
        ' at the end.
        i = ed_Surcharges.Count

        SurfaceSurcharge.Name = i

        ' make sure x1 less than x2
        If x1 > x2 Then
            Dim xtemp As Double = x2
            x2 = x1
            x1 = xtemp
        End If

        SurfaceSurcharge.X1 = x1
        SurfaceSurcharge.X2 = x2
        SurfaceSurcharge.IsSurface = False
        SurfaceSurcharge.IsElastic = False
        SurfaceSurcharge.IsOnWall = True
        SurfaceSurcharge.KeepBehindWall = True

        For stageIndex = 1 To lastStage
            Dim sc_property As SurchargeCalculations.SurchargeStageParameters = New SurchargeCalculations.SurchargeStageParameters

            sc_property.qX1 = sw
            sc_property.qX2 = sw
            sc_property.qZ1 = pz
            sc_property.qZ2 = pz
            sc_property.IsActive = True

            AdjustSurfaceSurcharge(SurfaceSurcharge, CountryLookup.DesignSections(secNumber).Stages, CountryLookup.DesignSections(secNumber))

        Next

        ActivateSurcharge(SurfaceSurcharge, False, CountryLookup.DesignSections(secNumber).CurrentStage, lastStage)

        ' The surcharge joins the list only after adjustment and activation, so it is not in
        ' ed_Surcharges while those calls run.
        ed_Surcharges.Add(SurfaceSurcharge)

    End Sub
    ''' <summary>
    ''' Leaves the list with exactly one default surcharge, whose stages are created from the
    ''' section's last stage index.
    ''' </summary>
    Public Sub RedimMySurcharges(ByRef ed_Surcharges As List(Of SurchargeCalculations.Surcharge), ByRef s As DesignSection)

        ed_Surcharges.Clear()

        Dim s_StagesCount As Integer = s.Stages.Count - 1

        ed_Surcharges.Add(New SurchargeCalculations.Surcharge)
        ed_Surcharges(0).CreateStages(s_StagesCount)

    End Sub
    ''' <summary>
    ''' For each stage, sets the surcharge's start and end elevations from that stage's surface
    ''' through SurfaceElevationAtX. SurfaceSurcharge.Stages needs an entry for every stage in
    ''' Stages.
    ''' </summary>
    Public Sub AdjustSurfaceSurcharge(ByRef SurfaceSurcharge As SurchargeCalculations.Surcharge, ByRef Stages As List(Of StageListHelpers.StageSettings), ByRef s As DesignSection)

        Dim stageIndex As Integer

        For stageIndex = 0 To Stages.Count - 1

            ' A field surcharge spans the whole surface of the stage, from its first to its last
            ' point. Because X1 and X2 are overwritten for each stage, they end up holding the
            ' last stage's extent. For example, surfaces ending at 30 and then at 40 leave X2 =
            ' 40.
            If SurfaceSurcharge.IsFieldSurcharge Then
                SurfaceSurcharge.X1 = Stages(stageIndex).LeftSurface(0).X
                SurfaceSurcharge.X2 = Stages(stageIndex).LeftSurface(Stages(stageIndex).LeftSurface.GetUpperBound(0)).X
            End If

            SurfaceSurcharge.Stages(stageIndex).Z1 = SurfaceElevationAtX(Stages(stageIndex).LeftSurface, SurfaceSurcharge.X1)
            SurfaceSurcharge.Stages(stageIndex).Z2 = SurfaceElevationAtX(Stages(stageIndex).LeftSurface, SurfaceSurcharge.X2)

        Next


    End Sub

    Public Sub Erase_Surcharge(ByVal i As Integer, ByRef ed_Surcharges As List(Of SurchargeCalculations.Surcharge))

        Try


            ' An index out of range throws inside RemoveAt and is caught, leaving the list
            ' unchanged.
            ed_Surcharges.RemoveAt(i)

        Catch ex As Exception

        End Try


    End Sub


    Public Sub SetDefaultLineLoads(ByRef s As DesignSection)

    End Sub

    ''' <summary>
    ''' Resizes the stage data of every load in place, passing the same stage value to each load.
    ''' </summary>
    Public Sub RedimMyLineLoads(ByRef ed_LineLoads As List(Of LineLoads.LineLoad), ByRef s_StagesCount As Integer)

        For Each ai_Loads As LineLoads.LineLoad In ed_LineLoads
            ai_Loads.RedimStages(s_StagesCount)
        Next
    End Sub
    Public Sub AdjustSurfaceLineLoad(ByRef LineLoad As LineLoads.LineLoad, Stages As List(Of StageListHelpers.StageSettings), ByRef s As DesignSection)

        ' The loop count comes from the Stages argument, but elevations are read from s.Stages.
        ' Both must have at least as many entries as ZPositions uses.
        Dim Nlasti_Stage = Stages.Count - 1
        Dim stageIndex As Integer

        ' Only surface loads follow the ground. Other loads keep their stored ZPositions.
        If LineLoad.IsSurface Then
            For stageIndex = 0 To Nlasti_Stage
                LineLoad.ZPositions(stageIndex) = SurfaceElevationAtX(s.Stages(stageIndex).LeftSurface, LineLoad.XPosition)
            Next
        End If


    End Sub


End Module
