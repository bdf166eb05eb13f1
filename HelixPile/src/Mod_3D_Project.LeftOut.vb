Partial Module MOD_3D_Project
    ''' <summary>
    ''' Instance state lives in the public fields below. The only Shared members are the two snap
    ''' settings and the three country lookup functions, so those are common to every instance and
    ''' can be used without one.
    ''' </summary>
    Public Class Project3D_Deep


        ''' <summary>
        ''' Counters for the next item of each kind, all starting at zero. Among the methods below,
        ''' only SetBoringCounters advances any of them, and it uses CounterBoringDBID only.
        ''' </summary>
        Public CounterNextWallPerimeter As Integer = 0
        Public CounterNextBracingLine As Integer = 0
        Public CounterNextStrut3D As Integer = 0
        Public CounterNextAnchor3D As Integer = 0
        Public CounterNextWaleSegment As Integer = 0
        Public CounterNextWallSection As Integer = 0

        Public CounterNextStrutLengthPoint As Integer = 0

        Public CounterNextFooting As Integer = 0

        Public CounterNextSlab3D As Integer = 0
        Public CounterNextWallItem As Integer = 0
        Public CounterNextBearingPlate As Integer = 0
        Public CounterNextBuildingDamageCostProfile As Integer = 0
        Public CounterNextGeoSection As Integer = 0
        ''' <summary>
        ''' SetBoringCounters increments this before storing its negated value as a boring's
        ''' DataBaseID. Nothing here ever resets it, so the IDs it hands out keep growing more
        ''' negative for the life of the instance.
        ''' </summary>
        Public CounterBoringDBID As Integer = 0
        Public CounterNextEmbankmentTemplate As Integer = 0

        Public CounterNextSubwayLine As Integer = 0
        Public CounterNextUtilityQuick As Integer = 0
        Public CounterNextBasementWall As Integer = 0

        Public CounterNextNode As Integer = 0
        Public CounterNextNodeVAR As Integer = 0

        ''' <summary>
        ''' Option flags with their default values. None of the methods below read them; they are
        ''' public so other code can set or test them.
        ''' </summary>
        Public fl_SaveBesideProjects As Boolean = False

        Public fl_ExportFullDTM As Boolean = True


        'SNAP THINGY
        Public Shared SnapOn As Boolean = False
        ''' <summary>
        ''' Snap and SnapOn are Shared, so there is one setting (off, with step 0.5) for every
        ''' Project3D_Deep instance. Changing it through any instance changes it for all of them.
        ''' </summary>
        Public Shared Snap As Double = 0.5


        Public fl_ExportBuildingsAsWallSegments As Boolean = False

        'GENERAL INFORMATION
        Public GeneralInfo As New ProjectInfoHelper.ProjectInfo2
        ''' <summary>
        ''' This is an array and is not created here, so it is Nothing until something assigns it.
        ''' ReturnListOfDesignSectionNames, HasCPTanalysis, HasSPTanalysis and the CPT import
        ''' methods all loop over it or index it, and the imports read Water.g from element 0. At
        ''' least one section must therefore exist before any of them run.
        ''' </summary>
        Public DesignSections As MOD_DesignSection.DesignSection()


        ''' <summary>
        ''' Saved and restored through the "SuProfiles" element by WriteToXML and ReadToXML.
        ''' ReadToXML replaces the list object, so references to the old list that are held
        ''' elsewhere stop seeing changes.
        ''' </summary>
        Public SuProfiles As New List(Of ProfileStore.Profile)

        ''' <summary>
        ''' Soils and Borings are what the CPT import fills. The profiler calls receive both lists,
        ''' and new borings are always added at the end of Borings, so existing indices such as a
        ''' design section's BoringIndex keep pointing at the same boring.
        ''' </summary>
        Public Soils As New List(Of MODsoils.Soil)
        Public Borings As New List(Of BoringHelpers.Boring)
        ''' <summary>
        ''' Items are stored as Object, so code reading this list has to cast each entry to its
        ''' actual type.
        ''' </summary>
        Public WallSections As New List(Of Object)
        ''' <summary>
        ''' Soundings used by HasCPTanalysis and the CPT import methods. A design section refers to
        ''' one by its zero-based CPTindex, which is valid from 0 to CPTlogs.Count - 1.
        ''' </summary>
        Public CPTlogs As New List(Of CptAnalysis.CptSounding)
        ''' <summary>
        ''' A design section refers to one of these by its zero-based SPTindex, which HasSPTanalysis
        ''' checks against the range 0 to Count - 1.
        ''' </summary>
        Public SPT_Records As New List(Of MOD_SPT.SPT_Record)
        Public DCP_Records As New List(Of MOD_DCP.DCP_Record)

        Public Footings As New List(Of MOD_Footings.Footing)
        Public Buildings As New List(Of BuildingModel.Building)

        Public UniformAreaSurcharges As New List(Of UniformSurchargeTools.UniformSurcharge)
        ''' <summary>
        ''' Unlike the lists around them, these two arrays start as Nothing, so code that loops over
        ''' them must first check that they have been assigned.
        ''' </summary>
        Public PointLoads As LoadCalculator.PointLoad()
        Public Vehicles As LoadCalculator.Vehicle()

        ''' <summary>
        ''' After ReadToXML this list is never empty: when the file had no stone column entries,
        ''' SetDefaultStoneColSections adds one default section.
        ''' </summary>
        Public StoneColumnSections As New List(Of StoneColumnCalculator.StoneColumn)


        ''' <summary>
        ''' Written and read back through the "GeoTextiles" XML element.
        ''' </summary>
        Public GeoTextiles As New List(Of ReinforcementLists.GeoTextile)

        ''' <summary>
        ''' Written and read back through the "LoadImports" XML element.
        ''' </summary>
        Public LoadImports As New List(Of MOD_ExternalLoadImporter.ExternalLoadImporter)


        ''' <summary>
        ''' Written and read back through the "PileFinConfigs" XML element.
        ''' </summary>
        Public PileFinConfigs As New List(Of MOD_PileFins.PileFinConfiguration)

        ''' <summary>
        ''' Created with the instance and created again by ReadToXML, so it is normally not Nothing.
        ''' WriteToXML still checks, because the field is public and can be set to Nothing.
        ''' </summary>
        Public MapRef As New MapDataHelpers.MapData


        ''' <summary>
        ''' Passes the whole DesignSections array to MOD_DesignSection.ResetCalculatedDesignSection,
        ''' which decides what is reset and how it treats an array that is Nothing.
        ''' </summary>
        Public Sub ResetAllDesignSections()

            MOD_DesignSection.ResetCalculatedDesignSection(DesignSections)


        End Sub

        ''' <summary>
        ''' Gives every boring that has no positive database ID a new negative ID taken from
        ''' CounterBoringDBID. Negative values keep these IDs apart from any positive IDs the
        ''' borings may already carry.
        ''' </summary>
        Public Sub SetBoringCounters()


            ' The loop starts at index 1, so the boring at index 0 never gets an ID here. With
            ' zero or one boring the end value is below the start, and the loop body does not run
            ' at all.
            For j = 1 To Borings.Count - 1

                ' Zero and negative IDs both count as unassigned, so a boring that got an ID on an
                ' earlier call is renumbered. Example: the counter is 0 and borings 1 and 2 have
                ' ID 0, so the first call gives them -1 and -2. A second call gives them -3 and
                ' -4, because both IDs are still at or below zero.
                If Borings(j).DataBaseID <= 0 Then
                    CounterBoringDBID += 1
                    Borings(j).DataBaseID = -CounterBoringDBID


                End If

            Next

        End Sub


        ''' <summary>
        ''' Makes sure the project has at least one stone column section. It builds one named
        ''' "Encased stone column" with a diameter and J chosen by unit system and a single stage-0
        ''' soil zone. It changes nothing when a section already exists.
        ''' </summary>
        Public Sub SetDefaultStoneColSections()

            ' Count can never be negative, so this test passes only when the list is empty. A
            ' project that already has sections keeps them exactly as they are.
            If (StoneColumnSections.Count <= 0) Then


                Dim NewStoneCol As New StoneColumnCalculator.StoneColumn

                NewStoneCol.Name = "Encased stone column"

                ' These are the values used when GeneralInfo.UnitSystem is 1 or less. For example,
                ' a UnitSystem of 0 or 1 keeps Diameter 2 and J 200.
                NewStoneCol.Diameter = 2
                NewStoneCol.J = 200


                ' Any UnitSystem above 1 replaces both defaults, giving Diameter 0.6 and J 1600.
                ' Diameter and J always change together, so the two values always come from the
                ' same branch.
                If (GeneralInfo.UnitSystem > 1) Then

                    NewStoneCol.Diameter = 0.6
                    NewStoneCol.J = 1600


                End If


                ' A single starting stage: MyStage 0, OCR 1 and SoilIndex 1. The new column's zone
                ' therefore refers to the soil at index 1 of whatever soil list that index is
                ' later used with.
                Dim BlankStage As New MOD_SoilZone.SoilZoneStageProperties

                BlankStage.MyStage = 0
                BlankStage.OCR = 1
                BlankStage.SoilIndex = 1

                ' This depends on the new StoneColumn's Zone and Zone.StageProperties already
                ' existing. Calling Add on a property that is Nothing would raise an error at this
                ' point.
                NewStoneCol.Zone.StageProperties.Add(BlankStage)


                StoneColumnSections.Add(NewStoneCol)

            End If


        End Sub

        ''' <summary>
        ''' Writes one element, named by GENNAME (default "Project3D"), with an ID attribute. Inside
        ''' it come the stone column, geotextile, load import, pile fin, Su profile, steel-database
        ''' and map sections. The child element names must match the cases in ReadToXML, or the data
        ''' will not be read back.
        ''' </summary>
        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "Project3D")


            ' Opens the wrapper element that WriteEndElement closes at the end. Every child
            ' written in between becomes a child of it, and ReadToXML is given those children as
            ' its node list.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)


            ' The list helpers each get the writer plus an item tag and a container tag. The
            ' container names ("StoneColumnSections", "GeoTextiles") are the LocalName values that
            ' ReadToXML tests for.
            StoneColumnCalculator.StoneColumn.WriteXMLlist(w, StoneColumnSections, "List", "StoneColumnSections")
            ReinforcementLists.GeoTextile.WriteXMLlist(w, GeoTextiles, "List", "GeoTextiles")
            ' This helper takes its arguments in a different order from the two calls above: the
            ' item tag "List" comes before the list and the container name comes last.
            MOD_ExternalLoadImporter.ExternalLoadImporter.WriteXMLlist(w, "List", LoadImports, "LoadImports")

            ' Pile fin configurations use "Fins" as their item tag and "PileFinConfigs" as the
            ' container name that ReadToXML looks for.
            MOD_PileFins.PileFinConfiguration.WriteListXML(w, PileFinConfigs, "Fins", "PileFinConfigs")

            ' Su profiles are written with the container name only, under "SuProfiles".
            ProfileStore.Profile.WriteXMLlist(w, SuProfiles, "SuProfiles")


            ' Saves the ReadCanadianSteelMemberDatabase setting held by UnitConversions, not by
            ' this object, as a simple text element. Reading a project back therefore changes that
            ' setting for all code that uses UnitConversions.
            w.WriteElementString("ReadCanadianSteelMemberDatabase", UnitConversions.ReadCanadianSteelMemberDatabase)

            ' When MapRef is Nothing, no "MapRef" element is written, and ReadToXML then leaves
            ' the newly created empty MapData in place.
            If Not MapRef Is Nothing Then
                MapRef.WriteToXML(w, "MapRef")

            End If


            ' Closes the GENNAME element opened at the start, so the XmlWriter's element nesting
            ' is balanced when the method returns.
            w.WriteEndElement()


        End Sub

        ''' <summary>
        ''' Takes the child nodes of an element written by WriteToXML. It first replaces the stone
        ''' column, geotextile, load import, pile fin and Su profile lists and MapRef with new empty
        ''' objects, then reads each child by LocalName, and finally makes sure at least one stone
        ''' column section exists.
        ''' </summary>
        Sub ReadToXML(ByRef wn As Xml.XmlNodeList)

            ' These members are replaced before reading, so data from a previously loaded project
            ' cannot mix with the file's data. A section missing from the file leaves its list
            ' empty instead of keeping the old values.
            StoneColumnSections = New List(Of StoneColumnCalculator.StoneColumn)
            GeoTextiles = New List(Of ReinforcementLists.GeoTextile)
            LoadImports = New List(Of MOD_ExternalLoadImporter.ExternalLoadImporter)
            PileFinConfigs = New List(Of MOD_PileFins.PileFinConfiguration)

            SuProfiles = New List(Of ProfileStore.Profile)
            MapRef = New MapDataHelpers.MapData


            ' The order of the children does not matter, because each element is matched by name.
            ' If a name appears twice, its list helper is called twice on the same list.
            For Each childNode As Xml.XmlNode In wn

                ' Names not listed here are skipped without any error, so extra elements in the
                ' file are ignored.
                Select Case childNode.LocalName


                    Case "StoneColumnSections"
                        StoneColumnCalculator.StoneColumn.ReadXMLlist(childNode.ChildNodes, StoneColumnSections)

                    Case "GeoTextiles"
                        ReinforcementLists.GeoTextile.ReadXMLlist(childNode.ChildNodes, GeoTextiles)

                    Case "LoadImports"
                        MOD_ExternalLoadImporter.ExternalLoadImporter.ReadXMLlist(childNode.ChildNodes, LoadImports)


                    Case "PileFinConfigs"
                        MOD_PileFins.PileFinConfiguration.ReadListXML(childNode.ChildNodes, PileFinConfigs)

                    Case "SuProfiles"
                        ProfileStore.Profile.ReadXMLlist(childNode.ChildNodes, SuProfiles)


                    ' MapRef was just set to a new MapData above, so this reads into an empty
                    ' object and never into map data from before.
                    Case "MapRef"
                        MapRef.ReadXML(childNode)

                    ' Sets a value on UnitConversions rather than on this object, so the setting
                    ' from the most recently read file applies to everything that uses
                    ' UnitConversions.
                    Case "ReadCanadianSteelMemberDatabase"
                        UnitConversions.ReadCanadianSteelMemberDatabase = childNode.InnerText

                End Select


            Next



            ' Runs after all children are read, so a file with at least one stone column keeps
            ' exactly its own sections. A file with none, or with no "StoneColumnSections"
            ' element, gets the single default section.
            If (StoneColumnSections.Count = 0) Then

                Me.SetDefaultStoneColSections()

            End If




        End Sub

        ''' <summary>
        ''' Integer numbers for countries, from 0 (not defined) to 249. The other parts of each name
        ''' are ISO 3166-1 alpha-3 codes, but the numbers are this code's own order, with USA at 1
        ''' and ALA last, not the ISO numeric codes. CountryCode, CountryDescription and
        ''' GetCountryConstant all use this same numbering.
        ''' </summary>
        Public Const CountryCode_NotDefined As Integer = 0
        Public Const CountryCode_USA As Integer = 1
        Public Const CountryCode_AFG As Integer = 2
        Public Const CountryCode_ALB As Integer = 3
        Public Const CountryCode_DZA As Integer = 4
        Public Const CountryCode_ASM As Integer = 5
        Public Const CountryCode_AND As Integer = 6
        Public Const CountryCode_AGO As Integer = 7
        Public Const CountryCode_AIA As Integer = 8
        Public Const CountryCode_ATA As Integer = 9
        Public Const CountryCode_ATG As Integer = 10
        Public Const CountryCode_ARG As Integer = 11
        Public Const CountryCode_ARM As Integer = 12
        Public Const CountryCode_ABW As Integer = 13
        Public Const CountryCode_AUS As Integer = 14
        Public Const CountryCode_AUT As Integer = 15
        Public Const CountryCode_AZE As Integer = 16
        Public Const CountryCode_BHS As Integer = 17
        Public Const CountryCode_BHR As Integer = 18
        Public Const CountryCode_BGD As Integer = 19
        Public Const CountryCode_BRB As Integer = 20
        Public Const CountryCode_BLR As Integer = 21
        Public Const CountryCode_BEL As Integer = 22
        Public Const CountryCode_BLZ As Integer = 23
        Public Const CountryCode_BEN As Integer = 24
        Public Const CountryCode_BMU As Integer = 25
        Public Const CountryCode_BTN As Integer = 26
        Public Const CountryCode_BOL As Integer = 27
        Public Const CountryCode_BES As Integer = 28
        Public Const CountryCode_BIH As Integer = 29
        Public Const CountryCode_BWA As Integer = 30
        Public Const CountryCode_BVT As Integer = 31
        Public Const CountryCode_BRA As Integer = 32
        Public Const CountryCode_IOT As Integer = 33
        Public Const CountryCode_BRN As Integer = 34
        Public Const CountryCode_BGR As Integer = 35
        Public Const CountryCode_BFA As Integer = 36
        Public Const CountryCode_BDI As Integer = 37
        Public Const CountryCode_KHM As Integer = 38
        Public Const CountryCode_CMR As Integer = 39
        Public Const CountryCode_CAN As Integer = 40
        Public Const CountryCode_CPV As Integer = 41
        Public Const CountryCode_CYM As Integer = 42
        Public Const CountryCode_CAF As Integer = 43
        Public Const CountryCode_TCD As Integer = 44
        Public Const CountryCode_CHL As Integer = 45
        Public Const CountryCode_CHN As Integer = 46
        Public Const CountryCode_CXR As Integer = 47
        Public Const CountryCode_CCK As Integer = 48
        Public Const CountryCode_COL As Integer = 49
        Public Const CountryCode_COM As Integer = 50
        Public Const CountryCode_COG As Integer = 51
        Public Const CountryCode_COD As Integer = 52
        Public Const CountryCode_COK As Integer = 53
        Public Const CountryCode_CRI As Integer = 54
        Public Const CountryCode_HRV As Integer = 55
        Public Const CountryCode_CUB As Integer = 56
        Public Const CountryCode_CUW As Integer = 57
        Public Const CountryCode_CYP As Integer = 58
        Public Const CountryCode_CZE As Integer = 59
        Public Const CountryCode_CIV As Integer = 60
        Public Const CountryCode_DNK As Integer = 61
        Public Const CountryCode_DJI As Integer = 62
        Public Const CountryCode_DMA As Integer = 63
        Public Const CountryCode_DOM As Integer = 64
        Public Const CountryCode_ECU As Integer = 65
        Public Const CountryCode_EGY As Integer = 66
        Public Const CountryCode_SLV As Integer = 67
        Public Const CountryCode_GNQ As Integer = 68
        Public Const CountryCode_ERI As Integer = 69
        Public Const CountryCode_EST As Integer = 70
        Public Const CountryCode_ETH As Integer = 71
        Public Const CountryCode_FLK As Integer = 72
        Public Const CountryCode_FRO As Integer = 73
        Public Const CountryCode_FJI As Integer = 74
        Public Const CountryCode_FIN As Integer = 75
        Public Const CountryCode_FRA As Integer = 76
        Public Const CountryCode_GUF As Integer = 77
        Public Const CountryCode_PYF As Integer = 78
        Public Const CountryCode_ATF As Integer = 79
        Public Const CountryCode_GAB As Integer = 80
        Public Const CountryCode_GMB As Integer = 81
        Public Const CountryCode_GEO As Integer = 82
        Public Const CountryCode_DEU As Integer = 83
        Public Const CountryCode_GHA As Integer = 84
        Public Const CountryCode_GIB As Integer = 85
        Public Const CountryCode_GRC As Integer = 86
        Public Const CountryCode_GRL As Integer = 87
        Public Const CountryCode_GRD As Integer = 88
        Public Const CountryCode_GLP As Integer = 89
        Public Const CountryCode_GUM As Integer = 90
        Public Const CountryCode_GTM As Integer = 91
        Public Const CountryCode_GGY As Integer = 92
        Public Const CountryCode_GIN As Integer = 93
        Public Const CountryCode_GNB As Integer = 94
        Public Const CountryCode_GUY As Integer = 95
        Public Const CountryCode_HTI As Integer = 96
        Public Const CountryCode_HMD As Integer = 97
        Public Const CountryCode_VAT As Integer = 98
        Public Const CountryCode_HND As Integer = 99
        Public Const CountryCode_HKG As Integer = 100
        Public Const CountryCode_HUN As Integer = 101
        Public Const CountryCode_ISL As Integer = 102
        Public Const CountryCode_IND As Integer = 103
        Public Const CountryCode_IDN As Integer = 104
        Public Const CountryCode_IRN As Integer = 105
        Public Const CountryCode_IRQ As Integer = 106
        Public Const CountryCode_IRL As Integer = 107
        Public Const CountryCode_IMN As Integer = 108
        Public Const CountryCode_ISR As Integer = 109
        Public Const CountryCode_ITA As Integer = 110
        Public Const CountryCode_JAM As Integer = 111
        Public Const CountryCode_JPN As Integer = 112
        Public Const CountryCode_JEY As Integer = 113
        Public Const CountryCode_JOR As Integer = 114
        Public Const CountryCode_KAZ As Integer = 115
        Public Const CountryCode_KEN As Integer = 116
        Public Const CountryCode_KIR As Integer = 117
        Public Const CountryCode_PRK As Integer = 118
        Public Const CountryCode_KOR As Integer = 119
        Public Const CountryCode_KWT As Integer = 120
        Public Const CountryCode_KGZ As Integer = 121
        Public Const CountryCode_LAO As Integer = 122
        Public Const CountryCode_LVA As Integer = 123
        Public Const CountryCode_LBN As Integer = 124
        Public Const CountryCode_LSO As Integer = 125
        Public Const CountryCode_LBR As Integer = 126
        Public Const CountryCode_LBY As Integer = 127
        Public Const CountryCode_LIE As Integer = 128
        Public Const CountryCode_LTU As Integer = 129
        Public Const CountryCode_LUX As Integer = 130
        Public Const CountryCode_MAC As Integer = 131
        Public Const CountryCode_MKD As Integer = 132
        Public Const CountryCode_MDG As Integer = 133
        Public Const CountryCode_MWI As Integer = 134
        Public Const CountryCode_MYS As Integer = 135
        Public Const CountryCode_MDV As Integer = 136
        Public Const CountryCode_MLI As Integer = 137
        Public Const CountryCode_MLT As Integer = 138
        Public Const CountryCode_MHL As Integer = 139
        Public Const CountryCode_MTQ As Integer = 140
        Public Const CountryCode_MRT As Integer = 141
        Public Const CountryCode_MUS As Integer = 142
        Public Const CountryCode_MYT As Integer = 143
        Public Const CountryCode_MEX As Integer = 144
        Public Const CountryCode_FSM As Integer = 145
        Public Const CountryCode_MDA As Integer = 146
        Public Const CountryCode_MCO As Integer = 147
        Public Const CountryCode_MNG As Integer = 148
        Public Const CountryCode_MNE As Integer = 149
        Public Const CountryCode_MSR As Integer = 150
        Public Const CountryCode_MAR As Integer = 151
        Public Const CountryCode_MOZ As Integer = 152
        Public Const CountryCode_MMR As Integer = 153
        Public Const CountryCode_NAM As Integer = 154
        Public Const CountryCode_NRU As Integer = 155
        Public Const CountryCode_NPL As Integer = 156
        Public Const CountryCode_NLD As Integer = 157
        Public Const CountryCode_NCL As Integer = 158
        Public Const CountryCode_NZL As Integer = 159
        Public Const CountryCode_NIC As Integer = 160
        Public Const CountryCode_NER As Integer = 161
        Public Const CountryCode_NGA As Integer = 162
        Public Const CountryCode_NIU As Integer = 163
        Public Const CountryCode_NFK As Integer = 164
        Public Const CountryCode_MNP As Integer = 165
        Public Const CountryCode_NOR As Integer = 166
        Public Const CountryCode_OMN As Integer = 167
        Public Const CountryCode_PAK As Integer = 168
        Public Const CountryCode_PLW As Integer = 169
        Public Const CountryCode_PSE As Integer = 170
        Public Const CountryCode_PAN As Integer = 171
        Public Const CountryCode_PNG As Integer = 172
        Public Const CountryCode_PRY As Integer = 173
        Public Const CountryCode_PER As Integer = 174
        Public Const CountryCode_PHL As Integer = 175
        Public Const CountryCode_PCN As Integer = 176
        Public Const CountryCode_POL As Integer = 177
        Public Const CountryCode_PRT As Integer = 178
        Public Const CountryCode_PRI As Integer = 179
        Public Const CountryCode_QAT As Integer = 180
        Public Const CountryCode_ROU As Integer = 181
        Public Const CountryCode_RUS As Integer = 182
        Public Const CountryCode_RWA As Integer = 183
        Public Const CountryCode_REU As Integer = 184
        Public Const CountryCode_BLM As Integer = 185
        Public Const CountryCode_SHN As Integer = 186
        Public Const CountryCode_KNA As Integer = 187
        Public Const CountryCode_LCA As Integer = 188
        Public Const CountryCode_MAF As Integer = 189
        Public Const CountryCode_SPM As Integer = 190
        Public Const CountryCode_VCT As Integer = 191
        Public Const CountryCode_WSM As Integer = 192
        Public Const CountryCode_SMR As Integer = 193
        Public Const CountryCode_STP As Integer = 194
        Public Const CountryCode_SAU As Integer = 195
        Public Const CountryCode_SEN As Integer = 196
        Public Const CountryCode_SRB As Integer = 197
        Public Const CountryCode_SYC As Integer = 198
        Public Const CountryCode_SLE As Integer = 199
        Public Const CountryCode_SGP As Integer = 200
        Public Const CountryCode_SXM As Integer = 201
        Public Const CountryCode_SVK As Integer = 202
        Public Const CountryCode_SVN As Integer = 203
        Public Const CountryCode_SLB As Integer = 204
        Public Const CountryCode_SOM As Integer = 205
        Public Const CountryCode_ZAF As Integer = 206
        Public Const CountryCode_SGS As Integer = 207
        Public Const CountryCode_SSD As Integer = 208
        Public Const CountryCode_ESP As Integer = 209
        Public Const CountryCode_LKA As Integer = 210
        Public Const CountryCode_SDN As Integer = 211
        Public Const CountryCode_SUR As Integer = 212
        Public Const CountryCode_SJM As Integer = 213
        Public Const CountryCode_SWZ As Integer = 214
        Public Const CountryCode_SWE As Integer = 215
        Public Const CountryCode_CHE As Integer = 216
        Public Const CountryCode_SYR As Integer = 217
        Public Const CountryCode_TWN As Integer = 218
        Public Const CountryCode_TJK As Integer = 219
        Public Const CountryCode_TZA As Integer = 220
        Public Const CountryCode_THA As Integer = 221
        Public Const CountryCode_TLS As Integer = 222
        Public Const CountryCode_TGO As Integer = 223
        Public Const CountryCode_TKL As Integer = 224
        Public Const CountryCode_TON As Integer = 225
        Public Const CountryCode_TTO As Integer = 226
        Public Const CountryCode_TUN As Integer = 227
        Public Const CountryCode_TUR As Integer = 228
        Public Const CountryCode_TKM As Integer = 229
        Public Const CountryCode_TCA As Integer = 230
        Public Const CountryCode_TUV As Integer = 231
        Public Const CountryCode_UGA As Integer = 232
        Public Const CountryCode_UKR As Integer = 233
        Public Const CountryCode_ARE As Integer = 234
        Public Const CountryCode_GBR As Integer = 235
        Public Const CountryCode_UMI As Integer = 236
        Public Const CountryCode_URY As Integer = 237
        Public Const CountryCode_UZB As Integer = 238
        Public Const CountryCode_VUT As Integer = 239
        Public Const CountryCode_VEN As Integer = 240
        Public Const CountryCode_VNM As Integer = 241
        Public Const CountryCode_VGB As Integer = 242
        Public Const CountryCode_VIR As Integer = 243
        Public Const CountryCode_WLF As Integer = 244
        Public Const CountryCode_ESH As Integer = 245
        Public Const CountryCode_YEM As Integer = 246
        Public Const CountryCode_ZMB As Integer = 247
        Public Const CountryCode_ZWE As Integer = 248
        Public Const CountryCode_ALA As Integer = 249

        ''' <summary>
        ''' Turns a country number into the three-letter text matching the suffix of its constant.
        ''' For example, 40 gives "CAN" and 235 gives "GBR".
        ''' </summary>
        Public Shared Function CountryCode(ByVal codeValue As Integer) As String
            Select Case codeValue
                ' Number 0 gives "Not Defined". That text is not a case in GetCountryConstant, so
                ' passing it back gives -1, not 0. For every number from 1 to 249 the round trip
                ' returns the same number.
                Case 0 : Return "Not Defined"
                Case 1 : Return "USA"
                Case 2 : Return "AFG"
                Case 3 : Return "ALB"
                Case 4 : Return "DZA"
                Case 5 : Return "ASM"
                Case 6 : Return "AND"
                Case 7 : Return "AGO"
                Case 8 : Return "AIA"
                Case 9 : Return "ATA"
                Case 10 : Return "ATG"
                Case 11 : Return "ARG"
                Case 12 : Return "ARM"
                Case 13 : Return "ABW"
                Case 14 : Return "AUS"
                Case 15 : Return "AUT"
                Case 16 : Return "AZE"
                Case 17 : Return "BHS"
                Case 18 : Return "BHR"
                Case 19 : Return "BGD"
                Case 20 : Return "BRB"
                Case 21 : Return "BLR"
                Case 22 : Return "BEL"
                Case 23 : Return "BLZ"
                Case 24 : Return "BEN"
                Case 25 : Return "BMU"
                Case 26 : Return "BTN"
                Case 27 : Return "BOL"
                Case 28 : Return "BES"
                Case 29 : Return "BIH"
                Case 30 : Return "BWA"
                Case 31 : Return "BVT"
                Case 32 : Return "BRA"
                Case 33 : Return "IOT"
                Case 34 : Return "BRN"
                Case 35 : Return "BGR"
                Case 36 : Return "BFA"
                Case 37 : Return "BDI"
                Case 38 : Return "KHM"
                Case 39 : Return "CMR"
                Case 40 : Return "CAN"
                Case 41 : Return "CPV"
                Case 42 : Return "CYM"
                Case 43 : Return "CAF"
                Case 44 : Return "TCD"
                Case 45 : Return "CHL"
                Case 46 : Return "CHN"
                Case 47 : Return "CXR"
                Case 48 : Return "CCK"
                Case 49 : Return "COL"
                Case 50 : Return "COM"
                Case 51 : Return "COG"
                Case 52 : Return "COD"
                Case 53 : Return "COK"
                Case 54 : Return "CRI"
                Case 55 : Return "HRV"
                Case 56 : Return "CUB"
                Case 57 : Return "CUW"
                Case 58 : Return "CYP"
                Case 59 : Return "CZE"
                Case 60 : Return "CIV"
                Case 61 : Return "DNK"
                Case 62 : Return "DJI"
                Case 63 : Return "DMA"
                Case 64 : Return "DOM"
                Case 65 : Return "ECU"
                Case 66 : Return "EGY"
                Case 67 : Return "SLV"
                Case 68 : Return "GNQ"
                Case 69 : Return "ERI"
                Case 70 : Return "EST"
                Case 71 : Return "ETH"
                Case 72 : Return "FLK"
                Case 73 : Return "FRO"
                Case 74 : Return "FJI"
                Case 75 : Return "FIN"
                Case 76 : Return "FRA"
                Case 77 : Return "GUF"
                Case 78 : Return "PYF"
                Case 79 : Return "ATF"
                Case 80 : Return "GAB"
                Case 81 : Return "GMB"
                Case 82 : Return "GEO"
                Case 83 : Return "DEU"
                Case 84 : Return "GHA"
                Case 85 : Return "GIB"
                Case 86 : Return "GRC"
                Case 87 : Return "GRL"
                Case 88 : Return "GRD"
                Case 89 : Return "GLP"
                Case 90 : Return "GUM"
                Case 91 : Return "GTM"
                Case 92 : Return "GGY"
                Case 93 : Return "GIN"
                Case 94 : Return "GNB"
                Case 95 : Return "GUY"
                Case 96 : Return "HTI"
                Case 97 : Return "HMD"
                Case 98 : Return "VAT"
                Case 99 : Return "HND"
                Case 100 : Return "HKG"
                Case 101 : Return "HUN"
                Case 102 : Return "ISL"
                Case 103 : Return "IND"
                Case 104 : Return "IDN"
                Case 105 : Return "IRN"
                Case 106 : Return "IRQ"
                Case 107 : Return "IRL"
                Case 108 : Return "IMN"
                Case 109 : Return "ISR"
                Case 110 : Return "ITA"
                Case 111 : Return "JAM"
                Case 112 : Return "JPN"
                Case 113 : Return "JEY"
                Case 114 : Return "JOR"
                Case 115 : Return "KAZ"
                Case 116 : Return "KEN"
                Case 117 : Return "KIR"
                Case 118 : Return "PRK"
                Case 119 : Return "KOR"
                Case 120 : Return "KWT"
                Case 121 : Return "KGZ"
                Case 122 : Return "LAO"
                Case 123 : Return "LVA"
                Case 124 : Return "LBN"
                Case 125 : Return "LSO"
                Case 126 : Return "LBR"
                Case 127 : Return "LBY"
                Case 128 : Return "LIE"
                Case 129 : Return "LTU"
                Case 130 : Return "LUX"
                Case 131 : Return "MAC"
                Case 132 : Return "MKD"
                Case 133 : Return "MDG"
                Case 134 : Return "MWI"
                Case 135 : Return "MYS"
                Case 136 : Return "MDV"
                Case 137 : Return "MLI"
                Case 138 : Return "MLT"
                Case 139 : Return "MHL"
                Case 140 : Return "MTQ"
                Case 141 : Return "MRT"
                Case 142 : Return "MUS"
                Case 143 : Return "MYT"
                Case 144 : Return "MEX"
                Case 145 : Return "FSM"
                Case 146 : Return "MDA"
                Case 147 : Return "MCO"
                Case 148 : Return "MNG"
                Case 149 : Return "MNE"
                Case 150 : Return "MSR"
                Case 151 : Return "MAR"
                Case 152 : Return "MOZ"
                Case 153 : Return "MMR"
                Case 154 : Return "NAM"
                Case 155 : Return "NRU"
                Case 156 : Return "NPL"
                Case 157 : Return "NLD"
                Case 158 : Return "NCL"
                Case 159 : Return "NZL"
                Case 160 : Return "NIC"
                Case 161 : Return "NER"
                Case 162 : Return "NGA"
                Case 163 : Return "NIU"
                Case 164 : Return "NFK"
                Case 165 : Return "MNP"
                Case 166 : Return "NOR"
                Case 167 : Return "OMN"
                Case 168 : Return "PAK"
                Case 169 : Return "PLW"
                Case 170 : Return "PSE"
                Case 171 : Return "PAN"
                Case 172 : Return "PNG"
                Case 173 : Return "PRY"
                Case 174 : Return "PER"
                Case 175 : Return "PHL"
                Case 176 : Return "PCN"
                Case 177 : Return "POL"
                Case 178 : Return "PRT"
                Case 179 : Return "PRI"
                Case 180 : Return "QAT"
                Case 181 : Return "ROU"
                Case 182 : Return "RUS"
                Case 183 : Return "RWA"
                Case 184 : Return "REU"
                Case 185 : Return "BLM"
                Case 186 : Return "SHN"
                Case 187 : Return "KNA"
                Case 188 : Return "LCA"
                Case 189 : Return "MAF"
                Case 190 : Return "SPM"
                Case 191 : Return "VCT"
                Case 192 : Return "WSM"
                Case 193 : Return "SMR"
                Case 194 : Return "STP"
                Case 195 : Return "SAU"
                Case 196 : Return "SEN"
                Case 197 : Return "SRB"
                Case 198 : Return "SYC"
                Case 199 : Return "SLE"
                Case 200 : Return "SGP"
                Case 201 : Return "SXM"
                Case 202 : Return "SVK"
                Case 203 : Return "SVN"
                Case 204 : Return "SLB"
                Case 205 : Return "SOM"
                Case 206 : Return "ZAF"
                Case 207 : Return "SGS"
                Case 208 : Return "SSD"
                Case 209 : Return "ESP"
                Case 210 : Return "LKA"
                Case 211 : Return "SDN"
                Case 212 : Return "SUR"
                Case 213 : Return "SJM"
                Case 214 : Return "SWZ"
                Case 215 : Return "SWE"
                Case 216 : Return "CHE"
                Case 217 : Return "SYR"
                Case 218 : Return "TWN"
                Case 219 : Return "TJK"
                Case 220 : Return "TZA"
                Case 221 : Return "THA"
                Case 222 : Return "TLS"
                Case 223 : Return "TGO"
                Case 224 : Return "TKL"
                Case 225 : Return "TON"
                Case 226 : Return "TTO"
                Case 227 : Return "TUN"
                Case 228 : Return "TUR"
                Case 229 : Return "TKM"
                Case 230 : Return "TCA"
                Case 231 : Return "TUV"
                Case 232 : Return "UGA"
                Case 233 : Return "UKR"
                Case 234 : Return "ARE"
                Case 235 : Return "GBR"
                Case 236 : Return "UMI"
                Case 237 : Return "URY"
                Case 238 : Return "UZB"
                Case 239 : Return "VUT"
                Case 240 : Return "VEN"
                Case 241 : Return "VNM"
                Case 242 : Return "VGB"
                Case 243 : Return "VIR"
                Case 244 : Return "WLF"
                Case 245 : Return "ESH"
                Case 246 : Return "YEM"
                Case 247 : Return "ZMB"
                Case 248 : Return "ZWE"
                Case 249 : Return "ALA"
                ' Negative numbers and anything above 249 give "Unknown", not an error. Passing
                ' "Unknown" to GetCountryConstant returns -1.
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Turns a country number into an English display name, using the same numbering as the
        ''' constants and CountryCode. For example, 83 gives "Germany" and 1 gives "United States".
        ''' </summary>
        Public Shared Function CountryDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "United States"
                Case 2 : Return "Afghanistan"
                Case 3 : Return "Albania"
                Case 4 : Return "Algeria"
                Case 5 : Return "American Samoa"
                Case 6 : Return "Andorra"
                Case 7 : Return "Angola"
                Case 8 : Return "Anguilla"
                Case 9 : Return "Antarctica"
                Case 10 : Return "Antigua and Barbuda"
                Case 11 : Return "Argentina"
                Case 12 : Return "Armenia"
                Case 13 : Return "Aruba"
                Case 14 : Return "Australia"
                Case 15 : Return "Austria"
                Case 16 : Return "Azerbaijan"
                Case 17 : Return "Bahamas"
                Case 18 : Return "Bahrain"
                Case 19 : Return "Bangladesh"
                Case 20 : Return "Barbados"
                Case 21 : Return "Belarus"
                Case 22 : Return "Belgium"
                Case 23 : Return "Belize"
                Case 24 : Return "Benin"
                Case 25 : Return "Bermuda"
                Case 26 : Return "Bhutan"
                Case 27 : Return "Bolivia"
                Case 28 : Return "Bonaire"
                Case 29 : Return "Bosnia and Herzegovina"
                Case 30 : Return "Botswana"
                Case 31 : Return "Bouvet Island"
                Case 32 : Return "Brazil"
                Case 33 : Return "British Indian Ocean Territory"
                Case 34 : Return "Brunei Darussalam"
                Case 35 : Return "Bulgaria"
                Case 36 : Return "Burkina Faso"
                Case 37 : Return "Burundi"
                Case 38 : Return "Cambodia"
                Case 39 : Return "Cameroon"
                Case 40 : Return "Canada"
                Case 41 : Return "Cape Verde"
                Case 42 : Return "Cayman Islands"
                Case 43 : Return "Central African Republic"
                Case 44 : Return "Chad"
                Case 45 : Return "Chile"
                Case 46 : Return "China"
                Case 47 : Return "Christmas Island"
                Case 48 : Return "Cocos (Keeling) Islands"
                Case 49 : Return "Colombia"
                Case 50 : Return "Comoros"
                Case 51 : Return "Congo"
                Case 52 : Return "Democratic Republic of the Congo"
                Case 53 : Return "Cook Islands"
                Case 54 : Return "Costa Rica"
                Case 55 : Return "Croatia"
                Case 56 : Return "Cuba"
                Case 57 : Return "Curaçao"
                Case 58 : Return "Cyprus"
                Case 59 : Return "Czech Republic"
                Case 60 : Return "Côte d'Ivoire"
                Case 61 : Return "Denmark"
                Case 62 : Return "Djibouti"
                Case 63 : Return "Dominica"
                Case 64 : Return "Dominican Republic"
                Case 65 : Return "Ecuador"
                Case 66 : Return "Egypt"
                Case 67 : Return "El Salvador"
                Case 68 : Return "Equatorial Guinea"
                Case 69 : Return "Eritrea"
                Case 70 : Return "Estonia"
                Case 71 : Return "Ethiopia"
                Case 72 : Return "Falkland Islands (Malvinas)"
                Case 73 : Return "Faroe Islands"
                Case 74 : Return "Fiji"
                Case 75 : Return "Finland"
                Case 76 : Return "France"
                Case 77 : Return "French Guiana"
                Case 78 : Return "French Polynesia"
                Case 79 : Return "French Southern Territories"
                Case 80 : Return "Gabon"
                Case 81 : Return "Gambia"
                Case 82 : Return "Georgia"
                Case 83 : Return "Germany"
                Case 84 : Return "Ghana"
                Case 85 : Return "Gibraltar"
                Case 86 : Return "Greece"
                Case 87 : Return "Greenland"
                Case 88 : Return "Grenada"
                Case 89 : Return "Guadeloupe"
                Case 90 : Return "Guam"
                Case 91 : Return "Guatemala"
                Case 92 : Return "Guernsey"
                Case 93 : Return "Guinea"
                Case 94 : Return "Guinea-Bissau"
                Case 95 : Return "Guyana"
                Case 96 : Return "Haiti"
                Case 97 : Return "Heard Island and McDonald Mcdonald Islands"
                Case 98 : Return "Holy See (Vatican City State)"
                Case 99 : Return "Honduras"
                Case 100 : Return "Hong Kong"
                Case 101 : Return "Hungary"
                Case 102 : Return "Iceland"
                Case 103 : Return "India"
                Case 104 : Return "Indonesia"
                Case 105 : Return "Iran, Islamic Republic of"
                Case 106 : Return "Iraq"
                Case 107 : Return "Ireland"
                Case 108 : Return "Isle of Man"
                Case 109 : Return "Israel"
                Case 110 : Return "Italy"
                Case 111 : Return "Jamaica"
                Case 112 : Return "Japan"
                Case 113 : Return "Jersey"
                Case 114 : Return "Jordan"
                Case 115 : Return "Kazakhstan"
                Case 116 : Return "Kenya"
                Case 117 : Return "Kiribati"
                Case 118 : Return "Korea, Democratic People's Republic of"
                Case 119 : Return "Korea, Republic of"
                Case 120 : Return "Kuwait"
                Case 121 : Return "Kyrgyzstan"
                Case 122 : Return "Lao People's Democratic Republic"
                Case 123 : Return "Latvia"
                Case 124 : Return "Lebanon"
                Case 125 : Return "Lesotho"
                Case 126 : Return "Liberia"
                Case 127 : Return "Libya"
                Case 128 : Return "Liechtenstein"
                Case 129 : Return "Lithuania"
                Case 130 : Return "Luxembourg"
                Case 131 : Return "Macao"
                Case 132 : Return "Macedonia, the Former Yugoslav Republic of"
                Case 133 : Return "Madagascar"
                Case 134 : Return "Malawi"
                Case 135 : Return "Malaysia"
                Case 136 : Return "Maldives"
                Case 137 : Return "Mali"
                Case 138 : Return "Malta"
                Case 139 : Return "Marshall Islands"
                Case 140 : Return "Martinique"
                Case 141 : Return "Mauritania"
                Case 142 : Return "Mauritius"
                Case 143 : Return "Mayotte"
                Case 144 : Return "Mexico"
                Case 145 : Return "Micronesia, Federated States of"
                Case 146 : Return "Moldova, Republic of"
                Case 147 : Return "Monaco"
                Case 148 : Return "Mongolia"
                Case 149 : Return "Montenegro"
                Case 150 : Return "Montserrat"
                Case 151 : Return "Morocco"
                Case 152 : Return "Mozambique"
                Case 153 : Return "Myanmar"
                Case 154 : Return "Namibia"
                Case 155 : Return "Nauru"
                Case 156 : Return "Nepal"
                Case 157 : Return "Netherlands"
                Case 158 : Return "New Caledonia"
                Case 159 : Return "New Zealand"
                Case 160 : Return "Nicaragua"
                Case 161 : Return "Niger"
                Case 162 : Return "Nigeria"
                Case 163 : Return "Niue"
                Case 164 : Return "Norfolk Island"
                Case 165 : Return "Northern Mariana Islands"
                Case 166 : Return "Norway"
                Case 167 : Return "Oman"
                Case 168 : Return "Pakistan"
                Case 169 : Return "Palau"
                Case 170 : Return "Palestine, State of"
                Case 171 : Return "Panama"
                Case 172 : Return "Papua New Guinea"
                Case 173 : Return "Paraguay"
                Case 174 : Return "Peru"
                Case 175 : Return "Philippines"
                Case 176 : Return "Pitcairn"
                Case 177 : Return "Poland"
                Case 178 : Return "Portugal"
                Case 179 : Return "Puerto Rico"
                Case 180 : Return "Qatar"
                Case 181 : Return "Romania"
                Case 182 : Return "Russian Federation"
                Case 183 : Return "Rwanda"
                Case 184 : Return "Reunion"
                Case 185 : Return "Saint Barthelemy"
                Case 186 : Return "Saint Helena"
                Case 187 : Return "Saint Kitts and Nevis"
                Case 188 : Return "Saint Lucia"
                Case 189 : Return "Saint Martin (French part)"
                Case 190 : Return "Saint Pierre and Miquelon"
                Case 191 : Return "Saint Vincent and the Grenadines"
                Case 192 : Return "Samoa"
                Case 193 : Return "San Marino"
                Case 194 : Return "Sao Tome and Principe"
                Case 195 : Return "Saudi Arabia"
                Case 196 : Return "Senegal"
                Case 197 : Return "Serbia"
                Case 198 : Return "Seychelles"
                Case 199 : Return "Sierra Leone"
                Case 200 : Return "Singapore"
                Case 201 : Return "Sint Maarten (Dutch part)"
                Case 202 : Return "Slovakia"
                Case 203 : Return "Slovenia"
                Case 204 : Return "Solomon Islands"
                Case 205 : Return "Somalia"
                Case 206 : Return "South Africa"
                Case 207 : Return "South Georgia and the South Sandwich Islands"
                Case 208 : Return "South Sudan"
                Case 209 : Return "Spain"
                Case 210 : Return "Sri Lanka"
                Case 211 : Return "Sudan"
                Case 212 : Return "Suriname"
                Case 213 : Return "Svalbard and Jan Mayen"
                Case 214 : Return "Swaziland"
                Case 215 : Return "Sweden"
                Case 216 : Return "Switzerland"
                Case 217 : Return "Syrian Arab Republic"
                Case 218 : Return "Taiwan, Province of China"
                Case 219 : Return "Tajikistan"
                Case 220 : Return "United Republic of Tanzania"
                Case 221 : Return "Thailand"
                Case 222 : Return "Timor-Leste"
                Case 223 : Return "Togo"
                Case 224 : Return "Tokelau"
                Case 225 : Return "Tonga"
                Case 226 : Return "Trinidad and Tobago"
                Case 227 : Return "Tunisia"
                Case 228 : Return "Turkey"
                Case 229 : Return "Turkmenistan"
                Case 230 : Return "Turks and Caicos Islands"
                Case 231 : Return "Tuvalu"
                Case 232 : Return "Uganda"
                Case 233 : Return "Ukraine"
                Case 234 : Return "United Arab Emirates"
                Case 235 : Return "United Kingdom"
                Case 236 : Return "United States Minor Outlying Islands"
                Case 237 : Return "Uruguay"
                Case 238 : Return "Uzbekistan"
                Case 239 : Return "Vanuatu"
                Case 240 : Return "Venezuela"
                Case 241 : Return "Viet Nam"
                Case 242 : Return "British Virgin Islands"
                Case 243 : Return "US Virgin Islands"
                Case 244 : Return "Wallis and Futuna"
                Case 245 : Return "Western Sahara"
                Case 246 : Return "Yemen"
                Case 247 : Return "Zambia"
                Case 248 : Return "Zimbabwe"
                Case 249 : Return "Aland Islands"
                ' As with CountryCode, anything outside 0 to 249 gives "Unknown", so the two
                ' functions always agree on which numbers are valid.
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' The reverse of CountryCode: turns a three-letter code into its constant. Spaces at
        ''' either end and letter case are ignored, blank text gives 0, and any text that is not a
        ''' code gives -1.
        ''' </summary>
        Public Shared Function GetCountryConstant(ByVal codeText As String) As Integer
            ' Because of Trim and ToUpper, " usa " and "Usa" both match "USA" and return 1. A
            ' codeText of Nothing causes a NullReferenceException on Trim before any case is
            ' tested.
            Select Case codeText.Trim().ToUpper()
                ' Text that is empty or only spaces becomes "" after Trim and maps to the
                ' not-defined value 0, not to -1.
                Case "" : Return CountryCode_NotDefined
                Case "USA" : Return CountryCode_USA
                Case "AFG" : Return CountryCode_AFG
                Case "ALB" : Return CountryCode_ALB
                Case "DZA" : Return CountryCode_DZA
                Case "ASM" : Return CountryCode_ASM
                Case "AND" : Return CountryCode_AND
                Case "AGO" : Return CountryCode_AGO
                Case "AIA" : Return CountryCode_AIA
                Case "ATA" : Return CountryCode_ATA
                Case "ATG" : Return CountryCode_ATG
                Case "ARG" : Return CountryCode_ARG
                Case "ARM" : Return CountryCode_ARM
                Case "ABW" : Return CountryCode_ABW
                Case "AUS" : Return CountryCode_AUS
                Case "AUT" : Return CountryCode_AUT
                Case "AZE" : Return CountryCode_AZE
                Case "BHS" : Return CountryCode_BHS
                Case "BHR" : Return CountryCode_BHR
                Case "BGD" : Return CountryCode_BGD
                Case "BRB" : Return CountryCode_BRB
                Case "BLR" : Return CountryCode_BLR
                Case "BEL" : Return CountryCode_BEL
                Case "BLZ" : Return CountryCode_BLZ
                Case "BEN" : Return CountryCode_BEN
                Case "BMU" : Return CountryCode_BMU
                Case "BTN" : Return CountryCode_BTN
                Case "BOL" : Return CountryCode_BOL
                Case "BES" : Return CountryCode_BES
                Case "BIH" : Return CountryCode_BIH
                Case "BWA" : Return CountryCode_BWA
                Case "BVT" : Return CountryCode_BVT
                Case "BRA" : Return CountryCode_BRA
                Case "IOT" : Return CountryCode_IOT
                Case "BRN" : Return CountryCode_BRN
                Case "BGR" : Return CountryCode_BGR
                Case "BFA" : Return CountryCode_BFA
                Case "BDI" : Return CountryCode_BDI
                Case "KHM" : Return CountryCode_KHM
                Case "CMR" : Return CountryCode_CMR
                Case "CAN" : Return CountryCode_CAN
                Case "CPV" : Return CountryCode_CPV
                Case "CYM" : Return CountryCode_CYM
                Case "CAF" : Return CountryCode_CAF
                Case "TCD" : Return CountryCode_TCD
                Case "CHL" : Return CountryCode_CHL
                Case "CHN" : Return CountryCode_CHN
                Case "CXR" : Return CountryCode_CXR
                Case "CCK" : Return CountryCode_CCK
                Case "COL" : Return CountryCode_COL
                Case "COM" : Return CountryCode_COM
                Case "COG" : Return CountryCode_COG
                Case "COD" : Return CountryCode_COD
                Case "COK" : Return CountryCode_COK
                Case "CRI" : Return CountryCode_CRI
                Case "HRV" : Return CountryCode_HRV
                Case "CUB" : Return CountryCode_CUB
                Case "CUW" : Return CountryCode_CUW
                Case "CYP" : Return CountryCode_CYP
                Case "CZE" : Return CountryCode_CZE
                Case "CIV" : Return CountryCode_CIV
                Case "DNK" : Return CountryCode_DNK
                Case "DJI" : Return CountryCode_DJI
                Case "DMA" : Return CountryCode_DMA
                Case "DOM" : Return CountryCode_DOM
                Case "ECU" : Return CountryCode_ECU
                Case "EGY" : Return CountryCode_EGY
                Case "SLV" : Return CountryCode_SLV
                Case "GNQ" : Return CountryCode_GNQ
                Case "ERI" : Return CountryCode_ERI
                Case "EST" : Return CountryCode_EST
                Case "ETH" : Return CountryCode_ETH
                Case "FLK" : Return CountryCode_FLK
                Case "FRO" : Return CountryCode_FRO
                Case "FJI" : Return CountryCode_FJI
                Case "FIN" : Return CountryCode_FIN
                Case "FRA" : Return CountryCode_FRA
                Case "GUF" : Return CountryCode_GUF
                Case "PYF" : Return CountryCode_PYF
                Case "ATF" : Return CountryCode_ATF
                Case "GAB" : Return CountryCode_GAB
                Case "GMB" : Return CountryCode_GMB
                Case "GEO" : Return CountryCode_GEO
                Case "DEU" : Return CountryCode_DEU
                Case "GHA" : Return CountryCode_GHA
                Case "GIB" : Return CountryCode_GIB
                Case "GRC" : Return CountryCode_GRC
                Case "GRL" : Return CountryCode_GRL
                Case "GRD" : Return CountryCode_GRD
                Case "GLP" : Return CountryCode_GLP
                Case "GUM" : Return CountryCode_GUM
                Case "GTM" : Return CountryCode_GTM
                Case "GGY" : Return CountryCode_GGY
                Case "GIN" : Return CountryCode_GIN
                Case "GNB" : Return CountryCode_GNB
                Case "GUY" : Return CountryCode_GUY
                Case "HTI" : Return CountryCode_HTI
                Case "HMD" : Return CountryCode_HMD
                Case "VAT" : Return CountryCode_VAT
                Case "HND" : Return CountryCode_HND
                Case "HKG" : Return CountryCode_HKG
                Case "HUN" : Return CountryCode_HUN
                Case "ISL" : Return CountryCode_ISL
                Case "IND" : Return CountryCode_IND
                Case "IDN" : Return CountryCode_IDN
                Case "IRN" : Return CountryCode_IRN
                Case "IRQ" : Return CountryCode_IRQ
                Case "IRL" : Return CountryCode_IRL
                Case "IMN" : Return CountryCode_IMN
                Case "ISR" : Return CountryCode_ISR
                Case "ITA" : Return CountryCode_ITA
                Case "JAM" : Return CountryCode_JAM
                Case "JPN" : Return CountryCode_JPN
                Case "JEY" : Return CountryCode_JEY
                Case "JOR" : Return CountryCode_JOR
                Case "KAZ" : Return CountryCode_KAZ
                Case "KEN" : Return CountryCode_KEN
                Case "KIR" : Return CountryCode_KIR
                Case "PRK" : Return CountryCode_PRK
                Case "KOR" : Return CountryCode_KOR
                Case "KWT" : Return CountryCode_KWT
                Case "KGZ" : Return CountryCode_KGZ
                Case "LAO" : Return CountryCode_LAO
                Case "LVA" : Return CountryCode_LVA
                Case "LBN" : Return CountryCode_LBN
                Case "LSO" : Return CountryCode_LSO
                Case "LBR" : Return CountryCode_LBR
                Case "LBY" : Return CountryCode_LBY
                Case "LIE" : Return CountryCode_LIE
                Case "LTU" : Return CountryCode_LTU
                Case "LUX" : Return CountryCode_LUX
                Case "MAC" : Return CountryCode_MAC
                Case "MKD" : Return CountryCode_MKD
                Case "MDG" : Return CountryCode_MDG
                Case "MWI" : Return CountryCode_MWI
                Case "MYS" : Return CountryCode_MYS
                Case "MDV" : Return CountryCode_MDV
                Case "MLI" : Return CountryCode_MLI
                Case "MLT" : Return CountryCode_MLT
                Case "MHL" : Return CountryCode_MHL
                Case "MTQ" : Return CountryCode_MTQ
                Case "MRT" : Return CountryCode_MRT
                Case "MUS" : Return CountryCode_MUS
                Case "MYT" : Return CountryCode_MYT
                Case "MEX" : Return CountryCode_MEX
                Case "FSM" : Return CountryCode_FSM
                Case "MDA" : Return CountryCode_MDA
                Case "MCO" : Return CountryCode_MCO
                Case "MNG" : Return CountryCode_MNG
                Case "MNE" : Return CountryCode_MNE
                Case "MSR" : Return CountryCode_MSR
                Case "MAR" : Return CountryCode_MAR
                Case "MOZ" : Return CountryCode_MOZ
                Case "MMR" : Return CountryCode_MMR
                Case "NAM" : Return CountryCode_NAM
                Case "NRU" : Return CountryCode_NRU
                Case "NPL" : Return CountryCode_NPL
                Case "NLD" : Return CountryCode_NLD
                Case "NCL" : Return CountryCode_NCL
                Case "NZL" : Return CountryCode_NZL
                Case "NIC" : Return CountryCode_NIC
                Case "NER" : Return CountryCode_NER
                Case "NGA" : Return CountryCode_NGA
                Case "NIU" : Return CountryCode_NIU
                Case "NFK" : Return CountryCode_NFK
                Case "MNP" : Return CountryCode_MNP
                Case "NOR" : Return CountryCode_NOR
                Case "OMN" : Return CountryCode_OMN
                Case "PAK" : Return CountryCode_PAK
                Case "PLW" : Return CountryCode_PLW
                Case "PSE" : Return CountryCode_PSE
                Case "PAN" : Return CountryCode_PAN
                Case "PNG" : Return CountryCode_PNG
                Case "PRY" : Return CountryCode_PRY
                Case "PER" : Return CountryCode_PER
                Case "PHL" : Return CountryCode_PHL
                Case "PCN" : Return CountryCode_PCN
                Case "POL" : Return CountryCode_POL
                Case "PRT" : Return CountryCode_PRT
                Case "PRI" : Return CountryCode_PRI
                Case "QAT" : Return CountryCode_QAT
                Case "ROU" : Return CountryCode_ROU
                Case "RUS" : Return CountryCode_RUS
                Case "RWA" : Return CountryCode_RWA
                Case "REU" : Return CountryCode_REU
                Case "BLM" : Return CountryCode_BLM
                Case "SHN" : Return CountryCode_SHN
                Case "KNA" : Return CountryCode_KNA
                Case "LCA" : Return CountryCode_LCA
                Case "MAF" : Return CountryCode_MAF
                Case "SPM" : Return CountryCode_SPM
                Case "VCT" : Return CountryCode_VCT
                Case "WSM" : Return CountryCode_WSM
                Case "SMR" : Return CountryCode_SMR
                Case "STP" : Return CountryCode_STP
                Case "SAU" : Return CountryCode_SAU
                Case "SEN" : Return CountryCode_SEN
                Case "SRB" : Return CountryCode_SRB
                Case "SYC" : Return CountryCode_SYC
                Case "SLE" : Return CountryCode_SLE
                Case "SGP" : Return CountryCode_SGP
                Case "SXM" : Return CountryCode_SXM
                Case "SVK" : Return CountryCode_SVK
                Case "SVN" : Return CountryCode_SVN
                Case "SLB" : Return CountryCode_SLB
                Case "SOM" : Return CountryCode_SOM
                Case "ZAF" : Return CountryCode_ZAF
                Case "SGS" : Return CountryCode_SGS
                Case "SSD" : Return CountryCode_SSD
                Case "ESP" : Return CountryCode_ESP
                Case "LKA" : Return CountryCode_LKA
                Case "SDN" : Return CountryCode_SDN
                Case "SUR" : Return CountryCode_SUR
                Case "SJM" : Return CountryCode_SJM
                Case "SWZ" : Return CountryCode_SWZ
                Case "SWE" : Return CountryCode_SWE
                Case "CHE" : Return CountryCode_CHE
                Case "SYR" : Return CountryCode_SYR
                Case "TWN" : Return CountryCode_TWN
                Case "TJK" : Return CountryCode_TJK
                Case "TZA" : Return CountryCode_TZA
                Case "THA" : Return CountryCode_THA
                Case "TLS" : Return CountryCode_TLS
                Case "TGO" : Return CountryCode_TGO
                Case "TKL" : Return CountryCode_TKL
                Case "TON" : Return CountryCode_TON
                Case "TTO" : Return CountryCode_TTO
                Case "TUN" : Return CountryCode_TUN
                Case "TUR" : Return CountryCode_TUR
                Case "TKM" : Return CountryCode_TKM
                Case "TCA" : Return CountryCode_TCA
                Case "TUV" : Return CountryCode_TUV
                Case "UGA" : Return CountryCode_UGA
                Case "UKR" : Return CountryCode_UKR
                Case "ARE" : Return CountryCode_ARE
                Case "GBR" : Return CountryCode_GBR
                Case "UMI" : Return CountryCode_UMI
                Case "URY" : Return CountryCode_URY
                Case "UZB" : Return CountryCode_UZB
                Case "VUT" : Return CountryCode_VUT
                Case "VEN" : Return CountryCode_VEN
                Case "VNM" : Return CountryCode_VNM
                Case "VGB" : Return CountryCode_VGB
                Case "VIR" : Return CountryCode_VIR
                Case "WLF" : Return CountryCode_WLF
                Case "ESH" : Return CountryCode_ESH
                Case "YEM" : Return CountryCode_YEM
                Case "ZMB" : Return CountryCode_ZMB
                Case "ZWE" : Return CountryCode_ZWE
                Case "ALA" : Return CountryCode_ALA
                ' -1 is outside the 0 to 249 range, so CountryCode and CountryDescription turn it
                ' into "Unknown".
                Case Else : Return -1
            End Select
        End Function

        ''' <summary>
        ''' Returns a new list of design section names in array order, so the position of a name in
        ''' the list is the section's index in DesignSections.
        ''' </summary>
        Function ReturnListOfDesignSectionNames() As List(Of String)

            Dim MyList As New List(Of String)

            ' If DesignSections is Nothing, For Each raises a NullReferenceException. An empty
            ' array gives an empty list.
            For Each DES In Me.DesignSections

                MyList.Add(DES.Name)

            Next


            Return MyList

        End Function


        ''' <summary>
        ''' Returns True when at least one design section points to an existing CPT log and has a
        ''' stage whose HelicalSettings.CPT_fsSideMethod is above zero. The search stops at the
        ''' first match.
        ''' </summary>
        Public Function HasCPTanalysis() As Boolean

            ' With no CPT logs, no design section can refer to one, so the method returns False
            ' without looking at DesignSections.
            If (CPTlogs Is Nothing) Then Return False

            If (CPTlogs.Count = 0) Then Return False

            ' The highest valid zero-based index into CPTlogs. For example, 3 logs give 2, so only
            ' CPTindex values 0, 1 and 2 are accepted.
            Dim CPTlogsCount As Integer = CPTlogs.Count - 1

            For Each DES In Me.DesignSections

                ' A section whose CPTindex is out of range is skipped even if its stages select a
                ' CPT method. For example, CPTindex -1, or 3 with three logs, is never counted.
                If (DES.CPTindex >= 0) And (DES.CPTindex <= CPTlogsCount) Then


                    For Each Stage In DES.Stages

                        ' Any positive method value counts, and zero or below means no CPT-based
                        ' method for that stage. The first stage that qualifies ends the whole
                        ' search with True.
                        If (Stage.HelicalSettings.CPT_fsSideMethod > 0) Then Return True

                    Next


                End If


            Next


            Return False


        End Function

        ''' <summary>
        ''' Works the same way as HasCPTanalysis, but for SPT: a design section must point to an
        ''' existing SPT record through SPTindex and have a stage whose
        ''' HelicalSettings.SoilFrictionFromSPT is above zero.
        ''' </summary>
        Public Function HasSPTanalysis() As Boolean

            If (SPT_Records Is Nothing) Then Return False

            If (SPT_Records.Count = 0) Then Return False

            Dim SPT_RecordsCount As Integer = SPT_Records.Count - 1

            For Each DES In Me.DesignSections

                ' SPTindex must be from 0 to SPT_Records.Count - 1. For example, with 2 records
                ' only 0 and 1 pass, and sections outside that range are ignored.
                If (DES.SPTindex >= 0) And (DES.SPTindex <= SPT_RecordsCount) Then


                    For Each Stage In DES.Stages

                        ' Returns on the first stage with a positive SoilFrictionFromSPT. Zero or
                        ' a negative value means that stage does not use SPT friction.
                        If (Stage.HelicalSettings.SoilFrictionFromSPT > 0) Then Return True

                    Next


                End If


            Next


            Return False


        End Function

        ''' <summary>
        ''' Imports every CPT log without asking the user. It first processes each sounding's
        ''' properties with the project's general info and the water value, then builds borings and
        ''' soils. One log goes through ExportSingleCPTlog, and two or more are merged through
        ''' ExportAllCPTlistToBoringsAndSoils.
        ''' </summary>
        Public Sub ImportCPTautomaticIntoProject(ByRef nDES As Integer)

            If (CPTlogs Is Nothing) Then Exit Sub

            If (CPTlogs.Count = 0) Then Exit Sub

            ' Reads the water value from design section 0 whichever section nDES names.
            ' DesignSections must therefore hold at least one element, or this line raises an
            ' error before any log is processed.
            Dim myWater As Double = DesignSections(0).Water.g

            For Each cpt In CPTlogs

                ' Each sounding is processed inside its own Try, so an error in one log does not
                ' stop the others. The failed log is still passed on to the export calls below in
                ' whatever state it was left.
                Try
                    cpt.ProcessProperties(GeneralInfo, myWater)

                Catch ex As Exception

                End Try


            Next

            ' Exactly one log goes through the single-log export. More than one always goes
            ' through the merged branch, because MergeAll is passed as True.
            If (CPTlogs.Count = 1) Then
                Dim elRef As Double = 0

                ' The arguments are, in order: range 50, MinusStdDevVal 0, no prompts, MergeAll
                ' True, no minus-standard-deviation soils, rounded values, ResetSoils True,
                ' elevation reference on with EL_Ref 0, and CreateNewBoring False. With no prompt
                ' able to switch the last one to True, the current design section's boring is
                ' overwritten rather than a new one being added.
                ExportSingleCPTlog(CPTlogs(0), 50, 0, False, True, False, True, True, True, elRef, False)
            Else
                ' Arguments after the CPT list are: range 50, MinusStdDevVal 1, MergeAll True, no
                ' minus-standard-deviation soils, and rounded values. The merged profiler
                ' therefore builds one soil stratigraphy from every sounding instead of one boring
                ' per sounding.
                ExportAllCPTlistToBoringsAndSoils(nDES, CPTlogs, 50, 1, True, False, True)
            End If


        End Sub


        ''' <summary>
        ''' Builds borings and soils from a list of CPT soundings. When MergeAll is False, each
        ''' sounding creates a new boring, each one copied from the previous result. When MergeAll
        ''' is True, one profiler call receives every sounding together with the whole Soils,
        ''' Borings and DesignSections data.
        ''' </summary>
        Public Sub ExportAllCPTlistToBoringsAndSoils(ByRef nDES As Integer, ByRef MyCPT As List(Of CptAnalysis.CptSounding),
                                                         Optional ByRef RangePercent As Double = 50.0,
                                                         Optional ByVal MinusStdDevVal As Double = 1.0,
                                                         Optional ByVal MergeAll As Boolean = False,
                                                         Optional ByVal UseSoilsMinusStandardDev As Boolean = False,
                                                         Optional UseRoundedVals As Boolean = True)

            ' Choosing minus-standard-deviation soils forces rounded values on as well, whatever
            ' the caller passed for UseRoundedVals.
            If (UseSoilsMinusStandardDev = True) Then UseRoundedVals = True
            ' Starting boring for the per-sounding branch. Design section nDES must exist, and its
            ' BoringIndex must be a valid index into Borings, before the first copy below.
            Dim CurBoringIndex As Integer = DesignSections(nDES).BoringIndex 'current boring

            'MEGA MERGE: ALL CPT QUALITY VALUES WILL BE MERGED INTO ONE 
            'THIS DOESN'T WORK WELL FOR EMBANKMENT PROBLEMS

            Dim myWater As Double = DesignSections(0).Water.g

            ' MergeAll False: one new boring per sounding, each added at the end of Borings, so N
            ' soundings add N borings.
            If (MergeAll = False) Then 'EVERY CPT WILL CREATE A UNIQUE PROFILE

                For Each CPT In MyCPT

                    ' A new profiler is created for every sounding, so settings such as
                    ' RANGE_PERCENT never carry over from the previous sounding.
                    Dim newProfiler As New MOD_CPTprofiler.CPTprofiler


                    newProfiler.RANGE_PERCENT = RangePercent
                    Dim newB As BoringHelpers.Boring = New BoringHelpers.Boring(False)

                    ' In the first pass this is the design section's boring. After that,
                    ' CurBoringIndex points at the boring added in the previous pass, so each new
                    ' boring starts as a copy of the one before it, not of the original.
                    Dim OriginalB As BoringHelpers.Boring = Borings(CurBoringIndex)
                    OriginalB.CopyTo(newB, False, True)

                    ' The sounding's own CoordinateZ is used as the elevation reference, and the
                    ' soils are not reset. The profiler fills newB and may also change the shared
                    ' Soils list.
                    newProfiler.SetSoilTypesAndBoring(CPT.CoordinateZ, Soils, CPT, newB, _
                                                   myWater, Me.GeneralInfo, False, UseSoilsMinusStandardDev)

                    ' The boring is added before it is named, so Count already includes it when
                    ' the name is built on the next lines.
                    Borings.Add(newB)

                    CurBoringIndex = Borings.Count - 1
                    ' The name comes from the new Count, not from a separate counter. For example,
                    ' with 3 borings the added one becomes Borings(3) and is named "B-4". Any
                    ' boring already called "B-4" keeps its name, so two borings can end up with
                    ' the same name.
                    Borings(CurBoringIndex).Name = "B-" + CStr(Borings.Count)

                Next


            Else 'EVERY CPT WILL BE MERGED INTO ONE SOIL STRATIGRAPHY


                ' MergeAll True: one profiler call handles every sounding. The minimum CPT value
                ' 0.1 and the thickness scale 0.05 are fixed here and are not taken from this
                ' method's parameters.
                Dim newProfiler As New MOD_CPTprofiler.CPTprofiler
                Dim MinCPT As Double = 0.1
                Dim NewSoilProfileStDevScale As Double = 1 'if we increase the StDevScale, more smaller soils zones will be introduced
                Dim NewSoilProfileSoilThReDimScale As Double = 0.05

                ' The full Borings and DesignSections data and Project3D are handed to the
                ' profiler, so what it adds or changes in them is decided inside
                ' SetSoilsAndBoringsMultCPTS, not here.
                newProfiler.SetSoilsAndBoringsMultCPTS(MyCPT, Soils, Borings, MinCPT, NewSoilProfileStDevScale,
                                                           NewSoilProfileSoilThReDimScale, DesignSections, Project3D)

            End If


        End Sub


        ''' <summary>
        ''' Turns one CPT sounding into soils and a boring for the design section selected by
        ''' ModMain.nDesignSection. It can ask for confirmation, then either adds the result as a
        ''' new boring or overwrites the current boring. The whole body runs inside a Try with an
        ''' empty Catch, so any error ends the import without a message, and anything changed before
        ''' the error stays changed.
        ''' </summary>
        Public Sub ExportSingleCPTlog(ByRef MyCPT As CptAnalysis.CptSounding,
                                  Optional ByRef RangePercent As Double = 50.0,
                                  Optional ByVal MinusStdDevVal As Double = 1.0,
                                  Optional ByVal AskMessages As Boolean = True,
                                  Optional ByVal MergeAll As Boolean = False,
                                  Optional ByVal UseSoilsMinusStandardDev As Boolean = False,
                                  Optional ByVal UseRoundedVals As Boolean = True,
                                  Optional ByVal ResetSoils As Boolean = False,
                                  Optional ByVal ImportWithElevReference As Boolean = False,
                                  Optional ByVal EL_Ref As Double = 0.0,
                                  Optional ByVal CreateNewBoring As Boolean = True)

            ' The same string variable holds the first confirmation text and is later reused for
            ' the new-borehole question.
            Dim AskScriptCode As String
            Dim El_Ref2 As Double

            ' As in the list export, minus-standard-deviation soils force rounded values on.
            If (UseSoilsMinusStandardDev = True) Then UseRoundedVals = True

            Try


                Dim myCPTprocessor As New MOD_ImportCPT.ImportCPT

                ' Chr(13) and Chr(10) add a carriage return and line feed, so the question appears
                ' on its own line in the message box.
                AskScriptCode = (" This will import Soils and Borings into the model database." +
                Chr(13) + Chr(10) + "Do you want to continue?")


                ' Design section 0 must exist, or this line raises an error that the Catch below
                ' swallows, and nothing is imported.
                Dim myWater As Double = DesignSections(0).Water.g
                Dim AnswerYes As Boolean = False


                ' With AskMessages False the import always goes ahead. With True, only a Yes
                ' answer continues.
                If (AskMessages = True) Then

                    If (MsgBox(AskScriptCode, MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes) Then

                        AnswerYes = True

                    End If

                Else

                    AnswerYes = True

                End If


                ' Leaving here happens before anything is added or copied, so answering No leaves
                ' Soils and Borings as they were.
                If (AnswerYes = False) Then Exit Sub


                ' The elevation reference is EL_Ref only when ImportWithElevReference is True, and
                ' 0 otherwise. For example, EL_Ref 12.5 with the flag False still gives 0.
                If (ImportWithElevReference = True) Then
                    El_Ref2 = EL_Ref
                Else
                    El_Ref2 = 0
                End If

                'set the current borings
                Dim myProfiler As MOD_CPTprofiler.CPTprofiler = New MOD_CPTprofiler.CPTprofiler
                ' The design section is taken from ModMain.nDesignSection, not from a parameter,
                ' so this method always works on whichever section ModMain currently selects.
                Dim CurBoringIndex As Integer = DesignSections(ModMain.nDesignSection).BoringIndex 'current boring
                myProfiler.RANGE_PERCENT = RangePercent

                AskScriptCode = ("Would you like to add a new borehole for the imported properties? Otherwise, the current boring will be reset.")


                ' A working copy. The profiler fills it first, and only afterwards is it either
                ' added to Borings or copied over the current boring.
                Dim newB As BoringHelpers.Boring = New BoringHelpers.Boring(False)



                ' When the section's boring index is past the end of Borings, one default boring
                ' named "B1" is added first. This makes the index valid only when it equals the
                ' old Count, for example index 0 on an empty list. A larger index still raises an
                ' error on the next line, and the Try ends the import.
                If (CurBoringIndex > (Borings.Count - 1)) Then 'create a new boring and add it

                    Dim newBoring As New BoringHelpers.Boring(False)
                    newBoring.Name = "B1"
                    ' The default boring's layer at index 1 gets OCR 1 and Ko 0.5. This needs the
                    ' Boring constructor to have created that layer already.
                    newBoring.Layers(1).OCR = 1
                    newBoring.Layers(1).Ko = 0.5
                    Borings.Add(newBoring)

                End If
                Dim OriginalB As BoringHelpers.Boring = Borings(CurBoringIndex)

                ' Copies the current boring into the working copy, so the profiler starts from the
                ' existing boring's data rather than an empty one.
                OriginalB.CopyTo(newB, False, True)

                ' The profiler fills newB and may also change Soils, using ResetSoils and the
                ' elevation reference chosen above. This happens before the new-borehole question,
                ' so the soil changes take effect whatever the answer is.
                myProfiler.SetSoilTypesAndBoring(El_Ref2, Soils, MyCPT, newB, myWater, Me.GeneralInfo, ResetSoils, UseSoilsMinusStandardDev)
                ' Starts from the caller's choice. The prompt below can only switch it to True, so
                ' answering No keeps the caller's value. With the default CreateNewBoring True, a
                ' new boring is added even after a No.
                Dim CreatenewBoringB As Boolean = CreateNewBoring

                If (AskMessages = True) Then

                    If (MsgBox(AskScriptCode, MsgBoxStyle.YesNo, ModMain.MyProgName + ": Create new borehole?") = MsgBoxResult.Yes) Then

                        CreatenewBoringB = True

                    End If

                End If

                ' True: the working copy is added as a new boring, and the existing boring is left
                ' as it was. False: its contents are copied over the current boring, which keeps
                ' that boring's position in Borings.
                If (CreatenewBoringB = True) Then
                    Borings.Add(newB)
                    CurBoringIndex = Borings.Count - 1
                    ' Named from the new Count. For example, the fifth boring becomes "B-5", the
                    ' same naming used by ExportAllCPTlistToBoringsAndSoils.
                    Borings(CurBoringIndex).Name = "B-" + CStr(Borings.Count)
                Else
                    ' Copies in the opposite direction to the earlier CopyTo call, with the same
                    ' two flags, so the current boring takes on the profiled data without changing
                    ' its position in Borings.
                    newB.CopyTo(Borings(CurBoringIndex), False, True)
                End If


                ' The completion message appears only when prompts are on, so automatic imports
                ' such as ImportCPTautomaticIntoProject finish without showing anything.
                If (AskMessages = True) Then
                    MsgBox("Borings imported", MsgBoxStyle.OkOnly, ModMain.MyProgName + ": CPT interpretation complete")
                End If

            Catch ex As Exception

            End Try

        End Sub


    End Class
End Module
