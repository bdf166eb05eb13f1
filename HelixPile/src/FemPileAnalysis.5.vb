' Computes curve radius, bending stress, axial stress and combined stress checks for each point of
' a pipe laid along a drilled alignment, for steel or HDPE sections, and also computes minimum
' drilling-fluid pressures. Results are stored in each AlignmentPoint of a StageResult, mostly in
' its INST record, and each routine reads fields that an earlier one wrote. SetCurveRadiusValues
' fills INST.Length. PerformBendingAnalysis turns that into INST.BendingStress and INST.Overload.
' PerformCombinedStressAnalysis then sets Pressure, Eccentricity and Flexure and hands off to
' SetStressChecksSteel or SetHDPEstressChecks. The section type comes from the page entry matched
' by the alignment's UtilitySectionTag: 0 means steel, 1 means HDPE, and any other value skips the
' type-specific work.
Partial Module FemPileAnalysis
    Partial Public Class CalculationInputs

        '*********************************************************************************************************************
        '    SECTION REGION: General
        '*********************************************************************************************************************

        '*********************************************************************************************************************
        '    END REGION: General
        '*********************************************************************************************************************
#Region "Semantic Tags and utility functions"

        ''' <summary>
        ''' Returns a normal stress on a curved stretch. The pressure differences give IP_Annulus,
        ''' which together with DrillingPint and Rmin gives the length Ln_BaseLengthXSE. tPmax
        ''' divided by that length is the ratio xNval used in the tanh and cosh terms. The result is
        ''' Rmin·FnoNormstressVersusTheta − Pint·|cos(θ/2)|·Q_Newmark, divided by Sf0.
        ''' </summary>
        Public Function NormalStressCurvedSection(ByRef Rcurve As Double, ByRef ThetaToAR As Double _
                                                  , ByRef DrillingPint As Double, ByRef DeltaPsoil As Double _
                                                  , ByRef DeltaPmin As Double, ByRef tPmax As Double, ByRef Rmin As Double _
                                                  , ByRef Pint As Double) As Double


            Dim xNval, Sf0, Sf1, annx, aniim As Double
            Dim FnoNormstressVersusTheta, Q_Newmark, IP_Annulus, Ln_BaseLengthXSE As Double

            ' Soil pressure due to drilling forces, pointing outwards, as per Newmark solution for convex surfaces
            FnoNormstressVersusTheta = Rcurve * (1 - Math.Abs(Math.Cos(ThetaToAR / 2)))

            ' If DeltaPsoil is less than DeltaPmin, raising the negative base to 2.5 gives NaN.
            ' The NaN passes through Ln_BaseLengthXSE into Sf0, the Sf0 > 0 test below is then
            ' False, and the function returns 0.
            IP_Annulus = 1.25 * (DeltaPsoil - DeltaPmin) ^ 2.5 * (DeltaPmin / 2)

            Ln_BaseLengthXSE = (DrillingPint * IP_Annulus / Rmin) ^ 0.5

            ' xNval is the dimensionless ratio of tPmax to the base length; the tanh and cosh
            ' terms both use half of it.
            xNval = tPmax / Ln_BaseLengthXSE
            annx = 2.5 * tPmax
            aniim = 0.5 * Ln_BaseLengthXSE

            Sf0 = annx - aniim * GeometryHelpers.tanh(xNval / 2)
            Q_Newmark = 3 * tPmax ^ 2 - Ln_BaseLengthXSE ^ 2 * (1 - 1 / Math.Cosh(xNval * 0.5))
            ' Sf1 starts at 0, so a zero, negative or NaN Sf0 returns 0 instead of being used as a
            ' denominator.
            Sf1 = 0
            If Sf0 > 0 Then
                ' With ThetaToAR = 0, |cos 0| = 1 makes FnoNormstressVersusTheta zero, so the
                ' result reduces to −Pint·Q_Newmark/Sf0.
                Sf1 = (Rmin * FnoNormstressVersusTheta - Pint * Math.Abs(Math.Cos(ThetaToAR / 2)) * Q_Newmark) / Sf0
            End If

            Return Sf1
        End Function

#End Region

