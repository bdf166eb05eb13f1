''' <summary>
''' Picks and evaluates LCPC 1982 side and tip resistance curves for a pile. The constructor fills
''' SideCurves and TipCurves through PileDesignMethods.PileMethod, and the order in which those
''' routines add curves fixes every index chosen here. Return_fs and Return_Qult first map pile type
''' (and, for side, pile option) to a pile group, then map the group and soil type to a curve index.
''' Finally they evaluate one resistance model of that curve at the input value in the project's
''' units.
''' </summary>
Module LcpcModule

#Region "Class Definition"

    Public Class LcpcPile

#Region "Constants"

        Public Const SideCodeZero As Integer = 0
        Public Const SideCodeOne As Integer = 1

        Public Const SideGroupZero As Integer = 0
        Public Const SideGroupOne As Integer = 1
        Public Const SideGroupTwo As Integer = 2
        Public Const SideGroupThree As Integer = 3

        'the order of the constants is consistent with the allocation of the curves
        Public Const TipGroupZero As Integer = 0
        Public Const TipGroupOne As Integer = 1
        Public Const TipGroupTwo As Integer = 2
        Public Const TipGroupThree As Integer = 3
        Public Const TipGroupFour As Integer = 4
        Public Const TipGroupFive As Integer = 5
        Public Const TipGroupSix As Integer = 6
        Public Const TipGroupSeven As Integer = 7

        ''' <summary>
        ''' CurveFifteen is not used directly as a list index: SelectTipCurve and SelectSideCurve
        ''' pass it through BinaryResources.GetInt like the plain numbers beside it.
        ''' </summary>
        Public Const CurveZero As Integer = 0
        Public Const CurveOne As Integer = 1
        Public Const CurveTwo As Integer = 2
        Public Const CurveThree As Integer = 3
        Public Const CurveFour As Integer = 4
        Public Const CurveFive As Integer = 5
        Public Const CurveSix As Integer = 6
        Public Const CurveSeven As Integer = 7
        Public Const CurveEight As Integer = 8
        Public Const CurveNine As Integer = 9
        Public Const CurveTen As Integer = 10
        Public Const CurveEleven As Integer = 11
        Public Const CurveTwelve As Integer = 12
        Public Const CurveThirteen As Integer = 13
        Public Const CurveFourteen As Integer = 14
        Public Const CurveFifteen As Integer = 15

#End Region

#Region "Members"

        ''' <summary>
        ''' List containing props to curves that are used to compute skin resistance
        ''' </summary>
        Public SideCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

        ''' <summary>
        ''' List containing props to curves that are used to compute End bearing resistance
        ''' </summary>
        Public TipCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

