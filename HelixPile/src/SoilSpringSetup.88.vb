' Sums moments about the elevation EL(a) for layers a to b-1, starting from Rankin, and returns
' the negated total. On inclined walls, each elevation difference is first scaled by a constant
' factor.
Partial Module SoilSpringSetup

    Public Function Mbot_about_iTOE(ByVal a As Integer, ByVal b As Integer, _
                                    ByRef s As WallAnalysis.WallSolver, _
                                    ByRef pw As Double(), ByRef Epwt As Double(),
                                    ByVal FW As Double(), ByVal Rankin As Double, _
                                    ByVal CF1 As Integer, ByRef CR As WallAnalysis.RetainingWall) As Double
        Dim emp As Double = Epwt.GetUpperBound(0)
        Dim i As Integer

        Dim PAR_CONST As Double

        Dim dirTerm As Double
        Dim indirTerm As Double
        Dim PARI As Double

        If CR.WallIsInclined Then
            Mbot_about_iTOE = Rankin
            ' This factor scales both the lever arm and the layer thickness alike.
            PAR_CONST = BinaryResources.GetDouble(9) / ReturnWallInclinedCosSine(CR)
            For i = a To b - 1
                dirTerm = PAR_CONST * (s.RES.EL(a) - s.RES.EL(i))
                indirTerm = PAR_CONST * (s.RES.EL(i) - s.RES.EL(i + 1))
                ' Trapezoid split: rectangle FW(i)·h acts at d+h/2, and a triangle of height
                ' Epwt(i+1)−FW(i) acts at d+2h/3. For example, FW=2, Epwt=4, h=1, d=3 gives
                ' 7+3.67=10.67.
                PARI = FW(i) * indirTerm * (dirTerm + indirTerm / 2) +
                       (Epwt(i + 1) - FW(i)) * indirTerm / 2 * (dirTerm + 2 * indirTerm / 3)
                Mbot_about_iTOE += PARI
                ' pw(i) is taken at the layer top, so its lever is dirTerm alone.
                Mbot_about_iTOE += pw(i) * dirTerm
            Next i
        Else
            Mbot_about_iTOE = Rankin
            For i = a To b - 1
                dirTerm = s.RES.EL(a) - s.RES.EL(i)
                indirTerm = s.RES.EL(i) - s.RES.EL(i + 1)
                PARI = FW(i) * indirTerm * (dirTerm + indirTerm / 2) +
                       (Epwt(i + 1) - FW(i)) * indirTerm / 2 * (dirTerm + 2 * indirTerm / 3)
                Mbot_about_iTOE += PARI
                Mbot_about_iTOE += pw(i) * dirTerm
            Next i
        End If

        ' When b <= a the loop is skipped, so the result is just -Rankin.
        Mbot_about_iTOE = -Mbot_about_iTOE
    End Function

End Module
