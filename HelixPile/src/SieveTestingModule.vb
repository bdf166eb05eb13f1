''' <summary>
''' Holds the raw readings of a particle-size sieve test, writes them to XML and reads them back,
''' and supplies lookup lists of standard sieves. SieveTestRawData owns the test-level weights and
''' water-content readings plus an ordered list of SieveLineData rows. Its WriteToXML and ReadXML
''' hand each row to the SieveLineData methods of the same name, so one SIEVE_TEST_RAW_DATA element
''' nests one SIEVE element per row. ReadXML clears the row list before refilling it, while scalar
''' fields missing from the XML keep the values the instance already had. CopyTo and Clone build
''' separate row lists, so a copy can be edited without touching its source. StandardSieve has two
''' shared builders that clear and refill a caller's list, and a case-insensitive name lookup over
''' such a list.
''' </summary>
Module SieveTestingModule

    ''' <summary>
    ''' Test-level record. The Double, Integer and Boolean fields are always serialized. Each Object
    ''' field is optional: Nothing means not recorded, so its element is left out on write and is
    ''' simply absent on read.
    ''' </summary>
    Public Class SieveTestRawData

        Public Const MethodNone As Integer = 0
        Public Const MethodStandard As Integer = 1

        ' 对于一般的土壤试验，可以在下面的集合中加入任意多个筛子的信息，包括编号、孔径、名称等；但在开展Reprocessing的颗分试验中，只包含细粒筛份
        Public Lines As New List(Of SieveLineData)

        ' 面向Re-processing的筛分隐藏信息
        Public Wt_Total_Spec As Double            ' 被控产品总重
        ''' <summary>
        ''' Written and read as a required number. CDbl on read throws if the element text is empty
        ''' or is not numeric in the current culture.
        ''' </summary>
        Public Wt_Passing_Split_Sieve As Double  ' 通过分样筛的土重 - 利用这个土重曾计算每一级筛子通过的百分比
        ''' <summary>
        ''' Object rather than Double lets Nothing mark a missing reading. After ReadXML it holds
        ''' the element text as a String, not a number, so callers must convert it before doing
        ''' arithmetic.
        ''' </summary>
        Public Wt_Fines_Tested As Object    ' 这个不是必须的
        Public Size_Split_Sieve As Object   ' 用于记录分样筛的尺寸 
        Public Wt_Sieving_Tare_Coarse As Object      ' 记录用于进行粗颗粒筛分的底盘重
        Public Wt_Sieving_Tare_Fine As Object  ' 记录用于进行细颗粒筛分的底盘重
        ''' <summary>
        ''' Round-tripped through WEIGH_METHOD with CStr and CInt, so any Integer survives, not only
        ''' the two constants declared above.
        ''' </summary>
        Public Weighing_Method As Integer
        ''' <summary>
        ''' The three coarse WC_ weights are optional Object readings. Water_Content_Coarse is a
        ''' Double and is always written, even when these are Nothing, so its default of 0 appears
        ''' in the XML.
        ''' </summary>
        Public WC_Wt_Wet_Coarse As Object
        Public WC_Wt_Dry_Coarse As Object
        Public WC_Wt_Tare_Coarse As Object
        Public Water_Content_Coarse As Double
        ''' <summary>
        ''' The fine-fraction water-content group mirrors the coarse one, except that
        ''' Water_Content_Fine is also an Object and is left out of the XML when Nothing.
        ''' </summary>
        Public WC_Wt_Wet_Fine As Object
        Public WC_Wt_Dry_Fine As Object
        Public WC_Wt_Tare_Fine As Object
        Public Water_Content_Fine As Object  ' 这几个量依然属于 re-processing的隐藏信息
        ''' <summary>
        ''' Booleans are serialized by CStr as True or False and parsed back with CBool, so these
        ''' two text forms round-trip.
        ''' </summary>
        Public Coarse_Sieved_Wet As Boolean ' 粗颗粒筛分是否是湿筛的
        Public IsSplitSample As Boolean '是否为分样试验

        ''' <summary>
        ''' Emits one SIEVE_TEST_RAW_DATA element carrying the ID attribute, the test-level values
        ''' and then one SIEVE child per row in Lines order. The writer must already be open at a
        ''' point where an element may start. The element is closed again before return, so the
        ''' method can be called once per test on the same writer. Numbers go through CStr, which
        ''' uses the current culture, so ReadXML must run under a matching culture to parse them
        ''' back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            ' Starts at -1 so the first increment yields 0; three rows get ORD values 0, 1 and 2.
            Dim liner = -1

            ' 把被控产品总重，分样筛，用于筛分限制的粗颗粒筛子，和用于筛分的细颗粒筛子
            w.WriteStartElement("SIEVE_TEST_RAW_DATA")
            ' ID is written exactly as given, but ReadXML does not read it back, so the caller is
            ' responsible for matching it to a test.
            w.WriteAttributeString("ID", ID)
            ' Required values are written unconditionally and optional Object values only when
            ' set. ReadXML matches elements by name, not position, so it does not depend on this
            ' order.
            w.WriteElementString("WT_TOTAL_SPEC", CStr(Wt_Total_Spec))
            w.WriteElementString("WT_PASSING_SPLIT_SIEVE", CStr(Wt_Passing_Split_Sieve))


            If Wt_Fines_Tested IsNot Nothing Then
                w.WriteElementString("WT_FINES_TESTED", CStr(Wt_Fines_Tested))
            End If
            If Size_Split_Sieve IsNot Nothing Then
                w.WriteElementString("SPLIT_SIEVE_SIZE", CStr(Size_Split_Sieve))
            End If
            If Wt_Sieving_Tare_Coarse IsNot Nothing Then
                w.WriteElementString("TARE_WT_SIEVING_COARSE", CStr(Wt_Sieving_Tare_Coarse))
            End If
            If Wt_Sieving_Tare_Fine IsNot Nothing Then
                w.WriteElementString("TARE_WT_SIEVING_FINE", CStr(Wt_Sieving_Tare_Fine))
            End If
            w.WriteElementString("WEIGH_METHOD", CStr(Weighing_Method))
            If WC_Wt_Wet_Coarse IsNot Nothing Then
                w.WriteElementString("WC_WT_WET_COARSE", CStr(WC_Wt_Wet_Coarse))
            End If
            If WC_Wt_Dry_Coarse IsNot Nothing Then
                w.WriteElementString("WC_WT_DRY_COARSE", CStr(WC_Wt_Dry_Coarse))
            End If
            If WC_Wt_Tare_Coarse IsNot Nothing Then
                w.WriteElementString("WC_WT_TARE_COARSE", CStr(WC_Wt_Tare_Coarse))
            End If
            ' Always written as a number, unlike Water_Content_Fine, which is skipped when
            ' Nothing.
            w.WriteElementString("WATER_CONTENT_COARSE", CStr(Water_Content_Coarse))
            If WC_Wt_Wet_Fine IsNot Nothing Then
                w.WriteElementString("WC_WT_WET_FINE", CStr(WC_Wt_Wet_Fine))
            End If
            If WC_Wt_Dry_Fine IsNot Nothing Then
                w.WriteElementString("WC_WT_DRY_FINE", CStr(WC_Wt_Dry_Fine))
            End If
            If WC_Wt_Tare_Fine IsNot Nothing Then
                w.WriteElementString("WC_WT_TARE_FINE", CStr(WC_Wt_Tare_Fine))
            End If
            If Water_Content_Fine IsNot Nothing Then
                w.WriteElementString("WATER_CONTENT_FINE", CStr(Water_Content_Fine))
            End If
            w.WriteElementString("IS_COARSE_SIEVED_WET", CStr(Coarse_Sieved_Wet))
            w.WriteElementString("IS_SPLIT_SAMPLE", CStr(IsSplitSample))


            ' Rows are written in list order, and ReadXML rebuilds Lines in document order, so a
            ' round trip keeps the sequence the caller built.
            For Each sd As SieveLineData In Lines
                liner += 1
                ' The Integer ordinal is converted to the String parameter. SieveLineData.ReadXML
                ' ignores the resulting ORD attribute, so it only labels the rows in the file.
                sd.WriteToXML(w, liner)
            Next

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of a SIEVE_TEST_RAW_DATA element, not the element itself, and
        ''' dispatches on each node's LocalName. Unknown names, comment nodes and whitespace nodes
        ''' fall through the Select untouched. Fields whose element is absent keep their current
        ''' values. If an element appears twice, the later one overwrites the earlier one.
        ''' </summary>
        Public Sub ReadXML(ByRef xmlNodes As System.Xml.XmlNodeList)
            Dim nod As System.Xml.XmlNode

            ' Only the row list is reset. Reading the same XML twice therefore gives the same rows
            ' instead of duplicates, while other fields are simply overwritten.
            Lines.Clear()
            For Each nod In xmlNodes
                Select Case nod.LocalName
                    Case "WT_TOTAL_SPEC"
                        ' CDbl throws on empty or non-numeric text, so a blank required element
                        ' stops the read partway, with earlier fields already assigned.
                        Wt_Total_Spec = CDbl(nod.InnerText)
                    Case "WT_PASSING_SPLIT_SIEVE"
                        Wt_Passing_Split_Sieve = CDbl(nod.InnerText)
                    Case "WT_FINES_TESTED"
                        ' Optional values are kept as raw element text. An empty element becomes
                        ' an empty String rather than Nothing, so a later WriteToXML writes it out
                        ' again.
                        Wt_Fines_Tested = nod.InnerText
                    Case "SPLIT_SIEVE_SIZE"
                        Size_Split_Sieve = nod.InnerText
                    Case "TARE_WT_SIEVING_COARSE"
                        Wt_Sieving_Tare_Coarse = nod.InnerText
                    Case "TARE_WT_SIEVING_FINE"
                        Wt_Sieving_Tare_Fine = nod.InnerText
                    Case "WEIGH_METHOD"
                        Weighing_Method = CInt(nod.InnerText)
                    Case "WC_WT_WET_COARSE"
                        WC_Wt_Wet_Coarse = nod.InnerText
                    Case "WC_WT_DRY_COARSE"
                        WC_Wt_Dry_Coarse = nod.InnerText
                    Case "WC_WT_TARE_COARSE"
                        WC_Wt_Tare_Coarse = nod.InnerText
                    Case "WATER_CONTENT_COARSE"
                        Water_Content_Coarse = CDbl(nod.InnerText)
                    Case "WC_WT_WET_FINE"
                        WC_Wt_Wet_Fine = nod.InnerText
                    Case "WC_WT_DRY_FINE"
                        WC_Wt_Dry_Fine = nod.InnerText
                    Case "WC_WT_TARE_FINE"
                        WC_Wt_Tare_Fine = nod.InnerText
                    Case "WATER_CONTENT_FINE"
                        Water_Content_Fine = nod.InnerText
                    Case "IS_COARSE_SIEVED_WET"
                        Coarse_Sieved_Wet = CBool(nod.InnerText)
                    Case "IS_SPLIT_SAMPLE"
                        IsSplitSample = CBool(nod.InnerText)

                    ' Each SIEVE element becomes a new row parsed from its own child nodes and
                    ' appended in the order the elements appear.
                    Case "SIEVE"
                        Dim sd As New SieveLineData
                        sd.ReadXML(nod.ChildNodes)
                        Lines.Add(sd)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Replaces the caller's variable with a brand-new instance rather than filling the one
        ''' passed in, so any object s referred to before is left unchanged. Fields are assigned
        ''' directly, while each row is cloned. The copy's Lines list and its rows can therefore be
        ''' edited without affecting this instance.
        ''' </summary>
        Public Sub CopyTo(ByRef s As SieveTestRawData)

            ' Create a new sieve test raw data set, then copy all sort and sieve data
            ' into the sub set for output.


            s = New SieveTestRawData

            ' Value-typed fields are copied as values, so later changes to these fields on this
            ' instance do not reach the copy.
            s.Wt_Total_Spec = Wt_Total_Spec
            s.Wt_Passing_Split_Sieve = Wt_Passing_Split_Sieve

            s.Wt_Fines_Tested = Wt_Fines_Tested
            s.Size_Split_Sieve = Size_Split_Sieve
            s.Wt_Sieving_Tare_Coarse = Wt_Sieving_Tare_Coarse
            s.Wt_Sieving_Tare_Fine = Wt_Sieving_Tare_Fine

            s.Weighing_Method = Weighing_Method
            s.WC_Wt_Wet_Coarse = WC_Wt_Wet_Coarse
            s.WC_Wt_Dry_Coarse = WC_Wt_Dry_Coarse
            s.WC_Wt_Tare_Coarse = WC_Wt_Tare_Coarse
            s.Water_Content_Coarse = Water_Content_Coarse
            s.WC_Wt_Wet_Fine = WC_Wt_Wet_Fine
            s.WC_Wt_Dry_Fine = WC_Wt_Dry_Fine
            s.WC_Wt_Tare_Fine = WC_Wt_Tare_Fine
            s.Water_Content_Fine = Water_Content_Fine
            s.Coarse_Sieved_Wet = Coarse_Sieved_Wet
            s.IsSplitSample = IsSplitSample

            ' Clone builds a fresh SieveLineData per row; adding sd itself would make both lists
            ' share the same row objects.
            For Each sd As SieveLineData In Lines
                s.Lines.Add(sd.Clone)
            Next

        End Sub

        ''' <summary>
        ''' Returns the sieve sizes in Lines order, or Nothing rather than an empty array when there
        ''' are no rows, so callers must test for Nothing. For three rows, hi is 2 and Dim s(2)
        ''' allocates indexes 0 to 2, one slot per row.
        ''' </summary>
        Public Function ReturnSieveSize() As Double()
            If Lines.Count = 0 Then
                Return Nothing
            Else
                Dim hi As Integer = Lines.Count - 1
                Dim s(hi) As Double
                For i = 0 To hi
                    s(i) = Lines(i).SieveSizemm
                Next
                Return s
            End If
        End Function

        ''' <summary>
        ''' Same shape as ReturnSieveSize, returning PercentPassing per row. Index i of both arrays
        ''' refers to the same row, which lets the two arrays be paired as size and passing values.
        ''' </summary>
        Public Function ReturnSievePercentPassing() As Double()
            If Lines.Count = 0 Then Return Nothing
            Dim hi As Integer = Lines.Count - 1
            Dim a(hi) As Double
            For i = 0 To hi
                a(i) = Lines(i).PercentPassing
            Next
            Return a
        End Function

    End Class

    ''' <summary>
    ''' One sieve row: its size, name, optional pan weights and remarks, and the passing and
    ''' retained percentages kept for the soil test.
    ''' </summary>
    Public Class SieveLineData
        ' Class-level variables. These are accessed by the utility
        ' functions for this class. 
        Public SieveSizemm As Double ' Size of sieve in mm
        Public SieveName As String   ' Name of Sieve.
        Public weight_soil_tare As Object  ' Weight of soil per sieve pan.
        Public weight_tare As Object    ' Weight of sieve pan (g).

        ''' <summary>
        ''' Serialized under WEIGH_SOIL_PAN and read back from that same element, so the value
        ''' round-trips even though the element name differs from the field name.
        ''' </summary>
        Public Remarks As Object

        ' The following are public variables, are centrally managed during soil test
        ' and IO'd to soil test file.
        Public PercentPassing As Double
        Public PercentRetained As Double

        ''' <summary>
        ''' Writes one SIEVE element with ID as its ORD attribute. Size, name and both percentages
        ''' are always written; the three Object fields are written only when not Nothing.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            ' Input: w - an XML writer that has already been initliased outside of the class
            ' Output: the state data has been written into the XML stream already open by the writer

            ' Sieve line data per sieve
            w.WriteStartElement("SIEVE")
            ' The ordinal is written but not read back, so a row's position among the SIEVE
            ' elements is what fixes its place in Lines.
            w.WriteAttributeString("ORD", ID)

            w.WriteElementString("SIEVE_SIZE", CStr(SieveSizemm))
            w.WriteElementString("SIEVE_NAME", SieveName)
            If Remarks IsNot Nothing Then
                w.WriteElementString("WEIGH_SOIL_PAN", CStr(Remarks))
            End If
            If weight_tare IsNot Nothing Then
                w.WriteElementString("WEIGH_PAN", CStr(weight_tare))
            End If
            If weight_soil_tare IsNot Nothing Then
                w.WriteElementString("WEIGH_COMBINED", CStr(weight_soil_tare))
            End If
            ' Percentages are written as stored; nothing here recomputes them from the weights.
            w.WriteElementString("PERCENT_PASSING", CStr(PercentPassing))
            w.WriteElementString("PERCENT_RETAINED", CStr(PercentRetained))

            w.WriteEndElement() 'Sieve data


        End Sub

        ''' <summary>
        ''' Reads the children of one SIEVE element by LocalName. Fields whose element is absent
        ''' keep their current values, which is why the caller passes a newly created instance.
        ''' Optional weights and remarks come back as Strings. The numeric fields go through CDbl
        ''' and throw on blank or non-numeric text.
        ''' </summary>
        Public Sub ReadXML(ByRef xmlNodes As System.Xml.XmlNodeList)
            Dim nod As System.Xml.XmlNode

            For Each nod In xmlNodes
                Select Case nod.LocalName

                    Case "SIEVE_SIZE"
                        SieveSizemm = CDbl(nod.InnerText)
                    Case "SIEVE_NAME"
                        ' Taken verbatim; no check against the StandardSieve lists happens here.
                        SieveName = nod.InnerText
                    Case "WEIGH_SOIL_PAN"
                        Remarks = nod.InnerText
                    Case "WEIGH_PAN"
                        weight_tare = nod.InnerText
                    Case "WEIGH_COMBINED"
                        weight_soil_tare = nod.InnerText
                    Case "PERCENT_PASSING"
                        PercentPassing = CDbl(nod.InnerText)
                    Case "PERCENT_RETAINED"
                        PercentRetained = CDbl(nod.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Field-by-field copy into a new instance through the implicit function-name variable.
        ''' Reassigning a field on the clone afterwards does not change the source row, and the
        ''' reverse also holds.
        ''' </summary>
        Public Function Clone() As SieveLineData
            Clone = New SieveLineData
            Clone.SieveSizemm = SieveSizemm
            Clone.SieveName = SieveName
            Clone.Remarks = Remarks
            Clone.weight_soil_tare = weight_soil_tare
            Clone.weight_tare = weight_tare
            Clone.PercentPassing = PercentPassing
            Clone.PercentRetained = PercentRetained
        End Function


    End Class

    ''' <summary>
    ''' A named standard sieve opening in millimetres, with a flag that separates primary sieves
    ''' from the rest. Instances are produced by the shared builders below.
    ''' </summary>
    Public Class StandardSieve

        Public Name As String
        Public SieveOpeningMm As Double
        Public IsPrimarySieve As Boolean

        ''' <summary>
        ''' Fills the caller's list with 94 entries in the fixed order shown. Each name comes from
        ''' TextDecoder.Decode and each opening from BinaryResources.GetDouble. The order of the Add
        ''' calls is the order callers see when they iterate the list.
        ''' </summary>
        Public Shared Sub SetStandardSieves(ByRef s As List(Of StandardSieve))
            With s
                ' Clearing first means a repeated call on the same list replaces its contents
                ' rather than appending a second copy.
                s.Clear()

                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62304),
                     .SieveOpeningMm = BinaryResources.GetDouble(88), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62087),
                     .SieveOpeningMm = BinaryResources.GetDouble(198), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59556),
                     .SieveOpeningMm = BinaryResources.GetDouble(373), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61599),
                     .SieveOpeningMm = BinaryResources.GetDouble(662), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61823),
                     .SieveOpeningMm = BinaryResources.GetDouble(1046), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61609),
                     .SieveOpeningMm = BinaryResources.GetDouble(2879), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59664),
                     .SieveOpeningMm = BinaryResources.GetDouble(87), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58510),
                     .SieveOpeningMm = BinaryResources.GetDouble(309), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58064),
                     .SieveOpeningMm = BinaryResources.GetDouble(359), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60456),
                     .SieveOpeningMm = BinaryResources.GetDouble(2880), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58907),
                     .SieveOpeningMm = BinaryResources.GetDouble(2881), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59055),
                     .SieveOpeningMm = BinaryResources.GetDouble(369), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57897),
                     .SieveOpeningMm = BinaryResources.GetDouble(367), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59647),
                     .SieveOpeningMm = BinaryResources.GetDouble(422), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62460),
                     .SieveOpeningMm = BinaryResources.GetDouble(288), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61547),
                     .SieveOpeningMm = BinaryResources.GetDouble(2882), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62542),
                     .SieveOpeningMm = BinaryResources.GetDouble(97), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57983),
                     .SieveOpeningMm = BinaryResources.GetDouble(318), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61183),
                     .SieveOpeningMm = BinaryResources.GetDouble(377), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60832),
                     .SieveOpeningMm = BinaryResources.GetDouble(487), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58355),
                     .SieveOpeningMm = BinaryResources.GetDouble(368), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63523),
                     .SieveOpeningMm = BinaryResources.GetDouble(2883), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62721),
                     .SieveOpeningMm = BinaryResources.GetDouble(494), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60527),
                     .SieveOpeningMm = BinaryResources.GetDouble(611), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61002),
                     .SieveOpeningMm = BinaryResources.GetDouble(85), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63005),
                     .SieveOpeningMm = BinaryResources.GetDouble(1658), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60463),
                     .SieveOpeningMm = BinaryResources.GetDouble(690), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60513),
                     .SieveOpeningMm = BinaryResources.GetDouble(93), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59033),
                     .SieveOpeningMm = BinaryResources.GetDouble(2884), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61516),
                     .SieveOpeningMm = BinaryResources.GetDouble(136), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61306),
                     .SieveOpeningMm = BinaryResources.GetDouble(2885), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63702),
                     .SieveOpeningMm = BinaryResources.GetDouble(1601), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62210),
                     .SieveOpeningMm = BinaryResources.GetDouble(60), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61400),
                     .SieveOpeningMm = BinaryResources.GetDouble(2870), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63014),
                     .SieveOpeningMm = BinaryResources.GetDouble(503), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61636),
                     .SieveOpeningMm = BinaryResources.GetDouble(15), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62552),
                     .SieveOpeningMm = BinaryResources.GetDouble(2886), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60423),
                     .SieveOpeningMm = BinaryResources.GetDouble(2887), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58042),
                     .SieveOpeningMm = BinaryResources.GetDouble(2888), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59175),
                     .SieveOpeningMm = BinaryResources.GetDouble(2889), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58849),
                     .SieveOpeningMm = BinaryResources.GetDouble(100), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61808),
                     .SieveOpeningMm = BinaryResources.GetDouble(101), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63286),
                     .SieveOpeningMm = BinaryResources.GetDouble(692), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57741),
                     .SieveOpeningMm = BinaryResources.GetDouble(11), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63720),
                     .SieveOpeningMm = BinaryResources.GetDouble(239), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57623),
                     .SieveOpeningMm = BinaryResources.GetDouble(475), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62483),
                     .SieveOpeningMm = BinaryResources.GetDouble(230), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62421),
                     .SieveOpeningMm = BinaryResources.GetDouble(52), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57723),
                     .SieveOpeningMm = BinaryResources.GetDouble(50), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62423),
                     .SieveOpeningMm = BinaryResources.GetDouble(2890), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63204),
                     .SieveOpeningMm = BinaryResources.GetDouble(974), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58176),
                     .SieveOpeningMm = BinaryResources.GetDouble(9), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59849),
                     .SieveOpeningMm = BinaryResources.GetDouble(247), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62583),
                     .SieveOpeningMm = BinaryResources.GetDouble(251), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60920),
                     .SieveOpeningMm = BinaryResources.GetDouble(155), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59984),
                     .SieveOpeningMm = BinaryResources.GetDouble(924), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63361),
                     .SieveOpeningMm = BinaryResources.GetDouble(147), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62458),
                     .SieveOpeningMm = BinaryResources.GetDouble(111), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59946),
                     .SieveOpeningMm = BinaryResources.GetDouble(967), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63560),
                     .SieveOpeningMm = BinaryResources.GetDouble(17), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62927),
                     .SieveOpeningMm = BinaryResources.GetDouble(23), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59236),
                     .SieveOpeningMm = BinaryResources.GetDouble(895), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63474),
                     .SieveOpeningMm = BinaryResources.GetDouble(22), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62382),
                     .SieveOpeningMm = BinaryResources.GetDouble(2891), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57551),
                     .SieveOpeningMm = BinaryResources.GetDouble(2892), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59472),
                     .SieveOpeningMm = BinaryResources.GetDouble(5), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60024),
                     .SieveOpeningMm = BinaryResources.GetDouble(68), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59177),
                     .SieveOpeningMm = BinaryResources.GetDouble(1), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63358),
                     .SieveOpeningMm = BinaryResources.GetDouble(131), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57645),
                     .SieveOpeningMm = BinaryResources.GetDouble(2893), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58345),
                     .SieveOpeningMm = BinaryResources.GetDouble(82), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58543),
                     .SieveOpeningMm = BinaryResources.GetDouble(1012), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58639),
                     .SieveOpeningMm = BinaryResources.GetDouble(460), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60276),
                     .SieveOpeningMm = BinaryResources.GetDouble(286), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60204),
                     .SieveOpeningMm = BinaryResources.GetDouble(2816), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58460),
                     .SieveOpeningMm = BinaryResources.GetDouble(467), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58230),
                     .SieveOpeningMm = BinaryResources.GetDouble(2894), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60189),
                     .SieveOpeningMm = BinaryResources.GetDouble(2895), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59159),
                     .SieveOpeningMm = BinaryResources.GetDouble(16), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59926),
                     .SieveOpeningMm = BinaryResources.GetDouble(1010), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62495),
                     .SieveOpeningMm = BinaryResources.GetDouble(828), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60431),
                     .SieveOpeningMm = BinaryResources.GetDouble(1866), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62200),
                     .SieveOpeningMm = BinaryResources.GetDouble(2896), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60409),
                     .SieveOpeningMm = BinaryResources.GetDouble(1649), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 58639),
                     .SieveOpeningMm = BinaryResources.GetDouble(2897), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60120),
                     .SieveOpeningMm = BinaryResources.GetDouble(2898), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60223),
                     .SieveOpeningMm = BinaryResources.GetDouble(69), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61927),
                     .SieveOpeningMm = BinaryResources.GetDouble(836), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62664),
                     .SieveOpeningMm = BinaryResources.GetDouble(1043), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60664),
                     .SieveOpeningMm = BinaryResources.GetDouble(1594), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59401),
                     .SieveOpeningMm = BinaryResources.GetDouble(2899), .IsPrimarySieve = False})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62108),
                     .SieveOpeningMm = BinaryResources.GetDouble(794), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61594),
                     .SieveOpeningMm = BinaryResources.GetDouble(237), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59039),
                     .SieveOpeningMm = BinaryResources.GetDouble(456), .IsPrimarySieve = True})


            End With
        End Sub

        ''' <summary>
        ''' Clears and refills the caller's list with a smaller set of 11 entries, every one flagged
        ''' primary. Each opening is read from a BinaryResources index that the full list also uses,
        ''' so the two lists agree on those openings, while the names come from different Decode
        ''' calls.
        ''' </summary>
        Public Shared Sub SetStandardSievesForUS(ByRef s As List(Of StandardSieve))
            With s
                s.Clear()

                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60471),
                     .SieveOpeningMm = BinaryResources.GetDouble(373), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59180),
                     .SieveOpeningMm = BinaryResources.GetDouble(2880), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59808),
                     .SieveOpeningMm = BinaryResources.GetDouble(318), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61369),
                     .SieveOpeningMm = BinaryResources.GetDouble(1658), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 57871),
                     .SieveOpeningMm = BinaryResources.GetDouble(2870), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 59047),
                     .SieveOpeningMm = BinaryResources.GetDouble(692), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61032),
                     .SieveOpeningMm = BinaryResources.GetDouble(111), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 63341),
                     .SieveOpeningMm = BinaryResources.GetDouble(895), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 61560),
                     .SieveOpeningMm = BinaryResources.GetDouble(5), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 62913),
                     .SieveOpeningMm = BinaryResources.GetDouble(286), .IsPrimarySieve = True})
                .Add(New StandardSieve With {.Name = TextDecoder.Decode("", 60246),
                     .SieveOpeningMm = BinaryResources.GetDouble(1866), .IsPrimarySieve = True})
            End With
        End Sub

        ''' <summary>
        ''' Linear search that compares both names after ToUpper, so matching ignores letter case.
        ''' It returns the first match in list order, so when two entries share a name the earlier
        ''' one wins. With a non-empty list, a Nothing name argument or an entry whose Name is
        ''' Nothing raises NullReferenceException at ToUpper.
        ''' </summary>
        Public Shared Function ReturnSieveByName(ByRef s As List(Of StandardSieve), ByRef name As String) As StandardSieve
            For Each sv In s
                If sv.Name.ToUpper = name.ToUpper Then Return sv
            Next
            ' Reached only when no entry matches, so callers must check for Nothing before using
            ' the result.
            Return Nothing
        End Function

    End Class

End Module
