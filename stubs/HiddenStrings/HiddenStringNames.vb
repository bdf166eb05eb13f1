' Stand-in, part of HiddenStrings: the other names under which some files of the program read
' the same hidden strings by id: MSG(id) and GR(id) (ids of the TextDecoder range), and the
' per-table look-ups aswf(id), aswh(id), HelperLanguage.HelperMessage(id),
' frm_MainPilePy.Messages(id), p.LG_anoDEFstring(id) and its kin (UniformSurchargeTools.vb), LangMngr.GetMessageByID(msgID_...) and StrId_GR(StrId_GR_enum...),
' RM.ObtenerCadena(RK.Strings, id) (FRM_Reports.4) and Messages.Message.MessagesEnglish.GetPhraseEnglish(PhraseEnum...)
' (WarningChecks.8) (the ids msgID_..., StrId_GR_enum and PhraseEnum are numbered here in the order of their names). None of them is declared in the project; their data is absent
' on purpose. Nothing is decoded and no text of the program is held: MSG and GR return what
' TextDecoder.Decode("", id) returns; a per-table look-up returns the table's name and the id
' (e.g. "aswf1"), so distinct tables and ids stay distinct.
Public Module HiddenStringNames

    Public ReadOnly GR As New GrStringTable()

    Public Function MSG(id As Integer) As String
        Return TextDecoder.Decode("", id)
    End Function

    Public Function aswf(id As Integer) As String
        Return "aswf" & id
    End Function

    Public Function aswh(id As Integer) As String
        Return "aswh" & id
    End Function

    Public Function StrId_GR(id As StrId_GR_enum) As String
        Return "StrId_GR" & id.ToString()
    End Function

    Public Const msgID_AASHTOfactor As Integer = 1
    Public Const msgID_ADHESIONFactor As Integer = 2
    Public Const msgID_AnalysisMethod As Integer = 3
    Public Const msgID_AvgSoilSkinFriction As Integer = 4
    Public Const msgID_BearingCapacityFactor As Integer = 5
    Public Const msgID_CompressionAndTension As Integer = 6
    Public Const msgID_DragNominalSideResistance As Integer = 7
    Public Const msgID_DragNominalTipResistance As Integer = 8
    Public Const msgID_EC7Factor As Integer = 9
    Public Const msgID_FrictionFactor As Integer = 10
    Public Const msgID_LoadCaseName As Integer = 11
    Public Const msgID_LoadProvidedByUser As Integer = 12
    Public Const msgID_LossOfFoundationMassAccountANDMasterAndSlaveDeepFoundation As Integer = 13
    Public Const msgID_MasterNominalSideResistance As Integer = 14
    Public Const msgID_MasterNominalTipResistance As Integer = 15
    Public Const msgID_NCN As Integer = 16
    Public Const msgID_NominalResistance As Integer = 17
    Public Const msgID_NominalResistanceVariesWithLoadCombination As Integer = 18
    Public Const msgID_NominalSideResistance As Integer = 19
    Public Const msgID_NominalSideResistanceWithNegativeSkin As Integer = 20
    Public Const msgID_NominalTipResistance As Integer = 21
    Public Const msgID_NominalTipResistanceCoupleType2 As Integer = 22
    Public Const msgID_PremultiplierCohesionFactor As Integer = 23
    Public Const msgID_SoilCaseName As Integer = 24
    Public Const msgID_UndrainedShearStrengthSuFactor As Integer = 25
    Public Const msgID_Unit_F2 As Integer = 26

End Module

