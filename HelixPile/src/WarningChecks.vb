Partial Module WarningChecks
    ''' <summary>
    ''' Module-level list shared by every caller of this module; it is created empty when the module
    ''' is first used, and nothing in this module clears it.
    ''' </summary>
    Public WarningList As List(Of WarningItem) = New List(Of WarningItem)
    ''' <summary>
    ''' Note text set once from TextDecoder.Decode when the module is initialized.
    ''' </summary>
    Public DefaultNote As String = TextDecoder.Decode("", 62044)

    ''' <summary>
    ''' Because warnings is ByRef, the caller's variable is pointed at a brand-new list before
    ''' WarningItem.LoadWarnings fills it using the unit system, setting index and conversion table;
    ''' a list the caller held before is replaced, not emptied.
    ''' </summary>
    Public Sub SetStandardWarnings(ByRef warnings As List(Of WarningItem), ByRef settingIndex As Integer, ByRef conversions() As UnitConversions.UnitConversion, ByRef unitSystem As Integer)
        warnings = New List(Of WarningItem)
        WarningItem.LoadWarnings(unitSystem, warnings, settingIndex, conversions)
    End Sub

    ''' <summary>
    ''' Runs the pre-analysis warning checks for one design section and writes their results into
    ''' section.ExtraLayers. Each check sits in its own Try with an empty Catch, so an exception in
    ''' one check is silently dropped and the following checks still run; anything a check added
    ''' before it threw stays in the list.
    ''' </summary>
    Public Sub PerformPreWarningTests(ByRef section As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef unitSystem As Integer, ByVal fullCheck As Boolean, ByRef project As CountryLookup.ProjectModel)
        ' Both branches fall through to the checks below, which still run and append to
        ' section.ExtraLayers, so with fullCheck False the new results are added after the kept
        ' ones.
        If fullCheck = False Then ' with a full check all warnings are tested again, otherwise the stored warnings are kept
            For warningIndex As Integer = 1 To section.ExtraLayers.Count - BinaryResources.GetInt(0)
            Next
        Else
            section.ExtraLayers.Clear()
        End If

        Try
            ' Uses the boring selected by section.BoringIndex, and passes project.Sleeves as the
            ' soil list that the boring's layers index into; -1 is passed as the boring number.
            Warnings_Boring_PRE(project.Borings(section.BoringIndex), project.Sleeves, section.ExtraLayers, section.UseConventional, section.UseSprings, unitSystem, -1, warnings)
        Catch ex As Exception

        End Try

        Try
            Warnings_MeshDensity_Nodes(section, section.ExtraLayers, warnings, unitSystem)
        Catch ex As Exception

        End Try
        Try
            Warnings_WallFriction(section, section.ExtraLayers, warnings, unitSystem)
        Catch ex As Exception

        End Try

        Try
            Warnings_TiebackSections(section, project.Slots, section.ExtraLayers, warnings, unitSystem)
        Catch ex As Exception
        End Try
        Try
            Warnings_TiebackSupportsLfree(section, unitSystem, section.ExtraLayers, warnings, project.Sleeves, project.Borings(section.BoringIndex), project)
        Catch ex As Exception
        End Try
        Try
            Warnings_Cantilever(section, section.ExtraLayers, warnings, unitSystem)
        Catch ex As Exception
        End Try

        ' The water and classical-assumption checks run for every wall and stage pair, and each
        ' call has its own Try, so a failure at one stage does not skip later stages or walls.
        For wallIndex As Integer = BinaryResources.GetInt(1) To section.GetNumberOfWalls() Step BinaryResources.GetInt(0)
            For stageIndex As Integer = BinaryResources.GetInt(1) To section.GetNumberOfStages() Step BinaryResources.GetInt(0)
                Try
                    Warnings_WaterChecks(stageIndex, section.Walls(wallIndex).Stages, section.ExtraLayers, warnings, unitSystem, wallIndex)
                Catch ex As Exception
                End Try

                Try
                    If section.UseConventional = True Then
                        ' This check receives the single stage object, whereas the water check
                        ' above gets the wall's whole stage collection plus the stage index.
                        Warnings_ClassicalAssumptions(stageIndex, section.Walls(wallIndex).Stages(stageIndex), section.ExtraLayers, warnings, unitSystem, wallIndex, section)
                    End If
                Catch ex As Exception
                End Try
            Next
        Next

        Try
            ' Settlement and axial-support checks run once per section, after all the per-stage
            ' checks.
            Warnings_Settlement(section, section.ExtraLayers, warnings, unitSystem, project.Borings(section.BoringIndex), project)
        Catch ex As Exception
        End Try
        Try
            Warnings_SupportWallAxial(section, section.ExtraLayers, warnings, unitSystem)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs Warnings_Soil once for each layer of the boring, looking up that layer's soil in soils
    ''' by its SoilTypeIndex.
    ''' </summary>
    Sub Warnings_Boring_PRE(ByRef boring As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef sectionWarnings As List(Of WarningItem), ByRef useConventional As Boolean, ByRef useSprings As Boolean, ByRef unitSystem As Integer, ByRef boringNumber As Integer, ByRef warnings As List(Of WarningItem))
        For warningIndex As Integer = 1 To sectionWarnings.Count - BinaryResources.GetInt(0)
        Next

        Try
            For layerIndex As Integer = BinaryResources.GetInt(0) To boring.Nlayers() Step BinaryResources.GetInt(0)
                ' The inner Try confines a failure, such as a SoilTypeIndex outside the soils
                ' list, to that one layer; the outer Try covers errors in the loop setup itself,
                ' such as from boring.Nlayers().
                Try
                    Warnings_Soil(soils(boring.Layers(layerIndex).SoilTypeIndex), sectionWarnings, warnings, useConventional, useSprings, unitSystem, boring.Layers(layerIndex).SoilTypeIndex)
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
        End Try

    End Sub

End Module
