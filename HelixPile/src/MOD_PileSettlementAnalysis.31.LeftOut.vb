' Turns helical-pile anchor data and per-stage results into the steel-beam sections, beam loads
' and check options that the structural check routines use, and writes capacities and stress
' ratios back into the result records. The PassToSteelBeam overloads copy an anchor's nominal pipe
' properties, take off the stage's steel thickness loss, and can combine an outer pipe and
' transformed concrete. PassLoadToBeamLoad, MultiplyBeamLoadsByFactor and PassBeamCheckOptions
' prepare the load and check inputs for those routines. CheckStressPointForConcreteSection runs an
' x check and a swapped y check for one stress point and raises the stage's governing ratio, while
' CheckMechanicalStrength can only lower the stage's structural capacities. MyN selects the stage
' entry in the RES arrays these methods read and write, and AxialCapacityUltStructuralCodes
' chooses a steel, timber or concrete route by section type.
Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        ' The codes these routines name by their old modules: SteelBeamSection.Type 1 the pipe
        ' (RescaleSteelPipe) and 4 the square hollow box (sType.SHS) a concrete fill stands in;
        ' unit system 1 the English one (feet, ksi); ConcreteSection.Type 0 the rectangle.
        Private NotInheritable Class MOD_SteelBeams
            Public Enum SteelBeamType
                PIPE_SECTION = 1
                CONCRETE_BOX_SECTION = 4
            End Enum
        End Class
        Private NotInheritable Class MOD_Materials
            Public Enum UnitSystem
                English = 1
            End Enum
        End Class
        ''' <summary>
        ''' The single member is passed to the ConcreteSection constructor before the instance is
        ''' replaced by the one the section object returns.
        ''' </summary>
        Private Enum ConcreteTypes
            CONCRETE_SECTION_RECTANGULAR = 0
        End Enum


        ''' <summary>
        ''' Checks one stress point iSTRP of stage MyN on a concrete section. The x load goes
        ''' through DSEC.GetChecks, and a copy with axes swapped goes through DSECYY, or through
        ''' DSEC for sparse Type 4 sections. The method fills the point's moment, axial and shear
        ''' capacities and its two ratios, then folds them into RES.StressCheckSTR(MyN).
        ''' </summary>
        Public Sub CheckStressPointForConcreteSection(ByRef MyN As Integer, ByRef BML As BeamLoadFunctions.BeamLoad, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef iSTRP As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef csec As SectionModule.ConcreteSection, ByRef DSEC As SectionAnalysis.SectionState, ByRef DSECYY As SectionAnalysis.SectionState, ByRef MPLwithoutConcrete As Double, ByRef MPLwithConc As Double, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            ' LF stays 1, so nothing is scaled, unless the stage uses the wall safety factor.
            Dim LF As Double = 1
            Dim CC() As SlabDesign.ConcreteCheckResults
            Dim CCYY() As SlabDesign.ConcreteCheckResults
            Dim BML2() As BeamLoadFunctions.BeamLoad
            Dim BMLYY() As BeamLoadFunctions.BeamLoad
            Dim OptMomentaxis As Boolean
            Dim Myxml2 As FormulaFormatting.FractionBuilder
            Dim ΜΗ_ΥΠΟΛΟΓΙΖΟΜΕΝΟΙ_ΠΕΔΙΛΟΙ As Boolean

            If DS.Stages(MyN).UseWallFS Then
                LF = DS.Stages(MyN).FS_STR_Wall
                MyXL.Add_SimpleEqual("Safety factor LF", "user", Math.Round(LF, 3), " since using concrete design code)")
            End If
            ReDim CC(0)
            ReDim CCYY(0)
            ReDim BML2(0)
            ReDim BMLYY(0)
            BML2(0) = BML
            ' The design shear in each direction is the larger magnitude of the top and bottom
            ' shears; for example, VTOP_XX -12 and VBOT_XX 8 give 12.
            BML2(0).ShearX = Math.Max(Math.Abs(STRP.PYpileRES(iSTRP).VTOP_XX), Math.Abs(STRP.PYpileRES(iSTRP).VBOT_XX))
            BML2(0).ShearY = Math.Max(Math.Abs(STRP.PYpileRES(iSTRP).VTOP_YY), Math.Abs(STRP.PYpileRES(iSTRP).VBOT_YY))
            ' Only MomentX is rounded, to RoundM digits, before the x check; MomentY goes in as it
            ' stands.
            BML2(0).MomentX = Math.Round(BML2(0).MomentX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
            CC = DSEC.GetChecks(BML2, LF)

            ' The y load is the x load with moments and shears exchanged. This lets the same
            ' GetChecks routine, which works about x, also judge the other axis.
            BMLYY(0) = BML2(0)
            GeometryHelpers.SwapValues(BMLYY(0).MomentX, BMLYY(0).MomentY)
            GeometryHelpers.SwapValues(BMLYY(0).ShearX, BMLYY(0).ShearY)
            BMLYY(0).MomentX = Math.Round(BMLYY(0).MomentX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
            BMLYY(0).MomentY = Math.Round(BMLYY(0).MomentY, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
            ' After the swap, ShearX holds the original y shear. Only this swapped load has an
            ' exact zero replaced; BML2 keeps its value.
            If BMLYY(0).ShearX = 0 Then BMLYY(0).ShearX = 0.001
            ' For a Type 4 section with no slices and at most one rebar, the y check runs on DSEC
            ' itself instead of DSECYY.
            If csec.Type = 4 Then
                If DSEC.Slices.Count = 0 And DSEC.Rebars Is Nothing Then
                    OptMomentaxis = True
                ElseIf DSEC.Slices.Count = 0 Then
                    If DSEC.Rebars Is Nothing Then
                        OptMomentaxis = True
                    ElseIf DSEC.Rebars.Count <= 1 Then
                        OptMomentaxis = True
                    End If
                End If
            End If
            If OptMomentaxis Then
                CCYY = DSEC.GetChecks(BMLYY, LF)
            Else
                CCYY = DSECYY.GetChecks(BMLYY, LF)
            End If

            ' Each moment capacity is the magnitude of the smaller of the two returned quantities.
            ' The axial capacity is taken from the x check only.
            STRP.PYpileRES(iSTRP).McapXX = Math.Abs(Math.Min(CC(0).SlendernessRatio, CC(0).Eccentricity))
            STRP.PYpileRES(iSTRP).McapYY = Math.Abs(Math.Min(CCYY(0).SlendernessRatio, CCYY(0).Eccentricity))
            STRP.PYpileRES(iSTRP).Pcap = Math.Abs(CC(0).Pcap)

            ' A fresh builder receives the shear-capacity output, so those steps stay out of the
            ' MyXL report. The capacity is computed from the x load BML2(0).
            Myxml2 = New FormulaFormatting.FractionBuilder
            'Πρεπει να είναι MPLwithCONC νομιζω για να βγαινουν τα TLoss.
            STRP.PYpileRES(iSTRP).VcapXX = CalcShearCapConcreteSection(csec, ConcreteCodes(DS.ConcCodeIndex), BML2(0), Myxml2, True, DS.ProjectInfo, False, MPLwithoutConcrete, MPLwithConc, False, ΜΗ_ΥΠΟΛΟΓΙΖΟΜΕΝΟΙ_ΠΕΔΙΛΟΙ)
            'Δεν έχει νόημα να χρησιμοποιείται ο ανωτέρω υπολογισμός γιατί αγνοείται ότι κάθε φορά η διατομή εχει φθορές!
            STRP.PYpileRES(iSTRP).VcapXX *= 1 / LF

            ' At this point VcapXX has already been divided by LF; for example, 50 with LF 2 gives
            ' 25. All six top, bottom, x and y shear capacities then share that one value.
            STRP.PYpileRES(iSTRP).VcapBOT = STRP.PYpileRES(iSTRP).VcapXX
            STRP.PYpileRES(iSTRP).VcapYY = STRP.PYpileRES(iSTRP).VcapXX
            STRP.PYpileRES(iSTRP).VcapBOTYY = STRP.PYpileRES(iSTRP).VcapYY
            STRP.PYpileRES(iSTRP).VcapTOP = STRP.PYpileRES(iSTRP).VcapBOT
            STRP.PYpileRES(iSTRP).VcapTOPYY = STRP.PYpileRES(iSTRP).VcapBOTYY

            ' The shear ratio is demand over capacity; for example, 30 against 60 gives 0.5. A
            ' zero capacity gives the sentinel 100 instead of a division by zero.
            If STRP.PYpileRES(iSTRP).VcapXX <> 0 Then
                STRP.PYpileRES(iSTRP).StressCheckV = Math.Abs(BML2(0).ShearX) / STRP.PYpileRES(iSTRP).VcapXX
            Else
                STRP.PYpileRES(iSTRP).StressCheckV = 100
            End If
            ' Because VcapYY equals VcapXX, this branch takes the same zero case as the x branch
            ' and keeps the larger of the two ratios.
            If STRP.PYpileRES(iSTRP).VcapYY <> 0 Then
                STRP.PYpileRES(iSTRP).StressCheckV = Math.Max(STRP.PYpileRES(iSTRP).StressCheckV, Math.Abs(BML2(0).ShearY) / STRP.PYpileRES(iSTRP).VcapYY)
            Else
                STRP.PYpileRES(iSTRP).StressCheckV = 100
            End If

            ' BMLYY(0).MomentX holds the original y moment. With both moments near zero, the
            ' larger ratio governs; with no y moment, the x ratio governs. Otherwise the two are
            ' combined as a root sum of squares but never below the y ratio; for example, 0.6 and
            ' 0.8 give 1.0.
            If Math.Round(BML2(0).MomentX, 1) = 0 And Math.Round(BMLYY(0).MomentX, 0) = 0 Then
                STRP.PYpileRES(iSTRP).StressCheck = Math.Max(CC(0).StressCheck, CCYY(0).StressCheck)
            ElseIf Math.Round(BMLYY(0).MomentX, 1) = 0 Then
                STRP.PYpileRES(iSTRP).StressCheck = CC(0).StressCheck
            Else
                STRP.PYpileRES(iSTRP).StressCheck = Math.Sqrt(CC(0).StressCheck ^ 2 + CCYY(0).StressCheck ^ 2)
                STRP.PYpileRES(iSTRP).StressCheck = Math.Max(STRP.PYpileRES(iSTRP).StressCheck, CCYY(0).StressCheck)
            End If

            ' These lines only raise the stage value, so repeated calls with the same MyN build up
            ' the worst ratio over all stress points checked.
            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CC(0).StressCheck)
            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CC(0).StressCheckV)
            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CCYY(0).StressCheck)
            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), CCYY(0).StressCheckV)


            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), STRP.PYpileRES(iSTRP).StressCheck)
            RES.StressCheckSTR(MyN) = Math.Max(RES.StressCheckSTR(MyN), STRP.PYpileRES(iSTRP).StressCheckV)
        End Sub

        ''' <summary>
        ''' Zeros the top and bottom shears and moments in both directions for every entry of the
        ''' point's lateral results. Any exception, such as from a PYpileRES array that is Nothing,
        ''' is swallowed, and the entries reached before it stay zeroed.
        ''' </summary>
        Public Sub ResetLatStressPointResults(ByRef STRP As MOD_HelicalPileResults.StressPoint)
            Try
                For i As Integer = 0 To STRP.PYpileRES.GetUpperBound(0)
                    STRP.PYpileRES(i).VTOP_XX = 0
                    STRP.PYpileRES(i).VTOP_YY = 0
                    STRP.PYpileRES(i).MTOP_XX = 0
                    STRP.PYpileRES(i).MTOP_YY = 0

                    STRP.PYpileRES(i).VBOT_XX = 0
                    STRP.PYpileRES(i).VBOT_YY = 0
                    STRP.PYpileRES(i).MBOT_XX = 0
                    STRP.PYpileRES(i).MBOT_YY = 0
                Next
            Catch ex As Exception

            End Try

        End Sub

        Public Sub PassToSteelBeam(ByRef B As SteelBeamXml.SteelBeamSection, ByRef H As MOD_Helical.Helical_Anchor, ByRef MyN As Integer, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef SP As MOD_Helical.Helical_Pile)
            ' Fills B with the anchor's nominal pipe properties, taking the y values as equal to x
            ' for the round section. Stage MyN's steel loss then trims diameter and wall. An outer
            ' pipe is combined only when the anchor has one and SP.Lexternal is positive.
            B.Type = MOD_SteelBeams.SteelBeamType.PIPE_SECTION
            B.D = H.Dp
            ' The modulus is given in the English unit system. For other systems it is rescaled by
            ' the ratio of the first conversion entry to the entry for the active system.
            B.E = 29000
            If MOD_3D_Project.GeneralInfo().UnitSystem > MOD_Materials.UnitSystem.English Then
                B.E *= UnitConvert(0).E / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).E
            End If

            B.tP = H.Tp
            B.A = H.A
            B.Ixx = H.I
            B.Iyy = B.Ixx
            B.J = H.J
            B.Sxx = H.Sxx
            B.Syy = B.Sxx
            B.Zxx = H.Zxx
            B.Zyy = H.Zxx
            B.Fy = H.Fy
            B.rT = H.r
            B.rX = B.rT
            B.rY = B.rT

            If RES.TlossSteel(MyN) > 0 Then
                B.D -= (RES.TlossSteel(MyN) / 2)
                B.tP -= (RES.TlossSteel(MyN))
                'Το αναπτυσσόμενο ακτινικα πάχος
                B.tP = Math.Max(B.tP, 0)
            End If

            ' Types 1 and 2 need web and flange values. Type 1 uses half the reduced diameter as
            ' the thickness, and type 2 uses the reduced wall; both use the reduced diameter as
            ' the width.
            Select Case H.SectionType
                'Δεν έχει νόημα να κάνω προσθήκη ενός δακτυλίου'
                Case 0
                    'TYPE = ΣΩΛΗΝΑΣ ος ΔΑΚΤΥΛΙΟΣ
                Case 1
                    'TYPE = SSLIP
                    B.tw = B.D / 2
                    B.tf = B.tw
                    B.bf = B.D
                Case 2
                    'TYPE = HP
                    B.tw = B.tP
                    B.tf = B.tP
                    B.bf = B.D
            End Select

            'Είναι θέμα του εάν θα λάβουμε υπ'όψην την διατομή της περικοχής σκυροδέματος ή όχι,
            'και αν η διατομη έχει εσωτερικο πάχος μεγαλύτερο του 0.
            'Χωρική ή αξονική αναλυση'
            If H.HasExternalPipe And SP.Lexternal > 0 Then
                ' The outer pipe's properties start nominal and are recomputed from its reduced
                ' diameter and wall only when there is a steel loss.
                Dim A2 = H.ExternalPipe.A
                Dim D2 = H.ExternalPipe.Dp
                Dim t2 = H.ExternalPipe.Tp
                Dim I2 = H.ExternalPipe.I
                If RES.TlossSteel(MyN) > 0 Then
                    t2 -= (RES.TlossSteel(MyN) / 2)
                    t2 = Math.Max(t2, 0)
                    D2 -= RES.TlossSteel(MyN)
                    A2 = StrutFunctions.PipeA(D2, t2, 10)
                    I2 = StrutFunctions.PipeI(D2, t2, 10)
                    If t2 = 0 Then D2 = B.D 'Για να μην πάρει αρνητικό άπειρο.
                End If
                ' The area adds the core and outer steel. When the outer wall remains, it also
                ' adds the concrete between them, taken as the interior area of the outer pipe
                ' minus H.A and transformed by Ec/E.
                B.A = H.A + A2
                If t2 > 0 Then
                    ' Example: an outer pipe of 10 with wall 0.5 leaves a 9 interior of about
                    ' 63.62. Minus a core area of 5 gives 58.62, and times Ec/E of 3600/29000 this
                    ' adds about 7.28.
                    B.A += ((Math.PI / 4 * (D2 - 2 * t2) ^ 2 - H.A) * H.Ec / B.E)
                End If

                ' Only steel stiffness is summed here, outer plus core; the concrete adds area but
                ' no inertia.
                B.Ixx = I2 + H.I
                B.Iyy = B.Ixx
                ' With Iyy equal to Ixx, J is 2·Ixx; for example, Ixx 100 gives 200.
                B.J = B.Ixx + B.Iyy
                ' The elastic modulus divides the combined inertia by half the outer diameter, so
                ' Ixx 200 with D2 10 gives 40. When the outer wall is gone, D2 has been reset to
                ' the core diameter.
                B.Sxx = B.Ixx / (D2 * 1 / 2)
                B.Syy = B.Sxx
                ' The plastic modulus is the larger of the combined elastic modulus and the outer
                ' pipe's nominal plastic modulus.
                B.Zxx = Math.Max(B.Sxx, H.ExternalPipe.Zxx)
                B.Zyy = B.Zxx
                ' The radius of gyration is sqrt(I/A); for example, 200 over 8 gives 5. With no
                ' positive area, rX keeps the anchor's r, and rY and rT follow it.
                If B.A > 0 Then
                    B.rX = Math.Sqrt(B.Iyy / B.A)
                End If
                B.rY = B.rX
                B.rT = B.rX
            Else 'Αξονική με ένα ΙΔΙΟΜΟΡΦΟ τύπο.
                If RES.TlossSteel(MyN) > 0 Then
                    Select Case H.SectionType
                        'Δεν έχει νόημα να κάνω προσθήκη ενός δακτυλίου'
                        Case 0
                            'TYPE = ΣΩΛΗΝΑΣ ος ΔΑΚΤΥΛΙΟΣ 
                        Case 1
                            'TYPE = SS
                            Exit Sub 'Δεκτος η μέθοδος να είναι τυχαία και όχι αξονική (πάρα πολύ χρονοβόρο ΑΛΛΙΩΣ 
                        Case 2
                            'TYPE = HP
                            Exit Sub 'Δεκτος η μέθοδος να είναι τυχαία και όχι αξονική (πάρα πολύ χρονοβόρο ΑΛΛΙΩΣ 
                        Case Else
                            Exit Sub
                    End Select
                    ' J and the radii of gyration are not recomputed here and keep the anchor's
                    ' nominal values.
                    B.Ixx = StrutFunctions.PipeI(B.D, B.tP, 10)
                    B.Iyy = B.Ixx
                    B.Sxx = B.Ixx / (B.D * 1 / 2)
                    B.Syy = B.Sxx
                    B.Zxx = StrutFunctions.PipeZ(B.D, B.tP, 10)
                    B.Zyy = B.Zxx
                    B.A = StrutFunctions.PipeA(B.D, B.tP, 10)
                End If

            End If

        End Sub
        ''' <summary>
        ''' Maps a section code to the two flags of the overload below: 1 and 2 count the concrete,
        ''' 3 adds the outer pipe without it, and 4 does both. Code 0 and unknown codes set neither
        ''' flag. The Lexternal test of the first overload does not apply on this path.
        ''' </summary>
        Public Sub PassToSteelBeam(ByRef B As SteelBeamXml.SteelBeamSection, ByRef H As MOD_Helical.Helical_Anchor, ByRef MyN As Integer, ByRef SEC_TYP As Integer, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            Dim OptHasExternalPipe As Boolean
            Dim OptConsiderInternalConcrete As Boolean
            Select Case SEC_TYP
                Case 2
                    OptConsiderInternalConcrete = True
                Case 1
                    OptConsiderInternalConcrete = True
                Case 3
                    OptHasExternalPipe = True
                Case 4
                    OptConsiderInternalConcrete = True
                    OptHasExternalPipe = True
                Case 0
            End Select
            PassToSteelBeam(B, H, MyN, OptHasExternalPipe, OptConsiderInternalConcrete, RES)
        End Sub


        ''' <summary>
        ''' Builds the same base section as the first overload, but the caller's flags decide
        ''' whether the outer pipe and the concrete are included.
        ''' </summary>
        Public Sub PassToSteelBeam(ByRef B As SteelBeamXml.SteelBeamSection, ByRef H As MOD_Helical.Helical_Anchor, ByRef MyN As Integer, ByVal OptHasExternalPipe As Boolean, ByVal OptConsiderConcrete As Boolean, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            'Αυτή η επιλογή είναι καθαρα για τον έλεγχο αξονικών φορτίσεων και όχι γενικά!
            'Τα ακροφύσια δεν χρειάζεται να περαστούν εδώ! Θα περαστούν μέσα.

            B.Type = MOD_SteelBeams.SteelBeamType.PIPE_SECTION
            ' Shared modulus rule: the English unit system value, rescaled by the same conversion
            ' ratio for other systems.
            B.D = H.Dp
            B.E = 29000
            If MOD_3D_Project.GeneralInfo().UnitSystem > MOD_Materials.UnitSystem.English Then
                B.E *= UnitConvert(0).E / UnitConvert(MOD_3D_Project.GeneralInfo().UnitSystem - 1).E
            End If

            B.tP = H.Tp
            B.A = H.A
            B.Ixx = H.I
            B.Iyy = B.Ixx
            B.J = H.J
            B.Sxx = H.Sxx
            B.Syy = B.Sxx
            B.Zxx = H.Zxx
            B.Zyy = H.Zxx
            B.Fy = H.Fy
            B.rT = H.r
            B.rX = B.rT
            B.rY = B.rT

            ' Same reduction as the first overload: half the loss off the diameter and the whole
            ' loss off the wall, which cannot go below zero.
            If RES.TlossSteel(MyN) > 0 Then
                B.D -= (RES.TlossSteel(MyN) / 2)
                B.tP -= (RES.TlossSteel(MyN))
                'Το αναπτυσσόμενο ακτινικα πάχος
                B.tP = Math.Max(B.tP, 0)
            End If

            Select Case H.SectionType
                'Δεν έχει νόημα να κάνω προσθήκη ενός δακτυλίου'
                Case 0
                    'TYPE = ΣΩΛΗΝΑΣ ος ΔΑΚΤΥΛΙΟΣ
                Case 1
                    'TYPE = SSLIP
                    B.tw = B.D / 2
                    B.tf = B.tw
                    B.bf = B.D
                Case 2
                    'TYPE = HP
                    B.tw = B.tP
                    B.tf = B.tP
                    B.bf = B.D
            End Select

            'Είναι θέμα του εάν θα λάβουμε υπ'όψην την διατομή της περικοχής σκυροδέματος ή όχι,
            'και αν η διατομη έχει εσωτερικο πάχος μεγαλύτερο του 0.
            'Χωρική ή αξονική αναλυση'
            If OptHasExternalPipe Then
                ' Outer pipe properties start nominal and are rebuilt from the reduced dimensions
                ' when there is a loss; the wall is held at zero or more.
                Dim A2 = H.ExternalPipe.A
                Dim D2 = H.ExternalPipe.Dp
                Dim t2 = H.ExternalPipe.Tp
                Dim I2 = H.ExternalPipe.I
                If RES.TlossSteel(MyN) > 0 Then
                    t2 -= (RES.TlossSteel(MyN) / 2)
                    t2 = Math.Max(t2, 0)
                    D2 -= RES.TlossSteel(MyN)
                    A2 = StrutFunctions.PipeA(D2, t2, 10)
                    I2 = StrutFunctions.PipeI(D2, t2, 10)
                    If t2 = 0 Then D2 = B.D 'Για να μην πάρει αρνητικό άπειρο.
                End If
                ' With concrete, the core steel and the transformed interior concrete join the
                ' outer pipe's area, and the core inertia is added. Without concrete, only the
                ' outer pipe's area and inertia count.
                If OptConsiderConcrete Then
                    B.A = H.A + A2
                    If t2 > 0 Then B.A += ((Math.PI / 4 * (D2 - 2 * t2) ^ 2 - H.A) * H.Ec / B.E)
                    B.Ixx = I2 + H.I
                Else
                    B.A = A2 'χωρίς Concrete 
                    B.Ixx = I2
                End If
                B.Iyy = B.Ixx
                B.J = B.Ixx + B.Iyy
                B.Sxx = B.Ixx / (D2 * 1 / 2)
                B.Syy = B.Sxx
                B.Zxx = Math.Max(B.Sxx, H.ExternalPipe.Zxx)
                B.Zyy = B.Zxx
                If B.A > 0 Then
                    B.rX = Math.Sqrt(B.Iyy / B.A)
                End If
                B.rY = B.rX
                B.rT = B.rX
                ' Leaving here means the rod and tendon adjustment below applies only to sections
                ' without an outer pipe.
                Exit Sub
            Else 'Αξονική με ένα ΙΔΙΟΜΟΡΦΟ τύπο.
                ' Same rule as the first overload: only type 0 with loss is recomputed, and other
                ' types return with nominal properties.
                If RES.TlossSteel(MyN) > 0 Then
                    Select Case H.SectionType
                        'Δεν έχει νόημα να κάνω προσθήκη ενός δακτυλίου'
                        Case 0
                            'TYPE = ΣΩΛΗΝΑΣ ος ΔΑΚΤΥΛΙΟΣ 
                        Case 1
                            'TYPE = SS
                            Exit Sub 'Δεκτος η μέθοδος να είναι τυχαία και όχι αξονική (πάρα πολύ χρονοβόρο ΑΛΛΙΩΣ 
                        Case 2
                            'TYPE = HP
                            Exit Sub 'Δεκτος η μέθοδος να είναι τυχαία και όχι αξονική (πάρα πολύ χρονοβόρο ΑΛΛΙΩΣ 
                        Case Else
                            Exit Sub
                    End Select
                    B.Ixx = StrutFunctions.PipeI(B.D, B.tP, 10)
                    B.Iyy = B.Ixx
                    B.Sxx = B.Ixx / (B.D * 1 / 2)
                    B.Syy = B.Sxx
                    B.Zxx = StrutFunctions.PipeZ(B.D, B.tP, 10)
                    B.Zyy = B.Zxx
                    B.A = StrutFunctions.PipeA(B.D, B.tP, 10)
                End If

            End If
            ' This is reached only without an outer pipe and for type 0. When concrete is counted,
            ' it replaces the area with H.A plus one eighth of the nominal interior area. Example:
            ' Dp 4 and Tp 0.5 give a 3 bore of about 7.07, which adds about 0.88.
            If H.SectionType = 0 Then 'ANCHOR TIE BACK RODS / TENDONS
                'H egeiro tha thewreitai pws einai olokllhros.
                If OptConsiderConcrete Then
                    Dim csec = Math.PI / 4 * (H.Dp - H.Tp * 2) ^ 2
                    B.A = H.A + csec / 8
                End If
            End If
        End Sub

        'Sub for creating new beam cross sectional properties from a specific pipe dimensions
        Public Sub CalculatePipePropertiesFromDimensions(ByRef B As SteelBeamXml.SteelBeamSection, ByRef Dp As Double, ByRef Tp As Double)

            B.D = Dp
            B.tP = Tp
            B.A = PipeA(Dp, Tp, 6)
            B.Sxx = PipeSxx(Dp, Tp, 6)
            B.Zxx = PipeZ(Dp, Tp, 6)
            B.Ixx = PipeI(Dp, Tp, 6)
            ' The radius of gyration falls back to 0 for zero or negative area instead of taking
            ' sqrt of a division by zero.
            If B.A > 0 Then
                B.rT = Math.Sqrt(B.Ixx / B.A)
            Else
                B.rT = 0
            End If
            B.Iyy = B.Ixx
            B.Syy = B.Sxx
            B.Zyy = B.Zxx

            B.rX = B.rT
            B.rY = B.rT

        End Sub

        'δημιουργει ενα loading beam και να το περαστει στην buckling ROUTINE.
        Public Sub PassLoadToBeamLoad(ByRef L1 As Loads.LoadGroup, ByRef L2 As BeamLoadFunctions.BeamLoad, ByRef MyN As Integer, ByRef OptTension As Boolean)
            ' Compression takes the primary axial force and tension the secondary one, both for
            ' stage MyN. Fields of L2 other than axial force and MomentX keep their previous
            ' values.
            If OptTension = False Then
                L2.AxialForce = L1.AxialPrimary(MyN)  'ΔΕΝ ΜΠΑΙΝΕΙ ΚΑΝΟΥΜΕΝΗ ΘΕΤΙΚΗ - 
            Else
                L2.AxialForce = L1.AxialSecondary(MyN)
            End If

            L2.MomentX = L1.MomentResults(MyN)
        End Sub

        ''' <summary>
        ''' Scales every load field in place by F, including Offset and Spacing. F itself is not
        ''' changed.
        ''' </summary>
        Public Sub MultiplyBeamLoadsByFactor(ByRef L1 As BeamLoadFunctions.BeamLoad, ByRef F As Double)
            L1.MomentX *= F
            L1.Offset *= F
            L1.MomentY *= F
            L1.Spacing *= F
            L1.AxialForce *= F
            L1.Torsion *= F
            L1.ShearX *= F
            L1.ShearY *= F
        End Sub

        Public Sub PassBeamCheckOptions(ByRef BM_Check As SteelBeamXml.BeamCheckData, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)

            ' The unbraced length for stage MyN is used for all three buckling lengths and Lb,
            ' with a floor of 0.01; for example, 0 becomes 0.01. Effective length factors, Cb and
            ' Cm are fixed at 1, and self weight is excluded.
            BM_Check.Ltotal = RES.Lunbraced(MyN)
            BM_Check.Ltotal = Math.Max(BM_Check.Ltotal, 0.01)
            BM_Check.Ly = BM_Check.Ltotal
            BM_Check.Lx = BM_Check.Ltotal
            BM_Check.Lb = BM_Check.Ltotal
            BM_Check.Kx = 1
            BM_Check.Ky = 1
            BM_Check.IncludeWeight = False
            BM_Check.SteelCode = DS.SteelCodeIndex
            BM_Check.SteelIndex = 0
            BM_Check.UseAngleA = False
            BM_Check.AnA = 0
            BM_Check.AnB = 0
            BM_Check.Cb = 1
            BM_Check.CmX = 1
            BM_Check.CmY = 1
        End Sub

        ''' <summary>
        ''' Applies only when the stage force is not zero or more (negative, or NaN since such
        ''' comparisons are false) and the anchor has a mechanical connection.
        ''' </summary>
        Public Sub CheckMechanicalStrength(ByRef SP As MOD_Helical.Helical_Pile, ByRef HA As MOD_Helical.Helical_Anchor, ByRef MyN As Integer,
                                           ByRef DS As SummaryTableBuilder.DesignSection, ByRef SC As SteelCodes.SteelCode,
                                           ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef RES As MOD_HelicalPileResults.HelicalPileResults, ByRef HAA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            'Calculae mechanical connection strength with safety factor 
            If Not (RES.Fx(MyN) >= 0) AndAlso HA.HasMechanicalConnection Then
                Dim TcapS As Double
                Dim TcapqF As Double
                Dim rTL As Double
                MyXL.Add_SimpleText("Pile has a mechanical connection (bolts etc) for tension.")
                TcapqF = HA.QyMechanical
                MyXL.Add_SimpleEqual("Nominal mechanical capacity P","mech", Math.Round(TcapqF,MOD_3D_Project.Project3D.GeneralInfo.RoundF) ,MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                rTL = SC.Yield
                ' The design factor comes from the analysis settings and is capped at 1 after it
                ' is reported. The report therefore shows the uncapped value.
                rTL= HAA.MyTB.AllSTR
                MyXL.Add_SimpleEqual("Design stress factor "&GeometryHelpers.GREEK_ALPHA,"des", Math.Round(rTL,3) ," defined at helical section.")
                rTL = Math.Min(rTL, 1)
                ' Example: a factor of 0.5 on a nominal 40 gives 20. If the allowable structural
                ' capacity was 25, the connection controls and the allowable becomes 20.
                TcapS = rTL * HA.QyMechanical
                MyXL.Add_TwoParameterMultiply("Design mechanical capacity P","CAP.MECH.DES", GeometryHelpers.GREEK_ALPHA,"des","P","mech" ,Math.Round(TcapS,MOD_3D_Project.Project3D.GeneralInfo.RoundF) ,MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                If  TcapS < RES.PallSTR(MyN)
                    MyXL.Add_SimpleText("Structural pile capacity controlled from mechanical strength.")
                    MyXL.Add_SimpleEqual("P","DES.STR", Math.Round(TcapS,MOD_3D_Project.Project3D.GeneralInfo.RoundF) ,MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                Else
                    MyXL.Add_SimpleText("Mechanical strength does not control structural pile capacity.")
                End If
                ' Both capacities only go down: the allowable is compared with the design value
                ' and the ultimate with the nominal one.
                RES.PallSTR(MyN)= Math.Min(RES.PallSTR(MyN), TcapS)
                RES.PultSTR(MyN)= Math.Min(RES.PultSTR(MyN), TcapqF)
            End If
        End Sub


        ''' <summary>
        ''' Returns the axial structural capacity for the section object NH. NH is late bound, so
        ''' its members are resolved at run time. SectionType 3 takes the steel route, 4 the timber
        ''' route, and any other value the concrete-code routine.
        ''' </summary>
        Public Function AxialCapacityUltStructuralCodes(ByRef SP As MOD_Helical.Helical_Pile, ByRef NH As Object, ByRef LoadType As Integer, ByRef C As ConcreteCodeDefaults.ConcreteCode, ByRef S As SteelCodes.SteelCode, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef TD As MOD_TimberDesign.TimberDesignCode, ByRef OptUseFS As Boolean, ByRef FS As Double, Optional isnonprismatic As Boolean = False, Optional previoussectionid As Integer = 0, Optional percentage As Single = 0) As Double

            Dim Pst As Double
            Dim ST As SteelBeamXml.SteelBeamSection
            Dim CS As SectionModule.ConcreteSection
            Dim Atot As Double, Ac As Double, Fcd As Double, Fyd As Double
            Dim BML As BeamLoadFunctions.BeamLoad
            Dim BMC As SteelBeamXml.BeamCheckData

            If NH.SectionType = 3 Then 'STEEL
                ST = NH.getSteelSection()
                ' Steel capacity is area × Fy × S.Thickness × ConvFY; for example, 2 × 36 × 0.9 ×
                ' 1 gives 64.8.
                Pst = ST.A * ST.Fy * S.Thickness * MyI.ConvFY
                ' A Type 4 box section with concrete, under a load type of zero or more, adds the
                ' external and internal concrete areas at the design concrete strength, converted
                ' by the same factor.
                If ST.Type = MOD_SteelBeams.SteelBeamType.CONCRETE_BOX_SECTION And LoadType >= 0 Then
                    CS = New SectionModule.ConcreteSection(ConcreteTypes.CONCRETE_SECTION_RECTANGULAR)
                    CS = NH.getConcreteSection()
                    If CS.SteelSecHasConc Then
                        Dim Ad As Double = CS.SteelSection_ExternalConcreteArea()
                        Ac = CS.SteelSection_InternalConcreteArea()
                        Atot = Ad + Ac
                        C.ReturnDesignFyFc(CS.ConcreteStrength, Fcd, CS.SteelYieldStrength, Fyd, False, 6, False)
                        Pst += (Atot * Fcd) * MyI.ConvFY
                    End If
                End If
                ' The safety factor divides the capacity only for a non-service steel code; for
                ' example, 64.8 with FS 2 gives 32.4.
                If OptUseFS = True Then
                    If S.IsService = False Then Pst *= (1 / FS)
                End If
            ElseIf NH.SectionType = 4 Then 'TIMBER
                Dim fa, fb As Single
                Dim TimberID As Integer
                Dim min_pit As Single
                Dim analyzer As MOD_TimberDesign.TimberPileSTRdesign
                ' The timber analyzer takes the section dimension and the bearing area, which
                ' depend on whether the tip is plugged, at the given percentage and section. It
                ' writes its allowable into BMC.Pa.
                fa = NH.getD(percentage, previoussectionid, isnonprismatic)
                fb = NH.getAbearing(SP.PileTipIsPlugged(), percentage, previoussectionid, isnonprismatic)
                TimberID = NH.TimberId
                min_pit = 0
                analyzer = New MOD_TimberDesign.TimberPileSTRdesign()
                analyzer.Analyze(fa, fb, min_pit, BML, BMC, MyI, ModMain.Timber(TimberID), TD, fa, 0, min_pit, True, False, False, 0, 0)
                Pst = BMC.Pa
                If OptUseFS = True Then
                    If TD.IsService = False Then Pst *= (1 / FS)
                End If
            Else 'ALL other structural pile capacities based on "Concrete Codes"
                'Now calculate the structural pile capacity using an STR LF bsaed on its section.
                Dim CS2 As New SectionModule.ConcreteSection(ConcreteTypes.CONCRETE_SECTION_RECTANGULAR)
                ' Here FS is applied whenever OptUseFS is set, with no service-code test as in the
                ' steel and timber routes.
                CS2 = NH.getConcreteSection()
                Pst = AxialCapacityUltCSECWithPileSTRcode(SP, LoadType, C, S, MyI, CS2)
                If OptUseFS = True Then Pst *= (1 / FS)
            End If

            Return Pst
        End Function




    End Class

End Module
