Imports System.Drawing.Drawing2D

Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' Outlines every selected item of design section DS at stage iST with a 2-pixel pen in
    ''' MyColor. Each category sits in its own Try, so a missing or broken collection skips only
    ''' that category.
    ''' </summary>
    Public Function DrawSelectedPaths(ByRef g As Graphics, ByRef DS As SummaryTableBuilder.DesignSection, ByRef nDES As Integer, ByRef iST As Integer, ByRef MyColor As System.Drawing.Color)
        With DS
            Dim n As Integer
            Dim myP As New System.Drawing.Pen(MyColor)
            myP.Width = 2
            Try
                With .Stages(iST)
                    For n = 0 To .LeftSurface.GetUpperBound(0)
                        If .LeftSurface(n).DetectPath.IsEnabled = True Then
                            g.DrawPath(myP, .LeftSurface(n).DetectPath.Path)
                        End If
                    Next n
                End With
            Catch ex As Exception
            End Try
            Try
                If .UseCustomLineMode Then
                    For n = 0 To .SurfaceLines.Count - 1
                        If .SurfaceLines(n).DetectPath.IsEnabled = True Then
                            .SurfaceLines(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End If
            Catch ex As Exception
            End Try
            Try
                If .AlternateSurfaceLines IsNot Nothing Then
                    For n = 0 To .AlternateSurfaceLines.Count - 1
                        If .AlternateSurfaceLines(n).DetectPath.IsEnabled = True Then
                            .AlternateSurfaceLines(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End If
            Catch ex As Exception
            End Try
            Try
                With .Stages(iST)
                    For n = 0 To .SurfaceLineList.Count - 1
                        If .SurfaceLineList(n).DetectPath.IsEnabled = True Then
                            .SurfaceLineList(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End With
            Catch ex As Exception
            End Try
            ' Mode 0 draws supports, their load groups and the trapezoidal combinations. Mode 1
            ' draws pile caps and the piles inside them.
            If .DeepFNDanalysisMode = 0 Then
                Try
                    For n = 0 To .Anchors3.Count - 1
                        If .Anchors3(n).MyPile.DetectPath.IsEnabled = True Then
                            g.DrawPath(myP, .Anchors3(n).MyPile.DetectPath.Path)
                        End If
                    Next n
                Catch ex As Exception
                End Try
                Try
                    For n = 0 To .Anchors3.Count - 1
                        If .Anchors3(n).MyLoads.DetectPath.IsEnabled = True Then
                            g.DrawPath(myP, .Anchors3(n).MyLoads.DetectPath.Path)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    For n = 0 To .Anchors3(0).myLoadsTrap.myLoads.Count - 1
                        If .Anchors3(0).myLoadsTrap.Combinations(n).DetectPath.IsEnabled = True Then
                            g.DrawPath(myP, .Anchors3(0).myLoadsTrap.Combinations(n).DetectPath.Path)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            If .DeepFNDanalysisMode = 1 Then
                Try
                    For Each myF As FootingModule.Footing In .Footings
                        If myF.DetectionSideView.IsEnabled = True Then
                            g.DrawPath(myP, myF.DetectionSideView.Path)
                        End If
                        For Each myFP As FootingModule.FootingPile In myF.Piles
                            If myFP.Element.Pile.DetectPath.IsEnabled = True Then
                                g.DrawPath(myP, myFP.Element.Pile.DetectPath.Path)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                For n = 0 To .Surcharges.Count - 1
                    If .Surcharges(n).ExtraParameters.IsEnabled = True Then
                        g.DrawPath(myP, .Surcharges(n).ExtraParameters.Path)
                    End If
                Next n
            Catch ex As Exception
            End Try
            Try
                For n = 0 To .LineLoads.Count - 1
                    If .LineLoads(n).DetectPath.IsEnabled = True Then
                        g.DrawPath(myP, .LineLoads(n).DetectPath.Path)
                    End If
                Next n
            Catch ex As Exception
            End Try
            Try
                ' The boring is looked up in the global project through DS.BoringIndex.
                If MOD_3D_Project.Project3D.Borings(.BoringIndex).DetectPath.IsEnabled = True Then
                    g.DrawPath(myP, MOD_3D_Project.Project3D.Borings(.BoringIndex).DetectPath.Path)
                End If
            Catch ex As Exception
            End Try
            Try
                ' With a level water table both side paths live on DS.Water. A custom surface
                ' keeps its path on the stage.
                If .Stages(iST).WaterData.UseCustomSurface = False Then
                    If .Water.Upper.IsEnabled = True Then
                        .Water.Upper.Draw(g, MyColor)
                    End If
                    If .Water.Lower.IsEnabled = True Then
                        .Water.Lower.Draw(g, MyColor)
                    End If
                Else
                    If .Stages(iST).WaterData.CustomSurface.DetectPath.IsEnabled = True Then
                        .Stages(iST).WaterData.CustomSurface.DetectPath.Draw(g, MyColor)
                    End If
                End If
            Catch ex As Exception
            End Try
        End With
    End Function

    ''' <summary>
    ''' Rebuilds the click outlines of every drawn item for stage MyN in pixels, from origin Xo, Yo
    ''' and the scales in MyG. It has to run after the view or data change and before any Detect
    ''' call, or clicks are tested against old outlines.
    ''' </summary>
    Public Sub UpdateDetectionPaths(ByRef DS As SummaryTableBuilder.DesignSection, ByRef nDES As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyN As Integer, ByRef g As Graphics, ByRef SCLload As Double, ByRef limYmin As Double, ByRef limYmax As Double, ByRef MyFont As Font, ByRef MyFontC As Font, ByRef SCLlineLoad As Double, ByRef MyViewInfo As ProjectInfoHelper.ProjectInfo2, ByRef P3 As CountryLookup.ProjectModel)
        Dim i As Integer
        Dim x1, y1 As Double
        Try
            With DS.Stages(MyN)
                For i = 0 To .LeftSurface.GetUpperBound(0)
                    x1 = DS.Stages(MyN).LeftSurface(i).X
                    y1 = DS.Stages(MyN).LeftSurface(i).Y
                    ' Each item first regenerates into its existing path. If that throws, for
                    ' example on a Nothing path, a fresh DetectionPath is made and generation runs
                    ' once more. A second failure reaches the outer Catch, which ends the loop,
                    ' and the items after it keep their old paths.
                    Try
                        DS.Stages(MyN).LeftSurface(i).DetectPath.GenerateFromPoint(g, DS.SoilLayers(0), MyG, x1, y1, Xo, Yo, DS.Stages(MyN).LeftSurface(i).DetectPath)
                    Catch ex As Exception
                        ' Fresh paths carry design section nDES, type 0, index 0 and stage 0.
                        DS.Stages(MyN).LeftSurface(i).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                        DS.Stages(MyN).LeftSurface(i).DetectPath.GenerateFromPoint(g, DS.SoilLayers(0), MyG, x1, y1, Xo, Yo, DS.Stages(MyN).LeftSurface(i).DetectPath)
                    End Try
                Next
            End With
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Anchors3.Count - 1
                Try
                    DS.Anchors3(i).MyPile.DetectPath.GenerateFromSupport(DS.Anchors3(i).MyPile, MyN, MyG, MyViewInfo, DS.Anchors3(i).MyPile.DetectPath, Xo, Yo, SCLload, DS)
                Catch ex As Exception
                    DS.Anchors3(i).MyPile.DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.Anchors3(i).MyPile.DetectPath.GenerateFromSupport(DS.Anchors3(i).MyPile, MyN, MyG, MyViewInfo, DS.Anchors3(i).MyPile.DetectPath, Xo, Yo, SCLload, DS)
                End Try
            Next i
        Catch ex As Exception
        End Try
        For Each myF As FootingModule.Footing In DS.Footings
            ' Each footing has its own Try, so a failing footing does not stop the others.
            Try
                If myF.DetectionSideView Is Nothing Then myF.DetectionSideView = New PathDetection.PathShape(nDES, 0, 0, 0)
                myF.GenerateDetectionPathSideView(nDES, DS.ViewY, MyG, MyN, Xo, Yo, MyViewInfo, DS, SCLload)
            Catch ex As Exception

            End Try
        Next
        Try
            If DS.UseCustomLineMode Then
                For i = 0 To DS.SurfaceLines.Count - 1
                    If DS.SurfaceLines(i).DetectPath Is Nothing Then
                        ' Layer lines and pore pressure lines store their list position as Index.
                        DS.SurfaceLines(i).DetectPath = New PathDetection.PathShape(nDES, 0, i, 0)
                    End If
                    DS.SurfaceLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.SurfaceLines(i).DetectPath, DS.Ties(0), nDES, g)
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            If DS.AlternateSurfaceLines IsNot Nothing Then
                For i = 0 To DS.AlternateSurfaceLines.Count - 1
                    If DS.AlternateSurfaceLines(i).DetectPath Is Nothing Then
                        DS.AlternateSurfaceLines(i).DetectPath = New PathDetection.PathShape(nDES, 0, i, 0)
                    End If
                    DS.AlternateSurfaceLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.AlternateSurfaceLines(i).DetectPath, DS.Ties(0), nDES, g)
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Surcharges.Count - 1
                Try
                    DS.Surcharges(i).ExtraParameters.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).ExtraParameters)
                Catch ex As Exception
                    DS.Surcharges(i).ExtraParameters = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.Surcharges(i).ExtraParameters.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).ExtraParameters)
                End Try
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.LineLoads.Count - 1
                Try
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                Catch ex As Exception
                    DS.LineLoads(i).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                End Try
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Anchors3.Count - 1
                Try
                    DS.Anchors3(i).MyLoads.DetectPath.GenerateFromLoadGroup(g, DS.Anchors3(i).MyLoads, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Anchors3(i).MyLoads.DetectPath, DS.Anchors3(0).MyPile)
                Catch ex As Exception
                    DS.Anchors3(i).MyLoads.DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.Anchors3(i).MyLoads.DetectPath.GenerateFromLoadGroup(g, DS.Anchors3(i).MyLoads, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Anchors3(i).MyLoads.DetectPath, DS.Anchors3(0).MyPile)
                End Try
            Next
        Catch ex As Exception
        End Try
        For i = 0 To DS.Anchors3(0).myLoadsTrap.Combinations.Count - 1
            Try
                Try
                    DS.Anchors3(0).myLoadsTrap.Combinations(i).DetectPath.GenerateFromLoadGroupTrap(g, i, DS.Anchors3(0).myLoadsTrap, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Anchors3(0).myLoadsTrap.Combinations(i).DetectPath, DS.Anchors3(0).MyPile)
                Catch ex As Exception
                    DS.Anchors3(0).myLoadsTrap.Combinations(i).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.Anchors3(0).myLoadsTrap.Combinations(i).DetectPath.GenerateFromLoadGroupTrap(g, i, DS.Anchors3(0).myLoadsTrap, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Anchors3(0).myLoadsTrap.Combinations(i).DetectPath, DS.Anchors3(0).MyPile)
                End Try

            Catch ex As Exception
            End Try
        Next i
        Try
            If DS.Stages(MyN).WaterData.UseCustomSurface = False Then
                Try
                    If DS.Water.Upper Is Nothing Then DS.Walls(0).GroundWater.Upper = New PathDetection.PathShape(nDES, 0, 0, 0)
                    ' UseCustomXLIMs is False here, so the two X limits passed are ignored and the
                    ' band spans the full graph width.
                    DS.Water.Upper.GenerateFromGroundWaterTable(g, DS.Stages(MyN).WaterData, DS.Stages(MyN), MyN, MyG, MyViewInfo, False, DS.Stages(0).LeftSurface(0).X, DS.Stages(0).LeftSurface(0).X, Xo, Yo, DS.Water.Upper, DS)
                Catch ex As Exception
                    DS.Walls(0).GroundWater.Upper = New PathDetection.PathShape(nDES, 0, 0, 0)
                    DS.Water.Upper.GenerateFromGroundWaterTable(g, DS.Stages(MyN).WaterData, DS.Stages(MyN), MyN, MyG, MyViewInfo, False, DS.Stages(0).LeftSurface(0).X, DS.Stages(0).LeftSurface(0).X, Xo, Yo, DS.Water.Upper, DS)
                End Try
            Else
                ' The custom water surface path records MyN as its stage.
                If DS.Stages(MyN).WaterData.CustomSurface.DetectPath Is Nothing Then DS.Stages(MyN).WaterData.CustomSurface.DetectPath = New PathDetection.PathShape(nDES, 0, 0, MyN)
                DS.Stages(MyN).WaterData.CustomSurface.DetectPath.GenerateFromGroundWaterSurface(g, DS.Stages(MyN).WaterData, MyN, MyG, MyViewInfo, Xo, Yo, DS.Stages(MyN).WaterData.CustomSurface.DetectPath, nDES)
            End If
        Catch ex As Exception
        End Try
        ' This pass runs after the water and regenerates the layer line paths built above, this
        ' time with SurfaceSettings(0).
        If DS.UseCustomLineMode Then
            Try
                For i = 0 To DS.SurfaceLines.Count - 1
                    If DS.SurfaceLines(i).DetectPath Is Nothing Then
                        DS.SurfaceLines(i).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                    End If
                    DS.SurfaceLines(i).DetectPath.GenerateFromSurfaceLine(g, DS.SurfaceLines(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.SurfaceLines(i).DetectPath, nDES, DS.SoilLayers(0))
                Next i
            Catch ex As Exception
            End Try
        End If
        Try
            For i = 0 To DS.Stages(MyN).SurfaceLineList.Count - 1
                If DS.Stages(MyN).SurfaceLineList(i).DetectPath Is Nothing Then
                    DS.Stages(MyN).SurfaceLineList(i).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                End If
                DS.Stages(MyN).SurfaceLineList(i).DetectPath.GenerateFromSurfaceLine(g, DS.Stages(MyN).SurfaceLineList(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.Stages(MyN).SurfaceLineList(i).DetectPath, nDES, DS.SoilLayers(0))
            Next
        Catch ex As Exception
        End Try
        Dim ChangeHasOccured As Boolean = False
        ' myBX is a copy, so the callee cannot shift Xo through its ByRef parameter.
        Dim myBX As Integer = Xo
        Try
            ' When the boring is shown on the side in custom line mode, its path is not rebuilt.
            If ShowBoringOnSide = True And DS.UseCustomLineMode = True Then
            Else
                ' ChangeHasOccured is still False here and is passed as PlaceAtRightIfApplicableB,
                ' so a side box is not moved left.
                P3.Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, P3.Borings(DS.BoringIndex), MyG, MyN, DS, myBX, Yo, P3.Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ChangeHasOccured, P3.Sleeves)
            End If
        Catch ex As Exception
            If ShowBoringOnSide = True And DS.UseCustomLineMode = True Then
            Else
                P3.Borings(DS.BoringIndex).DetectPath = New PathDetection.PathShape(nDES, 0, 0, 0)
                P3.Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, P3.Borings(DS.BoringIndex), MyG, MyN, DS, myBX, Yo, P3.Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ChangeHasOccured, P3.Sleeves)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Hit test for the stage's surface points. It returns the index of the first point whose
    ''' outline contains (MyX, MyY), or -1 when none does. Selection is exclusive: all points are
    ''' cleared and at most one is selected again. ChangeHasOccured is only ever set True and never
    ''' reset, so the caller starts it False and can pass it through several detectors in turn.
    ''' </summary>
    Public Function DetectStagePointLpixel(ByVal MyST As StageListHelpers.StageSettings, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        ' An empty array gives nmax = -1, all loops are skipped and -1 is returned.
        nmax = MyST.LeftSurface.GetUpperBound(0)
        Dim SelPileIndex As Integer = -1
        ' The previous flags are kept so the method can tell whether this click changed the
        ' selection and the view needs a redraw.
        Dim CurentState(nmax) As Boolean
        For n = 0 To nmax
            CurentState(n) = MyST.LeftSurface(n).DetectPath.IsEnabled
            MyST.LeftSurface(n).DetectPath.IsEnabled = False
        Next n
        ' Exit For stops at the first hit, so where outlines overlap the lowest index wins.
        For n = 0 To nmax
            Try
                If MyST.LeftSurface(n).DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = n
                    MyST.LeftSurface(n).DetectPath.IsEnabled = True
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next n
        For n = 0 To nmax
            If CurentState(n) <> MyST.LeftSurface(n).DetectPath.IsEnabled Then
                ChangeHasOccured = True
                Exit For
            End If
        Next
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Applies the same exclusive selection to the piles' outlines. An empty list gives nmax = -1
    ''' and returns -1. If clearing throws, the outer Catch ends the method with only part of the
    ''' list cleared.
    ''' </summary>
    Public Function DetectHelicalSupportPixel(ByVal MySP As List(Of MOD_PileClass.Pile), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).MyPile.DetectPath.IsEnabled
                MySP(n).MyPile.DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).MyPile.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).MyPile.DetectPath.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).MyPile.DetectPath.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Applies the same exclusive selection to the pile caps' own outlines, not to the piles inside
    ''' them.
    ''' </summary>
    Public Function DetectPileCapPixel(ByVal MySP As List(Of FootingModule.Footing), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).DetectionSideView.IsEnabled
                MySP(n).DetectionSideView.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).DetectionSideView.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).DetectionSideView.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).DetectionSideView.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Searches pile caps in list order and stops at the first cap that holds a hit pile. It
    ''' returns that cap's index and sets iPile to the pile's index within the cap; both are -1 when
    ''' nothing is hit. Caps after the hit are not visited, so their piles keep their earlier
    ''' selection flags.
    ''' </summary>
    Public Function DetectPileCapandFootingPilePixel(ByVal MySP As List(Of FootingModule.Footing),
                                                         ByRef MyX As Integer,
                                                         ByRef MyY As Integer,
                                                         ByRef ChangeHasOccured As Boolean,
                                                         ByRef iPile As Integer) As Integer
        iPile = -1
        If MySP.Count = 0 Then Return -1
        Dim SelPileCapIndex As Integer = -1
        For i = 0 To MySP.Count - 1
            Dim SelPileIndex As Integer = -1
            ' Each call clears that cap's pile selections before testing.
            SelPileIndex = DetectFootingPilePixel(MySP(i).Piles, MyX, MyY, ChangeHasOccured)
            If SelPileIndex >= 0 Then
                iPile = SelPileIndex
                SelPileCapIndex = i
                Return SelPileCapIndex
            End If
        Next
        Return SelPileCapIndex
    End Function

    ''' <summary>
    ''' Applies exclusive selection among one cap's piles, whose outline sits two levels down at
    ''' MyPile.MyPile.
    ''' </summary>
    Public Function DetectFootingPilePixel(ByVal MySP As List(Of FootingModule.FootingPile),
                                              ByRef MyX As Integer,
                                              ByRef MyY As Integer,
                                              ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).Element.Pile.DetectPath.IsEnabled
                MySP(n).Element.Pile.DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).Element.Pile.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).Element.Pile.DetectPath.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).Element.Pile.DetectPath.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Applies the same exclusive selection to surcharges.
    ''' </summary>
    Public Function DetectSurchargePixel(ByRef MySP As List(Of SurchargeCalculations.Surcharge), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).ExtraParameters.IsEnabled
                MySP(n).ExtraParameters.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).ExtraParameters.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).ExtraParameters.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).ExtraParameters.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Applies the same exclusive selection to line loads.
    ''' </summary>
    Public Function DetectLineLoadPixel(ByRef MySP As List(Of LineLoads.LineLoad), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).DetectPath.IsEnabled
                MySP(n).DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).DetectPath.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).DetectPath.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Applies the same exclusive selection to the piles' load group outlines.
    ''' </summary>
    Public Function DetectLoadGroupPixel(ByRef MySP As List(Of MOD_PileClass.Pile), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).MyLoads.DetectPath.IsEnabled
                MySP(n).MyLoads.DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).MyLoads.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).MyLoads.DetectPath.IsEnabled = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).MyLoads.DetectPath.IsEnabled Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Tests a single combination. It returns 1 on a hit, not 0, and -1 otherwise.
    ''' </summary>
    Public Function DetectLoadGroupTrapPixel(ByRef MySP As Loads.StagedLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim SelPileIndex As Integer = -1
        Try
            Dim CurentState(0) As Boolean
            CurentState(0) = MySP.DetectPath.IsEnabled
            MySP.DetectPath.IsEnabled = False
            Try
                If MySP.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = 1
                    MySP.DetectPath.IsEnabled = True
                End If
            Catch ex As Exception
            End Try
            If CurentState(0) <> MySP.DetectPath.IsEnabled Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' This one does not clear first: the click selects or deselects the boring directly, and a hit
    ''' returns the caller's MyIndex.
    ''' </summary>
    Public Function DetectBoringPixel(ByRef MySP As BoringHelpers.Boring, ByRef MyIndex As Integer, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim SelPileIndex As Integer = -1
        Try
            Dim CurentState As Boolean = MySP.DetectPath.IsEnabled
            Try
                If MySP.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = MyIndex
                    MySP.DetectPath.IsEnabled = True
                Else
                    MySP.DetectPath.IsEnabled = False
                End If
            Catch ex As Exception
            End Try
            If CurentState <> MySP.DetectPath.IsEnabled Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Both side paths are tested and both can end up selected; any hit returns 0. On an exception
    ''' both side paths are replaced with empty, unselected ones.
    ''' </summary>
    Public Function DetectWaterPixel(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef MyN As Integer) As Integer
        Dim SelPileIndex As Integer = -1
        Dim iCount As Integer = 0
        Dim CurentState(iCount + 1) As Boolean
        Try
            CurentState(0) = DS.Water.Upper.IsEnabled
            DS.Water.Upper.IsEnabled = False
            CurentState(1) = DS.Water.Lower.IsEnabled
            DS.Water.Lower.IsEnabled = False
            If DS.Stages(MyN).WaterData.UseCustomSurface = False Then
                Try
                    If DS.Water.Upper.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = 0
                        DS.Water.Upper.IsEnabled = True
                    End If
                    If DS.Water.Lower.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = 0
                        DS.Water.Lower.IsEnabled = True
                    End If
                Catch ex As Exception
                End Try
            Else
                Try
                    CurentState(0) = DS.Stages(MyN).WaterData.CustomSurface.DetectPath.IsEnabled
                    DS.Stages(MyN).WaterData.CustomSurface.DetectPath.IsEnabled = False
                Catch ex As Exception
                End Try
                If DS.Stages(MyN).WaterData.CustomSurface.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = 0
                    DS.Stages(MyN).WaterData.CustomSurface.DetectPath.IsEnabled = True
                End If
            End If
            If CurentState(0) <> DS.Water.Upper.IsEnabled Then
                ChangeHasOccured = True
            ElseIf CurentState(1) <> DS.Water.Lower.IsEnabled Then
                ChangeHasOccured = True
            ElseIf iCount > 0 Then
                For i = 1 To iCount
                    If CurentState(i + 1) <> DS.Water.Lower.IsEnabled Then
                        ChangeHasOccured = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' New paths have empty outlines, so they cannot be hit until UpdateDetectionPaths
            ' rebuilds them.
            DS.Walls(0).GroundWater.Upper = New PathDetection.PathShape(0, 0, 0, 0)
            DS.Walls(0).GroundWater.Lower = New PathDetection.PathShape(0, 0, 0, 0)
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Every surface line under the cursor is selected, not only the first. SelectedIndex lists the
    ''' hit lines and SelectedPointIndex the point hit on each, or -1 when DetectPointPixel finds
    ''' none.
    ''' </summary>
    Public Function DetectSurfaceLineAndPointPixel(ByRef MySP As List(Of SurfaceLine), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef SelectedIndex() As Integer, ByRef SelectedPointIndex() As Integer) As Boolean
        Dim AtLeastOneDetected As Boolean = False
        Dim nmax, n As Integer
        Dim iCounted As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            ' SelectedIndex is first sized to the whole list and only shrinks as hits are added.
            ' When nothing is hit it keeps nmax + 1 zeros and SelectedPointIndex stays as passed
            ' in, so callers must check the return value before reading either.
            ReDim SelectedIndex(nmax)
            For n = 0 To nmax
                ' A line without a path gets an empty one, which can never be hit.
                If MySP(n).DetectPath Is Nothing Then MySP(n).DetectPath = New PathDetection.PathShape(0, 0, 0, 0)
                CurentState(n) = MySP(n).DetectPath.IsEnabled
                MySP(n).DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                    iCounted += 1
                    ReDim Preserve SelectedIndex(iCounted)
                    ReDim Preserve SelectedPointIndex(iCounted)
                    SelectedIndex(iCounted) = n
                    SelectedPointIndex(iCounted) = -1
                    AtLeastOneDetected = True
                    ' DetectPointPixel may also set ChangeHasOccured.
                    SelectedPointIndex(iCounted) = MySP(n).DetectPointPixel(MyX, MyY, ChangeHasOccured)
                    MySP(n).DetectPath.IsEnabled = True
                End If
            Next n
            ' With an empty list MySP(0) throws here, and the Catch turns that into a False
            ' return.
            If CurentState(0) <> MySP(0).DetectPath.IsEnabled Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return AtLeastOneDetected
    End Function
    ''' <summary>
    ''' The array overload behaves the same as the list version above.
    ''' </summary>
    Public Function DetectSurfaceLineAndPointPixel(ByRef MySP() As SurfaceLine, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef SelectedIndex() As Integer, ByRef SelectedPointIndex() As Integer) As Boolean
        Dim AtLeastOneDetected As Boolean = False
        Dim nmax, n As Integer
        Dim iCounted As Integer = -1
        Try
            nmax = MySP.GetUpperBound(0)
            Dim CurentState(nmax) As Boolean
            ReDim SelectedIndex(nmax)
            For n = 0 To nmax
                If MySP(n).DetectPath Is Nothing Then MySP(n).DetectPath = New PathDetection.PathShape(0, 0, 0, 0)
                CurentState(n) = MySP(n).DetectPath.IsEnabled
                MySP(n).DetectPath.IsEnabled = False
            Next n
            For n = 0 To nmax
                If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                    iCounted += 1
                    ReDim Preserve SelectedIndex(iCounted)
                    ReDim Preserve SelectedPointIndex(iCounted)
                    SelectedIndex(iCounted) = n
                    SelectedPointIndex(iCounted) = -1
                    AtLeastOneDetected = True
                    SelectedPointIndex(iCounted) = MySP(n).DetectPointPixel(MyX, MyY, ChangeHasOccured)
                    MySP(n).DetectPath.IsEnabled = True
                End If
            Next n
            If CurentState(0) <> MySP(0).DetectPath.IsEnabled Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return AtLeastOneDetected
    End Function

End Module
