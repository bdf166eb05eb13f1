Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Xml
Imports DeepEx2
Imports System.Math

Partial Friend Module BoreholeChartHelpers

    ''' <summary>
    ''' Writes a font as an element named MyTag, with a Type attribute equal to that same tag and
    ''' child elements Name, Size and Style. FontFromXML reads these children back, parsing Style
    ''' with CInt, so the Style text must be the enum's numeric value.
    ''' </summary>
    Public Sub FontToXML(ByRef MyFont As Font, ByRef Writer As XmlWriter, ByRef MyTag As String)
        Writer.WriteStartElement(MyTag)
        Writer.WriteAttributeString("Type", MyTag)
        Writer.WriteElementString("Name", MyFont.Name)
        Writer.WriteElementString("Size", MyFont.Size)
        Writer.WriteElementString("Style", MyFont.Style)
        Writer.WriteEndElement()
    End Sub

    Public Sub FontFromXML(ByRef MyFont As Font, ByRef Nodes As XmlNodeList)
        'reads back what FontToXML writes
        Dim Name As String = MyFont.Name, Size As Single = MyFont.Size, Style As FontStyle = MyFont.Style
        For Each N As XmlNode In Nodes
            ' Children with any other local name are ignored, so extra elements under the font
            ' element do no harm.
            Select Case N.LocalName
                Case "Name" : Name = N.InnerText
                Case "Size" : Size = CSng(N.InnerText)
                Case "Style" : Style = CType(CInt(N.InnerText), FontStyle)
            End Select
        Next
        ' MyFont is ByRef, so the caller's variable now refers to the new Font. The old Font is
        ' not disposed here.
        MyFont = New Font(Name, Size, Style)
    End Sub
    ''' <summary>
    ''' Uses the same layout as the three-argument overload, except that the Type attribute takes
    ''' MyType, so the element name and the attribute can differ.
    ''' </summary>
    Public Sub FontToXML(ByRef MyFont As Font, ByRef Writer As XmlWriter, ByRef MyTag As String, ByRef MyType As String)
        Writer.WriteStartElement(MyTag)
        Writer.WriteAttributeString("Type", MyType)
        Writer.WriteElementString("Name", MyFont.Name)
        Writer.WriteElementString("Size", MyFont.Size)
        Writer.WriteElementString("Style", MyFont.Style)
        Writer.WriteEndElement()
    End Sub

    Partial Public Class BoreholeTemplate
#Region "Properties"
        ''' <summary>
        ''' A template is an ordered list of columns, each appended after the last, plus the header
        ''' boxes placed around them. Height and Width give the page size against which the bottom
        ''' header boxes are laid out.
        ''' </summary>
        Public Name As String
        Public Columns As New List(Of BoreholeColumn)
        Public HeaderBoxes As New List(Of HeaderBox)
        ''' <summary>
        ''' The full-width header boxes built in CreateNewTemplate use X 1 and Width 1662, which
        ''' matches this default Width.
        ''' </summary>
        Public Height As Integer = 1381
        Public Width As Integer = 1662
        Public ColumnStartY As Integer = 325
        Public ColumnEndY As Integer = 1663
        Public BorderWidth As Integer = 1
        Public Const DefaultMode As Integer = 0
        Public Const StyleSolid As Integer = 1
        Public LineWidth As Integer = 1
        Public Tag As String
        Public DepthScale As Double = 9
        Public LabelGap As Double = 9
