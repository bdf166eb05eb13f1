Option Strict Off
Option Explicit On

Partial Module CodeTables


    Partial Public Class PileModel


        Public Const NineCode As Integer = 9
        'Shaft:
        'piles:


        Public Sub DrawPlanHelicalPile(ByRef g As Graphics, ByRef iPile As Integer, ByVal zXcenter As Integer, ByVal zYcenter As Integer, ByRef PS As GraphDrawing2.GraphSettings _
                                      , ByVal s As ProjectInfoHelper.ProjectInfo2, ByRef topL As HelicalAnchor, ByRef Xc As Double, ByRef Yc As Double, ByRef angleC As Double, Optional ByVal PITC As PathDetection.PathShape = Nothing)
            ' Draws the top (plan) view of one helical pile centred on world point (Xc, Yc), and
            ' only when GeneralType is 1. It draws the plate footprint, an optional grout disc, an
            ' optional external pipe, an optional reinforced-concrete section and then the shaft
            ' section, in that order, so later items cover earlier ones. PITC receives the outline
            ' of the external pipe if there is one, otherwise the outline of the shaft, for use by
            ' the caller.
            Dim R As System.Drawing.Rectangle
            Dim br As System.Drawing.SolidBrush = New SolidBrush(Color.LightGray)
            ' World to pixel: x is measured from PS.Xmin, and y from PS.Ymax with its sign flipped
            ' because screen y grows downward; both axes use XScale so the plan keeps its
            ' proportions. Example: Xc=2, Xmin=0, XScale=50, zXcenter=10 gives xPix=110.
            Dim xPix As Integer = zXcenter + (Xc - PS.Xmin) * PS.XScale
            Dim yPix As Integer = zYcenter + (PS.Ymax - Yc) * PS.XScale
            ' PITC is given a new GraphicsPath on every call, so outlines from an earlier draw
            ' never build up in it.
            If PITC Is Nothing Then PITC = New PathDetection.PathShape
            If PITC IsNot Nothing Then PITC.Path = New Drawing2D.GraphicsPath
            Dim p1 As Integer, p2 As Integer
            Dim DD As Double, D As Integer
            ' Stays Nothing when an external pipe is drawn, so the shaft section then adds nothing
            ' to any outline path.
            Dim innerPITC As PathDetection.PathShape = Nothing
            If GeneralType = 1 Then

                Dim pI As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath

                ' The footprint size is the largest value over all HelixPlates, multiplied by
                ' s.Span and then PS.XScale. Shape 0 is a circle and shape 1 a square, both sized
                ' by Depth; shape 2 is a rectangle, Depth wide and Width tall; shape 3 is a
                ' polygon built from Width and Bext.
                Select Case topL.PlateShape
                    Case 0
                        ' DD starts at 0, so with no plates the footprint has zero size.
                        For iH = 0 To HelixPlates.Count - 1
                            DD = Math.Max(DD, HelixPlates(iH).Depth)
                        Next

                        DD *= s.Span

                        D = DD * PS.XScale

                        ' D / 2 is a floating-point division, and storing the result in an Integer
                        ' rounds it. Example: xPix=110, D=25 gives 97.5, which rounds to 98.
                        p1 = xPix - D / 2
                        p2 = yPix - D / 2
                        pI.AddEllipse(p1, p2, D, D)

                        g.FillPath(Brushes.Crimson, pI)
                        g.DrawPath(Pens.Black, pI)
                    Case 1
                        For iH = 0 To HelixPlates.Count - 1
                            DD = Math.Max(DD, HelixPlates(iH).Depth)
                        Next

                        DD *= s.Span

                        D = DD * PS.XScale

                        p1 = xPix - D / 2
                        p2 = yPix - D / 2
                        R = New System.Drawing.Rectangle With {.X = p1, .Y = p2, .Width = D, .Height = D}
                        pI.AddRectangle(R)
                        g.FillPath(Brushes.Crimson, pI)
                        g.DrawPath(Pens.Black, pI)
                    Case 2
                        Dim H As Double
                        For iH = 0 To HelixPlates.Count - 1
                            DD = Math.Max(DD, HelixPlates(iH).Depth)
                            H = Math.Max(H, HelixPlates(iH).Width)
                        Next

                        DD *= s.Span
                        H *= s.Span

                        Dim Hz As Integer = H * PS.XScale
                        D = DD * PS.XScale

                        p1 = xPix - D / 2
                        p2 = yPix - Hz / 2

                        Dim RC = New System.Drawing.Rectangle With {.X = p1, .Y = p2, .Width = D, .Height = Hz}
                        pI.AddRectangle(RC)
                        g.FillPath(Brushes.Crimson, pI)
                        g.DrawPath(Pens.Black, pI)
                    Case 3
                        Dim Lda As Double
                        For iH = 0 To HelixPlates.Count - 1
                            DD = Math.Max(DD, HelixPlates(iH).Width)
                            Lda = Math.Max(Lda, HelixPlates(iH).Bext)
                        Next

                        DD *= s.Span
                        Lda *= s.Span

                        Dim Lz As Integer = Lda * PS.XScale
                        D = DD * PS.XScale

                        p1 = xPix - D / 2
                        p2 = yPix - Lz / 2

                        ' Points 0, 1 and 2 are corners of a square of side Lz (from Bext), and
                        ' points 3 and 16 are tips at half the Width to the right and left of the
                        ' centre. Point 17 repeats point 0 to close the outline.
                        Dim pts() As Point = New Point(17) {}
                        pts(0).X = xPix - Lz / 2
                        pts(0).Y = yPix - Lz / 2
                        pts(1).X = xPix + Lz / 2
                        pts(1).Y = yPix - Lz / 2
                        pts(3).X = xPix + D / 2
                        pts(3).Y = yPix
                        pts(2).X = xPix + Lz / 2
                        pts(2).Y = yPix + Lz / 2
                        pts(15).X = xPix - Lz / 2
                        pts(15).Y = yPix + Lz / 2
                        pts(16).X = xPix - D / 2
                        pts(16).Y = yPix
                        pts(17).X = pts(0).X
                        pts(17).Y = pts(0).Y
                        pI.AddLines(pts)
                        g.FillPath(Brushes.Crimson, pI)
                        g.DrawPath(Pens.Black, pI)
                End Select

                ' The grout disc is drawn after the plate footprint so it lies on top of it; its
                ' diameter is scaled by XScale only, not by s.Span.
                If ShaftIsGrouted Then
                    D = ShaftGroutDiameter * PS.XScale
                    p1 = xPix - D / 2
                    p2 = yPix - D / 2
                    pI.Reset()
                    pI.AddEllipse(p1, p2, D, D)
                    g.FillPath(Brushes.DarkGray, pI)
                End If

                ' Combined span and pixel factor, passed to the section drawing routines.
                Dim SC As Double = PS.XScale * s.Span
                If PITC Is Nothing Then PITC = New PathDetection.PathShape

                ' With an external pipe, the pipe outline goes into PITC.Path and the shaft is
                ' drawn without collecting a path; without one, the shaft outline is collected
                ' into PITC.
                If topL.HasExternalPipe Then
                    Dim extPipe As SteelBeamXml.SteelBeamSection
                    extPipe.D = topL.ExternalPipe.OuterDiameter
                    extPipe.tP = topL.ExternalPipe.WallThickness
                    extPipe.Type = 1
                    ' Type 1 is the same section code used below for the circular shaft
                    ' (SectionType 0).
                    Call SteelBeamXml.Draw_SteelBeamSection(extPipe, 0, g, SC, xPix, yPix, Color.Red, Nothing, False, 0, False, Color.Black, PITC.Path)
                Else
                    innerPITC = PITC
                End If

                If topL.HasExternalRC Then
                    ' The drawing state is built from a copy of topL.ConcreteSection rather than
                    ' from the section itself.
                    Dim sectionCopy As New SectionModule.ConcreteSection(1)
                    SectionModule.CopySections(topL.ConcreteSection, sectionCopy)
                    Dim state As New SectionAnalysis.SectionState
                    state.Outline = New Drawing2D.GraphicsPath
                    state.SetFromConcreteSection(sectionCopy, 0, True, False, True, 0, sectionCopy.IsEnabled, 1, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
                    ' The plan is rotated by 90 − angleC degrees; the rebar call passes the same
                    ' angle already in radians, while the steel-beam call gets angleC in degrees.
                    ' Example: angleC=30 gives π/3.
                    state.DrawRotatedPlan(g, zXcenter, zYcenter, PS.XScale, s.Span, GeometryHelpers.ToRadians(90 - angleC), PS, Xc, Yc, state.Outline)
                    state.DrawPositionedRebarsRotated(g, state.Rebars, False, xPix, yPix, PS.XScale, SC, -angleC * Math.PI / 180 + Math.PI / 2, Color.Black)
                    state.DrawPositionedSteelBeamsRotated(g, sectionCopy.SteelBeams, False, xPix, yPix, PS.XScale, SC, angleC, CountryLookup.Project3D.GeneralInfo)
                End If

                Dim innerPath As Drawing2D.GraphicsPath = Nothing
                If innerPITC IsNot Nothing Then innerPath = innerPITC.Path

                ' 0 draws a circular pipe; 1 draws a box (Type 3) whose depth and width are both
                ' PipeDiameter and whose thicknesses are all PipeThickness; 2 draws Type 17 from D
                ' and tP only.
                Select Case topL.SectionType
                    Case 0
                        Dim pipe As SteelBeamXml.SteelBeamSection
                        pipe.D = topL.PipeDiameter
                        pipe.tP = topL.PipeThickness
                        pipe.Type = 1
                        Call SteelBeamXml.Draw_SteelBeamSection(pipe, 0, g, SC, xPix, yPix, Color.Red, Nothing, False, 0, False, Color.Black, innerPath)
                    Case 1
                        Dim box As SteelBeamXml.SteelBeamSection
                        box.D = topL.PipeDiameter
                        box.bf = topL.PipeDiameter
                        box.tf = topL.PipeThickness
                        box.tw = topL.PipeThickness
                        box.tP = topL.PipeThickness
                        box.Type = 3
                        Call SteelBeamXml.Draw_SteelBeamSection(box, 0, g, SC, xPix, yPix, Color.Red, Nothing, False, 0, False, Color.Black, innerPath)
                    Case 2
                        Dim square As SteelBeamXml.SteelBeamSection
                        square.D = topL.PipeDiameter
                        square.tP = topL.PipeThickness
                        square.Type = 17
                        Call SteelBeamXml.Draw_SteelBeamSection(square, 0, g, SC, xPix, yPix, Color.Red, Nothing, False, 0, False, Color.Black, innerPath)
                End Select

            End If
        End Sub

        ''' <summary>
        ''' Uses the same GeneralType = 1 test that gates plan drawing and plate allocation.
        ''' </summary>
        Public Function IsHelical() As Boolean
            If GeneralType = 1 Then
                IsHelical = True
            Else
                IsHelical = False
            End If
        End Function
        ''' <summary>
        ''' Each array ends with upper bound nStages, which gives nStages+1 stages. IsActive keeps
        ''' its values, while IsPrestressed and Prestress are reallocated without Preserve and so
        ''' reset to False and 0.
        ''' </summary>
        Public Overloads Sub Redim_Support_Nstages(ByVal nStages As Integer)
            Redim_InputDataNstages(nStages, True)
            Redim_InputNstages(nStages)
        End Sub

        ''' <summary>
        ''' Preserve is only read, never assigned.
        ''' </summary>
        Public Overloads Sub Redim_InputDataNstages(ByVal nStages As Integer, ByRef [Preserve] As Boolean)
            If [Preserve] = True Then
                ReDim Preserve IsActive(nStages)
            Else
                ReDim IsActive(nStages)
            End If
        End Sub
        Public Overloads Sub Redim_InputNstages(ByVal nStages As Integer)
            ReDim IsPrestressed(nStages)
            ReDim Prestress(nStages)

        End Sub

        ''' <summary>
        ''' LateralPoints is cleared first, so it stays Nothing when there are no DX results;
        ''' otherwise it gets the same upper bound as the first dimension of DX.
        ''' </summary>
        Public Sub Redim_LateralStageResults(ByRef lt As PileResultCopier.LateralStageResult, ByRef mR As StageListHelpers.StageSettings)
            lt.LateralPoints = Nothing
            If mR.GeneralInfo.BrickCornerResults.DX IsNot Nothing Then
                Dim n = mR.GeneralInfo.BrickCornerResults.DX.GetUpperBound(0)
                ReDim lt.LateralPoints(n)
            End If
        End Sub
        ''' <summary>
        ''' The range iSi..iSf is inclusive, and an index past IsActive's bound throws. Example: six
        ''' stages, clearing on, iSi=2, iSf=4 leaves only stages 2, 3 and 4 active.
        ''' </summary>
        Public Sub ActivateSupportForStages(ByVal IsON As Boolean, ByVal Deactivate_NOTInSupport As Boolean, ByVal iSi As Integer, ByVal iSf As Integer, ByVal selected_Stage As Integer)
            Dim iStage As Integer
            If Deactivate_NOTInSupport = True Then

                For iStage = 0 To Me.IsActive.GetUpperBound(0)
                    Me.IsActive(iStage) = False
                Next iStage

            End If


            For iStage = iSi To iSf
                Me.IsActive(iStage) = IsON
            Next iStage
        End Sub
        ''' <summary>
        ''' Copies this model into SP2, with load cases unchecked and stage flags copied. Because
        ''' the target is ByRef, a Nothing SP2 is replaced by a new model that the caller receives.
        ''' </summary>
        Public Sub Copy(ByRef SP2 As PileModel)
            CopySupport(Me, SP2, False, True)
        End Sub


        ''' <summary>
        ''' Copies settings field by field. An empty source Name is set to "Anchor" on the source
        ''' itself before it is copied.
        ''' </summary>
        Public Sub CopySupport(ByRef source As PileModel, ByRef target As PileModel, ByRef checkloadcases As Boolean, ByVal ClearResults As Boolean)

            Dim i As Integer

            If target Is Nothing Then target = New PileModel
            If source.Name = "" Then source.Name = "Anchor"
            target.Name = source.Name
            target.Angle = source.Angle
            target.AnglePlan = source.AnglePlan
            target.AllowTension = source.AllowTension
            target.AxialRigidity = source.AxialRigidity
            target.FlexuralRigidity = source.FlexuralRigidity

            target.IncludeShaftFriction = source.IncludeShaftFriction
            target.ShaftIsGrouted = source.ShaftIsGrouted
            target.ShaftGroutDiameter = source.ShaftGroutDiameter
            target.ShaftGroutLimitLength = source.ShaftGroutLimitLength
            target.ShaftGrout_Offset = source.ShaftGrout_Offset
            target.Index = source.Index
            target.GeneralType = source.GeneralType

            ' The target's sections are rebuilt as new Lsection(2, 0) objects, in source order,
            ' and their bounds and flags are then copied.
            target.Sections.Clear()

            For i = 1 To source.Sections.Count
                target.Sections.Add(New HelixPile.Lsection(2, 0))
                target.Sections(i - 1).LowerBound = source.Sections(i - 1).LowerBound
                target.Sections(i - 1).UpperBound = source.Sections(i - 1).UpperBound
                target.Sections(i - 1).Increment = source.Sections(i - 1).Increment
                target.Sections(i - 1).NonHelicalIndex = source.Sections(i - 1).NonHelicalIndex
                target.Sections(i - 1).IsTampered = source.Sections(i - 1).IsTampered
                target.Sections(i - 1).PreviousSection = source.Sections(i - 1).PreviousSection

            Next i

            target.Index = source.Index
            target.IsPile = source.IsPile
            target.IsPermanent = source.IsPermanent
            target.Lfix = source.Lfix
            target.Lfree = source.Lfree
            target.UltimateHorizontalLoad = source.UltimateHorizontalLoad
            target.UltimateVerticalLoad = source.UltimateVerticalLoad
            target.Lexternal = source.Lexternal
            target.LrcONLY = source.LrcONLY
            target.Spacing = source.Spacing
            target.Type = source.Type
            target.PileInstallMethod = source.PileInstallMethod
            target.PrecastTypeDriven = source.PrecastTypeDriven
            target.PileTypeDD = source.PileTypeDD


            target.UseCustomUnbraced = source.UseCustomUnbraced
            target.UnbracedMainShaftDoNotUse = source.UnbracedMainShaftDoNotUse
            target.kUnbraced = source.kUnbraced

            target.CoordX = source.CoordX
            target.CoordZ = source.CoordZ
            target.CoordY = source.CoordY
            target.Rfix = source.Rfix


            target.UseProtection = source.UseProtection
            target.ProtectionType = source.ProtectionType
            target.Tgalvanize = source.Tgalvanize

            ' Load cases and stages:
            Try
                ' If source.IsActive is Nothing this throws, and the outer Catch skips all stage
                ' copying; the remaining settings are still copied.
                Dim n1 As Integer = source.IsActive.GetUpperBound(0)
                Dim n2 As Integer = n1
                ' If target.IsActive is Nothing, the inner Catch leaves n2 equal to n1.
                Try
                    If checkloadcases Then
                        n2 = System.Math.Max(target.IsActive.GetUpperBound(0), n1)
                    End If
                Catch ex As Exception

                End Try
                ' The target's IsActive keeps its values up to n2, and IsPrestressed is
                ' reallocated to n2 as all False. Prestress ends up with upper bound n1 after the
                ' later ReDim.
                ReDim Preserve target.IsActive(n2)
                ReDim target.IsPrestressed(n2)
                ReDim Preserve target.Prestress(n2)

                ' Sizes the source arrays to n1 so that reading indices 0..n1 in the loop stays in
                ' range.
                ReDim Preserve source.IsActive(n1)
                ReDim Preserve source.IsPrestressed(n1)

                ReDim Preserve target.Prestress(n1)
                ' Stage values are copied only when ClearResults is True; otherwise the target
                ' keeps whatever the resizing left in place.
                If ClearResults Then

                    For i = 0 To n1


                        target.IsActive(i) = source.IsActive(i)
                        target.IsPrestressed(i) = source.IsPrestressed(i)

                        target.Prestress(i) = source.Prestress(i)


                    Next i

                End If
            Catch ex As Exception

            End Try

            target.PileInstallMethod = source.PileInstallMethod
            target.PrecastTypeDriven = source.PrecastTypeDriven
            target.PileDriveConditions = source.PileDriveConditions
            target.PileTipPlugCondition = source.PileTipPlugCondition
            target.UseBelledCaisson = source.UseBelledCaisson
            target.BelledDiam = source.BelledDiam
            target.BelledHeight = source.BelledHeight
            target.BelledTbase = source.BelledTbase
            target.IsNotRedundant = source.IsNotRedundant

            target.BottomCleanOutMethod = source.BottomCleanOutMethod
            target.ConcretePlacementMethod = source.ConcretePlacementMethod
            target.ConstructionCodeMethod = source.ConstructionCodeMethod
            target.DeepFoundationTypeCode = source.DeepFoundationTypeCode
            target.DisplacementLocation = source.DisplacementLocation
            target.DriveSequenceCode = source.DriveSequenceCode
            target.DriveSequence2Code = source.DriveSequence2Code
            target.PileTipTreatment = source.PileTipTreatment
            target.MyFins = PileFinModule.PileFinArrangement.CloneList(source.MyFins)

        End Sub
        ''' <summary>
        ''' Grows (or shrinks, if i is below the current bound) each stage array to upper bound i.
        ''' The new stage copies the activity of stage i − 1, and is not prestressed with a
        ''' prestress of 0. Example: i=3 copies IsActive(2); i=0 copies stage 0 onto itself.
        ''' </summary>
        Public Sub AddStage(ByVal i As Integer)
            Dim I0 As Integer = System.Math.Max(0, i - 1)
            ReDim Preserve IsActive(i)
            ReDim Preserve IsPrestressed(i)
            ReDim Preserve Prestress(i)
            IsActive(i) = IsActive(I0)
            IsPrestressed(i) = False
            Prestress(i) = 0
        End Sub
        ''' <summary>
        ''' Shifts every stage after iS down by one, then trims the arrays to upper bound nStages −
        ''' 1. The loop reads index nStages, so the arrays must reach at least that bound. Example:
        ''' iS=1, nStages=3 moves 2 to 1 and 3 to 2, leaving upper bound 2.
        ''' </summary>
        Public Sub DeleteStage(ByVal [iS] As Integer, ByVal nStages As Integer)
            For iStage = [iS] To nStages - 1
                Dim iS1 = iStage + 1
                Prestress(iStage) = Prestress(iS1)
                IsPrestressed(iStage) = IsPrestressed(iS1)
                IsActive(iStage) = IsActive(iS1)

            Next
            Dim N1 As Integer = nStages - 1
            ReDim Preserve IsActive(N1)
            ReDim Preserve IsPrestressed(N1)
            ReDim Preserve Prestress(N1)
        End Sub
        ''' <summary>
        ''' Gives stage ToStage the activity and prestress of stage FromStage; a stage outside the
        ''' arrays is left as it is.
        ''' </summary>
        Public Sub CopyStage(ByVal FromStage As Integer, ByVal ToStage As Integer)
            ' Each array is checked on its own, so a shorter array only skips its own copy.
            If IsActive Is Nothing OrElse FromStage < 0 OrElse ToStage < 0 Then Exit Sub
            If FromStage <= IsActive.GetUpperBound(0) AndAlso ToStage <= IsActive.GetUpperBound(0) Then IsActive(ToStage) = IsActive(FromStage)
            If IsPrestressed IsNot Nothing AndAlso FromStage <= IsPrestressed.GetUpperBound(0) AndAlso ToStage <= IsPrestressed.GetUpperBound(0) Then IsPrestressed(ToStage) = IsPrestressed(FromStage)
            If Prestress IsNot Nothing AndAlso FromStage <= Prestress.GetUpperBound(0) AndAlso ToStage <= Prestress.GetUpperBound(0) Then Prestress(ToStage) = Prestress(FromStage)
        End Sub
        ''' <summary>
        ''' Places the plates along the inclined shaft. The tip point lies Lfix + Lfree back from
        ''' the head (CoordX, CoordZ) along Angle, with the horizontal part scaled by
        ''' cos(AnglePlan). Plates are then stepped back toward the head by InitialOffset and the
        ''' spacings. Example: Angle 90, CoordZ 0, Lfix+Lfree 10, offset 0.5, spacing 1.5 gives
        ''' elevations −9.5, −8.0 and −6.5.
        ''' </summary>
        Public Sub GeneratePlatePositions(ByRef eS As HelicalAnchor, ByVal placeObj As Boolean)

            Dim Xj As Double, Zj As Double, X0 As Double, Z0 As Double
            Dim angleRAD As Double = Me.Angle * Math.PI / 180
            Dim ZOTH As Double = Math.Cos(GeometryHelpers.ToRadians(Me.AnglePlan))
            Dim Si As Double
            ' With different plates, the plate count follows the Helices list.
            If eS.UseDifferentPlates Then
                eS.Nhelix = eS.Helices.Count
            End If
            If HelixPlates Is Nothing Then Call GeneratePlatePositioned(eS, placeObj)

            Dim iH0 As Integer = 0
            If placeObj And eS.HasExternalRC Then iH0 = 1

            ' The array is rebuilt when its upper bound differs from Nhelix + iH0; iH0 counts the
            ' extra external-RC entry.
            If HelixPlates.GetUpperBound(0) <> eS.Nhelix + iH0 Then Call GeneratePlatePositioned(eS, placeObj)

            Dim iH As Integer
            Xj = CoordX - (Lfix + Lfree) * Math.Cos(angleRAD) * ZOTH
            Zj = CoordZ - (Lfix + Lfree) * Math.Sin(angleRAD)


            X0 = Xj + eS.InitialOffset * Math.Cos(angleRAD)
            Z0 = Zj + eS.InitialOffset * Math.Sin(angleRAD)
            ' Uniform plates all use the first helix's spacing.
            Si = eS.Helices(0).Spacing
            Dim I0 As Integer
            For iH = 1 To eS.Nhelix
                If iH >= 1 Then
                    ' With different plates, positions build up: each plate's own Spacing is added
                    ' to reach it from the previous plate, and the first plate sits at
                    ' InitialOffset.
                    If eS.UseDifferentPlates Then

                        I0 = iH - 1

                        HelixPlates(I0).Shape = eS.PlateShape
                        Si = eS.Helices(I0).Spacing
                        If iH > 1 Then
                            X0 = X0 + Si * Math.Cos(angleRAD) * ZOTH
                        End If

                        If iH > 1 Then Z0 = Z0 + Si * Math.Sin(angleRAD)

                        HelixPlates(iH - 1).Depth = eS.Helices(I0).HelixDiameter
                        HelixPlates(iH - 1).Pitch = eS.Helices(I0).Pitch
                        HelixPlates(iH - 1).PlateThickness = eS.Helices(I0).HelixThickness
                        HelixPlates(iH - 1).Width = eS.Helices(I0).Width
                        HelixPlates(iH - 1).Bext = eS.Helices(I0).Bext

                    Else
                        HelixPlates(iH - 1).Shape = eS.PlateShape

                        ' Uniform plates are placed directly at InitialOffset + Si·(iH − 1) from
                        ' the tip.
                        X0 = Xj + (Si * (iH - 1) + eS.InitialOffset) * Math.Cos(angleRAD) * ZOTH
                        Z0 = Zj + (Si * (iH - 1) + eS.InitialOffset) * Math.Sin(angleRAD)

                        HelixPlates(iH - 1).Depth = eS.Helices(0).HelixDiameter
                        HelixPlates(iH - 1).Pitch = eS.Helices(0).Pitch
                        HelixPlates(iH - 1).PlateThickness = eS.Helices(0).HelixThickness
                        ' I0 is never set in this branch and stays 0, so Width and Bext come from
                        ' helix 0, like the other values.
                        HelixPlates(iH - 1).Width = eS.Helices(I0).Width
                        HelixPlates(iH - 1).Bext = eS.Helices(I0).Bext
                    End If
                End If
                HelixPlates(iH - 1).PositionX = X0
                HelixPlates(iH - 1).TopElevation = Z0

            Next
            ' The external RC section is added as the last entry, Lexternal back from the head,
            ' with its sizes taken from the concrete section's Height.
            If eS.HasExternalRC And placeObj Then
                iH = eS.Nhelix + 1
                HelixPlates(iH - 1).Shape = 0
                X0 = CoordX - Lexternal * Math.Cos(angleRAD) * ZOTH
                Z0 = CoordZ - Lexternal * Math.Sin(angleRAD)
                HelixPlates(iH - 1).Depth = eS.ConcreteSection.Height
                HelixPlates(iH - 1).Pitch = 0
                HelixPlates(iH - 1).PlateThickness = 270
                HelixPlates(iH - 1).Width = eS.ConcreteSection.Height
                HelixPlates(iH - 1).Bext = eS.ConcreteSection.Height
                HelixPlates(iH - 1).PositionX = X0
                HelixPlates(iH - 1).TopElevation = Z0
                HelixPlates(iH - 1).IsEnabled = True
            End If

        End Sub

        ''' <summary>
        ''' Allocates Nhelix entries, plus one for the external RC section when placeObj is set, and
        ''' fills each with a new HelixPlate2. Nhelix = 0 gives an empty array, and non-helical
        ''' piles get Nothing.
        ''' </summary>
        Public Sub GeneratePlatePositioned(ByRef eS As HelicalAnchor, ByVal placeObj As Boolean)
            Dim N As Integer

            N = eS.Nhelix - 1

            If GeneralType = 1 Then
                If placeObj AndAlso eS.HasExternalRC Then N += 1


                ReDim HelixPlates(N)


                For i0 = 0 To N
                    HelixPlates(i0) = New HelixPlate2
                Next i0

            Else
                HelixPlates = Nothing
            End If

        End Sub
        ''' <summary>
        ''' dY is applied to CoordZ; CoordY is left unchanged.
        ''' </summary>
        Public Sub Move(ByVal dX As Double, ByVal dY As Double)
            Me.CoordX += dX
            Me.CoordZ += dY

        End Sub
        ''' <summary>
        ''' Builds a temporary user code set for this pile from designSection, then hands it to the
        ''' overload that takes that set.
        ''' </summary>
        Public Overloads Function Return_DesignPileWeight(ByRef iPile As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef iDesign As Integer, ByRef FD As FormulaFormatting.FractionBuilder, ByRef DL_elev As Double)
            Dim tUcase As New SoilCodeDefaults.SoilCodeSet
            Dim UcasesSUsedIndex As Integer
            tUcase.ResetCases(0)
            UcasesSUsedIndex = designSection.Return_UserCodeIndex
            Call designSection.Return_TempUserCode(iPile, UcasesSUsedIndex, tUcase)
            Return Me.Return_DesignPileWeight(iPile, designSection, iDesign, FD, DL_elev, tUcase)
        End Function
    End Class


End Module
