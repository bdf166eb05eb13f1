Partial Module SummaryTableBuilder

    Partial Public Class DesignSection


        Public Function FindBreakwaterBasePoints(ByRef NumOfIterations As Integer, ByRef TrueBaseLine As List(Of GraphDrawing2.DataPoint), ByRef ExtendedBaseLine As List(Of GraphDrawing2.DataPoint), ByRef Section As CountryLookup.ProjectModel, ByRef Options As EmbankmentTemplateModule.EmbankmentTemplate, ByRef xBP As Double, ByRef yBP As Double) As List(Of String)
            Select Case Options.TYPE - BinaryResources.GetInt(0)
                Case 0
                    Return FindBreakwaterBasePoints_Single(NumOfIterations, TrueBaseLine, ExtendedBaseLine, Section, Options, xBP, yBP)
                Case 1
                    Return FindBreakwaterBasePoints_TwoSlopes(NumOfIterations, TrueBaseLine, ExtendedBaseLine, Section, Options, xBP, yBP)
                Case 2
                    Return FindBreakwaterBasePoints_TwoSlopesFlat(NumOfIterations, TrueBaseLine, ExtendedBaseLine, Section, Options, xBP, yBP)
                Case Else
                    'The Embankment only has one slope on the sea side for each material B &C
                    Call FindEmbankmentBasePoints(NumOfIterations, TrueBaseLine, Section, Options, xBP, yBP)

                    ExtendedBaseLine.Clear()
                    For Each aPoint In TrueBaseLine
                        ExtendedBaseLine.Add(aPoint)
                    Next

            End Select



        End Function


        Private Function FindBreakwaterBasePoints_Single(ByRef NumOfIterations As Integer, ByRef TrueBaseLine As List(Of GraphDrawing2.DataPoint), ByRef ExtendedBaseLine As List(Of GraphDrawing2.DataPoint), ByRef Section As CountryLookup.ProjectModel, ByRef Options As EmbankmentTemplateModule.EmbankmentTemplate, ByRef xBP As Double, ByRef yBP As Double) As List(Of String)
            'This finds the true and extended base points for the breakwater design

            Dim SeasideSlopeArray(), HarborsideSlopeArray() As Double
            Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(NumOfIterations, Me, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0)
            Dim r1 As Double = Options.SLOPE_LEFT_V / Options.SLOPE_LEFT_H
            Dim r2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

            TrueBaseLine.Clear()
            ExtendedBaseLine = New List(Of GraphDrawing2.DataPoint)

            Dim xCL As Double = Options.GetSeaSideCrestX(yBP)
            Dim xCR As Double = Options.GetHarborSideCrestX(yBP)
            Dim xSR As Double = Options.GetHarborSideSurfaceX0(yBP, Section.DesignSections(BinaryResources.GetInt(1)).MyWall(BinaryResources.GetInt(1)).WallWidth())
            Dim yCL As Double = Options.GetSeasideTopElevation()
            Dim yCR As Double = Options.GetHarborSideTopElevation()

            Dim PT_TL As New GraphDrawing2.DataPoint

            Dim PT_CL As New GraphDrawing2.DataPoint
            PT_CL.X = xCL
            PT_CL.Y = yCL
            Dim PT_UT As New GraphDrawing2.DataPoint
            PT_UT.X = yBP
            PT_UT.Y = yCL
            Dim PT_SR As New GraphDrawing2.DataPoint
            PT_SR.X = xSR
            PT_SR.Y = yCR
            Dim PT_CR As New GraphDrawing2.DataPoint
            PT_CR.X = xCR
            PT_CR.Y = yCR

            Dim P As New GraphDrawing2.DataPoint
            'be carfeull here the input variables are different than the output variables
            Dim sx2 As Integer
            Dim sy2 As Integer
            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(xCR, yCR, -r2, P.X, P.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(1) <> 0, sx2, sy2) Then
                'Didn't find a seaside elevation, then use the given elevation
                P.X = xCR
                P.Y = yCR
            End If

            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(xCL, yCL, r1, PT_TL.X, PT_TL.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0, sx2, sy2) Then

                'Didn't find a seaside elevation, then use the given elevation
                PT_TL.X = xCL
                PT_TL.Y = yCL
            End If

            Dim PT_Top_R As New GraphDrawing2.DataPoint
            PT_Top_R.X = xCR
            PT_Top_R.Y = yCR
            Dim PT_Top_L As New GraphDrawing2.DataPoint
            PT_Top_L.X = xCL
            PT_Top_L.Y = yCL

            Dim msg As New List(Of String)
            If Options.TOE_BERM_WIDTH > BinaryResources.GetDouble(8) And Options.UseCapWall Then
                ' a levee can not have a toe berm coded like this. Toe berm geometry will be recalculated within ApplyModifiedKennedyGeometry - so just stick with TOE_CORE_EXtension value and width


                'add the geometry points for the toe berm
                'we have bumped the toe core extension into the toe bumber
                'so may need to adjust the CoreExtension bwteen the input of the GUI and the geoemtry of the breakwater to remove that extension
                msg = AddToeBermGeometry(ExtendedBaseLine, PT_TL, Options, SeasideSlopeArray, HarborsideSlopeArray, Options.SLOPE_LEFT_V / Options.SLOPE_LEFT_H)
                ExtendedBaseLine.Add(PT_CL)
                ExtendedBaseLine.Add(PT_UT)
                ExtendedBaseLine.Add(PT_SR)
                ExtendedBaseLine.Add(PT_CR)
                If Not Options.UseBreakWater Then ExtendedBaseLine.Add(P)

                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.StartingPoint.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))

            Else

                'add the geoemtry points for the toe bumper
                ExtendedBaseLine.Add(PT_TL)
                ExtendedBaseLine.Add(PT_CL)
                ExtendedBaseLine.Add(PT_UT)
                ExtendedBaseLine.Add(PT_SR)
                ExtendedBaseLine.Add(PT_CR)
                If Not Options.UseBreakWater Then ExtendedBaseLine.Add(P)


                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeProtrusion874.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))

            End If

            ' With a polder we need to add one more point
            If Not Options.UseBreakWater AndAlso (Options.UseToeBerm Or Options.UseSubgradeLayer) Then
                'add a large return wall or a large earth berm extension
                'to close the polder
                Dim idxExtension As Integer = ExtendedBaseLine.Count - BinaryResources.GetInt(0)
                Dim m2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

                Dim Pb As New GraphDrawing2.DataPoint
                Pb.X = P.X
                Pb.Y = P.Y

                'We have to add the return wall geometric point here too
                Dim msgExtension As List(Of String) = AddToeBermExtensionGeometryRight(ExtendedBaseLine, Pb, Options, SeasideSlopeArray, HarborsideSlopeArray, m2)
                If msgExtension IsNot Nothing Then
                    If msgExtension.Count > BinaryResources.GetInt(1) Then
                        ExtendedBaseLine.RemoveAt(idxExtension)
                        msg.RemoveAt(idxExtension)
                        msg.AddRange(msgExtension)
                    End If
                End If

            End If
            If ExtendedBaseLine.Count > BinaryResources.GetInt(3) Then
                SortDpointsByX(ExtendedBaseLine)

                'The True Breakwater Base Line is just from the embankment of the seaside to the right side crest of the harbor.
                TrueBaseLine.Add(ExtendedBaseLine(BinaryResources.GetInt(1)))
                TrueBaseLine.Add(ExtendedBaseLine(ExtendedBaseLine.Count - BinaryResources.GetInt(0)))
                Return msg
            Else
                Return msg
            End If

        End Function


        Private Function FindBreakwaterBasePoints_TwoSlopes(ByRef NumOfIterations As Integer, ByRef TrueBaseLine As List(Of GraphDrawing2.DataPoint), ByRef ExtendedBaseLine As List(Of GraphDrawing2.DataPoint), ByRef Section As CountryLookup.ProjectModel, ByRef Options As EmbankmentTemplateModule.EmbankmentTemplate, ByRef xBP As Double, ByRef yBP As Double) As List(Of String)
            'This finds the true and extended base points for the breakwater design
            Dim BermFlat_Elevation As Double = Options.BermFlat_Elevation
            Dim FrontSlope_H_V As Double = Options.FrontSlope_H_V
            Dim SeasideSlopeArray(), HarborsideSlopeArray() As Double
            Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(NumOfIterations, Me, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0)
            Dim r1 As Double = Options.SLOPE_LEFT_V / Options.SLOPE_LEFT_H
            Dim r2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

            Dim r3 As Double = (BinaryResources.GetDouble(9) / FrontSlope_H_V)

            TrueBaseLine.Clear()
            ExtendedBaseLine = New List(Of GraphDrawing2.DataPoint)

            Dim xCL As Double = Options.GetSeaSideCrestX(yBP)
            Dim xCR As Double = Options.GetHarborSideCrestX(yBP)
            Dim xSR As Double = Options.GetHarborSideSurfaceX0(yBP, BinaryResources.GetDouble(8))
            Dim yCL As Double = Options.GetSeasideTopElevation()
            Dim yCR As Double = Options.GetHarborSideTopElevation()

            Dim PT_CL As New GraphDrawing2.DataPoint
            PT_CL.X = xCL
            PT_CL.Y = yCL

            Dim PT_UT As New GraphDrawing2.DataPoint
            PT_UT.X = yBP
            PT_UT.Y = yCL

            Dim PT_SR As New GraphDrawing2.DataPoint
            PT_SR.X = xSR
            PT_SR.Y = yCR
            Dim PT_CR As New GraphDrawing2.DataPoint
            PT_CR.X = xCR
            PT_CR.Y = yCR

            Dim dyB As Double = yCL - BermFlat_Elevation
            Dim rx4 As Double = xCL - dyB / r1
            Dim PT_B1 As New GraphDrawing2.DataPoint
            PT_B1.X = rx4
            PT_B1.Y = BermFlat_Elevation

            Dim P As New GraphDrawing2.DataPoint

            Dim PT_TL As New GraphDrawing2.DataPoint
            'be carfeull here the input variables are different than the output variables
            Dim sx2 As Integer
            Dim sy2 As Integer
            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(xCR, yCR, -r2, P.X, P.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(1) <> 0, sx2, sy2) Then
                'Didn't find a seaside elevation, then use the given elevation
                P.X = xCR
                P.Y = yCR
            End If

            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(rx4, BermFlat_Elevation, r3, PT_TL.X, PT_TL.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0, sx2, sy2) Then
                'Didn't find a seaside elevation, then use the given elevation
                PT_TL.X = rx4
                PT_TL.Y = BermFlat_Elevation
            End If

            Dim msg As New List(Of String)
            If Options.TOE_BERM_WIDTH > BinaryResources.GetDouble(8) And Options.UseCapWall Then
                ' a levee can not have a toe berm coded like this. Toe berm geometry will be recalculated within ApplyModifiedKennedyGeometry - so just stick with TOE_CORE_EXtension value and width


                'add the geometry points for the toe berm
                'we have bumped the toe core extension into the toe bumber
                'so may need to adjust the CoreExtension bwteen the input of the GUI and the geoemtry of the breakwater to remove that extension
                msg = AddToeBermGeometry(ExtendedBaseLine, PT_TL, Options, SeasideSlopeArray, HarborsideSlopeArray, r3)
                ExtendedBaseLine.Add(PT_B1)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestL2ndSlope702.Index))
                ExtendedBaseLine.Add(PT_CL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopLeft704.Index))
                ExtendedBaseLine.Add(PT_UT)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                ExtendedBaseLine.Add(PT_SR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                ExtendedBaseLine.Add(PT_CR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then
                    ExtendedBaseLine.Add(P)
                    msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))
                End If
            Else
                'add the geoemtry points for the toe bumper
                ExtendedBaseLine.Add(PT_TL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeProtrusion874.Index))
                ExtendedBaseLine.Add(PT_B1)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestL2ndSlope702.Index))
                ExtendedBaseLine.Add(PT_CL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopLeft704.Index))
                ExtendedBaseLine.Add(PT_UT)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                ExtendedBaseLine.Add(PT_SR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                ExtendedBaseLine.Add(PT_CR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then
                    ExtendedBaseLine.Add(P)
                    msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))
                End If
            End If

            'We can not have a return wall on the sea side for a breakwater
            If Not Options.UseBreakWater AndAlso (Options.UseToeBerm Or Options.UseSubgradeLayer) Then
                'add a large return wall or a large earth berm extension
                'to close the polder
                Dim idxExtension As Integer = ExtendedBaseLine.Count - BinaryResources.GetInt(0)
                Dim m2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

                Dim Pb As New GraphDrawing2.DataPoint
                Pb.X = P.X
                Pb.Y = P.Y
                'We have to add the return wall geometric point here too
                Dim msgExtension As List(Of String) = AddToeBermExtensionGeometryRight(ExtendedBaseLine, Pb, Options, SeasideSlopeArray, HarborsideSlopeArray, m2)
                If msgExtension IsNot Nothing Then
                    If msgExtension.Count > BinaryResources.GetInt(1) Then
                        ExtendedBaseLine.RemoveAt(idxExtension)
                        msg.RemoveAt(idxExtension)
                        msg.AddRange(msgExtension)
                    End If
                End If

            End If

            If ExtendedBaseLine.Count > BinaryResources.GetInt(3) Then
                SortDpointsByX(ExtendedBaseLine)

                'The True Breakwater Base Line is just from the embankment of the seaside to the right side crest of the harbor.
                TrueBaseLine.Add(ExtendedBaseLine(BinaryResources.GetInt(1)))
                TrueBaseLine.Add(ExtendedBaseLine(ExtendedBaseLine.Count - BinaryResources.GetInt(0)))
                Return msg
            Else
                Return msg
            End If

        End Function

        Private Function FindBreakwaterBasePoints_TwoSlopesFlat(ByRef NumOfIterations As Integer, ByRef TrueBaseLine As List(Of GraphDrawing2.DataPoint), ByRef ExtendedBaseLine As List(Of GraphDrawing2.DataPoint), ByRef Section As CountryLookup.ProjectModel, ByRef Options As EmbankmentTemplateModule.EmbankmentTemplate, ByRef xBP As Double, ByRef yBP As Double) As List(Of String)
            'This finds the true and extended base points for the breakwater design
            Dim BermFlat_Length As Double = Options.BermLengthFlat
            Dim BermFlat_Elevation As Double = Options.BermFlat_Elevation
            Dim FrontSlope_H_V As Double = Options.FrontSlope_H_V
            Dim SeasideSlopeArray(), HarborsideSlopeArray() As Double
            Call SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(NumOfIterations, Me, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0)
            Dim r1 As Double = Options.SLOPE_LEFT_V / Options.SLOPE_LEFT_H
            Dim r2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

            Dim r3 As Double = (BinaryResources.GetDouble(9) / FrontSlope_H_V)

            TrueBaseLine.Clear()
            ExtendedBaseLine = New List(Of GraphDrawing2.DataPoint)

            Dim xCL As Double = Options.GetSeaSideCrestX(yBP)
            Dim xCR As Double = Options.GetHarborSideCrestX(yBP)
            Dim xSR As Double = Options.GetHarborSideSurfaceX0(yBP, BinaryResources.GetDouble(8))
            Dim yCL As Double = Options.GetSeasideTopElevation()
            Dim yCR As Double = Options.GetHarborSideTopElevation()


            Dim PT_CL As New GraphDrawing2.DataPoint
            PT_CL.X = xCL
            PT_CL.Y = yCL
            Dim PT_UT As New GraphDrawing2.DataPoint
            PT_UT.X = yBP
            PT_UT.Y = yCL
            Dim PT_SR As New GraphDrawing2.DataPoint
            PT_SR.X = xSR
            PT_SR.Y = yCR
            Dim PT_CR As New GraphDrawing2.DataPoint
            PT_CR.X = xCR
            PT_CR.Y = yCR
            Dim dyB As Double = yCL - BermFlat_Elevation
            Dim rx4 As Double = xCL - dyB / r1
            Dim PT_B1 As New GraphDrawing2.DataPoint
            PT_B1.X = rx4
            PT_B1.Y = BermFlat_Elevation
            Dim rx3 As Double = rx4 - BermFlat_Length
            Dim PT_B2 As New GraphDrawing2.DataPoint
            PT_B2.X = rx3
            PT_B2.Y = BermFlat_Elevation
            Dim P5 As New GraphDrawing2.DataPoint
            Dim PT_TL As New GraphDrawing2.DataPoint

            Dim sx2 As Integer
            Dim sy2 As Integer
            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(xCR, yCR, -r2, P5.X, P5.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(1) <> 0, sx2, sy2) Then
                'Didn't find a seaside elevation, then use the given elevation
                P5.X = xCR
                P5.Y = yCR
            End If

            If Not StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(rx3, BermFlat_Elevation, r3, PT_TL.X, PT_TL.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(0) <> 0, sx2, sy2) Then
                'Didn't find a seaside elevation, then use the given elevation
                PT_TL.X = rx3
                PT_TL.Y = BermFlat_Elevation
            End If

            Dim msg As New List(Of String)
            If Options.TOE_BERM_WIDTH > BinaryResources.GetDouble(8) And Options.UseCapWall Then
                ' a levee can not have a toe berm coded like this. Toe berm geometry will be recalculated within ApplyModifiedKennedyGeometry - so just stick with TOE_CORE_EXtension value and width

                msg = AddToeBermGeometry(ExtendedBaseLine, PT_TL, Options, SeasideSlopeArray, HarborsideSlopeArray, r3)
                ExtendedBaseLine.Add(PT_B2)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeProtrusion870.Index))
                ExtendedBaseLine.Add(PT_B1)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestL2ndSlope702.Index))
                ExtendedBaseLine.Add(PT_CL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopLeft704.Index))
                ExtendedBaseLine.Add(PT_UT)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                ExtendedBaseLine.Add(PT_SR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                ExtendedBaseLine.Add(PT_CR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then
                    ExtendedBaseLine.Add(P5)
                    msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))
                End If
            Else
                ExtendedBaseLine.Add(PT_TL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BaseCore866.Index))
                ExtendedBaseLine.Add(PT_B2)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeProtrusion870.Index))
                ExtendedBaseLine.Add(PT_B1)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestL2ndSlope702.Index))
                ExtendedBaseLine.Add(PT_CL)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopLeft704.Index))
                ExtendedBaseLine.Add(PT_UT)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestLeft700.Index))
                ExtendedBaseLine.Add(PT_SR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
                ExtendedBaseLine.Add(PT_CR)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.TopRight790.Index))
                If Not Options.UseBreakWater Then
                    ExtendedBaseLine.Add(P5)
                    msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface782.Index))
                End If
            End If
            'We can not have a return wall on the sea side for a breakwater
            If Not Options.UseBreakWater AndAlso (Options.UseToeBerm Or Options.UseSubgradeLayer) Then
                'add a large return wall or a large earth berm extension
                'to close the polder
                Dim idxExtension As Integer = ExtendedBaseLine.Count - BinaryResources.GetInt(0)
                Dim m2 As Double = Options.SLOPE_RIGHT_V / Options.SLOPE_RIGHT_H

                Dim Pb As New GraphDrawing2.DataPoint
                Pb.X = P5.X
                Pb.Y = P5.Y
                'We have to add the return wall geometric point here too
                Dim msgExtension As List(Of String) = AddToeBermExtensionGeometryRight(ExtendedBaseLine, Pb, Options, SeasideSlopeArray, HarborsideSlopeArray, m2)
                If msgExtension IsNot Nothing Then
                    If msgExtension.Count > BinaryResources.GetInt(1) Then
                        ExtendedBaseLine.RemoveAt(idxExtension)
                        msg.RemoveAt(idxExtension)
                        msg.AddRange(msgExtension)
                    End If
                End If


            End If
            'Now sort and setup the true base line
            If ExtendedBaseLine.Count > BinaryResources.GetInt(3) Then
                SortDpointsByX(ExtendedBaseLine)

                'The True Breakwater Base Line is just from the embankment of the seaside to the right side crest of the harbor.
                TrueBaseLine.Add(ExtendedBaseLine(BinaryResources.GetInt(1)))
                TrueBaseLine.Add(ExtendedBaseLine(ExtendedBaseLine.Count - BinaryResources.GetInt(0)))
                Return msg


            Else
                Return msg

            End If


        End Function


        Private Function AddToeBermGeometry(ByRef BaseLine As List(Of GraphDrawing2.DataPoint), ByRef PT_UT As GraphDrawing2.DataPoint, ByRef Options As EmbankmentTemplateModule.EmbankmentTemplate, ByRef SeasideSlopeArray() As Double, ByRef HarborsideSlopeArray() As Double, ByRef r1 As Double) As List(Of String)
            'this needs to check and add a toe bumper to the design
            Dim msg As New List(Of String)

            Dim val_start As Double = PT_UT.Y + Options.TOE_CORE_HEIGHT + Options.TOE_BERM_HEIGHT
            Dim VirtHOR1 As Double = (Options.TOE_CORE_HEIGHT + Options.TOE_BERM_HEIGHT) / r1
            Dim VirtHOR2 As Double = Options.TOE_BERM_HEIGHT / BinaryResources.GetDouble(85)

            Dim points As New List(Of GraphDrawing2.DataPoint)

            Dim PT_CB As New GraphDrawing2.DataPoint
            PT_CB.X = PT_UT.X + VirtHOR1
            PT_CB.Y = val_start
            Dim PT_BB As New GraphDrawing2.DataPoint
            PT_BB.X = PT_CB.X - VirtHOR2
            PT_BB.Y = val_start
            Dim PT_BT As New GraphDrawing2.DataPoint
            PT_BT.X = PT_BB.X - Options.TOE_BERM_WIDTH
            PT_BT.Y = val_start

            Dim PT_D As New GraphDrawing2.DataPoint
            PT_D.X = PT_BT.X - Options.TOE_BERM_HEIGHT * Options.TOE_BERM_SLOPE
            PT_D.Y = val_start - Options.TOE_CORE_HEIGHT

            Dim PT_E As New GraphDrawing2.DataPoint
            PT_E.X = PT_D.X - Options.TOE_CORE_EXTENSION
            PT_E.Y = val_start - Options.TOE_CORE_HEIGHT
            Dim Pt_start_E As New GraphDrawing2.DataPoint

            Dim sx As Integer
            Dim sy As Integer
            If StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(PT_E.X, PT_E.Y, r1, Pt_start_E.X, Pt_start_E.Y, SeasideSlopeArray, HarborsideSlopeArray, BinaryResources.GetInt(1) <> 0, sx, sy) Then
                points.Add(Pt_start_E)
                points.Add(PT_E)
                points.Add(PT_D)
                points.Add(PT_BT)
                points.Add(PT_BB)
                points.Add(PT_CB)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.SeawardSurface774.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BaseCore776.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BermTop808.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BermBottom810.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeBumperBottom710.Index))
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))
            Else
                'We can omit the toe slope
                points.Add(PT_E)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BermTop808.Index))

                points.Add(PT_BT)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.BermBottom810.Index))
                points.Add(PT_BB)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.ToeBumperBottom710.Index))
                points.Add(PT_CB)
                msg.Add(DeepEx.Language.Translate("", DeepEx.Language.Phrases.CrestRight778.Index))

            End If
            SortDpointsByX(points)
            BaseLine.AddRange(points)

            Return msg
        End Function


    End Class


End Module
