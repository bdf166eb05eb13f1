Partial Module SoilReinforcement

    Partial Public Class Support

        ''' <summary>
        ''' ADD THE SOIL REINFORCEMENT PART of the footings of the buildings (as SoilReinf_LineFootingsSur
        ''' does for the line footings): each footing of an active building goes through SoilReinf_Line_FootingSur.
        ''' </summary>
        Public Shared Sub SoilReinf_BuildingsSur(ByRef StageNum As Integer, ByRef LB As List(Of BuildingModel.Building), ByRef Arrays As AnchorModule.StageArrays, ByRef Solver As WallAnalysis.WallSolver, ByRef EF As Double, ByRef AF As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef UnitIndex As Integer, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef Section As SummaryTableBuilder.DesignSection, ByRef Code As SoilCodeDefaults.SoilCodeSet, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel, ByRef YInt As Double, ByVal OmitLiveLoads As Boolean)

            If LB.Count = 0 Then Exit Sub

            Dim Bweight As Double = Math.Max(YInt * 1.0, 1.25)
            Dim BweightArray As Double = Bweight
            Try
                For Each Bld As BuildingModel.Building In LB
                    If Bld.IsActive Is Nothing OrElse StageNum > Bld.IsActive.GetUpperBound(0) OrElse Not Bld.IsActive(StageNum) Then Continue For
                    If Bld.Foot Is Nothing Then Continue For
                    For Each Ft As FootingModule.Footing In Bld.Foot
                        If Ft IsNot Nothing AndAlso Ft.IsActive(StageNum) Then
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
        Dim Slab As ConcreteSection = Walls(Strut.Index)
        Dim wUW As Double = SlabDesign.W_Slab(Slab, Unit.UnitSystem, Unit, Concretes(Slab.ConcMatIndex).UnitWeight)
        Dim Lx As Double = Strut.Lfree
        If Strut.UseCustomUnbraced Then Lx = Strut.LuV
        Return (DSE * wUW + DSW * Strut.Spacing * (Strut.LiveLoads(i) - Strut.AuxValue11(i))) * Lx / 2
    End Function

End Module
