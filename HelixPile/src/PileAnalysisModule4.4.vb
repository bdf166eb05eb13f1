' Drives the per-level capacity calculation of a pile by choosing a routine from its general type
' and running it once for each analysis level. CalculateCapacitiesBase runs the full multi-level
' pass and fills the caller's correlation array and the shared results object, anchor.
' CalculateCapacitiesForTorque runs a single level-0 pass for a helical pile. Both first set up
' plate positions and result storage, then compute unbraced lengths and corrosion thickness before
' calling a capacity routine. The enum gives names to the general type codes that drive the
' dispatch.
Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        Public Sub CalculateCapacitiesBase(ByRef project As CountryLookup.ProjectModel,
                                  ByRef geotech As SummaryTableBuilder.DesignSection, ByRef corrosion() As MOD_Helical.Helical_Anchor,
                                  ByRef stratigraphy As BoringHelpers.Boring, ByRef soilParams As List(Of EarthPressure.SoilLayer2),
                                  ByRef correlations() As FormulaFormatting.FractionBuilder,
                                  ByRef pile As MOD_Helical.Helical_Pile, ByRef anchor As MOD_HelicalPileResults.HelicalPileResults, ByRef nHor As Integer,
                                  ByRef NSPTs As List(Of MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings),
                                  ByVal applyStepLoad As Boolean, ByVal calculateQc As Boolean,
                                  Optional ByRef overridingUpperTipElevation As List(Of Double) = Nothing,
                                  Optional ByRef overridingLowerTipElevation As List(Of Double) = Nothing, Optional ByVal calculate_Psh As Boolean = True)
            Dim deepestLevelPassed As Integer = nHor
            ' Caps the settings index so that levels past the last stage or the last NSPTs entry
            ' reuse the final entry. For example, with 3 entries and 5 stages this gives 2, so
            ' level 4 uses NSPTs(2).
            Dim stageVariabile As Integer = Math.Min(NSPTs.Count - 1, geotech.GetNumberOfStages())
            ' Because the array is ByRef, the caller gets a new array with nHor+1 fresh builders,
            ' one for each level passed to the capacity routine.
            ReDim correlations(deepestLevelPassed)
            For i = 0 To deepestLevelPassed
                correlations(i) = New FormulaFormatting.FractionBuilder
            Next
            Dim nPipes_Checked As Integer = -1
            ' nPipes_Checked stays -1 for non-helical piles. For helical piles the plate positions
            ' must be generated before MyPlates is read for its upper bound.
            If pile.IsHelical Then
                pile.GeneratePlatePositions(calculateQc, project.ExtraSettings)
                nPipes_Checked = pile.MyPlates.GetUpperBound(0)
            End If
            ' When calculate_Psh is False the results arrays are not resized, so anchor must
            ' already be sized by the caller.
            If calculate_Psh Then
                anchor.Redim_ResultsNstages(nHor, True, nPipes_Checked)
            End If

            CalculateUnbracedLengths(geotech, nHor, pile, anchor)

            pile.PileWeight = BinaryResources.GetDouble(8)

            ' The Select has no Case Else, so any other type code computes no level capacities.
            Select Case pile.GeneralType
                Case enums.GeneralPileType.BasePipe

                    For i = 0 To deepestLevelPassed
                        ' Each level starts from resource defaults for the two override values. A
                        ' supplied list replaces them with its entry i, so the list needs at least
                        ' nHor+1 entries.
                        Dim tauOvrd As Double = BinaryResources.GetDouble(9)
                        Dim qOvrd As Double = BinaryResources.GetDouble(9)
                        If overridingUpperTipElevation IsNot Nothing Then
                            tauOvrd = overridingUpperTipElevation(i)
                        End If
                        If overridingLowerTipElevation IsNot Nothing Then
                            qOvrd = overridingLowerTipElevation(i)
                        End If
                        ' Corrosion thickness for the level is set before its capacity is
                        ' computed. Only this branch does that inside the loop.
                        CalculateCorrosionThickness(i, corrosion(pile.Index), NSPTs(Math.Min(i, stageVariabile)), pile, anchor)

                        CalculateCapacities_Helical(project, geotech, pile, NSPTs(Math.Min(i, stageVariabile)), i, corrosion, stratigraphy, soilParams, correlations(i), anchor, applyStepLoad, False,
                                                    tauOvrd,
                                                    qOvrd)
                    Next
                Case enums.GeneralPileType.RemovablePile
                    For i = 0 To deepestLevelPassed
                        Dim tauOvrd As Double = BinaryResources.GetDouble(9)
                        Dim qOvrd As Double = BinaryResources.GetDouble(9)
                        If overridingUpperTipElevation IsNot Nothing Then
                            tauOvrd = overridingUpperTipElevation(i)
                        End If
                        If overridingLowerTipElevation IsNot Nothing Then
                            qOvrd = overridingLowerTipElevation(i)
                        End If

                        CalculateCapacities_NH(project, geotech, i, corrosion, stratigraphy, soilParams, correlations(i), NSPTs(Math.Min(i, stageVariabile)), pile, anchor, applyStepLoad, tauOvrd, qOvrd)
                    Next
                Case enums.GeneralPileType.DS
                    For i = 0 To deepestLevelPassed
                        Dim tauOvrd As Double = BinaryResources.GetDouble(9)
                        ' This branch takes its lower default from a different resource entry than
                        ' the other two branches.
                        Dim qOvrd As Double = BinaryResources.GetDouble(456)
                        If overridingUpperTipElevation IsNot Nothing Then
                            tauOvrd = overridingUpperTipElevation(i)
                        End If
                        If overridingLowerTipElevation IsNot Nothing Then
                            qOvrd = overridingLowerTipElevation(i)
                        End If
                        CalculateCapacities_StoneColumn(project, geotech, i, corrosion, stratigraphy, soilParams, correlations(i), NSPTs(Math.Min(i, stageVariabile)), pile, anchor, applyStepLoad, tauOvrd, qOvrd)
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Computes only level 0 for a helical pile, passing True where the base loop passes False.
        ''' The results are written into anchor, and supportEl is discarded.
        ''' </summary>
        Public Sub CalculateCapacitiesForTorque(ByRef project As CountryLookup.ProjectModel,
                                                ByRef Index As Integer, ByRef geotech As SummaryTableBuilder.DesignSection,
                                                ByRef corrosion() As MOD_Helical.Helical_Anchor,
                                                ByRef stratigraphy As BoringHelpers.Boring,
                                                ByRef soilParameters As List(Of EarthPressure.SoilLayer2),
                                                ByRef pile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef anchor As MOD_HelicalPileResults.HelicalPileResults, ByVal applyStepLoad As Boolean)
            Dim nPipes_Checked As Integer = -1
            If pile.IsHelical Then
                pile.GeneratePlatePositions(False, project.ExtraSettings)
                ' The plate count here comes from the anchor table at pile.Index, not from
                ' MyPlates, and minus one turns it into an upper bound. For example, 3 plates give
                ' 2.
                nPipes_Checked = CountryLookup.HelicalAnchors(pile.Index).GetNumberOfPlates() - 1
            End If

            ' The depth range for unbraced lengths comes from the existing IsActive array, while
            ' results are sized for stage 0 only.
            Dim DeepestLevelPassed As Integer = anchor.IsActive.GetUpperBound(0)

            anchor.Redim_ResultsNstages(0, True, nPipes_Checked)
            CalculateUnbracedLengths(geotech, DeepestLevelPassed, pile, anchor)

            CalculateCorrosionThickness(0, corrosion(pile.Index), analysisSettings, pile, anchor)

            Dim supportEl As New FormulaFormatting.FractionBuilder
            CalculateCapacities_Helical(project, geotech, pile, analysisSettings, 0, corrosion, stratigraphy, soilParameters, supportEl, anchor, applyStepLoad, True, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9))

        End Sub

    End Class
    ' Helical_Pile.GeneralType codes under the names CalculateCapacitiesBase uses; values as the
    ' twin capacity loop in MOD_PileSettlementAnalysis branches on them: 0 non-helical,
    ' 1 helical, 2 stone column.
    Public Class enums
        Public Enum GeneralPileType
            RemovablePile = 0
            BasePipe = 1
            ''' <summary>
            ''' Selects CalculateCapacities_StoneColumn in CalculateCapacitiesBase.
            ''' </summary>
            DS = 2
        End Enum
    End Class
End Module
