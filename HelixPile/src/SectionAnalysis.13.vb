Imports System.Drawing.Drawing2D
Imports System.Math

Partial Module SectionAnalysis
    Partial Public Class SectionState

        ''' <summary>
        ''' Builds an axial capacity from four parts. Concrete acts on the area left after both bar
        ''' sets are removed. Main bars act at Fy, and steel beams add TDF. The sum is scaled by
        ''' GeneralInfo.Ratio, the secondary bars' Compression total is subtracted, and Alpha
        ''' multiplies the result. For example, Bt1=0.8, fpc=40, Agc=100000, dr=2000, drnc=500,
        ''' Fy=500 and TDF=0 give 3,120,000+1,000,000=4,120,000 before Ratio, drn and Alpha are
        ''' applied.
        ''' </summary>
        Function AS3600_2018_ReturnNuo(ByRef fpc As Double, ByRef Fy As Double, ByRef i As Double, ByRef Section As SectionModule.ConcreteSection, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ' Gross area defaults to contour 1 of Slice. The section type tested below replaces it
            ' with the section's own gross-area routine.
            Dim Agc As Double = Me.Slice.Contours(1).calcArea

            If Section.Type = BinaryResources.GetInt(15) Then
                Agc = Section.ReturnGrossConcreteArea(BinaryResources.GetDouble(8))
            End If

            ' dr accumulates main bar area only. It stays 0 when Rebars is Nothing, so the
            ' concrete term then uses the full Agc.
            Dim dr As Double
            If Not Me.Rebars Is Nothing Then
                For l = 0 To Me.Rebars.GetUpperBound(0)
                    dr += Me.Rebars(l).NodeMaterial.SteelArea
                Next
            End If

            ' drnc totals the secondary bar areas, which are removed from the concrete area. drn
            ' totals their Compression values, which are subtracted from the capacity after the
            ' Ratio scaling.
            Dim drnc As Double
            Dim drn As Double
            If Not Me.SecondaryRebars Is Nothing Then
                For l = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    drnc += Me.SecondaryRebars(l).NodeMaterial.SteelArea
                    drn += Me.SecondaryRebars(l).Compression
                Next
            End If

            ' Loops over Slices but reads Section.SteelBeams at the same index, so each slice
            ' needs a beam entry at the matching position. Interior beams are credited at Fy minus
            ' fpc, others at full Fy.
            Dim TDF As Double
            If Me.Slices.Count > 0 Then
                For l = 0 To Me.Slices.Count - 1
                    If Section.SteelBeams(l).IsInterior = False Then
                        TDF += Section.SteelBeams(l).SteelSection.Fy * Section.SteelBeams(l).SteelSection.A
                    Else
                        TDF += (Section.SteelBeams(l).SteelSection.Fy - fpc) * Section.SteelBeams(l).SteelSection.A
                    End If
                Next
            End If

            ' Bt1 comes from the shear module's AS3600 alpha routine for this fpc and project, and
            ' scales the concrete stress in the return line.
            Dim Bt1 = ShearDesign.ShearCalculator.AS3600_2018_ReturnAlpha1(fpc, projectInfo)
            Dim Alpha = BinaryResources.GetDouble(58)
            If i = BinaryResources.GetDouble(3) Then
                Alpha = BinaryResources.GetDouble(58)
            End If
            If drnc > BinaryResources.GetDouble(8) Then
                Alpha = BinaryResources.GetDouble(58)
            End If

            Return Alpha * ((Bt1 * fpc * (Agc - dr - drnc) + Fy * dr + TDF) * CountryLookup.GeneralInfo.Ratio - drn)
        End Function

        ''' <summary>
        ''' Sums flexural stiffness about the axis NAD. The main contour contributes Ec*factor*Ig,
        ''' slices add their own stiffness, and for ULS the bars add a transformed term. g is
        ''' late-bound, so the material lists are only resolved at run time.
        ''' </summary>
        Function getEI(ByRef g As Object, ByVal NAD As Object, Optional ByVal factor As Object = 1, Optional ByVal ULS As Object = False) As Object
            Dim EI As Single = BinaryResources.GetFloat(20)
            ' EcFactor is the concrete modulus of this section's material scaled by factor. The
            ' ULS bar term below reuses it to subtract the concrete the bars displace.
            Dim EcFactor As Object = g.ConcMatIndex(ConcMatIndex).Ec * factor

            Dim Ig As Single
            ' When there are more contours than the threshold, the contour at index 3 is treated
            ' as a void and its inertia is subtracted from contour 1.
            If Me.Slice.Contours.Count > BinaryResources.GetInt(2) Then
                Ig = CSng(Me.Slice.Contours(1).calcI(NAD) - Me.Slice.Contours(BinaryResources.GetInt(3)).calcI(NAD))
            Else
                Ig = CSng(Me.Slice.Contours(1).calcI(NAD))
            End If

            ' Abs keeps the concrete term positive whatever sign calcI returns for the axis
            ' direction.
            EI = EI + Abs(EcFactor * Ig)

            ' Every slice uses the modulus of material 0, not ConcMatIndex. The slices are read
            ' through m-1 because the loop runs from 1.
            For m = 1 To Me.Slices.Count
                Dim sng As Single = g.ConcMatIndex(0).Ec

                If Me.Slices(m - 1).Contours.Count > BinaryResources.GetInt(3) Then
                    EI = EI + sng * (CSng(Me.Slices(m - 1).Contours(1).calcI(NAD)) - CSng(Me.Slices(m - 1).Contours(BinaryResources.GetInt(3)).calcI(NAD)))
                Else
                    EI = EI + sng * CSng(Me.Slices(m - 1).Contours(1).calcI(NAD))
                End If
            Next

            ' For ULS, each main bar adds area times (Es-EcFactor) times its distance from the
            ' axis through PlasticPoint, raised to the power held at index 11. Rebars must not be
            ' Nothing here, because For Each on Nothing throws.
            If ULS Then
                Dim mi As Double = BinaryResources.GetDouble(8)
                Dim Es As Double = g.RebarMatIndex(RebarMatIndex).Ec
                For Each pau In Me.Rebars
                    Dim x As Double = GeometryHelpers.PointDistanceToLine(PlasticPoint.x, PlasticPoint.y, NAD, pau.X, pau.Y)
                    mi = mi + pau.NodeMaterial.SteelArea * (Es - EcFactor) * x ^ BinaryResources.GetDouble(11)
                Next

                EI = EI + mi
            End If

            Return EI
        End Function

        ''' <summary>
        ''' Computes each secondary bar's stress after losses from the passed material list and
        ''' projectInfo. The result is written back into the bars' Compression and Curvature.
        ''' SecondaryRebars must hold at least one bar with nonzero SteelArea.
        ''' </summary>
        Sub calculateLosesLFRD(ByRef prestressMaterial As MaterialRoutines.Material, ByRef n1 As sNodeCl, ByRef nE As sNodeCl, ByRef Section As SectionModule.ConcreteSection, ByRef PCLibentrylist() As MaterialRoutines.Material, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim SteelProps As MaterialRoutines.Material = New MaterialRoutines.Material
            ' Bar 0 supplies the steel properties for the whole group. Its Moment field is read as
            ' the modulus and Weight/SteelArea as the strength.
            SteelProps.ElasticModulus = Me.SecondaryRebars(0).Moment
            SteelProps.CompressiveStrength = Me.SecondaryRebars(0).Weight / Me.SecondaryRebars(0).NodeMaterial.SteelArea
            SteelProps.YieldStrain = SteelProps.CompressiveStrength / SteelProps.ElasticModulus

            ' Ast is the total secondary bar area. The loss routine uses it for the concrete
            ' stress and the transformed-section factors.
            Dim Ast As Double
            For r = 0 To Me.SecondaryRebars.GetUpperBound(0)
                Ast += Me.SecondaryRebars(r).NodeMaterial.SteelArea
            Next

            ' Ac and Icug are summed over every sliced contour. Inertia is taken about 0 and
            ' passed in as an absolute value.
            Dim Ac As Double
            Dim Icug As Double
            For i = 0 To Slice.SlicedContours.Count - 1
                Ac += Slice.SlicedContours(i).area
                Icug += Slice.SlicedContours(i).calcI(0)
            Next

            Dim Fc As Double = PCLibentrylist(ConcMatIndex).CompressiveStrength

            ' Concrete strength at jacking is the specified strength scaled by the section's
            ' jacking percentage, then divided by the constant at index 88. The modulus is
            ' computed from that reduced strength.
            Dim FcAtJacking As Double = Fc * Section.Prestress.StrengthPercentAtJacking / BinaryResources.GetDouble(88)
            Dim Ec As Double = ComputeConcreteModulusLRFD(PCLibentrylist(ConcMatIndex).UnitWeight, FcAtJacking, projectInfo)

            For n = 0 To Me.SecondaryRebars.GetUpperBound(0)
                ' p is the bar's jacking stress, its Tension force divided by its area. A
                ' zero-area bar gives Infinity or NaN here.
                Dim p As Double = Me.SecondaryRebars(n).Tension / Me.SecondaryRebars(n).NodeMaterial.SteelArea
                Dim PressLoss As Double = CalculatePrestressLossesLRFDaxial(Section.Prestress.PrestressMatType,
                                                             Section.Prestress.InitialStress,
                                                             Section.Prestress.DesignStress,
                                                             Section.Prestress.FinalStress,
                                                             Section.Prestress.ConcreteEfficiency,
                                                             Ast,
                                                             Ac,
                                                             prestressMaterial.ElasticModulus,
                                                             Ec,
                                                             SteelProps.ElasticModulus,
                                                             prestressMaterial.CompressiveStrength * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43),
                                                             p,
                                                             SteelProps.CompressiveStrength,
                                                             Abs(Icug),
                                                             Section.Prestress.Height,
                                                             BinaryResources.GetDouble(15) * Sqrt(Ac),
                                                             DistanceBetweenNodes(n1, nE),
                                                             DistanceBetweenNodes(n1, PlasticPoint),
                                                             True)

                ' Compression becomes the force left after losses. The loss is a stress, so it is
                ' multiplied back by the bar area.
                Me.SecondaryRebars(n).Compression = Me.SecondaryRebars(n).Tension - PressLoss * Me.SecondaryRebars(n).NodeMaterial.SteelArea
                ' Curvature holds the effective strain, stress divided by the bar-0 modulus.
                Me.SecondaryRebars(n).Curvature = Me.SecondaryRebars(n).Compression / Me.SecondaryRebars(n).NodeMaterial.SteelArea / SteelProps.ElasticModulus
            Next
        End Sub

        ''' <summary>
        ''' Same computation as the overload above, but it reads the concrete and project data from
        ''' CountryLookup globals. It also converts inputs when the unit system is above 1.
        ''' </summary>
        Sub calculateLosesLFRD(ByRef prestressMaterial As MaterialRoutines.Material, ByRef n1 As sNodeCl, ByRef nE As sNodeCl, ByRef Section As SectionModule.ConcreteSection)
            Dim UnitsConvert1 As New UnitConversions.UnitConversion
            ' The converter is only filled for unit systems above 1. For system 1 it stays a
            ' default instance and is never read.
            If CountryLookup.GeneralInfo.UnitSystem > 1 Then
                UnitsConvert1 = UnitConversions.DetermineUnitConvertor(CountryLookup.GeneralInfo.UnitSystem, 1)
            End If

            Dim SteelProps As MaterialRoutines.Material = New MaterialRoutines.Material
            SteelProps.ElasticModulus = Me.SecondaryRebars(0).Moment
            SteelProps.CompressiveStrength = Me.SecondaryRebars(0).Weight / Me.SecondaryRebars(0).NodeMaterial.SteelArea
            SteelProps.YieldStrain = SteelProps.CompressiveStrength / SteelProps.ElasticModulus

            Dim Ast As Double
            For r = 0 To Me.SecondaryRebars.GetUpperBound(0)
                Ast += Me.SecondaryRebars(r).NodeMaterial.SteelArea
            Next

            Dim Ac As Double
            Dim Icug As Double
            For i = 0 To Slice.SlicedContours.Count - 1
                Ac += Slice.SlicedContours(i).area
                Icug += Slice.SlicedContours(i).calcI(0)
            Next

            Dim Fc As Double = CountryLookup.Concrete(ConcMatIndex).CompressiveStrength
            Dim FcAtJacking As Double = Fc * Section.Prestress.StrengthPercentAtJacking / BinaryResources.GetDouble(88)
            Dim Ec As Double = ComputeConcreteModulusLRFD(CountryLookup.Concrete(ConcMatIndex).UnitWeight, FcAtJacking, CountryLookup.Project3D.GeneralInfo)

            For n = 0 To Me.SecondaryRebars.GetUpperBound(0)
                Dim p As Double = Me.SecondaryRebars(n).Tension / Me.SecondaryRebars(n).NodeMaterial.SteelArea
                ' Unit system 1 passes values straight through. Other systems scale each input
                ' into the loss routine's units and scale the returned loss back.
                If CountryLookup.GeneralInfo.UnitSystem = 1 Then
                    Dim PL As Double = CalculatePrestressLossesLRFDaxial(Section.Prestress.PrestressMatType,
                                                             Section.Prestress.InitialStress,
                                                             Section.Prestress.DesignStress,
                                                             Section.Prestress.FinalStress,
                                                             Section.Prestress.ConcreteEfficiency,
                                                             Ast,
                                                             Ac,
                                                             prestressMaterial.ElasticModulus,
                                                             Ec,
                                                             SteelProps.ElasticModulus,
                                                             prestressMaterial.CompressiveStrength * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43),
                                                             p,
                                                             SteelProps.CompressiveStrength,
                                                             Abs(Icug),
                                                             Section.Prestress.Height,
                                                             BinaryResources.GetDouble(15) * Sqrt(Ac),
                                                             DistanceBetweenNodes(n1, nE),
                                                             DistanceBetweenNodes(n1, PlasticPoint),
                                                             True)

                    Me.SecondaryRebars(n).Compression = Me.SecondaryRebars(n).Tension - PL * Me.SecondaryRebars(n).NodeMaterial.SteelArea
                    Me.SecondaryRebars(n).Curvature = Me.SecondaryRebars(n).Compression / Me.SecondaryRebars(n).NodeMaterial.SteelArea / SteelProps.ElasticModulus
                Else
                    ' Areas, moduli, stresses, inertia and lengths are each scaled by their own
                    ' factor. The returned loss is multiplied by CrossSectionArea/PoissonRatio,
                    ' the inverse of the factor applied to the stress inputs.
                    Dim PL As Double = (UnitsConvert1.CrossSectionArea / UnitsConvert1.PoissonRatio) * (CalculatePrestressLossesLRFDaxial(Section.Prestress.PrestressMatType,
                                                             Section.Prestress.InitialStress,
                                                             Section.Prestress.DesignStress,
                                                             Section.Prestress.FinalStress,
                                                             Section.Prestress.ConcreteEfficiency,
                                                             Ast * UnitsConvert1.CrossSectionArea,
                                                             Ac * UnitsConvert1.CrossSectionArea,
                                                             prestressMaterial.ElasticModulus * UnitsConvert1.E,
                                                             Ec * UnitsConvert1.E,
                                                             SteelProps.ElasticModulus * UnitsConvert1.E,
                                                             prestressMaterial.CompressiveStrength * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43) * UnitsConvert1.DensityFactor,
                                                             p * UnitsConvert1.PoissonRatio / UnitsConvert1.CrossSectionArea,
                                                             SteelProps.CompressiveStrength * UnitsConvert1.PoissonRatio / UnitsConvert1.CrossSectionArea,
                                                             Abs(Icug) * UnitsConvert1.SecondMoment,
                                                             Section.Prestress.Height,
                                                             BinaryResources.GetDouble(15) * Sqrt(Ac * UnitsConvert1.CrossSectionArea),
                                                             DistanceBetweenNodes(n1, nE) * UnitsConvert1.D,
                                                             DistanceBetweenNodes(n1, PlasticPoint) * UnitsConvert1.D,
                                                             True))

                    Me.SecondaryRebars(n).Compression = Me.SecondaryRebars(n).Tension - PL * Me.SecondaryRebars(n).NodeMaterial.SteelArea
                    ' Curvature here also divides by Span to a power and by Width. It is computed
                    ' before the Ratio division on the next line, so it uses the unscaled force.
                    Me.SecondaryRebars(n).Curvature = Me.SecondaryRebars(n).Compression / (Me.SecondaryRebars(n).NodeMaterial.SteelArea * CountryLookup.GeneralInfo.Span ^ BinaryResources.GetDouble(11)) / (SteelProps.ElasticModulus * CountryLookup.GeneralInfo.Width)
                    ' Only this branch divides Compression by GeneralInfo.Ratio. Results from unit
                    ' system 1 are left unscaled.
                    Me.SecondaryRebars(n).Compression = Me.SecondaryRebars(n).Compression / CountryLookup.GeneralInfo.Ratio
                End If
            Next
        End Sub

        ''' <summary>
        ''' Modulus is a constant times Kfci times wc1 and Fcii, each raised to its own power, times
        ''' Kfcii. For unit system 1 both K factors share the same constant.
        ''' </summary>
        Public Function ComputeConcreteModulusLRFD(ByRef wc As Double, ByRef fc As Double, ByRef ds As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fcii As Double = fc
            Dim wc1 As Double = wc
            Dim Kfcii As Double = BinaryResources.GetDouble(9)

            ' For other systems, strength and unit weight are converted before the power law.
            ' Dividing Kfcii by u.E converts the result back into the project's modulus units.
            If ds.UnitSystem > 1 Then
                Dim u As UnitConversions.UnitConversion = New UnitConversions.UnitConversion
                u = UnitConversions.DetermineUnitConvertor(ds.UnitSystem, 1)
                Fcii *= u.DensityFactor
                wc1 *= u.SectionModulus / u.L
                Kfcii = BinaryResources.GetDouble(9) / u.E
            End If

            Dim Kfci As Double = BinaryResources.GetDouble(9)

            Return BinaryResources.GetDouble(1846) * Kfci * wc1 ^ BinaryResources.GetDouble(11) * Fcii ^ BinaryResources.GetDouble(429) * Kfcii
        End Function

        ''' <summary>
        ''' Sums staged prestress losses. First come transfer to deck, covering shrinkage, creep and
        ''' relaxation. Then come deck to final, covering the same three with creep reduced by the
        ''' deck-stage loss. Elastic shortening is added when the flag is set, and both callers pass
        ''' True. The result is a stress loss.
        ''' </summary>
        Function CalculatePrestressLossesLRFDaxial(ByVal materialType As Integer, ByVal tTransfer As Double, ByVal tDeck As Double, ByVal tFinal As Double, ByVal transferLoss As Double, _
                                                   ByVal strandArea As Double, ByVal concreteArea As Double, ByVal concreteModulus As Double, ByVal concreteModulusTransfer As Double, _
                                                   ByVal strandModulus As Double, ByVal concreteStrength As Double, ByVal strandStress As Double, ByVal strandYield As Double, _
                                                   ByVal inertia As Double, ByVal humidity As Double, ByVal perimeter As Double, ByVal spanLength As Double, ByVal distance As Double, ByVal includeElasticShortening As Boolean)

            Dim relaxationDivisor As Integer = BinaryResources.GetInt(76)

            ' Average concrete stress from the strand force. For example, 1000 area at 1200 stress
            ' on 200000 of concrete gives 6.
            Dim concreteStress As Double = strandArea * strandStress / concreteArea

            ' Elastic shortening is the modular ratio times that stress. For example,
            ' 195000/30000*6 gives 39.
            Dim elasticShortening As Double = strandModulus / concreteModulusTransfer * concreteStress

            Dim halfLength As Double = spanLength / BinaryResources.GetDouble(11)

            ' Eccentricity is distance minus a fraction of spanLength, so it changes sign along
            ' the member. It is only used squared in the kid factors.
            Dim eccentricity As Double = distance - halfLength

            ' Size factor from the area-to-perimeter ratio, clamped below by the constant at index
            ' 8 so it cannot go negative.
            Dim ks As Double = Max(BinaryResources.GetDouble(1596) - BinaryResources.GetDouble(616) * concreteArea / perimeter, BinaryResources.GetDouble(8))

            Dim khc As Double = BinaryResources.GetDouble(1008) - BinaryResources.GetDouble(1847) * humidity

            Dim kf As Double = BinaryResources.GetDouble(60) / (BinaryResources.GetDouble(9) + concreteStrength)

            Dim khs As Double = BinaryResources.GetDouble(11) - BinaryResources.GetDouble(1848) * humidity

            ' Each time factor is t/(a-b*fc+t) for its own interval. It tends toward 1 as the
            ' interval grows and is 0 when the two ages are equal.
            Dim ktdFinal As Double = (tFinal - tTransfer) / (BinaryResources.GetDouble(1849) - BinaryResources.GetDouble(15) * concreteStrength + (tFinal - tTransfer))

            Dim ktdDeckToFinal As Double = (tFinal - tDeck) / (BinaryResources.GetDouble(1849) - BinaryResources.GetDouble(15) * concreteStrength + (tFinal - tDeck))

            Dim ktdDeck As Double = (tDeck - tTransfer) / (BinaryResources.GetDouble(1849) - BinaryResources.GetDouble(15) * concreteStrength + (tDeck - tTransfer))

            ' Creep coefficients reuse ks, khc and kf. The loading age (tTransfer or tDeck) is
            ' raised to the power held at index 1850.
            Dim creepFinal As Double = BinaryResources.GetDouble(1014) * ks * khc * kf * ktdFinal * tTransfer ^ BinaryResources.GetDouble(1850)

            Dim creepDeck As Double = BinaryResources.GetDouble(1014) * ks * khc * kf * ktdDeck * tTransfer ^ BinaryResources.GetDouble(1850)

            Dim creepDeckFinal As Double = BinaryResources.GetDouble(1014) * ks * khc * kf * ktdDeckToFinal * tDeck ^ BinaryResources.GetDouble(1850)

            Dim shrinkageDeck As Double = ks * khs * ktdDeck * BinaryResources.GetDouble(1851)

            ' Transformed-section factor for the deck stage. A larger strand ratio, eccentricity
            ' or deck creep lowers it, which reduces the shrinkage and creep losses it multiplies.
            Dim kidDeck As Double = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + strandModulus / concreteModulusTransfer * strandArea / concreteArea * (BinaryResources.GetDouble(9) + concreteArea * eccentricity ^ BinaryResources.GetDouble(11) / inertia) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(2) * creepDeck))

            Dim shrinkageLossDeck As Double = shrinkageDeck * strandModulus * kidDeck

            Dim creepLossDeck As Double = strandModulus / concreteModulusTransfer * concreteStress * creepDeck * kidDeck

            Dim tensileStrength As Integer = BinaryResources.GetInt(328)

            Dim yieldStress As Double = BinaryResources.GetDouble(247) * tensileStrength

            ' Stress after transfer is not allowed to drop below a fixed fraction of yieldStress.
            ' yieldStress is built from integer constants, not from strandYield.
            Dim stressAfterTransfer As Double = Max(strandStress - elasticShortening, BinaryResources.GetDouble(177) * yieldStress)

            Dim relaxationLog As Double = (BinaryResources.GetDouble(1852) * (strandStress / strandYield) - BinaryResources.GetDouble(1853)) * Log(BinaryResources.GetDouble(306) * (tDeck - tTransfer), BinaryResources.GetDouble(85)) * strandYield

            Dim relaxationStress As Double = Max(stressAfterTransfer / relaxationDivisor * (stressAfterTransfer / yieldStress - BinaryResources.GetDouble(177)), BinaryResources.GetDouble(51))

            Dim relaxationLinear As Double = BinaryResources.GetDouble(237) * (strandStress - elasticShortening)

            Dim relaxationDeck As Double

            ' Relaxation is chosen by materialType: 0 for the stress form, 1 for the linear form,
            ' the type at index 3 for the log form. Any other value leaves relaxation at 0.
            If materialType = 0 Then
                relaxationDeck = relaxationStress
            ElseIf materialType = 1 Then
                relaxationDeck = relaxationLinear
            ElseIf materialType = BinaryResources.GetInt(3) Then
                relaxationDeck = relaxationLog
            End If

            ' Deck-stage loss. Its force, strandArea*lossesDeck, is turned into the concrete
            ' stress change used for creep in the final stage.
            Dim lossesDeck As Double = shrinkageLossDeck + creepLossDeck + relaxationDeck

            Dim shrinkageDeckFinal As Double = ks * khs * kf * ktdDeckToFinal * BinaryResources.GetDouble(1851)

            ' Same form as kidDeck, but it uses the deck-to-final creep coefficient.
            Dim kidFinal As Double = BinaryResources.GetDouble(9) / (BinaryResources.GetDouble(9) + strandModulus / concreteModulusTransfer * strandArea / concreteArea * (BinaryResources.GetDouble(9) + concreteArea * eccentricity ^ BinaryResources.GetDouble(11) / inertia) * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(2) * creepDeckFinal))

            Dim shrinkageLossFinal As Double = shrinkageDeckFinal * strandModulus * kidFinal

            Dim forceLoss As Double = strandArea * lossesDeck

            Dim stressChange As Double = -forceLoss / concreteArea

            ' Final creep has two parts. Creep beyond the deck stage acts on the transfer stress,
            ' and creep after the deck acts on the stress relief caused by the deck losses.
            Dim creepLossFinal As Double = strandModulus / concreteModulusTransfer * concreteStress * (creepFinal - creepDeck) * kidFinal + strandModulus / concreteModulus * stressChange * creepDeckFinal * kidFinal

            ' The clamp keeps final creep from turning into a gain when the relief term outweighs
            ' the first term.
            creepLossFinal = Max(creepLossFinal, BinaryResources.GetDouble(8))

            Dim relaxationLogFinal As Double = (BinaryResources.GetDouble(1852) * (strandStress / strandYield) - BinaryResources.GetDouble(1853)) * Log10(BinaryResources.GetDouble(306) * (tFinal - tDeck)) * strandYield

            Dim relaxationFinal As Double

            ' Types 0 and 1 repeat the deck-stage relaxation in the final stage. Only the log type
            ' gets a new value over tFinal-tDeck.
            If materialType = 0 Then
                relaxationFinal = relaxationDeck
            ElseIf materialType = 1 Then
                relaxationFinal = relaxationDeck
            ElseIf materialType = BinaryResources.GetInt(3) Then
                relaxationFinal = relaxationLogFinal
            End If

            Dim deckGain As Double = BinaryResources.GetDouble(8)

            ' deckGain is a fixed constant, so no deck-load gain depends on the inputs.
            Dim lossesFinal As Double = shrinkageLossFinal + creepLossFinal + relaxationFinal - deckGain

            Dim totalLoss As Double = lossesDeck + lossesFinal

            If includeElasticShortening Then
                totalLoss += elasticShortening
            End If

            Return totalLoss
        End Function

        ''' <summary>
        ''' Finds two strain parameters, de and dn, that balance the prestress force. Secondary bar
        ''' forces are weighed against the axial and moment stiffness of the concrete slices and
        ''' main bars about the line through dtnc. Results are returned through the ByRef de and dn.
        ''' </summary>
        Sub prestress_strain_Concrete_calc(ByRef ConcProps As MaterialRoutines.Material, ByRef DblTensionSteelProps As MaterialRoutines.Material, ByRef de As Double, ByRef dn As Double, ByRef dtnc As sNodeCl, ByRef SectionDepth As Double, ByRef Y As Double)
            Dim JKL As Double
            Dim DEF As Double

            ' JKL totals the prestress forces and DEF their moments about each bar's Offset. Both
            ' stay 0 without secondary bars.
            If Not IsNothing(Me.SecondaryRebars) Then
                For l = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    JKL += Me.SecondaryRebars(l).Compression
                    DEF += Me.SecondaryRebars(l).Compression * Me.SecondaryRebars(l).Offset
                Next
            End If

            'Section Properties
            Dim GHI1 As Double 'EAcount
            Dim GHI2 As Double 'EAcount
            Dim GHI3 As Double 'EAYcount
            Dim GHI4 As Double 'EAYcount
            ' Starts at 1, so sliced contour 0 is excluded. Contours whose area does not exceed
            ' the threshold are skipped.
            For l = 1 To Me.Slice.SlicedContours.Count - 1
                Dim ji = Return_MomentArmFromLine(Me.Slice.SlicedContours(l).Centroid, dtnc, Y)

                If Me.Slice.SlicedContours(l).area > BinaryResources.GetDouble(8) Then
                    ' Each element's stiffness is split by its lever ratio ji/SectionDepth. GHI1
                    ' and GHI3 take the complementary share, GHI2 and GHI4 the ji/SectionDepth
                    ' share.
                    Dim ghix = Me.Slice.SlicedContours(l).area * ConcProps.ElasticModulus * (BinaryResources.GetDouble(9) - ji / SectionDepth)
                    ' Concrete moments use the centroid's Magnitude as the lever, while bars below
                    ' use ji.
                    Dim ghiY = ghix * Me.Slice.SlicedContours(l).Centroid.Magnitude
                    GHI1 += ghix
                    GHI3 += ghiY

                    Dim GHI1a = Me.Slice.SlicedContours(l).area * ConcProps.ElasticModulus * (ji / SectionDepth)
                    Dim GHI2a = GHI1a * Me.Slice.SlicedContours(l).Centroid.Magnitude
                    GHI2 += GHI1a
                    GHI4 += GHI2a
                End If
            Next

            ' A temporary node carries each bar's coordinates so the same moment-arm routine
            ' serves bars and contours.
            If Not IsNothing(Me.Rebars) Then
                For l = 0 To Me.Rebars.GetUpperBound(0)
                    Dim track As New sNodeCl
                    track.x = Me.Rebars(l).X
                    track.y = Me.Rebars(l).Y

                    Dim ji = Return_MomentArmFromLine(track, dtnc, Y)

                    Dim ghix = Me.Rebars(l).NodeMaterial.SteelArea * DblTensionSteelProps.ElasticModulus * (BinaryResources.GetDouble(9) - ji / SectionDepth)
                    Dim ghiY = ghix * ji
                    GHI1 += ghix
                    GHI3 += ghiY

                    Dim GHI1a = Me.Rebars(l).NodeMaterial.SteelArea * DblTensionSteelProps.ElasticModulus * (ji / SectionDepth)
                    Dim GHI2a = GHI1a * ji
                    GHI2 += GHI1a
                    GHI4 += GHI2a
                Next
            End If

            ' dn is solved first. A zero GHI1 or GHI3 gives Infinity or NaN instead of an
            ' exception, since these are Doubles.
            dn = -JKL / (GHI2 - GHI1 * (DEF + GHI4) / GHI3)
            ' Back-substitution so that GHI1*de + GHI2*dn = -JKL holds.
            de = (-JKL - GHI2 * dn) / GHI1
        End Sub

        ''' <summary>
        ''' Builds the GFRP interaction envelope by delegating to IterateStrainsGFRP. PL is passed
        ''' as the axis angle and SSSectionCentroid as the bar stress factor.
        ''' </summary>
        Sub GenerateEnvelopeGFRP(ByRef ConcLib As MaterialRoutines.Material, ByRef TensionSteelProps As MaterialLibrary.Laminate, ByRef PL As Double, ByRef dtnc As ConcreteCodeDefaults.ConcreteCode, ByRef ConcHasTension As Boolean, ByRef concreteSection As SectionModule.ConcreteSection, ByRef SSSectionCentroid As Double)
            ' The sweep's fixed depth is the negative of the concrete ultimate strain, so that
            ' strain sets the extreme compression limit.
            IterateStrainsGFRP(PL, -ConcLib.UltimateStrain, ConcLib, TensionSteelProps, dtnc, ConcHasTension, concreteSection, SSSectionCentroid)
        End Sub

    End Class

End Module
