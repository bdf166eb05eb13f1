''' <summary>
''' Builds and holds a catalog of wall-type presets, then uses them to configure wall designs and
''' classify them again. SetDefaultWallTypeClasses fills the shared WallTypeClasses array through
''' WallTypeClass.SetDefaultWallTypes, which creates one preset per slot and passes each one to
''' SetWallType to receive its entry's values. PassSettingsToWall copies a chosen preset onto a
''' WallDesign.Wall and derives beam, diaphragm, width and channel-offset values from it.
''' DetermineWallTypeClassInteger works in the other direction and picks a catalog index from a
''' wall's settings. Preset Describe text depends on UnitConversions.StageCount when the array is
''' filled, so that value has to be set before the catalog is built or rebuilt.
''' </summary>
Friend Module WallTypeCatalog

    ''' <summary>
    ''' Stays Nothing until SetDefaultWallTypeClasses runs. After that, each slot holds a preset
    ''' whose SectionIndex equals its array position.
    ''' </summary>
    Public WallTypeClasses() As WallTypeClass
    Public Sub SetDefaultWallTypeClasses()
        Dim catalog As New WallTypeClass
        ' The array is passed ByRef because SetDefaultWallTypes replaces it with ReDim, and only a
        ' ByRef argument lets that new array reach this module field. The catalog instance is used
        ' only as the object the call runs on.
        catalog.SetDefaultWallTypes(WallTypeClasses)
    End Sub

    ''' <summary>
    ''' A single preset of flags, integer codes and two dimensions for one wall kind. Presets are
    ''' created with constructor defaults, given their final values by SetWallType, and read by
    ''' PassSettingsToWall, ReturnInterfaceR and the BeamType tests.
    ''' </summary>
    Public Class WallTypeClass
        Public Const ChoiceZero As Integer = 0
        Public Const ChoiceOne As Integer = 1
        Public Const ChoiceTwo As Integer = 2
        Public Const ChoiceThree As Integer = 3
        Public Const ChoiceFour As Integer = 4
        Public Const ChoiceFive As Integer = 5
        Public Const ChoiceSix As Integer = 6
        ''' <summary>
        ''' SetWallType sets this text for each entry. For most entries the text depends on whether
        ''' UnitConversions.StageCount was zero when the preset was filled, so changing StageCount
        ''' later does not update presets that already exist.
        ''' </summary>
        Public Describe As String
        ''' <summary>
        ''' PassSettingsToWall copies this to wall.WallType, where it chooses the width rule.
        ''' DetermineWallTypeClassInteger then branches on the wall's copy.
        ''' </summary>
        Public WallType As Integer
        ''' <summary>
        ''' The constructor sets this to -1. The catalog entries use -1, 0, 1, 2, 3, 15, 16, 19 and
        ''' 20, and PassSettingsToWall copies the value to the wall unchanged.
        ''' </summary>
        Public PileType As Integer
        Public IsFlanged As Boolean
        Public HasStirrups As Boolean
        Public HasEndPlates As Boolean
        Public IsSlender As Boolean
        Public UseReinforcement As Boolean
        Public HasBottomPlate As Boolean
        Public HasTopPlate As Boolean
        Public IsRounded As Boolean
        Public UsePlainConcrete As Boolean
        ''' <summary>
        ''' PassSettingsToWall copies this to every wall diaphragm from index 1 upward. It also
        ''' tests for the values 0 or 3 when it adjusts web thickness for wall type 4.
        ''' </summary>
        Public DiaphragmType As Integer
        Public HasCover As Boolean
        ''' <summary>
        ''' PassSettingsToWall translates this code into wall.Beam.Type and wall.UseDoubleChannel.
        ''' IsSteelBeam and the other Is functions test it against 0, 2, 3, 15 and 16.
        ''' </summary>
        Public BeamType As Integer
        Public IsBraced As Boolean
        Public IsLocked As Boolean
        Public HasHaunch As Boolean
        Public HasWebStiffener As Boolean
        Public HasBearingPlate As Boolean
        ''' <summary>
        ''' PassSettingsToWall copies this to wall.FillWConcrete.
        ''' </summary>
        Public FillWithConcrete As Boolean
        ''' <summary>
        ''' SetDefaultWallTypes sets this to the preset's position in the array, so a preset taken
        ''' out of the array still knows which catalog entry it came from.
        ''' </summary>
        Public SectionIndex As Integer
        Public IsCustom As Boolean
        Public IsComposite As Boolean
        Public IsPrimary As Boolean
        Public HasSecondaryPileFlag As Boolean
        Public HasDoubleWeld As Boolean
        Public HasReinforcedSecondaryPile As Boolean
        Public IsCompact As Boolean
        ''' <summary>
        ''' ReturnInterfaceR returns this value whenever UseAlternateDimension is False, or when its
        ''' first argument does not exceed its second after rounding.
        ''' </summary>
        Public DefaultDimension As Double = 199
        Public AlternateDimension As Double = 155
        ''' <summary>
        ''' When this is False, ReturnInterfaceR returns DefaultDimension without comparing its
        ''' arguments. The field initializers give 199, 155 and True before the constructor body
        ''' runs.
        ''' </summary>
        Public UseAlternateDimension As Boolean = True
        ''' <summary>
        ''' ParamZero through ParamFortyEight take each value from 0 to 48 exactly once, though not
        ''' in declared order. That is the same set of indices that SetWallType and
        ''' GetTypeDescription handle.
        ''' </summary>
        Public Const ParamZero As Integer = 0
        Public Const ParamOne As Integer = 1
        Public Const ParamTwo As Integer = 2
        Public Const ParamThree As Integer = 3
        Public Const ParamFour As Integer = 4
        Public Const ParamFive As Integer = 5
        Public Const ParamSix As Integer = 6
        Public Const ParamSeven As Integer = 7
        Public Const ParamEight As Integer = 8
        Public Const ParamNine As Integer = 9
        Public Const ParamTen As Integer = 10
        Public Const ParamEleven As Integer = 11
        Public Const ParamTwelve As Integer = 12
        Public Const ParamThirteen As Integer = 13
        Public Const ParamFourteen As Integer = 14
        Public Const ParamFifteen As Integer = 15
        Public Const ParamSixteen As Integer = 16
        Public Const ParamSeventeen As Integer = 17
        Public Const ParamEighteen As Integer = 18
        Public Const ParamNineteen As Integer = 19
        Public Const ParamTwenty As Integer = 20
        Public Const ParamTwentyOne As Integer = 21
        Public Const ParamTwentyTwo As Integer = 22
        Public Const ParamTwentyThree As Integer = 23
        Public Const ParamTwentyFour As Integer = 24
        Public Const ParamFortySeven As Integer = 47
        Public Const ParamTwentyFive As Integer = 25
        Public Const ParamTwentySix As Integer = 26
        Public Const ParamTwentySeven As Integer = 27
        Public Const ParamTwentyEight As Integer = 28
        Public Const ParamFortySix As Integer = 46
        Public Const ParamTwentyNine As Integer = 29
        Public Const ParamThirty As Integer = 30
        Public Const ParamThirtyOne As Integer = 31
        Public Const ParamThirtyTwo As Integer = 32
        Public Const ParamThirtyThree As Integer = 33
        Public Const ParamThirtyFour As Integer = 34
        Public Const ParamThirtyFive As Integer = 35
        Public Const ParamThirtySix As Integer = 36
        Public Const ParamThirtySeven As Integer = 37
        Public Const ParamThirtyEight As Integer = 38
        Public Const ParamThirtyNine As Integer = 39
        Public Const ParamForty As Integer = 40
        Public Const ParamFortyOne As Integer = 41
        Public Const ParamFortyTwo As Integer = 42
        Public Const ParamFortyThree As Integer = 43
        Public Const ParamFortyFour As Integer = 44
        Public Const ParamFortyFive As Integer = 45
        Public Const ParamFortyEight As Integer = 48
        ''' <summary>
        ''' OptionZero through OptionSix cover 0 to 6 once each, declared out of numeric order.
        ''' </summary>
        Public Const OptionZero As Integer = 0
        Public Const OptionOne As Integer = 1
        Public Const OptionTwo As Integer = 2
        Public Const OptionSix As Integer = 6
        Public Const OptionFour As Integer = 4
        Public Const OptionFive As Integer = 5
        Public Const OptionThree As Integer = 3
        ''' <summary>
        ''' Sets the base values that SetWallType starts from. Fields that are not assigned here,
        ''' such as HasBottomPlate, HasTopPlate, HasDoubleWeld, IsCompact, HasSecondaryPileFlag,
        ''' IsLocked and HasReinforcedSecondaryPile, start as False by language default.
        ''' </summary>
        Public Sub New()
            IsCustom = True
            Me.SectionIndex = 0
            Describe = ""
            WallType = 0
            ' A PileType of -1 keeps a fresh preset apart from the entries that carry a real pile
            ' code. Entries 7, 45 and 25 also end with -1.
            PileType = -1
            IsFlanged = True
            HasStirrups = True
            HasEndPlates = True
            UseReinforcement = True
            IsSlender = False
            IsRounded = True
            UsePlainConcrete = True
            ' Most catalog entries keep DiaphragmType 15. Entries 40, 20, 47 and 42 use 1, entry
            ' 29 uses 0, and entry 30 uses 3.
            DiaphragmType = 15
            IsBraced = False
            HasCover = True
            BeamType = 1
            HasHaunch = True
            HasBearingPlate = True
            FillWithConcrete = True
            HasWebStiffener = True
            IsCustom = True
            IsComposite = False
            IsPrimary = False
        End Sub

        ''' <summary>
        ''' Allocates the catalog and fills it in index order. Each slot gets a new preset built by
        ''' the constructor, then tagged with its index, then overwritten by SetWallType. A slot
        ''' that no case handles keeps the constructor values.
        ''' </summary>
        Public Sub SetDefaultWallTypes(ByRef classes() As WallTypeClass)
            ' The size comes from a BinaryResources lookup, and ReDim throws away any presets the
            ' array held before. An index above 48 matches no case in SetWallType, so such a slot
            ' holds only constructor defaults.
            ReDim classes(BinaryResources.GetInt(262) - 1)
            ' The start, the step and the dimension passed to GetUpperBound all come from
            ' BinaryResources lookups. The loop therefore visits only the slots those values
            ' select, and any slot it skips stays Nothing.
            For index As Integer = BinaryResources.GetInt(1) To classes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' A new instance is needed for each slot because every field is a per-instance
                ' value and SetWallType overwrites only some of them.
                classes(index) = New WallTypeClass
                classes(index).SectionIndex = index
                ' The preset is both the object the call runs on and the target, so SetWallType's
                ' writes land in the same object that is stored in the array.
                classes(index).SetWallType(classes(index), index)
                ' The index is set again after the call so the slot stays tagged with its position
                ' whatever SetWallType assigns.
                classes(index).SectionIndex = index
            Next
        End Sub

        ''' <summary>
        ''' Overwrites fields of target with the values for catalog entry index. Every value from 0
        ''' to 48 has a case. Within a case only the last assignment to a field counts, and fields a
        ''' case does not assign keep whatever target already held, which on a fresh preset are the
        ''' constructor values.
        ''' </summary>
        Public Sub SetWallType(ByRef target As WallTypeClass, ByRef index As Integer)
            ' Case labels are not in numeric order, so a variant sits next to its base entry. A
            ' variant usually differs only in DiaphragmType, BeamType or a few flags.
            Select Case index
                ' Base entry: WallType 1, PileType 1, unflanged and slender, with both dimensions
                ' 155, so ReturnInterfaceR returns 155 whichever argument is larger. IsPrimary
                ' ends True. BeamType 1 makes PassSettingsToWall set Beam.Type 1 with a double
                ' channel.
                Case 0
                    ' Both branches set the text. Which branch runs depends on StageCount at fill
                    ' time, and the same test repeats in most cases below.
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.BeamType = 1
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Identical to entry 0 except that DiaphragmType is 1, so every wall diaphragm
                ' from index 1 receives type 1 in PassSettingsToWall.
                Case 40
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 1
                    target.IsBraced = True
                    target.HasCover = True
                    target.BeamType = 1
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 1 with PileType 0 and BeamType 0, and flanged, reinforced and rounded.
                ' UseAlternateDimension is False, so ReturnInterfaceR returns DefaultDimension 199
                ' without comparing. BeamType 0 makes IsSteelBeam return False and leaves
                ' wall.Beam.Type unchanged in PassSettingsToWall.
                Case 1
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 0
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = False
                ' Same as entry 1 except BeamType 16. That code makes IsHSSsteelBeam return False
                ' and leaves wall.Beam.Type unchanged, while UseDoubleChannel stays True.
                ' ReturnInterfaceR still returns 199.
                Case 36
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 0
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 16
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = False
                ' Like entry 1 but with PileType 3 and BeamType 3. BeamType 3 maps to Beam.Type 2
                ' with a double channel and makes IsSteelPipe return False. DefaultDimension 199
                ' is always returned because the alternate is switched off.
                Case 2
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 3
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = False
                ' PileType 2 with BeamType 3, and without flanges, end plates, haunch, bearing
                ' plate or concrete fill. FillWithConcrete False reaches the wall as FillWConcrete
                ' False. Both dimensions are 155.
                Case 3
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 2
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = False
                    target.HasBearingPlate = False
                    target.FillWithConcrete = False
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 15. BeamType is assigned 2 and then 15, so it ends as 15. With 15,
                ' IsSteelBeam, IsSteelChannel and IsDoubleSteelChannel all return False, and
                ' PassSettingsToWall leaves Beam.Type unchanged.
                Case 4
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 15
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.BeamType = 15
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 16 with BeamType 2, which maps to Beam.Type 0 with a double channel and
                ' makes IsSteelChannel return False. The other values match entry 4.
                Case 5
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 1
                    target.PileType = 16
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 19, slender, unrounded and without plain concrete. HasBottomPlate is
                ' first set False and later True, so it ends True. BeamType is not assigned and
                ' keeps its prior value, 1 on a fresh preset.
                Case 6
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.HasBottomPlate = False
                    target.WallType = 1
                    target.PileType = 19
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.IsRounded = False
                    target.UsePlainConcrete = False
                    target.HasEndPlates = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 0 and PileType -1 repeat the constructor values, while IsBraced False
                ' and IsComposite True set this entry apart. IsPrimary is set True and then False,
                ' ending False. Both dimensions are 199, so ReturnInterfaceR gives 199.
                Case 7
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 0
                    target.PileType = -1
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' Entry 7 with WallType 42 and IsSlender True. IsCompact is assigned False twice,
                ' with the same result, and ReturnInterfaceR returns 199.
                Case 45
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ""
                    Else
                        target.Describe = ""
                    End If
                    target.WallType = 42
                    target.PileType = -1
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCompact = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' First of the WallType 3 group: PileType 1, unflanged and slender, composite,
                ' with IsPrimary ending False. The two Describe strings differ, so StageCount
                ' decides which one is shown. BeamType is not assigned.
                Case 8
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< -->"
                    Else
                        target.Describe = "MSE   +"
                    End If
                    target.WallType = 3
                    target.PileType = 1
                    target.HasBottomPlate = True
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.HasEndPlates = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Same as entry 8 except for the non-zero-StageCount text and an explicit
                ' HasReinforcedSecondaryPile False. That flag is the one PassSettingsToWall copies
                ' into wall.HasReinforcedSecondaryPile.
                Case 34
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< -->"
                    Else
                        target.Describe = "MSE    "
                    End If
                    target.WallType = 3
                    target.PileType = 1
                    target.HasBottomPlate = True
                    target.HasReinforcedSecondaryPile = False
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.HasEndPlates = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 3 with PileType 0 and BeamType 0, reinforced and rounded, without end
                ' plates or web stiffener. IsSteelBeam returns False for this entry, and
                ' PassSettingsToWall leaves Beam.Type unchanged.
                Case 9
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< SMW"
                    Else
                        target.Describe = "SMW <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 9 with BeamType 16, so IsHSSsteelBeam returns False and the wall's
                ' Beam.Type is not changed. The texts and the other fields match entry 9.
                Case 37
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< SMW"
                    Else
                        target.Describe = "SMW <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 16
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 9 with UseReinforcement False and HasReinforcedSecondaryPile explicitly
                ' False. A wall with WallType 0, 2 or 3 and no reinforcement keeps its width in
                ' PassSettingsToWall.
                Case 35
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< SMW"
                    Else
                        target.Describe = "SMW <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 0
                    target.HasReinforcedSecondaryPile = False
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = False
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 3 with PileType 2 and BeamType 3, which maps to Beam.Type 2 with a
                ' double channel. It has no haunch or bearing plate, unlike entry 3 keeps
                ' FillWithConcrete True, and is composite.
                Case 10
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< SMW HD"
                    Else
                        target.Describe = " SMW HD<>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 2
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = False
                    target.HasBearingPlate = False
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 19 in the WallType 3 group. HasBottomPlate and HasTopPlate are each set
                ' False and later True, so both end True. It is slender and uses no plain
                ' concrete.
                Case 11
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< "
                    Else
                        target.Describe = " <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = False
                    target.PileType = 19
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.HasTopPlate = False
                    target.IsRounded = False
                    target.UsePlainConcrete = False
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 15. BeamType is set to 2 and then 15, ending as 15, so every BeamType
                ' test except IsSteelPipe and IsHSSsteelBeam returns False.
                Case 12
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< "
                    Else
                        target.Describe = "  <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 15
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.BeamType = 15
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' PileType 16 with BeamType 2, which maps to Beam.Type 0 with a double channel in
                ' PassSettingsToWall. Otherwise it matches entry 12.
                Case 13
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">< "
                    Else
                        target.Describe = "  <>"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 16
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = False
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' First of the WallType 2 group, with the PileType 1 settings of entry 0 except
                ' IsComposite False and IsPrimary True, each assigned once. BeamType is not
                ' assigned and keeps 1 on a fresh preset.
                Case 14
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<<"
                    Else
                        target.Describe = ">>"
                    End If
                    target.WallType = 2
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 2 with PileType 0 and BeamType 0. Both branches assign identical text,
                ' so StageCount has no visible effect for this entry.
                Case 15
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< >"
                    Else
                        target.Describe = "< >"
                    End If
                    target.WallType = 2
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 15 with BeamType 16. It has the same identical texts, and IsHSSsteelBeam
                ' returns False.
                Case 38
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< >"
                    Else
                        target.Describe = "< >"
                    End If
                    target.WallType = 2
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 16
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 2 with PileType 2 and BeamType 3. It has no haunch, bearing plate or
                ' web stiffener, but keeps concrete fill. Beam.Type becomes 2 with a double
                ' channel.
                Case 16
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< > HD"
                    Else
                        target.Describe = " < > HD"
                    End If
                    target.WallType = 2
                    target.PileType = 2
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = False
                    target.HasBearingPlate = False
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 2 with PileType 15. BeamType is set to 2 and then 15, so it ends as 15
                ' and PassSettingsToWall does not change Beam.Type.
                Case 17
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< >"
                    Else
                        target.Describe = "< >"
                    End If
                    target.WallType = 2
                    target.PileType = 15
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.BeamType = 15
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 2 with PileType 19. HasBottomPlate ends True after first being set
                ' False. It is slender and uses no plain concrete, and both texts are identical.
                Case 18
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "  "
                    Else
                        target.Describe = "  "
                    End If
                    target.HasBottomPlate = False
                    target.WallType = 2
                    target.PileType = 19
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = False
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 2 with PileType 16 and BeamType 2, which maps to Beam.Type 0 with a
                ' double channel. Both texts are identical.
                Case 19
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = " > <"
                    Else
                        target.Describe = " > <"
                    End If
                    target.WallType = 2
                    target.PileType = 16
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' First of the WallType 15 group: PileType 1, composite, with DiaphragmType 1.
                ' Every wall diaphragm from index 1 receives type 1, and BeamType is not assigned.
                Case 20
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<->"
                    Else
                        target.Describe = "--<>--"
                    End If
                    target.WallType = 15
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 1
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 20 with DiaphragmType 0. A DiaphragmType of 0 or 3 is the case
                ' PassSettingsToWall treats separately when it limits web thickness for wall type
                ' 4.
                Case 29
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<>d"
                    Else
                        target.Describe = "<>d"
                    End If
                    target.WallType = 15
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 0
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 20 with DiaphragmType 3. Like 0, this value sends the wall type 4 branch
                ' of PassSettingsToWall to the half-flange web limit.
                Case 30
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<--->"
                    Else
                        target.Describe = "< d >"
                    End If
                    target.WallType = 15
                    target.PileType = 1
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 3
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 16 with PileType 0 and BeamType 0, composite and primary. The
                ' non-zero-StageCount text differs only by a trailing space.
                Case 21
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "< >"
                    Else
                        target.Describe = "< > "
                    End If
                    target.WallType = 16
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 16 with PileType 2 and BeamType 3. It has no haunch, bearing plate,
                ' concrete fill or web stiffener and is not composite. FillWithConcrete False
                ' reaches the wall as FillWConcrete False.
                Case 22
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = " <>"
                    Else
                        target.Describe = " H<>"
                    End If
                    target.WallType = 16
                    target.PileType = 2
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = False
                    target.HasBearingPlate = False
                    target.FillWithConcrete = False
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 16 with PileType 15 and BeamType 15, so PassSettingsToWall keeps the
                ' wall's Beam.Type and UseDoubleChannel stays True.
                Case 23
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = ">-SMW"
                    Else
                        target.Describe = "SMW  <>"
                    End If
                    target.WallType = 16
                    target.PileType = 15
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 15
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 23 with DiaphragmType 1 and BeamType 17. PassSettingsToWall has no case
                ' for 17, so Beam.Type is left as it was, and IsSteelBeam returns True.
                Case 47
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "HD-SMW"
                    Else
                        target.Describe = "  SMW <>"
                    End If
                    target.WallType = 16
                    target.PileType = 15
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 1
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 17
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 16 with PileType 16 and BeamType 2, which maps to Beam.Type 0 with a
                ' double channel.
                Case 24
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> HD-SMW"
                    Else
                        target.Describe = "  SMW HD<"
                    End If
                    target.WallType = 16
                    target.PileType = 16
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 2
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 17 with PileType -1, flanged and slender. Both dimensions are 199, so
                ' ReturnInterfaceR always yields 199. BeamType is not assigned.
                Case 25
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "MIP  "
                    Else
                        target.Describe = "MIP"
                    End If
                    target.WallType = 17
                    target.PileType = -1
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasBottomPlate = True
                    target.HasDoubleWeld = True
                    target.HasTopPlate = True
                    target.IsCompact = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' First of the WallType 18 group: PileType 0, BeamType 0, unbraced, with
                ' HasSecondaryPileFlag False. HasBottomPlate, HasDoubleWeld, HasTopPlate and
                ' IsCompact are not assigned, so a fresh preset keeps them False.
                Case 26
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> <"
                    Else
                        target.Describe = "< >"
                    End If
                    target.WallType = 18
                    target.PileType = 0
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' Entry 26 with BeamType set to 0 and then 17, ending as 17. PassSettingsToWall
                ' therefore leaves Beam.Type unchanged, and IsSteelBeam returns True.
                Case 27
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> <"
                    Else
                        target.Describe = "< > "
                    End If
                    target.WallType = 18
                    target.PileType = 0
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = False
                    target.BeamType = 0
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 17
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' WallType 18 with PileType 15 and BeamType 3, which maps to Beam.Type 2 with a
                ' double channel. The plate, weld and compact flags keep their prior values, as in
                ' entry 26.
                Case 28
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> <"
                    Else
                        target.Describe = "<    >"
                    End If
                    target.WallType = 18
                    target.PileType = 15
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' WallType 18 with PileType 2. It has no flanges, stirrups, reinforcement or
                ' rounding. BeamType 3 maps to Beam.Type 2, and both dimensions are 199.
                Case 46
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> <"
                    Else
                        target.Describe = " H > <"
                    End If
                    target.WallType = 18
                    target.PileType = 2
                    target.IsFlanged = False
                    target.HasStirrups = False
                    target.UseReinforcement = False
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = False
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = False
                    target.BeamType = 3
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' WallType 19 with PileType 15 and BeamType 3, flanged, braced and covered, with
                ' HasDoubleWeld False. HasBottomPlate, HasTopPlate and IsCompact are not assigned,
                ' and both dimensions are 199.
                Case 31
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<->"
                    Else
                        target.Describe = "< >"
                    End If
                    target.WallType = 19
                    target.PileType = 15
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.BeamType = 3
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasDoubleWeld = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' Same fields as entry 31. Only the non-zero-StageCount text differs.
                Case 32
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<->"
                    Else
                        target.Describe = "< H> "
                    End If
                    target.WallType = 19
                    target.PileType = 15
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.BeamType = 3
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.HasSecondaryPileFlag = True
                    target.HasDoubleWeld = False
                    target.AlternateDimension = 199
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' The Describe text here does not depend on StageCount. The entry has WallType 1
                ' and PileType 20, with HasTopPlate False. HasSecondaryPileFlag, HasBottomPlate
                ' and HasDoubleWeld are not assigned and keep their prior values.
                Case 33
                    target.Describe = " <>S"
                    target.WallType = 1
                    target.PileType = 20
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasTopPlate = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 21 with PileType 20. It uses fixed text, is slender, composite and
                ' primary, and has HasTopPlate False.
                Case 39
                    target.Describe = " H    <>V"
                    target.WallType = 21
                    target.PileType = 20
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasTopPlate = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 21 with PileType 1. Unlike entry 39 it is not slender and has
                ' HasTopPlate True. The text is fixed.
                Case 48
                    target.Describe = "   X <>"
                    target.WallType = 21
                    target.PileType = 1
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasTopPlate = True
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 22 with PileType 1. This is the only entry that assigns IsLocked,
                ' setting it False. It is unbraced and slender, with fixed text.
                Case 41
                    target.Describe = " H  <>X"
                    target.WallType = 22
                    target.PileType = 1
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasTopPlate = True
                    target.IsLocked = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = False
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = True
                    target.IsPrimary = True
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' Entry 33 with DiaphragmType 1. The text is fixed and the same as entry 33's.
                Case 42
                    target.Describe = " <>S"
                    target.WallType = 1
                    target.PileType = 20
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = True
                    target.HasTopPlate = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 1
                    target.IsBraced = True
                    target.HasCover = True
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
                ' WallType 1 with PileType 15 and BeamType 17. DefaultDimension is 199 and
                ' AlternateDimension is 155 with the alternate switched on. ReturnInterfaceR(2.0,
                ' 1.5, 1) therefore returns 155, and ReturnInterfaceR(1.5, 2.0, 1) returns 199.
                Case 43
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "> <"
                    Else
                        target.Describe = " H > <"
                    End If
                    target.WallType = 1
                    target.PileType = 15
                    target.IsFlanged = True
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = True
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = True
                    target.BeamType = 17
                    target.IsCustom = True
                    target.IsComposite = False
                    target.IsPrimary = False
                    target.AlternateDimension = 155
                    target.DefaultDimension = 199
                    target.UseAlternateDimension = True
                ' WallType 3 with PileType 0 and BeamType 17, without web stiffener or end plates.
                ' IsPrimary, HasSecondaryPileFlag, HasDoubleWeld, HasTopPlate and IsCompact are
                ' not assigned, so a fresh preset keeps False for IsPrimary and the rest.
                Case 44
                    If UnitConversions.StageCount = 0 Then
                        target.Describe = "<>d"
                    Else
                        target.Describe = "<>d"
                    End If
                    target.WallType = 3
                    target.HasBottomPlate = True
                    target.PileType = 0
                    target.IsFlanged = False
                    target.HasStirrups = True
                    target.UseReinforcement = True
                    target.IsSlender = False
                    target.HasEndPlates = False
                    target.IsRounded = True
                    target.UsePlainConcrete = True
                    target.DiaphragmType = 15
                    target.IsBraced = True
                    target.HasCover = False
                    target.BeamType = 17
                    target.HasHaunch = True
                    target.HasBearingPlate = True
                    target.FillWithConcrete = True
                    target.HasWebStiffener = False
                    target.IsCustom = True
                    target.IsComposite = True
                    target.AlternateDimension = 155
                    target.DefaultDimension = 155
                    target.UseAlternateDimension = True
            End Select
        End Sub


        ''' <summary>
        ''' Pushes this preset onto wall. It copies type codes and flags, translates BeamType,
        ''' stamps DiaphragmType on the diaphragms, recomputes width for some wall types and limits
        ''' the channel offset. The width and web steps read wall.Diaphragm(1), so those paths need
        ''' the diaphragm array to reach index 1.
        ''' </summary>
        Public Sub PassSettingsToWall(ByRef wall As WallDesign.Wall, ByRef info As ProjectInfoHelper.ProjectInfo2)
            wall.WallType = WallType
            wall.PileType = PileType
            wall.UseReinforcement = Me.UseReinforcement
            wall.UsePlainConcrete = Me.UsePlainConcrete
            ' Only the presets that explicitly clear this flag (entries 34 and 35) are sure to
            ' pass False. Other presets pass whatever their object holds.
            wall.HasReinforcedSecondaryPile = Me.HasReinforcedSecondaryPile

            ' Set to True before the translation so that BeamType values with no case, such as 0,
            ' 15, 16 and 17, still leave a definite True.
            wall.UseDoubleChannel = True

            ' Translates catalog beam codes to wall codes: 1 gives 1, 3 and 4 give 2, 2 gives 0, 5
            ' gives 3, and 6 gives 1. Codes 4 and 6 clear UseDoubleChannel. Any other code leaves
            ' wall.Beam.Type as it was.
            Select Case Me.BeamType
                Case 1
                    wall.Beam.Type = 1
                    wall.UseDoubleChannel = True
                ' Catalog entries 2, 3, 10, 16, 22, 28, 46, 31 and 32 carry BeamType 3 and reach
                ' this branch.
                Case 3
                    wall.Beam.Type = 2
                    wall.UseDoubleChannel = True

                    wall.Beam.Type = 2
                Case 4
                    wall.Beam.Type = 2
                    wall.UseDoubleChannel = False
                    wall.Beam.Type = 2
                ' Catalog BeamType 2 becomes wall Beam.Type 0. This is the code
                ' DetermineWallTypeClassInteger later compares against, so the two numbering
                ' schemes must not be mixed.
                Case 2
                    wall.Beam.Type = 0
                    wall.UseDoubleChannel = True
                Case 5
                    wall.Beam.Type = 3
                    wall.UseDoubleChannel = True
                    wall.Beam.Type = 3
                Case 6
                    wall.Beam.Type = 1
                    wall.UseDoubleChannel = False
                ' Code 0 does nothing here, so Beam.Type keeps whatever the wall had and only the
                ' earlier UseDoubleChannel True applies.
                Case 0
            End Select

            wall.FillWConcrete = FillWithConcrete

            ' Skips the loop when the wall has no diaphragm array. Index 0 is never written,
            ' because the loop starts at 1.
            If wall.Diaphragm Is Nothing = False Then
                For j As Integer = 1 To wall.Diaphragm.GetUpperBound(0)
                    wall.Diaphragm(j).Type = DiaphragmType
                Next
            End If

            ' The branch uses the WallType just copied from the preset, so it follows this
            ' preset's code and not the wall's previous one.
            Select Case wall.WallType
                Case 0, 2, 3
                    If wall.UseReinforcement = True Then
                        ' Width equals diaphragm 1 height times the project span, rounded to three
                        ' decimals. For example, height 0.3333 and span 3 give 0.9999, which
                        ' rounds to 1.0. Unreinforced walls of these types keep their existing
                        ' width.
                        wall.Width = Math.Round(wall.Diaphragm(1).Height * info.Span, 3)
                    End If
                ' Wall type 4 always recomputes width and then limits web thickness according to
                ' DiaphragmType before section properties are updated with the new width.
                Case 4
                    wall.Width = Math.Round(wall.Diaphragm(1).Height * info.Span, 3)
                    If DiaphragmType = 0 Or DiaphragmType = 3 Then
                        ' For DiaphragmType 0 or 3, the web is capped at half the flange width.
                        ' With flange 0.4 and web 0.3 the web becomes min(0.2, 0.3) = 0.2, while a
                        ' web of 0.15 stays 0.15.
                        wall.Diaphragm(1).WebThickness = Math.Min(wall.Diaphragm(1).FlangeWidth * 1 / 2, wall.Diaphragm(1).WebThickness)
                        wall.Diaphragm(1).Update_Section_PropertiesWall(wall.Width, wall.S, False, info)
                    Else
                        ' For any other DiaphragmType the web is set equal to the flange width.
                        ' Section properties are then recomputed, so they must follow the
                        ' thickness change.
                        wall.Diaphragm(1).WebThickness = wall.Diaphragm(1).FlangeWidth
                        wall.Diaphragm(1).Update_Section_PropertiesWall(wall.Width, wall.S, False, info)
                    End If
                ' Wall types 5 to 8, and any type with no case, keep their width and diaphragm
                ' geometry as they were.
                Case 5
                Case 6
                Case 7
                Case 8
            End Select

            ' The offset limit is S times the project scale. With S 0.2 and scale 10 the limit is
            ' 2, so an offset of 2.5 is reset while an offset of 2 is kept.
            If wall.ChannelOffset > wall.S * info.Scale Then
                ' The reset value is five-eighths of the first slot's Dfix, rounded to the
                ' project's ah digits. For example, a Dfix of 0.8 gives 0.5.
                wall.ChannelOffset = Math.Round(CountryLookup.Project3D.Slots(1).Dfix * 5 / 8, CountryLookup.Project3D.GeneralInfo.ah)
            End If
        End Sub

        ''' <summary>
        ''' Picks a catalog index that matches a wall's current settings, walking wall type, then
        ''' reinforcement, plain concrete, beam type and double-channel choice. The indices come
        ''' from BinaryResources lookups. Wall types with no case, and case 7, fall through to 0.
        ''' </summary>
        Public Function DetermineWallTypeClassInteger(ByRef wall As WallDesign.Wall) As Integer
            Select Case wall.WallType
                ' For wall type 0, a reinforced wall is decided by UsePlainConcrete alone. An
                ' unreinforced wall is decided by its Beam.Type, then by concrete fill or by the
                ' double-channel flag.
                Case 0
                    If wall.UseReinforcement = True Then
                        If wall.UsePlainConcrete = False Then
                            Return BinaryResources.GetInt(1)
                        Else
                            Return BinaryResources.GetInt(17)
                        End If
                    Else
                        ' This compares the wall's Beam.Type code after PassSettingsToWall has
                        ' translated it, so it uses wall numbering and not the preset's BeamType.
                        If wall.Beam.Type = BinaryResources.GetInt(0) Then
                            If wall.FillWConcrete Then
                                Return BinaryResources.GetInt(2)
                            Else
                                Return BinaryResources.GetInt(3)
                            End If
                        Else
                            ' Only this beam code goes on to test UseDoubleChannel. Every other
                            ' unmatched beam code returns the lookup at position 0.
                            If wall.Beam.Type = BinaryResources.GetInt(2) Then
                                If wall.UseDoubleChannel = False Then
                                    Return BinaryResources.GetInt(16)
                                Else
                                    Return BinaryResources.GetInt(15)
                                End If
                            Else
                                Return BinaryResources.GetInt(0)
                            End If
                        End If
                    End If
                ' Wall type 1 always maps to a single index, whatever the reinforcement or beam
                ' settings.
                Case 1
                    Return BinaryResources.GetInt(18)
                ' Wall type 2 follows the same tree as type 0, except that an unreinforced wall
                ' with the first beam code does not look at concrete fill.
                Case 2
                    If wall.UseReinforcement = True Then
                        If wall.UsePlainConcrete = False Then
                            Return BinaryResources.GetInt(19)
                        Else
                            Return BinaryResources.GetInt(22)
                        End If
                    Else
                        If wall.Beam.Type = BinaryResources.GetInt(0) Then
                            Return BinaryResources.GetInt(21)
                        Else
                            If wall.Beam.Type = BinaryResources.GetInt(2) Then
                                If wall.UseDoubleChannel = True Then
                                    Return BinaryResources.GetInt(23)
                                Else
                                    Return BinaryResources.GetInt(24)
                                End If
                            Else
                                Return BinaryResources.GetInt(20)
                            End If
                        End If
                    End If
                ' Wall type 3 follows the same tree as type 2, with its own set of lookup
                ' positions.
                Case 3
                    If wall.UseReinforcement = True Then
                        If wall.UsePlainConcrete = False Then
                            Return BinaryResources.GetInt(25)
                        Else
                            Return BinaryResources.GetInt(14)
                        End If
                    Else
                        If wall.Beam.Type = BinaryResources.GetInt(0) Then
                            Return BinaryResources.GetInt(27)
                        Else
                            If wall.Beam.Type = BinaryResources.GetInt(2) Then
                                If wall.UseDoubleChannel = True Then
                                    Return BinaryResources.GetInt(28)
                                Else
                                    Return BinaryResources.GetInt(66)
                                End If
                            Else
                                Return BinaryResources.GetInt(26)
                            End If
                        End If
                    End If
                ' Wall types 4 and 6 each map to one fixed lookup, with no further tests.
                Case 4
                    Return BinaryResources.GetInt(42)
                ' Wall type 5 tests only the beam code and double-channel flag. Reinforcement and
                ' plain-concrete settings are ignored.
                Case 5
                    If wall.Beam.Type = BinaryResources.GetInt(0) Then
                        Return BinaryResources.GetInt(68)
                    Else
                        If wall.Beam.Type = BinaryResources.GetInt(2) Then
                            If wall.UseDoubleChannel = True Then
                                Return BinaryResources.GetInt(69)
                            Else
                                Return BinaryResources.GetInt(70)
                            End If
                        Else
                            Return BinaryResources.GetInt(67)
                        End If
                    End If
                Case 6
                    Return BinaryResources.GetInt(71)
                ' Case 7 returns nothing inside the Select and so reaches the final Return 0, as
                ' any wall type with no case does.
                Case 7
            End Select
            ' A result of 0 comes both from this fallback and from any branch whose lookup yields
            ' 0, so a caller cannot tell the two apart.
            Return 0
        End Function

        ''' <summary>
        ''' Returns False only for BeamType 0 or 15 and True for every other code, including the
        ''' constructor default 1.
        ''' </summary>
        Public Function IsSteelBeam() As Boolean
            If Me.BeamType = 0 Or Me.BeamType = 15 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Returns False only when BeamType is 3, the code PassSettingsToWall maps to wall
        ''' Beam.Type 2.
        ''' </summary>
        Public Function IsSteelPipe() As Boolean
            If Me.BeamType = 3 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Returns False for BeamType 2 or 15 and True for all other codes.
        ''' </summary>
        Public Function IsSteelChannel() As Boolean
            If Me.BeamType = 2 Or Me.BeamType = 15 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Returns False only for BeamType 15, which entries 4, 12, 17 and 23 end with.
        ''' </summary>
        Public Function IsDoubleSteelChannel() As Boolean
            If Me.BeamType = 15 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Returns False only for BeamType 16, which entries 36, 37 and 38 carry.
        ''' </summary>
        Public Function IsHSSsteelBeam() As Boolean
            If Me.BeamType = 16 Then Return False Else Return True
        End Function

        ''' <summary>
        ''' Chooses between the preset's two dimensions. When the alternate is switched off it
        ''' returns DefaultDimension. Otherwise it returns AlternateDimension only if first is
        ''' strictly greater than second after both are rounded to digits places.
        ''' </summary>
        Public Function ReturnInterfaceR(ByRef first As Double,
                                     ByRef second As Double, ByRef digits As Integer) As Double
            ' Entries 1, 36 and 2 take this early return and always produce 199.
            If Me.UseAlternateDimension = False Then Return DefaultDimension
            ' Both values are rounded before the comparison, so a difference smaller than the
            ' precision counts as equal. With digits 2, 1.234 against 1.231 gives 1.23 against
            ' 1.23, which is not greater, so DefaultDimension is returned. Ties are rounded with
            ' .NET's default to-even rule.
            If System.Math.Round(first, digits) > Math.Round(second, digits) Then
                Return Me.AlternateDimension
            Else
                Return Me.DefaultDimension
            End If
        End Function

        ''' <summary>
        ''' Shared lookup of a fixed label for each type index from 0 to 48. Unlike Describe it does
        ''' not depend on StageCount, and its label for an index can differ from that entry's
        ''' Describe text. Any index outside the listed cases returns an empty string.
        ''' </summary>
        Public Shared Function GetTypeDescription(ByVal typeIndex As Integer) As String
            ' Case 47 sits between 24 and 25, and case 46 sits between 28 and 29, matching the
            ' order used in SetWallType and the Param constants.
            Select Case typeIndex
                Case 0
                    Return ""
                Case 1
                    Return ">< <>"
                Case 2
                    Return " "
                Case 3
                    Return ">>"
                Case 4
                    Return "<>"
                Case 5
                    Return ">(-)< RRS"
                Case 6
                    Return "<+> RRS"
                Case 7
                    Return """<"" 2UPN 160 RRS"
                Case 8
                    Return "< > "
                Case 9
                    Return " HD<>"
                Case 10
                    Return "<> "
                Case 11
                    Return " "
                Case 12
                    Return "<--->Beam"
                Case 13
                    Return "Reinforced Concrete"
                Case 14
                    Return "2-IPE 270 +  "
                Case 15
                    Return ">> "
                Case 16
                    Return "Gabion"
                Case 17
                    Return "d"
                Case 18
                    Return "1- "
                Case 19
                    Return "Cladding (Pile <-> <>)"
                Case 20
                    Return "1- "
                Case 21
                    Return "Trench Support"
                Case 22
                    Return "Elevated Level"
                Case 23
                    Return "Modified Reinforced Concrete"
                Case 24
                    Return "Trench with Block-Buster+Tie-Back"
                Case 47
                    Return "Anchored Diaphragm"
                Case 25
                    Return "Slide Retainer"
                Case 26
                    Return "Single Pile <--> Retaining Wall"
                Case 27
                    Return "Single Reinforced Concrete Beam"
                Case 28
                    Return " --> <-- Single Row Concrete Bored Pile"
                Case 46
                    Return " Contiguous Pile Wall "
                Case 29
                    Return "Double Pile  <=> Retaining Wall"
                Case 30
                    Return "Double Row Peano rc Bored Piles"
                Case 31
                    Return "Hidden Double Pile Wall <-> +     "
                Case 32
                    Return "Hidden Reinforced Double Pile Wall <-> +     "
                Case 33
                    Return "Hidden Double Pile Wall <-> ()"
                Case 34
                    Return "Hidden Double Pile Wall <-> +     "
                Case 35
                    Return "Hidden Single Pile Wall <-> +     "
                Case 36
                    Return "Cladding Double Steel Channel (>< <>)"
                Case 37
                    Return "Hidden Single Pile Wall <-> +     "
                Case 38
                    Return " Block-buster with Vertical Dividers"
                Case 39
                    Return "(< () ) with Reinforced Pile and Secant "
                Case 40
                    Return "Linear Diaphragm <-  () ->"
                Case 41
                    Return "Cantilever Reinforced Diaphragm <-  () ->"
                Case 42
                    Return "Modified Cladding (Pile <-> = Retaining)"
                Case 43
                    Return "2-IPE 270 +  Modified "
                Case 44
                    Return "Single Reinforced Concrete Beam"
                Case 45
                    ' Indices 45 and 48 get their labels from TextDecoder at call time instead of
                    ' from a literal, so each call decodes the text again.
                    Return TextDecoder.Decode("", 58207)
                Case 48
                    Return TextDecoder.Decode("", 62874)
                ' Negative indices and values above 48 reach this branch.
                Case Else
                    Return ""
            End Select
        End Function
    End Class

End Module
