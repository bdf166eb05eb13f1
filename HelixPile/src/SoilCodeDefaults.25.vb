' Parses a text block into a list of soil code sets, each holding named cases of partial factors,
' resistance factors and option flags. StringToSoilCodes walks one shared position through the
' text field by field, so each read starts where the previous one stopped, and the caller gets
' back the position just past the last field read. Fields end either at the caller's delimiter or
' at a terminator produced by TextDecoder.Decode with key 59585. The version argument decides
' which field groups are present in the text. Groups that are absent get values from
' BinaryResources or copies of fields already parsed.
Partial Module SoilCodeDefaults

    ''' <summary>
    ''' Replaces the contents of codes with the parsed sets and advances position past them. All
    ''' parameters are ByRef, but only position and codes are changed. If a separator is missing,
    ''' IndexOf returns -1 and Substring throws ArgumentOutOfRangeException. A non-numeric or
    ''' non-boolean token makes CInt, CDbl or CBool throw. Either failure leaves codes partly filled
    ''' and position at the failing field.
    ''' </summary>
    Public Sub StringToSoilCodes(ByRef text As String, ByRef position As Integer, ByRef codes As List(Of SoilCodeSet), ByRef delimiter As String, ByRef version As Double)
        ' The text opens with the number of sets, ended by the decoded terminator rather than by
        ' delimiter. For example, if position is 10 and the terminator is found at 12, the token
        ' is the two characters at 10 and 11.
        Dim index As Integer = text.IndexOf(TextDecoder.Decode("", 59585), position)
        Dim token As String = text.Substring(position, index - position)
        Dim setCount As Integer = CInt(token)
        ' The skip after the token is BinaryResources.GetInt(3), which is used after every
        ' terminator-ended field. GetInt(0) is used after every delimiter-ended field, so each
        ' skip must match the width of the separator it passes over.
        position = position + token.Length + BinaryResources.GetInt(3)
        ' The list is emptied before parsing starts, so a failure part-way through leaves only the
        ' sets read up to that point.
        codes.Clear()
        Dim i, j As Integer
        ' codes(i) below addresses the set just appended. The loop start from GetInt(1) must
        ' therefore line up with the list index of each new item.
        For i = BinaryResources.GetInt(1) To setCount Step BinaryResources.GetInt(0)
            codes.Add(New SoilCodeSet())
            index = text.IndexOf(delimiter, position)
            token = text.Substring(position, index - position)
            ' The set name is a delimiter-ended field; the set's case count that follows is
            ' terminator-ended.
            codes(i).Name = token
            position = position + token.Length + BinaryResources.GetInt(0)
            index = text.IndexOf(TextDecoder.Decode("", 59585), position)
            token = text.Substring(position, index - position)
            Dim caseCount As Integer = CInt(token)
            position = position + token.Length + BinaryResources.GetInt(3)
            ' Each set gets a fresh case list, which the inner loop fills by Add and then indexes
            ' with j. The same start and index alignment applies here as for the sets.
            codes(i).Cases = New List(Of SoilCodeCase)()
            ' Each case holds a fixed core of delimiter-ended doubles, from the name through F_Su.
            ' After these come version-dependent groups, in exactly the order below, because the
            ' position only moves forward.
            For j = BinaryResources.GetInt(1) To caseCount Step BinaryResources.GetInt(0)
                codes(i).Cases.Add(New SoilCodeCase())
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).Name = token
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_ANCH_P = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_ANCH_T = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_C = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_EQ = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_Fr = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_LP = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_LV = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                index = text.IndexOf(delimiter, position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_Su = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(0)
                ' The first branch flags version as below GetDouble(4186), compares that flag with
                ' GetInt(1), and also requires version below GetDouble(295). VB's And evaluates
                ' both sides. If this branch is not taken, the ElseIf still reads the pair when
                ' version reaches GetDouble(4197).
                If (If(Not (version >= BinaryResources.GetDouble(4186)), 1, 0) = BinaryResources.GetInt(1)) And version < BinaryResources.GetDouble(295) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_gDSTAB = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_gSTAB = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                ElseIf version >= BinaryResources.GetDouble(4197) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_gDSTAB = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_gSTAB = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                Else
                    ' When the stability pair is absent, both fields get the same resource value
                    ' GetDouble(9).
                    codes(i).Cases(j).F_gDSTAB = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_gSTAB = BinaryResources.GetDouble(9)
                End If
                ' The same version test as the stability pair decides whether F_RES is in the
                ' text; otherwise it is read only from GetDouble(3442) upward.
                If (If(Not (version >= BinaryResources.GetDouble(4186)), 1, 0) = BinaryResources.GetInt(1)) And version < BinaryResources.GetDouble(295) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_RES = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                ElseIf version >= BinaryResources.GetDouble(3442) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_RES = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                Else
                    codes(i).Cases(j).F_RES = BinaryResources.GetDouble(9)
                End If
                ' F_Wall is the last field of the core record and is ended by the terminator, not
                ' by delimiter. The skip after it is therefore GetInt(3).
                index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                token = text.Substring(position, index - position)
                codes(i).Cases(j).F_Wall = CDbl(token)
                position = position + token.Length + BinaryResources.GetInt(3)
                ' Five drive and water factors form one terminator-ended group. They are present
                ' only from GetDouble(4187) upward; older text gets GetDouble(9) for all five.
                If version >= BinaryResources.GetDouble(4187) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_DriveEarth = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_HYDgDST = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_HYDgSTAB = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_WaterDR = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_WaterRES = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).F_DriveEarth = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_HYDgDST = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_HYDgSTAB = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_WaterDR = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_WaterRES = BinaryResources.GetDouble(9)
                End If
                ' This test is strictly greater than GetDouble(4188), so a file at exactly that
                ' version takes the defaults.
                If version > BinaryResources.GetDouble(4188) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_LPfavor = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_LVfavor = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).F_LPfavor = BinaryResources.GetDouble(9)
                    ' F_LVfavor defaults to GetDouble(8), while F_LPfavor and most other absent
                    ' doubles use GetDouble(9).
                    codes(i).Cases(j).F_LVfavor = BinaryResources.GetDouble(8)
                End If
                ' Each of the next three flags is a single terminator-ended field parsed with
                ' CBool. When a flag is absent, it is converted from a BinaryResources integer
                ' instead.
                If version >= BinaryResources.GetDouble(4189) Then
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).UseWallFS = CBool(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).UseWallFS = CBool(BinaryResources.GetInt(1))
                End If
                If version >= BinaryResources.GetDouble(4138) Then
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).AllowFSgeoUSER = CBool(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).AllowFSgeoUSER = CBool(BinaryResources.GetInt(0))
                End If
                If version >= BinaryResources.GetDouble(4190) Then
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).IsService = CBool(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).IsService = CBool(BinaryResources.GetInt(1))
                End If
                ' When F_Qskin is absent it copies F_Su, which must already have been parsed
                ' above.
                If version >= BinaryResources.GetDouble(4191) Then
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_Qskin = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).F_Qskin = codes(i).Cases(j).F_Su
                End If
                ' Bearing, sliding and slope factors come as one group ended by the terminator.
                If version >= BinaryResources.GetDouble(3231) Then
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_Bearing = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(delimiter, position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_Sliding = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(0)
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_Slope = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).F_Bearing = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_Sliding = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_Slope = BinaryResources.GetDouble(9)
                End If
                ' F_BearingMSE is never read from the text. It always copies F_Bearing, whether
                ' F_Bearing was parsed or defaulted.
                codes(i).Cases(j).F_BearingMSE = codes(i).Cases(j).F_Bearing
                ' The fallback copies F_Qskin, so that value must be settled first. On older text
                ' it may itself be a copy of F_Su.
                If version >= BinaryResources.GetDouble(214) Then
                    index = text.IndexOf(TextDecoder.Decode("", 59585), position)
                    token = text.Substring(position, index - position)
                    codes(i).Cases(j).F_QskinNails = CDbl(token)
                    position = position + token.Length + BinaryResources.GetInt(3)
                Else
                    codes(i).Cases(j).F_QskinNails = codes(i).Cases(j).F_Qskin
                End If
                ' Up to GetDouble(4198), the nail-specific friction, cohesion and Su factors reuse
                ' the general F_Fr, F_C and F_Su values. F_PL and F_EksB get GetDouble(9).
                If version <= BinaryResources.GetDouble(4198) Then
                    codes(i).Cases(j).F_FrNailM = codes(i).Cases(j).F_Fr
                    codes(i).Cases(j).F_CnailM = codes(i).Cases(j).F_C
                    codes(i).Cases(j).F_SuNailM = codes(i).Cases(j).F_Su
                    codes(i).Cases(j).F_PL = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).F_EksB = BinaryResources.GetDouble(9)
                Else
                    ' From here on, fields are read by UnitConversions.GetTextToCharNew with the
                    ' same text, position and a separator. Later reads rely on it moving position
                    ' forward.
                    codes(i).Cases(j).F_PL = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).F_EksB = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).F_FrNailM = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).F_CnailM = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    ' The last field of each group ends at
                    ' ChrW(BinaryResources.GetInt(DelimiterCode)) instead of delimiter. This
                    ' matches the terminator-ended groups above.
                    codes(i).Cases(j).F_SuNailM = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(DelimiterCode))))
                End If
                ' The structural nail factor group is read from GetDouble(4193) upward.
                If version >= BinaryResources.GetDouble(4193) Then
                    codes(i).Cases(j).UseFS_STR_Nails = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_STR_NAILS = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(DelimiterCode))))
                Else
                    codes(i).Cases(j).UseFS_STR_Nails = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).FS_STR_NAILS = BinaryResources.GetDouble(9)
                End If
                ' This test uses <= on the same GetDouble(4193) threshold as the >= above. At
                ' exactly that version, the nail group is read and these drive defaults also
                ' apply.
                If version <= BinaryResources.GetDouble(4193) Then
                    ' Description is assigned only on this path; newer text leaves it as
                    ' SoilCodeCase was constructed.
                    codes(i).Cases(j).Description = TextDecoder.Decode("", 60662)
                    codes(i).Cases(j).UseCustomFS_DriveActive = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).UseCustomFS_DriveAtRest = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).FS_DriveActive = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_DriveAtRest = BinaryResources.GetDouble(9)
                Else
                    codes(i).Cases(j).UseCustomFS_DriveActive = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).UseCustomFS_DriveAtRest = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_DriveActive = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_DriveAtRest = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(DelimiterCode))))
                End If
                ' Soil nail facing and reinforcement factors form one group, present from
                ' GetDouble(4195) upward. Without it, every flag comes from GetInt(1) and every
                ' double from GetDouble(9).
                If version < BinaryResources.GetDouble(4195) Then
                    codes(i).Cases(j).DivideRatEnd = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).UseFS_STR_SoinNailFacing = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).FS_STR_SoilNailFacing = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_STR_SoilNailFacingPermanent = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).UseSoilReinf_FS = CBool(BinaryResources.GetInt(1))
                    codes(i).Cases(j).FS_SteelStrip_Static = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_SteelStrip_Eq = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_SteelGrid_Static = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_SteelGrid_Eq = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_Geosynthetics_Static = BinaryResources.GetDouble(9)
                    codes(i).Cases(j).FS_Geosynthetics_Eq = BinaryResources.GetDouble(9)
                Else
                    codes(i).Cases(j).DivideRatEnd = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).UseFS_STR_SoinNailFacing = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_STR_SoilNailFacing = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_STR_SoilNailFacingPermanent = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).UseSoilReinf_FS = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_SteelStrip_Static = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_SteelStrip_Eq = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_SteelGrid_Static = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_SteelGrid_Eq = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_Geosynthetics_Static = CDbl(UnitConversions.GetTextToCharNew(text, position, delimiter))
                    codes(i).Cases(j).FS_Geosynthetics_Eq = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(DelimiterCode))))
                End If
                ' From GetDouble(4196) upward, DoNotUseNetWaterMethod is a delimiter-ended flag.
                ' That leaves UseGlobalMultiplierInParatie, when present, as the separator-ended
                ' last field of the case.
                If version >= BinaryResources.GetDouble(4196) Then
                    codes(i).Cases(j).DoNotUseNetWaterMethod = CBool(UnitConversions.GetTextToCharNew(text, position, delimiter))
                Else
                    codes(i).Cases(j).DoNotUseNetWaterMethod = CBool(BinaryResources.GetInt(1))
                End If
                If version >= BinaryResources.GetDouble(4068) Then
                    ' UseGlobalMultiplierInParatie ends at the DelimiterCode character and is the
                    ' last field of a case.
                    codes(i).Cases(j).UseGlobalMultiplierInParatie = CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(DelimiterCode))))
                Else
                    codes(i).Cases(j).UseGlobalMultiplierInParatie = CBool(BinaryResources.GetInt(1))
                End If
            Next
            ' Any exception here is caught and discarded, for example one from calling Clear on a
            ' PileResistanceCases that is Nothing. Parsing then continues with the next set.
            Try
                ' Only sets read from text at or below GetDouble(3231) have their pile resistance
                ' cases rebuilt. For newer versions the list is left untouched.
                If version <= BinaryResources.GetDouble(3231) Then
                    codes(i).PileResistanceCases.Clear()
                    For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                        ' Every rebuilt entry is constructed from the same GetInt(1) argument,
                        ' with the count taken from the GetInt(1) to GetInt(3) loop.
                        codes(i).PileResistanceCases.Add(New PileResistanceFactors(BinaryResources.GetInt(1)))
                    Next
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

End Module
