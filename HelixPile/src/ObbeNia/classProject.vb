' Holds a drawing project that lays out rendered views of a section's stages for DXF export.
' render rebuilds the entity collection from scratch, applies the text and font settings, and
' loads layer definitions. It can also size pages from an XML template found through
' getFilenameInFolder. It then draws either the current stage or all stages in a grid, shifting
' everything already drawn before each new stage. When template viewports are enabled it adds
' named layout viewports for the pages. deepXlink must be set by importDeepXproject before
' getParentDirectory is used, and all section and stage access goes through getCurrentSection.
Imports System.IO

Namespace ObbeNia
Class classProject
    Inherits baseClassProject

    Friend deepXlink As deepXprojectClass
    ''' <summary>
    ''' Section index last passed to setCurrentSection.
    ''' </summary>
    Friend currentSectionIndex As Integer
    Friend settings As classProjectSettings = New classProjectSettings

    ''' <summary>
    ''' Width of pressure diagrams from an earlier rendering; render subtracts the cut-off distance
    ''' from it, floored at zero, to get the extra column width of pressure views.
    ''' </summary>
    Friend renderedDiagramsWidth As Double = 0
    ''' <summary>
    ''' View type of the most recent render call, one of the VIEW_TYPE constants; render reads it
    ''' once before overwriting it with the new value.
    ''' </summary>
    Friend viewType As Integer = 0


    ''' <summary>
    ''' Values for viewType and for the setViewType argument of render; the top view never renders
    ''' all stages and gets no column count.
    ''' </summary>
    Friend Const VIEW_TYPE_SIDE As Integer = 0
    Friend Const VIEW_TYPE_TOP As Integer = 1
    Friend Const VIEW_TYPE_PROFILE As Integer = 2
    Friend Const VIEW_TYPE_PRESSURE As Integer = 3


    ''' <summary>
    ''' A new project starts with one filled viewport named exportViewport in color 6.
    ''' </summary>
    Sub New(_name As String)
        name = _name

        Dim ExportViewport As New sViewport("exportViewport")
        With ExportViewport
            .color = 6

            .displayFilled = True
        End With

        addViewport(ExportViewport)
    End Sub

    ''' <summary>
    ''' Copies the three text-layout flags onto the current entities collection, so it has to run
    ''' again whenever entities is replaced, as render does.
    ''' </summary>
    Friend Sub applySettings(ByRef settings As classProjectSettings)

        entities.settingDimensionTextInline = settings.settingDimensionTextInline
        entities.settingVertTextAlwaysHorizontal = settings.settingVertTextAlwaysHorizontal
        entities.settingVertTextAutoRotate = settings.settingVertTextAutoRotate

    End Sub


    Friend Function getCurrentSection()
        Return Nothing
    End Function

    Friend Function getMaxSectionIndex() As Integer
        Return 0

    End Function


    ''' <summary>
    ''' Creates the linked project from the shared arrays and keeps it in deepXlink, which
    ''' getParentDirectory reads, so that method depends on this having run.
    ''' </summary>
    Friend Function importDeepXproject(ByRef globalArrays As globalArrayReferenceClass) As deepXprojectClass


        deepXlink = New deepXprojectClass(globalArrays)
        Return deepXlink
    End Function


    ''' <summary>
    ''' Switches the section index, then reapplies the stage index held by the section that
    ''' getCurrentSection returns, through setCurrentSectionStage.
    ''' </summary>
    Friend Function setCurrentSection(index As Integer) As Boolean
        currentSectionIndex = index
        setCurrentSectionStage(getCurrentSection.currentStageIndex)

    End Function

    Friend Function setCurrentSectionStage(index As Integer) As Boolean

        getCurrentSection.currentStageIndex = index
    End Function

    Friend Function getParentDirectory() As String
        Return deepXlink.refs.rParentDirectory
    End Function

    ''' <summary>
    ''' Writes the font to both settings and entities; render replaces entities and calls this again
    ''' from settings, so the settings copy is the one that survives a re-render.
    ''' </summary>
    Friend Function setDefaultFont(fontFamilyName As String)
        settings.settingDefaultFontFamily = fontFamilyName
        entities.defaultFontFamily = fontFamilyName
    End Function

    ''' <summary>
    ''' Both wall flags give 2 and the right wall alone gives 1; any other combination, including
    ''' the left wall alone, gives 0.
    ''' </summary>
    Friend Function getWallsToDraw() As Integer
        If settings.flagProfileRenderLeftWall And settings.flagProfileRenderRightWall Then
            Return 2
        ElseIf settings.flagProfileRenderRightWall Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Builds a path under ModMain.TemporaryFilesDirectory from the subfolder, name and extension.
    ''' A missing file yields the literal marker \\not found\\ instead of an exception, so callers
    ''' such as render test File.Exists on the result again.
    ''' </summary>
    Friend Function getFilenameInFolder(name As String, specialfolderName As String, extension As String) As String

        Dim row As String = Chr(32)
        Dim fileName As String = row & ModMain.TemporaryFilesDirectory & specialfolderName & "\" & name & extension
        If File.Exists(fileName) Then
            Return fileName
        Else
            Return "\\not found\\"
        End If


    End Function

    ''' <summary>
    ''' Only the folder name dxftemplates, compared case-insensitively, is handled; any other name
    ''' returns an empty list.
    ''' </summary>
    Friend Function getDirList(folderName As String, onlySetupItems As Boolean) As List(Of String)

        Dim row As String = Chr(32)
        Dim pp As List(Of String) = New List(Of String)
        Select Case folderName.ToLower
            Case "dxftemplates"
                Dim targetDirectory As String = row & ModMain.TemporaryFilesDirectory & "DXFtemplates"
                ' Creating the folder first keeps GetFiles from failing when it does not exist
                ' yet.
                Directory.CreateDirectory(targetDirectory)

                Dim fileEntries As String() = Directory.GetFiles(targetDirectory, "*.dxf")

                For i = 0 To fileEntries.Length - 1
                    If onlySetupItems Then

                        ' Setup items are templates with a companion .dxf.xml file, the same file
                        ' render imports template sizes from.
                        If File.Exists(fileEntries(i) & ".xml") Then pp.Add(fileEntries(i))

                    Else
                        pp.Add(fileEntries(i))
                    End If
                Next
        End Select

        Return pp
    End Function


    ''' <summary>
    ''' The base drawing comes first, then blocks, linear and angular dimensions, so the dimensions
    ''' paint over the blocks.
    ''' </summary>
    Public Overrides Sub draw(ByRef surf As System.Drawing.Graphics)
        MyBase.draw(surf)

        entities.drawSimpleBlocks(surf, prState)
        entities.drawLinearDimensions(surf, prState)
        entities.drawAngularDimensions(surf, prState)

    End Sub


    Friend Function render(setViewType As Integer, keepLayers As Boolean) As Boolean

        ' viewType here still holds the previous call's value, since it is only updated further
        ' down.
        If viewType = VIEW_TYPE_PRESSURE Then getCurrentSection.renderPressuresView(Me, 0)

        ' Keeps the old layers so that keepLayers can put them back on the fresh collection.
        Dim storedLayers As Collection = entities.layers
        entities = New classEntitiesCollection

        applySettings(settings) 'this must be done BEFORE any call to initLayersFromFile, otherwise callouts will not recognize the flags correcly

        If settings.settingFlagUseCustomFont Then
            entities.addPrivateFont(ParentDirectory & "TXTdata\DxfRes\ARCHITEC.ttf")
        Else
            setDefaultFont(settings.settingDefaultFontFamily)
        End If

        blockDefinitions.Clear()

        If keepLayers Then
            entities.layers = storedLayers
        Else

            ' Without keepLayers, the layer definition file is chosen by project name, with a
            ' default file for any other name.
            Select Case name
                Case "dxfViewTop"
                    initLayersFromFile(entities, ParentDirectory & "TXTdata\DxfRes\LAYERDEF\LAYERDEF_TOP.txt")

                Case "dxfViewProfile"
                    initLayersFromFile(entities, ParentDirectory & "TXTdata\DxfRes\LAYERDEF\LAYERDEF_PROFILE.txt")

                Case "dxfViewPressure"
                    initLayersFromFile(entities, ParentDirectory & "TXTdata\DxfRes\LAYERDEF\LAYERDEF_PRESSURES.txt")

                Case Else
                    initLayersFromFile(entities, ParentDirectory & "TXTdata\DxfRes\LAYERDEF\LAYERDEF_default.txt")

            End Select
        End If

        viewType = setViewType

        ' totalHt is the section top plus 1.5. bottomTextHt is 1.1 times the distance from that
        ' height to the section bottom, and it serves as the vertical step between rows of stages.
        Dim totalHt As Double = getCurrentSection.thisSection.ProjectInfo.Top + 1.5
        Dim legendHt As Double = settings.baseTxtHt
        Dim bottomTextY As Double = getCurrentSection.thisSection.ProjectInfo.Bottom - totalHt
        Dim bottomTextX As Double = getCurrentSection.thisSection.ProjectInfo.Right - getCurrentSection.thisSection.ProjectInfo.Left

        Dim bottomTextHt As Double = bottomTextY * 1.1
        ' Before the view-specific override this is twice the cut-off plus 40 legend heights; with
        ' a cut-off of 10 and legendHt 0.5 that is 20 + 20 = 40.
        Dim profileLen As Double = settings.settingCutOffDistance * 2 + 3 * legendHt * 5 + legendHt * 5 + legendHt * 20  'Total width of profile rendering area

        Dim useTemplate As Boolean = settings.settingUseTemplate
        Dim viewportWidth As Double
        Dim viewportHeight As Double

        resetViewports()
        Dim templSetting As templateSettings = New templateSettings

        If settings.settingUseTemplate Then
            ' For a missing template the marker path fails the File.Exists test below, which then
            ' turns the template off.
            Dim templatefilename As String = getFilenameInFolder(settings.settingTemplateName, "DXFtemplates", ".dxf.xml")
            Dim tempTemplateSettings As templateSettings = New templateSettings
            Dim myFactor As Double = 1
            Dim viewportInternalHt As Double

            If File.Exists(templatefilename) Then
                templSetting = tempTemplateSettings.importFromXML(templatefilename)
                Dim realHt As Double
                Dim recomputedScale As Double
                realHt = settings.baseTxtHt
                recomputedScale = settings.scaleToBaseTextHtFactor
                ' Template sizes are divided by the template's unit factor and multiplied by this
                ' internal height. For example, baseTxtHt 2.5 and a scale factor of 100 give 25. A
                ' 400-wide template in creationUnits 0, with UnitSystem not 1, then gives 400 /
                ' 1000 * 25 = 10. Other creationUnits values leave myFactor at 1.
                viewportInternalHt = settings.baseTxtHt * 1000 / settings.scaleToBaseTextHtFactor

                'Begin debug section---
                If templSetting.creationUnits = 0 Then
                    myFactor = 1000
                    If GeneralInfo.UnitSystem = 1 Then
                        myFactor = myFactor * 0.3048 '<- convert if project in feet
                    End If
                ElseIf templSetting.creationUnits = 1 Then
                    myFactor = 12
                    If GeneralInfo.UnitSystem = 2 Then
                        myFactor = myFactor * 3.2808399 '<- convert if project in meters
                    End If
                End If

                'End debug section---

                viewportWidth = templSetting.viewportWidth / myFactor * viewportInternalHt
                viewportHeight = templSetting.viewportHeight / myFactor * viewportInternalHt

            Else
                useTemplate = False
            End If


        End If

        Dim renderallStages As Boolean
        Dim numColumns As Integer
        Dim pressuresWidth As Double

        Select Case viewType

            Case VIEW_TYPE_SIDE
                ' * Side View
                renderallStages = settings.settingDsRenderAllStages

                numColumns = settings.settingDsColumns
                ' The side view width follows the section's own extent plus 40 legend heights
                ' instead of the default formula.
                profileLen = getCurrentSection.thisSection.ProjectInfo.Right - getCurrentSection.thisSection.ProjectInfo.Left + legendHt * 40
            Case VIEW_TYPE_TOP
                ' * Top View
                renderallStages = False


            Case VIEW_TYPE_PROFILE
                ' * Profile
                renderallStages = settings.settingProfileRenderAllStages


                numColumns = settings.settingProfileColumns

            Case VIEW_TYPE_PRESSURE
                renderallStages = settings.settingPressureRenderAllStages


                numColumns = settings.settingPressureColumns
                pressuresWidth = Math.Max(renderedDiagramsWidth - settings.settingCutOffDistance, 0)
        End Select


        Dim newViewportIndex As Integer
        Dim oldViewportIndex As Double
        Dim viewportColumns As Integer

        If useTemplate Then
            ' With one viewport, or with only one stage drawn, bottomTextHt becomes no greater
            ' than -viewportHeight and profileLen at least viewportWidth, so each cell is at least
            ' one page in size.
            If settings.settingSingleViewport = True Or renderallStages = False Then
                bottomTextHt = Math.Min(bottomTextHt, -viewportHeight)
                profileLen = Math.Max(profileLen, viewportWidth)
                viewportColumns = numColumns
            Else
                ' Integer division, which rounds both operands to whole numbers first, gives the
                ' number of stage rows per viewport; oldViewportIndex holds the leftover height.
                ' For viewportHeight 10 and bottomTextHt -3 that is 3 rows with 10 - 9 = 1 left
                ' over. Both this row count and the column count below are forced to at least 1.
                newViewportIndex = viewportHeight \ -bottomTextHt
                oldViewportIndex = viewportHeight - newViewportIndex * Math.Abs(bottomTextHt)
                If newViewportIndex = 0 Then newViewportIndex = 1

                numColumns = viewportWidth \ (profileLen + pressuresWidth)
                If numColumns = 0 Then numColumns = 1

                viewportColumns = 1

            End If

        End If

        If Not renderallStages Then
            Select Case viewType
                Case VIEW_TYPE_SIDE
                    getCurrentSection.render(Me, getCurrentSection.currentStageIndex) '<--- crappy hack  #3

                Case VIEW_TYPE_TOP
                    getCurrentSection.renderTopView(Me, getCurrentSection, settings.settingNumElementsWallView)

                Case VIEW_TYPE_PROFILE
                    getCurrentSection.renderProfile(Me, getCurrentSection.currentStageIndex) '<--- crappy hack  #2

                Case VIEW_TYPE_PRESSURE
                    getCurrentSection.renderPressuresView(Me, getCurrentSection.currentStageIndex) '<--- crappy hack  #1
            End Select

        Else

            ' Stages are drawn from the last one down to stage 0, each at the origin after the
            ' earlier drawings are shifted. counter starts offset so that stage 0 ends up leading
            ' a full first row, and numColumns must be at least 1 because Mod by zero throws. With
            ' 5 stages and 3 columns, counter starts at 3 - 5 Mod 3 = 1, and the stages end up as
            ' 0 1 2 in one row and 3 4 in the next.
            Dim counter As Integer = numColumns - (getCurrentSection.thisSection.GetNumberOfStages + 1) Mod numColumns
            Dim numStages As Integer = getCurrentSection.thisSection.GetNumberOfStages
            Dim stagesPerViewport As Integer = numColumns * newViewportIndex
            For i As Integer = numStages To 0 Step -1
                Dim dx As Integer
                Dim dy As Integer
                Dim x As Double
                Dim y As Double
                ' Within a row, earlier drawings shift one column right; on a wrap they shift back
                ' numColumns - 1 columns and one row step of bottomTextHt.
                If counter < numColumns Then
                    dx = 1
                    dy = 0
                Else
                    dx = -(numColumns - 1)
                    dy = 1
                    counter = 0
                    If Not settings.settingSingleViewport And useTemplate Then
                        ' In multi-viewport template mode, every stagesPerViewport stages the
                        ' earlier drawings also move by the leftover height, which separates the
                        ' pages.
                        If (i + 1) Mod stagesPerViewport = 0 Then
                            entities.moveAll(0, -oldViewportIndex, 0)
                        End If
                    End If
                End If

                Select Case viewType
                    Case VIEW_TYPE_SIDE
                        entities.moveAll(profileLen * dx, bottomTextHt * dy, 0)

                        getCurrentSection.render(Me, i)

                        x = getCurrentSection.thisSection.ProjectInfo.Left
                        y = getCurrentSection.thisSection.ProjectInfo.Top

                    Case VIEW_TYPE_PROFILE
                        entities.moveAll(profileLen * dx, bottomTextHt * dy, 0)

                        getCurrentSection.renderProfile(Me, i)

                        ' Profile and pressure labels sit at the negative cut-off distance, offset
                        ' by the right wall's X when that wall is rendered.
                        x = -settings.settingCutOffDistance
                        If settings.flagProfileRenderRightWall Then
                            x += getCurrentSection.thisSection.MyWall(1).X
                        End If

                        y = getCurrentSection.thisSection.ProjectInfo.Top

                    Case VIEW_TYPE_PRESSURE
                        entities.moveAll((profileLen + pressuresWidth) * dx, bottomTextHt * dy, 0)
                        getCurrentSection.renderPressuresView(Me, i)

                        x = -settings.settingCutOffDistance
                        If settings.flagProfileRenderRightWall Then
                            x += getCurrentSection.thisSection.MyWall(1).X
                        End If
                        y = getCurrentSection.thisSection.ProjectInfo.Top

                End Select
                Dim stageName As String = getCurrentSection.thisSection.Stages(i).Name
                Dim name As String = stageName
                ' Each stage is labelled with its name, four legend heights tall, at the position
                ' picked above; because the label is added after the shift, later shifts move it
                ' with its stage.
                Dim myLabel As New sTextType(name, x, y, legendHt * 4, 0, "0", "ByLayer")
                entities.addLabel(myLabel)

                counter += 1

            Next i

        End If

        'Draw Template
        If settings.settingDrawViewports And useTemplate Then
            ' The origin centres the drawn extent in the viewport; for the side view the section
            ' width is centred in profileLen, and vertically the gap between the row step and the
            ' section height is split in half.
            Dim originX As Double
            Dim originY As Double
            Select Case viewType
                Case VIEW_TYPE_SIDE
                    originX = getCurrentSection.thisSection.ProjectInfo.Left - (profileLen - bottomTextX) / 2
                    originY = totalHt - (-bottomTextHt - bottomTextY) / 2

                Case VIEW_TYPE_PROFILE
                    originX = -settings.settingCutOffDistance - (profileLen - settings.settingCutOffDistance * 2) / 2
                    If settings.flagProfileRenderRightWall Then
                        originX += getCurrentSection.thisSection.MyWall(1).X
                    End If
                    originY = totalHt - (-bottomTextHt - bottomTextY) / 2

                Case VIEW_TYPE_PRESSURE
                    originX = -settings.settingCutOffDistance + pressuresWidth - (profileLen + pressuresWidth - settings.settingCutOffDistance * 2) / 2
                    If settings.flagProfileRenderRightWall Then
                        originX += getCurrentSection.thisSection.MyWall(1).X + pressuresWidth
                    End If
                    originY = totalHt - (-bottomTextHt - bottomTextY) / 2


            End Select

            Dim counter2 As Integer = 0
            Dim counter3 As Integer = 0
            Dim counter4 As Double
            Dim oldVerticalOffset As Double = 0
            Dim counterIn As Integer = 1

            Dim maxTextHeight As Double
            ' Viewport rows are spaced by the smaller signed value of the row step and
            ' -viewportHeight.
            maxTextHeight = Math.Min(bottomTextHt, -viewportHeight)

            Dim numberOfSections As Integer = getCurrentSection.thisSection.GetNumberOfStages
            If settings.settingSingleViewport = False Then
                ' counter4 offsets the viewports across the page's rows, less half the leftover
                ' height.
                counter4 = (newViewportIndex - 1) * bottomTextHt - oldViewportIndex / 2
                If newViewportIndex <> 0 Then
                    Dim temp = numColumns * newViewportIndex
                    ' The loop below makes numberOfSections + 1 viewports. For 5 stages
                    ' (GetNumberOfStages 4), 3 columns and 1 row this is 4 \ 3 = 1, so two
                    ' viewports. In single-viewport mode the value stays at GetNumberOfStages,
                    ' which gives one viewport per stage.
                    numberOfSections = numberOfSections \ temp
                Else
                    numberOfSections = 1
                End If
            End If

            If renderallStages Then
                For k As Integer = getCurrentSection.thisSection.GetNumberOfStages To 0 Step -1

                    Dim TempViewportObj As sViewport = New sViewport("layout_" & counterIn)

                    ' Pressure pages add the pressure-diagram width per column to x, using a
                    ' different formula depending on whether the right wall already shifted the
                    ' origin.
                    If viewType = VIEW_TYPE_PRESSURE And Not settings.settingSingleViewport Then
                        If settings.flagProfileRenderRightWall Then
                            TempViewportObj.setViewportByPointAndSize(New sVertexType(originX + pressuresWidth * (counter2 + 1 / 2) - profileLen, counter4 + oldVerticalOffset + originY, 0), viewportWidth, viewportHeight)
                        Else
                            TempViewportObj.setViewportByPointAndSize(New sVertexType(-profileLen + originX + pressuresWidth * (counter2 + 1) + (profileLen * numColumns - viewportWidth) / 2, counter4 + oldVerticalOffset + originY, 0), viewportWidth, viewportHeight)
                        End If
                    Else
                        TempViewportObj.setViewportByPointAndSize(New sVertexType(profileLen * counter2 + originX + pressuresWidth * (counter2 - 1), counter4 + oldVerticalOffset + originY, 0), viewportWidth, viewportHeight)
                    End If
                    TempViewportObj.color = 6
                    TempViewportObj.displayFilled = True
                    TempViewportObj.exportableAsLayout = True
                    TempViewportObj.displayName = True
                    ' Viewports are keyed by name, and counterIn gives each layout_ name a
                    ' distinct number within this call.
                    viewports.Add(TempViewportObj.name, TempViewportObj)

                    counter2 += 1
                    ' Viewports fill viewportColumns across, which is 1 in multi-viewport mode,
                    ' before moving on to the next row.
                    If counter2 >= viewportColumns Then
                        counter2 = 0
                        counter3 += 1
                        oldVerticalOffset = maxTextHeight * counter3
                    End If

                    If counterIn > numberOfSections Then Exit For
                    counterIn += 1
                Next k
            Else
                ' A single drawn stage gets one viewport one column wide and one row step tall,
                ' placed with the side-view origin formula whatever the view type.
                Dim TempViewportObj As sViewport = New sViewport("layout_" & counterIn)

                TempViewportObj.setViewportByPointAndSize(New sVertexType((profileLen * counter2) + getCurrentSection.thisSection.ProjectInfo.Left - (profileLen - bottomTextX) / 2, bottomTextHt * counter3 + totalHt - (-bottomTextHt - bottomTextY) / 2, 0), profileLen, -bottomTextHt)
                TempViewportObj.color = 6
                TempViewportObj.displayFilled = True
                TempViewportObj.exportableAsLayout = True
                TempViewportObj.displayName = True
                viewports.Add(TempViewportObj.name, TempViewportObj)
            End If

        End If


    End Function

End Class
End Namespace
