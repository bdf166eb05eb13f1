Imports System.Drawing.Drawing2D
Partial Module SectionAnalysis
    ''' <summary>
    ''' Module-level pen shared by every caller; its width is read from the resource table, not a
    ''' literal, and because it is one instance, any change to its properties or disposal affects
    ''' every place that draws with it.
    ''' </summary>
    Public OrangePen As New Pen(Color.Orange, BinaryResources.GetFloat(2))

    ''' <summary>
    ''' Forwards to GeometryHelpers.FindProjectionPointToLine; the node is passed as (y, x) while
    ''' both line endpoints are passed as (x, y), so keep this argument order in step with the
    ''' sNodeCl overload below. Distance is ByRef, so any value the helper writes reaches the
    ''' caller.
    ''' </summary>
    Public Function Snode_FindProjectionPointToLine(ByRef Node As NodePoint, ByRef Distance As Double, ByRef LineStart As NodePoint, ByRef LineEnd As NodePoint) As Boolean
        Return GeometryHelpers.FindProjectionPointToLine(Node.y, Node.x, Distance, LineStart.x, LineStart.y, LineEnd.x, LineEnd.y)
    End Function

    ''' <summary>
    ''' Same forwarding as the NodePoint overload, with the same (y, x) order for the node and (x,
    ''' y) order for the line endpoints; the two overloads differ only in the node type they accept.
    ''' </summary>
    Public Function Snode_FindProjectionPointToLine(ByRef Node As HelixPile.sNodeCl, ByRef Distance As Double, ByRef LineStart As HelixPile.sNodeCl, ByRef LineEnd As HelixPile.sNodeCl) As Boolean
        Return GeometryHelpers.FindProjectionPointToLine(Node.y, Node.x, Distance, LineStart.x, LineStart.y, LineEnd.x, LineEnd.y)
    End Function

    ''' <summary>
    ''' Copies only the X and Y of each sNodeCl into new NodeTools.Node instances built with the
    ''' False constructor flag, then lets PointIsLeft decide the side of Node against the line
    ''' through LinePoint at LineAngle; the inputs themselves are not modified.
    ''' </summary>
    Public Function Snode_IsLeftFromLine(ByRef LinePoint As HelixPile.sNodeCl, ByRef LineAngle As Double, ByRef Node As HelixPile.sNodeCl) As Boolean
        Return GeometryHelpers.PointIsLeft(New NodeTools.Node(False) With {.X = LinePoint.x, .Y = LinePoint.y}, LineAngle, New NodeTools.Node(False) With {.X = Node.x, .Y = Node.y})
    End Function

    ''' <summary>
    ''' Converts a bar in place: the material goes through SlabDesign.ModifyUnits_Rebar, Diameter
    ''' and Spacing scale by the length factor, and X and Y scale by the area factor. Example: with
    ''' Units.L = 10, a Diameter of 1.6 becomes 16. Because the bar is changed in place, calling
    ''' this twice applies the factors twice. Rounding touches only Diameter and Spacing; X and Y
    ''' keep full precision.
    ''' </summary>
    Public Sub ModifyUnits_LongBar(ByRef Bar As BarGeometry, ByRef Units As UnitConversions.UnitConversion, ByRef RoundValues As Boolean)
        SlabDesign.ModifyUnits_Rebar(Bar.Material, Units, RoundValues)
        Bar.Diameter *= Units.L
        Bar.Spacing *= Units.L
        Bar.X *= Units.Area
        Bar.Y *= Units.Area
        If RoundValues Then
            Bar.Diameter = Math.Round(Bar.Diameter, BinaryResources.GetInt(2))
            Bar.Spacing = Math.Round(Bar.Spacing, BinaryResources.GetInt(2))
        End If
    End Sub

    ''' <summary>
    ''' Clears the text, then creates one PictureBox per image and adds it to the box's Controls.
    ''' Clearing Text does not remove PictureBoxes added by an earlier call, so they stay in
    ''' Controls.
    ''' </summary>
    Public Sub PopulateRichTextMathReport(ByRef Report As RichTextBox, ByRef Images As List(Of Image))
        Report.Text = ""
        ' Both the array's upper bound and the loop's bounds come from Images.Count and resource
        ' values; the loop reads Images(i), so the bounds must stay inside the list.
        Dim Pictures(Images.Count - BinaryResources.GetInt(0)) As PictureBox
        For i As Integer = BinaryResources.GetInt(1) To Images.Count - BinaryResources.GetInt(0)
            Pictures(i) = New PictureBox
            Pictures(i).Image = Images(i)
            Report.Controls.Add(Pictures(i))
        Next
    End Sub

    Partial Public Class SectionState


        ''' <summary>
        ''' Cleared at the start of each SetFromConcreteSection rebuild; the shape builders here
        ''' assign the single Slice member rather than adding to this list.
        ''' </summary>
        Public Slices As New List(Of HelixPile.classPolygonSlice)
        ''' <summary>
        ''' Stirrups and extra bar layers as SliceGroup entries; cleared at the start of each
        ''' rebuild, then filled by the shape, user-line and prestress routines.
        ''' SetFromRectangle_slab clears it again before adding its second layer.
        ''' </summary>
        Public ShearRebars As New List(Of SliceGroup)



        ''' <summary>
        ''' Recomputed as the last step of each rebuild, after every bar is placed, from
        ''' ReturnPlasticCentroid and the design strengths.
        ''' </summary>
        Public PlasticPoint As New HelixPile.sNodeCl
        ''' <summary>
        ''' Copied from SectionArea before any shape builder runs, because the builders pass Me.Area
        ''' straight into the classPolygonSlice constructor.
        ''' </summary>
        Public Area As Double
        ''' <summary>
        ''' Divisor for the slice step in every shape builder, so it must not be zero. The rebuild
        ''' methods reset it only after the geometry is built, so a new value takes effect on the
        ''' next rebuild, not the current one.
        ''' </summary>
        Public Divisions As Integer = BinaryResources.GetInt(41)
        ''' <summary>
        ''' Copied from the source section or slab at the start of each rebuild.
        ''' </summary>
        Public ConcMatIndex As Integer

        Public RebarMatIndex As Integer
        ''' <summary>
        ''' Copied from mysection.Type; the rebuild's Select Case uses the same value to pick the
        ''' shape builder.
        ''' </summary>
        Public Type As Integer
        Public Outline As GraphicsPath
        Public IsClosed As Boolean
        Public Describe As String
        Public Label As String
        ''' <summary>
        ''' Set from UpdateSect before any shape is built, because SetFromRectangle reads it to gate
        ''' internal stirrup legs. SetGeneralShearReinforcementWithUserRebars also receives it.
        ''' </summary>
        Public HasStirrups As Boolean

        ''' <summary>
        ''' Only returns the incline from Forces.ReturnMomentIncline for LoadIndex, with a flag
        ''' taken from the resource table; no field of this object changes.
        ''' </summary>
        Public Function SetInclinationFromLoad(ByRef Forces As SectionXmlHelper.ElementForces, ByRef LoadIndex As Integer) As Double
            Return Forces.ReturnMomentIncline(BinaryResources.GetInt(1) <> 0, LoadIndex)
        End Function

        ''' <summary>
        ''' Rebuilds the whole section from a ConcreteSection. It resets state, decides the
        ''' prestress and user-line flags, builds the concrete outline by Type, adds steel beams,
        ''' user rebar lines, prestress bars and their stirrups, then relinks bars, labels the
        ''' section and computes the plastic centroid. This overload takes prestress bar entries
        ''' from Project.RebarUnitEntries and builds the label from Project.
        ''' </summary>
        Public Sub SetFromConcreteSection(ByRef mysection As SectionModule.ConcreteSection, ByRef SectionArea As Double,
                                      ByRef Criticalrebar As Boolean, ByRef IsHollow As Boolean, ByRef IsVertical As Boolean,
                                      ByRef VertRebarVertCount As Integer, ByRef UpdateSect As Boolean, ByRef RebarMode As Integer,
                                      ByRef Fcds() As MaterialRoutines.Material, ByRef Fyds() As MaterialRoutines.Material,
                                      ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Project As CountryLookup.ProjectModel)

            'RECOMPUTE
            Dim CriticalRebars As Boolean = Criticalrebar
            ' Starts from a resource flag; only the prestress-type branch below can switch it on,
            ' and the user-line step later requires it.
            Dim UseUserLines As Boolean = BinaryResources.GetInt(0) <> 0

            ' When the section uses user rebars, the caller's Criticalrebar is replaced by a
            ' resource flag before any shape is built.
            If mysection.UseUserRebars Then CriticalRebars = BinaryResources.GetInt(1) <> 0

            HasStirrups = UpdateSect

            Me.Area = SectionArea
            ' Every dimension read from mysection is multiplied by this factor before it reaches a
            ' shape builder, so all geometry below uses one unit.
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Me.RebarMatIndex = mysection.RebarMatIndex
            Me.ConcMatIndex = mysection.ConcMatIndex
            ' Slices and ShearRebars are emptied and Rebars and SecondaryRebars are set to
            ' Nothing, so each call rebuilds the bars from scratch instead of adding to the last
            ' result. Slice is not reset here, so a Type with no matching Case keeps the previous
            ' outline.
            Me.Slices.Clear()
            Me.Rebars = Nothing
            Me.ShearRebars.Clear()
            Me.SecondaryRebars = Nothing
            Me.Type = mysection.Type

            Dim HasPrestress As Boolean = BinaryResources.GetInt(0) <> 0
            ' PrestressType is read only when this combined Type test passes. In a VB Select Case
            ' the first matching Case wins, so if both selectors hold the same value, only the
            ' first branch runs.
            If (If(mysection.Type = BinaryResources.GetInt(20), 1, 0) = BinaryResources.GetInt(1)) And (If(mysection.Type = BinaryResources.GetInt(21), 1, 0) = BinaryResources.GetInt(1)) Then
                Select Case mysection.Prestress.PrestressType
                    Case 0
                        HasPrestress = BinaryResources.GetInt(1) <> 0
                    Case BinaryResources.GetInt(0)
                        CriticalRebars = BinaryResources.GetInt(1) <> 0
                        UseUserLines = BinaryResources.GetInt(1) <> 0
                End Select
            End If

            ' Assigned only in the Type 9 branch when SteelSecHasConc is set; otherwise it keeps
            ' the Double default of zero when passed to SetFromCircle.
            Dim SteelDiameter As Double

            'SET SECTION
            Select Case mysection.Type

                Case 0
                    ' The rectangle width is the larger of FlangeWidth and WebThickness. Example:
                    ' a flange of 300 and a web of 400 give 400 × unitFactor.
                    Me.SetFromRectangle(mysection, mysection.Height * unitFactor, Math.Max(mysection.FlangeWidth, mysection.WebThickness) * unitFactor, CriticalRebars, IsHollow, mysection.UseSingleLayer)

                Case 4
                    ' The vertex count and centre coordinates come from the resource table, not
                    ' from mysection.
                    Me.SetFromCircle(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow)

                Case 3

                    ' Passes the flange and web dimensions plus an extra resource flag to the
                    ' gamma builder.
                    Me.SetFromGammaSection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, BinaryResources.GetInt(1) <> 0, CriticalRebars, IsHollow)

                Case 2

                    Me.SetFromReverseTsection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, CriticalRebars, IsHollow)

                Case 1

                    Me.SetFromTsection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, CriticalRebars, IsHollow)

                Case 7

                    ' Same as the solid circle, plus the inner diameter Dinside scaled by
                    ' unitFactor.
                    Me.SetFromCircleHollow(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow, mysection.Dinside * unitFactor)

                Case 8

                    Me.SetFromOctagon(mysection, mysection.Height * unitFactor, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow)

                Case 9

                    If mysection.SteelSecHasConc Then
                        SteelDiameter = mysection.Height * unitFactor
                    End If
                    ' For Types 9 and 10, the rebar flag passed on is a resource value, not
                    ' CriticalRebars, and HasPrestress is set from another resource flag, so the
                    ' prestress step below depends on that flag.
                    Me.SetFromCircle(mysection, SteelDiameter, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, IsHollow)
                    HasPrestress = BinaryResources.GetInt(1) <> 0

                Case 10

                    Me.SetFromCircle(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, IsHollow)
                    HasPrestress = BinaryResources.GetInt(1) <> 0

            End Select


            ' Runs after the concrete outline exists, so the steel beams are added to the shape
            ' just built.
            If mysection.HasSteelBeams Then SetPolyAllSteelBeams(mysection, IsHollow)

            ' User rebar lines are placed only when UseUserLines is on, RebarMode matches one of
            ' two resource values, and the section uses user rebars. Shear bars are placed after
            ' the longitudinal bars they enclose.
            If UseUserLines AndAlso (RebarMode = BinaryResources.GetInt(0) Or RebarMode = BinaryResources.GetInt(3)) AndAlso mysection.UseUserRebars Then
                SetBarsFromUserLines(mysection, IsVertical, VertRebarVertCount)
                SetGeneralShearReinforcementWithUserRebars(mysection, SectionArea, CriticalRebars, IsVertical, VertRebarVertCount, Me.HasStirrups)
            End If

            ' Layout 0 places bars on a circle of radius e over the resource divisor. Layout 1
            ' uses a square with the same half-size on both axes, and its Y bar count is NbarsX
            ' reduced by one resource value and floored at another. Layout 2 takes separate
            ' half-sizes from e and f. Layout 3 reads user lines from Project.
            If HasPrestress Then
                Select Case mysection.Prestress.PrestressBarLayout
                    Case 0
                        SetPRSReinforcement_Circular(mysection, mysection.Prestress.e / BinaryResources.GetDouble(11), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    Case 1
                        Dim halfSide As Double = mysection.Prestress.e / BinaryResources.GetDouble(11)
                        SetReinforcement_PrestressSquare(mysection, halfSide, halfSide, mysection.Prestress.PrestressSet_NbarsX, Math.Max(mysection.Prestress.PrestressSet_NbarsX - BinaryResources.GetInt(3), BinaryResources.GetInt(1)), Project.RebarUnitEntries(mysection.Prestress.PrestressBarIndex))
                    Case 2
                        Dim halfX As Double = mysection.Prestress.e / BinaryResources.GetDouble(11)
                        Dim halfY As Double = mysection.Prestress.f / BinaryResources.GetDouble(11)
                        SetReinforcement_PrestressSquare(mysection, halfX, halfY, mysection.Prestress.PrestressSet_NbarsX, mysection.Prestress.PrestressSet_NbarsY, Project.RebarUnitEntries(mysection.Prestress.PrestressBarIndex))
                    Case 3
                        SetBarsFromPrestressedUserLines(mysection, IsVertical, VertRebarVertCount, Project)
                End Select
                ' Adds stirrups around the prestress bars just placed; it checks PrestressType
                ' again itself.
                AddPrestressShearBars(mysection)
            End If

            ' Runs after every bar source above has finished, so it sees the final bar set.
            Call ResetRebarConnections()

            Me.Label = Me.ReturnSectionInfo(VertRebarVertCount, Project)
            ' Reset after the geometry is built, so it affects only the next rebuild.
            Me.Divisions = BinaryResources.GetInt(41)

            ' Computed last, because it depends on the finished outline and bars.
            Me.PlasticPoint = Me.ReturnPlasticCentroid(mysection.ConcreteDesignStrength, mysection.DesignSteelYield)
        End Sub

        ''' <summary>
        ''' Runs the same rebuild as the overload above, but without a Project. Prestress bar
        ''' entries come from RebarUnits.UnitEntries, user prestress lines come from
        ''' CountryLookup.Project3D, the label is built from Fcds, Fyds and projectInfo, and
        ''' Divisions is reset from a different resource entry.
        ''' </summary>
        Public Sub SetFromConcreteSection(ByRef mysection As SectionModule.ConcreteSection, ByRef SectionArea As Double,
                                      ByRef Criticalrebar As Boolean, ByRef IsHollow As Boolean, ByRef IsVertical As Boolean,
                                      ByRef VertRebarVertCount As Integer, ByRef UpdateSect As Boolean, ByRef RebarMode As Integer,
                                      ByRef Fcds() As MaterialRoutines.Material, ByRef Fyds() As MaterialRoutines.Material,
                                      ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            Dim CriticalRebars As Boolean = Criticalrebar
            Dim UseUserLines As Boolean = BinaryResources.GetInt(0) <> 0

            If mysection.UseUserRebars Then CriticalRebars = BinaryResources.GetInt(1) <> 0

            HasStirrups = UpdateSect

            Me.Area = SectionArea
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Me.RebarMatIndex = mysection.RebarMatIndex
            Me.ConcMatIndex = mysection.ConcMatIndex
            Me.Slices.Clear()
            Me.Rebars = Nothing
            Me.ShearRebars.Clear()
            Me.SecondaryRebars = Nothing
            Me.Type = mysection.Type

            Dim HasPrestress As Boolean = BinaryResources.GetInt(0) <> 0
            ' The same Type test and PrestressType choice as the other overload; the first
            ' matching Case wins.
            If (If(mysection.Type = BinaryResources.GetInt(20), 1, 0) = BinaryResources.GetInt(1)) And (If(mysection.Type = BinaryResources.GetInt(21), 1, 0) = BinaryResources.GetInt(1)) Then
                Select Case mysection.Prestress.PrestressType
                    Case 0
                        HasPrestress = BinaryResources.GetInt(1) <> 0
                    Case BinaryResources.GetInt(0)
                        CriticalRebars = BinaryResources.GetInt(1) <> 0
                        UseUserLines = BinaryResources.GetInt(1) <> 0
                End Select
            End If

            Dim SteelDiameter As Double

            Select Case mysection.Type

                Case 0
                    Me.SetFromRectangle(mysection, mysection.Height * unitFactor, Math.Max(mysection.FlangeWidth, mysection.WebThickness) * unitFactor, CriticalRebars, IsHollow, mysection.UseSingleLayer)

                Case 4
                    Me.SetFromCircle(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow)

                Case 3

                    Me.SetFromGammaSection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, BinaryResources.GetInt(1) <> 0, CriticalRebars, IsHollow)

                Case 2

                    Me.SetFromReverseTsection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, CriticalRebars, IsHollow)

                Case 1

                    Me.SetFromTsection(mysection, mysection.FlangeWidth * unitFactor, mysection.FlangeThickness * unitFactor, mysection.Height * unitFactor, mysection.WebThickness * unitFactor, CriticalRebars, IsHollow)

                Case 7

                    Me.SetFromCircleHollow(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow, mysection.Dinside * unitFactor)

                Case 8

                    Me.SetFromOctagon(mysection, mysection.Height * unitFactor, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), CriticalRebars, IsHollow)

                Case 9

                    ' Both branches make the same SetFromCircle call; only SteelDiameter differs,
                    ' since it is assigned only when the steel section has concrete and is
                    ' otherwise zero.
                    If mysection.SteelSecHasConc Then
                        SteelDiameter = mysection.Height * unitFactor
                        Me.SetFromCircle(mysection, SteelDiameter, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, IsHollow)
                    Else
                        Me.SetFromCircle(mysection, SteelDiameter, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, IsHollow)
                    End If
                    HasPrestress = BinaryResources.GetInt(1) <> 0

                Case 10

                    Me.SetFromCircle(mysection, mysection.Height * unitFactor, BinaryResources.GetInt(81), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetInt(1) <> 0, IsHollow)
                    HasPrestress = BinaryResources.GetInt(1) <> 0

            End Select


            If mysection.HasSteelBeams Then SetPolyAllSteelBeams(mysection, IsHollow)

            ' The same gating as the other overload: user lines, a RebarMode match and
            ' UseUserRebars must all hold.
            If UseUserLines AndAlso (RebarMode = BinaryResources.GetInt(0) Or RebarMode = BinaryResources.GetInt(3)) AndAlso mysection.UseUserRebars Then
                SetBarsFromUserLines(mysection, IsVertical, VertRebarVertCount)
                SetGeneralShearReinforcementWithUserRebars(mysection, SectionArea, CriticalRebars, IsVertical, VertRebarVertCount, Me.HasStirrups)
            End If

            If HasPrestress Then
                Select Case mysection.Prestress.PrestressBarLayout
                    Case 0
                        SetPRSReinforcement_Circular(mysection, mysection.Prestress.e / BinaryResources.GetDouble(11), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                    Case 1
                        Dim halfSide As Double = mysection.Prestress.e / BinaryResources.GetDouble(11)
                        ' Uses the global RebarUnits table for the bar entry, where the other
                        ' overload uses Project.RebarUnitEntries.
                        SetReinforcement_PrestressSquare(mysection, halfSide, halfSide, mysection.Prestress.PrestressSet_NbarsX, Math.Max(mysection.Prestress.PrestressSet_NbarsX - BinaryResources.GetInt(3), BinaryResources.GetInt(1)), RebarUnits.UnitEntries(mysection.Prestress.PrestressBarIndex))
                    Case 2
                        Dim halfX As Double = mysection.Prestress.e / BinaryResources.GetDouble(11)
                        Dim halfY As Double = mysection.Prestress.f / BinaryResources.GetDouble(11)
                        SetReinforcement_PrestressSquare(mysection, halfX, halfY, mysection.Prestress.PrestressSet_NbarsX, mysection.Prestress.PrestressSet_NbarsY, RebarUnits.UnitEntries(mysection.Prestress.PrestressBarIndex))
                    Case 3
                        SetBarsFromPrestressedUserLines(mysection, IsVertical, VertRebarVertCount, CountryLookup.Project3D)
                End Select
                AddPrestressShearBars(mysection)
            End If

            Call ResetRebarConnections()

            Me.Label = Me.ReturnSectionInfo(VertRebarVertCount, Fcds, Fyds, projectInfo)
            ' This overload's Divisions reset comes from a different resource entry than the other
            ' overload's, so the next rebuild's slice step differs depending on which overload ran
            ' last.
            Me.Divisions = BinaryResources.GetInt(831)

            Me.PlasticPoint = Me.ReturnPlasticCentroid(mysection.ConcreteDesignStrength, mysection.DesignSteelYield)
        End Sub

        ''' <summary>
        ''' Builds the section of a slab strip for one bar Direction. It works out the bar spacing
        ''' in the chosen direction and in the other direction, rounds the strip width up to whole
        ''' spacings, picks the main and second bars, and builds the rectangle through
        ''' SetFromRectangle_slab. Unlike the concrete overloads, it leaves Slices and
        ''' SecondaryRebars untouched.
        ''' </summary>
        Public Sub SetFromSlabSection(ByRef MySlab As SlabReinforcement.Slab, ByRef SectionArea As Double, ByRef Criticalrebar As Boolean,
                                      ByRef IsHollow As Boolean, ByRef IsVertical As Boolean, ByRef Direction As Integer,
                                      ByRef LayerIndex As Integer, ByRef Project As CountryLookup.ProjectModel)
            Dim CriticalRebars As Boolean = Criticalrebar
            Me.Area = SectionArea
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Me.RebarMatIndex = MySlab.RebarMatIndex
            Me.ConcMatIndex = MySlab.ConcMatIndex
            Me.Rebars = Nothing
            Me.ShearRebars.Clear()
            Me.Type = MySlab.Type
            ' The strip width is a resource value divided by GeneralInfo().x.
            Dim StripWidth As Double = BinaryResources.GetDouble(9) / CountryLookup.GeneralInfo().x
            Dim SpacingX, SpacingY, BarSpacing As Double
            Dim UseX, UseY As Boolean
            ' Each Direction case sets either UseX or UseY from a resource flag; a Direction
            ' outside the listed cases leaves both at their False default.
            Select Case Direction
                Case 0
                    UseX = BinaryResources.GetInt(0) <> 0
                Case 1
                    UseY = BinaryResources.GetInt(0) <> 0
                Case 2
                    UseY = BinaryResources.GetInt(0) <> 0
                Case 3
                    UseX = BinaryResources.GetInt(0) <> 0
                Case 4
                    UseX = BinaryResources.GetInt(0) <> 0
            End Select
            Dim ScaleFactor As Double = unitFactor
            ' The default spacing is converted by the ratio of two MaterialTable Dx entries when
            ' the unit system differs from one resource value, then rounded to ah digits minus a
            ' resource value (floored at another). An assignment for one specific unit system runs
            ' last and replaces the result of both steps.
            Dim DefaultSpacing As Double = BinaryResources.GetDouble(96)
            If CountryLookup.GeneralInfo().UnitSystem <> BinaryResources.GetInt(3) Then
                DefaultSpacing *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - BinaryResources.GetInt(0)).Dx
            End If
            DefaultSpacing = Math.Round(DefaultSpacing, Math.Max(CountryLookup.GeneralInfo().ah - BinaryResources.GetInt(2), BinaryResources.GetInt(1)))
            If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Then
                DefaultSpacing = BinaryResources.GetDouble(92)
            End If
            ' The X spacing is read from the Diameters array: its first entry, or the difference
            ' of two entries when the upper bound passes the resource threshold. A value equal to
            ' the resource sentinel falls back to the default, and the result is then scaled by
            ' unitFactor.
            If UseX Then
                If MySlab.Diameters IsNot Nothing Then
                    SpacingX = MySlab.Diameters(BinaryResources.GetInt(1))
                    If MySlab.Diameters.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        SpacingX = MySlab.Diameters(BinaryResources.GetInt(0)) - MySlab.Diameters(BinaryResources.GetInt(1))
                    End If
                Else
                    SpacingX = DefaultSpacing
                End If
                If SpacingX = BinaryResources.GetDouble(8) Then
                    SpacingX = DefaultSpacing
                End If
                SpacingX *= ScaleFactor
                BarSpacing = SpacingX
            End If
            ' Mirrors the X branch but reads the Areas array; if both flags were on, this branch
            ' runs second and its value becomes BarSpacing.
            If UseY Then
                If MySlab.Areas IsNot Nothing Then
                    SpacingY = MySlab.Areas(BinaryResources.GetInt(1))
                    If MySlab.Diameters.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                        SpacingY = MySlab.Areas(BinaryResources.GetInt(0)) - MySlab.Areas(BinaryResources.GetInt(1))
                    End If
                Else
                    SpacingY = DefaultSpacing
                End If
                If SpacingY = BinaryResources.GetDouble(8) Then
                    SpacingY = DefaultSpacing
                End If
                SpacingY *= ScaleFactor
                BarSpacing = SpacingY
            End If
            ' The spacing for the perpendicular bars crosses the arrays: with UseX it comes from
            ' Areas, and with UseY it comes from Diameters. It falls back to the default on the
            ' sentinel value and is scaled the same way.
            Dim OtherSpacing As Double = DefaultSpacing
            If UseX AndAlso MySlab.Areas IsNot Nothing Then
                OtherSpacing = MySlab.Areas(BinaryResources.GetInt(1))
                If MySlab.Diameters.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                    OtherSpacing = MySlab.Areas(BinaryResources.GetInt(0)) - MySlab.Areas(BinaryResources.GetInt(1))
                End If
            End If
            If UseY AndAlso MySlab.Diameters IsNot Nothing Then
                OtherSpacing = MySlab.Diameters(BinaryResources.GetInt(1))
                If MySlab.Diameters.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                    OtherSpacing = MySlab.Diameters(BinaryResources.GetInt(0)) - MySlab.Diameters(BinaryResources.GetInt(1))
                End If
            End If
            If OtherSpacing = BinaryResources.GetDouble(8) Then
                OtherSpacing = DefaultSpacing
            End If
            OtherSpacing *= ScaleFactor
            ' Whole bars that fit in the strip, after which the width is rounded up to one spacing
            ' past that count. Example: a width of 1000 and a spacing of 150 give 6 bars and a
            ' width of 6 × 150 + 150 = 1050.
            Dim BarCount As Integer = CInt(Int(StripWidth / BarSpacing))
            StripWidth = Int(StripWidth / BarSpacing) * BarSpacing + BarSpacing
            Dim MainBar As SlabDesign.Rebar
            Dim CoverDepth As Double
            ' The default layer label; only the X branch below replaces it.
            Dim LayerName As String = TextDecoder.Decode("", 58877)
            Dim SecondBar As SlabDesign.Rebar
            ' Bars and cover are chosen only when CriticalRebars is set. X takes BottomRebars as
            ' the main bar and BottomRebars2 as the second; Y swaps the two. Otherwise MainBar,
            ' SecondBar and CoverDepth keep their defaults.
            If CriticalRebars Then
                If UseX Then
                    MainBar = MySlab.BottomRebars(BinaryResources.GetInt(1))
                    CoverDepth = MySlab.Cover * unitFactor
                    SecondBar = MySlab.BottomRebars2(BinaryResources.GetInt(1))
                    LayerName = TextDecoder.Decode("", 61631)
                End If
                If UseY Then
                    MainBar = MySlab.BottomRebars2(BinaryResources.GetInt(1))
                    SecondBar = MySlab.BottomRebars(BinaryResources.GetInt(1))
                    CoverDepth = MySlab.Cover * unitFactor
                End If
            End If
            ' The second-layer flag is a resource value, not a caller argument.
            SetFromRectangle_slab(MySlab, MySlab.Height * unitFactor, StripWidth, CriticalRebars, IsHollow, CoverDepth, BarCount, MainBar, BarSpacing, LayerName, SecondBar, BinaryResources.GetInt(0) <> 0, OtherSpacing)
            Call ResetRebarConnections()
            ' Passes Direction in the slot where the concrete overload passes VertRebarVertCount.
            Me.Label = Me.ReturnSectionInfo(Direction, Project)
            Me.Divisions = BinaryResources.GetInt(41)
            Me.PlasticPoint = Me.ReturnPlasticCentroid(MySlab.DesignConcreteStrength, MySlab.DesignSteelYield)
        End Sub

        ''' <summary>
        ''' Builds a rectangular slab outline from four corners at ±halfWidth and ±halfHeight,
        ''' stored at resource-indexed slots. Its slice step is a resource factor times the smaller
        ''' half-dimension over Divisions. When rebars apply, it lays one bar line along the bottom
        ''' and can add a second layer as a SliceGroup.
        ''' </summary>
        Public Sub SetFromRectangle_slab(ByRef MySlab As SlabReinforcement.Slab, ByRef Height As Double, ByRef Width As Double, ByRef CriticalRebars As Boolean,
                                         ByRef IsHollow As Boolean, ByRef CoverDepth As Double, ByRef BarCount As Integer, ByRef MainBar As SlabDesign.Rebar,
                                         ByRef BarSpacing As Double, ByRef LayerName As String, ByRef SecondBar As SlabDesign.Rebar, AddSecondLayer As Boolean,
                                         ByRef SecondSpacing As Double)
            Dim halfWidth As Double = Width / BinaryResources.GetDouble(11)
            Dim halfHeight As Double = Height / BinaryResources.GetDouble(11)
            Dim sliceStep As Double = BinaryResources.GetDouble(11) * Math.Min(halfWidth, halfHeight) / Me.Divisions
            Dim Xs(BinaryResources.GetInt(15) - 1) As Double
            Xs(BinaryResources.GetInt(1)) = -halfWidth
            Xs(BinaryResources.GetInt(0)) = halfWidth
            Xs(BinaryResources.GetInt(3)) = halfWidth
            Xs(BinaryResources.GetInt(2)) = -halfWidth
            Dim Ys(BinaryResources.GetInt(15) - 1) As Double
            Ys(BinaryResources.GetInt(1)) = halfHeight
            Ys(BinaryResources.GetInt(0)) = halfHeight
            Ys(BinaryResources.GetInt(3)) = -halfHeight
            Ys(BinaryResources.GetInt(2)) = -halfHeight
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Me.Slice = New HelixPile.classPolygonSlice(Xs, Ys, Me.Area, sliceStep, IsHollow)
            If CriticalRebars Then
                ' The bar line sits at the cover depth above the bottom face and is inset from
                ' each side edge by BarSpacing over the same divisor used for halfWidth, with
                ' BarCount bars added to Me.Rebars.
                Add_ReinforcementLine(-halfWidth + BarSpacing / BinaryResources.GetDouble(11), halfWidth - BarSpacing / BinaryResources.GetDouble(11), -halfHeight + CoverDepth, -halfHeight + CoverDepth, MainBar, BarCount, LayerName, Me.Rebars, BinaryResources.GetInt(1))
                If AddSecondLayer Then
                    ' Clears any stirrups already in the list, so the resource index used below
                    ' must point at the layer added here.
                    Me.ShearRebars.Clear()
                    Dim SecondLayer As New SliceGroup
                    SecondLayer.Material = SecondBar
                    SecondLayer.Scale = SecondSpacing
                    ResetSnodesCL(SecondLayer.POS, BinaryResources.GetInt(0))
                    Me.ShearRebars.Add(SecondLayer)
                    ' The second layer sits above the main bars by a resource factor times the sum
                    ' of both bar diameters (scaled by unitFactor), and spans the full width from
                    ' -halfWidth to halfWidth.
                    Dim LayerY As Double = -halfHeight + CoverDepth + BinaryResources.GetDouble(17) * (MainBar.Diameter + SecondBar.Diameter) * unitFactor
                    Me.ShearRebars(BinaryResources.GetInt(1)).POS(BinaryResources.GetInt(1)).x = -halfWidth
                    Me.ShearRebars(BinaryResources.GetInt(1)).POS(BinaryResources.GetInt(1)).y = LayerY
                    Me.ShearRebars(BinaryResources.GetInt(1)).POS(BinaryResources.GetInt(0)).x = halfWidth
                    Me.ShearRebars(BinaryResources.GetInt(1)).POS(BinaryResources.GetInt(0)).y = LayerY
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces the caller's array (ByRef). When NodeN reaches the resource threshold, the
        ''' array is sized to NodeN and a new node is created for each index from the threshold to
        ''' NodeN; otherwise the array becomes Nothing.
        ''' </summary>
        Public Sub ResetSnodesCL(ByRef POS() As HelixPile.sNodeCl, ByRef NodeN As Integer)
            If NodeN >= BinaryResources.GetInt(1) Then
                ReDim POS(NodeN)
                For i = BinaryResources.GetInt(1) To NodeN
                    POS(i) = New HelixPile.sNodeCl
                Next
            Else
                POS = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Builds the same rectangular outline and slice step as the slab version. Only when
        ''' CriticalRebars is set does it place bars. Without UseSingleLayer it adds perimeter bars,
        ''' minimum bars, an outer stirrup offset by the first bottom bar's CentreCoord, and
        ''' internal legs when the stirrup leg count matches a resource value. With UseSingleLayer
        ''' it places one line taken from RStop.
        ''' </summary>
        Public Sub SetFromRectangle(ByRef mysection As SectionModule.ConcreteSection, ByRef Height As Double, ByRef Width As Double,
                                    ByRef CriticalRebars As Boolean, ByRef IsHollow As Boolean, UseSingleLayer As Boolean)
            Dim halfWidth As Double = Width / BinaryResources.GetDouble(11)
            Dim halfHeight As Double = Height / BinaryResources.GetDouble(11)
            Dim sliceStep As Double = BinaryResources.GetDouble(11) * Math.Min(halfWidth, halfHeight) / Me.Divisions
            Dim Xs(BinaryResources.GetInt(15) - 1) As Double
            Xs(BinaryResources.GetInt(1)) = -halfWidth
            Xs(BinaryResources.GetInt(0)) = halfWidth
            Xs(BinaryResources.GetInt(3)) = halfWidth
            Xs(BinaryResources.GetInt(2)) = -halfWidth
            Dim Ys(BinaryResources.GetInt(15) - 1) As Double
            Ys(BinaryResources.GetInt(1)) = halfHeight
            Ys(BinaryResources.GetInt(0)) = halfHeight
            Ys(BinaryResources.GetInt(3)) = -halfHeight
            Ys(BinaryResources.GetInt(2)) = -halfHeight
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Me.Slice = New HelixPile.classPolygonSlice(Xs, Ys, Me.Area, sliceStep, IsHollow)
            If CriticalRebars Then
                If Not UseSingleLayer Then
                    SetReinforcement_Rectangle(mysection, halfWidth, halfHeight)
                    PlaceMinimumReinforcement_Rectangle(mysection, halfWidth, halfHeight)
                    AddNewShearReinforcementRectVertical(-halfWidth, halfWidth, halfHeight, -halfHeight, mysection.ShearRebar, mysection.RSbot(BinaryResources.GetInt(1)).CentreCoord * unitFactor)
                    ' The two gates test HasStirrups differently (directly, then through a
                    ' resource comparison); when both pass, PositionInternalShearReinforcementLegs
                    ' runs once per gate, and only the second gate adds horizontal legs.
                    If Me.HasStirrups And mysection.N_stirrup_legs = BinaryResources.GetDouble(15) Then
                        PositionInternalShearReinforcementLegs(mysection, mysection.RSbot(BinaryResources.GetInt(1)).CentreCoord * unitFactor, -halfWidth, halfWidth, halfHeight, -halfHeight)
                    End If
                    If If(Me.HasStirrups, 1, 0) = BinaryResources.GetInt(1) And mysection.N_stirrup_legs = BinaryResources.GetDouble(15) Then
                        PositionInternalShearReinforcementLegs(mysection, mysection.RSbot(BinaryResources.GetInt(1)).CentreCoord * unitFactor, -halfWidth, halfWidth, halfHeight, -halfHeight)
                        PositionInternalHorizontalShearReinforcementLegs(mysection, mysection.RSbot(BinaryResources.GetInt(1)).CentreCoord * unitFactor, -halfWidth, halfWidth, halfHeight, -halfHeight)
                    End If
                ElseIf mysection.RStop IsNot Nothing Then
                    ' Position2 of the first top entry is converted to an integer bar count. The
                    ' line runs from -Width to Width at a resource y-coordinate. When RStop is
                    ' Nothing, no single-layer bars are placed.
                    Dim BarCount As Integer = CInt(mysection.RStop(BinaryResources.GetInt(1)).Position2)
                    If BarCount >= BinaryResources.GetInt(0) Then
                        Add_ReinforcementLine(-Width, Width, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mysection.RStop(BinaryResources.GetInt(1)).Bar, BarCount, TextDecoder.Decode("", 59358), Me.Rebars, BinaryResources.GetInt(1))
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Approximates a circle with NPoints vertices around (CenterX, CenterY), with angles
        ''' stepping evenly by a resource constant over NPoints. Its slice step is Diameter over
        ''' Divisions, not the rectangle's formula.
        ''' </summary>
        Public Sub SetFromCircle(ByRef mysection As SectionModule.ConcreteSection, ByRef Diameter As Double, ByRef NPoints As Integer,
                                 ByRef CenterX As Double, ByRef CenterY As Double, ByRef CriticalRebars As Boolean, ByRef IsHollow As Boolean)
            Dim sliceStep As Double = Diameter / Me.Divisions
            Dim i As Integer
            Dim radius As Double = Diameter / BinaryResources.GetDouble(11)
            Dim angle As Double
            Dim Xs(NPoints - BinaryResources.GetInt(0)) As Double
            Dim Ys(NPoints - BinaryResources.GetInt(0)) As Double
            For i = BinaryResources.GetInt(1) To NPoints - BinaryResources.GetInt(0)
                angle = i * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10) / NPoints
                Xs(i) = CenterX + radius * Math.Cos(angle)
                Ys(i) = CenterY + radius * Math.Sin(angle)
            Next
            Me.Slice = New HelixPile.classPolygonSlice(Xs, Ys, Me.Area, sliceStep, IsHollow)
            If CriticalRebars Then
                SetReinforcement_Circular(mysection, radius, CenterX, CenterY)
                Dim CoreDiameter As Double
                Dim unitFactor As Double = BinaryResources.GetDouble(9)
                ' The stirrup diameter is the outer diameter minus the bottom bar's CentreCoord
                ' times the resource divisor, plus the top bar and shear bar diameters, all scaled
                ' by unitFactor. It reads both RSbot and RStop, so both need a first entry when
                ' bars are placed. The stirrup is centred at resource coordinates, not at CenterX
                ' and CenterY.
                CoreDiameter = Diameter - mysection.RSbot(BinaryResources.GetInt(1)).CentreCoord * BinaryResources.GetDouble(11) * unitFactor + mysection.RStop(BinaryResources.GetInt(1)).Bar.Diameter * unitFactor + mysection.ShearRebar.Diameter * unitFactor
                AddNewShearReinforcementCircular(CoreDiameter, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mysection.ShearRebar)
            End If
        End Sub

        ''' <summary>
        ''' Adds one stirrup around the prestress bars, according to the bar layout; no stirrup is
        ''' added when PrestressType() is zero or for layouts other than 0, 1 and 2. The bar
        ''' diameter comes from CountryLookup.Project3D whichever rebuild overload called this, and
        ''' e and f are not scaled by unitFactor here.
        ''' </summary>
        Public Sub AddPrestressShearBars(ByRef mysection As SectionModule.ConcreteSection)
            If mysection.PrestressType() <> 0 Then
                Dim HalfSize As Double = mysection.Prestress.e
                Dim BarDiameter As Double = CountryLookup.Project3D.RebarUnitEntries(mysection.Prestress.PrestressBarIndex).Section.Diameter
                Select Case mysection.Prestress.PrestressBarLayout
                    Case 0
                        ' The circular stirrup size is e plus the bar and shear diameters.
                        ' Example: e = 300, a 20 bar and a 10 stirrup give 330.
                        HalfSize += BarDiameter + mysection.ShearRebar.Diameter
                        AddNewShearReinforcementCircular(HalfSize, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), mysection.ShearRebar)
                    Case 2
                        ' For the rectangular layout, each half-size is e or f plus the shear
                        ' diameter, both divided by the resource divisor, and the stirrup runs
                        ' between the two opposite corners.
                        Dim HalfX As Double = mysection.Prestress.e / BinaryResources.GetDouble(11) + mysection.ShearRebar.Diameter / BinaryResources.GetDouble(11)
                        HalfSize = mysection.Prestress.f / BinaryResources.GetDouble(11) + mysection.ShearRebar.Diameter / BinaryResources.GetDouble(11)
                        Dim Corner1 As New HelixPile.sNodeCl With {.x = HalfX, .y = HalfSize}
                        Dim Corner2 As New HelixPile.sNodeCl With {.x = -HalfX, .y = -HalfSize}
                        Dim Stirrup As New SliceGroup
                        SetShearReinforcementRect(Stirrup, Corner1, Corner2, mysection.ShearRebar, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                        Me.ShearRebars.Add(Stirrup)
                    Case 1
                        Dim HalfSide As Double = mysection.Prestress.e / BinaryResources.GetDouble(11) + mysection.ShearRebar.Diameter / BinaryResources.GetDouble(11)
                        ' For the square layout, HalfSize is recomputed from e exactly as HalfSide
                        ' is, so both corners are symmetric on both axes.
                        HalfSize = HalfSize / BinaryResources.GetDouble(11) + mysection.ShearRebar.Diameter / BinaryResources.GetDouble(11)
                        Dim Corner1 As New HelixPile.sNodeCl With {.x = HalfSide, .y = HalfSize}
                        Dim Corner2 As New HelixPile.sNodeCl With {.x = -HalfSide, .y = -HalfSize}
                        Dim Stirrup As New SliceGroup
                        SetShearReinforcementRect(Stirrup, Corner1, Corner2, mysection.ShearRebar, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))
                        Me.ShearRebars.Add(Stirrup)
                End Select
            End If
        End Sub
    End Class


End Module
