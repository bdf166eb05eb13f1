Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form


    '***   ANCHORAGE Results
    Private Sub UpdateResults(ByVal AncorageX As SoilReinforcement.Support, ByVal i As Integer)

        Dim AncPrecForce As Integer = CountryLookup.Project3D.GeneralInfo.RoundingDigits
        Dim AncPrecMoment As Integer = CountryLookup.Project3D.GeneralInfo.AncorageMomentPrecision

        ' Any exception in the refresh below is swallowed, so a failure partway leaves the labels
        ' already written and the rest unchanged; the NumericUpDown and status steps after End Try
        ' still run.
        Try

            ' When stage i has no results, none of the labels below are touched, so the form keeps
            ' whatever the previous call wrote.
            If AncorageX.ResultsExist(i) Then

                FieldLabel40.Text = Math.Round(AncorageX.AxialForces(i), 1)
                ' Axial force per unit of spacing, e.g. 250.0 with Spacing 2.5 shows 100.
                FieldLabel44.Text = Math.Round(AncorageX.AxialForces(i) / AncorageX.Spacing, 1)

                FieldLabel39.Text = Math.Round(AncorageX.MomentsPrimary(i), 1)

                FieldLabel51.Text = Math.Round(AncorageX.Elevations(i), 1)
                ' The elevation labels are filled here but hidden on the next lines; only the Type
                ' 2 pile branch below makes them visible again.
                FieldLabel45.Text = Math.Round(AncorageX.Elevations(i) / AncorageX.Spacing, NumericConstants.GetInt(3))
                FieldLabel51.Visible = False
                FieldLabel45.Visible = False
                FieldLabel50.Visible = False
                FieldLabel47.Visible = False
                FieldLabel43.Visible = False
                FieldLabel49.Visible = False

                NoteLabel.Text = CountryLookup.Project3D.GeneralInfo.TendonNumber
                ' These controls are hidden first so each Type case can re-show its own;
                ' FieldLabel04–15 are not reset here, so cases that must hide some of them (Type
                ' 7) do it explicitly.
                DetailLabel08.Visible = False
                DetailLabel09.Visible = False
                MainTabs.Visible = False

                ' Type picks the set of visible controls; a Type matched by no case keeps the
                ' reset state above.
                Select Case AncorageX.Type

                    Case 0
                        DetailLabel08.Visible = True
                        DetailLabel09.Visible = True

                    ' The pile angle of child support i is shown only when FemResults exists; any
                    ' failure, such as i beyond ChildSupports, is ignored and ValuePanel keeps its
                    ' previous visibility.
                    Case 8, 9, 10
                        Try
                            If AncorageX.FemResults IsNot Nothing Then
                                UnitLabel.Text = Math.Round(AncorageX.ChildSupports(i).PileAngle, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                                ValuePanel.Visible = True
                            End If
                        Catch ex As Exception
                        End Try

                    ' Type 1 shows all twelve field labels plus DetailLabel10/11, with no detail
                    ' tabs.
                    Case 1
                        FieldLabel11.Visible = True
                        FieldLabel05.Visible = True
                        FieldLabel14.Visible = True
                        FieldLabel08.Visible = True
                        FieldLabel13.Visible = True
                        FieldLabel07.Visible = True
                        FieldLabel12.Visible = True
                        FieldLabel06.Visible = True
                        FieldLabel15.Visible = True
                        FieldLabel10.Visible = True
                        FieldLabel09.Visible = True
                        FieldLabel04.Visible = True
                        DetailLabel10.Visible = True
                        DetailLabel11.Visible = True

                    ' Type 2 shows the same controls as Type 1 and adds the elevation labels for
                    ' piles.
                    Case 2
                        FieldLabel11.Visible = True
                        FieldLabel05.Visible = True
                        FieldLabel14.Visible = True
                        FieldLabel08.Visible = True
                        FieldLabel13.Visible = True
                        FieldLabel07.Visible = True
                        FieldLabel12.Visible = True
                        FieldLabel06.Visible = True
                        FieldLabel15.Visible = True
                        FieldLabel10.Visible = True
                        FieldLabel09.Visible = True
                        FieldLabel04.Visible = True
                        DetailLabel10.Visible = True
                        DetailLabel11.Visible = True
                        ' Only piles get back the six labels hidden at the top of the block.
                        If AncorageX.IsPile Then
                            FieldLabel51.Visible = True
                            FieldLabel45.Visible = True
                            FieldLabel50.Visible = True
                            FieldLabel47.Visible = True
                            FieldLabel43.Visible = True
                            FieldLabel49.Visible = True
                        End If

                    ' Type 3 shows a reduced field set and the detail tabs, then fills the detail
                    ' labels from the per-stage arrays.
                    Case 3
                        FieldLabel14.Visible = True
                        FieldLabel11.Visible = True
                        FieldLabel13.Visible = True
                        FieldLabel12.Visible = True
                        FieldLabel10.Visible = True
                        FieldLabel15.Visible = True
                        DetailLabel10.Visible = True
                        DetailLabel11.Visible = True
                        MainTabs.Visible = True
                        DetailLabel45.Visible = True
                        DetailLabel47.Visible = True
                        DetailLabel46.Visible = True
                        ' If one array lookup fails, the assignments before it stay and the
                        ' remaining ones in this block are skipped.
                        Try
                            DetailLabel13.Text = Math.Round(AncorageX.LeftMoments(i), NumericConstants.GetInt(3))
                            DetailLabel15.Text = Math.Round(AncorageX.AuxValue2(i), NumericConstants.GetInt(3))
                            DetailLabel19.Text = Math.Round(AncorageX.RightMoments(i), NumericConstants.GetInt(3))
                            DetailLabel18.Text = Math.Round(AncorageX.AuxValue3(i), NumericConstants.GetInt(3))
                            DetailLabel37.Text = Math.Round(AncorageX.AdhesionFactors(i), NumericConstants.GetInt(3))
                            DetailLabel36.Text = Math.Round(AncorageX.AuxValue7(i), NumericConstants.GetInt(3))
                            DetailLabel31.Text = Math.Round(AncorageX.AuxValue6(i), NumericConstants.GetInt(3))
                            DetailLabel30.Text = Math.Round(AncorageX.AuxValue8(i), NumericConstants.GetInt(3))
                            DetailLabel47.Text = Math.Round(AncorageX.AuxValue1(i), NumericConstants.GetInt(3))
                            DetailLabel42.Text = Math.Round(AncorageX.AuxValue9(i), NumericConstants.GetInt(3))
                            DetailLabel27.Text = Math.Round(AncorageX.AuxValue9(i), NumericConstants.GetInt(3))
                            DetailLabel24.Text = Math.Round(AncorageX.AuxValue4(i), NumericConstants.GetInt(3))
                            ' Unlike its neighbours, this value uses the project's DetailPrecision
                            ' for rounding.
                            DetailLabel50.Text = Math.Round(AncorageX.AuxValue11(i), CountryLookup.Project3D.GeneralInfo.DetailPrecision)
                        Catch ex As Exception
                        End Try

                    ' Type 6 is Type 3 plus the heel block panel, with three detail labels hidden
                    ' and both tab captions replaced from the string resource table.
                    Case 6
                        FieldLabel14.Visible = True
                        FieldLabel11.Visible = True
                        FieldLabel13.Visible = True
                        FieldLabel12.Visible = True
                        FieldLabel10.Visible = True
                        FieldLabel15.Visible = True
                        DetailLabel10.Visible = True
                        DetailLabel11.Visible = True
                        MainTabs.Visible = True
                        DetailLabel45.Visible = True
                        DetailLabel47.Visible = True
                        DetailLabel46.Visible = True
                        DetailLabel50.Visible = False
                        DetailLabel52.Visible = False
                        DetailLabel51.Visible = False
                        FirstTab.Text = StringResources.Decode("", 61634)
                        SecondTab.Text = StringResources.Decode("", 63404)
                        HeelBlockPanel.Visible = True
                        Try
                            DetailLabel13.Text = Math.Round(AncorageX.LeftMoments(i), NumericConstants.GetInt(3))
                            DetailLabel15.Text = Math.Round(AncorageX.AuxValue2(i), NumericConstants.GetInt(3))
                            DetailLabel19.Text = Math.Round(AncorageX.RightMoments(i), NumericConstants.GetInt(3))
                            DetailLabel18.Text = Math.Round(AncorageX.AuxValue3(i), NumericConstants.GetInt(3))
                            DetailLabel37.Text = Math.Round(AncorageX.AdhesionFactors(i), NumericConstants.GetInt(3))
                            DetailLabel36.Text = Math.Round(AncorageX.AuxValue7(i), NumericConstants.GetInt(3))
                            DetailLabel31.Text = Math.Round(AncorageX.AuxValue6(i), NumericConstants.GetInt(3))
                            DetailLabel30.Text = Math.Round(AncorageX.AuxValue8(i), NumericConstants.GetInt(3))
                            DetailLabel47.Text = Math.Round(AncorageX.AuxValue1(i), NumericConstants.GetInt(3))
                            DetailLabel42.Text = Math.Round(AncorageX.AuxValue9(i), NumericConstants.GetInt(3))
                            DetailLabel27.Text = Math.Round(AncorageX.AuxValue9(i), NumericConstants.GetInt(3))
                            DetailLabel24.Text = Math.Round(AncorageX.AuxValue4(i), NumericConstants.GetInt(3))
                            DetailLabel50.Text = Math.Round(AncorageX.AuxValue11(i), CountryLookup.Project3D.GeneralInfo.DetailPrecision)
                            ' The heel block value is written last, so a failure in any earlier
                            ' lookup leaves it unchanged.
                            HeelBlockLabel.Text = Math.Round(AncorageX.Anchors(i), NumericConstants.GetInt(3))
                        Catch ex As Exception
                        End Try

                    ' Type 7 hides several labels explicitly, because the reset above does not
                    ' cover FieldLabel04–15 and an earlier call may have shown them.
                    Case 7
                        DetailLabel08.Visible = True
                        DetailLabel09.Visible = True
                        FieldLabel11.Visible = True
                        FieldLabel14.Visible = False
                        FieldLabel08.Visible = False
                        FieldLabel13.Visible = False
                        FieldLabel07.Visible = False
                        FieldLabel12.Visible = False
                        FieldLabel06.Visible = False
                        FieldLabel15.Visible = True
                        FieldLabel10.Visible = False
                        FieldLabel09.Visible = False
                        FieldLabel04.Visible = False
                        DetailLabel10.Visible = True
                        DetailLabel11.Visible = True

                End Select

                ' This has its own Try so a missing factor of safety does not stop the capacity
                ' values below.
                Try
                    DetailLabel10.Text = Math.Round(AncorageX.FS_ULT(i), NumericConstants.GetInt(2))
                Catch ex As Exception
                End Try

                ' VB reads each "Type = X = False" as "(Type = X) = False", so this branch runs
                ' when Type matches neither constant; otherwise the Else clears the capacity
                ' fields.
                If AncorageX.Type = NumericConstants.GetInt(15) = False And AncorageX.Type = NumericConstants.GetInt(16) = False Then

                    FieldLabel19.Text = Math.Round(AncorageX.PallSTR(i), AncPrecForce)
                    FieldLabel18.Text = Math.Round(AncorageX.PultSTR(i), AncPrecForce)

                    FieldLabel35.Text = Math.Round(AncorageX.Pall(i), AncPrecForce)
                    FieldLabel32.Text = Math.Round(AncorageX.Pult(i), AncPrecForce)

                    ' Geotechnical capacities are shown for Type 0 and for three further types
                    ' given by constants; each of these types fills both allowable and ultimate.
                    If AncorageX.Type = 0 Or AncorageX.Type = NumericConstants.GetInt(19) Or AncorageX.Type = NumericConstants.GetInt(21) Or AncorageX.Type = NumericConstants.GetInt(20) Then

                        FieldLabel22.Text = Math.Round(AncorageX.PallGEO(i), AncPrecForce)
                        FieldLabel26.Text = Math.Round(AncorageX.PultGEO(i), AncPrecForce)

                        ' The geotechnical factor of safety is written only when WallIndexEnd is
                        ' negative; otherwise DetailLabel08 keeps its earlier text.
                        If AncorageX.WallIndexEnd < 0 Then
                            Try
                                DetailLabel08.Text = Math.Round(AncorageX.FS_GEO(i), NumericConstants.GetInt(2))
                            Catch ex As Exception
                            End Try
                        End If

                    ElseIf AncorageX.Type = NumericConstants.GetInt(3) And AncorageX.IsPile = True Then

                        ' The pile test comes first, so a Type 3 pile that is also connected to a
                        ' heel block takes this branch and gets both values.
                        FieldLabel22.Text = Math.Round(AncorageX.PallGEO(i), AncPrecForce)
                        FieldLabel26.Text = Math.Round(AncorageX.PultGEO(i), AncPrecForce)
                    ElseIf AncorageX.Type = NumericConstants.GetInt(3) And AncorageX.IsConnectedToHeelBlock = True Then
                        ' A heel-block connection fills only the allowable value, so FieldLabel26
                        ' keeps its previous text.
                        FieldLabel22.Text = Math.Round(AncorageX.PallGEO(i), AncPrecForce)

                    ElseIf AncorageX.Type = NumericConstants.GetInt(18) Then
                        FieldLabel22.Text = Math.Round(AncorageX.PallGEO(i), AncPrecForce)
                        FieldLabel26.Text = Math.Round(AncorageX.PultGEO(i), AncPrecForce)
                    Else
                        ' Types with no geotechnical check get blank fields rather than stale
                        ' numbers.
                        FieldLabel22.Text = ""
                        FieldLabel26.Text = ""

                    End If

                    ' These types show all four layer values and force FieldLabel13 visible,
                    ' whatever the case block above did.
                    If AncorageX.Type = 1 Or AncorageX.Type = NumericConstants.GetInt(3) Or AncorageX.Type = NumericConstants.GetInt(18) Then

                        FieldLabel13.Text = Math.Round(AncorageX.LayerForces(i), AncPrecMoment)
                        FieldLabel07.Text = Math.Round(AncorageX.OverloadValues(i), AncPrecMoment)


                        FieldLabel12.Text = Math.Round(AncorageX.Depths(i), AncPrecMoment)
                        FieldLabel06.Text = Math.Round(AncorageX.AxialForces2(i), AncPrecMoment)

                        FieldLabel13.Visible = True


                    ElseIf AncorageX.Type = NumericConstants.GetInt(2) Or AncorageX.Type = NumericConstants.GetInt(17) Then

                        ' These types have no overload or second axial value, so those two fields
                        ' are blanked.
                        FieldLabel12.Text = Math.Round(AncorageX.Depths(i), AncPrecMoment)
                        FieldLabel13.Text = Math.Round(AncorageX.LayerForces(i), AncPrecMoment)
                        FieldLabel07.Text = ""
                        FieldLabel06.Text = ""
                    Else
                        FieldLabel12.Text = ""
                        FieldLabel13.Text = ""
                        FieldLabel07.Text = ""
                        FieldLabel06.Text = ""

                    End If


                    Try
                        ' The stress check has its own Try so a failure here does not skip the
                        ' stage labels below.
                        FieldLabel28.Text = Math.Round(AncorageX.StressCheck(i), NumericConstants.GetInt(2))
                    Catch ex As Exception
                    End Try

                Else

                    FieldLabel40.Text = Math.Round(AncorageX.AxialForces(i), 1)
                    FieldLabel44.Text = Math.Round(AncorageX.AxialForces(i) / AncorageX.Spacing, 1)

                    ' Every capacity and layer field is blanked so values from a previously shown
                    ' support do not remain for these types.
                    FieldLabel19.Text = ""
                    FieldLabel22.Text = ""
                    FieldLabel18.Text = ""
                    FieldLabel26.Text = ""
                    FieldLabel28.Text = ""
                    FieldLabel35.Text = ""
                    FieldLabel32.Text = ""
                    FieldLabel12.Text = ""
                    FieldLabel13.Text = ""
                    FieldLabel07.Text = ""
                    FieldLabel06.Text = ""
                    DetailLabel08.Text = ""

                End If

                ' A Nothing entry leaves the previous stage text in place instead of clearing it.
                If AncorageX.StageLabel1(i) IsNot Nothing Then
                    ChangeTypeInfoLabel.Text = AncorageX.StageLabel1(i)
                End If

                If AncorageX.StageLabel2(i) IsNot Nothing Then
                    ChangeTypeNoteLabel.Text = AncorageX.StageLabel2(i)
                End If

                ' AndAlso means the PultSTR/PultGEO arrays are read only for Type 0 with a
                ' negative WallIndexEnd; the note appears when the structural ultimate is below
                ' the geotechnical one, and nothing here hides it again.
                If AncorageX.Type = 0 AndAlso AncorageX.WallIndexEnd < 0 AndAlso AncorageX.PultSTR(i) < AncorageX.PultGEO(i) Then
                    SecondaryLabel.Visible = True
                    SecondaryLabel.Text = StringResources.Decode("", 62625)
                    SecondaryLabel.ForeColor = Color.Black
                End If

            End If

        Catch ex As Exception

        End Try

        ' This runs even when no results exist and sits outside any Try; NumericUpDown.Value
        ' throws ArgumentOutOfRangeException for a value outside Minimum..Maximum, and that
        ' exception reaches the caller.
        DepthNumericUpDown.Value = AncorageX.MomentEffective


        ' Status update errors are ignored so they cannot interrupt the result refresh.
        Try
            UpdateStatusParatie()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Items are appended to HeelBlockComboBox without clearing it first; the parameter is ByRef
    ''' but is never reassigned.
    ''' </summary>
    Private Sub UpdateHeelBlocks(ByRef a As SummaryTableBuilder.DesignSection)
        ' With no footings, the checkbox and combo are disabled and a single placeholder item is
        ' added, so the combo is never left empty.
        If a.FootingList.Count = 0 Then
            CType(ConnectToHeelBlockCheckBox, Control).Enabled = False ' da bude disativirano
            HeelBlockComboBox.Items.Add("Empty")
            HeelBlockComboBox.Enabled = False
            Exit Sub
        End If


        For hb = 0 To a.FootingList.Count - 1

            ' Each entry is the zero-based index plus the footing name, e.g. index 0 named "A"
            ' gives "0 el=A"; an entry's position matches its index in FootingList.
            HeelBlockComboBox.Items.Add(hb & " el=" & a.FootingList(hb).Name)
        Next

    End Sub

    ''' <summary>
    ''' Validation failures are raised as exceptions with French messages, which the Validating
    ''' handlers turn into ErrorNotifier text.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal a As Object)


        ' The property is read by late binding from the value object, with its name taken from the
        ' string resource table; a result of zero is rejected before any numeric test.
        If CallByName(a.Value(), StringResources.Decode("", 57948), CallType.Get) = 0 Then
            Throw New Exception("Référence d'entrée invalide!!!")
        End If

        ' IsNumeric works on the string form, so an empty string also counts as non-numeric and
        ' throws.
        Dim isNum As Boolean = IsNumeric(CStr(a.Value()))

        If Not isNum Then
            Throw New Exception("Valeur invalide!!!")
        End If

        If isNum = True Then
            ' CLng rounds half to even before the sign test, so -0.4 and -0.5 become 0 and pass,
            ' while -0.6 becomes -1 and is rejected.
            If CLng(a.Value()) < 0 Then Throw New Exception("Valeur négative!!!")
        End If
    End Sub


    ''' <summary>
    ''' Unlike ValidatePositiveNumber, a zero property result here clears the value and returns
    ''' without error, and negative numbers are accepted.
    ''' </summary>
    Private Sub ValidateNumber(ByVal a As Object)


        If CallByName(a.Value, StringResources.Decode("", 60791), CallType.Get) = 0 Then
            a.Value = ""
            Exit Sub
        End If


        Dim isNum As Boolean = IsNumeric(CStr(a.Value))

        If Not isNum Then
            Throw New Exception("Valeur invalide!!!")

        End If
    End Sub

#Region "****************** Validation *****************************"
    ''' <summary>
    ''' Clears the error icon once RtWallBox passes validation.
    ''' </summary>
    Private Sub TXT_X_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles RtWallBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub
    Private Sub TXT_X_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RtWallBox.Validating
        Try
            ValidateNumber(sender)

            ' The Z box is read as well because the X limits depend on elevation; non-numeric Z
            ' text makes CDbl throw, and the catch reports that on the X box.
            Dim Req As Double = CDbl(sender.Text)
            Dim EL_new As Double = CDbl(ZTextBox.Text)

            ' The X limits are recomputed from the real-time wall at the new elevation only when a
            ' wall is selected and it uses real-time data; otherwise _xMin/_xMax keep their
            ' previous values.
            If Me._currentSettings.WallIndex >= 0 Then
                If CountryLookup.Project3D.DesignSections(Me._sectionIndex).Walls(_currentSettings.WallIndex).MyWall.UseRT_Wall Then
                    Dim raster As WallData = CountryLookup.Project3D.DesignSections(Me._sectionIndex).GetRealTimeWall(_currentSettings.WallIndex)
                    WallStressCalculator.Find_RT_Xlimits_AtEL(raster, EL_new, _xMin, _xMax)
                End If
            End If

            ' The range check applies only when the box is enabled and _considerXlimits is set;
            ' e.g. with limits 0 and 5, an entry of 6 is rejected and 5 is accepted.
            If RtWallBox.Enabled = True Then
                If Me._considerXlimits = True Then
                    If (Req < _xMin) Or (Req > _xMax) Then
                        Throw New Exception("Valeur Requa ne doit pas être inférieure à " & Math.Round(_xMin, NumericConstants.GetInt(3)) & " ou supérieure à " & Math.Round(_xMax, NumericConstants.GetInt(3)))
                    End If

                End If
            End If

        Catch ex As Exception
            ' Setting Cancel keeps the focus in the box until a valid value is entered.
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub TXT_Z_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles ZTextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub
    Private Sub TXT_Z_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ZTextBox.Validating
        Try
            ValidateNumber(sender)


            Dim Req As Double = CDbl(sender.Text)

            ' The bounds are inclusive: a value equal to _bottomLimit or _topLimit passes.
            If ZTextBox.Enabled = True Then
                If (Req < _bottomLimit) Or (Req > _topLimit) Then
                    Throw New Exception("Valeur Requa ne doit pas être inférieure à " & Math.Round(_bottomLimit, NumericConstants.GetInt(3)) & " ou supérieure à " & Math.Round(_topLimit, NumericConstants.GetInt(3)))
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ErrorNotifier.SetError(sender, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Clears the error icon once STextBox passes validation.
    ''' </summary>
    Private Sub TXT_S_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles STextBox.Validated
        ErrorNotifier.SetError(sender, "")
    End Sub
#End Region


End Class
