Partial Module SurfaceLineModule

    Partial Public Class SurfaceLine


        ''' <summary>
        ''' Adds a zone between elevations El1 and El2 to the parallel arrays Z (elevations) and ZT
        ''' (zone number for each elevation). Z is kept in descending order, with index 0 at the
        ''' top. El1 is inserted carrying ZoneNo. El2 is inserted with a temporary -1, which is
        ''' replaced at the end.
        ''' </summary>
        Public Sub InsertZone(ByRef Z() As Double, ByRef ZT() As Integer, ByRef El1 As Double, ByRef El2 As Double, ByRef ZoneNo As Integer)


            Dim j, j0, j1, z0, z1 As Integer
            ' Keep the original top zone number before any insertion shifts ZT. It is used when
            ' the new zone is only one entry thick and starts at the top.
            z0 = ZT(0)

            j = Z.GetUpperBound(0)

            j1 = -1
            ' There are three cases: El1 is above or equal to the current top, so it goes in at
            ' the front; El1 is at or below the bottom, so it is appended; otherwise the loop
            ' finds the pair with Z(j0) >= El1 > Z(j0+1).
            If El1 >= Z(0) Then
                j1 = 0
                Array_InsertPoint(Z, El1, 0)
                Array_InsertPoint(ZT, ZoneNo, 0)
            ElseIf El1 <= Z(j) Then
                ' Appending grows both arrays by one with Preserve, so ZT stays index-aligned with
                ' Z.
                j = j + 1
                ReDim Preserve Z(j)
                ReDim Preserve ZT(j)

                Z(j) = El1
                ZT(j) = ZoneNo
                j1 = j
            Else
                For j0 = 0 To j - 1
                    If Z(j0) >= El1 = True And Z(j0 + 1) < El1 = True Then
                        Array_InsertPoint(Z, El1, j0)
                        Array_InsertPoint(ZT, ZoneNo, j0)
                        j1 = j0
                        Exit For
                    End If
                Next

            End If

            ' El2 goes through the same three-way placement as El1. Its ZT slot is marked -1 until
            ' the fix-up below gives it the zone that continues beneath the new one.
            If El2 >= Z(0) Then
                Array_InsertPoint(Z, El2, 0)
                Array_InsertPoint(ZT, -1, 0)
                z1 = 0
            ElseIf El2 <= Z(j) Then
                j = j + 1
                ReDim Preserve Z(j)
                ReDim Preserve ZT(j)

                Z(j) = El2
                ZT(j) = -1
                z1 = j
            Else

                For j0 = 0 To j - 1
                    If Z(j0) >= El2 = True And Z(j0 + 1) < El2 = True Then
                        Array_InsertPoint(Z, El2, j0)
                        Array_InsertPoint(ZT, -1, j0)
                        z1 = j0
                        Exit For
                    End If
                Next

            End If

            ' If El2 sits directly after El1, the new zone has no interior entries. The El2 entry
            ' then takes the zone above El1, or the original top zone z0 when El1 is at index 0.
            If z1 - 1 = j1 Then 'Same zone, not inserting
                ZT(z1) = z0
                If j1 > 0 Then ZT(z1) = ZT(j1 - 1)
            Else
                ' Otherwise the El2 entry inherits the zone of the entry just above it. This copy
                ' must run before the fill loop below, or it would pick up ZoneNo instead of the
                ' zone being split.
                j0 = z1 - 1
                ZT(z1) = ZT(j0)
            End If

            ' Every entry strictly between El1 and El2 is overwritten with ZoneNo. For example, j1
            ' = 2 and z1 = 5 sets ZT(3) and ZT(4); when z1 = j1 + 1 the loop does nothing.
            For j0 = j1 + 1 To z1 - 1
                ZT(j0) = ZoneNo
            Next


        End Sub

        ''' <summary>
        ''' Sets ZoneNo and Property1 from elevation El downward in the descending arrays Z, ZT and
        ''' Property2. Every entry below El is discarded, and El becomes the last entry.
        ''' </summary>
        Public Sub SetZoneBelowEL(ByRef Z() As Double, ByRef ZT() As Integer, ByRef El As Double, ByVal ZoneNo As Integer, ByVal Property1 As Double, ByRef Property2() As Double)

            Dim j, j0 As Integer
            j = Z.GetUpperBound(0)

            ' If El is at or above the top, the whole profile is replaced by the single entry El.
            If El >= Z(0) Then
                ReDim Z(0)
                ReDim ZT(0)
                ReDim Property2(0)
                Z(0) = El
                ZT(0) = ZoneNo
                Property2(0) = Property1
            ElseIf El < Z(j) Then

                ' If El is below the current bottom, one entry is appended and all existing
                ' entries are kept.
                j = j + 1
                ReDim Preserve Z(j)
                ReDim Preserve ZT(j)
                ReDim Preserve Property2(j)

                Z(j) = El
                ZT(j) = ZoneNo
                Property2(j) = Property1


            ElseIf El = Z(j) Then
                ' If El equals the bottom elevation, only the last entry's zone and property are
                ' overwritten.
                Z(j) = El
                ZT(j) = ZoneNo
                Property2(j) = Property1


            Else
                ' The scan runs upward from the bottom for j0 with Z(j0) <= El < Z(j0-1). The
                ' arrays are truncated to index j0, and that slot is reused for El. Example: Z =
                ' {10, 5, 0} with El = 3 stops at j0 = 2 and gives Z = {10, 5, 3}.
                For j0 = j To 1 Step -1
                    If Z(j0) <= El = True And Z(j0 - 1) > El = True Then
                        ReDim Preserve Z(j0)
                        ReDim Preserve ZT(j0)
                        ReDim Preserve Property2(j0)

                        Z(j0) = El
                        ZT(j0) = ZoneNo
                        Property2(j0) = Property1
                        Exit For
                    End If
                Next


            End If

        End Sub

        ''' <summary>
        ''' Returns Property1(Parameter) at point (X, Z). It builds the vertical column at X from
        ''' the surface line SL0 and the lines in SL, then looks Z up in that column. Value0 is
        ''' returned at or above the surface, and whenever the lookup fails.
        ''' </summary>
        Public Function ReturnPropertyAtXZ(ByRef Parameter As Integer, ByRef X As Double, ByRef Z As Double, ByRef SL0 As SurfaceLine, ByRef Value0 As Double, ByRef SL() As SurfaceLine, ByRef NoofLayers As Integer) As Double

            Dim dUB As Integer = SL.GetUpperBound(0)
            Dim j0, j1 As Integer
            Dim Y0 As Double
            Dim vY As Double()
            Dim vInt As Integer()
            Dim vProp As Double()

            ReDim vY(0)
            ReDim vInt(0)
            Dim PT() As Double
            ReDim vProp(0)
            j0 = 0

            ' Index 0 of the column is the SL0 surface at X. Its zone index -1 means "use Value0"
            ' rather than a line in SL.
            vY(j0) = SL0.Y_Surface(X)
            vInt(j0) = -1

            For j0 = 0 To dUB
                ' Only lines that Y_Line reports as crossing X contribute. Their index j0 is
                ' handed to InsertMultizone, so the vInt entries refer back to positions in SL.
                If Y_Line(SL(j0), X, PT) = True Then
                    j1 = j0
                    InsertMultizone(vY, vInt, PT, j1, vProp, BinaryResources.GetDouble(9))
                End If
            Next

            j1 = vY.GetUpperBound(0)
            Dim PropV() As Double
            ReDim PropV(j1)
            ' Each column entry is mapped to a value: -1 gives Value0, and any other entry gives
            ' the Property1 value of the referenced surface line.
            For j0 = 0 To j1
                If vInt(j0) < 0 Then
                    PropV(j0) = Value0
                Else
                    PropV(j0) = SL(vInt(j0)).Property1(Parameter)
                End If
            Next


            If Z >= vY(0) Then
                Y0 = Value0
            Else
                ' Both arrays are reversed together so that vY and PropV stay index-aligned for
                ' Find_VALatX.
                Array.Reverse(PropV)
                Array.Reverse(vY)
                If Find_VALatX(vY, PropV, Z, Y0, 0) = False Then
                    Y0 = Value0
                End If
            End If

            Return Y0

        End Function

        ''' <summary>
        ''' Works like ReturnPropertyAtXZ, but the top of the column is the water elevation from
        ''' Water_EL rather than a surface line. Below the deepest profile point, the value is
        ''' extrapolated linearly instead of falling back to Value0.
        ''' </summary>
        Public Function ReturnWaterUAtXZ(ByRef Parameter As Integer, ByRef X As Double, ByRef Z As Double, ByRef PD As SummaryTableBuilder.DesignSection, ByRef SL As List(Of SurfaceLine), ByRef NoofLayers As Integer) As Double

            Dim Value0 As Double = BinaryResources.GetDouble(8)
            Dim dUB As Integer = SL.Count - 1
            Dim j0, j1 As Integer
            Dim Y0 As Double
            Dim vY As Double()
            Dim vInt As Integer()
            Dim PT() As Double
            Dim vProp As Double()
            Dim PropV() As Double

            ReDim vY(0)
            ReDim vInt(0)
            ReDim vProp(0)
            j0 = 0
            vY(j0) = FlowBoundaryHelpers.Water_EL(Parameter, X, PD, 0)
            vInt(j0) = -1
            For j0 = 0 To dUB
                If Y_Line(SL(j0), X, PT) = True Then
                    j1 = j0
                    ' Line crossings are added to the column in the same way as in
                    ' ReturnPropertyAtXZ, so vInt again holds SL indices, or -1 for the water
                    ' entry.
                    InsertMultizone(vY, vInt, PT, j1, vProp, BinaryResources.GetDouble(9))
                End If
            Next

            j1 = vY.GetUpperBound(0)
            ReDim PropV(j1)
            For j0 = 0 To j1
                If vInt(j0) < 0 Then
                    PropV(j0) = Value0
                Else
                    PropV(j0) = SL(vInt(j0)).Property1(Parameter)
                End If
            Next

            If Z >= vY(0) Then
                Y0 = Value0
            Else
                Array.Reverse(PropV)
                Array.Reverse(vY)
                ' If the lookup fails and Z is below vY(0), the value is extrapolated from the end
                ' entry of the reversed profile. Example: PropV(0) = 20, vY(0) = -5, Z = -8 and
                ' Height*v = 10 give 20 + 3*10 = 50. If the lookup fails and Z is not below vY(0),
                ' Y0 keeps its initial value of 0.
                If Find_VALatX(vY, PropV, Z, Y0, 0) = True Then
                Else
                    If Z < vY(0) Then
                        Y0 = PropV(0) + (vY(0) - Z) * PD.Water.Height * PD.ProjectInfo.v

                    End If
                End If
            End If

            Return Y0

        End Function
        ''' <summary>
        ''' Serialises the line as text records, each ending in vbCrLf. The order is: name and point
        ''' upper bound; the X,Y points; Index; UseAllStages and stage upper bound; the stage
        ''' indexes; GeneralType; OCR (only for version 4.36 and later); ParametersUsed with the
        ''' label and property upper bounds; the labels; and the property triples. FromString must
        ''' read these fields in exactly this order with the same ProjectVersion.
        ''' </summary>
        Public Overloads Function ToString(ByRef separator1 As String, ByRef ProjectVersion As Double) As String
            Dim tmpString As String
            Dim UB As Integer

            Try
                ' A Points array that is Nothing makes GetUpperBound throw. That case is written
                ' as upper bound -1, so no point records follow.
                UB = Points.GetUpperBound(0)
            Catch ex As Exception
                UB = -1
            End Try
            ' An empty name or empty label is replaced on the object itself before writing, so
            ' serialising also changes this instance.
            If MyName = "" Then MyName = "No name"

            tmpString = tmpString & MyName & separator1 & UB & vbCrLf

            If UB >= 0 Then
                For i As Integer = 0 To UB
                    tmpString = tmpString & Points(i).X & separator1 & Points(i).Y & vbCrLf
                Next
            End If
            tmpString = tmpString & Index & vbCrLf

            If Me.StageIndexes Is Nothing Then
                UB = -1
            Else
                UB = Me.StageIndexes.GetUpperBound(0)
            End If
            tmpString = tmpString & UseAllStages & separator1 & UB & vbCrLf
            If UB >= 0 Then
                For i As Integer = 0 To UB
                    tmpString = tmpString & Me.StageIndexes(i) & vbCrLf
                Next
            End If
            tmpString = tmpString & GeneralType & vbCrLf
            If ProjectVersion >= 4.36 Then
                tmpString = tmpString & OCR & vbCrLf
            End If

            UB = Labels.GetUpperBound(0)
            Dim UB1 As Integer
            If Property1 Is Nothing Then
                UB1 = -1
            Else
                UB1 = Property1.GetUpperBound(0)
            End If
            tmpString = tmpString & ParametersUsed & separator1 & UB & separator1 & UB1 & vbCrLf
            If UB >= 0 Then
                For i As Integer = 0 To UB
                    If Labels(i) = "" Then Labels(i) = "Parameter " & i
                    tmpString = tmpString & Labels(i) & vbCrLf
                Next
            End If
            If UB1 >= 0 Then
                For i As Integer = 0 To UB1
                    ' Each row writes Property1, Property2 and Property3 at the same index, so all
                    ' three arrays must be at least as long as Property1.
                    tmpString = tmpString & Property1(i) & separator1 & Property2(i) & separator1 & Property3(i) & vbCrLf
                Next
            End If

            Return tmpString
        End Function
        ''' <summary>
        ''' Parses one record written by ToString, starting at character offset s0. s0 is passed
        ''' ByRef and is left just past the record, so a caller can parse consecutive records. Each
        ''' field is read up to the next separator1, then s0 advances by the field length plus 1; a
        ''' field read up to vbCrLf advances s0 by length plus 2. separator1 must therefore be a
        ''' single character.
        ''' </summary>
        Public Sub FromString(ByRef str As String, ByRef separator1 As String, ByRef s0 As Integer, ByRef ProjectVersion As Double)
            Dim tmpString As String
            Dim j0 As Integer
            Dim UB, j1, j2 As Integer

            j0 = str.IndexOf(separator1, s0)

            tmpString = str.Substring(s0, j0 - s0)
            MyName = tmpString
            s0 = s0 + tmpString.Length + 1

            j0 = str.IndexOf(vbCrLf, s0)
            tmpString = str.Substring(s0, j0 - s0)

            UB = CInt(tmpString)
            s0 = s0 + tmpString.Length + 2

            ' Boundary is reset to a new shape each time the line is loaded.
            Boundary = New PathDetection.PathShape(0, 0, 0, 0)
            If UB >= 0 Then
                ReDim Points(UB)
                For j0 = 0 To UB
                    j1 = str.IndexOf(separator1, s0)
                    tmpString = str.Substring(s0, j1 - s0)
                    Points(j0).X = CDbl(tmpString)
                    s0 = s0 + tmpString.Length + 1

                    j1 = str.IndexOf(vbCrLf, s0)
                    tmpString = str.Substring(s0, j1 - s0)
                    Points(j0).Y = CDbl(tmpString)
                    s0 = s0 + tmpString.Length + 2
                Next
            Else
                ' An upper bound of -1 means the line was saved without points.
                Try
                    Points = Nothing
                Catch ex As Exception

                End Try
            End If


            ' Versions up to 2.25 stored only the name and points. For them, Index and GeneralType
            ' are reset to 0, labels get default names, and the property arrays are cleared.
            If ProjectVersion > 2.25 Then
                j0 = str.IndexOf(vbCrLf, s0)
                tmpString = str.Substring(s0, j0 - s0)

                Index = CInt(tmpString)
                s0 = s0 + tmpString.Length + 2
                j0 = str.IndexOf(separator1, s0)
                tmpString = str.Substring(s0, j0 - s0)

                UseAllStages = CBool(tmpString)
                s0 = s0 + tmpString.Length + 1

                j0 = str.IndexOf(vbCrLf, s0)
                tmpString = str.Substring(s0, j0 - s0)
                UB = CInt(tmpString)
                s0 = s0 + tmpString.Length + 2
                If UB >= 0 Then
                    ReDim StageIndexes(UB)
                    For j0 = 0 To UB
                        j1 = str.IndexOf(vbCrLf, s0)
                        tmpString = str.Substring(s0, j1 - s0)
                        StageIndexes(j0) = CInt(tmpString)
                        s0 = s0 + tmpString.Length + 2
                    Next
                Else
                    StageIndexes = Nothing
                End If

                j0 = str.IndexOf(vbCrLf, s0)
                tmpString = str.Substring(s0, j0 - s0)
                GeneralType = CInt(tmpString)
                s0 = s0 + tmpString.Length + 2

                ' OCR is only present from version 4.36; older data gets the default from
                ' BinaryResources.GetDouble(9).
                If ProjectVersion >= 4.36 Then
                    j0 = str.IndexOf(vbCrLf, s0)
                    tmpString = str.Substring(s0, j0 - s0)
                    OCR = CDbl(tmpString)
                    s0 = s0 + tmpString.Length + 2
                Else
                    OCR = BinaryResources.GetDouble(9)
                End If
                j0 = str.IndexOf(separator1, s0)
                tmpString = str.Substring(s0, j0 - s0)
                ParametersUsed = CInt(tmpString)
                s0 = s0 + tmpString.Length + 1

                j0 = str.IndexOf(separator1, s0)
                tmpString = str.Substring(s0, j0 - s0)
                UB = CInt(tmpString)
                s0 = s0 + tmpString.Length + 1
                j0 = str.IndexOf(vbCrLf, s0)
                tmpString = str.Substring(s0, j0 - s0)
                j2 = CInt(tmpString)
                s0 = s0 + tmpString.Length + 2
                ' Labels is written in place without ReDim, so it must already hold at least UB +
                ' 1 entries. The pre-2.25 branch needs at least three entries.
                If UB >= 0 Then
                    For j1 = 0 To UB
                        j0 = str.IndexOf(vbCrLf, s0)
                        tmpString = str.Substring(s0, j0 - s0)
                        Labels(j1) = tmpString
                        s0 = s0 + tmpString.Length + 2
                    Next
                End If

                If j2 >= 0 Then
                    ReDim Property1(j2)
                    ReDim Property2(j2)
                    ReDim Property3(j2)
                    For j1 = 0 To j2
                        j0 = str.IndexOf(separator1, s0)
                        tmpString = str.Substring(s0, j0 - s0)
                        Property1(j1) = CDbl(tmpString)
                        s0 = s0 + tmpString.Length + 1

                        j0 = str.IndexOf(separator1, s0)
                        tmpString = str.Substring(s0, j0 - s0)

                        Property2(j1) = CDbl(tmpString)
                        s0 = s0 + tmpString.Length + 1

                        j0 = str.IndexOf(vbCrLf, s0)
                        tmpString = str.Substring(s0, j0 - s0)
                        Property3(j1) = CDbl(tmpString)
                        s0 = s0 + tmpString.Length + 2
                    Next
                Else
                    Property1 = Nothing
                    Property2 = Nothing
                    Property3 = Nothing
                End If

            Else
                Index = 0
                GeneralType = 0

                For j1 = 0 To 2
                    Labels(j1) = "Parameter " & j1
                Next

                Property1 = Nothing
                Property2 = Nothing
                Property3 = Nothing
            End If

        End Sub


        ''' <summary>
        ''' Hit-tests pixel (XPixel, YPixel) against each point's Anchor shape. It returns the index
        ''' of the first point hit, or -1. Only the hit point's anchor is left enabled.
        ''' </summary>
        Public Function DetectPointPixel(ByRef XPixel As Integer, ByRef YPixel As Integer, ByRef DoneDisplay As Boolean) As Integer


            '----------------------------------------
            '---Variables for Code optimization---
            Dim UB As Integer   'The upper bound of the array
            '----------------------------------------

            UB = Points.GetUpperBound(0)
            Dim j0 As Integer
            Dim tmpDone = -1
            Dim bDone(UB) As Boolean
            ' The previous enabled state of each anchor is saved in bDone before all anchors are
            ' disabled. If any anchor is missing, the exception path recreates the anchors for
            ' every point.
            Try

                For j0 = 0 To UB
                    bDone(j0) = Points(j0).Anchor.IsEnabled
                    Points(j0).Anchor.IsEnabled = False
                Next

            Catch ex As Exception
                For j0 = 0 To UB
                    Points(j0).Anchor = New PathDetection.PathShape(UnitConversions.SelectedLoadCase, 0, 0, 0)
                    bDone(j0) = Points(j0).Anchor.IsEnabled
                    Points(j0).Anchor.IsEnabled = False
                Next
            End Try

            For j0 = 0 To UB
                Try
                    ' A per-point exception only skips that point. The first detected point ends
                    ' the search, so points later in the array lose when shapes overlap.
                    If Points(j0).Anchor.IsDetected(XPixel, YPixel) Then
                        tmpDone = j0
                        Points(j0).Anchor.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next

            ' DoneDisplay is set to True when any anchor's enabled state differs from before the
            ' call, which lets the caller decide on a redraw. It is never reset to False here.
            For j0 = 0 To UB
                If bDone(j0) <> Points(j0).Anchor.IsEnabled Then
                    DoneDisplay = True
                    Exit For
                End If
            Next

            Return tmpDone
        End Function

        ''' <summary>
        ''' Builds an Anchor shape from the point's coordinates for each point that has none.
        ''' Existing anchors are left unchanged. DetectPointPixel hit-tests these shapes.
        ''' </summary>
        Public Sub DetectAndEditPoint(ByRef g As Graphics, ByRef p0 As GraphDrawing2.GraphSettings, ByRef P1 As GraphDrawing2.SeriesStyle, ByRef Z As Double, ByRef Y As Double, ByRef p3 As ProjectInfoHelper.ProjectInfo2, ByRef FontSize As Integer, ByRef Width As Integer, ByRef Height As Integer)

            '----------------------------------------
            '---Variables for Code optimization---
            Dim UB As Integer   'The upper bound of the array
            '----------------------------------------

            UB = Points.GetUpperBound(0)
            Dim j0 As Integer
            For j0 = 0 To UB
                If Points(j0).Anchor Is Nothing Then
                    Points(j0).Anchor = New PathDetection.PathShape(FontSize, 0, j0, 0)
                    Points(j0).Anchor.GenerateFromPoint(g, P1, p0, Points(j0).X, Points(j0).Y, Width, Height, Points(j0).Anchor)
                End If

            Next

        End Sub


        ''' <summary>
        ''' Opens FRM_Coordinates for one point, passing its coordinates and the section bounds from
        ''' PD.ProjectInfo. It returns without action when Points is Nothing or PointNo is past the
        ''' last point.
        ''' </summary>
        Public Sub EditPoint(ByRef PointNo As Integer, ByVal lvl As Integer, ByRef PD As SummaryTableBuilder.DesignSection)
            If Points Is Nothing Then
                Exit Sub
            End If
            Dim UB As Integer = Points.GetUpperBound(0)

            If PointNo > UB Then Exit Sub

            Dim Left, Right, Bottom, Top As Double
            Dim LSideChange = True
            Left = PD.ProjectInfo.Left
            Right = PD.ProjectInfo.Right
            Top = PD.ProjectInfo.Top
            Bottom = PD.ProjectInfo.Bottom

            If Points(PointNo).X <= Left = True Or Points(PointNo).X >= Right = True Then
                LSideChange = True
            End If

            Dim FRM1 As New FRM_Coordinates(Points(PointNo).X, Points(PointNo).Y, LSideChange, True, Left, Right, Bottom, Top, lvl)
        End Sub

        ''' <summary>
        ''' Opens FRM_Coordinates for one point, with the bounds, Y and Z supplied directly by the
        ''' caller. The same Nothing and upper-bound guards apply.
        ''' </summary>
        Public Sub EditPoint(ByRef PointNo As Integer, ByRef Z As Double, ByRef Y As Double, ByRef LSideChange As Boolean, ByRef Left As Double, ByRef Right As Double, ByVal lvl As Integer)
            If Points Is Nothing Then
                Exit Sub
            End If
            Dim UB As Integer = Points.GetUpperBound(0)

            If PointNo > UB Then Exit Sub

            Dim FRM1 As New FRM_Coordinates(Points(PointNo).X, Points(PointNo).Y, LSideChange, True, Y, Z, Left, Right, lvl)

        End Sub

        ''' <summary>
        ''' Inserts a point at X on the segment that strictly contains X. Its Y comes from
        ''' Y_Surface, so the shape of the line does not change. PointBefore is overwritten with the
        ''' start index of that segment.
        ''' </summary>
        Private Sub Split_Line(ByRef X As Double, ByRef PointBefore As Integer)

            Dim j1 As Integer
            Dim PointAfter As Integer = PointBefore + 1
            Dim UB As Integer = Points.GetUpperBound(0)
            Dim Y As Double
            For j1 = 0 To UB - 1
                If X > Points(j1).X And X < Points(j1 + 1).X Then
                    PointBefore = j1
                    Exit For
                End If
            Next
            ' If no segment strictly contains X, the loop ends with j1 = UB, and the line is left
            ' unchanged.
            If j1 > UB - 1 Then Exit Sub

            If X = Points(PointBefore + 1).X Or X = Points(PointBefore).X Then

            Else
                ' Y is evaluated before the array grows, so Y_Surface sees the original line.
                Y = Y_Surface(X)
                UB = Points.GetUpperBound(0)
                ReDim Preserve Points(UB + 1)

                ' Points are shifted up by one from the end down to PointBefore + 1, which opens a
                ' slot. For example, X = 5 between points 0 (X = 0) and 1 (X = 10) moves point 1
                ' to index 2.
                For j1 = UB To PointBefore + 1 Step -1
                    Points(j1 + 1).X = Points(j1).X
                    Points(j1 + 1).Y = Points(j1).Y
                Next

                Points(PointAfter).X = X
                Points(PointAfter).Y = Y
            End If
        End Sub

        ''' <summary>
        '''Moves the selected surface line
        ''' </summary>
        ''' <param name="tX"></param>
        ''' <param name="tY"></param>
        ''' <remarks></remarks>
        Public Sub Move(ByVal tX As Double, ByVal tY As Double)
            ' Translates every point by (tX, tY). Any exception, such as a Points array that is
            ' Nothing, is swallowed, and the line is left as far as the loop got.
            Try

                '----------------------------------------
                '---Variables for Code optimization---
                Dim UB As Integer   'The upper bound of the array
                '----------------------------------------

                UB = Points.GetUpperBound(0)
                Dim j As Integer
                For j = 0 To UB
                    Points(j).X += tX
                    Points(j).Y += tY
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Translates the points of SL rather than of this instance. SL.Points must not be Nothing,
        ''' because nothing here catches an exception.
        ''' </summary>
        Public Sub MoveCoordinates(ByRef tX As Double, ByRef tY As Double, ByRef SL As SurfaceLine)
            '----------------------------------------
            '---Variables for Code optimization---
            Dim UB As Integer   'The upper bound of the array
            '----------------------------------------

            UB = SL.Points.GetUpperBound(0)
            Dim j0 As Integer
            For j0 = 0 To UB
                SL.Points(j0).X += tX
                SL.Points(j0).Y += tY
            Next


        End Sub

        ''' <summary>
        ''' Applies the single-line translation to each line in SL in turn. The first exception
        ''' silently stops the remaining lines.
        ''' </summary>
        Public Sub MoveCoordinates(ByRef tX As Double, ByRef tY As Double, ByRef SL() As SurfaceLine)
            Try

                '----------------------------------------
                '---Variables for Code optimization---
                Dim UB As Integer   'The upper bound of the array
                '----------------------------------------

                UB = SL.GetUpperBound(0)
                Dim j0 As Integer
                For j0 = 0 To UB
                    SL(j0).MoveCoordinates(tX, tY, SL(j0))

                Next

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' List.Insert accepts destination values from 0 to mo.Count; inserting at Count appends.
        ''' </summary>
        Public Sub InsertInArray(ByRef mo As List(Of SurfaceLine), ByRef destination As Integer, ByRef tmpSL As SurfaceLine)

            mo.Insert(destination, tmpSL)

        End Sub

        ''' <summary>
        ''' The contents of two entries are exchanged through a temporary copy, using the usual
        ''' three-step swap. The SurfaceLine objects stay at their list positions, so outside
        ''' references to them see the new contents.
        ''' </summary>
        Public Sub MoveWithinArray(ByRef mo As List(Of SurfaceLine), ByRef destination As Integer, ByRef position As Integer)

            Dim tmpSL As New SurfaceLine
            tmpSL.Copy(mo(destination), tmpSL)
            mo(position).Copy(mo(position), mo(destination))
            tmpSL.Copy(tmpSL, mo(position))

        End Sub

        ''' <summary>
        ''' Appends (X, Y) as a new last point. A Points array that is Nothing starts with a single
        ''' point at index 0.
        ''' </summary>
        Public Sub AddPoint(ByRef X As Double, ByRef Y As Double)

            Dim UB As Integer = -1
            If Not Points Is Nothing Then
                UB = Points.GetUpperBound(0)
            End If
            UB += 1
            ResetPoints(UB, True)
            Points(UB).X = X
            Points(UB).Y = Y

        End Sub

        ''' <summary>
        ''' Sizes Points to upper bound UB. A negative UB clears the array to Nothing. KeepValues
        ''' decides whether existing points survive the resize, through Preserve, or are reset to
        ''' defaults.
        ''' </summary>
        Public Sub ResetPoints(ByRef UB As Integer, ByVal KeepValues As Boolean)
            If UB < 0 Then
                Points = Nothing
                Exit Sub
            End If


            If KeepValues = True Then
                ReDim Preserve Points(UB)
            Else
                ReDim Points(UB)
            End If
        End Sub
    End Class

End Module