Public Class HiddenStringTable
    Private ReadOnly TableName As String

    Public Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Default Public ReadOnly Property Item(id As Integer) As String
        Get
            If TableName = "" Then Return TextDecoder.Decode("", id)
            Return TableName & id
        End Get
    End Property

    ' The same table read under the names that UniformSurchargeTools.vb uses.
    Public Function LG_anoDEFstring(id As Integer) As String
        Return Item(id)
    End Function

    Public Function GR_strMessg(id As Integer) As String
        Return Item(id)
    End Function

    Public Function Messg(id As Integer) As String
        Return Item(id)
    End Function

    Public Function FD(id As Integer) As String
        Return Item(id)
    End Function

    ' MOD_Anchor3Dintersectors and PlanDrawing.8 read their table dk by id and language (one language here).
    Public Function Long_Strings(id As Integer, language As Object) As String
        Return Item(id)
    End Function

    ' A named entry read as a label's text (CostReports.13: RM_Error.Text reads "RM_Error").
    Public ReadOnly Property Text As String
        Get
            Return TableName
        End Get
    End Property
End Class

Public Class HelperLanguage
    Public Shared Function HelperMessage(id As Integer) As String
        Return "HelperMessage" & id
    End Function
End Class

Public Class frm_MainPilePy
    Public Shared Function Messages(id As Integer) As String
        Return "Messages" & id
    End Function
End Class

' Named string tables of some files, read like the look-ups above and just as absent: each name
' reads as itself (gr.gr_txt222 reads "gr_txt222", SteelReportText.B reads "B").
Public Class GrStringTable
    Inherits HiddenStringTable

    Public Sub New()
        MyBase.New("")
    End Sub

    Public ReadOnly Property gr_txt222 As String = "gr_txt222"
    Public ReadOnly Property gr_txt223 As String = "gr_txt223"
    Public ReadOnly Property gr_txt224 As String = "gr_txt224"
    Public ReadOnly Property gr_txt225 As String = "gr_txt225"
    Public ReadOnly Property gr_txt226 As String = "gr_txt226"
    Public ReadOnly Property gr_txt227 As String = "gr_txt227"
    Public ReadOnly Property gr_txt228 As String = "gr_txt228"
    Public ReadOnly Property gr_txt229 As String = "gr_txt229"
    Public ReadOnly Property gr_txt230 As String = "gr_txt230"
    Public ReadOnly Property gr_txt231 As String = "gr_txt231"
    Public ReadOnly Property gr_txt232 As String = "gr_txt232"
    Public ReadOnly Property gr_txt233 As String = "gr_txt233"
    Public ReadOnly Property gr_txt234 As String = "gr_txt234"
    Public ReadOnly Property gr_txt235 As String = "gr_txt235"
    Public ReadOnly Property gr_txt236 As String = "gr_txt236"
    Public ReadOnly Property gr_txt237 As String = "gr_txt237"
    Public ReadOnly Property gr_txt238 As String = "gr_txt238"
    Public ReadOnly Property gr_txt239 As String = "gr_txt239"
    Public ReadOnly Property gr_txt240 As String = "gr_txt240"
    Public ReadOnly Property gr_txt241 As String = "gr_txt241"
    Public ReadOnly Property gr_txt242 As String = "gr_txt242"
    Public ReadOnly Property gr_txt244 As String = "gr_txt244"
    Public ReadOnly Property gr_txt245 As String = "gr_txt245"
    Public ReadOnly Property gr_txt246 As String = "gr_txt246"
    Public ReadOnly Property gr_txt247 As String = "gr_txt247"
    Public ReadOnly Property gr_txt248 As String = "gr_txt248"
    Public ReadOnly Property gr_txt249 As String = "gr_txt249"
    Public ReadOnly Property gr_txt250 As String = "gr_txt250"
    Public ReadOnly Property gr_txt251 As String = "gr_txt251"
    Public ReadOnly Property gr_txt252 As String = "gr_txt252"
    Public ReadOnly Property gr_txt253 As String = "gr_txt253"
    Public ReadOnly Property gr_txt254 As String = "gr_txt254"
    Public ReadOnly Property gr_txt255 As String = "gr_txt255"
    Public ReadOnly Property gr_txt256 As String = "gr_txt256"
    Public ReadOnly Property gr_txt257 As String = "gr_txt257"
    Public ReadOnly Property gr_txt258 As String = "gr_txt258"
    Public ReadOnly Property gr_txt259 As String = "gr_txt259"
    Public ReadOnly Property gr_txt260 As String = "gr_txt260"
    Public ReadOnly Property gr_txt261 As String = "gr_txt261"
    Public ReadOnly Property gr_txt262 As String = "gr_txt262"
    Public ReadOnly Property gr_txt263 As String = "gr_txt263"
    Public ReadOnly Property gr_txt264 As String = "gr_txt264"
    Public ReadOnly Property gr_txt266 As String = "gr_txt266"
    Public ReadOnly Property gr_txt267 As String = "gr_txt267"
    Public ReadOnly Property gr_txt268 As String = "gr_txt268"
    Public ReadOnly Property gr_txt269 As String = "gr_txt269"
    Public ReadOnly Property gr_txt270 As String = "gr_txt270"
    Public ReadOnly Property gr_txt271 As String = "gr_txt271"
    Public ReadOnly Property gr_txt272 As String = "gr_txt272"
    Public ReadOnly Property gru_LF_7 As String = "gru_LF_7"
    Public ReadOnly Property gru_LF_8 As String = "gru_LF_8"
    Public ReadOnly Property gru_LF_9 As String = "gru_LF_9"
    Public ReadOnly Property gru_LF_10 As String = "gru_LF_10"
    Public ReadOnly Property gru_LF_11 As String = "gru_LF_11"
    Public ReadOnly Property gru_LF_12 As String = "gru_LF_12"
    Public ReadOnly Property gru_LF_13 As String = "gru_LF_13"
    Public ReadOnly Property gru_LF_14 As String = "gru_LF_14"
    Public ReadOnly Property gru_LF_15 As String = "gru_LF_15"
    Public ReadOnly Property gru_LF_16 As String = "gru_LF_16"
    Public ReadOnly Property gru_LF_17 As String = "gru_LF_17"
    Public ReadOnly Property gru_LF_18 As String = "gru_LF_18"
    Public ReadOnly Property gru_LF_19 As String = "gru_LF_19"
    Public ReadOnly Property gru_LF_20 As String = "gru_LF_20"
    Public ReadOnly Property gru_LF_21 As String = "gru_LF_21"
    Public ReadOnly Property gru_LF_22 As String = "gru_LF_22"
    Public ReadOnly Property gru_LF_23 As String = "gru_LF_23"
    Public ReadOnly Property gru_LF_24 As String = "gru_LF_24"
