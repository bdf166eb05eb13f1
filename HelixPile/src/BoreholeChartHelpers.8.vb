Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Collections.Generic
Imports System.Numerics
Imports System.Drawing
Imports System.Xml

Partial Module BoreholeChartHelpers

    Partial Public Class AdjustableText


        ''' <summary>
        ''' TextType selects the source of the string: the cell's own Text, fields of the boring,
        ''' the project address, the general info, or, through DataSelector, a value from the
        ''' clicked test record or sample. A case that returns nothing falls through to the empty
        ''' string at the end. TriaxialId and ShearId are used only as numbers, in the scale and
        ''' figure labels.
        ''' </summary>
        Public Function ReturnText(ByRef Cross As TestDataHolder.ProjectTests, ByRef Boring As BoringHelpers.Boring, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef TriaxialId As Integer, ByRef ShearId As Integer, Optional ByRef ClickedRawData As TestDataModule.TestRecord2 = Nothing, Optional ByRef Samp As SoilSampleModule.SoilSample = Nothing) As String

            Dim SamplerName As String

            Select Case TextType

                Case Code0
                    Return Text

                Case BoreholeName

                    Return Boring.Name

                Case Code2

                    Return CountryLookup.GeneralInfo().Company

                Case Code3

                    Return Boring.LoggedBy

                Case CheckedByName

                    Return Boring.CheckedBy

                Case Code5

                    If Boring.DateStarted Is Nothing Then Return ""
                    ' The stored date is converted to Date, and ToShortDateString formats it with
                    ' the current culture.
                    Dim da As Date = Boring.DateStarted
                    Return da.ToShortDateString

                Case 6
                    If Boring.DateCompleted Is Nothing Then Return ""
                    Dim da As Date = Boring.DateCompleted
                    Return da.ToShortDateString

                Case Code7
                    If Boring Is Nothing Then Return ""
                    ' ReturnObject turns a missing value into "" instead of throwing.
                    Return ReturnObject(Boring.TotalDepth)

                Case 8
                    If Boring Is Nothing Then Return ""
                    Return ReturnObject(Boring.FigureName)


                Case 9
                    If Boring Is Nothing Then Return ""
                    Return ReturnObject(Boring.Latitude)

                Case 10
                    If Boring Is Nothing Then Return ""
                    Return ReturnObject(Boring.Longitude)

                Case 11

                Case 12
                    Return CountryLookup.GeneralInfo().Name

                Case 13
                    Return CountryLookup.GeneralInfo().FileNumber

                Case 14
                    Return ReturnObject(Boring.DepthStartWaterTable)

                Case 15
                    Return ReturnObject(Boring.DepthWaterTable)

                Case 16
                    Return CStr(Cross.ProjectInfo.Address.Latitude)

                Case 17
                    Return CStr(Cross.ProjectInfo.Address.Longitude)

                Case Code18
                    Return Cross.ProjectInfo.Address.Street

                Case 19
                    Return Cross.ProjectInfo.Address.City

                Case 20
                    ' City and state are joined with a bare comma and no space, for example
                    ' "City,State".
                    Return String.Concat(Cross.ProjectInfo.Address.City, ",", Cross.ProjectInfo.Address.State)


                Case 21
                    Return ReturnObject(Boring.ExtraData)

                Case 22

                    ' Only the value 1 gives the English label; every other value, including 0,
                    ' gives the metric one.
                    If GeneralInfo.UnitSystem = 1 Then

                        Return "UNIT SYSTEM [ENGLISH]"

                    Else

                        Return "UNIT SYSTEM [METRIC]"

                    End If


                Case 23

                    Return CountryLookup.GeneralInfo().Company


                Case 24

                    If Boring Is Nothing Then Return ""
                    Return Boring.DrillMethod


                Case 25
                    If Boring Is Nothing Then Return ""
                    Return ReturnObject(Boring.SPT_TYPE)


                Case 26

                    If Boring Is Nothing Then Return ""

                    ' The new list is replaced at once by the list from the boring.
                    Dim list = New List(Of Integer)
                    list = Boring.ReturnListOfSamplerTypes

                    Dim Index As Integer = -1

                    ' Index counts the loop passes, so every entry except the first is preceded by
                    ' a comma. Two types give "FullA - QuickA (Not To Scale),FullB - QuickB (Not
                    ' To Scale)".
                    For Each SamplerType As Integer In list
                        Index += 1

                        If Index > 0 Then SamplerName += ","
                        SamplerName += SoilSampleModule.SoilSample.ReturnSamplerFull(SamplerType) + " - " + SoilSampleModule.SoilSample.ReturnSamplerQuickDescribe(SamplerType) + " (Not To Scale)"

                    Next

                    ' If the boring has no sampler types, control falls out of the Select and the
                    ' method returns "".
                    If SamplerName <> "" Then
                        Return SamplerName

                    End If

                Case 27

                    ' For example, TriaxialId 50 and ShearId 100 give "SCALE:  1 : 50
                    ' HorizontalScale    SCALE:  1 : 100".
                    Return "SCALE:  1 : " & TriaxialId & "   HorizontalScale    " & "SCALE:  1 : " & ShearId


                Case Code28
                    If Boring Is Nothing Then Return ""

                    If Boring.FigureName Is Nothing = False Then
                        ' For example, FigureName "Fig" with TriaxialId 3 gives "Fig - 3".
                        Return Boring.FigureName & " - " & TriaxialId
                    Else

                        Return ""
                    End If

                Case Code29
                    If ClickedRawData Is Nothing Then Return ""
                    ' The value chosen by DataSelector is rounded to that selector's digit count.
                    ' Results below a stored threshold are shown as blank, and the returned Double
                    ' is converted to a string.
                    Dim o = ClickedRawData.GetValByType(DataSelector, Nothing)
                    If o Is Nothing Then Return ""
                    Dim val As Double = o
                    Dim rounddigits As Integer = SeriesTools.DataPoint.ReturnRoundDigits(DataSelector)

                    val = Math.Round(val, rounddigits)

                    If val < BinaryResources.GetDouble(8) Then Return ""
                    Return val

                Case Code30
                    If ClickedRawData Is Nothing Then Return ""

                    ' The raw rows are first read as consolidation data. If they are of another
                    ' type, the cast in For Each throws, the Catch absorbs it, and the triaxial
                    ' pass below is tried instead. The first row that yields a value returns it,
                    ' and rows with a missing optional value are skipped by Continue For.
                    Try
                        For Each range As ConsolidationData.ConsolidationRawData In ClickedRawData.RawDataList
                            Select Case DataSelector
                                Case 0
                                    Dim val = range.Diameter_mm

                                    ' In English units the millimetre value is divided by a stored
                                    ' factor and rounded to 2 places. In metric units it is
                                    ' returned as stored.
                                    If GeneralInfo.UnitSystem = 1 Then
                                        val = Math.Round(val / BinaryResources.GetDouble(744), 2)
                                    End If

                                    Return val
                                Case 1
                                    Dim val = range.Height_mm

                                    If GeneralInfo.UnitSystem = 1 Then
                                        val = Math.Round(val / BinaryResources.GetDouble(744), 2)
                                    End If

                                    Return val
                                Case 2
                                    Return Math.Round(range.Water_Content, 2)
                                Case 3
                                    If range.VoidRatioInitial Is Nothing Then Continue For
                                    Return Math.Round(CDbl(range.VoidRatioInitial), 3).ToString
                                Case 4
                                    ' Densities use Style + 1 decimals, so Style 2 gives 3 places,
                                    ' while the pressures below use Style itself.
                                    Return Math.Round(range.Wet_Density, GeneralInfo.Style + 1).ToString
                                Case 5
                                    Return Math.Round(range.Dry_Density, GeneralInfo.Style + 1).ToString
                                Case 6
                                    Return Math.Round(range.SaturationInitial, 2).ToString
                                Case 7
                                    Return Math.Round(range.Water_Content_After, 2).ToString
                                Case 8
                                    If range.VoidRatioFinal Is Nothing Then Continue For
                                    Return Math.Round(CDbl(range.VoidRatioFinal), 3).ToString
                                Case 9

                                Case 10
                                    Return Math.Round(range.Dry_Density_After, GeneralInfo.Style + 1).ToString
                                Case 11
                                    Return Math.Round(range.SaturationFinal, 2).ToString
                                Case 12
                                    If range.Po Is Nothing Then Continue For
                                    Return Math.Round(CDbl(range.Po), GeneralInfo.Style).ToString
                                Case 13
                                    If range.Pmax Is Nothing Then Continue For
                                    Return Math.Round(CDbl(range.Pmax), GeneralInfo.Style).ToString
                                Case 14
                                Case 15

                                Case 16
                                    Return Math.Round(range.Gs, 3).ToString
                            End Select
                        Next

                    Catch ex As Exception


                    End Try
                    Try
                        ' Triaxial rows are rounded to GeneralInfo.Alignment decimals. A selector
                        ' that matches neither stored code, or an empty list, ends in "".
                        For Each range As GeotacImporter.TriaxialTest In ClickedRawData.RawDataList
                            Select Case DataSelector
                                Case BinaryResources.GetInt(28)
                                    Return Math.Round(range.Diameter, GeneralInfo.Alignment)
                                Case BinaryResources.GetInt(14)
                                    Return Math.Round(range.Height, GeneralInfo.Alignment)
                            End Select
                        Next

                    Catch ex As Exception


                    End Try

                Case 31
                    ' Selector 0 gives the full sampler name and selector 1 gives the sample name;
                    ' any other selector gives "".
                    If Samp Is Nothing Then Return ""

                    Select Case DataSelector
                        Case 0
                            Return SoilSampleModule.SoilSample.ReturnSamplerFull(Samp.Type)
                        Case 1
                            Return Samp.Name

                    End Select

                Case 32
                    Return GeneralInfo.Grade
                Case 33
                    Return GeneralInfo.Coating

                Case 34

                    If ClickedRawData Is Nothing Then Return ""
                    Try
                        ' The start and end depth are both the record's depth, so a single depth
                        ' is queried. Any exception leaves the method to return "".
                        Return BoreholeDrawing.BoreholeRenderer.ReturnBoringDataAtDepth(Boring, ClickedRawData.BoringIndex, ClickedRawData.Position.Depth, ClickedRawData.Position.Depth, DataSelector, Margin, Cross, ClickedRawData)

                    Catch ex As Exception

                    End Try

                Case 35
                    If ClickedRawData Is Nothing Then Return ""
                    ' For example, a depth of 12.34567 is shown as "12.346".
                    Return Math.Round(ClickedRawData.Position.Depth, 3).ToString

                Case 36
                    Return GeneralInfo.Panel
                Case 37
                    Return GeneralInfo.Thickness

            End Select


            Return ""

        End Function


        ''' <summary>
        ''' Any non-Nothing value is converted to String. A value that cannot be converted throws,
        ''' and for text drawn through Draw that exception is caught there.
        ''' </summary>
        Public Function ReturnObject(ByRef Value As Object) As String
            If Value Is Nothing = True Then
                Return ""
            Else
                Return CType(Value, String)
            End If
        End Function


        ''' <summary>
        ''' The text comes from ReturnText with the current general info. Any exception ends drawing
        ''' silently, and an empty result draws nothing. The position is the caller's offset plus
        ''' the cell's own X and Y, so X 100 with Me.X 45 draws at 145.
        ''' </summary>
        Public Sub Draw(ByRef G As Graphics, ByRef X As Integer, ByRef Y As Integer, ByRef MyBrush As Brush, ByRef Cross As TestDataHolder.ProjectTests, ByRef Boring As BoringHelpers.Boring, ByRef TriaxialID As Integer, ByRef ShearID As Integer, Optional ByRef ClickedRawData As TestDataModule.TestRecord2 = Nothing, Optional ByRef samp As SoilSampleModule.SoilSample = Nothing)

            Dim MyString As String
            Try

                MyString = ReturnText(Cross, Boring, CountryLookup.GeneralInfo(), TriaxialID, ShearID, ClickedRawData, samp)

            Catch ex As Exception
                Exit Sub

            End Try

            If MyString <> "" Then
                Dim NewRect As Rectangle

                ' With a positive width and height, the text is laid out inside the rectangle,
                ' with Flags as the horizontal alignment and VerticalAlignment as the line
                ' alignment. Otherwise it is drawn from a single point without a bounding box.
                If Width > 0 And Height > 0 Then
                    NewRect.X = X + Me.X
                    NewRect.Y = Y + Me.Y
                    NewRect.Width = Me.Width
                    NewRect.Height = Me.Height
                    Dim sf As New StringFormat

                    sf.Alignment = Flags
                    sf.LineAlignment = VerticalAlignment
                    G.DrawString(MyString, MyFont, MyBrush, NewRect, sf)
                Else


                    Dim q As Integer = X + Me.X
                    Dim r As Integer = Y + Me.Y

                    G.DrawString(MyString, MyFont, MyBrush, q, r)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Writes one AdjustableText element. Flags is stored under the name "HorizontalAlignment",
        ''' and ReadXML maps it back to Flags, so the names in both methods must stay in step.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As Integer)

            w.WriteStartElement("AdjustableText")
            w.WriteElementString("Text", Text)
            w.WriteElementString("TextType", TextType)
            w.WriteElementString("VerticalAlignment", VerticalAlignment)
            w.WriteElementString("HorizontalAlignment", Flags)

            w.WriteElementString("X", CStr(X))
            w.WriteElementString("Y", Y)
            w.WriteElementString("Width", Width)
            w.WriteElementString("Height", Height)

            FontToXML(MyFont, w, "MyFont")

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Mirrors WriteToXML. Elements that are missing leave the current values, and numeric text
        ''' is converted to each field's type, so non-numeric text throws.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As XmlNodeList)

            For Each Node As XmlNode In Nodes

                Select Case Node.LocalName

                    Case "Text"
                        Text = Node.InnerText
                    Case "TextType"
                        TextType = Node.InnerText
                    Case "VerticalAlignment"
                        VerticalAlignment = Node.InnerText
                    Case "HorizontalAlignment"
                        Flags = Node.InnerText
                    Case "X"
                        X = Node.InnerText
                    Case "Y"
                        Y = Node.InnerText
                    Case "Width"
                        Width = Node.InnerText
                    Case "Height"
                        Height = Node.InnerText
                    Case "MyFont"
                        FontFromXML(MyFont, Node.ChildNodes)

                End Select

            Next

        End Sub


    End Class


End Module
