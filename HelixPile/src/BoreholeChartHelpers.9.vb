Imports System.Xml

Partial Module BoreholeChartHelpers

#Region "Projection Settings"
    Partial Public Class AdjustableText

        ''' <summary>
        ''' Maps a column type index to its display text. Each index from 0 to 37 returns the
        ''' decoder's output for its own fixed key. Any other value, negatives included, falls to
        ''' Case Else and yields an empty string instead of an error, so a caller can test for "" to
        ''' spot an unknown type. ColType is ByRef but is only read.
        ''' </summary>
        Public Shared Function ReturnTypeDescription(ByRef ColType As Integer) As String
            Select Case ColType
                Case 0
                    Return TextDecoder.Decode("", 63319)
                Case 1
                    Return TextDecoder.Decode("", 63155)
                Case 2
                    Return TextDecoder.Decode("", 60781)
                Case 3
                    Return TextDecoder.Decode("", 61692)
                Case 4
                    Return TextDecoder.Decode("", 60735)
                Case 5
                    Return TextDecoder.Decode("", 59595)
                Case 6
                    Return TextDecoder.Decode("", 58551)
                Case 7
                    Return TextDecoder.Decode("", 58731)
                Case 8
                    Return TextDecoder.Decode("", 59202)
                Case 9
                    Return TextDecoder.Decode("", 60860)
                Case 10
                    Return TextDecoder.Decode("", 62411)
                Case 11
                    Return TextDecoder.Decode("", 63591)
                Case 12
                    Return TextDecoder.Decode("", 60765)
                Case 13
                    Return TextDecoder.Decode("", 58030)
                Case 14
                    Return TextDecoder.Decode("", 57984)
                Case 15
                    Return TextDecoder.Decode("", 60198)
                Case 16
                    Return TextDecoder.Decode("", 63629)
                Case 17
                    Return TextDecoder.Decode("", 62839)
                Case 18
                    Return TextDecoder.Decode("", 58446)
                Case 19
                    Return TextDecoder.Decode("", 60344)
                Case 20
                    Return TextDecoder.Decode("", 57659)
                Case 21
                    Return TextDecoder.Decode("", 62590)
                Case 22
                    Return TextDecoder.Decode("", 59071)
                Case 23
                    Return TextDecoder.Decode("", 58950)
                Case 24
                    Return TextDecoder.Decode("", 60946)
                Case 25
                    Return TextDecoder.Decode("", 60774)
                Case 26
                    Return TextDecoder.Decode("", 61124)
                Case 27
                    Return TextDecoder.Decode("", 58480)
                Case 28
                    Return TextDecoder.Decode("", 62606)
                Case 29
                    Return TextDecoder.Decode("", 60609)
                Case 30
                    Return TextDecoder.Decode("", 63620)
                Case 31
                    Return TextDecoder.Decode("", 61291)
                Case 32
                    Return TextDecoder.Decode("", 61799)
                Case 33
                    Return TextDecoder.Decode("", 60585)
                Case 34
                    Return TextDecoder.Decode("", 62559)
                Case 35
                    Return TextDecoder.Decode("", 62162)
                Case 36
                    Return TextDecoder.Decode("", 62723)
                Case 37
                    Return TextDecoder.Decode("", 62825)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Returns sub-type names only for the column types that have sub types, and Nothing for
        ''' every other type, so callers must check for Nothing before iterating. Type 29 builds its
        ''' list from the data-point input descriptions, type 31 has two fixed entries, and type 34
        ''' defers to the borehole renderer.
        ''' </summary>
        Public Shared Function ReturnSubTypeListDescriptionText(ByRef ColType As Integer) As List(Of String)
            Select Case ColType
                Case 29
                    Dim Lst As New List(Of String)
                    ' The loop starts at 1, so list position 0 holds the description of input 1
                    ' and position 259 holds input 260. A caller mapping a selected list index
                    ' back to an input number must add 1.
                    For i As Integer = 1 To 260
                        Lst.Add(SeriesTools.DataPoint.GetInputDescription(i, True))
                    Next
                    Return Lst
                Case 31
                    Dim Lst As New List(Of String)
                    ' There are only two entries here, so 0 and 1 are the only valid list
                    ' selections for this type.
                    Lst.Add(TextDecoder.Decode("", 59753))
                    Lst.Add(TextDecoder.Decode("", 59978))
                    Return Lst
                Case 34
                    Dim Lst As New List(Of String)
                    ' ReturnColSubTypeList ignores ColType and lists every borehole column sub
                    ' type from 0 through BoreholeColumn.SubItemLast, so for this type the list
                    ' index equals the sub-type number.
                    Lst = BoreholeDrawing.BoreholeRenderer.ReturnColSubTypeList(ColType)
                    Return Lst
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Follows the same pattern as ReturnTypeDescription but for raw data kinds: indices 0 to
        ''' 18 each return decoded text for a fixed key, and anything else returns an empty string.
        ''' </summary>
        Public Shared Function ReturnRawDataDescription(ByRef RawType As Integer) As String
            Select Case RawType
                Case 0
                    Return TextDecoder.Decode("", 59912)
                Case 1
                    Return TextDecoder.Decode("", 58591)
                Case 2
                    Return TextDecoder.Decode("", 59527)
                Case 3
                    Return TextDecoder.Decode("", 63331)
                Case 4
                    Return TextDecoder.Decode("", 62488)
                Case 5
                    Return TextDecoder.Decode("", 63299)
                Case 6
                    Return TextDecoder.Decode("", 60451)
                Case 7
                    Return TextDecoder.Decode("", 59296)
                Case 8
                    Return TextDecoder.Decode("", 60372)
                Case 9
                    Return TextDecoder.Decode("", 63559)
                Case 10
                    Return TextDecoder.Decode("", 60732)
                Case 11
                    Return TextDecoder.Decode("", 59769)
                Case 12
                    Return TextDecoder.Decode("", 62076)
                Case 13
                    Return TextDecoder.Decode("", 61428)
                Case 14
                    Return TextDecoder.Decode("", 59733)
                Case 15
                    Return TextDecoder.Decode("", 62615)
                Case 16
                    Return TextDecoder.Decode("", 60537)
                Case 17
                    Return TextDecoder.Decode("", 58190)
                Case 18
                    Return TextDecoder.Decode("", 62194)
                Case Else
                    Return ""
            End Select
        End Function

        'these should be adjusted regarding graphic parameters 
        Public Sub Rescale(ByRef RateX As Double, ByRef RateY As Double, ByVal FontConsider As Boolean)

            ' Position scales per axis: with RateX 2 and RateY 0.5, a box at (100, 40) moves to
            ' (200, 20).
            X *= RateX
            Y *= RateY

            ' A Width or Height of 1 or less is left unchanged, so a size of 0 or 1 survives any
            ' rescale. A width of 80 with RateX 2 becomes 160.
            If Width > 1 Then Width *= RateX
            If Height > 1 Then Height *= RateY

            If FontConsider Then
                ' The font follows the smaller of the two rates, so text still fits when the axes
                ' stretch unevenly. With RateX 2 and RateY 0.5, Rate is 0.5 and a 10 pt font
                ' becomes 5 pt. A new Font replaces MyFont, keeping its family and style.
                Dim Rate As Double = Math.Min(RateX, RateY)
                MyFont = New Font(MyFont.FontFamily, CSng(MyFont.Size * Rate), MyFont.Style)
            End If
        End Sub
    End Class


    Partial Public Class BoreholeColumnAxisSetting
        ''' <summary>
        ''' Holds the settings for one axis of a chart column: value range and tick steps, header
        ''' and value fonts, marker, colors and visibility flags. Clone copies all of them and
        ''' WriteToXML stores all of them.
        ''' </summary>
        Public Type As Integer
        Public SubType As Integer
        Public AutoScale As Boolean
        Public ValMin As Double
        Public ValMax As Double
        Public MajorStep As Double
        Public MinorStepVisible As Boolean
        Public MinorStep As Double
        Public HeaderTitle As String
        ''' <summary>
        ''' Both fonts have field initialisers, so a new setting never starts with a null font;
        ''' Clone and WriteToXML read the fonts without a check.
        ''' </summary>
        Public HeaderFont As Font = New Font("Calibri", 5) 'This is Title Font
        Public ValueFont As Font = New Font("Calibri", 4) 'This is Value Font
        Public MarkerStyle As Integer
        Public MarkerSize As Integer
        Public UseBackColor As Boolean = False
        Public BackColor As Color = Color.Black
        Public FrontColor As Color = Color.Black
        Public LineIsVisible As Boolean = True
        Public ShowValue As Boolean

        ''' <summary>
        ''' Makes an independent copy. Value fields and colors copy by value, while each Font is
        ''' cloned, so disposing or replacing a font on the copy leaves the original's fonts
        ''' untouched.
        ''' </summary>
        Public Function Clone() As BoreholeColumnAxisSetting
            Return New BoreholeColumnAxisSetting With {
            .Type = Type,
            .SubType = SubType,
            .AutoScale = AutoScale,
            .ValMin = ValMin,
            .ValMax = ValMax,
            .MajorStep = MajorStep,
            .MinorStepVisible = MinorStepVisible,
            .MinorStep = MinorStep,
            .HeaderTitle = HeaderTitle,
            .HeaderFont = CType(HeaderFont.Clone, Font),
            .ValueFont = CType(ValueFont.Clone, Font),
            .MarkerStyle = MarkerStyle,
            .MarkerSize = MarkerSize,
            .UseBackColor = UseBackColor,
            .BackColor = BackColor,
            .FrontColor = FrontColor,
            .LineIsVisible = LineIsVisible,
            .ShowValue = ShowValue
        }

        End Function
        ''' <summary>
        ''' Writes one BoreholeColumnAxisSetting element with the given ID as an attribute and one
        ''' child element per field. Numbers and flags reach WriteElementString through Visual
        ''' Basic's implicit conversion to String, so booleans appear as True or False.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("BoreholeColumnAxisSetting")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Type", Type)
            w.WriteElementString("SubType", SubType)
            w.WriteElementString("AutoScale", AutoScale)
            w.WriteElementString("ValMin", ValMin)
            w.WriteElementString("ValMax", ValMax)
            w.WriteElementString("MajorStep", MajorStep)
            ' HeaderTitle is written between MajorStep and MinorStepVisible, not in field order. A
            ' reader that takes children by position instead of by name must follow this sequence.
            w.WriteElementString("HeaderTitle", HeaderTitle)
            w.WriteElementString("MinorStepVisible", MinorStepVisible)
            w.WriteElementString("MinorStep", MinorStep)
            ' Fonts go through the three-argument FontToXML, which nests Name, Size and Style
            ' under an element named HeaderFont or ValueFont whose Type attribute repeats that
            ' name.
            FontToXML(HeaderFont, w, "HeaderFont")
            FontToXML(ValueFont, w, "ValueFont")
            w.WriteElementString("MarkerStyle", MarkerStyle)
            w.WriteElementString("MarkerSize", MarkerSize)
            w.WriteElementString("UseBackColor", UseBackColor)
            ' Each color is stored as its 32-bit ARGB integer, which Color.FromArgb turns back
            ' into the same color with alpha included.
            w.WriteElementString("BackColor", BackColor.ToArgb)
            w.WriteElementString("FrontColor", FrontColor.ToArgb)
            w.WriteElementString("LineIsVisible", LineIsVisible)
            w.WriteElementString("ShowValue", ShowValue)
            w.WriteEndElement()
        End Sub

    End Class
