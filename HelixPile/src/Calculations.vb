'=======================================================================================
Partial Friend Module Calculations
    ''' <summary>
    ''' Collects the MyPile.Index of every anchor whose MyPile.Type is 0, across all design
    ''' sections, into indices, then removes duplicates and -1 entries. Returns whether any section
    ''' had such an anchor; when none did, indices is left as passed.
    ''' </summary>
    Public Function UsedTiebacksInAllDesignSections(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef indices As Integer()) As Boolean
        Dim index As Integer
        Dim used As Boolean
        ' used is only ever switched on, so one matching section is enough. UsedTiebacks appends
        ' to the same indices array each time, so an index can repeat across sections until the
        ' de-duplication below.
        For index = BinaryResources.GetInt(1) To sections.GetUpperBound(BinaryResources.GetInt(1))
            If UsedTiebacks(sections(index), indices) Then
                used = BinaryResources.GetInt(0) <> 0
            End If
        Next
        If used Then
            GeometryHelpers.Array_removeDuplicates(indices)
            ' Walks from the top down so that removing an entry does not shift the entries still
            ' to be checked. A forward walk would skip the element after each removal.
            For index = indices.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1
                If indices(index) = -1 Then
                    GeometryHelpers.Array_RemoveItem(indices, index)
                End If
            Next
        End If
        Return used
    End Function

    ''' <summary>
    ''' Appends the MyPile.Index of each Type 0 anchor in section to indices, keeping entries
    ''' already there. A Nothing indices starts from last = -1, and ReDim Preserve creates the array
    ''' on the first append. Returns False and leaves indices untouched when Anchors3 is Nothing or
    ''' holds no Type 0 anchor.
    ''' </summary>
    Public Function UsedTiebacks(ByRef section As SummaryTableBuilder.DesignSection, ByRef indices As Integer()) As Boolean
        Dim index, last As Integer
        If indices Is Nothing Then
            last = -1
        Else
            last = indices.GetUpperBound(BinaryResources.GetInt(1))
        End If
        Dim used As Boolean
        If section.Anchors3 IsNot Nothing Then
            For index = BinaryResources.GetInt(1) To section.Anchors3.Count - BinaryResources.GetInt(0)
                If section.Anchors3(index).MyPile.Type = 0 Then
                    last += BinaryResources.GetInt(0)
                    ' ReDim Preserve keeps the earlier entries while making room for the new one
                    ' at position last.
                    ReDim Preserve indices(last)
                    indices(last) = section.Anchors3(index).MyPile.Index
                    used = BinaryResources.GetInt(0) <> 0
                End If
            Next
        End If
        Return used
    End Function

    ''' <summary>
    ''' Resizes project.Slots and fills each slot in the loop with a new Tieback built from info and
    ''' project, then overrides its fields with resource constants. The loop from GetInt(1) to
    ''' GetInt(3) must stay inside the bound set by the ReDim Preserve above.
    ''' </summary>
    Public Sub SetDefaultTiebacks(ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel)
        Dim index As Integer
        ReDim Preserve project.Slots(BinaryResources.GetInt(2) - 1)
        For index = BinaryResources.GetInt(1) To BinaryResources.GetInt(3)
            project.Slots(index) = New Tieback(info, project)
            project.Slots(index).StrandColor = Color.Black
            ' Each slot's name is a decoded prefix followed by its loop index, so the names differ
            ' per slot.
            project.Slots(index).Name = TextDecoder.Decode("", 57398) & index
            project.Slots(index).FixColor = Color.LightGray
            project.Slots(index).Dfix = BinaryResources.GetDouble(15)
            ' For unit systems above GetInt(0), Dfix is converted through the Dx entry of
            ' MaterialTable for that system and rounded. Dstrand below follows the same pattern.
            If info.UnitSystem > BinaryResources.GetInt(0) Then
                project.Slots(index).Dfix = Math.Round(BinaryResources.GetDouble(96) / UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).Dx, BinaryResources.GetInt(2))
            End If
            ' Areas are derived from the diameters, so Dfix and Dstrand must be set before Afix
            ' and Astrand. The constructor uses the same formula shape, where Dfix 4.0 gives Afix
            ' 12.566.
            project.Slots(index).Afix = Math.Round(BinaryResources.GetDouble(10) * project.Slots(index).Dfix ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15), BinaryResources.GetInt(2))
            project.Slots(index).Dstrand = BinaryResources.GetDouble(111)
            If info.UnitSystem > BinaryResources.GetInt(0) Then
                project.Slots(index).Dstrand = Math.Round(BinaryResources.GetDouble(3169) / UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).Dx, BinaryResources.GetInt(2))
            End If
            project.Slots(index).Astrand = Math.Round(BinaryResources.GetDouble(10) * project.Slots(index).Dstrand ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15), BinaryResources.GetInt(2))
            ' The strand count rises with the slot index, so each slot ends up with a different
            ' Afree.
            project.Slots(index).Nstrands = BinaryResources.GetInt(15) + index
            ' Afree must be final before Fmax and Fall are computed, because TiebackFmax
            ' multiplies by this slot's Afree and YieldStrength.
            project.Slots(index).Afree = Math.Round(project.Slots(index).Astrand * project.Slots(index).Nstrands, BinaryResources.GetInt(3))
            project.Slots(index).Efree = CountryLookup.RebarSteel(project.RebarSteel.GetUpperBound(BinaryResources.GetInt(1))).E
            project.Slots(index).GeoSafetyFactor = BinaryResources.GetDouble(83)
            project.Slots(index).FmaxGEO = BinaryResources.GetDouble(8)
            project.Slots(index).FallGEO = BinaryResources.GetDouble(8)
            project.Slots(index).Efix = CountryLookup.Concrete(project.Concrete.GetUpperBound(BinaryResources.GetInt(1))).E
            project.Slots(index).YieldStrength = CountryLookup.RebarSteel(project.RebarSteel.GetUpperBound(BinaryResources.GetInt(1))).Ft(BinaryResources.GetInt(1))
            project.Slots(index).ConcreteStrength = CountryLookup.Concrete(project.Concrete.GetUpperBound(BinaryResources.GetInt(1))).Fc
            ' AllSTR comes from the ALL steel code of design section GetInt(1), and Fmax from its
            ' ULT code. Both pass through TiebackFmax.
            project.Slots(index).AllSTR = SteelCodes.CodeRecords(project.DesignSections(BinaryResources.GetInt(1)).MySupportSteelCodeALL).Yield
            project.Slots(index).Fmax = Math.Round(project.Slots(index).TiebackFmax(info, SteelCodes.CodeRecords(project.DesignSections(BinaryResources.GetInt(1)).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            project.Slots(index).Fall = Math.Round(project.Slots(index).TiebackFmax(info, project.Slots(index).AllSTR), BinaryResources.GetInt(3))
            project.Slots(index).Pressure = BinaryResources.GetDouble(85)
            project.Slots(index).IsPressured = BinaryResources.GetInt(1) <> 0
            ' The adhesion mode and multipliers set here decide which branches Tieback_CAPG and
            ' TB_Adhesion take for these slots.
            project.Slots(index).Adhesion_Mode = BinaryResources.GetInt(1)
            project.Slots(index).UseDFR_mult = BinaryResources.GetInt(1) <> 0
            project.Slots(index).Cmult = BinaryResources.GetDouble(11)
            project.Slots(index).DFRmult = BinaryResources.GetDouble(43)
            project.Slots(index).Clim1 = BinaryResources.GetDouble(9)
            project.Slots(index).Clim2 = BinaryResources.GetDouble(11)
            project.Slots(index).AdhesionAtLimit1 = BinaryResources.GetDouble(155)
            project.Slots(index).AdhesionAtLimit2 = BinaryResources.GetDouble(17)
            project.Slots(index).ConcMatIndex = project.Concrete.GetUpperBound(BinaryResources.GetInt(1))
            project.Slots(index).RebarMatIndex = project.RebarSteel.GetUpperBound(BinaryResources.GetInt(1))
            project.Slots(index).UseWire = BinaryResources.GetInt(0) <> 0
        Next
    End Sub

    ''' <summary>
    ''' Reallocates target to source's upper bound and fills it with the same Tieback references.
    ''' Tieback is a class, so both arrays then point to the same objects, and a change made through
    ''' one is seen through the other. A Nothing source fails at GetUpperBound.
    ''' </summary>
    Public Sub TiebackCopyArray(ByRef source As Tieback(), ByRef target As Tieback())
        Dim upper As Integer = source.GetUpperBound(BinaryResources.GetInt(1))
        ReDim target(upper)
        For i As Integer = BinaryResources.GetInt(1) To upper
            target(i) = source(i)
        Next
    End Sub

    ''' <summary>
    ''' Builds a one-line label from the name, a part chosen by Type, and the yield strength with
    ''' its unit text. Types 0 and 1 add the strand diameter rounded to GeneralInfo.Alignment digits
    ''' and the strand count, and type 1 also adds the bar name. Types 2 to 4 add a fixed label, and
    ''' any other Type adds nothing before the yield part.
    ''' </summary>
    Public Function ReturnTiebackDescription(ByRef item As Tieback, ByRef project As CountryLookup.ProjectModel) As String
        Dim text As String = item.Name
        Select Case item.Type
            Case 0
                text = text & TextDecoder.Decode("", 58883) & Math.Round(item.Dstrand, project.GeneralInfo.Alignment) & TextDecoder.Decode("", 61821) & project.GeneralInfo.Finish & TextDecoder.Decode("", 62650) & item.Nstrands
            Case 1
                text = text & TextDecoder.Decode("", 60939) & item.BarName & TextDecoder.Decode("", 60570) & Math.Round(item.Dstrand, project.GeneralInfo.Alignment) & TextDecoder.Decode("", 61821) & project.GeneralInfo.Finish & TextDecoder.Decode("", 59809) & item.Nstrands
            Case 2
                text &= TextDecoder.Decode("", 61278)
            Case 3
                text &= TextDecoder.Decode("", 58064)
            Case 4
                text &= TextDecoder.Decode("", 61135)
        End Select
        ' Math.Round accepts only 0 to 15 digits, so a Style + GetInt(0) outside that range throws
        ' ArgumentOutOfRangeException. The same limit applies to Alignment above.
        text = text & TextDecoder.Decode("", 62191) & Math.Round(item.YieldStrength, project.GeneralInfo.Style + BinaryResources.GetInt(0)) & project.GeneralInfo.Solvent
        Return text
    End Function

    Partial Public Class Tieback
        Public Name As String
        Public StrandColor As Color
        Public FixColor As Color
        ''' <summary>
        ''' Fmax and Fall are structural capacities computed by TiebackFmax from the ULT and ALL
        ''' steel code yields. FmaxGEO and FallGEO start at zero in the constructor.
        ''' </summary>
        Public Fmax As Double
        Public Fall As Double
        Public FmaxGEO As Double
        Public FallGEO As Double
        Public GeoSafetyFactor As Double
        Public UserGeoCap As Boolean
        ''' <summary>
        ''' IsPressured, together with a support Type equal to GetInt(1), makes Tieback_CAPG use the
        ''' closed pressured formula with Pressure instead of integrating soil friction.
        ''' </summary>
        Public IsPressured As Boolean
        Public Pressure As Double
        Public Efree As Double
        Public Nstrands As Double
        Public Dstrand As Double
        ''' <summary>
        ''' Dinternal is subtracted from Dstrand to give the wall-thickness input of
        ''' Tieback_SetSxxZxxIxx.
        ''' </summary>
        Public Dinternal As Double
        Public Astrand As Double
        Public YieldStrength As Double
        ''' <summary>
        ''' Afree is a stored field, not derived on read, so changing Astrand or Nstrands leaves it
        ''' unchanged until it is reassigned.
        ''' </summary>
        Public Afree As Double
        Public Efix As Double
        Public Afix As Double
        Public Dfix As Double
        Public ConcreteStrength As Double
        Public AllSTR As Double
        ''' <summary>
        ''' UseDFR_mult switches DFRmult on as the friction multiplier in Tieback_CAPG.
        ''' </summary>
        Public UseDFR_mult As Boolean
        Public DFRmult As Double
        ''' <summary>
        ''' Adhesion_Mode selects the branch in TB_Adhesion and in both TB_AdhesionTB overloads. It
        ''' also decides whether Tieback_CAPG applies Cmult and calls TB_Adhesion.
        ''' </summary>
        Public Adhesion_Mode As Integer
        ''' <summary>
        ''' ConstantSlot0 is the mode value that TB_AdhesionTB treats as the piecewise Clim1/Clim2
        ''' curve.
        ''' </summary>
        Public Const ConstantSlot0 = 0
        Public Cmult As Double
        ''' <summary>
        ''' Clim1, Clim2 and the two AdhesionAtLimit values define the piecewise-linear adhesion
        ''' curve. When Clim1 is not below Clim2, the sloped middle segment is never used.
        ''' </summary>
        Public Clim1 As Double
        Public AdhesionAtLimit1 As Double
        Public Clim2 As Double
        Public AdhesionAtLimit2 As Double
        Public UseWire As Boolean
        Public UseHelical As Boolean
        Public Helical_Index As Integer
        ''' <summary>
        ''' The constructor points both material indices at the last entry of project.Concrete and
        ''' project.RebarSteel.
        ''' </summary>
        Public ConcMatIndex As Integer
        Public RebarMatIndex As Integer
        Public BarName As String
        Public Manufacturer As String
        Public Telephone As String
        Public ManWeb As String
        Public ManCountry As String
        Public Ixx As Double
        Public Sxx As Double
        Public Zxx As Double
        Public MUxx As Double
        Public VUxx As Double
        ''' <summary>
        ''' Type picks the description layout in ReturnTiebackDescription and the BondConcreteWalls
        ''' choice in the advanced bond path of Tieback_CAPG.
        ''' </summary>
        Public Type As Integer

        Public Sub New()
        End Sub

        ' A default bar in the project's unit system and materials, as the older MOD_Tiebacks.Tieback sets its own up
        Public Sub New(ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef project As CountryLookup.ProjectModel)
            ' With On Error Resume Next, any failing assignment below (for example on an empty
            ' material array) skips to the next statement. The object is still built, with that
            ' field left at its prior value.
            On Error Resume Next
            StrandColor = Color.Black
            Name = "Tieback"
            FixColor = Color.LightGray
            Dfix = 4.0#
            ' Unit systems above 1 convert the diameter through ModMain.UnitConvert, indexed with
            ' UnitSystem - 1.
            If info.UnitSystem > 1 Then Dfix = Math.Round(15.0# / ModMain.UnitConvert(info.UnitSystem - 1).Dx, 3)
            ' Area follows from diameter: Dfix 4.0 gives π × 16 / 4 = 12.566. Likewise Dstrand 0.6
            ' gives 0.283, and four strands give Afree = round(1.132, 2) = 1.13.
            Afix = Math.Round(Math.PI * Dfix ^ 2 / 4.0#, 3)
            Dstrand = 0.6
            If info.UnitSystem > 1 Then Dstrand = Math.Round(1.37 / ModMain.UnitConvert(info.UnitSystem - 1).Dx, 3)
            Astrand = Math.Round(Math.PI * Dstrand ^ 2 / 4.0#, 3)
            Nstrands = 4.0#
            Afree = Math.Round(Astrand * Nstrands, 2)
            Efree = project.RebarSteel(project.RebarSteel.GetUpperBound(0)).E
            GeoSafetyFactor = 1.5
            FmaxGEO = 0.0#
            FallGEO = 0.0#
            Efix = project.Concrete(project.Concrete.GetUpperBound(0)).E
            YieldStrength = project.RebarSteel(project.RebarSteel.GetUpperBound(0)).Ft(0)
            ConcreteStrength = project.Concrete(project.Concrete.GetUpperBound(0)).Fc
            AllSTR = SteelCodes.CodeRecords(CountryLookup.DesignSections(0).MySupportSteelCodeALL).Yield
            ' Fmax and Fall need Afree and YieldStrength, which are assigned above. Moving these
            ' lines earlier would multiply by zero-valued fields.
            Fmax = Math.Round(TiebackFmax(info, SteelCodes.CodeRecords(CountryLookup.DesignSections(0).MySupportSteelCodeULT).Yield), 2)
            Fall = Math.Round(TiebackFmax(info, AllSTR), 2)
            Pressure = 10.0#
            IsPressured = False
            Adhesion_Mode = 0
            UseDFR_mult = False
            Cmult = 1.0#
            DFRmult = 1.0#
            Clim1 = 1.0#
            Clim2 = 2.0#
            AdhesionAtLimit1 = 0.8
            AdhesionAtLimit2 = 0.5
            ConcMatIndex = project.Concrete.GetUpperBound(0)
            RebarMatIndex = project.RebarSteel.GetUpperBound(0)
            UseWire = True
        End Sub

        ''' <summary>
        ''' Returns an adhesion factor for the strength value Domained, chosen by Adhesion_Mode. N
        ''' serves as a divisor and L as a length in the modes that need them, and index picks a
        ''' coefficient in one mode. Case values are read at run time and tested in order, so the
        ''' first match wins; a mode with no Case returns the GetDouble(9) starting value.
        ''' </summary>
        Public Shared Function TB_AdhesionTB(ByRef anchor As Tieback, ByVal Domained As Double, ByRef N As Double, ByRef L As Double, ByRef index As Integer) As Double
            Dim bk_adhesion As Double = BinaryResources.GetDouble(9)

            Select Case anchor.Adhesion_Mode
                Case Tieback.ConstantSlot0
                    ' Same piecewise curve as TB_Adhesion mode 0, with the same strict
                    ' inequalities guarding the middle segment.
                    If Domained <= anchor.Clim1 Then bk_adhesion = anchor.AdhesionAtLimit1
                    If Domained > anchor.Clim1 And Domained < anchor.Clim2 Then bk_adhesion = anchor.AdhesionAtLimit1 + (Domained - anchor.Clim1) * (anchor.AdhesionAtLimit2 - anchor.AdhesionAtLimit1) / (anchor.Clim2 - anchor.Clim1)
                    If Domained >= anchor.Clim2 Then bk_adhesion = anchor.AdhesionAtLimit2
                    Return bk_adhesion
                Case Tieback.Code1
                    Return anchor.Cmult
                Case Tieback.Code2
                    Dim Q As Double
                    ' Same clamped reference / Domained rule as TB_Adhesion mode 2. Domained not
                    ' above GetDouble(8) returns the starting value.
                    If Domained > BinaryResources.GetDouble(8) Then
                        Q = BinaryResources.GetDouble(974)
                        If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(3) Then Q = BinaryResources.GetDouble(2733)
                        If CountryLookup.GeneralInfo.UnitSystem > BinaryResources.GetInt(3) Then Q = BinaryResources.GetDouble(2733) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        bk_adhesion = Q / Domained
                        bk_adhesion = Math.Min(bk_adhesion, BinaryResources.GetDouble(43))
                        bk_adhesion = Math.Max(bk_adhesion, BinaryResources.GetDouble(1))
                    End If
                    Return bk_adhesion
                Case Tieback.Code3
                    Dim sc As New FhwaPileCapacity.FhwaCalculator
                    Return sc.FHWA_adhesion_alpha(Domained, CountryLookup.Project3D.GeneralInfo)
                ' Code4 and Code12 both use PileCapacity's alpha.
                Case Tieback.Code4
                    Dim sc As New PileCapacityMethods.PileCapacity
                    Return sc.FHWA_adhesion_alpha(Domained, CountryLookup.Project3D.GeneralInfo)
                Case Tieback.Code12
                    Dim sc As New PileCapacityMethods.PileCapacity
                    Return sc.FHWA_adhesion_alpha(Domained, CountryLookup.Project3D.GeneralInfo)
                Case Tieback.Code6
                    ' Power law in Domained / N, with one exponent at or above the GetDouble(9)
                    ' ratio and another below it, where the result is also capped by Min. An N not
                    ' above GetDouble(8) returns GetDouble(8), so N is never used as a divisor in
                    ' that case.
                    If N > BinaryResources.GetDouble(8) Then
                        If Domained / N >= BinaryResources.GetDouble(9) Then
                            bk_adhesion = BinaryResources.GetDouble(17) * (Domained / N) ^ BinaryResources.GetDouble(4221)
                        Else
                            bk_adhesion = Math.Min(BinaryResources.GetDouble(17) * (Domained / N) ^ BinaryResources.GetDouble(392), BinaryResources.GetDouble(9))
                        End If
                    Else
                        bk_adhesion = BinaryResources.GetDouble(8)
                    End If
                    Return bk_adhesion
                Case Tieback.Code7
                    Dim sig As Double
                    Dim ps As Double
                    Dim PS2 As Double
                    ' Product of two factors. Each is GetDouble(85) raised to a log-linear
                    ' interpolation, one in Domained / N and one in L, then passed through Max and
                    ' then Min. If N or L is not above the threshold, the starting value is
                    ' returned.
                    If N > BinaryResources.GetDouble(8) And L > BinaryResources.GetDouble(8) Then
                        sig = Math.Log(BinaryResources.GetDouble(17)) * (Math.Log(Domained / N) - Math.Log(BinaryResources.GetDouble(103))) / (Math.Log(BinaryResources.GetDouble(155)) - Math.Log(BinaryResources.GetDouble(17)))
                        Dim Sig2 = Math.Min(Math.Max(BinaryResources.GetDouble(85) ^ sig, BinaryResources.GetDouble(17)), BinaryResources.GetDouble(9))

                        ps = Math.Log(BinaryResources.GetDouble(2)) * (Math.Log(L) - Math.Log(BinaryResources.GetDouble(87))) / (Math.Log(BinaryResources.GetDouble(99)) - Math.Log(BinaryResources.GetDouble(87)))
                        PS2 = Math.Min(Math.Max(BinaryResources.GetDouble(85) ^ ps, BinaryResources.GetDouble(2)), BinaryResources.GetDouble(9))

                        bk_adhesion = Sig2 * PS2
                    End If
                    Return bk_adhesion
                Case Tieback.Code8
                    Dim Pa_Kpa1 As Double = BinaryResources.GetDouble(373)
                    Dim Pa_Kpa2 As Double = BinaryResources.GetDouble(3132)
                    ' Both thresholds are converted by the SectionModulus ratio for any unit
                    ' system other than GetInt(3). The result falls linearly with Domained inside
                    ' each band and is constant from Pa_Kpa2 up.
                    If CountryLookup.GeneralInfo.UnitSystem <> BinaryResources.GetInt(3) Then
                        Pa_Kpa1 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        Pa_Kpa2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    End If
                    If Domained < Pa_Kpa1 Then
                        Return BinaryResources.GetDouble(102) - BinaryResources.GetDouble(5) * (Domained / Pa_Kpa1)
                    ElseIf Domained >= Pa_Kpa1 And Domained < Pa_Kpa2 Then
                        Return BinaryResources.GetDouble(684) - BinaryResources.GetDouble(5) * Domained / Pa_Kpa2
                    Else
                        Return BinaryResources.GetDouble(17)
                    End If
                Case Tieback.Code9
                    Dim factor As Double = BinaryResources.GetDouble(22)
                    ' index picks the coefficient: -1, GetInt(3) and GetInt(17) have their own
                    ' values, and anything else gets GetDouble(22). When N is not above the
                    ' threshold, the result is GetDouble(17) whatever the index.
                    Select Case index
                        Case Is = -1
                            factor = BinaryResources.GetDouble(82)
                        Case Is = BinaryResources.GetInt(3)
                            factor = BinaryResources.GetDouble(17)
                        Case Is = BinaryResources.GetInt(17)
                            factor = BinaryResources.GetDouble(23)
                        Case Else
                            factor = BinaryResources.GetDouble(22)
                    End Select
                    If N > BinaryResources.GetDouble(8) Then Return factor * (Domained / N) ^ BinaryResources.GetDouble(4222) Else Return BinaryResources.GetDouble(17)
                Case Tieback.Code10
                    ' Pr is converted for unit systems other than GetInt(0). The factor is
                    ' constant up to pl = GetDouble(83), falls linearly up to GetDouble(101), and
                    ' is constant beyond that.
                    Dim Pr As Double = BinaryResources.GetDouble(88)
                    If CountryLookup.GeneralInfo.UnitSystem <> BinaryResources.GetInt(0) Then Pr *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    Dim pl = Domained / Pr
                    If pl <= BinaryResources.GetDouble(83) Then
                        Return BinaryResources.GetDouble(177)
                    ElseIf pl > BinaryResources.GetDouble(83) And pl <= BinaryResources.GetDouble(101) Then
                        Return BinaryResources.GetDouble(177) - BinaryResources.GetDouble(16) * (Domained / Pr - BinaryResources.GetDouble(83))
                    Else
                        Return BinaryResources.GetDouble(23)
                    End If
                Case Tieback.Code11
                    ' Linear in Domained between two reference values, which are converted for
                    ' unit systems other than GetInt(0). The result is then passed through Max
                    ' with GetDouble(17) and Min with GetDouble(9).
                    Dim tmp2 = BinaryResources.GetDouble(17)
                    Dim tmp1 = BinaryResources.GetDouble(83)
                    If CountryLookup.GeneralInfo.UnitSystem <> BinaryResources.GetInt(0) Then
                        tmp2 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                        tmp1 *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                    End If
                    Dim sab = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(17) * (Domained - tmp2) / (tmp1 - tmp2)
                    Return Math.Min(Math.Max(sab, BinaryResources.GetDouble(17)), BinaryResources.GetDouble(9))
                Case Tieback.Category13
                    ' Domained is rescaled only for unit system GetInt(0) before the IS2911 curve
                    ' lookup.
                    Dim Domained2 = Domained
                    If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then Domained2 *= BinaryResources.GetDouble(86)
                    Return PileAnalysisModule4.PileAnalyzer.IS2911_GetAdhesionFactorCurve(Domained2, CountryLookup.GeneralInfo)
                Case Tieback.Code14
                    ' sk2 is Domained / N, or GetDouble(16) when N is not above the threshold. L
                    ' at or below GetDouble(87) and L at or above GetDouble(99) each use one
                    ' trilinear curve. Between them, the two curve values are interpolated in L by
                    ' Find_VALinBetweenX.
                    Dim sk1 = Domained
                    Dim sk2 = BinaryResources.GetDouble(16)
                    If N > BinaryResources.GetDouble(8) Then sk2 = sk1 / N
                    Dim HPS As Double
                    If L <= BinaryResources.GetDouble(87) Then
                        HPS = TrilinearRatioValue(sk2, BinaryResources.GetDouble(103), BinaryResources.GetDouble(155), BinaryResources.GetDouble(9), BinaryResources.GetDouble(17))
                    ElseIf L >= BinaryResources.GetDouble(99) Then
                        HPS = TrilinearRatioValue(sk2, BinaryResources.GetDouble(103), BinaryResources.GetDouble(155), BinaryResources.GetDouble(2), BinaryResources.GetDouble(103))
                    Else
                        Dim HP1 = TrilinearRatioValue(sk2, BinaryResources.GetDouble(103), BinaryResources.GetDouble(155), BinaryResources.GetDouble(2), BinaryResources.GetDouble(103))
                        Dim HP2 = TrilinearRatioValue(sk2, BinaryResources.GetDouble(103), BinaryResources.GetDouble(155), BinaryResources.GetDouble(9), BinaryResources.GetDouble(17))
                        HPS = GeometryHelpers.Find_VALinBetweenX(L, BinaryResources.GetDouble(87), HP2, BinaryResources.GetDouble(99), HP1)
                    End If
                    Return HPS
            End Select

            Return bk_adhesion
        End Function
        ''' <summary>
        ''' Overload for modes that need soil data p: a pile-adhesion method, two rock IGM methods
        ''' and the IS2911 curve. Every other case, and each IGM case whose conditions fail, falls
        ''' back to the first overload with fr passed in its N position. Forced_IGM is ByRef and
        ''' tells the caller which path was taken.
        ''' </summary>
        Public Shared Function TB_AdhesionTB(ByRef anchor As Tieback, ByVal Domained As Double, ByRef N As Integer, ByRef L As Double,
                                             ByRef p As EarthPressure.SoilLayer2, ByRef qu As Double, ByRef fr As Double, ByRef index As Integer, ByRef Forced_IGM As Boolean) As Double
            ' Forced_IGM is reset on entry and changed to the other flag expression in only two
            ' places below.
            Forced_IGM = BinaryResources.GetInt(1) <> 0
            Select Case anchor.Adhesion_Mode
                Case BinaryResources.GetInt(16)
                    Dim sc As New PileAdhesionModule.PileCalculator
                    Dim Value = sc.Pile_Adhesion(Domained, CountryLookup.Project3D.GeneralInfo, N, L)
                    ' Pile_Adhesion's result is divided by Domained when Domained is above the
                    ' threshold; otherwise it is returned unchanged.
                    If Domained > BinaryResources.GetDouble(8) Then Value /= Domained
                    Return Value
                Case BinaryResources.GetInt(15)
                    ' The rock path needs every condition: SoilType GetInt(15); Domained,
                    ' FrictionAngle and RockQu above GetDouble(8); and RQD at least GetDouble(97).
                    ' sigman from FHWA_IGM_sigmaNByPa feeds FHWA_IGM_Alpha, and the result is
                    ' scaled by the Code11 resource.
                    If p.SoilType = BinaryResources.GetInt(15) And Domained > BinaryResources.GetDouble(8) And p.FrictionAngle > BinaryResources.GetDouble(8) And p.RockQu > BinaryResources.GetDouble(8) And p.RQD >= BinaryResources.GetDouble(97) Then
                        Dim sc As New PileCapacityMethods.PileCapacity
                        Dim sigman = sc.FHWA_IGM_sigmaNByPa(p.RockQu, CountryLookup.Project3D.GeneralInfo, p.FrictionAngle, p.RQD, p.Rock_JointsOpen, BinaryResources.GetDouble(91), qu)
                        Dim Value = sc.FHWA_IGM_Alpha(p.RockQu, CountryLookup.Project3D.GeneralInfo, p.WellGradedPercent, p.RQD, p.Rock_JointsOpen, sigman)
                        Value *= BinaryResources.GetDouble(Tieback.Code11)
                        Forced_IGM = BinaryResources.GetInt(0) <> 0
                        Return Value
                    Else
                        Return TB_AdhesionTB(anchor, Domained, fr, L, index)
                    End If
                Case BinaryResources.GetInt(23)
                    ' Unlike the case above, RQD is not checked here. Forced_IGM changes only when
                    ' SoilType is GetInt(15) but the strength checks fail.
                    If p.SoilType = BinaryResources.GetInt(15) Then
                        If Domained > BinaryResources.GetDouble(8) And p.FrictionAngle > BinaryResources.GetDouble(8) And p.RockQu > BinaryResources.GetDouble(8) Then
                            Dim sc As New PileCapacityMethods.PileCapacity
                            Dim sigman = sc.FHWA_IGM_sigmaNByPa(p.RockQu, CountryLookup.Project3D.GeneralInfo, p.FrictionAngle, p.RQD, p.Rock_JointsOpen, BinaryResources.GetDouble(91), qu)
                            Dim Value = sc.FHWA_IGM_Alpha(p.RockQu, CountryLookup.Project3D.GeneralInfo, p.WellGradedPercent, p.RQD, p.Rock_JointsOpen, sigman)
                            Value *= BinaryResources.GetDouble(Tieback.Code11)
                            Return Value
                        Else
                            Forced_IGM = BinaryResources.GetInt(0) <> 0
                            Return TB_AdhesionTB(anchor, Domained, fr, L, index)
                        End If
                    Else
                        Return TB_AdhesionTB(anchor, Domained, fr, L, index)
                    End If
                Case BinaryResources.GetInt(24)
                    Dim Domained2 = Domained
                    If CountryLookup.GeneralInfo.UnitSystem = BinaryResources.GetInt(0) Then Domained2 *= BinaryResources.GetDouble(86)
                    Return PileAnalysisModule4.PileAnalyzer.IS2911_GetAdhesionFactorCurve(Domained2, CountryLookup.GeneralInfo)
                Case Else
                    Return TB_AdhesionTB(anchor, Domained, fr, L, index)
            End Select
        End Function

        ''' <summary>
        ''' Returns y1 at or below x1, y2 at or above x2, and a straight line between, so x 1.5
        ''' between (1, 0.8) and (2, 0.5) gives 0.65. When x1 equals x2, the two guards cover every
        ''' x and the division is never reached.
        ''' </summary>
        Public Shared Function TrilinearRatioValue(ByRef x As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double) As Double
            If x <= x1 Then Return y1
            If x >= x2 Then Return y2
            Return y1 + (x - x1) * (y2 - y1) / (x2 - x1)
        End Function

        ''' <summary>
        ''' Product of AllowableSTR, this object's Afree and YieldStrength, and ef.Width and
        ''' ef.Height, floored at GetDouble(8) and rounded. Afree and YieldStrength must be set
        ''' before this is called.
        ''' </summary>
        Public Function TiebackFmax(ByRef ef As ProjectInfoHelper.ProjectInfo2, ByRef AllowableSTR As Double) As Double
            Dim Tstrength = AllowableSTR * Afree * YieldStrength * ef.Width * ef.Height
            Return Math.Round(Math.Max(Tstrength, BinaryResources.GetDouble(8)), BinaryResources.GetInt(3))
        End Function
        ''' <summary>
        ''' Scales a capacity by FoS and rounds to GetInt(3) digits.
        ''' </summary>
        Public Function TiebackFall(ByRef FoS As Double, ByRef fmaX As Double) As Double
            Return Math.Round(FoS * fmaX, BinaryResources.GetInt(3))
        End Function

        ''' <summary>
        ''' Treats the strand as a pipe with outer size Dstrand and wall thickness derived from
        ''' Dstrand − Dinternal, and stores the section properties in Sxx, Zxx and Ixx. It is used
        ''' for those assignments; its own return value is never set.
        ''' </summary>
        Public Function Tieback_SetSxxZxxIxx(ByRef W As ProjectInfoHelper.ProjectInfo2)
            Dim td As Double = BinaryResources.GetDouble(17) * (Dstrand - Dinternal)
            Sxx = StrutFunctions.PipeSxx(Dstrand, td, W.Decimals + BinaryResources.GetInt(15))
            Zxx = StrutFunctions.PipeZ(Dstrand, td, W.Decimals + BinaryResources.GetInt(15))
            Ixx = StrutFunctions.PipeI(Dstrand, td, W.Rounding + BinaryResources.GetInt(15))
        End Function

        ''' <summary>
        ''' Draws one support in plan: the bond zone from the end of the free length to the end of
        ''' the fixed length, the strand from there back to the axis point, and a label for
        ''' prestressed supports. Only the horizontal part, length × Cos(angle), is drawn, split
        ''' into x and y along RefDirection.
        ''' </summary>
        Public Shared Sub DrawPlan_Tieback(ByRef g As Graphics, ByRef support As SoilReinforcement.Support, ByRef mybk As Tieback, ByRef IndexInTieback As Integer,
                                            ByRef Abscissa As Integer, ByRef Ordinate As Integer, ByRef AxisElev As Double,
                                           ByRef az As GraphDrawing2.GraphSettings, ByVal SiteInfo As ProjectInfoHelper.ProjectInfo2, ByRef AxisPosition As Double, ByRef RefDirection As Double)
            Dim midx1, midy1, midx2, midy2, endx2, endy2 As Integer
            Dim Pen As New Pen(Color.DimGray)
            Dim labelposx, labelposy As Single
            Dim sb As New SolidBrush(Color.Black)
            Dim Declinsc As Double = az.XScale
            Dim iscaley As Double = az.YScale
            Dim invertx1 As Integer
            Dim invertx2 As Double
            ' A world value v maps to Abscissa + (v − offset) × sign × scale. ReverseXAxis sets
            ' the sign to -1 and the offset to Xmax so the axis runs the other way; Y does the
            ' same, keyed on az.DrawCurve.
            If az.ReverseXAxis = False Then
                invertx1 = BinaryResources.GetInt(0)
                invertx2 = az.Xmin
            Else
                invertx1 = -1
                invertx2 = az.Xmax
            End If

            Dim inverty1 As Integer
            Dim inverty2 As Double
            If az.DrawCurve = False Then
                inverty1 = BinaryResources.GetInt(0)
                inverty2 = az.Ymin
            Else
                inverty1 = -1
                inverty2 = az.Ymax
            End If
            ' Double results are stored in Integer pixel coordinates, which rounds them to the
            ' nearest integer, ties to even.
            midx1 = Abscissa + (AxisPosition - invertx2) * invertx1 * Declinsc
            midy1 = Ordinate + (AxisElev - inverty2) * inverty1 * iscaley

            midx2 = Abscissa + (AxisPosition + support.Lfree * Math.Cos(support.Angle * BinaryResources.GetDouble(Tieback.Code10) / BinaryResources.GetDouble(90)) * Math.Cos(RefDirection) - invertx2) * invertx1 * Declinsc
            midy2 = Ordinate + (AxisElev + support.Lfree * Math.Cos(support.Angle * BinaryResources.GetDouble(Tieback.Code10) / BinaryResources.GetDouble(90)) * Math.Sin(RefDirection) - inverty2) * inverty1 * iscaley

            endx2 = Abscissa + (AxisPosition + (support.Lfree + support.Lfix) * Math.Cos(support.Angle * BinaryResources.GetDouble(Tieback.Code10) / BinaryResources.GetDouble(90)) * Math.Cos(RefDirection) - invertx2) * invertx1 * Declinsc
            endy2 = Ordinate + (AxisElev + (support.Lfix + support.Lfree) * Math.Cos(support.Angle * BinaryResources.GetDouble(Tieback.Code10) / BinaryResources.GetDouble(90)) * Math.Sin(RefDirection) - inverty2) * inverty1 * iscaley
            Pen.Color = Color.DimGray
            Pen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
            ' An active support gets a pen widened by Dfix (divided by GetDouble(88) outside unit
            ' system GetInt(0)) and is drawn twice: first in black, then narrower in FixColor on
            ' top, which leaves a black edge. An inactive support draws the bond zone once in
            ' DimGray.
            If support.IsActive(IndexInTieback) Then
                Pen.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
                Pen.Color = Color.Black
                If SiteInfo.UnitSystem = BinaryResources.GetInt(0) Then
                    Pen.Width = Math.Max(BinaryResources.GetDouble(93), mybk.Dfix)
                Else
                    Pen.Width = Math.Max(BinaryResources.GetDouble(93), mybk.Dfix / BinaryResources.GetDouble(88))
                End If
                g.DrawLine(Pen, endx2, endy2, midx2, midy2)
                Pen.Color = mybk.FixColor
            End If
            Pen.Width = Math.Max(Pen.Width - BinaryResources.GetFloat(2), BinaryResources.GetFloat(4))
            g.DrawLine(Pen, endx2, endy2, midx2, midy2)
            Pen.Width = BinaryResources.GetFloat(2)
            Pen.Color = Color.DimGray
            If support.IsActive(IndexInTieback) Then
                Pen.Color = mybk.StrandColor
            End If
            ' The strand is drawn last, from the end of the fixed length to the axis point, so it
            ' lies over the bond zone.
            g.DrawLine(Pen, endx2, endy2, midx1, midy1)


            'draw number
            If support.IsPrestressed(IndexInTieback) Then
                ' The label shows prestress divided by Spacing, rounded, with unit strings from
                ' SiteInfo. Its position is taken from the bond segment's two ends, then shifted
                ' left by GetInt(16) per character and up by GetDouble(92).
                Dim Font As New Font(TextDecoder.Decode("", 62822), BinaryResources.GetFloat(8), CType(BinaryResources.GetInt(0), FontStyle))
                Dim S As String = TextDecoder.Decode("", 61648) & Math.Round(support.Prestress(IndexInTieback) / support.Spacing) & TextDecoder.Decode("", 57803) & SiteInfo.Material & TextDecoder.Decode("", 59708) & SiteInfo.Panel
                labelposx = (endx2 + midx2) / BinaryResources.GetDouble(Tieback.Code11) - S.Length * BinaryResources.GetInt(16)
                labelposy = (endy2 + midy2) / BinaryResources.GetDouble(Tieback.Code11) - BinaryResources.GetDouble(92)
                g.DrawString(S, Font, sb, labelposx, labelposy)

            End If
        End Sub

    End Class
End Module
'=======================================================================================
