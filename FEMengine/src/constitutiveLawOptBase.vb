''' <summary>
''' Base of the array-based laws (elasticOpt, UserDefinedOpt, CapModel, DruckerPragerOpt2,
''' hardeningOptold). Vectors are double arrays: plane strain {xx, yy, xy, zz}, 3D {xx, yy, zz, xy,
''' yz, xz}, principal {s1, s2, s3}. The base holds the shared state; a law that offers no path
''' for a layout leaves its arguments as passed.
''' </summary>
Public Class constitutiveLawOpt
    Public MATid As Integer
    Public Kw As Double 'bulk modulus of the pore water, 0 for drained
    Public IsYielded As Boolean = False
    Public SexcessPore As Double
    Public SexcessPoreTemp As Double

    Public Overridable Sub CalculationSnPlaneStrain(ByRef de() As Double, ByRef Sn() As Double)
    End Sub
    Public Overridable Sub CalculationDnPlaneStrain(ByRef Dn(,) As Double)
    End Sub
    Public Overridable Sub CalculationDnPlaneStrainElastic(ByRef Dn(,) As Double)
        CalculationDnPlaneStrain(Dn)
    End Sub
    Public Overridable Sub CalculationSn3D(ByRef de() As Double, ByRef Sn() As Double)
    End Sub
    Public Overridable Sub CalculationDn3D(ByRef Dn(,) As Double)
    End Sub
    Public Overridable Sub CalculationDn3Delastic(ByRef Dn(,) As Double)
        CalculationDn3D(Dn)
    End Sub
    Public Overridable Sub CalculationSnPrinc(ByRef de() As Double, ByRef Sn() As Double)
    End Sub
    Public Overridable Sub CalculationDnPrinc(ByRef Dn(,) As Double)
    End Sub
    Public Overridable Sub update()
        SexcessPore = SexcessPoreTemp
    End Sub
    Public Overridable Function getStress()
        Return Nothing
    End Function
    Public Overridable Function getStress3D()
        Return Nothing
    End Function
    Public Overridable Function getstressStrainState()
        Return ""
    End Function
    Public Overridable Sub overwritestressStrainState(ByRef words() As String, ByRef z As Integer)
    End Sub
    Public Overridable Function StateLocation()
        Return 0
    End Function
    Public Overridable Sub imposeStressStatePlainStrain(ByRef Sxx As Double, ByRef Syy As Double, ByRef Szz As Double, ByRef Sxy As Double)
    End Sub
    Public Overridable Sub imposeStressState3D(ByRef Simp() As Double)
    End Sub
    Public Overridable Sub changeMaterialsStrength(ByRef FS As Double)
    End Sub
    Public Overridable Sub ModifyStrengthOnlyVals(cN As Double, phiN As Double, psiN As Double)
    End Sub
End Class
