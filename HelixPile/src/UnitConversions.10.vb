Partial Module UnitConversions

    ''' <summary>
    ''' Fills the stage settings b from the children of node a, matching each child's local name and
    ''' ignoring names with no case. Most values are assigned straight from the child's text, so any
    ''' conversion to a non-String field type happens implicitly, and text that doesn't convert
    ''' throws. Because b is passed ByRef, the caller sees the changes even if StageSettings is a
    ''' structure. Fields with no matching child keep whatever value b already held, except the two
    ''' indices reset below and UseSprings, which is forced at the end.
    ''' </summary>
    Public Sub StageFromXML(ByRef a As Xml.XmlNode, ByRef b As StageListHelpers.StageSettings)
        ' Stays Nothing unless a UseMultipleCodes_VALUES child is found. The check after the loop
        ' relies on that to decide whether to rebuild MultCode.
        Dim MultCode2() As Boolean
        ' Reset to -1 before the loop, so a node with no LoadTestIndex or CutIndex child leaves -1
        ' rather than a value carried over from a stage previously held in b.
        b.LoadTestIndex = -1
        b.CutIndex = -1
        ' Children are handled in document order. If a tag appears twice, the later one overwrites
        ' the earlier one.
        For Each Node As Xml.XmlNode In a.ChildNodes
            Select Case Node.LocalName
                Case "Name" : b.Name = Node.InnerText
                Case "Converge" : b.Converge = Node.InnerText

                ' The "nqu" tag fills LeftSurface. The array parsing is delegated to XmlStore
                ' rather than done through InnerText.
                Case "nqu" : XmlStore.ReadDpointArrayFromXML(Node, b.LeftSurface)
                Case "DR_Side" : b.DR_Side = Node.InnerText
                Case "UseConventional" : b.UseConventional = Node.InnerText
                ' Whatever value is read here is replaced by False once the loop ends.
                Case "UseSprings" : b.UseSprings = Node.InnerText
                Case "SpringIsCalculated" : b.SpringIsCalculated = Node.InnerText
                Case "UseFE" : b.UseFE = Node.InnerText


                Case "Drive_Ka" : b.Drive_Ka = Node.InnerText
                Case "Drive_Ko" : b.Drive_Ko = Node.InnerText
                Case "Drive_Peck" : b.Drive_Peck = Node.InnerText
                Case "Drive_KaTrapezoid" : b.Drive_KaTrapezoid = Node.InnerText
                Case "Drive_Ka_Mult" : b.Drive_Ka_Mult = Node.InnerText
                Case "Drive_Ka_Htri" : b.Drive_Ka_Htri = Node.InnerText
                Case "Drive_Ka_HtriBot" : b.Drive_Ka_HtriBot = Node.InnerText
                Case "Drive_Zero_BelowSubgrade" : b.Drive_Zero_BelowSubgrade = Node.InnerText
                Case "Drive_Custom" : b.Drive_Custom = Node.InnerText
                Case "Drive_TwoStep_Rect" : b.Drive_TwoStep_Rect = Node.InnerText
                Case "Drive_TwoStep_RM1" : b.Drive_TwoStep_RM1 = Node.InnerText
                Case "Drive_TwoStep_RM2" : b.Drive_TwoStep_RM2 = Node.InnerText
                Case "Drive_ForceKaBelowSubgrade" : b.Drive_ForceKaBelowSubgrade = Node.InnerText
                Case "Drive_FHWA" : b.Drive_FHWA = Node.InnerText

                Case "Resist_Ko" : b.Resist_Ko = Node.InnerText
                Case "Resist_Kp" : b.Resist_Kp = Node.InnerText
                Case "Resist_Ko_Custom" : b.Resist_Ko_Custom = Node.InnerText
                Case "Resist_Ko_M" : b.Resist_Ko_M = Node.InnerText
                Case "Resist_KpDIV" : b.Resist_KpDIV = Node.InnerText
                Case "Resist_KpMult" : b.Resist_KpMult = Node.InnerText
                Case "Resist_UseCaquot" : b.Resist_UseCaquot = Node.InnerText
                Case "Resist_CaquotEquation" : b.Resist_CaquotEquation = Node.InnerText
                Case "Resist_UseLancellotta" : b.Resist_UseLancellotta = Node.InnerText
                Case "FreeEarth" : b.FreeEarth = Node.InnerText
                Case "FixedEarth" : b.FixedEarth = Node.InnerText
                Case "Multi_Auto" : b.Multi_Auto = Node.InnerText
                Case "Multi_Fixed" : b.Multi_Fixed = Node.InnerText
                ' The tag is matched with exactly the spelling the field uses, so files must carry
                ' "Mutli_PreviousDx" for this value to load.
                Case "Mutli_PreviousDx" : b.Mutli_PreviousDx = Node.InnerText
                Case "Multi_DistributeF" : b.Multi_DistributeF = Node.InnerText


                Case "Use_FS_ROT" : b.Use_FS_ROT = Node.InnerText
                Case "Use_FS_PAS" : b.Use_FS_PAS = Node.InnerText
                Case "Use_FS_Embed" : b.Use_FS_Embed = Node.InnerText
                Case "UseNetWaterForceMethod" : b.UseNetWaterForceMethod = Node.InnerText
                Case "UseWallFRA" : b.UseWallFRA = Node.InnerText
                Case "UseWallFRP" : b.UseWallFRP = Node.InnerText
                Case "UseWallKaC" : b.UseWallKaC = Node.InnerText
                Case "UseWallKpC" : b.UseWallKpC = Node.InnerText
                Case "UseWallAxial" : b.UseWallAxial = Node.InnerText
                Case "UseWallFS" : b.UseWallFS = Node.InnerText
                Case "FS_STR_Wall" : b.FS_STR_Wall = Node.InnerText
                Case "OptionStoreIntermediateSlopes" : b.OptionStoreIntermediateSlopes = Node.InnerText
                ' The stored number is read as an OLE Automation date, converted to Double first
                ' and then to DateTime. The whole part counts days and the fraction is the time of
                ' day, so 1.5 gives noon one day after the OLE base day.
                Case "Stage_StartDate" : Dim StartDatedo As Double = Node.InnerText : b.Stage_StartDate = DateTime.FromOADate(StartDatedo)
                Case "Stage_EndDate" : Dim EndDatedo As Double = Node.InnerText : b.Stage_EndDate = DateTime.FromOADate(EndDatedo)
                Case "Stage_Overlap" : b.Stage_Overlap = Node.InnerText
                Case "Stage_Duration" : b.Stage_Duration = Node.InnerText
                Case "Calculate_BasalFS" : b.Calculate_BasalFS = Node.InnerText
                Case "FS_BasalStability" : b.FS_BasalStability = Node.InnerText
                Case "Clough_Calculate" : b.Clough_Calculate = Node.InnerText
                Case "Clough_Factors" : b.Clough_Factors = Node.InnerText


                Case "UndrainedAnalysis" : b.UndrainedAnalysis = Node.InnerText

                Case "SoilCode_Use" : b.SoilCode_Use = Node.InnerText
                Case "SoilCode_Index" : b.SoilCode_Index = Node.InnerText
                Case "SoilCode_Case" : b.SoilCode_Case = Node.InnerText
                Case "STRIP_BETA" : b.STRIP_BETA = Node.InnerText

                Case "UseMultipleCodes" : b.UseMultipleCodes = Node.InnerText
                ' The flags are only captured here and applied after the loop. That way they take
                ' effect whether this tag comes before or after a MultCode child.
                Case "UseMultipleCodes_VALUES" : XmlStore.ReadBooleanArrayFromXML(Node, MultCode2)
                Case "MultCode"
                    Dim list = Node.ChildNodes
                    ' Reads the MultCode child's own entries into b.MultCode. A
                    ' UseMultipleCodes_VALUES array in the same node later clears and replaces
                    ' this list.
                    StageListHelpers.SoilCodeEntry.ReadXMLlist(list, b.MultCode)

                Case "mClay" : b.mClay = Node.InnerText
                Case "mElasticLoads" : b.mElasticLoads = Node.InnerText
                Case "Use50PerCentLimitStiffProfiles" : b.Use50PerCentLimitStiffProfiles = Node.InnerText

                Case "Zcut" : b.Zcut = Node.InnerText
                Case "Use_Zcut" : b.Use_Zcut = Node.InnerText

                Case "EQ_Use" : b.EQ_Use = Node.InnerText
                Case "EQ_Method" : b.EQ_Method = Node.InnerText
                Case "EQ_UseCodeAx" : b.EQ_UseCodeAx = Node.InnerText
                Case "EQ_CodeIndex" : b.EQ_CodeIndex = Node.InnerText
                Case "EQ_ax" : b.EQ_ax = Node.InnerText
                Case "EQ_ay" : b.EQ_ay = Node.InnerText
                Case "EQ_az" : b.EQ_az = Node.InnerText
                Case "EQ_B" : b.EQ_B = Node.InnerText
                Case "EQ_Hexc" : b.EQ_Hexc = Node.InnerText
                Case "EQ_Utop" : b.EQ_Utop = Node.InnerText
                Case "EQ_Ubot" : b.EQ_Ubot = Node.InnerText
                Case "EQ_Ztop" : b.EQ_Ztop = Node.InnerText
                Case "EQ_Ztop" : b.EQ_Ztop = Node.InnerText
                Case "EQ_Ru" : b.EQ_Ru = Node.InnerText
                Case "EQ_kFlag" : b.EQ_kFlag = Node.InnerText
                Case "EQ_St" : b.EQ_St = Node.InnerText
                Case "EQ_AutoDisplacement" : b.EQ_AutoDisplacement = Node.InnerText
                Case "EQ_aHbase" : b.EQ_aHbase = Node.InnerText
                Case "EQ_S" : b.EQ_S = Node.InnerText
                Case "EQ_R" : b.EQ_R = Node.InnerText
                Case "EQ_Gamma" : b.EQ_Gamma = Node.InnerText
                Case "EQ_kH" : b.EQ_kH = Node.InnerText
                Case "EQ_Kv_UH" : b.EQ_Kv_UH = Node.InnerText
                Case "EQ_Kv_DH" : b.EQ_Kv_DH = Node.InnerText
                Case "EQ_ZS" : b.EQ_ZS = Node.InnerText
                Case "EQ_DXallowDes" : b.EQ_DXallowDes = Node.InnerText
                Case "EQ_VmaxByAmax" : b.EQ_VmaxByAmax = Node.InnerText
                Case "EQ_aMax" : b.EQ_aMax = Node.InnerText
                Case "EQ_Tc" : b.EQ_Tc = Node.InnerText
                Case "EQ_vMax" : b.EQ_vMax = Node.InnerText
                Case "EQ_Fo" : b.EQ_Fo = Node.InnerText
                Case "EQ_SoilType" : b.EQ_SoilType = Node.InnerText
                Case "EQ_WallIsRigid" : b.EQ_WallIsRigid = Node.InnerText
                Case "EQ_UseCustomHwall" : b.EQ_UseCustomHwall = Node.InnerText
                Case "EQ_UseWallInertia" : b.EQ_UseWallInertia = Node.InnerText
                Case "EQ_Hwall" : b.EQ_Hwall = Node.InnerText
                Case "EQ_ITA_alpha" : b.EQ_ITA_alpha = Node.InnerText
                Case "EQ_ITA_beta" : b.EQ_ITA_beta = Node.InnerText
                Case "EQ_ITA_Us" : b.EQ_ITA_Us = Node.InnerText
                Case "EQ_Rmethod" : b.EQ_Rmethod = Node.InnerText
                Case "EQ_HydroDynamic_UsePressures" : b.EQ_HydroDynamic_UsePressures = Node.InnerText
                Case "EQ_UseCustomTrapezoid" : b.EQ_UseCustomTrapezoid = Node.InnerText
                Case "EQ_TrapTopPercent" : b.EQ_TrapTopPercent = Node.InnerText
                Case "EQ_IgnoreFreeWaterHydrodynamic" : b.EQ_IgnoreFreeWaterHydrodynamic = Node.InnerText
                Case "EQ_UseAutoActiveSearchFX_EQ" : b.EQ_UseAutoActiveSearchFX_EQ = Node.InnerText
                Case "EQ_MO_TO_ROCK" : b.EQ_MO_TO_ROCK = Node.InnerText
                Case "MononobeFormulation" : b.MononobeFormulation = Node.InnerText


                Case "IncludeInReport" : b.IncludeInReport = Node.InnerText
                Case "Use_UserTiebackGEOFS" : b.Use_UserTiebackGEOFS = Node.InnerText
                Case "FS_TiebackGEO" : b.FS_TiebackGEO = Node.InnerText
                Case "Use_UserTiebackSTRFS" : b.Use_UserTiebackSTRFS = Node.InnerText
                Case "FS_TiebackSTR" : b.FS_TiebackSTR = Node.InnerText
                Case "UseMaxPassivePressure" : b.UseMaxPassivePressure = Node.InnerText
                Case "PassiveMaxPressure" : b.PassiveMaxPressure = Node.InnerText
                Case "UseElasticityRigidityEquations" : b.UseElasticityRigidityEquations = Node.InnerText
                Case "PARATIE_UseConventionalFS" : b.PARATIE_UseConventionalFS = Node.InnerText
                Case "UseLongTermConditions" : b.UseLongTermConditions = Node.InnerText
                Case "UseWedgeOptimization" : b.UseWedgeOptimization = Node.InnerText

                ' The short tag "fb" is the one that carries StageOption.
                Case "fb" : b.StageOption = Node.InnerText
                Case "WallBottomActive" : b.WallBottomActive = Node.InnerText
                Case "WallTopActive" : b.WallTopActive = Node.InnerText
                Case "UseDifferentCenterWaterEL" : b.UseDifferentCenterWaterEL = Node.InnerText
                Case "IncludeWallFrictionForClays" : b.IncludeWallFrictionForClays = Node.InnerText
                Case "SlopeCharacterize" : b.SlopeCharacterize = Node.InnerText
                Case "FSslopeMinSuggested" : b.FSslopeMinSuggested = Node.InnerText

                Case "Calculate_AxialGEO" : b.Calculate_AxialGEO = Node.InnerText
                Case "UseSimpleSpanMoments" : b.UseSimpleSpanMoments = Node.InnerText

                ' A fresh settings object is seeded from CountryLookup.GeneralInfo() before
                ' reading. Values present in the node override those seeds, and absent ones keep
                ' them.
                Case "GeneralInfo" : b.GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo()) : b.GeneralInfo.ReadFromXML(Node)
                ' A present tag overwrites the -1 default set before the loop.
                Case "LoadTestIndex" : b.LoadTestIndex = Node.InnerText
                Case "CutIndex" : b.CutIndex = Node.InnerText

                ' LimitCurve replaces WaterData with a new AnalysisOptions and then reads into it.
                ' Anything previously held in WaterData is dropped with the old object.
                Case "LimitCurve" : b.WaterData = New FlowBoundaryHelpers.AnalysisOptions : b.WaterData.ReadFromXML(Node.ChildNodes)

                ' Unlike the neighbouring cases, WaveSettings is read into the existing object,
                ' not a new one, so b must already hold a WaveSettings instance when this tag
                ' appears.
                Case "WaveAnalysis" : b.WaveSettings.ReadXML(Node.ChildNodes)
                ' Writes into the current WaterData, which must already exist. If a LimitCurve
                ' child follows, it replaces WaterData and this value goes with the old object.
                Case "ElevationAnalysis" : b.WaterData.UseDrainage = Node.InnerText

                ' FloodSettings is rebuilt from scratch, so no earlier flood values survive a
                ' FloodSettings tag.
                Case "FloodSettings" : b.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings : b.FloodSettings.ReadXML(Node.ChildNodes)

                Case "UPRESSL"
                    ' A new PressureProfile is created for each UPRESSL tag, so the profile holds
                    ' only what this node lists.
                    b.UPRESSL = New PressureProfile
                    b.UPRESSL.ReadFromXML(Node.ChildNodes)

            End Select
        Next

        ' Runs only when the boolean array was read. The list is then rebuilt from the array,
        ' discarding anything a MultCode child loaded. Each array position becomes one entry whose
        ' CodeIndex is that position, so {True, False, True} gives entries 0, 1 and 2 with Enabled
        ' set to True, False and True.
        If Not MultCode2 Is Nothing Then
            b.MultCode.Clear()
            ' For an empty array GetUpperBound(0) is -1, so the loop doesn't run and MultCode is
            ' left empty after the Clear.
            For i As Integer = 0 To MultCode2.GetUpperBound(0)
                b.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.CodeIndex = i, .Enabled = MultCode2(i)})
            Next
        End If
        ' Set after the loop, so every stage leaves this method with UseSprings False, regardless
        ' of any UseSprings child.
        b.UseSprings = False
    End Sub
End Module
