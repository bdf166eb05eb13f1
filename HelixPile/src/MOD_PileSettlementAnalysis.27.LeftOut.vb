' Builds the axial load–displacement (P-y) spring curves of a pile's shaft segments and its plates
' or tip, in compression and in tension, and stores them in the HelicalPileResults arrays for load
' step MyN. SetPileAxialPYspringsForOpenSees is the entry point. It first writes section types and
' surface angles onto the step's stress points. For helical piles it then builds shaft springs and
' a curve per plate. Otherwise it uses the NH variants, which cover the shaft and the tip plate
' only. Each plate curve is built by SetPlatePYresponse: compression and/or tension curves come
' from SetPYresponse_Plate, are scaled by an active factor, and are merged into one signed curve.
' Displacements are converted to project units only after every curve is built.
Imports HelixPile.MOD_Capacity_FH
Imports HelixPile.MOD_Deep_Foundation_Analysis_Results
Imports HelixPile.MOD_Helical
Imports HelixPile.MOD_PileFins

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ' Helical_Pile.PileInstallMethod codes of the grouted and concreted installs the O'Neill-Reese
        ' side curve serves: the drilled pile (1) and the augered CFA pile (5), as
        ' GetPileTypeDescription names them.
        Private NotInheritable Class MOD_Structure
            ''' <summary>
            ''' The curve selectors compare the pile's install code with these three members using
            ''' Or, so any other install code keeps the default spring approach.
            ''' </summary>
            Public Enum PileInstallationMethods As Integer
                Drilled_Grout = PileInstallMethodType.Drilled
                Auger_Grout = PileInstallType.Augered_grout
                Auger_Concrete = PileInstallMethodType.Cast_in_place_pile_using_hollow_stem_auger
            End Enum
        End Class
        ''' <summary>
        ''' Builds the tension shaft springs for step MyN, one per gap between consecutive stress
        ''' points. When the cylinder method governs tension, each spring is also flagged by whether
        ''' it lies inside the plate span.
        ''' </summary>
        Public Sub SetPYshaftSpringsTension(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef nDIV As Integer, ByRef OptConvertUnits As Boolean, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults, OptExamineFins As Boolean)

            Dim PreviousPlateTraverseDist As Double = -1

            ' True when the cylinder-method ultimate tension is below the sum-of-plates ultimate
            ' tension. SetActiveFactorsForPYplateResponse uses the same test to keep only the
            ' highest-index plate active in tension.
            Dim UseShaftJexception As Boolean
            If HRES.FXcylinderMethod_Tension_ULT(MyN) < HRES.FXindividualPlateTension_ULT(MyN) Then
                UseShaftJexception = True
            End If

            ' Stays Nothing when fins are not examined, the anchor has no fins, or the tag is not
            ' found (index below 0). SetPYshaftSpring then receives Nothing.
            Dim MyFinConfig As PileFinModule.PileFinConfiguration = Nothing
            If OptExamineFins Then
                If H.HasFins Then
                    Dim Findex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                    If Findex >= 0 Then
                        MyFinConfig = MOD_3D_Project.Project3D.PileFinConfigs(Findex)
                    End If
                End If
            End If

            If UseShaftJexception Then
                Dim jTip As Integer = HP.MyPlates.GetUpperBound(0)

                ' Reference end point, reached by stepping the full length Lfree + Lfix back from
                ' the pile's X,Z along its angle, given in degrees.
                Dim PlateZ_min As Double = HP.Z - (HP.Lfree + HP.Lfix) * Math.Sin(HP.Angle * Math.PI / 180)
                Dim PlateX_min As Double = HP.X - (HP.Lfree + HP.Lfix) * Math.Cos(HP.Angle * Math.PI / 180)
                ' Straight-line distance from that end point to the highest-index plate. Stress
                ' points no farther than this lie within the plate span.
                Dim deltaPivot As Double = Math.Sqrt((HP.MyPlates(jTip).X - PlateX_min) ^ 2 + (HP.MyPlates(jTip).Z - PlateZ_min) ^ 2)

                ' Spring j spans stress points j-1 and j. Element 0 of AxialSpringTension is never
                ' built here, but it is still unit-converted below. The same
                ' PreviousPlateTraverseDist variable is passed to every call, starting at -1.
                For j As Integer = 1 To HRES.StressPoints(MyN).AxialSpringTension.GetUpperBound(0)

                    Dim Zsp As Double = Math.Sqrt((HRES.StressPoints(MyN).X(j - 1) - PlateX_min) ^ 2 + (HRES.StressPoints(MyN).Z(j - 1) - PlateZ_min) ^ 2)

                    Dim Exception As Boolean = True

                    ' A stress point exactly at deltaPivot keeps the exception flag. Only points
                    ' strictly beyond it clear the flag.
                    If Zsp > deltaPivot Then
                        Exception = False
                    End If

                    Call SetPYshaftSpring(MyN, j - 1, j, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpringTension(j), False, Exception, PreviousPlateTraverseDist, HP, HA, HRES, MyFinConfig)

                Next
            Else
                For j As Integer = 1 To HRES.StressPoints(MyN).AxialSpringTension.GetUpperBound(0)
                    Call SetPYshaftSpring(MyN, j - 1, j, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpringTension(j), False, False, PreviousPlateTraverseDist, HP, HA, HRES, MyFinConfig)
                Next
            End If

            ' Conversion multiplies y again on every call, so it must run only once per curve.
            If OptConvertUnits Then
                For j As Integer = 0 To HRES.StressPoints(MyN).AxialSpringTension.GetUpperBound(0)
                    Call PYresponseModifyYunit(HRES.StressPoints(MyN).AxialSpringTension(j), DS1.ProjectInfo)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Version of SetPYshaftSpringsTension without the cylinder-method exception or fin lookup.
        ''' Each spring j is built from stress points j-1 and j by SetPYshaftSpringNH.
        ''' </summary>
        Public Sub SetPYshaftSpringsTensionNH(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef nDIV As Integer, ByRef OptConvertUnits As Boolean, ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults)

            Dim PreviousPlateTraverseDist As Double = -1
            For j As Integer = 1 To HRES.StressPoints(MyN).AxialSpringTension.GetUpperBound(0)
                Call SetPYshaftSpringNH(MyN, j - 1, j, H, DS1, nDIV, HRES.StressPoints(MyN).AxialSpringTension(j), False, False, PreviousPlateTraverseDist, HP, HA, HRES)
            Next

            If OptConvertUnits Then
                For j As Integer = 0 To HRES.StressPoints(MyN).AxialSpringTension.GetUpperBound(0)
                    Call PYresponseModifyYunit(HRES.StressPoints(MyN).AxialSpringTension(j), DS1.ProjectInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Scales every displacement by ConvDX and leaves loads unchanged. A curve with no y array
        ''' is skipped. The scaling is not idempotent: calling it twice multiplies by ConvDX twice.
        ''' </summary>
        Public Sub PYresponseModifyYunit(ByRef PY As PYresponse, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            If PY.y Is Nothing Then
                Exit Sub

            Else

                For j As Integer = 0 To PY.y.GetUpperBound(0)
                    PY.y(j) *= MyI.ConvDX

                Next

            End If

        End Sub
        ''' <summary>
        ''' Fills a shaft-friction curve whose P array is already sized and loaded. Every point
        ''' except the last gets its displacement from VerticalSoilSpringSettlement. The curve needs
        ''' at least two points, because the last point reads the one before it.
        ''' </summary>
        Private Sub SetPYresponse_ShaftFriction(ByRef PY As PYresponse, ByRef G As Double, ByRef PER As Double, ByRef DS As Double, ByRef mPlastic As Double, ByRef MyPult As Double, ByRef Ls As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Dplate As Double, ByRef MyEXP As Double, ByRef ratJ As Double, ByRef SpringType As Integer)

            Dim PYnumber As Integer = PY.P.GetUpperBound(0)
            For k As Integer = 0 To PYnumber - 1

                PY.y(k) = VerticalSoilSpringSettlement(PER, PY.P(k), DS, MyPult, G, Ls, MyI, ratJ, MyEXP, SpringType)

            Next

            ' Final plastic point. Example: previous y 0.02, mPlastic 3, Dplate 0.3 gives
            ' max(0.06, 0.075) = 0.075, reached at the full MyPult.
            PY.y(PYnumber) = Math.Max(PY.y(PYnumber - 1) * mPlastic, Dplate * 0.25)
            PY.P(PYnumber) = MyPult

        End Sub
        ''' <summary>
        ''' Chooses between the generic friction curve and the O'Neill-Reese side curve, then builds
        ''' the curve into PY.
        ''' </summary>
        Private Sub SetPYresponse_ShaftFriction(ByRef PY As PYresponse, ByRef G As Double, ByRef PER As Double, ByRef DS As Double, ByRef mPlastic As Double, ByRef MyPult As Double, ByRef Ls As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Dplate As Double, ByRef MyEXP As Double, ByRef ratJ As Double, ByRef SpringType As Integer, ByRef UseSoftening As Boolean, ByRef SL As EarthPressure.SoilLayer2, ByRef DpileDX As Double, ByRef HA As Helical_Analysis_Settings, ByRef HP As Helical_Pile)
            Dim SpringApproach As Integer = 0
            ' Approach 1 is used only when the O'Neill-Reese method is chosen, the install method
            ' is one of the three grouted or concreted types, and the layer is not silt. Every
            ' other combination, including any other curve method, uses approach 0.
            Select Case HA.SettlementAnalysisCurves
                Case MODsettlementAnalysis.SettlementShapeCurveMethods.PySpringApproach
                Case MODsettlementAnalysis.SettlementShapeCurveMethods.OneilReese
                    If HP.PileInstallMethod = MOD_Structure.PileInstallationMethods.Drilled_Grout Or HP.PileInstallMethod = MOD_Structure.PileInstallationMethods.Auger_Grout Or HP.PileInstallMethod = MOD_Structure.PileInstallationMethods.Auger_Concrete Then
                        'PY  - American Clay
                        If SL.SoilType = MODsoils.SoilType.Silt Then
                            SpringApproach = 0
                        Else
                            SpringApproach = 1
                        End If

                    Else
                        SpringApproach = 0

                    End If

            End Select

            Select Case SpringApproach
                Case 0
                    Call SetPYresponse_ShaftFriction(PY, G, PER, DS, mPlastic, MyPult, Ls, MyI, Dplate, MyEXP, ratJ, SpringType)
                    If UseSoftening Then
                        ' Layer softening inputs are stored as percentages, hence the division by
                        ' 100. Softening applies only to approach 0; the O'Neill-Reese side curve
                        ' is never softened.
                        Call AdjustPYresponseSoftening(PY, MyPult, SL.RatioResidualReduce / 100, SL.ePeak / 100, SL.eResidual / 100, DpileDX, 10)
                    End If
                Case 1

                    Call MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS.OneilReeseSetPYsideCurve(PY, MyPult, DpileDX, SL, MOD_3D_Project.Project3D.GeneralInfo)

            End Select
        End Sub
        ''' <summary>
        ''' Two-point curve with near-zero stiffness. Point 0 stays at the origin because ReDim
        ''' zeroes both arrays. Example: PER 1.0 puts point 1 at y 0.5 with P 1e-12.
        ''' </summary>
        Public Sub SetPYresponzeZeroSpring(ByRef PY As PYresponse, ByRef PER As Double)
            ReDim PY.P(1)
            ReDim PY.y(1)
            PY.y(1) = PER / 2
            PY.P(1) = 1.0E-12
        End Sub
        ''' <summary>
        ''' Entry point for one load step iST. It prepares the stress points, then builds shaft and
        ''' plate springs in compression and tension, with helical and non-helical piles handled
        ''' separately. Results are written into HRES.
        ''' </summary>
        Public Sub SetPileAxialPYspringsForOpenSees(ByRef iST As Integer,
                                               ByRef MyLD As Loads.LoadGroup,
                                               ByRef DS1 As SummaryTableBuilder.DesignSection,
                                               ByRef HP As Helical_Pile,
                                               ByRef HA As Helical_Analysis_Settings,
                                               ByRef HRES As HelicalPileResults,
                                               OptExamineFINS As Boolean)

            ' Plastic multiplier used to extend the last elastic displacement of each plate curve.
            Dim mPlastic As Double = 3
            Dim OptCheckMax As Boolean


            Dim DirectionLateral As Integer = 1
            Dim OptH As Boolean = False

            Dim DirectionAxial As Integer = 1

            If MyLD.AxialSecondary(iST) < 0 Then
                DirectionAxial = -1
                DirectionLateral = -1
            End If

            Dim ConvertUnits As Boolean = True

            ' Section types and surface angles are written onto the step's stress points before
            ' any spring routine receives HRES.StressPoints(iST). The sign of the primary
            ' horizontal load selects the angle side.
            Call PassSectionTypeToStressPoints(HRES.StressPoints(iST), iST, ModMain.HelicalAnchors(HP.Index), HP)

            Dim isMaxNegative As Boolean = False
            If MyLD.HorizontalXPrimary(iST) < 0 Then isMaxNegative = True
            Call SetStressPointSurfaceAngles(HRES.StressPoints(iST), iST, DS1, isMaxNegative, HP)


            Dim nDIV As Integer = 10
            Dim OptCheckMaxPlate As Boolean = False
            ' Helical piles get per-plate curves with disturbance and active factors. Non-helical
            ' piles get only a tip-plate curve.
            If HP.IsHelical Then

                'Set Axial
                DirectionAxial = 1
                Call SetPYshaftSprings(iST, ModMain.HelicalAnchors(HP.Index), DS1, nDIV, OptCheckMaxPlate, OptH, DirectionAxial, HP, HA, HRES, OptExamineFINS)

                'Set Tension
                Call SetPYshaftSpringsTension(iST, ModMain.HelicalAnchors(HP.Index), DS1, nDIV, OptCheckMaxPlate, HP, HA, HRES, OptExamineFINS)
                DirectionLateral = 1
                ' Arguments are positional. OptCheckMaxPlate fills OptConvertUnits,
                ' DirectionLateral (1) fills OptSpringResponseType (1 means compression only), and
                ' ConvertUnits fills OptConsiderOCRB.
                Call SetPlatePYresponses(iST, HA, OptCheckMaxPlate, mPlastic, OptCheckMax, DirectionLateral, ConvertUnits, HP, HRES)

                'TENSION
                Call SetPlatePYresponsesTension(iST, HA, OptCheckMaxPlate, mPlastic, OptCheckMax, OptCheckMaxPlate, 0, HP, HRES)

            Else

                'Set Axial
                DirectionAxial = 1
                ' Shaft springs use the NH routines, which take no fin configuration.
                Call SetPYshaftSpringsNH(iST, ModMain.HelicalAnchors(HP.Index), DS1, nDIV, OptCheckMaxPlate, OptH, DirectionAxial, HP, HA, HRES)

                'Set Tension

                Call SetPYshaftSpringsTensionNH(iST, ModMain.HelicalAnchors(HP.Index), DS1, nDIV, OptCheckMaxPlate, HP, HA, HRES)

                DirectionLateral = 1
                ' Same positional mapping as the helical call. DirectionLateral sets the response
                ' type, and ConvertUnits lands in OptConsiderOCR.
                Call SetPlatePYresponsesNH(iST, HA, OptCheckMaxPlate, mPlastic, OptCheckMax, DirectionLateral, ConvertUnits, HRES, HP)

                'TENSION
                Call SetPlatePYresponsesTensionNH(iST, HA, OptCheckMaxPlate, mPlastic, OptCheckMax, HRES, HP)
            End If
        End Sub
        ''' <summary>
        ''' Builds the tip-plate curve only. The four literals are, in order, the installation
        ''' compression and tension factors and the active compression and tension factors.
        ''' </summary>
        Public Sub SetPlatePYresponsesNH(ByRef MyN As Integer, ByRef HS As Helical_Analysis_Settings, ByRef OptConvertUnits As Boolean, ByRef mPlastic As Double, ByRef OptCheckMax As Boolean, ByRef OptSpringResponseType As Integer, ByRef OptConsiderOCR As Boolean, ByRef HRES As HelicalPileResults, ByRef HP As Helical_Pile)

            Call SetPlatePYresponse(MyN, HRES.MyTipPlate.MyPY(MyN), HRES.MyTipPlate, HS, 1.0, 1.0, 1.0, 0, mPlastic, OptCheckMax, OptSpringResponseType, OptConsiderOCR, HP)

            If OptConvertUnits Then
                Call PYresponseModifyYunit(HRES.MyTipPlate.MyPY(MyN), MOD_3D_Project.Project3D.GeneralInfo)
            End If

        End Sub
        ''' <summary>
        ''' Builds the tip curve and then one compression curve per plate. Each plate's soil
        ''' stiffness is reduced for installation disturbance, and its loads are scaled by an active
        ''' factor.
        ''' </summary>
        Public Sub SetPlatePYresponses(ByRef MyN As Integer, ByRef HS As Helical_Analysis_Settings, ByRef OptConvertUnits As Boolean, ByRef mPlastic As Double, ByRef OptCheckMax As Boolean, ByRef OptSpringResponseType As Integer, ByRef OptConsiderOCRB As Boolean, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults)

            Call SetPlatePYresponse(MyN, HRES.MyTipPlate.MyPY(MyN), HRES.MyTipPlate, HS, 1.0, 1.0, 1.0, 0, mPlastic, OptCheckMax, OptSpringResponseType, OptConsiderOCRB, HP)

            Dim MactCOMP As Double, MactTEN As Double, MinstCOMP As Double, MinstTEN As Double

            For j As Integer = 0 To HP.MyPlates.GetUpperBound(0)
                MinstCOMP = 1
                MinstTEN = 1
                MactCOMP = 1
                MactTEN = 1
                ' When disturbance is off, every plate keeps factors of 1. Otherwise the code
                ' tables supply a per-plate-index factor for compression and another for tension.
                If HS.ConsiderDisturbanceEffects Then
                    MinstCOMP = CodeTables.PileHandler.Return_Installation_Distrurbance(j)
                    MinstTEN = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(j)
                End If

                ' May set the active factor to 0, which collapses that plate's loads while leaving
                ' its displacements in place.
                Call SetActiveFactorsForPYplateResponse(MyN, j, MactCOMP, MactTEN, HP, HRES)

                Dim OptConsidrOCR As Boolean
                ' The past-pressure (OCR) adjustment is applied only to plate 0.
                If j = 0 Then
                    OptConsidrOCR = OptConsiderOCRB
                Else
                    OptConsidrOCR = False
                End If

                Call SetPlatePYresponse(MyN, HRES.MyPlates(j).MyPY(MyN), HRES.MyPlates(j), HS, MinstCOMP, MinstTEN, MactCOMP, MactTEN, mPlastic, OptCheckMax, OptSpringResponseType, OptConsidrOCR, HP)

            Next


            ' Tip and plate curves are converted together, after all of them have been built.
            If OptConvertUnits Then
                Call PYresponseModifyYunit(HRES.MyTipPlate.MyPY(MyN), MOD_3D_Project.Project3D.GeneralInfo)
                For j As Integer = 0 To HP.MyPlates.GetUpperBound(0)
                    Call PYresponseModifyYunit(HRES.MyPlates(j).MyPY(MyN), MOD_3D_Project.Project3D.GeneralInfo)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Builds the tip-plate tension curve only. OptType -1 selects the tension-only branch in
        ''' SetPlatePYresponse.
        ''' </summary>
        Public Sub SetPlatePYresponsesTensionNH(ByRef MyN As Integer, ByRef HS As Helical_Analysis_Settings, ByRef OptConvertUnits As Boolean, ByRef mPlastic As Double, ByRef OptCheckMax As Boolean, ByRef HRES As HelicalPileResults, ByRef HP As Helical_Pile)

            Call SetPlatePYresponse(MyN, HRES.MyTipPlate.MyPYtension(MyN), HRES.MyTipPlate, HS, 1.0, 1.0, 1.0, 0, mPlastic, OptCheckMax, -1, False, HP)

            If OptConvertUnits Then
                Call PYresponseModifyYunit(HRES.MyTipPlate.MyPYtension(MyN), MOD_3D_Project.Project3D.GeneralInfo)
            End If

        End Sub
        ''' <summary>
        ''' Tension counterpart of SetPlatePYresponses. It stores curves in MyPYtension, always uses
        ''' OptType -1, and never applies the past-pressure adjustment.
        ''' </summary>
        Public Sub SetPlatePYresponsesTension(ByRef MyN As Integer, ByRef HS As Helical_Analysis_Settings, ByRef OptConvertUnits As Boolean, ByRef mPlastic As Double, ByRef OptCheckMax As Boolean, ByRef OptConsiderOCR As Boolean, ByRef PPastMaxNet As Double, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults)

            Call SetPlatePYresponse(MyN, HRES.MyTipPlate.MyPYtension(MyN), HRES.MyTipPlate, HS, 1.0, 1.0, 1.0, 0, mPlastic, OptCheckMax, -1, False, HP)

            Dim MactCOMP As Double, MactTEN As Double, MinstCOMP As Double, MinstTEN As Double

            For j As Integer = 0 To HP.MyPlates.GetUpperBound(0)
                MinstCOMP = 1
                MinstTEN = 1
                MactCOMP = 1
                MactTEN = 1

                If HS.ConsiderDisturbanceEffects Then
                    MinstCOMP = CodeTables.PileHandler.Return_Installation_Distrurbance(j)
                    MinstTEN = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(j)
                End If

                Call SetActiveFactorsForPYplateResponse(MyN, j, MactCOMP, MactTEN, HP, HRES)

                Call SetPlatePYresponse(MyN, HRES.MyPlates(j).MyPYtension(MyN), HRES.MyPlates(j), HS, MinstCOMP, MinstTEN, MactCOMP, MactTEN, mPlastic, OptCheckMax, -1, False, HP)

            Next


            If OptConvertUnits Then
                Call PYresponseModifyYunit(HRES.MyTipPlate.MyPYtension(MyN), MOD_3D_Project.Project3D.GeneralInfo)
                For j As Integer = 0 To HP.MyPlates.GetUpperBound(0)
                    Call PYresponseModifyYunit(HRES.MyPlates(j).MyPYtension(MyN), MOD_3D_Project.Project3D.GeneralInfo)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Builds one plate's signed curve. A positive OptType builds compression only, a negative
        ''' one tension only, and 0 builds both and merges them. Each part is seeded by
        ''' PassPtoPYresponse from the plate's ultimate capacity for that direction, with 10 points.
        ''' It is then shaped by SetPYresponse_Plate and its loads scaled by the active factor.
        ''' </summary>
        Public Sub SetPlatePYresponse(ByRef MyN As Integer, ByRef PY As PYresponse, ByRef MyPR As HelicPlateResults, ByRef HS As Helical_Analysis_Settings, ByRef MinstCOMP As Double, ByRef MinstTENS As Double, ByRef MactCOMP As Double, ByRef MactTENS As Double, ByRef mPlastic As Double, ByRef OptCheckMaxPlateD4 As Boolean, ByRef OptType As Integer, ByRef OptConsiderOCR As Boolean, ByRef H As Helical_Pile)

            Dim PYcompression, PYtension As PYresponse
            Dim nPoints As Integer = 10
            'doe compression or tension
            Dim PPastMaxNet As Double


            ' Past pressure is read only when OCR is considered. Otherwise PPastMaxNet stays 0,
            ' which SetPYresponse_PlateBase treats as "no adjustment".
            If OptType >= 0 Then
                If OptConsiderOCR Then PPastMaxNet = MyPR.ReturnNetPastPressure(MyN)

                Call PassPtoPYresponse(PYcompression, MyPR.CAPGEOULT(MyN), nPoints, 0.99, OptConsiderOCR, PPastMaxNet)

                Call SetPYresponse_Plate(MyN, PYcompression, MyPR, MyPR.CAPGEOULT(MyN), 0, MinstCOMP, HS, mPlastic, OptCheckMaxPlateD4, OptConsiderOCR, PPastMaxNet, H)

                ' Only loads are scaled, so an active factor of 0 leaves a curve with zero force
                ' at every displacement.
                Call MultiplyPY(PYcompression, MactCOMP)
            End If


            ' Tension always uses the tension capacity and the tension installation factor, and
            ' never the past-pressure option.
            If OptType <= 0 Then

                Call PassPtoPYresponse(PYtension, MyPR.CAPGEOULT_TENS(MyN), nPoints, 0.99, False, 0)

                Call SetPYresponse_Plate(MyN, PYtension, MyPR, MyPR.CAPGEOULT_TENS(MyN), 0, MinstTENS, HS, mPlastic, OptCheckMaxPlateD4, False, 0, H)

                Call MultiplyPY(PYtension, MactTENS)

            End If


            ' A curve that was not built stays empty, and the merge then treats its upper bound as
            ' 0.
            Call CombineTensionCompressionSprings(PYcompression, PYtension, PY, OptType)

        End Sub
        ''' <summary>
        ''' Merges compression and tension curves into PY according to OptType. Tension points are
        ''' stored with negated load and displacement.
        ''' </summary>
        Public Sub CombineTensionCompressionSprings(ByRef PYcomp As PYresponse, ByRef PYten As PYresponse, ByRef PY As PYresponse, ByRef OptType As Integer)
            Dim NPcomp, NPten, NP As Integer

            If Not PYcomp.P Is Nothing Then NPcomp = PYcomp.P.GetUpperBound(0)
            If Not PYten.P Is Nothing Then NPten = PYten.P.GetUpperBound(0)
            NP = NPcomp + NPten
            Dim jCount As Integer = -1
            ' Example: NPten 2 and NPcomp 3 give NP 5 and six entries ordered -ten(2), -ten(1),
            ' comp(0)..comp(3), running from the largest pull to the largest push.
            If OptType = 0 Then
                ReDim PY.P(NP)
                ReDim PY.y(NP)


                ' Tension point 0 is skipped, so the compression origin is the only point at zero.
                ' This is why NP + 1 entries suffice.
                Dim L As Integer = NPten
                Do While L >= 1
                    jCount += 1
                    PY.P(jCount) = -(PYten.P(L))
                    PY.y(jCount) = -(PYten.y(L))
                    L += -1

                Loop


                For L = 0 To NPcomp
                    jCount += 1
                    PY.P(jCount) = PYcomp.P(L)
                    PY.y(jCount) = PYcomp.y(L)

                Next

            End If

            ' Tension only: the copy is negated in place so that pulls appear as negative load and
            ' displacement.
            If OptType < 0 Then 'tension only

                Array_Copy(PYten.y, PY.y, -1)
                Array_Copy(PYten.P, PY.P, -1)

                Dim jUB As Integer = NPten

                For j As Integer = 0 To jUB
                    PY.y(j) *= -1
                    PY.P(j) *= -1
                Next

            End If

            If OptType > 0 Then 'comp only

                Array_Copy(PYcomp.y, PY.y, -1)
                Array_Copy(PYcomp.P, PY.P, -1)

            End If
        End Sub
        ''' <summary>
        ''' Scales loads only. A curve with no P array is left unchanged.
        ''' </summary>
        Public Sub MultiplyPY(ByRef PY As PYresponse, ByRef m As Double)
            If PY.P Is Nothing Then Exit Sub
            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.P(i) *= m
            Next
        End Sub
        ''' <summary>
        ''' Scales loads by m and displacements by yM. The y array must be at least as long as P.
        ''' </summary>
        Public Sub MultiplyPY(ByRef PY As PYresponse, ByRef m As Double, ByRef yM As Double)
            If PY.P Is Nothing Then Exit Sub
            For i As Integer = 0 To PY.P.GetUpperBound(0)
                PY.P(i) *= m
                PY.y(i) *= yM
            Next
        End Sub

        ''' <summary>
        ''' Decides which plates carry load when the cylinder method governs. Both factors default
        ''' to 1, and a single-plate pile (upper bound 0) keeps them.
        ''' </summary>
        Public Sub SetActiveFactorsForPYplateResponse(ByRef MyN As Integer, ByRef iP As Integer, ByRef MactComp As Double, ByRef MactTEN As Double, ByRef HP As Helical_Pile, ByRef HRES As HelicalPileResults)

            MactComp = 1.0
            MactTEN = 1.0

            If HP.MyPlates.GetUpperBound(0) <> 0 Then

                Dim TopPlateIndex As Integer = HP.MyPlates.GetUpperBound(0)

                ' Example with plates 0, 1 and 2: if the compression cylinder capacity is lower,
                ' the factors become 1, 0, 0, so only plate 0 carries compression.
                If HRES.FXcylinderMethod_ULT(MyN) < HRES.FXindividualPlate_ULT(MyN) AndAlso iP > 0 Then
                    MactComp = 0
                End If

                ' In tension only the highest-index plate stays active. With plates 0, 1 and 2 the
                ' factors become 0, 0, 1.
                If HRES.FXcylinderMethod_Tension_ULT(MyN) < HRES.FXindividualPlateTension_ULT(MyN) AndAlso iP < TopPlateIndex Then
                    MactTEN = 0
                End If

            End If
        End Sub
        ''' <summary>
        ''' Gathers the plate's soil and geometry for step MyN and builds its curve, either with the
        ''' generic plate-base routine or with the O'Neill-Reese tip curve.
        ''' </summary>
        Private Sub SetPYresponse_Plate(ByRef MyN As Integer, ByRef PY As PYresponse, ByRef MyPR As HelicPlateResults, ByRef MyPult As Double, ByRef Atip As Double, ByRef mInstEL As Double, ByRef HA As Helical_Analysis_Settings, ByRef mPlastic As Double, ByRef OptCheckMax As Boolean, ByRef OptConsiderOCR As Boolean, ByRef PPastNetMax As Double, ByRef H As Helical_Pile)

            Dim Eur As Double = MyPR.Esoil(MyN)
            Eur *= mInstEL
            ' The installation factor is applied to Eur before E50 is derived from it, so both
            ' stiffnesses carry the disturbance reduction.
            Dim E50 As Double = Eur * MyPR.MySL(MyN).EurRatio

            Dim PresponseModel As Integer = MyPR.MySL(MyN).Model

            Dim mycv As Double = MyPR.MySL(MyN).PoissonRatio
            Dim myApl As Double = MyPR.Ah + Atip
            Dim mylength As Double = MyPR.D
            Dim myPref As Double = MyPR.MySL(MyN).Pref
            Dim myV_SVE As Double = MyPR.V_SVE(MyN)

            Dim mypowerEXP_RF As Double = HA.Settlement_EXP_Rf
            Dim myER_RF As Double = MyPR.MySL(MyN).eRF
            Dim myR_RF As Double = MyPR.MySL(MyN).rF

            Dim SpringApproach As Integer = 0
            Select Case HA.SettlementAnalysisCurves
                Case MODsettlementAnalysis.SettlementShapeCurveMethods.PySpringApproach
                Case MODsettlementAnalysis.SettlementShapeCurveMethods.OneilReese
                    If H.PileInstallMethod = MOD_Structure.PileInstallationMethods.Drilled_Grout Or H.PileInstallMethod = MOD_Structure.PileInstallationMethods.Auger_Grout Or H.PileInstallMethod = MOD_Structure.PileInstallationMethods.Auger_Concrete Then
                        'PY  - American Clay
                        If MyPR.MySL(MyN).SoilType <> MODsoils.SoilType.Silt Then
                            SpringApproach = 1
                        End If
                    End If
            End Select

            Select Case SpringApproach
                Case 0

                    ' Positional mapping: the local Eur fills SetPYresponse_PlateBase's E50
                    ' parameter and the local E50 fills its Eur parameter. V_SVE goes in as s1, D
                    ' as Dplate, and the Poisson ratio as myV.
                    Call SetPYresponse_PlateBase(MyN, PY, PresponseModel, MyPult, Eur, mPlastic, myV_SVE, myPref, myApl, mylength, mycv, mypowerEXP_RF, myER_RF, myR_RF, OptCheckMax, OptConsiderOCR, PPastNetMax, E50)

                Case 1
                    ' Selected under the same rules as the shaft side curve: O'Neill-Reese, one of
                    ' the three install types, and not silt.
                    Call MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS.Oneil_Reese_SetTipCurve(PY, MyPult, mylength, MyPR.MySL(MyN), MOD_3D_Project.Project3D.GeneralInfo)

            End Select

        End Sub

        ''' <summary>
        ''' Builds a plate curve by spring model: 0 is linear, 2 is exponential with creep, and any
        ''' other value is exponential. A zero-capacity plate instead gets a zero-force curve. The
        ''' past-pressure adjustment follows when requested.
        ''' </summary>
        Private Sub SetPYresponse_PlateBase(ByRef MyN As Integer, ByRef PY As PYresponse, ByRef SpringType As Integer, ByRef myPult As Double, ByRef E50 As Double, ByRef mPLastic As Double, ByRef s1 As Double, ByRef Pref As Double, ByRef Apl As Double, ByRef Dplate As Double, ByRef myV As Double, ByRef MyRF As Double, ByRef eRF As Double, ByRef rFcreep As Double, ByRef OptCheckMax As Boolean, ByRef OptConsiderOCR As Boolean, ByRef PPastNetMax As Double, ByVal Eur As Double)

            If myPult = 0 Then
                ' Point count is Dplate divided by the first rebar diameter, with a floor of 20.
                ' The Double result is rounded when assigned to the Integer.
                Dim jUB As Integer = Math.Max(Dplate / MOD_Concrete.Rebars(0).Diameter, 20)
                ReDim PY.P(jUB)
                ReDim PY.y(jUB)
                'Let us make a squiggly line that goes to our plate diameter as k increases:()
                PY.y(jUB) = Dplate
                For j As Integer = 0 To jUB - 1
                    ' All loads stay 0 from ReDim. Displacements rise as (j/jUB)^4 up to Dplate;
                    ' for example, with jUB 20, point 10 sits at 0.0625 × Dplate.
                    PY.y(j) = PY.y(jUB) * ((j / jUB) ^ 4)
                Next

            Else
                'If PY is not zero, we can apply:()

                If SpringType = 0 Then
                    ' The linear and exponential builders read the P values already present in PY.
                    Call SetPYresponse_Linear_Plate(PY, myPult, mPLastic, E50, Apl, Dplate, myV, OptCheckMax)
                ElseIf SpringType = 2 Then


                    Call SetPYresponse_ExponentialCreep_Plate(PY, myPult, E50, mPLastic, s1, Pref, Apl, Dplate, myV, MyRF, eRF, rFcreep, OptCheckMax)

                Else

                    Call SetPYresponse_Exponential_Plate(PY, myPult, E50, mPLastic, s1, Pref, Apl, Dplate, myV, MyRF, OptCheckMax)

                End If

            End If


            ' Runs only when the option is on and the past net pressure is positive. It uses the
            ' stiffness received as Eur.
            If OptConsiderOCR And PPastNetMax > 0 Then
                Call AdjustPYresponseForOCR(PY, PPastNetMax, Eur, Apl, Dplate, myV)


            End If


        End Sub
        ''' <summary>
        ''' Fills displacements for loads already placed in PY.P. Each load is turned into a
        ''' pressure on the plate area, a matching modulus is found from the exponential model, and
        ''' the circular-footing settlement is used as y.
        ''' </summary>
        Private Sub SetPYresponse_Exponential_Plate(ByRef PY As PYresponse, ByRef myPult As Double, ByRef E50 As Double, ByRef mPLastic As Double, ByRef s1 As Double, ByRef Pref As Double, ByRef Apl As Double, ByRef Dplate As Double, ByRef myV As Double, ByRef myRF As Double, ByRef OptCheckMax As Boolean)

            ' RF is clamped to [0.25, 1]. For example, 1.3 becomes 1.0 and 0.1 becomes 0.25.
            Dim RF As Double = Math.Max(Math.Min(1.0, myRF), 0.25)

            Dim E50mod As Double
            Dim StrainULT As Double

            ' Pressure level at ultimate, Pult / Apl plus s1. Each intermediate point is measured
            ' against this same scale.
            StrainULT = (myPult / Apl + s1)

            Dim alpha As Double
            Dim Prat As Double

            alpha = 1.0

            Dim Eapp As Double

            Dim PYnumber As Integer = PY.P.GetUpperBound(0)

            PY.P(0) = 0
            PY.y(0) = 0

            Dim StrainApp As Double

            ' The origin and the last point are set outside this loop, so at least two points are
            ' needed.
            For k As Integer = 1 To PYnumber - 1

                Prat = PY.P(k) / Apl

                StrainApp = Prat + s1

                E50mod = ExponentialModel_Strain(E50, RF, StrainApp, s1, StrainULT, alpha)

                Eapp = ExponentialModel_EquivalentE(StrainApp, s1, 0, E50mod)

                ' Settlement is computed from the net pressure Prat, while the modulus was chosen
                ' at Prat + s1.
                PY.y(k) = CircularFooting_Settlement(Prat, Eapp, Dplate, myV)

            Next

            ' Example: previous y 0.01 with mPlastic 3 gives 0.03 at the ultimate load.
            PY.y(PYnumber) = PY.y(PYnumber - 1) * mPLastic

            If OptCheckMax Then
                ' Example: with the option on and Dplate 0.3, that 0.03 is raised to 1.2.
                PY.y(PYnumber) = Math.Max(PY.y(PYnumber), Dplate * 4)
            End If

            PY.P(PYnumber) = myPult


        End Sub

    End Class


End Module
