' Checks the structural capacity of pile sections at stress points along a pile, and prepares
' plastic moment values for non-helical composite sections. For each point, the calculator reads
' the stage's primary axial load to pick compression or tension. It builds a beam load from the
' larger of the top and bottom moments and shears, and can scale that load by a stage factor. It
' then either runs a steel beam check that stores capacities in the point's result record, or
' hands off to a concrete section check when the anchor has an external RC casing and the section
' type is 5 or 6. SetMPlsForNonHelicalSections fills the shared MPLwithConc and MPLwithoutConcrete
' arrays, and the all-points routine passes them to each per-point call, so they hold computed
' values only after that method has run.
Imports HelixPile.MOD_GRPD_Design_Codes
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MODprojectInfo
Imports HelixPile.MOD_XmlResults
Imports HelixPile.MOD_Loads
Imports HelixPile.MOD_LoadGroup
Imports HelixPile.MOD_Sections
Imports System.Math
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_SteelBeamCalculator
Imports HelixPile.MOD_SteelBeams
Imports HelixPile.MOD_GeneralCalc
Imports HelixPile.MOD_Results
Imports HelixPile.MOD_Concrete
Imports HelixPile.MOD_SteelCodes
Imports HelixPile.MOD_ConcreteCode
Imports HelixPile.MOD_Beam_Shapes_and_Properties
Imports HelixPile.MOD_ConcreteSections
Imports HelixPile.ModMain
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_Helical
Imports HelixPile.ConcretePileCalc
Imports HelixPile.MOD_RCsolver_Calculations

