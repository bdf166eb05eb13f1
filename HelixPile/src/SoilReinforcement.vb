Partial Module SoilReinforcement

    Public Const ModeNone As Integer = 0
    Public Const ModeSingle As Integer = 1
    Public Const ModeMultiple As Integer = 2
    Public Const DefaultStageCount As Integer = 3

#Region "Supports and StabilityIssus"


    'Returns the file line to store support data in file
    Public Sub SupportToString(ByRef line As String, ByRef Support As Support, ByRef mysplit As String, ByRef Saveversion As Double)
        ' The text is appended to line rather than replacing it, so the caller's buffer keeps what
        ' it already holds. Values inside a group are joined by mysplit, and each group ends with
        ' vbTab. Any reader must split on both separators in this exact order.
        line += Support.Type & mysplit & Support.Index & mysplit & Support.WallIndex & vbTab
        line += Support.Angle & mysplit & Support.Spacing & mysplit & Support.BaseOffset & mysplit & Support.Elevation & mysplit & Support.Lfix & mysplit & Support.Lfree & mysplit
        line += Support.LuH & mysplit & Support.LuV & mysplit & Support.UseCustomUnbraced & vbTab
        line += Support.EA & mysplit & Support.EI & mysplit & Support.Kx & vbTab
        ' Each version-gated block is written only when Saveversion reaches its threshold. A
        ' reader must apply the same thresholds to know which groups are present. From 203 on,
        ' WallIndex appears a second time, at the start of this group.
        If Saveversion >= 203 Then
            line += Support.WallIndex & mysplit & Support.WallIndexEnd & vbTab
            line += Support.AnglePlane & mysplit & Support.FSP_MAX & mysplit & Support.FSP_MIN & mysplit & Support.kROT & mysplit & Support.TranslationalStiffness & vbTab
        End If
        If Saveversion >= 204 Then
            line += Support.UseMaterialStiff & mysplit & Support.ELPL_stiff & mysplit & Support.MatType & mysplit & Support.MatIndex & vbTab
        End If
        ' nofsegments holds the upper bound of IsActive, not a count. For example, stages 0 to 3
        ' write 3 here, and the loop then emits four stage groups, so a reader must add one.
        Dim nofsegments As Integer = Support.IsActive.GetUpperBound(0)
        line += nofsegments & vbTab

        ' Each array below is resized to IsActive's bound so the loop cannot index past its end. A
        ' shorter array gains default entries (0, False or Nothing), and a longer one is cut.
        ' Because the arrays themselves are resized, saving changes the Support. ThermalE,
        ' TreatSlabAsPlug, PaccidentH, PaccidentY and Temperature are not resized here.
        ReDim Preserve Support.AutoLength(nofsegments)
        ReDim Preserve Support.AxialForces(nofsegments)
        ReDim Preserve Support.FxBasic(nofsegments)
        ReDim Preserve Support.Depth(nofsegments)
        ReDim Preserve Support.DisplacementsEnd(nofsegments)
        ReDim Preserve Support.Prestress(nofsegments)

        ReDim Preserve Support.IsActive(nofsegments)
        ReDim Preserve Support.IsFixedatEnd(nofsegments)
        ReDim Preserve Support.IsFixedatWall(nofsegments)
        ReDim Preserve Support.IsPrestressed(nofsegments)
        ReDim Preserve Support.Pall(nofsegments)
        ReDim Preserve Support.Pthermal(nofsegments)
        ReDim Preserve Support.PallGEO(nofsegments)
        ReDim Preserve Support.PallSTR(nofsegments)
        ReDim Preserve Support.Prestress(nofsegments)
        ReDim Preserve Support.Pult(nofsegments)
        ReDim Preserve Support.PultGEO(nofsegments)
        ReDim Preserve Support.PultSTR(nofsegments)

        ReDim Preserve Support.ResultsExist(nofsegments)
        ReDim Preserve Support.StressCheck(nofsegments)

        ReDim Preserve Support.LiveLoads(nofsegments)
        ' Each stage writes one group whose fields are joined by mysplit and closed by the vbTab
        ' after StressCheck. Prestress appears twice in every group, at the third position and
        ' again after PallSTR.
        For i As Integer = 0 To nofsegments
            line += Support.AutoLength(i) & mysplit
            Dim temp As Double = Support.AxialForces(i)
            line += temp & mysplit
            line += Support.Prestress(i) & mysplit
            line += Support.IsActive(i) & mysplit
            line += Support.IsFixedatEnd(i) & mysplit
            line += Support.IsFixedatWall(i) & mysplit
            line += Support.IsPrestressed(i) & mysplit
            line += Support.Pall(i) & mysplit
            line += Support.PallGEO(i) & mysplit
            line += Support.PallSTR(i) & mysplit
            line += Support.Prestress(i) & mysplit
            line += Support.Pult(i) & mysplit
            line += Support.PultGEO(i) & mysplit
            line += Support.PultSTR(i) & mysplit
            line += Support.LiveLoads(i) & mysplit

            line += Support.ResultsExist(i) & mysplit
            ' ThermalE is not resized above. If reading it throws, "none" is written in its place,
            ' so each stage group keeps the same number of fields.
            Try
                line += Support.ThermalE(i) & mysplit
            Catch ex As Exception
                line += "none" & mysplit
            End Try
            ' Stage fields added by later versions go before StressCheck, so StressCheck always
            ' remains the last field of each stage group.
            If Saveversion >= 205 Then
                line += Support.TreatSlabAsPlug(i) & mysplit
            End If
            If Saveversion >= 206 Then
                line += Support.PaccidentH(i) & mysplit & Support.PaccidentY(i) & mysplit
            End If
            If Saveversion >= 207 Then
                line += Support.Temperature(i) & mysplit
            End If
            line += Support.StressCheck(i) & vbTab
        Next
        ' These support-level groups follow all the stage groups, one vbTab group per threshold.
        ' BetaTemp is gated at 207 but is written after the 219 block, so a reader must follow
        ' this write order rather than sort the groups by version.
        If Saveversion >= 208 Then
            line += Support.Rfix & vbTab
        End If
        If Saveversion >= 209 Then
            line += Support.UseElastoPlastic & vbTab
        End If
        If Saveversion >= 210 Then
            line += Support.IsPermanent & vbTab
        End If
        If Saveversion >= 211 Then
            line += Support.MomentEffective & vbTab
        End If
        If Saveversion >= 212 Then
            line += Support.IsHelicalAnchor & vbTab
        End If
        If Saveversion >= 213 Then
            line += Support.AllowTension & vbTab
        End If
        If Saveversion >= 214 Then
            line += Support.WaleBeamIndex & mysplit & Support.WaleBeamIndexEnd & vbTab
        End If
        If Saveversion >= 215 Then
            line += Support.IsSlave & vbTab
        End If
        If Saveversion >= 216 Then
            line += Support.Position & vbTab
        End If
        If Saveversion >= 217 Then
            line += Support.IsConnectedToHeelBlock & mysplit & Support.HeelBlockConnectionIndex & vbTab
        End If
        If Saveversion >= 218 Then
            line += Support.IncludeSecondaryPY & vbTab
        End If
        If Saveversion >= 219 Then
            line += Support.StrutSectionType & vbTab
        End If
        If Saveversion >= 207 Then
            line += Support.BetaTemp & vbTab
        End If
        If Saveversion >= 220 Then
            line += Support.AdjustStiffness & vbTab
        End If
        If Saveversion >= 221 Then
            line += Support.StiffAdjustPercent & vbTab
        End If
        If Saveversion >= 222 Then
            line += Support.ShareReactionload & mysplit & Support.SharedSupportIndex & vbTab
        End If
        If Saveversion >= 223 Then
            line += Support.Tag & vbTab
        End If
        If Saveversion >= 224 Then
            line += Support.BaseSpringMethod & mysplit & Support.BaseSubgradeReaction & vbTab
        End If
        If Saveversion >= 225 Then
            ' From version 225 on, values are read through Footing.Element.MyPile, so each of
            ' these must be set or the member access throws. PileTipIsPlugged is a method call,
            ' and its return value is what gets written.
            line += Support.Footing.Element.MyPile.PileInstallMethod & vbTab
            line += Support.Footing.Element.MyPile.PrecastTypeDriven & vbTab
            line += Support.Footing.Element.MyPile.PileTipIsPlugged() & vbTab
        End If
        ' ReleaseSlabVerticalEnds is the last group, so any field added later goes after it with a
        ' higher threshold.
        If Saveversion >= 226 Then
            line += Support.ReleaseSlabVerticalEnds & vbTab
        End If

    End Sub




#End Region 'End of Supports and StabilityIssus Asstes

End Module