#End Region

        ''' <summary>
        ''' Both curve lists must be filled before any Return_ or Select call, because those methods
        ''' index straight into SideCurves and TipCurves.
        ''' </summary>
        Public Sub New()
            SetUpSideMethods()
            SetUpTipMethods()
        End Sub

        Public Sub SetUpSideMethods()
            ' A separate PileMethod instance is created only to run the LCPC filling routine,
            ' which writes into this object's SideCurves list.
            Dim lcpcMgr As New PileDesignMethods.PileMethod

            lcpcMgr.SetSideMethods_LCPC_1982(SideCurves)
        End Sub

        Public Sub SetUpTipMethods()
            ' Same pattern as the side setup: the temporary PileMethod fills this object's
            ' TipCurves list.
            Dim lcpcMgr As New PileDesignMethods.PileMethod

            lcpcMgr.SetTipMethods_LCPC_1982(TipCurves)
        End Sub

        Public Function ReturnPileGroupTIP(ByRef pileType As Integer) As Integer
            ' Every pile type starts in the group returned by BinaryResources.GetInt(1) and
            ' changes only on a match below.
            Dim group As Integer = BinaryResources.GetInt(1)

            Select Case pileType
                ' A Select Case range written with To is inclusive at both ends, so both
                ' GetInt(16) and GetInt(16) + GetInt(0) fall in this branch, alongside GetInt(3).
                Case BinaryResources.GetInt(3), BinaryResources.GetInt(16) To BinaryResources.GetInt(16) + BinaryResources.GetInt(0)
                    group = BinaryResources.GetInt(0)
            End Select

            Return group
        End Function

        Public Function ReturnPileGroupSIDE(ByRef pileType As Integer, ByRef pileOption As Integer, ByVal depth As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As Integer
            ' Any pile type not matched below keeps this default group.
            Dim group As Integer = BinaryResources.GetInt(1)

            Select Case pileType
                ' For this pile type, the group depends on pileOption. It stays GetInt(3) only
                ' when the option equals GetInt(3); otherwise it becomes GetInt(0).
                Case BinaryResources.GetInt(3)
                    group = BinaryResources.GetInt(3)
                    If pileOption <> BinaryResources.GetInt(3) Then
                        group = BinaryResources.GetInt(0)
                    End If
                Case BinaryResources.GetInt(3) + 1
                    group = BinaryResources.GetInt(0)
                ' Here the option test is reversed: the group changes only when pileOption equals
                ' GetInt(3), and otherwise the default group is kept.
                Case BinaryResources.GetInt(3) + 2
                    If pileOption = BinaryResources.GetInt(3) Then
                        group = BinaryResources.GetInt(0)
                    End If
            End Select

            Return group
        End Function

        Public Function SelectTipCurve(ByRef soilType As Integer, ByRef pileType As Integer) As Integer
            Dim curve As Integer
            Dim group As Integer = ReturnPileGroupTIP(pileType)

            ' Select Case takes the first matching branch, so the literal 0 is tested before the
            ' group value held by BinaryResources.GetInt(0). If no group or soil type matches,
            ' curve keeps the Integer default 0, and TipCurves(0) is evaluated.
            Select Case group
                Case 0
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(1)
                        Case 2
                            curve = BinaryResources.GetInt(0)
                        ' Soil types 0 and 3 share one curve, so they give the same tip resistance
                        ' for the same pile group.
                        Case 0, 3
                            curve = BinaryResources.GetInt(3)
                        Case 4
                            curve = BinaryResources.GetInt(2)
                    End Select
                Case BinaryResources.GetInt(0)
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(CurveFifteen)
                        Case 2
                            curve = BinaryResources.GetInt(16)
                        Case 0, 3
                            curve = BinaryResources.GetInt(17)
                        Case 4
                            curve = BinaryResources.GetInt(18)
                    End Select
            End Select

            Return curve
        End Function

        Public Function SelectSideCurve(ByRef soilType As Integer, ByRef pileType As Integer, ByRef pileOption As Integer, ByRef depth As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim curve As Integer
            Dim group As Integer = ReturnPileGroupSIDE(pileType, pileOption, depth, units)

            ' A four-by-four lookup: the pile group picks the row, the soil type picks the entry,
            ' and soil types 0 and 3 again share an entry. An unmatched group or soil type leaves
            ' curve at 0, so SideCurves(0) is used.
            Select Case group
                Case 0
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(1)
                        Case 2
                            curve = BinaryResources.GetInt(CurveFifteen)
                        Case 0, 3
                            curve = BinaryResources.GetInt(19)
                        Case 4
                            curve = BinaryResources.GetInt(23)
                    End Select
                Case 1
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(0)
                        Case 2
                            curve = BinaryResources.GetInt(16)
                        Case 0, 3
                            curve = BinaryResources.GetInt(20)
                        Case 4
                            curve = BinaryResources.GetInt(24)
                    End Select
                Case 2
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(3)
                        Case 2
                            curve = BinaryResources.GetInt(17)
                        Case 0, 3
                            curve = BinaryResources.GetInt(21)
                        Case 4
                            curve = BinaryResources.GetInt(25)
                    End Select
                Case 3
                    Select Case soilType
                        Case 1
                            curve = BinaryResources.GetInt(2)
                        Case 2
                            curve = BinaryResources.GetInt(18)
                        Case 0, 3
                            curve = BinaryResources.GetInt(22)
                        Case 4
                            curve = BinaryResources.GetInt(26)
                    End Select
            End Select

            Return curve
        End Function

        Public Function Return_fs(ByRef pileType As Integer, ByRef pileOption As Integer, ByRef depth As Double, ByRef inputValue As Double, ByRef soilType As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
            ' depth and units are passed only to curve selection. The chosen curve itself is
            ' evaluated at inputValue.
            Dim curve As Integer = SelectSideCurve(soilType, pileType, pileOption, depth, units)
            ' Only the resistance model at slot GetInt(1) of the chosen curve is evaluated, and
            ' the converted units are handed through so the curve can scale its result.
            Return Me.SideCurves(curve).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(inputValue, units)
        End Function

        Public Function Return_Qult(ByRef pileType As Integer, ByRef inputValue As Double, ByRef soilType As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
            ' Tip selection needs only the soil type and pile type; pile option and depth do not
            ' take part.
            Dim curve As Integer = SelectTipCurve(soilType, pileType)
            Return Me.TipCurves(curve).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(inputValue, units)
        End Function

    End Class

#End Region

End Module
