Partial Module SlopeStability2

    Partial Public Class NailFacing

        '.. Activation arrays corresponding to the stages

        Public Sub GenerateFromLine(ByRef EL1() As Double, ByRef EL2() As Double, ByRef NoOfStages As Integer, ByRef Project As CountryLookup.ProjectModel)
            ' BaseLine is rebuilt from the paired arrays, and its points are reversed when the
            ' first EL2 value is below the last.
            BaseLine.GenerateFromXYvalues(EL1, EL2, False, 0.0, 0.0)
            If EL2(0) < EL2(EL2.GetUpperBound(0)) Then
                Array.Reverse(BaseLine.Points)
            End If
            Dim lastPointIndex As Integer = BaseLine.Points.GetUpperBound(0)

            ' Stages 0 to NoOfStages - 1 end up inactive and stage NoOfStages onward active,
            ' because the second loop runs last and also writes index NoOfStages. IsActive must
            ' already reach NoOfStages, or the first loop throws. Every CustomEL takes the Y of
            ' BaseLine's last point.
            For J As Integer = 0 To NoOfStages
                Me.IsActive(J) = False
                CustomEL(J) = BaseLine.Points(lastPointIndex).Y
            Next
            For J As Integer = NoOfStages To Me.IsActive.GetUpperBound(0)
                Me.IsActive(J) = True
                CustomEL(J) = BaseLine.Points(lastPointIndex).Y
            Next

            ' Rebuilds the dependent geometry in order, drawing line and then reinforcement lines,
            ' all offset from the new BaseLine.
            Me.GenerateDrawingLine(Project)

        End Sub
        Public Sub GenerateDrawingLine(ByRef Project As CountryLookup.ProjectModel)
            Dim Tmp As Double
            ' The offset is the slab Height times GeneralInfo.Span. ReferenceRight flips the sign,
            ' placing the drawing line on the other side of the baseline.
            Tmp = Project.Slabs(Me.SlabIndex).Height * Project.GeneralInfo.Span
            If Me.ReferenceRight Then
                Tmp = Tmp * -1.0

            End If
            ' DrawingLine.Points is filled from BaseLine.Points. Because the reinforcement lines
            ' are regenerated straight after, every call leaves all three offset lines consistent
            ' with BaseLine.
            BaseLine.Offset_PathXYandJoin(BaseLine.Points, DrawingLine.Points, Tmp, True)
            Me.GenerateReinforcementLines(Project)

        End Sub
        Public Sub GenerateReinforcementLines(ByRef Project As CountryLookup.ProjectModel)

            Dim Tmp As Double
            ' ExcavationSurface is offset by the slab Height minus the first top bar's
            ' CentreCoord, and the bottom line by the first bottom bar's CentreCoord, both times
            ' Span. For example, Height 0.30, top centre 0.05, bottom centre 0.06 and Span 1 give
            ' 0.25 and 0.06. RStop and RSbot must each hold at least one bar.
            Tmp = (Project.Slabs(Me.SlabIndex).Height - Project.Slabs(Me.SlabIndex).RStop(0).CentreCoord) * Project.GeneralInfo.Span
            Dim Tmp2 As Double = Project.Slabs(Me.SlabIndex).RSbot(0).CentreCoord * Project.GeneralInfo.Span


            ' Uses the same sign rule as the drawing line, so all offsets fall on the side chosen
            ' by ReferenceRight.
            If Me.ReferenceRight Then
                Tmp = Tmp * -1.0
                Tmp2 = Tmp2 * -1.0
            End If

            ExcavationSurface.Offset_PathXY(BaseLine.Points, ExcavationSurface.Points, Tmp, True)
            BottomReinforcementLine.Offset_PathXY(BaseLine.Points, BottomReinforcementLine.Points, Tmp2, True)

        End Sub