End Class


Public Class SteelReportText
    Public Shared ReadOnly Property B As String = "B"
    Public Shared ReadOnly Property BBI As String = "BBI"
    Public Shared ReadOnly Property BI As String = "BI"
    Public Shared ReadOnly Property ChapF As String = "ChapF"
    Public Shared ReadOnly Property ChapL As String = "ChapL"
    Public Shared ReadOnly Property EditBi As String = "EditBi"
    Public Shared ReadOnly Property Formula_1 As String = "Formula_1"
    Public Shared ReadOnly Property Formula_2 As String = "Formula_2"
    Public Shared ReadOnly Property Formula_4 As String = "Formula_4"
    Public Shared ReadOnly Property Formula_5 As String = "Formula_5"
    Public Shared ReadOnly Property Formula_6 As String = "Formula_6"
    Public Shared ReadOnly Property Formula_7 As String = "Formula_7"
    Public Shared ReadOnly Property Formula_8 As String = "Formula_8"
    Public Shared ReadOnly Property Formula_9 As String = "Formula_9"
    Public Shared ReadOnly Property Formula_10 As String = "Formula_10"
    Public Shared ReadOnly Property Formula_11 As String = "Formula_11"
    Public Shared ReadOnly Property Formula_19 As String = "Formula_19"
    Public Shared ReadOnly Property Formula_6F As String = "Formula_6F"
    Public Shared ReadOnly Property Ke1 As String = "Ke1"
    Public Shared ReadOnly Property NotSatisfied As String = "NotSatisfied"
    Public Shared ReadOnly Property OB As String = "OB"
    Public Shared ReadOnly Property RCEl As String = "RCEl"
    Public Shared ReadOnly Property RCLol As String = "RCLol"
    Public Shared ReadOnly Property SteelBBI As String = "SteelBBI"
    Public Shared ReadOnly Property SteelBI As String = "SteelBI"
    Public Shared ReadOnly Property StemBBI As String = "StemBBI"
    Public Shared ReadOnly Property StemCompact As String = "StemCompact"
    Public Shared ReadOnly Property StemSlender As String = "StemSlender"
    Public Shared ReadOnly Property WebBI As String = "WebBI"
