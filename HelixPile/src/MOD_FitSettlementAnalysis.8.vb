Imports HelixPile.MOD_FitSettlementAnalysis
Imports HelixPile.MOD_FrmSoilDiagram
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32.SafeHandles
Imports OpenTK.Graphics.OpenGL
Imports System
Imports System.Drawing.Text
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Windows.Forms.FormStartPosition
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ZedGraph

Partial Module MOD_FitSettlementAnalysis
    Partial Public Class LoadTestFittingCalculator

        Public Class CPTOptimizationParameters
            Public Property CPT_fs_PercentToUpper As Double = 50.0

            ''' <summary>
            ''' Soil strength scaling factors for friction shaft resistance
            ''' Stage 0 is kept at 1.0 as reference (1:1 scale)
            ''' </summary>
            Public PHI_SIDE() As Double

            ''' <summary>
            ''' List of soils that have been adjusted by the optimization
            ''' These are stored to update all UIs to the optimized values
            ''' </summary>
            Public Property SoilAdjustments As List(Of EarthPressure.SoilLayer2)

            Public Sub New(numStages As Integer)
                ' The upper bound is inclusive. For example, numStages = 3 gives indices 0 to 3,
                ' which is four factors.
                ReDim PHI_SIDE(numStages)

                ' Stage 0 is reference - keep at 1.0
                ' Other stages are free to be optimized

                For i As Integer = 0 To numStages
                    ' A factor of 1.0 means no scaling, so every stage starts at a 1:1 scale until
                    ' a fit changes it.
                    PHI_SIDE(i) = 1.0
                Next

                ' Clone goes through this constructor, so a copy starts with this empty
                ' SoilAdjustments list and does not share the original's soils.
                SoilAdjustments = New List(Of EarthPressure.SoilLayer2)()
            End Sub

            Public Function Clone() As CPTOptimizationParameters
                ' ReDim creates numStages + 1 slots, so passing Length - 1 rebuilds an array of
                ' the same size. Passing Length would add an extra stage.
                Dim copy As New CPTOptimizationParameters(PHI_SIDE.Length - 1)
                copy.CPT_fs_PercentToUpper = Me.CPT_fs_PercentToUpper

                For i = 0 To PHI_SIDE.Length - 1
                    copy.PHI_SIDE(i) = Me.PHI_SIDE(i)
                Next

                Return copy
            End Function
        End Class

        Public Class SPTOptimizationParameters
            ''' <summary>
            ''' Soil strength scaling factor for friction shaft resistance
            ''' </summary>
            Public PHI_SIDE() As Double

            ''' <summary>
            ''' SPT tip base resistance scaling factor for tip resistance resistance
            ''' </summary>
            Public Property mTipBaseResistance As Double = 1.0

            ''' <summary>
            ''' SPT tip elastic response scaling factor for tip settlement
            ''' </summary>
            Public Property mTipElasticResponse As Double = 1.0

            ''' <summary>
            ''' List of soils that have been adjusted by the optimization
            ''' These are stored to update all UIs to the optimized values
            ''' </summary>
            Public Property SoilAdjustments As List(Of EarthPressure.SoilLayer2)

            Public Sub New(numStages As Integer)
                ReDim PHI_SIDE(numStages)

                ' Stage 0 is reference - keep at 1.0
                ' Other stages are free to be optimized

                For i As Integer = 0 To numStages
                    PHI_SIDE(i) = 1.0
                Next

                ' Clone builds its copy through this constructor, so copies always start with an
                ' empty SoilAdjustments list.
                SoilAdjustments = New List(Of EarthPressure.SoilLayer2)()
            End Sub

            Public Function Clone() As SPTOptimizationParameters
                ' Length - 1 matches the inclusive ReDim bound, so the copy gets the same number
                ' of stages.
                Dim copy As New SPTOptimizationParameters(PHI_SIDE.Length - 1)

                For i = 0 To PHI_SIDE.Length - 1
                    copy.PHI_SIDE(i) = Me.PHI_SIDE(i)
                Next
                copy.mTipBaseResistance = Me.mTipBaseResistance
                copy.mTipElasticResponse = Me.mTipElasticResponse

                Return copy
            End Function

            ''' <summary>
            ''' This checks every stage, including stage 0, and both tip factors. It returns False
            ''' at the first value outside the range.
            ''' </summary>
            Public Function IsValid() As Boolean
                ' Check bounds for all parameters
                For Each phi In PHI_SIDE
                    ' Both limits are inclusive, so 0.3 and 2.0 are accepted.
                    If phi < 0.3 OrElse phi > 2.0 Then Return False
                Next

                If mTipBaseResistance < 0.3 OrElse mTipBaseResistance > 2.0 Then Return False
                If mTipElasticResponse < 0.3 OrElse mTipElasticResponse > 2.0 Then Return False

                Return True
            End Function

            Public Sub ClampToValidRange()
                ' Clamp all parameters to valid range
                For i = 0 To PHI_SIDE.Length - 1
                    ' These are the same limits as IsValid. For example, 2.4 becomes 2.0, 0.1
                    ' becomes 0.3, and 1.2 is left unchanged.
                    PHI_SIDE(i) = Math.Max(0.3, Math.Min(2.0, PHI_SIDE(i)))
                Next

                ' The tip factors share the side-friction range, so IsValid holds for finite
                ' values after this clamp.
                mTipBaseResistance = Math.Max(0.3, Math.Min(2.0, mTipBaseResistance))
                mTipElasticResponse = Math.Max(0.3, Math.Min(2.0, mTipElasticResponse))
            End Sub
        End Class

        Private Class CPTOptimizationResults
            Public Property BestCPT As Double
            Public Property BestPHI As Double
            Public Property BestRatio As Double
            Public Property BestFitness As Double
            Public Property InitialRatio As Double
            Public Property RatioImprovement As Double
            Public Property EvaluationCount As Integer

            Public Sub New()
            End Sub
        End Class

        Private Class SPTOptimizationResults
            Public Property BestPHI As Double
            Public Property BestTipBase As Double
            Public Property BestTipElastic As Double
            Public Property BestRatio As Double
            Public Property BestFitness As Double
            Public Property InitialRatio As Double
            Public Property RatioImprovement As Double
            Public Property EvaluationCount As Integer

            Public Sub New()
            End Sub
        End Class

    End Class
End Module
