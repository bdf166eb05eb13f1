''' <summary>
''' Keeps one pile load test: who ran it and when, its type and direction flags, and a
''' load-displacement curve held as two parallel arrays, Curve.P for load and Curve.y for
''' displacement, which the methods index together. Point edits, unit scaling and the zero and
''' negate helpers change those arrays in place, while the Extract methods build new curves from
''' them, choosing a compression or tension variant by the sign of the last displacement. A test
''' goes to XML and back through WriteToXML and ReadFromXML, and outward as a grid through
''' GenerateTable, as a graph through the correlation picker and as a summary dictionary through
''' GenerateLoadTestJSON. Shared helpers search arrays of tests by pile ID.
''' </summary>
Module LoadTestModule

    Partial Public Class LoadTestData
        Public Name As String
        Public MyDate As Date
        Public MyOperator As String
        Public MyCompany As String
        Public IsTensionTest As Boolean
        ''' <summary>
        ''' Curve.P and Curve.y are read and written index by index throughout, so every edit keeps
        ''' them the same length; a Nothing P means the test has no points.
        ''' </summary>
        Public Curve As MOD_HelicalPileResults.PYresponse
        Public IsCompressionTest As Boolean
        ''' <summary>
        ''' Holds one of the LoadType constants below; GetLoadTestCode and GetLoadTestDescription
        ''' turn it into text, and unknown values give an empty string.
        ''' </summary>
        Public LoadTestType As Integer = 0
        Public SortOrder As Integer = 0
        ''' <summary>
        ''' Matched case-insensitively by ReturnIndexFromPileID and ReturnListFromPileID; the empty
        ''' default keeps ToLower from failing on new instances.
        ''' </summary>
        Public PileID As String = ""

        ''' <summary>
        ''' Text fields start as the ":New" placeholder and the date as today with no time part;
        ''' both curve arrays start as Nothing, which the point methods treat as an empty curve.
        ''' </summary>
        Public Sub New()
            Name = ":New"  'Input TestName & date
            MyDate = Today
            MyOperator = ":New"
            MyCompany = ":New"
            IsTensionTest = False
            IsCompressionTest = False
            Curve.P = Nothing
            Curve.y = Nothing
        End Sub
        ''' <summary>
        ''' T is ByRef, so a Nothing target is created and handed back to the caller. Scalar fields
        ''' are assigned directly, and T receives a freshly created PYresponse before
        ''' PileResultCopier.CopyPYresponse is called, so T's earlier curve object is not reused.
        ''' RemoveAt relies on this to overwrite one array slot with its neighbour.
        ''' </summary>
        Public Sub CopyTo(ByRef T As LoadTestData)
            If T Is Nothing Then T = New LoadTestData
            T.Name = Name : T.MyDate = MyDate : T.MyOperator = MyOperator : T.MyCompany = MyCompany
            T.IsTensionTest = IsTensionTest : T.IsCompressionTest = IsCompressionTest
            T.LoadTestType = LoadTestType : T.SortOrder = SortOrder : T.PileID = PileID
            T.Curve = New MOD_HelicalPileResults.PYresponse
            PileResultCopier.CopyPYresponse(Curve, T.Curve)
        End Sub

        ''' <summary>
        ''' Numeric load test types stored in LoadTestType and in the "LoadTestType" XML element.
        ''' </summary>
        Public Const LoadTypeStatic As Integer = 0
        Public Const LoadTypeOsterberg As Integer = 1
        Public Const LoadTypeStatnamic As Integer = 2
        Public Const LoadTypeCapWap As Integer = 3

        ''' <summary>
        ''' Three-letter codes, one for each load test type above.
        ''' </summary>
        Public Const StaticCode As String = "STD"
        Public Const OsterbergCode As String = "OST"
        Public Const StatnamicCode As String = "STA"
        Public Const CapWapCode As String = "CAP"

        ''' <summary>
        ''' Display names; GetLoadTestType accepts these as input, trimmed and in any case.
        ''' </summary>
        Public Const StaticName As String = "Static"
        Public Const OsterbergName As String = "Osterberg"
        Public Const StatnamicName As String = "Statnamic"
        Public Const CapWapName As String = "CapWap"

        ''' <summary>
        ''' Direction values returned by GetLoadTypeFromDisplacementSum and taken by
        ''' GetLoadTypeCode.
        ''' </summary>
        Public Const DirectionBoth As Integer = 0
        Public Const DirectionCompression As Integer = 1
        Public Const DirectionTension As Integer = 2

        ''' <summary>
        ''' One-letter direction codes produced by GetLoadTypeCode.
        ''' </summary>
        Public Const BothCode As String = "B"
        Public Const CompressionCode As String = "C"
        Public Const TensionCode As String = "T"

        Public Const CompressionTensionName As String = "Compression-Tension"
        Public Const CompressionName As String = "Compression"
        Public Const TensionName As String = "Tension"

        ''' <summary>
        ''' Writes one FndTEst element carrying ID as an attribute; numbers and booleans become text
        ''' through implicit conversion. The date is written as an OLE Automation number of the date
        ''' part only, so any time of day is lost.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            Dim i As Integer
            w.WriteStartElement("FndTEst")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Date", MyDate.Date.ToOADate)
            w.WriteElementString("Operator", MyOperator)
            w.WriteElementString("Company", MyCompany)
            w.WriteElementString("TensionTest", IsTensionTest)
            w.WriteElementString("Save?", IsCompressionTest)
            w.WriteElementString("LoadTestType", LoadTestType)

            Dim ub As Integer

            ' ub is the last point index, or -1 for no points; it is written before the P block so
            ' that ReadFromXML can size its arrays before the points arrive.
            If Curve.P IsNot Nothing Then
                ub = Curve.P.GetUpperBound(0)
            Else
                ub = -1
            End If
            w.WriteElementString("ub", ub)

            If ub >= 0 Then
                ' The P element's ID attribute repeats ub, and each pt carries its own index as an
                ' attribute, with x taken from P and y from y. For three points the output is ub=2
                ' followed by pt elements 0, 1 and 2.
                w.WriteStartElement("P")
                w.WriteAttributeString("ID", ub)
                For i = 0 To ub
                    w.WriteStartElement("pt")
                    w.WriteAttributeString("ID", i)
                    w.WriteElementString("x", Curve.P(i))
                    w.WriteElementString("y", Curve.y(i))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Children are matched by local name and any unknown element is skipped, so fields absent
        ''' from the XML keep their current values. Text becomes dates, booleans and numbers through
        ''' implicit conversion, which throws on malformed text.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each x As Xml.XmlNode In XL.ChildNodes
                Dim i As Integer

                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText

                    Case "Date"
                        MyDate = Date.FromOADate(x.InnerText)

                    Case "Operator"
                        MyOperator = x.InnerText

                    Case "Company"
                        MyCompany = x.InnerText

                    Case "TensionTest"
                        IsTensionTest = x.InnerText

                    Case "Save?"
                        IsCompressionTest = x.InnerText

                    Case "LoadTestType"
                        LoadTestType = x.InnerText

                    ' The ub element allocates both arrays with ub+1 slots, so it has to come
                    ' before P; a negative value clears the curve. For ub=2 the arrays get indices
                    ' 0 to 2.
                    Case "ub"
                        i = x.InnerText
                        If i >= 0 Then
                            Curve.P = New Double(i) {}
                            Curve.y = New Double(i) {}
                        Else
                            Curve.P = Nothing
                            Curve.y = Nothing
                        End If

                    Case "P"
                        ' Each pt writes into the slot given by its index, so points may arrive in
                        ' any order, but the index must lie within the arrays sized by ub.
                        For Each px As Xml.XmlNode In x
                            i = px.Attributes("i").InnerText

                            Select Case px.LocalName
                                Case "pt"
                                    For Each qx As Xml.XmlNode In px.ChildNodes

                                        Select Case qx.LocalName
                                            Case "x"
                                                Curve.P(i) = qx.InnerText

                                            Case "y"
                                                Curve.y(i) = qx.InnerText

                                        End Select

                                    Next
                            End Select

                        Next

                End Select

            Next
        End Sub

        ''' <summary>
        ''' Inserts a point before position index, shifting later points up one. Example: P={1,2,3},
        ''' index=1, pValue=9: the arrays grow to four slots, the loop copies slot 2 to 3 and slot 1
        ''' to 2 giving {1,2,2,3}, then slot 1 is set, giving {1,9,2,3}. An index equal to the old
        ''' length appends. A negative index leaves the curve untouched, and any exception, such as
        ''' the one from GetUpperBound on a Nothing P, is swallowed.
        ''' </summary>
        Public Sub InsertPoint(ByRef index As Integer, ByRef pValue As Double, ByRef yValue As Double)
            Try
                Dim i As Integer, j As Integer

                i = Curve.P.GetUpperBound(0)

                If index >= 0 Then
                    i += 1
                    ReDim Preserve Curve.P(i)
                    ReDim Preserve Curve.y(i)

                    ' The copy runs from the top down so each value is moved before its slot is
                    ' overwritten.
                    For j = i To index + 1 Step -1
                        Curve.P(j) = Curve.P(j - 1)
                        Curve.y(j) = Curve.y(j - 1)
                    Next

                    Curve.P(index) = pValue
                    Curve.y(index) = yValue
                End If
            Catch ex As Exception 'Protection

            End Try
        End Sub

        ''' <summary>
        ''' Removes the point at index by shifting later points down and trimming the last slot.
        ''' Example: P={1,9,2,3}, index=1: slots 1 and 2 take 2 and 3, giving {1,2,3,3}, then the
        ''' arrays are cut to three slots, {1,2,3}. Deleting the only point leaves zero-length
        ''' arrays, not Nothing. Out-of-range indices and a Nothing curve are ignored.
        ''' </summary>
        Public Sub DeletePoint(ByVal index As Integer)
            If Curve.P IsNot Nothing Then
                Dim IFig As Integer, i As Integer

                If index >= 0 Then
                    If index <= Curve.P.Length - 1 Then
                        IFig = Curve.P.Length

                        For i = index To IFig - 2
                            Curve.P(i) = Curve.P(i + 1)
                            Curve.y(i) = Curve.y(i + 1)
                        Next

                        ReDim Preserve Curve.P(IFig - 2)
                        ReDim Preserve Curve.y(IFig - 2)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Drops a point only when both P and y equal those of the point directly before it; equal
        ''' points that are not adjacent stay. Example: P={0,5,5,5}, y={0,1,1,2}: index 2 matches
        ''' index 1 and is dropped, index 3 differs in y and stays, giving P={0,5,5}, y={0,1,2}.
        ''' Curves under two points are left alone, and the arrays are replaced only when something
        ''' was removed.
        ''' </summary>
        Public Sub RemoveDuplicateConsecutivePoints()
            If Curve.P IsNot Nothing AndAlso Curve.P.Length >= 2 Then
                Dim newP As New List(Of Double)
                Dim newY As New List(Of Double)

                newP.Add(Curve.P(0))
                newY.Add(Curve.y(0))

                For i As Integer = 1 To Curve.P.Length - 1
                    If Curve.P(i) <> Curve.P(i - 1) OrElse Curve.y(i) <> Curve.y(i - 1) Then
                        newP.Add(Curve.P(i))
                        newY.Add(Curve.y(i))
                    Else
                        Console.WriteLine($"Duplicate consecutive point removed at index {i}: P={Curve.P(i)}, y={Curve.y(i)}")
                    End If
                Next

                If newP.Count < Curve.P.Length Then
                    Console.WriteLine($"Removed {Curve.P.Length - newP.Count} duplicate consecutive points")
                    Curve.P = newP.ToArray()
                    Curve.y = newY.ToArray()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Scales every P by U.PoissonRatio and every y by U.Dx, then, if DoRound, rounds P to U.rF
        ''' digits and y to U.j digits. Rounding runs after all scaling, so it applies to converted
        ''' values. Calling it twice scales twice. A Nothing curve is left as it is.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Curve.P IsNot Nothing Then
                Dim i As Integer, ub As Integer

                ub = Curve.P.GetUpperBound(0)

                For i = 0 To ub
                    Curve.P(i) *= U.PoissonRatio
                    Curve.y(i) *= U.Dx
                Next

                If DoRound Then
                    For i = 0 To Curve.P.GetUpperBound(0)
                        Curve.P(i) = Math.Round(Curve.P(i), U.rF)
                        Curve.y(i) = Math.Round(Curve.y(i), U.j)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Fills a three-row grid: row 0 holds point numbers, row 1 P and row 2 y, with column 0
        ''' holding headers that carry the unit labels. Point i goes in column i+1, so three points
        ''' give columns 0 to 3 and an empty curve gives the header column only. ReDim Preserve may
        ''' change only the last dimension, so table must be Nothing or already have rows 0 to 2.
        ''' </summary>
        Public Sub GenerateTable(ByRef table As String(,))
            Dim i As Integer
            Dim ub As Integer = -1

            If Curve.P IsNot Nothing Then
                ub = Curve.P.GetUpperBound(0)
            End If

            ReDim Preserve table(0 To 2, 0 To ub + 1)

            table(0, 0) = "pt"
            table(1, 0) = "P (" & CountryLookup.GeneralInfo().b & ")"
            table(2, 0) = "y lateral (" & CountryLookup.GeneralInfo().d & ")"

            If ub >= 0 Then

                For i = 0 To ub

                    Dim j As Integer = i + 1

                    table(0, j) = i
                    ' P is rounded to RoundingDigits and y to one digit more than ah, then stored
                    ' as text.
                    table(1, j) = Math.Round(Curve.P(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    table(2, j) = Math.Round(Curve.y(i), CountryLookup.Project3D.GeneralInfo.ah + 1)

                Next

            End If

        End Sub

        ''' <summary>
        ''' Works on the passed array, not on this instance. Each later element's data is copied
        ''' into the slot before it with CopyTo, and the array is shortened by one. Example: three
        ''' tests, index 0: slot 0 takes slot 1's data, slot 1 takes slot 2's, and the array keeps
        ''' two slots. Because data is copied into existing objects, a reference held elsewhere to
        ''' tests(index) now sees the next test's data. A one-element array becomes Nothing whatever
        ''' the index.
        ''' </summary>
        Public Sub RemoveAt(ByRef index As Integer, ByRef tests() As LoadTestData)
            If tests IsNot Nothing Then
                Dim ub As Integer, i As Integer

                ub = tests.GetUpperBound(0)

                If ub = 0 Then
                    tests = Nothing
                    Exit Sub
                End If

                For i = index To ub - 1
                    tests(i + 1).CopyTo(tests(i))
                Next

                ReDim Preserve tests(0 To ub - 1)
            End If

        End Sub


        ''' <summary>
        ''' Copies the curve into new arrays so the graph holds its own data, then adds it to picker
        ''' as a black, circle-marked curve labelled with the test name, passing y before P to the
        ''' GraphCurve constructor. Nothing happens for a Nothing curve, and exceptions are
        ''' swallowed.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateral(ByRef picker As correlationControl.CorrelationValuePicker, ByRef index As Integer)
            Try

                If Curve.P IsNot Nothing Then
                    Dim i As Integer, ub As Integer
                    ub = Curve.P.GetUpperBound(0)

                    Dim P(0 To ub), y(0 To ub) As Double

                    For i = 0 To ub
                        P(i) = Curve.P(i)
                        y(i) = Curve.y(i)
                    Next

                    Dim CurveP As New correlationControl.GraphCurve("Test: " & Name, Color.Black, y, P) With {.ShowMarker = True, .Symbol = ZedGraph.SymbolType.Circle}

                    picker.addCurve(CurveP, True)
                    picker.showPanel(False)
                End If

            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Gets the test code for the given load test type.
        ''' </summary>
        Public Function GetLoadTestCode(ByVal testType As Integer) As String
            ' Unknown types give an empty string, which GenerateLoadTestJSON stores as it is.
            Select Case testType
                Case LoadTestData.LoadTypeStatic
                    Return LoadTestData.StaticName
                Case LoadTestData.LoadTypeOsterberg
                    Return LoadTestData.OsterbergName
                Case LoadTestData.LoadTypeStatnamic
                    Return LoadTestData.StatnamicName
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Used for the JSON description; any value outside the four type constants, including -1
        ''' from GetLoadTestType, returns an empty string.
        ''' </summary>
        Public Function GetLoadTestDescription(ByVal testType As Integer) As String
            Select Case testType
                Case LoadTestData.LoadTypeStatic
                    Return LoadTestData.StaticName
                Case LoadTestData.LoadTypeOsterberg
                    Return LoadTestData.OsterbergName
                Case LoadTestData.LoadTypeStatnamic
                    Return LoadTestData.CapWapCode
                Case LoadTestData.LoadTypeCapWap
                    Return LoadTestData.CapWapName
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Matching trims and upper-cases code, so " capwap " gives LoadTypeCapWap; unknown text
        ''' gives -1, and Nothing throws on Trim.
        ''' </summary>
        Public Function GetLoadTestType(ByVal code As String) As Integer
            Select Case code.Trim.ToUpper
                Case "STATIC"
                    Return LoadTestData.LoadTypeStatic
                Case "OSTERBERG"
                    Return LoadTestData.LoadTypeOsterberg
                Case "STATNAMIC"
                    Return LoadTestData.LoadTypeStatnamic
                Case "CAPWAP"
                    Return LoadTestData.LoadTypeCapWap
                Case Else
                    Return -1
            End Select
        End Function


        ''' <summary>
        ''' Chains the two lookups. Example: "static" gives 0 and then StaticName, while text that
        ''' matches no type gives -1 and then an empty string.
        ''' </summary>
        Public Function GetLoadTestDescriptionFromCode(ByVal code As String) As String
            Return GetLoadTestDescription(GetLoadTestType(code))
        End Function

        'Normalizing test type directions

        Public Function GetLoadTypeCode(ByVal direction As Integer) As String
            ' Values outside the three direction constants give an empty string.
            Select Case direction
                Case LoadTestData.DirectionBoth
                    Return LoadTestData.BothCode
                Case LoadTestData.DirectionCompression
                    Return LoadTestData.CompressionCode
                Case LoadTestData.DirectionTension
                    Return LoadTestData.TensionCode
                Case Else
                    Return String.Empty
            End Select
        End Function

        Public Function GetLoadTypeDescription(ByVal direction As Integer) As String
            Select Case direction
                Case LoadTestData.DirectionBoth
                    Return LoadTestData.CompressionName
                Case LoadTestData.DirectionCompression
                    Return LoadTestData.TensionName
                Case LoadTestData.DirectionTension
                    Return LoadTestData.CompressionTensionName
                Case Else
                    Return String.Empty
            End Select
        End Function


        ''' <summary>
        ''' Trims and upper-cases before matching against the one-letter codes, so " t" and "T" are
        ''' treated alike; anything else gives -1, and Nothing throws on Trim.
        ''' </summary>
        Public Function GetLoadTypeFromCode(ByVal code As String) As Integer
            Select Case code.Trim.ToUpper
                Case LoadTestData.TensionCode
                    Return LoadTestData.DirectionBoth
                Case LoadTestData.BothCode
                    Return LoadTestData.DirectionCompression
                Case LoadTestData.CompressionCode
                    Return LoadTestData.DirectionTension
                Case Else
                    Return -1
            End Select
        End Function


        ''' <summary>
        ''' An unrecognised code passes -1 on, which the description lookup turns into an empty
        ''' string.
        ''' </summary>
        Public Function GetLoadTypeDescriptionFromCode(ByVal code As String) As String
            Return GetLoadTypeDescription(GetLoadTypeFromCode(code))
        End Function

        ''' <summary>
        ''' Returns the first index whose PileID equals id ignoring case, or -1 when none matches or
        ''' tests is Nothing.
        ''' </summary>
        Public Shared Function ReturnIndexFromPileID(ByRef tests() As LoadTestData, ByRef id As String) As Integer
            If tests Is Nothing Then
                Return -1
            Else

                For i As Integer = 0 To tests.GetUpperBound(0)
                    If tests(i).PileID.ToLower = id.ToLower Then
                        Return i
                    End If
                Next

                Return -1
            End If
        End Function

        ''' <summary>
        ''' Collects every matching index in order. A Nothing array gives Nothing, while an array
        ''' with no match gives an empty list, so callers must check for both.
        ''' </summary>
        Public Shared Function ReturnListFromPileID(ByRef tests() As LoadTestData, ByRef id As String) As List(Of Integer)
            If tests Is Nothing Then
                Return Nothing
            Else
                Dim List As New List(Of Integer)

                For i As Integer = 0 To tests.GetUpperBound(0)
                    If tests(i).PileID.ToLower = id.ToLower Then
                        List.Add(i)
                    End If
                Next

                Return List
            End If
        End Function

        ''' <summary>
        ''' Attempts to find the load type based on the sum of displacements for all of the points in a test
        ''' </summary>
        Public Function GetLoadTypeFromDisplacementSum() As Integer
            ' With no displacements the test counts as compression; an ArraySum result of exactly
            ' zero also counts as compression.
            If Curve.y Is Nothing Then
                Return LoadTestData.DirectionCompression
            End If

            Dim SumValPositive As Double

            SumValPositive = GeometryHelpers.ArraySum(Curve.y)
            If SumValPositive >= 0 Then Return LoadTestData.DirectionCompression

            Return LoadTestData.DirectionTension
        End Function


        ''' <summary>
        ''' Picks the compression or tension extractor by the sign of the last displacement, with
        ''' zero counting as compression. The curve must hold at least one point, since y(UB) is
        ''' read directly.
        ''' </summary>
        Public Function ExtractVirginCurve() As MOD_HelicalPileResults.PYresponse
            Dim UB As Integer

            UB = Curve.y.GetUpperBound(0)

            If Curve.y(UB) >= 0 Then
                Return ExtractVirginCurveShared(Curve)
            Else
                Return ExtractVirginCurveTension(Curve)
            End If

        End Function


        ''' <summary>
        ''' Keeps the first point and then each point whose P is strictly greater than the largest P
        ''' kept so far, dropping unload and reload steps. Example: P={0,10,5,20,15,30} keeps
        ''' indices 0, 1, 3 and 5, each with its own y. The result copies Name and POS, and the
        ''' source arrays are not changed. An empty source gives empty arrays.
        ''' </summary>
        Public Shared Function ExtractVirginCurveShared(source As MOD_HelicalPileResults.PYresponse) As MOD_HelicalPileResults.PYresponse
            Dim newe As New MOD_HelicalPileResults.PYresponse
            Dim l = New List(Of Double)
            Dim ly = New List(Of Double)
            Dim lastY As Double = 100000
            Dim lastX As Double = 100000

            For i As Integer = 0 To source.P.Length - 1
                Dim x = source.P(i)
                Dim y = source.y(i)

                If i = 0 Then
                    l.Add(x)
                    ly.Add(y)

                    lastY = y
                    lastX = x
                Else
                    If x > lastX Then
                        l.Add(x)
                        ly.Add(y)
                        lastX = x
                        lastY = Math.Max(lastY, y)
                    End If
                End If
            Next

            newe.P = l.ToArray()
            newe.y = ly.ToArray()
            newe.Name = source.Name
            newe.POS = source.POS
            Return newe
        End Function


        ''' <summary>
        ''' Applies the same rule as ExtractVirginCurveShared, keeping each point whose P exceeds
        ''' the last kept P, which here is held in lastY.
        ''' </summary>
        Public Shared Function ExtractVirginCurveTension(source As MOD_HelicalPileResults.PYresponse) As MOD_HelicalPileResults.PYresponse
            Dim newe As New MOD_HelicalPileResults.PYresponse
            Dim l As New List(Of Double)
            Dim ly As New List(Of Double)
            Dim lastY As Double = 100000

            For i As Integer = 0 To source.P.Length - 1
                Dim x = source.P(i)
                Dim y = source.y(i)

                If i = 0 Then
                    l.Add(x)
                    ly.Add(y)
                    lastY = x
                Else
                    If x > lastY Then
                        l.Add(x)
                        ly.Add(y)
                        lastY = x
                    End If
                End If
            Next

            newe.P = l.ToArray()
            newe.y = ly.ToArray()
            newe.Name = source.Name
            newe.POS = source.POS
            Return newe
        End Function

        ''' <summary>
        ''' Chooses the compression or tension envelope by the sign of the last displacement, as
        ''' ExtractVirginCurve does, and passes smax through.
        ''' </summary>
        Public Function ExtractEnvelopeWithMaxSettlement(Optional smax As Double = 5) As MOD_HelicalPileResults.PYresponse
            Dim UB As Integer

            UB = Curve.y.GetUpperBound(0)

            If Curve.y(UB) >= 0 Then
                Return ExtractEnvelopeWithMaxSettlementShared(Curve, smax)
            Else
                Return ExtractEnvelopeWithMaxSettlementTension(Curve, smax)
            End If
        End Function

        ''' <summary>
        ''' Builds an envelope in three passes. First, a point is kept when its P passes the last
        ''' kept P, or when it lies within smax of that P and its y has grown by more than 1e-9.
        ''' Example with smax=5 and last kept (100, 2.0): (97, 2.5) is kept; then (90, 3.0) is 7
        ''' below 97 and is dropped. Comparisons are always against the last kept point. The source
        ''' must have at least one point.
        ''' </summary>
        Public Shared Function ExtractEnvelopeWithMaxSettlementShared(source As MOD_HelicalPileResults.PYresponse, Optional smax As Double = 5) As MOD_HelicalPileResults.PYresponse
            Dim newe As New MOD_HelicalPileResults.PYresponse()
            Dim l = New List(Of Double)
            Dim ly = New List(Of Double)

            l.Add(source.P(0))
            ly.Add(source.y(0))

            For i As Integer = 1 To source.P.Length - 1
                Dim dx = source.P(i) - l(l.Count - 1)
                Dim dy = source.y(i) - ly(ly.Count - 1)

                If source.P(i) > l(l.Count - 1) Then 'Forces the envelope to go forward
                    l.Add(source.P(i))
                    ly.Add(source.y(i))
                Else
                    If Math.Abs(dx) <= smax AndAlso dy > 0.000000001 Then
                        l.Add(source.P(i))
                        ly.Add(source.y(i))
                    End If
                End If
            Next

            'Find last failure point and points after
            Dim Pcutoff As Double = source.P.Max * 0.75
            ' failBeginPosY starts at -1 and moves only when a point at or above 75% of the peak
            ' load has a y above the running failBeginPosV; when none qualifies, the fallback
            ' takes the index of the largest y over the whole curve, the first one on ties.
            Dim failBeginPosY As Integer = -1
            Dim failBeginPosV As Double = 100000
            For i As Integer = 0 To source.y.Length - 1
                If source.P(i) >= Pcutoff AndAlso source.y(i) > failBeginPosV Then
                    failBeginPosV = source.y(i)
                    failBeginPosY = i
                End If
            Next
            If failBeginPosY < 0 Then
                failBeginPosY = 0
                For i As Integer = 1 To source.y.Length - 1
                    If source.y(i) > source.y(failBeginPosY) Then failBeginPosY = i
                Next
                failBeginPosV = source.y(failBeginPosY)
            End If
            Dim failBeginPosX As Double = source.P(failBeginPosY)

            ' The failure point is appended only if its y exceeds the last kept y.
            If failBeginPosV > ly(ly.Count - 1) Then
                l.Add(failBeginPosX)
                ly.Add(failBeginPosV)
            End If

            'Normalize slopes
            For i As Integer = 0 To l.Count - 2
                ' Every kept point except the last whose P lies beyond failBeginPosX is moved to
                ' failBeginPosX minus 2000 times (l.Count - i). Example: with five points, an l(1)
                ' beyond X becomes X - 8000.
                If l(i) > failBeginPosX Then l(i) = failBeginPosX - 2000 * (l.Count - i)
            Next


            newe.P = l.ToArray()
            newe.y = ly.ToArray()
            newe.POS = source.POS
            newe.Name = source.Name
            Return newe
        End Function

        ''' <summary>
        ''' Mirrors the compression envelope for negative displacements: a point that does not pass
        ''' the last kept P is kept only when it lies within smax of it and its y has fallen by more
        ''' than 1e-9.
        ''' </summary>
        Public Shared Function ExtractEnvelopeWithMaxSettlementTension(source As MOD_HelicalPileResults.PYresponse, Optional smax As Double = 5) As MOD_HelicalPileResults.PYresponse
            Dim newe As New MOD_HelicalPileResults.PYresponse()
            Dim l = New List(Of Double)
            Dim ly = New List(Of Double)

            l.Add(source.P(0))
            ly.Add(source.y(0))

            For i As Integer = 1 To source.P.Length - 1
                Dim dx = source.P(i) - l(l.Count - 1)
                Dim dy = source.y(i) - ly(ly.Count - 1)

                If source.P(i) > l(l.Count - 1) Then 'Forces the envelope to go forward
                    l.Add(source.P(i))
                    ly.Add(source.y(i))
                Else
                    If Math.Abs(dx) <= smax AndAlso dy < -0.000000001 Then
                        l.Add(source.P(i))
                        ly.Add(source.y(i))
                    End If
                End If
            Next

            ' maxPt ends at the index of the most negative y, the first one on ties, and that
            ' point becomes the failure point.
            Dim maxPt As Integer = 0

            For i As Integer = 1 To source.y.Length - 1
                If (source.y(i) < source.y(maxPt)) Then
                    maxPt = i
                End If
            Next

            Dim xFail As Double = source.P(maxPt)
            Dim yFail As Double = source.y(maxPt)

            ' Appended only when its y lies below the last kept y.
            If yFail < ly(ly.Count - 1) Then
                l.Add(xFail)
                ly.Add(yFail)
            End If

            'Normalize slopes
            For i As Integer = 0 To l.Count - 2
                ' Same repositioning as the compression envelope, measured from xFail.
                If l(i) > xFail Then l(i) = xFail - 2000 * (l.Count - i)
            Next


            newe.P = l.ToArray()
            newe.y = ly.ToArray()
            newe.POS = source.POS
            newe.Name = source.Name
            Return newe
        End Function

        ''' <summary>
        ''' Returns True only when the curve has at least 16 points, the average dx/dy over its last
        ''' three segments is at least min times the largest dx/dy of any segment, and y.Max stays
        ''' below toZero. Only segments where y increases count toward either slope. Example: a
        ''' largest slope of 200 and a final average of 50 give 0.25, which passes the default min
        ''' of 0.2. When no segment has y increasing, maxSlope stays 0, the ratio is NaN and fails
        ''' the &lt; test, so only the y.Max check decides.
        ''' </summary>
        Public Function HasPileReachedFailure(Optional min As Double = 0.2, Optional toZero As Double = 0.05) As Boolean
            Dim x As Double() = Curve.P
            Dim y As Double() = Curve.y

            If x Is Nothing OrElse y Is Nothing OrElse x.Length < 16 OrElse y.Length < 16 Then
                Return False
            End If

            Dim n As Integer = x.Length
            Dim maxSlope As Double = 0
            Dim finalSlope As Double = 0

            For i As Integer = 1 To n - 1
                Dim dx = x(i) - x(i - 1)
                Dim dy = y(i) - y(i - 1)
                If dy <= 0 Then Continue For
                Dim maybeSlope = dx / dy

                If maybeSlope > maxSlope Then
                    maxSlope = maybeSlope
                End If
            Next

            Dim finalSlopeCount As Integer = 0

            ' The window covers the segments ending at n-3, n-2 and n-1; finalSlope stays 0 if
            ' none of them has y increasing.
            For i As Integer = n - 3 To n - 1
                Dim dx = x(i) - x(i - 1)
                Dim dy = y(i) - y(i - 1)
                If dy <= 0 Then Continue For
                finalSlope += dx / dy
                finalSlopeCount += 1
            Next

            If finalSlopeCount > 0 Then finalSlope /= finalSlopeCount

            If finalSlope / maxSlope < min Then Return False
            If y.Max >= toZero Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Forcibly moves all of the curve to zero if the first pt is not zero. Does nothing if there is nothing in the curve.
        ''' </summary>
        Public Sub MoveToZeroPt()
            ' Passes minus the first displacement to Array_AddVal so the curve starts at zero; P
            ' is untouched. An empty y array throws when y(0) is read.
            If Curve.y Is Nothing Then Exit Sub
            Dim initialPt As Double

            initialPt = Curve.y(0)
            If initialPt = 0 Then Exit Sub

            GeometryHelpers.Array_AddVal(Curve.y, -initialPt)
        End Sub

        ''' <summary>
        ''' Negates all Y values.
        ''' </summary>
        Public Sub ReverseY()
            If Curve.y Is Nothing Then Exit Sub

            GeometryHelpers.Array_Multiply(Curve.y, -1)
        End Sub

        ''' <summary>
        ''' Negates all P values.
        ''' </summary>
        Public Sub ReverseP()
            If Curve.y Is Nothing Then Exit Sub

            GeometryHelpers.Array_Multiply(Curve.P, -1)
        End Sub

        ''' <summary>
        ''' Reads everything from tl, not from this instance. In the name, hyphens become
        ''' underscores and spaces and parentheses are removed, so "Pile A-1 (x)" becomes
        ''' "PileA_1x". Any exception adds a jsonGenerationError entry and returns the keys gathered
        ''' so far.
        ''' </summary>
        Public Function GenerateLoadTestJSON(tl As LoadTestData) As Dictionary(Of String, Object)
            Dim ldt As New Dictionary(Of String, Object)
            Try
                ldt.Add("name", tl.Name.Replace("-", "_").Replace(" ", "").Replace(" ", "").Replace("(", "").Replace(")", "")) 'To avoid ref errors
                ldt.Add("mydate", tl.MyDate.ToString("yyyy-MM-dd"))
                ldt.Add("myoperator", tl.MyOperator)
                ldt.Add("mycompany", tl.MyCompany)
                ldt.Add("loadtesttype", tl.LoadTestType)
                ldt.Add("loadtestcode", GetLoadTestCode(tl.LoadTestType))
                ldt.Add("loadtestdescription", GetLoadTestDescription(tl.LoadTestType))
                ldt.Add("istensiontest", tl.IsTensionTest)
                ldt.Add("combotest", tl.IsCompressionTest)

                ' PileID is stored under the "piletype" key, and only when it is non-empty.
                If Not String.IsNullOrEmpty(tl.PileID) Then
                    ldt.Add("piletype", tl.PileID)
                End If

                ' The points list and the summary appear only for a non-empty curve.
                If tl.Curve.P IsNot Nothing AndAlso tl.Curve.P.Length > 0 Then
                    Dim LdtList As New List(Of Dictionary(Of String, Double))

                    For i As Integer = 0 To tl.Curve.P.GetUpperBound(0)
                        Dim newDict As New Dictionary(Of String, Double)

                        newDict.Add("x", tl.Curve.P(i))
                        newDict.Add("y", tl.Curve.y(i))

                        LdtList.Add(newDict)
                    Next

                    ldt.Add("points", LdtList)

                    Dim newsumm As New Dictionary(Of String, Double)

                    Dim maxP As Double = tl.Curve.P.Max()
                    Dim maxY As Double = tl.Curve.y.Max()

                    Dim minP As Double = tl.Curve.P.Min()
                    Dim minY As Double = tl.Curve.y.Min()

                    newsumm.Add("ultimatecapacitycompression", maxP)
                    newsumm.Add("ultimatedisplacementcompression", maxY)

                    ' IndexOf returns the first slot holding the peak P, so sdfatmaxp is the y at
                    ' the first occurrence of the peak.
                    Dim maxPId As Integer = Array.IndexOf(tl.Curve.P, maxP)
                    newsumm.Add("sdfatmaxp", tl.Curve.y(maxPId))

                    ' Tension extremes are added only for tests flagged as tension whose smallest
                    ' P is negative.
                    If tl.IsTensionTest = True AndAlso minP < 0 Then

                        newsumm.Add("ultimatecapacitytension", minP)
                        newsumm.Add("ultimatedisplacementtension", minY)
                    End If

                    ' The initial stiffness uses exactly the first three points; shorter curves
                    ' get no stiffness entry.
                    If tl.Curve.P.Length >= 3 Then
                        Dim istart = Math.Min(3, tl.Curve.P.Length)
                        Dim xf As New List(Of Double)
                        Dim yf As New List(Of Double)

                        For i As Integer = 0 To istart - 1
                            xf.Add(tl.Curve.P(i))
                            yf.Add(tl.Curve.y(i))
                        Next

                        Dim initialStiffness = CalculateInitialStiffness(xf.ToArray(), yf.ToArray())
                        newsumm.Add("initialstiffness", initialStiffness)
                    End If

                    ldt.Add("summary", newsumm)
                End If

            Catch ex As Exception
                ldt.Add("jsonGenerationError", "Error while creating json of testload " & ex.Message)
            End Try

            Return ldt
        End Function

        ''' <summary>
        ''' Returns the least-squares slope of x against y, (n·Σxy − Σx·Σy)/(n·Σy² − (Σy)²).
        ''' Example: x={0,10,20}, y={0,1,2}: Σy=3, Σx=30, Σxy=50 and Σy²=5, so (150−90)/(15−9)=10.
        ''' When all y are equal the denominator is near zero and 0 is returned. y must be at least
        ''' as long as x.
        ''' </summary>
        Public Function CalculateInitialStiffness(x As Double(), y As Double()) As Double
            Dim n As Integer = x.Length
            Dim sumY As Double = 0
            Dim sumX As Double = 0
            Dim sumXY As Double = 0
            Dim sumY2 As Double = 0
            Dim i As Integer

            For i = 0 To n - 1
                sumY += y(i)
                sumX += x(i)
                sumXY += y(i) * x(i)
                sumY2 += y(i) * y(i)
            Next

            Dim denominator As Double = n * sumY2 - sumY * sumY

            If Math.Abs(denominator) < 0.000000000000001 Then
                Return 0
            Else
                Return (n * sumXY - sumY * sumX) / denominator
            End If
        End Function

        ''' <summary>
        ''' Returns the absolute value of the maximum that Array_FindMax gives for y, or
        ''' defaultValue when there are no displacements or that maximum is exactly zero. Example: a
        ''' maximum of -1 gives 1.
        ''' </summary>
        Public Function ReturnMaxY(ByRef defaultValue As Double) As Double
            If Curve.y Is Nothing Then Return defaultValue
            If Curve.y.GetUpperBound(0) < 0 Then Return defaultValue

            Dim maxv As Double = GeometryHelpers.Array_FindMax(Curve.y)

            If maxv = 0 Then Return defaultValue

            Return Math.Abs(maxv)

        End Function
    End Class

End Module
