' Copies design-section data from one instance to another and draws surcharge load diagrams for
' the section view. Copy_DesignSection clones fields, stages, layers, loads and flag arrays from
' DS1 into DS2. Most sub-blocks are wrapped in their own Try so a failing block is skipped and
' copying continues. DrawSurcharges walks a surcharge list and sends each item to a drawing
' routine by type. DrawSurfaceSurcharge turns one surface surcharge into screen arrows along the
' current stage's left ground surface, using the graph's scales and axis directions.
Partial Module MOD_DesignSection
#Region "SURCHARGE: draw"
    ''' <summary>
    ''' Fills DS2 from DS1, creating DS2 when it is Nothing; being ByRef, the caller receives the
    ''' new instance. Of the Boolean flags, only CopyNames, CopyLoadCombinationsB and
    ''' CopySoilCodeOptionsB change what the code below does. Any exception that escapes the inner
    ''' Try blocks stops the copy part-way and leaves DS2 partly updated.
    ''' </summary>
    Public Sub Copy_DesignSection(ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef DS2 As SummaryTableBuilder.DesignSection, ByVal CopyMethods As Boolean, ByVal CopyWalls As Boolean, ByVal CopyWaters As Boolean, _
                              ByVal CopySurfaces As Boolean, ByVal CopyLoads As Boolean, ByVal CopyBLGDindexes As Boolean, ByVal CopyNames As Boolean, ByVal CopySoilCodeOptionsB As Boolean, ByVal CopyLoadCombinationsB As Boolean, ByVal OptionCopySlopeCodeCase As Boolean)
        Try
            Dim i, j, n1, n2, NStages As Integer
            Dim SoilCodeIndex() As Integer
            Dim SoilCodeCase() As Integer
            Dim SoilCodeUse() As Boolean
            If DS2 Is Nothing Then DS2 = New SummaryTableBuilder.DesignSection
            If CopyNames Then DS2.Name = DS1.Name
            DS2.Geometry = DS1.ProjectInfo
            DS2.ProjectInfo = DS1.ProjectInfo
            ModMain.SetDefaultGlobal(DS2.GroundProfile, DS2.Geometry)
            DS2.GroundProfile = DS1.GroundProfile
            DS2.OptionNoTension = DS1.OptionNoTension
            DS2.AngleFromY = DS1.AngleFromY
            DS2.Auto_Redesign_Supports = DS1.Auto_Redesign_Supports
            DS2.Auto_SoilKp = DS1.Auto_SoilKp
            DS2.Auto_SoilKp_Caquot = DS1.Auto_SoilKp_Caquot
            DS2.Auto_SoikKo_Paratie = DS1.Auto_SoikKo_Paratie
            DS2.UserDrivingSide = DS1.UserDrivingSide
            DS2.ProblemType = DS1.ProblemType
            DS2.BoringIndex = DS1.BoringIndex
            DS2.ConcCodeIndex = DS1.ConcCodeIndex
            DS2.MySupportConcCodeALL = DS1.MySupportConcCodeALL  ' stay 
            DS2.MySupportConcCodeULT = DS1.MySupportConcCodeULT
            DS2.MySteelCode = DS1.MySteelCode  ' stays
            DS2.ConcCodeUlt = DS1.ConcCodeUlt
            DS2.ControlESP = DS1.ControlESP
            DS2.CopyParatieDirectory = DS1.CopyParatieDirectory
            DS2.UseDeepFoundation = DS1.UseDeepFoundation
            DS2.MySupportSteelCodeALL = DS1.MySupportSteelCodeALL
            DS2.MySupportSteelCodeULT = DS1.MySupportSteelCodeULT
            DS1.Options.CopyTo(DS2.Options)
            DS2.SizeStandard = DS1.SizeStandard
            DS2.UseSoilBonds = DS1.UseSoilBonds
            DS2.StackDiagramsTypeL = DS1.StackDiagramsTypeL
            DS2.StackDiagramsTypeR = DS1.StackDiagramsTypeR
            DS2.SteelCodeIndex = DS1.SteelCodeIndex
            DS2.ConcCodeIndex = DS1.ConcCodeIndex
            DS2.CopyParatieDirectory = DS1.CopyParatieDirectory
            DS2.DoNotPerformStructuralDesign = DS1.DoNotPerformStructuralDesign
            DS2.ExamineHighSeismicReinfRequire = DS1.ExamineHighSeismicReinfRequire

            If CopyLoadCombinationsB = True Then
                DS2.UseLoadCombination = DS1.UseLoadCombination
                DS2.LoadCombinationIndex = DS1.LoadCombinationIndex
            End If
            DS2.Crack_AllowWidth_LongTerm = DS1.Crack_AllowWidth_LongTerm 'stays
            DS2.Crack_AllowWidth_ShortTerm = DS1.Crack_AllowWidth_ShortTerm 'stays

            DS2.CustomSoilLineTablePosition = DS1.CustomSoilLineTablePosition
            DS2.UseCustomResultAxisElevation = DS1.UseCustomResultAxisElevation
            DS2.CustomAxisElevationDifference = DS1.CustomAxisElevationDifference
            DS2.TorqueFactorProfile = DS1.TorqueFactorProfile 'stays
            DS2.UseCpt = DS1.UseCpt  'stays
            DS2.CPTindex = DS1.CPTindex 'stays
            DS2.DeepFNDanalysisMode = DS1.DeepFNDanalysisMode
            DS2.ModelType = DS1.ModelType
            DS2.meshrefinement = DS1.meshrefinement
            DS2.userMesh = DS1.userMesh
            DS2.meshNpilePY = DS1.meshNpilePY
            DS2.meshNpileFEM = DS1.meshNpileFEM
            DS2.meshSoilFEM = DS1.meshSoilFEM
            DS2.meshraftFEM = DS1.meshraftFEM
            DS2.ViewWidth = DS1.ViewWidth
            DS2.ViewY = DS1.ViewY
            ' A new list is built so that later edits to DS2's tags do not change DS1's list.
            DS2.SuProfileTags = New List(Of String)
            DS2.SuProfileTags.AddRange(DS1.SuProfileTags)

            ' Errors while copying surface lines are swallowed, so the copy goes on even when this
            ' block fails.
            Try
                DS2.UseCustomLineMode = DS1.UseCustomLineMode
                If DS1.SurfaceLines Is Nothing Then
                    DS2.SurfaceLines.Clear()
                Else
                    NStages = DS1.SurfaceLines.Count - 1
                    For i = 0 To NStages
                        DS2.SurfaceLines.Add(New SurfaceLine())
                        ' The Copy method is called on the source line, with the source as the
                        ' first argument and the freshly added empty line as the target.
                        DS1.SurfaceLines(i).Copy(DS1.SurfaceLines(i), DS2.SurfaceLines(i))
                    Next
                End If
            Catch ex As Exception
            End Try
            DS2.Walls(0).GroundWater = DS1.Water

            ' delete existing stages
            NStages = DS1.Stages.Count - 1
            ' When soil-code options are not copied, DS2's per-stage SoilCode_Index, SoilCode_Case
            ' and SoilCode_Use are saved, the stage list is resized to DS1's stage count, and the
            ' saved values are then written back.
            If CopySoilCodeOptionsB = False Then
                Dim n2b As Integer
                Try
                    ' Reading Stages can throw when DS2 has no usable stage list; -1 then marks
                    ' "nothing to keep".
                    n2b = DS2.Stages.Count - 1
                Catch ex As Exception
                    n2b = -1
                End Try
                ' The buffers are sized for the larger of the two stage counts. Example: DS2 had 3
                ' stages (n2b = 2) and DS1 has 5 (NStages = 4), so n2 = 4 and each buffer holds 5
                ' slots.
                n2 = Math.Max(n2b, NStages)
                ReDim SoilCodeIndex(n2)
                ReDim SoilCodeCase(n2)
                ReDim SoilCodeUse(n2)
                If n2b >= 0 Then
                    For i = 0 To n2b
                        SoilCodeIndex(i) = DS2.Stages(i).SoilCode_Index
                        SoilCodeCase(i) = DS2.Stages(i).SoilCode_Case
                        SoilCodeUse(i) = DS2.Stages(i).SoilCode_Use
                    Next
                End If

                ' Trims extra stages. Example: 7 stages with NStages = 4 removes 2 entries,
                ' starting at index 5.
                If DS2.Walls(0).Stages.Count > NStages + 1 Then DS2.Walls(0).Stages.RemoveRange(NStages + 1, DS2.Walls(0).Stages.Count - NStages - 1)
                ' The array bound NStages - Count gives NStages - Count + 1 new Nothing entries.
                ' Example: Count 3 and NStages 4 give a bound of 1, so 2 entries are added and the
                ' count becomes 5.
                If DS2.Walls(0).Stages.Count < NStages + 1 Then DS2.Walls(0).Stages.AddRange(New StageListHelpers.StageSettings(NStages - DS2.Walls(0).Stages.Count) {})
                If n2b >= 0 Then
                    ' Only stages that exist in both the old and the new list get their own saved
                    ' soil-code values back.
                    n1 = Math.Min(n2b, NStages)
                    For i = 0 To n1
                        If DS2.Stages(i) Is Nothing Then DS2.Walls(0).Stages(i) = New StageListHelpers.StageSettings
                        DS2.Stages(i).SoilCode_Index = SoilCodeIndex(i)
                        DS2.Stages(i).SoilCode_Case = SoilCodeCase(i)
                        DS2.Stages(i).SoilCode_Use = SoilCodeUse(i)
                    Next
                    ' Stages beyond DS2's old count take on the last saved stage's soil-code
                    ' values. In the 3-to-5 example, stages 3 and 4 copy stage 2.
                    If NStages > n2b Then
                        For i = n2b + 1 To n2
                            DS2.Stages(i).SoilCode_Index = SoilCodeIndex(n2b)
                            DS2.Stages(i).SoilCode_Case = SoilCodeCase(n2b)
                            DS2.Stages(i).SoilCode_Use = SoilCodeUse(n2b)
                        Next
                    End If
                End If
            Else
                DS2.Walls(0).Stages.Clear()
                ' Copying soil-code options discards all of DS2's stages and adds NStages + 1
                ' Nothing entries, which the loop below fills.
                DS2.Walls(0).Stages.AddRange(New StageListHelpers.StageSettings(NStages) {})
                ' delete ALL existing stages
            End If

            ' Creates any missing stage object, then copies the stage's name, surfaces, methods
            ' and water data. CopySoilCodeOptionsB is passed on so that CopyStage_Methods follows
            ' the same soil-code choice.
            For i = 0 To NStages
                If DS2.Stages(i) Is Nothing Then DS2.Walls(0).Stages(i) = New StageListHelpers.StageSettings
                Try
                    DS2.Stages(i).Name = DS1.Stages(i).Name
                Catch ex As Exception
                End Try
                ModMain.CopyStage_Surfaces(DS1.Stages(i), DS2.Stages(i), False)
                ModMain.CopyStage_Methods(DS1.Stages(i), DS2.Stages(i), CopySoilCodeOptionsB, True, True)
                DS1.Stages(i).WaterData.CopyTo(DS2.Stages(i).WaterData, True, True)
            Next
            ' DS2 ends up with exactly one surface, built from its ground profile, its geometry
            ' and the project's borings.
            ReDim DS2.Surfaces(0)
            DetermineSurface(DS2.Surfaces(0), True, DS2.GroundProfile, DS2.Geometry, MOD_3D_Project.Project3D.Borings)
            Try
                ' If the source array is Nothing, GetUpperBound throws before the ReDim, so the
                ' Catch leaves DS2's existing array unchanged. The same holds for Ties and
                ' BearingLayers below.
                NStages = DS1.SoilLayers.GetUpperBound(0)
                ReDim DS2.SoilLayers(NStages)
                For i = 0 To NStages
                    If DS2.SoilLayers(i).LinePen Is Nothing Then DS2.SoilLayers(i).LinePen = New Pen(Color.Black)
                    DS2.SoilLayers(i) = DS1.SoilLayers(i)
                Next
            Catch ex As Exception
            End Try
            Try
                NStages = DS1.Ties.GetUpperBound(0)
                ReDim DS2.Ties(NStages)
                For i = 0 To NStages
                    DS2.Ties(i).LinePen = New Pen(Color.LightGray)
                    DS2.Ties(i) = DS1.Ties(i)
                Next
            Catch ex As Exception
            End Try
            Try
                NStages = DS1.BearingLayers.GetUpperBound(0)
                ReDim DS2.BearingLayers(NStages)
                For i = 0 To NStages
                    DS2.BearingLayers(i).LinePen = New Pen(Color.Blue)
                    DS2.BearingLayers(i) = DS1.BearingLayers(i)
                Next
            Catch ex As Exception
            End Try
            ' Anchors are copied into new Pile objects. On any failure the list is cleared, so a
            ' half-copied list is never kept.
            Try
                DS2.Anchors3.Clear()
                NStages = DS1.Anchors3.Count - 1
                For i = 0 To NStages
                    DS2.Anchors3.Add(New MOD_PileClass.Pile)
                    DS1.Anchors3(i).Copy(DS2.Anchors3(i), False, True)
                Next
            Catch ex As Exception
                DS2.Anchors3.Clear()
            End Try
            ' This block has no Try of its own, so a failing surcharge copy goes to the outer
            ' handler and ends the whole copy.
            NStages = DS1.Surcharges.Count
            DS2.Surcharges.Clear()
            If DS1.Surcharges.Count > 0 Then
                For i = 0 To DS1.Surcharges.Count - 1
                    Dim SU1 As New SurchargeCalculations.Surcharge
                    DS1.Surcharges(i).Copy(SU1)
                    DS2.Surcharges.Add(SU1)
                Next
            End If
            Try
                DS2.LineLoads.Clear()
                NStages = DS1.LineLoads.Count - 1
                For i = 0 To NStages
                    Dim SU1 As New LineLoads.LineLoad
                    DS1.LineLoads(i).Copy(SU1, False)
                    DS2.LineLoads.Add(SU1)
                Next
            Catch ex As Exception
            End Try
            ' The 2-D array is copied cell by cell with the same bounds. If copying fails, DS2's
            ' array is set to Nothing instead of being left partly filled. SteelFlags below
            ' follows the same rule.
            Try
                n1 = DS1.ActiveStages.GetUpperBound(0)
                NStages = DS1.ActiveStages.GetUpperBound(1)
                ReDim DS2.ActiveStages(n1, NStages)
                For i = 0 To n1
                    For j = 0 To NStages
                        DS2.ActiveStages(i, j) = DS1.ActiveStages(i, j)
                    Next
                Next
            Catch ex As Exception
                Try
                    DS2.ActiveStages = Nothing
                Catch ex2 As Exception
                End Try
            End Try
            Try
                n1 = DS1.SteelFlags.GetUpperBound(0)
                NStages = DS1.SteelFlags.GetUpperBound(1)
                ReDim DS2.SteelFlags(n1, NStages)
                For i = 0 To n1
                    For j = 0 To NStages
                        DS2.SteelFlags(i, j) = DS1.SteelFlags(i, j)
                    Next
                Next
            Catch ex As Exception
                Try
                    DS2.SteelFlags = Nothing
                Catch ex2 As Exception
                End Try
            End Try
            Try
                DS2.Footings.Clear()
                ' Each footing is copied into a new Footing, so the two sections do not share
                ' footing objects.
                For Each Fteam In DS1.Footings
                    Dim F2 As New FootingModule.Footing(True)
                    Fteam.Copy(F2, False, False)
                    DS2.Footings.Add(F2)
                Next
            Catch ex As Exception
            End Try
            ' The source's stage counter is set again from its stage list, and the target copies
            ' it, so both show the same upper index.
            DS1.Nstages = DS1.Stages.Count - 1
            DS2.Nstages = DS1.Nstages
        Catch EX As Exception
            ' Anything that escapes shows the full exception text in a message box and does not
            ' rethrow it.
            MsgBox(EX.ToString, vbOKOnly, "DEEP: ERROR COPYING DESIGN SECTION")
        End Try

    End Sub
    ''' <summary>
    ''' Surface surcharges are drawn through SummaryTableBuilder.DrawSurfaceSurcharge with
    ''' DS.Stages. Surcharges that are neither on a surface nor on the wall go to DrawSurcharge in
    ''' red. Wall surcharges are not drawn here. A failure on one item is swallowed, so the rest are
    ''' still drawn.
    ''' </summary>
    Public Sub DrawSurcharges(ByRef g As System.Drawing.Graphics, ByVal MySUR As List(Of SurchargeCalculations.Surcharge), ByRef ST() As StageListHelpers.StageSettings, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByVal SCLLOAD As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)
        Dim i As Integer
        For i = 0 To MySUR.Count - 1
            Try
            If MySUR(i).IsSurface Then SummaryTableBuilder.DrawSurfaceSurcharge(g, MySUR(i), DS.Stages, MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
            If MySUR(i).IsSurface = False And MySUR(i).IsOnWall = False Then DrawSurcharge(g, MySUR(i), MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont, Color.Red)

            Catch Ex As Exception
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Draws a surface surcharge as arrows standing on the stage's left ground surface from X1 to
    ''' X2. The arrow length is the load magnitude times SCLload, in pixels. Arrow tips are joined
    ''' into an outline, and arrow bases are joined along the ground.
    ''' </summary>
    Public Sub DrawSurfaceSurcharge(ByRef g As System.Drawing.Graphics, ByVal MySU As SurchargeCalculations.Surcharge, ByRef ST() As StageListHelpers.StageSettings, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByVal SCLload As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)
        Dim ScaleR As Double = SCLload
        Dim LineSize As Integer = 8
        Dim MyPen As New Pen(Color.DimGray)
        Dim HatchBrush As New SolidBrush(Color.Red)
        Dim i, n As Integer
        Dim PrevTipX, PrevTipY, PrevBaseX, PrevBaseY As Integer
        Dim ms, minc As Double
        Dim iXo, i2Xo As Integer
        Dim iYo, i2Yo As Integer
        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale
        Dim x1, y1 As Integer
        Dim StartX, StartY As Double
        Dim j As Integer = 0
        ' x1 and y1 are direction signs, and StartX and StartY are the values shown at the origin.
        ' A value maps to Xo + (value - StartX) * x1 * ScaleX. Example: Xmin 0, scale 20, Xo 50,
        ' X1 = 3 gives 110. With a reversed axis and Xmax 10 it gives 50 + (3 - 10) * -1 * 20 =
        ' 190.
        If MyG.ReverseXAxis = False Then
            x1 = 1
            StartX = MyG.Xmin
        Else
            x1 = -1
            StartX = MyG.Xmax
        End If
        If MyG.DrawCurve = False Then
            y1 = 1
            StartY = MyG.Ymin
        Else
            y1 = -1
            StartY = MyG.Ymax
        End If

        MyPen.Width = 1
        iXo = Xo + (MySU.X1 - StartX) * x1 * ScaleX
        iYo = Yo + (MySU.Stages(0).Z1 - StartY) * y1 * ScaleY
        MyPen.Color = Color.Red
        ' A surcharge that is inactive in this stage is drawn in gray.
        If MySU.Stages(MyStage).IsActive = False Then
            MyPen.Color = Color.DimGray
            HatchBrush.Color = Color.DimGray
        End If
        ' Transparency keeps the RGB values and replaces alpha with TranLevel.
        If ShowTransparentB = True Then
            MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            HatchBrush.Color = Color.FromArgb(TranLevel, HatchBrush.Color.R, HatchBrush.Color.G, HatchBrush.Color.B)
        End If
        Dim Xin, Zin, qXin, qZin, ang1 As Double
        If MySU.IsSurface Then
            ' The point lists start with the surcharge's start point and its start intensities for
            ' this stage.
            Dim SU(0) As Double
            Dim SZ(0) As Double
            Dim qH(0) As Double
            Dim qV(0) As Double
            SU(0) = MySU.X1
            SZ(0) = MySU.Stages(MyStage).Z1
            qH(0) = MySU.Stages(MyStage).qX1
            qV(0) = MySU.Stages(MyStage).qZ1
            n = ST(MyStage).LeftSurface.GetUpperBound(0)
            Try
                ' Intensities change linearly from X1 to X2. Example: qZ1 10, qZ2 30, X1 2, X2 6
                ' give a slope of 5 per unit, so a surface vertex at X = 4 carries qV = 20.
                minc = (MySU.Stages(MyStage).qZ2 - MySU.Stages(MyStage).qZ1) / (MySU.X2 - MySU.X1)
            Catch ex As Exception
                minc = 0
            End Try
            Try
                ms = (MySU.Stages(MyStage).qX2 - MySU.Stages(MyStage).qX1) / (MySU.X2 - MySU.X1)
            Catch ex As Exception
                ms = 0
            End Try

            For i = 0 To n - 1
                Xin = ST(MyStage).LeftSurface(i).X
                Zin = ST(MyStage).LeftSurface(i).Y
                ' Surface vertices that lie inside [X1, X2] are inserted, so the arrows follow
                ' bends in the ground between the two ends.
                If Xin >= MySU.X1 And Xin <= MySU.X2 Then
                    j = j + 1
                    ReDim Preserve SU(j)
                    ReDim Preserve SZ(j)
                    ReDim Preserve qH(j)
                    ReDim Preserve qV(j)
                    SU(j) = Xin
                    SZ(j) = Zin
                    qV(j) = MySU.Stages(MyStage).qZ1 + minc * (Xin - MySU.X1)
                    qH(j) = MySU.Stages(MyStage).qX1 + ms * (Xin - MySU.X1)
                End If
            Next
            ' The closing point is X2, with the stage's Z2 and end intensities.
            j = j + 1
            ReDim Preserve SU(j)
            ReDim Preserve SZ(j)
            ReDim Preserve qH(j)
            ReDim Preserve qV(j)
            SU(j) = MySU.X2
            SZ(j) = MySU.Stages(MyStage).Z2
            qV(j) = MySU.Stages(MyStage).qZ2
            qH(j) = MySU.Stages(MyStage).qX2
            ' The previous tip and base start at the first point, so the first pass draws
            ' zero-length connecting lines.
            PrevTipX = Xo + (SU(0) - StartX) * x1 * ScaleX
            PrevTipY = Yo + (SZ(0) - StartY) * y1 * ScaleY
            PrevBaseX = PrevTipX
            PrevBaseY = PrevTipY
            If MySU.Stages(MyStage).IsActive = True Then
                MyPen.Color = Color.Red
                MyPen.Width = 2
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyPen.Color = Color.DimGray
                MyPen.Width = 1
                MyPen.DashStyle = Drawing2D.DashStyle.Dash
            End If
            ' Transparency is applied again because the colour was just reset above.
            If ShowTransparentB = True Then MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            For i = 0 To j
                iXo = Xo + (SU(i) - StartX) * x1 * ScaleX
                iYo = Yo + (SZ(i) - StartY) * y1 * ScaleY
                ' Arrow tails sit q * ScaleR pixels back from the base. Example: qV 20 and ScaleR
                ' 2 put the tail 40 pixels lower in screen y than the base.
                i2Xo = iXo - qH(i) * ScaleR
                i2Yo = iYo - qV(i) * ScaleR
                ' The direction comes from the ratio qH / qV, and the rounded magnitude becomes
                ' both the length and the label. Example: qH 3 and qV 4 give a magnitude of 5 and
                ' an angle of PI/2 - 0.6435, about 0.927 rad.
                ang1 = Math.Atan(qH(i) / qV(i))
                Xin = Math.Round((qH(i) ^ 2 + qV(i) ^ 2) ^ 0.5, 3)
                DrawLeader(g, iXo, iYo, Xin * ScaleR, Math.PI / 2.0# - ang1, LineSize, 0, Xin, MyPen, MyFont)
                ' The first line links this tail to the previous tail, forming the top outline of
                ' the load. The second links the bases along the ground.
                g.DrawLine(MyPen, i2Xo, i2Yo, PrevTipX, PrevTipY)
                g.DrawLine(MyPen, iXo, iYo, PrevBaseX, PrevBaseY)
                PrevTipX = i2Xo
                PrevTipY = i2Yo
                PrevBaseX = iXo
                PrevBaseY = iYo
            Next
            ' Segments wider than 100 pixels get extra unlabelled arrows about every 50 pixels.
            ' midlength is that spacing in model units. Example: ScaleX 20 gives 2.5. A segment
            ' from 0 to 10 (200 pixels) then gets arrows at 2.5, 5 and 7.5.
            Dim minLength As Double = 100.0#
            Dim midlength As Double = Math.Abs(0.5 * minLength / ScaleX)
            Dim minC2 As Double
            For i = 0 To j - 1
                If (SU(i + 1) - SU(i)) * x1 * ScaleX > minLength Then
                    minC2 = (SZ(i + 1) - SZ(i)) / (SU(i + 1) - SU(i))
                    For m = SU(i) + midlength To SU(i + 1) - midlength Step midlength
                        ' The elevation is interpolated along the segment, while the intensities
                        ' use the overall gradient measured from X1, as at the vertices.
                        Zin = SZ(i) + minC2 * (m - SU(i))
                        iXo = Xo + (m - StartX) * x1 * ScaleX
                        iYo = Yo + (Zin - StartY) * y1 * ScaleY
                        qZin = MySU.Stages(MyStage).qZ1 + minc * (m - MySU.X1)
                        qXin = MySU.Stages(MyStage).qX1 + ms * (m - MySU.X1)

                        i2Xo = iXo - qXin * ScaleR
                        i2Yo = iYo - qZin * ScaleR

                        ang1 = Math.Atan(qXin / qZin)
                        Xin = Math.Round((qXin ^ 2 + qZin ^ 2) ^ 0.5, 3)
                        ' A single space is passed as the label, so the extra arrows carry no
                        ' value text.
                        DrawLeader(g, iXo, iYo, Xin * ScaleR, Math.PI / 2.0# - ang1, LineSize, 0, " ", MyPen, MyFont)
                    Next
                End If
            Next
        End If

    End Sub

#End Region
End Module
