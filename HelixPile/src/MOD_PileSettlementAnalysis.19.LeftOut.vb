' Computes the tip resistance of a stone-column pile by placing a plate at the pile tip, finding
' its ultimate capacity with one of several bearing methods and turning that into a design value.
' SetTipPlate_StrengthsStoneC positions and sizes the tip plate and stores it on both HRES and SP.
' It then calls CalculatePlateCapGEO_ULT, which picks the bearing method from
' HA.BearingCapEquation and can cap uplift afterwards. Back in the caller, disturbance and
' reduction factors scale the ultimate compression and tension values for stage index MyN. The
' design value is the scaled ultimate divided by the bearing factor, and each step writes its
' equation to the plate's formula builder for MyN.
Option Strict Off
Option Explicit On
Imports HelixPile.GeometryHelpers
Partial Module MOD_PileSettlementAnalysis


    'Calculations for a pile
    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Returns the design tip capacity for stage index MyN and also leaves it in QDES and
        ''' HRES.MyTipPlate.CAPGEO(MyN). PREDUCTION defaults to 1, which skips the reduction step.
        ''' </summary>
        Public Function SetTipPlate_StrengthsStoneC(ByRef P3 As CountryLookup.ProjectModel, MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef TB As Calculations.Tieback, ByRef SP As MOD_Helical.Helical_Pile, ByRef MyB As BoringHelpers.Boring, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef GammaBearing As Double, ByRef GammaShaft As Double, ByRef QDES As Double, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, Optional PREDUCTION As Double = 1) As Double
            'This code calculates the pile tip capacity or down force on plate at the tip..
            'updated june 14/2016

            Dim Blows As Double
            Dim Angle As Double
            Dim ShaftW As Double
            Dim TipW As Double
            Dim Uzmin As Double
            Dim PileX As Double
            Dim PileY As Double
            Dim PileZ As Double
            Dim Dtip As Double
            Dim GammaNEW As Double
            GammaNEW = Math.Exp(Math.PI * Math.Tan(Angle))
            SP.IncludeShaftFriction = HA.IncludeShaftFriction

            ' GammaBearing is the default divisor from ultimate to design capacity. An active soil
            ' code replaces it further down.
            GammaNEW = GammaBearing ' try pile 186
            ' QDES is ByRef, so it is cleared here and only set again at the very end.
            QDES = 0
            Dim ShaftPressureDesign As Double
            Dim TRANSLA As Double
            'y is up..
            Dim CBIRL As Double
            Dim CBIRNEW As Double
            Dim PCBIRNEW As Double
            Dim NGammaNEW As Double
            Dim TipArea As Double
            'Determine the location of the center of the pile really!!!
            Dim TANAL As Double
            TANAL = Math.Tan((SP.Angle * Math.PI) / 180)
            ' The inclination and the plan angle are converted from degrees to radians for the
            ' trigonometry below.
            Angle = (SP.Angle * Math.PI) / 180
            Dim RADANG As Double = (SP.AnglePlan * Math.PI) / 180
            'get the ground surface elev at the pilehead and then
            'determine the pilehead elevation
            PileX = SP.X - ((SP.Lfix + SP.Lfree) * Math.Cos(Angle) * Math.Cos(RADANG))
            PileZ = SP.Z - ((SP.Lfix + SP.Lfree) * Math.Sin(Angle))
            PileY = SP.Y - ((SP.Lfix + SP.Lfree) * Math.Cos(Angle) * Math.Sin(RADANG))
            HRES.MyTipPlate.X = PileX
            HRES.MyTipPlate.Z = PileZ
            HRES.MyTipPlate.Y = PileY

            'D-10-49
            HRES.MyTipPlate.D = P3.StoneColumnSections(SP.Li(SP.Li.Count - 1).NonHelicalIndex).Diameter
            ' Ah is taken before D is scaled by ConvLD, so Ah stays in the section's own units
            ' while D is converted. A section diameter of 0.6 gives Ah = 3.1416 * 0.36 / 4, about
            ' 0.283.
            HRES.MyTipPlate.Ah = Math.PI * HRES.MyTipPlate.D ^ 2 / 4
            HRES.MyTipPlate.D *= DS1.ProjectInfo.ConvLD
            ' The pile's own tip plate is created on first use and then mirrors the result plate's
            ' size and position.
            If SP.MyTipPlate Is Nothing Then SP.MyTipPlate = New MOD_Helical.HelicPlatePositioned
            SP.MyTipPlate.D = HRES.MyTipPlate.D
            SP.MyTipPlate.Ah = HRES.MyTipPlate.Ah
            SP.MyTipPlate.X = HRES.MyTipPlate.X
            SP.MyTipPlate.Z = HRES.MyTipPlate.Z
            SP.MyTipPlate.Y = HRES.MyTipPlate.Y
            HRES.MyTipPlate.Pitch = 0
            Dim NT As Integer

            'update D-10-49
            SP.PileInstallMethod = 1
            Dim SCP As Double
            Dim VQC As Double
            Dim VQS As Double
            Dim Eq19 As Double
            Dim i As Integer
            Dim Z As Double
            Dim CHECK As Double
            Dim ANGUSE As Double
            Dim INC As Double
            Dim TipSoil As EarthPressure.SoilLayer2
            Dim CBPILE As Double
            Dim VQCD As Double
            Dim ULT As Boolean
            Dim PCB As Double
            Dim xPlace As Double
            Dim zPlace As Double
            Dim yPlace As Double
            Dim MyIndex As Integer
            Dim SoilWAvg As Double
            Dim TOTALL As Double
            Dim NewZ As Double
            Dim Balowed As Double
            Dim SCPCheck As Double
            Dim Ca, CF As Double
            Dim VPSoilType As Integer
            Dim SHAFTP As Double
            Dim NewStratum As Boolean
            Dim QTIP As Double
            Dim VUPLift As Double
            Dim qs As Double
            Dim ShaftLength As Double
            Dim BETANEW As Double
            Dim PHITIP As Double
            Dim PHICS As Double
            Dim SHAFTF As Double
            Dim BETANG As Double
            Dim FS As Double
            Dim Esoil As Double
            Dim CF2 As Double
            Dim DEPTHS As Double
            Dim BEFWQ As Double
            Dim LAYERD As Double
            Dim D As Double
            Dim EFTIP As Double
            Dim CBIRounded As Double
            Dim EsChk As Double
            Dim Balowedstring As String = ""
            Dim tempDisplay As String
            Dim CPTN As Integer
            Dim CPTindex As Integer
            Dim SoilCode As Integer
            Dim SPTNLOW As Double
            Dim SPTNHIGH As Double
            Dim NGammaLow As Double
            Dim NGammahigh As Double
            Dim PilePenLow As Double
            Dim PilePenHigh As Double
            Dim CalcType As Integer
            Dim SumTHIC As Double
            Dim SumTHICLow As Double
            Dim SumTHICHigh As Double
            Dim NLow As Integer
            Dim NHigh As Integer
            Dim ThicLstLow As Double
            Dim ThicLstHigh As Double
            Dim PILELOW As Double
            Dim PILEHIGH As Double

            Dim TipHeight As Double
            Dim og As Double
            Dim FTmax As Double
            Dim PB As Double
            Dim CalcHRES As Double
            Dim Bfound As Double
            Dim QT As Double
            Dim PileIn As Integer

            If HA.IncludeTipResistance = True Then

                ' SP is passed both as the pile and as the helical pile argument. Nothing gives
                ' False for the install-effects flag, and 1 is passed as the plate option.
                HRES.MyTipPlate.CAPGEOULT(MyN) = CalculatePlateCapGEO_ULT(HRES.MyTipPlate, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, QT, HRES.MyTipPlate.MyXML(MyN), "TIP", HA, SP, Nothing, 1, P3)

                'SOIL BEARING
                If tempUserCode.IsActive6 Then
                    ' With an active soil code, the bearing divisor is the reciprocal of the
                    ' code's tip resistance factor for this pile type and the tip soil type. A
                    ' factor of 0.5 gives a divisor of 2.
                    PileIn = DS1.Return_SoilCodePileType(MyN, DS1, SP.PileInstallMethod)
                    GammaNEW = 1 / tempUserCode.Reinforcements(PileIn).Return_TipResist(HRES.MyTipPlate.MySL(MyN).SoilType, PileIn)
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("AASHTO Safety factor on bearing " & GREEK_GAMMA, "bearing", Math.Round(GammaNEW, 3), " soil " & HRES.MyTipPlate.MySL(MyN).Name)
                End If

                ' The design value is first set here from the ultimate value. It is set again after
                ' the disturbance and reduction steps below, so QDES and the returned value include
                ' them.
                HRES.MyTipPlate.CAPGEO(MyN) = HRES.MyTipPlate.CAPGEOULT(MyN) / GammaNEW
                ' This first design value is logged now and recomputed after the factor steps
                ' below.
                HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterFractionExtended("Qtip", "Comp.DES", "Q", "Comp.ULT", "", GREEK_GAMMA, "Bearing", "", Math.Round(HRES.MyTipPlate.CAPGEO(MyN), P3.GeneralInfo.RoundF), MOD_3D_Project.GeneralInfo().UnitF, Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), P3.GeneralInfo.RoundF), 0, 0, Math.Round(GammaNEW, 3))

            Else
                ' With tip resistance off, both capacities are zeroed and CAPGEO stays zero to the
                ' end. The tension capacity is still scaled by the factor steps.
                HRES.MyTipPlate.CAPGEO(MyN) = 0
                HRES.MyTipPlate.CAPGEOULT(MyN) = 0
            End If


            'Add disturbance effects to plate (tip) compressive and UPLIFT resistance
            If HA.ConsiderDisturbanceEffects = True And CodeTables.PileHandler IsNot Nothing Then

                Dim fCompr As Double = 1.0
                Dim fTens As Double = 1.0

                fCompr = CodeTables.PileHandler.Return_Installation_Distrurbance(0)
                fTens = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(0)
                ' Both factors are applied when either the compression or the tension factor is
                ' not 1.
                If Not fCompr = 1.0 Or Not fTens = 1.0 Then
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleText("Installation effects considered:")
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("M", "D.Comp", Math.Round(fCompr, 3), " disturbance factor for compression")
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("M", "D.Tension", Math.Round(fTens, 3), " disturbance factor for tension")
                    ' The unscaled values are kept so the formula line can show the before and
                    ' after compression capacity.
                    Dim COMPPLT As Double = HRES.MyTipPlate.CAPGEOULT(MyN)
                    Dim UPLTLT As Double = HRES.MyTipPlate.CAPGEOULT_TENS(MyN)
                    ' For example, fCompr = 0.9 and fTens = 1 turn an ultimate compression of 500
                    ' into 450 and leave tension unchanged. Only the compression step is written
                    ' to the formula output.
                    HRES.MyTipPlate.CAPGEOULT(MyN) *= fCompr
                    HRES.MyTipPlate.CAPGEOULT_TENS(MyN) *= fTens
                    HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterMultiply("Qtip", "Comp.ULT", Math.Round(COMPPLT, P3.GeneralInfo.RoundF), "", "M", "D.Comp", Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), P3.GeneralInfo.RoundF), P3.GeneralInfo.UnitF)
                End If
            End If


            'APPLY ANY REDUCTION FACTOR i.e. to account for the fact that the load likely needs to be spread down a bit...
            If PREDUCTION <> 1 Then

                ' The formula lines are written before the multiply, so the logged reduced value
                ' is computed here from the unreduced ultimate.
                HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("Reduction on bearing resistance applied " & GREEK_PHI, "bearing", Math.Round(PREDUCTION, 3), " (possibly group effects)")
                HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterMultiply("Qtip", "Comp.ult", GREEK_PHI, "bearing", "Qtip", "Comp.ult", Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN) * PREDUCTION, P3.GeneralInfo.RoundF), P3.GeneralInfo.UnitF)
                ' Continuing the example, PREDUCTION = 0.8 turns 450 into 360, and the tension
                ' capacity is scaled by the same factor.
                HRES.MyTipPlate.CAPGEOULT(MyN) *= PREDUCTION
                HRES.MyTipPlate.CAPGEOULT_TENS(MyN) *= PREDUCTION
            End If


            ' The design value is recomputed from the scaled ultimate so that both factor steps
            ' reach QDES. With GammaNEW = 2, an ultimate of 360 gives 180.
            If HA.IncludeTipResistance = True Then HRES.MyTipPlate.CAPGEO(MyN) = HRES.MyTipPlate.CAPGEOULT(MyN) / GammaNEW
            QDES = HRES.MyTipPlate.CAPGEO(MyN)

            SetTipPlate_StrengthsStoneC = QDES
        End Function



        ''' <summary>
        ''' Returns the ultimate plate capacity from the method chosen by HA.BearingCapEquation and
        ''' writes each step into MyXL. MyDES is passed through to the SPT, Texas Cone, DCP and CPT
        ''' methods only.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT(ByRef P As MOD_Helical.HelicPlateResults, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef SP As MOD_Helical.Helical_Pile, ByRef QT As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef MyDES As String, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HP As MOD_Helical.Helical_Pile, ByRef IncludeSuInstallEffects As Boolean, OptSetPlateCap As Integer, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' The log starts with the plate's elevation, its x position and the stage name.
            MyXL.Add_SimpleText("Plate bearing capacity calculations plate at El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo().UnitL & " , and x= " & Math.Round(P.X, 3) & MOD_3D_Project.GeneralInfo().UnitL & ", stage: " & ST.Name)

            Dim Q As Double

            Dim SPTN As Double

            Dim i As Integer
            Dim NT As Integer

            Dim j As Integer

            'Bearing equation (Terzaghi, Meyerhof, Das & Sobhan...Mayne or Coarse analysis)
            If HA.BearingCapEquation <> 2 And HA.BearingCapEquation <> 7 Then
                MyXL.Add_SimpleText("Calculate plate bearing capacity with bearing capacity equations")
                Q = CalculatePlateCapGEO_ULT_BearingEquations(P, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, QT, MyXL, HA, IncludeSuInstallEffects, OptSetPlateCap, P3)
            Else
'Earth Manual part 2 method
                If HA.BearingCapEquation = 2 Then
                    MyXL.Add_SimpleText("Calculate plate bearing capacity with simplified SPT method")
                    ' Codes 2 and 7 both read the SPT record at DS1.SPTindex.
                    Q = CalculatePlateCapGEO_ULT_SPT(P, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, P3.SptRecords(DS1.SPTindex), SptAnalysis.Analysis, QT, MyXL, MyDES, HA, P3)

'Texas Cone
                ElseIf HA.BearingCapEquation = 7 Then
                    MyXL.Add_SimpleText("Calculate plate bearing capacity with Texas DOT Cone method")
                    Q = CalculatePlateCapGEO_ULT_TexasCone(P, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, P3.SptRecords(DS1.SPTindex), SptAnalysis.Analysis, QT, MyXL, MyDES, HA, P3)
                End If

            End If


            'DCP
            If HA.BearingCapEquation = 9 Then
                ' The DCP result replaces Q only when DS1.DCP_Index points into P3.DCP_Records.
                ' Otherwise, the bearing equation result from above is returned.
                If DS1.DCP_Index >= 0 AndAlso DS1.DCP_Index <= P3.DCP_Records.Count - 1 Then
                    Q = CalculatePlateCapGEO_ULT_DCP(P, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, P3.DCP_Records(DS1.DCP_Index), SptAnalysis.Analysis, QT, MyXL, MyDES, HA, P3)
                End If
            End If


            'New CPT Method (work in ULS, if reduce this by 0.75 no need to go to 0.5 ......work in SLS)
            If HA.BearingCapEquation = 3 Then
                ' The CPT method receives the bearing equation Q and QT as inputs, along with the
                ' plate's soil modulus for stage MyN, and its result becomes Q.
                Q = CalculatePlateCapGEO_ULT_CPT(P, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, P3.CptRecords(DS1.CPTIndex), QT, MyXL, MyDES, Q, QT, P.Esoil(MyN), HP, HA, P3)
            End If

            If HA.UseMaximumUpliftQultAsPercentageOfSVE = True Then
                ' The uplift cap works on plate P and does not touch the local Q, so the returned
                ' compression capacity is unaffected by it.
                LimitTensionToPercentOfVerticalEffectiveStress(P, MyN, HA, MyXL)
            End If



            Return Q
        End Function

    End Class

End Module
