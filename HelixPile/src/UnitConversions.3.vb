' Builds a table of per-unit-system scale factors and turns pairs of its entries into conversion
' factors between unit systems. SetNewUnitConversions resizes the caller's array and fills one
' entry per unit system with Double factors and integer settings read from BinaryResources. The
' DetermineUnitConvertor family divides a target entry's factor by the source entry's factor,
' either for every Double field at once or for one quantity. The integer overloads look both
' entries up in MaterialTable, using the unit number less an offset. UnitsConvertArray then
' applies one such factor to an array in place, with optional rounding.
Partial Module UnitConversions
    ' The unit system whose stresses are in kPa (SI, 3), that the soil descriptions convert to
    ' (DetermineUnitConvertorStress(project system, AtmosphericPressure)).
    Public Const AtmosphericPressure As Integer = 3

    ''' <summary>
    ''' Resizes units to a count read from BinaryResources and writes one block of fields per unit
    ''' system. units is ByRef because ReDim Preserve allocates a new array, and only a ByRef
    ''' parameter hands that new array back to the caller. Elements that already existed keep their
    ''' values through the resize, and each block then overwrites only the fields it assigns.
    ''' </summary>
    Public Sub SetNewUnitConversions(ByRef units As UnitConversion())


        Dim unitIndex As Integer = BinaryResources.GetInt(1)

        ' VB declares arrays by their last index, hence the count minus one. Every unitIndex read
        ' below must fall within 0 to this bound, or the assignment after it fails.
        ReDim Preserve units(BinaryResources.GetInt(18) - 1)

        ' Each block first picks its entry through a lookup and then fills it field by field. If
        ' two lookups returned the same index, the later block would overwrite the earlier one.
        unitIndex = BinaryResources.GetInt(1)
        ' Each Double field holds this unit system's scale for one quantity. Only its size
        ' relative to the same field in other entries matters, because every converter below
        ' divides a target entry's field by the source entry's.
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(3416)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(3417)
        ' D and Dx read the same resource key, so in this entry they always hold the same factor.
        units(unitIndex).D = BinaryResources.GetDouble(627)
        units(unitIndex).Dx = BinaryResources.GetDouble(627)
        units(unitIndex).Area = BinaryResources.GetDouble(1893)
        units(unitIndex).E = BinaryResources.GetDouble(3418)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(3419)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(3420)
        units(unitIndex).Gravity = BinaryResources.GetDouble(3320)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(3421)
        units(unitIndex).L = BinaryResources.GetDouble(448)
        units(unitIndex).Moment = BinaryResources.GetDouble(3422)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(3423)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(3424)
        units(unitIndex).Weight = BinaryResources.GetDouble(3425)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(3420)
        units(unitIndex).FrictionFactor = BinaryResources.GetDouble(3427)

        ' The integer fields are settings, not scale factors. DetermineUnitConvertor never divides
        ' them, so its result simply carries the source entry's values for them.
        units(unitIndex).m = BinaryResources.GetInt(2)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(15)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)

        ' Every Double field in this block reads the same resource key, so all of this entry's
        ' factors are equal to one another.
        unitIndex = BinaryResources.GetInt(0)
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(9)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(9)
        units(unitIndex).D = BinaryResources.GetDouble(9)
        units(unitIndex).Dx = BinaryResources.GetDouble(9)
        units(unitIndex).Area = BinaryResources.GetDouble(9)
        units(unitIndex).E = BinaryResources.GetDouble(9)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(9)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Gravity = BinaryResources.GetDouble(9)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(9)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(9)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(9)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Weight = BinaryResources.GetDouble(9)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(9)
        units(unitIndex).FrictionFactor = BinaryResources.GetDouble(9)

        units(unitIndex).m = BinaryResources.GetInt(3)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(15)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)

        unitIndex = BinaryResources.GetInt(3)
        ' From this block on, Area is not assigned. These entries keep the Area value preserved by
        ' the ReDim, or the element's default if the ReDim added it, and the Area ratio in
        ' DetermineUnitConvertor divides whatever is stored there.
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(241)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(240)
        units(unitIndex).D = BinaryResources.GetDouble(16)
        units(unitIndex).Dx = BinaryResources.GetDouble(16)
        units(unitIndex).E = BinaryResources.GetDouble(9)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(240)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Gravity = BinaryResources.GetDouble(240)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(3428)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(240)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(240)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(3429)
        units(unitIndex).Weight = BinaryResources.GetDouble(240)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(86)
        ' FrictionFactor is copied from PoissonRatio rather than read, so this line must stay
        ' after the PoissonRatio assignment. Placed above it, the entry would keep its previous
        ' FrictionFactor.
        units(unitIndex).FrictionFactor = units(unitIndex).PoissonRatio

        units(unitIndex).m = BinaryResources.GetInt(3)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(15)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)

        unitIndex = BinaryResources.GetInt(2)
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(9)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(885)
        units(unitIndex).D = BinaryResources.GetDouble(9)
        units(unitIndex).Dx = BinaryResources.GetDouble(9)
        units(unitIndex).E = BinaryResources.GetDouble(1635)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(885)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(3430)
        units(unitIndex).Gravity = BinaryResources.GetDouble(885)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(9)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(885)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(885)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Weight = BinaryResources.GetDouble(885)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(885)
        units(unitIndex).FrictionFactor = units(unitIndex).PoissonRatio

        ' The integer settings of this entry match the neighbouring blocks except k and o, which
        ' read different keys here.
        units(unitIndex).m = BinaryResources.GetInt(3)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(3)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(2)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)


        ' Here E and DensityFactor share one key, and most other non-length fields share another.
        ' PressureRatio and the length-type fields read their own keys.
        unitIndex = BinaryResources.GetInt(15)
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(9)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(1635)
        units(unitIndex).D = BinaryResources.GetDouble(9)
        units(unitIndex).Dx = BinaryResources.GetDouble(9)
        units(unitIndex).E = BinaryResources.GetDouble(3431)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(1635)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(3431)
        units(unitIndex).Gravity = BinaryResources.GetDouble(1635)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(9)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(1635)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(1635)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Weight = BinaryResources.GetDouble(1635)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(3432)
        units(unitIndex).FrictionFactor = units(unitIndex).PoissonRatio

        units(unitIndex).m = BinaryResources.GetInt(3)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(15)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)


        ' Besides its own length, area and energy factors, this entry reads different keys for m,
        ' p, i, j, r, Code11 and o than the usual pattern does.
        unitIndex = BinaryResources.GetInt(16)
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(236)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(9)
        units(unitIndex).D = BinaryResources.GetDouble(88)
        units(unitIndex).Dx = BinaryResources.GetDouble(88)
        units(unitIndex).E = BinaryResources.GetDouble(9)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(9)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Gravity = BinaryResources.GetDouble(9)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(308)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(9)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(9)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(320)
        units(unitIndex).Weight = BinaryResources.GetDouble(9)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(9)
        units(unitIndex).FrictionFactor = units(unitIndex).PoissonRatio

        units(unitIndex).m = BinaryResources.GetInt(19)
        units(unitIndex).p = BinaryResources.GetInt(17)
        units(unitIndex).i = BinaryResources.GetInt(17)
        units(unitIndex).j = BinaryResources.GetInt(17)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(17)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(2)
        units(unitIndex).Code11 = BinaryResources.GetInt(17)
        units(unitIndex).t = BinaryResources.GetInt(3)

        ' Matches the block at GetInt(3) in the length, area, section and energy factors and in
        ' every integer setting. PoissonRatio, Gravity, Moment, SectionModulus, Weight and
        ' PressureRatio read different keys here, so ratios between these two entries can differ
        ' only in those fields and in FrictionFactor, which follows PoissonRatio.
        unitIndex = BinaryResources.GetInt(17)
        units(unitIndex).CrossSectionArea = BinaryResources.GetDouble(241)
        units(unitIndex).CohesionCoefficient = BinaryResources.GetDouble(240)
        units(unitIndex).D = BinaryResources.GetDouble(16)
        units(unitIndex).Dx = BinaryResources.GetDouble(16)
        units(unitIndex).E = BinaryResources.GetDouble(9)
        units(unitIndex).PoissonRatio = BinaryResources.GetDouble(9)
        units(unitIndex).DensityFactor = BinaryResources.GetDouble(9)
        units(unitIndex).Gravity = BinaryResources.GetDouble(9)
        units(unitIndex).SecondMoment = BinaryResources.GetDouble(3428)
        units(unitIndex).L = BinaryResources.GetDouble(9)
        units(unitIndex).Moment = BinaryResources.GetDouble(9)
        units(unitIndex).SectionModulus = BinaryResources.GetDouble(9)
        units(unitIndex).EnergyFactor = BinaryResources.GetDouble(3429)
        units(unitIndex).Weight = BinaryResources.GetDouble(9)
        units(unitIndex).PressureRatio = BinaryResources.GetDouble(9)
        units(unitIndex).FrictionFactor = units(unitIndex).PoissonRatio

        units(unitIndex).m = BinaryResources.GetInt(3)
        units(unitIndex).p = BinaryResources.GetInt(2)
        units(unitIndex).i = BinaryResources.GetInt(2)
        units(unitIndex).j = BinaryResources.GetInt(2)
        units(unitIndex).ModulusDigits = BinaryResources.GetInt(0)
        units(unitIndex).rF = BinaryResources.GetInt(2)
        units(unitIndex).n = BinaryResources.GetInt(0)
        units(unitIndex).k = BinaryResources.GetInt(2)
        units(unitIndex).r = BinaryResources.GetInt(0)
        units(unitIndex).h = BinaryResources.GetInt(2)
        units(unitIndex).q = BinaryResources.GetInt(3)
        units(unitIndex).o = BinaryResources.GetInt(15)
        units(unitIndex).Code11 = BinaryResources.GetInt(0)
        units(unitIndex).t = BinaryResources.GetInt(3)


    End Sub

    ''' <summary>
    ''' Produces a full converter in which each Double field is the target factor divided by the
    ''' source factor. A value held in source units is converted by multiplying it by the matching
    ''' field. For example, a target L of 1000 over a source L of 1 gives 1000, so a length of 2.5
    ''' becomes 2500. Double division does not throw: a zero source field gives Infinity, or NaN
    ''' when the target field is zero as well.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As UnitConversion

        'Below is the converter from sourceUnit -> targetUnit units

        DetermineUnitConvertor = sourceUnit

        ' Assignments inside With go to the function's result. Any field not listed here,
        ' including all the integer settings, keeps the value taken from sourceUnit.
        With DetermineUnitConvertor

            .CrossSectionArea = targetUnit.CrossSectionArea / sourceUnit.CrossSectionArea
            .CohesionCoefficient = targetUnit.CohesionCoefficient / sourceUnit.CohesionCoefficient
            .D = targetUnit.D / sourceUnit.D
            .Dx = targetUnit.Dx / sourceUnit.Dx
            .Area = targetUnit.Area / sourceUnit.Area
            .E = targetUnit.E / sourceUnit.E
            .PoissonRatio = targetUnit.PoissonRatio / sourceUnit.PoissonRatio
            .DensityFactor = targetUnit.DensityFactor / sourceUnit.DensityFactor
            .Gravity = targetUnit.Gravity / sourceUnit.Gravity
            .SecondMoment = targetUnit.SecondMoment / sourceUnit.SecondMoment
            .L = targetUnit.L / sourceUnit.L
            .Moment = targetUnit.Moment / sourceUnit.Moment
            .SectionModulus = targetUnit.SectionModulus / sourceUnit.SectionModulus
            .EnergyFactor = targetUnit.EnergyFactor / sourceUnit.EnergyFactor
            .Weight = targetUnit.Weight / sourceUnit.Weight
            .PressureRatio = targetUnit.PressureRatio / sourceUnit.PressureRatio
            .FrictionFactor = targetUnit.FrictionFactor / sourceUnit.FrictionFactor


        End With


    End Function
    ''' <summary>
    ''' The unit numbers become MaterialTable positions by subtracting an offset read from
    ''' BinaryResources. The converter is therefore built from MaterialTable entries, not from the
    ''' array passed to SetNewUnitConversions, and both numbers must map to entries that exist
    ''' there.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As UnitConversion

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertor(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))
    End Function

    ''' <summary>
    ''' Returns only the SectionModulus ratio, the same value DetermineUnitConvertor would put in
    ''' that field, without building a whole converter. For example, a target of 1 over a source of
    ''' 1000 gives 0.001.
    ''' </summary>
    Public Function DetermineUnitConvertorStress(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double
        Return targetUnit.SectionModulus / sourceUnit.SectionModulus
    End Function
    ''' <summary>
    ''' Uses the same unit-number offset as the other integer overloads, so stress conversion by
    ''' number reads the same MaterialTable entries as DetermineUnitConvertor does.
    ''' </summary>
    Public Function DetermineUnitConvertorStress(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorStress(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function

    ''' <summary>
    ''' Maps both unit numbers into MaterialTable with the shared offset and hands the two entries
    ''' to the overload that divides PoissonRatio.
    ''' </summary>
    Public Function DetermineUnitConvertorForce(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorForce(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function
    ''' <summary>
    ''' The force factor is the PoissonRatio ratio. Between two entries that copy FrictionFactor
    ''' from PoissonRatio, it also equals the FrictionFactor ratio of DetermineUnitConvertor.
    ''' </summary>
    Public Function DetermineUnitConvertorForce(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double

        Return targetUnit.PoissonRatio / sourceUnit.PoissonRatio

    End Function
    ''' <summary>
    ''' The factor for Fy comes from the DensityFactor field, the same ratio DetermineUnitConvertor
    ''' stores under DensityFactor.
    ''' </summary>
    Public Function DetermineUnitConvertorFy(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double

        Return targetUnit.DensityFactor / sourceUnit.DensityFactor

    End Function

    ''' <summary>
    ''' Maps both unit numbers into MaterialTable with the shared offset before dividing their
    ''' CohesionCoefficient fields.
    ''' </summary>
    Public Function DetermineUnitConvertorCohesion(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorCohesion(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function
    ''' <summary>
    ''' Equals the CohesionCoefficient field of a full DetermineUnitConvertor result for the same
    ''' two entries. A zero source field gives Infinity or NaN rather than an exception.
    ''' </summary>
    Public Function DetermineUnitConvertorCohesion(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double


        Return targetUnit.CohesionCoefficient / sourceUnit.CohesionCoefficient

    End Function


    ''' <summary>
    ''' Maps both unit numbers into MaterialTable with the shared offset and hands the entries to
    ''' the overload that divides their Gravity fields.
    ''' </summary>
    Public Function DetermineUnitConvertorDensity(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorDensity(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function

    ''' <summary>
    ''' The density factor is taken from the Gravity field, not from DensityFactor, which is the
    ''' field DetermineUnitConvertorFy divides.
    ''' </summary>
    Public Function DetermineUnitConvertorDensity(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double

        Return targetUnit.Gravity / sourceUnit.Gravity

    End Function

    ''' <summary>
    ''' Maps both unit numbers into MaterialTable with the shared offset and hands the entries to
    ''' the overload that divides their L fields.
    ''' </summary>
    Public Function DetermineUnitConvertorLength(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorLength(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function
    ''' <summary>
    ''' Ratio of the L fields. A target L of 1 over a source L of 1000 gives 0.001, so 2500 in
    ''' source units becomes 2.5.
    ''' </summary>
    Public Function DetermineUnitConvertorLength(ByRef targetUnit As UnitConversion, ByRef sourceUnit As UnitConversion) As Double

        Return targetUnit.L / sourceUnit.L

    End Function
    ''' <summary>
    ''' Maps both unit numbers into MaterialTable with the shared offset and divides their
    ''' DensityFactor fields through the overload above.
    ''' </summary>
    Public Function DetermineUnitConvertorFy(ByRef targetUnit As Integer, ByRef sourceUnit As Integer) As Double

        'Below is the converter from sourceUnit -> targetUnit units

        Return DetermineUnitConvertorFy(MaterialTable(targetUnit - BinaryResources.GetInt(0)), MaterialTable(sourceUnit - BinaryResources.GetInt(0)))

    End Function

    ''' <summary>
    ''' Multiplies the elements in the loop's range by factor and, when roundValues is set, rounds
    ''' them to decimals places. factor, decimals and roundValues are ByRef but only read. The
    ''' loop's start and step, and the dimension whose upper bound ends it, all come from resource
    ''' lookups.
    ''' </summary>
    Public Sub UnitsConvertArray(ByVal values() As Double, ByRef factor As Double, ByRef decimals As Integer, ByRef roundValues As Boolean)
        ' An array of Nothing is left as it is, and the method returns without any change.
        If Not values Is Nothing Then
            'convert only for display purposes
            For i As Integer = BinaryResources.GetInt(1) To values.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' Scales in place. values is passed ByVal, but for an array that copies only the
                ' reference, so the caller sees every changed element.
                values(i) *= factor

            Next
            ' Rounding is a second pass, run after every element has been scaled, so each value is
            ' rounded once from its converted value. With roundValues False, the full-precision
            ' products are kept.
            If roundValues Then
                For i As Integer = BinaryResources.GetInt(1) To values.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' Math.Round with a digit count rounds halves to even by default, so at 0
                    ' decimals 2.5 gives 2 and 3.5 gives 4. A decimals value outside 0 to 15 makes
                    ' Math.Round throw ArgumentOutOfRangeException.
                    values(i) = Math.Round(values(i), decimals)
                Next
            End If
        End If

    End Sub

End Module
