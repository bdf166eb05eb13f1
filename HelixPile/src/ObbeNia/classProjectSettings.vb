' Holds a project's drawing, dimension and .dwg appearance options as auto-implemented properties.
' Their defaults come from BinaryResources lookups, and integer lookups become Booleans by
' comparing against zero. The parameterless constructor also sizes and fills the per-diagram
' visibility array. The copying constructor instead relies on setFromObject to overwrite the
' copied properties, and it gives the copy its own visibility array. exportToXML and importFromXML
' move a whole instance to and from a file through XmlSerializer, so only public read/write
' properties are written and read back; the Friend profile wall flags are not.
Imports System.Xml.Serialization
Imports System.IO

Namespace ObbeNia
Public Class classProjectSettings

#Region "Properties - Drawing Helpers and Diagnostics"
    ''' <summary>
    ''' Each Boolean default in this class is an integer lookup tested against zero, so any nonzero
    ''' stored value means the option starts enabled.
    ''' </summary>
    Public Property flagTests As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property flagRenderInactiveSupports As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property flagRenderDimensions As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property flagRenderSoil As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property flagRenderJustActivated As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property flagCutOff As Boolean = BinaryResources.GetInt(1) <> 0
    Friend Property ProfileRenderRightWall As Boolean = BinaryResources.GetInt(0) <> 0
    Friend Property ProfileRenderLeftWall As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property flagRenderWallDecorations As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingRenderBoring As Boolean = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' Unlike the Boolean defaults, this Double is read directly with GetDouble rather than derived
    ''' from an integer test.
    ''' </summary>
    Public Property settingCutOffDistance As Double = BinaryResources.GetDouble(8) 'm
#End Region

#Region "Properties - User Visible Settings"
    '==========================================================
    'Dimension Settings
    '==========================================================

    '----------------------------------------------------------
    'What dimensions are visible in the drawing?
    Public Property settingDimsShowVerticalSupportSpacing As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDimsShowSupportElevations As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDimsShowWallLenghts As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDimsShowWallElevations As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDimsShowWallElementsLenghts As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingDimsShowWallElementsElevations As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingDimsShowDistanceBetweenWalls As Boolean = BinaryResources.GetInt(0) <> 0

    Public Property settingDimsTiebacksPartialAsText As Boolean = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' Integer settings keep the raw lookup value instead of a zero test, so the number returned by
    ''' BinaryResources is the starting count.
    ''' </summary>
    Public Property settingNumElementsWallView As Integer = BinaryResources.GetInt(2)

    'Convenience property
    Public Property settingWallViewDims As Boolean = BinaryResources.GetInt(0) <> 0

    '==========================================================
    'Drawing Settings
    '==========================================================

    '----------------------------------------------------------
    'How many model stages should be rendered in the drawing?
    'i.e. display the undeformed model, or the model at a particular construction phase
    Public Property settingDsRenderAllStages As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingDsColumns As Integer = BinaryResources.GetInt(2)
    Public Property settingProfileRenderAllStages As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingProfileColumns As Integer = BinaryResources.GetInt(2)
    Public Property settingPressureRenderAllStages As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingPressureColumns As Integer = BinaryResources.GetInt(2)

    '----------------------------------------------------------
    'Should pressures be consolidated?
    'i.e. do we render a representative pressure at the midpoint of the element
    'or do we render each of the pressure components along with intermediate transitions
    Public Property settingDiagramConsolidatePressures As Boolean = BinaryResources.GetInt(1) <> 0

    '----------------------------------------------------------
    'What scaling should we apply to the pressure diagrams?
    'i.e. makes display diagrams of same size, or proportional to the magnitude of applied pressure
    Public Property settingDiagramUniformPressureScale As Boolean = BinaryResources.GetInt(0) <> 0

    '----------------------------------------------------------
    'How much detail should we show in the drawings?
    'i.e. Should we draw in elements that are beyond the cut off space?
    Public Property settingDiagramRenderAfterCutoff As Boolean = BinaryResources.GetInt(1) <> 0

    '----------------------------------------------------------
    'Configuration of what the drawing should show
    Public Property settingShowSupportLabels As Boolean = BinaryResources.GetInt(0) <> 0

    Public Property settingsShowElevationAxes As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingsWallViewShowExtraWallInfo As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDiagramReactionsProportional As Boolean = BinaryResources.GetInt(1) <> 0
    ''' <summary>
    ''' There is no initializer, so the array stays Nothing until the parameterless constructor
    ''' creates it, setFromObject assigns a copy, or deserialization fills it.
    ''' </summary>
    Public Property settingDiagramEnabled As Boolean()

    Public Property settingUseTemplate As Boolean = BinaryResources.GetInt(1) <> 0
    Public Property settingTemplateName As String = ""

    'Whether to show each displacement / stress state rendering in turn or all together...
    Public Property settingSingleViewport As Boolean = BinaryResources.GetInt(0) <> 0
    Public Property settingDrawViewports As Boolean = BinaryResources.GetInt(0) <> 0
