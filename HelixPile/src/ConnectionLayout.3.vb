' Reads stored steel-connection check results back from XML and turns them into two-dimensional
' string arrays for report tables. ReadXMLresults fills the scalar check properties and appends
' one deep-results entry to RES for each matching child element. PrepareWeldResultTable lays out
' one of those deep results beside this connection's own weld sizes. The shared
' PrepareSummaryTable walks a list of connections and gives each one a column, using
' ReturnStiffenerDescribe and the waler and strut tags held in the project model passed in. In
' every table the first index is the field and the second the entry, with entry 0 holding the
' headings.
Partial Module ConnectionLayout
    Partial Public Class SteelConnection

        ''' <summary>
        ''' Element names are matched against decoded keys. Elements with no match are skipped
        ''' silently, and a repeated scalar element overwrites the earlier value, so the last one
        ''' wins. InnerText is assigned as it stands, so any conversion to a property's type happens
        ''' implicitly on assignment.
        ''' </summary>
        Public Sub ReadXMLresults(ByRef node As System.Xml.XmlNodeList)
            For Each element As System.Xml.XmlNode In node
                Select Case element.LocalName
                    Case TextDecoder.Decode("", 62952)
                        StiffenersRequired = element.InnerText
                    Case TextDecoder.Decode("", 58627)
                        WeldStressMax = element.InnerText
                    Case TextDecoder.Decode("", 59662)
                        WeldStressRatioMax = element.InnerText
                    Case TextDecoder.Decode("", 59497)
                        StiffenerCheckMax = element.InnerText
                    Case TextDecoder.Decode("", 58413)
                        StiffenersOK = element.InnerText
                    Case TextDecoder.Decode("", 62194)
                        ConnectorWeldStressCheckMax = element.InnerText
                    Case TextDecoder.Decode("", 60216)
                        ConnectorAxialShearStressCheckMax = element.InnerText
                    Case TextDecoder.Decode("", 59522)
                        ConnectorAxialMemberStressCheckMax = element.InnerText
                    ' Each matching element adds a new deep-results object built from its
                    ' children. RES is never cleared here, so calling this twice on the same node
                    ' list doubles the entries.
                    Case TextDecoder.Decode("", 57922)
                        Dim newres As New SteelConnectionModule.SteelConnectionDeepResults
                        newres.ReadXML(element.ChildNodes)
                        RES.Add(newres)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Builds a table of 5 fields across 5 entries, or 7 entries when base-plate welds exist.
        ''' The second dimension is sized to 4 + colCount, which makes the last index exactly the
        ''' last i written.
        ''' </summary>
        Public Function PrepareWeldResultTable(ByRef ProgramOptions As ProjectInfoHelper.ProjectInfo2, ByRef Result As SteelConnectionModule.SteelConnectionDeepResults) As String(,)
            ' colCount is 2 because the base-plate block below adds exactly two more entries.
            Dim colCount = 0
            If BasePlateWelds.Count > 0 Then colCount = 2
            Dim report(4, 4 + colCount) As String
            ' i starts at 0, so this first entry holds the heading text for each of the five
            ' fields.
            Dim i As Integer
            report(0, i) = TextDecoder.Decode("", 59935)
            report(1, i) = TextDecoder.Decode("", 62723)
            report(2, i) = TextDecoder.Decode("", 58372)
            report(3, i) = TextDecoder.Decode("", 62367)
            report(4, i) = TextDecoder.Decode("", 59584)
            i += 1
            report(0, i) = TextDecoder.Decode("", 58867)
            report(1, i) = TextDecoder.Decode("", 58363) & ProgramOptions.Finish & TextDecoder.Decode("", 62770)
            ' Math.Round(Double, Integer) throws ArgumentOutOfRangeException unless the digit
            ' count is between 0 and 15. Alignment + 1, Style + 2 and Decimals must therefore stay
            ' inside that range. The rounded number goes into the String array through implicit
            ' conversion.
            report(2, i) = Math.Round(Me.BaseWeld, ProgramOptions.Alignment + 1)
            report(3, i) = TextDecoder.Decode("", 62031)
            report(4, i) = Math.Round(Result.RES.TweldsMin, ProgramOptions.Alignment + 1)
            i += 1
            report(0, i) = TextDecoder.Decode("", 63626)
            report(1, i) = TextDecoder.Decode("", 58363) & ProgramOptions.Solvent & TextDecoder.Decode("", 62770)
            report(2, i) = Math.Round(Result.RES.WeldsStress, ProgramOptions.Style + 2)
            report(3, i) = Math.Round(Result.RES.WeldsStressMax, ProgramOptions.Style + 2)
            ' On this entry the stress value and its maximum sit in fields 2 and 3. Field 4 gets
            ' the decoded text that the length entries put in field 3.
            report(4, i) = TextDecoder.Decode("", 62031)
            i += 1
            report(0, i) = TextDecoder.Decode("", 60742)
            report(1, i) = ProgramOptions.Pattern
            report(2, i) = Math.Round(Result.RES.Sxwelds, ProgramOptions.Decimals)
            report(3, i) = TextDecoder.Decode("", 59935)
            report(4, i) = TextDecoder.Decode("", 59935)
            i += 1
            report(0, i) = TextDecoder.Decode("", 60134)
            report(1, i) = ProgramOptions.Pattern
            report(2, i) = Math.Round(Result.RES.Sywelds, ProgramOptions.Decimals)
            report(3, i) = TextDecoder.Decode("", 59935)
            report(4, i) = TextDecoder.Decode("", 59935)
            ' This check must match the one that set colCount. Otherwise i would run past the
            ' array bound or leave two empty entries.
            If BasePlateWelds.Count > 0 Then
                i += 1
                report(0, i) = TextDecoder.Decode("", 57514)
                report(1, i) = TextDecoder.Decode("", 58363) & ProgramOptions.Finish & TextDecoder.Decode("", 62770)
                report(2, i) = Math.Round(BasePlateWeld, ProgramOptions.Alignment + 1)
                report(3, i) = TextDecoder.Decode("", 62031)
                ' This is the product of the two weld values. For example, BasePlateWeld 6 and
                ' StrutWeld 0.7 give 4.2 before rounding.
                report(4, i) = Math.Round(BasePlateWeld * StrutWeld, ProgramOptions.Alignment + 1)
                i += 1
                report(0, i) = TextDecoder.Decode("", 63459)
                report(1, i) = TextDecoder.Decode("", 59935)
                report(2, i) = Math.Round(StrutWeld, ProgramOptions.Alignment + 1)
                report(3, i) = TextDecoder.Decode("", 62031)
                report(4, i) = TextDecoder.Decode("", 62031)
            End If
            Return report
        End Function
        ''' <summary>
        ''' Builds a 16-field summary with one column per reported connection after the heading
        ''' column 0. ShowAll reports every connection. Otherwise only connections whose
        ''' SectionModulus passes the tolerance test against OptimalBasePlateLevDistance are
        ''' reported.
        ''' </summary>
        Public Shared Function PrepareSummaryTable(ByRef ProgramOptions As ProjectInfoHelper.ProjectInfo2, ByRef Results As List(Of SteelConnection), ByRef ShowAll As Boolean, ByRef OptimalBasePlateLevDistance As Double, ByRef DeepCADDEsign As CountryLookup.ProjectModel) As String(,)
            Dim i As Integer
            Dim Colcount As Integer = Results.Count

            ' The filtered count must use the same test and the same 0.05 argument as the fill
            ' loop below. If they differ, the array will be too small or will end with blank
            ' columns. With 5 results of which 2 pass, the array is report(15, 2), and the loop
            ' writes columns 1 and 2.
            If ShowAll = False Then
                Colcount = 0
                For Each r In Results
                    If GeometryHelpers.VAL_IsWithinTolerance(r.SectionModulus, OptimalBasePlateLevDistance, 0.05) = True Then Colcount += 1
                Next
            End If
            Dim report(15, Colcount) As String
            report(0, i) = TextDecoder.Decode("", 62989)
            report(1, i) = TextDecoder.Decode("", 60697)
            report(2, i) = TextDecoder.Decode("", 62770)
            report(3, i) = TextDecoder.Decode("", 62631) & ProgramOptions.Finish & TextDecoder.Decode("", 58605)
            report(4, i) = TextDecoder.Decode("", 61748) & ProgramOptions.Finish & TextDecoder.Decode("", 58605)
            report(5, i) = TextDecoder.Decode("", 62649)
            report(6, i) = TextDecoder.Decode("", 62950)
            report(7, i) = TextDecoder.Decode("", 63256)
            report(8, i) = TextDecoder.Decode("", 60524)
            report(9, i) = TextDecoder.Decode("", 63594) & ProgramOptions.Finish & TextDecoder.Decode("", 58605)
            report(10, i) = TextDecoder.Decode("", 60876)
            report(11, i) = TextDecoder.Decode("", 60140)
            report(12, i) = TextDecoder.Decode("", 57958) & ProgramOptions.Finish & TextDecoder.Decode("", 58605)
            report(13, i) = TextDecoder.Decode("", 59211)
            report(14, i) = TextDecoder.Decode("", 62595)
            report(15, i) = TextDecoder.Decode("", 62016)
            ' Both branches fill the same 16 fields in the same order, so a field added to one
            ' needs the same change in the other.
            If ShowAll = True Then
                For Each res_ In Results
                    i += 1
                    report(0, i) = res_.NAME
                    Dim walrtag As WalerAnalysis.Waler = Nothing
                    ' A waler that is not found gives Nothing, and the cell then gets the decoded
                    ' text used across this table for absent entries.
                    walrtag = WalerAnalysis.Waler.ReturnFromTag(DeepCADDEsign.Walers, res_.WALER_TAG)
                    If walrtag IsNot Nothing Then report(1, i) = walrtag.Name Else report(1, i) = TextDecoder.Decode("", 59999)
                    ' STRUT_TAG_TYPE chooses where the tag is looked up: 0 searches the strut list
                    ' and 1 the waler list. Any other value leaves field 2 unset, as Nothing.
                    Select Case res_.STRUT_TAG_TYPE
                        Case 0
                            ' If the strut lookup throws, for example when it returns Nothing and
                            ' .Name is read, the cell shows a decoded prefix followed by the raw
                            ' tag in place of the name.
                            Try
                                report(2, i) = StrutHelpers.Strut.ReturnFromTag(DeepCADDEsign.Struts, res_.STRUT_TAG).Name
                            Catch ex As Exception
                                report(2, i) = TextDecoder.Decode("", 57819) & res_.STRUT_TAG
                            End Try
                        Case 1
                            Dim SpecificStrutTag As WalerAnalysis.Waler = Nothing
                            SpecificStrutTag = WalerAnalysis.Waler.ReturnFromTag(DeepCADDEsign.Walers, res_.STRUT_TAG)
                            If SpecificStrutTag IsNot Nothing Then report(2, i) = SpecificStrutTag.Name Else report(2, i) = TextDecoder.Decode("", 59999)
                    End Select
                    report(3, i) = Math.Round(res_.BaseWeld, ProgramOptions.Alignment + 1)
                    report(4, i) = Math.Round(res_.ReturnWeldLength, ProgramOptions.Alignment)
                    report(5, i) = res_.ReturnStiffenerDescribe(ProgramOptions)
                    report(6, i) = Math.Round(res_.WeldStressRatioMax, 3)
                    report(7, i) = Math.Round(res_.StiffenerCheckMax, 3)
                    report(8, i) = res_.Label
                    ' The base-plate fields are filled only for connections that have base-plate
                    ' welds, so they line up with the extra entries in PrepareWeldResultTable.
                    If res_.BasePlateWelds.Count > 0 Then
                        report(9, i) = Math.Round(res_.BasePlateWeld, ProgramOptions.Alignment + 1)
                        report(10, i) = Math.Round(res_.StrutWeld, 3)
                    Else
                        report(9, i) = TextDecoder.Decode("", 59999)
                        report(10, i) = TextDecoder.Decode("", 59999)
                    End If
                    If res_.HasStubConnection(DeepCADDEsign) = True Then
                        report(11, i) = res_.ReturnStubConnectorDescription(ProgramOptions)
                        ' For ConnectionBeamType 3, the connector weld and its two checks are
                        ' shown as absent. The axial member check in field 15 is still reported.
                        If res_.ConnectionBeamType = 3 Then
                            report(12, i) = TextDecoder.Decode("", 59999)
                            report(13, i) = TextDecoder.Decode("", 59999)
                            report(14, i) = TextDecoder.Decode("", 59999)
                        Else
                            report(12, i) = Math.Round(res_.ConnectorWeld, ProgramOptions.Alignment + 1)
                            report(13, i) = Math.Round(res_.ConnectorWeldStressCheckMax, 3)
                            report(14, i) = Math.Round(res_.ConnectorAxialShearStressCheckMax, 3)
                        End If
                        report(15, i) = Math.Round(res_.ConnectorAxialMemberStressCheckMax, 3)
                    Else
                        report(11, i) = TextDecoder.Decode("", 59999)
                        report(12, i) = TextDecoder.Decode("", 59999)
                        report(13, i) = TextDecoder.Decode("", 59999)
                        report(14, i) = TextDecoder.Decode("", 59999)
                        report(15, i) = TextDecoder.Decode("", 59999)
                    End If
                Next
            Else
                For Each res_ In Results
                    If GeometryHelpers.VAL_IsWithinTolerance(res_.SectionModulus, OptimalBasePlateLevDistance, 0.05) = True Then
                        i += 1
                        report(0, i) = res_.NAME
                        Dim walrtag As WalerAnalysis.Waler = Nothing
                        walrtag = WalerAnalysis.Waler.ReturnFromTag(DeepCADDEsign.Walers, res_.WALER_TAG)
                        If walrtag IsNot Nothing Then report(1, i) = walrtag.Name Else report(1, i) = TextDecoder.Decode("", 59999)
                        Select Case res_.STRUT_TAG_TYPE
                            Case 0
                                ' Unlike the ShowAll branch, this lookup has no Try, so an
                                ' exception here leaves this method.
                                report(2, i) = StrutHelpers.Strut.ReturnFromTag(DeepCADDEsign.Struts, res_.STRUT_TAG).Name
                            Case 1
                                Dim SpecificStrutTag As WalerAnalysis.Waler = Nothing
                                SpecificStrutTag = WalerAnalysis.Waler.ReturnFromTag(DeepCADDEsign.Walers, res_.STRUT_TAG)
                                ' If the waler is not found, field 2 stays Nothing here, where the
                                ' ShowAll branch writes the absent text.
                                If SpecificStrutTag IsNot Nothing Then report(2, i) = SpecificStrutTag.Name
                        End Select
                        report(3, i) = Math.Round(res_.BaseWeld, ProgramOptions.Alignment + 1)
                        report(4, i) = Math.Round(res_.ReturnWeldLength, ProgramOptions.Alignment)
                        report(5, i) = res_.ReturnStiffenerDescribe(ProgramOptions)
                        report(6, i) = Math.Round(res_.WeldStressRatioMax, 3)
                        report(7, i) = Math.Round(res_.StiffenerCheckMax, 3)
                        report(8, i) = res_.Label
                        If res_.BasePlateWelds.Count > 0 Then
                            report(9, i) = Math.Round(res_.BasePlateWeld, ProgramOptions.Alignment + 1)
                            report(10, i) = Math.Round(res_.StrutWeld, 3)
                        Else
                            report(9, i) = TextDecoder.Decode("", 59999)
                            report(10, i) = TextDecoder.Decode("", 59999)
                        End If
                        If res_.HasStubConnection(DeepCADDEsign) = True Then
                            report(11, i) = res_.ReturnStubConnectorDescription(ProgramOptions)
                            report(12, i) = Math.Round(res_.ConnectorWeld, ProgramOptions.Alignment + 1)
                            report(13, i) = Math.Round(res_.ConnectorWeldStressCheckMax, 3)
                            report(14, i) = Math.Round(res_.ConnectorAxialShearStressCheckMax, 3)
                            report(15, i) = Math.Round(res_.ConnectorAxialMemberStressCheckMax, 3)
                        Else
                            report(11, i) = TextDecoder.Decode("", 59999)
                            report(12, i) = TextDecoder.Decode("", 59999)
                            report(13, i) = TextDecoder.Decode("", 59999)
                            report(14, i) = TextDecoder.Decode("", 59999)
                            report(15, i) = TextDecoder.Decode("", 59999)
                        End If

                    End If
                Next
            End If
            Return report
        End Function
        ''' <summary>
        ''' A connection with no stiffeners returns a single decoded text. Otherwise the result is
        ''' the count followed by the first stiffener's height, width and T, joined with decoded
        ''' separators and ending with ProgramOptions.Finish.
        ''' </summary>
        Public Function ReturnStiffenerDescribe(ByRef ProgramOptions As ProjectInfoHelper.ProjectInfo2) As String
            If Stiffeners.Count = 0 Then Return TextDecoder.Decode("", 62107)
            ' Only Stiffeners.Item(0) supplies dimensions, so the text assumes every stiffener
            ' matches the first. The numbers become strings through implicit conversion in the
            ' array initializer. For example, 2 stiffeners with Height 150.04 and Alignment 1 put
            ' "2" first and "150" in the height position.
            Dim report = New String() {Stiffeners.Count, TextDecoder.Decode("", 60483), Math.Round(Stiffeners.Item(0).Height, ProgramOptions.Alignment), TextDecoder.Decode("", 59488), Math.Round(Stiffeners.Item(0).Width, ProgramOptions.Alignment), TextDecoder.Decode("", 60483), Math.Round(Stiffeners.Item(0).T, ProgramOptions.Alignment), TextDecoder.Decode("", 59192), ProgramOptions.Finish}
            Return String.Concat(report)
        End Function

    End Class


End Module
