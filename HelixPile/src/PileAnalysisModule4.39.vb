Imports System.Drawing.Drawing2D
Imports System.Math
Imports DeepEx
Imports HelixPile.My.Resources

Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer


#Region "CAPACITY RESULTS calculations"

        ''' <summary> Στη συνάρτηση αυτή βάζουμε τα αποτελέσματα τους ελέγχους που κάνουμε στη βάση και για τις διαφορες μη-συνεχείς διατομές του σκυροδέματος</summary>
        ''' <remarks>Στο σήμερα καλούμε μόνο τους ελέγχους στη βάση του</remarks>
        Public Shared Sub CalculateNHsectionMNenvelopes(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef BasicMrd() As Double, ByRef BasicNrd() As Double, ByRef ResultsFromCPTs As CountryLookup.ProjectModel, Optional ByVal ConcreteIsBrittle As Boolean = False)
            ' One slot is made per non-helical section. With an empty list, k is -1, both arrays
            ' end up empty and the loop does not run. Sections of type 2 or 15 are skipped and
            ' keep 0 in both arrays.
            Dim k As Integer = ResultsFromCPTs.NonHelicalSections.Count - 1
            ReDim BasicMrd(k)
            ReDim BasicNrd(k)
            For i As Integer = 0 To k
                If Not (ResultsFromCPTs.NonHelicalSections(i).Type = 2 Or ResultsFromCPTs.NonHelicalSections(i).Type = 15) Then
                    ' Setting up the design stress block is skipped when ConcreteIsBrittle is set.
                    ' GetMplsMpl still runs for the section.
                    If Not ConcreteIsBrittle Then ResultsFromCPTs.NonHelicalSections(i).GetDesignStressBlock_and_ConcreteCodeIndex(designSection.ConcCodeIndex)
                End If
                If Not (ResultsFromCPTs.NonHelicalSections(i).Type = 2 OrElse ResultsFromCPTs.NonHelicalSections(i).Type = 15) Then
                    ' GetMplsMpl works on a new ConcreteSection filled by Copy, not on the stored
                    ' section object.
                    Dim SourceSection As SectionModule.ConcreteSection = CType(ResultsFromCPTs.NonHelicalSections(i).Section, SectionModule.ConcreteSection)
                    Dim SectionCopy As SectionModule.ConcreteSection
                    SectionCopy = New SectionModule.ConcreteSection(0)
                    SourceSection.Copy(SectionCopy)
                    ' BasicNrd(i) and BasicMrd(i) are passed as the targets for this section's
                    ' results. Code and material tables are taken from the design section and the
                    ' project model.
                    ShearDesign.ShearCalculator.GetMplsMpl(SectionCopy, SlabDesign.MaterialCodes(designSection.ConcCodeIndex), BasicNrd(i), BasicMrd(i), ResultsFromCPTs.RebarSteel, ResultsFromCPTs.Concrete, ResultsFromCPTs.GeneralInfo, ResultsFromCPTs)
                End If
            Next


        End Sub

        ''' <summary> We have first to check for Bending moments and then using the Beton Kalender function for Shear force. Finally we combine the Moment-Shear check results to find stress appplied</summary>
        Public Sub CheckStressPointForConcreteSection(ByRef gwp As Integer, ByRef ResultPileBeamLoads As BeamLoadFunctions.BeamLoad, ByRef cpts As MOD_HelicalPileResults.StressPoint, ByRef cp As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Comments As FormulaFormatting.FractionBuilder, ByRef concreteSection As SectionModule.ConcreteSection, ByRef UltimateLimitCases As SectionAnalysis.SectionState, ByRef ServiceabilityLimitCases As SectionAnalysis.SectionState, ByRef Localv As Double, ByRef LocalMz As Double, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            ' The factor stays 1 unless the stage uses the wall factor. Loads are not scaled by
            ' it; it is passed into the checks and divides the shear capacity below.
            Dim PileFSstr As Double = 1
            If designSection.Stages(gwp).UseWallFS Then
                PileFSstr = designSection.Stages(gwp).FS_STR_Wall
                Comments.Add_SimpleEqual(ReportText(544), ReportText(941), CStr(Round(PileFSstr, 2)), "CNTR-MS Lat.Val.")
            End If
            Dim Checks(0) As SlabDesign.ConcreteCheckResults
            Dim ChecksInverse(0) As SlabDesign.ConcreteCheckResults
            Dim Points(0) As BeamLoadFunctions.BeamLoad
            Dim PointsInverse(0) As BeamLoadFunctions.BeamLoad
            Points(0) = ResultPileBeamLoads
            ' Each axis takes the larger magnitude of the point's top and bottom shear.
            Points(0).ShearX = Max(Abs(cpts.PYpileRES(cp).VTOP_XX), Abs(cpts.PYpileRES(cp).VBOT_XX))
            Points(0).ShearY = Max(Abs(cpts.PYpileRES(cp).VTOP_YY), Abs(cpts.PYpileRES(cp).VBOT_YY))
            Points(0).MomentX = Round(Points(0).MomentX, CountryLookup.Project3D.GeneralInfo.GetRoundings)
            'ΕΔΩ ΕΧΟΥΜΕ ΤΟΝ ΕΛΕΓΧΟ ΓΙΑ ΓΩΝΙΑ ΜΟΝΟ 
            Checks = UltimateLimitCases.GetChecks(Points, PileFSstr)
            ' The inverse load swaps moments and shears, so the second check covers the other
            ' bending direction.
            PointsInverse(0) = Points(0)
            GeometryHelpers.SwapValues(PointsInverse(0).MomentX, PointsInverse(0).MomentY)
            GeometryHelpers.SwapValues(PointsInverse(0).ShearX, PointsInverse(0).ShearY)
            PointsInverse(0).MomentX = Round(PointsInverse(0).MomentX, CountryLookup.Project3D.GeneralInfo.GetRoundings)
            PointsInverse(0).MomentY = Round(PointsInverse(0).MomentY, CountryLookup.Project3D.GeneralInfo.GetRoundings)
            'Shear forces cannot be zero for any diagram. Check is different. Here just adding a higher number that will not affect the verification process
            If PointsInverse(0).ShearX = 0 Then
                PointsInverse(0).ShearX = 999
            End If
            ' The flag is set only for a type 15 section whose ultimate state has no slices and
            ' either no rebars or at most one. Then the inverse check also uses the ultimate
            ' state; otherwise it uses the serviceability state. For example, no slices and one
            ' rebar choose the ultimate state.
            Dim ThereAreNoShearTubesAswell As Boolean = False
            If concreteSection.Type = 15 Then
                If UltimateLimitCases.Slices.Count = 0 And UltimateLimitCases.Rebars Is Nothing Then
                    ThereAreNoShearTubesAswell = True
                Else
                    If UltimateLimitCases.Slices.Count = 0 Then
                        If UltimateLimitCases.Rebars Is Nothing Then
                            ThereAreNoShearTubesAswell = True
                        Else
                            'checking the rebars
                            If UltimateLimitCases.Rebars.Count <= 1 Then ThereAreNoShearTubesAswell = True
                        End If

                    End If

                End If

            End If
            If ThereAreNoShearTubesAswell Then
                ChecksInverse = UltimateLimitCases.GetChecks(PointsInverse, PileFSstr)
            Else
                ChecksInverse = ServiceabilityLimitCases.GetChecks(PointsInverse, PileFSstr)
            End If

            ' Each axis moment capacity is the smaller of the two check fields, taken as a
            ' magnitude. Axial capacity comes from the direct check only.
            cpts.PYpileRES(cp).McapXX = Abs(Min(Checks(0).SlendernessRatio, Checks(0).Eccentricity))
            cpts.PYpileRES(cp).McapYY = Abs(Min(ChecksInverse(0).SlendernessRatio, ChecksInverse(0).Eccentricity))
            cpts.PYpileRES(cp).Pcap = Abs(Checks(0).Pcap)
            'the procedure below can be normally used in concrete sections
            Dim TestSigma As New FormulaFormatting.FractionBuilder
            Dim ShearFlag As Boolean
            ' Shear capacity comes from the direct load only. Localv and LocalMz are supplied by
            ' the caller.
            cpts.PYpileRES(cp).VcapXX = CalcShearCapConcreteSection(concreteSection, SlabDesign.MaterialCodes(designSection.ConcCodeIndex), Points(0), TestSigma, True, designSection.ProjectInfo, False, Localv, LocalMz, False, ShearFlag)

            ' After division by the factor, every shear capacity field holds this one value.
            cpts.PYpileRES(cp).VcapXX *= 1 / PileFSstr
            cpts.PYpileRES(cp).VcapBOT = cpts.PYpileRES(cp).VcapXX
            cpts.PYpileRES(cp).VcapBOTYY = cpts.PYpileRES(cp).VcapXX
            cpts.PYpileRES(cp).VcapTOPYY = cpts.PYpileRES(cp).VcapBOTYY

            cpts.PYpileRES(cp).VcapTOP = cpts.PYpileRES(cp).VcapBOT
            cpts.PYpileRES(cp).VcapYY = cpts.PYpileRES(cp).VcapTOPYY
            ' The shear ratio is the larger of the X and Y ratios. A zero capacity stores 0.01,
            ' and a zero VcapBOTYY overwrites a finite X ratio.
            If cpts.PYpileRES(cp).VcapXX <> 0 Then
                cpts.PYpileRES(cp).StressCheckV = Abs(Points(0).ShearX) / cpts.PYpileRES(cp).VcapXX
            Else
                cpts.PYpileRES(cp).StressCheckV = 0.01
            End If

            If cpts.PYpileRES(cp).VcapBOTYY <> 0 Then
                cpts.PYpileRES(cp).StressCheckV = Max(cpts.PYpileRES(cp).StressCheckV, Abs(Points(0).ShearY) / cpts.PYpileRES(cp).VcapBOTYY)
            Else
                cpts.PYpileRES(cp).StressCheckV = 0.01
            End If
            'some checks will be here with the sQrt
            If Round(Points(0).MomentX, 1) = 0 And Round(PointsInverse(0).MomentX, 0) = 0 Then
                cpts.PYpileRES(cp).StressCheck = Max(Checks(0).StressCheck, ChecksInverse(0).StressCheck)
            ElseIf Round(PointsInverse(0).MomentX, 1) = 0 Then
                cpts.PYpileRES(cp).StressCheck = Checks(0).StressCheck
            Else
                cpts.PYpileRES(cp).StressCheck = Sqrt(Checks(0).StressCheck ^ 2 + ChecksInverse(0).StressCheck ^ 2) 'this is changed here now so we dont sum up the stresses but make the sQt of sum of square
                cpts.PYpileRES(cp).StressCheck = Max(cpts.PYpileRES(cp).StressCheck, ChecksInverse(0).StressCheck)

            End If

            ' The stage maximum only rises, covering both direction checks and the point's
            ' combined ratios.
            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), Checks(0).StressCheck)
            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), Checks(0).StressCheckV)
            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), ChecksInverse(0).StressCheck)
            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), ChecksInverse(0).StressCheckV)

            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), cpts.PYpileRES(cp).StressCheck)
            pileResults.StressCheckSTR(gwp) = Max(pileResults.StressCheckSTR(gwp), cpts.PYpileRES(cp).StressCheckV)

        End Sub


        ''' <summary>
        ''' Zeroes the top and bottom shears and moments of every stress point. Capacities and
        ''' ratios are left unchanged. Any exception is swallowed; for example, a PYpileRES that is
        ''' Nothing makes GetUpperBound throw, and nothing is changed.
        ''' </summary>
        Public Sub ResetLatStressPointResults(ByRef cpts As MOD_HelicalPileResults.StressPoint)
            Try
                Dim last As Integer = cpts.PYpileRES.GetUpperBound(0)
                For i As Integer = 0 To last

                    cpts.PYpileRES(i).VTOP_XX = 0
                    cpts.PYpileRES(i).VTOP_YY = 0
                    cpts.PYpileRES(i).MTOP_XX = 0
                    cpts.PYpileRES(i).MTOP_YY = 0
                    cpts.PYpileRES(i).VBOT_XX = 0
                    cpts.PYpileRES(i).VBOT_YY = 0
                    cpts.PYpileRES(i).MBOT_XX = 0
                    cpts.PYpileRES(i).MBOT_YY = 0
                Next

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Fills a steel beam section from the anchor pipe and applies the stage's steel loss. The
        ''' external pipe is added only when the anchor has one and Lexternal is positive.
        ''' </summary>
        Public Sub PassToSteelBeam(ByRef Beam As SteelBeamXml.SteelBeamSection, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef sectionIndex As Integer, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef helicalPile As MOD_Helical.Helical_Pile)


            Beam.Type = 1
            Beam.D = anchor.Dp
            ' E starts at 210000 in the first unit system. For unit systems above 1 it is rescaled
            ' by the ratio of the material table E values.
            Beam.E = 210000

            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                Beam.E *= UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).E
            End If

            Beam.tP = anchor.Tp
            Beam.A = anchor.A

            Beam.Ixx = anchor.I
            Beam.Iyy = Beam.Ixx

            Beam.J = anchor.J

            Beam.Sxx = anchor.Sxx
            Beam.Syy = Beam.Sxx

            Beam.Zxx = anchor.Zxx
            Beam.Zyy = anchor.Zxx

            Beam.Fy = anchor.Fy
            Beam.rT = anchor.r
            Beam.rX = Beam.rT
            Beam.rY = Beam.rT

            ' Loss reduces the diameter by half its value and the wall by its full value, with the
            ' wall clamped at 0. For example, D 100, tP 6 and loss 2 give D 99 and tP 4.
            If pileResults.TlossSteel(sectionIndex) > 0 Then
                Beam.D -= pileResults.TlossSteel(sectionIndex) / 2
                Beam.tP -= pileResults.TlossSteel(sectionIndex)
                Beam.tP = Max(Beam.tP, 0)
            End If

            ' Type 1 takes tw as half the diameter. Type 3 takes the wall thickness. Other types
            ' leave tw, tf and bf unchanged.
            Select Case anchor.SectionType
                Case 1
                    Beam.tw = Beam.D / 2
                    Beam.tf = Beam.tw
                    Beam.bf = Beam.D
                Case 3
                    Beam.tw = Beam.tP
                    Beam.tf = Beam.tP
                    Beam.bf = Beam.D
            End Select

            ' On the external pipe the loss works the other way round: the wall drops by half the
            ' loss and the diameter by the full loss. Area and inertia are then recomputed with
            ' the pipe functions.
            If anchor.HasExternalPipe And helicalPile.Lexternal > 0 Then
                Dim Aext As Double = anchor.ExternalPipe.A
                Dim DpExt As Double = anchor.ExternalPipe.Dp
                Dim tPext As Double = anchor.ExternalPipe.Tp
                Dim Iext As Double = anchor.ExternalPipe.I
                If pileResults.TlossSteel(sectionIndex) > 0 Then
                    tPext -= pileResults.TlossSteel(sectionIndex) / 2
                    tPext = Max(tPext, 0)
                    DpExt -= pileResults.TlossSteel(sectionIndex)
                    Aext = StrutFunctions.PipeA(DpExt, tPext, 21)
                    Iext = StrutFunctions.PipeI(DpExt, tPext, 21)
                    ' If the external wall is gone, the inner pipe's diameter is used as the depth
                    ' for the section modulus.
                    If tPext = 0 Then DpExt = Beam.D
                End If
                Beam.A = anchor.A + Aext

                ' The bore inside the external pipe, less the anchor area, is added in proportion
                ' Ec/E as an equivalent steel area.
                If tPext > 0 Then Beam.A += (PI / 4 * (DpExt - 2 * tPext) ^ 2 - anchor.A) * anchor.Ec / Beam.E

                Beam.Ixx = Iext + anchor.I
                Beam.Iyy = Beam.Ixx
                ' J is set to Ixx + Iyy, which for a round section is twice I.
                Beam.J = Beam.Ixx + Beam.Iyy

                ' The elastic modulus is the combined inertia over the outer radius. Zxx is never
                ' below Sxx.
                Beam.Sxx = Beam.Ixx / (0.5 * DpExt)
                Beam.Syy = Beam.Sxx
                Beam.Zxx = Max(Beam.Sxx, anchor.ExternalPipe.Zxx)
                Beam.Zyy = Beam.Zxx

                ' The radius of gyration is Sqrt(I/A). With zero area the earlier rT from the
                ' anchor is kept.
                If Beam.A > 0 Then Beam.rX = Sqrt(Beam.Iyy / Beam.A)
                Beam.rY = Beam.rX
                Beam.rT = Beam.rX

            ElseIf pileResults.TlossSteel(sectionIndex) > 0 Then  'the axial check is done independently so we have to recalculate the properties here. The corrosion was changed internaly in DeepEx as the corrosion was changing based on the axial forcers
                ' Without an external pipe, only SectionType 0 has its properties recomputed from
                ' the corroded D and tP. Other types exit with the anchor's uncorroded I, S and Z.
                If anchor.SectionType <> 0 Then Exit Sub
                Beam.Ixx = StrutFunctions.PipeI(Beam.D, Beam.tP, 21)
                Beam.Iyy = Beam.Ixx
                Beam.Sxx = Beam.Ixx / (0.5 * Beam.D)
                Beam.Syy = Beam.Sxx
                Beam.Zxx = StrutFunctions.PipeZ(Beam.D, Beam.tP, 21)
                Beam.Zyy = Beam.Zxx
                Beam.A = StrutFunctions.PipeA(Beam.D, Beam.tP, 21)
            End If

        End Sub
        ''' <summary>
        ''' Maps FoundationType to flags. 1 and 2 set IncreaseRadius, 3 sets the external pipe only,
        ''' and 4 sets both. 0 and any other value set neither.
        ''' </summary>
        Public Sub PassToSteelBeam(ByRef Beam As SteelBeamXml.SteelBeamSection, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef sectionIndex As Integer, ByRef FoundationType As Integer, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            Dim UseExternalPipe, IncreaseRadius As Boolean
            Select Case FoundationType
                Case 2
                    IncreaseRadius = True
                Case 1
                    IncreaseRadius = True
                Case 3
                    UseExternalPipe = True
                Case 4
                    IncreaseRadius = True
                    UseExternalPipe = True
                Case 0
            End Select

            PassToSteelBeam(Beam, anchor, sectionIndex, UseExternalPipe, IncreaseRadius, pileResults)

        End Sub

        ''' <summary>
        ''' Builds the same base section as the first overload, but the caller's flags decide
        ''' whether the external pipe and the infill area are used.
        ''' </summary>
        Public Sub PassToSteelBeam(ByRef Beam As SteelBeamXml.SteelBeamSection, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef sectionIndex As Integer, ByVal UseExternalPipe As Boolean, ByVal IncreaseRadius As Boolean, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)


            Beam.Type = 1
            Beam.D = anchor.Dp
            Beam.E = 210000

            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                Beam.E *= UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).E
            End If

            Beam.tP = anchor.Tp
            Beam.A = anchor.A

            Beam.Ixx = anchor.I
            Beam.Iyy = Beam.Ixx

            Beam.J = anchor.J

            Beam.Sxx = anchor.Sxx
            Beam.Syy = Beam.Sxx

            Beam.Zxx = anchor.Zxx
            Beam.Zyy = anchor.Zxx

            Beam.Fy = anchor.Fy
            Beam.rT = anchor.r
            Beam.rX = Beam.rT
            Beam.rY = Beam.rT

            If pileResults.TlossSteel(sectionIndex) > 0 Then
                Beam.D -= pileResults.TlossSteel(sectionIndex) / 2
                Beam.tP -= pileResults.TlossSteel(sectionIndex)
                Beam.tP = Max(Beam.tP, 0)
            End If

            Select Case anchor.SectionType
                Case 1
                    Beam.tw = Beam.D / 2
                    Beam.tf = Beam.tw
                    Beam.bf = Beam.D
                Case 3
                    Beam.tw = Beam.tP
                    Beam.tf = Beam.tP
                    Beam.bf = Beam.D
            End Select

            If UseExternalPipe Then
                Dim Aext As Double = anchor.ExternalPipe.A
                Dim DpExt As Double = anchor.ExternalPipe.Dp
                Dim tPext As Double = anchor.ExternalPipe.Tp
                Dim Iext As Double = anchor.ExternalPipe.I
                If pileResults.TlossSteel(sectionIndex) > 0 Then
                    tPext -= pileResults.TlossSteel(sectionIndex) / 2
                    tPext = Max(tPext, 0)
                    DpExt -= pileResults.TlossSteel(sectionIndex)
                    Aext = StrutFunctions.PipeA(DpExt, tPext, 21)
                    Iext = StrutFunctions.PipeI(DpExt, tPext, 21)
                    If tPext = 0 Then DpExt = Beam.D
                End If
                ' With IncreaseRadius the inner pipe, external pipe and infill are combined.
                ' Without it the section is the external pipe alone.
                If IncreaseRadius Then
                    Beam.A = anchor.A + Aext
                    If tPext > 0 Then Beam.A += (PI / 4 * (DpExt - 2 * tPext) ^ 2 - anchor.A) * anchor.Ec / Beam.E
                    Beam.Ixx = Iext + anchor.I
                Else
                    Beam.A = Aext
                    Beam.Ixx = Iext
                End If
                Beam.Iyy = Beam.Ixx
                Beam.J = Beam.Ixx + Beam.Iyy

                Beam.Sxx = Beam.Ixx / (0.5 * DpExt)
                Beam.Syy = Beam.Sxx
                Beam.Zxx = Max(Beam.Sxx, anchor.ExternalPipe.Zxx)
                Beam.Zyy = Beam.Zxx

                If Beam.A > 0 Then Beam.rX = Sqrt(Beam.Iyy / Beam.A)
                Beam.rY = Beam.rX
                Beam.rT = Beam.rX
                ' Leaving here skips the SectionType 0 area step below whenever the external pipe
                ' is used.
                Exit Sub
            ElseIf pileResults.TlossSteel(sectionIndex) > 0 Then  'the axial check is done independently so we have to recalculate the properties here. The corrosion was changed internaly in DeepEx as the corrosion was changing based on the axial forcers
                If anchor.SectionType = 0 Then
                    Beam.Ixx = StrutFunctions.PipeI(Beam.D, Beam.tP, 21)
                    Beam.Iyy = Beam.Ixx
                    Beam.Sxx = Beam.Ixx / (0.5 * Beam.D)
                    Beam.Syy = Beam.Sxx
                    Beam.Zxx = StrutFunctions.PipeZ(Beam.D, Beam.tP, 21)
                    Beam.Zyy = Beam.Zxx
                    Beam.A = StrutFunctions.PipeA(Beam.D, Beam.tP, 21)
                End If
            End If

            ' For SectionType 0 with IncreaseRadius, the area becomes the anchor area plus its
            ' bore area divided by a stored resource value. This uses the uncorroded Dp and Tp and
            ' replaces any corrosion-based area set above.
            If anchor.SectionType = 0 Then
                If IncreaseRadius Then
                    Dim Ai As Double = PI / 4 * (anchor.Dp - anchor.Tp * 2) ^ 2
                    Beam.A = anchor.A + Ai / BinaryResources.GetDouble(93)
                End If

            End If
        End Sub


        ''' <summary> Calculates the pipe geometric properties from the only known parameters of pipes i.e its external radius and thick. Perimiter is not calculated here</summary>
        Public Sub CalculatePipePropertiesFromDimensions(ByRef pipe As SteelBeamXml.SteelBeamSection, ByRef Dext As Double, ByRef Tpext As Double)


            ' Unlike the other builders, these pipe functions receive 17. Only the X-axis values
            ' are computed; the Y axis copies them.
            pipe.D = Dext
            pipe.tP = Tpext

            pipe.A = StrutFunctions.PipeA(Dext, Tpext, 17)
            pipe.Sxx = StrutFunctions.PipeSxx(Dext, Tpext, 17)
            pipe.Zxx = StrutFunctions.PipeZ(Dext, Tpext, 17)
            pipe.Ixx = StrutFunctions.PipeI(Dext, Tpext, 17)

            If pipe.A > 0 Then
                ' Zero or negative area gives rT 0 instead of a division by zero.
                pipe.rT = Sqrt(pipe.Ixx / pipe.A)
            Else
                pipe.rT = 0
            End If

            pipe.Iyy = pipe.Ixx
            pipe.Syy = pipe.Sxx
            pipe.Zyy = pipe.Zxx

            pipe.rX = pipe.rT
            pipe.rY = pipe.rT


        End Sub
        ''' <summary>
        ''' Lateral selects AxialSecondary over AxialPrimary. Only AxialForce and MomentX are
        ''' written; the caller's other fields keep their previous values.
        ''' </summary>
        Public Sub PassLoadToBeamLoad(ByRef LG As Loads.LoadGroup, ByRef PileFaceLoads As BeamLoadFunctions.BeamLoad, ByRef i As Integer, ByRef Lateral As Boolean)
            If Not Lateral Then
                PileFaceLoads.AxialForce = LG.AxialPrimary(i)
            Else
                PileFaceLoads.AxialForce = LG.AxialSecondary(i)
            End If
            PileFaceLoads.MomentX = LG.MomentResults(i)

        End Sub

        ''' <summary>
        ''' All eight load fields are scaled, including Offset and Spacing. For example, a factor of
        ''' 1.5 turns MomentX 40 into 60.
        ''' </summary>
        Public Sub MultiplyBeamLoadsByFactor(ByRef X As BeamLoadFunctions.BeamLoad, ByRef Factor As Double)
            X.MomentX = X.MomentX * Factor
            X.Offset = X.Offset * Factor
            X.MomentY = X.MomentY * Factor
            X.Spacing = X.Spacing * Factor
            X.AxialForce = X.AxialForce * Factor
            X.Torsion = X.Torsion * Factor
            X.ShearX = X.ShearX * Factor
            X.ShearY = X.ShearY * Factor
        End Sub

        ''' <summary>
        ''' Every length is set to the stage's unbraced length, floored at 279.5; for example, 150
        ''' becomes 279.5. Both effective-length factors are 1, and the member is non-sway and
        ''' unbraced.
        ''' </summary>
        Public Sub PassBeamCheckOptions(ByRef SteelDesign As SteelBeamXml.BeamCheckData, ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)

            SteelDesign.Ltotal = pileResults.Lunbraced(i)
            SteelDesign.Ltotal = Max(SteelDesign.Ltotal, 279.5)
            SteelDesign.Ly = SteelDesign.Ltotal
            SteelDesign.Lx = SteelDesign.Ltotal
            SteelDesign.Lb = SteelDesign.Ltotal
            SteelDesign.Kx = 1
            SteelDesign.Ky = 1
            SteelDesign.IsSwayFrame = False

            ' The steel code index is stored in GoverningClause. The remaining options are fixed
            ' values and do not depend on the stage.
            SteelDesign.GoverningClause = designSection.SteelCodeIndex
            SteelDesign.CheckCode = 0
            SteelDesign.IsBraced = False
            SteelDesign.AppliedLoad = 0
            SteelDesign.PhiFactor = 0
            SteelDesign.Eccentricity = 1
            SteelDesign.FlexuralCapacity = 1
            SteelDesign.ShearCapacity = 1

        End Sub
#End Region


    End Class
End Module
