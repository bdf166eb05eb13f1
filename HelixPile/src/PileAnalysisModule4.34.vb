' Builds the axial load-transfer curves (paired P and y arrays) for a pile's shaft segments and
' helix plates at one index i, for an OpenSees model. SetPileAxialPYspringsForOpenSees is the
' entry point: it tags the stress points with section type and surface angles, then fills shaft
' springs in compression and tension, then plate springs, using the NH variants when the pile is
' not helical. Plate curves come from SetPlatePYresponse, which builds a compression curve, a
' tension curve or both from plate capacities and merges them by ColumnIndex into one signed
' curve. All routines change pileResults in place through ByRef arguments, and i is the same index
' into every per-case array they touch.
Imports System.Math

Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Fills shaft springs from index 1 upward, passing each segment's start and end stress
        ''' point indices (j-1, j), so spring 0 is never built here; with an upper bound of 0 the
        ''' loop does not run. The between-plates flag is always False on this path.
        ''' </summary>
        Public Sub SetPYshaftSpringsNH(ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef iW As Integer, ByRef islastZone As Boolean, ByRef isAutomate As Boolean, ByRef countSection As Integer, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            For j As Integer = 1 To pileResults.StressPoints(i).AxialSpring.GetUpperBound(0)
                SetPYshaftSpringNH(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpring(j), isAutomate, False, countSection, ActivePile, analysisSettings, pileResults)
            Next
            ' The y rescaling starts at index 0 and runs only after every spring is built, so each
            ' y is scaled once per call; calling again would scale it again. The entry routine
            ' passes False here, so it does no rescaling.
            If islastZone Then
                For j As Integer = 0 To pileResults.StressPoints(i).AxialSpring.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.StressPoints(i).AxialSpring(j), designSection.ProjectInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Classifies each shaft segment by whether its start point lies within the deepest plate's
        ''' distance from a reference point on the pile axis, but only when the cylinder method
        ''' governs. It also resolves an optional fin configuration that is passed to every spring.
        ''' </summary>
        Public Sub SetPYshaftSprings(ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef iW As Integer, ByRef islastZone As Boolean, ByRef isAutomate As Boolean, ByRef countSection As Integer, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal addFins As Boolean)
            Dim isFirstZone As Boolean
            ' The cylinder mode governs only when its ultimate capacity at i is strictly below the
            ' individual-plate capacity; equal values take the plain branch where every segment
            ' gets False.
            If pileResults.FXcylinderMethod_ULT(i) < pileResults.FXindividualPlate_ULT(i) Then
                isFirstZone = True
            End If
            ' FinSeti stays Nothing unless fins are requested, the anchor has fins and the tag
            ' lookup returns an index of 0 or more; a negative index means no match and the
            ' springs are built without fins.
            Dim FinSeti As PileFinModule.PileFinConfiguration = Nothing
            If addFins Then
                If anchor.HasFins Then
                    Dim findex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                    If findex >= 0 Then
                        FinSeti = CountryLookup.Project3D.PileFinConfigs(findex)
                    End If

                End If
            End If

            Dim Li As Double
            If isFirstZone Then
                With ActivePile
                    Dim imax As Integer = .MyPlates.GetUpperBound(0)
                    ' The reference point is the head (.X, .Y, .Z) moved (Lfree + Lfix) along the
                    ' axis, using inclination Angle in degrees and plan angle AnglePlan. Example:
                    ' Angle 90 makes the cosine terms about 0, so Yi ≈ .X, Xi ≈ .Y and Zi = .Z -
                    ' (Lfree + Lfix). Yi takes .X and Xi takes .Y exactly as written.
                    Dim Zi As Double = .Z - (.Lfree + .Lfix) * Sin(.Angle * PI / 180)
                    Dim Yi As Double = .X - (.Lfree + .Lfix) * Cos(.Angle * PI / 180) * Cos(ToRadians(.AnglePlan))
                    Dim Xi As Double = .Y - (.Lfree + .Lfix) * Cos(.Angle * PI / 180) * Sin(ToRadians(.AnglePlan))
                    ' Li uses only the X and Z of the last entry in MyPlates, while Ln below adds
                    ' the Y difference as well.
                    Li = Sqrt((.MyPlates(imax).X - Yi) ^ 2 + (.MyPlates(imax).Z - Zi) ^ 2)
                    For j As Integer = 1 To pileResults.StressPoints(i).AxialSpring.GetUpperBound(0)
                        ' Ln is the distance from the reference point to the segment's start point
                        ' j-1. Example: Li = 3.0 gives Ln = 2.5 → True and Ln = 3.2 → False; a
                        ' point exactly at Li counts as inside.
                        Dim Ln As Double = Sqrt((pileResults.StressPoints(i).X(j - 1) - Yi) ^ 2 + (pileResults.StressPoints(i).Z(j - 1) - Zi) ^ 2 + (pileResults.StressPoints(i).Y(j - 1) - Xi) ^ 2)

                        Dim igbetweenA1 As Boolean = True
                        If Ln > Li Then
                            igbetweenA1 = False
                        End If


                        SetPYshaftSpring(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpring(j), isAutomate, igbetweenA1, countSection, ActivePile, analysisSettings, pileResults, FinSeti)
                    Next
                End With
            Else
                ' When the plate method governs, every segment is built with the between-plates
                ' flag False.
                For j As Integer = 1 To pileResults.StressPoints(i).AxialSpring.GetUpperBound(0)
                    SetPYshaftSpring(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpring(j), isAutomate, False, countSection, ActivePile, analysisSettings, pileResults, FinSeti)
                Next
            End If

            If islastZone Then
                For j As Integer = 0 To pileResults.StressPoints(i).AxialSpring.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.StressPoints(i).AxialSpring(j), designSection.ProjectInfo)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Mirrors SetPYshaftSprings for uplift: it compares tension capacities and fills
        ''' AxialSpringTension. It passes False for the automate flag and Tshaft (-1) in the slot
        ''' where the compression routine passes countSection.
        ''' </summary>
        Public Sub SetPYshaftSpringsTension(ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef iW As Integer, ByRef islastZone As Boolean, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal addFins As Boolean)

            Dim Tshaft As Double = -1
            Dim isFirstZone As Boolean
            ' Strictly less than: equal tension capacities leave every segment flagged False.
            If pileResults.FXcylinderMethod_Tension_ULT(i) < pileResults.FXindividualPlateTension_ULT(i) Then
                isFirstZone = True
            End If
            Dim FinSeti As PileFinModule.PileFinConfiguration = Nothing
            If addFins Then
                If anchor.HasFins Then
                    Dim findex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, anchor.MyFin.ConfigTag)
                    If findex >= 0 Then
                        FinSeti = CountryLookup.Project3D.PileFinConfigs(findex)
                    End If

                End If
            End If
            Dim Li As Double
            If isFirstZone Then
                With ActivePile
                    Dim imax As Integer = .MyPlates.GetUpperBound(0)
                    ' Unlike the compression routine, this reference point ignores AnglePlan and
                    ' has no Y coordinate, so both Li and Ln are distances in the X–Z plane only.
                    Dim Zi As Double = .Z - (.Lfree + .Lfix) * Sin(.Angle * PI / 180)
                    Dim Xi As Double = .X - (.Lfree + .Lfix) * Cos(.Angle * PI / 180)
                    Li = Sqrt((.MyPlates(imax).X - Xi) ^ 2 + (.MyPlates(imax).Z - Zi) ^ 2)


                    ' IsLastPoint is True for segments whose start lies no farther from the
                    ' reference point than the last plate (Ln <= Li).
                    For j As Integer = 1 To pileResults.StressPoints(i).AxialSpringTension.GetUpperBound(0)
                        Dim Ln As Double = Sqrt((pileResults.StressPoints(i).X(j - 1) - Xi) ^ 2 + (pileResults.StressPoints(i).Z(j - 1) - Zi) ^ 2)

                        Dim IsLastPoint As Boolean = True
                        If Ln > Li Then
                            IsLastPoint = False
                        End If
                        SetPYshaftSpring(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpringTension(j), False, IsLastPoint, Tshaft, ActivePile, analysisSettings, pileResults, FinSeti)
                    Next
                End With
            Else
                For j As Integer = 1 To pileResults.StressPoints(i).AxialSpringTension.GetUpperBound(0)
                    SetPYshaftSpring(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpringTension(j), False, False, Tshaft, ActivePile, analysisSettings, pileResults, FinSeti)
                Next
            End If

            If islastZone Then
                For j As Integer = 0 To pileResults.StressPoints(i).AxialSpringTension.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.StressPoints(i).AxialSpringTension(j), designSection.ProjectInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Non-helical tension shafts: every segment is built with the flags False and Tshaft = -1,
        ''' with no fin configuration and no zone check.
        ''' </summary>
        Public Sub SetPYshaftSpringsTensionNH(ByRef i As Integer, ByRef anchor As MOD_Helical.Helical_Anchor, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef iW As Integer, ByRef islastZone As Boolean, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            Dim Tshaft As Double = -1
            For j As Integer = 1 To pileResults.StressPoints(i).AxialSpringTension.GetUpperBound(0)
                SetPYshaftSpringNH(i, j - 1, j, anchor, designSection, iW, pileResults.StressPoints(i).AxialSpringTension(j), False, False, Tshaft, ActivePile, analysisSettings, pileResults)
            Next
            If islastZone Then
                For j As Integer = 0 To pileResults.StressPoints(i).AxialSpringTension.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.StressPoints(i).AxialSpringTension(j), designSection.ProjectInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Multiplies every y value of one curve by ProjectInfo.Span in place and leaves P
        ''' unchanged; a curve whose y is Nothing is skipped. Example: y = {0, 0.002, 0.01} with
        ''' Span 1000 becomes {0, 2, 10}.
        ''' </summary>
        Public Sub PYresponseModifyYunit(ByRef p As MOD_HelicalPileResults.PYresponse, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2)
            If p.y IsNot Nothing Then
                For iY As Integer = 0 To p.y.GetUpperBound(0)
                    p.y(iY) *= ProjectInfo.Span
                Next
            End If
        End Sub
        ''' <summary>
        ''' Expects P and y already sized to the same length, with P holding the load levels. Every
        ''' point except the last gets its settlement from VerticalSoilSpringSettlement at that P.
        ''' The last point is then replaced: P becomes dSum, and y is the larger of the previous y
        ''' times fmax and 10% of midpointDepth. It needs at least two points, or index i1 - 1 is
        ''' -1.
        ''' </summary>
        Private Sub SetPYresponse_ShaftFriction(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef Vstress As Double, ByRef Mstress As Double, ByRef z As Double, ByRef fmax As Double, ByRef dSum As Double, ByRef Pmax As Double, ByRef oneil As ProjectInfoHelper.ProjectInfo2, ByRef midpointDepth As Double, ByRef wtd As Double, ByRef Ufactor As Double, ByRef PressureReturn As Integer)

            Dim i1 As Integer = (pyCurve.P.GetUpperBound(0))
            For i2 As Integer = 0 To i1 - 1
                pyCurve.y(i2) = VerticalSoilSpringSettlement(Mstress, pyCurve.P(i2), z, dSum, Vstress, Pmax, oneil, Ufactor, wtd, PressureReturn)
            Next
            ' Example: y(i1-1) = 0.004, fmax = 2 and midpointDepth = 0.3 give Max(0.008, 0.03) =
            ' 0.03, so the floor controls.
            pyCurve.y(i1) = Max(pyCurve.y(i1 - 1) * fmax, midpointDepth * 0.1)
            pyCurve.P(i1) = dSum
        End Sub
        ''' <summary>
        ''' Picks between the local settlement curve above (NST 0) and
        ''' PileCapacity.OneilReeseSetPYsideCurve (NST 1).
        ''' </summary>
        Private Sub SetPYresponse_ShaftFriction(ByRef pyCurve As MOD_HelicalPileResults.PYresponse, ByRef Vstress As Double, ByRef Mstress As Double, ByRef z As Double, ByRef fmax As Double, ByRef dSum As Double, ByRef Pmax As Double, ByRef oneil As ProjectInfoHelper.ProjectInfo2, ByRef midpointDepth As Double, ByRef wtd As Double, ByRef Ufactor As Double, ByRef PressureReturn As Integer, ByRef IsAutomate As Boolean, ByRef SoilSoft As EarthPressure.SoilLayer2, ByRef pResidual As Double, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef helixInstallation As MOD_Helical.Helical_Pile)
            Dim NST As Integer = 0
            Dim Nr As Integer = analysisSettings.SettlementAnalysisCurves
            ' NST becomes 1 only when SettlementAnalysisCurves is 1, PileInstallMethod is 1, 2 or
            ' 16, and the soil type is not 16; any other combination keeps 0.
            If Nr = 1 Then
                If helixInstallation.PileInstallMethod = 2 Or helixInstallation.PileInstallMethod = 1 Or helixInstallation.PileInstallMethod = 16 Then
                    If SoilSoft.SoilType = 16 Then
                        NST = 0
                    Else
                        NST = 1
                    End If
                Else
                    NST = 0
                End If
            End If
            If NST = 0 Then
                SetPYresponse_ShaftFriction(pyCurve, Vstress, Mstress, z, fmax, dSum, Pmax, oneil, midpointDepth, wtd, Ufactor, PressureReturn)
                If IsAutomate Then
                    ' Softening is applied only in automate mode. The layer's percentage inputs
                    ' are divided by 100 here, so a RatioResidualReduce of 40 reaches the routine
                    ' as 0.4.
                    AdjustPYresponseSoftening(pyCurve, dSum, SoilSoft.RatioResidualReduce / 100, SoilSoft.ePeak / 100, SoilSoft.eResidual / 100, pResidual, 21)
                End If

            ElseIf NST = 1 Then
                PileCapacityMethods.PileCapacity.OneilReeseSetPYsideCurve(pyCurve, dSum, pResidual, SoilSoft, CountryLookup.Project3D.GeneralInfo)
            End If
        End Sub
        ''' <summary>
        ''' Replaces the curve with three points: points 0 and 2 keep the zero values of the new
        ''' arrays, and only the middle point is set, at y = wtd / 2 with the fixed P shown.
        ''' </summary>
        Public Sub SetPYresponzeZeroSpring(ByRef p As MOD_HelicalPileResults.PYresponse, ByRef wtd As Double)
            p.P = New Double(2) {}
            p.y = New Double(2) {}
            p.y(1) = wtd / 2
            p.P(1) = 806
        End Sub
        ''' <summary>
        ''' Entry point for one index i. It tags stress points with section type, sets surface
        ''' angles from the sign of the primary horizontal load, then builds shaft compression,
        ''' shaft tension, plate compression and plate tension curves in that order.
        ''' </summary>
        Public Sub SetPileAxialPYspringsForOpenSees(ByRef i As Integer, ByRef LG As Loads.LoadGroup, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByVal addFins As Boolean)
            Dim MaxRmva As Double = 43
            Dim Iuplift As Boolean
            Dim is1stSlice As Integer = 1
            Dim isAutomate As Boolean = False
            Dim is1stSpringInPairs As Integer = 1


            If LG.AxialSecondary(i) < 0 Then
                is1stSlice = -1
                is1stSpringInPairs = -1
            End If

            ' The Integer 1 converts to True; below, 0 converts to False.
            Dim isCompressionZone As Boolean = 1

            PassSectionTypeToStressPoints(pileResults.StressPoints(i), i, CountryLookup.HelicalAnchors(ActivePile.Index), ActivePile)
            Dim isTension As Boolean = 0
            ' A negative primary horizontal load at i selects the tension orientation when surface
            ' angles are set.
            If LG.HorizontalXPrimary(i) < 0 Then
                isTension = 1
            End If
            SetStressPointSurfaceAngles(pileResults.StressPoints(i), i, designSection, isTension, ActivePile)

            Dim CountSectionAxial As Integer = 21
            ' isFirstZone is passed as both islastZone and isFirstZone below, so none of the Span
            ' rescaling runs from this entry point.
            Dim isFirstZone As Boolean = False
            If ActivePile.IsHelical Then
                is1stSlice = 1
                SetPYshaftSprings(i, CountryLookup.HelicalAnchors(ActivePile.Index), designSection, CountSectionAxial, isFirstZone, isAutomate, is1stSlice, ActivePile, SpringSets, pileResults, addFins)
                SetPYshaftSpringsTension(i, CountryLookup.HelicalAnchors(ActivePile.Index), designSection, CountSectionAxial, isFirstZone, ActivePile, SpringSets, pileResults, addFins)
                ' Value 1 reaches SetPlatePYresponse as its ColumnIndex, which selects a
                ' compression-only curve (ColumnIndex > 0) for the tip and each plate.
                is1stSpringInPairs = 1
                SetPlatePYresponses(i, SpringSets, isFirstZone, MaxRmva, Iuplift, is1stSpringInPairs, isCompressionZone, ActivePile, pileResults)
                SetPlatePYresponsesTension(i, SpringSets, isFirstZone, MaxRmva, Iuplift, isFirstZone, 0, ActivePile, pileResults)
            Else
                is1stSlice = 1
                SetPYshaftSpringsNH(i, CountryLookup.HelicalAnchors(ActivePile.Index), designSection, CountSectionAxial, isFirstZone, isAutomate, is1stSlice, ActivePile, SpringSets, pileResults)
                SetPYshaftSpringsTensionNH(i, CountryLookup.HelicalAnchors(ActivePile.Index), designSection, CountSectionAxial, isFirstZone, ActivePile, SpringSets, pileResults)
                is1stSpringInPairs = 1
                SetPlatePYresponsesNH(i, SpringSets, isFirstZone, MaxRmva, Iuplift, is1stSpringInPairs, isCompressionZone, pileResults, ActivePile)
                SetPlatePYresponsesTensionNH(i, SpringSets, isFirstZone, MaxRmva, Iuplift, pileResults, ActivePile)
            End If


        End Sub
        ''' <summary>
        ''' Non-helical piles have only the tip plate, built with unit factors and a zero tension
        ''' multiplier.
        ''' </summary>
        Public Sub SetPlatePYresponsesNH(ByRef i As Integer, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef isFirstZone As Boolean, ByRef MaxRmva As Double, ByRef Iuplift As Boolean, ByRef is1stSpringInPairs As Integer, ByRef isCompressionZone As Boolean, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef ActivePile As MOD_Helical.Helical_Pile)
            SetPlatePYresponse(i, pileResults.MyTipPlate.MyPY(i), pileResults.MyTipPlate, SpringSets, 1, 1, 1, 0, MaxRmva, Iuplift, is1stSpringInPairs, isCompressionZone, ActivePile)
            If isFirstZone Then
                PYresponseModifyYunit(pileResults.MyTipPlate.MyPY(i), CountryLookup.Project3D.GeneralInfo)
            End If
        End Sub
        ''' <summary>
        ''' Builds the tip plate curve and then one curve per helix plate, writing each to MyPY(i).
        ''' Each plate gets installation disturbance multipliers when enabled and activity factors
        ''' that zero the plates that do not act under the governing cylinder mode.
        ''' </summary>
        Public Sub SetPlatePYresponses(ByRef i As Integer, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef isFirstZone As Boolean, ByRef MaxRmva As Double, ByRef Iuplift As Boolean, ByRef is1stSpringInPairs As Integer, ByRef isCompressionZone As Boolean, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            SetPlatePYresponse(i, pileResults.MyTipPlate.MyPY(i), pileResults.MyTipPlate, SpringSets, 1, 1, 1, 0, MaxRmva, Iuplift, is1stSpringInPairs, isCompressionZone, ActivePile)
            For j As Integer = 0 To ActivePile.MyPlates.GetUpperBound(0)
                Dim TensileFactor As Double = 1
                Dim PlasticFactor As Double = 1
                Dim Dempfactor As Double = 1
                Dim Temp2factor As Double = 1
                ' With disturbance effects on, the two factors come from per-plate tables and
                ' scale the soil stiffness of the compression and tension curves; otherwise both
                ' stay 1.
                If SpringSets.ConsiderDisturbanceEffects Then
                    TensileFactor = CodeTables.PileHandler.Return_Installation_Distrurbance(j)
                    PlasticFactor = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(j)
                End If
                SetActiveFactorsForPYplateResponse(i, j, Dempfactor, Temp2factor, ActivePile, pileResults)
                Dim Iuplift2 As Boolean
                ' Plate 0 passes isCompressionZone and every other plate passes True. The value
                ' lands in SetPlatePYresponse's Iuplift parameter, which decides whether a
                ' past-pressure ratio is read for that plate.
                If j = 0 Then
                    Iuplift2 = isCompressionZone
                Else
                    Iuplift2 = True
                End If
                ' Arguments bind by position: Iuplift fills the callee's isCompressionZone,
                ' is1stSpringInPairs fills ColumnIndex, and Iuplift2 fills its Iuplift.
                SetPlatePYresponse(i, pileResults.MyPlates(j).MyPY(i), pileResults.MyPlates(j), SpringSets, TensileFactor, PlasticFactor, Dempfactor, Temp2factor, MaxRmva, Iuplift, is1stSpringInPairs, Iuplift2, ActivePile)
            Next
            ' The y rescaling happens after all plates are built, so each plate curve is scaled
            ' once.
            If isFirstZone Then
                PYresponseModifyYunit(pileResults.MyTipPlate.MyPY(i), CountryLookup.Project3D.GeneralInfo)
                For j As Integer = 0 To ActivePile.MyPlates.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.MyPlates(j).MyPY(i), CountryLookup.Project3D.GeneralInfo)
                Next
            End If
        End Sub
        Public Sub SetPlatePYresponsesTensionNH(ByRef i As Integer, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef isFirstZone As Boolean, ByRef MaxRmva As Double, ByRef Iuplift As Boolean, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults, ByRef ActivePile As MOD_Helical.Helical_Pile)
            ' ColumnIndex -1 makes SetPlatePYresponse build only the tension curve and return it
            ' negated.
            Dim ColumnIndex As Integer = -1
            SetPlatePYresponse(i, pileResults.MyTipPlate.MyPYtension(i), pileResults.MyTipPlate, SpringSets, 1, 1, 1, 0, MaxRmva, Iuplift, ColumnIndex, False, ActivePile)
            If isFirstZone Then
                PYresponseModifyYunit(pileResults.MyTipPlate.MyPY(i), CountryLookup.Project3D.GeneralInfo)
            End If
        End Sub
        ''' <summary>
        ''' Same per-plate loop as the compression routine, but ColumnIndex is -1 throughout, so
        ''' every plate gets a negated tension-only curve in MyPYtension(i). PlasticFactor scales
        ''' stiffness and Temp2factor scales the forces.
        ''' </summary>
        Public Sub SetPlatePYresponsesTension(ByRef i As Integer, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef isFirstZone As Boolean, ByRef MaxRmva As Double, ByRef Iuplift As Boolean, ByRef Iuplift2 As Boolean, ByRef Unload As Double, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            Dim ColumnIndex As Integer = -1
            SetPlatePYresponse(i, pileResults.MyTipPlate.MyPYtension(i), pileResults.MyTipPlate, SpringSets, 1, 1, 1, 0, MaxRmva, Iuplift, ColumnIndex, False, ActivePile)
            For j As Integer = 0 To ActivePile.MyPlates.GetUpperBound(0)
                Dim TensileFactor As Double = 1
                Dim PlasticFactor As Double = 1
                Dim Dempfactor As Double = 1
                Dim Temp2factor As Double = 1
                If SpringSets.ConsiderDisturbanceEffects Then
                    TensileFactor = CodeTables.PileHandler.Return_Installation_Distrurbance(j)
                    PlasticFactor = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(j)
                End If
                SetActiveFactorsForPYplateResponse(i, j, Dempfactor, Temp2factor, ActivePile, pileResults)
                SetPlatePYresponse(i, pileResults.MyPlates(j).MyPYtension(i), pileResults.MyPlates(j), SpringSets, TensileFactor, PlasticFactor, Dempfactor, Temp2factor, MaxRmva, Iuplift, ColumnIndex, False, ActivePile)
            Next
            If isFirstZone Then
                PYresponseModifyYunit(pileResults.MyTipPlate.MyPY(i), CountryLookup.Project3D.GeneralInfo)
                For j As Integer = 0 To ActivePile.MyPlates.GetUpperBound(0)
                    PYresponseModifyYunit(pileResults.MyPlates(j).MyPY(i), CountryLookup.Project3D.GeneralInfo)
                Next
            End If
        End Sub
        ''' <summary>
        ''' ColumnIndex &gt;= 0 builds the compression curve P1 from CAPGEOULT(i), ColumnIndex &lt;=
        ''' 0 builds the tension curve P2 from CAPGEOULT_TENS(i), and 0 builds both. Each curve is
        ''' seeded with 21 load levels, given displacements by SetPYresponse_Plate, then
        ''' force-scaled by DemFactor or Temp2factor before the two are merged into P.
        ''' </summary>
        Public Sub SetPlatePYresponse(ByRef i As Integer, ByRef P As MOD_HelicalPileResults.PYresponse, ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef SpringSets As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef TensileFactor As Double, ByRef PlasticFactor As Double, ByRef DemFactor As Double, ByRef Temp2factor As Double, ByRef MaxRmva As Double, ByRef isCompressionZone As Boolean, ByRef ColumnIndex As Integer, ByRef Iuplift As Boolean, ByRef ActivePile As MOD_Helical.Helical_Pile)
            Dim PassCount As Integer = 21
            Dim P1, P2 As MOD_HelicalPileResults.PYresponse
            Dim Ocr As Double

            ' Ocr stays 0 unless Iuplift is set, and the base routine applies the past-pressure
            ' adjustment only when Iuplift is set and Ocr > 0.
            If ColumnIndex >= 0 Then
                If Iuplift Then
                    Ocr = plateResults.ReturnNetPastPressure(i)
                End If

                PassPtoPYresponse(P1, plateResults.CAPGEOULT(i), PassCount, BinaryResources.GetDouble(478), Iuplift, Ocr, 1)
                SetPYresponse_Plate(i, P1, plateResults, plateResults.CAPGEOULT(i), 0, TensileFactor, SpringSets, MaxRmva, isCompressionZone, Iuplift, Ocr, ActivePile)
                MultiplyPY(P1, DemFactor)
            End If
            If ColumnIndex <= 0 Then
                ' The tension curve never uses past pressure: both its flag and its ratio are
                ' fixed at False and 0.
                PassPtoPYresponse(P2, plateResults.CAPGEOULT_TENS(i), PassCount, BinaryResources.GetDouble(478), False, 0, 1)
                SetPYresponse_Plate(i, P2, plateResults, plateResults.CAPGEOULT_TENS(i), 0, PlasticFactor, SpringSets, MaxRmva, isCompressionZone, False, 0, ActivePile)
                MultiplyPY(P2, Temp2factor)
            End If

            ' A curve that was not built keeps Nothing arrays; the merge reads its length as 0 and
            ' copies from it only in a mode that does not need it.
            CombineTensionCompressionSprings(P1, P2, P, ColumnIndex)
        End Sub
        ''' <summary>
        ''' Merges the two curves by ColumnIndex. With 0, the tension points from last to 1 are
        ''' negated and come first, then compression points 0 to last, so the shared origin appears
        ''' once and the length is K1 + K2 + 1. Example: tension P {0,5,10} and compression P
        ''' {0,8,16} give {-10,-5,0,8,16}.
        ''' </summary>
        Public Sub CombineTensionCompressionSprings(ByRef Pcompression As MOD_HelicalPileResults.PYresponse, ByRef Ptension As MOD_HelicalPileResults.PYresponse, ByRef P As MOD_HelicalPileResults.PYresponse, ByRef ColumnIndex As Integer)
            Dim K1 As Integer
            If Pcompression.P IsNot Nothing Then
                K1 = Pcompression.P.GetUpperBound(0)

            End If
            Dim K2 As Integer
            If Ptension.P IsNot Nothing Then
                K2 = Ptension.P.GetUpperBound(0)
            End If
            Dim IT As Integer = K1 + K2
            Dim IA As Integer = -1
            If ColumnIndex = 0 Then
                P.P = New Double(IT + 0) {}
                P.y = New Double(IT + 0) {}
                For IR As Integer = K2 To 1 Step -1
                    IA += 1
                    P.P(IA) = -Ptension.P(IR)
                    P.y(IA) = -Ptension.y(IR)
                Next


                For j As Integer = 0 To K1
                    IA += 1
                    P.P(IA) = Pcompression.P(j)
                    P.y(IA) = Pcompression.y(j)
                Next
            End If

            ' Tension only: the copied curve is negated point by point, so the origin stays 0 and
            ' every load and displacement becomes negative.
            If ColumnIndex < 0 Then
                Array_Copy(Ptension.y, P.y, -1)
                Array_Copy(Ptension.P, P.P, -1)
                For j As Integer = 0 To K2
                    P.y(j) *= -1
                    P.P(j) *= -1
                Next
            End If

            ' Compression only: copied with its sign unchanged.
            If ColumnIndex > 0 Then
                Array_Copy(Pcompression.y, P.y, -1)
                Array_Copy(Pcompression.P, P.P, -1)
            End If
        End Sub
        ''' <summary>
        ''' Scales forces only and leaves displacements unchanged; F = 0 gives a zero-force curve
        ''' that keeps its y values. A Nothing P array is skipped.
        ''' </summary>
        Public Sub MultiplyPY(ByRef p1 As MOD_HelicalPileResults.PYresponse, ByRef F As Double)
            If p1.P IsNot Nothing Then
                For k As Integer = 0 To p1.P.GetUpperBound(0)
                    p1.P(k) *= F
                Next
            End If

        End Sub
        ''' <summary>
        ''' Scales P by F and y by F2 at the same indices, so y must be at least as long as P.
        ''' </summary>
        Public Sub MultiplyPY(ByRef p1 As MOD_HelicalPileResults.PYresponse, ByRef F As Double, ByRef F2 As Double)
            If p1.P IsNot Nothing Then
                For k As Integer = 0 To p1.P.GetUpperBound(0)
                    p1.P(k) *= F
                    p1.y(k) *= F2
                Next
            End If

        End Sub
        ''' <summary>
        ''' Both factors reset to 1 first, so a single-plate pile (upper bound 0) returns with both
        ''' at 1. When compression cylinder mode governs, only plate 0 keeps Temp1factor. When
        ''' tension cylinder mode governs, only the last plate keeps Temp2factor. Example with
        ''' plates 0..2 and both modes governing: plate 0 → (1,0), plate 1 → (0,0), plate 2 → (0,1).
        ''' </summary>
        Public Sub SetActiveFactorsForPYplateResponse(ByRef i As Integer, ByRef j As Integer, ByRef Temp1factor As Double, ByRef Temp2factor As Double, ByRef ActivePile As MOD_Helical.Helical_Pile, ByRef pileResults As MOD_HelicalPileResults.HelicalPileResults)
            Temp1factor = 1
            Temp2factor = 1
            If ActivePile.MyPlates.GetUpperBound(0) = 0 Then Exit Sub

            Dim ZmaxIndex As Integer = ActivePile.MyPlates.GetUpperBound(0)
            If pileResults.FXcylinderMethod_ULT(i) < pileResults.FXindividualPlate_ULT(i) Then
                If j > 0 Then
                    Temp1factor = 0
                End If
            End If
            If pileResults.FXcylinderMethod_Tension_ULT(i) < pileResults.FXindividualPlateTension_ULT(i) Then
                If j < ZmaxIndex Then
                    Temp2factor = 0
                End If
            End If
        End Sub
        ''' <summary>
        ''' Collects the plate's soil inputs at i. Kr is Esoil scaled by the disturbance factor, and
        ''' the unload–reload stiffness rEur is Kr times EurRatio. Example: Esoil 20000 and factor
        ''' 0.8 give Kr 16000, and EurRatio 3 gives rEur 48000. Callers pass dSum = 0, so sigmav
        ''' equals plateResults.Ah.
        ''' </summary>
        Private Sub SetPYresponse_Plate(ByRef i As Integer, ByRef P As MOD_HelicalPileResults.PYresponse, ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef sigmaStress As Double, ByRef dSum As Double, ByRef TensileFactor As Double, ByRef SoilSprings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef MaxRmva As Double, ByRef isCompressionZone As Boolean, ByRef Iuplift As Boolean, ByRef Ocr As Double, ByRef ActivePile As MOD_Helical.Helical_Pile)
            Dim Kr As Double = plateResults.Esoil(i)
            Kr *= TensileFactor
            Dim rEur As Double = Kr * plateResults.MySL(i).EurRatio
            Dim v As Double = plateResults.MySL(i).PoissonRatio
            Dim sigmav As Double = plateResults.Ah + dSum
            Dim Depth As Double = plateResults.D
            Dim Pref As Double = plateResults.MySL(i).Pref
            Dim fmax As Double = plateResults.V_SVE(i)

            Dim SofteningModel As Integer = plateResults.MySL(i).Model
            Dim Exponent As Double = SoilSprings.Settlement_EXP_Rf
            Dim eRF As Double = plateResults.MySL(i).eRF
            Dim rF As Double = plateResults.MySL(i).rF
            Dim TransferProfile As Integer = 0
            Dim Nr As Integer = SoilSprings.SettlementAnalysisCurves
            ' Same selection rule as the shaft: SettlementAnalysisCurves 1, install method 1, 2 or
            ' 16 and soil type other than 16 switch to PileCapacity.Oneil_Reese_SetTipCurve;
            ' everything else uses the plate base routine.
            If Nr = 1 Then
                If ActivePile.PileInstallMethod = 2 Or ActivePile.PileInstallMethod = 1 Or ActivePile.PileInstallMethod = 16 Then
                    If plateResults.MySL(i).SoilType <> 16 Then
                        TransferProfile = 1
                    End If
                End If
            End If

            If TransferProfile = 0 Then
                ' Arguments bind by position, so MaxRmva fills the callee's fmax parameter, fmax
                ' fills its dsum parameter, and rEur arrives as Seta.
                SetPYresponse_PlateBase(i, P, SofteningModel, sigmaStress, Kr, MaxRmva, fmax, Pref, sigmav, Depth, v, Exponent, eRF, rF, isCompressionZone, Iuplift, Ocr, rEur)
            ElseIf TransferProfile = 1 Then
                PileCapacityMethods.PileCapacity.Oneil_Reese_SetTipCurve(P, sigmaStress, Depth, plateResults.MySL(i), CountryLookup.Project3D.GeneralInfo)
            End If
        End Sub
        ''' <summary>
        ''' A zero capacity gives a zero-force curve: P comes from ReDim and stays all zeros, while
        ''' y rises as Depth·(j/N)^1.5. Otherwise SofteningModel picks the curve type: 0 is linear,
        ''' 3 is exponential with creep, and any other value is exponential. The past-pressure
        ''' adjustment is applied last, whichever branch ran.
        ''' </summary>
        Private Sub SetPYresponse_PlateBase(ByRef i As Integer, ByRef P As MOD_HelicalPileResults.PYresponse, ByRef SofteningModel As Integer, ByRef sigmaStress As Double, ByRef Kr As Double, ByRef fmax As Double, ByRef dsum As Double, ByRef Pref As Double, ByRef sigmav As Double, ByRef Depth As Double, ByRef v As Double, ByRef Exponent As Double, ByRef eRF As Double, ByRef rF As Double, ByRef IsCompressed As Boolean, ByRef ISpast As Boolean, ByRef Ocr As Double, ByVal Seta As Double)
            If sigmaStress = 0 Then

                ' The point count is Depth over the first rebar diameter, rounded to an Integer
                ' and at least 3. Example: Depth 0.3 and diameter 0.02 give 15 points; then y(5) =
                ' 0.3·(1/3)^1.5 ≈ 0.058 and y(15) = 0.3.
                Dim Npoints As Integer = Max(Depth / MOD_Concrete.Rebars(0).Diameter, 3)
                ReDim P.P(Npoints + 0)
                ReDim P.y(Npoints + 0)
                P.y(Npoints) = Depth
                For j As Integer = 0 To Npoints - 1
                    P.y(j) = P.y(Npoints) * (j / Npoints) ^ 1.5
                Next
            ElseIf SofteningModel = 0 Then
                SetPYresponse_Linear_Plate(P, sigmaStress, fmax, Kr, sigmav, Depth, v, IsCompressed)
            ElseIf SofteningModel = 3 Then
                SetPYresponse_ExponentialCreep_Plate(P, sigmaStress, Kr, fmax, dsum, Pref, sigmav, Depth, v, Exponent, eRF, rF, IsCompressed)
            Else
                SetPYresponse_Exponential_Plate(P, sigmaStress, Kr, fmax, dsum, Pref, sigmav, Depth, v, Exponent, IsCompressed)
            End If


            If ISpast And Ocr > 0 Then
                AdjustPYresponseForOCR(P, Ocr, Seta, sigmav, Depth, v)
            End If
        End Sub
        ''' <summary>
        ''' Reads the load levels already in P (points 1 to second-to-last) and computes each
        ''' displacement through the exponential strain model, an equivalent modulus and
        ''' circular-footing settlement. Point 0 is forced to the origin, and the last point gets a
        ''' fixed y and P. Parameters bind by position from the caller.
        ''' </summary>
        Private Sub SetPYresponse_Exponential_Plate(ByRef P As MOD_HelicalPileResults.PYresponse, ByRef SigmaStress As Double, ByRef Pref As Double, ByRef Exponent As Double, ByRef rF As Double, ByRef fmax As Double, ByRef Kr As Double, ByRef pileDiameter As Double, ByRef V As Double, ByRef eRF As Double, ByRef IsCompressed As Boolean)

            Dim Du As Double
            ' eRF is clamped to [0.1, 1]; for example 1.4 becomes 1 and 0.05 becomes 0.1.
            Dim sud As Double = Max(Min(1, eRF), 0.1)
            ' The initial strain state uses the final stress level, SigmaStress / Kr + rF, while
            ' each loop step uses its own P(j) / Kr + rF.
            Dim Eini As Double = SigmaStress / Kr + rF
            Dim sigma As Double
            Dim Sref As Double = 1
            Dim Er As Double
            Dim Ef As Double
            Dim iZMAX As Integer = P.P.GetUpperBound(0)
            P.P(0) = 0
            P.y(0) = 0
            For j As Integer = 1 To iZMAX - 1
                sigma = P.P(j) / Kr
                Ef = sigma + rF

                Du = ExponentialModel_Strain(Pref, sud, Ef, rF, Eini, Sref)

                Er = ExponentialModel_EquivalentE(Ef, rF, 0, Du)

                P.y(j) = CircularFooting_Settlement(sigma, Er, pileDiameter, V)

            Next
            ' The last displacement extends the previous one by Exponent. When IsCompressed is
            ' set, it is also raised to at least 1.5 diameters: previous y 0.02 and Exponent 3
            ' give 0.06, and a diameter of 0.3 raises it to Max(0.06, 0.45) = 0.45.
            P.y(iZMAX) = P.y(iZMAX - 1) * Exponent

            If IsCompressed Then P.y(iZMAX) = Max(P.y(iZMAX), pileDiameter * 1.5)
            ' The last load becomes exactly SigmaStress, whatever value it was seeded with.
            P.P(iZMAX) = SigmaStress

        End Sub

    End Class
End Module
