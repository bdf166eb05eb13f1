''' <summary>
''' The structural material records of a project (concrete, steel, rebar, timber and user
''' materials). The program's files use them as MaterialRoutines.Material and, in the older files,
''' as MOD_Materials.StructuralMaterial; no file held the type, so it is written from its callers.
''' The older files read the same values under short names (E, Fc, g, v, Fb, Fv, FcTP, eru, Ft,
''' Fut): those are properties over the same fields, so a value set under one name is read under
''' the other (the reports of both kinds show them in the same columns).
''' </summary>
Module MaterialRoutines

    Public Structure Material
        Public Name As String
        Public [Type] As Integer
        Public ElasticModulus As Double
        Public PoissonRatio As Double
        Public UnitWeight As Double
        Public CompressiveStrength As Double
        Public SecondaryStrength As Double
        Public BaseStrength As Double
        Public ShearStrength As Double
        ''' <summary>Stress-strain points: Stresses(i) at Strains(i); Stresses(0) is the base (yield) strength.</summary>
        Public Stresses() As Double
        Public UltimateStresses() As Double
        Public ReferenceStresses() As Double
        Public Strains() As Double
        Public StrainAtPeakStress As Double
        Public StrainAtYield As Double
        Public UltimateStrain As Double
        Public YieldStrain As Double
        Public fckcube As Double

        Public Property E As Double
            Get
                Return ElasticModulus
            End Get
            Set(value As Double)
                ElasticModulus = value
            End Set
        End Property

        Public Property Fc As Double
            Get
                Return CompressiveStrength
            End Get
            Set(value As Double)
                CompressiveStrength = value
            End Set
        End Property

        Public Property g As Double
            Get
                Return UnitWeight
            End Get
            Set(value As Double)
                UnitWeight = value
            End Set
        End Property

        Public Property v As Double
            Get
                Return PoissonRatio
            End Get
            Set(value As Double)
                PoissonRatio = value
            End Set
        End Property

        Public Property Fb As Double
            Get
                Return BaseStrength
            End Get
            Set(value As Double)
                BaseStrength = value
            End Set
        End Property

        Public Property Fv As Double
            Get
                Return ShearStrength
            End Get
            Set(value As Double)
                ShearStrength = value
            End Set
        End Property

        Public Property FcTP As Double
            Get
                Return SecondaryStrength
            End Get
            Set(value As Double)
                SecondaryStrength = value
            End Set
        End Property

        Public Property eru As Double
            Get
                Return UltimateStrain
            End Get
            Set(value As Double)
                UltimateStrain = value
            End Set
        End Property

        Public Property Ft As Double()
            Get
                Return Stresses
            End Get
            Set(value As Double())
                Stresses = value
            End Set
        End Property

        Public Property Fut As Double()
            Get
                Return UltimateStresses
            End Get
            Set(value As Double())
                UltimateStresses = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A change of a material's amount at one stage; MatType picks the material list that MatIndex
    ''' points into.
    ''' </summary>
    Public Class StageMaterialChange
        Public Stage As Integer
        Public MatIndex As Integer
        Public MatType As Integer
        Public ChangeAmount As Double
    End Class

End Module
