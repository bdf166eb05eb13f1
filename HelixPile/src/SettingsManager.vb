' Keeps user preferences in a settings.xml file and moves them between that file, a set of private
' module fields, and shared program state held in UnitConversions, CountryLookup and FRM_Reports.
' On load, ReadSettingsFromFile resets the fields to defaults, overwrites whichever values the XML
' holds, and then AssignValuesToEnvironment pushes the fields into the program, including every
' design section and several ground-layer display entries. On save, WriteSettingsToFile first
' pulls the live program state back into the fields with ReadValuesFromEnvironment and then
' rebuilds the whole XML document from them. Some stored settings are small integer codes that the
' two environment methods translate to and from pairs of layer flags or pairs of diagram types.
Imports System.Globalization
Imports System.IO
Imports System.Xml

''' <summary>
''' The module fields are the only state shared by the methods, so the order of calls matters:
''' SetDefaultValues, then the XML, then AssignValuesToEnvironment on load;
''' ReadValuesFromEnvironment before the XML is built on save.
''' </summary>
Module SettingsManager

    ''' <summary>
    ''' General information fields; each is written under the General element and read back by tag
    ''' name as raw inner XML or as an integer.
    ''' </summary>
    Private logoFile As String
    Private companyName As String
    Private engineerName As String
    ''' <summary>
    ''' Sent both to UnitConversions.StageCount and, through GetLanguageById, to
    ''' UnitConversions.ActiveModel; on save it is taken from ActiveModel.id.
    ''' </summary>
    Private languageId As Integer
    ''' <summary>
    ''' Copied into the project and design-section info only when AssignValuesToEnvironment gets
    ''' ReadPreviousUserSettings = True; on save it always comes from CountryLookup.GeneralInfo().
    ''' </summary>
    Private unitSystem As Integer 'units

    ''' <summary>
    ''' circleShow and circleSize are stored as the show and size attributes of CircleNailShow and
    ''' map to UnitConversions.AllowEmptyInput and ActiveProjectIndex.
    ''' </summary>
    Private circleShow As Boolean
    Private circleSize As Integer
    ''' <summary>
    ''' Stored under all_the_same; on save it comes from the selected design section, and on load it
    ''' is written to every design section.
    ''' </summary>
    Private allTheSame As Boolean
    Private markerShow As Boolean
    Private markerSize As Integer
    ''' <summary>
    ''' The two diagram types are not stored in the XML; they hold either defaults or the selected
    ''' section's values and are copied to every design section by AssignValuesToEnvironment.
    ''' </summary>
    Private stackDiagramsTypeL As Integer
    Private stackDiagramsTypeR As Integer
    ''' <summary>
    ''' Stored under the row_number element; on save it comes from the selected design section's
    ''' SizeStandard.
    ''' </summary>
    Private sizeStandard As Integer

    Private negativeYValues As Boolean
    Private showPorePressure As Boolean
    ''' <summary>
    ''' Stored under pyFiles; neither environment method reads or sets it, so it carries the loaded
    ''' value through to the next save.
    ''' </summary>
    Private showPyFiles As Boolean
    Private selectString As Boolean
    Private secondaryString As Boolean
    ''' <summary>
    ''' Maps to UnitConversions.ShowHingeSymbols in both directions.
    ''' </summary>
    Private showPysFiles As Boolean

    ''' <summary>
    ''' These flags, beamsShow and beamsValue are read from and written to the file, but neither
    ''' environment method touches them, so they only round-trip through the fields.
    ''' </summary>
    Private tendonOnTension As Boolean
    Private planeRupture As Boolean
    Private slipAnchoring As Boolean
    Private showOnlyCodedNails As Boolean
    Private beamsShow As Boolean
    Private beamsValue As String
    ''' <summary>
    ''' Not stored in the XML; on save it is taken from Priority of
    ''' GroundLayers(BinaryResources.GetInt(19)), so after a load it holds the SetDefaultValues
    ''' value.
    ''' </summary>
    Private layerDisplayMode As Integer
    ''' <summary>
    ''' layerShowPositive and layerShowNegative are also not stored; they mirror FillArea and
    ''' ShowBars of GroundLayers(BinaryResources.GetInt(1)).
    ''' </summary>
    Private layerShowPositive As Boolean
    Private layerShowNegative As Boolean

    ''' <summary>
    ''' Stored as ImportantPoint_Code; AssignValuesToEnvironment turns it into Priority and FillArea
    ''' of two ground layers, and ReadValuesFromEnvironment derives it back from a Priority.
    ''' </summary>
    Private pressureForceValue As Integer
    ''' <summary>
    ''' Stored as ImportantPoint_Nails_on_tension; encodes a FillArea/ShowBars flag pair that
    ''' AssignValuesToEnvironment applies to six ground layers.
    ''' </summary>
    Private pointShape As Integer
    ''' <summary>
    ''' Stored as ImportantPoint_Nails_on_compression; encodes a
    ''' StackDiagramsTypeL/StackDiagramsTypeR pair for the design sections.
    ''' </summary>
    Private numberStyle As Integer
    ''' <summary>
    ''' Each code field below is paired with one element name in both the read and the write code,
    ''' for example steelCodeAll with ImportantPoint_Check_End_Piles_Ultimate and concCodeUlt with
    ''' ImportantPoint_Check_Shear_Steel_Ultimate; the pairing must stay the same in both methods or
    ''' values will swap on reload.
    ''' </summary>
    Private combinedSteelCheck As Integer
    Private steelCodeIndex As Integer
    Private concCodeIndex As Integer
    Private concCodeAll As Integer
    Private concCodeUlt As Integer
    Private steelCodeAll As Integer
    Private steelCodeUlt As Integer
    ''' <summary>
    ''' Not reset by SetDefaultValues, so a load whose file lacks ImportantPoint_Code_Name keeps
    ''' whatever value the field already had.
    ''' </summary>
    Private codeName As String

    ''' <summary>
    ''' The file name is appended with no separator, so UnitConversions.ProjectFolder must already
    ''' end with a path separator for the file to sit inside that folder; the field is public and
    ''' can be changed before a read or write.
    ''' </summary>
    Public SettingsFilePath As String = UnitConversions.ProjectFolder & "settings.xml"
    ''' <summary>
    ''' These start-up fonts use the same expressions SetDefaultValues rebuilds them from, so the
    ''' defaults are the same before and after the first load.
    ''' </summary>
    Private lineFont As New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(7), CType(BinaryResources.GetInt(1), FontStyle))
    Private textFont As New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
    Private nameFont As New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))

    ''' <summary>
    ''' Loads settings in three stages: defaults, then values found in the XML, then
    ''' AssignValuesToEnvironment, which runs whether or not the file exists or parses;
    ''' ReadPreviousUserSettings is only passed on, where it gates the unit-system copy and
    ''' ResetProjectInfo calls.
    ''' </summary>
    Public Sub ReadSettingsFromFile(ByVal ReadPreviousUserSettings As Boolean)

        ' Defaults come first so that any element or attribute missing from the file leaves its
        ' default in place instead of a stale value.
        SetDefaultValues()

        ' When no file exists the XML part is skipped and the defaults alone are pushed into the
        ' program below.
        If File.Exists(SettingsFilePath) Then
            Dim ob As New XmlDocument
            ' A load failure only shows a message box; execution then continues into the content
            ' check and the assignment step, so the program still starts with defaults.
            Try
                ob.Load(SettingsFilePath)
            Catch ex As Exception
                MessageBox.Show("Το αρχείο ayarlar.xml είναι καταστραμμένο!" & Chr(10) & Chr(10) &
                "Το πρόγραμμα θα browseρίσει με τις default ρυθμίσεις.", "DeepEx", CType(BinaryResources.GetInt(1), MessageBoxButtons), CType(BinaryResources.GetInt(27), MessageBoxIcon))
            End Try

            ' Parsing runs only when the document holds content.
            If ob.InnerXml <> "" Then
                Dim element As XmlElement
                ' GetElementsByTagName searches the whole document, so the grouping elements
                ' written on save (General, Fonts, Options and the rest) do not affect reading;
                ' the guard compares the count with the same index used on the next line, so the
                ' indexed element exists.
                If ob.GetElementsByTagName("Logo").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Logo")(BinaryResources.GetInt(1))
                    ' Read as InnerXml, matching how WriteSettingsToFile stores this text.
                    logoFile = element.InnerXml
                End If

                If ob.GetElementsByTagName("Company").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Company")(BinaryResources.GetInt(1))
                    companyName = element.InnerXml
                End If

                If ob.GetElementsByTagName("Engineer").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Engineer")(BinaryResources.GetInt(1))
                    engineerName = element.InnerXml
                End If

                If ob.GetElementsByTagName("Language").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Language")(BinaryResources.GetInt(1))
                    ' Only FormatException is caught, so non-numeric text falls back to
                    ' BinaryResources.GetInt(1); any other conversion error, such as an
                    ' overflowing number, leaves this method.
                    Try
                        languageId = Convert.ToInt32(element.InnerXml)
                    Catch ex As FormatException
                        languageId = BinaryResources.GetInt(1)
                    End Try
                End If
                'units ---------------------------------------

                If ob.GetElementsByTagName("UnitSystem").Count > BinaryResources.GetInt(1) Then
                    ' A non-numeric unit system falls back to BinaryResources.GetInt(0), the same
                    ' value SetDefaultValues uses.
                    element = ob.GetElementsByTagName("UnitSystem")(BinaryResources.GetInt(1))
                    Try
                        unitSystem = Convert.ToInt32(element.InnerXml)
                    Catch ex As FormatException
                        unitSystem = BinaryResources.GetInt(0)
                    End Try
                End If

                ' Each attribute is optional; Convert.ToBoolean accepts True or False in any
                ' letter case and throws FormatException on other text, which is not caught here.
                If ob.GetElementsByTagName("Beams").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Beams")(BinaryResources.GetInt(1))
                    If Not element.Attributes("show") Is Nothing Then beamsShow = Convert.ToBoolean(element.Attributes("show").Value)
                    If Not element.Attributes("ImportantPoint_Code_Name") Is Nothing Then beamsValue = element.Attributes("ImportantPoint_Code_Name").Value
                End If

                ' circleSize is converted with Convert.ToInt32 outside any Try, so a non-numeric
                ' size attribute aborts the load before AssignValuesToEnvironment runs.
                If ob.GetElementsByTagName("CircleNailShow").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("CircleNailShow")(BinaryResources.GetInt(1))
                    If Not element.Attributes("show") Is Nothing Then circleShow = Convert.ToBoolean(element.Attributes("show").Value)
                    If Not element.Attributes("size") Is Nothing Then circleSize = Convert.ToInt32(element.Attributes("size").Value)
                End If

                ' Starts from the current line font and overrides only the attributes present, so
                ' a partial element changes just those parts.
                If ob.GetElementsByTagName("FontLine").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("FontLine")(BinaryResources.GetInt(1))
                    Dim familyName As String = lineFont.FontFamily.ToString()
                    Dim fontSize As Single = lineFont.Size
                    Dim isBold As Boolean = lineFont.Bold
                    If Not element.Attributes("fontfamily") Is Nothing Then familyName = element.Attributes("fontfamily").Value.ToString()
                    ' Sizes are written with a dot; replacing the dot with the current culture's
                    ' decimal separator lets CSng parse them, e.g. "8.25" becomes "8,25" under a
                    ' comma culture and parses as 8.25.
                    If Not element.Attributes("fontsize") Is Nothing Then fontSize = CSng(element.Attributes("fontsize").Value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                    ' The bold attribute is only written for bold fonts, so when it is absent
                    ' isBold keeps the current font's Bold value, which here is the default
                    ' font's.
                    If Not element.Attributes("bold") Is Nothing Then isBold = Convert.ToBoolean(element.Attributes("bold").Value)
                    ' A bold setting selects the style from BinaryResources.GetInt(0), otherwise
                    ' from BinaryResources.GetInt(1), and the font is rebuilt from the family name
                    ' and size.
                    If isBold Then lineFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(0), FontStyle)) Else lineFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(1), FontStyle))
                End If

                ' Same override scheme as the line font, applied to the text font.
                If ob.GetElementsByTagName("FontText").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("FontText")(BinaryResources.GetInt(1))
                    Dim familyName As String = textFont.FontFamily.ToString()
                    Dim fontSize As Single = textFont.Size
                    Dim isBold As Boolean = textFont.Bold
                    If Not element.Attributes("fontfamily") Is Nothing Then familyName = element.Attributes("fontfamily").Value.ToString()
                    If Not element.Attributes("fontsize") Is Nothing Then fontSize = CSng(element.Attributes("fontsize").Value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                    If Not element.Attributes("bold") Is Nothing Then isBold = Convert.ToBoolean(element.Attributes("bold").Value)
                    If isBold Then textFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(0), FontStyle)) Else textFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(1), FontStyle))
                End If

                ' The tag FontateNameText must match the element name used in WriteSettingsToFile
                ' exactly.
                If ob.GetElementsByTagName("FontateNameText").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("FontateNameText")(BinaryResources.GetInt(1))
                    Dim familyName As String = nameFont.FontFamily.ToString()
                    Dim fontSize As Single = nameFont.Size
                    Dim isBold As Boolean = nameFont.Bold
                    If Not element.Attributes("fontfamily") Is Nothing Then familyName = element.Attributes("fontfamily").Value.ToString()
                    If Not element.Attributes("fontsize") Is Nothing Then fontSize = CSng(element.Attributes("fontsize").Value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                    If Not element.Attributes("bold") Is Nothing Then isBold = Convert.ToBoolean(element.Attributes("bold").Value)
                    If isBold Then nameFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(0), FontStyle)) Else nameFont = New Font(familyName, fontSize, CType(BinaryResources.GetInt(1), FontStyle))
                End If

                ' The option flags below all use a value attribute; a missing attribute leaves the
                ' default.
                If ob.GetElementsByTagName("Show_Pore_Pressure").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Show_Pore_Pressure")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then showPorePressure = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("Select_String").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Select_String")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then selectString = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("Secondary_String").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Secondary_String")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then secondaryString = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                ' showPyFiles is loaded here but not pushed into the program state; it is only
                ' written out again on save.
                If ob.GetElementsByTagName("pyFiles").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("pyFiles")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then showPyFiles = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("pysFiles").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("pysFiles")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then showPysFiles = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("Negative_y_values").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Negative_y_values")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then negativeYValues = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                ' Integer elements read through InnerXml have no Try, so non-numeric text throws
                ' out of ReadSettingsFromFile, leaving the fields partly updated and
                ' AssignValuesToEnvironment not called.
                If ob.GetElementsByTagName("ImportantPoint_Code").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Code")(BinaryResources.GetInt(1))
                    pressureForceValue = Convert.ToInt32(element.InnerXml)
                End If

                ' The ImportantPoint_Nails_on_tension element feeds pointShape, the code for the
                ' flag pair of six ground layers.
                If ob.GetElementsByTagName("ImportantPoint_Nails_on_tension").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Nails_on_tension")(BinaryResources.GetInt(1))
                    pointShape = Convert.ToInt32(element.InnerXml)
                End If

                ' The ImportantPoint_Nails_on_compression element feeds numberStyle, the code for
                ' the two diagram types.
                If ob.GetElementsByTagName("ImportantPoint_Nails_on_compression").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Nails_on_compression")(BinaryResources.GetInt(1))
                    numberStyle = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Tendonon_tension").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Tendonon_tension")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then tendonOnTension = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("ImportantPoint_plane_rupture").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_plane_rupture")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then planeRupture = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("ImportantPoint_slip_anchoring").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_slip_anchoring")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then slipAnchoring = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                If ob.GetElementsByTagName("all_the_same").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("all_the_same")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then allTheSame = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                ' The row_number element feeds sizeStandard.
                If ob.GetElementsByTagName("row_number").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("row_number")(BinaryResources.GetInt(1))
                    sizeStandard = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("Show_Only_Coded_Nails").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("Show_Only_Coded_Nails")(BinaryResources.GetInt(1))
                    If Not element.Attributes("value") Is Nothing Then showOnlyCodedNails = Convert.ToBoolean(element.Attributes("value").Value)
                End If

                ' The show and radius attributes feed markerShow and markerSize; radius goes
                ' through Convert.ToInt32 with no Try.
                If ob.GetElementsByTagName("ImportantPoint_Check_Circle").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Circle")(BinaryResources.GetInt(1))
                    If Not element.Attributes("show") Is Nothing Then markerShow = Convert.ToBoolean(element.Attributes("show").Value)
                    If Not element.Attributes("radius") Is Nothing Then markerSize = Convert.ToInt32(element.Attributes("radius").Value)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Combined_Steel_Ultimate").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Combined_Steel_Ultimate")(BinaryResources.GetInt(1))
                    combinedSteelCheck = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Steel_Code").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Steel_Code")(BinaryResources.GetInt(1))
                    steelCodeIndex = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Concrete_Code").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Concrete_Code")(BinaryResources.GetInt(1))
                    concCodeIndex = Convert.ToInt32(element.InnerXml)
                End If

                ' Element names and fields do not follow one naming scheme here; the same pairs
                ' appear in WriteSettingsToFile and must be kept in step.
                If ob.GetElementsByTagName("ImportantPoint_Check_End_Piles_Ultimate").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_End_Piles_Ultimate")(BinaryResources.GetInt(1))
                    steelCodeAll = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Pile_cap").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Pile_cap")(BinaryResources.GetInt(1))
                    steelCodeUlt = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Tensile_Steel_Ultimate").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Tensile_Steel_Ultimate")(BinaryResources.GetInt(1))
                    concCodeAll = Convert.ToInt32(element.InnerXml)
                End If

                If ob.GetElementsByTagName("ImportantPoint_Check_Shear_Steel_Ultimate").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Check_Shear_Steel_Ultimate")(BinaryResources.GetInt(1))
                    concCodeUlt = Convert.ToInt32(element.InnerXml)
                End If

                ' Only this element can set codeName, since SetDefaultValues leaves it unchanged.
                If ob.GetElementsByTagName("ImportantPoint_Code_Name").Count > BinaryResources.GetInt(1) Then
                    element = ob.GetElementsByTagName("ImportantPoint_Code_Name")(BinaryResources.GetInt(1))
                    codeName = element.InnerXml
                End If
            End If
        End If

        ' Runs after every path above, so the program state is always refreshed from the fields,
        ' even when no file was found or loading failed.
        AssignValuesToEnvironment(ReadPreviousUserSettings)

    End Sub

    ''' <summary>
    ''' Rebuilds settings.xml from scratch rather than editing the existing file, so only the
    ''' elements written here survive a save.
    ''' </summary>
    Public Sub WriteSettingsToFile()

        ' Snapshots the live program state into the fields first; fields that
        ' ReadValuesFromEnvironment does not set keep the values last loaded or defaulted.
        ReadValuesFromEnvironment()

        Dim ob As New XmlDocument

        ' add settings to the xml
        Dim xmldecl As XmlNode
        ' Declares XML 1.0 with utf-8 encoding at the top of the document.
        xmldecl = ob.CreateXmlDeclaration("1.0", "utf-8", Nothing)
        ob.AppendChild(xmldecl)

        ' Settings is the single root; General, Fonts, Options, ImportantPoint,
        ' ImportantPoint_Check, APEX and Code group the entries, although reading ignores these
        ' groups.
        Dim Settings As XmlElement = ob.CreateElement("Settings")
        ob.AppendChild(Settings)

        Dim General As XmlElement = ob.CreateElement("General")
        Settings.AppendChild(General)

        ' general info

        Dim Logo As XmlElement = ob.CreateElement("Logo")
        ' Setting InnerXml parses the string as XML content rather than storing it as plain text.
        Logo.InnerXml = logoFile
        General.AppendChild(Logo)

        Dim Company As XmlElement = ob.CreateElement("Company")
        Company.InnerXml = companyName
        General.AppendChild(Company)

        Dim Engineer As XmlElement = ob.CreateElement("Engineer")
        Engineer.InnerXml = engineerName
        General.AppendChild(Engineer)

        Dim Language As XmlElement = ob.CreateElement("Language")
        Language.InnerXml = languageId.ToString()
        General.AppendChild(Language)

        'units
        Dim UnitSystem As XmlElement = ob.CreateElement("UnitSystem")
        UnitSystem.InnerXml = unitSystem.ToString()
        General.AppendChild(UnitSystem)

        Dim Beams As XmlElement = ob.CreateElement("Beams")

        ' Beams carries two attributes: the show flag and beamsValue under the name
        ' ImportantPoint_Code_Name.
        Dim aUpdateVisu As XmlAttribute = ob.CreateAttribute("show")
        aUpdateVisu.Value = beamsShow.ToString()
        Dim aUpdateMaxCorr As XmlAttribute = ob.CreateAttribute("ImportantPoint_Code_Name")
        aUpdateMaxCorr.Value = beamsValue

        Beams.Attributes.Append(aUpdateVisu)
        Beams.Attributes.Append(aUpdateMaxCorr)
        General.AppendChild(Beams)

        Dim CircleNailShow As XmlElement = ob.CreateElement("CircleNailShow")

        ' CircleNailShow stores circleShow and circleSize as the show and size attributes.
        Dim aorig_xDirectionfound As XmlAttribute = ob.CreateAttribute("show")
        aorig_xDirectionfound.Value = circleShow.ToString()
        Dim asize As XmlAttribute = ob.CreateAttribute("size")
        asize.Value = circleSize.ToString()
        CircleNailShow.Attributes.Append(aorig_xDirectionfound)
        CircleNailShow.Attributes.Append(asize)
        General.AppendChild(CircleNailShow)

        ' Holds the three font elements; each stores family name, size and, only when bold, a bold
        ' attribute.
        Dim Font As XmlElement = ob.CreateElement("Fonts")
        Settings.AppendChild(Font)


        Dim FontLine As XmlElement = ob.CreateElement("FontLine")

        Dim fontfamily As XmlAttribute = ob.CreateAttribute("fontfamily")
        ' Writes the family Name, which ReadSettingsFromFile passes to the Font constructor on the
        ' next load.
        fontfamily.Value = lineFont.FontFamily.Name.ToString()
        FontLine.Attributes.Append(fontfamily)
        Dim fontsize As XmlAttribute = ob.CreateAttribute("fontsize")
        ' The size is written with a dot whatever the current culture, e.g. 8,25 under a comma
        ' culture is stored as "8.25", so the file reads the same on any machine.
        fontsize.Value = lineFont.Size.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        FontLine.Attributes.Append(fontsize)
        ' The bold attribute is written only for bold fonts, so an element without it is read as
        ' not bold only when the current font is not bold.
        If lineFont.Bold Then
            Dim boldAttribute As XmlAttribute = ob.CreateAttribute("bold")
            ' The stored value is BinaryResources.GetInt(0) <> 0 as text, which
            ' ReadSettingsFromFile reads back with Convert.ToBoolean.
            boldAttribute.Value = CStr(BinaryResources.GetInt(0) <> 0)
            FontLine.Attributes.Append(boldAttribute)
        End If
        Font.AppendChild(FontLine)


        ' The text font is stored with the same attribute scheme as the line font.
        Dim FontText As XmlElement = ob.CreateElement("FontText")

        fontfamily = ob.CreateAttribute("fontfamily")
        fontfamily.Value = textFont.FontFamily.Name.ToString()
        FontText.Attributes.Append(fontfamily)
        fontsize = ob.CreateAttribute("fontsize")
        fontsize.Value = textFont.Size.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        FontText.Attributes.Append(fontsize)
        If textFont.Bold Then
            Dim boldAttribute As XmlAttribute = ob.CreateAttribute("bold")
            boldAttribute.Value = CStr(BinaryResources.GetInt(0) <> 0)
            FontText.Attributes.Append(boldAttribute)
        End If
        Font.AppendChild(FontText)

        ' The element name FontateNameText must match the tag read in ReadSettingsFromFile.
        Dim FontPointText As XmlElement = ob.CreateElement("FontateNameText")

        fontfamily = ob.CreateAttribute("fontfamily")
        fontfamily.Value = nameFont.FontFamily.Name.ToString()
        FontPointText.Attributes.Append(fontfamily)
        fontsize = ob.CreateAttribute("fontsize")
        fontsize.Value = nameFont.Size.ToString().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        FontPointText.Attributes.Append(fontsize)
        If nameFont.Bold Then
            Dim boldAttribute As XmlAttribute = ob.CreateAttribute("bold")
            boldAttribute.Value = CStr(BinaryResources.GetInt(0) <> 0)
            FontPointText.Attributes.Append(boldAttribute)
        End If
        Font.AppendChild(FontPointText)

        'Options
        Dim Options As XmlElement = ob.CreateElement("Options")
        Settings.AppendChild(Options)

        Dim Show_Pore_Pressure As XmlElement = ob.CreateElement("Show_Pore_Pressure")
        Dim aPore_Pressure As XmlAttribute = ob.CreateAttribute("value")
        aPore_Pressure.Value = showPorePressure.ToString()
        Show_Pore_Pressure.Attributes.Append(aPore_Pressure)
        Options.AppendChild(Show_Pore_Pressure)

        Dim Select_String As XmlElement = ob.CreateElement("Select_String")
        Dim aSelect_String As XmlAttribute = ob.CreateAttribute("value")
        aSelect_String.Value = selectString.ToString()
        Select_String.Attributes.Append(aSelect_String)
        Options.AppendChild(Select_String)

        Dim Secondary_String As XmlElement = ob.CreateElement("Secondary_String")
        Dim aSecondary As XmlAttribute = ob.CreateAttribute("value")
        aSecondary.Value = secondaryString.ToString()
        Secondary_String.Attributes.Append(aSecondary)
        Options.AppendChild(Secondary_String)

        Dim Show_pyFiles As XmlElement = ob.CreateElement("pyFiles")
        Dim aShow_pyFiles As XmlAttribute = ob.CreateAttribute("value")
        aShow_pyFiles.Value = showPyFiles.ToString()
        Show_pyFiles.Attributes.Append(aShow_pyFiles)
        Options.AppendChild(Show_pyFiles)

        Dim Show_pysFiles As XmlElement = ob.CreateElement("pysFiles")
        Dim aShow_pysFiles As XmlAttribute = ob.CreateAttribute("value")
        aShow_pysFiles.Value = showPysFiles.ToString()
        Show_pysFiles.Attributes.Append(aShow_pysFiles)
        Options.AppendChild(Show_pysFiles)

        Dim Negative_y_values As XmlElement = ob.CreateElement("Negative_y_values")
        Dim aNegative_y_values As XmlAttribute = ob.CreateAttribute("value")
        aNegative_y_values.Value = negativeYValues.ToString()
        Negative_y_values.Attributes.Append(aNegative_y_values)
        Options.AppendChild(Negative_y_values)

        ' Holds the three integer codes that the environment methods translate to and from
        ' ground-layer and diagram settings.
        Dim ImportantPoint As XmlElement = ob.CreateElement("ImportantPoint")
        Settings.AppendChild(ImportantPoint)

        Dim iCode As XmlElement = ob.CreateElement("ImportantPoint_Code")
        iCode.InnerXml = pressureForceValue.ToString()
        ImportantPoint.AppendChild(iCode)

        Dim iNailstension As XmlElement = ob.CreateElement("ImportantPoint_Nails_on_tension")
        iNailstension.InnerXml = pointShape.ToString()
        ImportantPoint.AppendChild(iNailstension)

        Dim iNailCompression As XmlElement = ob.CreateElement("ImportantPoint_Nails_on_compression")
        iNailCompression.InnerXml = numberStyle.ToString()
        ImportantPoint.AppendChild(iNailCompression)

        ' Holds the check flags plus row_number, which is stored as inner text instead of an
        ' attribute.
        Dim ImportantPoint_Check As XmlElement = ob.CreateElement("ImportantPoint_Check")
        Settings.AppendChild(ImportantPoint_Check)

        Dim iTendon As XmlElement = ob.CreateElement("ImportantPoint_Tendonon_tension")
        Dim aTendon As XmlAttribute = ob.CreateAttribute("value")
        aTendon.Value = tendonOnTension.ToString()
        iTendon.Attributes.Append(aTendon)
        ImportantPoint_Check.AppendChild(iTendon)

        Dim iPlane_rupture As XmlElement = ob.CreateElement("ImportantPoint_plane_rupture")
        Dim aPlane_rupture As XmlAttribute = ob.CreateAttribute("value")
        aPlane_rupture.Value = planeRupture.ToString()
        iPlane_rupture.Attributes.Append(aPlane_rupture)
        ImportantPoint_Check.AppendChild(iPlane_rupture)

        Dim iSlip_anchoring As XmlElement = ob.CreateElement("ImportantPoint_slip_anchoring")
        Dim aSlip_anchoring As XmlAttribute = ob.CreateAttribute("value")
        aSlip_anchoring.Value = slipAnchoring.ToString()
        iSlip_anchoring.Attributes.Append(aSlip_anchoring)
        ImportantPoint_Check.AppendChild(iSlip_anchoring)

        Dim iall_the_same As XmlElement = ob.CreateElement("all_the_same")
        Dim aall_the_same As XmlAttribute = ob.CreateAttribute("value")
        aall_the_same.Value = allTheSame.ToString()
        iall_the_same.Attributes.Append(aall_the_same)
        ImportantPoint_Check.AppendChild(iall_the_same)

        Dim irow_number As XmlElement = ob.CreateElement("row_number")
        irow_number.InnerXml = sizeStandard.ToString()
        ImportantPoint_Check.AppendChild(irow_number)

        Dim iShow_Only_Coded_Nails As XmlElement = ob.CreateElement("Show_Only_Coded_Nails")
        Dim aShow_Only_Coded_Nails As XmlAttribute = ob.CreateAttribute("value")
        aShow_Only_Coded_Nails.Value = showOnlyCodedNails.ToString()
        iShow_Only_Coded_Nails.Attributes.Append(aShow_Only_Coded_Nails)
        ImportantPoint_Check.AppendChild(iShow_Only_Coded_Nails)

        ' Holds the marker element and the six code indices, each stored as inner text.
        Dim APEX As XmlElement = ob.CreateElement("APEX")
        Settings.AppendChild(APEX)

        Dim iCircle As XmlElement = ob.CreateElement("ImportantPoint_Check_Circle")
        Dim aCircleShow As XmlAttribute = ob.CreateAttribute("show")
        aCircleShow.Value = markerShow.ToString()
        iCircle.Attributes.Append(aCircleShow)
        Dim aCircleRadius As XmlAttribute = ob.CreateAttribute("radius")
        aCircleRadius.Value = markerSize.ToString()
        iCircle.Attributes.Append(aCircleRadius)
        APEX.AppendChild(iCircle)

        Dim icombined_Steel_Ultimate As XmlElement = ob.CreateElement("ImportantPoint_Check_Combined_Steel_Ultimate")
        icombined_Steel_Ultimate.InnerXml = combinedSteelCheck.ToString()
        APEX.AppendChild(icombined_Steel_Ultimate)

        Dim iSteel_Code As XmlElement = ob.CreateElement("ImportantPoint_Check_Steel_Code")
        iSteel_Code.InnerXml = steelCodeIndex.ToString()
        APEX.AppendChild(iSteel_Code)

        Dim iConcrete_Code As XmlElement = ob.CreateElement("ImportantPoint_Check_Concrete_Code")
        iConcrete_Code.InnerXml = concCodeIndex.ToString()
        APEX.AppendChild(iConcrete_Code)

        Dim iCheck_End_Piles_Ultimate As XmlElement = ob.CreateElement("ImportantPoint_Check_End_Piles_Ultimate")
        iCheck_End_Piles_Ultimate.InnerXml = steelCodeAll.ToString()
        APEX.AppendChild(iCheck_End_Piles_Ultimate)

        Dim iCheck_Pile_cap As XmlElement = ob.CreateElement("ImportantPoint_Check_Pile_cap")
        iCheck_Pile_cap.InnerXml = steelCodeUlt.ToString()
        APEX.AppendChild(iCheck_Pile_cap)

        Dim iTensile_Steel_Ultimate As XmlElement = ob.CreateElement("ImportantPoint_Check_Tensile_Steel_Ultimate")
        iTensile_Steel_Ultimate.InnerXml = concCodeAll.ToString()
        APEX.AppendChild(iTensile_Steel_Ultimate)

        Dim iShear_Steel_Ultimate As XmlElement = ob.CreateElement("ImportantPoint_Check_Shear_Steel_Ultimate")
        iShear_Steel_Ultimate.InnerXml = concCodeUlt.ToString()
        APEX.AppendChild(iShear_Steel_Ultimate)

        ' The Code group holds only the codeName entry.
        Dim Code As XmlElement = ob.CreateElement("Code")
        Settings.AppendChild(Code)

        Dim iCode_NamePoint As XmlElement = ob.CreateElement("ImportantPoint_Code_Name")
        iCode_NamePoint.InnerXml = codeName
        Code.AppendChild(iCode_NamePoint)

        ' Save the resulting XML document.
        Try
            ' Any save error is discarded without a message, so a failed write leaves no sign to
            ' the user.
            ob.Save(SettingsFilePath)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the start values that ReadSettingsFromFile keeps for anything missing from the file;
    ''' codeName is the one persisted field it leaves unchanged.
    ''' </summary>
    Private Sub SetDefaultValues()

        ' Default logo reference; AssignValuesToEnvironment hands it to
        ' FRM_Reports.defaultLogoFile.
        logoFile = "Logos.DeepEx_Logo.png"
        companyName = "το όνομά σας"
        engineerName = "το όνομά σας"
        languageId = BinaryResources.GetInt(1)
        'units
        unitSystem = BinaryResources.GetInt(0)

        ' Booleans are built by comparing a BinaryResources integer with zero.
        circleShow = BinaryResources.GetInt(1) <> 0
        circleSize = BinaryResources.GetInt(16)
        allTheSame = BinaryResources.GetInt(0) <> 0
        markerShow = BinaryResources.GetInt(1) <> 0
        markerSize = BinaryResources.GetInt(3)
        ' The diagram types set here are the ones applied to every design section after a load,
        ' because the file does not store them.
        stackDiagramsTypeL = BinaryResources.GetInt(1)
        stackDiagramsTypeR = BinaryResources.GetInt(1)
        sizeStandard = BinaryResources.GetInt(0)

        negativeYValues = BinaryResources.GetInt(0) <> 0
        showPorePressure = BinaryResources.GetInt(0) <> 0
        showPyFiles = BinaryResources.GetInt(0) <> 0
        selectString = BinaryResources.GetInt(0) <> 0
        secondaryString = BinaryResources.GetInt(0) <> 0
        showPysFiles = BinaryResources.GetInt(0) <> 0
        ' Fonts are rebuilt here as well as at start-up, so a second load starts again from the
        ' default fonts.
        lineFont = New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(7), CType(BinaryResources.GetInt(1), FontStyle))
        textFont = New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(5), CType(BinaryResources.GetInt(1), FontStyle))
        nameFont = New Font(FontFamily.GenericSansSerif, BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(1), FontStyle))

        tendonOnTension = BinaryResources.GetInt(0) <> 0
        planeRupture = BinaryResources.GetInt(0) <> 0
        slipAnchoring = BinaryResources.GetInt(0) <> 0
        showOnlyCodedNails = BinaryResources.GetInt(0) <> 0
        beamsShow = BinaryResources.GetInt(0) <> 0
        ' beamsValue starts empty, so a Beams element without the ImportantPoint_Code_Name
        ' attribute writes back an empty attribute.
        beamsValue = ""
        layerDisplayMode = BinaryResources.GetInt(0)

        layerShowPositive = BinaryResources.GetInt(0) <> 0
        layerShowNegative = BinaryResources.GetInt(0) <> 0

        pressureForceValue = BinaryResources.GetInt(0)
        pointShape = BinaryResources.GetInt(0)
        numberStyle = BinaryResources.GetInt(0)
        combinedSteelCheck = BinaryResources.GetInt(0)
        steelCodeIndex = BinaryResources.GetInt(1)
        concCodeIndex = BinaryResources.GetInt(1)
        steelCodeAll = BinaryResources.GetInt(1)
        ' steelCodeUlt is the only code index whose default comes from BinaryResources.GetInt(3).
        steelCodeUlt = BinaryResources.GetInt(3)
        concCodeAll = BinaryResources.GetInt(1)
        concCodeUlt = BinaryResources.GetInt(1)

    End Sub

    ''' <summary>
    ''' Copies the live program state into the fields so WriteSettingsToFile can serialise it, and
    ''' turns ground-layer and diagram settings back into the three integer codes.
    ''' </summary>
    Private Sub ReadValuesFromEnvironment()

        logoFile = HelixPile.FRM_Reports.defaultLogoFile
        companyName = UnitConversions.CompanyName
        engineerName = UnitConversions.AuthorName
        ' The language is taken from ActiveModel.id, the counterpart of the GetLanguageById call
        ' in AssignValuesToEnvironment.
        languageId = UnitConversions.ActiveModel.id
        'units
        unitSystem = CountryLookup.GeneralInfo().UnitSystem

        circleShow = UnitConversions.AllowEmptyInput
        circleSize = UnitConversions.ActiveProjectIndex
        ' Section values come from the section at UnitConversions.SelectedLoadCase; these lines
        ' are outside any Try, so an invalid index throws out of the method and no file is
        ' written.
        allTheSame = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Auto_SoikKo_Paratie
        stackDiagramsTypeL = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeL
        stackDiagramsTypeR = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeR
        sizeStandard = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard
        steelCodeAll = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeALL
        steelCodeUlt = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT
        concCodeAll = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportConcCodeALL
        concCodeUlt = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).MySupportConcCodeULT
        concCodeIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ConcCodeIndex
        steelCodeIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SteelCodeIndex

        ' The UnitConversions flags pair with the fields exactly as AssignValuesToEnvironment sets
        ' them, so the two lists must change together.
        negativeYValues = UnitConversions.AllowOverwrite
        showPorePressure = UnitConversions.HasChanges
        selectString = UnitConversions.HasUnsavedChanges
        secondaryString = UnitConversions.ShowMeshNodes
        showPysFiles = UnitConversions.ShowHingeSymbols
        lineFont = UnitConversions.TitleFont
        textFont = UnitConversions.LabelFont
        nameFont = UnitConversions.ValueFont

        Dim index As Integer
        Dim Pressure_Force_ValueNails As Integer
        Dim Point_shape As Integer
        Dim valueShown As Boolean
        Dim labelShown As Boolean
        Dim Number_Style As Integer
        Dim CAscape_Pressure_Force_Compression As Integer

        ' If reading the ground layer fails, both layerDisplayMode and pressureForceValue keep
        ' their previous values.
        Try
            Pressure_Force_ValueNails = BinaryResources.GetInt(1)
            layerDisplayMode = UnitConversions.GroundLayers(BinaryResources.GetInt(19)).Priority
            ' Maps the layer's Priority to a code: 0 gives BinaryResources.GetInt(1), 2 gives
            ' GetInt(0), 3 gives GetInt(3); any other Priority keeps the GetInt(1) start value.
            Select Case UnitConversions.GroundLayers(BinaryResources.GetInt(19)).Priority
                Case 0
                    Pressure_Force_ValueNails = BinaryResources.GetInt(1)
                Case 2
                    Pressure_Force_ValueNails = BinaryResources.GetInt(0)
                Case 3
                    Pressure_Force_ValueNails = BinaryResources.GetInt(3)
            End Select
            pressureForceValue = Pressure_Force_ValueNails
        Catch ex As Exception
        End Try

        ' Read outside any Try, so a failing GroundLayers lookup here ends the method.
        index = BinaryResources.GetInt(1)
        layerShowPositive = UnitConversions.GroundLayers(index).FillArea
        layerShowNegative = UnitConversions.GroundLayers(index).ShowBars

        ' labelShown and valueShown start False; if this read fails they stay False and the chain
        ' below runs on those values.
        Try
            index = BinaryResources.GetInt(1)
            labelShown = UnitConversions.GroundLayers(index).FillArea
            valueShown = UnitConversions.GroundLayers(index).ShowBars
        Catch ex As Exception
        End Try

        Point_shape = BinaryResources.GetInt(1)

        ' Each flag is turned into 1 or 0 and compared with BinaryResources.GetInt(1); both flags
        ' True gives GetInt(3), and a state no branch matches keeps the GetInt(1) start value.
        If labelShown And valueShown Then
            Point_shape = BinaryResources.GetInt(3)
        ElseIf labelShown And If(valueShown, 1, 0) = BinaryResources.GetInt(1) Then
            Point_shape = BinaryResources.GetInt(2)
        ElseIf If(labelShown, 1, 0) = BinaryResources.GetInt(1) And If(valueShown, 1, 0) = BinaryResources.GetInt(1) Then
            Point_shape = BinaryResources.GetInt(1)
        ElseIf If(labelShown, 1, 0) = BinaryResources.GetInt(1) And valueShown Then
            Point_shape = BinaryResources.GetInt(0)
        End If
        pointShape = Point_shape

        ' Point_shape is reused as the result for numberStyle and starts again at
        ' BinaryResources.GetInt(1).
        Point_shape = BinaryResources.GetInt(1)

        ' If the section lookup fails, both locals keep their Integer default of 0.
        Try
            Number_Style = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeL
            CAscape_Pressure_Force_Compression = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).StackDiagramsTypeR
        Catch ex As Exception
        End Try

        ' Maps the diagram pair to a code: (-1, GetInt(0)) gives GetInt(0), (-1, -1) gives
        ' GetInt(3), (GetInt(0), GetInt(0)) gives GetInt(2), (GetInt(1), GetInt(1)) gives
        ' GetInt(15); other pairs keep GetInt(1).
        If Number_Style = -1 And CAscape_Pressure_Force_Compression = BinaryResources.GetInt(0) Then
            Point_shape = BinaryResources.GetInt(0)
        ElseIf Number_Style = -1 And CAscape_Pressure_Force_Compression = -1 Then
            Point_shape = BinaryResources.GetInt(3)
        ElseIf Number_Style = BinaryResources.GetInt(0) And CAscape_Pressure_Force_Compression = BinaryResources.GetInt(0) Then
            Point_shape = BinaryResources.GetInt(2)
        ElseIf Number_Style = BinaryResources.GetInt(1) And CAscape_Pressure_Force_Compression = BinaryResources.GetInt(1) Then
            Point_shape = BinaryResources.GetInt(15)
        End If

        numberStyle = Point_shape

    End Sub

    ''' <summary>
    ''' Pushes the fields into the program: general info, every design section, display flags and
    ''' fonts, then decodes the three integer codes into ground-layer and diagram settings;
    ''' ReadPreviousUserSettings decides whether the stored unit system replaces the current one.
    ''' </summary>
    Private Sub AssignValuesToEnvironment(ByVal ReadPreviousUserSettings As Boolean)

        HelixPile.FRM_Reports.defaultLogoFile = logoFile
        UnitConversions.CompanyName = companyName
        UnitConversions.AuthorName = engineerName
        ' The same language id feeds StageCount and the language looked up through the registry.
        UnitConversions.StageCount = languageId
        UnitConversions.ActiveModel = FormLocalizer.LanguageRegistry.GetLanguageById(languageId)
        ' The unit system is applied only when the caller asks for the previous user settings;
        ' otherwise the project keeps its current units.
        If ReadPreviousUserSettings Then
            'units
            CountryLookup.Project3D.GeneralInfo.UnitSystem = unitSystem
        End If
        ' Company and engineer are copied from the UnitConversions values set just above, not from
        ' the fields directly.
        CountryLookup.Project3D.GeneralInfo.Company = UnitConversions.CompanyName
        CountryLookup.Project3D.GeneralInfo.Engineer = UnitConversions.AuthorName
        Dim index As Integer
        Dim Pressure_Force_ValueNails As Integer
        Dim Unit_system_Positieve_Pressure_Force As Integer
        Dim Type_Number_Positieve_Pressure_Force As Integer
        Dim Type_Capital_Positieve_Pressure_Force As Boolean
        Dim Type_Capital_Negative_Pressure_Force As Boolean
        Dim Number_Style As Integer
        Dim CAscape_Pressure_Force_Compression As Integer

        ' Resets the general project info for the stored unit system, only when previous settings
        ' are requested.
        If ReadPreviousUserSettings Then
            ProjectInfoHelper.ResetProjectInfo(CountryLookup.GeneralInfo(), unitSystem)
        End If

        UnitConversions.AllowEmptyInput = circleShow
        UnitConversions.ActiveProjectIndex = circleSize
        ' Walks DesignSections from index BinaryResources.GetInt(1) up to its upper bound in
        ' dimension BinaryResources.GetInt(1), giving each section the same values.
        For index = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            CountryLookup.Project3D.DesignSections(index).ProjectInfo.Company = UnitConversions.CompanyName
            CountryLookup.Project3D.DesignSections(index).ProjectInfo.Engineer = UnitConversions.AuthorName
            CountryLookup.Project3D.DesignSections(index).ProjectInfo.Company = UnitConversions.CompanyName
            CountryLookup.Project3D.DesignSections(index).ProjectInfo.Engineer = UnitConversions.AuthorName
            If ReadPreviousUserSettings Then
                CountryLookup.Project3D.DesignSections(index).ProjectInfo.UnitSystem = unitSystem
                CountryLookup.Project3D.DesignSections(index).ProjectInfo.UnitSystem = unitSystem
                ProjectInfoHelper.ResetProjectInfo(CountryLookup.Project3D.DesignSections(index).ProjectInfo, unitSystem)
                ProjectInfoHelper.ResetProjectInfo(CountryLookup.Project3D.DesignSections(index).ProjectInfo, unitSystem)
            End If
            ' Values that ReadValuesFromEnvironment took from the selected section alone are
            ' written to every section here, so after a save and reload all sections share them.
            CountryLookup.Project3D.DesignSections(index).Auto_SoikKo_Paratie = allTheSame
            ' The diagram types set here can be replaced further down when numberStyle is above
            ' BinaryResources.GetInt(1).
            CountryLookup.Project3D.DesignSections(index).StackDiagramsTypeL = stackDiagramsTypeL
            CountryLookup.Project3D.DesignSections(index).StackDiagramsTypeR = stackDiagramsTypeR
            CountryLookup.Project3D.DesignSections(index).MySupportConcCodeALL = concCodeAll
            CountryLookup.Project3D.DesignSections(index).MySupportConcCodeULT = concCodeUlt
            CountryLookup.Project3D.DesignSections(index).MySupportSteelCodeALL = steelCodeAll
            CountryLookup.Project3D.DesignSections(index).MySupportSteelCodeULT = steelCodeUlt
            CountryLookup.Project3D.DesignSections(index).ConcCodeIndex = concCodeIndex
            CountryLookup.Project3D.DesignSections(index).SteelCodeIndex = steelCodeIndex
        Next

        ' The UnitConversions flags pair with the fields exactly as ReadValuesFromEnvironment
        ' reads them.
        UnitConversions.AllowOverwrite = negativeYValues
        UnitConversions.HasChanges = showPorePressure
        UnitConversions.HasUnsavedChanges = selectString
        UnitConversions.ShowMeshNodes = secondaryString
        UnitConversions.ShowHingeSymbols = showPysFiles
        UnitConversions.TitleFont = lineFont
        UnitConversions.LabelFont = textFont
        UnitConversions.ValueFont = nameFont

        Unit_system_Positieve_Pressure_Force = layerDisplayMode

        ' The Try block below sets Priority on this same layer again, and its value is the one
        ' left in place.
        UnitConversions.GroundLayers(BinaryResources.GetInt(19)).Priority = Unit_system_Positieve_Pressure_Force

        ' The pointShape block further down writes FillArea and ShowBars again on the same index
        ' expression, so its values are the ones left in place.
        index = BinaryResources.GetInt(1)
        UnitConversions.GroundLayers(index).FillArea = layerShowPositive
        UnitConversions.GroundLayers(index).ShowBars = layerShowNegative

        Pressure_Force_ValueNails = pressureForceValue

        ' Locals not set by the Select keep their defaults (0 and False), which is what a code
        ' other than 0, 1 or 2 applies to both layers.
        Try

            ' Code 0 gives Priority GetInt(1) with FillArea from GetInt(1) <> 0; codes 1 and 2
            ' give Priority GetInt(3) and GetInt(2) with FillArea from GetInt(0) <> 0.
            Select Case Pressure_Force_ValueNails
                Case 0
                    Type_Number_Positieve_Pressure_Force = BinaryResources.GetInt(1)
                    Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(1) <> 0
                Case 1
                    Type_Number_Positieve_Pressure_Force = BinaryResources.GetInt(3)
                    Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(0) <> 0
                Case 2
                    Type_Number_Positieve_Pressure_Force = BinaryResources.GetInt(2)
                    Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(0) <> 0
            End Select

            index = BinaryResources.GetInt(19)
            UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
            UnitConversions.GroundLayers(index).ShowBars = BinaryResources.GetInt(1) <> 0
            UnitConversions.GroundLayers(index).Smooth = BinaryResources.GetInt(1) <> 0
            UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force
            ' The brush colour keeps its RGB and takes alpha from
            ' CInt(UnitConversions.CutoffDepth); CInt rounds half to even, e.g. 127.5 becomes 128,
            ' and Color.FromArgb throws ArgumentException outside 0 to 255, which this Try
            ' absorbs.
            UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.LightGreen)
            UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
            UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

            ' The second layer gets the same flags and priority as the first, with a different
            ' base colour.
            index = BinaryResources.GetInt(20)
            UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
            UnitConversions.GroundLayers(index).ShowBars = BinaryResources.GetInt(1) <> 0
            UnitConversions.GroundLayers(index).Smooth = BinaryResources.GetInt(1) <> 0
            UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force
            UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.DarkCyan)
            UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
            UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        Catch ex As Exception
        End Try

        ' pointShape codes 0 to 3 set the fill and bar flags; a code outside that range leaves
        ' FillArea with the value chosen in the pressureForceValue block and ShowBars with its
        ' False default.
        Pressure_Force_ValueNails = pointShape

        Select Case Pressure_Force_ValueNails
            Case 0
                Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(1) <> 0
                Type_Capital_Negative_Pressure_Force = BinaryResources.GetInt(1) <> 0
            Case 1
                Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(1) <> 0
                Type_Capital_Negative_Pressure_Force = BinaryResources.GetInt(0) <> 0
            Case 2
                Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(0) <> 0
                Type_Capital_Negative_Pressure_Force = BinaryResources.GetInt(0) <> 0
            Case 3
                Type_Capital_Positieve_Pressure_Force = BinaryResources.GetInt(0) <> 0
                Type_Capital_Negative_Pressure_Force = BinaryResources.GetInt(1) <> 0
        End Select

        ' All six layers below get the same priority, BinaryResources.GetInt(3), whatever the
        ' code.
        Type_Number_Positieve_Pressure_Force = BinaryResources.GetInt(3)

        ' The six layers below share the flags but each gets its own base colour; these blocks are
        ' outside any Try, so an alpha outside 0 to 255 throws out of the method.
        index = BinaryResources.GetInt(1)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.Yellow)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force


        index = BinaryResources.GetInt(0)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.Brown)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        index = BinaryResources.GetInt(3)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.Olive)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        index = BinaryResources.GetInt(17)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.LightBlue)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        index = BinaryResources.GetInt(18)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.Orange)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        ' The last layer uses index BinaryResources.GetInt(69) and the base colour Silver.
        index = BinaryResources.GetInt(69)
        UnitConversions.GroundLayers(index).FillArea = Type_Capital_Positieve_Pressure_Force
        UnitConversions.GroundLayers(index).ShowBars = Type_Capital_Negative_Pressure_Force
        UnitConversions.GroundLayers(index).FillBrush = New SolidBrush(Color.Silver)
        UnitConversions.GroundLayers(index).FillBrush.Color = Color.FromArgb(CInt(UnitConversions.CutoffDepth), UnitConversions.GroundLayers(index).FillBrush.Color.R, UnitConversions.GroundLayers(index).FillBrush.Color.G, UnitConversions.GroundLayers(index).FillBrush.Color.B)
        UnitConversions.GroundLayers(index).Priority = Type_Number_Positieve_Pressure_Force

        ' numberStyle is decoded into the two diagram types.
        Pressure_Force_ValueNails = numberStyle

        ' The case is the code minus BinaryResources.GetInt(0); unmatched values leave both locals
        ' at 0.
        Select Case Pressure_Force_ValueNails - BinaryResources.GetInt(0)
            Case 0
                Number_Style = -1
                CAscape_Pressure_Force_Compression = BinaryResources.GetInt(0)
            Case 1
                Number_Style = -1
                CAscape_Pressure_Force_Compression = -1
            Case 2
                Number_Style = BinaryResources.GetInt(0)
                CAscape_Pressure_Force_Compression = BinaryResources.GetInt(0)
            Case 3
                Number_Style = BinaryResources.GetInt(1)
                CAscape_Pressure_Force_Compression = BinaryResources.GetInt(1)
        End Select
        Try

            ' Only codes above BinaryResources.GetInt(1) change the diagram types; lower codes
            ' leave the stackDiagramsTypeL and stackDiagramsTypeR values set in the first section
            ' loop.
            If Pressure_Force_ValueNails > BinaryResources.GetInt(1) Then

                ' Same section range as the first loop; any failure here is discarded, leaving the
                ' sections already updated as they are.
                For index = BinaryResources.GetInt(1) To CountryLookup.Project3D.DesignSections.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    CountryLookup.Project3D.DesignSections(index).StackDiagramsTypeL = Number_Style
                    CountryLookup.Project3D.DesignSections(index).StackDiagramsTypeR = CAscape_Pressure_Force_Compression
                Next
            End If
        Catch ex As Exception
        End Try


    End Sub


End Module
