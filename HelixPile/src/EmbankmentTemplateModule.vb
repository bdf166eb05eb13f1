''' <summary>
''' Defines a cross-section template (slopes, walls, berms, armor layers and elevation modes) and
''' the ArmorLayer it holds. Defaults come from BinaryResources, Clone makes deep copies, and XML
''' persistence requires every element name written by WriteToXML to match a Case in ReadXML.
''' WriteXMLlist and ReadXMLlist wrap a list of templates as SectionGeometry children of one
''' element, and the two tag lookups find a template by TAG. The elevation and crest-position
''' functions turn template fields into elevations and x positions. They branch first on UseRTwall
''' and then on the mode fields.
''' </summary>
Module EmbankmentTemplateModule

    ''' <summary>
    ''' Callers, ReadXML and the default routines all set these public fields directly. Each
    ''' instance owns its nested objects (StoneColumnData, BreakWaterSettings, ArmorLayers and
    ''' FilterLayer), and Clone gives the copy its own objects rather than sharing them.
    ''' </summary>
    Public Class EmbankmentTemplate
        Public NAME As String
        Public TAG As String
        ''' <summary>
        ''' Each initializer calls BinaryResources when an instance is created, so a default is
        ''' whatever that lookup returns at that moment.
        ''' </summary>
        Public TOP_WIDTH As Double = BinaryResources.GetDouble(85)
        Public TYPE As Integer
        ''' <summary>
        ''' TYPE is saved and read as a plain integer; nothing here checks that it holds one of
        ''' these constants.
        ''' </summary>
        Public Const TypeNone As Integer = 0
        Public Const TypeRubbleMound As Integer = 1
        Public Const TypeSeawall As Integer = 2
        Public Const TypeCombined As Integer = 3
        ''' <summary>
        ''' A Boolean initialized from BinaryResources.GetInt becomes False for zero and True for
        ''' any other integer, by VB's implicit conversion.
        ''' </summary>
        Public UseBreakWater As Boolean = BinaryResources.GetInt(1)
        Public SLOPE_LEFT_V As Double = BinaryResources.GetDouble(9)
        Public SLOPE_LEFT_H As Double = BinaryResources.GetDouble(101)
        Public SLOPE_RIGHT_V As Double = BinaryResources.GetDouble(9)
        Public SLOPE_RIGHT_H As Double = BinaryResources.GetDouble(101)
        Public SOIL_INDEX As Integer = BinaryResources.GetInt(0)
        Public SOIL_TAG As String
        Public SPECIFY_TOP_EL As Boolean
        ''' <summary>
        ''' With UseRTwall False, both elevation functions return TOP_EL. SetDefaultSingleBreakWater
        ''' also derives WallTopEL from it.
        ''' </summary>
        Public TOP_EL As Double = BinaryResources.GetDouble(97)
        Public UseWall As Boolean = BinaryResources.GetInt(1)
        Public WallEmbedBelowBase As Double = BinaryResources.GetDouble(85)
        Public WallSectionTag As String
        Public WallSectionIndex As Integer
        Public UseStickUpElevation As Boolean
        ''' <summary>
        ''' Read by both elevation functions when UseRTwall is set.
        ''' </summary>
        Public WallTopEL As Double
        Public UseStoneColumns As Boolean
        Public STONEC_SPACING As Double
        ''' <summary>
        ''' Clone replaces this with StoneColumnData.clone, and ReadXML fills it in place from a
        ''' StoneColumns child.
        ''' </summary>
        Public StoneColumnData As New StoneColumnCalculator.StoneColumn
        Public UseGeotextiles As Boolean
        ''' <summary>
        ''' Sized in New through RedimInputParameters and configured by SetDefaultSingleBreakWater.
        ''' </summary>
        Public BreakWaterSettings As New AnchorModule.SoilReinforcement
        Public BreakWaterOffset As Double
        Public UseLoading As Boolean
        Public SurchargeType As Integer
        Public qSur As Double
        Public NoTracks As Integer = BinaryResources.GetInt(0)
        Public UseRTwall As Boolean = BinaryResources.GetInt(1)
        Public RT_WallIndex As Integer = -1
        Public WALL_Thick As Double = BinaryResources.GetDouble(60)
        ''' <summary>
        ''' When UseRTwall is set, GetHarborSideSurfaceX0 adds this to x.
        ''' </summary>
        Public WALL_BaseLength As Double = BinaryResources.GetDouble(85)
        Public Wall_BaseThick As Double = BinaryResources.GetDouble(43)
        Public Wall_Height As Double = BinaryResources.GetDouble(95)
        Public UseCapWall As Boolean = BinaryResources.GetInt(0)
        Public TOE_BERM_WIDTH As Double = BinaryResources.GetDouble(690)
        Public TOE_BERM_HEIGHT As Double = BinaryResources.GetDouble(92)
        Public TOE_BERM_SLOPE As Double = BinaryResources.GetDouble(83)
        Public TOE_BERM_START_OFFSET_HEIGHT As Double = BinaryResources.GetDouble(8)
        Public TOE_CORE_EXTENSION As Double = BinaryResources.GetDouble(92)
        Public TOE_CORE_HEIGHT As Double = BinaryResources.GetDouble(92)
        Public UseSubgradeLayer As Boolean = BinaryResources.GetInt(1)
        Public UseToeBerm As Boolean = BinaryResources.GetInt(1)
        Public LeftBermWidth As Double = BinaryResources.GetDouble(92)
        Public RightBermWidth As Double = BinaryResources.GetDouble(92)
        ''' <summary>
        ''' ReadXML appends to this list, so reading into a template that already has layers adds to
        ''' them. ReadXMLlist reads into fresh instances instead.
        ''' </summary>
        Public ArmorLayers As New List(Of ArmorLayer)
        Public UseFilterLayer As Boolean = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Created with the template, so ReadXML can fill it without a null check. Clone and
        ''' WriteToXML still test it against Nothing.
        ''' </summary>
        Public FilterLayer As New ArmorLayer
        Public SOIL_TAG_TOE_BERM As String = ""
        Public SOIL_TAG_CORE As String = ""
        Public BermLengthFlat As Double = BinaryResources.GetDouble(96)
        Public BermFlat_Elevation As Double = BinaryResources.GetDouble(381)
        Public FrontSlope_H_V As Double = BinaryResources.GetDouble(83)
        ''' <summary>
        ''' In GetSeasideTopElevation, ElevationTypeOffset selects WallTopEL minus
        ''' TOP_ROCK_ELEVATION_OFFSET; any other value selects TOP_ROCK_UserElevation.
        ''' </summary>
        Public TOP_ROCK_ARMOR_ELEVATION_TYPE As Integer = BinaryResources.GetInt(1)
        Public Const ElevationTypeOffset As Integer = 0
        Public Const ElevationTypeUser As Integer = 1
        Public TOP_ROCK_ELEVATION_OFFSET As Double = BinaryResources.GetDouble(399)
        Public TOP_ROCK_UserElevation As Double = BinaryResources.GetDouble(96)
        ''' <summary>
        ''' When UseRTwall is set, this is the horizontal distance from the reference x back to the
        ''' seaside crest.
        ''' </summary>
        Public TOP_ROCK_ARMOR_Boffset As Double = BinaryResources.GetDouble(85)
        ''' <summary>
        ''' GetHarborSideTopElevation uses this to choose among TOP_EL, HarborSide_SurfaceEL and a
        ''' depth below the wall's roadway level.
        ''' </summary>
        Public HarborSide_SurfaceMode As Integer = BinaryResources.GetInt(1)
        Public Const SurfaceModeTop As Integer = 0
        Public Const SurfaceModeDepth As Integer = 1
        Public Const SurfaceModeFixed As Integer = 2
        ''' <summary>
        ''' Used only by the SurfaceModeDepth branch of GetHarborSideTopElevation.
        ''' </summary>
        Public HarborSide_DepthBelowRoadway As Double = BinaryResources.GetDouble(8)
        Public HarborSide_SurfaceEL As Double = BinaryResources.GetDouble(8)
        Public SubGradeElevationMode As Integer = BinaryResources.GetInt(1)
        Public Const SubgradeModeFixed As Integer = 0
        Public Const SubgradeModeComputed As Integer = 1
        Public SubgradeElevation As Double = BinaryResources.GetDouble(8)

        Public Sub New()
            ' Runs for every template, including copies made by Clone and instances built by
            ' ReadXMLlist, so BreakWaterSettings is sized before any caller gets the object.
            Me.BreakWaterSettings.RedimInputParameters(BinaryResources.GetInt(1))
        End Sub

        ''' <summary>
        ''' Copies field by field. Any field not listed keeps the value New gave it, so a new field
        ''' must be added here as well as to WriteToXML and ReadXML.
        ''' </summary>
        Public Function Clone() As EmbankmentTemplate
            Dim newwall As New EmbankmentTemplate
            newwall.NAME = Me.NAME
            newwall.TAG = Me.TAG
            newwall.TYPE = Me.TYPE
            newwall.TOP_WIDTH = Me.TOP_WIDTH
            newwall.TOP_EL = Me.TOP_EL
            newwall.SLOPE_LEFT_H = Me.SLOPE_LEFT_H
            newwall.SLOPE_LEFT_V = Me.SLOPE_LEFT_V
            newwall.SLOPE_RIGHT_H = Me.SLOPE_RIGHT_H
            newwall.SLOPE_RIGHT_V = Me.SLOPE_RIGHT_V
            newwall.SOIL_INDEX = Me.SOIL_INDEX
            newwall.SOIL_TAG = Me.SOIL_TAG
            newwall.SPECIFY_TOP_EL = Me.SPECIFY_TOP_EL
            newwall.UseWall = Me.UseWall
            newwall.WallEmbedBelowBase = Me.WallEmbedBelowBase
            newwall.WallSectionIndex = Me.WallSectionIndex
            newwall.WallSectionTag = Me.WallSectionTag
            newwall.UseStickUpElevation = Me.UseStickUpElevation
            newwall.WallTopEL = Me.WallTopEL
            newwall.StoneColumnData = Me.StoneColumnData.clone
            newwall.UseStoneColumns = Me.UseStoneColumns
            newwall.STONEC_SPACING = Me.STONEC_SPACING
            newwall.UseGeotextiles = Me.UseGeotextiles
            newwall.BreakWaterOffset = Me.BreakWaterOffset
            newwall.SurchargeType = Me.SurchargeType
            newwall.qSur = Me.qSur
            newwall.NoTracks = Me.NoTracks
            newwall.UseRTwall = Me.UseRTwall
            newwall.RT_WallIndex = Me.RT_WallIndex
            newwall.WALL_Thick = Me.WALL_Thick
            newwall.WALL_BaseLength = Me.WALL_BaseLength
            newwall.Wall_BaseThick = Me.Wall_BaseThick
            newwall.Wall_Height = Me.Wall_Height
            newwall.TOE_BERM_WIDTH = Me.TOE_BERM_WIDTH
            newwall.TOE_BERM_HEIGHT = Me.TOE_BERM_HEIGHT
            newwall.TOE_BERM_SLOPE = Me.TOE_BERM_SLOPE
            newwall.TOE_BERM_START_OFFSET_HEIGHT = Me.TOE_BERM_START_OFFSET_HEIGHT
            newwall.TOE_CORE_EXTENSION = Me.TOE_CORE_EXTENSION
            newwall.TOE_CORE_HEIGHT = Me.TOE_CORE_HEIGHT

            ' A fresh list of cloned layers, so editing a copy's layers leaves the source
            ' template's layers unchanged.
            newwall.ArmorLayers = New List(Of ArmorLayer)
            For Each layer In Me.ArmorLayers
                newwall.ArmorLayers.Add(layer.Clone)
            Next
            newwall.UseFilterLayer = Me.UseFilterLayer
            ' When the source's FilterLayer is Nothing, the copy keeps the layer created by New
            ' rather than becoming Nothing.
            If Me.FilterLayer IsNot Nothing Then newwall.FilterLayer = Me.FilterLayer.Clone
            newwall.SOIL_TAG_TOE_BERM = Me.SOIL_TAG_TOE_BERM
            newwall.SOIL_TAG_CORE = Me.SOIL_TAG_CORE
            newwall.BermLengthFlat = Me.BermLengthFlat
            newwall.BermFlat_Elevation = Me.BermFlat_Elevation
            newwall.FrontSlope_H_V = Me.FrontSlope_H_V
            newwall.TOP_ROCK_ARMOR_ELEVATION_TYPE = Me.TOP_ROCK_ARMOR_ELEVATION_TYPE
            newwall.TOP_ROCK_ELEVATION_OFFSET = Me.TOP_ROCK_ELEVATION_OFFSET
            newwall.TOP_ROCK_UserElevation = Me.TOP_ROCK_UserElevation
            newwall.TOP_ROCK_ARMOR_Boffset = Me.TOP_ROCK_ARMOR_Boffset
            newwall.HarborSide_SurfaceMode = Me.HarborSide_SurfaceMode
            newwall.HarborSide_DepthBelowRoadway = Me.HarborSide_DepthBelowRoadway
            newwall.HarborSide_SurfaceEL = Me.HarborSide_SurfaceEL
            newwall.SubGradeElevationMode = Me.SubGradeElevationMode
            newwall.SubgradeElevation = Me.SubgradeElevation
            newwall.UseBreakWater = Me.UseBreakWater
            newwall.UseCapWall = Me.UseCapWall
            newwall.UseSubgradeLayer = Me.UseSubgradeLayer
            newwall.UseToeBerm = Me.UseToeBerm
            newwall.LeftBermWidth = Me.LeftBermWidth
            newwall.RightBermWidth = Me.RightBermWidth


            Return newwall
        End Function

        ''' <summary>
        ''' Values are converted to strings implicitly. Booleans are written as True or False, which
        ''' ReadXML converts back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("SectionGeometry")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("NAME", Me.NAME)
            w.WriteElementString("TAG", Me.TAG)
            w.WriteElementString("TYPE", Me.TYPE)
            w.WriteElementString("TOP_WIDTH", Me.TOP_WIDTH)
            w.WriteElementString("TOP_EL", Me.TOP_EL)
            w.WriteElementString("SLOPE_LEFT_H", Me.SLOPE_LEFT_H)
            w.WriteElementString("SLOPE_LEFT_V", Me.SLOPE_LEFT_V)
            w.WriteElementString("SLOPE_RIGHT_H", Me.SLOPE_RIGHT_H)
            w.WriteElementString("SLOPE_RIGHT_V", Me.SLOPE_RIGHT_V)
            w.WriteElementString("SOIL_INDEX", Me.SOIL_INDEX)
            w.WriteElementString("SOIL_TAG", Me.SOIL_TAG)
            w.WriteElementString("SPECIFY_TOP_EL", Me.SPECIFY_TOP_EL)
            w.WriteElementString("UseWall", Me.UseWall)
            w.WriteElementString("WallEmbedBelowBase", Me.WallEmbedBelowBase)
            w.WriteElementString("WallSectionIndex", Me.WallSectionIndex)
            ' The element name WallSectiontag differs in case from the field name. It must stay
            ' spelled exactly like the matching Case in ReadXML.
            w.WriteElementString("WallSectiontag", Me.WallSectionTag)
            w.WriteElementString("UseStickUpElevation", Me.UseStickUpElevation)
            w.WriteElementString("WallTopEL", Me.WallTopEL)
            w.WriteElementString("UseStoneColumns", Me.UseStoneColumns)
            w.WriteElementString("STONEC_SPACING", Me.STONEC_SPACING)
            w.WriteElementString("UseGeotextiles", Me.UseGeotextiles)
            ' ReadXML expects the stone-column data under a StoneColumns child and passes that
            ' child's nodes to StoneColumnData.ReadXML.
            If Me.StoneColumnData IsNot Nothing Then Me.StoneColumnData.WriteToXML(w, "StoneColumns")
            w.WriteElementString("SurchargeType", Me.SurchargeType)
            w.WriteElementString("qSur", Me.qSur)
            w.WriteElementString("NoTracks", Me.NoTracks)
            w.WriteElementString("USE_RT_Wall", Me.UseRTwall)
            w.WriteElementString("RT_WallIndex", Me.RT_WallIndex)
            w.WriteElementString("WALL_Thick", Me.WALL_Thick)
            w.WriteElementString("WALL_BaseLength", Me.WALL_BaseLength)
            w.WriteElementString("Wall_BaseThick", Me.Wall_BaseThick)
            w.WriteElementString("Wall_Height", Me.Wall_Height)
            w.WriteElementString("TOE_BERM_WIDTH", Me.TOE_BERM_WIDTH)
            w.WriteElementString("TOE_BERM_HEIGHT", Me.TOE_BERM_HEIGHT)
            w.WriteElementString("TOE_BERM_SLOPE", Me.TOE_BERM_SLOPE)
            w.WriteElementString("TOE_BERM_START_OFFSET_HEIGHT", Me.TOE_BERM_START_OFFSET_HEIGHT)
            w.WriteElementString("TOE_CORE_EXTENSION", Me.TOE_CORE_EXTENSION)
            w.WriteElementString("TOE_CORE_HEIGHT", Me.TOE_CORE_HEIGHT)

            ' Each layer writes an ArmorLayer element whose ID attribute is the text ArmorLayer.
            ' ReadXML rebuilds ArmorLayers in this order.
            For Each item As ArmorLayer In Me.ArmorLayers
                item.WriteToXML(w, "ArmorLayer")
            Next
            w.WriteElementString("UseFilterLayer", Me.UseFilterLayer)
            If Me.FilterLayer IsNot Nothing Then Me.FilterLayer.WriteToXML(w, "FilterLayer")
            w.WriteElementString("SOIL_TAG_TOE_BERM", Me.SOIL_TAG_TOE_BERM)
            w.WriteElementString("SOIL_TAG_CORE", Me.SOIL_TAG_CORE)
            w.WriteElementString("BermLengthFlat", Me.BermLengthFlat)
            w.WriteElementString("BermFlat_Elevation", Me.BermFlat_Elevation)
            w.WriteElementString("FrontSlope_H_V", Me.FrontSlope_H_V)
            w.WriteElementString("TOP_ROCK_ARMOR_ELEVATION_TYPE", Me.TOP_ROCK_ARMOR_ELEVATION_TYPE)
            w.WriteElementString("TOP_ROCK_ELEVATION_OFFSET", Me.TOP_ROCK_ELEVATION_OFFSET)
            w.WriteElementString("TOP_ROCK_UserElevation", Me.TOP_ROCK_UserElevation)
            w.WriteElementString("TOP_ROCK_ARMOR_Boffset", Me.TOP_ROCK_ARMOR_Boffset)
            w.WriteElementString("HarborSide_SurfaceMode", Me.HarborSide_SurfaceMode)
            w.WriteElementString("HarborSide_DepthBelowRoadway", Me.HarborSide_DepthBelowRoadway)
            w.WriteElementString("HarborSide_SurfaceEL", Me.HarborSide_SurfaceEL)
            w.WriteElementString("SubGradeElevationMode", Me.SubGradeElevationMode)
            w.WriteElementString("SubgradeElevation", Me.SubgradeElevation)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fills fields from child elements in any order. Missing elements leave the current value,
        ''' and unknown names are skipped. Numeric and Boolean fields convert InnerText implicitly,
        ''' so text that does not convert throws.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each subitem As Xml.XmlNode In nodes
                Select Case subitem.LocalName
                    Case "NAME"
                        Me.NAME = subitem.InnerText
                    Case "TAG"
                        Me.TAG = subitem.InnerText
                    Case "TYPE"
                        Me.TYPE = subitem.InnerText
                    Case "TOP_WIDTH"
                        Me.TOP_WIDTH = subitem.InnerText
                    Case "TOP_EL"
                        Me.TOP_EL = subitem.InnerText
                    Case "SLOPE_LEFT_H"
                        Me.SLOPE_LEFT_H = subitem.InnerText
                    Case "SLOPE_LEFT_V"
                        Me.SLOPE_LEFT_V = subitem.InnerText
                    Case "SLOPE_RIGHT_H"
                        Me.SLOPE_RIGHT_H = subitem.InnerText
                    Case "SLOPE_RIGHT_V"
                        Me.SLOPE_RIGHT_V = subitem.InnerText
                    Case "SOIL_INDEX"
                        Me.SOIL_INDEX = subitem.InnerText
                    Case "SOIL_TAG"
                        Me.SOIL_TAG = subitem.InnerText
                    Case "SPECIFY_TOP_EL"
                        Me.SPECIFY_TOP_EL = subitem.InnerText
                    Case "UseWall"
                        Me.UseWall = subitem.InnerText
                    Case "WallEmbedBelowBase"
                        Me.WallEmbedBelowBase = subitem.InnerText
                    Case "WallSectionIndex"
                        Me.WallSectionIndex = subitem.InnerText
                    Case "WallSectiontag"
                        Me.WallSectionTag = subitem.InnerText
                    Case "UseStickUpElevation"
                        Me.UseStickUpElevation = subitem.InnerText
                    Case "WallTopEL"
                        Me.WallTopEL = subitem.InnerText
                    Case "UseStoneColumns"
                        Me.UseStoneColumns = subitem.InnerText
                    Case "STONEC_SPACING"
                        Me.STONEC_SPACING = subitem.InnerText
                    Case "UseGeotextiles"
                        Me.UseGeotextiles = subitem.InnerText
                    Case "StoneColumns"
                        ' Read into the existing StoneColumnData rather than into a new object.
                        Me.StoneColumnData.ReadXML(subitem.ChildNodes)
                    Case "SurchargeType"
                        Me.SurchargeType = subitem.InnerText
                    Case "qSur"
                        Me.qSur = subitem.InnerText
                    Case "NoTracks"
                        Me.NoTracks = subitem.InnerText
                    Case "USE_RT_Wall"
                        Me.UseRTwall = subitem.InnerText
                    Case "RT_WallIndex"
                        Me.RT_WallIndex = subitem.InnerText
                    Case "WALL_Thick"
                        Me.WALL_Thick = subitem.InnerText
                    Case "WALL_BaseLength"
                        Me.WALL_BaseLength = subitem.InnerText
                    Case "Wall_BaseThick"
                        Me.Wall_BaseThick = subitem.InnerText
                    Case "Wall_Height"
                        Me.Wall_Height = subitem.InnerText
                    Case "TOE_BERM_WIDTH"
                        Me.TOE_BERM_WIDTH = subitem.InnerText
                    Case "TOE_BERM_HEIGHT"
                        Me.TOE_BERM_HEIGHT = subitem.InnerText
                    Case "TOE_BERM_SLOPE"
                        Me.TOE_BERM_SLOPE = subitem.InnerText
                    Case "TOE_BERM_START_OFFSET_HEIGHT"
                        Me.TOE_BERM_START_OFFSET_HEIGHT = subitem.InnerText
                    Case "TOE_CORE_EXTENSION"
                        Me.TOE_CORE_EXTENSION = subitem.InnerText
                    Case "TOE_CORE_HEIGHT"
                        Me.TOE_CORE_HEIGHT = subitem.InnerText
                    Case "ArmorLayer"
                        ' Each ArmorLayer child becomes a new layer, appended in document order.
                        Dim litem As New ArmorLayer
                        litem.ReadXML(subitem.ChildNodes)
                        Me.ArmorLayers.Add(litem)
                    Case "UseFilterLayer"
                        Me.UseFilterLayer = subitem.InnerText
                    Case "FilterLayer"
                        Me.FilterLayer.ReadXML(subitem.ChildNodes)
                    Case "SOIL_TAG_TOE_BERM"
                        Me.SOIL_TAG_TOE_BERM = subitem.InnerText
                    Case "SOIL_TAG_CORE"
                        Me.SOIL_TAG_CORE = subitem.InnerText
                    Case "BermLengthFlat"
                        Me.BermLengthFlat = subitem.InnerText
                    Case "BermFlat_Elevation"
                        Me.BermFlat_Elevation = subitem.InnerText
                    Case "FrontSlope_H_V"
                        Me.FrontSlope_H_V = subitem.InnerText
                    Case "TOP_ROCK_ARMOR_ELEVATION_TYPE"
                        Me.TOP_ROCK_ARMOR_ELEVATION_TYPE = subitem.InnerText
                    Case "TOP_ROCK_ELEVATION_OFFSET"
                        Me.TOP_ROCK_ELEVATION_OFFSET = subitem.InnerText
                    Case "TOP_ROCK_UserElevation"
                        Me.TOP_ROCK_UserElevation = subitem.InnerText
                    Case "TOP_ROCK_ARMOR_Boffset"
                        Me.TOP_ROCK_ARMOR_Boffset = subitem.InnerText
                    Case "HarborSide_SurfaceMode"
                        Me.HarborSide_SurfaceMode = subitem.InnerText
                    Case "HarborSide_DepthBelowRoadway"
                        Me.HarborSide_DepthBelowRoadway = subitem.InnerText
                    Case "HarborSide_SurfaceEL"
                        Me.HarborSide_SurfaceEL = subitem.InnerText
                    Case "SubGradeElevationMode"
                        Me.SubGradeElevationMode = subitem.InnerText
                    Case "SubgradeElevation"
                        Me.SubgradeElevation = subitem.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Each item's ID attribute comes from a counter that starts at -1 and is advanced by
        ''' BinaryResources.GetInt(0) before each write. The integer is converted to the ID string.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef templates As List(Of EmbankmentTemplate), Optional ByRef elementName As String = "EmbankmentTemplateList")
            w.WriteStartElement(elementName)
            w.WriteAttributeString("TYPE", "GENERIC")
            Dim i As Integer = -1
            For Each item As EmbankmentTemplate In templates
                i += BinaryResources.GetInt(0)
                item.WriteToXML(w, i)
            Next
            w.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef templates As List(Of EmbankmentTemplate))
            ' Through ByRef, the caller's variable is pointed at a new list. A list passed in is
            ' not emptied, but the caller's variable no longer refers to it.
            templates = New List(Of EmbankmentTemplate)
            For Each subitem As Xml.XmlNode In nodes
                Select Case subitem.LocalName
                    ' Only SectionGeometry children become templates; every other node is skipped.
                    Case "SectionGeometry"
                        Dim litem As New EmbankmentTemplate
                        litem.ReadXML(subitem.ChildNodes)
                        templates.Add(litem)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the first template whose TAG equals tag, or Nothing when none matches. templates
        ''' must not be Nothing, since For Each over Nothing throws.
        ''' </summary>
        Public Shared Function ReturnBasedOnTag(ByRef tag As String, ByRef templates As List(Of EmbankmentTemplate)) As EmbankmentTemplate
            For Each item As EmbankmentTemplate In templates
                If item.TAG = tag Then Return item
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns -1 for a Nothing or empty list. Otherwise it scans with a start, end and step
        ''' taken from BinaryResources and returns the first matching position, or -1 if none
        ''' matches.
        ''' </summary>
        Public Shared Function ReturnIndexBasedOnTag(ByRef tag As String, ByRef templates As List(Of EmbankmentTemplate)) As Integer
            If templates Is Nothing Then
                Return -1
            ElseIf templates.Count = 0 Then
                Return -1
            End If
            For i As Integer = BinaryResources.GetInt(1) To templates.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If templates.Item(i).TAG = tag Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Without a retaining wall, the harbor side sits at TOP_EL. In depth mode it is the wall
        ''' top, minus the wall height, plus the base thickness, less the depth below roadway. For
        ''' example, WallTopEL 10, Wall_Height 6, Wall_BaseThick 1 and depth 0.5 give 10 - 6 + 1 -
        ''' 0.5 = 4.5.
        ''' </summary>
        Public Function GetHarborSideTopElevation() As Double
            Dim TOP_ELout As Double = Me.TOP_EL
            If Not Me.UseRTwall Then
                Return TOP_ELout
            End If
            Select Case Me.HarborSide_SurfaceMode
                Case SurfaceModeTop ' roadway at BTW elevation
                    Return TOP_ELout
                Case SurfaceModeFixed
                    Return Me.HarborSide_SurfaceEL
                Case SurfaceModeDepth ' harbor side has a surface relative to the roadway
                    TOP_ELout = Me.WallTopEL - Me.Wall_Height + Me.Wall_BaseThick - Me.HarborSide_DepthBelowRoadway
            End Select
            ' A mode value that matches none of the three cases also falls through to TOP_EL.
            Return TOP_ELout
        End Function
        ''' <summary>
        ''' Beyond the first check, UseRTwall is set. With the offset type, the result is WallTopEL
        ''' less TOP_ROCK_ELEVATION_OFFSET, so 12 and 2 give 10.
        ''' </summary>
        Public Function GetSeasideTopElevation() As Double
            If Not Me.UseRTwall Then Return Me.TOP_EL
            Select Case Me.TOP_ROCK_ARMOR_ELEVATION_TYPE
                Case ElevationTypeOffset
                    If Me.UseRTwall Or Me.UseWall Then
                        Return Me.WallTopEL - Me.TOP_ROCK_ELEVATION_OFFSET
                    Else
                        Dim El As Double = Me.TOP_EL
                        For Each layer In Me.ArmorLayers
                            El += layer.Thickness
                        Next
                        Return El
                    End If
                ' This Case compares the field with itself, so every type other than
                ' ElevationTypeOffset lands here and returns the user elevation.
                Case Me.TOP_ROCK_ARMOR_ELEVATION_TYPE
                    Return Me.TOP_ROCK_UserElevation
            End Select
        End Function
        ''' <summary>
        ''' x is the reference position; it is passed ByRef but never changed. With a retaining
        ''' wall, the seaside crest is x less TOP_ROCK_ARMOR_Boffset, so x = 50 and an offset of 3
        ''' give 47. Without one, TOP_WIDTH divided by a BinaryResources constant is subtracted from
        ''' x.
        ''' </summary>
        Public Function GetSeaSideCrestX(ByRef x As Double) As Double
            If Not Me.UseRTwall Then Return x - Me.TOP_WIDTH / BinaryResources.GetDouble(11)
            Return x - Me.TOP_ROCK_ARMOR_Boffset
        End Function
        ''' <summary>
        ''' With a retaining wall, the harbor crest lies TOP_WIDTH beyond the seaside crest: x = 50,
        ''' offset 3 and TOP_WIDTH 10 give 47 + 10 = 57. Without one, this adds the same share of
        ''' TOP_WIDTH that GetSeaSideCrestX subtracts.
        ''' </summary>
        Public Function GetHarborSideCrestX(ByRef x As Double) As Double
            If Not Me.UseRTwall Then Return x + Me.TOP_WIDTH / BinaryResources.GetDouble(11)
            Return GetSeaSideCrestX(x) + Me.TOP_WIDTH ' HarborOuterBase
        End Function
        ''' <summary>
        ''' With a retaining wall the offset cancels: (x - Boffset) + Boffset + WALL_BaseLength = x
        ''' + WALL_BaseLength, so x = 50 and a base length of 8 give 58. Without one, the caller's
        ''' HarborSurfaceWidth is added to x.
        ''' </summary>
        Public Function GetHarborSideSurfaceX0(ByRef x As Double, ByRef HarborSurfaceWidth As Double) As Double
            If Not Me.UseRTwall Then Return x + HarborSurfaceWidth
            Return GetSeaSideCrestX(x) + (TOP_ROCK_ARMOR_Boffset + WALL_BaseLength)
        End Function
        ''' <summary>
        ''' Empties ArmorLayers. SetDefaultSingleBreakWater calls it, so a reused template ends up
        ''' without its earlier layers.
        ''' </summary>
        Public Sub SetDefaultArmorLayers(ByRef project As ProjectInfoHelper.ProjectInfo2)
            Me.ArmorLayers.Clear()
            Dim UnitSystem = project.UnitSystem
            Dim i As Integer = BinaryResources.GetInt(0)
        End Sub
        ''' <summary>
        ''' Resets the template to single-breakwater defaults in three steps. It sets one full set
        ''' of values, overrides some of them when project.UnitSystem is above
        ''' BinaryResources.GetInt(0), then applies settings common to both unit systems.
        ''' </summary>
        Public Sub SetDefaultSingleBreakWater(ByRef project As ProjectInfoHelper.ProjectInfo2)
            Me.STONEC_SPACING = BinaryResources.GetDouble(93)
            Me.BreakWaterSettings.SetDefaultRFs(project.UnitSystem)
            Me.BreakWaterSettings.Type = BinaryResources.GetInt(0)
            Me.BreakWaterOffset = BinaryResources.GetDouble(9)
            Me.BreakWaterSettings.Spacing = BinaryResources.GetDouble(9)
            Me.BreakWaterSettings.IsContinuous = BinaryResources.GetInt(0)
            Me.NAME = "Break Water-Single"
            Me.TOP_WIDTH = BinaryResources.GetDouble(195)
            ' UseRTwall is cleared here and again below, so the elevation and crest functions take
            ' their no-wall branches for this template.
            Me.UseRTwall = BinaryResources.GetInt(0)
            Me.Wall_Height = BinaryResources.GetDouble(96)
            Me.WALL_Thick = BinaryResources.GetDouble(60)
            Me.Wall_BaseThick = BinaryResources.GetDouble(43)
            Me.WALL_BaseLength = BinaryResources.GetDouble(96)
            Me.TOP_ROCK_ELEVATION_OFFSET = BinaryResources.GetDouble(94)
            Me.TOP_EL = BinaryResources.GetDouble(96) '(1) English 8ft. (2) Metric 30m
            Me.FilterLayer.Thickness = BinaryResources.GetDouble(43)
            Me.SLOPE_LEFT_H = BinaryResources.GetDouble(11)
            Me.SLOPE_RIGHT_H = BinaryResources.GetDouble(83)
            Me.SLOPE_LEFT_V = BinaryResources.GetDouble(9) 'left slope should be vertical for break waters
            Me.SLOPE_RIGHT_V = BinaryResources.GetDouble(9)
            Me.TOE_BERM_HEIGHT = BinaryResources.GetDouble(92)
            Me.TOE_BERM_WIDTH = BinaryResources.GetDouble(85)
            Me.TOE_CORE_EXTENSION = BinaryResources.GetDouble(92)
            Me.TOE_CORE_HEIGHT = BinaryResources.GetDouble(92)
            Me.TOE_BERM_SLOPE = BinaryResources.GetDouble(83)
            Me.SubgradeElevation = BinaryResources.GetDouble(748)  'this value should result in zero gravel filling
            Me.SOIL_INDEX = -1 ' NO FILLING OR Sbing
            Me.SOIL_TAG = ""
            Me.SOIL_TAG_CORE = ""

            ' Only the fields reassigned inside this block differ by unit system. The rest, such
            ' as BreakWaterOffset and STONEC_SPACING, are the same for both.
            If project.UnitSystem > BinaryResources.GetInt(0) Then 'Metric
                Me.Wall_Height = BinaryResources.GetDouble(60)
                Me.WALL_Thick = BinaryResources.GetDouble(83)
                Me.Wall_BaseThick = BinaryResources.GetDouble(9)
                Me.WALL_BaseLength = BinaryResources.GetDouble(60)
                Me.TOP_ROCK_ELEVATION_OFFSET = BinaryResources.GetDouble(11)
                Me.TOP_EL = BinaryResources.GetDouble(93) '(1) English 8ft. (2) Metric 30m
                Me.FilterLayer.Thickness = BinaryResources.GetDouble(9)
                Me.SubgradeElevation = BinaryResources.GetDouble(1653)  'this value should result in zero gravel filling
                Me.SLOPE_LEFT_H = BinaryResources.GetDouble(11)
                Me.SLOPE_RIGHT_H = BinaryResources.GetDouble(9)
                Me.SLOPE_LEFT_V = BinaryResources.GetDouble(9)  'left slope should be vertical for break waters
                Me.SLOPE_RIGHT_V = BinaryResources.GetDouble(9)
                Me.TOE_BERM_HEIGHT = BinaryResources.GetDouble(11)
                Me.TOE_BERM_WIDTH = BinaryResources.GetDouble(15)
                Me.TOE_CORE_EXTENSION = BinaryResources.GetDouble(11)
                Me.TOE_CORE_HEIGHT = BinaryResources.GetDouble(11)
                Me.TOP_WIDTH = BinaryResources.GetDouble(1875)
            End If

            Me.HarborSide_SurfaceMode = BinaryResources.GetInt(0)
            Me.TOP_ROCK_ARMOR_ELEVATION_TYPE = BinaryResources.GetInt(1)
            Me.TYPE = BinaryResources.GetInt(0)
            Me.UseRTwall = BinaryResources.GetInt(0)
            ' Computed after the unit-system overrides, so it uses the final TOP_EL, Wall_Height
            ' and Wall_BaseThick. For example, TOP_EL 20, height 6 and base 1 give WallTopEL 25.
            Me.WallTopEL = Me.TOP_EL + Me.Wall_Height - Me.Wall_BaseThick
            Me.SetDefaultArmorLayers(project)
            Me.UseFilterLayer = BinaryResources.GetInt(0)
            ' FilterLayer.Side and HarborSide_SurfaceMode are each assigned twice in this routine;
            ' the later assignments are the values that remain.
            Me.FilterLayer.Side = BinaryResources.GetInt(1)
            Me.FilterLayer.SOIL_TAG = ""
            Me.FilterLayer.ArmorType = BinaryResources.GetInt(1)
            Me.FilterLayer.Side = BinaryResources.GetInt(3)
            Me.SubGradeElevationMode = BinaryResources.GetInt(0)
            Me.HarborSide_SurfaceMode = BinaryResources.GetInt(1)
            Me.HarborSide_DepthBelowRoadway = BinaryResources.GetDouble(8)
        End Sub
    End Class

    ''' <summary>
    ''' One layer placed on a template. Its soil is referenced by SOIL_TAG and SOIL_Index, and it
    ''' has an optional elevation limit on its right.
    ''' </summary>
    Public Class ArmorLayer
        Public Thickness As Double = BinaryResources.GetDouble(94)
        Public SOIL_TAG As String = ""
        Public SOIL_Index As Integer = -1
        Public ArmorType As Integer = BinaryResources.GetInt(0) '1 armor,2 filter
        Public Side As Integer = -1
        Public LimitElevationOnRight As Boolean = BinaryResources.GetInt(1)
        Public LimitELright As Double = BinaryResources.GetDouble(1653)
        ''' <summary>
        ''' Copies all seven fields into a new layer, so the clone shares no object with its source.
        ''' </summary>
        Public Function Clone() As ArmorLayer
            Dim ret As New ArmorLayer
            ret.ArmorType = Me.ArmorType
            ret.SOIL_TAG = Me.SOIL_TAG
            ret.SOIL_Index = Me.SOIL_Index
            ret.Side = Me.Side
            ret.LimitElevationOnRight = Me.LimitElevationOnRight
            ret.LimitELright = Me.LimitELright
            ret.Thickness = Me.Thickness
            Return ret
        End Function
        ''' <summary>
        ''' The element name is always ArmorLayer; ID only fills the ID attribute. Readers therefore
        ''' tell layers apart by that attribute or by position.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("ArmorLayer")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Thickness", Me.Thickness)
            w.WriteElementString("SOIL_TAG", Me.SOIL_TAG)
            w.WriteElementString("SOIL_Index", Me.SOIL_Index)
            w.WriteElementString("ArmorType", Me.ArmorType)
            w.WriteElementString("Side", Me.Side)
            w.WriteElementString("LimitElevationOnRight", Me.LimitElevationOnRight)
            w.WriteElementString("LimitELright", Me.LimitELright)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Same rules as EmbankmentTemplate.ReadXML: missing elements keep their defaults, unknown
        ''' names are skipped, and text that does not convert throws.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each subitem As Xml.XmlNode In nodes
                Select Case subitem.LocalName
                    Case "Thickness"
                        Me.Thickness = subitem.InnerText
                    Case "SOIL_TAG"
                        Me.SOIL_TAG = subitem.InnerText
                    Case "SOIL_Index"
                        Me.SOIL_Index = subitem.InnerText
                    Case "ArmorType"
                        Me.ArmorType = subitem.InnerText
                    Case "Side"
                        Me.Side = subitem.InnerText
                    Case "LimitElevationOnRight"
                        Me.LimitElevationOnRight = subitem.InnerText
                    Case "LimitELright"
                        Me.LimitELright = subitem.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns one Boolean-converted BinaryResources value when Side equals
        ''' BinaryResources.GetInt(3), and another otherwise. SetDefaultSingleBreakWater sets
        ''' FilterLayer.Side to that same value.
        ''' </summary>
        Public Function ExtendFull() As Boolean
            If Me.Side = BinaryResources.GetInt(3) Then Return BinaryResources.GetInt(0)
            Return BinaryResources.GetInt(1)
        End Function
    End Class
End Module
