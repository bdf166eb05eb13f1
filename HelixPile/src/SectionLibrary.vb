''' <summary>
''' Describes a sheeting section and its bolt: dimensions, material strengths and section
''' properties, held in SheetSection. A section is looked up by name in a tab-separated catalog file
''' (CorrugatedSheeting.txt in the project folder, first line skipped), filled from fixed column
''' positions, and converted from the row's unit system to the caller's through ModifyUnits.
''' WriteToXML and ReadXML store and restore each field as a named child element, and Clone copies
''' every field, so a field added to the class has to be added to all three. GenerateTable lays the
''' values out as a 9 by 9 string grid of label, unit and value rows for display.
''' </summary>
Module SectionLibrary
    '*************************************************************************************************
    'Takes in user defined and custom shape dimensions as well as Material properties of the sections
    '

    Public Class SheetSection
        Public Name As String
        Public Manufacturer As String
        Public TAG As String
        ''' <summary>
        ''' Height has no catalog column of its own: GetFromDB sets it equal to SideFlangeH. GAGE is
        ''' kept as text and is only copied, stored and shown.
        ''' </summary>
        Public Width As Double, Length As Double, Height As Double, GAGE As String, tSkin As Double, SideFlangeH As Double, EndFlangeH As Double
        ''' <summary>
        ''' Each section starts with its own bolt; Clone calls MyBolt.Clone instead of sharing this
        ''' reference, and ModifyUnits converts the bolt together with the section.
        ''' </summary>
        Public MyBolt As New BoltCatalog.SteelBolt
        ''' <summary>
        ''' Scaled as lengths in ModifyUnits; GetFromDB reads BoltOpenV from catalog column 14,
        ''' BoltOpenH from 28, BoltDist from 27 and Sbolt from 73.
        ''' </summary>
        Public BoltOpenH As Double, BoltOpenV As Double, Sbolt As Double, BoltDist As Double
        ''' <summary>
        ''' Scaled by u.DensityFactor in ModifyUnits and rounded to u.n digits.
        ''' </summary>
        Public FySkin As Double, UltimateStrength As Double, ElasticModulus As Double
        ''' <summary>
        ''' Read from catalog column 2; GetTypeDescribe names the values 0 and 1 and reports every
        ''' other value as "HI-RIB DECK".
        ''' </summary>
        Public Type As Integer = 0
        Public Const TypeRolled As Integer = 1
        Public Const TypeFormed As Integer = 0
        ''' <summary>
        ''' Chooses which capacity cells GenerateTable fills: CalcNone (0) none, CalcSection (1)
        ''' SectionModulusXX and RadiusOfGyrationX, CalcFull (2) McapALL and McapULT. GetFromDB does
        ''' not set it, so sections from the catalog keep 0.
        ''' </summary>
        Public MomentCalcType As Integer = 0
        Public Const CalcNone As Integer = 0, CalcSection As Integer = 1, CalcFull As Integer = 2
        ''' <summary>
        ''' Percent of Area lying in the ribs, 100 by default; GetFromDB derives it from catalog
        ''' columns 22 and 23.
        ''' </summary>
        Public PercentEffective As Double = 100.0#
        'Calculated
        Public Area As Double, MomentOfInertiaXX As Double, SectionModulusXX As Double, RadiusOfGyrationX As Double, McapULT As Double, McapALL As Double
        ''' <summary>
        ''' Stored as "xNA" in XML, read from catalog column 8 and scaled as a length.
        ''' </summary>
        Public NeutralAxisDistance As Double

        ''' <summary>
        ''' Assigns every field of the class, the bolt through its own Clone; a field missing here
        ''' would be lost on every copy.
        ''' </summary>
        Public Function Clone() As SheetSection
            Return New SheetSection With {.Name = Name, .TAG = TAG, .Width = Width, .Height = Height, .Length = Length,
                .tSkin = tSkin, .SideFlangeH = SideFlangeH, .EndFlangeH = EndFlangeH,
                 .BoltOpenH = BoltOpenH, .BoltOpenV = BoltOpenV, .NeutralAxisDistance = NeutralAxisDistance, .MyBolt = MyBolt.Clone(),
                .Sbolt = Sbolt, .Manufacturer = Manufacturer, .BoltDist = BoltDist,
                 .FySkin = FySkin, .UltimateStrength = UltimateStrength, .Type = Type, .ElasticModulus = ElasticModulus, .MomentCalcType = MomentCalcType,
                 .PercentEffective = PercentEffective,
                  .Area = Area, .MomentOfInertiaXX = MomentOfInertiaXX, .SectionModulusXX = SectionModulusXX, .RadiusOfGyrationX = RadiusOfGyrationX, .McapULT = McapULT, .McapALL = McapALL, .GAGE = GAGE}


        End Function

        ''' <summary>
        ''' Each field goes to one child element whose name ReadXML matches, with numbers turned
        ''' into text by implicit conversion. ID goes to the idref attribute, which ReadXML does not
        ''' read, and the bolt is written under "BOLT", which ReadXML hands to MyBolt.ReadFromXML.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "CorrugatedSheeting")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("idref", ID)
            w.WriteElementString("SectionName", Name)
            w.WriteElementString("Manufacturer", Manufacturer)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("b", Width)
            w.WriteElementString("L", Length)
            w.WriteElementString("h", Height)
            w.WriteElementString("E", ElasticModulus)
            w.WriteElementString("tSkin", tSkin)
            w.WriteElementString("BoltOpenH", BoltOpenH)
            w.WriteElementString("BoltOpenV", BoltOpenV)
            w.WriteElementString("xNA", NeutralAxisDistance)
            w.WriteElementString("SIDEFLANGEH", SideFlangeH)
            w.WriteElementString("EndFlangeH", EndFlangeH)
            MyBolt.WriteToXML(w, "BOLT", "BoltType")
            w.WriteElementString("Sbolt", Sbolt)
            w.WriteElementString("BoltDist", BoltDist)
            w.WriteElementString("FySkin", FySkin)
            w.WriteElementString("Fu", UltimateStrength)
            w.WriteElementString("Type", Type)
            w.WriteElementString("MomentCalcType", MomentCalcType)
            w.WriteElementString("PercentEffective", PercentEffective)
            w.WriteElementString("A", Area)
            w.WriteElementString("Ixx", MomentOfInertiaXX)
            w.WriteElementString("Sxx", SectionModulusXX)
            w.WriteElementString("rx", RadiusOfGyrationX)
            w.WriteElementString("McapULT", McapULT)
            w.WriteElementString("McapALL", McapALL)
            w.WriteElementString("GAGE", GAGE)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches children by LocalName in any order; unknown elements are ignored and absent ones
        ''' leave their fields unchanged. Numbers come back through implicit conversion, so
        ''' non-numeric text raises an exception to the caller.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each k As Xml.XmlNode In nodes
                Select Case k.LocalName
                    Case "SectionName" : Name = k.InnerText
                    Case "TAG" : TAG = k.InnerText
                    Case "Manufacturer" : Manufacturer = k.InnerText
                    Case "b" : Width = k.InnerText
                    Case "L" : Length = k.InnerText
                    Case "h" : Height = k.InnerText
                    Case "E" : ElasticModulus = k.InnerText
                    Case "tSkin" : tSkin = k.InnerText
                    Case "BoltOpenH" : BoltOpenH = k.InnerText
                    Case "BoltOpenV" : BoltOpenV = k.InnerText
                    Case "SIDEFLANGEH" : SideFlangeH = k.InnerText
                    Case "EndFlangeH" : EndFlangeH = k.InnerText
                    Case "xNA" : NeutralAxisDistance = k.InnerText
                    Case "BOLT" : MyBolt.ReadFromXML(k)
                    Case "Sbolt" : Sbolt = k.InnerText
                    Case "BoltDist" : BoltDist = k.InnerText
                    Case "FySkin" : FySkin = k.InnerText
                    Case "Fu" : UltimateStrength = k.InnerText
                    Case "Type" : Type = k.InnerText
                    Case "MomentCalcType" : MomentCalcType = k.InnerText
                    Case "PercentEffective" : PercentEffective = k.InnerText
                    Case "A" : Area = k.InnerText
                    Case "Ixx" : MomentOfInertiaXX = k.InnerText
                    Case "Sxx" : SectionModulusXX = k.InnerText
                    Case "rx" : RadiusOfGyrationX = k.InnerText
                    Case "McapULT" : McapULT = k.InnerText
                    Case "McapALL" : McapALL = k.InnerText
                    Case "GAGE" : GAGE = k.InnerText
                End Select
            Next

        End Sub

        ''' <summary>
        ''' The project folder is joined directly to the file name, so it must already end with a
        ''' path separator.
        ''' </summary>
        Public Shared Function UpdateSectionListFromFile() As List(Of String)
            Return UpdateSectionListFromFile(UnitConversions.ProjectFolder & "CorrugatedSheeting.txt")
        End Function
        ''' <summary>
        ''' Collects the first column of each catalog line after the first, skipping lines that
        ''' contain no tab. Example: "S1&lt;tab&gt;X" adds "S1". A read error is shown in a message
        ''' box, and the names collected before it are returned.
        ''' </summary>
        Public Shared Function UpdateSectionListFromFile(ByRef p As String) As List(Of String)
            Dim s As New List(Of String)

            Try
                Using sr As New IO.StreamReader(p)
                    Dim a1 As String
                    'skip the first line
                    sr.ReadLine()
                    Do Until sr.EndOfStream
                        a1 = sr.ReadLine()
                        Dim a = a1.Split(vbTab)
                        If a.GetUpperBound(0) > 0 Then
                            s.Add(a(0))
                        End If
                    Loop
                    sr.Close()
                End Using
            Catch ex As Exception
                MsgBox(p & ": " & ex.ToString, MsgBoxStyle.OkOnly, "Error")
            End Try
            Return s
        End Function

        ''' <summary>
        ''' Passes its first argument on as the section name to find in the default catalog file.
        ''' </summary>
        Public Shared Function GetFromDB(ByRef DBfile As String, ByRef connect As Integer) As SheetSection
            Return GetFromDB(UnitConversions.ProjectFolder & "CorrugatedSheeting.txt", DBfile, connect)
        End Function

        ''' <summary>
        ''' Returns the first line after the header whose first column equals sname ignoring case,
        ''' or Nothing when no line does. Any exception, such as a matching line with fewer than 74
        ''' columns or non-numeric text in a numeric column, is caught and also yields Nothing.
        ''' </summary>
        Public Shared Function GetFromDB(ByRef p As String, ByRef sname As String, ByRef connect As Integer) As SheetSection

            Dim S As New SheetSection
            Try

                Using sr As New IO.StreamReader(p)
                    Dim line1 As String

                    sr.ReadLine()
                    Do Until sr.EndOfStream
                        line1 = sr.ReadLine

                        Dim a = line1.Split(vbTab)

                        If a IsNot Nothing AndAlso a.GetUpperBound(0) > 0 Then

                            If a(0).ToUpper() = sname.ToUpper() Then
                                S.Name = a(0)
                                S.Manufacturer = a(1)
                                S.Type = a(2)
                                ' Column 3 holds the unit system of the row; it is compared with
                                ' connect after all fields are filled.
                                Dim connect1 As Integer = a(3)
                                S.Width = a(4)
                                S.Length = a(5)
                                S.GAGE = a(6)
                                S.tSkin = a(7)
                                S.NeutralAxisDistance = a(8)
                                S.EndFlangeH = a(9)
                                S.SideFlangeH = a(21)
                                S.Height = S.SideFlangeH
                                S.Area = a(22)
                                Dim AinRibs As Double = a(23)
                                ' Example: an Area of 2.0 with 1.5 in the ribs gives 1.5 / 2.0 *
                                ' 100 = 75.
                                S.PercentEffective = Math.Round((AinRibs / S.Area) * 100.0#, 3)
                                S.MomentOfInertiaXX = a(24)
                                S.RadiusOfGyrationX = a(25)
                                S.BoltDist = a(27)
                                S.BoltOpenH = a(28)
                                S.BoltOpenV = a(14)
                                S.MyBolt.Name = a(66)
                                S.MyBolt.Diam = a(66)
                                ' Column 42 sets the bolt type: "Hex Head" gives 6, "Eye" gives 7,
                                ' and any other text leaves the bolt's existing ASTM_Type.
                                Select Case a(42)
                                    Case "Hex Head"
                                        S.MyBolt.ASTM_Type = 6
                                    Case "Eye" : S.MyBolt.ASTM_Type = 7
                                End Select
                                S.MyBolt.Fu = a(67)
                                ' Fy is derived from Fu, so Fu has to be set first; a type 7 bolt
                                ' then takes EYEBOLT_Fy instead.
                                S.MyBolt.Fy = S.MyBolt.Fu * S.MyBolt.kfytofu
                                Select Case S.MyBolt.ASTM_Type
                                    Case 7
                                        S.MyBolt.Fy = S.MyBolt.EYEBOLT_Fy
                                End Select
                                ' These are computed from the diameter assigned above, so they
                                ' have to come after it.
                                S.MyBolt.Ast = S.MyBolt.ComputeBoltAst_FromD()
                                S.MyBolt.HeadDiam = S.MyBolt.ComputeHexHeadWidthAcrossFlats_FromD()
                                S.MyBolt.HeadThick = S.MyBolt.ComputeHexHeadThickness_FromD()
                                S.FySkin = a(69)
                                S.UltimateStrength = a(70)
                                S.SectionModulusXX = a(71)
                                S.ElasticModulus = a(72)
                                S.Sbolt = a(73)

                                ' Conversion runs only when the row's unit system differs from
                                ' connect, with rounding on; ModifyUnits scales in place, so it
                                ' must run exactly once per row.
                                If connect = connect1 Then
                                    'do not convert units
                                Else
                                    Dim u1 As New UnitConversions.UnitConversion
                                    u1 = UnitConversions.DetermineUnitConvertor(connect1, connect)
                                    S.ModifyUnits(u1, True)
                                End If

                                Return S

                            End If
                        End If
                    Loop
                    sr.Close()
                End Using
            Catch ex As Exception
            End Try
            ' Reached when no line matched or an exception was caught.
            GetFromDB = Nothing
        End Function

        ''' <summary>
        ''' Fills a(column, row), 9 columns by 9 rows, in three groups of label, unit and value rows
        ''' as i runs from 0 to 8. The unit texts and rounding digits come from fields of u. Cells
        ''' that are not assigned stay Nothing, such as columns 0, 4, 5, 7 and 8 of the last row
        ''' when MomentCalcType is not 0, 1 or 2.
        ''' </summary>
        Public Function GenerateTable(ByRef u As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim a(8, 8) As String
            a(0, 0) = "Name"
            a(1, 0) = "Manufacturer"
            a(2, 0) = "Type"
            a(3, 0) = "Gage"
            a(4, 0) = "Fy Skin"
            a(5, 0) = "Fu Skin"
            a(6, 0) = "b"
            a(7, 0) = "L"
            a(8, 0) = "h"
            Dim i As Integer = 0
            i += 1
            a(0, i) = "ID"
            a(1, i) = "Manufacturer"
            a(2, i) = "Type"
            a(3, i) = "Gage"
            a(4, i) = u.Solvent
            a(5, i) = u.Solvent
            a(6, i) = u.Finish
            a(7, i) = u.Finish
            a(8, i) = u.Finish

            i += 1
            a(0, i) = Name
            a(1, i) = Manufacturer
            a(2, i) = GetTypeDescribe()
            a(3, i) = GAGE
            ' Stresses are rounded to u.Style digits and lengths to u.Alignment digits; the bolt
            ' diameter, neutral axis distance and radius of gyration get one extra digit.
            a(4, i) = Math.Round(FySkin, u.Style)
            a(5, i) = Math.Round(UltimateStrength, u.Style)
            a(6, i) = Math.Round(Width, u.Alignment)
            a(7, i) = Math.Round(Length, u.Alignment)
            a(8, i) = Math.Round(Height, u.Alignment)

            i += 1
            a(0, i) = "ID"
            a(1, i) = "Manufacturer"
            a(2, i) = "Type"
            a(3, i) = "tskin"
            a(4, i) = "hFlangeSide"
            a(5, i) = "hFlangeEnd"
            a(6, i) = "Bolt Type"
            a(7, i) = "DiamN"
            a(8, i) = "FyBolt"
            i += 1
            a(0, i) = u.Finish
            a(1, i) = u.Finish
            a(2, i) = u.Finish
            a(3, i) = "gage"
            a(4, i) = u.Finish
            a(5, i) = u.Finish
            a(6, i) = u.Finish
            a(7, i) = u.Finish
            a(8, i) = u.Solvent
            i += 1
            a(0, i) = Math.Round(tSkin, u.Alignment)
            a(1, i) = Math.Round(SideFlangeH, u.Alignment)
            a(2, i) = Math.Round(EndFlangeH, u.Alignment)
            a(3, i) = MyBolt.Name
            a(4, i) = Math.Round(MyBolt.Diam, u.Alignment + 1)
            a(5, i) = Math.Round(BoltOpenH, u.Alignment)
            a(6, i) = Math.Round(BoltOpenV, u.Alignment)
            a(7, i) = Math.Round(Sbolt, u.Alignment)
            a(8, i) = Math.Round(ElasticModulus, u.Style + 1)
            i += 1
            a(0, i) = "A(in2/ft)"
            a(1, i) = "AinRibs(%)"
            a(2, i) = "Ix/Unit(in4)"
            a(3, i) = "BoltDist"
            a(4, i) = "Sxx  (in3/unit)"
            a(5, i) = "rx  (in)"
            a(6, i) = "xNA"
            a(7, i) = "Mall"
            a(8, i) = "Mult"
            i += 1
            a(0, i) = "-"
            a(1, i) = "%"
            a(2, i) = u.Texture & "/" & u.Panel
            a(3, i) = u.Primer & "/" & u.Panel
            a(4, i) = u.Pattern & "/" & u.Panel
            a(5, i) = u.Finish
            a(6, i) = u.Finish
            a(7, i) = u.Packaging & "/" & u.Panel
            a(8, i) = u.Packaging & "/" & u.Panel
            i += 1
            a(1, i) = Math.Round(PercentEffective, 3)
            a(2, i) = Math.Round(Area, u.Precision)
            a(3, i) = Math.Round(MomentOfInertiaXX, u.Rounding)
            a(6, i) = Math.Round(NeutralAxisDistance, u.Alignment + 1)

            ' The first cell of the last row names the mode, and the capacity cells the mode does
            ' not use show "N/A".
            Select Case MomentCalcType
                Case 0
                    a(0, i) = "NO MOMENT CAPACITY"
                    a(4, i) = "N/A"
                    a(5, i) = "N/A"
                    a(7, i) = "N/A"
                    a(8, i) = "N/A"
                Case 1
                    a(0, i) = "Bending"
                    a(4, i) = Math.Round(SectionModulusXX, u.Decimals)
                    a(5, i) = Math.Round(RadiusOfGyrationX, u.Alignment + 1)
                    a(7, i) = "N/A"
                    a(8, i) = "N/A"
                Case 2
                    a(0, i) = "Strength"
                    a(4, i) = "N/A"
                    a(5, i) = "N/A"
                    a(7, i) = Math.Round(McapALL, u.Flags)
                    a(8, i) = Math.Round(McapULT, u.Flags)
            End Select

            Return a
        End Function

        ''' <summary>
        ''' 0 gives "UnDefined", 1 gives "Corrugated", and any other value, negatives included,
        ''' gives "HI-RIB DECK".
        ''' </summary>
        Public Function GetTypeDescribe() As String
            Select Case Type
                Case 0 : Return "UnDefined"
                Case 1 : Return "Corrugated"
                Case Else : Return "HI-RIB DECK"
            End Select
        End Function

        ''' <summary>
        ''' Scales in place: lengths by u.D, stresses by u.DensityFactor, and per-width properties
        ''' by their own factor divided by u.L. Example: with u.CrossSectionArea = 6 and u.L = 3, an
        ''' Area of 2 becomes 2 * 6 / 3 = 4. Each call scales again, so it must be called once per
        ''' change of units.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Width *= u.D
            Height *= u.D
            Length *= u.D
            tSkin *= u.D
            SideFlangeH *= u.D
            EndFlangeH *= u.D
            BoltOpenH *= u.D
            BoltOpenV *= u.D
            NeutralAxisDistance *= u.D
            MyBolt.ModifyUnits(u, DoRound)
            Sbolt *= u.D
            BoltDist *= u.D

            FySkin *= u.DensityFactor
            UltimateStrength *= u.DensityFactor
            ElasticModulus *= u.DensityFactor

            Area *= u.CrossSectionArea / u.L
            MomentOfInertiaXX *= u.SecondMoment / u.L
            SectionModulusXX *= u.EnergyFactor / u.L
            RadiusOfGyrationX *= u.D

            McapULT *= u.Moment / u.L
            McapALL *= u.Moment / u.L


            ' Lengths round to u.i + 1 digits, stresses to u.n, Area to u.m + 1, MomentOfInertiaXX
            ' to u.r + 1, SectionModulusXX to u.Code11 + 1, and the two moment capacities to u.q +
            ' 1.
            If DoRound Then

                Width = Math.Round(Width, u.i + 1)
                Height = Math.Round(Height, u.i + 1)
                Length = Math.Round(Length, u.i + 1)
                tSkin = Math.Round(tSkin, u.i + 1)
                SideFlangeH = Math.Round(SideFlangeH, u.i + 1)
                EndFlangeH = Math.Round(EndFlangeH, u.i + 1)
                BoltOpenH = Math.Round(BoltOpenH, u.i + 1)
                BoltOpenV = Math.Round(BoltOpenV, u.i + 1)
                NeutralAxisDistance = Math.Round(NeutralAxisDistance, u.i + 1)
                Sbolt = Math.Round(Sbolt, u.i + 1)
                BoltDist = Math.Round(BoltDist, u.i + 1)

                FySkin = Math.Round(FySkin, u.n)
                UltimateStrength = Math.Round(UltimateStrength, u.n)
                ElasticModulus = Math.Round(ElasticModulus, u.n)

                Area = Math.Round(Area, u.m + 1)
                MomentOfInertiaXX = Math.Round(MomentOfInertiaXX, u.r + 1)
                SectionModulusXX = Math.Round(SectionModulusXX, u.Code11 + 1)
                RadiusOfGyrationX = Math.Round(RadiusOfGyrationX, u.i + 1)

                McapULT = Math.Round(McapULT, u.q + 1)
                McapALL = Math.Round(McapALL, u.q + 1)

            End If

        End Sub

    End Class
End Module
