Imports System.Drawing.Drawing2D

Partial Module HeelBlockModule
    ''' <summary>
    ''' Appends a new block to the end of section.FootingList and places it on the ground at x for
    ''' the given stage. Because the block is appended, its index is Count - 1, and its name uses
    ''' that index plus one: a list that already holds two blocks gets "Heel Block 3". The block is
    ''' active from stage to the last stage, and the stages before it keep the default False.
    ''' </summary>
    Public Sub HeelBlocks_AddNewAtDesignSection(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByRef x As Double, ByRef project As CountryLookup.ProjectModel)
        Dim i As Integer = -1
        Dim loc As Double
        ' CInt(True) is -1 in VB. With stages present, the constructor therefore creates an empty
        ' IsActive array. The ResetStages call below is what gives the block one slot per stage.
        ' The tag comes from section.CalculationOptions.
        section.FootingList.Add(New HeelBlock(CBool(section.GetNumberOfStages), section.CalculationOptions.SetLastHeelBlockTagAndIndex(section)))
        i = section.FootingList.Count - 1
        section.FootingList(i).Name = "Heel Block " & i + 1
        section.FootingList(i).SetDefault(section.ProjectInfo)
        section.FootingList(i).ResetStages(section.GetNumberOfStages)
        ' The range starts at the given stage, so the block first appears at that stage and stays
        ' active through the last one.
        For j As Integer = stage To section.GetNumberOfStages
            section.FootingList(i).IsActive(j) = True
        Next
        ' The elevation is the ground surface at x for this stage, so the top of the block sits on
        ' the excavated or filled surface at that stage.
        loc = SurfaceCalculations.Y_SurfaceGeneral(stage, x, section, project)
        section.FootingList(i).PositionX = x
        section.FootingList(i).Elevation = loc
        ' ResetPoints must run after PositionX and Elevation are set. The four corners in Points
        ' are the geometry that both drawing and the stage analysis read.
        section.FootingList(i).ResetPoints()
    End Sub
    ''' <summary>
    ''' Each block's IsActive gets one more slot, and the new last stage copies the activity of the
    ''' stage before it (see Addstage). An empty list does nothing.
    ''' </summary>
    Public Function HeelBlocks_AddStage(ByRef section As SummaryTableBuilder.DesignSection)
        If section.FootingList.Count = 0 Then Exit Function
        For i As Integer = 0 To section.FootingList.Count - 1
            section.FootingList(i).Addstage()

        Next
    End Function
    ''' <summary>
    ''' Passes the stage removal on to each block's DeleteStage. An empty list does nothing.
    ''' </summary>
    Public Function HeelBlocks_DeleteStage(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer)
        If section.FootingList.Count = 0 Then Exit Function
        For i As Integer = 0 To section.FootingList.Count - 1
            section.FootingList(i).DeleteStage(stage)
        Next
    End Function
    ''' <summary>
    ''' Rebuilds each block's stage activity from the supports connected to it. The block's position
    ''' i in FootingList is the number that supports match through HeelBlockConnectionIndex.
    ''' Reordering the list therefore changes which supports each block picks up.
    ''' </summary>
    Public Sub HeelBlocks_SetActivations(ByRef section As SummaryTableBuilder.DesignSection)
        If section.FootingList.Count = 0 Then Exit Sub
        For i As Integer = 0 To section.FootingList.Count - 1
            section.FootingList(i).SetStageActivations(section, i)
        Next
    End Sub
    ''' <summary>
    ''' Appends a header line "CONTENT n Heel Blocks", then the upper index n - 1 on its own line,
    ''' then one results table per block. For example, two blocks give "CONTENT 2 Heel Blocks"
    ''' followed by "1". ReadHeelBlockResults expects this layout.
    ''' </summary>
    Public Sub WriteHeelBlockResults(ByRef blocks As List(Of HeelBlock), ByRef text As String, ByRef version As Double, ByRef separator As String, ByRef section As SummaryTableBuilder.DesignSection)
        Dim Count As Integer
        Try
            Count = blocks.Count - 1
            text = text & vbCrLf & vbTab & "CONTENT " & Count + 1 & " Heel Blocks" & vbCrLf
            text = text & Count & vbCrLf
        Catch ex As Exception
            ' This path is reached when blocks.Count throws, for instance when the list is
            ' Nothing. It writes a zero-block header and -1, so a reader sees an empty list.
            Count = -1
            text = text & vbCrLf & vbTab & "CONTENT 0 Heel Blocks" & vbCrLf
            text = text & Count & vbCrLf
        End Try
        ' A value of -1, from an empty list or the Catch path, means no tables follow.
        If Count < 0 Then Exit Sub
        For i As Integer = 0 To Count
            blocks(i).WriteHeelBlockResultsTable(i, text, version, separator, section)
        Next

    End Sub
    ''' <summary>
    ''' Reads back what WriteHeelBlockResults writes: a header line that is skipped, then the upper
    ''' index, then one table per block. This method fills blocks that already exist rather than
    ''' adding new ones. The list must therefore already hold Count + 1 blocks in the same order as
    ''' when the file was written.
    ''' </summary>
    Public Sub ReadHeelBlockResults(ByRef blocks As List(Of HeelBlock), ByRef position As Integer, ByRef line As String, ByRef version As Double, ByRef separator As String, ByRef fileNumber As Integer)
        UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
        UnitConversions.GetTextToCharNew(line, position, vbCr)
        UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
        Dim Count As Integer = CInt(UnitConversions.GetTextToCharNew(line, position, vbCr))
        ' -1 marks an empty list, so there are no tables to read.
        If Count < 0 Then
            Exit Sub
        End If
        For i As Integer = 0 To Count
            ' Each table reader starts at column 0 of a freshly read line.
            position = 0
            blocks(i).ReadHeelBlockResultsTable(position, line, version, separator, fileNumber)
        Next
    End Sub
    ''' <summary>
    ''' Runs the stage-by-stage heel block analysis. Activations are rebuilt first, because only
    ''' active blocks are computed. StageResults must already hold a slot for every stage; nothing
    ''' here sizes it. For each active block, the call order matters: CalculateBaseFriction uses
    ''' LoadZ and NetVerticalForce from the two calls before it, and CalculateDemandRatioX uses
    ''' every quantity produced before it.
    ''' </summary>
    Public Sub HeelBlocks_Analyze(ByRef section As SummaryTableBuilder.DesignSection, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeIndex As Integer, ByRef project As CountryLookup.ProjectModel)
        If section.FootingList.Count = 0 Then Exit Sub
        Dim Stages As Integer = section.GetNumberOfStages
        HeelBlocks_SetActivations(section)
        Dim j As Integer
        Dim code As New SoilCodeDefaults.SoilCodeSet
        SoilCodeDefaults.Reset_SoilCode(code)
        For i As Integer = 0 To Stages
            ' The soil code set is overwritten for each stage, so every block analysed in that
            ' stage uses the same factors.
            section.Return_TempUserCode(i, codeIndex, code)
            For j = 0 To section.FootingList.Count - 1
                If section.FootingList(j).IsActive(i) = True Then
                    ' Every block uses the section's boring, chosen by section.BoringIndex from
                    ' project.Borings.
                    section.FootingList(j).CalculateStageReactions(i, section, project.Borings(section.BoringIndex), soils, code, section.UseCustomLineMode, project)
                    section.FootingList(j).CalculateLoadFromSupports(i, section, j)
                    section.FootingList(j).CalculateBaseFrictionAndPassValues(i, section, code, project.Borings(section.BoringIndex), soils, section.UseCustomLineMode, project)
                    section.FootingList(j).CalculateDemandRatioX(i)

                    ' This runs after each stage, so it takes the maximum over whatever
                    ' StageResults hold at that moment. The envelope is settled only once the last
                    ' stage has been computed.
                    section.FootingList(j).SetLocalEnvelope()
                    ' Copies this stage's ratios onto the supports connected to this block, so
                    ' support checks can use the heel block result.
                    section.FootingList(j).PassToRakerGEO_StressCheck(section, j, i)

                End If

            Next
        Next
    End Sub
    Partial Public Class HeelBlock
        ''' <summary>
        ''' Display name. ToString replaces an empty Name with "HeelBlockTag" before saving.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Width of the top edge, measured from PositionX toward the side that LookLeft selects.
        ''' </summary>
        Public Btop As Double
        ''' <summary>
        ''' Width of the base, measured the same way as Btop.
        ''' </summary>
        Public Bbot As Double
        ''' <summary>
        ''' Vertical depth measured downward from Elevation; the base lies at Elevation - Height.
        ''' </summary>
        Public Height As Double
        ''' <summary>
        ''' When True the block extends toward negative x from PositionX; otherwise it extends
        ''' toward positive x.
        ''' </summary>
        Public LookLeft As Boolean
        ''' <summary>
        ''' Elevation of the top of the block.
        ''' </summary>
        Public Elevation As Double
        ''' <summary>
        ''' X coordinate of the vertical face. Points 0 and 3 both lie on it.
        ''' </summary>
        Public PositionX As Double
        ''' <summary>
        ''' When False the block is treated as discrete. Forces are multiplied by Width, and
        ''' displayed or tabulated values are divided by Spacing to give per-unit-length figures.
        ''' </summary>
        Public IsContinuous As Boolean
        Public Spacing As Double
        Public Width As Double
        ''' <summary>
        ''' Factor in the effective passive width of a discrete block, Width + 2 * Height *
        ''' PassiveHeffect, which is capped at Spacing.
        ''' </summary>
        Public PassiveHeffect As Double
        ''' <summary>
        ''' Index into project.Concrete; that material's UnitWeight gives the self weight.
        ''' </summary>
        Public ConcIndex As Integer
        ''' <summary>
        ''' Multiplies the soil friction angle at the base before the base friction is computed.
        ''' </summary>
        Public DesignFrictionRatio As Double
        ''' <summary>
        ''' Multiplies the mean base cohesion in the adhesion term of CalculateBaseFriction.
        ''' </summary>
        Public Cadh As Double
        ''' <summary>
        ''' One flag per stage, indexed by stage number, and sized through ResetStages or ReDim
        ''' Preserve.
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' One result set per stage, indexed the same way as IsActive, and sized by ResetResults.
        ''' </summary>
        Public StageResults() As StageResult
        ''' <summary>
        ''' Draw refills this with the block outline in screen pixels.
        ''' </summary>
        Public PathCache As PathDetection.PathShape
        ''' <summary>
        ''' Trapezoid corners: 0 is the top at the face, 1 the top outer corner, 2 the base outer
        ''' corner, and 3 the base at the face. ResetPoints rebuilds them.
        ''' </summary>
        Public Points(3) As GraphDrawing2.DataPoint
        ''' <summary>
        ''' Saved by ToString and ReadXML only for file versions of 8.5 and later.
        ''' </summary>
        Public TAG As String
        Public LinkedIndices() As Integer
        ''' <summary>
        ''' Largest DemandRatio over this block's stages, set by SetLocalEnvelope.
        ''' </summary>
        Public LocalEnvelope As Double
        ''' <summary>
        ''' Starts equal to LocalEnvelope. SetGlobalEnvelope raises it with another list's local
        ''' envelopes.
        ''' </summary>
        Public GlobalEnvelope As Double
        ''' <summary>
        ''' Per-stage results. The "Right" earth forces come from the soil line on the block's
        ''' left-hand side, and the "Left" forces come from its right-hand side. Demand and
        ''' resistance fields are these forces combined with the code factors.
        ''' </summary>
        Public Structure StageResult
            Public NetVerticalForce As Double
            Public WaterForce As Double
            Public LoadX As Double
            Public LoadZ As Double
            Public PassiveForceRight As Double
            Public PassiveForceLeft As Double
            Public ActiveForceRight As Double
            Public ActiveForceLeft As Double
            ''' <summary>
            ''' Passive force divided by the resistance factor: ResistanceRatioLeft comes from
            ''' PassiveForceRight, and ResistanceRatioRight comes from PassiveForceLeft.
            ''' </summary>
            Public ResistanceRatioLeft As Double
            Public ResistanceRatioRight As Double
            ''' <summary>
            ''' Active force multiplied by the driving factor: DemandLeft comes from
            ''' ActiveForceRight, and DemandRight comes from ActiveForceLeft.
            ''' </summary>
            Public DemandLeft As Double
            Public DemandRight As Double
            Public DriveEarthFactor As Double
            Public ResistanceEarthFactor As Double
            Public BaseFriction As Double
            Public BaseFrictionRatio As Double
            ''' <summary>
            ''' Demand divided by resistance from CalculateDemandRatioX. A value of 1 or more marks
            ''' the stage as failing in the summary text and in the results pen colour.
            ''' </summary>
            Public DemandRatio As Double
            Public DemandSummary As String
            ''' <summary>
            ''' Sliding demand: the absolute support load plus the earth demand on the pushed side.
            ''' </summary>
            Public TotalDemand As Double
            ''' <summary>
            ''' Sliding resistance: the passive resistance on the far side plus BaseFrictionRatio.
            ''' </summary>
            Public TotalDemandRatio As Double
        End Structure

        ''' <summary>
        ''' IsActive is sized from CInt(hasStages). False gives upper bound 0, so one slot. True
        ''' gives -1, an empty array, so callers must resize with ResetStages before using stage
        ''' flags.
        ''' </summary>
        Sub New(ByRef hasStages As Boolean, ByVal newTag As String)
            ReDim IsActive(CInt(hasStages))
            LinkedIndices = Nothing
            PathCache = New PathDetection.PathShape(0, 0, 0, 0)
            TAG = newTag
        End Sub
        ''' <summary>
        ''' Used by the readers, which fill the fields afterwards. IsActive and PathCache stay
        ''' Nothing until something assigns them.
        ''' </summary>
        Sub New()
        End Sub
        ''' <summary>
        ''' Builds the trapezoid from the input fields. For example, PositionX 10, Elevation 0, Btop
        ''' 1.6, Bbot 1, Height 1.6 and LookLeft False give (10,0), (11.6,0), (11,-1.6) and
        ''' (10,-1.6). With LookLeft True the outer corners mirror to 8.4 and 9.
        ''' </summary>
        Public Sub ResetPoints()
            If LookLeft Then
                Points(0).X = PositionX
                Points(0).Y = Elevation
                Points(1).X = Points(0).X - Btop
                Points(1).Y = Elevation
                Points(2).X = Points(0).X - Bbot
                Points(2).Y = Elevation - Height
                Points(3).X = PositionX
                Points(3).Y = Elevation - Height
            Else
                Points(0).X = PositionX
                Points(0).Y = Elevation
                Points(1).X = Points(0).X + Btop
                Points(1).Y = Elevation
                Points(2).X = Points(0).X + Bbot
                Points(2).Y = Elevation - Height
                Points(3).X = PositionX
                Points(3).Y = Elevation - Height
            End If
        End Sub
        ''' <summary>
        ''' Sets default input values. UnitSystem 1 replaces only Bbot, Btop and Height with its own
        ''' numbers; Width, Spacing and the ratios stay the same. Points are not rebuilt here, so
        ''' the caller sets the position and then calls ResetPoints.
        ''' </summary>
        Public Sub SetDefault(ByRef info As ProjectInfoHelper.ProjectInfo2)
            Bbot = 1
            Btop = 1.6
            Width = 1
            PassiveHeffect = 1
            Height = 1.6
            Spacing = 1
            If info.UnitSystem = 1 Then
                Bbot = 3.5
                Btop = 5
                Height = 5
            End If
            IsContinuous = True
            ConcIndex = 0
            Cadh = 0.5
            DesignFrictionRatio = 0.7
        End Sub
        ''' <summary>
        ''' Draws the trapezoid in screen space using x = offsetX + (X - Xmin) * XScale and y =
        ''' offsetY + (Ymax - Y) * YScale, so y is flipped. For example, Xmin 0, XScale 20 and X
        ''' 11.6 give offsetX + 232. Active stages get a solid black outline and a filled body;
        ''' inactive stages get a dashed grey outline with no fill.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal stage As Integer, ByVal offsetX As Integer, ByVal offsetY As Integer, ByRef graph As GraphDrawing2.GraphSettings,
                             ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal PixelDepth As Double, ByRef Faded As Boolean, ByRef Alpha As Integer,
                        ByRef ColorStress As Boolean, ByRef ColorStressCode As Integer,
                        ByRef fntdim As Font, ByRef Use2D As Boolean, ByRef ConcColorActive As Boolean,
                        ByRef PrintDim As Boolean)

            ' The pen and brush start in the inactive style (dim grey, dashed). The active branch
            ' then changes them.
            Dim redPen As New Pen(Color.DimGray)
            Dim redBrush As New SolidBrush(Color.DimGray)
            redPen.DashStyle = DashStyle.Dash
            If IsActive(stage) Then
                redPen.DashStyle = DashStyle.Solid
                redPen.Color = Color.Black
                redPen.Width = 1
                If Faded Then
                    redPen.Color = Color.FromArgb(Alpha, redPen.Color.R, redPen.Color.G, redPen.Color.B)
                    redBrush.Color = Color.FromArgb(Alpha, redBrush.Color.R, redBrush.Color.G, redBrush.Color.B)
                End If
                ' The stress colour replaces the brush colour after fading, so the fill's alpha is
                ' whatever HeelBlockStressColor returns.
                If ColorStress Then
                    redBrush.Color = HeelBlockStressColor(stage, ColorStressCode)
                End If

            Else
                If Faded Then
                    redPen.Color = Color.FromArgb(Alpha, redPen.Color.R, redPen.Color.G, redPen.Color.B)
                    redBrush.Color = Color.FromArgb(Alpha, redBrush.Color.R, redBrush.Color.G, redBrush.Color.B)
                End If

            End If
            Dim drawBoxPath As New GraphicsPath()
            Dim x1 As Integer
            Dim y1 As Integer
            Dim x2 As Integer
            Dim y2 As Integer
            Dim i As Integer
            ' Assigning a Double to an Integer in VB rounds to the nearest integer, with ties
            ' going to the even value, so pixel coordinates are rounded rather than truncated.
            x1 = offsetX + (Points(0).X - graph.Xmin) * graph.XScale
            y1 = offsetY + (graph.Ymax - Points(0).Y) * graph.YScale
            ' Adds edges 0-1, 1-2 and 2-3. CloseFigure below adds the fourth edge, 3-0.
            For i = 1 To 3
                x2 = offsetX + (Points(i).X - graph.Xmin) * graph.XScale
                y2 = offsetY + (graph.Ymax - Points(i).Y) * graph.YScale
                drawBoxPath.AddLine(x1, y1, x2, y2)
                x1 = x2
                y1 = y2
            Next

            drawBoxPath.CloseFigure()

            ' Only active stages are filled; the outline is drawn in both cases.
            If IsActive(stage) Then g.FillPath(redBrush, drawBoxPath)
            g.DrawPath(redPen, drawBoxPath)
            ' Dimensions are drawn for Btop along the top edge (points 0 to 1), for Height along
            ' the face (points 0 to 3), and for Bbot along the base (points 2 to 3).
            If PrintDim Then
                x1 = offsetX + (Points(0).X - graph.Xmin) * graph.XScale
                y1 = offsetY + (graph.Ymax - Points(0).Y) * graph.YScale
                i = 1
                x2 = offsetX + (Points(i).X - graph.Xmin) * graph.XScale
                y2 = offsetY + (graph.Ymax - Points(i).Y) * graph.YScale
                GraphDrawing2.DrawDimension(g, Math.Min(x1, x2), y1, Math.Max(x2, x1), y2, 5, 707, Math.Round(Btop, 2), Color.Red, UnitConversions.TitleFont)
                i = 3
                x2 = offsetX + (Points(i).X - graph.Xmin) * graph.XScale
                y2 = offsetY + (graph.Ymax - Points(i).Y) * graph.YScale
                ' The height dimension gets a different placement argument depending on which way
                ' the block faces.
                If LookLeft = False Then
                    GraphDrawing2.DrawDimension(g, x1, y1, x2, y2, 5, 10, Math.Round(Height, 2), Color.Red, UnitConversions.TitleFont)
                Else
                    GraphDrawing2.DrawDimension(g, x1, y1, x2, y2, 5, 707, Math.Round(Height, 2), Color.Red, UnitConversions.TitleFont)

                End If
                ' x2 and y2 still hold point 3, so the base dimension runs between points 2 and 3.
                i = 2
                x1 = offsetX + (Points(i).X - graph.Xmin) * graph.XScale
                y1 = offsetY + (graph.Ymax - Points(i).Y) * graph.YScale
                GraphDrawing2.DrawDimension(g, Math.Min(x1, x2), y1, Math.Max(x2, x1), y2, 5, 10, Math.Round(Bbot, 2), Color.Red, UnitConversions.TitleFont)
            End If
            Dim dv1 As Double
            ' The label value follows the same ColorStressCode choice as HeelBlockStressColor; any
            ' other code leaves it at 0.
            If ColorStress And IsActive(stage) Then

                Select Case ColorStressCode
                    Case 0
                        dv1 = StageResults(stage).DemandRatio
                    Case 1
                        dv1 = LocalEnvelope
                    Case 2
                        dv1 = GlobalEnvelope
                End Select
                Dim txt As String = "NEA = " & Math.Round(dv1, 3)
                ' The label sits just above the top outer corner. When LoadX is negative, it is
                ' shifted left by its own measured width.
                x1 = offsetX + (Points(1).X - graph.Xmin) * graph.XScale - 3
                If StageResults(stage).LoadX < 0 Then
                    x1 = offsetX + (Points(1).X - graph.Xmin) * graph.XScale - g.MeasureString(txt, UnitConversions.TitleFont, 9999).Width + 3
                End If

                y1 = offsetY + (graph.Ymax - Points(0).Y) * graph.YScale - fntdim.Size - 3.5
                g.DrawString(txt, UnitConversions.TitleFont, Brushes.Black, x1, y1)
            End If
            ' Blocks built with the parameterless constructor have no PathCache until it is first
            ' drawn. The path is replaced on each draw.
            If PathCache Is Nothing Then PathCache = New PathDetection.PathShape(0, 0, 0, 0)
            PathCache.Path.Reset()
            PathCache.Path.AddPath(drawBoxPath, True)
        End Sub
        ''' <summary>
        ''' Draws three result leaders for an active stage in 2D when LoadX is not zero: the
        ''' resisting force on the outer face, the opposing demand on the vertical face, and the
        ''' base friction under the base. Values are divided by Mean (Spacing for a discrete block),
        ''' so labels read per unit length. Leader length is the value times PixelDepth.
        ''' </summary>
        Public Sub DrawResults(ByRef g As Graphics, ByVal stage As Integer, ByVal offsetX As Integer, ByVal offsetY As Integer, ByRef graph As GraphDrawing2.GraphSettings,
                                ByVal info As ProjectInfoHelper.ProjectInfo2, ByVal PixelDepth As Double, ByRef Faded As Boolean, ByRef Alpha As Integer,
                               ByRef ColorStress As Boolean, ByRef fntdim As Font, ByRef Use2D As Boolean, ByRef ShowResults As Boolean)
            If IsActive(stage) = False Or ShowResults = False Then Exit Sub
            If Use2D = False OrElse StageResults(stage).LoadX = 0 Then Exit Sub


            Dim StartX As Double
            Dim Starty As Double

            Dim Mean As Double
            Dim LenghtH As Double
            Dim LenghtV As Double
            Dim Zheel As Double
            Dim LoadH As Double

            StartX = (Points(1).X + Points(2).X) * 0.5
            ' The face leaders sit Height * 2 / 3.5 below the top. For example, Height 1.6 puts
            ' them 0.914 below Elevation.
            Zheel = Elevation - Height * 2 / 3.5

            StartX = offsetX + (StartX - graph.Xmin) * graph.XScale
            Starty = offsetY + (graph.Ymax - Zheel) * graph.YScale
            Mean = 1
            If IsContinuous = False Then
                Mean = Spacing
            End If

            Dim Leadersize As Double = Math.PI
            Dim ArrowLenghtV As Double = 0

            ' The sign of LoadX swaps which leader receives the π direction argument, so the
            ' arrows reverse when the load reverses.
            If StageResults(stage).LoadX < 0 Then
                Leadersize = 0
                ArrowLenghtV = Math.PI
            End If
            Dim PenType As Pen = New Pen(Color.DarkGreen, 2)
            ' The leaders turn red when the demand ratio reaches 1.
            If StageResults(stage).DemandRatio >= 1 Then PenType.Color = Color.Red
            LoadH = StageResults(stage).TotalDemand / Mean * PixelDepth

            LenghtH = StageResults(stage).TotalDemandRatio / Mean
            ' For positive LoadX, the resistance comes from the right side and the demand from the
            ' left; negative LoadX uses the mirror pair. For example, ResistanceRatioRight 50 with
            ' Spacing 2 and PixelDepth 0.5 gives the label 25 and a 12.5-pixel leader.
            If StageResults(stage).LoadX >= 0 Then
                LenghtH = StageResults(stage).ResistanceRatioRight / Mean
                LenghtV = StageResults(stage).DemandLeft / Mean
            Else
                LenghtH = StageResults(stage).ResistanceRatioLeft / Mean
                LenghtV = StageResults(stage).DemandRight / Mean
            End If
            Dim LenghtHp As Double = StageResults(stage).BaseFrictionRatio / Mean

            LoadH = LenghtH * PixelDepth


            GraphDrawing2.DrawLeader(g, StartX, Starty, LoadH, Leadersize, 3, 0, Math.Round(LenghtH, 2) & " " & info.Pigment, PenType, fntdim)

            StartX = offsetX + ((Points(0).X + Points(3).X) * 0.5 - graph.Xmin) * graph.XScale
            LoadH = LenghtV * PixelDepth

            GraphDrawing2.DrawLeader(g, StartX, Starty, LoadH, ArrowLenghtV, 3, 0, Math.Round(LenghtV, 2) & " " & info.Pigment, PenType, fntdim)
            StartX = offsetX + ((Points(2).X + Points(3).X) * 0.5 - graph.Xmin) * graph.XScale
            LoadH = LenghtHp * PixelDepth
            ' The base friction leader sits 5 pixels below the base line.
            Starty = offsetY + (graph.Ymax - (Elevation - Height)) * graph.YScale + 5
            GraphDrawing2.DrawLeader(g, StartX, Starty, LoadH, Leadersize, 3, 0, Math.Round(LenghtHp, 2) & " " & info.Pigment, PenType, fntdim)

        End Sub

        ''' <summary>
        ''' Scales every length field by U.L and optionally rounds each one to U.h decimals.
        ''' PassiveHeffect, DesignFrictionRatio and Cadh are left unscaled. ResetPoints then
        ''' rebuilds the corners so they match the new lengths.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Btop *= U.L
            Bbot *= U.L
            Height *= U.L
            Elevation *= U.L
            PositionX *= U.L
            Spacing *= U.L
            Width *= U.L
            If DoRound Then
                Btop = Math.Round(Btop, U.h)
                Bbot = Math.Round(Bbot, U.h)
                Height = Math.Round(Height, U.h)
                Elevation = Math.Round(Elevation, U.h)
                PositionX = Math.Round(PositionX, U.h)
                Spacing = Math.Round(Spacing, U.h)
                Width = Math.Round(Width, U.h)
            End If
            ResetPoints()
        End Sub
        ''' <summary>
        ''' Picks the value to colour by: 0 is this stage's DemandRatio, 1 is LocalEnvelope and 2 is
        ''' GlobalEnvelope; any other code colours by 0. If StageResults is missing or the stage is
        ''' out of range, the exception is swallowed and the function returns the default Color
        ''' value (Color.Empty).
        ''' </summary>
        Public Function HeelBlockStressColor(ByRef stage As Integer, ByRef code As Integer) As Color
            Dim dv As Double
            Try
                Select Case code
                    Case 0
                        dv = StageResults(stage).DemandRatio
                    Case 1
                        dv = LocalEnvelope
                    Case 2
                        dv = GlobalEnvelope
                End Select
                Return UnitConversions.interpolatedColor(dv)
            Catch ex As Exception
            End Try

        End Function
        ''' <summary>
        ''' Grows IsActive by one slot, and the new last stage copies the previous last one; for
        ''' example, [True, False] becomes [True, False, False]. The copy reads index n - 1, so the
        ''' array must already hold at least one slot.
        ''' </summary>
        Public Sub Addstage()
            Dim n As Integer
            n = CInt(IsActive.GetUpperBound(0))
            n = n + 1
            ReDim Preserve IsActive(n)
            IsActive(n) = IsActive(n - 1)
        End Sub
        ''' <summary>
        ''' An array with a single slot is left alone, so a block keeps at least one stage flag.
        ''' </summary>
        Public Sub DeleteStage(ByVal stage As Integer)
            Dim n As Integer
            n = CInt(IsActive.GetUpperBound(0))
            If n <= 0 Then Exit Sub

            GeometryHelpers.Array_RemoveItem(IsActive, n)

        End Sub
        ''' <summary>
        ''' Appends a slot and then shifts every flag above stage up by one, so the slot at stage +
        ''' 1 gets a copy of stage. For example, [A, B, C] with stage 0 becomes [A, B, C, C] and
        ''' then [A, A, B, C]. The loop runs downward so each value is moved before it is
        ''' overwritten.
        ''' </summary>
        Public Sub InsertStage(ByRef stage As Integer)
            Addstage()
            Dim n As Integer = IsActive.GetUpperBound(0)
            For i As Integer = n To stage + 1 Step -1
                CopyStage(i - 1, i)
            Next
        End Sub
        Public Sub CopyStage(ByRef source As Integer, ByRef target As Integer)
            IsActive(target) = IsActive(source)
        End Sub
        ''' <summary>
        ''' ReDim Preserve keeps the existing flags and adds False slots, so the upper bound becomes
        ''' stages.
        ''' </summary>
        Public Sub ResetStages(ByVal stages As Integer)
            ReDim Preserve IsActive(stages)
        End Sub
        ''' <summary>
        ''' Discards all previous results and gives one zeroed StageResult per stage, up to index
        ''' stages.
        ''' </summary>
        Public Sub ResetResults(ByRef stages As Integer)
            ReDim StageResults(stages)
        End Sub
        ''' <summary>
        ''' Copies the block's input (the fields ToString saves, its stage activity, tag and links) to target.
        ''' </summary>
        Public Sub CopyTo(ByRef target As HeelBlock)
            ' StageResults, the envelopes and the contents of PathCache are not copied; the target
            ' keeps its own.
            target.Name = Name
            target.Btop = Btop
            target.Bbot = Bbot
            target.Height = Height
            target.LookLeft = LookLeft
            target.Elevation = Elevation
            target.PositionX = PositionX
            target.IsContinuous = IsContinuous
            target.Spacing = Spacing
            target.Width = Width
            target.PassiveHeffect = PassiveHeffect
            target.ConcIndex = ConcIndex
            target.DesignFrictionRatio = DesignFrictionRatio
            target.Cadh = Cadh
            target.TAG = TAG
            ' Clone gives the target its own arrays, so later stage edits on one block do not
            ' change the other. Points holds structures, so the cloned array holds copies of the
            ' corners.
            If IsActive IsNot Nothing Then target.IsActive = CType(IsActive.Clone, Boolean())
            If LinkedIndices IsNot Nothing Then target.LinkedIndices = CType(LinkedIndices.Clone, Integer())
            target.Points = CType(Points.Clone, GraphDrawing2.DataPoint())
            If target.PathCache Is Nothing Then target.PathCache = New PathDetection.PathShape(0, 0, 0, 0)
        End Sub
        ''' <summary>
        ''' Writes one record: Name and a tab, then the thirteen geometry and ratio values joined by
        ''' separator with a tab after Cadh, then the IsActive upper bound, then each flag followed
        ''' by a tab, then TAG for versions of 8.5 and later. For example, two stages write "1"
        ''' followed by two flags. FromString reads the fields back in this same order.
        ''' </summary>
        Public Overloads Function ToString(ByRef version As Double, ByRef separator As String) As String
            ' An empty Name is replaced on the block itself, not only in the output string.
            If Name = "" Then Name = "HeelBlockTag"
            Dim s As String
            s = Name & vbTab
            s = s & Btop & separator
            s = s & Bbot & separator
            s = s & Height & separator
            s = s & LookLeft & separator
            s = s & Elevation & separator
            s = s & PositionX & separator
            s = s & IsContinuous & separator
            s = s & Spacing & separator
            s = s & Width & separator
            s = s & PassiveHeffect & separator
            s = s & ConcIndex & separator
            s = s & DesignFrictionRatio & separator
            s = s & Cadh & vbTab
            Dim cou As Integer
            cou = IsActive.GetUpperBound(0)
            s = s & cou & vbTab
            For i As Integer = 0 To cou
                s = s & IsActive(i) & vbTab
            Next
            If version >= 8.5 Then s = s & TAG & vbTab
            Return s
        End Function
        ''' <summary>
        ''' Reads a record in ToString's field order, advancing position through text. IsActive is
        ''' resized from the stored upper bound before the flags are read, and TAG is read only for
        ''' versions of 8.5 and later. Points are rebuilt at the end so the block can be drawn
        ''' straight away.
        ''' </summary>
        Public Overloads Sub FromString(ByRef text As String, ByRef version As Double, ByRef separator As String, ByRef position As Integer)
            If Name = "" Then Name = "HeelBlockTag"
            Name = UnitConversions.GetTextToCharNew(text, position, vbCr)
            Btop = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            Bbot = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            Height = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            LookLeft = CBool(UnitConversions.GetTextToCharNew(text, position, separator))
            Elevation = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            PositionX = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            IsContinuous = CBool(UnitConversions.GetTextToCharNew(text, position, separator))
            Spacing = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            Width = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            PassiveHeffect = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            ConcIndex = CInt(UnitConversions.GetTextToCharNew(text, position, separator))
            DesignFrictionRatio = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            Cadh = CDbl(UnitConversions.GetTextToCharNew(text, position, vbCr))
            Dim cou As Integer
            cou = CInt(UnitConversions.GetTextToCharNew(text, position, vbCr))
            ResetStages(cou)
            For i As Integer = 0 To cou
                IsActive(i) = CBool(UnitConversions.GetTextToCharNew(text, position, vbCr))
            Next
            If version >= 8.5 Then TAG = UnitConversions.GetTextToCharNew(text, position, vbCr)
            ResetPoints()
        End Sub
        ''' <summary>
        ''' Computes one stage's earth and vertical forces. The block has two vertical soil lines:
        ''' the i/k pair is always the block's left-hand side and the j/l pair always its right-hand
        ''' side, whichever way LookLeft points. Each side whose ground lies above the base gets
        ''' active and passive forces from its soil column. Discrete blocks are then scaled by
        ''' width, and factored demand and resistance, self weight less uplift, and water force are
        ''' stored.
        ''' </summary>
        Public Sub CalculateStageReactions(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef code As SoilCodeDefaults.SoilCodeSet,
                                               ByRef fitted As Boolean, ByRef project As CountryLookup.ProjectModel)
            Try
                Dim n As StageResult
                ' A zeroed StageResult clears every field, so a side skipped below keeps zero
                ' forces rather than the previous run's values.
                StageResults(stage) = n 'Reseting
                Dim np As Integer = 10
                Dim Fricion As Double = 0
                Dim SoilCodeKa As Double
                Dim SoilCodeKp As Double
                SoilCodeKa = 1
                SoilCodeKp = 1
                ' The resistance factor defaults to the stage's jc with a floor of 1. When the
                ' stage uses a soil code, or stage 0 enables multiple codes, both factors come
                ' from the first case of the code set.
                SoilCodeKp = Math.Max(section.Walls(0).Stages(stage).jc, 1)

                If section.Walls(0).Stages(stage).SoilCode_Use Or section.Walls(0).Stages(0).UseMultipleCodes Then
                    SoilCodeKa = code.Cases(0).F_DriveEarth
                    SoilCodeKp = code.Cases(0).F_RES

                End If
                StageResults(stage).DriveEarthFactor = SoilCodeKa
                StageResults(stage).ResistanceEarthFactor = SoilCodeKp

                Dim i, k As Integer
                Dim j, l As Integer
                ' With LookLeft False, points 0 and 3 are on the left; with LookLeft True, points
                ' 1 and 2 are. In both cases i/k name the left side and j/l the right side.
                If LookLeft = False Then
                    i = 0
                    k = 3
                    j = 1
                    l = 2
                Else
                    j = 0
                    l = 3
                    i = 1
                    k = 2
                End If
                Dim Ysurface As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, Points(i).X, section, project)
                ' If the ground at the left side is at or below the base, there is no soil against
                ' that side, and its forces stay zero.
                If Ysurface <= (Elevation - Height) Then GoTo 999
                ' The backslope angles sample the ground Height / 3.5 and Height * 3.5 away from
                ' the block on the outward side. For example, Height 1.6 samples 0.457 and 5.6
                ' away. The angle is positive when the ground rises away from the block.
                Dim AroundX1 As Double = Points(i).X - Height / 3.5
                Dim AroundX2 As Double = Points(i).X - Height * 3.5
                Dim AroundY1 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX1, section, project)
                Dim AroundY2 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX2, section, project)
                Dim Backslope As Double = Math.Atan((AroundY1 - SurfaceCalculations.Y_SurfaceGeneral(stage, Points(i).X, section, project)) / (Points(i).X - AroundX1))
                Dim Backslope2 As Double = Math.Atan((AroundY2 - SurfaceCalculations.Y_SurfaceGeneral(stage, Points(i).X, section, project)) / (Points(i).X - AroundX2))
                ' Batter angle of this side, atan(horizontal offset / vertical drop): 0 for the
                ' vertical face. Btop 1.6, Bbot 1 and Height 1.6 give atan(0.6 / 1.6) = 0.3588. It
                ' enters the passive coefficient through RTline_ComputeFKp.
                Fricion = Math.Round(Math.Atan(Math.Abs(Points(i).X - Points(k).X) / (Points(i).Y - Points(k).Y)), 4)
                Dim RTlineP As SectionGeometry.RtLine
                RTlineP.np = np
                WallStressCalculator.Redim_RT_Line(RTlineP, 0, False)
                Dim P5_lowerDP As GraphDrawing2.DataPoint
                Dim P6_UpperDP As GraphDrawing2.DataPoint

                ' The line runs down the side from the lower of the ground and the block top to
                ' the base. P5 holds the upper end and P6 the base, so soil above the block top is
                ' not counted.
                P6_UpperDP.X = Points(i).X
                P5_lowerDP.X = P6_UpperDP.X
                P5_lowerDP.Y = Math.Min(Ysurface, Elevation)
                P6_UpperDP.Y = Elevation - Height
                RTlineSetPoints(RTlineP, P5_lowerDP, P6_UpperDP, 1, 0)
                ' The soil properties must be set before the stresses, and the stresses before the
                ' forces are integrated, because each step reads arrays the previous one fills.
                PassRTlineProperties(RTlineP, stage, boring, soils, code, section.ProjectInfo.UnitSystem, section, fitted, project)
                RTlineSetVerticalStresses(RTlineP, section, 0, stage, boring, soils, fitted, code, project)
                StageResults(stage).ActiveForceRight = RTline_ComputeFKa(RTlineP, Backslope, 0)
                ' The far slope (Backslope2) drives the passive force, and the near slope drives
                ' the active force.
                StageResults(stage).PassiveForceRight = RTline_ComputeFKp(RTlineP, Backslope2, 0, Fricion)


999:
                ' The right side mirrors the left: the sample points lie toward positive x, and
                ' the slopes are rise over run measured outward.
                Ysurface = SurfaceCalculations.Y_SurfaceGeneral(stage, Points(j).X, section, project)
                If Ysurface <= (Elevation - Height) Then GoTo 1000
                AroundX1 = Points(j).X + Height / 3.5
                AroundX2 = Points(j).X + Height * 3.5
                AroundY1 = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX1, section, project)
                AroundY2 = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX2, section, project)
                Backslope = Math.Atan((AroundY1 - SurfaceCalculations.Y_SurfaceGeneral(stage, Points(j).X, section, project)) / (AroundX1 - Points(j).X))
                Backslope2 = Math.Atan((AroundY2 - SurfaceCalculations.Y_SurfaceGeneral(stage, Points(j).X, section, project)) / (AroundX2 - Points(j).X))
                Fricion = Math.Round(Math.Atan(Math.Abs(Points(j).X - Points(l).X) / (Points(j).Y - Points(l).Y)), 4)
                Dim RTlineR As SectionGeometry.RtLine
                RTlineR.np = np
                WallStressCalculator.Redim_RT_Line(RTlineR, 0, False)
                P6_UpperDP.X = Points(j).X
                P5_lowerDP.X = P6_UpperDP.X
                P5_lowerDP.Y = Math.Min(Ysurface, Elevation)
                P6_UpperDP.Y = Elevation - Height
                ' The direction argument is -1 here and 1 on the left side, so each line records
                ' which way its soil faces.
                RTlineSetPoints(RTlineR, P5_lowerDP, P6_UpperDP, -1, 0)
                PassRTlineProperties(RTlineR, stage, boring, soils, code, section.ProjectInfo.UnitSystem, section, fitted, project)

                RTlineSetVerticalStresses(RTlineR, section, 0, stage, boring, soils, fitted, code, project)
                StageResults(stage).ActiveForceLeft = RTline_ComputeFKa(RTlineR, Backslope, 0)
                StageResults(stage).PassiveForceLeft = RTline_ComputeFKp(RTlineR, Backslope2, 0, Fricion)
1000:

                ' A discrete block carries active pressure over its own Width, but passive
                ' pressure over Width + 2 * Height * PassiveHeffect, capped at Spacing. For
                ' example, Width 1, Height 1.6 and PassiveHeffect 1 give 4.2; with Spacing 3, the
                ' width used is 3.
                If IsContinuous = False Then
                    StageResults(stage).ActiveForceLeft *= Width
                    StageResults(stage).ActiveForceRight *= Width
                    Dim effectiveWidth As Double
                    effectiveWidth = Math.Min(Spacing, Width + 2 * Height * PassiveHeffect)
                    StageResults(stage).PassiveForceRight *= effectiveWidth
                    StageResults(stage).PassiveForceLeft *= effectiveWidth
                End If

                ' Factored values: demand is active force times the driving factor, and resistance
                ' is passive force divided by the resistance factor.
                StageResults(stage).DemandLeft = StageResults(stage).ActiveForceRight * SoilCodeKa
                StageResults(stage).ResistanceRatioLeft = StageResults(stage).PassiveForceRight / SoilCodeKp
                StageResults(stage).DemandRight = StageResults(stage).ActiveForceLeft * SoilCodeKa
                StageResults(stage).ResistanceRatioRight = StageResults(stage).PassiveForceLeft / SoilCodeKp
                Dim Energy As Double = ReturnSelfWeight(section.ProjectInfo, project.Concrete)
                Dim WaterF As Double = CalculateBottomWaterForce(stage, section)
                ' Uplift is subtracted from self weight, and the result is floored at zero so a
                ' buoyant block never pulls downward.
                StageResults(stage).NetVerticalForce = Math.Max(Energy - WaterF, 0)

                StageResults(stage).WaterForce = WaterF
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "HeelBlocks_CalculateReactionsAtStage")
            End Try

        End Sub
        ''' <summary>
        ''' Fills the soil strength and stiffness arrays of a soil line point by point from the soil
        ''' found at each point. The boring is copied first. When FittedTillEL is set, the copy is
        ''' replaced by an equivalent boring at the line's x, so the caller's boring is left
        ''' untouched.
        ''' </summary>
        Private Sub PassRTlineProperties(ByRef line As SectionGeometry.RtLine, ByRef stage As Integer, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef code As SoilCodeDefaults.SoilCodeSet,
                                         ByVal UnitSystem As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef FittedTillEL As Boolean, ByRef project As CountryLookup.ProjectModel)
            ' YP is the divisor for cohesion in the branches below. It is 60 unless UnitSystem is
            ' 2 or more, in which case project.GeneralInfo.w is used.
            Dim YP As Double = 60
            If UnitSystem >= 2 Then YP = project.GeneralInfo.w
            Dim tmpbr As New BoringHelpers.Boring(False, False)
            boring.CopyTo(tmpbr, False, False)


            If FittedTillEL Then
                section.SurfaceLines(0).GenerateEquivalentBoringAtX(stage, line.xp(0), section, tmpbr, soils, project)
            End If
            Dim DrivePoint As EarthPressure.SoilLayer2
            Dim isAtChangeOfLayerPoint As Boolean

            For i As Integer = 0 To line.yp.GetUpperBound(0)
                DrivePoint = UnitConversions.SoilAt_XYZ_DS(stage, line.xp(i), line.yp(i), section, tmpbr, soils, code,
                                            True, False, False, False, project.Slabs, project, 0)
                isAtChangeOfLayerPoint = CBool(tmpbr.Is_At_LayerChange(line.yp(i)))

                ' A line whose first and last points share an elevation is horizontal. The
                ' vertical side lines built in this file take the other branch.
                If line.yp(0) = line.yp(line.yp.GetUpperBound(0)) Then
                    line.ci(i) = DrivePoint.Cohesion * section.ProjectInfo.w
                    line.cj(i) = DrivePoint.Cohesion * section.ProjectInfo.w
                    line.fri(i) = DrivePoint.FrictionAngle  'Fricion angle at  i
                    line.frj(i) = DrivePoint.FrictionAngle  'Fricion angle at  i+1
                    line.EurI(i) = DrivePoint.ElasticModulus * DrivePoint.EurRatio
                    If isAtChangeOfLayerPoint > 1 Then
                        Dim Drive2 As EarthPressure.SoilLayer2
                        Drive2 = UnitConversions.SoilAt_XYZ_DS(stage, line.xp(i), line.yp(i) - 0.01, section, tmpbr, soils, code,
                                         True, False, False, False, project.Slabs, project, 0)
                        ' The soil sampled 0.01 below the point gives the lower layer's values to
                        ' the j end of the point.
                        line.ci(i) = Drive2.Cohesion / YP
                        line.cj(i) = Drive2.Cohesion / YP
                        line.fri(i) = Drive2.FrictionAngle  'Fricion angle at  i
                        line.frj(i) = Drive2.FrictionAngle  'Fricion angle at  i+1
                        line.EurJ(i) = Drive2.ElasticModulus * Drive2.EurRatio

                    End If
                Else

                    ' In VB, a Boolean True compares equal to -1, so this branch runs at points
                    ' the boring reports as layer changes.
                    If isAtChangeOfLayerPoint = -1 Then
                        'Layer Change
                        line.ci(i) = DrivePoint.Cohesion / YP
                        line.cj(i) = DrivePoint.Cohesion / YP
                        line.fri(i) = DrivePoint.FrictionAngle  'Fricion angle at  i
                        line.frj(i) = DrivePoint.FrictionAngle  'Fricion angle at  i+1
                        line.EurJ(i) = DrivePoint.ElasticModulus * DrivePoint.EurRatio
                    End If
                    If isAtChangeOfLayerPoint > 1 Then
                        Dim Drive2 As EarthPressure.SoilLayer2
                        'Cohesion
                        Drive2 = UnitConversions.SoilAt_XYZ_DS(stage, line.xp(i), line.yp(i) + 0.01, section, tmpbr, soils, code,
                                                True, False, False, False, project.Slabs, project, 0)
                        line.ci(i) = Drive2.Cohesion / YP
                        line.fri(i) = Drive2.FrictionAngle  'Fricion angle at  i
                        Drive2 = UnitConversions.SoilAt_XYZ_DS(stage, line.xp(i), line.yp(i) - 0.01, section, tmpbr, soils, code,
                                               True, False, False, False, project.Slabs, project, 0)
                        line.cj(i) = Drive2.Cohesion / YP
                        line.frj(i) = Drive2.FrictionAngle  'Fricion angle at  i+1
                        line.EurJ(i) = Drive2.ElasticModulus * Drive2.EurRatio
                    End If
                End If

            Next
        End Sub
        ''' <summary>
        ''' Divides the segment from P5 to P6 into np equal steps, giving np + 1 points. For
        ''' example, P5.Y 0, P6.Y -1.6 and np 10 give dy -0.16 and points at 0, -0.16, ..., -1.6.
        ''' The direction flags are stored on every point, the angle is 0, and the key and bottom
        ''' markers are cleared.
        ''' </summary>
        Private Sub RTlineSetPoints(ByRef line As SectionGeometry.RtLine, ByRef P5_lowerDP As GraphDrawing2.DataPoint, ByRef P6_UpperDP As GraphDrawing2.DataPoint, ByVal xdir As Integer, ByVal ydir As Integer)
            Dim L As Double
            L = Math.Sqrt((P6_UpperDP.X - P5_lowerDP.X) ^ 2 +
                               (P6_UpperDP.Y - P5_lowerDP.Y) ^ 2)

            Dim i As Integer
            Dim NumberOfRows As Integer
            ReDim line.yp(line.np)
            ReDim line.xp(line.np)
            NumberOfRows = line.np
            ReDim line.an(NumberOfRows)
            ReDim line.xDir(NumberOfRows)
            ReDim line.yDir(NumberOfRows)
            ReDim line.IsAtBot(NumberOfRows)
            ReDim line.IsKey(NumberOfRows)
            ReDim line.EurI(NumberOfRows)
            ReDim line.EurJ(NumberOfRows)

            Dim Angle_RT As Double = 0
            Dim dx As Double = (P6_UpperDP.X - P5_lowerDP.X) / NumberOfRows
            Dim dy As Double = (P6_UpperDP.Y - P5_lowerDP.Y) / NumberOfRows

            For i = 0 To line.yp.GetUpperBound(0)
                line.xp(i) = P5_lowerDP.X + dx * i
                line.yp(i) = P5_lowerDP.Y + dy * i
                line.an(i) = Angle_RT
                line.xDir(i) = xdir
                line.yDir(i) = ydir
                line.IsKey(i) = False
                line.IsAtBot(i) = False
            Next
        End Sub
        ''' <summary>
        ''' For every point, stores the total vertical stress, the pore pressure and the effective
        ''' stress (their difference) in the given column. The water level is taken once, at the x
        ''' of the first point. That is enough for the vertical lines used here, where every point
        ''' shares that x.
        ''' </summary>
        Private Sub RTlineSetVerticalStresses(ByRef line As SectionGeometry.RtLine, ByRef section As SummaryTableBuilder.DesignSection, ByRef column As Integer, ByRef stage As Integer, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef fitted As Boolean, ByRef code As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel)
            If line.yp Is Nothing Then Exit Sub
            Dim d2 As Integer
            Dim d1 As Double = FlowBoundaryHelpers.Water_EL(stage, line.xp(0), section, d2, section.Walls(0).Stages(stage))
            For p As Integer = 0 To line.yp.GetUpperBound(0)
                line.svt(p, column) = SurfaceCalculations.SVE(project.Slabs, stage, line.xp(p), line.yp(p), d1, 0, boring, False, section.ProjectInfo.UnitSystem, soils, section, False, fitted, code, False, project)
                line.up(p, column) = FlowBoundaryHelpers.Water_UatXYZ(stage, section, line.xp(p), line.yp(p), 0, section.ProjectInfo)
                line.sve(p, column) = line.svt(p, column) - line.up(p, column)

            Next
        End Sub
        ''' <summary>
        ''' For each point, computes the active stress from the effective stress and the i-end and
        ''' j-end strengths as Ka * sve - 2c * √Ka, floored at 0. It then integrates with the
        ''' trapezoid rule over the np segments, pairing the j stress at a segment's upper point
        ''' with the i stress at its lower point. For example, stresses 0 and 10 over a 0.16 step
        ''' add 0.8.
        ''' </summary>
        Private Function RTline_ComputeFKa(ByRef line As SectionGeometry.RtLine, ByRef backslope As Double, ByRef column As Integer) As Double
            If line.yp Is Nothing Then Return 0
            Dim Ka As Double
            For i As Integer = 0 To line.yp.GetUpperBound(0)
                Ka = EarthPressure.Coulomb_Ka(line.fri(i), Math.PI / 180, backslope, 0, False, False)
                line.sxi(i, column) = Math.Max(Ka * line.sve(i, column) - 2 * line.ci(i) * Math.Sqrt(Ka), 0)
                Ka = EarthPressure.Coulomb_Ka(line.frj(i), Math.PI / 180, backslope, 0, False, False)
                line.sxj(i, column) = Math.Max(Ka * line.sve(i, column) - 2 * line.cj(i) * Math.Sqrt(Ka), 0)
            Next
            Dim Fk As Double
            Dim Fq As Double
            For i As Integer = 0 To line.yp.GetUpperBound(0) - 1
                Fq = Math.Max(0.5 * (line.sxj(i, column) + line.sxi(i + 1, column)) * Math.Abs(line.yp(i) - line.yp(i + 1)), 0)
                Fk += Fq
            Next
            RTline_ComputeFKa = Fk
        End Function
        ''' <summary>
        ''' Integrates in the same way as RTline_ComputeFKa but with Kp and a plus sign: Kp * sve +
        ''' 2c * √Kp, with no floor at the point level. The side's batter angle plus π/180 is passed
        ''' to Coulomb_Kp, and each segment's contribution is floored at 0.
        ''' </summary>
        Private Function RTline_ComputeFKp(ByRef line As SectionGeometry.RtLine, ByRef F1_Front As Double, ByRef column As Integer, ByVal fric As Double) As Double
            If line.yp Is Nothing Then Return 0
            Dim FK As Double
            Dim Fq As Double
            Dim Kp As Double
            Dim df1 As Double = Math.Abs(fric) + Math.PI / 180
            For i As Integer = 0 To line.yp.GetUpperBound(0)
                Kp = EarthPressure.Coulomb_Kp(line.fri(i), F1_Front, df1, 0, False, False, 0, 0)
                line.sxi(i, column) = Kp * line.sve(i, column) + 2 * line.ci(i) * Math.Sqrt(Kp)
                Kp = EarthPressure.Coulomb_Kp(line.frj(i), F1_Front, df1, 0, False, False, 0, 0)
                line.sxj(i, column) = Kp * line.sve(i, column) + 2 * line.cj(i) * Math.Sqrt(Kp)
            Next
            For i As Integer = 0 To line.yp.GetUpperBound(0) - 1
                Fq = Math.Max(0.5 * (line.sxj(i, column) + line.sxi(i + 1, column)) * Math.Abs(line.yp(i) - line.yp(i + 1)), 0)
                FK += Fq
            Next
            RTline_ComputeFKp = FK
        End Function
        ''' <summary>
        ''' Trapezoid area 0.5 * Height * (Btop + Bbot), times Width for a discrete block, times the
        ''' concrete unit weight. For example, Height 1.6, Btop 1.6 and Bbot 1 give an area of 2.08.
        ''' </summary>
        Private Function ReturnSelfWeight(ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef ConcL() As MaterialRoutines.Material) As Double
            Dim Energy As Double
            Energy = 0.5 * Height * (Btop + Bbot)
            If IsContinuous = False Then Energy *= Width
            Energy *= ConcL(ConcIndex).UnitWeight
            Return Energy

        End Function
        ''' <summary>
        ''' Takes the higher water level at the two base corners. Water below the base gives 0, and
        ''' water above the top gives the full trapezoid area. In between, the submerged depth h
        ''' gives 0.5 * h * (2 * Bbot + (Btop - Bbot) * h / Height), because the width grows
        ''' linearly from Bbot. For example, h 0.8 with the default geometry gives 0.92. The area is
        ''' then scaled by the groundwater height setting and ProjectInfo.v, and by Width for a
        ''' discrete block.
        ''' </summary>
        Private Function CalculateBottomWaterForce(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection) As Double
            Dim HwaterElSupport As Double
            Dim HwaterElFieldAtIntrados As Double
            Dim Res As Double

            HwaterElSupport = FlowBoundaryHelpers.Water_EL(stage, Points(2).X, section, 0, section.Walls(0).Stages(stage))
            HwaterElFieldAtIntrados = FlowBoundaryHelpers.Water_EL(stage, Points(3).X, section, 0, section.Walls(0).Stages(stage))
            Dim Hwater As Double
            Hwater = Math.Max(HwaterElSupport, HwaterElFieldAtIntrados)
            If Hwater >= Elevation - Height And Hwater < Elevation Then
                Res = 0.5 * (Hwater - (Elevation - Height)) * (2 * Bbot + (Btop - Bbot) * (Hwater - (Elevation - Height)) / Height)
            ElseIf Hwater >= Elevation Then
                Res = 0.5 * Height * (Bbot + Btop)
            End If
            CalculateBottomWaterForce = Res * section.Walls(0).GroundWater.Height * section.ProjectInfo.v
            If IsContinuous = False Then CalculateBottomWaterForce *= Width
        End Function
        ''' <summary>
        ''' Finds the support's far end from BaseOffset, Elevation, Angle and Lfree. If that end
        ''' already lies inside the block polygon, nothing changes. Otherwise the support is
        ''' re-aimed at the block and Lfree gets 0.1 of extra length.
        ''' </summary>
        Public Sub ConnectRakerSupportToHeelBlock(ByRef support As SoilReinforcement.Support, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim Angle As Double
            Dim x, z As Double
            Angle = support.Angle * Math.PI / 180
            x = support.BaseOffset - support.Lfree * Math.Cos(Angle)
            z = support.Elevation - support.Lfree * Math.Sin(Angle)
            If GeometryHelpers.PointInPolygon(Points, x, z) Then Exit Sub
            ' For type 2, z is reused for the x of the top face corner (point 0) and x for its
            ' elevation. The angle is turned by 180 degrees so the support points back toward the
            ' block.
            If support.Type = 2 Then
                z = Points(0).X
                x = Points(0).Y
                support.Angle = Math.Round(Math.Atan((support.Elevation - x) / (support.BaseOffset - z)) * 180 / Math.PI + 180, 3)
                support.Lfree = Math.Round(Math.Sqrt((support.BaseOffset - z) ^ 2 + (support.Elevation - x) ^ 2), 3) + 0.1
            ElseIf support.Type = 0 Then
                ' For type 0, the target is the average of the four corners. For example, corners
                ' (10,0), (11.6,0), (11,-1.6) and (10,-1.6) give (10.65, -0.8). The 180-degree
                ' turn is applied only when that point lies to the right of BaseOffset, and Lfix
                ' is cleared.
                Dim i As Integer = Points.GetUpperBound(0)
                Dim xbar As Double = 0
                Dim ZBar As Double = 0
                For p As Integer = 0 To i
                    xbar += Points(p).X
                    ZBar += Points(p).Y
                Next
                xbar *= 1 / CDbl(i + 1)
                ZBar *= 1 / CDbl(i + 1)
                support.Angle = Math.Round(Math.Atan((support.Elevation - ZBar) / (support.BaseOffset - xbar)) * 180 / Math.PI, 3)
                If xbar > support.BaseOffset Then
                    support.Angle += 180
                End If
                support.Lfree = Math.Round(Math.Sqrt((support.BaseOffset - xbar) ^ 2 + (support.Elevation - ZBar) ^ 2), 3) + 0.1
                support.Lfix = 0
            End If
        End Sub
        ''' <summary>
        ''' LoadX and LoadZ are cleared for this stage first, so repeated analyses do not
        ''' accumulate.
        ''' </summary>
        Public Sub CalculateLoadFromSupports(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef blockIndex As Integer)
            StageResults(stage).LoadX = 0
            StageResults(stage).LoadZ = 0
            Dim Angle As Double
            If section.Supports2.Count = 0 Then Exit Sub
            For i As Integer = 0 To section.Supports2.Count - 1
                Dim ToUse As Boolean = False
                Dim Mult As Double = 1
                If section.Supports2(i).Type = 2 And section.Supports2(i).IsConnectedToHeelBlock Then
                    ToUse = False
                End If
                If section.Supports2(i).Type = 0 And section.Supports2(i).IsConnectedToHeelBlock Then
                    ToUse = False
                    Mult = 0.3
                End If
                If ToUse = True Then
                    If section.Supports2(i).HeelBlockConnectionIndex = blockIndex Then
                        Angle = section.Supports2(i).Angle * Math.PI / 180
                        Dim o As Double = section.Supports2(i).Spacing
                        Dim Mean As Double = 1
                        If IsContinuous = False Then Mean = Spacing
                        ' The axial force is resolved with the support angle: the horizontal part
                        ' is negated and the vertical part kept. The force is converted from per
                        ' support to per block with Mean / o, where Mean is the block spacing (or
                        ' 1) and o is the support spacing.
                        StageResults(stage).LoadX += -section.Supports2(i).AxialForces(stage) * Math.Cos(Angle) * Mean / o * Mult
                        StageResults(stage).LoadZ += section.Supports2(i).AxialForces(stage) * Math.Sin(Angle) * Mean / o * Mult
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Stores the base friction and its factored value. The divisor is the stage's jc, unless a
        ''' soil code applies, in which case it is the code's resistance factor. Unlike
        ''' CalculateStageReactions, jc is used here without a floor of 1.
        ''' </summary>
        Public Sub CalculateBaseFrictionAndPassValues(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef code As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2),
                                               ByRef fitted As Boolean, ByRef project As CountryLookup.ProjectModel)
            StageResults(stage).BaseFriction = CalculateBaseFriction(stage, section, code, project.Borings(section.BoringIndex), soils, section.UseCustomLineMode, project)

            Dim Fa As Double
            Fa = 1
            Fa = section.Walls(0).Stages(stage).jc
            If section.Walls(0).Stages(stage).SoilCode_Use Or section.Walls(0).Stages(0).UseMultipleCodes Then
                Fa = code.Cases(0).F_RES
            End If

            StageResults(stage).BaseFrictionRatio = StageResults(stage).BaseFriction / Fa

        End Sub
        ''' <summary>
        ''' Base sliding resistance: adhesion plus friction. The soil at the two base corners gives
        ''' the mean cohesion and the friction angles. The angles are scaled by DesignFrictionRatio
        ''' and averaged, and Math.Tan needs them in radians. The normal force is LoadZ plus
        ''' NetVerticalForce, so this must run after CalculateStageReactions and
        ''' CalculateLoadFromSupports. For example, an average angle of 0.3665 (tan 0.384) and a
        ''' normal force of 20 give 7.68 with no cohesion.
        ''' </summary>
        Public Function CalculateBaseFriction(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef code As SoilCodeDefaults.SoilCodeSet, ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2),
                                               ByRef fitted As Boolean, ByRef project As CountryLookup.ProjectModel) As Double
            Dim s01 As EarthPressure.SoilLayer2
            s01 = UnitConversions.SoilAt_XYZ_DS(stage, Points(2).X, Points(2).Y, section, boring, soils, code,
                                True, fitted, False, False, project.Slabs, project, 0)
            Dim s02 As EarthPressure.SoilLayer2
            s02 = UnitConversions.SoilAt_XYZ_DS(stage, Points(3).X, Points(3).Y, section, boring, soils, code,
                                True, fitted, False, False, project.Slabs, project, 0)

            Dim Fr1 As Double = s01.FrictionAngle * DesignFrictionRatio
            Dim Fr2 As Double = s02.FrictionAngle * DesignFrictionRatio
            Fr1 = 0.5 * (Fr1 + Fr2)
            Dim NV As Double = StageResults(stage).LoadZ + StageResults(stage).NetVerticalForce
            Dim Mean As Double = 1
            If IsContinuous = False Then Mean = Width
            CalculateBaseFriction = Math.Max(Cadh, 0) * (s01.Cohesion + s02.Cohesion) * 0.5 * Bbot * Mean * section.ProjectInfo.w + NV * Math.Tan(Fr1)

        End Function
        ''' <summary>
        ''' The sign of LoadX picks the sliding direction. Demand is |LoadX| plus the earth demand
        ''' on the pushed side. Resistance is the passive resistance on the opposite side plus
        ''' BaseFrictionRatio. For example, LoadX 10, DemandLeft 5, ResistanceRatioRight 20 and
        ''' BaseFrictionRatio 10 give 15 / 30 = 0.5.
        ''' </summary>
        Public Sub CalculateDemandRatioX(ByRef stage As Integer) 'Check code to use multiple surface, user defined ETC.....
            Dim r As Double = 0
            Dim ResistV As Double
            Dim ActiveForce As Double
            Dim summaryText As String = ": Sliding "
            If StageResults(stage).LoadX >= 0 Then
                ResistV = StageResults(stage).LoadX + StageResults(stage).DemandLeft
                ActiveForce = StageResults(stage).ResistanceRatioRight
                summaryText = "= 0.85* ("

                summaryText = summaryText & "(" & Math.Round(StageResults(stage).LoadX, 1) &
                    "+" & Math.Round(StageResults(stage).DemandLeft, 1) &
                    " or " & Math.Round(StageResults(stage).ResistanceRatioRight, 1) &
                    "+" & Math.Round(StageResults(stage).BaseFrictionRatio, 1) & ")"
            Else
                ResistV = Math.Abs(StageResults(stage).LoadX) + StageResults(stage).DemandRight
                ActiveForce = StageResults(stage).ResistanceRatioLeft
                summaryText = ""
                summaryText = summaryText & "(" & Math.Round(Math.Abs(StageResults(stage).LoadX), 1) &
                    "+" & Math.Round(StageResults(stage).DemandRight, 1) &
                    " or " & Math.Round(StageResults(stage).ResistanceRatioLeft, 1) &
                    "+" & Math.Round(StageResults(stage).BaseFrictionRatio, 1) & ")"
            End If
            ActiveForce += StageResults(stage).BaseFrictionRatio

            StageResults(stage).TotalDemand = ResistV
            StageResults(stage).TotalDemandRatio = ActiveForce
            ' No positive demand gives a ratio of 0. Positive demand with no positive resistance
            ' sets the ratio to 90, so the stage reads as failing without a division by zero.
            If ResistV <= 0 Then
                r = 0
            Else
                If ActiveForce > 0 Then
                    r = ResistV / ActiveForce
                    summaryText = summaryText & "(" & Math.Round(ResistV, 1) &
                        "/" & Math.Round(ActiveForce, 1) &
                        ")=" & Math.Round(r, 3)
                    If r >= 1 Then summaryText &= ": FAIL!"

                Else
                    r = 90 'MeanReactionToDemand
                End If
            End If
            StageResults(stage).DemandRatio = r
            StageResults(stage).DemandSummary = summaryText
        End Sub
        ''' <summary>
        ''' Fills table(row, column): column 0 holds the row headers, and column j + 1 holds stage
        ''' j. Values are divided by Mean, so discrete blocks show per-unit-length figures rounded
        ''' to info.Style decimals. Inactive stages show "Not-Inst" in every row except the stage
        ''' name. section.Walls(0).Stages must cover every index in IsActive.
        ''' </summary>
        Public Sub GenerateSummaryTable(ByRef table As String(,), ByRef section As SummaryTableBuilder.DesignSection, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim Stages As Integer = CInt(IsActive.GetUpperBound(0))
            ReDim table(9, Stages + 1)
            Dim i As Integer
            ' i is still 0 here, so these lines fill the header column.
            table(0, i) = "STAGE"
            table(1, i) = "Demand Ratio"
            table(2, i) = "Front Width(Ff) [" & info.Pigment
            table(3, i) = "Back Width (Fb) [" & info.Pigment
            table(4, i) = "Action"
            table(5, i) = "Fa = 0.85*(Ff+ WFrv)[" & info.Pigment
            table(6, i) = "Ft = Ff + Ep [" & info.Pigment
            table(7, i) = "Fxst [" & info.Pigment
            table(8, i) = "Fb [" & info.Pigment
            table(9, i) = "Fdyn [" & info.Pigment
            Dim Mean As Double = 1
            If IsContinuous = False Then Mean = Spacing
            For j As Integer = 0 To Stages
                i = j + 1
                table(0, i) = section.Walls(0).Stages(j).Name
                If IsActive(j) Then
                    table(1, i) = Math.Round(StageResults(j).DemandRatio, 3)
                    table(2, i) = Math.Round(Math.Abs(StageResults(j).LoadX) / Mean, info.Style)
                    table(3, i) = Math.Round(StageResults(j).LoadZ / Mean, info.Style)
                    If StageResults(j).LoadX >= 0 Then
                        table(4, i) = "> Fa"
                        table(5, i) = Math.Round(StageResults(j).DemandLeft / Mean, info.Style)
                        table(6, i) = Math.Round(StageResults(j).ResistanceRatioRight / Mean, info.Style)
                    Else
                        table(4, i) = "< Fa"
                        table(5, i) = Math.Round(StageResults(j).DemandRight / Mean, info.Style)
                        table(6, i) = Math.Round(StageResults(j).ResistanceRatioLeft / Mean, info.Style)
                    End If
                    table(7, i) = Math.Round(StageResults(j).BaseFrictionRatio / Mean, info.Style)
                    table(8, i) = Math.Round(StageResults(j).NetVerticalForce / Mean, info.Style)
                    table(9, i) = Math.Round(StageResults(j).WaterForce / Mean, info.Style)
                Else
                    table(1, i) = "Not-Inst"
                    table(2, i) = "Not-Inst"
                    table(3, i) = "Not-Inst"
                    table(4, i) = "Not-Inst"
                    table(5, i) = "Not-Inst"
                    table(6, i) = "Not-Inst"
                    table(7, i) = "Not-Inst"
                    table(8, i) = "Not-Inst"
                    table(9, i) = "Not-Inst"
                End If
            Next
        End Sub
        ''' <summary>
        ''' One column per block, showing that block's critical stage. Mean stays 1 here, so unlike
        ''' GenerateSummaryTable, values are not divided by Spacing.
        ''' </summary>
        Public Sub GenerateSummaryTableAllBlocks(ByRef table As String(,), ByRef section As SummaryTableBuilder.DesignSection, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef blocks As List(Of HeelBlock))
            Dim Count As Integer = -1
            Count = blocks.Count - 1
            ReDim table(10, Count + 1)
            Dim i As Integer
            table(0, i) = "Right Wall" & vbNullChar & " - " & vbNullChar & " Left Wall"
            table(1, i) = "Stage [Critical]"
            table(2, i) = "Demand Ratio"
            table(3, i) = "Front Width(Ff) [" & info.Pigment
            table(4, i) = "Back Width (Fb) [" & info.Pigment
            table(5, i) = "Action"
            table(6, i) = "Fa = 0.85*(Ff+ WFrv)[" & info.Pigment
            table(7, i) = "Ft = Ff + Ep [" & info.Pigment
            table(8, i) = "Fxst [" & info.Pigment
            table(9, i) = "Fb [" & info.Pigment
            table(10, i) = "Fdyn [" & info.Pigment
            If blocks Is Nothing Then Exit Sub
            Dim Mean As Double = 1
            Dim StgIdx As Integer
            For j As Integer = 0 To Count
                i = j + 1
                ' When no active stage has a positive ratio, the critical stage is 0. If stage 0
                ' is inactive, the column shows "Not-Inst".
                StgIdx = blocks(j).ReturnCriticalStageNumber
                table(0, i) = blocks(j).Name
                table(1, i) = section.Walls(0).Stages(StgIdx).Name

                If blocks(j).IsActive(StgIdx) Then
                    table(2, i) = Math.Round(blocks(j).StageResults(StgIdx).DemandRatio, 3)
                    table(3, i) = Math.Round(Math.Abs(blocks(j).StageResults(StgIdx).LoadX) / Mean, info.Style)
                    table(4, i) = Math.Round(blocks(j).StageResults(StgIdx).LoadZ / Mean, info.Style)
                    If blocks(j).StageResults(StgIdx).LoadX >= 0 Then
                        table(5, i) = "> Fa"
                        table(6, i) = Math.Round(blocks(j).StageResults(StgIdx).DemandLeft / Mean, info.Style)
                        table(7, i) = Math.Round(blocks(j).StageResults(StgIdx).ResistanceRatioRight / Mean, info.Style)
                    Else
                        table(5, i) = "< Fa"
                        table(6, i) = Math.Round(blocks(j).StageResults(StgIdx).DemandRight / Mean, info.Style)
                        table(7, i) = Math.Round(blocks(j).StageResults(StgIdx).ResistanceRatioLeft / Mean, info.Style)
                    End If
                    table(8, i) = Math.Round(blocks(j).StageResults(StgIdx).BaseFrictionRatio / Mean, info.Style)
                    table(9, i) = Math.Round(blocks(j).StageResults(StgIdx).NetVerticalForce / Mean, info.Style)
                    table(10, i) = Math.Round(blocks(j).StageResults(StgIdx).WaterForce / Mean, info.Style)
                Else
                    ' Row 1, which holds the critical stage name, is replaced with "Not-Inst" as
                    ' well.
                    table(1, i) = "Not-Inst"
                    table(2, i) = "Not-Inst"
                    table(3, i) = "Not-Inst"
                    table(4, i) = "Not-Inst"
                    table(5, i) = "Not-Inst"
                    table(6, i) = "Not-Inst"
                    table(7, i) = "Not-Inst"
                    table(8, i) = "Not-Inst"
                    table(9, i) = "Not-Inst"
                    table(10, i) = "Not-Inst"
                End If
            Next
        End Sub
        ''' <summary>
        ''' Allocates 66 rows but fills only the first 19, with unrounded values, for the results
        ''' file. Rows beyond 18 stay Nothing for active stages. Inactive stages get "Not-Inst" in
        ''' all 66 rows.
        ''' </summary>
        Public Sub GenerateFullSummaryTable(ByRef table As String(,), ByRef section As SummaryTableBuilder.DesignSection, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim Stages As Integer = CInt(IsActive.GetUpperBound(0))
            ReDim table(65, Stages + 1)
            Dim i As Integer
            table(0, i) = "STAGE"
            table(1, i) = "Demand Ratio"
            table(2, i) = "Front Width(Ff) [" & info.Material
            table(3, i) = "Back Width (Fb) [" & info.Material
            table(4, i) = "Action"
            table(5, i) = "H_inplace [" & info.Material
            table(6, i) = "Height [" & info.Material
            table(7, i) = "Bbot  [" & info.Material
            table(8, i) = "Btop [" & info.Material
            table(9, i) = "Width [" & info.Material
            table(10, i) = "Fxst/Fb [" & info.Material
            table(11, i) = "WaterForce [" & info.Material
            table(12, i) = "WF_Left [" & info.Material
            table(13, i) = "Ep_Left [" & info.Material
            table(14, i) = "Pp_Left [" & info.Material
            table(15, i) = "Fp_Left [" & info.Material
            table(16, i) = "Fb [" & info.Material
            table(17, i) = "Deep Ex. Dist D [m]"
            table(18, i) = "Global Envelope"

            Dim Mean As Double = 1
            If IsContinuous = False Then Mean = Spacing
            For j As Integer = 0 To Stages
                i = j + 1
                table(0, i) = section.Walls(0).Stages(j).Name
                If IsActive(j) Then
                    table(1, i) = StageResults(j).DemandRatio
                    table(2, i) = StageResults(j).LoadX
                    table(3, i) = StageResults(j).LoadZ
                    If StageResults(j).LoadX >= 0 Then
                        table(4, i) = "> Fa"
                    Else
                        table(4, i) = "< Fa"
                    End If
                    table(5, i) = StageResults(j).DemandLeft
                    table(6, i) = StageResults(j).ResistanceRatioLeft
                    table(7, i) = StageResults(j).DemandRight
                    table(8, i) = StageResults(j).ResistanceRatioRight
                    table(9, i) = StageResults(j).BaseFrictionRatio
                    table(10, i) = StageResults(j).NetVerticalForce
                    table(11, i) = StageResults(j).WaterForce
                    table(12, i) = StageResults(j).ActiveForceRight
                    table(13, i) = StageResults(j).PassiveForceRight
                    table(14, i) = StageResults(j).ActiveForceLeft
                    table(15, i) = StageResults(j).PassiveForceLeft
                    table(16, i) = StageResults(j).BaseFriction
                    table(17, i) = LocalEnvelope
                    table(18, i) = GlobalEnvelope

                Else

                    ' Loops over the full first dimension, so every allocated row of an inactive
                    ' column is filled, including row 0.
                    For p As Integer = 0 To table.GetUpperBound(0)
                        table(p, i) = "Not-Inst"
                    Next

                End If
            Next
        End Sub
        ''' <summary>
        ''' Writes a blank line, a "TABLE index Name" line, the stage upper bound, the full summary
        ''' table, and "END TABLE index". The stage upper bound lets the reader size StageResults
        ''' before it reads the rows.
        ''' </summary>
        Public Sub WriteHeelBlockResultsTable(ByRef index As Integer, ByRef text As String, ByRef version As Double, ByRef separator As String, ByRef section As SummaryTableBuilder.DesignSection)
            Dim ws(,) As String
            GenerateFullSummaryTable(ws, section, section.ProjectInfo)
            text = text & vbCrLf &
                vbTab & "TABLE " & index & " " & Name & vbCrLf
            text = text & IsActive.GetUpperBound(0) & vbCrLf
            text = text & GeometryHelpers.WriteTableStringToString(ws, separator)
            text = text & "END TABLE " & index & vbCrLf
        End Sub


        ''' <summary>
        ''' Consumes one table from WriteHeelBlockResultsTable. It reads the stage upper bound and
        ''' resizes StageResults, skips a line, then reads one line per stage and splits it on tabs
        ''' by column position. A final line is consumed after the rows.
        ''' </summary>
        Public Sub ReadHeelBlockResultsTable(ByRef position As Integer, ByRef line As String, ByRef version As Double, ByRef separator As String, ByRef fileNumber As Integer)
            UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
            UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
            Dim n As Integer
            n = CInt(UnitConversions.GetTextToCharNew(line, position, vbCr))
            ' ResetResults discards any previous results before the stored values are loaded.
            ResetResults(n)
            UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)

            GlobalEnvelope = 0
            LocalEnvelope = 0
            Try
                For i As Integer = 0 To n
                    UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
                    Dim str() As String = line.Split(vbTab)
                    StageResults(i).DemandRatio = CDbl(str(1))
                    StageResults(i).LoadX = CDbl(str(2))
                    StageResults(i).LoadZ = CDbl(str(3))
                    Dim SoilCodeKp As Double = StageResults(i).LoadX
                    Dim SoilCodeKa As Double = 0
                    StageResults(i).DemandLeft = CDbl(str(5))
                    StageResults(i).DemandRight = CDbl(str(6))
                    StageResults(i).DemandRight = CDbl(str(7))
                    StageResults(i).DemandLeft = CDbl(str(8))
                    StageResults(i).BaseFrictionRatio = CDbl(str(9))
                    StageResults(i).NetVerticalForce = CDbl(str(10))
                    StageResults(i).WaterForce = CDbl(str(11))
                    StageResults(i).ActiveForceRight = CDbl(str(12))
                    StageResults(i).ActiveForceLeft = CDbl(str(13))
                    StageResults(i).ActiveForceLeft = CDbl(str(14))
                    StageResults(i).ActiveForceRight = CDbl(str(15))
                    StageResults(i).BaseFriction = CDbl(str(16))
                    ' Every active column carries the same envelope values, so any active row
                    ' gives them. Stages that are not active leave the envelopes at 0.
                    If IsActive(i) Then
                        LocalEnvelope = CDbl(str(17))
                        GlobalEnvelope = CDbl(str(18))
                    End If
                Next
                UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
            Catch ex As Exception
                ' On a parse failure, one more line is read and consumed so the file position
                ' moves past the table.
                n = -1
                UnitConversions.ReadFileLineAndResetN(line, fileNumber, position)
                UnitConversions.GetTextToCharNew(line, position, vbCr)
            End Try
        End Sub

        ''' <summary>
        ''' Scans every stage index, active or not, starting from 0, so negative ratios never lower
        ''' the envelope. GlobalEnvelope is reset to the local value so that SetGlobalEnvelope can
        ''' raise it from there.
        ''' </summary>
        Public Sub SetLocalEnvelope()
            LocalEnvelope = 0
            GlobalEnvelope = 0
            For i As Integer = 0 To IsActive.GetUpperBound(0)
                LocalEnvelope = Math.Max(LocalEnvelope, StageResults(i).DemandRatio)
            Next
            GlobalEnvelope = LocalEnvelope
        End Sub
        ''' <summary>
        ''' Acts only on the array passed in; the instance it is called on is not used.
        ''' </summary>
        Public Sub SetInitialGlobalEnvelopes(ByRef blocks() As HeelBlock)
            For i As Integer = 0 To blocks.GetUpperBound(0)
                blocks(i).GlobalEnvelope = blocks(i).LocalEnvelope
            Next
        End Sub
        ''' <summary>
        ''' Pairs blocks with previous by list index and keeps the larger value. For example, a
        ''' GlobalEnvelope of 0.6 against a previous LocalEnvelope of 0.8 gives 0.8. If previous is
        ''' shorter, the index exception is swallowed and the remaining blocks keep their values.
        ''' </summary>
        Public Shared Sub SetGlobalEnvelope(ByRef blocks As List(Of HeelBlock), ByRef previous As List(Of HeelBlock))
            If blocks.Count = 0 Then Exit Sub
            Try
                For i As Integer = 0 To blocks.Count - 1
                    blocks(i).GlobalEnvelope = Math.Max(blocks(i).GlobalEnvelope, previous(i).LocalEnvelope)
                Next
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Returns the first active stage with the highest DemandRatio, because the strict
        ''' comparison keeps the earlier stage on ties. It returns 0 when no active stage has a
        ''' positive ratio.
        ''' </summary>
        Public Function ReturnCriticalStageNumber() As Integer
            Dim Result As Integer = 0
            Dim Max_Ratio As Double = 0
            For i As Integer = 0 To Me.IsActive.GetUpperBound(0)
                If Me.IsActive(i) Then
                    If Me.StageResults(i).DemandRatio > Max_Ratio Then
                        Result = i
                        Max_Ratio = Me.StageResults(i).DemandRatio
                    End If
                End If
            Next
            Return Result
        End Function
        ''' <summary>
        ''' Resizes IsActive to the section's stage count and clears every flag. A stage becomes
        ''' active when any connected support matching blockIndex is active in it: type 2 supports,
        ''' or type 0 supports with WaleBeamIndexEnd below 0. With no supports, every stage ends up
        ''' inactive, replacing the flags set when the block was added.
        ''' </summary>
        Public Sub SetStageActivations(ByRef section As SummaryTableBuilder.DesignSection, ByRef blockIndex As Integer)
            Dim StageCount As Integer
            StageCount = section.GetNumberOfStages
            If Me.IsActive.GetUpperBound(0) <> StageCount Then ReDim Preserve Me.IsActive(StageCount)
            For i As Integer = 0 To StageCount
                Me.IsActive(i) = False
            Next
            If section.Supports2.Count = 0 Then Exit Sub
            For i As Integer = 0 To section.Supports2.Count - 1
                If section.Supports2(i).Type = 2 And section.Supports2(i).IsConnectedToHeelBlock AndAlso
                        section.Supports2(i).HeelBlockConnectionIndex = blockIndex Then
                    For j As Integer = 0 To StageCount
                        If section.Supports2(i).IsActive(j) = True Then Me.IsActive(j) = True
                    Next
                End If
                If section.Supports2(i).Type = 0 And section.Supports2(i).IsConnectedToHeelBlock AndAlso
                        section.Supports2(i).WaleBeamIndexEnd < 0 AndAlso
                        section.Supports2(i).HeelBlockConnectionIndex = blockIndex Then
                    For j As Integer = 0 To StageCount
                        If section.Supports2(i).IsActive(j) = True Then Me.IsActive(j) = True
                    Next
                End If
            Next
        End Sub
        ''' <summary>
        ''' For each type 0 or type 2 support connected to this block, copies the stage's demand
        ''' ratio into SubgradeReactions and raises StressCheck to at least that value. It also sets
        ''' PallGEO and PultGEO from the resistance. Resistance is converted to the support's
        ''' spacing, then scaled by the support's share of LoadX. For example, TotalDemandRatio 30,
        ''' support spacing 2 and Mean 1 give 60. An axial force of 40 against LoadX 10 scales that
        ''' by 40 / 20, giving 120.
        ''' </summary>
        Public Sub PassToRakerGEO_StressCheck(ByRef section As SummaryTableBuilder.DesignSection, ByRef blockIndex As Integer, ByRef stage As Integer)

            Dim Mean As Double = 1
            If IsContinuous = False Then Mean = Spacing
            If section.Supports2.Count <> 0 Then
                Dim SetVal As Boolean
                For j As Integer = 0 To section.Supports2.Count - 1
                    SetVal = False
                    If section.Supports2(j).Type = 2 And section.Supports2(j).IsConnectedToHeelBlock Then SetVal = True
                    If section.Supports2(j).Type = 0 And section.Supports2(j).IsConnectedToHeelBlock Then SetVal = True
                    If SetVal = False Then GoTo 5019
                    If section.Supports2(j).HeelBlockConnectionIndex <> blockIndex Then GoTo 5019
                    section.Supports2(j).SubgradeReactions(stage) = StageResults(stage).DemandRatio

                    section.Supports2(j).PallGEO(stage) = StageResults(stage).TotalDemandRatio * section.Supports2(j).Spacing / Mean
                    If StageResults(stage).LoadX <> 0 Then section.Supports2(j).PallGEO(stage) *= Math.Abs(section.Supports2(j).AxialForces(stage) / (StageResults(stage).LoadX * section.Supports2(j).Spacing / Mean))

                    section.Supports2(j).StressCheck(stage) = Math.Max(section.Supports2(j).StressCheck(stage), section.Supports2(j).SubgradeReactions(stage))

                    section.Supports2(j).PultGEO(stage) = section.Supports2(j).PallGEO(stage)
5019:
                Next
            End If
        End Sub
        ''' <summary>
        ''' The subgrade reaction of the soil along the line: its segments act as springs in series,
        ''' so 1/k is the sum of each segment's length over its reloading modulus. A segment takes the
        ''' modulus PassRTlineProperties set at its first point (EurI, else EurJ at a change of
        ''' layer), and keeps the previous segment's where neither is set. No modulus gives 0.
        ''' </summary>
        Private Function IntegrateReloadingModulusToSubgradeReaction(ByRef line As SectionGeometry.RtLine) As Double
            Dim flexibility As Double = 0
            Dim Eur As Double = 0
            For i As Integer = 0 To line.np - 1
                If line.EurI(i) > 0 Then
                    Eur = line.EurI(i)
                ElseIf line.EurJ(i) > 0 Then
                    Eur = line.EurJ(i)
                End If
                Dim dl As Double = Math.Sqrt((line.xp(i + 1) - line.xp(i)) ^ 2 + (line.yp(i + 1) - line.yp(i)) ^ 2)
                If Eur > 0 Then flexibility += dl / Eur
            Next
            If flexibility <= 0 Then Return 0
            Return 1 / flexibility
        End Function
        ''' <summary>
        ''' Builds a soil line on the outer side of the block (the side LookLeft points to), running
        ''' from the ground surface down to the base. Its subgrade reaction is multiplied by Height,
        ''' and for a discrete block by Width / Spacing. For example, a reaction of 1000 with Height
        ''' 1.6, Width 1 and Spacing 2 gives 800. Ground at or below the base gives 0.
        ''' </summary>
        Public Function EquivalentPassiveSoilStiffness(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByVal boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef code As SoilCodeDefaults.SoilCodeSet,
                                               ByRef fitted As Boolean, ByRef project As CountryLookup.ProjectModel)
            Dim tU As Double
            Try
                Dim np As Integer = 10
                Dim i, k As Integer
                Dim j, l As Integer
                If LookLeft = False Then
                    i = 0
                    k = 3
                    j = 1
                    l = 2
                Else
                    j = 0
                    l = 3
                    i = 1
                    k = 2
                End If
                ' LookLeft True puts the outer side on the left, at i. Otherwise it is on the
                ' right, at j.
                If LookLeft = True Then  'Check right Soil at Side I
                    Dim Ysurface As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, Points(i).X, section, project)
                    If Ysurface <= (Elevation - Height) Then GoTo 999
                    Dim AroundX1 As Double = Points(i).X - Height / 3.5
                    Dim AroundX2 As Double = Points(i).X - Height * 3.5
                    Dim AroundY1 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX1, section, project)
                    Dim AroundY2 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX2, section, project)
                    Dim Fricion As Double = Math.Round(Math.Atan(Math.Abs(Points(i).X - Points(k).X) / (Points(i).Y - Points(k).Y)), 4)
                    Dim RTlineP As SectionGeometry.RtLine
                    RTlineP.np = np
                    WallStressCalculator.Redim_RT_Line(RTlineP, 0, False)
                    Dim P5_lowerDP As GraphDrawing2.DataPoint
                    Dim P6_UpperDP As GraphDrawing2.DataPoint

                    P6_UpperDP.X = Points(i).X
                    P5_lowerDP.X = P6_UpperDP.X
                    ' Unlike CalculateStageReactions, the line starts at the ground surface
                    ' itself, even when the ground is above the block top.
                    P5_lowerDP.Y = Ysurface
                    P6_UpperDP.Y = Elevation - Height
                    RTlineSetPoints(RTlineP, P5_lowerDP, P6_UpperDP, 1, 0)
                    PassRTlineProperties(RTlineP, stage, boring, soils, code, section.ProjectInfo.UnitSystem, section, fitted, project)
                    tU = IntegrateReloadingModulusToSubgradeReaction(RTlineP)
