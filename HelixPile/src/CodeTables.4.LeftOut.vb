' Draws helical plates in the pile elevation and keeps each plate's results stage by stage. A
' plate is drawn as one line through its centre (PositionX, TopElevation). Its half extents come
' from Pitch and Depth, turned by the pile's Angle, and its width comes from the thickness with a
' 2 pixel floor. PileStages sizes its per-stage arrays in RedimStages, which has to run before any
' stage result is stored or copied. It then copies results between plate objects one stage at a
' time and draws a stage's pressure or force as leaders along the plate.
Partial Module CodeTables
    ''' <summary>
    ''' One plate's geometry, drawn on its own from its fields and the graph settings passed in.
    ''' </summary>
    Public Class HelixPlate2 'Plate render
        Public TopElevation As Double
        Public PositionX As Double
        Public PositionY As Double
        Public IsEnabled As Boolean = True
        Public Depth As Double
        Public PlateThickness As Double
        Public Pitch As Double
        Public Allowance As Double
        Public Shape As Integer ' 0=circle, 1=square, 2=double, 3=composite
        Public Const ShapeCircular As Integer = 0
        Public Const ShapeSquare As Integer = 1
        Public Const ShapeDouble As Integer = 2
        Public Const ShapeComposite As Integer = 3
        Public IsRectangular As Boolean
        Public Height As Double
        Public Width As Double
        Public Bext As Double
        Public peu As Double
        ''' <summary>
        ''' Draws the plate as one tilted line. The centre is placed from the graph's Xmin and Ymax,
        ''' and lw and Pitch's neighbours in PlateUnit other than Span are not read.
        ''' </summary>
        Sub Draw(ByRef lw As Integer, ByRef Graphic As Graphics, ByRef oGraph As Helical_Pile, ByVal HzeroPix As Integer, ByVal VzeroPix As Integer,
                 ByRef Dscale As GraphDrawing2.GraphSettings, ByVal PlateUnit As ProjectInfoHelper.ProjectInfo2, ByVal PlatePen As Pen)
            Dim scale11 As Double = Dscale.XScale
            Dim scaleH As Double = Dscale.YScale
            Dim phi As Double = oGraph.Angle * Math.PI / 180
            Dim Dh As Double = Depth
            ' Only the double shape changes the drawn extent. It uses the larger of Bext and Width
            ' in place of Depth, and every other Shape value keeps Depth.
            Select Case Shape
                Case ShapeDouble
                    Dh = Math.Max(Bext, Width)
            End Select
            ' With Angle 0, scaleH 100, Pitch 0.2 and Span 1, the horizontal half extent is 10 px.
            ' With scale11 100 and Dh 0.3, the vertical half extent is 15 px. The line then runs
            ' from (cx-10, cy-15) to (cx+10, cy+15).
            Dim pcHorizontal As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Cos(phi) + 0.5 * scale11 * Dh * PlateUnit.Span * Math.Sin(phi)
            Dim pcVertical As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Sin(phi) + 0.5 * scale11 * Dh * PlateUnit.Span * Math.Cos(phi)
            ' With scale11 100, thickness 0.01 and Span 1, the scaled width is 1 px, so the 2 px
            ' floor applies.
            Dim lineWidth As Double = Math.Max(2, scale11 * PlateThickness * PlateUnit.Span)
            ' Pixel y grows downward, so higher elevations measured from Ymax land nearer the top.
            ' Assigning to Integer rounds the centre to whole pixels.
            Dim center_x As Integer = HzeroPix + (PositionX - Dscale.Xmin) * scale11
            Dim center_y As Integer = VzeroPix + (Dscale.Ymax - TopElevation) * scaleH
            Dim X1 As Integer = center_x - pcHorizontal
            Dim y1 As Integer = center_y - pcVertical
            Dim X2 As Integer = center_x + pcHorizontal
            Dim y2 As Integer = center_y + pcVertical
            ' Pen is a reference type, so the width set here stays on the caller's pen after the
            ' call.
            PlatePen.Width = lineWidth
            Graphic.DrawLine(PlatePen, X1, y1, X2, y2)
        End Sub
    End Class
    ''' <summary>
    ''' One plate's data with an array per stage. Stage n's values sit at index n of each array, and
    ''' slot 0 is left unfilled.
    ''' </summary>
    Public Class PileStages 'Plate
        Public TopElevation As Double 'm
        Public PositionX As Double
        Public PositionY As Double
        Public Depth As Double 'm
        Public Thickness As Double 'm
        Public Pitch As Double
        Public CorrectionFactor As Double
        Public IsRectangular As Boolean
        Public Height As Double 'm
        Public IsActive4 As Boolean = True
        Public StageLoads() As Double
        Public StageCapacities() As Double
        Public StageAngles() As Double
        Public StageLengths() As Double
        Public StageTorques() As Double
        Public StageAreas() As Double
        Public StageEffort() As Double
        Public StageStresses() As Double
        Public StageFrictionAngle() As Double
        Public StageSoilLayers() As EarthPressure.SoilLayer2
        Public StageRatios() As Double
        Public StageOffsets() As Double
        Public StageSafetyFactors() As Double
        Public StageLimits() As Double
        Public MyXML() As FormulaFormatting.FractionBuilder
        Public PyResponsesTop() As PileResultCopier.PYCurve
        Public PyResponsesBottom() As PileResultCopier.PYCurve

        ''' <summary>
        ''' Each ReDim makes StageCount + 1 slots (0 to StageCount) and drops any values already
        ''' stored.
        ''' </summary>
        Sub RedimStages(ByRef StageCount As Integer)
            ReDim StageLoads(StageCount)
            ReDim StageCapacities(StageCount)
            ReDim StageAngles(StageCount)
            ReDim StageLengths(StageCount)
            ReDim StageTorques(StageCount)
            ReDim StageAreas(StageCount)
            ReDim StageEffort(StageCount)
            ReDim StageStresses(StageCount)
            ReDim StageFrictionAngle(StageCount)
            ReDim StageSoilLayers(StageCount)
            ReDim StageRatios(StageCount)
            ReDim StageOffsets(StageCount)
            ReDim StageSafetyFactors(StageCount)
            ReDim StageLimits(StageCount)
            ReDim MyXML(StageCount)
            ReDim PyResponsesTop(StageCount)
            ReDim PyResponsesBottom(StageCount)
            ' Only stages 1 to StageCount get a soil layer, a fraction builder and the small
            ' non-zero safety factor and limit. Slot 0 keeps Nothing or 0.
            For i = 1 To StageCount
                StageSoilLayers(i) = New EarthPressure.SoilLayer2(True)
                StageSafetyFactors(i) = Epsilon * 100  'avoid division by zero
                StageLimits(i) = Epsilon * 100  'avoid division by zero
                MyXML(i) = New FormulaFormatting.FractionBuilder()
            Next
            'Αυτή την ρουτίνα την καλώ πριν την αρχικοποίηση των αποτελεσμάτων. Είναι απαραίτητη καθώς χρησιμοποιείται στους υπολογισμούς για αποφυγή διαίρεσης με το 0 
        End Sub
        ''' <summary>
        ''' Copies stage coun from this plate into cc. Both plates must already have gone through
        ''' RedimStages with at least coun stages, or the indexing throws. MyXML is assigned, not
        ''' rebuilt.
        ''' </summary>
        Sub CopyStageResults(ByRef cc As PileStages, ByRef coun As Integer)
            cc.StageLoads(coun) = Me.StageLoads(coun)
            cc.StageCapacities(coun) = Me.StageCapacities(coun)
            cc.StageAngles(coun) = Me.StageAngles(coun)
            cc.StageLengths(coun) = Me.StageLengths(coun)
            cc.StageTorques(coun) = Me.StageTorques(coun)
            cc.StageAreas(coun) = Me.StageAreas(coun)
            cc.StageEffort(coun) = StageEffort(coun)
            cc.StageStresses(coun) = Me.StageStresses(coun)
            cc.StageFrictionAngle(coun) = StageFrictionAngle(coun)
            cc.StageSoilLayers(coun).CopyTo(Me.StageSoilLayers(coun), False, False)
            cc.StageRatios(coun) = Me.StageRatios(coun)
            cc.StageOffsets(coun) = Me.StageOffsets(coun)
            cc.StageSafetyFactors(coun) = Me.StageSafetyFactors(coun)
            cc.StageLimits(coun) = Me.StageLimits(coun)
            cc.MyXML(coun) = MyXML(coun)
            ' Here the source is passed first and the target second, the reverse of the CopyTo
            ' call on the soil layer above.
            PileResultCopier.CopyPYresponse(PyResponsesTop(coun), cc.PyResponsesTop(coun))
            PileResultCopier.CopyPYresponse(PyResponsesBottom(coun), cc.PyResponsesBottom(coun))
        End Sub
        ''' <summary>
        ''' Same geometry as HelixPlate2.Draw, except that it always uses Depth and takes the centre
        ''' from PlateUnit.Left and PlateUnit.Top instead of graph limits.
        ''' </summary>
        Sub Draw(ByRef lw As Integer, ByRef Graphic As Graphics, ByRef oGraph As Helical_Pile, ByVal HzeroPix As Integer, ByVal VzeroPix As Integer, ByRef Dscale As GraphDrawing2.GraphSettings, ByVal PlateUnit As ProjectInfoHelper.ProjectInfo2, ByVal PlatePen As Pen)
            Dim scale11 As Double = Dscale.XScale
            Dim scaleH As Double = Dscale.YScale
            Dim phi As Double = oGraph.Angle * Math.PI / 180
            Dim pcHorizontal As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Cos(phi) + 0.5 * scale11 * Depth * PlateUnit.Span * Math.Sin(phi)
            Dim pcVertical As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Sin(phi) + 0.5 * scale11 * Depth * PlateUnit.Span * Math.Cos(phi)
            Dim lineWidth As Double = Math.Max(2, scale11 * Thickness * PlateUnit.Span)
            Dim center_x As Integer = HzeroPix + (PositionX - PlateUnit.Left) * scale11
            Dim center_y As Integer = VzeroPix + (PlateUnit.Top - TopElevation) * scaleH
            Dim X1 As Integer = center_x - pcHorizontal
            Dim y1 As Integer = center_y - pcVertical
            Dim X2 As Integer = center_x + pcHorizontal
            Dim y2 As Integer = center_y + pcVertical
            PlatePen.Width = lineWidth
            Graphic.DrawLine(PlatePen, X1, y1, X2, y2)
        End Sub
        ''' <summary>
        ''' Computes the same two end points as Draw without drawing anything. It returns them
        ''' through Output1 and Output2, for example so a caller can place other marks on the plate.
        ''' </summary>
        Sub ReturnDrawCoordinates(ByRef lw As Integer, ByRef oGraph As Helical_Pile, ByVal HzeroPix As Integer, ByVal VzeroPix As Integer, ByRef Dscale As GraphDrawing2.GraphSettings, ByVal PlateUnit As ProjectInfoHelper.ProjectInfo2, ByVal PlatePen As Pen, ByRef Output1 As PointF, ByRef Output2 As PointF)
            Dim scale11 As Double = Dscale.XScale
            Dim scaleH As Double = Dscale.YScale
            Dim pcHorizontal As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Cos(oGraph.Angle * Math.PI / 180) + 0.5 * scale11 * Depth * PlateUnit.Span * Math.Sin(oGraph.Angle * Math.PI / 180)
            Dim pcVertical As Double = 0.5 * scaleH * Pitch * PlateUnit.Span * Math.Sin(oGraph.Angle * Math.PI / 180) + 0.5 * scale11 * Depth * PlateUnit.Span * Math.Cos(oGraph.Angle * Math.PI / 180)
            Dim lineWidth As Double = Math.Max(2, scale11 * Thickness * PlateUnit.Span)
            Dim center_x As Integer = HzeroPix + (PositionX - PlateUnit.Left) * scale11
            Dim center_y As Integer = VzeroPix + (PlateUnit.Top - TopElevation) * scaleH
            ' The centre is rounded to Integer, but the half extents are not, so the end points
            ' can fall between pixels.
            Output1.X = center_x - pcHorizontal
            Output1.Y = center_y - pcVertical
            Output2.X = center_x + pcHorizontal
            Output2.Y = center_y + pcVertical
        End Sub
        ''' <summary>
        ''' The OCR excess is floored at Epsilon, so an OCR at or below 1 still gives a small
        ''' positive value. For example, OCR 2.5, area 0.1 and CorrectionFactor 1.2 give 1.5 × 0.1 ×
        ''' 1.2 = 0.18.
        ''' </summary>
        Function ReturnNetPastPressure(ByRef stage As Integer) As Double
            Return Math.Max(StageSoilLayers(stage).OCR - 1, Epsilon) * StageAreas(stage) * CorrectionFactor
        End Function
        ''' <summary>
        ''' Draws the stage MyN result along the plate as a row of leaders of length q × SCLR. A
        ''' closing line joins their tails, and a text label is added. RTYPE selects the quantity
        ''' shown.
        ''' </summary>
        Public Sub DrawResult(ByRef MyN As Integer, ByRef g As Graphics, ByRef H As Helical_Pile, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyPen As Pen, ByRef SCLR As Double, ByRef RTYPE As Integer, ByRef OptShowInTension As Boolean, ByRef OptPlaceTextAtBottom As Boolean, ByRef MyFont As Font)
            ' Any error jumps to L0, so the drawing stops at that point and whatever was drawn so
            ' far stays on the graphics.
            On Error GoTo L0
            Dim Dx1, Dy1, DH As Double

            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            ' Same plate geometry as Draw, scaled here by MyI.ConvDX instead of Span.
            Dx1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180) + 0.5 * ScaleX * Depth * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180)
            Dy1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180) + 0.5 * ScaleX * Depth * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180)
            DH = Math.Max(2, ScaleX * Thickness * MyI.ConvDX)

            Dim ZZ As Integer = Xo + (PositionX - MyI.Left) * ScaleX
            Dim YY As Integer = Yo + (MyI.Top - TopElevation) * ScaleY
            Dim x1 As Integer = ZZ - Dx1
            Dim y1 As Integer = YY - Dy1
            Dim x2 As Integer = ZZ + Dx1
            Dim y2 As Integer = YY + Dy1

            Dim q, M As Double
            Dim NA As Integer = 5
            Select Case RTYPE
                ' Case 0 shows pressure: the stage load, or the angle entry when shown in tension,
                ' divided by CorrectionFactor. A CorrectionFactor at or below 0 gives q = 0, so
                ' the leaders have no length.
                Case 0
                    'adherence
                    If CorrectionFactor > 0 Then
                        If OptShowInTension = False Then
                            q = StageLoads(MyN) / CorrectionFactor
                        Else
                            q = StageAngles(MyN) / CorrectionFactor
                        End If

                    Else
                        q = 0
                    End If
                    ' SCLR converts the value to pixels. For example, q 50 with SCLR 0.4 gives 20
                    ' px leaders.
                    M = q * SCLR

                    Dim AA = -H.Angle * Math.PI / 180
                    ' Tan is rescaled by YScale/XScale so the drawn direction matches the unequal
                    ' axis scales. Atan returns only angles between -90° and 90°.
                    AA = Math.Atan(Math.Tan(AA) * MyG.YScale / MyG.XScale)
                    ' Adds half a turn for piles past 90° to restore the direction that Atan
                    ' folded back.
                    If H.Angle > 90 Then AA += Math.PI

                    Dim AA_DIsPLAY = AA

                    ' In tension the leaders are reversed by half a turn. The angle AA itself is
                    ' left unchanged.
                    If OptShowInTension = True Then AA_DIsPLAY += Math.PI
                    ' Aims for about one leader per 10 px of plate. For example, Dx1 25 gives NA
                    ' 5, which gives leaders at both ends plus 4 inside at fifths of the length, 6
                    ' in all.
                    NA = Dx1 * 2 / 10

                    'Draw Helic grid
                    DrawLeader(g, x1, y1, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                    If NA > 1 Then
                        Dim XX1, YY1 As Double
                        For i As Integer = 1 To NA - 1
                            XX1 = x1 + 2 * Dx1 * i / NA
                            YY1 = y1 + 2 * Dy1 * i / NA
                            DrawLeader(g, XX1, YY1, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                        Next i
                    End If
                    DrawLeader(g, x2, y2, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                    ' Moves both end points back along the leader direction by M, so the line
                    ' joins the leader tails.
                    x1 = ZZ - Dx1 - M * Math.Cos(AA_DIsPLAY)
                    y1 = YY - Dy1 - M * Math.Sin(AA_DIsPLAY)
                    x2 = ZZ + Dx1 - M * Math.Cos(AA_DIsPLAY)
                    y2 = YY + Dy1 - M * Math.Sin(AA_DIsPLAY)
                    g.DrawLine(MyPen, x1, y1, x2, y2)
                    Dim MyStr As String

                    If OptShowInTension = False Then
                        MyStr = "q= " & Math.Round(q, 2) & CountryLookup.GeneralInfo().UnitS & ", Nq= " & Math.Round(StageStresses(MyN), 2) & ", " +
                      "F= " & Math.Round(StageLoads(MyN), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().UnitF


                        'Tip Stress
                        If OptPlaceTextAtBottom = True Then
                            ' Shifts the label left by half its measured width, measured with
                            ' MyFontLarge in a 200 px layout, and places it M + 5 px below the
                            ' centre.
                            ZZ = ZZ - g.MeasureString(MyStr, MyFontLarge, 200).Width / 2
                            YY = YY + 5 + M

                            MyStr = "qTip= " & Math.Round(q, 2) & CountryLookup.GeneralInfo().UnitS & ", " +
                          "Ftip= " & Math.Round(StageLoads(MyN), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().UnitF

                            g.DrawString(MyStr, MyFont, Brushes.Black, ZZ, YY)
                        Else
                            ' Otherwise the label starts at the plate's end point that is further
                            ' along its direction.
                            g.DrawString(MyStr, MyFont, Brushes.Black, ZZ + Dx1, YY + Dy1)
                        End If

                    Else
                        MyStr = "q= " & Math.Round(q, 2) & CountryLookup.GeneralInfo().UnitS & ", " +
                          "F= " & Math.Round(StageAngles(MyN), CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().UnitF
                        ' x2 and y2 already hold the tail line's end at this point, so the tension
                        ' label sits at the end of that line.
                        g.DrawString(MyStr, MyFont, Brushes.Black, x2, y2)

                    End If

                ' Case 1 shows the force itself, not divided by CorrectionFactor. It still gives 0
                ' when CorrectionFactor is at or below 0. Any RTYPE other than 0 or 1 draws no
                ' result.
                Case 1
                    q = StageLoads(MyN)

                    If CorrectionFactor > 0 Then
                        If OptShowInTension = False Then
                            q = StageLoads(MyN)
                        Else
                            q = StageAngles(MyN)
                        End If

                    Else
                        q = 0
                    End If
                    M = q * SCLR

                    Dim AA = -H.Angle * Math.PI / 180
                    ' Unlike case 0, there is no half-turn correction past 90° and no reversal for
                    ' tension.
                    AA = Math.Atan(Math.Tan(AA) * MyG.YScale / MyG.XScale)

                    NA = Dx1 * 2 / 10

                    'Draw Helic grid
                    DrawLeader(g, x1, y1, M, AA, 3, 0, " ", MyPen, MyFont, False)
                    If NA > 1 Then
                        Dim XX1, YY1 As Double
                        For i As Integer = 1 To NA - 1
                            XX1 = x1 + 2 * Dx1 * i / NA
                            YY1 = y1 + 2 * Dy1 * i / NA
                            DrawLeader(g, XX1, YY1, M, AA, 3, 0, " ", MyPen, MyFont, False)
                        Next i
                    End If
                    DrawLeader(g, x2, y2, M, AA, 3, 0, " ", MyPen, MyFont, False)
                    x1 = ZZ - Dx1 - M * Math.Cos(AA)
                    y1 = YY - Dy1 - M * Math.Sin(AA)
                    x2 = ZZ + Dx1 - M * Math.Cos(AA)
                    y2 = YY + Dy1 - M * Math.Sin(AA)
                    g.DrawLine(MyPen, x1, y1, x2, y2)
                    Dim MyStr As String

                    ' Only the force is labelled, in red, at the same end point case 0 uses when
                    ' the label is not placed at the bottom.
                    MyStr = "F= " & Math.Round(q, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().UnitF
                    g.DrawString(MyStr, MyFont, Brushes.Red, ZZ + Dx1, YY + Dy1)

            End Select

' The target of On Error, placed so that any failure ends the drawing without raising the error.
L0:
        End Sub
    End Class
End Module
