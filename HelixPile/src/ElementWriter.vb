''' <summary>
''' Writes text commands to the file opened as number 1: an element, its backbone material and its
''' distributed loads. That file must be open before any record method runs. Each ElementRecord
''' carries its own tags, two PYresponse curves and three load lists. The element and spring writers
''' add an orientation vector only for a nonzero angle; they take the Cos and Sin of the angle after
''' scaling it by BinaryResources constants.
''' </summary>
Module ElementWriter
    Public Class ElementRecord
        Public id, CoordX, CoordY As Single
        Public ElementKind As Int32
        Public PositiveCurve As MOD_HelicalPileResults.PYresponse
        Public NegativeCurve As MOD_HelicalPileResults.PYresponse
        Public matId As Integer
        ''' <summary>
        ''' Starts True. It is cleared only by recordUniaxialMaterials, in the two cases where that
        ''' method prints no backbone line.
        ''' </summary>
        Public IsInvalid As Boolean = True
        ''' <summary>
        ''' recordtrapezoidalLoad reads Magnitudes, Px and Offsets at the same index, so Px and
        ''' Offsets must be at least as long as Magnitudes.
        ''' </summary>
        Public Magnitudes As List(Of Single) = New List(Of Single)
        Public Px As List(Of Single) = New List(Of Single)
        Public Offsets As List(Of Single) = New List(Of Single)

        ''' <summary>
        ''' The parameters are untyped Objects, so the angle = 0 test and the arithmetic are
        ''' late-bound. Only an angle of exactly zero leaves out the -orient vector.
        ''' </summary>
        Sub recordZeroElement(ByVal firstTag, ByVal secondTag, ByVal angle)
            If angle = 0 Then
                PrintLine(1, "element forceBeamColumn " & id & _
                               " " & CoordX & " " & CoordY & " " & firstTag & " " & secondTag)
            Else
                PrintLine(1, "element forceBeamColumn " & id & _
                               " " & CoordX & " " & CoordY & " " & firstTag & " " & secondTag & " -orient " & Math.Cos(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(1636)) & " " & Math.Sin(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(10)) & " 0")
            End If
        End Sub

        Sub recordZeroElement3D(ByVal firstTag, ByVal secondTag, ByVal angle)
            If angle = 0 Then
                PrintLine(1, "element forceBeamColumn " & id & _
                               " " & CoordX & " " & CoordY & " " & firstTag & " " & secondTag & " 0 -orient " & 1 & " 0 0 0 0 " & 2)
            Else
                PrintLine(1, "element forceBeamColumn " & id & _
                                " " & CoordX & " " & CoordY & " " & firstTag & " 0 -orient " & 1 & " 0 0 0 0 " & 2 & " " & Math.Cos(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(1636)) & " " & Math.Sin(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(10)) & " 0")
            End If
        End Sub

        Sub recordZeroSpring(ByVal angle)
            If angle = 0 Then
                PrintLine(1, "element zeroLength " & id & _
                               " " & CoordX & " " & CoordY & " -mat")
            Else
                PrintLine(1, "element zeroLength " & id & _
                               " " & CoordX & " " & CoordY & " -mat " & Math.Cos(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(1636)) & " " & Math.Sin(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(10)) & " 0 -dir 1 2 3")
            End If
        End Sub

        Sub recordZeroSpring3D(ByVal angle)
            If angle = 0 Then
                PrintLine(1, "element zeroLength " & id & _
                               " " & CoordX & " " & CoordY & " -mat")
            Else
                PrintLine(1, "element zeroLength " & id & _
                               " " & CoordX & " " & CoordY & " -mat " & Math.Cos(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(10)) & " " & Math.Sin(angle / BinaryResources.GetInt(2109) * 2 * BinaryResources.GetDouble(10)) & " 0 -dir 1 2 3")
            End If
        End Sub

        Sub recordUniaxialMaterials()
            ' A positive curve of exactly two points, or an infinite second displacement, clears
            ' IsInvalid and writes no material line.
            If PositiveCurve.P.Length = 2 Then
                IsInvalid = False
            ElseIf Double.IsInfinity(PositiveCurve.y(1)) Then
                IsInvalid = False
            Else
                Dim displacementPos As String = "displacement 0.0"
                Dim forcePos As String = "force 0.0"
                ' The negative curve is written from its last point down to index 1, then the
                ' positive curve from index 0 upward. For example, NegativeCurve.y = {0, -4, -9}
                ' and PositiveCurve.y = {0, 4, 9} give displacement 0.0 -9 -4 0 4 9.
                For i As Integer = 1 To NegativeCurve.P.Length - 1
                    displacementPos = displacementPos & " " & NegativeCurve.y(NegativeCurve.P.Length - i)
                    forcePos = forcePos & " " & NegativeCurve.P(NegativeCurve.P.Length - i)
                Next
                For i As Integer = 1 To PositiveCurve.P.Length
                    displacementPos = displacementPos & " " & PositiveCurve.y(i - 1)
                    forcePos = forcePos & " " & PositiveCurve.P(i - 1)
                Next

                ' Each curve's y array must be at least as long as its P array, because P.Length
                ' bounds every index used above.
                PrintLine(1, "material backbone " & matId & displacementPos & forcePos)
            End If
        End Sub
        'material backbone 1001 displacement 0.0      -9   -4    0     4     9 force 0.0      -9   -7   0     7     9

        Sub recordtrapezoidalLoad()
            If Magnitudes.Count > 0 Then
                ' Each entry becomes its own pattern line, carrying the Px, Offsets and Magnitudes
                ' values at that index.
                For i = 1 To Magnitudes.Count - 1
                    PrintLine(1, "pattern Plain 4 Linear {element " & id & " wyLoad " & Px(i) & " " & Offsets(i) & " " & Magnitudes(i))
                Next
            End If
        End Sub
    End Class
End Module
