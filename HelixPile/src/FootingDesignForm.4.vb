Imports DeepEx2
Imports HelixPile.My.Resources
Imports ETABSv1

Partial Friend Class FootingDesignForm
    Inherits Form

    ''' <summary>
    ''' These buttons are declared WithEvents so that the Handles clauses on BTNOk_Click and
    ''' BTNCancel_Click can bind to them.
    ''' </summary>
    Friend WithEvents BTNOk As Button
    Friend WithEvents BTNCancel As Button

    ''' <summary>
    ''' Copies one footing into the controls. Per-load-case arrays (pressures, shears, moments,
    ''' torsion, flags) are read at loadIndex, and GetMyForm writes them back.
    ''' </summary>
    Private Sub UpdateMyForm(ByVal thisFooting As FootingModule.Footing, ByVal loadIndex As Integer)

        ' Material indices are clamped to the upper bound of the project's material arrays before
        ' they become combo SelectedIndex values. The clamp is stored back into thisFooting, so
        ' opening the form can change the footing.
        thisFooting.RebarMatIndex = Math.Min(thisFooting.RebarMatIndex, CountryLookup.Project3D.RebarSteel.GetUpperBound(BinaryResources.GetInt(1)))
        thisFooting.ConcMatIndex = Math.Min(thisFooting.ConcMatIndex, CountryLookup.Project3D.Concrete.GetUpperBound(BinaryResources.GetInt(1)))
        ' If reading or assigning the name throws, the box is left blank instead of aborting the
        ' load.
        Try : Me.NameTextBox.Text = thisFooting.Name : Catch ex As Exception : Me.NameTextBox.Text = "" : End Try
        Me.XTextBox.Text = thisFooting.CenterX
        Me.YTextBox.Text = thisFooting.CenterY
        Me.ZTextBox.Text = thisFooting.BaseElevation

        Me.PTextBox.Text = thisFooting.Pressures(loadIndex)
        Me.PTextBox3.Text = thisFooting.ShearX(loadIndex)
        Me.PTextBox2.Text = thisFooting.ShearY(loadIndex)

        Me.BxValueTextBox.Text = thisFooting.Thickness
        Me.BxTextBox.Text = thisFooting.Length
        Me.BxTextBox1.Text = thisFooting.BaseWidthX
        Me.BxTextBox2.Text = thisFooting.BaseWidthY
        Me.UserPointsTextBox2.Text = thisFooting.Radius
        Me.UserPointsTextBox1.Text = thisFooting.Eccentricity

        Me.DxTextBox.Text = thisFooting.DepthX
        Me.DxMinTextBox.Text = thisFooting.DepthY

        Me.DxMaxTextBox.Text = thisFooting.Depth2
        Me.NMinTextBox.Text = thisFooting.Eccentricity2
        Me.EnableOptionCheckBox.Checked = thisFooting.IsActive(loadIndex)
        ' The elasticity index is capped relative to the combo's item count, so a stored value
        ' past the list does not select a missing item.
        Me.UnitComboBox.SelectedIndex = Math.Min(thisFooting.ElasticityEquation, Me.UnitComboBox.Items.Count - BinaryResources.GetInt(0))
        Me.SpacingTextBox.Text = thisFooting.MomentM11
        Me.SurfaceTextBox3.Text = thisFooting.MomentX(loadIndex)
        Me.SurfaceTextBox2.Text = thisFooting.MomentY(loadIndex)
        Me.SurfaceTextBox1.Text = thisFooting.Torsion(loadIndex)
        Me.TreatAsPileRaftCheckBox.Checked = thisFooting.TreatAsPileRaft
        Me.AuxCheckBox.Checked = thisFooting.IgnorePileCapWeight
        Me.HiddenCheck.Checked = thisFooting.RigidPerimeterConnection
        Me.MaterialTypeBox.SelectedIndex = thisFooting.MaterialType
        thisFooting.SteelMatIndex = Math.Min(thisFooting.SteelMatIndex, CountryLookup.Project3D.Steel.GetUpperBound(BinaryResources.GetInt(1)))
        Me.GradeComboBox.SelectedIndex = thisFooting.SteelMatIndex
        ' Setting SurfaceCheckBox.Checked can raise CHK_Surface_CheckedChanged, which sets
        ' ZTextBox.Enabled again from the new checked state. Whatever that handler sets is the
        ' final state.
        If thisFooting.IsSurface Then
            Me.ZTextBox.Enabled = BinaryResources.GetInt(1)
            Me.SurfaceCheckBox.Checked = BinaryResources.GetInt(0)
        Else
            Me.ZTextBox.Enabled = BinaryResources.GetInt(0)
            Me.SurfaceCheckBox.Checked = BinaryResources.GetInt(1)
        End If

        ' As with the surface box, changing AverageLoadCheckBox.Checked can raise
        ' CHK_Average_Load_CheckedChanged, which re-sets DxMaxTextBox.Enabled.
        If thisFooting.AverageLoad(loadIndex) Then
            Me.DxMaxTextBox.Enabled = BinaryResources.GetInt(0)
            Me.AverageLoadCheckBox.Checked = BinaryResources.GetInt(0)
        Else
            Me.DxMaxTextBox.Enabled = BinaryResources.GetInt(1)
            Me.AverageLoadCheckBox.Checked = BinaryResources.GetInt(1)
        End If

        ' The three depth and eccentricity boxes are enabled or disabled together according to the
        ' point-load flag for this load case.
        If thisFooting.TreatAsPointLoad(loadIndex) Then
            Me.DxTextBox.Enabled = BinaryResources.GetInt(1)
            Me.DxMinTextBox.Enabled = BinaryResources.GetInt(1)
            Me.NMinTextBox.Enabled = BinaryResources.GetInt(1)
            Me.TreatAsPointLoadCheckBox.Checked = BinaryResources.GetInt(0)
        Else
            Me.DxTextBox.Enabled = BinaryResources.GetInt(0)
            Me.DxMinTextBox.Enabled = BinaryResources.GetInt(0)
            Me.NMinTextBox.Enabled = BinaryResources.GetInt(0)
            Me.TreatAsPointLoadCheckBox.Checked = BinaryResources.GetInt(1)
        End If


        ' The max-stage box is filled from the current design section's stage count, not from the
        ' footing. TXT_Pr2_Validating later checks it against nStages.
        Me.MaxStagesTextBox.Text = CountryLookup.DesignSections(SectionIndex).GetNumberOfStages()

        Me.ThetaTextBox.Text = thisFooting.THETA
        Me.AutoSizeCheckBox.Checked = thisFooting.PilesAreFixed
        ' Shape codes 0 to 5 map to ShapeRectToggle6 down to ShapeRectToggle1 in reverse order,
        ' and the split button takes the chosen toggle's caption. Any other code leaves both
        ' unchanged.
        Select Case thisFooting.Shape
            Case Is = 0
                Me.ShapeRectToggle6.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle6.Text
            Case Is = 1
                Me.ShapeRectToggle5.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle5.Text
            Case Is = 2
                Me.ShapeRectToggle4.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle4.Text
            Case Is = 3
                Me.ShapeRectToggle3.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle3.Text
            Case Is = 4
                Me.ShapeRectToggle2.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle2.Text
            Case Is = 5
                Me.ShapeRectToggle1.Pressed = BinaryResources.GetInt(0)
                Me.SplitButton.Text = Me.ShapeRectToggle1.Text
        End Select
        ' After the shape is known, the dimension panels, the pile, load, area-load grids and the
        ' shape picture are refreshed from it.
        UpdateMyDims(thisFooting.Shape)
        UpdatePileGrid(thisFooting, Me.PilesGrid)
        UpdateLoadGroupGrid(thisFooting, Me.LoadsGrid)
        UpdateAreaLoadGroupGrid(thisFooting, Me.AreaLoadsGrid)
        UpdateShapeImg(thisFooting.Shape)
        ' The group-mode combos are offset by a resource value. GetMyForm subtracts the same
        ' offset in its last combo reads, so a value round-trips unchanged.
        Me.AxialPFactorsComboBox.SelectedIndex = thisFooting.VerticalGroupMode + BinaryResources.GetInt(0)
        Me.LateralPyComboBox.SelectedIndex = thisFooting.LateralGroupMode + BinaryResources.GetInt(0)
        Me.ConcreteCombo.SelectedIndex = thisFooting.ConcMatIndex
        Me.LoadingTypeComboBox.SelectedIndex = thisFooting.LoadType
        Me.PileMethodsCombo.SelectedIndex = thisFooting.PileRaftPileMethod
        Me.TypeComboBox.SelectedIndex = thisFooting.PileRaftSoilSpringMethod
        Me.SelectionComboBox.SelectedIndex = thisFooting.PileRaftLateralResMethod

        UpdateLinearLoadGroupGrid(thisFooting, Me.LinearLoadsGrid)
        UpdateSpringsGrid(thisFooting, Me.SpringsGrid)
        Me.BarSizeComboBox.SelectedIndex = thisFooting.RebarMatIndex
        Me.SelectAllCheckBox.Checked = thisFooting.TreatAsSlab

        ' These lines index the section by SelectedLoadCase, while the rest of the form uses
        ' SectionIndex. The curve is drawn only for a calculated section of model type 0 whose
        ' PileSprings list holds more entries than a resource count, and loadIndex doubles as the
        ' index into PileSprings.
        If CountryLookup.DesignSections(SelectedLoadCase).IsCalculated Then
            If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                If Not IsNothing(thisFooting.PileSprings) Then
                    If thisFooting.PileSprings.Count > BinaryResources.GetInt(1) Then
                        UpdateCorrelationControlPYlateral(thisFooting.PileSprings(loadIndex), Me.CorrelationPicker, loadIndex, Me.PlainDataGrid)
                    End If
                End If
            ElseIf CountryLookup.DesignSections(SelectedLoadCase).ModelType = BinaryResources.GetInt(0) Then
                If Not IsNothing(CountryLookup.DesignSections(SelectedLoadCase).FemModel) Then
                End If
            End If
        End If


        ' When snapping is off, the extra tab's enabled state is set from a resource value.
        If Not IsSnapEnabled Then
            Me.ExtraTab.Enabled = BinaryResources.GetInt(1)
        End If

        Me.SecondValueBox.Text = thisFooting.Hwalls
        Me.FirstValueBox.Text = thisFooting.Twalls
        Me.SideWallsCheck.Checked = thisFooting.UseSideWalls

    End Sub

    ''' <summary>
    ''' Fills thisDGV with one row of (Load, Moment) per point and adds a curve to the picker, using
    ''' the loads as one axis and the moments as the other. Returns at once for a null plot. Any
    ''' exception is swallowed, which can leave the grid partly filled and no curve added.
    ''' </summary>
    Public Sub UpdateCorrelationControlPYlateral(ByRef MyTimberPile As DeformationPlotHelpers.DeformationPlot, ByRef thiscorrelationControl As correlationControl.CorrelationValuePicker, ByRef PileIndex As Integer, ByRef thisDGV As DataGridView)

        Try

            If MyTimberPile Is Nothing Then Exit Sub
            thisDGV.Rows.Clear()
            ' The array size and the loop start both come from resource offsets applied to
            ' Moment.Count, so Load must have at least as many entries as Moment.
            Dim n As Integer = MyTimberPile.Moment.Count - BinaryResources.GetInt(0)
            Dim disp(n) As Double
            Dim rat(n) As Double
            For i = BinaryResources.GetInt(1) To n
                disp(i) = MyTimberPile.Moment(i)
                rat(i) = MyTimberPile.Load(i)
                thisDGV.Rows.Add(New Object() {MyTimberPile.Load(i), MyTimberPile.Moment(i)})
            Next
            Dim ThisCurve = New correlationControl.GraphCurve("Pile " & CStr(PileIndex) & " cu profile", Color.Black, rat, disp)
            thiscorrelationControl.addCurve(ThisCurve, BinaryResources.GetInt(0))
            thiscorrelationControl.showPanel(BinaryResources.GetInt(1))

        Catch ex As Exception


        End Try



    End Sub

    ''' <summary>
    ''' Boolean locals start False, so only the flags set in the matching Case become visible.
    ''' Shapes 1, 3 and 4 show the Y row, 0 shows the X row, 2 shows the X and radius rows, and 5
    ''' shows the D panel. Any other shape hides all four.
    ''' </summary>
    Private Sub UpdateMyDims(ByRef thisfootingshape As Integer)
        Dim hasX As Boolean
        Dim hasY As Boolean
        Dim hasR As Boolean
        Dim hasD As Boolean
        Select Case thisfootingshape
            Case Is = 1
                hasY = BinaryResources.GetInt(0)
            Case Is = 3
                hasY = BinaryResources.GetInt(0)
            Case Is = 4
                hasY = BinaryResources.GetInt(0)
            Case Is = 0
                hasX = BinaryResources.GetInt(0)
            Case Is = 2
                hasX = BinaryResources.GetInt(0)
                hasR = BinaryResources.GetInt(0)
            Case Is = 5
                hasD = BinaryResources.GetInt(0)
        End Select
        Me.UserPointsRowPanel3.Visible = hasX
        Me.UserPointsRowPanel2.Visible = hasY
        Me.UserPointsPanel.Visible = hasD
        Me.UserPointsRowPanel1.Visible = hasR
    End Sub

    Private Sub CHK_Surface_CheckedChanged(sender As Object, e As EventArgs) Handles SurfaceCheckBox.CheckedChanged
        If Me.SurfaceCheckBox.Checked Then
            Me.ZTextBox.Enabled = BinaryResources.GetInt(1)
        Else
            Me.ZTextBox.Enabled = BinaryResources.GetInt(0)
        End If
    End Sub

    ''' <summary>
    ''' GetVals is set only here. SummaryTableBuilder then resets every design section, and the form
    ''' is hidden rather than closed, so the instance and its controls stay available to the caller.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        GetVals = BinaryResources.GetInt(0)
        SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Cancel hides the form without touching GetVals or any design section, so the caller sees
    ''' whatever GetVals held before.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Reverse of UpdateMyForm: reads the controls into thisFooting and copies the collections from
    ''' the working footing _footing. Text boxes are assigned through implicit conversion, so they
    ''' must already have passed their Validating checks.
    ''' </summary>
    Private Sub GetMyForm(ByRef thisFooting As FootingModule.Footing, ByVal loadindex As Integer)

        Dim i As Integer
        ' By default only loadindex receives the load values. FirstRadioButton widens the range
        ' from a resource start to nStages, and ThirdRadioButton uses the two stage boxes. The
        ' third check comes last, so it wins if both are set.
        Dim ini As Integer = loadindex
        Dim fin As Integer = loadindex
        If Me.FirstRadioButton.Checked Then
            ini = BinaryResources.GetInt(1)
            fin = nStages
        End If
        If Me.ThirdRadioButton.Checked Then

            ini = Me.MinStagesTextBox.Text
            fin = Me.MaxStagesTextBox.Text

        End If
        thisFooting.BaseWidthX = Me.BxTextBox1.Text
        thisFooting.BaseWidthY = Me.BxTextBox2.Text
        thisFooting.Length = Me.BxTextBox.Text
        thisFooting.DepthX = Me.DxTextBox.Text

        thisFooting.Depth2 = Me.DxMaxTextBox.Text

        thisFooting.DepthY = Me.DxMinTextBox.Text
        thisFooting.Shape = BinaryResources.GetInt(1)
        thisFooting.Thickness = Me.BxValueTextBox.Text

        thisFooting.CenterX = Me.XTextBox.Text
        thisFooting.CenterY = Me.YTextBox.Text
        thisFooting.Eccentricity2 = Me.NMinTextBox.Text
        thisFooting.MomentM11 = Me.SpacingTextBox.Text
        thisFooting.ElasticityEquation = Me.UnitComboBox.SelectedIndex
        ' One stored elasticity index is remapped to another resource value before saving.
        If thisFooting.ElasticityEquation = BinaryResources.GetInt(3) Then thisFooting.ElasticityEquation = BinaryResources.GetInt(0)
        ' The shape is taken from _footing, which also supplies the perimeter, piles, loads,
        ' springs and slab strips below.
        thisFooting.Shape = Me._footing.Shape
        thisFooting.Radius = Me.UserPointsTextBox2.Text
        thisFooting.Eccentricity = Me.UserPointsTextBox1.Text
        thisFooting.TreatAsPileRaft = Me.TreatAsPileRaftCheckBox.Checked
        thisFooting.IgnorePileCapWeight = Me.AuxCheckBox.Checked
        thisFooting.RigidPerimeterConnection = Me.HiddenCheck.Checked
        thisFooting.SteelMatIndex = Me.GradeComboBox.SelectedIndex
        thisFooting.MaterialType = Me.MaterialTypeBox.SelectedIndex
        ' mesh starts at one resource value and switches to the other when THETA differs or, for
        ' shapes other than resource code 16, when widths, thickness or radius differ. Those
        ' fields were just overwritten from the form, so the comparison is form value against
        ' _footing. mesh decides rebar repositioning further down.
        Dim changed As Boolean = BinaryResources.GetInt(1)
        Dim mesh As Boolean = BinaryResources.GetInt(1)
        If Not thisFooting.THETA = Me._footing.THETA Then
            mesh = BinaryResources.GetInt(0)
        End If
        If Not thisFooting.Shape = Me._footing.Shape Then
            changed = BinaryResources.GetInt(0)
            mesh = BinaryResources.GetInt(0)
        ElseIf Not Me._footing.Shape = BinaryResources.GetInt(16) Then
            If Not Me._footing.BaseWidthX = thisFooting.BaseWidthX Then
                changed = BinaryResources.GetInt(0)
                mesh = BinaryResources.GetInt(0)
            End If
            If Not Me._footing.BaseWidthY = thisFooting.BaseWidthY Then
                changed = BinaryResources.GetInt(0)
                mesh = BinaryResources.GetInt(0)
            End If
            If Not Me._footing.Thickness = thisFooting.Thickness Then
                changed = BinaryResources.GetInt(0)
                mesh = BinaryResources.GetInt(0)
            End If
            If Not Me._footing.Radius = thisFooting.Radius Then
                changed = BinaryResources.GetInt(0)
                mesh = BinaryResources.GetInt(0)
            End If
        End If

        ' Every index from ini to fin gets the same load values. Example: FirstRadioButton with
        ' nStages 4 writes the same pressure into every case up to 4. IsActive is written only for
        ' loadindex.
        For i = ini To fin
            thisFooting.Pressures(i) = Me.PTextBox.Text
            thisFooting.ShearX(i) = Me.PTextBox3.Text
            thisFooting.ShearY(i) = Me.PTextBox2.Text
            thisFooting.MomentX(i) = Me.SurfaceTextBox3.Text
            thisFooting.MomentY(i) = Me.SurfaceTextBox2.Text
            thisFooting.Torsion(i) = Me.SurfaceTextBox1.Text
            thisFooting.TreatAsPointLoad(i) = Me.TreatAsPointLoadCheckBox.Checked
            thisFooting.AverageLoad(i) = Me.AverageLoadCheckBox.Checked
        Next
        thisFooting.IsActive(loadindex) = Me.EnableOptionCheckBox.Checked
        ' A surface footing takes its base elevation from SurfaceCalculations at CenterX on the
        ' current section, ignoring the Z box. Otherwise the Z box value is stored.
        If (Me.SurfaceCheckBox.Checked) Then
            thisFooting.IsSurface = BinaryResources.GetInt(0)
            thisFooting.BaseElevation = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), thisFooting.CenterX, CountryLookup.DesignSections(SectionIndex))
        Else
            thisFooting.IsSurface = BinaryResources.GetInt(1)
            thisFooting.BaseElevation = Me.ZTextBox.Text
        End If
        Try : thisFooting.Name = Me.NameTextBox.Text : Catch ex As Exception : thisFooting.Name = "" : End Try
        ' A THETA that fails conversion is silently kept at its previous value. The comparison
        ' that sets mesh ran earlier, against that previous value.
        Try : thisFooting.THETA = Me.ThetaTextBox.Text : Catch ex As Exception : End Try


        thisFooting.PilesAreFixed = Me.AutoSizeCheckBox.Checked

        thisFooting.LoadType = Me.LoadingTypeComboBox.SelectedIndex
        thisFooting.ConcMatIndex = Me.ConcreteCombo.SelectedIndex
        thisFooting.VerticalGroupMode = Me.AxialPFactorsComboBox.SelectedIndex - BinaryResources.GetInt(0)
        thisFooting.LateralGroupMode = Me.LateralPyComboBox.SelectedIndex - BinaryResources.GetInt(0)

        thisFooting.PileRaftPileMethod = Me.PileMethodsCombo.SelectedIndex
        thisFooting.PileRaftSoilSpringMethod = Me.TypeComboBox.SelectedIndex
        thisFooting.PileRaftLateralResMethod = Me.SelectionComboBox.SelectedIndex


        ' The perimeter is copied from _footing into thisFooting through SurfaceLine.Copy.
        Dim msl As New SurfaceLineModule.SurfaceLine
        msl.Copy(Me._footing.UserPerimeter, thisFooting.UserPerimeter)

        ' Each collection is cleared and rebuilt from _footing, with every element copied into a
        ' newly created object. Helical piles regenerate plate positions after copying. Pile
        ' coordinates are reset only once the whole pile list is rebuilt.
        thisFooting.Piles.Clear()
        If Me._footing.Piles.Count > BinaryResources.GetInt(1) Then
            Dim nl As Integer
            nl = Me._footing.Piles.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To nl
                Dim tempP As New FootingModule.FootingPile
                Me._footing.Piles(i).Copy(tempP)
                thisFooting.Piles.Add(tempP)
                If thisFooting.Piles(i).Element.IsHelical Then
                    thisFooting.Piles(i).Element.MyPile.GeneratePlatePositions(BinaryResources.GetInt(0), CountryLookup.Project3D.ExtraSettings)
                End If
            Next
        End If
        thisFooting.ResetPileXYZ(CountryLookup.Project3D)

        thisFooting.MyLoads.Clear()
        If Me._footing.MyLoads.Count > BinaryResources.GetInt(1) Then
            Dim nl As Integer
            nl = Me._footing.MyLoads.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To nl
                Dim tempP As New Loads.LoadGroup
                Me._footing.MyLoads(i).CopyTo(tempP)
                thisFooting.MyLoads.Add(tempP)
            Next
        End If

        thisFooting.MyAreaLoads.Clear()
        If Me._footing.MyAreaLoads.Count > BinaryResources.GetInt(1) Then
            Dim nl As Integer
            nl = Me._footing.MyAreaLoads.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To nl
                Dim tempP As New AreaLoads.AreaLoad
                Me._footing.MyAreaLoads(i).Copy(tempP)
                thisFooting.MyAreaLoads.Add(tempP)
            Next
        End If

        thisFooting.MyLinearLoads.Clear()
        If Me._footing.MyLinearLoads.Count > BinaryResources.GetInt(1) Then
            Dim nl As Integer
            nl = Me._footing.MyLinearLoads.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To nl
                Dim tempP As New LinearLoadModule.LinearLoad
                Me._footing.MyLinearLoads(i).Copy(tempP)
                thisFooting.MyLinearLoads.Add(tempP)
            Next
        End If

        thisFooting.RestrainSlabSprings.Clear()
        If Me._footing.RestrainSlabSprings.Count > BinaryResources.GetInt(1) Then
            Dim nl As Integer
            nl = Me._footing.RestrainSlabSprings.Count - BinaryResources.GetInt(0)
            For i = BinaryResources.GetInt(1) To nl
                ' The freshly created spring is replaced by the object that copyme returns.
                Dim tempP As New HelixPile.slabSpring
                tempP = Me._footing.RestrainSlabSprings(i).copyme
                thisFooting.RestrainSlabSprings.Add(tempP)
            Next
        End If

        ' Strips are cloned one by one, and global strip coordinates are regenerated only when
        ' strips were copied.
        thisFooting.SlabStrips.Clear()
        If Me._footing.SlabStrips.Count > BinaryResources.GetInt(1) Then
            For Each mybar In Me._footing.SlabStrips
                thisFooting.SlabStrips.Add(mybar.Clone)
            Next
            thisFooting.GenerateSlabStripGlobalCoordinates()
        End If


        thisFooting.SlabDesignData = Me._footing.SlabDesignData.Clone
        ' With the embed option, the cap bars are regenerated from scratch. Otherwise placed
        ' rebars are repositioned only when mesh is True, and the existing layout is kept as it is
        ' when mesh is False.
        If Me.EmbedCheckBox.Checked Then
            MOD_SlabStripGenerator.SlabStripGenerator.GenerateFootingCapBars(thisFooting, CountryLookup.Project3D.GeneralInfo)
        Else
            If mesh Then
                MOD_SlabStripGenerator.SlabStripGenerator.RepositionSlabStripPlacedRebars(thisFooting)
            End If
        End If


        thisFooting.TreatAsSlab = Me.SelectAllCheckBox.Checked
        thisFooting.UseSideWalls = Me.SideWallsCheck.Checked
        thisFooting.Hwalls = Me.SecondValueBox.Text
        thisFooting.Twalls = Me.FirstValueBox.Text

    End Sub

    Private Sub CHK_Average_Load_CheckedChanged(sender As Object, e As EventArgs) Handles AverageLoadCheckBox.CheckedChanged
        If Me.AverageLoadCheckBox.Checked Then
            Me.DxMaxTextBox.Enabled = BinaryResources.GetInt(0)
        Else
            Me.DxMaxTextBox.Enabled = BinaryResources.GetInt(1)
        End If
    End Sub

    ''' <summary>
    ''' HasChanges2 acts as a modifier-held flag. Any of the four listed key codes sets it on
    ''' KeyDown and resets it on KeyUp, and the paste key code pastes only while it is set. The
    ''' delete key code removes the selected piles whatever the flag.
    ''' </summary>
    Private Sub DGV_piles_KeyDown(sender As Object, e As KeyEventArgs) Handles PilesGrid.KeyDown
        If e.KeyCode = BinaryResources.GetInt(3152) Or e.KeyCode = BinaryResources.GetInt(29) Or e.KeyCode = BinaryResources.GetInt(28) Or e.KeyCode = BinaryResources.GetInt(1518) Then
            HasChanges2 = BinaryResources.GetInt(0)
        End If


        If e.KeyCode = BinaryResources.GetInt(389) And HasChanges2 Then
            pastePilesClipboard()
        ElseIf e.KeyCode = BinaryResources.GetInt(173) Then
            deletePiles()
        End If
    End Sub


    Private Sub DGV_data_Keyup(sender As Object, e As KeyEventArgs) Handles PilesGrid.KeyUp
        If e.KeyCode = BinaryResources.GetInt(3152) Or e.KeyCode = BinaryResources.GetInt(29) Or e.KeyCode = BinaryResources.GetInt(28) Or e.KeyCode = BinaryResources.GetInt(1518) Then
            HasChanges2 = BinaryResources.GetInt(1)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the pile list with rows from the clipboard. Each line-feed-separated row is split
    ''' on tabs. One column count gives name and local X/Y, and a second count also sets the section
    ''' length, a section index clamped to NonHelicalSections, and free and fixed lengths scaled
    ''' from that length by resource factors.
    ''' </summary>
    Public Sub pastePilesClipboard()
        ' The old last index is remembered so the piles that existed before the paste can be
        ' removed once the new ones are appended.
        Dim oldPCount As Integer = Me._footing.Piles.Count - BinaryResources.GetInt(0)
        HasChanges2 = BinaryResources.GetInt(1)
        Dim clipdata = Clipboard.GetText
        Dim tempstring() As String = Split(vbTab, vbLf)
        Dim clipRows() As String
        clipRows = Split(clipdata, vbLf)
        For i = BinaryResources.GetInt(1) To clipRows.Length - 1
            Dim tempRow = clipRows(i)
            tempstring = Split(tempRow, vbTab)
            If tempstring.Length = BinaryResources.GetInt(2) Then
                Me._footing.AddPile(CountryLookup.DesignSections(SectionIndex), CountryLookup.Project3D)
                Me._footing.Piles.Last.Element.MyPile.Name = tempstring(BinaryResources.GetInt(1))
                Dim NewxLocal As Double = tempstring(BinaryResources.GetInt(0))
                Dim NewyLocal As Double = tempstring(BinaryResources.GetInt(3))
                Me._footing.Piles.Last.localX = NewxLocal
                Me._footing.Piles.Last.localY = NewyLocal
                Me.PilesGrid.Rows.Add()

                UpdatePileGridRow(Me._footing.Piles(Me._footing.Piles.Count - BinaryResources.GetInt(0)), Me.PilesGrid, Me._footing.Piles.Count - BinaryResources.GetInt(0))
                Me.DetailPanel.Visible = BinaryResources.GetInt(0)
                Me.AutoSizeCheckBox.Visible = BinaryResources.GetInt(0)
            ElseIf tempstring.Length = BinaryResources.GetInt(16) Then
                Me._footing.AddPile(CountryLookup.DesignSections(SectionIndex), CountryLookup.Project3D)
                Me._footing.Piles.Last.Element.MyPile.Name = tempstring(BinaryResources.GetInt(1))
                Dim NewxLocal As Double = tempstring(BinaryResources.GetInt(0))
                Dim NewyLocal As Double = tempstring(BinaryResources.GetInt(3))
                Me._footing.Piles.Last.localX = NewxLocal
                Me._footing.Piles.Last.localY = NewyLocal
                Me._footing.Piles.Last.Element.MyPile.Li.Clear()
                Me._footing.Piles.Last.Element.MyPile.Li.Add(New HelixPile.Lsection(tempstring(BinaryResources.GetInt(2)), System.Math.Min(Convert.ToInt32(tempstring(BinaryResources.GetInt(15))) - BinaryResources.GetInt(0), CountryLookup.NonHelicalSections.Count - BinaryResources.GetInt(0))))
                Me._footing.Piles.Last.Element.MyPile.Lfree = BinaryResources.GetDouble(16) * tempstring(BinaryResources.GetInt(2))
                Me._footing.Piles.Last.Element.MyPile.Lfix = BinaryResources.GetDouble(247) * tempstring(BinaryResources.GetInt(2))
                Me.PilesGrid.Rows.Add()
                UpdatePileGridRow(Me._footing.Piles(Me._footing.Piles.Count - BinaryResources.GetInt(0)), Me.PilesGrid, Me._footing.Piles.Count - BinaryResources.GetInt(0))
                Me.DetailPanel.Visible = BinaryResources.GetInt(0)
                Me.AutoSizeCheckBox.Visible = BinaryResources.GetInt(0)

            ElseIf Not tempRow = "" Then
                MsgBox(mytext.t_CopiedNotrecognised)
                Exit Sub
            End If
        Next
        ' Removing from the highest old index downward keeps the remaining old indexes valid. The
        ' grid row and the pile are removed at the same index, so both lists stay aligned.
        For i = oldPCount To BinaryResources.GetInt(1) Step -1
            Me.PilesGrid.Rows.RemoveAt(i)
            Me._footing.Piles.RemoveAt(i)
        Next

    End Sub

    ''' <summary>
    ''' Collects the selected row indexes and sorts them descending, so each removal does not shift
    ''' rows still to be deleted. Example: rows 1 and 3 are removed as 3, then 1. Grid row i must
    ''' correspond to _footing.Piles(i).
    ''' </summary>
    Public Sub deletePiles()
        If Not PilesGrid.SelectedRows.Count >= BinaryResources.GetInt(0) Then
            MsgBox(mytext.t_SelectRowsToBeRemoved)
            Exit Sub
        End If

        Dim myrows As New List(Of Integer)
        For i = BinaryResources.GetInt(1) To Me.PilesGrid.SelectedRows.Count - BinaryResources.GetInt(0)
            myrows.Add(Me.PilesGrid.SelectedRows(i).Index)
        Next
        myrows = (From x In myrows Order By x Descending).ToList
        For i = BinaryResources.GetInt(1) To myrows.Count - BinaryResources.GetInt(0)
            Me.PilesGrid.Rows.RemoveAt(myrows(i))
            Me._footing.Piles.RemoveAt(myrows(i))
        Next
    End Sub
End Class
