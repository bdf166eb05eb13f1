''' <summary>
''' The window of an OpenSees run: RunTclFEM starts the analysis process and hands it here.
''' </summary>
Public Class FRM_analysisSteps
    Inherits Form

    Private ReadOnly AnalysisProcess As Process

    Public Sub New(ByVal analysisProcess As Process)
        MyBase.New()
        Me.AnalysisProcess = analysisProcess
    End Sub

End Class
