' Maps the stress points of a pile result record onto the beam segments of a 3D finite-element
' pile. For each point it finds the segment that holds it and fills the point's result entry with
' axial force, moments, shears, displacements, rotations or spring reactions read from that
' segment. A point is matched either by its rounded coordinates directly or by turning its
' fractional distance along the point chain into a position on the segments, done by the
' translator methods. Local moments and shears are then rotated into global components using the
' model's rotation angle. Two functions also build per-layer beam elements and fiber sections for
' a helical pile.
Partial Module PileAnalysisModule2
Partial Public Class PileModel

    Public BaselineValue As Double
    Public DepthY As Double
    Public DeckHeight As Double
    Public Thickness As Double
    Private _layerSections As List(Of Lsection)
    Public PrimaryResults As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions
    Public MaxDepth As Double
    Private ExportFlag As Boolean
    ''' <summary>
    ''' Angle in degrees. The result methods convert it to radians as angle / 360 * 2π before taking
    ''' sine and cosine.
    ''' </summary>
    Private _rotationAngle As Single
    Private _verticalOffset As Single
    Private GroundLevel As Single

    ''' <summary>
    ''' For each stress point, finds the first segment whose line holds the point rounded to two
    ''' decimals. On that segment it takes the first beam-to-spring connection within tolerance and
    ''' stores the negated first spring result as the force reaction, plus that value divided by the
    ''' matching node's projection length. Me.Nodes is indexed with the same ii, so it needs at
    ''' least as many entries as there are stress points. Points that match nothing keep their
    ''' previous values.
    ''' </summary>
    Public Sub ParsePYspringPropertiesToStressPoint(ByRef STRESS As MOD_HelicalPileResults.StressPoint, ByRef pile As FEpile3D, ByRef LoadCombination As ProjectInfoHelper.ProjectInfo2)

        Dim ii, count As Integer
        Dim rr As Double

        ' 6 / 25 = 0.24 is the largest distance, in coordinate units, between the rounded point
        ' and a connection for them to count as the same location.
        Dim tolerance As Double = 6.0# / 25.0#

        count = STRESS.X.Count - 1

        For ii = 0 To count

            For Each segment As FEgenericBeam3D In pile.pileSegments
                rr = Math.Sqrt((STRESS.X(ii) - segment.xs) ^ 2.0# + (STRESS.Y(ii) - segment.ys) ^ 2.0# + (STRESS.Z(ii) - segment.zs) ^ 2.0#)

                Dim lineaSegment As FEline3D = segment.Line
                If lineaSegment.isInLineSegment(Math.Round(STRESS.X(ii), 2), Math.Round(STRESS.Y(ii), 2), Math.Round(STRESS.Z(ii), 2)) Then
                    For Each Confina As ConnectionBeamToFixedSpring In segment.beamToSpringConnections
                        If Math.Sqrt((Math.Round(STRESS.X(ii), 2) - Confina.xc) ^ 2.0# + (Math.Round(STRESS.Y(ii), 2) - Confina.yc) ^ 2.0# + (Math.Round(STRESS.Z(ii), 2) - Confina.zc) ^ 2.0#) <= tolerance Then
                            STRESS.PYpileRES(ii).HReaction_XX = -Confina.spring.Fres(0) / Me.Nodes(ii).ProjectionLength
                            STRESS.PYpileRES(ii).FReaction_XX = -Confina.spring.Fres(0)

                            ' Only the first connection within tolerance is used, even if later
                            ' ones are also close.
                            Exit For
                        End If
                    Next

                    ' The segment loop ends once a containing segment is found, even if none of
                    ' its connections matched. A point on a shared end is therefore handled only
                    ' by the earlier segment.
                    Exit For
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Maps each stress point onto the pile axis with TranslatorDKgeometryToAnalysisGeometryStress
    ''' and picks the first segment holding that mapped point. Results are read at rr, the straight
    ''' distance from the segment start to the unmapped stress point. Moments and shears are also
    ''' sampled just above and below rr to give top and bottom values.
    ''' </summary>
    Public Sub ParsePilePropertiesToStressPoint(ByRef STRESS As MOD_HelicalPileResults.StressPoint, ByRef pile As FEpile3D, ByRef LoadCombination As ProjectInfoHelper.ProjectInfo2)

        Dim ii As Integer
        Dim xx, aaa, bbb As Double
        Dim rr As Double
        Dim iters As Integer

        ' The offset of 0.24 along the segment used for top (rr - 0.24) and bottom (rr + 0.24)
        ' sampling.
        Dim correctionLength As Double = 6.0# / 25.0#

        For ii = 0 To STRESS.X.Count - 1

            Call TranslatorDKgeometryToAnalysisGeometryStress(STRESS, xx, aaa, bbb, ii, pile)

            ' iters counts the segments visited, giving the 1-based position of the matching
            ' segment for the end corrections below.
            iters = 0

            For Each segment As FEgenericBeam3D In pile.pileSegments
                iters = iters + 1
                rr = Math.Sqrt((STRESS.X(ii) - segment.xs) ^ 2.0# + (STRESS.Y(ii) - segment.ys) ^ 2.0# + (STRESS.Z(ii) - segment.zs) ^ 2.0#)

                Dim lineaSegment As FEline3D = segment.Line

                If lineaSegment.isInLineSegment(xx, aaa, bbb) Then

                    Dim correctionOnLs As Double = 0.0#
                    Dim correctionOf As Double = 0.0#

                    ' correctioninthe capping beam

                    If iters < pile.pileSegments.Count Then
                        ' On any segment but the last, bottom sampling is at rr + 0.24 - 0.24 =
                        ' rr, so only the last segment samples below the point.
                        correctionOnLs = correctionLength
                    End If
                    If iters > 1 Then
                        ' On any segment but the first, top sampling is at rr - 0.24 + 0.24 = rr.
                        ' With three segments, a point on the middle one gets top and bottom both
                        ' read at rr.
                        correctionOf = correctionLength
                    End If

                    ' Axial force is negated and stored the same for top and bottom.
                    STRESS.PYpileRES(ii).Paxial = -segment.GetN(rr)
                    STRESS.PYpileRES(ii).PaxialBot = -segment.GetN(rr)
                    ' The XX direction pairs M1 with Q2, and the YY direction pairs M2 with Q1.
                    STRESS.PYpileRES(ii).MBOT_XX = segment.GetM1(rr + correctionLength - correctionOnLs)
                    STRESS.PYpileRES(ii).MTOP_XX = segment.GetM1(rr - correctionLength + correctionOf)

                    STRESS.PYpileRES(ii).VBOT_XX = segment.GetQ2(rr + correctionLength - correctionOnLs)
                    STRESS.PYpileRES(ii).VTOP_XX = segment.GetQ2(rr - correctionLength + correctionOf)
                    STRESS.PYpileRES(ii).MBOT_YY = segment.GetM2(rr + correctionLength - correctionOnLs)
                    STRESS.PYpileRES(ii).MTOP_YY = segment.GetM2(rr - correctionLength + correctionOf)

                    STRESS.PYpileRES(ii).VBOT_YY = segment.GetQ1(rr + correctionLength - correctionOnLs)
                    STRESS.PYpileRES(ii).VTOP_YY = segment.GetQ1(rr - correctionLength + correctionOf)

                    Dim cosTheta, sinTheta As Double
                    ' At 90 degrees cos is 0 and sin is 1, so global XX moment = -local YY and
                    ' global YY moment = local XX.
                    cosTheta = Math.Cos(Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    STRESS.PYpileRES(ii).MBOT_XX_global = STRESS.PYpileRES(ii).MBOT_XX * cosTheta - sinTheta * STRESS.PYpileRES(ii).MBOT_YY
                    STRESS.PYpileRES(ii).MTOP_XX_global = STRESS.PYpileRES(ii).MTOP_XX * cosTheta - sinTheta * STRESS.PYpileRES(ii).MTOP_YY

                    STRESS.PYpileRES(ii).MBOT_YY_global = STRESS.PYpileRES(ii).MBOT_XX * sinTheta + cosTheta * STRESS.PYpileRES(ii).MBOT_YY
                    STRESS.PYpileRES(ii).MTOP_YY_global = STRESS.PYpileRES(ii).MTOP_XX * sinTheta + cosTheta * STRESS.PYpileRES(ii).MTOP_YY

                    ' XX shears use the opposite angle. At 90 degrees, global XX shear = local XX
                    ' * 0 - (-1) * local YY = local YY.
                    cosTheta = Math.Cos(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    STRESS.PYpileRES(ii).VBOT_XX_global = STRESS.PYpileRES(ii).VBOT_XX * cosTheta - sinTheta * STRESS.PYpileRES(ii).VBOT_YY
                    STRESS.PYpileRES(ii).VTOP_XX_global = STRESS.PYpileRES(ii).VTOP_XX * cosTheta - sinTheta * STRESS.PYpileRES(ii).VTOP_YY

                    ' Cosine takes +angle and sine takes -angle. Cosine is even, so this equals
                    ' rotating by -angle, and at 90 degrees global YY shear = -local XX.
                    cosTheta = Math.Cos(Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    STRESS.PYpileRES(ii).VBOT_YY_global = STRESS.PYpileRES(ii).VBOT_XX * sinTheta + cosTheta * STRESS.PYpileRES(ii).VBOT_YY
                    STRESS.PYpileRES(ii).VTOP_YY_global = STRESS.PYpileRES(ii).VTOP_XX * sinTheta + cosTheta * STRESS.PYpileRES(ii).VTOP_YY
                    ' Displacements and rotations are read at rr itself, with no end offsets and
                    ' without the rotation applied above.
                    STRESS.PYpileRES(ii).DX = segment.GetDX(rr)
                    STRESS.PYpileRES(ii).DY = segment.GetDY(rr)
                    STRESS.PYpileRES(ii).DZ = segment.GetDZ(rr)

                    STRESS.PYpileRES(ii).RX = segment.GetRX(rr)
                    STRESS.PYpileRES(ii).RY = segment.GetRY(rr)
                    STRESS.PYpileRES(ii).RZ = segment.GetRZ(rr)

                    ' Only the first segment holding the mapped point is used.
                    Exit For
                End If

            Next

        Next

    End Sub


    ''' <summary>
    ''' Writes into the separate stressRESpy array, which needs an entry for every stress point.
    ''' Each point is placed by its share of the chord from the first to the last stress point, laid
    ''' on the straight line from the first segment's start to the last segment's end. It does not
    ''' walk the segment lengths as the translator does.
    ''' </summary>
    Public Sub ParsePilePropertiesToStressPointDyna(ByRef STRESS As MOD_HelicalPileResults.StressPoint, ByRef stressRESpy() As MOD_HelicalPileResults.PYpileResult, ByRef pile As FEpile3D, ByRef LoadCombination As ProjectInfoHelper.ProjectInfo2)

        Dim ii As Integer
        Dim xx, aaa, bbb As Double
        Dim rr As Double
        ' The 0.24 offset is always applied both ways, without the first/last segment adjustments
        ' of ParsePilePropertiesToStressPoint.
        Dim correctionOnLs As Double = 6.0# / 25.0#

        For ii = 0 To STRESS.X.Count - 1

            ' A fraction along the chord. For example, a point 3 from the first point on a chain
            ' 12 long gives 0.25.
            rr = Math.Sqrt((STRESS.X(ii) - STRESS.X(0)) ^ 2.0# + (STRESS.Y(ii) - STRESS.Y(0)) ^ 2.0# + (STRESS.Z(ii) - STRESS.Z(0)) ^ 2.0#) / Math.Sqrt((STRESS.X.Last - STRESS.X(0)) ^ 2.0# + (STRESS.Y.Last - STRESS.Y(0)) ^ 2.0# + (STRESS.Z.Last - STRESS.Z(0)) ^ 2.0#)

            xx = pile.pileSegments(0).xs + rr * (pile.pileSegments.Last.xf - pile.pileSegments(0).xs)
            aaa = pile.pileSegments(0).ys + rr * (pile.pileSegments.Last.yf - pile.pileSegments(0).ys)
            bbb = pile.pileSegments(0).zs + rr * (pile.pileSegments.Last.zf - pile.pileSegments(0).zs)

            For Each segment As FEgenericBeam3D In pile.pileSegments


                Dim lineaSegment As FEline3D = segment.Line
                ' rr is replaced by the distance from this segment's start to the actual stress
                ' point. All readings below use it as the position along the segment.
                rr = Math.Sqrt((STRESS.X(ii) - segment.xs) ^ 2.0# + (STRESS.Y(ii) - segment.ys) ^ 2.0# + (STRESS.Z(ii) - segment.zs) ^ 2.0#)

                If lineaSegment.isInLineSegment(xx, aaa, bbb) Then

                    stressRESpy(ii).Paxial = -segment.GetN(rr)


                    stressRESpy(ii).PaxialBot = -segment.GetN(rr)
                    stressRESpy(ii).MBOT_XX = segment.GetM1(rr + correctionOnLs)
                    stressRESpy(ii).MTOP_XX = segment.GetM1(rr - correctionOnLs)

                    stressRESpy(ii).VBOT_XX = segment.GetQ2(rr + correctionOnLs)
                    stressRESpy(ii).VTOP_XX = segment.GetQ2(rr - correctionOnLs)
                    stressRESpy(ii).MBOT_YY = segment.GetM2(rr + correctionOnLs)
                    stressRESpy(ii).MTOP_YY = segment.GetM2(rr - correctionOnLs)

                    stressRESpy(ii).VBOT_YY = segment.GetQ1(rr + correctionOnLs)
                    stressRESpy(ii).VTOP_YY = segment.GetQ1(rr - correctionOnLs)

                    Dim cosTheta, sinTheta As Double
                    cosTheta = Math.Cos(Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    stressRESpy(ii).MBOT_XX_global = stressRESpy(ii).MBOT_XX * cosTheta - sinTheta * stressRESpy(ii).MBOT_YY
                    stressRESpy(ii).MTOP_XX_global = stressRESpy(ii).MTOP_XX * cosTheta - sinTheta * stressRESpy(ii).MTOP_YY

                    stressRESpy(ii).MBOT_YY_global = stressRESpy(ii).MBOT_XX * sinTheta + cosTheta * stressRESpy(ii).MBOT_YY
                    stressRESpy(ii).MTOP_YY_global = stressRESpy(ii).MTOP_XX * sinTheta + cosTheta * stressRESpy(ii).MTOP_YY

                    cosTheta = Math.Cos(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    stressRESpy(ii).VBOT_XX_global = stressRESpy(ii).VBOT_XX * cosTheta - sinTheta * stressRESpy(ii).VBOT_YY
                    stressRESpy(ii).VTOP_XX_global = stressRESpy(ii).VTOP_XX * cosTheta - sinTheta * stressRESpy(ii).VTOP_YY

                    cosTheta = Math.Cos(Me._rotationAngle / 360.0F * 2.0F * Math.PI)
                    sinTheta = Math.Sin(-Me._rotationAngle / 360.0F * 2.0F * Math.PI)

                    stressRESpy(ii).VBOT_YY_global = stressRESpy(ii).VBOT_XX * sinTheta + cosTheta * stressRESpy(ii).VBOT_YY
                    stressRESpy(ii).VTOP_YY_global = stressRESpy(ii).VTOP_XX * sinTheta + cosTheta * stressRESpy(ii).VTOP_YY
                    stressRESpy(ii).DX = segment.GetDX(rr)
                    stressRESpy(ii).DY = segment.GetDY(rr)
                    stressRESpy(ii).DZ = segment.GetDZ(rr)

                    stressRESpy(ii).RX = segment.GetRX(rr)
                    stressRESpy(ii).RY = segment.GetRY(rr)
                    stressRESpy(ii).RZ = segment.GetRZ(rr)

                    Exit For

                End If

            Next

        Next

    End Sub


    ''' <summary>
    ''' Turns stress point il into a point on the segment polyline. beta is the point's distance
    ''' from the first stress point divided by the first-to-last distance. That fraction of the
    ''' total segment length is then found by walking cumulative length fractions. The result is
    ''' written to xx, yy and zz by reference. If beta exceeds 1, no segment matches and the outputs
    ''' are left as passed in.
    ''' </summary>
    Public Sub TranslatorDKgeometryToAnalysisGeometryStress(ByRef STRESS As MOD_HelicalPileResults.StressPoint, ByRef xx As Double, ByRef yy As Double, ByRef zz As Double, ByRef il As Integer, ByRef pile As FEpile3D)

        ' empirical normalization

        Dim beta As Double
        beta = Math.Sqrt((STRESS.X(il) - STRESS.X(0)) ^ 2.0# + (STRESS.Y(il) - STRESS.Y(0)) ^ 2.0# + (STRESS.Z(il) - STRESS.Z(0)) ^ 2.0#)
        beta = beta / Math.Sqrt((STRESS.X.Last - STRESS.X(0)) ^ 2.0# + (STRESS.Y.Last - STRESS.Y(0)) ^ 2.0# + (STRESS.Z.Last - STRESS.Z(0)) ^ 2.0#)

        ' auxiliarloop(k) holds the cumulative share of the total length at the end of segment k.
        ' For example, lengths 2, 3 and 5 give 0.2, 0.5 and 1.0.
        Dim auxiliarloop(pile.pileSegments.Count - 1) As Double
        Dim SumEntireLength As Double = 0.0#
        For k = 0 To pile.pileSegments.Count - 1
            SumEntireLength += pile.pileSegments(k).L
        Next

        For se = 0 To pile.pileSegments.Count - 2
            If se = 0 Then
                auxiliarloop(se) = pile.pileSegments(se).L / SumEntireLength
            Else
                auxiliarloop(se) = auxiliarloop(se - 1) + pile.pileSegments(se).L / SumEntireLength
            End If
        Next
        ' The last entry is set to exactly 1, so rounding in the running sum can't leave beta = 1
        ' unmatched.
        auxiliarloop(pile.pileSegments.Count - 1) = 1.0#

        For se = 0 To pile.pileSegments.Count - 1
            If beta <= auxiliarloop(se) Then
                ' kgamma is beta measured from the start of segment se. In the example above, beta
                ' 0.35 falls in segment 1 with kgamma = 0.15, and 0.15 / 0.3 = 0.5 puts the point
                ' halfway along it.
                Dim kgamma As Double = beta
                If se > 0 Then
                    kgamma = beta - auxiliarloop(se - 1)
                End If
                ' Math.Min caps the ratio at 1, so the point never goes past the segment end.
                xx = pile.pileSegments(se).xs + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).xf - pile.pileSegments(se).xs)
                yy = pile.pileSegments(se).ys + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).yf - pile.pileSegments(se).ys)
                zz = pile.pileSegments(se).zs + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).zf - pile.pileSegments(se).zs)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Does the same mapping as TranslatorDKgeometryToAnalysisGeometryStress, but beta comes from
    ''' Me.Nodes. It measures entry il - 1 against the chain from Nodes(0) to the last node, so il
    ''' must be at least 1.
    ''' </summary>
    Public Sub TranslatorDKgeometryToAnalysisGeometry(ByRef xx As Double, ByRef yy As Double, ByRef zz As Double, ByRef il As Integer, ByRef pile As FEpile3D)

        ' empirical normalization

        Dim beta As Double
        beta = Math.Sqrt((Me.Nodes(il - 1).x - Me.Nodes(0).x) ^ 2.0# + (Me.Nodes(il - 1).y - Me.Nodes(0).y) ^ 2.0# + (Me.Nodes(il - 1).z - Me.Nodes(0).z) ^ 2.0#)
        beta = beta / Math.Sqrt((Me.Nodes.Last.x - Me.Nodes(0).x) ^ 2.0# + (Me.Nodes.Last.y - Me.Nodes(0).y) ^ 2.0# + (Me.Nodes.Last.z - Me.Nodes(0).z) ^ 2.0#)

        Dim auxiliarloop(pile.pileSegments.Count - 1) As Double
        Dim SumEntireLength As Double = 0
        For k = 0 To pile.pileSegments.Count - 1
            SumEntireLength += pile.pileSegments(k).L
        Next

        For se = 0 To pile.pileSegments.Count - 2
            If se = 0 Then
                auxiliarloop(se) = pile.pileSegments(se).L / SumEntireLength
            Else
                auxiliarloop(se) = auxiliarloop(se - 1) + pile.pileSegments(se).L / SumEntireLength
            End If
        Next
        auxiliarloop(pile.pileSegments.Count - 1) = 1

        For se = 0 To pile.pileSegments.Count - 1
            If beta <= auxiliarloop(se) Then
                Dim kgamma As Double = beta
                If se > 0 Then
                    kgamma = beta - auxiliarloop(se - 1)
                End If
                xx = pile.pileSegments(se).xs + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).xf - pile.pileSegments(se).xs)
                yy = pile.pileSegments(se).ys + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).yf - pile.pileSegments(se).ys)
                zz = pile.pileSegments(se).zs + Math.Min(1.0#, kgamma / (pile.pileSegments(se).L / SumEntireLength)) * (pile.pileSegments(se).zf - pile.pileSegments(se).zs)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds one FEbeamEuler3D for each entry of this.Li, in order. Each element gets id -1, two
    ''' new nodes, and section properties from the non-helical section at the layer's
    ''' NonHelicalIndex.
    ''' </summary>
    Public Function ListOfPileElements(ByRef this As MOD_Helical.Helical_Pile) As List(Of FEbeamEuler3D)

        Dim tmpList As New List(Of FEbeamEuler3D)
        Dim indexW As Integer = -1
        For Each LayerW As Lsection In this.Li

            Dim theParent As ParentSection = CountryLookup.Project3D.NonHelicalSections(LayerW.NonHelicalIndex)
            ' The fourth power, the square and the first power of GeneralInfo.x are passed to
            ' getElasticSection as scale factors. The square also scales the area below.
            Dim kUnitScalingArea As Double = ((MOD_3D_Project.Project3D.GeneralInfo.x) ^ 4.0#)
            Dim LnodeScaling As Double = ((MOD_3D_Project.Project3D.GeneralInfo.x) ^ 2.0#)
            Dim meterConversion As Double = MOD_3D_Project.Project3D.GeneralInfo.x
            Dim gamma As Double
            ' UnitSystem 0 sets gamma to 1 / x²; any other value uses GeneralInfo.s directly.
            If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = 0 Then
                gamma = 1.0# / ((MOD_3D_Project.Project3D.GeneralInfo.x) ^ 2.0#)
            Else
                gamma = MOD_3D_Project.Project3D.GeneralInfo.s
            End If
            ' 1 <> 0 evaluates to True, so the Boolean arguments here and in getA are always True.
            Dim e As ElasticSection = theParent.getElasticSection(1, LnodeScaling, meterConversion, gamma, kUnitScalingArea, 1 <> 0, 1, 1)
            Dim E_ As Double = e.getE
            ' G = E / (2 * (1 + 0.25)) = E / 2.5, using a fixed Poisson ratio of 0.25. For
            ' example, E = 30000 gives 12000.
            Dim G_ As Double = E_ / (2.0# * (1.0# + 0.25))
            Dim Iy As Double = e.getIy
            Dim iz As Double = e.GetIz
            Dim A_ As Double = theParent.getA(1 <> 0) * (MOD_3D_Project.Project3D.GeneralInfo.x) ^ 2
            Dim r_ As Double = Math.Sqrt(Iy ^ 2 + iz ^ 2)
            Dim gammaw1 As Double = 0
            Dim gammaw2 As Double = 0
            ' Both trailing coefficients are passed as zero.
            Dim pileStressIntegratedelement1 As New FEbeamEuler3D(indexW, New FEnode3D, New FEnode3D, A_, E_, G_, Iy, iz, r_, gammaw1, gammaw2)
            ' Mass is the area times Concrete(1).g, whatever the layer's section.
            pileStressIntegratedelement1.Mass = A_ * CountryLookup.Project3D.Concrete(1).g
            tmpList.Add(pileStressIntegratedelement1)
        Next

        Return tmpList
    End Function

    ''' <summary>
    ''' Returns one fiber section for each entry of _sections, in index order, each built with the
    ''' caller's sectionsOrderDict.
    ''' </summary>
    Public Function ListOfPileNonLinearSections(ByRef this As MOD_Helical.Helical_Pile, ByRef sectionsOrderDict As Dictionary(Of Integer, Integer)) As List(Of FEfibersection)

        Dim tmpList As New List(Of FEfibersection)
        For SectionIndex = 0 To _sections.Count - 1
            tmpList.Add(_sections(SectionIndex).GetFiberSectionDeepFEM(sectionsOrderDict))
        Next

        Return tmpList
    End Function

End Class
End Module
