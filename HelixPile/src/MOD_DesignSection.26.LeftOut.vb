' Builds pile-cap footings in three layouts from a prototype pile: a rectangular grid, a
' three-pile triangle and concentric circular rings. It also holds design-section helpers for
' earthquake coefficients, model extents, result plot scaling, cost, report flags, water, waves,
' floods and loads. Each cap builder follows the same steps: size the footing stages, take the
' shaft width from the pile type, widen it to the largest helix plate for helical piles, place the
' piles, then mark stages 0 through GetNumberOfStages active. ResizeForPileCaps reads the footings
' already in Footings and widens the project bounds and every stage's LeftSurface around them.
' Several helpers read Supports(0), so they need at least one support.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports HelixCommon
Imports HelixPile.MODmember
Imports HelixShaft
Imports HelixWall
Imports OpenTK
Imports System.Text.Json
Imports DeepFND

Partial Module MOD_DesignSection
    Partial Public Class DesignSection

        ''' <summary>
        ''' Grid spacing comes from pile size times SpaceFactor, and the cap size follows from that.
        ''' Example: Dp 0.5 with a 1.0 plate and SpaceFactor 3 gives 3.0 spacing; overhang is min(3,
        ''' 1.0) + 0.5 = 1.5; with nX = 3 the width is 2*3.0 + 1.5 = 7.5, and thickness is
        ''' max(Round(0.75), 3) = 3.
        ''' </summary>
        Public Function GenRectPileCapIfNotExists(ByRef nX As Integer, ByRef ny As Integer, ByVal SpaceFactor As Double, ByRef ProtoPile As Helical_Pile) As FootingModule.Footing
            Dim FF As New FootingModule.Footing(False)
            Dim myDside As Double
            Dim x_MyPile As Double
            Dim y_MyPile As Double
            Dim Padding As Double
            Dim OverHang As Double
            Dim i As Integer
            ' The stage count passed here is also the inclusive upper bound of the IsActive loop
            ' at the end.
            FF.RedimStages(GetNumberOfStages, False)
            ' Shape is set to circular while the piles are generated and is only switched to
            ' rectangular afterwards.
            FF.Shape = FootingModule.Footing.ShapeCircular

            '  Evaluating Dside of shaft
            If ProtoPile.IsHelical Then
                ' Helical piles take their shaft width from the anchor's Dp; every other pile type
                ' uses the first segment's section and its preceding section.
                myDside = ModMain.HelicalAnchors(ProtoPile.Index).Dp * ProjectInfo.ConvDX
            Else
                myDside = ModMain.NonHelicalSections(ProtoPile.Li(0).NonHelicalIndex).getDside(0, ProtoPile.Li(0).PreviousSection, True) * ProjectInfo.ConvDX
            End If

            '  Cheking the maximum ith of additional plates 
            x_MyPile = myDside
            ' For helical piles the spacing base becomes the largest plate diameter Dh whenever a
            ' plate is wider than the shaft.
            If ProtoPile.IsHelical Then
                For i = 0 To ModMain.HelicalAnchors(ProtoPile.Index).MyPlates.GetUpperBound(0)
                    x_MyPile = Math.Max(x_MyPile, ModMain.HelicalAnchors(ProtoPile.Index).MyPlates(i).Dh * ProjectInfo.ConvDX)
                Next
            End If

            '  Calculating spaceing using the spacing factor
            x_MyPile = Math.Round(SpaceFactor * x_MyPile, 3)
            ' Both directions use the same spacing; there is no separate Y factor.
            y_MyPile = x_MyPile

            'calculating padding
            Padding = Supports(0).MyPile.GetLength()
            ' The layout is built from ProtoPile; the padding comes from the first support's pile.
            ' Supports must hold at least one entry.
            FF.GenerateRectPileCap(nX, ny, x_MyPile, y_MyPile, Padding, ProtoPile)

            'Assigning initialvalues for cap
            OverHang = 3.0
            ' When UnitSystem is above 1, the smaller default overhang is used.
            If ProjectInfo.UnitSystem > 1 Then
                OverHang = 1.0
            End If
            ' The edge overhang is capped at twice the shaft width, rounded to one decimal, and
            ' the shaft width is then added on top.
            OverHang = Math.Min(OverHang, Math.Round(2 * myDside, 1))

            OverHang = OverHang + myDside
            FF.Shape = FootingModule.Footing.ShapeRectangular
            ' The spacing is rounded again to one decimal here, so the cap width can differ
            ' slightly from the three-decimal spacing the piles were placed with.
            FF.BaseWidthX = Math.Round((nX - 1) * Math.Round(x_MyPile, 1) + OverHang, 2)
            FF.BaseWidthY = Math.Round((ny - 1) * Math.Round(y_MyPile, 1) + OverHang, 2)
            FF.Thickness = 1.0
            Dim Tmin As Double
            Tmin = 3
            If (ProjectInfo.UnitSystem > 1) Then
                Tmin = 0.9
            End If
            ' Thickness is 1.5 times the shaft width rounded to a whole number but never below
            ' Tmin, which replaces the 1.0 set just above.
            FF.Thickness = Math.Max(Math.Round(myDside * 1.5, 0), Tmin)

            For i = 0 To GetNumberOfStages()
                FF.IsActive(i) = True
            Next

            GenRectPileCapIfNotExists = FF

        End Function


        ''' <summary>
        ''' Works backwards from a given cap size Bx by By: the edge overhang is fixed first, and
        ''' the pile spacing fills what is left. Example: largest plate 1.0 and UnitSystem not above
        ''' 1 give an overhang of max(1.0, 0.5) + 0.5 = 1.5; with Bx = 10 and nX = 3 the spacing is
        ''' (10 - 3) / 2 = 3.5.
        ''' </summary>
        Public Function GenRectPileCapFixedDimensions(ByRef nX As Integer, ByRef ny As Integer, ByRef Bx As Double, ByRef By As Double, ByRef ProtoPile As Helical_Pile) As FootingModule.Footing
            Dim FF As New FootingModule.Footing(False)
            Dim myDside As Double
            Dim x_MyPile As Double
            Dim Padding As Double
            Dim OverHang As Double
            Dim i As Integer


            Dim y_MyPile As Double
            FF.RedimStages(GetNumberOfStages, False)
            FF.Shape = FootingModule.Footing.ShapeCircular

            '  Evaluating Dside of shaft
            Select Case ProtoPile.GeneralType
                ' This branch calls getDside with False, while the other cap builders pass True. A
                ' GeneralType matching no case leaves myDside at 0, so the thickness falls back to
                ' Tmin.
                Case Is = Helical_Pile.GeneralType_PILE
                    myDside = ModMain.NonHelicalSections(ProtoPile.Li(0).NonHelicalIndex).getDside(0, ProtoPile.Li(0).PreviousSection, False) * ProjectInfo.ConvDX
                Case Is = Helical_Pile.GeneralType_HELICAL
                    myDside = ModMain.HelicalAnchors(ProtoPile.Index).Dp * ProjectInfo.ConvDX
                Case Is = Helical_Pile.GeneralType_STONECOLUMN
                    ' Stone-column diameters are used as stored, without the ConvDX factor applied
                    ' to the other types.
                    myDside = MOD_3D_Project.Project3D.StoneColumnSections(ProtoPile.Li(0).NonHelicalIndex).Diameter
            End Select

            '  Cheking the maximum ith of additional plates 
            x_MyPile = myDside
            If ProtoPile.IsHelical Then
                For i = 0 To ModMain.HelicalAnchors(ProtoPile.Index).MyPlates.GetUpperBound(0)
                    x_MyPile = Math.Max(x_MyPile, ModMain.HelicalAnchors(ProtoPile.Index).MyPlates(i).Dh * ProjectInfo.ConvDX)
                Next
            End If

            '  Getting spaceing of the plates
            OverHang = 1.0
            If ProjectInfo.UnitSystem > 1 Then
                OverHang = 0.3
            End If
            ' The overhang is at least half the widest plate or shaft, then half that width is
            ' added, so the pile edge stays clear of the cap edge.
            OverHang = Math.Max(OverHang, Math.Round(0.5 * x_MyPile, 1))
            OverHang = OverHang + x_MyPile / 2

            ' A single row or column gets zero spacing, which avoids dividing by nX - 1 = 0.
            If nX = 1 Then
                x_MyPile = 0
            Else
                x_MyPile = Math.Round((Bx - OverHang * 2) / (nX - 1), 3)
            End If

            If ny = 1 Then
                y_MyPile = 0
            Else
                y_MyPile = Math.Round((By - OverHang * 2) / (ny - 1), 3)
            End If


            'calculating padding
            Padding = Supports(0).MyPile.GetLength()
            ' The piles are placed with the derived spacing, and BaseWidthX and BaseWidthY are
            ' then set to exactly Bx and By.
            FF.GenerateRectPileCap(nX, ny, x_MyPile, y_MyPile, Padding, ProtoPile)  'Modified April 2019, moved to have Bx=Lx
            'Modified August 2023
            If nX = 1 Or ny = 1 Then
                For Each F As FootingModule.FootingPile In FF.Piles
                    F.PileIsFixed = True
                Next
                FF.PilesAreFixed = True
            End If
  
            'Assigning initialvalues for cap
            FF.Shape = FootingModule.Footing.ShapeRectangular
            FF.BaseWidthX = Bx
            FF.BaseWidthY = By

            FF.Thickness = 1.0
            Dim Tmin As Double
            Tmin = 3
            If (ProjectInfo.UnitSystem > 1) Then
                Tmin = 0.9
            End If
            FF.Thickness = Math.Max(Math.Round(myDside * 1.5, 0), Tmin)

            For i = 0 To GetNumberOfStages()
                FF.IsActive(i) = True
            Next

            GenRectPileCapFixedDimensions = FF
        End Function
        ''' <summary>
        ''' Places three piles in a triangle inside a Bx by By cap whose edge is pulled in by the
        ''' shaft width and SideOffset. Example: Bx = 6, myDside = 1, SideOffset = 0.5 gives Xtri =
        ''' 4.5 and X positions -1.5, -1.5 and 3.0. These average to 0, so the triangle's centroid
        ''' lies on the local origin.
        ''' </summary>
        Public Function GenPileCapTriangular(ByRef Bx As Double, ByRef By As Double, ByRef SideOffset As Double, ByRef ProtoPile As Helical_Pile, ByRef XpileCap As Double, ByRef YpileCap As Double) As FootingModule.Footing
            Dim FF As New FootingModule.Footing(False)
            Dim myDside As Double
            Dim PileLength As Double
            Dim Xtri As Double
            Dim Ytri As Double
            Dim i As Integer
            FF.RedimStages(GetNumberOfStages, False)
            ' The footing is tagged with DesignCase2 as its shape instead of a rectangular or
            ' circular one.
            FF.Shape = FootingModule.Footing.DesignCase2

            Select Case ProtoPile.GeneralType
                Case Helical_Pile.GeneralType_PILE
                    myDside = ModMain.NonHelicalSections(ProtoPile.Li(0).NonHelicalIndex).getDside(0, ProtoPile.Li(0).PreviousSection, True) * ProjectInfo.ConvDX
                Case Helical_Pile.GeneralType_HELICAL
                    myDside = ModMain.HelicalAnchors(ProtoPile.Index).Dp * ProjectInfo.ConvDX
                Case Helical_Pile.GeneralType_STONECOLUMN
                    myDside = MOD_3D_Project.Project3D.StoneColumnSections(ProtoPile.Li(0).NonHelicalIndex).Diameter
            End Select
            'Checking for additional plates
            Dim x_MyPile As Double
            x_MyPile = myDside
            If ProtoPile.IsHelical Then
                For i = 0 To ModMain.HelicalAnchors(ProtoPile.Index).MyPlates.GetUpperBound(0)
                    x_MyPile = Math.Max(x_MyPile, ModMain.HelicalAnchors(ProtoPile.Index).MyPlates(i).Dh * ProjectInfo.ConvDX)
                Next
            End If
            ' Pile length becomes each node's Z below, so all three piles share the prototype's
            ' length.
            PileLength = ProtoPile.GetLength
            Xtri = Bx - myDside - SideOffset
            Ytri = By - myDside - SideOffset

            FF.BaseWidthX = Bx
            FF.BaseWidthY = By
            ' SideOffset is also stored as the footing's Eccentricity.
            FF.Eccentricity = SideOffset

            ' Default for Pile cap thickness
            FF.Thickness = 1.0

            ' Estimating Pile Locations
            Dim PileLocations As New List(Of SlabReinforcement.SlabPoint)
            Dim TempNode(2) As SlabReinforcement.SlabPoint
            TempNode(0) = New SlabReinforcement.SlabPoint
            TempNode(1) = New SlabReinforcement.SlabPoint
            TempNode(2) = New SlabReinforcement.SlabPoint

            ' The two left nodes sit at plus and minus half of Ytri. The third node only gets an X
            ' here, so its Y is whatever a new SlabPoint holds.
            TempNode(0).X = Math.Round(-Xtri / 3, 3)
            TempNode(0).Y = Math.Round(+Ytri / 2, 3)
            TempNode(1).X = Math.Round(-Xtri / 3, 3)
            TempNode(1).Y = Math.Round(-Ytri / 2, 3)
            TempNode(2).X = Math.Round(Xtri * 2.0 / 3.0, 3)
            For i = 0 To 2
                TempNode(i).Z = PileLength
                PileLocations.Add(TempNode(i))
            Next
            ' All three positions are added in one call, relative to the local origin, and the cap
            ' is moved to XpileCap, YpileCap afterwards.
            FF.AddListOfPilesAtPositions(PileLocations, ProtoPile, 0)
            For i = 0 To GetNumberOfStages()
                FF.IsActive(i) = True
            Next
            FF.CenterX = XpileCap
            FF.CenterY = YpileCap
            GenPileCapTriangular = FF
        End Function

        ''' <summary>
        ''' Fills a circular cap of diameter D1 with rings of piles, from the outer ring inwards,
        ''' plus a centre pile when more than one ring fits. Example: D1 = 10, myDside = 1,
        ''' SideClear = 0.5, plate 1.0 and factor 3 give an outer radius of 4.0 and a spacing of
        ''' 3.0, so cMax = Int(4/3) = 1. The outer ring gets 8 piles, the ring at radius 2 gets 4,
        ''' and a centre pile is added.
        ''' </summary>
        Public Function GenPileCapCircular(ByRef D1 As Double, ByRef PileSpaceFactor As Double, ByRef SideClear As Double, ByRef ProtoPile As Helical_Pile, ByRef XpileCap As Double, ByRef YpileCap As Double) As FootingModule.Footing
            Dim FF As New FootingModule.Footing(False)
            Dim PileSpacingCalculated As Double
            Dim myDside As Double
            Dim cSpace As Double, dSpace As Double
            Dim TempArray() As Double
            Dim cMax As Integer
            Dim PileLength As Double
            Dim x_MyPile As Double
            Dim i As Integer, c As Integer, k As Integer
            Dim temp As Integer

            FF.RedimStages(GetNumberOfStages, False)
            FF.Radius = D1 / 2

            Select Case ProtoPile.GeneralType
                Case Helical_Pile.GeneralType_PILE
                    myDside = ModMain.NonHelicalSections(ProtoPile.Li(0).NonHelicalIndex).getDside(0, ProtoPile.Li(0).PreviousSection, True) * ProjectInfo.ConvDX
                Case Helical_Pile.GeneralType_HELICAL
                    myDside = ModMain.HelicalAnchors(ProtoPile.Index).Dp * ProjectInfo.ConvDX
                Case Helical_Pile.GeneralType_STONECOLUMN
                    myDside = MOD_3D_Project.Project3D.StoneColumnSections(ProtoPile.Li(0).NonHelicalIndex).Diameter
            End Select

            'Checking for additional plates
            x_MyPile = myDside
            If ProtoPile.IsHelical Then
                For i = 0 To ModMain.HelicalAnchors(ProtoPile.Index).MyPlates.GetUpperBound(0)
                    x_MyPile = Math.Max(x_MyPile, ModMain.HelicalAnchors(ProtoPile.Index).MyPlates(i).Dh * ProjectInfo.ConvDX)
                Next
            End If
            PileLength = ProtoPile.GetLength
            ' The ring radius keeps the pile shaft and SideClear inside the cap edge; dSpace keeps
            ' this outer radius for the inner-ring formula.
            cSpace = Math.Round(D1 / 2 - myDside / 2 - SideClear, 3)
            dSpace = cSpace
            PileSpacingCalculated = x_MyPile * PileSpaceFactor


            ' cMax is how many spacings fit across the radius. The loop runs cMax + 1 times, so a
            ' single ring is still placed when cMax is 0.
            cMax = Int(cSpace / PileSpacingCalculated)
            For c = 0 To Math.Max(cMax, 0)
                Dim DeltaANG As Double
                Dim ni As Integer
                ' This is the angle whose chord on a ring of radius cSpace equals the pile
                ' spacing. It is turned into a whole pile count, and the angles are then spread
                ' evenly as 2πk/ni so the ring closes without a gap.
                DeltaANG = 2 * Math.Asin(PileSpacingCalculated / (2 * cSpace))
                ni = CInt(2 * Math.PI / DeltaANG)
                DeltaANG = 2 * Math.PI / ni

                ReDim TempArray(ni - 1)
                For k = 0 To ni - 1
                    TempArray(k) = 2 * Math.PI * k / ni
                Next

                ' Each ring is centred on the cap's local origin at the current radius cSpace.
                FF.AddListOfPilesAtAngularIntervals(0.0, 0.0, TempArray, cSpace, ProtoPile, temp)
                If cMax > 0 Then
                    ' The next ring radius steps down in equal fractions of the outer radius,
                    ' dSpace*(cMax - c)/(cMax + 1). After the last ring it reaches 0, and that
                    ' value is not used.
                    cSpace = dSpace * (cMax - c) / (cMax + 1)
                End If
            Next

            ' The centre pile is added only when there are inner rings. A single-ring cap has no
            ' pile at the centre.
            If cMax >= 1 Then
                Dim TempNode As New List(Of SlabReinforcement.SlabPoint)
                Dim Temp1 As New SlabReinforcement.SlabPoint
                Temp1.X = 0
                Temp1.Y = 0
                TempNode.Add(Temp1)
                FF.AddListOfPilesAtPositions(TempNode, ProtoPile, temp)
            End If

            For temp = 0 To GetNumberOfStages()
                FF.IsActive(temp) = True
            Next
            FF.CenterX = XpileCap
            FF.CenterY = YpileCap
            GenPileCapCircular = FF
        End Function

        Public Sub AddPileCapFromCustomLine(ByRef tempLine As SurfaceLineModule.SurfaceLine)
        End Sub


        ''' <summary>
        ''' Horizontal X earthquake coefficient for stage MyN, scaled by the first load case's F_EQ,
        ''' or by FS_EQ.ValMax when IsActive6 is set. A stage with EQ_Use off returns 0. Example:
        ''' EQ_ax 0.2 with factor 1.5 returns 0.3.
        ''' </summary>
        Public Function Return_EQx(ByRef MyN As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim Myfactor As Double
            If Not Stages(MyN).EQ_Use Then
                Return_EQx = 0
                Exit Function
            End If

            Myfactor = tempUserCode.Cases(0).F_EQ
            If tempUserCode.IsActive6 Then
                Myfactor = tempUserCode.Cases(0).FS_EQ.ValMax
            End If
            Return_EQx = Stages(MyN).EQ_ax * Myfactor
        End Function
        ''' <summary>
        ''' Same rule as Return_EQx, applied to the stage's EQ_ay.
        ''' </summary>
        Public Function Return_EQy(ByRef MyN As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim Myfactor As Double
            If Not Stages(MyN).EQ_Use Then
                Return_EQy = 0
                Exit Function
            End If

            Myfactor = tempUserCode.Cases(0).F_EQ
            If tempUserCode.IsActive6 Then
                Myfactor = tempUserCode.Cases(0).FS_EQ.ValMax
            End If
            Return_EQy = Stages(MyN).EQ_ay * Myfactor
        End Function
        ''' <summary>
        ''' Same rule as Return_EQx, applied to the stage's EQ_az.
        ''' </summary>
        Public Function Return_EQz(ByRef MyN As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim Myfactor As Double
            If Not Stages(MyN).EQ_Use Then
                Return_EQz = 0
                Exit Function

            End If
            Myfactor = tempUserCode.Cases(0).F_EQ
            If tempUserCode.IsActive6 Then
                Myfactor = tempUserCode.Cases(0).FS_EQ.ValMax
            End If
            Return_EQz = Stages(MyN).EQ_az * Myfactor
        End Function

        ''' <summary>
        ''' Grows the project's left, right and bottom limits so that every footing, with a margin,
        ''' and every pile tip lie inside the model. The limits are only ever pushed outwards.
        ''' </summary>
        Public Sub ResizeForPileCaps()
            Dim MinZ As Double
            Dim MinX As Double
            Dim MaxX As Double
            Dim Xo, Xoo As Double

            MinZ = ProjectInfo.Bottom
            MinX = ProjectInfo.Left
            MaxX = ProjectInfo.Right
            Xo = MinX
            Xoo = MaxX

            Dim ThisFooting As FootingModule.Footing
            For Each ThisFooting In Footings
                Dim ThisOverhang As Double
                ' The side margin is three cap thicknesses rounded to a whole number; piles get
                ' six times that below their tip. Example: thickness 3 gives 9 sideways and 54
                ' below the tip.
                ThisOverhang = Math.Round(ThisFooting.Thickness * 3, 0)
                MinX = Math.Min(MinX, ThisFooting.ReturnMinX() - ThisOverhang)
                MaxX = Math.Max(MaxX, ThisFooting.ReturnMaxX() + ThisOverhang)
                MinZ = Math.Min(MinZ, ThisFooting.BaseElevation)
                For Each E In ThisFooting.Piles
                    MinZ = Math.Min(MinZ, E.GetPileTipElevation() - ThisOverhang * 6)
                Next
            Next

            ' Each side that needs widening moves out by a further Xspace, rounded to whole
            ' units. A side that does not need widening is left as it is.
            If Xo > MinX Or Xoo < MaxX Then
                Dim Xspace As Double
                Xspace = 10
                If ProjectInfo.UnitSystem > 1 Then
                    Xspace = 3
                End If
                If Xo > MinX Then
                    MinX = Math.Round(MinX - Xspace, 0)
                    For k = 0 To Stages.Count - 1
                        Dim lastindex As Integer
                        lastindex = Stages(k).LeftSurface.Count
                        ' LeftSurface is an array grown by one slot. Existing points are shifted
                        ' up one place so the new point can go at index 0.
                        ReDim Preserve Stages(k).LeftSurface(lastindex)
                        For i = lastindex To 1 Step -1
                            Stages(k).LeftSurface(i) = Stages(k).LeftSurface(i - 1)
                        Next
                        Stages(k).LeftSurface(0).X = MinX
                        ' The new first point copies the height of the old first point, which is
                        ' now at index 1, so the ground surface extends flat to the new edge.
                        Stages(k).LeftSurface(0).Y = Stages(k).LeftSurface(1).Y
                    Next

                    ProjectInfo.Left = MinX
                    MyInfo.Left = MinX
                    GlobalXY.Xmin = MinX

                End If

                If Xoo < MaxX Then
                    MaxX = Math.Round(MaxX + Xspace, 0)

                    For k = 0 To Stages.Count - 1
                        Dim lastindex As Integer
                        lastindex = Stages(k).LeftSurface.Count
                        ReDim Preserve Stages(k).LeftSurface(lastindex)
                        ' The right-side extension also goes into LeftSurface, as a point appended
                        ' after the last one at the height of the previous last point.
                        Stages(k).LeftSurface(lastindex).X = MaxX
                        Stages(k).LeftSurface(lastindex).Y = Stages(k).LeftSurface(lastindex - 1).Y
                    Next

                    ProjectInfo.Right = MaxX
                    MyInfo.Right = MaxX
                    GlobalXY.Xmax = MaxX

                End If
            End If

            ' The bottom is lowered only when footings or pile tips reach below it. Top is copied
            ' into MyInfo and GlobalXY at the same time, so the plot's vertical range stays
            ' consistent.
            If MinZ < ProjectInfo.Bottom Then
                ProjectInfo.Bottom = MinZ
                MyInfo.Bottom = MinZ
                MyInfo.Top = ProjectInfo.Top
                GlobalXY.Ymin = MinZ
                GlobalXY.Ymax = ProjectInfo.Top
            End If

            ' MyInfo.Left is set again here so it matches ProjectInfo.Left even when no widening
            ' happened.
            MyInfo.Left = ProjectInfo.Left
        End Sub

        ''' <summary>
        ''' MySlabFEMresults selects the plotted quantity. Its range across all footings is written
        ''' to yAxisMin and yAxisMax, and the returned scale is MyHeight divided by that range.
        ''' Example: Dz between -0.02 and 0 with height 200 gives 10000. Any other selection returns
        ''' 1 and leaves the axis limits untouched.
        ''' </summary>
        Public Function ReturnResultDrawScalePileCaps(ByRef MySlabFEMresults As Integer, ByRef MyHeight As Integer, ByRef yAxisMin As Double, ByRef yAxisMax As Double) As Double
            ''This function returns the drawing scale for the pile cap results
            Dim scaling As Double = 1
            Select Case MySlabFEMresults
                Case 3
                    Dim DzMin, DzMax As Double
                    ' ModelType 0 reads each footing's own RES results; any other model type reads
                    ' the matching pile group in systematicFEMmodel by the footing's id.
                    If ModelType = 0 Then
                        For Each F In Footings
                            DzMax = Math.Max(F.RES.Axial.MaxDz, DzMax)
                            ' The min and max start at 0, so the plotted range always includes
                            ' zero. A zero range leaves the scale at 1.
                            DzMin = Math.Min(F.RES.Axial.MinDz, DzMin)
                        Next
                    Else
                        For Each F In Footings
                            DzMax = Math.Max(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.Dzmax, DzMax)
                            DzMin = Math.Min(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.Dzmin, DzMin)
                        Next
                    End If

                    yAxisMin = DzMin
                    yAxisMax = DzMax
                    If (yAxisMax > yAxisMin) Then
                        scaling = MyHeight / Math.Abs(yAxisMax - yAxisMin)
                    Else
                    End If


                Case 4 To 5
                    Dim q1max, q1min As Double
                    If ModelType = 0 Then
                        For Each F In Footings
                            q1max = Math.Max(F.RES.Axial.MaxSlabLoad, q1max)
                            q1min = Math.Min(F.RES.Axial.MinSlabLoad, q1min)
                        Next

                        ' Cases 4 and 5 share one axis, so two result families are merged into a
                        ' single min and max.
                        For Each F In Footings
                            q1max = Math.Max(F.RES.Axial.MaxSlabStress, q1max)
                            q1min = Math.Min(F.RES.Axial.MinSlabStress, q1min)
                        Next
                    Else
                        For Each F In Footings
                            q1max = Math.Max(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.q1max, q1max)
                            q1min = Math.Min(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.q1min, q1min)
                        Next
                        For Each F In Footings
                            q1max = Math.Max(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.q2max, q1max)
                            q1min = Math.Min(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.q2min, q1min)
                        Next
                    End If

                    yAxisMin = q1min
                    yAxisMax = q1max
                    If (yAxisMax > yAxisMin) Then
                        scaling = MyHeight / Math.Abs(yAxisMax - yAxisMin)
                    Else
                    End If

                Case 6 To 7
                    Dim m11max, m11min As Double
                    If ModelType = 0 Then
                        For Each F In Footings
                            m11max = Math.Max(F.RES.Axial.MaxStrain, m11max)
                            m11min = Math.Min(F.RES.Axial.MinStrain, m11min)
                        Next
                        ' Cases 6 and 7 likewise merge two result families into one range.
                        For Each F In Footings
                            m11max = Math.Max(F.RES.Axial.MaxPressure, m11max)
                            m11min = Math.Min(F.RES.Axial.MinPressure, m11min)
                        Next
                    Else
                        For Each F In Footings
                            m11max = Math.Max(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.m11max, m11max)
                            m11min = Math.Min(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.m11min, m11min)
                        Next

                        For Each F In Footings
                            m11max = Math.Max(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.m22max, m11max)
                            m11min = Math.Min(systematicFEMmodel.pilegroups(F.id).slab.PileCapResults.m22min, m11min)
                        Next
                    End If
                    yAxisMin = m11min
                    yAxisMax = m11max
                    If (yAxisMax > yAxisMin) Then
                        scaling = MyHeight / Math.Abs(yAxisMax - yAxisMin)
                    Else
                    End If
                Case 8
                    Dim rmax, rmin As Double
                    ' Reactions are always read from each footing's own RES, whatever the
                    ' ModelType.
                    For Each F In Footings
                        rmax = Math.Max(F.RES.Axial.MaxReaction, rmax)
                        rmin = Math.Min(F.RES.Axial.MinReaction, rmin)
                    Next
                    ' The reaction axis always starts at 0, and the scale is negated at the end,
                    ' so reactions plot in the opposite direction.
                    rmin = 0
                    yAxisMin = rmin
                    yAxisMax = rmax
                    If (yAxisMax > yAxisMin) Then
                        scaling = MyHeight / Math.Abs(yAxisMax - yAxisMin)
                    End If
                    scaling = -1 * scaling
            End Select

            ReturnResultDrawScalePileCaps = scaling
        End Function


        ''' <summary>
        ''' Without a declared type the result is an Object. Only single-pile mode has a cost, taken
        ''' from the first support's pile; every other mode returns 0.
        ''' </summary>
        Public Function CalculateCost()
            ''This function returns the building cost of a design section

            If DeepFNDanalysisMode = enumDeepFNDAnalysisMode.SinglePile Then
                CalculateCost = Supports(0).MyPile.calculateCost

            Else
                CalculateCost = 0
            End If
        End Function
        ''' <summary>
        ''' Follows the same mode rule as CalculateCost, using the first support pile's cost
        ''' gradient.
        ''' </summary>
        Public Function CalculateCostGradient()
            If DeepFNDanalysisMode = enumDeepFNDAnalysisMode.SinglePile Then
                CalculateCostGradient = Supports(0).MyPile.CalculatesinglepileCostGradient
            Else
                CalculateCostGradient = 0
            End If
        End Function

        ''' <summary>
        ''' Copies each stage's IncludeInReport flag into DS by stage index. An exception, such as
        ''' DS having fewer stages, stops the copy silently and keeps the flags already copied.
        ''' </summary>
        Public Sub CopyReportStatusToDS(ByRef DS As DesignSection)
            Try
                For i = 0 To GetNumberOfStages()
                    DS.Stages(i).IncludeInReport = Stages(i).IncludeInReport
                Next
            Catch ex As Exception
                'nothing to do
            End Try
        End Sub

        Public Sub SetWaterElevationsForFloods()
            For i = 0 To GetNumberOfStages()
                ' Each stage is adjusted with its own WaterData.
                MODwater.AdjustWaterElevationsForFlooding(Stages(i), Stages(i).WaterData)
            Next
        End Sub

        ''' <summary>
        ''' True only when drawing is requested and the stage's wave design method is above 0.
        ''' </summary>
        Public Function HasWaves(ByRef MyN As Integer, Optional DrawWavesB As Boolean = True) As Boolean
            If Not DrawWavesB Then
                Return False
            ElseIf Stages(MyN).WaveSettings.DesignMethod > 0 Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' True only when drawing is requested and the stage's flood calculation mode is above 0.
        ''' </summary>
        Public Function HasFlood(ByRef MyN As Integer, Optional DrawFloodB As Boolean = True) As Boolean
            If Not DrawFloodB Then
                Return False
            ElseIf Stages(MyN).FloodSettings.CalculationMode > 0 Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns True as soon as any soil layer has an OCR above 1. Custom-line mode checks
        ''' LayerLines; otherwise the selected boring's layers from index 1 are checked, so layer 0
        ''' is skipped. Any exception gives False.
        ''' </summary>
        Public Function RecommendApplyFEMko(ByRef Borings As List(Of BoringHelpers.Boring)) As Boolean
            Try
                If UseCustomLineMode Then
                    For Each LL In LayerLines
                        If LL.OCR > 1 Then
                            Return True
                        End If
                    Next
                Else
                    For i = 1 To Borings(BoringIndex).Layers.Count - 1
                        If Borings(BoringIndex).Layers(i).OCR > 1 Then
                            Return True
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Return False
        End Function
        Public Sub CalculateLoadsAllStages()
            Try
                For Each P In Supports
                    ' The trapezoidal loads also receive the support's position in Supports.
                    P.MyLoads.CalculateAllLoadsAllStages(Me)
                    P.myLoadsTrap.CalculateAllLoadsAllStages(Me, Supports.IndexOf(P))
                Next
            Catch ex As Exception

            End Try
            ' Footing loads have their own Try block, so they are still calculated when a support
            ' load throws. An exception inside either loop skips the remaining items of that loop.
            Try
                If Footings IsNot Nothing Then
                    For Each F In Footings
                        F.CalculateAllLoads(Me)
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Module
