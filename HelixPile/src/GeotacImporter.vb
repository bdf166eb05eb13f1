' Holds one triaxial test record, with its instrument setup, per-reading data, failure summary,
' density values and estimate options, and offers three operations on it. ModifyUnits multiplies
' stored geometry, calibration, stress and per-reading values by factors taken from a
' UnitConversion. Clone builds a field-by-field copy with its own readings list, and CopyTo hands
' that copy back through a ByRef argument. WriteToXML writes every scalar field, then each
' reading, inside one XML element. All fields are public and mutable, so callers can change them
' freely between these calls.
Partial Module GeotacImporter

    ''' <summary>
    ''' Built once, when the module is first touched, and shared by every caller; its constructor
    ''' argument comes from BinaryResources.GetInt(0), whose value is not shown here.
    ''' </summary>
    Public DefaultSettings As New GeotacImporter.TriaxialStrengthEstimateSettings(BinaryResources.GetInt(0))

    Partial Public Class TriaxialTest
        ''' <summary>
        ''' Name, like every field below, is copied by Clone and written by WriteToXML; only the
        ''' fields noted as scaled are touched by ModifyUnits.
        ''' </summary>
        Public Name As String
        Public Specimen As String
        Public SpecimenInitialStress As Double
        ''' <summary>
        ''' Diameter and Height are rescaled with the U.D factor in ModifyUnits, while Depth uses
        ''' U.L instead, so the two groups can end up in different length units.
        ''' </summary>
        Public Diameter As Double
        Public Piston_Correction As Double
        Public StartTime As Date
        Public SampleNo As String
        Public Depth As Double
        Public Height As Double
        Public Comments As String
        ''' <summary>
        ''' The default comes from a resource value. ModifyUnits never updates this field, so after
        ''' rescaling it still holds whatever it held before; callers that rely on it must set it
        ''' themselves.
        ''' </summary>
        Public UnitSystem As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' These four flags are only copied and written in this class; nothing here reads them to
        ''' decide anything.
        ''' </summary>
        Public Include_InGraphs As Boolean
        Public Include_InStats As Boolean
        Public Include_InReports As Boolean
        Public Include_InAll As Boolean

        ''' <summary>
        ''' Channels Used
        ''' </summary>
        ''' <remarks></remarks>
        Public ID_LoadCell As String
        Public ID_DCDT As String
        Public ID_PorePress As String
        Public ID_CellPress As String
        Public ID_LoadFrameEncoder As String

        ''' <summary>
        ''' Calibration
        ''' </summary>
        ''' <remarks></remarks>
        Public CAL_LoadCell As Double
        ''' <summary>
        ''' The calibration factors are rescaled in ModifyUnits, pressures with SectionModulus and
        ''' displacements with D.
        ''' </summary>
        Public CAL_DCDT As Double
        Public CAL_PorePress As Double
        Public CAL_CellPress As Double
        Public CAL_LoadFrameEncoder As Double

        ''' <summary>
        ''' EXCITATION
        ''' </summary>
        ''' <remarks></remarks>
        Public EX_LoadCell As Double
        ''' <summary>
        ''' The excitation and zero groups are copied and written but never rescaled, so they stay
        ''' in the units they were loaded with.
        ''' </summary>
        Public EX_DCDT As Double
        Public EX_PorePress As Double
        Public EX_CellPress As Double

        ''' <summary>
        ''' ZERO
        ''' </summary>
        ''' <remarks></remarks>
        Public Zero_LoadCell As Double
        Public Zero_DCDT As Double
        Public Zero_PorePress As Double
        Public Zero_CellPress As Double

        ''' <summary>
        ''' CYCLE EXTREMA
        ''' </summary>
        ''' <remarks></remarks>
        Public MIN_LoadCell As Double
        ''' <summary>
        ''' Cycle minima and maxima are also left untouched by ModifyUnits.
        ''' </summary>
        Public MIN_DCDT As Double
        Public MIN_PorePress As Double
        Public MIN_CellPress As Double
        Public MIN_LoadFrame As Double
        Public MAX_LoadCell As Double
        Public MAX_DCDT As Double
        Public MAX_PorePress As Double
        Public MAX_CellPress As Double
        Public MAX_LoadFrame As Double

        ''' <summary>
        ''' Summary Output Variables
        ''' </summary>
        ''' <remarks></remarks>
        Public Readings As New List(Of GeotacImporter.TriaxialInstrumentReading)
        ''' <summary>
        ''' cycle Number
        ''' </summary>
        ''' <remarks></remarks>
        Public FailureIndex As Double
        ''' <summary>
        ''' deviator stress at failure
        ''' </summary>
        ''' <remarks></remarks>
        Public DeviatorStress As Double
        ''' <summary>
        ''' mean normal effective stress at failure
        ''' </summary>
        ''' <remarks></remarks>
        Public Constants As Double
        ''' <summary>
        ''' Both effective principal stresses at failure are treated as stresses and rescaled with
        ''' SectionModulus.
        ''' </summary>
        Public EffectiveStress1AtFailure As Double
        Public EffectiveStress3AtFailure As Double
        ''' <summary>
        ''' pore pressure at failure
        ''' </summary>
        ''' <remarks></remarks>
        Public PoreAtFailure As Double
        ''' <summary>
        ''' Rescaled with SectionModulus like the other failure stresses.
        ''' </summary>
        Public ExcessPoreAtFailure As Double
        ''' <summary>
        ''' total Major And minor Principal Stresses
        ''' </summary>
        ''' <remarks></remarks>
        Public MajorTotalStressAtFailure As Double
        ''' <summary>
        ''' Paired with MajorTotalStressAtFailure; both are rescaled together.
        ''' </summary>
        Public MinorTotalStressAtFailure As Double
        ''' <summary>
        ''' Strain At Failure
        ''' </summary>
        ''' <remarks></remarks>
        Public AxialStrain As Double

        ''' <summary>
        ''' Density
        ''' </summary>
        ''' <remarks></remarks>
        Public Wet_Density As Double
        Public Dry_Density As Double
        Public Water_Content As Double
        Public Wt_Spec_tare As Double
        Public Wt_Tare As Double
        ''' <summary>
        ''' Declared without a type, so these three are Object and start as Nothing; WriteToXML
        ''' skips each one while it is still Nothing.
        ''' </summary>
        Public WC_Wt_Wet
        Public WC_Wt_Dry
        Public Wc_Wt_Tare
        Public SaturationInitial As Double
        ''' <summary>
        ''' The default specific gravity comes from a resource value, not a literal.
        ''' </summary>
        Public Gs As Double = BinaryResources.GetDouble(2869)
        ''' <summary>
        ''' Also an untyped Object field, but unlike the water-content weights it is written without
        ''' a Nothing check.
        ''' </summary>
        Public VoidRatio

        ''' <summary>
        ''' Estimate Options
        ''' </summary>
        ''' <remarks></remarks>
        Public AutoEstimate As Boolean = BinaryResources.GetInt(0)
        ''' <summary>
        ''' Both step defaults come from resource values; they are copied and written but not used
        ''' in this class.
        ''' </summary>
        Public nStep As Integer = BinaryResources.GetInt(42)
        Public nDIVmax As Integer = BinaryResources.GetInt(26)
        ''' <summary>
        ''' LIM_Slope and UseGreatestValue start at 0 and False and are not rescaled.
        ''' </summary>
        Public LIM_Slope As Double
        Public UseGreatestValue As Boolean

        ''' <summary>
        ''' Multiplies values in place by factors from U. T is a reference type, so the caller's
        ''' object changes even without ByRef. Calling it twice scales twice: with a D factor of
        ''' 0.5, a Diameter of 50 becomes 25, then 12.5. FailureIndex, AxialStrain, the densities
        ''' and the estimate options are left as they are.
        ''' </summary>
        Public Shared Sub ModifyUnits(ByRef T As GeotacImporter.TriaxialTest, ByRef U As UnitConversions.UnitConversion)
            ' Calibration pressures and the initial stress use the SectionModulus factor.
            T.CAL_CellPress = T.CAL_CellPress * U.SectionModulus
            T.CAL_PorePress = T.CAL_PorePress * U.SectionModulus
            ' Displacement calibrations, for the DCDT and the load frame encoder, use the D
            ' factor.
            T.CAL_DCDT = T.CAL_DCDT * U.D
            T.CAL_LoadCell = T.CAL_LoadCell * U.PoissonRatio
            T.CAL_LoadFrameEncoder = T.CAL_LoadFrameEncoder * U.D
            T.Depth = T.Depth * U.L
            T.Diameter = T.Diameter * U.D
            T.Height = T.Height * U.D
            T.SpecimenInitialStress = T.SpecimenInitialStress * U.SectionModulus

            ' Each reading gets the same treatment: area by CrossSectionArea, displacements by D,
            ' and every stress and pore value by SectionModulus.
            For Each iRec As GeotacImporter.TriaxialInstrumentReading In T.Readings
                iRec.Area = iRec.Area * U.CrossSectionArea
                iRec.DCDT = iRec.DCDT * U.D
                iRec.LOAD = iRec.LOAD * U.PoissonRatio
                iRec.MeanStress = iRec.MeanStress * U.SectionModulus
                iRec.PLATEN = iRec.PLATEN * U.D
                iRec.TotalMeanStress = iRec.TotalMeanStress * U.SectionModulus
                iRec.DeviatorStress = iRec.DeviatorStress * U.SectionModulus
                iRec.EffectiveStress1 = iRec.EffectiveStress1 * U.SectionModulus
                iRec.Sigma1Total = iRec.Sigma1Total * U.SectionModulus
                iRec.EffectiveStress3 = iRec.EffectiveStress3 * U.SectionModulus
                iRec.Sigma3Total = iRec.Sigma3Total * U.SectionModulus
                iRec.PorePressure = iRec.PorePressure * U.SectionModulus
                iRec.uExcess = iRec.uExcess * U.SectionModulus
            Next
            ' The failure summary stresses are rescaled last, with the same SectionModulus factor
            ' used for the readings.
            T.Constants = T.Constants * U.SectionModulus
            T.DeviatorStress = T.DeviatorStress * U.SectionModulus
            T.EffectiveStress1AtFailure = T.EffectiveStress1AtFailure * U.SectionModulus
            T.MajorTotalStressAtFailure = T.MajorTotalStressAtFailure * U.SectionModulus
            T.EffectiveStress3AtFailure = T.EffectiveStress3AtFailure * U.SectionModulus
            T.MinorTotalStressAtFailure = T.MinorTotalStressAtFailure * U.SectionModulus
            T.ExcessPoreAtFailure = T.ExcessPoreAtFailure * U.SectionModulus
            T.PoreAtFailure = T.PoreAtFailure * U.SectionModulus
        End Sub

        ''' <summary>
        ''' Because t2 is ByRef, the caller's variable ends up pointing at the object returned by
        ''' Clone. The instance created on the line before is replaced at once.
        ''' </summary>
        Public Sub CopyTo(ByRef t2 As TriaxialTest)
            t2 = New TriaxialTest
            t2 = Clone()
        End Sub

        ''' <summary>
        ''' Builds a new instance and assigns each field from this one. Value types and strings
        ''' carry over directly, and untyped Object fields carry over whatever they hold. The
        ''' readings list is rebuilt, so adding to or removing from either list later does not
        ''' affect the other.
        ''' </summary>
        Function Clone() As TriaxialTest
            Dim aT As New TriaxialTest
            aT.Name = Name
            aT.Specimen = Specimen
            aT.SpecimenInitialStress = SpecimenInitialStress
            aT.Diameter = Diameter
            aT.Piston_Correction = Piston_Correction
            aT.StartTime = StartTime
            aT.SampleNo = SampleNo
            aT.Depth = Depth
            aT.Height = Height
            aT.Comments = Comments
            aT.UnitSystem = UnitSystem
            aT.Include_InGraphs = Include_InGraphs
            aT.Include_InStats = Include_InStats
            aT.Include_InReports = Include_InReports
            aT.Include_InAll = Include_InAll
            aT.ID_LoadCell = ID_LoadCell
            aT.ID_DCDT = ID_DCDT
            aT.ID_PorePress = ID_PorePress
            aT.ID_CellPress = ID_CellPress
            aT.ID_LoadFrameEncoder = ID_LoadFrameEncoder
            aT.CAL_LoadCell = CAL_LoadCell
            aT.CAL_DCDT = CAL_DCDT
            aT.CAL_PorePress = CAL_PorePress
            aT.CAL_CellPress = CAL_CellPress
            aT.CAL_LoadFrameEncoder = CAL_LoadFrameEncoder
            aT.EX_LoadCell = EX_LoadCell
            aT.EX_DCDT = EX_DCDT
            aT.EX_PorePress = EX_PorePress
            aT.EX_CellPress = EX_CellPress
            aT.Zero_LoadCell = Zero_LoadCell
            aT.Zero_DCDT = Zero_DCDT
            aT.Zero_PorePress = Zero_PorePress
            aT.Zero_CellPress = Zero_CellPress
            aT.MIN_LoadCell = MIN_LoadCell
            aT.MIN_DCDT = MIN_DCDT
            aT.MIN_PorePress = MIN_PorePress
            aT.MIN_CellPress = MIN_CellPress
            aT.MIN_LoadFrame = MIN_LoadFrame
            aT.MAX_LoadCell = MAX_LoadCell
            aT.MAX_DCDT = MAX_DCDT
            aT.MAX_PorePress = MAX_PorePress
            aT.MAX_CellPress = MAX_CellPress
            aT.MAX_LoadFrame = MAX_LoadFrame
            ' The fresh instance already has an empty list from its field initializer, so this
            ' Clear has nothing to remove; it only makes sure the copy starts empty.
            aT.Readings.Clear()
            ' Each reading is added through its own Clone rather than by reference to the source
            ' item.
            For Each jRec As GeotacImporter.TriaxialInstrumentReading In Readings
                aT.Readings.Add(jRec.Clone)
            Next
            aT.FailureIndex = FailureIndex
            aT.DeviatorStress = DeviatorStress
            aT.Constants = Constants
            aT.EffectiveStress1AtFailure = EffectiveStress1AtFailure
            aT.EffectiveStress3AtFailure = EffectiveStress3AtFailure
            aT.PoreAtFailure = PoreAtFailure
            aT.ExcessPoreAtFailure = ExcessPoreAtFailure
            aT.MajorTotalStressAtFailure = MajorTotalStressAtFailure
            aT.MinorTotalStressAtFailure = MinorTotalStressAtFailure
            aT.AxialStrain = AxialStrain
            aT.Wet_Density = Wet_Density
            aT.Dry_Density = Dry_Density
            aT.Water_Content = Water_Content
            aT.Wt_Spec_tare = Wt_Spec_tare
            aT.Wt_Tare = Wt_Tare
            aT.WC_Wt_Wet = WC_Wt_Wet
            aT.WC_Wt_Dry = WC_Wt_Dry
            aT.Wc_Wt_Tare = Wc_Wt_Tare
            aT.SaturationInitial = SaturationInitial
            aT.Gs = Gs
            aT.VoidRatio = VoidRatio
            aT.AutoEstimate = AutoEstimate
            aT.nStep = nStep
            aT.nDIVmax = nDIVmax
            aT.LIM_Slope = LIM_Slope
            aT.UseGreatestValue = UseGreatestValue
            Return aT
        End Function

        ''' <summary>
        ''' Writes one element with an ID attribute, then one child element per scalar field in a
        ''' fixed order, then each reading through its own WriteToXML, and finally closes the
        ''' element. Element names come from TextDecoder.Decode. The caller owns the writer and must
        ''' call this where an element is allowed.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            ' Index counter for the readings; it is increased before each reading is written, so
            ' the first reading gets -1 plus the resource increment.
            Dim dim1 As Integer = -1
            w.WriteStartElement(TextDecoder.Decode("ESTIMATE", 60123))
            w.WriteStartAttribute(TextDecoder.Decode("ID", 63726), ID)
            Dim dum As New TriaxialTest
            w.WriteElementString(TextDecoder.Decode("SAMPLENAME", 60718), Name)
            w.WriteElementString(TextDecoder.Decode("SPECIMEN", 60129), Specimen)
            ' Numbers, booleans and dates are passed where a string is expected, so they are
            ' converted implicitly; that conversion follows the current culture, which decides the
            ' decimal separator and date format in the output.
            w.WriteElementString(TextDecoder.Decode("SPECIMEN_INITIAL_STRESS", 62027), SpecimenInitialStress)
            w.WriteElementString(TextDecoder.Decode("DIAMETER", 58115), Diameter)
            w.WriteElementString(TextDecoder.Decode("PISTON_CORRECTION", 59619), Piston_Correction)
            ' StartTime is converted with the same culture-dependent rules, so the written date
            ' text can differ between machines.
            w.WriteElementString(TextDecoder.Decode("STARTTIME", 60277), StartTime)
            w.WriteElementString(TextDecoder.Decode("SAMPLENO", 58156), SampleNo)
            w.WriteElementString(TextDecoder.Decode("DEPTH", 61138), Depth)
            w.WriteElementString(TextDecoder.Decode("HEIGHT", 60390), Height)
            w.WriteElementString(TextDecoder.Decode("COMMENTS", 58303), Comments)
            w.WriteElementString(TextDecoder.Decode("UNITSY3STEM", 63102), UnitSystem)
            w.WriteElementString(TextDecoder.Decode("INCLUDE_INGRAPHS", 62658), Include_InGraphs)
            w.WriteElementString(TextDecoder.Decode("INCLUDE_INSTATISTICS", 63284), Include_InStats)
            w.WriteElementString(TextDecoder.Decode("INCLUDE_INREPORTS", 59238), Include_InReports)
            w.WriteElementString(TextDecoder.Decode("INCLUDE_INALL", 60659), Include_InAll)
            w.WriteElementString(TextDecoder.Decode("ID_LOADCELL", 62405), ID_LoadCell)
            w.WriteElementString(TextDecoder.Decode("ID_DCDT", 60930), ID_DCDT)
            w.WriteElementString(TextDecoder.Decode("ID_POREPRESS", 61764), ID_PorePress)
            w.WriteElementString(TextDecoder.Decode("ID_CELLPRESS", 63526), ID_CellPress)
            w.WriteElementString(TextDecoder.Decode("ID_LOADFRAMEENCODER", 60798), ID_LoadFrameEncoder)
            w.WriteElementString(TextDecoder.Decode("CAL_LOADCELL", 62590), CAL_LoadCell)
            w.WriteElementString(TextDecoder.Decode("CAL_DCDT", 58386), CAL_DCDT)
            w.WriteElementString(TextDecoder.Decode("CAL_POREPRESS", 59371), CAL_PorePress)
            w.WriteElementString(TextDecoder.Decode("CAL_CELLPRESS", 58090), CAL_CellPress)
            w.WriteElementString(TextDecoder.Decode("CAL_LOADFRAMEENCODER", 57955), CAL_LoadFrameEncoder)
            w.WriteElementString(TextDecoder.Decode("EX_LOADCELL", 62144), EX_LoadCell)
            w.WriteElementString(TextDecoder.Decode("EX_DCDT", 62301), EX_DCDT)
            w.WriteElementString(TextDecoder.Decode("EX_POREPRESS", 58906), EX_PorePress)
            w.WriteElementString(TextDecoder.Decode("EX_CELLPRESS", 61261), EX_CellPress)
            w.WriteElementString(TextDecoder.Decode("ZERO_LOADCELL", 59114), Zero_LoadCell)
            w.WriteElementString(TextDecoder.Decode("ZERO_DCDT", 58442), Zero_DCDT)
            w.WriteElementString(TextDecoder.Decode("ZERO_POREPRESS", 63461), Zero_PorePress)
            w.WriteElementString(TextDecoder.Decode("ZERO_CELLPRESS", 61553), Zero_CellPress)
            w.WriteElementString(TextDecoder.Decode("MIN_LOADCELL", 62223), MIN_LoadCell)
            w.WriteElementString(TextDecoder.Decode("MIN_DCDT", 58775), MIN_DCDT)
            w.WriteElementString(TextDecoder.Decode("MIN_POREPRESS", 62023), MIN_PorePress)
            w.WriteElementString(TextDecoder.Decode("MIN_CELLPRESS", 60224), MIN_CellPress)
            w.WriteElementString(TextDecoder.Decode("MIN_LOADFRAME", 57526), MIN_LoadFrame)
            w.WriteElementString(TextDecoder.Decode("MAX_LOADCELL", 61161), MAX_LoadCell)
            w.WriteElementString(TextDecoder.Decode("MAX_DCDT", 60783), MAX_DCDT)
            w.WriteElementString(TextDecoder.Decode("MAX_POREPRESS", 61956), MAX_PorePress)
            w.WriteElementString(TextDecoder.Decode("MAX_CELLPRESS", 61855), MAX_CellPress)
            w.WriteElementString(TextDecoder.Decode("MAX_LOADFRAME", 58164), MAX_LoadFrame)
            ' The failure summary follows the cycle extrema, in the same order as the fields are
            ' declared.
            w.WriteElementString(TextDecoder.Decode("nF", 62223), FailureIndex)
            w.WriteElementString(TextDecoder.Decode("qf", 61563), DeviatorStress)
            w.WriteElementString(TextDecoder.Decode("pf", 60470), Constants)
            w.WriteElementString(TextDecoder.Decode("s1ef", 63213), EffectiveStress1AtFailure)
            w.WriteElementString(TextDecoder.Decode("s3ef", 63387), EffectiveStress3AtFailure)
            w.WriteElementString(TextDecoder.Decode("uf", 60366), PoreAtFailure)
            w.WriteElementString(TextDecoder.Decode("uEf", 61659), ExcessPoreAtFailure)
            w.WriteElementString(TextDecoder.Decode("s1tf", 62700), MajorTotalStressAtFailure)
            w.WriteElementString(TextDecoder.Decode("s3tf", 58118), MinorTotalStressAtFailure)
            w.WriteElementString(TextDecoder.Decode("e1f", 58416), AxialStrain)
            w.WriteElementString(TextDecoder.Decode("Wet_Density", 62961), Wet_Density)
            w.WriteElementString(TextDecoder.Decode("Dry_Density", 61776), Dry_Density)
            w.WriteElementString(TextDecoder.Decode("Water_Content", 63229), Water_Content)
            w.WriteElementString(TextDecoder.Decode("Wt_Spec_tare", 62472), Wt_Spec_tare)
            w.WriteElementString(TextDecoder.Decode("Wt_Tare", 59702), Wt_Tare)
            ' A Nothing value here would give an empty element, so these three are written only
            ' when they hold something.
            If WC_Wt_Wet IsNot Nothing Then w.WriteElementString(TextDecoder.Decode("WC_Wt_Wet", 57656), WC_Wt_Wet)
            If WC_Wt_Dry IsNot Nothing Then w.WriteElementString(TextDecoder.Decode("WC_Wt_Dry", 61444), WC_Wt_Dry)
            If Wc_Wt_Tare IsNot Nothing Then w.WriteElementString(TextDecoder.Decode("Wc_Wt_Tare", 59821), Wc_Wt_Tare)
            w.WriteElementString(TextDecoder.Decode("Saturation", 62508), SaturationInitial)
            w.WriteElementString(TextDecoder.Decode("Gs", 58192), Gs)
            w.WriteElementString(TextDecoder.Decode("eo", 58499), VoidRatio)
            w.WriteElementString(TextDecoder.Decode("AutoEstimate", 62026), AutoEstimate)
            w.WriteElementString(TextDecoder.Decode("nStep", 59105), nStep)
            w.WriteElementString(TextDecoder.Decode("nDIVmax", 61781), nDIVmax)
            w.WriteElementString(TextDecoder.Decode("LIM_Slope", 60540), LIM_Slope)
            w.WriteElementString(TextDecoder.Decode("UseGreatestValue", 58513), UseGreatestValue)
            ' Readings are written inside the same element after all scalar fields, so the closing
            ' call below also encloses them.
            For Each iitem As TriaxialInstrumentReading In Readings
                dim1 = dim1 + BinaryResources.GetInt(0)
                iitem.WriteToXML(w, dim1)
            Next
            ' Closes the element opened at the start; any attribute still open was closed when the
            ' first child element was written.
            w.WriteEndElement()
        End Sub

    End Class

End Module
