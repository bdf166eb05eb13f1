Option Explicit On

Partial Module SlopeStability2

    ''' <summary>
    ''' Reads a SlopeSearchSettings record from the text a2, starting at index lp. It fills a field
    ''' by field in a fixed order and returns the index just past the last field consumed. lp is
    ''' only copied into Lp2 and is never advanced, so the caller must take the new position from
    ''' the return value. The file version decides which optional groups are read. Most groups
    ''' missing from older files get defaults in an Else branch.
    ''' </summary>
    Public Function String_ToSlopeSearch(ByRef a As SlopeSearchSettings, ByRef a2 As String, ByRef lp As Integer, ByRef version As Double, ByRef seperator As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim sn As String
        ' lnMax is the last valid index of a2. It is passed to GetTextToChar as the scan limit for
        ' every field read through that function.
        Dim lnMax As Integer = a2.Length - 1
        Dim Lp2 As Integer = lp
        ' Each field follows the same pattern. The text up to the separator is read and assigned
        ' to the property, with VB converting the string implicitly to the property's type. Lp2
        ' then moves past the text plus one character for the separator. A token that cannot
        ' convert raises InvalidCastException and aborts the whole read. Example: Lp2 = 10 and
        ' token "25" put the next field at 13.
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.A_act = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.PassiveArea = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.SliceWidth = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.IncludeAct = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.IncludePas = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.nIter = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.nMIN = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.RadiusCount = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.XSteps = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.YSteps = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.R_FinType = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.R_StartType = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.FinishRadiusEL = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.Rf_StrP = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.Rs_FromBot = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.Rs_FromSub = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.SUP_Type = sn : Lp2 += sn.Length + 1
        ' The SUP_Type token is still consumed for old files so the cursor stays aligned. Only its
        ' value is replaced by 3 for versions up to 3.30031.
        If version <= 3.30031
            a.SUP_Type = 3
        End If
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.Tolerance = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.Type = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.UseWallShear = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.UseWallVult = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.VER_Ndiv = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.VER_Type = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.LeftX = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.RightX = sn : Lp2 += sn.Length + 1
        sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
        a.BottomY = sn : Lp2 += sn.Length + 1
        ' TopY ends the first group, so it is read up to the TextDecoder-produced terminator
        ' instead of the separator. The cursor then skips three characters after the token instead
        ' of one. Every group below ends the same way. If a group's last field used the plain
        ' separator, the next group would start at the wrong position.
        sn = GetTextToChar(a2, Lp2, lnMax, TextDecoder.Decode("", 59867), True)
        a.TopY = sn : Lp2 += sn.Length + 3
        ' This runs after both SliceWidth and the unit system are known. For files up to version
        ' 3.3051 with UnitSystem 3 or higher, a slice width at or above the GetDouble(60) resource
        ' value is replaced by the GetDouble(9) value.
        If version <= 3.3051 AndAlso projectInfo.UnitSystem >= 3 AndAlso a.SliceWidth >= BinaryResources.GetDouble(60) Then a.SliceWidth = BinaryResources.GetDouble(9)

        ' Version blocks are read in the order they appear here, not in ascending version order;
        ' for example, 3.47 comes before 3.405. Moving a block changes which text every later
        ' field receives. This block has no Else, so for older files L3D_Type, L3D_Ymin and
        ' L3D_Yplus keep whatever a held before the call.
        If version >= 3.4061 Then
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.L3D_Type = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.L3D_Ymin = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, TextDecoder.Decode("", 59867), True)
            a.L3D_Yplus = sn : Lp2 += sn.Length + 3
        End If

        ' useSlope stays a local and is never stored in a. It only serves to derive
        ' CenterSearchMethod for files older than 3.407 near the end of the method.
        Dim useSlope As Boolean
        If version >= 3.4062 Then
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.Rotation = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            useSlope = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.UseSingleRadius = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.Option_IncreaseBaseShearDueToTiebacks = sn : Lp2 += sn.Length + 1

            sn = GetTextToChar(a2, Lp2, lnMax, TextDecoder.Decode("", 59867), True)
            a.rSingle = sn : Lp2 += sn.Length + 3
        Else
            a.Rotation = 0
            useSlope = False
            a.UseSingleRadius = False
            a.rSingle = BinaryResources.GetDouble(359)
            a.Option_IncreaseBaseShearDueToTiebacks = False
        End If

        If version >= 3.4064 Then
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.MP_FSinitial = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.MP_LamdaZero = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, seperator, True)
            a.MP_mEXP = sn : Lp2 += sn.Length + 1
            sn = GetTextToChar(a2, Lp2, lnMax, TextDecoder.Decode("", 59867), True)
            a.MP_vEXP = sn : Lp2 += sn.Length + 3
        Else
            a.MP_FSinitial = BinaryResources.GetDouble(9)
            a.MP_LamdaZero = 0
            a.MP_mEXP = BinaryResources.GetDouble(9)
            a.MP_vEXP = BinaryResources.GetDouble(9)
        End If

        ' Like useSlope, useCenter only feeds the CenterSearchMethod fallback. For versions from
        ' 3.4062 up to but not including 3.4065, useSlope comes from the text while useCenter is
        ' False from the Else branch below.
        Dim useCenter As Boolean
        Dim I1 As Integer
        ' From here most fields are cut out with IndexOf and Substring instead of GetTextToChar.
        ' If the separator is absent, IndexOf returns -1, the Substring length goes negative, and
        ' ArgumentOutOfRangeException is thrown. This block holds three terminator-closed groups:
        ' the three flags, the center and delta values, and the radius and radius-point values.
        If version >= 3.4065 Then
            I1 = a2.IndexOf(seperator, Lp2)
            ' sn runs from Lp2 up to, but not including, the separator at I1. Example: Lp2 = 40
            ' with the separator at 44 gives a four-character token at 40–43, and Lp2 becomes 45.
            sn = a2.Substring(Lp2, I1 - Lp2)
            useCenter = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.UseExactRadius = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.UseRadiiPoints = sn : Lp2 += sn.Length + 3

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.CenterX = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.CenterY = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.DeltaX = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.DeltaZ = sn : Lp2 += sn.Length + 3

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.R_Start = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.FinishRadius = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.RPstart.X = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.RPstart.Y = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.RPfinish.X = sn : Lp2 += sn.Length + 1

            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.RPfinish.Y = sn : Lp2 += sn.Length + 3
        Else
            ' Files older than 3.4065 get the exact-center, exact-radius and radii-point options
            ' switched off. Their coordinates and radii come from resource-table defaults.
            useCenter = False
            a.UseExactRadius = False
            a.UseRadiiPoints = False
            a.CenterX = 0
            a.CenterY = BinaryResources.GetDouble(97)
            a.R_Start = BinaryResources.GetDouble(85)
            a.FinishRadius = BinaryResources.GetDouble(97)
            a.DeltaX = BinaryResources.GetDouble(85)
            a.DeltaZ = BinaryResources.GetDouble(85)
            a.RPstart.X = 0
            a.RPstart.Y = BinaryResources.GetDouble(1653)
            a.RPfinish.X = 0
            a.RPfinish.Y = BinaryResources.GetDouble(1687)
        End If

        ' Tension crack settings. Older files default to no crack, but with Crack_FillWithWater
        ' set to True.
        If version >= 3.4066 Then
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.UseTensionCrack = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Crack_FillWithWater = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Crack_Auto = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Crack_Depth = sn : Lp2 += sn.Length + 3
        Else
            a.UseTensionCrack = False
            a.Crack_FillWithWater = True
            a.Crack_Auto = False
            a.Crack_Depth = 0
        End If

        ' Block analysis settings. Older files get BL_Ndiv = 1 and resource-table coordinates for
        ' the two block points.
        If version >= 3.4067 Then
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.UseBlockAnalysis = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.BL_Ndiv = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.BlockPointStart.X = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.BlockPointStart.Y = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.BlockPointEnd.X = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.BlockPointEnd.Y = sn : Lp2 += sn.Length + 3
        Else
            a.UseBlockAnalysis = False
            a.BL_Ndiv = 1
            a.BlockPointStart.X = BinaryResources.GetDouble(1687)
            a.BlockPointEnd.X = BinaryResources.GetDouble(97)
            a.BlockPointStart.Y = BinaryResources.GetDouble(1653)
            a.BlockPointEnd.Y = BinaryResources.GetDouble(1653)
        End If

        ' Sweep settings for the active and passive sides, each with a value, an on/off flag and a
        ' count. The six fields form one group closed by the terminator.
        If version >= 3.4068 Then
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_Act = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_Pas = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_ActUse = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_PasUse = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(seperator, Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_ActN = sn : Lp2 += sn.Length + 1
            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.Sweep_PasN = sn : Lp2 += sn.Length + 3
        Else
            a.Sweep_Act = BinaryResources.GetDouble(60)
            a.Sweep_Pas = BinaryResources.GetDouble(60)
            a.Sweep_ActUse = False
            a.Sweep_PasUse = False
            a.Sweep_ActN = BinaryResources.GetInt(16)
            a.Sweep_PasN = BinaryResources.GetInt(16)
        End If

        ' UseUserSurface is the only field in its group. It is read straight up to the terminator
        ' and followed by the three-character skip.
        If version >= 3.47 Then
            I1 = a2.IndexOf(TextDecoder.Decode("", 59867), Lp2)
            sn = a2.Substring(Lp2, I1 - Lp2)
            a.UseUserSurface = sn : Lp2 += sn.Length + 3
        Else
            a.UseUserSurface = False
        End If

        ' This block goes back to GetTextToChar but still closes with the terminator and the
        ' three-character skip.
        If version >= 3.405 Then
            sn = GetTextToChar(a2, Lp2, lnMax, TextDecoder.Decode("", 59867), True)
            a.IsNailLayoutFixed = sn : Lp2 += sn.Length + 3
        Else
            a.IsNailLayoutFixed = False
        End If

        ' From here fields are read with UnitConversions.GetTextToCharNew. No line advances Lp2
        ' after these calls, so moving the cursor is left to that function through its Lp2
        ' argument. The third call passes no delimiter and relies on the function's default.
        If version >= 3.4052 Then
            a.SoilNails_CalculateMobilizationFromIteration = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.SoilNails_MobilizationInteractionFactor = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.SoilsNails_MinMobilizationFactor = UnitConversions.GetTextToCharNew(a2, Lp2)
        Else
            a.SoilNails_CalculateMobilizationFromIteration = False
            a.SoilNails_MobilizationInteractionFactor = 0
            a.SoilsNails_MinMobilizationFactor = BinaryResources.GetDouble(87)
        End If


        ' Several later fields end at the character ChrW(BinaryResources.GetInt(24)) instead of
        ' the separator. The delimiter each call uses has to match the text exactly.
        If version >= 3.4103 Then
            a.IsNailSpacingFixed = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        Else
            a.IsNailSpacingFixed = False
        End If

        ' In 3.4053 and later the group opens with MP_ApplyForceCorrectionsForNails, which ends at
        ' the ChrW delimiter. It is followed by nine AUTO fields and the two force-tolerance
        ' fields. The Else branch does not assign MP_ApplyForceCorrectionsForNails, so older files
        ' leave it as it was in a.
        If version >= 3.4053 Then
            a.MP_ApplyForceCorrectionsForNails = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
            a.AUTO_Use = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_DXi = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_DYi = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_nP = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_XLmin = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_XLmax = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_XRmin = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_XRmax = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.AUTO_MaxIter = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.ForceTolerance = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.ExamineForceTol = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        Else
            a.AUTO_Use = False
            a.AUTO_DXi = BinaryResources.GetDouble(9)
            a.AUTO_DYi = BinaryResources.GetDouble(9)
            a.AUTO_nP = BinaryResources.GetInt(16)
            a.AUTO_XLmin = BinaryResources.GetDouble(479)
            a.AUTO_XLmax = 10
            a.AUTO_XRmin = BinaryResources.GetDouble(87)
            a.AUTO_XRmax = BinaryResources.GetDouble(88)
            a.AUTO_MaxIter = BinaryResources.GetInt(861)
            a.ForceTolerance = BinaryResources.GetDouble(85)
            a.ExamineForceTol = True
        End If


        ' From 3.407 the method code is read directly. Older files map the two legacy flags to a
        ' code: useSlope with useCenter gives 1, useSlope alone gives 2, useCenter alone gives 0,
        ' and neither gives 3. Example: a 3.4065 file with useSlope False and useCenter True ends
        ' with CenterSearchMethod 0.
        If version >= 3.407 Then
            a.CenterSearchMethod = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        ElseIf useSlope Then
            If useCenter Then
                a.CenterSearchMethod = 1
            Else
                a.CenterSearchMethod = 2
            End If
        Else
            If useCenter Then
                a.CenterSearchMethod = 0
            Else
                a.CenterSearchMethod = 3
            End If
        End If

        ' Files before 3.4051 get the tieback shear factor switched off, with FactorTiebackShear
        ' set to 0.67.
        If version >= 3.4051 Then
            a.UseFactorForTiebackShear = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.FactorTiebackShear = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        Else
            a.UseFactorForTiebackShear = False
            a.FactorTiebackShear = 0.67
        End If
        ' This field gets its default before the version test and is overwritten only when the
        ' file is new enough, so no Else branch is needed.
        a.IgnoreTiebackNormalAtWall = False
        If version >= 3.48 Then
            a.IgnoreTiebackNormalAtWall = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        End If


        a.UseAvailableNailShearMethod = False
        If version >= 3.49 Then
            a.UseAvailableNailShearMethod = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        End If
        ' LimitNegativeAngle, NegAngLim and ForceUltimateWallShear use the same
        ' default-then-overwrite pattern. For 3.4106 and later they are read as one group, in the
        ' order shown.
        a.LimitNegativeAngle = True
        a.NegAngLim = BinaryResources.GetDouble(2718)
        a.ForceUltimateWallShear = False
        If version >= 3.4106 Then
            a.ForceUltimateWallShear = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.LimitNegativeAngle = UnitConversions.GetTextToCharNew(a2, Lp2, seperator)
            a.NegAngLim = UnitConversions.GetTextToCharNew(a2, Lp2, ChrW(BinaryResources.GetInt(24)))
        End If
        ' The returned position is where the caller's next read should begin.
        Return Lp2
    End Function

End Module
