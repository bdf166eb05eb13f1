Module RouteTools

    Public Class Route
        Private name As String
        Public Points As New List(Of SlabReinforcement.SlabPoint)

        ''' <summary>
        ''' An empty nm keeps the source name. Each point is added through its own Clone call, not
        ''' by sharing the list.
        ''' </summary>
        Public Function Clone(ByRef nm As String) As Route
            Dim sTerr As New Route
            If nm <> "" Then : sTerr.name = nm
            Else : sTerr.name = Me.name
            End If
            For Each point In Points
                sTerr.Points.Add(point.Clone)
            Next
            Clone = sTerr
        End Function
        Public Function PlanDistance(ByRef i1 As Integer, ByRef i2 As Integer) As Double
            ' Calculates the plan distance between the points on index i1 and i2

            ' Avoid errors
            If i1 < BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(8)
            If i2 < BinaryResources.GetInt(1) Then Return BinaryResources.GetDouble(8)

            PlanDistance = 0
            ' Sums plan segment lengths from i1 up to i2. When i2 <= i1 the loop is skipped and
            ' the result is 0. i2 must not exceed Points.Count - 1.
            For I = i1 To i2 - 1

                PlanDistance += GeometryHelpers.Node_DistancePlan(Points(I), Points(I + 1))
            Next
        End Function
        Public Function GetNodeAtStation(ByRef sta As Double, ByRef i1 As Integer) As SlabReinforcement.SlabPoint
            ' Calculates the point at the station along the terrain model
            ' The output parameter i1 puts the node before the one it calculates

            ' Avoid errors
            If Points.Count <= 1 Then Return Nothing

            Dim sta_cum As Double = 0
            Dim delta As Double = 0
            Dim station_acum As Double = 0

            ' Walks the segments in order. The first segment whose running end reaches sta is
            ' used.
            For I = 1 To Points.Count - 1

                ' Calculate the distance, for next point
                sta_cum += GeometryHelpers.Node_DistancePlan(Points(I), Points(I - 1))

                If sta <= sta_cum Then

                    ' The desired point is between i1 and i1-1
                    delta = sta - station_acum

                    Dim d As Double = GeometryHelpers.Node_DistancePlan(Points(I), Points(I - 1))

                    Dim r As New SlabReinforcement.SlabPoint
                    ' Linear interpolation in plan. For a segment from X=0 to X=10 with delta 4, d
                    ' is 10, so X = 4.
                    r.X = Points(I - 1).X + (Points(I).X - Points(I - 1).X) * delta / d
                    r.Y = Points(I - 1).Y + (Points(I).Y - Points(I - 1).Y) * delta / d
                    r.Z = Points(I - 1).Z + (Points(I).Z - Points(I - 1).Z) * delta / d

                    ' i1 is only written when a point is found.
                    i1 = I - 1

                    Return r
                Else
                    ' station_acum keeps the plan length up to Points(I-1).
                    station_acum = sta_cum
                End If
            Next
            ' A station beyond the total plan length gives Nothing.
            Return Nothing
        End Function

    End Class

End Module
