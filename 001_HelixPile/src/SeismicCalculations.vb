Partial Module SeismicCalculations



    Partial Public Class EquilibriumSolver

        Public Shared Sub Calculate_Seismic_Pres(ByRef Stage_index As Integer, ByRef Wall_Hyd As WallAnalysis.WallSolver, ByVal Quakes As StageListHelpers.StageSettings, ByRef FullDataSoilLayersThis As BoringHelpers.Boring, ByRef analysis_sinifi As SoilCodeDefaults.SoilCodeSet, ByVal Should_Calculate_LPs As Boolean, ByRef Are_Layers_pluged_In_Soil_Props As String, ByRef Section As SummaryTableBuilder.DesignSection, ByRef CustomLineList As List(Of EarthPressure.SoilLayer2), ByRef Is_Error As Boolean, ByRef PH_ComboTables As FormulaFormatting.FractionBuilder, ByRef DesignStandard As FileUtilities.LogFile, ByRef Cal_Standard As CountryLookup.ProjectModel)

            If Math.Sqrt(Quakes.EQ_ax ^ 2 + Quakes.EQ_ay ^ 2) = 0 Then Exit Sub

            Dim Original_ax As Double = Quakes.EQ_ax
            Dim Original_ay As Double = Quakes.EQ_ay
            Dim Original_az As Double = Quakes.EQ_az
            Dim Engnah As New SlabReinforcement.SlabPoint
            Dim NewRotateAngel As Double = GeometryHelpers.FindAnglefromX(Quakes.EQ_ax, Quakes.EQ_ay, 0, 0)
            Dim Original_ntf As Double = Wall_Hyd.RES.ntf
            GeometryHelpers.Rotate_Coordinates(Quakes.EQ_ax, Quakes.EQ_ay, 0, 0, Original_ntf - NewRotateAngel)


            If Math.Cos(Original_ntf - NewRotateAngel) <= 0 Then Exit Sub


            Try
                Calculate_Seismic_PresBase(Stage_index, -1, Wall_Hyd, Quakes, Section.Water(), Section.ProjectInfo, FullDataSoilLayersThis, analysis_sinifi, Should_Calculate_LPs, Are_Layers_pluged_In_Soil_Props, BinaryResources.GetInt(0) <> 0, Section, Section.UseCustomLineMode, CustomLineList, "", Is_Error, PH_ComboTables, DesignStandard, Cal_Standard)


            Catch ex As Exception
            End Try
            Quakes.EQ_ax = Original_ax
            Quakes.EQ_ay = Original_ay
            Quakes.EQ_az = Original_az
            Section.Stages(Stage_index).EQ_ax = Original_ax
            Section.Stages(Stage_index).EQ_ay = Original_ay
            Section.Stages(Stage_index).EQ_az = Original_az

        End Sub


    End Class

End Module
