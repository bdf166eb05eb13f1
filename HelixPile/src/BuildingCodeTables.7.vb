Partial Module BuildingCodeTables
    Partial Public Class CodeSet


        ''' <summary>
        ''' Six cast-in-place rules are built through one variable, each replaced with a new
        ''' CodeRule before it is filled. None adds a PileType, so they differ only in material keys
        ''' and numeric settings.
        ''' </summary>
        Private Sub Set_NYC_2022_CastInPlace()
            Dim sitem As CodeRule

            sitem = New CodeRule()
            ' Describe stores whatever TextDecoder.Decode returns for the given text and number.
            sitem.Describe = TextDecoder.Decode("Cast-In-Place", 60597)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(20))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(22)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            ' ResistanceLimit reads key 8 in the first two rules and key 488 in the last; the
            ' other three leave it at CodeRule's default.
            sitem.ResistanceLimit = BinaryResources.GetDouble(8)
            ' The excluded soil type is copied from this rule's own AlternateSoilCode property, as
            ' in the second rule.
            sitem.ExcludedSoilTypes.Add(sitem.AlternateSoilCode)
            ' RequiresHelical and IsDriven come from integer lookups compared with zero, so any
            ' nonzero value makes them True.
            sitem.RequiresHelical = BinaryResources.GetInt(0) <> 0
            sitem.ReducedLimit = BinaryResources.GetDouble(486)
            sitem.IsDriven = BinaryResources.GetInt(0) <> 0
            ' IsDriven and DrivenLimit are set only on this first rule.
            sitem.DrivenLimit = BinaryResources.GetDouble(92)
            sitem.Label = TextDecoder.Decode("Design Lal Coefficient", 58390)
            ' HasUpperLimit comes from its own lookup, and UpperLimit from key 487 is stored
            ' whatever that flag turns out to be.
            sitem.HasUpperLimit = BinaryResources.GetInt(0) <> 0
            sitem.UpperLimit = BinaryResources.GetDouble(487)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Cast-In-Place Enlarged Base Pile", 61383)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(20))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            ' Factor key 429 replaces 22, the lower-limit pair takes the place of the upper-limit
            ' pair, and no IsDriven or DrivenLimit is set.
            sitem.CapacityFactor = BinaryResources.GetDouble(429)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.ResistanceLimit = BinaryResources.GetDouble(8)
            sitem.ExcludedSoilTypes.Add(sitem.AlternateSoilCode)
            sitem.RequiresHelical = BinaryResources.GetInt(0) <> 0
            sitem.ReducedLimit = BinaryResources.GetDouble(486)
            sitem.HasLowerLimit = BinaryResources.GetInt(0) <> 0
            sitem.LowerLimit = BinaryResources.GetDouble(487)
            sitem.Label = TextDecoder.Decode("Design Lal Coefficient", 58498)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Heavy Pres-Cast Conc Pile", 61698)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            ' Two material entries share this rule and its factor. No limits are set, so those
            ' fields keep their defaults.
            sitem.MaterialType.Add(BinaryResources.GetInt(18))
            sitem.MaterialType.Add(BinaryResources.GetInt(17))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(429)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Heavy Timber Pile", 60184)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(19))
            sitem.MaterialType.Add(BinaryResources.GetInt(1))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            ' Only this rule uses factor key 5, and it too covers two material entries.
            sitem.CapacityFactor = BinaryResources.GetDouble(5)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Composite", 59294)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(15))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(429)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Cast-In-Place Tapered Pile", 61169)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(16))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(429)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.ResistanceLimit = BinaryResources.GetDouble(488)
            Me.Entries.Add(sitem)
        End Sub

        ''' <summary>
        ''' Six steel rules are appended in order through one reused variable. Apart from the
        ''' Describe text, their keys follow Set_IBC_2021_StructuralSteel, with a few changes noted
        ''' below.
        ''' </summary>
        Private Sub Set_NYC_2022_StructuralSteel()
            Dim sitem As CodeRule

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("General", 60322)
            sitem.PileType.Add(BinaryResources.GetInt(2))
            sitem.PileType.Add(BinaryResources.GetInt(15))
            sitem.PileType.Add(BinaryResources.GetInt(0))
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(0))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(17)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(3)
            sitem.ExtraFyLimit = BinaryResources.GetDouble(135)
            ' The first rule excludes its own AlternateSoilCode, as in the IBC steel tables.
            sitem.ExcludedSoilTypes.Add(sitem.AlternateSoilCode)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            ' This rule has no IsCast flag or Label, which the matching IBC 2021 rule carries.
            sitem.Describe = TextDecoder.Decode("Cylindrical Pipe Pile", 59298)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.PileType.Add(BinaryResources.GetInt(1))
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(0))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(17)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(3)
            sitem.ExtraFyLimit = BinaryResources.GetDouble(135)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Strain Tension H-Pile", 60554)
            sitem.PileType.Add(BinaryResources.GetInt(15))
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(3))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(22)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(3)
            ' Only this steel rule sets the upper-limit pair, with flag key 0 and limit key 368.
            ' The limit is stored whatever the flag becomes.
            sitem.HasUpperLimit = BinaryResources.GetInt(0) <> 0
            sitem.UpperLimit = BinaryResources.GetDouble(368)
            sitem.ExtraFyLimit = BinaryResources.GetDouble(135)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Unstrained H- or I-Pile", 60564)
            ' Clearing the new rule's PileType ensures the list holds exactly the five types added
            ' next, whatever the constructor may have put in it.
            sitem.PileType.Clear()
            sitem.PileType.Add(BinaryResources.GetInt(2))
            sitem.PileType.Add(BinaryResources.GetInt(3))
            sitem.PileType.Add(BinaryResources.GetInt(0))
            ' Keys 16 and 17 are added here beyond the three keys used by the matching IBC 2021
            ' rule.
            sitem.PileType.Add(BinaryResources.GetInt(16))
            sitem.PileType.Add(BinaryResources.GetInt(17))
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(3))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(103)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(3)
            sitem.ExtraFyLimit = BinaryResources.GetDouble(487)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Concrete Filled Pipe", 63324)
            sitem.PileType.Add(BinaryResources.GetInt(3))
            sitem.UnitSystem = BinaryResources.GetInt(0)
            ' RequiredCategory reads key 1 only for this rule; the other steel rules use key 0.
            sitem.RequiredCategory = BinaryResources.GetInt(1)
            sitem.MaterialType.Add(BinaryResources.GetInt(20))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            ' Math.Round keeps as many decimals as GetInt(2) returns and rounds halfway values to
            ' even, so 0.125 at two decimals gives 0.12.
            sitem.CapacityFactor = Math.Round(BinaryResources.GetDouble(489), BinaryResources.GetInt(2))
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(8)
            Me.Entries.Add(sitem)

            sitem = New CodeRule()
            sitem.Describe = TextDecoder.Decode("Timber Pile", 62705)
            ' This is a literal -1 pile type, fixed regardless of the resource table.
            ' MinCoefficient key 8 and the absence of ExtraFyLimit follow the previous rule's
            ' pattern.
            sitem.PileType.Add(-1)
            sitem.UnitSystem = BinaryResources.GetInt(0)
            sitem.RequiredCategory = BinaryResources.GetInt(0)
            sitem.MaterialType.Add(BinaryResources.GetInt(3))
            sitem.HasFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.CapacityFactor = BinaryResources.GetDouble(111)
            sitem.HasSecondFyLimit = BinaryResources.GetInt(1) <> 0
            sitem.MinCoefficient = BinaryResources.GetDouble(8)
            Me.Entries.Add(sitem)
        End Sub
    End Class
End Module
