Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the Ko (normally consolidated) estimate menu just below the clicked button; if the
    ''' menu fails to show, the exception is swallowed and the click does nothing.
    ''' </summary>
    Private Sub BTN_Est_KoNC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mub.Click
        ' The X offset adds the tab control's left edge, the button's container left, 3 pixels and
        ' the button's left. For example, 10 + 5 + 3 + 100 gives 118 in form client coordinates.
        ' sender is read late-bound here, outside the Try, so a sender without Parent/Left
        ' properties would raise rather than be swallowed.
        Dim ptLocation As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        ' The Y offset stacks the tab control top, the Ko group top and the container top, then
        ' adds 69 pixels so the menu drops below the button rather than covering it.
        Dim ptLocation2 As Integer = Me.MainTabs.Location.Y + Me.KoNcGroup.Location.Y + sender.Parent.Top + 69
        Try
            Me.KoNcMenu.Show(Me, ptLocation, ptLocation2)
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Estimates Ko with the 1 - sin(phi) relation from the selected layer's friction angle in
    ''' degrees, and stores it both in the layer and in the text box.
    ''' </summary>
    Private Sub EST_KoJacky_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KoJackyMenuItem.Click
        Try
            ' SelectedIndex is -1 when no layer is selected. Any exception from indexing is caught
            ' below, which leaves both the layer and the text box unchanged.
            Dim index = Me.LayerListBox.SelectedIndex + 0
            Dim angulo As Double
            angulo = Me._layers(index).FrictionAngle * Math.PI / 180
            ' For soil type index 0, the constant-volume friction angle replaces the peak angle
            ' read just above. Worked example: 30 degrees gives 1 - sin(30°) = 0.5.
            If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                angulo = Me._layers(index).ConstantVolumeFrictionAngle * Math.PI / 180
            End If
            Dim valor As Double = 1 - Math.Sin(angulo)
            Me._layers(index).KoNormallyConsolidated = valor
            ' The layer is written before the text box, so a failure between them cannot show a
            ' value that was never stored. The Double is converted implicitly to text.
            Me.KoNcText.Text = valor
        Catch ex As System.Exception
        End Try
        Exit Sub
    End Sub
    Private Sub BTTN_Est_KpCV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mud.Click
        ' _layerCount acts as a mode flag for the shared Kp menu handlers. Mode 0 targets the
        ' constant-volume coefficient (KpCvText / PassiveCoefficientCv).
        Me._layerCount = 0
        Dim ptLocation As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        Dim ptLocation2 As Integer = Me.MainTabs.Location.Y + Me.KpGroup.Location.Y + sender.Parent.Top + 69
        Try
            Me.KpMenu.Show(Me, ptLocation, ptLocation2)
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub BTN_Est_KpP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles muc.Click
        ' Mode 3 targets the peak/Rankine coefficient (KpPText / RankinePassiveCoefficient). Both
        ' buttons open the same KpMenu, so this flag is the only thing telling the handlers which
        ' field to fill.
        Me._layerCount = 3
        Dim ptLocation As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        Dim ptLocation2 As Integer = Me.MainTabs.Location.Y + Me.KpGroup.Location.Y + sender.Parent.Top + 69
        Try
            Me.KpMenu.Show(Me, ptLocation, ptLocation2)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes the coefficient already typed in the target text box and writes it back to that box
    ''' and to the selected layer. Unparsable text falls back to 1. If _layerCount is neither 0 nor
    ''' 3, Kq stays 0 and nothing is written.
    ''' </summary>
    Private Sub MN_Kp_Est_Graph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KpEstGraphMenuItem.Click
        Dim Kq As Double
        Dim index As Integer
        If Me._layerCount = 0 Then
            Try
                Dim value2 As Double = CDbl(Me.AngleTextBox.Text)
            Catch ex As Exception
                Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
            End Try
            Try
                Kq = CDbl(Me.KpCvText.Text)
            Catch ex As Exception
                Kq = 1
            End Try
        End If
        If Me._layerCount = 3 Then
            If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                Try
                    Dim value2 As Double = CDbl(Me.FRpeakText.Text)
                Catch ex As Exception
                    Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
                End Try
                Try
                    Kq = CDbl(Me.KpPText.Text)
                Catch ex As Exception
                    Kq = 1
                End Try
            Else
                Try
                    Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
                Catch ex As Exception
                End Try
                Try
                    Kq = CDbl(Me.KpPText.Text)
                Catch ex As Exception
                    Kq = 1
                End Try
            End If
        End If
        Try
            index = Me.LayerListBox.SelectedIndex + 0
            If Me._layerCount = 0 Then
                Me.KpCvText.Text = Kq
                Me._layers(index).PassiveCoefficientCv = Kq
            End If
            If Me._layerCount = 3 Then
                Me.KpPText.Text = Kq
                Me._layers(index).RankinePassiveCoefficient = Kq
            End If
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Rankine Kp estimate: chooses an angle source by mode, computes the coefficient through
    ''' EarthPressure.Rankine_Kp and saves it to the field selected by _layerCount.
    ''' </summary>
    Private Sub MN_Kp_Est_Rankine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KpEstRankineMenuItem.Click
        Dim kp, Kq As Double
        Dim index As Integer
        ' Each mode first tries its own angle box and then DefaultValueText. If both fail to
        ' parse, the angle is 0. In mode 3, only soil type 0 reads the peak angle; other soil
        ' types go straight to the default value.
        Select Case Me._layerCount
            Case 0
                Try
                    kp = CDbl(Me.AngleTextBox.Text)
                Catch ex As Exception
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch exb As Exception
                        kp = 0
                    End Try
                End Try
            Case 3
                If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                    Try
                        kp = CDbl(Me.FRpeakText.Text)
                    Catch ex As Exception
                        Try
                            kp = CDbl(Me.DefaultValueText.Text)
                        Catch exb As Exception
                            kp = 0
                        End Try
                    End Try
                Else
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch ex As Exception
                        kp = 0
                    End Try
                End If
        End Select
        Try
            ' The result is rounded to 2 decimals with Math.Round's default round-half-to-even. If
            ' the calculation throws, Kq becomes 1 so a usable coefficient is still stored.
            Kq = System.Math.Round(EarthPressure.Rankine_Kp(kp), 2)
        Catch ex As Exception : Kq = 1
        End Try
        Try
            index = Me.LayerListBox.SelectedIndex + 0
            ' Only modes 0 and 3 write anything. Here the layer is updated before the text box,
            ' the reverse of the order in the Graph handler.
            Select Case Me._layerCount
                Case 0
                    Me._layers(index).PassiveCoefficientCv = Kq
                    Me.KpCvText.Text = Kq
                Case 3
                    Me._layers(index).RankinePassiveCoefficient = Kq
                    Me.KpPText.Text = Kq
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same angle selection and storage as the Rankine Kp handler. The only difference is that the
    ''' coefficient comes from EarthPressure.Caquot_Kp.
    ''' </summary>
    Private Sub MN_Kp_Est_Caquot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KpEstCaquotMenuItem.Click
        Dim kp, Kq As Double
        Dim index As Integer
        Select Case Me._layerCount
            Case 0
                Try
                    kp = CDbl(Me.AngleTextBox.Text)
                Catch ex As Exception
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch exb As Exception
                        kp = 0
                    End Try
                End Try
            Case 3
                If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                    Try
                        kp = CDbl(Me.FRpeakText.Text)
                    Catch ex As Exception
                        Try
                            kp = CDbl(Me.DefaultValueText.Text)
                        Catch exb As Exception
                            kp = 0
                        End Try
                    End Try
                Else
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch ex As Exception
                        kp = 0
                    End Try
                End If
        End Select
        Try
            ' The extra arguments 0, 0, True, False are passed as fixed values. The result is
            ' rounded to 2 decimals, with a fallback of 1 if the call throws.
            Kq = System.Math.Round(EarthPressure.Caquot_Kp(kp, 0, 0, True, False), 2)
        Catch ex As Exception : Kq = 1
        End Try
        Try
            index = Me.LayerListBox.SelectedIndex + 0
            Select Case Me._layerCount
                Case 0
                    Me._layers(index).PassiveCoefficientCv = Kq
                    Me.KpCvText.Text = Kq
                Case 3
                    Me._layers(index).RankinePassiveCoefficient = Kq
                    Me.KpPText.Text = Kq
            End Select
        Catch EX As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rankine Ka estimate: same angle selection as the Kp handlers, but the result goes to the
    ''' active coefficients (ActiveCoefficientCv or RankineActiveCoefficient) and their text boxes.
    ''' </summary>
    Private Sub MN_EstKa_Rankine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KaEstRankineMenuItem.Click
        Dim kp, Kq As Double
        Dim index As Integer
        Select Case Me._layerCount
            Case 0
                Try
                    kp = CDbl(Me.AngleTextBox.Text)
                Catch ex As Exception
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch exb As Exception
                        kp = 0
                    End Try
                End Try
            Case 3
                If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                    Try
                        kp = CDbl(Me.FRpeakText.Text)
                    Catch ex As Exception
                        Try
                            kp = CDbl(Me.DefaultValueText.Text)
                        Catch exb As Exception
                            kp = 0
                        End Try
                    End Try
                Else
                    ' There is no explicit fallback here. A parse failure leaves kp at its initial
                    ' Double value of 0, the same outcome as the explicit 0 in the other branches.
                    Try
                        kp = CDbl(Me.DefaultValueText.Text)
                    Catch ex As Exception
                    End Try
                End If
        End Select
        Try
            ' Rounded to 2 decimals, with a fallback of 1 if Rankine_Ka throws.
            Kq = System.Math.Round(EarthPressure.Rankine_Ka(kp), 2)
        Catch ex As Exception : Kq = 1
        End Try
        Try
            index = Me.LayerListBox.SelectedIndex + 0
            Select Case Me._layerCount
                Case 0
                    Me._layers(index).ActiveCoefficientCv = Kq
                    Me.KaCvText.Text = Kq
                Case 3
                    Me._layers(index).RankineActiveCoefficient = Kq
                    Me.KaPText.Text = Kq
            End Select
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Like the Kp Graph handler, this keeps the typed Ka value (1 if unparsable) and writes it
    ''' back to the box and the layer. Unlike the Rankine handlers, it branches on _columnCount
    ''' rather than _layerCount.
    ''' </summary>
    Private Sub MN_EstKa_Graph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KaEstGraphMenuItem.Click
        Dim ka As Double
        Dim kp As Double
        Dim index As Integer
        Try
            kp = CDbl(Me.KaInputText.Text)
        Catch EX As System.Exception
            kp = 1
        End Try
        If kp = 0 Then kp = 1
        ' With _columnCount = 0, the constant-volume Ka box is the source and target. With 3, the
        ' peak/Rankine Ka box is used. Any other value writes nothing.
        If Me._columnCount = 0 Then
            Try
                Dim value2 As Double = CDbl(Me.AngleTextBox.Text)
            Catch ex As Exception
                Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
            End Try
            Try
                ka = CDbl(Me.KaCvText.Text)
            Catch ex As Exception
                ka = 1
            End Try
        End If
        If Me._columnCount = 3 Then
            If Me.SoilTypeComboBox.SelectedIndex = 0 Then
                Try
                    Dim value2 As Double = CDbl(Me.FRpeakText.Text)
                Catch ex As Exception
                    Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
                End Try
                Try
                    ka = CDbl(Me.KaPText.Text)
                Catch ex As Exception
                    ka = 1
                End Try
            Else
                Try
                    Dim value7 As Double = CDbl(Me.DefaultValueText.Text)
                Catch ex As Exception
                End Try
                Try
                    ka = CDbl(Me.KaPText.Text)
                Catch ex As Exception
                    ka = 1
                End Try
            End If
        End If
        Try
            index = Me.LayerListBox.SelectedIndex + 0
            If Me._columnCount = 0 Then
                Me.KaCvText.Text = ka
                Me._layers(index).ActiveCoefficientCv = ka
            End If
            If Me._columnCount = 3 Then
                Me.KaPText.Text = ka
                Me._layers(index).RankineActiveCoefficient = ka
            End If
        Catch ex As System.Exception
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets both flags to 0 because the Ka menu handlers read different flags: Rankine reads
    ''' _layerCount and Graph reads _columnCount. This way every choice in KaCvMenu targets the
    ''' constant-volume Ka.
    ''' </summary>
    Private Sub BTN_KaCV_Est_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles muf.Click
        Me._layerCount = 0
        Me._columnCount = 0
        Dim ptLocation As Integer = Me.MainTabs.Location.X + sender.Parent.Left + 3 + sender.Left
        ' The Y offset adds both the KaCv group and Kp group tops, plus the container top and 69
        ' pixels, to position the menu under this button.
        Dim ptLocation2 As Integer = Me.MainTabs.Location.Y + Me.KaCvGroup.Location.Y + Me.KpGroup.Location.Y + sender.Parent.Top + 69
        Try
            Me.KaCvMenu.Show(Me, ptLocation, ptLocation2)
        Catch ex As System.Exception
        End Try
    End Sub

End Class
