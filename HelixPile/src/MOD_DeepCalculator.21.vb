' Picks the load factor for a strip surcharge and sums the vertical and horizontal stresses that
' buildings, footings, line loads and strip surcharges cause at a point. The factor function
' starts from unfavourable and favourable factors taken from the soil code case. It then lets a
' load combination fix the choice or ignore the load; otherwise it decides from the sign of the
' strip's vertical load and can divide by a standard factor. The Quick functions read the load
' lists and the stage from the project and design section, then call the full point functions.
' Each full function wraps every per-source calculation in its own Try, so a failing source counts
' as zero and the rest still add up. Option Strict Off allows the implicit conversions used here,
' such as comparing a Double factor with enum members and returning an untyped function result.
Option Strict Off
Option Explicit On

Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple
        ' LoadFactor.Factor codes of a load combination, as FootingLoadFactors and SoilSpringSetup read them:
        ' -1 ignored, 0 unfavourable (primary factor), 1 favourable (secondary factor), 3 automatic (a new LoadFactor's default).
        Private Enum BehaveType
            BT__Ignore = -1
            BT_Unfavorable = 0
            BT_Favorable = 1
            BT_Auto = 3
        End Enum

        ''' <summary>
        ''' Returns the factor for surcharge MyIndex at stage MyN1 and appends its explanation to
        ''' EchoString. Early returns happen when a valid combination code of ignore, unfavourable
        ''' or favourable is found. Those returns skip the standardisation step and the END echo
        ''' line, so UseStandardFactorB has no effect on them. In every other case the result comes
        ''' from the load direction and is then optionally standardised.
        ''' </summary>
        Public Shared Function LoadFactor_StripSurchargeVerticalDirection(ByRef MyN1 As Integer, ByRef MyL As SurchargeCalculations.Surcharge, ByRef MyIndex As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyST As StageListHelpers.StageSettings, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef UnfavorableDown As Boolean, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef MySpaceS As String, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder) As Double
            ' EchoPart starts as Nothing, which VB concatenation treats as an empty string, so
            ' appending to it is valid.
            Dim EchoPart As String
            Dim tempFi As Double = 1
            Dim LoadCombinationDeterminationI As Integer = -1
            Dim Wg As Double

            ' Clamps the stage to the last one the surcharge defines, so later stages reuse its
            ' final values; for example, MyN1 = 5 with 3 stored stages reads stage 2.
            Dim MaxN1 As Integer = Math.Min(MyN1, MyL.Stages.Count - 1)
            ' The load type description labels every echo and XML line below.
            Dim LoadTypeText As String = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(MyL.Type)

            If OptionIgnoreParatieCommentsB = False Then
                ' The header reports the stage as MyN1, but the coordinates and intensities are
                ' read at the clamped stage MaxN1, rounded to 3 decimals.
                EchoPart = EchoPart & MySpaceS & "* Stage: " & MyN1 & ", examine surcharge load " & MyIndex & " 1st point at Elev. " & Math.Round(MyL.GetZ(0, MaxN1), 3) & ", x= " & Math.Round(MyL.GetX(0), 3) & ", qx = " & Math.Round(MyL.GetStageX(0, MaxN1), 3) & ", qz= " & Math.Round(MyL.GetStageZ(0, MaxN1), 3) & vbCrLf
                EchoPart = EchoPart & MySpaceS & "*                                   2nd point at Elev. " & Math.Round(MyL.GetZ(1, MaxN1), 3) & ", x= " & Math.Round(MyL.GetX(1), 3) & ", qx = " & Math.Round(MyL.GetStageX(1, MaxN1), 3) & ", qz= " & Math.Round(MyL.GetStageZ(1, MaxN1), 3) & vbCrLf
            End If

            If OptRecordXML = True Then
                MyXML.Add_SimpleText("Strip surcharge " & MyL.Name & " is a " & LoadTypeText)
            End If

            Dim tempLoadFactor As Double

            ' Stays 1 when neither soil-code option is set, so without a code both the favourable
            ' and unfavourable factors are 1.
            Dim GammaFavorableD As Double = 1
            ' Both soil-code settings make the same call for case SoilCase1. Afterwards tempFi
            ' serves as the unfavourable factor and GammaFavorableD as the favourable one.
            If MyST.SoilCode_Use Then
                Call SetSoilCaseLoadFactors(MyL.Type, tempUserCode.Cases(SoilCase1), tempFi, GammaFavorableD, False, False)
            ElseIf MyST.UseMultipleCodes Then
                Call SetSoilCaseLoadFactors(MyL.Type, tempUserCode.Cases(SoilCase1), tempFi, GammaFavorableD, False, False)
            Else
                tempFi = 1.0#
            End If

            tempLoadFactor = tempFi

            Dim tempLoadFactor1 As Double
            Dim MyNloadcombinations As Integer
            ' The combination is consulted only when it is enabled and its index is not negative;
            ' a negative index goes straight to automatic selection.
            If DS.UseLoadCombination And DS.LoadCombinationIndex >= 0 Then

                Try

                    ' GetUpperBound gives the highest valid index, so 4 combinations give 3 and
                    ' indexes 0 to 3 pass the test below.
                    MyNloadcombinations = LoadCombinations.GetUpperBound(0)
                    LoadCombinationDeterminationI = DS.LoadCombinationIndex

                    If LoadCombinationDeterminationI <= MyNloadcombinations Then
                        ' An out-of-range MyIndex or a missing combination array throws here and
                        ' is handled by the Catch, which falls back to automatic selection.
                        tempLoadFactor1 = LoadCombinations(LoadCombinationDeterminationI).SurchargeFactors(MyIndex).Factor

                        ' The stored Double is compared with the enum codes. A value matching none
                        ' of them behaves like BT_Auto and continues to the direction logic.
                        Select Case tempLoadFactor1

                            ' A factor of 0 removes the load from this combination entirely.
                            Case BehaveType.BT__Ignore
                                tempLoadFactor = 0
                                If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "*Load is ignored in load combination " & LoadCombinationDeterminationI & ". LF= 0" & vbCrLf
                                If OptRecordXML = True Then
                                    MyXML.Add_SimpleEqual("Load is ignored in load combination " & LoadCombinationDeterminationI & ", LF", MyIndex, "0", " ")
                                End If
                                EchoString = EchoString & EchoPart
                                Return tempLoadFactor

                            ' Uses the code's unfavourable factor as is, regardless of the load's
                            ' direction.
                            Case BehaveType.BT_Unfavorable
                                tempLoadFactor = tempFi
                                If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Load is treated as unfavorable" & LoadTypeText & " in load combination " & LoadCombinationDeterminationI & ". LF= " & tempLoadFactor & vbCrLf
                                If OptRecordXML = True Then
                                    MyXML.Add_SimpleEqual("Load is treated as unfavorable in load combination " & LoadCombinationDeterminationI & ", LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (" & LoadTypeText & ")")
                                End If
                                EchoString = EchoString & EchoPart
                                Return tempLoadFactor

                            ' Uses the favourable factor, which is 1 when no soil code applies.
                            Case BehaveType.BT_Favorable
                                tempLoadFactor = GammaFavorableD
                                If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Load is treated as favorable " & LoadTypeText & " in load combination " & LoadCombinationDeterminationI & ". LF= " & tempLoadFactor & vbCrLf
                                If OptRecordXML = True Then
                                    MyXML.Add_SimpleEqual("Load is treated as favorable in load combination " & LoadCombinationDeterminationI & ", LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (" & LoadTypeText & ")")
                                End If
                                EchoString = EchoString & EchoPart
                                Return tempLoadFactor

                            ' Adds only a note; the factor is then chosen from the load direction
                            ' below.
                            Case BehaveType.BT_Auto
                                If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Load is treated automatically in load combination " & LoadCombinationDeterminationI & "." & vbCrLf
                        End Select

                    Else
                        ' An index beyond the upper bound is reported and the automatic procedure
                        ' is used instead. The count printed is the upper bound from
                        ' GetUpperBound.
                        If OptionIgnoreParatieCommentsB = False Then
                            EchoPart = EchoPart & MySpaceS & "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & MyNloadcombinations & vbCrLf
                            EchoPart = EchoPart & MySpaceS & "* Normal load factors used, with automatic selection." & vbCrLf
                        End If

                    End If
                Catch ex As Exception

                    ' Any exception in the lookup ends up here and is treated like a missing
                    ' combination.
                    If OptionIgnoreParatieCommentsB = False Then
                        EchoPart = EchoPart & MySpaceS & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                        EchoPart = EchoPart & MySpaceS & "* Normal load factors used, with automatic selection." & vbCrLf
                    End If

                End Try

            End If
            ' The sum of the two end intensities decides the direction. For example, qz = 10 and
            ' -4 give Wg = 6, which the messages describe as pushing down.
            Wg = MyL.GetStageZ(0, MaxN1) + MyL.GetStageZ(1, MaxN1)

            ' With unfavourable set to downwards, Wg >= 0 takes tempFi, so a zero sum counts as
            ' unfavourable.
            If UnfavorableDown = True Then
                If Wg >= 0 Then
                    tempLoadFactor = tempFi
                    If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Auto Procedure: Unfavorable dir downwards, load is pushing down. Load is treated as unfavorable" & LoadTypeText & " LF=" & tempLoadFactor & vbCrLf
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleEqual("Unfavorable dir downwards, load is pushing down, LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (treated as unfavorable " & LoadTypeText & ")")
                    End If
                Else
                    tempLoadFactor = GammaFavorableD
                    If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Auto Procedure: Unfavorable dir downwards, load is pushing upwards. Load is treated as favorable" & LoadTypeText & " LF=" & tempLoadFactor & vbCrLf
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleEqual("Unfavorable dir downwards, load is pushing upwards, LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (treated as favorable " & LoadTypeText & ")")
                    End If
                End If
            Else
                ' With unfavourable set to upwards, only Wg > 0 takes the favourable factor. A
                ' zero or negative sum takes tempFi, so zero counts as unfavourable in both modes.
                ' For example, Wg = 6 here gives GammaFavorableD.
                If Wg > 0 Then
                    tempLoadFactor = GammaFavorableD
                    If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Auto Procedure: Unfavorable dir upwards, load is pushing upwards. Load is treated as favorable" & LoadTypeText & " LF=" & tempLoadFactor & vbCrLf
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleEqual("Unfavorable dir upwards, load is pushing upwards, LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (treated as favorable " & LoadTypeText & ")")
                    End If
                Else
                    tempLoadFactor = tempFi
                    If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Auto Procedure: Unfavorable dir upwards, load is pushing down. Load is treated as unfavorable" & LoadTypeText & " LF=" & tempLoadFactor & vbCrLf
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleEqual("Unfavorable dir upwards, load is pushing down, LF", MyIndex, (Math.Round(tempLoadFactor, 3)), " (treated as unfavorable " & LoadTypeText & ")")
                    End If
                End If
            End If
            If UseStandardFactorB = True Then
                Dim oldLoadFactor As Double = tempLoadFactor
                ' For example, 1.5 / 1.35 = 1.111. Double division by a StandardFactor of zero
                ' yields an infinite or NaN result rather than an exception.
                tempLoadFactor = tempLoadFactor / StandardFactor
                If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(oldLoadFactor, 3) & "/" & Math.Round(StandardFactor, 3) & "= " & Math.Round(tempLoadFactor, 3) & vbCrLf
                If OptRecordXML = True Then
                    ' Records LF = old factor / standard factor, passing the rounded result, the
                    ' old factor as numerator and StandardFactor as denominator.
                    MyXML.Add_TwoParameterFractionExtended("LF", "standardized", "LF", MyIndex, "", "LF", "standard", "", Math.Round(tempLoadFactor, 3), " (due to design approach or load combination)", Math.Round(oldLoadFactor, 3), 1.0, 1.0, Math.Round(StandardFactor, 3))
                End If
            End If

            ' Closes the echo block; only the direction-based path reaches this line.
            If OptionIgnoreParatieCommentsB = False Then EchoPart = EchoPart & MySpaceS & "***** END determination of load factors for strip surcharge load " & MyIndex & vbCrLf & vbCrLf
            EchoString = EchoString & EchoPart
            Return tempLoadFactor
        End Function


        ''' <summary>
        ''' Sums Footing_Sz over the footings active at stage MyN, skipping those filtered out by
        ''' their position relative to the wall. A Nothing list returns 0. An exception inside the
        ''' loop ends it, and the sum accumulated so far is returned.
        ''' </summary>
        Public Shared Function Calculate_SZ_Footings_AtPoint(ByRef MyN As Integer, ByRef FT As List(Of FootingModule.Footing), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel) As Double
            Dim i As Integer
            Dim tempSZ As Double
            Calculate_SZ_Footings_AtPoint = 0
            If FT Is Nothing Then Exit Function
            Try

                Dim tempX As Double
                Dim tempX2 As Double

                For i = 0 To FT.Count - 1
                    If FT(i).IsActive(MyN) Then
                        ' tempX is the wall line's x at the footing's y for a wall turned
                        ' DS.AngleFromY degrees, and tempX2 is the x of the wall's far edge. With
                        ' an angle of 0, tempX equals the wall's X and tempX2 equals X + Width.
                        tempX = MyW.XCoordinate + (FT(i).CenterY - MyW.YCoordinate) * Math.Sin(DS.AngleFromY * Math.PI / 180)
                        tempX2 = MyW.XCoordinate + MyW.Width * Math.Cos(DS.AngleFromY * Math.PI / 180)
                        ' Each exclusion applies only when the footing's base lies above the wall
                        ' toe (Top - Length). It excludes a footing centred between tempX and
                        ' tempX2, one at or before tempX when x is at or past the far edge, and
                        ' one at or past tempX2 when x is at or before the wall's X. Footings
                        ' founded at or below the toe are always included.
                        If Not (FT(i).CenterX >= tempX And FT(i).CenterX <= tempX2 AndAlso FT(i).BaseElevation > MyW.Top - MyW.Length) _
                           AndAlso Not (FT(i).CenterX <= tempX And x >= MyW.XCoordinate + MyW.Width AndAlso FT(i).BaseElevation > MyW.Top - MyW.Length) _
                           AndAlso Not (FT(i).CenterX >= tempX2 And x <= MyW.XCoordinate AndAlso FT(i).BaseElevation > MyW.Top - MyW.Length) Then
                            ' tempSZ, passed to Footing_Sz, is added to the running total for each
                            ' footing that passes the filter.
                            Footing_Sz(FT(i), MyN, ST, x, y, z, tempSZ, MyW, v, 0, P3)
                            Calculate_SZ_Footings_AtPoint += tempSZ
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

        End Function


        ''' <summary>
        ''' This takes the load lists from P3 and DS, the stage DS.Stages(MyN), and the rotation
        ''' from Wres.RES.Thickness (the wall axis angle).
        ''' </summary>
        Public Shared Function Calculate_SZ3D_AtPointQuick(ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef qPERMcalculated As Boolean, ByRef IncludeFieldSurchargesB As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef Wres As WallAnalysis.WallSolver) As Double
            Dim THETArad As Double  'Rotation in xAxis
            THETArad = Wres.RES.Thickness
            ' DS.Stages(MyN) must exist, so MyN has to be a valid stage index of the design
            ' section. The optional standardisation arguments keep their defaults.
            Return Calculate_SZ3D_AtPoint(MyN, P3.FoundationElements, P3.Footings, DS.LineLoads, DS.Surcharges, x, y, z, v, DS.Stages(MyN), Wres, DS, tempUserCode, qPERMcalculated, IncludeFieldSurchargesB, P3, THETArad)

        End Function


        ''' <summary>
        ''' Adds the vertical stress from buildings, existing footings, line loads and strip
        ''' surcharges. A source that throws counts as 0 instead of aborting the total.
        ''' </summary>
        Public Shared Function Calculate_SZ3D_AtPoint(ByRef MyN As Integer, ByRef BL As List(Of BuildingModel.Building), ByRef FT As List(Of FootingModule.Footing), ByRef LL As List(Of LineLoads.LineLoad), ByRef SUR As List(Of SurchargeCalculations.Surcharge), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef qPERMcalculated As Boolean, ByRef IncludeFieldSurchargesB As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef THETArad As Double, Optional ByVal UseStandardFactorB As Boolean = False, Optional ByVal StandardFactor As Double = 1) As Double

            Dim lfMyN_N0k As Double = tempUserCode.Cases(0).F_LV
            Dim lfMyN_NAk As Double = tempUserCode.Cases(0).F_LP

            Dim SZbuildings As Double
            Dim SZfooting As Double
            Dim SZstrip As Double
            Dim SZneg As Double
            Dim SZll As Double

            Try
                SZbuildings = Calculate_SZ_BuildingFootings_AtPoint(MyN, BL, x, y, z, v, ST, MyW, DS, tempUserCode, P3)
            Catch ex As Exception
                SZbuildings = 0.0#
            End Try

            ' qPERMcalculated is updated from the building and footing results before it is handed
            ' to the line-load and strip calculators, so this order of calls has to be kept.
            qPERMcalculated = qPERMcalculated + SZbuildings

            'Soil pressure due to existing footings
            Try
                SZfooting = Calculate_SZ_Footings_AtPoint(MyN, FT, x, y, z, v, ST, MyW, DS, P3)
            Catch ex As Exception
                SZfooting = 0.0#
            End Try
            qPERMcalculated = qPERMcalculated + SZfooting

            'Surcharge load strips and point loads qz:
            Try
                ' Line loads and strips always use soil case 0 here, whatever case the caller
                ' works with.
                SZll = Calculate_SZ_LineLoads_AtPoint(MyN, LL, x, y, z, v, ST, DS, qPERMcalculated, tempUserCode.Cases(0))
            Catch ex As Exception
                SZll = 0.0#
            End Try
            Try
                SZstrip = Calculate_SZ_StripLoads_AtPoint(MyN, SUR, x, y, z, v, ST, MyW, DS, qPERMcalculated, False, tempUserCode.Cases(0), P3)
            Catch ex As Exception
                SZstrip = 0.0#
            End Try
            If SZstrip > 0.0# Then
                SZstrip = SZstrip
            End If
            ' The total of the four sources; every caught failure has contributed 0.
            Calculate_SZ3D_AtPoint = SZbuildings + SZfooting + SZll + SZstrip

            Try
                Dim tempX As Double = MyW.XCoordinate
                Dim tempY As Double = MyW.YCoordinate

                Dim tempSurface = ST.LeftSurface(0)

                Dim tempXst As Double = ST.GetRightXLimit
            Catch ex As Exception
            End Try

            Calculate_SZ3D_AtPoint += SZneg

        End Function


        ''' <summary>
        ''' IgnoreSide is passed twice, once as the general side filter and once as
        ''' IgnoreSideStripSurcharges, so strip surcharges are filtered to the same side as the
        ''' other sources.
        ''' </summary>
        Public Shared Function Calculate_SX3D_AtPointQuick(ByRef MyN As Integer, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseRigidityEquations As Boolean, ByRef tempWarningMindlin As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef Wres As WallAnalysis.WallSolver) As Double
            Return Calculate_SX3D_AtPoint(MyN, P3.FoundationElements, P3.Footings, DS.LineLoads, DS.Surcharges, x, y, z, v, DS.Stages(MyN), Wres, DS, IgnoreSide, THETArad, tempUserCode, DR_Side, SoilCase1, UseStandardFactorB, StandardFactor, UseRigidityEquations, tempWarningMindlin, P3, IgnoreSide)
        End Function


        ''' <summary>
        ''' Adds the horizontal stress from buildings, existing footings, line loads and strip
        ''' surcharges, with each failing source counted as 0. When a caller omits
        ''' IgnoreSideStripSurcharges, it is 0.
        ''' </summary>
        Public Shared Function Calculate_SX3D_AtPoint(ByRef MyN As Integer, ByRef BL As List(Of BuildingModel.Building), ByRef FT As List(Of FootingModule.Footing), ByRef LL As List(Of LineLoads.LineLoad), ByRef SUR As List(Of SurchargeCalculations.Surcharge), ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef DS As SummaryTableBuilder.DesignSection, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DR_Side As Integer, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseRigidityEquations As Boolean, ByRef tempWarningMindlin As Boolean, ByRef P3 As CountryLookup.ProjectModel, Optional ByVal IgnoreSideStripSurcharges As Integer = 0) As Double

            Dim SXbuildings As Double
            Dim SXfooting As Double
            Dim SXpier As Double
            Dim SXstrip As Double
            Dim SXneg As Double
            Dim SXll As Double

            Dim lfMyN_N0k As Double = tempUserCode.Cases(0).F_LV
            Dim lfMyN_NAk As Double = tempUserCode.Cases(0).F_LP

            ' The stage's mElasticLoads value is passed on to the line-load calculation below.
            Dim lfMyN_XEk As Double = (ST.mElasticLoads)
            Dim tempString As String
            Try
                ' The building calculation receives F_LP of soil case 0 as its factor.
                SXbuildings = Calculate_SX_BuildingFootings_AtPoint(MyN, BL, x, y, z, v, ST, MyW, DS, IgnoreSide, THETArad, lfMyN_NAk, False, P3)
            Catch ex As Exception
                SXbuildings = 0.0#
            End Try

            'Soil pressure due to existing footings
            Try
                ' The footing calculation receives the caller's soil case, standardisation
                ' settings and Mindlin warning flag. tempString is not read after the call.
                SXfooting = Calc_SX3D_Footings_AtPoint(MyN, FT, ST, x, y, z, IgnoreSide, THETArad, MyW, v, DR_Side, DS, tempUserCode, SoilCase1, tempString, UseStandardFactorB, StandardFactor, tempWarningMindlin, P3)

            Catch ex As Exception
                SXfooting = 0.0#
            End Try

            'Surcharge load strips and point loads qz:
            Try
                SXll = Calculate_SH_LineLoads_AtPoint(MyN, LL, x, y, z, v, ST, MyW, DS, IgnoreSide, tempUserCode.Cases(0), lfMyN_XEk, P3)

            Catch ex As Exception
                SXll = 0.0#
            End Try

            Try
                ' Strip surcharges use IgnoreSideStripSurcharges rather than IgnoreSide, so the
                ' two filters can differ when this function is called directly.
                SXstrip = Calculate_SH_StripLoads_AtPoint(MyN, SUR, x, y, z, v, ST, MyW, DS, UseRigidityEquations, tempUserCode.Cases(0), P3, IgnoreSideStripSurcharges)
            Catch ex As Exception
                SXstrip = 0.0#
            End Try
            If SXstrip > 0.0# Then
                SXstrip = SXstrip
            End If
            SXneg = 0.0#
            Return SXbuildings + SXfooting + SXll + SXstrip + SXneg + SXpier
        End Function

        ''' <summary>
        ''' Has no As clause, so under Option Strict Off it returns Object holding the Double SX.
        ''' The result is 0 when the footing is inactive at stage MyN or the point lies on the
        ''' excluded side.
        ''' </summary>
        Public Shared Function Calc_SX3D_Footing_AtPoint(ByRef MyN As Integer, ByRef FT As FootingModule.Footing, ByRef ST As StageListHelpers.StageSettings, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef MyW As WallAnalysis.WallSolver, ByRef v As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel)

            Dim SX As Double
            ' Footing_Sx is given one plate per metre.
            Dim MyNumberOfPilePlatesPerMeter As Double = 1.0#

            If FT.IsActive(MyN) Then
                ' IgnoreSide -1 keeps only points with x < CenterX, and 1 keeps only x > CenterX.
                ' A point exactly at CenterX is skipped in both cases, and any other value applies
                ' no filter. For example, CenterX = 5, x = 3 and IgnoreSide = 1 return 0.
                Select Case IgnoreSide
                    Case -1
                        If x < FT.CenterX Then
                        Else
                            ' Jumps past Footing_Sx, leaving SX at its default 0.
                            GoTo Skipi
                        End If

                    Case 1
                        If x > FT.CenterX Then
                        Else
                            GoTo Skipi
                        End If

                End Select

                ' SX, passed to Footing_Sx together with the factor MyLF, is the value returned
                ' below.
                Footing_Sx(FT, MyN, ST, x, y, z, SX, MyNumberOfPilePlatesPerMeter, MyW, v, THETArad, MyLF, tempWarningMindlin, DS, P3)
Skipi:
            End If
            Return SX
        End Function
    End Class
End Module
