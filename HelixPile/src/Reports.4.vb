' Builds DevExpress report pieces for a printed project document: a cover page, a design-section
' heading page, a section index, and a structural-materials section with one table per material
' family. Most functions build through XtraReportBuilder, stacking labels, spacing and subreports
' and then taking its finished report; structuralMaterial instead assembles an XtraReport by hand
' from a group header band and a detail band. coverPage and dsHeading set ReportContent's
' variable-replacement flag and default design-section index before reading text blocks, so the
' blocks they get depend on that shared state, which stays set after they return. Exceptions
' raised while building are caught and turned into a Nothing result.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports DXB = DevExpress.XtraReports.UI
Imports DXR = DevExpress.XtraReports.UI

Imports DevExpress.XtraPrinting

Imports System.Drawing.Printing

Partial Module Reports
	Partial Public Class SubReport


        ''' <summary>
        ''' Left offset for section titles, shared by index, structuralMaterials and dsHeading;
        ''' coverPage also uses its value, 24, as the height of the details label.
        ''' </summary>
        Public Const SECTION_TITLE_LEFT As Integer = 24


        ''' <summary>
        ''' Produces the table-of-contents page: an underlined title, then one line for each section
        ''' in the template, then a page break so the following content starts on a fresh page.
        ''' </summary>
        Public Shared Function index(ByRef templ As ReportTemplate) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim R As New XtraReportBuilder()
                ' The title is 600 wide at the section-title indent; the bottom border of width 2
                ' set below draws the underline.
                Dim l As XRLabel = R.addLine(SECTION_TITLE_LEFT, 600, lstr(22), SECTION_TITLE_FONT)
                l.Borders = BorderSide.Bottom

                l.BorderWidth = 2


                ' Walks the sections from 0 to count - 1; with zero sections only the title and
                ' page break are produced.
                For i As Integer = 0 To templ.sections.count - 1
                    R.addLine(16, sstr(templ.sections.getSection(i)), TABLE_TITLE_FONT)

                Next

                'Close the document
                R.addPageBreak()
                Return R.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one material table as a standalone report whose caption and column header sit in
        ''' a group header band and whose data rows sit in the detail band. materialType selects the
        ''' columns, and each case fills the same three arrays: weight for column widths, header2 as
        ''' a two-row grid of names over units, and content2 with one column per material. A Nothing
        ''' array returns Nothing before any report is created.
        ''' </summary>
        Private Shared Function structuralMaterial(materialType As Integer, ByRef materials() As MaterialRoutines.Material) As DevExpress.XtraReports.UI.XtraReport
            If materials Is Nothing Then Return Nothing

            Dim R As DevExpress.XtraReports.UI.XtraReport = Nothing

            Dim weight() As Integer
            Dim header2(,) As String
            Dim content2(,) As String

            Try

                R = New DevExpress.XtraReports.UI.XtraReport

                'Create a detail band and add it to the report
                Dim detail As New DXB.DetailBand
                ' Both bands start at height 0 and take their size from the controls added to
                ' them.
                detail.Height = 0

                Dim header As New DXB.GroupHeaderBand
                header.Height = 0

                Dim T As DXR.XRTable = Nothing
                Dim T2 As DXR.XRTable = Nothing

                'create caption
                Dim lcc As New DXR.XRLabel
                ' The caption text comes from a strings node whose name is "Str" followed by
                ' materialType + 100, so type 2 reads node "Str102".
                lcc.Text = strings.SelectSingleNode("Str" & CStr(materialType + 100)).InnerText
                lcc.Top = 0
                lcc.Left = 16
                lcc.Height = 16
                lcc.Width = 500
                lcc.Font = TABLE_TITLE_FONT
                header.Controls.Add(lcc)

                ' The case numbers match the literals passed by structuralMaterials; each case
                ' sizes header2 and content2 to the same column count as its weight array.
                Select Case materialType

                    Case 0  'STRUCTURAL_MATERIAL_STEEL

                        weight = New Integer() {100, 100, 100, 100, 100}

                        ReDim header2(4, 1)
                        header2(0, 0) = "Name"
                        header2(1, 0) = "Strength Fy"
                        header2(2, 0) = "Fu"
                        header2(3, 0) = "Elastic E"
                        header2(4, 0) = "Density g"

                        header2(0, 1) = ""
                        header2(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")"

                        ' content2 is indexed (column, material); the first dimension ends at 4
                        ' for the five steel columns.
                        ReDim content2(4, materials.Length - 1)
                        ' VB arrays have a lower bound of 0, so l2 is 0 and material i lands in
                        ' content2 column i.
                        Dim l2 As Integer = materials.GetLowerBound(0)
                        For i As Integer = 0 To materials.Length - 1

                            content2(0, i + l2) = materials(i).Name
                            ' Ft and Fut are arrays here, and only their first element is shown.
                            content2(1, i + l2) = materials(i).Ft(0)
                            content2(2, i + l2) = materials(i).Fut(0)
                            content2(3, i + l2) = materials(i).E
                            content2(4, i + l2) = materials(i).g

                        Next

                    Case 1 'STRUCTURAL_MATERIAL_CONCRETE


                        'columns' width
                        weight = New Integer() {100, 100, 100, 100, 100}
                        ReDim header2(4, 1)

                        header2(0, 0) = "Name"
                        header2(1, 0) = "Strength Fc'"
                        header2(2, 0) = "Elastic E"
                        header2(3, 0) = "Density g"
                        header2(4, 0) = "Tension Strength Ft"

                        header2(0, 1) = ""
                        header2(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")"
                        header2(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"

                        ReDim content2(4, materials.Length - 1)

                        Dim l2 As Integer = materials.GetLowerBound(0)
                        For i As Integer = 0 To materials.Length - 1

                            content2(0, i + l2) = materials(i).Name
                            content2(1, i + l2) = materials(i).Fc
                            content2(2, i + l2) = materials(i).E
                            content2(3, i + l2) = materials(i).g
                            content2(4, i + l2) = materials(i).FcTP

                        Next

                    ' Rebar shows three columns, with its strength taken from Fb and shown under a
                    ' Strength Fy header.
                    Case 2 'STRUCTURAL_MATERIAL_REBAR

                        'columns' width
                        weight = New Integer() {100, 100, 100}
                        ReDim header2(2, 1)
                        header2(0, 0) = "Name"
                        header2(1, 0) = "Strength Fy"
                        header2(2, 0) = "Elastic E"


                        header2(0, 1) = ""
                        header2(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"


                        ReDim content2(2, materials.Length - 1)

                        Dim l2 As Integer = materials.GetLowerBound(0)

                        For i As Integer = 0 To materials.Length - 1

                            content2(0, i + l2) = materials(i).Name
                            content2(1, i + l2) = materials(i).Fb
                            content2(2, i + l2) = materials(i).E

                        Next

                    ' User-defined materials show only a name and an elastic modulus.
                    Case 3 'STRUCTURAL_MATERIAL_USERDEFINED

                        'columns' width
                        weight = New Integer() {100, 100}
                        ReDim header2(1, 1)
                        header2(0, 0) = "Name"
                        header2(1, 0) = "Elastic E"


                        header2(0, 1) = ""
                        header2(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"


                        ReDim content2(1, materials.Length - 1)
                        Dim l2 As Integer = materials.GetLowerBound(0)
                        For i As Integer = 0 To materials.Length - 1

                            content2(0, i + l2) = materials(i).Name
                            content2(1, i + l2) = materials(i).E

                        Next

                    ' Timber is the one case with uneven widths: the three strength columns get
                    ' 140 each and density and modulus get 65 each.
                    Case 4 'STRUCTURAL_MATERIAL_TIMBER


                        'columns' width
                        weight = New Integer() {90, 140, 140, 140, 65, 65}
                        ReDim header2(5, 1)

                        header2(0, 0) = "Name"
                        header2(1, 0) = "Ultimate Bending Srtength Fbu"
                        header2(2, 0) = "Ultimate Tensile Strength Ftu"
                        header2(3, 0) = "Ultimate Shear Strength Fvu"
                        header2(4, 0) = "Density g"
                        header2(5, 0) = "Elastic E"


                        header2(0, 1) = ""
                        header2(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"
                        header2(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")"
                        header2(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitFy & ")"

                        ReDim content2(5, materials.Length - 1)

                        Dim l2 As Integer = materials.GetLowerBound(0)
                        For i As Integer = 0 To materials.Length - 1

                            content2(0, i + l2) = materials(i).Name
                            content2(1, i + l2) = materials(i).Fb
                            content2(2, i + l2) = materials(i).Ft(0)
                            content2(3, i + l2) = materials(i).Fv
                            content2(4, i + l2) = materials(i).g
                            content2(5, i + l2) = materials(i).E

                        Next

                End Select


                ' The header grid becomes a two-row table with header colours, one row for names
                ' and one for units.
                T = Utils.createTable(2, 8, weight, header2, BorderSide.All, TABLE_FONT, Color.Black, TABLE_HEAD_BACKCOLOR, TABLE_HEAD_BACKCOLOR, 2, TABLE_HEAD_BACKCOLOR)

                ' Top 16 places the header table directly under the 16-high caption.
                T.Top = 16
                T.Left = 0
                T.KeepTogether = True

                ' The body table has one row per material and alternates between the two body
                ' colours; its border set drops the top edge, so the header table's bottom line
                ' serves as the division between them.
                T2 = Utils.createTable(materials.Length, 8, weight, content2, BorderSide.All Xor BorderSide.Top, TABLE_FONT, Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 0, TABLE_HEAD_BACKCOLOR)

                ' The detail band holds only this table, so it starts at the band's top.
                T2.Top = 0
                T2.Left = 0
                T2.KeepTogether = True

                'Add table to the band
                header.Controls.Add(T)
                detail.Controls.Add(T2)


                'Add the band to the report
                R.Bands.Add(detail)
                R.Bands.Add(header)


            Catch ex As Exception
                Return Nothing
            End Try

            ' The finished report is returned only after every step above has succeeded; any
            ' exception inside the Try returns Nothing instead.
            Return R

        End Function


        ''' <summary>
        ''' Builds the structural materials section: an underlined title, introductory text, one
        ''' subreport per material family, and a legend block at the end.
        ''' </summary>
        Public Shared Function structuralMaterials() As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim R As New XtraReportBuilder()

                ' Title, introduction and legend all come from the StructuralMaterials content
                ' block, under the keys title, text and legend.
                Dim l As XRLabel = R.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StructuralMaterials", "title"), SECTION_TITLE_FONT)
                l.Borders = BorderSide.Bottom
                l.BorderWidth = 2

                R.addSpace(4)
                R.addLines(0, ReportContent.getBlock("StructuralMaterials", "text"), SECTION_TEXT_FONT)

                'Steel
                R.addSubreport(0, structuralMaterial(0, ModMain.Steel))
                R.addSubreport(0, structuralMaterial(1, ModMain.Concrete))
                R.addSubreport(0, structuralMaterial(2, ModMain.RebarSteel))
                ' Timber (type 4) is added before the user-defined materials (type 3), so the
                ' tables appear in the order steel, concrete, rebar, timber, user-defined.
                R.addSubreport(0, structuralMaterial(4, ModMain.Timber))
                R.addSubreport(0, structuralMaterial(3, UserMat))

                'Close the document
                R.addSpace(4)
                R.addLines(0, ReportContent.getBlock("StructuralMaterials", "legend"), SECTION_TEXT_FONT)

                Return R.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lays out the cover page inside a single report header band, with controls positioned at
        ''' fixed tops, and ends with a page break. The text comes from the Cover block of
        ''' ReportContent for the selected design section.
        ''' </summary>
        Public Shared Function coverPage(ByVal dsIndex As Integer) As XtraReport
            Dim R As New XtraReportBuilder()

            Try

                Dim block As String

                block = "Cover"

                Dim rhd As DevExpress.XtraReports.UI.ReportHeaderBand = R.getBand()
                ' Band height 0 lets the band grow to fit its absolutely placed controls.
                rhd.Height = 0

                ' These two settings must be made before the getBlock calls below, because they
                ' govern which design section the text comes from and whether variables in it are
                ' replaced.
                ReportContent.enableVariableReplacement = True
                ' Negative indices are clamped, so -1 becomes 0 and 3 stays 3.
                ReportContent.defaultDesignSectionIndex = CInt(IIf(dsIndex < 0, 0, dsIndex))

                Dim l1 As New DevExpress.XtraReports.UI.XRLabel
                l1.Text = ReportContent.getBlock(block, "maintitle")
                l1.Multiline = True
                l1.Font = New System.Drawing.Font("Times New Roman", 25, FontStyle.Bold Or FontStyle.Italic)
                l1.Left = 0
                l1.Top = 110
                ' Using the builder's page width together with TopCenter alignment centres the
                ' main title across the page; CanGrow lets long titles wrap downward.
                l1.Width = R.pageWidth
                l1.Height = 30
                l1.CanGrow = True
                l1.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopCenter

                rhd.Controls.Add(l1)

                Dim l2 As DevExpress.XtraReports.UI.XRLabel
                l2 = New DevExpress.XtraReports.UI.XRLabel
                l2.Text = ReportContent.getBlock(block, "subtitle")
                l2.Font = New System.Drawing.Font("Times New Roman", 11, FontStyle.Regular)
                ' Subtitle and title share a left of 75 and a width of 475, so both are centred in
                ' a narrower column than the main title.
                l2.Left = 75
                l2.Top = 170
                l2.Width = 475
                l2.Height = 65
                l2.CanGrow = True
                l2.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopCenter

                rhd.Controls.Add(l2)

                l2 = New DevExpress.XtraReports.UI.XRLabel
                l2.Text = ReportContent.getBlock(block, "title")
                l2.Font = New System.Drawing.Font("Times New Roman", 11, FontStyle.Regular)
                l2.Left = 75
                l2.Top = 250
                l2.Width = 475
                l2.Height = 42
                l2.CanGrow = True
                l2.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopCenter

                rhd.Controls.Add(l2)

                Dim img As Bitmap = ReportContent.getImage(block, "image")

                Dim pb As New DevExpress.XtraReports.UI.XRPictureBox
                ' When the Cover block has no image, the shared logoImage is used instead.
                pb.Image = IIf(img Is Nothing, logoImage, img)
                pb.Left = 158
                pb.Top = 280
                pb.Width = 317
                pb.Height = 120
                ' AutoSize lets the picture take the image's own size rather than the 317 by 120
                ' box.
                pb.Sizing = DevExpress.XtraPrinting.ImageSizeMode.AutoSize
                rhd.Controls.Add(pb)

                Dim l3 As DevExpress.XtraReports.UI.XRLabel
                l3 = New DevExpress.XtraReports.UI.XRLabel
                l3.Text = ReportContent.getBlock(block, "details")
                l3.Font = New System.Drawing.Font("Times New Roman", 12, FontStyle.Regular)
                l3.Left = 8
                l3.Top = 414
                l3.Width = R.pageWidth
                l3.Height = SECTION_TITLE_LEFT
                l3.CanGrow = True
                l3.Multiline = True
                rhd.Controls.Add(l3)

                Dim l4 As New DevExpress.XtraReports.UI.XRLabel

                l4 = New DevExpress.XtraReports.UI.XRLabel
                l4.Text = ReportContent.getBlock(block, "text")
                l4.Font = New System.Drawing.Font("Times New Roman", 9, FontStyle.Regular)
                l4.Left = 0
                l4.Top = 532
                l4.Width = R.pageWidth
                l4.Height = 50
                l4.CanGrow = True
                l4.Multiline = True
                rhd.Controls.Add(l4)

                ' The extra label at top 600 appears only when RunsDX is positive, so the cover
                ' layout changes with that counter.
                If RunsDX > 0 Then
                    Dim lerror As New DevExpress.XtraReports.UI.XRLabel

                    lerror = New DevExpress.XtraReports.UI.XRLabel
                    lerror.Text = "Stability analysis 502 detected. Excavation potentially unsafe. Please contact support@vendor.example"
                    lerror.Font = New System.Drawing.Font("Times New Roman", 9, FontStyle.Regular)
                    lerror.Left = 0
                    lerror.Top = 600
                    lerror.Width = R.pageWidth
                    lerror.Height = 50
                    lerror.CanGrow = True
                    lerror.Multiline = True
                    rhd.Controls.Add(lerror)

                End If

                Dim pb2 As New DevExpress.XtraReports.UI.XRPageBreak
                ' The break sits at 667, below the last fixed control (top 600, height 50), so
                ' everything above stays on the cover page.
                pb2.Top = 667
                rhd.Controls.Add(pb2)

                Return R.getReport


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the heading page that opens a design section: a large gap, the section title,
        ''' optional text, further space, and a page break.
        ''' </summary>
        Public Shared Function dsHeading(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                ' Set before any getBlock call so that the Heading block resolves for the chosen
                ' section; a negative index is clamped to 0, as in coverPage.
                ReportContent.enableVariableReplacement = True
                ReportContent.defaultDesignSectionIndex = CInt(IIf(dsIndex < 0, 0, dsIndex))

                Dim R As New XtraReportBuilder()

                ' The 400-unit space pushes the title well down the page.
                R.addSpace(400)

                ' This font is made inline, not taken from the shared section-title font, so this
                ' heading is larger and italic.
                Dim l As DevExpress.XtraReports.UI.XRLabel = R.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Heading", "title"), New Font("Times New Roman", 18, FontStyle.Bold Or FontStyle.Italic))
                l.Multiline = True
                l.CanGrow = True

                R.addSpace(4)

                Dim text As String = ReportContent.getBlock("Heading", "text")

                ' Or evaluates both sides, which is harmless here because VB treats a Nothing
                ' string as equal to "", so an empty or missing text block just skips the text
                ' lines.
                If Not (text Is Nothing Or text = "") Then
                    R.addLines(0, text, SECTION_TEXT_FONT)
                End If

                R.addSpace(80)

                'Close the document
                R.addPageBreak()
                ' The builder's report is returned only if no exception occurred; otherwise the
                ' caller gets Nothing.
                Return R.getReport


            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class


End Module
