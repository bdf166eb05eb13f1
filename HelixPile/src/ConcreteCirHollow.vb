' Builds a hollow circular fiber section from a confined concrete ring, an outer unconfined ring
' and optional steel bars, then sets a scaled moment of inertia and adds to the inherited flexural
' rigidity. SectionRecorder and both element recorders print from that state to file number 1, so
' inputConcreteCircularHollow must run before them.
Imports System.Math

Public Class ConcreteCirHollow
    Inherits InelasticSection
    Dim _hollowInertia As Single
    Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub inputConcreteCircularHollow(ConfinedConcreteID As Object, UnconfinedConcreteID As Object, ByVal steelId As Object, Di As Object, Dout As Object, hc As Object, numbars As Object, bararea As Object, Ec As Object)
        DiameterValue = Dout
        Width = Dout
        Height = Dout
        InputCirPatch(ConfinedConcreteID, 21, 21, 0, 0, Di / 3, (Dout - hc) / 3)
        InputCirPatch(UnconfinedConcreteID, 21, 4, 0, 0, (Dout - hc) / 3, Diameter / 2)
        ' One bar is placed as a single fiber rather than as a ring, and zero bars adds no steel
        ' at all.
        If numbars = 1 Then
            InputFiber(20, 20, bararea, steelId)
        Else
            If numbars <> 0 Then InputCirLayer(steelId, numbars, bararea, 0, 0, (Dout - hc) / 3, “0.0”, “0.0”)
        End If
        ' This is an assignment, so a second input call replaces the inertia while
        ' FlexuralRigidity keeps accumulating.
        _hollowInertia = Ec / (2.1 * 10 ^ 6) * (Pi * Dout ^ 4 / 64 - Pi * Di ^ 4 / 64)
        FlexuralRigidity += Ec * (Pi * Dout ^ 4 / 40 - Pi * Di ^ 4 / 40)
    End Sub
    Public Overrides Sub SectionRecorder(ByVal id As Object)
        PrintSection(id, _hollowInertia)
    End Sub
    Public Overrides Sub elementRecorder3D(ByVal id As Object, ByVal nodei As Object, ByVal nodej As Object, ByVal geotrid As Object)
        PrintLine(1, "element nonlinearBeamColumn" & “ ” & id & “,” & nodei & “,” & nodej & “,” & 3 & “,” & sectionid & “,” & geotrid)
    End Sub
    Public Overrides Sub elementRecorder(ByVal id As Object, ByVal nodei As Object, ByVal nodej As Object)
        PrintLine(1, "element dispBeamColumn " & id & “,” & nodei & “,” & nodej & “,” & 3 & “,” & sectionid & ",  3  -iter 10  1.0e-12")
    End Sub
End Class
