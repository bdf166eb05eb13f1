Partial Module SoilReinforcement
    ''' <summary>
    ''' Reads one support record out of text, starting at startIndex, and writes each field straight
    ''' into the caller's target. It returns the index just past the last character it consumed, so
    ''' a caller can read several records back to back from one string. Fields are split by
    ''' separator, and a "?" closes each group of fields. The version argument decides which later
    ''' fields exist in the text. Fields that are absent either get the defaults set below or keep
    ''' whatever target already held.
    ''' </summary>
    Function StringToSupport(ByRef text As String, ByVal startIndex As Int32, ByRef target As Support, ByRef separator As String, ByRef version As Double) As Integer

        ' Every GetTextToChar call below takes this as the last index it may read.
        Dim lastIndex As Integer = text.Length - 1

        Dim position As Int32 = startIndex
        Dim token As String

        ' After each value is converted, the cursor moves on by the length of the value's ToString
        ' text plus one separator. The text must therefore hold each number in the same form
        ' ToString gives it. For example, an integer 12 moves the cursor by 2 + 1 = 3.
        target.Type = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Type.ToString
        position += token.Length + 1

        target.Index = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Index.ToString
        position += token.Length + 1
        'SupportNodeIndex
        target.WallIndex = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
        ' WallIndex ends the first "?" group, so the cursor moves past the token by two characters
        ' instead of one.
        token = target.WallIndex.ToString
        position += token.Length + 2

        ' Angle keeps the raw token, so the cursor moves by the length of the text as stored
        ' rather than by the converted value's length.
        token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
        target.Angle = CDbl(token)
        position += token.Length + 1


        target.Spacing = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Spacing.ToString
        position += token.Length + 1
        target.BaseOffset = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.BaseOffset.ToString
        position += token.Length + 1
        target.Elevation = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Elevation.ToString
        position += token.Length + 1

        target.Lfix = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Lfix.ToString
        position += token.Length + 1

        target.Lfree = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.Lfree.ToString
        position += token.Length + 1

        target.LuH = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.LuH.ToString
        position += token.Length + 1
        target.LuV = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.LuV.ToString
        position += token.Length + 1

        ' A Boolean renders as "True" or "False", so this step moves the cursor by 4 + 2 = 6 or 5
        ' + 2 = 7, because it also closes a "?" group.
        target.UseCustomUnbraced = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
        token = target.UseCustomUnbraced.ToString
        position += token.Length + 2
        target.EA = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.EA.ToString
        position += token.Length + 1
        target.EI = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
        token = target.EI.ToString
        position += token.Length + 1
        ' Kx closes the group of stiffness values (EA, EI, Kx).
        target.Kx = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
        token = target.Kx.ToString
        position += token.Length + 2

        ' Files from version 203 on read WallIndex again here, which replaces the value read in
        ' the first group. WallIndexEnd then closes this pair.
        If version >= 203 Then
            target.WallIndex = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.WallIndex.ToString
            position += token.Length + 1

            target.WallIndexEnd = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
            token = target.WallIndexEnd.ToString
            position += token.Length + 2

            ' Angle-plane, FSP limits, rotational and translational stiffness form one group,
            ' closed by TranslationalStiffness.
            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.AnglePlane = CDbl(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.FSP_MAX = CDbl(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.FSP_MIN = CDbl(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.kROT = CDbl(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.TranslationalStiffness = CDbl(token)
            position += token.Length + 2

        End If

        ' The material-stiffness group exists only from version 204. Older files get fixed
        ' defaults instead, with MatType set to 1 and the other three fields to zero or false.
        If version >= 204 Then


            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.UseMaterialStiff = CBool(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.ELPL_stiff = CDbl(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
            target.MatType = CInt(token)
            position += token.Length + 1

            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.MatIndex = CInt(token)
            position += token.Length + 2

        Else
            target.UseMaterialStiff = 0
            target.ELPL_stiff = 0
            target.MatType = 1
            target.MatIndex = 0
        End If

        ' The stored number is the highest stage index, not the number of stages. A value of 2
        ' means stages 0, 1 and 2, so every per-stage array gets three elements and the loop runs
        ' three times.
        Dim stageCount As Int32 = CInt(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
        token = stageCount.ToString
        position += token.Length + 2

        ' -1 is allowed and gives empty arrays with no loop passes. A count larger than the
        ' characters left cannot fit in the text. For example, with text length 100, position 90
        ' and stageCount 12, 12 > 10, so the record is rejected before any array is resized.
        If stageCount < -1 OrElse stageCount > text.Length - position Then
            Throw New FormatException("Invalid stage count in support data.")
        End If

        ' ReDim Preserve keeps any elements target already holds up to the new upper bound.
        ' Elements beyond the old size start at their type's default value.
        ReDim Preserve target.AutoLength(stageCount)
        ReDim Preserve target.AxialForces(stageCount)
        ReDim Preserve target.FxBasic(stageCount)
        ReDim Preserve target.Depth(stageCount)
        ReDim Preserve target.DisplacementsEnd(stageCount)
        ReDim Preserve target.Prestress(stageCount)
        ReDim Preserve target.IsActive(stageCount)
        ReDim Preserve target.IsFixedatEnd(stageCount)
        ReDim Preserve target.IsFixedatWall(stageCount)
        ReDim Preserve target.IsPrestressed(stageCount)
        ReDim Preserve target.Pall(stageCount)
        ReDim Preserve target.Pthermal(stageCount)

        ReDim Preserve target.PallGEO(stageCount)
        ReDim Preserve target.PallSTR(stageCount)
        ReDim Preserve target.Prestress(stageCount)
        ReDim Preserve target.Pult(stageCount)
        ReDim Preserve target.PultGEO(stageCount)
        ReDim Preserve target.PultSTR(stageCount)
        ReDim Preserve target.ResultsExist(stageCount)
        ReDim Preserve target.LiveLoads(stageCount)
        ReDim Preserve target.StressCheck(stageCount)
        ReDim Preserve target.ThermalE(stageCount)
        ReDim Preserve target.Temperature(stageCount)
        ReDim Preserve target.PaccidentH(stageCount)
        ReDim Preserve target.PaccidentY(stageCount)
        ReDim Preserve target.TreatSlabAsPlug(stageCount)


        ' Each pass reads one stage's fields in a fixed order. The version checks inside only
        ' decide whether a field is present; they do not change the order of the fields that are
        ' present.
        For i As Integer = 0 To stageCount
            target.AutoLength(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.AutoLength(i).ToString
            position += token.Length + 1
            target.AxialForces(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.AxialForces(i).ToString
            position += token.Length + 1
            target.Prestress(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.Prestress(i).ToString
            position += token.Length + 1
            target.IsActive(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.IsActive(i).ToString
            position += token.Length + 1
            target.IsFixedatEnd(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.IsFixedatEnd(i).ToString
            position += token.Length + 1
            target.IsFixedatWall(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.IsFixedatWall(i).ToString
            position += token.Length + 1
            target.IsPrestressed(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.IsPrestressed(i).ToString
            position += token.Length + 1
            target.Pall(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.Pall(i).ToString
            position += token.Length + 1

            target.PallGEO(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.PallGEO(i).ToString
            position += token.Length + 1
            target.PallSTR(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.PallSTR(i).ToString
            position += token.Length + 1
            ' Prestress takes a second slot in each stage, so the value kept is this one,
            ' replacing the one read earlier in the same pass.
            target.Prestress(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.Prestress(i).ToString
            position += token.Length + 1
            target.Pult(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.Pult(i).ToString
            position += token.Length + 1

            target.PultGEO(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.PultGEO(i).ToString
            position += token.Length + 1
            target.PultSTR(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.PultSTR(i).ToString
            position += token.Length + 1
            target.LiveLoads(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.LiveLoads(i).ToString
            position += token.Length + 1

            target.ResultsExist(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
            token = target.ResultsExist(i).ToString
            position += token.Length + 1
            ' ThermalE sits before the version 205–207 fields in the layout, even though it
            ' appeared at version 227. A file between 205 and 226 has TreatSlabAsPlug right after
            ' ResultsExist.
            If version >= 227 Then
                token = UnitConversions.GetTextToChar(text, position, lastIndex, separator, True)
                target.ThermalE(i) = CDbl(token)
                position += token.Length + 1
            Else
                target.ThermalE(i) = 0
            End If

            If version >= 205 Then

                target.TreatSlabAsPlug(i) = CBool(UnitConversions.GetTextToChar(text, position, lastIndex, separator, True))
                token = target.TreatSlabAsPlug(i).ToString
                position += token.Length + 1

            Else
                target.TreatSlabAsPlug(i) = 0
            End If
            If version >= 206 Then


                ' No explicit cursor advance follows the GetTextToCharNew calls, so moving
                ' position is left to that routine, which receives position directly.
                target.PaccidentH(i) = UnitConversions.GetTextToCharNew(text, position, separator)
                target.PaccidentY(i) = UnitConversions.GetTextToCharNew(text, position, separator)

            Else
                target.PaccidentH(i) = 0
                target.PaccidentY(i) = 0
            End If

            If version >= 207 Then
                target.Temperature(i) = UnitConversions.GetTextToCharNew(text, position, separator)

            Else
                target.Temperature(i) = 0

            End If

            ' StressCheck closes each stage's "?" group, so the next pass, or the fields after the
            ' loop, start two characters past it.
            target.StressCheck(i) = CDbl(UnitConversions.GetTextToChar(text, position, lastIndex, "?", True))
            token = target.StressCheck(i).ToString
            position += token.Length + 2
        Next

        ' From here on, each version step adds a single field. When the field is absent, a default
        ' is put in its place.
        If version >= 208 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.Rfix = CDbl(token)
            position += token.Length + 2
        Else
            ' Rfix has to be settled before StiffAdjustPercent, which falls back to it for files
            ' older than 221.
            target.Rfix = BinaryResources.GetDouble(87)
        End If

        If version >= 209 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.UseElastoPlastic = CBool(token)
            position += token.Length + 2
        Else
            ' An older file is marked elastoplastic only when its type matches this resource value
            ' and ELPL_stiff is positive. ELPL_stiff is forced to zero below version 204, so only
            ' versions 204 to 208 can set the flag here. Otherwise target keeps its previous
            ' UseElastoPlastic.
            If target.Type = BinaryResources.GetInt(16) Then
                If target.ELPL_stiff > 0 Then
                    target.UseElastoPlastic = 1
                End If
            End If


        End If

        If version >= 210 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.IsPermanent = CBool(token)
            position += token.Length + 2
        Else
            ' Before version 210, permanence follows from the support type alone.
            If target.Type = BinaryResources.GetInt(2) Then
                target.IsPermanent = 1
            Else
                target.IsPermanent = 0
            End If

        End If

        If version >= 211 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.MomentEffective = CDbl(token)
            position += token.Length + 2
        Else
            target.MomentEffective = BinaryResources.GetDouble(88)
        End If
        ' There is no else branch, so a file older than 212 leaves target's existing
        ' IsHelicalAnchor unchanged.
        If version >= 212 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.IsHelicalAnchor = CBool(token)
            position += token.Length + 2
        End If

        If version >= 213 Then
            token = UnitConversions.GetTextToChar(text, position, lastIndex, "?", True)
            target.AllowTension = CBool(token)
            position += token.Length + 2
        Else
            target.AllowTension = 0
        End If

        ' Wale-beam indices are read only after version 228. Earlier files use -1 for both, which
        ' marks them as unset. The second index ends at the resource character rather than at
        ' separator.
        If version <= 228 Then
            target.WaleBeamIndex = -1
            target.WaleBeamIndexEnd = -1
        Else
            target.WaleBeamIndex = CInt(UnitConversions.GetTextToCharNew(text, position, separator))
            target.WaleBeamIndexEnd = CInt(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        End If



        If version >= 215 Then
            ' Versions 215 to 218 each read a single field. The cursor moves inside
            ' GetTextToCharNew as it does above.
            target.IsSlave = CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.IsSlave = 0
        End If

        If version >= 216 Then
            ' This call passes no delimiter, so GetTextToCharNew uses its own default to find the
            ' end of the field.
            target.Position = CInt(UnitConversions.GetTextToCharNew(text, position))
        Else
            target.Position = 0
        End If

        If version >= 217 Then
            ' The heel-block flag and its connection index are stored as a pair. Both reset to
            ' zero in older files.
            target.IsConnectedToHeelBlock = CBool(UnitConversions.GetTextToCharNew(text, position, separator))
            target.HeelBlockConnectionIndex = CInt(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.IsConnectedToHeelBlock = 0
            target.HeelBlockConnectionIndex = 0
        End If

        If version >= 218 Then
            target.IncludeSecondaryPY = CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.IncludeSecondaryPY = 0
        End If

        If version >= 229 Then

            ' The section type may be stored as a word or as a number. "single" in any case gives
            ' 1 and "double" gives 0. Any other text goes through CInt, so "2" gives 2, and
            ' non-numeric text raises InvalidCastException.
            Dim sectionText As String = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            If sectionText.ToUpper = "SINGLE" Then
                target.StrutSectionType = 1
            ElseIf sectionText.ToUpper = "DOUBLE" Then
                target.StrutSectionType = 0
            Else
                target.StrutSectionType = CInt(sectionText)
            End If


        Else
            target.StrutSectionType = 0
        End If

        ' This version-207 field is read here, after the version-229 section type, because its
        ' place in the layout is fixed. Files without it get a factor of 1.
        If version >= 207 Then



            target.BetaTemp = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.BetaTemp = 1
        End If



        If version >= 220 Then


            target.AdjustStiffness = CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.AdjustStiffness = 0
        End If

        If version >= 221 Then


            target.StiffAdjustPercent = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            ' Files older than 221 copy the Rfix value settled above.
            target.StiffAdjustPercent = target.Rfix
        End If

        If version >= 222 Then
            ' Reaction sharing defaults to off, with -1 as the shared support index.
            target.ShareReactionload = CBool(UnitConversions.GetTextToCharNew(text, position, separator))
            target.SharedSupportIndex = CInt(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        Else
            target.ShareReactionload = 0
            target.SharedSupportIndex = -1
        End If
        ' Tag, the base-spring fields and ReleaseSlabVerticalEnds have no else branches. Older
        ' files leave those members of target as they were.
        If version >= 223 Then
            target.Tag = CStr(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        End If


        If version >= 224 Then
            target.BaseSpringMethod = CInt(UnitConversions.GetTextToCharNew(text, position, separator))
            target.BaseSubgradeReaction = CDbl(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        End If



        ' For the support type matching this resource value, a pile is built with one section
        ' covering the whole length. With Lfix 6 and Lfree 2, the section is Lsection(8, 0). The
        ' pile also copies the free length, fixed length and angle. This step runs after all the
        ' length fields are read, so it sees their final values.
        If target.Type = BinaryResources.GetInt(18) Then
            Dim totalLength As Double = target.Lfix + target.Lfree
            Dim section As New HelixPile.Lsection(totalLength, 0)
            target.Footing.Element.MyPile.GeneralType = 0
            target.Footing.Element.MyPile.Lfree = target.Lfree
            target.Footing.Element.MyPile.Lfix = target.Lfix
            target.Footing.Element.MyPile.Angle = target.Angle
            target.Footing.Element.MyPile.Li.Add(section)

            ' The detailed section is reset only after the new section has been added to Li.
            target.Footing.ResetDetailedSection(CountryLookup.Project3D)

        End If
        ' The version-225 fields are written into the pile held by Footing, not into the support
        ' itself. The third field is a Boolean that becomes plug condition 1 or 0.
        If version >= 225 Then
            target.Footing.Element.MyPile.PileInstallMethod = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            target.Footing.Element.MyPile.PrecastTypeDriven = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            If CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))) Then
                target.Footing.Element.MyPile.PileTipPlugCondition = 1
            Else
                target.Footing.Element.MyPile.PileTipPlugCondition = 0
            End If
        End If
        If version >= 226 Then
            target.ReleaseSlabVerticalEnds = CBool(UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24))))
        End If

        ' position now points just past the last field read, which is where the next record
        ' starts.
        Return position

    End Function

End Module
