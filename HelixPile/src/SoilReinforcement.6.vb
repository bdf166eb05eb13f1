Partial Module SoilReinforcement

    ''' <summary>
    ''' With DoBuild, sets BeamToPass up as a pinned, braced, sway-frame member with its unbraced
    ''' lengths. With DoLoads, fills StrutOrTieback for stage i: axial force, the primary moment
    ''' scaled by Ka, an optional deflection moment, and any accidental point loads. The flags are
    ''' independent, but the loads step reads BeamToPass.Lx, so the build step must have run on this
    ''' BeamToPass first.
    ''' </summary>
    Public Sub StrutSupportPassBeamLoads(ByVal i As Integer, ByRef BeamToPass As BeamCheckData, ByRef StrutOrTieback As BeamLoad, ByRef Strut As Support, ByRef WallStrut As TimberSection, ByVal DoBuild As Boolean, ByVal DoLoads As Boolean,
                                        ByRef supportIndex As Integer, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Unempty As Boolean, ByRef Line As SummaryTableBuilder.DesignSection, ByRef Report As FractionBuilder, ByRef Failover As Boolean, ByRef GammaW As Double,
                                        ByRef Ka As Double, ByRef Pam As Double, ByRef Project As ProjectModel)

        If DoBuild = True Then
            'Properties of beam
            Dim LmaxIfUnbraced As Double = Strut.Lfree
            ' A positive clear length replaces Lfree; zero or negative keeps Lfree. For example,
            ' Lfree 6 and clear length 5.2 give 5.2 for Lb, Lx and Ly.
            If StrutClearLength(Strut, Line) > 0 Then LmaxIfUnbraced = StrutClearLength(Strut, Line)

            ' Every build resets these fields, so nothing from an earlier use of the same ByRef
            ' BeamToPass carries over.
            BeamToPass.AppliedLoad = 0
            BeamToPass.PhiFactor = 0
            BeamToPass.Eccentricity = 1 'strut ends are pined (code conservative)
            BeamToPass.FlexuralCapacity = 1
            BeamToPass.ShearCapacity = 1
            BeamToPass.Kx = 1
            BeamToPass.Ky = 1
            BeamToPass.Lb = LmaxIfUnbraced
            BeamToPass.Lx = LmaxIfUnbraced
            BeamToPass.Ly = LmaxIfUnbraced
            BeamToPass.IsBraced = True
            BeamToPass.IsSwayFrame = True

            ' A user-set unbraced length overrides the clear length per axis: Lx takes the
            ' vertical LuV, Ly the horizontal LuH, and Lb the smaller. For example, LuV 4 and LuH
            ' 3 give Lb 3.
            If Strut.UseCustomUnbraced Then
                BeamToPass.Lx = Strut.LuV
                BeamToPass.Ly = Strut.LuH
                BeamToPass.Lb = Math.Min(Strut.LuV, Strut.LuH)
            End If

            BeamToPass.PhiFactor = 0
        End If

        Dim fbb As Double
        ' Self-weight term: unit weight of the strut's material times section area times Unit.Span
        ' squared. It is computed on every call but used only in the loads step.
        fbb = Project.StructuralMaterials(WallStrut.TimbMatIndex).UnitWeight * WallStrut.Area * (Unit.Span ^ 2)

        If DoLoads = True Then
            'axial load
            StrutOrTieback.AxialForce = System.Math.Max(Strut.FxBasic(i) + Strut.Pthermal(i) * GammaW, Strut.AxialForces(i))
            ' The axial force is the larger of (basic load + thermal load × GammaW) and the stored
            ' AxialForces(i). For example, 100 + 10 × 1.5 = 115 against 110 gives 115. With finite
            ' elements it is raised further if ReturnFmax is larger.
            If Line.UseFE Then StrutOrTieback.AxialForce = System.Math.Max(StrutOrTieback.AxialForce, Strut.ReturnFmax(i, False))

            StrutOrTieback.MomentX = 0
            StrutOrTieback.MomentY = 0

            ' The fields named Offset and Spacing are zeroed and then receive two moments from
            ' DL_Moments. The end-only moment goes in Offset and the moment with the initial
            ' condition goes in Spacing, as the Pam branch below shows.
            StrutOrTieback.Offset = 0
            StrutOrTieback.Spacing = 0
            SteelBeamXml.DL_Moments(BeamToPass, fbb, StrutOrTieback.Offset, StrutOrTieback.Spacing)

            ' Both moments are scaled by Ka, so Ka 0.8 turns 50 into 40. The factor is reported
            ' only when it differs from 1.
            StrutOrTieback.Offset *= Ka
            StrutOrTieback.Spacing *= Ka
            If Ka <> 1 Then Report.Add_SimpleEqual("", "め", CStr(Math.Round(Ka, 2)), "")

            ' Pam picks which moment becomes the stored primary moment for stage i: zero takes
            ' Offset, any other value takes Spacing.
            If Pam = 0 Then
                'initial condition (only end)
                Strut.MomentsPrimary(i) = StrutOrTieback.Offset
            Else
                Strut.MomentsPrimary(i) = StrutOrTieback.Spacing 'with initial condition
            End If

            ' Shear and torsion are always zero here, so only the axial force and moments go on to
            ' the beam check.
            StrutOrTieback.ShearX = 0
            StrutOrTieback.ShearY = 0
            StrutOrTieback.Torsion = 0

            'deflection check
            If Failover Then
                ' With Failover, adds a second-order moment: the absolute value of the simple-beam
                ' deflection over Lx, times Unit.Span, times the axial force. For example, a
                ' deflection of 0.002, Span 1 and axial force 100 add 0.2 to MomentX, which is
                ' otherwise zero at this point.
                Report.Add_SimpleText("ベンディング (The bending)")
                Dim inert As Double = WallStrut.ReturnIxx
                Dim WX As Double = Project.StructuralMaterials(WallStrut.TimbMatIndex).ElasticModulus
                Dim d0 As Double = System.Math.Abs(SteelBeamXml.SimpleBeam_Deflection(inert, WX, BeamToPass.Lx, fbb, Report, Unit) * Unit.Span * StrutOrTieback.AxialForce)
                StrutOrTieback.MomentX += d0
                Report.Add_TwoParameterMultiply("d", "ℯ", GeometryHelpers.ConfigTextTen, "り", "Ix ", "り", CStr(Math.Round(d0, Unit.Flags)), Unit.Packaging)
                Report.Add_SimpleEqual("M", "め", CStr(Math.Round(StrutOrTieback.Offset, 2)), Unit.Packaging)
            End If
            ' Accidental point-load moments are added last, on top of any deflection moment.
            Add_AccidentalLoadFromSupport(StrutOrTieback, BeamToPass, Strut, i, Report, GammaW, Unit)

        End If

    End Sub

    ''' <summary>
    ''' Adds moments only when either accidental component at stage i is nonzero.
    ''' Point_AccidentalLoading turns them into Mx and My from BeamToPass. The results are added to
    ''' whatever moments StrutOrTieback already holds, so the caller must set those moments first.
    ''' </summary>
    Public Sub Add_AccidentalLoadFromSupport(ByRef StrutOrTieback As BeamLoad, ByRef BeamToPass As BeamCheckData, ByRef Strut As Support, ByRef i As Integer, ByRef Report As FractionBuilder, ByRef GammaW As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2)
        'accidental load (point on strut)
        If Strut.PaccidentH(i) <> 0 Or Strut.PaccidentY(i) <> 0 Then
            Dim Mx As Double
            Dim My As Double
            Report.Add_SimpleText("accidental point load (lateral and longitudinal)")
            SteelBeamXml.Point_AccidentalLoading(BeamToPass, Strut.PaccidentH(i), Strut.PaccidentY(i), Mx, My)
            Report.Add_SimpleEqual("Mx", "", CStr(Math.Round(Mx, 2)), Unit.Packaging)
            Report.Add_SimpleEqual("My", "", CStr(Math.Round(My, 2)), Unit.Packaging)

            ' Both branches add the same way. This one first multiplies by GammaW and reports the
            ' factor, so Mx 10 with GammaW 1.35 adds 13.5.
            If GammaW <> 1 Then
                Report.Add_SimpleEqual("め", "め", CStr(Math.Round(GammaW, 2)), "(load modifier)")
                Mx *= GammaW
                My *= GammaW
                Report.Add_SimpleEqual("Mx", "", CStr(Math.Round(Mx, 2)), Unit.Packaging)
                Report.Add_SimpleEqual("My", "", CStr(Math.Round(My, 2)), Unit.Packaging)
                StrutOrTieback.MomentX += Mx
                StrutOrTieback.MomentY += My
                Report.Add_SimpleEqual("total Mx", "", CStr(Math.Round(StrutOrTieback.MomentX, 2)), Unit.Packaging)
                Report.Add_SimpleEqual("total My", "", CStr(Math.Round(StrutOrTieback.MomentY, 2)), Unit.Packaging)
            Else
                StrutOrTieback.MomentX += Mx
                StrutOrTieback.MomentY += My
                Report.Add_SimpleEqual("total Mx", "", CStr(Math.Round(StrutOrTieback.MomentX, 2)), Unit.Packaging)
                Report.Add_SimpleEqual("total My", "", CStr(Math.Round(StrutOrTieback.MomentY, 2)), Unit.Packaging)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Computes three ratios per stage from ReturnFmax(i, True): against Pall into StressCheck,
    ''' PallGEO into SubgradeReactions, and PallSTR into UtilizationStr. A zero capacity gives 99 if
    ''' the stage has axial force, else 0. An exception leaves the arrays as far as they were
    ''' written.
    ''' </summary>
    Public Sub Perform_SupportStressChecks(ByRef Strut As Support, ByRef i As Integer, ByVal DoGEO As Boolean, ByVal DoSTR As Boolean)

        Try
            If Strut.Pall(i) <> 0 Then
                ' The ratio is rounded before Abs is taken. For example, -150 / 200 rounds to
                ' -0.75 and is stored as 0.75.
                Strut.StressCheck(i) = System.Math.Abs(System.Math.Round(Strut.ReturnFmax(i, True) / Strut.Pall(i), 2))
            Else
                If Strut.AxialForces(i) <> 0 Then
                    Strut.StressCheck(i) = 99
                Else
                    Strut.StressCheck(i) = 0
                End If
            End If
            If DoGEO Then
                If Strut.PallGEO(i) <> 0 Then
                    Strut.SubgradeReactions(i) = System.Math.Abs(System.Math.Round(Strut.ReturnFmax(i, True) / Strut.PallGEO(i), 2))
                Else
                    If Strut.AxialForces(i) <> 0 Then
                        Strut.SubgradeReactions(i) = 99
                    Else
                        Strut.SubgradeReactions(i) = 0.0#
                    End If
                End If
            Else
                ' -1 marks a check that was not run. StressCheckMaxSTR starts its maximum at 0, so
                ' a -1 never becomes the maximum.
                Strut.SubgradeReactions(i) = -1
            End If
            If DoSTR Then
                If Strut.PallSTR(i) <> 0 Then
                    Strut.UtilizationStr(i) = System.Math.Abs(System.Math.Round(Strut.ReturnFmax(i, True) / Strut.PallSTR(i), 2))
                Else
                    If Strut.AxialForces(i) <> 0 Then
                        Strut.UtilizationStr(i) = 99
                    Else
                        Strut.UtilizationStr(i) = 0
                    End If
                End If
            Else
                Strut.UtilizationStr(i) = -1
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works out slab-strip results for stage i and stores them on the support. The unfactored span
    ''' moment goes in MomentsPrimary and the span moment times fott in AuxValue1. End moments go in
    ''' AuxValue2 and AuxValue3, and end shears in AuxValue7 and AuxValue8, all multiplied by fott.
    ''' </summary>
    Public Sub SlabSupportFactoredMomentsShears(ByRef Strut As Support, ByRef i As Integer, ByRef Wall As ConcreteSection, ByRef DSW As Double, ByRef DSE As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Walls() As ConcreteSection, ByRef Concretes() As MaterialRoutines.Material)

        'factored moment on slab strip
        Dim wUW As Double = SlabDesign.W_Slab(Wall, Unit.UnitSystem, Unit, Concretes(Wall.ConcMatIndex).UnitWeight)
        Dim fott As Double
        Try
            ' fott is a load-weighted factor: DSE on the slab weight and DSW on the live load,
            ' less AuxValue11. For example, weight 10, live 5, DSE 1.35, DSW 1.5 and AuxValue11 0
            ' give (13.5 + 7.5) / 15 = 1.4.
            fott = (DSE * wUW + DSW * Strut.LiveLoads(i) - Strut.AuxValue11(i)) / (wUW + Strut.LiveLoads(i))
            Dim fozz As Double = wUW - Strut.LiveLoads(i)
        Catch ex As Exception
            fott = DSW
        End Try
        ' fott never falls below DSE. A relieved live load that gives 1.2 is lifted to 1.35.
        fott = System.Math.Max(fott, DSE)
        Dim Lx As Double = Strut.Lfree
        If Strut.UseCustomUnbraced Then Lx = Strut.LuV
        ' Simple-span moment (slab weight + Spacing × net live load) × Lx² / 8. For example,
        ' weight 10, Spacing 2, net live 5 and Lx 4 give 20 × 16 / 8 = 40.
        Dim Mu As Double = (wUW + Strut.Spacing * (Strut.LiveLoads(i) - Strut.AuxValue11(i))) * Lx ^ 2 / 8
        Dim Mll As Double = Strut.LeftMoments(i) * fott
        Dim Mrr As Double = Strut.RightMoments(i) * fott
        ' If either end has no wall index, both end shears come from SlabSupportVerticalReaction
        ' with unit factors, so they are unfactored. Otherwise the AdhesionFactors and AuxValue6
        ' already stored are used.
        If Strut.WallIndexEnd < 0 Or Strut.WallIndex < 0 Then
            Strut.AdhesionFactors(i) = SlabSupportVerticalReaction(Strut, i, 1, 1, Unit, Walls, Concretes)
            Strut.AuxValue6(i) = Strut.AdhesionFactors(i)
        End If

        Dim Vll As Double = Strut.AdhesionFactors(i) * fott
        Dim Vrr As Double = Strut.AuxValue6(i) * fott

        ' When either rounded end moment is nonzero and MomentEffective is 0, the end moments are
        ' dropped and both ends get the same reaction.
        If System.Math.Round(Mll, 3) <> 0 Or System.Math.Round(Mrr, 3) <> 0 Then
            If Strut.MomentEffective = 0 Then
                Mll = 0
                Mrr = 0
                Strut.AdhesionFactors(i) = (wUW + Strut.Spacing * (Strut.LiveLoads(i) - Strut.AuxValue11(i)) * Lx) / 2
                Strut.AuxValue6(i) = Strut.AdhesionFactors(i)
                Vll = Strut.AdhesionFactors(i) * fott
                Vrr = Vll
            End If
            ' With nonzero end shears and a positive MomentEffective, the point of zero shear is
            ' placed by splitting Lx in the ratio of the left shear to the sum of both shears. Mu
            ' becomes the left moment plus that triangle's area. For example, Lx 6 with shears 30
            ' and 30 gives 3, so Mu is LeftMoments + 45.
            If Strut.UseCustomUnbraced = False Then
                If System.Math.Round(Vll, 3) <> 0 And System.Math.Round(Vrr, 3) <> 0 And Strut.MomentEffective > 0 Then
                    Dim LateralBracedLength As Double
                    Try
                        If Strut.AuxValue6(i) + Strut.AdhesionFactors(i) <> 0 Then
                            LateralBracedLength = Lx * Strut.AdhesionFactors(i) / (Strut.AuxValue6(i) + Strut.AdhesionFactors(i))
                        Else
                            LateralBracedLength = Lx / 2
                        End If
                        Mu = Strut.LeftMoments(i) + LateralBracedLength * Strut.AdhesionFactors(i) / 2
                    Catch ex As Exception
                        LateralBracedLength = 0
                    End Try
                End If
            End If
        ElseIf Mll = 0 And Mrr = 0 Then
            ' Reached only when the end moments are exact zeros. With MomentEffective 0 it applies
            ' the same equal-reaction reset as above.
            If Strut.MomentEffective = 0 Then
                Mll = 0
                Mrr = 0
                Strut.AdhesionFactors(i) = (wUW + Strut.Spacing * (Strut.LiveLoads(i) - Strut.AuxValue11(i)) * Lx) / 2
                Strut.AuxValue6(i) = Strut.AdhesionFactors(i)
                Vll = Strut.AdhesionFactors(i) * fott
                Vrr = Vll
            End If


        End If

        ' The span moment is factored here, while MomentsPrimary keeps the unfactored Mu.
        Dim Mlbb As Double = Mu * fott

        Strut.MomentsPrimary(i) = Mu
        Strut.AuxValue1(i) = Mlbb
        Strut.AuxValue2(i) = Mll
        Strut.AuxValue3(i) = Mrr
        Strut.AuxValue7(i) = Vll
        Strut.AuxValue8(i) = Vrr


    End Sub

    ''' <summary>
    ''' A finite-element counterpart of the slab routine above, using the same fott. End moments are
    ''' the top moment at the first node and the bottom moment at the last node, written back into
    ''' LeftMoments and RightMoments. The span moment is the largest bottom moment over the interior
    ''' nodes.
    ''' </summary>
    Public Sub SlabSupportFactoredMomentsShearsFEM(ByRef Strut As Support, ByRef i As Integer, ByRef Wall As ConcreteSection, ByRef DSW As Double, ByRef DSE As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Concretes() As MaterialRoutines.Material)

        'factored moment on slab strip
        Dim wUW As Double = SlabDesign.W_Slab(Wall, Unit.UnitSystem, Unit, Concretes(Wall.ConcMatIndex).UnitWeight)
        Dim fott As Double
        Try
            fott = (DSE * wUW + DSW * Strut.LiveLoads(i) - Strut.AuxValue11(i)) / (wUW + Strut.LiveLoads(i))
            Dim fozz As Double = wUW - Strut.LiveLoads(i)
        Catch ex As Exception
            fott = DSW
        End Try
        fott = System.Math.Max(fott, DSE)
        ' EndIndex comes from the node coordinate array, and the moment arrays are indexed with it
        ' as well.
        Dim EndIndex As Integer = Strut.FemResults(i).x.GetUpperBound(0)
        Strut.LeftMoments(i) = Strut.FemResults(i).TopMoment(0)
        Strut.RightMoments(i) = Strut.FemResults(i).BottomMoment(EndIndex)
        Dim Mll As Double = Strut.LeftMoments(i) * fott
        Dim Mrr As Double = Strut.RightMoments(i) * fott
        If Strut.WallIndexEnd < 0 Or Strut.WallIndex < 0 Then
            ' If either end has no wall index, the top shear at the first node is used for both
            ' ends.
            Strut.AdhesionFactors(i) = Strut.FemResults(i).TopShear(0)
            Strut.AuxValue6(i) = Strut.AdhesionFactors(i)
        End If
        Dim Vll As Double = Strut.AdhesionFactors(i) * fott
        Dim Vrr As Double = Strut.AuxValue6(i) * fott

        'bending
        Dim Mu As Double
        ' Mu starts at 0, so it is never negative. With fewer than three nodes the loop does not
        ' run and Mu stays 0.
        For j As Integer = 1 To EndIndex - 1
            Mu = System.Math.Max(Mu, Strut.FemResults(i).BottomMoment(j))
        Next

        'factoring up
        Dim Mlbb As Double = Mu * fott

        Strut.MomentsPrimary(i) = Mu
        Strut.AuxValue1(i) = Mlbb
        Strut.AuxValue2(i) = Mll
        Strut.AuxValue3(i) = Mrr
        Strut.AuxValue7(i) = Vll
        Strut.AuxValue8(i) = Vrr

    End Sub

    ''' <summary>
    ''' Midspan deflection of a steel strut under self-weight BeamData.W × Unit.Radius over Lb. For
    ''' types 0, 1 and 2, Iyy is used only when Rotation is exactly 90, otherwise Ixx. Any other
    ''' type leaves the inertia at 0.
    ''' </summary>
    Public Function StrutCenterSettlement(ByRef Lb As Double, ByRef Beam As StrutSection, ByRef Report As FractionBuilder, ByRef Unit As ProjectInfoHelper.ProjectInfo2) As Double

        Dim Inert As Double
        Dim Fbb As Double = Beam.BeamData.W * Unit.Radius

        Select Case Beam.BeamData.Type
            Case 0
                Inert = Beam.BeamData.Ixx
                If Beam.BeamData.Rotation = 90 Then Inert = Beam.BeamData.Iyy
            Case 1
                Inert = Beam.BeamData.Ixx
                If Beam.BeamData.Rotation = 90 Then Inert = Beam.BeamData.Iyy
            Case 2
                Inert = Beam.BeamData.Ixx
                If Beam.BeamData.Rotation = 90 Then Inert = Beam.BeamData.Iyy
        End Select

        Return SteelBeamXml.SimpleBeam_Deflection(Inert, Beam.BeamData.E, Lb, Fbb, Report, Unit)

    End Function

    ''' <summary>
    ''' Timber version of the deflection above: always uses Ixx, takes the weight from GetWeight and
    ''' E from ReturnE.
    ''' </summary>
    Public Function StrutCenterSettlementTimber(ByRef Lb As Double, ByRef Beam As TimberSection, ByRef Report As FractionBuilder, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Concretes() As MaterialRoutines.Material) As Double

        Dim Inert As Double
        Dim Fbb As Double

        Inert = Beam.ReturnIxx
        Fbb = Beam.GetWeight(Concretes, Unit)
        Return SteelBeamXml.SimpleBeam_Deflection(Inert, Beam.ReturnE(Unit, Concretes), Lb, Fbb, Report, Unit)

    End Function

    ''' <summary>
    ''' Counts supports that are active at StageLoad and attached at either end to WallIndex. With
    ''' UseRT_Wall, supports found to be piles or tiedowns are skipped, and the pile test runs
    ''' first.
    ''' </summary>
    Public Function NumberOfActiveSupports(ByRef StageLoad As Integer, ByRef SupportList As System.Collections.Generic.List(Of Support), ByRef WallIndex As Integer, ByRef Case0 As RetainingWall, ByRef Line As SummaryTableBuilder.DesignSection) As Integer

        Dim n As Integer = 0
        For i As Integer = 0 To SupportList.Count - 1
            If SupportList(i).IsActive(StageLoad) = True AndAlso (SupportList(i).WallIndex = WallIndex Or SupportList(i).WallIndexEnd = WallIndex) Then
                If Case0.UseRT_Wall = True Then
                    If WallStressCalculator.SupportIsPile(StageLoad, Line.Walls(WallIndex).TieRods, WallIndex, SupportList(i), False) Then

                    ElseIf WallStressCalculator.SupportIsTiedown(StageLoad, Line.Walls(WallIndex).TieRods, WallIndex, SupportList(i), False) Then

                    Else
                        n += 1
                    End If
                Else
                    n += 1
                End If

            End If
        Next

        Return n

    End Function

    ''' <summary>
    ''' Axial spring of a grouted tieback. A steel area Afree inside a bond zone of diameter Dfix
    ''' gives an area-weighted modulus Esteq, which is combined with the free length Lfree and the
    ''' fixed length Lfix. For example, Et 200, Ec 30, steel area 0.001 and Ag 0.01 give Esteq (0.2
    ''' + 0.27) / 0.01 = 47.
    ''' </summary>
    Public Function TiebackStiffnessCNmethod(ByRef Tieback As Calculations.Tieback, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Strut As Support, ByRef Prestressed As Boolean, ByRef Project As ProjectModel) As Double

        Dim Et As Double = Project.RebarSteel(Tieback.RebarMatIndex).E
        Dim Ec As Double = Project.Concrete(Tieback.ConcMatIndex).E
        Dim Ag As Double = System.Math.PI / 4.0# * (Tieback.Dfix ^ 2)
        Dim As1 As Double = Tieback.Afree
        ' If Afree exceeds the gross area, the concrete area is clamped to 0, leaving only the
        ' steel term.
        Dim Aconc As Double = System.Math.Max(Ag - As1, 0.0#)
        Dim Esteq As Double = (Et * As1 + Ec * Aconc) / Ag
        Dim esk As Double
        ' The prestressed form is scaled by Unit.Span squared. The other form has an extra Et in
        ' the numerator and is scaled by Unit.Ratio.
        If Prestressed Then
            esk = 3.0# * Esteq * As1 * Ag / (3.0# * Esteq * Ag * Strut.Lfree + Et * As1 * Strut.Lfix)
            esk = esk * (Unit.Span ^ 2)
        Else
            esk = 3.0# * Et * Esteq * As1 * Ag / (3.0# * Esteq * Ag * Strut.Lfree + Et * As1 * Strut.Lfix)
            esk = esk * Unit.Ratio
        End If
        Return esk

    End Function

End Module

Partial Module SoilReinforcement

    Partial Public Class Support

        ''' <summary>
        ''' ADD THE SOIL REINFORCEMENT PART of the footings of the buildings (as SoilReinf_LineFootingsSur
        ''' does for the line footings): each footing of an active building goes through SoilReinf_Line_FootingSur.
        ''' </summary>
        Public Shared Sub SoilReinf_BuildingsSur(ByRef StageNum As Integer, ByRef LB As List(Of BuildingModel.Building), ByRef Arrays As AnchorModule.StageArrays, ByRef Solver As WallAnalysis.WallSolver, ByRef EF As Double, ByRef AF As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef UnitIndex As Integer, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef Section As SummaryTableBuilder.DesignSection, ByRef Code As SoilCodeDefaults.SoilCodeSet, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel, ByRef YInt As Double, ByVal OmitLiveLoads As Boolean)

            ' An empty building list returns at once.
            If LB.Count = 0 Then Exit Sub

            ' The weight factor is YInt but at least 1.25: 1.1 gives 1.25, while 1.4 stays 1.4. It
            ' is copied into a second local so the two ByRef arguments refer to separate
            ' variables.
            Dim Bweight As Double = Math.Max(YInt * 1.0, 1.25)
            Dim BweightArray As Double = Bweight
            ' An exception stops the remaining buildings and footings silently.
            Try
                For Each Bld As BuildingModel.Building In LB
                    If Not Bld.IsActive(StageNum) Then Continue For
                    For Each Ft As FootingModule.Footing In Bld.Foot
                        If Ft.IsActive(StageNum) Then
                            ' Only footings that are active at this stage and belong to an active
                            ' building reach the footing routine, each with the solver's RES.y
                            ' results.
                            SoilReinf_Line_FootingSur(StageNum, Arrays, Ft, Solver, EF, Solver.RES.y, Stage, UnitIndex, Section, Code, Bweight, BweightArray, Wall, Project, OmitLiveLoads)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

        End Sub

    End Class

    ''' <summary>
    ''' Vertical reaction of a slab support at stage i: the slab strip (its own weight, factored by DSE,
    ''' and its live load less the relieved part, factored by DSW, per support spacing) spans the support's
    ''' free (or custom unbraced) length, simply supported, as SlabSupportFactoredMomentsShears takes it.
    ''' </summary>
    Public Function SlabSupportVerticalReaction(ByRef Strut As Support, ByRef i As Integer, ByVal DSW As Double, ByVal DSE As Double, ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Walls() As ConcreteSection, ByRef Concretes() As MaterialRoutines.Material) As Double
        ' Strut.Index selects the slab section from Walls.
        Dim Slab As ConcreteSection = Walls(Strut.Index)
        Dim wUW As Double = SlabDesign.W_Slab(Slab, Unit.UnitSystem, Unit, Concretes(Slab.ConcMatIndex).UnitWeight)
        Dim Lx As Double = Strut.Lfree
        If Strut.UseCustomUnbraced Then Lx = Strut.LuV
        ' Half of the strip load over the span. For example, DSE 1, DSW 1, weight 10, Spacing 2,
        ' live load 5, AuxValue11 1 and Lx 4 give (10 + 8) × 4 / 2 = 36.
        Return (DSE * wUW + DSW * Strut.Spacing * (Strut.LiveLoads(i) - Strut.AuxValue11(i))) * Lx / 2
    End Function

End Module
