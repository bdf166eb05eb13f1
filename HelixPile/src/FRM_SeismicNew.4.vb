Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens BuildingsMenu to the right of the clicked button. Control locations are relative to
    ''' their parent, so the form-relative point adds the container offsets, the sender's X and
    ''' Width, and a 15-pixel gap. sender is typed Object, so Location and Width resolve at run
    ''' time, and any failure is swallowed.
    ''' </summary>
    Private Sub BTN_I_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnchorButton.Click 'DISPLACEMENTS
        Dim di As Drawing.Point
        Try
            di.X = Me.CodeDetailsGroup.Location.X + sender.Location.X + sender.Width + 15
            di.Y = Me.AnchorGroup.Location.Y + Me.ColumnGroupInner.Location.Y + Me.AnchorButton.Location.Y
            Me.BuildingsMenu.Show(Me, di)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Resets OutputBox to 1. SETR_AdmitableDX1_Click and BTN_ComputeAx_Click both read that box as
    ''' R.
    ''' </summary>
    Private Sub SETR_To1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetRTo1Item.Click
        Try
            Dim re0 As Double = 1
            Me.OutputBox.Text = re0
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each box is converted to Double implicitly, so empty or non-numeric text throws and the
    ''' empty Catch leaves every box unchanged. re starts at 0 and goes to the constructor along
    ''' with the five inputs.
    ''' </summary>
    Private Sub SETR_AdmitableDX1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetRAdmitableItem.Click
        Dim re As Double = 0
        Try
            Dim Abase As Double, R As Double, em As Double, Ti As Double
            Abase = Me.BaseValueBox.Text
            R = Me.OutputBox.Text
            em = Me.ParameterThreeBox.Text
            Ti = Me.ParameterFourBox.Text
            Dim R_vser As Double = Me.CoefficientBox.Text
            '=================Formatia 006  DX== .08*T(C,D).6/em*R_lim
            Dim directdisplacement As New EST_DxPermissibleEC8_EQ(re, R, Ti, em, Abase, R_vser)
            ' Outputs are applied only when the calculation reports success. MyR replaces R in
            ' OutputBox and DX goes to DxBox before the user is asked anything.
            If directdisplacement.Result = True Then
                Dim mesaj As String
                mesaj = "A = " + CStr(Math.Round(directdisplacement.MyAbase, 2)) + " m/s2  <= "
                mesaj = mesaj + "Abase = " + CStr(Abase) + " m/s2  <= "
                mesaj = mesaj + " A = " + CStr(Math.Round(directdisplacement.MyAbase, 2)) + " m/s2"
                Me.OutputBox.Text = directdisplacement.MyR
                Me.DxBox.Text = directdisplacement.DX
                ' The prompt appears only when the adjusted acceleration differs from the entered
                ' one after rounding to two decimals. For example, MyAbase 2.456 and Abase 2.46
                ' both round to 2.46, so no prompt appears. Yes copies the rounded MyAbase into
                ' BaseValueBox; No keeps the user's value while R and DX stay updated.
                If Math.Round(directdisplacement.MyAbase, 2) <> Math.Round(Abase, 2) Then
                    If MsgBox(mesaj, MsgBoxStyle.YesNo, "Solicitare de modificare") = MsgBoxResult.Yes Then
                        Me.BaseValueBox.Text = Math.Round(directdisplacement.MyAbase, 2)
                    End If
                End If
            End If
            '=================Formatia 006  DX==
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Computes R from the allowable displacement. It reads R from ParameterThreeBox rather than
    ''' OutputBox, passes the project unit system to R_SeismicFromDallow, and shows the result in
    ''' OutputBox rounded to two decimals.
    ''' </summary>
    Private Sub SetR_AdmitableDX_EQ_Click(sender As Object, e As EventArgs) Handles SetRAdmitableEqItem.Click 'Factor Reductie( CALCUL)
        Dim Abase As Double, gI As Double, Sd As Double, R As Double, dxMax As Double, DXadm As Double
        Dim Message As String
        Dim Indice As Integer
        Try
            Abase = Me.BaseValueBox.Text
            Sd = Me.ParameterFourBox.Text
            R = Me.ParameterThreeBox.Text
            dxMax = Me.DxBox.Text
            DXadm = Me.CoefficientBox.Text
            '===================Aba limita
            If Abase = 0 Then
                ' A failed check throws an empty exception only to jump to the shared Catch, which
                ' shows Message and picks the focus target from Indice.
                Message = "Completeaza valoare acceleratie de proiect [A] "
                Message += vbCrLf
                Indice = 0
                Throw New Exception
            End If
            '===================Sd limita

            If Sd = 0 Then
                Message = "Completeaza aria constructiei,  [Sd] "
                Message += vbCrLf
                Indice = 3
                Throw New Exception
            End If


            gI = SeismicCalculations.EquilibriumSolver.R_SeismicFromDallow(dxMax, Sd, Abase, CountryLookup.Project3D.GeneralInfo.UnitSystem, R, DXadm)
            Me.OutputBox.Text = Math.Round(gI, 2)
        Catch ex As Exception

            ' Conversion and solver exceptions also land here. Indice is then still 0, so focus
            ' goes to BaseValueBox.
            MsgBox(Message, MsgBoxStyle.OkOnly, "Completeaza  date")
            If Indice = 0 Then
                Me.BaseValueBox.Focus()
            End If
            If Indice = 3 Then
                Me.ParameterFourBox.Focus()
            End If
        End Try
    End Sub

    Private Sub BTN_EQ_R_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EqRightButton.Click '-------------------Factor reductie Rmax( INTRODUCERE )

        Dim di As Drawing.Point
        Try
            ' The button sits in CodeDetailsGroup inside FlexibleDetailsGroup, so both X offsets
            ' are added, and the Y offset also includes FlexibleWallGroup.
            di.X = Me.FlexibleDetailsGroup.Location.X + Me.CodeDetailsGroup.Location.X + sender.Location.X + sender.Width + 15
            di.Y = Me.FlexibleWallGroup.Location.Y + Me.FlexibleDetailsGroup.Location.Y + Me.CodeDetailsGroup.Location.Y + sender.Location.Y
            Me.ContextMenuEqR.Show(Me, di)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' One handler serves six menu items. The clicked item's Tag goes through CDbl into
    ''' ParameterFourBox, so each item carries its own value; a Tag that does not convert is
    ''' ignored.
    ''' </summary>
    Private Sub S_CatA_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CatAItemOne.Click, CatAItemTwo.Click, CatAMenuItem.Click, CatCMenuItem.Click, CatAItemThree.Click, CatBMenuItem.Click
        Try
            Dim Fact As Double = CDbl(sender.Tag)
            Me.ParameterFourBox.Text = Fact
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_EQ_S_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EqSButton.Click 'Sd =Introducere 
        Dim di As Drawing.Point
        Try
            ' '+ +' is a binary plus followed by a unary plus, so the sum is unchanged.
            di.X = Me.AnchorGroup.Location.X + Me.ColumnGroupInner.Location.X + +sender.Location.X + sender.Width + 15
            di.Y = Me.AnchorGroup.Location.Y + Me.ColumnGroupInner.Location.Y + +sender.Location.Y
            Me.CatAMenu.Show(Me, di)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the clicked zone item's Tag into BaseValueBox. CodeOptionsChanged1 assigns those
    ''' Tags, so the value follows the last code change.
    ''' </summary>
    Private Sub Zone1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Zone1Item.Click, Zone2Item.Click, Zone3Item.Click, Zone4Item.Click, Zone1MenuItem.Click
        Try
            Dim Fact As Double = CDbl(sender.Tag)
            Me.BaseValueBox.Text = Fact
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_aBase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BaseButton.Click 'ABASE (INTRODUCERE )
        Dim di As Drawing.Point
        Try
            di.X = Me.AnchorGroup.Location.X + Me.ColumnGroupInner.Location.X + sender.Location.X + sender.Width + 15
            di.Y = Me.AnchorGroup.Location.Y + Me.ColumnGroupInner.Location.Y + sender.Location.Y
            Me.ContextMenuABase.Show(Me, di)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' aX = ag * Sd * coefficient * em / R. R comes from OutputBox but is forced to 1 when the wall
    ''' is not flexible or FactorComboBox index 15 is chosen. Example: 2.4 * 1.2 * 1 * 1 / 2 gives
    ''' 1.44 in AxResultBox. Calc_aX_Displacement inverts this same product to get R.
    ''' </summary>
    Private Sub BTN_ComputeAx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComputeAxButton.Click ' calcul Ax 
        Dim aX As Double
        Try
            Dim ag As Double = Me.BaseValueBox.Text
            Dim Sd As Double = Me.ParameterFourBox.Text
            Dim R_uSub1 As Double = Me.CoefficientBox.Text
            '=======================
            Dim R As Double = Me.OutputBox.Text
            Dim em As Double = Me.ParameterThreeBox.Text
            If Me.WallFlexibleRadio.Checked = False Then
                R = 1
            Else
                If Me.FactorComboBox.SelectedIndex = 15 Then
                    R = 1
                End If
            End If
            '=======================
            aX = ag * Sd * R_uSub1 * em / R
            Me.AxResultBox.Text = Math.Round(aX, 2)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Vmax_Rock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VmaxRockItem.Click, VmaxOtherItem.Click 'VMax  & Amax [Rock var2]
        '  a = Ton = 0.9-1.1 , Medium = 0.7-0.9, Hard = 0.5-0.7, Very Hard = 0.4-0.6. 
        Try
            ' Stores the Tag in DepthBox, then recomputes at once. Type 0 is passed when
            ' LiaoWhitmanRadio is checked and 1 otherwise.
            Dim Fact As Double = CDbl(sender.Tag)
            Me.DepthBox.Text = Fact
            Dim Value As Integer = 1
            If Me.LiaoWhitmanRadio.Checked = True Then
                Value = 0
            End If
            Calc_aX_Displacement(Value)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_VmaxByAmax_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VmaxByAmaxButton.Click 'Introducere aRock on Vs & Amax[Rock]
        Dim di As Drawing.Point
        Try
            di.X = Me.FlexibleDetailsGroup.Location.X + Me.ColumnGroupRight.Location.X + sender.Location.X + sender.Width + 15
            di.Y = Me.FlexibleWallGroup.Location.Y + Me.FlexibleDetailsGroup.Location.Y + Me.ColumnGroupRight.Location.Y + sender.Location.Y
            Me.ContextMenuVmax.Show(Me, di)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_CalcRdisplacement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CalcRDisplacementButton.Click

        Try
            ' CodeValueTextBox is set to 0 before the radio check, so it is reset even when the
            ' method exits early.
            Me.CodeValueTextBox.Text = 0
            Dim Indice As Integer = -1
            If Me.LiaoWhitmanRadio.Checked = True Then
                Indice = 0
            End If
            ' RichardsElmsRadio is tested second, so it wins if both radios were checked. If
            ' neither is checked, only a message is shown.
            If Me.RichardsElmsRadio.Checked = True Then
                Indice = 1
            End If
            If Indice = -1 Then
                MsgBox("Bifarea tip pamant Rock / Soil nu e selectata", MsgBoxStyle.OkOnly, "Info")
                Exit Sub
            End If
            Calc_aX_Displacement(Indice)
        Catch ex As Exception

        End Try
    End Sub
End Class