#End Region


End Module

Module BoreholeDrawing

    ''' <summary>
    ''' The text of a borehole log's data cell: a column type (the kind of test) and a sub type
    ''' (the quantity the test records) pick the values of one boring between two depths.
    ''' </summary>
    Public Class BoreholeRenderer

        ''' <summary>
        ''' The values of type SubType recorded by the tests of kind ColType of boring BoringIndex
        ''' between TopDepth and BottomDepth (both included): the record handed in first, then the
        ''' project's other tests; joined with commas, empty where none is found.
        ''' </summary>
        Public Shared Function ReturnBoringDataAtDepth(ByRef Boring As BoringHelpers.Boring, ByVal BoringIndex As Integer, ByVal TopDepth As Double, ByVal BottomDepth As Double,
                                                       ByVal ColType As Integer, ByVal SubType As Integer, ByRef Tests As TestDataHolder.ProjectTests, ByRef Record As TestDataModule.TestRecord2) As String
            ' The handed-in record goes in first, so its values lead the result. The project lists
            ' follow in a fixed order (primary, field vane, tertiary, triaxial, UU, direct shear,
            ' sieve, OCR profiles, density), and that order sets the order of the joined values.
            Dim Records As New List(Of TestDataModule.TestRecord2)
            If Record IsNot Nothing Then Records.Add(Record)
            If Tests IsNot Nothing Then
                For Each TestList As List(Of TestDataModule.TestRecord2) In New List(Of TestDataModule.TestRecord2)() {Tests.PrimaryTests, Tests.FieldVaneTests, Tests.TertiaryTests, Tests.TriaxialTests, Tests.UU_Tests, Tests.DirectShear, Tests.SieveTests, Tests.OCRprofiles, Tests.DensityTests}
                    For Each rec As TestDataModule.TestRecord2 In TestList
                        ' The Contains check skips a record already gathered, so the handed-in
                        ' record is not counted twice when it also sits in one of the project
                        ' lists.
                        If Not Records.Contains(rec) Then Records.Add(rec)
                    Next
                Next
            End If
            Dim Values As New List(Of String)
            For Each rec As TestDataModule.TestRecord2 In Records
                ' A record counts only when both its boring index and its test type match and its
                ' depth lies in the closed range. With TopDepth 10 and BottomDepth 15, records at
                ' 10 and at 15 are taken, but one at 15.01 is not.
                If rec.BoringIndex = BoringIndex AndAlso rec.TestType = ColType AndAlso rec.Position.Depth >= TopDepth AndAlso rec.Position.Depth <= BottomDepth Then
                    ' A record with no value for the requested sub type returns Nothing and is
                    ' skipped, so it leaves no empty slot between commas.
                    Dim Value As Object = rec.GetValByType(SubType, Nothing)
                    ' Values are rounded to three decimals before being turned into text: 12.34567
                    ' gives "12.346" and 2.0 gives "2".
                    If Value IsNot Nothing Then Values.Add(Math.Round(CDbl(Value), 3).ToString)
                End If
            Next
            Return String.Join(", ", Values)
        End Function

        ''' <summary>
        ''' The names of the sub types a data column can show, in sub-type order (the borehole
        ''' column's sub-type descriptions).
        ''' </summary>
        Public Shared Function ReturnColSubTypeList(ByRef ColType As Integer) As List(Of String)
            ' ColType is never consulted, so every column type gets the same list. The loop bound
            ' is inclusive, giving SubItemLast + 1 entries, with index i holding the description
            ' of sub type i.
            Dim Lst As New List(Of String)
            For SubType As Integer = 0 To BoreholeChartHelpers.BoreholeColumn.SubItemLast
                Lst.Add(BoreholeChartHelpers.BoreholeColumn.ReturnSubTypeDescription(SubType))
            Next
            Return Lst
        End Function

    End Class

End Module
