Partial Module EarthPressure

    Partial Public Class SoilLayer2

        'Return the standard sand description
        Public Shared Function ReturnStandardSandDescriptionFromFrictionAngle(ByRef fi As Double, ByRef su As Double, ByRef UnitSystem As Integer) As String

            'unit conversion
            Dim suConv As Double = su
            ' The conversion works on a local copy, suConv, so the caller's ByRef su is never
            ' changed. For UnitSystem 1 no conversion is applied. Otherwise the value is
            ' multiplied by the converter's factor between that system and system 1, so all the
            ' thresholds below are compared in system 1 terms.
            If UnitSystem <> 1 Then suConv = suConv * UnitConversions.DetermineUnitConvertorCohesion(UnitSystem, 1)
            Dim part1 As String = ""


            ' Density ladder: thresholds are read from BinaryResources by index and tested in
            ' order with strict less-than. The first threshold greater than fi picks the label,
            ' and a value exactly on a threshold falls into the next band. Adjacent bands may
            ' share a label. A band is reachable only when its threshold exceeds every threshold
            ' before it, and fi at or above every threshold gives Extremely dense.
            If fi < BinaryResources.GetDouble(1048) Then
                part1 = "Very loose"
            ElseIf fi < BinaryResources.GetDouble(367) Then
                part1 = "Loose"
            ElseIf fi < BinaryResources.GetDouble(327) Then
                part1 = "Slightly loose"
            ElseIf fi < BinaryResources.GetDouble(195) Then
                part1 = "Medium dense"
            ElseIf fi < BinaryResources.GetDouble(3147) Then
                part1 = "Slightly dense"
            ElseIf fi < BinaryResources.GetDouble(450) Then
                part1 = "Dense"
            ElseIf fi < BinaryResources.GetDouble(316) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(325) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(115) Then
                ' Some labels come from TextDecoder instead of literals. Moving or editing a band
                ' must keep each decoder id paired with its threshold.
                part1 = TextDecoder.Decode("", 60391)
            ElseIf fi < BinaryResources.GetDouble(359) Then
                part1 = TextDecoder.Decode("", 63707)
            ElseIf fi < BinaryResources.GetDouble(2770) Then
                part1 = TextDecoder.Decode("", 63707)
            ElseIf fi < BinaryResources.GetDouble(866) Then
                part1 = TextDecoder.Decode("", 59058)
            ElseIf fi < BinaryResources.GetDouble(309) Then
                part1 = TextDecoder.Decode("", 59058)
            Else
                part1 = "Extremely dense"
            End If

            Dim part2 As String = ""


            ' The consistency ladder uses less-or-equal, so a suConv exactly on a threshold stays
            ' in that band, unlike fi in the density ladder. Any value above the last threshold is
            ' Very compact.
            If suConv <= BinaryResources.GetDouble(8) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(87) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(88) Then
                part2 = "Semi-stiff"
            ElseIf suConv <= BinaryResources.GetDouble(137) Then
                part2 = "Stiff"
            ElseIf suConv <= BinaryResources.GetDouble(2117) Then
                part2 = "Very stiff"
            ElseIf suConv <= BinaryResources.GetDouble(476) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(3264) Then
                part2 = "Very hard"
            ElseIf suConv <= BinaryResources.GetDouble(86) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(1685) Then
                part2 = "Semi-compact"
            ElseIf suConv <= BinaryResources.GetDouble(1882) Then
                part2 = "Compact"
            Else
                part2 = "Very compact"
            End If
            ' The result is the density label, then " and ", then the consistency label, for
            ' example "Loose and Stiff".
            Return part1 + " and " + part2
        End Function

        'Return the standard silt description
        Public Shared Function ReturnStandardSiltDescriptionFromFrictionAngle(ByRef fi As Double, ByRef su As Double, ByRef UnitSystem As Integer) As String

            'unit conversion
            Dim suConv As Double = su
            ' The conversion matches the sand description: a local copy scaled only when
            ' UnitSystem is not 1.
            If UnitSystem <> 1 Then suConv = suConv * UnitConversions.DetermineUnitConvertorCohesion(UnitSystem, 1)
            Dim part1 As String = ""


            ' The ladder has the same shape as the sand version but its own order of ids. Several
            ' ids (1048, 367, 327, 195, 3147, 450, 316, 325) also appear in the sand ladder, so
            ' changing the stored value at one of them moves band edges in both functions.
            If fi < BinaryResources.GetDouble(1034) Then
                part1 = "Very loose"
            ElseIf fi < BinaryResources.GetDouble(306) Then
                part1 = "Loose"
            ElseIf fi < BinaryResources.GetDouble(288) Then
                part1 = "Slightly loose"
            ElseIf fi < BinaryResources.GetDouble(1048) Then
                part1 = "Medium dense"
            ElseIf fi < BinaryResources.GetDouble(645) Then
                part1 = "Slightly dense"
            ElseIf fi < BinaryResources.GetDouble(367) Then
                part1 = "Slightly dense"
            ElseIf fi < BinaryResources.GetDouble(327) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(195) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(3147) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(135) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(450) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(880) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(316) Then
                part1 = "Extremely dense"
            ElseIf fi < BinaryResources.GetDouble(325) Then
                part1 = "Very dense"
            Else
                part1 = "Extremely dense"
            End If

            Dim part2 As String = ""


            ' This consistency ladder uses the same ids and labels as the sand and gravel
            ' versions. An edit made in one function is not carried over to the others.
            If suConv <= BinaryResources.GetDouble(8) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(87) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(88) Then
                part2 = "Semi-stiff"
            ElseIf suConv <= BinaryResources.GetDouble(137) Then
                part2 = "Stiff"
            ElseIf suConv <= BinaryResources.GetDouble(2117) Then
                part2 = "Very stiff"
            ElseIf suConv <= BinaryResources.GetDouble(476) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(3264) Then
                part2 = "Very hard"
            ElseIf suConv <= BinaryResources.GetDouble(86) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(1685) Then
                part2 = "Semi-compact"
            ElseIf suConv <= BinaryResources.GetDouble(1882) Then
                part2 = "Compact"

            Else
                part2 = "Very compact"
            End If
            Return part1 + " and " + part2
        End Function

        'Return the standard Gravel description
        Public Shared Function ReturnStandardGravelDescriptionFromFrictionAngle(ByRef fi As Double, ByRef su As Double, ByRef UnitSystem As Integer) As String

            'unit conversion
            Dim suConv As Double = su
            ' The local copy of su is scaled to system 1 exactly as in the sand and silt
            ' functions.
            If UnitSystem <> 1 Then suConv = suConv * UnitConversions.DetermineUnitConvertorCohesion(UnitSystem, 1)
            Dim part1 As String = ""


            ' The gravel ladder starts at Slightly loose: any fi below the first threshold already
            ' gets that label. Gravel is therefore never described as Very loose or Loose.
            If fi < BinaryResources.GetDouble(195) Then
                part1 = "Slightly loose"
            ElseIf fi < BinaryResources.GetDouble(135) Then
                part1 = "Medium dense"
            ElseIf fi < BinaryResources.GetDouble(450) Then
                part1 = "Slightly dense"
            ElseIf fi < BinaryResources.GetDouble(880) Then
                part1 = "Dense"
            ElseIf fi < BinaryResources.GetDouble(316) Then
                part1 = "Dense"
            ElseIf fi < BinaryResources.GetDouble(325) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(115) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(359) Then
                part1 = "Very dense"
            ElseIf fi < BinaryResources.GetDouble(651) Then
                part1 = "Extremely dense"
            ElseIf fi < BinaryResources.GetDouble(697) Then
                part1 = "Extremely dense"
            ElseIf fi < BinaryResources.GetDouble(309) Then
                part1 = "Extremely dense"
            ElseIf fi < BinaryResources.GetDouble(458) Then
                ' These bands take their label from TextDecoder, while the band above them and the
                ' final Else use the literal Extremely dense.
                part1 = TextDecoder.Decode("", 58758)
            ElseIf fi < BinaryResources.GetDouble(87) Then
                part1 = TextDecoder.Decode("", 58758)
            Else
                part1 = "Extremely dense"
            End If

            Dim part2 As String = ""


            ' The consistency part is the same shared ladder, compared with less-or-equal on the
            ' converted suConv.
            If suConv <= BinaryResources.GetDouble(8) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(87) Then
                part2 = "Soft"
            ElseIf suConv <= BinaryResources.GetDouble(88) Then
                part2 = "Semi-stiff"
            ElseIf suConv <= BinaryResources.GetDouble(137) Then
                part2 = "Stiff"
            ElseIf suConv <= BinaryResources.GetDouble(2117) Then
                part2 = "Very stiff"
            ElseIf suConv <= BinaryResources.GetDouble(476) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(3264) Then
                part2 = "Very hard"
            ElseIf suConv <= BinaryResources.GetDouble(86) Then
                part2 = "Hard"
            ElseIf suConv <= BinaryResources.GetDouble(1685) Then
                part2 = "Semi-compact"
            ElseIf suConv <= BinaryResources.GetDouble(1882) Then
                part2 = "Compact"
            Else
                part2 = "Very compact"
            End If
            Return part1 + " and " + part2
        End Function

    End Class


