''' <summary>
''' Selects an LCPC unit shaft-friction or tip-resistance curve from pile and soil codes and
''' evaluates it at the cone resistance. The constructor fills CapMethodsFS and TipMethodsFS through
''' PileDesignMethods.PileMethod. Return_fs and Return_Qult pick an index with SelectSideCurve or
''' SelectTipCurve and read the first resistance model of that list entry. Selection runs in two
''' steps: a pile group is found from the pile codes, then a soil family within that group, so the
''' index constants follow a fixed list layout.
''' </summary>
Module MOD_CPT_LCPC_Method_1983


    Public Class CPT_LCPC_Method_1982

        '   This module contains functions and methods fr calculation of ulitmate pile capacity stresses
        '   controlled by the local soil strength parameters.

        Public Const TIP_GROUP_1 As Integer = 0
        ''' <summary>
        ''' Group values are only compared in the Select Case blocks; they are not list indexes
        ''' themselves.
        ''' </summary>
        Public Const TIP_GROUP_2 As Integer = 1

        Public Const SideGroup_IA As Integer = 0
        Public Const SideGroup_IB As Integer = 1
        Public Const SideGroup_IIA As Integer = 2
        Public Const SideGroup_IIB As Integer = 3


        Public CapMethodsFS As New List(Of PileDesignMethods.PileMethod)
        Public TipMethodsFS As New List(Of PileDesignMethods.PileMethod)

        ''' <summary>
        ''' Tip list layout: four soil families per group, with group 2 offset by 4 from group 1.
        ''' </summary>
        Public Const TIP_GR1_CLAY As Integer = 0
        Public Const TIP_GR1_SILT As Integer = 1
        Public Const TIP_GR1_SAND_GRAVEL As Integer = 2
        Public Const TIP_GR1_IGM As Integer = 3

        Public Const TIP_GR2_CLAY As Integer = 4
        Public Const TIP_GR2_SILT As Integer = 5
        Public Const TIP_GR2_SAND_GRAVEL As Integer = 6
        Public Const TIP_GR2_IGM As Integer = 7

        ''' <summary>
        ''' Side list layout: blocks of four groups for clay, silt, sand/gravel and chalk in that
        ''' order, so index = 4 × family + group.
        ''' </summary>
        Public Const SIDE_CLAY_IA As Integer = 0
        Public Const SIDE_CLAY_IB As Integer = 1
        Public Const SIDE_CLAY_IIA As Integer = 2
        Public Const SIDE_CLAY_IIB As Integer = 3

        Public Const SIDE_SILT_IA As Integer = 4
        Public Const SIDE_SILT_IB As Integer = 5
        Public Const SIDE_SILT_IIA As Integer = 6
        Public Const SIDE_SILT_IIB As Integer = 7

        Public Const SIDE_SANDGRAVEL_IA As Integer = 8
        Public Const SIDE_SANDGRAVEL_IB As Integer = 9
        Public Const SIDE_SANDGRAVEL_IIA As Integer = 10
        Public Const SIDE_SANDGRAVEL_IIB As Integer = 11

        Public Const SIDE_CHALK_IA As Integer = 12
        Public Const SIDE_CHALK_IB As Integer = 13
        Public Const SIDE_CHALK_IIA As Integer = 14
        Public Const SIDE_CHALK_IIB As Integer = 15

        ''' <summary>
        ''' Both lists must be filled here before any selection function indexes them.
        ''' </summary>
        Sub New()
            SetUpSideMethods()
            SetUpTipMethods()
        End Sub
        Sub SetUpSideMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetSideMethods_LCPC_1982(CapMethodsFS)

        End Sub

        Sub SetUpTipMethods()
            Dim P As New PileDesignMethods.PileMethod
            P.SetTipMethods_LCPC_1982(TipMethodsFS)
        End Sub


        ''' <summary>
        ''' Pile type codes 2, 5 and 6 fall in tip group 2. Every other code, including unknown
        ''' ones, stays in group 1.
        ''' </summary>
        Function ReturnPileGroupTIP(ByRef PILE_TYPE As Integer) As Integer

            ReturnPileGroupTIP = TIP_GROUP_1

            Select Case PILE_TYPE
                Case 2, 5, 6
                    ReturnPileGroupTIP = TIP_GROUP_2
            End Select
        End Function

        ''' <summary>
        ''' Pile type 3 gives IB. Type 4 gives IB with exterior material 2 and otherwise stays IA.
        ''' Type 2 gives IIA with exterior material 2 and IB otherwise. All other types stay IA.
        ''' </summary>
        Function ReturnPileGroupSIDE(ByRef PILE_TYPE As Integer, ByRef PILEMAT_EXT As Integer, DIAM As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Integer

            ReturnPileGroupSIDE = SideGroup_IA

            Select Case PILE_TYPE
                Case 3
                    ReturnPileGroupSIDE = SideGroup_IB
                Case 4
                    If PILEMAT_EXT = 2 Then
                        ReturnPileGroupSIDE = SideGroup_IB
                    Else

                    End If
                Case 2
                    ReturnPileGroupSIDE = SideGroup_IIA
                    If PILEMAT_EXT <> 2 Then
                        ReturnPileGroupSIDE = SideGroup_IB
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Maps soil codes 1, 2, 0/3 and 4 to the clay, silt, sand/gravel and IGM curves of the
        ''' chosen group; e.g. pile type 5 in soil 3 gives TIP_GR2_SAND_GRAVEL = 6. A soil code
        ''' outside 0–4 leaves the return value at its default 0, which is the group 1 clay curve.
        ''' </summary>
        Function SelectTipCurve(ByRef SOILTYPE As Integer, ByRef PILE_TYPE As Integer) As Integer

            Select Case ReturnPileGroupTIP(PILE_TYPE)

                Case TIP_GROUP_1

                    Select Case SOILTYPE
                        Case 1
                            SelectTipCurve = TIP_GR1_CLAY

                        Case 2
                            SelectTipCurve = TIP_GR1_SILT

                        Case 0, 3
                            SelectTipCurve = TIP_GR1_SAND_GRAVEL

                        Case 4
                            SelectTipCurve = TIP_GR1_IGM

                    End Select
                Case TIP_GROUP_2

                    Select Case SOILTYPE
                        Case 1
                            SelectTipCurve = TIP_GR2_CLAY

                        Case 2
                            SelectTipCurve = TIP_GR2_SILT

                        Case 0, 3
                            SelectTipCurve = TIP_GR2_SAND_GRAVEL

                        Case 4
                            SelectTipCurve = TIP_GR2_IGM

                    End Select
            End Select

        End Function

        ''' <summary>
        ''' Uses the same soil mapping as the tip selection, with code 4 going to chalk. Example:
        ''' pile type 2 with exterior material 1 in soil 2 falls in group IB and returns
        ''' SIDE_SILT_IB = 5. Unmatched soil codes return 0, the clay IA curve.
        ''' </summary>
        Function SelectSideCurve(ByRef SOILTYPE As Integer, ByRef PILE_TYPE As Integer, ByRef PILEMAT_EXT As Integer, ByRef DIAM As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Integer

            Select Case ReturnPileGroupSIDE(PILE_TYPE, PILEMAT_EXT, DIAM, MyI)

                Case SideGroup_IA

                    Select Case SOILTYPE
                        Case 1
                            SelectSideCurve = SIDE_CLAY_IA

                        Case 2
                            SelectSideCurve = SIDE_SILT_IA

                        Case 0, 3
                            SelectSideCurve = SIDE_SANDGRAVEL_IA

                        Case 4
                            SelectSideCurve = SIDE_CHALK_IA

                    End Select
                Case SideGroup_IB

                    Select Case SOILTYPE
                        Case 1
                            SelectSideCurve = SIDE_CLAY_IB

                        Case 2
                            SelectSideCurve = SIDE_SILT_IB

                        Case 0, 3
                            SelectSideCurve = SIDE_SANDGRAVEL_IB

                        Case 4
                            SelectSideCurve = SIDE_CHALK_IB

                    End Select


                Case SideGroup_IIA

                    Select Case SOILTYPE
                        Case 1
                            SelectSideCurve = SIDE_CLAY_IIA

                        Case 2
                            SelectSideCurve = SIDE_SILT_IIA

                        Case 0, 3
                            SelectSideCurve = SIDE_SANDGRAVEL_IIA

                        Case 4
                            SelectSideCurve = SIDE_CHALK_IIA

                    End Select

                Case SideGroup_IIB

                    Select Case SOILTYPE
                        Case 1
                            SelectSideCurve = SIDE_CLAY_IIB

                        Case 2
                            SelectSideCurve = SIDE_SILT_IIB

                        Case 0, 3
                            SelectSideCurve = SIDE_SANDGRAVEL_IIB

                        Case 4
                            SelectSideCurve = SIDE_CHALK_IIB

                    End Select
            End Select

        End Function
        ''' <summary>
        ''' Returns unit shaft friction at qC from the curve picked by pile type, exterior material
        ''' and soil code.
        ''' </summary>
        Function Return_fs(ByRef PILETYPE As Integer, ByRef PILEMAT_EXT As Integer, ByRef DIAM As Double, ByRef qC As Double, ByRef SOILTYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim II As Integer = SelectSideCurve(SOILTYPE, PILETYPE, PILEMAT_EXT, DIAM, MyI)

            ' Only the first entry of the selected curve's ResistanceModels is evaluated, with MyI
            ' passed for unit handling.
            Return CapMethodsFS(II).ResistanceModels(0).ReturnVal(qC, MyI)
        End Function

        ''' <summary>
        ''' Returns unit tip resistance at qC from the curve picked by pile type and soil code; only
        ''' the first resistance model of that entry is evaluated.
        ''' </summary>
        Function Return_Qult(ByRef PILETYPE As Integer, ByRef qC As Double, ByRef SOILTYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim II As Integer = SelectTipCurve(SOILTYPE, PILETYPE)
            Return TipMethodsFS(II).ResistanceModels(0).ReturnVal(qC, MyI)
        End Function

    End Class
End Module
