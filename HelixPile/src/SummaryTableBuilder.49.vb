Imports System.Drawing.Drawing2D
Imports MathNet.Numerics
Imports Clipper2Lib
Imports TriangleNet

Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection
        ''' <summary>
        ''' Section-level flag. The table methods in this class read the per-stage
        ''' GeneralInfo.UseSoilBonds instead, so setting this field alone changes neither the
        ''' adhesion model row nor the effective stress rows.
        ''' </summary>
        Public UseSoilBonds As Boolean

        ''' <summary>
        ''' Resistance-table index of a pile for the soil codes, as the design-section twin of
        ''' Return_SoilCodePileType numbers it (0 micropile, 1 general, 2 the table's third column).
        ''' </summary>
        Public Enum pilem As Integer
            Micropile = 0
            General = 1
            ''' <summary>
            ''' T_0 is also what Return_SoilCodePileType returns for a stage that sets neither
            ''' SoilCode_Use nor UseMultipleCodes.
            ''' </summary>
            T_0 = 2
        End Enum

        ''' <summary>
        ''' Bearing capacity equation of a stage (GeneralInfo.BearingCapEquation). No caller gives
        ''' the numbers: they follow the order of the report table's list.
        ''' </summary>
        Private Enum AxialBCEquation As Integer
            ''' <summary>
            ''' The values must match the numbers stored in GeneralInfo.BearingCapEquation.
            ''' GenerateHelicalAnalysisAssumptionsTable compares that field against these members,
            ''' and any value outside 0 to 11 leaves the table cell holding a single space.
            ''' </summary>
            Meyerhof_1976 = 0
            Terzaghi_1943 = 1
            Alm_Hamp2015 = 2
            Vesic_1963 = 3
            Vesic_1970 = 4
            Vesic_1975 = 5
            Hansen_1970 = 6
            Jaky_Hansen_Meyerhof_1948_53_63_70 = 7
            Prandtl1920_Reissner1924 = 8
            AASHTO_Article_10_6_3 = 9
            Table_5_4_FHWA_GEC_12_07 = 10
            IELM6180 = 11
        End Enum

#Region "Report Tables"
        ''' <summary>
        ''' Maps the LtU code of stage st to a pilem index in two passes. If SoilCode_Use is set,
        ''' the IsActive6 flag of the stage's SoilCodeDefaults column picks one mapping. If
        ''' UseMultipleCodes is also set, a second pass uses the stage's temporary user code and
        ''' overwrites the first result, so the user code wins when both flags are on. Example: LtU
        ''' = 4 gives T_0 (2) when IsActive6 is true and General (1) when it is false. None of the
        ''' ByRef arguments is assigned.
        ''' </summary>
        Function Return_SoilCodePileType(ByRef st As Integer, ByRef sds As DesignSection, ByRef LtU As Integer) As Integer
            ' Default result. A stage that sets neither flag, or an LtU value that no case lists
            ' in the IsActive6-false mapping (for example 7), returns 2.
            Dim result As Integer = pilem.T_0
            If sds.Stages(st).SoilCode_Use Then
                ' IsActive6 decides which LtU mapping applies. The two mappings differ only for 4
                ' (General versus T_0) and for 5 and 6 (T_0 versus General).
                If Not SoilCodeDefaults.Columns(sds.Stages(st).SoilCode_Index).IsActive6 Then
                    Select Case LtU
                        Case 1, 3, 4, -1
                            result = pilem.General
                        Case 2
                            result = pilem.Micropile
                        Case 5, 6
                            result = pilem.T_0
                        ' This empty Case Else keeps the result that was already set, which here
                        ' is T_0 from the default.
                        Case Else

                    End Select
                Else
                    ' Presetting General means any LtU that the Select below does not list, such
                    ' as -1 or 0, comes out as General in this mapping.
                    result = pilem.General
                    Select Case LtU
                        Case 1, 3, 5, 6
                            result = pilem.General
                        Case 4
                            result = pilem.T_0
                        Case 2
                            result = pilem.Micropile
                    End Select
                End If
            End If
            ' This pass runs after the soil-code pass and can replace its result. Its Case Else
            ' keeps whatever the first pass produced.
            If sds.Stages(st).UseMultipleCodes Then
                Dim codeidx As Integer = sds.Return_UserCodeIndex()
                ' UserPfsSelect is passed to Return_TempUserCode together with the stage and the
                ' code index. Its IsActive6 is then read to choose between the same two LtU
                ' mappings used for the default codes.
                Dim UserPfsSelect As New SoilCodeDefaults.SoilCodeSet(0)
                sds.Return_TempUserCode(st, codeidx, UserPfsSelect)

                If Not UserPfsSelect.IsActive6 Then
                    Select Case LtU
                        Case 1, 3, 4, -1
                            result = pilem.General
                        Case 2
                            result = pilem.Micropile
                        Case 5, 6
                            result = pilem.T_0
                        Case Else

                    End Select
                Else
                    ' Case 6 is not listed below, but this preset still maps 6 to General, which
                    ' matches the soil-code branch.
                    result = pilem.General
                    Select Case LtU
                        Case 1, 3, 5
                            result = pilem.General
                        Case 4
                            result = pilem.T_0
                        Case 2
                            result = pilem.Micropile
                    End Select
                End If
            End If
            Return result
        End Function
#Region "Helical Piers"
        ''' <summary>
        ''' Builds a string grid of 21 rows by (stage count + 3) columns. Column 0 holds labels,
        ''' column 1 holds units, and stage st goes in column st + 3; the loop never writes column
        ''' 2. Rows 4 to 14 stay Nothing. Example: 3 stages give SCount = 2, a 21 by 6 array, and
        ''' stages in columns 3, 4 and 5. With no stages, SCount is -1, the array is 21 by 3 and the
        ''' loop does not run. TextTable is replaced, not filled in place.
        ''' </summary>
        Public Sub GenerateHelicalAnalysisAssumptionsTable(ByRef TextTable As String(,))
            Dim SCount As Integer = Stages.Count - 1
            TextTable = New String(20, SCount + 3) {}
            'First Row
            TextTable(0, 0) = " "
            TextTable(0, 1) = "Units"
            TextTable(1, 0) = "Layer"
            TextTable(1, 1) = "(-)"
            TextTable(3, 0) = "Stage Name"
            TextTable(3, 1) = "(-)"
            TextTable(2, 0) = "Ref."
            TextTable(2, 1) = "(-)"
            'First Column
            TextTable(15, 0) = "Include Tip Resistance"
            TextTable(15, 1) = "(-)"
            TextTable(16, 0) = "Limiting Resistance"
            TextTable(16, 1) = "(-)"
            TextTable(17, 0) = "Include Shaft Friction"
            TextTable(17, 1) = "(-)"
            TextTable(18, 0) = "Adhesion Model"
            TextTable(18, 1) = "(-)"
            TextTable(19, 0) = "Corrosion Rate Approach"
            TextTable(19, 1) = "(-)"
            TextTable(20, 0) = "Bearing Capacity Equation"
            TextTable(20, 1) = "(-)"
            For st As Integer = 0 To SCount
                Dim stn As Integer = st + 3
                TextTable(0, stn) = Stages(st).Name
                ' Numeric safety factors are rounded to 2 decimals and turned into text by
                ' implicit conversion. A stage that uses a soil code shows ND in both rows.
                If Not Stages(st).SoilCode_Use Then
                    TextTable(1, stn) = Math.Round(Stages(st).GeneralInfo.FS_HelicalBearing, 2)
                    TextTable(3, stn) = Math.Round(Stages(st).GeneralInfo.FS_HelicalShaft, 2)
                Else
                    TextTable(1, stn) = "ND"
                    TextTable(3, stn) = "ND"
                End If

                If Stages(st).GeneralInfo.ExamineDesignLife Then
                    TextTable(2, stn) = Stages(st).GeneralInfo.TimeDesign
                    ' crpprch stays ND for any CorrosionApproach value other than High or Median.
                    Dim crpprch = "ND"
                    Select Case Stages(st).GeneralInfo.CorrosionApproach
                        Case CorrosionRateApproach.High
                            crpprch = "High (Eq. 2.2)"
                        Case CorrosionRateApproach.Median
                            crpprch = "Median (Section 2.5.3c)"
                    End Select
                    TextTable(19, stn) = crpprch
                Else
                    TextTable(2, stn) = "ND"
                    TextTable(19, stn) = "ND"
                End If

                If Stages(st).GeneralInfo.IncludeTipResistance Then
                    TextTable(15, stn) = "True"
                Else
                    TextTable(15, stn) = "False"
                End If

                If Stages(st).GeneralInfo.UseLimitingEffectiveStress Then
                    ' The limiting stress is rounded to 3 decimals and followed by a space and the
                    ' project's ForcepUnits text.
                    TextTable(16, stn) = Math.Round(Stages(st).GeneralInfo.LimitSVE, 3) & " " & CountryLookup.GeneralInfo.ForcepUnits
                Else
                    TextTable(16, stn) = "ND"
                End If

                If Stages(st).GeneralInfo.IncludeShaftFriction Then
                    TextTable(17, stn) = "True"
                    ' The pile of the first entry in Anchors3 decides the adhesion model for every
                    ' stage, so Anchors3 must hold at least one item whenever a stage includes
                    ' shaft friction.
                    If Anchors3(0).MyPile.ShaftIsGrouted Then
                        If Not Stages(st).GeneralInfo.UseSoilBonds Then
                            TextTable(18, stn) = "soil-to-helix surrogate"
                        Else
                            ' grout-to-soil needs three things: a grouted shaft, soil bonds on,
                            ' and a grout diameter strictly larger than Dp of the anchor's
                            ' HelicalAnchors entry. With a grout diameter equal to Dp the row
                            ' reads soil-to-helix surrogate.
                            If Anchors3(0).MyPile.ShaftGroutDiameter > CountryLookup.HelicalAnchors(Anchors3(0).MyPile.Index).Dp Then
                                TextTable(18, stn) = "grout-to-soil"
                            Else
                                TextTable(18, stn) = "soil-to-helix surrogate"
                            End If
                        End If
                    Else
                        TextTable(18, stn) = "soil-to-helix surrogate"
                    End If
                Else
                    TextTable(17, stn) = "False"
                    TextTable(18, stn) = "ND"
                End If

                ' Starting from a single space means an unmatched BearingCapEquation value gives a
                ' cell that looks blank rather than Nothing.
                Dim CapEqn As String = " "

                Select Case Stages(st).GeneralInfo.BearingCapEquation
                    Case AxialBCEquation.Meyerhof_1976
                        CapEqn = "Meyerhof (1976)"
                    Case AxialBCEquation.Terzaghi_1943
                        CapEqn = "Terzaghi (1943)"
                    Case AxialBCEquation.Alm_Hamp2015
                        CapEqn = "Alm and Hamp (2015)"
                    Case AxialBCEquation.Vesic_1963
                        CapEqn = "Vesic (1963)"
                    Case AxialBCEquation.Vesic_1970
                        CapEqn = "Vesic (1970)"
                    Case AxialBCEquation.Vesic_1975
                        CapEqn = "Vesic (1975)"
                    Case AxialBCEquation.Hansen_1970
                        CapEqn = "Hansen (1970)"
                    Case AxialBCEquation.Jaky_Hansen_Meyerhof_1948_53_63_70
                        CapEqn = "Jaky (1948)"
                    Case AxialBCEquation.Prandtl1920_Reissner1924
                        CapEqn = "Prandtl (1920) and Reissner (1924)"
                    Case AxialBCEquation.AASHTO_Article_10_6_3
                        CapEqn = "AASTHO Article 10.6.3.1.2a"
                    Case AxialBCEquation.Table_5_4_FHWA_GEC_12_07
                        CapEqn = "FHWA GEC 5 (Helical Pier Manual)"
                    Case AxialBCEquation.IELM6180
                        CapEqn = "CDGSB(ED6180-Type)"
                End Select

                ' And evaluates both flags. The settlement suffix is added only when both
                ' PerformSettlementAnalysis and DefineCapFromSettlement are true.
                If Stages(st).GeneralInfo.PerformSettlementAnalysis And Stages(st).GeneralInfo.DefineCapFromSettlement Then
                    CapEqn = CapEqn & " Verified by Settlement Analysis"
                End If


                TextTable(20, stn) = CapEqn

            Next

        End Sub
        ''' <summary>
        ''' Builds a 19-row grid with the same column layout as the assumptions table: labels,
        ''' units, and stage st in column st + 3. A stage gets values only when it includes shaft
        ''' friction and does not use soil bonds; otherwise all seven value rows read N/A.
        ''' Adhesion_Mode then splits the rows: mode 1 fills row 2 with Cmult, mode 0 fills rows 15
        ''' to 18 with the two limit pairs, and any other mode leaves row 2 and rows 15 to 18 at
        ''' N/A.
        ''' </summary>
        Public Sub GenerateHelicalAnalysisAssumptionsTable_EffectiveStressMethod(ByRef TextTable As String(,))
            Dim SCount As Integer = Stages.Count - 1
            TextTable = New String(18, SCount + 3) {}
            'First Row
            TextTable(0, 0) = "Parameter"
            TextTable(0, 1) = "Units"
            TextTable(1, 0) = "Layer"
            TextTable(1, 1) = "(-)"
            TextTable(3, 0) = "Layer"

            TextTable(3, 1) = "(-)"
            TextTable(2, 0) = "Ref."
            TextTable(2, 1) = "(-)"
            'First Column
            TextTable(15, 0) = "Cohesive Adhesion Limiting Value (1)"
            TextTable(15, 1) = "(" & CountryLookup.GeneralInfo.ForcepUnits & ")"
            TextTable(16, 0) = "c<sub>o</sub> multiplier"
            TextTable(16, 1) = "(-)"
            TextTable(17, 0) = "Cohesive Adhesion Limiting Value (2)"
            TextTable(17, 1) = "(" & CountryLookup.GeneralInfo.ForcepUnits & ")"
            TextTable(18, 0) = "c<sub>o</sub> multiplier"
            TextTable(18, 1) = "(-)"
            For st = 0 To SCount
                Dim stn As Integer = st + 3
                TextTable(0, stn) = Stages(st).Name
                If Stages(st).GeneralInfo.IncludeShaftFriction And Stages(st).GeneralInfo.UseSoilBonds = False Then
                    ' DFRP and DFRC go to rows 1 and 3, rounded to 3 decimals. Row 2 sits between
                    ' them and holds the multiplier.
                    TextTable(1, stn) = Math.Round(Stages(st).GeneralInfo.DFRP, 3)
                    TextTable(3, stn) = Math.Round(Stages(st).GeneralInfo.DFRC, 3)
                    If Stages(st).GeneralInfo.MyTB.Adhesion_Mode = 1 Then
                        TextTable(2, stn) = Math.Round(Stages(st).GeneralInfo.MyTB.Cmult, 2)
                    Else
                        TextTable(2, stn) = "N/A"
                    End If
                    If Stages(st).GeneralInfo.MyTB.Adhesion_Mode <> 0 Then
                        TextTable(15, stn) = "N/A"
                        TextTable(16, stn) = "N/A"
                        TextTable(17, stn) = "N/A"
                        TextTable(18, stn) = "N/A"
                    Else
                        TextTable(15, stn) = Math.Round(Stages(st).GeneralInfo.MyTB.Clim1, 2)
                        TextTable(16, stn) = Math.Round(Stages(st).GeneralInfo.MyTB.AdhesionAtLimit1, 2)
                        TextTable(17, stn) = Math.Round(Stages(st).GeneralInfo.MyTB.Clim2, 2)
                        TextTable(18, stn) = Math.Round(Stages(st).GeneralInfo.MyTB.AdhesionAtLimit2, 2)
                    End If
                Else
                    TextTable(1, stn) = "N/A"
                    TextTable(3, stn) = "N/A"
                    TextTable(2, stn) = "N/A"
                    TextTable(15, stn) = "N/A"
                    TextTable(16, stn) = "N/A"
                    TextTable(17, stn) = "N/A"
                    TextTable(18, stn) = "N/A"
                End If

            Next

        End Sub
#End Region

        ''' <summary>
        ''' Copies the X and Y values of stage st's LeftSurface points into two parallel arrays of
        ''' equal length. ReDim replaces whatever arrays the caller passed. An empty LeftSurface
        ''' array has an upper bound of -1, which gives two empty arrays.
        ''' </summary>
        Public Sub GenerateSurfaceArray(ByRef st As Integer, ByRef XAry As Double(), ByRef Yary As Double())
            Dim ub As Integer = Stages(st).LeftSurface.GetUpperBound(0)
            ReDim XAry(ub)
            ReDim Yary(ub)
            For i As Integer = 0 To ub
                XAry(i) = Stages(st).LeftSurface(i).X
                Yary(i) = Stages(st).LeftSurface(i).Y
            Next
        End Sub
        ''' <summary>
        ''' Counts the result columns switched on in ptnShow, with flags 174 and 175 sharing one
        ''' column. It then splits the horizontal space left of the pile evenly among them and
        ''' passes the per-column width, in pixels and in model units, to the overload. ptnShow must
        ''' have at least 307 entries because index 306 is read.
        ''' </summary>
        Public Sub DrawLateralAnalysisResults(ByRef g As Graphics, ByRef os As Integer, ByRef og As MOD_PileClass.Pile, ByRef ptnShow As Boolean(), ByRef goj As GraphDrawing2.GraphSettings, ByRef xo As Integer, ByRef yo As Integer, ByRef xhwm As Integer)
            Dim MaxHydroPlots As Integer = -1
            If ptnShow(0) Then MaxHydroPlots += 1
            If ptnShow(17) Then MaxHydroPlots += 1
            If ptnShow(19) Then MaxHydroPlots += 1
            If ptnShow(20) Then MaxHydroPlots += 1
            If ptnShow(21) Then MaxHydroPlots += 1
            If ptnShow(172) Then MaxHydroPlots += 1
            If ptnShow(175) Or ptnShow(174) Then MaxHydroPlots += 1 'WL and EL
            If ptnShow(262) Then MaxHydroPlots += 1
            If ptnShow(54) Then MaxHydroPlots += 1
            If ptnShow(263) Then MaxHydroPlots += 1
            If ptnShow(306) Then MaxHydroPlots += 1
            ' MaxHydroPlots starts at -1, so it holds the column count minus one. It stays
            ' negative only when no listed flag is set, and then nothing is drawn.
            If MaxHydroPlots < 0 Then Exit Sub
            ' Pixel distance from the project's left edge to the pile. Example: pile X minus Left
            ' = 10 with XScale = 20 gives 200, then 110 after taking off 90.
            Dim hpl As Double = (og.MyPile.X - ProjectInfo.Left) * goj.XScale
            hpl -= 90
            ' Keeps at least 85 pixels to share, even when the pile sits close to the left edge.
            hpl = Math.Max(hpl, 85)
            ' Continuing the example with 3 columns (MaxHydroPlots = 2): 110 / 3 is about 36.67
            ' pixels per column.
            hpl /= MaxHydroPlots + 1
            ' Converts the column width back to model units. In the example, 36.67 / 20 is about
            ' 1.83.
            Dim hwso As Double = hpl / goj.XScale

            ' Passes the computed widths and og.MyRes on to the overload, which does the drawing.
            DrawLateralAnalysisResults(g, os, og, ptnShow, goj, xo, yo, hpl, hwso, og.MyRes, xhwm)
        End Sub
#End Region

    End Class
    ' Stage corrosion approach codes as this table names them; no file gives their values, so
    ' they are numbered in the order the table lists them.
    Public Enum CorrosionRateApproach
        ''' <summary>
        ''' Any other stored approach value leaves the corrosion row of the assumptions table at ND.
        ''' </summary>
        High = 0
        Median = 1
    End Enum
End Module
