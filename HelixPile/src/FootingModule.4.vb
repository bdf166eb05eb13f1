Imports System.Math

Partial Module FootingModule

    Partial Public Class Footing





        ''' <summary>Draws the footing on a rotated axis (side view)</summary>
        Public Sub DrawOnRotatedAxis(ByRef g As Graphics, ByRef scaleX As Double, ByRef scaleY As Double, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByVal counter As Integer, ByVal originX As Double, ByVal originZ As Double, ByRef SoilTexture As ProjectInfoHelper.ProjectInfo2, ByRef DrawDataName As Boolean, ByRef DrawLoads As Boolean, ByRef MyTransformX As Double, ByRef MyTransformY As Double, ByRef TransformAngleDeg As Double)
            Dim blackPen As New Pen(Color.Black)
            blackPen.Width = 0

            Dim sXpos As Integer       ' Start X position
            Dim eXpos As Integer       ' End X position
            Dim sZpos As Integer       ' Start Z position
            Dim eZpos As Integer
            Dim TX As Integer          ' Top X position
            Dim BZ As Integer          ' Bottom Z position
            Dim dX As Integer          ' Symbol width
            Dim dY As Integer          ' Symbol height
            Dim TempFont As New Font("arial", 5, FontStyle.Regular)
            Dim brush As New SolidBrush(Color.Black)
            Dim brushRed As New SolidBrush(Color.Black)

            ' Hatch of a slab symbols
            Dim FillWidth As Integer
            Dim FillTX As Integer
            Dim StringToWrite As String


            ' slab's polygon
            Dim PlatePopsX(14) As Double ' dimensions of plate
            Dim PlatePopsZ(14) As Double ' dimensions of plate

            PlatePopsX(0) = CenterX + BaseWidthX / 2.0
            PlatePopsX(1) = CenterX - BaseWidthX / 2.0
            PlatePopsX(2) = PlatePopsX(1)
            PlatePopsX(3) = PlatePopsX(0)
            PlatePopsZ(0) = CenterY - BaseWidthY / 2.0
            PlatePopsZ(1) = PlatePopsZ(0)
            PlatePopsZ(2) = CenterY + BaseWidthY / 2.0
            PlatePopsZ(3) = PlatePopsZ(2)

            '-------------------------------
            '1. Rotate
            '--------------------------------
            If THETA <> 0 Then Rotate_CoordinatesMult(PlatePopsX, PlatePopsZ, CenterX, CenterY, ToRadians(THETA))

            '------------------------------------------
            '2. Transform coordinates
            '------------------------------------------
            If TransformAngleDeg <> 0 Then TransformCoordinatesXref(PlatePopsX, PlatePopsZ, MyTransformX, MyTransformY, TransformAngleDeg, False)

            ' define scaled length of footing on refered axis
            Dim MinPop_length As Double = Array_FindMin(PlatePopsX)
            Dim Max_Pop_length As Double = Array_FindMax(PlatePopsX)
            Dim Pop_length As Double = Max_Pop_length - MinPop_length

            ' set curves for footing
            eZpos = CInt(originZ + (myDrawingScales.Ymax - (BaseElevation + Thickness)) * scaleY)
            sXpos = CInt(originX + (MinPop_length - myDrawingScales.Xmin) * scaleX)                                   ' Start X position
            sZpos = CInt(originZ + (myDrawingScales.Ymax - BaseElevation) * scaleY)                                   ' Start Z position
            eXpos = CInt(originX + (Max_Pop_length - myDrawingScales.Xmin) * scaleX)                                 ' End X position

            ' set for soil symbol
            TX = Math.Max(CInt(BaseWidthX * scaleX), 16)                          ' Top X position
            dX = Math.Max(dX, 16)                             ' Symbol width
            dY = 15                                           ' Symbol height
            BZ = CInt(originZ + (myDrawingScales.Ymax - (BaseElevation + Thickness + Length)) * scaleY)                                   ' Bottom Z position

            ' setting soil symbol (position of center of symbol)
            FillTX = CInt(originX + (MinPop_length + Pop_length / 2 - myDrawingScales.Xmin) * scaleX - dY / 2)
            FillWidth = CInt(Length * scaleY)

            ' Draw slab and filling area---------------------------------------------------------------------------------------------------------
            brush.Color = Color.LightGray                             ' Set color for filling
            blackPen.DashStyle = Drawing2D.DashStyle.Dash
            blackPen.Color = Color.Gray
            brushRed.Color = Color.LightGray


            ' Create the path of the footing
            Dim modifiedPath As New System.Drawing.Drawing2D.GraphicsPath()
            modifiedPath.AddLine(sXpos, eZpos, eXpos, eZpos) ' Top line
            modifiedPath.AddLine(eXpos, eZpos, eXpos, sZpos) ' Right line
            modifiedPath.AddLine(eXpos, sZpos, sXpos, sZpos) ' Bottom line
            modifiedPath.CloseFigure() ' Close the figure (left line)

            ' perform Drawing
            If IsActive(counter) = True Then

                g.FillPath(brush, modifiedPath) ' slab face
                g.FillRectangle(brush, FillTX, BZ, dY, FillWidth) ' backfill symbol
                blackPen.DashStyle = Drawing2D.DashStyle.Solid
                blackPen.Color = Color.Black
                brushRed.Color = Color.Red
            End If

            ' Draw
            g.DrawPath(blackPen, modifiedPath)
            g.DrawRectangle(blackPen, FillTX, BZ, dY, FillWidth) ' soil

            If DrawDataName = True Then
                ' write footing name
                Try
                    StringToWrite = Name & ChrW(10)
                    g.DrawString(StringToWrite, TempFont, brushRed, FillTX - StringToWrite.Length * 2, BZ - 68)
                Catch ex As Exception

                End Try
            End If

            If DrawLoads = True Then
                ' write footing total loads
                Try
                    StringToWrite = Math.Round(Pressures(counter), 2)
                    If SoilTexture.UnitSystem = 1 Then
                        StringToWrite = StringToWrite & "KN"
                    ElseIf SoilTexture.UnitSystem = 2 Then
                        StringToWrite = StringToWrite & "Kip"
                    End If
                    g.DrawString(StringToWrite, TempFont, brushRed, FillTX - StringToWrite.Length * 2, BZ - 23)
                Catch ex As Exception

                End Try
            End If

        End Sub


        ''' <summary>Returns a pair of X locations of the plan footing extents on the given Y location; returns nothing when the line does not cross the footing</summary>
        Public Function IntersectionPTSalongLine(ByRef AxisInclination As Double, ByRef XrefX As Double, ByRef XrefY As Double) As List(Of Double)
            ' -----------------------------------------------------
            '1. Initiate variables and get path that describes the footing on its plan
            ' -----------------------------------------------------

            '  Variables
            Dim PopsX(14) As Double
            Dim PopsY(14) As Double
            PopsX(0) = CenterX + BaseWidthX / 2.0
            PopsX(1) = CenterX - BaseWidthX / 2.0
            PopsX(2) = PopsX(1)
            PopsX(3) = PopsX(0)
            PopsY(0) = CenterY - BaseWidthY / 2.0
            PopsY(1) = PopsY(0)
            PopsY(2) = CenterY + BaseWidthY / 2.0
            PopsY(3) = PopsY(2)

            ' -----------------------------------------------------
            '2. rotate if needed
            ' -----------------------------------------------------

            If THETA <> 0 Then Rotate_CoordinatesMult(PopsX, PopsY, CenterX, CenterY, ToRadians(THETA))


            ' -----------------------------------------------------
            '3. Transform Coordinates if necessary
            ' -----------------------------------------------------

            If AxisInclination <> 0 Then TransformCoordinatesXref(PopsX, PopsY, XrefX, XrefY, AxisInclination, False)

            ' -----------------------------------------------------
            '4. Define two points
            ' -----------------------------------------------------

            Dim PTSx() As Double
            Dim MinPTS As Double
            Dim MaxPTS As Double

            If Inter_ClosedPath_MultiYatX(PopsY, PopsX, PTSx, XrefY, True, True) = True Then

                MinPTS = Array_FindMin(PTSx)
                MaxPTS = Array_FindMax(PTSx)
                Return New List(Of Double)({MinPTS, MaxPTS})
            Else
                Return Nothing
            End If

        End Function


        ''' <summary>Returns True if any of the footing points lies outside the box limits Xmin,Xmax,Ymin,Ymax; otherwise returns False</summary>
        ''' <param name="Xmin"></param><param name="Xmax"></param><param name="Ymin"></param><param name="Ymax"></param>
        ''' <remarks></remarks>
        Public Function IsWithinBoxLimits(ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double) As Boolean

            Dim PopsX(), PopsY() As Double

            ' Coordinates in model units
            GenerateCoordinatePath(PopsX, PopsY)

            ' loop
            For i As Integer = 0 To PopsX.GetUpperBound(0)
                If PopsX(i) < Xmin Then Return True
                If PopsX(i) > Xmax Then Return True
                If PopsY(i) > Ymax Then Return True
                If PopsY(i) < Ymin Then Return True
            Next

            Return False

        End Function


        ''' <summary>Draws plan of footing with its tag label, loads, mesh, reactions and rebars</summary>
        ''' <param name="g">Graphics to draw at </param><param name="BoxColor">Color of footing</param><param name="counter">Phase Index</param><param name="myDrawingScales">Used as reference scales to define the position of the plan sketch</param><param name="OriginX">Coordinates (in Pixels) of the origin of the sketch (drawing area)</param><param name="OriginY">Coordinates (in Pixels) of the origin of the sketch (drawing area)</param><param name="SizeInPixels">expresses the measurement in pixels of the plan sketch at hand</param>
        ''' <remarks></remarks>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef BoxColor As Color, ByRef counter As Integer, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double, ByRef DrawingDirection As Boolean, ByRef label As Boolean, ByRef myUnitSystem As ProjectInfoHelper.ProjectInfo2, DrawAllLoads As Boolean, ByRef MeshIndex As Integer, ByRef mySoilTexture As SummaryTableBuilder.DesignSection, ByRef ApplyXreferences As Integer, ShowReactionLoads As Boolean, showPosMeshRebars As Boolean, Draw3Drebars As Boolean, ByRef SlabstripCount As Integer, DrawSlabstripsrebars As Boolean, Optional TextFromScript As Boolean = False)

            Dim ActiveIndex As Integer = Math.Min(counter, IsActive.GetUpperBound(0))  ' Index
            Dim X() As Integer        ' X location (to be drawn)
            Dim Y() As Integer        ' Y location (to be drawn)
            Dim PlanX() As Double
            Dim Z() As Double

            ' Hatch of a slab symbols
            Dim brush As New SolidBrush(BoxColor)           ' Set color for filling
            Dim ColumnPen As New Pen(Color.Black)  ' Drawing pen

            Dim TransformationD = 0.085

            ' Set drawing pen
            If IsActive(ActiveIndex) = False Then
                ColumnPen.Color = Color.Gray
                ColumnPen.DashStyle = Drawing2D.DashStyle.Dash
            End If

            '--------------------------------------------------

            GeneratePathPTS(PlanX, Z, False, True)
            ' Create the path of the footing
            Dim modifiedPath As New System.Drawing.Drawing2D.GraphicsPath()

            ' First point
            ReDim X(PlanX.GetUpperBound(0))
            ReDim Y(PlanX.GetUpperBound(0))
            Dim i As Integer = 0
            X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
            Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)

            ' Including and adding path (Lines)
            For i = 1 To X.GetUpperBound(0)
                X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
                Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)
                modifiedPath.AddLine(X(i - 1), Y(i - 1), X(i), Y(i))
            Next

            ' Last point
            i = X.GetUpperBound(0)
            X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
            Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)
            modifiedPath.AddLine(X(i), Y(i), X(0), Y(0))

            ' draw the plate background
            If IsActive(ActiveIndex) = True Then g.FillPath(brush, modifiedPath) ' slab face
            g.DrawPath(ColumnPen, modifiedPath)

            ' -----------------------------------------------------------------

            ReDim PlanX(14)
            ReDim Z(14)
            ReDim Y(14)
            ReDim X(14)
            modifiedPath.Reset()

            ' define points
            PlanX(0) = CenterX + BaseWidthX / (2.0 * TransformationD)
            PlanX(1) = CenterX - BaseWidthX / (2.0 * TransformationD)
            PlanX(2) = PlanX(1)
            PlanX(3) = PlanX(0)
            Z(0) = CenterY - BaseWidthY / (2.0 * TransformationD)
            Z(1) = Z(0)
            Z(2) = CenterY + BaseWidthY / (2.0 * TransformationD)
            Z(3) = Z(2)

            ' rotate
            If THETA <> 0 Then
                Dim RadValue As Double = THETA * PI / 180
                Rotate_CoordinatesMult(PlanX, Z, CenterX, CenterY, RadValue)
            End If

            ' First point
            i = 0
            X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
            Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)

            ' Including and adding path (Lines)
            For i = 1 To 3
                X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
                Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)
                modifiedPath.AddLine(X(i - 1), Y(i - 1), X(i), Y(i))
            Next

            ' Last point
            i = 3
            X(i) = CInt(OriginX + (PlanX(i) - myDrawingScales.Xmin) * SizeInPixels)
            Y(i) = CInt(OriginY + (myDrawingScales.Ymax - Z(i)) * SizeInPixels)
            modifiedPath.AddLine(X(i), Y(i), X(0), Y(0))
            g.DrawPath(ColumnPen, modifiedPath)


            '------------------------------------------------------------------
            ' draw all piles and spring supports on the footing
            '------------------------------------------------------------------
            If Me.Piles.Count > 0 And IsActive(ActiveIndex) = True Then
                For i = 0 To Me.Piles.Count - 1
                    Piles(i).Draw(g, myDrawingScales, ActiveIndex, OriginX, OriginY, myUnitSystem, THETA)
                Next
            End If

            For i = 0 To Me.RestrainSlabSprings.Count - 1
                RestrainSlabSprings(i).Draw(g, myDrawingScales, ActiveIndex, OriginX, OriginY, myUnitSystem, THETA)
            Next


            brush.Color = Color.Red
            Dim MyFont As New Font("Tahoma", 14)
            Dim SizeOfString As SizeF
            Dim ShiftValue As Integer

            Dim TextX As Integer
            Dim TextZ As Integer


            Dim StringToWrite As String

            '''''''''''''''''''''''''''''''''''''''''''''''SHOWING The NAMES'''''''''''''''''''''''''''''''''''''''''
            If label = True Then
                TextX = CInt(OriginX + (CenterX - myDrawingScales.Xmin) * SizeInPixels)
                TextZ = CInt(OriginY + (myDrawingScales.Ymax - CenterY) * SizeInPixels - 72)
                If IsActive(ActiveIndex) = False Then
                    brush.Color = Color.Gray
                End If

                StringToWrite = Name

                SizeOfString = g.MeasureString(StringToWrite, MyFont)
                ShiftValue = CInt(SizeOfString.Width / 2)
                If StringToWrite = "" Then
                    StringToWrite = ""
                End If


                g.DrawString(StringToWrite, MyFont, brush, TextX - ShiftValue, TextZ)
            End If

            '-----------------------------------------------------------------------------------------------------------
            'Continue drawing the Loads
            '---------------------------------------------------------------------------------------------------------
            If DrawingDirection = True And IsActive(ActiveIndex) = True Then

                If Me.LoadType = 0 Then

                    Dim TextToWrite As String

                    TextX = CInt(OriginX + (CenterX - myDrawingScales.Xmin) * SizeInPixels + 60)
                    TextZ = CInt(OriginY + (myDrawingScales.Ymax - CenterY) * SizeInPixels + 96)

                    If IsActive(ActiveIndex) = False Then
                        brush.Color = Color.Gray
                    End If


                    TextToWrite = "Total Load =" & Math.Round(Pressures(ActiveIndex), 2) & "" & myUnitSystem.Material

                    SizeOfString = g.MeasureString(TextToWrite, MyFont)
                    ShiftValue = CInt(SizeOfString.Width / 2)
                    g.DrawString(TextToWrite, MyFont, brush, TextX - ShiftValue, TextZ)

                Else
                    ' Draw the load vectors of each load group

                    For Each tempLoad In Me.MyLoads

                        ' find the calculation point of the load group on the plan
                        Dim CalcPlanePTS As New SlabReinforcement.SlabPoint
                        CalcPlanePTS = GetLoadGroupPlanCoordianate(tempLoad)
                        TextX = CInt(OriginX + (CalcPlanePTS.X - myDrawingScales.Xmin) * SizeInPixels)
                        TextZ = CInt(OriginY + (myDrawingScales.Ymax - CalcPlanePTS.Y) * SizeInPixels)

                        ' --------------------------------------
                        ' X direction loads
                        Dim MyPloadToBeConsidered As Double
                        Dim Myplankangle As Double

                        If tempLoad.HorizontalXPrimary IsNot Nothing Then
                            If Math.Abs(tempLoad.HorizontalXPrimary(counter)) > Math.Abs(tempLoad.HorizontalXSecondary(counter)) Then

                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalXPrimary(counter))
                                Myplankangle = 0
                            ElseIf Math.Abs(tempLoad.HorizontalXPrimary(counter)) < Math.Abs(tempLoad.HorizontalXSecondary(counter)) Then
                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalXSecondary(counter))
                                Myplankangle = PI
                            Else
                                ' both are equal
                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalXPrimary(counter))
                                If tempLoad.HorizontalXSecondary(counter) < 0 Then
                                    Myplankangle = PI
                                Else
                                    Myplankangle = 0
                                End If
                            End If

                            If Not MyPloadToBeConsidered = 0 Then GraphDrawing2.DrawLeaderFrom(g, TextX, TextZ, 72, Myplankangle, 60, 0, Math.Round(MyPloadToBeConsidered, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material, Pens.Red, UnitConversions.LabelFont, 0)
                        End If


                        ' Y direction loads
                        Dim Myplankangle2 As Double


                        If tempLoad.HorizontalYPrimary IsNot Nothing Then
                            If Math.Abs(tempLoad.HorizontalYPrimary(counter)) > Math.Abs(tempLoad.HorizontalYSecondary(counter)) Then

                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalYPrimary(counter))
                                Myplankangle2 = PI / 2
                            ElseIf Math.Abs(tempLoad.HorizontalYPrimary(counter)) < Math.Abs(tempLoad.HorizontalYSecondary(counter)) Then
                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalYSecondary(counter))
                                Myplankangle2 = 3 * PI / 2
                            Else
                                ' both are equal
                                MyPloadToBeConsidered = Math.Abs(tempLoad.HorizontalYPrimary(counter))
                                If tempLoad.HorizontalYSecondary(counter) < 0 Then
                                    Myplankangle2 = 3 * PI / 2
                                Else
                                    Myplankangle2 = PI / 2
                                End If
                            End If


                            If Not MyPloadToBeConsidered = 0 Then GraphDrawing2.DrawLeaderFrom(g, TextX, TextZ, 72, Myplankangle2, 60, 0, Math.Round(MyPloadToBeConsidered, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().Material, Pens.Red, UnitConversions.LabelFont, 0)
                        End If


                    Next

                End If

                DrawAreaLoads(g, Color.OrangeRed, counter, myDrawingScales, OriginX, OriginY, SizeInPixels)
                DrawLinearLoads(g, Color.DarkGreen, counter, myDrawingScales, OriginX, OriginY, SizeInPixels)

            End If

            '----------------------------------------------------------------
            ' Draw the Mesh of the Foundation
            '----------------------------------------------------------------

            If (DrawAllLoads Or MeshIndex > 0) AndAlso mySoilTexture.IsCalculated Then
                If mySoilTexture.ModelType = 0 Then
                    DrawMeshPY(g, BoxColor, counter, myDrawingScales, OriginX, OriginY, SizeInPixels, DrawingDirection, label, myUnitSystem, mySoilTexture, MeshIndex)
                Else
                    DrawMeshFEM(g, BoxColor, counter, myDrawingScales, OriginX, OriginY, SizeInPixels, DrawingDirection, label, myUnitSystem, mySoilTexture, MeshIndex)
                End If
            End If

            ' this script draws the reactions on the plan
            If mySoilTexture.IsCalculated = True Then

                Dim WidthScale As Double = ReturnPlanReactScale(counter)
                Dim planPen As New Pen(Brushes.Black, 2)

                DrawAllPlanReactions(g, counter, myDrawingScales, OriginX, OriginY, ApplyXreferences, planPen, WidthScale, myUnitSystem, LateralPileDrawing.DrawingSettings.UseMetricUnits)

            End If

            '-----------------------------------------------------------------------------
            ' Draw Slab Strips IF ANY
            '-----------------------------------------------------------------------------
            If ShowReactionLoads = True Then
                DrawSlabStipsBasic(g, myDrawingScales, OriginX, OriginY)
                If SlabstripCount > 0 Then ' draw the lastly selected slabstrip
                    DrawSlabStripResults(counter, SlabstripCount, g, myDrawingScales, OriginX, OriginY, mySoilTexture)
                End If
            End If


            If showPosMeshRebars = True Then
                DrawBotRebars3D(g, myDrawingScales, OriginX, OriginY, Color.DarkGreen)
                If ShowBotRebarNames = True Then
                    DrawBotRebars3Dname(g, myDrawingScales, OriginX, OriginY, Brushes.DarkGreen)
                End If
            End If

            If Draw3Drebars = True Then
                DrawTopRebars3D(g, myDrawingScales, OriginX, OriginY, Color.Black)
                If DrawSlabstripsrebars = True Then
                    DrawTopRebars3Dname(g, myDrawingScales, OriginX, OriginY, Brushes.Black)
                End If
            End If

            If ShowDimensions = True Then DrawPunchingShearLines(g, myDrawingScales, OriginX, OriginY, Color.Red, counter, AutoScaleLoads)
        End Sub

        ''' <summary>Creates and returns a closed path from an array of Xref/model points converted to screen </summary>
        Public Shared Function CreateClosedGraphicsPathFromXYarray(ByRef PopsX() As Double, ByRef PopsY() As Double, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double) As Drawing2D.GraphicsPath

            Dim myPath As New Drawing2D.GraphicsPath

            ' ----------------------------------------
            ' convert to pixel measures
            ' ----------------------------------------
            Dim ConvertedX() As Integer
            Dim ConvertedY() As Integer
            Dim i As Integer

            ' First point
            ReDim ConvertedX(PopsX.GetUpperBound(0))
            ReDim ConvertedY(PopsX.GetUpperBound(0))
            i = 0
            ConvertedX(i) = CInt(OriginX + (PopsX(i) - myDrawingScales.Xmin) * SizeInPixels)     ' convert to pixel value
            ConvertedY(i) = CInt(OriginY + (myDrawingScales.Ymax - PopsY(i)) * SizeInPixels)     ' convert to pixel value

            ' Including and adding path (Lines)
            For i = 1 To ConvertedX.GetUpperBound(0)
                ConvertedX(i) = CInt(OriginX + (PopsX(i) - myDrawingScales.Xmin) * SizeInPixels)    ' convert to pixel value
                ConvertedY(i) = CInt(OriginY + (myDrawingScales.Ymax - PopsY(i)) * SizeInPixels)    ' convert to pixel value
                myPath.AddLine(ConvertedX(i - 1), ConvertedY(i - 1), ConvertedX(i), ConvertedY(i))     ' add line
            Next

            ' last point
            i = ConvertedX.GetUpperBound(0)
            ConvertedX(i) = CInt(OriginX + (PopsX(i) - myDrawingScales.Xmin) * SizeInPixels)    ' convert to pixel value
            ConvertedY(i) = CInt(OriginY + (myDrawingScales.Ymax - PopsY(i)) * SizeInPixels)    ' convert to pixel value
            myPath.AddLine(ConvertedX(i), ConvertedY(i), ConvertedX(0), ConvertedY(0))    ' Last point to first point

            Return myPath


        End Function


        ''' <summary>Draws the AreaLoads on this PLAN footing</summary>
        ''' <param name="g"></param><param name="AreaLoadColor"></param><param name="counter"></param><param name="myDrawingScales"></param><param name="OriginX"></param><param name="OriginY"></param><param name="SizeInPixels"></param>
        ''' <remarks></remarks>
        Public Sub DrawAreaLoads(ByRef g As Graphics, ByRef AreaLoadColor As Color, ByRef counter As Integer, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double)

            ' loop through the area loads
            For Each tempArealoads In MyAreaLoads
                DrawAreaLoadFooting(g, tempArealoads, Color.OrangeRed, counter, myDrawingScales, OriginX, OriginY, SizeInPixels)
            Next

        End Sub

        ''' <summary>Draws an area load on the footing if it is active in the given phase</summary>
        ''' <param name="g"></param><param name="MyAreaLoad"></param><param name="SoilChosen"></param><param name="counter"></param><param name="OriginX"></param><param name="OriginY"></param><param name="SizeInPixels"></param>
        ''' <remarks></remarks>
        Public Sub DrawAreaLoadFooting(ByRef g As Graphics, ByRef MyAreaLoad As AreaLoads.AreaLoad, ByRef SoilChosen As Color, ByRef counter As Integer, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double)
            Dim tempX() As Double
            Dim TempY() As Double
            Dim textlocation As New PointF
            Try

                ' Only draw if the load is active in this phase
                If MyAreaLoad.IsActive(counter) = False Then Exit Sub

                ' -------------------------------------------------------------------
                ' Convert perimeter to a closed path (convert each model point)
                ' --------------------------------------------------------------------
                MyAreaLoad.GetPerimeterPTS(tempX, TempY, Me)
                Dim TempFacePath As System.Drawing.Drawing2D.GraphicsPath = CreateClosedGraphicsPathFromXYarray(tempX, TempY, myDrawingScales, OriginX, OriginY, SizeInPixels)

                ' ---------------------------------------------------
                ' Draw the hatch fill
                ' ---------------------------------------------------
                Dim SoilHatch As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideUpwardDiagonal, SoilChosen, Color.Transparent)
                g.FillPath(SoilHatch, TempFacePath)
                g.DrawPath(Pens.Red, TempFacePath)

                Dim MyMidPtX As Double = Array_FindAverage(tempX)
                Dim MyMidPtY As Double = Array_FindAverage(TempY)

                ' Draw text label
                Dim mylabeltext As String = MyAreaLoad.GetPressure(counter) & CountryLookup.GeneralInfo().Grade
                textlocation.X = CSng(OriginX + (MyMidPtX - myDrawingScales.Xmin) * SizeInPixels)
                textlocation.Y = CSng(OriginY + (myDrawingScales.Ymax - MyMidPtY) * SizeInPixels)
                g.DrawString(mylabeltext, UnitConversions.LabelFont, Brushes.Red, textlocation)


            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>Draws all active line loads</summary>
        ''' <param name="g"></param><param name="LoadColor"></param><param name="counter"></param><param name="myDrawingScales"></param><param name="OriginX"></param><param name="OriginY"></param><param name="SizeInPixels"></param>
        ''' <remarks></remarks>
        Public Sub DrawLinearLoads(ByRef g As Graphics, ByRef LoadColor As Color, ByRef counter As Integer, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double)

            For Each tempLineLoads In Me.MyLinearLoads
                DrawLinearLoadFooting(g, tempLineLoads, LoadColor, counter, myDrawingScales, OriginX, OriginY, SizeInPixels)
            Next

        End Sub

        ''' <summary>Draws a line load on the footing if it is active in the given phase</summary>
        ''' <param name="g"></param><param name="MyLinearLoad"></param><param name="SoilChosen"></param><param name="counter"></param><param name="OriginX"></param><param name="OriginY"></param><param name="SizeInPixels"></param>
        ''' <remarks></remarks>
        Public Sub DrawLinearLoadFooting(ByRef g As Graphics, ByRef MyLinearLoad As LinearLoadModule.LinearLoad, ByRef SoilChosen As Color, ByRef counter As Integer, ByRef myDrawingScales As GraphDrawing2.GraphSettings, ByRef OriginX As Integer, ByRef OriginY As Integer, ByRef SizeInPixels As Double)
            Dim tempX() As Double
            Dim TempY() As Double
            Dim textlocation As New PointF
            Try
                ' Only draw if the load is active in this phase
                If MyLinearLoad.IsActive(counter) = False Then Exit Sub

                ' -------------------------------------------------------------------
                ' Convert the line to a closed path (convert each model point)
                ' --------------------------------------------------------------------
                MyLinearLoad.GetLinePTS(tempX, TempY, Me)
                Dim newPen As System.Drawing.Pen = New System.Drawing.Pen(SoilChosen, 2)
                Dim TempFacePath As System.Drawing.Drawing2D.GraphicsPath = CreateClosedGraphicsPathFromXYarray(tempX, TempY, myDrawingScales, OriginX, OriginY, SizeInPixels)

                g.DrawPath(newPen, TempFacePath)

                For i As Integer = 0 To 1
                    ' Draw text label
                    Dim mylabeltext As String = MyLinearLoad.GetStartLoad(counter) & CountryLookup.GeneralInfo().Material & "" & CountryLookup.GeneralInfo().Panel
                    textlocation.X = CSng(OriginX + (tempX(i) - myDrawingScales.Xmin) * SizeInPixels)
                    textlocation.Y = CSng(OriginY + (myDrawingScales.Ymax - TempY(i)) * SizeInPixels)
                    g.DrawString(mylabeltext, UnitConversions.LabelFont, Brushes.Red, textlocation)
                Next

            Catch ex As Exception

            End Try

        End Sub


        ''' <summary>Returns the coordinate of each of the footing corner; model units</summary>
        Public Sub GenerateCoordinatePath(ByRef X() As Double, ByRef Y() As Double)

            ReDim X(14)
            ReDim Y(14)

            X(0) = CenterX + BaseWidthX / (2.0)
            X(1) = CenterX - BaseWidthX / (2.0)
            X(2) = X(1)
            X(3) = X(0)
            Y(0) = CenterY - BaseWidthY / (2.0)
            Y(1) = Y(0)
            Y(2) = CenterY + BaseWidthY / (2.0)
            Y(3) = Y(2)

            ' rotate
            If THETA <> 0 Then
                Dim RadValue As Double = THETA * PI / 180
                Rotate_CoordinatesMult(X, Y, CenterX, CenterY, RadValue)
            End If

        End Sub


    End Class

End Module
