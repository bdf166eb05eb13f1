' Redesigns the first diaphragm section of a reinforced pile wall from solver results at two
' stage/case points, called top and bottom. For each point it reads the moment magnitude and the
' axial force, converts them when the unit system is not 0, and scales them by the stage's wall
' factor when that stage enables it. For a type-0 section, each point gets capacities and a
' combined stress ratio, or is flagged unchecked. The flags and values then set the order of two
' redesign calls on a copy of the section. The copy replaces the wall's section only when the last
' call reports success.
#Region "Imports"

Imports System.Math

#End Region

Partial Module WallDesign

#Region "Redesign"

    ''' <summary>
    ''' Returns the outcome of the last redesign call, and changes wall only when that is True.
    ''' topStage and bottomStage index into stages. With topCase and bottomCase they also index the
    ''' solver's result arrays, so they must be valid there.
    ''' </summary>
    Public Function Redesign_ReinforcedPileWall(ByRef wall As Wall, ByRef stages As List(Of StageListHelpers.StageSettings), ByVal topStage As Integer, ByVal topCase As Integer, ByVal bottomStage As Integer, ByVal bottomCase As Integer, ByVal topLength As Double, ByVal bottomLength As Double, ByVal index As Integer, ByVal settings As RedesignHelpers.RedesignSettings, ByVal projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef solver As WallAnalysis.WallSolver, ByRef project As CountryLookup.ProjectModel) As Boolean

        'Definition and Initializations
        Dim checkTop As SteelBeamXml.BeamCheckData
        Dim checkBottom As SteelBeamXml.BeamCheckData
        Dim loadTop As BeamLoadFunctions.BeamLoad
        Dim loadBottom As BeamLoadFunctions.BeamLoad
        Dim result As Boolean
        ' Filled from wall.Diaphragm(1) by Copy and used only for the capacity checks below,
        ' including any unit change.
        Dim section As New SectionModule.ConcreteSection(1)
        Dim fsTop As Double
        Dim fsBottom As Double
        ' Both flags stay False unless the section type is 0 and that point's ratio is skipped;
        ' together they choose the branch taken at the end.
        Dim topUnchecked As Boolean = False
        Dim bottomUnchecked As Boolean = False
        Dim strength As Double

        wall.Diaphragm(1).Copy(section)
        ' The bending strength comes from the concrete code of the project's first design section
        ' and is passed to both capacity routines.
        strength = MaterialCodes(project.DesignSections(1).ConcCodeIndex).AllowBending

        ' A factor of 1 leaves the loads unscaled when the stage does not use the wall factor.
        If stages(topStage).UseWallFS Then
            fsTop = stages(topStage).FS_STR_Wall
        Else
            fsTop = 1
        End If

        If stages(bottomStage).UseWallFS Then
            fsBottom = stages(bottomStage).FS_STR_Wall
        Else
            fsBottom = 1
        End If

        'Realize the Design
        If projectInfo.UnitSystem = 0 Then
            ' Only the moment magnitude is kept, so -12 becomes 12. The axial force keeps its sign
            ' and feeds the zero test below.
            loadTop.MomentX = Abs(solver.RES.Moment(topCase, topStage))
            loadTop.AxialForce = solver.RES.Pressure(topCase, topStage)
            loadBottom.MomentX = Abs(solver.RES.Moment(bottomCase, bottomStage))
            loadBottom.AxialForce = solver.RES.Pressure(bottomCase, bottomStage)
        Else
            ' In other unit systems, both loads are multiplied by MaterialTable(1) entries and the
            ' section is converted with the same table, so loads and section share units.
            loadTop.MomentX = Abs(solver.RES.Moment(topCase, topStage)) * MaterialTable(1).Moment
            loadTop.AxialForce = solver.RES.Pressure(topCase, topStage) * MaterialTable(1).PoissonRatio
            loadBottom.MomentX = Abs(solver.RES.Moment(bottomCase, bottomStage)) * MaterialTable(1).Moment
            loadBottom.AxialForce = solver.RES.Pressure(bottomCase, bottomStage) * MaterialTable(1).PoissonRatio
            section.ModifyUnits(MaterialTable(1), CBool(1))
        End If

        ' Fixed values fill the other check fields; only Lx varies, taking the top length.
        checkTop.Kx = 1
        checkTop.Ky = 1
        checkTop.FlexuralCapacity = 1
        checkTop.ShearCapacity = 1
        checkTop.Eccentricity = 1
        checkTop.AppliedLoad = 0.1
        checkTop.PhiFactor = 0.08
        checkTop.Lx = topLength
        checkTop.Ly = 1
        checkTop.Lb = 1
        checkTop.IsSwayFrame = CBool(1)

        If wall.Diaphragm(1).Type = 0 Then
            ' With a nonzero axial force, both capacities come from the factored axial force.
            ' Otherwise the moment capacity comes from Mn_Conc_Rect and Pa is set to 1.
            If loadTop.AxialForce <> 0 Then
                checkTop.SlendernessRatio = SlabDesign.Mu_RectConc(section, loadTop.AxialForce * fsTop, CBool(1), projectInfo.UnitSystem, strength)
                checkTop.Pa = SlabDesign.Pu_RectSlab(section, checkTop.SlendernessRatio, loadTop.AxialForce * fsTop, checkTop.SlendernessRatio, projectInfo.UnitSystem)
            Else
                checkTop.SlendernessRatio = SlabDesign.Mn_Conc_Rect(section, False, strength, projectInfo.UnitSystem)
                checkTop.Pa = 1
            End If
            ' The ratio is computed only when Pa and SlendernessRatio both equal exactly 1. For
            ' example, axial 3, moment 4 and factor 1 give Sqrt(9 + 16) = 5. Any other value marks
            ' the point unchecked and leaves StressCheck unset.
            If checkTop.Pa = 1 And checkTop.SlendernessRatio = 1 Then
                checkTop.StressCheck = Sqrt((loadTop.AxialForce * fsTop / checkTop.Pa) ^ 2 + (fsTop * loadTop.MomentX / checkTop.SlendernessRatio) ^ 2)
                topUnchecked = False
            Else
                topUnchecked = True
            End If
        End If

        ' Same steps as for the top point, using the bottom stage, case, factor and length.
        checkBottom.Kx = 1
        checkBottom.Ky = 1
        checkBottom.FlexuralCapacity = 1
        checkBottom.ShearCapacity = 1
        checkBottom.Eccentricity = 1
        checkBottom.AppliedLoad = 0.1
        checkBottom.PhiFactor = 0.08
        checkBottom.Lx = bottomLength
        checkBottom.Ly = 1
        checkBottom.Lb = 1
        checkBottom.IsSwayFrame = CBool(1)

        If wall.Diaphragm(1).Type = 0 Then
            If loadBottom.AxialForce <> 0 Then
                checkBottom.SlendernessRatio = SlabDesign.Mu_RectConc(section, loadBottom.AxialForce * fsBottom, CBool(1), projectInfo.UnitSystem, strength)
                checkBottom.Pa = SlabDesign.Pu_RectSlab(section, checkBottom.SlendernessRatio, loadBottom.AxialForce * fsBottom, checkBottom.SlendernessRatio, projectInfo.UnitSystem)
            Else
                checkBottom.SlendernessRatio = SlabDesign.Mn_Conc_Rect(section, False, strength, projectInfo.UnitSystem)
                checkBottom.Pa = 1
            End If
            If checkBottom.Pa = 1 And checkBottom.SlendernessRatio = 1 Then
                checkBottom.StressCheck = Sqrt((loadBottom.AxialForce * fsBottom / checkBottom.Pa) ^ 2 + (fsBottom * loadBottom.MomentX / checkBottom.SlendernessRatio) ^ 2)
                bottomUnchecked = False
            Else
                bottomUnchecked = True
            End If
        End If

        'Check the Design
        Dim newSection As New SectionModule.ConcreteSection(1)

        ' Redesign works on this second copy, so the wall keeps its current section if redesign
        ' fails.
        wall.Diaphragm(1).Copy(newSection)

        ' When both points are unchecked, their StressCheck values set the order; otherwise the
        ' moments do. Each branch makes two calls on the same newSection, pairing one point's
        ' moment and axial force with the other point's factor and length. The second result
        ' overwrites the first.
        If topUnchecked And bottomUnchecked Then
            If checkTop.StressCheck > checkBottom.StressCheck Then
                result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadBottom.MomentX, loadBottom.AxialForce, fsTop, topLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
                result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadTop.MomentX, loadTop.AxialForce, fsBottom, bottomLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
            Else
                result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadTop.MomentX, loadTop.AxialForce, fsBottom, bottomLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
                result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadBottom.MomentX, loadBottom.AxialForce, fsTop, topLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
            End If
        ElseIf loadTop.MomentX > loadBottom.MomentX Then
            ' When the top moment is larger, the bottom loads go first and the top loads last, so
            ' the call with the top loads decides the result.
            result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadBottom.MomentX, loadBottom.AxialForce, fsTop, topLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
            result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadTop.MomentX, loadTop.AxialForce, fsBottom, bottomLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
        Else
            ' Equal moments also land here, with the top loads first and the bottom loads last.
            result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadTop.MomentX, loadTop.AxialForce, fsBottom, bottomLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
            result = CBool(SlabDesign.Redesign_WallSlab_CIRcolTop(newSection, loadBottom.MomentX, loadBottom.AxialForce, fsTop, topLength, CountryLookup.Rebars(), settings.SLB_Smin, settings.SLB_Smax, settings.SLB_DS, settings.WL_SLW_Increase, settings.WL_SLW_Dmax, settings.WL_SP_Dminus, projectInfo, project.Concrete, project.RebarSteel))
        End If

        ' wall is passed ByRef, so the caller sees the new section only on success.
        If result Then
            wall.Diaphragm(1) = newSection
        End If
        Redesign_ReinforcedPileWall = result
    End Function

#End Region

End Module
