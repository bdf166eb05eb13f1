Module StrandLibrary
    ''' <summary>
    ''' Strand holds one post-tensioning strand as a Rebar record plus extra standard codes it may
    ''' also be listed under; the methods below fill lists of such strands and look them up by
    ''' display name.
    ''' </summary>
    Public Class Strand 'Post-Tensioning Strand
        Public Rebar As SlabDesign.Rebar
        ''' <summary>
        ''' Extra standard codes, besides Rebar.Standard, under which PopulateComboBox lists this
        ''' strand; when empty, only Rebar.Standard is matched.
        ''' </summary>
        Public AllowedSizes As New List(Of Integer)
        ''' <summary>
        ''' Each SetStrand method overwrites this with its areaPerLength argument, so the
        ''' initializer only holds for a Strand that was never set.
        ''' </summary>
        Public Length As Double = BinaryResources.GetDouble(1654)

        ''' <summary>
        ''' Passes this strand's Rebar to SlabDesign.ModifyUnits_Rebar with the same conversion and
        ''' rounding flag; AllowedSizes and Length are left as they are.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            SlabDesign.ModifyUnits_Rebar(Rebar, U, DoRound)
        End Sub
        ''' <summary>
        ''' Builds a ProjectInfo2 carrying only the given unit system and delegates to the info
        ''' overload, so any other info fields keep their defaults.
        ''' </summary>
        Sub SetDefaultStrands(ByRef strands As List(Of Strand), ByRef unitSystem As Integer)
            Dim info As ProjectInfoHelper.ProjectInfo2
            info.UnitSystem = unitSystem
            SetDefaultStrands(strands, info)
        End Sub
        ''' <summary>
        ''' Rebuilds the list in place: a Nothing list is replaced with a new one, existing entries
        ''' are cleared, then the US, MM and CN groups are appended in that order; because strands
        ''' is ByRef, the caller sees a newly created list.
        ''' </summary>
        Sub SetDefaultStrands(ByRef strands As List(Of Strand), ByRef info As ProjectInfoHelper.ProjectInfo2)
            If strands Is Nothing Then strands = New List(Of Strand)
            strands.Clear()
            SetDefaultUSwires(strands, info)
            SetDefaultMMwires(strands, info)
            SetDefaultCNwires(strands, info)
        End Sub
        ''' <summary>
        ''' Adds two inch-sized strands tagged with standard 1 and no AllowedSizes, so
        ''' PopulateComboBox shows them only for standard 1 or for standard 0.
        ''' </summary>
        Sub SetDefaultUSwires(ByRef strands As List(Of Strand), ByRef info As ProjectInfoHelper.ProjectInfo2) ' US Codes
            Dim b1 As New Strand
            b1.SetStrandInch(BinaryResources.GetDouble(111), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = 1
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandInch(BinaryResources.GetDouble(17), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = 1
            strands.Add(b1)
        End Sub
        ''' <summary>
        ''' Adds two millimetre strands that share a base standard code and also carry two extra
        ''' codes in AllowedSizes, so each appears under three filter values in PopulateComboBox.
        ''' </summary>
        Sub SetDefaultMMwires(ByRef strands As List(Of Strand), ByRef info As ProjectInfoHelper.ProjectInfo2) 'Strand Sizes
            Dim b1 As New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1656), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = BinaryResources.GetInt(3)
            b1.AllowedSizes.Add(BinaryResources.GetInt(2))
            b1.AllowedSizes.Add(BinaryResources.GetInt(15))
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1657), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = BinaryResources.GetInt(3)
            b1.AllowedSizes.Add(BinaryResources.GetInt(2))
            b1.AllowedSizes.Add(BinaryResources.GetInt(15))
            strands.Add(b1)
        End Sub
        ''' <summary>
        ''' Same two sizes as the three-argument overload but tagged with the caller's standard and
        ''' no AllowedSizes; SetDefaultStrands does not call this overload.
        ''' </summary>
        Sub SetDefaultMMwires(ByRef strands As List(Of Strand), ByRef info As ProjectInfoHelper.ProjectInfo2, standard As Integer) 'Strand Sizes
            Dim b1 As New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1656), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = standard
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1657), info, BinaryResources.GetDouble(1655))
            b1.Rebar.Standard = standard
            strands.Add(b1)
        End Sub
        ''' <summary>
        ''' Adds ten millimetre strands, each with its own area factor and a name prefix passed to
        ''' the four-argument SetStrandMM, all under one standard code.
        ''' </summary>
        Sub SetDefaultCNwires(ByRef strands As List(Of Strand), ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim b1 As New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1658), info, BinaryResources.GetDouble(1659), TextDecoder.Decode("", 63185))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1657), info, BinaryResources.GetDouble(1660), TextDecoder.Decode("", 63185))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1661), info, BinaryResources.GetDouble(1662), TextDecoder.Decode("", 63185))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1663), info, BinaryResources.GetDouble(1664), TextDecoder.Decode("", 63185))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1665), info, BinaryResources.GetDouble(1666), TextDecoder.Decode("", 63185))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1667), info, BinaryResources.GetDouble(1668), TextDecoder.Decode("", 62737))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1669), info, BinaryResources.GetDouble(1670), TextDecoder.Decode("", 62737))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(1671), info, BinaryResources.GetDouble(1672), TextDecoder.Decode("", 62737))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(60), info, BinaryResources.GetDouble(9), TextDecoder.Decode("", 61415))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(94), info, BinaryResources.GetDouble(9), TextDecoder.Decode("", 61415))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
            b1 = New Strand
            b1.SetStrandMM(BinaryResources.GetDouble(690), info, BinaryResources.GetDouble(9), TextDecoder.Decode("", 61415))
            b1.Rebar.Standard = BinaryResources.GetInt(16)
            strands.Add(b1)
        End Sub
        ''' <summary>
        ''' Inch input is kept as is for unit system 1; otherwise it is scaled by the ratio of the
        ''' Dx factors of MaterialTable entries 0 and info.UnitSystem-1, which assumes UnitSystem is
        ''' at least 1.
        ''' </summary>
        Sub SetStrandInch(ByRef inches As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef areaPerLength As Double) 'Inch and Area Per Unit Length
            Dim D As Double = inches
            If info.UnitSystem <> 1 Then D *= UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(info.UnitSystem - 1).Dx
            Rebar.Diameter = D
            ' Area comes from the converted diameter raised to a power, times a constant and the
            ' areaPerLength factor, so it follows the display units while the name below uses the
            ' unconverted inch value.
            Rebar.SteelArea = BinaryResources.GetDouble(231) * D ^ BinaryResources.GetDouble(11) * areaPerLength
            ' PopulateComboBox and ReturnMatch both work from this text, so changing its format
            ' stops stored names from matching.
            Rebar.Name = Math.Round(inches, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57735)
            Length = areaPerLength
        End Sub
        Sub SetStrandMM(ByRef diameter As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef areaPerLength As Double) 'MM and Area Per Unit Length
            ' The millimetre input is divided by a resource constant before any unit scaling, and
            ' the scaling then uses MaterialTable entry 1 as its source rather than entry 0 as in
            ' SetStrandInch.
            Dim D As Double = diameter / BinaryResources.GetDouble(85)
            If info.UnitSystem <> 1 Then D *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(info.UnitSystem - 1).Dx 'Always entered in MM, but may display units in whatever
            Rebar.Diameter = D
            Rebar.SteelArea = BinaryResources.GetDouble(231) * D ^ BinaryResources.GetDouble(11) * areaPerLength
            ' Name keeps the millimetre input rounded to one decimal whatever the display units;
            ' for example 12.7 stays 12.7 and 15.24 becomes 15.2.
            Rebar.Name = Math.Round(diameter, 1) & TextDecoder.Decode("", 58811)
            Length = areaPerLength
        End Sub
        ''' <summary>
        ''' Converts exactly as the three-argument version does; only the name differs, taking the
        ''' prefix in front and a different suffix.
        ''' </summary>
        Sub SetStrandMM(ByRef diameter As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef areaPerLength As Double, ByVal prefix As String) 'MM and Area Per Unit Length
            Dim D As Double = diameter / BinaryResources.GetDouble(85)
            If info.UnitSystem <> 1 Then D *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(info.UnitSystem - 1).Dx 'Always entered in MM, but may display units in whatever
            Rebar.Diameter = D
            Rebar.SteelArea = BinaryResources.GetDouble(231) * D ^ BinaryResources.GetDouble(11) * areaPerLength
            Rebar.Name = prefix & Math.Round(diameter, 1) & TextDecoder.Decode("", 59841)
            Length = areaPerLength
        End Sub
        ''' <summary>
        ''' Clears and refills the combo box with strand names, optionally after a blank first
        ''' entry; standard 0 lists every strand, and any other value lists only strands whose
        ''' Rebar.Standard or any AllowedSizes entry equals it.
        ''' </summary>
        Sub PopulateComboBox(ByRef strands As List(Of Strand), ByRef comboBox As ComboBox, ByRef standard As Integer, ByRef addBlank As Boolean)
            Dim DoIt As Boolean
            comboBox.Items.Clear()
            If addBlank Then comboBox.Items.Add(TextDecoder.Decode("", 58038))
            If standard = 0 Then
                For i = 0 To strands.Count - 1
                    comboBox.Items.Add(strands(i).Rebar.Name)
                Next
            Else
                For i = 0 To strands.Count - 1
                    DoIt = False
                    If strands(i).Rebar.Standard = standard Then DoIt = True
                    ' The count check only skips the loop, so an empty AllowedSizes leaves DoIt as
                    ' set by the Rebar.Standard test.
                    If strands(i).AllowedSizes.Count > 0 Then
                        For j = 0 To strands(i).AllowedSizes.Count - 1
                            If strands(i).AllowedSizes(j) = standard Then DoIt = True
                        Next
                    End If
                    If DoIt Then comboBox.Items.Add(strands(i).Rebar.Name)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Linear search by exact string equality, returning the first match, so duplicate names
        ''' resolve to the earliest strand in list order; when nothing matches, it returns a fresh
        ''' Strand whose Rebar was never filled by a SetStrand method, not Nothing.
        ''' </summary>
        Function ReturnMatch(ByRef strands As List(Of Strand), ByRef name As String) As Strand
            Dim q As New Strand
            For i = 0 To strands.Count - 1
                If strands(i).Rebar.Name = name Then Return strands(i)
            Next
            Return q
        End Function
    End Class
End Module
