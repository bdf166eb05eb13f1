Partial Module BeamDrawing
    Partial Public Class WallElement

        ''' <summary> 
        ''' Duvar parçasının kesme donatı adına özgü değerlerini tasarım tablosuna yazdırır.
        ''' </summary>
        ''' <param name="Table_Input">Duvar takviyesine özel tasarım tablosu.</param>
        ''' <param name="Data_Input">Duvar takviyesine özel tasarım verileri.</param>
        ''' <param name="satirindex">Tablo içerisinde yazılacak olan satırın indeksi.</param>
        ''' <param name="Walls_Input">Duvar özellik verisi.</param>
        Public Sub PassShearReinforcementToTable(ByRef Table_Input(,) As String, ByRef Data_Input As WallElement, ByRef satirindex As Integer, ByVal Walls_Input() As WallDesign.Wall, ByVal PierIndex As Integer)

            ' These two text buffers are reused. They first hold the spacing and capacity texts of
            ' the link group, and later in the same row they are overwritten with the hoop label
            ' and hoop text. They are declared outside the piece loop, so a buffer not reassigned
            ' in a row still holds what an earlier row left in it.
            Dim cellText, AvailableBarsForVerticalSpacing, RequiredReinforcementRatioText, RequiredArea As String

            Dim j, i As Integer

            ' This flag is set in the stirrup branch and never cleared inside the loop. Once any
            ' written row takes that branch, every later row in this call also fills the vertical
            ' link column group.
            Dim VerticalIsSingleRowFound As Boolean = BinaryResources.GetInt(0) <> 0

            ' This is the matching flag for the hoop column group. It is set in the non-cracked
            ' hoop branch and likewise stays set for the rest of the call.
            Dim HorizontalIsSingleRowFound As Boolean = BinaryResources.GetInt(0) <> 0

            ' Holds a running maximum of Clearances over all written rows, seeded from a looked-up
            ' value. It is never reset, so a row whose own clearance is lower still prints the
            ' largest qualifying value seen so far in this call.
            Dim ShearCheckForHorizontal As Double = BinaryResources.GetDouble(3)

            ' Counts braced rows, starting from -1. Before the link group is written, the count is
            ' compared with a looked-up limit, so whether braced rows fill that group depends on
            ' how many came before.
            Dim ShearCheckCount As Integer = -1

            ' Starts at the Integer default of zero and grows with each written row whose end
            ' stress passes the threshold. It decides both whether the cracked branch rebuilds its
            ' text and whether the hoop columns are written.
            Dim ReportIsSinglecount As Integer

            ' Walks every piece index of the element, taking the range from the bounds of
            ' IsActive. The same index i addresses all per-piece arrays of Data_Input, so those
            ' arrays must be at least as long as IsActive.
            For i = BinaryResources.GetInt(1) To Data_Input.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)

                ' The current row is blanked before the piece is tested. When a piece is skipped,
                ' satirindex does not move, so the next written piece overwrites this same cleared
                ' row. A row cleared after the last written piece stays blank.
                For j = BinaryResources.GetInt(1) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)
                    Table_Input(satirindex, j) = ""
                Next

                ' Only pieces that are both active and fixed produce a row. AndAlso keeps IsFixed
                ' from being read for inactive pieces.
                If Data_Input.IsActive(i) AndAlso Data_Input.IsFixed(i) Then

                    'Duvar parçasının adı ve duvar index değeri yazdırılır.
                    j = BinaryResources.GetInt(1) '----------------------------------------------------------------------------------------------
                    ' The first column is built from a decoded text, the pier index passed by the
                    ' caller, a decoded separator and the piece index i. They are joined with &,
                    ' which converts the numbers to text implicitly.
                    Table_Input(satirindex, BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62267) & PierIndex & TextDecoder.Decode("", 62175) & i

                    'Shear donatı ile ilgili açıklama yapılıyor.
                    j = j + BinaryResources.GetInt(0) '------------------------------------------------------------------
                    ' This row label is the same for every written piece.
                    cellText = "Shear"

                    Table_Input(satirindex, j) = cellText

                    'Shear donatısı kullanılıyorsa.
                    If Data_Input.HasBraces(i) Then

                        ' Braced pieces are labelled as single links and counted. The label is
                        ' only held here and reaches the row later, and only if the link group is
                        ' filled.
                        cellText = "Single Link for Shear"

                        ShearCheckCount = ShearCheckCount + BinaryResources.GetInt(0)

                    Else

                        ' Unbraced pieces use the stirrup label and switch on the vertical flag.
                        ' That flag alone is enough to fill the link group for this row and every
                        ' later one.
                        cellText = "Shear Stirrups"

                        VerticalIsSingleRowFound = BinaryResources.GetInt(1) <> 0

                    End If

                    ' The link group is written when the braced-row count exceeds the looked-up
                    ' limit or when the vertical flag is on. Each side is turned into 1 or 0 by
                    ' If() before the comparison, and Or evaluates both sides.
                    If If(ShearCheckCount > BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Or If(VerticalIsSingleRowFound, 1, 0) = BinaryResources.GetInt(1) Then

                        ' Despite its name, RequiredArea holds the vertical shear spacing of the
                        ' diaphragm at index GetInt(1) of the wall that WallProperty(i) points to.
                        ' It is rounded to a looked-up number of decimals. WallProperty(i) must be
                        ' a valid index into Walls_Input.
                        RequiredArea = CStr(Math.Round(Walls_Input(Data_Input.WallProperty(i)).Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical, BinaryResources.GetInt(2)))

                        ' Capacities(i) and NodalValuesW(i) of this piece are rounded with the
                        ' same digit count and become the third and fourth cells of the group.
                        AvailableBarsForVerticalSpacing = CStr(Math.Round(Data_Input.Capacities(i), BinaryResources.GetInt(2)))

                        RequiredReinforcementRatioText = CStr(Math.Round(Data_Input.NodalValuesW(i), BinaryResources.GetInt(2)))

                        ' Four cells follow in order: label, spacing, capacity and nodal value. j
                        ' is advanced before each write, so afterwards it points at the last
                        ' column written.
                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = cellText

                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = RequiredArea

                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = AvailableBarsForVerticalSpacing

                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = RequiredReinforcementRatioText

                    Else

                        ' When the group is not written, j jumps ahead by a looked-up amount in
                        ' one step. The skipped cells stay as they were blanked at the start of
                        ' the row.
                        j = j + BinaryResources.GetInt(15)

                    End If

                    j = j + BinaryResources.GetInt(0)

                    ' Only clearances at or above the looked-up threshold feed the running
                    ' maximum; lower ones leave it unchanged. Example: if the maximum so far is
                    ' 2.0 and Clearances(i) = 1.5 passes the threshold, Math.Max keeps 2.0, and
                    ' this row prints 2.0.
                    If Data_Input.Clearances(i) >= BinaryResources.GetDouble(8) Then

                        ShearCheckForHorizontal = Math.Max(ShearCheckForHorizontal, Data_Input.Clearances(i))

                    End If

                    ' The printed value is the running maximum, not this piece's clearance. While
                    ' that maximum is below the threshold, the cell is left empty.
                    If ShearCheckForHorizontal >= BinaryResources.GetDouble(8) Then

                        cellText = CStr(Math.Round(ShearCheckForHorizontal, BinaryResources.GetInt(16)))

                    Else

                        cellText = ""

                    End If

                    Table_Input(satirindex, j) = cellText

                    j = j + BinaryResources.GetInt(0)

                    ' End capacity is printed per piece and not accumulated. Values below the
                    ' threshold give an empty cell.
                    If Data_Input.EndCapacity(i) >= BinaryResources.GetDouble(8) Then
                        cellText = CStr(Math.Round(Data_Input.EndCapacity(i), BinaryResources.GetInt(16)))
                    Else
                        cellText = ""
                    End If

                    Table_Input(satirindex, j) = cellText

                    j = j + BinaryResources.GetInt(0)

                    ' This column depends on the piece's own clearance, not on the running
                    ' maximum. It can therefore be empty while the previous column shows a
                    ' carried-over value.
                    If Data_Input.Clearances(i) >= BinaryResources.GetDouble(8) Then

                        ' An exact Double equality test against a looked-up value selects
                        ' "Applied". Any other anchor value, however close, gives "Minimum".
                        If Data_Input.Anchors(i) = BinaryResources.GetDouble(3) Then
                            cellText = "Applied"
                        Else
                            cellText = "Minimum"
                        End If

                    Else

                        cellText = ""

                    End If

                    Table_Input(satirindex, j) = cellText

                    'Burada Dairesel çemberleme için yapılacak işlemler var

                    If Data_Input.EndStress(i) >= BinaryResources.GetDouble(8) Then

                        ' Cracked pieces get the single hoop label. Their text is rebuilt only
                        ' while ReportIsSinglecount has not passed the looked-up limit. After
                        ' that, the buffer's previous content is written unchanged.
                        If Data_Input.IsCracked(i) Then

                            AvailableBarsForVerticalSpacing = "Single Hoops for Shear"

                            If ReportIsSinglecount <= BinaryResources.GetInt(1) Then

                                ' The hoop text is the rounded shear bar diameter of the mapped
                                ' wall's diaphragm and the rounded end stress of this piece,
                                ' joined by a decoded separator.
                                RequiredReinforcementRatioText = CStr(Math.Round(Walls_Input(Data_Input.WallProperty(i)).Diaphragm(BinaryResources.GetInt(1)).ShearRebar.Diameter, BinaryResources.GetInt(16))) & TextDecoder.Decode("", 59606) & CStr(Math.Round(Data_Input.EndStress(i), BinaryResources.GetInt(16)))

                            End If

                        Else

                            ' Non-cracked pieces always rebuild the hoop text and switch on the
                            ' hoop flag. That flag keeps the hoop group written for every later
                            ' row in this call.
                            AvailableBarsForVerticalSpacing = "Shear Hoops"

                            HorizontalIsSingleRowFound = BinaryResources.GetInt(1) <> 0

                            RequiredReinforcementRatioText = CStr(Math.Round(Walls_Input(Data_Input.WallProperty(i)).Diaphragm(BinaryResources.GetInt(1)).ShearRebar.Diameter, BinaryResources.GetInt(16))) & TextDecoder.Decode("", 59606) & CStr(Math.Round(Data_Input.EndStress(i), BinaryResources.GetInt(16)))

                        End If

                        ' The counter advances for both cracked and non-cracked pieces. So the
                        ' test in the cracked branch sees how many qualifying rows came before the
                        ' current one.
                        ReportIsSinglecount = ReportIsSinglecount + BinaryResources.GetInt(0)

                    Else

                        ' Below the stress threshold, both hoop cells get the same decoded text
                        ' and the counter does not advance.
                        AvailableBarsForVerticalSpacing = TextDecoder.Decode("", 63662)
                        RequiredReinforcementRatioText = TextDecoder.Decode("", 63662)

                    End If

                    ' The hoop group is written when the counter passes the limit or the hoop flag
                    ' is set. Otherwise the two cells after the anchor column stay blank.
                    If If(ReportIsSinglecount > BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Or If(HorizontalIsSingleRowFound, 1, 0) = BinaryResources.GetInt(1) Then

                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = AvailableBarsForVerticalSpacing

                        j = j + BinaryResources.GetInt(0)

                        Table_Input(satirindex, j) = RequiredReinforcementRatioText

                    End If
                    ' satirindex is ByRef, so the caller receives the index just after the last
                    ' written row and can keep filling the table from there.
                    satirindex = satirindex + BinaryResources.GetInt(0)
                End If
            Next

        End Sub

        ''' <summary>
        ''' "Critical Moments" ile "Demand/Capacity Ratio" <para/>
        ''' (<paramref name="CriticalProperty"/> = -1) -> min moment, <para/>
        ''' (<paramref name="CriticalProperty"/> =  0) -> max moment, <para/>
        ''' (<paramref name="CriticalProperty"/> =  1) -> etc. max moment.
        ''' </summary>
        Public Sub Return_CriticalMomentLine(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef CriticalProperty As Integer, ByRef IsP As Boolean, ByRef IsM2 As Boolean, ByRef IsM3 As Boolean, ByRef IsT As Boolean, ByRef Walls_Input() As WallDesign.Wall)

            ' By default only the section at DesignLineIndex is scanned, because start and end are
            ' the same.
            Dim TempSectionStart, TempSectionEnd As Integer : TempSectionStart = DesignLineIndex : TempSectionEnd = DesignLineIndex

            Dim CriticalValueTemp As Double

            Dim i, j As Integer

            ' Show-all widens the scan to every section. The bounds come from the IsActive array
            ' of the list element at index GetInt(1), so every scanned element must have
            ' per-section arrays covering that range, and the list must not be empty.
            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            ' CriticalProperty selects the reduction: -1 takes a minimum, 0 a maximum of
            ' magnitudes, and 1 a maximum of signed values. Any other value matches no Case, and
            ' CriticalValue comes back as it was passed in.
            Select Case CriticalProperty

                Case -1 'crtxxty = min

                    ' Every list element is visited, but only those whose WallIndex equals
                    ' CriticalCombo contribute.
                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    ' Each term is divided by the S member of the wall that
                                    ' WallProperty(j) maps this section to.
                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    ' With IsT, the wall-based divisor is replaced by one
                                    ' looked-up constant for all sections.
                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' CriticalValue is ByRef and combined with its incoming value,
                                    ' so the caller must seed it, for example with a large number
                                    ' before a minimum, and can chain several calls. Example:
                                    ' incoming 0.8, CoefficientsB(j) = 3 and divisor 2 give 1.5,
                                    ' so Math.Min keeps 0.8.
                                    CriticalValue = Math.Min(DesignResult_Input(i).CoefficientsB(j) / CriticalValueTemp, CriticalValue)

                                    ' Span and AxialEnvelope are per-element scalars. With IsP or
                                    ' IsM2 set, the same value is compared again for every active
                                    ' section.
                                    If IsP Then CriticalValue = Math.Min(CriticalValue, DesignResult_Input(i).Span / CriticalValueTemp)

                                    If IsM2 Then CriticalValue = Math.Min(CriticalValue, DesignResult_Input(i).AxialEnvelope / CriticalValueTemp)

                                    ' The StiffnessMatrix entry is negated, so a positive stored
                                    ' value enters the minimum as a negative ratio. Example: entry
                                    ' 4 with divisor 2 gives -2.
                                    If IsM3 Then CriticalValue = Math.Min(CriticalValue, -DesignResult_Input(i).StiffnessMatrix(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                End If

                            Next

                        End If

                    Next

                Case 0 'crtxxty = max

                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' The magnitudes of both CoefficientsB and CoefficientsA
                                    ' compete for the maximum. Example: B = -6 and A = 4 with
                                    ' divisor 2 give 3 and 2, so 3 wins over any smaller incoming
                                    ' value.
                                    CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).CoefficientsB(j)) / CriticalValueTemp, CriticalValue)

                                    CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).CoefficientsA(j)) / CriticalValueTemp, CriticalValue)

                                    If IsP Then

                                        ' Depth2 is compared with its sign, while Span is compared
                                        ' by magnitude.
                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Depth2 / CriticalValueTemp)

                                        CriticalValue = Math.Max(CriticalValue, Math.Abs(DesignResult_Input(i).Span) / CriticalValueTemp)

                                    End If

                                    If IsM2 Then

                                        ' Angle is compared with its sign, while AxialEnvelope is
                                        ' compared by magnitude.
                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Angle / CriticalValueTemp)
                                        CriticalValue = Math.Max(CriticalValue, Math.Abs(DesignResult_Input(i).AxialEnvelope) / CriticalValueTemp)

                                    End If

                                    If IsM3 Then

                                        ' Both matrix entries are read at row GetInt(1) and column
                                        ' j and compared with their sign.
                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).StiffnessMatrix(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).ModulusTop(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                    End If

                                End If

                            Next

                        End If

                    Next

                ' This is a one-sided maximum with no Math.Abs, so negative values are compared as
                ' they are instead of by magnitude as in Case 0.
                Case 1 'crtxxty = eo max

                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' Example: CoefficientsA(j) = -6 with divisor 2 gives -3,
                                    ' which changes nothing when the incoming value is above -3.
                                    CriticalValue = Math.Max(DesignResult_Input(i).CoefficientsA(j) / CriticalValueTemp, CriticalValue)

                                    ' The optional terms here are the signed ones from Case 0:
                                    ' Depth2, Angle and the ModulusTop entry.
                                    If IsP Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Depth2 / CriticalValueTemp)

                                    If IsM2 Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Angle / CriticalValueTemp)

                                    If IsM3 Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).ModulusTop(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                End If

                            Next

                        End If

                    Next

            End Select

        End Sub

        ''' <summary>
        ''' "Critical Shear Line" ile "Demand/Capacity Ratio" <para/>
        ''' (<paramref name="CriticalProperty"/> = -1) -> min shear, <para/>
        ''' (<paramref name="CriticalProperty"/> =  0) -> max shear, <para/>
        ''' (<paramref name="CriticalProperty"/> =  1) -> etc. max shear.
        ''' </summary>
        Public Sub Return_CriticalShearLine(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef CriticalProperty As Integer, ByRef IsP As Boolean, ByRef IsM2 As Boolean, ByRef IsM3 As Boolean, ByRef IsT As Boolean, ByRef Walls_Input() As WallDesign.Wall)

            ' Section range and show-all bounds follow the same rules as the moment version,
            ' including the dependence on the list element at index GetInt(1).
            Dim TempSectionStart, TempSectionEnd As Integer : TempSectionStart = DesignLineIndex : TempSectionEnd = DesignLineIndex

            Dim CriticalValueTemp As Double

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            ' The same three reductions as the moment line apply. Values other than -1, 0 and 1
            ' leave CriticalValue as it was passed in.
            Select Case CriticalProperty

                Case -1 'crtxxty = min

                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' ShearRatioNegative enters the minimum with its sign, divided
                                    ' by the wall's S or, with IsT, by the looked-up constant.
                                    CriticalValue = Math.Min(DesignResult_Input(i).ShearRatioNegative(j) / CriticalValueTemp, CriticalValue)

                                    ' Area and GlobalMinShearLimit are element scalars switched on
                                    ' by IsP and IsM2 and compared once per active section.
                                    If IsP Then CriticalValue = Math.Min(CriticalValue, DesignResult_Input(i).Area / CriticalValueTemp)

                                    If IsM2 Then CriticalValue = Math.Min(CriticalValue, DesignResult_Input(i).GlobalMinShearLimit / CriticalValueTemp)

                                    ' The fourth term is switched by the shared
                                    ' UnitConversions.UseLiveUpdate setting, not by a parameter.
                                    ' Like the stiffness term of the moment minimum, the entry is
                                    ' negated.
                                    If UnitConversions.UseLiveUpdate Then CriticalValue = Math.Min(CriticalValue, -DesignResult_Input(i).ElasticModulusMajor(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                End If

                            Next

                        End If

                    Next

                Case 0 'crtxxty = max

                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' The magnitudes of ShearRatioNegative and Buckling both
                                    ' compete for the maximum.
                                    CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).ShearRatioNegative(j)) / CriticalValueTemp, CriticalValue)

                                    CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).Buckling(j)) / CriticalValueTemp, CriticalValue)

                                    ' In this branch the optional terms are switched by
                                    ' UnitConversions.IsMetric, IsSolving and UseLiveUpdate rather
                                    ' than by the IsP, IsM2 and IsM3 parameters. The result
                                    ' therefore depends on those shared settings at call time.
                                    If UnitConversions.IsMetric Then

                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Depth2 / CriticalValueTemp)

                                        CriticalValue = Math.Max(CriticalValue, Math.Abs(DesignResult_Input(i).Area) / CriticalValueTemp)

                                    End If

                                    If UnitConversions.IsSolving Then

                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Friction / CriticalValueTemp)

                                        CriticalValue = Math.Max(CriticalValue, Math.Abs(DesignResult_Input(i).GlobalMinShearLimit) / CriticalValueTemp)

                                    End If

                                    If UnitConversions.UseLiveUpdate Then

                                        ' Both matrix terms are read at row GetInt(1) and column j
                                        ' and compared with their sign.
                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).ElasticModulusMajor(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                        CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Compliance(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                    End If

                                End If

                            Next

                        End If

                    Next

                Case 1 'crtxxty = eo max

                    For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).WallIndex = CriticalCombo Then

                            For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                                If DesignResult_Input(i).IsActive(j) Then

                                    CriticalValueTemp = Walls_Input(DesignResult_Input(i).WallProperty(j)).S

                                    If IsT Then CriticalValueTemp = BinaryResources.GetDouble(9)

                                    ' Buckling is compared with its sign only. Example:
                                    ' Buckling(j) = 5 with divisor 2 gives 2.5, which replaces an
                                    ' incoming 1.2.
                                    CriticalValue = Math.Max(DesignResult_Input(i).Buckling(j) / CriticalValueTemp, CriticalValue)

                                    ' Inertia, Friction and the Compliance entry are the signed
                                    ' optional terms, again switched by the shared UnitConversions
                                    ' settings.
                                    If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Inertia / CriticalValueTemp)

                                    If UnitConversions.IsSolving Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Friction / CriticalValueTemp)

                                    If UnitConversions.UseLiveUpdate Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Compliance(BinaryResources.GetInt(1), j) / CriticalValueTemp)

                                End If

                            Next

                        End If

                    Next

            End Select

        End Sub

        ''' <summary>
        ''' "Critical Stress Ratio" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalStressRatio(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean, ByRef IsT As Boolean)

            ' Single-section and show-all ranges are chosen exactly as in the methods above.
            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            ' Only elements whose WallIndex equals CriticalCombo are scanned, and only their
            ' active sections count.
            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' There is no divisor here. The magnitude of Frequencies(j) is folded
                            ' into the ByRef maximum. Example: Frequencies(j) = -0.9 with an
                            ' incoming 0.7 gives 0.9.
                            CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).Frequencies(j)), CriticalValue)

                            ' With UnitConversions.IsMetric, the element's Density is also
                            ' compared, with its sign, once for every active section.
                            If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Density)

                        End If

                    Next

                End If

            Next
        End Sub

        ''' <summary>
        ''' "Critical Stress Ratio M" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalStressRatioM(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean, ByRef IsT As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' Same pattern as the stress ratio above, using the magnitude of
                            ' Masses(j). Allowance is the signed scalar term under IsMetric.
                            CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).Masses(j)), CriticalValue)

                            If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).Allowance)

                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' "Critical Stress Ratio V" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalStressRatioV(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean, ByRef IsT As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' Uses the magnitude of NodalCoefB(j), with MaxStressCheckRatio as the
                            ' signed scalar term under IsMetric.
                            CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).NodalCoefB(j)), CriticalValue)

                            If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).MaxStressCheckRatio)

                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' "Critical Stress Ratio Fic" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalStressRatioFIC(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' This adds a second filter: a section that is active but not flagged
                            ' in ActiveFlags adds nothing, not even the scalar term.
                            If DesignResult_Input(i).ActiveFlags(j) = True Then

                                ' The magnitude of ElementLoads(j) feeds the maximum.
                                ' GlobalSpringMomentI joins with its sign under IsMetric.
                                CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).ElementLoads(j)), CriticalValue)

                                If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).GlobalSpringMomentI)

                            End If

                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' "Critical Stress Ratio Fis" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalStressRatioFIS(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' Uses the same double filter as the Fic version. The magnitude of
                            ' NodalLimitsL(j) and the signed GlobalSpringMomentJ feed the maximum.
                            If DesignResult_Input(i).ActiveFlags(j) = True Then

                                CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).NodalLimitsL(j)), CriticalValue)

                                If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).GlobalSpringMomentJ)

                            End If

                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' "Critical Hoop Max" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalHoopMax(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' The magnitude of Areas(j) feeds the maximum. GlobalMaxStress joins
                            ' with its sign under IsMetric.
                            CriticalValue = Math.Max(Math.Abs(DesignResult_Input(i).Areas(j)), CriticalValue)

                            If UnitConversions.IsMetric Then CriticalValue = Math.Max(CriticalValue, DesignResult_Input(i).GlobalMaxStress)

                        End If

                    Next

                End If

            Next

        End Sub

        ''' <summary>
        ''' "Critical Hoop Min" ile "Demand/Capacity Ratio"
        ''' </summary>
        Public Sub Return_CriticalHoopMin(ByRef CriticalValue As Double, ByRef DesignResult_Input As List(Of WallElement), ByRef DesignLineIndex As Integer, ByRef IsShowAll As Boolean, ByRef CriticalCombo As Integer, ByRef IsP As Boolean)

            Dim TempSectionStart As Integer : TempSectionStart = DesignLineIndex

            Dim TempSectionEnd As Integer : TempSectionEnd = DesignLineIndex

            Dim i, j As Integer

            If IsShowAll Then

                TempSectionStart = BinaryResources.GetInt(1)

                TempSectionEnd = DesignResult_Input(BinaryResources.GetInt(1)).IsActive.GetUpperBound(BinaryResources.GetInt(1))

            End If

            For i = BinaryResources.GetInt(1) To DesignResult_Input.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                If DesignResult_Input(i).WallIndex = CriticalCombo Then

                    For j = TempSectionStart To TempSectionEnd Step BinaryResources.GetInt(0)

                        If DesignResult_Input(i).IsActive(j) Then

                            ' This method takes a minimum. Magnitudes of CircumferentialForces(j)
                            ' can only pull the result down toward zero, while Depth, compared
                            ' with its sign under IsMetric, can take it lower. The caller must
                            ' seed CriticalValue above the expected values. Example: incoming 10
                            ' and a force of -3 give 3.
                            CriticalValue = Math.Min(Math.Abs(DesignResult_Input(i).CircumferentialForces(j)), CriticalValue)

                            If UnitConversions.IsMetric Then CriticalValue = Math.Min(CriticalValue, DesignResult_Input(i).Depth)

                        End If

                    Next

                End If

            Next

        End Sub

    End Class

End Module
