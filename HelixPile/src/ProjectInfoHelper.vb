Option Explicit On

''' <summary>
''' Groups the ProjectInfo2 structure with routines that do five things: reset it to unit-system
''' defaults, copy its free-text fields between instances, draw a printed page header from it, write
''' it to a delimited string or to XML, and read it back from XML. Every routine takes the structure
''' ByRef except PrintHeader, so changes made inside these routines, including the null-filling done
''' before serialization, stay in the caller's variable.
''' </summary>
Module ProjectInfoHelper


    ''' <summary>
    ''' ProjectInfo2 is a value type, so assigning it or passing it ByVal copies every field.
    ''' Members declared with Dim inside a Structure are Public. Many of the properties below have
    ''' no storage of their own. They read and write one of the named fields, so several property
    ''' names can share a single value.
    ''' </summary>
    Public Structure ProjectInfo2

        ''' <summary>
        ''' Name, Engineer, FileNumber, Description and Company are the free-text fields that
        ''' ProjectInfoToString writes tab-separated and that the XML routines write under their own
        ''' element names.
        ''' </summary>
        Dim Name As String
        Dim Engineer As String
        Dim FileNumber As String
        ''' <summary>
        ''' CalcDate is held as text, not as a Date. Assigning Date.Today converts it with the
        ''' current culture's date format, and ProjectInfoFromXML stores whatever text the XML
        ''' contains.
        ''' </summary>
        Dim CalcDate As String
        Dim Description As String
        Dim Company As String
        ''' <summary>
        ''' Left, Right, Top and Bottom are doubles that only the argument-less ResetProjectInfo
        ''' sets, from BinaryResources. They are written out by both serializers and read back from
        ''' XML.
        ''' </summary>
        Dim Left As Double
        Dim Right As Double
        Dim Top As Double
        Dim Bottom As Double
        ''' <summary>
        ''' Panel, Material, Grade, Finish, Coating and the label fields after them hold display
        ''' strings chosen by the UnitSystem branch of ResetProjectInfo. The alias properties
        ''' further down expose them under other names.
        ''' </summary>
        Dim Panel As String
        Dim Material As String
        Dim Grade As String
        Dim Finish As String
        Dim Coating As String
        Dim Thickness As String
        Dim Revision As String
        ''' <summary>
        ''' UnitSystem selects one of seven cases, 1 to 7, in ResetProjectInfo. Any other value
        ''' leaves the labels and factors untouched.
        ''' </summary>
        Dim UnitSystem As Integer
        Dim Texture As String
        Dim Pattern As String
        Dim Primer As String
        Dim Sealant As String
        Dim Hardener As String
        Dim Solvent As String
        Dim Pigment As String
        Dim Binder As String
        Dim Additive As String
        Dim Finishing As String
        Dim Packaging As String
        ''' <summary>
        ''' Width through Weight are numeric values assigned per unit system in ResetProjectInfo,
        ''' mostly from BinaryResources. Ratio is sometimes derived from Width and Scale instead.
        ''' </summary>
        Dim Width As Double
        Dim Height As Double
        Dim Spacing As Double
        Dim Gap As Double
        Dim Offset As Double
        Dim Span As Double
        Dim Clearance As Double
        Dim Scale As Double
        Dim Depth As Double
        Dim Radius As Double
        Dim Ratio As Double
        Dim Weight As Double
        ''' <summary>
        ''' Precision, Rounding, Decimals, Alignment, Style and Flags are integer digit counts. Each
        ''' is also reachable through one or more of the alias properties below.
        ''' </summary>
        Dim Precision As Integer
        Dim Rounding As Integer
        Dim Decimals As Integer
        Dim Alignment As Integer
        Dim Style As Integer
        Dim Flags As Integer
        Dim Tolerance As Double
        Dim Factor As Double
        ''' <summary>
        ''' Comments, Remarks, Keywords, Reference and Author are written to XML under the element
        ''' names Street, City, State, ZIPCode and a decoded name. ProjectInfoFromXML maps them back
        ''' under the same names.
        ''' </summary>
        Dim Comments As String
        Dim Remarks As String
        Dim Keywords As String
        Dim Reference As String
        Dim Author As String

        Dim x As Double
        Dim ConvLD As Double
        Dim z As Double
        Dim SUM_OnlySoilIsConcernedAY As String
        Dim s As Double
        Dim StressUnit As String
        Dim FractionDigits As Integer
        Dim RadiusDigits As Integer
        Dim m As String
        Dim perM As String
        Dim UnitDS As String
        Dim DecimalPlaces As Integer
        Dim SafetyFactor As String
        Dim DecimalNumbers As Integer
        Dim ModulusDigits As Integer
        Dim TorsionDigits As Integer
        Dim ModulusUnit As String
        Dim Unit_Font As String
        Dim SectionDigits As Integer
        Dim e As String
        Dim UnitQ As String
        Dim UnitsForceLengthComma As String
        Dim ResistanceFactor As Double
        Dim q As String
        Dim NDCL As Integer
        Dim ShearFactor As Double
        Dim UnitScale As Double
        Dim aj As Integer
        Dim LengthFactor As Double
        Dim ac As Double
        Dim DisplayUnit As String
        Dim UnitWeightFactor As Double
        Dim t As Double
        Dim UnitFactor As Double
        Dim UnitLabel As String
        Dim DrawScaleFactor As Integer
        Dim LengthDigits As Integer
        Dim [Decimal] As Integer
        Dim DesignExponent As String
        Dim L3 As Integer
        Dim UnitFL As String
        Dim ConvAE As Double
        Dim UnitI As String
        Dim AreaUnit As String
        Dim SectionFactor As Double
        Dim h As String
        Dim RatioDigits As Integer
        Dim MaterialDeformationUnitDisplay As String
        Dim TF As String
        Dim UnitsDisplay As String
        Dim ConvEA As Double
        Dim UnitE As String
        Dim MyYear As String
        Dim Res_Dia As Integer
        Dim pressureUnitchar As String
        Dim SectionDimFactor As Double
        Dim AngleDecim As Integer
        Dim NextPerimeterIndex As String
        Dim SuSymbol As String
        Dim L1 As Integer
        Dim NDCM As Integer
        Dim DIST_GEN_M As Double
        Dim UnitPrefix As String
        Dim ag As Integer
        Dim ae As Integer
        Dim Gravity As Double
        Dim TemperatureUnit As String
        Dim UnitFSUB As String
        Dim BaseIndex As String
        Dim GetRoundings As Integer
        Dim SepChar As String
        Dim ModulusUnits As String
        Dim DensityUnit As String
        Dim UnitWeightUnit As String
        Dim UnitSxx As String
        Dim g As String
        Dim SUM_Layer_then As String
        Dim SUM_Soil As String
        Dim SUM_Sequential As String
        Dim SUM_S As String
        Dim F_kPa_2 As String
        Dim SUM_N_M_OVER_M_2 As String
        Dim SUM_Phi As String
        Dim SUM_Phi_Res As String
        Dim SUM_Ceff As String
        Dim SUM_Gamma As String
        Dim SUM_GammaRatio As String
        Dim SUM_OnlyConsNonDr As String
        Dim SUM_Cu_Tan As String
        Dim SUM_Cu_Special As String
        Dim SUM_Phi_Special As String
        Dim SUM_OCR As String
        Dim SUM_Su As String
        Dim SUM_Kx As String
        Dim SUM_Ky As String
        Dim SUM_UD As String
        Dim SUM_DR As String
        Dim SUM_Permeability As String
        Dim ThicknessDecimals As Integer
        Dim RadiusDecimals As Integer
        Dim ForcepUnits As String
        Dim SubgradeUnit As String
        Dim bar As String
        Dim TorqueDigits As Integer
        Dim UnitRotation As String
        Dim RotationDigits As Integer
        Dim AngleUnit As String
        Dim uL As String
        Dim L4 As Integer
        Dim ProjectName As String
        Dim NDCI As Integer
        Dim SectionsUnit As String
        Dim DetailPrecision As Integer
        Dim unitTable As String
        Dim Fx As String
        Dim SecondUnitName As String
        Dim af As Integer
        Dim PileAdmissibleDeflection As String
        Dim shearunits As String
        Dim FootingName As String
        Dim DefaultLoadUnit As String
        Dim LTx As String
        Dim ad As Double
        Dim LengthUnitFactor As Double
        Dim StressUnitFactor As Double
        Dim UnitWeightUnits As String
        Dim StressUnits As String
        Dim InertiaUnit As String
        Dim DistDecimals As Integer
        Dim SUMDIAGLOG As String
        Dim SUMDIAWALLLOG As String
        Dim Es As String
        Dim Modulus As String
        Dim ShearStrength As String
        Dim ThicknessUnit As String
        Dim StrengthUnit As String
        Dim r_formula As String
        Dim Unit_Deg As String
        Dim UnitsScale As Double
        Dim UnitsCoeff As Double
        Dim LengthUnitConversionFactor As Double
        Dim LengthUnitConversionFactorSquared As Double
        Dim UnitsFactor As Double
        Dim ab As Double
        Dim CohesionFactor As Double
        Dim TorsionModulusDigits As Integer
        Dim MeterConversion As Double
        Dim Unit As String
        Dim Angle As String
        Dim GetUnitStrengthAbr As String
        Dim GetUnitVolAbr As String
        Dim MaterialDeformationUnitDecim As Integer
        Dim PanUnitDisplay As String
        Dim UnitStress As String
        Dim L2 As Integer
        Dim l As String
        Dim WidthUnit As String
        Dim Abar As Double
        Dim ndec As Integer
        Dim NDCA As Integer
        Dim LengthRoundingDigits As Integer
        Dim MominalTopSectionNumber As String
        Dim HorizontalUnit As String
        Dim TendonNumber As String
        Dim AncorageMomentPrecision As Integer
        Dim Decimals_delta As Integer
        Dim Cx As String
        Dim ProjectTitle As String
        Dim unitWg As Double
        Dim settlementunits As String
        Dim baseunits As String
        Dim MomentSignNotation As String
        Dim ShearLabel As String
        Dim ModelScale As Double
        Dim UnitLoad As String
        Dim ConvFSub As Double
        Dim Res_StructStress As Integer
        Dim ReferencePressure As Double
        Dim StressFactor As Double
        Dim RatioUnit As String
        Dim PileLoad As String
        Dim SubgradeUnits As String
        Dim BondUnits As String
        Dim DimensionUnit As String
        Dim y As Double
        Dim StressDecimals As Integer
        Dim SUM_Phi_Phi_Ce As String
        Dim SUM_OnlyCo As String
        Dim SUM_NonDr_Cu As String
        Dim SUM__Sa_Kx As String
        Dim SUM__Sa_Ky As String
        Dim SUMAPPEXIST As String
        Dim SUMAPPDIA As String
        Dim Density As String
        Dim UnitWeight As String
        Dim Length As String
        Dim Molarity As String
        Dim Pressure As String
        Dim Unitsy As Double
        Dim GroundLevel As Double
        Dim GroundwaterLevel As Double
        Dim DiameterDigits As Integer
        Dim stress As String
        Dim p As String
        Dim LevelFactor As Double
        Dim ForceFactor As Double

        ''' <summary>
        ''' RoundDX, ah and DisplacementDigits all read and write Alignment, so setting any one of
        ''' them changes the other two. ResetProjectInfo sets it to 3 in cases 1 to 5, 6 in case 6
        ''' and 1 in case 7.
        ''' </summary>
        Property RoundDX As Integer
            Get
                Return Alignment
            End Get
            Set(value As Integer)
                Alignment = value
            End Set
        End Property

        Property ah As Integer
            Get
                Return Alignment
            End Get
            Set(value As Integer)
                Alignment = value
            End Set
        End Property

        Property DisplacementDigits As Integer
            Get
                Return Alignment
            End Get
            Set(value As Integer)
                Alignment = value
            End Set
        End Property

        ''' <summary>
        ''' UnitF, b, ForceUnit, UnitForce and ForceUnitDisplay all return Coating. For example,
        ''' after case 1 each of them reads " kips ", and after case 2 each reads " kN ".
        ''' </summary>
        Property UnitF As String
            Get
                Return Coating
            End Get
            Set(value As String)
                Coating = value
            End Set
        End Property

        Property b As String
            Get
                Return Coating
            End Get
            Set(value As String)
                Coating = value
            End Set
        End Property

        Property ForceUnit As String
            Get
                Return Coating
            End Get
            Set(value As String)
                Coating = value
            End Set
        End Property

        Property UnitForce As String
            Get
                Return Coating
            End Get
            Set(value As String)
                Coating = value
            End Set
        End Property

        Property ForceUnitDisplay As String
            Get
                Return Coating
            End Get
            Set(value As String)
                Coating = value
            End Set
        End Property

        ''' <summary>
        ''' RoundSX shares storage with Decimals. Its default is 2 in cases 1 to 5, 10 in case 6 and
        ''' 1 in case 7.
        ''' </summary>
        Property RoundSX As Integer
            Get
                Return Decimals
            End Get
            Set(value As Integer)
                Decimals = value
            End Set
        End Property

        ''' <summary>
        ''' UnitD, d and SectionDimUnit all alias Finish. That is " in " in case 1, " mm " in cases
        ''' 2, 4 and 5, and " Gc  " in case 6.
        ''' </summary>
        Property UnitD As String
            Get
                Return Finish
            End Get
            Set(value As String)
                Finish = value
            End Set
        End Property

        Property d As String
            Get
                Return Finish
            End Get
            Set(value As String)
                Finish = value
            End Set
        End Property

        Property SectionDimUnit As String
            Get
                Return Finish
            End Get
            Set(value As String)
                Finish = value
            End Set
        End Property

        ''' <summary>
        ''' RoundF, RoundingDigits, ai and ForceDecimals all read and write Flags. ResetProjectInfo
        ''' gives it 2 in case 1, 3 in case 4 and 1 in every other case.
        ''' </summary>
        Property RoundF As Integer
            Get
                Return Flags
            End Get
            Set(value As Integer)
                Flags = value
            End Set
        End Property

        Property RoundingDigits As Integer
            Get
                Return Flags
            End Get
            Set(value As Integer)
                Flags = value
            End Set
        End Property

        Property ai As Integer
            Get
                Return Flags
            End Get
            Set(value As Integer)
                Flags = value
            End Set
        End Property

        Property ForceDecimals As Integer
            Get
                Return Flags
            End Get
            Set(value As Integer)
                Flags = value
            End Set
        End Property

        ''' <summary>
        ''' v and ConvG alias Gap. In every unit-system case, Gap and Offset are loaded from the
        ''' same resource index, so v, ConvG, w and ConvC start out holding the same value.
        ''' </summary>
        Property v As Double
            Get
                Return Gap
            End Get
            Set(value As Double)
                Gap = value
            End Set
        End Property

        Property ConvG As Double
            Get
                Return Gap
            End Get
            Set(value As Double)
                Gap = value
            End Set
        End Property

        ''' <summary>
        ''' UnitFy is another name for Grade, for example " ksi " in case 1 and " MPa " in cases 2,
        ''' 6 and 7.
        ''' </summary>
        Property UnitFy As String
            Get
                Return Grade
            End Get
            Set(value As String)
                Grade = value
            End Set
        End Property

        ''' <summary>
        ''' UnitC and f alias Hardener. In each case Hardener is given the same literal or the same
        ''' decode id as Solvent, so these read the same text as UnitS, c and UnitName after a
        ''' reset.
        ''' </summary>
        Property UnitC As String
            Get
                Return Hardener
            End Get
            Set(value As String)
                Hardener = value
            End Set
        End Property

        Property f As String
            Get
                Return Hardener
            End Get
            Set(value As String)
                Hardener = value
            End Set
        End Property

        ''' <summary>
        ''' UnitM and r alias Material. In cases 2 to 7, Material is also the first part of the
        ''' composed Additive label.
        ''' </summary>
        Property UnitM As String
            Get
                Return Material
            End Get
            Set(value As String)
                Material = value
            End Set
        End Property

        Property r As String
            Get
                Return Material
            End Get
            Set(value As String)
                Material = value
            End Set
        End Property

        ''' <summary>
        ''' w and ConvC alias Offset, which matches Gap after any reset case because both come from
        ''' the same resource index.
        ''' </summary>
        Property w As Double
            Get
                Return Offset
            End Get
            Set(value As Double)
                Offset = value
            End Set
        End Property

        Property ConvC As Double
            Get
                Return Offset
            End Get
            Set(value As Double)
                Offset = value
            End Set
        End Property

        ''' <summary>
        ''' UnitL, pan, LengthUnit and DistanceLabelAbr all alias Panel. Panel is " F  " in case 1
        ''' and " Gc  " in cases 2 to 7.
        ''' </summary>
        Property UnitL As String
            Get
                Return Panel
            End Get
            Set(value As String)
                Panel = value
            End Set
        End Property

        Property pan As String
            Get
                Return Panel
            End Get
            Set(value As String)
                Panel = value
            End Set
        End Property

        Property LengthUnit As String
            Get
                Return Panel
            End Get
            Set(value As String)
                Panel = value
            End Set
        End Property

        Property DistanceLabelAbr As String
            Get
                Return Panel
            End Get
            Set(value As String)
                Panel = value
            End Set
        End Property

        ''' <summary>
        ''' RoundA shares storage with Precision. Its default is 2 in cases 1 to 5, 7 in case 6 and
        ''' 1 in case 7.
        ''' </summary>
        Property RoundA As Integer
            Get
                Return Precision
            End Get
            Set(value As Integer)
                Precision = value
            End Set
        End Property

        ''' <summary>
        ''' ConvFY aliases Ratio. In cases 2, 4, 6 and 7, Ratio is computed from Width and Scale; in
        ''' cases 1, 3 and 5 it is loaded directly.
        ''' </summary>
        Property ConvFY As Double
            Get
                Return Ratio
            End Get
            Set(value As Double)
                Ratio = value
            End Set
        End Property

        ''' <summary>
        ''' RoundIX and InertiaDigits both read and write Rounding, which uses the same per-case
        ''' defaults as Decimals.
        ''' </summary>
        Property RoundIX As Integer
            Get
                Return Rounding
            End Get
            Set(value As Integer)
                Rounding = value
            End Set
        End Property

        Property InertiaDigits As Integer
            Get
                Return Rounding
            End Get
            Set(value As Integer)
                Rounding = value
            End Set
        End Property

        ''' <summary>
        ''' ConvDX aliases Scale, the divisor base used when Ratio is derived in cases 2, 4, 6 and
        ''' 7.
        ''' </summary>
        Property ConvDX As Double
            Get
                Return Scale
            End Get
            Set(value As Double)
                Scale = value
            End Set
        End Property

        ''' <summary>
        ''' UnitS, c and UnitName alias Solvent. Each case assigns Solvent the same value as
        ''' Hardener, so these match UnitC and f after a reset.
        ''' </summary>
        Property UnitS As String
            Get
                Return Solvent
            End Get
            Set(value As String)
                Solvent = value
            End Set
        End Property

        Property c As String
            Get
                Return Solvent
            End Get
            Set(value As String)
                Solvent = value
            End Set
        End Property

        Property UnitName As String
            Get
                Return Solvent
            End Get
            Set(value As String)
                Solvent = value
            End Set
        End Property

        ''' <summary>
        ''' RoundM and MomentDigits share storage with Style, which is 2 in cases 1 and 4 and 1 in
        ''' the other cases.
        ''' </summary>
        Property RoundM As Integer
            Get
                Return Style
            End Get
            Set(value As Integer)
                Style = value
            End Set
        End Property

        Property MomentDigits As Integer
            Get
                Return Style
            End Get
            Set(value As Integer)
                Style = value
            End Set
        End Property

        ''' <summary>
        ''' UnitA aliases Texture. Texture is blank in case 1, " ratio " in cases 2, 4 and 5, and
        ''' decoded text in cases 3, 6 and 7.
        ''' </summary>
        Property UnitA As String
            Get
                Return Texture
            End Get
            Set(value As String)
                Texture = value
            End Set
        End Property

        ''' <summary>
        ''' ConvE aliases Width, which is also the numerator whenever Ratio is derived.
        ''' </summary>
        Property ConvE As Double
            Get
                Return Width
            End Get
            Set(value As Double)
                Width = value
            End Set
        End Property

        ''' <summary>
        ''' Only units_USA is named, and its value 1 matches case 1 of ResetProjectInfo, the branch
        ''' with inch and kip labels. Cases 2 to 7 have no enum names, so callers pass them as plain
        ''' integers.
        ''' </summary>
        Enum Enum_UnitSystem
            units_USA = 1
        End Enum

        ''' <summary>
        ''' Passes the id straight to TextDecoder.Decode, so the result comes entirely from that
        ''' decoder.
        ''' </summary>
        Function Language_MsgString_file(ByVal id As Integer) As String
            Return TextDecoder.Decode("", id)
        End Function

        ''' <summary>
        ''' Returns the argument unchanged, so callers get back exactly the text they passed in.
        ''' </summary>
        Function MultiLanguage_Access(ByVal text As String) As String
            Return text
        End Function

    End Structure

    ''' <summary>
    ''' Resets the header and text fields to a blank project dated today and loads the four margins.
    ''' It also sets six unit labels, UnitSystem 1, and the Precision, Alignment, Decimals and
    ''' Rounding values that case 1 of the other overload also uses. Every other field, including
    ''' Style, Flags, Width and the other labels, keeps whatever value it already had.
    ''' </summary>
    Public Sub ResetProjectInfo(ByRef ProjectInfo As ProjectInfo2)
        With ProjectInfo
            .Name = ""
            .FileNumber = ""
            .Engineer = ""
            .CalcDate = Date.Today
            .Description = ""
            .Company = ""
            .Keywords = ""
            .Remarks = ""
            .Comments = ""
            .Author = ""
            .Reference = ""
            ' Right and Top are read from the same resource index, so they start out equal.
            .Left = BinaryResources.GetDouble(381)
            .Right = BinaryResources.GetDouble(96)
            .Top = BinaryResources.GetDouble(96)
            .Bottom = BinaryResources.GetDouble(748)
            ' Only these six labels are set here. Running the two-argument overload afterwards
            ' overwrites all six in cases 1 to 7.
            .Finish = TextDecoder.Decode("", 62898)
            .Coating = TextDecoder.Decode("", 57646)
            .Material = TextDecoder.Decode("", 59843)
            .Panel = TextDecoder.Decode("", 60975)
            .Grade = TextDecoder.Decode("", 60021)
            .Solvent = TextDecoder.Decode("", 57623)
            .UnitSystem = 1
            .Precision = 2
            .Alignment = 3
            .Decimals = 2
            .Rounding = 2
            .Author = ""
            .Comments = ""
            .Remarks = ""
            .Keywords = ""
            .Reference = ""
        End With
    End Sub

    ''' <summary>
    ''' Copies the six free-text fields (Comments, Remarks, Author, Reference, Keywords,
    ''' Description) from the source to the target structure. The source is only read. The target's
    ''' name, engineer, dates, units and numbers are left as they were.
    ''' </summary>
    Public Sub CopyProjectInfoLocationData(ByRef sProjectInfoData As ProjectInfo2, ByRef tProjectInfoData As ProjectInfo2)
        With tProjectInfoData
            .Comments = sProjectInfoData.Comments
            .Remarks = sProjectInfoData.Remarks
            .Author = sProjectInfoData.Author
            .Reference = sProjectInfoData.Reference
            .Keywords = sProjectInfoData.Keywords
            .Description = sProjectInfoData.Description
            .Author = sProjectInfoData.Author
        End With
    End Sub

    ''' <summary>
    ''' Makes the text fields safe to use and then loads the labels, factors and digit counts of the
    ''' chosen unit system. The UnitSystem argument is only read; the chosen number is also stored
    ''' back into the structure in each case. ProjectInfoFromXML calls this after parsing, so unit
    ''' labels always come from here, never from the file.
    ''' </summary>
    Public Sub ResetProjectInfo(ByRef ProjectInfo As ProjectInfo2, ByRef UnitSystem As Integer)
        ' A newly declared ProjectInfo2 has Nothing in every String field. These checks turn seven
        ' of them into "" but leave Name, Engineer and FileNumber as they are.
        If ProjectInfo.Author Is Nothing Then
            ProjectInfo.Author = ""
        End If
        If ProjectInfo.Remarks Is Nothing Then
            ProjectInfo.Remarks = ""
        End If
        If ProjectInfo.Keywords Is Nothing Then
            ProjectInfo.Keywords = ""
        End If
        If ProjectInfo.Reference Is Nothing Then
            ProjectInfo.Reference = ""
        End If
        If ProjectInfo.Description Is Nothing Then
            ProjectInfo.Description = ""
        End If
        If ProjectInfo.Comments Is Nothing Then
            ProjectInfo.Comments = ""
        End If
        If ProjectInfo.Company Is Nothing Then
            ProjectInfo.Company = ""
        End If

        ' Revision is set before the Select, so it changes even when UnitSystem matches no case.
        ' The value comes from the same decode id that cases 3 and 7 use for Finish.
        ProjectInfo.Revision = TextDecoder.Decode("", 63111)

        ' Each branch assigns every label it uses before composing Additive or deriving Ratio from
        ' them. Reordering lines within a case can make those composites read labels left over
        ' from a previous system.
        Select Case UnitSystem
            Case 1

                ' US-customary labels: inches, kips, kip-feet, ksi and pounds per square foot. In
                ' this case Texture is blank and Additive is a literal rather than composed from
                ' other labels.
                ProjectInfo.Finish = " in "
                ProjectInfo.Coating = " kips "
                ProjectInfo.Material = " k-ft  "
                ProjectInfo.Panel = " F  "
                ProjectInfo.Grade = " ksi "
                ProjectInfo.Thickness = " k-in "
                ProjectInfo.Additive = " in4 "
                ProjectInfo.Texture = "  "
                ProjectInfo.Hardener = " lb/ft2 "
                ProjectInfo.Sealant = " ft2 "
                ProjectInfo.Primer = " lb/in "
                ProjectInfo.Pattern = " k/in/in "
                ProjectInfo.Solvent = " lb/ft2 "
                ProjectInfo.Pigment = " lb/ft "
                ' Binder gets its own literal here, while every later case copies Pigment into it.
                ProjectInfo.Binder = " ft/sec "
                ProjectInfo.Finishing = TextDecoder.Decode("", 57636)
                ProjectInfo.Packaging = TextDecoder.Decode("", 57395)
                ProjectInfo.UnitSystem = 1
                ' In this case Ratio is loaded directly from a resource at 765 rather than derived
                ' from Width and Scale.
                ProjectInfo.Width = BinaryResources.GetDouble(9)
                ProjectInfo.Height = BinaryResources.GetDouble(9)
                ProjectInfo.Gap = BinaryResources.GetDouble(240)
                ProjectInfo.Offset = BinaryResources.GetDouble(240)
                ProjectInfo.Span = BinaryResources.GetDouble(304)
                ProjectInfo.Clearance = BinaryResources.GetDouble(304)
                ProjectInfo.Scale = BinaryResources.GetDouble(95)
                ProjectInfo.Spacing = BinaryResources.GetDouble(9)
                ProjectInfo.Depth = BinaryResources.GetDouble(305)
                ProjectInfo.Radius = BinaryResources.GetDouble(240)

                ProjectInfo.Precision = 2
                ProjectInfo.Alignment = 3
                ProjectInfo.Decimals = 2
                ProjectInfo.Rounding = 2
                ProjectInfo.Style = 2
                ProjectInfo.Flags = 2
                ProjectInfo.Ratio = BinaryResources.GetDouble(9)
                ' Weight uses a resource index of its own here; cases 2 to 7 all load it from
                ' index 9.
                ProjectInfo.Weight = BinaryResources.GetDouble(3433)

            Case 2

                ' Metric labels built on millimetres, kilonewtons, megapascals and kilopascals,
                ' with Texture shown as " ratio ".
                ProjectInfo.Finish = " mm "
                ProjectInfo.Coating = " kN "
                ProjectInfo.Material = " kN-m  "
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = " MPa "
                ProjectInfo.Thickness = " MPa "
                ProjectInfo.Texture = " ratio "
                ProjectInfo.Hardener = " kPa "
                ProjectInfo.Sealant = " kN "
                ProjectInfo.Primer = " kN/mm "
                ProjectInfo.Pattern = " kN/mm/mm "
                ProjectInfo.Solvent = " kPa "
                ProjectInfo.Pigment = " kN/m "
                ' Binder is copied from Pigment after Pigment is set, so both read " kN/m ".
                ' Pigment must stay assigned above this line or Binder would take the old value.
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = " MPa "
                ProjectInfo.Packaging = TextDecoder.Decode("", 57722)
                ProjectInfo.UnitSystem = 2
                ProjectInfo.Width = BinaryResources.GetDouble(86)
                ProjectInfo.Height = BinaryResources.GetDouble(426)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ProjectInfo.Span = BinaryResources.GetDouble(241)
                ProjectInfo.Clearance = BinaryResources.GetDouble(240)
                ProjectInfo.Scale = BinaryResources.GetDouble(88)
                ProjectInfo.Spacing = BinaryResources.GetDouble(236)
                ProjectInfo.Depth = BinaryResources.GetDouble(9)
                ' Ratio is Width divided by Scale raised to an exponent loaded from resource 11.
                ' It depends on Width and Scale, assigned above in this case. For instance, Width
                ' 2, Scale 10 and exponent 2 would give 2 / 100 = 0.02.
                ProjectInfo.Ratio = ProjectInfo.Width / Math.Pow(ProjectInfo.Scale, BinaryResources.GetDouble(11))
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ProjectInfo.Precision = 2
                ProjectInfo.Alignment = 3
                ProjectInfo.Decimals = 2
                ProjectInfo.Rounding = 2
                ProjectInfo.Style = 1
                ProjectInfo.Flags = 1
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ' Additive is built from the current Material and Panel labels joined by two
                ' decoded pieces, so in this case it begins with " kN-m  " and contains " Gc  ".
                ' It has to stay after those two assignments.
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)

            Case 3

                ' Most labels in this case come from the decoder. Finish uses the same id as
                ' Revision, and Coating and Sealant share one id, as do Grade and Thickness.
                ProjectInfo.Finish = TextDecoder.Decode("", 63111)
                ProjectInfo.Coating = TextDecoder.Decode("", 62026)
                ProjectInfo.Material = TextDecoder.Decode("", 58751)
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = TextDecoder.Decode("", 62342)
                ProjectInfo.Thickness = TextDecoder.Decode("", 62342)
                ProjectInfo.Texture = TextDecoder.Decode("", 61546)
                ProjectInfo.Hardener = TextDecoder.Decode("", 60495)
                ProjectInfo.Sealant = TextDecoder.Decode("", 62026)
                ProjectInfo.Primer = TextDecoder.Decode("", 59453)
                ProjectInfo.Pattern = TextDecoder.Decode("", 58892)
                ' Solvent and Hardener share a decode id, as they share a value in every other
                ' case.
                ProjectInfo.Solvent = TextDecoder.Decode("", 60495)
                ProjectInfo.Pigment = TextDecoder.Decode("", 58281)
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = TextDecoder.Decode("", 59852)
                ProjectInfo.Packaging = TextDecoder.Decode("", 61884)
                ProjectInfo.UnitSystem = 3
                ProjectInfo.Width = BinaryResources.GetDouble(9)
                ProjectInfo.Height = BinaryResources.GetDouble(9)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ProjectInfo.Span = BinaryResources.GetDouble(240)
                ProjectInfo.Clearance = BinaryResources.GetDouble(240)
                ProjectInfo.Scale = BinaryResources.GetDouble(86)
                ProjectInfo.Spacing = BinaryResources.GetDouble(9)
                ' As in cases 1 and 5, Ratio is loaded directly here instead of being computed
                ' from Width and Scale.
                ProjectInfo.Ratio = BinaryResources.GetDouble(9)
                ProjectInfo.Depth = BinaryResources.GetDouble(320)
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ProjectInfo.Precision = 2
                ProjectInfo.Alignment = 3
                ProjectInfo.Decimals = 2
                ProjectInfo.Rounding = 2
                ProjectInfo.Style = 1
                ProjectInfo.Flags = 1
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)

            Case 4

                ' Grade, Thickness, Hardener, Solvent and Finishing all come from decode id 58608
                ' in this case, so these five labels are identical. Coating and Sealant likewise
                ' share id 57412.
                ProjectInfo.Finish = " mm "
                ProjectInfo.Coating = TextDecoder.Decode("", 57412)
                ProjectInfo.Material = TextDecoder.Decode("", 62515)
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = TextDecoder.Decode("", 58608)
                ProjectInfo.Thickness = TextDecoder.Decode("", 58608)
                ProjectInfo.Texture = " ratio "
                ProjectInfo.Hardener = TextDecoder.Decode("", 58608)
                ProjectInfo.Sealant = TextDecoder.Decode("", 57412)
                ProjectInfo.Primer = " kN/mm "
                ProjectInfo.Pattern = " kN/mm/mm "
                ProjectInfo.Solvent = TextDecoder.Decode("", 58608)
                ProjectInfo.Pigment = TextDecoder.Decode("", 59306)
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = TextDecoder.Decode("", 58608)
                ProjectInfo.Packaging = TextDecoder.Decode("", 57601)
                ProjectInfo.UnitSystem = 4
                ProjectInfo.Width = BinaryResources.GetDouble(9)
                ProjectInfo.Height = BinaryResources.GetDouble(426)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ProjectInfo.Span = BinaryResources.GetDouble(241)
                ProjectInfo.Clearance = BinaryResources.GetDouble(240)
                ProjectInfo.Scale = BinaryResources.GetDouble(88)
                ProjectInfo.Spacing = BinaryResources.GetDouble(236)
                ' Same derivation as case 2. Width and Scale here use the same indices as case 2
                ' (88 for Scale) except Width, which is index 9 instead of 86.
                ProjectInfo.Ratio = ProjectInfo.Width / Math.Pow(ProjectInfo.Scale, BinaryResources.GetDouble(11))
                ProjectInfo.Depth = BinaryResources.GetDouble(9)
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ProjectInfo.Precision = 2
                ProjectInfo.Alignment = 3
                ProjectInfo.Decimals = 2
                ProjectInfo.Rounding = 2
                ProjectInfo.Style = 2
                ' This is the only case that sets Flags to 3, so ForceDecimals and its aliases
                ' default to 3 here.
                ProjectInfo.Flags = 3
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)

            Case 5

                ' Like case 4 in structure. Coating and Sealant share one decode id, Grade and
                ' Thickness another, and Hardener, Solvent and Finishing a third.
                ProjectInfo.Finish = " mm "
                ProjectInfo.Coating = TextDecoder.Decode("", 62562)
                ProjectInfo.Material = TextDecoder.Decode("", 60462)
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = TextDecoder.Decode("", 61765)
                ProjectInfo.Thickness = TextDecoder.Decode("", 61765)
                ProjectInfo.Texture = " ratio "
                ProjectInfo.Hardener = TextDecoder.Decode("", 60221)
                ProjectInfo.Sealant = TextDecoder.Decode("", 62562)
                ProjectInfo.Primer = " kN/mm "
                ProjectInfo.Pattern = " kN/mm/mm "
                ProjectInfo.Solvent = TextDecoder.Decode("", 60221)
                ProjectInfo.Pigment = TextDecoder.Decode("", 61242)
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = TextDecoder.Decode("", 60221)
                ProjectInfo.Packaging = TextDecoder.Decode("", 59448)
                ProjectInfo.UnitSystem = 5
                ProjectInfo.Width = BinaryResources.GetDouble(9)
                ProjectInfo.Height = BinaryResources.GetDouble(9)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ProjectInfo.Span = BinaryResources.GetDouble(241)
                ProjectInfo.Clearance = BinaryResources.GetDouble(240)
                ProjectInfo.Scale = BinaryResources.GetDouble(88)
                ProjectInfo.Spacing = BinaryResources.GetDouble(9)
                ProjectInfo.Depth = BinaryResources.GetDouble(236)
                ProjectInfo.Ratio = BinaryResources.GetDouble(9)
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ProjectInfo.Precision = 2
                ProjectInfo.Alignment = 3
                ProjectInfo.Decimals = 2
                ProjectInfo.Rounding = 2
                ProjectInfo.Style = 1
                ProjectInfo.Flags = 1
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)

            Case 6

                ' Finish is " Gc  ", the same as Panel, so the length aliases (UnitL and the
                ' others) and the section-dimension aliases (UnitD, d, SectionDimUnit) read the
                ' same label in this case.
                ProjectInfo.Finish = " Gc  "
                ProjectInfo.Coating = " kN "
                ProjectInfo.Material = " kN-m  "
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = " MPa "
                ProjectInfo.Thickness = " MPa "
                ProjectInfo.Texture = TextDecoder.Decode("", 61967)
                ProjectInfo.Hardener = " kPa "
                ProjectInfo.Sealant = " kN "
                ProjectInfo.Primer = TextDecoder.Decode("", 63422)
                ProjectInfo.Pattern = TextDecoder.Decode("", 61074)
                ProjectInfo.Solvent = " kPa "
                ProjectInfo.Pigment = " kN/m "
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = " MPa "
                ProjectInfo.Packaging = TextDecoder.Decode("", 57722)
                ProjectInfo.UnitSystem = 6
                ProjectInfo.Width = BinaryResources.GetDouble(86)
                ProjectInfo.Height = BinaryResources.GetDouble(9)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ' Clearance is not assigned in this case, so it keeps whatever value the structure
                ' already held.
                ProjectInfo.Span = BinaryResources.GetDouble(9)
                ProjectInfo.Scale = BinaryResources.GetDouble(9)
                ProjectInfo.Spacing = BinaryResources.GetDouble(9)
                ProjectInfo.Depth = BinaryResources.GetDouble(9)
                ' Width uses index 86 and Scale index 9 here, and Ratio is derived from them with
                ' the same exponent lookup as in the other derived cases.
                ProjectInfo.Ratio = ProjectInfo.Width / Math.Pow(ProjectInfo.Scale, BinaryResources.GetDouble(11))
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ' Case 6 uses the largest digit counts: Precision 7, Alignment 6, and 10 for both
                ' Decimals and Rounding.
                ProjectInfo.Precision = 7
                ProjectInfo.Alignment = 6
                ProjectInfo.Decimals = 10
                ProjectInfo.Rounding = 10
                ProjectInfo.Style = 1
                ProjectInfo.Flags = 1
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)

            Case 7

                ' Finish, Texture, Primer and Pattern use the same decode ids as case 3, while
                ' force, moment and stress labels reuse the case 2 literals.
                ProjectInfo.Finish = TextDecoder.Decode("", 63111)
                ProjectInfo.Coating = " kN "
                ProjectInfo.Material = " kN-m  "
                ProjectInfo.Panel = " Gc  "
                ProjectInfo.Grade = " MPa "
                ProjectInfo.Thickness = " MPa "
                ProjectInfo.Texture = TextDecoder.Decode("", 61546)
                ProjectInfo.Hardener = " kPa "
                ProjectInfo.Sealant = " kN "
                ProjectInfo.Primer = TextDecoder.Decode("", 59453)
                ProjectInfo.Pattern = TextDecoder.Decode("", 58892)
                ProjectInfo.Solvent = " kPa "
                ProjectInfo.Pigment = " kN/m "
                ProjectInfo.Binder = ProjectInfo.Pigment
                ProjectInfo.Finishing = TextDecoder.Decode("", 57880)
                ProjectInfo.Packaging = TextDecoder.Decode("", 57722)
                ProjectInfo.UnitSystem = 7
                ProjectInfo.Width = BinaryResources.GetDouble(86)
                ProjectInfo.Height = BinaryResources.GetDouble(677)
                ProjectInfo.Gap = BinaryResources.GetDouble(9)
                ProjectInfo.Offset = BinaryResources.GetDouble(9)
                ProjectInfo.Span = BinaryResources.GetDouble(240)
                ProjectInfo.Clearance = BinaryResources.GetDouble(240)
                ProjectInfo.Scale = BinaryResources.GetDouble(86)
                ProjectInfo.Spacing = BinaryResources.GetDouble(320)
                ' Width and Scale both come from index 86 here, so Ratio reduces to Width to the
                ' power (1 minus the exponent). With an exponent of 2, for example, that is 1 /
                ' Width.
                ProjectInfo.Ratio = ProjectInfo.Width / Math.Pow(ProjectInfo.Scale, BinaryResources.GetDouble(11))
                ProjectInfo.Depth = BinaryResources.GetDouble(320)
                ProjectInfo.Radius = BinaryResources.GetDouble(9)

                ' Every digit count is 1 in this case.
                ProjectInfo.Precision = 1
                ProjectInfo.Alignment = 1
                ProjectInfo.Decimals = 1
                ProjectInfo.Rounding = 1
                ProjectInfo.Style = 1
                ProjectInfo.Flags = 1
                ProjectInfo.Weight = BinaryResources.GetDouble(9)
                ProjectInfo.Additive = ProjectInfo.Material & TextDecoder.Decode("", 62561) & ProjectInfo.Panel & TextDecoder.Decode("", 63108)
        End Select

    End Sub

    ''' <summary>
    ''' Draws a title block at the given page offsets and returns how much vertical space it used,
    ''' so the caller can start page content below it. The block has the company name, sheet number,
    ''' date, job number, and two boxed rows for the project and the engineer. All positions, steps,
    ''' sizes and the pen width come from BinaryResources. The structure arrives as a copy, and only
    ''' e.Graphics is used from the event arguments.
    ''' </summary>
    Public Function PrintHeader(ByVal ProjectInfo As ProjectInfo2, ByVal PageOffSetX As Integer, ByVal PageOffSetY As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal PageCount As Integer) As Integer

        Dim height As Integer = BinaryResources.GetInt(25)
        Dim ypos As Double = PageOffSetY
        Dim xpos As Double = PageOffSetX

        Dim NormalTitleFont As New Font("Times New Roman", height, FontStyle.Bold)
        Dim NormalTitlePen As New Pen(Color.Black)
        ' VB identifiers are case-insensitive, so the NormalTitleX, NormalTitleY, NormalTitleW and
        ' NormalTitleH written below are these same four variables.
        Dim NormaltitleX As Single
        Dim NormaltitleY As Single
        Dim NormaltitleW As Single
        Dim NormaltitleH As Single
        Dim NormalTitlebrush As New SolidBrush(Color.Black)

        ' This pen width applies to both rectangles drawn below.
        NormalTitlePen.Width = BinaryResources.GetFloat(0)
        NormalTitleFont = New Font("Times New Roman", BinaryResources.GetFloat(54), FontStyle.Bold)

        ' The company name is drawn at the page offset itself, in the large first font.
        e.Graphics.DrawString(ProjectInfo.Company, NormalTitleFont, NormalTitlebrush, xpos, ypos)

        ' This smaller font is used for every remaining line of text in the header.
        NormalTitleFont = New Font("Times New Roman", BinaryResources.GetFloat(14), FontStyle.Bold)
        ' The sheet number uses a fixed x from resources rather than PageOffSetX, on the same
        ' baseline as the company name.
        e.Graphics.DrawString("Shee No.:" + CStr(PageCount), NormalTitleFont, NormalTitlebrush, BinaryResources.GetFloat(87), ypos)

        ' Date and job number share a column. The job number is drawn one more step down without
        ' advancing ypos, so the next advance is measured from the date line.
        ypos = ypos + BinaryResources.GetDouble(368)
        ' CStr(Today) prints the current date in the current culture's format, not the stored
        ' CalcDate.
        e.Graphics.DrawString("Date: " + CStr(Today), NormalTitleFont, NormalTitlebrush, BinaryResources.GetFloat(87), ypos)
        e.Graphics.DrawString("Job No.: " + ProjectInfo.FileNumber, NormalTitleFont, NormalTitlebrush, BinaryResources.GetFloat(87), ypos + BinaryResources.GetDouble(368))

        ypos = ypos + BinaryResources.GetDouble(359)
        ' The project line adds the name of the design section that
        ' UnitConversions.SelectedLoadCase selects in CountryLookup.DesignSections. The text is
        ' indented from xpos, while its box starts at xpos itself.
        e.Graphics.DrawString("Project: " + ProjectInfo.Name + " - " + CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Name, NormalTitleFont, NormalTitlebrush, xpos + BinaryResources.GetDouble(60), ypos)
        NormalTitleX = xpos
        ' The box top is raised above the text position by a resource offset so the rectangle
        ' surrounds the line. Width and height are the same for both boxed rows.
        NormalTitleY = ypos - BinaryResources.GetDouble(11)
        NormalTitleW = BinaryResources.GetFloat(88)
        NormalTitleH = BinaryResources.GetFloat(82)
        e.Graphics.DrawRectangle(NormalTitlePen, NormalTitleX, NormalTitleY, NormalTitleW, NormalTitleH)


        ' The engineer row is placed one step below the project row and boxed with the same
        ' offsets and size.
        ypos = ypos + BinaryResources.GetDouble(195)
        e.Graphics.DrawString("Engineer: " + ProjectInfo.Engineer, NormalTitleFont, NormalTitlebrush, xpos + BinaryResources.GetDouble(60), ypos)
        NormalTitleX = xpos
        NormalTitleY = ypos - BinaryResources.GetDouble(11)
        NormalTitleW = BinaryResources.GetFloat(88)
        NormalTitleH = BinaryResources.GetFloat(82)
        e.Graphics.DrawRectangle(NormalTitlePen, NormalTitleX, NormalTitleY, NormalTitleW, NormalTitleH)
        ypos = ypos + BinaryResources.GetDouble(316)
        NormaltitleY = ypos

        ypos = ypos + BinaryResources.GetDouble(85)
        ' The return value is the total height consumed, not an absolute position. For example,
        ' with PageOffSetY 50 and a final ypos of 250, the function returns 200.
        PrintHeader = ypos - PageOffSetY
    End Function

    ''' <summary>
    ''' Appends one record to sProjectInfoFile instead of replacing it. Five text fields and the
    ''' date are each followed by a tab. Then come the four margins, UnitSystem and four labels,
    ''' each followed by pDelimiter, and Grade, which ends with a tab. Missing text fields are
    ''' replaced with "*" in the caller's structure, because the parameter is ByRef.
    ''' </summary>
    Public Sub ProjectInfoToString(ByRef sProjectInfoFile As String, ByRef projectInfoData As ProjectInfo2, ByRef pDelimiter As String)

        If projectInfoData.Description Is Nothing Then
            projectInfoData.Description = "*"
        Else
            ' Tabs inside Description would split the record, so each one becomes "*". For
            ' example, "Pile A" + Tab + "north" is written as "Pile A*north".
            projectInfoData.Description = projectInfoData.Description.Replace(ControlChars.Tab, "*")
        End If

        If projectInfoData.Engineer Is Nothing Then
            projectInfoData.Engineer = "*"
        End If

        If projectInfoData.FileNumber Is Nothing Then
            projectInfoData.FileNumber = "*"
        End If

        If projectInfoData.Company Is Nothing Then
            projectInfoData.Company = "*"
        End If

        If projectInfoData.Name Is Nothing Then
            projectInfoData.Name = "*"
        End If

        With projectInfoData
            sProjectInfoFile &= .Name & ControlChars.Tab
            sProjectInfoFile &= .FileNumber & ControlChars.Tab
            sProjectInfoFile &= .Engineer & ControlChars.Tab
            sProjectInfoFile &= .Description & ControlChars.Tab
            sProjectInfoFile &= .Company & ControlChars.Tab
            ' CalcDate is a String, so calling ToString on Nothing throws. The handler then stores
            ' today's date as text and writes that instead, so a missing date is saved as the
            ' current day.
            Try
                sProjectInfoFile &= .CalcDate.ToString & ControlChars.Tab
            Catch ex As Exception
                .CalcDate = Date.Today
                sProjectInfoFile &= .CalcDate.ToString & ControlChars.Tab
            End Try

            ' Numbers are converted with the current culture, which may use a comma as the decimal
            ' mark. The delimiter passed in therefore has to be a character that cannot appear in
            ' a formatted number.
            sProjectInfoFile &= .Left & pDelimiter
            sProjectInfoFile &= .Right & pDelimiter
            sProjectInfoFile &= .Top & pDelimiter

            sProjectInfoFile &= .Bottom & pDelimiter

            ' UnitSystem is written as its integer, followed by the Finish, Coating, Material,
            ' Panel and Grade labels.
            sProjectInfoFile &= .UnitSystem & pDelimiter
            sProjectInfoFile &= .Finish & pDelimiter
            sProjectInfoFile &= .Coating & pDelimiter
            sProjectInfoFile &= .Material & pDelimiter
            sProjectInfoFile &= .Panel & pDelimiter
            sProjectInfoFile &= .Grade & ControlChars.Tab

        End With

    End Sub

    ''' <summary>
    ''' Writes one ProjectInfo element with a Version attribute and one child element per stored
    ''' field. First it replaces Nothing with "" in six text fields of the caller's structure.
    ''' Numeric fields and UnitSystem are converted to text implicitly with the current culture, and
    ''' ProjectInfoFromXML converts them back the same way.
    ''' </summary>
    Public Sub ProjectInfoToXML(ByRef xmlW As System.Xml.XmlWriter, ByRef projectInfoData As ProjectInfo2, ByVal version As String)

        With xmlW
            .WriteStartElement("ProjectInfo")

            If projectInfoData.Author Is Nothing Then
                projectInfoData.Author = ""
            End If

            If projectInfoData.Remarks Is Nothing Then
                projectInfoData.Remarks = ""
            End If

            If projectInfoData.Keywords Is Nothing Then
                projectInfoData.Keywords = ""
            End If

            If projectInfoData.Reference Is Nothing Then
                projectInfoData.Reference = ""
            End If

            If projectInfoData.Description Is Nothing Then
                projectInfoData.Description = ""
            End If

            If projectInfoData.Comments Is Nothing Then
                projectInfoData.Comments = ""
            End If

            ' XmlWriter only accepts attributes before any child content, so this has to stay
            ' directly after WriteStartElement. Writing it after an element would throw.
            .WriteAttributeString("Version", version)
            .WriteElementString("Name", projectInfoData.Name)
            .WriteElementString("Engineer", projectInfoData.Engineer)
            .WriteElementString("FileNumber", projectInfoData.FileNumber)
            .WriteElementString("CalcDate", projectInfoData.CalcDate)
            .WriteElementString("Description", projectInfoData.Description)
            .WriteElementString("Company", projectInfoData.Company)
            .WriteElementString("Left", projectInfoData.Left)
            .WriteElementString("Right", projectInfoData.Right)
            .WriteElementString("Top", projectInfoData.Top)
            .WriteElementString("Bottom", projectInfoData.Bottom)
            .WriteElementString("UnitSystem", projectInfoData.UnitSystem)
            ' These element names carry Author, Comments, Remarks and Keywords. ProjectInfoFromXML
            ' uses the same name-to-field pairs, so a change here must be made there too.
            .WriteElementString("Street", projectInfoData.Author)
            .WriteElementString("City", projectInfoData.Comments)
            .WriteElementString("State", projectInfoData.Remarks)
            .WriteElementString("ZIPCode", projectInfoData.Keywords)
            ' The element name for Reference comes from the decoder with the same id that the
            ' reader compares against.
            .WriteElementString(TextDecoder.Decode("", 57521), projectInfoData.Reference)


            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Wraps the standard output in an outer element whose name and Name attribute are both
    ''' sElement, giving a sElement element that contains a ProjectInfo element. The reader handles
    ''' this layout by recursing when it meets a ProjectInfo child.
    ''' </summary>
    Public Sub ProjectInfoToXML(ByRef xmlW As System.Xml.XmlWriter, ByRef projectInfoData As ProjectInfo2, ByVal version As String, ByRef sElement As String)

        With xmlW
            .WriteStartElement(sElement)
            .WriteAttributeString("Name", sElement)
            ProjectInfoToXML(xmlW, projectInfoData, version)
            .WriteEndElement()
        End With

    End Sub

    ''' <summary>
    ''' Reads the direct children of the node, assigns each recognized element to its field and
    ''' ignores all others. A child named ProjectInfo is parsed recursively, so either the wrapped
    ''' or the unwrapped output of ProjectInfoToXML can be passed in. Each level then runs
    ''' ResetProjectInfo with the loaded UnitSystem, which rebuilds labels, factors and digit counts
    ''' and fills empty text.
    ''' </summary>
    Public Sub ProjectInfoFromXML(ByRef xmlNode As System.Xml.XmlNode, ByRef projectInfoData As ProjectInfo2)

        For Each child As System.Xml.XmlNode In xmlNode.ChildNodes
            With projectInfoData
                Select Case child.LocalName
                    Case "ProjectInfo" : ProjectInfoFromXML(child, projectInfoData)
                    Case "Name" : .Name = child.InnerText
                    Case "Engineer" : .Engineer = child.InnerText
                    Case "FileNumber" : .FileNumber = child.InnerText
                    ' InnerText is converted implicitly to the field type. CalcDate takes the text
                    ' as it is, while text that does not parse as a number for Left, Right, Top,
                    ' Bottom or UnitSystem throws an InvalidCastException, which is not caught
                    ' here.
                    Case "CalcDate" : .CalcDate = child.InnerText
                    Case "Description" : .Description = child.InnerText
                    Case "Company" : .Company = child.InnerText
                    Case "Left" : .Left = child.InnerText
                    Case "Right" : .Right = child.InnerText
                    Case "Top" : .Top = child.InnerText
                    Case "Bottom" : .Bottom = child.InnerText
                    Case "UnitSystem" : .UnitSystem = child.InnerText
                    Case "Street" : .Author = child.InnerText
                    Case "City" : .Comments = child.InnerText
                    Case "State" : .Remarks = child.InnerText
                    Case "ZIPCode" : .Keywords = child.InnerText
                    ' This case value is computed each time the Select reaches it and is compared
                    ' with the child's local name.
                    Case TextDecoder.Decode("", 57521) : .Reference = child.InnerText
                End Select
            End With
        Next
        ' If the XML has no UnitSystem element, the structure's previous value is used. For
        ' example, a newly declared structure holds 0, which matches no case, so only null-filling
        ' and Revision apply.
        ResetProjectInfo(projectInfoData, projectInfoData.UnitSystem)

    End Sub

    ''' <summary>
    ''' Loads the default company and engineer from a text file and also copies them into
    ''' UnitConversions.CompanyName and AuthorName. The file is read whole into one string with each
    ''' line ending in a carriage return. Then GetTextToCharNew is called repeatedly with the same
    ''' string and position variable, and the first result becomes Company, the second Engineer. Any
    ''' exception is shown in a message box, and fields assigned before the failure keep their new
    ''' values.
    ''' </summary>
    Public Sub OpenDefaultProjectInfo(ByRef ProjectInfo As ProjectInfo2)

        Dim mLine As String
        Dim sLine As String
        Dim iLen As Integer

        Dim sFileName As String
        sFileName = UnitConversions.ProjectFolder
        ' A backslash is added only when the folder path does not already end with one, so the
        ' file name joins correctly either way.
        If Not sFileName.EndsWith("\") Then sFileName &= "\"
        sFileName &= "Project Locations.txt"

        Dim sFileName1 As String
        sFileName1 = FileUtilities.GetDeepEXDocumentsFolder() & "\"
        sFileName1 = sFileName1 & UnitConversions.FileNameZ & " - "

        ' The documents-folder path, built from UnitConversions.FileNameZ and ending in " - ",
        ' takes priority over the project-folder file when it exists.
        If My.Computer.FileSystem.FileExists(sFileName1) Then
            sFileName = sFileName1
        End If

        ' File number 45 is a process-wide slot of the VB file functions. If opening fails, the
        ' slot is closed and the open is tried once more; a second failure reaches the outer
        ' handler.
        Try
            Try
                FileOpen(45, sFileName, OpenMode.Input)
            Catch ex As Exception
                FileClose(45)
                FileOpen(45, sFileName, OpenMode.Input)
            End Try

            Do Until EOF(45)
                mLine = LineInput(45)
                ' sLine starts as Nothing, which the & operator treats as empty. Lines "CompanyA"
                ' and "EngineerB" therefore build "CompanyA" + Cr + "EngineerB" + Cr, which the
                ' extraction below splits on Cr.
                sLine &= mLine & vbCr
            Loop

            ' The file is closed before the text is parsed, so slot 45 is free again when the
            ' fields are assigned.
            FileClose(45)

            ' The first carriage-return-terminated piece is the company. The next call continues
            ' from the position left in iLen and yields the engineer.
            ProjectInfo.Company = UnitConversions.GetTextToCharNew(sLine, iLen, ControlChars.Cr)
            UnitConversions.CompanyName = ProjectInfo.Company

            ProjectInfo.Engineer = UnitConversions.GetTextToCharNew(sLine, iLen, ControlChars.Cr)
            UnitConversions.AuthorName = ProjectInfo.Engineer

            sFileName = UnitConversions.GetTextToCharNew(sLine, iLen, ControlChars.Cr)
            sFileName = UnitConversions.GetTextToCharNew(sLine, iLen, ControlChars.Cr)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub
End Module
