Partial Module EarthPressure

    ''' <summary>
    ''' Set by ResetMySoils from the same resource entry that bounds its layer-creation loop; it is
    ''' shared module state, so every caller of the module sees the value from the most recent
    ''' reset.
    ''' </summary>
    Public LayerCount As Integer
    Public Const SlotFirst As Integer = 0
    Public Const SlotSecond As Integer = 1
    Public Const SlotThird As Integer = 2
    Public Const SlotFourth As Integer = 3
    Public Const KindOne As Integer = 1
    Public Const KindSix As Integer = 6
    Public Const LevelZero As Integer = 0
    Public Const LevelOne As Integer = 1
    Public Const LevelTwo As Integer = 2
    Public Const LevelThree As Integer = 3
    Public Const FourDecimalPlaces As Integer = 4
    Public Const LevelFive As Integer = 5
    Public Const LevelSix As Integer = 6
    Public Const LevelSeven As Integer = 7
    Public Const LevelEight As Integer = 8
    Public Const LevelNine As Integer = 9
    Public Const AngleScale As Integer = 10
    Public Const StepThirteen As Integer = 13
    Public Const ElementCount24 As Integer = 24
    Public Const ElementCount25 As Integer = 25
    Public Const ElementCount26 As Integer = 26
    Public Const DefaultFrictionIndex As Integer = 27
    Public Const ElementCount28 As Integer = 28
    Public Const MaterialCodeTwentyNine As Integer = 29
    Public Const StepThirty As Integer = 30
    Public Const StepThirtyOne As Integer = 31
    Public Const StepThirtyTwo As Integer = 32
    Public Const ColorSwatchHeight As Integer = 33
    Public Const MaterialCodeThirtyFour As Integer = 34
    Public Const StepThirtyFive As Integer = 35
    Public Const StepThirtySix As Integer = 36
    Public Const NoneValue As Integer = -1
    Public Const ModeZero As Integer = 0
    Public Const ModeOne As Integer = 1
    Public Const ModeTwo As Integer = 2
    Public Const ModeThree As Integer = 3
    Public Const ModeFour As Integer = 4
    Public Const ModeFive As Integer = 5

    Public DefaultText As String = ("")
    ''' <summary>
    ''' Read once when the module's shared fields are initialized; CBool turns the resource integer
    ''' into False only when it is zero, and any other value gives True.
    ''' </summary>
    Public IsMetric As Boolean = CBool(BinaryResources.GetInt(1))

    ''' <summary>
    ''' Rebuilds the caller's soil list with a fixed set of default layers. It creates the layers,
    ''' fills selected entries with per-layer defaults, derives the dependent coefficients over the
    ''' looped range, and finally converts every layer from the fixed material table's units into
    ''' the project's unit system. The steps must run in that order, because the derived values read
    ''' the per-layer properties and the conversion needs every value already in place.
    ''' </summary>
    Public Sub ResetMySoils(ByRef mcfg As ProjectInfoHelper.ProjectInfo2, ByRef MySoils As List(Of SoilLayer2))

        Dim i As Integer
        Dim soilIndex As Integer

        ' Uses the same resource entry as the upper bound of the creation loop below, so
        ' LayerCount and the loop stay in step if that entry changes.
        LayerCount = BinaryResources.GetInt(Eighteen)

        ' The list is emptied and refilled in place, so every other reference to the same list
        ' object also sees the new layers, and the indices used below address only the layers
        ' added here.
        MySoils.Clear()
        ' VB evaluates the start, end and step once on entry, so these three resource integers fix
        ' the number of layers created. Every index used later must fall within that count, or
        ' List(Of T) throws ArgumentOutOfRangeException.
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(Eighteen) Step BinaryResources.GetInt(0)
            ' Each new layer is built with the same Boolean argument; whatever the constructor
            ' sets stays in place for any property that no later line writes.
            MySoils.Add(New SoilLayer2(CBool(BinaryResources.GetInt(1))))
        Next

        ' common props
        MySoils(BinaryResources.GetInt(0)).SoilType = BinaryResources.GetInt(1)
        ' These writes through MySoils(index) compile only because SoilLayer2 is a reference type,
        ' so each one changes the object stored in the list. Name and description come from
        ' TextDecoder by numeric key, and the next block uses the same two keys, so those two
        ' layers start with identical text.
        MySoils(BinaryResources.GetInt(0)).Name = TextDecoder.Decode("", 60619)
        MySoils(BinaryResources.GetInt(0)).Description = TextDecoder.Decode("", 59723)
        MySoils(BinaryResources.GetInt(0)).Cohesion = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(0)).FrictionAngle = BinaryResources.GetDouble(195)
        ' In the derivation loop, yAngle is subtracted from FrictionAngle to give the argument of
        ' the constant-volume coefficients.
        MySoils(BinaryResources.GetInt(0)).yAngle = BinaryResources.GetDouble(8)
        ' Total and dry unit weight read the same resource entry in this block and the next, so
        ' those two layers start with equal weights.
        MySoils(BinaryResources.GetInt(0)).UnitWeightTotal = BinaryResources.GetDouble(99)
        MySoils(BinaryResources.GetInt(0)).UnitWeightDry = BinaryResources.GetDouble(99)
        MySoils(BinaryResources.GetInt(0)).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(BinaryResources.GetInt(0)).Color = Drawing.Color.Khaki

        ' Every block gives ShearStiffnessX and ShearStiffnessZ the same resource entry, so the
        ' two directions always start equal.
        MySoils(BinaryResources.GetInt(0)).ShearStiffnessX = BinaryResources.GetDouble(Sixteen)
        MySoils(BinaryResources.GetInt(0)).ShearStiffnessZ = BinaryResources.GetDouble(Sixteen)
        MySoils(BinaryResources.GetInt(0)).Model = BinaryResources.GetInt(1)
        ' Each block sets the two drainage flags by separate assignments; neither flag is derived
        ' from the other.
        MySoils(BinaryResources.GetInt(0)).IsDrained = CBool(BinaryResources.GetInt(0))
        MySoils(BinaryResources.GetInt(0)).IsUndrained = CBool(BinaryResources.GetInt(1))

        ' MC params
        MySoils(BinaryResources.GetInt(0)).ElasticModulus = BinaryResources.GetDouble(443)
        MySoils(BinaryResources.GetInt(0)).EurRatio = BinaryResources.GetDouble(43)
        MySoils(BinaryResources.GetInt(0)).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(BinaryResources.GetInt(0)).PoissonRatio = BinaryResources.GetDouble(103)
        MySoils(BinaryResources.GetInt(0)).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(BinaryResources.GetInt(0)).Pref = BinaryResources.GetDouble(Eleven)
        ' Here, and in most other blocks, Eoed reads the same resource entry as ElasticModulus.
        ' Only the block for GetInt(1) reads a different entry, so editing one modulus default
        ' does not always move the other.
        MySoils(BinaryResources.GetInt(0)).Eoed = BinaryResources.GetDouble(443)

        MySoils(BinaryResources.GetInt(0)).Cv = BinaryResources.GetDouble(88)
        MySoils(BinaryResources.GetInt(0)).Ch = BinaryResources.GetDouble(443)
        MySoils(BinaryResources.GetInt(0)).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(BinaryResources.GetInt(0)).Cr = BinaryResources.GetDouble(69)
        MySoils(BinaryResources.GetInt(0)).InitialVoidRatio = BinaryResources.GetDouble(Seventeen)

        ' kReese, e50, InterfaceFriction and Bond set here feed the derivation loop, where
        ' InterfaceFriction is copied into Kwu and Ks_Nails and Bond is divided to give BondNails.
        MySoils(BinaryResources.GetInt(0)).kReese = BinaryResources.GetDouble(195)
        MySoils(BinaryResources.GetInt(0)).e50 = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(0)).InterfaceFriction = BinaryResources.GetDouble(97)
        MySoils(BinaryResources.GetInt(0)).Bond = BinaryResources.GetDouble(97)

        ' common props
        MySoils(BinaryResources.GetInt(1)).SoilType = BinaryResources.GetInt(0)
        MySoils(BinaryResources.GetInt(1)).Name = TextDecoder.Decode("", 60619)
        MySoils(BinaryResources.GetInt(1)).Description = TextDecoder.Decode("", 59723)
        MySoils(BinaryResources.GetInt(1)).Cohesion = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(1)).FrictionAngle = BinaryResources.GetDouble(195)
        MySoils(BinaryResources.GetInt(1)).yAngle = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(1)).UnitWeightTotal = BinaryResources.GetDouble(99)
        MySoils(BinaryResources.GetInt(1)).UnitWeightDry = BinaryResources.GetDouble(99)
        MySoils(BinaryResources.GetInt(1)).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(BinaryResources.GetInt(1)).Color = Drawing.Color.Coral

        MySoils(BinaryResources.GetInt(1)).ShearStiffnessX = BinaryResources.GetDouble(241)
        MySoils(BinaryResources.GetInt(1)).ShearStiffnessZ = BinaryResources.GetDouble(241)
        ' Bond is written here beside the stiffness values rather than at the end as in the other
        ' blocks; the order has no effect because each line writes a separate property.
        MySoils(BinaryResources.GetInt(1)).Bond = BinaryResources.GetDouble(97)

        MySoils(BinaryResources.GetInt(1)).Model = BinaryResources.GetInt(1)
        MySoils(BinaryResources.GetInt(1)).IsDrained = CBool(BinaryResources.GetInt(0))
        MySoils(BinaryResources.GetInt(1)).IsUndrained = CBool(BinaryResources.GetInt(1))

        ' MC params
        MySoils(BinaryResources.GetInt(1)).ElasticModulus = BinaryResources.GetDouble(137)
        MySoils(BinaryResources.GetInt(1)).EurRatio = BinaryResources.GetDouble(43)
        MySoils(BinaryResources.GetInt(1)).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(BinaryResources.GetInt(1)).PoissonRatio = BinaryResources.GetDouble(103)
        MySoils(BinaryResources.GetInt(1)).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(BinaryResources.GetInt(1)).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(BinaryResources.GetInt(1)).Eoed = BinaryResources.GetDouble(443)

        MySoils(BinaryResources.GetInt(1)).Cv = BinaryResources.GetDouble(88)
        MySoils(BinaryResources.GetInt(1)).Ch = BinaryResources.GetDouble(443)
        MySoils(BinaryResources.GetInt(1)).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(BinaryResources.GetInt(1)).Cr = BinaryResources.GetDouble(69)
        MySoils(BinaryResources.GetInt(1)).InitialVoidRatio = BinaryResources.GetDouble(Seventeen)

        MySoils(BinaryResources.GetInt(1)).kReese = BinaryResources.GetDouble(195)
        MySoils(BinaryResources.GetInt(1)).e50 = BinaryResources.GetDouble(241)
        MySoils(BinaryResources.GetInt(1)).InterfaceFriction = BinaryResources.GetDouble(97)

        ' common props
        MySoils(BinaryResources.GetInt(3)).SoilType = BinaryResources.GetInt(0)
        MySoils(BinaryResources.GetInt(3)).Name = TextDecoder.Decode("", 63052)
        MySoils(BinaryResources.GetInt(3)).Description = TextDecoder.Decode("", 58034)
        MySoils(BinaryResources.GetInt(3)).Cohesion = BinaryResources.GetDouble(674)
        ' FrictionAngle and yAngle read the same entry in this block only, so in the derivation
        ' loop this layer's constant-volume coefficients are computed from FrictionAngle minus
        ' yAngle, which is zero.
        MySoils(BinaryResources.GetInt(3)).FrictionAngle = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(3)).yAngle = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(3)).UnitWeightTotal = BinaryResources.GetDouble(1047)
        MySoils(BinaryResources.GetInt(3)).UnitWeightDry = BinaryResources.GetDouble(198)
        MySoils(BinaryResources.GetInt(3)).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(BinaryResources.GetInt(3)).Color = Drawing.Color.LightGreen

        MySoils(BinaryResources.GetInt(3)).ShearStiffnessX = BinaryResources.GetDouble(241)
        MySoils(BinaryResources.GetInt(3)).ShearStiffnessZ = BinaryResources.GetDouble(241)
        MySoils(BinaryResources.GetInt(3)).Model = BinaryResources.GetInt(1)
        MySoils(BinaryResources.GetInt(3)).IsDrained = CBool(BinaryResources.GetInt(0))
        ' This block reads the same resource entry for IsDrained and IsUndrained, so both flags
        ' take one value together.
        MySoils(BinaryResources.GetInt(3)).IsUndrained = CBool(BinaryResources.GetInt(0))

        ' MC params
        MySoils(BinaryResources.GetInt(3)).ElasticModulus = BinaryResources.GetDouble(98)
        MySoils(BinaryResources.GetInt(3)).EurRatio = BinaryResources.GetDouble(43)
        MySoils(BinaryResources.GetInt(3)).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        ' This block reads PoissonRatio through the ActiveCoefficientRowIndex constant rather than
        ' a literal, as do the blocks for Sixteen, Seventeen and Eighteen; changing that constant
        ' changes the default Poisson ratio of all four layers.
        MySoils(BinaryResources.GetInt(3)).PoissonRatio = BinaryResources.GetDouble(ActiveCoefficientRowIndex)
        MySoils(BinaryResources.GetInt(3)).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(BinaryResources.GetInt(3)).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(BinaryResources.GetInt(3)).Eoed = BinaryResources.GetDouble(98)

        MySoils(BinaryResources.GetInt(3)).Cv = BinaryResources.GetDouble(88)
        MySoils(BinaryResources.GetInt(3)).Ch = BinaryResources.GetDouble(443)
        MySoils(BinaryResources.GetInt(3)).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(BinaryResources.GetInt(3)).Cr = BinaryResources.GetDouble(69)
        MySoils(BinaryResources.GetInt(3)).InitialVoidRatio = BinaryResources.GetDouble(83)

        MySoils(BinaryResources.GetInt(3)).kReese = BinaryResources.GetDouble(8)
        MySoils(BinaryResources.GetInt(3)).e50 = BinaryResources.GetDouble(456)
        MySoils(BinaryResources.GetInt(3)).InterfaceFriction = BinaryResources.GetDouble(97)
        MySoils(BinaryResources.GetInt(3)).Bond = BinaryResources.GetDouble(60)

        ' From here each block stores its target index in soilIndex once and reuses it, so
        ' retargeting a block means changing only this assignment; the first three blocks index
        ' the list directly instead.
        soilIndex = BinaryResources.GetInt(2)
        ' common props
        MySoils(soilIndex).SoilType = BinaryResources.GetInt(3)
        MySoils(soilIndex).Name = TextDecoder.Decode("", 61243)
        MySoils(soilIndex).Description = TextDecoder.Decode("", 58640)
        MySoils(soilIndex).Cohesion = BinaryResources.GetDouble(8)
        MySoils(soilIndex).FrictionAngle = BinaryResources.GetDouble(367)
        MySoils(soilIndex).yAngle = BinaryResources.GetDouble(8)
        MySoils(soilIndex).UnitWeightTotal = BinaryResources.GetDouble(2873)
        MySoils(soilIndex).UnitWeightDry = BinaryResources.GetDouble(88)
        MySoils(soilIndex).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).Color = Drawing.Color.Yellow

        MySoils(soilIndex).ShearStiffnessX = BinaryResources.GetDouble(69)
        MySoils(soilIndex).ShearStiffnessZ = BinaryResources.GetDouble(69)
        MySoils(soilIndex).Model = BinaryResources.GetInt(1)
        MySoils(soilIndex).IsDrained = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).IsUndrained = CBool(BinaryResources.GetInt(0))

        ' MC params
        MySoils(soilIndex).ElasticModulus = BinaryResources.GetDouble(91)
        MySoils(soilIndex).EurRatio = BinaryResources.GetDouble(43)
        MySoils(soilIndex).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).PoissonRatio = BinaryResources.GetDouble(103)
        MySoils(soilIndex).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(soilIndex).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(soilIndex).Eoed = BinaryResources.GetDouble(91)

        MySoils(soilIndex).Cv = BinaryResources.GetDouble(88)
        MySoils(soilIndex).Ch = BinaryResources.GetDouble(443)
        MySoils(soilIndex).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).Cr = BinaryResources.GetDouble(69)
        MySoils(soilIndex).InitialVoidRatio = BinaryResources.GetDouble(9)

        MySoils(soilIndex).kReese = BinaryResources.GetDouble(195)
        MySoils(soilIndex).e50 = BinaryResources.GetDouble(8)
        MySoils(soilIndex).InterfaceFriction = BinaryResources.GetDouble(97)
        MySoils(soilIndex).Bond = BinaryResources.GetDouble(97)

        soilIndex = BinaryResources.GetInt(Fifteen)
        ' common props
        MySoils(soilIndex).SoilType = BinaryResources.GetInt(3)
        MySoils(soilIndex).Name = TextDecoder.Decode("", 62169)
        MySoils(soilIndex).Description = TextDecoder.Decode("", 61319)
        MySoils(soilIndex).Cohesion = BinaryResources.GetDouble(8)
        MySoils(soilIndex).FrictionAngle = BinaryResources.GetDouble(880)
        MySoils(soilIndex).yAngle = BinaryResources.GetDouble(8)
        MySoils(soilIndex).UnitWeightTotal = BinaryResources.GetDouble(3132)
        MySoils(soilIndex).UnitWeightDry = BinaryResources.GetDouble(1047)
        MySoils(soilIndex).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).Color = Drawing.Color.SandyBrown

        MySoils(soilIndex).ShearStiffnessX = BinaryResources.GetDouble(241)
        MySoils(soilIndex).ShearStiffnessZ = BinaryResources.GetDouble(241)
        MySoils(soilIndex).Model = BinaryResources.GetInt(1)
        MySoils(soilIndex).IsDrained = CBool(BinaryResources.GetInt(0))
        MySoils(soilIndex).IsUndrained = CBool(BinaryResources.GetInt(1))

        ' MC params
        MySoils(soilIndex).ElasticModulus = BinaryResources.GetDouble(674)
        MySoils(soilIndex).EurRatio = BinaryResources.GetDouble(43)
        MySoils(soilIndex).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).PoissonRatio = BinaryResources.GetDouble(103)
        MySoils(soilIndex).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(soilIndex).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(soilIndex).Eoed = BinaryResources.GetDouble(674)

        MySoils(soilIndex).Cv = BinaryResources.GetDouble(88)
        MySoils(soilIndex).Ch = BinaryResources.GetDouble(443)
        MySoils(soilIndex).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).Cr = BinaryResources.GetDouble(69)
        MySoils(soilIndex).InitialVoidRatio = BinaryResources.GetDouble(111)

        MySoils(soilIndex).kReese = BinaryResources.GetDouble(87)
        MySoils(soilIndex).e50 = BinaryResources.GetDouble(8)
        MySoils(soilIndex).InterfaceFriction = BinaryResources.GetDouble(195)
        MySoils(soilIndex).Bond = BinaryResources.GetDouble(195)

        soilIndex = BinaryResources.GetInt(Sixteen)
        ' common props
        MySoils(soilIndex).SoilType = BinaryResources.GetInt(0)
        MySoils(soilIndex).Name = TextDecoder.Decode("", 59098)
        MySoils(soilIndex).Description = TextDecoder.Decode("", 59256)
        MySoils(soilIndex).Cohesion = BinaryResources.GetDouble(443)
        ' Only this block sets UndrainedShearStrength; the other layers keep the value they had
        ' after construction.
        MySoils(soilIndex).UndrainedShearStrength = BinaryResources.GetDouble(1685)
        MySoils(soilIndex).FrictionAngle = BinaryResources.GetDouble(367)
        MySoils(soilIndex).yAngle = BinaryResources.GetDouble(8)
        MySoils(soilIndex).UnitWeightTotal = BinaryResources.GetDouble(3132)
        MySoils(soilIndex).UnitWeightDry = BinaryResources.GetDouble(1047)
        MySoils(soilIndex).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).Color = Drawing.Color.Tan

        MySoils(soilIndex).ShearStiffnessX = BinaryResources.GetDouble(240)
        MySoils(soilIndex).ShearStiffnessZ = BinaryResources.GetDouble(240)
        MySoils(soilIndex).Model = BinaryResources.GetInt(1)
        MySoils(soilIndex).IsDrained = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).IsUndrained = CBool(BinaryResources.GetInt(0))

        ' MC params
        MySoils(soilIndex).ElasticModulus = BinaryResources.GetDouble(443)
        MySoils(soilIndex).EurRatio = BinaryResources.GetDouble(43)
        MySoils(soilIndex).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).PoissonRatio = BinaryResources.GetDouble(ActiveCoefficientRowIndex)
        MySoils(soilIndex).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(soilIndex).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(soilIndex).Eoed = BinaryResources.GetDouble(443)

        MySoils(soilIndex).Cv = BinaryResources.GetDouble(88)
        MySoils(soilIndex).Ch = BinaryResources.GetDouble(443)
        MySoils(soilIndex).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).Cr = BinaryResources.GetDouble(69)
        MySoils(soilIndex).InitialVoidRatio = BinaryResources.GetDouble(111)

        MySoils(soilIndex).kReese = BinaryResources.GetDouble(8)
        MySoils(soilIndex).e50 = BinaryResources.GetDouble(249)
        MySoils(soilIndex).InterfaceFriction = BinaryResources.GetDouble(195)
        MySoils(soilIndex).Bond = BinaryResources.GetDouble(195)

        soilIndex = BinaryResources.GetInt(Seventeen)
        ' common props
        MySoils(soilIndex).SoilType = BinaryResources.GetInt(Fifteen)
        MySoils(soilIndex).Name = TextDecoder.Decode("", 62625)
        MySoils(soilIndex).Description = TextDecoder.Decode("", 59782)
        MySoils(soilIndex).Cohesion = BinaryResources.GetDouble(137)
        MySoils(soilIndex).FrictionAngle = BinaryResources.GetDouble(325)
        MySoils(soilIndex).yAngle = BinaryResources.GetDouble(8)
        MySoils(soilIndex).UnitWeightTotal = BinaryResources.GetDouble(691)
        MySoils(soilIndex).UnitWeightDry = BinaryResources.GetDouble(2873)
        MySoils(soilIndex).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).Color = Drawing.Color.Teal

        MySoils(soilIndex).ShearStiffnessX = BinaryResources.GetDouble(241)
        MySoils(soilIndex).ShearStiffnessZ = BinaryResources.GetDouble(241)
        MySoils(soilIndex).Model = BinaryResources.GetInt(1)
        MySoils(soilIndex).IsDrained = CBool(BinaryResources.GetInt(0))
        MySoils(soilIndex).IsUndrained = CBool(BinaryResources.GetInt(1))

        ' MC params
        MySoils(soilIndex).ElasticModulus = BinaryResources.GetDouble(443)
        MySoils(soilIndex).EurRatio = BinaryResources.GetDouble(43)
        MySoils(soilIndex).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).PoissonRatio = BinaryResources.GetDouble(ActiveCoefficientRowIndex)
        MySoils(soilIndex).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(soilIndex).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(soilIndex).Eoed = BinaryResources.GetDouble(443)

        MySoils(soilIndex).Cv = BinaryResources.GetDouble(88)
        MySoils(soilIndex).Ch = BinaryResources.GetDouble(443)
        MySoils(soilIndex).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).Cr = BinaryResources.GetDouble(69)
        MySoils(soilIndex).InitialVoidRatio = BinaryResources.GetDouble(111)

        MySoils(soilIndex).kReese = BinaryResources.GetDouble(88)
        MySoils(soilIndex).e50 = BinaryResources.GetDouble(249)
        MySoils(soilIndex).InterfaceFriction = BinaryResources.GetDouble(89)
        MySoils(soilIndex).Bond = BinaryResources.GetDouble(359)

        soilIndex = BinaryResources.GetInt(Eighteen)
        ' common props
        MySoils(soilIndex).SoilType = BinaryResources.GetInt(Sixteen)
        MySoils(soilIndex).Name = TextDecoder.Decode("", 58628)
        MySoils(soilIndex).Description = TextDecoder.Decode("", 62410)
        MySoils(soilIndex).Cohesion = BinaryResources.GetDouble(653)
        MySoils(soilIndex).FrictionAngle = BinaryResources.GetDouble(195)
        MySoils(soilIndex).yAngle = BinaryResources.GetDouble(8)
        MySoils(soilIndex).UnitWeightTotal = BinaryResources.GetDouble(1604)
        MySoils(soilIndex).UnitWeightDry = BinaryResources.GetDouble(663)
        MySoils(soilIndex).UseInVariation = CBool(BinaryResources.GetInt(1))
        MySoils(soilIndex).Color = Drawing.Color.LightGray

        MySoils(soilIndex).ShearStiffnessX = BinaryResources.GetDouble(241)
        MySoils(soilIndex).ShearStiffnessZ = BinaryResources.GetDouble(241)
        MySoils(soilIndex).Model = BinaryResources.GetInt(1)
        MySoils(soilIndex).IsDrained = CBool(BinaryResources.GetInt(0))
        MySoils(soilIndex).IsUndrained = CBool(BinaryResources.GetInt(1))

        ' MC params
        MySoils(soilIndex).ElasticModulus = BinaryResources.GetDouble(236)
        MySoils(soilIndex).EurRatio = BinaryResources.GetDouble(43)
        MySoils(soilIndex).ModulusExponent = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).PoissonRatio = BinaryResources.GetDouble(ActiveCoefficientRowIndex)
        MySoils(soilIndex).PoissonRatioUnload = BinaryResources.GetDouble(82)
        MySoils(soilIndex).Pref = BinaryResources.GetDouble(Eleven)
        MySoils(soilIndex).Eoed = BinaryResources.GetDouble(236)

        MySoils(soilIndex).Cv = BinaryResources.GetDouble(88)
        MySoils(soilIndex).Ch = BinaryResources.GetDouble(443)
        MySoils(soilIndex).Cc = BinaryResources.GetDouble(Seventeen)
        MySoils(soilIndex).Cr = BinaryResources.GetDouble(69)
        MySoils(soilIndex).InitialVoidRatio = BinaryResources.GetDouble(82)

        MySoils(soilIndex).kReese = BinaryResources.GetDouble(443)
        MySoils(soilIndex).e50 = BinaryResources.GetDouble(240)
        MySoils(soilIndex).InterfaceFriction = BinaryResources.GetDouble(137)
        MySoils(soilIndex).Bond = BinaryResources.GetDouble(88)

        ' This loop runs over the same resource-bounded range as the creation loop, not over
        ' MySoils.Count. It must follow the per-layer blocks because several lines here read the
        ' FrictionAngle, yAngle, InterfaceFriction and Bond values set above.
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(Eighteen) Step BinaryResources.GetInt(0)
            MySoils(i).OCR = BinaryResources.GetDouble(9)
            ' The coefficients are computed from the angle as it stands now; a later change to
            ' FrictionAngle leaves them stale until this derivation runs again.
            MySoils(i).RankineActiveCoefficient = Rankine_Ka(MySoils(i).FrictionAngle)
            MySoils(i).RankinePassiveCoefficient = Rankine_Kp(MySoils(i).FrictionAngle)
            ' The constant-volume variants use FrictionAngle minus yAngle, so they differ from the
            ' two lines above whenever a layer's yAngle is not zero.
            MySoils(i).ActiveCoefficientCv = Rankine_Ka(MySoils(i).FrictionAngle - MySoils(i).yAngle)
            MySoils(i).PassiveCoefficientCv = Rankine_Kp(MySoils(i).FrictionAngle - MySoils(i).yAngle)
            MySoils(i).Coefh = BinaryResources.GetDouble(Seventeen)
            MySoils(i).Coefv = BinaryResources.GetDouble(Seventeen)
            ' Kwu here, and Ks_Nails further down, take a copy of InterfaceFriction; Double is a
            ' value type, so a later edit to InterfaceFriction does not flow into them.
            MySoils(i).Kwu = MySoils(i).InterfaceFriction
            MySoils(i).NormalisedOcr = BinaryResources.GetDouble(Seventeen)
            ' Math.Sin takes radians, so the ratio of the AngleScale and 90 resource entries is
            ' what turns FrictionAngle into the sine's argument; altering either entry changes Ko
            ' for every layer in the loop.
            MySoils(i).KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(MySoils(i).FrictionAngle * BinaryResources.GetDouble(AngleScale) / BinaryResources.GetDouble(90))
            ' This overwrites the UseInVariation value that every per-layer block assigned, so for
            ' layers inside this loop's range only this assignment takes effect.
            MySoils(i).UseInVariation = CBool(BinaryResources.GetInt(0))
            MySoils(i).qNK = BinaryResources.GetDouble(96)
            MySoils(i).nSPT = BinaryResources.GetDouble(8)
            MySoils(i).qS = BinaryResources.GetDouble(3)
            MySoils(i).qC = BinaryResources.GetDouble(3)
            MySoils(i).MinK = BinaryResources.GetDouble(8)
            MySoils(i).MinSh = BinaryResources.GetDouble(8)
            MySoils(i).UseParatieResistance = CBool(BinaryResources.GetInt(1))
            ' ConstantVolumeFrictionAngle and FRpeak copy FrictionAngle by value, so they start
            ' equal to it but do not follow later edits.
            MySoils(i).ConstantVolumeFrictionAngle = MySoils(i).FrictionAngle
            MySoils(i).FRpeak = MySoils(i).FrictionAngle
            MySoils(i).SVeff = BinaryResources.GetDouble(3)
            MySoils(i).SVtot = BinaryResources.GetDouble(3)
            MySoils(i).PIindex = BinaryResources.GetDouble(3)
            MySoils(i).N60 = BinaryResources.GetDouble(3)
            MySoils(i).nHammer = BinaryResources.GetDouble(317)
            MySoils(i).PL = BinaryResources.GetDouble(3)
            MySoils(i).Ks_Nails = MySoils(i).InterfaceFriction
            MySoils(i).SimpleClayType = BinaryResources.GetInt(1)
            ' BondNails is Bond divided by a resource entry; a zero divisor in Double arithmetic
            ' yields infinity or NaN rather than throwing.
            MySoils(i).BondNails = MySoils(i).Bond / BinaryResources.GetDouble(83)
            MySoils(i).D10 = BinaryResources.GetDouble(3)
            MySoils(i).D30 = BinaryResources.GetDouble(3)
            MySoils(i).D60 = BinaryResources.GetDouble(3)
            MySoils(i).Cu = BinaryResources.GetDouble(Fifteen)
            MySoils(i).Ccc = BinaryResources.GetDouble(3)
            MySoils(i).eVoid = BinaryResources.GetDouble(3)
            MySoils(i).gSolids = BinaryResources.GetDouble(2869)
            MySoils(i).LLlimit = BinaryResources.GetDouble(3)
            MySoils(i).PLlimit = BinaryResources.GetDouble(3)
            MySoils(i).rF = BinaryResources.GetDouble(155)
            MySoils(i).eRF = BinaryResources.GetDouble(Fifteen)
            MySoils(i).RatioErock_Side = BinaryResources.GetDouble(1)
            MySoils(i).RatioResidualReduce = BinaryResources.GetDouble(97)
            MySoils(i).UseStrainSoftening = CBool(BinaryResources.GetInt(1))
            MySoils(i).ePeak = BinaryResources.GetDouble(83)
            MySoils(i).eResidual = BinaryResources.GetDouble(Fifteen)
        Next

        ' Builds one converter from the material table entry at a fixed resource index to the
        ' entry chosen by mcfg.UnitSystem minus another resource integer, so every default above
        ' is treated as being in the fixed entry's units; mcfg is only read here.
        Dim valueUnitConvertor As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(mcfg.UnitSystem - BinaryResources.GetInt(0)))

        ' This loop is bounded by MySoils.Count rather than by the resource entry, so it reaches
        ' every layer actually in the list. It comes last so the conversion sees all defaults and
        ' derived values, and the same converter is applied to each layer.
        For i = BinaryResources.GetInt(1) To MySoils.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ModifyUnits_Soil(MySoils(i), valueUnitConvertor, CBool(BinaryResources.GetInt(0)))
        Next

    End Sub

    ''' <summary>
    ''' Returns whatever SoilLayer2.Equals defines, which without an override is reference identity.
    ''' A Nothing first argument throws NullReferenceException, while a Nothing second argument is
    ''' passed on to Equals.
    ''' </summary>
    Public Function CompareSoils(ByVal first As SoilLayer2, ByVal second As SoilLayer2) As Boolean
        Return first.Equals(second)
    End Function

End Module
