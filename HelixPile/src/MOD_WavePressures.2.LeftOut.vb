' Reads and writes the wave analysis settings as XML and computes the low-wave height ho and the
' crest height hp used in wave pressure calculations. readXMLString parses a document rooted at
' WaveAnalysisOptions and passes the children of each WaveAnalysisSettings element to ReadXML,
' which copies matching elements into fields. WriteXMLstring wraps the output of WriteToXml in a
' WaveAnalysisOptions root carrying a Version attribute. Return_ho picks a formula by method index
' and can log each step to a FractionBuilder. Its result is then passed as ho to Return_hp, which
' adds the incident wave height once or twice depending on the same method index.
Imports System.Text
Imports System.Xml

Partial Module MOD_WavePressures
    Partial Public Class WaveAnalysisSettings
        ''' <summary>
        ''' Matches each node by LocalName, so a namespace prefix does not affect matching, and
        ''' unknown element names are skipped. Fields with no matching element keep their current
        ''' values, and a repeated element overwrites the earlier one. CInt, CDbl and CBool throw on
        ''' text they cannot convert, and CDbl follows the current culture's decimal separator. Any
        ''' fields assigned before such a failure stay changed, and the exception passes to the
        ''' caller.
        ''' </summary>
        Public Sub ReadXML(ByRef x As XmlNodeList)
            Dim nodeName As String
            For Each n As XmlNode In x
                nodeName = n.LocalName
                Select Case nodeName
                    Case "DesignMethod"
                        Me.DesignMethod = CInt(n.InnerText)
                    Case "DesignMethod_Seaward"
                        Me.DesignMethod_Seaward = CInt(n.InnerText)
                    Case "LowWaveBaseAssumeUplift"
                        Me.LowWaveBaseAssumeUplift = CBool(n.InnerText)
                    Case "LowWaveBaseUplift_UseLandwardValue"
                        Me.LowWaveBaseUplift_UseLandwardValue = CBool(n.InnerText)
                    Case "BETA"
                        Me.BETA = CDbl(n.InnerText)
                    Case "Hdesign"
                        Me.Hdesign = CDbl(n.InnerText)
                    Case "Hdesign_Option"
                        Me.Hdesign_Option = CInt(n.InnerText)
                    Case "Hs"
                        Me.Hs = CDbl(n.InnerText)
                    Case "Hsi"
                        Me.Hsi = CDbl(n.InnerText)
                    Case "H"
                        Me.H = CDbl(n.InnerText)
                    Case "ho"
                        Me.ho = CDbl(n.InnerText)
                    Case "H1_3"
                        Me.H1_3 = CDbl(n.InnerText)
                    Case "H1_10"
                        Me.H1_10 = CDbl(n.InnerText)
                    Case "k"
                        ' k is stored as an integer, so a decimal text value is rounded by CInt,
                        ' for example "2.6" becomes 3.
                        Me.k = CInt(n.InnerText)
                    Case "Duration"
                        Me.Duration = CDbl(n.InnerText)
                    Case "Hmo"
                        Me.Hmo = CDbl(n.InnerText)
                    Case "Tp"
                        Me.Tp = CDbl(n.InnerText)
                    Case "T1_3"
                        Me.T1_3 = CDbl(n.InnerText)
                    Case "Tavg"
                        Me.Tavg = CDbl(n.InnerText)
                    Case "Tloc"
                        Me.Tloc = CDbl(n.InnerText)
                    Case "L"
                        Me.L = CDbl(n.InnerText)
                    Case "WaveLengthMethod"
                        Me.WaveLengthMethod = CInt(n.InnerText)
                    Case "Side"
                        Me.Side = CInt(n.InnerText)
                    Case "WaveType"
                        Me.WaveType = CInt(n.InnerText)
                    Case "WaveTypeLeft"
                        Me.WaveTypeLeft = CInt(n.InnerText)
                    Case "WaveTypeRight"
                        Me.WaveTypeRight = CInt(n.InnerText)
                    Case "Goda_l1"
                        Me.Goda_l1 = CDbl(n.InnerText)
                    Case "Goda_l2"
                        Me.Goda_l2 = CDbl(n.InnerText)
                    Case "Goda_l3"
                        Me.Goda_l3 = CDbl(n.InnerText)
                    Case "BrokenTopOption"
                        Me.BrokenTopOption = CInt(n.InnerText)
                    Case "RubbleMoundReductions"
                        Me.RubbleMoundReductions = CInt(n.InnerText)
                    Case "UseLowWaveAdjustment"
                        Me.UseLowWaveAdjustment = CBool(n.InnerText)
                    Case "lowWaveAdjust"
                        Me.lowWaveAdjust = CDbl(n.InnerText)
                    Case "Cr"
                        Me.Cr = CDbl(n.InnerText)
                    Case "EuroTopEquation"
                        Me.EuroTopEquation = CInt(n.InnerText)
                    Case "InfluenceOfForeShore"
                        Me.InfluenceOfForeshore = CInt(n.InnerText)
                    Case "Cp"
                        Me.Cp = CDbl(n.InnerText)
                    Case "ASCE7_RISK_CATEGORY"
                        Me.ASCE7_RISK_CATEGORY = CInt(n.InnerText)
                    Case "isASCEbreakingWave"
                        Me.isASCEbreakingWave = CBool(n.InnerText)
                    Case "FootingIncludeUplift"
                        Me.FootingIncludeUplift = CBool(n.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns an empty string if any step throws, so callers cannot tell a failure from empty
        ''' content except by checking for "".
        ''' </summary>
        Public Function WriteXMLstring() As String
            Dim XML_SETTINGS As New StringBuilder
            Try
                Dim settings As XmlWriterSettings = New XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = vbTab
                settings.Encoding = New System.Text.UTF8Encoding
                Dim xWriter As XmlWriter = XmlWriter.Create(XML_SETTINGS, settings)
                xWriter.WriteStartElement("WaveAnalysisOptions")
                ' The version is written only for reference; readXMLString never reads or checks
                ' it.
                xWriter.WriteAttributeString("Version", ModMain.MyVersion)
                WriteToXml(xWriter, "STAGE")
                xWriter.WriteEndElement() 'WaveAnalysisOptions
                ' Flush and Close must run before ToString below, otherwise buffered output would
                ' be missing from the returned text.
                xWriter.Flush()
                xWriter.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return XML_SETTINGS.ToString
        End Function
        ''' <summary>
        ''' Returns False if the XML is malformed or any value fails to convert, but settings
        ''' assigned before the failure remain changed. A well-formed document whose root is not
        ''' WaveAnalysisOptions changes nothing and still returns True.
        ''' </summary>
        Public Function readXMLString(ByRef xml As String) As Boolean
            Try

                Dim r As XmlReader = XmlReader.Create(New IO.StringReader(xml))
                Dim doc As New XmlDocument
                doc.Load(r)
                ' This absolute path matches only the document's root element, so the loop runs at
                ' most once and the name check below always passes for the nodes it sees.
                Dim childNodes As XmlNodeList = doc.SelectNodes("/WaveAnalysisOptions")

                For Each n As XmlNode In childNodes
                    Dim nodeName As String = n.LocalName
                    If nodeName = "WaveAnalysisOptions" Then
                        For Each n2 As XmlNode In n.ChildNodes
                            Dim nodeName2 As String = n2.LocalName
                            ' Only children named WaveAnalysisSettings are applied. If there are
                            ' several, they are applied in order and later values win.
                            If nodeName2 = "WaveAnalysisSettings" Then
                                Me.ReadXML(n2.ChildNodes)
                            End If
                        Next
                    End If
                Next
                ' Not reached when an exception is thrown above, because the Catch returns first.
                r.Close()

            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' function that returns the low wave water height ho
        ''' </summary>
        ''' <param name="Method">Method index: 1 =Sainflou, 2=leidraad kustwerken 2023 , 3= old CEM 2002, 4=Sainflou comment, 5=Michet</param>
        ''' <param name="Hinc">Incident wave height</param>
        ''' <param name="d_water">The normal distance from the water to the point of interest (hc or hd)</param>
        ''' <param name="Hwave">Wave height</param>
        ''' <param name="Lwave">Wave Length </param>
        ''' <param name="myxml">XML results object</param>
        ''' <remarks>
        ''' the low wave calculation uses different formula if this is the front side or the back side of a breast wall
        ''' </remarks>
        Public Function Return_ho(ByRef Method As Integer, ByRef Hinc As Double,
                                  ByRef d_water As Double, ByRef Hwave As Double,
                                  ByRef Lwave As Double,
                                  ByRef myxml As FormulaFormatting.FractionBuilder,
                                  ByRef d_water_front As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ho As Double
            ' Index 1 uses the full Sainflou expression, 2 to 4 use half of it, and 5 uses Miche
            ' with Hwave instead of Hinc. Every other value, including 0 and 6, falls to Case
            ' Else, which uses d_water_front. With Lwave of zero the Double divisions give
            ' Infinity or NaN instead of throwing.
            Select Case Method
                Case 1  'Sainflou
                    ' Example: Hinc=2, Lwave=50, d_water=10 gives π·4/50=0.2513 and
                    ' cosh(1.2566)=1.8991, so ho is about 0.477.
                    ho = ((Math.PI * Hinc ^ 2) / Lwave) * Math.Cosh((2 * Math.PI * d_water) / Lwave)

                    ' Logging is skipped when myxml is Nothing, but the result is still computed.
                    ' MyI is read only inside these blocks, so it may be Nothing whenever myxml
                    ' is.
                    If myxml IsNot Nothing Then
                        myxml.Add_ThreeParameterMerge("h", "o", "(" & GREEK_PI & " H", "inc", "2", "/", "", "L", "wave", "", ") cosh(", "2" & GREEK_PI & "dwater/L", "wave", "", ")", Math.Round(ho, 3), MyI.UnitL & " per Sainflou")
                    End If

                Case 2, 3, 4 'BijDeel 3 formula
                    ' This is half of the Case 1 value. With the same inputs (Hinc=2, Lwave=50,
                    ' d_water=10), ho is about 0.239.
                    ho = 0.5 * ((Math.PI * Hinc ^ 2) / Lwave) * Math.Cosh((2 * Math.PI * d_water) / Lwave)

                    If myxml IsNot Nothing Then
                        myxml.Add_SimpleText("Leidraad-Kustwerken 2023, CEM 2002, and Sainflou Simplified methods:")
                        myxml.Add_ThreeParameterMerge("h", "o", "0.5 (" & GREEK_PI & " H", "inc", "2", "/", "", "L", "wave", "", ") cosh(", "2" & GREEK_PI & "dwater/L", "wave", "", ")", Math.Round(ho, 3), MyI.UnitL)
                    End If

                Case 5 'Miche method
                    Dim ho1 As Double = (Math.PI * Hwave ^ 2) / (4 * Lwave)
                    ' If d_water is zero, sinh of zero makes the 3/(4·sinh²) term infinite.
                    Dim ho2 As Double = 1 + 3 / (4 * (sinh(2 * Math.PI * (d_water) / Lwave)) ^ 2) - 1 / (4 * (Math.Cosh(2 * Math.PI * (d_water) / Lwave)) ^ 2)
                    Dim ho3 As Double = coth(2 * Math.PI * (d_water) / Lwave)
                    ho = ho1 * ho2 * ho3

                    If myxml IsNot Nothing Then
                        myxml.Add_SimpleText("Miche method:")
                        ' The numeric arguments are the values put into the ho1 fraction: π to
                        ' four places, Hwave, and 4·Lwave.
                        myxml.Add_FractionTwoByOneExtended("v", "1", GREEK_PI, "", "", "H", "wave", "2", _
                                                           "4 L", "wave", "", "" & Math.Round(ho1, 3) & MyI.UnitL, "", _
                                                           Math.Round(Math.PI, 4), 1, 2, Math.Round(Hwave, 3), 1, Math.Round(4 * Lwave, 3))
                        myxml.Add_SimpleEqual("v", "2", _
                                              "1 + 3/(4 (sinh(2 PI dwater/Lwave))^2) - 1/(4(Cosh(2 PI dwater/Lwave))^2)= " & Math.Round(ho2, 3), " ")
                        myxml.Add_SimpleEqual("v", "3", _
                                              "coth(2 " & GREEK_PI & " dwater/Lwave )=" & Math.Round(ho3, 3), "")
                        myxml.Add_ThreeParameterMultiply("h", "o", "v", "1", "v", "2", "v", "3", Math.Round(ho, 3), MyI.UnitL)
                    End If
                    'End of Miche method
                Case Else '6, BijDeel 3 formula
                    'same formula to obtain ho as with low wave point
                    Dim ho1 As Double = (Math.PI * Hinc ^ 2) / Lwave
                    ' Uses the front water depth instead of d_water, and coth instead of cosh. As
                    ' depth grows, coth falls toward 1, so ho approaches π·Hinc²/Lwave. Example:
                    ' Hinc=2, Lwave=50, d_water_front=10 gives coth(1.2566)=1.1763 and ho of about
                    ' 0.296.
                    Dim ho2 As Double = coth(2 * Math.PI * (d_water_front) / Lwave)
                    ho = ho1 * ho2

                    If myxml IsNot Nothing Then
                        myxml.Add_SimpleEqual("d", "water.front", Math.Round(d_water_front, 3), MyI.UnitL)
                        myxml.Add_ThreeParameterMerge("h", "o", "(" & GREEK_PI & " H", "inc", "2", "/", "", "L", "wave", "", ") coth(", "2" & GREEK_PI & "dwater.front/L", "wave", "", ")", Math.Round(ho, 3), MyI.UnitL & " per Sainflou")
                    End If
            End Select
            Return ho
        End Function
        ''' <summary>
        ''' Uses the same formula as Case Else in Return_ho but takes no method index. It labels the
        ''' result ho.low.wave, with the Sainflou-McConnell note, when MyXML is given.
        ''' </summary>
        Public Function Return_ho_Sainflou_McConnell(ByRef Hinc As Double, ByRef Lwave As Double, ByRef d_water_Front As Double, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double


            Dim ho1 As Double = (Math.PI * Hinc ^ 2) / Lwave
            Dim ho2 As Double = coth(2 * Math.PI * (d_water_Front) / Lwave)

            Dim ho As Double = ho1 * ho2

            ' As in Return_ho, MyI is used only when MyXML is not Nothing.
            If MyXML IsNot Nothing Then
                MyXML.Add_ThreeParameterMerge("h", "o.low.wave", "(" & GREEK_PI & " H", "inc", "2", "/", "", "L", "wave", "", ") coth(", "2" & GREEK_PI & "dwater.front/L", "wave", "", ")", Math.Round(ho, 3), MyI.UnitL & " per Sainflou-McConnell")
            End If

            Return ho
        End Function

        ''' <summary>
        ''' Function to return the wave height hp, z=hp
        ''' </summary>
        ''' <param name="Method">Method index: 1 =Sainflou, 2=leidraad kustwerken 2023 , 3= old CEM 2002, Else 4=Sainflou comment, 5=Michet</param>
        ''' <param name="Hinc">Incident wave height</param>
        ''' <param name="ho">Low Wave height</param>
        ''' <returns>Wave height hp (z=hp)</returns>
        Public Function Return_hp(ByRef Method As Integer, ByRef Hinc As Double, ByRef ho As Double) As Double
            ' Method 2 adds Hinc once, and every other index adds 2·Hinc. Example with Hinc=2:
            ' method 1 with ho=0.477 gives 4.477, and method 2 with ho=0.239 gives 2.239.
            Select Case Method
                Case 2 'leidraad kustwerken 2023
                    Return ho + Hinc
                Case Else 'all other methods, do not include diffraction coeff in the calculations
                    Return ho + 2 * Hinc
            End Select
        End Function

    End Class


End Module
