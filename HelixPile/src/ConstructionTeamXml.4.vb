Imports System.Xml

Partial Friend Module ConstructionTeamXml
    ''' <summary>
    ''' Writes one Crew as an element named elementname with a "no" attribute and one child per
    ''' field, the UN field going under the name "UNIT", then its IsActive flags through XmlStore.
    ''' Numbers and booleans go through CStr, which follows the current culture, and ReadCrewXML
    ''' parses them back with CDbl and CBool.
    ''' </summary>
    Public Sub WriteCrewToXML(ByRef writer As XmlWriter, ByRef Team As Crew, ByRef elementname As String, ByRef number As String)

        writer.WriteStartElement(elementname)
        writer.WriteAttributeString("no", number)
        writer.WriteElementString("Name", Team.Name)
        writer.WriteElementString("DES", Team.DES)
        writer.WriteElementString("GenType", CStr(Team.GenType))
        writer.WriteElementString("SubType", CStr(Team.SubType))
        writer.WriteElementString("MAT", CStr(Team.MAT))
        writer.WriteElementString("INST", CStr(Team.INST))
        writer.WriteElementString("UNIT", Team.UN)
        writer.WriteElementString("PROD", CStr(Team.PROD))
        writer.WriteElementString("HasMAT", CStr(Team.HasMAT))

        XmlStore.WriteBooleanArrayToXM(writer, "IsActive", Team.IsActive)

        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Fields are matched by child element name in any order; a field without an element keeps the
    ''' value the passed Crew already held, and unknown elements are ignored.
    ''' </summary>
    Public Sub ReadCrewXML(ByRef Root As XmlNode, ByRef Crew As Crew)
        For Each xn As XmlNode In Root.ChildNodes
            Select Case xn.LocalName
                Case "Name" : Crew.Name = xn.InnerText
                Case "DES" : Crew.DES = xn.InnerText
                Case "GenType" : Crew.GenType = CInt(xn.InnerText)
                Case "SubType" : Crew.SubType = CInt(xn.InnerText)
                Case "MAT" : Crew.MAT = CDbl(xn.InnerText)
                Case "INST" : Crew.INST = CDbl(xn.InnerText)
                Case "UNIT" : Crew.UN = xn.InnerText
                Case "PROD" : Crew.PROD = CDbl(xn.InnerText)
                Case "HasMAT" : Crew.HasMAT = CBool(xn.InnerText)
                Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(xn, Crew.IsActive)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes a GeneralCrew with its number as a "Type" attribute; the "SubCrews" block appears
    ''' only when SubCrews is not Nothing.
    ''' </summary>
    Public Sub WriteGeneralCrewToXML(ByRef writer As XmlWriter, ByRef Team As GeneralCrew, ByRef elementname As String, ByRef number As String)
        writer.WriteStartElement(elementname)
        writer.WriteAttributeString("Type", number)
        writer.WriteElementString("GenType", CStr(Team.GenType))
        ' Index, Count and IsSelected are stored as "ShiftLoop", "SLTIME" and "OverlapLoop";
        ' ReadGeneralCrewXML uses the same mapping, so both sides must change together.
        writer.WriteElementString("ShiftLoop", CStr(Team.Index))
        writer.WriteElementString("SLTIME", CStr(Team.Count))
        writer.WriteElementString("OverlapLoop", CStr(Team.IsSelected))
        XmlStore.WriteBooleanArrayToXM(writer, "IsActive", Team.IsActive)

        'Write Sub Crews
        If Team.SubCrews IsNot Nothing Then
            writer.WriteStartElement("SubCrews")

            ' The bound is written first so the reader can size its array before the entries
            ' arrive; four sub-crews give 3 here, followed by four entry elements.
            Dim UPPERBOUND As Integer = Team.SubCrews.GetUpperBound(0)
            writer.WriteElementString("UBoundSubCrews", CStr(UPPERBOUND))

            For I = 0 To Team.SubCrews.GetUpperBound(0)
                ' NameOf(Team.SubCrews) yields "SubCrews", so each entry shares its container's
                ' name, and that is the name the reader matches.
                WriteSubCrewToXML(writer, Team.SubCrews(I), NameOf(Team.SubCrews), I)
            Next
            writer.WriteEndElement()
        End If

        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Clearing first means a team without a "SubCrews" element, or with a rejected bound, comes
    ''' back with SubCrews = Nothing instead of keeping the earlier array.
    ''' </summary>
    Public Sub ReadGeneralCrewXML(ByRef Root As XmlNode, ByRef Crew As GeneralCrew)
        Crew.SubCrews = Nothing
        For Each xn As XmlNode In Root.ChildNodes
            Select Case xn.LocalName
                Case "GenType" : Crew.GenType = CInt(xn.InnerText)
                Case "ShiftLoop" : Crew.Index = CInt(xn.InnerText)
                Case "SLTIME" : Crew.Count = CInt(xn.InnerText)
                Case "OverlapLoop" : Crew.IsSelected = CBool(xn.InnerText)
                Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(xn, Crew.IsActive)
                Case "SubCrews"
                    ' j counts entries in document order, so position, not the "no" attribute,
                    ' picks the array slot.
                    Dim j As Integer = -1
                    For Each sxn As XmlNode In xn.ChildNodes
                        Select Case sxn.LocalName
                            Case "UBoundSubCrews"
                                Dim UBound As Integer = CInt(sxn.InnerText)
                                ' The bound must be 0 or more and below the container's child
                                ' count, which includes this bound element; the five children
                                ' written for four sub-crews let a bound of 3 pass. A rejected
                                ' bound leaves SubCrews Nothing, so every entry below is skipped.
                                If Not UBound >= 0 Then Continue For
                                If UBound >= xn.ChildNodes.Count Then Continue For
                                ReDim Crew.SubCrews(UBound)

                            Case NameOf(Crew.SubCrews)
                                j += 1
                                ' Entries that come before the bound element or lie past the sized
                                ' array are skipped and never grow it.
                                If Crew.SubCrews Is Nothing OrElse j > Crew.SubCrews.GetUpperBound(0) Then Continue For
                                ReadSubCrewXML(sxn, Crew.SubCrews(j))

                        End Select
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes a CrewGroup: its Resources upper bound (-1 when Resources is Nothing), then Counts as
    ''' "UseCrew", then one "Crews" element per resource, numbered by its index.
    ''' </summary>
    Public Sub WriteSubCrewToXML(ByRef writer As XmlWriter, ByRef SubCrew As CrewGroup, ByRef elementname As String, ByRef number As String)
        writer.WriteStartElement(elementname)
        writer.WriteAttributeString("no", number)

        Dim UpperBound As Integer = -1
        If Not SubCrew.Resources Is Nothing Then UpperBound = SubCrew.Resources.GetUpperBound(0)
        writer.WriteElementString("UBound", CStr(UpperBound))

        XmlStore.WriteIntegerArrayToXML(writer, "UseCrew", SubCrew.Counts)

        If UpperBound >= 0 Then
            For I = 0 To UpperBound
                WriteCrewToXML(writer, SubCrew.Resources(I), "Crews", I)
            Next
        End If
        writer.WriteEndElement()
    End Sub
    Public Sub ReadSubCrewXML(ByRef Root As XmlNode, ByRef SubCrew As CrewGroup)
        Dim J As Integer = -1
        ' Counts is cleared so a group without "UseCrew" ends with Nothing, but Resources is not
        ' cleared; with a missing or rejected "UBound" the existing Resources array, if any, is
        ' filled in place.
        SubCrew.Counts = Nothing
        For Each xn As XmlNode In Root.ChildNodes
            Select Case xn.LocalName
                Case "UBound"
                    Dim UB As Integer = CInt(xn.InnerText)
                    If Not UB >= 0 Then Continue For
                    ' This is the same range rule as in ReadGeneralCrewXML, here counted over all
                    ' of the group's children, including "UBound" and "UseCrew".
                    If UB >= Root.ChildNodes.Count Then Continue For
                    ReDim SubCrew.Resources(UB)
                Case "UseCrew" : XmlStore.ReadIntegerArrayFromXML(Root, SubCrew.Counts)
                Case "Crews"
                    J += 1
                    If SubCrew.Resources Is Nothing OrElse J > SubCrew.Resources.GetUpperBound(0) Then Continue For
                    ReadCrewXML(xn, SubCrew.Resources(J))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds the default team: shift and scheduling values from BinaryResources, three general
    ''' crews with GenType 0 to 2 whose sub-crews get entries from SetDefaultCrew, and then stage
    ''' sizing for the first wall's stages.
    ''' </summary>
    Sub SetDefaultConstructionTeam(ByRef Project As CostReports.CostInputs, ByRef ConsTeam As ConstructionTeam, ByRef Settings As ProjectInfoHelper.ProjectInfo2, ByRef StagesData As SummaryTableBuilder.DesignSection)

        'Set Char. INPUT VALUES
        With ConsTeam
            .EXC_ChargeDownTime = False
            .EXC_Toverlap = BinaryResources.GetDouble(85)
            .Use_EXC_Overlap = True
            ReDim Preserve .SHIFT_Cost_F(3)
            ReDim Preserve .SHIFT_EFF(3)
            ReDim Preserve .SHIFT_EFF_USE(3)
            ' All four slots of each shift array are set here, so each array ends with these
            ' values at indices 0 to 3 whatever it held before.
            .SHIFT_Cost_F(0) = BinaryResources.GetDouble(9) : .SHIFT_Cost_F(1) = BinaryResources.GetDouble(50) : .SHIFT_Cost_F(2) = BinaryResources.GetDouble(83) : .SHIFT_Cost_F(3) = BinaryResources.GetDouble(11)
            .SHIFT_EFF(0) = BinaryResources.GetDouble(88) : .SHIFT_EFF(1) = BinaryResources.GetDouble(198) : .SHIFT_EFF(2) = BinaryResources.GetDouble(324) : .SHIFT_EFF(3) = BinaryResources.GetDouble(89)
            .SHIFT_EFF_USE(0) = True : .SHIFT_EFF_USE(1) = True : .SHIFT_EFF_USE(2) = True : .SHIFT_EFF_USE(3) = True
            .TB_ChargeDownTime = False
            .Slabs_Tcuring = BinaryResources.GetDouble(94)
            .SLABS_UseCuring = True
            '------------Wall
            .Use_Wall_Delay_ALL = True
            .Use_Wall_CONC_Delay = True
            .Wall_Tdelay = BinaryResources.GetDouble(85)

            ' The SHIFTS_ values read the same resource as SHIFT_Cost_F(0), and OVER_REG, OVER_SAT
            ' and OVER_SUN the same resources as SHIFT_Cost_F(1) to (3); Wall_Tdelay shares
            ' EXC_Toverlap's resource.
            .SHIFTS_REG = BinaryResources.GetDouble(9)
            .SHIFTS_SAT = BinaryResources.GetDouble(9)
            .SHIFTS_SUN = BinaryResources.GetDouble(9)
            .SAT_WORK = False
            .SUN_WORK = False
            .OVER_REG = BinaryResources.GetDouble(50)
            .OVER_REG_USE = True
            .OVER_SAT = BinaryResources.GetDouble(83)
            .OVER_SAT_USE = True
            .OVER_SUN = BinaryResources.GetDouble(11)
            .OVER_SUN_USE = True

            ReDim .Crews(2)
            For I = 0 To 2

                .Crews(I).GenType = I
                If Settings.UnitSystem = 1 Then
                    .Crews(I).Index = BinaryResources.GetInt(861)
                    .Crews(I).Count = BinaryResources.GetInt(1349)
                Else
                    .Crews(I).Index = BinaryResources.GetInt(173)
                    .Crews(I).Count = BinaryResources.GetInt(1350)
                End If
                .Crews(I).IsSelected = True
            Next

            Dim TYPE As Integer = 0
            ' The sub-crew count comes from resource integer 19 less one, while the loop runs to
            ' resource integer 18; each visited sub-crew gets one resource with count 1, built
            ' with its index as the subtype.
            ReDim .Crews(TYPE).SubCrews(BinaryResources.GetInt(19) - 1)
            For I = 0 To BinaryResources.GetInt(18)
                ReDim Preserve .Crews(TYPE).SubCrews(I).Counts(0)
                ReDim Preserve .Crews(TYPE).SubCrews(I).Resources(0)
                .Crews(TYPE).SubCrews(I).Counts(0) = 1
                SetDefaultCrew(.Crews(TYPE).SubCrews(I).Resources(0), Project, TYPE, I, Settings)
            Next I

            TYPE = 1
            ReDim .Crews(TYPE).SubCrews(3)
            For I = 0 To 3
                ReDim Preserve .Crews(TYPE).SubCrews(I).Counts(0)
                ReDim Preserve .Crews(TYPE).SubCrews(I).Resources(0)
                .Crews(TYPE).SubCrews(I).Counts(0) = 1
                SetDefaultCrew(.Crews(TYPE).SubCrews(I).Resources(0), Project, TYPE, I, Settings)
            Next I
            ' Sub-crew 0 of crew 1 grows to two resources that share the same group 1, subtype 0
            ' defaults, and its Counts becomes {1, 2}.
            ReDim Preserve .Crews(TYPE).SubCrews(0).Resources(1)
            ReDim Preserve .Crews(TYPE).SubCrews(0).Counts(1)
            SetDefaultCrew(.Crews(TYPE).SubCrews(0).Resources(1), Project, 1, 0, Settings)
            .Crews(TYPE).SubCrews(0).Counts(1) = 2

            TYPE = 2
            ReDim .Crews(TYPE).SubCrews(3)
            For I = 0 To 3
                ReDim .Crews(TYPE).SubCrews(I).Counts(0)
                ReDim Preserve .Crews(TYPE).SubCrews(I).Resources(0)
                .Crews(TYPE).SubCrews(I).Counts(0) = 1
                SetDefaultCrew(.Crews(TYPE).SubCrews(I).Resources(0), Project, TYPE, I, Settings)
            Next I
            ' This runs last, once every crew exists; stages are then reset with numbers 1 to
            ' GetNumberOfStages, not starting from 0.
            Redim_ContructionTeamForStages(ConsTeam, StagesData.Walls(0).Stages)

            Dim NumberOfStages = StagesData.GetNumberOfStages()
            For I = 1 To NumberOfStages
                Reset_ConstructionTeamActive(I, ConsTeam, False)
            Next
        End With
    End Sub

End Module
