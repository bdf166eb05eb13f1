' Writes a drawing project to a DXF file, optionally laying its viewports out on paper-space
' sheets taken from a template. With templates enabled, it loads the template DXF and its Gcs
' settings and copies the template's named blocks. It then builds one layout per exportable
' viewport, holding a page setup, a viewport onto the model, optional scale and page labels, and
' copies of the template layout's entities. After that, exportToDoc adds the drawing content, the
' model view is fitted to the entities' bounding box, and the file is saved. Errors while
' switching layouts, cloning blocks or copying entities are caught and ignored, so the export
' carries on.
Imports HelixPile.ObbeNia
Imports netDxf

Partial Friend Class DxfSheetExporter
    Inherits DxfConverter

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' factor is only passed on to exportToDoc. scaleFactor, derived from the project's text-height
    ''' settings, sizes the sheet viewports and fills the scale label.
    ''' </summary>
    Public Overrides Sub export(ByVal project As DrawingProject, ByVal fileName As String, ByVal factor As Double)
        Dim doc As New DxfDocument
        doc.Viewport.ShowGrid = False
        Dim exportText As String = ""
        ' Example: baseTxtHt 2.5 with scaleToBaseTextHtFactor 1 gives 2.5 × √20 ≈ 11.18.
        Dim scaleFactor As Double = project.Settings.baseTxtHt * System.Math.Sqrt(20) / project.Settings.scaleToBaseTextHtFactor
        If project.Settings.settingUseTemplate Then

            'open template file
            Dim dxfTemplatePath As String = project.getFilenameInFolder(project.Settings.settingTemplateName, "Resources\DxfExportTemplates\", "Dxf")
            Dim gcsTemplatePath As String = project.getFilenameInFolder(project.Settings.settingTemplateName, "Resources\DxfExportTemplates\", "Gcs")
            ' The template is read only when the Gcs settings lookup yields a path. The settings
            ' supply the layout name, units, sizes, margins and label positions used below.
            If gcsTemplatePath <> "" Then
                Dim templateDoc As DxfDocument = DxfDocument.Load(dxfTemplatePath)
                Dim template As templateSettings = New templateSettings().importFromXML(gcsTemplatePath)

                Dim layoutName As String = template.layoutUsed
                ' Any error from switching to the named layout is ignored, leaving the template's
                ' previous active layout in use.
                Try
                    templateDoc.ActiveLayout = layoutName
                Catch ex As Exception
                End Try

                For Each block As netDxf.Blocks.Block In templateDoc.Blocks
                    ' Names beginning with '*' mark DXF's reserved and anonymous blocks, which are
                    ' not copied. Any block that fails to clone or to be added is skipped.
                    If Left(block.Name, 1) <> "*" Then
                        Try

                            Dim newBlock As netDxf.Blocks.Block = block.Clone
                            doc.Blocks.Add(newBlock)
                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' Everything referenced by the template's active layout is collected once here and
                ' then copied onto every exported sheet.
                Dim layoutReferences As List(Of netDxf.DxfObject) = templateDoc.Layouts.GetReferences(templateDoc.ActiveLayout)

                'Set up all attributes for layout creation 
                Dim paperToRealRatio As Double = template.paperToRealRatio
                ' The divisor scales the template's viewport size before scaleFactor is applied.
                ' Example: creationUnits 0 with UnitSystem 1 gives 1381 × 12 = 16572, while a
                ' creationUnits value other than 0 or 1 keeps the divisor at 1.
                Dim unitDivisor As Integer = 1
                If template.creationUnits = 0 Then  'metric
                    unitDivisor = 1381
                    If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                        unitDivisor = unitDivisor * 12
                    End If
                ElseIf template.creationUnits = 1 Then 'inch
                    unitDivisor = 23
                    If CountryLookup.GeneralInfo().UnitSystem = 3 Then
                        unitDivisor = unitDivisor * 106
                    End If
                End If

                ' Example: a viewportWidth of 16572 with that divisor and scaleFactor 11.18 gives
                ' a view width of 11.18.
                Dim viewWidth As Double = template.viewportWidth / unitDivisor * scaleFactor
                Dim viewHeight As Double = template.viewportHeight / unitDivisor * scaleFactor

                Dim paperWidth As Double
                Dim paperHeight As Double
                Dim marginX As Double
                Dim marginY As Double
                Dim DxfUnits As Integer
                ' For inch templates, paper sizes and margins are multiplied by 594 / 7.937 (about
                ' 74.84), so 11 becomes about 823.2, and paper units are set to inches. Other
                ' templates use their values as millimetres.
                If template.creationUnits = 1 Then 'inch
                    paperWidth = template.paperWidth * 594 / 7.937
                    paperHeight = template.paperHeight * 594 / 7.937
                    marginX = template.paperMarginX * 594 / 7.937
                    marginY = template.paperMarginY * 594 / 7.937
                    DxfUnits = 0 'inches
                Else
                    paperWidth = template.paperWidth
                    paperHeight = template.paperHeight
                    marginX = template.paperMarginX
                    marginY = template.paperMarginY
                    DxfUnits = 1 'mm
                End If
                ' The same page setup object is assigned to every layout created below.
                Dim pageSetup As New netDxf.Objects.PlotSettings
                pageSetup.PaperSize = New Vector2(paperHeight, paperWidth)
                pageSetup.LeftMargin = marginX
                pageSetup.RightMargin = marginX
                pageSetup.BottomMargin = marginY
                pageSetup.TopMargin = marginY
                pageSetup.PaperUnits = DxfUnits
                pageSetup.PaperSizeName = "Tabloid (11.00 x  17.00 Inches)"


                ' layoutCounter counts only the viewports exportable as layouts, so page labels
                ' are numbered from 1 across those.
                Dim layoutCounter As Integer = 0
                For Each viewportEntry In project.Viewports
                    If viewportEntry.Value.exportableAsLayout Then
                        layoutCounter += 1
                        ' An existing layout with the viewport's name is reused. If switching to
                        ' it throws, a layout of that name is created with the page setup and its
                        ' paper view centred on the template paper, then made active, so the
                        ' entities added next go onto that sheet.
                        Try
                            doc.ActiveLayout = viewportEntry.Value.name
                        Catch ex As Exception
                            Dim exportedLayout As New netDxf.Objects.Layout(viewportEntry.Value.name)
                            exportedLayout.PlotSettings = pageSetup
                            exportedLayout.Viewport.ViewHeight = template.paperHeight
                            exportedLayout.Viewport.ViewCenter = New Vector2(template.paperWidth / 2, template.paperHeight / 2)
                            doc.Layouts.Add(exportedLayout)
                            doc.ActiveLayout = exportedLayout.Name
                        End Try


                        Dim viewport1 As New netDxf.Entities.Viewport
                        ' Sheet sizes are divided by paperToRealRatio; a ratio of 2 halves the
                        ' viewport's width, height and view height.
                        Dim ViewHeight1 As Double = viewHeight / paperToRealRatio
                        Dim ViewWidth1 As Double = viewWidth / paperToRealRatio
                        viewport1.Width = template.viewportWidth / paperToRealRatio
                        viewport1.Height = template.viewportHeight / paperToRealRatio
                        ' The viewport's lower-left corner sits at the template's viewportLeft and
                        ' viewportBottom. Its view is centred half a view width and half a view
                        ' height past the entry's origin, so that origin shows at the lower left
                        ' of the view.
                        viewport1.Center = New Vector3(template.viewportLeft + viewport1.Width / 2, template.viewportBottom + viewport1.Height / 2, 8)
                        viewport1.ViewCenter = New Vector2(viewportEntry.Value.origin.X + ViewWidth1 / 2, viewportEntry.Value.origin.Y + ViewHeight1 / 2)
                        viewport1.ViewHeight = ViewHeight1
                        doc.AddEntity(viewport1)

                        If template.labelScaleUse Then
                            Dim b1 As New netDxf.Vector2(template.labelScalePosX, template.labelScalePosY)
                            ' The scale is written after "1:" exactly as String.Format renders
                            ' scaleFactor, without rounding.
                            Dim scaleString As String = String.Format("1:{0}", scaleFactor)
                            Dim scaleLabel As New netDxf.Entities.Text(scaleString, b1, template.labelScaleFontSize / paperToRealRatio)
                            doc.AddEntity(scaleLabel)
                        End If

                        If template.labelPageCounterUse Then
                            Dim b1 As New netDxf.Vector2(template.labelPageCounterPosX, template.labelPageCounterPosY)
                            ' The label shows this sheet's number over the viewport count minus
                            ' one; for example, the second exportable viewport of four reads 2/3.
                            Dim scaleString As String = String.Format("{0}/{1}", layoutCounter, project.Viewports.Count - 1)
                            Dim scaleLabel As New netDxf.Entities.Text(scaleString, b1, template.labelPageCounterFontSize / paperToRealRatio)
                            doc.AddEntity(scaleLabel)
                        End If
                        ' Template inserts are rebuilt against the block copied into doc under the
                        ' same name, and skipped when that lookup gives Nothing. Template
                        ' viewports are not copied, since each sheet has its own. Other entities
                        ' are cloned, and any that fail to clone or add are dropped.
                        For Each dxfObject As netDxf.DxfObject In layoutReferences
                            If TypeOf dxfObject Is netDxf.Entities.Insert Then
                                Dim source As netDxf.Entities.Insert = dxfObject
                                Dim gBlock As netDxf.Blocks.Block = doc.Blocks(source.Block.Name)
                                If gBlock IsNot Nothing Then
                                    Dim b1 As New netDxf.Vector3(source.Position.X, source.Position.Y, source.Position.Z)
                                    Dim newinsert As New netDxf.Entities.Insert(gBlock, b1)
                                    doc.AddEntity(newinsert)
                                End If
                            ElseIf TypeOf dxfObject Is netDxf.Entities.Viewport Then

                            Else
                                Try
                                    Dim newEntity As netDxf.Entities.EntityObject = CType(dxfObject, netDxf.Entities.EntityObject).Clone
                                    doc.AddEntity(newEntity)
                                Catch ex As Exception
                                End Try

                            End If
                        Next
                    End If
                Next
            End If
        End If
        ' The drawing content is added only after all sheets are built, on both the template path
        ' and the plain path.
        exportToDoc(project, doc, exportText, factor)

        Dim cBoundBox As RectangleF = project.Entities.getBoundBox

        ' The model view is centred on the entities' bounding box and made as tall as it.
        ' RectangleF.Top is the smaller Y, so Top plus half the height is the vertical centre.
        Dim viewCenter_WCS_X As Double = cBoundBox.Left + cBoundBox.Width() / 2
        Dim viewCenter_WCS_Y As Double = cBoundBox.Top + cBoundBox.Height() / 2

        doc.Viewport.ViewHeight = project.Entities.getBoundBox.Height
        doc.Viewport.ViewCenter = New netDxf.Vector2(viewCenter_WCS_X, viewCenter_WCS_Y)
        Try

            ' Save errors are shown in a message box rather than thrown to the caller.
            doc.Save(fileName, False)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, vbCritical, "Dxf - exportAsDxf")
        End Try
    End Sub

End Class
