' Picks the partial load factor for one strip surcharge load at a given stage and returns it,
' while appending a readable trace to EchoString and, when asked, formula lines to MyXML. The
' unfavourable and favourable factors come from the active soil code case, or stay at 1.0 when no
' code is in force. A load combination set on the design section can fix the choice as favourable,
' unfavourable or ignored; otherwise an automatic rule decides from the excavation side and where,
' or which way, the load acts. When standardisation is on, the chosen factor is then divided by
' StandardFactor.
Option Strict Off
Option Explicit On

Imports CBIOS4NET
Imports System.Reflection

Imports HelixPile.MOD_DesignSection

Partial Module MOD_DeepCalculator

    Partial Public Class DeepCalculatorSimple
        ''' <summary>
        ''' Of its ByRef arguments, this function assigns only EchoString. MyN1 is the stage,
        ''' MyIndex is the load's position in the combination's surcharge factor list, and DR_Side
        ''' picks the excavation side: zero or negative is the right, positive is the left, as the
        ''' trace text reads.
        ''' </summary>
        Public Shared Function LoadFactor_StripSurcharge(ByRef MyN1 As Integer, ByRef MyL As SurchargeCalculations.Surcharge, ByRef MyIndex As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyST As StageListHelpers.StageSettings,
    ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer,
    ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef MySpaceS As String,
    ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder
                    ) As Double
            ' Vhelp gathers this call's trace lines and starts as Nothing, which the & operator
            ' treats as an empty string, so the first append needs no setup.
            Dim Vhelp As String
            Dim TempUnFavourLoadFactor, TempFavourLoadFactor As Double
            Const DefaultFactor As Double = 1.0#
            Dim LoadComb As Integer = -1
            Dim LoadFactor As Double = DefaultFactor
            Dim XAutoSelect As Double
            Dim n, KeusSurchargex As Integer
            Dim CalcStageN As Integer
            Dim StringS As String
            ' Both factors start at 1.0, so a load with no soil code in force, or one the code
            ' lookup leaves unchanged, ends up with a neutral factor of 1.
            TempUnFavourLoadFactor = 1.0#
            TempFavourLoadFactor = 1.0#
            ' Clamps the requested stage to the last stage the section has, so the stage-dependent
            ' getters below are never asked past it; for example MyN1 = 5 with 3 stages reads the
            ' stage 3 values.
            CalcStageN = System.Math.Min(MyN1, DS.GetNumberOfStages())
            ' The load type description is reused in nearly every trace and XML line below.
            StringS = LoadTypeHelpers.LoadTypeCatalog.LoadTypeDescriptions(MyL.Type)

            'Determine load factor ********************************************************************
            If OptionIgnoreParatieCommentsB = False Then
                Vhelp = Vhelp & MySpaceS & _
                "* Stage: " & CStr(MyN1) & ", examine surcharge load " & CStr(MyIndex) & " 1st point at Elev. " & CStr(Math.Round(MyL.GetZ(0, CalcStageN), 3)) & ", x= " & CStr(Math.Round(MyL.GetX(0), 3)) & ", qx = " & CStr(Math.Round(MyL.GetStageX(0, CalcStageN), 3)) & ", qz= " & CStr(Math.Round(MyL.GetStageZ(0, CalcStageN), 3)) & vbCrLf
                Vhelp = Vhelp & MySpaceS & _
                "*                                   2nd point at Elev. " & CStr(Math.Round(MyL.GetZ(1, CalcStageN), 3)) & ", x= " & CStr(Math.Round(MyL.GetX(1), 3)) & ", qx = " & CStr(Math.Round(MyL.GetStageX(1, CalcStageN), 3)) & ", qz= " & CStr(Math.Round(MyL.GetStageZ(1, CalcStageN), 3)) & vbCrLf
            End If
            If OptRecordXML = True Then
                MyXML.Add_SimpleText("Strip surcharge " & MyL.Name & " is a " & StringS)
            End If

            ' The soil-code branch and the multiple-code branch make the same lookup for case
            ' SoilCase1. Only when neither flag is set is the unfavourable factor forced to 1.0,
            ' and the favourable one keeps its 1.0 default.
            If MyST.SoilCode_Use Then
                Call SetSoilCaseLoadFactors(MyL.Type, tempUserCode.Cases(SoilCase1), TempUnFavourLoadFactor, TempFavourLoadFactor, False, False)
            ElseIf MyST.UseMultipleCodes Then
                Call SetSoilCaseLoadFactors(MyL.Type, tempUserCode.Cases(SoilCase1), TempUnFavourLoadFactor, TempFavourLoadFactor, False, False)
            Else
                TempUnFavourLoadFactor = 1.0#
            End If

            ' Any path that leaves the combination block without choosing a factor still holds the
            ' unfavourable value here.
            LoadFactor = TempUnFavourLoadFactor 'load factor starts at unfavourable

            ' A negative index means no combination is assigned, so the automatic rule alone
            ' decides. And evaluates both sides here, which is harmless because both are plain
            ' reads.
            If DS.UseLoadCombination And (DS.LoadCombinationIndex >= 0) Then 'do only if applicable
                Try
                    ' n is the highest valid combination index. An index above it logs a notice
                    ' and jumps straight to the automatic rule.
                    n = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    LoadComb = DS.LoadCombinationIndex 'store for easier reference
                    If LoadComb > n Then
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Load combination " & CStr(DS.LoadCombinationIndex) & " does not exist, combinations available are " & CStr(n) & vbCrLf
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo CONTINUE1
                    End If
                    ' Any exception from here down to End Select lands in the Catch below, for
                    ' example MyIndex falling outside the combination's surcharge list. The Catch
                    ' logs the notice and falls through to the automatic rule, the same as an
                    ' out-of-range combination.
                    KeusSurchargex = FootingLoadFactors.LoadCombinations(LoadComb).SurchargeFactors(MyIndex).Factor
                    ' Favorable, Unfavorable and Ignore each set the factor and jump to CONTINUE2,
                    ' bypassing the automatic rule. Auto only logs, and Auto or any unlisted value
                    ' falls out of the Select into the automatic rule.
                    Select Case KeusSurchargex
                        Case BehaveType.BT_Favorable
                            LoadFactor = TempFavourLoadFactor 'overrule automatic selection
                            If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Load is treated as favorable " & StringS & _
                                                " in load combination " & CStr(LoadComb) & ". LF= " & _
                                                CStr(LoadFactor) & vbCrLf
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleEqual("Load is treated as favorable in load combination " & CStr(LoadComb) & ", LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (" & StringS & ")")
                            End If
                            GoTo CONTINUE2
                        Case BehaveType.BT_Unfavorable
                            LoadFactor = TempUnFavourLoadFactor 'overrule automatic selection
                            If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Load is treated as unfavorable" & StringS & " in load combination " & CStr(LoadComb) & ". LF= " & CStr(LoadFactor) & vbCrLf
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleEqual("Load is treated as unfavorable in load combination " & CStr(LoadComb) & ", LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (" & StringS & ")")
                            End If
                            GoTo CONTINUE2
                        Case BehaveType.BT__Ignore
                            ' An ignored load gets 0, which stays 0 after standardisation because
                            ' it is divided, not offset.
                            LoadFactor = 0.0#
                            If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "*Load is ignored in load combination " & CStr(LoadComb) & ". LF= 0" & vbCrLf
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleEqual("Load is ignored in load combination " & CStr(LoadComb) & ", LF", MyIndex, "0", " ")
                            End If
                            GoTo CONTINUE2
                        Case BehaveType.BT_Auto
                            If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & _
                             "* Load is treated automatically in load combination " & CStr(LoadComb) & "." & vbCrLf
                    End Select
                Catch Excep As Exception
                    If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Load combination " & CStr(DS.LoadCombinationIndex) & " does not exist." & vbCrLf
                    If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Normal load factors used, with automatic selection." & vbCrLf
                End Try
            End If
