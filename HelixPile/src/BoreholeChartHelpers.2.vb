Option Compare Text

Imports DeepEx
Imports DeepEx.mxfunc
Imports DeepEx.modDrill_LogData

Partial Friend Module BoreholeChartHelpers
    Partial Public Class BoreholeTemplate

        ' Column kinds and test sub-items under the names the builders below use; they take the
        ' codes BoreholeColumn holds (tests are shown as text items, the piezometer as the water
        ' table item). RQD and TCR have no code there and follow SubItemLast.
        Public Enum ColumnType
            TESTS = BoreholeColumn.ItemText
            GRAPH = BoreholeColumn.ItemGraph
            PEIZOMETER_INSTL = BoreholeColumn.ItemWaterTable
            ''' <summary>
            ''' TESTS_STRENGTH is also the sub-item the piezometer builder adds, and the SPT axis
            ''' reads its values under this code.
            ''' </summary>
            TESTS_STRENGTH = BoreholeColumn.SubItemStrength
            TESTS_FINES = BoreholeColumn.SubItemGrainSize
            TESTS_MOISTURECONTENT = BoreholeColumn.SubItemMoisture
            TESTS_DRYDENSITY = BoreholeColumn.SubItemDryDensity
            ''' <summary>
            ''' SubItemLast is 24, so GRAPH_RQD is 25 and GRAPH_TCR is 26. That puts both one and
            ''' two past every BoreholeColumn sub-item code, so neither can match a test sub-item
            ''' when stored as an axis SubType.
            ''' </summary>
            GRAPH_RQD = BoreholeColumn.SubItemLast + 1
            GRAPH_TCR = BoreholeColumn.SubItemLast + 2
        End Enum
        ''' <summary>
        ''' COL_GRAPH has the same value as ColumnType.GRAPH, since both are ItemGraph (3).
        ''' TESTS_COL_ATTER_LL is SubItemLimit (7), the sub-item code the Atterberg limits axis is
        ''' given.
        ''' </summary>
        Private Const COL_GRAPH As Integer = BoreholeColumn.ItemGraph
        Private Const TESTS_COL_ATTER_LL As Integer = BoreholeColumn.SubItemLimit

        ' Marker styles of a column graph axis, in the order the builders name them.
        Public Enum PointStyle
            ''' <summary>
            ''' Each axis builder below picks one style: SPT and RQD use TRIANGLEDOWN, Atterberg
            ''' SQUARE, fines CIRCLE and TCR LINE. Renumbering these changes the MarkerStyle value
            ''' each axis receives.
            ''' </summary>
            TRIANGLEDOWN = 0
            SQUARE = 1
            CIRCLE = 2
            LINE = 3
        End Enum

        ' Sizes in pixels at 96 dpi; the header heights are those the other column builders set.
        Private Const HALF_INCH_WIDTH_TO_PIXEL As Integer = 48
        ''' <summary>
        ''' Width of the piezometer column and of every graph column built here, a little over six
        ''' times the 48 pixel width of the test columns.
        ''' </summary>
        Private Const THREE_PERIOD_ONE_INCH As Integer = 298
        Private Const ONE_MAIN_COLUMN_HEADER_HEIGHT As Integer = 35
        Private Const SECOND_PAGE_COLUMN_HEADER_HEIGHT As Integer = 1521
        ' Font of the column texts: the family of the axis fonts, the tiny size their title size.
        Private Const DEFAULT_FONT_NAME As String = "Calibri"
        Private Const FONT_TINY As Single = 5
        ''' <summary>
        ''' Header font size given only to graph and piezometer columns; the test columns keep the
        ''' HeaderFont that BoreholeColumn creates by default.
        ''' </summary>
        Private Const FONT_MEDIUM_SMALL As Single = 8

        ''' <summary>
        ''' Tolerance for treating DepthInc as unset. WriteToXML replaces any value below it,
        ''' including 0 and negative values, with a default for the unit system.
        ''' </summary>
        Private Const VARY_SMALL As Double = 0.000001
        ' Project unit systems: 0 is the US/English one, as the template builders compare it.
        Private Enum UnitsSystem
            US = 0
        End Enum
        Private Enum UnitSys
            English = 0
        End Enum

        ' XML names of a saved template; a column is read under the element name that
        ' BoreholeColumn.WriteToXML writes, a note under the one HeaderBox.WriteToXML writes.
        Private Const ELEMENT_TEMPLATES As String = "BoreholeTemplates"
        Private Const ELEMENT_TEMPLATE As String = "BoreholeTemplate"
        ''' <summary>
        ''' Default start element of WriteToXML; it equals ELEMENT_TEMPLATE, so a template written
        ''' without an override is found again by ReadTemplatesXML.
        ''' </summary>
        Private Const COLUMN_TEMP As String = ELEMENT_TEMPLATE
        ''' <summary>
        ''' Name of the attribute on the BoreholeTemplates wrapper, which holds the ID passed to
        ''' WriteTemplatesToXML.
        ''' </summary>
        Private Const ELEMENT_COUNT As String = "Count"
        Private Const ATTRIBUTE_ID As String = "ID"
        Private Const COLUMN_NAME As String = "Name"
        Private Const TEMP_DEPTHAXISSTYLE As String = "DepthAxisStyle"
        Private Const TEMP_DEPTHSTEP As String = "DepthStep"
        Private Const TEMP_DEPTHMAJORTICKS As String = "DepthMajorTicks"
        Private Const TEMP_DEPTHMINORTICKS As String = "DepthMinorTicks"
        Private Const TEMP_DEPTHINC As String = "DepthInc"
        Private Const TEMP_WIDTH As String = "Width"
        Private Const TEMP_HEIGHT As String = "Height"
        Private Const TEMP_COLSTARTY As String = "ColumnStartY"
        Private Const TEMP_COLENDY As String = "ColumnEndY"
        Private Const TEMP_DEPTHCOLALIGN As String = "DepthColAlignment"
        Private Const TEMP_TAG As String = "Tag"
        ''' <summary>
        ''' Declared Shared ReadOnly rather than Const because its value comes from a method call.
        ''' VB accepts such non-constant expressions as Case labels, and the Select Case in ReadXML
        ''' depends on that.
        ''' </summary>
        Private Shared ReadOnly COLUMN_ELE As String = TextDecoder.Decode("", 62635)
        Private Const NOTE_ELE As String = "HeaderBox"


        ''' <summary>
        ''' Each AddTests builder appends one 48 pixel text column holding a single test sub-item,
        ''' with a horizontal header and a 5 point body font. Because columns are appended, the call
        ''' order sets the order in Columns and in the saved XML.
        ''' </summary>
        Public Sub AddTestsSuStrength()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.TESTS
            c.SubItemType.Add(ColumnType.TESTS_STRENGTH)
            c.HeaderDescription = "Su"
            ' The unit abbreviation is a snapshot of the project settings at build time;
            ' ResetColumnUnits later passes new settings on to each column.
            c.Units = MOD_3D_Project.GeneralInfo.GetUnitStrengthAbr
            c.HeaderIsVertical = False
            c.Width = HALF_INCH_WIDTH_TO_PIXEL
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY)
            Me.Columns.Add(c)
        End Sub
        Public Sub AddTestsPercentFines()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.TESTS
            c.SubItemType.Add(ColumnType.TESTS_FINES)
            ' No Units value is set here or in the MC builder, so the field stays Nothing as
            ' BoreholeColumn declares it.
            c.HeaderDescription = "P200"
            c.HeaderIsVertical = False
            c.Width = HALF_INCH_WIDTH_TO_PIXEL
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY)
            Me.Columns.Add(c)
        End Sub
        Public Sub AddTestsNaturalMoistureContent()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.TESTS
            c.SubItemType.Add(ColumnType.TESTS_MOISTURECONTENT)
            c.HeaderDescription = "MC"
            c.HeaderIsVertical = False
            c.Width = HALF_INCH_WIDTH_TO_PIXEL
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY)
            Me.Columns.Add(c)

        End Sub
        Public Sub AddTestsDryDensity()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.TESTS
            c.SubItemType.Add(ColumnType.TESTS_DRYDENSITY)
            c.HeaderDescription = "Dr. Dens."
            ' Dry density takes its abbreviation from GetUnitVolAbr, not from the strength unit
            ' the Su column uses.
            c.Units = MOD_3D_Project.GeneralInfo.GetUnitVolAbr
            c.HeaderIsVertical = False
            c.Width = HALF_INCH_WIDTH_TO_PIXEL
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY)

            Me.Columns.Add(c)
        End Sub
        Public Sub AddPiezometerInstall()
            Dim c As New BoreholeColumn
            ' Typed with the water table item code but given TESTS_STRENGTH as its sub-item, with
            ' a vertical header, the wide graph width and bold body text.
            c.Type = ColumnType.PEIZOMETER_INSTL
            c.SubItemType.Add(ColumnType.TESTS_STRENGTH)
            c.HeaderDescription = "Piez. Instl."
            c.HeaderIsVertical = True
            c.Width = THREE_PERIOD_ONE_INCH
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY, Drawing.FontStyle.Bold)
            c.HeaderFont = New Font(DEFAULT_FONT_NAME, FONT_MEDIUM_SMALL, Drawing.FontStyle.Regular)
            ' VerticalAlignment 1 replaces the BoreholeColumn default, here and in every graph
            ' column these builders create.
            c.VerticalAlignment = 1
            Me.Columns.Add(c)
        End Sub
        ''' <summary>
        ''' One graph column with only the SPT axis. AddMultipleColumnGraph and
        ''' AddColumnGraphSPT_RQD build the same column shape but add more axes.
        ''' </summary>
        Public Sub AddGraphStandardSPT()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.GRAPH
            c.HeaderDescription = "SPT (N Values)"
            c.HeaderIsVertical = True
            c.Width = THREE_PERIOD_ONE_INCH
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY, Drawing.FontStyle.Bold)
            c.HeaderFont = New Font(DEFAULT_FONT_NAME, FONT_MEDIUM_SMALL, Drawing.FontStyle.Regular)
            c.VerticalAlignment = 1
            ' Axes are appended to AxisSettings in call order, which is also the order
            ' BoreholeColumn.WriteToXML writes them.
            AddSPTgraphToColumn(c)
            Me.Columns.Add(c)

        End Sub

        ''' <summary>
        ''' ByRef is not what makes the change visible: BoreholeColumn is a class, so adding to
        ''' c.AxisSettings changes the caller's object either way.
        ''' </summary>
        Private Sub AddSPTgraphToColumn(ByRef c As BoreholeColumn)
            Dim a As New BoreholeColumnAxisSetting
            a.Type = ColumnType.TESTS
            a.SubType = ColumnType.TESTS_STRENGTH
            ' Every axis builder here stores AutoScale = True together with the same range of 10
            ' to 90, major step 50 and minor step 10.
            a.AutoScale = True
            a.ValMax = 90
            a.ValMin = 10
            a.MajorStep = 50
            a.MinorStep = 10
            a.MarkerStyle = PointStyle.TRIANGLEDOWN
            a.MarkerSize = 15
            a.FrontColor = Color.Black
            a.BackColor = Color.White
            ' SPT is the only axis here with ShowValue False and with explicit black-on-white
            ' colors.
            a.ShowValue = False
            a.HeaderTitle = "SPT"
            c.AxisSettings.Add(a)
        End Sub
        Public Sub AddMultipleColumnGraph()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.GRAPH
            ' The header text is empty; in order, the three axes are SPT, Atterberg limits and
            ' percent fines.
            c.HeaderDescription = ""
            c.HeaderIsVertical = True
            c.Width = THREE_PERIOD_ONE_INCH
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY, Drawing.FontStyle.Bold)
            c.HeaderFont = New Font(DEFAULT_FONT_NAME, FONT_MEDIUM_SMALL, Drawing.FontStyle.Regular)
            c.VerticalAlignment = 1
            AddSPTgraphToColumn(c)
            AddAtterbergLimitsGraphToColumn(c)
            AddPercentFinesGraphToColumn(c)
            Me.Columns.Add(c)

        End Sub
        ''' <summary>
        ''' Same column shape as AddMultipleColumnGraph, but its axes are SPT, RQD and TCR.
        ''' </summary>
        Public Sub AddColumnGraphSPT_RQD()
            Dim c As New BoreholeColumn
            c.Type = ColumnType.GRAPH
            c.HeaderDescription = ""
            c.HeaderIsVertical = True
            c.Width = THREE_PERIOD_ONE_INCH
            c.HeaderHeight = ONE_MAIN_COLUMN_HEADER_HEIGHT
            c.HeaderHeight2ndPage = SECOND_PAGE_COLUMN_HEADER_HEIGHT
            c.MyFont = New Font(DEFAULT_FONT_NAME, FONT_TINY, Drawing.FontStyle.Bold)
            c.HeaderFont = New Font(DEFAULT_FONT_NAME, FONT_MEDIUM_SMALL, Drawing.FontStyle.Regular)
            c.VerticalAlignment = 1
            AddSPTgraphToColumn(c)
            AddRQDgraphToColumn(c)
            AddTCRGraphToColumn(c)
            Me.Columns.Add(c)
        End Sub
        Public Sub AddAtterbergLimitsGraphToColumn(ByRef c As BoreholeColumn)
            Dim a As New BoreholeColumnAxisSetting
            a.Type = ColumnType.TESTS
            ' The title names LL, PL and PI, while the axis carries the single limit sub-item code
            ' under the tests type.
            a.SubType = TESTS_COL_ATTER_LL
            a.AutoScale = True
            a.ValMax = 90
            a.ValMin = 10
            a.MajorStep = 50
            a.MinorStep = 10
            a.MarkerStyle = PointStyle.SQUARE
            a.MarkerSize = 15
            a.ShowValue = True
            a.HeaderTitle = "LL,PL,PI"
            c.AxisSettings.Add(a)
        End Sub
        Public Sub AddPercentFinesGraphToColumn(ByRef c As BoreholeColumn)
            Dim a As New BoreholeColumnAxisSetting
            a.Type = ColumnType.TESTS
            a.SubType = ColumnType.TESTS_FINES
            a.AutoScale = True
            a.ValMax = 90
            a.ValMin = 10
            a.MajorStep = 50
            a.MinorStep = 10
            a.MarkerStyle = PointStyle.CIRCLE
            a.MarkerSize = 17
            a.ShowValue = True
            ' The fines axis turns UseBackColor off and sets BackColor to Color.Empty, whereas the
            ' TCR axis sets only BackColor and the SPT axis sets white.
            a.UseBackColor = False
            a.BackColor = Color.Empty
            a.HeaderTitle = "%Fines"
            c.AxisSettings.Add(a)
        End Sub


        Public Sub AddRQDgraphToColumn(ByRef c As BoreholeColumn)
            Dim a As New BoreholeColumnAxisSetting
            ' COL_GRAPH and ColumnType.GRAPH are both ItemGraph, so the RQD and TCR axes share the
            ' same Type and differ only by SubType, 25 against 26.
            a.Type = COL_GRAPH
            a.SubType = ColumnType.GRAPH_RQD
            a.AutoScale = True
            a.ValMax = 90
            a.ValMin = 10
            a.MajorStep = 50
            a.MinorStep = 10
            a.MarkerStyle = PointStyle.TRIANGLEDOWN
            a.MarkerSize = 15
            a.ShowValue = True
            a.HeaderTitle = "ROD"
            c.AxisSettings.Add(a)
        End Sub
        Public Sub AddTCRGraphToColumn(ByRef c As BoreholeColumn)
            Dim a As New BoreholeColumnAxisSetting
            a.Type = ColumnType.GRAPH
            a.SubType = ColumnType.GRAPH_TCR
            a.AutoScale = True
            a.ValMax = 90
            a.ValMin = 10
            a.MajorStep = 50
            a.MinorStep = 10
            a.MarkerStyle = PointStyle.LINE
            a.MarkerSize = 15
            a.ShowValue = True
            a.BackColor = Color.Empty
            a.HeaderTitle = "TCR"
            c.AxisSettings.Add(a)
        End Sub

        ''' <summary>
        ''' Replaces all header boxes with fourteen defaults in a fixed order. The last three are
        ''' placed from Me.Height and Me.Width as read at call time, so the page size must be set
        ''' before calling.
        ''' </summary>
        Public Sub AddDefaultHeaders()
            ' Clearing first keeps repeated calls from piling up duplicate boxes.
            Me.HeaderBoxes.Clear()
            Dim n As New HeaderBox
            n.SetProjectTopLeft()
            Me.HeaderBoxes.Add(n)

            ' n is pointed at a fresh HeaderBox before each setter, so every list entry is a
            ' separate object.
            n = New HeaderBox
            n.SetBoringName()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetProjectLatLong()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetDateStart()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetDateComplete()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetDrillMethod()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetHammerDrop()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetHammerType()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetSamplerTypes()
            Me.HeaderBoxes.Add(n)


            n = New HeaderBox
            n.SetSampleColumnMerge()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetLoggedBy()
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetCompanyNameBottom(Me.Height, Me.Width)
            Me.HeaderBoxes.Add(n)

            n = New HeaderBox
            n.SetProjectNumberBottom(Me.Height, Me.Width)

            Me.HeaderBoxes.Add(n)
            n = New HeaderBox
            n.SetFigureNumberBottom(Me.Height, Me.Width)
            Me.HeaderBoxes.Add(n)

        End Sub

        ''' <summary>
        ''' Wraps every template in one BoreholeTemplates element. Each template is written with the
        ''' same ID, and that ID is also the Count attribute.
        ''' </summary>
        Public Shared Sub WriteTemplatesToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, ByRef wintemp As List(Of BoreholeTemplate))
            w.WriteStartElement(ELEMENT_TEMPLATES)
            w.WriteAttributeString(ELEMENT_COUNT, ID)
            For Each t As BoreholeTemplate In wintemp
                t.WriteToXML(w, ID)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Replaces the contents of rotemp with one template per BoreholeTemplate element and skips
        ''' nodes with other names. Under Option Compare Text the name match ignores case.
        ''' </summary>
        Public Shared Sub ReadTemplatesXML(ByRef n As System.Xml.XmlNodeList, ByRef rotemp As List(Of BoreholeTemplate))
            rotemp.Clear()
            For Each ele As System.Xml.XmlNode In n
                If ele.LocalName = ELEMENT_TEMPLATE Then
                    ' Built with the True constructor and then filled by ReadXML, which clears its
                    ' columns and header boxes first.
                    Dim t As New BoreholeTemplate(True)
                    t.ReadXML(ele.ChildNodes)
                    ' An empty Tag gets the next project tag, and Nothing also compares equal to
                    ' "" in VB. ReturnTemplateByTag never matches an empty tag, so without this
                    ' the template could not be found by tag.
                    If t.Tag = "" Then t.Tag = ProjectModels.GeoBaseProjectInfo.GetNextTemplateTag()
                    rotemp.Add(t)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes this template as one element: the ID attribute, the scalar settings as child
        ''' elements, then every column, then every header box. ReadXML reads this layout back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional OverRideStartElement As String = "")
            ' This mutates the object before writing. For example, a DepthInc of 0 becomes 0.5
            ' when the project uses the US system and 10 otherwise, and it stays that way after
            ' the call.
            If Me.DepthInc < VARY_SMALL Then
                If MOD_3D_Project.GeneralInfo.UnitSystem = UnitsSystem.US Then
                    Me.DepthInc = 0.5
                Else
                    Me.DepthInc = 10
                End If
            End If

            ' A caller may write the same content under another element name, but ReadTemplatesXML
            ' only picks up elements named BoreholeTemplate.
            If OverRideStartElement = "" Then
                w.WriteStartElement(COLUMN_TEMP)
            Else
                w.WriteStartElement(OverRideStartElement)
            End If


            ' The attribute is left open; XmlWriter completes it on its own when the Name element
            ' starts.
            w.WriteStartAttribute(ATTRIBUTE_ID)
            w.WriteValue(ID)
            w.WriteElementString(COLUMN_NAME, Me.Name)

            ' Numbers go through VB's implicit conversion to String, and ReadXML converts them
            ' back with CInt and CDbl. Both steps follow the current culture, so a decimal such as
            ' 0.5 needs the same culture when writing and reading.
            w.WriteElementString(TEMP_DEPTHAXISSTYLE, Me.DepthAxisStyle)
            w.WriteElementString(TEMP_DEPTHSTEP, Me.DepthStep)
            w.WriteElementString(TEMP_DEPTHMAJORTICKS, Me.DepthMajorTicks)
            w.WriteElementString(TEMP_DEPTHMINORTICKS, Me.DepthMinorTicks)
            w.WriteElementString(TEMP_DEPTHINC, Me.DepthInc)
            w.WriteElementString(TEMP_WIDTH, Me.Width)
            w.WriteElementString(TEMP_HEIGHT, Me.Height)
            w.WriteElementString(TEMP_COLSTARTY, Me.ColumnStartY)
            w.WriteElementString(TEMP_COLENDY, Me.ColumnEndY)
            w.WriteElementString(TEMP_DEPTHCOLALIGN, Me.DepthColAlignment)
            w.WriteElementString(TEMP_TAG, Me.Tag)

            ' The counter starts at -1 and is incremented before each write, so columns get IDs 0,
            ' 1, 2 and so on. The header boxes restart from 0 in their own loop.
            Dim cn As Integer = -1
            For Each co As BoreholeColumn In Me.Columns
                cn += 1
                co.WriteToXML(w, CStr(cn))
            Next

            cn = -1
            For Each no As HeaderBox In Me.HeaderBoxes
                cn += 1
                no.WriteToXML(w, CStr(cn))
            Next

            w.WriteEndElement()   'template
        End Sub
        ''' <summary>
        ''' Columns and header boxes are cleared first, but a scalar setting with no element keeps
        ''' its current value. Elements match by local name, ignoring case under Option Compare
        ''' Text, and unknown names are skipped. CInt or CDbl throws if the text is not a number.
        ''' </summary>
        Public Sub ReadXML(ByRef n As System.Xml.XmlNodeList)
            Me.Columns.Clear()
            Me.HeaderBoxes.Clear()
            For Each el As System.Xml.XmlNode In n
                Select Case el.LocalName
                    Case COLUMN_NAME : Name = el.InnerText

                    Case TEMP_DEPTHAXISSTYLE : DepthAxisStyle = CInt(el.InnerText)
                    Case TEMP_DEPTHSTEP : DepthStep = CDbl(el.InnerText)
                    Case TEMP_DEPTHMAJORTICKS : DepthMajorTicks = CDbl(el.InnerText)
                    Case TEMP_DEPTHMINORTICKS : DepthMinorTicks = CDbl(el.InnerText)
                    Case TEMP_DEPTHINC : DepthInc = CDbl(el.InnerText)
                    Case TEMP_WIDTH : Width = CInt(el.InnerText)
                    Case TEMP_HEIGHT : Height = CInt(el.InnerText)
                    Case TEMP_COLSTARTY : ColumnStartY = CInt(el.InnerText)
                    Case TEMP_COLENDY : ColumnEndY = CInt(el.InnerText)
                    Case TEMP_DEPTHCOLALIGN : DepthColAlignment = CInt(el.InnerText)
                    Case TEMP_TAG : Me.Tag = el.InnerText
                    ' Each column or header box element is read into a new object and appended, so
                    ' document order becomes list order.
                    Case COLUMN_ELE
                        Dim c As New BoreholeColumn()
                        c.ReadXML(el.ChildNodes)
                        Me.Columns.Add(c)
                    Case NOTE_ELE
                        Dim c As New HeaderBox()
                        c.ReadXML(el.ChildNodes)
                        Me.HeaderBoxes.Add(c)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Passes the unit settings on to every column; header boxes are left as they are.
        ''' </summary>
        Public Sub ResetColumnUnits(ByRef units As ProjectInfoHelper.ProjectInfo2)
            For Each c As BoreholeColumn In Me.Columns
                c.ResetColumnUnits(units)
            Next

        End Sub
    End Class


End Module
