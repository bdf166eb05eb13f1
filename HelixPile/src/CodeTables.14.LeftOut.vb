Partial Module CodeTables

    Partial Public Class PileModel
        Public Const ColumnTwoAlt As Integer = 2
        Public Const ColumnFourAlt As Integer = 4

        '''<summary>Generates the summary table report of the pile design results for all stages</summary>
        Public Sub GenerateSummaryTableAllStagesReport(ByRef exStrings(,) As String, ByRef Stratigraphy As SummaryTableBuilder.DesignSection, ByRef cStage As Integer)
            ' i walks the stages, and i1 is the grid column that stage i is written to.
            Dim i, i1 As Integer
            Dim r As Integer 'rowIndex
            ' NumberOfStages is an upper bound, read along the dimension given by
            ' BinaryResources.GetInt(1). The stage loop runs up to and including it.
            Dim NumberOfStages As Integer = IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Dim PergGEOcolumn As Integer
            ' FoundPergGEO decides whether the permanent-capacity block of rows is present, and
            ' PergGEOcolumn holds how far that block pushes the later rows down.
            Dim FoundPergGEO As Boolean
            ' Pre-scan: FoundPergGEO turns True at the first stage whose PermanentGEO PallGEO
            ' exceeds the bound from BinaryResources.GetDouble(8). If PermanentGEO is Nothing the
            ' scan is skipped and both values keep their defaults, False and 0.
            If Stratigraphy.Anchors3(cStage).Results.PermanentGEO IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Stratigraphy.Anchors3(cStage).Results.IsActive.GetUpperBound(BinaryResources.GetInt(1))
                    If (Stratigraphy.Anchors3(cStage).Results.PermanentGEO(i).PallGEO > BinaryResources.GetDouble(8)) Then
                        FoundPergGEO = True
                        ' Despite its name, PergGEOcolumn is a row offset. Every row placed after
                        ' the permanent block adds it, so the block can be inserted without
                        ' renumbering the other rows.
                        PergGEOcolumn = BinaryResources.GetInt(15)
                        Exit For
                    End If
                Next
            End If
            ' The row bound is the highest fixed row index plus the offset, and the column bound
            ' is the last stage plus the label-column shift. ReDim discards any earlier contents
            ' of exStrings.
            ReDim exStrings(BinaryResources.GetInt(67) + PergGEOcolumn, NumberOfStages + BinaryResources.GetInt(0))

            exStrings(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62497)


            r = BinaryResources.GetInt(0)
            ' Each label is built in three parts: decoded text, the unit display from GeneralInfo,
            ' and a shared decoded suffix. Changing a unit display therefore updates every label
            ' that carries it.
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62159) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(3)
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59271) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(2)
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62199) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            ' The four permanent rows follow one after another, each step adding GetInt(0) to r.
            ' Their order must match the value rows written for each stage in the loop below.
            If FoundPergGEO Then
                r = r + BinaryResources.GetInt(0)
                exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59595) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
                r = r + BinaryResources.GetInt(0)
                exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58601) & CountryLookup.GeneralInfo().MaterialDeformationUnitDisplay & TextDecoder.Decode("", 58438)
                r = r + BinaryResources.GetInt(0)
                exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62298) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
                r = r + BinaryResources.GetInt(0)
                exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62993) & CountryLookup.GeneralInfo().MaterialDeformationUnitDisplay & TextDecoder.Decode("", 58438)
            End If

            ' From here on every row is a fixed index plus PergGEOcolumn, so the whole group
            ' slides down together when the permanent block is present.
            r = BinaryResources.GetInt(15) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63252) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(16) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57531) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(17) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60922) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(18) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59493) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(19) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58880) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(20) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61489) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(21) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59311)
            r = BinaryResources.GetInt(22) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58687)
            ' This row's index comes through the PileModel.ColumnTwentyThree constant rather than
            ' a literal. The value loop uses the same constant, so label and value stay on one
            ' row.
            r = BinaryResources.GetInt(PileModel.ColumnTwentyThree) + PergGEOcolumn 'kLine
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59200)
            r = BinaryResources.GetInt(24) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62086) & CountryLookup.GeneralInfo().PanUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(25) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59535)
            r = BinaryResources.GetInt(26) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59725)
            ' This row's label gets one of two suffixes, chosen by whether GeneralInfo's
            ' UnitSystem equals BinaryResources.GetInt(0).
            If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(0) Then
                exStrings(r, BinaryResources.GetInt(1)) = exStrings(r, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58550)
            Else
                exStrings(r, BinaryResources.GetInt(1)) = exStrings(r, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57904)
            End If
            r = BinaryResources.GetInt(27) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58873) & CountryLookup.GeneralInfo().MaterialDeformationUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(28) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60463)
            r = BinaryResources.GetInt(14) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57850)
            r = BinaryResources.GetInt(66) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61264) & CountryLookup.GeneralInfo().MaterialDeformationUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(42) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63001) & CountryLookup.GeneralInfo().ForceUnitDisplay & TextDecoder.Decode("", 58438)
            r = BinaryResources.GetInt(67) + PergGEOcolumn
            exStrings(r, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62230) & CountryLookup.GeneralInfo().Panel & TextDecoder.Decode("", 58438)

            ' Every stage gets its name in the header row, whether active or not. The rest of the
            ' column depends on the IsActive flag.
            For i = BinaryResources.GetInt(1) To NumberOfStages
                i1 = i + BinaryResources.GetInt(0)
                exStrings(BinaryResources.GetInt(1), i1) = Stratigraphy.Stages(i).Name
                If (Stratigraphy.Anchors3(cStage).Pile.IsActive(i)) Then
                    r = BinaryResources.GetInt(0)
                    ' The Max against the GetDouble(8) bound keeps the primary load from dropping
                    ' below that bound. Min with the same bound, followed by Abs, shows the
                    ' secondary load as the magnitude of its part beyond that bound.
                    exStrings(r, i1) = CStr(Math.Round(Math.Max(Stratigraphy.Anchors3(cStage).MyLoads.AxialPrimary(i), BinaryResources.GetDouble(8)), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(3)
                    exStrings(r, i1) = CStr(Math.Round(Math.Abs(Math.Min(Stratigraphy.Anchors3(cStage).MyLoads.AxialSecondary(i), BinaryResources.GetDouble(8))), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(2)
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PallGEO(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    ' The permanent values are written only when their label rows exist, using the
                    ' same stepping of r as the labels.
                    If FoundPergGEO Then
                        r = r + BinaryResources.GetInt(0)
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PermanentGEO(i).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        r = r + BinaryResources.GetInt(0)
                        ' PermanentAngle and EfficiencyFactor are rounded with AngleDecim, while
                        ' the permanent forces use RoundingDigits.
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PermanentGEO(i).PermanentAngle, CountryLookup.Project3D.GeneralInfo.AngleDecim))
                        r = r + BinaryResources.GetInt(0)
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PermanentGEO(i).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                        r = r + BinaryResources.GetInt(0)
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PermanentGEO(i).EfficiencyFactor, CountryLookup.Project3D.GeneralInfo.AngleDecim))
                    End If
                    r = BinaryResources.GetInt(15) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PallAPI(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(16) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PallSTR(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(17) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.Pld(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(18) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PAxu(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(19) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.PAxk(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(20) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.Ke0(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    r = BinaryResources.GetInt(21) + PergGEOcolumn
                    ' StressCheck, Eta, KFactor and Bpan are rounded to a digit count from
                    ' BinaryResources.GetInt(2), not to the project settings.
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.StressCheck(i), BinaryResources.GetInt(2)))
                    r = BinaryResources.GetInt(22) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.Eta(i), BinaryResources.GetInt(2)))
                    r = BinaryResources.GetInt(PileModel.ColumnTwentyThree) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.KFactor(i), BinaryResources.GetInt(2)))
                    r = BinaryResources.GetInt(24) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.Bpan(i), BinaryResources.GetInt(2)))
                    ' The design-life rows need both the stage's ExamineDesignLife setting and the
                    ' stage's Results.IsActive flag. Because And is used, both operands are always
                    ' evaluated.
                    If Stratigraphy.Stages(i).GeneralInfo.ExamineDesignLife And Stratigraphy.Anchors3(cStage).Results.IsActive(i) Then
                        r = BinaryResources.GetInt(25) + PergGEOcolumn
                        exStrings(r, i1) = CStr(Stratigraphy.Stages(i).GeneralInfo.TimeDesign)
                        r = r + BinaryResources.GetInt(0)
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.yi(i), BinaryResources.GetInt(3)))
                        r = r + BinaryResources.GetInt(0)
                        exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.aq(i), BinaryResources.GetInt(3)))
                        r = r + BinaryResources.GetInt(0)
                        ' The GetDouble(88) constant both scales aq over the anchor's
                        ' PipeThickness and caps the result through Math.Min, so this cell never
                        ' exceeds that constant.
                        exStrings(r, i1) = CStr(Math.Round(Math.Min(BinaryResources.GetDouble(88) * Stratigraphy.Anchors3(cStage).Results.aq(i) / CountryLookup.HelicalAnchors(Stratigraphy.Anchors3(cStage).Pile.Index).PipeThickness, BinaryResources.GetDouble(88)), BinaryResources.GetInt(3)))
                        r = r + BinaryResources.GetInt(0)
                        ' aq is compared with a multiple of HelixThickness for the helix at index
                        ' GetInt(1). Above that limit the cell gets an empty string; otherwise it
                        ' reads n.a.
                        If Stratigraphy.Anchors3(cStage).Results.aq(i) > BinaryResources.GetDouble(17) * CountryLookup.HelicalAnchors(Stratigraphy.Anchors3(cStage).Pile.Index).Helices(BinaryResources.GetInt(1)).HelixThickness Then
                            exStrings(r, i1) = ""
                        Else
                            exStrings(r, i1) = "n.a."
                        End If
                    Else 'Not check desing life
                        ' When design life is not examined, the same rows get n.a. They are
                        ' reached by fixed offsets from the base row rather than by stepping r.
                        r = BinaryResources.GetInt(25) + PergGEOcolumn
                        exStrings(r, i1) = "n.a."
                        exStrings(r + BinaryResources.GetInt(0), i1) = "n.a."
                        exStrings(r + BinaryResources.GetInt(3), i1) = "n.a."
                        exStrings(r + BinaryResources.GetInt(2), i1) = "n.a."
                        exStrings(r + BinaryResources.GetInt(15), i1) = "n.a."
                    End If

                    ' The USEDdz rows sit at a fixed base plus offsets. DXreport is rounded with
                    ' AngleDecim, Displacement with RoundingDigits and Deformation with
                    ' MaterialDeformationUnitDecim.
                    r = BinaryResources.GetInt(66) + PergGEOcolumn
                    exStrings(r, i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.USEDdz(i).DXreport, CountryLookup.Project3D.GeneralInfo.AngleDecim))
                    exStrings(r + BinaryResources.GetInt(0), i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.USEDdz(i).Displacement, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                    exStrings(r + BinaryResources.GetInt(3), i1) = CStr(Math.Round(Stratigraphy.Anchors3(cStage).Results.USEDdz(i).Deformation, CountryLookup.Project3D.GeneralInfo.MaterialDeformationUnitDecim))
                Else 'not active
                    ' For an inactive stage, every row of its column from index GetInt(0) to the
                    ' last row is set to n.a.
                    For j As Integer = BinaryResources.GetInt(0) To exStrings.GetUpperBound(BinaryResources.GetInt(1))
                        exStrings(j, i1) = "n.a."
                    Next
                End If
            Next
        End Sub

    End Class

End Module
