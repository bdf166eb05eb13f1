' Runs the per-stage slope stability or soil-nail capacity checks for a design section and then
' builds the result envelopes for its nails and control points; it also computes vertical arching
' and ground settlements for each wall and tests whether a surface polyline is level. Before each
' piece of work, a status message is put in the text box and the same text goes to the log when
' one is given. Broad Try blocks absorb errors: in the slope routine, an exception outside the
' inner Try ends the whole stage loop, while the arching and settlement loops catch errors wall by
' wall.
Partial Module SummaryTableBuilder

    Public Sub CalculateSlopeDS(ByRef section As DesignSection, ByRef RichTextBox2 As System.Windows.Forms.TextBox, ByRef SoilLayers_R As List(Of EarthPressure.SoilLayer2), ByRef Rankine_R As SoilCodeDefaults.SoilCodeSet, ByRef helixForm As HelixPile.FormMainNew, ByRef FE As FileUtilities.LogFile, ByRef COMBINED As Boolean, ByRef projectDB As CountryLookup.ProjectModel, ByRef SI As BoringHelpers.Boring)

        ' These two values receive the capacities read back after each CAP_SoilNail_Tension call;
        ' they are declared once and reused for every nail and stage.
        Dim allowableForce As Double
        Dim ultimateForce As Double

        Try
            'Update Status TextBox
            UnitConversions.ProjectName = "Calculating slope stability for excavation " & section.Name & "..."
            UnitConversions.Update_TXTbox(RichTextBox2, UnitConversions.ProjectName)

            Dim drivingSide As Integer
            Dim Question As String
            Dim slopeAnalysis As SlopeStability2.SlopeAnalysis
            Dim useCustomSoilCode As Boolean

            'Write Message to log file
            If FE IsNot Nothing Then FE.WriteMSG("- " & UnitConversions.ProjectName)

            slopeAnalysis = New SlopeStability2.SlopeAnalysis
            useCustomSoilCode = False
            ' The custom soil code setting comes from the first support only; if there are no
            ' supports, the outer Try ends the routine before any stage runs.
            useCustomSoilCode = section.Supports(0).UseCustomSoilCode

            'Calculate Slope Stability
            For stage As Integer = 0 To section.GetNumberOfStages()

                ' A stage with FoS enabled takes the slope search path. Otherwise the nail path
                ' runs only when nails exist, the section uses FE and the stage uses nails. Stages
                ' matching neither are skipped.
                If section.Walls(0).Stages(stage).Enable_FoS Then

                    ' Search settings are fetched per stage and may be adjusted for Bishop before
                    ' use.
                    Dim searchSettings As SlopeStability2.SlopeSearchSettings = section.ReturnSlopeSearchAssumptionsOnStage(stage)
                    SlopeStability2.ChangeBishopSettingsIfApplicable(searchSettings)

                    ' When ShowHeader is off, the message and Exit Sub end the whole routine,
                    ' which also skips the envelope blocks below.
                    If UnitConversions.ShowHeader Then

                        ' The driving side is found first for the left wall (index 0); the same
                        ' stage object is passed for both stage arguments.
                        drivingSide = SoilSpringSetup.DrivingSide(stage, section.Walls(0).Settings, section.Walls(0).Stages(stage), section.Walls(0).Stages(stage), section.Water(0, stage), projectDB.Borings(section.BoringIndex), section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, 0, section.UseCustomLineMode, section.Walls(0).MyWall, projectDB)

                        Try
                            'analyze for right wall
                            If drivingSide = 0 And section.UseRightWall Then
                                ' A left-wall result of 0 is replaced by the right wall's result,
                                ' but only when the section has a right wall.
                                drivingSide = SoilSpringSetup.DrivingSide(stage, section.Walls(1).Settings, section.Walls(1).Stages(stage), section.Walls(1).Stages(stage), section.Water(1, stage), projectDB.Borings(section.BoringIndex), section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, 1, section.UseCustomLineMode, section.Walls(1).MyWall, projectDB)
                            End If

                            'initialize new engine
                            section.Walls(0).Stages(stage).SoilProfileData = New SlopeStability2.SlopeAnalysis
                            ' A new SoilProfileData object is created before each analysis and
                            ' passed in to receive its results; the suggested minimum factor of
                            ' safety comes from resource entry 3.
                            section.Walls(0).Stages(stage).FSslopeMinSuggested = BinaryResources.GetDouble(3)
                            slopeAnalysis.AnalyzeSlopeStability(stage, section, Rankine_R, drivingSide, projectDB.Borings(section.BoringIndex), SoilLayers_R, searchSettings, 0, section.Walls(0).Stages(stage).SurfaceBoundaries, section.Walls(0).Stages(stage).SoilProfileData, RichTextBox2, 0, section.UseCustomLineMode, useCustomSoilCode, helixForm, FE, COMBINED, projectDB)
                        Catch ex As Exception
                            ' A failed analysis only marks this stage as not calculated, and the
                            ' loop goes on to the next stage.
                            section.Walls(0).Stages(stage).IsCalculated = False
                        End Try

                    Else
                        Question = "Excavation must be equipped (Manual input or automatic) with a Search Algorithm to analyze Slope Stability." & vbCrLf
                        MsgBox(Question, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " cannot proceed")
                        If FE IsNot Nothing Then FE.WriteMSG("- " & Question)
                        Exit Sub
                    End If

                    'If Analysis method is FE 
                ElseIf section.SoilNails.Count > 0 AndAlso section.UseFE() And section.Walls(0).Stages(stage).UseSoilNails Then
                    ' Ultimate skin values are set for the stage before any nail capacity is
                    ' computed.
                    SlopeStability2.SoilNails_SetUltSkin(section, stage, Rankine_R, SoilLayers_R, SI, section.UseCustomLineMode, False, projectDB)

                    ' The current user soil code is captured here and passed on to the stress
                    ' checks later in this stage.
                    Dim soilcodebackup As Integer = section.Return_CurrentUserSoilCode()

                    drivingSide = SoilSpringSetup.DrivingSide(stage, section.Walls(0).Settings, section.Walls(0).Stages(stage), section.Walls(0).Stages(stage), section.Water(0, stage), projectDB.Borings(section.BoringIndex), section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, 0, section.UseCustomLineMode, section.Walls(0).MyWall, projectDB)

                    ' A failure on the right-wall lookup is ignored, and the left wall's driving
                    ' side is kept.
                    Try
                        'analyze for right wall
                        If drivingSide = 0 And section.UseRightWall Then
                            drivingSide = SoilSpringSetup.DrivingSide(stage, section.Walls(1).Settings, section.Walls(1).Stages(stage), section.Walls(1).Stages(stage), section.Water(1, stage), projectDB.Borings(section.BoringIndex), section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, 1, section.UseCustomLineMode, section.Walls(1).MyWall, projectDB)
                        End If
                    Catch ex As Exception
                    End Try

                    Dim nail As SlopeStability2.SoilNail
                    For Each nail In section.SoilNails
                        ' Only nails active in this stage get capacities, stored per stage in
                        ' PallGEO and PultGEO for the stress checks below.
                        If nail.IsActive(stage) Then
                            nail.CAP_SoilNail_Tension(stage, nail, Nothing, SI, projectDB.Slots, allowableForce, ultimateForce, drivingSide, section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), 0, False, 0)
                            nail.PallGEO(stage) = allowableForce
                            nail.PultGEO(stage) = ultimateForce
                        End If
                    Next

                    'Check Stresses
                    SlopeStability2.SlopeAnalysis.GenerateNailStressChecks(section.SoilNails, stage, section, Rankine_R, False, soilcodebackup, section.Supports(0), Nothing)
                End If
            Next

        Catch
        End Try


        Try
            ' Exit Try skips the nail envelopes when there are no nails; the calls on element 0
            ' work on the whole list.
            If section.SoilNails.Count = 0 Then Exit Try
            section.SoilNails(0).Calculate_Envelopes(section.SoilNails, section, FE)
            section.SoilNails(0).SetInitialGlobalEnvelopes(section.SoilNails)
        Catch
        End Try

        Try
            ' Only a Nothing list is guarded here; an empty list throws on element 0 and the Catch
            ' absorbs it.
            If section.ControlPoints Is Nothing Then Exit Try
            section.ControlPoints(0).Calculate_Envelopes(section.ControlPoints, section, FE)
            section.ControlPoints(0).SetInitialGlobalEnvelopes(section.ControlPoints)
        Catch
        End Try

        Try
            If section.Nails Is Nothing Then Exit Sub
            section.Nails(0).CalculateEnvelopes(section.Nails)
            section.Nails(0).SetInitialGlobalEnvelopes(section.Nails)
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Computes vertical arching effects for every wall and then ground settlements for every wall,
    ''' both from a second Boring loaded from the section's boring.
    ''' </summary>
    Public Sub CalculateCloughAndSettlements(ByRef section As DesignSection, ByRef RichTextBox2 As System.Windows.Forms.TextBox, ByRef SoilLayers_R As List(Of EarthPressure.SoilLayer2), ByRef Rankine_R As SoilCodeDefaults.SoilCodeSet, ByRef SectionView As String, ByRef SigmaIIName As String, ByVal SettlementsMinFact As Integer, ByRef FE As FileUtilities.LogFile, ByRef projectDB As CountryLookup.ProjectModel)

        Dim d_Analysis As String = ""
        Dim SoilLayers_R2 As New BoringHelpers.Boring(False, False)
        Dim HelixVariables_Loaded As BoringHelpers.Boring = projectDB.Borings(section.BoringIndex)

        'Load data
        HelixVariables_Loaded.CopyTo(SoilLayers_R2, False, False)

        ' Walls run from 0 through GetNumberOfWalls inclusive, each in its own Try, so one failing
        ' wall does not stop the others.
        For wall As Integer = 0 To section.GetNumberOfWalls()

            Try
                d_Analysis = SectionView & "CALCULATING VERTICAL ARCHING EFFECTS," & wall & " stage " & vbCrLf

                BasalFootingCalculator.CLOUGH_MOD_ALLstages(section.Walls(wall).Settings, section.Walls(wall).Stages, section.Supports2, SoilLayers_R2, wall, section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, section.UseCustomLineMode, d_Analysis, SigmaIIName, section.DesignOptions.ThirdFlag, section.Walls(wall).MyWall, CType(section.GetWallSection(wall, projectDB), WallDesign.Wall), FE, projectDB)
            Catch
            End Try
        Next

        ' The arching text is logged once, after all walls are processed, and only if it is
        ' non-empty.
        If d_Analysis <> "" Then

            If FE IsNot Nothing Then FE.WriteMSG(d_Analysis)

        End If

        'SETTLEMENTS
        '**************************************************************************************************

        For wall As Integer = 0 To section.GetNumberOfWalls()
            Try
                UnitConversions.ProjectName = "Calculating ground settlements due to excavation in wall " & wall & "."
                UnitConversions.Update_TXTbox(RichTextBox2, UnitConversions.ProjectName)
                If FE IsNot Nothing Then FE.WriteMSG(SigmaIIName & "Ground Settlments-")

                ' The text is cleared before and after each call, so each log entry holds only
                ' that wall's settlement output.
                d_Analysis = ""

                BasalFootingCalculator.CALC_SETTLEMENTS_ALLstages(section.Walls(wall).Stages, section.Supports2, section.Walls(wall).Settings, SoilLayers_R2, 0, section.ProjectInfo.UnitSystem, SoilLayers_R, Rankine_R, section, section.UseCustomLineMode, d_Analysis, SigmaIIName & "Ground Settlments-", section.DesignOptions.ThirdFlag, section.Walls(wall).MyWall, SettlementsMinFact, projectDB)

                If FE IsNot Nothing Then FE.WriteMSG(d_Analysis)

                d_Analysis = ""
            Catch
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when every point has exactly the same Y as the point before it. For
    ''' example, Y values 2, 2, 2 give True and 2, 2, 2.001 give False. A single point or an empty
    ''' array skips the loop and gives True, while a Nothing array throws inside the Try and gives
    ''' False.
    ''' </summary>
    Public Function CheckSurfaceIsLevel(ByRef StaticSurface() As GraphDrawing2.DataPoint) As Boolean

        Dim iSurfaceFlatAtLevel As Boolean = False

        Try
            For i As Integer = 1 To StaticSurface.GetUpperBound(0)

                ' Exit Try leaves before the flag is set, so the first differing Y makes the
                ' function return False.
                If Not StaticSurface(i).Y = StaticSurface(i - 1).Y Then Exit Try

            Next

            iSurfaceFlatAtLevel = True
        Catch
        End Try

        Return iSurfaceFlatAtLevel

    End Function

End Module
