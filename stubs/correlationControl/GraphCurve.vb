' Replacement for the program's companion library correlationControl, which no folder here
' holds (not the original library): written from its callers. GraphCurve is one named,
' coloured curve of (x, y) samples that a CorrelationValuePicker draws and picks values on.

Namespace correlationControl

    Public Class GraphCurve
        Public ReadOnly Property Name As String
        Public ReadOnly Property Color As Color
        Public ReadOnly Property X As Double()
        Public ReadOnly Property Y As Double()
        ''' <summary>Whether a symbol marks each sample.</summary>
        Public Property ShowMarker As Boolean
        Public Property Symbol As ZedGraph.SymbolType = ZedGraph.SymbolType.Default
        ''' <summary>Line width in points.</summary>
        Public Property Width As Single = 1

        Public Sub New(name As String, color As Color, x As Double(), y As Double())
            Me.Name = name
            Me.Color = color
            Me.X = x
            Me.Y = y
        End Sub
    End Class

End Namespace