999:
                Else
                    Dim Ysurface As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, Points(j).X, section, project)
                    If Ysurface <= (Elevation - Height) Then GoTo 1000
                    Dim AroundX1 As Double = Points(j).X + Height / 3.5
                    Dim AroundX2 As Double = Points(j).X + Height * 3.5
                    Dim AroundY1 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX1, section, project)
                    Dim AroundY2 As Double = SurfaceCalculations.Y_SurfaceGeneral(stage, AroundX2, section, project)
                    Dim Fricion As Double = Math.Round(Math.Atan(Math.Abs(Points(j).X - Points(l).X) / (Points(j).Y - Points(l).Y)), 4)
                    Dim RTlineR As SectionGeometry.RtLine
                    RTlineR.np = np
                    WallStressCalculator.Redim_RT_Line(RTlineR, 0, False)
                    Dim P5_lowerDP As GraphDrawing2.DataPoint
                    Dim P6_UpperDP As GraphDrawing2.DataPoint

                    P6_UpperDP.X = Points(j).X
                    P5_lowerDP.X = P6_UpperDP.X
                    P5_lowerDP.Y = Ysurface
                    P6_UpperDP.Y = Elevation - Height
                    RTlineSetPoints(RTlineR, P5_lowerDP, P6_UpperDP, -1, 0)
                    PassRTlineProperties(RTlineR, stage, boring, soils, code, section.ProjectInfo.UnitSystem, section, fitted, project)
                    tU = IntegrateReloadingModulusToSubgradeReaction(RTlineR)

