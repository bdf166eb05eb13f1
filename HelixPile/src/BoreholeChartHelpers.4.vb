Partial Module BoreholeChartHelpers
    Partial Public Class BoreholeColumn
        'The font of the column actually is the font for the data and the general children items.

        Public Sub ReadXML(ByRef tk As Xml.XmlNodeList)
            ' Both lists are emptied first, so loading into an existing column replaces its
            ' sub-item types and axis settings instead of appending to them. Scalar fields whose
            ' element is absent keep their current values.
            SubItemType.Clear()
            AxisSettings.Clear()
            ' Children are matched by local name, and names with no case are ignored. Each value
            ' is taken from InnerText and converted to the field's type, so a non-numeric value
            ' for a numeric field throws out of this method.
            For Each t As Xml.XmlNode In tk
                Select Case t.LocalName
                    Case "Type"
                        Type = t.InnerText
                    Case "HeaderDescription"
                        HeaderDescription = t.InnerText
                    Case "Units"
                        Units = t.InnerText
                    Case "HeaderIsVertical"
                        HeaderIsVertical = t.InnerText
                    Case "TextSize"
                        ' The font is rebuilt from its current family with the new point size. The
                        ' family-and-size constructor gives a regular style, so any bold or italic
                        ' on MyFont is dropped.
                        Dim a As Integer = t.InnerText
                        MyFont = New Font(MyFont.FontFamily, a)
                    ' Elements apply in document order. A "TextSize" that comes after "myFont"
                    ' overrides the size read there, and "HeaderSize" does the same for
                    ' HeaderFont.
                    Case "HeaderFont"
                        FontFromXML(HeaderFont, t.ChildNodes)
                    Case "myFont"
                        FontFromXML(MyFont, t.ChildNodes)
                    ' Same handling as TextSize, applied to HeaderFont: the family is kept and
                    ' only the point size changes.
                    Case "HeaderSize"
                        Dim wq As Integer = t.InnerText
                        HeaderFont = New Font(HeaderFont.FontFamily, wq)
                    Case "HeaderHeight"
                        HeaderHeight = t.InnerText
                    Case "HeaderHeight2ndPage"
                        HeaderHeight2ndPage = t.InnerText
                    Case "Width"
                        Width = t.InnerText
                    Case "IsStackable"
                        IsStackable = t.InnerText
                    Case "HorizontalAlignment"
                        HorizontalAlignment = t.InnerText
                    Case "VerticalAlignment"
                        VerticalAlignment = t.InnerText
                    Case "ShowWaterTable"
                        ShowWaterTable = t.InnerText
                    Case "WaterTablePos"
                        WaterTablePos = t.InnerText
                    ' Each element appends one integer, so duplicates and document order are kept.
                    ' Order matters because ResetColumnUnits reads the entry at index 1.
                    Case "SubItemType"
                        Dim itemValue As Integer = t.InnerText
                        SubItemType.Add(itemValue)
                    Case "BoreholeColumnAxisSetting"
                        ' Each axis setting gets a fresh object filled from the element's
                        ' children, so settings never share instances.
                        Dim axisSetting As New BoreholeColumnAxisSetting
                        axisSetting.ReadFromXml(t.ChildNodes)
                        AxisSettings.Add(axisSetting)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Width is scaled by ages, and both header heights by hgages. For example, Width 120 with
        ''' ages 0.5 becomes 60, and HeaderHeight 80 with hgages 1.25 becomes 100. The arguments
        ''' themselves are not changed.
        ''' </summary>
        Public Sub Rescale(ByRef ages As Double, ByRef hgages As Double, ByRef Manual As Boolean)
            Width *= ages
            HeaderHeight *= hgages
            HeaderHeight2ndPage *= hgages
            Exit Sub
        End Sub

        ''' <summary>
        ''' Sets Units, or for type 6 the header text, from the project info, according to the
        ''' column Type. Depth and elevation columns both take Panel, and other types are left as
        ''' they are.
        ''' </summary>
        Public Sub ResetColumnUnits(ByRef hi As ProjectInfoHelper.ProjectInfo2)
            Select Case Type
                Case DepthColumn
                    Units = hi.Panel
                Case ElevationColumn
                    Units = hi.Panel
                Case ItemText
                    ' This reads the second entry of SubItemType. If the list has fewer than two
                    ' entries the lookup throws, the Try absorbs it, and Units keeps its previous
                    ' value.
                    Try
                        Select Case SubItemType(1)
                            Case 24
                                Units = hi.Thickness
                            Case 42
                                Units = hi.Coating
                            Case Else
                        End Select
                    Catch ex As Exception

                    End Try
                ' Here there is no Try, so a SubItemType with fewer than two entries raises to the
                ' caller. Example: entry 3 gives "LLB" when UnitSystem is 0 and "EL" when it is 1;
                ' entry 2 gives "Total" or "Cored" by the same rule.
                Case 6
                    Select Case SubItemType(1)
                        Case 3
                            HeaderDescription = "LLB"
                            If hi.UnitSystem > 0 Then HeaderDescription = "EL"
                        Case 2
                            HeaderDescription = "Total"
                            If hi.UnitSystem > 0 Then HeaderDescription = "Cored"
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Only geotechnical columns yield entries, and every other type returns an empty list.
        ''' Each sub-item equal to 24 adds four codes, so two such entries give eight codes, with
        ''' repeats.
        ''' </summary>
        Public Function ListOfAppicableGeoTests() As List(Of Integer)
            Dim re As New List(Of Integer)
            Select Case Type
                Case GeoTechnicalType
                    For Each t As Integer In SubItemType
                        Select Case t
                            Case 24
                                re.Add(2)
                                re.Add(GeoTechnicalType)
                                re.Add(PermeabilityTest)
                                re.Add(ShearStrengthTest)
                        End Select
                    Next
            End Select


            Return re
        End Function
        ''' <summary>
        ''' Maps a column type code to its display name. Codes not matched by any case give an empty
        ''' string.
        ''' </summary>
        Public Shared Function ReturnTypeDescription(ByRef typ As Integer) As String
            Select Case typ
                Case DepthColumn
                    Return "Depth"
                Case ElevationColumn
                    Return "Elevation"
                Case 2
                    Return "Geophysics/In Situ Testing"
                Case 3
                    Return "Horizontal Variation"
                Case 4
                    Return "Geotechnical Tests"
                Case 5
                    Return "In Situ Inst."
                Case 6
                    Return "Materials Properties"
                Case 8
                    Return "Stratigraphy"
                Case 9
                    Return "Thematic"
                Case 10
                    Return "Other"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Maps sub-type codes 0 to 24 to names. Any other code matches no case, so the function
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function ReturnSubTypeDescription(ByRef tyo As Integer) As String
            Select Case tyo
                Case 0 : Return "Cerchar Resistance"
                Case 1 : Return "Coefficient of Consolidation"
                Case 2 : Return "Compacted"
                Case 3 : Return "Compressibility"
                Case 4 : Return "Contact"
                Case 5 : Return "Direct, Between"
                Case 6 : Return "Direct Shear Strength"
                Case 7 : Return "Direct, Within"
                Case 8 : Return "Strength Tests"
                Case 9 : Return "Particle Shape & Size Analysis"
                Case 10 : Return "Coring"
                Case 11 : Return "Dry Density"
                Case 12 : Return "Driving Resistance"
                Case 13 : Return "Fracturing Condition"
                Case 14 : Return "Grain Size"
                Case 15 : Return "Groundwater"
                Case 16 : Return "Water Content"
                Case 17 : Return "Not Set"
                Case 18 : Return "Point Load Index"
                Case 19 : Return "Magnetic Polarization Severity"
                Case 20 : Return "Porosity"
                Case 21 : Return "Probing or Drilling"
                Case 22 : Return "Recovery"
                Case 23 : Return "RQD"
                Case 24 : Return "Sampling"
            End Select
        End Function
        ''' <summary>
        ''' The copy is independent. Fonts are cloned, SubItemType integers are copied one by one,
        ''' and each axis setting is cloned, so changes to either column do not reach the other. The
        ''' new column's lists must already exist, because items are added to them directly.
        ''' </summary>
        Public Function Clone() As BoreholeColumn 'return a clone of the column
            Dim Fas As New BoreholeColumn
            Fas.Type = Type
            Fas.HeaderDescription = HeaderDescription
            Fas.Units = Units
            Fas.HeaderIsVertical = HeaderIsVertical
            Fas.MyFont = MyFont.Clone
            Fas.HeaderFont = HeaderFont.Clone
            Fas.HeaderHeight = HeaderHeight
            Fas.HeaderHeight2ndPage = HeaderHeight2ndPage
            Fas.Width = Width
            Fas.IsStackable = IsStackable
            Fas.VerticalAlignment = VerticalAlignment
            Fas.HorizontalAlignment = HorizontalAlignment
            Fas.ShowWaterTable = ShowWaterTable
            Fas.WaterTablePos = WaterTablePos
            For Each t As Integer In SubItemType
                Fas.SubItemType.Add(t)
            Next
            For Each axisSetting As BoreholeColumnAxisSetting In AxisSettings
                Fas.AxisSettings.Add(axisSetting.Clone)
            Next
            Return Fas
        End Function
    End Class
    Partial Public Class HeaderBox
        ''' <summary>
        ''' Sized by the setup methods below. SetBoringName also sets X, while SetProjectTopLeft
        ''' leaves X unchanged.
        ''' </summary>
        Public Bounds As Rectangle
        ''' <summary>
        ''' Holds a placement code, compared against the constants below.
        ''' </summary>
        Public Placement As Integer
        Public Const PlacementAbove As Integer = 0
        Public Const KindOne As Integer = 1
        Public Const PlacementBottom As Integer = 2
        Public IsEnabled As Boolean
        Public OnPrintVersionOnly As Boolean

        ''' <summary>
        ''' Both column indexes start at -1 until they are assigned.
        ''' </summary>
        Public FirstColumn As Integer = -1
        Public SecondColumn As Integer = -1
        Public Cells As New List(Of AdjustableText)

        ''' <summary>
        ''' Sizes the box to 1577 by 293 and appends three cells: a fixed label, then two cells
        ''' whose TextType decides their text in ReturnText. Calling it again appends the cells a
        ''' second time.
        ''' </summary>
        Public Sub SetProjectTopLeft()

            Bounds.Width = 1577
            Bounds.Height = 293
            Dim f As New Font("Futura Bk BT", 8)
            Dim st As New AdjustableText(f)
            st.Text = "BORING LOG:"
            st.X = 16
            st.Y = 16
            Cells.Add(st)
            f = New Font("Futura Bk BT", 14, FontStyle.Regular)
            Dim boringname As New AdjustableText(f)
            boringname.Flags = 0
            boringname.X = 45
            boringname.Y = 16
            ' The width spans the box minus the 45 left offset and a 16 right margin: 1577 - 45 -
            ' 16 = 1516.
            boringname.Width = Bounds.Width - boringname.X - 16
            boringname.Height = 42
            boringname.TextType = 23
            Cells.Add(boringname)
            f = New Font("Futura Bk BT", 14)
            Dim bline As New AdjustableText(f)
            bline.Flags = 0
            bline.X = 45
            bline.Y = 73
            ' This uses boringname.X, which equals bline.X (45), so both bound cells are 1516
            ' wide.
            bline.Width = Bounds.Width - boringname.X - 16
            bline.Height = 42
            bline.TextType = 42
            Cells.Add(bline)

        End Sub
        ''' <summary>
        ''' Places the box at X 1577, directly right of the 1577-wide box from SetProjectTopLeft.
        ''' Like that method, it appends to Cells on every call.
        ''' </summary>
        Public Sub SetBoringName()
            Bounds.Width = 1589
            Bounds.Height = 293
            Bounds.X = 1577
            Dim f As New Font("Futura Md BT", 8)
            Dim st As New AdjustableText(f)
            st.Text = "BORING NAME:"
            st.X = 16
            st.Y = 16
            Cells.Add(st)
            f = New Font("Futura Md BT", 18, FontStyle.Regular)
            Dim boringname As New AdjustableText(f)
            boringname.Flags = 0
            boringname.X = 45
            boringname.Y = 16
            ' With a 21 right margin the width is 1589 - 45 - 21 = 1523, the same as the line
            ' below.
            boringname.Width = Bounds.Width - boringname.X - 21
            boringname.Height = 42
            boringname.TextType = 0
            Cells.Add(boringname)
            f = New Font("Futura Md BT", 14)
            Dim bline As New AdjustableText(f)
            bline.Flags = 3
            bline.X = 45
            bline.Y = 76
            bline.Width = Bounds.Width - boringname.X - 21
            bline.Height = 42
            bline.TextType = 73
            Cells.Add(bline)
        End Sub
    End Class
End Module
