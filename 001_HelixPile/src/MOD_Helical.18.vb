Partial Module MOD_Helical
    ' Members that only the CodeTables copies of the anchor, its plate and the pile held (issue 7), under these copies' field names
    Partial Public Class Helical_Anchor
        Function NumberOfHelixPlatesZeroBased() As Integer
            If UseDifferentPlates Then
                Return MyPlates.Count - 1
            Else
                Return Nhelix - 1
            End If
        End Function
        Function GetSteelBeamForFEM() As SteelBeamXml.SteelBeamSection
            Dim temp As New SteelBeamXml.SteelBeamSection
            If SectionType = SectionType_PIPE Then
                temp.Type = 1
                temp.D = Dp
            ElseIf SectionType = SectionType_SS Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = Dp
            ElseIf SectionType = 3 Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = Dp
            End If
            Return temp
        End Function
    End Class
    Partial Public Class Helical_Plate
        Function ReturnPerimeter(ByRef ref As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Shape
                Case 0
                    Return ref.Span * Math.PI * Dh
                Case SHAPE_RECT, SHAPE_SQUARE
                    Return Dh * B * ref.Span
                Case SHAPE_RECT_TWOBLADE
                    Return (Dh * B + Dh * Bext) * ref.Span
                Case Else
                    Return Epsilon
            End Select
        End Function
    End Class
    Partial Public Class Helical_Pile
        Public Sub GeneratePlatePositions(ByVal placeObj As Boolean, ByRef eS() As Helical_Anchor)
            Dim I = Index
            I = System.Math.Min(I, eS.GetUpperBound(0))
            Dim Lf = eS(I).Return_MinFixedLength()
            Lfix = System.Math.Max(Lfix, Lf)
            Call GeneratePlatePositioned(eS(I), placeObj)
            If GeneralType = 1 Then
                Call GeneratePlatePositions(eS(I), placeObj)
            End If

        End Sub
    End Class
End Module
