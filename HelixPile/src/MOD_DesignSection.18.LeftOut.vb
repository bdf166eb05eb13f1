' Manages the construction stages of a design section: appending, inserting, deleting, copying and
' pasting a stage. Each operation first reshapes the stage array passed by reference. It then
' keeps the section's per-stage collections in step (layer lines, pore pressure lines, supports,
' surcharges, line loads, groundwater data and footings) so their stage indices keep matching that
' array. InsertStage builds on AddStage by appending a copy of the last stage and then shifting
' data one place up, while DeleteStage shifts data one place down before the arrays are shrunk.
' Many per-collection updates run inside their own Try blocks whose errors are ignored, so one
' failing collection does not stop the rest.
Imports System.Drawing.Drawing2D
Imports HelixPile.ModMain
Imports HelixPile.MODgraphs
Imports HelixPile.ModBorings
Imports HelixPile.MODsettlements
Imports HelixPile.MODwater
Imports HelixPile.MODsections
Imports HelixPile.MOD_Footings
Imports System.Linq
Imports DevExpress.XtraReports.UI

Partial Module MOD_DesignSection
    Partial Public Class DesignSection


        ' Add stage
        Public Sub AddStage(ByRef ST() As StageListHelpers.StageSettings, ByVal MyN As Integer)
            Dim i As Integer
            Dim N1 As Integer

            ' MyN is the index of the new stage, so the array grows by one only when MyN is one
            ' past the current upper bound; N1 first points at the previous stage, whose surface
            ' serves as the template.
            N1 = MyN - 1
            'Redim Stages
            ReDim Preserve ST(MyN)
            'Initialize new stage, when needed
            If ST(MyN) Is Nothing Then ST(MyN) = New StageListHelpers.StageSettings()

            'Name
            If LangNumber <> 1 Then
                ' Stage names are "Fase n" when LangNumber is 1 and "Stage n" otherwise, e.g. MyN
                ' = 3 gives "Stage 3" for any other language number.
                ST(MyN).Name = "Stage " & MyN
            Else
                ST(MyN).Name = "Fase " & MyN
            End If

            'Copy surface of previous stage to new stage
            N1 = ST(N1).LeftSurface.GetUpperBound(0)
            ' N1 now holds the upper bound of the previous stage's surface points, so the new
            ' surface gets exactly as many points, e.g. indices 0 to 5 for six points.
            ReDim Preserve ST(MyN).LeftSurface(N1)
            For i = 0 To N1
                ST(MyN).LeftSurface(i) = ST(MyN - 1).LeftSurface(i)
            Next i
            'Copy stage properties from previous stage to new stage
            CopyStage_Methods(ST(MyN - 1), ST(MyN), True, True, True)
            ' Reference factors are switched off for the new stage even though the other methods
            ' were copied from the previous one.
            ST(MyN).UseReferenceFactors = False
            ST(MyN).IncludeInReport = ST(MyN - 1).IncludeInReport
            ' Whatever was copied from the previous stage, the new stage ends up included in the
            ' report.
            ST(MyN).IncludeInReport = True

            ' Each layer line gets a slot for the new stage; any exception is swallowed so pore
            ' pressure lines, supports and loads are still extended.
            Try
                N1 = LayerLines.Count - 1
                For i = 0 To N1
                    LayerLines(i).AddStage(MyN)
                Next i
            Catch ex As Exception

            End Try

            Try
                N1 = PorePressureLines.Count - 1
                For i = 0 To N1
                    PorePressureLines(i).AddStage(MyN)
                Next i
            Catch ex As Exception

            End Try
            ' Each support is extended inside its own Try, so one failing support does not keep
            ' the others from getting the stage.
            For Each MyPile In Supports
                Try
                    MyPile.AddStage(MyN)
                Catch ex As Exception

                End Try
            Next

            'Add stage for surcharges
            Try
                AddStageForSurcharges(Surcharges, MyN)
            Catch ex As Exception
            End Try

            'Add stage for LineLoads
            Try
                AddStageForLineLoads(LineLoads, MyN)
            Catch ex As Exception
            End Try

            'Groundwater
            N1 = MyN
            ' N1 is reset to MyN here; groundwater data of the previous stage is copied into the
            ' new stage's WaterData.
            ST(N1 - 1).WaterData.CopyTo(ST(N1).WaterData, True, True)

            'Add Footing stage
            Try
                With ST(N1)
                    ' The new stage starts when the previous one ends and lasts 30 days with no
                    ' overlap, so a previous end on day D gives an end on day D + 30.
                    .Stage_StartDate = ST(N1 - 1).Stage_EndDate
                    .Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(N1).Stage_StartDate)
                    .Stage_Overlap = 0
                    .Stage_Duration = 30
                End With

            Catch ex As Exception
                ' If the previous stage's dates cannot be used, the same 30-day window is started
                ' at today's date instead.
                With ST(N1)
                    .Stage_StartDate = Date.Today
                    .Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(N1).Stage_StartDate)
                    .Stage_Overlap = 0
                    .Stage_Duration = 30
                End With
            End Try

            ' Footings receive the new stage last, after all stage data including dates is in
            ' place, and get this section passed in.
            For Each MyFooting In Footings
                MyFooting.Add_Stage(N1, Me)
            Next

            'New number of stages in design section
            Nstages = ST.GetUpperBound(0)
        End Sub

        ' Add stage for first run (similar to AddStage, but just for 1st run) Note. This is to make code cleaner
        Public Sub AddStage_ForStage(ByRef ST() As StageListHelpers.StageSettings, ByVal MyN As Integer, ByVal CopyCustomSlopes As Boolean)
            Dim i As Integer
            Dim N1 As Integer

            ' Unlike AddStage, this only grows the array and copies surface, methods and dates; it
            ' neither names nor creates the stage object and leaves layer lines, loads, supports,
            ' water and footings unchanged, so ST(MyN) must already be an object when MyN is past
            ' the old upper bound.
            N1 = MyN - 1
            'Redim Stages
            ReDim Preserve ST(MyN)

            'Copy surface of previous stage to new stage
            N1 = ST(N1).LeftSurface.GetUpperBound(0)
            ReDim Preserve ST(MyN).LeftSurface(N1)
            For i = 0 To N1
                ST(MyN).LeftSurface(i) = ST(MyN - 1).LeftSurface(i)
            Next i

            'Copy stage properties from previous stage to new stage
            ST(MyN).UseReferenceFactors = False
            ' CopyCustomSlopes is passed as the last flag, so the caller decides whether custom
            ' slopes follow the other copied methods.
            CopyStage_Methods(ST(MyN - 1), ST(MyN), True, True, CopyCustomSlopes)

            'Add Footing stage
            N1 = MyN
            Try
                With ST(N1)
                    ' Same 30-day scheduling as AddStage, falling back to today's date when the
                    ' previous end date cannot be used.
                    .Stage_StartDate = ST(N1 - 1).Stage_EndDate
                    .Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(N1).Stage_StartDate)
                    .Stage_Overlap = 0
                    .Stage_Duration = 30
                End With

            Catch ex As Exception
                With ST(N1)
                    .Stage_StartDate = Date.Today
                    .Stage_EndDate = DateAdd(DateInterval.Day, 30, ST(N1).Stage_StartDate)
                    .Stage_Overlap = 0
                    .Stage_Duration = 30
                End With
            End Try
        End Sub


        'Add stage for surchages
        Public Sub AddStageForSurcharges(ByRef MySU As List(Of MOD_Surcharges.Surcharge), MyN As Integer)

            ' Each surcharge extends its own stage data; MyN is not passed on because
            ' Surcharge.AddStage takes no index.
            For i As Integer = 0 To MySU.Count - 1
                Call MySU(i).AddStage()
            Next

        End Sub
        'Add stage for all line loads
        Public Sub AddStageForLineLoads(ByRef MyL As List(Of LineLoads.LineLoad), MyN As Integer)
            Dim N1 As Integer

            ' Example: with MyN = 3 each per-stage array is grown to index 3 and entry 3 copies
            ' entry 2, so a new stage starts with the previous stage's activity, position and
            ' loads.
            N1 = MyN - 1
            For i As Integer = 0 To MyL.Count - 1
                ReDim Preserve MyL(i).IsActive(MyN)
                ReDim Preserve MyL(i).ZPositions(MyN)
                ReDim Preserve MyL(i).PxLoads(MyN)
                ReDim Preserve MyL(i).PzLoads(MyN)
                MyL(i).IsActive(MyN) = MyL(i).IsActive(N1)
                MyL(i).ZPositions(MyN) = MyL(i).ZPositions(N1)
                MyL(i).PxLoads(MyN) = MyL(i).PxLoads(N1)
                MyL(i).PzLoads(MyN) = MyL(i).PzLoads(N1)
            Next
        End Sub

        'Delete stage
        Public Sub DeleteStage(ByRef ST() As StageListHelpers.StageSettings, ByVal MyN As Integer)
            Dim i As Integer

            ' The old upper bound is captured before Del_Stage shrinks the array, because
            ' supports, line loads and surcharges are given the stage count from before the
            ' deletion.
            Dim N1 As Integer = ST.GetUpperBound(0)

            ' With only stage 0 present nothing is deleted, so a section keeps at least one stage.
            If ST.GetUpperBound(0) > 0 Then

                'Delete stage of all stages
                Try
                    Call Del_Stage(ST, MyN, True)
                Catch ex As Exception
                    MsgBox(ex.ToString, 0 + 0, MyProgName & ": Error deleting stage for stage options")
                End Try

                'Delete stage of soil layer
                Try
                    For i = 0 To LayerLines.Count - 1
                        Call LayerLines(i).RemoveStage(MyN)
                    Next i
                Catch ex As Exception

                End Try

                'Delete stage of pore pressure lines
                Try
                    For i = 0 To PorePressureLines.Count - 1
                        Call PorePressureLines(i).RemoveStage(MyN)
                    Next i
                Catch ex As Exception

                End Try

                For Each MyPile In Supports
                    ' Support deletions are not wrapped in a Try, so an exception here ends the
                    ' method before loads and footings are updated.
                    Call MyPile.DeleteStage(MyN, N1)
                Next

                'Delete stage of LineLoads
                Try
                    Dim n_MyL As Integer = LineLoads.Count - 1
                    Call Del_Stage_LineLoads(LineLoads, MyN, N1)
                Catch ex As Exception

                End Try


                'Now for offshore line loads, based on surfaceline
                Try
                    For i = 0 To LineLoads.Count - 1
                        If LineLoads(i).IsSurface Then
                            ' Surface-based line loads are re-fitted to the stage surfaces that
                            ' remain after the shift.
                            Call AdjustSurfaceLineLoad(LineLoads(i), Me.Stages, Me)
                        End If
                    Next i
                Catch ex As Exception
                End Try

                'Delete stage of surcharges
                If Surcharges.Count > 0 Then
                    ' Unlike line loads, surcharges also drop their value when MyN is the last
                    ' stage, since Del_Stage_Surcharges accepts MyN equal to the old upper bound.
                    Call Del_Stage_Surcharges(Surcharges, MyN, N1)
                End If

                'Now for offshore surcharges, based on surfaceline
                Try
                    For i = 0 To Surcharges.Count - 1
                        If Surcharges.Item(i).IsSurface Then
                            Call AdjustSurfaceSurcharge(Surcharges(i), Stages, Me)
                        End If
                    Next i
                Catch ex As Exception
                End Try

                'Delete stage of Footings #973
                For Each MyFooting In Footings
                    ' Footings are updated last and get this section passed in, after stages and
                    ' loads already reflect the deletion.
                    MyFooting.DeleteStage(MyN, Me)
                Next
            End If

        End Sub

        'Delete stage of all ST variables at allotted stage = MyN
        Public Sub Del_Stage(ByRef ST() As StageListHelpers.StageSettings, ByVal MyN As Integer, ByRef IncludeCustomSlopes As Boolean)
            Dim i, j, k, N1 As Integer
            N1 = ST.GetUpperBound(0)

            ' Example: upper bound 3 and MyN = 1 copies stage 2 into 1 and stage 3 into 2, then
            ' drops index 3; when MyN is the last stage only the trim is done.
            If MyN < N1 Then
                'Shift stages after MyN one place downwards
                For i = MyN To N1 - 1
                    Dim j_ As Integer = i + 1
                    'Surface
                    j = ST(j_).LeftSurface.GetUpperBound(0)

                    ST(i).Name = ST(j_).Name
                    CopyStage_Methods(ST(j_), ST(i), True, True, IncludeCustomSlopes)
                    ST(i).IncludeInReport = ST(j_).IncludeInReport

                    'Now surface lines
                    ReDim Preserve ST(i).LeftSurface(j)
                    ' The target surface is resized to the source's point count before the X and Y
                    ' values are copied point by point.
                    For k = 0 To j
                        ST(i).LeftSurface(k).Y = ST(j_).LeftSurface(k).Y
                        ST(i).LeftSurface(k).X = ST(j_).LeftSurface(k).X
                    Next
                Next

                ReDim Preserve ST(N1 - 1)

            Else
                ReDim Preserve ST(N1 - 1)
            End If
        End Sub

        'Delete stage of all LineLoads from list L at allotted stage = MyN
        Public Sub Del_Stage_LineLoads(ByRef L As List(Of LineLoads.LineLoad), ByVal MyN As Integer, ByVal nST As Integer)
            Dim i, j, k, N1 As Integer

            ' Only when MyN lies before the last stage are entries shifted down and every
            ' per-stage array trimmed to nST - 1; e.g. nST = 3 and MyN = 0 moves entries 1..3 to
            ' 0..2 and drops index 3.
            N1 = L.Count - 1
            'If MyN is < total number of stages then shift all ST variables up
            If MyN < nST Then
                'Copy stage properties from MyN+1 to MyN. Do this only when MyN< Number of last stage

                For j = 0 To N1
                    For i = MyN To nST - 1
                        k = i + 1
                        L(j).IsActive(i) = L(j).IsActive(k)
                        L(j).PxLoads(i) = L(j).PxLoads(k)
                        L(j).PzLoads(i) = L(j).PzLoads(k)
                        L(j).ZPositions(i) = L(j).ZPositions(k)
                    Next i

                    'Dimension last stage to nST -1
                    i = nST - 1
                    ReDim Preserve L(j).IsActive(i)
                    ReDim Preserve L(j).PxLoads(i)
                    ReDim Preserve L(j).PzLoads(i)
                    ReDim Preserve L(j).ZPositions(i)

                Next j
            End If

        End Sub

        'Delete stage of all Surcharges from list L at allotted stage = MyN
        Public Sub Del_Stage_Surcharges(ByRef S As List(Of MOD_Surcharges.Surcharge), ByVal MyN As Integer, ByVal nST As Integer)
            Dim N1 As Integer = S.Count - 1

            'If MyN is <= total number of stages then remove the stage value and shift the later ones up
            If MyN <= nST Then

                For j = 0 To N1
                    ' Q is a list, so RemoveAt both drops the value for MyN and moves the values
                    ' of later stages down one index.
                    S(j).Q.RemoveAt(MyN)
                Next

            End If
        End Sub

        'Insert stage
        Public Sub InsertStage(ByRef ST() As StageListHelpers.StageSettings, ByVal MyN As Integer)
            'Add stage to arrays
            Dim n1, i As Integer
            Dim NameLT As String

            ' n1 keeps the old upper bound; when inserting at the last stage its name is saved
            ' because AddStage will create a copy after it.
            Nstages = ST.GetUpperBound(0)
            n1 = Nstages
            If MyN = n1 Then
                NameLT = Stages(MyN).Name
            End If

            'First increase size of stage arrays
            Nstages = Nstages + 1
            ' AddStage appends a copy of the last stage at the new upper bound, which also gives
            ' every collection its extra slot before the shift below.
            Call AddStage(Stages, Nstages)

            'Then copy stages from MyN downwards
            If MyN < n1 Then
                ' Walking from the top down, each stage above MyN takes over the data of the one
                ' below it, e.g. new upper bound 4 and MyN = 1 copies 3 to 4, 2 to 3 and 1 to 2,
                ' leaving stage 1 as the copy that becomes the new stage.
                For i = Nstages To MyN + 1 Step -1
                    'Surface Name
                    Stages(i).Name = Stages(i - 1).Name
                    'Surface
                    CopyStage_Surface(ST, i - 1, i)

                    'Now surcharges
                    Try
                        Call CopyStage_Surcharges(Surcharges, (i - 1), i)
                        ' Surface loads are re-fitted after each copy because the surface of stage
                        ' i has just changed.
                        Call AdjustSurfaceLoads(Me)
                    Catch ex As Exception

                    End Try

                    'Now LineLoads
                    Try
                        Dim n_MyL As Integer = LineLoads.Count - 1
                        Call CopyStage_LineLoads(LineLoads, i - 1, i)
                    Catch ex As Exception

                    End Try

                    'Now Water
                    Try
                        Call CopyStage_Water((i - 1), i)
                    Catch ex As Exception

                    End Try

                    For Each MyPile In Supports
                        Try
                            MyPile.MyPile.CopyStage(i - 1, i)
                        Catch ex As Exception

                        End Try
                    Next
                Next i

                'StartDate EndDate
                Try
                    ' The inserted stage gets zero duration and no overlap, starting and ending
                    ' where the following stage starts.
                    Stages(MyN).Stage_StartDate = Stages(MyN + 1).Stage_StartDate
                    Stages(MyN).Stage_EndDate = Stages(MyN + 1).Stage_StartDate
                    Stages(MyN).Stage_Duration = 0
                    Stages(MyN).Stage_Overlap = 0
                Catch ex As Exception

                End Try

            End If

            'Then Piles
            For Each MyPile In Supports
                ' Supports are also told about the insertion at MyN, on top of the slot AddStage
                ' gave them and the per-stage copies above.
                MyPile.InsertStage(MyN)
            Next

            'Modify name of stage
            Stages(MyN).Name = ("New stage " & MyN)

            'Modify name of previous n1 stage
            If MyN = n1 Then
                ' Inserting at the last stage keeps the old last stage at MyN under the new name;
                ' its saved name goes to the appended copy, so the new stage sits just before it.
                i = Stages.GetUpperBound(0)
                Stages(i).Name = NameLT
            End If

        End Sub

        Public Sub CopyStage_Surface(ByRef ST() As StageListHelpers.StageSettings, MyN1 As Integer, MyN2 As Integer)
            Dim i As Integer

            ' Points are copied by element assignment, and the method flags passed below leave
            ' custom slopes untouched.
            Dim n1 As Integer = ST(MyN1).LeftSurface.GetUpperBound(0)
            ReDim Preserve ST(MyN2).LeftSurface(n1)
            For i = 0 To n1
                ST(MyN2).LeftSurface(i) = ST(MyN1).LeftSurface(i)
            Next i

            'Copy stage properties from previous stage to new stage
            CopyStage_Methods(ST(MyN1), ST(MyN2), False, True, False)
        End Sub

        ''' <summary>
        ''' Same surface copy as CopyStage_Surface but between two stage objects, with the method
        ''' copy made optional.
        ''' </summary>
        Public Sub CopyStage_Surfaces(ByRef ST1 As StageListHelpers.StageSettings, ByRef ST2 As StageListHelpers.StageSettings, ByRef CopyMethodsB As Boolean)
            Dim i As Integer

            Dim n1 As Integer = ST1.LeftSurface.GetUpperBound(0)
            ReDim Preserve ST2.LeftSurface(n1)
            For i = 0 To n1
                ST2.LeftSurface(i) = ST1.LeftSurface(i)
            Next i

            'Copy stage properties from previous stage to new stage
            If CopyMethodsB Then
                CopyStage_Methods(ST1, ST2, False, True, False)
            End If

        End Sub

        Public Sub Copy_Surface(ByRef S1() As GraphDrawing2.DataPoint, ByRef S2() As GraphDrawing2.DataPoint)
            Dim i As Integer

            Dim n1 As Integer = S1.GetUpperBound(0)
            ' An empty source (upper bound -1) leaves S2 unchanged instead of resizing it.
            If n1 >= 0 Then
                ReDim Preserve S2(n1)
                For i = 0 To n1
                    S2(i).X = S1(i).X
                    S2(i).Y = S1(i).Y
                Next i
            End If
        End Sub

        Public Sub CopyStage_Surcharges(ByRef S As List(Of MOD_Surcharges.Surcharge), MyN1 As Integer, MyN2 As Integer)
            For i As Integer = 0 To S.Count - 1
                Call S(i).CopyStage(MyN1, MyN2)
            Next
        End Sub

        Public Sub CopyStage_LineLoads(ByRef L As List(Of LineLoads.LineLoad), MyN1 As Integer, MyN2 As Integer)
            Dim N1 As Integer = L.Count - 1
            Dim j2, j1 As Integer
            j1 = MyN1 : j2 = MyN2
            ' Target arrays must already reach index MyN2; nothing is resized here.
            For j = 0 To N1
                L(j).IsActive(j2) = L(j).IsActive(j1)
                L(j).PxLoads(j2) = L(j).PxLoads(j1)
                L(j).PzLoads(j2) = L(j).PzLoads(j1)
                L(j).ZPositions(j2) = L(j).ZPositions(j1)
            Next j
        End Sub

        Public Sub CopyStage_Water(ByVal MyN1 As Integer, ByVal MyN2 As Integer)
            Stages(MyN1).WaterData.CopyTo(Stages(MyN2).WaterData, True, True)
        End Sub

        'Paste stage N1 into stage N2 of design section DS
        'Surfaces, piles, surcharges, LineLoads and water are copied
        Public Sub PasteStage(N1 As Integer, N2 As Integer, ByRef DS As DesignSection)
            ' Pasting a stage onto itself does nothing.
            If N1 <> N2 Then
                Try
                    'Stages
                    If DS.Stages(N2) Is Nothing Then
                        ' A missing target stage is created before its surface is written.
                        DS.Stages(N2) = New StageListHelpers.StageSettings()
                    End If
                    'Surfaces
                    CopyStage_Surface(DS.Stages, N1, N2)

                    ' Each part has its own Try, so a failure in supports does not stop
                    ' surcharges, line loads or water; the outer Try catches errors from the
                    ' surface copy.
                    Try
                        'Pile
                        For Each MyPile In DS.Supports
                            MyPile.CopyStage(N1, N2)
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        'Surcharges
                        CopyStage_Surcharges(DS.Surcharges, N1, N2)
                        AdjustSurfaceLoads(DS)
                    Catch ex As Exception
                    End Try

                    Try
                        'LineLoads
                        Dim n_MyL As Integer = DS.LineLoads.Count - 1
                        CopyStage_LineLoads(DS.LineLoads, N1, N2)
                    Catch ex As Exception
                    End Try

                    Try
                        'Water
                        DS.Stages(N1).WaterData.CopyTo(DS.Stages(N2).WaterData, True, True)
                    Catch ex As Exception
                    End Try

                Catch ex As Exception

                End Try
            End If
        End Sub

    End Class

End Module
