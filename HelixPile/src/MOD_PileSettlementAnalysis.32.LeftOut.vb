' Computes a pile's structural axial capacity from its section data. The first function sums
' concrete, steel-section and longitudinal-bar contributions of a composite concrete section, each
' scaled by MyI.ConvFY, and then adjusts the total for prestress according to the sign of LoadType
' and the pile type. The second walks each length segment in SP.Li and picks the steel or
' concrete/timber capacity routine from the segment's NonHelicalSections entry. It passes each
' routine a rock-confinement flag found from the stress-point nodes inside the segment. It can
' optionally run a stress-point pass, and it returns the smallest capacity found.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ' NonHelicalSection.SectionType 3, the steel section (as the structural capacity routine
        ' branches on it).
        Private Enum NonHelicalSectionType
            PileSteelElement = 3
        End Enum

        ''' <summary>
        ''' Vt starts at zero and only accumulates. Every material term is multiplied by MyI.ConvFY,
        ''' but the prestress terms are added or subtracted without that factor.
        ''' </summary>
        Public Function AxialCapacityUltCSECWithPileSTRcode(ByRef SP As Helical_Pile, ByRef LoadType As Integer, ByRef C As ConcreteCode, ByRef S As SteelCodes.SteelCode, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef CSEC As ConcreteSection) As Double

            Dim Vt As Double
            Dim AgrossConc As Double
            Dim f As Double
            Dim fgsteel As Double
            Dim AreaBars As Double
            Dim IsAS3600_2018 As Boolean = False
            AreaBars = CSEC.ReturnTotalLongBarArea
            AgrossConc = CSEC.ReturnNetConcreteArea(AreaBars, CountryLookup.Project3D)
            ' The 2018 flag reaches ReturnDesignFyFc only for non-negative LoadType. The alpha1
            ' reduction below applies whenever the code is AS3600 2018, but f is used only on the
            ' non-negative path.
            If C.IsAS3600_2018 = True AndAlso LoadType >= 0 Then IsAS3600_2018 = True
            ' f and fgsteel are filled by reference with the design concrete and steel strengths
            ' used by the terms below.
            C.ReturnDesignFyFc(CSEC.ConcreteStrength, f, CSEC.SteelYieldStrength, fgsteel, False, 6, IsAS3600_2018)
            If C.IsAS3600_2018 = True Then
                Dim myAlpha1 As Double = ShearDesign.ShearCalculator.AS3600_2018_ReturnAlpha1(CSEC.ConcreteStrength, MyI)
                f = f * myAlpha1
            End If
            ' A negative LoadType leaves out the concrete term, so only steel sections, bars and
            ' the prestress tension capacity remain. For example, f = 20, AgrossConc = 0.1 and
            ' ConvFY = 1000 add 2000 otherwise.
            If LoadType < 0 Then
            Else
                Vt = Vt + f * AgrossConc * MyI.ConvFY
            End If
            ' The Count test keeps an empty SteelBeams list from being iterated when HasSteelBeams
            ' is set.
            If (CSEC.HasSteelBeams = True) AndAlso (CSEC.SteelBeams.Count > 0) Then
                For i As Integer = 0 To CSEC.SteelBeams.Count - 1 '<---- i is the index of the SteelBeam
                    ' Both branches add BM.Fy * S.Thickness * BM.A, so internal and external sections
                    ' contribute alike.
                    If CSEC.SteelBeams(i).IsInterior = False Then 'EXTERNAL Steel beam
                        Dim fgSteelHE As Double = CSEC.SteelBeams(i).SteelSection.Fy * S.Thickness
                        Dim AgrossSt As Double = CSEC.SteelBeams(i).SteelSection.A
                        Vt = Vt + (fgSteelHE * AgrossSt) * MyI.ConvFY
                    Else 'INTERNAL Steel beam
                        Dim fySteelbars As Double = CSEC.SteelBeams(i).SteelSection.Fy * S.Thickness
                        Dim AgrossSt As Double = CSEC.SteelBeams(i).SteelSection.A
                        Vt = Vt + (fySteelbars * AgrossSt) * MyI.ConvFY
                    End If
                Next
            End If
            ' The bar area here is the same AreaBars that was used to reduce the gross concrete
            ' area, so the bars are not counted twice.
            If AreaBars > 0 Then
                Vt = Vt + (fgsteel * AreaBars) * MyI.ConvFY
            End If

            ' For non-negative LoadType, the total prestress force Ftot lowers capacity. For
            ' negative LoadType, the tendon tension capacity is added, multiplied by AllowTension
            ' under allowable design or divided by gSteel under strength design. Anchors then keep
            ' that sum, while other piles also subtract Ftot.
            If CSEC.PrestressType > 0 Then
                Dim Ftot As Double = CSEC.returnTotalprestressForce
                If LoadType >= 0 Then
                    Vt = Vt - Ftot
                Else
                    If SP.Type = Helical_Type.Anchor Then 'Soil Anchor
                        If C.UsesStrengthDesign = False Then
                            Vt = Vt + CSEC.ReturnTotalprestressTensionCap * C.AllowTension
                        Else
                            Vt = Vt + CSEC.ReturnTotalprestressTensionCap / C.gSteel
                        End If
                    Else
                        If C.UsesStrengthDesign = False Then
                            Vt = Vt + CSEC.ReturnTotalprestressTensionCap * C.AllowTension
                        Else
                            Vt = Vt + CSEC.ReturnTotalprestressTensionCap / C.gSteel
                        End If
                        Vt = Vt - Ftot
                    End If
                End If
            End If


            Return Vt

        End Function


        ''' <summary>
        ''' Returns the governing, smallest capacity over all segments of SP.Li, writing explanatory
        ''' text for each segment to MyXML as it goes.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH(ByRef SP As Helical_Pile, ByRef MyN As Integer, ByRef LoadType As Integer, ByRef C As BuildingCodeTables.CodeSet, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef OptCalcOnStressPoints As Boolean, ByRef RES As HelicalPileResults, ByRef HA As Helical_Analysis_Settings) As Double
            Dim Pcaps As New List(Of Double)
            Dim TmpCap As Double
            Dim Li As Double
            Dim Lf As Double
            Dim NumOfSections As Integer = SP.Li.Count
            ' The loop runs from 1 for the report numbering, so every list access uses i - 1.
            For i As Integer = 1 To NumOfSections
                MyXML.Add_SimpleText("Allowable structural capacity for section " & i)
                MyXML.Add_SimpleText("Starting from Li=" & Math.Round(SP.Li(i - 1).Li, 3) & MyI.UnitL & " to Lf= " & Math.Round(SP.Li(i - 1).Lf, 3) & MyI.UnitL)
                ' Each bound is moved inward by 0.001 so the interval given to GetNodeIndexes lies
                ' strictly inside this segment's ends.
                Li = SP.Li(i - 1).Li + 0.001
                Lf = SP.Li(i - 1).Lf - 0.001
                ' Only steel-element sections go to the steel routine; every other section type is
                ' treated as concrete or timber.
                If ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).SectionType = NonHelicalSectionType.PileSteelElement Then
                    Dim mycsec As ConcreteSection = ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection
                    ' Steel sections with concrete infill also pass their internal and external
                    ' concrete areas, concrete strength and rock confinement. Bare steel uses the
                    ' shorter overload.
                    If mycsec.SteelSecHasConc = True Then
                        Dim ConfinedInRock As Boolean = False
                        Dim ContinuumStartIndex As Integer
                        Dim ContinuumEndIndex As Integer
                        GetNodeIndexes(ContinuumStartIndex, ContinuumEndIndex, RES.StressPoints(MyN), Li, Lf)
                        Dim ExtConc As Double = mycsec.SteelSection_ExternalConcreteArea
                        Dim IntConc As Double = mycsec.SteelSection_InternalConcreteArea
                        ConfinedInRock = IsConfinedInRock(RES.StressPoints(MyN), ContinuumStartIndex, ContinuumEndIndex)
                        Pcaps.Add(AxialCapacityWithPileSTRcodeSteel(SP, LoadType, C, MyI, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getSteelSection, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).isInternal, MyXML, IntConc, ExtConc, mycsec.ConcreteStrength, ConfinedInRock))
                    Else
                        Pcaps.Add(AxialCapacityWithPileSTRcodeSteel(SP, LoadType, C, MyI, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getSteelSection, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).isInternal, MyXML))
                    End If

                Else
                    Dim ConfinedInRock As Boolean = False
                    Dim ContinuumStartIndex As Integer
                    Dim ContinuumEndIndex As Integer
                    GetNodeIndexes(ContinuumStartIndex, ContinuumEndIndex, RES.StressPoints(MyN), Li, Lf)
                    ConfinedInRock = IsConfinedInRock(RES.StressPoints(MyN), ContinuumStartIndex, ContinuumEndIndex)
                    Pcaps.Add(AxialCapacityWithPileSTRcodeConcTimb(HA, SP, LoadType, C, MyI, ModMain.NonHelicalSections(SP.Li(i - 1).NonHelicalIndex).getConcreteSection, MyXML, ConfinedInRock, 0))
                End If
            Next
            ' The stress-point pass runs before the minimum is taken, so anything it does to Pcaps
            ' counts toward the result.
            If OptCalcOnStressPoints = True Then
                CalculatePcapOnStressPoints(RES.StressPoints(MyN), Pcaps, LoadType, C, MyI, MyXML, SP, HA)
            End If

            ' Pcaps(0) needs at least one entry. An empty list makes the List indexer throw
            ' ArgumentOutOfRangeException.
            TmpCap = Pcaps(0)
            For i As Integer = 2 To Pcaps.Count
                TmpCap = Math.Min(TmpCap, Pcaps(i - 1))
            Next
            Return TmpCap

        End Function

    End Class

End Module
