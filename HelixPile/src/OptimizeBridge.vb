''' <summary>
''' Holds the bridge-axis and water-edge vertical profiles for the pile field.
''' </summary>
Public Class OptimizeBridge
    Private sald As SplineArcLength
    ' Описание конструктивного исполнения обустройства свайного поля
    ''' <summary>
    ''' Вертикальное описание проекта
    ''' </summary>
    Private AxisBridge As VerticalGeometry
    Private AxisWaterEdge As VerticalGeometry

    Friend Sub GirderBridge()

    End Sub
End Class
