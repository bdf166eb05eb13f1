Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Runs only when the axial force G.Fx(i) is below the resource threshold and the anchor
        ''' has a mechanical connection. It writes the check to TextBlock and can only lower the
        ''' stage-i allowable and ultimate structural capacities in G, never raise them.
        ''' </summary>
        Public Sub CheckMechanicalStrength(ByRef pile As MOD_Helical.Helical_Pile, ByRef sup As MOD_Helical.Helical_Anchor, ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef pResults As SteelCodes.SteelCode, ByRef TextBlock As FormulaFormatting.FractionBuilder, ByRef G As MOD_HelicalPileResults.HelicalPileResults, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            'Shear load due  to the mechanical connection of central pile
            Dim PeakForceX As Double, QmechSTR As Double, PmechSTR As Double
            ' Because the test is Not (>=), a NaN Fx(i) also enters this branch, since any
            ' comparison with NaN is False.
            If Not (G.Fx(i) >= BinaryResources.GetDouble(8)) AndAlso sup.HasMechanicalConnection Then
                TextBlock.Add_SimpleText("Mechanical Connection" & vbNewLine)
                ' The connection's rated load Qy,mech is the peak force and later caps PultSTR(i).
                PeakForceX = sup.QyMechanical
                TextBlock.Add_SimpleEqual("Qy,mech = ", "kN",
                                          CStr(System.Math.Round(PeakForceX, CountryLookup.Project3D.GeneralInfo.RoundingDigits)),
                                          CountryLookup.Project3D.GeneralInfo.SepChar)
                PmechSTR = pResults.Yield
                PmechSTR = analysisSettings.MyTB.AllSTR
                TextBlock.Add_SimpleEqual("P = " & "α(z;Lfix"" + dz)" & " = " & GeometryHelpers.ConfigTextSeven, "Tn", CStr(System.Math.Round(PmechSTR, 3)), " or ")
                ' The factor P is capped at the value from BinaryResources.GetDouble(9) before it
                ' scales Qy,mech.
                PmechSTR = System.Math.Min(PmechSTR, BinaryResources.GetDouble(9))
                ' For example, P = 0.8 and Qy,mech = 150 kN give Qstr = 120 kN.
                QmechSTR = PmechSTR * sup.QyMechanical
                TextBlock.Add_TwoParameterMultiply("Checking STR:", "Qstr = P * Qy,mech = ",
                                           GeometryHelpers.ConfigTextSeven, "Tn", "Qstr = ", "kN", CStr(System.Math.Round(QmechSTR, CountryLookup.Project3D.GeneralInfo.RoundingDigits)),
                                           CountryLookup.Project3D.GeneralInfo.SepChar)

                ' A connection value below the current allowable means the connection governs, and
                ' it is reported as OK. Otherwise the report asks for a connection.
                If (QmechSTR < G.PallSTR(i)) Then
                    TextBlock.Add_SimpleText("QAllSTR OK!" & vbNewLine)
                    TextBlock.Add_SimpleEqual("Qstr = ", "kN", CStr(System.Math.Round(QmechSTR, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.SepChar)
                Else
                    TextBlock.Add_SimpleText("Add Mechanical Connection!" & vbNewLine)
                End If

                ' With PallSTR(i) = 140 and Qstr = 120, PallSTR(i) becomes 120. With Qstr = 160 it
                ' stays at 140.
                G.PallSTR(i) = System.Math.Min(G.PallSTR(i), QmechSTR)
                G.PultSTR(i) = System.Math.Min(G.PultSTR(i), PeakForceX)
            End If
        End Sub
        ''' <summary>
        ''' Adds axial capacity contributions from concrete, steel beams, longitudinal bars and
        ''' prestress, each scaled by projectInfo.Ratio. A negative NodeIndex drops the concrete
        ''' term and changes how prestress is counted. Nothing is written to the section or the
        ''' pile.
        ''' </summary>
        Public Function AxialCapacityUltCSECWithPileSTRcode(ByRef pile As MOD_Helical.Helical_Pile,
                                                            ByRef NodeIndex As Integer,
                                                            ByRef GeoCode As ConcreteCodeDefaults.ConcreteCode,
                                                            ByRef geotechparam As SteelCodes.SteelCode,
                                                            ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                            ByRef concreteSection As SectionModule.ConcreteSection,
                                                            ByRef GeneralInfo As CountryLookup.ProjectModel) As Double
            '*************************************************
            'CSEC accepted axial capacity for models of horizontal interface and
            'and adjusted for all available steel and concrete components
            '*************************************************
            Dim Li As Double, fy As Double, FyBars As Double
            Dim cLs As Integer
            ' Qtot starts at zero, the Visual Basic default, and each component adds to it.
            Dim Qtot As Double
            'Consider now adjustment for all components
            Dim Ast As Double = concreteSection.ReturnTotalLongBarArea
            Dim Ac As Double = concreteSection.ReturnNetConcreteArea(Ast, GeneralInfo)
            'Check if SoilSection Aggregated FY and FC should be modified.
            Dim phiReduced As Boolean = False
            ' The reduced design factor in ReturnDesignFyFc is asked for only for AS3600-2018 with
            ' a non-negative node index.
            If GeoCode.IsAS3600_2018 AndAlso NodeIndex >= 0 Then
                phiReduced = True
            End If
            ' fy and FyBars are passed in at zero. Only what this call leaves in them feeds the
            ' concrete and bar terms below.
            GeoCode.ReturnDesignFyFc(concreteSection.ConcreteStrength, fy, concreteSection.SteelYieldStrength, FyBars, False, 6, phiReduced)
            ' Under AS3600-2018 the concrete design strength is further scaled by alpha1, so the
            ' concrete term becomes alpha1 * fy * Ac * Ratio.
            If GeoCode.IsAS3600_2018 Then
                Dim alpha1 As Double = ShearDesign.ShearCalculator.AS3600_2018_ReturnAlpha1(concreteSection.ConcreteStrength, projectInfo)
                fy *= alpha1
            End If
            ' For example, fy = 20, Ac = 0.1 and Ratio = 1 add 2 to Qtot.
            If NodeIndex >= 0 Then
                Li = concreteSection.Height
                If concreteSection.Type = 0 Then
                    Li = concreteSection.Height
                End If
                cLs = pile.PileInstallMethod
                Qtot += fy * Ac * projectInfo.Ratio

            End If
            ' Each steel beam adds Fy * geotechparam.Thickness * A * Ratio, whether or not it is
            ' interior.
            If concreteSection.HasSteelBeams Then
                If concreteSection.SteelBeams.Count > 0 Then
                    For k = 0 To concreteSection.SteelBeams.Count - 1
                        If (Not concreteSection.SteelBeams(k).IsInterior) Then
                            Dim FyDesign As Double = (concreteSection.SteelBeams(k).SteelSection.Fy * geotechparam.Thickness)
                            Dim AreaSteel As Double = concreteSection.SteelBeams(k).SteelSection.A
                            Qtot += FyDesign * AreaSteel * projectInfo.Ratio
                        Else
                            Dim FyDesign As Double = concreteSection.SteelBeams(k).SteelSection.Fy * geotechparam.Thickness
                            Dim AreaSteel As Double = concreteSection.SteelBeams(k).SteelSection.A
                            Qtot += FyDesign * AreaSteel * projectInfo.Ratio
                        End If
                    Next

                End If
            End If
            'Rebar prestress and threadbar
            If Ast > BinaryResources.GetDouble(8) Then
                ' Bars count only when their total area exceeds the threshold from
                ' BinaryResources.GetDouble(8).
                Qtot += FyBars * Ast * projectInfo.Ratio
            End If
            ' With NodeIndex >= 0 only the prestress force is subtracted. Otherwise the tendon
            ' tension capacity is added, multiplied by AllowTension under allowable-stress design
            ' or divided by gSteel under strength design. For pile types other than 2 the
            ' prestress force is also subtracted.
            If concreteSection.PrestressType > 0 Then
                Dim Qcrackprestress As Double = concreteSection.returnTotalprestressForce
                If NodeIndex >= 0 Then
                    Qtot -= Qcrackprestress
                ElseIf pile.Type = 2 Then
                    If Not GeoCode.UsesStrengthDesign Then
                        Qtot += concreteSection.ReturnTotalprestressTensionCap * GeoCode.AllowTension
                    Else
                        Qtot += concreteSection.ReturnTotalprestressTensionCap / GeoCode.gSteel
                    End If
                Else
                    ' For example, a tension cap of 500 with gSteel = 1.15 adds about 434.8. A
                    ' prestress force of 300 is then taken off.
                    If Not GeoCode.UsesStrengthDesign Then
                        Qtot += concreteSection.ReturnTotalprestressTensionCap * GeoCode.AllowTension
                    Else
                        Qtot += concreteSection.ReturnTotalprestressTensionCap / GeoCode.gSteel
                    End If

                    Qtot -= Qcrackprestress
                End If

            End If
            Return Qtot
        End Function
        ''' <summary>
        ''' Computes one axial structural capacity per segment in pile.Li and returns the smallest.
        ''' Steel sections (soilid 3) go through the steel routine, and concrete infill and rock
        ''' confinement are passed when present. All other sections go through the concrete/timber
        ''' routine.
        ''' </summary>
        Public Function AxialCapacityWithPileSTRcode_NH(ByRef pile As MOD_Helical.Helical_Pile,
                                                        ByRef iSoilLayer As Integer,
                                                        ByRef i As Integer,
                                                        ByRef geoCode As BuildingCodeTables.CodeSet,
                                                        ByRef projectInfo As ProjectInfoHelper.ProjectInfo2,
                                                        ByRef TextBlock As FormulaFormatting.FractionBuilder,
                                                        ByRef DoApplyConcreteStress As Boolean,
                                                        ByRef G As MOD_HelicalPileResults.HelicalPileResults,
                                                        ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings,
                                                        ByRef GeneralInfo As CountryLookup.ProjectModel) As Double
            Dim MinAxBearing As Double
            Dim AxBearing As New List(Of Double)
            ' Segments are 0-based in pile.Li while j is 1-based for the report text, hence the j
            ' - 1 indexing.
            For j As Integer = 1 To pile.Li.Count
                TextBlock.Add_SimpleText("Subsegment " & j)
                TextBlock.Add_SimpleText("Li = " & CStr(System.Math.Round(pile.Li(j - 1).LowerBound, 3)) & projectInfo.Panel & ", Lf = " & CStr(System.Math.Round(pile.Li(j - 1).UpperBound, 3)) & projectInfo.Panel)
                ' Each segment's range is pulled in at both ends by the value from
                ' BinaryResources.GetDouble(240) before stress-point nodes are looked up.
                Dim Li As Double = pile.Li(j - 1).LowerBound + BinaryResources.GetDouble(240)
                Dim Lf As Double = pile.Li(j - 1).UpperBound - BinaryResources.GetDouble(240)
                If CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).soilid = 3 Then
                    Dim soilData As SectionModule.ConcreteSection = CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).ConcreteData
                    ' Only steel sections flagged as holding concrete pass their internal and
                    ' external concrete areas, strength and confinement flag to the steel routine.
                    If soilData.SteelSecHasConc Then
                        Dim Check As Boolean = False
                        Dim NodeA As Integer
                        Dim NodeB As Integer
                        GetNodeIndexes(NodeA, NodeB, G.StressPoints(iSoilLayer), Li, Lf)
                        Dim ConcreteExtArea As Double = soilData.SteelSection_ExternalConcreteArea
                        Dim ConcreteIntArea As Double = soilData.SteelSection_InternalConcreteArea
                        ' Confinement is judged from the stage's stress points between NodeA and
                        ' NodeB, as found for the trimmed range.
                        Check = IsConfinedInRock(G.StressPoints(iSoilLayer), NodeA, NodeB)
                        AxBearing.Add(AxialCapacityWithPileSTRcodeSteel(pile, i, geoCode, projectInfo, CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).a, CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).IsFilled, TextBlock, ConcreteIntArea, ConcreteExtArea, soilData.ConcreteStrength, Check))
                    Else
                        AxBearing.Add(AxialCapacityWithPileSTRcodeSteel(pile, i, geoCode, projectInfo, CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).a, CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).IsFilled, TextBlock))
                    End If
                Else
                    Dim IsConfined As Boolean = False
                    Dim NodeA As Integer
                    Dim NodeB As Integer
                    GetNodeIndexes(NodeA, NodeB, G.StressPoints(iSoilLayer), Li, Lf)
                    IsConfined = IsConfinedInRock(G.StressPoints(iSoilLayer), NodeA, NodeB)
                    ' The concrete/timber routine also receives the project settings, the analysis
                    ' settings and the value from BinaryResources.GetFloat(20).
                    AxBearing.Add(AxialCapacityWithPileSTRcodeConcTimb(GeneralInfo, analysisSettings, pile, i, geoCode, projectInfo, CountryLookup.NonHelicalSections(pile.Li(j - 1).NonHelicalIndex).ConcreteData, TextBlock, IsConfined, BinaryResources.GetFloat(20)))
                End If
            Next
            ' When requested, the per-segment capacities in AxBearing go to
            ' CalculatePcapOnStressPoints before the minimum is taken.
            If DoApplyConcreteStress Then CalculatePcapOnStressPoints(G.StressPoints(iSoilLayer), AxBearing, i, geoCode, projectInfo, TextBlock, pile, analysisSettings, GeneralInfo)
            ' An empty pile.Li leaves AxBearing empty, and indexing element 0 then throws
            ' ArgumentOutOfRangeException.
            MinAxBearing = AxBearing(0)
            ' k - 1 covers elements 1 to Count - 1. For example, [300, 250, 410] returns 250.
            For k = 2 To AxBearing.Count
                MinAxBearing = System.Math.Min(MinAxBearing, AxBearing(k - 1))
            Next
            Return MinAxBearing
        End Function


    End Class
End Module