#Region "Vertical curve radius routines and bending radius"

        ''' <summary>
        ''' Fills INST.Length with the bending radius for each interior point, indexes 1 to Count−2.
        ''' The two end points are left untouched, and nothing happens with two or fewer points.
        ''' There are three paths: points that pass both straightness tests, other points when
        ''' vertical profiles are in use, and a plain three-point circumradius otherwise. With
        ''' vertical profiles, INST.Mass holds the valley-curve radius at the point's depth,
        ''' INST.Normal holds the radius of the polyline itself, and INST.Length holds their
        ''' combination.
        ''' </summary>
        Public Sub SetCurveRadiusValues(ByRef MyEL As StageResult, ByRef MyT As ProjectInfoHelper.ProjectInfo2, ByRef MyM As CountryLookup.ProjectModel, ByRef MyALG As AlignmentModule.Alignment)

            If MyEL.Points.Count > 2 Then
                ' calculating curve radius per point
                Dim MidNumberOfPointsOfInternalDivision As Integer = MyEL.Points.Count - 2
                Dim index As Integer
                For index = 1 To MidNumberOfPointsOfInternalDivision Step 1

                    '   check if points are collinear, in which case there is no curved reinforcement
                    If AreNodesCollinear(MyEL.Points(index - 1).Position, MyEL.Points(index).Position, MyEL.Points(index + 1).Position, 12) _
                        AndAlso GeometryHelpers.PointBelongsToLine(MyEL.Points(index - 1).Position, MyEL.Points(index + 1).Position, MyEL.Points(index).Position, 5) Then
                        ' line is collinear - no curvature
                        MyEL.Points(index).INST.Length = 0
                        MyEL.Points(index).INST.Mass = 0
                        MyEL.Points(index).INST.Normal = 0

                        ' Even a straight point takes the radius of the first valley curve
                        ' (TYPE_GENERAL > 0) found at its depth, stored in both Mass and Length.
                        ' With no match both stay 0, and PerformBendingAnalysis then gives zero
                        ' bending stress for this point.
                        If MyALG.UseVerticalProfiles Then
                            ' finding at which valley curve is lying
                            Dim INTnrs As List(Of PairItemModule.PairItemSelection) = MyALG.FindMatchingVerticalProfile(MyEL.Points(index).Depth)
                            MyEL.Points(index).INST.Mass = 0
                            If INTnrs IsNot Nothing Then
                                If INTnrs.Count > 0 Then
                                    For Each intz As PairItemModule.PairItemSelection In INTnrs
                                        ' Matches are scanned in list order and the loop stops at
                                        ' the first valley curve, so any later matches do not
                                        ' count.
                                        If MyALG.VerticalProfiles.Item(intz.ItemId).Lines.Item(intz.StartValue).TYPE_GENERAL > 0 Then
                                            ' valley curve
                                            MyEL.Points(index).INST.Mass = MyALG.VerticalProfiles.Item(intz.ItemId).Lines.Item(intz.StartValue).Radius
                                            MyEL.Points(index).INST.Length = MyEL.Points(index).INST.Mass

                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                        End If

                    ElseIf MyALG.UseVerticalProfiles Then

                        ' finding at which valley curve is lying
                        Dim INTnrs As List(Of PairItemModule.PairItemSelection) = MyALG.FindMatchingVerticalProfile(MyEL.Points(index).Depth)
                        ' Mass is cleared first, so a point with no valley-curve match keeps 0,
                        ' which the branch below reads as no vertical curve.
                        MyEL.Points(index).INST.Mass = 0
                        If INTnrs IsNot Nothing Then
                            If INTnrs.Count > 0 Then
                                For Each intz As PairItemModule.PairItemSelection In INTnrs
                                    If MyALG.VerticalProfiles.Item(intz.ItemId).Lines.Item(intz.StartValue).TYPE_GENERAL > 0 Then
                                        ' valley curve
                                        MyEL.Points(index).INST.Mass = MyALG.VerticalProfiles.Item(intz.ItemId).Lines.Item(intz.StartValue).Radius

                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                        ' A point that fails the cross-product test but still lies on the line at
                        ' precision 5 counts as straight. Its own radius is 0, and Length takes
                        ' the valley radius alone, which is 0 when there is none.
                        If GeometryHelpers.PointBelongsToLine(MyEL.Points(index - 1).Position, MyEL.Points(index + 1).Position, MyEL.Points(index).Position, 5) Then
                            ' line is collinear - no curvature
                            MyEL.Points(index).INST.Normal = 0
                            MyEL.Points(index).INST.Length = MyEL.Points(index).INST.Mass
                        Else
                            ' line is curved
                            Dim CircleCenter As New SlabReinforcement.SlabPoint
                            Dim RadiusA As Double

                            ' The radius of the circle through the previous, current and next
                            ' points comes back through the RadiusA argument.
                            Call GeometryHelpers.Circle_FindRadiusAndCenterFrom3Points(MyEL.Points(index - 1).Position, MyEL.Points(index).Position, MyEL.Points(index + 1).Position, CircleCenter, RadiusA)
                            MyEL.Points(index).INST.Normal = RadiusA

                            If MyEL.Points(index).INST.Mass = 0 Then
                                ' no valley curve is vertically intercepting
                                MyEL.Points(index).INST.Length = MyEL.Points(index).INST.Normal
                            ElseIf MyEL.Points(index).INST.Normal > 1 Then
                                ' The two radii are combined as 1/L² = 1/N² + 1/M², so the sharper
                                ' curve dominates. For N = 3 and M = 4, sqrt(9·16/(9+16)) =
                                ' sqrt(5.76) = 2.4. The combination is applied only when Normal
                                ' exceeds 1; otherwise Length takes Normal alone.
                                MyEL.Points(index).INST.Length = Math.Sqrt(
                                    (MyEL.Points(index).INST.Normal ^ 2 * MyEL.Points(index).INST.Mass ^ 2) /
                                    (MyEL.Points(index).INST.Normal ^ 2 + MyEL.Points(index).INST.Mass ^ 2)
                                        )
                            Else
                                MyEL.Points(index).INST.Length = MyEL.Points(index).INST.Normal
                            End If
                        End If
                    Else

                        ' Without vertical profiles, a point that is not straight gets the
                        ' circumradius of itself and its two neighbours from CalculateCurveRadius.
                        MyEL.Points(index).INST.Length = CalculateCurveRadius(MyEL.Points(index - 1).Position, MyEL.Points(index).Position, MyEL.Points(index + 1).Position)

                    End If

                Next
            End If
        End Sub

        ''' <summary>
        ''' Converts each interior point's bending radius INST.Length into a bending stress; end
        ''' points, and alignments with two or fewer points, are not touched. The modulus starts as
        ''' the first steel entry of CountryLookup.Project3D and is replaced by the section's E when
        ''' a page entry matches UtilitySectionTag. That entry's TYPE selects the branch, and any
        ''' value other than 0 or 1 writes nothing. The neutral-axis distance passed to
        ''' PipeBendingStress is the point's own Mass field, not INST.Mass.
        ''' </summary>
        Public Sub PerformBendingAnalysis(ByRef MyEL As StageResult, ByRef BorePipeECONDrePipeConduit As ProjectInfoHelper.ProjectInfo2, ByRef MyT As CountryLookup.ProjectModel,
                                          ByRef MyALG As AlignmentModule.Alignment)


            If MyEL.Points.Count > 2 Then
                ' CALCULATING Bending stress PER POINT FOR ALL SECTIONS

                Dim TheYoung As Double = CountryLookup.Project3D.Steel(0).E
                Dim pMB As PageCache.Entry = PageCache.Entry.ReturnFromTag(MyT.PageEntries, MyALG.UtilitySectionTag)
                '   set type of section
                Dim Timeline As Integer = 0
                If pMB IsNot Nothing Then
                    TheYoung = pMB.Section.E
                    Timeline = pMB.TYPE
                End If

                Select Case Timeline
                    Case 0
                        ' steel section
                        Dim MidNumberOfPointsOfInternalDivision, index As Integer

                        MidNumberOfPointsOfInternalDivision = MyEL.Points.Count - 2
                        For index = 1 To MidNumberOfPointsOfInternalDivision Step 1
                            ' set bending stress on that section
                            If MyEL.Points(index).INST.Length = 0 Then
                                MyEL.Points(index).INST.BendingStress = 0
                            Else
                                MyEL.Points(index).INST.BendingStress = PipeBendingStress(
                                    TheYoung, MyEL.Points(index).INST.Length, MyEL.Points(index).Mass, BorePipeECONDrePipeConduit)
                            End If
                            'SAVE STRESS FOR NEXT CONTROL PHASE
                            MyEL.Points(index).INST.Overload = MyEL.Points(index).INST.BendingStress
                        Next

                    ' Case 1 is reached only when pMB was found, because Timeline stays 0
                    ' otherwise, so pMB.Reference is set here. The material is looked up by that
                    ' reference and cloned before its moduli are scaled.
                    Case 1
                        ' HDPE section
                        Dim MatIndex As Integer = MaterialData.Material.ReturnIndexFromTag(MyT.Materials, pMB.Reference)
                        Dim p As MaterialData.Material = MyT.Materials(MatIndex).Clone()

                        ' Three instants are built by adding an offset to the default Date value
                        ' and converting it to an OLE Automation day number: a fixed reference,
                        ' the end of installation after HDPE_InstallTimeHours hours, and the end
                        ' of the design life after HDPE_DesignLife years rounded by CInt.
                        Dim MyStartingZero As Date = Nothing
                        MyStartingZero = MyStartingZero.AddYears(1969)
                        Dim tToday As Double = MyStartingZero.ToOADate
                        Dim MyInstallEnd As Date = Nothing
                        MyInstallEnd = MyInstallEnd.AddHours(HDPE_InstallTimeHours)
                        Dim LogEvents As Double = MyInstallEnd.ToOADate
                        Dim MyDesignEnd As Date = Nothing
                        MyDesignEnd = MyDesignEnd.AddYears(CInt(HDPE_DesignLife))
                        Dim SanFrancisco As Double = MyDesignEnd.ToOADate

                        ' GetChangeRatioFromEref turns the reference instant and each end instant
                        ' into a modulus ratio: Vrato1 for the installation period and Vrato2 for
                        ' the design life.
                        Dim Vrato1 As Double = p.GetChangeRatioFromEref(tToday, LogEvents)
                        Dim Vrato2 As Double = p.GetChangeRatioFromEref(tToday, SanFrancisco)

                        Dim MidNumberOfPoints, index2 As Integer
                        MidNumberOfPoints = MyEL.Points.Count - 2
                        For index2 = 1 To MidNumberOfPoints Step 1
                            ' The point's own Overload and Pull fields, not the INST ones, select
                            ' the material points. Their moduli, scaled by Vrato1 and Vrato2, give
                            ' the installation and design-life stresses.
                            Dim Pv_pipe As MaterialData.MaterialPoint = p.ReturnMaterialPointAtTemperature(MyEL.Points(index2).Overload)
                            Dim Pv_PipeAT50y As MaterialData.MaterialPoint = p.ReturnMaterialPointAtTemperature(MyEL.Points(index2).Pull)
                            Pv_pipe.Modulus *= Vrato1
                            Pv_PipeAT50y.Modulus *= Vrato2

                            If MyEL.Points(index2).INST.Length = 0 Then
                                MyEL.Points(index2).INST.BendingStress = 0
                                MyEL.Points(index2).INST.Overload = 0
                            Else
                                MyEL.Points(index2).INST.BendingStress = PipeBendingStress(
                                    Pv_pipe.Modulus, MyEL.Points(index2).INST.Length, MyEL.Points(index2).Mass, BorePipeECONDrePipeConduit)
                                ' For HDPE, INST.Overload holds the stress computed with the
                                ' design-life modulus, which SetHDPEstressChecksAtPT later
                                ' compares with the long-term tensile allowable. In the steel
                                ' branch it is simply a copy of the bending stress.
                                MyEL.Points(index2).INST.Overload = PipeBendingStress(
                                    Pv_PipeAT50y.Modulus, MyEL.Points(index2).INST.Length, MyEL.Points(index2).Mass, BorePipeECONDrePipeConduit)
                            End If
                        Next

                End Select
            End If
        End Sub
#End Region


        ''' <summary>
        ''' Sets axial and combined load values at every point, including the two end points, then
        ''' runs the steel or HDPE checks for this stage. ReturnFirstActiveStage(CurrentStage)
        ''' decides which checks apply: installation only, operation only, or both.
        ''' </summary>
        Public Sub PerformCombinedStressAnalysis(ByRef MyEL As StageResult, ByRef BorePipeECONDrePipeConduit As ProjectInfoHelper.ProjectInfo2,
                                                 ByRef MyALG As AlignmentModule.Alignment, ByRef MyM As CountryLookup.ProjectModel, ByRef CurrentStage As Integer, Optional TrueStressOverrideLimitedConstruction As Boolean = False)
            Dim bInst, bOpr As Boolean
            Dim MyMB As PageCache.Entry = PageCache.Entry.ReturnFromTag(MyM.PageEntries, MyALG.UtilitySectionTag)
            '   set type of section
            Dim Timeline As Integer = 0
            If MyMB IsNot Nothing Then
                Timeline = MyMB.TYPE
            End If

            Dim timef As Integer = MyALG.ReturnFirstActiveStage(CurrentStage)
            bInst = False
            bOpr = False

            ' If the current stage is the first active stage, both checks run. Otherwise, if the
            ' result's stage number MyN equals the first active stage, only installation runs; any
            ' other case runs only operation. Example: first active 2 and CurrentStage 2 gives
            ' both; first active 2, CurrentStage 5 and MyN 2 gives installation only.
            If timef = CurrentStage Then
                bInst = True
                bOpr = True
            ElseIf MyEL.MyN = timef Then
                bInst = True

            Else
                bOpr = True

            End If

            Dim ST As SteelBeamXml.SteelBeamSection
            ST = New SteelBeamXml.SteelBeamSection
            ' The steel section obtained here supplies the area that divides every point's axial
            ' load, for HDPE sections as well as steel.
            ST = GetSteelBeamFromSubwayAlignment(MyALG, MyM)

            For index As Integer = 0 To MyEL.Points.Count - 1 Step 1
                ' DETERMINING COMBINED STRESS PER POINT FOR ALL SECTIONS
                MyEL.Points(index).INST.Pressure = PipeAxialStress(ST, MyEL.Points(index).INST.Diameter, BorePipeECONDrePipeConduit)
                ' Eccentricity takes the larger of ReturnPe() plus the point's Utilization and the
                ' point's Moment; Flexure adds INST.Ratio to that same sum instead. Eccentricity
                ' feeds the installation check and Flexure the operation check, so both must be
                ' set before the check routines below run.
                MyEL.Points(index).INST.Eccentricity = Math.Max(MyEL.Points(index).INST.ReturnPe() + MyEL.Points(index).Utilization, MyEL.Points(index).Moment)
                MyEL.Points(index).INST.Flexure = MyEL.Points(index).INST.ReturnPe() + MyEL.Points(index).Utilization + MyEL.Points(index).INST.Ratio
            Next index

            ' Temperature stress is added only when an operation check will run. It comes after
            ' the per-point values above and before the checks.
            If TemperatureCalc > 0 And bOpr Then
                AddTemperatureStress(MyMB, MyEL, MyM)
            End If
            ' Any Timeline other than 0 or 1 leaves the check results as they were.
            Select Case Timeline
                Case 0
                    Call SetStressChecksSteel(MyEL, ST, MyM, bInst, bOpr, TrueStressOverrideLimitedConstruction)
                Case 1
                    Call SetHDPEstressChecks(MyEL, MyMB, MyM, bInst, bOpr)
            End Select

        End Sub

