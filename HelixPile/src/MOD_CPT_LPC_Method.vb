''' <summary>
''' Computes LPC unit shaft friction and unit tip resistance from cone resistance. Return_fs maps a
''' concrete section code to an LPC pile type and reads the soil code, fines percentage and
''' plasticity index from the soil layer. Return_fsBase then asks SideCurvesApplicable which side
''' curves apply and evaluates each one, averaging when two are returned. Return_qUlt picks one tip
''' curve by soil family. Both lists are filled by the constructor through
''' PileDesignMethods.PileMethod, and the constants index into them.
''' </summary>
Module MOD_CPT_LPC_Method

    Public Class CPT_LPC_method

        Public CapMethodsFS As New List(Of PileDesignMethods.PileMethod)
        Public TipMethodsFS As New List(Of PileDesignMethods.PileMethod)

        ''' <summary>
        ''' These are indexes into CapMethodsFS; the clay/silt curves occupy positions 0, 1 and 3.
        ''' </summary>
        Public Const SIDE_ClaysSilts_Curve1 As Integer = 0
        Public Const SIDE_ClaysSilts_Curve2 As Integer = 1
        Public Const SIDE_ClaysSilts_Curve3 As Integer = 3

        Public Const SIDE_SandsGravel_Curve1 As Integer = 4
        Public Const SIDE_SandsGravel_Curve2 As Integer = 5
        Public Const SIDE_SandsGravel_Curve3 As Integer = 6
        Public Const SIDE_SandsGravel_Curve4 As Integer = 7

        Public Const LPLC_PILE_TYPE_A As Integer = 0
        Public Const LPLC_PILE_TYPE_B As Integer = 1
        Public Const LPLC_PILE_TYPE_C As Integer = 2

        Public Const Tip_ClaySilts As Integer = 0
        Public Const Tip_SandGravel As Integer = 1

        Sub New()
            '   Setup side curves
            SetUpSideMethods()
            SetUpTipMethods()
        End Sub
        Public Sub SetUpSideMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetSideMethods_LPCL(CapMethodsFS)
        End Sub
        Public Sub SetUpTipMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetTipMethods_LPCL(TipMethodsFS)
        End Sub

        ''' <summary>
        ''' Section code 9 maps to type B, 7 to type C, and every other code to type A.
        ''' </summary>
        Function ReturnLPCL_PileType(ByRef PILE_SECTION As Integer) As Integer

            ReturnLPCL_PileType = LPLC_PILE_TYPE_A

            Select Case PILE_SECTION
                Case 9
                    ReturnLPCL_PileType = LPLC_PILE_TYPE_B
                Case 7
                    ReturnLPCL_PileType = LPLC_PILE_TYPE_C
            End Select
        End Function

        ''' <summary>
        ''' Returns the side-curve indexes for one layer. Normally there is one index, two when a
        ''' clay/silt cone value lies between the two lower thresholds, and none for soil codes
        ''' outside 0–3.
        ''' </summary>
        Function SideCurvesApplicable(ByRef LPC_PILE_TYPE As Integer, ByRef qC As Double, ByRef SOIL_TYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PERCENT_FINES As Double, ByRef PlasticityIndex As Double) As List(Of Integer)

            Dim res As New List(Of Integer)

            Select Case SOIL_TYPE

                Case 1, 2

                    '   CASE 1 T/sign^2 <= qc <=7.0 T/sign^2   ---------   USE LOWER CURVE ONLY
                    '   CASE 2 qc >= 12.0 T/sign^2             ---------   SHAFT BEARING CRITICAL   USE UPPER CURVE ONLY
                    '   CASE 3 7.0 T/sign^2 < qc < 12.0 T/sign ----------  average the two curves
                    Dim NO_ADJUSTMENT As Double = 700.0
                    ' These thresholds are in unit system 2 units; the block below rescales all
                    ' three by the same SectionModulus ratio when another system is active.
                    Dim ORIGINAL_INCREASE As Double = 1200.0
                    Dim UPPER_LIMIT As Double = 2500.0

                    '   convert units if required
                    If MyI.UnitSystem <> 2 Then

                        NO_ADJUSTMENT *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

                        ORIGINAL_INCREASE *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

                        UPPER_LIMIT *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

                    End If

                    ' The tests run in order, so the fines condition only matters at or above
                    ' UPPER_LIMIT. For example, qC 3000 with 60 percent fines gives curve 3, while
                    ' 40 percent fines falls through to curve 2; qC 900 gives curves 1 and 2,
                    ' which are averaged.
                    If qC <= NO_ADJUSTMENT Then
                        res.Add(SIDE_ClaysSilts_Curve1)
                    ElseIf qC >= UPPER_LIMIT AndAlso (PERCENT_FINES >= 51 And PERCENT_FINES <= 80) Then
                        res.Add(SIDE_ClaysSilts_Curve3)
                    ElseIf qC >= ORIGINAL_INCREASE Then
                        res.Add(SIDE_ClaysSilts_Curve2)
                    ElseIf (NO_ADJUSTMENT < qC And qC < ORIGINAL_INCREASE) Then
                        res.Add(SIDE_ClaysSilts_Curve1)
                        res.Add(SIDE_ClaysSilts_Curve2)
                    Else

                    End If

                Case 0, 3

                    Dim SECTION_TYPE_A1_CONSTRAINT As Double = 3500.0
                    Dim SECTION_TYPE_C1_CONSTRAINT As Double = 7500.0

                    '   convert units if required
                    If MyI.UnitSystem <> 2 Then
                        SECTION_TYPE_A1_CONSTRAINT *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                        SECTION_TYPE_C1_CONSTRAINT *= UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                    End If

                    ' Cone values up to the A1 constraint use curve 1 for every pile type. Above
                    ' it, type C always gets curve 2, and other types get curve 2 up to the C1
                    ' constraint and curve 3 beyond. Example: qC 8000 in unit system 2 gives curve
                    ' 3 for type A and curve 2 for type C.
                    If qC <= SECTION_TYPE_A1_CONSTRAINT Then
                        res.Add(SIDE_SandsGravel_Curve1)    '   for all cases regardless
                    Else
                        '---------------------------------------------------------------
                        '   NEW UPDATED VERSION              - OPTION 2 (AS OF JULY 2018)
                        '---------------------------------------------------------------
                        If LPC_PILE_TYPE = LPLC_PILE_TYPE_C Then
                            res.Add(SIDE_SandsGravel_Curve2)
                        ElseIf qC <= SECTION_TYPE_C1_CONSTRAINT Then
                            res.Add(SIDE_SandsGravel_Curve2)
                        Else
                            res.Add(SIDE_SandsGravel_Curve3)
                        End If
                    End If
            End Select

            Return res

        End Function
        ''' <summary>
        ''' Entry point that takes a soil layer; the section code is converted to an LPC pile type
        ''' before the curves are chosen.
        ''' </summary>
        Public Function Return_fs(ByRef CONC_SECTION_TYPE As Integer, ByRef qC As Double, ByRef SL As EarthPressure.SoilLayer2, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim L1 As Integer = ReturnLPCL_PileType(CONC_SECTION_TYPE)

            Return Return_fsBase(L1, qC, SL.SoilType, MyI, SL.PercentFines, SL.PIindex)

        End Function
        Function Return_fsBase(ByRef LPC_PILE_TYPE As Integer, ByRef qC As Double, ByRef SOIL_TYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PERCENT_FINES As Double, ByRef PlasticityIndex As Double) As Double

            Dim fact As Double = 0, L1 As New List(Of Double)
            Dim AC As New List(Of Integer)

            AC = SideCurvesApplicable(LPC_PILE_TYPE, qC, SOIL_TYPE, MyI, PERCENT_FINES, PlasticityIndex)

            ' When two curves apply, each is evaluated at qC and the results are averaged; e.g. 40
            ' and 60 give 50. An empty list leaves fact at 0.
            If AC.Count > 1 Then
                For i = 0 To AC.Count - 1
                    Dim value As Double = CapMethodsFS(AC(i)).ResistanceModels(0).ReturnVal(qC, MyI)
                    L1.Add(value)
                    fact += value
                Next
                fact /= AC.Count
            ElseIf AC.Count = 1 Then
                fact = CapMethodsFS(AC(0)).ResistanceModels(0).ReturnVal(qC, MyI)
            End If

            Return fact
        End Function
        ''' <summary>
        ''' Soil codes 1 and 2 use the clay/silt tip curve, and codes 0 and 3 the sand/gravel curve.
        ''' Any other code skips the Return, so the function yields its default value of 0.
        ''' </summary>
        Public Function Return_qUlt(ByRef qC As Double, ByRef SOIL_TYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim RESINDEX As Integer = -1
            Select Case SOIL_TYPE

                Case 1, 2
                    RESINDEX = Tip_ClaySilts
                Case 0, 3
                    RESINDEX = Tip_SandGravel
            End Select
            If RESINDEX >= 0 Then
                Return TipMethodsFS(RESINDEX).ResistanceModels(0).ReturnVal(qC, MyI)
            End If

        End Function
    End Class
End Module