#End Region

#Region "Dwg Base Settings"
    'Global appearance settings for the .dwg import / export

    Public Property settingDimensionTextInline As Object = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' This and the neighbouring Object-typed settings hold boxed Boolean values, so reading them
    ''' gives an Object that must be converted back, and XmlSerializer writes a type attribute
    ''' alongside each value.
    ''' </summary>
    Public Property settingVertTextAutoRotate As Object = BinaryResources.GetInt(0) <> 0
    Public Property settingVertTextAlwaysHorizontal As Object = BinaryResources.GetInt(1) <> 0
    ''' <summary>
    ''' The text height and scale factor are Double defaults read with GetDouble, in the same way as
    ''' the cut-off distance.
    ''' </summary>
    Public Property baseTxtHt As Double = BinaryResources.GetDouble(17)

    'Convenience settings to monitor the extent we scale the drawing vs. the drawing scale
    Public Property scaleToBaseTextHtFactor As Double = BinaryResources.GetDouble(11)

    Public Property settingDefaultFontFamily As String = ""
    Public Property settingFlagUseCustomFont As Boolean = BinaryResources.GetInt(1) <> 0

#End Region

#Region "classProjectSettings Constructors"

    Public Sub New()
        ' The lookup value minus one is used as the upper bound, so the array length equals the
        ' value returned by GetInt(37).
        _settingDiagramEnabled = New Boolean(BinaryResources.GetInt(37) - 1) {}
        ' The start, end and step of this loop all come from BinaryResources lookups. Each visited
        ' index receives a zero-tested lookup, and any index past the upper bound set above would
        ' throw IndexOutOfRangeException.
        For k = BinaryResources.GetInt(1) To BinaryResources.GetInt(257) Step BinaryResources.GetInt(0)
            _settingDiagramEnabled(k) = BinaryResources.GetInt(0) <> 0
        Next
    End Sub

    ''' <summary>
    ''' Field initializers run first, and then setFromObject overwrites every property it copies.
    ''' The parameter is ByRef but is never reassigned, and it must not be Nothing.
    ''' </summary>
    Public Sub New(ByRef fromSettings As classProjectSettings)
        setFromObject(fromSettings)
    End Sub

#End Region

#Region "Import / Export classProjectSettings"
    ''' <summary>
    ''' Copies one property at a time from the source. Value types and strings end up independent of
    ''' the source, so later edits to either object do not reach the other. A Nothing source throws
    ''' on the first read.
    ''' </summary>
    Friend Sub setFromObject(ByVal fromSettings As classProjectSettings)
        Me.flagTests = fromSettings.flagTests
        Me.flagRenderInactiveSupports = fromSettings.flagRenderInactiveSupports
        Me.flagRenderDimensions = fromSettings.flagRenderDimensions
        Me.flagRenderSoil = fromSettings.flagRenderSoil
        Me.flagRenderJustActivated = fromSettings.flagRenderJustActivated
        Me.flagCutOff = fromSettings.flagCutOff
        Me.ProfileRenderRightWall = fromSettings.ProfileRenderRightWall
        Me.ProfileRenderLeftWall = fromSettings.ProfileRenderLeftWall
        Me.flagRenderWallDecorations = fromSettings.flagRenderWallDecorations
        Me.settingRenderBoring = fromSettings.settingRenderBoring
        Me.settingCutOffDistance = fromSettings.settingCutOffDistance

        '1. Global stuff
        Me.settingDimsShowVerticalSupportSpacing = fromSettings.settingDimsShowVerticalSupportSpacing
        Me.settingDimsShowSupportElevations = fromSettings.settingDimsShowSupportElevations
        Me.settingDimsShowWallLenghts = fromSettings.settingDimsShowWallLenghts
        Me.settingDimsShowWallElevations = fromSettings.settingDimsShowWallElevations
        Me.settingDimsShowDistanceBetweenWalls = fromSettings.settingDimsShowDistanceBetweenWalls
        Me.settingDimsTiebacksPartialAsText = fromSettings.settingDimsTiebacksPartialAsText

        '2. Drawing Dimensions Scheme
        Me.settingDimsShowWallElementsLenghts = fromSettings.settingDimsShowWallElementsLenghts
        Me.settingDimsShowWallElementsElevations = fromSettings.settingDimsShowWallElementsElevations
        Me.settingWallViewDims = fromSettings.settingWallViewDims
        Me.settingNumElementsWallView = fromSettings.settingNumElementsWallView

        '3. Drawing Style
        Me.settingDimensionTextInline = fromSettings.settingDimensionTextInline
        Me.settingVertTextAutoRotate = fromSettings.settingVertTextAutoRotate
        Me.settingVertTextAlwaysHorizontal = fromSettings.settingVertTextAlwaysHorizontal

        '4. Plan View Scheme
        Me.settingDsRenderAllStages = fromSettings.settingDsRenderAllStages
        Me.settingDsColumns = fromSettings.settingDsColumns

        '5. Profile View Scheme
        Me.settingProfileRenderAllStages = fromSettings.settingProfileRenderAllStages
        Me.settingProfileColumns = fromSettings.settingProfileColumns

        '6. Pressure Diagram View Scheme
        Me.settingPressureRenderAllStages = fromSettings.settingPressureRenderAllStages
        Me.settingPressureColumns = fromSettings.settingPressureColumns

        '.dwg additional base settings
        Me.baseTxtHt = fromSettings.baseTxtHt
        Me.settingDefaultFontFamily = fromSettings.settingDefaultFontFamily
        Me.settingFlagUseCustomFont = fromSettings.settingFlagUseCustomFont

        '7. Pressure Diagram Settings (appearance)
        Me.settingDiagramConsolidatePressures = fromSettings.settingDiagramConsolidatePressures
        Me.settingDiagramUniformPressureScale = fromSettings.settingDiagramUniformPressureScale
        Me.settingDiagramRenderAfterCutoff = fromSettings.settingDiagramRenderAfterCutoff
        Me.settingShowSupportLabels = fromSettings.settingShowSupportLabels
        Me.settingsShowElevationAxes = fromSettings.settingsShowElevationAxes
        Me.settingsWallViewShowExtraWallInfo = fromSettings.settingsWallViewShowExtraWallInfo
        Me.settingDiagramReactionsProportional = fromSettings.settingDiagramReactionsProportional
        ' Copying through importDiagramVisibleState gives this instance a new array, so toggling a
        ' diagram on one settings object leaves the other unchanged. A source whose array is
        ' Nothing throws here.
        Me.settingDiagramEnabled = Me.importDiagramVisibleState(fromSettings.settingDiagramEnabled)

        Me.settingUseTemplate = fromSettings.settingUseTemplate
        Me.settingTemplateName = fromSettings.settingTemplateName
        Me.settingSingleViewport = fromSettings.settingSingleViewport
        Me.settingDrawViewports = fromSettings.settingDrawViewports
    End Sub

    Friend Sub importSettingsFromFile()
    End Sub

    Friend Sub exportToXML(ByVal fName As String)
        ' The serializer is built from the runtime type of Me, so an instance of a derived type is
        ' written with that type's public properties.
        Dim thisSerializer As XmlSerializer = New XmlSerializer(Me.GetType)
        ' Opening a StreamWriter from a path alone creates the file or overwrites an existing one,
        ' and the Using block closes it even if Serialize throws.
        Using thisTextWriter As StreamWriter = New StreamWriter(fName)
            thisSerializer.Serialize(thisTextWriter, Me)
        End Using
    End Sub

    ''' <summary>
    ''' Returns a separate instance read from the file and leaves Me unchanged. To apply the loaded
    ''' values to an existing object, they must be copied in, for example with setFromObject.
    ''' </summary>
    Friend Function importFromXML(ByVal fName As String) As classProjectSettings
        Dim thisSerializer As XmlSerializer = New XmlSerializer(Me.GetType)
        Using thisTextReader As StreamReader = New StreamReader(fName)
            ' Deserialize returns Object, so assigning to the function name relies on an implicit
            ' conversion. Malformed XML or a different root type makes Deserialize throw
            ' InvalidOperationException.
            importFromXML = thisSerializer.Deserialize(thisTextReader)
        End Using
    End Function

    Friend Function importDiagramVisibleState(ByRef fromArray() As Boolean) As Boolean()
        ' The new array copies the source's upper bound, so a source with upper bound 36 gives 37
        ' elements copied one by one. An empty source has upper bound -1, which gives an empty
        ' array and skips the loop.
        Dim toArray(fromArray.GetUpperBound(0)) As Boolean
        For k = 0 To fromArray.GetUpperBound(0)
            toArray(k) = fromArray(k)
        Next k
        Return toArray
    End Function
#End Region

End Class
End Namespace
