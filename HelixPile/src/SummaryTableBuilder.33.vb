Imports System.Math

Partial Module SummaryTableBuilder
    ' Project unit system numbers as the wall checks below compare them: the systems above SI
    ' take the metric rebars, and SI is also the MaterialTable entry the sizes scale from.
    Private Enum UnitsSystem
        SI = 1
    End Enum
    ' Section type codes as the section lists number them: 0 the rectangle and 2 the channel (C/U)
    ' in both the concrete and the steel lists, 10 timber (the concrete section list's code; the
    ' steel beam list gives timber none, so the wall's beam takes the same one).
    Private Enum BeamType
        RC_Rectangular = 0
        Channel = 2
        Timber = 10
    End Enum
    ' Retaining structure types of Wall.WallType as the unbraced-length and shear checks below name them.
    ' No file gives their codes: numbered in the order the checks name them.
    Private Enum WallTypes
        Cantilever = 0
        AnchoredWall = 1
        MSEW = 2
        ConfinedRetainedWall = 3
        SupportedEmbeddedWall = 4
        TwoTierWall = 5
    End Enum

    ''' <summary>
    ''' Determines the unbraced length in a retaining structure
    ''' </summary>
    ''' <param name="MyProj">The project containing wall and excavation data</param>
    ''' <param name="WallIndex">The index of the wall in question</param>
    ''' <param name="WTOP_GeometryIndex">The index of the excavation level above the wall in question. This is only used if there are no supports.</param>
    ''' <param name="WBOTTOM_GeometryIndex">The index of the excavation level below the wall in question. This is only used if there are no supports.</param>
    ''' <param name="WTOP_index">The index of the excavation level above the wall in question</param>
    ''' <param name="WBOTTOM_index">The index of the excavation level below the wall in question</param>
    ''' <param name="lu1">The unbraced length associated with the excavation above the wall in question</param>
    ''' <param name="lu2">The unbraced length associated with the excavation below the wall in question</param>
    ''' <param name="myWallSection">The wall section. Used here to determine the height of the wall</param>
    Public Sub DetermineUnbracedLengthsAtWallElevation(ByRef MyProj As DesignSection, ByRef WallIndex As Integer, ByRef WTOP_GeometryIndex As Integer, ByRef WBOTTOM_GeometryIndex As Integer, ByRef WTOP_index As Integer, ByRef WBOTTOM_index As Integer, ByRef lu1 As Double, ByRef lu2 As Double, ByRef myWallSection As ProjectModel)

        Dim H As Double
        Select Case MyProj.Walls(WallIndex).MyWall.WallType
            Case WallTypes.Cantilever, WallTypes.AnchoredWall, WallTypes.MSEW, WallTypes.ConfinedRetainedWall
                H = MyProj.GetWallSection(WallIndex, myWallSection) * MyProj.Walls(WallIndex).MyWall.WallWidth
            Case WallTypes.SupportedEmbeddedWall
                'No adjustment necessary
            Case WallTypes.TwoTierWall
                'This type of structure must be visited under the Stages case
        End Select

        'Determine the unbraced length at each of the stages. The output varies depending on whether
        'supports were included

        If MyProj.Supports2.Count = 0 Then
            lu1 = WallDesign.Lu_Wall_At_I_noSupports(WTOP_GeometryIndex, MyProj.Walls(WallIndex).Settings, MyProj.Walls(WallIndex).Stages, MyProj.Walls(WallIndex).Settings.RES.EL(WTOP_index), H, True)
            lu2 = WallDesign.Lu_Wall_At_I_noSupports(WBOTTOM_GeometryIndex, MyProj.Walls(WallIndex).Settings, MyProj.Walls(WallIndex).Stages, MyProj.Walls(WallIndex).Settings.RES.EL(WBOTTOM_index), H, True)
        Else
            lu1 = WallDesign.Lu_Wall_At_I_wSupports(WTOP_GeometryIndex, MyProj.Walls(WallIndex).Settings, MyProj.Supports2, MyProj.Walls(WallIndex).Stages, MyProj.Walls(WallIndex).Settings.RES.EL(WTOP_index), H, WallIndex, True)
            lu2 = WallDesign.Lu_Wall_At_I_wSupports(WBOTTOM_GeometryIndex, MyProj.Walls(WallIndex).Settings, MyProj.Supports2, MyProj.Walls(WallIndex).Stages, MyProj.Walls(WallIndex).Settings.RES.EL(WBOTTOM_index), H, WallIndex, True)
        End If

    End Sub


    ''' <summary>
    ''' Automatically decides the spacing for a soldier pile wall.
    ''' It sets the S and Sact properties of the passed wall
    ''' </summary>
    ''' <param name="myWall">The wall in question</param>
    ''' <param name="Concrete">The settings that provide the scale factor</param>
    ''' <param name="Sreduction_pass">The factor applied to the excavation side to reduce the spacing in the passive side</param>
    ''' <param name="Sreduction_act">The factor applied to the water side to reduce the spacing in the active side</param>
    Public Sub AutoDimSoldierPileWall(ByRef myWall As WallDesign.Wall, ByRef Concrete As ProjectInfoHelper.ProjectInfo2, ByRef Sreduction_pass As Double, ByRef Sreduction_act As Double)

        Dim gw As Double = Concrete.Scale

        'Set the wall spacing to the minimum spacing allowed

        myWall.Width = Math.Round(myWall.Beam.D / gw, 2)
        If myWall.Beam.Type <> BeamType.Timber Then
            If myWall.S < myWall.Beam.bf / gw Then
                myWall.S = Math.Round(myWall.Beam.bf / gw * 1.2, 2)
            End If
            If myWall.Beam.Type = BeamType.Channel And myWall.UseDoubleChannel Then
                'The spacing of a double channel is twice the flange width, however, the back to back spacing is not clear. So, we should
                'use the offset provided by the user
                myWall.Sact = Math.Round((2.0 * myWall.Beam.bf + myWall.ChannelOffset) / gw, 2)
            Else
                myWall.Sact = Math.Round(myWall.Beam.bf / gw, 2)
            End If
        Else
            myWall.S = Math.Max(myWall.Width, myWall.S)
            myWall.Sact = myWall.Width
        End If

        myWall.Swater = myWall.Sact

        myWall.Sact = Math.Min(myWall.S, myWall.Sact * Sreduction_act)
        myWall.Spass = Math.Min(myWall.S, myWall.Sact * Sreduction_pass)

    End Sub


    ''' <summary>
    ''' Gets the value of the spacing of the soldier pile wall assuming all the piles are part of the active zone
    ''' </summary>
    ''' <param name="myWall">The wall under consideration</param>
    ''' <param name="Concrete">The settings that provide the scale factor</param>
    Public Function SoldierPileSact(ByRef myWall As WallDesign.Wall, ByRef Concrete As ProjectInfoHelper.ProjectInfo2) As Double

        Dim gw As Double = Concrete.Scale

        If myWall.Beam.Type <> BeamType.Timber Then
            If myWall.Beam.Type = BeamType.Channel And myWall.UseDoubleChannel Then
                'We should use the offset provided by the user
                Return Math.Round((2.0 * myWall.Beam.bf + myWall.ChannelOffset) / gw, 2)
            Else
                Return Math.Round(myWall.Beam.bf / gw, 2)
            End If
        Else
            Return Math.Round(myWall.Beam.D / gw, 2)
        End If


    End Function


    Public Sub CheckWallShearReinforcementRequired(ByRef walls As WallDesign.Wall(), ByRef Unitsystem As ProjectInfoHelper.ProjectInfo2, ByRef show_warning_message As Boolean)
        If walls Is Nothing Then Exit Sub
        For i = 1 To walls.GetUpperBound(0)
            CheckWallShearReinforcementRequired(walls(i), Unitsystem, show_warning_message)
        Next
    End Sub


    Public Sub CheckWallShearReinforcementRequired(ByRef myWall As WallDesign.Wall, ByRef Unitsystem As ProjectInfoHelper.ProjectInfo2, ByRef show_warning_message As Boolean)

        If (myWall.WallType = WallTypes.Cantilever Or myWall.WallType = WallTypes.ConfinedRetainedWall Or myWall.WallType = WallTypes.AnchoredWall) AndAlso myWall.UseReinforcement And
            myWall.UsePlainConcrete = False Then

            Dim ShearReinforcementRebar As SlabDesign.Rebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "N5"), ShearReinforcementSize As Double = 5 / 8.0

            If Unitsystem.UnitSystem > UnitsSystem.SI Then
                ShearReinforcementRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "12")
                If ShearReinforcementRebar.Name = "" Then ShearReinforcementRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), GeometryHelpers.ConfigTextTwo & "W3")
                Dim fAC As Double = UnitConversions.MaterialTable(UnitsSystem.SI).Dx / UnitConversions.MaterialTable(Unitsystem.UnitSystem - 1).Dx
                ShearReinforcementSize = Math.Round(Math.Min(0.25 * fAC, myWall.Diaphragm(0).Height / 8), 3)
            End If

            Dim MyChoice As DialogResult = DialogResult.No
            Dim ttl As String = UnitConversions.AppTitle & "Problem detected!"
            If UnitConversions.StageCount = UnitsSystem.SI Then ttl = UnitConversions.AppTitle & "Problem detected"
            Dim msg As String

            If Not myWall.UseMultipleSlabs Then
                'Shear slabs
                'Adjust the diaphragm reinforcement depending on the type of diaphragm
                MyChoice = DialogResult.No
                If myWall.Diaphragm(0).ShearRebar.SteelArea = 0 Then
                    msg = "Error: Diaphragm (Single slab)" & myWall.Name & " has no shear slab reinforcement."
                    msg &= ControlChars.NewLine & "Only basic strand reinforcement has been used in its place: " & ShearReinforcementRebar.Name & " at a spacing of " & ShearReinforcementSize & ControlChars.NewLine & "Please note that " & programName & " uses the materials menu default setting for basic reinforcements: " & Unitsystem.Finish & ControlChars.NewLine & ControlChars.NewLine & "Do you want to automatically adjust the shear slab using the basic strand option"
                    If show_warning_message Then
                        If Not WallDesign.SuppressMessages Then
                            MyChoice = CType(MsgBox(msg, MsgBoxStyle.Information + MsgBoxStyle.YesNo, ttl), DialogResult)
                        Else
                            MyChoice = Windows.Forms.DialogResult.Yes
                        End If
                    Else
                        MyChoice = Windows.Forms.DialogResult.Yes
                    End If
                    If MyChoice = Windows.Forms.DialogResult.Yes Then
                        myWall.Diaphragm(0).ShearRebar = ShearReinforcementRebar
                        myWall.Diaphragm(0).ShearSpacingVertical = ShearReinforcementSize
                    End If
                End If

                'Shear reinforcement spacing
                MyChoice = DialogResult.No
                If myWall.Diaphragm(0).ShearSpacingVertical = 0 Then
                    msg = "Error: Diaphragm (Single slab)" & myWall.Name & " has no shear slab reinforcement spacing defined."
                    msg &= ControlChars.NewLine & "A fallback spacing has been assigned; specifically, " & ShearReinforcementSize & ControlChars.NewLine & "Please note that " & programName & " uses the materials menu default setting for basic reinforcements: " & Unitsystem.Finish & ControlChars.NewLine & ControlChars.NewLine & "Do you want to automatically adjust the shear spacing using the fallback distance"
                    If show_warning_message Then
                        If Not WallDesign.SuppressMessages Then
                            MyChoice = CType(MsgBox(msg, MsgBoxStyle.Information + MsgBoxStyle.YesNo, ttl), DialogResult)
                        Else
                            MyChoice = Windows.Forms.DialogResult.Yes
                        End If
                    Else
                        MyChoice = Windows.Forms.DialogResult.Yes
                    End If
                    If MyChoice = Windows.Forms.DialogResult.Yes Then
                        myWall.Diaphragm(0).ShearSpacingVertical = ShearReinforcementSize
                    End If
                End If

            Else

                For i = 1 To myWall.Diaphragm.GetUpperBound(0)

                    'Shear slabs
                    'Adjust the diaphragm reinforcement depending on the type of diaphragm
                    MyChoice = DialogResult.No
                    If myWall.Diaphragm(i).ShearRebar.SteelArea = 0 Then
                        msg = "Error: Diaphragm " & myWall.Name & " has no shear slab " & i.ToString & " reinforcement."
                        msg &= ControlChars.NewLine & "Only basic strand reinforcement has been used in its place: " & ShearReinforcementRebar.Name & " at a spacing of " & ShearReinforcementSize & ControlChars.NewLine & "Please note that " & programName & " uses the materials menu default setting for basic reinforcements: " & Unitsystem.Finish & ControlChars.NewLine & ControlChars.NewLine & "Do you want to automatically adjust the shear slab using the basic strand option"
                        If show_warning_message Then
                            If Not WallDesign.SuppressMessages Then
                                MyChoice = CType(MsgBox(msg, MsgBoxStyle.Information + MsgBoxStyle.YesNo, ttl), DialogResult)
                            Else
                                MyChoice = Windows.Forms.DialogResult.Yes
                            End If
                        Else
                            MyChoice = Windows.Forms.DialogResult.Yes
                        End If
                        If MyChoice = Windows.Forms.DialogResult.Yes Then
                            myWall.Diaphragm(i).ShearRebar = ShearReinforcementRebar
                            myWall.Diaphragm(i).ShearSpacingVertical = ShearReinforcementSize
                        End If
                    End If

                    'Shear reinforcement spacing
                    MyChoice = DialogResult.No
                    If myWall.Diaphragm(i).ShearSpacingVertical = 0 Then
                        msg = "Error: Diaphragm " & myWall.Name & " has no shear slab " & i.ToString & " reinforcement spacing defined."
                        msg &= ControlChars.NewLine & "A fallback spacing has been assigned; specifically, " & ShearReinforcementSize & ControlChars.NewLine & "Please note that " & programName & " uses the materials menu default setting for basic reinforcements: " & Unitsystem.Finish & ControlChars.NewLine & ControlChars.NewLine & "Do you want to automatically adjust the shear spacing using the fallback distance"
                        If show_warning_message Then
                            If Not WallDesign.SuppressMessages Then
                                MyChoice = CType(MsgBox(msg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, ttl), DialogResult)
                            Else
                                MyChoice = Windows.Forms.DialogResult.Yes
                            End If
                        Else
                            MyChoice = Windows.Forms.DialogResult.Yes
                        End If
                        If MyChoice = Windows.Forms.DialogResult.Yes Then
                            myWall.Diaphragm(i).ShearSpacingVertical = ShearReinforcementSize
                        End If
                    End If

                Next

            End If

        End If

    End Sub


    ''' <summary>
    ''' Moves the surface elevation
    ''' </summary>
    ''' <remarks>Allows us to translate the whole soil strat banks and walls up or down.</remarks>
    Public Sub MoveSurfaceEL(ByRef surfaces() As GraphDrawing2.DataPoint, ByRef DY As Double)

        'Change all surface elevations by  DY
        Try
            For i = 0 To surfaces.GetUpperBound(0)
                surfaces(i).Y += DY
            Next i
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Activates or deactivates the supports in a project.
    ''' </summary>
    ''' <param name="TB">The set of supports</param>
    ''' <param name="Activate">If true, the supports will be activated</param>
    ''' <param name="ExpandDim">If true, all the entries of the IsActive array are first reset to active</param>
    ''' <param name="iStagei">The index of the first stage used by the supports in question</param>
    ''' <param name="iStagef">The index of the final stage used by the supports in question</param>
    ''' <param name="nStages">The total number of stages in the structure</param>
    Public Sub ActivateSupportForStages(ByRef TB As SoilReinforcement.Support, ByVal Activate As Boolean, ByVal ExpandDim As Boolean, ByVal iStagei As Integer, ByVal iStagef As Integer, ByVal nStages As Integer)

        Dim i As Integer

        If ExpandDim Then
            For i = 1 To TB.IsActive.GetUpperBound(0)
                TB.IsActive(i) = True
                TB.AutoLength(i) = True
            Next i
        End If

        For i = iStagei To iStagef
            TB.IsActive(i) = Activate
        Next

    End Sub

    ''' <summary>
    ''' Sets the support end as fix or free
    ''' </summary>
    ''' <param name="TB">The set of supports</param>
    ''' <param name="Fix">If true, the supports will be fixed at their ends. Otherwise, they will be free.</param>
    ''' <param name="ExpandDim">If true, all the entries of the IsFixedAtEnd array are first reset to fixed</param>
    ''' <param name="iStagei">The index of the first stage used by the supports in question</param>
    ''' <param name="iStagef">The index of the final stage used by the supports in question</param>
    ''' <param name="nStages">The total number of stages in the structure</param>
    Public Sub SetSupportEndFix(ByRef TB As SoilReinforcement.Support, ByVal Fix As Boolean, ByVal ExpandDim As Boolean, ByVal iStagei As Integer, ByVal iStagef As Integer, ByVal nStages As Integer)

        Dim i As Integer

        If ExpandDim Then
            For i = 1 To TB.IsActive.GetUpperBound(0)
                TB.IsFixedAtEnd(i) = True
            Next i
        End If

        For i = iStagei To iStagef
            TB.IsFixedAtEnd(i) = Fix
        Next

    End Sub


    ''' <summary>
    ''' Adds a new set of tiebacks to the geotechnical structure. The method automatically uses the available data in  geotechnical structure.
    ''' </summary>
    ''' <param name="UnitConversion">The unit settings</param>
    ''' <param name="TBSA">The array of tiebacks to establish. It is resized to hold three default sets of tiebacks.</param>
    ''' <param name="Parameters">The deep excavation structure containing all the supporting DEEPEX data</param>
    Public Sub SetDefaultTiebacks(ByRef UnitConversion As ProjectInfoHelper.ProjectInfo2, ByRef TBSA() As Calculations.Tieback, ByRef Parameters As ProjectModel)

        ReDim Preserve TBSA(2)

        For i = 0 To 2
            Dim STR = New Calculations.Tieback
            TBSA(i) = STR

            TBSA(i).StrandColor = Color.Black
            TBSA(i).Name = "ANC" & CStr(i)
            TBSA(i).FixColor = Color.LightGray
            TBSA(i).Dfix = 0.75
            If UnitConversion.UnitSystem > UnitsSystem.SI Then TBSA(i).Dfix = Math.Round(0.25 / UnitConversions.MaterialTable(UnitConversion.UnitSystem - 1).Dx, 2)
            TBSA(i).Afix = Math.Round(Math.PI * TBSA(i).Dfix ^ 2 / 4, 2)
            TBSA(i).Dstrand = 0.5 * 25.4 / 1000
            If UnitConversion.UnitSystem > UnitsSystem.SI Then TBSA(i).Dstrand = Math.Round(0.125 / UnitConversions.MaterialTable(UnitConversion.UnitSystem - 1).Dx, 2)
            TBSA(i).Astrand = Math.Round(Math.PI * TBSA(i).Dstrand ^ 2 / 4, 2)
            TBSA(i).Nstrands = 15 + i
            TBSA(i).Afree = Math.Round(TBSA(i).Astrand * TBSA(i).Nstrands, 3)
            TBSA(i).Efree = Parameters.RebarSteel(Parameters.RebarSteel.GetUpperBound(0)).E
            TBSA(i).GeoSafetyFactor = 1.5
            TBSA(i).FmaxGEO = 1
            TBSA(i).FallGEO = 1
            TBSA(i).Efix = Parameters.Concrete(Parameters.Concrete.GetUpperBound(0)).E
            TBSA(i).YieldStrength = Parameters.RebarSteel(Parameters.RebarSteel.GetUpperBound(0)).Ft(0)
            TBSA(i).ConcreteStrength = Parameters.Concrete(Parameters.Concrete.GetUpperBound(0)).Fc
            TBSA(i).AllSTR = SteelCodes.CodeRecords(Parameters.DesignSections(0).MySupportSteelCodeALL).Yield
            TBSA(i).Fmax = Math.Round(TBSA(i).TiebackFmax(UnitConversion, SteelCodes.CodeRecords(Parameters.DesignSections(0).MySupportSteelCodeULT).Yield), 3)
            TBSA(i).Fall = Math.Round(TBSA(i).TiebackFmax(UnitConversion, TBSA(i).AllSTR), 3)
            TBSA(i).Pressure = 1.0
            TBSA(i).IsPressured = True
            TBSA(i).UseDFR_mult = True
            TBSA(i).Cmult = 1.5
            TBSA(i).DFRmult = 0.15
            TBSA(i).Clim1 = 3.0 / 39.37
            TBSA(i).Clim2 = 1.5
            TBSA(i).AdhesionAtLimit1 = 1000.0
            TBSA(i).AdhesionAtLimit2 = 0.001
            TBSA(i).ConcMatIndex = Parameters.Concrete.GetUpperBound(0)
            TBSA(i).RebarMatIndex = Parameters.RebarSteel.GetUpperBound(0)
            TBSA(i).UseWire = False
        Next i

    End Sub

    ''' <summary>
    ''' Adds a new set of slabs to the geotechnical structure.
    ''' </summary>
    ''' <param name="UnitConversion">The unit settings</param>
    ''' <param name="SBs">The array of slabs to establish. It is resized to hold three default slabs.</param>
    ''' <param name="Parameters">The deep excavation structure containing all the supporting DEEPEX data</param>
    Public Sub SetDefaultSlabs(ByRef UnitConversion As ProjectInfoHelper.ProjectInfo2, ByRef SBs() As SectionModule.ConcreteSection, ByRef Parameters As ProjectModel)

        ReDim Preserve SBs(2)

        For i = 0 To 2
            SBs(i) = New SectionModule.ConcreteSection(1)
            SBs(i).nLtop = 1
            SBs(i).nLbot = 1
            SBs(i).UseMultipleLayers = True
            SlabReportHelpers.SlabResetReinforcementLayers(SBs(i), 1, 1)
            SBs(i).Name = "SB " & CStr(i)
            SBs(i).Section = "W " & CStr(16 + i * 2)
            SBs(i).Type = BeamType.RC_Rectangular
            SBs(i).MyColor = Color.LightGray
            SBs(i).ConcreteStrength = Parameters.Concrete(1).Fc
            SBs(i).SteelYieldStrength = Parameters.RebarSteel(1).Ft(0)
            SBs(i).ElasticModulus = Parameters.Concrete(1).E
            SBs(i).Height = 16 + i * 2
            SBs(i).FlangeWidth = UnitConversion.Scale
            SBs(i).Area = SBs(i).FlangeWidth * SBs(i).Height
            SBs(i).FlangeThickness = 16 + i * 2
            SBs(i).WebThickness = UnitConversion.Scale
            SBs(i).MomentOfInertiaX = SBs(i).FlangeWidth * SBs(i).Height ^ 3 / 12
            SBs(i).InertiaY = SBs(i).FlangeWidth ^ 3 * SBs(i).Height / 12
            SBs(i).RStop(1).CentreCoord = 3
            SBs(i).RSbot(1).CentreCoord = 3
            SBs(i).RStop(1).Position2 = 3
            SBs(i).RSbot(1).Position2 = 3
            SBs(i).RStop(1).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "N10")
            SBs(i).RSbot(1).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "N10")
            SBs(i).Weight = SBs(i).Area * Parameters.Concrete(1).g * UnitConversion.Span ^ 3
            SBs(i).RStop(1).SteelArea = SBs(i).RStop(1).Position2 * SBs(i).RStop(1).Bar.SteelArea
            SBs(i).RSbot(1).SteelArea = SBs(i).RSbot(1).Position2 * SBs(i).RSbot(1).Bar.SteelArea
            SBs(i).Fmax = Math.Round(SlabDesign.Pu_RectSlab(SBs(i), 1.5, 0.75, 1.5, UnitConversion.UnitSystem), 0)
            SBs(i).Fall = Math.Round(SBs(i).Fmax / (1.5 * 0.85 * 0.95), 0)
            SBs(i).Mmax = Math.Round(SlabDesign.Mn_Conc_Rect(SBs(i), True, SlabDesign.MaterialCodes(1).AllowBending, UnitConversion.UnitSystem), 0)
            SBs(i).ConcMatIndex = 1
            SBs(i).RebarMatIndex = 1
        Next i

    End Sub

    Public Sub SetDefaultSurcharges(ByRef Parameters As DesignSection)

    End Sub

    ''' <summary>
    ''' Resizes the array of surcharges
    ''' </summary>
    Public Sub RedimMySurcharges(ByRef Surcharges() As SurchargeCalculations.Surcharge, ByRef Parameters As DesignSection)
        ReDim Surcharges(0)
        Surcharges(0) = New SurchargeCalculations.Surcharge
        Call Surcharges(0).RedimPreserveStages(Parameters.GetNumberOfStages())
        Surcharges(0).Name = 0
    End Sub

    Public Sub Redim_SurchargeNstages(ByRef as_Surcharge As SurchargeCalculations.Surcharge, ByVal n As Integer)
        If as_Surcharge Is Nothing Then as_Surcharge = New SurchargeCalculations.Surcharge
        Call as_Surcharge.RedimPreserveStages(n)
    End Sub

    ''' <summary>
    ''' Update the surcharge so the it covers the entire surface defined in the project (in case the surcharge is defined as a surface surcharge).
    ''' </summary>
    ''' <param name="A">The surcharge</param>
    ''' <param name="project">The project</param>
    Public Sub AdjustSurfaceSurcharge(ByRef A As SurchargeCalculations.Surcharge, ByRef project As DesignSection)
        If A.IsSurface Then AdjustSurfaceSurcharge(A, project.Walls, project)
    End Sub


End Module
