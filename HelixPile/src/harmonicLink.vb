''' <summary>
''' Material classes each turn their parameters into one "uniaxialMaterial" command line written to
''' a StreamWriter by the overridable record, whose base version writes nothing. The multilinear
''' material joins its strain and stress points, the concrete material picks one of two command
''' forms, and the steel material writes its three values. Factor field classes return a scalar for
''' a 3D point; the base returns 0 and the linear one evaluates SlopeX*x + SlopeY*y + SlopeZ*z +
''' Offset.
''' </summary>
Public Class FEuniaxialmaterial
    Public MatID As Integer
    Public Overridable Sub record(ByRef outputfile As IO.StreamWriter)

    End Sub
End Class
Public Class FEUniaxialMultiLinearElastic : Inherits FEuniaxialmaterial
    Public Stress() As Double
    Public Strain() As Double


    Sub New(ByRef Matid As Integer, ByRef strain() As Double, ByRef stress() As Double)
        Me.MatID = Matid
        ' Arrays are reference types, so the object shares the caller's arrays and later changes
        ' to them show up in the written output.
        Me.Stress = stress
        Me.Strain = strain
    End Sub
    Public Overrides Sub record(ByRef outputfile As IO.StreamWriter)
        ' Needs both arrays to have at least one element and Stress to be at least as long as
        ' Strain, since the loop indexes Stress by Strain's bounds.
        Dim strainText As String = Strain(0)
        Dim stressText As String = Stress(0)
        For i = 1 To Strain.GetUpperBound(0)
            strainText = strainText & ", " & Strain(i)
            stressText = stressText & ", " & Stress(i)
        Next
        outputfile.WriteLine("uniaxialMaterial MultiLinearElastic " & MatID & "  -strain " & strainText & "-stress " & stressText)
    End Sub



End Class

Public Class FEuniaxialParkKentConcrete : Inherits FEuniaxialmaterial
    Public Fc As Double
    Public Ec As Double
    Public Fcu As Double
    Public UltimateStrain As Double
    Public Ft As Double
    Public PostUltimateFail As Boolean

    Sub New(ByRef Matid As Integer, ByRef Fc As Double, ByRef Ec As Double, ByRef Ft As Double, ByRef Fcu As Double, ByRef eu As Double, ByRef Postultimatefail As Boolean)
        MatID = Matid
        Me.Fc = Fc
        Me.Ec = Ec
        Me.Fcu = Fcu
        Me.UltimateStrain = eu
        Me.Ft = Ft
        PostUltimateFail = Postultimatefail

    End Sub

    Public Overrides Sub record(ByRef outputfile As IO.StreamWriter)
        ' A nonzero tensile strength selects the Chang command; with Ft = 0 the Concrete01 form is
        ' written instead, and PostUltimateFail is printed as True or False.
        If Ft <> 0 Then
            outputfile.WriteLine("uniaxialMaterial Chang " & MatID & ", " & Fc & ", " & Ec & ", " & Ft & ", " & Fcu & ", " & UltimateStrain)
        Else
            outputfile.WriteLine("uniaxialMaterial Concrete01 " & MatID & ", " & Fc & ", " & Ec & ", " & Fcu & ", " & UltimateStrain & ", " & PostUltimateFail)
        End If

    End Sub

End Class
Public Class FEuniaxialSteelbilinear : Inherits FEuniaxialmaterial
    Public fy, Es, HardeningRatio As Double
    Sub New(ByRef Matid As Integer, ByRef fy As Double, ByRef Es As Double, ByRef ratio As Double)
        Me.MatID = Matid
        Me.fy = fy
        Me.Es = Es
        Me.HardeningRatio = ratio
    End Sub

    Public Overrides Sub record(ByRef outputfile As IO.StreamWriter)
        outputfile.WriteLine("uniaxialMaterial Steel01 " & MatID & ", " & fy & ", " & Es & ", " & HardeningRatio)

    End Sub

End Class
Public Class FEFactorField3D
    Public Overridable Function getFactor(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Return 0
    End Function
End Class
Public Class FEfactorField3D_Linear : Inherits FEFactorField3D
    Public SlopeX, SlopeY, SlopeZ, Offset As Double
    Sub New(ByRef xSlope As Double, ByRef ySlope As Double, ByRef zSlope As Double, ByRef constant As Double)
        Me.SlopeX = xSlope
        Me.SlopeY = ySlope
        Me.SlopeZ = zSlope
        Me.Offset = constant


    End Sub
    Sub New(ByRef v1() As Double, ByRef v2() As Double, ByRef v3() As Double, ByRef Fo() As Double)
        Me.SlopeZ = 0
        ' Each row is [x, y, 1], so solving M*s = Fo fits SlopeX, SlopeY and Offset to the three
        ' points' x and y only.
        Dim M(,) As Double = {{v1(0), v1(1), 1}, {v2(0), v2(1), 1}, {v3(0), v3(1), 1}}
        Dim s() As Double = VectorMath.solve3x3(M, Fo)
        Me.SlopeX = s(0)
        Me.SlopeY = s(1)
        Me.Offset = s(2)


    End Sub
    Sub New(ByRef dpx As Double, ByRef dpy As Double, ByRef dpz As Double, ByRef v() As Double, ByRef Fo As Double)

        SlopeX = dpx
        SlopeY = dpy
        SlopeZ = dpz
        ' Offset makes the field equal Fo at point v; for slopes (1, 0, 0), v = (2, 0, 0) and Fo =
        ' 5, Offset is 3 and getFactor(2, 0, 0) returns 5.
        Offset = Fo - (SlopeX * v(0) + SlopeY * v(1) + SlopeZ * v(2))
    End Sub

    Public Overrides Function getFactor(ByRef x As Double, ByRef y As Double, ByRef z As Double) As Double
        Return SlopeX * x + SlopeY * y + SlopeZ * z + Offset
    End Function
End Class
