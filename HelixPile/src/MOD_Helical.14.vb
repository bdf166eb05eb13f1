' Builds the string tables that report a helical pile's results, and prepares inputs for the
' sketch and the steel beam check. Each summary method ReDims the caller's array S(row, column).
' It puts labels in row 0 and in the leading label columns. It then stores Math.Round results,
' which Option Strict Off turns into text in the String array. In the per-stage tables, stage i
' goes to column i + 3, and the stage count comes from the upper bound of Me.IsActive.
' CalculateUnbracedLengths fills Me.Lunbraced for every stage, and PassBeamCheckOptions reads
' Lunbraced(MyN), so the lengths must be computed first.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Module MOD_Helical

    Partial Public Class Helical_Pile

        ''' <summary>
        ''' Fills S with ultimate values of anchor iH for every stage: geotechnical compression and
        ''' tension, structural capacity, then cylinder-method and individual-plate capacities in
        ''' compression and tension.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesHELUltimate(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            Dim i As Integer
            Dim iR As Integer
            Dim iC As Integer
            Dim ndistribution As Integer
            ' n is the last stage index, and every stage-indexed array below is read at 0 to n.
            Dim n As Integer = Me.IsActive.GetUpperBound(0)
            Dim prunP As Boolean
            ndistribution = 0

            ' Rows 0 to 7 hold the header and seven results. Columns 0 to 2 are labels and columns
            ' 3 to n + 3 hold one stage each, so two stages (n = 1) use columns 3 and 4.
            ReDim S(7 + ndistribution, n + 3)
            S(0, 0) = "Parameter"
            S(0, 1) = "  "
            S(0, 2) = "Stage"
            'data
            iR = 1
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO.Ult"
            S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 2
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO.Ult"
            S(iR, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 3
            S(iR, 0) = "Capacity"
            S(iR, 1) = "Struct.Ult"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 4
            S(iR, 0) = "Comp.Ult"
            S(iR, 1) = "Cylinder"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 5
            S(iR, 0) = "Comp.Ult"
            S(iR, 1) = "Plate"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"


            iR = 6
            S(iR, 0) = "Tension.Ult"
            S(iR, 1) = "Cylinder"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 7
            S(iR, 0) = "Tension.Ult"
            S(iR, 1) = "Plate"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"


            If prunP Then
                iR = 8
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Ult"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 9
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.ult y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"

                iR = 10
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Des"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 11
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.Des y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
            End If


            ' Each stage i fills column i + 3, with its name in header row 0 above the values.
            For i = 0 To n
                iC = i + 3

                S(0, iC) = DS.Stages(i).Name

                iR = 1
                ' Forces are rounded to the project's RoundF digits, and the rounded Double is
                ' stored in S as text.
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultGEO(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 2
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultGEOtension(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 3
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultSTR(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 4
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.FXcylinderMethod_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                iR = 5
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.FXindividualPlate_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                iR = 6
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.FXcylinderMethod_Tension_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                iR = 7
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.FXindividualPlateTension_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                If prunP Then
                    If DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO > 0 Then
                        iR = 8
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 9
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yUltGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

                        iR = 10
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 11
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yALLGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    End If
                End If

            Next i
        End Sub

        ''' <summary>
        ''' Fills the same layout as the helical ultimate table but with only the three capacity
        ''' rows (geotechnical compression, geotechnical tension, structural), so S spans rows 0 to
        ''' 3.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesNHUltimate(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            Dim i As Integer
            Dim iR As Integer
            Dim iC As Integer
            Dim ndistribution As Integer
            Dim n As Integer = Me.IsActive.GetUpperBound(0)
            Dim prunP As Boolean
            ndistribution = 0

            ReDim S(3 + ndistribution, n + 3)
            S(0, 0) = "Parameter"
            S(0, 1) = "  "
            S(0, 2) = "Stage"
            'data
            iR = 1
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO.Ult"
            S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 2
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO.Ult"
            S(iR, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 3
            S(iR, 0) = "Capacity"
            S(iR, 1) = "Struct.Ult"
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"


            If prunP Then
                iR = 4
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Ult"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 5
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.ult y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"

                iR = 6
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Des"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 7
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.Des y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
            End If


            ' Column i + 3 receives stage i, with the stage name in row 0.
            For i = 0 To n
                iC = i + 3

                S(0, iC) = DS.Stages(i).Name

                iR = 1
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultGEO(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 2
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultGEOtension(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 3
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PultSTR(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                If prunP Then
                    If DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO > 0 Then
                        iR = 4
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 5
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yUltGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

                        iR = 6
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 7
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yALLGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    End If
                End If

            Next i
        End Sub


        ''' <summary>
        ''' Compares factored loads with the non-ultimate capacities (PallGEO, PallGEOtension,
        ''' PallSTR) for every stage of anchor iH, and adds settlement rows when any stage has a
        ''' settlement-based allowable capacity.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesNH(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            Dim i As Integer
            Dim iR As Integer
            Dim iC As Integer
            Dim ndistribution As Integer
            Dim n As Integer = Me.IsActive.GetUpperBound(0)
            Dim prunP As Boolean
            ndistribution = 0
            ' The first stage found with a positive PYcriteria PallGEO switches on the settlement
            ' rows and adds four rows to the table. The scan is skipped when PYcriteria is
            ' Nothing.
            If DS.Anchors3(iH).MyRes.PYcriteria IsNot Nothing Then
                For i = 0 To DS.Anchors3(iH).MyPile.IsActive.GetUpperBound(0)
                    If DS.Anchors3(iH).MyRes.PYcriteria(i).PallGEO > 0 Then
                        prunP = True
                        ndistribution = 4
                        Exit For
                    End If
                Next
            End If

            ' S spans rows 0 to 5, or rows 0 to 9 once the settlement rows are on.
            ReDim S(5 + ndistribution, n + 3)
            S(0, 0) = "Parameter"
            S(0, 1) = "  "
            S(0, 2) = "Stage"
            'data
            iR = 1
            S(iR, 0) = "Factored"
            S(iR, 1) = "Load"
            S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 2
            S(iR, 0) = "Factored"
            S(iR, 1) = "Load"
            S(iR, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 3
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO."
            S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 4
            S(iR, 0) = "Capacity"
            S(iR, 1) = "GEO."
            S(iR, 2) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            iR = 5
            S(iR, 0) = "Capacity"
            S(iR, 1) = "Struct."
            S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            If prunP Then
                iR = 6
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Ult"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 7
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.ult y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"

                iR = 8
                S(iR, 0) = "Settlement based"
                S(iR, 1) = "GEO.Des"
                S(iR, 2) = "Comp. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"

                iR = 9
                S(iR, 0) = "Settlement at"
                S(iR, 1) = "GEO.Des y"
                S(iR, 2) = "(" & MOD_3D_Project.GeneralInfo().UnitD & ")"
            End If


            For i = 0 To n
                iC = i + 3

                S(0, iC) = DS.Stages(i).Name

                iR = 1
                ' Compression shows only the positive part of AxialPrimary, so a negative value is
                ' reported as 0.
                S(iR, iC) = Math.Round(Math.Max(DS.Anchors3(iH).MyLoads.AxialPrimary(i), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 2
                ' Tension is the size of the negative part of AxialSecondary: -12.4 shows as 12.4,
                ' while +5 shows as 0.
                S(iR, iC) = Math.Round(Math.Abs(Math.Min(DS.Anchors3(iH).MyLoads.AxialSecondary(i), 0)), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 3
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallGEO(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 4
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallGEOtension(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                iR = 5
                S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallSTR(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                If prunP Then
                    ' Settlement cells for a stage whose PYcriteria PultGEO is not positive stay
                    ' Nothing from the ReDim. Displacement rows use RoundDX digits instead of
                    ' RoundF.
                    If DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO > 0 Then
                        iR = 6
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PultGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 7
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yUltGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

                        iR = 8
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                        iR = 9
                        S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i).yALLGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    End If
                End If


            Next i
        End Sub
        ''' <summary>
        ''' Builds a table with one value column for the governing stages. Compression rows use
        ''' iSTmaxGEOcomp, tension rows use iSTmaxGEOtension, and the structural and overall ratio
        ''' rows use iSTmaxCHK. The geotechnical ratio row reads its stage label from iSTmaxGEO.
        ''' Column 2 shows which stage index each row refers to.
        ''' </summary>
        Public Sub GenerateSummaryCriticalStage(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection, ByRef iH As Integer)
            Dim i As Integer
            Dim iR As Integer
            Dim iC As Integer

            ' Rows 0 to 8 and columns 0 to 3: three label columns plus a single value column.
            ReDim S(8, 0 + 3)
            S(0, 0) = " "
            S(0, 1) = "Critical"
            S(0, 2) = "Stage"
            'data
            iR = 1
            S(iR, 0) = "Factored load"
            S(iR, 1) = "Compress. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxGEOcomp

            iR = 2
            S(iR, 0) = "Factored load"
            S(iR, 1) = "Tension (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxGEOtension

            iR = 3
            S(iR, 0) = "CAP. compression"
            S(iR, 1) = "GEO. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxGEOcomp

            iR = 4
            S(iR, 0) = "CAP. tension"
            S(iR, 1) = "GEO. (" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxGEOtension

            iR = 5
            S(iR, 0) = "Structural cap."
            S(iR, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxCHK


            ' Rows 6 to 8 follow row 5 by increment, so the three ratio rows stay in this order.
            iR = iR + 1
            S(iR, 0) = "LOAD/CAP"
            S(iR, 1) = "RATIO"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxCHK

            iR = iR + 1
            S(iR, 0) = "LOAD/CAP"
            S(iR, 1) = "STRUCTURAL"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxCHK

            iR = iR + 1
            S(iR, 0) = "LOAD/CAP"
            S(iR, 1) = "GEOTECH"
            S(iR, 2) = "Stage " & DS.Anchors3(iH).MyRes.iSTmaxGEO

            ' The value column's header takes the name of stage iSTmaxCHK, while rows 1 to 4 are
            ' read at i_C or it.
            i = DS.Anchors3(iH).MyRes.iSTmaxCHK
            Dim i_C As Integer
            Dim it As Integer
            i_C = DS.Anchors3(iH).MyRes.iSTmaxGEOcomp
            it = DS.Anchors3(iH).MyRes.iSTmaxGEOtension
            iC = 3
            S(0, iC) = DS.Stages(i).Name

            iR = 1
            S(iR, iC) = Math.Round(Math.Max(DS.Anchors3(iH).MyLoads.AxialPrimary(i_C), 0), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            iR = 2
            S(iR, iC) = Math.Round(Math.Abs(Math.Min(DS.Anchors3(iH).MyLoads.AxialSecondary(it), 0)), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            iR = 3
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallGEO(i_C), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
            ' When the compression stage defines capacity from settlement, its PY allowable
            ' replaces row 3 and the label changes, but only if that value is positive and below
            ' PallGEO. Example: PallGEO 120 and PY 95 shows 95, while PY 0 keeps 120.
            If DS.Anchors3(iH).MyRes.PYcriteria IsNot Nothing And DS.Stages(i_C).GeneralInfo.DefineCapFromSettlement Then
                If DS.Anchors3(iH).MyRes.PYcriteria(i_C).PallGEO > 0 And DS.Anchors3(iH).MyRes.PYcriteria(i_C).PallGEO < DS.Anchors3(iH).MyRes.PallGEO(i_C) Then
                    S(3, 0) = "CAP. Comp. PY"
                    S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PYcriteria(i_C).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                End If
            End If


            iR = 4
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallGEOtension(it), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            iR = 5
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.PallSTR(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            iR = iR + 1
            ' Load/capacity ratios are rounded to a fixed 3 decimals rather than to RoundF.
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.StressCheckMax, 3)

            iR = iR + 1
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.StressCheckMaxSTR, 3)

            iR = iR + 1
            S(iR, iC) = Math.Round(DS.Anchors3(iH).MyRes.StressCheckMaxGEO, 3)

        End Sub


        ''' <summary>
        ''' Fills a table of per-plate inputs and capacities for stage MyN. Rows 1 to 3 hold plate
        ''' geometry from Me, and rows 4 to 10 hold soil values and capacities from RES.
        ''' </summary>
        Public Sub GenerateSummaryTable_IndividualPlates(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection, _
ByRef MyN As Integer, ByRef RES As HelicalPileResults)
            Dim i As Integer
            Dim iR As Integer
            Dim itip As Integer
            ' Without plates, n stays -1, so the plate loop does not run and only labels and the
            ' optional tip column are written.
            Dim n As Integer = -1
            If Me.MyPlates IsNot Nothing Then
                n = Me.MyPlates.GetUpperBound(0)
            End If
            ' Columns 0 and 1 are labels and plates take columns 2 to n + 2, plus column n + 3 for
            ' the tip when the stage includes tip resistance. With 3 plates (n = 2) and a tip, the
            ' plates use columns 2 to 4 and the tip column 5. With no plates and a tip, the tip
            ' sits in column 2.
            itip = n + 2
            If DS.Stages(MyN).GeneralInfo.IncludeTipResistance = True Then itip = itip + 1

            ReDim S(10, itip)

            S(0, 0) = "Plate"
            S(0, 1) = "Number"

            ' The header switches to End Bearing based on the first anchor in DS.Anchors3.
            If DS.Anchors3(0).IsHelical = False Then
                S(0, 0) = "End"
                S(0, 1) = "Bearing"
            End If

            '1
            S(1, 0) = "Area"
            S(1, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & "2)"
            '2
            S(2, 0) = "X"
            S(2, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
            '3
            S(3, 0) = "El."
            S(3, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitL & ")"
            '4
            S(4, 0) = "Nspt"
            S(4, 1) = "/ft"
            '5
            S(5, 0) = GREEK_PHI
            S(5, 1) = "(deg)"
            '6
            S(6, 0) = "c' or Su"
            S(6, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitC & ")"
            '7
            S(7, 0) = "Nq"
            S(7, 1) = " "

            '8
            S(8, 0) = GREEK_Sigma & "'v"
            S(8, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitS & ")"

            '9
            S(9, 0) = "Qult"
            S(9, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"

            '10
            S(10, 0) = "QultTension"
            S(10, 1) = "(" & MOD_3D_Project.GeneralInfo().UnitF & ")"


            ' Plates are written in reverse order: iR = 2 + n - i puts plate n in column 2 and
            ' plate 0 in column n + 2. The header holds the one-based plate number i + 1.
            For i = n To 0 Step -1
                'data
                iR = 2 + n - i
                S(0, iR) = i + 1
                '1 area
                S(1, iR) = Math.Round(Me.MyPlates(i).Ah, 3)
                '2
                S(2, iR) = Math.Round(Me.MyPlates(i).X, 3)

                '3
                S(3, iR) = Math.Round(Me.MyPlates(i).Z, 3)
                '4
                If RES.MyPlates(i).MyNSPT(MyN) >= 0 Then
                    ' A negative stored SPT count is shown as N/A instead of a number.
                    S(4, iR) = Math.Round(RES.MyPlates(i).MyNSPT(MyN), 2)
                Else
                    S(4, iR) = "N/A"
                End If
                '5
                S(5, iR) = Math.Round(RES.MyPlates(i).MySL(MyN).FrictionAngle, 2)
                '6
                S(6, iR) = Math.Round(RES.MyPlates(i).MySL(MyN).Cohesion, 3)
                '7
                S(7, iR) = Math.Round(RES.MyPlates(i).nQ(MyN), 3)
                '8
                S(8, iR) = Math.Round(RES.MyPlates(i).V_SVE(MyN), 3)
                '9
                S(9, iR) = Math.Round(RES.MyPlates(i).CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                '10
                S(10, iR) = Math.Round(RES.MyPlates(i).CAPGEOULT_TENS(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
            Next
            ' The tip goes in the last column, itip, and fills the same ten rows from MyTipPlate
            ' and RES.MyTipPlate.
            If DS.Stages(MyN).GeneralInfo.IncludeTipResistance Then
                iR = itip
                S(0, iR) = "Tip"
                '1 area
                S(1, iR) = Math.Round(Me.MyTipPlate.Ah, 3)
                '2
                S(2, iR) = Math.Round(Me.MyTipPlate.X, 3)

                '3
                S(3, iR) = Math.Round(Me.MyTipPlate.Z, 3)
                '4
                If RES.MyTipPlate.MyNSPT(MyN) >= 0 Then
                    S(4, iR) = Math.Round(RES.MyTipPlate.MyNSPT(MyN), 2)
                Else
                    S(4, iR) = "N/A"
                End If
                '5
                S(5, iR) = Math.Round(RES.MyTipPlate.MySL(MyN).FrictionAngle, 2)
                '6
                S(6, iR) = Math.Round(RES.MyTipPlate.MySL(MyN).Cohesion, 3)
                '7
                S(7, iR) = Math.Round(RES.MyTipPlate.nQ(MyN), 3)
                '8
                S(8, iR) = Math.Round(RES.MyTipPlate.V_SVE(MyN), 3)
                '9
                S(9, iR) = Math.Round(RES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                '10
                S(10, iR) = Math.Round(RES.MyTipPlate.CAPGEOULT_TENS(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            End If
        End Sub

        ''' <summary>
        ''' Sets the sketch bounds around the pile. The pile runs from its head (X, Z) downward at
        ''' Angle degrees for a length of Lfree + Lfix, with a margin w on each side.
        ''' </summary>
        Public Sub SetProjectInfoForPile(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim w As Double
            ' The margin is 10, or 3 when UnitSystem is above 1.
            w = 10
            If MOD_3D_Project.GeneralInfo().UnitSystem > 1 Then
                w = 3
            End If
            Dim plateD As Double
            plateD = w


            MyI.Top = Me.Z + w
            ' Example: Z = 0, Angle = 90, Lfree + Lfix = 20 and w = 10 give Top = 10 and Bottom =
            ' -20 - 5 = -25.
            MyI.Bottom = Me.Z - (Me.Lfree + Me.Lfix) * Sin(Me.Angle * PI / 180) - plateD / 2
            ' Left and Right take the extremes of the head X and the tip X (X minus L·cos(Angle)),
            ' each widened by w, so the box fits a pile inclined either way.
            MyI.Left = Math.Min(Me.X - w, Me.X - (Me.Lfree + Me.Lfix) * Cos(Me.Angle * PI / 180) - w)
            MyI.Right = Math.Max(Me.X + w, Me.X - (Me.Lfree + Me.Lfix) * Cos(Me.Angle * PI / 180) + w)

            ' The same margin w is passed on when the load drawing scale is determined.
            Call ModMain.DetermineLoadDrawingScaleForQuickSketch(MyN, DS, w, True, False)

        End Sub


        ''' <summary>
        ''' Fills Lunbraced for every stage. It must run before PassBeamCheckOptions reads those
        ''' lengths.
        ''' </summary>
        Public Sub CalculateUnbracedLengths(ByRef DS As SummaryTableBuilder.DesignSection)
            Dim i As Integer
            For i = 0 To Me.IsActive.GetUpperBound(0)
                Me.DetermineIntersectionpointOfPileWithSurface(DS, i)
            Next i
        End Sub
        ''' <summary>
        ''' Computes the unbraced length for stage MyN. It is the distance from the pile head to
        ''' where a line through the head at Angle meets that stage's ground surface, plus LuV when
        ''' UseCustomUnbraced, times kUnbraced. If the first search finds no intersection, it is
        ''' retried with its last argument False.
        ''' </summary>
        Public Sub DetermineIntersectionpointOfPileWithSurface(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyN As Integer)
            Dim L As Double
            Dim SurfX() As Double
            Dim SURFY() As Double
            Dim Xi As Double
            Dim Zi As Double
            Dim myreturn As Boolean

10:         On Error GoTo hell

11:         Call DS.GenerateSurfaceArray(MyN, SurfX, SURFY)
            '5.2
23:         myreturn = ModMain.Find_Line_SurfaceIntersection(Me.X, Me.Z, Tan((Me.Angle + 180) * PI / 180), Xi, Zi, SurfX, SURFY, True)

24:         If myreturn = False Then
25:             myreturn = ModMain.Find_Line_SurfaceIntersection(Me.X, Me.Z, Tan((Me.Angle + 180) * PI / 180), Xi, Zi, SurfX, SURFY, False)
26:         End If
            '5.2
            Xi = Math.Round(Xi, 8)
            ' The intersection coordinates are rounded to 8 decimals before the distance is taken.
            Zi = Math.Round(Zi, 8)

27:         If myreturn = True Then

28:             L = Math.Sqrt((Me.X - Xi) ^ 2 + (Me.Z - Zi) ^ 2)
29:         End If

' This label is reached both by normal flow and from any error after the handler is set. L is
' still 0 unless the distance was computed, leaving only LuV and the factor. Example: head (0, 0)
' and hit (3, -4) give L = 5, and with LuV 2 and kUnbraced 1.2 the result is 8.4.
hell:
39:         If Me.UseCustomUnbraced = True Then
40:             L = L + Me.LuV
41:         End If

            '5.4
            L = L * kUnbraced

            Me.Lunbraced(MyN) = L
        End Sub

        ''' <summary>
        ''' Scales all eight fields of L1 in place by F, including Offset and Spacing, not just
        ''' forces and moments. For example, F = 1.5 turns a shear of 10 into 15.
        ''' </summary>
        Public Sub MultiplyBeamLoadsByFactor(ByRef L1 As BeamLoad, ByRef F As Double)
            L1.MomentX *= F
            L1.Offset *= F
            L1.MomentY *= F
            L1.Spacing *= F
            L1.AxialForce *= F
            L1.Torsion *= F
            L1.ShearX *= F
            L1.ShearY *= F
        End Sub

        ''' <summary>
        ''' Reads Lunbraced(MyN), with a floor of 0.001 so a zero length from a missed surface
        ''' intersection still gives a positive member length.
        ''' </summary>
        Public Sub PassBeamCheckOptions(ByRef BM_Check As SteelBeamXml.BeamCheckData, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection)
            BM_Check.Ltotal = Math.Max(Me.Lunbraced(MyN), 0.001)

            ' The same length is used for both axis lengths and the lateral unbraced length. The
            ' effective-length factors, Cb, CmX and CmY are all set to 1 below.
            BM_Check.Ly = BM_Check.Ltotal
            BM_Check.Lx = BM_Check.Ltotal
            BM_Check.Lb = BM_Check.Ltotal

            BM_Check.Kx = 1
            BM_Check.Ky = 1

            ' Self weight is excluded and the steel code comes from DS.SteelCodeIndex, while the
            ' steel index and angle settings are fixed at 0 or False.
            BM_Check.IncludeWeight = False
            BM_Check.SteelCode = DS.SteelCodeIndex
            BM_Check.SteelIndex = 0
            BM_Check.UseAngleA = False
            BM_Check.AnA = 0
            BM_Check.AnB = 0
            BM_Check.Cb = 1
            BM_Check.CmX = 1
            BM_Check.CmY = 1

        End Sub


    End Class


End Module
