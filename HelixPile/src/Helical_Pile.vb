Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_3D_Project.ProjectOptions
Imports HelixPile.MOD_PileFins
Imports HelixPile.PileFinModule.PileFinArrangement
Imports HelixPile.Mod_Functions
Imports HelixPile.MOD_3DDraw
Imports HelixPile.MOD_NewDrawingFunctions
Imports HelixPile.MOD_ConcreteSections
Imports HelixPile.MOD_Soils
Imports HelixPile.MOD_PileEvents
Imports HelixPile.MOD_PileUserUnits
Imports HelixPile.ModMain
Imports HelixPile.MOD_Concrete
Imports HelixPile.MOD_GRPD_Design_Codes
Imports HelixPile.MOD_ConcreteDetailSection
Imports HelixPile.MOD_BeamUserStructures
Imports HelixPile.MOD_SectionGeometry
Imports HelixPile.MOD_Helical
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_CircularSegments
Imports HelixPile.RebarSteel
Imports System.Runtime.InteropServices.Marshal
Partial Module MOD_Helical
    Partial Public Class Helical_Pile

        ''' <summary>
        ''' Passed to WriteToXML when the pile is saved.
        ''' </summary>
        Public Name As String 'dot Name

        Public Type As Integer

        Public Index As Integer


        ''' <summary>
        ''' Coordinates start at 0 on a new instance, like every numeric field here, so an unset
        ''' position cannot be told apart from the origin.
        ''' </summary>
        Public Z As Double
        Public X As Double
        Public Y As Double
        '0-->PILE
        '1-->HELICAL
        '2-->STONECOLUMN
        Public Const GeneralType_PILE As Integer = 0
        ''' <summary>
        ''' The GeneralType values are plain Integer constants, not an Enum, so any Integer compiles
        ''' where one is expected and values outside 0 to 2 are not rejected by the compiler.
        ''' </summary>
        Public Const GeneralType_HELICAL As Integer = 1
        Public Const GeneralType_STONECOLUMN As Integer = 2

        ''' <summary>
        ''' Boolean options start False on a new pile, so shaft friction, grouting, protection and
        ''' tension are all off until set.
        ''' </summary>
        Public IncludeShaftFriction As Boolean
        Public ShaftIsGrouted As Boolean
        Public ShaftGroutDiameter As Double
        Public UseProtection As Boolean
        Public ProtectionType As Integer
        Public Tgalvanize As Double
        Public AllowTension As Boolean

        Public IsPile As Boolean
        Public IsPermanent As Boolean
        ''' <summary>
        ''' IsActive, IsPrestressed and Prestress are declared without bounds, so each is Nothing
        ''' until a ReDim sizes it. Indexing one, or reading its Length, before then throws
        ''' NullReferenceException.
        ''' </summary>
        Public IsActive() As Boolean
        Public IsPrestressed() As Boolean
        Public Prestress() As Double

        Public Angle As Double
        Public AnglePlan As Double
        Public EI As Double
        Public EA As Double


        Public S As Double
        Public Lfree As Double 'length from pile cap to first layer
        Public Lfix As Double
        Public Rfix As Double
        Public Lexternal As Double
        Public LuH As Double
        Public LuV As Double
        Public UseCustomUnbraced As Boolean
        Public kUnbraced As Double 'coeff length for unbraced segmnet for airy columns
        Public UnbracedMainShaftDoNotUse As Boolean

        Public DetectPath As PathDetection.PathShape
        Public DetectPathPlan As PathDetection.PathShape

        ''' <summary>
        ''' MyPlates is likewise Nothing on a new pile rather than an empty array, so UBound or a
        ''' For Each over it throws until it is sized.
        ''' </summary>
        Public MyPlates() As HelicPlatePositioned

        ''' <summary>
        ''' Lunbraced follows the same rule: it has no bounds and is Nothing until a ReDim.
        ''' </summary>
        Public Lunbraced() As Double

        Public ShaftGroutLimitLength As Boolean
        Public ShaftGrout_Offset As Double
        Public PileInstallMethod As Integer
        Public PrecastTypeDriven As Integer
        Public PileDriveConditions As Integer
        ''' <summary>
        ''' Values for PileTipPlugCondition.
        ''' </summary>
        Public Const PileTip_Unplugged As Integer = 0
        ''' <summary>
        ''' Plugged and PlugAuto are both nonzero, so a test for "not zero" lumps the automatic
        ''' choice in with a plugged tip; compare against the named constant instead.
        ''' </summary>
        Public Const PileTip_Plugged As Integer = 1
        Public Const PileTip_PlugAuto As Integer = 2
        Public UseBelledCaisson As Boolean
        Public BelledDiam As Double
        Public BelledTbase As Double
        Public BelledHeight As Double
        Public PileWeight As Double
        Public IsNotRedundant As Boolean
        Public nfFEM As Integer

        ''' <summary>
        ''' Values for DrillingFluid; 0 has no named constant here.
        ''' </summary>
        Public Const DrillingFluid_Bentonite As Integer = 1
        Public Const DrillingFluid_PolymerSlurry As Integer = 2

        ''' <summary>
        ''' Stored as free text; nothing here parses it.
        ''' </summary>
        Public InstallationDate As String

        ''' <summary>
        ''' Contractor and Notes, like InstallationDate, start as Nothing rather than empty strings,
        ''' so string methods called on them throw until they are assigned.
        ''' </summary>
        Public Contractor As String

        Public Notes As String

        ''' <summary>
        ''' Values for BottomCleanOutMethod. NotDefined (0) and UNK (6) are distinct.
        ''' </summary>
        Public Const BottomCleanOutCode_NotDefined As Integer = 0
        ''' <summary>
        ''' ALP to NC run 1 to 5 in alphabetical order, and UNK comes after them at 6 rather than
        ''' sharing 0 with NotDefined.
        ''' </summary>
        Public Const BottomCleanOutCode_ALP As Integer = 1
        Public Const BottomCleanOutCode_COB As Integer = 2
        Public Const BottomCleanOutCode_HC As Integer = 3
        Public Const BottomCleanOutCode_HP As Integer = 4
        Public Const BottomCleanOutCode_NC As Integer = 5
        Public Const BottomCleanOutCode_UNK As Integer = 6

        ''' <summary>
        ''' NotDefined and UNK share 0 here and in the construction method codes, so a stored 0
        ''' cannot tell them apart.
        ''' </summary>
        Public Const ConcretePlacementCode_NotDefined As Integer = 0
        Public Const ConcretePlacementCode_UNK As Integer = 0
        ''' <summary>
        ''' FF and T are the only nonzero placement codes, so any stored value above 2 matches no
        ''' constant.
        ''' </summary>
        Public Const ConcretePlacementCode_FF As Integer = 1
        Public Const ConcretePlacementCode_T As Integer = 2

        Public Const ConstructionMethodCode_NotDefined As Integer = 0
        ''' <summary>
        ''' Because both names are 0, a Select Case that lists NotDefined and UNK as separate cases
        ''' only ever reaches whichever comes first; the same holds for the placement codes.
        ''' </summary>
        Public Const ConstructionMethodCode_UNK As Integer = 0
        ''' <summary>
        ''' Values for ConstructionCodeMethod, numbered 1 to 23 without gaps.
        ''' </summary>
        Public Const ConstructionMethodCode_ACNP As Integer = 1
        ''' <summary>
        ''' Codes 1 to 22 follow the alphabetical order of their suffixes. HEL, which would sort
        ''' between FCC and ID, is added after them at 23.
        ''' </summary>
        Public Const ConstructionMethodCode_DS As Integer = 2
        Public Const ConstructionMethodCode_DSD As Integer = 3
        Public Const ConstructionMethodCode_DSOSC As Integer = 4
        Public Const ConstructionMethodCode_DSRC As Integer = 5
        Public Const ConstructionMethodCode_DSRO As Integer = 6
        Public Const ConstructionMethodCode_DSWB As Integer = 7
        Public Const ConstructionMethodCode_DSWBC As Integer = 8
        Public Const ConstructionMethodCode_DSWP As Integer = 9
        Public Const ConstructionMethodCode_DSWPC As Integer = 10
        Public Const ConstructionMethodCode_DSWW As Integer = 11
        Public Const ConstructionMethodCode_DSWWC As Integer = 12
        Public Const ConstructionMethodCode_FCC As Integer = 13
        Public Const ConstructionMethodCode_ID As Integer = 14
        Public Const ConstructionMethodCode_JACK As Integer = 15
        Public Const ConstructionMethodCode_JET As Integer = 16
        Public Const ConstructionMethodCode_JETID As Integer = 17
        Public Const ConstructionMethodCode_MDC As Integer = 18
        Public Const ConstructionMethodCode_MIP As Integer = 19
        Public Const ConstructionMethodCode_SP As Integer = 20
        Public Const ConstructionMethodCode_VD As Integer = 21
        Public Const ConstructionMethodCode_VDID As Integer = 22
        ''' <summary>
        ''' VB identifiers are not case sensitive, so this can also be written
        ''' ConstructionMethodCode_HEL. No other constant may differ from it only by case.
        ''' </summary>
        Public Const ConstructionMethodCOde_HEL As Integer = 23

        ''' <summary>
        ''' These use separate numbering from the full construction codes. HEL is 23 there and 6
        ''' here, so the two must not be mixed.
        ''' </summary>
        Public Const ConstructionMethodShortCode_NotDefined As Integer = 0
        Public Const ConstructionMethodShortCode_ACNP As Integer = 1
        ''' <summary>
        ''' CIP has no matching full construction code. DS, ID and SP do, but under other numbers:
        ''' DS is 2 there and 3 here, ID is 14 and 4, and SP is 20 and 5. Only ACNP is 1 in both
        ''' lists.
        ''' </summary>
        Public Const ConstructionMethodShortCode_CIP As Integer = 2
        Public Const ConstructionMethodShortCode_DS As Integer = 3
        Public Const ConstructionMethodShortCode_ID As Integer = 4
        Public Const ConstructionMethodShortCode_SP As Integer = 5
        Public Const ConstructionMethodShortCode_HEL As Integer = 6

        ''' <summary>
        ''' 0 is NotDefined; U and V are the only defined geometries.
        ''' </summary>
        Public Const DeepFoundationGeometryCode_NotDefined As Integer = 0
        Public Const DeepFoundationGeometryCode_U As Integer = 1
        Public Const DeepFoundationGeometryCode_V As Integer = 2

        ''' <summary>
        ''' Values for DeepFoundationTypeCode. The SH, SPC, SPO and T names here match the group
        ''' prefixes of the tip treatment codes below.
        ''' </summary>
        Public Const DeepFoundationTypeCode_NotDefined As Integer = 0
        ''' <summary>
        ''' Codes run 0 to 17 without gaps, AC to T in alphabetical order, so 17 is the largest
        ''' valid value.
        ''' </summary>
        Public Const DeepFoundationTypeCode_AC As Integer = 1
        Public Const DeepFoundationTypeCode_BC As Integer = 2
        Public Const DeepFoundationTypeCode_CC As Integer = 3
        Public Const DeepFoundationTypeCode_CMP As Integer = 4
        Public Const DeepFoundationTypeCode_FC As Integer = 5
        ''' <summary>
        ''' HEL is 6 here, the same number as the short construction code HEL but not the full
        ''' construction code HEL, which is 23.
        ''' </summary>
        Public Const DeepFoundationTypeCode_HEL As Integer = 6
        Public Const DeepFoundationTypeCode_M As Integer = 7
        Public Const DeepFoundationTypeCode_MI As Integer = 8
        Public Const DeepFoundationTypeCode_OC As Integer = 9
        Public Const DeepFoundationTypeCode_RC As Integer = 10
        Public Const DeepFoundationTypeCode_SC As Integer = 11
        Public Const DeepFoundationTypeCode_SH As Integer = 12
        Public Const DeepFoundationTypeCode_SP As Integer = 13
        Public Const DeepFoundationTypeCode_SPC As Integer = 14
        Public Const DeepFoundationTypeCode_SPO As Integer = 15
        Public Const DeepFoundationTypeCode_ST As Integer = 16
        Public Const DeepFoundationTypeCode_T As Integer = 17

        ''' <summary>
        ''' Values for DisplacementLocation. There is no NotDefined entry, so a new pile's default
        ''' of 0 reads as T.
        ''' </summary>
        Public Const DisplacementLocationCode_T As Integer = 0
        Public Const DisplacementLocationCode_B As Integer = 1
        Public Const DisplacementLocationCode_S As Integer = 2

        ''' <summary>
        ''' Values for DriveSequenceCode; 0 is UNK, the default.
        ''' </summary>
        Public Const DriveSequenceCode_UNK As Integer = 0
        ''' <summary>
        ''' RD1 to RD7 take 2 to 8, so RDn equals n + 1; RD3, for example, is 4.
        ''' </summary>
        Public Const DriveSequenceCode_INIT As Integer = 1
        Public Const DriveSequenceCode_RD1 As Integer = 2
        Public Const DriveSequenceCode_RD2 As Integer = 3
        Public Const DriveSequenceCode_RD3 As Integer = 4
        Public Const DriveSequenceCode_RD4 As Integer = 5
        Public Const DriveSequenceCode_RD5 As Integer = 6
        Public Const DriveSequenceCode_RD6 As Integer = 7
        Public Const DriveSequenceCode_RD7 As Integer = 8

        ''' <summary>
        ''' Values for DriveSequence2Code; 0 is UNK, the default.
        ''' </summary>
        Public Const DriveSequence2Code_UNK As Integer = 0
        ''' <summary>
        ''' BOD2 follows BOD at 2, and BORn is n + 2 (BOR1 is 3, BOR6 is 8). EOD is 9 and EORn is n
        ''' + 9, so EOR4 is 13.
        ''' </summary>
        Public Const DriveSequence2Code_BOD As Integer = 1
        Public Const DriveSequence2Code_BOD2 As Integer = 2
        Public Const DriveSequence2Code_BOR1 As Integer = 3
        Public Const DriveSequence2Code_BOR2 As Integer = 4
        Public Const DriveSequence2Code_BOR3 As Integer = 5
        Public Const DriveSequence2Code_BOR4 As Integer = 6
        Public Const DriveSequence2Code_BOR5 As Integer = 7
        Public Const DriveSequence2Code_BOR6 As Integer = 8
        Public Const DriveSequence2Code_EOD As Integer = 9
        Public Const DriveSequence2Code_EOR1 As Integer = 10
        Public Const DriveSequence2Code_EOR2 As Integer = 11
        Public Const DriveSequence2Code_EOR3 As Integer = 12
        Public Const DriveSequence2Code_EOR4 As Integer = 13

        ''' <summary>
        ''' Values for PileTipTreatment. One shared UNK = 0 covers all groups, while the code and
        ''' description lists below carry an UNK per group. The three lists therefore do not line up
        ''' by position.
        ''' </summary>
        Public Const PileTipTreatment_UNK As Integer = 0
        ''' <summary>
        ''' Each group occupies a contiguous range: SH 1 to 5, SPC 6 to 12, SPO 13 to 18 and T 19 to
        ''' 22. A range test such as value &gt;= 6 And value &lt;= 12 therefore selects exactly the
        ''' SPC treatments.
        ''' </summary>
        Public Const PileTipTreatment_SH_DS As Integer = 1
        Public Const PileTipTreatment_SH_HPP As Integer = 2
        Public Const PileTipTreatment_SH_HPT As Integer = 3
        Public Const PileTipTreatment_SH_NONE As Integer = 4
        Public Const PileTipTreatment_SH_OTHER As Integer = 5
        Public Const PileTipTreatment_SPC_CP As Integer = 6
        Public Const PileTipTreatment_SPC_CTDT As Integer = 7
        Public Const PileTipTreatment_SPC_CTTP As Integer = 8
        Public Const PileTipTreatment_SPC_CTTR As Integer = 9
        Public Const PileTipTreatment_SPC_NONE As Integer = 10
        Public Const PileTipTreatment_SPC_OTHER As Integer = 11
        Public Const PileTipTreatment_SPC_RC As Integer = 12
        Public Const PileTipTreatment_SPO_CSI As Integer = 13
        Public Const PileTipTreatment_SPO_CSO As Integer = 14
        Public Const PileTipTreatment_SPO_CSU As Integer = 15
        Public Const PileTipTreatment_SPO_NONE As Integer = 16
        Public Const PileTipTreatment_SPO_OTHER As Integer = 17
        Public Const PileTipTreatment_SPO_TWB As Integer = 18
        Public Const PileTipTreatment_T_NONE As Integer = 19
        Public Const PileTipTreatment_T_OTHER As Integer = 20
        Public Const PileTipTreatment_T_PB As Integer = 21
        Public Const PileTipTreatment_T_PP As Integer = 22

        ''' <summary>
        ''' Each code is a foundation type prefix, a space and a treatment suffix. For example, "SPC
        ''' CP" pairs with PileTipTreatment_SPC_CP = 6.
        ''' </summary>
        Public Const PileTipTreatmentCode_SH_DS As String = "SH DS"
        Public Const PileTipTreatmentCode_SH_HPP As String = "SH HPP"
        Public Const PileTipTreatmentCode_SH_HPT As String = "SH HPT"
        Public Const PileTipTreatmentCode_SH_NONE As String = "SH NONE"
        Public Const PileTipTreatmentCode_SH_OTHER As String = "SH OTHER"
        ''' <summary>
        ''' SH UNK has no integer constant of its own. In the integer list every group's unknown
        ''' collapses to PileTipTreatment_UNK = 0, so converting back from 0 cannot recover the
        ''' group.
        ''' </summary>
        Public Const PileTipTreatmentCode_SH_UNK As String = "SH UNK"
        ''' <summary>
        ''' By position this list is offset from the integers: SPC CP is the seventh code because SH
        ''' UNK sits sixth, while its integer is 6. Pair entries by name, not by index.
        ''' </summary>
        Public Const PileTipTreatmentCode_SPC_CP As String = "SPC CP"
        Public Const PileTipTreatmentCode_SPC_CTDT As String = "SPC CTDT"
        Public Const PileTipTreatmentCode_SPC_CTTP As String = "SPC CTTP"
        Public Const PileTipTreatmentCode_SPC_CTTR As String = "SPC CTTR"
        Public Const PileTipTreatmentCode_SPC_NONE As String = "SPC NONE"
        Public Const PileTipTreatmentCode_SPC_OTHER As String = "SPC OTHER"
        Public Const PileTipTreatmentCode_SPC_RC As String = "SPC RC"
        Public Const PileTipTreatmentCode_SPC_UNK As String = "SPC UNK"
        Public Const PileTipTreatmentCode_SPO_CSI As String = "SPO CSI"
        Public Const PileTipTreatmentCode_SPO_CSO As String = "SPO CSO"
        Public Const PileTipTreatmentCode_SPO_CSU As String = "SPO CSU"
        Public Const PileTipTreatmentCode_SPO_NONE As String = "SPO NONE"
        Public Const PileTipTreatmentCode_SPO_OTHER As String = "SPO OTHER"
        Public Const PileTipTreatmentCode_SPO_TWB As String = "SPO TWB"
        Public Const PileTipTreatmentCode_SPO_UNK As String = "SPO UNK"
        Public Const PileTipTreatmentCode_T_NONE As String = "T NONE"
        Public Const PileTipTreatmentCode_T_OTHER As String = "T OTHER"
        Public Const PileTipTreatmentCode_T_PB As String = "T PB"
        Public Const PileTipTreatmentCode_T_PP As String = "T PP"
        Public Const PileTipTreatmentCode_T_UNK As String = "T UNK"

        ''' <summary>
        ''' Descriptions pair with codes by the same suffix. "None", "Other" and "Unknown" repeat
        ''' across groups, so a description alone does not identify its group.
        ''' </summary>
        Public Const PileTipTreatmentDesc_SH_DS As String = "Driving Shoe"
        Public Const PileTipTreatmentDesc_SH_HPP As String = "H-Pile Point"
        Public Const PileTipTreatmentDesc_SH_HPT As String = "H-Pile Thickened Section"
        Public Const PileTipTreatmentDesc_SH_NONE As String = "None"
        Public Const PileTipTreatmentDesc_SH_OTHER As String = "Other"
        Public Const PileTipTreatmentDesc_SH_UNK As String = "Unknown"
        Public Const PileTipTreatmentDesc_SPC_CP As String = "Closure Plate"
        Public Const PileTipTreatmentDesc_SPC_CTDT As String = "Drive-Tite Boot"
        Public Const PileTipTreatmentDesc_SPC_CTTP As String = "Conical Toe - Pointed"
        Public Const PileTipTreatmentDesc_SPC_CTTR As String = "Conical Toe - Rounded"
        Public Const PileTipTreatmentDesc_SPC_NONE As String = "None"
        Public Const PileTipTreatmentDesc_SPC_OTHER As String = "Other"
        Public Const PileTipTreatmentDesc_SPC_RC As String = "Rock Crusher"
        Public Const PileTipTreatmentDesc_SPC_UNK As String = "Unknown"
        Public Const PileTipTreatmentDesc_SPO_CSI As String = "Cutting Shoe - Inside Fit"
        Public Const PileTipTreatmentDesc_SPO_CSO As String = "Cutting Shoe - Outside Fit"
        ''' <summary>
        ''' This text belongs to SPO CSU and differs from the SPO UNK description, so an exact match
        ''' on "Unknown" finds the UNK entries of all four groups and never CSU.
        ''' </summary>
        Public Const PileTipTreatmentDesc_SPO_CSU As String = "Cutting Shoe - Unknown"
        Public Const PileTipTreatmentDesc_SPO_NONE As String = "None"
        Public Const PileTipTreatmentDesc_SPO_OTHER As String = "Other"
        Public Const PileTipTreatmentDesc_SPO_TWB As String = "Thicker Wall Bottom Section"
        Public Const PileTipTreatmentDesc_SPO_UNK As String = "Unknown"
        Public Const PileTipTreatmentDesc_T_NONE As String = "None"
        Public Const PileTipTreatmentDesc_T_OTHER As String = "Other"
        Public Const PileTipTreatmentDesc_T_PB As String = "Pile Boot"
        Public Const PileTipTreatmentDesc_T_PP As String = "Pile Point"
        Public Const PileTipTreatmentDesc_T_UNK As String = "Unknown"

        ''' <summary>
        ''' Deletes any existing file first, swallowing failures such as a missing file. It then
        ''' writes UTF-8 XML marked standalone, passing Name to WriteToXML.
        ''' </summary>
        Public Sub SaveXMLFile(myFile1 As String)
            ' XmlTextWriter is built directly, so its Formatting stays at the default None and the
            ' file is written without indentation.
            Dim writer As System.Xml.XmlTextWriter
            Dim FullName As String
            Try
                ' Any exception here is discarded. A file that cannot be deleted, for example
                ' because it is locked, therefore surfaces only as an exception from the writer
                ' constructor below.
                My.Computer.FileSystem.DeleteFile(myFile1)
            Catch ex As Exception

            End Try

            ' Encoding.UTF8 writes a byte order mark at the start of the file, ahead of the XML
            ' declaration.
            writer = New System.Xml.XmlTextWriter(myFile1, System.Text.Encoding.UTF8)
            ' The declaration is only valid at the very start of the document, so this call has to
            ' come before WriteToXML writes any element.
            writer.WriteStartDocument(True)

            FullName = Me.Name
            ' Because the document was started with WriteStartDocument, the writer expects a
            ' single root element from WriteToXML, and a second top-level element raises
            ' InvalidOperationException.
            Me.WriteToXML(writer, FullName)

            ' WriteEndDocument closes any elements WriteToXML left open, and Close then flushes
            ' the buffered output and releases the file.
            writer.WriteEndDocument()
            writer.Close()


        End Sub

    End Class


End Module
