Partial Module CodeTables
    Partial Public Class PileModel

        ''' <summary>
        ''' Public constants are fixed at compile time and can be read through the class name
        ''' without creating a PileModel instance.
        ''' </summary>
        Public Const EighthInstallCode As Integer = 8
        Public Const RoundingDigits As Integer = 0
        Public Const ColumnOne2 As Integer = 1
        Public Const ColumnFourteen As Integer = 14
        Public Const FifteenthCode As Integer = 15
        Public Const ColumnSixteen As Integer = 16
        Public Const ColumnEighteen As Integer = 18
        Public Const NineteenthCode As Integer = 19
        Public Const ColumnTwenty As Integer = 20
        Public Const TwentyFirstCode As Integer = 21
        Public Const ColumnTwentyThree As Integer = 23
        Public Const ColumnTwoIndex As Integer = 2
        Public Const CuttingShoeOutsideFit As String = "Cutting Shoe - Outside Fit"

        ''' <summary>
        ''' Builds the design pile weight by multiplying the member BasePileWeight by a factor, and
        ''' adds the working lines to mh. The parameters are passed ByRef but none is reassigned
        ''' here; mh is only appended to.
        ''' </summary>
        Public Overloads Function Return_DesignPileWeight(ByRef stg As Integer, ByRef bz As SummaryTableBuilder.DesignSection, ByRef LC As Integer, ByRef mh As FormulaFormatting.FractionBuilder, ByRef PilesWeight As Double, ByRef F_PileLP As SoilCodeDefaults.SoilCodeSet) As Double
            ' If neither branch below runs, the result stays BasePileWeight. In practice both LC
            ' branches overwrite it.
            Dim DesignPileWeight As Double = BasePileWeight
            ' PilesWeight is the default factor for both cases. It is used unchanged when the
            ' stage at index stg does not use soil codes.
            Dim TopWeightUsed As Double = PilesWeight
            Dim BottomWeightUsed As Double = PilesWeight
            ' When the stage uses a soil code or multiple codes, the factors are taken from the
            ' first case of F_PileLP. F_LP becomes the top factor and F_LPfavor the bottom factor.
            If bz.Stages(stg).SoilCode_Use Or bz.Stages(stg).UseMultipleCodes Then
                TopWeightUsed = F_PileLP.Cases(0).F_LP
                BottomWeightUsed = F_PileLP.Cases(0).F_LPfavor
                ' When IsActive6 is set, the dead-load maximum and minimum replace the two factors
                ' from the previous step.
                If F_PileLP.IsActive6 Then
                    TopWeightUsed = F_PileLP.Cases(0).FS_DeadLoad.ValMax
                    BottomWeightUsed = F_PileLP.Cases(0).FS_DeadLoad.ValMin
                End If
            End If
            ' The unfactored weight is written first so that the multiply line added next refers
            ' to W_pile. Rounding uses bz.ProjectInfo.ai digits and affects only the displayed
            ' text.
            mh.Add_SimpleEqual("W_pile", "", CStr(Math.Round(BasePileWeight, bz.ProjectInfo.ai)), bz.ProjectInfo.b)
            ' A non-negative LC selects the top factor and a negative LC selects the bottom
            ' factor. For example, BasePileWeight 2.5 with factor 1.25 gives 3.125. That value is
            ' shown as W_pileu when LC is 0 and as W_pilefavor when LC is -1.
            If LC >= 0 Then
                DesignPileWeight = BasePileWeight * TopWeightUsed
                mh.Add_TwoParameterMultiply("", "W_pileu", "W_pile", "", "F", "", CStr(Math.Round(DesignPileWeight, bz.ProjectInfo.ai)), bz.ProjectInfo.b)
            Else
                DesignPileWeight = BasePileWeight * BottomWeightUsed
                mh.Add_TwoParameterMultiply("", "W_pilefavor", "W_pile", "", "F", "", CStr(Math.Round(DesignPileWeight, bz.ProjectInfo.ai)), bz.ProjectInfo.b)
            End If
            ' The unrounded product is returned, so callers get full precision even though the
            ' formula text was rounded.
            Return DesignPileWeight
        End Function

        ''' <summary>
        ''' Maps PileInstallMethod to an integer 0, 1 or 2. Code 2 gives 0, code 4 gives 2, and
        ''' codes -1, 1, 3, 5 and 6 give 1.
        ''' </summary>
        Public Function ReturnAASHTOpileType() As Integer
            ' The initial 1 is also the result for any code not listed, such as 0 or 7, because
            ' the Select has no Case Else.
            Dim PileType_AASHTO As Integer = 1
            Select Case PileInstallMethod
                Case 2
                    PileType_AASHTO = 0
                Case 1, 3, 5, 6
                    PileType_AASHTO = 1
                Case -1
                    PileType_AASHTO = 1
                Case 4
                    PileType_AASHTO = 2
            End Select
            Return PileType_AASHTO
        End Function
        ''' <summary>
        ''' find intersection of the pile (if it is the pile) with the surface
        ''' </summary>
        Public Function PileSurfaceIntersect(ByRef NumS As Integer, ByRef bz As SummaryTableBuilder.DesignSection) As Point
            Dim IntersectionPoint As Point
            ' A cosine that rounds to zero at two decimals means the pile is treated as vertical.
            ' This covers angles within about 0.29 degrees of 90, for example 89.8. The tangent
            ' there is huge or undefined, so the line intersection is skipped.
            If Math.Round(Math.Cos(Me.Angle * Math.PI / 180), 2) = 0 Then
                ' For a vertical pile the intersection keeps the pile's own X and takes Y from the
                ' surface at that X in stage NumS.
                IntersectionPoint.X = Me.CoordX
                IntersectionPoint.Y = SurfaceCalculations.Y_SurfaceGeneral(NumS, IntersectionPoint.X, bz)
            Else
                ' For an inclined pile the angle in degrees is converted to radians and its
                ' tangent is used as the line slope. For example, 45 degrees gives a slope of 1.
                Dim M_Pile As Double = Math.Tan(Me.Angle * Math.PI / 180)
                ' The line through (CoordX, CoordZ) with slope M_Pile is intersected with stage
                ' NumS. The coordinates come back through IntersectionPoint.X and
                ' IntersectionPoint.Y.
                StageArrayUtils.Find_Line_StageIntersection(True, Me.CoordX, Me.CoordZ, M_Pile, bz.Stages(NumS), IntersectionPoint.X, IntersectionPoint.Y)
            End If
            Return IntersectionPoint
        End Function
        ''' <summary>
        ''' Chooses the working-load table layout from whether the anchor at index LC is helical.
        ''' TableStr is replaced by the called routine.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStages(ByRef TableStr As String(,), ByRef bz As SummaryTableBuilder.DesignSection, ByRef LC As Integer)
            If bz.Anchors3(LC).IsHelical() Then
                GenerateSummaryTableAllStagesHEL(TableStr, bz, LC)
            Else
                GenerateSummaryTableAllStagesNH(TableStr, bz, LC)
            End If
        End Sub

#Region "H#EL"
        ''' <summary>
        ''' Fills a string grid with one column per stage. Row 0 and columns 0 to 2 hold the labels,
        ''' and each stage's rounded values go in column stage index + 3. Four extra rows are added
        ''' only when a stage result has a positive PallGEO.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesHEL(ByRef TableStr As String(,), ByRef bz As SummaryTableBuilder.DesignSection, ByRef LC As Integer)
            ' NumS is the highest stage index taken from this model's IsActive array. The loop
            ' below reads bz.Stages and the anchor result arrays at every index up to it, so they
            ' must be at least that long.
            Dim NumS As Integer = Me.IsActive.GetUpperBound(0)
            Dim NLg As Integer
            Dim tl As Integer

            Dim ExtraLines As Integer = 0
            Dim LoadPileAssignmentExist As Boolean
            ' The stage results are scanned only when they exist. The first stage with PallGEO
            ' above zero turns on the four extra rows and stops the scan.
            If bz.Anchors3(LC).Results.StageResults IsNot Nothing Then
                Dim unextb As Integer = bz.Anchors3(LC).Pile.IsActive.GetUpperBound(0)
                For j As Integer = 0 To unextb
                    If bz.Anchors3(LC).Results.StageResults(j).PallGEO > 0 Then
                        LoadPileAssignmentExist = True
                        ExtraLines = 4
                        Exit For
                    End If
                Next j
            End If

            ' Because TableStr is ByRef, ReDim gives the caller a new array and drops any previous
            ' contents. Both bounds are upper bounds: with three stages NumS is 2, columns run 0
            ' to 5, and the stages land in columns 3, 4 and 5. Rows run 0 to 9, or 0 to 13 with
            ' the extra lines.
            ReDim TableStr(9 + ExtraLines, NumS + 3)
            ' Row 0 holds the column captions, and row 0 of each stage column later receives the
            ' stage name.
            TableStr(0, 0) = "Stage"
            TableStr(0, 1) = "Total Applied Load (Tons)"
            TableStr(0, 2) = "Method A, B, FHWA Drivability Studies, Ppu"
            NLg = 1
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu+"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 2
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu+"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 3
            TableStr(NLg, 0) = "min (at Max)"
            TableStr(NLg, 1) = "FS"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 4
            TableStr(NLg, 0) = "min (at Max)"
            TableStr(NLg, 1) = "FS"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 5
            TableStr(NLg, 0) = "min (at Max)"
            TableStr(NLg, 1) = "FSmin"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 6
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Uplift"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 7
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Lateral"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 8
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Uplift"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 9
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Lateral"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            ' The label rows 10 to 13 are written only when the scan above found a positive
            ' PallGEO, which keeps them inside the enlarged array.
            If LoadPileAssignmentExist Then
                NLg = 10
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "L.P.U+"
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
                NLg = 11
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "L.P.U+"
                TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().d & " Resistance (Tons)"
                NLg = 12
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "FS on L.P.U+"
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
                NLg = 13
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "L.P.U+"
                TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().d & " Resistance (Tons)"
            End If
            ' Math.Round returns Double, and the result is stored into the String grid through
            ' implicit conversion. Rounding uses the default to-even mode, so 6.5 becomes 6 and
            ' 7.5 becomes 8 with zero digits.
            For CP As Integer = 0 To NumS
                tl = CP + 3
                TableStr(0, tl) = bz.Stages(CP).Name
                NLg = 1
                ' Only the non-negative part of the primary axial load is shown. A value of -4 is
                ' shown as 0, and 12.3 is shown as 12 with zero digits.
                TableStr(NLg, tl) = Math.Round(Math.Max(bz.Anchors3(LC).MyLoads.AxialPrimary(CP), 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 2
                ' Only the negative part of the secondary axial load is kept, and it is shown as a
                ' positive magnitude. A value of -7.6 becomes 7.6 and is shown as 8 with zero
                ' digits, while +5 becomes 0.
                TableStr(NLg, tl) = Math.Round(Math.Abs(Math.Min(bz.Anchors3(LC).MyLoads.AxialSecondary(CP), 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 3
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.PallGEO(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 4
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.u(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 5
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.PallSTR(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 6
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.bd(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 7
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.az(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 8
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.bf(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 9
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.bb(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                ' Rows 10 to 13 are filled only for stages whose PultGEO is positive. Other stages
                ' leave those cells as Nothing, even when the rows exist.
                If LoadPileAssignmentExist Then
                    If bz.Anchors3(LC).Results.StageResults(CP).PultGEO > 0 Then
                        NLg = 10
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        NLg = 11
                        ' Rows 11 and 13 round with the ah digit count instead of RoundingDigits,
                        ' so they can show a different number of decimals than the neighbouring
                        ' rows.
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).OelValue, CountryLookup.Project3D.GeneralInfo.ah)
                        NLg = 12
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        NLg = 13
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).ForceArray, CountryLookup.Project3D.GeneralInfo.ah)
                    End If
                End If
            Next CP
        End Sub

        ''' <summary>
        ''' Chooses the ultimate-load table layout from whether the anchor at index LC is helical,
        ''' in the same way as the working-load dispatcher.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesUltimate(ByRef TableStr As String(,), ByRef bz As SummaryTableBuilder.DesignSection, ByRef LC As Integer)
            If bz.Anchors3(LC).IsHelical() Then
                GenerateSummaryTableAllStagesHELUltimate(TableStr, bz, LC)
            Else
                GenerateSummaryTableAllStagesNHUltimate(TableStr, bz, LC)
            End If
        End Sub


        ''' <summary>
        ''' Builds the ultimate-load grid for a helical anchor. It uses the same layout rule as the
        ''' working table: labels in columns 0 to 2 and each stage in column stage index + 3.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesHELUltimate(ByRef TableStr As String(,), ByRef bz As SummaryTableBuilder.DesignSection, ByRef LC As Integer)
            Dim NLg As Integer
            Dim NumS As Integer = Me.IsActive.GetUpperBound(0)

            Dim ExtraLines As Integer = 0

            ' ExtraLines stays 0, so rows run 0 to 7 and columns run 0 to NumS + 3. Any previous
            ' contents of the caller's TableStr are discarded.
            ReDim TableStr(7 + ExtraLines, NumS + 3)

            ' Row 0 and columns 0 to 2 hold the captions. Rows 1 to 7 below each receive a fixed
            ' label triple before the stage values are written.
            TableStr(0, 0) = "Stage"
            TableStr(0, 1) = "Total Applied Load (Tons)"
            TableStr(0, 2) = "Drivability Studies FS"

            NLg = 1
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu+"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 2
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu+"
            TableStr(NLg, 2) = "Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 3
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu-"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 4
            TableStr(NLg, 0) = "min (at Max)"
            TableStr(NLg, 1) = "Pu-"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 5
            TableStr(NLg, 0) = "min (at Max)"
            TableStr(NLg, 1) = "FS"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 6
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "Pu-"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
            NLg = 7
            TableStr(NLg, 0) = "Max"
            TableStr(NLg, 1) = "FS"
            TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"

            Dim LoadPileAssignmentExist As Boolean
            If LoadPileAssignmentExist Then
                NLg = 8
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "Pu+"
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
                NLg = 9
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "L.P."
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().d & " Resistance (Tons)"

                NLg = 10
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "FS on L.P.U+"
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().b & " Resistance (Tons)"
                NLg = 11
                TableStr(NLg, 0) = "Max"
                TableStr(NLg, 1) = "L.P.U+"
                TableStr(NLg, 2) = "FS on Applied " & CountryLookup.GeneralInfo().d & " Resistance (Tons)"
            End If
            Dim tl As Integer
            ' Each stage writes its name in row 0 and seven rounded result values in rows 1 to 7
            ' of column CP + 3. For example, stage index 0 goes to column 3.
            For CP As Integer = 0 To NumS
                tl = CP + 3
                TableStr(0, tl) = bz.Stages(CP).Name
                NLg = 1
                ' The seven rows read PultGEO, v, PultSTR, be, ba, bg and bc at the same stage
                ' index. Each value is rounded with RoundingDigits using the same to-even rule as
                ' the working table.
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.PultGEO(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 2
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.v(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 3
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.PultSTR(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 4
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.be(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 5
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.ba(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 6
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.bg(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                NLg = 7
                TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.bc(CP), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                If LoadPileAssignmentExist Then
                    If bz.Anchors3(LC).Results.StageResults(CP).PultGEO > 0 Then
                        NLg = 8
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        NLg = 9
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).OelValue, CountryLookup.Project3D.GeneralInfo.ah)
                        NLg = 10
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        NLg = 11
                        TableStr(NLg, tl) = Math.Round(bz.Anchors3(LC).Results.StageResults(CP).ForceArray, CountryLookup.Project3D.GeneralInfo.ah)

                    End If
                End If
            Next CP
        End Sub
#End Region

    End Class
End Module