' Reached when no combination is used, the combination index is out of range, reading it threw, or
' it asks for automatic treatment.
CONTINUE1:

            ' A load on the wall is judged by the direction of its horizontal push, and a load off
            ' the wall by its position relative to the wall.
            If MyL.IsOnWall Then

                ' Summing both end points' stage qx gives the net horizontal push, and a positive
                ' sum is read as pushing right. For example, qx values of 4 and -6 sum to -2,
                ' which is pushing left.
                XAutoSelect = MyL.GetStageX(0, CalcStageN) + MyL.GetStageX(1, CalcStageN)
                ' With the excavation on the right, a zero or rightward push is unfavourable. With
                ' the excavation on the left, only a strictly positive sum is favourable. So a
                ' zero sum comes out unfavourable on either side.
                If DR_Side <= 0 Then
                    If XAutoSelect >= 0.0# Then
                        LoadFactor = TempUnFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the right, load is pushing to the right. Load is treated as unfavorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the right, load is pushing to the right, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as unfavorable " & StringS & ")")
                        End If
                    Else
                        LoadFactor = TempFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the right, load is pushing to the left. Load is treated as favorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the right, load is pushing to the left, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as favorable " & StringS & ")")
                        End If
                    End If
                Else
                    If XAutoSelect > 0.0# Then
                        LoadFactor = TempFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the left, load is pushing to the left. Load is treated as favorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the left, load is pushing to the left, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as favorable " & StringS & ")")
                        End If
                    Else
                        LoadFactor = TempUnFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the left, load is pushing to the right. Load is treated as unfavorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the left, load is pushing to the right, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as unfavorable " & StringS & ")")
                        End If
                    End If
                End If
            Else
                'not on wall
                n = MyST.LeftSurface.GetUpperBound(0)
                ' The wall position is taken as the x of the last point of the stage's left
                ' surface, so LeftSurface must hold at least one point.
                Dim XWall As Double = MyST.LeftSurface(n).X
                If DR_Side <= 0 Then
                    ' Only the strip's first point is compared, so a strip crossing the wall is
                    ' classed by where it starts, and a first point exactly at the wall counts as
                    ' left side. For example, with XWall = 0, a strip from -2 to 3 counts as on
                    ' the left.
                    If MyL.GetX(0) <= XWall Then
                        LoadFactor = TempUnFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the right, load is on left side. Load is treated as unfavorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the right, load is on left side, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as unfavorable " & StringS & ")")
                        End If
                    Else
                        LoadFactor = TempFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the right, load is on right. Load is treated as favorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the right, load is on right side, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as favorable " & StringS & ")")
                        End If
                    End If
                Else
                    ' Mirror of the right-excavation case: with the excavation on the left, a load
                    ' on the left side is favourable and a load on the right is unfavourable.
                    If MyL.GetX(0) <= XWall Then
                        LoadFactor = TempFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the left, load is on left side. Load is treated as favorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the left, load is on left side, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as favorable " & StringS & ")")
                        End If
                    Else
                        LoadFactor = TempUnFavourLoadFactor
                        If OptionIgnoreParatieCommentsB = False Then Vhelp = Vhelp & MySpaceS & "* Auto Procedure: Excavation on the left, load is on right side. Load is treated as unfavorable" & StringS & " LF=" & CStr(LoadFactor) & vbCrLf
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleEqual("Excavation on the left, load is pushing to the right, LF", MyIndex, CStr(Math.Round(LoadFactor, 3)), " (treated as unfavorable " & StringS & ")")
                        End If
                    End If
                End If
            End If
