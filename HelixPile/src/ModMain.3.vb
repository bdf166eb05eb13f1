' Converts every unit-bearing value in the loaded project from one unit system to another. Both
' systems come as indices into a table of UnitConversion entries, from which one factor object is
' built. ModifyUnitsNew is the driver: it walks each project collection and each design section
' and hands the factor object to per-type converters, several of which are the helper subs below.
' Those helpers multiply fields in place and, when asked, round to digit counts carried by the
' factor object. Most categories sit in their own Try with an empty Catch, so a missing or failing
' collection is skipped while the rest keep converting. Afterwards every design section is flagged
' uncalculated and its plot extents and labels are rebuilt for the new system.
Imports HelixPile.IMG_Settings
Imports HelixPile.MOD_SPT
Imports DeepEx
Imports DeepEx.Utilities

Partial Module ModMain

#Region "Globals"


#End Region


#Region "Unit Conversions"
    ''' <summary>
    ''' MyU1 and MyU2 are zero-based indices into UC: the stored unit system is MyU2 + 1. Values are
    ''' scaled in place with no record of the source system, so calling this twice with the same
    ''' pair scales everything twice. With AskWaterConvert False no prompt is shown and the water
    ''' values set at the end stay as converted.
    ''' </summary>
    Public Sub ModifyUnitsNew(ByVal MyU1 As Integer, ByVal MyU2 As Integer, ByRef UC() As UnitConversion, ByVal DoRound As Boolean, ByRef DS() As SummaryTableBuilder.DesignSection, Optional AskWaterConvert As Boolean = True)


        ' U holds every factor and rounding-digit count used below. Each field is multiplied by
        ' the factor that matches its quantity.
        Dim U As UnitConversion = DetermineUnitConvertor(UC(MyU1), UC(MyU2))
        Dim II, I As Integer

        'Update Tiebacks
        Try
            ' GetUpperBound throws when Tiebacks is Nothing, and the empty Catch then skips
            ' tiebacks entirely. Because the element is passed ByRef, the converted tieback is
            ' written back into the array.
            Dim UB As Integer = Tiebacks.GetUpperBound(0)
            For I = 0 To UB
                ModifyUnits_Tieback(Tiebacks(I), U, DoRound)
            Next I
        Catch ex As Exception
        End Try
        Try
            Dim UB As Integer = MOD_3D_Project.Project3D.Sleeves.Count - 1
            For I = 0 To UB
                MODsoils.ModifyUnits_Soil(MOD_3D_Project.Project3D.Sleeves(I), U, DoRound)
            Next
        Catch ex As Exception
        End Try



        Try
            Dim UB As Integer = MOD_3D_Project.Project3D.Borings.Count - 1

            ' The inner Try lets one failing boring be skipped while the remaining borings still
            ' convert. The outer Try covers a missing Borings collection.
            For I = 0 To UB
                Try
                    ModifyUnits_Layers(MOD_3D_Project.Project3D.Borings(I), U, DoRound)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
        End Try


        Try
            Dim UB As Integer = HelicalAnchors.GetUpperBound(0)

            For I = 0 To UB
                HelicalAnchors(I).ModifyUnits(U, DoRound)
            Next
        Catch ex As Exception
        End Try

        Try
            For Each Fin In MOD_3D_Project.Project3D.PileFinConfigs
                Fin.ModifyUnits(U.D, DoRound, U.i)
            Next

        Catch ex As Exception
        End Try

        Try
            ' Looping 1 to Count and indexing I - 1 visits indices 0 to Count - 1, and a Count of
            ' 0 runs nothing.
            Dim UB As Integer = NonHelicalSections.Count
            For I = 1 To UB
                With NonHelicalSections(I - 1)
                    .ModifyUnits(U, DoRound)
                End With
            Next I
        Catch ex As Exception

        End Try


        Try
            Dim UB As Integer = MOD_Strands.SteelStrands.Count - 1
            For I = 0 To UB
                MOD_Strands.SteelStrands(I).ModifyUnits(U, DoRound)
            Next

        Catch ex As Exception
        End Try

        ' Each design section is converted, then its calculated state and plot settings are reset.
        ' Unlike most steps, the stage conversion on the next line is not inside a Try, so an
        ' exception there leaves this method with the earlier categories already converted.
        Dim UB2 As Integer = DS.GetUpperBound(0)
        I = 0
        Do While I <= UB2
            StageArrayUtils.ModifyUnits_Stage(DS(I).Stages, U, DoRound)


            'Update footings 
            'Update footings and supports
            Try

                For Each fft In DS(I).Footings
                    fft.modifyunits(U, DoRound, DS(I))
                Next
            Catch ex As Exception

            End Try
            Try


                For Each pp In DS(I).Anchors3
                    pp.ModifyUnits(U, DoRound, DS(I))
                Next
            Catch ex As Exception

            End Try
            ' This runs after the anchor conversion, so the plate positions are regenerated from
            ' converted dimensions. UpdateAllPlatePositions runs once for each anchor.
            Try
                For Each pp In DS(I).Anchors3
                    pp.MyPile.GeneratePlatePositions(True)
                    DS(I).UpdateAllPlatePositions(True)
                Next

            Catch ex As Exception

            End Try


            'Update surcharges
            Try

                For II = 0 To DS(I).Surcharges.Count - 1
                    DS(I).Surcharges(II).modifyunits(U, DoRound)
                Next


            Catch ex As Exception

            End Try

            Try

                For II = 0 To DS(I).LineLoads.Count - 1
                    ModifyUnits_LineLoads(DS(I).LineLoads(II), U, DoRound, DS(I))
                Next


            Catch ex As Exception

            End Try


            Try


                ModifyUnits_GroundWater(DS(I).Water, U, DoRound, DS(I))


            Catch ex As Exception

            End Try


            Try


                If DS(I).AlternateSurfaceLines IsNot Nothing Then
                    For II = 0 To DS(I).AlternateSurfaceLines.Count - 1
                        DS(I).AlternateSurfaceLines(II).ModifyUnits(U, DoRound)
                    Next
                End If

            Catch ex As Exception

            End Try

            ' Reference-factor grids are converted only for stages that use them and are already
            ' calculated. This check must run before the loop below clears IsCalculated, or no
            ' grid would ever be converted.
            For II = 0 To DS(I).Stages.Count - 1
                If DS(I).Stages(II).UseReferenceFactors And DS(I).Stages(II).IsCalculated Then
                    Try
                        UnitConversions.ModifyUnits_FlowNet(DS(I).Stages(II).ReferenceFactors, U, DoRound)
                    Catch ex As Exception

                    End Try
                End If
            Next

            ' Clearing the section and stage flags means results computed in the old units are not
            ' treated as current.
            DS(I).IsCalculated = False

            For II = 0 To DS(I).Stages.Count - 1
                DS(I).Stages(II).IsCalculated = False

            Next
            ' The stored unit system is one-based: MyU2 = 0 is stored as 1.
            DS(I).Geometry.UnitSystem = MyU2 + 1
            DS(I).ProjectInfo.UnitSystem = MyU2 + 1


            ' The ground-profile spacing depends on the stored system. Example: MyU2 = 0 gives
            ' UnitSystem 1 and the 10/5 values, while MyU2 = 1 gives UnitSystem 2 and the 2/1
            ' values.
            If DS(I).Geometry.UnitSystem >= 2 Then
                DS(I).GroundProfile.Offset = 2
                DS(I).GroundProfile.Spacing = 1
                DS(I).GroundProfile.MinValue = 2
                DS(I).GroundProfile.MaxValue = 1

            Else
                DS(I).GroundProfile.Offset = 10
                DS(I).GroundProfile.Spacing = 5
                DS(I).GroundProfile.MinValue = 10
                DS(I).GroundProfile.MaxValue = 5

            End If

            DS(I).Geometry.UnitSystem = MyU2 + 1
            ModifyUnits_ProjectInfo(DS(I).Geometry, U, DoRound)
            ModifyUnits_ProjectInfo(DS(I).ProjectInfo, U, DoRound)

            ' ResetProjectInfo runs after the extents are scaled and receives the new unit system.
            ResetProjectInfo(DS(I).Geometry, DS(I).Geometry.UnitSystem)
            ResetProjectInfo(DS(I).ProjectInfo, DS(I).Geometry.UnitSystem)

            ' Geometry is replaced by ProjectInfo, so the plot extents and axis labels below all
            ' follow ProjectInfo's converted bounds.
            DS(I).Geometry = DS(I).ProjectInfo
            DS(I).GroundProfile.Xmin = DS(I).ProjectInfo.Left
            DS(I).GroundProfile.Xmax = DS(I).ProjectInfo.Right
            DS(I).GroundProfile.Ymax = DS(I).ProjectInfo.Top
            DS(I).GroundProfile.Ymin = DS(I).ProjectInfo.Bottom
            DS(I).GroundProfile.XLabel = "X (" & DS(I).Geometry.UnitL & ")"
            DS(I).GroundProfile.YLabel = "Z (" & DS(I).Geometry.UnitL & ")"
            Recheck_Stages(DS(I).Stages, DS(I).ProjectInfo, DS(I))
            ' Every section's profile defaults are taken from the first section's geometry.
            SetDefaultGlobal(DS(I).GroundProfile, DS(0).Geometry)


            Try

                If DS(I).SurfaceLines IsNot Nothing Then
                    For II = 0 To DS(I).SurfaceLines.Count - 1
                        DS(I).SurfaceLines(II).ModifyUnits(U, DoRound)
                    Next
                End If
            Catch ex As Exception

            End Try
            I = I + 1
        Loop

        ' Material tables are shared by all sections, so they are converted once, outside the
        ' section loop.
        ModifyUnits_Materials(Concrete, U, DoRound)
        ModifyUnits_Materials(Steel, U, DoRound)
        ModifyUnits_Materials(RebarSteel, U, DoRound)
        ModifyUnits_Materials(UserMat, U, DoRound)
        ModifyUnits_Materials(Timber, U, DoRound)

        ' The 3D project's general info is taken from the first design section and then reset to
        ' the new system.
        MOD_3D_Project.Project3D.GeneralInfo = DS(0).ProjectInfo
        ResetProjectInfo(MOD_3D_Project.GeneralInfo, MyU2 + 1)

        Try
            SptAnalysis.Analysis.ModifyUnits(U)
        Catch ex As Exception
        End Try
        Try

            If MOD_3D_Project.Project3D.SptRecords IsNot Nothing Then
                For I = 0 To MOD_3D_Project.Project3D.SptRecords.Count - 1
                    MOD_3D_Project.Project3D.SptRecords(I).ConvertUnits(U, DoRound)
                Next
            End If
        Catch ex As Exception

        End Try

        Try

            If MOD_LoadTest.LoadTestRecords IsNot Nothing Then
                For I = 0 To MOD_LoadTest.LoadTestRecords.GetUpperBound(0)
                    MOD_LoadTest.LoadTestRecords(I).ModifyUnits(U, DoRound)
                Next
            End If
        Catch ex As Exception

        End Try

        Try

            If MOD_LoadTest.LoadTestRecordsLat IsNot Nothing Then
                For I = 0 To MOD_LoadTest.LoadTestRecordsLat.GetUpperBound(0)
                    MOD_LoadTest.LoadTestRecordsLat(I).ModifyUnits(U, DoRound)
                Next
            End If
        Catch ex As Exception

        End Try

        Try

            If TorqueInstallationProfiles IsNot Nothing Then
                For I = 0 To TorqueInstallationProfiles.GetUpperBound(0)
                    TorqueInstallationProfiles(I).ModifyUnits(U, DoRound)
                Next
            End If
        Catch ex As Exception

        End Try

        ' BB stays False unless a prompt is shown and answered Yes. Only two cases prompt: any
        ' conversion to system 0, or a conversion from system 0 to another system. A conversion
        ' between two non-zero systems never changes the water value.
        Dim BB As Boolean = False
        If MyU2 = 0 Then
            Dim Sx As String
            Sx = "Would you like to change the water density to 62.4 pcf?"

            If AskWaterConvert = True Then

                If MsgBox(Sx, MsgBoxStyle.YesNo, "Recommendation: Water density") = MsgBoxResult.Yes Then
                    BB = True
                Else
                    BB = False
                End If
            End If
            If BB = True Then
                For III = 0 To DS.GetUpperBound(0)
                    ' The value replaces, rather than scales, the first wall's water value in
                    ' every section.
                    DS(III).Walls(0).GroundWater.Height = 62.4
                Next
            End If
        ElseIf MyU1 = 0 And MyU2 >= 1 Then
            Dim Sx As String
            Sx = "Would you like to change the water density to 10 kN/m3?"
            If AskWaterConvert = True Then
                If MsgBox(Sx, MsgBoxStyle.YesNo, "Recommendation: Water density") = MsgBoxResult.Yes Then
                    BB = True
                Else
                    BB = False
                End If
            End If
            If BB = True Then
                For III = 0 To DS.GetUpperBound(0)
                    ' The base value 10 is scaled by a ratio of Gravity factors. Example: MyU2 = 1
                    ' makes the ratio 1, so the value is exactly 10.
                    DS(III).Walls(0).GroundWater.Height = 10 * UnitConvert(1).Gravity / UnitConvert(MyU2).Gravity
                Next
            End If
        End If
        ' Geotextiles and stone columns are converted last, outside any Try, so a Nothing
        ' collection here raises out of the method.
        For Each GT In MOD_3D_Project.Project3D.GeoTextiles
            GT.ModifyUnits_Geotextile(U, DoRound)
        Next

        For Each Scs In MOD_3D_Project.Project3D.StoneColumnSections
            Scs.ModifyUnits(U, DoRound)
        Next


    End Sub

    ''' <summary>
    ''' Converts every stage in ST in place. Surface points, water levels, bottom and cut levels
    ''' scale by U.L, and pressures and earthquake values scale by their own factors. ST and each
    ''' LeftSurface array must be non-Nothing, because GetUpperBound is called on them.
    ''' </summary>
    Public Sub ModifyUnits_Stage(ByRef ST() As StageListHelpers.StageSettings, ByVal U As UnitConversion, ByVal DoRound As Boolean)

        Dim J, I As Integer
        Dim UB As Integer = ST.GetUpperBound(0)

        For I = 0 To UB
            For J = 0 To ST(I).LeftSurface.GetUpperBound(0)
                ST(I).LeftSurface(J).X *= U.L
                ST(I).LeftSurface(J).Y *= U.L
                ' Rounding happens right after scaling, so each point keeps three decimals in the
                ' new system.
                If DoRound = True Then
                    ST(I).LeftSurface(J).X = Math.Round(ST(I).LeftSurface(J).X, 3)
                    ST(I).LeftSurface(J).Y = Math.Round(ST(I).LeftSurface(J).Y, 3)
                End If

            Next
            ST(I).WaterData.Z *= U.L
            ST(I).WaterData.PrimaryValue *= U.L
            ST(I).bl *= U.L
            ST(I).Zcut *= U.L
            If DoRound = True Then
                ST(I).bl = Math.Round(ST(I).bl, 3)
                ST(I).Zcut = Math.Round(ST(I).Zcut, 3)
                ST(I).WaterData.Z = Math.Round(ST(I).WaterData.Z, 3)
                ST(I).WaterData.PrimaryValue = Math.Round(ST(I).WaterData.PrimaryValue, 3)
            End If
        Next


        For I = 0 To UB
            ' These values scale by the ratio of two factors. Example: SectionModulus = 2 and L =
            ' 0.5 give a multiplier of 4.
            ST(I).Drive_TwoStep_RM1 *= U.SectionModulus / U.L
            ST(I).Drive_TwoStep_RM2 *= U.SectionModulus / U.L
            If DoRound = True Then
                ST(I).Drive_TwoStep_RM1 = Math.Round(ST(I).Drive_TwoStep_RM1, 4)
                ST(I).Drive_TwoStep_RM2 = Math.Round(ST(I).Drive_TwoStep_RM2, 4)
            End If

            ST(I).EQ_Ubot *= U.SectionModulus
            ST(I).EQ_Utop *= U.SectionModulus
            ST(I).EQ_Zbot *= U.L
            ST(I).EQ_Ztop *= U.L
            ST(I).EQ_DXallowDes *= U.Dx
            ST(I).EQ_aMax *= U.L
            ST(I).EQ_vMax *= U.L

            ' Of the earthquake values, only the allowable displacement, acceleration and velocity
            ' are rounded, using digit counts from U.
            If DoRound = True Then
                ST(I).EQ_DXallowDes = Math.Round(ST(I).EQ_DXallowDes, U.j)
                ST(I).EQ_aMax = Math.Round(ST(I).EQ_aMax, U.h)
                ST(I).EQ_vMax = Math.Round(ST(I).EQ_vMax, U.h)

            End If

            ST(I).PassiveMaxPressure *= U.SectionModulus
            If DoRound Then ST(I).PassiveMaxPressure = Math.Round(ST(I).PassiveMaxPressure, U.o)

        Next
        ' StabilityValue2 scales by the Dx factor and is not rounded.
        For I = 0 To UB
            ST(I).StabilityValue2 *= U.Dx
        Next


        For I = 0 To UB
            ST(I).GeneralInfo.ModifyUnits(U, DoRound)
        Next


    End Sub
    ''' <summary>
    ''' Scales each tieback property by the factor for its quantity. Ixx uses Dx to the fourth
    ''' power: Dx = 2 multiplies Ixx by 16. When rounding, the digit counts come from U, and Afree
    ''' keeps two more decimals than the other areas.
    ''' </summary>
    Public Sub ModifyUnits_Tieback(ByRef S As Calculations.Tieback, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        S.Dfix *= U.Dx
        S.Dinternal *= U.Dx
        S.Dstrand *= U.Dx
        S.Afree *= U.CrossSectionArea
        S.Astrand *= U.CrossSectionArea
        S.Afix *= U.CrossSectionArea
        S.Ixx *= U.Dx ^ 4
        S.Sxx *= U.EnergyFactor
        S.Efix *= U.E
        S.Efree *= U.E
        S.ConcreteStrength *= U.DensityFactor
        S.YieldStrength *= U.DensityFactor
        S.Pressure *= U.PressureRatio
        S.Clim1 *= U.SectionModulus
        S.Clim2 *= U.SectionModulus
        S.Fall *= U.PoissonRatio
        S.FallGEO *= U.PoissonRatio
        S.Fmax *= U.PoissonRatio
        S.FmaxGEO *= U.PoissonRatio
        If DoRound = True Then
            S.Dfix = Math.Round(S.Dfix, U.i)
            S.Dinternal = Math.Round(S.Dinternal, U.i)
            S.Dstrand = Math.Round(S.Dstrand, U.i)
            S.Afree = Math.Round(S.Afree, U.m + 2)
            S.Astrand = Math.Round(S.Astrand, U.m)
            S.Afix = Math.Round(S.Afix, U.m)
            S.Ixx = Math.Round(S.Ixx, U.r + 3)
            S.Sxx = Math.Round(S.Sxx, U.Code11 + 3)
            S.Efix = Math.Round(S.Efix, U.ModulusDigits)
            S.Efree = Math.Round(S.Efree, U.ModulusDigits)
            S.ConcreteStrength = Math.Round(S.ConcreteStrength, U.n)
            S.YieldStrength = Math.Round(S.YieldStrength, U.n)
            S.Pressure = Math.Round(S.Pressure, 2)
            S.Clim1 = Math.Round(S.Clim1, U.o)
            S.Clim2 = Math.Round(S.Clim2, U.o)
            S.Fall = Math.Round(S.Fall, U.rF)
            S.FallGEO = Math.Round(S.FallGEO, U.rF)
            S.Fmax = Math.Round(S.Fmax, U.rF)
            S.FmaxGEO = Math.Round(S.FmaxGEO, U.rF)

        End If

    End Sub
    ''' <summary>
    ''' PxLoads, PzLoads and ZPositions hold one entry per stage of DS, so each must have at least
    ''' DS.Stages.Count elements. The loads scale by PoissonRatio / L. Example: factors 4 and 2
    ''' double each load.
    ''' </summary>
    Public Sub ModifyUnits_LineLoads(ByRef L As LineLoads.LineLoad, ByVal U As UnitConversion, ByVal DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim J As Integer
        Dim UB As Integer = DS.Stages.Count - 1
        For J = 0 To UB
            L.PxLoads(J) *= U.PoissonRatio / U.L
            L.PzLoads(J) *= U.PoissonRatio / U.L
            L.ZPositions(J) *= U.L
        Next

        L.XPosition *= U.L
        If DoRound = True Then
            For J = 0 To UB
                L.PxLoads(J) = Math.Round(L.PxLoads(J), 3)
                L.PzLoads(J) = Math.Round(L.PzLoads(J), 3)
                ' Z positions keep one more decimal than the X position.
                L.ZPositions(J) = Math.Round(L.ZPositions(J), U.h + 1)

            Next
            L.XPosition = Math.Round(L.XPosition, U.h)

        End If
    End Sub
    ''' <summary>
    ''' Only the water value Height changes, multiplied by U.Gravity and rounded to U.k digits.
    ''' </summary>
    Public Sub ModifyUnits_GroundWater(ByRef GW As FlowBoundaryHelpers.FlowSettings, ByVal U As UnitConversion, ByVal DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim UB As Integer = DS.Stages.Count - 1
        GW.Height *= U.Gravity

        If DoRound = True Then
            GW.Height = Math.Round(GW.Height, U.k)
        End If
    End Sub

    ''' <summary>
    ''' The layers are one-based, from 1 to Nlayers, so index 0 is not touched. The boring's own
    ''' coordinates scale by U.L, and when rounding is requested they are rounded to three decimals.
    ''' </summary>
    Public Sub ModifyUnits_Layers(ByRef L As BoringHelpers.Boring, ByVal U As UnitConversion, ByVal DoRound As Boolean)

        Dim J, I As Integer
        Dim NL As Integer
        NL = L.Nlayers
        L.X *= U.L
        L.Y *= U.L
        L.Z *= U.L

        For I = 1 To NL

            L.Layers(I).EL *= U.L

        Next I

        If DoRound = True Then


            For I = 1 To NL

                L.Layers(I).EL = Math.Round(L.EL(I), 3)

            Next I
            L.X = Math.Round(L.X, 3)
            L.Y = Math.Round(L.Y, 3)
            L.Z = Math.Round(L.Z, 3)

        End If

    End Sub
    ''' <summary>
    ''' Converts every point of a two-dimensional flow grid in place. Heads and coordinates scale by
    ''' L, pore pressure by SectionModulus, and permeabilities by Dx.
    ''' </summary>
    Public Sub ModifyUnits_FlowNet(ByRef G(,) As GroundWaterPoint, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        Dim I, J, UBI, UBJ As Integer
        UBI = G.GetUpperBound(0)
        UBJ = G.GetUpperBound(1)

        For I = 0 To UBI
            For J = 0 To UBJ
                G(I, J).H *= U.L
                G(I, J).Ho *= U.L
                G(I, J).Hp *= U.L
                G(I, J).u *= U.SectionModulus
                G(I, J).kx *= U.Dx
                G(I, J).ky *= U.Dx
                G(I, J).X *= U.L
                G(I, J).Y *= U.L
            Next J
        Next I
        ' Coordinates are not rounded here. Permeabilities keep nine decimals instead of a digit
        ' count from U.
        If DoRound = True Then
            For I = 0 To UBI
                For J = 0 To UBJ
                    G(I, J).H = Math.Round(G(I, J).H, U.h)
                    G(I, J).Ho = Math.Round(G(I, J).Ho, U.h)
                    G(I, J).Hp = Math.Round(G(I, J).Hp, U.h)
                    G(I, J).u = Math.Round(G(I, J).u, U.o)
                    G(I, J).kx = Math.Round(G(I, J).kx, 9)
                    G(I, J).ky = Math.Round(G(I, J).ky, 9)
                Next J
            Next I
        End If


    End Sub
    ''' <summary>
    ''' Scales the four extents by L. Calling it again on a ProjectInfo2 that was already converted
    ''' would scale the extents a second time.
    ''' </summary>
    Public Sub ModifyUnits_ProjectInfo(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal U As UnitConversion, ByVal DoRound As Boolean)
        MyI.Left *= U.L
        MyI.Right *= U.L
        MyI.Top *= U.L
        MyI.Bottom *= U.L

        If DoRound = True Then
            MyI.Left = Math.Round(MyI.Left, 3)
            MyI.Right = Math.Round(MyI.Right, 3)
            MyI.Top = Math.Round(MyI.Top, 3)
            MyI.Bottom = Math.Round(MyI.Bottom, 3)
        End If
    End Sub

#End Region


#Region "3D Section and Tieback Save and load"

#End Region

End Module
