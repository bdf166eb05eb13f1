Partial Module SeismicCalculations



    Partial Public Class EquilibriumSolver

        ''' <summary>
        ''' Rotates the stage's horizontal seismic acceleration by Wall_Hyd.RES.ntf minus its own
        ''' angle, runs Calculate_Seismic_PresBase with -1 as its second argument, then writes the
        ''' original acceleration back.
        ''' </summary>
        Public Shared Sub Calculate_Seismic_Pres(ByRef Stage_index As Integer, ByRef Wall_Hyd As WallAnalysis.WallSolver, ByVal stageSettings As StageListHelpers.StageSettings, ByRef boringData As BoringHelpers.Boring, ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByVal Should_Calculate_LPs As Boolean, ByRef Are_Layers_pluged_In_Soil_Props As String, ByRef Section As SummaryTableBuilder.DesignSection, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef Is_Error As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef DesignStandard As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel)

            ' Zero horizontal acceleration means no seismic pressure, so nothing is computed.
            If Math.Sqrt(stageSettings.EQ_ax ^ 2 + stageSettings.EQ_ay ^ 2) = 0 Then Exit Sub

            Dim Original_ax As Double = stageSettings.EQ_ax
            Dim Original_ay As Double = stageSettings.EQ_ay
            Dim Original_az As Double = stageSettings.EQ_az
            Dim slabPoint As New SlabReinforcement.SlabPoint
            Dim NewRotateAngel As Double = GeometryHelpers.FindAnglefromX(stageSettings.EQ_ax, stageSettings.EQ_ay, 0, 0)
            Dim Original_ntf As Double = Wall_Hyd.RES.ntf
            GeometryHelpers.Rotate_Coordinates(stageSettings.EQ_ax, stageSettings.EQ_ay, 0, 0, Original_ntf - NewRotateAngel)


            ' Skips the calculation when the acceleration points more than a quarter turn away
            ' from ntf. For example, a difference of 120 degrees gives a cosine of -0.5.
            If Math.Cos(Original_ntf - NewRotateAngel) <= 0 Then Exit Sub


            Try
                Calculate_Seismic_PresBase(Stage_index, -1, Wall_Hyd, stageSettings, Section.Water(), Section.ProjectInfo, boringData, soilCodes, Should_Calculate_LPs, Are_Layers_pluged_In_Soil_Props, BinaryResources.GetInt(0) <> 0, Section, Section.UseCustomLineMode, soilLayers, "", Is_Error, report, DesignStandard, project)


            Catch ex As Exception
            End Try
            ' Exceptions from the base call are discarded, so these restores run either way and
            ' overwrite whatever values were left in stageSettings and
            ' Section.Stages(Stage_index).
            stageSettings.EQ_ax = Original_ax
            stageSettings.EQ_ay = Original_ay
            stageSettings.EQ_az = Original_az
            Section.Stages(Stage_index).EQ_ax = Original_ax
            Section.Stages(Stage_index).EQ_ay = Original_ay
            Section.Stages(Stage_index).EQ_az = Original_az

        End Sub


    End Class

End Module