#Region "APC"

#Region "Structures"

    Partial Public Class AngleBand

        ''' <summary>
        ''' In the XML, FirstValue is stored as "a", SecondValue as "b" and AverageValue as "c".
        ''' </summary>
        Public FirstValue As Double
        Public SecondValue As Double
        ''' <summary>
        ''' IsEnabled starts True and is saved under the element name soilmaterialdependent.
        ''' </summary>
        Public IsEnabled As Boolean = True
        Public UndrainedStrength As Double
        Public AverageValue As Double
        Public FrictionRatio As Double

        ''' <summary>
        ''' The parameterless constructor is the one REadXMLlist uses. Until ReadXML fills the
        ''' object, every number is 0 and IsEnabled is True.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' The arguments run first, second, strength, friction, average, which differs from both
        ''' the field order and the XML order. Callers must pass strength before friction and the
        ''' average last.
        ''' </summary>
        Sub New(ByVal first As Double, ByVal second As Double, strength As Double, friction As Double, average As Double)
            FirstValue = first
            SecondValue = second
            UndrainedStrength = strength
            FrictionRatio = friction
            AverageValue = average
        End Sub


        ''' <summary>
        ''' The list is written as one element named by name, carrying a Count attribute, with each
        ''' item inside it. i starts at -1 and is incremented before each write, so the IDs are
        ''' zero-based: the first item gets 0. A list of Nothing fails at the For Each.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef xmlwrite As Xml.XmlWriter, ByRef name As String, ByRef Stratigraphylist As List(Of AngleBand))

            xmlwrite.WriteStartElement(name)
            xmlwrite.WriteAttributeString("Count", TextDecoder.Decode("", 61709))
            Dim i As Integer = -1
            For Each item As AngleBand In Stratigraphylist
                i = i + 1
                item.WriteToXML(xmlwrite, i)
            Next
            xmlwrite.WriteEndElement()

        End Sub


        ''' <summary>
        ''' Values are written with CStr, which uses the current culture's decimal separator.
        ''' ReadXML reads them back with CDbl, so it must run under a culture with the same
        ''' separator. GENNAME can be overridden, but REadXMLlist reads back only elements named
        ''' StrengthAnisotropyLayer.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "StrengthAnisotropyLayer")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("a", CStr(FirstValue))
            w.WriteElementString("b", CStr(SecondValue))
            w.WriteElementString("c", CStr(AverageValue))
            w.WriteElementString("FR", CStr(FrictionRatio))
            w.WriteElementString("Su", CStr(UndrainedStrength))
            w.WriteElementString("soilmaterialdependent", CStr(IsEnabled))

            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Because the argument is ByRef, the caller's list is replaced by a new one and any
        ''' earlier contents are dropped. Nodes with any other name are skipped.
        ''' </summary>
        Public Shared Sub REadXMLlist(ByRef layernodes As Xml.XmlNodeList, ByRef Stratigraphylist As List(Of AngleBand))
            Stratigraphylist = New List(Of AngleBand)
            For Each lay As Xml.XmlNode In layernodes
                Dim GENNAME = lay.LocalName
                Select Case GENNAME
                    Case "StrengthAnisotropyLayer"
                        Dim layer As New AngleBand
                        layer.ReadXML(lay.ChildNodes)
                        Stratigraphylist.Add(layer)
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Unknown child names are ignored, and missing ones keep their current values. CDbl and
        ''' CBool throw if the text cannot be converted.
        ''' </summary>
        Public Sub ReadXML(ByRef layernodes As Xml.XmlNodeList)

            For Each param As Xml.XmlNode In layernodes
                Select Case param.LocalName
                    Case "a" : FirstValue = CDbl(param.InnerText)
                    Case "b" : SecondValue = CDbl(param.InnerText)
                    Case "c" : AverageValue = CDbl(param.InnerText)
                    Case "FR" : FrictionRatio = CDbl(param.InnerText)
                    Case "Su" : UndrainedStrength = CDbl(param.InnerText)
                    Case "soilmaterialdependent" : IsEnabled = CBool(param.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' MemberwiseClone gives a shallow copy. Every field is a Double or a Boolean, so the copy
        ''' shares no state with the original.
        ''' </summary>
        Public Function Clone() As AngleBand

            Return Me.MemberwiseClone()

        End Function

        ''' <summary>
        ''' Nothing in gives Nothing out, and an empty list gives an empty list. A Nothing element
        ''' would throw when Clone is called on it.
        ''' </summary>
        Public Shared Function CloneList(ByRef List As List(Of AngleBand)) As List(Of AngleBand)

            If List Is Nothing Then Return Nothing
            Dim ReturnList As New List(Of AngleBand)
            For Each lay In List
                ReturnList.Add(lay.Clone)
            Next
            Return ReturnList

        End Function
    End Class
#End Region

#End Region


End Module