#Region "Internal functions - Calculation"


        Public Sub ResetResults(ByRef designSection As SummaryTableBuilder.DesignSection)

            ' i is the last nail index, and -1 when the section has no nails.
            Dim i As Integer = designSection.SoilNails.Count - 1
            Dim NoOfStages As Integer = designSection.GetNumberOfStages()


            ' ReDim without Preserve discards previous results, so each array gets NoOfStages + 1
            ' entries reset to zero or default values.
            ReDim Me.HorizontalControllingSpans(NoOfStages)
            ReDim Me.VerticalControllingSpans(NoOfStages)
            ReDim Me.HorizontalSpacings(NoOfStages)
            ReDim Me.Moments(NoOfStages)
            ReDim Me.AxialForces(NoOfStages)
            ReDim Me.PeakVerticalStresses(NoOfStages)
            ReDim Me.LeftSections(NoOfStages)
            ReDim Me.CapacityBuffer(NoOfStages)
            ReDim Me.NegativeStressChecks(NoOfStages)
            ReDim Me.NegativeMomentCapacities(NoOfStages)
            ReDim Me.EndSections(NoOfStages)
            ReDim Me.FacingThicknesses(NoOfStages)

            ' With no nails, the grids become Nothing; DetermineCriticalSpacings tests IsCritical
            ' for Nothing and returns early.
            If i >= 0 Then

                ReDim Me.NailWidths(i, NoOfStages)
                ReDim Me.CriticalSpacings(i, NoOfStages)
                ReDim Me.IsCritical(i, NoOfStages)

                ReDim Me.FlagGrid(i, NoOfStages)
                ReDim Me.MomentGrid(i, NoOfStages)
                ReDim Me.ReducedMomentsX(i, NoOfStages)
                ReDim Me.PressureGrid(i, NoOfStages)
                ReDim Me.MaxMomentsX(i, NoOfStages)
                ReDim Me.DisplacementGrid(i, NoOfStages)
                ReDim Me.BendingStressX(i, NoOfStages)
                ReDim Me.BendingStressY(i, NoOfStages)

                ReDim Me.NailNormalForces(i, NoOfStages)
                ReDim Me.NailStresses(i, NoOfStages)
                ReDim Me.CompressionGrid(i, NoOfStages)
                ReDim Me.Angles(i, NoOfStages)

            Else

                Me.IsCritical = Nothing
                Me.NailWidths = Nothing
                Me.CriticalSpacings = Nothing
                Me.FlagGrid = Nothing
                Me.MomentGrid = Nothing
                Me.ReducedMomentsX = Nothing
                Me.PressureGrid = Nothing
                Me.MaxMomentsX = Nothing
                Me.DisplacementGrid = Nothing
                Me.BendingStressX = Nothing
                Me.BendingStressY = Nothing


                Me.NailNormalForces = Nothing
                Me.NailStresses = Nothing
                Me.CompressionGrid = Nothing
                Me.Angles = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Copies name, slab index, flags, stage arrays and the four geometry lines. A destination
        ''' line that is missing is created first, so SurfaceLine.Copy always has a target. None of
        ''' the result arrays or grids are copied.
        ''' </summary>
        Public Sub Copy(ByVal S1 As NailFacing, ByRef S2 As NailFacing, ByRef OptionCopyResults As Boolean)

            S2.Name = S1.Name
            S2.SlabIndex = S1.SlabIndex
            If S2.BaseLine Is Nothing Then S2.BaseLine = New SurfaceLineModule.SurfaceLine
            S1.BaseLine.Copy(S1.BaseLine, S2.BaseLine)
            If S2.DrawingLine Is Nothing Then S2.DrawingLine = New SurfaceLineModule.SurfaceLine
            S1.DrawingLine.Copy(S1.DrawingLine, S2.DrawingLine)
            If S2.BottomReinforcementLine Is Nothing Then S2.BottomReinforcementLine = New SurfaceLineModule.SurfaceLine
            S1.BottomReinforcementLine.Copy(S1.BottomReinforcementLine, S2.BottomReinforcementLine)
            If S2.ExcavationSurface Is Nothing Then S2.ExcavationSurface = New SurfaceLineModule.SurfaceLine
            S1.ExcavationSurface.Copy(S1.ExcavationSurface, S2.ExcavationSurface)

            S2.IncludeInShearCap = S1.IncludeInShearCap

            S2.ReferenceRight = S1.ReferenceRight
            S2.Type = S1.Type
            S2.ActivationType = S1.ActivationType
            S2.IsPermanent = S1.IsPermanent



            GeometryHelpers.Array_Copy(S1.IsActive, S2.IsActive, -1.0)
            GeometryHelpers.Array_Copy(S1.CustomEL, S2.CustomEL, -1.0)
            GeometryHelpers.Array_Copy(S1.IncludeInShearCap, S2.IncludeInShearCap, -1.0)


        End Sub
        ''' <summary>
        ''' Writes in the order FromString reads. First the Name line; then SlabIndex,
        ''' ReferenceRight, Type and ActivationType separated by Divider, followed by IsPermanent;
        ''' then the stage upper bound and one line per stage (IsActive, IncludeInShearCap,
        ''' CustomEL); then BaseLine and DrawingLine. A change to the order on one side breaks the
        ''' other.
        ''' </summary>
        Public Overloads Function ToString(ByRef Divider As String, ByRef ConvertKoef As Double) As String

            ToString = ToString & Name & vbNewLine
            ToString = ToString & SlabIndex & Divider
            ToString = ToString & ReferenceRight & Divider
            ToString = ToString & Type & Divider
            ToString = ToString & ActivationType & Divider


            ToString = ToString & IsPermanent & vbNewLine

            ' The upper bound, not the count, is written. FromString passes it to ResetStages,
            ' which treats it as an upper bound, so the stage arrays return at the same size.
            ToString = ToString & IsActive.GetUpperBound(0) & vbNewLine

            For j As Integer = 0 To IsActive.GetUpperBound(0)
                ToString = ToString & IsActive(j) & Divider & IncludeInShearCap(j) & Divider & CustomEL(j) & vbNewLine
            Next

            ToString = ToString & BaseLine.ToString(Divider, ConvertKoef)
            ToString = ToString & DrawingLine.ToString(Divider, ConvertKoef)

        End Function

        ''' <summary>
        ''' StartIndex is passed by reference through every read, so each field is read from where
        ''' the previous read stopped.
        ''' </summary>
        Public Sub FromString(ByRef Del1 As String, ByRef Del2 As String, ByRef VersionNumber As Double, ByRef StartIndex As Integer)
            Name = UnitConversions.GetTextToCharNew(Del1, StartIndex)
            SlabIndex = CInt(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
            ReferenceRight = CBool(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
            Type = CInt(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
            ActivationType = CInt(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
            IsPermanent = CBool(UnitConversions.GetTextToCharNew(Del1, StartIndex))
            Dim NoOfStages As Integer = CInt(UnitConversions.GetTextToCharNew(Del1, StartIndex))
            ResetStages(NoOfStages)
            For j As Integer = 0 To IsActive.GetUpperBound(0)
                IsActive(j) = CBool(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
                IncludeInShearCap(j) = CBool(UnitConversions.GetTextToCharNew(Del1, StartIndex, Del2, True))
                CustomEL(j) = CDbl(UnitConversions.GetTextToCharNew(Del1, StartIndex))
            Next
            ' New lines are created before parsing, so no points from the old geometry survive.
            ' ExcavationSurface and BottomReinforcementLine are not in the text;
            ' GenerateReinforcementLines rebuilds them from BaseLine.
            BaseLine = New SurfaceLineModule.SurfaceLine
            DrawingLine = New SurfaceLineModule.SurfaceLine
            BaseLine.FromString(Del1, Del2, StartIndex, VersionNumber)
            DrawingLine.FromString(Del1, Del2, StartIndex, VersionNumber)

        End Sub
#End Region


#Region "Results - if needed at wall"
        ''' <summary>
        ''' Copies one stage's IsActive, IncludeInShearCap and CustomEL to another. If either index
        ''' is past the upper bound, the three arrays are first grown with Preserve to the larger
        ''' index.
        ''' </summary>
        Public Sub CopyStage(ByRef Stage1 As Integer, ByRef Stage2 As Integer, ByVal copygroundeffects As Boolean)
            Dim S1 As Integer = Me.IsActive.GetUpperBound(0)
            If Stage1 > S1 Or Stage2 > S1 Then
                S1 = Math.Max(Stage1, Stage2)

                ReDim Preserve CustomEL(S1)
                ReDim Preserve IsActive(S1)
                ReDim Preserve IncludeInShearCap(S1)

            End If

            CustomEL(Stage2) = CustomEL(Stage1)
            IsActive(Stage2) = IsActive(Stage1)
            IncludeInShearCap(Stage2) = IncludeInShearCap(Stage1)

        End Sub
        ''' <summary>
        ''' Grows every stage array by one and seeds the new last stage from the previous last: an
        ''' upper bound of 3 becomes 4, and stage 4 is copied from stage 3.
        ''' </summary>
        Public Sub AddStage()
            Dim N1 As Integer = Me.IsActive.GetUpperBound(0)
            Me.ResetStages(N1 + 1)
            Me.CopyStage(N1, N1 + 1, False)
        End Sub
        ''' <summary>
        ''' Adds the stage to every facing, so all facings keep the same stage count.
        ''' </summary>
        Public Shared Sub AddStage(ByRef Fs As List(Of NailFacing))
            For Each F As NailFacing In Fs
                F.AddStage()
            Next
        End Sub
        Public Sub InsertStage(ByRef Css As Integer)
            ' The upper bound is captured before AddStage grows the arrays.
            Dim NoOFStages As Integer = Me.IsActive.GetUpperBound(0)
            Call Me.AddStage()
            For j As Integer = NoOFStages - 1 To Css + 1 Step -1
                Me.CopyStage(j, j - 1, False)
            Next
        End Sub
        Public Sub DeleteStage(ByRef Idx As Integer)
            With Me
                ' Stops when one stage remains, so the arrays never become empty; the three arrays
                ' lose the same index so they stay aligned.
                If .IsActive.GetUpperBound(0) = 0 Then Exit Sub
                GeometryHelpers.Array_RemoveItem(.IsActive, Idx)
                GeometryHelpers.Array_RemoveItem(.IncludeInShearCap, Idx)
                GeometryHelpers.Array_RemoveItem(.CustomEL, Idx)
            End With
        End Sub

        ''' <summary>
        ''' Removes the same stage from every facing, keeping their stage arrays aligned with each
        ''' other.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef Idx As Integer, ByRef Fs As List(Of NailFacing))
            For Each F As NailFacing In Fs
                F.DeleteStage(Idx)
            Next
        End Sub

        Public Sub Copy(ByRef F1 As List(Of NailFacing), ByRef F2 As List(Of NailFacing))
            Try
                ' F2 is cleared first, so its old items are dropped even when F1 is empty, and
                ' each copy starts from New NailFacing(0). Any exception is caught and ends the
                ' loop, leaving F2 with the items added so far.
                F2.Clear()
                If F1.Count = 0 Then Exit Sub
                For J As Integer = 0 To F1.Count - 1
                    F2.Add(New NailFacing(0))
                    Copy(F1(J), F2(J), False)

                Next
            Catch Ex As Exception
            End Try
        End Sub
        Public Sub CalculateCapacitiesAllStages(ByRef StartStage As Integer, ByRef EndStage As Integer, ByRef Code As ConcreteCodeDefaults.ConcreteCode,
                                            ByRef UWs() As MaterialRoutines.Material, ByRef UWcnc() As MaterialRoutines.Material,
                                            ByRef UnitsInfo As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel)


            Dim SlabIdx As Integer = Me.SlabIndex
            ' Covers stages 0 to the IsActive upper bound. LeftSections and NegativeStressChecks
            ' must already have been sized by ResetResults to at least that many entries, or the
            ' loop throws.
            Dim NoOFStages As Integer = Me.IsActive.GetUpperBound(0)
            Dim i As Integer
            Dim LE(NoOFStages) As BeamLoadFunctions.BeamLoad
            Dim BaseBlock As SlabDesign.ConcreteCheckResults
            Dim ShearBlock(NoOFStages) As SlabDesign.ConcreteCheckResults

            LE(0).MomentX = 9.0

            BaseBlock.Lx = 9.0
            BaseBlock.Ly = 9.0

            Dim Factor As Double

            For i = 0 To NoOFStages

                ShearBlock(i).Lx = 9.0
                ShearBlock(i).Lx = 9.0

                LE(NoOFStages).MomentX = 9.0
            Next

            ' Factor is 9.0 divided by the slab FlangeWidth times Span; a zero FlangeWidth gives
            ' infinity in Double arithmetic, not an exception.
            Factor = 9.0 / (project.Slabs(SlabIdx).FlangeWidth * UnitsInfo.Span)

            For i = 0 To NoOFStages

                ShearBlock(i).SlendernessRatio = ShearBlock(i).SlendernessRatio * Factor
                ShearBlock(i).Eccentricity = ShearBlock(i).Eccentricity * Factor
                ' After scaling, Stiffness mirrors SlendernessRatio, Deflection mirrors
                ' Eccentricity and Radius mirrors Inertia. LeftSections and NegativeStressChecks
                ' receive the same six values for each stage.
                ShearBlock(i).Stiffness = ShearBlock(i).SlendernessRatio
                ShearBlock(i).Deflection = ShearBlock(i).Eccentricity
                ShearBlock(i).Inertia = ShearBlock(i).Inertia * Factor
                ShearBlock(i).Radius = ShearBlock(i).Inertia

                'assign results
                Me.LeftSections(i).SlendernessRatio = ShearBlock(i).SlendernessRatio
                Me.LeftSections(i).Eccentricity = ShearBlock(i).Eccentricity
                Me.LeftSections(i).Stiffness = ShearBlock(i).Stiffness
                Me.LeftSections(i).Deflection = ShearBlock(i).Deflection
                Me.LeftSections(i).Inertia = ShearBlock(i).Inertia
                Me.LeftSections(i).Radius = ShearBlock(i).Radius


                Me.NegativeStressChecks(i).SlendernessRatio = ShearBlock(i).SlendernessRatio
                Me.NegativeStressChecks(i).Eccentricity = ShearBlock(i).Eccentricity
                Me.NegativeStressChecks(i).Stiffness = ShearBlock(i).SlendernessRatio
                Me.NegativeStressChecks(i).Deflection = ShearBlock(i).Eccentricity
                Me.NegativeStressChecks(i).Inertia = ShearBlock(i).Inertia
                Me.NegativeStressChecks(i).Radius = ShearBlock(i).Radius
            Next

        End Sub

        ''' <summary>
        ''' Single-stage form of CalculateCapacitiesAllStages. It applies the same scaling by Factor
        ''' and writes results only at index Stage, which must lie within the arrays sized by
        ''' ResetResults.
        ''' </summary>
        Public Sub CalculateCapacities(ByRef Stage As Integer,
                                   ByRef StartStage As Integer, ByRef EndStage As Integer,
                                   ByRef Code As ConcreteCodeDefaults.ConcreteCode,
                                   ByRef UWs() As MaterialRoutines.Material, ByRef UWcnc() As MaterialRoutines.Material,
                                   ByRef UnitsInfo As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel)


            Dim SlabIdx As Integer = Me.SlabIndex
            Dim LE(0) As BeamLoadFunctions.BeamLoad
            Dim BaseBlock As SlabDesign.ConcreteCheckResults
            Dim ShearBlock(0) As SlabDesign.ConcreteCheckResults

            LE(0).MomentX = 9.0

            BaseBlock.Lx = 9.0
            BaseBlock.Ly = 9.0

            ShearBlock(0).Lx = 9.0

            Dim Factor As Double = 9.0 / (project.Slabs(SlabIdx).FlangeWidth * UnitsInfo.Span)


            ShearBlock(0).SlendernessRatio = ShearBlock(0).SlendernessRatio * Factor
            ShearBlock(0).Eccentricity = ShearBlock(0).Eccentricity * Factor
            ShearBlock(0).Stiffness = ShearBlock(0).SlendernessRatio
            ShearBlock(0).Deflection = ShearBlock(0).Eccentricity
            ShearBlock(0).Inertia = ShearBlock(0).Inertia * Factor
            ShearBlock(0).Radius = ShearBlock(0).Inertia

            'assign results
            Me.LeftSections(Stage).SlendernessRatio = ShearBlock(0).SlendernessRatio
            Me.LeftSections(Stage).Eccentricity = ShearBlock(0).Eccentricity
            Me.LeftSections(Stage).Stiffness = ShearBlock(0).Stiffness
            Me.LeftSections(Stage).Deflection = ShearBlock(0).Deflection
            Me.LeftSections(Stage).Inertia = ShearBlock(0).Inertia
            Me.LeftSections(Stage).Radius = ShearBlock(0).Radius


            Me.NegativeStressChecks(Stage).SlendernessRatio = ShearBlock(0).SlendernessRatio
            Me.NegativeStressChecks(Stage).Eccentricity = ShearBlock(0).Eccentricity
            Me.NegativeStressChecks(Stage).Stiffness = ShearBlock(0).SlendernessRatio
            Me.NegativeStressChecks(Stage).Deflection = ShearBlock(0).Eccentricity
            Me.NegativeStressChecks(Stage).Inertia = ShearBlock(0).Inertia
            Me.NegativeStressChecks(Stage).Radius = ShearBlock(0).Radius


        End Sub
        Public Sub CalculateCapacitiesFHWA(ByRef Stage As Integer, ByRef StartStage As Integer)
        End Sub
        'Determination of FHWA correction factor
        Public Function FHWA_ReturnCF(ByRef MySection As SectionModule.ConcreteSection, ByRef UnitsInfo As ProjectInfoHelper.ProjectInfo2) As Double

            ' Permanent facings keep 9.0. Temporary facings take a value from the section Height,
            ' converted by the ratio of MaterialTable Dx entries.
            Dim LearX As Double = 9.0
            If Not Me.IsPermanent Then
                Dim Htemp1 As Double = MySection.Height
                Htemp1 = Htemp1 * (UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(UnitsInfo.UnitSystem - 1).Dx)

                ' Heights up to 85 give 11.0, and heights from 97 give 9.0. In between,
                ' Find_VALinBetweenX works from the points (85, 11) and (97, 9).
                If Htemp1 <= 85.0 Then
                    LearX = 11.0
                ElseIf Htemp1 >= 97.0 Then
                    LearX = 9.0
                Else
                    LearX = GeometryHelpers.Find_VALinBetweenX(Htemp1, 85.0, 11.0, 97.0, 9.0)
                End If

            End If
            FHWA_ReturnCF = LearX
        End Function
        Public Function FHWA_Equation5_42A(ByRef CorrectionFactor As Double, ByVal qult As Double, ByVal Lrs As Double,
                                           ByVal Lra As Double, ByVal Pa As Double, ByVal FricRs As Double, ByVal FricRa As Double,
                                           ByRef MyCrossSection As UnitConversions.UnitConversion, ByRef UnitSystemIndex As Integer) As Double
            ' These parameters are ByVal, so the rescalings stay local and the caller's values are
            ' untouched; CorrectionFactor is ByRef but only read.
            qult = qult * MyCrossSection.L
            Lrs = Lrs * MyCrossSection.L
            Lra = Lra * MyCrossSection.L

            FricRs = FricRs * (MyCrossSection.CrossSectionArea / MyCrossSection.L * 144.0)
            FricRa = FricRa * (MyCrossSection.CrossSectionArea / MyCrossSection.L * 144.0)
            Pa = Pa * MyCrossSection.DensityFactor

            ' Resistance multiplies CorrectionFactor, (FricRs + FricRa) / 2000, qult·Lra/Lrs and
            ' Pa. Lrs is a divisor, so a zero length gives infinity or NaN.
            Dim Resistance As Double = CorrectionFactor * (FricRs + FricRa) / 2000.0 * (qult * Lra / Lrs) * Pa
            ' When UnitSystemIndex is 2, both entries are MaterialTable(1), the ratio is 1 and
            ' Resistance is returned as computed.
            Dim Correction_2 As Double = UnitConversions.MaterialTable(1).PoissonRatio / UnitConversions.MaterialTable(UnitSystemIndex - 1).PoissonRatio
            Return Resistance * Correction_2
        End Function
        Public Function FHWA_Equation5_42b(ByRef CorrectionFactor As Double, ByVal qult As Double, ByVal Lrs As Double,
                                           ByVal Lra As Double, ByVal Pa As Double, ByVal FricRs As Double, ByVal FricRa As Double,
                                           ByRef MyCrossSection As UnitConversions.UnitConversion, ByRef UnitSystemIndex As Integer) As Double
            ' Same steps and formula as FHWA_Equation5_42A, applied to local ByVal copies.
            qult = qult * MyCrossSection.L
            Lrs = Lrs * MyCrossSection.L
            Lra = Lra * MyCrossSection.L

            FricRs = FricRs * (MyCrossSection.CrossSectionArea / MyCrossSection.L * 144.0)
            FricRa = FricRa * (MyCrossSection.CrossSectionArea / MyCrossSection.L * 144.0)
            Pa = Pa * MyCrossSection.DensityFactor

            Dim Resistance As Double = CorrectionFactor * (FricRs + FricRa) / 2000.0 * (qult * Lra / Lrs) * Pa
            Dim Correction_2 As Double = UnitConversions.MaterialTable(1).PoissonRatio / UnitConversions.MaterialTable(UnitSystemIndex - 1).PoissonRatio
            Return Resistance * Correction_2
        End Function

#End Region

#Region "Write Results"
        Public Sub GenerateResultTable(ByRef MyTable(,) As String,
                                       ByRef designSection As SummaryTableBuilder.DesignSection)

            Dim UnitText As String = "" & designSection.ProjectInfo.Packaging & "" & designSection.ProjectInfo.Panel & ""
            Dim NoOfStages As Integer = Me.IsActive.GetUpperBound(0)
            ' Twelve rows by NoOfStages + 2 columns. Column 0 holds the labels, and stage r goes
            ' to column r + 1 because l counts from 1.
            MyTable = New String(11, NoOfStages + 1) {}
            MyTable(0, 0) = "Project"
            MyTable(1, 0) = "ΟνομαFooting" & designSection.ProjectInfo.Panel & ""
            MyTable(2, 0) = "Stages" & designSection.ProjectInfo.Panel & ""
            MyTable(3, 0) = "" & UnitText
            MyTable(4, 0) = "" & UnitText
            MyTable(5, 0) = "" & UnitText
            MyTable(6, 0) = "" & UnitText
            MyTable(7, 0) = "" & UnitText
            MyTable(8, 0) = "" & UnitText
            MyTable(9, 0) = "" & UnitText
            MyTable(10, 0) = "" & UnitText
            MyTable(11, 0) = "" & UnitText
            Dim str2 As String
            Dim l As Integer
            For r As Integer = 0 To NoOfStages
                l = l + 1
                MyTable(0, l) = CStr(r)
                ' Inactive stages show "-" in rows 1 to 11. Active stages whose analysis has not
                ' completed show "RR". Completed stages get values rounded to 3 places, and
                ' Continue For skips the placeholder fill.
                If Not Me.IsActive(r) Then

                    str2 = "-"

                Else
                    ' Completion is read from the first wall's stage r, so Walls(0) must exist and
                    ' hold at least r + 1 stages.
                    If designSection.Walls(0).Stages(r).CompletedAnalysis Then
                        MyTable(1, l) = CStr(Me.HorizontalControllingSpans(r))
                        MyTable(2, l) = CStr(Me.VerticalControllingSpans(r))
                        MyTable(3, l) = CStr(System.Math.Round(Me.NegativeMomentCapacities(r).MomentX, 3))
                        MyTable(4, l) = CStr(System.Math.Round(Me.EndSections(r).MomentX, 3))
                        MyTable(5, l) = CStr(System.Math.Round(Me.NegativeMomentCapacities(r).MomentY, 3))
                        MyTable(6, l) = CStr(System.Math.Round(Me.EndSections(r).MomentY, 3))
                        MyTable(7, l) = CStr(System.Math.Round(Me.LeftSections(r).SlendernessRatio, 3))
                        MyTable(8, l) = CStr(System.Math.Round(Me.LeftSections(r).Eccentricity, 3))
                        MyTable(9, l) = CStr(System.Math.Round(Me.AxialForces(r), 3))
                        MyTable(10, l) = CStr(System.Math.Round(Me.PeakVerticalStresses(r), 3))
                        MyTable(11, l) = CStr(System.Math.Round(Me.LeftSections(r).Inertia, 3))
                        Continue For
                    End If
                    str2 = "RR"

                End If

                MyTable(1, l) = str2
                MyTable(2, l) = str2
                MyTable(3, l) = str2
                MyTable(4, l) = str2
                MyTable(5, l) = str2
                MyTable(6, l) = str2
                MyTable(7, l) = str2
                MyTable(8, l) = str2
                MyTable(9, l) = str2
                MyTable(10, l) = str2
                MyTable(11, l) = str2
            Next

        End Sub
        Public Sub GenerateDataGridAllStages(ByRef DataGr As System.Windows.Forms.DataGridView,
                                             ByRef NotRounded As Boolean,
                                             ByRef designSection As SummaryTableBuilder.DesignSection)
            Dim ResultsCrosssection(,) As String
            ' The table is rebuilt on every call and handed to GenerateGridFromString along with
            ' the NotRounded flag.
            Me.GenerateResultTable(ResultsCrosssection, designSection)
            SummaryTableBuilder.GenerateGridFromString(DataGr, ResultsCrosssection, NotRounded)

        End Sub

        Public Sub DetermineCriticalSpacings(ByRef StageIDX As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef FacingIDX As Integer)
            Dim i As Integer
            Dim CrrTest As Boolean

            Dim MaxDepth() As Double
            Dim NailDepths() As Double
            Dim NailIndices() As Integer

            ' When ResetResults found no nails, the grids are Nothing and there is nothing to
            ' fill.
            If Me.IsCritical Is Nothing Then
                Exit Sub
            End If
            Dim NoOFNails As Integer = designSection.SoilNails.Count - 1
            Dim indexer As Integer = -1
            For i = 0 To NoOFNails

                CrrTest = False
                ' A nail counts in this stage only when it connects to a facing, is active in
                ' StageIDX and has FacingIndex equal to FacingIDX.
                If designSection.SoilNails(i).ConnectToFacing AndAlso (designSection.SoilNails(i).IsActive(StageIDX) And designSection.SoilNails(i).FacingIndex = FacingIDX) Then
                    CrrTest = True
                End If

                Me.IsCritical(i, StageIDX) = CrrTest
                If CrrTest Then
                    Me.NailWidths(i, StageIDX) = designSection.SoilNails(i).Spacing
                    ' indexer counts the counted nails from 0, and the three work arrays grow with
                    ' Preserve to match it.
                    indexer = indexer + 1
                    ReDim Preserve NailIndices(indexer)
                    ReDim Preserve MaxDepth(indexer)
                    ReDim Preserve NailDepths(indexer)
                    NailIndices(indexer) = i
                    NailDepths(indexer) = designSection.SoilNails(i).AnchorZ
                Else
                    Me.NailWidths(i, StageIDX) = -1.0
                    Me.CriticalSpacings(i, StageIDX) = -1.0
                End If
            Next

            'Find maximum depth of each nail
            If indexer >= 1 Then
                Dim j As Integer
                ' Exchange sort by AnchorZ, highest first, moving NailIndices with their depths so
                ' each depth stays paired with its nail.
                For i = 0 To indexer - 1
                    For j = i + 1 To indexer
                        If NailDepths(i) < NailDepths(j) Then
                            GeometryHelpers.SwapValues(NailDepths(i), NailDepths(j))
                            GeometryHelpers.SwapValues(NailIndices(i), NailIndices(j))
                        End If
                    Next
                Next
                ' The first entry is the larger of two gaps: from BaseLine's first point to the
                ' highest nail, and from that nail to the next. Each later entry except the last
                ' is the gap to the following nail. The last is the larger of the previous entry
                ' and the gap to BaseLine's last point. For example, top 10, nails at 8 and 5 and
                ' bottom 0 give 3 and 5.
                MaxDepth(0) = BaseLine.Points(0).Y - NailDepths(0)
                For i = 0 To indexer - 1
                    MaxDepth(i) = Math.Max(MaxDepth(i), NailDepths(i) - NailDepths(i + 1))
                Next
                i = indexer
                MaxDepth(i) = MaxDepth(i - 1)
                MaxDepth(i) = Math.Max(MaxDepth(i), NailDepths(i) - BaseLine.Points(BaseLine.Points.GetUpperBound(0)).Y)
            ElseIf indexer = 0 Then
                ' A single counted nail gets the full height between BaseLine's first and last
                ' points.
                MaxDepth(0) = BaseLine.Points(0).Y - BaseLine.Points(BaseLine.Points.GetUpperBound(0)).Y
            End If

            If indexer >= 0 Then
                For i = 0 To indexer
                    ' Results go back to each nail's original index through NailIndices, and the
                    ' angle grid is filled from AngleFromVerticalAtEL at that nail's depth.
                    Me.CriticalSpacings(NailIndices(i), StageIDX) = MaxDepth(i)
                    Me.Angles(NailIndices(i), StageIDX) = AngleFromVerticalAtEL(NailDepths(i))
                Next
            End If

        End Sub

#End Region
    End Class

End Module
