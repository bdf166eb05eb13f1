''' <summary>
''' Computes LPCL side and tip resistance from curves that the constructor loads through
''' PileDesignMethods.PileMethod. For side resistance, Return_fs maps the pile type to an LPCL type
''' and reads soil type, fines percentage and plasticity index from the layer. SideCurvesApplicable
''' then compares the input value against unit-scaled limits to list the applicable curves.
''' Return_fsBase averages their values. Tip resistance uses one curve, chosen by soil type alone.
''' </summary>
Module LpclModule

#Region "Class Definition"

    Public Class LpclPile

#Region "Members"

        Public SideCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

        Public TipCurves As List(Of PileDesignMethods.PileMethod) = New List(Of PileDesignMethods.PileMethod)

        Public Const LpclKindZero As Integer = 0
        Public Const LpclKindOne As Integer = 1
        Public Const LpclKindThree As Integer = 3
        Public Const LpclKindFour As Integer = 4
        Public Const LpclKindFive As Integer = 5
        Public Const LpclKindSix As Integer = 6
        Public Const LpclKindSeven As Integer = 7

        Public Const CurveKindZero As Integer = 0
        Public Const CurveKindOne As Integer = 1
        Public Const CurveKindTwo As Integer = 2

        Public Const ShapeKindZero As Integer = 0
        Public Const ShapeKindOne As Integer = 1

#End Region

#Region "Functions"

        ''' <summary>
        ''' Both lists are filled here, and every later lookup indexes into them.
        ''' </summary>
        Public Sub New()
            SetUpSideMethods()
            SetUpTipMethods()
        End Sub

        Public Sub SetUpSideMethods()
            Dim lpclMgr As New PileDesignMethods.PileMethod

            lpclMgr.SetSideMethods_LPCL(SideCurves)
        End Sub

        Public Sub SetUpTipMethods()
            Dim lpclMgr As New PileDesignMethods.PileMethod

            lpclMgr.SetTipMethods_LPCL(TipCurves)
        End Sub

        Public Function ReturnLPCL_PileType(ByRef pileType As Integer) As Integer
            Dim lpclType As Integer

            ' Only two pile types get their own LPCL type; every other pile type, including
            ' unknown ones, falls to the Case Else default.
            Select Case pileType
                Case BinaryResources.GetInt(18)
                    lpclType = BinaryResources.GetInt(3)
                Case BinaryResources.GetInt(20)
                    lpclType = BinaryResources.GetInt(0)
                Case Else
                    lpclType = BinaryResources.GetInt(1)
            End Select

            Return lpclType
        End Function

        Public Function SideCurvesApplicable(ByRef lpclType As Integer, ByRef inputValue As Double, ByRef soilType As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef percentFines As Double, ByRef plasticityIndex As Double) As List(Of Integer)
            ' The list can hold zero, one or two curve indices. An empty list means no branch
            ' below matched, for example a soil type outside 0 to 3.
            Dim curves As New List(Of Integer)

            Select Case soilType
                Case 1, 2
                    Dim lowLimit As Double = BinaryResources.GetDouble(874)
                    Dim midLimit As Double = BinaryResources.GetDouble(510)
                    Dim highLimit As Double = BinaryResources.GetDouble(1882)

                    ' The limits are stored in one unit system. For any other system they are
                    ' scaled by the ratio of two MaterialTable SectionModulus entries, looked up
                    ' at units.UnitSystem - GetInt(0).
                    If units.UnitSystem <> BinaryResources.GetInt(3) Then
                        lowLimit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        midLimit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        highLimit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    End If

                    ' The tests run in order and the first true one wins. A value at or below
                    ' lowLimit gets a single curve. Between lowLimit and midLimit, two curves are
                    ' listed, and Return_fsBase averages them. A value at or above highLimit takes
                    ' the high curve only if the percentFines test also holds; otherwise it drops
                    ' to the midLimit branch.
                    If inputValue <= lowLimit Then
                        curves.Add(BinaryResources.GetInt(1))
                    ElseIf inputValue >= highLimit AndAlso ((If(Not (percentFines >= BinaryResources.GetDouble(2711)), 1, 0) = BinaryResources.GetInt(1)) And (If(Not (percentFines <= BinaryResources.GetDouble(324)), 1, 0) = BinaryResources.GetInt(1))) Then
                        curves.Add(BinaryResources.GetInt(2))
                    ElseIf inputValue >= midLimit Then
                        curves.Add(BinaryResources.GetInt(0))
                    ElseIf lowLimit < inputValue And inputValue < midLimit Then
                        curves.Add(BinaryResources.GetInt(1))
                        curves.Add(BinaryResources.GetInt(0))
                    End If

                Case 0, 3
                    Dim lowLimit As Double = BinaryResources.GetDouble(2712)
                    Dim highLimit As Double = BinaryResources.GetDouble(2713)

                    If units.UnitSystem <> BinaryResources.GetInt(3) Then
                        lowLimit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        highLimit *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(units.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    End If

                    ' For soil types 0 and 3, an lpclType equal to GetInt(3) skips the highLimit
                    ' test. So any value above lowLimit gets the same curve as the middle range.
                    If inputValue <= lowLimit Then
                        curves.Add(BinaryResources.GetInt(15))
                    ElseIf lpclType = BinaryResources.GetInt(3) Then
                        curves.Add(BinaryResources.GetInt(16))
                    ElseIf inputValue <= highLimit Then
                        curves.Add(BinaryResources.GetInt(16))
                    Else
                        curves.Add(BinaryResources.GetInt(17))
                    End If
            End Select

            Return curves
        End Function

        Public Function Return_fs(ByRef pileType As Integer, ByRef inputValue As Double, ByRef layer As EarthPressure.SoilLayer2, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
            Dim lpclType As Integer = ReturnLPCL_PileType(pileType)
            Return Return_fsBase(lpclType, inputValue, layer.SoilType, units, layer.PercentFines, layer.PIindex)
        End Function

        Public Function Return_fsBase(ByRef lpclType As Integer, ByRef inputValue As Double, ByRef soilType As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef percentFines As Double, ByRef plasticityIndex As Double) As Double
            Dim fs As Double
            Dim curves As New List(Of Integer)

            curves = SideCurvesApplicable(lpclType, inputValue, soilType, units, percentFines, plasticityIndex)

            ' With more than GetInt(0) entries, the loop adds each listed curve's model value, and
            ' the sum is divided by curves.Count to give the mean.
            If curves.Count > BinaryResources.GetInt(0) Then
                For i As Integer = BinaryResources.GetInt(1) To curves.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Dim value As Double = SideCurves(curves(i)).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(inputValue, units)
                    fs += value
                Next
                fs /= curves.Count
            ElseIf curves.Count = BinaryResources.GetInt(0) Then
                fs = SideCurves(curves(BinaryResources.GetInt(1))).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(inputValue, units)
            End If

            Return fs
        End Function

        Public Function Return_qUlt(ByRef inputValue As Double, ByRef soilType As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
            Dim qult As Double
            ' The value -1 marks a soil type outside 0 to 3. The guard below decides whether any
            ' lookup happens; without one, qult stays at the Double default 0.
            Dim curve As Integer = -1

            ' Soil types 1 and 2 share one tip curve, and 0 and 3 share the other.
            Select Case soilType
                Case 1, 2
                    curve = BinaryResources.GetInt(1)
                Case 0, 3
                    curve = BinaryResources.GetInt(0)
            End Select

            If curve >= BinaryResources.GetInt(1) Then
                qult = Me.TipCurves(curve).ResistanceModels(BinaryResources.GetInt(1)).ReturnVal(inputValue, units)
            End If

            Return qult
        End Function

#End Region

    End Class

#End Region

End Module
