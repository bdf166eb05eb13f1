''' <summary>
''' Runs support design stage by stage for one wall of a design section, and clears the stored
''' formula output of every wall and stage. Both check routines loop over stages 1 to
''' GetNumberOfStages. For each stage they store a start message in the shared
''' UnitConversions.ProjectName, show it in the text box, and log it when a log is given. They then
''' call mc.Return_TempUserCode and pass the stage to a SoilReinforcement design routine. An
''' exception in any stage is swallowed, and the loop goes on to the next stage. ResetXMLcalcsForDS
''' gives each stage a new FractionBuilder as its MyXML.
''' </summary>
Module SoilSpringSetup
    Sub UpdateSupportChecks(ByRef mc As SummaryTableBuilder.DesignSection, ByRef tb As TextBox, ByRef WallID As Integer, ByRef CurrentStage As Integer, ByRef ProgressPercent As SoilCodeDefaults.SoilCodeSet, ByRef TotalSubItems As Integer, ByRef CancelAnalysis As Boolean, ByRef Number_soil_positions As String, ByRef Number_water_positions As String, ByRef sw As FileUtilities.LogFile, ByRef Results As CountryLookup.ProjectModel)
        'Update Support Checks
        For stg = 1 To mc.GetNumberOfStages

            ' The flag is read from wall 1 whatever WallID is, and both branches run the same
            ' steps, so the flag never changes what is done for the stage.
            If mc.Walls(1).Stages(stg).UseMultipleCodes = False Then
                'Single User Code
                'Update Console:
                Try
                    ' The message stays in the shared ProjectName after the method returns.
                    UnitConversions.ProjectName = "Begin Wall " & WallID & ", Stage " & stg & ", Support Design."
                    UnitConversions.Update_TXTbox(tb, UnitConversions.ProjectName)
                    ' When sw is Nothing the message goes only to the text box.
                    If sw Is Nothing = False Then
                        sw.WriteMSG("Output: " & UnitConversions.ProjectName)
                    End If
                    ' ProgressPercent goes ByRef first to Return_TempUserCode and then to the
                    ' design call, so any change the first call makes to it is what the design
                    ' sees.
                    mc.Return_TempUserCode(stg, CurrentStage, ProgressPercent)
                    ' The design uses wall WallID, the boring at mc.BoringIndex and the project's
                    ' sleeves; any exception it raises ends only this stage.
                    SoilReinforcement.Update_SupportDesign(stg, mc.Supports2, mc.Walls(WallID).MyWall, Results.Borings(mc.BoringIndex), Results.GeneralInfo.UnitSystem, Results.Sleeves, ProgressPercent, mc, TotalSubItems, CancelAnalysis, True, Number_soil_positions, Number_water_positions, Results)
                Catch ex As Exception

                End Try
            ElseIf mc.Walls(1).Stages(stg).UseMultipleCodes = True Then
                'Multiple User Codes
                Try
                    'Update Console
                    UnitConversions.ProjectName = "Begin Wall " & WallID & ", Stage " & stg & ", Support Design."
                    UnitConversions.Update_TXTbox(tb, UnitConversions.ProjectName)
                    If sw Is Nothing = False Then
                        sw.WriteMSG("Output: " & UnitConversions.ProjectName)
                    End If
                    mc.Return_TempUserCode(stg, CurrentStage, ProgressPercent)
                    SoilReinforcement.Update_SupportDesign(stg, mc.Supports2, mc.Walls(WallID).MyWall, Results.Borings(mc.BoringIndex), Results.GeneralInfo.UnitSystem, Results.Sleeves, ProgressPercent, mc, TotalSubItems, CancelAnalysis, True, Number_soil_positions, Number_water_positions, Results)
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same per-stage loop as UpdateSupportChecks but designs only SelectedSupport, and
    ''' its console line starts with "Begin Support:".
    ''' </summary>
    Sub UpdateSingleSupportChecks(ByRef mc As SummaryTableBuilder.DesignSection, ByRef tb As TextBox, ByRef WallID As Integer, ByRef CurrentStage As Integer, ByRef ProgressPercent As SoilCodeDefaults.SoilCodeSet, ByRef TotalSubItems As Integer, ByRef CancelAnalysis As Boolean, ByRef Number_soil_positions As String, ByRef Number_water_positions As String, ByRef sw As FileUtilities.LogFile, ByRef Results As CountryLookup.ProjectModel, ByRef SelectedSupport As SoilReinforcement.Support)
        'Update Support Checks
        For stg = 1 To mc.GetNumberOfStages
            ' As above, the wall 1 flag picks between two identical branches.
            If mc.Walls(1).Stages(stg).UseMultipleCodes = False Then
                'Single User Code
                'Update Console:
                Try
                    UnitConversions.ProjectName = "Begin Support: Wall " & WallID & ", Stage " & stg & ", Support Design."
                    UnitConversions.Update_TXTbox(tb, UnitConversions.ProjectName)
                    If sw Is Nothing = False Then
                        sw.WriteMSG("Output: " & UnitConversions.ProjectName)
                    End If
                    mc.Return_TempUserCode(stg, CurrentStage, ProgressPercent)
                    ' Passes one more trailing True than the all-supports call; SelectedSupport
                    ' goes ByRef, so the design routine may change the caller's support.
                    SoilReinforcement.UpdateSingleSupportDesign(SelectedSupport, stg, mc.Walls(WallID).MyWall, Results.Borings(mc.BoringIndex), Results.GeneralInfo.UnitSystem, Results.Sleeves, ProgressPercent, mc, TotalSubItems, CancelAnalysis, True, Number_soil_positions, Number_water_positions, Results, True)
                Catch ex As Exception

                End Try
            ElseIf mc.Walls(1).Stages(stg).UseMultipleCodes = True Then
                'Multiple User Codes
                Try
                    'Update Console
                    UnitConversions.ProjectName = "Begin Support: Wall " & WallID & ", Stage " & stg & ", Support Design."
                    UnitConversions.Update_TXTbox(tb, UnitConversions.ProjectName)
                    If sw Is Nothing = False Then
                        sw.WriteMSG("Output: " & UnitConversions.ProjectName)
                    End If
                    mc.Return_TempUserCode(stg, CurrentStage, ProgressPercent)
                    SoilReinforcement.UpdateSingleSupportDesign(SelectedSupport, stg, mc.Walls(WallID).MyWall, Results.Borings(mc.BoringIndex), Results.GeneralInfo.UnitSystem, Results.Sleeves, ProgressPercent, mc, TotalSubItems, CancelAnalysis, True, Number_soil_positions, Number_water_positions, Results, True)
                Catch ex As Exception

                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Indexes walls and stages from 1, so each wall must hold at least GetNumberOfStages stages;
    ''' any earlier MyXML content is dropped.
    ''' </summary>
    Public Sub ResetXMLcalcsForDS(ByRef mc As SummaryTableBuilder.DesignSection)
        For wallid = 1 To mc.GetNumberOfWalls
            For stageid = 1 To mc.GetNumberOfStages
                mc.Walls(wallid).Stages(stageid).MyXML = New FormulaFormatting.FractionBuilder
            Next
        Next
    End Sub

End Module
