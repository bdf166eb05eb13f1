' Writes a helical anchor's section, material, plate, external pipe, configuration, concrete and
' fin data to XML, reads it back, and derives summary values from its plate layout. WriteToXML
' emits a HelicalSection element whose child names are the exact names ReadFromXML matches, so
' both must change together when a field is added. ReadFromXML first resets several fields, then
' fills fields from whichever children are present, and finally derives Fc, Ec and PerimeterUser
' when the file does not supply them. Return_MinFixedLength and Return_HelixStringSummary read
' MyPlates, Nhelix, InitialOffset and UseDifferentPlates, so they depend on the plates array
' having been filled first.
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_ConcreteSections

Partial Module MOD_Helical

    Partial Public Class Helical_Anchor


        ''' <summary>
        ''' The caller supplies an open writer; this opens a HelicalSection element tagged with ID,
        ''' and the matching WriteEndElement at the end closes it.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("HelicalSection")
            x.WriteAttributeString("ID", ID)
            ' The unit system comes from the shared project settings rather than from the anchor;
            ' on reading, it is handed back to the caller through the ByRef UnitSystem argument.
            x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
            x.WriteElementString("Name", Name)
            x.WriteElementString("MAN", MAN)
            x.WriteElementString("TEL", TEL)
            x.WriteElementString("WEB", WEB)
            x.WriteElementString("Dp", Dp)
            x.WriteElementString("Tp", Tp)
            x.WriteElementString("A", A)
            x.WriteElementString("I", I)
            x.WriteElementString("Sxx", Sxx)
            x.WriteElementString("Sxy", Sxy)
            x.WriteElementString("Zxx", Zxx)
            x.WriteElementString("r", r)
            x.WriteElementString("J", J)
            x.WriteElementString("Ty", Ty)
            x.WriteElementString("Tplastic", Tplastic)
            x.WriteElementString("UseDifferentPlates", UseDifferentPlates)
            ' Nplates stores the upper bound, not the count: three plates give 2, and
            ' ReadFromXML's ReDim MyPlates(2) recreates three slots.
            Dim nplates As Integer = MyPlates.GetUpperBound(0)
            x.WriteElementString("Nplates", nplates)
            x.WriteStartElement("Plates")
            Dim Counter As Integer
            For Counter = 0 To nplates
                ' Each plate's index is written as its ID so that the reader can put it back into
                ' the same array slot.
                MyPlates(Counter).WriteToXML(x, Counter)
            Next
            x.WriteEndElement()
            x.WriteElementString("Nhelix", Nhelix)
            x.WriteElementString("InitialOffset", InitialOffset)
            x.WriteElementString("Fy", Fy)
            x.WriteElementString("Fu", Fu)
            x.WriteElementString("E", E)
            x.WriteElementString("QuT", QuT)
            x.WriteElementString("Qshaft", Qshaft)
            x.WriteElementString("kT", kT)
            x.WriteElementString("TorqueRating", TorqueRating)
            x.WriteElementString("SectionType", SectionType)
            x.WriteElementString("PlateShape", PlateShape)
            x.WriteElementString("Fc", Fc)
            x.WriteElementString("Ec", Ec)

            x.WriteElementString("HasMechanicalConnection", HasMechanicalConnection)
            x.WriteElementString("QyMechanical", QyMechanical)
            x.WriteElementString("PerimeterUser", PerimeterUser)
            x.WriteElementString("HasExternalPipe", HasExternalPipe)
            ' These elements are named ExternalPile_ while the object is ExternalPipe; ReadFromXML
            ' matches these exact spellings.
            x.WriteElementString("ExternalPile_Dp", ExternalPipe.Dp)
            x.WriteElementString("ExternalPile_Tp", ExternalPipe.Tp)
            x.WriteElementString("ExternalPile_A", ExternalPipe.A)
            x.WriteElementString("ExternalPile_I", ExternalPipe.I)
            x.WriteElementString("ExternalPile_Sxx", ExternalPipe.Sxx)
            x.WriteElementString("ExternalPile_Zxx", ExternalPipe.Zxx)
            x.WriteElementString("ExternalPile_r", ExternalPipe.r)
            x.WriteElementString("ExternalPile_J", ExternalPipe.J)
            x.WriteStartElement("HelicalPileConfigurations")
            ' The ID attribute holds the count, but the reader ignores it and rebuilds the list
            ' from the child elements.
            x.WriteAttributeString("ID", HelicalPlateConfigs.Count)
            If HelicalPlateConfigs.Count > 0 Then
                For Counter = 0 To HelicalPlateConfigs.Count - 1
                    HelicalPlateConfigs.Item(Counter).WriteToXML(x, Counter.ToString)
                Next
            End If
            x.WriteEndElement()
            x.WriteElementString("HasExternalRC", HasExternalRC)
            ' The concrete section is written only when RC exists, so a file may lack the RC
            ' element.
            If Not RC Is Nothing Then
                RC.WriteConcreteSectionToXML(x, "RC", "RC")
            End If

            x.WriteElementString("HasFins", HasFins)
            ' Fins are written whatever HasFins holds, so the fin arrangement survives a round
            ' trip even while fins are switched off.
            MyFin.WriteToXML(x, "FinArrange", "MyFins")
            x.WriteEndElement()
        End Sub

        ''' <summary>
        ''' UnitSystem is overwritten when the file has a UnitSystem element; because the writer
        ''' puts that element first, the file's value is already set when configurations are read.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As Xml.XmlNode, ByRef UnitSystem As Integer)
            'This subroutine red the pile geometry properties from an XML noad
            'UnitSystem is expected to have a default value for the default Unit System (as defined in modMain)
            Dim T As Integer
            Dim Temp As Integer

            Dim bHasPerimeter As Boolean

            ' Resetting these fields keeps values from a previous load when a file omits the
            ' matching elements; anything not reset keeps its old value.
            SectionType = 0                 'Initializing the pile type to round
            HasMechanicalConnection = False
            HasExternalPipe = False
            HelicalPlateConfigs.Clear()
            PlateShape = 0
            RC.Type = 4

            ' Children are matched by local name, and unknown names are ignored; Nplates must come
            ' before Plates, because ReDim without Preserve discards any plates already read.
            For Each x As Xml.XmlNode In xL.ChildNodes
                Select Case (x.LocalName)
                    Case "Name"
                        Name = x.InnerText
                    Case "MAN"
                        MAN = x.InnerText
                    Case "TEL"
                        TEL = x.InnerText
                    Case "WEB"
                        WEB = x.InnerText
                    Case "UnitSystem"
                        UnitSystem = x.InnerText
                    Case "Dp"
                        Dp = x.InnerText
                    Case "Tp"
                        Tp = x.InnerText
                    Case "A"
                        A = x.InnerText
                    Case "I"
                        I = x.InnerText
                    Case "Sxx"
                        Sxx = x.InnerText
                    Case "Sxy"
                        Sxy = x.InnerText
                    Case "Zxx"
                        Zxx = x.InnerText
                    Case "r"
                        r = x.InnerText
                    Case "J"
                        J = x.InnerText
                    Case "Ty"
                        Ty = x.InnerText
                    Case "Tplastic"
                        Tplastic = x.InnerText
                    Case "UseDifferentPlates"
                        UseDifferentPlates = x.InnerText
                    Case "Nplates"
                        T = x.InnerText
                        ReDim MyPlates(T)
                    Case "Plates"
                        For Each y As Xml.XmlNode In x.ChildNodes
                            Select Case (y.LocalName)
                                Case "HelicalPlate"
                                    ' The ID attribute picks the slot; an ID above the upper bound
                                    ' set by Nplates raises an error.
                                    Temp = y.Attributes("ID").InnerText
                                    MyPlates(Temp) = New Helical_Plate
                                    MyPlates(Temp).ReadFromXML(y)
                            End Select
                        Next
                    Case "Nhelix"
                        Nhelix = x.InnerText
                    Case "InitialOffset"
                        InitialOffset = x.InnerText
                    Case "Fy"
                        Fy = x.InnerText
                    Case "Fu"
                        Fu = x.InnerText
                    Case "E"
                        E = x.InnerText
                    Case "QuT"
                        QuT = x.InnerText
                    Case "Qshaft"
                        Qshaft = x.InnerText
                    Case "kT"
                        kT = x.InnerText
                    Case "TorqueRating"
                        TorqueRating = x.InnerText
                    Case "IsSquareShaft"
                        ' A true IsSquareShaft maps to SectionType 1; a later SectionType element
                        ' overrides it, since the last matching child wins.
                        If (CBool(x.InnerText)) Then SectionType = 1
                    Case "SectionType"
                        SectionType = x.InnerText
                    Case "PlateShape"
                        PlateShape = x.InnerText

                    Case "Fc"
                        Fc = x.InnerText
                    Case "Ec"
                        Ec = x.InnerText
                    Case "HasMechanicalConnection"
                        HasMechanicalConnection = x.InnerText
                    Case "QyMechanical"
                        QyMechanical = x.InnerText
                    Case "PerimeterUser"
                        ' The flag records that the element was present, so a stored zero
                        ' perimeter is kept rather than replaced by the derived value below.
                        bHasPerimeter = True
                        PerimeterUser = x.InnerText
                    Case "HasExternalPipe"
                        HasExternalPipe = x.InnerText
                    Case "ExternalPile_Dp"
                        ExternalPipe.Dp = x.InnerText
                    Case "ExternalPile_Tp"
                        ExternalPipe.Tp = x.InnerText
                    Case "ExternalPile_A"
                        ExternalPipe.A = x.InnerText
                    Case "ExternalPile_I"
                        ExternalPipe.I = x.InnerText
                    Case "ExternalPile_Sxx"
                        ExternalPipe.Sxx = x.InnerText
                    Case "ExternalPile_Zxx"
                        ExternalPipe.Zxx = x.InnerText
                    Case "ExternalPile_r"
                        ExternalPipe.r = x.InnerText
                    Case "ExternalPile_J"
                        ExternalPipe.J = x.InnerText
                    Case "HelicalPileConfigurations"
                        ReadHelicalPileConfigurationsXML(x, UnitSystem)
                    Case "HasExternalRC"
                        HasExternalRC = x.InnerText
                    Case "RC"
                        RC.ReadConcreteSectionXML(x, 20.0#)
                    Case "HasFins"
                        HasFins = x.InnerText
                    Case "MyFins"
                        MyFin.ReadXML(x.ChildNodes)
                End Select
            Next
            ' A zero or missing Fc defaults to Fy/20, rounded to RoundF digits; for example, Fy
            ' 400 gives 20, and E 200000 gives Ec 25000 on the next line.
            If Fc = 0 Then Fc = Math.Round(Fy / 20, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
            If Ec = 0 Then Ec = Math.Round(E / 8, MOD_3D_Project.Project3D.GeneralInfo.RoundF)

            ' ----- If a perimeter value has not been entered at this point we first check the choice of round/square
            '       if different from zero, then we need to read out the dimension in the proper way
            If Not bHasPerimeter Then
                ' Any nonzero SectionType counts as square: Dp 100 gives a perimeter of 400, while
                ' round gives π·100, about 314.16.
                If SectionType Then
                    PerimeterUser = 4 * Dp
                Else
                    PerimeterUser = Math.PI * Dp
                End If
            End If
        End Sub


        ''' <summary>
        ''' The list is cleared, and each HelicalPileConfiguration child becomes a new configuration
        ''' that is built with the unit system and given it again when it reads itself.
        ''' </summary>
        Private Sub ReadHelicalPileConfigurationsXML(ByRef x As Xml.XmlNode, ByRef tempU As Integer)
            ' -------------- Reads the HelicalPileConfigurations from the XML file.

            Dim mb As HelicalPlateConfiguration
            HelicalPlateConfigs.Clear()
            For Each xL As Xml.XmlNode In x.ChildNodes
                Select Case (xL.LocalName)
                    Case "HelicalPileConfiguration"
                        mb = New HelicalPlateConfiguration(tempU)
                        mb.ReadFromXML(xL, tempU)
                        HelicalPlateConfigs.Add(mb)
                End Select
            Next
        End Sub

        Public Function Return_MinFixedLength() As Double
            'This function returns the minimum length anchor for the selected helix(s) configuration
            On Error Resume Next
            Dim minL As Double = InitialOffset
            Dim i As Integer
            If UseDifferentPlates Then
                ' Nhelix only decides whether to sum; the loop itself runs over the array's upper
                ' bound. Plate 0's spacing is skipped because InitialOffset already covers the
                ' length to the first plate: offset 300 and spacings 0, 900, 1000 give 2200.
                If Nhelix > 1 Then
                    For i = 1 To MyPlates.GetUpperBound(0)  'As we did height_02 = InitialOffset before, the first spacing should be missed
                        'in our calcs.
                        minL = minL + MyPlates(i).S
                    Next
                End If
            Else
                ' With identical plates, only plate 0's spacing is used: offset 300, Nhelix 3 and
                ' S 900 give 300 + 2·900 = 2100.
                minL = minL + (Nhelix - 1) * MyPlates(0).S
            End If
            Return minL
        End Function

        Public Function Return_HelixStringSummary() As String
            'Computes and returns a string in the format 3x400+300+250 S 600 to define the helical plate arrangement
            On Error GoTo e0
            Dim minL As Double = InitialOffset
            Dim i As Integer
            If UseDifferentPlates = False Then
                ' With identical plates, this gives count, "x", the rounded diameter and the unit,
                ' such as 3x254 followed by the unit text; the Return skips the N/A check.
                Return Nhelix & "x" & Math.Round(MyPlates(0).Dh, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & MOD_3D_Project.GeneralInfo.UnitD

            Else
                For i = 0 To MyPlates.GetUpperBound(0)  'For each plate, since each plate has a different diameter (usually)
                    ' Each plate's rounded diameter is followed by "S", so diameters 200 and 250
                    ' give "200S250S".
                    Return_HelixStringSummary = Return_HelixStringSummary & Math.Round(MyPlates(i).Dh, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & "S"
                Next
            End If
e0:
            ' This runs only on the different-plates path or after an error, replacing an empty
            ' result with "N/A".
            If Return_HelixStringSummary = "" Then Return_HelixStringSummary = "N/A"
        End Function

    End Class

End Module
