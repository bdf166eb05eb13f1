' Serialises two kinds of tunnel-joint result objects to and from XML, and turns bolt results into
' a printable table. Each class has an instance ReadXML that maps child element names onto its
' fields. A shared WriteXMLlist wraps a whole list in one container element carrying an ID
' attribute and writes each item with its zero-based position as its ID. A shared ReadXMLlist
' scans sibling nodes for one element name, builds a fresh object from each match and appends it
' to the caller's list. ErectionBoltResult also lays its list out as a label-by-anchor string
' grid.
Partial Module SegmentalJointTools
    Partial Public Class BurstResult

        '## GENERAL PROPERTIES
        'Groove properties


        '## Slope properties
        'Pressure properties

        'Groove pressure results


        'Stress Reults.


        'XML functions


        Public Sub ReadXML(ByRef a As Xml.XmlNodeList)

            'Read all nodes
            For Each xmlN As Xml.XmlNode In a

                'Get node name and values
                Dim ElementName = xmlN.LocalName
                ' Matching is on LocalName, so namespace prefixes are ignored. Unknown names are
                ' skipped, and a repeated element overwrites the earlier value. Numeric fields
                ' take InnerText through implicit string conversion, so non-numeric text throws.
                Select Case ElementName

                    Case "Describe"
                        Describe = xmlN.InnerText

                    Case "zB"
                        ' The stored tag "zB" fills LeverArm and "zBU" fills LeverArmUltimate, so
                        ' the element names differ from the field names.
                        LeverArm = xmlN.InnerText

                    Case "zBU"
                        LeverArmUltimate = xmlN.InnerText

                    Case "GroovePressure"
                        GroovePressure = xmlN.InnerText

                    Case "GrooveForce"
                        GrooveForce = xmlN.InnerText

                    Case "shearLength"
                        shearLength = xmlN.InnerText

                    Case "shearStressSLS"
                        shearStressSLS = xmlN.InnerText

                    Case "shearStressULS"
                        shearStressULS = xmlN.InnerText

                    Case "vcShearStrength"
                        vcShearStrength = xmlN.InnerText

                    Case "RAT_vc"
                        ShearRatio = xmlN.InnerText

                    Case "AsReq"
                        AsReq = xmlN.InnerText

                    ' The nested block is passed as its child nodes to MyXML's own reader rather
                    ' than parsed here.
                    Case "MyXML"
                        MyXML.ReadXML(xmlN.ChildNodes)

                End Select

            Next
        End Sub
        ''' <summary>
        ''' The caller's writer must be positioned where a new element is allowed. Start and end are
        ''' balanced here, so an empty list still yields an empty container element with its ID
        ''' attribute.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef macaronis As Xml.XmlWriter, ByRef KneadingMacaronis As List(Of BurstResult), ByRef IDNo As String, Optional ByRef GENNAME As String = "TunnelGaksetBurstingResultsList")

            'Start Element
            macaronis.WriteStartElement(GENNAME)
            macaronis.WriteAttributeString("ID", IDNo)

            'Print all savon in list
            Dim ni As Integer = -1
            For Each soap As BurstResult In KneadingMacaronis
                ' The counter starts at -1 and is incremented before use, so the items get IDs 0,
                ' 1, 2 and so on. The Integer is converted to the String ID parameter.
                ni += 1
                soap.WriteToXML(macaronis, ni, "TunnelGaksetBurstingResults")
            Next

            'cLOSR
            macaronis.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Results are appended, so entries already in the list are kept. Only nodes at this level
        ''' are examined, not deeper descendants.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef a As Xml.XmlNodeList, ByRef KneadingMacaronis As List(Of BurstResult))

            'Read all nodes
            For Each xmlN As Xml.XmlNode In a

                'Get node name and values
                Dim ElementName = xmlN.LocalName
                Select Case ElementName

                    Case "TunnelGroovePlaneStrength"
                        ' A new object per matching node keeps each list entry independent of the
                        ' others.
                        Dim CurrentSoap As New BurstResult
                        With CurrentSoap
                            .ReadXML(xmlN.ChildNodes)
                        End With
                        KneadingMacaronis.Add(CurrentSoap)

                End Select

            Next

        End Sub

    End Class
    '####################################################################################################################################################################################################################
    'TunnelTopPanelHanging Anchor
    '####################################################################################################################################################################################################################
    Public Class ErectionBoltResult
        'Geotechnical Results.
        Public BoltTension As Double
        ''' <summary>
        ''' Fields are public and default to 0 or Nothing until set by a calculation or by ReadXML.
        ''' </summary>
        Public BoltShear As Double
        Public BoltTallow As Double
        Public StressCheck As Double
        Public Number As Integer
        Public Label As String 'Name of loaded node - will be the anchor face that the Appliances (manifolds ect,.) are connected
        ''' <summary>
        ''' The grid is addressed as (row, column). Column 0 holds the row captions and each later
        ''' column holds one anchor, in list order. With an empty list the function returns Nothing
        ''' instead of an empty grid, so callers must check for it.
        ''' </summary>
        Public Shared Function GenerateResultsTable(ByRef GlobalSettings As ProjectInfoHelper.ProjectInfo2, ByRef ListOfAnchors As List(Of ErectionBoltResult)) As String(,)

            Dim NumberOfAnchors = ListOfAnchors.Count
            If NumberOfAnchors <> 0 Then
                ' The bounds are upper indices, so 3 anchors give 16 rows by 4 columns. Only rows
                ' 0, 1, 2, 3 and 15 are filled; rows 4 to 14 stay Nothing.
                Dim StringXstring As String(,) = New String(15, NumberOfAnchors + 0) {}
                Dim col As Integer = 0

                StringXstring(0, col) = "Anchor Desc."
                StringXstring(1, col) = "T (kN) - " & GlobalSettings.Material & ""
                ' Shear is placed in row 3 and the allowable tension in row 2, so the row order
                ' differs from the order of the statements.
                StringXstring(3, col) = "S (kN) - " & GlobalSettings.Material & ""
                StringXstring(2, col) = "Tallow (kN) - " & GlobalSettings.Material & ""
                StringXstring(15, col) = "Stress Chk."


                For Each B As ErectionBoltResult In ListOfAnchors
                    col += 1
                    StringXstring(0, col) = B.Label
                    ' The decimal places are Style + 1, so a Style of 1 rounds 12.3456 to 12.35.
                    ' The rounded Double is then converted implicitly to a string for the grid.
                    StringXstring(1, col) = Math.Round(B.BoltTension, GlobalSettings.Style + 1)
                    StringXstring(3, col) = Math.Round(B.BoltShear, GlobalSettings.Style + 1)
                    StringXstring(2, col) = Math.Round(B.BoltTallow, GlobalSettings.Style + 1)
                    ' The stress check always uses 2 decimals, whatever the style setting.
                    StringXstring(15, col) = Math.Round(B.StressCheck, 2)
                Next
                Return StringXstring
            Else
                Return Nothing
            End If

        End Function
        '####################################################################################################################################################################################################################
        '## Saving Results Functions
        '####################################################################################################################################################################################################################
        '## TunnelTopPanelHangingBolt
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelTopPanelHangingBoltResults")

            'Start element
            w.WriteStartElement(GENNAME)


            'ID Property
            w.WriteAttributeString("ID", ID)
            'Key Results
            w.WriteElementString("BoltTension", CStr(BoltTension))
            ' CStr formats with the current culture, so the decimal separator in the file follows
            ' the machine's settings.
            w.WriteElementString("BoltShear", CStr(BoltShear))
            w.WriteElementString("BoltTallow", CStr(BoltTallow))
            w.WriteElementString("StressCheck", CStr(StressCheck))
            ' Number is stored under the tag "zB" and Label under "Describe". ReadXML below uses
            ' the same pairing.
            w.WriteElementString("zB", CStr(Number))
            w.WriteElementString("Describe", Label)

            'end element
            w.WriteEndElement()
        End Sub
        'Read from xml
        Public Sub ReadXML(ByRef a As Xml.XmlNodeList)

            'Read all nodes
            For Each xmlN As Xml.XmlNode In a

                'Get node name and values
                Dim ElementName = xmlN.LocalName
                ' As in the other reader, unknown elements are ignored and the last duplicate
                ' wins. A text that cannot be converted to a Double or an Integer throws.
                Select Case ElementName

                    Case "BoltTension"
                        BoltTension = xmlN.InnerText

                    Case "BoltShear"
                        BoltShear = xmlN.InnerText

                    Case "BoltTallow"
                        BoltTallow = xmlN.InnerText

                    Case "StressCheck"
                        StressCheck = xmlN.InnerText

                    Case "zB"
                        Number = xmlN.InnerText

                    Case "Describe"
                        Label = xmlN.InnerText

                End Select

            Next
        End Sub
        ''' <summary>
        ''' This follows the same container pattern as the other class. The element name for each
        ''' item is fixed here and does not depend on GENNAME.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef macaronis As Xml.XmlWriter, ByRef KneadingMacaronis As List(Of ErectionBoltResult), ByRef IDNo As String, Optional ByRef GENNAME As String = "TunnelTopPanelHangingBoltResultsList")

            'Start Element
            macaronis.WriteStartElement(GENNAME)
            macaronis.WriteAttributeString("ID", IDNo)

            'Print all savon in list
            Dim ni As Integer = -1
            For Each soap As ErectionBoltResult In KneadingMacaronis
                ' The zero-based counter becomes each bolt's ID attribute.
                ni += 1
                soap.WriteToXML(macaronis, ni, "TunnelTopPanelHangingBoltResults")
            Next

            'cLOSR
            macaronis.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Only child nodes named "ManifoldResults" are turned into objects; every other sibling is
        ''' skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef a As Xml.XmlNodeList, ByRef KneadingMacaronis As List(Of ErectionBoltResult))

            'Read all nodes
            For Each xmlN As Xml.XmlNode In a

                'Get node name and values
                Dim ElementName = xmlN.LocalName
                Select Case ElementName

                    Case "ManifoldResults"
                        Dim CurrentSoap As New ErectionBoltResult
                        With CurrentSoap
                            .ReadXML(xmlN.ChildNodes)
                        End With
                        KneadingMacaronis.Add(CurrentSoap)

                End Select

            Next
        End Sub
    End Class
End Module
