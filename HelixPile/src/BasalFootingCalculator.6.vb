' Lays out per-stage calculation results as a two-dimensional string table, where the first index
' picks a quantity row and the second index picks a stage column.
' GenerateTableForSettlementsVsStages resizes the caller's array and can write a label column
' first. It then walks the stage list and fills each stage's column from that stage's settings.
' Each cell gets a rounded number, a method name or the text "Null Value", depending on the
' stage's choice flags. All row and column indexes and all rounding precisions come from
' BinaryResources.GetInt, so labels and values line up only because they use the same GetInt
' calls.
Imports System.Data.OleDb
Imports System.Reflection
Imports DeepExCloud
Imports ZedGraph
Imports GeometryLibNet
Imports MathNet.Numerics
Imports MathNet.Numerics.Distributions
Imports MathNet.Numerics.IntegralTransforms
Imports OpenTK
Imports DevExpress.XtraReports
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports DeepEx2
Imports System.Drawing.Printing

Partial Module BasalFootingCalculator
#Region "Loading modules"
    ''' <summary>
    ''' Fills temp in place. Because temp is ByRef, the ReDim below gives the caller a new array and
    ''' any earlier contents are lost. The stage list is only read.
    ''' </summary>
    Public Sub GenerateTableForSettlementsVsStages(ByRef Soil As List(Of StageListHelpers.StageSettings), ByRef temp(,) As String, ByRef WithTitles As Boolean)

        ' StartingColumn is both the last list index the loop reads and the basis of the column
        ' count. Stage entries outside the range from GetInt(1) to this value never appear in the
        ' table.
        Dim StartingColumn As Integer = Soil.Count - BinaryResources.GetInt(0)
        ' FirstRow is the column offset that makes room for the labels. It stays 0 when WithTitles
        ' is False, so stage columns then start right at the loop index.
        Dim FirstRow As Integer = 0
        If WithTitles = True Then
            FirstRow = BinaryResources.GetInt(0)
        End If
        ' The row count is fixed by GetInt(42) whatever the stage settings are. The column count
        ' grows with the number of stages plus the label offset.
        ReDim temp(BinaryResources.GetInt(42) - 1, StartingColumn + FirstRow + BinaryResources.GetInt(0) - 1)

        If WithTitles = True Then

            ' Labels go in the column at GetInt(1), the column the first stage would take without
            ' titles. Each label's row index must match the row its values use further down.
            temp(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Stage"

            temp(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Drained Friction Angle"

            temp(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Basal Stability Factor"

            temp(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = "Pile Condition"

            temp(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = "Undrained Shear Strength"

            temp(BinaryResources.GetInt(16), BinaryResources.GetInt(1)) = "OverConsolidation Ratio"

            temp(BinaryResources.GetInt(17), BinaryResources.GetInt(1)) = "Skempton's A Factor"

            temp(BinaryResources.GetInt(18), BinaryResources.GetInt(1)) = "Vertical Effective Stress"

            temp(BinaryResources.GetInt(19), BinaryResources.GetInt(1)) = "α Clough"

            temp(BinaryResources.GetInt(20), BinaryResources.GetInt(1)) = "β Clough"

            temp(BinaryResources.GetInt(21), BinaryResources.GetInt(1)) = "λ Clough"

            temp(BinaryResources.GetInt(22), BinaryResources.GetInt(1)) = "γ Clough"

            temp(BinaryResources.GetInt(23), BinaryResources.GetInt(1)) = "ξ Clough"

            temp(BinaryResources.GetInt(24), BinaryResources.GetInt(1)) = "Shallow Displacement"

            temp(BinaryResources.GetInt(25), BinaryResources.GetInt(1)) = "Shallow Settlement"

            temp(BinaryResources.GetInt(26), BinaryResources.GetInt(1)) = "Deep Settlement"

            temp(BinaryResources.GetInt(27), BinaryResources.GetInt(1)) = "Point Load Settlement"

            temp(BinaryResources.GetInt(28), BinaryResources.GetInt(1)) = "Total Soil Settlement"

            temp(BinaryResources.GetInt(14), BinaryResources.GetInt(1)) = "Conservative Collapse Factor"

            temp(BinaryResources.GetInt(66), BinaryResources.GetInt(1)) = "Point Mean Stress"

        End If

        Dim SoilLayers As Integer
        For SoilLayers = BinaryResources.GetInt(1) To StartingColumn Step BinaryResources.GetInt(0)

            ' Worked case: with titles off, the stage read at list index SoilLayers lands in
            ' column SoilLayers. With titles on, it moves right by FirstRow, which keeps the label
            ' column free.
            Dim TableColumn As Integer = SoilLayers + FirstRow

            'StageName
            temp(BinaryResources.GetInt(1), TableColumn) = Soil(SoilLayers).Name

            ' SoilStress_Tresoil decides the method text in the row at GetInt(0). It also decides
            ' whether the basal stability factor is shown or replaced by "Null Value".
            If Soil(SoilLayers).SoilStress_Tresoil = True Then
                temp(BinaryResources.GetInt(0), TableColumn) = "Tresoil Method"
                ' Math.Round yields a Double that VB converts implicitly to String, so the text
                ' follows the current culture's number format.
                temp(BinaryResources.GetInt(3), TableColumn) = Math.Round(Soil(SoilLayers).FS_BasalStability, BinaryResources.GetInt(2))
            Else
                temp(BinaryResources.GetInt(0), TableColumn) = "Direct Method"
                temp(BinaryResources.GetInt(3), TableColumn) = "Null Value"
            End If

            ' OCR_Choice controls three values together: undrained shear strength,
            ' overconsolidation ratio and Skempton's A. The first is rounded with a different
            ' digit count from the other two.
            If Soil(SoilLayers).OCR_Choice = True Then
                temp(BinaryResources.GetInt(2), TableColumn) = "Tresoil Method"
                temp(BinaryResources.GetInt(15), TableColumn) = Math.Round(Soil(SoilLayers).Cu, BinaryResources.GetInt(0))
                temp(BinaryResources.GetInt(16), TableColumn) = Math.Round(Soil(SoilLayers).OCR, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(17), TableColumn) = Math.Round(Soil(SoilLayers).SkemptonA, BinaryResources.GetInt(2))
            Else
                temp(BinaryResources.GetInt(2), TableColumn) = "Direct Method"
                temp(BinaryResources.GetInt(15), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(16), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(17), TableColumn) = "Null Value"
            End If
            ' The vertical effective stress row depends on PointStress_Choice, the same flag that
            ' gates the settlement group below.
            If Soil(SoilLayers).PointStress_Choice = True Then
                temp(BinaryResources.GetInt(18), TableColumn) = Math.Round(Soil(SoilLayers).Vertical_effective_stress, BinaryResources.GetInt(2))
            Else
                temp(BinaryResources.GetInt(18), TableColumn) = "Null Value"
            End If

            ' The Clough rows are preset to "Null Value" so they hold text even when the condition
            ' below is false. The If only overwrites them.
            temp(BinaryResources.GetInt(19), TableColumn) = "Null Value"
            temp(BinaryResources.GetInt(20), TableColumn) = "Null Value"
            temp(BinaryResources.GetInt(21), TableColumn) = "Null Value"
            temp(BinaryResources.GetInt(22), TableColumn) = "Null Value"
            temp(BinaryResources.GetInt(23), TableColumn) = "Null Value"

            ' And evaluates both flags, so the factors appear only when OCR_Choice and
            ' Clough_Factors are both True.
            If Soil(SoilLayers).OCR_Choice = True And Soil(SoilLayers).Clough_Factors = True Then

                temp(BinaryResources.GetInt(19), TableColumn) = Math.Round(Soil(SoilLayers).AlphaC, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(20), TableColumn) = Math.Round(Soil(SoilLayers).BetaC, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(21), TableColumn) = Math.Round(Soil(SoilLayers).LambdaC, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(22), TableColumn) = Math.Round(Soil(SoilLayers).GammaC, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(23), TableColumn) = Math.Round(Soil(SoilLayers).XiC, BinaryResources.GetInt(2))

            End If

            ' PointStress_Choice gates the whole settlement group plus the collapse factor and
            ' mean point stress. The two rows at GetInt(14) and GetInt(66) sit outside the run of
            ' consecutive settlement indexes, yet they share this branch.
            If Soil(SoilLayers).PointStress_Choice = True Then

                temp(BinaryResources.GetInt(24), TableColumn) = Math.Round(Soil(SoilLayers).disp_shallow, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(25), TableColumn) = Math.Round(Soil(SoilLayers).settle_shallow, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(26), TableColumn) = Math.Round(Soil(SoilLayers).settle_deep, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(27), TableColumn) = Math.Round(Soil(SoilLayers).settle_ps, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(28), TableColumn) = Math.Round(Soil(SoilLayers).settle_total, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(14), TableColumn) = Math.Round(Soil(SoilLayers).Consv_collapse_factor, BinaryResources.GetInt(2))
                temp(BinaryResources.GetInt(66), TableColumn) = Math.Round(Soil(SoilLayers).Point_stress_mean, BinaryResources.GetInt(2))

            Else

                temp(BinaryResources.GetInt(24), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(25), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(26), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(27), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(28), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(14), TableColumn) = "Null Value"
                temp(BinaryResources.GetInt(66), TableColumn) = "Null Value"
            End If

        Next

    End Sub
#End Region

End Module
