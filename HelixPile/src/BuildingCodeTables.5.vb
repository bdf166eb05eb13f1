Partial Module BuildingCodeTables

    Partial Public Class CodeSet

        ''' <summary>
        ''' The % type character makes this an Integer. It belongs to CodeSet and is separate from
        ''' the UnitSystem every CodeRule carries, which is the one the loaders set.
        ''' </summary>
        Public UnitSystem%

        ''' <summary>
        ''' Each top-level loader overwrites Edition: Set_Caltrans converts decoded text,
        ''' Set_IBC_2021_Building_Code writes 2 and Set_NYC_2022_Building_Code reads a lookup.
        ''' </summary>
        Public Edition%


        ''' <summary>
        ''' Unlike most rule builders here, this one uses literals. With implicit conversion, the
        ''' Integer 1 assigned to HasFyLimit and HasSecondFyLimit becomes True.
        ''' </summary>
        Sub Set_Caltrans_Timber()
            Dim p As New CodeRule()
            p = New CodeRule()
            p.Describe = "Wood Piles"
            p.PileType.Add(3)
            p.UnitSystem = 0
            p.RequiredCategory = 1
            p.MaterialType.Add(20)
            p.HasFyLimit = 1
            ' Math.Round of the whole number 489 returns 489 unchanged, so CapacityFactor is
            ' simply 489.
            p.CapacityFactor = Math.Round(489)
            p.HasSecondFyLimit = 1
            p.MinCoefficient = 8

            Entries.Add(p)
        End Sub

        ''' <summary>
        ''' The $ type character makes CodeName a String, set by the IBC 2021 and NYC 2022 loaders.
        ''' </summary>
        Public CodeName$

        Sub Set_IBC_2021_Building_Code()
            CodeName = "IBC 2021 Building Code"
            ' Clearing first makes this set replace any earlier one. Sections then append in the
            ' order cast-in-place, reinforcement, steel, then the two tension sections.
            Entries.Clear()
            Edition = 2
            Set_IBC_2021_CastInPlace()
            ' Reinforcement and both tension sections reuse the 2015 loaders, so editing those
            ' methods changes the 2021 set too.
            Set_IBC_2015_NonPrestressedReinf()
            Set_IBC_2021_StructuralSteel()

            Set_IBC_2015_NonPrestressedReinf_Tension()
            Set_IBC_2015_StructuralSteel_Tension()

        End Sub

        ''' <summary>
        ''' No rule here adds a PileType entry, so the rules are told apart only by material and the
        ''' other fields. Flag fields get 1 or 0, which convert to True and False.
        ''' </summary>
        Private Sub Set_IBC_2021_CastInPlace()
            Dim b2021_R1 As CodeRule
            Dim b2021_R2 As CodeRule
            Dim b2021_R3 As CodeRule

            b2021_R1 = New CodeRule()
            b2021_R1.Describe = "Precast Prestressed Piles"
            b2021_R1.UnitSystem = 0
            b2021_R1.RequiredCategory = 0
            b2021_R1.MaterialType.Add(20)
            b2021_R1.HasFyLimit = 1
            b2021_R1.CapacityFactor = 22
            b2021_R1.HasSecondFyLimit = 1
            b2021_R1.ResistanceLimit = 8
            b2021_R1.UpperLimit = 487
            ' The flag is 0, so False, yet UpperLimit still holds 487. The next rule uses the
            ' lower-limit pair the same way.
            b2021_R1.HasUpperLimit = 0
            b2021_R1.ExcludedSoilTypes.Add(b2021_R1.AlternateSoilCode)
            b2021_R1.RequiresHelical = 0
            b2021_R1.ReducedLimit = 486
            b2021_R1.IsDriven = 0
            b2021_R1.DrivenLimit = 92

            b2021_R1.Label = "18.8.4 - Piles - 18.4.2"
            Entries.Add(b2021_R1)

            b2021_R2 = New CodeRule()
            b2021_R2.Describe = "Cast-In-Place Concrete Piles"
            b2021_R2.UnitSystem = 0
            b2021_R2.RequiredCategory = 0
            b2021_R2.MaterialType.Add(20)
            b2021_R2.HasFyLimit = 1
            ' This rule is the same as the first apart from factor 429 and the lower limit in
            ' place of the upper one; the Label text is identical.
            b2021_R2.CapacityFactor = 429
            b2021_R2.HasSecondFyLimit = 1
            b2021_R2.ResistanceLimit = 8

            b2021_R2.LowerLimit = 487
            b2021_R2.HasLowerLimit = 0
            b2021_R2.ExcludedSoilTypes.Add(b2021_R2.AlternateSoilCode)
            b2021_R2.RequiresHelical = 0
            b2021_R2.ReducedLimit = 486
            b2021_R2.IsDriven = 0
            b2021_R2.DrivenLimit = 92

            b2021_R2.Label = "18.8.4 - Piles - 18.4.2"
            Entries.Add(b2021_R2)

            b2021_R3 = New CodeRule()
            b2021_R3.Describe = "Terminology"
            b2021_R3.UnitSystem = 0
            b2021_R3.RequiredCategory = 0
            b2021_R3.MaterialType.Add(18)
            b2021_R3.MaterialType.Add(17)
            b2021_R3.HasFyLimit = 1
            b2021_R3.CapacityFactor = 429
            b2021_R3.HasSecondFyLimit = 1

            Entries.Add(b2021_R3)

            Dim b2021_R4 As CodeRule = New CodeRule()
            b2021_R4.Describe = "General"
            b2021_R4.UnitSystem = 0
            b2021_R4.RequiredCategory = 0
            b2021_R4.MaterialType.Add(19)
            b2021_R4.HasFyLimit = 1
            b2021_R4.CapacityFactor = 5
            b2021_R4.HasSecondFyLimit = 1


            Entries.Add(b2021_R4)

            Dim b2021_R5 As CodeRule = New CodeRule()

            b2021_R5.Describe = "Columns and Piers"
            b2021_R5.UnitSystem = 0
            b2021_R5.RequiredCategory = 0
            b2021_R5.MaterialType.Add(15)
            b2021_R5.HasFyLimit = 1
            b2021_R5.CapacityFactor = 429
            b2021_R5.HasSecondFyLimit = 1

            Entries.Add(b2021_R5)

            Dim b2021_R6 As CodeRule = New CodeRule()

            ' This rule shares its Describe with the previous one. The two differ in material, 15
            ' against 16, and in this one setting ResistanceLimit 488.
            b2021_R6.Describe = "Columns and Piers"
            b2021_R6.UnitSystem = 0
            b2021_R6.RequiredCategory = 0
            b2021_R6.MaterialType.Add(16)

            b2021_R6.HasFyLimit = 1
            b2021_R6.CapacityFactor = 429
            b2021_R6.HasSecondFyLimit = 1
            b2021_R6.ResistanceLimit = 488

            Entries.Add(b2021_R6)

        End Sub

    End Class

End Module
