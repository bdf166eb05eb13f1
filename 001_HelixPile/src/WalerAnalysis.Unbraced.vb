Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Unbraced lengths of the waler at each result point (Results.SpanLength, the station along
        ''' the waler) in a stage. The waler is braced where the struts, anchors and extended walers of
        ''' the stage meet it (their stations in XBAS, with NSTR, SEQUENZA and ELSTR as
        ''' PositionAllAStrutAnchorWalerExtendedArrays fills them); ORDER lists them by station and
        ''' BraceCount counts them. A point's unbraced length runs between the braces (or waler ends)
        ''' on either side of it; with FullLength the whole waler length is taken. The braces hold the
        ''' waler in both axes, so Lb, Lx and Ly are the same length; no load is applied across the
        ''' weak axis in the plan analysis, so its moment is 0.
        ''' </summary>
        Public Sub GenerateUnbracedLengthsAndIndexes(ByRef XBAS() As Double, ByRef NSTR() As Integer, ByRef SEQUENZA() As Integer, ByRef ELSTR() As Integer, ByRef ORDER() As Integer,
                                                     ByRef BraceCount As Integer, ByRef DesignStage As Integer, ByRef WalerIndex As Integer,
                                                     ByRef Lb() As Double, ByRef Lx() As Double, ByRef Project As CountryLookup.ProjectModel, ByVal FullLength As Boolean,
                                                     ByRef Ly() As Double, ByRef MinorMoment() As Double)
            XBAS = Nothing : NSTR = Nothing : SEQUENZA = Nothing : ELSTR = Nothing
            Dim L As Double = ReturnLength(Project.Nodes, Project.Connectors, Project.WallPerimeters, Project.Walers, True)
            PositionAllAStrutAnchorWalerExtendedArrays(Project, DesignStage, XBAS, NSTR, SEQUENZA, WalerIndex, ELSTR, Project.Nodes, Project.Connectors, Project.WallPerimeters, Project.Walers, True, L)

            BraceCount = If(XBAS Is Nothing, 0, XBAS.Length)
            ReDim ORDER(BraceCount - 1)
            For i As Integer = 0 To BraceCount - 1
                ORDER(i) = i
            Next
            If BraceCount > 1 Then
                Dim keys() As Double = CType(XBAS.Clone(), Double())
                Array.Sort(keys, ORDER)
            End If

            Dim n As Integer = -1
            If Results.SpanLength IsNot Nothing Then n = Results.SpanLength.GetUpperBound(0)
            If n >= 0 Then L = Math.Max(L, Results.SpanLength(n))
            ReDim Lb(n), Lx(n), Ly(n), MinorMoment(n)
            For k As Integer = 0 To n
                Dim x As Double = Results.SpanLength(k)
                Dim before As Double = 0
                Dim after As Double = L
                If Not FullLength Then
                    For j As Integer = 0 To BraceCount - 1
                        Dim p As Double = XBAS(j)
                        If p <= x AndAlso p > before Then before = p
                        If p >= x AndAlso p < after Then after = p
                    Next
                    ' a point at a brace takes the longer of the two spans beside it
                    If after - before < 0.000001 Then
                        Dim prevB As Double = 0, nextB As Double = L
                        For j As Integer = 0 To BraceCount - 1
                            If XBAS(j) < x AndAlso XBAS(j) > prevB Then prevB = XBAS(j)
                            If XBAS(j) > x AndAlso XBAS(j) < nextB Then nextB = XBAS(j)
                        Next
                        before = x - Math.Max(x - prevB, nextB - x)
                        after = x
                    End If
                End If
                Lb(k) = after - before
                Lx(k) = Lb(k)
                Ly(k) = Lb(k)
                MinorMoment(k) = 0
            Next
        End Sub
    End Class
End Module
