Partial Module WaveAnalysisModule

    ''' <summary>
    ''' Set once when the module initializes, by comparing resource integer 0 with zero, so it is
    ''' True exactly when that resource is nonzero.
    ''' </summary>
    Public DefaultFlag As Boolean = BinaryResources.GetInt(0) <> 0

    Partial Public Class WaveAnalysisSettings

        'wave analysis method used 
        Public DesignMethod As Integer
        ''' <summary>
        ''' DesignMethod_Seaward is copied by Clone and written by WriteToXml along with
        ''' DesignMethod.
        ''' </summary>
        Public DesignMethod_Seaward As Integer = BinaryResources.GetInt(0)

        ''' <summary>
        ''' ReferenceDepth is neither copied by Clone nor written by WriteToXml, so a clone takes
        ''' its initializer value instead of the source's value.
        ''' </summary>
        Public ReferenceDepth As Double = BinaryResources.GetDouble(8)

        Public Const DesignMethodCode0 = 0

        ''' <summary>
        ''' These two Booleans start False. WriteToXml writes them through CStr, which gives "True"
        ''' or "False".
        ''' </summary>
        Public LowWaveBaseAssumeUplift As Boolean
        Public LowWaveBaseUplift_UseLandwardValue As Boolean

        Public BETA As Double
        ''' <summary>
        ''' Hdesign starts at 0 and is one of the nine fields that ModifyUnits scales.
        ''' </summary>
        Public Hdesign As Double
        ''' <summary>
        ''' Hdesign_Option selects the text prefix in ReturnHDesign, which recognizes the values 0
        ''' to 4.
        ''' </summary>
        Public Hdesign_Option As Integer = BinaryResources.GetInt(0)

        Public Const HdesignOptionCode0 = 0
        Public Const HdesignOptionCode2 = 2
        Public Const HdesignOptionCode4 = 4

        ''' <summary>
        ''' The height fields from Hs through Hmo are scaled by ModifyUnits. H1_3 and H1_10 have no
        ''' initializer and start at 0.
        ''' </summary>
        Public Hs As Double = BinaryResources.GetDouble(43)
        Public Hsi As Double = BinaryResources.GetDouble(43)
        Public WaveHeight As Double = BinaryResources.GetDouble(43)
        Public DeepWaterHeight As Double = BinaryResources.GetDouble(9)
        Public H1_3 As Double
        Public H1_10 As Double
        Public Hmo As Double = BinaryResources.GetDouble(2)

        ''' <summary>
        ''' WriteToXml writes SelectedMode under the element name "k", so any reader must use that
        ''' name and not the field name.
        ''' </summary>
        Public SelectedMode As Integer = BinaryResources.GetInt(1381)

        ''' <summary>
        ''' The duration and period fields are not touched by ModifyUnits, so they keep their values
        ''' when units change. WriteToXml writes PeakPeriod as "Tp" and SignificantPeriod as "T1_3".
        ''' </summary>
        Public Duration As Double = BinaryResources.GetDouble(92)
        Public PeakPeriod As Double = BinaryResources.GetDouble(690)
        Public SignificantPeriod As Double = BinaryResources.GetDouble(93)
        Public Tavg As Double = BinaryResources.GetDouble(94)
        Public Tloc As Double = BinaryResources.GetDouble(92)

        ''' <summary>
        ''' WaveLength is scaled by ModifyUnits and written to XML under the element name "L".
        ''' </summary>
        Public WaveLength As Double = BinaryResources.GetDouble(88)

        Public WaveLengthMethod As Integer = BinaryResources.GetInt(1)

        Public Const WaveLengthMethodCode3 = 3
        Public Const WaveLengthMethodCode4 = 4
        ''' <summary>
        ''' Side is copied by Clone and written by WriteToXml. ReturnWaveSideDescription takes its
        ''' code as a parameter rather than reading this field.
        ''' </summary>
        Public Side As Integer = BinaryResources.GetInt(1)
        Public Const SideCode0 = 0
        Public Const SideCode1 = 1
        Public Const SideCode3 = 3
        Public WaveType As Integer = BinaryResources.GetInt(1)
        Public WaveTypeLeft As Integer = BinaryResources.GetInt(0)
        Public WaveTypeRight As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' The three Goda fields share one initializer resource and are copied and serialized
        ''' together.
        ''' </summary>
        Public Goda_l1 As Double = BinaryResources.GetDouble(9)
        Public Goda_l2 As Double = BinaryResources.GetDouble(9)
        Public Goda_l3 As Double = BinaryResources.GetDouble(9)
        Public Const WaveTypeCode1 = 1
        Public BrokenTopOption As Integer
        Public Const BrokenTopCode0 = 0
        Public Const BrokenTopCode1 = 1
        ''' <summary>
        ''' Clone and WriteToXml cover the fields from RubbleMoundReductions down to
        ''' FootingIncludeUplift, but none declared after FootingIncludeUplift.
        ''' </summary>
        Public RubbleMoundReductions As Integer = BinaryResources.GetInt(1)
        Public Const RubbleMoundCode0 = 0
        Public Const RubbleMoundCode1 = 1
        Public UseLowWaveAdjustment As Boolean = BinaryResources.GetInt(1) <> 0
        Public lowWaveAdjust As Double = BinaryResources.GetDouble(17)
        Public Cr As Double = BinaryResources.GetDouble(9)
        Public EuroTopEquation As Integer = BinaryResources.GetInt(1)
        Public Const EuroTopCode0 = 0
        Public Const EuroTopCode1 = 1
        Public Const EuroTopCode2 = 2
        Public Const EuroTopCode3 = 3
        Public Const EuroTopCode5 = 5
        Public Const EuroTopCode6 = 6
        Public Const EuroTopCode7 = 7
        ''' <summary>
        ''' AlphaMode has no initializer and starts at 0. WriteToXml writes it under the element
        ''' name "ArmorType", not under its own name.
        ''' </summary>
        Public AlphaMode As Integer
        Public Const ExtraOptionCode0 = 0
        Public Const ExtraOptionCode1 = 1
        Public Const ExtraOptionCode2 = 2

        ''' <summary>
        ''' Cp is shown in ReturnASCE7CAT only when ASCE7_RISK_CATEGORY is 4.
        ''' </summary>
        Public Cp As Double = BinaryResources.GetDouble(100)

        ''' <summary>
        ''' ASCE7_RISK_CATEGORY starts at 0, which ReturnASCE7CAT turns into "RC 1 (Low hazard)".
        ''' </summary>
        Public ASCE7_RISK_CATEGORY As Integer
        Public Const RiskCategoryCode0 = 0
        Public Const RiskCategoryCode2 = 2
        Public Const RiskCategoryCode3 = 3

        Public isASCEbreakingWave As Boolean = BinaryResources.GetInt(1) <> 0
        Public FootingIncludeUplift As Boolean = BinaryResources.GetInt(0) <> 0

        ''' <summary>
        ''' From here to the end, option, geometry and depth fields get their initializer values on
        ''' every New. Clone neither copies nor serializes them, so a clone resets them.
        ''' </summary>
        Public FootingOption As Integer = BinaryResources.GetInt(1)
        Public ScourOption As Integer = BinaryResources.GetInt(3)

        Public BermSelection As Integer = BinaryResources.GetInt(1)
        Public ArmorOption As Integer = BinaryResources.GetInt(1)

        Public ToeWidth As Double = BinaryResources.GetDouble(9)

        Public ToeOptionIndex As Integer
        Public Const UpliftCode0 = 0
        Public Const UpliftCode1 = 1

        Public Const SlopeCode0 = 0
        Public Const SlopeCode1 = 1
        Public Const SlopeCode2 = 2
        Public SlopeOption As Integer = BinaryResources.GetInt(1)
        Public SlopeAngle As Double = BinaryResources.GetDouble(8)
        Public Const ScourCode0 = 0
        Public Const ScourCode1 = 1
        Public Const FreeboardCode0 = 0
        Public Const FreeboardCode1 = 1
        Public Const FreeboardCode2 = 2
        Public Const FreeboardCode3 = 3
        Public Const FreeboardCode4 = 4

        Public Const RunupCode0 = 0
        Public Const RunupCode1 = 1
        Public Const RunupCode2 = 2
        Public Const RunupCode3 = 3
        Public Const ArmorFamilyCode1 = 1
        Public Const ArmorFamilyCode2 = 2
        Public Const ArmorFamilyCode3 = 3
        Public Const ArmorFamilyCode4 = 4
        Public Const ArmorFamilyCode5 = 5
        Public Const ArmorFamilyCode6 = 6

        ''' <summary>
        ''' Freeboard, Distance, Depth and WaterLevel are lengths by their role but are not scaled
        ''' by ModifyUnits.
        ''' </summary>
        Public Freeboard As Double = BinaryResources.GetDouble(16)
        Public ArmorType As Integer = BinaryResources.GetInt(1)
        Public Const ArmorTypeCode1 = 1
        Public Const ArmorTypeCode2 = 2
        Public Const ArmorTypeCode3 = 3
        Public Const ArmorTypeCode4 = 4
        Public Const ArmorTypeCode5 = 5
        Public Const ArmorTypeCode6 = 6

        Public CoverOption As Integer = BinaryResources.GetInt(1)

        Public Const CoverCode1 = 1
        Public Const CoverCode2 = 2
        Public Const CoverCode3 = 3
        Public Const CoverCode4 = 4
        Public Const CoverCode5 = 5
        Public ModelOption As Integer = BinaryResources.GetInt(1)
        Public Const ModelCode0 = 0
        Public Const ModelCode1 = 1

        Public RunupFactor As Double = BinaryResources.GetDouble(2)
        Public RunupOption As Integer = BinaryResources.GetInt(1)
        Public Const RunupOptionCode1 = 1
        Public Const RunupOptionCode2 = 2
        Public Const RunupOptionCode3 = 3
        Public Const RunupOptionCode4 = 4
        Public Const RunupOptionCode5 = 5
        Public Distance As Double = BinaryResources.GetDouble(60)
        Public DistanceOption As Integer = BinaryResources.GetInt(1)
        Public Const DepthCode1 = 1
        Public Depth As Double = BinaryResources.GetDouble(1620)
        Public WaterLevel As Double = BinaryResources.GetDouble(52)
        Public LoadOption As Integer = BinaryResources.GetInt(0)


        Public Const LoadCode0 = 0
        Public Const LoadCode1 = 1
        Public Const LoadCode2 = 2
        Public ResultOption As Integer = BinaryResources.GetInt(1)
        Public Const ResultCode1 = 1
        Public Const ResultCode2 = 2
        Public Const ResultCode3 = 3

        ''' <summary>
        ''' The constructor does nothing itself. All state comes from the field initializers, which
        ''' run on every New, including the one inside Clone.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Maps DesignMethod 0 to 12 to a fixed description and returns an empty string for any
        ''' other value. Cases 11 and 12 append ReturnASCE7CAT, so their text also depends on
        ''' ASCE7_RISK_CATEGORY and, for category 4, on Cp.
        ''' </summary>
        Public Function ReturnDesignMethod() As String

            Select Case DesignMethod

                Case 0
                    Return ("Open Piling model without opening.")
                Case 1
                    Return ("Open Piling model with Classic open piling design, Bouwstein geometry.")
                Case 2
                    Return ("Open Piling Model with simplified open piling design, bouwstein geometry.")
                Case 3
                    Return ("Open piling model with open piling method, user geometry. ")
                Case 4
                    Return ("Open piling model with simplified open piling design, user geometry.")
                Case 5
                    Return ("Mound Type")
                Case 6
                    Return ("Fully Propped ")
                Case 7
                    Return ("None")
                Case 8
                    Return ("Mound Design")
                Case 9
                    Return ("Standard Wall Supported")
                Case 10
                    Return ("Isolated Foundation, Open Piling Model. ")
                Case 11
                    ' The " - " separator goes between the label and the category text.
                    Return ("Isolated Foundation, ASCE 7-16 Guidance - ") + ReturnASCE7CAT()
                Case 12
                    Return ("Isolated Foundation, ASCE 7-16 Supported" + ReturnASCE7CAT())
                Case Else
                    Return ("")
            End Select

        End Function

        ''' <summary>
        ''' Reads DesignMethod, tests it first against literal 0 and then against resource integer
        ''' 0, and returns an empty string otherwise. Select Case takes the first matching case.
        ''' </summary>
        Public Function ReturnDesignMethod_Seaward() As String

            Select Case DesignMethod

                Case 0
                    Return ("Open Piling model without opening.")
                Case BinaryResources.GetInt(0)
                    Return ("Isolated Foundation, Open Piling Model.")
                Case Else
                    Return ("")
            End Select

        End Function

        ''' <summary>
        ''' Builds a label from a prefix chosen by Hdesign_Option and the rounded value returned by
        ''' Return_Hinc. That call is passed Nothing for its steps argument and a newly created
        ''' ProjectInfo2. If Hdesign_Option is outside 0 to 4, str stays vbNullString. String
        ''' concatenation with + treats that as empty, so only the rounded number is returned.
        ''' </summary>
        Public Function ReturnHDesign() As String

            Dim str As String = vbNullString
            Dim y As Double = Return_Hinc(Nothing, New ProjectInfoHelper.ProjectInfo2)

            Select Case Hdesign_Option

                Case 0
                    str = "Hdesign overspeed (H20="

                Case 1
                    str = "Hdesign overspeed1 (Hrms="

                Case 2
                    str = "Hdesign overspeed2 (Hrms="

                Case 3
                    str = "Hdesign overspeed1 (Hinc="

                Case 4
                    str = "Hdesign overspeed2 (Hinc="

            End Select

            ' The value is rounded to resource integer 2 digits. The prefix opens a parenthesis
            ' before the number.
            Return str + CStr(Math.Round(y, BinaryResources.GetInt(2)))

        End Function

        ''' <summary>
        ''' Risk categories 0 to 3 give fixed labels, category 4 gives Cp rounded to resource
        ''' integer 2 digits, and any other value gives an empty string.
        ''' </summary>
        Public Function ReturnASCE7CAT() As String

            Select Case ASCE7_RISK_CATEGORY
                Case 0
                    Return "RC 1 (Low hazard)"
                Case 1
                    Return "RC2 (Other structures)"
                Case 2
                    Return "RC3 (Substantial hazard)"
                Case 3
                    Return "RC4 (Essential Facilitates)"
                Case 4
                    Return "C’p =" + CStr(Math.Round(Cp, BinaryResources.GetInt(2)))
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' sideCode is tested first against ExtraOptionCode0, which is 0, and then against resource
        ''' integer 0. The first match wins, and any other code gives an empty string.
        ''' </summary>
        Public Function ReturnWaveSideDescription(ByRef sideCode As Integer) As String

            Select Case sideCode

                Case ExtraOptionCode0
                    Return "Seaward Side"
                Case BinaryResources.GetInt(0)
                    Return "Landward Side"
                Case Else
                    Return ""

            End Select

        End Function


        ''' <summary>
        ''' Multiplies the nine height and length fields by U.L, then, if DoRound is set, rounds
        ''' each one to U.h digits. Rounding comes after scaling, so the digits apply in the new
        ''' units. The call is not idempotent: with U.L at 3, WaveHeight 2 becomes 6 on the first
        ''' call and 18 on the second. Math.Round with a digit count uses round-half-to-even by
        ''' default.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            Hdesign *= U.L
            WaveHeight *= U.L
            DeepWaterHeight *= U.L
            H1_10 *= U.L
            H1_3 *= U.L
            Hs *= U.L
            Hsi *= U.L
            Hmo *= U.L
            WaveLength *= U.L

            If DoRound Then

                Hdesign = Math.Round(Hdesign, U.h)
                WaveHeight = Math.Round(WaveHeight, U.h)
                DeepWaterHeight = Math.Round(DeepWaterHeight, U.h)
                H1_10 = Math.Round(H1_10, U.h)
                H1_3 = Math.Round(H1_3, U.h)
                Hs = Math.Round(Hs, U.h)
                Hsi = Math.Round(Hsi, U.h)
                Hmo = Math.Round(Hmo, U.h)
                WaveLength = Math.Round(WaveLength, U.h)

            End If

        End Sub

        ''' <summary>
        ''' Returns a new instance with the listed fields copied from this one. Every field not
        ''' listed, from ReferenceDepth through ResultOption, takes its initializer value. A field
        ''' that must survive cloning needs its own line here.
        ''' </summary>
        Public Function Clone() As WaveAnalysisSettings

            Return New WaveAnalysisSettings With {
                .DesignMethod = Me.DesignMethod,
                .DesignMethod_Seaward = Me.DesignMethod_Seaward,
                .LowWaveBaseAssumeUplift = Me.LowWaveBaseAssumeUplift,
                .LowWaveBaseUplift_UseLandwardValue = Me.LowWaveBaseUplift_UseLandwardValue,
                .BETA = Me.BETA,
                .Hdesign = Me.Hdesign,
                .Hdesign_Option = Me.Hdesign_Option,
                .Hs = Me.Hs,
                .WaveHeight = Me.WaveHeight,
                .DeepWaterHeight = Me.DeepWaterHeight,
                .H1_3 = Me.H1_3,
                .H1_10 = Me.H1_10,
                .Hsi = Me.Hsi,
                .SelectedMode = Me.SelectedMode,
                .Duration = Me.Duration,
                .Hmo = Me.Hmo,
                .PeakPeriod = Me.PeakPeriod,
                .SignificantPeriod = Me.SignificantPeriod,
                .Tavg = Me.Tavg,
                .Tloc = Me.Tloc,
                .WaveLength = Me.WaveLength,
                .WaveLengthMethod = Me.WaveLengthMethod,
                .Side = Me.Side,
                .WaveType = Me.WaveType,
                .WaveTypeLeft = Me.WaveTypeLeft,
                .WaveTypeRight = Me.WaveTypeRight,
                .Goda_l1 = Me.Goda_l1,
                .Goda_l2 = Me.Goda_l2,
                .Goda_l3 = Me.Goda_l3,
                .BrokenTopOption = Me.BrokenTopOption,
                .RubbleMoundReductions = Me.RubbleMoundReductions,
                .UseLowWaveAdjustment = Me.UseLowWaveAdjustment,
                .lowWaveAdjust = Me.lowWaveAdjust,
                .Cr = Me.Cr,
                .EuroTopEquation = Me.EuroTopEquation,
                .AlphaMode = Me.AlphaMode,
                .Cp = Me.Cp,
                .ASCE7_RISK_CATEGORY = Me.ASCE7_RISK_CATEGORY,
                .isASCEbreakingWave = Me.isASCEbreakingWave,
                .FootingIncludeUplift = Me.FootingIncludeUplift
                           }

        End Function


        ''' <summary>
        ''' Writes one WaveAnalysisSettings element, tagged with keyA as its key attribute,
        ''' containing the same fields that Clone copies. The element is opened and closed here, so
        ''' the caller only has to position the writer. CStr formats Doubles using the current
        ''' culture. Several element names differ from the field names: WaveHeight is "H",
        ''' DeepWaterHeight is "ho", WaveLength is "L" and AlphaMode is "ArmorType". Any reader must
        ''' match those names.
        ''' </summary>
        Public Sub WriteToXml(ByRef xmlout As Xml.XmlWriter, ByRef keyA As String)

            xmlout.WriteStartElement("WaveAnalysisSettings")
            xmlout.WriteAttributeString("key", keyA)
            xmlout.WriteElementString("DesignMethod", CStr(DesignMethod))
            xmlout.WriteElementString("DesignMethod_Seaward", CStr(DesignMethod_Seaward))
            xmlout.WriteElementString("LowWaveBaseAssumeUplift", CStr(LowWaveBaseAssumeUplift))
            xmlout.WriteElementString("LowWaveBaseUplift_UseLandwardValue", CStr(LowWaveBaseUplift_UseLandwardValue))
            xmlout.WriteElementString("BETA", CStr(BETA))
            xmlout.WriteElementString("Hdesign", CStr(Hdesign))
            xmlout.WriteElementString("Hdesign_Option", CStr(Hdesign_Option))
            xmlout.WriteElementString("Hs", CStr(Hs))
            xmlout.WriteElementString("Hsi", CStr(Hsi))
            xmlout.WriteElementString("H", CStr(WaveHeight))
            xmlout.WriteElementString("ho", CStr(DeepWaterHeight))
            xmlout.WriteElementString("H1_3", CStr(H1_3))
            xmlout.WriteElementString("H1_10", CStr(H1_10))
            xmlout.WriteElementString("Hmo", CStr(Hmo))
            xmlout.WriteElementString("k", CStr(SelectedMode))
            xmlout.WriteElementString("Duration", CStr(Duration))
            xmlout.WriteElementString("Tp", CStr(PeakPeriod))
            xmlout.WriteElementString("T1_3", CStr(SignificantPeriod))
            xmlout.WriteElementString("Tavg", CStr(Tavg))
            xmlout.WriteElementString("Tloc", CStr(Tloc))
            xmlout.WriteElementString("L", CStr(WaveLength))
            xmlout.WriteElementString("WaveLengthMethod", CStr(WaveLengthMethod))
            xmlout.WriteElementString("Side", CStr(Side))
            xmlout.WriteElementString("WaveType", CStr(WaveType))
            xmlout.WriteElementString("WaveTypeLeft", CStr(WaveTypeLeft))
            xmlout.WriteElementString("WaveTypeRight", CStr(WaveTypeRight))
            xmlout.WriteElementString("Goda_l1", CStr(Goda_l1))
            xmlout.WriteElementString("Goda_l2", CStr(Goda_l2))
            xmlout.WriteElementString("Goda_l3", CStr(Goda_l3))
            xmlout.WriteElementString("BrokenTopOption", CStr(BrokenTopOption))
            xmlout.WriteElementString("RubbleMoundReductions", CStr(RubbleMoundReductions))
            xmlout.WriteElementString("UseLowWaveAdjustment", CStr(UseLowWaveAdjustment))
            xmlout.WriteElementString("lowWaveAdjust", CStr(lowWaveAdjust))
            xmlout.WriteElementString("Cr", CStr(Cr))
            xmlout.WriteElementString("EuroTopEquation", CStr(EuroTopEquation))
            xmlout.WriteElementString("ArmorType", CStr(AlphaMode))
            xmlout.WriteElementString("Cp", CStr(Cp))
            xmlout.WriteElementString("ASCE7_RISK_CATEGORY", CStr(ASCE7_RISK_CATEGORY))
            xmlout.WriteElementString("isASCEbreakingWave", CStr(isASCEbreakingWave))
            xmlout.WriteElementString("FootingIncludeUplift", CStr(FootingIncludeUplift))
            ' Closing the element here keeps the writer's nesting balanced for whatever the caller
            ' writes next.
            xmlout.WriteEndElement()

        End Sub

    End Class

End Module
