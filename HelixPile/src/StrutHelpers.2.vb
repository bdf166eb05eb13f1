Imports System.Drawing.Drawing2D

Partial Module StrutHelpers

    Partial Public Class Strut

#Region "Enumerations"

        ''' <summary>
        ''' ModeZero and ModeOne are public integer codes on the class; neither drawing method in
        ''' this module reads them, because both compare against values fetched from BinaryResources
        ''' instead.
        ''' </summary>
        Public Const ModeZero As Integer = 0
        Public Const ModeOne As Integer = 1

        ''' <summary>
        ''' These fixity and connection codes are not contiguous (0, 1, 2, 4, 5), so any code that
        ''' tests them should compare against the named constants rather than assume a range.
        ''' </summary>
        Public Const FixityNone As Integer = 0
        Public Const FixityOne As Integer = 1
        Public Const ConnectionTypeF As Integer = 2
        Public Const ConnectionTypeH As Integer = 4
        Public Const FixityFive As Integer = 5
#End Region

#Region "Properties"
#End Region

        ''' <summary>
        ''' Draws this strut in plan onto mGraphics. It resolves the two end nodes, either freshly
        ''' or from the PlanNodes cache, then renders one of four section kinds chosen by
        ''' StrutSectionType. It then overlays an optional stress label, length markers and a name
        ''' tag. The drawn outline is left in Me.Geometry.Path. Several ByRef arguments (YMIN, Theta
        ''' values held locally) are overwritten along the way. Any exception ends the method
        ''' through the empty Catch, so whatever was already painted stays on the surface.
        ''' </summary>
        Public Sub DrawPlan_3DStrut(ByRef mGraphics As Graphics, ByRef Nodes As List(Of NodeTools.Node), ByRef PF As GraphDrawing2.GraphSettings, ByRef PrintPF As ProjectInfoHelper.ProjectInfo2, ByRef i As Integer, ByRef G As Integer, ByRef DomainX As Double, ByRef DomainY As Double, ByRef XMIN As Double, ByRef XMAX As Double, ByRef YMIN As Double, ByRef YMAX As Double, ByRef NoCoordinateInfo As Boolean, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef LoadIndex As Integer, ByRef StressCheck() As Boolean, ByRef IsOUT As Boolean, ByRef PrintTag As Boolean, ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef PrintDescription As Boolean, ByRef InputData As CountryLookup.ProjectModel)

            Dim SIndex As Integer
            Dim MaxSteps As Integer
            Dim Tempd As Integer
            ' Both working end nodes start as new nodes, so EndLineNode keeps this construction
            ' when the EndNodeIndex test below fails.
            Dim StartLineNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim EndLineNode As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim oSect As SteelBeamXml.SteelBeamSection

            Dim Theta1 As Double
            Dim Theta2 As Double

            Dim Theta1Rad As Double
            Dim Theta2Rad As Double

            Dim OffsetValue1 As Double
            Dim OffsetValue2 As Double

            Dim WaleOffset1 As Double
            Dim WaleOffset2 As Double

            Dim dimensions_Rotation As Double
            Dim HasStartPlate As Boolean
            Dim HasEndPlate As Boolean
            Dim drawColor As Color
            Dim br As Brush
            Dim MinimumDrawAbleTextSize As Double

            Dim StartPlateWidth As Double
            Dim EndPlateWidth As Double

            Try

                ' SIndex selects the entry in whichever InputData list the section type uses:
                ' Corners for case 0, Stiffeners for case 2 and Slabs for case 3. Hanger drawing
                ' indexes with SP_Index directly.
                SIndex = SP_Index

                ' The ends are taken through Clone from the Nodes list because StartLineNode and
                ' EndLineNode are later reassigned and offset for bearing plates.
                StartLineNode = Nodes(StartNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)
                ' The end node is read from Nodes only when EndNodeIndex reaches the resource
                ' threshold; below it, the index is not used to read the list.
                If EndNodeIndex >= BinaryResources.GetInt(1) Then EndLineNode = Nodes(EndNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)

                ' Both angles and both wale offsets are reset to the same resource constant on
                ' every call before any end-specific value is applied.
                Theta1 = BinaryResources.GetDouble(8)
                Theta2 = BinaryResources.GetDouble(8)
                WaleOffset1 = BinaryResources.GetDouble(8)
                WaleOffset2 = BinaryResources.GetDouble(8)

                ' The wale offsets come from OFFset1 and OFFset2 only for general types other than
                ' the resource code, and only for the ends whose UseWaleN flag is set.
                If Not Me.GENERALTYPE = BinaryResources.GetInt(2) Then
                    If UseWaleN1 Then WaleOffset1 = Me.OFFset1
                    If UseWaleN2 Then WaleOffset2 = Me.OFFset2
                End If
                ' For this general type, both end angles are the horizontal angle of waler
                ' WL1_Index. That waler therefore fixes the cut at both ends of the strut.
                If GENERALTYPE = BinaryResources.GetInt(15) Then
                    Theta1Rad = InputData.Walers(Me.WL1_Index).GetHorizontalAngleRAD(
                        InputData.Nodes, InputData.Connectors, InputData.WallPerimeters, BinaryResources.GetInt(1) <> 0)
                    Theta2Rad = Theta1Rad
                End If

                ' The body runs once unless GenMultiple, UseWaleN1 and UseWaleN2 are all true; see
                ' the exit tests at the bottom of the loop.
                Do
#Region "Wall Fixture To Strut"
                    ' PlanNodes works as a cache. On the first draw, SetStartAndEndNodes computes
                    ' the ends and plate flags, the two nodes are stored, and the start and end
                    ' angles are kept in CurrentRotation and CurrentSpacing. Later draws reuse
                    ' those values and only re-derive the plate flags, so PlanNodes must be
                    ' cleared for a geometry change to take effect.
                    If PlanNodes.Count = 0 Then
                        SetStartAndEndNodes(StartLineNode, EndLineNode, Nodes, Theta1Rad, Theta2Rad, WallPerimeters,
                                            Walers, BinaryResources.GetInt(0) <> 0, InputData, HasStartPlate, HasEndPlate)
                        PlanNodes.Add(StartLineNode)
                        PlanNodes.Add(EndLineNode)
                        Me.CurrentRotation = Theta1Rad
                        Me.CurrentSpacing = Theta2Rad
                    Else 'Now we have the Node and the end of the wall
                        ' The cached pair is read back here. The two indices used must correspond
                        ' to the order in which start and end were added above.
                        StartLineNode = PlanNodes(BinaryResources.GetInt(1)).Clone(BinaryResources.GetInt(1) <> 0)
                        EndLineNode = PlanNodes(BinaryResources.GetInt(0)).Clone(BinaryResources.GetInt(1) <> 0)
                        Theta1Rad = Me.CurrentRotation
                        Theta2Rad = Me.CurrentSpacing
                        HasStartEndConnectors(StartLineNode, EndLineNode, Nodes, Theta1Rad, Theta2Rad, WallPerimeters,
                                                Walers, BinaryResources.GetInt(0) <> 0, InputData, HasStartPlate, HasEndPlate)
                    End If
#End Region
                    'we want here to overwrite the ThetaRAD stuff
                    Dim PN As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                    ' PN and Pow are extra end points computed with different flag arguments. They
                    ' are only filled when a plate exists, and serve as the outer ends of the
                    ' connection stubs drawn in the single-plate branch.
                    Dim Pow As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                    If HasStartPlate Or HasEndPlate Then
                        SetStartAndEndNodes(PN, Pow, Nodes, Theta1Rad, Theta2Rad, WallPerimeters,
                                            Walers, BinaryResources.GetInt(1) <> 0, InputData,
                                            BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    End If
                    ' This step produces the degree angles Theta1 and Theta2 handed to the beam
                    ' renderer. It also produces dimensions_Rotation, which orients the cover
                    ' plates drawn at the stub ends.
                    SetStrutAnglesThetaOneTwoDegrees(Theta1, Theta2, StartLineNode, EndLineNode, Theta1Rad, Theta2Rad,
                                                     Nodes, WallPerimeters, Walers, InputData, dimensions_Rotation)

                    ' YMIN is passed to DrawPlan_Beam in the slot after the end nodes and is
                    ' overwritten here and in several branches. Because it is ByRef, the caller's
                    ' variable ends up holding the last value set.
                    YMIN = BinaryResources.GetDouble(8)

                    ' This colour is computed before the section switch, so it drives the steel
                    ' and stub brushes. Cases 1 and 2 pick their own colours, and case 3 always
                    ' uses light gray.
                    drawColor = Return_StressCheckColor(LoadIndex, StressCheck, IsOUT,
                                                        InputData.AllSectionsReset,
                                                        InputData.Hangers)
                    br = New SolidBrush(drawColor)


                    ' The section types are told apart by the list each case reads: 0 reads
                    ' Corners (steel), 1 reads Hangers, 2 reads Stiffeners and 3 reads Slabs.
                    Select Case Me.StrutSectionType
                        Case 0
                            StrutFunctions.Pass_Strut_To_Beam(InputData.Corners(SIndex), oSect)
                            If InputData.Corners(SIndex).BeamData.IsFlat Then
                                YMIN = BinaryResources.GetDouble(198)
                            End If
                            ' A double member is drawn as two parallel beams, one on each side of
                            ' the centreline, offset by E1 along the end-cut direction. The offset
                            ' is divided by G1 = |cos(Ang1 - Theta1Rad)|. For example, a 0°
                            ' difference keeps the offset at E1, while a 60° difference gives G1 =
                            ' 0.5 and an offset of 2·E1, so the members spread further apart on a
                            ' skewed cut.
                            If InputData.Corners(SIndex).IsDoubleMember Then

                                Dim sN1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                Dim sN2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                Dim sN3 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                Dim sN4 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)


                                Dim E1 As Double = InputData.Corners(SIndex).Hspace / BinaryResources.GetDouble(11)

                                Dim Theat1Inner As Double = Theta1Rad + BinaryResources.GetDouble(12)
                                Dim Theat2inner As Double = Theta2Rad + BinaryResources.GetDouble(12)

                                Dim Ang1 As Double = GeometryHelpers.FindAnglefromX(StartLineNode, EndLineNode)

                                Dim G1 As Double = Math.Abs(Math.Cos(Ang1 - Theta1Rad))
                                Dim G2 As Double = Math.Abs(Math.Cos(Ang1 - Theta2Rad))

                                ' sN1–sN2 form one member and sN3–sN4 the other. At the end node
                                ' the signs are reversed relative to the start, so each pair stays
                                ' on the same side of the strut.
                                sN1.X = StartLineNode.X + E1 * Math.Cos(Theat1Inner) / G1
                                sN1.Y = StartLineNode.Y + E1 * Math.Sin(Theat1Inner) / G1

                                sN2.X = EndLineNode.X - E1 * Math.Cos(Theat2inner) / G2
                                sN2.Y = EndLineNode.Y - E1 * Math.Sin(Theat2inner) / G2

                                sN3.X = StartLineNode.X - E1 * Math.Cos(Theat1Inner) / G1
                                sN3.Y = StartLineNode.Y - E1 * Math.Sin(Theat1Inner) / G1

                                sN4.X = EndLineNode.X + E1 * Math.Cos(Theat2inner) / G2
                                sN4.Y = EndLineNode.Y + E1 * Math.Sin(Theat2inner) / G2

                                Dim TempPath1 As New GraphicsPath
                                Dim TempPath2 As New GraphicsPath
                                PlanRenderer2.DrawPlan_Beam(mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX, sN1, sN2,
                                              YMIN, YMAX, NoCoordinateInfo, Theta1, Theta2, TempPath1, br, BinaryResources.GetInt(0) <> 0)
                                PlanRenderer2.DrawPlan_Beam(mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX, sN3, sN4,
                                              YMIN, YMAX, NoCoordinateInfo, Theta1, Theta2, TempPath2, br, BinaryResources.GetInt(0) <> 0)

                                ' The strut's own path is rebuilt from both member outlines. The
                                ' two AddPath calls pass different connect flags.
                                Me.Geometry.Path.Reset()
                                Me.Geometry.Path.AddPath(TempPath1, BinaryResources.GetInt(0) <> 0)
                                Me.Geometry.Path.AddPath(TempPath2, BinaryResources.GetInt(1) <> 0)

                                ' Flange braces span between the two members, which is why all
                                ' four corner points are passed in.
                                If InputData.Corners(SIndex).FlangeIsBraced Then
                                    DrawPlan_FlangeBraces(mGraphics, sN1, sN3, sN2, sN4, PF, InputData.Corners(SIndex),
                                                          XMIN, DomainX, DomainY, PrintPF)
                                End If

                            ElseIf If(HasStartPlate, 1, 0) = BinaryResources.GetInt(1) And If(HasEndPlate, 1, 0) = BinaryResources.GetInt(1) Then

                                ' When both bearing plates exist, each plate is drawn first and
                                ' reports its width through the ByRef width argument. Each end
                                ' node is then moved by that width so the beam stops at the plate
                                ' face. The plate outlines are appended to the strut path only
                                ' when the corresponding width is positive.
                                Dim StartPlatePath As New GraphicsPath
                                Dim EndPlatePath As New GraphicsPath

                                DrawStartPlate(mGraphics, PF, DomainX, DomainY, StartLineNode, Theta1Rad + BinaryResources.GetDouble(12),
                                                      StartPlateWidth, StartPlatePath, InputData.BearingPlates, InputData.GeneralInfo)
                                DrawEndPlate(mGraphics, PF, DomainX, DomainY, EndLineNode, Theta2Rad + BinaryResources.GetDouble(12),
                                                      EndPlateWidth, EndPlatePath, InputData.BearingPlates, InputData.GeneralInfo)

                                Dim AngX As Double = GeometryHelpers.FindAnglefromX(StartLineNode, EndLineNode)

                                If StartPlateWidth > BinaryResources.GetDouble(8) Then
                                    Dim NewAng As Double = GeometryHelpers.ToRadians(Theta1Rad - BinaryResources.GetDouble(198))
                                    StartLineNode = GeometryHelpers.OffSetNodeObj(
                                        StartLineNode, StartPlateWidth, NewAng, BinaryResources.GetDouble(8))
                                End If

                                If EndPlateWidth > BinaryResources.GetDouble(8) Then
                                    Dim NewAng As Double = GeometryHelpers.ToRadians(Theta2Rad - BinaryResources.GetDouble(198))
                                    EndLineNode = GeometryHelpers.OffSetNodeObj(
                                        EndLineNode, EndPlateWidth, NewAng, BinaryResources.GetDouble(8))
                                End If
                                ' The beam is drawn straight into Me.Geometry.Path. The plate
                                ' paths are added after it, so the path holds the beam followed by
                                ' the plates.
                                PlanRenderer2.DrawPlan_Beam(mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX, StartLineNode, EndLineNode,
                                              YMIN, YMAX, NoCoordinateInfo, Theta1, Theta2, Me.Geometry.Path, br, BinaryResources.GetInt(0) <> 0)

                                If StartPlateWidth > BinaryResources.GetDouble(8) Then
                                    Me.Geometry.Path.AddPath(StartPlatePath, BinaryResources.GetInt(1) <> 0)
                                End If

                                If EndPlateWidth > BinaryResources.GetDouble(8) Then
                                    Me.Geometry.Path.AddPath(EndPlatePath, BinaryResources.GetInt(1) <> 0)
                                End If

                            Else

                                ' L1 is the plan length of the strut. The stub positions below
                                ' divide by it to turn Stub_L into a fraction of the strut.
                                Dim L1 As Double = GeometryHelpers.Node_DistancePlan(StartLineNode, EndLineNode)

                                ' A new path object replaces the previous one, so earlier outlines
                                ' from the cached geometry are not kept.
                                Me.Geometry.Path = New GraphicsPath

                                If HasStartPlate Then

                                    Dim N3 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                    Dim ConnectionPT As ConnectionLayout.SteelConnection

                                    ' The start connection is matched by this strut's Tag and the
                                    ' start waler's Tag. Its stub gets its own stress-based brush
                                    ' derived from drawColor.
                                    ConnectionPT = ConnectionLayout.SteelConnection.ReturnMatch(
                                        InputData.Ledgers, Tag, Walers(WL1_Index).Tag)
                                    Dim br__ As SolidBrush = ConnectionPT.ReturnStubStressColor(
                                        drawColor, LoadIndex, StressCheck, InputData.AllSectionsReset)

                                    ' For one connection beam type the stub ends at the strut node
                                    ' itself; otherwise N3 lies Stub_L·Span along the strut from
                                    ' the start. For example, with start (0,0), end (10,0), L1 =
                                    ' 10 and Stub_L·Span = 2, N3 is (2,0).
                                    If ConnectionPT.ConnectionBeamType = BinaryResources.GetInt(2) Then
                                        N3.X = StartLineNode.X
                                        N3.Y = StartLineNode.Y
                                    Else
                                        N3.X = StartLineNode.X + ConnectionPT.Stub_L * PrintPF.Span / L1 * (EndLineNode.X - StartLineNode.X)
                                        N3.Y = StartLineNode.Y + ConnectionPT.Stub_L * PrintPF.Span / L1 * (EndLineNode.Y - StartLineNode.Y)
                                    End If

                                    ConnectionPT.Catalog.Path = New GraphicsPath
                                    ' The stub runs from PN to N3 and is stored in the
                                    ' connection's Catalog.Path, not in the strut's geometry path.
                                    PlanRenderer2.DrawPlan_Beam(mGraphics, ConnectionPT.Beam, CInt(DomainX), CInt(DomainY), PF, XMIN,
                                                  XMAX, PN, N3, BinaryResources.GetDouble(198), YMAX, NoCoordinateInfo,
                                                  Theta1, BinaryResources.GetDouble(8), ConnectionPT.Catalog.Path, br__, BinaryResources.GetInt(1) <> 0)

                                    ' A cover plate is drawn only for that same beam type and only
                                    ' when a plate with CoverPlateTag exists. Its rotation is
                                    ' dimensions_Rotation plus the constant, while the end plate
                                    ' uses minus the constant.
                                    If ConnectionPT.ConnectionBeamType = BinaryResources.GetInt(2) Then
                                        Dim mPL = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(InputData.BearingPlates, ConnectionPT.CoverPlateTag)
                                        If mPL IsNot Nothing Then
                                            Dim PLTheta As Double = dimensions_Rotation + BinaryResources.GetDouble(12)
                                            Dim mPlatePath = New GraphicsPath
                                            mPL.DrawPlan(mGraphics, N3, PF, DomainX, DomainY, PrintPF, PLTheta, br__.Color, mPlatePath)
                                            ConnectionPT.Catalog.Path.AddPath(mPlatePath, BinaryResources.GetInt(1) <> 0)
                                        End If
                                    End If

                                    ' Theta1 is replaced after the stub is drawn, so the main beam
                                    ' below uses the resource value at its start instead of the
                                    ' computed cut angle.
                                    Theta1 = BinaryResources.GetDouble(8)
                                End If

                                If HasEndPlate Then


                                    Dim N3 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                                    Dim ConnPT As ConnectionLayout.SteelConnection

                                    ConnPT = ConnectionLayout.SteelConnection.ReturnMatch(
                                        InputData.Ledgers, Tag, Walers(WL2_Index).Tag)
                                    Dim br__ As SolidBrush = ConnPT.ReturnStubStressColor(
                                        drawColor, LoadIndex, StressCheck, InputData.AllSectionsReset)

                                    If ConnPT.ConnectionBeamType = BinaryResources.GetInt(2) Then
                                        N3.X = EndLineNode.X
                                        N3.Y = EndLineNode.Y
                                    Else
                                        ' The same example measured from the end: with end (10,0)
                                        ' and start (0,0), Stub_L·Span = 2 puts N3 at (8,0).
                                        N3.X = EndLineNode.X + ConnPT.Stub_L * PrintPF.Span / L1 * (StartLineNode.X - EndLineNode.X)
                                        N3.Y = EndLineNode.Y + ConnPT.Stub_L * PrintPF.Span / L1 * (StartLineNode.Y - EndLineNode.Y)
                                    End If

                                    ConnPT.Catalog.Path = New GraphicsPath
                                    PlanRenderer2.DrawPlan_Beam(mGraphics, ConnPT.Beam, CInt(DomainX), CInt(DomainY), PF, XMIN,
                                                  XMAX, Pow, N3, BinaryResources.GetDouble(198), YMAX, NoCoordinateInfo,
                                                  Theta2, BinaryResources.GetDouble(8), ConnPT.Catalog.Path, br__, BinaryResources.GetInt(1) <> 0)

                                    If ConnPT.ConnectionBeamType = BinaryResources.GetInt(2) Then
                                        Dim mPL = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(InputData.BearingPlates, ConnPT.CoverPlateTag)
                                        If mPL IsNot Nothing Then
                                            Dim PLTheta As Double = dimensions_Rotation - BinaryResources.GetDouble(12)
                                            Dim mPlatePath = New GraphicsPath
                                            mPL.DrawPlan(mGraphics, N3, PF, DomainX, DomainY, PrintPF, PLTheta,
                                                    br__.Color, mPlatePath)
                                            ConnPT.Catalog.Path.AddPath(mPlatePath, BinaryResources.GetInt(1) <> 0)
                                        End If
                                    End If

                                    ' Theta2 is replaced in the same way for the main beam's end.
                                    Theta2 = BinaryResources.GetDouble(8)
                                End If

                                ' The main beam spans the full StartLineNode to EndLineNode and is
                                ' drawn after the stubs. It is passed a different final flag from
                                ' the double-member and two-plate calls.
                                PlanRenderer2.DrawPlan_Beam(mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX, StartLineNode,
                                              EndLineNode, YMIN, YMAX, NoCoordinateInfo, Theta1, Theta2,
                                              Me.Geometry.Path, br, BinaryResources.GetInt(1) <> 0)

                            End If

                        Case 1

                            ' The hanger colour comes from its main section, turns white when
                            ' IsOUT is set, and is replaced by the stress colour only when all
                            ' sections are reset and the stress flag is set. The hanger draws
                            ' itself into Geometry.Path and receives this strut as its last
                            ' argument.
                            drawColor = InputData.Hangers(SP_Index).MainStrutSection.MyColor
                            If IsOUT Then drawColor = Color.White
                            If InputData.AllSectionsReset And StressCheck(BinaryResources.GetInt(71)) Then
                                drawColor = Return_StressCheckColor(LoadIndex, StressCheck, IsOUT,
                                                                  InputData.AllSectionsReset, InputData.Hangers)
                            End If
                            InputData.Hangers(SP_Index).DrawStrut2D_PLAN(mGraphics, StartLineNode.X,
                                                          StartLineNode.Y, EndLineNode.X, EndLineNode.Y,
                                                          BinaryResources.GetInt(0) <> 0, Theta1Rad, Theta2Rad,
                                                          CInt(DomainX), CInt(DomainY), PF, PrintPF, drawColor, Me.Geometry.Path, Me)

                        Case 2

                            ' A stiffener uses a fixed BurlyWood colour unless overridden as in
                            ' case 1. oSect is filled from the stiffener's depth and breadth with
                            ' a fixed Type code.
                            drawColor = Color.BurlyWood
                            If IsOUT Then drawColor = Color.White
                            If InputData.AllSectionsReset And StressCheck(BinaryResources.GetInt(71)) Then
                                drawColor = Return_StressCheckColor(LoadIndex, StressCheck, IsOUT,
                                                                  InputData.AllSectionsReset, InputData.Hangers)
                            End If
                            br = New SolidBrush(drawColor)
                            YMIN = BinaryResources.GetDouble(8)

                            oSect.D = InputData.Stiffeners(SIndex).Depth
                            oSect.bf = InputData.Stiffeners(SIndex).Breadth
                            oSect.Type = BinaryResources.GetInt(3)
                            PlanRenderer2.DrawPlan_Beam(mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX,
                                          StartLineNode, EndLineNode, YMIN, YMAX, NoCoordinateInfo, Theta1,
                                          Theta2, Me.Geometry.Path, br, BinaryResources.GetInt(0) <> 0)

                        Case 3

                            YMIN = BinaryResources.GetDouble(8)

                            ' Slabs are drawn as concrete with a fixed light gray brush, and
                            ' drawColor is not used here.
                            PlanRenderer2.DrawPlan_ConcreteBeam(mGraphics, InputData.Slabs(SIndex), CInt(DomainX), CInt(DomainY), PF, XMIN, XMAX,
                                                  StartLineNode,
                                                  EndLineNode, YMIN, YMAX, NoCoordinateInfo, Theta1, Theta2, Me.Geometry.Path,
                                                  Brushes.LightGray)

                    End Select
#Region "Add loads/Supports e.t.c."

                    ' The stress label is drawn only when sections are reset, mesh lines are shown
                    ' and the indexed stress flag is set. The anchor converts plan coordinates to
                    ' screen coordinates with the y axis flipped. For example, DomainX = 50, Xmin
                    ' = 0, XScale = 10 and a centre x of 3 give a screen x of 80.
                    If (InputData.AllSectionsReset And UnitConversions.ShowMeshLines) AndAlso StressCheck(BinaryResources.GetInt(71)) Then

                        Dim maxl As Integer
                        Dim Tempmaxl As Integer
                        Dim textext As String
                        Dim angle As Double
                        Dim Swidth As Double
                        Dim SHeight As Double
                        Dim MyCenterX As Double
                        Dim MyCenterY As Double
                        ' The centre is a resource factor times the sum of the two end
                        ' coordinates.
                        MyCenterX = BinaryResources.GetDouble(17) * (StartLineNode.X + EndLineNode.X)
                        MyCenterY = BinaryResources.GetDouble(17) * (EndLineNode.Y + StartLineNode.Y)

                        maxl = CInt(DomainX + (MyCenterX - PF.Xmin) * PF.XScale)
                        Tempmaxl = CInt(DomainY + (PF.Ymax - MyCenterY) * PF.YScale)
                        ' The label is SupportTag followed by this load case's support stress
                        ' value, rounded.
                        textext = SupportTag & CStr(Math.Round(MySupport.StressCheck(LoadIndex), BinaryResources.GetInt(2)))

                        angle = GeometryHelpers.FindAnglefromX(EndLineNode.X, EndLineNode.Y, StartLineNode.X, StartLineNode.Y)
                        Swidth = mGraphics.MeasureString(textext, UnitConversions.ValueFont).Width
                        SHeight = mGraphics.MeasureString(textext, UnitConversions.ValueFont).Height
                        ' In the first branch, the angle is mirrored against one constant and
                        ' shifted by another when its cosine is negative. The anchor is then moved
                        ' by components of the measured text width and height, and moved again by
                        ' a further multiple of the height. The second branch only converts the
                        ' angle and moves the anchor by the width.
                        If Math.Round(Math.Cos(angle), BinaryResources.GetInt(3)) <> BinaryResources.GetDouble(8) Then
                            angle = BinaryResources.GetDouble(397) - angle
                            If Math.Cos(angle) < BinaryResources.GetDouble(8) Then angle = angle + BinaryResources.GetDouble(398)
                            maxl = CInt(maxl + ((-Swidth * Math.Cos(angle) * BinaryResources.GetDouble(17)) -
                                                (SHeight * Math.Sin(angle) * BinaryResources.GetDouble(17))))
                            Tempmaxl = CInt(Tempmaxl + ((-Swidth * Math.Sin(angle) * BinaryResources.GetDouble(17)) -
                                                        (SHeight * Math.Cos(angle) * BinaryResources.GetDouble(17))))
                            maxl = CInt(maxl + BinaryResources.GetDouble(399) * SHeight * Math.Cos(angle))
                            Tempmaxl = CInt(Tempmaxl + BinaryResources.GetDouble(399) * SHeight * Math.Sin(angle))
                            angle = angle * BinaryResources.GetDouble(194)

                        Else
                            angle = angle * BinaryResources.GetDouble(194)
                            maxl = CInt(maxl + (-Swidth * Math.Cos(angle) * BinaryResources.GetDouble(17)))
                            Tempmaxl = CInt(Tempmaxl + (-Swidth * Math.Sin(angle) * BinaryResources.GetDouble(17)))
                        End If
                        ' RotateString takes an integer angle, so CInt rounds the converted angle
                        ' to a whole number.
                        GraphDrawing2.RotateString(mGraphics, textext, CInt(angle), maxl, Tempmaxl, UnitConversions.ValueFont)
                    End If

                    ' Length markers are drawn only when LengthPTS holds more entries than the
                    ' resource threshold. Each marker gets the strut's angle from X and a dark
                    ' green pen.
                    If LengthPTS.Count > BinaryResources.GetInt(1) Then

                        For k As Integer = BinaryResources.GetInt(1) To LengthPTS.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                            Dim Theta__ As Double = GeometryHelpers.FindAnglefromX(StartLineNode, EndLineNode)
                            Dim myPen As New Pen(Color.DarkGreen, BinaryResources.GetFloat(1))
                            LengthPTS(k).DrawPlan(mGraphics, XMIN, PF, Theta__, myPen,
                                                  BinaryResources.GetInt(21), DomainX, DomainY)

                        Next

                    End If

                    ' The minimum text size depends on the unit system. A tag is drawn only when
                    ' that size scaled by XScale exceeds the resource threshold, so tags disappear
                    ' when the view is zoomed out.
                    MinimumDrawAbleTextSize = BinaryResources.GetDouble(43)
                    If InputData.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then MinimumDrawAbleTextSize = BinaryResources.GetDouble(85)
                    If (PF.XScale * MinimumDrawAbleTextSize) > BinaryResources.GetDouble(96) Then
                        If PrintTag Then
                            Dim maxl As Integer
                            Dim Tempmaxl As Integer
                            Dim textext As String
                            Dim angle As Double
                            Dim Swidth As Double
                            Dim SHeight As Double
                            Dim MyCenterX As Double
                            Dim MyCenterY As Double
                            MyCenterX = BinaryResources.GetDouble(17) * (StartLineNode.X + EndLineNode.X)
                            MyCenterY = BinaryResources.GetDouble(17) * (EndLineNode.Y + StartLineNode.Y)

                            maxl = CInt(DomainX + (MyCenterX - PF.Xmin) * PF.XScale)
                            Tempmaxl = CInt(DomainY + (PF.Ymax - MyCenterY) * PF.YScale)
                            ' The width and height used for placement are measured from Name
                            ' alone. The description added further down is not part of that
                            ' measurement.
                            textext = Name

                            angle = GeometryHelpers.FindAnglefromX(EndLineNode.X, EndLineNode.Y, StartLineNode.X, StartLineNode.Y)
                            Swidth = mGraphics.MeasureString(textext, UnitConversions.ValueFont).Width
                            SHeight = mGraphics.MeasureString(textext, UnitConversions.ValueFont).Height
                            If Math.Round(Math.Cos(angle), BinaryResources.GetInt(3)) <> BinaryResources.GetDouble(8) Then
                                angle = BinaryResources.GetDouble(397) - angle
                                If Math.Cos(angle) < BinaryResources.GetDouble(8) Then angle = angle + BinaryResources.GetDouble(398)
                                maxl = CInt(maxl + ((-Swidth * Math.Cos(angle) * BinaryResources.GetDouble(17)) -
                                                    (SHeight * Math.Sin(angle) * BinaryResources.GetDouble(17))))
                                Tempmaxl = CInt(Tempmaxl + ((-Swidth * Math.Sin(angle) * BinaryResources.GetDouble(17)) -
                                                            (SHeight * Math.Cos(angle) * BinaryResources.GetDouble(17))))
                                angle = angle * BinaryResources.GetDouble(194)
                            Else
                                angle = angle * BinaryResources.GetDouble(194)
                                maxl = CInt(maxl + (-Swidth * Math.Cos(angle) * BinaryResources.GetDouble(17)))
                                Tempmaxl = CInt(Tempmaxl + (-Swidth * Math.Sin(angle) * BinaryResources.GetDouble(17)))
                            End If

                            If PrintDescription Then
                                textext = textext & " - " & ReturnQuickDescription(InputData)
                            End If

                            GraphDrawing2.RotateString(mGraphics, textext, CInt(angle), maxl, Tempmaxl, UnitConversions.ValueFont)

                        End If
                    End If

                    ' Repetition requires GenMultiple, UseWaleN1 and UseWaleN2 together. MaxSteps
                    ' is the smaller of the two offset ranges divided by Spacing, plus a constant.
                    ' For example, ranges of 6 and 10 with Spacing 2 give 3 and 5, so the smaller
                    ' is 3. A Spacing of zero makes CInt overflow, and the outer Catch then ends
                    ' the method.
                    If (Not (GenMultiple And UseWaleN1 And UseWaleN2)) Then Exit Do
                    MaxSteps = CInt((OffsetValue1 - OFFset1) / Spacing)
                    MaxSteps = CInt(Math.Min(MaxSteps, ((OffsetValue2 - OFFset2) / Spacing)))
                    MaxSteps = MaxSteps + BinaryResources.GetInt(0)
                    ' Tempd counts completed passes, and each further pass advances both wale
                    ' offsets by Spacing.
                    Tempd = Tempd + BinaryResources.GetInt(0)
                    If Tempd >= MaxSteps Then Exit Do
                    WaleOffset1 = WaleOffset1 + Spacing
                    WaleOffset2 = WaleOffset2 + Spacing

#End Region
                Loop

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Draws a preview of the strut from its start node to rOrigin. The preview is concrete or
        ''' steel depending on IsConcrete, and steel is always drawn with a crimson brush.
        ''' Exceptions are swallowed in the same way as in the full drawing method.
        ''' </summary>
        Public Sub DrawPlan_3DStrut_Temporary(
            ByRef mGraphics As Graphics, ByRef Nodes As List(Of NodeTools.Node), ByRef PF As GraphDrawing2.GraphSettings, ByRef PrintPF As ProjectInfoHelper.ProjectInfo2,
            ByRef DomainX As Double, ByRef DomainY As Double,
            ByRef XMIN As Double, ByRef XMAX As Double, ByRef YMIN As Double, ByRef YMAX As Double, ByRef IsOUT As Boolean,
            ByRef Walers As List(Of WalerAnalysis.Waler), ByRef rOrigin As NodeTools.Node, ByRef InputData As CountryLookup.ProjectModel)

            Dim Theta1 As Double
            Dim SIndex As Integer
            Dim N1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim N2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
            Dim oSect As SteelBeamXml.SteelBeamSection

            Try

                SIndex = SP_Index
                N1 = Nodes(Me.StartNodeIndex).Clone(BinaryResources.GetInt(1) <> 0)

                Dim ANGLE As Double = BinaryResources.GetDouble(8)
                Dim Theta2 As Double = BinaryResources.GetDouble(8)

                ' Theta1 is passed ByRef to SetStartAndEndNodes. If it is not assigned there, it
                ' keeps the Double default of zero.
                SetStartAndEndNodes(
                    N1, N2, Nodes, Theta1, Theta2, InputData.WallPerimeters, Walers, BinaryResources.GetInt(1) <> 0,
                    InputData, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                ' Copy_Node3D links rOrigin with the computed end N2, and the beam is then drawn
                ' from N1 to rOrigin.
                GeometryHelpers.Copy_Node3D(rOrigin, N2)

                If UseWaleN1 Or GENERALTYPE = BinaryResources.GetInt(2) Then
                    ' ANGLE is adjusted only when UseWaleN1 is set or the general type matches the
                    ' resource code. It combines Theta1 and the direction from N1 to rOrigin, each
                    ' scaled by the same pair of resource factors, plus a constant.
                    ANGLE = GeometryHelpers.FindAnglefromX(N1, rOrigin) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)
                    ANGLE = Theta1 * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10) + BinaryResources.GetDouble(90) - ANGLE
                End If
                ' Geometry is created on demand so that Me.Geometry.Path exists before either
                ' renderer writes into it.
                If Geometry Is Nothing Then Geometry = New PathDetection.PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

                Select Case IsConcrete

                    Case True

                        YMIN = BinaryResources.GetDouble(8)
                        PlanRenderer2.DrawPlan_ConcreteBeam(
                            mGraphics, InputData.Slabs(SIndex), CInt(DomainX), CInt(DomainY), PF,
                            XMIN, XMAX, N1, rOrigin, YMIN, YMAX, IsOUT, ANGLE, Theta2,
                            Me.Geometry.Path, Brushes.LightGray)

                    Case False

                        StrutFunctions.Pass_Strut_To_Beam(InputData.Corners(SIndex), oSect)
                        ' In the steel case YMIN takes the beam's rotation and goes into the same
                        ' renderer slot used in the full method. IsOUT is passed where that method
                        ' passes NoCoordinateInfo.
                        YMIN = InputData.Corners(SIndex).BeamData.Rotation
                        PlanRenderer2.DrawPlan_Beam(
                            mGraphics, oSect, CInt(DomainX), CInt(DomainY), PF,
                            XMIN, XMAX, N1, rOrigin, YMIN, YMAX, IsOUT, ANGLE, Theta2,
                            Me.Geometry.Path, Brushes.Crimson, BinaryResources.GetInt(0) <> 0)

                End Select

            Catch ex As Exception
            End Try

        End Sub

    End Class

End Module
