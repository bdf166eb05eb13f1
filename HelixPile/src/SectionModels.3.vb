' Holds one stage's profile: Points with X positions and Y values, DxValues kept index-parallel to
' Points, Extras, a StageId and a Depth. Shared helpers find a stage by StageId and take the
' largest Y across a list of stages. Instance methods return extremes, or look up a value at a
' given X by finding the bracketing pair of points and passing them to Find_VALinBetweenX.
' ExtendPointsForNonZeroAtStartEnd adds two points at each end of the profile and adds to DxValues
' in step, so the two lists stay aligned for GetDXAtX.
Partial Friend Module SectionModels
    Public Class StageData
        Public StageId As Integer
        Public Points As New List(Of NodeTools.Node)
        Public Extras As List(Of Double) = New List(Of Double)

        Public Function Clone() As StageData
            Dim copy As New StageData
            copy.StageId = Me.StageId
            For Each pp In Points
                ' Each point is copied through its own Clone, so the copy does not share node
                ' objects with this stage.
                copy.Points.Add(pp.Clone(BinaryResources.GetInt(0) <> 0))
            Next
            ' If a list in the source is Nothing, the copy keeps its own empty list.
            If Me.Extras IsNot Nothing Then
                copy.Extras.AddRange(Me.Extras)
            End If
            If Me.DxValues IsNot Nothing Then
                copy.DxValues.AddRange(Me.DxValues)
            End If

            copy.Depth = Me.Depth
            Return copy
        End Function
        ''' <summary>
        ''' Scans the list and returns the first position whose StageId matches, or -1 when stages
        ''' is Nothing or no entry matches.
        ''' </summary>
        Shared Function GetIndexForStage(ByRef stages As List(Of StageData), ByRef stageNumber As Integer) As Integer
            If stages Is Nothing Then
                Return -1
            End If
            For i As Integer = BinaryResources.GetInt(1) To stages.Count - 1
                If stages(i).StageId = stageNumber Then
                    Return i
                End If
            Next

            Return -1
        End Function
        Shared Function GetObjectForStage(ByRef stages As List(Of StageData), ByRef stageNumber As Integer) As StageData
            Dim i As Integer = GetIndexForStage(stages, stageNumber)
            ' An index below the bound returns Nothing instead of being used to index the list.
            If i < BinaryResources.GetInt(1) Then
                Return Nothing
            Else : Return stages(i)

            End If

        End Function
        Public Function GetMaxDY() As Double
            ' maxY starts at the Double default of 0, so the result is never below 0. For example,
            ' Y values of -3 and -1 give 0.
            Dim maxY As Double
            If Points Is Nothing Then Return BinaryResources.GetDouble(8)
            If Points.Count = 0 Then Return BinaryResources.GetDouble(8)
            For i As Integer = 0 To Points.Count - 1
                maxY = Math.Max(maxY, Points(i).Y)
            Next
            Return maxY

        End Function
        Shared Function GetMaxDY(ByRef stages As List(Of StageData)) As Double
            Dim maxY As Double
            If stages Is Nothing Then Return BinaryResources.GetDouble(8)
            If stages.Count = 0 Then Return BinaryResources.GetDouble(8)
            For Each pp In stages
                ' Each stage contributes its own GetMaxDY, so the 0 floor applies here too, and a
                ' stage with no points adds its empty-list value to the comparison.
                maxY = Math.Max(maxY, pp.GetMaxDY)
            Next
            Return maxY

        End Function
        Public Function GetSettlementAtX(ByRef ar As Double) As Double
            If Points Is Nothing Then Return BinaryResources.GetDouble(8)
            If Points.Count <= BinaryResources.GetInt(0) Then Return BinaryResources.GetDouble(8)
            ' A value of ar outside the X range of the first and last points returns the empty
            ' value; these bounds assume Points are ordered by ascending X.
            If ar < Points(BinaryResources.GetInt(1)).X Then Return BinaryResources.GetDouble(8)
            If ar > Points(Points.Count - BinaryResources.GetInt(0)).X Then Return BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To Points.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                ' Returns on the first pair whose X interval contains ar, so at a shared node the
                ' earlier pair wins.
                If ar >= Points(i).X And ar <= Points(i + BinaryResources.GetInt(0)).X Then Return GeometryHelpers.Find_VALinBetweenX(ar, Points(i).X, Points(i).Y, Points(i + BinaryResources.GetInt(0)).X, Points(i + BinaryResources.GetInt(0)).Y)
            Next
            Return BinaryResources.GetDouble(8)
        End Function
        ''' <summary>
        ''' Holds one entry per point in Points. GetDXAtX and ExtendPointsForNonZeroAtStartEnd index
        ''' it at the same positions as Points.
        ''' </summary>
        Public DxValues As List(Of Double) = New List(Of Double)
        Public Function GetMaxDX() As Double
            Dim maxDx As Double
            If DxValues Is Nothing Then Return BinaryResources.GetDouble(8)
            If DxValues.Count = 0 Then Return BinaryResources.GetDouble(8)
            For i As Integer = 0 To DxValues.Count - 1
                maxDx = Math.Max(maxDx, DxValues(i))
            Next
            Return maxDx

        End Function

        Public Function GetMinDX() As Double
            ' minDx starts at 0, so the result is never above 0. For example, DxValues of 2 and 5
            ' give 0.
            Dim minDx As Double
            If DxValues Is Nothing Then Return BinaryResources.GetDouble(8)
            If DxValues.Count = 0 Then Return BinaryResources.GetDouble(8)
            For i As Integer = 0 To DxValues.Count - 1
                minDx = Math.Min(minDx, DxValues(i))
            Next
            Return minDx

        End Function
        Public Function GetDXAtX(ByRef ar As Double) As Double
            If Points Is Nothing Then Return BinaryResources.GetDouble(8)
            If Points.Count <= BinaryResources.GetInt(0) Then Return BinaryResources.GetDouble(8)
            If ar < Points(BinaryResources.GetInt(1)).X Then Return BinaryResources.GetDouble(8)
            If ar > Points(Points.Count - BinaryResources.GetInt(0)).X Then Return BinaryResources.GetDouble(8)
            For i As Integer = BinaryResources.GetInt(1) To Points.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                ' DxValues is read at the same indices as the bracketing points, so it must be at
                ' least as long as Points or this line throws.
                If ar >= Points(i).X And ar <= Points(i + BinaryResources.GetInt(0)).X Then Return GeometryHelpers.Find_VALinBetweenX(ar, Points(i).X, DxValues(i), Points(i + BinaryResources.GetInt(0)).X, DxValues(i + BinaryResources.GetInt(0)))
            Next
            Return BinaryResources.GetDouble(8)
        End Function

        Public Depth As Double
        ''' <summary>
        ''' Extends each end whose Y differs from the compared constant. The outer new point gets
        ''' exactly that constant as its Y, with a scaled-Y point between it and the old end.
        ''' </summary>
        Public Sub ExtendPointsForNonZeroAtStartEnd()
            Dim dy As Double  '==== Ratio dY/dX=1/m;dX=dY/m; x=m*y;
            Dim x As Double
            Dim L1_Index As Integer = BinaryResources.GetInt(3)
            Dim ndx As Integer = Points.Count - BinaryResources.GetInt(0)
            ' span is measured between the original end points, before any are added, and caps
            ' each extension at span times L1_Index.
            Dim span As Double = Points(ndx).X - Points(BinaryResources.GetInt(1)).X
            If Points(ndx).Y <> BinaryResources.GetDouble(8) Then
                ' When the last segment is not flat, the distance x comes from the end Y divided
                ' by this negated slope. Otherwise a slope is formed from the end Y over span
                ' divided by L1_Index.
                dy = -(Points(ndx).Y - Points(ndx - BinaryResources.GetInt(0)).Y) / (Points(ndx).X - Points(ndx - BinaryResources.GetInt(0)).X)
                If dy <> BinaryResources.GetDouble(8) Then
                    x = BinaryResources.GetDouble(17) * Points(ndx).Y / dy
                Else
                    dy = Points(ndx).Y / (span / L1_Index)
                    x = BinaryResources.GetDouble(17) * Points(ndx).Y / dy
                End If
                ' Taking the absolute value keeps c1 at or past the last X, whatever the sign of
                ' the slope.
                x = Math.Abs(x)
                x = Math.Min(x, span * L1_Index)
                Dim c1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                c1.X = Points(ndx).X + x
                c1.Y = Points(ndx).Y * BinaryResources.GetDouble(17)
                c1.Z = Points(ndx).Z
                ' Each new point gets a DxValues entry added in the same order, so DxValues(ndx)
                ' must already exist.
                DxValues.Add(BinaryResources.GetDouble(17) * DxValues(ndx))
                Points.Add(c1)
                Dim c2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                c2.X = Points(ndx).X + x * BinaryResources.GetDouble(43)
                c2.Y = BinaryResources.GetDouble(8)
                c2.Z = Points(ndx).Z
                DxValues.Add(BinaryResources.GetDouble(8))
                Points.Add(c2)
                If Extras IsNot Nothing Then
                    ' Extras repeats its entry at ndx for both new points. If that entry is
                    ' missing, the exception is swallowed and Extras is left unchanged.
                    Try
                        Extras.Add(Extras(ndx))
                        Extras.Add(Extras(ndx))
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' The start is handled after the end, with inserts at the front instead of appends.
            If Points(BinaryResources.GetInt(1)).Y <> BinaryResources.GetDouble(8) Then
                dy = -(Points(BinaryResources.GetInt(0)).Y - Points(BinaryResources.GetInt(1)).Y) / (Points(BinaryResources.GetInt(0)).X - Points(BinaryResources.GetInt(1)).X)
                If dy <> BinaryResources.GetDouble(8) Then
                    x = BinaryResources.GetDouble(17) * Points(BinaryResources.GetInt(1)).Y / dy
                Else
                    dy = Points(BinaryResources.GetInt(1)).Y / (span / L1_Index)
                    x = BinaryResources.GetDouble(17) * Points(BinaryResources.GetInt(1)).Y / dy
                End If
                x = Math.Abs(x)
                x = Math.Min(x, span * L1_Index)
                Dim c1 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                c1.X = Points(BinaryResources.GetInt(1)).X - x
                c1.Y = Points(BinaryResources.GetInt(1)).Y * BinaryResources.GetDouble(17)
                c1.Z = Points(BinaryResources.GetInt(1)).Z
                DxValues.Insert(BinaryResources.GetInt(1), BinaryResources.GetDouble(17) * DxValues(BinaryResources.GetInt(1)))
                Points.Insert(BinaryResources.GetInt(1), c1)
                Dim c2 As New NodeTools.Node(BinaryResources.GetInt(1) <> 0)
                c2.X = Points(BinaryResources.GetInt(0)).X - x * BinaryResources.GetDouble(43)
                c2.Y = BinaryResources.GetDouble(8)
                c2.Z = Points(ndx).Z
                DxValues.Insert(BinaryResources.GetInt(1), BinaryResources.GetDouble(8))
                ' c2 is inserted at the same index after c1, so it ends up ahead of c1 in both
                ' lists.
                Points.Insert(BinaryResources.GetInt(1), c2)
            End If
        End Sub

    End Class

End Module
