' Draws a pile's side view onto a GDI+ Graphics surface: the hatched shaft sections, shaft
' segments coloured by stress-check ratio, dimension lines for the free length, fixed length,
' grout offset and helix spacing, and rows of arrows along the fixed length. The methods share the
' same class fields: head point X and Z, inclination Angle and plan angle AnglePlan (both in
' degrees), Lfree, Lfix, Li, MyPlates and the shaft-grout settings. Most methods map model points
' to pixels the same way. They offset by Xo/Yo, subtract an axis origin, apply a direction sign
' and multiply by the graph scale. DrawSideArrowNH instead uses a fixed Ymax-based vertical
' mapping.
Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Imports System.Drawing.Drawing2D

Partial Module MOD_Helical
    Partial Public Class Helical_Pile
        '0=both,  1=Losing,  2=Losing
        'elevation of point of penetration
        'Northing of point of penetration
        'Easting of point of penetration

        Public Sub drawStoneColumn(ByRef g As Graphics, ByRef NonHelicalSections As List(Of StoneColumnCalculator.StoneColumn), ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font, Optional ByVal LoadFromWizard As Boolean = False, Optional ByRef HasPlate As Boolean = False, Optional ByRef EmbedDX As Double = 0, Optional ByRef Bplate As Double = 0, Optional ByRef Tplate As Double = 0)
            ' Draws one filled quadrilateral per entry of Li, built from a start and an end
            ' distance measured from (X, Z) down the pile axis. Only the stage given by MyStage is
            ' checked for activity. Each shape is hatched in the colour of a soil layer and
            ' outlined in dark gray.
            Dim MyPen As New Pen(DimGray)
            Dim MySolidBrush As New SolidBrush(Black)

            Dim MyI2 As Integer
            Dim MyI3 As Integer
            Dim MyI4 As Integer
            Dim MyI5 As Integer

            Dim MyScaleX As Double = MyG.XScale
            Dim MyScaleY As Double = MyG.YScale

            ' Compute center of original circle
            Dim CenterX As Integer
            Dim CenterY As Integer

            Dim ReverseDirX As Integer
            Dim ReverseDirY As Integer

            Dim ReverseXmin As Double
            Dim ReverseYmin As Double

            ' When the X axis is reversed, Xmax becomes the origin and the sign flips. Example:
            ' Xmax=10, XScale=20, Xo=50, X=2 gives 50+(2-10)*(-1)*20 = 210.
            If MyG.ReverseXAxis = False Then
                ReverseDirX = 1
                ReverseXmin = MyG.Xmin
            Else
                ReverseDirX = -1
                ReverseXmin = MyG.Xmax
            End If

            ' Screen Y grows downward. With DrawCurve set, Ymax is the origin and the sign is -1,
            ' so higher elevations plot higher. Example: Ymax=0, YScale=10, Yo=20, Z=-3 gives
            ' 20+(-3-0)*(-1)*10 = 50.
            If MyG.DrawCurve = False Then
                ReverseDirY = 1
                ReverseYmin = MyG.Ymin
            Else
                ReverseDirY = -1
                ReverseYmin = MyG.Ymax
            End If

            ' Find VERTICES OF SINGLE STONE COLUMN
            Dim myVertices2 As Drawing.PointF
            Dim myVertices3 As Drawing.PointF
            Dim myVertices4 As Drawing.PointF
            Dim myVertices5 As Drawing.PointF


            ' Nothing is drawn for a stage that IsActive rejects.
            If IsActive(MyStage) = True Then
                ' Find VERTICES OF SINGLE STONE COLUMN
                Dim MY_HATCH As HatchBrush
                Dim MyPath As New GraphicsPath
                ' One GraphicsPath is reused for every section. It is reset at the start of each
                ' pass, so the shapes never accumulate.
                Dim Count As Integer = Li.Count

                ' The loop is 1-based, and every lookup uses i-1.
                For i = 1 To Count

                    ' EmbedFactor is non-zero only for the first section and only when HasPlate is
                    ' True. That section then starts EmbedDX*ConvDX closer to the head point.
                    Dim EmbedFactor As Double = 0.0
                    If i = 1 Then
                        If HasPlate = True Then
                            EmbedFactor = EmbedDX * MyI.ConvDX
                        End If
                    End If

                    ' Distances along the axis are projected onto the horizontal by
                    ' cos(Angle)*cos(AnglePlan) and onto the vertical by sin(Angle);
                    ' AnglePlan/360*2π converts degrees to radians. Example: Angle=60, AnglePlan=0
                    ' and a start distance of 4 give a horizontal offset of 2 and a vertical drop
                    ' of about 3.46.
                    MyI2 = CInt(Xo + (X - (Li(i - 1).Li - EmbedFactor) * Math.Cos(Angle * Math.PI / 180.0) * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI) - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
                    MyI3 = CInt(Yo + (Z - (Li(i - 1).Li - EmbedFactor) * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y
                    MyI4 = CInt(Xo + (X - Li(i - 1).Lf * Math.Cos(Angle * Math.PI / 180.0) * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI) - ReverseXmin) * ReverseDirX * MyScaleX) ' End.X 
                    MyI5 = CInt(Yo + (Z - Li(i - 1).Lf * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y

                    Dim D5 As Single
                    Dim D6 As Single 'In Inches
                    Dim myIndex As Single = i - 1
                    ' A tampered section gets separate widths at its two ends, marked top and
                    ' bottom by the trailing comments. The widths come from the section's getDside
                    ' or getDsideWiz, are converted with ConvDX, scaled to pixels and kept at
                    ' least 2 px.
                    If Li(myIndex).IsTampered = True Then
                        ' The wizard path calls getDsideWiz, which also receives the whole
                        ' NonHelicalSections list.
                        If LoadFromWizard = True Then


                            D5 = Math.Max((NonHelicalSections(Li(myIndex).NonHelicalIndex).getDsideWiz(NonHelicalSections, 0, Li(myIndex).PreviousSection, True) * MyI.ConvDX * MyScaleX), 2) 'Top
                            D6 = Math.Max((NonHelicalSections(Li(myIndex).NonHelicalIndex).getDsideWiz(NonHelicalSections, 1, 0, False) * MyI.ConvDX * MyScaleX), 2)  'bottom
                        Else

                            D5 = Math.Max((NonHelicalSections(Li(myIndex).NonHelicalIndex).getDside(0, Li(myIndex).PreviousSection, True) * MyI.ConvDX * MyScaleX), 2) 'Top
                            D6 = Math.Max((NonHelicalSections(Li(myIndex).NonHelicalIndex).getDside(1, 0, False) * MyI.ConvDX * MyScaleX), 2)  'bottom
                        End If

                    Else
                        ' A section that is not tampered gets one constant width: its Diameter
                        ' times MyScaleX, at least 2 px. The outline is then a parallelogram.
                        Dim CDiam As Double = Math.Max(NonHelicalSections(Li(myIndex).NonHelicalIndex).Diameter * MyScaleX, 2)
                        D5 = CDiam
                        D6 = CDiam
                    End If

                    ' The corners are pushed half a width to each side of the axis: by sin(Angle)
                    ' in X and by cos(Angle)*cos(AnglePlan) in Y. For a vertical pile (Angle=90)
                    ' the offset is purely horizontal, so the top and bottom edges come out flat.
                    ' Corners 2 and 3 flank the begin point; corners 4 and 5 flank the end point.
                    myVertices2.X = CSng(MyI2 - D5 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices2.Y = CSng(MyI3 - D5 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices3.X = CSng(MyI2 + D5 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices3.Y = CSng(MyI3 + D5 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices4.X = CSng(MyI4 - D6 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices4.Y = CSng(MyI5 - D6 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices5.X = CSng(MyI4 + D6 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices5.Y = CSng(MyI5 + D6 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    ' The corner order 2→3→5→4, closed back to 2, walks around the outline.
                    ' Connecting 3 to 4 instead would produce a self-crossing bow-tie.
                    MyPath.Reset()
                    MyPath.AddLine(myVertices2, myVertices3)      ' Top Section
                    MyPath.AddLine(myVertices3, myVertices5)      ' Bottom Section
                    MyPath.AddLine(myVertices5, myVertices4)      ' Bottom Section
                    MyPath.CloseFigure()            ' Vertical Right Section ... Closes shape, line back to beginning

                    ' DRAW SINGLE STONE COLUMN
                    Dim RefPoint1 As Drawing.PointF
                    RefPoint1.X = Math.Min(myVertices2.X, myVertices4.X)

                    If AnglePlan <> 0 Then
                        RefPoint1.Y = Math.Min(myVertices2.Y, myVertices4.Y)
                    Else
                        RefPoint1.Y = myVertices5.Y
                    End If

                    Dim RefPoint2 As Drawing.PointF
                    RefPoint2.X = Math.Max(myVertices3.X, myVertices5.X)
                    If AnglePlan <> 0 Then
                        RefPoint2.Y = Math.Max(myVertices3.Y, myVertices5.Y)
                    Else
                        RefPoint2.Y = myVertices5.Y
                    End If


                    Dim MaxWidth As Double = Math.Max(myVertices4.X, myVertices5.X)

                    ' The hatch colour comes from the project-level StoneColumnSections entry, not
                    ' from the NonHelicalSections argument. Its Zone supplies a soil index for
                    ' GetSoilIndexAtStage(0, 1), and that index selects the Sleeves layer whose
                    ' Color is used.
                    Dim myNonHelical1 As StoneColumnCalculator.StoneColumn = MOD_3D_Project.Project3D.StoneColumnSections(Li(myIndex).NonHelicalIndex)
                    Dim MySoil1 As EarthPressure.SoilLayer2 = MOD_3D_Project.Project3D.Sleeves(myNonHelical1.Zone.GetSoilIndexAtStage(0, 1))
                    MY_HATCH = New HatchBrush(HatchStyle.DottedDiamond, MySoil1.Color)
                    g.FillPath(MY_HATCH, MyPath)
                    g.DrawPath(Pens.DarkGray, MyPath)

                Next i
            End If

        End Sub


        ''' <summary>
        ''' Fills each shaft segment between consecutive stress points of pile MyN. The fill colour
        ''' comes from interpolatedColor applied to the segment's stress-check ratio. When
        ''' Show_MinMax is set, the largest ratio is also labelled next to its point.
        ''' </summary>
        Public Sub drawStoneColumnStressCheck(ByRef g As Graphics, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByVal MyN As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByRef MyFont As System.Drawing.Font)
            Dim MyPen As New Pen(DimGray)
            Dim MySolidBrush As New SolidBrush(Black)

            Dim MyI2 As Integer
            Dim MyI3 As Integer
            Dim MyI4 As Integer
            Dim MyI5 As Integer

            Dim MyScaleX As Double = MyG.XScale
            Dim MyScaleY As Double = MyG.YScale

            ' Compute center of original circle
            Dim CenterX As Integer
            Dim CenterY As Integer

            Dim ReverseDirY As Integer

            Dim ReverseXmin As Double
            Dim ReverseYmin As Double

            ' Here only the X origin depends on ReverseXAxis. The X mapping below applies no
            ' direction sign.
            If MyG.ReverseXAxis = False Then
                ReverseXmin = MyG.Xmin
            Else
                ReverseXmin = MyG.Xmax
            End If

            If MyG.DrawCurve = False Then
                ReverseDirY = 1
                ReverseYmin = MyG.Ymin
            Else
                ReverseDirY = -1
                ReverseYmin = MyG.Ymax
            End If

            ' Find VERTICES OF SINGLE STONE COLUMN
            Dim myVertices2 As Drawing.PointF
            Dim myVertices3 As Drawing.PointF
            Dim myVertices4 As Drawing.PointF
            Dim myVertices5 As Drawing.PointF


            If IsActive(MyN) = True Then
                ' Find VERTICES OF SINGLE STONE COLUMN
                Dim MY_HATCH As HatchBrush
                Dim MyPath As New GraphicsPath

                Dim MaxRAT As Double = 0
                Dim WhichMaxRAT As Integer = -1
                ' With points indexed 0..n, the loop draws n segments, each from point i-1 to
                ' point i. If only one point exists, the loop is skipped, WhichMaxRAT stays -1 and
                ' no label is drawn.
                Dim Count As Integer = RES.StressPoints(MyN).Z.GetUpperBound(0)

                For i = 1 To Count
                    '==========================================
                    ' 1 DRAW SINGLE STONE COLUMN
                    ' DRAW STONE COLUMN 2
                    ' -----------------------
                    ' Set path
                    Dim D5 As Single = RES.StressPoints(MyN).D_Shaft(i - 1) * MyScaleX
                    Dim D6 As Single = RES.StressPoints(MyN).D_Shaft(i) * MyScaleX

                    ' Segment ends come straight from the result coordinates, rather than from
                    ' distances along the axis as in drawStoneColumn.
                    MyI2 = CInt(Xo + (RES.StressPoints(MyN).X(i - 1) - ReverseXmin) * MyScaleX) ' Begin.X
                    MyI3 = CInt(Yo + (RES.StressPoints(MyN).Z(i - 1) - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y
                    MyI4 = CInt(Xo + (RES.StressPoints(MyN).X(i) - ReverseXmin) * MyScaleX) ' End.X
                    MyI5 = CInt(Yo + (RES.StressPoints(MyN).Z(i) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y

                    myVertices2.X = CSng(MyI2 - D5 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices2.Y = CSng(MyI3 - D5 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices3.X = CSng(MyI2 + D5 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices3.Y = CSng(MyI3 + D5 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices4.X = CSng(MyI4 - D6 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices4.Y = CSng(MyI5 - D6 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    myVertices5.X = CSng(MyI4 + D6 * Math.Sin(Angle * Math.PI / 180.0) / 2)
                    myVertices5.Y = CSng(MyI5 + D6 * Math.Cos(Angle * Math.PI / 180.0) / 2 * System.Math.Cos(AnglePlan / 360 * 2 * Math.PI))

                    MyPath.Reset()
                    MyPath.AddLine(myVertices2, myVertices3)      ' Top Section
                    MyPath.AddLine(myVertices3, myVertices5)      ' Bottom Section
                    MyPath.AddLine(myVertices5, myVertices4)      ' Bottom Section
                    MyPath.CloseFigure()            ' Vertical Right Section ... Closes shape, line back to beginning

                    ' DRAW SINGLE STONE COLUMN

                    Dim MyColor As System.Drawing.Color
                    ' Each segment takes the ratio stored at its lower index i. The strict
                    ' greater-than keeps the first of equal maxima. A ratio of zero or less never
                    ' becomes the maximum.
                    MyColor = ModMain.interpolatedColor(RES.StressPoints(MyN).PYpileRES(i).StressCheckP)
                    If RES.StressPoints(MyN).PYpileRES(i).StressCheckP > MaxRAT Then
                        MaxRAT = RES.StressPoints(MyN).PYpileRES(i).StressCheckP
                        WhichMaxRAT = i
                    End If
                    Dim myBrush As New SolidBrush(MyColor)
                    g.FillPath(myBrush, MyPath)

                Next i

                ' The label is placed one shaft diameter (in model units) to the right of the
                ' point with the largest ratio. The value is rounded to 3 decimals, so 0.87654
                ' shows as "RAT.max.rp=0.877".
                If (WhichMaxRAT >= 0) AndAlso (Show_MinMax = True) Then
                    Dim MaxIdx As Integer = WhichMaxRAT
                    MyI4 = CInt(Xo + (RES.StressPoints(MyN).X(MaxIdx) - ReverseXmin + RES.StressPoints(MyN).D_Shaft(MaxIdx)) * MyScaleX) ' End.X
                    MyI5 = CInt(Yo + (RES.StressPoints(MyN).Z(MaxIdx) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y
                    Dim MyString As String = "RAT.max.rp=" & Math.Round(MaxRAT, 3)
                    g.DrawString(MyString, MyFont, Brushes.Black, CSng(MyI4), CSng(MyI5))
                End If

            End If
        End Sub


        ''' <summary>
        ''' Rotates the point (xg, yg, zg) in place with two rotatePoint calls. The first uses
        ''' -(Angle-90) converted to radians, which is zero for Angle=90. The second uses AnglePlan
        ''' converted to radians. The inclination rotation is applied before the plan rotation.
        ''' </summary>
        Public Sub rotatePointPileAngles(ByRef xg As Double, ByRef yg As Double, ByRef zg As Double, ByRef xc As Double, ByRef yc As Double, ByRef zc As Double)
            rotatePoint(xg, yg, zg, 0, 0, 0, 0, -(Angle - 90) / 360 * 2 * Math.PI, 0)
            rotatePoint(xg, yg, zg, 0, 0, 0, 0, 0, AnglePlan / 360 * 2 * Math.PI)
        End Sub

        ''' <summary>
        ''' Dimensions the free length and the fixed length along the pile axis, splitting the fixed
        ''' part at the grout offset when a grout limit is set. Line spacing is taken from the
        ''' widest section referenced by Li.
        ''' </summary>
        Public Sub drawdimensionsNH(ByRef g As Graphics, ByRef NonHelicalSections As List(Of Object), ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font)
            Dim i As Integer

            Dim MyPen As New Pen(DimGray)
            Dim MySolidBrush As New SolidBrush(Black)

            Dim MyI1 As Integer
            Dim MyI2 As Integer
            Dim MyI3 As Integer
            Dim MyI4 As Integer
            Dim MyI5 As Integer
            Dim MyI6 As Integer
            Dim MyI7 As Integer

            Dim MyScaleX As Double = MyG.XScale
            Dim MyScaleY As Double = MyG.YScale


            ' Compute center of original circle
            Dim CenterX As Integer
            Dim CenterY As Integer

            Dim ReverseDirX As Integer
            Dim ReverseDirY As Integer

            Dim ReverseXmin As Double
            Dim ReverseYmin As Double

            If MyG.ReverseXAxis = False Then
                ReverseDirX = 1
                ReverseXmin = MyG.Xmin
            Else
                ReverseDirX = -1
                ReverseXmin = MyG.Xmax
            End If

            If MyG.DrawCurve = False Then
                ReverseDirY = 1
                ReverseYmin = MyG.Ymin
            Else
                ReverseDirY = -1
                ReverseYmin = MyG.Ymax
            End If

            ' Three points lie on the axis: the head point, the end of Lfree, and the end of
            ' Lfree+Lfix. These projections use Angle only, with no AnglePlan factor.
            MyI2 = CInt(Xo + (X - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            MyI3 = CInt(Yo + (Z - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y
            MyI4 = CInt(Xo + (X - Lfree * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' End.X
            MyI5 = CInt(Yo + (Z - Lfree * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y
            MyI6 = CInt(Xo + (X - (Lfree + Lfix) * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            MyI7 = CInt(Yo + (Z - (Lfree + Lfix) * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y

            ' NonHelicalSections is a List(Of Object), so with Option Strict Off, getDside is
            ' resolved at run time.
            Dim D_PZ As Double = 0
            Dim Count As Integer = Li.Count
            For i = 1 To Count
                D_PZ = Math.Max(D_PZ, NonHelicalSections(Li(i - 1).NonHelicalIndex).getDside())
            Next i
            ' Example: a widest getDside of 12 with ConvDX=1 and XScale=0.5 gives max(2, 6)+10 =
            ' 16 px. The length dimensions then sit at an offset of 66.
            D_PZ = Math.Max(2, D_PZ * MyI.ConvDX * MyScaleX) + 10

            ' Labels are rounded to 2 decimals and followed by the project length unit.
            If Lfree > 0 Then DrawDimension(g, MyI2, MyI3, MyI4, MyI5, 10, D_PZ + 50, Math.Round(Lfree, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
            If Lfix > 0 Then
                Dim resetlenght As Boolean
                Dim shaftGrout_X As Integer
                Dim shaftGrout_Z As Integer
                resetlenght = False
                ' The split applies only when the shaft is grouted, ShaftGroutLimitLength is
                ' non-zero and Lfree+Lfix-ShaftGrout_Offset is positive. Otherwise the whole fixed
                ' length gets one dimension.
                If ShaftIsGrouted = True Then

                    shaftGrout_X = MyI6
                    shaftGrout_Z = MyI7
                    Dim ColLength As Double = Lfree + Lfix - ShaftGrout_Offset
                    If (ShaftGroutLimitLength <> 0) And ColLength > 0 Then
                        ' The split point sits Lfree+Lfix-ShaftGrout_Offset from the head.
                        ' Example: Lfree=3, Lfix=5, Offset=2 put it at 6, so the dimensions read 3
                        ' (free), 3 (from 3 to 6) and 2 (from 6 to 8).
                        shaftGrout_X = CInt(Xo + (X - Math.Max(Lfree + Lfix - ShaftGrout_Offset, 0) * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' End.X 
                        shaftGrout_Z = CInt(Yo + (Z - Math.Max(Lfree + Lfix - ShaftGrout_Offset, 0) * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y

                        resetlenght = True

                    End If
                End If

                If resetlenght = False Then
                    DrawDimension(g, MyI4, MyI5, MyI6, MyI7, 10, D_PZ + 50, Math.Round(Lfix, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
                Else

                    Dim MylFillOverdrill As Double = Lfix - ShaftGrout_Offset
                    DrawDimension(g, MyI4, MyI5, shaftGrout_X, shaftGrout_Z, 10, D_PZ + 50, Math.Round(MylFillOverdrill, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)

                    ' The grout-offset dimension is drawn only for a positive offset.
                    If ShaftGrout_Offset > 0 Then
                        DrawDimension(g, shaftGrout_X, shaftGrout_Z, MyI6, MyI7, 10, D_PZ + 50, Math.Round(ShaftGrout_Offset, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
                    End If


                End If

            End If


        End Sub
        ''' <summary>
        ''' Dimensions a helical pile. The free and fixed lengths are handled as in
        ''' drawdimensionsNH. A chain of dimensions then runs between successive helix plates and
        ''' from the last plate back to the head point.
        ''' </summary>
        Public Sub DrawDimensions(ByRef g As Graphics,
                       ByVal MyTB As Helical_Anchor,
                       ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font)
            Dim i As Integer

            Dim MyPen As New Pen(DimGray)
            Dim MySolidBrush As New SolidBrush(Black)

            Dim MyI1 As Integer
            Dim MyI2 As Integer
            Dim MyI3 As Integer
            Dim MyI4 As Integer
            Dim MyI5 As Integer
            Dim MyI6 As Integer
            Dim MyI7 As Integer

            Dim MyScaleX As Double = MyG.XScale
            Dim MyScaleY As Double = MyG.YScale


            ' Compute center of original circle
            Dim CenterX As Integer
            Dim CenterY As Integer

            Dim ReverseDirX As Integer
            Dim ReverseDirY As Integer

            Dim ReverseXmin As Double
            Dim ReverseYmin As Double

            If MyG.ReverseXAxis = False Then
                ReverseDirX = 1
                ReverseXmin = MyG.Xmin
            Else
                ReverseDirX = -1
                ReverseXmin = MyG.Xmax
            End If

            If MyG.DrawCurve = False Then
                ReverseDirY = 1
                ReverseYmin = MyG.Ymin
            Else
                ReverseDirY = -1
                ReverseYmin = MyG.Ymax
            End If

            MyI2 = CInt(Xo + (X - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            MyI3 = CInt(Yo + (Z - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y
            MyI4 = CInt(Xo + (X - Lfree * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' End.X
            MyI5 = CInt(Yo + (Z - Lfree * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y
            MyI6 = CInt(Xo + (X - (Lfree + Lfix) * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            MyI7 = CInt(Yo + (Z - (Lfree + Lfix) * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y

            ' The spacing is based on the anchor's Dp, or on ShaftGroutDiameter when the shaft is
            ' grouted, whichever applies, widened to the largest plate diameter D.
            Dim D_PZ As Double = MyTB.Dp
            If (ShaftIsGrouted) Then
                D_PZ = ShaftGroutDiameter
            End If
            ' MyPlates(0) is read unconditionally further down, so this method expects at least
            ' one plate.
            For i = 0 To MyPlates.GetUpperBound(0)
                D_PZ = Math.Max(D_PZ, MyPlates(i).D)
            Next i
            D_PZ = Math.Max(2, D_PZ * MyI.ConvDX * MyScaleX) + 10

            If Lfree > 0 Then DrawDimension(g, MyI2, MyI3, MyI4, MyI5, 10, D_PZ + 50, Math.Round(Lfree, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
            If Lfix > 0 Then
                Dim resetlenght As Boolean
                Dim shaftGrout_X As Integer
                Dim shaftGrout_Z As Integer
                resetlenght = False
                If ShaftIsGrouted = True Then

                    shaftGrout_X = MyI6
                    shaftGrout_Z = MyI7
                    Dim ColLength As Double = Lfree + Lfix - ShaftGrout_Offset
                    If (ShaftGroutLimitLength <> 0) And ColLength > 0 Then
                        shaftGrout_X = CInt(Xo + (X - Math.Max(Lfree + Lfix - ShaftGrout_Offset, 0) * Math.Cos(Angle * Math.PI / 180.0) - ReverseXmin) * ReverseDirX * MyScaleX) ' End.X 
                        shaftGrout_Z = CInt(Yo + (Z - Math.Max(Lfree + Lfix - ShaftGrout_Offset, 0) * Math.Sin(Angle * Math.PI / 180.0) - ReverseYmin) * ReverseDirY * MyScaleY) ' End.Y

                        resetlenght = True

                    End If
                End If

                If resetlenght = False Then
                    DrawDimension(g, MyI4, MyI5, MyI6, MyI7, 10, D_PZ + 50, Math.Round(Lfix, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
                Else

                    Dim MylFillOverdrill As Double = Lfix - ShaftGrout_Offset
                    DrawDimension(g, MyI4, MyI5, shaftGrout_X, shaftGrout_Z, 10, D_PZ + 50, Math.Round(MylFillOverdrill, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)

                    If ShaftGrout_Offset > 0 Then
                        DrawDimension(g, shaftGrout_X, shaftGrout_Z, MyI6, MyI7, 10, D_PZ + 50, Math.Round(ShaftGrout_Offset, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
                    End If


                End If

            End If


            Dim TMP1_X As Integer
            Dim TMP1_Z As Integer
            Dim TMP2_X As Integer
            Dim TMP2_Z As Integer

            ' Plate-to-plate dimensions use the offset D_PZ, 50 px closer to the shaft than the
            ' length dimensions. This keeps the two sets of dimensions from overlapping.
            i = 0
            TMP1_X = CInt(Xo + (MyPlates(i).X - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            TMP1_Z = CInt(Yo + (MyPlates(i).Z - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y
            For i = 1 To MyPlates.GetUpperBound(0)
                TMP2_X = CInt(Xo + (MyPlates(i).X - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
                TMP2_Z = CInt(Yo + (MyPlates(i).Z - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y

                ' The spacing is the straight-line distance in the X-Z plane. Example: plates at
                ' (0,-5) and (0,-8) are 3 apart.
                Dim DIST As Double = Math.Sqrt((MyPlates(i).X - MyPlates(i - 1).X) ^ 2 + (MyPlates(i).Z - MyPlates(i - 1).Z) ^ 2)
                'distance between center of helix points
                DrawDimension(g, TMP2_X, TMP2_Z, TMP1_X, TMP1_Z, 10, D_PZ, Math.Round(DIST, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)
                ' The current plate's pixel position becomes the start of the next link in the
                ' chain.
                TMP1_X = TMP2_X
                TMP1_Z = TMP2_Z
            Next i
            ' The final dimension runs from the head point to the last plate, measured as a
            ' straight-line model distance. Example: a head at (0,0) and a last plate at (0,-8)
            ' give 8.
            i = MyPlates.GetUpperBound(0)
            TMP2_X = CInt(Xo + (MyPlates(i).X - ReverseXmin) * ReverseDirX * MyScaleX) ' Begin.X
            TMP2_Z = CInt(Yo + (MyPlates(i).Z - ReverseYmin) * ReverseDirY * MyScaleY) ' Begin.Y

            Dim DIST2 As Double = Math.Sqrt((MyPlates(i).X - Me.X) ^ 2 + (MyPlates(i).Z - Me.Z) ^ 2)
            DrawDimension(g, MyI2, MyI3, TMP2_X, TMP2_Z, 10, D_PZ, Math.Round(DIST2, 2) & " " & MOD_3D_Project.GeneralInfo.UnitL, Black, MyFont)

        End Sub

        ''' <summary>
        ''' Draws two rows of half-leader arrows, one on each side of the fixed length, to show
        ''' shaft friction. When OptShowTension is set, the arrows point the opposite way.
        ''' </summary>
        Public Sub DrawSideArrowNH(ByRef g As Graphics,
                       ByVal MyTB As Helical_Anchor,
                       ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As System.Drawing.Font, ByVal OptIncludeShaftFriction As Boolean, ByRef OptShowTension As Boolean)
            'HELICAL ELLIPSE

            ' Compute center of original circle
            Dim X1 As Double
            Dim Z1 As Double
            Dim X2 As Double
            Dim Z2 As Double
            Dim Ldist As Double

            ' With On Error Resume Next, a statement that raises a run-time error is skipped and
            ' execution continues with the next one.
            On Error Resume Next

            ' Nothing is drawn for an inactive stage, or when shaft friction is not included.
            If IsActive(MyStage) = False Then Exit Sub

            'if we choose not to include shaft friction
            If OptIncludeShaftFriction = False Then Exit Sub

            ' This mapping always subtracts Xmin and measures down from Ymax, regardless of the
            ' ReverseXAxis and DrawCurve settings. Point 1 is the bottom of the fixed length and
            ' point 2 is its top, at the end of Lfree.
            X1 = Xo + (X - (Lfree + Lfix) * Math.Cos(Angle * Math.PI / 180.0) - MyG.Xmin) * MyG.XScale
            X2 = Xo + (X - Lfree * Math.Cos(Angle * Math.PI / 180.0) - MyG.Xmin) * MyG.XScale
            Z1 = Yo + (MyG.Ymax - (Z - (Lfree + Lfix) * Math.Sin(Angle * Math.PI / 180.0))) * MyG.YScale
            Z2 = Yo + (MyG.Ymax - (Z - Lfree * Math.Sin(Angle * Math.PI / 180.0))) * MyG.YScale
            Ldist = Math.Sqrt((X2 - X1) ^ 2 + (Z2 - Z1) ^ 2)
            ' Adding π turns the angle from FindAnglefromX to face the opposite way along the
            ' axis.
            Dim MyAngle As Double = FindAnglefromX(X1, Z1, X2, Z2)
            MyAngle = MyAngle + Math.PI

            ' Assigning a Double to an Integer rounds to the nearest value, with halves going to
            ' the even number. Example: Ldist=95 gives 3 arrow stations, and Ldist=75 (2.5) gives
            ' 2.
            Dim QQ As Integer = Ldist / 30 '#of Queue to draw
            Dim xq As Double
            Dim zq As Double

            Dim Dcol As Single = 0 'get maximum diameter of segments
            Dim CDiam As Double
            Dim Sepa As Double
            For i = 1 To Li.Count 'get diameter of stone column

                ' The width is read from the module-level ModMain.NonHelicalSections, not from a
                ' parameter.
                Dcol = Math.Max(Dcol, ModMain.NonHelicalSections(Li(i - 1).NonHelicalIndex).getDside()) 'in inches

            Next i


            ' Example: Dcol=10, ConvDX=1 and XScale=2 give 20+6=26 px. That is halved to 13 px,
            ' placing each arrow row 13 px from the axis.
            CDiam = Dcol
            CDiam *= MyI.ConvDX 'convert to user units 
            CDiam *= MyG.XScale 'convert to  screen units
            CDiam += 6 ' separate arrows from concrete surface
            CDiam = Math.Max(CDiam, 4) / 2

            'THE DIAMETER IS TWO TIME THE DCOL
            Dim myPen As New Pen(Color.Violet, 2)

            ' Sepa is half the spacing between stations, but never below 5 px. Example: Ldist=95
            ' with QQ=3 gives about 15.8.
            Sepa = 0.5 * Ldist / QQ
            Dim Sepaangle As Double = MyAngle
            ' For tension the arrow heading turns by π, and the two rows swap their Boolean flags.
            ' Otherwise dir is True and dir2 keeps its default, False.
            If OptShowTension = True Then
                Sepaangle = Sepaangle + Math.PI
                'SEPARATION OF THE BRANCHES
            End If
            Sepa = Math.Max(Sepa, 5)

            ' The top point is shifted by Sepa along MyAngle before stations are stepped from it.
            X2 = X2 + Sepa * Math.Cos(MyAngle)
            Z2 = Z2 + Sepa * Math.Sin(MyAngle)
            Dim dir As Boolean = True
            Dim dir2 As Boolean
            If OptShowTension = True Then
                dir = False
                dir2 = True
            End If
            ' Station k2 lies k2/QQ of Ldist back along the axis from the shifted top point. It is
            ' then offset by ±CDiam along the perpendicular (sin, -cos), giving one arrow on each
            ' side.
            For k2 = 1 To QQ
                xq = X2 - Ldist * Math.Cos(MyAngle) * k2 / QQ + CDiam * Math.Sin(MyAngle)
                zq = Z2 - Ldist * Math.Sin(MyAngle) * k2 / QQ - CDiam * Math.Cos(MyAngle)
                DrawHalfLeader(g, xq, zq, Sepa, Sepaangle, 5, 0, " ", myPen, MyFont, dir)

                xq = X2 - Ldist * Math.Cos(MyAngle) * k2 / QQ - CDiam * Math.Sin(MyAngle)
                zq = Z2 - Ldist * Math.Sin(MyAngle) * k2 / QQ + CDiam * Math.Cos(MyAngle)
                DrawHalfLeader(g, xq, zq, Sepa, Sepaangle, 5, 0, " ", myPen, MyFont, dir2)


            Next ' k2

            ' The violet pen is created by this method and released here.
            myPen.Dispose()

        End Sub

    End Class
End Module
