Partial Module BuildingCodeTables
    Partial Public Class CodeSet

        Public Const KindNone As Integer = 0
        Public Const ValueOne As Integer = 1
        Public Const ValueTwo As Integer = 2
        Public Const ValueFive As Integer = 5

        ''' <summary>
        ''' Appends six CodeRule entries to Entries, one per block, each filled from BinaryResources
        ''' lookups by index. It never clears Entries, so calling it twice appends a second copy of
        ''' every rule; the public Set_ methods clear Entries before calling their builders.
        ''' </summary>
        Private Sub Set_NYC_2014_StructuralSteel()

            Dim iTem As New CodeRule
            ' Describe is the only text on the rule. Every other setting below is an integer or
            ' double read from BinaryResources by index, so changing a rule's numbers means
            ' changing the index passed in, not a literal.
            iTem.Describe = TextDecoder.Decode("liebe123", 63502)

            ' PileType is a list, so one rule can cover several pile types. Three indices are
            ' added here in order.
            iTem.PileType.Add(BinaryResources.GetInt(2))
            iTem.PileType.Add(BinaryResources.GetInt(15))
            iTem.PileType.Add(BinaryResources.GetInt(0))

            iTem.UnitSystem = BinaryResources.GetInt(0)
            iTem.RequiredCategory = BinaryResources.GetInt(0)

            iTem.MaterialType.Add(BinaryResources.GetInt(0))

            ' CBool turns the looked-up integer into a flag: 0 gives False and any other value
            ' gives True. The table entry at index 1 therefore decides every HasFyLimit and
            ' HasSecondFyLimit set this way in these builders.
            iTem.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.CapacityFactor = BinaryResources.GetDouble(17)

            iTem.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.MinCoefficient = BinaryResources.GetDouble(3)
            iTem.ExtraFyLimit = BinaryResources.GetDouble(135)
            ' AlternateSoilCode is read from this same rule after the settings above, so it holds
            ' whatever value the rule has at that point. Only the first rule of this method gets
            ' an ExcludedSoilTypes entry.
            iTem.ExcludedSoilTypes.Add(iTem.AlternateSoilCode)

            Entries.Add(iTem)

            ' A new CodeRule replaces the reference before the second rule is filled. Its lists
            ' therefore start from the defaults of a new instance, instead of already holding the
            ' first rule's three pile types and excluded soil code.
            iTem = New CodeRule
            iTem.Describe = TextDecoder.Decode("liebe123", 63015)
            iTem.UnitSystem = BinaryResources.GetInt(0)
            ' This rule differs from the first by covering a single pile type and adding no
            ' excluded soil type. Its factor and limit indices (17, 3, 135) are identical.
            iTem.PileType.Add(BinaryResources.GetInt(1))
            iTem.RequiredCategory = BinaryResources.GetInt(0)
            iTem.MaterialType.Add(BinaryResources.GetInt(0))

            iTem.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.CapacityFactor = BinaryResources.GetDouble(17)

            iTem.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.MinCoefficient = BinaryResources.GetDouble(3)
            iTem.ExtraFyLimit = BinaryResources.GetDouble(135)

            Entries.Add(iTem)


            ' From here each rule gets its own variable instead of reusing one. Each is still a
            ' new CodeRule, so no list contents carry over between rules.
            Dim iTem1 As New CodeRule

            iTem1.Describe = TextDecoder.Decode("liebe123", 60545)

            iTem1.PileType.Add(BinaryResources.GetInt(15))

            iTem1.UnitSystem = BinaryResources.GetInt(0)
            iTem1.RequiredCategory = BinaryResources.GetInt(0)

            ' Material index 3 here replaces index 0 in the two rules above, and CapacityFactor
            ' uses index 22 instead of 17.
            iTem1.MaterialType.Add(BinaryResources.GetInt(3))

            iTem1.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem1.CapacityFactor = BinaryResources.GetDouble(22)

            iTem1.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem1.MinCoefficient = BinaryResources.GetDouble(3)
            iTem1.ExtraFyLimit = BinaryResources.GetDouble(135)

            Entries.Add(iTem1)

            Dim iTem11 As New CodeRule

            iTem11.Describe = TextDecoder.Decode("liebe123", 62106)

            ' Clear runs before the five adds, so PileType holds exactly those five values
            ' whatever a new CodeRule starts with.
            iTem11.PileType.Clear()
            iTem11.PileType.Add(BinaryResources.GetInt(2))
            iTem11.PileType.Add(BinaryResources.GetInt(3))
            iTem11.PileType.Add(BinaryResources.GetInt(0))
            iTem11.PileType.Add(BinaryResources.GetInt(16))
            iTem11.PileType.Add(BinaryResources.GetInt(17))

            iTem11.UnitSystem = BinaryResources.GetInt(0)
            iTem11.RequiredCategory = BinaryResources.GetInt(0)

            iTem11.MaterialType.Add(BinaryResources.GetInt(3))

            iTem11.HasFyLimit = CBool(BinaryResources.GetInt(1))
            ' CapacityFactor index 103 and ExtraFyLimit index 487 appear only on this rule within
            ' this method.
            iTem11.CapacityFactor = BinaryResources.GetDouble(103)

            iTem11.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem11.MinCoefficient = BinaryResources.GetDouble(3)
            iTem11.ExtraFyLimit = BinaryResources.GetDouble(487)

            Entries.Add(iTem11)


            Dim iTem2 As New CodeRule
            iTem2.Describe = TextDecoder.Decode("liebe123", 62646)

            iTem2.PileType.Add(BinaryResources.GetInt(3))

            iTem2.UnitSystem = BinaryResources.GetInt(0)
            ' RequiredCategory is read from index 1 here rather than 0. No ExtraFyLimit is set, so
            ' that field keeps the value a new CodeRule has.
            iTem2.RequiredCategory = BinaryResources.GetInt(1)
            iTem2.MaterialType.Add(BinaryResources.GetInt(20))

            iTem2.HasFyLimit = CBool(BinaryResources.GetInt(1))
            ' Math.Round with an integer second argument rounds to that many decimal places, using
            ' the default round-half-to-even rule. The digit count comes from table index 2 and
            ' must lie between 0 and 15, or Math.Round throws ArgumentOutOfRangeException. For
            ' example, with 2 digits, 0.125 becomes 0.12, not 0.13.
            iTem2.CapacityFactor = Math.Round(BinaryResources.GetDouble(489), BinaryResources.GetInt(2))

            iTem2.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem2.MinCoefficient = BinaryResources.GetDouble(8)

            Entries.Add(iTem2)

            Dim iTem3 As New CodeRule

            iTem3.Describe = TextDecoder.Decode("liebe123", 59337)

            ' PileType receives a literal -1 instead of a table lookup. It is the only pile-type
            ' value in this method not read from BinaryResources.
            iTem3.PileType.Add(-1)

            iTem3.UnitSystem = BinaryResources.GetInt(0)
            iTem3.RequiredCategory = BinaryResources.GetInt(0)
            iTem3.MaterialType.Add(BinaryResources.GetInt(3))

            iTem3.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem3.CapacityFactor = BinaryResources.GetDouble(111)

            iTem3.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            ' MinCoefficient uses index 8 here and in the previous rule, versus index 3 in the
            ' first four rules.
            iTem3.MinCoefficient = BinaryResources.GetDouble(8)

            Entries.Add(iTem3)
        End Sub

        ''' <summary>
        ''' Appends three rules for material index 2. Each sets RequiredCategory to the literal -1
        ''' rather than a lookup, which separates these tension rules from the compression rules
        ''' above that read index 0 or 1.
        ''' </summary>
        Private Sub Set_NYC_2014_NonPrestressedReinf_Tension()

            Dim iTem As New CodeRule
            iTem.Describe = TextDecoder.Decode("liebe123", 58963)

            iTem.PileType.Add(BinaryResources.GetInt(15))
            iTem.PileType.Add(BinaryResources.GetInt(2))

            iTem.UnitSystem = BinaryResources.GetInt(0)
            iTem.RequiredCategory = -1
            iTem.MaterialType.Add(BinaryResources.GetInt(2))

            iTem.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.CapacityFactor = BinaryResources.GetDouble(111)
            ' Only this first rule sets HasSecondFyLimit. The other two leave it at the default of
            ' a new CodeRule and add MinCoefficient and ExtraFyLimit instead.
            iTem.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            ' The upper-limit flag (index 0) and its value (index 368) are read independently. The
            ' value is stored even when the flag converts to False.
            iTem.HasUpperLimit = CBool(BinaryResources.GetInt(0))
            iTem.UpperLimit = BinaryResources.GetDouble(368)

            Entries.Add(iTem)

            Dim iTem1 As New CodeRule
            iTem1.Describe = TextDecoder.Decode("liebe123", 63379)

            iTem1.PileType.Add(BinaryResources.GetInt(15))
            iTem1.PileType.Add(BinaryResources.GetInt(2))

            iTem1.UnitSystem = BinaryResources.GetInt(0)
            iTem1.RequiredCategory = -1
            iTem1.MaterialType.Add(BinaryResources.GetInt(2))

            iTem1.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem1.CapacityFactor = BinaryResources.GetDouble(17)
            iTem1.MinCoefficient = BinaryResources.GetDouble(3)

            iTem1.ExtraFyLimit = BinaryResources.GetDouble(306)

            ' This bound mirrors the first rule's upper bound on the lower side, reading its value
            ' from the same index 368.
            iTem1.HasLowerLimit = CBool(BinaryResources.GetInt(0))
            iTem1.LowerLimit = BinaryResources.GetDouble(368)

            Entries.Add(iTem1)

            Dim iTem2 As New CodeRule

            iTem2.Describe = TextDecoder.Decode("liebe123", 61995)
            ' The third rule covers pile-type indices 0, 16, 17 and 3, none of which the first two
            ' rules list. It drops the upper and lower limit settings.
            iTem2.PileType.Add(BinaryResources.GetInt(0))
            iTem2.PileType.Add(BinaryResources.GetInt(16))
            iTem2.PileType.Add(BinaryResources.GetInt(17))
            iTem2.PileType.Add(BinaryResources.GetInt(3))

            iTem2.UnitSystem = BinaryResources.GetInt(0)
            iTem2.RequiredCategory = -1
            iTem2.MaterialType.Add(BinaryResources.GetInt(2))

            iTem2.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem2.CapacityFactor = BinaryResources.GetDouble(17)
            iTem2.MinCoefficient = BinaryResources.GetDouble(3)

            iTem2.ExtraFyLimit = BinaryResources.GetDouble(306)

            Entries.Add(iTem2)

        End Sub

        ''' <summary>
        ''' Builds four rules that mirror the first, second, fourth and sixth rules of
        ''' Set_NYC_2014_StructuralSteel, using the same factor and limit indices. It differs in
        ''' fixing RequiredCategory at -1, omitting the excluded soil code and widening one
        ''' pile-type list.
        ''' </summary>
        Private Sub Set_NYC_2014_StructuralSteel_Tension()

            Dim iTem As New CodeRule
            iTem.Describe = TextDecoder.Decode("liebe123", 57558)

            iTem.PileType.Add(BinaryResources.GetInt(2))

            iTem.UnitSystem = BinaryResources.GetInt(0)
            iTem.RequiredCategory = -1
            iTem.MaterialType.Add(BinaryResources.GetInt(0))

            iTem.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.CapacityFactor = BinaryResources.GetDouble(17)

            iTem.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.MinCoefficient = BinaryResources.GetDouble(3)
            iTem.ExtraFyLimit = BinaryResources.GetDouble(135)

            Entries.Add(iTem)

            iTem = New CodeRule
            iTem.Describe = TextDecoder.Decode("liebe123", 61045)
            iTem.UnitSystem = BinaryResources.GetInt(0)
            iTem.PileType.Add(BinaryResources.GetInt(1))
            iTem.RequiredCategory = -1
            iTem.MaterialType.Add(BinaryResources.GetInt(0))

            iTem.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.CapacityFactor = BinaryResources.GetDouble(17)

            iTem.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem.MinCoefficient = BinaryResources.GetDouble(3)
            iTem.ExtraFyLimit = BinaryResources.GetDouble(135)

            Entries.Add(iTem)


            Dim iTem1 As New CodeRule

            iTem1.Describe = TextDecoder.Decode("liebe123", 61759)

            ' Six pile types are listed here, one more than the matching compression rule: index
            ' 15 is added.
            iTem1.PileType.Add(BinaryResources.GetInt(2))
            iTem1.PileType.Add(BinaryResources.GetInt(3))
            iTem1.PileType.Add(BinaryResources.GetInt(16))
            iTem1.PileType.Add(BinaryResources.GetInt(17))
            iTem1.PileType.Add(BinaryResources.GetInt(0))
            iTem1.PileType.Add(BinaryResources.GetInt(15))

            iTem1.UnitSystem = BinaryResources.GetInt(0)
            iTem1.RequiredCategory = -1
            iTem1.MaterialType.Add(BinaryResources.GetInt(3))

            iTem1.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem1.CapacityFactor = BinaryResources.GetDouble(103)

            iTem1.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem1.MinCoefficient = BinaryResources.GetDouble(3)
            iTem1.ExtraFyLimit = BinaryResources.GetDouble(487)

            Entries.Add(iTem1)


            Dim iTem3 As New CodeRule

            iTem3.Describe = TextDecoder.Decode("liebe123", 61128)

            ' The same literal -1 pile type as the matching compression rule is stored here.
            iTem3.PileType.Add(-1)

            iTem3.UnitSystem = BinaryResources.GetInt(0)
            iTem3.RequiredCategory = -1
            iTem3.MaterialType.Add(BinaryResources.GetInt(3))

            iTem3.HasFyLimit = CBool(BinaryResources.GetInt(1))
            iTem3.CapacityFactor = BinaryResources.GetDouble(111)

            iTem3.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            iTem3.MinCoefficient = BinaryResources.GetDouble(8)

            Entries.Add(iTem3)
        End Sub

        ''' <summary>
        ''' Resets the set to one code: CodeName and Edition are assigned, and Entries is cleared so
        ''' repeat calls replace rather than append. The four builders then run in sequence, and
        ''' that order fixes the order of rules in Entries.
        ''' </summary>
        Public Sub Set_AASHTO_LRFD6()

            CodeName = TextDecoder.Decode("liebe123", 60501)
            Entries.Clear()
            ' Edition is read from index 0 here and from index 1 in Set_IBC_2015_Building_Code.
            Edition = BinaryResources.GetInt(0)

            Set_AASHTO_LRFD6_DRIVEN_STEEL()

            Set_AASHTO_LRFD6_CastInPlace()

            Set_AASHTO_LRFD6_MICROPILE()

            Set_AASHTO_LRFD6_Steel_NonDriven()

        End Sub

        ''' <summary>
        ''' Appends eight rules, all on pile-type index 3. The first six form pairs: one rule with
        ''' SecondaryPileTypes index 1 and one with indices 0, 3 and 21, for each DriveConditions
        ''' index 3, 0 and 1 in turn. The last two carry neither secondary types nor a drive
        ''' condition.
        ''' </summary>
        Private Sub Set_AASHTO_LRFD6_DRIVEN_STEEL()
            Dim itm As New CodeRule

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 60044)

            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(1))

            itm.RequiredCategory = BinaryResources.GetInt(0)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(17)

            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            ' The CapacityFactor index changes with the drive condition: 17/111 for
            ' DriveConditions index 3, 111/2 for index 0, and 2/155 for index 1.
            itm.DriveConditions = BinaryResources.GetInt(3)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 61978)

            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(3))

            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(21))


            itm.RequiredCategory = BinaryResources.GetInt(0)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(111)

            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.DriveConditions = BinaryResources.GetInt(3)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 61049)
            itm.UnitSystem = BinaryResources.GetInt(0)

            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(1))

            itm.RequiredCategory = BinaryResources.GetInt(0)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(111)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.DriveConditions = BinaryResources.GetInt(0)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 62345)
            itm.UnitSystem = BinaryResources.GetInt(0)

            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(21))

            itm.RequiredCategory = BinaryResources.GetInt(0)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(2)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.DriveConditions = BinaryResources.GetInt(0)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 57357)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(1))
            ' Unlike its partner below with the same drive condition, this rule reads
            ' RequiredCategory from index 1.
            itm.RequiredCategory = BinaryResources.GetInt(1)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(2)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.DriveConditions = BinaryResources.GetInt(1)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 58316)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(3))

            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(3))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(21))
            itm.RequiredCategory = BinaryResources.GetInt(0)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(155)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.DriveConditions = BinaryResources.GetInt(1)
            Entries.Add(itm)

            ' This rule never sets HasFyLimit, so it keeps the default of a new CodeRule. It uses
            ' material index 0, factor index 247 and ResistanceLimit index 8.
            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 62934)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.RequiredCategory = BinaryResources.GetInt(1)

            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.MaterialType.Add(BinaryResources.GetInt(0))
            itm.CapacityFactor = BinaryResources.GetDouble(247)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.ResistanceLimit = BinaryResources.GetDouble(8)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 60637)
            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.RequiredCategory = BinaryResources.GetInt(1)
            itm.MaterialType.Add(BinaryResources.GetInt(20))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            ' This rule has the same rounded factor, category, material and MinCoefficient as the
            ' material-20 rule in Set_NYC_2014_StructuralSteel, with the same 0 to 15 digit-range
            ' requirement.
            itm.CapacityFactor = Math.Round(BinaryResources.GetDouble(489), BinaryResources.GetInt(2))

            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.MinCoefficient = BinaryResources.GetDouble(8)

            Entries.Add(itm)

        End Sub

        ''' <summary>
        ''' Appends four rules on pile-type index 15, all with CapacityFactor index 234, that differ
        ''' by material. Materials 3 and 0 carry secondary types 1 and 0 with category index 1. Next
        ''' comes a five-material rule with category index 0, then material 2.
        ''' </summary>
        Private Sub Set_AASHTO_LRFD6_MICROPILE()
            Dim itm As New CodeRule

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 58584)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(15))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(1))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            itm.RequiredCategory = BinaryResources.GetInt(1)
            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(234)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            Entries.Add(itm)
            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 61613)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(15))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(1))
            itm.SecondaryPileTypes.Add(BinaryResources.GetInt(0))
            itm.RequiredCategory = BinaryResources.GetInt(1)
            itm.MaterialType.Add(BinaryResources.GetInt(0))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(234)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 61410)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(15))
            itm.RequiredCategory = BinaryResources.GetInt(0)

            ' Five material indices go into one list, so a single factor and flag setting applies
            ' to all of them.
            itm.MaterialType.Add(BinaryResources.GetInt(1))
            itm.MaterialType.Add(BinaryResources.GetInt(17))
            itm.MaterialType.Add(BinaryResources.GetInt(18))
            itm.MaterialType.Add(BinaryResources.GetInt(19))
            itm.MaterialType.Add(BinaryResources.GetInt(20))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(234)

            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            Entries.Add(itm)
            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 62705)

            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(15))
            itm.RequiredCategory = BinaryResources.GetInt(1)
            itm.MaterialType.Add(BinaryResources.GetInt(2))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(234)

            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            Entries.Add(itm)


        End Sub

        ''' <summary>
        ''' Appends three rules. The first two share Describe index 63497; the second lists no pile
        ''' types, covers only material 16, and uses ResistanceLimit index 488 instead of 8.
        ''' </summary>
        Private Sub Set_AASHTO_LRFD6_CastInPlace()
            Dim itm As New CodeRule

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 63497)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.RequiredCategory = BinaryResources.GetInt(0)

            itm.PileType.Add(BinaryResources.GetInt(2))
            itm.PileType.Add(BinaryResources.GetInt(16))
            itm.PileType.Add(BinaryResources.GetInt(17))
            itm.PileType.Add(BinaryResources.GetInt(0))
            itm.PileType.Add(BinaryResources.GetInt(3))

            itm.MaterialType.Add(BinaryResources.GetInt(20))
            itm.MaterialType.Add(BinaryResources.GetInt(1))
            itm.MaterialType.Add(BinaryResources.GetInt(18))
            itm.MaterialType.Add(BinaryResources.GetInt(17))
            itm.MaterialType.Add(BinaryResources.GetInt(19))
            itm.MaterialType.Add(BinaryResources.GetInt(15))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(2)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.ResistanceLimit = BinaryResources.GetDouble(8)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 63497)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.RequiredCategory = BinaryResources.GetInt(0)

            ' No PileType values are added to this rule, so its list keeps whatever a new CodeRule
            ' starts with.
            itm.MaterialType.Add(BinaryResources.GetInt(16))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(2)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.ResistanceLimit = BinaryResources.GetDouble(488)
            Entries.Add(itm)

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 61476)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.PileType.Add(BinaryResources.GetInt(0))
            itm.PileType.Add(BinaryResources.GetInt(2))
            itm.PileType.Add(BinaryResources.GetInt(16))
            itm.PileType.Add(BinaryResources.GetInt(17))
            itm.PileType.Add(BinaryResources.GetInt(3))
            itm.RequiredCategory = BinaryResources.GetInt(1)
            ' The third rule applies to material index 2 with RequiredCategory index 1 and sets no
            ' ResistanceLimit.
            itm.MaterialType.Add(BinaryResources.GetInt(2))

            itm.HasFyLimit = CBool(BinaryResources.GetInt(1))
            itm.CapacityFactor = BinaryResources.GetDouble(2)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))

            Entries.Add(itm)
        End Sub

        ''' <summary>
        ''' Appends one rule for four pile types and two materials. Like the material-0 rule in
        ''' Set_AASHTO_LRFD6_DRIVEN_STEEL, it uses factor index 247 and ResistanceLimit index 8 and
        ''' leaves HasFyLimit unset.
        ''' </summary>
        Private Sub Set_AASHTO_LRFD6_Steel_NonDriven()
            Dim itm As New CodeRule

            itm = New CodeRule
            itm.Describe = TextDecoder.Decode("liebe123", 58603)
            itm.UnitSystem = BinaryResources.GetInt(0)
            itm.RequiredCategory = BinaryResources.GetInt(1)

            itm.PileType.Add(BinaryResources.GetInt(2))
            itm.PileType.Add(BinaryResources.GetInt(16))
            itm.PileType.Add(BinaryResources.GetInt(17))
            itm.PileType.Add(BinaryResources.GetInt(0))

            itm.MaterialType.Add(BinaryResources.GetInt(3))

            itm.MaterialType.Add(BinaryResources.GetInt(0))

            itm.CapacityFactor = BinaryResources.GetDouble(247)
            itm.HasSecondFyLimit = CBool(BinaryResources.GetInt(1))
            itm.ResistanceLimit = BinaryResources.GetDouble(8)
            Entries.Add(itm)
        End Sub

        ''' <summary>
        ''' Follows the same reset pattern as Set_AASHTO_LRFD6: set CodeName, clear Entries, set
        ''' Edition, then run five builders. The builders fill Entries in call order: cast-in-place,
        ''' reinforcement, steel, then the two tension builders.
        ''' </summary>
        Public Sub Set_IBC_2015_Building_Code()


            CodeName = TextDecoder.Decode("liebe123", 60029)
            Entries.Clear()
            Edition = BinaryResources.GetInt(1)

            Set_IBC_2015_CastInPlace()

            Set_IBC_2015_NonPrestressedReinf()

            Set_IBC_2015_StructuralSteel()

            Set_IBC_2015_NonPrestressedReinf_Tension()

            Set_IBC_2015_StructuralSteel_Tension()
        End Sub

    End Class

End Module
