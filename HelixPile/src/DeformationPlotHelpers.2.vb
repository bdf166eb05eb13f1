' Builds a per-stage summary table for the pile cap and holds the results behind a deformation
' plot: nodal result lists, minimum and maximum fields for each list, and modal result arrays. The
' nodal lists are indexed by node id minus one. DuInElements and reactionInElements copy those
' values into the four corner slots of each quad. The point-lookup functions then ask the first
' quad that contains a point for its value there. getDuMinMax and getReactionMinMax scan the lists
' to set the extremes, and DynamicMaxValues merges extremes from other plots into this one, so the
' lists must be filled before any of these calls.
#Region "FEM Analysis objects main"

Partial Friend Module DeformationPlotHelpers

    Partial Public Class PileCapResults

        ''' <summary>
        ''' Returns a 7-column grid indexed as table(column, row), because VB array bounds are upper
        ''' limits: String(6, rowCount) has columns 0 to 6 and rows 0 to rowCount. For example, with
        ''' 3 stages and two header rows, rowCount is 4, rows 0 and 1 hold headers and rows 2 to 4
        ''' hold stages. With one header row, or none, the last row stays Nothing. project is only
        ''' read here.
        ''' </summary>
        Public Function GenerateStageSummaryOnlyCap(withHeader As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2, twoRowHeader As Boolean) As String(,)
            Dim table As String(,)
            ' With no stages lastStage is -1, so the stage loop does not run and only header rows,
            ' if any, are filled.
            Dim lastStage As Integer = Stages.Count - 1
            Dim rowCount As Integer = lastStage + 1
            If withHeader Then
                rowCount = rowCount + 1
            End If
            table = New String(6, rowCount) {}
            ' Starts at -1 because every write first increments row, so the first row written is
            ' 0.
            Dim row As Integer = -1
            If withHeader Then
                row = row + 1
                ' In the two-row form, the first row repeats one label across columns 1 to 6. The
                ' second row holds the column titles: columns 1 to 4 append project.Packaging and
                ' columns 5 and 6 append project.Material, each followed by project.Panel.
                If twoRowHeader Then
                    table(0, row) = TextDecoder.Decode("", 60681)
                    table(1, row) = TextDecoder.Decode("", 62875)
                    table(2, row) = TextDecoder.Decode("", 62875)
                    table(3, row) = TextDecoder.Decode("", 62875)
                    table(4, row) = TextDecoder.Decode("", 62875)
                    table(5, row) = TextDecoder.Decode("", 62875)
                    table(6, row) = TextDecoder.Decode("", 62875)
                    row = row + 1
                    table(0, row) = TextDecoder.Decode("", 57505)
                    table(1, row) = TextDecoder.Decode("", 62591) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(2, row) = TextDecoder.Decode("", 57563) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(3, row) = TextDecoder.Decode("", 59338) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(4, row) = TextDecoder.Decode("", 59780) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(5, row) = TextDecoder.Decode("", 57723) & project.Material & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(6, row) = TextDecoder.Decode("", 60678) & project.Material & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                Else
                    table(0, row) = TextDecoder.Decode("", 60681)
                    table(1, row) = TextDecoder.Decode("", 58457) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(2, row) = TextDecoder.Decode("", 59431) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(3, row) = TextDecoder.Decode("", 59366) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(4, row) = TextDecoder.Decode("", 57533) & project.Packaging & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(5, row) = TextDecoder.Decode("", 59334) & project.Material & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                    table(6, row) = TextDecoder.Decode("", 58945) & project.Material & TextDecoder.Decode("", 59349) & project.Panel & TextDecoder.Decode("", 62172)
                End If
            End If
            ' Column 0 gets the zero-based stage index, so stage rows read 0, 1, 2 whatever header
            ' rows precede them. Columns 1 to 6 get the six stage fields rounded to project.Style
            ' decimal places. Math.Round uses round-half-to-even, so 0.125 with Style 2 gives
            ' 0.12. A Style outside 0 to 15 makes Math.Round throw ArgumentOutOfRangeException.
            ' CStr formats with the current culture's decimal separator.
            For stage = 0 To lastStage
                row = row + 1
                table(0, row) = CStr(stage)
                table(1, row) = CStr(Math.Round(Stages(stage).j, project.Style))
                table(2, row) = CStr(Math.Round(Stages(stage).k, project.Style))
                table(3, row) = CStr(Math.Round(Stages(stage).l, project.Style))
                table(4, row) = CStr(Math.Round(Stages(stage).m, project.Style))
                table(5, row) = CStr(Math.Round(Stages(stage).p, project.Style))
                table(6, row) = CStr(Math.Round(Stages(stage).q, project.Style))
            Next
            Return table
        End Function

    End Class

    ''' <summary>
    ''' A holder of paired maximum and minimum values. Every field starts at 0 until a caller
    ''' assigns it.
    ''' </summary>
    Public Class AxialCapacityTotals
        Public Dmax As Double
        Public Dxmax As Double
        Public MinDx As Double
        Public Dymax As Double
        Public MinDy As Double
        Public MinDz As Double
        Public MaxDz As Double
        Public MaxReaction As Double
        Public MinReaction As Double
        Public MaxRx As Double
        Public MinRx As Double
        Public MaxRy As Double
        Public MinRy As Double
        Public MaxRz As Double
        Public MinRz As Double
        Public MaxMomentX As Double
        Public MinMomentX As Double
        Public MaxMomentY As Double
        Public MinMomentY As Double
        Public MaxStress As Double
        Public MinStress As Double
        Public MaxStrain As Double
        Public MinStrain As Double
        Public MaxPressure As Double
        Public MinPressure As Double
        Public MaxDisplacementRatio As Double
        Public MinDisplacementRatio As Double
        Public MaxSlabLoad As Double
        Public MinSlabLoad As Double
        Public MaxSlabStress As Double
        Public MinSlabStress As Double
        Public MaxHeight As Double
        Public MinHeight As Double
        Public MaxCapacity As Double
        Public MinCapacity As Double
    End Class

    Partial Public Class DeformationPlot

        ' właściwości
        ' do zczytania wyników

        Public Dmax As Double
        ''' <summary>
        ''' getDuMinMax sets Dxmax/DxMin from Dx, Dymax/DyMin from Dy, AgMax/AgMin from Dz, Ah, Ai
        ''' and Aj from ContourSeries6, 7 and 8, and Dmax from the Dx and Dy pair. getReactionMinMax
        ''' sets Ak from ContourSeries5. DynamicMaxValues merges every pair.
        ''' </summary>
        Public Dxmax As Double
        Public DxMin As Double
        Public Dymax As Double
        Public DyMin As Double
        Public AgMax As Double
        Public AgMin As Double
        Public AkMax As Double
        Public AkMin As Double
        Public AhMax As Double
        Public AhMin As Double
        Public AiMax As Double
        Public AiMin As Double
        Public AjMax As Double
        Public AjMin As Double
        Public MaxMomentX As Double
        Public MinMomentX As Double
        Public MaxMomentY As Double
        Public MinMomentY As Double
        Public MaxStress As Double
        Public MinStress As Double
        Public AoMax As Double
        Public AoMin As Double
        Public ApMax As Double
        Public ApMin As Double
        Public M12Max As Double
        ''' <summary>
        ''' DynamicMaxValues treats this field as a minimum, taking Math.Min across plots, although
        ''' it is declared next to M12Max, which has no Min counterpart.
        ''' </summary>
        Public ReservedX As Double
        Public ArMax As Double
        Public ArMin As Double
        Public AsMax As Double
        Public AsMin As Double

        Public Nodes As List(Of MeshNode)
        Public BoundaryNodes As List(Of MeshNode)
        Public Quads As List(Of PlotterQuad)
        Public LoadNodes As List(Of MeshNode)


        ''' <summary>
        ''' Each list holds one value per node at index id minus one, as DuInElements reads them.
        ''' Every node id used by a quad must therefore lie between 1 and the list's Count.
        ''' </summary>
        Public Dx As List(Of Double)
        Public Dy As List(Of Double)
        Public Dz As List(Of Double)
        Public ContourSeries6 As List(Of Double)
        Public ContourSeries7 As List(Of Double)
        Public ContourSeries8 As List(Of Double)
        Public ContourSeries5 As List(Of Double)
        Public NodalS11 As List(Of Double)
        Public NodalS22 As List(Of Double)
        Public NodalS12 As List(Of Double)

        Public ContourSeries3 As List(Of Double)
        Public ContourSeries4 As List(Of Double)
        Public NodalM12 As List(Of Double)
        Public ContourSeries1 As List(Of Double)
        Public Capacity As List(Of Double)
        Public Load As List(Of Double)
        Public Moment As List(Of Double)

        Public CurrentIndex As Integer
        ''' <summary>
        ''' These stay Nothing until allocateEigenResults sizes them.
        ''' </summary>
        Public EigenValues() As Double
        Public ModalX As List(Of Double)()
        Public ModalY As List(Of Double)()
        Public ModalZ As List(Of Double)()
        Public WorkBuffer As List(Of Double)

        ''' <summary>
        ''' Creates every node, quad and result list empty, so the Count-based loops in the other
        ''' methods do nothing until the lists are filled. EigenValues, the modal arrays and
        ''' WorkBuffer are left as Nothing, and CurrentIndex starts at -1.
        ''' </summary>
        Public Sub New()

            Nodes = New List(Of MeshNode)
            BoundaryNodes = New List(Of MeshNode)
            Quads = New List(Of PlotterQuad)
            LoadNodes = New List(Of MeshNode)

            Dx = New List(Of Double)
            Dy = New List(Of Double)
            Dz = New List(Of Double)
            ContourSeries6 = New List(Of Double)
            ContourSeries7 = New List(Of Double)
            ContourSeries8 = New List(Of Double)
            ContourSeries5 = New List(Of Double)
            NodalS11 = New List(Of Double)
            NodalS22 = New List(Of Double)
            NodalS12 = New List(Of Double)


            ContourSeries3 = New List(Of Double)()
            ContourSeries4 = New List(Of Double)()
            NodalM12 = New List(Of Double)()
            ContourSeries1 = New List(Of Double)()
            Capacity = New List(Of Double)()
            Load = New List(Of Double)()
            Moment = New List(Of Double)()

            CurrentIndex = -1

        End Sub


        ''' <summary>
        ''' ReDim without Preserve discards any earlier modal results and gives Nmode slots, indexed
        ''' 0 to Nmode-1. Each modal slot then gets its own new empty list. With Nmode 0 the arrays
        ''' are empty and the loop is skipped. Nmode is not changed despite being passed ByRef.
        ''' </summary>
        Public Sub allocateEigenResults(ByRef Nmode As Integer)
            ReDim EigenValues(Nmode - 1)
            ReDim ModalX(Nmode - 1)
            ReDim ModalY(Nmode - 1)
            ReDim ModalZ(Nmode - 1)

            For i = 0 To Nmode - 1
                ModalX(i) = New List(Of Double)
                ModalY(i) = New List(Of Double)
                ModalZ(i) = New List(Of Double)
            Next

        End Sub


        ''' <summary>
        ''' Scans quads in list order and returns the value from the first one whose PointInQuad
        ''' accepts the point. A point on an edge shared by two quads therefore takes the
        ''' lower-index quad's value. A point inside no quad returns 0, the same result as a genuine
        ''' zero. The Object parameters and untyped return are late-bound.
        ''' </summary>
        Public Function getMxxslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointMxx(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function

        ''' <summary>
        ''' Same first-match scan and 0 fallback as getMxxslabValue, but reads GetValuesAtPointMyy.
        ''' </summary>
        Public Function getMyyslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointMyy(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function

        ''' <summary>
        ''' Same first-match scan and 0 fallback as getMxxslabValue, but reads GetValuesAtPointqx.
        ''' </summary>
        Public Function getqxslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointqx(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function

        ''' <summary>
        ''' Same first-match scan and 0 fallback as getMxxslabValue, but reads GetValuesAtPointqy.
        ''' </summary>
        Public Function getqyslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointqy(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function

        ''' <summary>
        ''' Same first-match scan and 0 fallback as getMxxslabValue, but reads GetValuesAtPointDz.
        ''' </summary>
        Public Function getDzslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointDz(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function

        ''' <summary>
        ''' Same first-match scan and 0 fallback as getMxxslabValue, but reads
        ''' GetValuesAtPointReaction.
        ''' </summary>
        Public Function getReactionslabValue(X As Object, y As Object)
            Dim value
            For i = 0 To Quads.Count - 1
                If Quads(i).PointInQuad(X, y) Then
                    value = Quads(i).GetValuesAtPointReaction(X, y)
                    Return value
                End If
            Next
            value = 0
            Return value
        End Function


        ''' <summary>
        ''' Folds every plot in history into this object's fields: Math.Max for maximum fields and
        ''' Math.Min for minimum fields. The fold starts from this object's current values, so those
        ''' values take part in the result. For example, with AgMax at its initial 0 and history
        ''' holding AgMax values of -3 and -1, AgMax stays 0. An empty history leaves everything
        ''' unchanged. A NaN in any plot makes the merged field NaN, because Math.Max and Math.Min
        ''' return NaN.
        ''' </summary>
        Public Sub DynamicMaxValues(ByRef history As List(Of DeformationPlot))

            For i = 0 To history.Count - 1

                Dmax = Math.Max(Dmax, history(i).Dmax)
                Dxmax = Math.Max(Dxmax, history(i).Dxmax)
                Dymax = Math.Max(Dymax, history(i).Dymax)
                AgMax = Math.Max(AgMax, history(i).AgMax)

                DxMin = Math.Min(DxMin, history(i).DxMin)
                DyMin = Math.Min(DyMin, history(i).DyMin)
                AgMin = Math.Min(AgMin, history(i).AgMin)

                AhMax = Math.Max(AhMax, history(i).AhMax)
                AiMax = Math.Max(AiMax, history(i).AiMax)
                AjMax = Math.Max(AjMax, history(i).AjMax)

                AhMin = Math.Min(AhMin, history(i).AhMin)
                AiMin = Math.Min(AiMin, history(i).AiMin)
                AjMin = Math.Min(AjMin, history(i).AjMin)

                AkMax = Math.Max(AkMax, history(i).AkMax)
                AkMin = Math.Min(AkMin, history(i).AkMin)

                MaxMomentX = Math.Max(MaxMomentX, history(i).MaxMomentX)
                MaxMomentY = Math.Max(MaxMomentY, history(i).MaxMomentY)
                MaxStress = Math.Max(MaxStress, history(i).MaxStress)
                AoMax = Math.Max(AoMax, history(i).AoMax)
                ApMax = Math.Max(ApMax, history(i).ApMax)
                M12Max = Math.Max(M12Max, history(i).M12Max)
                ArMax = Math.Max(ArMax, history(i).ArMax)
                AsMax = Math.Max(AsMax, history(i).AsMax)


                MinMomentX = Math.Min(MinMomentX, history(i).MinMomentX)
                MinMomentY = Math.Min(MinMomentY, history(i).MinMomentY)
                MinStress = Math.Min(MinStress, history(i).MinStress)
                AoMin = Math.Min(AoMin, history(i).AoMin)
                ApMin = Math.Min(ApMin, history(i).ApMin)
                ReservedX = Math.Min(ReservedX, history(i).ReservedX)
                ArMin = Math.Min(ArMin, history(i).ArMin)
                AsMin = Math.Min(AsMin, history(i).AsMin)

            Next

        End Sub

        ''' <summary>
        ''' Each pair is seeded from BinaryResources and then widened by every entry of its list. An
        ''' empty list leaves that pair at its seed values. A pair is replaced on every call, not
        ''' merged with its previous values.
        ''' </summary>
        Public Sub getDuMinMax()

            Dxmax = BinaryResources.GetDouble(797)
            DxMin = BinaryResources.GetDouble(246)
            For i = 0 To Dx.Count - 1
                Dxmax = Math.Max(Dxmax, Dx(i))
                DxMin = Math.Min(DxMin, Dx(i))
            Next

            Dymax = BinaryResources.GetDouble(797)
            DyMin = BinaryResources.GetDouble(246)
            For i = 0 To Dy.Count - 1
                Dymax = Math.Max(Dymax, Dy(i))
                DyMin = Math.Min(DyMin, Dy(i))
            Next

            AgMax = BinaryResources.GetDouble(797)
            AgMin = BinaryResources.GetDouble(246)
            For i = 0 To Dz.Count - 1
                AgMax = Math.Max(AgMax, Dz(i))
                AgMin = Math.Min(AgMin, Dz(i))
            Next

            AhMax = BinaryResources.GetDouble(797)
            AhMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries6.Count - 1
                AhMax = Math.Max(AhMax, ContourSeries6(i))
                AhMin = Math.Min(AhMin, ContourSeries6(i))
            Next

            AiMax = BinaryResources.GetDouble(797)
            AiMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries7.Count - 1
                AiMax = Math.Max(AiMax, ContourSeries7(i))
                AiMin = Math.Min(AiMin, ContourSeries7(i))
            Next

            AjMax = BinaryResources.GetDouble(797)
            AjMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries8.Count - 1
                AjMax = Math.Max(AjMax, ContourSeries8(i))
                AjMin = Math.Min(AjMin, ContourSeries8(i))
            Next

            ' Dmax is seeded separately, then takes the largest value of each node's Dx and Dy
            ' raised to the same resource exponent, summed and passed to Math.Sqrt. The loop is
            ' bounded by Dx.Count and reads Dy(i) as well, so Dy needs at least as many entries as
            ' Dx.
            Dmax = BinaryResources.GetDouble(8)
            For i = 0 To Dx.Count - 1
                Dmax = Math.Max(Dmax, Math.Sqrt(Math.Pow(Dx(i), BinaryResources.GetDouble(11)) + Math.Pow(Dy(i), BinaryResources.GetDouble(11))))
            Next

        End Sub

        ''' <summary>
        ''' Uses the same seeding and scan as getDuMinMax, but for ContourSeries5 only, and it can
        ''' run without getDuMinMax.
        ''' </summary>
        Public Sub getReactionMinMax()

            AkMax = BinaryResources.GetDouble(797)
            AkMin = BinaryResources.GetDouble(246)
            For i = 0 To ContourSeries5.Count - 1
                AkMax = Math.Max(AkMax, ContourSeries5(i))
                AkMin = Math.Min(AkMin, ContourSeries5(i))
            Next

        End Sub

        ''' <summary>
        ''' Copies nodal values into each quad's four corner slots. Slots 0 to 3 follow Nodei,
        ''' nodej, nodek and nodel in that order. A node with id 5 reads index 4 of each list. An id
        ''' of 0, or one above a list's Count, throws ArgumentOutOfRangeException. Rx, Ry and Rz
        ''' come from ContourSeries6, 7 and 8, the same lists getDuMinMax scans for Ah, Ai and Aj.
        ''' </summary>
        Public Sub DuInElements()


            For i = 0 To Quads.Count - 1

                Quads(i).Dx(0) = Dx(Quads(i).Nodei.id - 1)
                Quads(i).Dx(1) = Dx(Quads(i).nodej.id - 1)
                Quads(i).Dx(2) = Dx(Quads(i).nodek.id - 1)
                Quads(i).Dx(3) = Dx(Quads(i).nodel.id - 1)

                Quads(i).Dy(0) = Dy(Quads(i).Nodei.id - 1)
                Quads(i).Dy(1) = Dy(Quads(i).nodej.id - 1)
                Quads(i).Dy(2) = Dy(Quads(i).nodek.id - 1)
                Quads(i).Dy(3) = Dy(Quads(i).nodel.id - 1)

                Quads(i).Dz(0) = Dz(Quads(i).Nodei.id - 1)
                Quads(i).Dz(1) = Dz(Quads(i).nodej.id - 1)
                Quads(i).Dz(2) = Dz(Quads(i).nodek.id - 1)
                Quads(i).Dz(3) = Dz(Quads(i).nodel.id - 1)

                Quads(i).Rx(0) = ContourSeries6(Quads(i).Nodei.id - 1)
                Quads(i).Rx(1) = ContourSeries6(Quads(i).nodej.id - 1)
                Quads(i).Rx(2) = ContourSeries6(Quads(i).nodek.id - 1)
                Quads(i).Rx(3) = ContourSeries6(Quads(i).nodel.id - 1)

                Quads(i).Ry(0) = ContourSeries7(Quads(i).Nodei.id - 1)
                Quads(i).Ry(1) = ContourSeries7(Quads(i).nodej.id - 1)
                Quads(i).Ry(2) = ContourSeries7(Quads(i).nodek.id - 1)
                Quads(i).Ry(3) = ContourSeries7(Quads(i).nodel.id - 1)

                Quads(i).Rz(0) = ContourSeries8(Quads(i).Nodei.id - 1)
                Quads(i).Rz(1) = ContourSeries8(Quads(i).nodej.id - 1)
                Quads(i).Rz(2) = ContourSeries8(Quads(i).nodek.id - 1)
                Quads(i).Rz(3) = ContourSeries8(Quads(i).nodel.id - 1)

            Next

        End Sub

        ''' <summary>
        ''' Fills each quad's Rec corners from ContourSeries5, using the same corner order and
        ''' id-minus-one mapping as DuInElements. It does not depend on DuInElements having run.
        ''' </summary>
        Public Sub reactionInElements()

            For i = 0 To Quads.Count - 1

                Quads(i).Rec(0) = ContourSeries5(Quads(i).Nodei.id - 1)
                Quads(i).Rec(1) = ContourSeries5(Quads(i).nodej.id - 1)
                Quads(i).Rec(2) = ContourSeries5(Quads(i).nodek.id - 1)
                Quads(i).Rec(3) = ContourSeries5(Quads(i).nodel.id - 1)

            Next

        End Sub

    End Class

End Module

#End Region
