''' <summary>
''' Holds wale cross-section definitions, each either a steel beam section (Type 0, via BM) or a
''' concrete slab section (Type 1, via SL) with material indexes and strengths. The code moves them
''' between memory, XML and a tab-delimited text format, and derives plan width and stiffness values
''' from them. The list-level XML writer and reader, and the string writer and parser, hand
''' per-section work to WaleSection members and to SteelBeamXml and SlabReportHelpers, so field
''' order and element names on each side must stay in step. Other helpers find an identical section
''' in a set, or collect the section indexes that design sections refer to.
''' </summary>
Module WaleSectionModule
    'Project wale section
    Public Sub WriteWaleSectionsToXML(ByRef XMLwriter As System.Xml.XmlWriter, ByRef wales As List(Of WaleSectionModule.WaleSection), ByRef RootName As String)
        ' RootName becomes the element name, while the attribute named RootName always carries the
        ' fixed text Wale_Data.
        XMLwriter.WriteStartElement(RootName)
        XMLwriter.WriteAttributeString("RootName", "Wale_Data")
        'write the number of supports that exist in the database
        Dim n As Integer = -1
        If (Not wales Is Nothing) Then n = wales.Count - 1
        XMLwriter.WriteElementString("Wale_Number", n)
        For i As Integer = 0 To n Step +1 'Write wale data for each section
            Dim col As WaleSectionModule.WaleSection = wales.Item(i)
            ' Each section gets a Wale_Section element whose Number attribute is its list position
            ' i.
            Call col.WriteWaleSectionToXML(XMLwriter, "Wale_Section", i)
        Next i
        XMLwriter.WriteEndElement()
    End Sub
    'Get wale data from XML
    Public Sub ReadWaleSectionsToXML(ByRef nodeList As System.Xml.XmlNodeList, ByRef WaleSections As List(Of WaleSectionModule.WaleSection))
        ' The caller's list is replaced by a new one, so any sections it held before are dropped
        ' rather than merged.
        WaleSections = New List(Of WaleSectionModule.WaleSection)
        Dim j As Integer = -1
        For Each current_child As System.Xml.XmlNode In nodeList
            ' Only Wale_Section children create entries, and their document order becomes the list
            ' order.
            Select Case current_child.LocalName
                Case "db_count"
                    Dim i As Integer = current_child.InnerText
                Case "Wale_Section"
                    ' The new section already owns a fresh BM and SL from its constructor, so any
                    ' field the XML omits keeps the constructor default.
                    WaleSections.Add(New WaleSection)
                    j = WaleSections.Count - 1
                    Call ReadWaleSectionXML(current_child.ChildNodes, WaleSections.Item(j))
            End Select
        Next
    End Sub
    'Get a wale section from XML
    Public Sub ReadWaleSectionXML(ByRef nodeList As System.Xml.XmlNodeList, ByRef WaleSection As WaleSection)
        ' Child order does not matter and unknown element names are ignored; InnerText goes
        ' through VB's implicit string conversion, so text that cannot convert to the field's type
        ' raises an exception.
        For Each current_child As System.Xml.XmlNode In nodeList
            Select Case current_child.LocalName
                Case "Name" : WaleSection.Name = current_child.InnerText 'Section Name
                Case "Type" : WaleSection.Type = current_child.InnerText 'Section type
                Case "Beam" : Call SteelBeamXml.ReadSteelBeamFromXML(WaleSection.BM, current_child)
                Case "IsChannel" : WaleSection.IsChannel = current_child.InnerText 'Is steel beam section channel type
                Case "InclineWithTiebacks" : WaleSection.InclineWithTiebacks = current_child.InnerText 'Is the wale inclined with the tiebacks
                ' The slab is replaced by a fresh ConcreteSection before reading, so earlier slab
                ' data on this section is discarded; the second argument is passed through from
                ' BinaryResources.GetDouble(97) unchanged.
                Case "PlanSlab" : WaleSection.SL = New SectionModule.ConcreteSection(0) : Call WaleSection.SL.ReadConcreteSectionXML(current_child, BinaryResources.GetDouble(97)) 'Slab that forms cross sectional shape with concrete
                Case "UseMultipleBeams" : WaleSection.UseMultipleBeams = current_child.InnerText 'Use multiple beams per wale
                Case "nBeams" : WaleSection.nBeams = current_child.InnerText 'Number of repeating beams
                Case "Cclear" : WaleSection.Cclear = current_child.InnerText 'Clear gap leftover in between the adjacent simple beams
                Case "Beta" : WaleSection.Beta = current_child.InnerText 'Angle between the plan slab and the perpendicular to the active earth pressure diagram
                Case "Auto_Angle" : WaleSection.Auto_Angle = current_child.InnerText 'Auto calculate beta from the slope of the basement perimeter
                Case "Auto_Internal" : WaleSection.Auto_Internal = current_child.InnerText 'Auto calculate internal forces
                Case "IsCapBeam" : WaleSection.IsCapBeam = current_child.InnerText 'Is the wale a concrete cap beam
                Case "Fc" : WaleSection.Fc = current_child.InnerText 'Concrete grade
                Case "FyRebar" : WaleSection.FyRebar = current_child.InnerText 'Rebar steel yield stress
                Case "FySteel" : WaleSection.FySteel = current_child.InnerText 'Structural steel yield stress
                Case "ConcreteMaterial" : WaleSection.ConcMatIndex = current_child.InnerText
                Case "RebarMaterial" : WaleSection.RebarMatIndex = current_child.InnerText
                Case "SteelMaterial" : WaleSection.SteelMatIndex = current_child.InnerText
            End Select
        Next
    End Sub
    Public Sub SetDefaultWales(ByRef UsedWaleSections As List(Of WaleSectionModule.WaleSection), ByRef Section As CountryLookup.ProjectModel)
        ' Whatever sections were in the list are removed, leaving exactly one default section at
        ' index 0.
        UsedWaleSections.Clear()
        UsedWaleSections.Add(New WaleSection)
        UsedWaleSections(0).InclineWithTiebacks = False
        UsedWaleSections(0).IsChannel = False
        UsedWaleSections(0).nBeams = 1
        UsedWaleSections(0).Type = 0
        UsedWaleSections(0).Name = "IPE500"
        UsedWaleSections(0).SL = New SectionModule.ConcreteSection(0)
        'steel
        Call SlabReportHelpers.SlabResetReinforcementLayers(UsedWaleSections(0).SL, 0, 0)
        UsedWaleSections(0).SL.RStop(0).Bar.Name = "HRB555"
        UsedWaleSections(0).SL.RSbot(0).Bar.Name = "HRB555"
        UsedWaleSections(0).SL.RSbot(0).Bar.Name = "Q345"
        UsedWaleSections(0).SL.RStop(0).Bar.Name = "Q345"
        'Beam
        UsedWaleSections(0).BM.DES = "Q345"
        ' These beam and slab figures are in the units of UnitConversions.MaterialTable(1), the
        ' source table used for the conversion below.
        UsedWaleSections(0).BM.D = 48
        UsedWaleSections(0).BM.bf = 48
        UsedWaleSections(0).BM.tf = 0.83
        UsedWaleSections(0).BM.tw = 0.83
        UsedWaleSections(0).BM.Sxx = 15700
        UsedWaleSections(0).BM.Syy = 552
        UsedWaleSections(0).BM.Zxx = 15700
        UsedWaleSections(0).BM.Zyy = 552
        UsedWaleSections(0).BM.Ixx = 15700
        UsedWaleSections(0).BM.Iyy = 552
        'slab
        UsedWaleSections(0).IsChannel = False
        UsedWaleSections(0).BM.Type = 0
        UsedWaleSections(0).SL.Height = 80
        UsedWaleSections(0).SL.FlangeWidth = 80
        UsedWaleSections(0).SL.WebThickness = 80
        UsedWaleSections(0).SL.RSbot(0).CentreCoord = 5
        UsedWaleSections(0).SL.RStop(0).CentreCoord = 5
        ' Area is Height times FlangeWidth, 80 * 80 = 6400, set before any unit conversion so the
        ' converter scales it along with the other slab values.
        UsedWaleSections(0).SL.Area = UsedWaleSections(0).SL.Height * UsedWaleSections(0).SL.FlangeWidth
        ' StringToWaleSection turns a stored Beta of exactly 90 into 0 when the text is read back.
        UsedWaleSections(0).Beta = 90
        UsedWaleSections(0).Auto_Internal = True
        'in units
        If (Section.GeneralInfo.UnitSystem <> 2) Then
            Dim conv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(Section.GeneralInfo.UnitSystem - 1))
            Call ModifyUnits_WaleSection(UsedWaleSections(0), conv, True)
        End If
        'Materials
        UsedWaleSections(0).ConcMatIndex = 0
        UsedWaleSections(0).RebarMatIndex = 0
        UsedWaleSections(0).SteelMatIndex = 0
        UsedWaleSections(0).Fc = Section.Concrete(0).Fc
        UsedWaleSections(0).FyRebar = Section.RebarSteel(0).Ft(0)
        UsedWaleSections(0).FySteel = Section.Steel(0).Ft(0)
    End Sub
    Public Function WaleSectionToString(ByRef WaleSection As WaleSection, ByVal tab As String, ByRef Version As Double) As String
        ' S starts as Nothing, which VB string concatenation treats as an empty string.
        Dim S As String
        ' The argument is changed in place: an empty name, an empty beam DES or a missing SL is
        ' filled in on the caller's object, not only in the output text.
        If (WaleSection.Name = "") Then WaleSection.Name = "undefined"
        ' Line one is Name and Type. Line two holds the thirteen flags and values from Auto_Angle
        ' to UseMultipleBeams in the exact order StringToWaleSection reads them.
        S = S + WaleSection.Name + tab + CStr(WaleSection.Type) + vbNewLine
        S = S + CStr(WaleSection.Auto_Angle) + tab + CStr(WaleSection.Auto_Internal) + tab + CStr(WaleSection.Beta) + tab + CStr(WaleSection.Cclear) + tab
        S = S + CStr(WaleSection.Fc) + tab + CStr(WaleSection.FyRebar) + tab + CStr(WaleSection.FySteel) + tab
        S = S + CStr(WaleSection.InclineWithTiebacks) + tab + CStr(WaleSection.IsCapBeam) + tab + CStr(WaleSection.IsChannel) + tab
        S = S + CStr(WaleSection.nBeams) + tab + CStr(WaleSection.UseMultipleBeams) + vbNewLine
        If (WaleSection.BM.DES = "") Then WaleSection.BM.DES = "undefined"
        ' Both the beam's Name and its Section are overwritten with DES before the beam is
        ' serialized.
        WaleSection.BM.Name = WaleSection.BM.DES : WaleSection.BM.Section = WaleSection.BM.DES
        Dim ich As String
        Call SteelBeamXml.SteelBeamToString(ich, WaleSection.BM, tab, Version)
        S = S + ich
        If (WaleSection.SL Is Nothing) Then WaleSection.SL = New SectionModule.ConcreteSection(0)
        ich = ""
        ' If slab serialization throws, the reinforcement layers are rebuilt with HRB400 bars and
        ' serialization is retried once; an exception on the retry propagates to the caller.
        Try
            If (WaleSection.SL.Name = "") Then WaleSection.SL.Name = "undefined"
            Call SlabReportHelpers.SlabToString(ich, WaleSection.SL, tab, Version)
        Catch ex As Exception
            ich = ""
            Call SlabReportHelpers.SlabResetReinforcementLayers(WaleSection.SL, 0, 0)
            WaleSection.SL.RStop(0).Bar.Name = "HRB400"
            WaleSection.SL.RSbot(0).Bar.Name = "HRB400"
            Call SlabReportHelpers.SlabToString(ich, WaleSection.SL, tab, Version)
        End Try
        S = S + ich
        ' The material index line is only written for versions at or above the threshold from
        ' BinaryResources.GetDouble(842), matching the same check in StringToWaleSection.
        If (Version >= BinaryResources.GetDouble(842)) Then 'new format
            S = S + CStr(WaleSection.ConcMatIndex) + tab + CStr(WaleSection.RebarMatIndex) + tab + CStr(WaleSection.SteelMatIndex) + vbNewLine
        End If
        ' This runs after the text is built, so the change is not in the returned string but stays
        ' on the caller's slab.
        WaleSection.SL.WebThickness = WaleSection.SL.FlangeWidth
        WaleSectionToString = S
    End Function
    Public Sub StringToWaleSection(ByRef Source As String, ByRef i As Integer, ByRef BM As WaleSectionModule.WaleSection, ByRef tab As String, ByRef Version As Double, ByRef Code As ProjectInfoHelper.ProjectInfo2)
        ' i is a cursor into Source. Each field is read up to the next separator, and i then moves
        ' past the field plus the separator, so tab is assumed to be one character and vbNewLine
        ' two.
        Dim z As Integer = Source.IndexOf(tab, i)
        ' For Source "W1<tab>0<CR><LF>..." with i = 0, the tab is found at 2, the name is "W1" and
        ' i becomes 3. The next line then finds the newline at 4, reads Type "0" and sets i to 6.
        Dim t As String = Source.Substring(i, z - i) : BM.Name = t : i = i + t.Length + 1
        ' A missing separator makes IndexOf return -1, and Substring then throws, so truncated
        ' text stops parsing with an exception.
        z = Source.IndexOf(vbNewLine, i) : t = Source.Substring(i, z - i) : BM.Type = t : i = i + t.Length + 2 'Section type
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.Auto_Angle = t : i = i + t.Length + 1 'Auto calculate Angle
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.Auto_Internal = t : i = i + t.Length + 1 'Auto calculate internal forces
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.Beta = t : i = i + t.Length + 1 'Angle
        ' Exactly 90 is stored as 0, so this round trip does not return the Beta that
        ' WaleSectionToString wrote.
        If (BM.Beta = 90) Then BM.Beta = 0
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.Cclear = t : i = i + t.Length + 1 'Clear gap between braces
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.Fc = t : i = i + t.Length + 1 'Concrete grade
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.FyRebar = t : i = i + t.Length + 1 'Rebar steel yield stress
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.FySteel = t : i = i + t.Length + 1 'Structural steel yield stress
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.InclineWithTiebacks = t : i = i + t.Length + 1 'Is Beam on incline?
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.IsCapBeam = t : i = i + t.Length + 1 'Is a concrete cap beam
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.IsChannel = t : i = i + t.Length + 1 'Is the wale a channel
        z = Source.IndexOf(tab, i) : t = Source.Substring(i, z - i) : BM.nBeams = t : i = i + t.Length + 1 'Number of beams
        z = Source.IndexOf(vbNewLine, i) : t = Source.Substring(i, z - i) : BM.UseMultipleBeams = t : i = i + t.Length + 2 'Use multiple beams
        ' The beam and slab parsers each return the advanced cursor, which the next reader starts
        ' from.
        i = SteelBeamXml.StringToSteelBeam(Source, i, BM.BM, tab, Version)
        i = SlabReportHelpers.StringToSlab(Source, i, BM.SL, tab, Version, Code)
        ' Version must equal the one used when writing; otherwise the optional material index line
        ' is skipped or read from the wrong position.
        If (Version >= BinaryResources.GetDouble(842)) Then 'new format
            BM.ConcMatIndex = UnitConversions.GetTextToCharNew(Source, i, tab)
            BM.RebarMatIndex = UnitConversions.GetTextToCharNew(Source, i, tab)
            BM.SteelMatIndex = UnitConversions.GetTextToCharNew(Source, i, vbNewLine)
        End If
    End Sub
    ''' <summary>
    ''' pomnoz is forwarded unchanged to the beam and slab conversions, so all three parts of the
    ''' section are converted the same way.
    ''' </summary>
    Public Sub ModifyUnits_WaleSection(ByRef WaleSection As WaleSection, ByRef conv As UnitConversions.UnitConversion, ByVal pomnoz As Boolean)
        Call SteelBeamXml.ModifyUnits_SteelBeam(WaleSection.BM, conv, pomnoz)
        Call WaleSection.SL.ModifyUnits(conv, pomnoz)
        ' Cclear is treated as a length and scaled by conv.Dx; it is rounded to conv.j digits only
        ' when pomnoz is True.
        WaleSection.Cclear *= conv.Dx
        If (pomnoz = True) Then
            WaleSection.Cclear = Math.Round(WaleSection.Cclear, conv.j)
        End If
    End Sub
    Public Function UsedWaleSectionsInAllDesignSections(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef sec() As Integer, ByVal IsGlobalSection As Boolean, ByRef GlobalSection As CountryLookup.ProjectModel) As Boolean
        Dim ub As Integer = DS.GetUpperBound(0)
        UsedWaleSectionsInAllDesignSections = False
        ' Every design section's beam indexes are appended to sec, and the result is True if at
        ' least one design section had any beams.
        For i As Integer = 0 To DS.GetUpperBound(0)
            If (UsedWaleSections(DS(i), sec) = True) Then UsedWaleSectionsInAllDesignSections = True
        Next
        If (UsedWaleSectionsInAllDesignSections = True) Then
            ' Clean-up only runs when something was appended, so a sec passed in with duplicates
            ' and no new beams is left untouched.
            GeometryHelpers.Array_removeDuplicates(sec)
            'if for some reason there are null entries
            For i As Integer = sec.GetUpperBound(0) To 0 Step -1
                If (sec(i) < -1) Then GeometryHelpers.Array_RemoveItem(sec, i)
            Next
        End If
        ' The wale list regeneration runs whenever IsGlobalSection is True, even when no design
        ' section had beams.
        If (IsGlobalSection = True) Then
            Call (New WalerAnalysis.Waler(False, Nothing)).GenerateListOfWaleSections(GlobalSection.Walers, sec)
        End If
    End Function
    Public Function UsedWaleSections(ByRef DS As SummaryTableBuilder.DesignSection, ByRef sec() As Integer) As Boolean
        Dim lb As Integer
        ' With sec Nothing, lb starts at -1, so the first appended index lands at position 0.
        If sec Is Nothing Then lb = -1 Else lb = sec.GetUpperBound(0)
        UsedWaleSections = False
        If (DS.Beams.Count <> 0) Then
            ' sec grows by one slot per beam: starting from {4} with beam indexes 1 and 3, it
            ' becomes {4, 1, 3}.
            For j As Integer = 0 To DS.Beams.Count - 1 Step +1
                lb = lb + 1
                ReDim Preserve sec(lb)
                sec(lb) = DS.Beams(j).Index
                UsedWaleSections = True
            Next
        End If
    End Function
    Public Function WaleSectionMatchingIndex(ByRef Ws As WaleSectionModule.WaleSection, ByRef WaleSet As List(Of WaleSectionModule.WaleSection)) As Integer
        ' Returns the position of the first section in WaleSet that matches Ws field by field, so
        ' duplicates in the set resolve to the lowest index; -1 means Nothing, empty or no match.
        If (WaleSet Is Nothing) Then Return -1
        If (WaleSet.Count = 0) Then Return -1
        For j As Integer = 0 To WaleSet.Count - 1 Step +1
            If (WaleSectionMatches(Ws, WaleSet(j)) = True) Then Return j
        Next
        Return -1
    End Function
    Function WaleSectionMatches(ByRef A As WaleSection, ByRef b As WaleSection) As Boolean
        ' Double fields such as Cclear, Beta and Fc are compared exactly, so values that differ
        ' only by rounding do not match; ReturnMatchingList compares rounded dimensions instead.
        If (Not (b.Name = A.Name)) Then Return False
        If (Not (b.Type = A.Type)) Then Return False
        If Not (SteelBeamXml.SteelBeamMatches(b.BM, A.BM) = True) Then Return False
        If (Not (b.IsChannel = A.IsChannel)) Then Return False
        If (Not (b.InclineWithTiebacks = A.InclineWithTiebacks)) Then Return False
        If (Not (b.UseMultipleBeams = A.UseMultipleBeams)) Then Return False
        If (Not (b.nBeams = A.nBeams)) Then Return False
        If (Not (b.Cclear = A.Cclear)) Then Return False
        If (Not (b.Beta = A.Beta)) Then Return False
        If (Not (b.Auto_Angle = A.Auto_Angle)) Then Return False
        If (Not (b.Auto_Internal = A.Auto_Internal)) Then Return False
        If (Not (b.IsCapBeam = A.IsCapBeam)) Then Return False
        If (Not (b.Fc = A.Fc)) Then Return False
        If (Not (b.FyRebar = A.FyRebar)) Then Return False
        If (Not (b.FySteel = A.FySteel)) Then Return False
        If (Not (b.ConcMatIndex = A.ConcMatIndex)) Then Return False
        If (Not (b.RebarMatIndex = A.RebarMatIndex)) Then Return False
        If (Not (b.SteelMatIndex = A.SteelMatIndex)) Then Return False
        ' The slab comparison runs last, after all scalar and beam checks have passed.
        If (b.SL.Matches(A.SL) = False) Then Return False
        Return True
    End Function
    'member function of a wale section
    Public Function WaleSection_PlanWidth(ByRef A As WaleSectionModule.WaleSection, ByVal beta As Double, ByVal UseInputBeta As Boolean) As Double
        Dim Bf As Double, H As Double, out, BETA1 As Double
        ' Type 1 returns the slab Height straight away and ignores both beta arguments. Any other
        ' Type leaves Bf and H at zero, so the result is just the Cclear term when
        ' UseMultipleBeams is set, and 0 otherwise.
        Select Case A.Type

            Case 1
                Bf = A.SL.FlangeWidth : H = A.SL.Height : out = H
                Return out

            Case 0
                If (A.BM.Type = 3) Then
                    Bf = A.BM.bf : H = A.BM.D
                Else
                    Bf = A.BM.bf : H = A.BM.D
                End If
        End Select
        ' Side-by-side beams add their widths plus the gaps between them: bf 0.2, nBeams 3 and
        ' Cclear 0.05 give 0.6 + 0.1 = 0.7.
        If (A.UseMultipleBeams = True) Then Bf = Bf * A.nBeams + A.Cclear * (A.nBeams - 1)
        BETA1 = A.Beta : out = H
        ' The stored Beta is used unless UseInputBeta is True, in which case the beta argument
        ' replaces it.
        If (UseInputBeta = True) Then BETA1 = beta
        ' Beta is in degrees; this factor converts it to radians.
        BETA1 = BETA1 * 0.0174532925
        ' This is the width of the rotated rectangle seen in plan: beta 0 gives Bf, beta 90 gives
        ' H, and the absolute values keep the width positive for any angle.
        out = Bf * Math.Abs(Math.Cos(BETA1)) + H * Math.Abs(Math.Sin(BETA1))
        Return out
    End Function
    'get the wale bending rigidity
    Public Function WaleSection_EI(ByRef A As WaleSectionModule.WaleSection, ByRef Ch As ProjectInfoHelper.ProjectInfo2, ByRef GlobalSection As CountryLookup.ProjectModel) As Double
        Dim E As Double, IX As Double, Ww As Double
        ' Material E comes from the project's steel or concrete list at the section's index, so an
        ' index outside that list throws. Multiple steel beams multiply Ixx by nBeams.
        Select Case A.Type
            Case 0 'steel
                E = GlobalSection.Steel(A.SteelMatIndex).E
                IX = A.BM.Ixx
                If (A.UseMultipleBeams = True) Then
                    IX = IX * A.nBeams : Ww = Ww * A.nBeams
                End If
            Case 1 'concrete
                E = GlobalSection.Concrete(A.ConcMatIndex).E

                IX = A.SL.MomentOfInertiaX : Ww = A.SL.Area
        End Select
        ' Together these two scalings give E * I * Ratio * Span: with Span 2 it is (E * Ratio / 4)
        ' * (I * 8) = 2 * E * I * Ratio. The result equals WaleSection_E times WaleSection_I for
        ' the same inputs.
        E = E * Ch.Ratio / (Ch.Span ^ 2)
        IX = IX * (Ch.Span ^ 3)
        Return E * IX
    End Function
    Public Function WaleSection_EA(ByRef A As WaleSectionModule.WaleSection, ByRef Ch As ProjectInfoHelper.ProjectInfo2, ByRef GlobalSection As CountryLookup.ProjectModel) As Double
        Dim E As Double, IX As Double
        ' Steel uses the beam area A (times nBeams for multiple beams), and concrete uses the slab
        ' Area.
        Select Case A.Type
            Case 0 'steel
                E = GlobalSection.Steel(A.SteelMatIndex).E
                IX = A.BM.A
                If (A.UseMultipleBeams = True) Then
                    IX = IX * A.nBeams
                End If
            Case 1 'concrete
                E = GlobalSection.Concrete(A.ConcMatIndex).E
                IX = A.SL.Area
        End Select
        ' Axial rigidity is E * Ratio * area, with no Span scaling, unlike the bending values.
        E = E * Ch.Ratio * (IX)
        Return E
    End Function
    Public Function WaleSection_E(ByRef A As WaleSectionModule.WaleSection, ByRef Ch As ProjectInfoHelper.ProjectInfo2, ByRef GlobalSection As CountryLookup.ProjectModel) As Double
        Dim E As Double, IX As Double
        ' The result depends only on the material E, Ratio and Span, not on the section's
        ' geometry.
        Select Case A.Type
            Case 0 'steel
                E = GlobalSection.Steel(A.SteelMatIndex).E
                If (A.UseMultipleBeams = True) Then
                    IX = IX * A.nBeams
                End If
            Case 1 'concrete
                E = GlobalSection.Concrete(A.ConcMatIndex).E
                IX = A.SL.Area
        End Select
        ' Span 0 makes this Double division give Infinity, or NaN when E * Ratio is also 0.
        E = E * Ch.Ratio / (Ch.Span ^ 2)
        Return E
    End Function

    Public Function WaleSection_I(ByRef A As WaleSectionModule.WaleSection, ByRef Ch As ProjectInfoHelper.ProjectInfo2) As Double
        Dim E As Double, IX As Double
        ' Steel uses Ixx times nBeams for multiple beams, concrete uses MomentOfInertiaX, and any
        ' other Type gives 0.
        Select Case A.Type
            Case 0 'steel
                IX = A.BM.Ixx
                If (A.UseMultipleBeams = True) Then
                    IX = IX * A.nBeams
                    E = E * A.nBeams
                End If
            Case 1 'concrete
                IX = A.SL.MomentOfInertiaX
                E = A.SL.Area
        End Select
        ' The Span^3 factor pairs with WaleSection_E's division by Span^2, so their product
        ' reproduces WaleSection_EI.
        IX = IX * (Ch.Span ^ 3)
        Return IX
    End Function
    ''' <summary>
    ''' Type selects which part is used in calculations: 0 reads BM and 1 reads SL. Both parts are
    ''' always allocated, so either can be filled from XML or text regardless of Type.
    ''' </summary>
    Public Class WaleSection
        Public Name As String 'Section name
        Public Type As Integer 'Section type
        Public BM As SteelBeamXml.SteelBeamSection 'Steel beam section used for Type = 0
        Public IsChannel As Boolean 'Channel type of the steel beam section
        Public InclineWithTiebacks As Boolean
        Public SL As SectionModule.ConcreteSection 'Slab that forms cross sectional shape with beams
        Public UseMultipleBeams As Boolean
        Public nBeams As Integer 'Number of steel beam sections
        Public Cclear As Double 'Clear gap between the edges of the adjacent beam elements (in m)
        Public Beta As Double
        Public Auto_Angle As Boolean 'Auto calculate beta from the slope of the basement perimeter
        Public Auto_Internal As Boolean 'Auto calculate Internal forces
        Public IsCapBeam As Boolean
        Public Fc As Double
        Public FyRebar As Double
        Public FySteel As Double
        Public ConcMatIndex As Integer
        Public RebarMatIndex As Integer
        Public SteelMatIndex As Integer

        ''' <summary>
        ''' Allocating BM and SL here lets the readers, Clone and Copy write into them without
        ''' checking for Nothing.
        ''' </summary>
        Public Sub New()
            BM = New SteelBeamXml.SteelBeamSection
            SL = New SectionModule.ConcreteSection(0)
        End Sub
        ''' <summary>
        ''' Each element is copied through Clone, so the new list holds new WaleSection objects in
        ''' the same order; a WaleSet of Nothing throws when the loop starts.
        ''' </summary>
        Public Shared Function CloneList(ByRef WaleSet As List(Of WaleSection)) As List(Of WaleSection)
            Dim B As New List(Of WaleSection)
            For Each C In WaleSet
                B.Add(C.Clone)
            Next
            Return B
        End Function
        ''' <summary>
        ''' The tab parameter is used as the element name and num as its Number attribute; values
        ''' are written with CStr, which formats using the current culture.
        ''' </summary>
        Public Sub WriteWaleSectionToXML(ByRef XMLwriter As System.Xml.XmlWriter, ByRef tab As String, ByRef num As String)
            XMLwriter.WriteStartElement(tab)
            XMLwriter.WriteAttributeString("Number", num)
            XMLwriter.WriteElementString("Name", Name)
            XMLwriter.WriteElementString("Type", CStr(Type))
            Call SteelBeamXml.SteelBeamToXML(XMLwriter, "bm", BM, "bm")
            XMLwriter.WriteElementString("IsChannel", CStr(IsChannel))
            XMLwriter.WriteElementString("InclineWithTiebacks", CStr(InclineWithTiebacks))
            Call SL.WriteConcreteSectionToXML(XMLwriter, "SL", "SL")
            XMLwriter.WriteElementString("UseMultipleBeams", CStr(UseMultipleBeams))
            XMLwriter.WriteElementString("nBeams", CStr(nBeams))
            XMLwriter.WriteElementString("Cclear", CStr(Cclear))
            XMLwriter.WriteElementString("Beta", CStr(Beta))
            XMLwriter.WriteElementString("Auto_Angle", CStr(Auto_Angle))
            XMLwriter.WriteElementString("Auto_Internal", CStr(Auto_Internal))
            XMLwriter.WriteElementString("IsCapBeam", CStr(IsCapBeam))
            XMLwriter.WriteElementString("Fc", CStr(Fc))
            XMLwriter.WriteElementString("FyRebar", CStr(FyRebar))
            XMLwriter.WriteElementString("FySteel", CStr(FySteel))
            XMLwriter.WriteElementString("ConcreteMaterial", CStr(ConcMatIndex))
            XMLwriter.WriteElementString("RebarMaterial", CStr(RebarMatIndex))
            XMLwriter.WriteElementString("SteelMaterial", CStr(SteelMatIndex))
            XMLwriter.WriteEndElement()
        End Sub
        Public Function Clone() As WaleSection
            Clone = New WaleSection
            Clone.Name = Name
            Clone.Type = Type 'Section type
            Clone.BM = BM 'Steel beam section used for Type = 0
            Clone.IsChannel = IsChannel 'Channel type of the steel beam section
            Clone.InclineWithTiebacks = InclineWithTiebacks
            ' The source slab is copied into the SL that the new section's constructor created.
            SL.Copy(Clone.SL)
            Clone.UseMultipleBeams = UseMultipleBeams
            Clone.nBeams = nBeams 'Number of steel beam sections
            Clone.Cclear = Cclear 'Clear gap between the edges of the adjacent beam elements (in m)
            Clone.Beta = Beta
            Clone.Auto_Angle = Auto_Angle 'Auto calculate beta from the slope of the basement perimeter
            Clone.Auto_Internal = Auto_Internal 'Auto calculate Internal forces
            Clone.IsCapBeam = IsCapBeam
            Clone.Fc = Fc
            Clone.FyRebar = FyRebar
            Clone.FySteel = FySteel
            Clone.ConcMatIndex = ConcMatIndex
            Clone.RebarMatIndex = RebarMatIndex
            Clone.SteelMatIndex = SteelMatIndex
        End Function
        Public Sub Copy(ByRef W2 As WaleSection)
            ' W2 is reassigned to a new object, so the caller's variable ends up pointing at a
            ' fresh section rather than the object it passed in being updated.
            W2 = New WaleSection
            W2.Name = Name
            W2.Type = Type 'Section type
            W2.BM = BM 'Steel beam section used for Type = 0
            W2.IsChannel = IsChannel 'Channel type of the steel beam section
            W2.InclineWithTiebacks = InclineWithTiebacks
            ' When the source has no slab, one is created on the source itself before copying, so
            ' the source gains an SL as a side effect.
            If (SL Is Nothing) Then SL = New SectionModule.ConcreteSection(0)
            SL.Copy(W2.SL)
            W2.UseMultipleBeams = UseMultipleBeams
            W2.nBeams = nBeams 'Number of steel beam sections
            W2.Cclear = Cclear 'Clear gap between the edges of the adjacent beam elements (in m)
            W2.Beta = Beta
            W2.Auto_Angle = Auto_Angle 'Auto calculate beta from the slope of the basement perimeter
            W2.Auto_Internal = Auto_Internal 'Auto calculate Internal forces
            W2.IsCapBeam = IsCapBeam
            W2.Fc = Fc
            W2.FyRebar = FyRebar
            W2.FySteel = FySteel
            W2.ConcMatIndex = ConcMatIndex
            W2.RebarMatIndex = RebarMatIndex
            W2.SteelMatIndex = SteelMatIndex
        End Sub
        Public Shared Function ReturnMatchingList(ByRef WaleSet As List(Of WaleSection), ByRef Typ As Integer, ByRef BD As Double, ByRef B As Double, ByRef digs As Integer) As List(Of Integer)
            ReturnMatchingList = New List(Of Integer)
            ' Collects the indexes of all sections of type Typ whose depth and width, rounded to
            ' digs places, equal BD and B. Beams compare BM.D and bf, and slabs compare SL.Height
            ' and FlangeWidth.
            For i As Integer = 0 To WaleSet.Count - 1 Step +1
                If (WaleSet(i).Type = Typ) Then
                    Select Case WaleSet(i).Type
                        Case 0 'beam
                            ' With digs 2, a D of 0.498 and a BD of 0.5 both round to 0.5 and
                            ' count as equal. Math.Round uses banker's rounding at exact
                            ' midpoints.
                            If (Not Math.Round(WaleSet(i).BM.D, digs) = Math.Round(BD, digs)) Then GoTo NextSection
                            If (Not Math.Round(WaleSet(i).BM.bf, digs) = Math.Round(B, digs)) Then GoTo NextSection
                            ReturnMatchingList.Add(i)
                        Case 1 'slab
                            If (Not Math.Round(WaleSet(i).SL.Height, digs) = Math.Round(BD, digs)) Then GoTo NextSection
                            If (Not Math.Round(WaleSet(i).SL.FlangeWidth, digs) = Math.Round(B, digs)) Then GoTo NextSection
                            ReturnMatchingList.Add(i)
                    End Select
' Reaching this label through GoTo skips the Add, so that section is left out of the list.
NextSection:
                End If
            Next
        End Function

    End Class
    Public Structure WaleFlags
        Dim IsPrimary As Boolean
        Dim NeedsUpdate As Boolean
        Dim IsChecked As Boolean
    End Structure
End Module
