Partial Module WallDesign

    ''' <summary>
    ''' Reads one wall back from Data, starting at startindex, into Wall and BaseWall, field by
    ''' field. It returns the cursor just past the last field consumed, so the caller can read
    ''' whatever follows. A block gated by Version either reads its fields or, in most cases,
    ''' assigns fixed defaults, and the read order must match the written layout. UserBeams receives
    ''' the fa values, and DeepEx supplies the unit system, general info for slabs and new tags.
    ''' </summary>
    Public Function StringToWall(ByRef Data As String, ByVal startindex As Integer, ByRef Wall As Wall, ByVal Version As Double, ByRef delimiter As String, ByRef CollectionLenght As Integer, ByVal RestoreTags As Boolean, ByRef BaseWall As RetainingWall, ByRef UserBeams As List(Of StageSettings), ByRef DeepEx As ProjectModel) As Integer
        Dim I As Integer
        Dim Length As Integer
        Dim Str As String
        Dim index As Integer
        'for backwards compatibility
        Length = Data.Length - 0
        ' index is the running cursor. Length bounds each GetTextToChar read and the count clamps
        ' below.
        index = startindex
        ' Fields ended by WallBeta.DELIMITER move the cursor past the text and
        ' WallBeta.DELIMITER_Length. Fields ended by delimiter move it only by the text length.
        Wall.Name = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
        Str = Wall.Name.ToString
        index = index + Str.Length + WallBeta.DELIMITER_Length
        'end for backwards compat
        BaseWall.X = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.X.ToString
        index = index + Str.Length + 0

        BaseWall.Top = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.Top.ToString
        index = index + Str.Length + 0

        Wall.Econc = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Econc.ToString()
        index += Str.Length + 0

        Wall.Esteel = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Esteel.ToString()
        index += Str.Length + 0

        Wall.Fc = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Fc.ToString()
        index += Str.Length + 0

        Wall.FyRebar = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.FyRebar.ToString()
        index += Str.Length + 0

        Wall.FySteel = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.FySteel.ToString()
        index += Str.Length + 0

        BaseWall.ELpass = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.ELpass.ToString()
        index += Str.Length + 0

        BaseWall.Nd = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.Nd.ToString()
        index += Str.Length + 0

        BaseWall.L = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.L.ToString()
        index += Str.Length + 0

        Wall.Lb = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Lb.ToString()
        index += Str.Length + 0

        Wall.S = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.S.ToString()
        index = index + Str.Length + 0

        Wall.Sact = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Sact.ToString()
        index = index + Str.Length + 0

        Wall.Spass = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = Wall.Spass.ToString()
        index = index + Str.Length + 0

        Str = GetTextToChar(Data, index, Length, delimiter, 0)
        BaseWall.UseElPass = Str
        index = index + Str.Length + 0

        Str = GetTextToChar(Data, index, Length, delimiter, 0)
        Wall.WallType = Str
        index = index + Str.Length + 0

        ' Width closes the first data line, so its read stops at WallBeta.DELIMITER instead of
        ' delimiter.
        Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
        Wall.Width = Str
        index = index + Str.Length + WallBeta.DELIMITER_Length

        BaseWall.DFrictionType = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.DFrictionType.ToString()
        index = index + Str.Length + 0

        BaseWall.DFR = GetTextToChar(Data, index, Length, delimiter, 0)
        Str = BaseWall.DFR.ToString()
        index = index + Str.Length + 0

        BaseWall.DFRP = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
        Str = BaseWall.DFRP.ToString()
        index = index + Str.Length + WallBeta.DELIMITER_Length

        ' Text below Version 15 has no Y line, and BaseWall.Y keeps its value on entry.
        ' UseReinforcement below is treated the same way below 280.
        If Version >= 15 Then 'for backwards compata
            BaseWall.Y = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Str = BaseWall.Y.ToString()
            index = index + Str.Length + WallBeta.DELIMITER_Length
        End If

        If Version >= 280 Then
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.UseReinforcement = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
        End If

        ' Version 254 and earlier hold one slab with no count line. Diaphragm and Offsets are kept
        ' with Preserve up to index 1, that slab's offset is BaseWall.L read above, and
        ' StringToSlab returns the cursor after the slab.
        If Version <= 254 Then
            ReDim Preserve Wall.Diaphragm(1)
            ReDim Preserve Wall.Offsets(1)
            Wall.Offsets(1) = BaseWall.L
            index = StringToSlab(Data, index, Wall.Diaphragm(1), delimiter, Version, DeepEx.GeneralInfo)
            If Version >= 281 Then
                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(1).IsSpiral = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(1).ShearRebar.Name = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(1).ShearRebar.SteelArea = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(1).ShearRebar.Diameter = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(1).ShearSpacingHorizontal = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
                Wall.Diaphragm(1).ShearSpacingVertical = Str
                index = index + Str.Length + WallBeta.DELIMITER_Length
            End If
        Else
            ' Newer text first gives a slab count and the UseMultipleSlabs flag on one line.
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            I = Str
            index = index + Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.UseMultipleSlabs = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length

            ' The count is clamped to the characters left, so a damaged count cannot drive the
            ' loop far past Data. For example, 500 with 120 characters remaining reads at most 120
            ' slabs. The arrays keep index 0 and fill 1 to I.
            If I > Length - index Then I = Length - index
            ReDim Preserve Wall.Diaphragm(I + 0)
            ReDim Preserve Wall.Offsets(I + 0)
            ' Each slab is preceded by its offset line and followed by a line of six shear fields.
            For index1 = 1 To I
                Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
                Wall.Offsets(index1) = CDbl(Str)
                index = index + Str.Length + WallBeta.DELIMITER_Length

                index = StringToSlab(Data, index, Wall.Diaphragm(index1), delimiter, Version, DeepEx.GeneralInfo)
                ' For type 0 sections, web thickness and flange width both end at the larger of
                ' the two. For example, web 0.6 and flange 0.8 both become 0.8.
                If Wall.Diaphragm(index1).Type = 0 Then
                    If Wall.Diaphragm(index1).WebThickness < Wall.Diaphragm(index1).FlangeWidth Then
                        Wall.Diaphragm(index1).WebThickness = Wall.Diaphragm(index1).FlangeWidth
                    Else
                        Wall.Diaphragm(index1).FlangeWidth = Wall.Diaphragm(index1).WebThickness
                    End If
                End If

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(index1).IsSpiral = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(index1).ShearRebar.Name = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(index1).ShearRebar.SteelArea = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(index1).ShearRebar.Diameter = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, delimiter, 0)
                Wall.Diaphragm(index1).ShearSpacingHorizontal = Str
                index = index + Str.Length + 0

                Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
                Wall.Diaphragm(index1).ShearSpacingVertical = Str
                index = index + Str.Length + WallBeta.DELIMITER_Length
            Next
        End If
        index = StringToSheetPile(Data, index, Wall.Sheet, delimiter, Version)
        index = StringToSteelBeam(Data, index, Wall.Beam, delimiter, Version)
        ' DES takes the Section that StringToSteelBeam just filled.
        Wall.Beam.DES = Wall.Beam.Section
        ' Before 282 no user beams are stored, and one beam at index 1 is built with zero modulus
        ' and inertia. It spans from BaseWall.Top down by BaseWall.L, so Top 10 and L 12 give Zbot
        ' -2.
        If Version < 282 Then
            ReDim Wall.UserBeams(1)
            Wall.UserBeams(1).ElasticModulus = 0.0#
            Wall.UserBeams(1).ERC1 = 1
            Wall.UserBeams(1).ERC2 = 1
            Wall.UserBeams(1).MomentOfInertia = 0.0#

            Wall.UserBeams(1).Ztop = BaseWall.Top
            Wall.UserBeams(1).Zbot = BaseWall.Top - BaseWall.L
        Else
            ' Newer text gives a count line, clamped like the slab count. The array is reallocated
            ' without Preserve, so earlier beams are dropped, and StringToUserBeam fills indices 1
            ' to I.
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            I = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
            If I > Length - index Then I = Length - index
            ReDim Wall.UserBeams(I + 0)

            For index1 = 1 To I
                index = StringToUserBeam(Data, index, Wall.UserBeams(index1), Version, delimiter)
            Next
        End If

        If Version >= 283 Then
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.SP_ClaysIgnore = Str
            index = index + Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.SP_ClaysM = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.SP_ClaysIgnore = True
            Wall.SP_ClaysM = 0.5
        End If
        ' From 284 one extra line is present; it is read only to move the cursor and its value is
        ' not kept.
        If Version >= 284 Then
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            index = index + Str.Length + WallBeta.DELIMITER_Length
        End If
        ' Up to 285 unit weights are not stored and come from the project unit system. Systems
        ' other than 0 and 1 leave gConc and gSteel unchanged.
        If Version <= 285 Then
            Select Case DeepEx.GeneralInfo.UnitSystem
                Case 0
                    Wall.gConc = 24.0#
                    Wall.gSteel = 78.5
                Case 1
                    Wall.gConc = 0.15
                    Wall.gSteel = 0.49
            End Select
        Else
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.gConc = Str
            index = index + Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.gSteel = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
        End If


        ' From here each block reads its fields once Version reaches the gate and otherwise
        ' assigns fixed defaults, so text missing a block always yields the same values.
        If Version < 290 Then 'for backwards compata
            BaseWall.adhesionPer = 0.5
        Else
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            BaseWall.adhesionPer = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
        End If
        If Version >= 292 Then

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.FcTP = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.UsePlainConcrete = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.FcTP = 2000.0
            Wall.UsePlainConcrete = 1
        End If

        If Version >= 293 Then

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.FillWConcrete = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        Else
            Wall.FillWConcrete = 1
        End If

        If Version >= 294 Then

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.UsePipeThread = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.ThreadReduce = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.UsePipeThread = True
            Wall.ThreadReduce = 0.087
        End If

        ' Below 295 the three material indices are not assigned here and keep their values on
        ' entry.
        If Version >= 295 Then

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.SteelMatIndex = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.ConcMatIndex = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.ConcSteelIndex = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        End If

        If Version >= 296 Then
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            BaseWall.FIX_ROT_bot = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            BaseWall.FIX_ROT_top = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            BaseWall.FIX_TR_bot = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            BaseWall.FIX_TR_top = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        Else
            BaseWall.FIX_ROT_bot = 0
            BaseWall.FIX_ROT_top = 0
            BaseWall.FIX_TR_bot = 0
            BaseWall.FIX_TR_top = 0
        End If

        'lagging
        If Version >= 297 Then
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.LagType = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.LagPosition = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.LagIndex_Conc = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.LagIndex_Timber = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.CapThickness = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        Else
            Wall.LagType = 1
            Wall.LagPosition = 1
            Wall.LagIndex_Conc = 1
            Wall.LagIndex_Timber = 1
            Wall.CapThickness = 50.0
        End If
        If Version >= 298 Then

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.ConcreteEffectI = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        Else
            Wall.ConcreteEffectI = 24.0
        End If
        If Version >= 299 Then

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.LxUnbraced_Subgrade = Str
            index += Str.Length + WallBeta.DELIMITER_Length

        Else
            Wall.LxUnbraced_Subgrade = 3.0
        End If


        ' These gates are lower numbers than the ones above, yet they are read later. The read
        ' order follows the text layout, not the version numbers, and reordering would shift every
        ' later field.
        If Version >= 255 Then
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.UsePileOffset = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.PileOffset = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.PileOffsetRigidBehavior = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.PileOffsetStiffnessFactor = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.UsePileOffset = 1
            Wall.PileOffset = 50.0
            Wall.PileOffsetStiffnessFactor = 50.0
            Wall.PileOffsetRigidBehavior = 1
        End If
        If Version >= 256 Then
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            BaseWall.adhesionPerSu = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            BaseWall.adhesionPerSu = 50.0
        End If

        If Version > 212 Then
            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.UseCover = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.UseCover = 1
        End If

        'traverse array of fa
        If Version <= 300 Then
            ' For 300 and earlier no fa values are stored. UserBeams entries 1 to CollectionLenght
            ' are zeroed, or only entry 1 when CollectionLenght is below 1. The list must hold
            ' more entries than that index, or the indexer throws.
            If CollectionLenght >= 1 Then
                For index1 = 1 To CollectionLenght
                    UserBeams(index1).fa = 0
                Next
            Else
                UserBeams(1).fa = 0
            End If
        Else

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            I = Str
            index = index + Str.Length + WallBeta.DELIMITER_Length
            ' The count is clamped as for slabs and user beams.
            If I > Length - index Then I = Length - index
            If I >= 1 Then
                For index1 = 1 To I

                    Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
                    ' Values whose index is beyond the list are read but dropped, so the cursor
                    ' still passes them and later fields stay aligned. Entry 0 of the list is
                    ' never set here.
                    If index1 < UserBeams.Count Then
                        UserBeams(index1).fa = Str
                    End If
                    index = index + Str.Length + WallBeta.DELIMITER_Length

                Next
            End If
        End If

        If Version >= 259 Then
            Str = GetTextToChar(Data, index, Length, delimiter, 0)
            Wall.UseDoubleChannel = Str
            index += Str.Length + 0

            Str = GetTextToChar(Data, index, Length, WallBeta.DELIMITER, 0)
            Wall.ChannelOffset = Str
            index += Str.Length + WallBeta.DELIMITER_Length
        Else
            Wall.UseDoubleChannel = 1
            Wall.ChannelOffset = 50.0
        End If

        If Version >= 215 Then
            ' From here fields are read with UnitConversions.GetTextToCharNew, which is handed
            ' index directly, and this method has no separate advance step after it.
            BaseWall.IsSlave = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            BaseWall.IsSlave = 1
        End If


        'intermediate values
        Wall.Swater = Wall.Sact

        ' Up to 301 the class index is derived from the wall by
        ' WallTypeClass.DetermineWallTypeClassInteger. It runs after WallType and the sections
        ' have been read, and the pipe and pile flags are zeroed.
        If Version <= 301 Then
            Dim WG As New WallTypeClass
            Wall.WallTypeClassIndex = WG.DetermineWallTypeClassInteger(Wall)
            Wall.PipeIsCustom = 0
            Wall.PileType = 0
        Else
            Wall.WallTypeClassIndex = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.PipeIsCustom = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.PileType = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        End If
        ' Before 262, Swater keeps the copy of Sact assigned above.
        If Version >= 262 Then
            Wall.Swater = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        End If
        If Version >= 263 Then
            Wall.PipesIncludeConcreteCap = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            Wall.PipesIncludeConcreteCap = True
        End If

        ' From 253 a separate combined sheet and its extra data follow; older text takes the
        ' combined sheet from Sheet.
        If Version >= 253 Then

            index = StringToSheetPile(Data, index, Wall.CombinedSheet, delimiter, Version)
            CombinedSheetPileAdditionalData_FromString(Data, Wall.CombinedSheetData, Version, delimiter, index)

        Else
            Wall.CombinedSheet = Wall.Sheet

        End If

        ' This call runs for every Version; StringToToleranceLimits receives Version itself.
        StringToToleranceLimits(Data, BaseWall.Anchorage, delimiter, Version, index, DeepEx.GeneralInfo)
        ' An existing Lag_Settings is reused when the text holds one. For older text it is
        ' replaced by a new default instance.
        If Version >= 265 Then
            If Wall.Lag_Settings Is Nothing Then Wall.Lag_Settings = New LaggingSettings
            Wall.Lag_Settings.FromString(Data, delimiter, index, Version)
        Else
            Wall.Lag_Settings = New LaggingSettings
        End If
        If Version >= 266 Then
            Wall.Secant_EmptyPile_Different = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.Secant_EmptyPile_Size = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            ' Defaults here and below copy members read earlier (Width, DFR, DFRP, FySteel), so
            ' those reads must come first.
            Wall.Secant_EmptyPile_Different = False
            Wall.Secant_EmptyPile_Size = Wall.Width
        End If

        If Version >= 267 Then
            Wall.UnreinforcedConcMatIndex = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            Wall.UnreinforcedConcMatIndex = -1
        End If

        'multiple empty piles in secant
        If Version >= 268 Then
            Wall.Secant_MultipleEmptyPiles = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.Secant_NemptyPiles = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            Wall.Secant_MultipleEmptyPiles = False
            Wall.Secant_NemptyPiles = 0
        End If


        If Version >= 269 Then
            BaseWall.OptUseDifferentActiveDelta = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            BaseWall.DFR_A = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            BaseWall.DFR_AP = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)

        Else

            BaseWall.OptUseDifferentActiveDelta = False
            BaseWall.DFR_A = BaseWall.DFR
            BaseWall.DFR_AP = BaseWall.DFRP
        End If

        Wall.IsCombined = False
        If Version >= 270 Then
            Wall.IsCombined = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)

        End If
        If Version >= 271 Then
            Wall.Lag_SteelFy = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.Lag_SteelT = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            Wall.Lag_SteelFy = Wall.FySteel
            Wall.Lag_SteelT = 20.0
        End If

        ' MyBoxSheet is always replaced by a new instance, so its previous contents are lost even
        ' below 272.
        Wall.MyBoxSheet = New SheetPile()
        If Version >= 272 Then
            Wall.MyBoxSheet.FromString(Data, delimiter, index, Version)
        End If

        ' TimberMatIndex and ID get defaults first and are overwritten only when the text holds
        ' them.
        Wall.TimberMatIndex = 1
        If Version >= 273 Then
            Wall.TimberMatIndex = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        End If

        Wall.ID = -1
        If Version >= 274 Then
            Wall.ID = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        End If

        ' Below 275, HasReinforcedSecondaryPile and SecondaryPile are not touched and keep their
        ' values on entry.
        If Version >= 275 Then
            Wall.HasReinforcedSecondaryPile = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
            index = StringToSlab(Data, index, Wall.SecondaryPile, delimiter, Version, DeepEx.GeneralInfo)
        End If

        If Version >= 276 Then
            BaseWall.BaseDeltaPercent = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            BaseWall.BaseDeltaPercent = 0.5

        End If
        If Version >= 277 Then
            BaseWall.WallIsInclined = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            BaseWall.BetaWall = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            BaseWall.WallIsInclined = False
            BaseWall.BetaWall = 0.0

        End If
        ' Tag is cleared first. Text older than 278 has no tag, and with RestoreTags the project
        ' supplies the next section tag.
        Wall.Tag = ""
        If Version >= 278 Then
            Wall.Tag = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        Else
            If RestoreTags Then
                Wall.Tag = DeepEx.SetNextWallSectionTag()
            End If
        End If

        ' Only text newer than 302 holds the two GFRP fields; older text turns GFRP off with index
        ' 0.
        If Version <= 302 Then
            Wall.UseGFRP = 0
            Wall.GFRPmatIndex = 0
        Else

            Wall.UseGFRP = UnitConversions.GetTextToCharNew(Data, index, delimiter)
            Wall.GFRPmatIndex = UnitConversions.GetTextToCharNew(Data, index, WallBeta.DELIMITER)
        End If


        ' The returned cursor marks where the caller continues reading.
        Return index
    End Function

End Module