1000:

                End If
                ' A discrete block spreads its stiffness over the spacing by the ratio Width /
                ' Spacing.
                Dim HElev As Double = 1
                If IsContinuous = False Then
                    HElev = Me.Width / Me.Spacing
                End If
                tU = tU * Me.Height * HElev
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "EquivalentPassiveSoilStiffness")
            End Try
            Return tU

        End Function
        ''' <summary>
        ''' Clears the list, and for versions below 2.5 reads nothing. Otherwise it skips the
        ''' content header, reads the upper index n, creates and fills n + 1 blocks with FromString,
        ''' and skips the end marker. An n of -1 gives an empty list.
        ''' </summary>
        Public Shared Sub HeelBlocksFromString(ByRef text As String, ByRef position As Integer, ByRef version As Double, ByRef blocks As List(Of HeelBlock), ByRef separator As String)
            blocks.Clear()
            If version < 2.5 Then Exit Sub
            UnitConversions.GetTextToCharNew(text, position, vbCr)
            Dim n As Integer
            n = CInt(UnitConversions.GetTextToCharNew(text, position, vbCr))
            Dim i As Integer
            If n >= 0 Then
                For i = 0 To n
                    blocks.Add(New HeelBlock)
                    blocks(i).FromString(text, version, separator, position)

                Next
            End If
            UnitConversions.GetTextToCharNew(text, position, vbCr)
        End Sub
        ''' <summary>
        ''' Writes the content header, the upper index (for example, 1 for two blocks), one ToString
        ''' record per block, and "END-CONTENT:". Versions below 2.5 write nothing, matching
        ''' HeelBlocksFromString.
        ''' </summary>
        Public Shared Function HeelBlocksToString(ByRef version As Double, ByRef blocks As List(Of HeelBlock), ByRef separator As String) As String
            Dim s As String = ""
            If version < 2.5 Then Return ""
            s = s & vbCrLf & vbTab & "CONTENT: HeelBlocks" & vbCrLf
            Dim n As Integer
            n = blocks.Count - 1
            s = s & n & vbCrLf
            If n >= 0 Then
                For i As Integer = 0 To n
                    s = s & blocks(i).ToString(version, separator)
                Next
            End If
            s = s & "END-CONTENT:" & vbCrLf

            Return s
        End Function
        ''' <summary>
        ''' Wraps the blocks in one element carrying listId. Each block receives its 0-based
        ''' position as its ID, converted to a string for WriteToXML.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef blocks As List(Of HeelBlock), ByRef elementName As String, ByRef listId As String)
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("ID", listId)
            Dim ID As Integer = -1
            For Each xyz As HeelBlock In blocks
                ID += 1
                xyz.WriteToXML(writer, ID)
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Element names are short forms that ReadXML matches: Z is Elevation, X is PositionX, S is
        ''' Spacing and DFRP is DesignFrictionRatio. CStr formats numbers with the current culture,
        ''' so reading back relies on the same culture through CDbl.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DeepEx.cp")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Btop", CStr(Btop))
            w.WriteElementString("Bbot", CStr(Bbot))
            w.WriteElementString("Height", CStr(Height))
            w.WriteElementString("LookLeft", CStr(LookLeft))
            w.WriteElementString("Z", CStr(Elevation))
            w.WriteElementString("X", CStr(PositionX))
            w.WriteElementString("IsContinuous", CStr(IsContinuous))
            w.WriteElementString("S", CStr(Spacing))
            w.WriteElementString("Width", CStr(Width))
            w.WriteElementString("PassiveHeffect", CStr(PassiveHeffect))
            w.WriteElementString("ConcIndex", CStr(ConcIndex))
            w.WriteElementString("DFRP", CStr(DesignFrictionRatio))
            w.WriteElementString("Cadh", CStr(Cadh))
            XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "s")
            w.WriteElementString("TAG", TAG)
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Only "DeepEx.cp" nodes become blocks, in document order; other nodes are ignored. Each
        ''' block starts from the parameterless constructor.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef blocks As List(Of HeelBlock))
            blocks.Clear()
            For Each x As Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case "DeepEx.cp"
                        Dim tmp As New HeelBlock
                        tmp.ReadXML(x.ChildNodes)
                        blocks.Add(tmp)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Unknown elements are ignored, and missing ones leave the field at its default. Unlike
        ''' FromString, this method does not call ResetPoints, so Points stay as they were until
        ''' ResetPoints runs.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each x As Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText
                    Case "Btop"
                        Btop = CDbl(x.InnerText)
                    Case "Bbot"
                        Bbot = CDbl(x.InnerText)
                    Case "Height"
                        Height = CDbl(x.InnerText)
                    Case "LookLeft"
                        LookLeft = CBool(x.InnerText)
                    Case "Z"
                        Elevation = CDbl(x.InnerText)
                    Case "X"
                        PositionX = CDbl(x.InnerText)
                    Case "IsContinuous"
                        IsContinuous = CBool(x.InnerText)
                    Case "S"
                        Spacing = CDbl(x.InnerText)
                    Case "Width"
                        Width = CDbl(x.InnerText)
                    Case "PassiveHeffect"
                        PassiveHeffect = CDbl(x.InnerText)
                    Case "ConcIndex"
                        ConcIndex = CInt(x.InnerText)
                    Case "DFRP"
                        DesignFrictionRatio = CDbl(x.InnerText)
                    Case "Cadh"
                        Cadh = CDbl(x.InnerText)
                    Case "IsActive"
                        XmlStore.ReadBooleanArrayFromXML(x, IsActive)
                    Case "TAG"
                        TAG = x.InnerText

                End Select

            Next
        End Sub
    End Class
End Module
