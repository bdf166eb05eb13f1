Partial Friend Module BuildingCodeTables
    Partial Public Class CodeSet


        ''' <summary>
        ''' The seven rules repeat, rule for rule, the lookup keys and field settings of
        ''' Set_IBC_2015_StructuralSteel. Only the Describe and Label text differs, so editing one
        ''' method does not change the other.
        ''' </summary>
        Private Sub Set_IBC_2021_StructuralSteel()
            '=================================================================================
            Dim Code_1 As New CodeRule
            Code_1.Describe = "Education ID, 2021 IBC Building Code, Structural Steel"
            Code_1.PileType.Add(BinaryResources.GetInt(2))
            Code_1.PileType.Add(BinaryResources.GetInt(15))
            Code_1.PileType.Add(BinaryResources.GetInt(0))

            Code_1.UnitSystem = BinaryResources.GetInt(0)
            Code_1.RequiredCategory = BinaryResources.GetInt(0)
            Code_1.MaterialType.Add(BinaryResources.GetInt(0))
            ' Comparing with <> 0 gives the same flag as CBool: zero is False and any other
            ' integer, 3 or -1 alike, is True.
            Code_1.HasFyLimit = BinaryResources.GetInt(1) <> 0
            Code_1.CapacityFactor = BinaryResources.GetDouble(17)
            Code_1.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_1.MinCoefficient = BinaryResources.GetDouble(3)
            Code_1.ExtraFyLimit = BinaryResources.GetDouble(135)

            ' AlternateSoilCode is read from Code_1 itself after its other fields are set, and
            ' that value becomes its excluded soil type.
            Code_1.ExcludedSoilTypes.Add(Code_1.AlternateSoilCode)

            Me.Entries.Add(Code_1)
            '=================================================================================

            Dim Code_2 As New CodeRule
            Code_2.Describe = "2021 IBC Building Code, Structural Steel"
            Code_2.UnitSystem = BinaryResources.GetInt(0)
            Code_2.PileType.Add(BinaryResources.GetInt(1))
            Code_2.RequiredCategory = BinaryResources.GetInt(0)
            Code_2.MaterialType.Add(BinaryResources.GetInt(0))
            Code_2.HasFyLimit = BinaryResources.GetInt(1) <> 0
            Code_2.CapacityFactor = BinaryResources.GetDouble(17)
            Code_2.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_2.MinCoefficient = BinaryResources.GetDouble(3)
            Code_2.ExtraFyLimit = BinaryResources.GetDouble(135)
            ' IsCast and Label are set only on Code_2 within this method.
            Code_2.IsCast = BinaryResources.GetInt(0) <> 0
            Code_2.Label = TextDecoder.Decode("", 59250)

            Me.Entries.Add(Code_2)
            '=================================================================================
            Dim Code_3 As New CodeRule
            Code_3.Describe = "2021 IBC Building Code, Structural Steel"

            ' Code_3 has a single pile type, with material key 3 and factor key 22.
            Code_3.PileType.Add(BinaryResources.GetInt(15))

            Code_3.UnitSystem = BinaryResources.GetInt(0)
            Code_3.RequiredCategory = BinaryResources.GetInt(0)
            Code_3.MaterialType.Add(BinaryResources.GetInt(3))
            Code_3.HasFyLimit = BinaryResources.GetInt(1) <> 0
            Code_3.CapacityFactor = BinaryResources.GetDouble(22)
            Code_3.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_3.MinCoefficient = BinaryResources.GetDouble(3)
            Code_3.ExtraFyLimit = BinaryResources.GetDouble(135)

            Me.Entries.Add(Code_3)
            '=================================================================================
            Dim Code_4 As New CodeRule
            Code_4.Describe = "2021 IBC Building Code, Structural Steel"
            Code_4.PileType.Add(BinaryResources.GetInt(3))
            Code_4.PileType.Add(BinaryResources.GetInt(2))
            Code_4.PileType.Add(BinaryResources.GetInt(0))
            Code_4.UnitSystem = BinaryResources.GetInt(0)
            Code_4.RequiredCategory = BinaryResources.GetInt(0)
            Code_4.MaterialType.Add(BinaryResources.GetInt(3))
            Code_4.HasFyLimit = BinaryResources.GetInt(1) <> 0
            ' Code_4 and Code_x3 share factor key 103 and ExtraFyLimit key 487 but differ in
            ' material key, 3 against 0.
            Code_4.CapacityFactor = BinaryResources.GetDouble(103)
            Code_4.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_4.MinCoefficient = BinaryResources.GetDouble(3)
            Code_4.ExtraFyLimit = BinaryResources.GetDouble(487)

            Me.Entries.Add(Code_4)


            '=================================================================================
            Dim Code_x3 As New CodeRule
            Code_x3.Describe = "2021 IBC, L/r=56, calibrate End Conditions in AISC-360-36"
            Code_x3.PileType.Add(BinaryResources.GetInt(2))
            Code_x3.PileType.Add(BinaryResources.GetInt(0))
            Code_x3.PileType.Add(BinaryResources.GetInt(15))

            Code_x3.UnitSystem = BinaryResources.GetInt(0)
            Code_x3.RequiredCategory = BinaryResources.GetInt(0)
            Code_x3.MaterialType.Add(BinaryResources.GetInt(0))
            Code_x3.HasFyLimit = BinaryResources.GetInt(1) <> 0
            Code_x3.CapacityFactor = BinaryResources.GetDouble(103)
            Code_x3.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_x3.MinCoefficient = BinaryResources.GetDouble(3)
            Code_x3.ExtraFyLimit = BinaryResources.GetDouble(487)
            ' FallbackSoilCode, not AlternateSoilCode, supplies the excluded soil type here.
            Code_x3.ExcludedSoilTypes.Add(Code_x3.FallbackSoilCode)

            Me.Entries.Add(Code_x3)

            '=================================================================================
            Dim Code_Code_x4 As New CodeRule
            Code_Code_x4.Describe = "2021 IBC, Value E_3 - Spreadsheet with Python"

            Code_Code_x4.PileType.Add(BinaryResources.GetInt(3))

            Code_Code_x4.UnitSystem = BinaryResources.GetInt(0)
            ' Only this rule reads RequiredCategory from key 1; the others in the method use key
            ' 0.
            Code_Code_x4.RequiredCategory = BinaryResources.GetInt(1)

            Code_Code_x4.MaterialType.Add(BinaryResources.GetInt(20))
            Code_Code_x4.HasFyLimit = BinaryResources.GetInt(1) <> 0

            ' Math.Round keeps as many decimals as GetInt(2) returns, rounding midpoints to even,
            ' so with two decimals 0.125 becomes 0.12. A count outside 0 to 15 throws
            ' ArgumentOutOfRangeException.
            Code_Code_x4.CapacityFactor = Math.Round(BinaryResources.GetDouble(489), BinaryResources.GetInt(2))
            Code_Code_x4.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            ' Neither this rule nor Code_x5 sets ExtraFyLimit, so both keep CodeRule's default
            ' there.
            Code_Code_x4.MinCoefficient = BinaryResources.GetDouble(8)

            Me.Entries.Add(Code_Code_x4)

            '=================================================================================
            Dim Code_x5 As New CodeRule
            Code_x5.Describe = TextDecoder.Decode("", 57669)
            ' This is a literal -1 pile type, independent of the resource table.
            Code_x5.PileType.Add(-1)
            Code_x5.UnitSystem = BinaryResources.GetInt(0)
            Code_x5.RequiredCategory = BinaryResources.GetInt(0)
            Code_x5.MaterialType.Add(BinaryResources.GetInt(3))
            Code_x5.HasFyLimit = BinaryResources.GetInt(1) <> 0
            Code_x5.CapacityFactor = BinaryResources.GetDouble(111)
            Code_x5.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Code_x5.MinCoefficient = BinaryResources.GetDouble(8)

            Me.Entries.Add(Code_x5)
        End Sub
        ''' <summary>
        ''' Clearing Entries first lets the NYC set replace any earlier one, and Edition is taken
        ''' from lookup key 15 before any section loader runs.
        ''' </summary>
        Public Sub Set_NYC_2022_Building_Code()
            CodeName = "2022 NYC Building Code Errata"
            Me.Entries.Clear()
            Me.Edition = BinaryResources.GetInt(15)

            ' Sections append in the order cast-in-place, reinforcement, steel, then the two
            ' tension sections. The reinforcement loaders are the 2014 NYC ones, while the steel
            ' loaders are 2022.
            Set_NYC_2022_CastInPlace()
            Set_NYC_2014_NonPrestressedReinf()
            Set_NYC_2022_StructuralSteel()

            Set_NYC_2014_NonPrestressedReinf_Tension()
            Set_NYC_2022_StructuralSteel_Tension()
        End Sub
    End Class

End Module
