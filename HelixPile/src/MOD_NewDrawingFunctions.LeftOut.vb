' Builds, tests and highlights the clickable outlines of items drawn in a design section's 2D
' view, such as ground points, piles, pile caps, loads, surcharges, borings, water and layer
' lines. UpdateDetectionPaths has each item's DetectionPath rebuild its outline in pixels from the
' current graph settings, origin Xo/Yo and stage. Each Generate method fills the point array PTS
' and copies it into the GraphicsPath GRP. The Detect...Pixel functions test a mouse position
' against those outlines, update IsSelected and report any change through ChangeHasOccured, and
' DrawSelectedPaths outlines what is selected. Hit tests only match the view whose paths were
' rebuilt last.
Imports System.Drawing.Drawing2D

Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' Outlines, 2 pixels wide in MyColor, every item of design section DS whose detection path is
    ''' flagged IsSelected, using stage iST for stage-dependent items. Each category sits in its own
    ''' Try, so an item with no path or a bad index ends only that category and the remaining
    ''' categories still draw.
    ''' </summary>
    Public Function DrawSelectedPaths(ByRef g As Graphics, ByRef DS As MOD_DesignSection.DesignSection, ByRef nDES As Integer, ByRef iST As Integer, ByRef MyColor As System.Drawing.Color)
        With DS
            Dim n As Integer
            ' Pen for the categories drawn directly with g.DrawPath; the others call
            ' DetectionPath.Draw, which makes its own 2-pixel pen in the same color, so both kinds
            ' look alike.
            Dim myP As New System.Drawing.Pen(MyColor)
            myP.Width = 2
            Try
                With .Stages(iST)
                    ' Ground surface points are a fixed array on the stage, hence GetUpperBound
                    ' rather than Count.
                    For n = 0 To .SurfaceL.GetUpperBound(0)
                        If .SurfaceL(n).DetectPath.IsSelected = True Then
                            g.DrawPath(myP, .SurfaceL(n).DetectPath.GRP)
                        End If
                    Next n
                End With
            Catch ex As Exception
            End Try
            Try
                ' Layer lines are only separate drawable items in custom line mode, matching the
                ' same test in UpdateDetectionPaths.
                If .UseCustomLineMode Then
                    For n = 0 To .LayerLines.Count - 1
                        If .LayerLines(n).DetectPath.IsSelected = True Then
                            .LayerLines(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End If
            Catch ex As Exception
            End Try
            Try
                ' PorePressureLines may be Nothing when the section has none, so it is checked
                ' before Count is read.
                If .PorePressureLines IsNot Nothing Then
                    For n = 0 To .PorePressureLines.Count - 1
                        If .PorePressureLines(n).DetectPath.IsSelected = True Then
                            .PorePressureLines(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End If
            Catch ex As Exception
            End Try
            Try
                With .Stages(iST)
                    For n = 0 To .CustomSlopeSurface.Count - 1
                        If .CustomSlopeSurface(n).DetectPath.IsSelected = True Then
                            .CustomSlopeSurface(n).DetectPath.Draw(g, MyColor)
                        End If
                    Next n
                End With
            Catch ex As Exception
            End Try
            ' Analysis mode 0 shows individual supports with their load groups; mode 1, below,
            ' shows pile caps with their piles. Any other mode value draws neither group.
            If .DeepFNDanalysisMode = 0 Then
                Try
                    For n = 0 To .Supports.Count - 1
                        If .Supports(n).MyPile.DetectPath.IsSelected = True Then
                            g.DrawPath(myP, .Supports(n).MyPile.DetectPath.GRP)
                        End If
                    Next n
                Catch ex As Exception
                End Try
                Try
                    For n = 0 To .Supports.Count - 1
                        ' Load groups are highlighted separately from the pile they act on, each
                        ' with its own path built by GenerateFromLoadGroup.
                        If .Supports(n).MyLoads.DetectPath.IsSelected = True Then
                            g.DrawPath(myP, .Supports(n).MyLoads.DetectPath.GRP)
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    ' Trapezoidal load combinations are held by the first support, so they are
                    ' reached through Supports(0); an empty Supports list ends this block in the
                    ' Catch.
                    For n = 0 To .Supports(0).myLoadsTrap.myLoads.Count - 1
                        If .Supports(0).myLoadsTrap.Combinations(n).DetectPath.IsSelected = True Then
                            g.DrawPath(myP, .Supports(0).myLoadsTrap.Combinations(n).DetectPath.GRP)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            If .DeepFNDanalysisMode = 1 Then
                Try
                    For Each myF As MOD_Footings.Footing In .Footings
                        If myF.DetectPath.IsSelected = True Then
                            g.DrawPath(myP, myF.DetectPath.GRP)
                        End If
                        ' Piles of a cap are checked whether or not the cap itself is selected, so
                        ' a single pile can be highlighted alone; the pile's path sits two levels
                        ' down, in MyPile.MyPile.
                        For Each myFP As MOD_Footings.FootingPile In myF.Piles
                            If myFP.MyPile.MyPile.DetectPath.IsSelected = True Then
                                g.DrawPath(myP, myFP.MyPile.MyPile.DetectPath.GRP)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If
            Try
                For n = 0 To .Surcharges.Count - 1
                    If .Surcharges(n).DetectPath.IsSelected = True Then
                        g.DrawPath(myP, .Surcharges(n).DetectPath.GRP)
                    End If
                Next n
            Catch ex As Exception
            End Try
            Try
                For n = 0 To .LineLoads.Count - 1
                    If .LineLoads(n).DetectPath.IsSelected = True Then
                        g.DrawPath(myP, .LineLoads(n).DetectPath.GRP)
                    End If
                Next n
            Catch ex As Exception
            End Try
            Try
                ' The boring shown is the shared project boring at DS.BoringIndex, so its
                ' selection flag is common to every section that uses that boring.
                If MOD_3D_Project.Project3D.Borings(.BoringIndex).DetectPath.IsSelected = True Then
                    g.DrawPath(myP, MOD_3D_Project.Project3D.Borings(.BoringIndex).DetectPath.GRP)
                End If
            Catch ex As Exception
            End Try
            Try
                ' Without a custom water line the water table has left and right paths stored on
                ' the section; with one, the path lives on the stage's custom surface.
                ' UpdateDetectionPaths and DetectWaterPixel use the same split.
                If .Stages(iST).Water.UseWaterLine = False Then
                    If .Water.DetectPathL.IsSelected = True Then
                        .Water.DetectPathL.Draw(g, MyColor)
                    End If
                    If .Water.DetectPathR.IsSelected = True Then
                        .Water.DetectPathR.Draw(g, MyColor)
                    End If
                Else
                    If .Stages(iST).Water.CustomSurface.DetectPath.IsSelected = True Then
                        .Stages(iST).Water.CustomSurface.DetectPath.Draw(g, MyColor)
                    End If
                End If
            Catch ex As Exception
            End Try
        End With
    End Function

    ''' <summary>
    ''' Rebuilds the pixel outlines of every item shown for stage MyN so later hit tests match the
    ''' drawing made with the same MyG, Xo and Yo. For most items the pattern is: regenerate into
    ''' the existing path; if that throws, most often because the path is Nothing, replace it with a
    ''' new DetectionPath tagged with section index nDES and try once more. A failure of the retry
    ''' falls to the enclosing Try and skips the rest of that category.
    ''' </summary>
    Public Sub UpdateDetectionPaths(ByRef DS As MOD_DesignSection.DesignSection, ByRef nDES As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyN As Integer, ByRef g As Graphics, ByRef SCLload As Double, ByRef limYmin As Double, ByRef limYmax As Double, ByRef MyFont As Font, ByRef MyFontC As Font, ByRef SCLlineLoad As Double, ByRef MyViewInfo As ProjectInfoHelper.ProjectInfo2, ByRef P3 As Project3D_Deep)
        Dim i As Integer
        Dim x1, y1 As Double
        Try
            With DS.Stages(MyN)
                ' Surface point paths are small diamonds sized from the marker of the first
                ' surface series style, built by GenerateFromPoint.
                For i = 0 To .SurfaceL.GetUpperBound(0)
                    ' Model X and elevation of the point, passed ByRef to GenerateFromPoint, which
                    ' only reads them.
                    x1 = DS.Stages(MyN).SurfaceL(i).X
                    y1 = DS.Stages(MyN).SurfaceL(i).Y
                    Try
                        DS.Stages(MyN).SurfaceL(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, x1, y1, Xo, Yo, DS.Stages(MyN).SurfaceL(i).DetectPath)
                    Catch ex As Exception
                        ' Replacement paths get type 0, index 0 and stage 0; only the design
                        ' section index carries over.
                        DS.Stages(MyN).SurfaceL(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                        DS.Stages(MyN).SurfaceL(i).DetectPath.GenerateFromPoint(g, DS.SurfaceSettings(0), MyG, x1, y1, Xo, Yo, DS.Stages(MyN).SurfaceL(i).DetectPath)
                    End Try
                Next
            End With
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Supports.Count - 1
                Try
                    ' GenerateFromSupport picks the outline shape from the pile's GeneralType.
                    DS.Supports(i).MyPile.DetectPath.GenerateFromSupport(DS.Supports(i).MyPile, MyN, MyG, MyViewInfo, DS.Supports(i).MyPile.DetectPath, Xo, Yo, SCLload, DS)
                Catch ex As Exception
                    DS.Supports(i).MyPile.DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.Supports(i).MyPile.DetectPath.GenerateFromSupport(DS.Supports(i).MyPile, MyN, MyG, MyViewInfo, DS.Supports(i).MyPile.DetectPath, Xo, Yo, SCLload, DS)
                End Try
            Next i
        Catch ex As Exception
        End Try
        For Each myF As MOD_Footings.Footing In DS.Footings
            Try
                ' A footing's path is created lazily here, then the footing's own
                ' GenerateDetectionPathSideView builds its outline for the side view at DS.ViewY.
                ' Each footing has its own Try, so one failing footing does not skip the others.
                If myF.DetectPath Is Nothing Then myF.DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                myF.GenerateDetectionPathSideView(nDES, DS.ViewY, MyG, MyN, Xo, Yo, MyViewInfo, DS, SCLload)
            Catch ex As Exception

            End Try
        Next
        Try
            If DS.UseCustomLineMode Then
                For i = 0 To DS.LayerLines.Count - 1
                    If DS.LayerLines(i).DetectPath Is Nothing Then
                        ' New layer line paths record the line's index i, unlike the other
                        ' replacements, which use 0.
                        DS.LayerLines(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, i, 0)
                    End If
                    ' Layer lines build their outline through their own GenerateDetectionPaths
                    ' with the layer line series style.
                    DS.LayerLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.LayerLines(i).DetectPath, DS.LayerLineSettings(0), nDES, g)
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            If DS.PorePressureLines IsNot Nothing Then
                For i = 0 To DS.PorePressureLines.Count - 1
                    If DS.PorePressureLines(i).DetectPath Is Nothing Then
                        DS.PorePressureLines(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, i, 0)
                    End If
                    ' Pore pressure lines reuse the layer line series style for their outline.
                    DS.PorePressureLines(i).GenerateDetectionPaths(Xo, Yo, MyG, DS.PorePressureLines(i).DetectPath, DS.LayerLineSettings(0), nDES, g)
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Surcharges.Count - 1
                Try
                    ' GenerateFromSurcharge chooses between a ground-following outline and a
                    ' straight two-point outline.
                    DS.Surcharges(i).DetectPath.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).DetectPath)
                Catch ex As Exception
                    DS.Surcharges(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.Surcharges(i).DetectPath.GenerateFromSurcharge(DS.Surcharges(i), DS.Stages, MyN, MyG, MyViewInfo, SCLload, Xo, Yo, DS.Surcharges(i).DetectPath)
                End Try
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.LineLoads.Count - 1
                Try
                    ' Line loads use the separate line-load scale SCLlineLoad for the leader
                    ' length, not SCLload.
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                Catch ex As Exception
                    DS.LineLoads(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.LineLoads(i).DetectPath.GenerateFromLineLoad(g, DS.LineLoads(i), MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.LineLoads(i).DetectPath)
                End Try
            Next i
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DS.Supports.Count - 1
                Try
                    ' Each support's load group is outlined with the first support's pile passed
                    ' as the pile, whose Angle rotates the leader.
                    DS.Supports(i).MyLoads.DetectPath.GenerateFromLoadGroup(g, DS.Supports(i).MyLoads, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Supports(i).MyLoads.DetectPath, DS.Supports(0).MyPile)
                Catch ex As Exception
                    DS.Supports(i).MyLoads.DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.Supports(i).MyLoads.DetectPath.GenerateFromLoadGroup(g, DS.Supports(i).MyLoads, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Supports(i).MyLoads.DetectPath, DS.Supports(0).MyPile)
                End Try
            Next
        Catch ex As Exception
        End Try
        ' Each trapezoidal combination gets its own path; the index i tells
        ' GenerateFromLoadGroupTrap which combination to outline, while all combinations are still
        ' read there to find the largest load for scaling.
        For i = 0 To DS.Supports(0).myLoadsTrap.Combinations.Count - 1
            Try
                Try
                    DS.Supports(0).myLoadsTrap.Combinations(i).DetectPath.GenerateFromLoadGroupTrap(g, i, DS.Supports(0).myLoadsTrap, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Supports(0).myLoadsTrap.Combinations(i).DetectPath, DS.Supports(0).MyPile)
                Catch ex As Exception
                    DS.Supports(0).myLoadsTrap.Combinations(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.Supports(0).myLoadsTrap.Combinations(i).DetectPath.GenerateFromLoadGroupTrap(g, i, DS.Supports(0).myLoadsTrap, MyN, MyG, MyViewInfo, SCLlineLoad, Xo, Yo, DS.Supports(0).myLoadsTrap.Combinations(i).DetectPath, DS.Supports(0).MyPile)
                End Try

            Catch ex As Exception
            End Try
        Next i
        Try
            If DS.Stages(MyN).Water.UseWaterLine = False Then
                Try
                    If DS.Water.DetectPathL Is Nothing Then DS.Water.DetectPathL = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    ' UseCustomXLIMs is passed as False, so the two X limits (both the first
                    ' surface point of stage 0) are not read and the band spans the whole graph
                    ' width from MyG.Xmin to MyG.Xmax.
                    DS.Water.DetectPathL.GenerateFromGroundWaterTable(g, DS.Stages(MyN).Water, DS.Stages(MyN), MyN, MyG, MyViewInfo, False, DS.Stages(0).SurfaceL(0).X, DS.Stages(0).SurfaceL(0).X, Xo, Yo, DS.Water.DetectPathL, DS)
                Catch ex As Exception
                    DS.Water.DetectPathL = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    DS.Water.DetectPathL.GenerateFromGroundWaterTable(g, DS.Stages(MyN).Water, DS.Stages(MyN), MyN, MyG, MyViewInfo, False, DS.Stages(0).SurfaceL(0).X, DS.Stages(0).SurfaceL(0).X, Xo, Yo, DS.Water.DetectPathL, DS)
                End Try
            Else
                ' The custom water surface path records the stage number MyN.
                If DS.Stages(MyN).Water.CustomSurface.DetectPath Is Nothing Then DS.Stages(MyN).Water.CustomSurface.DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, MyN)
                DS.Stages(MyN).Water.CustomSurface.DetectPath.GenerateFromGroundWaterSurface(g, DS.Stages(MyN).Water, MyN, MyG, MyViewInfo, Xo, Yo, DS.Stages(MyN).Water.CustomSurface.DetectPath, nDES)
            End If
        Catch ex As Exception
        End Try
        If DS.UseCustomLineMode Then
            Try
                For i = 0 To DS.LayerLines.Count - 1
                    If DS.LayerLines(i).DetectPath Is Nothing Then
                        DS.LayerLines(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                    End If
                    ' In custom line mode the layer line paths are generated a second time, here
                    ' through GenerateFromSurfaceLine, which forwards to the same
                    ' GenerateDetectionPaths but with SurfaceSettings(0) as the style.
                    DS.LayerLines(i).DetectPath.GenerateFromSurfaceLine(g, DS.LayerLines(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.LayerLines(i).DetectPath, nDES, DS.SurfaceSettings(0))
                Next i
            Catch ex As Exception
            End Try
        End If
        Try
            ' Custom slope surfaces belong to each stage, so only those of stage MyN are rebuilt.
            For i = 0 To DS.Stages(MyN).CustomSlopeSurface.Count - 1
                If DS.Stages(MyN).CustomSlopeSurface(i).DetectPath Is Nothing Then
                    DS.Stages(MyN).CustomSlopeSurface(i).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                End If
                DS.Stages(MyN).CustomSlopeSurface(i).DetectPath.GenerateFromSurfaceLine(g, DS.Stages(MyN).CustomSlopeSurface(i), MyN, MyG, MyViewInfo, Xo, Yo, DS.Stages(MyN).CustomSlopeSurface(i).DetectPath, nDES, DS.SurfaceSettings(0))
            Next
        Catch ex As Exception
        End Try
        Dim ChangeHasOccured As Boolean = False
        ' A copy of Xo is passed ByRef so the boring generator cannot move the caller's origin.
        Dim myBX As Integer = Xo
        Try
            ' With the boring shown beside the section in custom line mode, its path is left as it
            ' was; in every other case it is rebuilt. ChangeHasOccured, False here, is passed as
            ' PlaceAtRightIfApplicableB, so the side box is not shifted left.
            If ShowBoringOnSide = True And DS.UseCustomLineMode = True Then
            Else
                P3.Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, P3.Borings(DS.BoringIndex), MyG, MyN, DS, myBX, Yo, P3.Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ChangeHasOccured, P3.Soils)
            End If
        Catch ex As Exception
            If ShowBoringOnSide = True And DS.UseCustomLineMode = True Then
            Else
                P3.Borings(DS.BoringIndex).DetectPath = New MOD_NewDrawingFunctions.DetectionPath(nDES, 0, 0, 0)
                P3.Borings(DS.BoringIndex).DetectPath.GenerateFromBoringSection(g, P3.Borings(DS.BoringIndex), MyG, MyN, DS, myBX, Yo, P3.Borings(DS.BoringIndex).DetectPath, MyFont, MyFontC, ShowBoringOnSide, ChangeHasOccured, P3.Soils)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Hit-tests the ground surface points of stage MyST and returns the index of the first point
    ''' whose outline contains (MyX, MyY), or -1. It works in three passes: remember and clear every
    ''' IsSelected flag, select the first hit, then compare with the remembered flags.
    ''' ChangeHasOccured is only ever set to True, never reset, so callers start it at False and may
    ''' pass it through several Detect calls in a row.
    ''' </summary>
    Public Function DetectStagePointLpixel(ByVal MyST As MOD_StageClass.Stage, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        nmax = MyST.SurfaceL.GetUpperBound(0)
        Dim SelPileIndex As Integer = -1
        ' One remembered flag per point, sized from the upper bound so its indexes line up with
        ' SurfaceL.
        Dim CurentState(nmax) As Boolean
        For n = 0 To nmax
            CurentState(n) = MyST.SurfaceL(n).DetectPath.IsSelected
            MyST.SurfaceL(n).DetectPath.IsSelected = False
        Next n
        ' Only the first hit is selected; where diamonds overlap, the lower index wins.
        For n = 0 To nmax
            Try
                If MyST.SurfaceL(n).DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = n
                    MyST.SurfaceL(n).DetectPath.IsSelected = True
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next n
        ' Example: point 2 was selected and the click lands on point 4; flag 2 went from True to
        ' False, so a change is reported. Clicking point 2 again reselects it, no flag differs and
        ' ChangeHasOccured is left alone.
        For n = 0 To nmax
            If CurentState(n) <> MyST.SurfaceL(n).DetectPath.IsSelected Then
                ChangeHasOccured = True
                Exit For
            End If
        Next
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Same three-pass selection as DetectStagePointLpixel, applied to each pile's
    ''' MyPile.DetectPath. The outer Try means a path that is Nothing ends the search and returns
    ''' whatever index was found so far. An empty list gives nmax = -1, so every loop is skipped and
    ''' -1 is returned.
    ''' </summary>
    Public Function DetectHelicalSupportPixel(ByVal MySP As List(Of MOD_PileClass.Pile), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            ' Declared inside the Try because nmax is only known once Count has been read.
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).MyPile.DetectPath.IsSelected
                MySP(n).MyPile.DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).MyPile.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).MyPile.DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).MyPile.DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Selects a pile cap by its own outline, with the same clear, first-hit and compare passes;
    ''' returns the cap index or -1.
    ''' </summary>
    Public Function DetectPileCapPixel(ByVal MySP As List(Of MOD_Footings.Footing), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).DetectPath.IsSelected
                MySP(n).DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Finds which pile of which cap lies under (MyX, MyY): returns the cap index and puts the
    ''' pile's index within that cap into iPile, both -1 when nothing is hit. Caps are tried in list
    ''' order and the search stops at the first cap with a hit pile. Cap outlines themselves are not
    ''' tested here.
    ''' </summary>
    Public Function DetectPileCapandFootingPilePixel(ByVal MySP As List(Of MOD_Footings.Footing),
                                                         ByRef MyX As Integer,
                                                         ByRef MyY As Integer,
                                                         ByRef ChangeHasOccured As Boolean,
                                                         ByRef iPile As Integer) As Integer
        iPile = -1
        If MySP.Count = 0 Then Return -1
        Dim SelPileCapIndex As Integer = -1
        For i = 0 To MySP.Count - 1
            Dim SelPileIndex As Integer = -1
            ' Each call clears the pile flags of the cap it visits, so caps before the hit end
            ' with no pile selected, while caps after it keep their old pile flags. Example: caps
            ' A and B, click on B's second pile: A's piles are cleared, iPile = 1 and 1 is
            ' returned; a third cap would not be visited.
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
    ''' Selects one pile among a cap's piles with the clear, first-hit and compare passes. The
    ''' outline tested is the one on the inner pile object, MyPile.MyPile, the same path
    ''' DrawSelectedPaths draws in analysis mode 1.
    ''' </summary>
    Public Function DetectFootingPilePixel(ByVal MySP As List(Of MOD_Footings.FootingPile),
                                              ByRef MyX As Integer,
                                              ByRef MyY As Integer,
                                              ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).MyPile.MyPile.DetectPath.IsSelected
                MySP(n).MyPile.MyPile.DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).MyPile.MyPile.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).MyPile.MyPile.DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).MyPile.MyPile.DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Same selection passes for surcharges; returns the surcharge index or -1.
    ''' </summary>
    Public Function DetectSurchargePixel(ByRef MySP As List(Of MOD_Surcharges.Surcharge), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).DetectPath.IsSelected
                MySP(n).DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Same selection passes for line loads; returns the line load index or -1.
    ''' </summary>
    Public Function DetectLineLoadPixel(ByRef MySP As List(Of LineLoads.LineLoad), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).DetectPath.IsSelected
                MySP(n).DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Tests each pile's load group outline, MyLoads.DetectPath, rather than the pile itself;
    ''' returns the index of the pile whose loads were hit, or -1.
    ''' </summary>
    Public Function DetectLoadGroupPixel(ByRef MySP As List(Of MOD_PileClass.Pile), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim nmax, n As Integer
        Dim SelPileIndex As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            For n = 0 To nmax
                CurentState(n) = MySP(n).MyLoads.DetectPath.IsSelected
                MySP(n).MyLoads.DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                Try
                    If MySP(n).MyLoads.DetectPath.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = n
                        MySP(n).MyLoads.DetectPath.IsSelected = True
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next n
            For n = 0 To nmax
                If CurentState(n) <> MySP(n).MyLoads.DetectPath.IsSelected Then
                    ChangeHasOccured = True
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Tests a single staged load. A hit returns 1, not an index, and no hit returns -1. The flag
    ''' is cleared first, so a miss deselects it.
    ''' </summary>
    Public Function DetectLoadGroupTrapPixel(ByRef MySP As Loads.StagedLoad, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim SelPileIndex As Integer = -1
        Try
            Dim CurentState(0) As Boolean
            CurentState(0) = MySP.DetectPath.IsSelected
            MySP.DetectPath.IsSelected = False
            Try
                If MySP.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = 1
                    MySP.DetectPath.IsSelected = True
                End If
            Catch ex As Exception
            End Try
            If CurentState(0) <> MySP.DetectPath.IsSelected Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Unlike the other tests, the flag is not cleared up front: it is set straight from the hit
    ''' result, and a hit returns the caller's MyIndex.
    ''' </summary>
    Public Function DetectBoringPixel(ByRef MySP As BoringHelpers.Boring, ByRef MyIndex As Integer, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean) As Integer
        Dim SelPileIndex As Integer = -1
        Try
            Dim CurentState As Boolean = MySP.DetectPath.IsSelected
            Try
                If MySP.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = MyIndex
                    MySP.DetectPath.IsSelected = True
                Else
                    MySP.DetectPath.IsSelected = False
                End If
            Catch ex As Exception
            End Try
            If CurentState <> MySP.DetectPath.IsSelected Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return SelPileIndex
    End Function
    ''' <summary>
    ''' Tests the water line under (MyX, MyY) for stage MyN and returns 0 on a hit, -1 otherwise.
    ''' Both left and right section paths are remembered and cleared first; without a custom water
    ''' line both are tested and either may be selected, while with a custom line only the stage's
    ''' surface path is tested.
    ''' </summary>
    Public Function DetectWaterPixel(ByRef DS As MOD_DesignSection.DesignSection, ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef MyN As Integer) As Integer
        Dim SelPileIndex As Integer = -1
        Dim iCount As Integer = 0
        ' With iCount = 0 this holds two flags, slot 0 for the left path and slot 1 for the right.
        Dim CurentState(iCount + 1) As Boolean
        Try
            CurentState(0) = DS.Water.DetectPathL.IsSelected
            DS.Water.DetectPathL.IsSelected = False
            CurentState(1) = DS.Water.DetectPathR.IsSelected
            DS.Water.DetectPathR.IsSelected = False
            If DS.Stages(MyN).Water.UseWaterLine = False Then
                Try
                    If DS.Water.DetectPathL.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = 0
                        DS.Water.DetectPathL.IsSelected = True
                    End If
                    If DS.Water.DetectPathR.IsDetected(MyX, MyY) = True Then
                        SelPileIndex = 0
                        DS.Water.DetectPathR.IsSelected = True
                    End If
                Catch ex As Exception
                End Try
            Else
                Try
                    CurentState(0) = DS.Stages(MyN).Water.CustomSurface.DetectPath.IsSelected
                    DS.Stages(MyN).Water.CustomSurface.DetectPath.IsSelected = False
                Catch ex As Exception
                End Try
                If DS.Stages(MyN).Water.CustomSurface.DetectPath.IsDetected(MyX, MyY) = True Then
                    SelPileIndex = 0
                    DS.Stages(MyN).Water.CustomSurface.DetectPath.IsSelected = True
                End If
            End If
            If CurentState(0) <> DS.Water.DetectPathL.IsSelected Then
                ChangeHasOccured = True
            ElseIf CurentState(1) <> DS.Water.DetectPathR.IsSelected Then
                ChangeHasOccured = True
            ElseIf iCount > 0 Then
                For i = 1 To iCount
                    If CurentState(i + 1) <> DS.Water.DetectPathR.IsSelected Then
                        ChangeHasOccured = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' If anything throws, for instance a water path that is Nothing, both section water
            ' paths are replaced by fresh ones so the next call has objects to test; they only
            ' gain an outline at the next UpdateDetectionPaths.
            DS.Water.DetectPathL = New DetectionPath(0, 0, 0, 0)
            DS.Water.DetectPathR = New DetectionPath(0, 0, 0, 0)
        End Try
        Return SelPileIndex
    End Function

    ''' <summary>
    ''' Unlike the single-pick tests, selects every surface line whose outline contains (MyX, MyY)
    ''' and returns True if at least one did. For each hit, SelectedIndex gets the line index and
    ''' SelectedPointIndex the vertex index found by the line's own DetectPointPixel, which also
    ''' receives ChangeHasOccured. Lines without a path get an empty one first, so they can be
    ''' tested without throwing.
    ''' </summary>
    Public Function DetectSurfaceLineAndPointPixel(ByRef MySP As List(Of SurfaceLine), ByRef MyX As Integer, ByRef MyY As Integer, ByRef ChangeHasOccured As Boolean, ByRef SelectedIndex() As Integer, ByRef SelectedPointIndex() As Integer) As Boolean
        Dim AtLeastOneDetected As Boolean = False
        Dim nmax, n As Integer
        Dim iCounted As Integer = -1
        Try
            nmax = MySP.Count - 1
            Dim CurentState(nmax) As Boolean
            ' SelectedIndex starts zero-filled with one slot per line, and each hit then resizes
            ' both arrays to the hit count. With no hit it keeps that zero-filled form and
            ' SelectedPointIndex is untouched, so callers read them only when True is returned.
            ReDim SelectedIndex(nmax)
            For n = 0 To nmax
                If MySP(n).DetectPath Is Nothing Then MySP(n).DetectPath = New DetectionPath(0, 0, 0, 0)
                CurentState(n) = MySP(n).DetectPath.IsSelected
                MySP(n).DetectPath.IsSelected = False
            Next n
            For n = 0 To nmax
                If MySP(n).DetectPath.IsDetected(MyX, MyY) = True Then
                    iCounted += 1
                    ReDim Preserve SelectedIndex(iCounted)
                    ReDim Preserve SelectedPointIndex(iCounted)
                    SelectedIndex(iCounted) = n
                    ' Preset to -1 so the slot has a defined value before DetectPointPixel fills
                    ' it.
                    SelectedPointIndex(iCounted) = -1
                    AtLeastOneDetected = True
                    SelectedPointIndex(iCounted) = MySP(n).DetectPointPixel(MyX, MyY, ChangeHasOccured)
                    MySP(n).DetectPath.IsSelected = True
                End If
            Next n
            ' An empty list makes MySP(0) throw here; the Catch then leaves the result False.
            If CurentState(0) <> MySP(0).DetectPath.IsSelected Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return AtLeastOneDetected
    End Function
    ''' <summary>
    ''' Array version of the list overload above, with the same selection rules and outputs;
    ''' GetUpperBound takes the place of Count - 1.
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
                If MySP(n).DetectPath Is Nothing Then MySP(n).DetectPath = New DetectionPath(0, 0, 0, 0)
                CurentState(n) = MySP(n).DetectPath.IsSelected
                MySP(n).DetectPath.IsSelected = False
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
                    MySP(n).DetectPath.IsSelected = True
                End If
            Next n
            If CurentState(0) <> MySP(0).DetectPath.IsSelected Then
                ChangeHasOccured = True
            End If
        Catch ex As Exception
        End Try
        Return AtLeastOneDetected
    End Function

    ''' <summary>
    ''' Clickable outline of one drawn item, in the pixel coordinates of the view it was last
    ''' generated for. Each Generate method fills PTS, then resets GRP and adds PTS as a figure;
    ''' IsDetected and Draw work only from GRP. ActualX and ActualY keep the item's model position
    ''' and Handle a pixel anchor, while DS_Index, Type, Index and StageNo are set by the
    ''' four-argument constructor.
    ''' </summary>
    Public Class DetectionPath
        ''' <summary>
        ''' Pixel anchor of the item; the tieback and helical generators set it to (0, 0).
        ''' </summary>
        Public Handle As Point
        ''' <summary>
        ''' Model coordinates of the item: X and elevation, or the series values for
        ''' GenerateFromPoint.
        ''' </summary>
        Public ActualX As Double
        Public ActualY As Double
        Public DrawAt As Point
        Public X() As Integer
        Public Y() As Integer
        Public DS_Index As Integer
        Public Type As Integer '0:Boring
        Public Index As Integer 'Point (Boring line, Qload)
        Public StageNo As Integer
        ''' <summary>
        ''' The hit-test outline. The four-argument constructor creates it; after New() it is
        ''' Nothing, so no outline can be built on it and IsDetected returns False until a path is
        ''' assigned.
        ''' </summary>
        Public GRP As GraphicsPath
        ''' <summary>
        ''' Working point list; the generators resize it with ReDim, and GenerateFromWaterMark
        ''' writes into the array GenerateFromGroundWaterTable sized just before.
        ''' </summary>
        Public PTS() As Point
        ''' <summary>
        ''' Set by the Detect...Pixel functions and read by DrawSelectedPaths to choose what to
        ''' highlight.
        ''' </summary>
        Public IsSelected As Boolean
        ''' <summary>
        ''' Tags the path with its design section, item type, item index and stage, and starts
        ''' unselected with an empty GraphicsPath.
        ''' </summary>
        Public Sub New(ByVal MyDesignSection As Integer, ByVal MyType As Integer, ByVal MyIndex As Integer, ByVal MyStageNo As Integer)
            DS_Index = MyDesignSection
            Type = MyType
            Index = MyIndex
            StageNo = MyStageNo
            GRP = New GraphicsPath
            IsSelected = False
        End Sub
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Chooses the outline builder from the pile's GeneralType: 1 uses the helical anchor at
        ''' ModMain.HelicalAnchors(MySP.Index), 0 the segment-based non-helical shape, and 2 the
        ''' stone column shape. Other values leave the path unchanged.
        ''' </summary>
        Public Sub GenerateFromSupport(ByRef MySP As Helical_Pile,
                                       ByVal MyStage As Integer,
                                       ByRef MyG As GraphDrawing2.GraphSettings,
                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                       ByRef DP As DetectionPath,
                                       ByRef Xo As Integer,
                                       ByRef Yo As Integer,
                                       ByVal SCLload As Double,
                                       ByRef DS As MOD_DesignSection.DesignSection)
            Select Case MySP.GeneralType
                Case 1
                    GenerateFromHelical(MySP, ModMain.HelicalAnchors(MySP.Index), MyStage, MyG, MyI, DP, Xo, Yo)
                Case 0
                    GenerateFromHelicalNH(MySP, MyStage, MyG, MyI, DP, Xo, Yo)
                Case 2
                    GenerateFromSoneColumn(MySP, MyStage, MyG, MyI, DP, Xo, Yo)
            End Select
        End Sub
        ''' <summary>
        ''' Builds an eight-point outline of a tieback in section view: a thin band along the free
        ''' length from the head to the start of the bonded length, then a wider band along the
        ''' bonded length to the tip. Points 0 to 3 run down one side and 4 to 7 back up the other,
        ''' so the closed figure does not cross itself. The pen serves only to work out a width and
        ''' draws nothing here.
        ''' </summary>
        Public Sub GenerateFromTieback(ByRef MySP As ModMain.Support,
                                       ByRef MyTB As MOD_Tiebacks.Tieback,
                                       ByVal MyStage As Integer,
                                       ByRef MyG As GraphDrawing2.GraphSettings,
                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                       ByRef DP As DetectionPath,
                                       ByRef Xo As Integer,
                                       ByRef Yo As Integer)
            Dim x1, x2, x3, y1, y2, y3 As Integer
            Dim myP As New Pen(Color.DimGray)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            ' Model to pixel: x grows with X from MyG.Xmin, and y grows as elevation Z drops below
            ' MyG.Ymax, so higher ground plots higher on screen.
            x1 = Xo + (MySP.X - MyG.Xmin) * Ratio_X
            y1 = Yo + (MyG.Ymax - MySP.Z) * Ratio_Y
            ' The tieback runs from the head toward smaller X and downward at Angle degrees below
            ' horizontal. Example: Angle 15, Lfree 10, XScale and YScale 5 px per unit: x2 is
            ' about x1 - 48 and y2 about y1 + 13.
            x2 = x1 - (MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180)) * Ratio_X
            y2 = y1 + (MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180)) * Ratio_Y
            x3 = x1 - ((MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180)) * Ratio_X
            y3 = y1 + ((MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180)) * Ratio_Y
            DP.Handle.X = 0
            DP.Handle.Y = 0
            Dim offX As Double = 2
            Dim Dmax As Double
            myP.Width = 6
            ' Half-width of the bonded band: a 6 px width gives Dmax = 5 when the tieback is
            ' inactive in this stage. When active, the width is the larger of 8 px and Dfix in
            ' pixels, less 2. Example: Dfix 0.5, ConvDX 1, XScale 20: max(8, 10) - 2 = 8, so Dmax
            ' = 8 / 2 + 2 = 6.
            If MySP.IsActive(MyStage) = True Then
                myP.Width = 8
                myP.Width = Math.Max(myP.Width, MyTB.Dfix * MyI.ConvDX * Ratio_X)
                myP.Width = myP.Width - 2
            End If
            Dmax = myP.Width / 2 + 2
            myP.Width = 2
            myP.Color = Color.DimGray
            ' Offsets perpendicular to the tieback axis, sin for X and cos for Y; assigning to
            ' Integer rounds them to whole pixels. The free band uses offX = 2 px.
            Dim delXsmall As Integer = offX * Math.Sin(MySP.Angle * Math.PI / 180)
            Dim delXmore As Integer = Dmax * Math.Sin(MySP.Angle * Math.PI / 180)
            Dim delYsmall As Integer = offX * Math.Cos(MySP.Angle * Math.PI / 180)
            Dim delYmore As Integer = Dmax * Math.Cos(MySP.Angle * Math.PI / 180)
            ReDim PTS(7)
            PTS(0).X = x1 - delXsmall
            PTS(1).X = x2 - delXsmall
            PTS(2).X = x2 - delXmore
            PTS(3).X = x3 - delXmore
            PTS(4).X = x3 + delXmore
            PTS(5).X = x2 + delXmore
            PTS(6).X = x2 + delXsmall
            PTS(7).X = x1 + delXsmall
            PTS(0).Y = y1 - delYsmall
            PTS(1).Y = y2 - delYsmall
            PTS(2).Y = y2 - delYmore
            PTS(3).Y = y3 - delYmore
            PTS(4).Y = y3 + delYmore
            PTS(5).Y = y2 + delYmore
            PTS(6).Y = y2 + delYsmall
            PTS(7).Y = y1 + delYsmall
            ' Reset discards the outline of the previous view before the new points are added.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub
        ''' <summary>
        ''' Same eight-point outline as GenerateFromTieback for a helical pile, with its plan angle
        ''' taken into account. ph = cos(AnglePlan) shortens the horizontal run: 0 degrees shows it
        ''' at full length, 90 degrees collapses it onto a vertical line. The narrow band covers the
        ''' free length and the second band the length Lfix below it.
        ''' </summary>
        Public Sub GenerateFromHelical(ByRef MySP As Helical_Pile,
                                       ByRef MyTB As Helical_Anchor,
                                       ByVal MyStage As Integer,
                                       ByRef MyG As GraphDrawing2.GraphSettings,
                                       ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                       ByRef DP As DetectionPath,
                                       ByRef Xo As Integer,
                                       ByRef Yo As Integer)
            Dim x1, x2, x3, y1, y2, y3 As Integer
            Dim myP As New Pen(Color.DimGray)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim ph As Double = Math.Cos(MySP.AnglePlan / 360 * 2 * Math.PI)
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            x1 = Xo + (MySP.X - MyG.Xmin) * Ratio_X
            y1 = Yo + (MyG.Ymax - MySP.Z) * Ratio_Y
            x2 = x1 - (MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) * ph) * Ratio_X
            y2 = y1 + (MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180)) * Ratio_Y
            x3 = x1 - ((MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180) * ph) * Ratio_X
            y3 = y1 + ((MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180)) * Ratio_Y
            DP.Handle.X = 0
            DP.Handle.Y = 0
            Dim Dmax, Dmin As Double
            myP.Width = 6
            ' Half-width of the free band: half of Dp in pixels, plus 2.
            Dmax = MyTB.Dp * MyI.ConvDX * Ratio_X / 2 + 2
            ' A grouted shaft widens the lower band to half of the largest of 6 px, the grout
            ' diameter in pixels, and Dp in pixels plus 2. Example: Dp 10 px and grout 30 px give
            ' Dmax = 7 and Dmin = 15; without grout both bands use Dmax.
            If MySP.ShaftIsGrouted Then
                Dmin = Math.Max(Math.Max(myP.Width, MySP.ShaftGroutDiameter * MyI.ConvDX * Ratio_X), MyTB.Dp * MyI.ConvDX * Ratio_X + 2) / 2
            Else
                Dmin = Dmax
            End If
            Dim delXsmall As Integer = Dmax * Math.Sin(MySP.Angle * Math.PI / 180)
            Dim delXmore As Integer = Dmin * Math.Sin(MySP.Angle * Math.PI / 180)
            ' The Y offsets also carry ph, so the band narrows together with the run when the pile
            ' is turned in plan.
            Dim delYsmall As Integer = Dmax * Math.Cos(MySP.Angle * Math.PI / 180) * ph
            Dim delYmore As Integer = Dmin * Math.Cos(MySP.Angle * Math.PI / 180) * ph
            ReDim PTS(7)
            PTS(0).X = x1 - delXsmall
            PTS(1).X = x2 - delXsmall
            PTS(2).X = x2 - delXmore
            PTS(3).X = x3 - delXmore
            PTS(4).X = x3 + delXmore
            PTS(5).X = x2 + delXmore
            PTS(6).X = x2 + delXsmall
            PTS(7).X = x1 + delXsmall
            PTS(0).Y = y1 - delYsmall
            PTS(1).Y = y2 - delYsmall
            PTS(2).Y = y2 - delYmore
            PTS(3).Y = y3 - delYmore
            PTS(4).Y = y3 + delYmore
            PTS(5).Y = y2 + delYmore
            PTS(6).Y = y2 + delYsmall
            PTS(7).Y = y1 + delYsmall
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub
        ''' <summary>
        ''' Outlines a non-helical pile made of segments in MySP.Li, each with a start depth Li, an
        ''' end depth Lf and a section whose side dimension sets its width. Every segment adds a
        ''' start and an end point on each side of the axis; the G arrays hold one side and the P
        ''' arrays the other. A tapered segment starts at the half-width of the segment before it,
        ''' so the edge slopes between the two sizes and the first segment cannot be tapered. A
        ''' belled tip adds two more points per side.
        ''' </summary>
        Public Sub GenerateFromHelicalNH(ByRef MySP As Helical_Pile,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByRef DP As DetectionPath,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer)
            Dim myP As New Pen(Color.DimGray)
            Dim i As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim largeSizeofArrayGX, largeSizeofArrayGY As Single
            Dim GX() As Single
            Dim GY() As Single
            Dim PX() As Single
            Dim PY() As Single
            Dim x0, y0 As Single
            Dim ph As Double = Math.Cos(MySP.AnglePlan / 360 * 2 * Math.PI)
            ' Measuring the direction as 180 - Angle makes cos negative and sin positive for
            ' angles between 0 and 90, so depth runs toward smaller X and downward on screen, as
            ' in GenerateFromTieback.
            Dim THETAx As Double = 180 - MySP.Angle
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            'compute ground points
            If MySP.UseBelledCaisson Then
                ' Points per side: two per segment, plus two for the bell. The arrays are used
                ' from index 1, so index 0 stays unused.
                largeSizeofArrayGX = 2 * MySP.Li.Count + 2
            Else
                largeSizeofArrayGX = 2 * MySP.Li.Count
            End If
            largeSizeofArrayGY = largeSizeofArrayGX
            ReDim GX(largeSizeofArrayGX)
            ReDim GY(largeSizeofArrayGY)
            ReDim PX(largeSizeofArrayGX)
            ReDim PY(largeSizeofArrayGY)
            'load east boundary groundpoints
            x0 = (Xo + (MySP.X - MyG.Xmin) * Ratio_X)
            ' Pixel position of the pile head, the origin for every point below.
            y0 = (Yo + (MyG.Ymax - MySP.Z) * Ratio_Y)
            'all except belled caisson
            For i = 1 To MySP.Li.Count
                ' Half the section's side dimension, converted with ConvDX before being scaled to
                ' pixels.
                Dim dside As Single = MyI.ConvDX * ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getDside / 2
                Dim DsidePrime As Single
                If MySP.Li(i - 1).IsTampered Then
                    DsidePrime = MyI.ConvDX * ModMain.NonHelicalSections(MySP.Li(i - 2).NonHelicalIndex).getDside / 2
                Else
                    DsidePrime = dside
                End If
                ' Slot 2(i-1)+1 is the start of segment i, at depth Li along the axis and offset
                ' across it by the start half-width; slot 2(i-1)+2 is its end. Example: segment 2
                ' fills slots 3 and 4.
                GX(2 * (i - 1) + 1) = x0 + MySP.Li(i - 1).Li * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - (-DsidePrime) * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                GY(2 * (i - 1) + 1) = y0 + MySP.Li(i - 1).Li * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + (-DsidePrime) * Ratio_Y * Math.Cos(THETAx * Math.PI / 180) * ph
                If i = MySP.Li.Count And MySP.UseBelledCaisson Then
                    ' For a belled last segment, slot 2i is where the bell begins, BelledHeight
                    ' above the end and still at shaft width; slot 2i+1 is BelledTbase above the
                    ' end at the bell half-width; slot 2i+2 is the tip at the bell half-width.
                    GX(2 * (i - 1) + 2) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 2) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    GX(2 * (i - 1) + 3) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 3) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    GX(2 * (i - 1) + 4) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 4) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                Else
                    GX(2 * (i - 1) + 2) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - (-dside) * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 2) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + (-dside) * Ratio_Y * Math.Cos(THETAx * Math.PI / 180) * ph
                End If
            Next i
            'load west boundary groundpoints
            For i = 1 To MySP.Li.Count
                Dim dside As Single = MyI.ConvDX * ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getDside / 2
                Dim DsidePrime As Single
                If MySP.Li(i - 1).IsTampered Then
                    DsidePrime = MyI.ConvDX * ModMain.NonHelicalSections(MySP.Li(i - 2).NonHelicalIndex).getDside / 2
                Else
                    DsidePrime = dside
                End If
                ' The same points on the other side of the axis, with the offset sign reversed.
                PX(2 * (i - 1) + 1) = x0 + MySP.Li(i - 1).Li * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - DsidePrime * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                PY(2 * (i - 1) + 1) = y0 + MySP.Li(i - 1).Li * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + DsidePrime * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                If i = MySP.Li.Count And MySP.UseBelledCaisson Then
                    PX(2 * (i - 1) + 2) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 2) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    PX(2 * (i - 1) + 3) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 3) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    PX(2 * (i - 1) + 4) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 4) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                Else
                    PX(2 * (i - 1) + 2) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 2) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                End If
            Next i
            ' The closed outline walks down the G side, points 1 to N, then back up the P side
            ' from N to 1. Example: two plain segments give N = 4 and PTS = G1, G2, G3, G4, P4,
            ' P3, P2, P1.
            ReDim PTS(2 * largeSizeofArrayGX - 1)
            For i = 1 To largeSizeofArrayGX
                PTS(i - 1).X = (GX(i))
                PTS(i - 1).Y = (GY(i))
            Next i
            For i = 1 To largeSizeofArrayGX
                PTS(i + largeSizeofArrayGX - 1).X = (PX(largeSizeofArrayGX - i + 1))
                PTS(i + largeSizeofArrayGX - 1).Y = (PY(largeSizeofArrayGX - i + 1))
            Next i
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub
        ''' <summary>
        ''' Stone column outline with the same layout as GenerateFromHelicalNH, taking each
        ''' segment's half-width from the project's stone column section Diameter instead of a
        ''' non-helical section.
        ''' </summary>
        Public Sub GenerateFromSoneColumn(ByRef MySP As Helical_Pile,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByRef DP As DetectionPath,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer)
            Dim myP As New Pen(Color.DimGray)
            Dim i As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim largeSizeofArrayGX, largeSizeofArrayGY As Single
            Dim GX() As Single
            Dim GY() As Single
            Dim PX() As Single
            Dim PY() As Single
            Dim x0, y0 As Single
            Dim ph As Double = Math.Cos(MySP.AnglePlan / 360 * 2 * Math.PI)
            Dim THETAx As Double = 180 - MySP.Angle
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            'compute ground points
            If MySP.UseBelledCaisson Then
                largeSizeofArrayGX = 2 * MySP.Li.Count + 2
            Else
                largeSizeofArrayGX = 2 * MySP.Li.Count
            End If
            largeSizeofArrayGY = largeSizeofArrayGX
            ReDim GX(largeSizeofArrayGX)
            ReDim GY(largeSizeofArrayGY)
            ReDim PX(largeSizeofArrayGX)
            ReDim PY(largeSizeofArrayGY)
            'load east boundary groundpoints
            x0 = (Xo + (MySP.X - MyG.Xmin) * Ratio_X)
            y0 = (Yo + (MyG.Ymax - MySP.Z) * Ratio_Y)
            'all except belled caisson
            For i = 1 To MySP.Li.Count
                ' Half the stone column diameter, used without the ConvDX factor applied to
                ' non-helical sections.
                Dim dside As Single = MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 1).NonHelicalIndex).Diameter / 2
                Dim DsidePrime As Single
                If MySP.Li(i - 1).IsTampered Then
                    ' A tapered segment starts at the previous segment's half-width, so the first
                    ' segment cannot be tapered.
                    DsidePrime = MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 2).NonHelicalIndex).Diameter / 2
                Else
                    DsidePrime = dside
                End If
                GX(2 * (i - 1) + 1) = x0 + MySP.Li(i - 1).Li * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - DsidePrime * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                GY(2 * (i - 1) + 1) = y0 + MySP.Li(i - 1).Li * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + (-DsidePrime) * Ratio_Y * Math.Cos(THETAx * Math.PI / 180) * ph
                If i = MySP.Li.Count And MySP.UseBelledCaisson Then
                    GX(2 * (i - 1) + 2) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 2) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    GX(2 * (i - 1) + 3) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 3) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    GX(2 * (i - 1) + 4) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 4) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                Else
                    GX(2 * (i - 1) + 2) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    GY(2 * (i - 1) + 2) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + (-dside) * Ratio_Y * Math.Cos(THETAx * Math.PI / 180) * ph
                End If
            Next i
            'load west boundary groundpoints
            For i = 1 To MySP.Li.Count
                Dim dside As Single = MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 1).NonHelicalIndex).Diameter / 2
                Dim DsidePrime As Single
                If MySP.Li(i - 1).IsTampered Then
                    DsidePrime = MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 2).NonHelicalIndex).Diameter / 2
                Else
                    DsidePrime = dside
                End If
                PX(2 * (i - 1) + 1) = x0 + MySP.Li(i - 1).Li * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + DsidePrime * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                PY(2 * (i - 1) + 1) = y0 + MySP.Li(i - 1).Li * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - DsidePrime * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                If i = MySP.Li.Count And MySP.UseBelledCaisson Then
                    PX(2 * (i - 1) + 2) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 2) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledHeight) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    PX(2 * (i - 1) + 3) = x0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 3) = y0 + (MySP.Li(i - 1).Lf - MySP.BelledTbase) * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph

                    PX(2 * (i - 1) + 4) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph - MySP.BelledDiam / 2 * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 4) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) + MySP.BelledDiam / 2 * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                Else
                    PX(2 * (i - 1) + 2) = x0 + MySP.Li(i - 1).Lf * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph + dside * Ratio_X * Math.Sin(THETAx * Math.PI / 180)
                    PY(2 * (i - 1) + 2) = y0 + MySP.Li(i - 1).Lf * Ratio_Y * Math.Sin(THETAx * Math.PI / 180) - dside * Ratio_X * Math.Cos(THETAx * Math.PI / 180) * ph
                End If
            Next i
            ' As in GenerateFromHelicalNH, the G points run down and the P points back up, 2N
            ' points in all.
            ReDim PTS(2 * largeSizeofArrayGX - 1)
            For i = 1 To largeSizeofArrayGX
                PTS(i - 1).X = (GX(i))
                PTS(i - 1).Y = (GY(i))
            Next i
            For i = 1 To largeSizeofArrayGX
                PTS(i + largeSizeofArrayGX - 1).X = (PX(largeSizeofArrayGX - i + 1))
                PTS(i + largeSizeofArrayGX - 1).Y = (PY(largeSizeofArrayGX - i + 1))
            Next i
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub
        ''' <summary>
        ''' Builds a hit outline for a load leader: a line running back from (x1, y1) along angle
        ''' THETA1 in radians for MyLength pixels, a tick of width MyTick at its near end, and a
        ''' label box for MyText measured in an 8-point font. The box is placed from the leader's
        ''' slope: beside the far end when it is closer to horizontal, above or below it when
        ''' steeper. Any exception is swallowed and the previous outline stays.
        ''' </summary>
        Public Sub GenerateFromLeader(ByRef g As Graphics,
                                      ByVal x1 As Double,
                                      ByVal y1 As Double,
                                      ByVal MyLength As Double,
                                      ByVal THETA1 As Double,
                                      ByVal MyTick As Double,
                                      ByVal MyOffset As Double,
                                      ByVal MyText As String,
                                      ByRef DP As DetectionPath)
            Dim x2, y2, xc1, yc1, yc2, x3, y3, x4, y4 As Double
            Dim x2p1, x2p2, y2p1, y2p2 As Double
            Dim wt As Double
            Dim PQ1, PQ2, PQ1p1, PQ1p2, PQ3, PQ2p1 As Point
            Dim TPQ1, TPQ2 As PointF
            Dim Fs As Integer = 8
            Dim MyFont As New Font("Arial", Fs)
            wt = MyTick / 2
            Dim xc, yc, wc, hc, widthleft, hleft As Double
            Dim SIZ As SizeF
            Dim CNum As Integer
            Try
                ' (x2, y2) is the load point moved back by MyOffset along the leader, and (x3, y3)
                ' and (x4, y4) are the tick ends wt = MyTick / 2 to either side, perpendicular to
                ' it.
                x2 = x1 - MyOffset * Math.Cos(THETA1)
                y2 = y1 - MyOffset * Math.Sin(THETA1)
                x3 = x2 + wt * Math.Cos(((Math.PI / 2) - THETA1))
                y3 = y2 - wt * Math.Sin(((Math.PI / 2) - THETA1))
                x4 = x2 - wt * Math.Cos(((Math.PI / 2) - THETA1))
                y4 = y2 + wt * Math.Sin(((Math.PI / 2) - THETA1))
                x2p1 = x3 - wt * Math.Cos(THETA1)
                y2p1 = y3 - wt * Math.Sin(THETA1)
                x2p2 = x4 - wt * Math.Cos(THETA1)
                y2p2 = y4 - wt * Math.Sin(THETA1)
                ' Far end of the leader, where the label goes.
                xc1 = x2 - MyLength * Math.Cos(THETA1)
                yc1 = y2 - MyLength * Math.Sin(THETA1)
                PQ2.X = x2
                PQ2.Y = y2
                PQ1.X = x3
                PQ1.Y = y3
                PQ2p1.X = x2p1
                PQ2p1.Y = y2p1
                PQ1p1.X = x4
                PQ1p1.Y = y4
                PQ1p2.X = x2p2
                PQ1p2.Y = y2p2
                PQ3.X = xc1
                PQ3.Y = yc1
                ' wc is half the text width plus 2 px; hc is the text height.
                SIZ = g.MeasureString(MyText, MyFont)
                wc = SIZ.ToPointF.X * 0.5 + 2
                hc = SIZ.ToPointF.Y
                ' Slope of the leader in pixels; below 1 in size the label goes beside the far
                ' end, otherwise above it. Example: THETA1 = 0 puts xc1 at x2 - MyLength, the
                ' slope is 0, and since x2 > xc1 the label sits to the left and CNum becomes 1.
                If x2 <> xc1 Then
                    Dim MyTHETA As Double = (y2 - yc1) / (x2 - xc1)
                    If MyTHETA < 1 And MyTHETA > -1 Then 'write text at Left or Right
                        If x2 > xc1 Then
                            xc = xc1 - MyTick / 2 - wc
                            yc = yc1 - hc / 2
                            widthleft = xc1 + wc
                            hleft = yc1 + hc * 2
                            CNum = 1
                        Else
                            xc = xc1 + MyTick / 2
                            yc = yc1 - hc / 2
                            widthleft = xc1 + wc
                            hleft = yc1 + hc * 2
                        End If
                    End If
                    If Math.Abs(MyTHETA) >= 1 Then 'write text at top or Bottom
                        If y2 >= yc1 Then
                            xc = xc1 - wc / 2
                            yc = yc1 - wt - hc
                            widthleft = xc + wc
                            hleft = yc2 + hc * 2
                        Else
                            xc = xc1 - wc / 2
                            yc = yc1 - wt - hc
                            widthleft = xc + wc
                            hleft = yc2 + hc * 2
                        End If
                    End If
                End If
                ' A vertical leader, with equal X to two decimals, places the label above the far
                ' end when the leader runs upward to it and below when it runs downward.
                If Math.Round(x2, 2) = Math.Round(xc1, 2) Then
                    If y2 >= yc1 Then
                        xc = xc1 - wc / 2
                        yc = yc1 - wt - hc
                        widthleft = xc + wc
                        hleft = yc2 + hc * 2
                    Else
                        xc = xc1 - wc / 2
                        yc = yc1 + wt
                        widthleft = xc + wc
                        hleft = yc2 + hc * 2
                    End If
                End If
                TPQ1.X = xc
                TPQ1.Y = yc
                TPQ2.X = widthleft
                TPQ2.Y = hleft
                widthleft = SIZ.ToPointF.X + 2
                ' Eleven points: 0 to 2 wrap the tick side near (x2, y2), 3 to 8 wrap the label,
                ' and 9 and 10 return along the other side of the tick. The figure is closed, so
                ' point 10 joins point 0.
                ReDim PTS(10)
                Dim DelL As Double = 2
                PTS(0).X = PQ2.X + DelL * Math.Cos(THETA1)
                PTS(0).Y = PQ2.Y + DelL * Math.Sin(THETA1)
                PTS(1).X = PQ1p2.X - DelL * Math.Sin(THETA1)
                PTS(1).Y = PQ1p2.Y + DelL * Math.Cos(THETA1)
                PTS(2).X = PQ1p2.X + (wt - 2) * Math.Sin(THETA1)
                PTS(2).Y = PQ1p2.Y - (wt - 2) * Math.Cos(THETA1)
                ' CNum 0 traces a box 2 * wc wide and hc + 2 tall, starting 5 px left of the
                ' label's X and rising from the far end; CNum 1 traces a box the full text width
                ' plus 2 to the left of the far end, spanning the label's height.
                Select Case CNum
                    Case 0
                        PTS(3).X = PQ3.X - DelL * Math.Sin(THETA1)
                        PTS(3).Y = PQ3.Y
                        PTS(4).X = xc - 5
                        PTS(4).Y = PTS(3).Y
                        PTS(5).X = PTS(4).X
                        PTS(5).Y = PTS(4).Y - hc - DelL
                        PTS(6).X = PTS(5).X + 2 * wc
                        PTS(6).Y = PTS(5).Y
                        PTS(7).X = PTS(6).X
                        PTS(7).Y = PTS(3).Y
                        PTS(8).X = PQ3.X + DelL * Math.Sin(THETA1)
                        PTS(8).Y = PTS(3).Y
                    Case 1
                        PTS(3).X = PQ3.X
                        PTS(3).Y = PQ3.Y + DelL * Math.Cos(THETA1)
                        PTS(4).X = PTS(3).X
                        PTS(4).Y = yc + hc
                        PTS(5).X = PTS(4).X - widthleft
                        PTS(5).Y = PTS(4).Y
                        PTS(6).X = PTS(5).X
                        PTS(6).Y = yc
                        PTS(7).X = PTS(3).X
                        PTS(7).Y = PTS(6).Y
                        PTS(8).X = PTS(3).X
                        PTS(8).Y = PQ3.Y - DelL * Math.Cos(THETA1)

                End Select
                PTS(10).X = PQ2p1.X + DelL * Math.Sin(THETA1)
                PTS(10).Y = PQ2p1.Y - DelL * Math.Cos(THETA1)
                PTS(9).X = PTS(10).X - wt * Math.Sin(THETA1)
                PTS(9).Y = PTS(10).Y + wt * Math.Cos(THETA1)
                GRP.Reset()
                GRP.AddLines(PTS)
                GRP.CloseFigure()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Surface surcharges follow the ground line between their ends; the rest get a straight
        ''' outline between their two end points. Errors are swallowed and the previous outline is
        ''' kept.
        ''' </summary>
        Public Sub GenerateFromSurcharge(ByRef MySU As MOD_Surcharges.Surcharge,
                                         ByRef ST() As MOD_StageClass.Stage,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByVal SCLload As Double,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer,
                                         ByRef DP As DetectionPath)
            Try
                If MySU.IsSurface Then
                    GenerateFromSurfaceSurcharge(MySU, ST, MyStage, MyG, MyI, SCLload, Xo, Yo, DP)
                Else
                    GenerateFromSurchargeGeneral(MySU, ST, MyStage, MyG, MyI, SCLload, Xo, Yo, DP)
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Outlines a surcharge lying on the ground as a polygon between the ground under the load
        ''' and the load line drawn from it. The base runs from X1 through each ground vertex with X
        ''' between X1 and X2, ends included, to X2, and the load at each base point is interpolated
        ''' linearly in X between the stage's end values (qX1, qZ1) and (qX2, qZ2).
        ''' </summary>
        Public Sub GenerateFromSurfaceSurcharge(ByRef MySU As MOD_Surcharges.Surcharge,
                                         ByRef ST() As MOD_StageClass.Stage,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByVal SCLload As Double,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer,
                                         ByRef DP As DetectionPath)
            Dim x1, y1, i, n As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim xref, yref As Integer
            Dim Xmin, Ymax As Double
            i = 0
            xref = 1
            Xmin = MyG.Xmin
            yref = -1
            Ymax = MyG.Ymax
            x1 = Xo + ((MySU.X1) - Xmin) * xref * Ratio_X
            y1 = Yo + (MySU.Q(0).Z1 - Ymax) * yref * Ratio_Y
            Dim iMAX As Integer
            Dim AverageSlope, AverageSlopeTan As Double
            Dim XSU() As Double
            Dim YSU() As Double
            Dim Qx() As Double
            Dim Qy() As Double
            ReDim Preserve XSU(0)
            ReDim Preserve YSU(0)
            ReDim Preserve Qx(0)
            ReDim Preserve Qy(0)
            If MySU.IsSurface Then
                XSU(0) = MySU.X1
                YSU(0) = MySU.Q(MyStage).Z1
                Qx(0) = MySU.Q(MyStage).qX1
                Qy(0) = MySU.Q(MyStage).qZ1
                iMAX = ST(MyStage).SurfaceL.GetUpperBound(0)
                Try
                    ' Change of the vertical load per unit X. Example: X1 = 0, X2 = 10, qZ1 = 100,
                    ' qZ2 = 200 give 10 per unit, so a ground vertex at X = 4 carries 140.
                    AverageSlope = (MySU.Q(MyStage).qZ2 - MySU.Q(MyStage).qZ1) / (MySU.X2 - MySU.X1)
                Catch ex As Exception
                    AverageSlope = 0
                End Try
                Try
                    AverageSlopeTan = (MySU.Q(MyStage).qX2 - MySU.Q(MyStage).qX1) / (MySU.X2 - MySU.X1)
                Catch ex As Exception
                    AverageSlopeTan = 0
                End Try
                For n = 0 To iMAX - 1
                    Dim MyX As Double = ST(MyStage).SurfaceL(n).X
                    Dim MyY As Double = ST(MyStage).SurfaceL(n).Y
                    If MyX >= MySU.X1 And MyX <= MySU.X2 Then
                        i = i + 1
                        ReDim Preserve XSU(i)
                        ReDim Preserve YSU(i)
                        ReDim Preserve Qx(i)
                        ReDim Preserve Qy(i)
                        XSU(i) = MyX
                        YSU(i) = MyY
                        Qy(i) = MySU.Q(MyStage).qZ1 + AverageSlope * (MyX - MySU.X1)
                        Qx(i) = MySU.Q(MyStage).qX1 + AverageSlopeTan * (MyX - MySU.X1)
                    End If
                Next n
                ' The right end is added last with the stage's end elevation Z2 and end loads, so
                ' the base always has at least the two ends.
                i = i + 1
                ReDim Preserve XSU(i)
                ReDim Preserve YSU(i)
                ReDim Preserve Qx(i)
                ReDim Preserve Qy(i)
                XSU(i) = MySU.X2
                YSU(i) = MySU.Q(MyStage).Z2
                Qy(i) = MySU.Q(MyStage).qZ2
                Qx(i) = MySU.Q(MyStage).qX2
                Dim xsrc(i) As Integer
                Dim ysrc(i) As Integer
                Dim xload(i) As Integer
                Dim yload(i) As Integer
                For n = 0 To i
                    xsrc(n) = Xo + (XSU(n) - Xmin) * Ratio_X
                    ysrc(n) = Yo + (Ymax - YSU(n)) * Ratio_Y
                    ' The load tip is the base pixel minus the load times SCLload, so positive
                    ' loads point up and to the left of the base. A zero load would collapse the
                    ' polygon at that point, so the tip is lifted 2 px. Example: Qy = 140 and
                    ' SCLload 0.2 put the tip 28 px above the base.
                    xload(n) = xsrc(n) - Qx(n) * SCLload
                    yload(n) = ysrc(n) - Qy(n) * SCLload
                    If xload(n) = xsrc(n) And yload(n) = ysrc(n) Then
                        yload(n) = ysrc(n) - 2
                    End If
                Next n
                ' 2(i + 1) points: base points left to right, then tips right to left, so the
                ' closed figure runs around the loaded area.
                ReDim PTS(i * 2 + 1)
                For n = 0 To i
                    PTS(n).X = xsrc(n)
                    PTS(n).Y = ysrc(n)
                Next n
                For n = i To 0 Step -1
                    PTS(i + i + 1 - n).X = xload(n)
                    PTS(i + i + 1 - n).Y = yload(n)
                Next n
                GRP.Reset()
                GRP.AddLines(PTS)
                GRP.CloseFigure()
                ' Handle and model position are the left end of the surcharge at this stage.
                DP.Handle.X = xsrc(0)
                DP.Handle.Y = ysrc(0)
                DP.ActualX = MySU.X1
                DP.ActualY = MySU.Q(MyStage).Z1
            End If
        End Sub

        ''' <summary>
        ''' Outlines a surcharge as a quadrilateral from its two ends only: a base from (X1, Z1) to
        ''' (X2, Z2) and load tips at each end scaled by SCLload, built the same way as
        ''' GenerateFromSurfaceSurcharge. It is reached from GenerateFromSurcharge when IsSurface is
        ''' False, in which case the If below fills both ends.
        ''' </summary>
        Public Sub GenerateFromSurchargeGeneral(ByRef MySU As MOD_Surcharges.Surcharge,
                                         ByRef ST() As MOD_StageClass.Stage,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByVal SCLload As Double,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer,
                                         ByRef DP As DetectionPath)
            Dim x1, y1, i, n As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim xref, yref As Integer
            Dim Xmin, Ymax As Double
            i = 0
            xref = 1
            Xmin = MyG.Xmin
            yref = -1
            Ymax = MyG.Ymax
            x1 = Xo + ((MySU.X1) - Xmin) * xref * Ratio_X
            y1 = Yo + (MySU.Q(0).Z1 - Ymax) * yref * Ratio_Y
            Dim myIsActive As Boolean = MySU.Q(MyStage).IsActive
            Dim XSU(1), YSU(1) As Double
            Dim Qx(1), Qy(1) As Double
            If MySU.IsOnWall Or (Not MySU.IsSurface) Then
                XSU(0) = MySU.X1
                YSU(0) = MySU.Q(MyStage).Z1
                Qx(0) = MySU.Q(MyStage).qX1
                Qy(0) = MySU.Q(MyStage).qZ1
                Dim iMAX As Integer
                iMAX = ST(MyStage).SurfaceL.GetUpperBound(0)
                XSU(1) = MySU.X2
                YSU(1) = MySU.Q(MyStage).Z2
                Qy(1) = MySU.Q(MyStage).qZ2
                Qx(1) = MySU.Q(MyStage).qX2
            End If
            i = 1
            Dim xsrc(i), ysrc(i), xload(i), yload(i) As Integer
            For n = 0 To i
                xsrc(n) = Xo + (XSU(n) - Xmin) * Ratio_X
                ysrc(n) = Yo + (Ymax - YSU(n)) * Ratio_Y
                xload(n) = xsrc(n) - Qx(n) * SCLload
                yload(n) = ysrc(n) - Qy(n) * SCLload
                If xload(n) = xsrc(n) And yload(n) = ysrc(n) Then
                    yload(n) = ysrc(n) - 2
                End If
            Next n
            ' Four points: base left, base right, tip right, tip left.
            ReDim PTS(i * 2 + 1)
            For n = 0 To i
                PTS(n).X = xsrc(n)
                PTS(n).Y = ysrc(n)
            Next n
            For n = i To 0 Step -1
                PTS(i + i + 1 - n).X = xload(n)
                PTS(i + i + 1 - n).Y = yload(n)
            Next n
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a line load as a leader whose length is the resultant magnitude times SCLLOAD
        ''' pixels and whose direction comes from this stage's X and Z load components. The
        ''' resultant, rounded to three decimals, is also the label text, with an 8 px tick and no
        ''' offset from the load point. Example: Px = 3 and Pz = 4 give 5, drawn 50 px long at
        ''' SCLLOAD 10.
        ''' </summary>
        Public Sub GenerateFromLineLoad(ByRef g As Graphics, ByVal MyL As LineLoads.LineLoad, ByVal MyStage As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal SCLLOAD As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)
            Dim x1, y1 As Integer
            Dim Qload As Double = SCLLOAD
            Dim Qlength As Integer = 8
            Dim myP As New Pen(Color.DimGray)
            Dim myB As New SolidBrush(Color.Red)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim RSLT As Double
            myP.Width = 1
            x1 = Xo + (MyL.XPosition - MyG.Xmin) * Ratio_X
            y1 = Yo + (MyG.Ymax - MyL.ZPositions(MyStage)) * Ratio_Y
            Dim XYZ As Object
            myP.Color = Color.Red
            Dim angle_force As Double
            ' If the angle cannot be computed it stays 0, a horizontal leader.
            Try
                angle_force = FindAnglefromX(MyL.PxLoads(MyStage), MyL.PzLoads(MyStage), 0, 0)
            Catch ex As Exception
            End Try
            If MyL.PzLoads(MyStage) = 0 Then
                XYZ = MyL.PxLoads(MyStage)
            End If
            RSLT = Math.Round(((MyL.PxLoads(MyStage)) ^ 2 + (MyL.PzLoads(MyStage)) ^ 2) ^ 0.5, 3)
            DP.ActualX = MyL.XPosition
            DP.ActualY = MyL.ZPositions(MyStage)
            DP.Handle.X = x1
            DP.Handle.Y = y1
            GenerateFromLeader(g, x1, y1, RSLT * Qload, angle_force, Qlength, 0, RSLT, DP)
        End Sub

        ''' <summary>
        ''' Same leader outline as GenerateFromLineLoad for a pile load group, built from the
        ''' primary horizontal and axial loads at the load group's X and Z.
        ''' </summary>
        Public Sub GenerateFromLoadGroup(ByRef g As Graphics,
                                         ByVal MyL As LoadGroup,
                                         ByVal MyStage As Integer,
                                         ByRef MyG As GraphDrawing2.GraphSettings,
                                         ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                         ByVal SCLLOAD As Double,
                                         ByRef Xo As Integer,
                                         ByRef Yo As Integer,
                                         ByRef DP As DetectionPath,
                                         ByRef MySP As Helical_Pile)
            Dim x1, y1 As Integer
            Dim Qload As Double = SCLLOAD
            Dim Qlength As Integer = 8
            Dim myP As New Pen(Color.DimGray)
            Dim myB As New SolidBrush(Color.Red)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim RSLT As Double
            myP.Width = 1
            x1 = Xo + (MyL.X - MyG.Xmin) * Ratio_X
            y1 = Yo + (MyG.Ymax - MyL.Z) * Ratio_Y
            myP.Color = Color.Red
            Dim angle_force As Double
            Try
                angle_force = FindAnglefromX(MyL.HorizontalXPrimary(MyStage), MyL.AxialPrimary(MyStage), 0, 0)
                ' Rotates the leader by the pile's tilt from vertical, 90 - Angle degrees,
                ' corrected for unequal axis scales through tan and the XScale/YScale ratio.
                ' Example: Angle 90 adds nothing; with equal scales, Angle 60 adds 30 degrees, in
                ' radians.
                angle_force = angle_force + Math.Atan(Math.Tan(Math.PI / 2 - (MySP.Angle * Math.PI / 180)) * MyG.XScale / MyG.YScale)
            Catch ex As Exception
            End Try
            RSLT = Math.Round((MyL.HorizontalXPrimary(MyStage) ^ 2 + MyL.AxialPrimary(MyStage) ^ 2) ^ 0.5, 3)
            DP.ActualX = MyL.X
            DP.ActualY = MyL.Z
            DP.Handle.X = x1
            DP.Handle.Y = y1
            GenerateFromLeader(g, x1, y1, RSLT * Qload, angle_force, Qlength, 0, RSLT, DP)
        End Sub

        ''' <summary>
        ''' Outlines trapezoidal load combination myloadsIndex on a pile as a quadrilateral beside
        ''' the pile face: two points on the face at the start depth Li and end depth Lf, and two
        ''' load tips pushed out by the start loads (Qxs, Qzs) and end loads (Qxf, Qzf). Tips are
        ''' scaled so the largest component of any combination reaches Dmax. A combination inactive
        ''' in the stage, and not the same for all stages, leaves all four points at zero.
        ''' </summary>
        Public Sub GenerateFromLoadGroupTrap(ByRef g As Graphics,
                                             ByVal myloadsIndex As Integer,
                                             ByRef MyLoads As TrapLoadGroup,
                                             ByVal MyStage As Integer,
                                             ByRef MyG As GraphDrawing2.GraphSettings,
                                             ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                             ByVal SCLLOAD As Double,
                                             ByRef Xo As Integer,
                                             ByRef Yo As Integer,
                                             ByRef DP As DetectionPath,
                                             ByRef MySP As Helical_Pile)
            Dim i As Integer
            Dim MyL As Loads.StagedLoad = MyLoads.Combinations(myloadsIndex)
            Dim myP As New Pen(Color.DimGray)
            Dim myB As New SolidBrush(Color.Red)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            myP.Width = 1
            Dim xref, yref As Integer
            Dim Xmin, Ymax As Single
            Dim ANGLE_SUM As Single = 90 - MySP.Angle
            ' Mirrors the X axis when it is reversed and measures Y from Ymin or Ymax, as
            ' GenerateFromPoint does.
            If MyG.ReverseXAxis = False Then
                xref = 1
                Xmin = MyG.Xmin
            Else
                xref = -1
                Xmin = MyG.Xmax
            End If
            If MyG.DrawCurve = False Then
                yref = 1
                Ymax = MyG.Ymin
            Else
                yref = -1
                Ymax = MyG.Ymax
            End If
            Dim Qlength As Single
            Dim Qmax As Single
            Dim istage As Integer
            ' Qlength is the widest part of the pile, used to place its face: the largest of Dp,
            ' grout diameter, external pipe Dp and RC height for a helical pile, the largest
            ' section D for a non-helical one, and the largest stone column diameter times ConvLD
            ' for a stone column.
            Select Case MySP.GeneralType
                Case 1
                    Qlength = 0
                    Qlength = Math.Max(Qlength, ModMain.HelicalAnchors(MySP.Index).Dp)
                    If MySP.ShaftIsGrouted Then
                        Qlength = Math.Max(Qlength, MySP.ShaftGroutDiameter)
                    End If
                    If ModMain.HelicalAnchors(MySP.Index).HasExternalPipe Then
                        Qlength = Math.Max(Qlength, ModMain.HelicalAnchors(MySP.Index).ExternalPipe.Dp)
                    End If
                    If ModMain.HelicalAnchors(MySP.Index).HasExternalRC Then
                        Qlength = Math.Max(Qlength, ModMain.HelicalAnchors(MySP.Index).RC.Height)
                    Else

                    End If
                Case 0
                    Qlength = 0
                    For i = 1 To MySP.Li.Count
                        If ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getD > Qlength Then
                            Qlength = ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getD
                        End If
                    Next i
                Case 2
                    Qlength = 0
                    For i = 1 To MySP.Li.Count
                        If MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 1).NonHelicalIndex).Diameter > Qlength Then
                            Qlength = MOD_3D_Project.Project3D.StoneColumnSections(MySP.Li(i - 1).NonHelicalIndex).Diameter
                        End If
                    Next i
                    Qlength = Qlength * MyI.ConvLD
            End Select
            ' Qmax is the largest absolute load component over all combinations, read at stage 0
            ' for combinations that are the same for all stages and at MyStage otherwise.
            For i = 0 To MyLoads.Combinations.Count - 1
                If MyLoads.Combinations(i).IsSameAllStages Then
                    istage = 0
                Else
                    istage = MyStage
                End If
                Qmax = Math.Max(Qmax, Math.Max(Math.Max(Math.Max(Math.Abs(MyLoads.Combinations(i).Qxf(istage)), Math.Abs(MyLoads.Combinations(i).Qxs(istage))), Math.Abs(MyLoads.Combinations(i).Qzf(istage))), Math.Abs(MyLoads.Combinations(i).Qzs(istage))))
            Next i
            If MyL.IsSameAllStages Then
                istage = 0
            Else
                istage = MyStage
            End If
            'angle below
            ReDim PTS(3)
            If (MyL.IsActive(istage)) Or (MyL.IsSameAllStages) Then
                Dim Dmax As Single
                ' Dmax is half of Qlength or of 60 px expressed in model units, whichever is
                ' larger, so the largest load tip stands at least 30 px from the face. Example:
                ' with Dmax worth 30 px, Qxs = 50 and Qmax = 100 put the start tip 15 px out
                ' across the pile.
                Dmax = Math.Max(Qlength, 60 / MyI.ConvDX / Ratio_X) * MyI.ConvDX / 2
                myP.Color = Color.Red
                ' Local coordinates: X0 across the pile from its face, Y0 along it as MyL.Li minus
                ' the pile's Z. They are turned into screen coordinates by ANGLE_SUM = 90 - Angle.
                Dim X0 As Single = -Qlength * MyI.ConvDX / 2 * xref - Dmax * MyL.Qxs(istage) / Qmax
                Dim Y0 As Single = MyL.Li(istage) - MySP.Z - Dmax * MyL.Qzs(istage) / Qmax
                ' Array order 0, 1, 2, 3 is start tip, start face, end face, end tip, so the
                ' closed figure is the loaded strip even though point 3 is computed before point
                ' 2.
                PTS(0).X = Xo + -Xmin * xref * Ratio_X + X0 * Ratio_X * Math.Cos(ANGLE_SUM / 180 * Math.PI) - Y0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)
                PTS(0).Y = Yo + -Ymax * yref * Ratio_Y + Y0 * Ratio_Y * Math.Cos(ANGLE_SUM / 180 * Math.PI) + X0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)

                X0 = -Qlength * MyI.ConvDX / 2 * xref
                Y0 = MyL.Li(istage) - MySP.Z
                PTS(1).X = Xo + -Xmin * xref * Ratio_X + X0 * Ratio_X * Math.Cos(ANGLE_SUM / 180 * Math.PI) - Y0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)
                PTS(1).Y = Yo + -Ymax * yref * Ratio_Y + Y0 * Ratio_Y * Math.Cos(ANGLE_SUM / 180 * Math.PI) + X0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)

                X0 = -Qlength * MyI.ConvDX / 2 * xref - Dmax * MyL.Qxf(istage) / Qmax
                Y0 = MyL.Lf(istage) - MySP.Z - Dmax * MyL.Qzf(istage) / Qmax
                PTS(3).X = Xo + -Xmin * xref * Ratio_X + X0 * Ratio_X * Math.Cos(ANGLE_SUM / 180 * Math.PI) - Y0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)
                PTS(3).Y = Yo + -Ymax * yref * Ratio_Y + Y0 * Ratio_Y * Math.Cos(ANGLE_SUM / 180 * Math.PI) + X0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)

                X0 = -Qlength * MyI.ConvDX / 2 * xref
                Y0 = MyL.Lf(istage) - MySP.Z
                PTS(2).X = Xo + -Xmin * xref * Ratio_X + X0 * Ratio_X * Math.Cos(ANGLE_SUM / 180 * Math.PI) - Y0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)
                PTS(2).Y = Yo + -Ymax * yref * Ratio_Y + Y0 * Ratio_Y * Math.Cos(ANGLE_SUM / 180 * Math.PI) + X0 * Ratio_X * Math.Sin(ANGLE_SUM / 180 * Math.PI)

            End If
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines one plotted point as a diamond, plus a tab over its label when captions or data
        ''' labels are on. X may be on a log scale, as log10 of the value minus log10 of Xmin, where
        ''' that offset stays 0 unless Xmin is at least 10. Errors are swallowed and the previous
        ''' outline is kept.
        ''' </summary>
        Public Sub GenerateFromPoint(ByRef g As Graphics, ByRef MyD As GraphDrawing2.SeriesStyle, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xval As Double, ByRef Yval As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)
            Dim x1, y1, i As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim xref, yref As Integer
            Dim Xmin, Ymax As Double
            Dim MyText As String
            Dim MyFont As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
            Dim planB As New SolidBrush(Color.Black)
            Dim Xlog As Double
            If MyG.Xmin >= 10 Then Xlog = Math.Log(MyG.Xmin, 10)
            Dim IsText As Boolean = False
            Dim X0, Y0, jj As Integer
            i = MyD.MarkerSize + 5 : jj = i

            Try
                ' A reversed X axis measures from Xmax with the sign flipped; with DrawCurve off,
                ' y grows as the value rises above Ymin, otherwise it grows as the value drops
                ' below Ymax.
                If MyG.ReverseXAxis = False Then
                    xref = 1
                    Xmin = MyG.Xmin
                Else
                    xref = -1
                    Xmin = MyG.Xmax
                End If
                If MyG.DrawCurve = False Then
                    yref = 1
                    Ymax = MyG.Ymin
                Else
                    yref = -1
                    Ymax = MyG.Ymax
                End If
                x1 = Xo + ((Xval) - Xmin) * xref * Ratio_X
                If MyG.LogXAxis = True Then
                    x1 = Xo + ((Math.Log(Xval, 10)) - Xlog) * xref * Ratio_X
                End If
                y1 = Yo + (Yval - Ymax) * yref * Ratio_Y
                DP.ActualX = Xval
                DP.ActualY = Yval
                If MyD.ShowCaption = True Or MyD.ShowDataLabels = True Then
                    IsText = True
                End If
                If MyD.LineWidth = 0 Then
                    X0 = x1 + 1
                    Y0 = y1 + 1
                End If
                Select Case MyD.LineWidth
                    Case Is = 0
                    Case Else
                End Select
                ' Label text: both flags give "(x,y)" with two decimals, data labels alone give y,
                ' and caption alone gives x; it is used here only to measure the tab width.
                If MyD.ShowCaption = True And MyD.ShowDataLabels = True Then
                    MyText = "(" & Math.Round(Xval, 2) & "," & Math.Round(Yval, 2) & ")"
                ElseIf MyD.ShowCaption = False And MyD.ShowDataLabels = True Then
                    MyText = Math.Round(Yval, 2)
                ElseIf MyD.ShowCaption = True And MyD.ShowDataLabels = False Then
                    MyText = Math.Round(Xval, 2).ToString
                End If

                DP.Handle.X = x1
                DP.Handle.Y = y1
                ReDim PTS(3)
                ' Xlog is reused as the diamond's half-size: half the marker size plus 1, at least
                ' 2 px. Example: MarkerSize 6 gives a diamond from x1 - 4 to x1 + 4.
                Xlog = Math.Max(MyD.MarkerSize / 2 + 1, 2)
                PTS(0).X = x1
                PTS(1).X = x1 + Xlog
                PTS(2).X = x1
                PTS(3).X = x1 - Xlog
                PTS(0).Y = y1 - Xlog
                PTS(1).Y = y1
                PTS(2).Y = y1 + Xlog
                PTS(3).Y = y1


                ' With text, the outline continues from the top vertex left to x1 - 20, up to y1 -
                ' 15, right by the text width and back down, so the label's tab joins the diamond
                ' in one figure.
                If IsText = True Then
                    ReDim Preserve PTS(8)
                    PTS(4).X = PTS(0).X
                    PTS(4).Y = PTS(0).Y
                    PTS(5).X = x1 - 20
                    PTS(5).Y = PTS(4).Y
                    Dim siz As SizeF = g.MeasureString(MyText, MyFont)
                    PTS(6).X = PTS(5).X
                    PTS(6).Y = y1 - 15
                    PTS(7).X = PTS(6).X + siz.ToPointF.X
                    PTS(7).Y = PTS(6).Y
                    PTS(8).X = PTS(7).X
                    PTS(8).Y = PTS(4).Y

                End If
                GRP.Reset()
                GRP.AddLines(PTS)
                GRP.CloseFigure()
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Outlines a line segment as a thin band about 2 px tall, passed through Offset_Path with
        ''' an offset of 1 before it is copied into GRP. X uses the same log-scale rule as
        ''' GenerateFromPoint. Unlike most generators here, the figure is not closed after the lines
        ''' are added.
        ''' </summary>
        Public Sub GenerateFromLine(ByRef g As Graphics, ByRef MyD As GraphDrawing2.SeriesStyle, ByRef MyG As GraphDrawing2.GraphSettings, ByRef Xval1 As Double, ByRef Yval1 As Double, ByRef Xval2 As Double, ByRef Yval2 As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)
            Dim x1, y1, X2, Yon, j As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim xref, yref As Integer
            Dim Xmin, Ymax As Double
            Dim Xlog As Double
            If MyG.Xmin >= 10 Then Xlog = Math.Log(MyG.Xmin, 10)
            Try
                If MyG.ReverseXAxis = False Then
                    xref = 1
                    Xmin = MyG.Xmin
                Else
                    xref = -1
                    Xmin = MyG.Xmax
                End If
                If MyG.DrawCurve = False Then
                    yref = 1
                    Ymax = MyG.Ymin
                Else
                    yref = -1
                    Ymax = MyG.Ymax
                End If
                x1 = Xo + ((Xval1) - Xmin) * xref * Ratio_X
                If MyG.LogXAxis = True Then
                    x1 = Xo + ((Math.Log(Xval1, 10)) - Xlog) * xref * Ratio_X
                End If
                y1 = Yo + (Yval1 - Ymax) * yref * Ratio_Y
                X2 = Xo + ((Xval2 - Xval1) * xref * Ratio_X)
                If MyG.LogXAxis = True Then
                    X2 = Xo + ((Math.Log(Xval2, 10)) - (Math.Log(Xval1, 10))) * xref * Ratio_X
                End If
                Yon = Yo + (Yval2 - Yval1) * yref * Ratio_Y
                DP.ActualX = Xval1
                DP.ActualY = Yval1
                If X2 < x1 Then
                    x1 = x1 + (Math.Abs(X2))
                    X2 = X2 + (Math.Abs(X2))
                End If
                If Yon < y1 Then
                    y1 = y1 + (Math.Abs(Yon) + 5)
                    Yon = Yon + (Math.Abs(Yon) + 5)
                End If
                DP.Handle.X = x1
                DP.Handle.Y = y1
                Dim PTSX(3) As Double
                Dim PTSY(3) As Double
                PTSX(0) = x1
                PTSX(1) = X2
                PTSX(2) = X2
                PTSX(3) = x1

                ' The four corners lie 1 px above and below each end.
                PTSY(0) = y1 + 1
                PTSY(1) = Yon + 1
                PTSY(2) = Yon - 1
                PTSY(3) = y1 - 1
                Try
                    Dim offset As Double = 1
                    Offset_Path(PTSX, PTSY, PTSX, PTSY, offset, True)
                    ReDim PTS(3)
                    For j = 0 To 3
                        PTS(j).X = PTSX(j)
                        PTS(j).Y = PTSY(j)
                    Next j
                    GRP.Reset()
                    GRP.AddLines(PTS)
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Outlines a boring in one of two layouts. In the section, a column 10 px wide centred on
        ''' the boring X runs from its top elevation EL(1) down to the graph bottom, with a 15 px
        ''' tab above the top as wide as the boring name. Beside the section, a box starts at the
        ''' first surface point of stage 0, is as wide as the longest soil text plus 20 px, and is
        ''' shifted left by that width when PlaceAtRightIfApplicableB is True.
        ''' </summary>
        Public Sub GenerateFromBoringSection(ByRef g As Graphics, ByVal MyB As BoringHelpers.Boring, ByVal MyG As GraphDrawing2.GraphSettings, ByVal MyN As Integer, ByRef DS As MOD_DesignSection.DesignSection, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, ByRef MyFont As Font, ByRef MyFontC As Font, ByVal ShowOnSideB As Boolean, ByRef PlaceAtRightIfApplicableB As Boolean, ByRef Soils As List(Of Soil))
            Dim x1, y1, y2, i, j As Integer
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim MaxwidText As Integer = 10
            Dim bottom As Double
            bottom = Math.Max(MyB.Z, MyB.EL(1))
            If ShowOnSideB = False Then
                y1 = Yo + (MyG.Ymax - MyB.EL(1)) * Ratio_Y 'top
                y2 = Yo + (MyG.Ymax - MyG.Ymin) * Ratio_Y 'bottom
                x1 = Xo + (MyB.X - MyG.Xmin) * Ratio_X - MaxwidText / 2
                Dim wid As Integer = g.MeasureString(MyB.Name, MyFont).ToPointF.X
                Dim hei As Integer = g.MeasureString(MyB.Name, MyFont).ToPointF.X
                j = Yo + (MyG.Ymax - MyB.EL(1)) * Ratio_Y
                DP.ActualX = MyB.X
                DP.ActualY = MyB.EL(1)
                ' Points: 0 top left, 1 bottom left, 2 bottom right, 3 top right, 4 right of the
                ' tab, 5 and 6 top of the tab, 7 left of the tab, then back to 0.
                ReDim PTS(7)
                PTS(0).X = x1
                PTS(1).X = PTS(0).X
                PTS(2).X = x1 + MaxwidText
                PTS(3).X = PTS(2).X
                PTS(6).X = PTS(0).X - wid / 2
                PTS(4).X = PTS(0).X + wid / 2 + MaxwidText
                PTS(5).X = PTS(4).X
                PTS(7).X = PTS(6).X
                PTS(0).Y = y1
                PTS(7).Y = PTS(0).Y
                PTS(6).Y = j - 15
                PTS(5).Y = PTS(6).Y
                PTS(4).Y = PTS(0).Y
                PTS(3).Y = PTS(0).Y
                DP.Handle.X = x1 + MaxwidText / 2
                DP.Handle.Y = y1
                PTS(1).Y = Yo + (MyG.Ymax - MyG.Ymin) * Ratio_Y
                ' The bottom is kept no higher than the top, so a boring starting below the graph
                ' bottom still gives a valid figure.
                PTS(1).Y = Math.Max(PTS(1).Y, PTS(0).Y)
                PTS(2).Y = PTS(1).Y
            Else
                Dim Nlayers As Integer = MyB.Nlayers()
                Dim MyValueC, MyValueFr As Double
                Dim MyStringC As String
                Dim myText(Nlayers) As String
                Dim myTextFR(Nlayers) As String
                Dim myTextC(Nlayers) As String
                Dim myValuesFR(Nlayers) As Double
                Dim myValuesC(Nlayers) As Double
                y1 = Yo + (MyG.Ymax - MyB.EL(1)) * Ratio_Y 'top
                y2 = Math.Abs(MyG.Ymax - MyG.Ymin) * Ratio_Y + Yo 'bottom
                x1 = Xo + (DS.Stages(0).SurfaceL(0).X - MyG.Xmin) * Ratio_X
                ' Layers run from 1 to Nlayers, each looked up in the project soils through
                ' MyLayerIndex, and each soil text is measured to find the widest.
                For i = 1 To Nlayers
                    MyValueC = Math.Round(Soils(MyB.MyLayerIndex(i)).c, 0)
                    MyValueFr = Math.Round(Soils(MyB.MyLayerIndex(i)).FR, 2)
                    MyStringC = "c= "
                    ' For SoilType 1 the strength labels follow the stage's UndrainedAnalysis: 0
                    ' shows c' and friction, 1 shows Su with zero friction, and 2 shows Su and
                    ' zeroes friction only for soils marked undrained.
                    If Soils(MyB.MyLayerIndex(i)).SoilType = 1 Then
                        Select Case DS.Stages(MyN).UndrainedAnalysis
                            Case 0
                                MyStringC = "c'= "
                                MyValueC = Soils(MyB.MyLayerIndex(i)).c
                                MyValueFr = Soils(MyB.MyLayerIndex(i)).FR
                            Case 1
                                MyStringC = "Su="
                                MyValueC = Soils(MyB.MyLayerIndex(i)).Su
                                MyValueFr = 0
                            Case 2
                                MyStringC = "Su"
                                MyValueC = Soils(MyB.MyLayerIndex(i)).Su
                                If Soils(MyB.MyLayerIndex(i)).IsUndrained = True Then
                                    MyValueFr = 0
                                End If
                        End Select
                    End If
                    Dim MyStringGT, MyStringC1 As String
                    MyStringGT = "gt= " & (Math.Round(Soils(MyB.MyLayerIndex(i)).gt, 3)) & " " & DS.ProjectInfo.UnitDS
                    myTextC(i) = MyStringGT
                    ' Cohesion and friction labels count toward the width only when their values
                    ' are above zero.
                    If MyValueC > 0 Then MyStringC1 = MyStringC & Math.Round(MyValueC, 1) & " " & DS.ProjectInfo.UnitC
                    myText(i) = "Fr= " & Math.Round(MyValueFr, 3) & " deg"
                    MaxwidText = Math.Max(MaxwidText, g.MeasureString(Soils(MyB.MyLayerIndex(i)).Name, MyFont).Width)
                    MaxwidText = Math.Max(MaxwidText, g.MeasureString(MyStringGT, MyFontC).Width)
                    myValuesFR(i) = MyValueFr
                    myValuesC(i) = MyValueC
                    If MyValueC > 0 Then MaxwidText = Math.Max(MaxwidText, g.MeasureString(MyStringC1, MyFontC).Width)
                    If MyValueFr > 0 Then MaxwidText = Math.Max(MaxwidText, g.MeasureString(myText(i), MyFontC).Width)
                Next
                ' 20 px margin. Example: a widest label of 80 px gives a box 100 px wide.
                MaxwidText = MaxwidText + 20
                If PlaceAtRightIfApplicableB = True Then
                    x1 = x1 - MaxwidText
                End If
                ReDim PTS(3)
                PTS(0).X = x1
                PTS(1).X = PTS(0).X
                PTS(2).X = x1 + MaxwidText
                PTS(3).X = PTS(2).X
                PTS(0).Y = y1
                PTS(1).Y = Math.Max(PTS(0).Y, y2)
                PTS(2).Y = PTS(1).Y
                PTS(3).Y = PTS(0).Y
            End If
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Outlines a level water table as a band 2 px tall across the graph, or between XcL1 and
        ''' XcR1 when UseCustomXLIMs is True, with a water mark symbol at its middle. The eleven
        ''' points are shared: this method sets the band corners 0, 5, 6 and 10, and
        ''' GenerateFromWaterMark fills 1 to 4 and 7 to 9 around the middle. A table above MyI.Top
        ''' or below MyI.Bottom leaves every point at the zero value from ReDim.
        ''' </summary>
        Public Sub GenerateFromGroundWaterTable(ByRef g As Graphics,
                                                ByVal MyWT As FlowBoundaryHelpers.AnalysisOptions,
                                                ByVal MyST As MOD_StageClass.Stage,
                                                ByVal MyStage As Integer,
                                                ByRef MyG As GraphDrawing2.GraphSettings,
                                                ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                ByRef UseCustomXLIMs As Boolean,
                                                ByRef XcL1 As Double,
                                                ByRef XcR1 As Double,
                                                ByRef Xo As Integer,
                                                ByRef Yo As Integer,
                                                ByRef DP As DetectionPath,
                                                ByRef DS As MOD_DesignSection.DesignSection)
            Dim x1, y1, x2, y2 As Integer
            Dim myP As New Pen(Color.DimGray)
            Dim myB As New SolidBrush(Color.LightBlue)
            Dim Ratio_X As Double = MyG.XScale
            Dim Ratio_Y As Double = MyG.YScale
            Dim Xmin As Double
            Dim xref As Integer
            xref = 1
            Xmin = MyG.Xmin
            myP.Width = 1
            myP.Color = Color.Blue
            ReDim PTS(10)
            ' Xmin equals MyG.Xmin, so x1 is Xo itself and x2 is Xo plus the full graph width.
            x1 = Xo + (MyG.Xmin - Xmin) * xref * Ratio_X
            x2 = Xo + ((MyG.Xmax - MyG.Xmin)) * xref * Ratio_X
            DP.ActualX = MyG.Xmin
            If UseCustomXLIMs = True Then
                x1 = Xo + ((XcL1) - Xmin) * xref * Ratio_X
                x2 = Xo + ((XcR1) - Xmin) * xref * Ratio_X
                DP.ActualX = XcL1
            End If
            y1 = Yo + (MyG.Ymax - MyWT.Z) * Ratio_Y
            y2 = y1
            DP.ActualY = MyWT.Z
            If MyWT.Z > MyI.Top Or MyWT.Z < MyI.Bottom Then
            Else
                GenerateFromWaterMark(g, (x1 + x2) / 2, (y1 + y2) / 2)
                PTS(0).X = x1
                PTS(0).Y = y1 - 1
                PTS(5).Y = y1 - 1
                PTS(5).X = x2
                PTS(6).X = x2
                PTS(6).Y = y1 + 1
                PTS(10).X = x1
                PTS(10).Y = y1 + 1
            End If
            DP.Handle.X = x1
            DP.Handle.Y = y1
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Writes the water mark's points into PTS slots 1 to 4 and 7 to 9, so PTS must already
        ''' hold at least ten points; it relies on GenerateFromGroundWaterTable for that and for
        ''' building the path. Above the line it traces a triangle 20 px wide whose top lies 14 px
        ''' over the line, below it a small V 7 px deep. Example: centre (200, 100) gives (199,99),
        ''' (190,86), (210,86), (201,99) above and (214,101), (200,107), (186,101) below.
        ''' </summary>
        Public Sub GenerateFromWaterMark(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer)
            Dim x0, y0, x1, y11, y2, wt As Integer
            Dim myP As New Pen(Color.Blue)
            Dim myB As New SolidBrush(Color.LightBlue)
            wt = 4
            x0 = 20
            x1 = MyX - (x0) / 2
            y0 = MyX + (x0) / 2
            y11 = MyY - ((x0) / 2) - wt
            y2 = MyY - wt
            PTS(1).X = MyX - 1
            PTS(2).X = x1
            PTS(3).X = y0
            PTS(4).X = MyX + 1
            PTS(1).Y = MyY - 1
            PTS(2).Y = y11
            PTS(3).Y = y11
            PTS(4).Y = MyY - 1

            PTS(7).X = PTS(3).X + wt
            PTS(8).X = MyX
            PTS(9).X = PTS(2).X - wt
            PTS(7).Y = MyY + 1
            PTS(8).Y = MyY + 7
            PTS(9).Y = MyY + 1

        End Sub
        ''' <summary>
        ''' Delegates to the custom water surface line, styled with the first water series setting
        ''' of design section nDES in the shared project.
        ''' </summary>
        Public Sub GenerateFromGroundWaterSurface(ByRef g As Graphics, ByVal MyWT As FlowBoundaryHelpers.AnalysisOptions, ByVal MyStage As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, ByRef nDES As Integer)
            MyWT.CustomSurface.GenerateDetectionPaths(Xo, Yo, MyG, DP, MOD_3D_Project.Project3D.DesignSections(nDES).WaterSettings(0), nDES, g)
        End Sub
        ''' <summary>
        ''' Delegates to the surface line's own outline builder with series style MyD.
        ''' </summary>
        Public Sub GenerateFromSurfaceLine(ByRef g As Graphics, ByVal MySL As SurfaceLine, ByVal MyStage As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, ByRef nDES As Integer, ByRef MyD As GraphDrawing2.SeriesStyle)
            MySL.GenerateDetectionPaths(Xo, Yo, MyG, DP, MyD, nDES, g)
        End Sub
        ''' <summary>
        ''' Adds to the given GraphicsPath, not GRP, an arc of radius MyOffset around (x0, y0) from
        ''' THETA1 to THETA2 in 5 degree steps, and two barbs at the THETA2 end. The tick half-width
        ''' and the step take the sign of THETA2 - THETA1, so the arc may run either way.
        ''' </summary>
        Public Sub GenerateFromLeaderAngle(ByRef g As GraphicsPath, ByVal x0 As Double, ByVal y0 As Double, ByVal THETA1 As Double, ByVal THETA2 As Double, ByVal MyThickness As Integer, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String, ByVal MyColor As Color)
            Dim a, dTheta As Double
            dTheta = 5 / 180 * Math.PI
            Dim Pta, ptb, ptq, ptc, pt1, pt2, pt3, pt4, ptr As Point
            Dim wt As Double = MyTick / 2
            wt = wt * (THETA2 - THETA1) / Math.Abs(THETA2 - THETA1)
            Dim segX, segY1, seg3, SEG4 As Double
            Dim DegMove As Double
            segX = Math.Cos(THETA1)
            segY1 = Math.Sin(THETA1)
            seg3 = Math.Cos(THETA2)
            SEG4 = Math.Sin(THETA2)
            DegMove = 10 / 180 * Math.PI
            Dim THETA As Double = (THETA1 + THETA2) / 2
            Dim THETA0 As Double
            Try 'combining a circular and a trapesoid path
                THETA0 = THETA1
                Dim MyDraw As New Pen(Color.Black)
                MyDraw.Width = MyThickness
                MyDraw.Color = MyColor
                MyDraw.DashStyle = Drawing2D.DashStyle.Solid
                Dim CX(3) As Double
                Dim CY(3) As Double
                Dim CX1(3) As Double
                Dim CY1(3) As Double
                CX1(0) = x0 + MyOffset * Math.Cos(THETA1)
                CY1(0) = y0 + MyOffset * Math.Sin(THETA1)
                CX(0) = x0 + (MyOffset - wt) * Math.Cos(THETA1)
                CY(0) = y0 + (MyOffset - wt) * Math.Sin(THETA1)
                CX(1) = CX(0) - wt * Math.Sin(THETA1)
                CY(1) = CY(0) + wt * Math.Cos(THETA1)
                CX(2) = x0 + (MyOffset + wt) * Math.Cos(THETA1)
                CY(2) = y0 + (MyOffset + wt) * Math.Sin(THETA1)
                CX(3) = CX(2) - wt * Math.Sin(THETA1)
                CY(3) = CY(2) + wt * Math.Cos(THETA1)
                Dim SX(3) As Double
                Dim SY(3) As Double
                Dim SX1(3) As Double
                Dim SY1(3) As Double
                SX(0) = x0 + MyOffset * Math.Cos(THETA2)
                SY(0) = y0 + MyOffset * Math.Sin(THETA2)
                SX1(0) = x0 + (MyOffset - wt) * Math.Cos(THETA2)
                SY1(0) = y0 + (MyOffset - wt) * Math.Sin(THETA2)
                SX(1) = SX1(0) + wt * Math.Sin(THETA2)
                SY(1) = SY1(0) - wt * Math.Cos(THETA2)
                SX(2) = x0 + (MyOffset + wt) * Math.Cos(THETA2)
                SY(2) = y0 + (MyOffset + wt) * Math.Sin(THETA2)
                SX(3) = SX(2) + wt * Math.Sin(THETA2)
                SY(3) = SY(2) - wt * Math.Cos(THETA2)
                dTheta = dTheta * (THETA2 - THETA1) / Math.Abs(THETA2 - THETA1)
                ' The loop stops a step short and the final chord from THETA2 - dTheta to THETA2
                ' is added after it, so the arc ends exactly at THETA2. Example: THETA1 = 0 and
                ' THETA2 = 30 degrees give 5 degree chords ending at 30 degrees.
                For a = THETA1 To THETA2 - dTheta Step dTheta
                    pta.X = x0 + MyOffset * Math.Cos(a)
                    pta.Y = y0 + MyOffset * Math.Sin(a)
                    ptb.X = x0 + MyOffset * Math.Cos(a + dTheta)
                    ptb.Y = y0 + MyOffset * Math.Sin(a + dTheta)
                    g.AddLine(pta, ptb)
                Next a

                pta.X = x0 + MyOffset * Math.Cos(THETA2 - dTheta)
                pta.Y = y0 + MyOffset * Math.Sin(THETA2 - dTheta)
                ptb.X = x0 + MyOffset * Math.Cos(THETA2)
                ptb.Y = y0 + MyOffset * Math.Sin(THETA2)
                g.AddLine(pta, ptb)

                ptq.X = CX1(0)
                ptq.Y = CY1(0)
                pt1.X = CX(0)
                pt1.Y = CY(0)
                pt2.X = CX(1)
                pt2.Y = CY(1)
                pt3.X = CX(2)
                pt3.Y = CY(2)
                pt4.X = CX(3)
                pt4.Y = CY(3)
                ptr.X = SX(0)
                ptr.Y = SY(0)
                ptc.X = SX1(0)
                ptc.Y = SY1(0)
                pta.X = SX(1)
                pta.Y = SY(1)
                ptq.X = SX(2)
                ptq.Y = SY(2)
                ptb.X = SX(3)
                ptb.Y = SY(3)
                ' The barbs run from the arc end to points wt inside and outside the radius, each
                ' moved wt back along the arc toward THETA1.
                g.AddLine(ptr, pta)
                g.AddLine(ptr, ptb)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' True when the pixel lies inside GRP's filled area, as GraphicsPath.IsVisible decides; a
        ''' missing path or any other error gives False, so an item whose outline was never built
        ''' cannot be picked.
        ''' </summary>
        Public Function IsDetected(ByRef MyX As Integer, ByRef MyY As Integer) As Boolean
            Dim result As Boolean = False
            Try
                If GRP.IsVisible(MyX, MyY) Then result = True
            Catch ex As Exception
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Draws the outline 2 px wide; g must belong to the view the outline was built for, since
        ''' GRP holds that view's pixel coordinates.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal MyColor As System.Drawing.Color)
            Dim myP As New Pen(MyColor)
            myP.Width = 2
            g.DrawPath(myP, GRP)
        End Sub
    End Class
End Module
