''' <summary>
''' Codes of the voice command choices (ChoiceOption.ReasonCode), which ReasonData collects in
''' SupportCodes. The sides are the codes the command handlers read (0 left, 1 right, 2 both /
''' between the walls, as HandleExcavations runs them). The others are numbered in the order
''' VoiceCommands names them, from 100 so that they meet none of the plain numbers the handlers
''' compare with; the rock names stay in one run each, as GetFirstRockType and
''' GetFirstRockExactType read them as ranges.
''' </summary>
Module DataModels
    ''' <summary>
    ''' Codes 100 to 111 are numbered one per constant in declaration order. Each value must stay
    ''' unique across the module, because ReasonData gathers these codes into SupportCodes and two
    ''' names sharing a number could not be told apart there.
    ''' </summary>
    Public Const VoiceCommandChoice_ExactReasonNameProvided As Integer = 100
    Public Const VoiceCommandChoice_SPTWasEntered As Integer = 101
    Public Const VoiceCommandChoice_Viscous As Integer = 102
    Public Const VoiceCommandChoice_Impact As Integer = 103
    Public Const VoiceCmd_Support As Integer = 104
    Public Const VoiceCmd_Anchor As Integer = 105
    Public Const VoiceCmd_Strut As Integer = 106
    Public Const VoiceCmd_WaleBeam As Integer = 107
    Public Const VoiceCmd_Stage As Integer = 108
    Public Const VoiceCmd_GravityWall As Integer = 109
    Public Const VoiceCmd_RightWall As Integer = 110
    Public Const VoiceCmd_Wall As Integer = 111
    ''' <summary>
    ''' These three are declared in the middle of the list but sit outside the 100-based numbering.
    ''' Wall ends at 111 and Up continues at 112, so the side codes take no slot in that sequence.
    ''' </summary>
    Public Const VoiceCmd_LeftSide As Integer = 0
    Public Const VoiceCmd_RightSide As Integer = 1
    Public Const VoiceCmd_BothSides As Integer = 2
    Public Const VoiceCmd_Up As Integer = 112
    Public Const VoiceCmd_Down As Integer = 113
    Public Const VoiceCmd_Ajacency As Integer = 114
    Public Const VoiceCmd_GeneralSurcharge As Integer = 115
    Public Const VoiceCmd_Soil As Integer = 116
    Public Const VoiceCmd_StoneColumn As Integer = 117
    Public Const VoiceCmd_SurchargeLive As Integer = 118
    Public Const VoiceCmd_SurchargeDead As Integer = 119
    ''' <summary>
    ''' The numbering has no gaps. Adding a code between existing names means shifting every later
    ''' constant by hand to keep numeric order equal to the order VoiceCommands names them.
    ''' Appending after the last code avoids that.
    ''' </summary>
    Public Const VoiceCmd_GravelClean As Integer = 120
    Public Const VoiceCmd_GravelDirty As Integer = 121
    Public Const VoiceCmd_SandClean As Integer = 122
    Public Const VoiceCmd_SandDirty As Integer = 123
    Public Const VoiceCmd_Silt As Integer = 124
    Public Const VoiceCmd_Clay As Integer = 125
    Public Const VoiceCmd_Caliche As Integer = 126
    Public Const VoiceCmd_FillOverride As Integer = 127
    Public Const VoiceCmd_Rock As Integer = 128
    Public Const VoiceCmd_STC As Integer = 129
    ''' <summary>
    ''' Codes 130 to 138 are the nine names carrying the Alt suffix, and they are kept next to each
    ''' other.
    ''' </summary>
    Public Const VoiceCmd_VeryAlt As Integer = 130
    Public Const VoiceCmd_FissureAlt As Integer = 131
    Public Const VoiceCmd_BonniePlastAlt As Integer = 132
    Public Const VoiceCmd_SilverPlastAlt As Integer = 133
    Public Const VoiceCmd_CollapsibleAlt As Integer = 134
    Public Const VoiceCmd_SatPenAlt As Integer = 135
    Public Const VoiceCmd_ClimbingSandAlt As Integer = 136
    Public Const VoiceCmd_ahoaSandAlt As Integer = 137
    Public Const VoiceCmd_VolcanicAlt As Integer = 138
    ''' <summary>
    ''' Codes 139 to 142 sit together, between the Alt names and the stone names that start at 143.
    ''' </summary>
    Public Const VoiceCmd_CohestiveCharacterization As Integer = 139
    Public Const VoiceCmd_NormallyConsolidated As Integer = 140
    Public Const VoiceCmd_LightlyOverConsolidated As Integer = 141
    Public Const VoiceCmd_HeavilyOverConsolidated As Integer = 142
    ''' <summary>
    ''' From 143 to 179 the codes continue without a break over 37 names. The rock readers test
    ''' ranges rather than single values, so moving, skipping or reusing a number here changes which
    ''' names they accept.
    ''' </summary>
    Public Const VoiceCmd_HarderStone As Integer = 143
    Public Const VoiceCmd_RockLimestone As Integer = 144
    Public Const VoiceCmd_RockSandstone As Integer = 145
    Public Const VoiceCmd_RockMudStone As Integer = 146
    Public Const VoiceCmd_RockVolcanic As Integer = 147
    Public Const VoiceCmd_QTZWacke As Integer = 148
    Public Const VoiceCmd_SentRock As Integer = 149
    Public Const VoiceCmd_Chalk As Integer = 150
    Public Const VoiceCmd_Dolomite As Integer = 151
    Public Const VoiceCmd_Shale As Integer = 152
    Public Const VoiceCmd_Rhyolite As Integer = 153
    Public Const VoiceCmd_Marble As Integer = 154
    Public Const VoiceCmd_Gneiss As Integer = 155
    Public Const VoiceCmd_Schist As Integer = 156
    Public Const VoiceCmd_Granite As Integer = 157
    Public Const VoiceCmd_CherterKnife As Integer = 158
    Public Const VoiceCmd_Amphol As Integer = 159
    Public Const VoiceCmd_HornBlende As Integer = 160
    Public Const VoiceCmd_Bascalt As Integer = 161
    Public Const VoiceCmd_Andesite As Integer = 162
    Public Const VoiceCmd_Schestz As Integer = 163
    Public Const VoiceCmd_Conglomerate As Integer = 164
    Public Const VoiceCmd_AndesiteBasalt As Integer = 165
    Public Const VoiceCmd_Gabbro As Integer = 166
    Public Const VoiceCmd_Dacite As Integer = 167
    Public Const VoiceCmd_Obsidian As Integer = 168
    Public Const VoiceCmd_Pumace As Integer = 169
    Public Const VoiceCmd_Siltstone As Integer = 170
    Public Const VoiceCmd_Travertine As Integer = 171
    Public Const VoiceCmd_Tuff As Integer = 172
    Public Const VoiceCmd_Metasomilite As Integer = 173
    Public Const VoiceCmd_Metatraciteandesite As Integer = 174
    Public Const VoiceCmd_Graywacke As Integer = 175
    Public Const VoiceCmd_Phyllite As Integer = 176
    Public Const VoiceCmd_Slate As Integer = 177
    Public Const VoiceCmd_Sandstone As Integer = 178
    ''' <summary>
    ''' 179 is the highest code, so a new choice appended after this line takes 180.
    ''' </summary>
    Public Const VoiceCmd_Rockcomposition As Integer = 179
End Module
