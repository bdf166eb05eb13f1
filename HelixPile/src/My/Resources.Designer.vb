' The program's own resource strings (My.Resources): typed properties over the .resx files in My/,
' which the build embeds. Resources.resx holds the strings named My.Resources.X; Messages, DatabaseStringsDU,
' Language, Queries, Strings and Language_Resource_Manager are the program's other string tables.
' Where the files give no text, a display text is the resource's own name; where the code needs a
' value to work (an XML element it reads back, a separator, a key code, a file name, a SQL query), the
' .resx holds the plainest one that the code's use asks for. HelixPile.Resources, at the end, gives the
' same strings to the code that names them as Resources.X.
Namespace My.Resources

    ''' <summary>The strings of My/Resources.resx, read from the assembly.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property [Anchors]() As String
            Get
                Return ResourceManager.GetString("Anchors", Culture)
            End Get
        End Property

        Friend ReadOnly Property [And_1]() As String
            Get
                Return ResourceManager.GetString("And_1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Applying_variations_to_the_layer]() As String
            Get
                Return ResourceManager.GetString("Applying_variations_to_the_layer", Culture)
            End Get
        End Property

        Friend ReadOnly Property [AsReq]() As String
            Get
                Return ResourceManager.GetString("AsReq", Culture)
            End Get
        End Property

        Friend ReadOnly Property [attr_ID_number]() As String
            Get
                Return ResourceManager.GetString("attr_ID_number", Culture)
            End Get
        End Property

        Friend ReadOnly Property [aye_Lateral_Earth_Pressure_map_will_be_Linked_between_these_two_sections__Should_we_alter_the_Water_Level_on_dependent_Section_too_]() As String
            Get
                Return ResourceManager.GetString("aye_Lateral_Earth_Pressure_map_will_be_Linked_between_these_two_sections__Should_we_alter_the_Water_Level_on_dependent_Section_too_", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BasementWall_ELEM]() As String
            Get
                Return ResourceManager.GetString("BasementWall_ELEM", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Bloader]() As String
            Get
                Return ResourceManager.GetString("Bloader", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BoltShear]() As String
            Get
                Return ResourceManager.GetString("BoltShear", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BoltStressCheck]() As String
            Get
                Return ResourceManager.GetString("BoltStressCheck", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BoltTallow]() As String
            Get
                Return ResourceManager.GetString("BoltTallow", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BoltTension]() As String
            Get
                Return ResourceManager.GetString("BoltTension", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Borings]() As String
            Get
                Return ResourceManager.GetString("Borings", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BurstingJaja]() As String
            Get
                Return ResourceManager.GetString("BurstingJaja", Culture)
            End Get
        End Property

        Friend ReadOnly Property [BurstingResultsList]() As String
            Get
                Return ResourceManager.GetString("BurstingResultsList", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Common_Warning1]() As String
            Get
                Return ResourceManager.GetString("Common_Warning1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Common_Warning2]() As String
            Get
                Return ResourceManager.GetString("Common_Warning2", Culture)
            End Get
        End Property

        Friend ReadOnly Property [connectionBOT]() As String
            Get
                Return ResourceManager.GetString("connectionBOT", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ConnectionEnd]() As String
            Get
                Return ResourceManager.GetString("ConnectionEnd", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ConnectionStart]() As String
            Get
                Return ResourceManager.GetString("ConnectionStart", Culture)
            End Get
        End Property

        Friend ReadOnly Property [connectionTOP]() As String
            Get
                Return ResourceManager.GetString("connectionTOP", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Continue_question]() As String
            Get
                Return ResourceManager.GetString("Continue_question", Culture)
            End Get
        End Property

        Friend ReadOnly Property [critheelblock]() As String
            Get
                Return ResourceManager.GetString("critheelblock", Culture)
            End Get
        End Property

        Friend ReadOnly Property [critiuni]() As String
            Get
                Return ResourceManager.GetString("critiuni", Culture)
            End Get
        End Property

        Friend ReadOnly Property [dd14]() As String
            Get
                Return ResourceManager.GetString("dd14", Culture)
            End Get
        End Property

        Friend ReadOnly Property [dd15]() As String
            Get
                Return ResourceManager.GetString("dd15", Culture)
            End Get
        End Property

        Friend ReadOnly Property [DeadLoadFactor]() As String
            Get
                Return ResourceManager.GetString("DeadLoadFactor", Culture)
            End Get
        End Property

        Friend ReadOnly Property [DerailmentCollision]() As String
            Get
                Return ResourceManager.GetString("DerailmentCollision", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Describe]() As String
            Get
                Return ResourceManager.GetString("Describe", Culture)
            End Get
        End Property

        Friend ReadOnly Property [DokanAlt]() As String
            Get
                Return ResourceManager.GetString("DokanAlt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [dxRelax]() As String
            Get
                Return ResourceManager.GetString("dxRelax", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Elevation_Base]() As String
            Get
                Return ResourceManager.GetString("Elevation_Base", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Elevation_TOP]() As String
            Get
                Return ResourceManager.GetString("Elevation_TOP", Culture)
            End Get
        End Property

        Friend ReadOnly Property [EQ]() As String
            Get
                Return ResourceManager.GetString("EQ", Culture)
            End Get
        End Property

        Friend ReadOnly Property [F0]() As String
            Get
                Return ResourceManager.GetString("F0", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Frelax]() As String
            Get
                Return ResourceManager.GetString("Frelax", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_And]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_And", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_GiveAnotherValueMustBeDifferent]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_GiveAnotherValueMustBeDifferent", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_GiveANumber]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_GiveANumber", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_GiveANumberBigger1]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_GiveANumberBigger1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_GiveNumber]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_GiveNumber", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_GiveNumberBetween]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_GiveNumberBetween", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_TooBig]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_TooBig", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Bench_TooManyStages]() As String
            Get
                Return ResourceManager.GetString("FRM_Bench_TooManyStages", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_11_34]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_11_34", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_0]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_0", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_1]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_2]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_2", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_3]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_3", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_4]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_4", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_5]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_5", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_6]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_6", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_1_7]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_1_7", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_11]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_11", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_12]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_12", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_13]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_13", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_14]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_14", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_15]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_15", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_16]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_16", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_63]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_63", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_64]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_64", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_65]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_65", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_66]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_66", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_67]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_67", Culture)
            End Get
        End Property

        Friend ReadOnly Property [FRM_Main_8_68]() As String
            Get
                Return ResourceManager.GetString("FRM_Main_8_68", Culture)
            End Get
        End Property

        Friend ReadOnly Property [gap]() As String
            Get
                Return ResourceManager.GetString("gap", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Global_Undefined]() As String
            Get
                Return ResourceManager.GetString("Global_Undefined", Culture)
            End Get
        End Property

        Friend ReadOnly Property [GrooveForce]() As String
            Get
                Return ResourceManager.GetString("GrooveForce", Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroovePressure]() As String
            Get
                Return ResourceManager.GetString("GroovePressure", Culture)
            End Get
        End Property

        Friend ReadOnly Property [GroundPressure]() As String
            Get
                Return ResourceManager.GetString("GroundPressure", Culture)
            End Get
        End Property

        Friend ReadOnly Property [HandlingLoad]() As String
            Get
                Return ResourceManager.GetString("HandlingLoad", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ID]() As String
            Get
                Return ResourceManager.GetString("ID", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ImposedLoad]() As String
            Get
                Return ResourceManager.GetString("ImposedLoad", Culture)
            End Get
        End Property

        Friend ReadOnly Property [inclined]() As String
            Get
                Return ResourceManager.GetString("inclined", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Intaglio_n_n_condizionato]() As String
            Get
                Return ResourceManager.GetString("Intaglio_n_n_condizionato", Culture)
            End Get
        End Property

        Friend ReadOnly Property [IsEQ]() As String
            Get
                Return ResourceManager.GetString("IsEQ", Culture)
            End Get
        End Property

        Friend ReadOnly Property [IsSLS]() As String
            Get
                Return ResourceManager.GetString("IsSLS", Culture)
            End Get
        End Property

        Friend ReadOnly Property [k39]() As String
            Get
                Return ResourceManager.GetString("k39", Culture)
            End Get
        End Property

        Friend ReadOnly Property [LayerDataHint]() As String
            Get
                Return ResourceManager.GetString("LayerDataHint", Culture)
            End Get
        End Property

        Friend ReadOnly Property [LF]() As String
            Get
                Return ResourceManager.GetString("LF", Culture)
            End Get
        End Property

        Friend ReadOnly Property [LicenseSession_txt]() As String
            Get
                Return ResourceManager.GetString("LicenseSession_txt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [lm005]() As String
            Get
                Return ResourceManager.GetString("lm005", Culture)
            End Get
        End Property

        Friend ReadOnly Property [lm006]() As String
            Get
                Return ResourceManager.GetString("lm006", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Load]() As String
            Get
                Return ResourceManager.GetString("Load", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Lsection]() As String
            Get
                Return ResourceManager.GetString("Lsection", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Make_sure_you_have_first_defined_a_new_monitoring]() As String
            Get
                Return ResourceManager.GetString("Make_sure_you_have_first_defined_a_new_monitoring", Culture)
            End Get
        End Property

        Friend ReadOnly Property [MaxPressure]() As String
            Get
                Return ResourceManager.GetString("MaxPressure", Culture)
            End Get
        End Property

        Friend ReadOnly Property [modStaged_Analysis_BasalStability]() As String
            Get
                Return ResourceManager.GetString("modStaged_Analysis_BasalStability", Culture)
            End Get
        End Property

        Friend ReadOnly Property [modStaged_Analysis_Embedment_Stability]() As String
            Get
                Return ResourceManager.GetString("modStaged_Analysis_Embedment_Stability", Culture)
            End Get
        End Property

        Friend ReadOnly Property [modStaged_Analysis_PulloutStability]() As String
            Get
                Return ResourceManager.GetString("modStaged_Analysis_PulloutStability", Culture)
            End Get
        End Property

        Friend ReadOnly Property [modStaged_Analysis_RotationalStability]() As String
            Get
                Return ResourceManager.GetString("modStaged_Analysis_RotationalStability", Culture)
            End Get
        End Property

        Friend ReadOnly Property [modStaged_Analysis_TotalStability]() As String
            Get
                Return ResourceManager.GetString("modStaged_Analysis_TotalStability", Culture)
            End Get
        End Property

        Friend ReadOnly Property [MyXML]() As String
            Get
                Return ResourceManager.GetString("MyXML", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Name]() As String
            Get
                Return ResourceManager.GetString("Name", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Name_Element]() As String
            Get
                Return ResourceManager.GetString("Name_Element", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_EL_masl]() As String
            Get
                Return ResourceManager.GetString("New_EL_masl", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_EL_masl_for_pressure]() As String
            Get
                Return ResourceManager.GetString("New_EL_masl_for_pressure", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_EL_strain]() As String
            Get
                Return ResourceManager.GetString("New_EL_strain", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_Elev]() As String
            Get
                Return ResourceManager.GetString("New_Elev", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_Ground_elevation]() As String
            Get
                Return ResourceManager.GetString("New_Ground_elevation", Culture)
            End Get
        End Property

        Friend ReadOnly Property [New_head_elevation]() As String
            Get
                Return ResourceManager.GetString("New_head_elevation", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Node1_Element]() As String
            Get
                Return ResourceManager.GetString("Node1_Element", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Node2_Element]() As String
            Get
                Return ResourceManager.GetString("Node2_Element", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Node_Definition_mode]() As String
            Get
                Return ResourceManager.GetString("Node_Definition_mode", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Nuova_quota_a_piano_campagna]() As String
            Get
                Return ResourceManager.GetString("Nuova_quota_a_piano_campagna", Culture)
            End Get
        End Property

        Friend ReadOnly Property [offset]() As String
            Get
                Return ResourceManager.GetString("offset", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Perimeter_elem]() As String
            Get
                Return ResourceManager.GetString("Perimeter_elem", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Piles]() As String
            Get
                Return ResourceManager.GetString("Piles", Culture)
            End Get
        End Property

        Friend ReadOnly Property [PleaseInputValue]() As String
            Get
                Return ResourceManager.GetString("PleaseInputValue", Culture)
            End Get
        End Property

        Friend ReadOnly Property [point_elem]() As String
            Get
                Return ResourceManager.GetString("point_elem", Culture)
            End Get
        End Property

        Friend ReadOnly Property [prestress]() As String
            Get
                Return ResourceManager.GetString("prestress", Culture)
            End Get
        End Property

        Friend ReadOnly Property [RAT_vc]() As String
            Get
                Return ResourceManager.GetString("RAT_vc", Culture)
            End Get
        End Property

        Friend ReadOnly Property [relaxPercent]() As String
            Get
                Return ResourceManager.GetString("relaxPercent", Culture)
            End Get
        End Property

        Friend ReadOnly Property [RemoveBoring]() As String
            Get
                Return ResourceManager.GetString("RemoveBoring", Culture)
            End Get
        End Property

        Friend ReadOnly Property [RemoveBoringMessage]() As String
            Get
                Return ResourceManager.GetString("RemoveBoringMessage", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Resources]() As String
            Get
                Return ResourceManager.GetString("Resources", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez1]() As String
            Get
                Return ResourceManager.GetString("Rez1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez10]() As String
            Get
                Return ResourceManager.GetString("Rez10", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez11]() As String
            Get
                Return ResourceManager.GetString("Rez11", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez12]() As String
            Get
                Return ResourceManager.GetString("Rez12", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez13]() As String
            Get
                Return ResourceManager.GetString("Rez13", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez14]() As String
            Get
                Return ResourceManager.GetString("Rez14", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez15]() As String
            Get
                Return ResourceManager.GetString("Rez15", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez16]() As String
            Get
                Return ResourceManager.GetString("Rez16", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez17]() As String
            Get
                Return ResourceManager.GetString("Rez17", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez18]() As String
            Get
                Return ResourceManager.GetString("Rez18", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez19]() As String
            Get
                Return ResourceManager.GetString("Rez19", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez2]() As String
            Get
                Return ResourceManager.GetString("Rez2", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez20]() As String
            Get
                Return ResourceManager.GetString("Rez20", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez21]() As String
            Get
                Return ResourceManager.GetString("Rez21", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez22]() As String
            Get
                Return ResourceManager.GetString("Rez22", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez23]() As String
            Get
                Return ResourceManager.GetString("Rez23", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez3]() As String
            Get
                Return ResourceManager.GetString("Rez3", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez4]() As String
            Get
                Return ResourceManager.GetString("Rez4", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez5]() As String
            Get
                Return ResourceManager.GetString("Rez5", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez6]() As String
            Get
                Return ResourceManager.GetString("Rez6", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez7]() As String
            Get
                Return ResourceManager.GetString("Rez7", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez8]() As String
            Get
                Return ResourceManager.GetString("Rez8", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Rez9]() As String
            Get
                Return ResourceManager.GetString("Rez9", Culture)
            End Get
        End Property

        Friend ReadOnly Property [S_StageNamemini]() As String
            Get
                Return ResourceManager.GetString("S_StageNamemini", Culture)
            End Get
        End Property

        Friend ReadOnly Property [SBoolAlt]() As String
            Get
                Return ResourceManager.GetString("SBoolAlt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [SDokanAlt]() As String
            Get
                Return ResourceManager.GetString("SDokanAlt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Section_points]() As String
            Get
                Return ResourceManager.GetString("Section_points", Culture)
            End Get
        End Property

        Friend ReadOnly Property [SegmentTag_elem]() As String
            Get
                Return ResourceManager.GetString("SegmentTag_elem", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Settings_txt]() As String
            Get
                Return ResourceManager.GetString("Settings_txt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [shearLength]() As String
            Get
                Return ResourceManager.GetString("shearLength", Culture)
            End Get
        End Property

        Friend ReadOnly Property [shearStressSLS]() As String
            Get
                Return ResourceManager.GetString("shearStressSLS", Culture)
            End Get
        End Property

        Friend ReadOnly Property [shearStressULS]() As String
            Get
                Return ResourceManager.GetString("shearStressULS", Culture)
            End Get
        End Property

        Friend ReadOnly Property [SPerfAlt]() As String
            Get
                Return ResourceManager.GetString("SPerfAlt", Culture)
            End Get
        End Property

        Friend ReadOnly Property [spiota]() As String
            Get
                Return ResourceManager.GetString("spiota", Culture)
            End Get
        End Property

        Friend ReadOnly Property [spiotheel]() As String
            Get
                Return ResourceManager.GetString("spiotheel", Culture)
            End Get
        End Property

        Friend ReadOnly Property [StageActivate]() As String
            Get
                Return ResourceManager.GetString("StageActivate", Culture)
            End Get
        End Property

        Friend ReadOnly Property [StageDeactivate]() As String
            Get
                Return ResourceManager.GetString("StageDeactivate", Culture)
            End Get
        End Property

        Friend ReadOnly Property [StatusError]() As String
            Get
                Return ResourceManager.GetString("StatusError", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1100]() As String
            Get
                Return ResourceManager.GetString("str1100", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1105]() As String
            Get
                Return ResourceManager.GetString("str1105", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1106]() As String
            Get
                Return ResourceManager.GetString("str1106", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1107]() As String
            Get
                Return ResourceManager.GetString("str1107", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1108]() As String
            Get
                Return ResourceManager.GetString("str1108", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1109]() As String
            Get
                Return ResourceManager.GetString("str1109", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str1110]() As String
            Get
                Return ResourceManager.GetString("str1110", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str49]() As String
            Get
                Return ResourceManager.GetString("str49", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str51]() As String
            Get
                Return ResourceManager.GetString("str51", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_ENspt_customsoil]() As String
            Get
                Return ResourceManager.GetString("str_msg_ENspt_customsoil", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_ENspt_seabeddepth]() As String
            Get
                Return ResourceManager.GetString("str_msg_ENspt_seabeddepth", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_ENspt_weathered]() As String
            Get
                Return ResourceManager.GetString("str_msg_ENspt_weathered", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_EQc_customsoil]() As String
            Get
                Return ResourceManager.GetString("str_msg_EQc_customsoil", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_soil_copyacp]() As String
            Get
                Return ResourceManager.GetString("str_msg_soil_copyacp", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_soil_copysp1]() As String
            Get
                Return ResourceManager.GetString("str_msg_soil_copysp1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_soil_copysp2]() As String
            Get
                Return ResourceManager.GetString("str_msg_soil_copysp2", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_soil_copysp3]() As String
            Get
                Return ResourceManager.GetString("str_msg_soil_copysp3", Culture)
            End Get
        End Property

        Friend ReadOnly Property [str_msg_soil_copysp4]() As String
            Get
                Return ResourceManager.GetString("str_msg_soil_copysp4", Culture)
            End Get
        End Property

        Friend ReadOnly Property [STR_None]() As String
            Get
                Return ResourceManager.GetString("STR_None", Culture)
            End Get
        End Property

        Friend ReadOnly Property [STRINGS_XML]() As String
            Get
                Return ResourceManager.GetString("STRINGS_XML", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_CalAxialResistanceTip]() As String
            Get
                Return ResourceManager.GetString("strRFU_CalAxialResistanceTip", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrilledShaftSideTip]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrilledShaftSideTip", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrilledShaftsSide]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrilledShaftsSide", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrivenAxialTip]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrivenAxialTip", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrivenShaftDrivenTip]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrivenShaftDrivenTip", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrivenSide]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrivenSide", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strRFU_DrivenSideDrivenTip]() As String
            Get
                Return ResourceManager.GetString("strRFU_DrivenSideDrivenTip", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Structures]() As String
            Get
                Return ResourceManager.GetString("Structures", Culture)
            End Get
        End Property

        Friend ReadOnly Property [strValueNotSet]() As String
            Get
                Return ResourceManager.GetString("strValueNotSet", Culture)
            End Get
        End Property

        Friend ReadOnly Property [TAG]() As String
            Get
                Return ResourceManager.GetString("TAG", Culture)
            End Get
        End Property

        Friend ReadOnly Property [TAGelem]() As String
            Get
                Return ResourceManager.GetString("TAGelem", Culture)
            End Get
        End Property

        Friend ReadOnly Property [TBMramShoe]() As String
            Get
                Return ResourceManager.GetString("TBMramShoe", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Thickness]() As String
            Get
                Return ResourceManager.GetString("Thickness", Culture)
            End Get
        End Property

        Friend ReadOnly Property [TunnelGasketResults]() As String
            Get
                Return ResourceManager.GetString("TunnelGasketResults", Culture)
            End Get
        End Property

        Friend ReadOnly Property [typeGeneral_elem]() As String
            Get
                Return ResourceManager.GetString("typeGeneral_elem", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1b]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1b", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1c]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1c", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1d]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1d", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1e]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1e", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1f]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1f", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1g]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1g", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg1i]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg1i", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2a]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2a", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2b]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2b", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2c]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2c", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2d]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2d", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2e]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2e", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2f]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2f", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg2g]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg2g", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg3]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg3", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4a]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4a", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4b]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4b", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4c]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4c", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4d]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4d", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg4e]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg4e", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg5]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg5", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg6]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg6", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg7]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg7", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg8]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg8", Culture)
            End Get
        End Property

        Friend ReadOnly Property [UnbracedLengths_Msg9]() As String
            Get
                Return ResourceManager.GetString("UnbracedLengths_Msg9", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ValNotNumeric]() As String
            Get
                Return ResourceManager.GetString("ValNotNumeric", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Value_must_be_in_the_range]() As String
            Get
                Return ResourceManager.GetString("Value_must_be_in_the_range", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ValueLessThanZero]() As String
            Get
                Return ResourceManager.GetString("ValueLessThanZero", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Variation_1]() As String
            Get
                Return ResourceManager.GetString("Variation_1", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Variation_in_a_BL]() As String
            Get
                Return ResourceManager.GetString("Variation_in_a_BL", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Variazione_in_uno_Scavo]() As String
            Get
                Return ResourceManager.GetString("Variazione_in_uno_Scavo", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Variazione_su_unarea]() As String
            Get
                Return ResourceManager.GetString("Variazione_su_unarea", Culture)
            End Get
        End Property

        Friend ReadOnly Property [vcShearStrength]() As String
            Get
                Return ResourceManager.GetString("vcShearStrength", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Walls]() As String
            Get
                Return ResourceManager.GetString("Walls", Culture)
            End Get
        End Property

        Friend ReadOnly Property [Warning]() As String
            Get
                Return ResourceManager.GetString("Warning", Culture)
            End Get
        End Property

        Friend ReadOnly Property [WHint]() As String
            Get
                Return ResourceManager.GetString("WHint", Culture)
            End Get
        End Property

        Friend ReadOnly Property [X]() As String
            Get
                Return ResourceManager.GetString("X", Culture)
            End Get
        End Property

        Friend ReadOnly Property [zB]() As String
            Get
                Return ResourceManager.GetString("zB", Culture)
            End Get
        End Property

        Friend ReadOnly Property [zBU]() As String
            Get
                Return ResourceManager.GetString("zBU", Culture)
            End Get
        End Property

        Friend ReadOnly Property [ZeroString]() As String
            Get
                Return ResourceManager.GetString("ZeroString", Culture)
            End Get
        End Property

    End Module

    ''' <summary>The strings of My/Messages.resx, read from the assembly.</summary>
    Friend Class Messages

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.Messages", GetType(Messages).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [MSG22]() As String
            Get
                Return ResourceManager.GetString("MSG22", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG33]() As String
            Get
                Return ResourceManager.GetString("MSG33", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG34]() As String
            Get
                Return ResourceManager.GetString("MSG34", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG58]() As String
            Get
                Return ResourceManager.GetString("MSG58", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG76]() As String
            Get
                Return ResourceManager.GetString("MSG76", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG77]() As String
            Get
                Return ResourceManager.GetString("MSG77", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MSG78]() As String
            Get
                Return ResourceManager.GetString("MSG78", Culture)
            End Get
        End Property

    End Class

    ''' <summary>The strings of My/DatabaseStringsDU.resx, read from the assembly.</summary>
    Friend Class DatabaseStringsDU

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.DatabaseStringsDU", GetType(DatabaseStringsDU).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [FHWAUnit]() As String
            Get
                Return ResourceManager.GetString("FHWAUnit", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Msg_ProjectsByStateGetFailed]() As String
            Get
                Return ResourceManager.GetString("Msg_ProjectsByStateGetFailed", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Msg_ProjectsGetFailed]() As String
            Get
                Return ResourceManager.GetString("Msg_ProjectsGetFailed", Culture)
            End Get
        End Property

    End Class

    ''' <summary>The strings of My/Language.resx, read from the assembly.</summary>
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.Language", GetType(Language).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [BoltNormalForce]() As String
            Get
                Return ResourceManager.GetString("BoltNormalForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [BoltShearForce]() As String
            Get
                Return ResourceManager.GetString("BoltShearForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [BoltStressCheck]() As String
            Get
                Return ResourceManager.GetString("BoltStressCheck", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [BoltTallow]() As String
            Get
                Return ResourceManager.GetString("BoltTallow", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [dxRelax]() As String
            Get
                Return ResourceManager.GetString("dxRelax", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Frelax]() As String
            Get
                Return ResourceManager.GetString("Frelax", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Gap]() As String
            Get
                Return ResourceManager.GetString("Gap", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [GasketNormalForce]() As String
            Get
                Return ResourceManager.GetString("GasketNormalForce", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [GasketPressure]() As String
            Get
                Return ResourceManager.GetString("GasketPressure", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [LFAbrasion]() As String
            Get
                Return ResourceManager.GetString("LFAbrasion", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [MinimumTransversalReinforcement]() As String
            Get
                Return ResourceManager.GetString("MinimumTransversalReinforcement", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Offset]() As String
            Get
                Return ResourceManager.GetString("Offset", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [RAT_vc]() As String
            Get
                Return ResourceManager.GetString("RAT_vc", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [RingTemplateName]() As String
            Get
                Return ResourceManager.GetString("RingTemplateName", Culture)
            End Get
        End Property

    End Class

    ''' <summary>The strings of My/Queries.resx, read from the assembly.</summary>
    Friend Class Queries

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.Queries", GetType(Queries).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [GetBoreholeSoilLayers]() As String
            Get
                Return ResourceManager.GetString("GetBoreholeSoilLayers", Culture)
            End Get
        End Property

    End Class

    ''' <summary>The strings of My/Strings.resx, read from the assembly.</summary>
    Friend Class Strings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.Strings", GetType(Strings).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [Model_Supports_tieback]() As String
            Get
                Return ResourceManager.GetString("Model_Supports_tieback", Culture)
            End Get
        End Property

    End Class

    ''' <summary>The strings of My/Language_Resource_Manager.resx, read from the assembly.</summary>
    Friend Class Language_Resource_Manager

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("HelixPile.My.Resources.Language_Resource_Manager", GetType(Language_Resource_Manager).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property [im_11]() As String
            Get
                Return ResourceManager.GetString("im_11", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [im_19]() As String
            Get
                Return ResourceManager.GetString("im_19", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [im_20]() As String
            Get
                Return ResourceManager.GetString("im_20", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_14]() As String
            Get
                Return ResourceManager.GetString("in_14", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_30]() As String
            Get
                Return ResourceManager.GetString("in_30", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_31]() As String
            Get
                Return ResourceManager.GetString("in_31", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_32]() As String
            Get
                Return ResourceManager.GetString("in_32", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_5]() As String
            Get
                Return ResourceManager.GetString("in_5", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property [in_9]() As String
            Get
                Return ResourceManager.GetString("in_9", Culture)
            End Get
        End Property

    End Class

End Namespace

''' <summary>The project strings that code names as Resources.X without My: the same entries of My/Resources.resx.</summary>
Friend Class Resources

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1b]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1b
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1c]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1c
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1d]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1d
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1e]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1e
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1f]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1f
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1g]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1g
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg1i]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg1i
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2a]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2a
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2b]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2b
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2c]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2c
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2d]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2d
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2e]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2e
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2f]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2f
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg2g]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg2g
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg3]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg3
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4a]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4a
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4b]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4b
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4c]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4c
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4d]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4d
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg4e]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg4e
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg5]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg5
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg6]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg6
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg7]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg7
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg8]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg8
        End Get
    End Property

    Friend Shared ReadOnly Property [UnbracedLengths_Msg9]() As String
        Get
            Return My.Resources.Resources.UnbracedLengths_Msg9
        End Get
    End Property

End Class
