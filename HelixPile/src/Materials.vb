''' <summary>
''' Builds uniaxial material definitions: a subclass overrides only the input method that fits it,
''' and the empty base methods leave fields at zero if the wrong one is called. printmaterial then
''' writes one "imat" line to file number 1, which must already be open. Concrete subclasses negate
''' strengths and strains so compression prints as negative. MatDEEPFEM returns a uniaxial object
''' for the other solver path, and the base class returns a default one.
''' </summary>
Public Class material
    Public id As Integer

    Public Overridable Sub inputsteel(Fy, Es)

    End Sub
    Public Overridable Sub inputconcrete(fc, ec, Sconf)

    End Sub
    Public Overridable Sub inputconfinedConcrete(fc, ec, Eyoung, Fsy, type, D, hc)

    End Sub

    Public Overridable Sub inputStoneColumn(TensionValues, CompressionValues)

    End Sub
    Public Overridable Sub printmaterial(id)

    End Sub
    Overridable Function MatDEEPFEM() As Object
        Return New FEuniaxialmaterial
    End Function
End Class
Public Class concLiangCir
    Inherits material
    Dim c As Single
    Dim ecc As Single
    Dim E As Single
    Dim dFactor As Single
    Public Overrides Sub inputconfinedConcrete(fc, ec, Eyoung, Fsy, type, D, hc)
        ' The 2.51 floor applies only when the power term of D falls below it, which happens for
        ' large D.
        Dim fl As Single = Math.Max(1824 * D ^ (-0.225), 2.51)
        E = (6900 * Math.Sqrt(fl * fc / 1000) + 2070) * 10

        Dim fr As Single
        ' The confining stress fr is computed by one of two formulas split on D/hc; a ratio of
        ' exactly 6 takes the polynomial branch.
        If D / hc <= 6 Then
            Dim pf As Single = 1.25 - 0.07 * (D / hc) ^ 2 + 0.01 * (D / hc) ^ 3 + 0.9 * D / hc
            Dim Pgc As Single = 9 - 0.765 * (D / hc) + 0.135 * (D / hc) ^ 2 - 0.0082 * (D / hc) ^ 3
            fr = (((15 - 5 * pf) + 0.4 * pf * fc / Fsy + 1 * (pf - 0.2) * fc / Fsy + 0.1 * (fc / Fsy) ^ 3) - Pgc) * 2 * pf / 1000 / hc * Fsy / (D - 3 * hc)
        Else
            fr = (0.01 - 0.0018 * D / hc) * Fsy
        End If

        ' Confined peak strength adds 3.33 times fr to fl*fc, and the peak strain grows by the
        ' same fr relative to fl*fc.
        c = fl * fc + 3.33 * fr

        ecc = ec * (1 + 3.25 * fr / fl / fc)
        dFactor = 40
    End Sub
    Public Overrides Sub printmaterial(id)
        PrintLine(1, "imat ConcreteManders " & id & " " & -c & " " & -ecc & " " & -dFactor & " " & E)
    End Sub
End Class

Public Class ConcLiangRec
    Inherits material
    Dim c As Single
    Dim ecc As Single
    Dim E As Single
    Dim dFactor As Single
    Public Overrides Sub inputconfinedConcrete(fc, ec, Eyoung, Fsy, type, D, hc)
        ' Unlike the circular case, the power term is rounded to one decimal before the floor and
        ' no fr is added, so the strain stays at ec.
        Dim fl As Single = Math.Max(CDbl(Math.Round(1824 * D ^ (-0.225), 1)), 2.51)
        Dim ModelType = CountryLookup.GeneralInfo().UnitSystem
        E = (6900 * Math.Sqrt(fl * fc / 1000) + 2070) * 10

        c = fl * fc
        ecc = ec
        dFactor = 40
    End Sub
    Public Overrides Sub printmaterial(id)
        PrintLine(1, "imat ConcreteManders " & id & " " & -c & " " & -ecc & " " & -dFactor & " " & E)
    End Sub
End Class
Public Class concPopovic
    Inherits material
    Dim fpeak As Single
    Dim f As Single
    Dim E As Single
    Dim d As Single
    ''' <summary>
    ''' The third argument fills Eyoung here. The last strain d is 26 times ec, so ec = 0.002 gives
    ''' d = 0.052.
    ''' </summary>
    Public Overrides Sub inputconcrete(fc, ec, Eyoung)
        fpeak = fc
        f = ec
        E = Eyoung
        d = ec * 26
    End Sub
    Public Overrides Sub printmaterial(id)
        PrintLine(1, "imat ConcretePopovic " & id & " " & -fpeak & " " & -f & " " & -d & " " & E)
    End Sub
    Public Overrides Function MatDEEPFEM() As Object
        ' Compression stays flat at -fpeak between strains -d and -f. Tension rises to 69*fpeak at
        ' a strain of 1e-5, then drops to zero.
        Return New FEUniaxialMultiLinearElastic(0, New Double() {-d, -f, 0.00001, 0}, New Double() {-fpeak, -fpeak, 69 * fpeak, 0 * fpeak})
    End Function
End Class
Public Class steel01
    Inherits material
    Dim b As Single
    Dim Fy As Single
    Dim g As Single
    Public Overrides Sub inputsteel(Fy, Es)
        g = Es
        Me.Fy = Fy
        ' b is fixed at 26 whatever is passed in, and it prints as the last Steel01 value after Fy
        ' and Es.
        b = 26
    End Sub
    Public Overrides Sub printmaterial(id)
        PrintLine(1, "imat Steel01 " & id & " " & Fy & " " & g & " " & b)
    End Sub
End Class
