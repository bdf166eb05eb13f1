Imports System.Xml

Partial Friend Module BoreholeChartHelpers


    Partial Public Class BoreholeTemplate
        'represents a report template

        Public Sub SetDefaultConsolidationReportTemplate()
            ' Builds the consolidation layout with no columns, only header boxes. The test-data
            ' boxes are added first and then shifted together by MoveHeaderBoxes. The footer boxes
            ' are added after the shift, so they keep the positions their setters compute from the
            ' page size.
            Columns.Clear()
            HeaderBoxes.Clear()

            ' Each box is a new HeaderBox configured by a single setter. The add order is the
            ' order in HeaderBoxes and therefore in the saved XML.
            Dim NewSampleTypeBox As New HeaderBox
            NewSampleTypeBox.SetSamplerTypeBottom()
            HeaderBoxes.Add(NewSampleTypeBox)


            Dim NewConditionHeader As New HeaderBox
            NewConditionHeader.SetConditionHeader()
            HeaderBoxes.Add(NewConditionHeader)


            Dim NewBeforeTestHeader As New HeaderBox
            NewBeforeTestHeader.SetBeforeTestHeader()
            HeaderBoxes.Add(NewBeforeTestHeader)

            Dim NewAfterTestHeader As New HeaderBox
            NewAfterTestHeader.SetAfterTestHeader()
            HeaderBoxes.Add(NewAfterTestHeader)

            Dim NewSampleDiameter As New HeaderBox
            NewSampleDiameter.SetSampleDiameter()
            HeaderBoxes.Add(NewSampleDiameter)


            Dim NewSampleHeight As New HeaderBox
            NewSampleHeight.SetSampleHeight()
            HeaderBoxes.Add(NewSampleHeight)


            ' Water content, void ratio, saturation ratio and dry density each get a label box.
            ' Each also gets a symbol box and a value box for the initial state and another such
            ' pair for the final state.
            Dim NewWC As New HeaderBox
            NewWC.SetWaterContent()
            HeaderBoxes.Add(NewWC)

            Dim NewWCSymbol As New HeaderBox
            NewWCSymbol.SetWaterContentSymbol()
            HeaderBoxes.Add(NewWCSymbol)

            Dim NewWCValIN As New HeaderBox
            NewWCValIN.SetWaterContentTestValue()
            HeaderBoxes.Add(NewWCValIN)

            'ROW7_________________________
            Dim NewWCSymbolFinal As New HeaderBox
            NewWCSymbolFinal.SetWaterContentSymbolFinal()
            HeaderBoxes.Add(NewWCSymbolFinal)


            Dim NewWCValFinal As New HeaderBox
            NewWCValFinal.SetWaterContentTestValueFinal()
            HeaderBoxes.Add(NewWCValFinal)

            Dim NewOverBurdenPres As New HeaderBox
            NewOverBurdenPres.SetConsolidationOverburdenPress()
            HeaderBoxes.Add(NewOverBurdenPres)

            Dim NewVoidRatio As New HeaderBox
            NewVoidRatio.SetVoidRatioConsolidation()
            HeaderBoxes.Add(NewVoidRatio)

            Dim NewVoidRatioInitialSymbol As New HeaderBox
            NewVoidRatioInitialSymbol.SetVoidRatioInitialSymbol()
            HeaderBoxes.Add(NewVoidRatioInitialSymbol)

            Dim NewVoidRatioInitial As New HeaderBox 'initial test value
            NewVoidRatioInitial.SeVoidRatioInitialConsolidationTestValue()
            HeaderBoxes.Add(NewVoidRatioInitial)


            Dim NewVoidRatioFinalSymbol As New HeaderBox
            NewVoidRatioFinalSymbol.SetVoidRatioConsolidationSymbolFinal()
            HeaderBoxes.Add(NewVoidRatioFinalSymbol)

            Dim NewVoidRatioFinal As New HeaderBox
            NewVoidRatioFinal.SetVoidRationConsolidationValueFinal()
            HeaderBoxes.Add(NewVoidRatioFinal)

            ' Overburden pressure, Pc, Cc and Cr are single boxes, without initial and final
            ' pairs.
            Dim NewPc As New HeaderBox
            NewPc.SetPreConsolidationPressure()
            HeaderBoxes.Add(NewPc)


            Dim NewSr As New HeaderBox
            NewSr.SetSaturationRatioConsolidation()
            HeaderBoxes.Add(NewSr)

            Dim NewSrSymbol As New HeaderBox
            NewSrSymbol.SetSaturationRatioInitialSymbol()
            HeaderBoxes.Add(NewSrSymbol)


            Dim NewSrInitialValue As New HeaderBox
            NewSrInitialValue.SeSaturationRatioInitialConsolidationTestValue()
            HeaderBoxes.Add(NewSrInitialValue)


            Dim NewSrFinalSymbol As New HeaderBox
            NewSrFinalSymbol.SetSaturationRatioConsolidationSymbolFinal()
            HeaderBoxes.Add(NewSrFinalSymbol)

            Dim NewSrFinal As New HeaderBox
            NewSrFinal.SetSatirationRationConsolidationValueFinal()
            HeaderBoxes.Add(NewSrFinal)


            Dim NewCc As New HeaderBox
            NewCc.SetCompressionRatioConsolidation()
            HeaderBoxes.Add(NewCc)


            Dim NewDryDens As New HeaderBox
            NewDryDens.SetInitialDryDensityConsolidation()
            HeaderBoxes.Add(NewDryDens)


            Dim NewDryDensSymbol As New HeaderBox
            NewDryDensSymbol.SetInitialDryDensitySymbol()
            HeaderBoxes.Add(NewDryDensSymbol)


            Dim NewDryDensInitial As New HeaderBox
            NewDryDensInitial.SetInitialDryDensityConsolidationTestValue()
            HeaderBoxes.Add(NewDryDensInitial)


            Dim NewDryDensSymbolFinal As New HeaderBox
            NewDryDensSymbolFinal.SetFinalDensityConsolidationSymbolFinal()
            HeaderBoxes.Add(NewDryDensSymbolFinal)


            Dim NewDryDensFinal As New HeaderBox
            NewDryDensFinal.SetFinalDryDensityConsolidationValueFinal()
            HeaderBoxes.Add(NewDryDensFinal)

            Dim NewCr As New HeaderBox
            NewCr.SetReCompressionRatioConsolidation()
            HeaderBoxes.Add(NewCr)


            ' The boxes left before the shift hold LL, PL, PI, specific gravity, material
            ' description, boring name and test depth.
            Dim NewLLbottom As New HeaderBox
            NewLLbottom.SetLLSampleBottom()
            HeaderBoxes.Add(NewLLbottom)


            Dim NewPLbottom As New HeaderBox
            NewPLbottom.SetPLSampleBottom()
            HeaderBoxes.Add(NewPLbottom)


            Dim NewPIBottom As New HeaderBox
            NewPIBottom.SetPISampleBottom()
            HeaderBoxes.Add(NewPIBottom)


            Dim NewGsBottom As New HeaderBox
            NewGsBottom.SetSpecificGravity()
            HeaderBoxes.Add(NewGsBottom)


            Dim NewSoilDescButtom As New HeaderBox
            NewSoilDescButtom.SetMaterialDescriptionBottom()
            HeaderBoxes.Add(NewSoilDescButtom)


            Dim NewBoringNameBottom As New HeaderBox
            NewBoringNameBottom.SetBoringNameBottom()
            HeaderBoxes.Add(NewBoringNameBottom)


            Dim NewGeotechDepthBottom As New HeaderBox
            NewGeotechDepthBottom.SetGeotechTestDepthBottom()
            HeaderBoxes.Add(NewGeotechDepthBottom)


            'move up all header boxex so that they fit a 1inch region
            MoveHeaderBoxes(BinaryResources.GetInt(1), Me.Height - BinaryResources.GetInt(345))


            'add figure number
            Dim NewFigureNumber As New HeaderBox
            ' The footer starts only after the shift, so MoveHeaderBoxes does not touch these
            ' boxes; their setters place them from Me.Height and Me.Width.
            NewFigureNumber.SetFigureNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewFigureNumber)

            'add project
            Dim NewProjectNumber As New HeaderBox
            NewProjectNumber.SetProjectNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewProjectNumber)

            'add company name at the bottom left
            Dim NewCompanyNameBottomLeft As New HeaderBox
            NewCompanyNameBottomLeft.SetCompanyNameBottomLeft(Me.Height, Me.Width)
            HeaderBoxes.Add(NewCompanyNameBottomLeft)


            Dim NewProject As New HeaderBox
            ' SetProjectBottomCenter takes only the page height, whereas the other footer setters
            ' take both height and width.
            NewProject.SetProjectBottomCenter(Me.Height)
            HeaderBoxes.Add(NewProject)

            Dim NewTestDescription As New HeaderBox
            ' The description box comes last and takes text from TextDecoder as its third
            ' argument. SetDefaultReportGraphcBasicTemplate fills the same slot from its caller.
            NewTestDescription.SetTestDescriptionBottom(Me.Height, Me.Width, TextDecoder.Decode("", 58989))
            HeaderBoxes.Add(NewTestDescription)

        End Sub

        ''' <summary>
        ''' Follows the same pattern as the consolidation template: clear, add the test boxes, shift
        ''' them together, then add the unshifted footer.
        ''' </summary>
        Public Sub SetDefaultTriaxialReportTemplate()

            Columns.Clear()
            HeaderBoxes.Clear()


            Dim NewSampleTypeBox As New HeaderBox
            NewSampleTypeBox.SetSamplerTypeBottom()
            HeaderBoxes.Add(NewSampleTypeBox)


            ' Triaxial boxes for diameter, height, water content, dry density, shear strength,
            ' strain at failure, confining pressure and void ratio, each set up by its own setter.
            Dim NewDiameterBox As New HeaderBox
            NewDiameterBox.SetTriaxialSampleDiameter()
            HeaderBoxes.Add(NewDiameterBox)

            Dim NewHeightBox As New HeaderBox
            NewHeightBox.SetTriaxialSampleHeight()
            HeaderBoxes.Add(NewHeightBox)


            Dim NewWCBox As New HeaderBox
            NewWCBox.SetWaterContentGeotest()
            HeaderBoxes.Add(NewWCBox)

            Dim NewDryDensBox As New HeaderBox
            NewDryDensBox.SetDryDensityGeotestBottomLeft()
            HeaderBoxes.Add(NewDryDensBox)


            Dim NewShearStrengthBox As New HeaderBox
            NewShearStrengthBox.SetShearStrengthGeotestBottomRight()
            HeaderBoxes.Add(NewShearStrengthBox)

            Dim NewStrainAtFailureBox As New HeaderBox
            NewStrainAtFailureBox.SetStrainAtFailureGeotestBottomRight()
            HeaderBoxes.Add(NewStrainAtFailureBox)

            Dim NewInitialConfinngPressBox As New HeaderBox
            NewInitialConfinngPressBox.SetConfiningPressureGeotestBottomRight()
            HeaderBoxes.Add(NewInitialConfinngPressBox)

            Dim NewVoidRatioBox As New HeaderBox
            NewVoidRatioBox.SetVoidRatioGeotestBottomRight()
            HeaderBoxes.Add(NewVoidRatioBox)


            Dim NewSoilDescButtom As New HeaderBox
            NewSoilDescButtom.SetMaterialDescriptionBottom()
            ' Bounds.Y is assigned after the setter, so it overrides the Y the setter gave. The
            ' three sample identity boxes share this value, and the shift below then moves them
            ' with every other box.
            NewSoilDescButtom.Bounds.Y = BinaryResources.GetInt(305)
            HeaderBoxes.Add(NewSoilDescButtom)


            Dim NewBoringNameBottom As New HeaderBox
            NewBoringNameBottom.SetBoringNameBottom()

            NewBoringNameBottom.Bounds.Y = BinaryResources.GetInt(305)
            HeaderBoxes.Add(NewBoringNameBottom)


            Dim NewGeotechDepthBottom As New HeaderBox
            NewGeotechDepthBottom.SetGeotechTestDepthBottom()
            NewGeotechDepthBottom.Bounds.Y = BinaryResources.GetInt(305)
            HeaderBoxes.Add(NewGeotechDepthBottom)


            'move up all header boxex so that they fit a 2inch region
            MoveHeaderBoxes(BinaryResources.GetInt(1), Me.Height - BinaryResources.GetInt(1520))


            'add figure number
            Dim NewFigureNumber As New HeaderBox
            ' Added after the shift, as in the consolidation template, so the footer stays where
            ' its setters put it.
            NewFigureNumber.SetFigureNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewFigureNumber)

            'add project
            Dim NewProjectNumber As New HeaderBox
            NewProjectNumber.SetProjectNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewProjectNumber)

            'add company name at the bottom left
            Dim NewCompanyNameBottomLeft As New HeaderBox
            NewCompanyNameBottomLeft.SetCompanyNameBottomLeft(Me.Height, Me.Width)
            HeaderBoxes.Add(NewCompanyNameBottomLeft)


            Dim NewProject As New HeaderBox
            NewProject.SetProjectBottomCenter(Me.Height)
            HeaderBoxes.Add(NewProject)

            Dim NewTestDescription As New HeaderBox
            ' Only the description text passed here differs from the footer of the other
            ' templates.
            NewTestDescription.SetTestDescriptionBottom(Me.Height, Me.Width, TextDecoder.Decode("", 62556))
            HeaderBoxes.Add(NewTestDescription)

        End Sub
        ''' <summary>
        ''' The sieve, Atterberg and basic templates hold only the five footer boxes and no columns.
        ''' No shift is applied, so each box stays where its setter places it.
        ''' </summary>
        Public Sub SetDefaultSieveTestTemplate()


            Columns.Clear()
            HeaderBoxes.Clear()

            'add figure number
            Dim NewFigureNumber As New HeaderBox
            NewFigureNumber.SetFigureNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewFigureNumber)

            'add project
            Dim NewProjectNumber As New HeaderBox
            NewProjectNumber.SetProjectNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewProjectNumber)

            'add company name at the bottom left
            Dim NewCompanyNameBottomLeft As New HeaderBox
            NewCompanyNameBottomLeft.SetCompanyNameBottomLeft(Me.Height, Me.Width)
            HeaderBoxes.Add(NewCompanyNameBottomLeft)


            Dim NewProject As New HeaderBox
            NewProject.SetProjectBottomCenter(Me.Height)
            HeaderBoxes.Add(NewProject)

            Dim NewTestDescription As New HeaderBox
            NewTestDescription.SetTestDescriptionBottom(Me.Height, Me.Width, TextDecoder.Decode("", 60810))
            HeaderBoxes.Add(NewTestDescription)

        End Sub
        ''' <summary>
        ''' Same footer set as the sieve template, with different description text.
        ''' </summary>
        Public Sub SetDefaultAtterbergTestTemplate()
            Columns.Clear()
            HeaderBoxes.Clear()

            'add figure number
            Dim NewFigureNumber As New HeaderBox
            NewFigureNumber.SetFigureNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewFigureNumber)

            'add project
            Dim NewProjectNumber As New HeaderBox
            NewProjectNumber.SetProjectNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewProjectNumber)

            'add company name at the bottom left
            Dim NewCompanyNameBottomLeft As New HeaderBox
            NewCompanyNameBottomLeft.SetCompanyNameBottomLeft(Me.Height, Me.Width)
            HeaderBoxes.Add(NewCompanyNameBottomLeft)

            Dim NewProject As New HeaderBox
            NewProject.SetProjectBottomCenter(Me.Height)
            HeaderBoxes.Add(NewProject)

            Dim NewTestDescription As New HeaderBox
            NewTestDescription.SetTestDescriptionBottom(Me.Height, Me.Width, TextDecoder.Decode("", 62519))
            HeaderBoxes.Add(NewTestDescription)

        End Sub
        ''' <summary>
        ''' The caller supplies the description text; otherwise this matches the sieve and Atterberg
        ''' builders.
        ''' </summary>
        Public Sub SetDefaultReportGraphcBasicTemplate(ByRef DefaultString As String)
            Columns.Clear()
            HeaderBoxes.Clear()


            'add figure number
            Dim NewFigureNumber As New HeaderBox
            NewFigureNumber.SetFigureNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewFigureNumber)

            'add project
            Dim NewProjectNumber As New HeaderBox
            NewProjectNumber.SetProjectNumberBottom(Me.Height, Me.Width)
            HeaderBoxes.Add(NewProjectNumber)

            'add company name at the bottom left
            Dim NewCompanyNameBottomLeft As New HeaderBox
            NewCompanyNameBottomLeft.SetCompanyNameBottomLeft(Me.Height, Me.Width)
            HeaderBoxes.Add(NewCompanyNameBottomLeft)


            Dim NewProject As New HeaderBox
            NewProject.SetProjectBottomCenter(Me.Height)
            HeaderBoxes.Add(NewProject)

            Dim NewTestDescription As New HeaderBox
            NewTestDescription.SetTestDescriptionBottom(Me.Height, Me.Width, DefaultString)
            HeaderBoxes.Add(NewTestDescription)

        End Sub

        ''' <summary>
        ''' Applies one offset to every header box present at call time; boxes added afterwards are
        ''' not moved. The offsets are never assigned, so ByRef leaves the caller's values
        ''' unchanged.
        ''' </summary>
        Public Sub MoveHeaderBoxes(ByRef OffsetX As Integer, ByRef OffsetY As Integer)


            For Each Hbox In HeaderBoxes
                Hbox.Move(OffsetX, OffsetY)
            Next


        End Sub
        ''' <summary>
        ''' Returns the stored template object itself, so a caller's changes alter the entry in
        ''' UserTemplates. An empty TagIN never matches, and with duplicate tags the first one wins.
        ''' When nothing matches, ReturnDefaullt chooses between the entry at index 1 and Nothing.
        ''' </summary>
        Public Shared Function ReturnTemplateByTag(ByRef TagIN As String, ByVal ReturnDefaullt As Boolean) As BoreholeTemplate


            For Each Template In UserTemplates
                If Not TagIN = "" Then
                    If Template.Tag = TagIN Then Return Template
                End If
            Next

            If ReturnDefaullt = True Then
                Return UserTemplates(1)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Uses the same matching as ReturnTemplateByTag and gives the position of the first match.
        ''' An empty or unmatched TagIN yields 1 whatever ReturnDefaullt is, the same index
        ''' ReturnTemplateByTag falls back to.
        ''' </summary>
        Public Shared Function ReturnTemplateIndexByTag(ByRef TagIN As String, ByVal ReturnDefaullt As Boolean) As Integer

            For TemplateIndex = 0 To UserTemplates.Count() - 1
                If Not TagIN = "" Then
                    If UserTemplates(TemplateIndex).Tag = TagIN Then Return TemplateIndex
                End If

            Next


            Return 1

        End Function

        ''' <summary>
        ''' Creates an independent copy of the report template object with an empty list of columns
        ''' </summary>
        ''' <param name="CloneTag">If the tag is required to be duplicated, in some cases its a bad idea. If it is a template actually its a good idea</param>
        Public Function Clone(CloneTag As Boolean) As BoreholeTemplate
            ' Starts from the plain constructor and copies each listed setting. Columns and header
            ' boxes are copied one by one through their own Clone methods, so the new lists hold
            ' the Clone results rather than this template's objects.
            Dim NewMyRepTemplate As New BoreholeTemplate()
            NewMyRepTemplate.Name = Name
            NewMyRepTemplate.DepthAxisStyle = DepthAxisStyle
            NewMyRepTemplate.DepthStep = DepthStep
            NewMyRepTemplate.DepthMajorTicks = DepthMajorTicks
            NewMyRepTemplate.DepthMinorTicks = DepthMinorTicks
            NewMyRepTemplate.DepthColAlignment = DepthColAlignment
            NewMyRepTemplate.DepthInc = DepthInc
            NewMyRepTemplate.Width = Width
            NewMyRepTemplate.Height = Height
            NewMyRepTemplate.ColumnStartY = ColumnStartY
            NewMyRepTemplate.ColumnEndY = ColumnEndY
            NewMyRepTemplate.DepthScale = DepthScale
            NewMyRepTemplate.LabelGap = LabelGap
            NewMyRepTemplate.BorderWidth = BorderWidth
            NewMyRepTemplate.LineWidth = LineWidth
            ' With CloneTag False, the copy's tag comes from SetTagByProj rather than from this
            ' template.
            If CloneTag = True Then
                NewMyRepTemplate.Tag = Tag
            Else
                NewMyRepTemplate.SetTagByProj()
            End If


            For Each bc In Columns
                NewMyRepTemplate.Columns.Add(bc.Clone())
            Next


            For Each Hbox In HeaderBoxes
                NewMyRepTemplate.HeaderBoxes.Add(Hbox.CLone())
            Next


            Return NewMyRepTemplate

        End Function


        ''' <summary>
        ''' Returns a new template object 
        ''' </summary>
        Public Function RescaleTemplate(ByRef scalex As Double, ByRef scaley As Double, RescaleText As Boolean) As BoreholeTemplate
            ' Works on a Clone(True) copy, so the tag is kept and this template's own fields are
            ' not assigned. The object made just before is replaced at once.
            Dim NewMyRepTemplate As New BoreholeTemplate()
            NewMyRepTemplate = Clone(True)
            ' Size and column bounds are multiplied, but DepthScale and LabelGap are set to the
            ' factors themselves. For example, scalex 2 and scaley 0.5 turn Width 800 into 1600
            ' and Height 1000 into 500, and set DepthScale to 2 and LabelGap to 0.5 whatever they
            ' were.
            NewMyRepTemplate.Width *= scalex
            NewMyRepTemplate.Height *= scaley
            NewMyRepTemplate.ColumnStartY *= scaley
            NewMyRepTemplate.ColumnEndY *= scaley
            NewMyRepTemplate.DepthScale = scalex
            NewMyRepTemplate.LabelGap = scaley

            ' Each column and header box of the copy rescales itself with the same two factors,
            ' and RescaleText is handed on unchanged.
            For Each bc As BoreholeColumn In NewMyRepTemplate.Columns
                bc.Rescale(scalex, scaley, RescaleText)
            Next




            For Each Hbox In NewMyRepTemplate.HeaderBoxes
                Hbox.Rescale(scalex, scaley, RescaleText)
            Next


            Return NewMyRepTemplate

        End Function

    End Class


    'represents a individual printable column on a borehole
    Partial Public Class BoreholeColumn


        ''' <summary>
        ''' Holds one of the item codes below; the template builders store ColumnType values here.
        ''' </summary>
        Public Type As Integer
        Public HeaderDescription As String
        Public Units As String
        ''' <summary>
        ''' WriteToXML writes one element per entry, so a duplicate code is written twice.
        ''' </summary>
        Public SubItemType As New List(Of Integer) 'possible versions of the closs
        Public HeaderIsVertical As Boolean
        ''' <summary>
        ''' Each new column creates its own Font objects. The template builders replace MyFont, and
        ''' for graph and piezometer columns HeaderFont too, with new ones.
        ''' </summary>
        Public MyFont As New Font(TextDecoder.Decode("", 57396), BinaryResources.GetFloat(5))
        Public HeaderFont As New Font(TextDecoder.Decode("", 57396), BinaryResources.GetFloat(5))
        ''' <summary>
        ''' Default sizes and alignments come from BinaryResources. The template builders overwrite
        ''' HeaderHeight, HeaderHeight2ndPage and Width, and VerticalAlignment for the wide columns.
        ''' </summary>
        Public HeaderHeight As Integer = BinaryResources.GetInt(321)
        Public HeaderHeight2ndPage As Integer = BinaryResources.GetInt(1521)
        Public Width As Integer = BinaryResources.GetInt(78)
        Public IsStackable As Boolean 'only to be used in items that are stackable, such as soil classes
        Public VerticalAlignment As Integer = BinaryResources.GetInt(3)
        Public HorizontalAlignment As Integer = BinaryResources.GetInt(0)
        Public ShowWaterTable As Boolean
        Public WaterTablePos As Integer = BinaryResources.GetInt(1)


        ''' <summary>
        ''' Among the item codes, ItemLegend and ItemExtra are both 10, and no code is 7.
        ''' </summary>
        Public Const DepthColumn As Integer = 0
        Public Const ElevationColumn As Integer = 1
        Public Const ItemSample As Integer = 2
        Public Const ItemGraph As Integer = 3
        Public Const ItemText As Integer = 4
        Public Const ItemSymbol As Integer = 5
        Public Const ItemWaterTable As Integer = 6

        Public Const ItemSpacer As Integer = 8
        Public Const ItemDescription As Integer = 9
        Public Const ItemLegend As Integer = 10
        Public Const ItemExtra As Integer = 10
        Public AxisSettings As New List(Of BoreholeColumnAxisSetting)
        ''' <summary>
        ''' Sub-item codes run from 0 to 24, and SubItemLast equals SubItemBoring.
        ''' BoreholeTemplate.ColumnType derives its RQD and TCR codes from SubItemLast, so raising
        ''' SubItemLast also changes those codes.
        ''' </summary>
        Public Const SubItemNone As Integer = 0
        Public Const SubItemDepth As Integer = 1
        Public Const SubItemSample As Integer = 2
        Public Const SubItemCount As Integer = 3
        Public Const SubItemMoisture As Integer = 4
        Public Const SubItemDensity As Integer = 5
        Public Const SubItemStrength As Integer = 6
        Public Const SubItemLimit As Integer = 7
        Public Const SubItemGrainSize As Integer = 8
        Public Const SubItemPlasticity As Integer = 9
        Public Const SubItemConsolidation As Integer = 10
        Public Const SubItemPermeability As Integer = 11
        Public Const SubItemTriaxial As Integer = 12
        Public Const SubItemSpecific As Integer = 13
        Public Const SubItemVoid As Integer = 14
        Public Const GeoTechnicalType As Integer = 15
        Public Const SubItemCompression As Integer = 16
        Public Const SubItemDryDensity As Integer = 17
        Public Const SubItemPreConsolidation As Integer = 18
        Public Const SubItemTemperature As Integer = 19
        Public Const SubItemWaterLevel As Integer = 20
        Public Const ShearStrengthTest As Integer = 21
        Public Const PermeabilityTest As Integer = 22
        Public Const SubItemSurface As Integer = 23
        Public Const SubItemBoring As Integer = 24
        Public Const SubItemLast As Integer = 24

        ' Column kinds and sub-items under the names the default template builders use.
        Public Enum ColType
            ''' <summary>
            ''' In ItemType, Samples_3 and SamplesNspt share SubItemCount and cannot be told apart
            ''' once stored. MaterialDescriptions and MaterialGraphic take item codes rather than
            ''' sub-item codes.
            ''' </summary>
            Depth = DepthColumn
            Sampler = ItemSample
            Samples = ItemText
            Description = ItemDescription
        End Enum
        Public Enum ItemType
            BoringMethod = SubItemBoring
            Sampler = SubItemSample
            Samples_3 = SubItemCount
            SamplesNspt = SubItemCount
            MaterialDescriptions = ItemDescription
            MaterialGraphic = ItemSymbol
            MaterialIdentification = GeoTechnicalType
            AtterbergLimits = SubItemLimit
            Strength = SubItemStrength
        End Enum

        ''' <summary>
        ''' Writes the column as one element, named by the same Decode arguments that
        ''' BoreholeTemplate uses for COLUMN_ELE, so ReadXML matches it. The ID goes in an attribute
        ''' and the scalars become child elements as CStr text, with booleans written as True or
        ''' False.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 62635))
            w.WriteAttributeString(TextDecoder.Decode("", 58985), ID)
            w.WriteElementString(TextDecoder.Decode("", 61009), CStr(Type))
            w.WriteElementString(TextDecoder.Decode("", 60961), HeaderDescription)
            w.WriteElementString(TextDecoder.Decode("", 60739), Units)
            w.WriteElementString(TextDecoder.Decode("", 62849), CStr(HeaderIsVertical))
            ' Each font goes through FontToXML with two element names; for HeaderFont both names
            ' are the same.
            FontToXML(HeaderFont, w, TextDecoder.Decode("", 60518), TextDecoder.Decode("", 60518))
            FontToXML(MyFont, w, TextDecoder.Decode("", 60610), TextDecoder.Decode("", 63539))
            w.WriteElementString(TextDecoder.Decode("", 62659), CStr(HeaderHeight))
            w.WriteElementString(TextDecoder.Decode("", 61697), CStr(HeaderHeight2ndPage))
            w.WriteElementString(TextDecoder.Decode("", 62132), CStr(Width))
            w.WriteElementString(TextDecoder.Decode("", 61226), CStr(IsStackable))
            w.WriteElementString(TextDecoder.Decode("", 58611), CStr(HorizontalAlignment))
            w.WriteElementString(TextDecoder.Decode("", 58528), CStr(VerticalAlignment))
            w.WriteElementString(TextDecoder.Decode("", 60172), CStr(ShowWaterTable))
            w.WriteElementString(TextDecoder.Decode("", 62184), CStr(WaterTablePos))

            ' Writes one element per sub-item, in list order, all under the same name.
            For Each SubItem As Integer In SubItemType
                w.WriteElementString(TextDecoder.Decode("", 58497), CStr(SubItem))
            Next

            ' AxisIndex starts at -1 and grows by a BinaryResources value before each axis is
            ' written, and that index is passed to the axis's own WriteToXML.
            Dim AxisIndex As Integer = -1
            For Each AxisSetting As BoreholeColumnAxisSetting In AxisSettings
                AxisIndex += BinaryResources.GetInt(0)
                AxisSetting.WriteToXML(w, AxisIndex)
            Next

            ' Closes the column element, so all the axis elements written above end up inside it.
            w.WriteEndElement()
        End Sub


    End Class

End Module
