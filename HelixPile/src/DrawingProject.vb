Imports HelixPile.ObbeNia

''' <summary>
''' Drawing project that holds the imported project, the drawing settings and the current layout
''' mode. render rebuilds Entities for one mode, draws one stage or every stage in a grid of columns
''' and rows, labels each stage, and can add viewports sized from a template. draw then paints the
''' resulting entities.
''' </summary>
Friend Class DrawingProject
    Inherits baseClassProject
    'elem types
    Friend Const ModeDimension As Integer = 0
    Friend Const ModeWall As Integer = 1
    Friend Const ModeProfile As Integer = 2
    Friend Const ModePressure As Integer = 3

    ''' <summary>
    ''' Set by importDeepXproject. getParentDirectory reads it, so the import must come first.
    ''' </summary>
    Friend ImportedProject As ProjectDataHolder
    Friend CurrentSectionIndex As Integer
    Friend Settings As New classProjectSettings
    ''' <summary>
    ''' Used only in ModePressure, where the column separation is ReferenceHeight minus
    ''' settingCutOffDistance, but not below the resource value.
    ''' </summary>
    Friend ReferenceHeight As Double = BinaryResources.GetDouble(8)
    Friend RenderMode As Integer = ModeDimension
    ''' <summary>
    ''' The name chosen here is what render later matches against the layout names to pick a layer
    ''' definition file. The single viewport added is named DEFAULT_LASTVIEWPORT.
    ''' </summary>
    Friend Sub New(ByVal _name As String)
        name = _name
        Dim b As New HelixPile.ObbeNia.sViewport(g_csts.DEFAULT_LASTVIEWPORT)
        b.color = CStr(BinaryResources.GetInt(17))
        b.displayFilled = True
        Me.addViewport(b)
    End Sub

    ''' <summary>
    ''' render calls this right after replacing Entities, so the new collection receives these three
    ''' flags from the settings.
    ''' </summary>
    Friend Sub applySettings(ByRef projectSettings As classProjectSettings)
        Entities.UseFilledHatches = projectSettings.settingDimensionTextInline
        Entities.ShowTopoPointLabels = projectSettings.settingVertTextAlwaysHorizontal
        Entities.ExplodeBlocks = projectSettings.settingVertTextAutoRotate
    End Sub

    Friend Function getCurrentSection() As Object

        Return Nothing
    End Function

    Friend Function getMaxSectionIndex() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Stores the wrapped project in ImportedProject and returns Nothing whatever happens, so
    ''' callers must read ImportedProject.
    ''' </summary>
    Friend Function importDeepXproject(ByRef p As ProjectData2) As ProjectDataHolder
        ImportedProject = New ProjectDataHolder(p)

        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the index, then passes the section's own stage index on to setCurrentSectionStage.
    ''' Return Nothing in a Boolean function yields False.
    ''' </summary>
    Friend Function setCurrentSection(ByVal s As Integer) As Boolean
        CurrentSectionIndex = s
        setCurrentSectionStage(getCurrentSection.currentSectionStageIndex)
        Return Nothing
    End Function

    Friend Function setCurrentSectionStage(ByVal s As Integer) As Boolean
        getCurrentSection.currentStageIndex = s
        Return Nothing
    End Function
    Friend Function getParentDirectory() As String
        Return ImportedProject.Data.SourceName
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object. It sets the font in both the settings
    ''' and the entity fallback, and render uses it when no custom font is set.
    ''' </summary>
    Friend Function setDefaultFont(ByVal fontName As String)
        Settings.settingDefaultFontFamily = fontName
        Entities.FallbackFontName = fontName
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 2 when both walls are drawn, 1 for the right wall only, and 0 otherwise, including
    ''' the left wall alone.
    ''' </summary>
    Friend Function getWallsToDraw() As Integer
        Dim res As Integer
        If Settings.ProfileRenderLeftWall And Settings.ProfileRenderRightWall Then
            res = 2
        ElseIf Settings.ProfileRenderRightWall Then
            res = 1
        Else
            res = 0
        End If
        Return res
    End Function

    ''' <summary>
    ''' Builds the path as cloud repository, FileNameZ, folder, backslash, name and extension. It
    ''' returns an empty string when the file is absent, and render's own File.Exists check then
    ''' turns the template off.
    ''' </summary>
    Friend Function getFilenameInFolder(ByVal name As String, foldername As String, ext As String) As String
        Dim _fname As String = UnitConversions.DEFAULT_DEEPEX2_CLOUDREPO & UnitConversions.FileNameZ & foldername & "\" & name & ext
        If IO.File.Exists(_fname) Then
            Return _fname
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Any other request returns an empty list. The find-points folder is created if it is missing,
    ''' and the returned entries are the full paths from Directory.GetFiles.
    ''' </summary>
    Friend Function getDirList(ByVal info As String, Optional ext As Boolean = False) As List(Of String)
        Dim dbFolder As String = UnitConversions.DEFAULT_DEEPEX2_CLOUDREPO
        Dim fList As New List(Of String)
        Select Case info.ToLower
            Case g_csts.DB_FINDPOINTS
                Dim rpSubfolder As String = dbFolder & UnitConversions.FileNameZ & g_csts.DB_FINDPOINTS & "\"
                IO.Directory.CreateDirectory(rpSubfolder)
                For Each fn In IO.Directory.GetFiles(rpSubfolder, g_csts.CLOUD_DB_FILENAME)
                    If ext Then
                        If IO.File.Exists(fn & g_csts.CLOUD_FP_EXT) Then fList.Add(fn)
                    Else
                        fList.Add(fn)
                    End If
                Next
        End Select

        Return fList
    End Function

    ''' <summary>
    ''' Paint order matters: the base drawing comes first, then simple blocks, then linear and then
    ''' angular dimensions, each painted over what came before.
    ''' </summary>
    Public Overrides Sub draw(ByRef g As Graphics)
        MyBase.draw(g)
        Entities.drawSimpleBlocks(g, DisplayState)
        Entities.drawLinearDimensions(g, DisplayState)
        Entities.drawAngularDimensions(g, DisplayState)
    End Sub
    ''' <summary>
    ''' Rebuilds the drawing for one layout. It replaces Entities, keeping the old layers only when
    ''' discardGeometry is set, then applies settings and font and clears the block definitions. It
    ''' sizes columns and rows from the section extents and text height, optionally sizes pages from
    ''' a template, and draws either the current stage or every stage. Viewports are added only with
    ''' a template. Returns Nothing, which is False.
    ''' </summary>
    Friend Function render(ByVal layout As Integer, ByVal discardGeometry As Boolean) As Boolean
        ' This runs before the new layout is stored in RenderMode, so it depends on the mode left
        ' by the previous call.
        If RenderMode = ModePressure Then
            getCurrentSection.createDrawingPressure(Me, 0)
        End If
        ' Kept so that discardGeometry can put the earlier layer table back on the new collection.
        Dim oldLayers As Collection = Entities.layers
        Entities = New classEntitiesCollection

        applySettings(Settings)
        If Settings.settingFlagUseCustomFont Then
            Entities.addPrivateFont(UnitConversions.ProjectFolder & g_csts.DEFAULT_DEEPEX_FONTNAME)
        Else
            setDefaultFont(Settings.settingDefaultFontFamily)
        End If
        'make sure we clean up earlier geometry
        BlockDefinitions.Clear()

        ' Otherwise the layer file is chosen by the project name given in the constructor. Any
        ' name that is not a wall, profile or pressure layout uses the default block file.
        If discardGeometry Then
            Entities.layers = oldLayers
        Else
            Select Case name
                Case g_csts.VIEWPORT_LAYOUTNAME_WALL
                    initLayersFromFile(Entities, UnitConversions.ProjectFolder & g_csts.DEFAULT_DEEPEX_WALLCFG)
                Case g_csts.VIEWPORT_LAYOUTNAME_PROFILE
                    initLayersFromFile(Entities, UnitConversions.ProjectFolder & g_csts.DEFAULT_DEEPEX_PROFILECFG)
                Case g_csts.VIEWPORT_LAYOUTNAME_PRESSURE
                    initLayersFromFile(Entities, UnitConversions.ProjectFolder & g_csts.DEFAULT_DEEPEX_DSCFG)
                Case Else
                    initLayersFromFile(Entities, UnitConversions.ProjectFolder & g_csts.DEFAULT_DEEPEX_BLOCKCFG)
            End Select
        End If
        ' From here RenderMode is the new layout.
        RenderMode = layout

        ' The top of the section extents plus a resource offset. It serves as the vertical
        ' reference for row steps and viewport origins.
        Dim _baseYoffset As Double = getCurrentSection.stageData.extents.yMax + BinaryResources.GetDouble(83)
        Dim ht As Double = Settings.baseTxtHt
        Dim d_TxtCenter As Double = getCurrentSection.stageData.extents.yMin - _baseYoffset
        Dim drawingWidth As Double = getCurrentSection.stageData.extents.xMax - getCurrentSection.stageData.extents.xMin

        ' The row step. The page arithmetic below takes -dxPage as the height of one row.
        Dim dxPage As Double = d_TxtCenter * BinaryResources.GetDouble(102)
        ' Width of one column from the cut-off setting and the text height. ModeDimension replaces
        ' it with the extents width plus a text margin.
        Dim cutOffDistance As Double = Settings.settingCutOffDistance * BinaryResources.GetDouble(11) + BinaryResources.GetDouble(43) * ht * BinaryResources.GetDouble(60) + ht * BinaryResources.GetDouble(60) + ht * BinaryResources.GetDouble(97)

        Dim kyX As Double
        Dim kyY As Double

        ' Can be switched off below when the template file is missing, while
        ' Settings.settingUseTemplate stays True.
        Dim doUseTemplate As Boolean = Settings.settingUseTemplate
        resetViewports()

        Dim tSettings As New templateSettings
        If Settings.settingUseTemplate Then
            Dim tFilename = getFilenameInFolder(Settings.settingTemplateName, g_csts.DB_DEEPEXT_FOLDER, g_csts.DB_DEEPEXT_EXT)
            Dim parser As New templateSettings
            Dim unitsModule As Double = BinaryResources.GetDouble(9)
            If IO.File.Exists(tFilename) Then
                tSettings = parser.importFromXML(tFilename)

                Dim txtht = Settings.baseTxtHt
                Dim sf = Settings.scaleToBaseTextHtFactor
                ' Divides by scaleToBaseTextHtFactor, so a factor of zero gives Infinity here.
                Dim dxPageDeepEx2 As Double = Settings.baseTxtHt * BinaryResources.GetDouble(86) / Settings.scaleToBaseTextHtFactor
                ' Creation units 0 and 1 choose a base module, each with an extra factor for one
                ' unit system. Any other value keeps the module read earlier from the resources.
                If tSettings.creationUnits = 0 Then
                    unitsModule = BinaryResources.GetDouble(86)

                    If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                        unitsModule = unitsModule * BinaryResources.GetDouble(448)
                    End If

                ElseIf tSettings.creationUnits = 1 Then
                    unitsModule = BinaryResources.GetDouble(95)

                    If CountryLookup.GeneralInfo().UnitSystem = 2 Then
                        unitsModule = unitsModule * BinaryResources.GetDouble(2822)
                    End If
                End If
                ' Template viewport size converted to drawing units. For example, width 200 with
                ' unitsModule 10 and dxPageDeepEx2 2.5 gives 50.
                kyX = tSettings.viewportWidth / unitsModule * dxPageDeepEx2
                kyY = tSettings.viewportHeight / unitsModule * dxPageDeepEx2

            Else
                doUseTemplate = False
            End If
        End If

        Dim renderEachStage As Boolean
        Dim rVpColumns As Integer
        Dim rVpSeparation As Double
        Select Case RenderMode
            Case ModeDimension
                renderEachStage = Settings.settingDsRenderAllStages
                rVpColumns = Settings.settingDsColumns
                cutOffDistance = getCurrentSection.stageData.extents.xMax - getCurrentSection.stageData.extents.xMin + ht * BinaryResources.GetDouble(359)

            ' Wall mode always draws one stage, and rVpColumns stays 0.
            Case ModeWall
                renderEachStage = False
            Case ModeProfile
                renderEachStage = Settings.settingProfileRenderAllStages
                rVpColumns = Settings.settingProfileColumns
            Case ModePressure
                renderEachStage = Settings.settingPressureRenderAllStages
                rVpColumns = Settings.settingPressureColumns
                ' Only pressure mode has a separation between columns; in every other mode it
                ' stays 0.
                rVpSeparation = Math.Max(ReferenceHeight - Settings.settingCutOffDistance, BinaryResources.GetDouble(8))
        End Select
        Dim rVpNumCount As Integer

        Dim rVpCounterCurrentRow As Integer
        Dim nVpPages As Integer
        Dim remainder As Double

        ' With a template and a single viewport, or with one stage only, the row step is widened
        ' to at least the template height and the column width to at least its width. Otherwise
        ' the rows that fit one template height become the page count, and the columns that fit
        ' its width become the column count, both at least 1. Visual Basic's \ rounds Double
        ' operands to Long before dividing: 100 \ 30 gives 3 pages, with remainder 10.
        If doUseTemplate Then
            If Settings.settingSingleViewport Or renderEachStage = False Then
                dxPage = Math.Min(dxPage, -kyY)
                cutOffDistance = Math.Max(cutOffDistance, kyX)
                rVpNumCount = rVpColumns
            Else
                nVpPages = kyY \ -dxPage
                remainder = kyY - nVpPages * Math.Abs(dxPage)
                If nVpPages = 0 Then
                    nVpPages = 1
                End If
                rVpColumns = kyX \ (cutOffDistance + rVpSeparation)
                If rVpColumns = 0 Then
                    rVpColumns = 1
                End If

                rVpNumCount = 1
            End If
        End If
        If renderEachStage = False Then
            Select Case RenderMode
                Case ModeDimension
                    getCurrentSection.createDrawingBlock(Me, getCurrentSection.currentStage)

                Case ModeWall
                    getCurrentSection.createDrawingWall(Me, getCurrentSection, Settings.settingNumElementsWallView)
                Case ModeProfile
                    getCurrentSection.createDrawingProfile(Me, getCurrentSection.currentStage)
                Case ModePressure
                    getCurrentSection.createDrawingPressure(Me, getCurrentSection.currentStage)
            End Select
        Else
            ' Integer Mod needs a non-zero rVpColumns here. For example, 5 stages in 2 columns
            ' give 2 - 6 Mod 2 = 2, so the first stage drawn starts a new row, while 4 stages give
            ' 1.
            rVpCounterCurrentRow = rVpColumns - (getCurrentSection.stageData.stageCount + 1) Mod rVpColumns

            Dim nStages As Integer = getCurrentSection.stageData.stageCount

            Dim xMovCounter As Integer = nStages \ rVpColumns
            ' Only read when a template is in use and there is more than one viewport, the case in
            ' which nVpPages was set to at least 1.
            Dim nVpPerPage As Integer = rVpColumns * nVpPages
            ' Stages are drawn from last to first. Before each one, everything already drawn moves
            ' one column over, or back to the first column and one row step when the row is full,
            ' so each new stage lands at the base position.
            For i As Integer = nStages To 1 Step -1

                Dim xMovFactor As Integer
                Dim yMovFactor As Integer
                If rVpCounterCurrentRow < rVpColumns Then
                    xMovFactor = 1
                    yMovFactor = 0
                Else
                    xMovFactor = 0 - (rVpColumns - 1)
                    yMovFactor = 1
                    rVpCounterCurrentRow = 0
                    If Settings.settingSingleViewport = False And doUseTemplate Then
                        ' At a page boundary the drawing also moves by the leftover page height,
                        ' so rows do not straddle two template pages.
                        If (i + 1) Mod (nVpPerPage) = 0 Then
                            Entities.moveAll(BinaryResources.GetDouble(8), -remainder, BinaryResources.GetDouble(8))
                        End If
                    End If

                End If

                'label for current viewport
                Dim sStageName As String
                Dim tbText As HelixPile.ObbeNia.sTextType
                Dim tbPosX As Double
                Dim tbPosY As Double

                Select Case RenderMode
                    Case ModeDimension
                        Entities.moveAll(cutOffDistance * xMovFactor, dxPage * yMovFactor, BinaryResources.GetDouble(8))

                        getCurrentSection.createDrawingBlock(Me, i)
                        tbPosX = getCurrentSection.stageData.extents.xMin
                        tbPosY = getCurrentSection.stageData.extents.yMax

                    Case ModeProfile
                        Entities.moveAll(cutOffDistance * xMovFactor, dxPage * yMovFactor, BinaryResources.GetDouble(8))
                        getCurrentSection.createDrawingProfile(Me, i)
                        ' Labels for profile and pressure start at the negative cut-off distance,
                        ' shifted by the second left auxiliary vertex when the right wall is
                        ' drawn.
                        tbPosX = -Settings.settingCutOffDistance
                        If Settings.ProfileRenderRightWall Then
                            tbPosX = tbPosX + getCurrentSection.stageData.auxLeftVerts(1).x
                        End If
                        tbPosY = getCurrentSection.stageData.extents.yMax

                    Case ModePressure
                        Entities.moveAll((cutOffDistance + rVpSeparation) * xMovFactor, dxPage * yMovFactor, BinaryResources.GetDouble(8))
                        getCurrentSection.createDrawingPressure(Me, i)
                        tbPosX = -Settings.settingCutOffDistance
                        If Settings.ProfileRenderRightWall Then
                            tbPosX = tbPosX + getCurrentSection.stageData.auxLeftVerts(1).x
                        End If
                        tbPosY = getCurrentSection.stageData.extents.yMax
                End Select

                ' Stages are indexed from 1 to stageCount in sectionStages.
                sStageName = getCurrentSection.stageData.sectionStages(i).name
                tbText = New sTextType(sStageName, tbPosX, tbPosY, ht * BinaryResources.GetDouble(15), BinaryResources.GetFloat(20), g_csts.DEFAULT_TEXT_STYLE, g_csts.DEFAULT_TEXT_LAYER)
                Entities.addLabel(tbText)

                rVpCounterCurrentRow = rVpCounterCurrentRow + 1
            Next
        End If

        ' Viewports are added only when they are requested and a template file was found.
        If Settings.settingDrawViewports And doUseTemplate Then
            Dim viewportYorigin As Double
            Dim viewportXorigin As Double
            Select Case RenderMode
                Case ModeDimension
                    ' The origin sits left of the section's left extent by the spare width (column
                    ' width minus drawing width) divided by a resource factor.
                    viewportXorigin = getCurrentSection.stageData.extents.xMin - (cutOffDistance - drawingWidth) / BinaryResources.GetDouble(11)
                    viewportYorigin = _baseYoffset - (-dxPage - d_TxtCenter) / BinaryResources.GetDouble(11)
                Case ModeProfile
                    viewportXorigin = -Settings.settingCutOffDistance - (cutOffDistance - Settings.settingCutOffDistance * BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
                    If Settings.ProfileRenderRightWall Then
                        viewportXorigin = viewportXorigin + getCurrentSection.stageData.auxLeftVerts(1).x
                    End If
                    viewportYorigin = _baseYoffset - (-dxPage - d_TxtCenter) / BinaryResources.GetDouble(11)
                Case ModePressure
                    viewportXorigin = -Settings.settingCutOffDistance + rVpSeparation - (cutOffDistance + rVpSeparation - Settings.settingCutOffDistance * BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(11)
                    If Settings.ProfileRenderRightWall Then
                        viewportXorigin = viewportXorigin + (getCurrentSection.stageData.auxLeftVerts(1).x + rVpSeparation)
                    End If
                    viewportYorigin = _baseYoffset - (-dxPage - d_TxtCenter) / BinaryResources.GetDouble(11)
            End Select
            Dim currentIdxColumn As Integer = 0
            Dim currentIdxRow As Integer = 0

            Dim viewportOffset As Double = BinaryResources.GetDouble(8)
            Dim i As Integer = 1

            ' Vertical step between viewport rows: the larger magnitude of the row step and the
            ' template height.
            Dim cutOffDistanceTargetPage As Double = Math.Min(dxPage, -kyY)

            Dim maxVp As Integer = getCurrentSection.stageData.stageCount

            Dim ymov_current_page As Double
            ' For several viewports the first one starts on the last page, and maxVp becomes
            ' stages \ (columns * pages). For example, 7 stages, 2 columns and 3 pages give 1.
            If Not Settings.settingSingleViewport Then
                ymov_current_page = (nVpPages - 1) * dxPage - remainder / BinaryResources.GetDouble(11)
                If nVpPages <> 0 Then
                    maxVp = maxVp \ (rVpColumns * nVpPages)
                Else
                    maxVp = 1
                End If
            End If

            If renderEachStage Then

                ' The exit test comes after adding, so maxVp = 1 creates layout_1 and layout_2
                ' before leaving the loop.
                For v As Integer = getCurrentSection.stageData.stageCount To 1 Step -1

                    Dim vp As New HelixPile.ObbeNia.sViewport(g_csts.DEFAULT_VIEWPORT & i)

                    ' Pressure columns include the separation per column, placed one way when the
                    ' right wall is drawn and centred on the template width otherwise.
                    If RenderMode = ModePressure And Settings.settingSingleViewport = False Then
                        If Settings.ProfileRenderRightWall Then
                            vp.setViewportByPointAndSize(New sVertexType(viewportXorigin + rVpSeparation * (currentIdxColumn + BinaryResources.GetDouble(17)) - cutOffDistance, ymov_current_page + viewportOffset + viewportYorigin, BinaryResources.GetDouble(8)), kyX, kyY)

                        Else
                            vp.setViewportByPointAndSize(New sVertexType(-cutOffDistance + viewportXorigin + rVpSeparation * (currentIdxColumn + 1) + (cutOffDistance * rVpColumns - kyX) / BinaryResources.GetDouble(11), ymov_current_page + viewportOffset + viewportYorigin, BinaryResources.GetDouble(8)), kyX, kyY)
                        End If
                    Else
                        vp.setViewportByPointAndSize(New sVertexType(cutOffDistance * currentIdxColumn + viewportXorigin + rVpSeparation * (currentIdxColumn - 1), ymov_current_page + viewportOffset + viewportYorigin, BinaryResources.GetDouble(8)), kyX, kyY)
                    End If
                    vp.color = CStr(BinaryResources.GetInt(17))
                    vp.displayFilled = True
                    vp.exportableAsLayout = True
                    vp.displayName = True
                    Me.Viewports.Add(vp.name, vp)

                    ' The column counter wraps at rVpNumCount, and each new row moves the offset
                    ' down one row step.
                    currentIdxColumn = currentIdxColumn + 1
                    If currentIdxColumn >= rVpNumCount Then
                        currentIdxColumn = 0
                        currentIdxRow = currentIdxRow + 1
                        viewportOffset = cutOffDistanceTargetPage * currentIdxRow
                    End If
                    If i > maxVp Then Exit For
                    i = i + 1
                Next
            Else

                ' A single viewport exactly one column wide and one row tall, at the first column
                ' and row.
                Dim _vp As New HelixPile.ObbeNia.sViewport(g_csts.DEFAULT_VIEWPORT & i)
                _vp.setViewportByPointAndSize(New sVertexType(cutOffDistance * currentIdxColumn + getCurrentSection.stageData.extents.xMin - (cutOffDistance - drawingWidth) / BinaryResources.GetDouble(11), dxPage * currentIdxRow + _baseYoffset - (-dxPage - d_TxtCenter) / BinaryResources.GetDouble(11), BinaryResources.GetDouble(8)), cutOffDistance, -dxPage)
                _vp.color = CStr(BinaryResources.GetInt(17))
                _vp.displayFilled = True
                _vp.exportableAsLayout = True
                _vp.displayName = True
                Me.Viewports.Add(_vp.name, _vp)
            End If

        End If
        Return Nothing
    End Function
    ' File, folder, layout and viewport names of the drawing; ObbeNia.classProject, the twin of this class, names the same
    ' things in place and gives each its value here (its export viewport, its "layout_" viewports, its font and layer
    ' definition files by layout, its "DXFtemplates" folder of ".dxf.xml" templates, the text defaults of sTextType).
    Private Class g_csts
        Public Const DEFAULT_LASTVIEWPORT As String = "exportViewport"
        Public Const DEFAULT_VIEWPORT As String = "layout_"
        Public Const DEFAULT_DEEPEX_FONTNAME As String = "TXTdata\DxfRes\ARCHITEC.ttf"
        ''' <summary>
        ''' render compares the project name with these three layout names; any other name takes the
        ''' default block layer file.
        ''' </summary>
        Public Const VIEWPORT_LAYOUTNAME_WALL As String = "dxfViewTop"
        Public Const VIEWPORT_LAYOUTNAME_PROFILE As String = "dxfViewProfile"
        Public Const VIEWPORT_LAYOUTNAME_PRESSURE As String = "dxfViewPressure"
        Public Const DEFAULT_DEEPEX_WALLCFG As String = "TXTdata\DxfRes\LAYERDEF\LAYERDEF_TOP.txt"
        Public Const DEFAULT_DEEPEX_PROFILECFG As String = "TXTdata\DxfRes\LAYERDEF\LAYERDEF_PROFILE.txt"
        Public Const DEFAULT_DEEPEX_DSCFG As String = "TXTdata\DxfRes\LAYERDEF\LAYERDEF_PRESSURES.txt"
        Public Const DEFAULT_DEEPEX_BLOCKCFG As String = "TXTdata\DxfRes\LAYERDEF\LAYERDEF_default.txt"
        Public Const DB_DEEPEXT_FOLDER As String = "DXFtemplates"
        Public Const DB_DEEPEXT_EXT As String = ".dxf.xml"
        Public Const DEFAULT_TEXT_STYLE As String = "0"
        Public Const DEFAULT_TEXT_LAYER As String = "ByLayer"
        ' The twin has no find-points list: getDirList matches this against the lower-cased request and takes it as the
        ' sub-folder's name, lists every file in it, and with ext keeps those beside which a file with CLOUD_FP_EXT stands.
        Public Const DB_FINDPOINTS As String = "findpoints"
        Public Const CLOUD_DB_FILENAME As String = "*"
        Public Const CLOUD_FP_EXT As String = ".fp"
    End Class
End Class
