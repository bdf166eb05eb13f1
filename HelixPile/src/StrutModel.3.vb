Imports System.Drawing.Drawing2D

Partial Module StrutModel

    Partial Public Class Strut

        ''' <summary>
        ''' Reads a cap profile in this order: name, end-pinned flag, start-pinned flag and a count,
        ''' each ended by ";". Then come count+1 pairs, each a pressure ended by separator and a
        ''' length ended by ";". Every read shares position ByRef, so the reads must stay in this
        ''' order.
        ''' </summary>
        Public Sub CapProfileFromString(ByRef text As String, ByRef position As Integer, ByRef separator As String, ByRef unitFactor As Double, ByRef profile As CapProfile)
            With profile
                .Name = UnitConversions.GetTextToCharNew(text, position, ";")
                .IsEndPinned = UnitConversions.GetTextToCharNew(text, position, ";")
                .IsStartPinned = UnitConversions.GetTextToCharNew(text, position, ";")
                Dim count As Integer = UnitConversions.GetTextToCharNew(text, position, ";")
                ' Both arrays are cleared first, so a negative count leaves them Nothing rather
                ' than keeping an earlier profile's values.
                .Pressures = Nothing
                .Lengths = Nothing
                If count >= 0 Then
                    ' ReDim to count gives count+1 slots. A count of 2 reads three pairs, and a
                    ' count of 0 still reads one.
                    ReDim Preserve .Pressures(count)
                    ReDim Preserve .Lengths(count)
                    For index = 0 To count
                        .Pressures(index) = UnitConversions.GetTextToCharNew(text, position, separator)
                        .Lengths(index) = UnitConversions.GetTextToCharNew(text, position, ";")
                    Next

                End If
            End With
        End Sub


        ''' <summary>
        ''' Fields are written in a fixed order, with separator between them and ";" after the last.
        ''' StrutPlateFromString reads them back in the same order, so a field added or moved here
        ''' must change there too. Booleans come out as True or False.
        ''' </summary>
        Public Function StrutPlateToString(ByRef plate As StrutPlate, ByRef separator As String, ByRef unitFactor As Double) As String
            Dim result As String = ""
            result = result & plate.HasStiffeners & separator
            result = result & plate.PlateWidth & separator
            result = result & plate.PlateDepth & separator
            result = result & plate.Dstiff1 & separator
            result = result & plate.BottomLength & separator
            result = result & plate.LstTop & separator
            result = result & plate.Nstiff & separator
            result = result & plate.ShapeType & separator
            result = result & plate.Tplate & separator
            result = result & plate.tStiff & separator
            result = result & plate.UsePlate & ";"
            Return result
        End Function
        Public Sub StrutPlateFromString(ByRef text As String, ByRef position As Integer, ByRef plate As StrutPlate, ByRef separator As String, ByRef unitFactor As Double)
            With plate
                .HasStiffeners = UnitConversions.GetTextToCharNew(text, position, separator)
                .PlateWidth = UnitConversions.GetTextToCharNew(text, position, separator)
                .PlateDepth = UnitConversions.GetTextToCharNew(text, position, separator)
                .Dstiff1 = UnitConversions.GetTextToCharNew(text, position, separator)
                .BottomLength = UnitConversions.GetTextToCharNew(text, position, separator)
                .LstTop = UnitConversions.GetTextToCharNew(text, position, separator)
                .Nstiff = UnitConversions.GetTextToCharNew(text, position, separator)
                .ShapeType = UnitConversions.GetTextToCharNew(text, position, separator)
                .Tplate = UnitConversions.GetTextToCharNew(text, position, separator)
                .tStiff = UnitConversions.GetTextToCharNew(text, position, separator)
                .UsePlate = UnitConversions.GetTextToCharNew(text, position, ";")
            End With
        End Sub

        ''' <summary>
        ''' Only UsePlate, Tplate, ShapeType, PlateDepth and tStiff are reset. Width, stiffener
        ''' sizes, lengths, count and HasStiffeners keep their old values.
        ''' </summary>
        Public Sub ResetStrutPlate(ByRef plate As StrutPlate)
            With plate
                .UsePlate = False
                .Tplate = MainStrutSection.BeamData.tP
                .ShapeType = 0
                ' The depth is 80% of the main section depth, rounded to a whole number, so D =
                ' 305 gives 244.
                .PlateDepth = Math.Round(MainStrutSection.BeamData.D * 0.8, 0)
                ' This must follow the Tplate line, because the stiffener thickness copies the
                ' plate thickness just taken from the main section.
                .tStiff = .Tplate

            End With
        End Sub

        Public Function StrutConnectionToString(ByRef connector As StrutConnector2, ByRef separator As String, ByRef unitFactor As Double) As String
            If connector.ID = "" Then
                connector.ID = ""
            End If
            Dim result As String = ""
            result = result & connector.ID & separator
            result = result & connector.Width & separator
            result = result & connector.Depth & separator
            result = result & connector.Npl_Start & separator
            result = result & connector.Npl_Strut & separator
            result = result & connector.PlateThickness & separator
            result = result & connector.Type & ";"
            Return result
        End Function
        Public Sub StrutConnectionFromString(ByRef text As String, ByRef position As Integer, ByRef connector As StrutConnector2, ByRef separator As String, ByRef unitFactor As Double)
            With connector
                .ID = UnitConversions.GetTextToCharNew(text, position, separator)
                .Width = UnitConversions.GetTextToCharNew(text, position, separator)
                .Depth = UnitConversions.GetTextToCharNew(text, position, separator)
                .Npl_Start = UnitConversions.GetTextToCharNew(text, position, separator)
                .Npl_Strut = UnitConversions.GetTextToCharNew(text, position, separator)
                .PlateThickness = UnitConversions.GetTextToCharNew(text, position, separator)
                .Type = UnitConversions.GetTextToCharNew(text, position, ";")
                ' A zero count on either side resets both counts, to 2 on the strut side and 3 on
                ' the start side. DrawConnector2D applies the same defaults.
                If .Npl_Strut = 0 Or .Npl_Start = 0 Then
                    .Npl_Strut = 2
                    .Npl_Start = 3
                End If
                If .PlateThickness = 0 Then
                    ' A zero thickness becomes twice the main section's tP, so tP = 10 gives 20.
                    .PlateThickness = 2 * MainStrutSection.BeamData.tP
                End If
            End With
        End Sub


        ''' <summary>
        ''' Works out the strut's world end points from the support geometry and any wale beams. An
        ''' active support is then drawn in full through DrawStrut2D, and an inactive one as a
        ''' dashed gray line. Prestress and checking-ratio labels are added afterwards.
        ''' </summary>
        Public Sub DrawStrutSupport(ByRef gr As Graphics, ByRef support As SoilReinforcement.Support, ByVal stage As Integer, ByVal offsetX As Integer, ByVal offsetY As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByRef useAlpha As Boolean, ByRef alpha As Integer, ByRef showStress As Boolean, ByRef stressMode As Integer, ByRef textFont As Font, ByRef section As SummaryTableBuilder.DesignSection, ByRef path As GraphicsPath)
            Dim linePen As New Pen(Color.DimGray)
            Dim xStart As Integer
            Dim xEnd As Integer
            Dim yStart As Integer
            Dim yEnd As Integer
            Dim textX As Single
            Dim textY As Single
            Dim textBrush As New SolidBrush(Color.Black) 'Brush to Write the Prestressed
            Dim label As String
            Dim labelOffset As Integer
            Dim hasEnd As Boolean = True
            Dim useNormalConnector As Boolean = False
            If support.Type = 2 Then
                useNormalConnector = True
            End If
            Dim startX As Double
            Dim endX As Double
            Dim endZ As Double
            startX = support.BaseOffset
            ' Angle is in degrees. With BaseOffset 4, Lfree 10 and Angle 60, the end lies at 4 -
            ' 10*0.5 = -1.
            endX = support.BaseOffset - support.Lfree * Math.Cos(support.Angle * Math.PI / 180)
            Try
                ' A negative index means there is no wale beam. Otherwise the start moves to the
                ' beam's tempXface, and subtracting (tempXface - BaseOffset) keeps endX at
                ' BaseOffset - Lfree*cos. With tempXface 5, BaseOffset 4, Lfree 10 and Angle 0,
                ' startX is 5 and endX stays -6. Any exception is swallowed and leaves the earlier
                ' values.
                If Not support.WaleBeamIndex < 0 Then
                    startX = section.Beams(support.WaleBeamIndex).tempXface
                    endX = startX - support.Lfree * Math.Cos(support.Angle * Math.PI / 180) - (section.Beams(support.WaleBeamIndex).tempXface - support.BaseOffset)
                End If
            Catch ex As Exception

            End Try
            ' For Type 1 the end snaps to the end wale beam's face, and endZ keeps the start
            ' elevation, so the strut stays level.
            If support.Type = 1 Then
                Try
                    If Not support.WaleBeamIndexEnd < 0 Then
                        endX = section.Beams(support.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception

                End Try
            End If
            ' Elevation is measured down from Ymax because screen y grows downward.
            xStart = offsetX + (startX - settings.Xmin) * settings.XScale
            xEnd = offsetX + (endX - settings.Xmin) * settings.XScale
            endZ = support.Elevation
            yStart = offsetY + (settings.Ymax - support.Elevation) * settings.YScale
            ' endZ still equals Elevation here, so yEnd equals yStart. The dashed line and the
            ' labels use these screen points, while DrawStrut2D gets the sloped endZ set on the
            ' next line.
            yEnd = offsetY + (settings.Ymax - endZ) * settings.YScale
            If Not support.Type = 1 Then
                endZ = support.Elevation - support.Lfree * Math.Sin(support.Angle * Math.PI / 180)
            End If
            If support.IsActive(stage) = True Then
                DrawStrut2D(gr, startX, support.Elevation, endX, endZ, hasEnd, offsetX, offsetY, settings, info, useAlpha, alpha, showStress, stressMode, textFont, support, stage, useNormalConnector, path)
            Else
                linePen.Color = Color.DimGray
                linePen.DashStyle = DashStyle.Dash
                linePen.Width = 2.0!
                gr.DrawLine(linePen, xStart, yStart, xEnd, yEnd)
            End If
            If support.IsActive(stage) = True Then

                If support.IsPrestressed(stage) = True Then
                    ' The prestress is divided by Spacing and rounded to one decimal, so 300 over
                    ' a spacing of 2.5 shows 120. info.Material and info.Panel are appended as
                    ' they stand.
                    label = "P=" & " " & Math.Round(support.Prestress(stage) / support.Spacing, 1) & " kN" & " / " & info.Material & " m2" & info.Panel
                    ' The text is shifted left by 5 px per character to roughly centre it, and set
                    ' 95 px above the midpoint.
                    textX = CType(((xStart + xEnd) / (2) - (label.Length * 5)), Single)
                    textY = CType(((yStart + yEnd) / (2) - (95)), Single)
                    gr.DrawString(label, textFont, textBrush, textX, textY)
                End If
                If showStress = True Then
                    label = "Checking Ratio: " & Math.Round(support.StressCheck(stage), 3)
                    ' Later flags win. IsSolving shows ForceFactorA; otherwise IsMetric shows
                    ' StressCheckMax; otherwise the stage's StressCheck is shown.
                    If UnitConversions.IsMetric = True Then
                        label = "Checking Ratio: " & Math.Round(support.StressCheckMax, 3)
                    End If
                    If UnitConversions.IsSolving = True Then
                        label = "Checking Ratio: " & Math.Round(support.ForceFactorA, 3)
                    End If
                    ' labelOffset is never assigned, so it stays 0 and the label sits its own
                    ' measured height plus 2 px above the midpoint.
                    textX = CType((xStart + xEnd) / (2) - (gr.MeasureString(label, textFont, 200).ToSize.Width / 2), Single)
                    textY = CType((yStart + yEnd) / (2) - labelOffset / 2 - (2) - (gr.MeasureString(label, textFont, 200).ToSize.Height), Single)
                    gr.DrawString(label, textFont, textBrush, textX, textY)
                End If
            End If
        End Sub
        ''' <summary>
        ''' A left point walks from the start through the connector, the optional jack and the left
        ''' transitions. A right point walks back from the end through the end connector and the
        ''' right transitions. One section then fills the gap between the two points.
        ''' </summary>
        Public Sub DrawStrut2D(ByRef gr As Graphics, ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef hasEnd As Boolean, ByVal offsetX As Integer, ByVal offsetY As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByVal info As ProjectInfoHelper.ProjectInfo2, ByRef useAlpha As Boolean, ByRef alpha As Integer, ByRef showStress As Boolean, ByRef stressMode As Integer, ByRef textFont As Font, ByRef support As SoilReinforcement.Support, ByRef stage As Integer, ByRef useNormalConnector As Boolean, ByRef path As GraphicsPath)
            Dim strutColor As Color = MainStrutSection.MyColor
            If useAlpha = True Then
                strutColor = Color.FromArgb(alpha, strutColor.R, strutColor.G, strutColor.B)
            End If
            Dim strutBrush As SolidBrush
            If showStress = True Then
                ' With showStress the stress colour replaces the colour outright, dropping the
                ' alpha applied above.
                strutColor = SupportDrawingModule.BoringSectionRenderer.SupportStressColor(support, stage, 0, stressMode)
            End If
            strutBrush = New SolidBrush(strutColor)
            Dim outlinePen As New Pen(Color.Black, 0.7)
            Dim angle As Double
            Dim drawOffset As Integer
            Dim jackLength As Double
            Dim leftX As Double
            Dim leftY As Double
            Dim rightX As Double
            Dim rightY As Double
            Dim reverseAngle As Double
            Dim startNormalAngle As Double
            Dim endNormalAngle As Double
            Dim strutLength As Double
            ' The walk adds Cos/Sin of this angle from the start and subtracts them from the end,
            ' so the angle must point from (x1, y1) toward (x2, y2).
            angle = GeometryHelpers.FindAnglefromX(x2, y2, x1, y1)
            strutLength = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
            drawOffset = 1
            startNormalAngle = 0
            endNormalAngle = Math.PI
            ' The plain connector takes Lconnect along the axis. DrawConnector2D draws its plates
            ' level at y1 between x1 and leftX.
            leftX = x1 + Math.Cos(angle) * Lconnect
            leftY = y1 + Math.Sin(angle) * Lconnect
            If useNormalConnector = False Then
                DrawConnector2D(gr, x1, y1, leftX, offsetX, offsetY, settings, strutColor, Lconnect * 0.3, outlinePen, strutBrush)
                If StartPlate.UsePlate Then DrawStrutConnector(gr, x1, y1, StartPlate, settings, offsetX, offsetY, info, False, drawOffset, angle, path, outlinePen, strutBrush, 0, 0)
            Else
                ' Normal connectors face horizontally. At 120 degrees the cosine is negative, so
                ' the start plate faces PI and the end plate faces 0.
                If Math.Cos(angle) < 0 Then startNormalAngle = Math.PI
                leftX = x1 + Math.Cos(startNormalAngle) * Lconnect * 0.7
                leftY = y1
                If Math.Cos(angle) < 0 Then endNormalAngle = 0
                rightX = x2
                rightY = y2
                If hasEnd = True Then
                    rightX = x2 + Math.Cos(endNormalAngle) * Lconnect * 0.7
                    rightX = rightX - Math.Cos(angle) * Lconnect * 0.7
                End If
                DrawConnector2D_Normal(gr, x1, y1, offsetX, offsetY, settings, strutColor, Lconnect * 0.3, outlinePen, strutBrush, startNormalAngle, angle, path)
                If StartPlate.UsePlate Then DrawStrutConnector(gr, x1, y1, StartPlate, settings, offsetX, offsetY, info, False, drawOffset, startNormalAngle, path, outlinePen, strutBrush, 0, 0)
                ' The section starts 0.7*Lconnect out horizontally and then 0.7*Lconnect along the
                ' axis. For a level strut with Lconnect 1, that puts it at x1 + 1.4.
                leftY = y1 + Math.Sin(startNormalAngle) * Lconnect * 0.7
                leftX = leftX + Math.Cos(angle) * Lconnect * 0.7
                leftY = leftY + Math.Sin(angle) * Lconnect * 0.7
            End If
            ''αΛΕΣ ΑΡΙΣΤΕΡΗ ΣΤΗΡΙΞΗ
            ''UseJack Here
            If UseJack Then
                jackLength = LHydraulicUnit
                DrawHydraulicSection2D(gr, leftX, leftY, drawOffset, angle, settings, offsetX, offsetY, outlinePen, strutBrush, info, path, jackLength)
                leftX = leftX + LHydraulicUnit * Math.Cos(angle)
                leftY = leftY + LHydraulicUnit * Math.Sin(angle)
            End If
            Dim index As Integer
            If Not LeftTransitions.Count = 0 Then
                For index = 0 To LeftTransitions.Count - 1
                    ' Only positive lengths are drawn or move the point. The False argument makes
                    ' transitions show depth rather than plan width.
                    If LeftTransitions(index).Length > 0 Then
                        DrawTransition2D(gr, LeftTransitions(index), leftX, leftY, drawOffset, angle, settings, offsetX, offsetY, outlinePen, strutBrush, info, False, path)
                        leftX = leftX + LeftTransitions(index).Length * Math.Cos(angle)
                        leftY = leftY + LeftTransitions(index).Length * Math.Sin(angle)
                    End If
                Next
            End If
            ''αΛΕΣ ΔΕΞΙΑ ΣΤΗΡΙΞΗ
            reverseAngle = angle + Math.PI
            If hasEnd = True Then
                rightX = x2 - Math.Cos(angle) * Lconnect
                rightY = y2 - Math.Sin(angle) * Lconnect
                If useNormalConnector = False Then
                    DrawConnector2D(gr, x2, y2, rightX, offsetX, offsetY, settings, strutColor, Lconnect * 0.3, outlinePen, strutBrush)
                    If EndPlate.UsePlate Then DrawStrutConnector(gr, x2, y2, EndPlate, settings, offsetX, offsetY, info, False, drawOffset, angle + Math.PI, path, outlinePen, strutBrush, 0, 0)
                Else
                    Dim normalX As Double
                    Dim normalY As Double
                    normalY = y2
                    ' normalY is the height at x2 of a line with the strut's slope through
                    ' (normalX, y1), raised by 0.7*Lconnect*|sin(angle)|. For a level strut,
                    ' normalY is y1 and rightX is x2 - 1.4*Lconnect, which matches the start side.
                    normalX = x1 + Math.Cos(startNormalAngle) * Lconnect * 0.7 / (Math.Abs(Math.Cos(angle)))
                    normalY = y1 + (x2 - normalX) * (Math.Tan(angle)) + 0.7 * Math.Abs(Math.Sin(angle)) * Lconnect
                    DrawConnector2D_Normal(gr, x2, normalY, offsetX, offsetY, settings, strutColor, Lconnect * 0.3, outlinePen, strutBrush, endNormalAngle, angle + Math.PI, path)
                    rightX = x2 - Math.Cos(angle) * Lconnect * 0.7 - Math.Cos(angle) * Lconnect * 0.7 / (Math.Abs(Math.Cos(angle)))
                    rightY = normalY - Math.Sin(angle) * Lconnect * 0.7
                    ' The end plate is still drawn at (x2, y2), not at normalY.
                    If EndPlate.UsePlate Then DrawStrutConnector(gr, x2, y2, EndPlate, settings, offsetX, offsetY, info, False, drawOffset, endNormalAngle, path, outlinePen, strutBrush, 0, 0)

                End If
            Else
                rightX = x2
                rightY = y2
            End If

            ''ΔΕΞΙΕΣ ΔΟΚΟΙ
            If Not RightTransitions.Count = 0 Then
                For index = 0 To RightTransitions.Count - 1
                    If RightTransitions(index).Length > 0 Then
                        DrawTransition2D(gr, RightTransitions(index), rightX, rightY, drawOffset, reverseAngle, settings, offsetX, offsetY, outlinePen, strutBrush, info, False, path)
                        rightX = rightX - RightTransitions(index).Length * Math.Cos(angle)
                        rightY = rightY - RightTransitions(index).Length * Math.Sin(angle)
                    End If
                Next
            End If
            ' The section gets whatever distance remains. With x1 = 0, x2 = 10, Lconnect = 1 and
            ' plain connectors, the gap runs from 1 to 9, and a jack 2 long shrinks it to 6.
            ' Because this is a distance, it stays positive even if the parts overlap.
            strutLength = Math.Sqrt((leftX - rightX) ^ 2 + (leftY - rightY) ^ 2)
            If useNormalConnector = False Then
                DrawStrutSection(gr, leftX, leftY, strutLength, drawOffset, angle, settings, offsetX, offsetY, outlinePen, strutBrush, info, False, path)
            Else
                DrawStrutSection(gr, leftX, leftY, strutLength, drawOffset, angle, settings, offsetX, offsetY, outlinePen, strutBrush, info, False, path)
            End If
        End Sub

    End Class

End Module
