Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

#Region "N60 Calculation"
    ''' <summary>
    ''' Sets _layerCount and _columnCount to GetInt(3) and then shows KaCvMenu beside the clicked
    ''' button. a is typed Object, so Location and Width are resolved late-bound at run time.
    ''' </summary>
    Private Sub BTN_KaP_Est_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles KaEstButton.Click
        _layerCount = BinaryResources.GetInt(3)
        _columnCount = BinaryResources.GetInt(3)
        Dim nr1 As Integer = 0
        Dim nr2 As Integer = 0
        ' X places the menu to the right of the button: tab offset, plus button X, plus a
        ' constant, plus button width.
        nr1 = MainTabs.Location.X + a.Location.X + BinaryResources.GetInt(3) + a.Width
        ' Y adds the offsets of the two nested groups to the button's Y, plus a constant.
        nr2 = MainTabs.Location.Y + KaCvGroup.Location.Y + KpGroup.Location.Y + a.Location.Y + BinaryResources.GetInt(69)
        Try
            ' The bare Catch swallows any failure to show the menu.
            KaCvMenu.Show(Me, nr1, nr2)
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Shows N60Menu to the right of the clicked button inside SptGroup, with the same X and Y
    ''' scheme as the Ka menu.
    ''' </summary>
    Private Sub BTN_n60Calculate_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles N60CalcButton.Click
        Dim X As Integer = MainTabControl.Location.X + SptGroup.Location.X + a.Location.X + BinaryResources.GetInt(3) + a.Width
        Dim Y As Integer = MainTabControl.Location.Y + SptGroup.Location.Y + a.Location.Y + BinaryResources.GetInt(69)
        Try
            N60Menu.Show(Me, X, Y)
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Validates the SPT count, the hammer energy and the effective stress in that order, then
    ''' opens ESTform_N60 and copies its outputs into the layer and the four boxes. SECURE carries
    ''' the label of the field being parsed, and nr records how far validation got.
    ''' </summary>
    Private Sub Tool_n60Calc_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles N60CalcMenuItem.Click
        Dim nSPT As Double, svE As Double, n As Double
        Dim SECURE As String
        ' nr = 1 is the code the catch block uses to focus NsptTextBox.
        Dim nr As Integer = 1
        Dim loc1 As String = "nSPT: Number recorded in situ (Field Blows Per Foot)"
        Dim loc2 As String = "n: Actual hammer energy [%]  (60% for MASW & cathead)"
        Dim loc3 As String = "Sigma V: Vertical effective stress"
        Dim IsSaturated As Boolean
        Dim whichIndex As Integer
        Try
            SECURE = loc1
            nSPT = CDbl(NsptTextBox.Text)
            ' The strict "<" accepts a value exactly equal to GetDouble(8).
            If nSPT < BinaryResources.GetDouble(8) Then Throw New System.Exception
            ' Each nr assignment comes just after a successful parse. It names the next box, so a
            ' failure there focuses the correct box.
            nr = BinaryResources.GetInt(3)
            SECURE = loc2
            n = CDbl(NHammerTextBox.Text)
            If n < BinaryResources.GetDouble(8) Then Throw New System.Exception
            nr = BinaryResources.GetInt(2)
            SECURE = loc3
            svE = CDbl(KaInputText.Text)
            If svE < BinaryResources.GetDouble(8) Then Throw New System.Exception
            ' GetInt(15) marks that all three values passed.
            nr = BinaryResources.GetInt(15)
        Catch : MsgBox(SECURE, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If nr = 1 Then NsptTextBox.Focus()
            If nr = BinaryResources.GetInt(3) Then NHammerTextBox.Focus()
            If nr = BinaryResources.GetInt(2) Then KaInputText.Focus()
        End Try

        ' The estimator runs only when nr has reached GetInt(15) or higher.
        If nr >= BinaryResources.GetInt(15) Then
            ' IsSaturated is always False here. It goes to ESTform_N60 together with the literal 1
            ' and the project unit system.
            IsSaturated = False
            Try
                ' The layer index is the list selection plus one.
                whichIndex = LayerListBox.SelectedIndex + 1
                Dim f1 As New ESTform_N60(nSPT, 1, IsSaturated, svE, n, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                If f1.Result = True Then
                    ' The inner empty catch stops at the first failing assignment. Writes made
                    ' before it stay in place.
                    Try
                        _layers(whichIndex).nSPT = f1.SptCount
                        _layers(whichIndex).nHammer = f1.HammerEnergy
                        _layers(whichIndex).SVeff = f1.EffectiveStress
                        _layers(whichIndex).N60 = f1.CorrectedN60
                        N60TextBox.Text = CStr(f1.CorrectedN60)
                        KaInputText.Text = CStr(f1.EffectiveStress)
                        NHammerTextBox.Text = CStr(f1.HammerEnergy)
                        NsptTextBox.Text = CStr(f1.SptCount)
                    Catch : End Try
                End If
                ' Dispose runs only if nothing before it threw.
                f1.Dispose()
            Catch : End Try
        End If
    End Sub
#End Region
#Region "Pile Bond"
    ''' <summary>
    ''' Estimates the bond value with ESTform_TiebackBond, passing three False flags. The pile
    ''' length is validated first; a bad value shows a message, focuses PileLengthTextBox and leaves
    ''' the method.
    ''' </summary>
    Private Sub FromGraphsToolStripMenuItem_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles FromGraphsMenuItem.Click
        Dim nr As Integer = 1
        ' secure and SECURE are the same variable, because Visual Basic names are
        ' case-insensitive.
        Dim secure As String = "LDD: Pile Longitudinal Dimension [m]"
        Dim PileLength As Double
        Try
            SECURE = "LDD: Pile Longitudinal Dimension [m]"
            PileLength = CDbl(PileLengthTextBox.Text)
            If PileLength < BinaryResources.GetDouble(8) Then Throw New System.Exception
        Catch ex As Exception
            MsgBox(SECURE, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If nr = 1 Then PileLengthTextBox.Focus()
            Exit Sub
        End Try
        Try
            Dim QSBond As Double
            ' The bond text is parsed outside the validation block. A non-numeric entry falls into
            ' the final empty catch, and no message is shown.
            QSBond = CDbl(BondTextBox.Text)
            Dim F As New ESTform_TiebackBond(QSBond, PileLength, False, False, False)
            If F.Result = True Then
                nr = LayerListBox.SelectedIndex + 1
                ' _isDirty selects the target field: False writes Bond and BondTextBox, True
                ' writes BondNails and BondNailsTextBox. Button9 sets it to True and Button9N sets
                ' it to False before opening their menus.
                If _isDirty = False Then
                    _layers(nr).Bond = F.MyQS
                    BondTextBox.Text = _layers(nr).Bond
                Else
                    _layers(nr).BondNails = F.MyQS
                    BondNailsTextBox.Text = _layers(nr).BondNails
                End If
                ' Pile length goes through TEXT_ReturnParameterWhenDifferent with the project's
                ' length unit. The box is then refilled from the stored value.
                _layers(nr).PL = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(nr).PL, F.MyPL, "Pile Length", CountryLookup.Project3D.GeneralInfo.m)
                PileLengthTextBox.Text = _layers(nr).PL
            End If
            F.Dispose()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Same flow as the graph-based bond estimate, but the form is opened with flags True, True,
    ''' False.
    ''' </summary>
    Private Sub FromBustamente_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BustamenteMenuItem.Click
        Dim nr As Integer = 1
        Dim secure As String = "LDD: Pile Longitudinal Dimension [m]"
        Dim L As Double
        Try
            SECURE = "LDD: Pile Longitudinal Dimension [m]"
            L = CDbl(PileLengthTextBox.Text)
            If L < BinaryResources.GetDouble(8) Then Throw New System.Exception
        Catch ex As Exception
            MsgBox(SECURE, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If nr = 1 Then PileLengthTextBox.Focus()
            Exit Sub
        End Try

        Try
            Dim QSBond As Double
            QSBond = CDbl(BondTextBox.Text)
            Dim F As New ESTform_TiebackBond(QSBond, L, True, True, False)
            If F.Result = True Then
                nr = LayerListBox.SelectedIndex + 1
                If _isDirty = False Then
                    _layers(nr).Bond = F.MyQS
                    BondTextBox.Text = _layers(nr).Bond
                Else
                    _layers(nr).BondNails = F.MyQS
                    BondNailsTextBox.Text = _layers(nr).BondNails
                End If
                _layers(nr).PL = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(nr).PL, F.MyPL, "Pile Length", CountryLookup.Project3D.GeneralInfo.m)
                PileLengthTextBox.Text = _layers(nr).PL
            End If
            F.Dispose()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Computes the bond directly with EarthPressure.Soil_EST_BondPL_FHWA2003, with no form and no
    ''' confirmation, after the same pile-length check.
    ''' </summary>
    Private Sub FHWA2003PressuremeterToolStripMenuItem_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles Fhwa2003MenuItem.Click
        Dim Lp As Double, RoundedQS As Double
        Dim NR As Integer = 1
        Dim Secure As String = "LDD: Pile Longitudinal Dimension [m]"
        Try
            Secure = "LDD: Pile Longitudinal Dimension [m]"
            Lp = CDbl(PileLengthTextBox.Text)
            If Lp < BinaryResources.GetDouble(8) Then Throw New System.Exception
        Catch ex As Exception
            MsgBox(Secure, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If NR = 1 Then PileLengthTextBox.Focus()
            Exit Sub
        End Try
        Try
            RoundedQS = Global.HelixPile.EarthPressure.Soil_EST_BondPL_FHWA2003(Lp, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            ' The rounding digits come from MaterialTable at UnitSystem - 1. Example: unit system
            ' 1 reads entry 0.
            RoundedQS = Math.Round(RoundedQS, UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).n)
            NR = LayerListBox.SelectedIndex + 1
            ' The result goes to Bond or BondNails depending on _isDirty, as in the other bond
            ' handlers.
            If _isDirty = False Then
                _layers(NR).Bond = RoundedQS
                BondTextBox.Text = _layers(NR).Bond
            Else
                _layers(NR).BondNails = RoundedQS
                BondNailsTextBox.Text = _layers(NR).BondNails
            End If
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Same dialog flow as the other ESTform_TiebackBond handlers, with flags False, False, True.
    ''' The label passed for the pile length is "PileLength", without a space.
    ''' </summary>
    Private Sub XP94240FrancesoilNailsgravityToolStripMenuItem_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles FrancesoilMenuItem.Click
        Dim nr As Integer = 1
        Dim secure As String = "LDD: Pile Longitudinal Dimension [m]"
        Dim PileLength As Double
        Try
            SECURE = "LDD: Pile Longitudinal Dimension [m]"
            PileLength = CDbl(PileLengthTextBox.Text)
            If PileLength < BinaryResources.GetDouble(8) Then Throw New System.Exception
        Catch ex As Exception
            MsgBox(SECURE, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If nr = 1 Then PileLengthTextBox.Focus()
            Exit Sub
        End Try
        Try

            Dim WelThy As Double
            WelThy = CDbl(BondTextBox.Text)
            Dim F As New ESTform_TiebackBond(WelThy, PileLength, False, False, True)
            If F.Result = True Then
                nr = LayerListBox.SelectedIndex + 1
                If _isDirty = False Then
                    _layers(nr).Bond = F.MyQS
                    BondTextBox.Text = _layers(nr).Bond
                Else
                    _layers(nr).BondNails = F.MyQS
                    BondNailsTextBox.Text = _layers(nr).BondNails
                End If
                _layers(nr).PL = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(nr).PL, F.MyPL, "PileLength", CountryLookup.Project3D.GeneralInfo.m)
                PileLengthTextBox.Text = _layers(nr).PL
            End If
            F.Dispose()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Shared by four menu items. Each sender's Tag, converted with CInt, selects the project
    ''' variant passed to Soil_EST_BondPL_FranceProject62.
    ''' </summary>
    Private Sub Q1FASCICULE62FrancePressuremeterToolStripMenuItem_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BondFascicule62MenuItem1.Click, BondFascicule62MenuItem2.Click, BondFascicule62MenuItem3.Click, BondFascicule62MenuItem4.Click
        Dim Lp As Double, RoundedQS As Double, TheProject As Integer
        Dim NR As Integer = 1
        Dim Secure As String = "LDD: Pile Longitudinal Dimension [m]"
        Try
            Secure = "LDD: Pile Longitudinal Dimension [m]"
            Lp = CDbl(PileLengthTextBox.Text)
            If Lp < BinaryResources.GetDouble(8) Then Throw New System.Exception
            ' The Tag conversion sits inside the validation Try. A non-integer Tag therefore shows
            ' the pile-length message and exits.
            TheProject = CInt(a.Tag)
        Catch ex As Exception
            MsgBox(Secure, MsgBoxStyle.OkOnly, "Error in Data Input")
            MainTabControl.SelectTab(0)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If NR = 1 Then PileLengthTextBox.Focus()
            Exit Sub
        End Try
        Try
            RoundedQS = Global.HelixPile.EarthPressure.Soil_EST_BondPL_FranceProject62(Lp, CountryLookup.Project3D.GeneralInfo.UnitSystem, TheProject)
            ' Rounding uses the MaterialTable entry at UnitSystem - 1, as in the FHWA handler.
            RoundedQS = Math.Round(RoundedQS, UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).n)
            NR = LayerListBox.SelectedIndex + 1
            If _isDirty = False Then
                _layers(NR).Bond = RoundedQS
                BondTextBox.Text = _layers(NR).Bond
            Else
                _layers(NR).BondNails = RoundedQS
                BondNailsTextBox.Text = _layers(NR).BondNails
            End If
            ' Whichever branch ran, BondTextBox is refreshed last from the layer's Bond.
            BondTextBox.Text = _layers(NR).Bond
        Catch
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Shows ContextMenu at a position computed from the tab control, the button position and
    ''' width, and two constants. Any failure is swallowed.
    ''' </summary>
    Private Sub BTN_EST_Nocr_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles EstNocrButton.Click
        Dim nr1 As Integer = 0, nr2 As Integer = 0
        nr1 = MainTabs.Location.X + a.Location.X + BinaryResources.GetInt(15) + a.Width
        nr2 = MainTabs.Location.Y + a.Location.Y + BinaryResources.GetInt(843)
        Try
            ContextMenu.Show(nr1, nr2)
        Catch : End Try
    End Sub

End Class