End Class

Public Enum StrId_GR_enum
    GR_ID_Cell_Material
    GR_ID_Cell_Service
    GR_ID_CurrEnt_Design_Codes_BELL
    GR_ID_CurrEnt_Design_Codes_RES
    GR_ID_Fac_ANCH_P
    GR_ID_Fac_EQWall_open
    GR_ID_Fac_EQ_open
    GR_ID_Fac_LP_open
    GR_ID_Fac_LV_open
    GR_ID_Fac_LoU_Open
    GR_ID_Fac_Su_Open
    GR_ID_cELL_Friction_ANGLE
    GR_ID_cELL_SU_SOIL
    GR_ID_cELL_soil_CAp2
    GR_ID_cELL_soil_CAp3
End Enum

Public Class LangMngr
    Public Shared Function GetMessageByID(id As Integer) As String
        Return "LangMngr" & id
    End Function
End Class

Public Class RK
    Public Shared ReadOnly Property Strings As String = "Strings"
End Class

Public Class RM
    Public Shared Function ObtenerCadena(table As String, id As Integer) As String
        Return table & id
    End Function
End Class

Public Enum PhraseEnum
    ph5510
    ph5516
End Enum

Public Class Messages
    Public Class Message
        Public Class MessagesEnglish
            Public Shared Function GetPhraseEnglish(id As PhraseEnum) As String
                Return "MessagesEnglish" & id.ToString()
            End Function
        End Class
    End Class
End Class

' Named notes of SteelDesignChecks.4's report lines, read like the tables above: each reads as its name.
Public Class ReportNotes
    Public Shared ReadOnly Property BoxNonCompact As String = "BoxNonCompact"
    Public Shared ReadOnly Property BoxNote As String = "BoxNote"
    Public Shared ReadOnly Property BoxSlender As String = "BoxSlender"
    Public Shared ReadOnly Property Compact As String = "Compact"
    Public Shared ReadOnly Property NonCompact As String = "NonCompact"
    Public Shared ReadOnly Property Note As String = "Note"
    Public Shared ReadOnly Property Slender As String = "Slender"
    Public Shared ReadOnly Property TubeSlender As String = "TubeSlender"
End Class

' The column marks between the same report lines' values (SteelDesignChecks.4), read the same way.
Public Class ReportColumns
    Public Shared ReadOnly Property ColumnBBOZ As String = "ColumnBBOZ"
    Public Shared ReadOnly Property ColumnBOZ As String = "ColumnBOZ"
    Public Shared ReadOnly Property ColumnK As String = "ColumnK"
    Public Shared ReadOnly Property ColumnTw As String = "ColumnTw"
End Class