#Region "Sub functions"

        ''' <summary>
        ''' Returns the radius of the circle through three points as abc / (4·Area), with the area
        ''' from Heron's formula. For sides 3, 4 and 5: s = 6, Area = sqrt(6·3·2·1) = 6, and the
        ''' radius is 60/24 = 2.5. Exactly collinear points give Area 0 and an infinite radius; two
        ''' coincident points give 0/0, which is NaN. Rounding on nearly collinear points can make
        ''' the product under the root slightly negative, which also gives NaN.
        ''' </summary>
        Public Function CalculateCurveRadius(A As SlabReinforcement.SlabPoint, B As SlabReinforcement.SlabPoint, C As SlabReinforcement.SlabPoint) As Double

            Dim A1, B1, C1, s, Area As Double

            A1 = GeometryHelpers.Node_Distance(B, C)
            B1 = GeometryHelpers.Node_Distance(A, C)
            C1 = GeometryHelpers.Node_Distance(A, B)

            s = (A1 + B1 + C1) / 2
            Area = Math.Sqrt(s * (s - A1) * (s - B1) * (s - C1))

            CalculateCurveRadius = A1 * B1 * C1 / (4 * Area)
        End Function

        ''' <summary>
        ''' Compares |AB × AC|, which equals |AB|·|AC|·sin of the angle at A, with the mean of |AB|
        ''' and |AC| times FactorD1e3/1000. Example: A (0,0,0), B (1,0,0) and C (2,0.001,0) give a
        ''' cross product of length 0.001. The mean length is about 1.5, so with factor 12 the limit
        ''' is 0.018 and the points count as collinear.
        ''' </summary>
        Public Function AreNodesCollinear(A As SlabReinforcement.SlabPoint, B As SlabReinforcement.SlabPoint, C As SlabReinforcement.SlabPoint, FactorD1e3 As Double) As Boolean

            ' Returns = TRUE if collinear
            ' Return = FALSE if they DONT lie on a straight line

            Dim VectorAB As New SlabReinforcement.SlabPoint
            Dim VectorAC As New SlabReinforcement.SlabPoint
            AreNodesCollinear = False

            VectorAB.X = B.X - A.X
            VectorAB.Y = B.Y - A.Y
            VectorAB.Z = B.Z - A.Z

            VectorAC.X = C.X - A.X
            VectorAC.Y = C.Y - A.Y
            VectorAC.Z = C.Z - A.Z

            Dim CrossP As SlabReinforcement.SlabPoint
            CrossP = New SlabReinforcement.SlabPoint(VectorAB.Y * VectorAC.Z - VectorAB.Z * VectorAC.Y,
                                              VectorAB.Z * VectorAC.X - VectorAB.X * VectorAC.Z,
                                              VectorAB.X * VectorAC.Y - VectorAB.Y * VectorAC.X)

            Dim distanceCrossPdotCrossP As Double = Math.Sqrt(CrossP.X ^ 2 + CrossP.Y ^ 2 + CrossP.Z ^ 2)
            Dim distanceAB As Double = Math.Sqrt(VectorAB.X ^ 2 + VectorAB.Y ^ 2 + VectorAB.Z ^ 2)
            Dim distanceAC As Double = Math.Sqrt(VectorAC.X ^ 2 + VectorAC.Y ^ 2 + VectorAC.Z ^ 2)

            ' Similarly use average of the 2 distances with mult factor
            Dim DistValueToReturnCollinear As Double = (distanceAB + distanceAC) / 2 * FactorD1e3 / 1000

            AreNodesCollinear = If(distanceCrossPdotCrossP <= DistValueToReturnCollinear, True, False)

        End Function

        ''' <summary>
        ''' Returns distance × E × Ratio / radius; the factor 2 and Scale appear in both numerator
        ''' and denominator and cancel. Example: distance 0.25, E 200000, Ratio 1 and radius 500
        ''' give 100. A zero radius divides by zero, which is why callers skip points with
        ''' INST.Length = 0.
        ''' </summary>
        Public Function PipeBendingStress(ByRef TheYoung As Double, ByRef TheCurveRadius As Double,
                                          ByRef TheDistanceToNA As Double, ByRef BorePipeECONDrePipeConduit As ProjectInfoHelper.ProjectInfo2) As Double
            ' Straight Beam Theory

            PipeBendingStress = TheDistanceToNA * 2 * BorePipeECONDrePipeConduit.Scale * TheYoung * BorePipeECONDrePipeConduit.Ratio /
                                (2 * TheCurveRadius * BorePipeECONDrePipeConduit.Scale)


        End Function

        ' General Axial Stress 
        ' Valid for all section types
        Public Function PipeAxialStress(ByRef BorePipeECONDrePipeConduit As SteelBeamXml.SteelBeamSection, ByRef TheUniformAxialPipeLoad As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            ' Axial stress is the load divided by the steel section area A; for a load of 1000 and
            ' A of 50 the result is 20.
            Return TheUniformAxialPipeLoad / BorePipeECONDrePipeConduit.A
        End Function

#End Region

#Region "Stress checks functions"

        ''' <summary>
        ''' Refers EXCLUSIVELY to steel sections.
        ''' </summary>
        ''' <param name="MyEL"></param>
        ''' <param name="BorePipeECONDrePipeConduit"></param>
        ''' <param name="MyM"></param>
        ''' <param name="ShouldCheckFirstTerm"></param>
        ''' <param name="ShouldCheckSecondTerm"></param>
        ''' <param name="TrueStressOverrideLimitedConst"></param>
        ''' <remarks></remarks>
        Public Sub SetStressChecksSteel(ByRef MyEL As StageResult, ByRef BorePipeECONDrePipeConduit As SteelBeamXml.SteelBeamSection, ByRef MyM As CountryLookup.ProjectModel, ByVal ShouldCheckFirstTerm As Boolean,
                           ByVal ShouldCheckSecondTerm As Boolean, ByVal TrueStressOverrideLimitedConst As Boolean)
            ' Runs the steel checks at every point. The installation term writes INST.Utilization.
            ' The operation term writes INST.Width, INST.Extent and their maximum INST.Velocity.
            ' Every point then gets StressCheckMax = max(Utilization, Velocity). A term that is
            ' not requested leaves its fields holding earlier values, and those values still feed
            ' StressCheckMax.
            Dim MyTmin_sec, i, MidNumberOfPointsOfInternalDivision As Integer


            If ShouldCheckFirstTerm Then
                ' Steel section

                MidNumberOfPointsOfInternalDivision = MyEL.Points.Count - 1
                For i = 0 To MidNumberOfPointsOfInternalDivision Step 1
                    ' First Case Term
                    MyEL.Points(i).INST.Utilization =
                        ANSI_CombinedCheckAtPointInstallation(BorePipeECONDrePipeConduit, MyEL.Points(i).INST.Eccentricity,
                                                      MyEL.Points(i).INST.Pressure,
                                                      MyEL.Points(i).INST.BendingStress, MyM.GeneralInfo)

                Next

            End If

            If ShouldCheckSecondTerm Then

                ' MyTmin_sec goes to CEPA_StressChecks as 1, or as 2 when the limited-construction
                ' override is requested.
                MyTmin_sec = 1
                If TrueStressOverrideLimitedConst Then
                    MyTmin_sec = 2
                End If

                ' Second Case Term
                MidNumberOfPointsOfInternalDivision = MyEL.Points.Count - 1
                For i = 0 To MidNumberOfPointsOfInternalDivision Step 1
                    ' The operation term reuses the installation formula, with INST.Flexure as the
                    ' hoop-pressure argument and INST.Span in the axial-stress slot.
                    MyEL.Points(i).INST.Width = ANSI_CombinedCheckAtPointInstallation(BorePipeECONDrePipeConduit,
                                                               MyEL.Points(i).INST.Flexure,
                                                               MyEL.Points(i).INST.Span,
                                                               MyEL.Points(i).INST.BendingStress, MyM.GeneralInfo)
                    MyEL.Points(i).INST.Extent =
                        CEPA_StressChecks(MyEL.Points(i), BorePipeECONDrePipeConduit, 0.2, BorePipeECONDrePipeConduit.E, MyM.GeneralInfo, MyTmin_sec)
                    ' Velocity keeps the larger of the two operation ratios, so either one can
                    ' govern the point.
                    MyEL.Points(i).INST.Velocity = Math.Max(MyEL.Points(i).INST.Width, MyEL.Points(i).INST.Extent)
                Next

            End If

            MidNumberOfPointsOfInternalDivision = MyEL.Points.Count - 1
            For i = 0 To MidNumberOfPointsOfInternalDivision Step 1
                MyEL.Points(i).INST.StressCheckMax = Math.Max(MyEL.Points(i).INST.Utilization, MyEL.Points(i).INST.Velocity)
            Next

        End Sub

        ''' <summary>
        ''' Refers EXCLUSIVELY to steel sections.
        ''' </summary>
        ''' <param name="ST"></param>
        ''' <param name="LongtermSurcharges"></param>
        ''' <param name="SteelPermanentStress"></param>
        ''' <param name="BendingStress"></param>
        ''' <param name="BorePipeECON"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ANSI_CombinedCheckAtPointInstallation(ByRef ST As SteelBeamXml.SteelBeamSection, ByRef LongtermSurcharges As Double, ByRef SteelPermanentStress As Double, ByRef BendingStress As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            ' Returns the largest of several interaction terms for one steel point.
            ' LongtermSurcharges is the external pressure used in the hoop stress p·D/(2t),
            ' SteelPermanentStress is the axial stress, and BendingStress is the bending stress.
            ' Allowable bending comes from ANSI_2000_fb, allowable hoop buckling stress from
            ' ANSI_Buckling_Fc, and the yield-based allowable is Fy·Ratio.
            Dim facVal_bottomB As Double
            Dim fb, fc, hoopStress, sig_ba_ST As Double

            ' 1. All three terms in units of pressure 
            ' ST:    REFERS TO STEEL ONLY

            facVal_bottomB = ANSI_2000_fb(ST, BorePipeECON)

            ' Steel section
            fc = ANSI_Buckling_Fc(ST, BorePipeECON)


            ' Steel section
            hoopStress = (LongtermSurcharges * ST.D / (2 * ST.tP))
            sig_ba_ST = ST.Fy * BorePipeECON.Ratio
            fb = SteelPermanentStress
            ' hoopStress is p·D/(2t). For example, p 1, D 500 and t 10 give 25. In metric units it is
            ' divided by Scale².
            If BorePipeECON.UnitSystem = 1 Then
                hoopStress = hoopStress * (1 / BorePipeECON.Scale ^ 2)
            End If
            ' The simple term returns 1000 when either allowable is not positive, so that value
            ' dominates the maxima below unless another term is larger.
            ANSI_CombinedCheckAtPointInstallation = ANSI_CombinedCheckSimple(sig_ba_ST, fb, BendingStress, facVal_bottomB)
            ANSI_CombinedCheckAtPointInstallation =
                Math.Max(ANSI_CombinedCheckAtPointInstallation,
                         ANSI_CombinedCheckWithHoopAction(sig_ba_ST, BendingStress, fb, hoopStress, fc))
            ' Hoop stress alone is limited to 0.6·fc; for fc 50 and hoop stress 15 this term is
            ' 0.5.
            ANSI_CombinedCheckAtPointInstallation =
               Math.Max(ANSI_CombinedCheckAtPointInstallation,
                        Math.Abs(hoopStress / (0.6 * fc)))


            ANSI_CombinedCheckAtPointInstallation =
                Math.Max(ANSI_CombinedCheckAtPointInstallation,
                         Math.Abs(fb - fb) / (0.42 * sig_ba_ST))


        End Function

        ''' <summary>
        ''' Returns the allowable bending stress by D/t band. The band limits 3300/fy and 4500/fy
        ''' use the yield stress passed through Return_FcKsi when UnitSystem is not 1, while the
        ''' band formulas use ST.Fy as stored. Example with fy 50: the limits are 66 and 90, and D/t
        ''' 40 falls in the first band, giving 0.55·Fy·Ratio. Above D/t 7000 the result is 160.
        ''' </summary>
        Public Function ANSI_2000_fb(ByRef ST As SteelBeamXml.SteelBeamSection, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            ' 1. All three terms in units of pressure 

            Dim Dss_t_summation, fy_local As Double
            Dim A, B_sec, C_sec As Double

            Dss_t_summation = ST.D / ST.tP

            fy_local = ST.Fy
            If BorePipeECON.UnitSystem <> 1 Then
                fy_local = ShearDesign.ShearCalculator.Return_FcKsi(fy_local, BorePipeECON)
            End If

            A = 3300 / fy_local
            B_sec = 4500 / fy_local
            C_sec = 7000
            Dim sig_ba, total As Double

            sig_ba = (ST.Fy * BorePipeECON.Ratio)
            If Dss_t_summation <= A Then
                total = 0.55 * sig_ba
            ElseIf Dss_t_summation <= B_sec Then
                total = (1300 - 2.2 * ST.Fy * ST.D / (ST.E * ST.tP)) * sig_ba
            ElseIf Dss_t_summation <= C_sec Then
                total = (320 - 0.042 * ST.Fy * ST.D / (ST.E * ST.tP)) * sig_ba
            Else
                total = 160
            End If


            ANSI_2000_fb = total


        End Function

        'we use a modification of the relation used to derive an equivalent minimum thickness for the pipe hoop
        Public Function HoopMinThickness(ByRef ST As SteelBeamXml.SteelBeamSection, ByRef FtancBase As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            ' Returns D / (10·(527·Ft/E')^0.38), with E' = E·Ratio·Scale². Because the exponent is
            ' positive, a larger Ft or a smaller E' gives a smaller result.
            Dim FtLocal, FcancEtangent As Double
            FtLocal = FtancBase
            FcancEtangent = ST.E * BorePipeECON.Ratio * BorePipeECON.Scale ^ 2
            HoopMinThickness = ST.D / (10 * (527 * FtLocal / FcancEtangent) ^ 0.38)
        End Function

        ''' <summary>
        ''' Returns the allowable hoop buckling stress. Total is the elastic value
        ''' 530·E·Ratio·(t/D)². It is compared with Fcrl = Fy·Ratio in bands at 0.375, 0.55 and 0.75
        ''' of Fcrl: the lowest band uses the elastic value directly, the next two use blended
        ''' forms, and above them Fcrl itself applies. Example: with Fcrl 100, a Total of 30 returns
        ''' 30, and a Total of 50 returns 0.42·100 + 0.58·50 = 71.
        ''' </summary>
        Public Function ANSI_Buckling_Fc(ByRef ST As SteelBeamXml.SteelBeamSection, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ac_FcEsteelLow As Double
            Dim Total, Fcrl, CRITW_0v2, CRITW_0v5, CRITW_1v20 As Double
            ac_FcEsteelLow = ST.E * BorePipeECON.Ratio
            Total = 530 * ac_FcEsteelLow * (ST.tP / ST.D) ^ 2

            Fcrl = ST.Fy * BorePipeECON.Ratio
            CRITW_0v2 = 0.375 * Fcrl
            CRITW_0v5 = 0.55 * Fcrl
            CRITW_1v20 = 0.75 * Fcrl
            If Total <= CRITW_0v2 Then
                ANSI_Buckling_Fc = Total
            ElseIf Total <= CRITW_0v5 Then
                ANSI_Buckling_Fc = 0.42 * Fcrl + 0.58 * Total
            ElseIf Total <= CRITW_1v20 Then
                ANSI_Buckling_Fc = 0.877 * Fcrl / (1 + Fcrl / Total)
            Else
                ANSI_Buckling_Fc = Fcrl
            End If
        End Function

        ''' <summary>
        ''' Returns |axial / (2.47·yield allowable)| + |bending / allowable bending|; the caller
        ''' passes the allowable bending stress in BaseDiameter. Example: axial 100, yield allowable
        ''' 200, bending 50 and allowable bending 100 give 100/494 + 0.5 ≈ 0.70. A non-positive
        ''' allowable returns 1000 instead of dividing.
        ''' </summary>
        Public Function ANSI_CombinedCheckSimple(ByRef AllowableYield As Double, ByRef ByUpInitialStage As Double, ByRef Surcharges As Double, ByVal BaseDiameter As Double) As Double

            If BaseDiameter <= 0 Then
                ANSI_CombinedCheckSimple = 1000
            ElseIf AllowableYield <= 0 Then
                ANSI_CombinedCheckSimple = 1000
            Else
                ANSI_CombinedCheckSimple = Math.Abs(ByUpInitialStage / (2.47 * AllowableYield)) + Math.Abs(Surcharges / BaseDiameter)
            End If


        End Function

        ''' <summary>
        ''' Quadratic interaction of a longitudinal ratio x and a hoop ratio θ. x = (|axial| +
        ''' |bending| − 0.5·|hoop|)·50 / yield allowable, and θ = |8.3·hoop / fc|. They are combined
        ''' as x² + θ² + 2·0.2·|x|·θ. There is no guard on zero allowables, so a zero yield
        ''' allowable or fc gives an infinite or NaN result, which Math.Max in the caller carries
        ''' through.
        ''' </summary>
        Public Function ANSI_CombinedCheckWithHoopAction(ByRef AllowableYield As Double, ByRef Surcharges As Double,
                                                         ByRef ByUpInitialStage As Double, ByRef sbetabe As Double,
                                                         ByRef Fcancsteel As Double) As Double

            Dim SigmaDuE_x, SigmaDuE_theta, Nu As Double
            SigmaDuE_x = (Math.Abs(ByUpInitialStage) + Math.Abs(Surcharges) - 0.5 * Math.Abs(sbetabe)) *
                             50 / AllowableYield
            SigmaDuE_theta = Math.Abs(8.3 * sbetabe / Fcancsteel)
            Nu = 0.2

            ANSI_CombinedCheckWithHoopAction = SigmaDuE_x ^ 2 + SigmaDuE_theta ^ 2 + 2 * Nu * Math.Abs(SigmaDuE_x) * SigmaDuE_theta
        End Function

#End Region

#Region "Haliburton relations"

        ''' <summary>
        ''' Writes the minimum drilling pressure into each point's Capacity, accumulating path
        ''' length from one end of the bore. With StartsFromMinX the walk runs from index 1 to
        ''' Count−1, with the previous point at index−1. Otherwise it runs from Count−2 down to 0,
        ''' with the previous point at index+1. The start point itself (index 0 or Count−1) gets no
        ''' value. Example with 4 points in reverse: the pairs are (3,2), (2,1) and (1,0).
        ''' </summary>
        Public Sub CalculateMinDrillingPressures(ByRef MyEL As StageResult, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2, ByRef MyALG As AlignmentModule.Alignment)

            '   set the pressure applied outside to the projected pipe
            Dim GETQofanneal As Double = ConvertMudFlowRateToLsec(Me.MudFlowRate, BorePipeECON)
            Dim viscos_localQofanneal As Double = ConvertViscosityToFsec(Me.FluidViscocity, BorePipeECON)
            ' ConvertFluidYieldStress has no declared return type, so it returns Object; CDbl
            ' turns it back into a Double.
            Dim trying As Double = CDbl(ConvertFluidYieldStress(Me.tFluid, BorePipeECON))

            Dim Dmax_X_annlar_final_finish, Dmin_X, h_D_X, Pmin_leaseNORM As Double
            Dim startIndex, endIndex As Integer
            Dim DN As Integer = 1

            startIndex = 1
            endIndex = MyEL.Points.Count - 1

            ' reverse order of accumulation (ie starts from max distance x)
            If Not MyALG.HYDsettings.StartsFromMinX Then
                startIndex = MyEL.Points.Count - 2
                endIndex = 0
                DN = -1
            End If

            Dim StepStartOther As Double
            Dmin_X = 0
            ' Both diameters are multiplied by BorePipeECON.Span. Their difference is the annular
            ' gap in PminDrillingPressure, so equal diameters make that gap 0.
            Dmax_X_annlar_final_finish = MyALG.DiameterDXdrilling * BorePipeECON.Span
            StepStartOther = MyALG.DiameterBorePipe * BorePipeECON.Span

            For AbsoluteIndex As Integer = startIndex To endIndex Step DN


                Dim BPi_minus_1 As AlignmentPoint = MyEL.Points(AbsoluteIndex - DN)
                Dim BPi As AlignmentPoint = MyEL.Points(AbsoluteIndex)

                Dim BPiELEMENTlengthNORM As Double = GeometryHelpers.Node_Distance(BPi_minus_1.Position, BPi.Position)

                ' The point's Moment is the base pressure h_D to which the flow loss is added.
                h_D_X = BPi.Moment

                ' Dmin_X is the running sum of segment lengths, so each point's pressure uses the
                ' whole distance from the start point, not just its own segment.
                Dmin_X = Dmin_X + BPiELEMENTlengthNORM
                Pmin_leaseNORM = PminDrillingPressure(GETQofanneal, Dmax_X_annlar_final_finish, StepStartOther,
                                                      viscos_localQofanneal,
                                                      trying, Dmin_X, h_D_X, BorePipeECON)

                ' set minimum pressure within the drilling zone
                BPi.Capacity = Pmin_leaseNORM

            Next AbsoluteIndex
        End Sub

#Region "Drilling fluid relations"
        ''' <summary>
        ''' Example: a metric value of 86.4 gives 86.4/86400·1000 = 1. Other unit systems multiply
        ''' the per-second value by 12 instead of 1000.
        ''' </summary>
        Public Shared Function ConvertMudFlowRateToLsec(ByRef Qflow As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Qflow_litres_sec As Double
            ' Convert Flow to L/sec
            ' m3/day to L/sec = (10^3/(24x60x60)) m3/sec
            Qflow_litres_sec = Qflow / (24 * 60 * 60)
            Select Case BorePipeECON.UnitSystem
                Case 1 'METRIC_UNITS
                    Return Qflow_litres_sec * 1000
                Case Else
                    Return Qflow_litres_sec * 12
            End Select

        End Function
        ''' <summary>
        ''' Metric viscosity is multiplied by 100. Other unit systems use 12 times the stress
        ''' conversion factor from DetermineUnitConvertorStress(2, UnitSystem).
        ''' </summary>
        Public Shared Function ConvertViscosityToFsec(ByRef viscosity As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            Dim factorU As Double
            Select Case BorePipeECON.UnitSystem
                Case 1 'METRIC_UNITS
                    Return viscosity * 100  ' convert to poise
                Case Else
                    ' convert to lb s/ft 
                    factorU = UnitConversions.DetermineUnitConvertorStress(2, BorePipeECON.UnitSystem)

                    Return viscosity * 12 * factorU
            End Select

        End Function
        ''' <summary>
        ''' Dividing by 0.001 multiplies by 1000, so a metric input of 2 kN/m² becomes 2000 Pa.
        ''' Other units are multiplied by 12 and by the same stress factor used for viscosity.
        ''' </summary>
        Public Shared Function ConvertFluidYieldStress(ByRef tFluid As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2)
            '  Determine tFluid conversion
            Dim yieldstress As Double
            yieldstress = tFluid
            Select Case BorePipeECON.UnitSystem
                Case 1 'METRIC_UNITS
                    ' tFluid is input as kN/m2
                    ConvertFluidYieldStress = yieldstress / 0.001 ' convert to Pa
                Case Else
                    ' tfluid is input as lb/ft2
                    yieldstress = yieldstress * 12
                    Dim factorU As Double
                    factorU = UnitConversions.DetermineUnitConvertorStress(2, BorePipeECON.UnitSystem)
                    ConvertFluidYieldStress = yieldstress * factorU
            End Select

        End Function

        ''' <summary>
        ''' Minimum drilling pressure at a point of the bore
        ''' </summary>
        ''' <param name="Qflow"></param>
        ''' <param name="DmaxInstallXS"></param>
        ''' <param name="StepStartOtherInstall"></param>
        ''' <param name="viscosity"></param>
        ''' <param name="tFluid"></param>
        ''' <param name="Dmin"></param>
        ''' <param name="h_D"></param>
        ''' <param name="BorePipeECON"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PminDrillingPressure(ByRef Qflow As Double, ByVal DmaxInstallXS As Double,
                                                     ByRef StepStartOtherInstall As Double, ByRef viscosity As Double,
                                                     ByRef tFluid As Double, ByRef Dmin As Double, ByRef h_D As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double

            Dim TwoLMerrout As Double
            Dim HighPercentLast As Double
            Dim lowerpercent As Double


            Dim Pi2 As Double = (Math.PI * 2)
            Dim TemporaryDrill As Double
            ' Pmin = h_D + Dmin·(μ·v/g² + τ/g), where g is the annular gap Dmax − Dpipe and v = Q
            ' / (2π·g²). Example: h_D 10, Dmin 100 and a combined gradient of 0.2 give 30. A zero
            ' gap divides by zero, and the result becomes infinite or NaN.
            TwoLMerrout = Qflow / (Pi2 * ((DmaxInstallXS - StepStartOtherInstall) ^ 2))

            HighPercentLast = viscosity * TwoLMerrout / ((DmaxInstallXS - StepStartOtherInstall) ^ 2)
            lowerpercent = tFluid / (DmaxInstallXS - StepStartOtherInstall)
            TemporaryDrill = HighPercentLast + lowerpercent

            PminDrillingPressure = h_D + Dmin * TemporaryDrill


        End Function
#End Region


        ''' <summary>
        ''' Runs the 2D settlement routine only when SettlementMode is positive; with SettlementMode
        ''' 0 the points' Normal values are left as they are.
        ''' </summary>
        Public Sub PerformSettlement2D(ByRef MyEL As StageResult, ByRef BorePipeEcon As SummaryTableBuilder.DesignSection, ByRef JPPList As List(Of EarthPressure.SoilLayer2), ByRef MyM As CountryLookup.ProjectModel, ByRef MyALG As AlignmentModule.Alignment)

            If (SettlementMode > 0) Then
                PerformSettlement2D_Basic(BorePipeEcon, MyEL.MyN, MyEL, JPPList, MyM, MyALG)
            End If

        End Sub

        ''' <summary>
        ''' First clears the point-level Normal field (not INST.Normal) of every point, so it is 0
        ''' even when the diameter check below fails. For each point the loop then forms a node at
        ''' the point's X and Y, with Z taken from Y_SurfaceGeneral at that X.
        ''' </summary>
        Public Shared Sub PerformSettlement2D_Basic(ByRef BorePipeEcon As SummaryTableBuilder.DesignSection, ByRef MyN As Integer, ByRef MyEL As StageResult, ByRef JPPList As List(Of EarthPressure.SoilLayer2), ByRef MyM As CountryLookup.ProjectModel, ByRef MyALG As AlignmentModule.Alignment)

            For Each MyRefPt As AlignmentPoint In MyEL.Points
                MyRefPt.Normal = 0

            Next
            ' The comparison with False is true only when DiameterBorePipe and DiameterDXdrilling
            ' are both positive.
            If ((MyALG.DiameterBorePipe <= 0) Or (MyALG.DiameterDXdrilling <= 0)) = False Then


                If MyALG.DiameterDXdrilling > MyALG.DiameterBorePipe Then

                    For Each BPi As AlignmentPoint In MyEL.Points

                        Dim Transient As New List(Of NodeTools.Node)
                        Dim Tight As Double = SurfaceCalculations.Y_SurfaceGeneral(MyN, BPi.Position.X, BorePipeEcon, MyM)
                        Transient.Add(New NodeTools.Node(False) With {.X = BPi.Position.X, .Y = BPi.Position.Y, .Z = Tight})
                        Dim GeneralAs As New List(Of Double)
                        GeneralAs.Add(0)

                    Next BPi

                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same SettlementMode gate as PerformSettlement2D, but no design section is
        ''' passed to the 3D routine.
        ''' </summary>
        Public Sub PerformSettlement3D(ByRef MyEL As StageResult, ByRef JPPList As List(Of EarthPressure.SoilLayer2), ByRef MyM As CountryLookup.ProjectModel, ByRef MyALG As AlignmentModule.Alignment)


            If (SettlementMode > 0) Then

                PerformSettlement3D_Basic(MyEL.MyN, MyEL, JPPList, MyM, MyALG)

            End If


        End Sub

        ''' <summary>
        ''' Mirrors PerformSettlement2D_Basic, except that each node's Z is the point's Load rather
        ''' than a ground-surface elevation.
        ''' </summary>
        Public Shared Sub PerformSettlement3D_Basic(ByRef MyN As Integer, ByRef MyEL As StageResult, ByRef JPPList As List(Of EarthPressure.SoilLayer2), ByRef MyM As CountryLookup.ProjectModel, ByRef MyALG As AlignmentModule.Alignment)


            For Each MyRefPt As AlignmentPoint In MyEL.Points
                MyRefPt.Normal = 0
            Next
            If ((MyALG.DiameterBorePipe <= 0) Or (MyALG.DiameterDXdrilling <= 0)) = False Then
                If MyALG.DiameterDXdrilling > MyALG.DiameterBorePipe Then

                    For Each BPi As AlignmentPoint In MyEL.Points

                        Dim Transient As New List(Of NodeTools.Node)
                        Dim ZS As Double = BPi.Load
                        Transient.Add(New NodeTools.Node(False) With {.X = BPi.Position.X, .Y = BPi.Position.Y, .Z = ZS})
                        Dim GeneralAs As New List(Of Double)
                        GeneralAs.Add(0)

                    Next BPi


                End If

            End If

        End Sub

#End Region

#Region "HDPE"

        ''' <summary>
        ''' Runs the HDPE checks at every point with one shared material clone and one water weight:
        ''' the first water entry's Height in the first design section, times GeneralInfo.Gap. It
        ''' needs at least one design section with at least one water entry. It also needs a page
        ''' entry, which exists when it is reached from the Timeline 1 branch of
        ''' PerformCombinedStressAnalysis.
        ''' </summary>
        Public Sub SetHDPEstressChecks(ByRef MyEL As StageResult, ByRef MyMB As PageCache.Entry, ByRef MyM As CountryLookup.ProjectModel,
                                        ByVal ShouldCheckFirstTerm As Boolean, ByVal ShouldCheckSecondTerm As Boolean)

            Dim designSection As SummaryTableBuilder.DesignSection = MyM.DesignSections(0)
            Dim Weight As Double = designSection.Water(0).Height * MyM.GeneralInfo.Gap
            Dim index As Integer = MaterialData.Material.ReturnIndexFromTag(MyM.Materials, MyMB.Reference)
            Dim p As MaterialData.Material = MyM.Materials(index).Clone()
            For Each BPi As AlignmentPoint In MyEL.Points
                Me.SetHDPEstressChecksAtPT(BPi, MyMB, MyM.GeneralInfo, p, Weight, ShouldCheckFirstTerm, ShouldCheckSecondTerm)
            Next

        End Sub
        ''' <summary>
        ''' Runs the HDPE checks for one point. The installation term sets INST.Utilization to the
        ''' larger of a buckling ratio and an axial ratio. The buckling ratio compares Eccentricity
        ''' with the critical pressure over HDPE_PcFS_Install; the axial ratio compares axial stress
        ''' with the tensile allowable left after bending. The operation term sets INST.Velocity in
        ''' the same way, using the design-life modulus, INST.Flexure and HDPE_PcFS_Operation.
        ''' </summary>
        Public Sub SetHDPEstressChecksAtPT(ByRef BPi As AlignmentPoint, ByRef MyMB As PageCache.Entry, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2, ByRef p As MaterialData.Material, ByRef Weight As Double, ByVal ShouldCheckFirstTerm As Boolean, ByVal ShouldCheckSecondTerm As Boolean)

            Dim PHIallow As Double = HDPE_PHIallow_Install
            ' SDR is D over tP; D 500 and tP 25 give 20.
            Dim SDRusing As Double = MyMB.Section.D / MyMB.Section.tP
            Dim InstallFactor As Double = HDPE_ReturnInstall_FactorST(HDPE_InstallTimeHours)

            Dim Pv_pipe As MaterialData.MaterialPoint = p.ReturnMaterialPointAtTemperature(BPi.Overload)
            Dim Pv_PipeAT50y As MaterialData.MaterialPoint = p.ReturnMaterialPointAtTemperature(BPi.Pull)

            Dim PVhdpeSHORT_ELBOWlfrontDBABLE, PVhdpeSHORT_ELBOWleft_Pb_eleg As Double
            Dim tToday, LogEvents, SanFrancisco As Double
            ' The three instants and the two modulus ratios are built the same way as in
            ' PerformBendingAnalysis.
            Dim MyStartingZero As Date = Nothing
            MyStartingZero = MyStartingZero.AddYears(1969)
            tToday = MyStartingZero.ToOADate

            Dim MyInstallEnd As Date = Nothing
            MyInstallEnd = MyInstallEnd.AddHours(HDPE_InstallTimeHours)
            LogEvents = MyInstallEnd.ToOADate

            Dim MyDesignEnd As Date = Nothing
            MyDesignEnd = MyDesignEnd.AddYears(CInt(HDPE_DesignLife))
            SanFrancisco = MyDesignEnd.ToOADate

            Dim Vrato1 As Double = p.GetChangeRatioFromEref(tToday, LogEvents)
            Dim Vrato2 As Double = p.GetChangeRatioFromEref(tToday, SanFrancisco)
            PVhdpeSHORT_ELBOWlfrontDBABLE = Pv_pipe.Modulus * Vrato1
            PVhdpeSHORT_ELBOWleft_Pb_eleg = Pv_PipeAT50y.Modulus * Vrato2

            Dim SrValue As Double = HDPE_Sr()

            '   First let's consider the initial installation stage

            If ShouldCheckFirstTerm Then
                ' The three ovality contributions are buoyancy, the load in Eccentricity, and
                ' bending at radius INST.Length. The first two use the installation-scaled modulus
                ' and the last uses the material's reference modulus.
                Dim BuoyantDef As Double = HDPE_BoyantDeformationPercent(FluidDensityFactor * Weight, MyMB.Section.D, SDRusing, PVhdpeSHORT_ELBOWlfrontDBABLE, BorePipeECON)
                Dim FtInstall As Double = HDPE_ft(Pv_pipe.Temperature, InstallFactor, PHIallow)
                Dim zst As Double = HDPE_PercentOvality(BPi.INST.Eccentricity, SDRusing, PVhdpeSHORT_ELBOWlfrontDBABLE)
                Dim reissnerEffect As Double = HDPE_OvalityReissnerEffect(MyMB.Section.D, p.ReferenceModulus, MyMB.Section.tP, BPi.INST.Length, BorePipeECON)

                BPi.INST.Zone = BuoyantDef
                BPi.INST.Alpha = reissnerEffect
                ' Gamma is the sum zst + reissnerEffect + BuoyantDef, and it sets the compensation factor
                ' Beta.
                BPi.INST.Gamma = zst + reissnerEffect + BuoyantDef

                Dim EoE_ec_t As Double = HDPE_OvalityCompensationFactor_So(BPi.INST.Gamma)
                BPi.INST.Beta = EoE_ec_t
                Dim PcrCZc As Double = HDPE_Critical_Pc(SDRusing, Pv_pipe.Modulus, p.ReferenceModulus, EoE_ec_t, SrValue, BorePipeECON)
                ' The critical pressure is divided by the installation safety factor; POORact then
                ' compares Eccentricity with that reduced capacity.
                Dim FsdivPc As Double = PcrCZc / HDPE_PcFS_Install
                BPi.INST.Epsilon = FsdivPc
                BPi.INST.Delta = PcrCZc

                Dim POORact As Double = BPi.INST.Eccentricity / FsdivPc
                Dim Pbend As Double = BPi.INST.BendingStress
                ' sfy is the tensile allowable left after bending, floored at 0; when nothing is
                ' left, the axial ratio is set to 1000 instead of dividing by zero. Example: ft
                ' 400 and bending 150 leave 250, and an axial stress (Diameter over A) of 50 then
                ' gives 0.2.
                Dim sfy As Double = Math.Max(FtInstall - Math.Abs(Pbend), 0)
                Dim miminstall As Double = BPi.INST.Diameter / MyMB.Section.A
                Dim behavior As Double = 0
                If sfy > 0 Then
                    behavior = miminstall / sfy
                Else
                    behavior = 1000
                End If

                BPi.INST.Utilization = Math.Max(behavior, POORact)
                ' Radius stores the remaining tensile allowable as a force: sfy times the section
                ' area.
                BPi.INST.Radius = sfy * MyMB.Section.A

            End If

            ' long term check
            If ShouldCheckSecondTerm Then

                ' The long-term ovality uses Flexure with the design-life modulus, plus the
                ' Reissner term computed from the material's long-term value; their sum is kept in
                ' INST.Zeta.
                Dim SECONDFIFTY As Double = HDPE_PercentOvality(BPi.INST.Flexure, SDRusing, PVhdpeSHORT_ELBOWleft_Pb_eleg)
                Dim longTermReissnerEffect As Double = HDPE_OvalityReissnerEffect(MyMB.Section.D, p.vLongTerm, MyMB.Section.tP, BPi.INST.Length, BorePipeECON)
                Dim test__2c_t, PcrcZc2, F, behavior2, ForcevsPmine, num3 As Double
                Dim Ptestc As Double = SECONDFIFTY + longTermReissnerEffect
                test__2c_t = HDPE_OvalityCompensationFactor_So(Ptestc)
                BPi.INST.Zeta = SECONDFIFTY + longTermReissnerEffect
                PcrcZc2 = HDPE_Critical_Pc(SDRusing, Pv_PipeAT50y.Modulus, p.vLongTerm, test__2c_t, SrValue, BorePipeECON)
                F = PcrcZc2 / HDPE_PcFS_Operation
                behavior2 = BPi.INST.Flexure / F

                ' The design-life bending stress left in INST.Overload by PerformBendingAnalysis
                ' is compared with the tensile allowable at the design-life material point.
                Dim PoverFone2ell As Double = BPi.INST.Overload
                ForcevsPmine = HDPE_ft(Pv_PipeAT50y.Temperature, InstallFactor, PHIallow)
                num3 = PoverFone2ell / ForcevsPmine

                BPi.INST.Velocity = Math.Max(behavior2, num3)
                BPi.INST.Theta = F
                BPi.INST.Eta = PcrcZc2
            End If

            ' If a term was skipped, its field keeps an earlier value, and that value still enters
            ' this maximum.
            BPi.INST.StressCheckMax = Math.Max(BPi.INST.Velocity, BPi.INST.Utilization)
        End Sub
        ''' <summary>
        ''' Returns the minimum bend radius as a multiple of the given thickness; with SDR 17 the
        ''' ratio is 41.3, so a thickness of 10 gives 413.
        ''' </summary>
        Public Function MinBendRadiusHDPE(ByRef ThicknessTBaselining As Double, ByRef SDRusing As Double) As Double
            Dim Rmin_disc As Double = HDPE_MinBendRatio(SDRusing)
            MinBendRadiusHDPE = ThicknessTBaselining * Rmin_disc
        End Function

        ''' <summary>
        ''' Picks a ratio from SDR bands: up to 11, above 11 and below 32.5, 32.5 to 51.8, above
        ''' 51.8 and below 647, and 647 or more. A NaN SDR matches no branch, and the function
        ''' returns the Double default of 0.
        ''' </summary>
        Public Function HDPE_MinBendRatio(ByRef SDR As Double) As Double
            Dim ReturnValue As Double
            If SDR <= 11 Then
                ReturnValue = 17
                Return ReturnValue
            ElseIf (SDR > 11) And (SDR < 32.5) Then
                ReturnValue = 41.3
                Return ReturnValue
            ElseIf (SDR >= 32.5) And (SDR <= 51.8) Then
                ReturnValue = 12
                Return ReturnValue
            ElseIf (SDR > 51.8) And (SDR < 647) Then
                ReturnValue = 64
                Return ReturnValue
            ElseIf SDR >= 647 Then
                ReturnValue = 125
                Return ReturnValue
            End If
        End Function

        ''' <summary>
        ''' Returns PHIallow × InstallFactor × the given material value; with the default PHIallow
        ''' of 0.4, factor 1 and value 1000, the result is 400.
        ''' </summary>
        Public Shared Function HDPE_ft(ByRef Temperature As Double, ByRef InstallFactor As Double, Optional ByRef PHIallow As Double = 0.4) As Double
            HDPE_ft = PHIallow * InstallFactor * Temperature
        End Function

        ''' <summary>
        ''' Returns 2·E·Ratio/(1 − v²)·(1/(SDR − 1))^2.5, times the ovality factor FsY and
        ''' FsPcbuckling. Example: SDR 11 gives (1/10)^2.5 ≈ 0.00316 for the wall term.
        ''' </summary>
        Public Shared Function HDPE_Critical_Pc(ByRef dimensionRatio As Double, ByRef modulus As Double, ByRef poissonRatio As Double, ByRef FsY As Double, ByRef FsPcbuckling As Double, ByRef BorePipeECON As ProjectInfoHelper.ProjectInfo2) As Double
            ' Function using Elastic Theory of HDPE Pc for Solid Wall pipe 
            HDPE_Critical_Pc = 2 * modulus * BorePipeECON.Ratio / (1 - poissonRatio ^ 2) * ((1 / (dimensionRatio - 1)) ^ 2.5) * FsY * FsPcbuckling
        End Function

        ''' <summary>
        ''' Returns 2r/(SDR − 1); SDR 11 and a radius of 250 give 50.
        ''' </summary>
        Public Shared Function HDPE_Pint(ByRef PipeRadius As Double, ByRef PBnmod_den_buckle As Double) As Double

            HDPE_Pint = 2 * PipeRadius / (PBnmod_den_buckle - 1)
        End Function

        ''' <summary>
        ''' Returns percent ovality as 96·T·(SDR − 1)^2.5 / modulus; it grows with SDR, so thinner
        ''' walls ovalise more under the same load. HDPE_Ovality below has the same form with 286.
        ''' </summary>
        Public Shared Function HDPE_PercentOvality(ByRef T_in_t As Double, ByRef PBnmod_den_buckle As Double, ByRef PDf As Double) As Double

            HDPE_PercentOvality = 96 * T_in_t * ((PBnmod_den_buckle - 1) ^ 2.5) / PDf
        End Function

        Public Shared Function HDPE_Ovality(ByRef T_in_t As Double, ByRef PBnmod_den_buckle As Double, ByRef PDf As Double) As Double


            HDPE_Ovality = 286 * T_in_t * ((PBnmod_den_buckle - 1) ^ 2.5) / PDf
        End Function
        ''' <summary>
        ''' Returns buoyant deflection percent as 2897·W·D·(SDR − 1)^4·1000 /
        ''' (Scale^2.5·E·Ratio·SDR). The weight enters linearly, so doubling FluidDensityFactor in
        ''' the caller doubles the result.
        ''' </summary>
        Public Shared Function HDPE_BoyantDeformationPercent(Weight As Double, ByRef tPLocal As Double, ByRef PBnmod_den_buckle As Double, ByRef Pdf As Double, ByRef Econv As ProjectInfoHelper.ProjectInfo2) As Double


            Dim PhoverA As Double = 1 / (Econv.Scale ^ 2.5)
            HDPE_BoyantDeformationPercent = 2897 * Weight * PhoverA * tPLocal * ((PBnmod_den_buckle - 1) ^ 4) * 1000 / (Pdf * Econv.Ratio * PBnmod_den_buckle)


        End Function

        ' Ovality compensation factor of a pipe's critical buckling pressure for a percent ovality
        ' (deflection over diameter): ((1 - d) / (1 + d)^2)^3 with d the ovality as a fraction.
        Public Shared Function HDPE_OvalityCompensationFactor_So(ByVal PercentOvality As Double) As Double
            Dim d As Double = PercentOvality / 100
            ' For 3 percent, d = 0.03 and (0.97 / 1.0609)^3 ≈ 0.764; 0 percent gives 1, so any
            ' positive ovality lowers the critical pressure.
            Return ((1 - d) / (1 + d) ^ 2) ^ 3
        End Function

        ''' <summary>
        ''' Returns the constant 56 (8 × 7), which callers pass to HDPE_Critical_Pc as its last
        ''' factor.
        ''' </summary>
        Public Shared Function HDPE_Sr() As Double


            HDPE_Sr = 8 * (14 / 2)
        End Function

#End Region


    End Class

End Module