#End Region

        ''' <summary>
        ''' Tag is drawn from the project's template counter only when asked. Otherwise it stays
        ''' Nothing until SetTagByProj is called.
        ''' </summary>
        Sub New(Optional ByVal GeneratingTemplateTag As Boolean = False)
            If GeneratingTemplateTag = True Then
                Tag = ProjectModels.GeoBaseProjectInfo.GetNextTemplateTag()
            End If

        End Sub
        ''' <summary>
        ''' Takes a fresh tag on every call, replacing any tag the template already had.
        ''' </summary>
        Public Sub SetTagByProj()
            Tag = ProjectModels.GeoBaseProjectInfo.GetNextTemplateTag()
        End Sub

        ''' <summary>
        ''' Empties the caller's list and leaves exactly one template in it, built with SetDefault.
        ''' TagAsWell decides whether that template takes a project tag at construction.
        ''' </summary>
        Public Overloads Shared Sub SetDefaultTemplates(ByRef Templates As List(Of BoreholeTemplate), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal TagAsWell As Boolean)
            Templates.Clear()
            Dim Template1 As New BoreholeTemplate(TagAsWell)
            Template1.SetDefault(MyI)
            Templates.Add(Template1)
        End Sub

        ''' <summary>
        ''' These defaults equal the UnitSystem 0 branch of ModifyUnits, so a new template keeps
        ''' these depth-axis values until ModifyUnits runs.
        ''' </summary>
        Public DepthAxisStyle As Integer
        Public DepthStep As Double = 9
        Public DepthMajorTicks As Double = 60
        Public DepthMinorTicks As Double = 9
        Public DepthColAlignment As Integer = 3
        Public DepthInc As Double = 195

        ''' <summary>
        ''' Builds the standard layout. Each Add call appends, so the call order is the
        ''' left-to-right column order, with depth first. Columns is cleared first but HeaderBoxes
        ''' is not, so AddDefaultHeaders adds to whatever header boxes the template already holds.
        ''' </summary>
        Public Sub SetDefault(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Name = "Soil"
            ColumnStartY = 325
            Columns.Clear()
            AddDepthCol(MyI)
            AddSamplerTypeDesignation()
            AddSamplerTypeBOX()
            AddSamplerN1N2N3(MyI)
            AddSamplerNSPT(MyI)
            AddDescribeTypeLithology()
            AddMaterialGraphic()
            AddDescribeTypeFull()
            AddTestsAtterberg()
            AddTestsStrengthDescribe()
            AddTestsSuStrength()
            AddTestsPercentFines()
            AddTestsDryDensity()
            AddPiezometerInstall()
            AddDefaultHeaders()
        End Sub

        ''' <summary>
        ''' Produces the same columns as SetDefault, except that the multiple-column graph takes the
        ''' place of the piezometer column, and the template gets its own name.
        ''' </summary>
        Public Sub SetDefaultWithGraphSPT(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Name = "Soil with Graph"
            ColumnStartY = 325
            Columns.Clear()
            AddDepthCol(MyI)
            AddSamplerTypeDesignation()
            AddSamplerTypeBOX()
            AddSamplerN1N2N3(MyI)
            AddSamplerNSPT(MyI)
            AddDescribeTypeLithology()
            AddMaterialGraphic()
            AddDescribeTypeFull()
            AddTestsAtterberg()
            AddTestsStrengthDescribe()
            AddTestsSuStrength()
            AddTestsPercentFines()
            AddTestsDryDensity()
            AddMultipleColumnGraph()
            AddDefaultHeaders()
        End Sub

        ''' <summary>
        ''' Produces the same columns as SetDefault, except that the SPT/RQD graph column takes the
        ''' place of the piezometer column.
        ''' </summary>
        Public Sub SetDefaultWithGraphSPT_RQD(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Name = "Soil with Graph & RQD"
            ColumnStartY = 325
            Columns.Clear()
            AddDepthCol(MyI)
            AddSamplerTypeDesignation()
            AddSamplerTypeBOX()
            AddSamplerN1N2N3(MyI)
            AddSamplerNSPT(MyI)
            AddDescribeTypeLithology()
            AddMaterialGraphic()
            AddDescribeTypeFull()
            AddTestsAtterberg()
            AddTestsStrengthDescribe()
            AddTestsSuStrength()
            AddTestsPercentFines()
            AddTestsDryDensity()
            AddColumnGraphSPT_RQD()
            AddDefaultHeaders()
        End Sub

        ''' <summary>
        ''' Builds a template from user choices in ArrayofLeaves, where option k counts as chosen
        ''' when ArrayofLeaves(k) = k. The list is indexed directly up to 71, so it needs at least
        ''' 72 entries or indexing throws. The shift values are worked out first, and they then
        ''' adjust the positions and heights of the header boxes built in the loop.
        ''' </summary>
        Public Sub CreateNewTemplate(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef ArrayofLeaves As List(Of Integer), ByRef NewTemplateName As String)
            Dim Page As Integer = 1
            Dim Shift As Integer = 1
            Dim Shift2 As Integer = 1
            Dim Shift3 As Integer = 1

            Dim IsMultiplePage As Boolean = (ArrayofLeaves(28) = 28) And (ArrayofLeaves(14) = 14)

            Name = NewTemplateName
            ColumnStartY = 325
            Columns.Clear()
            HeaderBoxes.Clear()

            ' Shift3 ends as 1, 69 or 137. It gains 68 when options 69 and 70 are both chosen, and
            ' another 68 when option 71 is not chosen.
            If ArrayofLeaves(69) = 69 And ArrayofLeaves(70) = 70 Then
                Shift3 = Shift3 + 68
            End If

            If ArrayofLeaves(71) <> 71 Then
                Shift3 = Shift3 + 68
            End If

            ' Shift2 gains 68 for each of three cases: option 66 not chosen, options 67 and 42
            ' both chosen, and option 68 not chosen. It therefore ranges from 1 to 205; with 42,
            ' 66, 67 and 68 all chosen it is 69.
            If ArrayofLeaves(66) <> 66 Then
                Shift2 = Shift2 + 68
            End If

            If ArrayofLeaves(67) = 67 And ArrayofLeaves(42) = 42 Then
                Shift2 = Shift2 + 68
            End If

            If ArrayofLeaves(68) <> 68 Then
                Shift2 = Shift2 + 68
            End If

            If ArrayofLeaves(28) <> 28 Then
                Page = Page + 293
            End If

            Dim Boring = ArrayofLeaves(68)

            ' The depth column always comes first, whatever the list holds.
            AddDepthCol(MyI)
            ' Index 0 is skipped. The Select tests each entry's value, not its position: values 1
            ' to 16 append columns, 17 to 27 append header boxes, and any other value adds nothing
            ' here. Options 28 and above act only through the checks above and inside the cases.
            For i = 1 To ArrayofLeaves.Count - 1
                Select Case ArrayofLeaves(i)
                    Case 1
                        AddSamplerTypeDesignation()
                    Case 2
                        AddSamplerTypeBOX()
                    Case 3
                        AddSamplerN1N2N3(MyI)
                    Case 4
                        AddSamplerNSPT(MyI)
                    Case 5
                        AddDescribeTypeLithology()
                    Case 6
                        AddMaterialGraphic()
                    Case 7
                        AddDescribeTypeFull()
                    Case 8
                        AddTestsAtterberg()
                    Case 9
                        AddTestsStrengthDescribe()
                    Case 10
                        AddTestsSuStrength()
                    Case 11
                        AddTestsPercentFines()
                    Case 12
                        AddTestsDryDensity()
                    Case 13
                        AddPiezometerInstall()
                    Case 14
                        AddGraphStandardSPT()
                    Case 15
                        AddMultipleColumnGraph()
                    Case 16
                        AddColumnGraphSPT_RQD()
                    Case 17
                        'Project Name
                        Dim NameTemplate As New HeaderBox
                        NameTemplate.SetProjectTopLeft()
                        ' Without option 14, the project-name box spans the full page width
                        ' starting from X 1.
                        If ArrayofLeaves(14) <> 14 Then
                            NameTemplate.Bounds.X = 1
                            NameTemplate.Bounds.Width = 1662
                        End If
                        HeaderBoxes.Add(NameTemplate)
                    Case 18
                        'Project Boring Name
                        Dim BoringName As New HeaderBox
                        BoringName.SetBoringName()
                        ' Without option 28, the boring-name box is widened the same way to the
                        ' full 1662 width.
                        If ArrayofLeaves(28) <> 28 Then
                            BoringName.Bounds.X = 1
                            BoringName.Bounds.Width = 1662
                        End If
                        HeaderBoxes.Add(BoringName)
                    Case 19
                        'Project Land Coordinate
                        Dim LandCoordinate As New HeaderBox
                        LandCoordinate.SetProjectLatLong()
                        ' Shift is never reassigned from 1, so the width grows by one. The height
                        ' branches are tested in order: the full Shift2 is added only when 42, 67
                        ' and 68 are all chosen. Otherwise Shift2 / 11 is added when 42 and 67 are
                        ' chosen or when 68 is not, for example 137 / 11 ≈ 12.45.
                        LandCoordinate.Bounds.Width += Shift
                        If ArrayofLeaves(42) = 42 And ArrayofLeaves(67) = 67 And ArrayofLeaves(68) = 68 Then
                            LandCoordinate.Bounds.Height += Shift2
                        ElseIf ArrayofLeaves(42) = 42 And ArrayofLeaves(67) = 67 Then
                            LandCoordinate.Bounds.Height += Shift2 / 11
                        ElseIf ArrayofLeaves(68) <> 68 Then
                            LandCoordinate.Bounds.Height += Shift2 / 11
                        End If
                        HeaderBoxes.Add(LandCoordinate)
                    Case 20
                        'Date Drilling Started
                        Dim DateStart As New HeaderBox
                        DateStart.SetDateStart()
                        ' Without option 67, the start-date box starts at X 1 with width 1577 +
                        ' Shift, which is 1578.
                        If ArrayofLeaves(67) <> 67 Then
                            DateStart.Bounds.X = 1
                            DateStart.Bounds.Width = 1577 + Shift
                        Else
                            DateStart.Bounds.Width += Shift / 11
                        End If
                        ' Branch order matters here: the third branch is reached only when option
                        ' 66 is chosen and 68 is not. In the second branch the box moves up by the
                        ' whole Shift2 but grows by only an eleventh of it, so its bottom edge
                        ' rises.
                        If ArrayofLeaves(66) = 66 And ArrayofLeaves(68) = 68 Then
                            DateStart.Bounds.Y -= Shift2 / 11
                            DateStart.Bounds.Height += Shift2
                        ElseIf ArrayofLeaves(66) <> 66 Then
                            DateStart.Bounds.Y -= Shift2
                            DateStart.Bounds.Height += Shift2 / 11
                        ElseIf ArrayofLeaves(68) <> 68 Then
                            DateStart.Bounds.Y += Shift2 / 11
                            DateStart.Bounds.Height += Shift2 / 11
                        End If
                        HeaderBoxes.Add(DateStart)
                    Case 21
                        'Date Drilling Completed
                        Dim DateComplete As New HeaderBox
                        DateComplete.SetDateComplete()
                        ' Works like the start-date box but is keyed on option 42 instead of 67.
                        ' When 42 is chosen, the box also moves right by Shift / 11.
                        If ArrayofLeaves(42) <> 42 Then
                            DateComplete.Bounds.X = 1
                            DateComplete.Bounds.Width = 1577 + Shift
                        Else
                            DateComplete.Bounds.X += Shift / 11
                            DateComplete.Bounds.Width += Shift / 11
                        End If
                        If ArrayofLeaves(66) = 66 And ArrayofLeaves(68) = 68 Then
                            DateComplete.Bounds.Y -= Shift2 / 11
                            DateComplete.Bounds.Height += Shift2
                        ElseIf ArrayofLeaves(66) <> 66 Then
                            DateComplete.Bounds.Y -= Shift2
                            DateComplete.Bounds.Height += Shift2 / 11
                        ElseIf ArrayofLeaves(68) <> 68 Then
                            DateComplete.Bounds.Y += Shift2 / 11
                            DateComplete.Bounds.Height += Shift2 / 11
                        End If
                        HeaderBoxes.Add(DateComplete)
                    Case 22
                        'Drilling Method
                        Dim DrillMethod As New HeaderBox
                        DrillMethod.SetDrillMethod()
                        DrillMethod.Bounds.Width += Shift
                        ' When 42, 67 and 66 are all chosen, Y falls by Shift2 and Height grows by
                        ' Shift2, so the top edge rises while the bottom edge stays put. The next
                        ' two branches do the same with Shift2 / 11.
                        If ArrayofLeaves(42) = 42 And ArrayofLeaves(67) = 67 And ArrayofLeaves(66) = 66 Then
                            DrillMethod.Bounds.Y -= Shift2
                            DrillMethod.Bounds.Height += Shift2
                        ElseIf ArrayofLeaves(42) = 42 And ArrayofLeaves(67) = 67 Then
                            DrillMethod.Bounds.Y -= Shift2 / 11
                            DrillMethod.Bounds.Height += Shift2 / 11
                        ElseIf ArrayofLeaves(66) <> 66 Then
                            DrillMethod.Bounds.Y -= Shift2 / 11
                            DrillMethod.Bounds.Height += Shift2 / 11
                        End If
                        HeaderBoxes.Add(DrillMethod)
                    Case 23
                        'Hammer Drop Distance
                        Dim HammerDrop As New HeaderBox
                        HammerDrop.SetHammerDrop()
                        ' Without option 70, the hammer-drop box starts at X 1 with width 1577.
                        ' Its height grows by Shift3 in either case.
                        If ArrayofLeaves(70) <> 70 Then
                            HammerDrop.Bounds.X = 1
                            HammerDrop.Bounds.Width = 1577
                        End If
                        HammerDrop.Bounds.Height += Shift3
                        HeaderBoxes.Add(HammerDrop)
                    Case 24
                        'Hammer Type
                        Dim Hammertype As New HeaderBox
                        Hammertype.SetHammerType()
                        ' Same rule as the hammer-drop box, keyed on option 69.
                        If ArrayofLeaves(69) <> 69 Then
                            Hammertype.Bounds.X = 1
                            Hammertype.Bounds.Width = 1577
                        End If
                        Hammertype.Bounds.Height += Shift3
                        HeaderBoxes.Add(Hammertype)
                    Case 25
                        'Sampler Types
                        Dim SamplerTypes As New HeaderBox
                        SamplerTypes.SetSamplerTypes()
                        ' Moving up and growing by the same Shift3 keeps the bottom edge fixed.
                        ' With Shift3 at 69, Y falls by 69 and Height rises by 69.
                        SamplerTypes.Bounds.Y -= Shift3
                        SamplerTypes.Bounds.Height += Shift3
                        HeaderBoxes.Add(SamplerTypes)
                    Case 26
                        'sample column merge
                        Dim SampleColumnMerge As New HeaderBox
                        SampleColumnMerge.SetSampleColumnMerge()
                        HeaderBoxes.Add(SampleColumnMerge)
                    Case 27
                        'Logged By
                        Dim LoggedBy As New HeaderBox
                        LoggedBy.SetLoggedBy()
                        HeaderBoxes.Add(LoggedBy)
                End Select
            Next

            'Company Name (always at bottom) 
            Dim CompanyNamebottom As New HeaderBox
            ' The three bottom boxes are added after the loop whatever was chosen, each placed
            ' from the template's own Height and Width.
            CompanyNamebottom.SetCompanyNameBottom(Height, Width)
            HeaderBoxes.Add(CompanyNamebottom)

            'Project Number (always at bottom) 
            Dim ProjectNumberbottom As New HeaderBox
            ProjectNumberbottom.SetProjectNumberBottom(Height, Width)
            HeaderBoxes.Add(ProjectNumberbottom)

            'Figure Number (always at bottom)
            Dim FigureNumberbottom As New HeaderBox
            FigureNumberbottom.SetFigureNumberBottom(Height, Width)
            HeaderBoxes.Add(FigureNumberbottom)

        End Sub

        ''' <summary>
        ''' UnitSystem 0 restores the field defaults, and any other value takes the second set;
        ''' DepthStep stays 9 in both. The project info is then handed on to ResetColumnUnits.
        ''' </summary>
        Public Sub ModifyUnits(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            If MyI.UnitSystem = 0 Then
                DepthStep = 9 'feet
                DepthMajorTicks = 60
                DepthMinorTicks = 9
                DepthInc = 195
            Else
                DepthStep = 9
                DepthMajorTicks = 9 'meters
                DepthMinorTicks = 1
                DepthInc = 85
            End If
            ResetColumnUnits(MyI)
        End Sub

        ''' <summary>
        ''' Appends one column chosen by Col (0 depth, 1 boring method, 2 sampler, 3 description);
        ''' any other Col adds nothing. The index i enters the header through Str, which puts a
        ''' leading space before a non-negative number, so i = 2 gives "Depth  2 Hor 0" with two
        ''' spaces.
        ''' </summary>
        Public Sub AddSimpleColumn(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Col As Integer, ByRef Graph As Boolean, ByRef Atterberg As Boolean, ByRef PctFines As Boolean, ByRef GradationCurve As Boolean, ByRef dgrWaterContent As Boolean, ByRef i As Integer)
            'Add columns 
            Select Case Col
                Case 0
                    'Depth
                    Dim NewCol As New BoreholeColumn
                    NewCol.Type = BoreholeColumn.ColType.Depth
                    NewCol.HeaderDescription = "Depth " + Str(i) + " Hor 0"
                    NewCol.HeaderIsVertical = 0
                    NewCol.Width = 256
                    NewCol.HeaderHeight = 321
                    NewCol.MyFont = New Font("Arial Narrow", 10)
                    NewCol.ShowWaterTable = 0
                    NewCol.VerticalAlignment = HeaderBox.KindOne
                    Columns.Add(NewCol)
                Case 1
                    'Sampler type(s)
                    Dim NewCol As New BoreholeColumn
                    NewCol.Type = BoreholeColumn.ColType.Sampler
                    NewCol.SubItemType.Add(BoreholeColumn.ItemType.BoringMethod)
                    NewCol.HeaderDescription = "BoringMethod " + Str(i) + " Hor 0"
                    NewCol.HeaderIsVertical = 0
                    NewCol.Width = 74
                    NewCol.HeaderHeight = 321
                    NewCol.VerticalAlignment = HeaderBox.KindOne
                    Columns.Add(NewCol)
                Case 2
                    'Sample type(s)
                    Dim NewCol As New BoreholeColumn
                    NewCol.Type = BoreholeColumn.ColType.Samples
                    NewCol.SubItemType.Add(BoreholeColumn.ItemType.Sampler)
                    NewCol.HeaderDescription = "Sampler " + Str(i) + " Hor 0"
                    NewCol.HeaderIsVertical = 0
                    NewCol.Width = 78
                    NewCol.HeaderHeight = 321
                    NewCol.HeaderHeight2ndPage = 1521
                    NewCol.MyFont = New Font("Arial Narrow", 10)
                    NewCol.VerticalAlignment = HeaderBox.KindOne
                    Columns.Add(NewCol)
                Case 3
                    'Describe
                    Dim NewCol As New BoreholeColumn
                    NewCol.Type = BoreholeColumn.ColType.Description
                    NewCol.HeaderDescription = ""
                    NewCol.HeaderIsVertical = 1
                    NewCol.Width = 1582
                    NewCol.HeaderHeight = 35
                    NewCol.HeaderHeight2ndPage = 1521
                    NewCol.MyFont = New Font("Arial Narrow", 10, FontStyle.Italic)
                    NewCol.HeaderFont = New Font("Arial Narrow", 14, FontStyle.Regular)
                    NewCol.VerticalAlignment = HeaderBox.KindOne
                    ' The flags map to graphs exactly as written: Graph adds the SPT graph,
                    ' Atterberg the RQD graph, PctFines the TCR graph, GradationCurve the
                    ' Atterberg limits graph and dgrWaterContent the percent fines graph. All of
                    ' them are attached before the column is appended.
                    If Graph = True Then
                        AddSPTgraphToColumn(NewCol)
                    End If
                    If Atterberg = True Then
                        AddRQDgraphToColumn(NewCol)
                    End If
                    If PctFines = True Then
                        AddTCRGraphToColumn(NewCol)
                    End If
                    If GradationCurve = True Then
                        AddAtterbergLimitsGraphToColumn(NewCol)
                    End If
                    If dgrWaterContent = True Then
                        AddPercentFinesGraphToColumn(NewCol)
                    End If

                    Columns.Add(NewCol)
            End Select
        End Sub

        ''' <summary>
        ''' Every template builder in this class calls this first, so depth is the leftmost column.
        ''' Units are taken from the project's Panel value.
        ''' </summary>
        Public Sub AddDepthCol(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'Depth
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Depth
            NewCol.HeaderDescription = "Depth"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 256
            NewCol.Units = MyI.Panel
            NewCol.MyFont = New Font("Calibri Narrow", 10)
            NewCol.ShowWaterTable = 0
            Columns.Add(NewCol)
        End Sub

        Public Sub AddSamplerTypeDesignation()
            'Sampler type(s)
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Sampler
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.BoringMethod)
            NewCol.HeaderDescription = "Method"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 78
            Columns.Add(NewCol)
        End Sub

        Public Sub AddSamplerTypeBOX()
            'Sampler type(s)
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Sampler
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.Sampler)
            NewCol.HeaderDescription = "Sampler"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 74
            Columns.Add(NewCol)
        End Sub

        Public Sub AddSamplerN1N2N3(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'Sample type(s)
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Sampler
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.Samples_3)
            NewCol.HeaderDescription = "N1-N2-N3"
            ' Any UnitSystem ordered after UnitSys.English switches only the header text; the
            ' column type and sub type stay the same.
            If MyI.UnitSystem > UnitSys.English Then NewCol.HeaderDescription = "N15-N30-N45"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 74
            Columns.Add(NewCol)
        End Sub

        Public Sub AddSamplerNSPT(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'Sample type(s)
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Sampler
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.SamplesNspt)
            NewCol.HeaderDescription = "NSPT"
            ' Follows the same unit-system rule as the N1-N2-N3 column, changing only the header
            ' text.
            If MyI.UnitSystem > UnitSys.English Then NewCol.HeaderDescription = "N30"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 74
            Columns.Add(NewCol)
        End Sub

        Public Sub AddDescribeTypeLithology()
            'Describe
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Description
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.MaterialDescriptions)
            NewCol.HeaderDescription = "Material Descriptions"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 74
            Columns.Add(NewCol)
        End Sub

        Public Sub AddMaterialGraphic()
            'Material Graphic
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Description
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.MaterialGraphic)
            NewCol.HeaderDescription = "Material Graphic"
            NewCol.HeaderIsVertical = 0
            ' Only the material graphic and material identification columns set VerticalAlignment
            ' here; the other columns built by these methods keep the BoreholeColumn default.
            NewCol.VerticalAlignment = HeaderBox.PlacementAbove
            NewCol.Width = 76
            Columns.Add(NewCol)
        End Sub

        Public Sub AddDescribeTypeFull()
            'Describe
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Description
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.MaterialIdentification)
            NewCol.HeaderDescription = "Material Identification"
            NewCol.HeaderIsVertical = 1
            NewCol.VerticalAlignment = HeaderBox.PlacementAbove
            NewCol.Width = 326
            Columns.Add(NewCol)
        End Sub

        Public Sub AddTestsAtterberg()
            'Test - Atterberg 
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Samples
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.AtterbergLimits)
            NewCol.HeaderDescription = "Atterberg Limits"
            NewCol.HeaderIsVertical = 1
            NewCol.Width = 290
            ' The test columns also set HeaderHeight, HeaderHeight2ndPage and a font of their own,
            ' while the sampler and description columns built above keep the BoreholeColumn
            ' defaults for these.
            NewCol.HeaderHeight = 35
            NewCol.HeaderHeight2ndPage = 1521
            NewCol.MyFont = New Font("Arial Narrow", 10)
            Columns.Add(NewCol)
        End Sub

        Public Sub AddTestsStrengthDescribe()
            'Test - Unconfined Compressive Strength - Describe
            Dim NewCol As New BoreholeColumn
            NewCol.Type = BoreholeColumn.ColType.Samples
            NewCol.SubItemType.Add(BoreholeColumn.ItemType.Strength)
            NewCol.HeaderDescription = "Strength"
            NewCol.HeaderIsVertical = 0
            NewCol.Width = 78
            NewCol.HeaderHeight = 35
            NewCol.HeaderHeight2ndPage = 1521
            NewCol.MyFont = New Font("Arial Narrow Bold", 10)
            Columns.Add(NewCol)
        End Sub
    End Class

    ''' <summary>
    ''' Each of these module-level templates is one copy shared across the program, and each stays
    ''' Nothing until something assigns it.
    ''' </summary>
    Public DefaultTemplate As BoreholeTemplate
    Public ReferenceTemplate As BoreholeTemplate
    Public SptGraphTemplate As BoreholeTemplate
    Public SptRqdTemplate As BoreholeTemplate
    Public BlankTemplate As BoreholeTemplate
    Public LastTemplate As BoreholeTemplate

    ''' <summary>
    ''' These lists are created with the module, so they start empty rather than Nothing.
    ''' </summary>
    Public Templates As New List(Of BoreholeTemplate)
    Public CopiedColumns As New List(Of BoreholeColumn)
    Public ColumnGroups As New List(Of List(Of BoreholeColumn))
    Public UserTemplates As New List(Of BoreholeTemplate)

End Module
