Partial Module FlowBoundaryHelpers
    ''' <summary>
    ''' Returns a water unit weight or density chosen by Mode and the project's unit system. For
    ''' UnitSystem 1 it is a fixed constant: 1737 when Mode is 1 and 9805 otherwise. For any other
    ''' system it picks a base figure by Mode (0 gives 62.428, 1 gives 1.94, 2 gives 1000), then
    ''' scales it with DetermineUnitConvertorDensity(2, UnitSystem) unless the system is 2. Example:
    ''' UnitSystem 2 with Mode 1 returns 1.94 unchanged. Neither ByRef argument is modified.
    ''' </summary>
    Public Function WaterSetDensity(ByRef Mode As Integer, ByRef UnitsInfo As ProjectInfoHelper.ProjectInfo2) As Double
        'Returns water density in current units
        If UnitsInfo.UnitSystem = 1 Then
            If Mode = 1 Then
                Return 1737
            Else
                Return 9805 'N/m3
            End If
        Else
            ' The Mode 0 value is set before the Select Case so that a Mode outside 0 to 2 still
            ' gets a density instead of zero.
            Dim Density As Double = 62.428 'lb/cf
            Select Case Mode
                Case 0 : Density = 62.428 'lb/cf
                Case 1 : Density = 1.94 'slugs
                Case 2 : Density = 1000
            End Select
            ' The Select Case figures are converted from system 2, so every other system scales
            ' them. Example: UnitSystem 3 with Mode 0 returns 62.428 multiplied by
            ' DetermineUnitConvertorDensity(2, 3).
            If UnitsInfo.UnitSystem <> 2 Then
                Density = Density * UnitConversions.DetermineUnitConvertorDensity(2, UnitsInfo.UnitSystem)
            End If
            Return Density
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the default groundwater settings and resets the water data of each numbered stage.
    ''' WaterPressures is ByRef, so the caller's variable receives the new FlowSettings rather than
    ''' keeping the old one.
    ''' </summary>
    Public Sub ResetWater(ByRef WaterPressures As FlowSettings, ByRef ProjSettings As SummaryTableBuilder.DesignSection, ByRef UnitsInfo As ProjectInfoHelper.ProjectInfo2)

        WaterPressures = New FlowSettings
        WaterPressures.X = 8
        WaterPressures.Y = 8
        WaterPressures.Height = 1737
        WaterPressures.Vary = False
        Dim UnitConv As UnitConversions.UnitConversion
        ' The converter maps from MaterialTable(0) to the entry for the project's unit system, so
        ' UnitSystem must be at least 1 and within MaterialTable. The fixed defaults set above
        ' then go through ModifyUnits_GroundWater with this converter.
        UnitConv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(UnitsInfo.UnitSystem - 1))
        ModifyUnits_GroundWater(WaterPressures, UnitConv, True, ProjSettings)

        With ProjSettings
            Dim i As Integer
            ' Stages run from 1 to Nstages, so stage 0 keeps whatever water data it had. Each
            ' numbered stage gets a fresh, empty CustomSurface.
            For i = 1 To .Nstages
                .Stages(i).WaterData.Z = 381
                .Stages(i).WaterData.Mode = 0
                .Stages(i).WaterData.Type = 1
                .Stages(i).WaterData.CustomSurface = New SurfaceLineModule.SurfaceLine
                .Stages(i).WaterData.ConstantHead = 1
                .Stages(i).WaterData.UsePorePressureLines = True
                .Stages(i).WaterData.UpdatePressures = False
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes one GroundWater6 element whose Parent attribute holds ParentTag, with one child
    ''' element per setting. ReadGroundWaterXML reads back the same child names. Numeric and Boolean
    ''' members are turned into text by implicit conversion, so the written text follows the current
    ''' culture.
    ''' </summary>
    Public Sub WriteGroundWaterToXML(ByRef oXMLout As System.Xml.XmlWriter, ByRef WaterConditions As FlowSettings, ByRef ParentTag As String)
        Dim sTagName As String = "GroundWater6"
        oXMLout.WriteStartElement(sTagName)
        oXMLout.WriteAttributeString("Parent", ParentTag)
        'Handles waterConditions, FlowNetSetting & GrdWaterElev variables
        oXMLout.WriteElementString("xRange", WaterConditions.X)
        oXMLout.WriteElementString("yRange", WaterConditions.Y)
        oXMLout.WriteElementString("surgeMagnitude", WaterConditions.Height)
        ' X is written a second time under xOrigin, so xRange and xOrigin always carry the same
        ' value in the output.
        oXMLout.WriteElementString("xOrigin", WaterConditions.X)
        oXMLout.WriteElementString("isFixed", WaterConditions.IsFixed)
        oXMLout.WriteElementString("isLoaded", WaterConditions.IsLoaded)
        oXMLout.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Assigns fields from child nodes matched by local name. Nodes with any other name are
    ''' skipped, and fields with no matching node keep their current values. CDbl and CBool parse
    ''' with the current culture and throw on text they cannot convert; nothing here catches that.
    ''' </summary>
    Public Sub ReadGroundWaterXML(ByRef oNodes As System.Xml.XmlNodeList, ByRef WaterPressures As FlowSettings)
        For Each oNode As System.Xml.XmlNode In oNodes
            Select Case oNode.LocalName
                Case "xRange"
                    WaterPressures.X = CDbl(oNode.InnerText)
                Case "yRange"
                    WaterPressures.Y = CDbl(oNode.InnerText)
                Case "surgeMagnitude"
                    WaterPressures.Height = CDbl(oNode.InnerText)
                ' Both xRange and xOrigin set X, so whichever of the two comes later in oNodes
                ' decides the final value.
                Case "xOrigin"
                    WaterPressures.X = CDbl(oNode.InnerText)
                Case "isFixed"
                    WaterPressures.IsFixed = CBool(oNode.InnerText)
                Case "isLoaded"
                    WaterPressures.IsLoaded = CBool(oNode.InnerText)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The upper end of the range is clamped to GetNumberOfStages(), but StartStage is not clamped,
    ''' so it must be a valid stage index. A StartStage above the clamped end makes the loop run
    ''' zero times. Example: stages 2 to 10 on a section with 5 stages update stages 2 to 5.
    ''' </summary>
    Public Sub Set_GroundWaterEL(ByRef Value As Double, ByVal StartStage As Integer, ByVal EndingStage As Integer, ByRef ThisObjects As SummaryTableBuilder.DesignSection)
        'The designated stages elevations is set at given value
        Dim n As Integer
        For n = StartStage To Math.Min(EndingStage, ThisObjects.GetNumberOfStages())
            ThisObjects.Stages(n).WaterData.Z = Value
            ThisObjects.Stages(n).WaterData.PrimaryValue = Value
            ' The flooding adjustment runs only for a flat water level. Stages that follow a
            ' custom water line keep Value exactly as set.
            If Not ThisObjects.Stages(n).WaterData.UseWaterLine Then
                AdjustWaterElevationsForFlooding(ThisObjects.Stages(n), ThisObjects.Stages(n).WaterData)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the surface-driven update of the overload below to stages StartStage through
    ''' EndingStage of wall SectionIndex. Unlike the value overload, this range is not clamped, so
    ''' every index in it must exist in that wall's Stages.
    ''' </summary>
    Public Sub Set_GroundWaterEL(ByRef WaterPressures As FlowSettings, ByVal StartStage As Integer, ByVal EndingStage As Integer, ByRef ThisObjects As SummaryTableBuilder.DesignSection, ByRef SectionIndex As Integer)
        'The designated stages elevations is set at given value
        Dim n As Integer
        For n = StartStage To EndingStage
            Call Set_GroundWaterEL(ThisObjects.Walls(SectionIndex).Stages(n).WaterData, n, ThisObjects.Walls(SectionIndex).Stages(n), WaterPressures)
        Next
    End Sub
    ''' <summary>
    ''' Lowers the stage's water elevations against the ground surface on the driving side.
    ''' DrivingSideBasic decides the side: zero or negative means the right surface, positive means
    ''' the left. The Type 0 and Type 1 blocks are tested in turn, and any other Type goes straight
    ''' to the flooding adjustment at the end. That adjustment always sees the values after
    ''' clamping.
    ''' </summary>
    Public Sub Set_GroundWaterEL(ByRef WaterConditions As AnalysisOptions, ByRef StageNumber As Integer, ByRef Section As StageListHelpers.StageSettings, ByRef WaterPressures As FlowSettings)
        Dim cDrivingSide As Integer = SoilSpringSetup.DrivingSideBasic(Section)
        'For trigaging equaklity assumed that the ground elevation of the slice is set by right side.
        If WaterConditions.Type = 0 Then 'Pore pressure change
            If cDrivingSide <= 0 Then 'Right side
                ' For Type 0 on the right, PrimaryValue becomes the lowest of all right surface Y
                ' values and Z. Example: surface Y values 10, 8 and 12 with Z = 9 give
                ' PrimaryValue 8. Element 0 is read directly, so the surface must hold at least
                ' one point.
                Dim iMinElevation As Integer = Section.RightSurface.GetUpperBound(0)
                'stores the oroginal ground elevation
                WaterConditions.PrimaryValue = Section.RightSurface(0).Y
                For i As Integer = 0 To iMinElevation
                    WaterConditions.PrimaryValue = Math.Min(WaterConditions.PrimaryValue, Section.RightSurface(i).Y)
                    WaterConditions.PrimaryValue = Math.Min(WaterConditions.PrimaryValue, WaterConditions.Z)
                Next i
            Else 'Left side
                ' Type 0 on the left mirrors the right branch but writes Z instead, taking the
                ' lowest of the left surface Y values and PrimaryValue.
                Dim iMinElevation As Integer = Section.LeftSurface.GetUpperBound(0)
                WaterConditions.Z = Section.LeftSurface(0).Y
                For i As Integer = 0 To iMinElevation
                    WaterConditions.Z = Math.Min(WaterConditions.Z, Section.LeftSurface(i).Y)
                    WaterConditions.Z = Math.Min(WaterConditions.PrimaryValue, WaterConditions.Z)
                Next i
            End If
        End If
        If WaterConditions.Type = 1 Then 'Ground Water change
            If cDrivingSide <= 0 Then 'Right side
                ' For Type 1 on the right, PrimaryValue starts at Z. It is then lowered to each
                ' surface point minus SecondaryValue, using the last point instead when that one
                ' is lower. Example: Z = 20, Y values 15, 12 and 14, and SecondaryValue 2 give
                ' candidates 12, 10 and 12, so PrimaryValue becomes 10. An empty surface leaves
                ' PrimaryValue at Z.
                Dim iMinElevation As Integer = Section.RightSurface.GetUpperBound(0)
                WaterConditions.PrimaryValue = WaterConditions.Z
                If WaterPressures.IsFixed Then
                    WaterConditions.Z = WaterConditions.Z
                    WaterConditions.PrimaryValue = WaterConditions.Z
                End If
                For i As Integer = 0 To iMinElevation
                    WaterConditions.PrimaryValue = Math.Min(WaterConditions.PrimaryValue, Math.Min(Section.RightSurface(i).Y, Section.RightSurface(Section.RightSurface.GetUpperBound(0)).Y) - WaterConditions.SecondaryValue)
                Next
                ' With IsFixed set, Z follows the lowered PrimaryValue so both end up equal;
                ' otherwise Z keeps its earlier value.
                If WaterPressures.IsFixed Then
                    WaterConditions.Z = WaterConditions.PrimaryValue
                End If
            Else 'Left side
                ' Type 1 on the left is the mirror image: Z starts from PrimaryValue and is
                ' lowered against the left surface minus SecondaryValue. With IsFixed set,
                ' PrimaryValue is then set to the result.
                Dim iMinElevation As Integer = Section.LeftSurface.GetUpperBound(0)
                WaterConditions.Z = WaterConditions.PrimaryValue
                If WaterPressures.IsFixed Then
                    WaterConditions.Z = WaterConditions.Z
                    WaterConditions.PrimaryValue = WaterConditions.Z
                End If
                For i As Integer = 0 To iMinElevation
                    WaterConditions.Z = Math.Min(WaterConditions.Z, Math.Min(Section.LeftSurface(i).Y, Section.LeftSurface(Section.LeftSurface.GetUpperBound(0)).Y) - WaterConditions.SecondaryValue)
                Next
                If WaterPressures.IsFixed Then
                    WaterConditions.PrimaryValue = WaterConditions.Z
                End If
            End If
        End If
        If Not WaterConditions.UseWaterLine Then
            AdjustWaterElevationsForFlooding(Section, WaterConditions)
        End If
    End Sub
    ''' <summary>
    ''' Copies Height, Vary, X and Y. Any exception is swallowed, so a failure part way through
    ''' leaves CopyTo holding only the members assigned before it.
    ''' </summary>
    Public Sub CopyWater(ByRef CopyFrom As FlowSettings, ByRef CopyTo As FlowSettings, ByVal TranslateX As Boolean, ByVal TranslateY As Boolean)
        Try
            CopyTo.Height = CopyFrom.Height
            CopyTo.Vary = CopyFrom.Vary
            CopyTo.X = CopyFrom.X
            CopyTo.Y = CopyFrom.Y
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Target stages beyond the source's count take the source's last stage. Example: a 3-stage
    ''' source and a 5-stage target copy source stages 1, 2, 3, 3 and 3 into target stages 1 to 5. A
    ''' source with no numbered stages supplies its stage 0, and the target's stage 0 is never
    ''' written.
    ''' </summary>
    Public Sub CopyWaterStageStatus(ByRef CopyFrom As SummaryTableBuilder.DesignSection, ByRef CopyTo As SummaryTableBuilder.DesignSection)
        'Copies the control variables from a selected stage to all stages on copyto
        Dim n As Integer
        Dim copyFromNumber As Integer
        copyFromNumber = CopyFrom.GetNumberOfStages()
        For i As Integer = 1 To CopyTo.GetNumberOfStages()
            n = Math.Min(i, copyFromNumber)
            CopyFrom.Stages(n).WaterData.CopyTo(CopyTo.Stages(i).WaterData, True, True)
        Next i
    End Sub
    ''' <summary>
    ''' Returns the water elevation at XCoord: Z for a flat level, or the CustomSurface height when
    ''' UseWaterLine is set. If the surface lookup throws, the exception is swallowed and Z is
    ''' returned, because Y_water was set to Z first.
    ''' </summary>
    Public Function Y_water(ByVal StageNumber As Integer, ByRef WaterCondition As AnalysisOptions, ByVal XCoord As Double, ByVal Ref As Double) As Double
        'Used for ground water adjustment
        Y_water = WaterCondition.Z
        Try
            If WaterCondition.UseWaterLine Then
                Y_water = WaterCondition.CustomSurface.Y_Surface(XCoord)
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Gives the same result as the overload above: Z, or the custom surface height at XCoord,
    ''' falling back to Z on any exception.
    ''' </summary>
    Public Function Y_water(ByVal StageNumber As Integer, ByRef WaterCondition As AnalysisOptions, ByVal XCoord As Double) As Double
        'Used for ground water adjustment
        Y_water = WaterCondition.Z
        Try
            If WaterCondition.UseWaterLine Then
                Y_water = WaterCondition.CustomSurface.Y_Surface(XCoord)
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' This stage-free form performs the same lookup with the same fallback to Z.
    ''' </summary>
    Public Function Y_water(ByRef WaterCondition As AnalysisOptions, ByVal XCoord As Double) As Double
        Y_water = WaterCondition.Z
        Try
            If WaterCondition.UseWaterLine Then
                Y_water = WaterCondition.CustomSurface.Y_Surface(XCoord)
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Draws the water level for one stage. A custom water line is drawn by its own Draw routine,
    ''' which ends the call. Otherwise a horizontal line at Z spans the graph, or StartPoint to
    ''' EndPoint when IsZooming, with two water marks and optional labels. When WaterVisible is set,
    ''' the colours take Transparency as their alpha.
    ''' </summary>
    Public Sub DrawGroundWaterTable(ByRef g As Graphics, ByVal WaterCondition As AnalysisOptions, ByVal SectionStage As StageListHelpers.StageSettings, ByVal Width As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef gc As GraphDrawing2.GraphSettings, ByVal UnitsInfo As ProjectInfoHelper.ProjectInfo2, ByRef IsZooming As Boolean, ByRef StartPoint As Double, ByRef EndPoint As Double, ByRef WaterVisible As Boolean, ByRef Transparency As Integer, ByRef grFontLabelWater As System.Drawing.Font)
        'DRAWS FOLLOWING:
        'NEW WATER Design Section
        Dim n, Y1, Y2, X1, X2, AddD As Integer, WaterSurPen As New System.Drawing.Pen(System.Drawing.Color.DimGray), msgWaterBrush As New System.Drawing.SolidBrush(System.Drawing.Color.LightBlue), WaterTableBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Blue), scX As Double, scY As Double, txt As String, XLoc As Integer
        Dim Xmin, Ymin As Double
        scX = gc.XScale
        scY = gc.YScale
        If WaterVisible Then

            WaterSurPen.Color = System.Drawing.Color.FromArgb(Transparency, WaterSurPen.Color.R, WaterSurPen.Color.G, WaterSurPen.Color.B)
            msgWaterBrush.Color = System.Drawing.Color.FromArgb(Transparency, msgWaterBrush.Color.R, msgWaterBrush.Color.G, msgWaterBrush.Color.B)
        End If
        Try
            ''THE WATERSURFACE IS DEFINED APPLY THE CODE ABOVE NO NEED TO DRWA ANYTHING ELSE
            If WaterCondition.UseWaterLine Then
                WaterCondition.CustomSurface.Draw(g, X, Y, UnitsInfo, CountryLookup.DesignSections(0).BearingLayers(0), gc, UnitConversions.TitleFont)
                Exit Sub

            End If
        Catch ex As Exception

        End Try

        ' A reversed X axis measures from gc.Xmax with a negative sign, giving screen X = X +
        ' (value - Xmin) * n * scX. Example with X = 50, scX = 2 and value 10: a normal axis with
        ' Xmin 0 gives 70, and a reversed axis with Xmax 100 gives 50 + 90 * 2 = 230.
        If gc.ReverseXAxis = False Then
            n = 1
            Xmin = gc.Xmin
        Else
            n = -1
            Xmin = gc.Xmax
        End If
        ' DrawCurve flips the vertical direction the same way, measuring from gc.Ymax with AddD =
        ' -1.
        If gc.DrawCurve = False Then
            AddD = 1
            Ymin = gc.Ymin
        Else
            AddD = -1
            Ymin = gc.Ymax
        End If
        WaterSurPen.Width = 0
        'When IsZooming is true it uses the curved highlighted values
        X1 = CInt(X + (gc.Xmin - Xmin) * n * scX)
        If IsZooming Then X1 = CInt(X + (StartPoint - Xmin) * n * scX)
        Y1 = CInt(Y + (WaterCondition.Z - Ymin) * AddD * scY)
        Y2 = Y1
        X2 = CInt(X + (gc.Xmax - Xmin) * n * scX)
        If IsZooming Then X2 = CInt(X + (EndPoint - Xmin) * n * scX)

        ' Resetting the pen to Blue discards the alpha applied to the grey pen above, so the alpha
        ' is applied again here to all three colours.
        WaterSurPen.Color = System.Drawing.Color.Blue
        If WaterVisible Then
            WaterSurPen.Color = System.Drawing.Color.FromArgb(Transparency, WaterSurPen.Color.R, WaterSurPen.Color.G, WaterSurPen.Color.B)
            msgWaterBrush.Color = System.Drawing.Color.FromArgb(Transparency, msgWaterBrush.Color.R, msgWaterBrush.Color.G, msgWaterBrush.Color.B)
            WaterTableBrush.Color = System.Drawing.Color.FromArgb(Transparency, WaterTableBrush.Color.R, WaterTableBrush.Color.G, WaterTableBrush.Color.B)
        End If
        'Draws the single water at rest
        If WaterCondition.Z <= UnitsInfo.Top And WaterCondition.Z >= UnitsInfo.Bottom Then
            If SectionStage.DrawWaterDashedLine Then WaterSurPen.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawLine(WaterSurPen, X1, Y1, X2, Y2)
            ' The two marks sit at 1/15 and 3/15 of the line length from X1. With ShowSupportIcons
            ' set, each mark gets a label 42 pixels to its right and 21 pixels above the line. The
            ' label is Z rounded to one decimal, followed by the UnitsInfo.Panel text.
            XLoc = CInt(X1 + (X2 - X1) / 15)
            Call DrawWaterMark(g, XLoc, CInt((Y1 + Y2) / 11), WaterVisible, Transparency)
            If UnitConversions.ShowSupportIcons Then
                txt = System.Math.Round(WaterCondition.Z, 1) & " " & UnitsInfo.Panel
                g.DrawString(txt, grFontLabelWater, WaterTableBrush, XLoc + 42, Y1 - 21)
            End If
            XLoc = CInt(X1 + (X2 - X1) * 3 / 15)
            Call DrawWaterMark(g, XLoc, CInt((Y1 + Y2) / 11), WaterVisible, Transparency)
            If UnitConversions.ShowSupportIcons Then
                txt = System.Math.Round(WaterCondition.Z, 1) & " " & UnitsInfo.Panel
                g.DrawString(txt, grFontLabelWater, WaterTableBrush, XLoc + 42, Y1 - 21)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Draws a fixed-size water symbol at (X, Y): a filled inverted triangle whose tip sits LowG
    ''' pixels above Y, with three shorter horizontal strokes below Y. Example with X = 100 and Y =
    ''' 50: the triangle spans X 96 to 104 at Y 42 with its tip at (100, 46), and the strokes lie at
    ''' Y 54, 57 and 60. The pen, brush and path created here are disposed before the method
    ''' returns.
    ''' </summary>
    Public Sub DrawWaterMark(ByRef g As Graphics, ByVal X As Integer, ByVal Y As Integer, ByRef WaterVisible As Boolean, ByRef Transparency As Integer)
        Dim X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer, WaterSurPen As New System.Drawing.Pen(System.Drawing.Color.Blue), msgWaterBrush As New System.Drawing.SolidBrush(System.Drawing.Color.LightBlue)
        Dim i As Integer, LowG As Integer = 4
        Dim gArrow As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        If WaterVisible Then
            WaterSurPen.Color = System.Drawing.Color.FromArgb(Transparency, WaterSurPen.Color.R, WaterSurPen.Color.G, WaterSurPen.Color.B)
            msgWaterBrush.Color = System.Drawing.Color.FromArgb(Transparency, msgWaterBrush.Color.R, msgWaterBrush.Color.G, msgWaterBrush.Color.B)
        End If

        Dim LG2 As Integer = 42  'LG2 & LG are used to draw the message box length
        X1 = CInt(X - LG2 / 11)
        X2 = CInt(X + LG2 / 11)
        Y1 = CInt(Y - LG2 / 11 - LowG)
        Y2 = Y - LowG

        gArrow.Reset()
        gArrow.AddLine(X, Y2, X1, Y1)
        gArrow.AddLine(X1, Y1, X2, Y1)
        gArrow.AddLine(X, Y2, X1, Y1)

        g.FillPath(msgWaterBrush, gArrow)
        g.DrawPath(WaterSurPen, gArrow)

        ' Each stroke is inset 3 pixels per side more than the one above it.
        For i = 0 To 2
            Y1 = CInt(Y + LowG + 3 * i)
            X1 = CInt(X - LG2 / 11 + 3 * i)
            X2 = CInt(X + LG2 / 11 - 3 * i)
            g.DrawLine(WaterSurPen, X1, Y1, X2, Y1)
        Next i
        WaterSurPen.Dispose() : msgWaterBrush.Dispose() : gArrow.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same water symbol at a size set by LG2: the half-width is LG2 / 11 and the tip
    ''' offset LowG is LG2 / 60. Example: LG2 = 120 gives a half-width of 11 pixels and LowG = 2.
    ''' Transparency is written into the caller's own pen and brush, and only the path is disposed
    ''' here. The caller therefore keeps ownership of the pen and brush, and sees their changed
    ''' colours afterwards.
    ''' </summary>
    Public Sub DrawWaterMark(ByRef g As Graphics, ByVal X As Integer, ByVal Y As Integer, ByRef WaterVisible As Boolean, ByRef Transparency As Integer, ByVal WaterSurPen As System.Drawing.Pen, ByVal msgWaterBrush As System.Drawing.SolidBrush, ByRef LG2 As Integer)
        Dim X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer
        Dim i As Integer, LowG As Integer = CInt(LG2 / 60) 'LowG is the distance from origin of Wwater line and inverted triangle
        Dim gArrow As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        If WaterVisible Then
            WaterSurPen.Color = System.Drawing.Color.FromArgb(Transparency, WaterSurPen.Color.R, WaterSurPen.Color.G, WaterSurPen.Color.B)
            msgWaterBrush.Color = System.Drawing.Color.FromArgb(Transparency, msgWaterBrush.Color.R, msgWaterBrush.Color.G, msgWaterBrush.Color.B)
        End If
        X1 = CInt(X - LG2 / 11)
        X2 = CInt(X + LG2 / 11)
        Y1 = CInt(Y - LG2 / 11 - LowG)
        Y2 = Y - LowG
        ' The top edge of the triangle is also drawn as a separate line before the path is filled
        ' and outlined.
        g.DrawLine(WaterSurPen, X1, Y1, X2, Y1)
        gArrow.Reset()
        gArrow.AddLine(X, Y2, X1, Y1)
        gArrow.AddLine(X1, Y1, X2, Y1)
        gArrow.AddLine(X, Y2, X1, Y1)

        g.FillPath(msgWaterBrush, gArrow)
        g.DrawPath(WaterSurPen, gArrow)
        'Draws the three auxilary dashed lines below the point
        For i = 0 To 2
            Y1 = CInt(Y + LowG + 3 * i)
            X1 = CInt(X - LG2 / 11 + 3 * i)
            X2 = CInt(X + LG2 / 11 - 3 * i)
            g.DrawLine(WaterSurPen, X1, Y1, X2, Y1)
        Next i
        gArrow.Dispose()
    End Sub
    ''' <summary>
    ''' Draws each node of Grid as a small cross with a text label. Active nodes get a red cross and
    ''' a label showing the quantity chosen by the flags below. Inactive nodes get a grey cross and
    ''' a green label.
    ''' </summary>
    Public Sub DrawGroundWaterGrid(ByRef g As System.Drawing.Graphics, ByRef Grid(,) As FlowNode, ByRef gc As GraphDrawing2.GraphSettings, ByVal UnitsInfo As ProjectInfoHelper.ProjectInfo2, ByVal X As Integer, ByVal Y As Integer)
        'Draws the ground water pressure grid as small grids

        Dim i, j, k, n, iX, iY As Integer, WaterEditBoxPen As New System.Drawing.Pen(System.Drawing.Color.OrangeRed), WaterEditBoxBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Red), scX As Double, scY As Double, n1 As Integer, Width As Double
        scX = gc.XScale
        scY = gc.YScale
        Dim Xmin As Double
        Dim FontLabel As System.Drawing.Font, WaterPlanePen As Drawing.Pen, txt As String, ColorNum As Integer = -1
        FontLabel = New System.Drawing.Font("Tahoma", CSng(6), System.Drawing.FontStyle.Regular)
        WaterPlanePen = New System.Drawing.Pen(System.Drawing.Color.DarkRed)
        WaterPlanePen.Width = 1

        'Displays type of grid info that is available
        'When ver>1.1 there is enough room on screen to display ti mutiple grid data (;) on same grid
        If UnitConversions.MemberFlags(22) Then ColorNum = 0
        ' The flags are tested in order and a later true flag overrides an earlier one, so flag 28
        ' wins over all the others. ColorNum 0 to 4 shows Cross, H, Normal, Shear or Alpha
        ' respectively.
        If UnitConversions.MemberFlags(23) Then ColorNum = 1
        If UnitConversions.MemberFlags(26) Then ColorNum = 2 'Slip Thickness (t)
        If UnitConversions.MemberFlags(27) Then ColorNum = 3 'Y Elev
        If UnitConversions.MemberFlags(28) Then ColorNum = 4 'Height of Water - Basline

        ' Flag 25 is only a fallback: it selects the H display when none of the other flags is
        ' set.
        If ColorNum = -1 Then
            If UnitConversions.MemberFlags(25) Then
                ColorNum = 1
            End If
        End If
        If gc.ReverseXAxis = False Then
            n = 1
            Xmin = gc.Xmin
        Else
            n = -1
            Xmin = gc.Xmax
        End If
        WaterEditBoxPen.Width = 0
        For i = 0 To Grid.GetUpperBound(0)
            For j = 0 To Grid.GetUpperBound(1)
                ' X is mapped as in DrawGroundWaterTable, honouring ReverseXAxis. Y is always Y +
                ' (gc.Ymax - node Y) * scY, so the grid does not follow DrawCurve.
                iX = CInt(X + (Grid(i, j).X - Xmin) * n * scX)
                iY = CInt(Y + (gc.Ymax - Grid(i, j).Y) * scY)
                If Grid(i, j).IsActive Then
                    WaterEditBoxPen.Color = System.Drawing.Color.Red
                Else
                    WaterEditBoxPen.Color = System.Drawing.Color.Gray
                End If
                g.DrawLine(WaterEditBoxPen, iX - 2, iY - 2, iX + 2, iY + 2)
                g.DrawLine(WaterEditBoxPen, iX - 2, iY + 2, iX + 2, iY - 2)

                ''Draws the Text into the grid
                n1 = Grid(i, j).Zone
                Width = 8
                If n1 > 0 Then
                    For k = 0 To n1
                        Width = Width + Grid(i, j).Stresses(k)
                    Next
                    Width = Grid(i, j).Stresses(1)
                End If
                ' Labels read "i,j}, value". Cross, Normal and Shear are rounded to the project's
                ' RoundingDigits, while H and Alpha are rounded to two decimals. Nodes flagged
                ' IsTop are labelled in blue instead of red, and text is drawn 2 pixels right of
                ' and 18 pixels above the node.
                If Grid(i, j).IsActive Then
                    WaterEditBoxBrush.Color = System.Drawing.Color.Red
                    Dim iSize As Single = iX + 2, X2 As Single = iY - 18
                    If Grid(i, j).IsTop Then WaterEditBoxBrush.Color = System.Drawing.Color.Blue
                    Select Case ColorNum
                        Case 0
                            txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Cross, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Case 1
                            txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).H, 2)
                        Case 2
                            txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Normal, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Case 3
                            txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Case 4
                            txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Alpha, 2)
                    End Select
                    g.DrawString(txt, FontLabel, WaterEditBoxBrush, iSize, X2)
                Else
                    Dim iSize As Single = iX + 2, X2 As Single = iY - 18
                    txt = i & "," & j & "}," & " " & Grid(i, j).Material
                    If ColorNum = 2 Then
                        txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Normal, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    ElseIf ColorNum = 3 Then
                        txt = i & "," & j & "}," & " " & System.Math.Round(Grid(i, j).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    End If
                    WaterEditBoxBrush.Color = System.Drawing.Color.Green
                    g.DrawString(txt, FontLabel, WaterEditBoxBrush, iSize, X2)
                End If
            Next j
        Next i
        ' The pens, brush and font created in this method are disposed once every node has been
        ' drawn.
        WaterEditBoxPen.Dispose() : WaterPlanePen.Dispose() : WaterEditBoxBrush.Dispose() : FontLabel.Dispose()

    End Sub
End Module
