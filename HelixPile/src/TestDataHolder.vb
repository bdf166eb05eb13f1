''' <summary>
''' Holds one project's geotechnical test data in a shared instance and converts it to and from XML
''' text. The static writeToXMLString sets up an indented writer over a StringBuilder and calls
''' WriteToXML, which writes one enclosing element holding an element per test list, then project
''' info, cross-section lines and triaxial settings. readXMLString parses text into a fresh
''' ProjectTests and hands the children of each matching node to ReadFromXML, which dispatches on
''' element name. Other members apply one operation across the nine test lists: unit conversion,
''' erasing, collecting boring indexes, and filtering by boring, depth range and value type.
''' </summary>
Module TestDataHolder
    ''' <summary>
    ''' Shared object created with the module, so code using TestDataHolder.Instance reaches the
    ''' same data without passing it around.
    ''' </summary>
    Public Instance As New ProjectTests
    Public Class ProjectTests
        Public ProjectInfo As New ProjectModels.GeoBaseProjectInfo()
        Public Shared IsInitialized As Boolean
        ''' <summary>
        ''' In Visual Basic, As New on a multi-name declaration gives each of these nine lists its
        ''' own new, empty instance, so none starts as Nothing.
        ''' </summary>
        Public PrimaryTests, FieldVaneTests, TertiaryTests, TriaxialTests, UU_Tests, DirectShear, SieveTests, OCRprofiles, DensityTests As New List(Of TestDataModule.TestRecord2)
        Public ExtraRecords As New List(Of SectionGeometry2.CrossSectionLine)
        Public TriaxialSettings As New List(Of GeotacImporter.TriaxialStrengthEstimateSettings) ''' triaxial strengthe stimates
        Public AdditionalSettings As New List(Of GeotacImporter.StrengthRecord)
        Public Shared DefaultIdentifier As String

        ''' <summary>
        ''' Any exception raised while building the writer or writing the data makes the function
        ''' return an empty string rather than partial XML.
        ''' </summary>
        Public Shared Function writeToXMLString(ByRef tests As ProjectTests) As String
            Dim sb As New System.Text.StringBuilder()
            Try
                Dim writerSettings As New Xml.XmlWriterSettings
                writerSettings.Indent = True
                writerSettings.IndentChars = TextDecoder.Decode("", 58528)
                writerSettings.Encoding = New System.Text.UTF8Encoding
                Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(sb, writerSettings)
                tests.WriteToXML(writer, TextDecoder.Decode("", 61447))
                ' Flush and Close push buffered output into the StringBuilder; reading sb before
                ' this could return incomplete XML.
                writer.Flush()
                writer.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return sb.ToString
        End Function
        ''' <summary>
        ''' The caller's reference is replaced with a new object before parsing. If parsing throws
        ''' partway, the caller keeps an empty or partly filled object and the function returns
        ''' False.
        ''' </summary>
        Public Shared Function readXMLString(ByRef xmlText As String, ByRef tests As ProjectTests) As Boolean
            tests = New ProjectTests
            Try
                Dim reader As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(xmlText))
                Dim doc As New Xml.XmlDocument
                doc.Load(reader)

                Dim nodes As Xml.XmlNodeList = doc.SelectNodes(TextDecoder.Decode("", 61491))
                ' Each matching node is passed to ReadFromXML, which clears the test lists and
                ' triaxial settings first. So if several nodes match, those lists end up holding
                ' only the last node's content.
                For Each node As Xml.XmlNode In nodes
                    Select Case node.LocalName
                        Case TextDecoder.Decode("", 57388)
                            Dim childNodes As Xml.XmlNodeList = node.ChildNodes
                            tests.ReadFromXML(childNodes)
                    End Select
                Next
                reader.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Rebuilds the ProjectInfo summaries from this object's test lists, together with the
        ''' project's borings, SPT records and CPT records.
        ''' </summary>
        Public Sub ResetInfo(ByRef project As CountryLookup.ProjectModel)
            ProjectInfo.GenerateSummarysFromGeoTest(Me, project.Borings, project.SptRecords, project.CptRecords, CountryLookup.GeneralInfo(), True)
        End Sub
        ''' <summary>
        ''' Only the primary, field vane, tertiary and sieve lists are scanned. Each sublist is
        ''' deduplicated only within itself, so a boring found in two lists appears twice until the
        ''' final ListRemoveDuplicates call.
        ''' </summary>
        Public Function ReturnListOfApplicableBorings() As List(Of Integer)
            Dim result As New List(Of Integer)
            result.AddRange(ReturnListOfApplicableBorings(PrimaryTests))
            result.AddRange(ReturnListOfApplicableBorings(FieldVaneTests))
            result.AddRange(ReturnListOfApplicableBorings(TertiaryTests))
            result.AddRange(ReturnListOfApplicableBorings(SieveTests))

            GeometryHelpers.ListRemoveDuplicates(result)
            Return result
        End Function
        Public Function ReturnListOfApplicableBorings(ByRef tests As List(Of TestDataModule.TestRecord2)) As List(Of Integer)
            Dim result As New List(Of Integer)

            For Each test As TestDataModule.TestRecord2 In tests
                ' Indexes of zero or below are skipped, so tests without a positive boring index
                ' add nothing to the result.
                If test.BoringIndex > 0 Then
                    result.Add(test.BoringIndex)
                End If
            Next

            GeometryHelpers.ListRemoveDuplicates(result)
            Return result
        End Function
        ''' <summary>
        ''' Clears the nine test lists and the triaxial settings, then routes each child element by
        ''' its local name to the matching reader. Children whose names match no case are ignored,
        ''' and ProjectInfo and ExtraRecords are not cleared here.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As Xml.XmlNodeList)
            EraseAllTests()
            TriaxialSettings.Clear()
            For Each node As Xml.XmlNode In xL
                Dim nodeName As String = node.LocalName
                Select Case nodeName
                    Case TextDecoder.Decode("", 60121) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, PrimaryTests)
                    Case TextDecoder.Decode("", 61260) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, FieldVaneTests)
                    Case TextDecoder.Decode("", 57846) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, TertiaryTests)
                    Case TextDecoder.Decode("", 63608) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, SieveTests)
                    Case TextDecoder.Decode("", 59205) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, OCRprofiles)
                    Case TextDecoder.Decode("", 57399) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, TriaxialTests)
                    Case TextDecoder.Decode("", 61861) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, UU_Tests)
                    Case TextDecoder.Decode("", 59846) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, DirectShear)
                    Case TextDecoder.Decode("", 59532) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ReadTestList(childNodes, DensityTests)
                    Case TextDecoder.Decode("", 58585) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : ProjectInfo.ReadFromXML(childNodes)
                    Case TextDecoder.Decode("", 58904) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : SectionGeometry2.CrossSectionLine.ReadListFromXML(childNodes, ExtraRecords)
                    Case TextDecoder.Decode("", 61363) : Dim childNodes As Xml.XmlNodeList = node.ChildNodes : GeotacImporter.TriaxialStrengthEstimateSettings.ReadFromXML(childNodes, TriaxialSettings)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Everything is written inside one element that is closed at the end. Each section is
        ''' written under its own element name, and ReadFromXML matches children by name rather than
        ''' position, so the order of sections here does not drive reading.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement(TextDecoder.Decode("", 57547))
            x.WriteStartAttribute(TextDecoder.Decode("", 60552), ID)
            WriteTestList(x, PrimaryTests, TextDecoder.Decode("", 60966))
            WriteTestList(x, FieldVaneTests, TextDecoder.Decode("", 59068))
            WriteTestList(x, TertiaryTests, TextDecoder.Decode("", 62089))
            WriteTestList(x, SieveTests, TextDecoder.Decode("", 60122))
            WriteTestList(x, OCRprofiles, TextDecoder.Decode("", 59306))
            WriteTestList(x, TriaxialTests, TextDecoder.Decode("", 60858))
            WriteTestList(x, UU_Tests, TextDecoder.Decode("", 59814))
            WriteTestList(x, DirectShear, TextDecoder.Decode("", 63697))
            WriteTestList(x, DensityTests, TextDecoder.Decode("", 57825))
            ProjectInfo.WriteToXML(x, TextDecoder.Decode("", 60310))
            SectionGeometry2.CrossSectionLine.WriteListToXML(x, ExtraRecords, TextDecoder.Decode("", 62023), TextDecoder.Decode("", 62602))
            GeotacImporter.TriaxialStrengthEstimateSettings.WriteToXML(x, TextDecoder.Decode("", 62602), TriaxialSettings)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' An empty list still produces its enclosing element with no records inside.
        ''' </summary>
        Public Sub WriteTestList(ByRef writer As Xml.XmlWriter, ByRef tests As List(Of TestDataModule.TestRecord2), ByRef listName As String)
            writer.WriteStartElement(listName)
            writer.WriteStartAttribute(TextDecoder.Decode("", 58833), listName)
            ' Starting at -1 and incrementing before each write gives the records zero-based
            ' positions: the first is written with 0, the second with 1.
            Dim index As Integer = -1
            For Each test As TestDataModule.TestRecord2 In tests
                index += 1
                test.WriteXML(writer, index)
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The target list is cleared first, so the result holds only records read from these
        ''' nodes, in document order. Child nodes with any other name are skipped.
        ''' </summary>
        Public Sub ReadTestList(ByRef nodes As Xml.XmlNodeList, ByRef tests As List(Of TestDataModule.TestRecord2))
            tests.Clear()
            For Each node As Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57499)
                        Dim test As New TestDataModule.TestRecord2
                        test.ReadFromXML(node.ChildNodes)
                        tests.Add(test)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Only the nine test lists are cleared; ProjectInfo, ExtraRecords, TriaxialSettings and
        ''' AdditionalSettings keep their contents.
        ''' </summary>
        Public Sub EraseAllTests()
            ''' use to erase all geotest data
            PrimaryTests.Clear()
            FieldVaneTests.Clear()
            TertiaryTests.Clear()
            SieveTests.Clear()
            OCRprofiles.Clear()
            TriaxialTests.Clear()
            UU_Tests.Clear()
            DirectShear.Clear()
            DensityTests.Clear()
        End Sub
        ''' <summary>
        ''' Every record in all nine lists is converted in place, and DoRound is passed unchanged to
        ''' each record's own ModifyUnits.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            ModifyUnitGeotestList(PrimaryTests, u, DoRound)
            ModifyUnitGeotestList(FieldVaneTests, u, DoRound)
            ModifyUnitGeotestList(TertiaryTests, u, DoRound)
            ModifyUnitGeotestList(SieveTests, u, DoRound)
            ModifyUnitGeotestList(OCRprofiles, u, DoRound)
            ModifyUnitGeotestList(TriaxialTests, u, DoRound)
            ModifyUnitGeotestList(UU_Tests, u, DoRound)
            ModifyUnitGeotestList(DirectShear, u, DoRound)
            ModifyUnitGeotestList(DensityTests, u, DoRound)
        End Sub
        Public Sub ModifyUnitGeotestList(ByRef tests As List(Of TestDataModule.TestRecord2), ByRef units As UnitConversions.UnitConversion, ByVal roundValues As Boolean)
            For Each test As TestDataModule.TestRecord2 In tests
                test.ModifyUnits(units, roundValues)
            Next
        End Sub

        ''' <summary>
        ''' Matches are appended list by list in this fixed order, so results are grouped by list,
        ''' with each list's records kept in stored order.
        ''' </summary>
        Public Function ReturnTestListAtBoringAndDepth(ByRef boringIndex As Integer, ByRef depthA As Double, ByRef depthB As Double, ByRef valueTypes As List(Of Integer)) As List(Of TestDataModule.TestRecord2)
            Dim result As New List(Of TestDataModule.TestRecord2)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, PrimaryTests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, FieldVaneTests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, TertiaryTests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, TriaxialTests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, UU_Tests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, DirectShear)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, SieveTests)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, OCRprofiles)
            AddMatchingTestList(depthA, depthB, result, boringIndex, valueTypes, DensityTests)
            Return result
        End Function
        Public Sub AddMatchingTestList(ByRef depthA As Double, ByRef depthB As Double, ByRef DisSelTest As List(Of TestDataModule.TestRecord2), ByRef boringIndex As Integer, ByRef valueTypes As List(Of Integer), ByRef TestList As List(Of TestDataModule.TestRecord2))
            ''' adds matching tests to DisSelTest based on test value types and matching boring index and depth range provided by depthA and depthB
            For Each test As TestDataModule.TestRecord2 In TestList
                ' The depth range is inclusive and does not depend on argument order. For example,
                ' depthA 6 and depthB 2 give a range of 2 to 6, and tests at depth 2, 4 or 6 match
                ' while one at 6.5 does not.
                If test.BoringIndex = boringIndex AndAlso (test.Position.Depth <= Math.Max(depthA, depthB) = True And test.Position.Depth >= Math.Min(depthA, depthB) = True) Then
                    ' An empty valueTypes list means no value filter, so every test at the boring
                    ' and in the depth range is added.
                    If valueTypes.Count = 0 Then
                        DisSelTest.Add(test)
                    Else
                        For Each valueType As Integer In valueTypes
                            ' A test is added when any listed value type returns a value at or
                            ' above the threshold from BinaryResources.GetDouble(8). Exit For
                            ' stops after the first such type, so a test meeting several types is
                            ' still added only once.
                            If test.GetValByType(valueType) >= BinaryResources.GetDouble(8) Then DisSelTest.Add(test) : Exit For
                        Next
                    End If
                End If
            Next
        End Sub

    End Class
End Module
