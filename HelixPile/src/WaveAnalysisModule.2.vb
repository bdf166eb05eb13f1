' Converts wave-analysis settings to and from XML text. WriteXMLstring builds a tab-indented
' document under a DeepWave root that carries a version attribute, and hands the settings body to
' WriteToXml. readXMLString parses a string and locates candidate nodes with XPath. For each
' matching node, it passes the children of a nested main element to ReadXML. ReadXML copies each
' recognised element's text into the matching member by local name.
Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings


        Public Const AlphaCalculator As Integer = 4

        ''' <summary>
        ''' Walks the given nodes in document order. Each known element name assigns its InnerText
        ''' straight to one member, so any conversion is implicit and text that cannot convert
        ''' throws out of this method. Unknown names are ignored, and a repeated name leaves the
        ''' last value.
        ''' </summary>
        Public Sub ReadXML(ByRef MyCollection As Xml.XmlNodeList)
            For Each nodex As Xml.XmlNode In MyCollection
                Select Case nodex.LocalName
                    Case "DesignMethod"
                        DesignMethod = nodex.InnerText
                    Case "DesignMethod_Seaward"
                        DesignMethod_Seaward = nodex.InnerText
                    Case "LowWaveBaseAssumeUplift"
                        LowWaveBaseAssumeUplift = nodex.InnerText
                    Case "LowWaveBaseUplift_UseLandwardValue"
                        LowWaveBaseUplift_UseLandwardValue = nodex.InnerText
                    Case "BETA"
                        BETA = nodex.InnerText
                    Case "Hdesign"
                        Hdesign = nodex.InnerText
                    Case "Hdesign_Option"
                        Hdesign_Option = nodex.InnerText
                    Case "Hs"
                        Hs = nodex.InnerText
                    Case "Hsi"
                        Hsi = nodex.InnerText
                    ' Some element names differ from their members: H, ho, k, Tp, T1_3, L and aw
                    ' fill WaveHeight, DeepWaterHeight, SelectedMode, PeakPeriod,
                    ' SignificantPeriod, WaveLength and AlphaMode.
                    Case "H"
                        WaveHeight = nodex.InnerText
                    Case "ho"
                        DeepWaterHeight = nodex.InnerText
                    Case "H1_3"
                        H1_3 = nodex.InnerText
                    Case "H1_10"
                        H1_10 = nodex.InnerText
                    Case "k"
                        SelectedMode = nodex.InnerText
                    Case "Duration"
                        Duration = nodex.InnerText
                    Case "Hmo"
                        Hmo = nodex.InnerText
                    Case "Tp"
                        PeakPeriod = nodex.InnerText
                    Case "T1_3"
                        SignificantPeriod = nodex.InnerText
                    Case "Tavg"
                        Tavg = nodex.InnerText
                    Case "Tloc"
                        Tloc = nodex.InnerText
                    Case "L"
                        WaveLength = nodex.InnerText
                    Case "WaveLengthMethod"
                        WaveLengthMethod = nodex.InnerText
                    Case "Side"
                        Side = nodex.InnerText
                    Case "WaveType"
                        WaveType = nodex.InnerText
                    Case "WaveTypeLeft"
                        WaveTypeLeft = nodex.InnerText
                    Case "WaveTypeRight"
                        WaveTypeRight = nodex.InnerText
                    Case "Goda_l1"
                        Goda_l1 = nodex.InnerText
                    Case "Goda_l2"
                        Goda_l2 = nodex.InnerText
                    Case "Goda_l3"
                        Goda_l3 = nodex.InnerText
                    Case "BrokenTopOption"
                        BrokenTopOption = nodex.InnerText
                    Case "RubbleMoundReductions"
                        RubbleMoundReductions = nodex.InnerText
                    Case "UseLowWaveAdjustment"
                        UseLowWaveAdjustment = nodex.InnerText
                    Case "lowWaveAdjust"
                        lowWaveAdjust = nodex.InnerText
                    Case "Cr"
                        Cr = nodex.InnerText
                    Case "EuroTopEquation"
                        EuroTopEquation = nodex.InnerText
                    Case "aw"
                        AlphaMode = nodex.InnerText
                    Case "Cp"
                        Cp = nodex.InnerText
                    Case "ASCE7_RISK_CATEGORY"
                        ASCE7_RISK_CATEGORY = nodex.InnerText
                    Case "isASCEbreakingWave"
                        isASCEbreakingWave = nodex.InnerText
                    Case "FootingIncludeUplift"
                        FootingIncludeUplift = nodex.InnerText
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Returns the serialised settings, or an empty string if anything in writing throws, so
        ''' callers must treat "" as failure rather than as empty settings.
        ''' </summary>
        Public Function WriteXMLstring() As String
            Dim sb As New System.Text.StringBuilder
            Try
                Dim settings As New Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = ("	")
                settings.Encoding = New System.Text.UTF8Encoding
                Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(sb, settings)
                ' The version attribute records UnitConversions.MyVersion alongside the settings.
                writer.WriteStartElement("DeepWave")
                writer.WriteAttributeString("version", UnitConversions.MyVersion)

                Dim subname As String = "WaveAnalysisSettings"
                ' WriteToXml receives the open writer and the name WaveAnalysisSettings, and it
                ' writes the settings content inside the DeepWave root.
                WriteToXml(writer, subname)

                writer.WriteEndElement()

                ' Flushing and closing pushes buffered output into sb. Without this, sb.ToString
                ' could return a truncated document.
                writer.Flush()
                writer.Close()

            Catch ex As Exception
                Return ""
            End Try

            Return sb.ToString
        End Function
        ''' <summary>
        ''' Parses XML_As_String and loads settings through ReadXML.
        ''' </summary>
        Public Function readXMLString(ByRef XML_As_String As String) As Boolean
            Try
                Dim reader As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(XML_As_String))

                Dim doc As New Xml.XmlDocument
                doc.Load(reader)

                ' The path is absolute, so it only matches WaveAnalysisSettings elements directly
                ' under a DeepWave root. It yields an empty list for any other layout, and then
                ' nothing is read.
                Dim Modules As Xml.XmlNodeList = doc.SelectNodes("/DeepWave/WaveAnalysisSettings")
                For Each noder As Xml.XmlNode In Modules
                    Select Case noder.LocalName
                        ' Values are read only from a selected node whose local name is
                        ' WaveAnalysisInput, and only from its child elements named main.
                        Case "WaveAnalysisInput"
                            For Each nodex As Xml.XmlNode In noder.ChildNodes
                                Select Case nodex.LocalName
                                    Case "main"
                                        Dim nodes As Xml.XmlNodeList = nodex.ChildNodes
                                        ReadXML(nodes)
                                End Select
                            Next
                    End Select
                Next
                reader.Close()

            Catch ex As Exception
                ' Malformed XML and conversion errors raised inside ReadXML both surface here as
                ' False. Members assigned before the error keep their new values.
                Return False
            End Try
            ' True only means nothing threw. It is also returned when no element matched and no
            ' setting changed.
            Return True
        End Function
    End Class
End Module
