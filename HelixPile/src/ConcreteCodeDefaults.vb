''' <summary>
''' Builds the shared table of concrete design-code records for slab design and supplies the checks
''' that read those records. SetDefaultConcreteCodes allocates SlabDesign.MaterialCodes and creates
''' one ConcreteCode in it. That instance's SubSetDefaultCodes then replaces the whole array through
''' its ByRef parameter. It gives every slot its loop visits a set of common defaults, then
''' overwrites fields at positions named by BinaryResources integers. The other ConcreteCode methods
''' read these public fields: family tests compare GeneralType or Index with stored integers,
''' ReturnDesignFyFc and Return_gammaSteel derive design strengths and factors, ReturnMaxSpacing and
''' ExamineMinShearRsize feed ExamineSlabShearSpacing, and ExamineCrackWidthsSlab picks a governing
''' stage and passes it to CrackWidth. Numeric constants, flags and texts come from BinaryResources
''' and TextDecoder calls keyed by slot numbers rather than from literals.
''' </summary>
Module ConcreteCodeDefaults
    ''' <summary>
    ''' Fills SlabDesign.MaterialCodes with the default code table. Any exception raised while
    ''' building it is caught and discarded by the empty Catch, so callers get no signal. If a step
    ''' throws part-way, MaterialCodes keeps whatever array and entries had been assigned up to that
    ''' point.
    ''' </summary>
    Public Sub SetDefaultConcreteCodes()
        Try
            ' The first array is sized from BinaryResources slot 15, with an upper bound of that
            ' value minus one. It only needs to hold the instance whose method rebuilds the table.
            SlabDesign.MaterialCodes = New ConcreteCode(BinaryResources.GetInt(15) - 1) {}
            ' The bootstrap record sits at the position held in slot 1 and gets only the
            ' constructor's baseline values. It belongs to the array that SubSetDefaultCodes is
            ' about to replace.
            SlabDesign.MaterialCodes(BinaryResources.GetInt(1)) = New ConcreteCode()
            ' SubSetDefaultCodes assigns a new array to its ByRef parameter, so after this call
            ' SlabDesign.MaterialCodes refers to the rebuilt table, not to the array allocated
            ' above.
            SlabDesign.MaterialCodes(BinaryResources.GetInt(1)).SubSetDefaultCodes(SlabDesign.MaterialCodes)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One design-code record: a flat set of public fields with no validation on assignment.
    ''' SubSetDefaultCodes writes these fields per array position, and the record's own methods read
    ''' them when computing design strengths, spacing limits and crack widths.
    ''' </summary>
    Public Class ConcreteCode
        Public Name As String
        ''' <summary>
        ''' Position of this record in the code array. The constructor sets -1 and
        ''' SubSetDefaultCodes replaces it with the slot index. IsIS456, Return_gammaSteel and the
        ''' EC2 branches of ReturnMaxSpacing branch on this value.
        ''' </summary>
        Public Index As Integer
        Public Description As String
        Public UsesFlexuralLimit As Boolean
        ''' <summary>
        ''' AllowBending, AllowShear, AllowCompression and AllowTension are factors used on the
        ''' allowable-stress path. ReturnDesignFyFc multiplies fc by AllowCompression and fy by
        ''' AllowTension, and Return_gammaSteel divides by AllowTension.
        ''' </summary>
        Public AllowBending As Double
        Public AllowShear As Double
        Public AllowCompression As Double
        Public AllowFlexureSteel As Double
        Public AllowTension As Double
        Public CrackStrainCoefficient As Double
        ''' <summary>
        ''' Chooses between the allowable-factor path and the partial-factor path in
        ''' ReturnDesignFyFc and Return_gammaSteel. IsAllowable returns its negation.
        ''' </summary>
        Public UsesStrengthDesign As Boolean
        ''' <summary>
        ''' gConc and gSteel are the divisors of fc and fy on the strength-design path. Double
        ''' division in .NET does not throw, so a zero here yields Infinity or NaN instead of an
        ''' exception.
        ''' </summary>
        Public gConc As Double
        Public gSteel As Double
        Public IsSustained As Boolean
        Public ReferenceCode As String
        Public SourceNote As String
        Public LimitFactor As Double
        Public IsPrestressed As Boolean
        Public Category As Integer
        Public IsLightweight As Boolean
        Public IsHighStrength As Boolean
        ''' <summary>
        ''' ShrinkageK1 to ShrinkageK4 enter CrackWidth's maximum crack spacing as k3 times cover
        ''' plus k1 times k2 times k4 times bar diameter over the effective reinforcement ratio.
        ''' </summary>
        Public ShrinkageK1 As Double
        Public ShrinkageK2 As Double
        Public ShrinkageK3 As Double
        Public ShrinkageK4 As Double
        ''' <summary>
        ''' CrackWidth uses LongTermStress as the factor kt when its longTerm argument is True, and
        ''' ShortTermStress otherwise.
        ''' </summary>
        Public LongTermStress As Double
        Public ShortTermStress As Double
        ''' <summary>
        ''' CrackWidth multiplies stressFactor by this value and by the steel yield strength to get
        ''' the steel stress.
        ''' </summary>
        Public SteelAreaFactor As Double
        Public Crack_AllowWidth_ShortTerm As Double
        Public Crack_AllowWidth_LongTerm As Double
        Public IsBeam As Boolean
        Public DesignShear As Double
        Public UnitFactor As Double
        Public IsCompositeOnly As Boolean
        Public ReductionFactor As Double
        Public MaxStrain As Double
        Public MinDevLength As Double
        Public ModulusShear As Double
        Public ShearLimit As Double
        Public TensionStrength As Double
        ''' <summary>
        ''' The constructor and most per-entry blocks copy TensionStrength into this field right
        ''' after setting it, so moving that copy ahead of the TensionStrength assignment would
        ''' store a stale value.
        ''' </summary>
        Public AuxStrength As Double
        Public DevelopmentLength As Double
        ''' <summary>
        ''' Family selector read by IsACI, IsEC2, IsAS3600, IsAS3600_2018 and IsCSA.
        ''' SubSetDefaultCodes sets it from BinaryResources slot 0, 1, 2, 3, 15 or 16 depending on
        ''' the record.
        ''' </summary>
        Public GeneralType As Integer
        Public Const TypeNone As Integer = 0
        Public Const TypeAci As Integer = 1
        Public Const TypeEc2 As Integer = 2
        Public Const TypeAs3600 As Integer = 3
        Public Const TypeAs3600Revised As Integer = 4
        Public Const TypeCsa As Integer = 5

        Public g As Boolean
        Public HasRelevantOppositeCode As Boolean
        Public RelevantCodeIndex As Integer
        Public HasServiceCode As Boolean
        Public IsServiceCode As Boolean
        Public ServiceCodeIndex As Integer

        ' an allowable-stress code is one that does not use strength design
        Public Function IsAllowable() As Boolean
            Return Not UsesStrengthDesign
        End Function
        ''' <summary>
        ''' Baseline values for a new record. SubSetDefaultCodes calls this for each slot its loop
        ''' visits before overriding fields, so any field that an entry block leaves alone keeps the
        ''' value set here. For example, MaxStrain, MinDevLength, ModulusShear and DevelopmentLength
        ''' stay at these values for the blocks that do not assign them.
        ''' </summary>
        Public Sub New()
            Name = TextDecoder.Decode("", 57890)
            Description = TextDecoder.Decode("", 58645)
            UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            AllowBending = BinaryResources.GetDouble(9)
            AllowShear = BinaryResources.GetDouble(9)
            AllowCompression = BinaryResources.GetDouble(9)
            AllowTension = BinaryResources.GetDouble(9)
            LimitFactor = BinaryResources.GetDouble(893)
            UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            gConc = BinaryResources.GetDouble(9)
            gSteel = BinaryResources.GetDouble(9)
            IsSustained = BinaryResources.GetInt(1) <> 0
            ReferenceCode = TextDecoder.Decode("", 58645)
            SourceNote = TextDecoder.Decode("", 58645)
            ' -1 marks a record that has not yet been given an array position; SubSetDefaultCodes
            ' replaces it.
            Index = -1
            IsHighStrength = BinaryResources.GetInt(1) <> 0
            ShrinkageK1 = BinaryResources.GetDouble(155)
            ShrinkageK2 = BinaryResources.GetDouble(17)
            ShrinkageK3 = BinaryResources.GetDouble(894)
            ShrinkageK4 = BinaryResources.GetDouble(895)
            LongTermStress = BinaryResources.GetDouble(22)
            ShortTermStress = BinaryResources.GetDouble(111)
            SteelAreaFactor = BinaryResources.GetDouble(155)
            Crack_AllowWidth_ShortTerm = BinaryResources.GetDouble(5)
            Crack_AllowWidth_LongTerm = BinaryResources.GetDouble(82)
            IsBeam = BinaryResources.GetInt(1) <> 0
            UnitFactor = BinaryResources.GetDouble(51)
            DesignShear = BinaryResources.GetDouble(230)
            IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            ReductionFactor = BinaryResources.GetDouble(11)
            MaxStrain = BinaryResources.GetDouble(896)
            MinDevLength = BinaryResources.GetDouble(198)
            ModulusShear = BinaryResources.GetDouble(476)
            ShearLimit = BinaryResources.GetDouble(251)
            TensionStrength = BinaryResources.GetDouble(9)
            ' This copy depends on TensionStrength having been assigned on the previous line.
            AuxStrength = TensionStrength
            DevelopmentLength = BinaryResources.GetDouble(101)
        End Sub

        ''' <summary>
        ''' Returns one of two stored flags rather than the comparison itself. When GeneralType
        ''' equals the integer in slot 0 it returns the flag at slot 0, otherwise the flag at slot
        ''' 1. The other family tests below follow the same pattern with different comparison
        ''' values.
        ''' </summary>
        Public Function IsACI() As Boolean
            Dim result As Boolean
            If GeneralType = BinaryResources.GetInt(0) Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Which value this returns decides whether ReturnMaxSpacing and ExamineMinShearRsize enter
        ''' their EC2 branches. Those branches then split further on the record's Index.
        ''' </summary>
        Public Function IsEC2() As Boolean
            Dim result As Boolean
            If GeneralType = 0 Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Compares GeneralType with the integer in slot 3, which SubSetDefaultCodes assigns only
        ''' to the record at the position in slot 69. ReturnMaxSpacing uses this test to choose its
        ''' web-width-based spacing limits.
        ''' </summary>
        Public Function IsAS3600() As Boolean
            Dim result As Boolean
            If GeneralType = BinaryResources.GetInt(3) Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        Public Function IsAS3600_2018() As Boolean
            Dim result As Boolean
            If GeneralType = BinaryResources.GetInt(2) Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Tests Index rather than GeneralType, so only the record at the array position held in
        ''' slot 74 qualifies. SubSetDefaultCodes sets that record's Index to exactly that position.
        ''' ReturnMaxSpacing checks this family last.
        ''' </summary>
        Public Function IsIS456() As Boolean
            Dim result As Boolean
            If Index = BinaryResources.GetInt(74) Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Compares GeneralType with the integer in slot 16, which SubSetDefaultCodes assigns only
        ''' to the record at the position in slot 75.
        ''' </summary>
        Public Function IsCSA() As Boolean
            Dim result As Boolean
            If GeneralType = BinaryResources.GetInt(16) Then
                result = BinaryResources.GetInt(0) <> 0
            Else
                result = BinaryResources.GetInt(1) <> 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Replaces the caller's array with a new one sized from slot 76 and fills each visited
        ''' slot with common defaults. It then overwrites chosen records one block at a time, so the
        ''' last block that names a position decides its values. A position that the loop never
        ''' visited holds Nothing, and the first field assignment to it throws
        ''' NullReferenceException. A slot index beyond the upper bound throws
        ''' IndexOutOfRangeException; SetDefaultConcreteCodes swallows both.
        ''' </summary>
        Public Sub SubSetDefaultCodes(ByRef codes As ConcreteCode())
            ' Assigning to the ByRef parameter redirects the caller's variable to this array, so a
            ' variable or field passed in already refers to the new table before any record is
            ' filled.
            codes = New ConcreteCode(BinaryResources.GetInt(76) - 1) {}
            Dim i As Integer
            ' The start, step and upper bound of the loop all come from BinaryResources. The upper
            ' bound is taken with GetUpperBound on the dimension number stored in slot 1. Each
            ' visited position gets a fresh record whose Index equals that position.
            For i = BinaryResources.GetInt(1) To codes.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                codes(i) = New ConcreteCode()
                codes(i).IsPrestressed = BinaryResources.GetInt(1) <> 0
                ' Category -1 stays only on records whose block never assigns Category. This
                ' applies to the blocks at the positions in slots 1, 69, 71, 72, 73 and 75.
                codes(i).Category = -1
                codes(i).LimitFactor = BinaryResources.GetDouble(893)
                codes(i).Index = i
                codes(i).IsLightweight = BinaryResources.GetInt(1) <> 0
                codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
                codes(i).ShrinkageK1 = BinaryResources.GetDouble(155)
                codes(i).ShrinkageK2 = BinaryResources.GetDouble(17)
                codes(i).ShrinkageK3 = BinaryResources.GetDouble(894)
                codes(i).ShrinkageK4 = BinaryResources.GetDouble(895)
                codes(i).LongTermStress = BinaryResources.GetDouble(22)
                codes(i).ShortTermStress = BinaryResources.GetDouble(111)
                codes(i).SteelAreaFactor = BinaryResources.GetDouble(155)
                codes(i).Crack_AllowWidth_ShortTerm = BinaryResources.GetDouble(5)
                codes(i).Crack_AllowWidth_LongTerm = BinaryResources.GetDouble(82)
                codes(i).IsBeam = BinaryResources.GetInt(1) <> 0
                codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
                codes(i).ReductionFactor = BinaryResources.GetDouble(11)
                ' The slot-1 GeneralType default applies to every visited record. The blocks at
                ' slots 1, 69 and 71 through 75 override it with a different family value.
                codes(i).GeneralType = BinaryResources.GetInt(1)
                ' CrackStrainCoefficient is set only here and by no later block, so every visited
                ' record ends with the same value. The constructor does not set it.
                codes(i).CrackStrainCoefficient = BinaryResources.GetDouble(111)
            Next

            ' This is the first individually configured record. It shares one pattern with the
            ' records at slots 25, 27 and 66: Category from slot 18, IsLightweight set, UnitFactor
            ' from slot 897, and TextDecoder keys 62504 and 59210 for ReferenceCode and
            ' SourceNote. Unlike those three, this record gives AuxStrength its own value from
            ' slot 251 rather than copying TensionStrength. It also takes MinDevLength from slot
            ' 87 and DevelopmentLength from slot 51.
            i = BinaryResources.GetInt(67)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57943)
            codes(i).Description = TextDecoder.Decode("", 59697)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62504)
            codes(i).SourceNote = TextDecoder.Decode("", 59210)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(18)
            codes(i).IsLightweight = BinaryResources.GetInt(0) <> 0
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(897)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(87)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = BinaryResources.GetDouble(251)
            codes(i).DevelopmentLength = BinaryResources.GetDouble(51)

            ' Most of the following blocks share a common pattern. It consists of gSteel from slot
            ' 502, gConc from slot 83, TextDecoder keys 61015 and 59738, Category from slot 16 and
            ' UnitFactor from slot 4. It also sets MaxStrain from slot 896, MinDevLength from slot
            ' 198, ShearLimit from slot 251, TensionStrength from slot 9 and DevelopmentLength
            ' from slot 101. This record's position, slot 17, is the value that the EC2 branches
            ' of ReturnMaxSpacing and ExamineMinShearRsize compare Index with. It departs from the
            ' pattern only in ModulusShear, from slot 652.
            i = BinaryResources.GetInt(17)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57528)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(652)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Departs from the common pattern in MaxStrain (slot 288), MinDevLength (slot 88) and
            ' TensionStrength (slot 251). AuxStrength then copies that TensionStrength.
            i = BinaryResources.GetInt(3)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 63664)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(288)
            codes(i).MinDevLength = BinaryResources.GetDouble(88)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(251)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Follows the common pattern except that ModulusShear comes from slot 898.
            i = BinaryResources.GetInt(2)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57514)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Matches the common pattern exactly, with ModulusShear from slot 476.
            i = BinaryResources.GetInt(15)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 60277)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Sets IsPrestressed from the slot-1 flag and Category from slot 0 instead of the
            ' usual slot 16. It also takes MinDevLength from slot 88 and ModulusShear from slot
            ' 898.
            i = BinaryResources.GetInt(0)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58541)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(1) <> 0
            codes(i).Category = BinaryResources.GetInt(0)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(88)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Repeats the slot-0 record field for field, including the same Name and Description
            ' keys, so the two entries differ only in Index.
            i = BinaryResources.GetInt(68)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58541)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(1) <> 0
            codes(i).Category = BinaryResources.GetInt(0)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(88)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with ModulusShear from slot 898.
            i = BinaryResources.GetInt(16)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57458)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern, except that MaxStrain comes from slot 373 and ModulusShear from slot
            ' 898.
            i = BinaryResources.GetInt(18)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 59470)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(373)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with ModulusShear from slot 898.
            i = BinaryResources.GetInt(19)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 62224)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with ModulusShear from slot 898 and TensionStrength from slot 251;
            ' AuxStrength copies that value.
            i = BinaryResources.GetInt(20)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57437)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(251)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with ModulusShear from slot 898.
            i = BinaryResources.GetInt(21)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57827)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with ModulusShear from slot 899, which no other block uses.
            i = BinaryResources.GetInt(22)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 61610)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(899)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' This block departs furthest from the common pattern. MaxStrain comes from slot 97,
            ' ModulusShear from slot 874, ShearLimit from slot 9 and TensionStrength from slot
            ' 251.
            i = BinaryResources.GetInt(23)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 61748)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(97)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(874)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).TensionStrength = BinaryResources.GetDouble(251)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern except that gSteel comes from slot 51 instead of slot 502, and
            ' ModulusShear from slot 898.
            i = BinaryResources.GetInt(24)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 60305)
            codes(i).Description = TextDecoder.Decode("", 62259)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(51)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Uses the same pattern as the slot-67 record, including its Description key. Unlike
            ' that record, AuxStrength copies TensionStrength, MinDevLength comes from slot 198
            ' and DevelopmentLength from slot 101.
            i = BinaryResources.GetInt(25)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 61406)
            codes(i).Description = TextDecoder.Decode("", 59697)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62504)
            codes(i).SourceNote = TextDecoder.Decode("", 59210)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(18)
            codes(i).IsLightweight = BinaryResources.GetInt(0) <> 0
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(897)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with Description key 63631, which is shared with the records at slots
            ' 28, 14 and 42.
            i = BinaryResources.GetInt(26)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 63661)
            codes(i).Description = TextDecoder.Decode("", 63631)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Same pattern as the slot-25 record.
            i = BinaryResources.GetInt(27)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 62998)
            codes(i).Description = TextDecoder.Decode("", 59697)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62504)
            codes(i).SourceNote = TextDecoder.Decode("", 59210)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(18)
            codes(i).IsLightweight = BinaryResources.GetInt(0) <> 0
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(897)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with Description key 63631.
            i = BinaryResources.GetInt(28)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58674)
            codes(i).Description = TextDecoder.Decode("", 63631)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with Description key 63631.
            i = BinaryResources.GetInt(14)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 62672)
            codes(i).Description = TextDecoder.Decode("", 63631)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Same pattern as the slot-25 record.
            i = BinaryResources.GetInt(66)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 61312)
            codes(i).Description = TextDecoder.Decode("", 59697)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62504)
            codes(i).SourceNote = TextDecoder.Decode("", 59210)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(18)
            codes(i).IsLightweight = BinaryResources.GetInt(0) <> 0
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(897)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Common pattern with Description key 63631.
            i = BinaryResources.GetInt(42)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 59193)
            codes(i).Description = TextDecoder.Decode("", 63631)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' A different group starts here, shared with the records at slots 71, 69, 72 and 73.
            ' These records take UsesStrengthDesign from slot 1 where the pattern records use slot
            ' 0, set AllowFlexureSteel, and take gSteel and gConc from slot 9. They never assign
            ' IsPrestressed, Category, MaxStrain, MinDevLength, ModulusShear or DevelopmentLength,
            ' so those fields keep the loop or constructor values. For example, Category stays -1.
            i = BinaryResources.GetInt(1)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58926)
            codes(i).Description = TextDecoder.Decode("", 59773)
            codes(i).GeneralType = BinaryResources.GetInt(0)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(247)
            codes(i).AllowShear = BinaryResources.GetDouble(234)
            codes(i).AllowCompression = BinaryResources.GetDouble(58)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(247)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' Identical to the slot-1 record apart from its Name and Description keys.
            i = BinaryResources.GetInt(71)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58164)
            codes(i).Description = TextDecoder.Decode("", 57966)
            codes(i).GeneralType = BinaryResources.GetInt(0)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(247)
            codes(i).AllowShear = BinaryResources.GetDouble(234)
            codes(i).AllowCompression = BinaryResources.GetDouble(58)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(247)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' Sets GeneralType from slot 3, so IsAS3600 matches this record. The allowances come
            ' from slots 155, 2, 111 and 155 instead of the slot-1 group's 247, 234, 58 and 247.
            i = BinaryResources.GetInt(69)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 62077)
            codes(i).Description = TextDecoder.Decode("", 63170)
            codes(i).GeneralType = BinaryResources.GetInt(3)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(155)
            codes(i).AllowShear = BinaryResources.GetDouble(2)
            codes(i).AllowCompression = BinaryResources.GetDouble(111)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(155)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' Follows the common pattern but with gSteel from slot 102, gConc from slot 52 and key
            ' 62523 for both ReferenceCode and SourceNote. Return_gammaSteel gives this position a
            ' strength-dependent steel factor.
            i = BinaryResources.GetInt(70)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58306)
            codes(i).Description = TextDecoder.Decode("", 58110)
            codes(i).GeneralType = BinaryResources.GetInt(1)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(102)
            codes(i).gConc = BinaryResources.GetDouble(52)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62523)
            codes(i).SourceNote = TextDecoder.Decode("", 62523)
            codes(i).IsPrestressed = BinaryResources.GetInt(0) <> 0
            codes(i).Category = BinaryResources.GetInt(16)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(4)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(198)
            codes(i).ModulusShear = BinaryResources.GetDouble(476)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' Sets GeneralType from slot 2, which matches IsAS3600_2018. AllowFlexureSteel and
            ' AllowCompression share slot 58, and AllowTension comes from slot 251.
            i = BinaryResources.GetInt(72)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 61606)
            codes(i).Description = TextDecoder.Decode("", 60739)
            codes(i).GeneralType = BinaryResources.GetInt(2)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(155)
            codes(i).AllowShear = BinaryResources.GetDouble(234)
            codes(i).AllowCompression = BinaryResources.GetDouble(58)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(58)
            codes(i).AllowTension = BinaryResources.GetDouble(251)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' Writes the same values to the slot-1 position as the earlier slot-1 block, so that
            ' record ends up unchanged.
            i = BinaryResources.GetInt(1)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 58926)
            codes(i).Description = TextDecoder.Decode("", 59773)
            codes(i).GeneralType = BinaryResources.GetInt(0)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(247)
            codes(i).AllowShear = BinaryResources.GetDouble(234)
            codes(i).AllowCompression = BinaryResources.GetDouble(58)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(247)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' Slot-1 group layout, but AllowShear comes from slot 251 and AllowCompression from
            ' slot 2.
            i = BinaryResources.GetInt(73)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 63274)
            codes(i).Description = TextDecoder.Decode("", 62011)
            codes(i).GeneralType = BinaryResources.GetInt(0)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(247)
            codes(i).AllowShear = BinaryResources.GetDouble(251)
            codes(i).AllowCompression = BinaryResources.GetDouble(2)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(247)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 62777)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength

            ' GeneralType comes from slot 15, and this position is the one IsIS456 tests. Other
            ' differences are IsPrestressed from the slot-1 flag, Category from slot 0, UnitFactor
            ' from slot 83, MinDevLength from slot 88 and ModulusShear from slot 898.
            i = BinaryResources.GetInt(74)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 57923)
            codes(i).Description = TextDecoder.Decode("", 57783)
            codes(i).GeneralType = BinaryResources.GetInt(15)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(9)
            codes(i).AllowShear = BinaryResources.GetDouble(9)
            codes(i).AllowCompression = BinaryResources.GetDouble(9)
            codes(i).AllowTension = BinaryResources.GetDouble(9)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(0) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(502)
            codes(i).gConc = BinaryResources.GetDouble(83)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).ReferenceCode = TextDecoder.Decode("", 61015)
            codes(i).SourceNote = TextDecoder.Decode("", 59738)
            codes(i).IsPrestressed = BinaryResources.GetInt(1) <> 0
            codes(i).Category = BinaryResources.GetInt(0)
            codes(i).IsHighStrength = BinaryResources.GetInt(1) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(83)
            codes(i).DesignShear = BinaryResources.GetDouble(83)
            codes(i).IsCompositeOnly = BinaryResources.GetInt(0) <> 0
            codes(i).ReductionFactor = BinaryResources.GetDouble(11)
            codes(i).MaxStrain = BinaryResources.GetDouble(896)
            codes(i).MinDevLength = BinaryResources.GetDouble(88)
            codes(i).ModulusShear = BinaryResources.GetDouble(898)
            codes(i).ShearLimit = BinaryResources.GetDouble(251)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
            codes(i).DevelopmentLength = BinaryResources.GetDouble(101)

            ' GeneralType from slot 16 makes IsCSA match this record. The block sets no
            ' ReferenceCode or SourceNote, so both keep the constructor's TextDecoder text.
            i = BinaryResources.GetInt(75)
            codes(i).Index = i
            codes(i).Name = TextDecoder.Decode("", 62939)
            codes(i).Description = TextDecoder.Decode("", 57966)
            codes(i).GeneralType = BinaryResources.GetInt(16)
            codes(i).UsesFlexuralLimit = BinaryResources.GetInt(1) <> 0
            codes(i).AllowBending = BinaryResources.GetDouble(251)
            codes(i).AllowShear = BinaryResources.GetDouble(234)
            codes(i).AllowCompression = BinaryResources.GetDouble(58)
            codes(i).AllowFlexureSteel = BinaryResources.GetDouble(234)
            codes(i).AllowTension = BinaryResources.GetDouble(251)
            codes(i).UsesStrengthDesign = BinaryResources.GetInt(1) <> 0
            codes(i).gSteel = BinaryResources.GetDouble(9)
            codes(i).gConc = BinaryResources.GetDouble(9)
            codes(i).IsSustained = BinaryResources.GetInt(1) <> 0
            codes(i).IsBeam = BinaryResources.GetInt(0) <> 0
            codes(i).UnitFactor = BinaryResources.GetDouble(51)
            codes(i).DesignShear = BinaryResources.GetDouble(230)
            codes(i).TensionStrength = BinaryResources.GetDouble(9)
            codes(i).ShearLimit = BinaryResources.GetDouble(9)
            codes(i).AuxStrength = codes(i).TensionStrength
        End Sub

        ''' <summary>
        ''' Converts characteristic fc and fy into design values and writes them into the ByRef
        ''' arguments. On the allowable-stress path it multiplies: fc 30 with AllowCompression 0.45
        ''' gives fcDesign 13.5. On the strength path it divides: fc 30 with gConc 1.5 gives 20. The
        ''' roundValues and decimals arguments are only read.
        ''' </summary>
        Public Sub ReturnDesignFyFc(ByRef fc As Double, ByRef fcDesign As Double, ByRef fy As Double, ByRef fyDesign As Double, ByRef roundValues As Boolean, ByRef decimals As Integer, limitToConcrete As Boolean)
            If Not UsesStrengthDesign Then
                fcDesign = fc * AllowCompression
                fyDesign = fy * AllowTension
                If limitToConcrete Then
                    ' With limitToConcrete set, fyDesign is capped at fy times AllowCompression.
                    ' For example, fy 500 with AllowTension 0.6 and AllowCompression 0.45 gives
                    ' Math.Min(300, 225), which is 225.
                    fyDesign = Math.Min(fyDesign, fy * AllowCompression)
                End If
            Else
                fcDesign = fc / gConc
                fyDesign = fy / gSteel
            End If
            ' Math.Round with a decimals argument uses round-half-to-even by default, so 2.125
            ' rounded to 2 decimals becomes 2.12.
            If roundValues Then
                fcDesign = Math.Round(fcDesign, decimals)
                fyDesign = Math.Round(fyDesign, decimals)
            End If
        End Sub

        ''' <summary>
        ''' Starts from gSteel. Allowable-stress records instead use the slot-9 value divided by
        ''' AllowTension, so a zero AllowTension gives a non-finite factor. The Index check that
        ''' follows runs on both paths.
        ''' </summary>
        Public Function Return_gammaSteel(ByRef strength As Double, ByRef project As ProjectInfoHelper.ProjectInfo2) As Double
            Dim gamma As Double = gSteel
            If Not UsesStrengthDesign Then
                gamma = BinaryResources.GetDouble(9) / AllowTension
            End If
            If Index = BinaryResources.GetInt(70) Then
                ' The threshold is stored for the unit system identified by slot 3. For any other
                ' project.UnitSystem it is rescaled by the ratio of MaterialTable's d entry at
                ' slot 0 to the one at UnitSystem minus slot 0. For example, a threshold of 500
                ' with a ratio of 0.145 becomes 72.5.
                Dim limit As Double = BinaryResources.GetDouble(900)
                If project.UnitSystem <> BinaryResources.GetInt(3) Then
                    limit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d
                End If
                ' The comparison is inclusive: a strength exactly equal to the limit already
                ' switches gamma to the slot-52 value.
                If strength >= limit Then
                    gamma = BinaryResources.GetDouble(52)
                End If
            End If
            Return gamma
        End Function

        ''' <summary>
        ''' Returns the largest allowed shear-link spacing as a boxed Double. Effective depth is the
        ''' smaller of Height minus the bottom layer's centre and Height minus the top layer's
        ''' centre, both taken at the layer index in slot 1. Each family branch starts from a
        ''' depth-based value and then takes Math.Min with further limits, so each extra check can
        ''' only lower the result. If no branch matches, spacing stays at its default of 0.
        ''' </summary>
        Public Function ReturnMaxSpacing(ByRef codeIndex As Integer, ByRef section As SectionModule.ConcreteSection, ByRef isSlab As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef perHeight As Boolean, ByRef code As ConcreteCode) As Object
            Dim spacing, limit, rhoMin, totalDepth As Double
            Dim effDepth As Double = section.Height - section.RSbot(BinaryResources.GetInt(1)).CentreCoord
            effDepth = Math.Min(effDepth, section.Height - section.RStop(BinaryResources.GetInt(1)).CentreCoord)
            totalDepth = section.Height
            If code.IsACI() Then
                spacing = effDepth / BinaryResources.GetDouble(11)
                ' In the ACI branch, effDepth is divided by the slot-11 value and capped by an
                ' absolute length from slot 306. That length is converted from MaterialTable row
                ' slot 1 to the project's row by the ratio of their Dx entries.
                spacing = Math.Min(BinaryResources.GetDouble(306) * (UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx), spacing)
            Else
                Dim barLimit, fcMpa, fyMpa As Double
                ' The non-short-circuit And evaluates both sides. This branch runs for EC2 records
                ' when the test Index = slot 17 agrees with the slot-1 flag. The next ElseIf takes
                ' EC2 records where Index equals slot 17 directly.
                If code.IsEC2() And (code.Index = BinaryResources.GetInt(17)) = (BinaryResources.GetInt(1) <> 0) Then
                    Dim absLimit As Double = BinaryResources.GetDouble(98) * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx)
                    spacing = BinaryResources.GetDouble(234) * effDepth
                    spacing = Math.Min(absLimit, spacing)
                    ' fcMpa converts the section's concrete strength from the project's unit row
                    ' to row slot 0 via the Dx ratio. rhoMin then scales the square root of that
                    ' strength by the slot-828 value and divides by SteelYieldStrength.
                    fcMpa = section.ConcreteStrength * UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx
                    ' Double division does not throw, so this Catch is reached only by exceptions
                    ' such as a null ShearRebar; the limit then falls back to the slot-8 value. A
                    ' zero rhoMin or ShearSpacingHorizontal instead produces Infinity or NaN.
                    ' Math.Min passes a NaN through to the returned spacing.
                    Try
                        rhoMin = BinaryResources.GetDouble(828) * Math.Sqrt(fcMpa) / section.SteelYieldStrength
                        If Not perHeight Then
                            ' In the per-width form, FlangeWidth cancels, so the limit reduces to
                            ' SteelArea divided by ShearSpacingHorizontal times rhoMin. For
                            ' example, area 100, spacing 200 and rhoMin 0.001 give 500. The
                            ' perHeight form uses the slot-11 value times SteelArea over rhoMin
                            ' times Height.
                            limit = section.ShearRebar.SteelArea * section.FlangeWidth / section.ShearSpacingHorizontal / (rhoMin * section.FlangeWidth)
                        Else
                            limit = BinaryResources.GetDouble(11) * section.ShearRebar.SteelArea / (rhoMin * section.Height)
                        End If
                    Catch ex As Exception
                        limit = BinaryResources.GetDouble(8)
                    End Try
                    spacing = Math.Min(limit, spacing)
                    ' Slabs get four extra caps, each applied with Math.Min. They are a multiple
                    ' of total depth and an absolute length. They also include a multiple of the
                    ' smaller top or bottom bar diameter and a multiple of the larger of a minimum
                    ' bar size and the link diameter.
                    If isSlab Then
                        limit = BinaryResources.GetDouble(1) * totalDepth
                        spacing = Math.Min(spacing, limit)
                        limit = BinaryResources.GetDouble(901) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                        spacing = Math.Min(spacing, limit)
                        limit = BinaryResources.GetDouble(93) * Math.Min(section.RStop(BinaryResources.GetInt(1)).Bar.Diameter, section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter)
                        spacing = Math.Min(spacing, limit)
                        barLimit = BinaryResources.GetDouble(111) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                        barLimit = Math.Max(barLimit, section.ShearRebar.Diameter)
                        limit = BinaryResources.GetDouble(306) * barLimit
                        spacing = Math.Min(spacing, limit)
                    End If
                ElseIf code.IsEC2() And code.Index = BinaryResources.GetInt(17) Then
                    ' The second EC2 branch uses different absolute limits from slots 312 and 494
                    ' and a slot-155 multiple of effDepth. Its slab cap uses effDepth rather than
                    ' totalDepth, and it has no rhoMin-based limit.
                    Dim absLimit2 As Double = BinaryResources.GetDouble(312) * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx)
                    spacing = BinaryResources.GetDouble(155) * effDepth
                    spacing = Math.Min(absLimit2, spacing)
                    If isSlab Then
                        limit = BinaryResources.GetDouble(1) * effDepth
                        spacing = Math.Min(spacing, limit)
                        limit = BinaryResources.GetDouble(494) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                        spacing = Math.Min(spacing, limit)
                        limit = BinaryResources.GetDouble(93) * Math.Min(section.RStop(BinaryResources.GetInt(1)).Bar.Diameter, section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter)
                        spacing = Math.Min(spacing, limit)
                        barLimit = BinaryResources.GetDouble(111) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                        barLimit = Math.Max(barLimit, section.ShearRebar.Diameter)
                        limit = BinaryResources.GetDouble(306) * barLimit
                        spacing = Math.Min(spacing, limit)
                    End If
                ElseIf code.IsAS3600() Then
                    ' The AS3600 branch starts from the smaller of an absolute length and a
                    ' slot-17 multiple of Height. It then applies two area-based caps:
                    ' Asv·fy/(k·√fc·bw) and Asv·fy/(k'·bw), with strengths first converted to the
                    ' slot-0 unit row.
                    spacing = Math.Min(BinaryResources.GetDouble(195) * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx), BinaryResources.GetDouble(17) * section.Height)
                    fcMpa = section.ConcreteStrength * UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx
                    fyMpa = section.SteelYieldStrength * UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx
                    Dim webWidth As Double = section.WebThickness
                    ' The web width bw depends on section.Type: Height when Type equals slot 15,
                    ' FlangeWidth when Type is 0, and WebThickness otherwise.
                    If section.Type = BinaryResources.GetInt(15) Then
                        webWidth = section.Height
                    ElseIf section.Type = 0 Then
                        webWidth = section.FlangeWidth
                    End If
                    ' As a worked case, Asv 157, fy 500, fc 32 (√fc ≈ 5.66) and bw 300 with a
                    ' constant k of 0.35 give 78500 / 594 ≈ 132 for the first cap.
                    limit = section.ShearRebar.SteelArea * fyMpa / (BinaryResources.GetDouble(434) * Math.Sqrt(fcMpa) * webWidth)
                    Dim limitFy As Double = section.ShearRebar.SteelArea * fyMpa / (BinaryResources.GetDouble(103) * webWidth)
                    spacing = Math.Min(limit, spacing)
                    spacing = Math.Min(limitFy, spacing)
                ElseIf code.IsIS456() Then
                    ' Reached only when none of the EC2 or AS3600 tests matched first. In that
                    ' case the spacing is the smaller of an absolute length and a slot-234
                    ' multiple of Height.
                    spacing = Math.Min(BinaryResources.GetDouble(195) * (UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx), BinaryResources.GetDouble(234) * section.Height)
                End If
            End If
            Return spacing
        End Function

        ''' <summary>
        ''' Fills result with a spacing check and a link-size check, reusing general-purpose result
        ''' fields. Demand holds the maximum spacing and Capacity the minimum spacing, which is the
        ''' link diameter times the slot-15 value. IsBraced holds the spacing outcome, Utilization
        ''' the minimum link size and IsSlender the size outcome. The Index field goes in as
        ''' codeIndex, while the code argument selects the family inside ReturnMaxSpacing.
        ''' </summary>
        Public Sub ExamineSlabShearSpacing(ByRef section As SectionModule.ConcreteSection, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef isSlab As Boolean, ByRef useSectionDepth As Boolean, ByRef result As SlabDesign.ConcreteCheckResults, ByRef code As ConcreteCode)
            Dim maxSpacing As Double
            Dim minSpacing As Double = section.ShearRebar.Diameter * BinaryResources.GetDouble(15)
            ' perHeight starts as the slot-0 flag and becomes the slot-1 flag when useSectionDepth
            ' is set. That choice decides which rhoMin limit ReturnMaxSpacing applies.
            Dim perHeight As Boolean = BinaryResources.GetInt(0) <> 0
            If useSectionDepth Then
                perHeight = BinaryResources.GetInt(1) <> 0
            End If
            ' CDbl unboxes the Double that ReturnMaxSpacing returns as Object.
            maxSpacing = CDbl(ReturnMaxSpacing(Index, section, isSlab, project, perHeight, code))
            result.Demand = maxSpacing
            result.Capacity = minSpacing
            ' IsBraced gets the slot-0 flag only when both negated comparisons equal the slot-1
            ' flag: spacing not within the maximum and spacing not within the minimum. Otherwise
            ' it gets the slot-1 flag. A NaN spacing makes both comparisons False, so both
            ' negations are True.
            If (Not (section.ShearSpacingVertical <= maxSpacing)) = (BinaryResources.GetInt(1) <> 0) And (Not (section.ShearSpacingVertical >= minSpacing)) = (BinaryResources.GetInt(1) <> 0) Then
                result.IsBraced = BinaryResources.GetInt(0) <> 0
            Else
                result.IsBraced = BinaryResources.GetInt(1) <> 0
            End If
            ' Utilization receives the minimum link diameter, not a ratio. IsSlender gets the
            ' slot-0 flag when the actual diameter is at least that size (for example 10 against
            ' 8) and the slot-1 flag otherwise.
            result.Utilization = CDbl(ExamineMinShearRsize(Index, section, isSlab, project))
            If section.ShearRebar.Diameter >= result.Utilization Then
                result.IsSlender = BinaryResources.GetInt(0) <> 0
                Return
            End If
            result.IsSlender = BinaryResources.GetInt(1) <> 0
        End Sub

        ''' <summary>
        ''' Starts from the slot-1 flag and scans stages from the slot-1 index up to
        ''' GetNumberOfStages, but only when ExamineHighSeismicReinfRequire is set. The first stage
        ''' with EQ_Use set and EQ_ax equal to the slot-8 value switches the result to the slot-0
        ''' flag. Exit Try then leaves the loop and the Try block at once. Any exception, such as a
        ''' missing stage entry, is swallowed and the flag reached so far is returned.
        ''' </summary>
        Public Function ExamineIfHighSeismicApplies(ByRef design As SummaryTableBuilder.DesignSection) As Boolean
            Dim stage As Integer
            Dim applies As Boolean = BinaryResources.GetInt(1) <> 0
            Try
                If design.ExamineHighSeismicReinfRequire Then
                    For stage = BinaryResources.GetInt(1) To design.GetNumberOfStages() Step BinaryResources.GetInt(0)
                        ' EQ_ax is compared with exact Double equality, so a value that differs
                        ' only by rounding does not match.
                        If design.Stages(stage).EQ_Use And (design.Stages(stage).EQ_ax = BinaryResources.GetDouble(8)) = (BinaryResources.GetInt(1) <> 0) Then
                            applies = BinaryResources.GetInt(0) <> 0
                            Exit Try
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Return applies
        End Function

        ''' <summary>
        ''' Single-stage overload that changes the result only when ExamineHighSeismicReinfRequire
        ''' is False and this stage has EQ_Use set with EQ_ax equal to the slot-8 value. Because of
        ''' AndAlso, the stage is not read when the design flag is True.
        ''' </summary>
        Public Function ExamineIfHighSeismicApplies(ByRef design As SummaryTableBuilder.DesignSection, ByRef stage As StageListHelpers.StageSettings) As Boolean
            Dim applies As Boolean = BinaryResources.GetInt(1) <> 0
            If Not design.ExamineHighSeismicReinfRequire AndAlso (stage.EQ_Use And (stage.EQ_ax = BinaryResources.GetDouble(8)) = (BinaryResources.GetInt(1) <> 0)) Then
                applies = BinaryResources.GetInt(0) <> 0
            End If
            Return applies
        End Function

        ''' <summary>
        ''' Returns a minimum link diameter as a boxed Double. GFRP sections defer to
        ''' CodeSettings.CodeSetting.MinShearReinfSize. Otherwise ACI records get the slot-8 value
        ''' and EC2 slab cases a length from slot 111 converted by the Dx ratio. Every other case
        ''' leaves minSize at 0, which any non-negative diameter meets in ExamineSlabShearSpacing.
        ''' </summary>
        Public Function ExamineMinShearRsize(ByRef codeIndex As Integer, ByRef section As SectionModule.ConcreteSection, ByRef isSlab As Boolean, ByRef project As ProjectInfoHelper.ProjectInfo2) As Object
            Dim result As Object
            Dim minSize As Double
            If section.UseGFRP Then
                minSize = CodeSettings.CodeSetting.MinShearReinfSize(section, project)
                result = minSize
            Else
                If IsACI() Then
                    minSize = BinaryResources.GetDouble(8)
                ElseIf IsEC2() And (codeIndex = BinaryResources.GetInt(17)) = (BinaryResources.GetInt(1) <> 0) Then
                    If isSlab Then
                        minSize = BinaryResources.GetDouble(111) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                    End If
                ElseIf IsEC2() And codeIndex = BinaryResources.GetInt(17) Then
                    If isSlab Then
                        minSize = BinaryResources.GetDouble(111) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).Dx
                    End If
                End If
                result = minSize
            End If
            Return result
        End Function

        ''' <summary>
        ''' Computes a crack width as maximum crack spacing times mean strain difference times the
        ''' slot-86 factor. It appends a text trace to report and writes the outcome to passes. This
        ''' overload reads the allowed widths from design; the other overload takes them as
        ''' arguments.
        ''' </summary>
        Public Function CrackWidth(ByRef code As ConcreteCode, ByRef section As SectionModule.ConcreteSection, ByRef skipGeometry As Boolean, isTop As Boolean, ByRef stressFactor As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef longTerm As Boolean, ByRef report As String, ByRef passes As Boolean, ByRef design As SummaryTableBuilder.DesignSection, ByRef materials As MaterialRoutines.Material()) As Double
            Dim width, fck, fyk, fcm, fctm, fctEff, steelStress, k1, k2, k3, k4, kt As Double
            Dim stressScale As Double = BinaryResources.GetDouble(9)
            Dim lengthScale As Double = BinaryResources.GetDouble(9)
            fck = section.ConcreteStrength
            fyk = section.SteelYieldStrength
            Dim sectionWidth, totalHeight, effectiveDepth, cover, effectiveArea, barArea As Double
            Dim ec As Double = section.ElasticModulus
            ' The rebar material index is clamped to the last entry of materials, so an index past
            ' the end reads the final material; a negative index still throws.
            Dim es As Double = materials(Math.Min(section.RebarMatIndex, materials.GetUpperBound(BinaryResources.GetInt(1)))).ElasticModulus
            Dim rhoEff, alphaE, strainDiff, barDiameter As Double
            ' When skipGeometry is True, width, depths, cover, bar area and diameter all stay at
            ' 0. effectiveArea is then 0 and rhoEff becomes 0/0 = NaN, which carries through the
            ' strain and width. A NaN width fails the width ≤ allowed comparison.
            If Not skipGeometry Then
                sectionWidth = section.FlangeWidth
                totalHeight = section.Height
                If isTop Then
                    cover = section.RStop(BinaryResources.GetInt(1)).CentreCoord
                    barArea = section.RStop(BinaryResources.GetInt(1)).SteelArea
                    barDiameter = section.RStop(BinaryResources.GetInt(1)).Bar.Diameter
                Else
                    cover = section.RSbot(BinaryResources.GetInt(1)).CentreCoord
                    barArea = section.RSbot(BinaryResources.GetInt(1)).SteelArea
                    barDiameter = section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter
                End If
                ' effectiveDepth is measured from the top face, so totalHeight minus
                ' effectiveDepth later recovers the bar-centre coordinate used for the effective
                ' tension area. All lengths are then multiplied by project.Span, and the bar area
                ' by Span raised to the slot-11 power.
                effectiveDepth = totalHeight - cover
                sectionWidth *= project.Span
                effectiveDepth *= project.Span
                totalHeight *= project.Span
                cover *= project.Span
                barDiameter *= project.Span
                barArea *= project.Span ^ BinaryResources.GetDouble(11)
            End If
            ' Stresses and lengths are rescaled from the project's unit row to row slot 0 unless
            ' the unit system equals slot 3. Stresses use the d ratio and lengths the L ratio,
            ' with areas scaled by the length ratio raised to the slot-11 power. For example, a
            ' stress ratio of 0.0069 turns fck 4000 into 27.6.
            If project.UnitSystem <> BinaryResources.GetInt(3) Then
                stressScale = UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
                lengthScale = UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L
                ec *= stressScale
                es *= stressScale
                fck *= stressScale
                fyk *= stressScale
                sectionWidth *= lengthScale
                effectiveDepth *= lengthScale
                totalHeight *= lengthScale
                cover *= lengthScale
                barDiameter *= lengthScale
                barArea *= lengthScale ^ BinaryResources.GetDouble(11)
            End If
            Dim spacingMax, allowedWidth As Double
            Dim details As String
            ' details starts unassigned, and & treats an unassigned String as empty, so the trace
            ' begins with the first label. Each value is written with CStr, which uses the current
            ' culture's number format.
            details = details & TextDecoder.Decode("", 62761) & CStr(sectionWidth) & TextDecoder.Decode("", 61318)
            details = details & TextDecoder.Decode("", 61589) & CStr(effectiveDepth) & TextDecoder.Decode("", 61318)
            details = details & TextDecoder.Decode("", 61061) & CStr(totalHeight) & TextDecoder.Decode("", 61318)
            details = details & TextDecoder.Decode("", 63116) & CStr(cover) & TextDecoder.Decode("", 61318)
            details = details & TextDecoder.Decode("", 59621) & CStr(barDiameter) & TextDecoder.Decode("", 61318)
            details = details & TextDecoder.Decode("", 61143) & CStr(barArea) & TextDecoder.Decode("", 59294)
            ' The mean strength fcm is fck plus the slot-93 offset. Up to the slot-87 threshold,
            ' fctm is a power of fck; above it, fctm is a logarithm of the slot-9 value plus fcm
            ' over the slot-85 value. fctEff is then taken equal to fctm.
            fcm = fck + BinaryResources.GetDouble(93)
            details = details & TextDecoder.Decode("", 57709) & CStr(fcm) & TextDecoder.Decode("", 58374)
            If fck <= BinaryResources.GetDouble(87) Then
                fctm = BinaryResources.GetDouble(5) * fck ^ BinaryResources.GetDouble(431)
                details = details & TextDecoder.Decode("", 63505) & CStr(fctm) & TextDecoder.Decode("", 60719)
            Else
                fctm = BinaryResources.GetDouble(19) * Math.Log(BinaryResources.GetDouble(9) + fcm / BinaryResources.GetDouble(85))
                details = details & TextDecoder.Decode("", 62034) & CStr(fctm) & TextDecoder.Decode("", 57990)
            End If
            fctEff = fctm
            details &= TextDecoder.Decode("", 63173)
            ' Steel stress is stressFactor times SteelAreaFactor times fyk; for example 0.6 × 1 ×
            ' 500 = 300.
            steelStress = stressFactor * code.SteelAreaFactor * fyk
            details = details & TextDecoder.Decode("", 60223) & CStr(steelStress) & TextDecoder.Decode("", 58526)
            ' The effective tension area is the slot-101 factor times the section width times the
            ' bar-centre depth from the top (h − d). For example, a width of 1000 and h − d of 40
            ' give 40000 times that factor.
            effectiveArea = BinaryResources.GetDouble(101) * sectionWidth * (totalHeight - effectiveDepth)
            details = details & TextDecoder.Decode("", 63181) & CStr(effectiveArea) & TextDecoder.Decode("", 57460)
            rhoEff = barArea / effectiveArea
            details = details & TextDecoder.Decode("", 61075) & CStr(rhoEff) & TextDecoder.Decode("", 57876)
            alphaE = es / ec
            details = details & TextDecoder.Decode("", 59901) & CStr(alphaE) & TextDecoder.Decode("", 61790)
            If longTerm Then
                kt = code.LongTermStress
                allowedWidth = design.Crack_AllowWidth_LongTerm
                details = details & TextDecoder.Decode("", 60326) & CStr(kt) & TextDecoder.Decode("", 60128)
            Else
                kt = code.ShortTermStress
                allowedWidth = design.Crack_AllowWidth_ShortTerm
                details = details & TextDecoder.Decode("", 60326) & CStr(kt) & TextDecoder.Decode("", 57470)
            End If
            details &= TextDecoder.Decode("", 57876)
            ' The strain difference is (σs − kt·fctEff/ρ·(slot-9 value + αe·ρ)) / Es. It is then
            ' floored at the slot-111 fraction of σs/Es; for example, σs 300 and Es 200000 give a
            ' base ratio of 0.0015 before that fraction is applied.
            strainDiff = (steelStress - kt * fctEff / rhoEff * (BinaryResources.GetDouble(9) + alphaE * rhoEff)) / es
            details &= TextDecoder.Decode("", 60335)
            details = details & TextDecoder.Decode("", 61240) & CStr(strainDiff) & TextDecoder.Decode("", 57876)
            Dim minStrain As Double = BinaryResources.GetDouble(111) * steelStress / es
            details = details & TextDecoder.Decode("", 58959) & CStr(minStrain) & TextDecoder.Decode("", 57876)
            If strainDiff < minStrain Then
                strainDiff = minStrain
                details = details & TextDecoder.Decode("", 61240) & CStr(strainDiff) & TextDecoder.Decode("", 57876)
            End If
            details &= TextDecoder.Decode("", 57876)
            k1 = code.ShrinkageK1
            k2 = code.ShrinkageK2
            k3 = code.ShrinkageK3
            k4 = code.ShrinkageK4
            details = details & TextDecoder.Decode("", 59792) & CStr(k1) & TextDecoder.Decode("", 57876)
            details = details & TextDecoder.Decode("", 61223) & CStr(k2) & TextDecoder.Decode("", 57876)
            details = details & TextDecoder.Decode("", 60355) & CStr(k3) & TextDecoder.Decode("", 57876)
            details = details & TextDecoder.Decode("", 62514) & CStr(k4) & TextDecoder.Decode("", 57876)
            details = details & TextDecoder.Decode("", 60018) & CStr(cover) & TextDecoder.Decode("", 59759)
            details = details & TextDecoder.Decode("", 59647) & CStr(barDiameter) & TextDecoder.Decode("", 63194)
            ' The maximum crack spacing is k3·cover + k1·k2·k4·φ/ρ. For example, cover 40, φ 16, ρ
            ' 0.02, k3 = 3 and k1·k2·k4 = 0.2 give 120 + 160 = 280.
            spacingMax = k3 * cover + k1 * k2 * k4 * barDiameter / rhoEff
            details = details & TextDecoder.Decode("", 62392) & CStr(spacingMax) & TextDecoder.Decode("", 63194)
            width = spacingMax * strainDiff
            ' passes receives the slot-0 flag when the width is at most the allowed width and the
            ' slot-1 flag otherwise; equality counts as within the limit.
            width *= BinaryResources.GetDouble(86)
            details = details & TextDecoder.Decode("", 62447) & CStr(width) & TextDecoder.Decode("", 60666)
            If width <= allowedWidth Then
                passes = BinaryResources.GetInt(0) <> 0
                details = details & TextDecoder.Decode("", 59061) & CStr(allowedWidth) & TextDecoder.Decode("", 60271)
            Else
                passes = BinaryResources.GetInt(1) <> 0
                details = details & TextDecoder.Decode("", 60187) & CStr(allowedWidth) & TextDecoder.Decode("", 61218)
            End If
            ' report is appended to rather than replaced, so repeated calls with the same string
            ' build up successive traces.
            report &= details
            Return width
        End Function

        ''' <summary>
        ''' Same calculation as the previous overload, except that the allowed widths come from
        ''' allowedLongTerm and allowedShortTerm instead of a design section. The trace also uses a
        ''' different set of TextDecoder keys. ExamineCrackWidthsSlab calls this form.
        ''' </summary>
        Public Function CrackWidth(ByRef code As ConcreteCode, ByRef section As SectionModule.ConcreteSection, ByRef skipGeometry As Boolean, isTop As Boolean, ByRef stressFactor As Double, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef longTerm As Boolean, ByRef report As String, ByRef passes As Boolean, ByRef allowedLongTerm As Double, ByRef allowedShortTerm As Double, ByRef materials As MaterialRoutines.Material()) As Double
            Dim width, fck, fyk, fcm, fctm, fctEff, steelStress, k1, k2, k3, k4, kt As Double
            Dim stressScale As Double = BinaryResources.GetDouble(9)
            Dim lengthScale As Double = BinaryResources.GetDouble(9)
            fck = section.ConcreteStrength
            fyk = section.SteelYieldStrength
            Dim sectionWidth, totalHeight, effectiveDepth, cover, effectiveArea, barArea As Double
            Dim ec As Double = section.ElasticModulus
            Dim es As Double = materials(Math.Min(section.RebarMatIndex, materials.GetUpperBound(BinaryResources.GetInt(1)))).ElasticModulus
            Dim rhoEff, alphaE, strainDiff, barDiameter As Double
            ' When skipGeometry is True, the same zero-geometry path applies: rhoEff is NaN and
            ' the width fails the comparison.
            If Not skipGeometry Then
                sectionWidth = section.FlangeWidth
                totalHeight = section.Height
                If isTop Then
                    cover = section.RStop(BinaryResources.GetInt(1)).CentreCoord
                    barArea = section.RStop(BinaryResources.GetInt(1)).SteelArea
                    barDiameter = section.RStop(BinaryResources.GetInt(1)).Bar.Diameter
                Else
                    cover = section.RSbot(BinaryResources.GetInt(1)).CentreCoord
                    barArea = section.RSbot(BinaryResources.GetInt(1)).SteelArea
                    barDiameter = section.RSbot(BinaryResources.GetInt(1)).Bar.Diameter
                End If
                effectiveDepth = totalHeight - cover
                sectionWidth *= project.Span
                effectiveDepth *= project.Span
                totalHeight *= project.Span
                cover *= project.Span
                barDiameter *= project.Span
                barArea *= project.Span ^ BinaryResources.GetDouble(11)
            End If
            ' The same unit rescaling as the other overload: a d ratio for stresses and an L ratio
            ' for lengths, unless the unit system equals slot 3.
            If project.UnitSystem <> BinaryResources.GetInt(3) Then
                stressScale = UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d
                lengthScale = UnitConversions.MaterialTable(project.UnitSystem - BinaryResources.GetInt(0)).L / UnitConversions.MaterialTable(BinaryResources.GetInt(0)).L
                ec *= stressScale
                es *= stressScale
                fck *= stressScale
                fyk *= stressScale
                sectionWidth *= lengthScale
                effectiveDepth *= lengthScale
                totalHeight *= lengthScale
                cover *= lengthScale
                barDiameter *= lengthScale
                barArea *= lengthScale ^ BinaryResources.GetDouble(11)
            End If
            Dim spacingMax, allowedWidth As Double
            Dim details As String
            details = details & TextDecoder.Decode("", 58694) & CStr(sectionWidth) & TextDecoder.Decode("", 61120)
            details = details & TextDecoder.Decode("", 59027) & CStr(effectiveDepth) & TextDecoder.Decode("", 61120)
            details = details & TextDecoder.Decode("", 63472) & CStr(totalHeight) & TextDecoder.Decode("", 61120)
            details = details & TextDecoder.Decode("", 57471) & CStr(cover) & TextDecoder.Decode("", 61120)
            details = details & TextDecoder.Decode("", 63194) & CStr(barDiameter) & TextDecoder.Decode("", 61120)
            details = details & TextDecoder.Decode("", 62524) & CStr(barArea) & TextDecoder.Decode("", 62489)
            ' The fcm offset and the two-regime fctm formula are identical to the other overload,
            ' so a change to one belongs in both.
            fcm = fck + BinaryResources.GetDouble(93)
            details = details & TextDecoder.Decode("", 61172) & CStr(fcm) & TextDecoder.Decode("", 63059)
            If fck <= BinaryResources.GetDouble(87) Then
                fctm = BinaryResources.GetDouble(5) * fck ^ BinaryResources.GetDouble(431)
                details = details & TextDecoder.Decode("", 57627) & CStr(fctm) & TextDecoder.Decode("", 58598)
            Else
                fctm = BinaryResources.GetDouble(19) * Math.Log(BinaryResources.GetDouble(9) + fcm / BinaryResources.GetDouble(85))
                details = details & TextDecoder.Decode("", 60134) & CStr(fctm) & TextDecoder.Decode("", 62306)
            End If
            fctEff = fctm
            details &= TextDecoder.Decode("", 63014)
            steelStress = stressFactor * code.SteelAreaFactor * fyk
            details = details & TextDecoder.Decode("", 58569) & CStr(steelStress) & TextDecoder.Decode("", 58950)
            effectiveArea = BinaryResources.GetDouble(101) * sectionWidth * (totalHeight - effectiveDepth)
            details = details & TextDecoder.Decode("", 58397) & CStr(effectiveArea) & TextDecoder.Decode("", 62978)
            rhoEff = barArea / effectiveArea
            details = details & TextDecoder.Decode("", 62504) & CStr(rhoEff) & TextDecoder.Decode("", 59205)
            alphaE = es / ec
            details = details & TextDecoder.Decode("", 62219) & CStr(alphaE) & TextDecoder.Decode("", 62372)
            If longTerm Then
                kt = code.LongTermStress
                allowedWidth = allowedLongTerm
                details = details & TextDecoder.Decode("", 62162) & CStr(kt) & TextDecoder.Decode("", 57979)
            Else
                kt = code.ShortTermStress
                allowedWidth = allowedShortTerm
                details = details & TextDecoder.Decode("", 62162) & CStr(kt) & TextDecoder.Decode("", 62498)
            End If
            details &= TextDecoder.Decode("", 59205)
            ' The floor on the strain difference follows on the next lines, as in the first
            ' overload.
            strainDiff = (steelStress - kt * fctEff / rhoEff * (BinaryResources.GetDouble(9) + alphaE * rhoEff)) / es
            details &= TextDecoder.Decode("", 60364)
            details = details & TextDecoder.Decode("", 61767) & CStr(strainDiff) & TextDecoder.Decode("", 59205)
            Dim minStrain As Double = BinaryResources.GetDouble(111) * steelStress / es
            details = details & TextDecoder.Decode("", 62342) & CStr(minStrain) & TextDecoder.Decode("", 59205)
            If strainDiff < minStrain Then
                strainDiff = minStrain
                details = details & TextDecoder.Decode("", 61767) & CStr(strainDiff) & TextDecoder.Decode("", 59205)
            End If
            details &= TextDecoder.Decode("", 59205)
            k1 = code.ShrinkageK1
            k2 = code.ShrinkageK2
            k3 = code.ShrinkageK3
            k4 = code.ShrinkageK4
            details = details & TextDecoder.Decode("", 63479) & CStr(k1) & TextDecoder.Decode("", 59205)
            details = details & TextDecoder.Decode("", 60460) & CStr(k2) & TextDecoder.Decode("", 59205)
            details = details & TextDecoder.Decode("", 58058) & CStr(k3) & TextDecoder.Decode("", 59205)
            details = details & TextDecoder.Decode("", 57705) & CStr(k4) & TextDecoder.Decode("", 59205)
            details = details & TextDecoder.Decode("", 62227) & CStr(cover) & TextDecoder.Decode("", 58836)
            details = details & TextDecoder.Decode("", 60259) & CStr(barDiameter) & TextDecoder.Decode("", 62628)
            ' The spacing formula and the slot-86 width factor match the first overload.
            spacingMax = k3 * cover + k1 * k2 * k4 * barDiameter / rhoEff
            details = details & TextDecoder.Decode("", 57921) & CStr(spacingMax) & TextDecoder.Decode("", 62628)
            width = spacingMax * strainDiff
            width *= BinaryResources.GetDouble(86)
            details = details & TextDecoder.Decode("", 63291) & CStr(width) & TextDecoder.Decode("", 62386)
            ' The pass test is inclusive here as well, so a width equal to the allowed value
            ' passes.
            If width <= allowedWidth Then
                passes = BinaryResources.GetInt(0) <> 0
                details = details & TextDecoder.Decode("", 58799) & CStr(allowedWidth) & TextDecoder.Decode("", 59909)
            Else
                passes = BinaryResources.GetInt(1) <> 0
                details = details & TextDecoder.Decode("", 59919) & CStr(allowedWidth) & TextDecoder.Decode("", 59732)
            End If
            ' The trace is appended to the caller's report string.
            report &= details
            Return width
        End Function

        ''' <summary>
        ''' Picks the stage row with the largest Axial value, using a strict comparison so that ties
        ''' keep the earliest row. The sign of that row's MomentX chooses the top or bottom face. It
        ''' then runs the crack-width check with maxAxial as stressFactor and packs the outcome into
        ''' result.
        ''' </summary>
        Public Sub ExamineCrackWidthsSlab(ByRef section As SectionModule.ConcreteSection, ByRef loads As BeamLoadFunctions.BeamLoad(), ByRef result As SlabDesign.ConcreteCheckResults, ByRef stageResults As SlabDesign.ConcreteCheckResults(), ByRef code As ConcreteCode, ByRef skipGeometry As Boolean, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef longTerm As Boolean, ByRef allowedLongTerm As Double, ByRef allowedShortTerm As Double, ByRef materials As MaterialRoutines.Material())
            Dim isTop As Boolean = BinaryResources.GetInt(1) <> 0
            Dim row As Integer
            Dim maxAxial, width As Double
            Dim passes As Boolean
            For row = BinaryResources.GetInt(1) To stageResults.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' maxAxial starts at 0, so rows with zero or negative Axial never win. If no row
                ' is positive, stressFactor stays 0 and isTop keeps its initial slot-1 flag.
                If stageResults(row).Axial > maxAxial Then
                    maxAxial = stageResults(row).Axial
                    ' A MomentX at or above the slot-8 value sets isTop to the slot-0 flag,
                    ' otherwise the slot-1 flag. loads is indexed with the stageResults row, so it
                    ' needs at least as many entries as stageResults.
                    If loads(row).MomentX >= BinaryResources.GetDouble(8) Then
                        isTop = BinaryResources.GetInt(0) <> 0
                    Else
                        isTop = BinaryResources.GetInt(1) <> 0
                    End If
                End If
            Next
            ' maxAxial goes in as stressFactor, so the steel stress inside CrackWidth becomes
            ' maxAxial times SteelAreaFactor times fyk.
            width = CrackWidth(code, section, skipGeometry, isTop, maxAxial, project, longTerm, report, passes, allowedLongTerm, allowedShortTerm, materials)
            ' The outcome goes into general-purpose fields. IsOverstressed always receives the
            ' slot-0 flag, IsSafe the chosen face, IsReinforced the pass flag and Margin the
            ' computed width.
            result.IsOverstressed = BinaryResources.GetInt(0) <> 0
            result.IsSafe = isTop
            result.IsReinforced = passes
            result.Margin = width
        End Sub
    End Class
End Module
