Partial Module BuildingCodeTables

    ''' <summary>
    ''' Refills SteelDesignCodes in place. cd serves only as the instance on which SetStandard is
    ''' called and is not itself added to the list.
    ''' </summary>
    Public Sub SetUpPILEstrCodes(ByRef SteelDesignCodes As List(Of CodeSet))
        Dim cd As New CodeSet()

        cd.SetStandard(SteelDesignCodes)

    End Sub

    Public Const Invalid = -1
    Public Const [Default] = 0
    Public Const Concrete = 1
    Public Const Steel = 2
    Public Const Masonry = 3
    Public Const Timber = 4
    Public Const Aluminum = 5
    Public Const Composite = 6
    Public Const Other = 7

    Public Const NoPile = 0
    Public Const TimberPile = 1
    Public Const ConcretePile = 2
    Public Const SteelPile = 3
    Public Const Composite2 = 4
    Public Const Sheet = 5
    Public Const Helical = 6
    Public Const Micropile = 7
    Public Const Caisson = 8
    Public Const Driven = 9
    Public Const Bored = 10

    ' Item type of the walers in ProjectModel.ItemDelete (its Case 5), which the waler clean-up hands it
    Public Const ab As Integer = 5


    ''' <summary>
    ''' Entries 4 through 14 are Nothing rather than strings, so a lookup in that index range
    ''' returns Nothing.
    ''' </summary>
    Public LookupStrings() As String =
            {
            "",
            "",
            "",
            "",
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            "",
            "",
            "",
            ""
            }
