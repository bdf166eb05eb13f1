''' <summary>
''' Holds SPT boring records and the per-soil-type factors that turn blow counts into pile bearing
''' pressure, friction angle, elastic modulus, OCR and related soil parameters. BoringRecord keeps
''' an array of SPT_Point values, and its depth lookups, which assume Points are in increasing Z,
''' return the value of the nearer of the two bracketing points; the sampling, averaging and
''' estimation methods all go through those lookups. SPT_Bearing_Analysis supplies ParameterA,
''' UnitFactor and optional Qmax caps, which GetLowBearingPressure multiplies against the sampled
''' SPT values. Both classes write XML with an ID attribute and indexed element names, BoringRecord
''' also exports a dictionary for JSON and imports tab-separated columns, and SoilSptAveraging folds
''' the records used by design sections into per-soil minimum, maximum and mean SPT.
''' </summary>
Friend Module SptAnalysis

    ''' <summary>
    ''' Module-wide instance open to any caller in the assembly; no code in this module assigns it,
    ''' so it stays Nothing until a caller constructs one.
    ''' </summary>
    Public Analysis As SPT_Bearing_Analysis


    ''' <summary>
    ''' Per-soil-type bearing factors plus one unit factor; GetLowBearingPressure reads ParameterA,
    ''' UnitFactor, CapQmaxFlag and Qmax from an instance passed to it, indexing every array by
    ''' soil.SoilType.
    ''' </summary>
    Public Class SPT_Bearing_Analysis
        ''' <summary>
        ''' The constructor assigns this same default again before choosing a unit-dependent value,
        ''' so this initializer only matters for code that reads the field before the constructor
        ''' body runs.
        ''' </summary>
        Public UnitFactor As Double = BinaryResources.GetDouble(616)
        ''' <summary>
        ''' All five arrays get the same length, BinaryResources.GetInt(17) elements, so WriteToXML
        ''' can loop over the bounds of ParameterA and still index the other four safely.
        ''' </summary>
        Public ParameterA() As Double = New Double(BinaryResources.GetInt(17) - 1) {}
        Public ParameterB() As Double = New Double(BinaryResources.GetInt(17) - 1) {}
        Public ParameterC() As Double = New Double(BinaryResources.GetInt(17) - 1) {}
        ''' <summary>
        ''' Elements start False, so no Qmax cap applies to any soil type until a flag is set by a
        ''' caller or by ReadFromXML.
        ''' </summary>
        Public CapQmaxFlag() As Boolean = New Boolean(BinaryResources.GetInt(17) - 1) {}
        ''' <summary>
        ''' Qmax entries start at zero; they only act as caps where the matching CapQmaxFlag is
        ''' True, and ModifyUnits rescales them together with UnitFactor.
        ''' </summary>
        Public Qmax() As Double = New Double(BinaryResources.GetInt(17) - 1) {}
        Public Const AutomaticHammerCode As String = "AH"
        Public Const DonutHammerCode As String = "DH"
        Public Const NoHammerCode As String = "NONE"
        Public Const SafetyHammerCode As String = "SH"
        Public Const UnknownHammerCode As String = "UNK"

        ''' <summary>
        ''' Picks UnitFactor from the project's unit system, then fills ParameterA, ParameterB and
        ''' ParameterC for six soil-type indices; every other index keeps zero in all three arrays.
        ''' </summary>
        Public Sub New(ByRef info As ProjectInfoHelper.ProjectInfo2)
            Me.UnitFactor = BinaryResources.GetDouble(616)
            If info.UnitSystem = BinaryResources.GetInt(3) Then
                Me.UnitFactor = BinaryResources.GetDouble(358)
            End If
            If info.UnitSystem > BinaryResources.GetInt(3) Then
                ' The denominator entry is looked up at info.UnitSystem -
                ' BinaryResources.GetInt(0), so UnitSystem must map to a valid MaterialTable index
                ' or this line throws.
                Me.UnitFactor = BinaryResources.GetDouble(358) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(info.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If
            ' Three of the six indices below share one parameter triple, two others share a second
            ' triple, and the index from BinaryResources.GetInt(0) gets its own, so editing one
            ' shared triple means changing every copy of it.
            Dim soilType As Integer = BinaryResources.GetInt(1)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(95)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(690)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(368)
            soilType = BinaryResources.GetInt(0)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(85)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(93)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(1022)
            soilType = BinaryResources.GetInt(3)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(95)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(690)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(368)
            soilType = BinaryResources.GetInt(2)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(95)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(690)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(368)
            ' The last two indices, from BinaryResources.GetInt(15) and GetInt(16), are the same
            ' soil types that SetEffectiveCohesionMudstonesEtc treats specially.
            soilType = BinaryResources.GetInt(15)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(1022)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(85)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(96)
            soilType = BinaryResources.GetInt(16)
            Me.ParameterA(soilType) = BinaryResources.GetDouble(1022)
            Me.ParameterB(soilType) = BinaryResources.GetDouble(85)
            Me.ParameterC(soilType) = BinaryResources.GetDouble(96)
        End Sub

        ''' <summary>
        ''' Rescales UnitFactor and every Qmax entry by U.SectionModulus in place; the three
        ''' Parameter arrays are left untouched. Each call multiplies again, so running it twice for
        ''' one unit change applies the factor twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            Me.UnitFactor *= U.SectionModulus
            ' The guard skips the loop when Qmax is Nothing or has too few elements, so UnitFactor
            ' is still rescaled in those cases.
            If Me.Qmax IsNot Nothing AndAlso Me.Qmax.Count > BinaryResources.GetInt(1) Then
                Dim firstIndex As Integer = BinaryResources.GetInt(1)
                Dim loopTo As Integer = Me.Qmax.GetUpperBound(BinaryResources.GetInt(1))
                For i As Integer = firstIndex To loopTo
                    Me.Qmax(i) *= CDbl(U.SectionModulus)
                Next
            End If
        End Sub


        ''' <summary>
        ''' Writes one element carrying the ID attribute, the unit factor, and five child elements
        ''' per soil index whose names end in that index, which is how ReadFromXML puts each value
        ''' back in its slot.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 60556))
            w.WriteAttributeString(TextDecoder.Decode("", 61017), ID)
            ' Doubles and Booleans here become text through VB's implicit conversion and are read
            ' back with CDbl and CBool, both of which follow the current culture's number format.
            w.WriteElementString(TextDecoder.Decode("", 63738), Me.UnitFactor)
            Dim loopTo As Integer = Me.ParameterA.GetUpperBound(BinaryResources.GetInt(1))
            ' One pass writes all five arrays for the same index, relying on the equal lengths set
            ' up by the field initializers.
            For i As Integer = BinaryResources.GetInt(1) To loopTo
                w.WriteElementString(TextDecoder.Decode("", 63185) & CStr(i), Me.ParameterA(i))
                w.WriteElementString(TextDecoder.Decode("", 59043) & CStr(i), Me.ParameterB(i))
                w.WriteElementString(TextDecoder.Decode("", 62974) & CStr(i), Me.ParameterC(i))
                w.WriteElementString(TextDecoder.Decode("", 58710) & CStr(i), Me.CapQmaxFlag(i))
                w.WriteElementString(TextDecoder.Decode("", 59885) & CStr(i), Me.Qmax(i))
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads each child element independently by its name, so element order in the file does
        ''' not matter; indices outside the arrays throw, since the arrays are not resized here.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each XN As Xml.XmlNode In XL.ChildNodes
                Dim index As Integer
                ' Only the unit-factor element is matched by exact name; the array elements are
                ' matched by prefix and carry their index in the rest of the name.
                If XN.LocalName = TextDecoder.Decode("", 62027) Then
                    Me.UnitFactor = CDbl(XN.InnerText)
                End If
                If XN.LocalName.StartsWith(TextDecoder.Decode("", 61579)) Then
                    ' String.Remove(start, count) cuts the prefix away and CInt parses what is
                    ' left, so the count passed must equal the prefix length; the count passed for
                    ' ParameterC differs from the one for ParameterA and ParameterB.
                    index = CInt(XN.LocalName.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(20)))
                    Me.ParameterA(index) = CDbl(XN.InnerText)
                End If
                If XN.LocalName.StartsWith(TextDecoder.Decode("", 59015)) Then
                    index = CInt(XN.LocalName.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(20)))
                    Me.ParameterB(index) = CDbl(XN.InnerText)
                End If
                If XN.LocalName.StartsWith(TextDecoder.Decode("", 63336)) Then
                    index = CInt(XN.LocalName.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(21)))
                    Me.ParameterC(index) = CDbl(XN.InnerText)
                End If
                ' The Boolean flag goes through CBool, so text that CBool cannot parse throws and
                ' stops the read partway through, leaving earlier values already assigned.
                If XN.LocalName.StartsWith(TextDecoder.Decode("", 61471)) Then
                    index = CInt(XN.LocalName.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(18)))
                    Me.CapQmaxFlag(index) = CBool(XN.InnerText)
                End If
                If XN.LocalName.StartsWith(TextDecoder.Decode("", 61031)) Then
                    index = CInt(XN.LocalName.Remove(BinaryResources.GetInt(1), BinaryResources.GetInt(15)))
                    Me.Qmax(index) = CDbl(XN.InnerText)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns an empty string for a code that is not in the table, so callers cannot tell an
        ''' unknown code from one whose description is empty.
        ''' </summary>
        Function GetHammerTypeDescription(hammerCode As String) As String
            If HammerTypeTable.HammerTypes.ContainsKey(hammerCode) Then
                Return HammerTypeTable.HammerTypes(hammerCode)
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Returns a new list each time, built from the keys of the freshly built table, so
        ''' changing it does not affect later lookups.
        ''' </summary>
        Public Function GetHammerTypeCodes() As List(Of String)
            Return New List(Of String)(HammerTypeTable.HammerTypes.Keys)
        End Function

        Public Function GetHammerTypeDescriptions() As List(Of String)
            Return New List(Of String)(HammerTypeTable.HammerTypes.Values)
        End Function

        ''' <summary>
        ''' Membership is the dictionary's exact, case-sensitive key match.
        ''' </summary>
        Function IsValidHammerTypeCode(hammerCode As String) As Boolean
            Return HammerTypeTable.HammerTypes.ContainsKey(hammerCode)
        End Function

        ''' <summary>
        ''' Builds a two-column table of code and description with one row per table entry, suitable
        ''' for binding.
        ''' </summary>
        Public Function GetHammerTypesAsDataTable() As DataTable
            Dim table As New DataTable()

            table.Columns.Add(TextDecoder.Decode("", 57745), GetType(String))
            table.Columns.Add(TextDecoder.Decode("", 62009), GetType(String))

            For Each kvp In HammerTypeTable.HammerTypes
                table.Rows.Add(kvp.Key, kvp.Value)
            Next
            Return table
        End Function

        ''' <summary>
        ''' Matches case-insensitively by lowering both sides before the substring test, so an empty
        ''' searchTerm matches every entry, because every string contains the empty string.
        ''' </summary>
        Public Function FindHammerTypeByDescription(searchTerm As String) As List(Of KeyValuePair(Of String, String))
            Dim matchingHammerTypes As New List(Of KeyValuePair(Of String, String))()
            For Each kvp In HammerTypeTable.HammerTypes
                If kvp.Value.ToLower().Contains(searchTerm.ToLower()) Then
                    matchingHammerTypes.Add(kvp)
                End If
            Next
            Return matchingHammerTypes
        End Function

        ''' <summary>
        ''' Nested holder for the code-to-description table used by all the hammer-type methods
        ''' above.
        ''' </summary>
        Public Class HammerTypeTable
            ''' <summary>
            ''' The getter builds and decodes a new Dictionary on every read, so loops that touch
            ''' HammerTypes repeatedly rebuild it each time, and edits made to a returned instance
            ''' are lost.
            ''' </summary>
            Public Shared ReadOnly Property HammerTypes As Dictionary(Of String, String)
                Get
                    Return New Dictionary(Of String, String) From {{TextDecoder.Decode("", 62747), TextDecoder.Decode("", 62674)}, {TextDecoder.Decode("", 59394), TextDecoder.Decode("", 57894)}, {TextDecoder.Decode("", 57776), TextDecoder.Decode("", 60696)}, {TextDecoder.Decode("", 61261), TextDecoder.Decode("", 58124)}, {TextDecoder.Decode("", 58699), TextDecoder.Decode("", 59798)}}
                End Get
            End Property
        End Class


    End Class

    Partial Public Class BoringRecord
        Public Name As String
        ''' <summary>
        ''' MyDate defaults to the current date at construction; WriteToXML later stores only its
        ''' date part.
        ''' </summary>
        Public MyDate As Date = Today
        Public MyOperator As String = ""
        Public MyCompany As String
        Public WaterEL As Double

        ''' <summary>
        ''' Hammer efficiency passed on to SetFrictionAtElevationSPT as nEfficiency;
        ''' ImportFromTabFile sets it to 70 for each imported record.
        ''' </summary>
        Public nEfficiency As Double = BinaryResources.GetDouble(89)
        Public TopEL As Double = BinaryResources.GetDouble(8)

        ''' <summary>
        ''' A new record starts with one point rather than none, so the depth lookups and MaxSPT
        ''' have an element to read before any data is loaded.
        ''' </summary>
        Public Points() As SPT_Point = {New SPT_Point With {.Z = BinaryResources.GetDouble(9), .SPT = BinaryResources.GetDouble(8), .REC = BinaryResources.GetDouble(8)}}
        Public IsTexasCone As Boolean

        ''' <summary>
        ''' Copied by CopyTo and exported in the JSON dictionary.
        ''' </summary>
        Public SequenceNumber As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Copies every field into S2, creating S2 when it is Nothing; because S2 is ByRef, the new
        ''' instance reaches the caller's variable or array slot.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As BoringRecord)
            If S2 Is Nothing Then S2 = New BoringRecord
            S2.Name = Name : S2.MyDate = MyDate : S2.MyOperator = MyOperator : S2.MyCompany = MyCompany
            S2.WaterEL = WaterEL : S2.nEfficiency = nEfficiency : S2.TopEL = TopEL
            S2.IsTexasCone = IsTexasCone : S2.SequenceNumber = SequenceNumber
            S2.HammerType = HammerType
            ' Array.Clone copies the SPT_Point structures themselves, since they are value types,
            ' so editing S2.Points afterwards does not change this record's points.
            S2.Points = If(Points Is Nothing, Nothing, DirectCast(Points.Clone(), SPT_Point()))
        End Sub

        ''' <summary>
        ''' Writes header fields, then the upper bound of Points, then a points block only when that
        ''' bound is at least BinaryResources.GetInt(1); WaterEL, SequenceNumber and HammerType get
        ''' no element, so ReadFromXML leaves them as they are.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 63576))
            w.WriteAttributeString(TextDecoder.Decode("", 59902), ID)
            w.WriteElementString(TextDecoder.Decode("", 60669), Name)
            ' Stored as an OLE Automation date number of the date part, which ReadFromXML turns
            ' back with Date.FromOADate.
            w.WriteElementString(TextDecoder.Decode("", 57773), MyDate.Date.ToOADate)
            w.WriteElementString(TextDecoder.Decode("", 59186), MyOperator)
            w.WriteElementString(TextDecoder.Decode("", 60659), MyCompany)
            w.WriteElementString(TextDecoder.Decode("", 61142), nEfficiency)
            w.WriteElementString(TextDecoder.Decode("", 57819), TopEL)
            w.WriteElementString(TextDecoder.Decode("", 60466), IsTexasCone)
            Dim i As Integer
            ' The stored number is the upper bound, not the count, and -1 stands for a record with
            ' no points array.
            If Me.Points IsNot Nothing Then i = Me.Points.GetUpperBound(BinaryResources.GetInt(1)) Else i = -1
            w.WriteElementString(TextDecoder.Decode("", 60687), i)
            ' Each point element carries its own index attribute, which ReadFromXML uses to place
            ' the point instead of relying on element order.
            If i >= BinaryResources.GetInt(1) Then
                w.WriteStartElement(TextDecoder.Decode("", 63186))
                w.WriteAttributeString(TextDecoder.Decode("", 59902), CStr(i))
                Dim loopTo As Integer = i
                For j As Integer = BinaryResources.GetInt(1) To loopTo
                    w.WriteStartElement(TextDecoder.Decode("", 58233))
                    w.WriteAttributeString(TextDecoder.Decode("", 59902), CStr(j))
                    ' Values go through CStr, so they are written in the current culture's number
                    ' format, as on the other write paths.
                    w.WriteElementString(TextDecoder.Decode("", 59939), CStr(Me.Points(j).Z))
                    w.WriteElementString(TextDecoder.Decode("", 62864), CStr(Me.Points(j).SPT))
                    w.WriteElementString(TextDecoder.Decode("", 60930), CStr(Me.Points(j).SPT1))
                    w.WriteElementString(TextDecoder.Decode("", 62716), CStr(Me.Points(j).SPT2))
                    w.WriteElementString(TextDecoder.Decode("", 59847), CStr(Me.Points(j).SPT3))
                    w.WriteElementString(TextDecoder.Decode("", 59964), CStr(Me.Points(j).RQD))
                    w.WriteElementString(TextDecoder.Decode("", 62342), CStr(Me.Points(j).REC))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds the record from its children by name; the count element must come before the
        ''' points block, because the block writes into the array that the count element sizes.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each XN As Xml.XmlNode In XL.ChildNodes
                Dim count As Integer
                Dim pointIndex As Integer
                Select Case XN.LocalName
                    Case TextDecoder.Decode("", 58472)
                        Me.Name = XN.InnerText
                    Case TextDecoder.Decode("", 63713)
                        Me.MyDate = Date.FromOADate(CDbl(XN.InnerText))
                    Case TextDecoder.Decode("", 61477)
                        Me.MyOperator = XN.InnerText
                    Case TextDecoder.Decode("", 59303)
                        Me.MyCompany = XN.InnerText
                    Case TextDecoder.Decode("", 60291)
                        Me.nEfficiency = CDbl(XN.InnerText)
                    Case TextDecoder.Decode("", 60732)
                        Me.TopEL = CDbl(XN.InnerText)
                    Case TextDecoder.Decode("", 61590)
                        Me.IsTexasCone = CBool(XN.InnerText)
                    Case TextDecoder.Decode("", 61163)
                        ' The stored number is the upper bound written by WriteToXML, so ReDim to
                        ' it restores the original length.
                        count = CInt(XN.InnerText)
                        If count >= BinaryResources.GetInt(1) Then
                            ' ReDim without Preserve discards any existing points and starts every
                            ' field of every point at zero.
                            ReDim Me.Points(count)
                        End If
                    Case TextDecoder.Decode("", 57531)
                        For Each XN2 As Xml.XmlNode In XN.ChildNodes
                            ' The index attribute is read before the element name is checked, so
                            ' any child of the points block must carry that attribute.
                            pointIndex = CInt(XN2.Attributes(TextDecoder.Decode("", 61844)).InnerText)
                            Dim pointName As String = XN2.LocalName
                            Select Case pointName
                                Case TextDecoder.Decode("", 61314)
                                    For Each XN3 As Xml.XmlNode In XN2.ChildNodes
                                        Dim fieldName As String = XN3.LocalName
                                        Select Case fieldName
                                            Case TextDecoder.Decode("", 58218)
                                                ' Reading Z also resets REC to
                                                ' BinaryResources.GetDouble(88); a REC element later
                                                ' in the same point overrides it, which works
                                                ' because WriteToXML writes REC after Z.
                                                Me.Points(pointIndex).Z = CDbl(XN3.InnerText)
                                                Me.Points(pointIndex).REC = BinaryResources.GetDouble(88)
                                            Case TextDecoder.Decode("", 58379)
                                                Me.Points(pointIndex).SPT = CDbl(XN3.InnerText)
                                            Case TextDecoder.Decode("", 59599)
                                                Me.Points(pointIndex).SPT1 = CInt(XN3.InnerText)
                                            Case TextDecoder.Decode("", 62024)
                                                Me.Points(pointIndex).SPT2 = CInt(XN3.InnerText)
                                            Case TextDecoder.Decode("", 61011)
                                                Me.Points(pointIndex).SPT3 = CInt(XN3.InnerText)
                                            Case TextDecoder.Decode("", 59182)
                                                Me.Points(pointIndex).RQD = CDbl(XN3.InnerText)
                                            Case TextDecoder.Decode("", 58701)
                                                Me.Points(pointIndex).REC = CDbl(XN3.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Opens a slot at index by growing Points by one and shifting the entries from index
        ''' onward one place deeper, then sets only Z at index, so the other fields there keep the
        ''' values of the point that used to sit there.
        ''' </summary>
        Public Sub InsertPoint(ByRef index As Integer, ByRef depth As Double)
            Try
                Dim j As Integer
                Dim i As Integer = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
                If index >= BinaryResources.GetInt(1) Then
                    ' The new upper bound is the old one plus BinaryResources.GetInt(0), and ReDim
                    ' Preserve keeps the existing points before the shift.
                    i += BinaryResources.GetInt(0)
                    ReDim Preserve Me.Points(i)
                    ' The loop runs from the deepest slot upward so that each entry is copied
                    ' before its own slot is overwritten.
                    For j = i To index + BinaryResources.GetInt(0) Step -1
                        Me.Points(j).Z = Me.Points(j - BinaryResources.GetInt(0)).Z
                        Me.Points(j).SPT = Me.Points(j - BinaryResources.GetInt(0)).SPT
                        Me.Points(j).SPT1 = Me.Points(j - BinaryResources.GetInt(0)).SPT1
                        Me.Points(j).SPT2 = Me.Points(j - BinaryResources.GetInt(0)).SPT2
                        Me.Points(j).SPT3 = Me.Points(j - BinaryResources.GetInt(0)).SPT3
                        Me.Points(j).RQD = Me.Points(j - BinaryResources.GetInt(0)).RQD
                        Me.Points(j).REC = Me.Points(j - BinaryResources.GetInt(0)).REC
                    Next
                    ' Any exception in this method, such as Points being Nothing or index beyond
                    ' the array, is caught and dropped, leaving Points as far as it was changed.
                    Me.Points(index).Z = depth
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Appends one point with the given depth, SPT and RQD; when Points is Nothing the bound
        ''' starts at -1, so the first added point lands at -1 + BinaryResources.GetInt(0).
        ''' </summary>
        Public Sub AddPoint(ByRef depth As Double, ByRef spt As Integer, ByRef rqd As Double)
            Dim i As Integer = -1
            If Me.Points IsNot Nothing Then i = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            i += BinaryResources.GetInt(0)
            ReDim Preserve Me.Points(i)
            Me.Points(i).Z = depth
            ' The integer spt widens to Double; SPT1, SPT2, SPT3 and REC of the new point keep
            ' zero.
            Me.Points(i).SPT = spt
            Me.Points(i).RQD = rqd
        End Sub

        ''' <summary>
        ''' Scales TopEL, WaterEL and every point depth by conversion.L, then optionally rounds
        ''' depths to BinaryResources.GetInt(2) places and elevations to conversion.h places.
        ''' </summary>
        Public Sub ConvertUnits(ByRef conversion As UnitConversions.UnitConversion, ByRef roundValues As Boolean)
            Dim i As Integer
            Dim j As Integer
            Dim lastIndex As Integer
            Dim k As Integer
            Me.TopEL *= conversion.L
            Me.WaterEL *= conversion.L
            If Me.Points IsNot Nothing Then
                i = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
                For j = BinaryResources.GetInt(1) To i
                    Me.Points(j).Z *= conversion.L
                Next
                ' Rounding comes after scaling for every point, so it applies to the converted
                ' depths; calling with roundValues False leaves full precision.
                If roundValues = True Then
                    lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
                    For k = BinaryResources.GetInt(1) To lastIndex
                        Me.Points(k).Z = Math.Round(Me.Points(k).Z, BinaryResources.GetInt(2))
                    Next
                End If
            End If

            If roundValues = True Then
                Me.TopEL = Math.Round(Me.TopEL, conversion.h)
                Me.WaterEL = Math.Round(Me.WaterEL, conversion.h)
            End If
        End Sub

        ''' <summary>
        ''' Returns the SPT of the point nearest to depth, clamping to the end points outside the
        ''' logged range; it assumes Points is non-empty and sorted by increasing Z.
        ''' </summary>
        Public Function GetSPTatDepth(ByRef depth As Double) As Double
            Dim lastIndex As Integer
            Dim midDepth As Double
            lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            ' Depths at or beyond the deepest point take that point's value, which is also why an
            ' exact match on the last depth never reaches the loop.
            If depth >= Me.Points(lastIndex).Z Then
                Return Me.Points(lastIndex).SPT
            End If
            ' Depths shallower than the point at index BinaryResources.GetInt(1) take that point's
            ' value.
            If depth < Me.Points(BinaryResources.GetInt(1)).Z Then
                Return Me.Points(BinaryResources.GetInt(1)).SPT
            End If
            ' With a single element, upper bound 0, there is no interval to search, so that
            ' point's value is returned.
            If lastIndex = 0 Then
                Return Me.Points(BinaryResources.GetInt(1)).SPT
            End If
            Dim loopTo As Integer = Me.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            For z As Integer = BinaryResources.GetInt(1) To loopTo
                ' The first interval whose two end depths bracket depth wins, so with repeated
                ' depths the earlier pair decides.
                If depth >= Me.Points(z).Z And depth <= Me.Points(z + BinaryResources.GetInt(0)).Z Then
                    ' midDepth is the sum of the two bracketing depths scaled by
                    ' BinaryResources.GetDouble(17); depths before it take the shallower point's
                    ' value and depths past it the deeper point's.
                    midDepth = BinaryResources.GetDouble(17) * (Me.Points(z).Z + Me.Points(z + BinaryResources.GetInt(0)).Z)
                    If depth < midDepth Then
                        Return Me.Points(z).SPT
                    End If
                    If depth > midDepth Then
                        Return Me.Points(z + BinaryResources.GetInt(0)).SPT
                    End If
                    ' An exact hit on midDepth takes the smaller of the two values, so a tie
                    ' resolves to the lower value.
                    If depth = midDepth Then
                        Return Math.Min(Me.Points(z + BinaryResources.GetInt(0)).SPT, Me.Points(z).SPT)
                    End If
                    ' If no interval brackets depth, for example when Points is not sorted, the
                    ' loop ends without a Return and VB hands back 0.0.
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Same lookup as GetSPTatDepth applied to RQD: clamp at the ends, nearest bracketing point
        ''' inside, smaller value on an exact midpoint, and 0.0 when no interval matches.
        ''' </summary>
        Public Function GetRQDatDepth(ByRef depth As Double) As Double
            Dim lastIndex As Integer
            Dim midDepth As Double
            lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            If depth >= Me.Points(lastIndex).Z Then
                Return Me.Points(lastIndex).RQD
            End If
            If depth < Me.Points(BinaryResources.GetInt(1)).Z Then
                Return Me.Points(BinaryResources.GetInt(1)).RQD
            End If
            If lastIndex = 0 Then
                Return Me.Points(BinaryResources.GetInt(1)).RQD
            End If
            Dim loopTo As Integer = Me.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            For z As Integer = BinaryResources.GetInt(1) To loopTo
                If depth >= Me.Points(z).Z And depth <= Me.Points(z + BinaryResources.GetInt(0)).Z Then
                    midDepth = BinaryResources.GetDouble(17) * (Me.Points(z).Z + Me.Points(z + BinaryResources.GetInt(0)).Z)
                    If depth < midDepth Then
                        Return Me.Points(z).RQD
                    End If
                    If depth > midDepth Then
                        Return Me.Points(z + BinaryResources.GetInt(0)).RQD
                    End If
                    If depth = midDepth Then
                        Return Math.Min(Me.Points(z + BinaryResources.GetInt(0)).RQD, Me.Points(z).RQD)
                    End If
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Same lookup as GetSPTatDepth applied to REC, with the same clamping, midpoint and
        ''' no-match rules.
        ''' </summary>
        Public Function GetRECatDepth(ByRef depth As Double) As Double
            Dim lastIndex As Integer
            Dim midDepth As Double
            lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            If depth >= Me.Points(lastIndex).Z Then
                Return Me.Points(lastIndex).REC
            End If
            If depth < Me.Points(BinaryResources.GetInt(1)).Z Then
                Return Me.Points(BinaryResources.GetInt(1)).REC
            End If
            If lastIndex = 0 Then
                Return Me.Points(BinaryResources.GetInt(1)).REC
            End If
            Dim loopTo As Integer = Me.Points.GetUpperBound(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
            For z As Integer = BinaryResources.GetInt(1) To loopTo
                If depth >= Me.Points(z).Z And depth <= Me.Points(z + BinaryResources.GetInt(0)).Z Then
                    midDepth = BinaryResources.GetDouble(17) * (Me.Points(z).Z + Me.Points(z + BinaryResources.GetInt(0)).Z)
                    If depth < midDepth Then
                        Return Me.Points(z).REC
                    End If
                    If depth > midDepth Then
                        Return Me.Points(z + BinaryResources.GetInt(0)).REC
                    End If
                    If depth = midDepth Then
                        Return Math.Min(Me.Points(z + BinaryResources.GetInt(0)).REC, Me.Points(z).REC)
                    End If
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Samples the SPT lookup at evenly spaced depths below topDepth and returns the smallest.
        ''' For topDepth 10, length 6 and divisions 3, stepLength is 2 and sample k lies at 10 + 2k,
        ''' reaching 16 at k = 3.
        ''' </summary>
        Public Function GetLowSPT(ByRef topDepth As Double, ByRef length As Double, ByRef divisions As Integer) As Double
            Dim stepLength As Double
            Dim values() As Double = New Double(divisions) {}
            Dim depths() As Double = New Double(divisions) {}
            stepLength = length / divisions
            Dim loopTo As Integer = divisions
            ' The arrays hold divisions + 1 elements, so any slot below BinaryResources.GetInt(1)
            ' keeps zero and still takes part in Array_FindMin.
            For k As Integer = BinaryResources.GetInt(1) To loopTo
                depths(k) = topDepth + k * stepLength
                values(k) = Me.GetSPTatDepth(depths(k))
            Next
            Return GeometryHelpers.Array_FindMin(values)
        End Function

        ''' <summary>
        ''' Same sampling as GetLowSPT but over the RQD lookup.
        ''' </summary>
        Public Function GetLowRQD(ByRef topDepth As Double, ByRef length As Double, ByRef divisions As Integer) As Double
            Dim stepLength As Double
            Dim values() As Double = New Double(divisions) {}
            Dim depths() As Double = New Double(divisions) {}
            stepLength = length / divisions
            Dim loopTo As Integer = divisions
            For k As Integer = BinaryResources.GetInt(1) To loopTo
                depths(k) = topDepth + k * stepLength
                values(k) = Me.GetRQDatDepth(depths(k))
            Next
            Return GeometryHelpers.Array_FindMin(values)
        End Function
        ''' <summary>
        ''' Same sampling as GetLowSPT but over the REC lookup.
        ''' </summary>
        Public Function GetLowREC(ByRef topDepth As Double, ByRef length As Double, ByRef divisions As Integer) As Double
            Dim stepLength As Double
            Dim values() As Double = New Double(divisions) {}
            Dim depths() As Double = New Double(divisions) {}
            stepLength = length / divisions
            Dim loopTo As Integer = divisions
            For k As Integer = BinaryResources.GetInt(1) To loopTo
                depths(k) = topDepth + k * stepLength
                values(k) = Me.GetRECatDepth(depths(k))
            Next
            Return GeometryHelpers.Array_FindMin(values)
        End Function


        ''' <summary>
        ''' Steps down from elevation in divisions equal steps, and at each step takes the SPT and
        ''' the soil at that elevation, estimates modulus and shear modulus, and forms a bearing
        ''' pressure of ParameterA times SPT times UnitFactor, then applies the Qmax cap and the
        ''' FHWA override. It returns the smallest pressure and passes back the averages and the SPT
        ''' of the last sample that fell below the threshold through ByRef arguments.
        ''' </summary>
        Public Function GetLowBearingPressure(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As StageSettings, ByRef boringData As BoringHelpers.Boring, ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeSet, ByRef bearing As SPT_Bearing_Analysis, ByRef elevation As Double, ByRef xPosition As Double, divisions As Double, length As Double, ByRef sideFlag As Boolean, ByRef recomputeStress As Boolean, ByRef averageModulus As Double, ByRef averageShearModulus As Double, ByRef lowSpt As Double, ByRef formula As FractionBuilder, ByRef codeType As Integer, ByRef averageEurRatio As Double, ByRef project As ProjectModel) As Double
            ' divisions arrives as Double and is converted with CInt, so a fractional value is
            ' rounded, while stepLength still uses the unrounded divisions.
            Dim count As Integer = CInt(divisions)
            Dim sptValues(count) As Double
            Dim depths(count) As Double
            Dim factors(count) As Double
            Dim pressures(count) As Double
            Dim stepLength As Double = length / divisions
            ' Depth is measured from the boring's top elevation, so depths(index) follows the same
            ' step as the soil lookup at elevation - index * stepLength.
            Dim startDepth As Double = boringData.EL(BinaryResources.GetInt(0)) - elevation
            Dim soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim sumModulus As Double
            Dim sumShearModulus As Double
            Dim sumEurRatio As Double
            ' Water level, pore pressure and vertical stress are first computed at the starting
            ' elevation; without recomputeStress every sample uses these starting values.
            Dim waterLevel As Double = FlowBoundaryHelpers.Water_EL(stageIndex, xPosition, section, BinaryResources.GetInt(1))
            Dim waterPressure As Double = FlowBoundaryHelpers.Water_U(stageIndex, section.Stages(stageIndex).WaterData, xPosition, elevation, section.ProjectInfo.UnitSystem, section.ProjectInfo, section)
            Dim verticalStress As Double = SurfaceCalculations.SVE(stageIndex, xPosition, elevation, waterLevel, waterPressure, boringData, BinaryResources.GetInt(1) <> 0, section.ProjectInfo.UnitSystem, soils, section, BinaryResources.GetInt(0) <> 0, sideFlag, codeSet, BinaryResources.GetInt(1) <> 0, project)

            Dim threshold As Double = BinaryResources.GetDouble(485)
            Dim fhwa As New FhwaCalculator

            ' lowSpt is ByRef; it keeps this starting value unless some sample's pressure falls
            ' below threshold.
            lowSpt = BinaryResources.GetDouble(3)
            For index As Integer = BinaryResources.GetInt(1) To count
                depths(index) = startDepth + index * stepLength
                sptValues(index) = Me.GetSPTatDepth(depths(index))
                ' The soil is looked up at each sample's own elevation, so a sample can pick up a
                ' different layer and therefore a different soil type for the factor arrays.
                soil = UnitConversions.SoilAt_XYZ(stageIndex, xPosition, elevation - index * stepLength, stage, boringData, soils, codeSet, BinaryResources.GetInt(1) <> 0, section, sideFlag, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                sumEurRatio += soil.EurRatio
                If recomputeStress And index > BinaryResources.GetInt(1) Then
                    waterPressure = FlowBoundaryHelpers.Water_U(stageIndex, section.Stages(stageIndex).WaterData, xPosition, elevation - index * stepLength, section.ProjectInfo.UnitSystem, section.ProjectInfo, section)
                    verticalStress = SurfaceCalculations.SVE(stageIndex, xPosition, elevation - index * stepLength, waterLevel, waterPressure, boringData, BinaryResources.GetInt(0) <> 0, section.ProjectInfo.UnitSystem, soils, section, BinaryResources.GetInt(0) <> 0, sideFlag, codeSet, BinaryResources.GetInt(1) <> 0, project)

                End If
                Dim modulus As Double = EarthPressure.SoilModel_ReturnE(soil, verticalStress, BinaryResources.GetInt(1) <> 0)
                ' When the stage estimates E from SPT, the soil-model modulus is replaced by one
                ' from the section's SPT record, at the depth below the general ground surface
                ' floored at BinaryResources.GetDouble(8), which is not necessarily this record.
                If stage.GeneralInfo.Soil_EstimateE_FromSPT = True Then
                    Dim surfaceIndex As Integer = BinaryResources.GetInt(1)
                    Dim surfaceDepth As Double = SurfaceCalculations.Y_SurfaceGeneral(surfaceIndex, xPosition, section)
                    surfaceDepth -= elevation
                    surfaceDepth = Math.Max(surfaceDepth, BinaryResources.GetDouble(8))
                    modulus = project.SptRecords(section.SPTindex).SetElasticityAtElevation(surfaceDepth, soil, verticalStress, codeSet)
                End If
                ' Shear modulus is derived from the modulus and soil.PoissonRatio with two
                ' resource constants; both sums feed the averages passed back after the loop.
                Dim shearModulus As Double = modulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + soil.PoissonRatio))
                sumModulus += modulus
                sumShearModulus += shearModulus
                factors(index) = bearing.ParameterA(soil.SoilType)
                ' Illustratively, a factor of 0.4, an SPT of 20 and a UnitFactor of 1 give a
                ' pressure of 8; the formula builder records the same three inputs rounded, so the
                ' report shows how the number arose.
                pressures(index) = factors(index) * sptValues(index) * bearing.UnitFactor
                formula.Add_ThreeParameterMultiply(TextDecoder.Decode("", 60758), TextDecoder.Decode("", 59395) & CStr(Math.Round(depths(index), BinaryResources.GetInt(2))), GeometryHelpers.ConfigTextOne, TextDecoder.Decode("", 60875), TextDecoder.Decode("", 58345), TextDecoder.Decode("", 57960), GeometryHelpers.ConfigTextOne, "", Math.Round(factors(index), BinaryResources.GetInt(2)), Math.Round(sptValues(index), BinaryResources.GetInt(2)), Math.Round(bearing.UnitFactor, BinaryResources.GetInt(15)), CStr(Math.Round(pressures(index), BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.Grade)
                ' The cap only applies when that soil type's flag is set and Qmax is below the
                ' computed value; with Qmax 6 the pressure of 8 above becomes 6.
                If bearing.CapQmaxFlag(soil.SoilType) AndAlso bearing.Qmax(soil.SoilType) < pressures(index) Then
                    formula.Add_SimpleEqual(TextDecoder.Decode("", 60758), TextDecoder.Decode("", 60186), CStr(Math.Round(bearing.Qmax(soil.SoilType), BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.Grade & TextDecoder.Decode("", 62135))
                    pressures(index) = bearing.Qmax(soil.SoilType)
                End If
                ' This override runs after the cap, so a pressure replaced by the FHWA calculation
                ' for the listed soil types is not limited by Qmax.
                If codeType = BinaryResources.GetInt(17) Then
                    If (soil.SoilType = BinaryResources.GetInt(1) Or soil.SoilType = BinaryResources.GetInt(3)) AndAlso soil.PercentFines >= BinaryResources.GetDouble(8) And soil.WellGradedPercent >= BinaryResources.GetDouble(8) Then
                        pressures(index) = fhwa.FHWA_DDpiles_Qbearing_N60_SandsSilts((sptValues(index)), CountryLookup.Project3D.GeneralInfo, soil)
                        formula.Add_SimpleEqual(TextDecoder.Decode("", 60758), TextDecoder.Decode("", 58836), CStr(Math.Round(pressures(index), BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.Grade & TextDecoder.Decode("", 58476))
                    End If
                End If
                ' Each qualifying sample overwrites lowSpt, so the deepest sample under threshold
                ' decides the value passed back.
                If pressures(index) < threshold Then
                    lowSpt = sptValues(index)
                End If
            Next
            ' The averages divide by count + BinaryResources.GetInt(0), the divisor shared by all
            ' three averages.
            averageModulus = sumModulus / (BinaryResources.GetInt(0) + count)
            averageShearModulus = sumShearModulus / (BinaryResources.GetInt(0) + count)
            averageEurRatio = sumEurRatio / (BinaryResources.GetInt(0) + count)
            ' Array_FindMin runs over the whole array, including any slot the loop did not fill.
            Return GeometryHelpers.Array_FindMin(pressures)

        End Function

        ''' <summary>
        ''' Largest SPT over the points from index BinaryResources.GetInt(1) on; the running value
        ''' starts at 0, so a record whose values are all negative reports 0, and Points must not be
        ''' Nothing.
        ''' </summary>
        Public Function MaxSPT() As Double
            Dim lastIndex As Integer
            Dim maxValue As Double
            lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim loopTo As Integer = lastIndex
            For index As Integer = BinaryResources.GetInt(1) To loopTo
                maxValue = Math.Max(maxValue, Me.Points(index).SPT)
            Next
            Return maxValue
        End Function

        ''' <summary>
        ''' Same scan as MaxSPT over RQD, with the same zero starting value.
        ''' </summary>
        Public Function MaxRQD() As Double
            Dim lastIndex As Integer
            Dim maxValue As Double
            lastIndex = Me.Points.GetUpperBound(BinaryResources.GetInt(1))
            Dim loopTo As Integer = lastIndex
            For index As Integer = BinaryResources.GetInt(1) To loopTo
                maxValue = Math.Max(maxValue, Me.Points(index).RQD)
            Next
            Return maxValue
        End Function

        ''' <summary>
        ''' Removes records(index) by copying each later record's contents into the slot before it
        ''' and dropping the last slot; a one-element array becomes Nothing whatever index is given.
        ''' </summary>
        Public Sub DeleteRecord(ByRef records() As BoringRecord, ByRef index As Integer)
            If records Is Nothing Then
                Exit Sub
            End If
            Dim lastIndex As Integer = records.GetUpperBound(BinaryResources.GetInt(1))
            If lastIndex = 0 Then
                records = Nothing
                Exit Sub
            End If
            Dim loopTo As Integer = lastIndex - BinaryResources.GetInt(0)
            For k As Integer = index To loopTo
                ' CopyTo overwrites the contents of the existing object in the earlier slot
                ' instead of moving references, so each remaining slot keeps its own object
                ' identity.
                records(k + BinaryResources.GetInt(0)).CopyTo(records(k))
            Next
            ' The last slot is dropped even when the loop did not run, for example when index is
            ' past the last shiftable slot.
            ReDim Preserve records(lastIndex - BinaryResources.GetInt(0))
        End Sub

        ''' <summary>
        ''' Returns soil.FrictionAngle unless Points has elements, in which case the SPT at depth,
        ''' floored at BinaryResources.GetDouble(16), goes through SetFrictionAtElevationSPT with
        ''' this record's hammer efficiency.
        ''' </summary>
        Public Function SetFrictionAtElevation(ByRef depth As Double, ByRef soil As EarthPressure.SoilLayer2, ByRef verticalStress As Double, ByRef codeSet As SoilCodeSet, ByRef method As Integer, ByRef flag As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef formula As FractionBuilder, ByRef sptUsed As Double, ByRef sptCorrected As Double, ByRef value As Double, Optional ByRef mode As Integer = 0) As Double
            Dim frictionAngle As Double = soil.FrictionAngle
            ' Enumerable.Count throws on a Nothing array, so Points must exist even when it is
            ' empty.
            If System.Linq.Enumerable.Count(Me.Points) <> 0 Then
                Dim spt As Double = Me.GetSPTatDepth(depth)
                spt = Math.Max(spt, BinaryResources.GetDouble(16))
                ' Both outputs start at the floored SPT; SetFrictionAtElevationSPT then sets
                ' sptUsed again from the same value, and value receives the efficiency-scaled
                ' count.
                sptUsed = spt
                sptCorrected = spt
                frictionAngle = Me.SetFrictionAtElevationSPT(depth, soil, verticalStress, codeSet, method, flag, info, formula, sptUsed, spt, value, mode, Me.nEfficiency)
            End If

            Return frictionAngle
        End Function

        ''' <summary>
        ''' Only for the two soil types from BinaryResources.GetInt(15) and GetInt(16) whose name or
        ''' description contains the decoded keyword: derives a cohesion from spt, converts its
        ''' units, applies the code factor and writes Cohesion, RockQu and Bond, passing the
        ''' cohesion back through cohesion; any other soil is left untouched.
        ''' </summary>
        Public Shared Sub SetEffectiveCohesionMudstonesEtc(ByRef soil As EarthPressure.SoilLayer2, ByRef spt As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef codeSet As SoilCodeSet, ByRef cohesion As Double)
            Dim value As Double = cohesion
            If soil.SoilType = BinaryResources.GetInt(15) Or soil.SoilType = BinaryResources.GetInt(16) Then
                If soil.Name.ToLower.Contains(TextDecoder.Decode("", 58815)) Or soil.Description.ToLower.Contains(TextDecoder.Decode("", 58815)) Then
                    ' The base value is scaled from spt by two resource constants and is in the
                    ' unit system of BinaryResources.GetInt(3), so it is converted only when the
                    ' project uses a different system.
                    value = spt * BinaryResources.GetInt(17) / BinaryResources.GetDouble(43)
                    If info.UnitSystem <> BinaryResources.GetInt(3) Then
                        value *= UnitConversions.DetermineUnitConvertorCohesion(BinaryResources.GetInt(3), info.UnitSystem)
                    End If
                    ' The cohesion code factor divides the value only when it differs from the
                    ' neutral constant, so a neutral factor skips the division.
                    If codeSet.Cases(BinaryResources.GetInt(1)).F_C <> BinaryResources.GetDouble(9) Then
                        value *= BinaryResources.GetDouble(9) / codeSet.Cases(BinaryResources.GetInt(1)).F_C
                    End If
                    soil.Cohesion = value
                    ' RockQu is a fixed multiple of the factored cohesion, and Bond starts equal
                    ' to it before its own unit scaling.
                    soil.RockQu = value * BinaryResources.GetDouble(11)
                    soil.Bond = value
                    If info.UnitSystem = BinaryResources.GetInt(0) Then
                        soil.Bond *= BinaryResources.GetDouble(4319)
                    End If
                    cohesion = soil.Cohesion
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only for soil type BinaryResources.GetInt(0): records the SPT at depth, estimates
        ''' undrained strength from it and divides by the code factor F_Su when that is not neutral;
        ''' for every other type the function ends without a Return and yields 0.0.
        ''' </summary>
        Function SetUndrainedStrengthAtElevation(ByRef depth As Double, ByRef soil As EarthPressure.SoilLayer2, ByRef verticalStress As Double, ByRef codeSet As SoilCodeSet, ByRef formula As FractionBuilder, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim spt As Double = Me.GetSPTatDepth(depth)
            If soil.SoilType = BinaryResources.GetInt(0) Then

                formula.Add_SimpleEqual(TextDecoder.Decode("", 62117), TextDecoder.Decode("", 63049), CStr(Math.Round(spt, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59897) & CStr(Math.Round(depth, BinaryResources.GetInt(2))) & info.Panel)
                Dim strength As Double = EarthPressure.Soil_EST_Su_Nspt_KSF(spt, info.UnitSystem, formula)
                ' The unfactored strength is kept so the formula line can show the value before
                ' and after the division.
                If codeSet.Cases(BinaryResources.GetInt(1)).F_Su <> BinaryResources.GetDouble(9) Then
                    Dim unfactored As Double = strength
                    strength /= CDbl(codeSet.Cases(BinaryResources.GetInt(1)).F_Su)
                    formula.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61021), TextDecoder.Decode("", 58212), TextDecoder.Decode("", 61021), TextDecoder.Decode("", 62383), "", TextDecoder.Decode("", 62715), TextDecoder.Decode("", 60114), "", CStr(Math.Round(strength, BinaryResources.GetInt(2))), info.Grade, Math.Round(unfactored, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(codeSet.Cases(BinaryResources.GetInt(1)).F_Su, BinaryResources.GetInt(2)))
                End If
                Return strength
            End If
        End Function

        ''' <summary>
        ''' Looks up the SPT at depth and hands it to the shared estimator, so the depth rules of
        ''' GetSPTatDepth carry into the modulus.
        ''' </summary>
        Public Function SetElasticityAtElevation(ByRef depth As Double, ByRef soil As EarthPressure.SoilLayer2, ByRef verticalStress As Double, ByRef codeSet As SoilCodeSet) As Double
            Dim spt As Double = Me.GetSPTatDepth(depth)
            Return SetElasticityAtElevationSPTvalue(spt, soil, verticalStress, codeSet)
        End Function

        ''' <summary>
        ''' Picks a modulus correlation by soil type; types without a case, and type 5 soils that
        ''' match no mudstone test, return soil.ElasticModulus unchanged. The correlations read the
        ''' global project unit system, not a parameter.
        ''' </summary>
        Public Shared Function SetElasticityAtElevationSPTvalue(ByRef spt As Double, ByRef soil As EarthPressure.SoilLayer2, ByRef verticalStress As Double, ByRef codeSet As SoilCodeSet) As Double
            Dim modulus As Double = soil.ElasticModulus
            Dim soilType As Integer = soil.SoilType
            Dim apolloniaModulus As Double
            Dim factor As Double
            Select Case soilType
                ' Type 0 takes the smaller of the Randolph and D'Apollonia estimates.
                Case 0
                    factor = BinaryResources.GetDouble(103)
                    Dim randolphModulus As Double = EarthPressure.Soil_EST_E_RandolphNSPT(spt, factor, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    apolloniaModulus = EarthPressure.Soil_EST_E_DApollonia1970(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    modulus = Math.Min(randolphModulus, apolloniaModulus)
                Case 3
                    modulus = EarthPressure.Soil_EST_E_BowlesSandGravel2(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 2
                    modulus = EarthPressure.Soil_EST_E_BowlesSiltySand(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    ' For fines strictly inside the range bounded by GetDouble(8) and
                    ' GetDouble(88), the Bowles value is blended with the Randolph value, weighted
                    ' by fines / GetDouble(88) and its complement from GetDouble(9).
                    If soil.PercentFines > BinaryResources.GetDouble(8) And soil.PercentFines < BinaryResources.GetDouble(88) Then
                        factor = BinaryResources.GetDouble(103)
                        Dim randolphModulus As Double = EarthPressure.Soil_EST_E_RandolphNSPT(spt, factor, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        EarthPressure.Soil_EST_E_DApollonia1970(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        modulus = modulus * (soil.PercentFines / BinaryResources.GetDouble(88)) + randolphModulus * (BinaryResources.GetDouble(9) - (soil.PercentFines / BinaryResources.GetDouble(88)))
                    End If
                Case 4
                    modulus = EarthPressure.Soil_EST_E_BowlesSandGravel1(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    ' A keyword match in name or description replaces the Bowles gravel value for
                    ' type 4 with the mudstone correlation.
                    If soil.Name.ToLower.Contains(TextDecoder.Decode("", 57897)) Or soil.Description.ToLower.Contains(TextDecoder.Decode("", 57897)) Then
                        modulus = EarthPressure.Soil_EST_E_Mudstone(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    End If
                Case 1
                    factor = BinaryResources.GetDouble(22)
                    modulus = EarthPressure.Soil_EST_E_RandolphNSPT(spt, factor, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 5
                    ' Type 5 also accepts a RockExactType match, and its description test does not
                    ' lower-case the text, unlike the name test.
                    If soil.Name.ToLower.Contains(TextDecoder.Decode("", 57897)) Or soil.RockExactType = BinaryResources.GetInt(2) Or soil.Description.Contains(TextDecoder.Decode("", 57897)) Then
                        modulus = EarthPressure.Soil_EST_E_Mudstone(spt, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    End If
            End Select
            Return modulus
        End Function

        ''' <summary>
        ''' Simpler estimator without the fines blend or mudstone tests; type 5 and any unlisted
        ''' type leave modulus at its default 0.0 instead of falling back to the soil's own modulus.
        ''' </summary>
        Public Function SetElasticityFromSPT(ByRef soilType As Integer, ByRef sptValue As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim modulus As Double
            Dim SPT As Double = sptValue
            Dim apolloniaModulus As Double
            Dim factor As Double
            Select Case soilType
                Case 0
                    factor = BinaryResources.GetDouble(103)
                    Dim randolphModulus As Double = EarthPressure.Soil_EST_E_RandolphNSPT(SPT, factor, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    apolloniaModulus = EarthPressure.Soil_EST_E_DApollonia1970(SPT, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    modulus = Math.Min(randolphModulus, apolloniaModulus)
                Case 3
                    modulus = EarthPressure.Soil_EST_E_BowlesSandGravel2(SPT, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 2
                    modulus = EarthPressure.Soil_EST_E_BowlesSiltySand(SPT, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 4
                    modulus = EarthPressure.Soil_EST_E_BowlesSandGravel1(SPT, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 1
                    factor = BinaryResources.GetDouble(22)
                    modulus = EarthPressure.Soil_EST_E_RandolphNSPT(SPT, factor, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 5
                    Exit Select
            End Select
            Return modulus
        End Function

        ''' <summary>
        ''' Sets kReese from soil.FrictionAngle for types 0, 2, 3 and 4, and e50 from
        ''' soil.UndrainedShearStrength for type 1; both are read as they stand, so the friction
        ''' angle or undrained strength must be set before this call. Type 5 and other types are
        ''' left unchanged.
        ''' </summary>
        Public Sub SetLateralAnalysisParametersAtElevation(ByRef soil As EarthPressure.SoilLayer2, ByRef unitSystem As Integer)
            Select Case soil.SoilType
                Case 0
                    soil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(soil.FrictionAngle, BinaryResources.GetDouble(8), unitSystem)
                Case 3
                    soil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(soil.FrictionAngle, BinaryResources.GetDouble(8), unitSystem)
                Case 2
                    soil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(soil.FrictionAngle, BinaryResources.GetDouble(8), unitSystem)
                Case 4
                    soil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(soil.FrictionAngle, BinaryResources.GetDouble(8), unitSystem)
                Case 1
                    soil.e50 = EarthPressure.Estimate_e50_FromSu(soil.UndrainedShearStrength, unitSystem)
                Case 5
            End Select
        End Sub

        ''' <summary>
        ''' Same removal as DeleteRecord with the arguments in the other order: later records'
        ''' contents shift one slot earlier through CopyTo, the last slot is dropped, and a
        ''' one-element array becomes Nothing.
        ''' </summary>
        Public Sub RemoveAt(ByRef index As Integer, ByRef records() As BoringRecord)
            If records Is Nothing Then
                Exit Sub
            End If
            Dim lastIndex As Integer = records.GetUpperBound(BinaryResources.GetInt(1))
            If lastIndex = 0 Then
                records = Nothing
                Exit Sub
            End If
            Dim j As Integer
            Dim loopTo As Integer = lastIndex - BinaryResources.GetInt(0)
            For j = index To loopTo
                records(j + BinaryResources.GetInt(0)).CopyTo(records(j))
            Next
            ReDim Preserve records(lastIndex - BinaryResources.GetInt(0))
        End Sub


        ''' <summary>
        ''' Estimates OCR from the SPT at depth with a floored vertical stress, sends the N1_60
        ''' value back through spt, and rescales OCR by originalStress / currentStress when the two
        ''' differ; the result is never below BinaryResources.GetDouble(9).
        ''' </summary>
        Public Function SetOCRatElevation(ByRef depth As Double, ByRef soil As EarthPressure.SoilLayer2, verticalStress As Double, ByRef spt As Double, ByRef currentStress As Double, ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ocr As Double
            Dim sptAtDepth As Double = Me.GetSPTatDepth(depth)
            spt = sptAtDepth
            ' The stress floor factor is scaled again when the global unit system is above
            ' BinaryResources.GetInt(0).
            Dim factor As Double = BinaryResources.GetDouble(245)
            If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(0) Then
                factor *= BinaryResources.GetDouble(448)
            End If
            Dim originalStress As Double = verticalStress
            ' verticalStress is ByVal, so the floor changes only the local copy used by the two
            ' estimates; originalStress keeps the unfloored value for the ratio.
            verticalStress = Math.Max(verticalStress, soil.UnitWeightDry * CountryLookup.GeneralInfo().Gap * factor)
            ocr = EarthPressure.Estimate_OCR_FrictionalSoils_Mayne_SPT(spt, soil, verticalStress, info)
            ' spt is replaced after the OCR estimate, so the OCR uses the raw lookup and the
            ' caller receives the corrected count.
            spt = EarthPressure.SPT_N1_60(soil, spt, verticalStress, info)
            If currentStress <> originalStress Then
                If currentStress > BinaryResources.GetDouble(8) And originalStress > BinaryResources.GetDouble(8) Then
                    ' For example, an originalStress of 100 and a currentStress of 50 double the
                    ' OCR, while a currentStress of 200 halves it.
                    ocr *= originalStress / currentStress
                End If
            End If
            ocr = Math.Max(ocr, BinaryResources.GetDouble(9))
            Return ocr
        End Function


        ''' <summary>
        ''' Averages SPT lookups at evenly spaced depths between fromDepth and toDepth, ignoring
        ''' values below BinaryResources.GetDouble(8); with no usable value it returns
        ''' BinaryResources.GetDouble(3).
        ''' </summary>
        Public Function GetAverageSPTfrom_EL1_To_EL2(ByRef boringData As BoringHelpers.Boring, ByRef fromDepth As Double, ByRef toDepth As Double) As Double
            Dim topElevation As Double = boringData.Layers(BinaryResources.GetInt(0)).EL
            Dim spt As Double
            Dim loopTo As Integer = BinaryResources.GetInt(16)
            Dim depth As Double
            Dim values As New List(Of Double)
            Dim average As Double
            For z As Integer = BinaryResources.GetInt(1) To loopTo
                ' With loopTo samples, sample z lies at fromDepth + (toDepth - fromDepth) * z /
                ' loopTo, so the last sample falls exactly on toDepth.
                depth = fromDepth + (toDepth - fromDepth) * z / loopTo
                ' The lookup argument is topElevation - depth, taken from the boring's layer data.
                spt = Me.GetSPTatDepth(topElevation - depth)
                If spt >= BinaryResources.GetDouble(8) Then
                    values.Add(spt)
                End If
            Next
            If values.Count = 0 Then
                Return BinaryResources.GetDouble(3)
            End If
            Dim loopTo1 As Integer = values.Count - BinaryResources.GetInt(0)
            For z As Integer = BinaryResources.GetInt(1) To loopTo1
                average += values(z)
            Next
            ' The sum runs over the indices from BinaryResources.GetInt(1) to Count -
            ' BinaryResources.GetInt(0), and the total is divided by the full Count of kept
            ' values.
            average /= values.Count
            Return average
        End Function

        ''' <summary>
        ''' Finds a record by name, first by case-insensitive equality and then, when doRobust is
        ''' True, among names that start with searchName; returns -1 for an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef records As List(Of BoringRecord), ByRef searchName As String, Optional doRobust As Boolean = True) As Integer
            Dim bestIndex As Double
            If records.Count = 0 Then
                Return -1
            End If
            Dim loopTo As Integer = records.Count - BinaryResources.GetInt(0)
            For index As Integer = BinaryResources.GetInt(1) To loopTo
                ' An exact match returns at once, so a full name always beats a longer name that
                ' merely starts with it.
                If records.Item(index).Name.ToLower = searchName.ToLower Then
                    Return index
                End If
            Next
            If doRobust = True Then
                Dim matches As New List(Of Integer)
                Dim loopTo1 As Integer = records.Count - BinaryResources.GetInt(0)
                For index As Integer = BinaryResources.GetInt(1) To loopTo1
                    If records.Item(index).Name.ToLower.StartsWith(searchName.ToLower) Then
                        matches.Add(index)
                    End If
                Next
                If matches.Count > BinaryResources.GetInt(1) Then
                    If matches.Count = BinaryResources.GetInt(0) Then
                        Return matches(BinaryResources.GetInt(1))
                    End If
                    bestIndex = matches(BinaryResources.GetInt(1))
                    Dim loopTo2 As Integer = matches.Count - BinaryResources.GetInt(0)
                    ' Among prefix matches, the record with the most points wins; only a strictly
                    ' larger count replaces the candidate, so ties keep the earlier match.
                    For j As Integer = BinaryResources.GetInt(0) To loopTo2
                        If System.Linq.Enumerable.Count(records.Item(matches(j)).Points) > System.Linq.Enumerable.Count(records.Item(CInt(bestIndex)).Points) Then
                            bestIndex = matches(j)
                        End If
                    Next
                    Return CInt(bestIndex)
                End If
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Flattens the header fields and every point into nested dictionaries for JSON; unlike the
        ''' XML writer, WaterEL and SequenceNumber are included, while HammerType is not.
        ''' </summary>
        Public Function CreateJSONDictionary() As Dictionary(Of String, Object)
            Try
                Dim jsonData As New Dictionary(Of String, Object)
                jsonData.Add(TextDecoder.Decode("", 57493), Me.Name)
                ' The date is formatted with a fixed decoded format string, not the culture
                ' default.
                jsonData.Add(TextDecoder.Decode("", 58621), Me.MyDate.ToString(TextDecoder.Decode("", 61460)))
                jsonData.Add(TextDecoder.Decode("", 62867), Me.MyOperator)
                jsonData.Add(TextDecoder.Decode("", 60567), Me.MyCompany)
                jsonData.Add(TextDecoder.Decode("", 59553), Me.WaterEL)
                jsonData.Add(TextDecoder.Decode("", 60710), Me.nEfficiency)
                jsonData.Add(TextDecoder.Decode("", 61132), Me.TopEL)
                jsonData.Add(TextDecoder.Decode("", 63248), Me.IsTexasCone)
                jsonData.Add(TextDecoder.Decode("", 61464), Me.SequenceNumber)
                Dim pointList As New List(Of Dictionary(Of String, Object))()
                ' A Nothing points array still yields an empty list under the points key, so
                ' consumers always find that key.
                If Me.Points IsNot Nothing Then
                    For Each point As SPT_Point In Me.Points
                        Dim pointDict As New Dictionary(Of String, Object)
                        pointDict.Add(TextDecoder.Decode("", 60794), point.Z)
                        pointDict.Add(TextDecoder.Decode("", 57928), point.SPT)
                        pointDict.Add(TextDecoder.Decode("", 63601), point.SPT1)
                        pointDict.Add(TextDecoder.Decode("", 61736), point.SPT2)
                        pointDict.Add(TextDecoder.Decode("", 62844), point.SPT3)
                        pointDict.Add(TextDecoder.Decode("", 59635), point.RQD)
                        pointDict.Add(TextDecoder.Decode("", 63263), point.REC)
                        pointList.Add(pointDict)
                    Next
                End If
                jsonData.Add(TextDecoder.Decode("", 61271), pointList)

                Return jsonData
            Catch ex As Exception
                ' Any failure returns a one-entry dictionary holding an error text and the
                ' exception message instead of throwing.
                Return New Dictionary(Of String, Object) From {{TextDecoder.Decode("", 57564), TextDecoder.Decode("", 63242) & ex.Message}}
            End Try
        End Function

        ''' <summary>
        ''' Piecewise estimate of plasticity index from SPT: a base value at or above the upper SPT
        ''' limit, a fixed value below the lower limit, and a linear decrease in between.
        ''' </summary>
        Public Function PlasticityIndexClaySPT(ByRef spt As Double) As Double
            Dim plasticityIndex As Double = BinaryResources.GetDouble(96)
            If spt < BinaryResources.GetDouble(195) And spt >= BinaryResources.GetDouble(11) Then
                ' At spt equal to GetDouble(195) the added term is zero, so the ramp meets the
                ' base value at its upper end.
                plasticityIndex = BinaryResources.GetDouble(96) + BinaryResources.GetDouble(316) * (BinaryResources.GetDouble(195) - spt) / BinaryResources.GetDouble(367)
            ElseIf spt < BinaryResources.GetDouble(11) Then
                plasticityIndex = BinaryResources.GetDouble(316)
            End If
            Return plasticityIndex
        End Function



        ' Hammer type properties
        Public HammerType As Integer = 0

        ''' <summary>
        ''' Draws SPT against elevation beside the section, sizing the horizontal axis from the
        ''' largest SPT; MyWidth is ByRef and comes back as 100 after it has sized the axis scale.
        ''' </summary>
        Public Sub DrawSPTgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef AddYtittle As Integer)
            ' Any error jumps to L0 and ends the drawing silently, leaving whatever was already
            ' drawn.
            On Error GoTo L0

            Dim MaxSPTvalue As Integer
            Dim SX() As Double
            Dim SY() As Double
            Dim UpperBound As Integer


            MaxSPTvalue = MaxSPT()
            ' Rounds the axis maximum up to the next multiple of ten above the largest SPT: 37
            ' gives 40, and 40 gives 50, so the top point never sits on the edge.
            MaxSPTvalue = Int(MaxSPTvalue / 10) * 10 + 10

            Dim MyGSS As GraphDrawing2.GraphSettings

            MyGSS.Xmax = MaxSPTvalue
            MyGSS.Xmin = 0
            MyGSS.MinValue = 10
            MyGSS.MaxValue = 5
            MyGSS.FramePen = New Pen(System.Drawing.Color.Black)
            MyGSS.FramePen.Width = 1
            MyGSS.ShowGrid = False
            MyGSS.MinorGridPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.MinorGridPen.Width = 1

            MyGSS.ZeroLinePen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.ZeroLinePen.Width = 1
            MyGSS.MajorGridPen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.MajorGridPen.Width = 1

            MyGSS.TickPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.TickPen.Width = 1

            MyGSS.SelectedIndex = 3
            MyGSS.ShowLegend = True

            MyGSS.PlotWidth = 8
            MyGSS.PlotHeight = 10

            MyGSS.ShowPoints = True
            MyGSS.Enabled = True

            MyGSS.ShowFill = True
            MyGSS.ShowBorder = True
            MyGSS.AutoScale = False
            MyGSS.Visible = False
            MyGSS.AbsoluteLabels = True
            MyGSS.ShowAxisNames = False

            MyGSS.DrawCurve = True

            ' Unit system 1 labels blows per foot, and any other system labels blows per 30 cm.
            If MyInfo.UnitSystem = 1 Then
                MyGSS.XLabel = "SPT N/ft"
            Else
                MyGSS.XLabel = "SPT N/30cm"
            End If


            MyGSS.YScale = SCLy

            MyGSS.ShowGrid = False

            MyGSS.ReverseXAxis = False


            MyGSS.Ymax = MyGS.Ymax
            MyGSS.Ymin = MyGS.Ymin

            MyGSS.HasCustomPosition = True

            ' The plot starts 100 pixels right of the section's left edge in the main graph's
            ' coordinates.
            Dim Xtemp As Integer = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100
            ' Width is a quarter of the scaled span from the section's left edge to its first
            ' anchor less 100 pixels, but not below 70: a span of 500 gives 100, and a span of 300
            ' gives 50, raised to 70.
            MyWidth = Math.Max(70, 0.25 * ((DS.Anchors3(0).X() - DS.ProjectInfo.Left) * MyGS.XScale - 100))
            Dim Yorigin As Integer = Yo + (MyInfo.Top - Ymax) * SCLy
            MyGSS.CustomPosition.X = Xtemp
            MyGSS.CustomPosition.Y = Yorigin

            MyGSS.XScale = MyWidth / (MyGSS.Xmax - MyGSS.Xmin)

            DrawXAxis(g, Xtemp, Yorigin - 40 - AddYtittle, MyGSS, MyFontTitle, MyFont)
            MyWidth = 100

            UpperBound = Me.Points.GetUpperBound(0)
            ReDim SX(UpperBound)
            ReDim SY(UpperBound)

            ' Every point, index 0 included, is plotted, and depth Z becomes a plotted value of
            ' Ymax - Z.
            For i = 0 To UpperBound

                SY(i) = Ymax - Me.Points(i).Z
                SX(i) = Me.Points(i).SPT
            Next

            Draw_NewSingleArrayGraph(g, SX, SY, 1, MyGSS, DrawResultsSettings(35), MyGSS.XScale, Xtemp, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MyGSS, 2, MyFont)
L0:
        End Sub

        ''' <summary>
        ''' Draws RQD against elevation beside the section on a fixed percentage axis, plotting only
        ''' points with positive RQD; it shares the SPT graph's layout except that the axis sits
        ''' higher.
        ''' </summary>
        Public Sub DrawRQDgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef AddYtittle As Integer)
            On Error GoTo L0

            Dim MaxSPTvalue As Integer = 100
            Dim SX() As Double
            Dim SY() As Double
            Dim UpperBound As Integer


            ' The fixed maximum of 100 rounds up by the same rule to 110.
            MaxSPTvalue = Int(MaxSPTvalue / 10) * 10 + 10


            Dim MyGSS As GraphDrawing2.GraphSettings

            MyGSS.Xmax = MaxSPTvalue
            MyGSS.Xmin = 0
            MyGSS.MinValue = 25
            MyGSS.MaxValue = 5
            MyGSS.FramePen = New Pen(System.Drawing.Color.Black)
            MyGSS.FramePen.Width = 1
            MyGSS.ShowGrid = False
            MyGSS.MinorGridPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.MinorGridPen.Width = 1

            MyGSS.ZeroLinePen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.ZeroLinePen.Width = 1
            MyGSS.MajorGridPen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.MajorGridPen.Width = 1

            MyGSS.TickPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.TickPen.Width = 1

            MyGSS.SelectedIndex = 3
            MyGSS.ShowLegend = True

            MyGSS.PlotWidth = 8
            MyGSS.PlotHeight = 10

            MyGSS.ShowPoints = True
            MyGSS.Enabled = True

            MyGSS.ShowFill = True
            MyGSS.ShowBorder = True
            MyGSS.AutoScale = False
            MyGSS.Visible = False
            MyGSS.AbsoluteLabels = True
            MyGSS.ShowAxisNames = False

            MyGSS.DrawCurve = True

            MyGSS.XLabel = "RQD (%)"

            MyGSS.YScale = SCLy

            MyGSS.ShowGrid = False

            MyGSS.ReverseXAxis = False
            MyGSS.Ymax = MyGS.Ymax
            MyGSS.Ymin = MyGS.Ymin

            MyGSS.HasCustomPosition = True

            Dim Xtemp As Integer = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100
            MyWidth = Math.Max(70, 0.25 * ((DS.Anchors3(0).X() - DS.ProjectInfo.Left) * MyGS.XScale - 100))
            Dim Yorigin As Integer = Yo + (MyInfo.Top - Ymax) * SCLy
            MyGSS.CustomPosition.X = Xtemp
            MyGSS.CustomPosition.Y = Yorigin

            MyGSS.XScale = MyWidth / (MyGSS.Xmax - MyGSS.Xmin)

            ' The axis is drawn 80 pixels above the origin, compared with 40 for the SPT graph, so
            ' the two axes do not overlap when both are shown.
            DrawXAxis(g, Xtemp, Yorigin - 80 - AddYtittle, MyGSS, MyFontTitle, MyFont)

            MyWidth = 100


            ' Points with RQD of zero or less are skipped, so when none qualify SX and SY stay
            ' Nothing and the On Error handler catches any failure from drawing them.
            UpperBound = -1
            For i = 0 To Me.Points.GetUpperBound(0)

                If Points(i).RQD > 0 Then
                    UpperBound += 1
                    ReDim Preserve SX(UpperBound)
                    ReDim Preserve SY(UpperBound)
                    SY(UpperBound) = Ymax - Me.Points(i).Z
                    SX(UpperBound) = Me.Points(i).RQD
                End If
            Next

            Draw_NewSingleArrayGraph(g, SX, SY, 1, MyGSS, DrawResultsSettings(43), MyGSS.XScale, Xtemp, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MyGSS, 2, MyFont)
L0:
        End Sub

        ''' <summary>
        ''' Appends one BoringRecord per column of a tab-separated file to SPR: the first line holds
        ''' the names in columns 1 onward, and each later line holds a depth in column 0 followed by
        ''' that depth's SPT for each boring.
        ''' </summary>
        Public Sub ImportFromTabFile(ByRef nFile As Integer, ByRef FName As String, ByRef SPR() As BoringRecord)
            Dim A() As String
            Dim n As Integer
            Dim eee As Integer
            Dim iRADD As Integer
            Dim iadd As Integer
            Dim iou As Integer
            Dim j As Integer

            ' Closes the file number first so a handle still open from earlier does not make
            ' FileOpen fail.
            FileClose(nFile)
            'open file and continue here
            On Error GoTo L0
            FileOpen(nFile, FName, OpenMode.Input)
            n = -1
            iou = -1
            ' iou is the current upper bound of SPR, or -1 when it is Nothing, so the new records
            ' land right after the existing ones.
            If SPR IsNot Nothing Then iou = SPR.GetUpperBound(0)
            Do While EOF(nFile) = False

                A = LineInput(nFile).Split(vbTab)
                If n = -1 Then 'read ID line
                    eee = A.Count - 1
                    ' For example, with three existing records (upper bound 2) and a header of
                    ' four columns, eee is 3 and SPR grows to upper bound 5, with new records in
                    ' slots 3 to 5.
                    ReDim Preserve SPR(eee + iou)
                    For j = 1 To eee
                        iadd = j + iou
                        SPR(iadd) = New BoringRecord
                        SPR(iadd).Name = A(j)
                        ' Each imported record starts at efficiency 70, today's date and no
                        ' points, whatever the file holds.
                        SPR(iadd).nEfficiency = 70
                        SPR(iadd).MyDate = Today
                        SPR(iadd).Points = Nothing
                    Next

                Else
                    For j = 1 To eee
                        iadd = j + iou
                        ' A "-" cell means that boring has no value at this depth, so nothing is
                        ' appended for it.
                        If A(j) <> "-" Then
                            iRADD = -1
                            If SPR(iadd).Points IsNot Nothing Then
                                iRADD = SPR(iadd).Points.GetUpperBound(0)
                            End If
                            iRADD += 1
                            ReDim Preserve SPR(iadd).Points(iRADD)
                            ' Points are appended in file order, so the file must list depths in
                            ' increasing order for the depth lookups to work.
                            SPR(iadd).Points(iRADD).Z = CDbl(A(0))
                            SPR(iadd).Points(iRADD).SPT = CDbl(A(j))

                        End If
                    Next

                End If
                n += 1
            Loop

' Reached both at the end of the file and after any error, for example a short line or a
' non-numeric cell, so records and points read before the error are kept and the file is always
' closed.
L0:
            FileClose(nFile)
        End Sub

        ''' <summary>
        ''' Estimates a friction angle from the SPT count nn1 by the method in EQ_TYPE1, then
        ''' applies the mudstone table and the user friction factor; types 1 and 5 skip the methods,
        ''' and if MySVE is not positive only the SPT line is recorded and the soil's own angle is
        ''' returned. IsRad selects radians or degrees for the result.
        ''' </summary>
        Public Shared Function SetFrictionAtElevationSPT(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef EQ_TYPE1 As Integer, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef N60 As Double, ByRef nn1 As Double, ByRef N60_NoDepthCorr As Double, ByRef AnalysisMethodTYP As Integer, Optional ByRef nEfficiency As Double = 70) As Double
            Dim FR As Double = MySL.FrictionAngle
            ' N60 passes back the raw count, and N60_NoDepthCorr passes back the efficiency-scaled
            ' count.
            N60 = nn1

            Dim EQ_TYPE As Integer = EQ_TYPE1
            ' There is no Case 7 in the Select below, so a type 4 soil with zero cohesion under
            ' analysis method 7 falls to Case Else and keeps MySL.FrictionAngle before the later
            ' steps.
            If AnalysisMethodTYP = 7 Then
                If MySL.SoilType = 4 AndAlso MySL.Cohesion = 0 Then
                    If EQ_TYPE > 0 Then
                        EQ_TYPE = 7
                    End If
                End If
            End If
            ' Rescales the count to 60 percent energy: 30 blows at efficiency 70 give 30 * 70 / 60
            ' = 35.
            N60_NoDepthCorr = nn1 * nEfficiency / 60

            If MySL.SoilType <> 1 And MySL.SoilType <> 5 Then
                MyXL.Add_SimpleEqual("N", "SPT", Math.Round(nn1, 3), " at depth " & CStr(Math.Round(MyDepth1, 3)) & MOD_3D_Project.GeneralInfo.UnitL)
                If MySVE > 0 Then

                    Select Case EQ_TYPE
                        Case 1
                            Dim Temp2 As Double = 100

                            ' The reference value of 100 is converted by the SectionModulus ratio
                            ' unless the unit system is 2; case 3 below passes 100 without this
                            ' conversion.
                            If MyI.UnitSystem <> 2 Then
                                Temp2 = Temp2 * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                            End If

                            Dim N60corr As Double = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp2, MyXL)

                            FR = EstimateFrictionFromSPT(N60corr, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad)


                        Case 2
                            FR = MODsoils.EstimateFrictionFromSPT_Ftc(nn1, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad, MyXL)

                        Case 3
                            Dim Temp1_Energy_ratio_outPercent As Double = 100
                            Dim N60corr As Double
                            N60corr = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp1_Energy_ratio_outPercent, MyXL)
                            FR = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N60corr, IsRad, MyXL)
                        Case 4 'estimate strength from grain size and angulirity
                            FR = MODsoils.Soil_EST_FR_Sand_Nspt(nn1)
                            ' Type 2 soils get 85 percent of the correlation angle, and the degree
                            ' result is converted to radians only when IsRad is set.
                            If MySL.SoilType = 2 Then
                                FR *= 0.85
                            End If
                            If IsRad Then
                                FR = FR * (Math.PI / 180)
                            Else


                            End If
                        Case 5
                            Dim FR1 = MODsoils.Soil_EST_FR_Sand_Nspt(nn1)
                            If MySL.SoilType = 2 Then
                                FR1 *= 0.85
                            End If
                            If IsRad Then
                                FR1 = FR1 * (Math.PI / 180)
                            End If

                            Dim Temp1_Energy_ratio_outPercent As Double = 100
                            Dim N60corr As Double = MODsoils.Soil_EST_N60_LiaoWhitman(nn1, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, Temp1_Energy_ratio_outPercent, MyXL)
                            Dim FR2 As Double = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N60corr, IsRad, MyXL)

                            ' The blend moves from the smaller angle toward the larger by the
                            ' weight: angles of 30 and 35 give 30 + 0.4 * 5 = 32.
                            Dim weight As Double = 0.4 'depending on weight put 0 for 100% min value, 1 for 100% max value of 2 params
                            FR = Math.Min(FR2, FR1) + weight * Math.Abs(FR2 - FR1)
                        Case 6
                            ' This method receives Not IsRad and the count without depth
                            ' correction, unlike the other cases.
                            FR = MODsoils.Estimate_IGM_FrictionAngle_FHWA_1999(N60_NoDepthCorr, MySVE, MOD_3D_Project.Project3D.GeneralInfo, Not IsRad)
                        Case Else

                    End Select


                    ' A keyword match on a type 4 or 5 soil replaces the method's result with a
                    ' value read from the SPT-to-angle table, converted to radians when IsRad is
                    ' set.
                    If (MySL.SoilType = 4 Or MySL.SoilType = 5) AndAlso (MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone")) Then
                        Dim SPTx() As Double = {0, 50, 100, 150, 10000}
                        Dim Fx() As Double = {15, 17.5, 22, 25, 25}

                        Dim FRnew As Double
                        ' Find_VALatX writes FRnew and the angle changes only when it returns
                        ' True, so a failed lookup keeps the earlier angle.
                        If Find_VALatX(SPTx, Fx, nn1, FRnew, 0) Then
                            FR = FRnew
                            If IsRad Then
                                FR = ToRadians(FR)
                            End If
                        End If

                    End If


                    ' align friction based on user:
                    If tempUserCode.Cases(0).F_Fr = 1 Then
                        'do nothing 
                    ElseIf tempUserCode.Cases(0).F_Fr > 0 Then
                        ' A factor of 1 leaves the angle as it is; any other positive factor
                        ' reduces tan of the angle, for example 30 degrees with a factor of 1.25
                        ' gives atan(0.577 / 1.25), about 24.8 degrees.
                        Dim FT As Double = FR
                        Dim convert_DEGRAD As Double = 1
                        If Not IsRad Then
                            FT = FR * Math.PI / 180
                            convert_DEGRAD = 180 / Math.PI
                        End If

                        ' Degrees are turned into radians for the tangent and back again, so FR
                        ' leaves this step in the same unit it came in with.
                        FR = Math.Atan(Math.Tan(FT) / tempUserCode.Cases(0).F_Fr) * convert_DEGRAD

                    End If
                End If
            ElseIf MySL.SoilType = 5 AndAlso (MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone")) Then
                ' Mudstone of type 5 gets the same table value even though it skipped the method
                ' selection, and regardless of MySVE.
                Dim SPTx() As Double = {0, 50, 100, 150, 10000}
                Dim Fx() As Double = {15, 17.5, 22, 25, 25}

                Dim FRnew As Double
                If Find_VALatX(SPTx, Fx, nn1, FRnew, 0) Then
                    FR = FRnew
                    If IsRad Then
                        FR = ToRadians(FR)
                    End If
                End If

            End If



            ' Type 1 soils, and soils that match no branch, return MySL.FrictionAngle unchanged.
            Return FR
        End Function
    End Class

    ''' <summary>
    ''' Gathers SPT statistics per soil from the records that design sections point to.
    ''' </summary>
    Public Class SoilSptAveraging
        ''' <summary>
        ''' For every SPT record used by a section without a CPT index, maps each point to the soil
        ''' of the boring layer at its elevation and accumulates count, sum, minimum and maximum;
        ''' soils with enough samples then get nSPTmin, nSPTmax and the mean nSPT.
        ''' </summary>
        Public Shared Sub AssignSPTaveragesToSoil(ByRef project As ProjectModel, ByRef soils As List(Of EarthPressure.SoilLayer2))
            ' With no SPT records the soils are left unchanged.
            If project.SptRecords Is Nothing OrElse project.SptRecords.Count = 0 Then
                Exit Sub
            End If
            Dim usedIndices As New List(Of Integer)
            Dim lastRecord As Integer = project.SptRecords.Count - BinaryResources.GetInt(0)
            Dim lastSoil As Integer = soils.Count - BinaryResources.GetInt(0)
            ' Each PointF is used as a pair, X counting samples and Y summing SPT, so the sums are
            ' kept in single precision.
            Dim sums(lastSoil) As PointF
            Dim minima(lastSoil) As Double
            Dim maxima(lastSoil) As Double
            ' Minima and maxima start at BinaryResources.GetDouble(3), and values below
            ' BinaryResources.GetDouble(8) are treated as unset, so the first real sample replaces
            ' them.
            GeometryHelpers.ArraySetVal(minima, BinaryResources.GetDouble(3))
            GeometryHelpers.ArraySetVal(maxima, BinaryResources.GetDouble(3))
            For Each section As SummaryTableBuilder.DesignSection In project.DesignSections
                ' Sections with a CPT index take no part, and the SPT index must lie within the
                ' record list.
                If section.CPTindex < BinaryResources.GetInt(1) And section.SPTindex >= BinaryResources.GetInt(1) Then
                    If section.SPTindex <= lastRecord Then
                        ' A record shared by several sections is counted once, and the first such
                        ' section's boring decides which layering maps its points to soils.
                        If (Not usedIndices.Contains(section.SPTindex)) Then
                            usedIndices.Add(section.SPTindex)
                            Dim boringData As BoringHelpers.Boring = project.Borings(section.BoringIndex)
                            Dim topElevation As Double = boringData.EL(BinaryResources.GetInt(0))
                            Dim record As BoringRecord = project.SptRecords(section.SPTindex)
                            If record.Points IsNot Nothing Then
                                Dim loopTo As Integer = record.Points.GetUpperBound(BinaryResources.GetInt(1))
                                For tt As Integer = BinaryResources.GetInt(1) To loopTo
                                    ' Point depths become elevations below the boring's top
                                    ' elevation before the layer lookup.
                                    Dim layerIndex As Integer = boringData.LayerIndexAtEL(topElevation - record.Points(tt).Z)
                                    ' Negative-index layers and SPT values below
                                    ' BinaryResources.GetDouble(8) are skipped, so they affect
                                    ' neither the count nor the extremes.
                                    If record.Points(tt).SPT >= BinaryResources.GetDouble(8) And layerIndex >= BinaryResources.GetInt(0) Then
                                        Dim soilIndex As Integer = boringData.MyLayerIndex(layerIndex)
                                        sums(soilIndex).X += BinaryResources.GetFloat(0)
                                        sums(soilIndex).Y = CSng(sums(soilIndex).Y + record.Points(tt).SPT)
                                        If minima(soilIndex) < BinaryResources.GetDouble(8) Then
                                            minima(soilIndex) = record.Points(tt).SPT
                                        Else
                                            minima(soilIndex) = Math.Min(minima(soilIndex), record.Points(tt).SPT)
                                        End If
                                        If maxima(soilIndex) < BinaryResources.GetDouble(8) Then
                                            maxima(soilIndex) = record.Points(tt).SPT
                                        Else
                                            maxima(soilIndex) = Math.Max(maxima(soilIndex), record.Points(tt).SPT)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
            For z As Integer = BinaryResources.GetInt(0) To lastSoil
                ' A soil needs a set minimum and a sample count above
                ' BinaryResources.GetFloat(20); a NaN sum also leaves it untouched.
                If minima(z) >= BinaryResources.GetDouble(8) And sums(z).X > BinaryResources.GetFloat(20) Then
                    Dim total As Double = sums(z).Y
                    If Not Double.IsNaN(total) Then
                        soils(z).nSPTmin = minima(z)
                        soils(z).nSPTmax = maxima(z)
                        ' The mean is the single-precision sum divided by the sample count.
                        soils(z).nSPT = total / sums(z).X
                    End If
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One SPT reading; being a structure, copies made by Clone, ReDim Preserve or assignment are
    ''' independent of the original.
    ''' </summary>
    Public Structure SPT_Point
        ''' <summary>
        ''' Depth below the boring top; the lookups compare it with depth, and the graphs plot it as
        ''' Ymax - Z.
        ''' </summary>
        Public Z As Double
        Public SPT As Double
        ''' <summary>
        ''' SPT1, SPT2 and SPT3 are integers, read with CInt and written with CStr, and are not used
        ''' by the lookups or the estimators in this module.
        ''' </summary>
        Public SPT1 As Integer
        Public SPT2 As Integer
        Public SPT3 As Integer
        Public RQD As Double
        Public REC As Double
    End Structure
End Module
