Partial Module SoilCodeDefaults
    Partial Public Class GeneralCodeMode

        ''' <summary>
        ''' Adds the name of each code mode from index 1 up to the upper bound, so element 0 never
        ''' appears: an upper bound of 3 lists entries 1, 2 and 3. Clearing and filling have
        ''' separate Try blocks, so a failed clear still lets names be added, while a failure
        ''' mid-loop silently leaves the list partly filled.
        ''' </summary>
        Public Sub UpdateList(ByRef combo1 As Object, ByRef codeModes() As GeneralCodeMode)

            Try
                combo1.Items.Clear()
            Catch ex As Exception
            End Try
            Try
                Dim i As Integer
                For i = 1 To codeModes.GetUpperBound(0)
                    combo1.items.add(codeModes(i).name)
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Stays False when the mode is disabled, when v holds only element 0, or when an exception
        ''' is swallowed; otherwise it returns True at the first section meeting a condition below,
        ''' showing its message only if ShowMsgIfNot is True.
        ''' </summary>
        Public Function CodeModeCanBeApplied(ByRef v() As SummaryTableBuilder.DesignSection, ByRef codeMode As GeneralCodeMode, ByRef ShowMsgIfNot As Boolean) As Boolean

            CodeModeCanBeApplied = False
            If codeMode.Enabled = False Then Exit Function
            If v.GetUpperBound(0) = 0 Then Exit Function

            Try
                ' Element 1 is tested before the loop; if it is linked, the method returns at once
                ' with the general message.
                If v(1).LinkToDesignSection = True Then
                    If ShowMsgIfNot = True Then MsgBox("You have previously chosen to use Soil Setting of a design sheet. " & "The first problem refers to the first DS that should be disconnected from its master.", MsgBoxStyle.Exclamation, "3Depend")
                    Return True
                End If
                ' For example, with v(0) linked at LinkIndex 0 and v(1) unlinked, j = 0 passes and
                ' j = 1 returns True with a message naming "No 1".
                For j As Integer = 0 To v.GetUpperBound(0)
                    If v(j).LinkToDesignSection = False Then
                        If ShowMsgIfNot = True Then MsgBox("You have previously chosen to use Soil Setting of a design sheet. Problem refers to No " & j & ", " & v(j).Name & ". Please disconnect it from its master.", MsgBoxStyle.Exclamation, "3Depend")
                        Return True
                    Else
                        If v(j).LinkIndex <> 0 Then
                            If ShowMsgIfNot = True Then MsgBox("You have previously chosen to use Soil Setting of a design sheet. Problem refers to No " & j & ", " & v(j).Name & ". Please link it to the primary DS.", MsgBoxStyle.Exclamation, "3Depend")
                            Return True
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

        End Function

        ''' <summary>
        ''' Soil code cases are regenerated only when sections has upper bound 0 and the mode is
        ''' enabled, asking first when ShadeCodeAllMatchedToast is True; the structural settings are
        ''' then passed on.
        ''' </summary>
        Public Sub PassCodeSettings(ByRef sections As SummaryTableBuilder.DesignSection(), ByRef ShadeCodeAllMatchedToast As Boolean, ByRef codeMode As GeneralCodeMode)

            Dim CurrentModeParameters As Integer = sections.GetUpperBound(0)
            Dim HasToGenerateAllSoilCases As Boolean = False
            Dim InputDS As Boolean = False
            Try
                If CurrentModeParameters = 0 Then
                    If codeMode.Enabled = True Then
                        If InputDS = False Then
                            If ShadeCodeAllMatchedToast = True Then
                                ' Only a Yes answer sets the flag; No skips regeneration but still
                                ' passes the structural settings.
                                Dim DR As DialogResult = MsgBox("All S.I. Codes will change to codes of " & "the current " & Columns(codeMode.BaseStage).Name & " Code." & vbNewLine & vbNewLine & "Continue with changing all codes?" & vbNewLine & vbNewLine & "This will not change the FoS values.", MsgBoxStyle.YesNo, "DeepEx")
                                If DR = DialogResult.Yes Then
                                    HasToGenerateAllSoilCases = True
                                End If
                            Else
                                HasToGenerateAllSoilCases = True
                            End If

                            If HasToGenerateAllSoilCases = True Then
                                SummaryTableBuilder.GenerateAllSoilCodeCases(sections, 0, codeMode.BaseStage)
                            End If
                        End If
                    End If
                End If

                ' Shares the Try with the steps above, so an exception there skips this call too.
                PassStructuralCodeSettingsToAllDS(codeMode, sections)

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Slot values come from the steel code records chosen by section 0, so section 0 must
        ''' exist and already hold the settings copied in the first loop.
        ''' </summary>
        Public Sub PassStructuralCodeSettingsToAllDS(ByRef codeMode As GeneralCodeMode, ByRef sections As SummaryTableBuilder.DesignSection())

            Try
                For i As Integer = 0 To sections.GetUpperBound(0)
                    PassStructuralCodeSettings(codeMode, sections(i))
                Next i
            Catch ex As Exception

            End Try
            ' Starts at 50 × 2000 = 100000, scaled by the E of material 0 over that of section 0's
            ' unit system; UnitSystem 1 keeps 100000. Outside any Try, an empty array or a
            ' UnitSystem of 0 throws to the caller.
            Dim E_ton_sq As Double = 50 * 2000
            E_ton_sq *= UnitConversions.MaterialTable(0).E / UnitConversions.MaterialTable(sections(0).ProjectInfo.UnitSystem - 1).E
            Try

                For i As Integer = 0 To CountryLookup.Project3D.Slots.GetUpperBound(0)
                    CountryLookup.Project3D.Slots(i).GeoSafetyFactor = codeMode.FsGeo
                    CountryLookup.Project3D.Slots(i).AllSTR = SteelCodes.CodeRecords(sections(0).MySupportSteelCodeALL).Yield
                    ' A slot whose YieldStrength is above the threshold takes the ALL code's
                    ' Ultimate instead of its Yield.
                    If CountryLookup.Project3D.Slots(i).YieldStrength > E_ton_sq Then CountryLookup.Project3D.Slots(i).AllSTR = SteelCodes.CodeRecords(sections(0).MySupportSteelCodeALL).Ultimate
                    ' Fmax uses the ULT code's yield and Fall the AllSTR just chosen; both go
                    ' through TiebackFmax and are rounded to two decimals.
                    CountryLookup.Project3D.Slots(i).Fmax = Math.Round(CountryLookup.Project3D.Slots(i).TiebackFmax(sections(0).ProjectInfo, SteelCodes.CodeRecords(sections(0).MySupportSteelCodeULT).Yield), 2)
                    CountryLookup.Project3D.Slots(i).Fall = Math.Round(CountryLookup.Project3D.Slots(i).TiebackFmax(sections(0).ProjectInfo, CountryLookup.Project3D.Slots(i).AllSTR), 2)
                Next
            Catch ex As Exception

            End Try

        End Sub
        Public Sub PassStructuralCodeSettings(ByRef CodeModes As GeneralCodeMode, ByRef section As SummaryTableBuilder.DesignSection)

            section.SteelCodeIndex = CodeModes.SteelCodeIndex
            section.MySteelCode = CodeModes.SteelCodeIndex
            section.ConcCodeIndex = CodeModes.ConcCodeIndex
            section.ConcCodeUlt = CodeModes.ModeIndexC
            section.MySupportConcCodeALL = CodeModes.CrackCodeIndex
            section.MySupportConcCodeULT = CodeModes.Mode
            section.MySupportSteelCodeALL = CodeModes.MinLength
            section.MySupportSteelCodeULT = CodeModes.MaxLength
            section.UseServiceConcreteCodeIfApplicable = CodeModes.UseServiceConcreteCode

            Try

                section.GetNumberOfStages()
                'Parse the cracking codes settings
                section.Crack_AllowWidth_LongTerm = SlabDesign.MaterialCodes(CodeModes.CrackCodeIndex).Crack_AllowWidth_LongTerm
                section.Crack_AllowWidth_ShortTerm = SlabDesign.MaterialCodes(CodeModes.CrackCodeIndex).Crack_AllowWidth_LongTerm
                Dim iii As Integer, jjj As Integer
                ' Stages are numbered from 1; stage 0 is left untouched.
                For iii = 1 To section.GetNumberOfStages
                    ' Each stage is reset to the mode's wall factor first, so a stage no longer
                    ' using a soil code case loses any earlier override.
                    section.Stages(iii).UseWallFS = False
                    section.Stages(iii).FS_STR_Wall = CodeModes.ModeValueK
                    If section.Stages(iii).SoilCode_Use = True Then
                        jjj = section.Stages(iii).SoilCode_Index
                        Dim kkk As Integer = section.Stages(iii).SoilCode_Case
                        ' The stage's soil code index and case select an entry in Columns; if that
                        ' case sets UseWallFS, its F_Wall replaces the default.
                        If Columns(jjj).Cases(kkk).UseWallFS = True Then
                            section.Stages(iii).UseWallFS = True
                            section.Stages(iii).FS_STR_Wall = Columns(jjj).Cases(kkk).F_Wall
                        End If
                    End If

                    ' Set for every stage to the mode's FsGeo, whatever the soil code case holds.
                    section.Stages(iii).Use_UserTiebackGEOFS = True
                    section.Stages(iii).FS_TiebackGEO = CodeModes.FsGeo
                Next
            Catch ex As Exception

            End Try

            ' Outside the Try, so these still run if the stage loop fails.
            section.SizeStandard = CodeModes.Depth

            SetOtherCodeSettings(CodeModes, section)
        End Sub

    End Class
End Module
