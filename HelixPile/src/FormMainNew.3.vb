Imports System.Math

Partial Public Class FormMainNew
    Inherits UserControl

    ''' <summary>
    ''' Runs typed commands when Enter is pressed in the command box. Any other key jumps straight
    ''' to SkipKEys1, then to UpdateCommand. After a handled command, GoTo SkipKEys re-examines
    ''' links if needed, clears the box and redraws. Every path except the Exit Sub in
    ''' Set_Default_PREF ends at UpdateCurrentCommand. The commands share ClickCount and the
    ''' UnitConversions point arrays across key presses, so point entry spans several Enter presses.
    ''' </summary>
    Public Sub MTXT_COMMAND_KD(sender As Object, ex As KeyEventArgs) Handles CommandInput.KeyDown
        Dim MaxSliceLenghts As Integer

        ' Finds the largest last-stage index over all design sections; sections with 3 and 5
        ' stages give 4.
        For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
            MaxSliceLenghts = Max(MaxSliceLenghts, CountryLookup.Project3D.DesignSections(i).Stages.Count - 1)
        Next
        Dim MyText As String
        Dim MyCommand As String
        Dim StrTemp As String
        Dim sTitle As String
        Dim MyAnswer As Integer
        Dim i1 As Integer
        Dim ENTER_34 As Boolean
        Dim DoNotLoadSurfaceLoadings As Boolean
        Dim px As Double
        Dim py As Double
        Dim pz As Double
        Dim IsPoint As Boolean
        Dim Separator As String
        Dim OptionFlag As Boolean
        Dim DS_Parent As Integer
        Dim StageRef As StageListHelpers.StageSettings
        ' All command comparisons below run against this upper-cased copy. Point-entry commands
        ' re-read the raw CommandInput.Text instead.
        MyText = CommandInput.Text.ToUpper


        ' The key code is kept in i1, and i1 is later reused as a string index. Non-Enter keys
        ' jump to SkipKEys1 before that reuse, so the backspace test there still sees the key
        ' code.
        i1 = ex.KeyValue
        ' Stage index and calculated flags are snapshotted before any command runs. Every later
        ' use of currentStage sees this value even if a command changes stages.
        Dim currentStage As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).CurrentStage
        Dim MyDSSstageIsCalculated As Boolean = CountryLookup.Project3D.DesignSections(nSectionCur).Stages(currentStage).IsCalculated
        Dim MyDSisCalculated As Boolean = CountryLookup.Project3D.DesignSections(nSectionCur).IsCalculated

        Dim DS_MOTHER_ As Integer
        ' DS_MOTHER_ still holds its default 0 when passed here. The returned parent index is the
        ' section most commands below act on.
        DS_MOTHER_ = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DS_MOTHER_)
        Try
            ' Keys.Insert (45) with an empty box starts rubber-band selection by calling the
            ' mouse-down handler with Nothing for its event args. It then skips to SkipKEys, which
            ' redraws. A failure is swallowed and normal key handling continues.
            If i1 = 45 And MyText = "" Then
                RubberBanding_MC = True
                Me_MouseDown(Me, Nothing)
                GoTo SkipKEys
            End If
        Catch ex1 As Exception
        End Try


        ' Only Enter runs commands; any other key goes to SkipKEys1 for the backspace check.
        If i1 = Keys.Enter Then

            ' These three checks are separate Ifs, so after setting a flag execution still
            ' continues into the command chain below.
            If MyText = "Default_SOIL_Codes Initial State 1" Then
                SettingsGroup.Visible = True
                SettingsGroup.Enabled = True
            End If
            If MyText = "Default_SOIL_Codes  Ideal 2" Then
                SettingsGroup.Visible = False
                SettingsGroup.Enabled = False
            End If
            If MyText = "TIP_RESULTS_LEGEND" Or MyText = "RESULTS_LEGEND" Then
                UnitConversions.HasSoil = True
            End If
            ' Inside this block only one of the named ElseIf commands runs. The Else branch holds
            ' many independent checks that run in turn until one ends with GoTo SkipKEys.
            If MyText <> "UnlimStl" Then
                If MyText = "Default_SOIL_Codes" Then
                    SoilCodeDefaults.Set_DefaultSoilCodes(SoilCodeDefaults.Columns)

                ElseIf MyText = "Set_Default_PREF" Then
                    ' The reference value comes from the resource table and is swapped for English
                    ' units; empty (Nothing) sleeves are skipped. Exit Sub returns at once, so the
                    ' box is not cleared, nothing is redrawn and UpdateCurrentCommand is not
                    ' called.
                    Dim mPref As Double = BinaryResources.GetDouble(11)
                    If CountryLookup.Project3D.GeneralInfo.UnitSystem = eUnitSystem.English Then
                        mPref = BinaryResources.GetDouble(88)
                    End If

                    For Each BB As EarthPressure.SoilLayer2 In CountryLookup.Project3D.Sleeves
                        If BB IsNot Nothing Then
                            BB.Pref = mPref
                        End If
                    Next
                    Exit Sub

                ElseIf MyText = "Set_Default_PILEstrCodes" Then
                    BuildingCodeTables.SetUpPILEstrCodes(BuildingCodeTables.Standards)
                ElseIf MyText = "Reset_CustomLinel" Then
                    ' Turns off custom line mode for the parent section and empties its surface
                    ' lines. A Clear that throws, such as on a Nothing list, is ignored. The flag
                    ' makes SkipKEys re-examine links.
                    CountryLookup.Project3D.DesignSections(DS_MOTHER_).UseCustomLineMode = False
                    Try
                        CountryLookup.Project3D.DesignSections(DS_MOTHER_).SurfaceLines.Clear()
                    Catch E1 As Exception
                    End Try
                    DoNotLoadSurfaceLoadings = True

                Else

                    ' These checks run on every Enter that reaches the Else branch, whatever the
                    ' command text; only a GoTo SkipKEys stops the rest.
                    If MyText = "POINTS_LOAD" Or MyText = "DIST_LOAD" Then
                        UnitConversions.HasSoil = False
                    End If

                    If MyText = "RxnLoc" Then
                        UnitConversions.MemberFlags(18) = True
                    End If

                    If MyText = "RxnPrf" Then
                        UnitConversions.MemberFlags(18) = False
                    End If

                    ' When the current stage of the parent section uses EQ, its two EQ components
                    ' are copied as absolute values on every such Enter, not only for a matching
                    ' command.
                    If CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(currentStage).EQ_Use Then
                        sisImax = Abs(CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(currentStage).EQ_ax)
                        sisJmax = Abs(CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(currentStage).EQ_az)
                    End If


                    Try
                        ' Substring(1, 23) throws on text shorter than 24 characters. The
                        ' surrounding Catch then skips both prefix checks silently.
                        If MyText.Substring(1, 23) = "ResultDataSeriesSettings" Then
                            Dim iSeries As Integer = 41
                            Try
                                ' The series number is read from character 13 to the end. iSeries
                                ' starts at 41 and falls back to 377 if that text does not
                                ' convert.
                                iSeries = CInt(MyText.Substring(13, MyText.Length - 13))
                            Catch ex1 As Exception
                                iSeries = 377
                            End Try
                            ' Resets the series settings for the chosen series, then their
                            ' language text, using the shared ground-layer and flag arrays.
                            SummaryTableBuilder.ResetResultDataSeriesSettings(UnitConversions.GroundLayers, UnitConversions.MemberFlags, iSeries)
                            SummaryTableBuilder.ResetResultDataSeriesSettingsLanguage(UnitConversions.GroundLayers, UnitConversions.StageCount)
                        End If
                        If MyText.Substring(1, 23) = "Use_A_Manual_SlidingFS=" Then
                            Dim iFS As Integer = 0
                            Try
                                ' Same parse as above: characters 13 onward become the diagram
                                ' type, defaulting to 0 on a bad number.
                                iFS = CInt(MyText.Substring(13, MyText.Length - 13))
                            Catch ex1 As Exception
                                iFS = 0
                            End Try
                            CountryLookup.Project3D.DesignSections(DS_MOTHER_).StackDiagramsTypeL = iFS

                        End If
                    Catch ex1 As Exception
                    End Try

                    Try

                        ' Finds the first occurrence of the separator text from
                        ' TextDecoder.Decode("", 63655). Without a separator IndexOf gives -1,
                        ' Substring throws and the Catch skips this command.
                        i1 = MyText.IndexOf(TextDecoder.Decode("", 63655), 0)
                        MyCommand = MyText.Substring(0, i1)
                        If MyCommand = "TypeL_Q=" Then
                            Dim iTemp As Integer
                            Dim iSeries As Integer
                            Dim MyVal As Boolean

                            ' The text is read as three fields: command, series index, boolean.
                            ' With separators at 8 and 11, characters 9 to 10 give the series
                            ' index and everything after 11 is passed to CBool.
                            iTemp = MyText.IndexOf(TextDecoder.Decode("", 63655), i1 + 1)
                            iSeries = CInt(MyText.Substring(i1 + 1, iTemp - i1 - 1))
                            i1 = iTemp + 1
                            iTemp = MyText.Length
                            MyCommand = MyText.Substring(i1, iTemp - i1)
                            ' CBool throws on text that is not a boolean form. The Catch then
                            ' leaves MemberFlags unchanged.
                            MyVal = CBool(MyCommand)
                            UnitConversions.MemberFlags(iSeries) = MyVal
                        End If

                    Catch ex1 As Exception
                    End Try

                    Try
                        ' Renames every stage of the parent section to its index and retitles the
                        ' matching tab. A stage without a tab makes TabPages throw, which stops
                        ' the renaming at that stage.
                        If MyText = "ReNumberSlices" Then

                            Dim i2out As Integer
                            i2out = CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages.Count - 1
                            For i As Integer = 0 To i2out
                                CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(i).Name = i
                                SectionTabs.TabPages(i).Text = i.ToString
                            Next


                        End If
                        If MyText = "ReNumberStages" Then
                            Dim j4 As Integer
                            j4 = CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages.Count - 1
                            For i As Integer = 0 To j4
                                ' Each stage gets a prefix plus its index. When StageCount is 1
                                ' the name is overwritten with a second prefix, while the tab
                                ' keeps the first one.
                                CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(i).Name = TextDecoder.Decode("", 61348) & CStr(i)
                                If UnitConversions.StageCount = 1 Then
                                    CountryLookup.Project3D.DesignSections(DS_MOTHER_).Stages(i).Name = TextDecoder.Decode("", 62952) & CStr(i)
                                End If
                                SectionTabs.TabPages(i).Text = TextDecoder.Decode("", 61348) & CStr(i)
                            Next


                        End If
                    Catch ex1 As Exception
                    End Try
                    Try

                        If MyText = "Reset_UNIT_SYSTEM" Then

                            ' Clears calculated results for the parent section only; the _ALL form
                            ' below loops over every section from 0 to the upper bound.
                            SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(DS_MOTHER_), False)
                            ParentForm.Invalidate()

                            GoTo SkipKEys
                        End If
                    Catch ex1 As Exception
                    End Try
                    Try

                        If MyText = "Reset_UNIT_SYSTEM_ALL" Then
                            For i As Integer = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                                SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(i), False)
                            Next
                            ParentForm.Invalidate()

                            GoTo SkipKEys
                        End If
                    Catch ex1 As Exception
                    End Try
                    Try

                        If MyText = "NO_CAD_MODE" Then
                            ' Sets the flag without GoTo, so the remaining checks still run.
                            CodeTables.IsPileCheckEnabled = True
                        End If
                    Catch ex1 As Exception
                    End Try
                    Try
                        If MyText = "Helical" Then
                            ' Only the form's constructor runs here with 0 and the parent section
                            ' index; nothing in this method shows or keeps the form.
                            Dim a2 As New FRM_Helical(0, DS_MOTHER_)
                        End If
                    Catch ex1 As Exception
                    End Try


                    Try
                        ' The value after the command is read from the separator's own position to
                        ' the end of the text. The NO_ prefixes differ from the positive ones at
                        ' the first character, so the order of these StartsWith tests does not
                        ' shadow them.
                        If MyText.StartsWith("INTERIOR_CLIP") Then
                            UnitConversions.FlagFk = True
                            i1 = MyText.IndexOf(TextDecoder.Decode("", 63655), 0)
                            UnitConversions.DefaultSpacing = CDbl(MyText.Substring(i1, MyText.Length - i1))
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("NO_INTERIOR_CLIP") Then
                            UnitConversions.FlagFk = False
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("ORIGINAL_BACKYARDCLIP") Then

                            UnitConversions.ShowTextBoxes = True
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("NO_ORIGINAL_BACKYARDCLIP") Then

                            UnitConversions.ShowTextBoxes = False
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("CROSSING_CLIP") Then

                            UnitConversions.UseTightLayout = True
                            i1 = MyText.IndexOf(TextDecoder.Decode("", 63655), 0)
                            UnitConversions.LoadFactor = CDbl(MyText.Substring(i1, MyText.Length - i1))
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("NO_CROSSING_CLIP") Then

                            UnitConversions.IsPreview = False
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("DUAL_MIN_BLOCK") Then

                            ' The separator search starts at index 20, so a separator inside the
                            ' first 20 characters is not used.
                            i1 = MyText.IndexOf(TextDecoder.Decode("", 63655), 20)
                            UnitConversions.MinimumValue = CDbl(MyText.Substring(i1, MyText.Length - i1))
                            GoTo SkipKEys
                        ElseIf MyText.StartsWith("DUAL_midbufferammount") Then

                            i1 = MyText.IndexOf(TextDecoder.Decode("", 63655), 20)
                            UnitConversions.MaximumValue = CDbl(MyText.Substring(i1, MyText.Length - i1))
                            GoTo SkipKEys
                        End If

                    Catch ex1 As Exception
                    End Try


                    Try
                        ' Reads an X position from character 21 onward and stores it in the shared
                        ' MouseX. It then builds an equivalent boring at that X for the current
                        ' stage of nSectionCur, not the parent section.
                        If MyText.StartsWith("INTERSEC_SURF_L") Then
                            Dim StrTempX As String
                            Dim i1x As Integer
                            Dim fpiSx As New BoringHelpers.Boring(False, False)

                            Dim i1t As New SurfaceLineModule.SurfaceLine

                            Dim textLength As Integer
                            textLength = MyText.Length

                            StrTempX = MyText.Substring(21, textLength - 21)

                            MouseX = CDbl(StrTempX)

                            i1t.GenerateEquivalentBoringAtX(currentStage, MouseX, CountryLookup.Project3D.DesignSections(nSectionCur), fpiSx, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)


                            StrTempX = ""
                            ' Lists layers 1 to Nlayers with their elevation rounded to three
                            ' places, so 12.34567 shows as 12.346. Each layer's soil name comes
                            ' from the sleeve that MyLayerIndex points to.
                            For i1x = 1 To fpiSx.Nlayers()
                                StrTempX = StrTempX & "Soil layer  " & CStr(i1x) & " Elev  = " & CStr(Math.Round(fpiSx.EL(i1x), 3)) & " " & CountryLookup.Project3D.Sleeves(fpiSx.MyLayerIndex(i1x)).Name & "  "

                            Next

                            MsgBox(StrTempX, MsgBoxStyle.OkOnly, "Cut at X = " & CStr(MouseX))

                            GoTo SkipKEys
                        End If

                    Catch ex1 As Exception


                    End Try

                    Try
                        If MyText = "Reset_TfF_TABLE" Then
                            ' A new profile object loads the default torque-factor table into the
                            ' shared profiles, using the project's general info.
                            Dim mAA As New CodeTables.TorqueFactorProfile
                            mAA.SetDefault(CodeTables.TorqueFactorProfiles, CountryLookup.Project3D.GeneralInfo)
                            GoTo SkipKEys
                        End If
                    Catch ex1 As Exception
                    End Try


                    ' After a Yes, the bearing and shaft factors of the current stage of
                    ' nSectionCur are applied to all stages, with shaft passed before bearing. On
                    ' No there is no GoTo and the checks below still run.
                    If MyText = "Force_SAME_FSs" Then


                        Dim sTemp As String
                        sTemp = " Are you sure you want " + vbCrLf + "to Apply current Factor of Safety" + vbCrLf + "to all Load Combinations?"
                        If MsgBox(sTemp, MsgBoxStyle.YesNo, UnitConversions.AppTitle & TextDecoder.Decode("", 61324)) = MsgBoxResult.Yes Then
                            Dim FS_Hb As Double
                            Dim FS_Hs As Double
                            FS_Hb = CountryLookup.Project3D.DesignSections(nSectionCur).Stages(currentStage).GeneralInfo.FS_HelicalBearing
                            FS_Hs = CountryLookup.Project3D.DesignSections(nSectionCur).Stages(currentStage).GeneralInfo.FS_HelicalShaft

                            CountryLookup.Project3D.DesignSections(nSectionCur).ApplySameFShelicalToAllStages(FS_Hs, FS_Hb, CountryLookup.Project3D.DesignSections)
                            GoTo SkipKEys
                        End If
                    End If
                    If MyText = "Force_SAME_pile_section" Then

                        Dim sTemp As String
                        sTemp = " Are you sure you want " + vbCrLf + "to Apply current Pile " + vbCrLf + "to all Load Stages?"
                        If MsgBox(sTemp, MsgBoxStyle.YesNo, UnitConversions.AppTitle & TextDecoder.Decode("", 61324)) = MsgBoxResult.Yes Then

                            ' The pile index comes from the first anchor, Anchors3(0), of the
                            ' current section. Neither answer jumps, so later checks still run.
                            CountryLookup.Project3D.DesignSections(nSectionCur).ApplySamePileSectionToAll(CountryLookup.Project3D.DesignSections(nSectionCur).Anchors3(0).MyPile.Index, CountryLookup.Project3D.DesignSections)
                        End If
                    End If
                    Try

                        ' Only shows explanatory text; no section data is changed here. The
                        ' wording and title depend on whether StageCount is 1.
                        If MyText = "SAME_SOLID" Or MyText = "SAME_SOLID_SECTIONS" Or MyText = "SAME_SOLID_SECTIONS_CONCRETE" Then
                            Dim sTemp As String
                            If UnitConversions.StageCount <> 1 Then
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 61977)
                                sTemp = " Are you sure that " + vbCrLf + "you want to change current " + vbCrLf + "Pile Solid Shaft Loaded Sections?" + vbCrLf
                                sTemp = sTemp + vbCrLf + "Which affects both top and side resistances."
                                sTemp = sTemp + vbCrLf
                                sTemp = sTemp + vbCrLf + "Use this option only When all calculations indicate full allowable capacity is almost used up or exceeded."
                                sTemp = sTemp + vbCrLf + "However if you are sure shaft material will hold, and is cost effective, use this option to allow concurrent bearing loaded section (helical)  and shaft material strength."
                                sTemp = sTemp + vbCrLf + "This process may need to have to be iterated individually for " + vbCrLf + "each pile and associated defined load stage."
                                sTemp = sTemp + vbCrLf + "Current pile loaded sections will be overwritten by current ultimate capacities (actual available and using factors of safety)."
                                sTemp = sTemp & TextDecoder.Decode("", 60529)
                                sTemp = sTemp & TextDecoder.Decode("", 62584)

                                MsgBox(sTemp, MsgBoxStyle.OkOnly, "SAME_SOLID_SECTIONS_CONCRETE")

                            Else
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 62517) & UnitConversions.AppTitle
                                sTemp = TextDecoder.Decode("", 58532) & UnitConversions.AppTitle & "  "
                                sTemp = sTemp + vbCrLf + "Which affects both top and side resistances."
                                sTemp = sTemp & TextDecoder.Decode("", 63181)

                                sTemp = sTemp + " This process will set the depth of all the defined loaded load bearing plates and shear keys (helical) to the current section the same as the shaft."
                                sTemp = sTemp + " Since the designer has selected a solid shaft option."
                                sTemp = sTemp + " Current pile loaded sections will be overwritten by current ultimate capacities (actual available and using factors of safety)."

                            End If

                            MsgBox(sTemp, MsgBoxStyle.OkOnly, sTitle)
                            GoTo SkipKEys
                        End If
                    Catch ex1 As Exception
                    End Try


                    Try
                        Dim iTemp As Integer
                        Dim MMovedDSnDSTo As Integer
                        Dim MMovedDSn4 As Integer
                        ' Two section numbers are parsed around the marker DSTo: characters from 7
                        ' up to the marker, then the text from two characters past the marker's
                        ' start. Text shorter than 7 characters throws and is skipped.
                        MyCommand = MyText.Substring(0, 7)
                        If MyCommand = "Move_Design_Section" Then
                            iTemp = MyText.IndexOf("DSTo", 8)
                            StrTemp = MyText.Substring(7, iTemp - 7)
                            MMovedDSnDSTo = CInt(StrTemp)

                            StrTemp = MyText.Substring(iTemp + 2, MyText.Length - iTemp - 2)
                            MMovedDSn4 = CInt(StrTemp)
                            SummaryTableBuilder.MoveDesignSection(CountryLookup.Project3D.DesignSections, MMovedDSnDSTo, MMovedDSn4)
                            UnitConversions.ShowNews = True
                            ' DS_MOTHER_ follows the moved section. Moving 2 to 5 turns a
                            ' DS_MOTHER_ of 2 into 5, and one of 5 into 2.
                            If DS_MOTHER_ = MMovedDSnDSTo Then
                                DS_MOTHER_ = MMovedDSn4
                            ElseIf DS_MOTHER_ = MMovedDSn4 Then
                                DS_MOTHER_ = MMovedDSnDSTo
                            End If

                            ParentForm.Invalidate()

                            GoTo SkipKEys
                        End If
                    Catch ex1 As Exception
                    End Try


                    ' DS_Parent is only assigned here. Commands that reach SkipKEys earlier leave
                    ' it at 0, and ExamineAllLinks then receives 0.
                    DS_Parent = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DS_MOTHER_)

                    ' Point-entry command. A typed point is appended at ClickCount, with x going
                    ' into NodalLoads and y into NodalDisplacements, and ReDim Preserve grows both
                    ' arrays by one. On the third point, ClickCount 2 gives upper bound 2. The
                    ' first point also sets IsSymmetric.
                    If DeepCommandManager.IsActive(TextDecoder.Decode("", 62083)) Then
                        MyText = CommandInput.Text
                        Separator = TextDecoder.Decode("", 63655)
                        OptionFlag = True
                        IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                        If IsPoint Then
                            If ClickCount = 0 Then
                                UnitConversions.IsSymmetric = True
                            End If
                            ReDim Preserve UnitConversions.NodalLoads(ClickCount)
                            ReDim Preserve UnitConversions.NodalDisplacements(ClickCount)
                            UnitConversions.NodalLoads(ClickCount) = px
                            UnitConversions.NodalDisplacements(ClickCount) = py
                            ClickCount += 1
                            CommandInput.Text = ""
                            GoTo SkipKEys
                        End If
                        ' Non-point text finishes the command. If results exist, the user is
                        ' warned, and Cancel jumps to AfterExcavation with the collected points
                        ' kept. OK clears both calculated flags before the excavation runs.
                        If UnitConversions.IsCalculated Or MyDSSstageIsCalculated Then
                            If UnitConversions.StageCount <> 1 Then
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 63006)
                                StrTemp = TextDecoder.Decode("", 59429)
                                StrTemp &= TextDecoder.Decode("", 63089)
                            Else
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 57395)
                                StrTemp = TextDecoder.Decode("", 57836)
                            End If
                            Beep()
                            MyAnswer = MsgBox(StrTemp, MsgBoxStyle.OkCancel, sTitle)
                            If MyAnswer <> MsgBoxResult.Ok Then
                                GoTo AfterExcavation
                            End If
                            UnitConversions.IsCalculated = False
                            CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage).IsCalculated = False
                            ClickCount = 0
                            StageRef = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage)
                            ' Excavation uses the points gathered across earlier Enter presses.
                            ' ClickCount is reset before the call, but the arrays keep their
                            ' contents.
                            SummaryTableBuilder.PerformExcavation(currentStage, StageRef, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements)
                            SummaryTableBuilder.AdjustSurfaceLoads(CountryLookup.Project3D.DesignSections(DS_Parent))
                            DoNotLoadSurfaceLoadings = True
                            UnitConversions.FlagFe = False
                            UnitConversions.FirstDigit = 0
                            UnitConversions.ShowNews = True
                            GoTo SkipKEys
                        End If
                        ' With no calculated results the excavation runs at once without a prompt.
                        ClickCount = 0
                        UnitConversions.IsCalculated = False
                        CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage).IsCalculated = False
                        StageRef = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage)
                        SummaryTableBuilder.PerformExcavation(currentStage, StageRef, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements)
                        SummaryTableBuilder.AdjustSurfaceLoads(CountryLookup.Project3D.DesignSections(DS_Parent))
                        DoNotLoadSurfaceLoadings = True
                        UnitConversions.FlagFe = False
                        UnitConversions.FirstDigit = 0
                        UnitConversions.ShowNews = True
                        GoTo SkipKEys
                    End If
' Reached when the excavation command is not active or its warning was cancelled.
AfterExcavation:

                    ' Backfill uses the same point-gathering pattern as excavation. When results
                    ' exist, this branch clears the local snapshot rather than the stage's own
                    ' IsCalculated.
                    If DeepCommandManager.IsActive(TextDecoder.Decode("", 60966)) Then
                        MyText = CommandInput.Text
                        Separator = TextDecoder.Decode("", 63655)
                        OptionFlag = True
                        IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                        If IsPoint Then
                            If ClickCount = 0 Then
                                UnitConversions.IsSymmetric = True
                            End If
                            ReDim Preserve UnitConversions.NodalLoads(ClickCount)
                            ReDim Preserve UnitConversions.NodalDisplacements(ClickCount)
                            UnitConversions.NodalLoads(ClickCount) = px
                            UnitConversions.NodalDisplacements(ClickCount) = py
                            ClickCount += 1
                            CommandInput.Text = ""
                            GoTo SkipKEys
                        End If
                        If UnitConversions.IsCalculated Or MyDSSstageIsCalculated Then
                            If UnitConversions.StageCount <> 1 Then
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 63006)
                                StrTemp = TextDecoder.Decode("", 59429)
                                StrTemp &= TextDecoder.Decode("", 63089)
                            Else
                                sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 57395)
                                StrTemp = TextDecoder.Decode("", 57836)
                            End If
                            Beep()
                            MyAnswer = MsgBox(StrTemp, MsgBoxStyle.OkCancel, sTitle)
                            If MyAnswer <> MsgBoxResult.Ok Then
                                GoTo AfterBackfill
                            End If
                            ClickCount = 0
                            UnitConversions.IsCalculated = False
                            MyDSSstageIsCalculated = False
                            StageRef = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage)
                            SummaryTableBuilder.PerformBackfill(currentStage, StageRef, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements)
                            SummaryTableBuilder.AdjustSurfaceLoads(CountryLookup.Project3D.DesignSections(DS_Parent))
                            DoNotLoadSurfaceLoadings = True
                            UnitConversions.FlagFe = False
                            UnitConversions.FirstDigit = 0
                            UnitConversions.ShowNews = True
                            GoTo SkipKEys
                        End If
                        ClickCount = 0
                        StageRef = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage)
                        SummaryTableBuilder.PerformBackfill(currentStage, StageRef, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements)
                        SummaryTableBuilder.AdjustSurfaceLoads(CountryLookup.Project3D.DesignSections(DS_Parent))
                        DoNotLoadSurfaceLoadings = True
                        UnitConversions.FlagFe = False
                        UnitConversions.FirstDigit = 0
                        UnitConversions.ShowNews = True
                        GoTo SkipKEys
                    End If
' Reached when backfill is not active or its warning was cancelled.
AfterBackfill:

                    ' Gathers points for a water surface. Non-point text finishes the command.
                    ' MyAnswer starts at 1, which equals MsgBoxResult.Ok, so without calculated
                    ' results the work proceeds without a prompt.
                    If DeepCommandManager.IsActive(TextDecoder.Decode("", 62209)) Then
                        MyText = CommandInput.Text
                        Separator = TextDecoder.Decode("", 63655)
                        OptionFlag = True
                        IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                        If IsPoint Then
                            If ClickCount = 0 Then
                                UnitConversions.IsSymmetric = True
                            End If
                            ReDim Preserve UnitConversions.NodalLoads(ClickCount)
                            ReDim Preserve UnitConversions.NodalDisplacements(ClickCount)
                            UnitConversions.NodalLoads(ClickCount) = px
                            UnitConversions.NodalDisplacements(ClickCount) = py
                            ClickCount += 1
                            CommandInput.Text = ""
                        Else
                            MyAnswer = 1
                            If MyDSisCalculated Or MyDSSstageIsCalculated Then
                                If UnitConversions.StageCount <> 1 Then
                                    sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 63006)
                                    StrTemp = TextDecoder.Decode("", 59429)
                                    StrTemp &= TextDecoder.Decode("", 63089)
                                Else
                                    sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 57395)
                                    StrTemp = TextDecoder.Decode("", 57836)
                                End If
                                Beep()
                                MyAnswer = MsgBox(StrTemp, MsgBoxStyle.OkCancel, sTitle)
                            End If
                            If MyAnswer = MsgBoxResult.Ok Then
                                ClickCount = 0
                                UnitConversions.IsCalculated = False
                                MyDSSstageIsCalculated = False
                                ' A fresh surface line replaces the current stage's custom water
                                ' surface. It is built from the gathered points and bounded by the
                                ' section's Left and Right.
                                CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage).WaterData.CustomSurface = New SurfaceLineModule.SurfaceLine()
                                Dim NewLine As SurfaceLineModule.SurfaceLine = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage).WaterData.CustomSurface
                                OptionFlag = True
                                NewLine.GenerateFromXYvalues(UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, OptionFlag, CountryLookup.Project3D.DesignSections(DS_Parent).ProjectInfo.Left, CountryLookup.Project3D.DesignSections(DS_Parent).ProjectInfo.Right)
                                Dim FirstStage As Integer = 0
                                ' The check reads stage 0, but a Yes sets UseWaterLine on the
                                ' current stage.
                                If Not CountryLookup.Project3D.DesignSections(DS_Parent).Stages(FirstStage).WaterData.UseWaterLine Then
                                    If UnitConversions.StageCount = 1 Then
                                        MyText = TextDecoder.Decode("", 58693)
                                        sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 57438)
                                    Else
                                        MyText = TextDecoder.Decode("", 58182)
                                        sTitle = TextDecoder.Decode("", 61461)
                                    End If
                                    If MsgBox(MyText, MsgBoxStyle.YesNo, sTitle) = MsgBoxResult.Yes Then
                                        CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage).WaterData.UseWaterLine = True
                                    End If
                                End If
                            End If
                            ' The command is reset whether or not the user confirmed; no GoTo
                            ' follows, so control falls through to SkipKEys.
                            DeepCommandManager.ResetAllCommand()
                            ClickCount = 0
                            DoNotLoadSurfaceLoadings = True
                            UnitConversions.FlagFe = False
                            UnitConversions.FirstDigit = 0
                            UnitConversions.ShowNews = True
                        End If
                    ElseIf DeepCommandManager.IsActive(TextDecoder.Decode("", 59456)) Then
                        MyText = CommandInput.Text
                        Separator = TextDecoder.Decode("", 63655)
                        OptionFlag = True
                        IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                        If IsPoint Then
                            If ClickCount = 0 Then
                                UnitConversions.IsSymmetric = True
                            End If
                            ReDim Preserve UnitConversions.NodalLoads(ClickCount)
                            ReDim Preserve UnitConversions.NodalDisplacements(ClickCount)
                            UnitConversions.NodalLoads(ClickCount) = px
                            UnitConversions.NodalDisplacements(ClickCount) = py
                            ClickCount += 1
                        Else
                            MyAnswer = 1
                            If MyDSisCalculated Or MyDSSstageIsCalculated Then
                                If UnitConversions.StageCount <> 1 Then
                                    sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 63006)
                                    StrTemp = TextDecoder.Decode("", 59429)
                                    StrTemp &= TextDecoder.Decode("", 63089)
                                Else
                                    sTitle = UnitConversions.AppTitle & TextDecoder.Decode("", 57395)
                                    StrTemp = TextDecoder.Decode("", 57836)
                                End If
                                Beep()
                                MyAnswer = MsgBox(StrTemp, MsgBoxStyle.OkCancel, sTitle)
                            End If
                            If MyAnswer = MsgBoxResult.Ok Then
                                Dim NewSurfaceLine As SurfaceLineModule.SurfaceLine
                                Dim SurfaceSpacing As Double
                                Dim LayerIndex As Integer
                                Dim LastStage As Integer
                                ClickCount = 0
                                UnitConversions.IsCalculated = False
                                MyDSSstageIsCalculated = False
                                NewSurfaceLine = New SurfaceLineModule.SurfaceLine()
                                OptionFlag = True
                                NewSurfaceLine.GenerateFromXYvalues(UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, OptionFlag, CountryLookup.Project3D.DesignSections(DS_Parent).ProjectInfo.Left, CountryLookup.Project3D.DesignSections(DS_Parent).ProjectInfo.Right)
                                NewSurfaceLine.Index = 1
                                NewSurfaceLine.GeneralType = 1
                                ' A section with no surface lines first gets lines generated at
                                ' the resource spacing and is switched to custom line mode.
                                If CountryLookup.Project3D.DesignSections(DS_Parent).SurfaceLines Is Nothing Then
                                    SurfaceSpacing = BinaryResources.GetDouble(8)
                                    MOD_DesignSection.GenerateSurfaceLines(CountryLookup.Project3D.DesignSections(DS_Parent), SurfaceSpacing)
                                    CountryLookup.Project3D.DesignSections(DS_Parent).UseCustomLineMode = True
                                End If
                                StageRef = CountryLookup.Project3D.DesignSections(DS_Parent).Stages(currentStage)
                                OptionFlag = True
                                ' The layer at the first gathered point sets the insert position;
                                ' negative results are clamped to 0. That index also names the
                                ' line and picks which line the edit form receives.
                                LayerIndex = UnitConversions.LayerAt_XYZ(currentStage, UnitConversions.NodalLoads(0), UnitConversions.NodalDisplacements(0), StageRef, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(DS_Parent).BoringIndex), CountryLookup.Project3D.DesignSections(DS_Parent), OptionFlag)
                                LayerIndex = Max(LayerIndex, 0)
                                NewSurfaceLine.MyName = TextDecoder.Decode("", 61342) & CStr(LayerIndex)
                                LastStage = CountryLookup.Project3D.DesignSections(DS_Parent).Stages.Count - 1
                                NewSurfaceLine.ResetPropertyNamesIndexST(LastStage)
                                NewSurfaceLine.InsertInArray(CountryLookup.Project3D.DesignSections(DS_Parent).SurfaceLines, LayerIndex, NewSurfaceLine)
                                Dim EditForm As New FRM_EditSurfaceLine(CountryLookup.Project3D.DesignSections(DS_Parent).SurfaceLines(LayerIndex), CountryLookup.Project3D.DesignSections(DS_Parent), DS_Parent, currentStage)
                                SummaryTableBuilder.ExamineAllLinks(DS_Parent, CountryLookup.Project3D.DesignSections)
                            End If
                            DeepCommandManager.ResetAllCommand()
                            ClickCount = 0
                            DoNotLoadSurfaceLoadings = True
                            UnitConversions.FlagFe = False
                            UnitConversions.FirstDigit = 0
                            UnitConversions.ShowNews = True
                        End If
                    Else
                        ' Two-click surcharge. The first point goes into slot 1 of the click
                        ' arrays and returns to wait. The second point fills slot 2 and adds the
                        ' surcharge between the two points using resource values.
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 61948)) Then
                            MyText = CommandInput.Text
                            Separator = TextDecoder.Decode("", 63655)
                            OptionFlag = True
                            IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                            If IsPoint Then
                                ClickCount += 1
                                If ClickCount = 1 Then
                                    MouseX = px
                                    MouseY = py
                                    _clickXs(1) = px
                                    _clickYs(1) = py
                                    GoTo SkipKEys
                                End If
                            End If
                            ' This test also runs for non-point text; ClickCount is reset to 0
                            ' after each surcharge, so it only passes once a first point is
                            ' stored.
                            If ClickCount >= 2 Then
                                MouseX = px
                                MouseY = py
                                _clickXs(2) = px
                                _clickYs(2) = py
                                Try
                                    SummaryTableBuilder.AddNewSurfaceSurcharge(CountryLookup.Project3D.DesignSections(DS_Parent).Surcharges, _clickXs(1), _clickYs(1), _clickXs(2), _clickYs(2), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), DS_Parent)
                                Catch ex1 As Exception
                                End Try
                                ClickCount = 0
                                DrawRoutines123()
                                DeepCommandManager.ResetAllCommand()
                                DoNotLoadSurfaceLoadings = True
                                UnitConversions.FlagFe = False
                                UnitConversions.FirstDigit = 0
                                UnitConversions.ShowNews = True
                                GoTo SkipKEys
                            End If
                        End If
                        ' Single-click line load. If adding it throws, the line-load array is
                        ' resized to the last stage index and the add is retried with the flag set
                        ' to True.
                        If DeepCommandManager.IsActive(TextDecoder.Decode("", 57779)) Then
                            MyText = CommandInput.Text
                            Separator = TextDecoder.Decode("", 63655)
                            OptionFlag = True
                            IsPoint = UnitConversions.TEXT_ToCoordinates(MyText, px, py, pz, Separator, False, OptionFlag)
                            If IsPoint Then
                                ClickCount += 1
                                If ClickCount = 1 Then
                                    MouseX = px
                                    MouseY = py
                                    _clickXs(1) = px
                                    _clickYs(1) = py
                                    DoNotLoadSurfaceLoadings = True
                                    UnitConversions.FlagFe = False
                                    UnitConversions.FirstDigit = 0
                                    UnitConversions.ShowNews = True
                                    Try
                                        SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(DS_Parent).LineLoads, False, _clickXs(1), _clickYs(1), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), DS_Parent)
                                        ClickCount = 0
                                        DeepCommandManager.ResetAllCommand()
                                    Catch ex1 As Exception
                                        ClickCount = 0
                                        Dim StageTop As Integer = CountryLookup.Project3D.DesignSections(DS_Parent).Stages.Count - 1
                                        SummaryTableBuilder.RedimMyLineLoads(CountryLookup.Project3D.DesignSections(DS_Parent).LineLoads, StageTop)
                                        SummaryTableBuilder.AddNewSurfaceLineLoad(CountryLookup.Project3D.DesignSections(DS_Parent).LineLoads, True, _clickXs(1), _clickYs(1), BinaryResources.GetDouble(9), BinaryResources.GetDouble(8), DS_Parent)
                                        DeepCommandManager.ResetAllCommand()
                                    End Try
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Else
            ' Non-Enter keys bypass the command cleanup and go straight to the backspace check.
            GoTo SkipKEys1
        End If

SkipKEys:

        ' Commands that changed surface lines or loads set this flag, so links between sections
        ' are re-examined before the redraw.
        If DoNotLoadSurfaceLoadings Then
            SummaryTableBuilder.ExamineAllLinks(DS_Parent, CountryLookup.Project3D.DesignSections)
        End If

        CommandInput.Text = ""
        DrawRoutines123()

        If ENTER_34 Then
            ParentForm.Invalidate()
        End If
        GoTo UpdateCommand
SkipKEys1:


        ' Keys.Back (8): the box text less its last character is built locally. "ABC" gives i2 2
        ' and "AB", one character gives "", and empty text matches neither branch.
        If i1 = 8 Then

            Try

                Dim JMStemp As String
                JMStemp = CommandInput.Text
                Dim i2 As Integer
                i2 = JMStemp.Length - 1

                If i2 > 0 Then
                    JMStemp = JMStemp.Substring(0, i2)
                ElseIf i2 = 0 Then
                    JMStemp = ""
                End If

            Catch ex1 As Exception


            End Try
        End If
UpdateCommand:
        ' Every key press ends here except the early Exit Sub path.
        UpdateCurrentCommand()
    End Sub

End Class
