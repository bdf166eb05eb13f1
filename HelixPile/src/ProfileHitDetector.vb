''' <summary>
''' Hit-tests a point given in model coordinates (gX, gY) against profile items: borings, anchor
''' supports, surcharges, line loads, the water level and stage points. List-level functions walk
''' their collection and return the index of the first item whose per-item test passes, or −1; the
''' per-item tests return Boolean. Tolerances are either fixed model distances or screen distances
''' divided by the drawing scale, such as 167 / Max(Min(YScale, XScale), 9). Several searches sit in
''' Try blocks that swallow errors, leaving −1 or the last value set. Two further handlers dispatch
''' context-menu commands and check-list operations.
''' </summary>
Module ProfileHitDetector
    '''<summary>
    '''This function is used to detect if point is on any Boring position
    ''' </summary>
    Public Function DetectBorings(ByRef Borings() As BoringHelpers.Boring, ByRef vp As GraphDrawing2.GraphSettings, ByRef gX As Double, ByRef gY As Double) As Integer
        Dim i As Integer
        ' The count comes from CountryLookup.Project3D.Borings rather than the Borings argument.
        ' The loop starts at 1, so index 0 is never tested.
        Dim n As Integer = CountryLookup.Project3D.Borings.Count - 1
        DetectBorings = -1
        For i = 1 To n
            ' The box spans 20 screen units right of the boring's X, converted to model units
            ' (XScale 4 gives 5), and vertically from the view bottom Ymin up to the first
            ' elevation EL(1).
            If gX >= Borings(i).X And gX <= Borings(i).X + (20 / vp.XScale) Then
                If gY <= Borings(i).EL(1) And gY >= vp.Ymin Then
                    DetectBorings = i : Exit For
                End If
            End If
        Next
    End Function

    '''<summary>
    '''This function is used to detect if point is on any Support position
    ''' </summary>
    Public Function DetectSupport(ByRef ds As SummaryTableBuilder.DesignSection, ByRef sy As GraphDrawing2.GraphSettings, ByRef gX As Double, ByRef gY As Double) As Integer
        Dim i As Integer
        Dim m, lt, xx, zz, b, ang, ppx, ppz, yc As Double
        Dim n As Integer = ds.Anchors3.Count - 1
        DetectSupport = -1
        If n < 0 Then Exit Function
        Dim tol As Double = 17.5 : If ds.Geometry.UnitSystem = 3 Then tol = 0.7874
        Dim fx As Double = sy.XScale : Dim fy As Double = sy.YScale
        For i = 0 To n
            ' The anchor is a straight segment from its head (X, Z) back along its angle by Lfix +
            ' Lfree. A head at (0, 0) with 30° and length 10 gives the far end at about (−8.66,
            ' −5).
            ang = ds.Anchors3(i).Angle * Math.PI / 180
            lt = ds.Anchors3(i).Lfix + ds.Anchors3(i).Lfree
            ppx = ds.Anchors3(i).X() : ppz = ds.Anchors3(i).Z()
            xx = ppx - lt * Math.Cos(ang)
            zz = ppz - lt * Math.Sin(ang)
            ' The tolerance restarts at 17.5 for each anchor before the pile-type overrides below.
            tol = 17.5
            ' Pile types 2, 3 and 4 set the band from screen distances divided by the scale. Types
            ' 3 and 4 also replace the horizontal extent with fixed pixel offsets around X.
            Select Case ds.Anchors3(i).MyPile.Type
                Case 2
                    tol = 15 / fy
                Case 3
                    xx = ds.Anchors3(i).X() - 245 / fx
                    ppx = ds.Anchors3(i).X() + 245 / fx
                    tol = 245 / fy
                Case 4
                    xx = ds.Anchors3(i).X() - 15 / fx
                    ppx = ds.Anchors3(i).X() + 245 / fx
                    tol = 245 / fy
            End Select
            ' Swaps the ends so xx ≤ ppx, letting the range test work for anchors pointing either
            ' way.
            If ppx < xx Then
                b = xx : yc = zz : xx = ppx : zz = ppz : ppx = b : ppz = yc
            End If
            If gX >= xx And gX <= ppx Then
                m = 0
                ' A vertical segment keeps slope 0, so its level is simply zz.
                If xx <> ppx Then
                    m = (ppz - zz) / (ppx - xx)
                End If
                yc = zz + m * (gX - xx)
                ' A hit is a gY within tol of the segment level interpolated at gX.
                If gY <= yc + tol And gY >= yc - tol Then DetectSupport = i : Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Detect if a point is on a Distributed Surcharge
    ''' </summary>
    Public Function DetectSurcharges(ByRef ds As SummaryTableBuilder.DesignSection, ByRef stg As Integer, ByRef gX As Double, ByRef gY As Double) As Integer
        Dim i As Integer
        DetectSurcharges = -1
        Try
            ' Per-item tests run in the order surface, wall, then combined; the first pass returns
            ' that surcharge's index.
            For i = 0 To ds.Surcharges.Count - 1
                If ds.Surcharges(i).IsSurface Then
                    If DetectSurfaceSurcharge(ds.Surcharges(i), stg, gX, gY, ds) Then DetectSurcharges = i : Exit Function
                End If

                If ds.Surcharges(i).IsOnWall Then
                    If DetectWallSurcharge(ds.Surcharges(i), stg, gX, gY, ds) Then DetectSurcharges = i : Exit Function
                End If

                If ds.Surcharges(i).IsOnWall = True And ds.Surcharges(i).IsSurface = True Then
                    If DetectSurcharge(ds.Surcharges(i), stg, gX, gY, ds) Then DetectSurcharges = i : Exit Function
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Detect if a point is on a specific Linear Load
    ''' </summary>
    Public Function DetectLineLoads(ByRef s As SummaryTableBuilder.DesignSection, ByRef stg As Integer, ByRef gX As Double, ByRef gY As Double) As Integer
        Dim i As Integer
        DetectLineLoads = -1
        Try
            ' Returns the first line load whose box around its stage position contains the point.
            For i = 0 To s.LineLoads.Count - 1
                If DetectLineLoad(s.LineLoads(i), stg, gX, gY, s) Then DetectLineLoads = i : Exit Function
            Next
        Catch ex As Exception
        End Try
    End Function

    '''<summary>
    '''This function is used to detect if Water Table is Selected
    ''' </summary>
    Public Function DetectWater(ByRef s As SummaryTableBuilder.DesignSection, ByRef stg As Integer, ByRef gX As Double, ByRef gY As Double) As Integer
        Dim i As Integer
        DetectWater = -1
        Try
            ' On a hit the function returns i, which is never assigned here, so a hit yields 0 and
            ' a miss −1.
            If DetectGroundWater(s.Stages(stg).WaterData, stg, gX, gY, s) Then DetectWater = i
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Detect if a point is on a specific Surface Surcharge
    ''' </summary>
    Public Function DetectSurfaceSurcharge(ByRef spr As SurchargeCalculations.Surcharge, ByVal stg As Integer, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Boolean
        Dim tol As Double = 9, Dx2 As Double = 9, i, yc As Integer, ma As Double, towall As Boolean = False, n As Integer = 0
        DetectSurfaceSurcharge = False
        If spr.IsSurface Then
            ' A zero-width surcharge is widened 9 units to the left for the test. towall records
            ' this so the ByRef surcharge is restored at the end.
            If spr.X1 = spr.X2 Then
                spr.X1 = spr.X2 - Dx2
                towall = True
            End If
            Dim li, yi As Double, xn(), yn() As Double
            If spr.X1 <= gX And spr.X2 >= gX Then
                ' Builds a polyline from (X1, Z1), through the stage's left-surface points lying
                ' between X1 and X2, to (X2, Z2). The loop stops one short of the last surface
                ' point.
                ReDim xn(0), yn(0)
                xn(0) = spr.X1 : yn(0) = spr.Stages(stg).Z1
                For i = 0 To ds.Stages(stg).LeftSurface.GetUpperBound(0) - 1
                    li = ds.Stages(stg).LeftSurface(i).X : yi = ds.Stages(stg).LeftSurface(i).Y
                    If li >= spr.X1 And li <= spr.X2 Then
                        n += 1
                        ReDim Preserve xn(n), yn(n)
                        xn(n) = li : yn(n) = yi
                    End If
                Next
                n += 1
                ReDim Preserve xn(n), yn(n)
                xn(n) = spr.X2 : yn(n) = spr.Stages(stg).Z2
                For i = 0 To n - 1
                    Try
                        ' Equal x gives slope 0, so the level is that segment's starting height.
                        If xn(i + 1) <> xn(i) Then
                            ma = (yn(i + 1) - yn(i)) / (xn(i + 1) - xn(i))
                        Else
                            ma = 0
                        End If
                    Catch
                        ma = 0
                    End Try

                    ' Each segment's line is evaluated at gX; the first one within ±9 of gY counts
                    ' as a hit.
                    yc = yn(i) + ma * (gX - xn(i))
                    If gY <= yc + tol And gY >= yc - tol Then DetectSurfaceSurcharge = True : Exit For
                Next
            End If
        End If
        If towall Then spr.X1 += Dx2
    End Function

    ''' <summary>
    ''' Detect if a point is on a specific Inter Stage Surcharge
    ''' </summary>
    Public Function DetectSurcharge(ByVal spr As SurchargeCalculations.Surcharge, ByVal stg As Integer, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Boolean
        ' The tolerance is 9, or 2.5 when UnitSystem is 3.
        Dim tol As Double = 9, i, yc As Integer, ma As Double
        If ds.Geometry.UnitSystem = 3 Then tol = 2.5
        DetectSurcharge = False
        ' Applies only to surcharges flagged both surface and on-wall. The single line from (X1,
        ' Z1) to (X2, Z2) is evaluated at gX.
        If spr.IsSurface And spr.IsOnWall Then
            If spr.X1 <= gX And spr.X2 >= gX Then
                Dim xn(2), yn(2) As Double
                xn(0) = spr.X1 : yn(0) = spr.Stages(stg).Z1
                xn(1) = spr.X2 : yn(1) = spr.Stages(stg).Z2
                i = 0
                Try
                    ma = (yn(i + 1) - yn(i)) / (xn(i + 1) - xn(i))
                Catch
                    ma = 0
                End Try
                yc = yn(i) + ma * (gX - xn(i))
                If gY <= yc + tol And gY >= yc - tol Then DetectSurcharge = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Detect if a point is on a specific Wall Surcharge
    ''' </summary>
    Public Function DetectWallSurcharge(ByVal spr As SurchargeCalculations.Surcharge, ByVal stg As Integer, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Boolean
        Dim tol As Double = 9
        If ds.Geometry.UnitSystem = 3 Then tol = 2.5
        DetectWallSurcharge = False
        Dim i As Integer = 0
        ' Wall surcharges are treated as vertical: a hit needs gX within tol of X1 and gY between
        ' Z2 at the bottom and Z1 at the top for the stage.
        If spr.IsOnWall Then
            If spr.X1 <= gX + tol And spr.X1 >= gX - tol Then
                Dim xn(0), yn(0) As Double
                xn(0) = spr.X1 : yn(0) = spr.Stages(stg).Z1
                i += 1
                ReDim Preserve xn(i), yn(i)
                xn(i) = spr.X2 : yn(i) = spr.Stages(stg).Z2
                If gY <= spr.Stages(stg).Z1 And gY >= spr.Stages(stg).Z2 Then DetectWallSurcharge = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Detect if a point is on a specific perimeter surcharge
    ''' </summary>
    Public Function DetectLineLoad(ByVal spl As LineLoads.LineLoad, ByRef stg As Integer, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Boolean
        ' 167 screen units become model units using the smaller scale, floored at 9. Scales of 20
        ' and 40 give 167/20 = 8.35, while any scale at or below 9 gives the upper limit 167/9 ≈
        ' 18.6.
        Dim tol As Double = 167 / System.Math.Max(System.Math.Min(ds.GroundProfile.YScale, ds.GroundProfile.XScale), 9)
        Dim xc, yc As Double
        DetectLineLoad = False
        ' The box is centred on the load's X and its level for stage stg.
        yc = spl.ZPositions(stg)
        xc = spl.XPosition
        If gX <= xc + tol And gX >= xc - tol Then
            If gY >= yc - tol And gY <= yc + tol Then DetectLineLoad = True
        End If
    End Function

    '''<summary>
    '''This function is used to detect if point is on stage point
    ''' </summary>
    Public Function DetectStagePointL(ByVal vs As StageListHelpers.StageSettings, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Integer
        Dim tol As Double = 9
        tol = 167 / System.Math.Max(System.Math.Min(ds.GroundProfile.YScale, ds.GroundProfile.XScale), 9)
        Dim i As Integer
        DetectStagePointL = -1
        ' Returns the first left-surface vertex whose square box contains the point.
        For i = 0 To vs.LeftSurface.GetUpperBound(0)
            If gY >= vs.LeftSurface(i).Y - tol And gY <= vs.LeftSurface(i).Y + tol Then
                If gX >= vs.LeftSurface(i).X - tol And gX <= vs.LeftSurface(i).X + tol Then
                    DetectStagePointL = i : Exit Function
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Detect if a point is on the ground water 
    ''' </summary>
    Public Function DetectGroundWater(ByVal pp As FlowBoundaryHelpers.AnalysisOptions, ByVal stg As Integer, ByVal gX As Double, ByVal gY As Double, ByRef ds As SummaryTableBuilder.DesignSection) As Boolean
        Dim tol As Double = 9
        tol = 167 / System.Math.Max(System.Math.Min(ds.GroundProfile.YScale, ds.GroundProfile.XScale), 9)
        DetectGroundWater = False
        ' Only the level is tested; gX plays no part.
        If gY <= pp.Z + tol And gY >= pp.Z - tol Then DetectGroundWater = True
    End Function

    ''' <summary>
    ''' Dtect if a point is on stage point
    ''' </summary> 
    Public Function DetectPoint(ByRef gx As Double, ByRef gy As Double, ByRef xc As Double, ByRef yc As Double, ByRef p As GraphDrawing2.GraphSettings) As Boolean
        Dim tol As Double = 9
        ' Same conversion as the other tests, using scales from the supplied GraphSettings.
        tol = 167 / System.Math.Max(System.Math.Min(p.YScale, p.XScale), 9)
        DetectPoint = False
        If gy >= yc - tol And gy <= yc + tol Then
            If gx >= xc - tol And gx <= xc + tol Then
                DetectPoint = True
            End If
        End If
    End Function

    'Handles the Item click event
    Sub Handle_ItemContextCommand(ByVal ItemOption As Integer, ByVal PointSelected As Integer, ByRef TheActionSelected As Integer, ByRef Stage As Integer, ByRef LineType As Integer, ByRef CurrentSection As SummaryTableBuilder.DesignSection)
        Try
            ' Only action 2 does any work; every other action, and every other option under action
            ' 2, has no effect.
            If TheActionSelected <> 2 Then
                Select Case ItemOption
                    Case 0
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                    Case 6
                    Case 7
                    Case 8
                    Case 9
                    Case 10
                End Select
            Else
                Select Case ItemOption
                    Case 0
                        ' Option 0 finds the parent design section of the selected load case and
                        ' opens the line-load editor for the chosen point and stage. ShowNews is
                        ' set only when the editor reports accepted values.
                        Dim ac() As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(), myparent As Integer = MOD_DesignSection.GetMyDSparent(ac, UnitConversions.SelectedLoadCase)
                        Dim Frm As New HelixPile.FRM_EditLineLoad(PointSelected, Stage, myparent)
                        If Frm.GetValues = True Then UnitConversions.ShowNews = True
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Handles the ItemOption
    Sub Handle_ItemOptions(ByRef Combobox As Object, ByRef ActionSelected As Integer, ByRef CurrentOption As Integer, ByRef ObjectNo As Integer, ByRef SetVal As Integer)


        Try
            ' Combobox is late-bound, so SetItem, ItemsCount and GetItemValue are resolved at run
            ' time. The option index is clamped to the item count: CurrentOption 12 with 10 items
            ' gives Fi = 10.
            Dim TotalItems As Integer = Combobox.SetItem.ItemsCount(0), Fi As Integer = Math.Min(CurrentOption, TotalItems), i As Integer
            Select Case ActionSelected
                Case 1 'Set Item
                    Combobox.SetItem(Fi) = True
                Case 2 'UnSet Item
                    Combobox.SetItem(Fi) = False
                Case 3 'Get Val
                    Combobox.GetItemValue(SetVal)
                Case 4 'Set Items upto
                    ' Cases 4 and 5 run from Fi to the count, 6 and 7 from 0 to Fi, and 8 and 9
                    ' from 0 to the count. All bounds are inclusive at both ends.
                    For i = Fi To TotalItems
                        Combobox.SetItem(i) = True
                    Next
                Case 5 'UnSet Items upto
                    For i = Fi To TotalItems
                        Combobox.SetItem(i) = False
                    Next
                Case 6 'Set all box items
                    For i = 0 To Fi
                        Combobox.SetItem(i) = True
                    Next
                Case 7 'UnSet all box items
                    For i = 0 To Fi
                        Combobox.SetItem(i) = False
                    Next
                Case 8 'Set All items
                    Fi = TotalItems
                    For i = 0 To Fi
                        Combobox.SetItem(i) = True
                    Next
                Case 9 'UnSet All items
                    Fi = TotalItems
                    For i = 0 To Fi
                        Combobox.SetItem(i) = False
                    Next
            End Select
        Catch ex As Exception
        End Try
    End Sub
End Module
