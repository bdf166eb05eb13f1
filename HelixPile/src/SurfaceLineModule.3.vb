Partial Module SurfaceLineModule
    ''' <summary>
    ''' Builds a string grid plus one brush per row, then hands both to GraphDrawing2.DrawTableGR.
    ''' The first index of CellText picks a property slot and the second picks a row: row 0 holds
    ''' names, row 1 holds units, and boring layer ii goes in row ii + 1. Optional slots are added
    ''' in a fixed order: bond, qult, modulus, then the five p-y slots. Each later slot's position
    ''' depends on which earlier ones were written.
    ''' </summary>
    Public Sub DrawSoilPropertyTableBoring(ByRef graphic As Graphics, ByRef FEAWS As SummaryTableBuilder.DesignSection, ByRef Stage As Integer, ByVal xstart As Integer, ByVal ystart As Integer, _
                                              ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef style As GraphDrawing2.GraphSettings, ByRef TextFont As Font, ByRef TextColor As Color, _
                                              ByRef BoringList As List(Of BoringHelpers.Boring), ByRef FellinusSoilLayerCollection As List(Of EarthPressure.SoilLayer2))
        'use string table for this table
        Dim MyInt As Integer
        Dim CellText(,) As String

        Dim tmpText, tmpText1, tmpText2, tmpText4 As String
        Dim SoilIndex, ii, N, Ncol, MyNdec As Integer
        Dim SoilUsed As Boolean

        Dim MyBrush() As Brush
        Dim MyFont2 As Font

        ' Uses the same family as TextFont in regular style, with the size read from resources. It
        ' goes to DrawTableGR as the second font.
        MyFont2 = New Font(TextFont.FontFamily, BinaryResources.GetFloat(4), FontStyle.Regular)
        ' Decimal count used only in the slope-based Su text below.
        MyNdec = 2

        ' Counts the highest property slot. There are 4 base slots, plus settlement and bond when
        ' enabled, plus one for qult (always reserved), plus the five p-y slots. With settlement
        ' and bonds on, Ncol = 12, which matches qult at 6, modulus at 7 and k to Krm at 8 to 12.
        Ncol = 4
        ' The settlement flag is read from stage 0, the same source used when the modulus slot is
        ' filled, so sizing and filling agree.
        If FEAWS.Stages(0).GeneralInfo.PerformSettlementAnalysis Then Ncol = Ncol + 1
        If FEAWS.Stages(Stage).GeneralInfo.UseSoilBonds Then Ncol = Ncol + 1
        ' Rows run from 0 to the layer count. The loops below write row Nlayers + 1, so that row
        ' must be within this bound.
        N = BoringList(FEAWS.BoringIndex).Layers.Count
        Ncol = Ncol + 1

        ' Always True, so the five p-y slots are always counted and written.
        SoilUsed = True
        If SoilUsed Then Ncol = Ncol + 5

        ReDim CellText(Ncol, N)

        ' Rows 0 and 1 are drawn with TextColor, and each layer row with its soil's colour.
        ReDim MyBrush(N)
        MyBrush(0) = New SolidBrush(TextColor)

        MyInt = 0
        CellText(0, MyInt) = ""                      'soil name
        CellText(1, MyInt) = GeometryHelpers.ConfigTextNine & " (γ)"    'unit weight
        CellText(2, MyInt) = "c"              'cohesion
        CellText(3, MyInt) = "Su"        'undrained shear strength
        CellText(4, MyInt) = GeometryHelpers.ConfigTextTwo & " (φ)"     'friction angle
        MyInt = 1
        MyBrush(1) = New SolidBrush(TextColor)
        CellText(0, MyInt) = ""   'soil type
        CellText(1, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.e & ")"   'unit weight
        CellText(2, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.f & ")"    'cohesion
        CellText(3, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.f & ")"    'undrained shear strength
        CellText(4, MyInt) = vbCr & "(deg)"    'friction angle
        ' Without bonds, slot 5 is left for qult or the next optional slot.
        If FEAWS.Stages(Stage).GeneralInfo.UseSoilBonds Then
            CellText(5, 0) = "Bond"
            CellText(5, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.q & ")"
        End If

        'boring name
        For ii = 1 To BoringList(FEAWS.BoringIndex).Nlayers
            MyInt = ii + 1
            ' SoilTypeIndex indexes FellinusSoilLayerCollection, so it must lie within that list.
            SoilIndex = BoringList(FEAWS.BoringIndex).Layers.Item(ii).SoilTypeIndex
            MyBrush(MyInt) = New SolidBrush(FellinusSoilLayerCollection.Item(SoilIndex).Color)
            ' Math.Round returns a Double, which VB turns into text when assigned to the String.
            tmpText = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).Cohesion, 2)
            tmpText2 = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).UndrainedShearStrength, 2)

            tmpText1 = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).FrictionAngle, 1)
            tmpText4 = ""
            ' Only SoilType 1 switches on UndrainedAnalysis. Mode 0 keeps c and φ and hides Su.
            ' Mode 1 shows Su, hides c and sets φ to 0. Mode 2 decides per layer through
            ' IsUndrained. Any other mode keeps all three values and adds no name suffix.
            If FellinusSoilLayerCollection(SoilIndex).SoilType = 1 Then
                Select Case FEAWS.Stages(Stage).UndrainedAnalysis
                    Case 0
                        tmpText4 = " (CU)"
                        tmpText2 = "Not used"
                    Case 1
                        tmpText4 = " (SU)"
                        tmpText = "Not used"
                        ' The integer 0 becomes the text "0" in the friction column.
                        tmpText1 = 0
                    Case 2
                        If FellinusSoilLayerCollection(SoilIndex).IsUndrained Then
                            tmpText1 = 0
                            tmpText4 = " (SU)"
                            tmpText = "Not used"
                        Else
                            tmpText4 = " (CU)"
                            tmpText2 = "Not used"
                        End If
                End Select


                ' Su is replaced with the slope form only while it is still shown, so modes 0 and
                ' 3 never get it. The text joins SuStart and its unit, "+", the slope to 3
                ' decimals, ConfigTextFour, then "+Δu=" and the rounded Su with its unit.
                If FEAWS.Stages(Stage).UndrainedAnalysis <> 3 And tmpText2 <> "Not used" Then
                    If FellinusSoilLayerCollection(SoilIndex).UseClaySVEslope Then
                        tmpText2 = Math.Round(FellinusSoilLayerCollection(SoilIndex).SuStart, MyNdec) & FEAWS.ProjectInfo.f & "+" & Math.Round(FellinusSoilLayerCollection(SoilIndex).fClaySVEslope, 3) & GeometryHelpers.ConfigTextFour & "+Δu=" & Math.Round(FellinusSoilLayerCollection(SoilIndex).UndrainedShearStrength, MyNdec) & FEAWS.ProjectInfo.f
                    End If
                End If
            Else
                ' Other soil types hide Su but keep cohesion and friction angle.
                tmpText2 = "Not used"
            End If

            ' The suffix " (CU)" or " (SU)" from the mode choice marks the name.
            CellText(0, MyInt) = FellinusSoilLayerCollection(SoilIndex).Name & tmpText4
            CellText(1, MyInt) = Math.Round(FellinusSoilLayerCollection(SoilIndex).UnitWeightTotal, 2)   'unit weight
            CellText(2, MyInt) = tmpText   'cohesion
            CellText(3, MyInt) = tmpText2  'undrained shear strength
            CellText(4, MyInt) = tmpText1  'friction angle
            If FEAWS.Stages(Stage).GeneralInfo.UseSoilBonds Then
                CellText(5, MyInt) = Math.Round(FellinusSoilLayerCollection(SoilIndex).Bond, 2)
            End If
        Next

        ' N is reused as the next free property slot after the fixed ones: 6 with bonds, 5
        ' without.
        If FEAWS.Stages(Stage).GeneralInfo.UseSoilBonds Then
            N = 6
        Else
            N = 5
        End If
        ' Only formulation 6 writes a qult slot. Otherwise its reserved slot stays unused, and the
        ' modulus or p-y slots start at N.
        If (FEAWS.Stages(Stage).GeneralInfo.BearingCapacityFormulation = 6) Then
            CellText(N, 0) = "qult"
            CellText(N, 1) = vbCr & "(" & FEAWS.ProjectInfo.c & ")"
            For ii = 1 To BoringList(FEAWS.BoringIndex).Nlayers
                MyInt = ii + 1
                SoilIndex = BoringList(FEAWS.BoringIndex).Layers.Item(ii).SoilTypeIndex
                ' Rounds to ai + 1 decimals. Math.Round needs a digit count from 0 to 15.
                CellText(N, MyInt) = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).qBearingULT, FEAWS.ProjectInfo.ai + 1)
            Next
            ' Moves past the qult slot so later slots do not overwrite it.
            N = N + 1
        End If
        ' TMPrirow holds the slot of the modulus column. It advances only after that column has
        ' been written.
        Dim TMPrirow As Integer = N
        If FEAWS.Stages(0).GeneralInfo.PerformSettlementAnalysis Then
            MyInt = 0
            CellText(N, MyInt) = "Calculated modulus"
            MyInt = 1
            CellText(N, MyInt) = "E=" & FEAWS.ProjectInfo.c
            For ii = 1 To BoringList(FEAWS.BoringIndex).Nlayers
                N = TMPrirow
                MyInt = ii + 1
                SoilIndex = BoringList(FEAWS.BoringIndex).Layers.Item(ii).SoilTypeIndex
                tmpText = " "
                ' Model sets the cell text. Model 0 gives E only, 1 adds m, and 2 adds m and qlim
                ' from eRF. Model 3 gives f, and 4 gives Eu with its unit. Any other model leaves
                ' a single space.
                Select Case FellinusSoilLayerCollection.Item(SoilIndex).Model
                    Case 0
                        tmpText = "E=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).ElasticModulus, 1) & " "
                    Case 1
                        tmpText = "E=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).ElasticModulus, 1) & vbCr & "m=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).ModulusExponent, 3)
                    Case 2
                        tmpText = "E=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).ElasticModulus, 1) & vbCr & "m=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).ModulusExponent, 3) & vbCr & "qlim=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).eRF, 1)
                    Case 3
                        tmpText = "f=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).InterfaceFriction, 0)
                    Case 4
                        tmpText = "Depending on Eu=" & Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).Eu, 0) & " " & FEAWS.ProjectInfo.c
                End Select

                CellText(N, MyInt) = tmpText
            Next
            ' Without settlement analysis, the p-y slots start where the modulus slot would have
            ' been.
            TMPrirow = TMPrirow + 1
        End If
        ' Writes five consecutive slots from N to N + 4: k, e50, qu, RQD and Krm.
        If SoilUsed Then
            N = TMPrirow
            MyInt = 0
            CellText(N, MyInt) = "k"
            CellText(N + 1, MyInt) = "e50"
            CellText(N + 2, MyInt) = "qu"
            CellText(N + 3, MyInt) = "RQD"
            CellText(N + 4, MyInt) = "Krm"
            MyInt = 1
            CellText(N, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.p & ")"
            CellText(N + 1, MyInt) = " "
            CellText(N + 2, MyInt) = vbCr & "(" & FEAWS.ProjectInfo.c & ")"
            CellText(N + 3, MyInt) = "%"
            CellText(N + 4, MyInt) = " "
            For ii = 1 To BoringList(FEAWS.BoringIndex).Nlayers
                N = TMPrirow
                MyInt = ii + 1
                SoilIndex = BoringList(FEAWS.BoringIndex).Layers.Item(ii).SoilTypeIndex
                ' All five cells start as a space, so the slots a p-y model does not use are blank
                ' rather than Nothing.
                CellText(N, MyInt) = " "
                CellText(N + 1, MyInt) = " "
                CellText(N + 2, MyInt) = " "
                CellText(N + 3, MyInt) = " "
                CellText(N + 4, MyInt) = " "
                ' Models 0 to 2 fill k, rounded to ai decimals. Models 3, 4 and 6 fill e50
                ' unrounded. Model 5 fills rock qu, RQD and Krm. Any other model leaves all five
                ' blank.
                Select Case FellinusSoilLayerCollection.Item(SoilIndex).PYmodel
                    Case 0
                        CellText(N, MyInt) = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).kReese, FEAWS.ProjectInfo.ai)
                    Case 1
                        CellText(N, MyInt) = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).kReese, FEAWS.ProjectInfo.ai)
                    Case 2
                        CellText(N, MyInt) = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).kReese, FEAWS.ProjectInfo.ai)
                    Case 6
                        CellText(N + 1, MyInt) = FellinusSoilLayerCollection.Item(SoilIndex).e50
                    Case 3
                        CellText(N + 1, MyInt) = FellinusSoilLayerCollection.Item(SoilIndex).e50
                    Case 4
                        CellText(N + 1, MyInt) = FellinusSoilLayerCollection.Item(SoilIndex).e50
                    Case 5
                        CellText(N + 2, MyInt) = Math.Round(FellinusSoilLayerCollection.Item(SoilIndex).RockQu, 3)
                        CellText(N + 3, MyInt) = FellinusSoilLayerCollection.Item(SoilIndex).RQD
                        CellText(N + 4, MyInt) = FellinusSoilLayerCollection.Item(SoilIndex).Krm
                End Select
            Next
        End If

        ' The grid, both fonts, the per-row brushes and FEAWS.CustomSoilLineTablePosition all go
        ' to DrawTableGR, which lays out and draws the table.
        GraphDrawing2.DrawTableGR(graphic, True, 0, 0, 1, xstart, ystart, CellText, False, "Boring", 6, BinaryResources.GetInt(831), TextFont, MyFont2, True, MyBrush, TextColor, FEAWS.CustomSoilLineTablePosition)

    End Sub


    Partial Public Class SurfaceLine

        ''' <summary>
        ''' Three labels, 0 to 2. They stay Nothing until Copy or ResetPropertyNamesIndexST names
        ''' them, because Nothing = "" is True for VB strings.
        ''' </summary>
        Public Labels(2) As String

        ''' <summary>
        ''' Sets no field, so Points and the per-stage arrays start unset.
        ''' </summary>
        Public Sub New()


        End Sub


        Public Sub New(name As String)

        End Sub

        ''' <summary>
        ''' Copies the X and Y pairs into a new Points array, so Y needs at least as many entries as
        ''' X. After Sort(), Points(0) and the last point are treated as the ends. With
        ''' cutatXvalues, each end is stretched flat to its bound. A gap over 0.01 adds a point with
        ''' the end's Y, and a smaller gap just moves the end point. For example, a first X of 2.0
        ''' and a left bound of 0 insert (0, Y0), while a first X of 0.005 becomes 0. Points past a
        ''' bound are kept.
        ''' </summary>
        Public Sub GenerateFromXYvalues(ByRef X() As Double, ByRef Y() As Double, ByRef cutatXvalues As Boolean, ByRef XleftBound As Double, ByRef xrightbound As Double)
            Dim i, Ntrim As Integer
            Ntrim = X.GetUpperBound(0)
            ReDim Points(Ntrim)

            For i = 0 To Ntrim
                Points(i).X = X(i)
                Points(i).Y = Y(i)
            Next
            Sort()
            If cutatXvalues Then

                If Points(0).X > XleftBound Then
                    If Points(0).X > XleftBound + 0.01 Then
                        Dim tmpY As Double = Points(0).Y
                        InsertPoint(Me, 0, XleftBound, tmpY)
                    Else
                        Points(0).X = XleftBound
                    End If
                End If
                ' Read again because InsertPoint may have grown Points by one.
                Ntrim = Points.GetUpperBound(0)
                If Points(Ntrim).X < xrightbound Then
                    If Points(Ntrim).X < xrightbound - 0.01 Then
                        Dim tmpY As Double = Points(Ntrim).Y
                        ReDim Preserve Points(Ntrim + 1)
                        Points(Ntrim + 1).X = xrightbound
                        Points(Ntrim + 1).Y = tmpY
                    Else
                        Points(Ntrim).X = xrightbound
                    End If
                End If

            End If
        End Sub
        ''' <summary>
        ''' Replaces Points with an array of the same bounds and copies only the coordinates.
        ''' </summary>
        Public Sub GenerateFromDpoints(ByRef DPOINTS() As GraphDrawing2.DataPoint)
            Dim i, Ntrim As Integer
            Ntrim = DPOINTS.GetUpperBound(0)
            ReDim Points(Ntrim)

            For i = 0 To Ntrim
                Points(i).X = DPOINTS(i).X
                Points(i).Y = DPOINTS(i).Y
            Next

        End Sub
        ''' <summary>
        ''' DPOINTS is replaced by a new array sized to Points, so its previous contents are
        ''' dropped.
        ''' </summary>
        Public Sub PassToDpoints(ByRef DPOINTS() As GraphDrawing2.DataPoint)
            Dim i, Ntrim As Integer
            Ntrim = Points.GetUpperBound(0)
            ReDim DPOINTS(Ntrim)

            For i = 0 To Ntrim
                DPOINTS(i).X = Points(i).X
                DPOINTS(i).Y = Points(i).Y
            Next

        End Sub
        ''' <summary>
        ''' Multiplies X and Y by the same factor U.L, then optionally rounds both to U.h decimals.
        ''' An exception ends a loop early, and points already changed keep their new values.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            Dim i, N As Integer
            Try
                N = Points.GetUpperBound(0)
                For i = 0 To N
                    Me.Points(i).X = Me.Points(i).X * U.L
                    Me.Points(i).Y = Me.Points(i).Y * U.L
                Next
            Catch ex As Exception

            End Try
            If DoRound Then
                Try
                    For i = 0 To N
                        Me.Points(i).X = Math.Round(Me.Points(i).X, U.h)
                        Me.Points(i).Y = Math.Round(Me.Points(i).Y, U.h)
                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub


        ''' <summary>
        ''' S2 is replaced by a new SurfaceLine, so the caller's variable ends up pointing at a
        ''' separate object. A zero-length Points array has an upper bound of -1 and is copied as
        ''' Nothing.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SurfaceLine)

            S2 = New SurfaceLine
            Dim i, N As Integer
            Try
                If Points IsNot Nothing Then
                    N = Points.GetUpperBound(0)
                    If N >= 0 Then
                        ReDim S2.Points(N)
                        For i = 0 To N
                            S2.Points(i).X = Me.Points(i).X
                            S2.Points(i).Y = Me.Points(i).Y
                        Next
                    Else
                        Try
                            S2.Points = Nothing
                        Catch ex As Exception
                        End Try

                    End If
                End If
            Catch ex As Exception
                S2.Points = Nothing
            End Try
            S2.MyName = MyName
            S2.Index = Index
            S2.UseAllStages = UseAllStages
            S2.OCR = OCR
            If StageIndexes Is Nothing Then
                S2.StageIndexes = Nothing
            Else
                N = StageIndexes.GetUpperBound(0)
                ReDim S2.StageIndexes(N)
                For i = 0 To N
                    S2.StageIndexes(i) = StageIndexes(i)
                Next
            End If
            S2.GeneralType = GeneralType
            ' Blank labels are named in this line as well as in S2, so Copy also changes the
            ' source.
            For i = 0 To 2
                If Labels(i) = "" Then Labels(i) = "Chainage point " & i
                S2.Labels(i) = Labels(i)
            Next
            S2.ParametersUsed = ParametersUsed
            If Property1 Is Nothing Then
                S2.Property1 = Nothing
                S2.Property2 = Nothing
                S2.Property3 = Nothing
            Else
                ' All three arrays are sized by Property1's bound, so Property2 and Property3 must
                ' be at least that long. ReDim Preserve on S2's unset arrays simply allocates
                ' them.
                N = Property1.GetUpperBound(0)
                ReDim Preserve S2.Property1(N)
                ReDim Preserve S2.Property2(N)
                ReDim Preserve S2.Property3(N)
                For i = 0 To N
                    S2.Property1(i) = Property1(i)
                    S2.Property2(i) = Property2(i)
                    S2.Property3(i) = Property3(i)
                Next
            End If

        End Sub

        Public Sub Copy(ByRef S1 As SurfaceLine, ByRef S2 As SurfaceLine)
            ' Copies S1 into S2. The instance the call is made on plays no part.
            S1.Copy(S2)
        End Sub
        Public Sub AddStage(ByRef Nstage As Integer)
            ' Resizing must come first, so that CopyStageParameters' range check accepts Nstage.
            ' For example, arrays 0 to 2 with Nstage = 3 grow to 0 to 3, and stage 2 is copied
            ' into 3. With Nstage = 0 the copy from stage -1 is skipped.
            ResetPropertyNamesIndexST(Nstage)
            CopyStageParameters(Nstage - 1, Nstage)
        End Sub

        ''' <summary>
        ''' Sizes the per-stage properties to stages 0 to LastStage (values kept) and names the
        ''' parameters that have no name yet.
        ''' </summary>
        Public Sub ResetPropertyNamesIndexST(ByVal LastStage As Integer)
            For i As Integer = 0 To Labels.GetUpperBound(0)
                If Labels(i) = "" Then Labels(i) = "Parameter " & i
            Next
            ' A negative LastStage still names the labels but leaves the arrays alone.
            If LastStage < 0 Then Exit Sub
            ReDim Preserve Property1(LastStage)
            ReDim Preserve Property2(LastStage)
            ReDim Preserve Property3(LastStage)
        End Sub

        ''' <summary>Gives stage ToStage the properties of stage FromStage.</summary>
        Public Sub CopyStageParameters(ByVal FromStage As Integer, ByVal ToStage As Integer)
            If Property1 Is Nothing Then Exit Sub
            Dim N As Integer = Property1.GetUpperBound(0)
            ' An out-of-range stage is ignored without an error.
            If FromStage < 0 Or FromStage > N Or ToStage < 0 Or ToStage > N Then Exit Sub
            Property1(ToStage) = Property1(FromStage)
            Property2(ToStage) = Property2(FromStage)
            Property3(ToStage) = Property3(FromStage)
        End Sub

        ''' <summary>
        ''' Drops a deleted stage: its properties go, and the stage list loses it while later stages
        ''' move up one.
        ''' </summary>
        Public Sub RemoveStage(ByVal Stage As Integer)
            ' Property entries are removed only for a stage within Property1's range, but
            ' StageIndexes is renumbered in every case.
            If Property1 IsNot Nothing AndAlso Stage >= 0 AndAlso Stage <= Property1.GetUpperBound(0) Then
                GeometryHelpers.Array_RemoveItem(Property1, Stage)
                GeometryHelpers.Array_RemoveItem(Property2, Stage)
                GeometryHelpers.Array_RemoveItem(Property3, Stage)
            End If
            If StageIndexes IsNot Nothing Then
                ' Walks backwards, so removing an entry never shifts one not yet visited. For
                ' example, {1, 3, 2} with Stage 2 becomes {1, 2}.
                For i As Integer = StageIndexes.GetUpperBound(0) To 0 Step -1
                    If StageIndexes(i) = Stage Then
                        GeometryHelpers.Array_RemoveItem(StageIndexes, i)
                    ElseIf StageIndexes(i) > Stage Then
                        StageIndexes(i) -= 1
                    End If
                Next
            End If
        End Sub

        ''' <summary>Puts the point (X, Y) into the line at position Index.</summary>
        Public Sub InsertPoint(ByRef Line As SurfaceLine, ByVal Index As Integer, ByVal X As Double, ByVal Y As Double)
            ' N = -1 for an unset array, so the first insertion creates a one-point line. Index is
            ' clamped to 0 to N + 1, so out-of-range positions prepend or append.
            Dim N As Integer = -1
            If Line.Points IsNot Nothing Then N = Line.Points.GetUpperBound(0)
            If Index < 0 Then Index = 0
            If Index > N + 1 Then Index = N + 1
            ReDim Preserve Line.Points(N + 1)
            ' Shifts from the end down to Index + 1. For example, 3 points with Index 1 give
            ' Points(3) = old 2 and Points(2) = old 1.
            For i As Integer = N + 1 To Index + 1 Step -1
                Line.Points(i) = Line.Points(i - 1)
            Next
            ' A fresh DataPoint fills the slot before X and Y are set, so the point shifted up
            ' from it is not written through.
            Line.Points(Index) = New GraphDrawing2.DataPoint
            Line.Points(Index).X = X
            Line.Points(Index).Y = Y
        End Sub

        ''' <summary>Takes the point at position Index out of the line.</summary>
        Public Sub RemovePoint(ByRef Line As SurfaceLine, ByVal Index As Integer)
            ' An unset line is left as it is. Handling of the Index range is left to
            ' Array_RemoveItem.
            If Line.Points Is Nothing Then Exit Sub
            GeometryHelpers.Array_RemoveItem(Line.Points, Index)
        End Sub
    End Class



End Module
