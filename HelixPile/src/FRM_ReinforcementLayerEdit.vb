''' <summary>
''' Edits one reinforcement layer in a modal dialog. The constructor that takes an XML document and
''' node only records the form's controls for localization. The two constructors that take a layer
''' copy it into the fields with UpdateFrm and show the dialog; on OK they write the fields back
''' with GetFrm or GetFrmPrestress and assign editLayer to the caller's variable. All three
''' placement toggles share one click handler, which keeps the choice in editLayer.Placement and the
''' button caption until the fields are read back.
''' </summary>
Public Class FRM_ReinforcementLayerEdit

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        AddHandler PlacementTopToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementBottomToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementMiddleToggle.Click, AddressOf TOG_R_Always_Click
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
        ' Добавьте все данные инициализации после вызова InitializeComponent().
    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub

    Public Sub New(ByRef RL As Object)
        InitializeComponent()
        AddHandler PlacementTopToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementBottomToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementMiddleToggle.Click, AddressOf TOG_R_Always_Click
        InitFormLocale()
        editLayer = RL
        ' Fills the bar choices from the rebar table, using the size standard of design section 0.
        SlabDesign.UploadARebarCBX(RebarCombo, CountryLookup.Rebars(), CountryLookup.DesignSections(0).SizeStandard, 0)
        UpdateFrm(editLayer)
        Me.ShowDialog()
        If GetVals Then
            GetFrm(editLayer)
            RL = editLayer
        End If
    End Sub

    ''' <summary>
    ''' For a prestressed layer the combo offers only a clone of the given bar. On OK the layer's
    ''' Bar is set to PrestressedReb.Bar itself rather than to any combo choice, which is why
    ''' GetFrmPrestress leaves Bar alone.
    ''' </summary>
    Public Sub New(ByRef RL As Object, PrestressedReb As Object)
        InitializeComponent()
        AddHandler PlacementTopToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementBottomToggle.Click, AddressOf TOG_R_Always_Click
        AddHandler PlacementMiddleToggle.Click, AddressOf TOG_R_Always_Click
        InitFormLocale()
        editLayer = RL
        RebarCombo.Items.Add(PrestressedReb.Bar.Clone)
        UpdateFrm(editLayer)
        Me.ShowDialog()
        If GetVals Then
            GetFrmPrestress(editLayer)
            RL = editLayer
            RL.Bar = PrestressedReb.Bar
        End If
    End Sub

    Private Sub UpdateFrm(ByRef layer As SectionModule.ReinforcementLayer)
        Try
            ' Any exception while reading the bar's name is ignored and leaves the combo text as
            ' designed.
            If layer.Bar.Name <> "" Then RebarCombo.Text = layer.Bar.Name Else RebarCombo.Text = "Тип арматуры"
        Catch ex As Exception

        End Try


        BarCountBox.Text = layer.nBars
        X1Box.Text = layer.X1
        X2Box.Text = layer.X2
        Y1Box.Text = layer.Y1
        Y2Box.Text = layer.Y2
        Ang1Box.Text = layer.ang1
        Ang2Box.Text = layer.ang2
        BParamBox.Text = layer.Radius

        ' Codes 0, 1 and 2 mean top, middle and bottom, matching TOG_R_Always_Click; any other
        ' value leaves the caption unchanged.
        Select Case layer.Placement
            Case 0
                PlacementButton.Text = "Вид: " & Me.PlacementTopToggle.Text
            Case 1
                PlacementButton.Text = "Вид: " & Me.PlacementMiddleToggle.Text
            Case 2
                PlacementButton.Text = "Вид: " & Me.PlacementBottomToggle.Text
        End Select

        ' Circular layers show the second point and hide the angles. Otherwise only the angle
        ' group is shown, SecondPointGroup keeps whatever visibility it had, and the window is
        ' made taller.
        If layer.IsCircular Then
            Me.SecondPointGroup.Visible = True
            Me.AngleGroup.Visible = False
            Me.Height = 831

        Else
            Me.AngleGroup.Visible = True
            Me.Height = 899
        End If
    End Sub

    Private Sub GetFrm(ByRef layer As SectionModule.ReinforcementLayer)
        Try
            layer.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), RebarCombo.Text)
        Catch ex As Exception

        End Try

        layer.nBars = BarCountBox.Text
        layer.X1 = X1Box.Text
        layer.X2 = X2Box.Text
        layer.Y1 = Y1Box.Text
        layer.Y2 = Y2Box.Text
        layer.ang1 = Ang1Box.Text
        layer.ang2 = Ang2Box.Text
        layer.Radius = BParamBox.Text
        ' The placement comes from editLayer because the toggle handler writes it there; when
        ' layer is editLayer this line changes nothing.
        layer.Placement = Me.editLayer.Placement
    End Sub


    Private Sub GetFrmPrestress(ByRef layer As SectionModule.ReinforcementLayer)
        layer.nBars = BarCountBox.Text
        layer.X1 = X1Box.Text
        layer.X2 = X2Box.Text
        layer.Y1 = Y1Box.Text
        layer.Y2 = Y2Box.Text
        layer.ang1 = Ang1Box.Text
        layer.ang2 = Ang2Box.Text
        layer.Radius = BParamBox.Text
        layer.Placement = Me.editLayer.Placement
    End Sub


    ''' <summary>
    ''' Set only by OK, so Cancel or closing the window leaves it False and the caller's layer
    ''' untouched.
    ''' </summary>
    Public GetVals As Boolean


    Private editLayer As SectionModule.ReinforcementLayer

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub


    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub TOG_R_Always_Click(sender As Object, e As EventArgs)
        If sender Is PlacementTopToggle Then
            editLayer.Placement = 0
        ElseIf sender Is PlacementMiddleToggle Then
            editLayer.Placement = 1
        Else
            ' The bottom toggle reaches this branch.
            editLayer.Placement = 2
        End If
        PlacementButton.Text = "Вид: " & sender.Text
    End Sub
End Class