#Region "Design Codes"
    Public Standards As New List(Of CodeSet)
    Partial Public Class CodeSet

        ''' <summary>
        ''' Rules scanned by ReturnDesignFy_Material and ReturnDesignAlpha. The top-level Set_
        ''' methods clear this list, while the per-topic builders only append to it.
        ''' </summary>
        Public Entries As New List(Of CodeRule)
        Public Categories As New List(Of Category)


        ''' <summary>
        ''' Clears the caller's list, then adds six freshly built code sets, each filling its own
        ''' Entries. The Add order fixes each set's index in dsgnCds, so inserting or reordering a
        ''' block here shifts the index of every set after it.
        ''' </summary>
        Public Sub SetStandard(ByRef dsgnCds As List(Of CodeSet))
            dsgnCds.Clear()

            Dim ibc15 = New CodeSet()
            ibc15.Set_IBC_2015_Building_Code()
            dsgnCds.Add(ibc15)

            Dim alrfd6 As New CodeSet()
            alrfd6.Set_AASHTO_LRFD6()
            dsgnCds.Add(alrfd6)

            Dim nyc2014 = New CodeSet()
            nyc2014.Set_NYC_20014_Building_Code()
            dsgnCds.Add(nyc2014)

            Dim ibc21 = New CodeSet()
            ibc21.Set_IBC_2021_Building_Code()
            dsgnCds.Add(ibc21)

            Dim NYC2022 = New CodeSet()
            NYC2022.Set_NYC_2022_Building_Code()
            dsgnCds.Add(NYC2022)

            Dim fhwa9 As New CodeSet()
            fhwa9.Set_AASHTO_LRFD9()
            dsgnCds.Add(fhwa9)

        End Sub
        ''' <summary>
        ''' Clears Entries before calling the five builders, so rebuilding replaces the rules rather
        ''' than accumulating them. The call order sets the order of the rules, and therefore the
        ''' order of the rows they write to the design table.
        ''' </summary>
        Public Sub Set_NYC_20014_Building_Code()
            CodeName = "NYC Building Code 2014"
            Entries.Clear()
            Edition = 3

            Set_NYC_2014_CastInPlace()

            Set_NYC_2014_NonPrestressedReinf()

            Set_NYC_2014_StructuralSteel()

            Set_NYC_2014_NonPrestressedReinf_Tension()

            Set_NYC_2014_StructuralSteel_Tension()

        End Sub
        ''' <summary>
        ''' Adds six rules, all with UnitSystem 0 and RequiredCategory 0. They are therefore not
        ''' filtered by installMethod, and their limits are read in unit system 0 whatever the
        ''' country default was.
        ''' </summary>
        Private Sub Set_NYC_2014_CastInPlace()
            Dim mat = New CodeRule()
            mat.Describe = "Cast-in-Place Concrete"
            mat.UnitSystem = 0
            mat.RequiredCategory = 0
            mat.MaterialType.Add(20)
            mat.HasFyLimit = True
            mat.CapacityFactor = 22
            mat.HasSecondFyLimit = True
            mat.ResistanceLimit = 8
            ' Adds this rule's own default AlternateSoilCode, so the soil test in IsApplicable
            ' looks for that same code in the list.
            mat.ExcludedSoilTypes.Add(mat.AlternateSoilCode)

            mat.RequiresHelical = False
            mat.ReducedLimit = 486
            mat.IsDriven = False
            mat.DrivenLimit = 92
            mat.Label = "Cast-in-place concrete (2014 Code Sec. 1909.3.2)"
            ' UpperLimit takes effect only once HasUpperLimit is True; mat2 below stores a
            ' LowerLimit under the same arrangement.
            mat.HasUpperLimit = False
            mat.UpperLimit = 487

            Entries.Add(mat)

            Dim mat2 = New CodeRule()
            mat2.Describe = "Cast-in-Place Concrete"
            mat2.UnitSystem = 0
            mat2.RequiredCategory = 0
            mat2.MaterialType.Add(20)
            mat2.HasFyLimit = True
            mat2.CapacityFactor = 429
            mat2.HasSecondFyLimit = True
            mat2.ResistanceLimit = 8
            mat2.ExcludedSoilTypes.Add(mat2.AlternateSoilCode)

            mat2.RequiresHelical = False
            mat2.ReducedLimit = 486
            mat2.HasLowerLimit = False
            mat2.LowerLimit = 487

            mat2.Label = "Cast-in-place concrete (2014 Code Sec. 1909.3.2)"

            Entries.Add(mat2)

            Dim matA = New CodeRule()
            matA.Describe = "Batter and Vertical Piles"
            matA.UnitSystem = 0
            matA.RequiredCategory = 0
            matA.MaterialType.Add(18)
            ' A rule may match several material codes; IsApplicable accepts a pile whose material
            ' equals any one of them.
            matA.MaterialType.Add(17)
            matA.HasFyLimit = True

            matA.CapacityFactor = 429

            matA.HasSecondFyLimit = True
            Entries.Add(matA)

            Dim matB = New CodeRule()
            matB.Describe = ""
            matB.UnitSystem = 0
            matB.RequiredCategory = 0
            matB.MaterialType.Add(19)
            matB.MaterialType.Add(1)
            matB.HasFyLimit = True
            matB.CapacityFactor = 5
            matB.HasSecondFyLimit = True
            Entries.Add(matB)

            Dim matC = New CodeRule()
            matC.Describe = ""
            matC.UnitSystem = 0
            matC.RequiredCategory = 0
            matC.MaterialType.Add(15)
            matC.HasFyLimit = True
            matC.CapacityFactor = 429
            matC.HasSecondFyLimit = True
            Entries.Add(matC)

            Dim mat2A = New CodeRule()
            mat2A.Describe = "Inclined Piles"
            mat2A.UnitSystem = 0
            mat2A.RequiredCategory = 0
            mat2A.MaterialType.Add(16)

            mat2A.HasFyLimit = True
            mat2A.CapacityFactor = 429
            mat2A.HasSecondFyLimit = True
            mat2A.ResistanceLimit = 488
            Entries.Add(mat2A)

        End Sub

        ''' <summary>
        ''' Adds one rule for pile-type code 1 and material code 2. Its ExtraFyLimit is used as a
        ''' cap in Return_Fy only when MinCoefficient equals BinaryResources.GetDouble(8), and it is
        ''' read in unit system 0.
        ''' </summary>
        Private Sub Set_NYC_2014_NonPrestressedReinf()
            Dim mat = New CodeRule()
            mat.Describe = "Longitudinal Reinforcing Steel"
            mat.PileType.Add(1)
            mat.UnitSystem = 0
            mat.RequiredCategory = 0
            mat.MaterialType.Add(2)
            mat.HasFyLimit = True
            mat.CapacityFactor = 22
            mat.HasSecondFyLimit = True
            mat.MinCoefficient = 3
            mat.ExtraFyLimit = 195

            Entries.Add(mat)

        End Sub

    End Class

#End Region

End Module
