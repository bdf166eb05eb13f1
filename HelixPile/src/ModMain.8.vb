' Rebuilds one stage's settings object from a saved XML node. StageFromXML walks the node's direct
' children once, matches each child's local name and stores its text into the matching field of S.
' It converts the text either with CDbl or with VB's implicit conversion, and hands nested
' settings objects their own child nodes to parse. Some values are set before and after the loop,
' so the result depends on these fixed steps as well as on the XML: two index fields default to
' -1, the multiple-code list may be rebuilt from a boolean array after the loop, and UseSprings is
' cleared last.
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports Clipper2Lib
Imports netDxf.Tables.TextStyle
Imports System.Text.Json
Imports System.Text.Json.Serialization

Partial Module ModMain

    ''' <summary>
    ''' S is passed ByRef, so assignments reach the caller even when StageSettings is a value type.
    ''' A child whose name matches no case is skipped without error. When a name appears twice, the
    ''' later element wins, because each case simply overwrites its field.
    ''' </summary>
    Public Sub StageFromXML(ByRef xL As Xml.XmlNode, ByRef S As StageListHelpers.StageSettings)
        '****************************************************************
        'Read the values of the stage from XML
        '****************************************************************

        S.LoadTestIndex = -1
        ' Both indexes start at -1, so a file without a LoadTestIndex or LateralLoadTestIndex
        ' element leaves them at -1 rather than at whatever S held before the call.
        S.SafetyFactorMode = -1
        ' Stays Nothing unless a Mult_Codes element is read. The rebuild of MultCode after the
        ' loop runs only when this array has been filled.
        Dim multCodes() As Boolean

        For Each xLine As Xml.XmlNode In xL.ChildNodes
            ' Matching on LocalName means a namespace prefix on an element does not change which
            ' case it reaches.
            Select Case xLine.LocalName
                Case "Name"
                    S.Name = xLine.InnerText
                Case "Converge"
                    ' CDbl parses using the current culture and throws InvalidCastException on
                    ' text that is not a number, which stops the whole read part-way through,
                    ' leaving S partly filled.
                    S.Converge = CDbl(xLine.InnerText)
                Case "SurfacePoints"
                    MOD_HelicalPileAnalysisSettings.ReadDpointArrayFromXML(xLine, S.LeftSurface)
                Case "DR_Side"
                    ' Cases that assign InnerText directly rely on VB's implicit conversion to
                    ' each field's type. Boolean fields therefore need text such as True or False,
                    ' and numeric fields need text that parses; anything else throws in the same
                    ' way as CDbl.
                    S.DR_Side = xLine.InnerText
                Case "UseConventional"
                    S.UseConventional = xLine.InnerText
                Case "UseSprings"
                    S.UseSprings = xLine.InnerText
                Case "SpringIsCalculated"
                    S.SpringIsCalculated = xLine.InnerText
                Case "UseFE"
                    S.UseFE = xLine.InnerText
                Case "Drive_Ka"
                    S.Drive_Ka = xLine.InnerText
                Case "Drive_Ko"
                    S.Drive_Ko = xLine.InnerText
                Case "Drive_Peck"
                    S.Drive_Peck = xLine.InnerText
                Case "Drive_KaTrapezoid"
                    S.Drive_KaTrapezoid = xLine.InnerText
                Case "Drive_Ka_Mult"
                    S.Drive_Ka_Mult = CDbl(xLine.InnerText)
                Case "Drive_Ka_Htri"
                    S.Drive_Ka_Htri = CDbl(xLine.InnerText)
                Case "Drive_Ka_HtriBot"
                    S.Drive_Ka_HtriBot = CDbl(xLine.InnerText)
                Case "Drive_Zero_BelowSubgrade"
                    S.Drive_Zero_BelowSubgrade = xLine.InnerText
                Case "Drive_Custom"
                    S.Drive_Custom = xLine.InnerText
                Case "Drive_TwoStep_Rect"
                    S.Drive_TwoStep_Rect = xLine.InnerText
                Case "Drive_TwoStep_RM1"
                    S.Drive_TwoStep_RM1 = CDbl(xLine.InnerText)
                Case "Drive_TwoStep_RM2"
                    S.Drive_TwoStep_RM2 = CDbl(xLine.InnerText)
                Case "Drive_ForceKaBelowSubgrade"
                    S.Drive_ForceKaBelowSubgrade = xLine.InnerText
                Case "Drive_FHWA"
                    S.Drive_FHWA = xLine.InnerText
                Case "Resist_Ko"
                    S.Resist_Ko = xLine.InnerText
                Case "Resist_Kp"
                    S.Resist_Kp = xLine.InnerText
                Case "Resist_Ko_Custom"
                    S.Resist_Ko_Custom = xLine.InnerText
                Case "Resist_Ko_M"
                    S.Resist_Ko_M = xLine.InnerText
                Case "Resist_KpDIV"
                    S.Resist_KpDIV = xLine.InnerText
                Case "Resist_KpMult"
                    S.Resist_KpMult = xLine.InnerText
                Case "Resist_UseCaquot"
                    S.Resist_UseCaquot = xLine.InnerText
                Case "Resist_CaquotEquation"
                    S.Resist_CaquotEquation = xLine.InnerText
                Case "Resist_UseLancellotta"
                    S.Resist_UseLancellotta = xLine.InnerText
                Case "FreeEarth"
                    S.FreeEarth = xLine.InnerText
                Case "FixedEarth"
                    S.FixedEarth = xLine.InnerText
                Case "Multi_Auto"
                    S.Multi_Auto = xLine.InnerText
                Case "Multi_Fixed"
                    S.Multi_Fixed = xLine.InnerText
                Case "Mutli_PreviousDx"
                    S.Mutli_PreviousDx = xLine.InnerText
                Case "Multi_DistributeF"
                    S.Multi_DistributeF = xLine.InnerText
                Case "Use_FS_ROT"
                    S.Use_FS_ROT = xLine.InnerText
                Case "Use_FS_PAS"
                    S.Use_FS_PAS = xLine.InnerText
                Case "Use_FS_Embed"
                    S.Use_FS_Embed = xLine.InnerText
                Case "UseNetWaterForceMethod"
                    S.UseNetWaterForceMethod = xLine.InnerText
                Case "UseWallFRA"
                    S.UseWallFRA = xLine.InnerText
                Case "UseWallFRP"
                    S.UseWallFRP = xLine.InnerText
                Case "UseWallKaC"
                    S.UseWallKaC = xLine.InnerText
                Case "UseWallKpC"
                    S.UseWallKpC = xLine.InnerText
                Case "UseWallAxial"
                    S.UseWallAxial = xLine.InnerText
                Case "UseWallFS"
                    S.UseWallFS = xLine.InnerText
                Case "FS_STR_Wall"
                    S.FS_STR_Wall = xLine.InnerText
                Case "OptionStoreIntermediateSlopes"
                    S.OptionStoreIntermediateSlopes = xLine.InnerText
                Case "Stage_StartDate"
                    Dim val As Double = CDbl(xLine.InnerText)
                    ' Dates are stored as OLE Automation doubles. FromOADate throws
                    ' ArgumentException when the number lies outside the range it accepts.
                    S.Stage_StartDate = DateTime.FromOADate(val)
                Case "Stage_EndDate"
                    Dim val As Double = CDbl(xLine.InnerText)
                    S.Stage_EndDate = DateTime.FromOADate(val)
                Case "Stage_Overlap"
                    S.Stage_Overlap = CDbl(xLine.InnerText)
                Case "Stage_Duration"
                    S.Stage_Duration = xLine.InnerText
                Case "Calculate_BasalFS"
                    S.Calculate_BasalFS = xLine.InnerText
                Case "FS_BasalStability"
                    S.FS_BasalStability = (xLine.InnerText)
                Case "Clough_Calculate"
                    S.Clough_Calculate = xLine.InnerText
                Case "Clough_Factors"
                    S.Clough_Factors = xLine.InnerText

                    'Soil Properties
                Case "UndrainedAnalysis"
                    S.UndrainedAnalysis = xLine.InnerText
                Case "SoilCode_Use"
                    S.SoilCode_Use = xLine.InnerText
                Case "SoilCode_Index"
                    S.SoilCode_Index = xLine.InnerText
                Case "SoilCode_Case"
                    S.SoilCode_Case = xLine.InnerText

                Case "STRIP_BETA"
                    S.STRIP_BETA = xLine.InnerText

                Case "UseMultipleCodes"
                    S.UseMultipleCodes = xLine.InnerText

                Case "Mult_Codes"
                    ' Fills only the local boolean array; S.MultCode is left alone here and
                    ' rebuilt from the array once the loop finishes.
                    MOD_HelicalPileAnalysisSettings.ReadBooleanArrayFromXML(xLine, multCodes)
                Case "MultCode"
                    ' Reads the entry list straight into S.MultCode. A Mult_Codes element anywhere
                    ' in the same node still wins, because the rebuild after the loop clears this
                    ' list whatever order the two elements appear in.
                    StageListHelpers.SoilCodeEntry.ReadXMLlist(xLine.ChildNodes, S.MultCode)

                Case "mClay"
                    S.mClay = xLine.InnerText
                Case "mElasticLoads"
                    S.mElasticLoads = xLine.InnerText
                Case "Use50PerCentLimitStiffProfiles"
                    S.Use50PerCentLimitStiffProfiles = xLine.InnerText

                Case "Zcut"
                    S.Zcut = xLine.InnerText
                Case "Use_Zcut"
                    S.Use_Zcut = xLine.InnerText

                Case "EQ_Use"
                    ' Most earthquake fields below go through implicit conversion, while
                    ' EQ_ITA_alpha, EQ_ITA_beta and EQ_ITA_Us use CDbl. Both routes throw on text
                    ' that does not convert.
                    S.EQ_Use = xLine.InnerText
                Case "EQ_Method"
                    S.EQ_Method = xLine.InnerText
                Case "EQ_UseCodeAx"
                    S.EQ_UseCodeAx = xLine.InnerText
                Case "EQ_CodeIndex"
                    S.EQ_CodeIndex = xLine.InnerText
                Case "EQ_ax"
                    S.EQ_ax = xLine.InnerText
                Case "EQ_ay"
                    S.EQ_ay = xLine.InnerText

                Case "EQ_az"
                    S.EQ_az = xLine.InnerText

                Case "EQ_B"
                    S.EQ_B = xLine.InnerText

                Case "EQ_Hexc"
                    S.EQ_Hexc = xLine.InnerText

                Case "EQ_Utop"
                    S.EQ_Utop = xLine.InnerText

                Case "EQ_Ubot"
                    S.EQ_Ubot = xLine.InnerText

                Case "EQ_Ztop"
                    S.EQ_Ztop = xLine.InnerText

                Case "EQ_Zbot"
                    S.EQ_Zbot = xLine.InnerText

                Case "EQ_Ru"
                    S.EQ_Ru = xLine.InnerText
                Case "EQ_kFlag"
                    S.EQ_kFlag = xLine.InnerText
                Case "EQ_St"
                    S.EQ_St = xLine.InnerText
                Case "EQ_AutoDisplacement"
                    S.EQ_AutoDisplacement = xLine.InnerText

                Case "EQ_aHbase"
                    S.EQ_aHbase = xLine.InnerText
                Case "EQ_S"
                    S.EQ_S = xLine.InnerText

                Case "EQ_R"
                    S.EQ_R = xLine.InnerText

                Case "EQ_Gamma"
                    S.EQ_Gamma = xLine.InnerText
                Case "EQ_kH"
                    S.EQ_kH = xLine.InnerText

                Case "EQ_Kv_UH"
                    S.EQ_Kv_UH = xLine.InnerText

                Case "EQ_Kv_DH"
                    S.EQ_Kv_DH = xLine.InnerText

                Case "EQ_ZS"
                    S.EQ_ZS = xLine.InnerText

                Case "EQ_DXallowDes"
                    S.EQ_DXallowDes = xLine.InnerText

                Case "EQ_VmaxByAmax"
                    S.EQ_VmaxByAmax = xLine.InnerText

                Case "EQ_aMax"
                    S.EQ_aMax = xLine.InnerText

                Case "EQ_Tc"
                    S.EQ_Tc = xLine.InnerText
                Case "EQ_vMax"
                    S.EQ_vMax = xLine.InnerText
                Case "EQ_Fo"
                    S.EQ_Fo = xLine.InnerText

                Case "EQ_SoilType"
                    S.EQ_SoilType = xLine.InnerText

                Case "EQ_WallIsRigid"
                    S.EQ_WallIsRigid = xLine.InnerText

                Case "EQ_UseCustomHwall"
                    S.EQ_UseCustomHwall = xLine.InnerText

                Case "EQ_UseWallInertia"
                    S.EQ_UseWallInertia = xLine.InnerText

                Case "EQ_Hwall"
                    S.EQ_Hwall = xLine.InnerText

                Case "EQ_ITA_alpha"
                    S.EQ_ITA_alpha = CDbl(xLine.InnerText)

                Case "EQ_ITA_beta"
                    S.EQ_ITA_beta = CDbl(xLine.InnerText)

                Case "EQ_ITA_Us"
                    S.EQ_ITA_Us = CDbl(xLine.InnerText)

                Case "EQ_Rmethod"
                    S.EQ_Rmethod = xLine.InnerText

                Case "EQ_HydroDynamic_UsePressures"
                    S.EQ_HydroDynamic_UsePressures = xLine.InnerText

                Case "EQ_UseCustomTrapezoid"
                    S.EQ_UseCustomTrapezoid = xLine.InnerText

                Case "EQ_TrapTopPercent"
                    S.EQ_TrapTopPercent = xLine.InnerText

                Case "EQ_IgnoreFreeWaterHydrodynamic"
                    S.EQ_IgnoreFreeWaterHydrodynamic = xLine.InnerText

                Case "EQ_UseAutoActiveSearchFX_EQ"
                    S.EQ_UseAutoActiveSearchFX_EQ = xLine.InnerText

                Case "EQ_MO_TO_ROCK"
                    S.EQ_MO_TO_ROCK = xLine.InnerText

                Case "MononobeFormulation"
                    S.MononobeFormulation = xLine.InnerText

                Case "IncludeInReport"
                    S.IncludeInReport = xLine.InnerText
                Case "Use_UserTiebackGEOFS"
                    S.Use_UserTiebackGEOFS = xLine.InnerText

                Case "FS_TiebackGEO"
                    S.FS_TiebackGEO = xLine.InnerText

                Case "Use_UserTiebackSTRFS"
                    S.Use_UserTiebackSTRFS = xLine.InnerText

                Case "FS_TiebackSTR"
                    S.FS_TiebackSTR = xLine.InnerText
                Case "UseMaxPassivePressure"
                    S.UseMaxPassivePressure = xLine.InnerText
                Case "PassiveMaxPressure"
                    S.PassiveMaxPressure = xLine.InnerText

                Case "UseElasticityRigidityEquations"
                    S.UseElasticityRigidityEquations = xLine.InnerText
                Case "PARATIE_UseConventionalFS"
                    S.PARATIE_UseConventionalFS = xLine.InnerText

                Case "UseLongTermConditions"
                    S.UseLongTermConditions = xLine.InnerText
                Case "UseWedgeOptimization"
                    S.UseWedgeOptimization = xLine.InnerText

                Case "WallIsActive"
                    ' The element named WallIsActive is stored into IsRightTopLimited. Changing
                    ' either name alters which saved files set this field.
                    S.IsRightTopLimited = xLine.InnerText
                Case "WallBottomActive"
                    S.WallBottomActive = xLine.InnerText
                Case "WallTopActive"
                    S.WallTopActive = xLine.InnerText
                Case "UseDifferentCenterWaterEL"
                    S.UseDifferentCenterWaterEL = xLine.InnerText
                Case "IncludeWallFrictionForClays"
                    S.IncludeWallFrictionForClays = xLine.InnerText

                Case "SlopeCharacterize"
                    S.SlopeCharacterize = xLine.InnerText
                Case "FSslopeMinSuggested"
                    S.FSslopeMinSuggested = xLine.InnerText

                Case "Calculate_AxialGEO"
                    S.Calculate_AxialGEO = xLine.InnerText
                Case "UseSimpleSpanMoments"
                    S.UseSimpleSpanMoments = xLine.InnerText

                Case "HelicalAnalysisSettings"
                    ' Each stage gets a new settings instance, built from the project-wide
                    ' GeneralInfo, before its own reader parses the element. Later edits to this
                    ' stage's object therefore go to a distinct instance, not to the project's.
                    S.GeneralInfo = New Helical_Analysis_Settings(MOD_3D_Project.GeneralInfo)
                    S.GeneralInfo.ReadFromXML(xLine)


                Case "LoadTestIndex"
                    S.LoadTestIndex = xLine.InnerText
                Case "LateralLoadTestIndex"
                    ' The lateral load-test element feeds SafetyFactorMode, the second field that
                    ' was given -1 before the loop.
                    S.SafetyFactorMode = xLine.InnerText

                Case "WaterData"
                    ' WaterData is replaced by a new object before parsing. Anything written into
                    ' the previous object earlier in the loop is discarded.
                    S.WaterData = New FlowBoundaryHelpers.AnalysisOptions
                    S.WaterData.ReadFromXML(xLine.ChildNodes)

                Case "WaveAnalysisSettings"
                    ' Unlike the neighbouring cases, this parses into the WaveSettings object S
                    ' already holds instead of creating a new one.
                    S.WaveSettings.ReadXML(xLine.ChildNodes)

                Case "Water.IsTidal"
                    ' Writes into whatever WaterData object S holds at this point. The value
                    ' survives only when the WaterData element comes before Water.IsTidal, since a
                    ' later WaterData element swaps in a new object.
                    S.WaterData.UseDrainage = xLine.InnerText

                Case "FloodSettings"
                    ' As with WaterData, a new object replaces any earlier one before its reader
                    ' runs, so a repeated FloodSettings element keeps only the last one's values.
                    S.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings
                    S.FloodSettings.ReadXML(xLine.ChildNodes)

                Case "UPRESSL"
                    ' The pressure profile is likewise recreated and then filled from this
                    ' element's children.
                    S.UPRESSL = New UnitConversions.PressureProfile
                    S.UPRESSL.ReadFromXML(xLine.ChildNodes)

            End Select

        Next

        ' Runs after the loop so the outcome does not depend on where Mult_Codes sits among the
        ' children. For example, an array holding True, False, True has an upper bound of 2 and
        ' yields three entries: CodeIndex 0 enabled, 1 disabled, 2 enabled. A zero-length array
        ' has an upper bound of -1, so the loop is skipped and MultCode stays empty after the
        ' Clear.
        If multCodes IsNot Nothing Then
            S.MultCode.Clear()
            Dim M As Integer = multCodes.GetUpperBound(0)
            For i = 0 To M
                ' Each boolean's array position becomes its CodeIndex, so the order of MultCode
                ' entries matches the array order.
                S.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.CodeIndex = i, .Enabled = multCodes(i)})
            Next
        End If

        ' Set unconditionally after everything else. Any UseSprings value read from the XML is
        ' overwritten, so every stage loaded through this routine comes back with UseSprings
        ' False.
        S.UseSprings = False

    End Sub

End Module
