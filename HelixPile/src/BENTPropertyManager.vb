' Lets callers move a bent's top point, replace its section evolution and length, reset it to one
' constant section, or copy it; the first two rebuild the draw points afterwards, while
' modifySection does not.
Partial Public Class Bent
    Public Sub modifyStartingPosition(startingposition As pointLornetia)
        'update starting position
        startpoint = startingposition
        'update the draw points
        generateDrawPoints()
    End Sub
    Public Sub modifyPierProperties(SectionEvolution As PierSectionEvolution, pierlength As Double)
        'update starting position
        Me.SectionEvolution = SectionEvolution
        Me.Length = pierlength
        'update the draw points
        generateDrawPoints()
    End Sub
    Public Sub modifySection(section As Integer)
        'update starting position
        Me.SectionEvolution.clear()
        Me.SectionEvolution.sectionIds.Add(section)
        ' The single section runs from the foot (top Z minus Length) up to the top; for example, Z
        ' 10 and Length 4 give 6 to 10.
        Me.SectionEvolution.StartLocations.Add(Me.startpoint.Z - Me.Length)
        Me.SectionEvolution.EndLocations.Add(Me.startpoint.Z)

    End Sub

    Public Function copyMe()
        Dim pierObject = New Bent(New pointLornetia(Me.startpoint.X, Me.startpoint.Y, Me.startpoint.Z, 0), Me.Length, Me.id) With {
            .SectionEvolution = CType(Me.SectionEvolution.CopyMe(), PierSectionEvolution)
            }

        Return pierObject
    End Function

End Class
