Option Strict Off
Imports Newtonsoft.Json

Partial Module SurfaceLineModule

    Partial Public Class SurfaceLine

        ''' <summary>
        ''' A planar wedge surface: the straight line leaving (X0, Y0) at Angle (radians from the +X
        ''' axis, counter-clockwise) up to its first crossing of the ground profile (GroundX, GroundY),
        ''' stored in Target with its points in X order. Without a crossing Target keeps its points
        ''' and False is returned.
        ''' </summary>
        Public Function Generate_SurfaceFromAngleAndPoint(ByRef Target As SurfaceLine, ByVal Angle As Double, ByVal X0 As Double, ByVal Y0 As Double, ByRef GroundX() As Double, ByRef GroundY() As Double) As Boolean
            ' Either array missing means there is no ground to hit. Empty or one-point arrays pass
            ' this check but give no segment in the loop below, so they also end in False.
            If GroundX Is Nothing OrElse GroundY Is Nothing Then Return False
            ' (dx, dy) is a unit direction, so the ray parameter t below is a distance measured
            ' from (X0, Y0).
            Dim dx As Double = Math.Cos(Angle), dy As Double = Math.Sin(Angle)
            Dim bestT As Double = Double.MaxValue
            ' Each pass tests the ground segment from point i to point i+1. The bound uses the
            ' shorter array, so a length mismatch never indexes past either one.
            For i As Integer = 0 To Math.Min(GroundX.GetUpperBound(0), GroundY.GetUpperBound(0)) - 1
                Dim ex As Double = GroundX(i + 1) - GroundX(i), ey As Double = GroundY(i + 1) - GroundY(i)
                ' den is the 2D cross product of the ray direction and the segment. Near zero the
                ' two are parallel and have no single crossing, so the segment is skipped.
                Dim den As Double = dx * ey - dy * ex
                If Math.Abs(den) < 0.000000000001 Then Continue For
                Dim qx As Double = GroundX(i) - X0, qy As Double = GroundY(i) - Y0
                ' t is the distance along the ray and u the fraction along the segment. Example:
                ' Angle 0 from (0, 0) against the segment (5, -1)-(5, 1) gives den = 2, t = (5*2 -
                ' (-1)*0)/2 = 5 and u = (5*0 - (-1)*1)/2 = 0.5, so the hit is (5, 0).
                Dim t As Double = (qx * ey - qy * ex) / den
                Dim u As Double = (qx * dy - qy * dx) / den
                ' A hit counts only ahead of the start and within the segment, ends included. The
                ' small margin on t stops a start point lying on the ground from counting as its
                ' own crossing. Keeping the smallest t keeps the nearest crossing.
                If t > 0.000000001 AndAlso u >= 0 AndAlso u <= 1 AndAlso t < bestT Then bestT = t
            Next
            If bestT = Double.MaxValue Then Return False
            Dim pts(1) As GraphDrawing2.DataPoint
            Dim x1 As Double = X0 + bestT * dx, y1 As Double = Y0 + bestT * dy
            ' Points go in ascending X. For a ray heading left (cos Angle < 0) the crossing comes
            ' first and (X0, Y0) second.
            If x1 >= X0 Then
                pts(0).X = X0 : pts(0).Y = Y0 : pts(1).X = x1 : pts(1).Y = y1
            Else
                pts(0).X = x1 : pts(0).Y = y1 : pts(1).X = X0 : pts(1).Y = Y0
            End If
            ' Target is ByRef, so a Nothing argument is replaced by a new SurfaceLine that the
            ' caller receives. Me is never read or changed.
            If Target Is Nothing Then Target = New SurfaceLine
            Target.Points = pts
            Return True
        End Function

        ''' <summary>
        ''' Compares each point with the one before it, walking down from the last index, and counts
        ''' the RemovePoint calls. A match needs exact equality of X and Y, with no tolerance, so
        ''' three equal points in a row give a count of 2.
        ''' </summary>
        Public Function RemoveConsecutiveIdenticalPoints() As Integer
            If Points Is Nothing Then Return 0
            ' A single point has nothing to compare with. An empty array gives an upper bound of
            ' -1, so the loop below does nothing either.
            If Points.GetUpperBound(0) = 0 Then Return 0 'safety catch
            Dim uBound As Integer = Points.GetUpperBound(0)
            Dim removed As Integer = 0

            For i = uBound To 1 Step -1
                If Points(i).X = Points(i - 1).X AndAlso Points(i).Y = Points(i - 1).Y Then
                    RemovePoint(Me, i)
                    removed += 1
                End If
            Next

            Return removed
        End Function

        ''' <summary>
        ''' Sums the removals over every SurfaceLine in the list and skips Nothing entries. A
        ''' Nothing or empty list returns 0.
        ''' </summary>
        Public Shared Function RemoveConsecutiveIdenticalPointsFromArray(ByRef s As List(Of SurfaceLine)) As Integer
            If s Is Nothing Then Return 0
            If s.Count = 0 Then Return 0
            Dim removed As Integer = 0

            For i = 0 To s.Count - 1
                If s(i) Is Nothing Then Continue For
                removed += s(i).RemoveConsecutiveIdenticalPoints()
            Next

            Return removed
        End Function

        ''' <summary>
        ''' Builds a dictionary of the line's settings and serialises it with Json.NET as indented
        ''' JSON. UtilizedStages and NodalPts appear only when their arrays have elements;
        ''' ParameterLabels appears whenever Labels exists.
        ''' </summary>
        Public Function ToJSON() As String

            Dim readings As New Dictionary(Of String, Object) From {
                {"MyName", MyName},
                {"Index", Index},
                {"UseAllStages", UseAllStages},
                {"GeneralType", GeneralType},
                {"OCR", OCR}
            }

            If StageIndexes IsNot Nothing AndAlso StageIndexes.Length > 0 Then
                Dim list As New List(Of Integer)
                For Each x As Integer In StageIndexes
                    list.Add(x)
                Next
                readings.Add("UtilizedStages", list)
            End If

            readings.Add("ParametersUsed", ParametersUsed)

            If Labels IsNot Nothing Then
                Dim properties_nam As New Dictionary(Of String, Object)
                ' Only the first three label slots map to values: index 0 to Property1, 1 to
                ' Property2 and 2 to Property3. Further labels and empty ones are skipped, and two
                ' slots with the same label text make Dictionary.Add throw an ArgumentException.
                For id = 0 To Me.Labels.GetUpperBound(0)

                    If Not String.IsNullOrEmpty(Labels(id)) Then

                        Select Case id
                            Case 0
                                properties_nam.Add(Me.Labels(id), Property1)
                            Case 1
                                properties_nam.Add(Me.Labels(id), Property2)
                            Case 2
                                properties_nam.Add(Me.Labels(id), Property3)
                        End Select

                    End If

                Next
                readings.Add("ParameterLabels", properties_nam)
            End If

            '        x1,y1 
            If Points IsNot Nothing AndAlso Points.Length > 0 Then
                ' Each point becomes an object with upper-case X and Y keys. ToDictionary uses
                ' lower-case x and y under the key nodes, so the two outputs are not
                ' interchangeable.
                Dim pts As New List(Of Dictionary(Of String, Double))
                For Each x As GraphDrawing2.DataPoint In Points
                    pts.Add(New Dictionary(Of String, Double) From {
                        {"X", x.X},
                        {"Y", x.Y}
                    })
                Next
                readings.Add("NodalPts", pts)
            End If


            Return JsonConvert.SerializeObject(readings, Formatting.Indented)

        End Function


        ''' <summary>
        ''' Builds the same content as ToJSON as a dictionary, but puts the points under nodes with
        ''' lower-case keys. With only_points_ set, only MyName and the points are returned.
        ''' </summary>
        Public Function ToDictionary(Optional ByVal only_points_ As Boolean = False) As Dictionary(Of String, Object)

            Dim readings As New Dictionary(Of String, Object) From {
                {"MyName", MyName}
            }

            If only_points_ Then

                If Points IsNot Nothing AndAlso Points.Length > 0 Then
                    Dim pts As New List(Of Dictionary(Of String, Double))
                    For Each x As GraphDrawing2.DataPoint In Points
                        pts.Add(New Dictionary(Of String, Double) From {
                            {"x", x.X},
                            {"y", x.Y}
                        })
                    Next
                    readings.Add("nodes", pts)
                End If

                Return readings
            End If


            readings.Add("Index", Index)
            readings.Add("UseAllStages", UseAllStages)
            readings.Add("GeneralType", GeneralType)
            readings.Add("OCR", OCR)

            If StageIndexes IsNot Nothing AndAlso StageIndexes.Length > 0 Then
                Dim list As New List(Of Integer)
                For Each x As Integer In StageIndexes
                    list.Add(x)
                Next
                readings.Add("UtilizedStages", list)
            End If

            readings.Add("ParametersUsed", ParametersUsed)

            If Labels IsNot Nothing Then
                Dim properties_nam As New Dictionary(Of String, Object)
                For id = 0 To Me.Labels.GetUpperBound(0)

                    If Not String.IsNullOrEmpty(Labels(id)) Then

                        Select Case id
                            Case 0
                                properties_nam.Add(Me.Labels(id), Property1)
                            Case 1
                                properties_nam.Add(Me.Labels(id), Property2)
                            Case 2
                                properties_nam.Add(Me.Labels(id), Property3)
                        End Select

                    End If

                Next
                readings.Add("ParameterLabels", properties_nam)
            End If

            '        x1,y1 
            If Points IsNot Nothing AndAlso Points.Length > 0 Then
                Dim pts As New List(Of Dictionary(Of String, Double))
                For Each x As GraphDrawing2.DataPoint In Points
                    pts.Add(New Dictionary(Of String, Double) From {
                        {"x", x.X},
                        {"y", x.Y}
                    })
                Next
                readings.Add("nodes", pts)
            End If

            Return readings

        End Function


    End Class

    Public Structure PointSeries
        Public IsClosed As Boolean
        Public IsFlat As Boolean
        Public PointXs() As Double
        Public PointZs() As Double
        Public StageCount As Integer
    End Structure

    Public Structure LabelSeries
        Public IsValid As Boolean
        Public ValuesX() As Object
        Public ValuesZ() As Object
    End Structure

End Module
