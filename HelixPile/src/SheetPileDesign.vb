''' <summary>
''' Holds the corrosion settings for a steel wall and turns them into reduced section properties.
''' Settings come from resource defaults, XML or a delimited text line, and ModifyUnits scales them
''' between unit systems. For each face of the wall, SetELWelevations works out water and splash
''' elevations, TLossOneSide picks a corrosion zone for the given elevation, and ThickLoss turns
''' that zone into a thickness loss. SheetPile_Tnew, AdjustBeamProperties, ReturnAdjustedSteelBeam
''' and CombiWallReturnEquivalentBeam then apply those losses to sheet piles, beams and combined
''' walls. Every method except AdjustBeamProperties writes to the log builder without a Nothing
''' check, so callers must pass one.
''' </summary>
Module SheetPileDesign
    ''' <summary>
    ''' How a stage's wave pressures load the slope slices (WaveSettings.DesignMethod,
    ''' SlopeStability2.58): as a pressure distributed over the slice surfaces. Guess 1, the first
    ''' wave method (Sainflou), whose pressures are a distributed profile; no file gives the number.
    ''' </summary>
    Public Enum GeneralAppliedPressureType
        ''' <summary>
        ''' The enum's only member, stored as 1, so any numeric comparison against this type has to
        ''' use 1.
        ''' </summary>
        DistributedPressure = 1
    End Enum
    ''' <summary>
    ''' Corrosion inputs and the calculations that use them. All fields are public value fields read
    ''' by the loss methods, so a change to any field takes effect on the next calculation call.
    ''' </summary>
    Public Class CorrosionParameters

        ''' <summary>
        ''' Copy transfers this field only when asked to; WriteToXML, ReadXML, ToString and
        ''' FromString always include it.
        ''' </summary>
        Public ExamineCorrosion As Boolean 'True if you want to analyze the strength of the members now and in the future (due to corrosion loss) or just the present day.
        'False if you only want to assess the strength now.
        Public DesignLife As Double  'How many years should the wall be designed for? Original design life VS current date.
        ''' <summary>
        ''' ThickLoss tests only for the value 0; any other stored value, not just 1, selects the
        ''' fixed thickness losses.
        ''' </summary>
        Public AnalysisType As Integer '0 - Use corrosion rates / 1 - Use thickness losses.
        ''' <summary>
        ''' Rates are loss per year; ModifyUnits scales them by the same factor as thicknesses, so
        ''' rate times DesignLife stays in thickness units.
        ''' </summary>
        Public CorrosionRateSplashZone As Double 'Corrosion Rates.
        Public CorrosionRateSoil As Double
        Public CorrosionRateIntertidalZone As Double

        ''' <summary>
        ''' Used unchanged by ThickLoss when AnalysisType is not 0, before the shared resource
        ''' factor is applied.
        ''' </summary>
        Public ThickLossSplashZone As Double 'Thickness Losses.
        Public ThickLossSoil As Double
        Public ThickLossIntertidalZone As Double

        ''' <summary>
        ''' When True, the two water levels below are elevations. When False, SetELWelevations
        ''' treats them as offsets added to a soil reference elevation on the side being checked.
        ''' </summary>
        Public DefinitionsAreAbsolute As Boolean 'Are we using design water levels, water line definitions?

        Public MeanHighWaterEL As Double
        Public MeanLowWaterEL As Double
        ''' <summary>
        ''' The splash depths widen the zone: the high depth is added above mean high water and the
        ''' low depth is subtracted below mean low water, to give the two splash limits.
        ''' </summary>
        Public MeanLowWaterSplashDepth As Double
        Public MeanHighWaterSplashDepth As Double

        Public UseMinSectionPercent As Boolean 'If this is true, the program will compare the WHOLE section against % loss required in design code.
        Public MinSectionPercentRequired As Double 'Percentage from design code (Given by site-condition properties).
        ''' <summary>
        ''' Scaled by the thickness factor in ModifyUnits but rounded to U.i digits, without the
        ''' extra digits the loss values get.
        ''' </summary>
        Public MinThickness As Double 'Moved this from steel sheet pile properties. This is minimum thickness that we should have.
        ''' <summary>
        ''' Kept in the XML format and in Copy, but not in the ToString/FromString text line, so
        ''' text files do not carry it.
        ''' </summary>
        Public ExamineCorrosionForAllSections As Boolean

        ''' <summary>
        ''' Leaves every field at its type default (zero or False); Copy uses this when its target
        ''' is Nothing.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Loads defaults from BinaryResources, derives the three rates from the default losses,
        ''' and then converts units and sets the water definitions according to unitSystem. The
        ''' parameter is only read.
        ''' </summary>
        Sub New(ByRef unitSystem As Integer)
            DesignLife = BinaryResources.GetDouble(87)
            AnalysisType = BinaryResources.GetInt(1)
            ThickLossSplashZone = BinaryResources.GetDouble(491)
            ThickLossSoil = BinaryResources.GetDouble(18)
            ThickLossIntertidalZone = BinaryResources.GetDouble(18)
            MinThickness = BinaryResources.GetDouble(711)

            ' Rates are derived before ModifyUnits runs, so the later conversion scales losses and
            ' rates by the same factor. Example: a loss of 2.0 over a life of 50 gives 0.04 before
            ' rounding to the number of digits GetInt(16) supplies.
            CorrosionRateSplashZone = Math.Round(ThickLossSplashZone / DesignLife, BinaryResources.GetInt(16))
            CorrosionRateSoil = Math.Round(ThickLossSoil / DesignLife, BinaryResources.GetInt(16))
            CorrosionRateIntertidalZone = Math.Round(ThickLossIntertidalZone / DesignLife, BinaryResources.GetInt(16))

            ' Here the converter is built between two fixed material-table entries. The water
            ' settings below are assigned after ModifyUnits, so they stay as read and are not
            ' scaled. MinThickness is reassigned at the end of this branch, replacing the value
            ' converted from the start.
            If unitSystem = BinaryResources.GetInt(0) Then
                Dim U = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                ModifyUnits(U, BinaryResources.GetInt(0) <> 0)
                MeanHighWaterSplashDepth = BinaryResources.GetDouble(43)
                MeanLowWaterSplashDepth = BinaryResources.GetDouble(43)
                DefinitionsAreAbsolute = BinaryResources.GetInt(1) <> 0
                MeanLowWaterEL = BinaryResources.GetDouble(453)
                MeanHighWaterEL = BinaryResources.GetDouble(11)
                MinThickness = BinaryResources.GetDouble(1)
            Else
                ' Only systems above this threshold are converted; the target table entry is
                ' unitSystem minus an offset. Lower systems keep the resource values as they are.
                If unitSystem > BinaryResources.GetInt(3) Then
                    Dim U = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(0)), UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)))
                    ModifyUnits(U, BinaryResources.GetInt(0) <> 0)
                End If
                ' As in the other branch, these are assigned after any conversion, so each unit
                ' system reads its own resource values.
                MeanHighWaterSplashDepth = BinaryResources.GetDouble(9)
                MeanLowWaterSplashDepth = BinaryResources.GetDouble(9)
                DefinitionsAreAbsolute = BinaryResources.GetInt(1) <> 0
                MeanLowWaterEL = BinaryResources.GetDouble(391)
                MeanHighWaterEL = BinaryResources.GetDouble(17)
            End If

            ' Set the same way whatever the unit system.
            UseMinSectionPercent = BinaryResources.GetInt(1) <> 0
            MinSectionPercentRequired = BinaryResources.GetDouble(712)
        End Sub

        ''' <summary>
        ''' Writes one element named GENNAME with an ID attribute and one child per field. Values
        ''' are turned into strings by Visual Basic's implicit conversion, which follows the current
        ''' culture. The child names, including THICKLLOSSINTERTIDAL and CORRODIONRATEINTERTIDAL as
        ''' spelled, must stay identical to those in ReadXML, or saved files will no longer load
        ''' into those fields.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            ' A Boolean becomes "True" or "False" here, which ReadXML's implicit conversion reads
            ' back.
            w.WriteElementString("EXAMINECORROSION", ExamineCorrosion)
            w.WriteElementString("DESIGNLIFE", DesignLife)
            w.WriteElementString("ANALYSISTYPE", AnalysisType)
            w.WriteElementString("THICKLOSSSPLASH", ThickLossSplashZone)
            w.WriteElementString("THICKLOSSSOIL", ThickLossSoil)
            w.WriteElementString("THICKLLOSSINTERTIDAL", ThickLossIntertidalZone)
            w.WriteElementString("CORROSIONRATESPLASH", CorrosionRateSplashZone)
            w.WriteElementString("CORROSIONRATESOIL", CorrosionRateSoil)
            w.WriteElementString("CORRODIONRATEINTERTIDAL", CorrosionRateIntertidalZone)
            w.WriteElementString("WATEREBHWSD", MeanHighWaterSplashDepth)
            w.WriteElementString("WATEREBLWSD", MeanLowWaterSplashDepth)
            w.WriteElementString("DEFINITIONSAREABSOLUTE", DefinitionsAreAbsolute)
            w.WriteElementString("MEANLWEL", MeanLowWaterEL)
            w.WriteElementString("MEANHWEL", MeanHighWaterEL)
            w.WriteElementString("USEMINSECTIONPERCENT", UseMinSectionPercent)
            w.WriteElementString("MINSECTIONPERCENTREQUIRED", MinSectionPercentRequired)
            w.WriteElementString("MINTHICKNESS", MinThickness)
            w.WriteElementString("EXAMINECORROSIONFORALLSECTIONS", ExamineCorrosionForAllSections)

            ' Closes the GENNAME element opened at the top, so each call produces exactly one
            ' self-contained element.
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches each node by LocalName. Unknown names are skipped, and fields with no matching
        ''' node keep their current values, so older files with fewer elements still load. Each
        ''' InnerText goes through an implicit, culture-dependent conversion, and text that cannot
        ''' convert raises an exception partway through, leaving the earlier fields already set.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each i As Xml.XmlNode In nodes
                Select Case i.LocalName
                    Case "EXAMINECORROSION"
                        ExamineCorrosion = i.InnerText
                    Case "DESIGNLIFE"
                        DesignLife = i.InnerText
                    Case "ANALYSISTYPE"
                        AnalysisType = i.InnerText
                    Case "THICKLOSSSPLASH"
                        ThickLossSplashZone = i.InnerText
                    Case "THICKLOSSSOIL"
                        ThickLossSoil = i.InnerText
                    ' The spelling has to match the name WriteToXML writes.
                    Case "THICKLLOSSINTERTIDAL"
                        ThickLossIntertidalZone = i.InnerText
                    Case "CORROSIONRATESPLASH"
                        CorrosionRateSplashZone = i.InnerText
                    Case "CORROSIONRATESOIL"
                        CorrosionRateSoil = i.InnerText
                    Case "CORRODIONRATEINTERTIDAL"
                        CorrosionRateIntertidalZone = i.InnerText
                    Case "WATEREBHWSD"
                        MeanHighWaterSplashDepth = i.InnerText
                    Case "WATEREBLWSD"
                        MeanLowWaterSplashDepth = i.InnerText
                    Case "DEFINITIONSAREABSOLUTE"
                        DefinitionsAreAbsolute = i.InnerText
                    Case "MEANLWEL"
                        MeanLowWaterEL = i.InnerText
                    Case "MEANHWEL"
                        MeanHighWaterEL = i.InnerText
                    Case "USEMINSECTIONPERCENT"
                        UseMinSectionPercent = i.InnerText
                    Case "MINSECTIONPERCENTREQUIRED"
                        MinSectionPercentRequired = i.InnerText
                    Case "MINTHICKNESS"
                        MinThickness = i.InnerText
                    Case "EXAMINECORROSIONFORALLSECTIONS"
                        ExamineCorrosionForAllSections = i.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Multiplies thickness-type values (losses, rates, MinThickness) by U.D and elevation-type
        ''' values by U.L. DesignLife and the percentage are left alone. Each call multiplies again,
        ''' so the converter must be applied only once per change of units.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ThickLossIntertidalZone *= U.D
            ThickLossSoil *= U.D
            ThickLossSplashZone *= U.D
            CorrosionRateIntertidalZone *= U.D
            CorrosionRateSoil *= U.D
            CorrosionRateSplashZone *= U.D
            ' In relative mode these fields are offsets, not elevations, and the length factor
            ' still applies because offsets are lengths too.
            MeanHighWaterEL *= U.L
            MeanHighWaterSplashDepth *= U.L
            MeanLowWaterEL *= U.L
            MeanLowWaterSplashDepth *= U.L
            MinThickness *= U.D

            ' Rounding happens only after every value is scaled. Losses get U.i plus GetInt(2)
            ' digits, rates get U.i plus GetInt(16) digits, and elevations get U.h digits, so the
            ' small rate values keep more precision than the losses they come from.
            If DoRound Then
                ThickLossIntertidalZone = Math.Round(ThickLossIntertidalZone, U.i + BinaryResources.GetInt(2))
                ThickLossSoil = Math.Round(ThickLossSoil, U.i + BinaryResources.GetInt(2))
                ThickLossSplashZone = Math.Round(ThickLossSplashZone, U.i + BinaryResources.GetInt(2))
                MinThickness = Math.Round(MinThickness, U.i)

                CorrosionRateIntertidalZone = Math.Round(CorrosionRateIntertidalZone, U.i + BinaryResources.GetInt(16))
                CorrosionRateSoil = Math.Round(CorrosionRateSoil, U.i + BinaryResources.GetInt(16))
                CorrosionRateSplashZone = Math.Round(CorrosionRateSplashZone, U.i + BinaryResources.GetInt(16))

                MeanHighWaterEL = Math.Round(MeanHighWaterEL, U.h)
                MeanHighWaterSplashDepth = Math.Round(MeanHighWaterSplashDepth, U.h)
                MeanLowWaterEL = Math.Round(MeanLowWaterEL, U.h)
                MeanLowWaterSplashDepth = Math.Round(MeanLowWaterSplashDepth, U.h)
            End If

        End Sub

        ''' <summary>
        ''' Copies into S2 field by field. Because S2 is ByRef, a Nothing target is replaced with a
        ''' new instance that the caller's variable then holds. When OptCopyOptionToConsider is
        ''' False, the target keeps its own ExamineCorrosion value while every other field is
        ''' overwritten.
        ''' </summary>
        Public Sub Copy(ByRef S2 As CorrosionParameters, ByRef OptCopyOptionToConsider As Boolean)
            If S2 Is Nothing Then S2 = New CorrosionParameters
            If OptCopyOptionToConsider Then S2.ExamineCorrosion = ExamineCorrosion
            S2.DesignLife = DesignLife
            S2.AnalysisType = AnalysisType
            S2.ThickLossSplashZone = ThickLossSplashZone
            S2.ThickLossSoil = ThickLossSoil
            S2.ThickLossIntertidalZone = ThickLossIntertidalZone
            S2.CorrosionRateSplashZone = CorrosionRateSplashZone
            S2.CorrosionRateSoil = CorrosionRateSoil
            S2.CorrosionRateIntertidalZone = CorrosionRateIntertidalZone
            S2.MeanLowWaterSplashDepth = MeanLowWaterSplashDepth
            S2.MeanHighWaterSplashDepth = MeanHighWaterSplashDepth
            S2.DefinitionsAreAbsolute = DefinitionsAreAbsolute
            S2.MeanLowWaterEL = MeanLowWaterEL
            S2.MeanHighWaterEL = MeanHighWaterEL
            S2.UseMinSectionPercent = UseMinSectionPercent
            S2.MinSectionPercentRequired = MinSectionPercentRequired
            S2.MinThickness = MinThickness
            S2.ExamineCorrosionForAllSections = ExamineCorrosionForAllSections
        End Sub

        ''' <summary>
        ''' Produces one text record. The field order here (rates before losses, high water
        ''' elevation before low, low splash depth before high) differs from the XML order and must
        ''' match FromString exactly. The record ends with vbNewLine instead of a trailing
        ''' delimiter. For example, with a comma delimiter it begins "True,50,0," and so on.
        ''' </summary>
        Public Function ToString(ByRef fileVersion As Double, ByRef delimiter As String) As String
            Dim C As String = ExamineCorrosion & delimiter &
                    DesignLife & delimiter &
                    AnalysisType & delimiter &
                    CorrosionRateSplashZone & delimiter &
                    CorrosionRateSoil & delimiter &
                    CorrosionRateIntertidalZone & delimiter &
                    ThickLossSplashZone & delimiter &
                    ThickLossSoil & delimiter &
                    ThickLossIntertidalZone & delimiter &
                    DefinitionsAreAbsolute & delimiter &
                    MeanHighWaterEL & delimiter &
                    MeanLowWaterEL & delimiter &
                    MeanLowWaterSplashDepth & delimiter &
                    MeanHighWaterSplashDepth & delimiter &
                    UseMinSectionPercent & delimiter &
                    MinSectionPercentRequired & delimiter &
                    MinThickness & vbNewLine

            Return C
        End Function

        ''' <summary>
        ''' Reads the fields in the same order ToString writes them. The ByRef position carries from
        ''' call to call, so each GetTextToCharNew call picks up after the previous field. Values
        ''' are converted implicitly into each field's type.
        ''' </summary>
        Public Sub FromString(ByRef source As String, ByRef fileVersion As Double, ByRef delimiter As String, ByRef position As Integer)
            ExamineCorrosion = UnitConversions.GetTextToCharNew(source, position, delimiter)
            DesignLife = UnitConversions.GetTextToCharNew(source, position, delimiter)
            AnalysisType = UnitConversions.GetTextToCharNew(source, position, delimiter)
            CorrosionRateSplashZone = UnitConversions.GetTextToCharNew(source, position, delimiter)
            CorrosionRateSoil = UnitConversions.GetTextToCharNew(source, position, delimiter)
            CorrosionRateIntertidalZone = UnitConversions.GetTextToCharNew(source, position, delimiter)
            ThickLossSplashZone = UnitConversions.GetTextToCharNew(source, position, delimiter)
            ThickLossSoil = UnitConversions.GetTextToCharNew(source, position, delimiter)
            ThickLossIntertidalZone = UnitConversions.GetTextToCharNew(source, position, delimiter)
            DefinitionsAreAbsolute = UnitConversions.GetTextToCharNew(source, position, delimiter)
            MeanHighWaterEL = UnitConversions.GetTextToCharNew(source, position, delimiter)
            MeanLowWaterEL = UnitConversions.GetTextToCharNew(source, position, delimiter)
            MeanLowWaterSplashDepth = UnitConversions.GetTextToCharNew(source, position, delimiter)
            MeanHighWaterSplashDepth = UnitConversions.GetTextToCharNew(source, position, delimiter)
            UseMinSectionPercent = UnitConversions.GetTextToCharNew(source, position, delimiter)
            MinSectionPercentRequired = UnitConversions.GetTextToCharNew(source, position, delimiter)
            ' The last field ends with vbNewLine in ToString rather than with the delimiter, so it
            ' is read up to a separate terminator character taken from BinaryResources.
            MinThickness = UnitConversions.GetTextToCharNew(source, position, ChrW(BinaryResources.GetInt(24)))
        End Sub

        ''' <summary>
        ''' Takes the uncorroded flange thickness from q, gets the corroded thickness from
        ''' SheetPile_Tnew, and scales the beam's properties by their ratio. It returns the new
        ''' thickness, and the total loss comes back through ExtractAreaFromThis. Example: Tf of 10
        ''' and a loss of 3 give 7, and every scaled property is multiplied by 0.7.
        ''' </summary>
        Public Function AdjustSheetBeamProperties(ByRef beam As SteelBeamXml.SteelBeamSection, ByRef t As Double, ByRef s As StageListHelpers.StageSettings, ByRef Side As Integer, ByRef q As SheetPileTools.SheetPileSection, ByRef ExtractAreaFromThis As Double, ByRef Horizontal_Axis_Rotation As Double, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef unitCon As ProjectInfoHelper.ProjectInfo2) As Double
            ' Captured before the loss calculation as the uncorroded reference thickness, the
            ' denominator of the scale ratio.
            Dim tOld = q.Tf
            Dim TL = SheetPile_Tnew(t, s, Side, q, ExtractAreaFromThis, Horizontal_Axis_Rotation, logFile, unitCon)
            AdjustBeamProperties(beam, TL, tOld, logFile, unitCon)
            Return TL
        End Function

        ''' <summary>
        ''' Scales the section properties linearly by tnew / tOld and removes the same absolute
        ''' thickness change from the web, with a floor. tOld must be nonzero, since a zero Double
        ''' divisor yields infinite or NaN properties rather than an exception. Example: tOld 10,
        ''' tnew 7, Ixx 1000 becomes 700, and tw 9 becomes the larger of 6 and the floor.
        ''' </summary>
        Public Sub AdjustBeamProperties(ByRef beam As SteelBeamXml.SteelBeamSection, ByRef tnew As Double, ByRef tOld As Double, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef unitCon As ProjectInfoHelper.ProjectInfo2)
            beam.Sxx *= tnew / tOld
            beam.Syy *= tnew / tOld
            beam.A *= tnew / tOld
            beam.Ixx *= tnew / tOld
            beam.Iyy *= tnew / tOld

            beam.Zxx *= tnew / tOld
            beam.Zyy *= tnew / tOld

            ' Positive when the section has thinned, so it is subtracted from the web thickness
            ' below.
            Dim TChange = tOld - tnew

            beam.tf = tnew
            beam.tw = Math.Max(beam.tw - TChange, BinaryResources.GetDouble(8))

            ' This is the only method here that tolerates a missing log builder; the logged values
            ' are rounded copies, and the beam keeps full precision.
            If logFile IsNot Nothing Then
                With logFile
                    .Add_FractionSimple("Revised reduction factor for flange 'r' is = ", "", "", "b/bb", "", "", "", "", "", "", "", Math.Round(tnew / tOld, BinaryResources.GetInt(2)), "")
                    .Add_TwoParameterSubtract("New web thickness ", "tw", " is = min(", "tw-Tlw, ", "", "", Math.Round(beam.tw, unitCon.Alignment + BinaryResources.GetInt(0)), unitCon.Finish)
                    .Add_TwoParameterMultiply("Adjusted Moment of Inertia is ", "Ixx", " = ", "(r)", "", "", Math.Round(beam.Ixx, unitCon.Decimals), unitCon.Texture)
                    .Add_TwoParameterMultiply("Adjusted Elastic Section Modulus is ", "Sxx", " = ", "(r)2/3", "", "", Math.Round(beam.Ixx, unitCon.Decimals), unitCon.Primer)
                    .Add_TwoParameterMultiply("Adjusted Elastic Section Modulus is ", "Syy", " = ", "(r)2/3", "", "", Math.Round(beam.Iyy, unitCon.Decimals), unitCon.Primer)
                    .Add_TwoParameterMultiply("Adjusted plastic Section Modulus is ", "Sxx", " = ", "(r)2/3", "", "", Math.Round(beam.Sxx, unitCon.Decimals), unitCon.Pattern)
                    .Add_TwoParameterMultiply("Adjusted plastic Section Modulus is ", "Syy", " = ", "(r)2/3", "", "", Math.Round(beam.Syy, unitCon.Decimals), unitCon.Pattern)
                    .Add_TwoParameterMultiply("Adjusted plastic Section Modulus is ", "Zxx", " = ", "(r)2/3", "", "", Math.Round(beam.Zxx, unitCon.Decimals), unitCon.Pattern)
                    .Add_TwoParameterMultiply("Adjusted plastic Section Modulus is ", "Zyy", " = ", "(r)2/3", "", "", Math.Round(beam.Zyy, unitCon.Decimals), unitCon.Pattern)
                End With
            End If
        End Sub

        ''' <summary>
        ''' Scales the sheet's elastic modulus linearly by remaining thickness over the original Tf.
        ''' Example: Tf 12 and 9 remaining give 0.75 times Sxx. Q.Tf must be nonzero.
        ''' </summary>
        Public Function SheetPile_AdjustedSxx(ByRef ThicknessRemaining As Double, ByRef Q As SheetPileTools.SheetPileSection) As Double
            Dim redFactor As Double = ThicknessRemaining / Q.Tf
            Return Q.Sxx * redFactor
        End Function

        ''' <summary>
        ''' Subtracts the two-face loss from the sheet's flange thickness and clamps the result at
        ''' the resource floor. DB is the elevation that TLossOneSide compares against the zone
        ''' limits on each face.
        ''' </summary>
        Public Function SheetPile_Tnew(ByRef DB As Double, ByRef SoilLayersInWall As StageListHelpers.StageSettings, ByRef SoilMatrixSide As Integer, ByRef q As SheetPileTools.SheetPileSection, ByRef CTLoss As Double, ByRef Ang As Double, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef unitCon As ProjectInfoHelper.ProjectInfo2) As Double
            Dim TNow As Double = q.Tf
            Dim XSectionLoss = TLossBothSides(DB, SoilLayersInWall, SoilMatrixSide, Ang, logFile, unitCon)
            ' Passes the total loss back to the caller through the ByRef CTLoss;
            ' AdjustSheetBeamProperties relays it out as ExtractAreaFromThis.
            CTLoss = XSectionLoss

            TNow -= XSectionLoss
            ' Keeps the result from going below the floor however large the loss is.
            TNow = Math.Max(TNow, BinaryResources.GetDouble(8))

            With logFile
                .Add_TwoParameterSubtract("A New section thickness ", "tn", " = min(", "tw-Taw, ", "", "", Math.Round(TNow, unitCon.Alignment + BinaryResources.GetInt(2)), unitCon.Finish & " ")
                ' Because of the clamp just above, this only fires when the thickness sits exactly
                ' at the floor, meaning the loss used up the whole section.
                If TNow <= BinaryResources.GetDouble(8) Then
                    .Add_SimpleText("Therefore, sheet pile is totally corroded in this X-Section.")
                End If
            End With

            Return TNow
        End Function

        ''' <summary>
        ''' Makes two passes, one per wall face. Each pass fills the four shared locals with
        ''' SetELWelevations and then passes them and a surface point to TLossOneSide. The second
        ''' call to SetELWelevations overwrites the first pass's elevations, so each pass must use
        ''' them before the next starts. The result is the sum of both face losses.
        ''' </summary>
        Public Function TLossBothSides(ByRef DB As Double, ByRef SoilLayersInWall As StageListHelpers.StageSettings, ByRef SoilMatrixSide As Integer, ByRef Ang As Double, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef unitCon As ProjectInfoHelper.ProjectInfo2) As Double
            logFile.Add_SimpleText("Calculating how much thickness loss there is on each side.")

            Dim MeanHighWaterElev As Double
            Dim MeanLowWaterElev As Double

            Dim MeanHighWaterSplashZoneLimit As Double
            Dim MeanLowWaterSplashZoneLimit As Double

            Dim bSideCORCalcs As Double

            ' Side -1 makes SetELWelevations use the first elevation returned by
            ' GetLeftRightWaterElev as its reference in relative mode.
            SetELWelevations(-1, SoilMatrixSide, SoilLayersInWall, MeanHighWaterElev, MeanLowWaterElev, MeanHighWaterSplashZoneLimit, MeanLowWaterSplashZoneLimit, Ang)

            logFile.Add_SimpleEqual("Bottom Side Mudline, Level 1 ", "bot.ElMudLine", Math.Round(MeanHighWaterElev, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom Side Mudline, Level 1 ", "top.ElMudLine", Math.Round(MeanLowWaterElev, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom Side Mudline, Level 1 ", "CTbot.ELhighwatersplashzone", Math.Round(MeanHighWaterSplashZoneLimit, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom Side Mudline, Level 1 ", "CTbot.ELlowwatersplashzone", Math.Round(MeanLowWaterSplashZoneLimit, BinaryResources.GetInt(2)), unitCon.Panel)

            ' The soil point for this face is the element of LeftSurface at the upper bound of the
            ' array dimension GetInt(1) names.
            bSideCORCalcs = TLossOneSide(DB, SoilLayersInWall.LeftSurface(SoilLayersInWall.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, MeanHighWaterElev, MeanLowWaterElev, MeanHighWaterSplashZoneLimit, MeanLowWaterSplashZoneLimit, logFile, unitCon.Panel, "Bottom", unitCon.Finish)

            logFile.Add_SimpleText("Calculating how much thickness loss there is on each side.")

            ' This Side value matches the second Case in SetELWelevations, so the other soil
            ' elevation becomes the reference.
            SetELWelevations(BinaryResources.GetInt(0), SoilMatrixSide, SoilLayersInWall, MeanHighWaterElev, MeanLowWaterElev, MeanHighWaterSplashZoneLimit, MeanLowWaterSplashZoneLimit, Ang)

            logFile.Add_SimpleEqual("Top Side Mudline, Level 1 ", "bot.ElMudLine", Math.Round(MeanHighWaterElev, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top Side Mudline, Level 1 ", "top.ElMudLine", Math.Round(MeanLowWaterElev, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top Side Mudline, Level 1 ", "CTbot.ELhighwatersplashzone", Math.Round(MeanHighWaterSplashZoneLimit, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top Side Mudline, Level 1 ", "CTbot.ELlowwatersplashzone", Math.Round(MeanLowWaterSplashZoneLimit, BinaryResources.GetInt(2)), unitCon.Panel)

            ' This face takes its soil point from a fixed element of RightSurface rather than from
            ' the end of the array.
            Dim aSideCORCalcs = TLossOneSide(DB, SoilLayersInWall.RightSurface(BinaryResources.GetInt(1)).Y, MeanHighWaterElev, MeanLowWaterElev, MeanHighWaterSplashZoneLimit, MeanLowWaterSplashZoneLimit, logFile, unitCon.Panel, "Top", unitCon.Finish)

            ' Example: 1.5 from the first face and 2.0 from the second give 3.5, which
            ' SheetPile_Tnew subtracts in one step.
            Dim tTot = bSideCORCalcs + aSideCORCalcs
            logFile.Add_TwoParameterAdd("Hence, the corrosion loss for the Whole Wall = ", "b", "", "", "", "", Math.Round(tTot, unitCon.Alignment + BinaryResources.GetInt(2)), unitCon.Finish)

            Return tTot
        End Function

        ''' <summary>
        ''' Returns four elevations through ByRef parameters. In absolute mode the stored levels are
        ''' used directly. In relative mode they are offsets added to a soil reference chosen by
        ''' Side. Either way, the high splash limit is high water plus its depth and the low limit
        ''' is low water minus its depth.
        ''' </summary>
        Public Sub SetELWelevations(ByRef Side As Integer, ByRef SoilMatrixSide As Integer, ByRef SoilLayersInWall As StageListHelpers.StageSettings, ByRef MeanHighWaterElev As Double, ByRef MeanLowWaterElev As Double,
                                    ByRef MeanHighWaterSplashZoneLimit As Double, ByRef MeanLowWaterSplashZoneLimit As Double, ByRef Ang As Double)
            ' Side and Ang have no effect in absolute mode, so both faces get the same elevations.
            If DefinitionsAreAbsolute Then
                'Absolute
                MeanHighWaterElev = MeanHighWaterEL
                MeanLowWaterElev = MeanLowWaterEL

                ' For the splash bands in TLossOneSide to be non-empty, the splash depths must not
                ' be negative.
                MeanHighWaterSplashZoneLimit = MeanHighWaterElev + MeanHighWaterSplashDepth
                MeanLowWaterSplashZoneLimit = MeanLowWaterElev - MeanLowWaterSplashDepth
            Else
                'Relative
                Dim TopSoilEL As Double
                Dim BotSoilEL As Double

                ' Both soil reference elevations come back from the stage settings for the given
                ' angle; only one of them is used, depending on Side.
                SoilLayersInWall.GetLeftRightWaterElev(TopSoilEL, BotSoilEL, Ang)

                Dim ReferenceEL As Double

                ' A Side matching neither case leaves ReferenceEL at its initial 0, so the offsets
                ' are then used as though they were elevations.
                Select Case Side
                    Case -1
                        ReferenceEL = TopSoilEL
                    Case BinaryResources.GetInt(0)
                        ReferenceEL = BotSoilEL
                End Select

                ' Example: a reference of -2.0, a high offset of 1.5, a low offset of -0.5 and
                ' depths of 1.0 give high -0.5, low -2.5, a high splash limit of 0.5 and a low
                ' splash limit of -3.5.
                MeanHighWaterElev = ReferenceEL + MeanHighWaterEL
                MeanLowWaterElev = ReferenceEL + MeanLowWaterEL

                MeanHighWaterSplashZoneLimit = MeanHighWaterElev + MeanHighWaterSplashDepth
                MeanLowWaterSplashZoneLimit = MeanLowWaterElev - MeanLowWaterSplashDepth
            End If
        End Sub

        ''' <summary>
        ''' Puts elevation PD into one corrosion zone, taking the first test that matches, and
        ''' returns ThickLoss for that zone code. A PD above the high splash limit that is also
        ''' above the soil point matches no test, so the result is 0 and nothing is logged.
        ''' </summary>
        Public Function TLossOneSide(ByRef PD As Double, ByRef CTTopSoilPtEl As Double, ByRef MeanHighWaterElev As Double, ByRef MeanLowWaterElev As Double,
                                     ByRef MeanHighWaterSplashZoneLimit As Double, ByRef MeanLowWaterSplashZoneLimit As Double, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef headPan As String, ByVal Side As String, ByRef CharAfterNumber As String) As Double
            Dim TLoss As Double
            Dim HVariable As Integer
            ' The soil test comes first, so a point at or below the soil surface counts as soil
            ' even when it also lies inside a water band.
            If PD <= CTTopSoilPtEl Then
                HVariable = BinaryResources.GetInt(3)
                TLoss = ThickLoss(HVariable, logFile, CharAfterNumber)
                logFile.Add_SimpleEqual("Corrosion Loss due to Head ", "tHd" & Side, Math.Round(TLoss, BinaryResources.GetInt(18)), headPan)
            ElseIf PD <= MeanHighWaterSplashZoneLimit And PD >= MeanHighWaterElev Then
                HVariable = BinaryResources.GetInt(1)
                TLoss = ThickLoss(HVariable, logFile, CharAfterNumber)
                logFile.Add_SimpleEqual("Corrosion Loss due to Head ", "tHd" & Side, Math.Round(TLoss, BinaryResources.GetInt(18)), headPan)
            ElseIf PD < MeanHighWaterElev And PD > MeanLowWaterElev Then
                HVariable = BinaryResources.GetInt(0)
                TLoss = ThickLoss(HVariable, logFile, CharAfterNumber)
                logFile.Add_SimpleEqual("Corrosion Loss due to Head ", "tHd" & Side, Math.Round(TLoss, BinaryResources.GetInt(18)), headPan)
            ElseIf PD <= MeanLowWaterElev And PD >= MeanLowWaterSplashZoneLimit Then
                HVariable = BinaryResources.GetInt(1)
                TLoss = ThickLoss(HVariable, logFile, CharAfterNumber)
                logFile.Add_SimpleEqual("Corrosion Loss due to Head ", "tHd" & Side, Math.Round(TLoss, BinaryResources.GetInt(18)), headPan)
            ElseIf PD < MeanLowWaterSplashZoneLimit Then
                HVariable = BinaryResources.GetInt(0)
                TLoss = ThickLoss(HVariable, logFile, CharAfterNumber)
                logFile.Add_SimpleEqual("Corrosion Loss due to Head ", "tHd" & Side, Math.Round(TLoss, BinaryResources.GetInt(18)), headPan)
            End If

            ' If no branch ran, TLoss keeps its initial 0.
            Return TLoss
        End Function

        ''' <summary>
        ''' Turns zone code H into a loss. Codes 0, 1 and 2 select the splash, intertidal and soil
        ''' values respectively; any other code leaves the loss at 0. With AnalysisType 0 the loss
        ''' is rate times DesignLife, for example 0.05 times 40 gives 2.0; otherwise the stored loss
        ''' is used unchanged.
        ''' </summary>
        Public Function ThickLoss(ByRef H As Integer, ByRef logFile As FormulaFormatting.FractionBuilder, ByRef CharAfterNumer As String) As Double
            Dim TLoss As Double

            ' Only the exact value 0 selects rates; every other AnalysisType takes the fixed-loss
            ' branch.
            If AnalysisType = 0 Then
                Select Case H
                    Case 0
                        TLoss = CorrosionRateSplashZone * DesignLife
                        logFile.Add_TwoParameterMultiply("Corroded Tloss (Left Side)", "tLwS", Math.Round(CorrosionRateSplashZone, BinaryResources.GetInt(21)), "", " = ", "RtSZW * DL", Math.Round(TLoss, BinaryResources.GetInt(23)), CharAfterNumer)
                    Case 1
                        TLoss = CorrosionRateIntertidalZone * DesignLife
                        logFile.Add_TwoParameterMultiply("Corroded Tloss (Left Side)", "tLwI ", Math.Round(CorrosionRateIntertidalZone, BinaryResources.GetInt(21)), "", " = ", "RtIZW * DL", Math.Round(TLoss, BinaryResources.GetInt(23)), CharAfterNumer)
                    Case 2
                        TLoss = CorrosionRateSoil * DesignLife
                        logFile.Add_TwoParameterMultiply("Corroded Tloss (Left Side)", "tLwSo", Math.Round(CorrosionRateSoil, BinaryResources.GetInt(21)), "", " = ", "RSzS * DL", Math.Round(TLoss, BinaryResources.GetInt(23)), CharAfterNumer)
                End Select
            Else
                Select Case H
                    Case 0
                        TLoss = ThickLossSplashZone
                        logFile.Add_SimpleEqual("Corroded Tloss (Left Side)", "tLwS", Math.Round(ThickLossSplashZone, BinaryResources.GetInt(21)), CharAfterNumer & "(NO CALC)")
                    Case 1
                        TLoss = ThickLossIntertidalZone
                        logFile.Add_SimpleEqual("Corroded Tloss (Left Side)", "tLwI", Math.Round(ThickLossIntertidalZone, BinaryResources.GetInt(21)), CharAfterNumer & "(NO CALC)")
                    Case 2
                        TLoss = ThickLossSoil
                        logFile.Add_SimpleEqual("Corroded Tloss (Left Side)", "tLwSo", Math.Round(ThickLossSoil, BinaryResources.GetInt(21)), CharAfterNumer & "(NO CALC)")
                End Select
            End If


            ' The same resource factor is applied in both modes after the zone value has been
            ' logged, so the log shows the value before and after it.
            TLoss *= BinaryResources.GetDouble(17)
            logFile.Add_SimpleEqual("Corroded Tloss = ", "tLw", Math.Round(TLoss, BinaryResources.GetInt(21)), "+ ")

            Return TLoss
        End Function

        ''' <summary>
        ''' Gets the loss on each face the same way TLossBothSides does, though here the first pass
        ''' is labelled Top and stored as RightHead. It then rebuilds the section properties in a
        ''' way that depends on OriginalBeam.Type. Types not handled below leave the returned beam's
        ''' properties as they were set at the start.
        ''' </summary>
        Public Function ReturnAdjustedSteelBeam(ByRef OriginalBeam As SteelBeamXml.SteelBeamSection, ByRef TYW As Double, ByRef BSubLayerMatrix As StageListHelpers.StageSettings, ByRef BYW As Integer, ByRef StressAngle As Double,
                                                ByRef logFile As FormulaFormatting.FractionBuilder, ByRef unitCon As ProjectInfoHelper.ProjectInfo2, Optional ByVal LeaveWebAlone As Boolean = False) As SteelBeamXml.SteelBeamSection
            Dim RaisedTopPWL As Double
            Dim TWLESS As Double
            Dim HighSplashEL As Double
            Dim LowSplashEL As Double

            Dim newBeam As SteelBeamXml.SteelBeamSection
            newBeam = OriginalBeam

            logFile.Add_SimpleText("Calculating corroded section properties for Steel Beam + Sheet Pile Wall")
            ' As in TLossBothSides, the second SetELWelevations call overwrites these four locals,
            ' so the first face's loss must be taken before that call.
            SetELWelevations(-1, BYW, BSubLayerMatrix, RaisedTopPWL, TWLESS, HighSplashEL, LowSplashEL, StressAngle)

            logFile.Add_SimpleEqual("Top of Steel Beam Point Elevation ", "YbT", Math.Round(RaisedTopPWL, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top of Steel Beam Water Elevation ", "YwT", Math.Round(TWLESS, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top of Steel Beam High Splash Elevation ", "YhsT", Math.Round(HighSplashEL, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Top of Steel Beam Low Splash Elevation ", "YlsT", Math.Round(LowSplashEL, BinaryResources.GetInt(2)), unitCon.Panel)

            Dim RightHead As Double = TLossOneSide(TYW, BSubLayerMatrix.LeftSurface(BSubLayerMatrix.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, RaisedTopPWL, TWLESS,
                                       HighSplashEL, LowSplashEL, logFile, unitCon.Panel, "Top", unitCon.Finish)

            logFile.Add_SimpleText("")
            SetELWelevations(BinaryResources.GetInt(0), BYW, BSubLayerMatrix, RaisedTopPWL, TWLESS, HighSplashEL, LowSplashEL, StressAngle)

            logFile.Add_SimpleEqual("Bottom of Steel Beam Point Elevation ", "YbB", Math.Round(RaisedTopPWL, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom of Steel Beam Water Elevation ", "YwB", Math.Round(TWLESS, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom of Steel Beam High Splash Elevation ", "YhsB", Math.Round(HighSplashEL, BinaryResources.GetInt(2)), unitCon.Panel)
            logFile.Add_SimpleEqual("Bottom of Steel Beam Low Splash Elevation ", "YlsB", Math.Round(LowSplashEL, BinaryResources.GetInt(2)), unitCon.Panel)

            Dim LeftHead As Double = TLossOneSide(TYW, BSubLayerMatrix.RightSurface(BinaryResources.GetInt(1)).Y, RaisedTopPWL, TWLESS,
                                       HighSplashEL, LowSplashEL, logFile, unitCon.Panel, "Bottom", unitCon.Finish)

            ' If both face losses equal the resource floor value, no geometry is rebuilt and the
            ' beam is returned as it is.
            If RightHead = BinaryResources.GetDouble(8) And LeftHead = BinaryResources.GetDouble(8) Then
                Return newBeam
            End If

            ' Types 0 and 3 rebuild the section from three rectangles. Types 1 and 5 recompute
            ' pipe properties from a new diameter and wall. Types 2 and 6 scale the existing
            ' properties by ratios of new to original geometry.
            Select Case OriginalBeam.Type
                Case 0, 3
                    'This is the case because these beams are welded.
                    'So the failure of flange t occurs in both outer flanges.
                    Dim tft As Double = Math.Max(OriginalBeam.tf - RightHead * BinaryResources.GetDouble(11), BinaryResources.GetDouble(8))
                    Dim tfb As Double = Math.Max(OriginalBeam.tf - LeftHead * BinaryResources.GetDouble(11), BinaryResources.GetDouble(8))

                    With logFile
                        .Add_TwoParameterSubtract("New top flange thickness ", "tf", " = ", "Height - degradation = ", "", "", Math.Round(tft, unitCon.Alignment + BinaryResources.GetInt(0)), unitCon.Finish)
                        .Add_TwoParameterSubtract("New bottom flange thickness ", "tf", " = ", "Height - degradation = ", "", "", Math.Round(tfb, unitCon.Alignment + BinaryResources.GetInt(0)), unitCon.Finish)
                    End With

                    'Web:
                    Dim tw As Double
                    ' The DR_Side setting decides which face's loss thins the web.
                    If BSubLayerMatrix.DR_Side > BinaryResources.GetInt(1) Then
                        tw = Math.Max(OriginalBeam.tw - BinaryResources.GetDouble(11) * LeftHead, BinaryResources.GetDouble(8))
                        logFile.Add_TwoParameterSubtract("New web thickness ", "tw", " = ", "max(Web Height - degradation; 8.0) = ", "", "", Math.Round(tw, unitCon.Alignment + BinaryResources.GetInt(0)), unitCon.Finish)
                    Else
                        tw = Math.Max(OriginalBeam.tw - BinaryResources.GetDouble(11) * RightHead, BinaryResources.GetDouble(8))
                        logFile.Add_TwoParameterSubtract("New web thickness ", "tw", " = ", "max(Web Height - degradation; 8.0) = ", "", "", Math.Round(tw, unitCon.Alignment + BinaryResources.GetInt(0)), unitCon.Finish)
                    End If

                    ' The web height uses the original flange thickness, so it does not grow when
                    ' the flanges thin.
                    Dim Hw As Double = newBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf
                    logFile.Add_TwoParameterSubtract("New height of web only (T_f's considered) ", "", " = ", "D - tft - (10*tf) = ", "", "", Math.Round(Hw, unitCon.Alignment), unitCon.Finish)

                    ' Both flanges get the same width, reduced by the larger of the two face
                    ' losses.
                    Dim bt As Double = OriginalBeam.bf - BinaryResources.GetDouble(11) * Math.Max(RightHead, LeftHead)
                    logFile.Add_ThreeParameterMerge("New top flange width ", "bt", " = ", "bf - degradation", "", "", "", "", "", "", "", "", "", "", "", Math.Round(bt, unitCon.Alignment), unitCon.Finish)

                    ' The corroded depth is rebuilt from the parts rather than taken from the
                    ' original D.
                    Dim DNew As Double = Hw + tfb + tft
                    logFile.Add_ThreeParameterAdd("Corroded section depth ", "DNew", " = ", "", "", "Hw", " + ", "tft", "", "", " + ", "tfb", "", Math.Round(DNew, unitCon.Alignment), unitCon.Finish)

                    ' Example: flanges 10 thick and 200 wide with a 400 by 8 web give 2000 + 3200
                    ' + 2000 = 7200.
                    Dim Area As Double = tft * bt + Hw * tw + tfb * bt
                    logFile.Add_FiveParameterAdd("Corroded section area ", "An", " = ", "tft", "", "", "*", "bt", "", " + ", "Hw", "*", "", "tw", " + ", "tfb", "", "", "*", "bt", "", Math.Round(Area, unitCon.Precision), unitCon.Texture)

                    ' A web clamped at the floor, or an area at or below it, returns a fresh beam
                    ' with only width, depth, the thinner flange and area set; every other field
                    ' keeps its default.
                    If tw = BinaryResources.GetDouble(8) Or Area <= BinaryResources.GetDouble(8) Then
                        Dim corrodedBeam As SteelBeamXml.SteelBeamSection
                        corrodedBeam.bf = bt
                        corrodedBeam.D = DNew
                        corrodedBeam.tf = Math.Min(tft, tfb)
                        corrodedBeam.A = Math.Max(Area, BinaryResources.GetDouble(8))
                        logFile.Add_SimpleText("Therefore, the steel beam is totally corroded in this X-Section.")
                        Return corrodedBeam
                    End If

                    ' Works out the neutral-axis position from the outer rectangle, minus the
                    ' voids beside the web, divided by the corroded area. Area is non-zero here
                    ' because of the early exit just above.
                    Dim dprime As Double = (DNew * bt * BinaryResources.GetDouble(17) * DNew - Hw * (bt - tw) * (BinaryResources.GetDouble(17) * Hw + tft)) / Area
                    logFile.Add_FractionSimple("Calculate the new location of the polar axis ", "dprime", "", "[", "", "", "", "", "", "", "", Math.Round(dprime, unitCon.Rounding), unitCon.Primer)

                    ' Applies the parallel-axis theorem to each of the three rectangles: its own
                    ' second moment plus area times the square of its offset from dprime.
                    newBeam.Ixx = bt * Math.Pow(tfb, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) +
                        tfb * bt * Math.Pow(DNew - BinaryResources.GetDouble(17) * tfb - dprime, BinaryResources.GetDouble(11)) +
                        bt * Math.Pow(tft, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) +
                        tft * bt * Math.Pow(dprime - BinaryResources.GetDouble(17) * tft, BinaryResources.GetDouble(11)) +
                        tw * Math.Pow(Hw, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) +
                        Math.Pow(dprime - BinaryResources.GetDouble(17) * DNew, BinaryResources.GetDouble(11)) * tw * Hw
                    logFile.Add_SimpleEqual("Adjusted Moment of Inertia is ", "Ixx", Math.Round(newBeam.Ixx, unitCon.Alignment), unitCon.Alignment & "^4")

                    ' Taking the smaller modulus of the two extreme fibres governs the stress.
                    ' Example: Ixx 1000, DNew 20 and dprime 8 give min(83.3, 125) = 83.3.
                    newBeam.Sxx = Math.Min(newBeam.Ixx / (DNew - dprime), newBeam.Ixx / dprime)
                    logFile.Add_FractionOneByTwo("Adjusted Elastic Section Modulus is ", "Sxx", " = ", "Ixx", "", "min(", "DNew - dprime", "", "; ", "dprime", "", Math.Round(newBeam.Sxx, unitCon.Alignment), unitCon.Finish & "^3")

                    ' The plastic modulus is not recomputed; it is scaled by the ratio of the
                    ' elastic moduli, so OriginalBeam.Sxx must be nonzero.
                    newBeam.Zxx *= newBeam.Sxx / OriginalBeam.Sxx
                    logFile.Add_FractionTwoByOne("Adjusted plastic Section Modulus is ", "Zxx", " = ", "Zxx0", "", "Sxx", "/", "", "Sxx0", " * ", "", Math.Round(newBeam.Zxx, unitCon.Decimals), unitCon.Decimals)

                    ' The second moment about the vertical axis is the sum of the three
                    ' rectangles' own moments, with no offset terms because they are centred on
                    ' that axis.
                    newBeam.Iyy = tfb * Math.Pow(bt, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) + Hw * Math.Pow(tw, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95) + tft * Math.Pow(bt, BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
                    logFile.Add_SimpleEqual("Adjusted Moment of Inertia is ", "Iyy", " " & Math.Round(newBeam.Iyy, unitCon.Rounding), unitCon.Primer)

                    newBeam.Syy = newBeam.Iyy / (BinaryResources.GetDouble(17) * bt)
                    newBeam.Zyy *= newBeam.Syy / OriginalBeam.Syy
                    newBeam.A = Area
                    newBeam.tf = Math.Min(tft, tfb)
                    newBeam.tw = tw
                    newBeam.bf = bt

                ' Pipe sections. Ixx, Sxx and Zxx are copied to the y-axis values because a
                ' circular section has the same properties about every axis.
                Case 1

                    If LeaveWebAlone = False Then
                        Dim tWebDegradation As Double
                        ' The wall loses a resource multiple of the combined face losses, with a
                        ' floor.
                        tWebDegradation = Math.Max(OriginalBeam.tP - BinaryResources.GetDouble(17) * (RightHead + LeftHead), BinaryResources.GetDouble(8))

                        With logFile
                            .Add_ThreeParameterMerge("New web thickness ", "tw", " = ", "max(tP - degradation, 8.0 = ", "", "", "", "", "", "", "", "", "", "", "", Math.Round(tWebDegradation, unitCon.Alignment), unitCon.Finish)
                        End With
                        Dim Dsecond As Double
                        ' The diameter swaps the original wall contribution for the corroded one,
                        ' using the same multiplier on both.
                        Dsecond = newBeam.D - newBeam.tP * BinaryResources.GetDouble(11) + tWebDegradation * BinaryResources.GetDouble(11)

                        With logFile
                            .Add_ThreeParameterMerge("New full diameter ", "D2", " = ", "D - tPo*c + twn", "", "", "", "", "", "", "", "", "", "", "", Math.Round(Dsecond, unitCon.Alignment), unitCon.Finish & " ")
                        End With

                        'Dsecond is now the new diameter of the pipe beam.
                        newBeam.Ixx = StrutFunctions.PipeI(Dsecond, tWebDegradation, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Iyy = newBeam.Ixx
                        newBeam.Sxx = StrutFunctions.PipeSxx(Dsecond, tWebDegradation, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Syy = newBeam.Sxx
                        newBeam.Zxx = StrutFunctions.PipeZ(Dsecond, tWebDegradation, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Zyy = newBeam.Zxx

                        newBeam.A = StrutFunctions.PipeA(Dsecond, tWebDegradation, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.D = Dsecond
                        newBeam.tP = tWebDegradation
                        newBeam.J = StrutFunctions.PipeJ(Dsecond, tWebDegradation, BinaryResources.GetInt(23))
                    Else
                        Dim trw As Double
                        ' With LeaveWebAlone set, the wall loses exactly the combined face losses
                        ' and the diameter shrinks by the same amount.
                        trw = Math.Max(OriginalBeam.tP - (RightHead + LeftHead), BinaryResources.GetDouble(8))

                        With logFile
                            .Add_ThreeParameterMerge("New web thickness ", "tw", " = ", "max(tP - degradation, 8.0 = ", "", "", "", "", "", "", "", "", "", "", "", Math.Round(trw, unitCon.Alignment), unitCon.Finish)
                        End With
                        Dim Dsecond As Double
                        Dsecond = newBeam.D - (RightHead + LeftHead)

                        With logFile
                            .Add_ThreeParameterMerge("New full diameter ", "D2", " = ", "D - (tPl + tPR)", "", "", "", "", "", "", "", "", "", "", "", Math.Round(Dsecond, unitCon.Alignment), unitCon.Finish & " ")
                        End With

                        'Dsecond is now the new diameter of the pipe beam.
                        newBeam.Ixx = StrutFunctions.PipeI(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Iyy = newBeam.Ixx
                        newBeam.Sxx = StrutFunctions.PipeSxx(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Syy = newBeam.Sxx
                        newBeam.Zxx = StrutFunctions.PipeZ(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.Zyy = newBeam.Zxx

                        newBeam.A = StrutFunctions.PipeA(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                        newBeam.D = Dsecond
                        newBeam.tP = trw
                        newBeam.J = StrutFunctions.PipeJ(Dsecond, trw, BinaryResources.GetInt(23))
                    End If

                ' For type 2, depth and width each shrink by the combined loss, while the plate
                ' thicknesses shrink by a multiple of it. Each property is then scaled by the
                ' ratio of the new to the original outer-minus-inner rectangle formula, so
                ' properties stored on the beam keep any offset from the formula.
                Case 2

                    Dim Dsecond As Double
                    Dim bsecond As Double

                    Dsecond = newBeam.D - RightHead - LeftHead
                    bsecond = newBeam.bf - (RightHead + LeftHead)

                    Dim tf As Double
                    Dim tw As Double
                    Dim tP As Double

                    tf = Math.Max(newBeam.tf - BinaryResources.GetDouble(17) * (RightHead + LeftHead), BinaryResources.GetDouble(8))
                    tw = Math.Max(newBeam.tw - BinaryResources.GetDouble(17) * (RightHead + LeftHead), BinaryResources.GetDouble(8))
                    tP = Math.Max(newBeam.tP - BinaryResources.GetDouble(17) * (RightHead + LeftHead), BinaryResources.GetDouble(8))

                    Dim A As Double
                    ' The corroded area is the outer rectangle minus the inner void, whose size
                    ' depends on the corroded tf and tw.
                    A = bsecond * Dsecond - (Dsecond - BinaryResources.GetDouble(11) * tf) * (bsecond - BinaryResources.GetDouble(11) * tw)
                    newBeam.A *= A / (OriginalBeam.bf * OriginalBeam.D - (OriginalBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf) * (OriginalBeam.bf - BinaryResources.GetDouble(11) * OriginalBeam.tw))

                    ' The same outer-minus-inner form is applied to the second moments, once for
                    ' the corroded geometry and once for the original, and only their ratio is
                    ' used.
                    Dim Ixx1 As Double = (bsecond * Math.Pow(Dsecond, BinaryResources.GetDouble(43)) - (bsecond - tw * BinaryResources.GetDouble(11)) * Math.Pow(Dsecond - BinaryResources.GetDouble(11) * tf, BinaryResources.GetDouble(43))) / BinaryResources.GetDouble(95)

                    Dim Iyy1 As Double = (Math.Pow(bsecond, BinaryResources.GetDouble(43)) * Dsecond - Math.Pow(bsecond - tw * BinaryResources.GetDouble(11), BinaryResources.GetDouble(43)) * (Dsecond - BinaryResources.GetDouble(11) * tf)) / BinaryResources.GetDouble(95)

                    Dim Ixx2 As Double = (OriginalBeam.bf * Math.Pow(OriginalBeam.D, BinaryResources.GetDouble(43)) - (OriginalBeam.bf - OriginalBeam.tw * BinaryResources.GetDouble(11)) * Math.Pow(OriginalBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf, BinaryResources.GetDouble(43))) / BinaryResources.GetDouble(95)

                    Dim Iyy2 As Double = (Math.Pow(OriginalBeam.bf, BinaryResources.GetDouble(43)) * OriginalBeam.D - Math.Pow(OriginalBeam.bf - OriginalBeam.tw * BinaryResources.GetDouble(11), BinaryResources.GetDouble(43)) * (OriginalBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf)) / BinaryResources.GetDouble(95)

                    newBeam.Ixx *= Ixx1 / Ixx2
                    newBeam.Iyy *= Iyy1 / Iyy2

                    newBeam.tw = tw
                    newBeam.tP = tP

                    Dim Sxx1 As Double = (bsecond * Math.Pow(Dsecond, BinaryResources.GetDouble(11)) - (bsecond - tw * BinaryResources.GetDouble(11)) * Math.Pow(Dsecond - BinaryResources.GetDouble(11) * tf, BinaryResources.GetDouble(11))) / BinaryResources.GetDouble(92)
                    Dim Sxx2 As Double = (OriginalBeam.bf * Math.Pow(OriginalBeam.D, BinaryResources.GetDouble(11)) - (OriginalBeam.bf - OriginalBeam.tw * BinaryResources.GetDouble(11)) * Math.Pow(OriginalBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf, BinaryResources.GetDouble(135))) / BinaryResources.GetDouble(92)

                    Dim Syy1 As Double = (Math.Pow(bsecond, BinaryResources.GetDouble(11)) * Dsecond - Math.Pow(bsecond - tw * BinaryResources.GetDouble(11), BinaryResources.GetDouble(11)) * (Dsecond - BinaryResources.GetDouble(11) * tf)) / BinaryResources.GetDouble(92)
                    Dim Syy2 As Double = (Math.Pow(OriginalBeam.bf, BinaryResources.GetDouble(11)) * OriginalBeam.D - Math.Pow(OriginalBeam.bf - OriginalBeam.tw * BinaryResources.GetDouble(11), BinaryResources.GetDouble(11)) * (OriginalBeam.D - BinaryResources.GetDouble(11) * OriginalBeam.tf)) / BinaryResources.GetDouble(92)

                    ' The plastic moduli follow the elastic-modulus ratios rather than being
                    ' recomputed.
                    newBeam.Sxx *= Sxx1 / Sxx2
                    newBeam.Syy *= Syy1 / Syy2

                    newBeam.Zxx *= Sxx1 / Sxx2
                    newBeam.Zyy *= Syy1 / Syy2

                Case 4
                    'This is incomplete currently.

                Case 5
                    'This applies to Pipe - for only the top side.
                    Dim trw As Double
                    ' This pipe case reduces the diameter by the combined face losses before
                    ' recomputing properties with StrutFunctions.
                    trw = Math.Max(OriginalBeam.tP - BinaryResources.GetDouble(17) * (RightHead + LeftHead), BinaryResources.GetDouble(8))

                    Dim Dsecond As Double
                    Dsecond = newBeam.D - (RightHead + LeftHead)
                    logFile.Add_ThreeParameterMerge("New full diameter ", "D2", " = ", "D - (tPl + tPR)", "", "", "", "", "", "", "", "", "", "", "", Math.Round(Dsecond, unitCon.Alignment), unitCon.Finish & " ")
                    trw = Dsecond / BinaryResources.GetDouble(11)

                    newBeam.Ixx = StrutFunctions.PipeI(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                    newBeam.Iyy = newBeam.Ixx
                    newBeam.Sxx = StrutFunctions.PipeSxx(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                    newBeam.Syy = newBeam.Sxx
                    newBeam.Zxx = StrutFunctions.PipeZ(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                    newBeam.Zyy = newBeam.Zxx

                    newBeam.A = StrutFunctions.PipeA(Dsecond, trw, BinaryResources.GetInt(23), logFile, "", unitCon)
                    newBeam.D = Dsecond
                    newBeam.tP = trw
                    newBeam.J = StrutFunctions.PipeJ(Dsecond, trw, BinaryResources.GetInt(23))

                ' A solid rectangle. Area scales with the product of the depth and width ratios,
                ' and each second moment scales with its bending-direction ratio raised to a
                ' resource power. Example: depth 400 to 380 and width 200 to 190 scale the area by
                ' 0.95 times 0.95, which is 0.9025.
                Case 6
                    Dim Dsecond As Double = newBeam.D - RightHead - LeftHead
                    Dim Bsecond As Double = newBeam.bf - (RightHead + LeftHead)

                    Dim AreaSecond As Double = Bsecond * Dsecond
                    newBeam.A *= AreaSecond / (OriginalBeam.D * OriginalBeam.bf)
                    newBeam.Ixx *= ((Dsecond / (OriginalBeam.D)) ^ BinaryResources.GetDouble(43)) * (Bsecond / (OriginalBeam.bf))
                    newBeam.Iyy *= ((Bsecond / (OriginalBeam.bf)) ^ BinaryResources.GetDouble(43)) * (Dsecond / (OriginalBeam.D))

                    newBeam.Sxx *= ((Dsecond / (OriginalBeam.D)) ^ BinaryResources.GetDouble(11)) * (Bsecond / (OriginalBeam.bf))
                    newBeam.Syy *= ((Bsecond / (OriginalBeam.bf)) ^ BinaryResources.GetDouble(11)) * (Dsecond / (OriginalBeam.D))

                    newBeam.Zxx *= ((Dsecond / (OriginalBeam.D)) ^ BinaryResources.GetDouble(11)) * (Bsecond / (OriginalBeam.bf))
                    newBeam.Zyy *= ((Bsecond / (OriginalBeam.bf)) ^ BinaryResources.GetDouble(11)) * (Dsecond / (OriginalBeam.D))
            End Select

            ' Type 4 and any type with no Case also reach this line, with newBeam as set at the
            ' start.
            Return newBeam
        End Function

        ''' <summary>
        ''' Computes separate values with and without corrosion for the steel piles plus the sheet,
        ''' then scales NewCPile's Ixx, Sxx and Zxx by the ratio of the two. Example: SPile.Ixx 500,
        ''' Quantity 2 and bCorr.Ixx 100 give 1100. Corroded values of 400 and 80 give 880, so
        ''' result.Ixx is multiplied by 0.8.
        ''' </summary>
        Public Function CombiWallReturnEquivalentBeam(ByRef NewCPile As SteelBeamXml.SteelBeamSection, ByRef SC As SheetPileTools.SheetPileSection, ByRef Tw As Double, ByRef BSubLayerMatrix As StageListHelpers.StageSettings, ByRef Side As Integer,
                                                      ByRef sa As Double, ByRef Quantity As Integer, ByRef SPile As SteelBeamXml.SteelBeamSection, ByRef DistSheetPileToWaterLine As Double,
                                                      ByRef DepthToExcavation As Double, ByRef SheetCorrodeTop As Double, ByRef unitCon As ProjectInfoHelper.ProjectInfo2, ByRef LogFile As FormulaFormatting.FractionBuilder) As SteelBeamXml.SteelBeamSection
            Dim result As SteelBeamXml.SteelBeamSection = NewCPile
            LogFile.Add_SimpleText("Adjusting new concrete pile and sheet pile for partial sub-section corrosion VERSUS the steel beam for CombiWall.")
            ' The steel pile is corroded with the shared stage settings and angle, so both wall
            ' faces use the same water definitions as the sheet.
            Dim NewBeamUnchanged = ReturnAdjustedSteelBeam(SPile, Tw, BSubLayerMatrix, Side, sa, LogFile, unitCon, BinaryResources.GetInt(1) <> 0)

            Dim tt As SteelBeamXml.SteelBeamSection
            ' The sheet's equivalent beam is built before corrosion; the width argument is a
            ' resource multiple of the flange width times unitCon.Span.
            Dim bCorr = WallDesign.ReturnEquivalentBeamFromSheetPile(SC, DepthToExcavation, SheetCorrodeTop, BinaryResources.GetDouble(11) * SC.FlangeWidth * unitCon.Span, unitCon, CountryLookup.Project3D.OptionFlagJ)
            tt = bCorr

            LogFile.Add_SimpleText("Adjusting sheet pile values to those after corrosion loss since it was calculated before corrosion loss.")

            Dim OrigtF As Double

            ' Corrodes tt in place with the sheet's own thickness ratio; OrigtF receives the total
            ' sheet loss through the ByRef chain.
            AdjustSheetBeamProperties(tt, Tw, BSubLayerMatrix, Side, SC, OrigtF, sa, LogFile, unitCon)
            ' The total before corrosion: the original steel pile counted Quantity times, plus the
            ' sheet's equivalent beam.
            Dim NewI As Double = SPile.Ixx * Quantity + bCorr.Ixx
            Dim NewS As Double = SPile.Sxx * Quantity + bCorr.Sxx

            ' The corroded total, built the same way from the adjusted steel pile and the adjusted
            ' sheet values.
            Dim NewINC As Double = NewBeamUnchanged.Ixx * Quantity + tt.Ixx
            Dim NewSNC As Double = NewBeamUnchanged.Sxx * Quantity + tt.Sxx

            LogFile.Add_TwoParameterAdd("The new I-value for the whole area of piles + Sheetpile is given by", "In", " = ", "I_sp + I_csp = ", "", "", Math.Round(NewINC, unitCon.Rounding), unitCon.Primer)
            LogFile.Add_TwoParameterAdd("The new I-nc value for the whole area of piles + Sheetpile is given by", "ML", " = ", "M_sp + M_csp = ", "", "", Math.Round(NewSNC, unitCon.Decimals), unitCon.Pattern)

            ' The plastic modulus uses the elastic-modulus ratio. NewI and NewS must be nonzero,
            ' or the results become infinite or NaN.
            result.Ixx *= NewINC / NewI
            result.Sxx *= NewSNC / NewS
            result.Zxx *= NewSNC / NewS

            LogFile.Add_FractionTwoByOne("Hence adjusting I_xx given by : ", "I_ssxx", "", "I_xx1/I_xx0", "", "", "", "", "", "", "", Math.Round(result.Ixx, unitCon.Rounding), unitCon.Primer)
            LogFile.Add_FractionTwoByOne("Hence adjusting S_xx given by : ", "S_ssxx", "", "S_xx1/S_xx0", "", "", "", "", "", "", "", Math.Round(result.Sxx, unitCon.Decimals), unitCon.Pattern)
            LogFile.Add_FractionTwoByOne("Hence adjusting Z_xx given by : ", "Z_ssxx", "", "Z_xx1/Z_xx0", "", "", "", "", "", "", "", Math.Round(result.Zxx, unitCon.Decimals), unitCon.Pattern)

            Return result

        End Function

    End Class

End Module