CONTINUE2:
            ' Applies on every path, including combination overrides: the chosen factor is divided
            ' by StandardFactor. For example, 1.5 / 1.35 is traced as 1.111.
            If UseStandardFactorB Then
                Dim TempAn As Double = LoadFactor
                LoadFactor = TempAn / StandardFactor
                If OptionIgnoreParatieCommentsB = False Then
                    Vhelp = Vhelp & MySpaceS & "* Load factors standardized by LF= LFbase / LFstandard = " & CStr(Math.Round(TempAn, 3)) & "/" & CStr(Math.Round(StandardFactor, 3)) & "= " & CStr(Math.Round(LoadFactor, 3)) & vbCrLf
                End If
                If OptRecordXML = True Then
                    ' The XML line records the same division as a fraction, numerator TempAn over
                    ' denominator StandardFactor, both rounded to three decimals.
                    MyXML.Add_TwoParameterFractionExtended("LF", "standardized", "LF", MyIndex, "", "LF", "standard", "", CStr(Math.Round(LoadFactor, 3)), " (due to design approach or load combination)", Math.Round(TempAn, 3), 1, 1, Math.Round(StandardFactor, 3))
                End If
            End If
            ' The END marker closes this load's block in the trace, so consecutive loads stay
            ' visually separated.
            If OptionIgnoreParatieCommentsB = False Then
                Vhelp = Vhelp & MySpaceS & "***** END determination of load factors for strip surcharge load " & CStr(MyIndex) & vbCrLf & vbCrLf
            End If
            ' The whole trace is joined to EchoString in one step after all branching, so nothing
            ' is echoed if an uncaught error occurs earlier.
            EchoString = EchoString & Vhelp
            ' The returned factor is the standardised one whenever UseStandardFactorB is set,
            ' otherwise the raw chosen factor.
            LoadFactor_StripSurcharge = LoadFactor

        End Function
    End Class
End Module
