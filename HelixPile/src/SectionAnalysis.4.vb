Partial Module SectionAnalysis

    Partial Public Class SectionState

        ''' <summary>
        ''' For each entry of RStop, takes an integer from Position2 as the bar count and a position
        ''' measured inward from DimensionOfBeam by the entry's CentreCoord. Both go to
        ''' Add_CircularReinforcement together with the entry's Bar. With ScaleFactor fixed at 1,
        ''' the coordinate is used unscaled.
        ''' </summary>
        Public Sub SetReinforcement_Circular(ByRef RefBeam As SectionModule.ConcreteSection, ByRef DimensionOfBeam As Double, ByRef recX As Double, ByRef recY As Double)
            Dim ScaleFactor As Double = 1

            Dim i As Integer
            Dim j As Integer
            Dim Xpos As Double
            Dim SizeTop As Integer
            Dim SizeBot As Double
            ' Reading RSbot(0) requires RSbot to hold at least one entry; otherwise an exception
            ' is raised before any top bar is handled.
            SizeBot = RefBeam.RSbot(0).CentreCoord

            j = RefBeam.RStop.GetUpperBound(0)
            If Not IsNothing(RefBeam.RStop) Then
                ReDim Preserve RefBeam.RStop(j)
                For i = 0 To RefBeam.RStop.GetUpperBound(0)
                    SizeTop = CInt(RefBeam.RStop(i).Position2)
                    ' A zero count falls back to the fixed count of 17, so an entry left at zero
                    ' still produces bars.
                    If SizeTop = 0 Then SizeTop = 17
                    ' For example, DimensionOfBeam=600 and CentreCoord=50 give Xpos=550.
                    Xpos = DimensionOfBeam - RefBeam.RStop(i).CentreCoord * ScaleFactor
                    ' Counts of 1 or below add nothing, so a ring is placed only when it has at
                    ' least two bars.
                    If SizeTop > 1 Then
                        Add_CircularReinforcement(Xpos, recX, recY, SizeTop, RefBeam.RStop(i).Bar, "", 0)
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Works like SetReinforcement_Circular for the single prestress set. The bar count comes
        ''' from PrestressSet_NbarsX, the position is DimensionOfBeam with no offset, and the bar
        ''' type is looked up in RebarUnitEntries by PrestressBarIndex.
        ''' </summary>
        Public Sub SetPRSReinforcement_Circular(ByRef RefBeam As SectionModule.ConcreteSection, ByRef DimensionOfBeam As Double, ByRef recX As Double, ByRef recY As Double)
            Dim SizeTop As Integer
            SizeTop = RefBeam.Prestress.PrestressSet_NbarsX
            ' The fallback of 15 is also written back into the section, so later reads of
            ' PrestressSet_NbarsX see 15 instead of 0.
            If SizeTop = 0 Then SizeTop = 15 : RefBeam.Prestress.PrestressSet_NbarsX = SizeTop
            Dim Xpos As Double = DimensionOfBeam
            If SizeTop > 1 Then
                Add_CircularReinforcementPrestressed(Xpos, recX, recY, SizeTop, CountryLookup.Project3D.RebarUnitEntries(RefBeam.Prestress.PrestressBarIndex), "", 0)
            End If
        End Sub

        ''' <summary>
        ''' Sums NodeMaterial.SteelArea over every point in Rebars; no bars gives 0.
        ''' </summary>
        Public Function ReturnReinforcementBarTotalArea() As Double
            'Returns the reinforcement area for the sliced beam
            Dim A As Double
            ' The Nothing check avoids the exception. An empty array has upper bound -1, so the
            ' loop would be skipped anyway.
            If Not IsNothing(Rebars) AndAlso Rebars.GetUpperBound(0) >= 0 Then
                For i As Integer = 0 To Rebars.GetUpperBound(0)
                    A += Rebars(i).NodeMaterial.SteelArea
                Next
            End If
            Return A
        End Function
        ''' <summary>
        ''' Chooses the outer stirrup shape from RefGirder.Type: types 0 to 3 get a rectangle and
        ''' type 4 a circle. Type 5, or any other value, adds nothing because there is no Case Else.
        ''' The rectangular types also get an inner stirrup when HasStirrups is set and
        ''' N_stirrup_legs is 5.
        ''' </summary>
        Public Sub SetGeneralShearReinforcementWithUserRebars(ByRef RefGirder As SectionModule.ConcreteSection, ByRef CoverDcm As Double, ByRef UseLFHD As Boolean, ByRef UseMainBar As Boolean, ByRef TensionBars As Integer, ByRef UseInternalTies As Boolean)
            Dim scf As Double = 1
            Dim YP1 As Double, YP2 As Double

            Select Case RefGirder.Type

                Case 0
                    ' YP1 and YP2 are half the web thickness and half the height, each reduced by
                    ' the bottom bar's CentreCoord. For example, WebThickness=300, Height=500 and
                    ' CentreCoord=40 give YP1=110 and YP2=210.
                    YP1 = RefGirder.WebThickness * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    YP2 = RefGirder.Height * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    ' Type 0 uses -YP2 as the bottom, giving a box symmetric about Y=0, while
                    ' types 1 to 3 pass 0 instead. When Rebars already holds bars, the callee
                    ' replaces both Y values with the bar extremes.
                    AddNewShearReinforcementRectVertical(-YP1, YP1, YP2, -YP2, RefGirder.ShearRebar, 0)

                    If Me.HasStirrups = True And RefGirder.N_stirrup_legs = 5 Then
                        ' The inner legs get half of YP1 as their X limits, but the callee uses
                        ' those limits only when Rebars is Nothing.
                        PositionInternalShearReinforcementLegs(RefGirder, RefGirder.RSbot(0).CentreCoord * scf, -YP1 * 0.5, YP1 * 0.5, YP2, -YP2)
                    End If
                Case 4
                    ' The circle's diameter is the height less twice the bottom CentreCoord, plus
                    ' the top bar and stirrup diameters. For example, Height=600, CentreCoord=60,
                    ' a top bar of 20 and a stirrup of 10 give 510, which
                    ' SetShearReinforcementCircular halves to a radius of 255.
                    YP2 = RefGirder.Height * scf - RefGirder.RSbot(0).CentreCoord * 2 * scf + RefGirder.RStop(0).Bar.Diameter * scf + RefGirder.ShearRebar.Diameter * scf
                    AddNewShearReinforcementCircular(YP2, 0, 0, RefGirder.ShearRebar)
                Case 3
                    YP1 = RefGirder.WebThickness * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    YP2 = RefGirder.Height * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    AddNewShearReinforcementRectVertical(-YP1, YP1, YP2, 0, RefGirder.ShearRebar, 0)

                    If Me.HasStirrups = True And RefGirder.N_stirrup_legs = 5 Then
                        PositionInternalShearReinforcementLegs(RefGirder, RefGirder.RSbot(0).CentreCoord * scf, -YP1 * 0.5, YP1 * 0.5, YP2, 0)
                    End If
                Case 2
                    YP1 = RefGirder.WebThickness * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    YP2 = RefGirder.Height * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    AddNewShearReinforcementRectVertical(-YP1, YP1, YP2, 0, RefGirder.ShearRebar, 0)

                    If Me.HasStirrups = True And RefGirder.N_stirrup_legs = 5 Then
                        PositionInternalShearReinforcementLegs(RefGirder, RefGirder.RSbot(0).CentreCoord * scf, -YP1 * 0.5, YP1 * 0.5, YP2, 0)
                    End If
                Case 1
                    YP1 = RefGirder.WebThickness * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    YP2 = RefGirder.Height * scf / 2 - RefGirder.RSbot(0).CentreCoord * scf
                    AddNewShearReinforcementRectVertical(-YP1, YP1, YP2, 0, RefGirder.ShearRebar, 0)

                    If Me.HasStirrups = True And RefGirder.N_stirrup_legs = 5 Then
                        PositionInternalShearReinforcementLegs(RefGirder, RefGirder.RSbot(0).CentreCoord * scf, -YP1 * 0.5, YP1 * 0.5, YP2, 0)
                    End If
                Case 5

            End Select

        End Sub
        ''' <summary>
        ''' Appends an empty SliceGroup titled with the next number, so with two groups present the
        ''' new one is AddedReinfocement3. The AddNewShearReinforcement methods then fill
        ''' ShearRebars(Count-1), so this call must come first.
        ''' </summary>
        Public Sub AddShearReinfocement()
            Dim NV As Integer = Me.ShearRebars.Count
            Dim SR As New SliceGroup
            SR.Title = "AddedReinfocement" & CStr(NV + 1)
            Me.ShearRebars.Add(SR)
        End Sub
        ''' <summary>
        ''' Builds one rectangular stirrup in a new group. When Rebars exists, the passed Ytop and
        ''' Ybot are replaced by the highest and lowest bar Y, and only X moves inward by Scf.
        ''' Without bars, all four edges move inward by Scf. The bars found at the extremes supply
        ''' the corner offsets.
        ''' </summary>
        Public Sub AddNewShearReinforcementRectVertical(ByVal X1 As Double, ByVal X2 As Double, ByVal Ytop As Double, ByVal Ybot As Double, ByRef Rd As SlabDesign.Rebar, ByRef Scf As Double)
            'Adds new shear reinforcement based on given coordinates and the scale factor, for a rectangular shape
            AddShearReinfocement()
            Dim sri, srj As RebarPoint
            If Not Rebars Is Nothing Then
                sri = Rebars(0)
                srj = Rebars(0)
                Dim YFurthest As Double = sri.Y
                Dim YClosest As Double = srj.Y
                For i = 0 To Rebars.GetUpperBound(0)
                    ' Comparisons are strict, so on equal Y the earliest bar in the array stays
                    ' selected.
                    If Rebars(i).Y > YFurthest Then sri = Rebars(i) : YFurthest = Rebars(i).Y
                    If Rebars(i).Y < YClosest Then srj = Rebars(i) : YClosest = Rebars(i).Y
                Next
                Ytop = YFurthest
                Ybot = YClosest
                X2 = X2 - Scf
                X1 = X1 + Scf

            Else
                X2 = X2 - Scf
                X1 = X1 + Scf
                Ybot = Ybot + Scf
                Ytop = Ytop - Scf
            End If

            ' P1 is the top corner at X2 and P2 the bottom corner at X1; SetShearReinforcementRect
            ' expands outward from them.
            Dim P1 As New HelixPile.sNodeCl, P2 As New HelixPile.sNodeCl
            P1.X = X2 : P1.Y = Ytop
            P2.X = X1 : P2.Y = Ybot
            ' Each offset is the stirrup diameter plus half the extreme bar's Offset, so a stirrup
            ' of 10 against an Offset of 20 gives 20. sri feeds the top edge and srj the bottom
            ' edge.
            Dim OD1 As Double = Rd.Diameter + sri.Offset / 2
            Dim OD2 As Double = Rd.Diameter + srj.Offset / 2
            SetShearReinforcementRect(Me.ShearRebars(Me.ShearRebars.Count - 1), P1, P2, Rd, OD1, OD2)
        End Sub
        Public Sub AddNewShearReinforcementCircular(ByRef DeckDiameter As Double, ByRef Xcenter As Double, ByRef Ycenter As Double, ByRef Data As SlabDesign.Rebar)
            'Adds new shear reinforcement based on given coordinates and the scale factor, for a circular shape
            AddShearReinfocement()

            Dim sRef As RebarPoint
            If Not Rebars Is Nothing Then
                sRef = Rebars(0)
            End If
            ' The circle is sampled with a fixed count of 81 points, and DeckDiameter is halved
            ' there to a radius.
            SetShearReinforcementCircular(Me.ShearRebars(Me.ShearRebars.Count - 1), Data, DeckDiameter, 81, Xcenter, Ycenter)
        End Sub
        ''' <summary>
        ''' Mirrors the vertical version along X. With bars present, X1 and X2 become the smallest
        ''' and largest bar X, the passed Ytop and Ybot are kept, and Scf is not applied. Without
        ''' bars, only the Y edges move inward by Scf.
        ''' </summary>
        Public Sub AddNewShearReinforcementRectHorizontal(ByVal X1 As Double, ByVal X2 As Double, ByVal Ytop As Double, ByVal Ybot As Double, ByRef Rd As SlabDesign.Rebar, ByRef Scf As Double)
            'Adds new parallel shear reinforcement based on given coordinates and the scale factor, for a rectangular shape
            AddShearReinfocement()
            Dim sri, srj As RebarPoint
            If Not Rebars Is Nothing Then
                sri = Rebars(0)
                srj = Rebars(0)
                Dim XFurthest As Double = sri.X
                Dim XClosest As Double = srj.X
                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).X > XFurthest Then sri = Rebars(i) : XFurthest = Rebars(i).X
                    If Rebars(i).X < XClosest Then srj = Rebars(i) : XClosest = Rebars(i).X
                Next
                X2 = XFurthest
                X1 = XClosest

            Else
                Ybot = Ybot + Scf
                Ytop = Ytop - Scf
            End If
            Dim P1 As New HelixPile.sNodeCl, P2 As New HelixPile.sNodeCl
            P1.X = X2 : P1.Y = Ytop
            P2.X = X1 : P2.Y = Ybot
            ' The leftmost bar (srj) sizes OD1 and the rightmost (sri) sizes OD2.
            Dim OD1 As Double = Rd.Diameter + srj.Offset / 2
            Dim OD2 As Double = Rd.Diameter + sri.Offset / 2
            SetShearReinforcementRect(Me.ShearRebars(Me.ShearRebars.Count - 1), P1, P2, Rd, OD1, OD2)
        End Sub
        ''' <summary>
        ''' Builds a box symmetric about the origin from one corner, with A=(X,Y) and B=(-X,-Y); for
        ''' example, X=100 and Y=200 give corners (100,200) and (-100,-200). Each offset is Rd's
        ''' diameter plus half the diameter of the matching rebar.
        ''' </summary>
        Public Sub SetShearReinforcementRect(ByRef RL As SliceGroup, ByRef X As Double, ByRef Y As Double, ByRef Rd As SlabDesign.Rebar, ByRef OD1 As SlabDesign.Rebar, ByRef OD2 As SlabDesign.Rebar)
            'Sets the coordinates of the Shear RebarsModel
            Dim A As New HelixPile.sNodeCl
            Dim B As New HelixPile.sNodeCl
            A.X = X
            A.Y = Y
            B.X = -X
            B.Y = -Y

            Dim ODTop As Double = Rd.Diameter + OD1.Diameter / 2
            Dim ODBottom As Double = Rd.Diameter + OD2.Diameter / 2

            SetShearReinforcementRect(RL, A, B, Rd, ODTop, ODBottom)

        End Sub

        ''' <summary>
        ''' Writes the four stirrup corners into RL.POS: POS(0) top right, POS(1) bottom right,
        ''' POS(2) top left and POS(3) bottom left, so going round the rectangle takes the order 0,
        ''' 1, 3, 2. POS is sized to 15 entries, and only indices 0 to 3 receive coordinates; the
        ''' rest stay as freshly created nodes.
        ''' </summary>
        Public Sub SetShearReinforcementRect(ByRef RL As SliceGroup, ByRef A As HelixPile.sNodeCl, ByRef B As HelixPile.sNodeCl, ByRef Rd As SlabDesign.Rebar, ByRef OD1 As Double, ByRef OD2 As Double)

            RL.IsCircular = False
            ReDim RL.POS(14)
            Dim i As Integer
            For i = 0 To RL.POS.GetUpperBound(0)
                RL.POS(i) = New HelixPile.sNodeCl
            Next
            ' Both sides move outward by the larger offset, while the top and bottom each use
            ' their own offset.
            Dim RC As Double = Math.Max(OD2, OD1)

            RL.POS(0) = A.clone
            RL.POS(1) = RL.POS(0).clone
            RL.POS(1).Y = B.Y
            RL.POS(3) = B.clone
            RL.POS(2) = B.clone
            RL.POS(2).Y = A.Y

            ' With A=(100,200), B=(-100,-200), OD1=15 and OD2=20, RC is 20 and the corners become
            ' (120,215), (120,-220), (-120,215) and (-120,-220). The offsets point outward only
            ' when A is the upper right point.
            RL.POS(0).X = RL.POS(0).X + RC
            RL.POS(1).X = RL.POS(1).X + RC
            RL.POS(3).X = RL.POS(3).X - RC
            RL.POS(2).X = RL.POS(2).X - RC

            RL.POS(0).Y = RL.POS(0).Y + OD1

            RL.POS(1).Y = RL.POS(1).Y - OD2
            RL.POS(3).Y = RL.POS(3).Y - OD2
            RL.POS(2).Y = RL.POS(2).Y + OD1

            RL.Material = Rd
        End Sub
        ''' <summary>
        ''' Places NC points on a circle of diameter Rsmall around (X,Y). The angle step is three
        ''' times 2π/NC, so the points sweep three full turns; with NC=81 the step is 13.33 degrees
        ''' and index j lands on the same spot as j+27.
        ''' </summary>
        Public Sub SetShearReinforcementCircular(ByRef RL As SliceGroup, ByRef Rd As SlabDesign.Rebar, ByRef Rsmall As Double, ByRef NC As Integer, ByRef X As Double, ByRef Y As Double)
            'Sets the coordinates of Shear RebarsModel in a circular shape 
            Dim Rc As Double = Rsmall / 2
            Dim i As Integer
            ReDim RL.POS(NC - 1)
            For i = 0 To NC - 1
                RL.POS(i) = New HelixPile.sNodeCl
            Next
            Dim j As Integer
            Dim aR As Double

            For j = 0 To NC - 1

                aR = (j * 3) * (2 * Math.PI) / NC
                RL.POS(j).X = X + Rc * Math.Cos(aR)
                RL.POS(j).Y = Y + Rc * Math.Sin(aR)
            Next

            RL.Material = Rd
        End Sub
        ''' <summary>
        ''' Adds an inner stirrup spanning the interior bars of the top and bottom rows. A row holds
        ''' the bars within 1 of the largest or smallest bar Y. Its end bars give its X range, and
        ''' the bars strictly between them, compared after rounding to 2 decimals, are counted.
        ''' Without Rebars, the passed coordinates are used directly.
        ''' </summary>
        Public Sub PositionInternalShearReinforcementLegs(ByRef RefBeam As SectionModule.ConcreteSection, ByVal DFFromTopOnBeamVert As Double, ByRef X1 As Double, ByRef x2 As Double, ByRef Ytop As Double, ByRef Ybot As Double)
            Dim i As Integer
            If Not Rebars Is Nothing Then
                ' i is still 0 here, so the extents start from the first bar.
                Dim X As Double = Rebars(i).X
                Dim Y As Double = Rebars(i).Y
                Dim X0 As Double = X
                Dim Y0 As Double = Y
                For i = 1 To Rebars.GetUpperBound(0)

                    X = Math.Min(X, Rebars(i).X)
                    X0 = Math.Max(X0, Rebars(i).X)
                    Y = Math.Max(Y, Rebars(i).Y)
                    Y0 = Math.Min(Y0, Rebars(i).Y)

                Next
                Dim tolerance As Double = 1
                ' These four extents start at 0, so each row's range always includes X=0.
                Dim X1_vert As Double
                Dim X2_vert As Double
                Dim X1_hor As Double
                Dim X2_hor As Double

                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).Y <= Y + tolerance And Rebars(i).Y >= Y - tolerance Then
                        X1_vert = Math.Min(X1_vert, Rebars(i).X)
                        X2_vert = Math.Max(X2_vert, Rebars(i).X)
                    End If
                    If Rebars(i).Y <= Y0 + tolerance And Rebars(i).Y >= Y0 - tolerance Then
                        X1_hor = Math.Min(X1_hor, Rebars(i).X)
                        X2_hor = Math.Max(X2_hor, Rebars(i).X)
                    End If
                Next

                Dim n_intv_top As Integer = 0
                Dim n_intv_bot As Integer = 0

                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).Y <= Y + tolerance And Rebars(i).Y >= Y - tolerance Then
                        If Math.Round(Rebars(i).X, 2) > Math.Round(X1_vert, 2) And Math.Round(Rebars(i).X, 2) < Math.Round(X2_vert, 2) Then
                            n_intv_top += 1
                        End If
                    End If
                    If Rebars(i).Y <= Y0 + tolerance And Rebars(i).Y >= Y0 - tolerance Then
                        If Math.Round(Rebars(i).X, 2) > Math.Round(X1_hor, 2) And Math.Round(Rebars(i).X, 2) < Math.Round(X2_hor, 2) Then
                            n_intv_bot += 1
                        End If
                    End If
                Next
                ' Nothing is added when neither row has an interior bar. If both counts are at
                ' most 1, neither branch below runs and both limits stay 0.
                If Not (n_intv_bot = 0 And n_intv_top = 0) Then
                    Dim dx As Double
                    dx = X2_vert - X1_vert
                    Dim dx0 As Double
                    dx0 = X2_hor - X1_hor
                    Dim xfirsttopint As Double
                    Dim xlasttopint As Double
                    Dim UseInternalTies As Boolean
                    ' For example, a top row from -150 to 150 with 3 interior bars gives dx=75 and
                    ' n/2=1.5, so the limits are -37.5 and 37.5. The / operator divides as
                    ' floating point, so odd counts use half steps.
                    If n_intv_top > 1 Then
                        dx /= n_intv_top + 1

                        xfirsttopint = X1_vert + dx * Math.Max(n_intv_top / 2, 1)
                        xlasttopint = X2_vert - dx * Math.Max(n_intv_top / 2, 1)
                        UseInternalTies = True
                    End If
                    If n_intv_bot > 1 Then
                        If UseInternalTies = False Then
                            xfirsttopint = X1_hor + dx0 * Math.Max(n_intv_bot / 2, 1)
                            xlasttopint = X2_hor - dx0 * Math.Max(n_intv_bot / 2, 1)
                        Else
                            ' With both rows in play, the larger left limit and the smaller right
                            ' limit are kept, so the stirrup fits within both rows.
                            dx0 = dx0 / (n_intv_bot + 1)
                            xfirsttopint = Math.Max(X1_hor + dx0 * Math.Max(n_intv_bot / 2, 1), xfirsttopint)
                            xlasttopint = Math.Min(X2_hor - dx0 * Math.Max(n_intv_bot / 2, 1), xlasttopint)

                        End If
                    End If

                    ' Rebars is not Nothing here, so the callee replaces Y and Y0 with the same
                    ' bar extremes and moves X inward by 0.
                    Me.AddNewShearReinforcementRectVertical(xfirsttopint, xlasttopint, Y, Y0, RefBeam.ShearRebar, 0)
                End If
            Else
                Me.AddNewShearReinforcementRectVertical(X1, x2, Ytop, Ybot, RefBeam.ShearRebar, 0)
            End If
        End Sub
        ''' <summary>
        ''' Works as the horizontal counterpart. It counts the bars strictly between the top and
        ''' bottom bar Y in the left column (near X_vert1) and the right column (near X_vert2), then
        ''' places the tie limits in Y. Nothing is added when Rebars is Nothing or when neither
        ''' column has an interior bar.
        ''' </summary>
        Public Sub PositionInternalHorizontalShearReinforcementLegs(ByRef RefBeam As SectionModule.ConcreteSection, ByVal DFFromTopOnBeamVert As Double, ByRef X1 As Double, ByRef x2 As Double, ByRef Ytop As Double, ByRef Ybot As Double)
            Dim i As Integer
            If Not Rebars Is Nothing Then
                Dim X As Double = Rebars(i).X
                Dim Y As Double = Rebars(i).Y
                Dim X0 As Double = X
                Dim Y0 As Double = Y
                For i = 1 To Rebars.GetUpperBound(0)
                    X = Math.Min(X, Rebars(i).X)
                    X0 = Math.Max(X0, Rebars(i).X)
                    Y = Math.Max(Y, Rebars(i).Y)
                    Y0 = Math.Min(Y0, Rebars(i).Y)
                Next
                Dim tolerance As Double = 1
                ' The extents are seeded with the fixed values 320 and 676 rather than from a bar,
                ' so both ranges always contain that interval.
                Dim X1_vert As Double = 320
                Dim X2_vert As Double = 676
                Dim X_vert1 As Double = X1_vert
                Dim X_vert2 As Double = X2_vert

                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).Y <= Y + tolerance And Rebars(i).Y >= Y - tolerance Then
                        X1_vert = Math.Min(X1_vert, Rebars(i).X)
                        X2_vert = Math.Max(X2_vert, Rebars(i).X)
                    End If
                    If Rebars(i).Y <= Y0 + tolerance And Rebars(i).Y >= Y0 - tolerance Then
                        X_vert1 = Math.Min(X_vert1, Rebars(i).X)
                        X_vert2 = Math.Max(X_vert2, Rebars(i).X)
                    End If
                Next

                Dim n_intv_top As Integer
                Dim n_intv_bot As Integer

                For i = 0 To Rebars.GetUpperBound(0)
                    If Rebars(i).X <= X_vert1 + tolerance And Rebars(i).X >= X_vert1 - tolerance Then
                        If Math.Round(Rebars(i).Y, 2) > Math.Round(Y0, 2) And Math.Round(Rebars(i).Y, 2) < Math.Round(Y, 2) Then
                            n_intv_top += 1
                        End If
                    End If
                    If Rebars(i).X <= X_vert2 + tolerance And Rebars(i).X >= X_vert2 - tolerance Then
                        If Math.Round(Rebars(i).Y, 2) > Math.Round(Y0, 2) And Math.Round(Rebars(i).Y, 2) < Math.Round(Y, 2) Then
                            n_intv_bot += 1
                        End If
                    End If
                Next
                If Not (n_intv_top = 0 And n_intv_bot = 0) Then
                    Dim dy As Double
                    dy = Y - Y0

                    Dim dy0 As Double
                    dy0 = Y - Y0

                    Dim yfirsttopint As Double
                    Dim ylasttopint As Double
                    Dim UseInternalTies As Boolean

                    ' For example, Y=250, Y0=-250 and 3 interior bars give dy=125 and limits of
                    ' 62.5 and -62.5. Because 3 is odd, the limits shift by half a step to 125 and
                    ' -125.
                    If n_intv_top > 1 Then
                        dy /= n_intv_top + 1
                        yfirsttopint = Y - dy * Math.Max(n_intv_top / 2, 1)
                        ylasttopint = Y0 + dy * Math.Max(n_intv_top / 2, 1)

                        If Not GeometryHelpers.IsEven(n_intv_top) Then
                            yfirsttopint += dy / 2
                            ylasttopint += -dy / 2
                        End If
                        UseInternalTies = True
                    End If
                    If n_intv_bot > 1 Then
                        If UseInternalTies = False Then
                            yfirsttopint = Y - dy0 * Math.Max(n_intv_bot / 2, 1)
                            ylasttopint = Y0 + dy0 * Math.Max(n_intv_bot / 2, 1)

                            If Not GeometryHelpers.IsEven(n_intv_bot) Then
                                yfirsttopint += dy0 / 2
                                ylasttopint += -dy0 / 2
                            End If
                        Else
                            dy0 /= n_intv_bot + 1

                            ' Here the larger top and the smaller bottom are kept, so the combined
                            ' span covers both columns' limits.
                            yfirsttopint = Math.Max(Y - dy0 * Math.Max(n_intv_bot / 2, 1), yfirsttopint)
                            ylasttopint = Math.Min(Y0 + dy0 * Math.Max(n_intv_bot / 2, 1), ylasttopint)
                        End If
                    End If

                    ' With Rebars present, the callee replaces both X values with the bar extremes
                    ' and does not use Scf on that path. RSleft(0) must still hold an entry.
                    AddNewShearReinforcementRectHorizontal(X1_vert, X_vert2, yfirsttopint, ylasttopint, RefBeam.ShearRebar, RefBeam.RSleft(0).Bar.Diameter)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Fits the bounding box of the second contour of Slice (index 1) into the image. It then
        ''' sets projectInfo to the model window the image shows, centred on that box. H is the X
        ''' extent and W is the Y extent.
        ''' </summary>
        Public Function SetDrawScale_Slab(ByRef LeftWord As Integer, ByRef TopWord As Integer, ByRef MaxImageHeight As Integer, ByRef MaxImageWidth As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Calculates the drawing scale factor based on the largest available width and height
            Dim MaxP As HelixPile.sNodeCl
            Dim MinP As HelixPile.sNodeCl

            MaxP = Me.Slice.armax(Me.Slice.Contours(1).Nodes)
            MinP = Me.Slice.armin(Me.Slice.Contours(1).Nodes)

            Dim H As Double = 1 * (MaxP.X - MinP.X)
            Dim W As Double = 1 * (MaxP.Y - MinP.Y)
            Dim LastWOrd As Double = 324
            ' A margin of 324 plus LeftWord or TopWord is reserved. For example, height 1000,
            ' LeftWord 50 and W 200 give 3.13, while width 1200, TopWord 50 and H 400 give 2.065,
            ' so the scale is 2.065. A zero extent yields infinity from Double division, not an
            ' exception.
            Dim ScaleFactor As Double = Math.Min((MaxImageHeight - LeftWord - LastWOrd) / W, (MaxImageWidth - TopWord - LastWOrd) / H)


            ' Only an exact zero triggers the fallback to the larger full-image ratio, and a
            ' result that is still zero becomes 1.
            If ScaleFactor = 0 Then
                ScaleFactor = Math.Max(MaxImageHeight / W, MaxImageWidth / H)
            End If
            If ScaleFactor = 0 Then ScaleFactor = 1

            ' Top is the box centre plus half the image height in model units. For example, a
            ' centre Y of 100, a height of 1000 and a scale of 2 give Top 350 and Bottom -150.
            projectInfo.Top = (MaxP.Y + MinP.Y) * 0.5 + 0.5 * MaxImageHeight / ScaleFactor
            projectInfo.Left = (MaxP.X + MinP.X) / 2 - 0.5 * MaxImageWidth / ScaleFactor
            projectInfo.Bottom = projectInfo.Top - MaxImageHeight / ScaleFactor
            projectInfo.Right = projectInfo.Left + MaxImageWidth / ScaleFactor
            Return ScaleFactor
        End Function
        ''' <summary>
        ''' Uses the same fit as SetDrawScale_Slab, except that Type 20 widens the box to also cover
        ''' the first entry of Slices. Exceptions while reading the extents of Slice are caught and
        ''' ignored.
        ''' </summary>
        Public Function SetDrawScale(ByRef LeftWord As Integer, ByRef TopWord As Integer, ByRef MaxImageHeight As Integer, ByRef MaxImageWidth As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Calculates the drawing scale factor based on the largest available width and height
            Dim MaxP As HelixPile.sNodeCl = New HelixPile.sNodeCl
            Dim MinP As HelixPile.sNodeCl = New HelixPile.sNodeCl

            If Type = 20 Then
                'Get the maximum limits of all sections
                MaxP.X = Math.Max(MaxP.X, Me.Slice.armax(Me.Slices(0).Contours(1).Nodes).X)
                MaxP.Y = Math.Max(MaxP.Y, Me.Slice.armax(Me.Slices(0).Contours(1).Nodes).Y)
                MinP.X = Math.Min(MinP.X, Me.Slice.armin(Me.Slices(0).Contours(1).Nodes).X)
                MinP.Y = Math.Min(MinP.Y, Me.Slice.armin(Me.Slices(0).Contours(1).Nodes).Y)
                Dim MinPX As HelixPile.sNodeCl = New HelixPile.sNodeCl
                Dim MinPN As HelixPile.sNodeCl = New HelixPile.sNodeCl
                Try
                    ' MinPX holds the maximum point. If a read throws, the point it would replace
                    ' stays as the node created above and still takes part in the comparison.
                    MinPX = Me.Slice.armax(Me.Slice.Contours(1).Nodes)
                    MinPN = Me.Slice.armin(Me.Slice.Contours(1).Nodes)
                Catch ex As Exception

                End Try
                MaxP.X = Math.Max(MinPX.X, MaxP.X)
                MaxP.Y = Math.Max(MinPX.Y, MaxP.Y)
                MinP.X = Math.Min(MinPN.X, MinP.X)
                MinP.Y = Math.Min(MinPN.Y, MinP.Y)


            Else
                ' If either call throws, the matching point stays as the new node created at its
                ' declaration.
                Try
                    MaxP = Me.Slice.armax(Me.Slice.Contours(1).Nodes)
                    MinP = Me.Slice.armin(Me.Slice.Contours(1).Nodes)
                Catch ex As Exception

                End Try

            End If

            Dim H As Double = 1 * (MaxP.X - MinP.X)
            Dim W As Double = 1 * (MaxP.Y - MinP.Y)
            Dim LastWOrd As Double = 324
            Dim ScaleFactor As Double = Math.Min((MaxImageHeight - LeftWord - LastWOrd) / W, (MaxImageWidth - TopWord - LastWOrd) / H)


            If ScaleFactor = 0 Then
                ScaleFactor = Math.Max(MaxImageHeight / W, MaxImageWidth / H)
            End If
            If ScaleFactor = 0 Then ScaleFactor = 1

            projectInfo.Top = (MaxP.Y + MinP.Y) * 0.5 + 0.5 * MaxImageHeight / ScaleFactor
            projectInfo.Left = (MaxP.X + MinP.X) / 2 - 0.5 * MaxImageWidth / ScaleFactor
            projectInfo.Bottom = projectInfo.Top - MaxImageHeight / ScaleFactor
            projectInfo.Right = projectInfo.Left + MaxImageWidth / ScaleFactor
            Return ScaleFactor
        End Function
        ''' <summary>
        ''' Unlike the other overloads, the margin comes from lastword, TopWord is taken from the
        ''' height and LeftWord from the width. Only Top and Left of projectInfo are set here;
        ''' Bottom and Right keep their previous values.
        ''' </summary>
        Public Function SetDrawScale(ByRef LeftWord As Integer, ByRef TopWord As Integer, ByRef MaxImageHeight As Integer, ByRef MaxImageWidth As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef lastword As Integer) As Double
            'Calculates the drawing scale factor based on the largest available width and height
            Dim MaxP As HelixPile.sNodeCl
            Dim MinP As HelixPile.sNodeCl

            MaxP = Me.Slice.armax(Me.Slice.Contours(1).Nodes)
            MinP = Me.Slice.armin(Me.Slice.Contours(1).Nodes)
            Dim H As Double = MaxP.X - MinP.X
            Dim W As Double = MaxP.Y - MinP.Y

            Dim ScaleFactor As Double = Math.Min((MaxImageHeight - TopWord - lastword) / W, (MaxImageWidth - LeftWord - lastword) / H)

            If ScaleFactor = 0 Then
                ScaleFactor = Math.Max(MaxImageHeight / W, MaxImageWidth / H)
            End If
            If ScaleFactor = 0 Then ScaleFactor = 1

            projectInfo.Top = (MaxP.Y + MinP.Y) * 0.5 + 0.5 * MaxImageHeight / ScaleFactor
            projectInfo.Left = (MaxP.X + MinP.X) / 2 - 0.5 * MaxImageWidth / ScaleFactor
            Return ScaleFactor
        End Function

    End Class

End Module
