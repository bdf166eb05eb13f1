' Lays out chart header boxes as rectangles holding positioned text cells, and moves, scales,
' copies and saves them. Each Set… preset sets the HeaderBox's Bounds, then appends AdjustableText
' cells, either a fixed label from TextDecoder or a data cell chosen by TextType and DataSelector.
' Bounds and the Cells list are the state that every member shares. WriteToXML and ReadXML
' round-trip that state under matching element names, and Clone, Move and Rescale work on the same
' Bounds and Cells. Presets only append, so running a preset after ReadXML, or running two
' presets, leaves the box holding both sets of cells.
Partial Friend Module BoreholeChartHelpers
    Partial Public Class HeaderBox

        ''' <summary>
        ''' Sets the box size and position, then adds two cells on the first row: a fixed label,
        ''' then a data cell to its right. Cells is never cleared here.
        ''' </summary>
        Public Sub SetTriaxialSampleHeight()
            ' All geometry is read from the BinaryResources table. Nothing is computed from other
            ' fields, so changing the layout means changing which entries are read.
            Bounds.Width = BinaryResources.GetInt(435)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(68)
            Bounds.X = BinaryResources.GetInt(435)

            Dim TmpFont As Font
            Dim TmpAdjText As AdjustableText

            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            ' The constructor stores this new Font as the cell's MyFont, in place of the field's
            ' default font. Each cell therefore owns a separate Font object.
            TmpAdjText = New AdjustableText(TmpFont)
            ' A label cell sets only Text, X and Y. Its Width and Height keep their -1 default,
            ' and Flags keeps its default.
            TmpAdjText.Text = TextDecoder.Decode("", 62193)
            TmpAdjText.X = BinaryResources.GetInt(16)
            TmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(TmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            TmpAdjText = New AdjustableText(TmpFont)
            ' This data cell gets an empty-string Text. Data cells in the other presets leave Text
            ' as Nothing, so code reading Text may see either value.
            TmpAdjText.Text = ""
            TmpAdjText.TextType = BinaryResources.GetInt(76)
            TmpAdjText.DataSelector = BinaryResources.GetInt(28)
            TmpAdjText.X = BinaryResources.GetInt(38)
            TmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(TmpAdjText)
        End Sub
        ''' <summary>
        ''' Builds three cells on the first row: a label, a sized data cell, then a second fixed
        ''' label placed further right.
        ''' </summary>
        Public Sub SetWaterContentGeotest()
            'Position
            Bounds.Width = BinaryResources.GetInt(788)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(259)
            Bounds.X = BinaryResources.GetInt(1)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText
            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 60942)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)


            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            ' Unlike label cells, data cells here set TextType, DataSelector, Width, Height and
            ' Flags explicitly.
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(71)
            tmpAdjText.X = BinaryResources.GetInt(38)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(435)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 61190)
            tmpAdjText.X = BinaryResources.GetInt(1547)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' Uses the same layout as SetWaterContentGeotest but a different Y and DataSelector. Its
        ''' third cell is picked by TextType, not by fixed Text.
        ''' </summary>
        Public Sub SetDryDensityGeotestBottomLeft()
            'Position
            Bounds.Width = BinaryResources.GetInt(788)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(321)
            Bounds.X = BinaryResources.GetInt(1)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText

            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 61999)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)


            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(68)
            tmpAdjText.X = BinaryResources.GetInt(38)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(435)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            ' No DataSelector is set on this cell, so it stays at the Integer default of 0.
            tmpAdjText.TextType = BinaryResources.GetInt(78)
            tmpAdjText.X = BinaryResources.GetInt(1547)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' The right-hand presets all read Bounds.X and Width from the same entries and differ only
        ''' in Y, labels and DataSelector. Their data cells use different X and Width entries from
        ''' the left-hand presets.
        ''' </summary>
        Public Sub SetShearStrengthGeotestBottomRight()
            'Position
            Bounds.Width = BinaryResources.GetInt(812)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(1)
            Bounds.X = BinaryResources.GetInt(788)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText
            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 59891)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(27)
            tmpAdjText.X = BinaryResources.GetInt(435)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(1530)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            ' Same pattern as the third cell in SetDryDensityGeotestBottomLeft: only TextType and
            ' position are set, and DataSelector stays 0.
            tmpAdjText.TextType = BinaryResources.GetInt(82)
            tmpAdjText.X = BinaryResources.GetInt(65)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' Same geometry as SetShearStrengthGeotestBottomRight apart from Y and DataSelector, but
        ''' the third cell is a fixed decoded label instead of a TextType cell.
        ''' </summary>
        Public Sub SetStrainAtFailureGeotestBottomRight()
            'Position
            Bounds.Width = BinaryResources.GetInt(812)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(68)
            Bounds.X = BinaryResources.GetInt(788)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText
            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 62559)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(66)
            tmpAdjText.X = BinaryResources.GetInt(435)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(1530)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 58527)
            tmpAdjText.X = BinaryResources.GetInt(65)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' Mirrors SetShearStrengthGeotestBottomRight, including a TextType-only third cell. Only
        ''' Bounds.Y, the label and DataSelector differ.
        ''' </summary>
        Public Sub SetConfiningPressureGeotestBottomRight()
            'Position
            Bounds.Width = BinaryResources.GetInt(812)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(259)
            Bounds.X = BinaryResources.GetInt(788)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText
            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 62874)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(28)
            tmpAdjText.X = BinaryResources.GetInt(435)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(1530)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(82)
            tmpAdjText.X = BinaryResources.GetInt(65)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' Adds just two cells: a label and a data cell. The data cell's X and Width come from
        ''' different entries than in the other right-hand presets.
        ''' </summary>
        Public Sub SetVoidRatioGeotestBottomRight()
            'Position
            Bounds.Width = BinaryResources.GetInt(812)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(305)
            Bounds.X = BinaryResources.GetInt(788)

            'AdjustableTexts
            Dim TmpFont As Font
            Dim tmpAdjText As AdjustableText
            'First row
            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.Text = TextDecoder.Decode("", 62750)
            tmpAdjText.X = BinaryResources.GetInt(16)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            Me.Cells.Add(tmpAdjText)

            TmpFont = New Font("Arial", BinaryResources.GetFloat(14))
            tmpAdjText = New AdjustableText(TmpFont)
            tmpAdjText.TextType = BinaryResources.GetInt(75)
            tmpAdjText.DataSelector = BinaryResources.GetInt(172)
            tmpAdjText.X = BinaryResources.GetInt(41)
            tmpAdjText.Height = BinaryResources.GetInt(14)
            tmpAdjText.Y = BinaryResources.GetInt(2)
            tmpAdjText.Width = BinaryResources.GetInt(373)
            tmpAdjText.Flags = BinaryResources.GetInt(3)
            Me.Cells.Add(tmpAdjText)

        End Sub
        ''' <summary>
        ''' Shifts only Bounds and leaves every cell's X and Y unchanged. The ByRef arguments are
        ''' read but not written back.
        ''' </summary>
        Public Sub Move(ByRef dx As Integer, ByRef dy As Integer)
            Bounds.X += dx
            Bounds.Y += dy
        End Sub
        ''' <summary>
        ''' Writes one HeaderBox element with an ID attribute: first the box's scalar fields as
        ''' child elements, then one element per cell from the cell's own WriteToXML.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("HeaderBox")
            w.WriteAttributeString("ID", ID)

            ' WriteElementString takes strings, so numeric and Boolean values are converted to
            ' text implicitly by Visual Basic.
            w.WriteElementString("X", Bounds.X)
            w.WriteElementString("Y", Bounds.Y)
            w.WriteElementString("Width", Bounds.Width)
            w.WriteElementString("Height", Bounds.Height)
            w.WriteElementString("Placement", Placement)
            ' The last three element names differ from the field names: IsEnabled, FirstColumn and
            ' SecondColumn are stored as UseCustomAreaToDrawPicture, CustomLeft and CustomTop.
            ' ReadXML maps those names back, so renaming one side alone breaks loading.
            w.WriteElementString("UseCustomAreaToDrawPicture", IsEnabled)
            w.WriteElementString("CustomLeft", FirstColumn)
            w.WriteElementString("CustomTop", SecondColumn)
            w.WriteElementString("OnPrintVersionOnly", OnPrintVersionOnly)
            ' id1 grows by BinaryResources.GetInt(0) before each cell is written. The first cell
            ' gets -1 plus that value, and each later cell one more step of it.
            Dim id1 As Integer = -1
            For Each t As AdjustableText In Cells
                id1 += BinaryResources.GetInt(0)
                t.WriteToXML(w, id1)
            Next
            ' Closing the element after the loop nests all cell elements inside this HeaderBox
            ' element.
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a HeaderBox element as written by WriteToXML.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            ' Clearing first makes loaded cells replace any cells a preset added. Bounds and the
            ' other scalar fields are not reset, so an element absent from the XML keeps the box's
            ' current value.
            Me.Cells.Clear()

            For Each n As Xml.XmlNode In nodes
                Dim ss As String = n.LocalName
                ' Nodes are matched by exact LocalName, so their order does not matter and unknown
                ' names are skipped. If a scalar element repeats, the last one wins, while each
                ' AdjustableText element adds another cell. Text is converted implicitly to each
                ' field's type.
                Select Case ss
                    Case "X" : Bounds.X = n.InnerText
                    Case "Y" : Bounds.Y = n.InnerText
                    Case "Width" : Bounds.Width = n.InnerText
                    Case "Height" : Bounds.Height = n.InnerText
                    Case "Placement" : Placement = n.InnerText
                    Case "UseCustomAreaToDrawPicture" : IsEnabled = n.InnerText
                    Case "CustomLeft" : FirstColumn = n.InnerText
                    Case "CustomTop" : SecondColumn = n.InnerText
                    Case "OnPrintVersionOnly" : OnPrintVersionOnly = n.InnerText
                    Case "AdjustableText"
                        ' The parameterless constructor keeps the default Arial font until the
                        ' cell's own ReadXML fills in its fields from the child nodes.
                        Dim tmpAdjT As New AdjustableText
                        tmpAdjT.ReadXML(n.ChildNodes)
                        Me.Cells.Add(tmpAdjT)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Builds a new HeaderBox with the same scalar fields and a separate copy of every cell.
        ''' </summary>
        Public Function CLone() As HeaderBox
            Dim newBox As New HeaderBox
            ' Bounds is copied by assignment, not rebuilt field by field.
            newBox.Bounds = Me.Bounds
            newBox.Placement = Placement
            newBox.IsEnabled = IsEnabled
            newBox.OnPrintVersionOnly = OnPrintVersionOnly
            newBox.FirstColumn = FirstColumn
            newBox.SecondColumn = SecondColumn
            ' Each cell goes through AdjustableText.Clone, so editing the copy's cells or fonts
            ' leaves the original box unchanged.
            For Each t As AdjustableText In Cells
                newBox.Cells.Add(t.Clone)
            Next
            Return newBox
        End Function
        ''' <summary>
        ''' Multiplies the box's horizontal values by ScX and vertical values by ScY, then rescales
        ''' each cell. For example, with ScX = 2, X = 10 and Width = 100 become 20 and 200.
        ''' </summary>
        Public Sub Rescale(ByRef ScX As Double, ByRef ScY As Double, ByVal Zoomfactor As Boolean)
            'Scale the whole HeaderBox
            Bounds.X *= ScX
            Bounds.Width *= ScX
            Bounds.Y *= ScY
            Bounds.Height *= ScY
            ' Zoomfactor is passed unchanged to each cell's Rescale, which decides how to use it.
            For Each t As AdjustableText In Me.Cells
                t.Rescale(ScX, ScY, Zoomfactor)
            Next
        End Sub
    End Class

    Partial Public Class AdjustableText
        'Class describing a box with adjustable text
        Public Text As String
        ''' <summary>
        ''' Presets set TextType and DataSelector only on cells without fixed Text, so together
        ''' these two fields pick what a data cell shows.
        ''' </summary>
        Public TextType As Integer
        Public DataSelector As Integer
        Public ExtraValue As Integer
        Public Margin As Integer
        Public X, Y As Integer
        ''' <summary>
        ''' Width and Height start at -1. Presets set them only on data cells, so label cells keep
        ''' -1.
        ''' </summary>
        Public Width As Integer = -1
        Public Height As Integer = -1
        ''' <summary>
        ''' This initializer runs for every instance, including New(newFont), which then replaces
        ''' this font with the one passed in.
        ''' </summary>
        Public MyFont As New Font("Arial", BinaryResources.GetFloat(14))
        ''' <summary>
        ''' Flags and VerticalAlignment default to values from the BinaryResources table. Data cells
        ''' in the presets set Flags again explicitly.
        ''' </summary>
        Public Flags As Integer = BinaryResources.GetInt(1)
        Public VerticalAlignment As Integer = BinaryResources.GetInt(1)

        ''' <summary>
        ''' Integer codes 0 to 37, one per name. Code37Alias has the same value as Code37, so code
        ''' comparing against them cannot tell the two apart.
        ''' </summary>
        Public Const Code0 As Integer = 0
        Public Const BoreholeName As Integer = 1
        Public Const Code2 As Integer = 2
        Public Const Code3 As Integer = 3
        Public Const CheckedByName As Integer = 4
        Public Const Code5 As Integer = 5
        Public Const Code6 As Integer = 6
        Public Const Code7 As Integer = 7
        Public Const Code8 As Integer = 8
        Public Const Code9 As Integer = 9
        Public Const Code10 As Integer = 10
        Public Const Code11 As Integer = 11
        Public Const Code12 As Integer = 12
        Public Const Code13 As Integer = 13
        Public Const Code14 As Integer = 14
        Public Const Code15 As Integer = 15
        Public Const Code16 As Integer = 16
        Public Const Code17 As Integer = 17
        Public Const Code18 As Integer = 18
        Public Const Code19 As Integer = 19
        Public Const Code20 As Integer = 20
        Public Const Code21 As Integer = 21
        Public Const Code22 As Integer = 22
        Public Const Code23 As Integer = 23
        Public Const Code24 As Integer = 24
        Public Const Code25 As Integer = 25
        Public Const Code26 As Integer = 26
        Public Const Code27 As Integer = 27
        Public Const Code28 As Integer = 28
        Public Const Code29 As Integer = 29
        Public Const Code30 As Integer = 30
        Public Const Code31 As Integer = 31
        Public Const Code32 As Integer = 32
        Public Const Code33 As Integer = 33
        Public Const Code34 As Integer = 34
        Public Const Code35 As Integer = 35
        Public Const Code36 As Integer = 36
        Public Const Code37 As Integer = 37
        Public Const Code37Alias As Integer = 37
        ''' <summary>
        ''' Integer codes 0 to 18. DefaultFlag holds the value 1 between Mode0 and Mode2, and
        ''' Mode18Alias shares the value 18 with Mode18.
        ''' </summary>
        Public Const Mode0 As Integer = 0
        Public Const DefaultFlag As Integer = 1
        Public Const Mode2 As Integer = 2
        Public Const Mode3 As Integer = 3
        Public Const Mode4 As Integer = 4
        Public Const Mode5 As Integer = 5
        Public Const Mode6 As Integer = 6
        Public Const Mode7 As Integer = 7
        Public Const Mode8 As Integer = 8
        Public Const Mode9 As Integer = 9
        Public Const Mode10 As Integer = 10
        Public Const Mode11 As Integer = 11
        Public Const Mode12 As Integer = 12
        Public Const Mode13 As Integer = 13
        Public Const Mode14 As Integer = 14
        Public Const Mode15 As Integer = 15
        Public Const Mode16 As Integer = 16
        Public Const Mode17 As Integer = 17
        Public Const Mode18 As Integer = 18
        Public Const Mode18Alias As Integer = 18
        Public Const Style0 As Integer = 0
        Public Const Style1 As Integer = 1

        ''' <summary>
        ''' Keeps all field defaults. ReadXML and Clone start from this constructor and then fill
        ''' the fields.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Keeps a reference to the caller's Font without copying it, so the caller and this cell
        ''' share that Font object.
        ''' </summary>
        Public Sub New(ByRef newFont As Font)
            MyFont = newFont
        End Sub
        ''' <summary>
        ''' Copies every field declared in this class into a new instance, giving it its own font.
        ''' </summary>
        Public Function Clone() As AdjustableText
            Dim newAdjT As New AdjustableText

            newAdjT.Text = Me.Text
            newAdjT.TextType = Me.TextType
            newAdjT.DataSelector = DataSelector
            newAdjT.ExtraValue = ExtraValue
            newAdjT.Margin = Margin
            newAdjT.X = X
            newAdjT.Y = Y
            newAdjT.Width = Me.Width
            newAdjT.Height = Me.Height
            ' Font.Clone returns an Object, which is converted implicitly here. The copy owns a
            ' distinct Font, so disposing one cell's font does not affect the other.
            newAdjT.MyFont = Me.MyFont.Clone
            newAdjT.Flags = Flags
            newAdjT.VerticalAlignment = Me.VerticalAlignment

            Return newAdjT
        End Function
    End Class

End Module
