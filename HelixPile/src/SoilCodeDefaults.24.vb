Imports System.Reflection
Imports ETABSv1

Partial Friend Module SoilCodeDefaults
    ' Ends a list entry in the soil code string: SoilCodesToString writes it, and its reader StringToSoilCodes
    ' (SoilCodeDefaults.25.vb) looks for the same hidden string, 59585, at those places.
    Private ReadOnly ListSeparator As String = TextDecoder.Decode("", 59585)
    ' Breaks a report cell into lines (the seismic coefficient's name above its value).
    Private Const NeweLineForSaveString As String = vbCrLf
    ''' <summary>
    ''' Load type indices shared with GenerateSoilCodeCaseTableVerticalAASHTO_DeepFND, which uses
    ''' each one to index both its LoadTypes flags and LoadTypeCatalog.LoadTypeDescriptions.
    ''' </summary>
    Public Const FactorPs As Integer = 21
    Public Const FactorBr As Integer = 23
    ''' <summary>
    ''' Besides indexing its own load type row, DelimiterCode is the starting row count num_LVs in
    ''' GenerateSoilCodeCaseTableVerticalAASHTO_DeepFND, so changing it also resizes that table.
    ''' </summary>
    Public Const DelimiterCode As Integer = 24
    Public Const FactorLs As Integer = 66
    Public Const FactorTg As Integer = 68
    Public Const FactorTu As Integer = 69

    ''' <summary>
    ''' Draw soil design codes graphical
    ''' </summary>
    ''' <param name="G_GEoGrafic"></param>
    ''' <param name="DC"></param>
    ''' <param name="Se"></param>
    ''' <param name="Xc"></param>
    ''' <param name="Yc"></param>
    ''' <param name="Rct"></param>
    ''' <param name="LastP"></param>
    ''' <param name="_header_font"></param>
    ''' <param name="_small_font"></param>
    ''' <remarks></remarks>
    Public Sub Draw_UserDesignCodesG(ByRef G_GEoGrafic As Graphics, ByRef DC As StageListHelpers.StageSettings, ByRef Se As List(Of SoilCodeSet), ByVal Xc As Integer, ByVal Yc As Integer, ByVal Rct As Integer, ByRef LastP As Integer,
                                  ByVal _header_font As System.Drawing.Font,
                                  ByVal _small_font As System.Drawing.Font)
        ' Column count of the table. TableCoord is indexed (column, row), so columns run from 0 to
        ' MaxCols - 1.
        Const MaxCols = 12
        ' When the stage does not use multiple codes, nothing is drawn and LastP is left as it
        ' was.
        If DC.UseMultipleCodes Then
            ' Rows 0 and 1 hold the two header lines, so code rows start at index AddHEadRows.
            Const AddHEadRows = 2
            Dim TableCoord(,) As String = New String(MaxCols - 1, 1) {}  'start  at zero with total cfolones and total rows
            ' Row 1 is filled first. Together with row 0 below, it forms the two-line header over
            ' each column.
            TableCoord(0, 1) = strINform_PopUp_With_more_charsq(strId_GREek.GSTAB)
            TableCoord(1, 1) = StrId_GR(StrId_GR_enum.GR_ID_CurrEnt_Design_Codes_BELL)
            TableCoord(2, 1) = StrId_GR(StrId_GR_enum.GR_ID_cELL_soil_CAp3)
            TableCoord(3, 1) = StrId_GR(StrId_GR_enum.GR_ID_cELL_soil_CAp2)
            TableCoord(4, 1) = StrId_GR(StrId_GR_enum.GR_ID_Cell_Material)
            TableCoord(5, 1) = StrId_GR(StrId_GR_enum.GR_ID_cELL_Friction_ANGLE)
            TableCoord(6, 1) = StrId_GR(StrId_GR_enum.GR_ID_cELL_SU_SOIL)
            TableCoord(7, 1) = strINform_PopUp_With_more_charsq(strId_GREek.EQ)
            TableCoord(8, 1) = strINform_PopUp_With_more_charsq(strId_GREek.LP)
            TableCoord(9, 1) = strINform_PopUp_With_more_charsq(strId_GREek.LV)
            TableCoord(10, 1) = strINform_PopUp_With_more_charsq(strId_GREek.F_WALL)
            TableCoord(11, 1) = strINform_PopUp_With_more_charsq(strId_GREek.ANCH_P)
            '''''''''''''''''''''''''''''
            TableCoord(0, 0) = strId_GREek.GSTAB
            TableCoord(1, 0) = StrId_GR(StrId_GR_enum.GR_ID_CurrEnt_Design_Codes_RES)
            TableCoord(2, 0) = StrId_GR(StrId_GR_enum.GR_ID_cELL_soil_CAp2)
            TableCoord(3, 0) = StrId_GR(StrId_GR_enum.GR_ID_cELL_soil_CAp2)
            TableCoord(4, 0) = StrId_GR(StrId_GR_enum.GR_ID_Cell_Service)
            TableCoord(5, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_LoU_Open)
            TableCoord(6, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_Su_Open)
            TableCoord(7, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_EQ_open)
            TableCoord(8, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_LP_open)
            TableCoord(9, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_LV_open)
            TableCoord(10, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_EQWall_open)
            TableCoord(11, 0) = StrId_GR(StrId_GR_enum.GR_ID_Fac_ANCH_P)
            ' cnt is the number of selected codes minus one. The first selected code gets cnt 0
            ' and lands in row 2. If no code is selected, cnt stays -1, and that value is passed
            ' to DrawTableGR.
            Dim cnt As Integer
            cnt = -1
            For I = 0 To Se.Count - 1
                ' Mult_Codes is indexed by position in Se, so it must hold at least Se.Count
                ' flags. Unselected sets leave no gap in the table.
                If DC.Mult_Codes(I) Then
                    cnt = cnt + 1
                    ' ReDim Preserve can change only the last dimension, which is why rows are the
                    ' second index. Example: the third selected code gives cnt 2 and an array with
                    ' rows 0 to 4.
                    ReDim Preserve TableCoord(MaxCols - 1, cnt + AddHEadRows)
                    ' Column 0 holds the set's index in Se, converted to text, not a running row
                    ' number.
                    TableCoord(0, cnt + AddHEadRows) = I
                    TableCoord(1, cnt + AddHEadRows) = Se(I).Name
                    ' Only the first case of each selected set is shown, so each selected set
                    ' needs at least one case. This indexing sits outside the Try below.
                    TableCoord(2, cnt + AddHEadRows) = Se(I).Cases(0).Name
                    TableCoord(3, cnt + AddHEadRows) = Se(I).Cases(0).F_Fr
                    TableCoord(4, cnt + AddHEadRows) = Se(I).Cases(0).F_C
                    TableCoord(5, cnt + AddHEadRows) = Se(I).Cases(0).F_Su
                    TableCoord(6, cnt + AddHEadRows) = Se(I).Cases(0).F_EQ
                    TableCoord(7, cnt + AddHEadRows) = Se(I).Cases(0).F_LP
                    TableCoord(8, cnt + AddHEadRows) = Se(I).Cases(0).F_LV
                    TableCoord(9, cnt + AddHEadRows) = Se(I).Cases(0).F_Wall
                    TableCoord(10, cnt + AddHEadRows) = Se(I).Cases(0).F_ANCH_P
                    TableCoord(11, cnt + AddHEadRows) = Se(I).Cases(0).F_ANCH_T
                End If
            Next I
            Try
                ' Any exception while drawing is swallowed, so the caller carries on without an
                ' error. LastP goes to DrawTableGR by reference.
                DrawTableGR(G_GEoGrafic, True, 0, cnt, 1, Yc, Rct, TableCoord, True, "", Xc, LastP, _header_font, _small_font, False)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Serialises every soil code set into one string. It writes the upper bound of Se, then for
    ''' each set its name and the upper bound of its cases, then each case's factors in fixed
    ''' groups. Fields inside a group are split by sp, and each group ends with ListSeparator.
    ''' Versio picks which groups are written, so a reader must apply the same thresholds in the
    ''' same order.
    ''' </summary>
    Public Function SoilCodesToString(ByRef Se As List(Of SoilCodeSet), sp As String, ByRef Versio As Double) As String
        Dim L_total As Integer
        Dim H_total As Integer
        L_total = Se.Count - 1
        ' The result starts as Nothing, which & treats as an empty string. The count written is
        ' Se.Count - 1, so an empty list writes -1 and no set entries.
        SoilCodesToString = SoilCodesToString & L_total & ListSeparator
        For I = 0 To L_total
            H_total = Se(I).Cases.Count - 1
            ' The upper bound of the cases follows the name in the same entry, so a set with two
            ' cases writes 1.
            SoilCodesToString = SoilCodesToString & Se(I).Name & sp & H_total & ListSeparator
            For L = 0 To H_total
                ' This group ends with sp, not ListSeparator, so the F_Su group below continues
                ' the same entry. The & operator turns Doubles into text under the current
                ' culture.
                SoilCodesToString = SoilCodesToString & Se(I).Cases(L).Name & sp &
                                Se(I).Cases(L).F_ANCH_P & sp &
                                Se(I).Cases(L).F_ANCH_T & sp &
                                Se(I).Cases(L).F_C & sp &
                                Se(I).Cases(L).F_EQ & sp &
                                Se(I).Cases(L).F_Fr & sp &
                                Se(I).Cases(L).F_LP & sp &
                                Se(I).Cases(L).F_LV & sp

                ' Below 4186, only F_Su and F_Wall finish the entry. From 4186 on, F_gDSTAB,
                ' F_gSTAB and F_RES sit between them.
                If Versio < 4186 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_Su & sp &
                                    Se(I).Cases(L).F_Wall & ListSeparator
                Else
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_Su & sp &
                                Se(I).Cases(L).F_gDSTAB & sp &
                                Se(I).Cases(L).F_gSTAB & sp &
                                Se(I).Cases(L).F_RES & sp &
                                Se(I).Cases(L).F_Wall & ListSeparator
                End If

                ' Each group from here on forms its own entry, ended by ListSeparator, and is
                ' written only when Versio reaches its threshold.
                If Versio >= 4187 Then
                    SoilCodesToString = SoilCodesToString &
                            Se(I).Cases(L).F_DriveEarth & sp &
                            Se(I).Cases(L).F_HYDgDST & sp &
                            Se(I).Cases(L).F_HYDgSTAB & sp &
                            Se(I).Cases(L).F_WaterDR & sp &
                            Se(I).Cases(L).F_WaterRES & ListSeparator
                End If

                If Versio >= 4188 Then
                    SoilCodesToString = SoilCodesToString &
                                    Se(I).Cases(L).F_LPfavor & sp &
                                    Se(I).Cases(L).F_LVfavor & ListSeparator
                End If

                If Versio >= 4189 Then
                    ' Booleans are written in their text form, True or False.
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).UseWallFS & ListSeparator
                End If

                ' The thresholds are not in rising order: 4138, 3231, 214 and 4068 all lie below
                ' 4186, so those groups are also written for older versions. Example: Versio 4186
                ' writes the base group and the extended F_Su group. It then writes
                ' AllowFSgeoUSER, the F_Bearing/F_Sliding/F_Slope group, F_QskinNails and
                ' UseGlobalMultiplierInParatie, skipping every group from 4187 to 4196.
                If Versio >= 4138 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).AllowFSgeoUSER & ListSeparator
                End If

                If Versio >= 4190 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).IsService & ListSeparator
                End If

                If Versio >= 4191 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_Qskin & ListSeparator
                End If

                If Versio >= 3231 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_Bearing & sp &
                       Se(I).Cases(L).F_Sliding & sp &
                       Se(I).Cases(L).F_Slope & ListSeparator
                End If


                If Versio >= 214 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_QskinNails & ListSeparator
                End If

                ' The nail factor group is split over two statements but forms one entry. The
                ' first part ends with sp.
                If Versio >= 4192 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_PL & sp &
                      Se(I).Cases(L).F_EksB & sp &
                       Se(I).Cases(L).F_FrNailM & sp

                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).F_CnailM & sp &
                      Se(I).Cases(L).F_SuNailM & ListSeparator
                End If


                If Versio >= 4193 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).UseFS_STR_Nails & sp &
                      Se(I).Cases(L).FS_STR_NAILS & ListSeparator
                End If

                If Versio >= 4194 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).UseCustomFS_DriveActive & sp &
                   Se(I).Cases(L).UseCustomFS_DriveAtRest & sp &
                   Se(I).Cases(L).FS_DriveActive & sp &
                   Se(I).Cases(L).FS_DriveAtRest & ListSeparator
                End If


                If Versio >= 4195 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).DivideRatEnd & sp &
                   Se(I).Cases(L).UseFS_STR_SoinNailFacing & sp &
                   Se(I).Cases(L).FS_STR_SoilNailFacing & sp &
                   Se(I).Cases(L).FS_STR_SoilNailFacingPermanent & sp &
                   Se(I).Cases(L).UseSoilReinf_FS & sp &
                   Se(I).Cases(L).FS_SteelStrip_Static & sp &
                   Se(I).Cases(L).FS_SteelStrip_Eq & sp &
                   Se(I).Cases(L).FS_SteelGrid_Static & sp &
                   Se(I).Cases(L).FS_SteelGrid_Eq & sp &
                   Se(I).Cases(L).FS_Geosynthetics_Static & sp &
                   Se(I).Cases(L).FS_Geosynthetics_Eq & ListSeparator
                End If

                If Versio >= 4196 Then
                    ' This value ends with sp rather than ListSeparator. Any Versio of 4196 or
                    ' more also passes the 4068 test, so this value always shares an entry with
                    ' UseGlobalMultiplierInParatie.
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).DoNotUseNetWaterMethod & sp
                End If

                ' For Versio from 4068 up to 4195, this entry holds UseGlobalMultiplierInParatie
                ' alone.
                If Versio >= 4068 Then
                    SoilCodesToString = SoilCodesToString & Se(I).Cases(L).UseGlobalMultiplierInParatie & ListSeparator
                End If

                'End of list
            Next L
            'End of list
        Next I
    End Function

End Module