Partial Module MOD_PileSettlementAnalysis


    Partial Public Class PileAnalysisCalculator


        ''' <summary>
        ''' Checks one stress point iSTRP for stage MyN, writing capacities and the stress ratio
        ''' into STRP.PYpileRES(iSTRP) and raising RES.StressCheckSTR(MyN) when this point governs;
        ''' MyXL collects the printed calculation text.
        ''' </summary>
        Public Sub CalculateStructuralCapacityWithCodesStressPoint(ByRef MyN As Integer, ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef H() As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder,
                                                       ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef iSTRP As Integer, ByRef MyAxLoads As LoadGroup,
                                                       ByRef RES As HelicalPileResults)
            Dim MYL As BeamLoad
            Dim MYBC As SteelBeamXml.BeamCheckData
            Dim MySteelSECT As SteelBeamXml.SteelBeamSection
            Dim LFactor As Double



            MyXL.Add_SimpleText("Structural calculations at El." & Round(STRP.Z(iSTRP), 3) & " point " & iSTRP)

            ' The steel section is built from the anchor at SP.Index and this point's section type
            ' before any loads are set, so every later check uses this point's section.
            PassToSteelBeam(MySteelSECT, H(SP.Index), MyN, STRP.PYpileRES(iSTRP).SECTION_TYPE, RES)

            ' Only a positive AxialPrimary counts as compression; zero and negative values take
            ' the tension branch, where the printed force is negated to show as a positive
            ' tension.
            If MyAxLoads.AxialPrimary(MyN) > 0 Then
                MyXL.Add_SimpleText("Pile is in compression for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "comp", Round(MyAxLoads.AxialPrimary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                PassLoadToBeamLoad(MyAxLoads, MYL, MyN, False)

                ' Each design moment and shear is the larger magnitude of the element's top and
                ' bottom values; e.g. MTOP_XX = -40 and MBOT_XX = 25 give MomentX = 40.
                MYL.MomentX = Max(Abs(STRP.PYpileRES(iSTRP).MTOP_XX), Abs(Abs(STRP.PYpileRES(iSTRP).MBOT_XX)))
                MYL.MomentY = Max(Abs(STRP.PYpileRES(iSTRP).MTOP_YY), Abs(STRP.PYpileRES(iSTRP).MBOT_YY))
                MYL.ShearX = Max(Abs(STRP.PYpileRES(iSTRP).VTOP_XX), Abs(STRP.PYpileRES(iSTRP).VBOT_XX))
                MYL.ShearY = Max(Abs(STRP.PYpileRES(iSTRP).VTOP_YY), Abs(STRP.PYpileRES(iSTRP).VBOT_YY))
            Else
                MyXL.Add_SimpleText("Pile is in tension for stage " & MyN)
                MyXL.Add_SimpleEqual("F", "tension", Round(-MyAxLoads.AxialPrimary(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                PassLoadToBeamLoad(MyAxLoads, MYL, MyN, True)

                MYL.MomentX = Max(Abs(STRP.PYpileRES(iSTRP).MTOP_XX), Abs(Abs(STRP.PYpileRES(iSTRP).MBOT_XX)))
                MYL.MomentY = Max(Abs(STRP.PYpileRES(iSTRP).MTOP_YY), Abs(STRP.PYpileRES(iSTRP).MBOT_YY))
                MYL.ShearX = Max(Abs(STRP.PYpileRES(iSTRP).VTOP_XX), Abs(STRP.PYpileRES(iSTRP).VBOT_XX))
                MYL.ShearY = Max(Abs(STRP.PYpileRES(iSTRP).VTOP_YY), Abs(STRP.PYpileRES(iSTRP).VBOT_YY))
            End If

            ' LFactor stays 1 unless the steel code record is enabled and the stage uses the wall
            ' factor.
            LFactor = 1.0
            If SteelCodes.CodeRecords(DS.SteelCodeIndex).IsEnabled And DS.Stages(MyN).UseWallFS Then
                LFactor = DS.Stages(MyN).FS_STR_Wall
                MultiplyBeamLoadsByFactor(MYL, LFactor)
                MyXL.Add_SimpleEqual("Multiply loads by load factor LF", "user", Round(LFactor, 3), " since design code is LRFD")
            End If

            PassBeamCheckOptions(MYBC, MyN, DS, RES)

            ' With an external pipe and the main-shaft unbraced option, the unbraced lengths
            ' shrink to 0.01 so buckling barely reduces capacity here; lco is set only for section
            ' types 0, 1 and 2, so other types keep their lengths.
            If H(SP.Index).HasExternalPipe And SP.UnbracedMainShaftDoNotUse Then
                Dim lco As Boolean
                Select Case STRP.PYpileRES(iSTRP).SECTION_TYPE
                    Case 0
                        lco = True
                    Case 1 'rectangular
                        lco = True
                    Case 2 'rebar
                        lco = True
                End Select
                If lco = True Then
                    MYBC.Lb = 0.01
                    MYBC.Ltotal = 0.01
                    MYBC.Lx = 0.01
                    MYBC.Ly = 0.01
                    MyXL.Add_SimpleText("User preferences set to consider unbraced-buckling length only on section with external casing:")
                    MyXL.Add_SimpleEqual("Unbraced length on main shaft without external casing L", "b.main", Round(0.01, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitL & " set as a small value.")
                End If
            End If


            ' True selects the steel beam path; it becomes False only for an anchor with external
            ' RC and section type 5 or 6, which go to the concrete check instead.
            Dim IsAlreadyDone As Boolean = True

            If H(SP.Index).HasExternalRC = True AndAlso (STRP.PYpileRES(iSTRP).SECTION_TYPE = 5 Or STRP.PYpileRES(iSTRP).SECTION_TYPE = 6) Then
                IsAlreadyDone = False
            End If

            If IsAlreadyDone Then
                Dim myxmlres As New FormulaFormatting.FractionBuilder
                Dim MsCalc As New SteelDesignChecks.BeamChecker
                Dim CombName As String = Nothing

                ' The combination analysis runs first; oldstrc then saves the ratio it left in
                ' MYBC, because Mall_SteelBeam also works on MYBC and the larger of both ratios is
                ' kept.
                MsCalc.Analyze_SteelBeamComb(MySteelSECT, MYL, MYBC, CombName, SteelCodes.CodeRecords(DS.SteelCodeIndex), DS.ProjectInfo.UnitSystem, 0, False, MyXL, DS.ProjectInfo)

                Dim oldstrc As Double = MYBC.StressCheck

                STRP.PYpileRES(iSTRP).McapXX = MsCalc.Mall_SteelBeam(MySteelSECT, SteelCodes.CodeRecords(DS.SteelCodeIndex), MYBC, MYL.AxialForce, DS.ProjectInfo.UnitSystem, MYL.MomentX, MYL.MomentY, False, 0,
                                                      MyXL, MYL.ShearX, DS.ProjectInfo)

                ' For helical piles the YY capacity copies the XX value before it is stored.
                If SP.IsHelical() Then MYBC.MaY = MYBC.MaX 'If screw pile then Y axis is same with x for buckling reasons
                STRP.PYpileRES(iSTRP).McapYY = MYBC.MaY

                STRP.PYpileRES(iSTRP).Pcap = MYBC.Pa
                STRP.PYpileRES(iSTRP).VcapBOT = MYBC.VcapXX
                STRP.PYpileRES(iSTRP).VcapTOP = MYBC.VcapXX 'at this time top is the same as bot as V is constant in elements
                STRP.PYpileRES(iSTRP).VcapBOTYY = MYBC.VcapYY
                STRP.PYpileRES(iSTRP).VcapTOPYY = MYBC.VcapYY 'for YY

                'reduce capacity as load factor is divided
                If LFactor <> 1 Then
                    ' Loads were multiplied by LFactor, so capacities are divided by it to express
                    ' them on the unfactored load scale; e.g. LFactor = 1.5 turns McapXX = 300
                    ' into 200. Top shear capacities are recopied from the scaled bottom values.
                    STRP.PYpileRES(iSTRP).McapXX *= 1 / LFactor
                    STRP.PYpileRES(iSTRP).McapYY *= 1 / LFactor
                    STRP.PYpileRES(iSTRP).Pcap *= 1 / LFactor
                    STRP.PYpileRES(iSTRP).VcapBOT *= 1 / LFactor
                    STRP.PYpileRES(iSTRP).VcapTOP = STRP.PYpileRES(iSTRP).VcapBOT
                    STRP.PYpileRES(iSTRP).VcapBOTYY *= 1 / LFactor
                    STRP.PYpileRES(iSTRP).VcapTOPYY = STRP.PYpileRES(iSTRP).VcapBOTYY
                End If

                ' Both the point ratio and the stage-wide RES.StressCheckSTR(MyN) keep the
                ' maximum, so each call can only raise them and the governing point over all calls
                ' remains.
                STRP.PYpileRES(iSTRP).StressCheck = Max(MYBC.StressCheck, oldstrc)

                RES.StressCheckSTR(MyN) = Max(Max(RES.StressCheckSTR(MyN), MYBC.StressCheck), oldstrc)
            Else


                ' For RC-cased sections, the helper receives the anchor's RC data and both its XX
                ' and YY detailed sections.
                Dim StrcCheckWithConcXY As Double = 0.0
                Dim StrcCheckWithConcYY As Double = 0.0
                CheckStressPointForConcreteSection(MyN, MYL, STRP, iSTRP, DS, MyXL, H(SP.Index).RC, H(SP.Index).DetailedSection,
                                                   H(SP.Index).DetailedSectionYY, StrcCheckWithConcXY, StrcCheckWithConcYY, RES)
            End If

        End Sub


        ''' <summary>
        ''' Loops over every point index of STRP.X, giving each point a fresh FractionBuilder in
        ''' MyXML1, which must already be sized to at least STRP.X's upper bound; the
        ''' mobilized-axial choice comes from HA.UseMobAxialForSTRcheckAxial.
        ''' </summary>
        Public Sub CalculateStructuralCapacityWithCodesStressPointNH_AllPTS(ByRef MyN As Integer, ByRef SP As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection, ByRef H() As Helical_Anchor, ByRef MyXML1() As FormulaFormatting.FractionBuilder,
                                       ByRef STRP As MOD_HelicalPileResults.StressPoint, ByVal UseMobilizedAxialB As Boolean, ByRef RES As HelicalPileResults, ByRef MyAxLoads As LoadGroup, ByRef HA As Helical_Analysis_Settings)

            For PTSi As Integer = 0 To STRP.X.GetUpperBound(0) 'along the pile
                MyXML1(PTSi) = New FormulaFormatting.FractionBuilder
                CalculateStructuralCapacityWithCodesStressPointNH(MyN, SP, DS, H, MyXML1(PTSi), STRP, PTSi, HA.UseMobAxialForSTRcheckAxial, RES, MyAxLoads, False, MPLwithConc, MPLwithoutConcrete)
            Next PTSi

        End Sub



        ''' <summary>
        ''' Sizes both plastic moment arrays to one entry per non-helical section so index i matches
        ''' the section list; with no sections NN is -1, the arrays are empty and the loop is
        ''' skipped.
        ''' </summary>
        Public Sub SetMPlsForNonHelicalSections(ByRef DS As SummaryTableBuilder.DesignSection)

            Dim NN As Integer = ModMain.NonHelicalSections.Count - 1
            ReDim MPLwithConc(NN)
            ReDim MPLwithoutConcrete(NN)


            Dim myCalc As ShearDesign.ShearCalculator = New ShearDesign.ShearCalculator
            Dim ConcCode As ConcreteCode = MOD_Concrete.ConcreteCodes(DS.ConcCodeIndex)


            ' ACI codes map to calculator code 2; EC2 and all other codes map to 0.
            Dim iCodeRC As Integer
            If ConcCode.IsACI Then
                iCodeRC = 2
            ElseIf ConcCode.IsEC2 Then
                iCodeRC = 0
            Else
                iCodeRC = 0
            End If
            myCalc.Code_Selected = iCodeRC
            ' One material factor from GFRP_DesignCode, with both flags True, is used for every
            ' section.
            Dim mySteelFR1 As Double = GFRP_DesignCode.Return_PHI_MAT(True, True)

            For i As Integer = 0 To NN


                ' Section types 3 and 4, and sections without steel beams, are skipped, so their
                ' array entries keep their default values.
                If ModMain.NonHelicalSections(i).SectionType <> 3 AndAlso ModMain.NonHelicalSections(i).SectionType <> 4 Then

                    Dim ConcrSec As New ConcreteSection(0)

                    ' The placeholder ConcreteSection(0) is replaced at once by the section's own
                    ' concrete section.
                    ConcrSec = ModMain.NonHelicalSections(i).getConcreteSection
                    If ConcrSec.HasSteelBeams Then

                        ' Reinforcement layer areas are set before the plastic moments are
                        ' computed from them.
                        ConcrSec.SetReinforcementLayerAreas()
                        Dim myxmlsec As New FormulaFormatting.FractionBuilder
                        Dim NOLFS As New BeamLoad

                        ' Results are written directly into MPLwithConc(i) and
                        ' MPLwithoutConcrete(i); myxmlsec and NOLFS serve only as local arguments
                        ' for this call.
                        myCalc.CompositeSectionSetMplMpls(ConcrSec, ConcCode, myxmlsec, NOLFS, False, False, 0, False, DS.ProjectInfo, False,
                                                          MPLwithConc(i), MPLwithoutConcrete(i), mySteelFR1,
                                                          ModMain.RebarSteel, ModMain.Concrete, CountryLookup.Project3D)

                    End If
                End If


            Next


        End Sub

    End Class

End Module
