' Lays out the fixed boxes of a borehole chart: header rows for location, dates, drilling and
' hammer details, sample and water-content columns, and boxes pinned to the page bottom. Each
' public method works on the current HeaderBox in place. It sets the box's Bounds (and, in many
' methods, Placement or OnPrintVersionOnly), then appends AdjustableText cells to Cells at offsets
' relative to that box. Nearly every size, offset, font size and code comes from a
' BinaryResources.GetInt or GetFloat lookup, so the argument is an index and not the number used.
' Bounds is set before the cells because several cell widths and heights are derived from it, and
' since Cells is never cleared, calling a method twice on one box adds a second set of cells.
Partial Module BoreholeChartHelpers
    Partial Public Class HeaderBox

        ''' <summary>
        ''' Builds one row holding two label/value pairs. The first value cell has a fixed width,
        ''' and the second stretches to the right edge of the box.
        ''' </summary>
        Public Sub SetProjectLatLong()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1577)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.X = BinaryResources.GetInt(1)
            Bounds.Y = BinaryResources.GetInt(293)
            Dim Test As AdjustableText
            Dim Description As AdjustableText
            Dim TestValue As AdjustableText
            Dim TextBox As AdjustableText

            ' The first label has literal text and no Width or Height set here, so its extent is
            ' left to AdjustableText.
            Test = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Test.Text = "LAT./LONG.:"
            Test.X = BinaryResources.GetInt(16)
            Test.Y = BinaryResources.GetInt(2)
            Cells.Add(Test)
            ' This value cell holds no Text. Only its TextType lookup identifies what it shows,
            ' and its Width and Height are fixed lookups rather than derived from the box.
            Description = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Description.Flags = BinaryResources.GetInt(1)
            Description.X = BinaryResources.GetInt(45)
            Description.Y = BinaryResources.GetInt(2)
            Description.Width = BinaryResources.GetInt(45)
            Description.Height = BinaryResources.GetInt(42)
            Description.TextType = BinaryResources.GetInt(28)
            Cells.Add(Description)

            ' The second label carries literal text like the first, but also gets the Flags lookup
            ' that the value cells use.
            TestValue = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            TestValue.Flags = BinaryResources.GetInt(1)
            TestValue.Text = "(Y:"
            TestValue.X = BinaryResources.GetInt(41)
            TestValue.Y = BinaryResources.GetInt(2)
            Cells.Add(TestValue)
            TextBox = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            TextBox.Flags = BinaryResources.GetInt(1)
            TextBox.X = BinaryResources.GetInt(801)
            TextBox.Y = BinaryResources.GetInt(2)

            ' Width runs from the cell's X to the box's right edge, less a margin lookup, so
            ' Bounds.Width must already be set. A box 1000 wide, X 600 and a 20 margin give 380.
            ' An X past the width minus the margin would give a negative width.
            TextBox.Width = Bounds.Width - TextBox.X - BinaryResources.GetInt(15)
            TextBox.Height = BinaryResources.GetInt(42)
            TextBox.TextType = BinaryResources.GetInt(27)
            Cells.Add(TextBox)
        End Sub

        ''' <summary>
        ''' A single label/value row. Its Y lookup matches SetDateStart's partner SetDateComplete,
        ''' whose X reuses this box's width lookup, so the two boxes sit side by side in one row.
        ''' </summary>
        Public Sub SetDateStart()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(899)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(396)
            Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Label.Text = "DATE START:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            ' The value cell fills the box from its X to the right margin: box width minus cell X
            ' minus the margin lookup, read after Bounds.Width is set above.
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            ' The TextType lookup is the only setting that separates this value cell from the
            ' otherwise identical one in SetDateComplete.
            Value.TextType = BinaryResources.GetInt(16)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' Built exactly like SetDateStart apart from the box width, X, label text and TextType.
        ''' </summary>
        Public Sub SetDateComplete()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1360)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(396)
            ' X uses the same lookup that gives SetDateStart its width. With the shared Y, this
            ' box lines up next to that one.
            Bounds.X = BinaryResources.GetInt(899)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Label.Text = "DATE COMPLETE:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(12)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            Value.TextType = BinaryResources.GetInt(17)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' A full-width row using the same width and X lookups as SetProjectLatLong. It differs
        ''' from the date rows in its font-size lookup and in a styled value font.
        ''' </summary>
        Public Sub SetDrillMethod()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1577)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(33)
            Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "DRILL METHOD:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            ' The third Font argument converts an integer lookup to a FontStyle enum value, so the
            ' value text can carry a style while the label above uses the two-argument
            ' constructor's default regular style.
            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            ' Width is derived from Bounds.Width, so it follows whatever width the lookup above
            ' gives the box.
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            Value.TextType = BinaryResources.GetInt(70)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' Pairs with SetHammerType. Both share the Y lookup, and SetHammerType's X reuses this
        ''' box's width lookup, the same arrangement as the date pair.
        ''' </summary>
        Public Sub SetHammerDrop()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(899)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(287)
            Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "HAMMER FALL:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            ' Unlike SetDrillMethod, the value font here has no FontStyle argument.
            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            ' The TextType lookup is what distinguishes this value cell from SetHammerType's.
            Value.TextType = BinaryResources.GetInt(67)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' Built the same way as SetHammerDrop apart from the box width, X, label text and
        ''' TextType.
        ''' </summary>
        Public Sub SetHammerType()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1360)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(287)
            ' X uses the lookup that gives SetHammerDrop its width, so the two boxes share a row.
            Bounds.X = BinaryResources.GetInt(899)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "HAMMER TYPE:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            Value.TextType = BinaryResources.GetInt(71)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' A full-width row whose value cell departs from the pattern: it uses a different
        ''' font-size lookup from its label, and its Y comes from lookup index 0 rather than the 2
        ''' used by the labels.
        ''' </summary>
        Public Sub SetSamplerTypes()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1577)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(428)
            Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "SAMPLER TYPES:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            ' The value font uses a different size lookup from the label's, so the two cells in
            ' this row need not match in size.
            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(5)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(0)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            Value.TextType = BinaryResources.GetInt(72)
            Cells.Add(Value)

        End Sub

        ''' <summary>
        ''' Configures the column-merge settings instead of a label/value row. Placement is not
        ''' assigned, so the box keeps whatever Placement it already had.
        ''' </summary>
        Public Sub SetSampleColumnMerge()
            Bounds.Width = BinaryResources.GetInt(1577)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(900)
            Bounds.X = BinaryResources.GetInt(1)
            ' FirstColumn and SecondColumn come from separate lookups. Only this method in the
            ' module sets them.
            FirstColumn = BinaryResources.GetInt(0)
            SecondColumn = BinaryResources.GetInt(15)
            ' CBool turns the integer lookup into a Boolean: zero gives False and any other value
            ' gives True.
            IsEnabled = CBool(BinaryResources.GetInt(0))

            Dim Title As AdjustableText
            Title = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Title.Text = "SAMPLE INFORMATION"
            ' The title's X is the literal 26, while the labels in the other methods take their X
            ' from a lookup.
            Title.X = 26
            Title.Y = BinaryResources.GetInt(2)
            Cells.Add(Title)
        End Sub
        ''' <summary>
        ''' Shares its Y lookup with SetProjectLatLong, and its X reuses that box's width lookup, so
        ''' it sits to the right of the lat./long. row. Its height lookup differs from the 68-index
        ''' height used by the other rows.
        ''' </summary>
        Public Sub SetLoggedBy()
            Placement = BinaryResources.GetInt(0)
            Bounds.Width = BinaryResources.GetInt(1589)
            Bounds.Height = BinaryResources.GetInt(321)
            Bounds.Y = BinaryResources.GetInt(293)
            Bounds.X = BinaryResources.GetInt(1577)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "LOGGED BY:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(45)
            Value.Y = BinaryResources.GetInt(2)
            ' The right-margin rule matches the other value cells: box width minus cell X minus
            ' the margin lookup.
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            Value.TextType = BinaryResources.GetInt(2)
            Cells.Add(Value)
        End Sub
        ''' <summary>
        ''' Positions the box back from the page's bottom and right edges. pageBottom and pageRight
        ''' are ByRef, but this code only reads them and leaves the caller's variables unchanged.
        ''' </summary>
        Public Sub SetCompanyNameBottom(ByRef pageBottom As Integer, ByRef pageRight As Integer)
            Bounds.Width = BinaryResources.GetInt(327)
            Bounds.Height = BinaryResources.GetInt(259)
            ' Y subtracts a lookup that differs from the height lookup. The box's bottom edge
            ' therefore lands on pageBottom only when those two lookups hold the same value.
            Bounds.Y = pageBottom - BinaryResources.GetInt(396)
            ' X subtracts the same lookup that sets the width, so the box's right edge falls
            ' exactly on pageRight.
            Bounds.X = pageRight - BinaryResources.GetInt(327)
            ' Sets OnPrintVersionOnly, which the header-row methods above do not touch.
            OnPrintVersionOnly = True
            Dim CompName As AdjustableText
            CompName = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(18)))
            CompName.Flags = BinaryResources.GetInt(0)
            CompName.VerticalAlignment = BinaryResources.GetInt(0)
            ' The cell is inset by literal 3s, and its width is still derived from the box width
            ' and the margin lookup.
            CompName.X = 3
            CompName.Y = 3
            CompName.Width = Bounds.Width - CompName.X - BinaryResources.GetInt(16)
            CompName.Height = BinaryResources.GetInt(37)
            CompName.TextType = BinaryResources.GetInt(69)
            Cells.Add(CompName)
        End Sub

        ''' <summary>
        ''' The box is as tall as the band it is lifted by, because Y subtracts the same lookup as
        ''' Height. Its bottom edge therefore sits on pageBottom.
        ''' </summary>
        Public Sub SetProjectNumberBottom(ByRef pageBottom As Integer, ByRef pageRight As Integer)
            Bounds.Width = BinaryResources.GetInt(1083)
            Bounds.Height = BinaryResources.GetInt(78)
            Bounds.Y = pageBottom - BinaryResources.GetInt(78)
            Bounds.X = pageRight - BinaryResources.GetInt(327)
            OnPrintVersionOnly = True


            Dim Label As AdjustableText
            Dim Value As AdjustableText
            ' The label uses a small font-size lookup. The value cell below it starts at its own Y
            ' lookup and fills the rest of the box.
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(5)))
            Label.Text = "PROJ #:"
            Label.X = 16
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(8)))
            ' Flags and VerticalAlignment come from lookups here, where the header rows leave
            ' VerticalAlignment unset.
            Value.Flags = BinaryResources.GetInt(3)
            Value.VerticalAlignment = BinaryResources.GetInt(0)
            Value.X = 3
            Value.Y = BinaryResources.GetInt(25)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            ' Height is the box height minus a bottom-margin lookup minus the cell's Y, so the
            ' cell runs from below the label to near the box bottom. A box 100 high with Y 30 and
            ' a margin of 5 leaves 65.
            Value.Height = Bounds.Height - BinaryResources.GetInt(3) - Value.Y
            Value.TextType = BinaryResources.GetInt(24)
            Cells.Add(Value)
        End Sub


        ''' <summary>
        ''' Mirrors SetProjectNumberBottom. Here the width and the right-edge offset share one
        ''' lookup, so the box ends at pageRight while its bottom sits on pageBottom.
        ''' </summary>
        Public Sub SetFigureNumberBottom(ByRef pageBottom As Integer, ByRef pageRight As Integer)
            Bounds.Width = BinaryResources.GetInt(1083)
            Bounds.Height = BinaryResources.GetInt(78)
            Bounds.Y = pageBottom - BinaryResources.GetInt(78)
            Bounds.X = pageRight - BinaryResources.GetInt(1083)
            OnPrintVersionOnly = True


            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(5)))
            Label.Text = "FIG #:"
            Label.X = 16
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(8)))
            Value.Flags = BinaryResources.GetInt(3)
            Value.VerticalAlignment = BinaryResources.GetInt(0)
            Value.X = 3
            Value.Y = BinaryResources.GetInt(25)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            ' Height is derived as in SetProjectNumberBottom: box height minus the bottom margin
            ' minus the cell's Y.
            Value.Height = Bounds.Height - BinaryResources.GetInt(3) - Value.Y
            ' TextType is the literal 74 instead of a lookup. It is the only value cell in this
            ' module with a literal TextType.
            Value.TextType = 74
            Cells.Add(Value)
        End Sub

        ''' <summary>
        ''' Anchors the box to the left edge and the page bottom. pageRight is accepted but not
        ''' read.
        ''' </summary>
        Public Sub SetCompanyNameBottomLeft(ByRef pageBottom As Integer, ByRef pageRight As Integer)
            Bounds.Width = BinaryResources.GetInt(899)
            Bounds.Height = BinaryResources.GetInt(390)
            ' Y reads the height set on the line above, so the two lines cannot swap order. The
            ' box bottom lands on pageBottom for whatever height the lookup returns.
            Bounds.Y = pageBottom - Me.Bounds.Height
            Bounds.X = BinaryResources.GetInt(1)
            OnPrintVersionOnly = True
            Dim CompName As AdjustableText
            CompName = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(18)))
            CompName.Flags = BinaryResources.GetInt(0)
            CompName.VerticalAlignment = BinaryResources.GetInt(0)
            CompName.X = 3
            CompName.Y = 3
            ' Width follows the box width set at the top minus the literal inset and the margin
            ' lookup.
            CompName.Width = Me.Bounds.Width - CompName.X - BinaryResources.GetInt(16)
            CompName.Height = BinaryResources.GetInt(37)
            CompName.TextType = BinaryResources.GetInt(69)
            Cells.Add(CompName)
        End Sub
        ''' <summary>
        ''' Places two stacked cells in a box beside the bottom-left company box, using the X lookup
        ''' that box uses for its width. Unlike the other bottom boxes, it sets neither
        ''' OnPrintVersionOnly nor Placement, so both keep their existing values.
        ''' </summary>
        Public Sub SetProjectBottomCenter(ByRef pageBottom As Integer)
            Me.Bounds.Width = BinaryResources.GetInt(327)
            Me.Bounds.Height = BinaryResources.GetInt(390)
            Me.Bounds.X = BinaryResources.GetInt(899)
            ' The Y calculation needs Height to be assigned first. The bottom edge then sits on
            ' pageBottom.
            Me.Bounds.Y = pageBottom - Me.Bounds.Height
            Dim Test As AdjustableText
            Dim TestValue As AdjustableText
            ' The first cell uses Arial with a FontStyle lookup, and the second uses Arial in the
            ' default style.
            Test = New AdjustableText(New Font("Arial", BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle)))
            Test.Flags = BinaryResources.GetInt(0)
            Test.X = BinaryResources.GetInt(16)
            Test.Y = BinaryResources.GetInt(2)
            Test.Width = Me.Bounds.Width - Test.X - BinaryResources.GetInt(16)
            Test.Height = BinaryResources.GetInt(42)
            Test.TextType = BinaryResources.GetInt(23)
            Cells.Add(Test)
            TestValue = New AdjustableText(New Font("Arial", BinaryResources.GetFloat(14)))
            TestValue.Flags = BinaryResources.GetInt(0)
            TestValue.X = BinaryResources.GetInt(16)
            ' The second cell's Y uses the same lookup as the first cell's Height, so it starts
            ' directly below the first cell.
            TestValue.Y = BinaryResources.GetInt(42)
            ' The width is computed from Test.X. Both cells take X from the same lookup, so the
            ' result equals using TestValue.X.
            TestValue.Width = Me.Bounds.Width - Test.X - BinaryResources.GetInt(16)
            TestValue.Height = BinaryResources.GetInt(42)
            TestValue.TextType = BinaryResources.GetInt(42)
            Cells.Add(TestValue)

        End Sub

        ''' <summary>
        ''' Only this method takes displayed text from the caller. The description is ByRef but only
        ''' read, and it becomes the cell's literal Text, with no TextType set.
        ''' </summary>
        Public Sub SetTestDescriptionBottom(ByRef pageBottom As Integer, ByRef pageRight As Integer, ByRef description As String)
            Me.Bounds.Width = BinaryResources.GetInt(327)
            Me.Bounds.Height = BinaryResources.GetInt(69)
            ' Y subtracts both this box's height and the lookup SetProjectNumberBottom uses for
            ' its height, so this box sits directly above that one.
            Me.Bounds.Y = pageBottom - Me.Bounds.Height - BinaryResources.GetInt(78)
            ' X is pageRight minus this box's width. That width comes from the lookup
            ' SetProjectNumberBottom subtracts for its X, so both boxes share a left edge.
            Me.Bounds.X = pageRight - Me.Bounds.Width
            OnPrintVersionOnly = True
            Dim Descrip As AdjustableText
            Descrip = New AdjustableText(New Font("Arial", BinaryResources.GetFloat(14), CType(BinaryResources.GetInt(0), FontStyle)))
            Descrip.Flags = BinaryResources.GetInt(0)
            Descrip.VerticalAlignment = BinaryResources.GetInt(0)
            Descrip.X = 3
            Descrip.Y = BinaryResources.GetInt(3)
            Descrip.Width = Me.Bounds.Width - Descrip.X - BinaryResources.GetInt(16)
            Descrip.Height = BinaryResources.GetInt(42)
            Descrip.Text = description
            Cells.Add(Descrip)
        End Sub

        ''' <summary>
        ''' Top-of-box row. Its width lookup is the one SetConditionHeader and SetWaterContent use
        ''' as X, so those columns start where this row's width ends, measured from the left.
        ''' </summary>
        Public Sub SetSamplerTypeBottom()
            Bounds.Width = BinaryResources.GetInt(788)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(1)
            Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "SAMPLER TYPES:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            ' The value cell uses the small font-size lookup and a Y from index 0, matching the
            ' value cell in SetSamplerTypes.
            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(5)))
            Value.Flags = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(38)
            Value.Y = BinaryResources.GetInt(0)
            Value.Width = Bounds.Width - Value.X - BinaryResources.GetInt(16)
            Value.Height = BinaryResources.GetInt(42)
            ' It shares the label text with SetSamplerTypes but uses a different TextType lookup
            ' and also sets a DataSelector.
            Value.TextType = BinaryResources.GetInt(43)
            Value.DataSelector = BinaryResources.GetInt(1)
            Cells.Add(Value)
        End Sub

        ''' <summary>
        ''' This and the two headers below share the width, height and Y lookups and differ only in
        ''' X and label. Each holds one text cell.
        ''' </summary>
        Public Sub SetConditionHeader()
            Bounds.Width = BinaryResources.GetInt(44)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(1)
            Bounds.X = BinaryResources.GetInt(788)
            Dim ConditionLabel As AdjustableText
            ConditionLabel = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            ConditionLabel.Text = "O.P."
            ConditionLabel.X = BinaryResources.GetInt(16)
            ConditionLabel.Y = BinaryResources.GetInt(2)
            Cells.Add(ConditionLabel)
        End Sub
        Public Sub SetBeforeTestHeader()
            Bounds.Width = BinaryResources.GetInt(44)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(1)
            ' This X lookup is the one SetWaterContentSymbol uses, putting that symbol box in this
            ' header's column.
            Bounds.X = BinaryResources.GetInt(865)
            Dim BeforeTestLabel As AdjustableText
            BeforeTestLabel = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            BeforeTestLabel.Text = "B.T."
            BeforeTestLabel.X = BinaryResources.GetInt(16)
            BeforeTestLabel.Y = BinaryResources.GetInt(2)
            Cells.Add(BeforeTestLabel)
        End Sub

        Public Sub SetAfterTestHeader()
            Bounds.Width = BinaryResources.GetInt(44)
            Bounds.Height = BinaryResources.GetInt(68)
            Bounds.Y = BinaryResources.GetInt(1)
            ' This X lookup is the one SetWaterContentSymbolFinal uses, putting that symbol box in
            ' this header's column.
            Bounds.X = BinaryResources.GetInt(836)
            Dim AfterTestLabel As AdjustableText
            AfterTestLabel = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            AfterTestLabel.Text = "A.T."
            AfterTestLabel.X = BinaryResources.GetInt(16)
            AfterTestLabel.Y = BinaryResources.GetInt(2)
            Cells.Add(AfterTestLabel)
        End Sub
        ''' <summary>
        ''' Label plus a value cell with no Width or Height. The value cell shares the TextType
        ''' lookup with SetSampleHeight and the water-content values, and DataSelector is what
        ''' separates them.
        ''' </summary>
        Public Sub SetSampleDiameter()
            Me.Bounds.Width = BinaryResources.GetInt(435)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(1)
            Dim Lab As AdjustableText
            Lab = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Lab.Text = "SAMPLE DIAMETER: "
            Lab.X = BinaryResources.GetInt(16)
            Lab.Y = BinaryResources.GetInt(2)
            Cells.Add(Lab)
            Dim Value As AdjustableText
            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Value.Text = ""
            Value.TextType = BinaryResources.GetInt(76)
            ' This DataSelector lookup differs from SetSampleHeight's, and it is the only setting
            ' that distinguishes the two value cells.
            Value.DataSelector = BinaryResources.GetInt(1)
            Value.X = BinaryResources.GetInt(38)
            Value.Y = BinaryResources.GetInt(2)
            Cells.Add(Value)
        End Sub
        Public Sub SetSampleHeight()
            Me.Bounds.Width = BinaryResources.GetInt(435)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            ' X reuses the width lookup of SetSampleDiameter, so the two boxes sit side by side on
            ' the same Y.
            Me.Bounds.X = BinaryResources.GetInt(435)
            Dim Label As AdjustableText
            Dim Value As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "SAMPLE HEIGHT:"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)

            Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Value.Text = ""
            Value.TextType = BinaryResources.GetInt(76)
            Value.DataSelector = BinaryResources.GetInt(0)
            Value.X = BinaryResources.GetInt(38)
            Value.Y = BinaryResources.GetInt(2)
            Cells.Add(Value)
        End Sub


        ''' <summary>
        ''' Sits under SetConditionHeader. It shares that header's X lookup, and its Y lookup is the
        ''' same one used for the header's height.
        ''' </summary>
        Public Sub SetWaterContent()
            Me.Bounds.Width = BinaryResources.GetInt(44)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(788)
            Dim WaterContentLabel As AdjustableText
            WaterContentLabel = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            WaterContentLabel.Text = "W%"
            WaterContentLabel.X = BinaryResources.GetInt(16)
            WaterContentLabel.Y = BinaryResources.GetInt(2)
            Cells.Add(WaterContentLabel)
        End Sub

        ''' <summary>
        ''' Draws a label with a small subscript cell. Its X matches SetBeforeTestHeader's, and its
        ''' Y is one header height down.
        ''' </summary>
        Public Sub SetWaterContentSymbol()
            Me.Bounds.Width = BinaryResources.GetInt(80)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(865)
            Dim WaterBefore As AdjustableText
            WaterBefore = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            WaterBefore.Text = "W%"
            WaterBefore.X = BinaryResources.GetInt(16)
            WaterBefore.Y = BinaryResources.GetInt(2)
            Cells.Add(WaterBefore)
            Dim WaterBeforeI As AdjustableText
            ' The subscript uses a smaller font-size lookup and a lower Y lookup than the label,
            ' so it renders below and beside the main text.
            WaterBeforeI = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(4)))
            WaterBeforeI.Text = "i"
            WaterBeforeI.X = BinaryResources.GetInt(14)
            WaterBeforeI.Y = BinaryResources.GetInt(23)
            Cells.Add(WaterBeforeI)

        End Sub
        ''' <summary>
        ''' A value-only box. It has the same TextType lookup as the other sample value cells, and
        ''' its DataSelector lookup picks what it shows.
        ''' </summary>
        Public Sub SetWaterContentTestValue()
            Me.Bounds.Width = BinaryResources.GetInt(415)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(1691)
            Dim WaterContentTestValue As AdjustableText
            WaterContentTestValue = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            WaterContentTestValue.TextType = BinaryResources.GetInt(76)
            WaterContentTestValue.DataSelector = BinaryResources.GetInt(3)
            WaterContentTestValue.X = BinaryResources.GetInt(16)
            WaterContentTestValue.Y = BinaryResources.GetInt(2)
            Cells.Add(WaterContentTestValue)
        End Sub
        ''' <summary>
        ''' Mirrors SetWaterContentSymbol, using SetAfterTestHeader's X lookup and a different
        ''' subscript letter.
        ''' </summary>
        Public Sub SetWaterContentSymbolFinal()
            Me.Bounds.Width = BinaryResources.GetInt(80)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(836)
            Dim WaterAfter As AdjustableText
            WaterAfter = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            WaterAfter.Text = "W%"
            WaterAfter.X = BinaryResources.GetInt(16)
            WaterAfter.Y = BinaryResources.GetInt(2)
            Cells.Add(WaterAfter)
            Dim WaterAfterI As AdjustableText
            ' The subscript has the same small font and offsets as in SetWaterContentSymbol, so
            ' the two symbols line up.
            WaterAfterI = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(4)))
            WaterAfterI.Text = "f"
            WaterAfterI.X = BinaryResources.GetInt(14)
            WaterAfterI.Y = BinaryResources.GetInt(23)
            Cells.Add(WaterAfterI)
        End Sub
        ''' <summary>
        ''' Mirrors SetWaterContentTestValue, differing in its X lookup and a DataSelector lookup of
        ''' its own.
        ''' </summary>
        Public Sub SetWaterContentTestValueFinal()
            Me.Bounds.Width = BinaryResources.GetInt(415)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(68)
            Me.Bounds.X = BinaryResources.GetInt(1692)
            Dim WaterContentTestValue As AdjustableText
            WaterContentTestValue = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            WaterContentTestValue.TextType = BinaryResources.GetInt(76)
            WaterContentTestValue.DataSelector = BinaryResources.GetInt(18)
            WaterContentTestValue.X = BinaryResources.GetInt(16)
            WaterContentTestValue.Y = BinaryResources.GetInt(2)
            Cells.Add(WaterContentTestValue)
        End Sub

        ''' <summary>
        ''' Packs several cells into one box: two labels, a small subscript, a fixed-size value cell
        ''' and a text-free cell with its own TextType.
        ''' </summary>
        Public Sub SetConsolidationOverburdenPress()
            Me.Bounds.Width = BinaryResources.GetInt(788)
            Me.Bounds.Height = BinaryResources.GetInt(68)
            Me.Bounds.Y = BinaryResources.GetInt(259)
            Me.Bounds.X = BinaryResources.GetInt(1)
            Dim Label As AdjustableText
            Label = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label.Text = "CONSOLIDATION"
            Label.X = BinaryResources.GetInt(16)
            Label.Y = BinaryResources.GetInt(2)
            Cells.Add(Label)
            Dim Label2 As AdjustableText
            Label2 = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label2.Text = "TESTED AT OVERBURDEN PRESSURE"
            Label2.X = BinaryResources.GetInt(307)
            Label2.Y = BinaryResources.GetInt(2)
            Cells.Add(Label2)
            Dim PunctLabel As AdjustableText
            ' Like the water-content subscripts, this uses the small font-size lookup and the
            ' lowered Y lookup, at its own X offset.
            PunctLabel = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(4)))
            PunctLabel.Text = "v"
            PunctLabel.X = BinaryResources.GetInt(44)
            PunctLabel.Y = BinaryResources.GetInt(23)
            Cells.Add(PunctLabel)
            Dim Label2Value As AdjustableText
            Label2Value = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            Label2Value.X = BinaryResources.GetInt(41)
            Label2Value.Y = BinaryResources.GetInt(2)
            ' The value cell has a fixed Width and Height from lookups instead of a size derived
            ' from the box, and it uses the same Flags lookup as the bottom value cells.
            Label2Value.Width = BinaryResources.GetInt(379)
            Label2Value.Height = BinaryResources.GetInt(14)
            Label2Value.Flags = BinaryResources.GetInt(3)
            Label2Value.TextType = BinaryResources.GetInt(76)
            ' It shares the TextType lookup with the other sample value cells, and this
            ' DataSelector lookup selects its content.
            Label2Value.DataSelector = BinaryResources.GetInt(23)
            Cells.Add(Label2Value)
            Dim VerticalBar As AdjustableText
            VerticalBar = New AdjustableText(New Font("Calibri", BinaryResources.GetFloat(14)))
            VerticalBar.X = BinaryResources.GetInt(386)
            VerticalBar.Y = BinaryResources.GetInt(2)
            VerticalBar.Width = BinaryResources.GetInt(82)
            VerticalBar.Height = BinaryResources.GetInt(14)
            ' This cell has no Text. Its content is identified only by this TextType lookup, and
            ' its size and position are fixed lookups.
            VerticalBar.TextType = BinaryResources.GetInt(77)
            VerticalBar.Flags = BinaryResources.GetInt(3)
            Cells.Add(VerticalBar)
        End Sub
    End Class
End Module
