Imports System.Drawing.Drawing2D

Partial Module SectionAnalysis

    Partial Public Class SectionState

        ''' <summary>
        ''' Strain at a bar. The bar is projected onto the line through LinePoint with slope
        ''' LineSlope, and the distance from LinePoint to that foot gives its position along the
        ''' line. The strain is then interpolated between StartStrain at LinePoint and EndStrain at
        ''' EndPoint's distance. If the projection fails, no Return runs and the function yields 0,
        ''' the Double default.
        ''' </summary>
        Function ReturnStrainAtRebar(ByRef Rebar As RebarPoint, ByRef LinePoint As sNodeCl, ByRef LineSlope As Double, ByRef EndPoint As sNodeCl, ByRef StartStrain As Double, ByRef EndStrain As Double) As Double
            'neutral axis
            Dim NAl As New sNodeCl
            Dim NAd As Double
            Dim Pp As New sNodeCl
            Pp.x = Rebar.X
            Pp.y = Rebar.Y
            If Snode_FindProjectionPointToLine(LinePoint, LineSlope, Pp, NAl) Then
                ' Position of the bar along the line, measured from LinePoint to the bar's foot;
                ' deltal below is the full span to EndPoint, which carries EndStrain.
                Dim row2Lddistance As Double = DistanceBetweenNodes(NAl, LinePoint)
                Dim deltal As Double = DistanceBetweenNodes(LinePoint, EndPoint)
                Dim deltaldistance As Double = 0
                ' deltaldistance 0 anchors StartStrain at LinePoint itself, so row2Lddistance is
                ' read on a span running from 0 to deltal.
                NAd = GeometryHelpers.Find_VALinBetweenX(row2Lddistance, deltaldistance, StartStrain, deltal, EndStrain)

                ' Clamps the result into the range the two end strains span, whichever end is
                ' larger, so a foot beyond EndPoint gets EndStrain rather than an extrapolated
                ' value. Example: ends -0.0035 and 0.01 with an interpolated 0.012 give 0.01.
                NAd = Math.Min(NAd, Math.Max(StartStrain, EndStrain))
                NAd = Math.Max(NAd, Math.Min(StartStrain, EndStrain))
                Return NAd
            End If

        End Function

        ''' <summary>
        ''' Plastic counterpart of ReturnStrainAtRebar: the bar's strain is the stepped value
        ''' ReturnStrainAtNodePlastic gives, with PlasticOriginPoint deciding which zone gets
        ''' StartStrain and which gets EndStrain. A failed projection yields 0.
        ''' </summary>
        Function ReturnStrainAtRebarPlastic(ByRef Rebar As RebarPoint, ByRef LinePoint As sNodeCl, ByRef LineSlope As Double, ByRef EndPoint As sNodeCl, ByRef StartStrain As Double, ByRef EndStrain As Double, ByRef PlasticOriginPoint As sNodeCl) As Double
            'neutral axis
            Dim NAl As New sNodeCl
            Dim NAd As Double
            Dim Pp As New sNodeCl
            Pp.x = Rebar.X
            Pp.y = Rebar.Y
            If Snode_FindProjectionPointToLine(LinePoint, LineSlope, Pp, NAl) Then
                ' LinePoint goes in as the line point and EndPoint as the far node, the same order
                ' GenerateStrainAtConcreteSlicePlastic uses for concrete pieces, so bars and
                ' pieces read one plastic pattern.
                NAd = ReturnStrainAtNodePlastic(Pp, LinePoint, LineSlope, EndPoint, StartStrain, EndStrain, PlasticOriginPoint)
                Return NAd
            End If

        End Function

        ''' <summary>
        ''' Strain at a point given by its coordinates, interpolated and clamped as in
        ''' ReturnStrainAtRebar; returns 0 if the projection fails.
        ''' </summary>
        Function ReturnStrainAtNode(ByVal x As Double, ByVal y As Double, ByRef LinePoint As sNodeCl, ByRef LineSlope As Double, ByRef EndPoint As sNodeCl, ByRef StartStrain As Double, ByRef EndStrain As Double) As Double
            'neutral axis
            Dim NAl As New sNodeCl
            Dim NAd As Double
            Dim Pp As New sNodeCl
            Pp.x = x
            Pp.y = y
            If Snode_FindProjectionPointToLine(LinePoint, LineSlope, Pp, NAl) Then
                ' Unlike ReturnStrainAtRebar, the distance here runs from the point to its own
                ' foot on the line, which is its offset across the line rather than its position
                ' along the line from LinePoint.
                Dim row2Lddistance As Double = DistanceBetweenNodes(NAl, Pp)
                Dim deltal As Double = DistanceBetweenNodes(LinePoint, EndPoint)
                Dim deltaldistance As Double = 0
                NAd = GeometryHelpers.Find_VALinBetweenX(row2Lddistance, deltaldistance, StartStrain, deltal, EndStrain)

                NAd = Math.Min(NAd, Math.Max(StartStrain, EndStrain))
                NAd = Math.Max(NAd, Math.Min(StartStrain, EndStrain))
                Return NAd
            End If

        End Function

        ''' <summary>
        ''' Concrete stress and force of one piece, from the strain the caller has already stored in
        ''' Style.Strain. Only a negative (compressive) strain gives stress; zero or tensile strain
        ''' leaves the piece at zero stress and zero force, so concrete carries no tension here.
        ''' </summary>
        Sub CalculateConcreteStressOnSliceDueToStrain(ByRef pSlice As Polygon, ByRef ConcreteMat As MaterialRoutines.Material, ByRef CodeT As ConcreteCodeDefaults.ConcreteCode, ByRef sectionDepth As Double, ByRef NodalDistance As Double, ByRef ConcreteCalculationType As Integer, ByRef FirstSliceStrain As Double)

            ' The GeneralInfo().ac factor multiplies area times stress here and in every other
            ' force this class writes (bars, tendons, steel pieces, GFRP), so all forces are on
            ' one footing before integration.
            Dim gGamma As Double = CountryLookup.GeneralInfo().ac

            If pSlice.Style.Strain < 0 Then
                ' Concrete_SigmaC's result is negated and divided by the code's gConc.
                ' sectionDepth, NodalDistance and ConcreteCalculationType carry the block
                ' parameters and the calculation type that GenerateAllSliceStressStrainsPlastic
                ' passes in.
                pSlice.Style.Stress = -MaterialRoutines.Concrete_SigmaC(pSlice.Style.Strain, ConcreteCalculationType, ConcreteMat, sectionDepth, NodalDistance, FirstSliceStrain) / CodeT.gConc
            Else
                pSlice.Style.Stress = 0
            End If

            ' Force is area times stress times the factor; with zero stress on the tension side,
            ' the piece adds nothing to the sums.
            pSlice.Style.Force = pSlice.area * pSlice.Style.Stress * gGamma

        End Sub

        ''' <summary>
        ''' Runs every piece of one steel shape through CalculatePolySliceSteelStressStrain. The
        ''' parameter names differ from the callee's: sectionDepth and NodalDistance arrive there as
        ''' strainA and strainB, aLineP and bLineP as nodeA and nodeB, and NeutralAxisValue as the
        ''' angle to which the slices' turn is added.
        ''' </summary>
        Sub CalculatePolySteelStressStrain(ByRef pSlice As classPolygonSlice, ByRef bSteelMat As MaterialRoutines.Material, ByRef CodeT As ConcreteCodeDefaults.ConcreteCode, ByRef sectionDepth As Double, ByRef NodalDistance As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef NeutralAxisValue As Double)

            ' A shape without sliced pieces gets no results.
            If pSlice.SlicedContours IsNot Nothing Then
                For i = 0 To pSlice.SlicedContours.Count - 1
                    CalculatePolySliceSteelStressStrain(pSlice.SlicedContours(i), bSteelMat, CodeT, sectionDepth, NodalDistance, aLineP, bLineP, NeutralAxisValue)
                Next
            End If


            Dim xx1(pSlice.SlicedContours.Count - 1) As Single
            Dim xx2(pSlice.SlicedContours.Count - 1) As Single
            Dim xx3(pSlice.SlicedContours.Count - 1) As Single
            Dim xx4(pSlice.SlicedContours.Count - 1) As Single

            For i = 1 To pSlice.SlicedContours.Count - 1
                xx1(i) = pSlice.SlicedContours(i).Centroid.y
                xx2(i) = pSlice.SlicedContours(i).Style.Strain
                xx3(i) = pSlice.SlicedContours(i).Style.Stress
                xx4(i) = pSlice.SlicedContours(i).area
            Next

        End Sub


        ''' <summary>
        ''' Design steel stress from strain: linear up to the design yield strain, then a straight
        ''' hardening line up to UltimateStrain, and zero beyond it. E is the partial factor the
        ''' callers pass (code.gSteel), so the yield strain is BaseStrength / (ElasticModulus × E).
        ''' The sign of the strain is restored at the end, so compression gives negative stress.
        ''' </summary>
        Function Return_SteelStressAtStrain(ByRef Strain As Double, ByRef E As Double, ByRef SteelMT As MaterialRoutines.Material, ByRef DesignStressRatio As Double) As Double
            Dim res As Double
            ' Example: BaseStrength 500, ElasticModulus 200000 and E 1.15 give a yield strain of
            ' 500 / 230000 ≈ 0.002174.
            Dim yieldStrain As Double = SteelMT.BaseStrength / (SteelMT.ElasticModulus * E)

            res = Math.Abs(Strain) * SteelMT.ElasticModulus

            ' Both sides are rounded to 15 places, so a strain equal to the yield strain up to
            ' floating noise stays on the elastic branch. With the numbers above, a strain of
            ' 0.001 gives 0.001 × 200000 = 200.
            If Math.Abs(Math.Round(Strain, 15)) <= Math.Round(yieldStrain, 15) Then
                ' The Min caps the elastic stress at yieldStrain × ElasticModulus, which equals
                ' BaseStrength / E.
                res = Math.Abs(Math.Min(Math.Abs(Strain), yieldStrain)) * SteelMT.ElasticModulus
            Else

                ' Past UltimateStrain the stress is set to zero, so such a bar or piece
                ' contributes no force.
                If Math.Abs(Strain) > SteelMT.UltimateStrain Then

                    res = 0
                Else
                    'inelastic stage
                    Dim m As Double = SteelMT.BaseStrength * (DesignStressRatio - BinaryResources.GetDouble(9)) / (E * (SteelMT.UltimateStrain - yieldStrain))

                    ' The hardening line starts at BaseStrength / E at the yield strain, so it
                    ' joins the elastic cap without a jump. It then rises with slope m, which
                    ' DesignStressRatio (the ultimate-to-yield ratio from SteelHardeningRatio)
                    ' sets over the span from yieldStrain to UltimateStrain.
                    res = SteelMT.BaseStrength / E + (Math.Abs(Strain) - yieldStrain) * m

                End If

            End If

            ' The magnitude was built from Abs(Strain), so the sign is put back here; -0.001 gives
            ' -200 with the example numbers.
            If Strain < 0 Then
                res = res * (-1)
            End If

            Return res

        End Function

        ''' <summary>
        ''' Plastic counterpart of CalculatePolySteelStressStrain: each piece of the shape gets the
        ''' stepped plastic strain and the steel stress and force from it. sectionDepth and
        ''' NodalDistance arrive in the callee as e0 and es, NeutralAxisValue as its angle, and
        ''' PlasticOriginPoint as the point that splits the two strain zones.
        ''' </summary>
        Sub CalculatePolySteelStressStrainPlastic(ByRef pSlice As classPolygonSlice, ByRef bSteelMat As MaterialRoutines.Material, ByRef CodeT As ConcreteCodeDefaults.ConcreteCode, ByRef sectionDepth As Double, ByRef NodalDistance As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef NeutralAxisValue As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef PlasticOriginPoint As sNodeCl)

            If pSlice.SlicedContours IsNot Nothing Then
                For i = 0 To pSlice.SlicedContours.Count - 1
                    CalculatePolySliceSteelStressStrainPlastic(pSlice.SlicedContours(i), bSteelMat, CodeT, sectionDepth, NodalDistance, aLineP, bLineP, NeutralAxisValue, projectInfo, PlasticOriginPoint)
                Next
            End If


            Dim xx1(pSlice.SlicedContours.Count - 1) As Single
            Dim xx2(pSlice.SlicedContours.Count - 1) As Single
            Dim xx3(pSlice.SlicedContours.Count - 1) As Single
            Dim xx4(pSlice.SlicedContours.Count - 1) As Single

            For i = 1 To pSlice.SlicedContours.Count - 1
                xx1(i) = pSlice.SlicedContours(i).Centroid.y
                xx2(i) = pSlice.SlicedContours(i).Style.Strain
                xx3(i) = pSlice.SlicedContours(i).Style.Stress
                xx4(i) = pSlice.SlicedContours(i).area
            Next

        End Sub

        ''' <summary>
        ''' Stores a signed lever arm from the plastic line (through PlasticLineP with slope
        ''' PlasticSlope) for each stress-carrying item it visits. Concrete pieces get it in
        ''' Centroid.Magnitude, bars and tendons in Offset, and steel shape pieces in their
        ''' Centroid.Magnitude. The moment integration reads these fields, so this must run for the
        ''' current line before moments are summed.
        ''' </summary>
        Sub PlaceMomentArmsToSlicesAndRebars(ByRef PlasticLineP As sNodeCl, ByRef PlasticSlope As Double)

            ' Concrete pieces are taken from index 1 on; pieces with no area keep whatever arm
            ' they had.
            For i = 1 To Slice.SlicedContours.Count - 1

                If Slice.SlicedContours(i).area > 0 Then
                    Slice.SlicedContours(i).Centroid.Magnitude = Return_MomentArmFromLine(Slice.SlicedContours(i).Centroid, PlasticLineP, PlasticSlope)

                End If

            Next

            If Rebars IsNot Nothing Then
                ' One node is reused for every bar; each pass writes its X and Y before the arm is
                ' computed, so no bar sees another bar's coordinates.
                Dim pN As New sNodeCl
                For i = 0 To Rebars.GetUpperBound(0)
                    pN.x = Rebars(i).X
                    pN.y = Rebars(i).Y
                    Rebars(i).Offset = Return_MomentArmFromLine(pN, PlasticLineP, PlasticSlope)

                Next
            End If

            If SecondaryRebars IsNot Nothing Then
                Dim pN As New sNodeCl
                For i = 0 To SecondaryRebars.GetUpperBound(0)
                    pN.x = SecondaryRebars(i).X
                    pN.y = SecondaryRebars(i).Y
                    SecondaryRebars(i).Offset = Return_MomentArmFromLine(pN, PlasticLineP, PlasticSlope)

                Next
            End If

            ' Steel shapes: every piece of every shape with positive area gets its arm, in the
            ' same signed convention as the concrete.
            If Slices.Count > 0 Then
                For i = 0 To Slices.Count - 1

                    For i1 = 0 To Slices.Item(i).SlicedContours.Count - 1

                        If Slices.Item(i).SlicedContours(i1).area > 0 Then
                            Slices.Item(i).SlicedContours(i1).Centroid.Magnitude = Return_MomentArmFromLine(Slices.Item(i).SlicedContours(i1).Centroid, PlasticLineP, PlasticSlope)

                        End If

                    Next

                Next
            End If

        End Sub

        ''' <summary>
        ''' Signed perpendicular distance from Point to the line: the length from the point to its
        ''' foot, made negative when Snode_IsLeftFromLine reports the point on the left. Example: a
        ''' point 0.2 from the line gives -0.2 on its left and 0.2 on its right. A failed projection
        ''' yields 0.
        ''' </summary>
        Function Return_MomentArmFromLine(ByRef Point As sNodeCl, ByRef LinePoint As sNodeCl, ByRef LineSlope As Double) As Double
            'neutral axis
            Dim NAl As New sNodeCl
            Dim NAd As Double
            If Snode_FindProjectionPointToLine(LinePoint, LineSlope, Point, NAl) Then
                NAd = DistanceBetweenNodes(Point, NAl)
                If Snode_IsLeftFromLine(LinePoint, LineSlope, Point) Then NAd *= -1.0#
                Return NAd
            End If

        End Function


        ''' <summary>
        ''' Plastic strength with code- and material-derived strain limits. It picks a tension limit
        ''' for the bars and a compressive limit for the concrete, hands them to
        ''' ReturnPlasticMoment, which fills ResultantForce and ResultantMoment by reference, and
        ''' returns the smaller of their absolute values.
        ''' </summary>
        Function ReturnPlasticMomentStrengths(ByRef sMat() As MaterialRoutines.Material, ByRef cMat() As MaterialRoutines.Material, ByRef concreteSection As SectionModule.ConcreteSection, ByRef CodeT As ConcreteCodeDefaults.ConcreteCode, ByRef MaxLength As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef ResultantForce As Double, ByRef ResultantMoment As Double, Optional FireNode As Boolean = False) As Double
            'handle rebar stress first:
            Dim RebarStressDesign As Double = sMat(RebarMatIndex).UltimateStrain
            ' The bar strain limit is the code's MaxStrain divided by a resource constant; a zero
            ' result falls back to a resource default.
            RebarStressDesign = CodeT.MaxStrain / BinaryResources.GetDouble(86)
            If RebarStressDesign = 0 Then RebarStressDesign = BinaryResources.GetDouble(1840)
            Dim ConcreteAtSteelRebarStress As Boolean = False
            Dim ConcreteStressDesign As Double
            ' Concrete limit: the material's UltimateStrain unless it is zero. ACI and EC2 codes
            ' replace it with fixed values, and since EC2 is tested last, it wins if both flags
            ' are set.
            ConcreteStressDesign = cMat(ConcMatIndex).UltimateStrain
            If ConcreteStressDesign = 0 Then ConcreteStressDesign = BinaryResources.GetDouble(1841)
            If CodeT.IsACI Then ConcreteStressDesign = BinaryResources.GetDouble(1841)
            If CodeT.IsEC2 Then ConcreteStressDesign = BinaryResources.GetDouble(1688)

            ' With an external casing, both ends of the strain range use the bar limit, symmetric
            ' about zero; otherwise the compressed end uses the concrete limit. Either range runs
            ' from negative (compression) to positive.
            If concreteSection.HasExternalCasing() Then
                ReturnPlasticMoment(Area, -RebarStressDesign, RebarStressDesign, cMat(ConcMatIndex), sMat(RebarMatIndex), CodeT, ConcreteAtSteelRebarStress, concreteSection, cMat, sMat, projectInfo, ResultantForce, ResultantMoment)
            Else
                ReturnPlasticMoment(Area, -ConcreteStressDesign, RebarStressDesign, cMat(ConcMatIndex), sMat(RebarMatIndex), CodeT, ConcreteAtSteelRebarStress, concreteSection, cMat, sMat, projectInfo, ResultantForce, ResultantMoment)
            End If

            ' Example: ResultantForce -1200 and ResultantMoment 350 give 350.
            Return Math.Min(Math.Abs(ResultantForce), Math.Abs(ResultantMoment))

        End Function

        ''' <summary>
        ''' Returns interaction bending moments for a given force
        ''' </summary>
        Function ReturnPlasticMomentStrengths(ByRef MaxLength As Double, ByRef MaxStrip As Double, ByRef aLineP As sNodeCl,
                                              ByRef PlasticOriginPoint As sNodeCl, ByRef StripWidth As Double, ByRef PlasticSlope As Double, ByRef AxialForce As Double,
                                              ByRef ResultantPoint As sNodeCl, ByRef ResultantForceValue As Double, ByRef ResultantMomentValue As Double,
                                              ByRef ZeroFound As Boolean, ByRef CodeT As ConcreteCodeDefaults.ConcreteCode, ByRef ConcreteAtSteelRebarStressOvercome As Boolean, ByRef PHIfactor As Double,
                                              ByRef concreteSection As SectionModule.ConcreteSection, ByRef cMat As MaterialRoutines.Material, ByRef sMat() As MaterialRoutines.Material,
                                              ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef oProjectionPointToSteelRebarLine As sNodeCl) As Double

            ' Resets the outputs so no values from an earlier line survive. PHIfactor starts at a
            ' resource default, which non-ACI codes keep.
            PHIfactor = BinaryResources.GetDouble(9)
            ZeroFound = False
            ResultantForceValue = 0
            ResultantPoint = PlasticPoint.clone
            ' Area goes through a local copy, so the ByRef chain below cannot change the Area
            ' member itself.
            Dim RecalculateN As Double = Area
            ' Order matters here. The strains, stresses and forces of concrete pieces, bars and
            ' shapes are written first, and the zero search and both integrations read those
            ' stored values afterwards. MaxLength and MaxStrip serve as the two plastic strains e0
            ' and es further down.
            Call GenerateAllSectionStressStrainsPlastic(cMat, sMat(RebarMatIndex), CodeT, MaxLength, MaxStrip, aLineP, PlasticOriginPoint, RecalculateN, concreteSection, projectInfo, oProjectionPointToSteelRebarLine)
            ZeroFound = GeometryHelpers.Find_ZeroValFromNodes(aLineP, PlasticOriginPoint, MaxLength, MaxStrip, oProjectionPointToSteelRebarLine)
            ' The resultant point is taken again from PlasticPoint after the zero search, and
            ' IntegrateDetermineResultantForce receives it by reference.
            ResultantPoint = PlasticPoint.clone
            ResultantForceValue = IntegrateDetermineResultantForce(ResultantPoint)

            'finaly integrates moments all available strips:
            ResultantMomentValue = IntegrateMoments(projectInfo)

            ' The moment is kept only when MaxStrip is positive and at least one bar has IsEdge
            ' set; a positive MaxStrip with no edge bar zeroes it. No bars, or a MaxStrip of zero
            ' or less, keep the integrated moment.
            If Me.Rebars IsNot Nothing Then

                If Rebars.GetUpperBound(0) >= 0 Then
                    If MaxStrip > 0 Then
                        For i = 0 To Rebars.GetUpperBound(0)
                            If Rebars(i).IsEdge = True Then
                                GoTo exitThisLoop
                            End If
                        Next
                        'if there are no rebars found under neutral axis, then resultant moment is 0
                        ResultantMomentValue = 0
                    End If
                End If
            End If
exitThisLoop:

            ' Only ACI-family codes change the results below; for other codes, force and moment
            ' leave unscaled.
            Dim nMaxCompression As Double
            Dim PHIcompression As Double
            If CodeT.IsACI Then

                Dim PHI As Double
                Dim ey As Double

                ' PHI depends on the prestress type. Type 0 uses the ACI factor from the tension
                ' strain MaxStrip against the yield strain, type 1 the LRFD prestress factor, and
                ' type 3 the smaller of the two. Any other type leaves PHI at its initial 0, which
                ' zeroes force and moment below while PHIfactor keeps its start value.
                If concreteSection.Prestress.PrestressType = 0 Then
                    'yielding strain
                    ey = sMat(RebarMatIndex).BaseStrength / sMat(RebarMatIndex).ElasticModulus
                    'reduction factor
                    PHI = ACI_ReturnPHI(MaxStrip, ey, CodeT, ConcreteAtSteelRebarStressOvercome)
                    PHIfactor = PHI
                ElseIf concreteSection.Prestress.PrestressType = 1 Then
                    PHI = LRFD_ReturnPHIprestress(concreteSection.Prestress.PrestressMatType, MaxStrip, MaxLength, BinaryResources.GetDouble(249))
                    PHIfactor = PHI
                ElseIf concreteSection.Prestress.PrestressType = 3 Then
                    ' The yield strain is BaseStrength / ElasticModulus as for type 0, without the
                    ' partial factor Return_SteelStressAtStrain uses; for example, 500 / 200000 =
                    ' 0.0025.
                    ey = sMat(RebarMatIndex).BaseStrength / sMat(RebarMatIndex).ElasticModulus
                    PHI = Math.Min(ACI_ReturnPHI(MaxStrip, ey, CodeT, ConcreteAtSteelRebarStressOvercome), LRFD_ReturnPHIprestress(concreteSection.Prestress.PrestressMatType, MaxStrip, MaxLength, BinaryResources.GetDouble(249)))
                    PHIfactor = PHI
                End If

                ' Both resultants are scaled by the same factor, so the force-to-moment ratio of
                ' the point is unchanged.
                ResultantForceValue *= PHI
                ResultantMomentValue *= PHI


                ' nMaxCompression holds the code's maximum axial compression. For CSA, which is
                ' checked only inside this ACI branch, the CSA value replaces the ACI one.
                PHIcompression = ACI_ReturnMaxCompression(cMat.CompressiveStrength, sMat(RebarMatIndex).BaseStrength, ConcreteAtSteelRebarStressOvercome, concreteSection)
                nMaxCompression = PHIcompression

                If CodeT.IsCSA Then
                    PHIcompression = CSA_ReturnMaxCompression(cMat.CompressiveStrength, sMat(RebarMatIndex).BaseStrength, ConcreteAtSteelRebarStressOvercome, concreteSection, projectInfo)
                    nMaxCompression = PHIcompression

                End If
                ' For prestressed sections, the factored force may not be more compressive than
                ' PHIpl times that maximum; compression is negative, so Max keeps the less
                ' negative of the two.
                If concreteSection.Prestress.PrestressType <> 0 Then
                    Dim PHIpl As Double = LRFD_ReturnPHIprestress(Type, BinaryResources.GetDouble(680), BinaryResources.GetDouble(680), BinaryResources.GetDouble(249))
                    ResultantForceValue = Math.Max(ResultantForceValue, -(PHIpl * nMaxCompression))

                End If
            End If
            ' Display colours of concrete pieces and bars are reset after each evaluation.
            Call SetBackColorsToSlices()
            Call SetBackColorsToRebars()

            ' Returns the factored moment; the factored force goes back through
            ' ResultantForceValue.
            Return ResultantMomentValue

        End Function

        ''' <summary>
        ''' Builds the plastic state for one line position: concrete pieces, then bars and tendons,
        ''' then steel shapes. All three get the same e0 (MaxLength), es (MaxStrip), line points,
        ''' slope offset and split point. Each callee adds the same slices' turn to the slope, so
        ''' concrete, bars and shapes read one strain pattern.
        ''' </summary>
        Sub GenerateAllSectionStressStrainsPlastic(ByRef cMAT As MaterialRoutines.Material, ByRef sMat As MaterialRoutines.Material, ByRef tBB As ConcreteCodeDefaults.ConcreteCode, ByRef MaxLength As Double, ByRef MaxStrip As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef PlasticZOffset As Double, ByRef concreteSection As SectionModule.ConcreteSection, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef oProjectionPointToSteelRebarLine As sNodeCl)
            Dim StDiaX As Double
            Dim StDia As Double
            Dim kj As Integer = 0
            ' StDia and StDiaX are handed to Set_BlockStress_Parameters and then serve as the
            ' concrete diagram parameters of every piece's stress.
            Call Set_BlockStress_Parameters(StDia, StDiaX, cMAT.CompressiveStrength, tBB, projectInfo, concreteSection.Type)
            ' ACI selects calculation type 3 for Concrete_SigmaC; other codes pass 0.
            If tBB.IsACI Then
                kj = 3
            End If
            ' sMat is the caller's array entry by reference, so a zero UltimateStrain is replaced
            ' with the default in the caller's material as well.
            If sMat.UltimateStrain = 0 Then
                sMat.UltimateStrain = BinaryResources.GetDouble(1840)
            End If

            GenerateAllSliceStressStrainsPlastic(cMAT, tBB, MaxLength, MaxStrip, aLineP, bLineP, PlasticZOffset, StDiaX, StDia, kj, projectInfo, oProjectionPointToSteelRebarLine)

            CalculateAllRebarStressesAndStrainsPlastic(sMat, cMAT, tBB, MaxLength, MaxStrip, aLineP, bLineP, PlasticZOffset, StDiaX, StDia, kj, projectInfo, oProjectionPointToSteelRebarLine)

            'rebar stresses:

            If Me.Slices IsNot Nothing Then
                ' One material object is reused. Shape i gets the E and Fy of
                ' concreteSection.SteelBeams(i) and the default ultimate strain, so Slices and
                ' SteelBeams must list shapes in the same order, with SteelBeams at least as long.
                Dim dd As New MaterialRoutines.Material
                For i = 0 To Slices.Count - 1
                    dd.ElasticModulus = concreteSection.SteelBeams(i).SteelSection.E
                    dd.BaseStrength = concreteSection.SteelBeams(i).SteelSection.Fy
                    dd.UltimateStrain = BinaryResources.GetDouble(1840)

                    CalculatePolySteelStressStrainPlastic(Slices(i), dd, tBB, MaxLength, MaxStrip, aLineP, bLineP, PlasticZOffset, projectInfo, oProjectionPointToSteelRebarLine)

                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes the plastic strain, stress and force on the concrete pieces and sums their forces
        ''' into Slice.Contours(0).Style.Force. That total is zeroed first, so repeated calls do not
        ''' accumulate.
        ''' </summary>
        Sub GenerateAllSliceStressStrainsPlastic(ByRef cMat As MaterialRoutines.Material, ByRef BB As ConcreteCodeDefaults.ConcreteCode, ByRef MaxLength As Double, ByRef MaxStrip As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef PlasticZOffset As Double, ByRef DiagramZHeight As Double, ByRef DiagramShift As Double, ByRef DirectOrder As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef oProjectionPointToSteelRebarLine As sNodeCl)
            Dim NAH As Double

            ' Slope of the lines of equal strain: the offset plus the slices' turn, the same sum
            ' the bar and steel-shape routines form from their angle.
            NAH = PlasticZOffset + BinaryResources.GetDouble(12)

            Slice.Contours(0).Style.Force = 0

            ' Only pieces from index 1 with positive area are processed; the others keep their old
            ' strain and add nothing to the total.
            For i = 1 To Slice.SlicedContours.Count - 1
                If Slice.SlicedContours(i).area > 0 Then
                    GenerateStrainAtConcreteSlicePlastic(Slice.SlicedContours(i), MaxLength, MaxStrip, aLineP, bLineP, NAH, oProjectionPointToSteelRebarLine)
                    ' MaxLength (e0) goes in as the first-slice strain; DirectOrder is the
                    ' calculation type chosen in GenerateAllSectionStressStrainsPlastic.
                    CalculateConcreteStressOnSliceDueToStrain(Slice.SlicedContours(i), cMat, BB, DiagramZHeight, DiagramShift, DirectOrder, MaxLength)
                    Slice.Contours(0).Style.Force += Slice.SlicedContours(i).Style.Force
                End If
            Next

            Dim xx1(Slice.SlicedContours.Count - 1) As Single
            Dim xx2(Slice.SlicedContours.Count - 1) As Single
            Dim xx3(Slice.SlicedContours.Count - 1) As Single
            Dim xx4(Slice.SlicedContours.Count - 1) As Single
            Dim xx5(Slice.SlicedContours.Count - 1) As Single

            For i = 1 To Slice.SlicedContours.Count - 1
                xx1(i) = Slice.SlicedContours(i).Centroid.x
                xx2(i) = Slice.SlicedContours(i).Centroid.y
                xx3(i) = Slice.SlicedContours(i).Style.Strain
                xx4(i) = Slice.SlicedContours(i).Style.Stress
                xx5(i) = Slice.SlicedContours(i).area
            Next

        End Sub

        ''' <summary>
        ''' Stepped strain. The node PP and the split point mp are both projected onto the line
        ''' through bLineP with slope NAPZ, and their distances from bLineP along it decide the
        ''' zone. A node nearer than mp's foot gets e0, a farther one gets es, and one exactly level
        ''' gets 0. Example: with mp's foot 0.30 from bLineP, a node at 0.10 gets e0 and one at 0.45
        ''' gets es.
        ''' </summary>
        Function ReturnStrainAtNodePlastic(ByRef PP As sNodeCl, ByRef bLineP As sNodeCl, ByRef NAPZ As Double, ByRef BB As sNodeCl, ByRef e0 As Double, ByRef es As Double, ByRef mp As sNodeCl) As Double
            Dim pNAN As New sNodeCl
            Dim refVar As Boolean = False
            Dim NAZ As Double
            Dim pBB As New sNodeCl
            refVar = Snode_FindProjectionPointToLine(bLineP, NAPZ, PP, pNAN)
            Call Snode_FindProjectionPointToLine(bLineP, NAPZ, mp, pBB)
            If refVar Then
                Dim row2Lddistance As Double = DistanceBetweenNodes(pNAN, bLineP)
                Dim deltazp As Double = DistanceBetweenNodes(pBB, bLineP)
                Dim deltal2 As Double = DistanceBetweenNodes(bLineP, BB)

                ' The comparison is exact on doubles, so the zero case arises only when the two
                ' distances are bit-for-bit equal.
                If row2Lddistance < deltazp Then
                    NAZ = e0
                ElseIf row2Lddistance = deltazp Then
                    'this case happens if we have only one rebar in section which is in neutral axis level
                    NAZ = 0
                Else
                    NAZ = es
                End If
                ReturnStrainAtNodePlastic = NAZ
            End If
        End Function

        ''' <summary>
        ''' Opens the section's edit form unless any bar is fixed. ChangesMade is set only when a
        ''' form opens, from its GetVals result. Level 1 or below opens the concrete section form
        ''' and Level 3 the slab form; other levels, or a section that is not closed, do nothing.
        ''' </summary>
        Sub HandleDoubleClick(ByRef ChangesMade As Boolean, ByRef selectedProjectIndex As Integer, ByRef Level As Integer)
            Dim pIndexArray() As Integer
            Dim indexValue1 As Integer = -1
            If Me.Rebars IsNot Nothing Then
                ' Collects the indices of fixed bars; whether any exist decides the exit below.
                For i = 0 To Me.Rebars.GetUpperBound(0)
                    If Me.Rebars(i).IsFixed = True Then
                        indexValue1 = indexValue1 + 1
                        ReDim Preserve pIndexArray(indexValue1)
                        pIndexArray(indexValue1) = i
                    End If
                Next
                ' indexValue1 stays -1 unless a fixed bar was found.
                If indexValue1 >= 0 Then Exit Sub
            End If

            If Me.IsClosed Then
                'normal concrete wall from Facade
                If Level <= 1 Then
                    Dim F_ConcArea As New FRM_ConcreteSectionsNew(Level, selectedProjectIndex)
                    ChangesMade = F_ConcArea.GetVals
                ElseIf Level = 3 Then
                    Dim F_SlabSect As New FRM_SlabSections(selectedProjectIndex)
                    ChangesMade = F_SlabSect.GetVals
                End If
            End If

        End Sub


        ''' <summary>
        ''' Builds a 21-row string table with one column per Strains entry, plus a leading label
        ''' column when Report is true. Depths, Eccentricities, Capacities, IsActive, Nodes and
        ''' Curvatures are read at the same indices, so each must be at least as long as Strains.
        ''' Rows 4 to 14 stay empty, and with Strains Nothing the table stays Nothing.
        ''' </summary>
        Sub GenerateTable(ByRef Report As Boolean, ByRef TableString(,) As String)
            TableString = Nothing
            If Me.Strains Is Nothing Then Exit Sub
            Dim ZIndex1 As Integer = Me.Strains.GetUpperBound(0)
            Dim i0 As Integer = 0
            Dim ZIndex3Increment As Integer
            If Report = True Then ZIndex3Increment = 1
            ReDim TableString(20, ZIndex1 + ZIndex3Increment)
            If Report = True Then
                TableString(0, 0) = "Slice order"
                TableString(1, 0) = "Yield Strength"
                TableString(3, 0) = "Y positon"
                TableString(2, 0) = "Stress at each slice (" & CountryLookup.GeneralInfo().r & ")"
                TableString(15, 0) = "Area of a Slice (" & CountryLookup.GeneralInfo().b & ")"
                TableString(16, 0) = "Node number"
                TableString(17, 0) = "Node X getion (" & CountryLookup.GeneralInfo().g & ")"
                TableString(18, 0) = "Node Y getion (" & CountryLookup.GeneralInfo().g & ")"
                TableString(19, 0) = "Arm from NA to joint (" & CountryLookup.GeneralInfo().g & ")"
                TableString(20, 0) = GeometryHelpers.ConfigTextTwo
            End If
            Dim i As Integer
            For i = 0 To ZIndex1
                ' Data column index: shifted by one when the label column is present; otherwise
                ' entry 0 lands in column 0.
                i0 = i + ZIndex3Increment
                TableString(0, i0) = i
                ' Depths and Eccentricities are scaled by a resource constant before rounding to
                ' 15 places; strains and capacities are shown as stored, to 3 places.
                TableString(1, i0) = Math.Round(Me.Depths(i) * BinaryResources.GetDouble(86), 15)
                TableString(3, i0) = Math.Round(Me.Eccentricities(i) * BinaryResources.GetDouble(86), 15)
                TableString(2, i0) = Math.Round(Me.Strains(i), 3)
                TableString(15, i0) = Math.Round(Me.Capacities(i), 3)
                If Me.IsActive(i) = True Then
                    'a Node included in this
                    TableString(16, i0) = "Yes"
                    TableString(17, i0) = Math.Round(Me.Nodes(i).x, 1)
                    TableString(18, i0) = Math.Round(Me.Nodes(i).y, 1)
                    ' Straight-line distance from the node to PlasticPoint; for example, node (3,
                    ' 4) and PlasticPoint (0, 0) give 5.0.
                    Dim armLength As Double = ((Me.Nodes(i).x - Me.PlasticPoint.x) ^ 2 + (Me.Nodes(i).y - Me.PlasticPoint.y) ^ 2) ^ 0.5
                    TableString(19, i0) = Math.Round(armLength, 1)
                    TableString(20, i0) = Me.Curvatures(i)
                Else
                    TableString(16, i0) = "No"
                    TableString(17, i0) = "N/A"
                    TableString(18, i0) = "N/A"
                    TableString(19, i0) = "N/A"
                    TableString(20, i0) = "N/A"
                End If

            Next
        End Sub


        ''' <summary>
        ''' Bar table that always has a label column, since Report does not change its layout; rows
        ''' 0 to 3 of 15 are filled. Iterative shows the stress (Elongation) and yield stress
        ''' (Width) that SetRebarResults stored. Otherwise it shows each bar's diameter and area,
        ''' rounded to the project's digit settings.
        ''' </summary>
        Sub GenerateRebarTable(ByRef Report As Boolean, ByRef TableString(,) As String, Optional Iterative As Boolean = False)

            TableString = Nothing
            If Me.Rebars Is Nothing Then
                Exit Sub
            End If
            Dim ZIndex1 As Integer = Me.Rebars.GetUpperBound(0)
            Dim i0 As Integer = 0
            Dim ZIndex3Increment As Integer = 1
            ReDim TableString(14, ZIndex1 + ZIndex3Increment)
            TableString(0, 0) = "Rebar"
            TableString(1, 0) = "Arm (" & CountryLookup.GeneralInfo().d & ")"
            If Iterative = True Then
                TableString(3, 0) = "BI-linear stress diagram Stress"
                TableString(2, 0) = "Yield stress (" & CountryLookup.GeneralInfo().b & ")"
            Else
                TableString(3, 0) = "Stresscheck M (" & CountryLookup.GeneralInfo().d & ")"
                TableString(2, 0) = "Stress check (axial) (" & CountryLookup.GeneralInfo().d & ")"
            End If

            Dim i As Integer
            For i = 0 To ZIndex1
                i0 = i + ZIndex3Increment
                ' Bars are numbered from 1 in array order.
                TableString(0, i0) = i + 1 & " order from left " & Me.Rebars(i).NodeMaterial.Name
                TableString(1, i0) = Math.Round(Me.Rebars(i).X, 3) & " m " & Math.Round(Me.Rebars(i).Y, 3)
                If Iterative = True Then
                    TableString(3, i0) = Me.Rebars(i).Elongation
                    TableString(2, i0) = Math.Round(Me.Rebars(i).Width, 2)
                Else
                    TableString(3, i0) = Math.Round(Me.Rebars(i).NodeMaterial.Diameter, CountryLookup.Project3D.GeneralInfo.ah)
                    TableString(2, i0) = Math.Round(Me.Rebars(i).NodeMaterial.SteelArea, CountryLookup.Project3D.GeneralInfo.ae)
                End If

            Next


        End Sub

        ''' <summary>
        ''' Load and check table: one column per Diameters entry, read together with AxialArray and
        ''' BarMaterials at the same indices, so both must be at least as long. With Diameters
        ''' Nothing, the table stays Nothing.
        ''' </summary>
        Sub GenerateLoadAndCheckTable(ByRef Report As Boolean, ByRef TableString(,) As String)
            TableString = Nothing
            Dim i As Int32
            Dim i0 As Int32
            If Me.Diameters Is Nothing Then Exit Sub
            Dim ZIndex1 As Integer = Me.Diameters.GetUpperBound(0)
            i0 = 0
            Dim ZIndex3Increment As Integer
            If Report = True Then ZIndex3Increment = 1
            ReDim TableString(14, ZIndex1 + ZIndex3Increment)
            If Report = True Then
                ' i is still 0 here, so the labels go into column 0, which the data columns skip
                ' when Report is true.
                TableString(0, i) = "Force(" & CountryLookup.GeneralInfo().r
                TableString(1, i) = "Moment(" & CountryLookup.GeneralInfo().b
                TableString(3, i) = "Stress Check M"
                TableString(2, i) = "Stress Check A"
            End If

            For i = 0 To ZIndex1
                i0 = i + ZIndex3Increment
                TableString(0, i0) = Math.Round(Me.Diameters(i), 3)
                TableString(1, i0) = Math.Round(Me.AxialArray(i), 3)
                TableString(3, i0) = Math.Round(Me.BarMaterials(i).StressCheckM, 2)
                TableString(2, i0) = Math.Round(Me.BarMaterials(i).StressCheck, 2)

            Next
        End Sub

    End Class

End Module

Partial Module SectionAnalysis

    Partial Public Class SectionState

        ' The strains, stresses and forces of the concrete slices, bars and steel shapes for one
        ' strain plane, as the section's integration (IntegrateDetermineResultantForce,
        ' IntegrateMoments) reads them: a slice's Style.Strain/Stress/Force, a bar's Shift
        ' (strain), Elongation (stress), Width (yield stress) and Height (force). Strain varies
        ' linearly from strainA at nodeA to strainB at nodeB across lines at angle + the slices'
        ' turn (BinaryResources.GetDouble(12)); the plastic state has strain e0 on one side of the
        ' line through the plastic origin and es on the other. Compression is negative.

        Sub GenerateStrainAtConcreteSlice(ByRef pSlice As Polygon, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef sliceAngle As Double)
            ' The caller supplies the full slope here; no turn is added, unlike in the bar and
            ' steel-shape routines.
            pSlice.Style.Strain = ReturnStrainAtNode(pSlice.Centroid, nodeA, sliceAngle, nodeB, strainA, strainB)
        End Sub

        Sub GenerateStrainAtConcreteSlicePlastic(ByRef pSlice As Polygon, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef sliceAngle As Double, ByRef PlasticOriginPoint As sNodeCl)
            ' bLineP becomes the line point and aLineP the far node in ReturnStrainAtNodePlastic,
            ' with PlasticOriginPoint splitting e0 from es.
            pSlice.Style.Strain = ReturnStrainAtNodePlastic(pSlice.Centroid, bLineP, sliceAngle, aLineP, e0, es, PlasticOriginPoint)
        End Sub

        Sub CalculateAllRebarStressesAndStrains(ByRef steel As MaterialRoutines.Material, ByRef concrete As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef blockA As Double, ByRef blockB As Double, ByRef delta As Integer)
            ' This turn matches the one steel-shape pieces get in
            ' CalculatePolySliceSteelStressStrain, so bars and shapes share one line.
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            ' ByRef parameters cannot be used inside a lambda in Visual Basic, so the strains and
            ' nodes are copied to locals that the lambdas capture.
            Dim strain0 As Double = strainA, strain1 As Double = strainB
            Dim lineA As sNodeCl = nodeA, lineB As sNodeCl = nodeB
            ' Main bars are plain bars; secondary bars are treated as tendons, which adds their
            ' prestrain and uses their tendon area.
            SetRebarResults(Rebars, steel, code, Function(bar As RebarPoint) ReturnStrainAtRebar(bar, lineA, rebarAngle, lineB, strain0, strain1), False)
            SetRebarResults(SecondaryRebars, steel, code, Function(bar As RebarPoint) ReturnStrainAtRebar(bar, lineA, rebarAngle, lineB, strain0, strain1), True)
        End Sub

        Sub CalculateAllRebarStressesAndStrainsPlastic(ByRef sMat As MaterialRoutines.Material, ByRef cMat As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef angle As Double, ByRef blockBeta As Double, ByRef blockAlpha As Double, ByRef calculationType As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef PlasticOriginPoint As sNodeCl)
            ' Same slope sum as GenerateAllSliceStressStrainsPlastic, so bars share the concrete
            ' pieces' plastic line.
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            Dim strain0 As Double = e0, strain1 As Double = es
            Dim origin As sNodeCl = PlasticOriginPoint, lineA As sNodeCl = aLineP, lineB As sNodeCl = bLineP
            ' lineB goes in as the line point and lineA as the far node, matching the order used
            ' for concrete pieces.
            SetRebarResults(Rebars, sMat, code, Function(bar As RebarPoint) ReturnStrainAtRebarPlastic(bar, lineB, rebarAngle, lineA, strain0, strain1, origin), False)
            SetRebarResults(SecondaryRebars, sMat, code, Function(bar As RebarPoint) ReturnStrainAtRebarPlastic(bar, lineB, rebarAngle, lineA, strain0, strain1, origin), True)
        End Sub

        ''' <summary>
        ''' GFRP bars: the laminate carries tension only (Return_GFRPStressAtStrain gives no stress
        ''' for a compressive strain), at the strength that loadPercent gives.
        ''' </summary>
        Sub CalculateAllRebarStressesAndStrainsGFRP(ByRef laminate As MaterialLibrary.Laminate, ByRef concrete As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef blockA As Double, ByRef blockB As Double, ByRef calculationType As Integer, ByRef loadPercent As Double)
            ' Only the main bars are handled; secondary bars keep their previous results.
            If Rebars Is Nothing Then Exit Sub
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            Dim full As Double = 1
            Dim gGamma As Double = CountryLookup.GeneralInfo().ac
            For i = 0 To Rebars.GetUpperBound(0)
                Dim strain As Double = ReturnStrainAtRebar(Rebars(i), nodeA, rebarAngle, nodeB, strainA, strainB)
                Rebars(i).Shift = strain
                ' Width gets the laminate strength at loadPercent, and Elongation and Height the
                ' stress and force, the same fields steel bars fill.
                Rebars(i).Width = laminate.GetFy(loadPercent)
                ' The fixed 1 takes the argument position where the steel routines pass
                ' code.gSteel.
                Rebars(i).Elongation = Return_GFRPStressAtStrain(strain, full, laminate, angle, loadPercent)
                Rebars(i).Height = Rebars(i).NodeMaterial.SteelArea * Rebars(i).Elongation * gGamma
            Next
        End Sub

        ''' <summary>Strain, stress and force of each piece of a steel shape in the section.</summary>
        Sub CalculatePolySliceSteelStressStrain(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double)
            ' Pieces of a steel shape read strain by their centroid's offset across the line, with
            ' the same turn added as for bars.
            pSlice.Style.Strain = ReturnStrainAtNode(pSlice.Centroid, nodeA, angle + BinaryResources.GetDouble(12), nodeB, strainA, strainB)
            SetSteelSliceResult(pSlice, steel, code)
        End Sub

        Sub CalculatePolySliceSteelStressStrainPlastic(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef PlasticOriginPoint As sNodeCl)
            pSlice.Style.Strain = ReturnStrainAtNodePlastic(pSlice.Centroid, bLineP, angle + BinaryResources.GetDouble(12), aLineP, e0, es, PlasticOriginPoint)
            SetSteelSliceResult(pSlice, steel, code)
        End Sub

        Private Sub SetSteelSliceResult(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode)
            ' Same hardening ratio and partial factor as bars, so shape pieces and bars of one
            ' steel follow one stress curve.
            pSlice.Style.Stress = Return_SteelStressAtStrain(pSlice.Style.Strain, code.gSteel, steel, SteelHardeningRatio(steel))
            pSlice.Style.Force = pSlice.area * pSlice.Style.Stress * CountryLookup.GeneralInfo().ac
        End Sub

        ''' <summary>
        ''' Tendons (the secondary bars) add to the section's strain their own prestrain, which the
        ''' prestress set-up leaves in Area, and carry the tendon area that their set-up leaves in
        ''' Weight.
        ''' </summary>
        Private Sub SetRebarResults(ByRef bars() As RebarPoint, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal strainAt As Func(Of RebarPoint, Double), ByVal areTendons As Boolean)
            ' A missing bar array is skipped, so a section without tendons needs no special case.
            If bars Is Nothing Then Exit Sub
            Dim gGamma As Double = CountryLookup.GeneralInfo().ac
            ' The hardening ratio is computed once and used for every bar in the call.
            Dim ratio As Double = SteelHardeningRatio(steel)
            For i = 0 To bars.GetUpperBound(0)
                Dim strain As Double = strainAt(bars(i))
                ' Example: a section strain of 0.002 at a tendon with prestrain 0.005 gives 0.007
                ' in total, and the stress is read from that.
                If areTendons Then strain += bars(i).Area
                bars(i).Shift = strain
                bars(i).Width = steel.BaseStrength
                bars(i).Elongation = Return_SteelStressAtStrain(strain, code.gSteel, steel, ratio)
                ' Tendons use Weight as their area and plain bars NodeMaterial.SteelArea, times
                ' stress and the GeneralInfo().ac factor.
                bars(i).Height = If(areTendons, bars(i).Weight, bars(i).NodeMaterial.SteelArea) * bars(i).Elongation * gGamma
            Next
        End Sub

        ''' <summary>Ultimate over yield strength of a steel (1, no hardening, where it has none).</summary>
        Private Function SteelHardeningRatio(ByRef steel As MaterialRoutines.Material) As Double
            ' Without ultimate stresses, or with a yield strength of zero or less, the ratio is 1,
            ' which also avoids dividing by zero.
            If steel.UltimateStresses Is Nothing OrElse steel.UltimateStresses.Length = 0 OrElse steel.BaseStrength <= 0 Then Return 1
            ' Only the first ultimate stress is used, and the ratio never drops below 1: 540 / 500
            ' gives 1.08, and 450 / 500 gives 1.
            Return Math.Max(steel.UltimateStresses(0) / steel.BaseStrength, 1)
        End Function

        ''' <summary>
        ''' The label of the section: its bar count, the total bar area and the names of its
        ''' concrete and bar steel.
        ''' </summary>
        Function ReturnSectionInfo(ByRef BarCount As Integer, ByRef Concretes() As MaterialRoutines.Material, ByRef Steels() As MaterialRoutines.Material, ByRef Info As ProjectInfoHelper.ProjectInfo2) As String
            ' The count includes tendons; for example, 8 bars and 4 tendons give "12 bars, As =
            ' ...".
            Dim nBars As Integer = If(Rebars Is Nothing, 0, Rebars.Length) + If(SecondaryRebars Is Nothing, 0, SecondaryRebars.Length)
            Dim Text As String = nBars & " bars, As = " & Math.Round(ReturnReinforcementBarTotalArea(), 4)
            ' A material name is added only when its index lies within the array; otherwise the
            ' label ends after the area.
            If Concretes IsNot Nothing AndAlso ConcMatIndex >= 0 AndAlso ConcMatIndex <= Concretes.GetUpperBound(0) Then Text &= ", " & Concretes(ConcMatIndex).Name
            If Steels IsNot Nothing AndAlso RebarMatIndex >= 0 AndAlso RebarMatIndex <= Steels.GetUpperBound(0) Then Text &= ", " & Steels(RebarMatIndex).Name
            Return Text
        End Function

        Function ReturnSectionInfo(ByRef BarCount As Integer, ByRef Project As CountryLookup.ProjectModel) As String
            ' Passes the project's concrete and bar steel arrays to the overload above.
            Return ReturnSectionInfo(BarCount, Project.Concrete, Project.RebarSteel, Project.GeneralInfo)
        End Function

        ''' <summary>Places the bars of the section's own reinforcement lines and circles.</summary>
        Sub SetBarsFromUserLines(ByRef mysection As SectionModule.ConcreteSection, ByRef IsVertical As Boolean, ByRef VertRebarVertCount As Integer)
            ' Each layer is placed as a circle or a line according to IsCircular, using its bar's
            ' name.
            For Each layer As SectionModule.ReinforcementLayer In mysection.UserRebars
                If layer.IsCircular Then
                    Add_CircularReinforcement(layer, layer.Bar.Name)
                Else
                    Add_ReinforcementLine(layer, layer.Bar.Name)
                End If
            Next
            ' Counts all bars in Rebars after placing, including any that were already there.
            VertRebarVertCount = If(Rebars Is Nothing, 0, Rebars.Length)
        End Sub

        ''' <summary>Places the tendons of the section's prestress lines, of the prestress bar kind.</summary>
        Sub SetBarsFromPrestressedUserLines(ByRef mysection As SectionModule.ConcreteSection, ByRef IsVertical As Boolean, ByRef VertRebarVertCount As Integer, ByRef Project As CountryLookup.ProjectModel)
            ' One tendon unit, chosen by PrestressBarIndex, serves every prestress layer, so that
            ' index must be valid in RebarUnitEntries.
            Dim Tendon As RebarUnits.UnitEntry = Project.RebarUnitEntries(mysection.Prestress.PrestressBarIndex)
            For Each layer As SectionModule.ReinforcementLayer In mysection.Prestress.Layers
                If layer.IsCircular Then
                    Add_PrestressedCircularReinforcement(layer, layer.Bar.Name, Tendon)
                Else
                    Add_PrestressedReinforcementLine(layer, layer.Bar.Name, Tendon)
                End If
            Next
        End Sub
    End Class

End Module
