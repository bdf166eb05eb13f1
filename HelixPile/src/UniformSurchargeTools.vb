''' <summary>
''' Keeps uniform area surcharges (plan polygons with a pressure, elevation and on/off flag per
''' stage) and the routines that store, edit, draw, apply and hit-test them. Lists are plain arrays
''' grown and shrunk with ReDim Preserve, with Nothing meaning empty, and most routines read the
''' smaller of the requested stage and IsActive's upper bound. The stress routines cut a polygon
''' into DX by DY cells, treat each cell as a point load and add its Boussinesq stress into caller
''' arrays. The wall routines build target points down a wall, call the horizontal routine twice and
''' add signed results into the wall's surcharge tables. The text writers emit fields in a fixed
''' order that the text reader walks back, while the XML pair matches fields by node name.
''' </summary>
Module UniformSurchargeTools

    ' p: this file's table of the program's hidden strings (stubs/HiddenStrings).
    Private ReadOnly p As New HiddenStringTable("p")

    ''' <summary>
    ''' Serialises the whole list as a header token, then the list's upper bound, then each
    ''' element's own ToString output in index order, then a closing token.
    ''' UniformAreaSurcharges_FromString reads the same three framing tokens around the element
    ''' records. A Nothing list is written with count -1 and no element records.
    ''' </summary>
    Public Function UniformAreaSurcharges_ToString(ByRef Surcharges() As UniformSurcharge, ByRef Separator As String) As String
        Dim ReturnStr As String
        Dim ElementText As String
        Dim i, Count As Integer
        Try
            ' GetUpperBound on a Nothing array throws, so the catch turns an empty list into count
            ' -1 rather than failing.
            Count = Surcharges.GetUpperBound(0)
        Catch ex As Exception
            Count = -1
        End Try
        ' ReturnStr starts as Nothing, and VB string concatenation treats Nothing as an empty
        ' string, so &= works on first use.
        ReturnStr &= TextDecoder.Decode("", 60547)
        ' The count written is the upper bound, not the length: three elements write 2, so the
        ' reader loops 0 To Count.
        ReturnStr = ReturnStr & CStr(Count) & TextDecoder.Decode("", 59890)
        If Count >= 0 Then
            For i = 0 To Count
                ' Each element writes its fields with the caller's Separator, and the same
                ' Separator must be given to FromString, which skips exactly one character after
                ' each separator-ended field.
                ElementText = Surcharges(i).ToString(Separator)
                ReturnStr &= ElementText
            Next i
        End If
        ReturnStr &= TextDecoder.Decode("", 59982)
        Return ReturnStr
    End Function

    ''' <summary>
    ''' Parses the list text starting at Position and leaves Position just past the closing token,
    ''' so the caller can keep reading from the same string. Each framing token is read up to the
    ''' next occurrence of the marker text, and Position then moves by the token length plus 2,
    ''' which keeps positions aligned only when that marker is two characters long.
    ''' </summary>
    Public Sub UniformAreaSurcharges_FromString(ByRef InputString As String, ByRef Position As Integer, ByRef List() As UniformSurcharge, ByRef Separator As String, ByRef Units As Double)
        Dim eString As String
        Dim i As Integer
        Dim Index As Integer = InputString.IndexOf(TextDecoder.Decode("", 62364), Position)
        ' The first token is only skipped; its content is not checked.
        eString = InputString.Substring(Position, Index - Position)
        Position = Position + eString.Length + 2
        Index = InputString.IndexOf(TextDecoder.Decode("", 62364), Position)
        eString = InputString.Substring(Position, Index - Position)
        ' CInt on a non-numeric token throws here, outside any Try, so a malformed count aborts
        ' the whole read with Position already moved past the header.
        Dim Count As Integer = CInt(eString)
        Position = Position + eString.Length + 2
        Try
            If Count < 0 Then
                ' A count of -1 is how an empty list is written, so the list becomes Nothing and
                ' no element records are read.
                List = Nothing
            Else
                ' Every slot is replaced by a new default element in the loop below, so nothing
                ' kept by Preserve outlives it.
                ReDim Preserve List(Count)
                Dim ZeroZ(0) As Double
                For i = 0 To Count
                    ' Default element with one stage, zero elevation, zero load and its index as
                    ' name. It uses the per-stage-elevation constructor, which here needs ZeroZ to
                    ' hold stage 0 only. The element's FromString then overwrites these fields.
                    List(i) = New UniformSurcharge(0, 0, 0, 0, ZeroZ, 0, BinaryResources.GetDouble(9), CStr(i))
                Next i
            End If
        Catch ex As Exception
            ' A failed allocation sets Count to -1 so the read loop below is skipped.
            Count = -1
        End Try
        If Count >= 0 Then
            Try
                For i = 0 To Count
                    ' Each element advances Position itself through the ByRef argument. An
                    ' exception from any element stops the loop silently: later slots keep their
                    ' default values and Position stays where the failing read left it.
                    List(i).FromString(Position, InputString, Units, Separator)
                Next i
            Catch ex As Exception
            End Try
        End If
        ' Consumes the closing token so Position lands after the list.
        Index = InputString.IndexOf(TextDecoder.Decode("", 62364), Position)
        eString = InputString.Substring(Position, Index - Position)
        Position = Position + eString.Length + 2
    End Sub

    ''' <summary>
    ''' Appends one surcharge to the list, growing a Nothing list to a single element. The stage
    ''' count comes from Z's upper bound, so Z must hold one elevation per stage. All failures
    ''' inside are swallowed, leaving the list as far as it got.
    ''' </summary>
    Public Sub UniformAreaSurcharge_Add(ByRef List() As UniformSurcharge, ByRef SggN As Integer, ByRef Z() As Double, ByRef X0 As Double, ByRef Y0 As Double)
        Dim LastIndex, StageCount As Integer
        Try
            ' A Nothing list throws here and counts as upper bound -1, so the new element goes to
            ' index 0.
            LastIndex = List.GetUpperBound(0)
        Catch ex As Exception
            LastIndex = -1
        End Try
        Try
            LastIndex += 1
            ' ReDim Preserve keeps the existing element references and adds one empty slot at the
            ' end.
            ReDim Preserve List(LastIndex)
            StageCount = Z.GetUpperBound(0)
            If LastIndex = 0 Then
                ' The first element is built fresh from the caller's stage number, position and
                ' elevations, named by a prefix text followed by its index.
                List(LastIndex) = New UniformSurcharge(SggN, StageCount, X0, Y0, Z, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), TextDecoder.Decode("", 59813) & CStr(LastIndex))
            Else
                List(LastIndex) = New UniformSurcharge(SggN, StageCount, X0, Y0, Z, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), TextDecoder.Decode("", 58224) & CStr(LastIndex))
                ' CopyTo overwrites the new element's name, permanence, colour, wall index,
                ' per-stage arrays and polygon with the previous element's. A second or later
                ' surcharge therefore starts as a copy of the one before it, and the X0, Y0 and Z
                ' given here are discarded.
                List(LastIndex - 1).CopyTo(List(LastIndex))
                ' The name copied from the previous element is replaced, so each appended element
                ' is named by its own index.
                List(LastIndex).Name = TextDecoder.Decode("", 59102) & CStr(LastIndex)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes the element at Index by shifting later elements down one slot and trimming the last
    ''' slot. Shifting uses CopyTo, which copies field values into the existing objects, so only
    ''' contents move. Options and IsMarked, which CopyTo does not copy, stay with the slot rather
    ''' than moving with the data.
    ''' </summary>
    Public Sub UniformAreaSurcharge_Delete(ByRef List() As UniformSurcharge, ByRef Index As Integer)
        Dim i, Count As Integer
        Try
            Count = List.GetUpperBound(0)
        Catch ex As Exception
            Count = -1
        End Try
        Try
            ' Removing from a one-element list leaves Nothing, the same empty form the other
            ' routines test for.
            If Count = 0 Then
                List = Nothing
            ElseIf Count > 0 Then
                ' Deleting the last element needs no shift, only the trim.
                If Count = Index Then
                    ReDim Preserve List(Count - 1)
                Else
                    ' Example with four elements (Count 3) and Index 1: elements 2 and 3 are
                    ' copied into slots 1 and 2, then the array is trimmed to upper bound 2. An
                    ' Index above Count skips this loop, and the trim still drops the last
                    ' element.
                    For i = Index + 1 To Count
                        List(i).CopyTo(List(i - 1))
                    Next i
                    ReDim Preserve List(Count - 1)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the horizontal stress from one surcharge to Result at each target point. The polygon
    ''' copy is passed through TransformCoordinatesXref with the first target point as reference and
    ''' an angle scaled from AngleRad. Its bounding box is then cut into DX by DY cells. Each cell
    ''' inside the polygon acts as a point load of DX × DY × stage pressure at the surcharge
    ''' elevation, and each cell's Point_Load_Boussinesq_Sx_3D value times Factor is added into
    ''' Result. Result is neither cleared nor resized here.
    ''' </summary>
    Public Sub CALC_UniformAreaSurchargeQx(ByRef SggN As Integer, ByRef Result() As Double, ByRef PointX() As Double, ByRef PointY() As Double, ByRef PointZ() As Double, ByRef PointParam() As Double, ByRef Surcharge As UniformSurcharge, ByRef ElementSize As Double, ByRef MinDivisions As Double, ByRef Factor As Double, Optional AngleRad As Double = 0)
        Dim DX, DY, NX, NY, PointLoad, Xmin, Xmax, Ymin, Ymax, Stress As Double
        ' Stages past the last stored one reuse the last entry: with IsActive upper bound 3 and
        ' SggN 5, stage 3 is used.
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Dim PolyX(), PolyY(), Crossings() As Double
        Dim Xc, Yc, OffsetX, OffsetY As Double
        Dim k, PointCount, CrossCount, n, HitCount As Integer
        Dim Found As Boolean
        ' A polygon of zero area contributes nothing, and Result is left untouched.
        If Math.Abs(Region_Area(Surcharge.X, Surcharge.Y, True)) <> 0 Then
            ' Works on copies, so the transform below does not move the stored surcharge.
            Array_Copy(Surcharge.X, PolyX, BinaryResources.GetDouble(3))
            Array_Copy(Surcharge.Y, PolyY, BinaryResources.GetDouble(3))
            TransformCoordinatesXref(PolyX, PolyY, PointX(0), PointY(0), AngleRad * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), True)
            FindMaxMinOfArray(PolyX, Xmax, Xmin)
            FindMaxMinOfArray(PolyY, Ymax, Ymin)
            ' NX is not rounded, so DX comes out equal to ElementSize whenever NX reaches
            ' MinDivisions. Example: a box 12 wide with ElementSize 1 gives NX 12 and DX 1. A box
            ' 3 wide with MinDivisions 5 gives NX 3, which is raised to 5, and DX 0.6.
            NX = (Xmax - Xmin) / ElementSize
            DX = (Xmax - Xmin) / NX
            If NX < MinDivisions Then
                NX = MinDivisions
                DX = (Xmax - Xmin) / NX
            End If
            NY = (Ymax - Ymin) / ElementSize
            DY = (Ymax - Ymin) / NY
            If NY < MinDivisions Then
                NY = MinDivisions
                DY = (Ymax - Ymin) / NY
            End If
            ' Pressure times cell area turns each cell into an equivalent point load. Example: DX
            ' and DY of 0.6 with a stage pressure of 10 give 3.6 per cell.
            PointLoad = DX * DY * Surcharge.LoadValues(Stage)
            PointCount = PointX.GetUpperBound(0)
            ' Cell centres run across the box in DX steps, starting and ending inset from the
            ' edges by DX divided by a shared constant.
            For Xc = Xmin + DX / BinaryResources.GetDouble(11) To Xmax - DX / BinaryResources.GetDouble(11) Step DX
                Try
                    ' The crossings of the vertical line at Xc with the polygon bound the Y spans
                    ' inside it; an error here just skips the column.
                    Found = Inter_ClosedPath_MultiYatX(PolyX, PolyY, Crossings, Xc, True, True)
                Catch ex As Exception
                    Found = False
                End Try
                If Found Then
                    Try
                        CrossCount = Crossings.GetUpperBound(0)
                    Catch ex As Exception
                        CrossCount = -1
                    End Try
                    ' Fewer than two crossings means no span to fill in this column.
                    If CrossCount >= 1 Then
                        ' Crossings are consumed as pairs (k, k+1), each pair treated as the two
                        ' ends of one span inside the polygon.
                        For k = 0 To CrossCount Step 2
                            ' The step is negative, so VB runs this loop only while Yc is at or
                            ' above the end value. A span is therefore filled only when
                            ' Crossings(k) lies above Crossings(k+1) by at least the two insets.
                            For Yc = Crossings(k) - DY / BinaryResources.GetDouble(11) To Crossings(k + 1) + DY / BinaryResources.GetDouble(11) Step -DY
                                HitCount += 1
                                For n = 0 To PointCount
                                    Try
                                        Stress = 0
                                        ' The offsets of point n from the first target point,
                                        ' scaled by the cosine and sine of AngleRad, are passed as
                                        ' the point's position, so point 0 always sits at offset
                                        ' zero.
                                        OffsetX = (PointX(n) - PointX(0)) * Math.Cos(AngleRad)
                                        OffsetY = (PointY(n) - PointY(0)) * Math.Sin(AngleRad)
                                        ' PointParam(n) is passed through per point, and a failing
                                        ' evaluation counts as zero stress for that cell and
                                        ' point.
                                        Stress = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sx_3D(PointLoad, Xc, Yc, Surcharge.Z(Stage), OffsetX, OffsetY, PointZ(n), PointParam(n), 0)
                                    Catch ex As Exception
                                        Stress = 0
                                    End Try
                                    ' Accumulates, so one Result can collect the stress from every
                                    ' cell and from several surcharges. Factor carries the load
                                    ' factor.
                                    Result(n) += Stress * Factor
                                Next n
                            Next Yc
                        Next k
                    End If
                End If
            Next Xc
        End If
    End Sub

    ''' <summary>
    ''' Vertical-stress counterpart of the horizontal routine, using the stored polygon
    ''' untransformed and the points' own X and Y. A target point at the surcharge elevation gets
    ''' the stage pressure directly from the cell containing it, in place of a Boussinesq value.
    ''' </summary>
    Public Sub CALC_UniformAreaSurchargeQz(ByRef SggN As Integer, ByRef Result() As Double, ByRef PointX() As Double, ByRef PointY() As Double, ByRef PointZ() As Double, ByRef PointParam() As Double, ByRef Surcharge As UniformSurcharge, ByRef ElementSize As Double, ByRef MinDivisions As Double, ByRef Factor As Double)
        Dim DX, DY, NX, NY, PointLoad, Xmin, Xmax, Ymin, Ymax, Stress As Double
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Dim Crossings() As Double
        Dim Xc, Yc As Double
        Dim k, PointCount, CrossCount, n, HitCount As Integer
        Dim Found As Boolean
        If Math.Abs(Region_Area(Surcharge.X, Surcharge.Y, True)) <> 0 Then
            FindMaxMinOfArray(Surcharge.X, Xmax, Xmin)
            FindMaxMinOfArray(Surcharge.Y, Ymax, Ymin)
            NX = (Xmax - Xmin) / ElementSize
            DX = (Xmax - Xmin) / NX
            If NX < MinDivisions Then
                NX = MinDivisions
                DX = (Xmax - Xmin) / NX
            End If
            NY = (Ymax - Ymin) / ElementSize
            DY = (Ymax - Ymin) / NY
            If NY < MinDivisions Then
                NY = MinDivisions
                DY = (Ymax - Ymin) / NY
            End If
            PointLoad = DX * DY * Surcharge.LoadValues(Stage)
            PointCount = PointX.GetUpperBound(0)
            For Xc = Xmin + DX / BinaryResources.GetDouble(11) To Xmax - DX / BinaryResources.GetDouble(11) Step DX
                Try
                    Found = Inter_ClosedPath_MultiYatX(Surcharge.X, Surcharge.Y, Crossings, Xc, True, True)
                Catch ex As Exception
                    Found = False
                End Try
                If Found Then
                    Try
                        CrossCount = Crossings.GetUpperBound(0)
                    Catch ex As Exception
                        CrossCount = -1
                    End Try
                    If CrossCount >= 1 Then
                        For k = 0 To CrossCount Step 2
                            For Yc = Crossings(k) - DY / BinaryResources.GetDouble(11) To Crossings(k + 1) + DY / BinaryResources.GetDouble(11) Step -DY
                                HitCount += 1
                                For n = 0 To PointCount
                                    Stress = 0
                                    ' Elevations are compared for exact equality, so a point a
                                    ' rounding error away from the surcharge plane takes the
                                    ' Boussinesq branch instead.
                                    If PointZ(n) = Surcharge.Z(Stage) Then
                                        ' The Y test is half-open, above the lower bound and up to
                                        ' the upper bound, while the X test includes both bounds.
                                        If (PointY(n) <= Yc + DY / BinaryResources.GetDouble(11) And PointY(n) > Yc - DY / BinaryResources.GetDouble(11)) AndAlso (PointX(n) >= Xc - DX / BinaryResources.GetDouble(11) And PointX(n) <= Xc + DX / BinaryResources.GetDouble(11)) Then
                                            Stress = Surcharge.LoadValues(Stage)
                                        End If
                                    Else
                                        Try
                                            ' Unlike the horizontal routine, this passes the
                                            ' point's own X and Y, not offsets.
                                            Stress = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sz_3D(PointLoad, Xc, Yc, Surcharge.Z(Stage), PointX(n), PointY(n), PointZ(n), PointParam(n), 0)
                                        Catch ex As Exception
                                            Stress = 0
                                        End Try
                                    End If
                                    Result(n) += Stress * Factor
                                Next n
                            Next Yc
                        Next k
                    End If
                End If
            Next Xc
        End If
    End Sub

    ''' <summary>
    ''' Same calculation as the vertical routine over a two-dimensional grid of target points. Both
    ''' loops take their limits from PointX, so PointY, PointZ, PointParam and Result must have at
    ''' least PointX's bounds in both dimensions.
    ''' </summary>
    Public Sub CALC_UniformAreaSurchargeQzArray(ByRef SggN As Integer, ByRef Result(,) As Double, ByRef PointX(,) As Double, ByRef PointY(,) As Double, ByRef PointZ(,) As Double, ByRef PointParam(,) As Double, ByRef Surcharge As UniformSurcharge, ByRef ElementSize As Double, ByRef MinDivisions As Double, ByRef Factor As Double)
        Dim DX, DY, NX, NY, PointLoad, Xmin, Xmax, Ymin, Ymax, Stress As Double
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Dim Crossings() As Double
        Dim Xc, Yc As Double
        Dim k, RowCount, CrossCount, n, m, ColCount, HitCount As Integer
        Dim Found As Boolean
        If Math.Abs(Region_Area(Surcharge.X, Surcharge.Y, True)) <> 0 Then
            FindMaxMinOfArray(Surcharge.X, Xmax, Xmin)
            FindMaxMinOfArray(Surcharge.Y, Ymax, Ymin)
            NX = (Xmax - Xmin) / ElementSize
            DX = (Xmax - Xmin) / NX
            If NX < MinDivisions Then
                NX = MinDivisions
                DX = (Xmax - Xmin) / NX
            End If
            NY = (Ymax - Ymin) / ElementSize
            DY = (Ymax - Ymin) / NY
            If NY < MinDivisions Then
                NY = MinDivisions
                DY = (Ymax - Ymin) / NY
            End If
            PointLoad = DX * DY * Surcharge.LoadValues(Stage)
            ' Row and column limits come from PointX alone.
            RowCount = PointX.GetUpperBound(0)
            ColCount = PointX.GetUpperBound(1)
            For Xc = Xmin + DX / BinaryResources.GetDouble(11) To Xmax - DX / BinaryResources.GetDouble(11) Step DX
                Try
                    Found = Inter_ClosedPath_MultiYatX(Surcharge.X, Surcharge.Y, Crossings, Xc, True, True)
                Catch ex As Exception
                    Found = False
                End Try
                If Found Then
                    Try
                        CrossCount = Crossings.GetUpperBound(0)
                    Catch ex As Exception
                        CrossCount = -1
                    End Try
                    If CrossCount >= 1 Then
                        For k = 0 To CrossCount Step 2
                            For Yc = Crossings(k) - DY / BinaryResources.GetDouble(11) To Crossings(k + 1) + DY / BinaryResources.GetDouble(11) Step -DY
                                HitCount += 1
                                For n = 0 To RowCount
                                    For m = 0 To ColCount
                                        Stress = 0
                                        If PointZ(n, m) = Surcharge.Z(Stage) Then
                                            If (PointY(n, m) <= Yc + DY / BinaryResources.GetDouble(11) And PointY(n, m) > Yc - DY / BinaryResources.GetDouble(11)) AndAlso (PointX(n, m) >= Xc - DX / BinaryResources.GetDouble(11) And PointX(n, m) <= Xc + DX / BinaryResources.GetDouble(11)) Then
                                                Stress = Surcharge.LoadValues(Stage)
                                            End If
                                        Else
                                            Try
                                                Stress = SoilSpringSetup.MseCalculator.Point_Load_Boussinesq_Sz_3D(PointLoad, Xc, Yc, Surcharge.Z(Stage), PointX(n, m), PointY(n, m), PointZ(n, m), PointParam(n, m), 0)
                                            Catch ex As Exception
                                                Stress = 0
                                            End Try
                                        End If
                                        Result(n, m) += Stress * Factor
                                    Next m
                                Next n
                            Next Yc
                        Next k
                    End If
                End If
            Next Xc
        End If
    End Sub

    ''' <summary>
    ''' Draws one surcharge polygon in plan with a hatched fill in its colour and a red outline,
    ''' labelled with its name and stage pressure near its first vertex. An inactive stage switches
    ''' the fill and outline to light gray and the label brush to a pale colour.
    ''' </summary>
    Public Sub UniformSurcharge_DrawPlan(ByRef Gr As System.Drawing.Graphics, ByRef Surcharge As UniformSurcharge, ByRef SggN As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByRef Xstart As Integer, ByRef Ytop As Integer, ByRef ScaleX As Double, ByRef ScaleY As Double, ByRef ScaleLoad As Double, ByRef MyUnits As ProjectInfoHelper.ProjectInfo2)
        Dim MyBrush As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, Surcharge.MyColor, System.Drawing.Color.Empty)
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim i, Stage As Integer
        Dim UpperIndex As Integer = Surcharge.X.GetUpperBound(0)
        Dim ListOfXs(UpperIndex), ListOfys(UpperIndex) As Integer
        Dim myString As String
        Dim myFont5 As New System.Drawing.Font(TextDecoder.Decode("", 57851), BinaryResources.GetFloat(5), System.Drawing.FontStyle.Bold)
        Dim SolBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Stage = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        ' Activity is read at the clamped stage, so stages past the last stored one show the last
        ' stage's state.
        If Surcharge.IsActive(Stage) = False Then
            MyBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, System.Drawing.Color.LightGray, System.Drawing.Color.Empty)
            SolBrush.Color = System.Drawing.Color.Black
            MyPen.Color = System.Drawing.Color.LightGray
            SolBrush.Color = System.Drawing.Color.BlanchedAlmond
        End If
        Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
        For i = 0 To UpperIndex
            ' Plan-to-screen mapping: x grows right from DXs.Xmin, and y is flipped so larger plan
            ' Y sits higher on screen. Example: Xstart 50, Xmin 0, XScale 10 and X 3 give 80; Ytop
            ' 5, Ymax 20, YScale 10 and Y 15 give 55. Assigning to Integer rounds to the nearest
            ' pixel, ties to even.
            ListOfXs(i) = Xstart + (Surcharge.X(i) - DXs.Xmin) * DXs.XScale
            ListOfys(i) = Ytop + (DXs.Ymax - Surcharge.Y(i)) * DXs.YScale
        Next i
        For i = 0 To UpperIndex - 1
            myPath.AddLine(ListOfXs(i), ListOfys(i), ListOfXs(i + 1), ListOfys(i + 1))
        Next i
        ' Closing edge from the last vertex back to the first; the stored polygon does not repeat
        ' its first vertex.
        myPath.AddLine(ListOfXs(UpperIndex), ListOfys(UpperIndex), ListOfXs(0), ListOfys(0))
        Gr.FillPath(MyBrush, myPath)
        Gr.DrawPath(MyPen, myPath)
        Dim X_position As Integer = BinaryResources.GetDouble(17) * (ListOfXs(0) + ListOfXs(1)) - BinaryResources.GetDouble(359)
        ' The pressure is rounded to two decimals for the label.
        myString = Surcharge.Name & TextDecoder.Decode("", 62636) & CStr(Math.Round(Surcharge.LoadValues(Stage), 2)) & TextDecoder.Decode("", 58758) & MyUnits.Grade
        Gr.DrawString(myString, myFont5, SolBrush, ListOfXs(0) - BinaryResources.GetInt(42), ListOfys(0))
    End Sub

    ''' <summary>
    ''' Draws the surcharge as cut by a section line: finds where the line crosses the polygon, then
    ''' draws a pressure block above the surcharge elevation between each pair of crossings. Returns
    ''' True when no crossings could be found, and False otherwise, including when the block falls
    ''' outside the plotted range and nothing is drawn.
    ''' </summary>
    Public Function UniformSurcharge_Draw(ByRef SggN As Integer, ByRef Gr As System.Drawing.Graphics, ByRef Surcharge As UniformSurcharge, ByRef Ysection As Double, ByVal Xstart As Integer, ByVal Ytop As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByVal MyUnits As ProjectInfoHelper.ProjectInfo2, ByVal PressureScale As Double, ByRef MyFont As System.Drawing.Font, ByRef Slope0rad As Double, ByRef x0 As Double, Optional ShowValues As Boolean = True) As Boolean
        Dim IntersectOK As Boolean
        Dim Ylist() As Double
        Dim i, Count, X1, X2, Yline, Ytop2, Xp As Integer
        Dim Scale As Double = PressureScale
        Dim LeaderSize As Integer = BinaryResources.GetInt(19)
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
        Dim Kx As Double = DXs.XScale
        Dim Ky As Double = DXs.YScale
        Dim SignX, SignY As Integer
        Dim RefX, RefY, Height As Double
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Dim TempX(), TempY() As Double
        Dim ValueText As String
        Try
            Count = Surcharge.X.GetUpperBound(0)
            ' Copies the polygon with its first vertex repeated at the end, giving an explicitly
            ' closed path for the horizontal-section crossing search.
            ReDim TempX(Count + 1)
            ReDim TempY(Count + 1)
            For i = 0 To Count
                TempX(i) = Surcharge.X(i)
                TempY(i) = Surcharge.Y(i)
            Next i
            TempX(Count + 1) = Surcharge.X(0)
            TempY(Count + 1) = Surcharge.Y(0)
            ' A sloped section line is handled by polyline intersection, while a zero slope uses
            ' the crossing search at Y = Ysection.
            If Slope0rad <> 0 Then
                ' A long line through (x0, Ysection) along the slope, reaching a shared constant
                ' distance each way; polygon parts beyond its ends are not found.
                Dim SlopedLine As New HelixPile.ObbeNia.slineType(x0 - BinaryResources.GetDouble(236) * Math.Cos(Slope0rad), Ysection - BinaryResources.GetDouble(236) * Math.Sin(Slope0rad), x0 + BinaryResources.GetDouble(236) * Math.Cos(Slope0rad), Ysection + BinaryResources.GetDouble(236) * Math.Sin(Slope0rad), TextDecoder.Decode("", 60607), TextDecoder.Decode("", 57419))
                Dim Line_List As New List(Of HelixPile.ObbeNia.slineType)
                Dim polyLine As New HelixPile.ObbeNia.sPolylineType
                ' Only the original vertices are added; closed = True supplies the closing edge.
                For i = 0 To Count
                    Dim Vertex As New HelixPile.ObbeNia.sVertexType(TempX(i), TempY(i), 0)
                    Call polyLine.addVertex(Vertex)
                Next i
                polyLine.closed = True
                Dim intList As List(Of HelixPile.ObbeNia.sVertexType) = polyLine.calcIntersectPointsWithLine(SlopedLine)
                If intList Is Nothing Then
                    UniformSurcharge_Draw = True : Exit Function
                End If
                If intList.Count = 0 Then
                    UniformSurcharge_Draw = True : Exit Function
                End If
                ReDim Ylist(intList.Count - 1)
                For i = 0 To intList.Count - 1
                    ' Each intersection is rotated about (x0, Ysection) by the slope so that its X
                    ' becomes a position along the section; its Y is not used.
                    intList(i).Move(-x0, -Ysection, 0)
                    intList(i).rotateRad(Slope0rad)
                    intList(i).Move(x0, Ysection, 0)
                    Ylist(i) = intList(i).X
                Next i
                ' Only the end values are compared, so a list running from high to low is reversed
                ' to ascending before pairing.
                If Ylist(0) > Ylist(intList.Count - 1) Then
                    Call Array_ReverseOrder(Ylist)
                End If
                IntersectOK = True
            Else
                ' X and Y are passed swapped, so the crossing search returns the X values where
                ' the horizontal line Y = Ysection meets the polygon.
                IntersectOK = Inter_ClosedPath_MultiYatX(TempY, TempX, Ylist, Ysection, True)
            End If
            If IntersectOK = True Then
                ' Equal first two positions mean the line met a vertex, and one copy is removed so
                ' later entries pair up as span ends. A list with fewer than two entries throws
                ' here; the catch leaves IntersectOK True.
                If Ylist(0) = Ylist(1) Then
                    Call Array_RemoveItem(Ylist, 0)
                End If
            End If
        Catch ex As Exception
        End Try
        If IntersectOK = False Then
            UniformSurcharge_Draw = True
        Else
            ' Draws only when there are at least two positions and the surcharge elevation lies in
            ' the plotted range, from Ymin inclusive to Ymax exclusive.
            If Ylist.GetUpperBound(0) >= 1 AndAlso Not (Surcharge.Z(Stage) >= DXs.Ymax Or Surcharge.Z(Stage) < DXs.Ymin) Then
                Count = Ylist.GetUpperBound(0)
                ' Only the first and last positions are tested: the block is skipped when both lie
                ' at or left of Xmin, or both at or right of Xmax.
                If Not (Ylist(0) <= DXs.Xmin And Ylist(Count) <= DXs.Xmin) AndAlso Not (Ylist(0) >= DXs.Xmax And Ylist(Count) >= DXs.Xmax) Then
                    ' A reversed axis measures from Xmax with a negated sign. Example with Xstart
                    ' 40, Kx 20 and position 2.5: a normal axis with Xmin 0 gives 90, and a
                    ' reversed axis with Xmax 10 gives 40 + (2.5 − 10) × −1 × 20 = 190.
                    If DXs.ReverseXAxis = False Then
                        SignX = 1
                        RefX = DXs.Xmin
                    Else
                        SignX = -1
                        RefX = DXs.Xmax
                    End If
                    ' DrawCurve picks the vertical reference: Ymin with a positive sign, or Ymax
                    ' with a negative sign.
                    If DXs.DrawCurve = False Then
                        SignY = 1
                        RefY = DXs.Ymin
                    Else
                        SignY = -1
                        RefY = DXs.Ymax
                    End If
                    MyPen.Width = BinaryResources.GetFloat(0)
                    X1 = Xstart + (Ylist(0) - RefX) * SignX * Kx
                    Yline = Ytop + (Surcharge.Z(Stage) - RefY) * SignY * Ky
                    MyPen.Color = Surcharge.MyColor
                    ' Active stages draw solid in the surcharge colour; inactive ones draw thin
                    ' dashed lines in dim gray.
                    If Surcharge.IsActive(Stage) Then
                        MyPen.Color = Surcharge.MyColor
                        MyPen.Width = BinaryResources.GetFloat(2)
                        MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                        MyBrush.Color = System.Drawing.Color.DimGray
                    Else
                        MyPen.Color = System.Drawing.Color.DimGray
                        MyPen.Width = BinaryResources.GetFloat(0)
                        MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                    End If
                    ValueText = CStr(Math.Round(Surcharge.LoadValues(Stage), 3))
                    If ShowValues = False Then
                        ValueText = TextDecoder.Decode("", 57669)
                    End If
                    ' Block height in pixels is the rounded stage pressure times PressureScale,
                    ' and the top edge sits that far above the base line.
                    Height = Math.Round(Surcharge.LoadValues(Stage), 3) * Scale
                    Ytop2 = Yline - Height
                    ' Positions are taken in pairs (i, i+1), one filled span per pair, each drawn
                    ' with leaders at both ends plus its top and base lines.
                    For i = 0 To Ylist.GetUpperBound(0) Step 2
                        X1 = Xstart + (Ylist(i) - RefX) * SignX * Kx
                        X2 = Xstart + (Ylist(i + 1) - RefX) * SignX * Kx
                        GraphDrawing2.DrawLeader(Gr, X1, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, ValueText, MyPen, MyFont)
                        GraphDrawing2.DrawLeader(Gr, X2, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, ValueText, MyPen, MyFont)
                        ' Spans wider than the leader spacing get extra leaders at that spacing,
                        ' counted from the left end.
                        If Math.Abs(X2 - X1) > BinaryResources.GetInt(54) Then
                            For Xp = Math.Min(X1, X2) To Math.Max(X1, X2) Step BinaryResources.GetInt(54)
                                GraphDrawing2.DrawLeader(Gr, Xp, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, ValueText, MyPen, MyFont)
                            Next Xp
                        End If
                        Gr.DrawLine(MyPen, X1, Ytop2, X2, Ytop2)
                        Gr.DrawLine(MyPen, X1, Yline, X2, Yline)
                    Next i
                End If
            End If
            UniformSurcharge_Draw = False
        End If
    End Function

    ''' <summary>
    ''' Draws the same pressure block as UniformSurcharge_Draw, but between two given positions
    ''' instead of section crossings, and always labels the leaders with the value rounded to three
    ''' decimals. With Xlist fixed at two entries, the count check reduces to the elevation range
    ''' test and the loop draws one span.
    ''' </summary>
    Public Sub UniformSurcharge_Draw_SpecifiedX1X2(ByRef SggN As Integer, ByRef Gr As System.Drawing.Graphics, ByRef Surcharge As UniformSurcharge, ByRef Ysection As Double, ByVal Xstart As Integer, ByVal Ytop As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByVal MyUnits As ProjectInfoHelper.ProjectInfo2, ByVal PressureScale As Double, ByRef MyFont As System.Drawing.Font, ByRef Xfirst As Double, ByRef Xsecond As Double)
        Dim i, Count, X1, X2, Yline, Ytop2, Xp As Integer
        Dim Scale As Double = PressureScale
        Dim LeaderSize As Integer = BinaryResources.GetInt(19)
        Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.DimGray)
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red)
        Dim Kx As Double = DXs.XScale
        Dim Ky As Double = DXs.YScale
        Dim SignX, SignY As Integer
        Dim RefX, RefY, LoadValue, Height As Double
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Dim Xlist(1) As Double
        Xlist(0) = Xfirst
        Xlist(1) = Xsecond
        If Xlist.GetUpperBound(0) >= 1 AndAlso Not (Surcharge.Z(Stage) >= DXs.Ymax Or Surcharge.Z(Stage) < DXs.Ymin) Then
            Count = Xlist.GetUpperBound(0)
            If Not (Xlist(0) <= DXs.Xmin And Xlist(Count) <= DXs.Xmin) AndAlso Not (Xlist(0) >= DXs.Xmax And Xlist(Count) >= DXs.Xmax) Then
                If DXs.ReverseXAxis = False Then
                    SignX = 1
                    RefX = DXs.Xmin
                Else
                    SignX = -1
                    RefX = DXs.Xmax
                End If
                If DXs.DrawCurve = False Then
                    SignY = 1
                    RefY = DXs.Ymin
                Else
                    SignY = -1
                    RefY = DXs.Ymax
                End If
                MyPen.Width = BinaryResources.GetFloat(0)
                X1 = Xstart + (Xlist(0) - RefX) * SignX * Kx
                Yline = Ytop + (Surcharge.Z(Stage) - RefY) * SignY * Ky
                MyPen.Color = Surcharge.MyColor
                If Surcharge.IsActive(Stage) Then
                    MyPen.Color = Surcharge.MyColor
                    MyPen.Width = BinaryResources.GetFloat(2)
                    MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                    MyBrush.Color = System.Drawing.Color.DimGray
                Else
                    MyPen.Color = System.Drawing.Color.DimGray
                    MyPen.Width = BinaryResources.GetFloat(0)
                    MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                End If
                LoadValue = Math.Round(Surcharge.LoadValues(Stage), 3)
                Height = Math.Round(Surcharge.LoadValues(Stage), 3) * Scale
                Ytop2 = Yline - Height
                For i = 0 To Xlist.GetUpperBound(0) Step 2
                    X1 = Xstart + (Xlist(i) - RefX) * SignX * Kx
                    X2 = Xstart + (Xlist(i + 1) - RefX) * SignX * Kx
                    GraphDrawing2.DrawLeader(Gr, X1, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, CStr(LoadValue), MyPen, MyFont)
                    GraphDrawing2.DrawLeader(Gr, X2, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, CStr(LoadValue), MyPen, MyFont)
                    If Math.Abs(X2 - X1) > BinaryResources.GetInt(54) Then
                        For Xp = Math.Min(X1, X2) To Math.Max(X1, X2) Step BinaryResources.GetInt(54)
                            GraphDrawing2.DrawLeader(Gr, Xp, Yline, Height, BinaryResources.GetDouble(12), LeaderSize, 0, CStr(LoadValue), MyPen, MyFont)
                        Next Xp
                    End If
                    Gr.DrawLine(MyPen, X1, Ytop2, X2, Ytop2)
                    Gr.DrawLine(MyPen, X1, Yline, X2, Yline)
                Next i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds this surcharge's lateral pressures to one wall for stage SggN. It acts only on a
    ''' surcharge whose Windex equals WallIndex or is -1, and only when its clamped stage is active.
    ''' Targets are the wall nodes from the top elevation down. Each node gets two horizontal
    ''' stresses, one with PressureAu and one with PressureAv as the per-point parameter, added into
    ''' SurchargeK and SurchargeL.
    ''' </summary>
    Public Sub UniformSurcharge_PlaceToWall(ByRef SggN As Integer, ByRef Surcharge As UniformSurcharge, ByRef SOIL As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.WallSolver, ByRef WallIndex As Integer, ByRef UnitsIndex As Integer, ByRef Codes As SoilCodeDefaults.SoilCodeSet, ByRef CodeIndex As Integer, ByRef LoadCase As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef CaseIndex As Integer, ByRef CaseName As String, ByRef IsFavorable As Boolean, ByRef FactorValue As Double, ByRef Project As CountryLookup.ProjectModel)
        ' Windex -1 applies the surcharge to every wall.
        If WallIndex = Surcharge.Windex Or Surcharge.Windex = -1 Then
            Dim i, Count, Index As Integer
            Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
            If Surcharge.IsActive(Stage) Then
                Dim Side As Integer
                Dim Qx(), Qy(), Xw(), Yw(), Zw(), Px(), Py() As Double
                ' Loading starts at whichever is lower, the ground surface at the wall or the
                ' surcharge plane. Ztop2 equals Ztop, so both sides start at the same node.
                Dim Ztop As Double = Math.Min(SurfaceCalculations.Y_SurfaceNoWalls(Wall.XCoordinate(), SOIL), Surcharge.Z(Stage))
                Dim Ztop2 As Double = Ztop
                Dim StartIndex As Integer
                Dim LoadFactor As Double = BinaryResources.GetDouble(9)
                LoadFactor = FootingLoadFactors.LoadFactor_UniformAreaSurcharge(Stage, Surcharge, LoadCase, Section, SOIL, Codes, CodeIndex, CaseName, CaseIndex, IsFavorable, FactorValue)
                ' The code-based factor is further scaled by the stage settings' elastic load
                ' multiplier.
                LoadFactor *= SOIL.mElasticLoads
                Dim MeshSize As Double = BinaryResources.GetDouble(9)
                Dim MinDivisions As Integer = 5
                If UnitsIndex >= 2 Then
                    ' For UnitsIndex 2 or more, the mesh size is a shared base length scaled by
                    ' the ratio of the length factor of table entry 1 to that of the current
                    ' units.
                    MeshSize = BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(UnitsIndex - 1).L
                End If
                Dim FirstX(0) As Double
                FirstX(0) = Surcharge.X(0)
                Dim FirstY(0) As Double
                FirstY(0) = Surcharge.Y(0)
                Dim WallX As Double = Wall.RES.x
                Dim WallY As Double = Wall.RES.y
                Dim CenterX, CenterY, Angle As Double
                ' When RES.ntf is non-zero, the first vertex is passed through Rotate_Coordinates
                ' about the wall position by minus the section angle before the side test.
                If Wall.RES.ntf <> 0 Then
                    CenterX = Wall.XCoordinate()
                    CenterY = Wall.YCoordinate()
                    Angle = -ToRadians(Section.AngleFromY)
                    Rotate_Coordinates(FirstX(0), FirstY(0), CenterX, CenterY, Angle)
                End If
                Try
                    ' Only the first vertex decides the side: at or left of the wall x gives Side
                    ' −1, and right of it gives Side 1.
                    If FirstX(0) <= Wall.RES.x Then
                        StartIndex = Wall.Find_iAtEL(Ztop)
                        Side = -1
                    Else
                        StartIndex = Wall.Find_iAtEL(Ztop2)
                        Side = 1
                    End If
                    ' A start node at or past the last row of SurchargeK leaves nothing to load.
                    If StartIndex >= Wall.SurchargeK.GetUpperBound(0) Then
                        Exit Sub
                    End If
                    ' Example: 40 rows (upper bound 39) and a start node of 12 give Count 27, so
                    ' nodes 12 through 39 are loaded.
                    Count = Wall.SurchargeK.GetUpperBound(0) - StartIndex
                    ReDim Qx(Count)
                    ReDim Qy(Count)
                    ReDim Px(Count)
                    ReDim Py(Count)
                    ReDim Zw(Count)
                    ReDim Xw(Count)
                    ReDim Yw(Count)
                    ' Every target point sits at the wall's plan position and differs only in
                    ' elevation.
                    For i = 0 To Count
                        Index = i + StartIndex
                        Zw(i) = Wall.RES.EL(Index)
                        Xw(i) = WallX
                        Yw(i) = WallY
                        Px(i) = Wall.PressureAu(Index)
                        Py(i) = Wall.PressureAv(Index)
                    Next i
                    ' Qx and Qy are freshly sized and zero, so after these calls they hold this
                    ' surcharge's contribution alone.
                    CALC_UniformAreaSurchargeQx(Stage, Qx, Xw, Yw, Zw, Px, Surcharge, MeshSize, MinDivisions, LoadFactor, ToRadians(Section.AngleFromY))
                    CALC_UniformAreaSurchargeQx(Stage, Qy, Xw, Yw, Zw, Py, Surcharge, MeshSize, MinDivisions, LoadFactor, ToRadians(Section.AngleFromY))
                    For i = 0 To Count
                        Index = i + StartIndex
                        ' Negative stresses are dropped, then the sign is set by side: Side −1
                        ' keeps the value positive and Side 1 negates it. Example: on Side 1, 3.2
                        ' becomes −3.2 and −0.5 becomes 0.
                        Select Case Side
                            Case -1
                                Qx(i) = Math.Max(Qx(i), 0)
                                Qy(i) = Math.Max(Qy(i), 0)
                            Case 1
                                Qx(i) = -Math.Max(Qx(i), 0)
                                Qy(i) = -Math.Max(Qy(i), 0)
                        End Select
                        ' The column is SggN, the requested stage, not the clamped one. An
                        ' exception part way through leaves the rows already added in place.
                        Wall.SurchargeK(Index, SggN) += Qx(i)
                        Wall.SurchargeL(Index, SggN) += Qy(i)
                    Next i
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Variant of PlaceToWall for a building. It takes the load factor from the caller (ByVal, so
    ''' the elastic multiplier scaling stays local) and applies no wall-index filter. It picks the
    ''' target face by side: the wall x for Side −1, or the building's X plus its wall width for
    ''' Side 1.
    ''' </summary>
    Public Sub UniformSurcharge_PlaceToWallBLDG(ByRef SggN As Integer, ByRef Surcharge As UniformSurcharge, ByRef SOIL As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.WallSolver, ByRef UnitsIndex As Integer, ByVal LoadFactor As Double, ByRef Building As WallAnalysis.RetainingWall, ByRef AngleDeg As Double)
        Dim StartIndex As Integer
        Dim i, Count, Index As Integer
        Dim Stage As Integer = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        If Surcharge.IsActive(Stage) Then
            Dim Side As Integer
            Dim Qx(), Qy(), Xw(), Yw(), Zw(), Px(), Py() As Double
            Dim Ztop As Double = Math.Min(SurfaceCalculations.Y_SurfaceNoWalls(Wall.RES.x, SOIL), Surcharge.Z(Stage))
            Dim Ztop2 As Double = Ztop
            LoadFactor *= SOIL.mElasticLoads
            Dim WallX As Double
            Dim MeshSize As Double = BinaryResources.GetDouble(9)
            Dim MinDivisions As Integer = 5
            If UnitsIndex >= 2 Then
                MeshSize = BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(UnitsIndex - 1).L
            End If
            Try
                Dim FirstX As Double = Surcharge.X(0)
                Dim AngleRad As Double
                Dim TempX(), TempY() As Double
                ' With a non-zero angle, only the first vertex is transformed, with the building's
                ' X and Y as reference, and only its X is used for the side test.
                If AngleDeg <> 0 Then
                    ReDim TempX(0)
                    ReDim TempY(0)
                    TempX(0) = Surcharge.X(0)
                    TempY(0) = Surcharge.Y(0)
                    TransformCoordinatesXref(TempX, TempY, Building.X, Building.Y, AngleDeg, False)
                    FirstX = TempX(0)
                End If
                If StartIndex >= Wall.SurchargeK.GetUpperBound(0) Then
                    Exit Sub
                End If
                If FirstX <= Wall.RES.x Then
                    StartIndex = Wall.Find_iAtEL(Ztop)
                    WallX = Wall.RES.x
                    Side = -1
                Else
                    StartIndex = Wall.Find_iAtEL(Ztop2)
                    WallX = Building.X + Building.WallWidth()
                    Side = 1
                End If
                ' The same angle, in radians, goes to the stress routine for its polygon
                ' transform.
                AngleRad = ToRadians(AngleDeg)
                Count = Wall.SurchargeK.GetUpperBound(0) - StartIndex
                ReDim Qx(Count)
                ReDim Qy(Count)
                ReDim Px(Count)
                ReDim Py(Count)
                ReDim Zw(Count)
                ReDim Xw(Count)
                ReDim Yw(Count)
                For i = 0 To Count
                    Index = i + StartIndex
                    Zw(i) = Wall.RES.EL(Index)
                    Xw(i) = WallX
                    Yw(i) = Wall.RES.y
                    Px(i) = Wall.PressureAu(Index)
                    Py(i) = Wall.PressureAv(Index)
                Next i
                CALC_UniformAreaSurchargeQx(Stage, Qx, Xw, Yw, Zw, Px, Surcharge, MeshSize, MinDivisions, LoadFactor, AngleRad)
                CALC_UniformAreaSurchargeQx(Stage, Qy, Xw, Yw, Zw, Py, Surcharge, MeshSize, MinDivisions, LoadFactor, AngleRad)
                For i = 0 To Count
                    Index = i + StartIndex
                    Select Case Side
                        Case -1
                            Qx(i) = Math.Max(Qx(i), 0)
                            Qy(i) = Math.Max(Qy(i), 0)
                        Case 1
                            Qx(i) = -Math.Max(Qx(i), 0)
                            Qy(i) = -Math.Max(Qy(i), 0)
                    End Select
                    Wall.SurchargeK(Index, SggN) += Qx(i)
                    Wall.SurchargeL(Index, SggN) += Qy(i)
                Next i
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hit test: True when (Xc, Yc) lies inside the surcharge polygon in plan and Zc lies within a
    ''' tolerance of the clamped stage's elevation. The tolerance starts as a shared constant, takes
    ''' another constant for UnitsIndex 2, and for higher indexes is scaled by the ratio of length
    ''' factors.
    ''' </summary>
    Public Function Detect_UniformSurcharge_AtXYZ(ByRef Surcharge As UniformSurcharge, ByVal SggN As Integer, ByVal Xc As Double, ByVal Zc As Double, ByRef Yc As Double, ByRef UnitsIndex As Integer) As Boolean
        Dim CrossCount As Integer
        Dim Crossings() As Double
        Dim i, Stage As Integer
        Dim Tolerance As Double = BinaryResources.GetDouble(9)
        If UnitsIndex = 2 Then
            Tolerance = BinaryResources.GetDouble(5)
        ElseIf UnitsIndex > 2 Then
            Tolerance = BinaryResources.GetDouble(5) * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(UnitsIndex - 1).L
        End If
        Dim Found As Boolean = False
        Dim IntersectOK As Boolean
        Try
            ' A surcharge with no stage data throws here and reports no hit.
            Stage = Math.Min(SggN, Surcharge.IsActive.GetUpperBound(0))
        Catch ex As Exception
            Return Found
        End Try
        ' Example: elevation 10 with tolerance 0.5 accepts Zc from 9.5 to 10.5 inclusive.
        If Zc > Surcharge.Z(Stage) + Tolerance Or Zc < Surcharge.Z(Stage) - Tolerance Then
            Found = False
        Else
            Try
                ' Swapped arrays give the X crossings along the horizontal line at Yc.
                IntersectOK = Inter_ClosedPath_MultiYatX(Surcharge.Y, Surcharge.X, Crossings, Yc, True, True)
            Catch ex As Exception
                IntersectOK = False
            End Try
            If IntersectOK Then
                CrossCount = Crossings.GetUpperBound(0)
                ' A single crossing cannot bound a span, so there is no hit.
                If CrossCount < 1 Then
                    Return Found
                End If
            End If
            Try
                ' Each pair is tested with Min and Max, so the order within a pair does not
                ' matter. Errors in this loop are swallowed and leave the result False.
                For i = 0 To CrossCount Step 2
                    If Xc >= Math.Min(Crossings(i), Crossings(i + 1)) And Xc <= Math.Max(Crossings(i), Crossings(i + 1)) Then
                        Found = True
                        Return Found
                    End If
                Next i
            Catch ex As Exception
            End Try
        End If
        Return Found
    End Function

    ''' <summary>
    ''' Returns the index of the first surcharge in list order that the hit test accepts, so
    ''' overlapping surcharges resolve to the lowest index. Returns −1 for no hit or a Nothing list.
    ''' </summary>
    Public Function Detect_UniformSurcharges(ByRef List() As UniformSurcharge, ByVal SggN As Integer, ByVal Xc As Double, ByVal Zc As Double, ByRef Yc As Double, ByRef UnitsIndex As Integer) As Integer
        Dim FoundIndex As Integer = -1
        Try
            For i As Integer = 0 To List.GetUpperBound(0)
                If Detect_UniformSurcharge_AtXYZ(List(i), SggN, Xc, Zc, Yc, UnitsIndex) Then
                    FoundIndex = i
                    Exit For
                End If
            Next i
        Catch ex As Exception
        End Try
        Return FoundIndex
    End Function

    ''' <summary>
    ''' One uniform area surcharge: a plan polygon plus per-stage activity, elevation and pressure,
    ''' with text and XML storage and plan drawing.
    ''' </summary>
    Public Class UniformSurcharge
        Public Name As String         'The Name of the load
        ''' <summary>
        ''' IsActive sets the stage count: readers clamp the stage to its upper bound and index Z
        ''' and LoadValues with the same stage, so those two must be at least as long.
        ''' </summary>
        Public IsActive() As Boolean 'Array in Stages
        Public Z() As Double 'Array in Stages
        Public LoadValues() As Double  'The Pressure in Z direction
        ''' <summary>
        ''' The first vertex is not repeated; drawing and intersection code add the closing edge. Y
        ''' must have as many entries as X.
        ''' </summary>
        Public X() As Double  'The coordinates of the closed polygon
        Public Y() As Double   'The coordinates of the closed polygon

        ''' <summary>
        ''' Selects F_LP instead of F_LV in ReturnLoadFactorSimpleFE.
        ''' </summary>
        Public IsPerm As Boolean 'Check if this load is permanent 

        Public MyColor As System.Drawing.Color
        ''' <summary>
        ''' In PlaceToWall, −1 applies the surcharge to every wall; any other value must equal the
        ''' wall index.
        ''' </summary>
        Public Windex As Integer 'it will show if it is Placed to wall

        Public Options As PathDetection.PathShape
        Public IsMarked As Boolean


        ''' <summary>
        ''' Builds a square about (X0, Y0) with NoOfBlocks + 1 stages, all at elevation Z0 and
        ''' pressure Q0. Stages from SggN onward are active and earlier stages are inactive.
        ''' </summary>
        Public Sub New(ByVal SggN As Integer, ByVal NoOfBlocks As Double, ByVal X0 As Double, ByVal Y0 As Double, ByVal Z0 As Double, ByVal Q0 As Double, ByVal DX0 As Double, ByVal pName As String)
            MyColor = System.Drawing.Color.Orange
            Name = pName
            ReDim IsActive(CInt(NoOfBlocks))
            ReDim Z(CInt(NoOfBlocks))
            ReDim LoadValues(CInt(NoOfBlocks))


            ReDim Preserve X(3)
            ReDim Preserve Y(3)

            ' Vertices run (X0+a, Y0−a), (X0+a, Y0+a), (X0−a, Y0+a), (X0−a, Y0−a), where a is DX0
            ' times a shared constant.
            X(0) = X0 + DX0 * BinaryResources.GetDouble(17)
            X(1) = X(0)

            X(2) = X0 - DX0 * BinaryResources.GetDouble(17)
            X(3) = X(2)

            Y(0) = Y0 - DX0 * BinaryResources.GetDouble(17)
            Y(1) = Y0 + DX0 * BinaryResources.GetDouble(17)

            Y(2) = Y(1)
            Y(3) = Y(0)

            For i = 0 To CInt(NoOfBlocks)
                Z(i) = Z0
                LoadValues(i) = Q0
            Next i
            ' An SggN above NoOfBlocks leaves every stage inactive, and a negative SggN throws.
            For i = SggN To CInt(NoOfBlocks)
                IsActive(i) = True
            Next i
            IsPerm = False
            MyColor = System.Drawing.Color.Orange
        End Sub
        ''' <summary>
        ''' Same as the first constructor, but each stage takes its elevation from Z0, which must
        ''' hold at least NoOfBlocks + 1 values.
        ''' </summary>
        Public Sub New(ByVal SggN As Integer, ByVal NoOfBlocks As Double, ByVal X0 As Double, ByVal Y0 As Double, ByVal Z0() As Double, ByVal Q0 As Double, ByVal DX0 As Double, ByVal pName As String)
            MyColor = System.Drawing.Color.Orange
            Name = pName
            ReDim IsActive(CInt(NoOfBlocks))
            ReDim Z(CInt(NoOfBlocks))
            ReDim LoadValues(CInt(NoOfBlocks))

            ReDim Preserve X(3)
            ReDim Preserve Y(3)

            X(0) = X0 + DX0 * BinaryResources.GetDouble(17)
            X(1) = X(0)

            X(2) = X0 - DX0 * BinaryResources.GetDouble(17)
            X(3) = X(2)

            Y(0) = Y0 - DX0 * BinaryResources.GetDouble(17)
            Y(1) = Y0 + DX0 * BinaryResources.GetDouble(17)

            Y(2) = Y(1)
            Y(3) = Y(0)

            For i = 0 To CInt(NoOfBlocks)
                Z(i) = Z0(i)
                LoadValues(i) = Q0
            Next i
            For i = SggN To CInt(NoOfBlocks)
                IsActive(i) = True
            Next i
            IsPerm = False
            MyColor = System.Drawing.Color.Orange
        End Sub
        ''' <summary>
        ''' Leaves every array Nothing; ReadXMLarray uses it before ReadXML fills the fields.
        ''' </summary>
        Public Sub New()
            MyColor = System.Drawing.Color.Orange
        End Sub
        ''' <summary>
        ''' Shifts every vertex by (dx, dy); errors such as a Nothing polygon are swallowed.
        ''' </summary>
        Public Sub MoveCoordXY(ByVal dx As Double, ByVal dy As Double)
            Try
                For i = 0 To X.GetUpperBound(0)
                    X(i) += dx
                    Y(i) += dy
                Next

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' With NeedTOChange False only stage SggN moves; with True every stage's elevation moves
        ''' by dz. An out-of-range SggN is swallowed.
        ''' </summary>
        Public Sub MoveZ(ByRef dz As Double, ByRef SggN As Integer, ByRef NeedTOChange As Boolean)
            Try
                If NeedTOChange = False Then
                    Z(SggN) += dz
                Else
                    For i = 0 To Z.GetUpperBound(0)
                        Z(i) += dz
                    Next i
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Copies into an existing object: name, permanence, colour, wall index, the three
        ''' per-stage arrays sized from IsActive, and the polygon. Each array is new, so the two
        ''' objects share none. Options and IsMarked are not copied. A Nothing target throws on the
        ''' first assignment, and nothing is copied.
        ''' </summary>
        Public Sub CopyTo(ByRef U2 As UniformSurcharge)

            Try
                U2.Name = Name 'The Name of the load
                U2.IsPerm = IsPerm 'Check if this load is permanent 
                U2.MyColor = MyColor
                U2.Windex = Me.Windex 'it will show if it is Placed to wall
                Dim UpperIndex As Integer
                UpperIndex = IsActive.GetUpperBound(0)
                ReDim U2.Z(UpperIndex)
                ReDim U2.LoadValues(UpperIndex)
                ReDim U2.IsActive(UpperIndex)
                For i = 0 To UpperIndex
                    U2.IsActive(i) = IsActive(i)
                    U2.Z(i) = Z(i)
                    U2.LoadValues(i) = LoadValues(i)
                Next i
                UpperIndex = X.GetUpperBound(0)
                ReDim U2.X(UpperIndex)
                ReDim U2.Y(UpperIndex)
                For i = 0 To UpperIndex
                    U2.X(i) = X(i)
                    U2.Y(i) = Y(i)
                Next i

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Writes name, permanence and wall index, then the colour as ARGB, then the stage count
        ''' and one IsActive, Z, LoadValues triple per stage, then the vertex count and one X, Y
        ''' pair per vertex. Counts are upper bounds, −1 for a Nothing array. Fields within a group
        ''' are joined by Separator, and each group ends with a terminator text.
        ''' </summary>
        Public Function ToString(ByVal Separator As String) As String
            Dim ReturnStr As String
            ' An empty name is replaced on the object itself, not only in the output.
            If Me.Name = "" Then Me.Name = p.Messg(325)

            ReturnStr = ReturnStr &
               Name & Separator &
               CStr(IsPerm) & Separator &
               CStr(Windex) & TextDecoder.Decode("", 57539)
            ReturnStr = ReturnStr & CStr(MyColor.ToArgb) & TextDecoder.Decode("", 57539)
            Dim i, ElementCount As Integer
            Try
                ElementCount = IsActive.GetUpperBound(0)
            Catch ex As Exception
                ElementCount = -1
            End Try
            ReturnStr = ReturnStr & CStr(ElementCount) & TextDecoder.Decode("", 57539)
            If ElementCount >= 0 Then
                For i = 0 To ElementCount
                    ReturnStr = ReturnStr &
                               CStr(IsActive(i)) & Separator &
                               CStr(Z(i)) & Separator &
                               CStr(LoadValues(i)) & TextDecoder.Decode("", 57539)
                Next i
            End If
            Try
                ElementCount = X.GetUpperBound(0)
            Catch ex As Exception
                ElementCount = -1
            End Try
            ReturnStr = ReturnStr & CStr(ElementCount) & TextDecoder.Decode("", 57539)
            If ElementCount >= 0 Then
                For i = 0 To ElementCount
                    ReturnStr = ReturnStr &
                               CStr(X(i)) & Separator &
                               CStr(Y(i)) & TextDecoder.Decode("", 57539)
                Next i
            End If

            Return ReturnStr
        End Function
        ''' <summary>
        ''' Reads the ToString layout back from Position and advances Position past it. Fields
        ''' ending at Separator skip one extra character and fields ending at the terminator skip
        ''' two, so both must have those lengths for the reads to stay aligned. A name containing
        ''' the Separator would end the name field early.
        ''' </summary>
        Public Sub FromString(ByRef Position As Integer, ByRef InputString As String, ByVal Units As Double, ByVal Separator As String)
            Dim Index As Integer = InputString.IndexOf(Separator, Position)
            Dim eString As String = InputString.Substring(Position, Index - Position)
            Me.Name = eString
            Position += eString.Length + 1

            Index = InputString.IndexOf(Separator, Position)
            eString = InputString.Substring(Position, Index - Position)
            Me.IsPerm = CBool(eString)
            Position += eString.Length + 1

            Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
            eString = InputString.Substring(Position, Index - Position)
            Me.Windex = CInt(eString)
            Position += eString.Length + 2

            Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
            eString = InputString.Substring(Position, Index - Position)
            Dim ElementCount As Integer = CInt(eString)
            ' The ARGB integer restores the colour including its alpha.
            Me.MyColor = System.Drawing.Color.FromArgb(ElementCount)
            Position += eString.Length + 2
            Try
                Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
                eString = InputString.Substring(Position, Index - Position)
                ElementCount = CInt(eString)
                Position += eString.Length + 2
            Catch ex As Exception
            End Try
            'Reading the arrays
            If ElementCount >= 0 Then
                ' One triple per stage; a field that fails to convert throws out of this method.
                ReDim Me.IsActive(ElementCount)
                ReDim Z(ElementCount)
                ReDim Me.LoadValues(ElementCount)
                For i = 0 To ElementCount
                    Index = InputString.IndexOf(Separator, Position)
                    eString = InputString.Substring(Position, Index - Position)
                    Me.IsActive(i) = CBool(eString)
                    Position += eString.Length + 1

                    Index = InputString.IndexOf(Separator, Position)
                    eString = InputString.Substring(Position, Index - Position)
                    Z(i) = CDbl(eString)
                    Position += eString.Length + 1

                    Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
                    eString = InputString.Substring(Position, Index - Position)
                    Me.LoadValues(i) = CDbl(eString)
                    Position += eString.Length + 2
                Next
            Else
                'if there is no section
                Try
                    ' A count below zero still leaves one-element stage arrays rather than
                    ' Nothing.
                    ReDim Me.IsActive(0)

                    ReDim Z(0)
                    ReDim Me.LoadValues(0)

                Catch ex As Exception
                End Try

            End If
            Try

                Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
                eString = InputString.Substring(Position, Index - Position)
                ElementCount = CInt(eString)
                Position += eString.Length + 2
            Catch ex As Exception
            End Try

            If ElementCount >= 0 Then
                ReDim X(ElementCount)
                ReDim Y(ElementCount)
                For i = 0 To ElementCount
                    Index = InputString.IndexOf(Separator, Position)
                    eString = InputString.Substring(Position, Index - Position)
                    Me.X(i) = CDbl(eString)
                    Position += eString.Length + 1

                    Index = InputString.IndexOf(p.LG_anoDEFstring(50), Position)
                    eString = InputString.Substring(Position, Index - Position)
                    Me.Y(i) = CDbl(eString)
                    Position += eString.Length + 2
                Next
            Else
                'if there is no section
                Try
                    ' Likewise a single default vertex.
                    ReDim Me.X(0)
                    ReDim Me.Y(0)
                Catch ex As Exception
                End Try
            End If


        End Sub

        ''' <summary>
        ''' Converts lengths (vertices and elevations) by U.L and pressures by U.SectionModulus,
        ''' then optionally rounds lengths to U.h and pressures to U.o decimals. The polygon part
        ''' and the stage part sit in separate Try blocks, so a failure in one does not stop the
        ''' other.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Try
                Dim COUNT_ As Integer = X.GetUpperBound(0)
                For i = 0 To COUNT_
                    X(i) *= U.L : Y(i) *= U.L
                Next i
                If DoRound = True Then
                    For i = 0 To COUNT_
                        X(i) = Math.Round(X(i), U.h)
                        Y(i) = Math.Round(Y(i), U.h)
                    Next i
                End If
            Catch ex As Exception
            End Try

            Try
                Dim COUNT_ As Integer = IsActive.GetUpperBound(0)
                For i = 0 To COUNT_
                    Z(i) *= U.L
                    LoadValues(i) *= U.SectionModulus
                Next i
                If DoRound = True Then
                    For i = 0 To COUNT_
                        Z(i) = Math.Round(Z(i), U.h)
                        LoadValues(i) = Math.Round(LoadValues(i), U.o)
                    Next i
                End If
            Catch ex_ As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Generates the load data from a list of plan points
        ''' </summary>
        ''' <param name="NumStages"></param>
        ''' <remarks></remarks>
        Public Sub GenerateFromPoints(ByRef SOIL As SummaryTableBuilder.DesignSection, ByRef NumStages As Integer, ByRef X() As Double, ByRef Y() As Double, ByRef SectionNo As Integer, ByRef EL As CountryLookup.ProjectModel)
            ' Sizes the stage arrays for NumStages + 1 stages and places every stage at the
            ' surface elevation found at the first X. Every stage's load value is set to
            ' SectionNo, and only the last stage is activated.
            Dim COUNT_ As Integer = NumStages
            Me.IsActive = New Boolean(NumStages) {}
            Me.Z = New Double(NumStages) {}
            Me.LoadValues = New Double(NumStages) {}
            Dim i As Integer

            Dim ywa As Double = SurfaceCalculations.Y_SurfaceGeneral(NumStages, X(0), SOIL)


            For i = 0 To NumStages

                Me.Z(i) = ywa
                Me.LoadValues(i) = SectionNo
            Next i
            Me.IsActive(NumStages) = True

            ' X and Y here are the parameters, which hide the fields of the same names; the fields
            ' are reached through Me.
            COUNT_ = X.GetUpperBound(0)
            ReDim Me.X(COUNT_)
            ReDim Me.Y(COUNT_)

            For i = 0 To COUNT_
                Me.X(i) = X(i)
                Me.Y(i) = Y(i)
            Next i
        End Sub

        ''' <summary>
        ''' Places to waal index from 1 to maximum
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub PlaceWallIndexes(ByRef ListOfThisElement As List(Of UniformSurcharge), ByRef SOIL As SummaryTableBuilder.DesignSection)
            ' Per-element errors are swallowed, so one bad element does not stop the rest.
            Try
                For i = 0 To ListOfThisElement.Count - 1
                    Try
                        ListOfThisElement(i).PlaceWallIndex(ListOfThisElement(i), SOIL)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Sets the element's wall index to 0, so PlaceToWall applies it only to the wall with
        ''' index 0.
        ''' </summary>
        Public Sub PlaceWallIndex(ByRef ElementToUpdate As UniformSurcharge, ByRef SOIL As SummaryTableBuilder.DesignSection)
            Array_FindMin(ElementToUpdate.X)
            Array_FindMax(ElementToUpdate.X)
            ElementToUpdate.Windex = 0

        End Sub

        ''' <summary>
        ''' Writes a list element carrying StartPIndex as an attribute, then a count child holding
        ''' the upper bound (−1 for Nothing), then one child per surcharge with its index as ID.
        ''' </summary>
        Public Shared Sub WriteXMLarray(ByRef w As Xml.XmlWriter, ByRef List() As UniformSurcharge,
                              ByVal XMLGeneralName As String, ByRef StartPIndex As String)

            w.WriteStartElement(XMLGeneralName) 'StartPoint
            w.WriteAttributeString(p.LG_anoDEFstring(57), StartPIndex)
            Dim NumberOfElements As Integer = -1
            If List IsNot Nothing Then NumberOfElements = List.GetUpperBound(0)
            w.WriteElementString(p.LG_anoDEFstring(15546), NumberOfElements)
            If NumberOfElements >= 0 Then
                For i As Integer = 0 To NumberOfElements
                    List(i).WriteToXML(w, p.LG_anoDEFstring(15551), i)
                Next
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The per-stage and polygon arrays go through XmlStore's array writers, and the colour is
        ''' stored as its ARGB integer.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME) 'StartPoint
            w.WriteAttributeString(p.LG_anoDEFstring(37), ID)
            w.WriteElementString(p.LG_anoDEFstring(14393), Name)
            XmlStore.WriteBooleanArrayToXM(w, p.LG_anoDEFstring(15537), IsActive, p.LG_anoDEFstring(57))
            XmlStore.WriteDoubleArrayToXM(w, p.LG_anoDEFstring(15544), Z, p.LG_anoDEFstring(57))
            XmlStore.WriteDoubleArrayToXM(w, p.LG_anoDEFstring(15548), LoadValues, p.LG_anoDEFstring(57))
            XmlStore.WriteDoubleArrayToXM(w, p.LG_anoDEFstring(15562), X, p.LG_anoDEFstring(57))
            XmlStore.WriteDoubleArrayToXM(w, p.LG_anoDEFstring(15554), Y, p.LG_anoDEFstring(57))

            w.WriteElementString(p.LG_anoDEFstring(15536), CStr(IsPerm))

            w.WriteElementString(p.LG_anoDEFstring(15560), CStr(MyColor.ToArgb))
            w.WriteElementString(p.LG_anoDEFstring(14342), CStr(Windex))
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Rebuilds the list from child nodes, clearing it first. The count node allocates the
        ''' array, so it must come before any surcharge node. Each surcharge node fills the next
        ''' slot in order, and an empty name gets a default ending in its slot index. A count of −1
        ''' leaves the list Nothing.
        ''' </summary>
        Public Shared Sub ReadXMLarray(ByRef defList As Xml.XmlNodeList, ByRef ListofUniformALSurcharges() As UniformSurcharge)
            ListofUniformALSurcharges = Nothing
            Dim SURnum As Integer = -1
            For Each oNode As Xml.XmlNode In defList
                Dim sNodeName As String = oNode.LocalName
                Select Case sNodeName
                    Case p.LG_anoDEFstring(54)
                        Dim count_ As Integer = CInt(oNode.InnerText) 'number of values
                        If count_ >= 0 Then
                            ReDim ListofUniformALSurcharges(count_)
                        End If
                    Case p.LG_anoDEFstring(62)
                        SURnum += 1
                        ListofUniformALSurcharges(SURnum) = New UniformSurcharge()

                        ListofUniformALSurcharges(SURnum).ReadXML(oNode.ChildNodes)
                        If ListofUniformALSurcharges(SURnum).Name = "" Then
                            ListofUniformALSurcharges(SURnum).Name = p.LG_anoDEFstring(20959) & CStr(SURnum)
                        End If
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Fields are matched by node name, so node order does not matter, and absent nodes leave
        ''' the field unchanged.
        ''' </summary>
        Public Sub ReadXML(ByRef defList As Xml.XmlNodeList)
            For Each oNode As Xml.XmlNode In defList
                Dim sVaLue As String = oNode.LocalName
                Select Case sVaLue
                    Case p.LG_anoDEFstring(37)
                        Me.Name = oNode.InnerText
                    Case p.LG_anoDEFstring(15537)
                        XmlStore.ReadBooleanArrayFromXML(oNode, Me.IsActive)
                    Case p.LG_anoDEFstring(15544)
                        XmlStore.ReadDoubleArrayFromXML(oNode, Me.Z)
                    Case p.LG_anoDEFstring(15548)
                        XmlStore.ReadDoubleArrayFromXML(oNode, Me.LoadValues)
                    Case p.LG_anoDEFstring(15562)
                        XmlStore.ReadDoubleArrayFromXML(oNode, Me.X)
                    Case p.LG_anoDEFstring(15554)
                        XmlStore.ReadDoubleArrayFromXML(oNode, Me.Y)
                    Case p.LG_anoDEFstring(15536)
                        Me.IsPerm = CBool(oNode.InnerText)
                    Case p.LG_anoDEFstring(15560)
                        Me.MyColor = System.Drawing.Color.FromArgb(CInt(oNode.InnerText))
                    Case p.LG_anoDEFstring(14342)
                        Me.Windex = CInt(oNode.InnerText)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Plan drawing that also appends the outline to a shared GraphicsPath when one is given,
        ''' unconnected to earlier figures. Active stages fill solid in MyColor and inactive ones
        ''' hatch in light gray, with a dotted outline. The label is drawn only when the horizontal
        ''' scale exceeds a shared threshold.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As System.Drawing.Graphics, ByRef SggN As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByRef Xstart As Integer, ByRef Ytop As Integer, ByRef MyUnits As ProjectInfoHelper.ProjectInfo2, ByRef AddTo_GraphicsPath As System.Drawing.Drawing2D.GraphicsPath)
            Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Orange)
            'show it for reinforced sections
            MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Dim j, i As Integer, ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)) As Integer
            Dim myString As String

            Dim myFont5 As New System.Drawing.Font(p.FD(79),
                                             BinaryResources.GetFloat(5),
                                             System.Drawing.FontStyle.Bold)

            Dim SolBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            j = Math.Min(SggN, IsActive.GetUpperBound(0))
            Dim MyBrush As System.Drawing.Brush
            If IsActive(j) = False Then
                MyBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, System.Drawing.Color.LightGray, System.Drawing.Color.Empty)
                SolBrush.Color = System.Drawing.Color.Black
                MyPen.Color = System.Drawing.Color.LightGray
                SolBrush.Color = System.Drawing.Color.BlanchedAlmond
            Else
                MyBrush = New System.Drawing.SolidBrush(Me.MyColor)

            End If
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            For i = 0 To X.GetUpperBound(0)
                ListOfXs(i) = Xstart + (X(i) - DXs.Xmin) * DXs.XScale
                ListOfys(i) = Ytop + (DXs.Ymax - Y(i)) * DXs.YScale
            Next i
            For i = 0 To X.GetUpperBound(0) - 1

                myPath.AddLine(ListOfXs(i), ListOfys(i), ListOfXs(i + 1), ListOfys(i + 1))

            Next i
            myPath.AddLine(ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)), ListOfXs(0), ListOfys(0))
            If AddTo_GraphicsPath IsNot Nothing Then
                AddTo_GraphicsPath.AddPath(myPath, False)
            End If
            g.FillPath(MyBrush, myPath)
            g.DrawPath(MyPen, myPath)
            If DXs.XScale > BinaryResources.GetDouble(85) Then
                Dim X_position As Integer = BinaryResources.GetDouble(17) * (ListOfXs(0) + ListOfXs(1)) - BinaryResources.GetDouble(359)
                myString = Me.Name & " " &
                           p.GR_strMessg(764 - 7) & " " &
                           CStr(Math.Round(LoadValues(j), 2)) & p.GR_strMessg(470) & " " & MyUnits.Grade
                g.DrawString(myString, myFont5, SolBrush, ListOfXs(0) - BinaryResources.GetInt(42), ListOfys(0))
            End If
        End Sub

        ''' <summary>
        ''' Region variant: when AddTo_GraphicsRegion is given, the closed outline is unioned into
        ''' it. When it is Nothing, a new region is created from the outline and returned through
        ''' the ByRef parameter, so the first call seeds the region and later calls grow it.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As System.Drawing.Graphics, ByRef SggN As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByRef Xstart As Integer, ByRef Ytop As Integer, ByRef MyUnits As ProjectInfoHelper.ProjectInfo2, ByRef AddTo_GraphicsRegion As System.Drawing.Region)
            Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Orange)
            'show it for reinforced sections
            MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Dim j, i As Integer, ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)) As Integer
            Dim myString As String

            Dim myFont5 As New System.Drawing.Font(p.FD(82) + p.FD(83),
                                             BinaryResources.GetFloat(5),
                                             System.Drawing.FontStyle.Bold)

            Dim SolBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            j = Math.Min(SggN, IsActive.GetUpperBound(0))
            Dim MyBrush As System.Drawing.Brush
            If IsActive(j) = False Then
                MyBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, System.Drawing.Color.LightGray, System.Drawing.Color.Empty)
                SolBrush.Color = System.Drawing.Color.Black
                MyPen.Color = System.Drawing.Color.LightGray
                SolBrush.Color = System.Drawing.Color.BlanchedAlmond
            Else
                MyBrush = New System.Drawing.SolidBrush(Me.MyColor)

            End If
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            For i = 0 To X.GetUpperBound(0)
                ListOfXs(i) = Xstart + (X(i) - DXs.Xmin) * DXs.XScale
                ListOfys(i) = Ytop + (DXs.Ymax - Y(i)) * DXs.YScale
            Next i
            For i = 0 To X.GetUpperBound(0) - 1

                myPath.AddLine(ListOfXs(i), ListOfys(i), ListOfXs(i + 1), ListOfys(i + 1))

            Next i
            myPath.AddLine(ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)), ListOfXs(0), ListOfys(0))
            If AddTo_GraphicsRegion IsNot Nothing Then
                myPath.CloseFigure()
                AddTo_GraphicsRegion.Union(myPath)
            Else
                AddTo_GraphicsRegion = New System.Drawing.Region(myPath)
            End If
            g.FillPath(MyBrush, myPath)
            g.DrawPath(MyPen, myPath)


            If DXs.XScale > BinaryResources.GetDouble(85) Then
                Dim X_position As Integer = BinaryResources.GetDouble(17) * (ListOfXs(0) + ListOfXs(1)) - BinaryResources.GetDouble(359)
                myString = Me.Name & " " &
                           p.GR_strMessg(764 - 7) & " " &
                           CStr(Math.Round(LoadValues(j), 2)) & p.GR_strMessg(470) & " " & MyUnits.Grade
                g.DrawString(myString, myFont5, SolBrush, ListOfXs(0) - BinaryResources.GetInt(42), ListOfys(0))
            End If
        End Sub
        ''' <summary>
        ''' GraphicsPath variant that fills active stages with MyColorSelected instead of MyColor
        ''' and can skip the outline through TurnDrawingCurveON.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As System.Drawing.Graphics, ByRef SggN As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByRef Xstart As Integer, ByRef Ytop As Integer, ByRef MyUnits As ProjectInfoHelper.ProjectInfo2, ByRef AddTo_GraphicsPath As System.Drawing.Drawing2D.GraphicsPath, ByRef MyColorSelected As System.Drawing.Color, Optional TurnDrawingCurveON As Boolean = True)
            Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Orange)
            'show it for reinforced sections
            MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Dim j, i As Integer, ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)) As Integer
            Dim myString As String

            Dim myFont5 As New System.Drawing.Font(p.FD(30) + p.FD(31),
                                             BinaryResources.GetFloat(5),
                                             System.Drawing.FontStyle.Bold)

            Dim SolBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            j = Math.Min(SggN, IsActive.GetUpperBound(0))
            Dim MyBrush As System.Drawing.Brush
            If IsActive(j) = False Then
                MyBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, System.Drawing.Color.LightGray, System.Drawing.Color.Empty)
                SolBrush.Color = System.Drawing.Color.Black
                MyPen.Color = System.Drawing.Color.LightGray
                SolBrush.Color = System.Drawing.Color.BlanchedAlmond
            Else
                MyBrush = New System.Drawing.SolidBrush(MyColorSelected)

            End If
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            For i = 0 To X.GetUpperBound(0)
                ListOfXs(i) = Xstart + (X(i) - DXs.Xmin) * DXs.XScale
                ListOfys(i) = Ytop + (DXs.Ymax - Y(i)) * DXs.YScale
            Next i
            For i = 0 To X.GetUpperBound(0) - 1

                myPath.AddLine(ListOfXs(i), ListOfys(i), ListOfXs(i + 1), ListOfys(i + 1))

            Next i
            myPath.AddLine(ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)), ListOfXs(0), ListOfys(0))
            If AddTo_GraphicsPath IsNot Nothing Then
                AddTo_GraphicsPath.AddPath(myPath, False)
            End If
            g.FillPath(MyBrush, myPath)
            If TurnDrawingCurveON = True Then
                g.DrawPath(MyPen, myPath)
            End If
            If DXs.XScale > BinaryResources.GetDouble(85) Then
                Dim X_position As Integer = BinaryResources.GetDouble(17) * (ListOfXs(0) + ListOfXs(1)) - BinaryResources.GetDouble(359)
                myString = Me.Name & " " &
                           p.GR_strMessg(764 - 7) & " " &
                           CStr(Math.Round(LoadValues(j), 2)) & p.GR_strMessg(470) & " " & MyUnits.Grade
                g.DrawString(myString, myFont5, SolBrush, ListOfXs(0) - BinaryResources.GetInt(42), ListOfys(0))
            End If
        End Sub

        ''' <summary>
        ''' Region variant with the selected fill colour and optional outline, seeding or growing
        ''' the region as the other Region overload does.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As System.Drawing.Graphics, ByRef SggN As Integer, ByRef DXs As GraphDrawing2.GraphSettings, ByRef Xstart As Integer, ByRef Ytop As Integer, ByRef MyUnits As ProjectInfoHelper.ProjectInfo2, ByRef AddTo_GraphicsPath As System.Drawing.Region, ByRef MyColorSelected As System.Drawing.Color, Optional TurnDrawingCurveON As Boolean = True)
            Dim MyPen As New System.Drawing.Pen(System.Drawing.Color.Orange)
            'show it for reinforced sections
            MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            Dim j, i As Integer, ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)) As Integer
            Dim myString As String

            Dim myFont5 As New System.Drawing.Font(p.FD(59) + p.FD(60),
                                             BinaryResources.GetFloat(5),
                                             System.Drawing.FontStyle.Bold)

            Dim SolBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
            j = Math.Min(SggN, IsActive.GetUpperBound(0))
            Dim MyBrush As System.Drawing.Brush
            If IsActive(j) = False Then
                MyBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal, System.Drawing.Color.LightGray, System.Drawing.Color.Empty)
                SolBrush.Color = System.Drawing.Color.Black
                MyPen.Color = System.Drawing.Color.LightGray
                SolBrush.Color = System.Drawing.Color.BlanchedAlmond
            Else
                MyBrush = New System.Drawing.SolidBrush(MyColorSelected)

            End If
            Dim myPath As New System.Drawing.Drawing2D.GraphicsPath
            For i = 0 To X.GetUpperBound(0)
                ListOfXs(i) = Xstart + (X(i) - DXs.Xmin) * DXs.XScale
                ListOfys(i) = Ytop + (DXs.Ymax - Y(i)) * DXs.YScale
            Next i
            For i = 0 To X.GetUpperBound(0) - 1

                myPath.AddLine(ListOfXs(i), ListOfys(i), ListOfXs(i + 1), ListOfys(i + 1))

            Next i

            myPath.AddLine(ListOfXs(X.GetUpperBound(0)), ListOfys(X.GetUpperBound(0)), ListOfXs(0), ListOfys(0))
            If AddTo_GraphicsPath IsNot Nothing Then
                myPath.CloseFigure()
                AddTo_GraphicsPath.Union(myPath)
            Else
                AddTo_GraphicsPath = New System.Drawing.Region(myPath)
            End If
            g.FillPath(MyBrush, myPath)
            If TurnDrawingCurveON = True Then
                g.DrawPath(MyPen, myPath)
            End If
            If DXs.XScale > BinaryResources.GetDouble(85) Then
                Dim X_position As Integer = BinaryResources.GetDouble(17) * (ListOfXs(0) + ListOfXs(1)) - BinaryResources.GetDouble(359)
                myString = Me.Name & " " &
                           p.GR_strMessg(764 - 7) & " " &
                           CStr(Math.Round(LoadValues(j), 2)) & p.GR_strMessg(470) & " " & MyUnits.Grade
                g.DrawString(myString, myFont5, SolBrush, ListOfXs(0) - BinaryResources.GetInt(42), ListOfys(0))
            End If
        End Sub

        ''' <summary>
        ''' Finds where the section line through (x0, y0) at Slope0rad crosses the polygon, as
        ''' positions along the section, using the same crossing logic as UniformSurcharge_Draw. It
        ''' then clamps those positions to the range PromontoXstart to PromontoXend and stores them
        ''' in Ylist.
        ''' </summary>
        Public Function InteresectedPointList(ByRef SggN As Integer, ByRef x0 As Double, ByRef y0 As Double, ByRef Slope0rad As Double, ByRef PromontoXstart As Double, ByRef PromontoXend As Double, ByRef Ylist() As Double) As Boolean
            Dim SggN2 As Integer = Math.Min(SggN, IsActive.GetUpperBound(0))

            InteresectedPointList = False

            Dim InteresectedPointListOK As Boolean
            Dim Xlist() As Double

            Try
                Dim Count_ As Integer = Me.X.GetUpperBound(0)
                Dim TempX(), TempY() As Double
                ReDim TempX(Count_ + 1)
                ReDim TempY(Count_ + 1)
                For i = 0 To Count_

                    TempX(i) = Me.X(i)
                    TempY(i) = Me.Y(i)
                Next i
                TempX(Count_ + 1) = Me.X(0)
                TempY(Count_ + 1) = Me.Y(0)

                If Slope0rad <> 0 Then
                    Dim SlopedLine As New HelixPile.ObbeNia.slineType(x0 - BinaryResources.GetDouble(236) * Math.Cos(Slope0rad), y0 - BinaryResources.GetDouble(236) * Math.Sin(Slope0rad), x0 + BinaryResources.GetDouble(236) * Math.Cos(Slope0rad), y0 + BinaryResources.GetDouble(236) * Math.Sin(Slope0rad), TextDecoder.Decode("", 59718), TextDecoder.Decode("", 59924))
                    Dim Line_List As New List(Of HelixPile.ObbeNia.slineType)
                    'You make a polyline object and you add on it all the sVertexType(x,y,bulge) from the list of coordinates then you compute Intersected points with a Sloped Line
                    Dim polyLine As New HelixPile.ObbeNia.sPolylineType
                    For i = 0 To Count_
                        Dim zpp1 As New HelixPile.ObbeNia.sVertexType(TempX(i), TempY(i), 0)
                        Call polyLine.addVertex(zpp1)
                    Next i
                    polyLine.closed = True
                    Dim intList As List(Of HelixPile.ObbeNia.sVertexType) = polyLine.calcIntersectPointsWithLine(SlopedLine)

                    If intList Is Nothing Then
                        InteresectedPointList = True : Exit Function
                    End If
                    If intList.Count = 0 Then
                        InteresectedPointList = True : Exit Function
                    End If
                    ReDim Xlist(intList.Count - 1)
                    For i = 0 To intList.Count - 1
                        intList(i).Move(-x0, -y0, 0)
                        intList(i).rotateRad(Slope0rad)
                        intList(i).Move(x0, y0, 0)
                        Xlist(i) = intList(i).X
                    Next
                    If Xlist(0) > Xlist(intList.Count - 1) Then
                        Call Array_ReverseOrder(Xlist)
                    End If
                    InteresectedPointListOK = True
                Else
                    InteresectedPointListOK = Inter_ClosedPath_MultiYatX(TempY, TempX, Xlist, y0, True)
                End If
                If InteresectedPointListOK = True Then
                    If Xlist(0) = Xlist(1) Then
                        Call Array_RemoveItem(Xlist, 0)
                    End If
                End If
            Catch ex As Exception
            End Try

            If InteresectedPointListOK = False Then
                InteresectedPointList = True : Exit Function
            End If

            If Xlist.GetUpperBound(0) >= 1 Then
                Dim Count As Integer = Xlist.GetUpperBound(0)
                'if there is a valid part
                If Not (Xlist(0) <= PromontoXstart And Xlist(Count) <= PromontoXstart) AndAlso Not (Xlist(0) >= PromontoXend And Xlist(Count) >= PromontoXend) Then
                    ' Example: crossings −2, 3, 7, 12 with range 0 to 10 become 0, 3, 7, 10. A
                    ' span lying wholly beyond one end of the range collapses to zero width there.
                    ReDim Ylist(Count)
                    For i = 0 To Count
                        Ylist(i) = Math.Max(PromontoXstart, Xlist(i))
                        Ylist(i) = Math.Min(PromontoXend, Ylist(i))
                    Next i
                End If
            End If

            ' The result tests Ylist itself: True only if Ylist is still Nothing, so an array
            ' passed in and not reassigned above gives False.
            If Ylist Is Nothing = True Then
                InteresectedPointList = True
            Else
                InteresectedPointList = False
            End If
        End Function

        ''' <summary>
        ''' Returns the stage case's variable-load factor F_LV, or F_LP for a permanent load, when
        ''' either code option is on, and a shared constant otherwise. SggN indexes Cases directly,
        ''' without clamping. No return type is declared, so the result is an Object.
        ''' </summary>
        Public Function ReturnLoadFactorSimpleFE(ByRef SOILc As StageListHelpers.StageSettings, ByRef ST As SoilCodeDefaults.SoilCodeSet, ByRef SggN As Integer)
            If SOILc.SoilCode_Use = True Then
                If Me.IsPerm = False Then
                    ReturnLoadFactorSimpleFE = ST.Cases(SggN).F_LV
                Else
                    ReturnLoadFactorSimpleFE = ST.Cases(SggN).F_LP
                End If
            ElseIf SOILc.UseMultipleCodes = True Then
                If Me.IsPerm = False Then
                    ReturnLoadFactorSimpleFE = ST.Cases(SggN).F_LV
                Else
                    ReturnLoadFactorSimpleFE = ST.Cases(SggN).F_LP
                End If
            Else
                ReturnLoadFactorSimpleFE = BinaryResources.GetDouble(9)
            End If
        End Function
    End Class

End Module
