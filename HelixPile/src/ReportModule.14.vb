Option Compare Text

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module ReportModule

    Partial Public Class ReportBuilder

        ''' <summary>
        ''' Builds a report for one concrete section. It writes the name, optional extra description
        ''' lines, a drawing made by a fresh SectionState, a shape description, the concrete and
        ''' steel strengths, steel beam information and a rebar mesh table. inputIsLateral decides
        ''' how steel beams appear: False writes external and internal beam descriptions as text
        ''' lines, and True builds a Steel Beams table. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function ConcSectionRep(
                                             ByVal inputSection As SectionModule.ConcreteSection,
                                             ByVal inputIsLateral As Boolean,
                                             ByRef userDefinedDescriptions As List(Of String)
                                             ) As XtraReport


            Dim rep As New Reports.XtraReportBuilder
            ' colWidth and tableText start as Nothing and are handed to the steel beam and rebar
            ' table generators. Those generators must fill them before addTable reads them.
            Dim colWidth() As Integer = Nothing
            Dim tableText(,) As String = Nothing

            Try

                ' Layout sizes, indexes, loop bounds and flags here are read through
                ' BinaryResources.GetInt, GetDouble and GetFloat, so the comments below refer to
                ' those calls rather than to values.
                rep.addSpace(BinaryResources.GetInt(15))

                SelectConfigTextByIndex(BinaryResources.GetInt(349))
                SelectConfigTextByIndex(BinaryResources.GetInt(1537))


                ' This new SectionState serves only as the drawing and rebar-table helper. It is
                ' filled from inputSection before it is scaled or drawn.
                Dim sectionDrawer As New SectionAnalysis.SectionState

                rep.addLine(BinaryResources.GetInt(1), "" & inputSection.Name, TitleFont)


                ' Extra description lines are written only when the list is longer than the number
                ' GetInt(1) returns. They run from that index up to Count minus GetInt(0). Count
                ' is read first, so a Nothing list raises inside the Try and the whole method
                ' returns Nothing.
                If userDefinedDescriptions.Count > BinaryResources.GetInt(1) Then
                    For i As Integer = BinaryResources.GetInt(1) To userDefinedDescriptions.Count - BinaryResources.GetInt(0)
                        rep.addLine(BinaryResources.GetInt(1), userDefinedDescriptions(i), BodyFont)
                    Next
                End If


                'Drawing

                sectionDrawer.SetFromConcreteSection(inputSection, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1), inputSection.IsEnabled, BinaryResources.GetInt(0), CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)

                ' The width and height come from GetInt(316) and GetInt(1067). The same two
                ' numbers size the bitmap and are passed to SetDrawScale, so the scale is computed
                ' for this bitmap's size.
                Dim bmpH As Integer = BinaryResources.GetInt(1067)
                Dim bmpW As Integer = BinaryResources.GetInt(316)
                Dim scratchBitMap As New Bitmap(bmpW, bmpH)
                Dim gr As Graphics = Graphics.FromImage(scratchBitMap)

                Dim drawingExtent As New ProjectInfoHelper.ProjectInfo2

                ' drawingExtent is created empty and handed to SetDrawScale, then passed to Draw
                ' together with the returned scale. SetFromConcreteSection, SetDrawScale and Draw
                ' must therefore stay in this order.
                Dim theScale As Double = sectionDrawer.SetDrawScale(BinaryResources.GetInt(1), BinaryResources.GetInt(1), bmpH, bmpW, drawingExtent)


                sectionDrawer.Draw(gr, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, theScale, BinaryResources.GetInt(1), BinaryResources.GetInt(1), drawingExtent, sectionDrawer.Outline, BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)


                ' The bitmap is added as soon as Draw returns, ahead of any text about the
                ' section.
                rep.addImage(BinaryResources.GetInt(1), scratchBitMap)

                'Write concrete and rebar properties
                Dim tempText As String = inputSection.ReturnQuickDescribeShape()


                ' An empty quick description adds no line.
                If tempText <> "" Then rep.addLine(BinaryResources.GetInt(1), tempText, BodyFont)

                ' Strength lines appear only when the section Type differs from the number
                ' GetInt(RowHeight) returns. Both strengths are rounded to the project
                ' RoundingDigits and followed by the unit text m from GeneralInfo.
                If inputSection.Type <> BinaryResources.GetInt(RowHeight) Then
                    tempText = "Concrete Strength = " & Math.Round(inputSection.ConcreteStrength, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & " " & CountryLookup.GeneralInfo().m
                    rep.addLine(BinaryResources.GetInt(1), tempText, BodyFont)

                    tempText = "Steel Strength = " & Math.Round(inputSection.SteelYieldStrength, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & " " & CountryLookup.GeneralInfo().m
                    rep.addLine(BinaryResources.GetInt(1), tempText, BodyFont)
                End If

                Dim steel As New List(Of String)

                ' Steel beams are reported only when HasSteelBeams is set. A new section with no
                ' beams skips both the text path and the table path.
                If inputSection.HasSteelBeams Then

                    steel = inputSection.ReturnExtShapeDescribe

                    ' On the text path, each description list prints its heading and lines only
                    ' when its Count exceeds the GetInt(1) threshold. External beams come first,
                    ' then internal ones, with the same start index and upper bound as the user
                    ' descriptions.
                    If Not inputIsLateral Then

                        'Only descriptive text data is added

                        If steel.Count > BinaryResources.GetInt(1) Then
                            tempText = "External Steel Beams"
                            rep.addLine(BinaryResources.GetInt(1), tempText, BodyFont)
                            For i As Integer = BinaryResources.GetInt(1) To steel.Count - BinaryResources.GetInt(0)

                                rep.addLine(BinaryResources.GetInt(1), steel(i), BodyFont)
                            Next
                        End If


                        steel.Clear()


                        steel = inputSection.ReturnIntShapeDescribe


                        If steel.Count > BinaryResources.GetInt(1) Then
                            tempText = "Internal Steel Beams"
                            rep.addLine(BinaryResources.GetInt(1), tempText, BodyFont)
                            For i As Integer = BinaryResources.GetInt(1) To steel.Count - BinaryResources.GetInt(0)

                                rep.addLine(BinaryResources.GetInt(1), steel(i), BodyFont)
                            Next
                        End If
                    Else
                        'Steel Table is generated
                        Dim steelList As New List(Of SteelBeamXml.SteelBeamSection)
                        ' steelList and desList stay index-aligned: each beam adds its
                        ' SteelSection and an Internal or External label (chosen by IsInterior) at
                        ' the same position.
                        Dim desList As New List(Of String)

                        If inputSection.SteelBeams.Count > BinaryResources.GetInt(1) Then
                            For i As Integer = BinaryResources.GetInt(1) To inputSection.SteelBeams.Count - BinaryResources.GetInt(0)

                                steelList.Add(inputSection.SteelBeams(i).SteelSection)
                                If inputSection.SteelBeams(i).IsInterior Then
                                    desList.Add("Internal")
                                Else
                                    desList.Add("External")
                                End If

                                ' GenerateSteelBeamTable turns the lists gathered so far into
                                ' tableText and colWidth. addTable reads both right after, under
                                ' the title Steel Beams.
                                SteelBeamXml.GenerateSteelBeamTable(tableText, colWidth, steelList, desList, CountryLookup.Project3D.GeneralInfo)

                                rep.addTable(BinaryResources.GetInt(1), "Steel Beams", colWidth, tableText, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                            Next

                        End If
                    End If
                End If

                'Next table is rebar meshes (if any)
                If sectionDrawer.Rebars IsNot Nothing Then
                    ' The rebar table is built only when the drawing helper holds rebars. The null
                    ' check comes first, so Count is never read from Nothing.
                    If sectionDrawer.Rebars.Count >= BinaryResources.GetInt(1) Then

                        ' GenerateRebarTable fills tableText. colWidth is then resized to one more
                        ' than the upper bound of the dimension GetInt(1) selects, giving one
                        ' width per index, and each width is set to GetInt(38).
                        sectionDrawer.GenerateRebarTable(BinaryResources.GetInt(0) <> 0, tableText, BinaryResources.GetInt(1) <> 0)
                        ReDim colWidth(tableText.GetUpperBound(BinaryResources.GetInt(1)))
                        For a As Integer = BinaryResources.GetInt(1) To colWidth.Count - BinaryResources.GetInt(0)
                            colWidth(a) = BinaryResources.GetInt(38)
                        Next


                        rep.addTable(BinaryResources.GetInt(1), "Rebar Mesh", colWidth, tableText, CType(BinaryResources.GetInt(26), BorderSide), TableFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)

                    End If
                End If

                ' The report is stored in the function's own name, and the Return after the Try
                ' hands it back. The Catch returns Nothing instead.
                ConcSectionRep = rep.getReport

            Catch ex As Exception

                Return Nothing

            End Try

            Return ConcSectionRep
        End Function
        ''' <summary>
        ''' Draws each stage of design section itemNo that is marked IncludeInReport onto its own
        ''' bitmap and adds it to a report. The images follow a bordered title, a spacer and the
        ''' esystem text block. Nineteen UnitConversions display flags are saved, set for drawing
        ''' and restored after UpdateExcavationStages, and four CodeTables flags are restored after
        ''' the image is added. stageSketchesWithDepthAnalysis repeats the same stage loop, so any
        ''' change to the flag handling belongs in both.
        ''' </summary>
        Public Shared Function stageSketches(ByRef itemNo As Integer) As XtraReport

            Dim rep As New Reports.XtraReportBuilder

            Try


                ' itemNo indexes CountryLookup.DesignSections directly. An index outside the list
                ' raises inside the Try and gives Nothing.
                Dim desSection As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(itemNo)

                ' totalStages is the last stage index the loop visits: Stages.Count minus
                ' GetInt(0).
                Dim totalStages As Integer = desSection.Stages.Count - BinaryResources.GetInt(0)

                Dim sectionDesc = MOD_DesignSection.MyProjectFilename

                ' A long project file name is shortened to a leading piece, Substring(GetInt(1),
                ' GetInt(16)), and its last GetInt(290) characters, joined by " ... ". sectionDesc
                ' is used only as text for insertInfoRectangle.
                If sectionDesc.Length > BinaryResources.GetInt(290) Then 'Make it smaller
                    sectionDesc = MOD_DesignSection.MyProjectFilename.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & " ... " & MOD_DesignSection.MyProjectFilename.Substring(sectionDesc.Length - BinaryResources.GetInt(290))
                End If

                ' The title line's borders come from GetInt(19) cast to BorderSide, and its border
                ' width from GetFloat(2).
                Dim lb = rep.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("esystem", "estage"), TitleFont)
                lb.Borders = CType(BinaryResources.GetInt(19), BorderSide)
                lb.BorderWidth = BinaryResources.GetFloat(2)

                rep.addSpace(BinaryResources.GetInt(16))


                rep.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("esystem", ""), BodyFont)

                ' A stage not flagged IncludeInReport gets no bitmap, no drawing and no flag
                ' changes.
                For k As Integer = BinaryResources.GetInt(1) To totalStages
                    If desSection.Stages(k).IncludeInReport Then
                        ' Each included stage gets a new bitmap cleared to white, so no earlier
                        ' stage's drawing shows through.
                        Dim teamplate As New Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(1569))
                        Dim canvas As Graphics = Graphics.FromImage(teamplate)
                        canvas.Clear(Color.White)

                        ' Each of the nineteen flags overridden below is copied first, along with
                        ' four CodeTables flags. Any flag added to the override list needs a
                        ' matching copy here and a restore after the drawing call.
                        Dim dummy As Boolean = UnitConversions.HasUnsavedChanges
                        Dim tempAllowRotation As Boolean = UnitConversions.AllowRotation
                        Dim tempShowMeshLines As Boolean = UnitConversions.ShowMeshLines
                        Dim tempIsMetric As Boolean = UnitConversions.IsMetric

                        Dim tempAllowOverwrite As Boolean = UnitConversions.AllowOverwrite
                        Dim tempIsCalibrated As Boolean = UnitConversions.IsCalibrated
                        Dim tempShowProgress As Boolean = UnitConversions.ShowProgress
                        Dim tempShowHingeSymbols As Boolean = UnitConversions.ShowHingeSymbols

                        Dim tempShowSupportIcons As Boolean = UnitConversions.ShowSupportIcons
                        Dim tempIsSolving As Boolean = UnitConversions.IsSolving
                        Dim tempShowCentroids As Boolean = UnitConversions.ShowCentroids
                        Dim tempShowAnnotations As Boolean = UnitConversions.ShowAnnotations

                        Dim tempShowDimensionLines As Boolean = UnitConversions.ShowDimensionLines
                        Dim tempShowOutputPane As Boolean = UnitConversions.ShowOutputPane
                        Dim tempShowSearchBar As Boolean = UnitConversions.ShowSearchBar
                        Dim tempShowBoltMarks As Boolean = UnitConversions.ShowBoltMarks

                        Dim tempHasZoneData As Boolean = UnitConversions.HasZoneData
                        Dim tempConfirmExit As Boolean = UnitConversions.ConfirmExit
                        Dim tempHasChanges As Boolean = UnitConversions.HasChanges
                        Dim tempHasWater As Boolean = UnitConversions.HasWater

                        Dim tempIsPileVisible As Boolean = CodeTables.IsPileVisible
                        Dim tempIsPileAutoSaveEnabled As Boolean = CodeTables.IsPileAutoSaveEnabled
                        Dim tempIsPileLocked As Boolean = CodeTables.IsPileLocked
                        Dim tempIsPileHidden As Boolean = CodeTables.IsPileHidden

                        ' These values hold only for the UpdateExcavationStages call.
                        ' ShowBoltMarks is also passed to that call directly, so it arrives with
                        ' the value set here.
                        UnitConversions.AllowRotation = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowMeshLines = BinaryResources.GetInt(0) <> 0
                        UnitConversions.IsMetric = BinaryResources.GetInt(1) <> 0

                        UnitConversions.AllowOverwrite = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsCalibrated = BinaryResources.GetInt(0) <> 0
                        UnitConversions.ShowProgress = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowHingeSymbols = BinaryResources.GetInt(1) <> 0

                        UnitConversions.ShowSupportIcons = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsSolving = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowCentroids = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowAnnotations = BinaryResources.GetInt(1) <> 0

                        UnitConversions.ShowDimensionLines = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowOutputPane = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSearchBar = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowBoltMarks = BinaryResources.GetInt(1) <> 0

                        UnitConversions.HasZoneData = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ConfirmExit = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasChanges = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasWater = BinaryResources.GetInt(1) <> 0

                        ' wp and hp are the drawing size handed to UpdateExcavationStages, read
                        ' from GetInt(815) and GetInt(5173). They are separate from the bitmap's
                        ' own size.
                        Dim wp As Integer = BinaryResources.GetInt(815)
                        Dim hp As Integer = BinaryResources.GetInt(5173)

                        ' The stage is drawn through canvas onto teamplate, with k as the stage
                        ' index and itemNo as the section. ActiveZoneCount and MaxNodes are passed
                        ' less the numbers GetInt(76) and GetInt(54) return.
                        SummaryTableBuilder.UpdateExcavationStages(desSection, canvas, wp, hp, desSection.Stages(k), desSection.Geometry, desSection.GroundProfile, k, UnitConversions.ActiveZoneCount - BinaryResources.GetInt(76), UnitConversions.MaxNodes - BinaryResources.GetInt(54), UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, itemNo, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                        'Reset showing parameters
                        UnitConversions.AllowRotation = tempAllowRotation
                        ' The restore runs straight after drawing, so the nineteen flags have
                        ' their pre-stage values again before the image is added.
                        UnitConversions.ShowMeshLines = tempShowMeshLines
                        UnitConversions.IsMetric = tempIsMetric

                        UnitConversions.AllowOverwrite = tempAllowOverwrite
                        UnitConversions.IsCalibrated = tempIsCalibrated
                        UnitConversions.ShowProgress = tempShowProgress
                        UnitConversions.ShowHingeSymbols = tempShowHingeSymbols

                        UnitConversions.ShowSupportIcons = tempShowSupportIcons
                        UnitConversions.IsSolving = tempIsSolving
                        UnitConversions.ShowCentroids = tempShowCentroids
                        UnitConversions.ShowAnnotations = tempShowAnnotations

                        UnitConversions.ShowDimensionLines = tempShowDimensionLines
                        UnitConversions.ShowOutputPane = tempShowOutputPane
                        UnitConversions.ShowSearchBar = tempShowSearchBar
                        UnitConversions.ShowBoltMarks = tempShowBoltMarks

                        UnitConversions.HasZoneData = tempHasZoneData
                        UnitConversions.ConfirmExit = tempConfirmExit
                        UnitConversions.HasChanges = tempHasChanges
                        UnitConversions.HasWater = tempHasWater

                        ' With FirstStartupFlag set, the stage image goes through
                        ' insertInfoRectangle with a caption such as "Design Section No. 2, Stage
                        ' - Excavation 1" for itemNo 2. The rectangle also carries engineer,
                        ' company, owner and version text, sectionDesc, today's short date and the
                        ' eimg5 image. Otherwise the bare bitmap is added.
                        If FirstStartupFlag Then

                            rep.addImage(BinaryResources.GetInt(1), Reports.Utils.insertInfoRectangle(teamplate, "Design Section No. " & itemNo & ", Stage - " & CountryLookup.DesignSections(itemNo).Stages(k).Name, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, InfoRectangles.infoRectOwner(), InfoRectangles.infoRectVersion(), sectionDesc, DateTime.Now.ToShortDateString, TextBlocks.getImage("esystem", "eimg5")))
                        Else
                            rep.addImage(BinaryResources.GetInt(1), teamplate)

                        End If

                        ' A spacer from GetInt(70) separates consecutive stage images.
                        rep.addSpace(BinaryResources.GetInt(70))

                        'Reset Drawing properties
                        CodeTables.IsPileVisible = tempIsPileVisible
                        CodeTables.IsPileAutoSaveEnabled = tempIsPileAutoSaveEnabled
                        CodeTables.IsPileLocked = tempIsPileLocked
                        CodeTables.IsPileHidden = tempIsPileHidden
                    End If


                Next

                ' The report is assigned to the function name. An exception in any stage leaves
                ' Nothing instead.
                stageSketches = rep.getReport

            Catch ex As Exception
                stageSketches = Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the same stage-image report as stageSketches, with title and text from the
        ''' eproceduresdesignreports blocks. It adds a depth table when the stage at index GetInt(1)
        ''' has PerformDepthAnalysis set. One extra MemberFlags entry is saved, cleared for drawing
        ''' and restored. The table shows the results of one anchor only, Anchors3(GetInt(1)).
        ''' </summary>
        Public Shared Function stageSketchesWithDepthAnalysis(ByRef itemNo As Integer) As XtraReport

            Dim rep As New Reports.XtraReportBuilder

            Try


                Dim desSection As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(itemNo)

                Dim totalStages As Integer = desSection.Stages.Count - BinaryResources.GetInt(0)

                Dim sectionDesc = MOD_DesignSection.MyProjectFilename

                If sectionDesc.Length > BinaryResources.GetInt(290) Then 'Make it smaller
                    sectionDesc = MOD_DesignSection.MyProjectFilename.Substring(BinaryResources.GetInt(1), BinaryResources.GetInt(16)) & " ... " & MOD_DesignSection.MyProjectFilename.Substring(sectionDesc.Length - BinaryResources.GetInt(290))
                End If

                Dim lb = rep.addLine(BinaryResources.GetInt(70), BinaryResources.GetInt(340), TextBlocks.getBlock("eproceduresdesignreports", "emaxDepthAnalysis"), TitleFont)
                lb.Borders = CType(BinaryResources.GetInt(19), BorderSide)
                lb.BorderWidth = BinaryResources.GetFloat(2)

                rep.addSpace(BinaryResources.GetInt(16))


                rep.addLines(BinaryResources.GetInt(1), TextBlocks.getBlock("eproceduresdesignreports", "emaxDepthAnalysis"), BodyFont)

                'Add a table of results too

                If CountryLookup.DesignSections(itemNo).Stages(BinaryResources.GetInt(1)).GeneralInfo.PerformDepthAnalysis Then


                    ' colWidth has GetInt(15) entries, and the indexes GetInt(1), GetInt(0) and
                    ' GetInt(3) get GetInt(38). utext is indexed (column, row) like the other
                    ' tables. It has GetInt(2) columns, and its last row index is Zdepth's upper
                    ' bound plus GetInt(0).
                    Dim colWidth(BinaryResources.GetInt(15) - 1) As Integer
                    colWidth(BinaryResources.GetInt(1)) = BinaryResources.GetInt(38) : colWidth(BinaryResources.GetInt(0)) = BinaryResources.GetInt(38) : colWidth(BinaryResources.GetInt(3)) = BinaryResources.GetInt(38)

                    Dim utext(BinaryResources.GetInt(2) - 1, CountryLookup.DesignSections(itemNo).Anchors3(BinaryResources.GetInt(1)).MyRes.Zdepth.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)) As String

                    ' The header row sits at row index GetInt(1). Pan labels the depth column,
                    ' Aequilibrium the FdepthCOMP column and Deformation the FdepthTEN column.
                    utext(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Pan( " & CountryLookup.GeneralInfo().pan & ")"
                    utext(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Aequilibrium [ " & CountryLookup.GeneralInfo().b & ")"
                    utext(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Deformation [ " & CountryLookup.GeneralInfo().b & ")"

                    ' Each Zdepth entry j fills row j + GetInt(0). Depth is rounded to GetInt(2)
                    ' digits and the two force values to the project RoundingDigits. All three
                    ' arrays are read at the same j, so FdepthCOMP and FdepthTEN must reach at
                    ' least Zdepth's upper bound.
                    For j As Integer = BinaryResources.GetInt(1) To CountryLookup.DesignSections(itemNo).Anchors3(BinaryResources.GetInt(1)).MyRes.Zdepth.GetUpperBound(BinaryResources.GetInt(1))
                        utext(BinaryResources.GetInt(1), j + BinaryResources.GetInt(0)) = Math.Round(CountryLookup.DesignSections(itemNo).Anchors3(BinaryResources.GetInt(1)).MyRes.Zdepth(j), BinaryResources.GetInt(2))

                        utext(BinaryResources.GetInt(0), j + BinaryResources.GetInt(0)) = Math.Round(CountryLookup.DesignSections(itemNo).Anchors3(BinaryResources.GetInt(1)).MyRes.FdepthCOMP(j), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        utext(BinaryResources.GetInt(3), j + BinaryResources.GetInt(0)) = Math.Round(CountryLookup.DesignSections(itemNo).Anchors3(BinaryResources.GetInt(1)).MyRes.FdepthTEN(j), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Next

                    ' This table uses BodyFont, where ConcSectionRep's tables use TableFont.
                    rep.addTable(BinaryResources.GetInt(1), "pan - analysis", colWidth, utext, CType(BinaryResources.GetInt(26), BorderSide), BodyFont, BinaryResources.GetInt(3), BinaryResources.GetInt(0) <> 0)
                End If

                For k As Integer = BinaryResources.GetInt(1) To totalStages
                    If desSection.Stages(k).IncludeInReport Then
                        Dim teamplate As New Bitmap(BinaryResources.GetInt(2120), BinaryResources.GetInt(1569))
                        Dim canvas As Graphics = Graphics.FromImage(teamplate)
                        canvas.Clear(Color.White)

                        Dim dummy As Boolean = UnitConversions.HasUnsavedChanges
                        Dim tempAllowRotation As Boolean = UnitConversions.AllowRotation
                        Dim tempShowMeshLines As Boolean = UnitConversions.ShowMeshLines
                        Dim tempIsMetric As Boolean = UnitConversions.IsMetric

                        Dim tempAllowOverwrite As Boolean = UnitConversions.AllowOverwrite
                        Dim tempIsCalibrated As Boolean = UnitConversions.IsCalibrated
                        Dim tempShowProgress As Boolean = UnitConversions.ShowProgress
                        Dim tempShowHingeSymbols As Boolean = UnitConversions.ShowHingeSymbols

                        Dim tempShowSupportIcons As Boolean = UnitConversions.ShowSupportIcons
                        Dim tempIsSolving As Boolean = UnitConversions.IsSolving
                        Dim tempShowCentroids As Boolean = UnitConversions.ShowCentroids
                        Dim tempShowAnnotations As Boolean = UnitConversions.ShowAnnotations

                        Dim tempShowDimensionLines As Boolean = UnitConversions.ShowDimensionLines
                        Dim tempShowOutputPane As Boolean = UnitConversions.ShowOutputPane
                        Dim tempShowSearchBar As Boolean = UnitConversions.ShowSearchBar
                        Dim tempShowBoltMarks As Boolean = UnitConversions.ShowBoltMarks

                        Dim tempHasZoneData As Boolean = UnitConversions.HasZoneData
                        Dim tempConfirmExit As Boolean = UnitConversions.ConfirmExit
                        Dim tempHasChanges As Boolean = UnitConversions.HasChanges
                        Dim tempHasWater As Boolean = UnitConversions.HasWater

                        Dim tempIsPileVisible As Boolean = CodeTables.IsPileVisible
                        Dim tempIsPileAutoSaveEnabled As Boolean = CodeTables.IsPileAutoSaveEnabled
                        Dim tempIsPileLocked As Boolean = CodeTables.IsPileLocked
                        Dim tempIsPileHidden As Boolean = CodeTables.IsPileHidden

                        ' Besides the nineteen flags, the MemberFlags entry at GetInt(74) is saved
                        ' and overwritten. MemberFlags itself is passed to UpdateExcavationStages,
                        ' so the drawing sees the overwritten entry.
                        Dim tempMemberFlag As Boolean = UnitConversions.MemberFlags(BinaryResources.GetInt(74))

                        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = BinaryResources.GetInt(0) <> 0

                        UnitConversions.AllowRotation = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowMeshLines = BinaryResources.GetInt(0) <> 0
                        UnitConversions.IsMetric = BinaryResources.GetInt(1) <> 0

                        UnitConversions.AllowOverwrite = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsCalibrated = BinaryResources.GetInt(0) <> 0
                        UnitConversions.ShowProgress = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowHingeSymbols = BinaryResources.GetInt(1) <> 0

                        UnitConversions.ShowSupportIcons = BinaryResources.GetInt(1) <> 0
                        UnitConversions.IsSolving = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowCentroids = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowAnnotations = BinaryResources.GetInt(1) <> 0

                        UnitConversions.ShowDimensionLines = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowOutputPane = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowSearchBar = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ShowBoltMarks = BinaryResources.GetInt(1) <> 0

                        UnitConversions.HasZoneData = BinaryResources.GetInt(1) <> 0
                        UnitConversions.ConfirmExit = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasChanges = BinaryResources.GetInt(1) <> 0
                        UnitConversions.HasWater = BinaryResources.GetInt(1) <> 0

                        Dim wp As Integer = BinaryResources.GetInt(815)
                        Dim hp As Integer = BinaryResources.GetInt(5173)

                        SummaryTableBuilder.UpdateExcavationStages(desSection, canvas, wp, hp, desSection.Stages(k), desSection.Geometry, desSection.GroundProfile, k, UnitConversions.ActiveZoneCount - BinaryResources.GetInt(76), UnitConversions.MaxNodes - BinaryResources.GetInt(54), UnitConversions.ShowBoltMarks, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, UnitConversions.MemberFlags, itemNo, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8))

                        'Reset drawing properties
                        UnitConversions.AllowRotation = tempAllowRotation
                        UnitConversions.ShowMeshLines = tempShowMeshLines
                        UnitConversions.IsMetric = tempIsMetric

                        UnitConversions.AllowOverwrite = tempAllowOverwrite
                        UnitConversions.IsCalibrated = tempIsCalibrated
                        UnitConversions.ShowProgress = tempShowProgress
                        UnitConversions.ShowHingeSymbols = tempShowHingeSymbols

                        UnitConversions.ShowSupportIcons = tempShowSupportIcons
                        UnitConversions.IsSolving = tempIsSolving
                        UnitConversions.ShowCentroids = tempShowCentroids
                        UnitConversions.ShowAnnotations = tempShowAnnotations

                        UnitConversions.ShowDimensionLines = tempShowDimensionLines
                        UnitConversions.ShowOutputPane = tempShowOutputPane
                        UnitConversions.ShowSearchBar = tempShowSearchBar
                        UnitConversions.ShowBoltMarks = tempShowBoltMarks

                        UnitConversions.HasZoneData = tempHasZoneData
                        UnitConversions.ConfirmExit = tempConfirmExit
                        UnitConversions.HasChanges = tempHasChanges
                        UnitConversions.HasWater = tempHasWater

                        ' The info-rectangle choice matches stageSketches, but the rectangle image
                        ' comes from emaxDepthReport.
                        If FirstStartupFlag Then
                            rep.addImage(BinaryResources.GetInt(1), Reports.Utils.insertInfoRectangle(teamplate, "Design Section No. " & itemNo & ", Stage - " & CountryLookup.DesignSections(itemNo).Stages(k).Name, CountryLookup.Project3D.GeneralInfo.Engineer, CountryLookup.Project3D.GeneralInfo.Company, InfoRectangles.infoRectOwner(), InfoRectangles.infoRectVersion(), sectionDesc, DateTime.Now.ToShortDateString, TextBlocks.getImage("eproceduresdesignreports", "emaxDepthReport")))
                        Else
                            rep.addImage(BinaryResources.GetInt(1), teamplate)

                        End If

                        rep.addSpace(BinaryResources.GetInt(70))

                        ' The CodeTables flags, and then the MemberFlags entry, are restored only
                        ' after the image and spacer are added. The nineteen UnitConversions
                        ' flags, by contrast, are restored right after drawing.
                        CodeTables.IsPileVisible = tempIsPileVisible
                        CodeTables.IsPileAutoSaveEnabled = tempIsPileAutoSaveEnabled
                        CodeTables.IsPileLocked = tempIsPileLocked
                        CodeTables.IsPileHidden = tempIsPileHidden

                        UnitConversions.MemberFlags(BinaryResources.GetInt(74)) = tempMemberFlag
                    End If


                Next

                ' The report is assigned to the function name. An exception anywhere above leaves
                ' Nothing.
                stageSketchesWithDepthAnalysis = rep.getReport

            Catch ex As Exception
                stageSketchesWithDepthAnalysis = Nothing
            End Try
        End Function

    End Class


End Module