' The same role under the program's own namespace: HelixPile.StringResources (which some windows
' name in full) reaches TextDecoder, and the report lines My.ResourcesString.* read as their names.
Namespace HelixPile
    Public Class StringResources
        Inherits Global.TextDecoder
    End Class
End Namespace

Namespace HelixPile.My
    Public Module ResourcesString
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade1 As String = "CalcFloodForceOnWallBelowGrade1"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade2 As String = "CalcFloodForceOnWallBelowGrade2"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade3 As String = "CalcFloodForceOnWallBelowGrade3"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade4 As String = "CalcFloodForceOnWallBelowGrade4"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade5 As String = "CalcFloodForceOnWallBelowGrade5"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade6 As String = "CalcFloodForceOnWallBelowGrade6"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade7 As String = "CalcFloodForceOnWallBelowGrade7"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade8 As String = "CalcFloodForceOnWallBelowGrade8"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade9 As String = "CalcFloodForceOnWallBelowGrade9"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade10 As String = "CalcFloodForceOnWallBelowGrade10"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade11 As String = "CalcFloodForceOnWallBelowGrade11"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade12 As String = "CalcFloodForceOnWallBelowGrade12"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade13 As String = "CalcFloodForceOnWallBelowGrade13"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade14 As String = "CalcFloodForceOnWallBelowGrade14"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade15 As String = "CalcFloodForceOnWallBelowGrade15"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade16 As String = "CalcFloodForceOnWallBelowGrade16"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade17 As String = "CalcFloodForceOnWallBelowGrade17"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade18 As String = "CalcFloodForceOnWallBelowGrade18"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade19 As String = "CalcFloodForceOnWallBelowGrade19"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade20 As String = "CalcFloodForceOnWallBelowGrade20"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade21 As String = "CalcFloodForceOnWallBelowGrade21"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade22 As String = "CalcFloodForceOnWallBelowGrade22"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade23 As String = "CalcFloodForceOnWallBelowGrade23"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade24 As String = "CalcFloodForceOnWallBelowGrade24"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade25 As String = "CalcFloodForceOnWallBelowGrade25"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade26 As String = "CalcFloodForceOnWallBelowGrade26"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade27 As String = "CalcFloodForceOnWallBelowGrade27"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade28 As String = "CalcFloodForceOnWallBelowGrade28"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade29 As String = "CalcFloodForceOnWallBelowGrade29"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade30 As String = "CalcFloodForceOnWallBelowGrade30"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade31 As String = "CalcFloodForceOnWallBelowGrade31"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade32 As String = "CalcFloodForceOnWallBelowGrade32"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade33 As String = "CalcFloodForceOnWallBelowGrade33"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade34 As String = "CalcFloodForceOnWallBelowGrade34"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade35 As String = "CalcFloodForceOnWallBelowGrade35"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade36 As String = "CalcFloodForceOnWallBelowGrade36"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade37 As String = "CalcFloodForceOnWallBelowGrade37"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade38 As String = "CalcFloodForceOnWallBelowGrade38"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade39 As String = "CalcFloodForceOnWallBelowGrade39"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade40 As String = "CalcFloodForceOnWallBelowGrade40"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade41 As String = "CalcFloodForceOnWallBelowGrade41"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade42 As String = "CalcFloodForceOnWallBelowGrade42"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade43 As String = "CalcFloodForceOnWallBelowGrade43"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade44 As String = "CalcFloodForceOnWallBelowGrade44"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade45 As String = "CalcFloodForceOnWallBelowGrade45"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade46 As String = "CalcFloodForceOnWallBelowGrade46"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade47 As String = "CalcFloodForceOnWallBelowGrade47"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade48 As String = "CalcFloodForceOnWallBelowGrade48"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade49 As String = "CalcFloodForceOnWallBelowGrade49"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade50 As String = "CalcFloodForceOnWallBelowGrade50"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade51 As String = "CalcFloodForceOnWallBelowGrade51"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade52 As String = "CalcFloodForceOnWallBelowGrade52"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade53 As String = "CalcFloodForceOnWallBelowGrade53"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade54 As String = "CalcFloodForceOnWallBelowGrade54"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade55 As String = "CalcFloodForceOnWallBelowGrade55"
        Public ReadOnly Property CalcFloodForceOnWallBelowGrade56 As String = "CalcFloodForceOnWallBelowGrade56"
    End Module
End Namespace
