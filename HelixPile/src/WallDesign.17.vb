Partial Module WallDesign

    ''' <summary>
    ''' Appends one wall to a as text lines, reading from b, e and f; c goes between fields on a
    ''' line and vbCrLf ends each line. Past the fixed head, each block is written only when d
    ''' reaches its own BinaryResources threshold, so this field order is the order a reader must
    ''' consume. Several members of b are created, resized or reassigned along the way, so the
    ''' caller's wall can change.
    ''' </summary>
    Public Sub WallToString(ByRef a As String, ByRef b As Wall, ByRef c As String, ByRef d As Double, ByRef e As WallAnalysis.RetainingWall, ByRef f As List(Of StageListHelpers.StageSettings))

        If b.Name Is Nothing Then b.Name = ""

        Dim i, ii As Integer
        ' These copies are taken before the block below may reassign b.WallType and
        ' b.WallTypeClassIndex. The written wall type and class index therefore come from the
        ' values on entry, while TempSheet is the sheet that the sheet block writes.
        Dim TempWallType As Integer = b.WallType
        Dim TempPipeType As Integer = b.WallTypeClassIndex
        Dim TempSheet As SheetPileTools.SheetPileSection = b.Sheet


        ' Below the GetDouble(253) threshold, a type 8 wall is changed on the caller's object and
        ' its CombinedSheet is written in place of Sheet. At such d the separate CombinedSheet
        ' block near the end is not written.
        If b.WallType = 8 And d < BinaryResources.GetDouble(253) Then
            b.WallType = 1
            b.WallTypeClassIndex = 7
            TempSheet = b.CombinedSheet
        End If


        ' The name fills the first line alone; the next groups share one line up to the vbCrLf
        ' after Width.
        a = a & b.Name & vbCrLf

        a &= CStr(e.X) & c & CStr(e.Top) & c & CStr(b.Econc) & c & CStr(b.Esteel) & c

        a &= CStr(b.Fc) & c & CStr(b.FyRebar) & c & CStr(b.FySteel) & c

        a &= CStr(e.ELpass) & c & CStr(e.Nd) & c & CStr(e.L) & c & CStr(b.Lb) & c

        a &= CStr(b.S) & c & CStr(b.Sact) & c & CStr(b.Spass) & c

        a &= CStr(e.UseElPass) & c & CStr(TempWallType) & c & CStr(b.Width) & vbCrLf

        a &= CStr(e.DFrictionType) & c & CStr(e.DFR) & c & CStr(e.DFRP) & vbCrLf

        a = a & CStr(e.Y) & vbCrLf

        a = a & CStr(b.UseReinforcement) & vbCrLf
        ' At or below this threshold only one diaphragm is written, with no count line. ReDim
        ' without Preserve discards the existing arrays, so b ends with a single new Diaphragm(0),
        ' and Offsets(0) is taken from BinaryResources.
        If d <= BinaryResources.GetDouble(254) Then
            Try
                ReDim b.Diaphragm(0)
                ReDim b.Offsets(0)
                b.Offsets(0) = BinaryResources.GetDouble(85)
                If b.Diaphragm(0).Name = "" Then b.Diaphragm(0).Name = ""
                SlabReportHelpers.SlabToString(a, b.Diaphragm(0), c, d)
            Catch ex As Exception
                ' If writing fails, the element gets an empty name and the wall's Econc, FyRebar
                ' and Fc, and is written again.
                ReDim Preserve b.Diaphragm(0)
                b.Diaphragm(0).Name = ""
                b.Diaphragm(0).ElasticModulus = b.Econc
                b.Diaphragm(0).SteelYieldStrength = b.FyRebar
                b.Diaphragm(0).ConcreteStrength = b.Fc
                SlabReportHelpers.SlabToString(a, b.Diaphragm(0), c, d)
            End Try

            ' The shear reinforcement of each slab follows it on a line of its own.
            a &= CStr(b.Diaphragm(0).IsSpiral) & c & b.Diaphragm(0).ShearRebar.Name & c & CStr(b.Diaphragm(0).ShearRebar.SteelArea) & c & CStr(b.Diaphragm(0).ShearRebar.Diameter) & c & CStr(b.Diaphragm(0).ShearSpacingHorizontal) & c & CStr(b.Diaphragm(0).ShearSpacingVertical) & vbCrLf
        Else
            ' The header holds the upper bound, not the count, so three diaphragms give "2" and
            ' the loop writes three offset, slab and shear groups. Offsets is resized to the same
            ' bound so each diaphragm has an offset.
            ii = b.Diaphragm.GetUpperBound(0)

            ReDim Preserve b.Offsets(ii)
            a &= CStr(ii) & c & CStr(b.UseMultipleSlabs) & vbCrLf
            For i = 0 To ii
                a = a & CStr(b.Offsets(i)) & vbCrLf
                Try
                    If b.Diaphragm(i).Name = "" Then b.Diaphragm(i).Name = ""
                    SlabReportHelpers.SlabToString(a, b.Diaphragm(i), c, d)
                Catch ex As Exception
                    ' This is the same fallback as in the single-slab branch, applied per element.
                    ReDim Preserve b.Diaphragm(0)
                    b.Diaphragm(i).Name = ""
                    b.Diaphragm(i).ElasticModulus = b.Econc
                    b.Diaphragm(i).SteelYieldStrength = b.FyRebar
                    b.Diaphragm(i).ConcreteStrength = b.Fc
                    SlabReportHelpers.SlabToString(a, b.Diaphragm(i), c, d)
                End Try

                a &= CStr(b.Diaphragm(i).IsSpiral) & c & b.Diaphragm(i).ShearRebar.Name & c & CStr(b.Diaphragm(i).ShearRebar.SteelArea) & c & CStr(b.Diaphragm(i).ShearRebar.Diameter) & c & CStr(b.Diaphragm(i).ShearSpacingHorizontal) & c & CStr(b.Diaphragm(i).ShearSpacingVertical) & vbCrLf
            Next
        End If

        SheetPileTools.SheetPileToString(a, TempSheet, c)


        SteelBeamXml.SteelBeamToString(a, b.Beam, c, d)

        ' When UserBeams is Nothing, GetUpperBound throws and the catch creates a one-element
        ' array, so one user beam is written in that case.
        Try
            ii = b.UserBeams.GetUpperBound(0)
        Catch ex As Exception
            ReDim Preserve b.UserBeams(0)
            ii = 0
        End Try
        ' As for diaphragms, the count line holds the upper bound. An existing empty array gives
        ' -1, and no beams follow.
        a = a & CStr(ii) & vbCrLf
        If ii >= 0 Then
            For i = 0 To ii
                UserBeamToString(a, b.UserBeams(i), c, d)
            Next
        End If

        a &= CStr(b.SP_ClaysIgnore) & c & CStr(b.SP_ClaysM) & vbCrLf


        a = a & ""

        a &= CStr(b.gConc) & c & CStr(b.gSteel) & vbCrLf


        a = a & CStr(e.adhesionPer) & vbCrLf

        a &= CStr(b.FcTP) & c & CStr(b.UsePlainConcrete) & vbCrLf

        a = a & CStr(b.FillWConcrete) & vbCrLf

        a &= CStr(b.UsePipeThread) & c & CStr(b.ThreadReduce) & vbCrLf

        a &= CStr(b.SteelMatIndex) & c & CStr(b.ConcMatIndex) & c & CStr(b.ConcSteelIndex) & vbCrLf


        a &= CStr(e.FIX_ROT_bot) & c & CStr(e.FIX_ROT_top) & c & CStr(e.FIX_TR_bot) & c & CStr(e.FIX_TR_top) & vbCrLf


        a &= CStr(b.LagType) & c & CStr(b.LagPosition) & c & CStr(b.LagIndex_Conc) & c & CStr(b.LagIndex_Timber) & c & CStr(b.CapThickness) & vbCrLf

        a = a & CStr(b.ConcreteEffectI) & vbCrLf



        a = a & CStr(b.LxUnbraced_Subgrade) & vbCrLf

        ' From here each group is appended only when d reaches its own threshold. A reader must
        ' gate the same groups in the same order to stay aligned.
        If d >= BinaryResources.GetDouble(255) Then
            a &= CStr(b.UsePileOffset) & c & CStr(b.PileOffset) & c & CStr(b.PileOffsetRigidBehavior) & c & CStr(b.PileOffsetStiffnessFactor) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(256) Then
            a = a & CStr(e.adhesionPerSu) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(257) Then
            a = a & CStr(b.UseCover) & vbCrLf
        End If

        ' The count of f is written as an upper bound. A Nothing list throws on Count and is
        ' written as -1 with no entries. Each entry's fa then takes a line of its own.
        If d >= BinaryResources.GetDouble(258) Then
            Try
                ii = f.Count - 1
            Catch ex As Exception
                ii = -1
            End Try
            a = a & CStr(ii) & vbCrLf
            If ii >= 0 Then
                For i = 0 To ii
                    a = a & CStr(f(i).fa) & vbCrLf
                Next
            End If
        End If

        If d >= BinaryResources.GetDouble(259) Then
            a &= CStr(b.UseDoubleChannel) & c & CStr(b.ChannelOffset) & vbCrLf
        End If


        If d >= BinaryResources.GetDouble(215) Then
            a = a & CStr(e.IsSlave) & vbCrLf
        End If

        ' Below this threshold, a class index equal to either of the two BinaryResources integers
        ' is replaced by a third. Only the copy changes, and it is written only in the next gated
        ' block.
        If d < BinaryResources.GetDouble(260) Then
            If TempPipeType = BinaryResources.GetInt(75) Or TempPipeType = BinaryResources.GetInt(76) Then
                TempPipeType = BinaryResources.GetInt(42)
            End If
        End If


        If d >= BinaryResources.GetDouble(261) Then
            a &= CStr(TempPipeType) & c & CStr(b.PipeIsCustom) & c & CStr(b.PileType) & vbCrLf
        End If


        If d >= BinaryResources.GetDouble(262) Then
            a = a & CStr(b.Swater) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(263) Then
            a = a & CStr(b.PipesIncludeConcreteCap) & vbCrLf
        End If


        If d >= BinaryResources.GetDouble(253) Then
            SheetPileTools.SheetPileToString(a, b.CombinedSheet, c)
            a = a & SheetPileTools.CombinedSheetPileAdditionalData_ToString(b.CombinedSheetData, d, c)
        End If

        ' Unlike the blocks around it, this test is strictly greater than.
        If d > BinaryResources.GetDouble(264) Then
            a = a & ToleranceLimitsToString(e.Anchorage, c, d)
        End If

        ' Lag_Settings is created on the caller's wall when missing, even when d is too low for it
        ' to be written.
        If b.Lag_Settings Is Nothing Then
            b.Lag_Settings = New LaggingDesign.LaggingSettings()
        End If

        If d >= BinaryResources.GetDouble(265) Then
            a = a & b.Lag_Settings.ToString(c)
        End If

        If d >= BinaryResources.GetDouble(266) Then
            a &= CStr(b.Secant_EmptyPile_Different) & c & CStr(b.Secant_EmptyPile_Size) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(267) Then
            a = a & CStr(b.UnreinforcedConcMatIndex) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(268) Then
            a &= CStr(b.Secant_MultipleEmptyPiles) & c & CStr(b.Secant_NemptyPiles) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(269) Then
            a &= CStr(e.OptUseDifferentActiveDelta) & c & CStr(e.DFR_A) & c & CStr(e.DFR_AP) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(270) Then
            a = a & CStr(b.IsCombined) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(271) AndAlso d >= BinaryResources.GetDouble(271) Then
            a &= CStr(b.Lag_SteelFy) & c & CStr(b.Lag_SteelT) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(272) Then
            ' MyBoxSheet and, further down, SecondaryPile are likewise created on b when missing
            ' before their text is appended.
            If b.MyBoxSheet Is Nothing Then
                b.MyBoxSheet = New SheetPileModule.SheetPile()
            End If
            a = a & b.MyBoxSheet.ToString(c, d)
        End If

        If d >= BinaryResources.GetDouble(273) Then
            a = a & CStr(b.TimberMatIndex) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(274) Then
            a = a & CStr(b.ID) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(275) Then
            a = a & CStr(b.HasReinforcedSecondaryPile) & vbCrLf
            If b.SecondaryPile Is Nothing Then
                b.SecondaryPile = New SectionModule.ConcreteSection(0)
            End If
            If b.SecondaryPile.Name = "" Then
                b.SecondaryPile.Name = ""
            End If
            SlabReportHelpers.SlabToString(a, b.SecondaryPile, c, d)
        End If

        If d >= BinaryResources.GetDouble(276) Then
            a = a & CStr(e.BaseDeltaPercent) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(277) Then
            a = a & CStr(e.WallIsInclined) & c
            a = a & CStr(e.BetaWall) & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(278) Then
            If b.Tag = "" Then
                b.Tag = ""
            End If
            a = a & b.Tag & vbCrLf
        End If

        If d >= BinaryResources.GetDouble(279) Then
            a &= CStr(b.UseGFRP) & c & CStr(b.GFRPmatIndex) & vbCrLf
        End If


    End Sub

End Module
